' Keeps the fixed-scale spinners ordered, builds a timestamped log file path and appends one
' measurement line per call, closes the serial port while stopping recording, and sends command
' packets over that port. _logPath and _logSequence are set by HandleSaveTempChanged and then used
' and advanced by WriteLogEntry2, so the path must be built while saving is switched on before any
' line is written. SendPacket reuses the shared _packetBuffer on every call, and
' HandleComCloseClick resets the mode and alarm state that other handlers test.
Imports OpenCvSharp
Imports System.IO

Partial Public NotInheritable Class ImageViewerForm
    Inherits Form

    Private Sub HandleFixedScaleChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Decimal.Compare gives negative, zero or positive; when that result reaches the value
        ' read from BinaryResourceReader, the minimum is pulled down to one below the maximum, so
        ' a maximum of 100 leaves a minimum of 99.
        If Decimal.Compare(_numericUpDownScaleMinFixed.Value, _numericUpDownScaleMaxFixed.Value) >= BinaryResourceReader.ReadInt32(2940) Then
            _numericUpDownScaleMinFixed.Value = Decimal.Subtract(_numericUpDownScaleMaxFixed.Value, 1D)
        End If
    End Sub

    Private Sub HandleSaveTempChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' A new log path is built only for this check state; any other state leaves _logPath
        ' unchanged and only resets the sequence counter.
        If _checkBoxSaveTemp.CheckState = BinaryResourceReader.ReadInt32(2944) Then
            ' The pieces (folder, date, hour, minute, second, suffix) are joined with no
            ' separator, so _logFolder must carry its own trailing separator if one is needed.
            Dim parts As String() = ArrayFactory.Create(BinaryResourceReader.ReadInt32(2948))
            parts(BinaryResourceReader.ReadInt32(2952)) = _logFolder
            parts(BinaryResourceReader.ReadInt32(2956)) = Strings.Format(Now, StringResourceReader.ReadString(1638))
            Dim stamp As Date = Now
            parts(BinaryResourceReader.ReadInt32(2960)) = Strings.Format(DateAndTime.Hour(stamp), StringResourceReader.ReadString(1670))
            stamp = Now
            parts(BinaryResourceReader.ReadInt32(2964)) = Strings.Format(DateAndTime.Minute(stamp), StringResourceReader.ReadString(1677))
            stamp = Now
            parts(BinaryResourceReader.ReadInt32(2968)) = Strings.Format(DateAndTime.Second(stamp), StringResourceReader.ReadString(1684))
            parts(BinaryResourceReader.ReadInt32(2972)) = StringResourceReader.ReadString(684)
            _logPath = String.Concat(parts)
        Else
            _logSequence = BinaryResourceReader.ReadInt32(2976)
        End If
    End Sub

#Region "Timer for data"
    Private Sub WriteLogEntry2()
        ' Nothing is written unless saving is checked; the line's content depends on which radio
        ' button is selected.
        If _checkBoxSaveTemp.Checked Then
            Dim sLine As String
            If radioButtonArea.Checked Then
                Dim parts As String() = ArrayFactory.Create(BinaryResourceReader.ReadInt32(2980))
                parts(BinaryResourceReader.ReadInt32(2984)) = Strings.Format(_logSequence, StringResourceReader.ReadString(1691))
                parts(BinaryResourceReader.ReadInt32(2988)) = Strings.Format(_lastCaptureTime, StringResourceReader.ReadString(1708))
                parts(BinaryResourceReader.ReadInt32(2992)) = StringResourceReader.ReadString(720)
                ' Area extremes are divided by a Single read from resources before formatting,
                ' while the all-data branch formats _frameMax and _frameMin unscaled.
                parts(BinaryResourceReader.ReadInt32(2996)) = Convert.ToString(Strings.Format(_areaMax(BinaryResourceReader.ReadInt32(3000)) / BinaryResourceReader.ReadSingle(3004), StringResourceReader.ReadString(731)))
                parts(BinaryResourceReader.ReadInt32(3008)) = StringResourceReader.ReadString(742)
                parts(BinaryResourceReader.ReadInt32(3012)) = Convert.ToString(Strings.Format(_areaMin(BinaryResourceReader.ReadInt32(3016)) / BinaryResourceReader.ReadSingle(3020), StringResourceReader.ReadString(731)))
                sLine = String.Concat(parts)
            ElseIf radioButtonAlldata.Checked Then
                Dim parts As String() = ArrayFactory.Create(BinaryResourceReader.ReadInt32(3024))
                parts(BinaryResourceReader.ReadInt32(3028)) = Strings.Format(_logSequence, StringResourceReader.ReadString(1691))
                parts(BinaryResourceReader.ReadInt32(3032)) = Strings.Format(_lastCaptureTime, StringResourceReader.ReadString(1767))
                parts(BinaryResourceReader.ReadInt32(3036)) = StringResourceReader.ReadString(720)
                parts(BinaryResourceReader.ReadInt32(3040)) = Convert.ToString(Strings.Format(_frameMax, StringResourceReader.ReadString(731)))
                parts(BinaryResourceReader.ReadInt32(3044)) = StringResourceReader.ReadString(742)
                parts(BinaryResourceReader.ReadInt32(3048)) = Convert.ToString(Strings.Format(_frameMin, StringResourceReader.ReadString(731)))
                sLine = String.Concat(parts)
            Else
                ' With neither radio button selected the empty string is still written, so the
                ' file gets a blank line and the counter still advances.
                sLine = ""
            End If
            ' The counter steps forward and wraps back to a reset value once it reaches a limit,
            ' so sequence numbers repeat over long runs.
            _logSequence += BinaryResourceReader.ReadInt32(3052)
            If _logSequence >= BinaryResourceReader.ReadInt32(3056) Then _logSequence = BinaryResourceReader.ReadInt32(3060)
            '写入文件
            _logFileOpen = BinaryResourceReader.ReadInt32(3064) <> 0
            ' A new StreamWriter opens _logPath on every call with the system default encoding;
            ' the second argument is the append flag, and the path comes from
            ' HandleSaveTempChanged.
            _logWriter = New IO.StreamWriter(_logPath, BinaryResourceReader.ReadInt32(3068) <> 0, System.Text.Encoding.Default)
            _logWriter.WriteLine(sLine)
            _logWriter.Flush()
            InstanceHolder40.Invoke(_logWriter)
            _logFileOpen = BinaryResourceReader.ReadInt32(3072) <> 0
            sLine = StringHolder.Text
        End If
    End Sub
#End Region

#Region "Timer for update ui"
    ''' <summary>
    ''' Does everything only while the port is open; when _requestMode holds the tested value,
    ''' streaming state is also unwound before the port closes.
    ''' </summary>
    Private Sub HandleComCloseClick(ByVal sender As Object, ByVal e As EventArgs)
        'Update UI
        If serialPort1.IsOpen Then
            If _requestMode = BinaryResourceReader.ReadInt32(3076) Then
                _requestMode = CByte(BinaryResourceReader.ReadInt32(3080))
                radioButton8by8.Enabled = BinaryResourceReader.ReadInt32(3084) <> 0
                radioButton16by16.Enabled = BinaryResourceReader.ReadInt32(3088) <> 0
                ' Recording is switched off and its checkbox set through resource-read flags, and
                ' _isMirrored is reset with it.
                If checkBoxRec.Checked Then
                    checkBoxRec.Enabled = BinaryResourceReader.ReadInt32(3092) <> 0
                    checkBoxRec.Checked = BinaryResourceReader.ReadInt32(3096) <> 0
                    _isMirrored = BinaryResourceReader.ReadInt32(3100) <> 0
                End If
                ' Stop video recording
                If _isRecording Then
                    _isRecording = BinaryResourceReader.ReadInt32(3104) <> 0
                    ' The old writer is disposed before the field is replaced, so its file is
                    ' released rather than left to the replacement.
                    _videoWriter.Dispose()
                    _videoWriter = VideoWriterHolder.Video
                End If
                SelfInstanceHolder104.Invoke(_captureTimer, BinaryResourceReader.ReadInt32(3108), BinaryResourceReader.ReadInt32(3112))
            End If
            serialPort1.Close()

            ' The status label changes only if Close actually left the port closed.
            If Not serialPort1.IsOpen Then
                _comStatusLabel.BackColor = Color.FromArgb(BinaryResourceReader.ReadInt32(3116), BinaryResourceReader.ReadInt32(3120), BinaryResourceReader.ReadInt32(3124))
                _comStatusLabel.Text = StringResourceReader.ReadString(1472)
            End If

            ' The flag is reset before the sound starts; SoundPlayer.Play returns without waiting
            ' for playback to end.
            If _alarmSounding = BinaryResourceReader.ReadInt32(3128) Then
                _alarmSounding = CByte(BinaryResourceReader.ReadInt32(3132))
                Call New Media.SoundPlayer(ResourceHolder.Entry).Play()
            End If
        End If
    End Sub
#End Region

    Private Sub SendPacket(ByVal command As UShort)
        ' Received bytes still buffered are dropped before the new command goes out.
        serialPort1.DiscardInBuffer()
        Dim value As Integer = BinaryResourceReader.ReadInt32(3140)
        _packetBuffer(BinaryResourceReader.ReadInt32(3136)) = CByte(value)
        value = BinaryResourceReader.ReadInt32(3148)
        _packetBuffer(BinaryResourceReader.ReadInt32(3144)) = CByte(value)
        value = BinaryResourceReader.ReadInt32(3156)
        _packetBuffer(BinaryResourceReader.ReadInt32(3152)) = CByte(value)

        ' The command is split into two bytes, one by shifting and one by masking; CByte throws
        ' OverflowException if either result exceeds 255.
        Dim highPart As UShort = command >> BinaryResourceReader.ReadInt32(3164)
        _packetBuffer(BinaryResourceReader.ReadInt32(3160)) = CByte(highPart)
        value = command And BinaryResourceReader.ReadInt32(3172)
        _packetBuffer(BinaryResourceReader.ReadInt32(3168)) = CByte(value)
        value = BinaryResourceReader.ReadInt32(3180)
        _packetBuffer(BinaryResourceReader.ReadInt32(3176)) = CByte(value)
        ' Only the range of _packetBuffer given by the resource-read offset and count is sent, so
        ' the buffer must be at least that long.
        serialPort1.Write(_packetBuffer, BinaryResourceReader.ReadInt32(3184), BinaryResourceReader.ReadInt32(3188))
    End Sub

    ''' <summary>
    ''' Components are released only on an explicit dispose, and the Finally block makes sure the
    ''' base Form cleanup runs even if that release throws.
    ''' </summary>
    <DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
