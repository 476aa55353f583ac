' Steps the request interval up or down and derives a frame rate from it, rebuilds a coordinate
' readout label in normal or mirrored form, and sets the FIR flag. It also releases resources as
' the window closes and smooths the readings buffer in place with IIR or FIR filtering. The two
' step handlers share _requestInterval and _framesPerSecond and update both in the same way.
' SyncPendingFlag and ApplyFir share FilterBank.SampleCount as a warm-up counter, and ApplyIir
' uses SignalFilter.SampleCount the same way. OnFormClosing releases the image buffers only when
' e.Cancel is false after its prompt, and OnFormClosed handles the log writer, serial port and
' timer.
Imports OpenCvSharp
Imports System.IO

Partial Public NotInheritable Class ImageViewerForm
    Inherits Form

#Region " FRAME RATE "

    ''' <summary>
    ''' The interval rises by a fixed step only while it is below a ceiling, so repeated clicks stop
    ''' once it reaches or passes that ceiling. The rate and label are refreshed even when the
    ''' interval did not change.
    ''' </summary>
    Private Sub HandleIntervalIncClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If _requestInterval < BinaryResourceReader.ReadInt32(2384) Then
            _requestInterval += BinaryResourceReader.ReadInt32(2388)
        End If
        ' _framesPerSecond is derived from the limit after it has been stepped. \ truncates, so a limit
        ' larger than the numerator gives zero, and the fallback below replaces it. A limit of
        ' zero would throw.
        _framesPerSecond = BinaryResourceReader.ReadInt32(2392) \ _requestInterval
        If _framesPerSecond = 0 Then
            _framesPerSecond = BinaryResourceReader.ReadInt32(2396)
        End If

        ' The label shows the interval itself, not the derived rate. Both step handlers use the
        ' same resource format string, so the display looks the same whichever button was pressed.
        lbInterval.Text = Convert.ToString(Strings.Format(_requestInterval, StringResourceReader.ReadString(883)))
    End Sub

    ''' <summary>
    ''' Works like HandleIntervalIncClick in reverse: the interval drops by a step only while it is
    ''' above a floor, and then the same rate and label are recomputed.
    ''' </summary>
    Private Sub HandleIntervalDecClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' _requestInterval is a UShort. If the step is larger than the current value, the result would
        ' be negative, which throws OverflowException under default overflow checking.
        If _requestInterval > BinaryResourceReader.ReadInt32(2400) Then
            _requestInterval -= BinaryResourceReader.ReadInt32(2404)
        End If
        ' If the floor is at least as large as the step, the check above keeps the interval above
        ' zero, so this division has a non-zero divisor.
        _framesPerSecond = BinaryResourceReader.ReadInt32(2408) \ _requestInterval
        If _framesPerSecond = 0 Then
            _framesPerSecond = BinaryResourceReader.ReadInt32(2412)
        End If

        lbInterval.Text = Convert.ToString(Strings.Format(_requestInterval, StringResourceReader.ReadString(883)))
    End Sub

    Private Sub UpdateInfoLabel(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim quotient As Int32
        Dim remainder As Int32

        For index As Integer = BinaryResourceReader.ReadInt32(2416) To BinaryResourceReader.ReadInt32(2428) Step BinaryResourceReader.ReadInt32(2424)
            ' A _gridSide of zero throws DivideByZeroException here, as it does in
            ' ComputeScaledValue.
            quotient = _markerIds(index) \ _gridSide
            ' Example with _gridSide 32 and an offset of 1: id 70 splits into quotient 2 and
            ' remainder 6 and becomes 2*32 + 32 - 1 - 6 = 89. A second call turns 89 back into 70.
            remainder = _markerIds(index) Mod _gridSide

            ' Each id keeps its quotient by _gridSide and has its remainder r replaced with
            ' _gridSide minus the offset minus r. The rewrite happens on every call, so the ids
            ' change each time this handler runs.
            _markerIds(index) = _gridSide - BinaryResourceReader.ReadInt32(2420) - remainder + (quotient * _gridSide)
        Next

        quotient = BinaryResourceReader.ReadInt32(2432)

        remainder = BinaryResourceReader.ReadInt32(2436)

        ' Only these two radio choices produce text. If neither is checked, the label keeps its
        ' previous text.
        If radioButtonNormal.Checked Then
            Dim targetLabel As Label = LabelLocator.Invoke(Me)
            ' The array size comes from a resource value. Separator strings from the string reader
            ' alternate with four formatted coordinates, and each coordinate is one chosen element
            ' of the start or end arrays integer-divided by _scale, so any fraction is dropped.
            Dim parts As String() = ArrayFactory.Create(BinaryResourceReader.ReadInt32(2440))
            parts(BinaryResourceReader.ReadInt32(2444)) = StringResourceReader.ReadString(773)
            parts(BinaryResourceReader.ReadInt32(2448)) = Convert.ToString(Strings.Format(_startX(BinaryResourceReader.ReadInt32(2452)) \ _scale, StringResourceReader.ReadString(784)))
            parts(BinaryResourceReader.ReadInt32(2456)) = StringResourceReader.ReadString(789)
            parts(BinaryResourceReader.ReadInt32(2460)) = Convert.ToString(Strings.Format(_startY(BinaryResourceReader.ReadInt32(2464)) \ _scale, StringResourceReader.ReadString(784)))
            parts(BinaryResourceReader.ReadInt32(2468)) = StringResourceReader.ReadString(798)
            parts(BinaryResourceReader.ReadInt32(2472)) = Convert.ToString(Strings.Format(_endX(BinaryResourceReader.ReadInt32(2476)) \ _scale, StringResourceReader.ReadString(784)))
            parts(BinaryResourceReader.ReadInt32(2480)) = StringResourceReader.ReadString(789)
            parts(BinaryResourceReader.ReadInt32(2484)) = Convert.ToString(Strings.Format(_endY(BinaryResourceReader.ReadInt32(2488)) \ _scale, StringResourceReader.ReadString(784)))
            parts(BinaryResourceReader.ReadInt32(2492)) = StringResourceReader.ReadString(815)

            targetLabel.Text = String.Concat(parts)

        ElseIf radioButtonMirror.Checked Then
            Dim targetLabel As Label = LabelLocator.Invoke(Me)
            Dim parts As String() = ArrayFactory.Create(BinaryResourceReader.ReadInt32(2496))
            parts(BinaryResourceReader.ReadInt32(2500)) = StringResourceReader.ReadString(773)
            ' Integer division binds tighter than subtraction, so this is _gridSide minus the
            ' offset minus (_startX \ _scale). For example, 32, 1, 40 and 4 give 32 - 1 - 10 = 21.
            parts(BinaryResourceReader.ReadInt32(2504)) = Convert.ToString(Strings.Format(_gridSide - BinaryResourceReader.ReadInt32(2508) - _startX(BinaryResourceReader.ReadInt32(2512)) \ _scale, StringResourceReader.ReadString(784)))
            parts(BinaryResourceReader.ReadInt32(2516)) = StringResourceReader.ReadString(789)
            parts(BinaryResourceReader.ReadInt32(2520)) = Convert.ToString(Strings.Format(_startY(BinaryResourceReader.ReadInt32(2524)) \ _scale, StringResourceReader.ReadString(784)))
            parts(BinaryResourceReader.ReadInt32(2528)) = StringResourceReader.ReadString(798)
            parts(BinaryResourceReader.ReadInt32(2532)) = Convert.ToString(Strings.Format(_gridSide - BinaryResourceReader.ReadInt32(2536) - _endX(BinaryResourceReader.ReadInt32(2540)) \ _scale, StringResourceReader.ReadString(784)))
            parts(BinaryResourceReader.ReadInt32(2544)) = StringResourceReader.ReadString(789)
            parts(BinaryResourceReader.ReadInt32(2548)) = Convert.ToString(Strings.Format(_endY(BinaryResourceReader.ReadInt32(2552)) \ _scale, StringResourceReader.ReadString(784)))
            parts(BinaryResourceReader.ReadInt32(2556)) = StringResourceReader.ReadString(815)

            targetLabel.Text = String.Concat(parts)
        End If
    End Sub

    ''' <summary>
    ''' _firEnabled gets one resource value when the box is ticked and another when it is not. Only
    ''' the ticked path resets the warm-up counter, so unticking leaves the counter where it
    ''' stopped.
    ''' </summary>
    Private Sub SyncPendingFlag(ByVal sender As Object, ByVal e As System.EventArgs)
        If checkBoxFir.Checked Then
            ' Resetting FilterBank.SampleCount restarts the warm-up in ApplyFir, so filtered
            ' output is held back again until the length grows past its threshold.
            FilterBank.SampleCount = BinaryResourceReader.ReadInt32(2560)
            _firEnabled = BinaryResourceReader.ReadInt32(2564)
        Else
            _firEnabled = BinaryResourceReader.ReadInt32(2568)
        End If
    End Sub

#End Region

#Region " RECORDING "

    Private Overloads Sub OnFormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        If _logFileOpen Then
            ' Any exception from passing _logWriter to InstanceHolder40 is swallowed, so the
            ' serial port close and timer disposal below still run.
            Try
                InstanceHolder40.Invoke(_logWriter)
            Catch ex As System.Exception
            End Try
        End If

        If serialPort1.IsOpen Then
            serialPort1.Close()
        End If


        _captureTimer.Dispose()
    End Sub

    Private Overloads Sub OnFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        If _auditFileOpen Then
            ' The audit writer follows the same swallowed-exception pattern during the closing
            ' phase, before the prompt is shown.
            Try
                InstanceHolder40.Invoke(_auditWriter)
            Catch ex As System.Exception
            End Try
        End If

        ' _requestMode chooses which message the prompt shows. Each branch then compares the
        ' dialog result with three resource values: one answer passes _captureTimer to
        ' SelfInstanceHolder104, and the other two pass e to SelfInstanceHolder034.
        If _requestMode = BinaryResourceReader.ReadInt32(2572) Then
            Dim result As DialogResult = InstanceHolder46.Call(StringResourceReader.ReadString(892), StringResourceReader.ReadString(1186), BinaryResourceReader.ReadInt32(2576))
            If result = BinaryResourceReader.ReadInt32(2580) Then
                Dim timerChanged As Boolean
                timerChanged = SelfInstanceHolder104.Invoke(_captureTimer, BinaryResourceReader.ReadInt32(2584), BinaryResourceReader.ReadInt32(2588))
            ElseIf result = BinaryResourceReader.ReadInt32(2592) Then
                SelfInstanceHolder034.Invoke(e, BinaryResourceReader.ReadInt32(2596))
            ElseIf result = BinaryResourceReader.ReadInt32(2600) Then
                SelfInstanceHolder034.Invoke(e, BinaryResourceReader.ReadInt32(2604))
            End If
            result = BinaryResourceReader.ReadInt32(2608)

            ' Only this branch touches recording. Assigning Checked raises the box's
            ' CheckedChanged event whenever the value actually changes.
            If _isRecording Then
                If checkBoxRec.Checked Then
                    checkBoxRec.Checked = BinaryResourceReader.ReadInt32(2612)
                End If
            End If
        Else
            Dim result As DialogResult = InstanceHolder46.Call(StringResourceReader.ReadString(1201), StringResourceReader.ReadString(1186), BinaryResourceReader.ReadInt32(2616))
            If result = BinaryResourceReader.ReadInt32(2620) Then
                Dim timerChanged As Boolean
                timerChanged = SelfInstanceHolder104.Invoke(_captureTimer, BinaryResourceReader.ReadInt32(2624), BinaryResourceReader.ReadInt32(2628))
            ElseIf result = BinaryResourceReader.ReadInt32(2632) Then
                SelfInstanceHolder034.Invoke(e, BinaryResourceReader.ReadInt32(2636))
            ElseIf result = BinaryResourceReader.ReadInt32(2640) Then
                SelfInstanceHolder034.Invoke(e, BinaryResourceReader.ReadInt32(2644))
            End If
            result = BinaryResourceReader.ReadInt32(2648)
        End If

        ' These releases run after the dialog unless it kept the window open. Any code that still
        ' draws from these frames must stop before this point.
        If Not e.Cancel Then
            _heatBarLevels.Dispose()
            _levels8.Dispose()
            _levels16.Dispose()
            _heatBar.Dispose()
            _frame.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Returns the integer quotient of _imageSize by _gridSide as an Object. For example, 640 and
    ''' 32 give 20, and 650 also gives 20 because the remainder is dropped.
    ''' </summary>
    Private Function ComputeScaledValue() As Object
        Return _imageSize \ _gridSide
    End Function

#End Region

#Region " FILTER handler "

    Private Sub ApplyIir()
        ' The counter stops growing at its cap, so it stays bounded over a long run. Filtered
        ' values are written only if the counter can pass the separate threshold checked inside
        ' the loop.
        If SignalFilter.SampleCount < BinaryResourceReader.ReadInt32(2652) Then
            SignalFilter.SampleCount += BinaryResourceReader.ReadInt32(2656)
        End If

        ' The loop includes _lastPixel, so _readings must have an element at that index.
        For index As Integer = BinaryResourceReader.ReadInt32(2660) To _lastPixel Step BinaryResourceReader.ReadInt32(2668)
            ' Until SampleCount passes the threshold, each sample still goes through FilterSample,
            ' but _readings keeps its raw value.
            If SignalFilter.SampleCount > BinaryResourceReader.ReadInt32(2664) Then
                _readings(index) = SignalFilter.FilterSample(_readings(index), index)
            Else
                Dim filtered As Short = SignalFilter.FilterSample(_readings(index), index)
            End If
        Next
    End Sub

    Private Sub ApplyFir()
        ' Uses the same warm-up counter scheme as ApplyIir, but with FilterBank, so a reset by
        ' SyncPendingFlag delays filtered output again.
        If FilterBank.SampleCount < BinaryResourceReader.ReadInt32(2672) Then
            FilterBank.SampleCount += BinaryResourceReader.ReadInt32(2676)
        End If

        For index As Integer = BinaryResourceReader.ReadInt32(2680) To _lastPixel Step BinaryResourceReader.ReadInt32(2688)
            ' The push happens before the threshold check, so every call feeds the bank under each
            ' index. During warm-up, _readings keeps its raw values.
            FilterBank.Push(_readings(index), index)

            If FilterBank.SampleCount > BinaryResourceReader.ReadInt32(2684) Then
                ' Once the threshold is passed, ComputeOutput for the same index replaces the
                ' reading in place. ApplyIir and any later step that reads _readings then see the
                ' filtered value.
                _readings(index) = FilterBank.ComputeOutput(index)
            End If
        Next
    End Sub

#End Region

End Class
