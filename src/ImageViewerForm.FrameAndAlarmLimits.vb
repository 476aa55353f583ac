Imports OpenCvSharp

Partial Public NotInheritable Class ImageViewerForm
    Inherits System.Windows.Forms.Form

#Region "变量初始化"
#End Region

    Private Sub UpdateFrame(ByVal a As Boolean)
        ' Re-enters this same method on the UI thread with the same argument. Exit Sub keeps the
        ' worker thread from touching the labels and the image.
        If Me.InvokeRequired Then       '---为了保证控件交叉访问，调用invoke进行跨线程访问
            Dim handler As New UpdateFrameHandler(AddressOf UpdateFrame)
            Dim args() As Object = New Object(BinaryResourceReader.ReadInt32(200) - 1) {}
            args(BinaryResourceReader.ReadInt32(204)) = a
            Me.Invoke(handler, args)
            Exit Sub
        End If

        _lastCaptureTime = Date.Now

        If serialPort1.IsOpen Then
            ' The first two bytes, high byte first, are taken as the frame length. The frame is read
            ' only when it equals _expectedFrameLength; otherwise the input buffer is dropped so the next
            ' call starts clean.
            _frameLength = CUShort(serialPort1.ReadByte * 256 + serialPort1.ReadByte)
            If _frameLength = _expectedFrameLength Then
                _frameBuffer = New Byte(_frameLength - BinaryResourceReader.ReadInt32(208) + BinaryResourceReader.ReadInt32(212) - 1) {}
                Dim readCount As Integer = serialPort1.Read(_frameBuffer, BinaryResourceReader.ReadInt32(216), _frameLength)      '----读取一帧
                ' A reply can arrive in several pieces: read on until the whole frame is in.
                Do While readCount < _frameLength
                    readCount += serialPort1.Read(_frameBuffer, BinaryResourceReader.ReadInt32(216) + readCount, _frameLength - readCount)
                Loop

                ' The header and trailer bytes are checked at positions counted from
                ' _expectedFrameLength, which equals _frameLength here. The last check compares against
                ' _gridSide, so a reply to a different request is rejected.
                If _frameBuffer(BinaryResourceReader.ReadInt32(220)) = BinaryResourceReader.ReadInt32(224) And _frameBuffer(BinaryResourceReader.ReadInt32(228)) = BinaryResourceReader.ReadInt32(232) And _frameBuffer(_expectedFrameLength - BinaryResourceReader.ReadInt32(236)) = BinaryResourceReader.ReadInt32(240) _
                And _frameBuffer(_expectedFrameLength - BinaryResourceReader.ReadInt32(244)) = BinaryResourceReader.ReadInt32(248) And _frameBuffer(_expectedFrameLength - BinaryResourceReader.ReadInt32(252)) = _gridSide Then            '----帧头检测

                    Dim row As UShort
                    Dim highPart As Short, lowPart As Short
                    Dim lastRow As UShort = CUShort(_lastPixel)

                    ' Each value is built from two bytes, the high one shifted and then added.
                    ' _readings needs at least _lastPixel + 1 elements.
                    For row = CUShort(BinaryResourceReader.ReadInt32(256)) To lastRow Step CUShort(BinaryResourceReader.ReadInt32(280))
                        highPart = _frameBuffer(BinaryResourceReader.ReadInt32(260) * row + BinaryResourceReader.ReadInt32(264))
                        lowPart = _frameBuffer(BinaryResourceReader.ReadInt32(268) * row + BinaryResourceReader.ReadInt32(272))
                        highPart = highPart << BinaryResourceReader.ReadInt32(276)
                        _readings(row) = highPart + lowPart
                    Next
                    ' The sort works on the copy, so _readings keeps its row order for drawing.
                    Array.Copy(_readings, _sortedReadings, _lastPixel + BinaryResourceReader.ReadInt32(284))                    '----------拷贝给修复矩阵准备用
                    Array.Sort(_sortedReadings)                                                       '----------排序用于去除噪声
                    highPart = CShort(BinaryResourceReader.ReadInt32(288))
                    lowPart = CShort(BinaryResourceReader.ReadInt32(292))
                    UpdateHistory()
                    If _firEnabled Then
                        ApplyFir()
                    End If
                    If _iirEnabled Then
                        ApplyIir()
                    End If
                    ' _frameMax holds the frame maximum and _frameMin the minimum. Both are
                    ' taken after the history, FIR and IIR steps.
                    _frameMax = CSng(Linq.Enumerable.Max(_readings) / BinaryResourceReader.ReadDouble(296))
                    _frameMin = CSng(Linq.Enumerable.Min(_readings) / BinaryResourceReader.ReadDouble(304))
                    _hasFrame = BinaryResourceReader.ReadInt32(312) <> 0
                    row = CUShort(BinaryResourceReader.ReadInt32(316))
                Else
                    _hasFrame = BinaryResourceReader.ReadInt32(320) <> 0
                End If
                If _hasFrame Then
                    DrawOverlay()
                    If _isRecording Then
                        ' _videoWriter must already be open whenever _isRecording is set.
                        _videoWriter.Write(_frame)
                    End If
                    ProcessFrame()
                    WriteLogEntry2()
                    lbPixelMax.Text = Format(_frameMax, StringResourceReader.ReadString(571))
                    lbPixelMin.Text = Format(_frameMin, StringResourceReader.ReadString(571))
                End If
            Else
                serialPort1.DiscardInBuffer()
            End If
        End If
        If serialPort1.IsOpen AndAlso _requestMode = BinaryResourceReader.ReadInt32(324) Then
            _hasFrame = BinaryResourceReader.ReadInt32(328) <> 0

            ' The Return stops a second request from being sent in the same call.
            If _gridSide = BinaryResourceReader.ReadInt32(332) Then
                SendPacket(CUShort(BinaryResourceReader.ReadInt32(336)))
                Return
            End If
            If _gridSide = BinaryResourceReader.ReadInt32(340) Then
                SendPacket(CUShort(BinaryResourceReader.ReadInt32(344)))
            End If
        End If
    End Sub

    Private Sub OnLeftValueChanged(ByVal a As Object, ByVal b As EventArgs)
        ' The lower limit is widened by the hysteresis. For example, limit 20 and hysteresis 2
        ' scale 18. CShort throws if the scaled value leaves the Short range.
        _lowAlarmLevel = CShort((numericUpDownAlarmLowerlimit.Value - numericUpDownHysteresis.Value) * New Decimal(CLng(BinaryResourceReader.ReadInt32(348))))
    End Sub

    Private Sub OnTopValueChanged(ByVal a As Object, ByVal b As EventArgs)
        _highAlarmLevel = CShort((numericUpDownAlamUpperlimit.Value + numericUpDownHysteresis.Value) * New Decimal(CLng(BinaryResourceReader.ReadInt32(352))))
    End Sub

    Private Sub OnOffsetsChanged(ByVal a As Object, ByVal b As EventArgs)
        ' The hysteresis moves both thresholds, so both are recomputed here.
        _lowAlarmLevel = CShort((numericUpDownAlarmLowerlimit.Value - numericUpDownHysteresis.Value) * New Decimal(CLng(BinaryResourceReader.ReadInt32(356))))
        _highAlarmLevel = CShort((numericUpDownAlamUpperlimit.Value + numericUpDownHysteresis.Value) * New Decimal(CLng(BinaryResourceReader.ReadInt32(360))))
    End Sub

    Private Sub OnFormLoad2(ByVal a As Object, ByVal b As EventArgs)
        If Not checkBoxAlarmSoundOff.Enabled Then
            _alarmSounding = CByte(BinaryResourceReader.ReadInt32(364))
        End If
    End Sub
End Class
