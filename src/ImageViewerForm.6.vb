Partial Public NotInheritable Class ImageViewerForm
    Inherits System.Windows.Forms.Form

    'bildausschnitt

#Region " Control Bildausschnitt "

    ''' <summary>
    ''' Redraws the overlay on every move, but changes the selection only while the matching
    ''' button is held and the form check passes.
    ''' </summary>
    Private Sub HandleMouseMove2(a As Object, b As MouseEventArgs)

        ' Recomputed on each move, so any value set elsewhere is overwritten here.
        _drawOverlay = BinaryResourceReader.ReadInt32(2048) <> 0

        If MouseButtonReader.Invoke(b) = BinaryResourceReader.ReadInt32(2052) Then

            If SelfInstanceHolder067.Invoke(SharedHolder23.Invoke(Me)) Then

                ' When the pointer is below the anchor, the anchor becomes _anchorPointC and
                ' the pointer becomes _anchorPointB, floored at a stored limit. Otherwise the
                ' roles swap, so dragging works in both directions.
                If InstanceHolder56.Invoke(b) < DefaultHolder30.InvokeStatic(_anchorPoint) Then
                    If InstanceHolder56.Invoke(b) < BinaryResourceReader.ReadInt32(2056) Then
                        SelfInstanceHolder108.InvokeStatic(_anchorPointB, BinaryResourceReader.ReadInt32(2060))
                        _widths(BinaryResourceReader.ReadInt32(2064)) = BinaryResourceReader.ReadInt32(2068)
                    Else
                        SelfInstanceHolder108.InvokeStatic(_anchorPointB, InstanceHolder56.Invoke(b))
                        _widths(BinaryResourceReader.ReadInt32(2072)) = InstanceHolder56.Invoke(b)
                    End If
                    SelfInstanceHolder108.InvokeStatic(_anchorPointC, DefaultHolder30.InvokeStatic(_anchorPoint))
                Else
                    If InstanceHolder56.Invoke(b) > BinaryResourceReader.ReadInt32(2076) Then
                        SelfInstanceHolder108.InvokeStatic(_anchorPointC, BinaryResourceReader.ReadInt32(2080))
                        _widths(BinaryResourceReader.ReadInt32(2084)) = BinaryResourceReader.ReadInt32(2088)
                    Else
                        SelfInstanceHolder108.InvokeStatic(_anchorPointC, InstanceHolder56.Invoke(b))
                        _widths(BinaryResourceReader.ReadInt32(2092)) = InstanceHolder56.Invoke(b)
                    End If
                    SelfInstanceHolder108.InvokeStatic(_anchorPointB, DefaultHolder30.InvokeStatic(_anchorPoint))
                End If

                ' Same edge logic as above for the second axis, with its own limits and the
                ' _heights array.
                If SelfInstanceHolder053.Invoke(b) < DefaultHolder45.InvokeStatic(_anchorPoint) Then
                    If SelfInstanceHolder053.Invoke(b) < BinaryResourceReader.ReadInt32(2096) Then
                        SelfInstanceHolder090.InvokeStatic(_anchorPointB, BinaryResourceReader.ReadInt32(2100))
                        _heights(BinaryResourceReader.ReadInt32(2104)) = BinaryResourceReader.ReadInt32(2108)
                    Else
                        SelfInstanceHolder090.InvokeStatic(_anchorPointB, SelfInstanceHolder053.Invoke(b))
                        _heights(BinaryResourceReader.ReadInt32(2112)) = SelfInstanceHolder053.Invoke(b)
                    End If
                    SelfInstanceHolder090.InvokeStatic(_anchorPointC, DefaultHolder45.InvokeStatic(_anchorPoint))
                Else
                    If SelfInstanceHolder053.Invoke(b) > BinaryResourceReader.ReadInt32(2116) Then
                        SelfInstanceHolder090.InvokeStatic(_anchorPointC, BinaryResourceReader.ReadInt32(2120))
                        _heights(BinaryResourceReader.ReadInt32(2124)) = BinaryResourceReader.ReadInt32(2128)
                    Else
                        SelfInstanceHolder090.InvokeStatic(_anchorPointC, SelfInstanceHolder053.Invoke(b))
                        _heights(BinaryResourceReader.ReadInt32(2132)) = SelfInstanceHolder053.Invoke(b)
                    End If
                    SelfInstanceHolder090.InvokeStatic(_anchorPointB, DefaultHolder45.InvokeStatic(_anchorPoint))
                End If

                ' Applied only after both axes are updated, so clamping sees the final anchor
                ' values.
                PointClamper.Apply(_anchorPoint)

                If SelfInstanceHolder067.Invoke(InstanceHolder70.Invoke(Me)) Then
                    Dim textLabel As Label = LabelLocator.Invoke(Me)
                    Dim textParts As String() = ArrayFactory.Create(BinaryResourceReader.ReadInt32(2136))
                    textParts(BinaryResourceReader.ReadInt32(2140)) = StringResourceReader.ReadString(773)
                    ' Backslash is integer division, so fractions drop. For example 137 \ 4
                    ' gives 34.
                    textParts(BinaryResourceReader.ReadInt32(2144)) = SharedHolder32.Invoke(SelfInstanceHolder130.InvokeStatic(_xCoords(BinaryResourceReader.ReadInt32(2148)) \ _scale, StringResourceReader.ReadString(784)))
                    textParts(BinaryResourceReader.ReadInt32(2152)) = StringResourceReader.ReadString(789)
                    textParts(BinaryResourceReader.ReadInt32(2156)) = SharedHolder32.Invoke(SelfInstanceHolder130.InvokeStatic(_yCoords(BinaryResourceReader.ReadInt32(2160)) \ _scale, StringResourceReader.ReadString(784)))
                    textParts(BinaryResourceReader.ReadInt32(2164)) = StringResourceReader.ReadString(798)
                    textParts(BinaryResourceReader.ReadInt32(2168)) = SharedHolder32.Invoke(SelfInstanceHolder130.InvokeStatic(_widths(BinaryResourceReader.ReadInt32(2172)) \ _scale, StringResourceReader.ReadString(784)))
                    textParts(BinaryResourceReader.ReadInt32(2176)) = StringResourceReader.ReadString(789)
                    textParts(BinaryResourceReader.ReadInt32(2180)) = SharedHolder32.Invoke(SelfInstanceHolder130.InvokeStatic(_heights(BinaryResourceReader.ReadInt32(2184)) \ _scale, StringResourceReader.ReadString(784)))
                    textParts(BinaryResourceReader.ReadInt32(2188)) = StringResourceReader.ReadString(815)
                    SharedHolder86.Invoke(textLabel, DefaultHolder23.InvokeStatic(textParts))
                ElseIf SelfInstanceHolder067.Invoke(SelfInstanceHolder095.Invoke(Me)) Then
                    Dim textLabel As Label = LabelLocator.Invoke(Me)
                    Dim textParts As String() = ArrayFactory.Create(BinaryResourceReader.ReadInt32(2192))
                    textParts(BinaryResourceReader.ReadInt32(2196)) = StringResourceReader.ReadString(773)
                    ' Integer division binds tighter than subtraction, so only the array value
                    ' is divided before being subtracted from _command and the stored
                    ' constant.
                    textParts(BinaryResourceReader.ReadInt32(2200)) = SharedHolder32.Invoke(SelfInstanceHolder130.InvokeStatic(_command - BinaryResourceReader.ReadInt32(2204) - _xCoords(BinaryResourceReader.ReadInt32(2208)) \ _scale, StringResourceReader.ReadString(784)))
                    textParts(BinaryResourceReader.ReadInt32(2212)) = StringResourceReader.ReadString(789)
                    textParts(BinaryResourceReader.ReadInt32(2216)) = SharedHolder32.Invoke(SelfInstanceHolder130.InvokeStatic(_yCoords(BinaryResourceReader.ReadInt32(2220)) \ _scale, StringResourceReader.ReadString(784)))
                    textParts(BinaryResourceReader.ReadInt32(2224)) = StringResourceReader.ReadString(798)
                    textParts(BinaryResourceReader.ReadInt32(2228)) = SharedHolder32.Invoke(SelfInstanceHolder130.InvokeStatic(_command - BinaryResourceReader.ReadInt32(2232) - _widths(BinaryResourceReader.ReadInt32(2236)) \ _scale, StringResourceReader.ReadString(784)))
                    textParts(BinaryResourceReader.ReadInt32(2240)) = StringResourceReader.ReadString(789)
                    textParts(BinaryResourceReader.ReadInt32(2244)) = SharedHolder32.Invoke(SelfInstanceHolder130.InvokeStatic(_heights(BinaryResourceReader.ReadInt32(2248)) \ _scale, StringResourceReader.ReadString(784)))
                    textParts(BinaryResourceReader.ReadInt32(2252)) = StringResourceReader.ReadString(815)
                    SharedHolder86.Invoke(textLabel, DefaultHolder23.InvokeStatic(textParts))
                End If

                ' Both sides are always evaluated because this is And, not AndAlso. When both
                ' extents stay under their thresholds, the selection is replaced by a stored
                ' fixed size at the start coordinates.
                If SelfInstanceHolder094.InvokeStatic(_xCoords(BinaryResourceReader.ReadInt32(2256)) - _widths(BinaryResourceReader.ReadInt32(2260))) < BinaryResourceReader.ReadInt32(2264) And SelfInstanceHolder094.InvokeStatic(_yCoords(BinaryResourceReader.ReadInt32(2268)) - _heights(BinaryResourceReader.ReadInt32(2272))) < BinaryResourceReader.ReadInt32(2276) Then
                    _selection.X = _xCoords(BinaryResourceReader.ReadInt32(2280))
                    _selection.Y = _yCoords(BinaryResourceReader.ReadInt32(2284))
                    _selection.Width = BinaryResourceReader.ReadInt32(2288)
                    _selection.Height = BinaryResourceReader.ReadInt32(2292)
                End If

            End If
        End If
        ' Runs whether or not the button is pressed, so the overlay follows plain hovering
        ' too.
        OverlayRenderer.Invoke(Me, DefaultHolder20.InvokeStatic())
    End Sub
#End Region

#Region " BEDIENFELD - REC Button "

    ''' <summary>
    ''' Anything other than the form check passing only shows a message; no control or timer
    ''' state changes.
    ''' </summary>
    Private Sub HandleStartClick(a As Object, b As EventArgs)
        If SharedHolder68.Invoke(SourceFormReader.Invoke(Me)) Then
            ' A non-zero mode blocks a second start while one is already running.
            If _closeMode = 0 Then
                _closeMode = CByte(BinaryResourceReader.ReadInt32(2296))
                SharedHolder02.Invoke(SharedHolder78.Invoke(Me), BinaryResourceReader.ReadInt32(2300) <> 0)
                SharedHolder02.Invoke(SharedHolder18.Invoke(Me), BinaryResourceReader.ReadInt32(2304) <> 0)
                SharedHolder02.Invoke(SharedHolder80.Invoke(Me), BinaryResourceReader.ReadInt32(2308) <> 0)
                SharedHolder02.Invoke(InstanceHolder17.Invoke(Me), BinaryResourceReader.ReadInt32(2312) <> 0)
                SharedHolder02.Invoke(ModeFourLocator.Invoke(Me), BinaryResourceReader.ReadInt32(2316) <> 0)
                ' When _command matches neither value, no packet is sent, but the timer below
                ' still starts.
                If _command = BinaryResourceReader.ReadInt32(2320) Then
                    SendPacket(CUShort(BinaryResourceReader.ReadInt32(2324)))
                ElseIf _command = BinaryResourceReader.ReadInt32(2328) Then
                    SendPacket(CUShort(BinaryResourceReader.ReadInt32(2332)))
                End If
                ' The packet goes out before the timer starts, and _lowerLimit is passed for
                ' both timer arguments.
                SelfInstanceHolder104.Invoke(_captureTimer, _lowerLimit, _lowerLimit)
            End If
        Else
            DefaultHolder36.InvokeStatic(StringResourceReader.ReadString(818))
        End If
    End Sub

    ''' <summary>
    ''' The timer is reprogrammed first, before any state changes, so the next tick timing does
    ''' not depend on the steps below.
    ''' </summary>
    Private Sub HandleRefreshTick(a As Object, b As EventArgs)
        SelfInstanceHolder104.Invoke(_captureTimer, BinaryResourceReader.ReadInt32(2336), BinaryResourceReader.ReadInt32(2340))

        ' This is a one-way transition: once moved to the second state, this branch does not
        ' fire again until something resets _alarmState.
        If _alarmState = BinaryResourceReader.ReadInt32(2344) Then
            _alarmState = CByte(BinaryResourceReader.ReadInt32(2348))
            SelfInstanceHolder057.Invoke(InstanceHolder01.Invoke(ResourceHolder.Resource))
        End If
        If _closeMode = BinaryResourceReader.ReadInt32(2352) Then
            _closeMode = CByte(BinaryResourceReader.ReadInt32(2356))
        End If

        ' Acts only when the control is already enabled. The same control is set again at the
        ' end of this method.
        If _autoCalibrate Then
            If Global.Enabled.Invoke(SharedHolder78.Invoke(Me)) Then
                SelfInstanceHolder009.Invoke(SharedHolder78.Invoke(Me), BinaryResourceReader.ReadInt32(2360) <> 0)
            End If
        End If
        SharedHolder02.Invoke(SharedHolder18.Invoke(Me), BinaryResourceReader.ReadInt32(2364) <> 0)
        SharedHolder02.Invoke(SharedHolder80.Invoke(Me), BinaryResourceReader.ReadInt32(2368) <> 0)
        SharedHolder02.Invoke(InstanceHolder17.Invoke(Me), BinaryResourceReader.ReadInt32(2372) <> 0)
        SharedHolder02.Invoke(ModeFourLocator.Invoke(Me), BinaryResourceReader.ReadInt32(2376) <> 0)
        SharedHolder02.Invoke(SharedHolder78.Invoke(Me), BinaryResourceReader.ReadInt32(2380) <> 0)
    End Sub

#End Region

End Class
