Imports OpenCvSharp

Partial Public NotInheritable Class ImageViewerForm
    Inherits Form

    Private NotInheritable Class LevelSampleArrayHolder
        Friend Shared Items As LevelSample()
    End Class

    ''' <summary>
    ''' The 0 to 255 level of a raw reading within the display range low to high.
    ''' </summary>
    Private Function ComputeLevel(value As Single, low As Single, high As Single) As Single
        ' Clamps the scaled value to 0 to 255 and treats a range under 1 as 1, which avoids
        ' division by zero. Value 300 with low 200 and high 400 gives 100 * 255 / 200 = 127.5.
        Return Math.Min(Math.Max((value - low) * 255 / Math.Max(high - low, 1), 0), 255)
    End Function

    ''' <summary>
    ''' Sets the display range: with auto scale, the mean of the last frames' minima and maxima;
    ''' otherwise the fixed values in raw units.
    ''' </summary>
    Private Sub UpdateHistory()
        If _autoScaleCheckBox.Checked Then
            ' _sortedReadings is ascending, so index 0 holds the frame minimum and _lastPixel the
            ' maximum.
            _minHistory(_historyIndex) = _sortedReadings(0)
            _maxHistory(_historyIndex) = _sortedReadings(_lastPixel)
            _historyIndex = CByte((_historyIndex + 1) Mod _minHistory.Length)
            ' After the first wrap every slot holds a real value. Before that only the filled
            ' slots are averaged, for example 3 of 8 after three frames.
            _historyFull = _historyFull OrElse _historyIndex = 0
            Dim count As Integer = If(_historyFull, _minHistory.Length, _historyIndex)
            _displayMin = _minHistory.Take(count).Average()
            _displayMax = _maxHistory.Take(count).Average()
        Else
            ' Fixed limits are multiplied by 10 to reach raw units, so 25.0 becomes 250.
            _displayMin = _numericUpDownScaleMinFixed.Value * 10
            _displayMax = _numericUpDownScaleMaxFixed.Value * 10
        End If
    End Sub

    ''' <summary>
    ''' Raises the alarm when the frame's, or in area mode the area's, reading passes a checked
    ''' limit, and clears it once the reading is back by twice the hysteresis.
    ''' </summary>
    Private Sub ProcessFrame()
        ' In area mode the extremes come from DrawOverlay, which UpdateFrame runs before this
        ' method.
        Dim hottest As Integer = If(radioButtonArea.Checked, _areaMax(0), _readings.Max())
        Dim coldest As Integer = If(radioButtonArea.Checked, _areaMin(0), _readings.Min())
        Dim band As Integer = CInt(numericUpDownHysteresis.Value * 20)
        ' The sound and the snapshot happen only on the change from clear to raised, not on every
        ' frame while the alarm stays raised.
        If _alarmRaised = 0 Then
            If (checkBoxHighArea1.Checked AndAlso hottest > _highAlarmLevel) OrElse (checkBoxLowArea1.Checked AndAlso coldest < _lowAlarmLevel) Then
                _alarmRaised = 1
                If Not checkBoxAlarmSoundOff.Checked Then
                    _alarmSounding = 1
                    Call New Media.SoundPlayer(ResourceHolder.Resource).Play()
                End If
                If checkBoxSaveAlarm.Checked Then
                    Cv2.ImWrite(IO.Path.Combine(_alarmFolder, "alarm_" & Now.ToString("yyyyMMdd_HHmmss_fff") & ".png"), _frame)
                End If
            End If
        ElseIf Not (checkBoxHighArea1.Checked AndAlso hottest >= _highAlarmLevel - band) AndAlso Not (checkBoxLowArea1.Checked AndAlso coldest <= _lowAlarmLevel + band) Then
            _alarmRaised = 0
            _alarmSounding = 0
        End If
    End Sub

    Private Sub HandleFindComClick(sender As Object, e As EventArgs)
        _comPortComboBox.Items.Clear()
        _comPortComboBox.Items.AddRange(IO.Ports.SerialPort.GetPortNames())
        ' With no ports found the list stays empty and nothing is selected.
        If _comPortComboBox.Items.Count > 0 Then _comPortComboBox.SelectedIndex = 0
    End Sub

    Private Sub HandleComOpenClick(sender As Object, e As EventArgs)
        Try
            serialPort1.PortName = _comPortComboBox.Text
            ' If Open throws, the message is shown and the status label keeps its previous state.
            serialPort1.Open()
            _comStatusLabel.BackColor = Color.Lime
            _comStatusLabel.Text = serialPort1.PortName
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub HandleIirCheckedChanged(sender As Object, e As EventArgs)
        If checkBoxIir.Checked Then
            ' SampleCount is zeroed whenever filtering is switched on, before _iirEnabled lets
            ' UpdateFrame call ApplyIir.
            SignalFilter.SampleCount = 0
        End If
        _iirEnabled = checkBoxIir.Checked
    End Sub

    Private Sub HandleRecCheckedChanged(sender As Object, e As EventArgs)
        If checkBoxRec.Checked Then
            ' The video size is taken from the current _frame, so recording relies on a frame
            ' already having been drawn.
            _videoWriter = New VideoWriter(IO.Path.Combine(_videoFolder, "video_" & Now.ToString("yyyyMMdd_HHmmss") & ".avi"), FourCC.MJPG, _framesPerSecond, _frame.Size())
            _isRecording = True
        ElseIf _isRecording Then
            _isRecording = False
            _videoWriter.Dispose()
            _videoWriter = VideoWriterHolder.Video
        End If
    End Sub

    Private Sub HandleCaptureClick(sender As Object, e As EventArgs)
        Cv2.ImWrite(IO.Path.Combine(_captureFolder, "capture_" & Now.ToString("yyyyMMdd_HHmmss_fff") & ".png"), _frame)
    End Sub
End Class
