' Handles a pointer action that marks a rectangular image region, a start control that begins
' serial requests, and a timer tick that ends a request cycle. HandleMouseMove2 orders the
' rectangle's corners around _anchorPoint, records the moving corner in _endX and _endY, and
' writes start and end coordinates, scaled down by _scale, into a label. HandleStartClick acts
' only when the serial port is open and _requestMode is zero: it sets _requestMode, locks
' controls, sends a packet chosen by _gridSide, then starts _captureTimer. HandleRefreshTick
' resets the timer, may play a sound once, moves _requestMode on and restores the controls, so
' _requestMode is the state the two handlers share.
Partial Public NotInheritable Class ImageViewerForm
    Inherits System.Windows.Forms.Form

    'bildausschnitt

#Region " Control Bildausschnitt "

    ''' <summary>
    ''' The region logic runs only when the button read through MouseButtonReader equals a stored
    ''' value and the area option is checked, but the drag flag and the cursor are set on every call
    ''' whatever the button.
    ''' </summary>
    Private Sub HandleMouseMove2(a As Object, b As MouseEventArgs)

        ' Set before any check, so even a call with a non-matching button updates _isDragging.
        _isDragging = BinaryResourceReader.ReadInt32(2048) <> 0

        If MouseButtonReader.Invoke(b) = BinaryResourceReader.ReadInt32(2052) Then

            If radioButtonArea.Checked Then

                ' When the pointer is below the anchor, the anchor becomes _selectionBottomRight and
                ' the pointer becomes _selectionTopLeft, floored at a stored limit. Otherwise the
                ' roles swap, so dragging works in both directions.
                If b.X < _anchorPoint.X Then
                    ' Example: with _anchorPoint.X at 100 and b.X at 40, and 40 not below the
                    ' limit, _selectionTopLeft.X becomes 40 and _selectionBottomRight.X stays 100,
                    ' so the corners are ordered whichever way the pointer moved.
                    If b.X < BinaryResourceReader.ReadInt32(2056) Then
                        _selectionTopLeft.X = BinaryResourceReader.ReadInt32(2060)
                        _endX(BinaryResourceReader.ReadInt32(2064)) = BinaryResourceReader.ReadInt32(2068)
                    Else
                        _selectionTopLeft.X = b.X
                        _endX(BinaryResourceReader.ReadInt32(2072)) = b.X
                    End If
                    _selectionBottomRight.X = _anchorPoint.X
                Else
                    ' This branch also takes b.X equal to _anchorPoint.X, which gives both corners
                    ' the same X and a rectangle of zero width.
                    If b.X > BinaryResourceReader.ReadInt32(2076) Then
                        _selectionBottomRight.X = BinaryResourceReader.ReadInt32(2080)
                        _endX(BinaryResourceReader.ReadInt32(2084)) = BinaryResourceReader.ReadInt32(2088)
                    Else
                        _selectionBottomRight.X = b.X
                        _endX(BinaryResourceReader.ReadInt32(2092)) = b.X
                    End If
                    _selectionTopLeft.X = _anchorPoint.X
                End If

                ' Same edge logic as above for the second axis, with its own limits and the
                ' _endY array.
                If b.Y < _anchorPoint.Y Then
                    If b.Y < BinaryResourceReader.ReadInt32(2096) Then
                        _selectionTopLeft.Y = BinaryResourceReader.ReadInt32(2100)
                        _endY(BinaryResourceReader.ReadInt32(2104)) = BinaryResourceReader.ReadInt32(2108)
                    Else
                        _selectionTopLeft.Y = b.Y
                        _endY(BinaryResourceReader.ReadInt32(2112)) = b.Y
                    End If
                    _selectionBottomRight.Y = _anchorPoint.Y
                Else
                    If b.Y > BinaryResourceReader.ReadInt32(2116) Then
                        _selectionBottomRight.Y = BinaryResourceReader.ReadInt32(2120)
                        _endY(BinaryResourceReader.ReadInt32(2124)) = BinaryResourceReader.ReadInt32(2128)
                    Else
                        _selectionBottomRight.Y = b.Y
                        _endY(BinaryResourceReader.ReadInt32(2132)) = b.Y
                    End If
                    _selectionTopLeft.Y = _anchorPoint.Y
                End If

                ' Called only after both axes are computed, so the corners above use _anchorPoint
                ' as it stood before this call.
                PointClamper.Apply(_anchorPoint)

                ' Both branches build the label text from literal pieces and the start and end
                ' pairs. If neither option is checked, the label keeps its old text.
                If radioButtonNormal.Checked Then
                    Dim textLabel As Label = LabelLocator.Invoke(Me)
                    Dim textParts As String() = ArrayFactory.Create(BinaryResourceReader.ReadInt32(2136))
                    textParts(BinaryResourceReader.ReadInt32(2140)) = StringResourceReader.ReadString(773)
                    ' The backslash is integer division, so fractions are dropped: with _scale 2,
                    ' both 250 and 251 show as 125. _scale must be nonzero, since integer division
                    ' by zero throws.
                    textParts(BinaryResourceReader.ReadInt32(2144)) = Convert.ToString(Strings.Format(_startX(BinaryResourceReader.ReadInt32(2148)) \ _scale, StringResourceReader.ReadString(784)))
                    textParts(BinaryResourceReader.ReadInt32(2152)) = StringResourceReader.ReadString(789)
                    textParts(BinaryResourceReader.ReadInt32(2156)) = Convert.ToString(Strings.Format(_startY(BinaryResourceReader.ReadInt32(2160)) \ _scale, StringResourceReader.ReadString(784)))
                    textParts(BinaryResourceReader.ReadInt32(2164)) = StringResourceReader.ReadString(798)
                    textParts(BinaryResourceReader.ReadInt32(2168)) = Convert.ToString(Strings.Format(_endX(BinaryResourceReader.ReadInt32(2172)) \ _scale, StringResourceReader.ReadString(784)))
                    textParts(BinaryResourceReader.ReadInt32(2176)) = StringResourceReader.ReadString(789)
                    textParts(BinaryResourceReader.ReadInt32(2180)) = Convert.ToString(Strings.Format(_endY(BinaryResourceReader.ReadInt32(2184)) \ _scale, StringResourceReader.ReadString(784)))
                    textParts(BinaryResourceReader.ReadInt32(2188)) = StringResourceReader.ReadString(815)
                    textLabel.Text = String.Concat(textParts)
                ElseIf radioButtonMirror.Checked Then
                    Dim textLabel As Label = LabelLocator.Invoke(Me)
                    Dim textParts As String() = ArrayFactory.Create(BinaryResourceReader.ReadInt32(2192))
                    textParts(BinaryResourceReader.ReadInt32(2196)) = StringResourceReader.ReadString(773)
                    ' Integer division binds tighter than subtraction, so only the array value
                    ' is divided before being subtracted from _gridSide and the stored
                    ' constant.
                    textParts(BinaryResourceReader.ReadInt32(2200)) = Convert.ToString(Strings.Format(_gridSide - BinaryResourceReader.ReadInt32(2204) - _startX(BinaryResourceReader.ReadInt32(2208)) \ _scale, StringResourceReader.ReadString(784)))
                    textParts(BinaryResourceReader.ReadInt32(2212)) = StringResourceReader.ReadString(789)
                    textParts(BinaryResourceReader.ReadInt32(2216)) = Convert.ToString(Strings.Format(_startY(BinaryResourceReader.ReadInt32(2220)) \ _scale, StringResourceReader.ReadString(784)))
                    textParts(BinaryResourceReader.ReadInt32(2224)) = StringResourceReader.ReadString(798)
                    ' The end X is mirrored the same way as the start X, so both X values shown
                    ' come from the same reversed axis while the Y values stay as stored.
                    textParts(BinaryResourceReader.ReadInt32(2228)) = Convert.ToString(Strings.Format(_gridSide - BinaryResourceReader.ReadInt32(2232) - _endX(BinaryResourceReader.ReadInt32(2236)) \ _scale, StringResourceReader.ReadString(784)))
                    textParts(BinaryResourceReader.ReadInt32(2240)) = StringResourceReader.ReadString(789)
                    textParts(BinaryResourceReader.ReadInt32(2244)) = Convert.ToString(Strings.Format(_endY(BinaryResourceReader.ReadInt32(2248)) \ _scale, StringResourceReader.ReadString(784)))
                    textParts(BinaryResourceReader.ReadInt32(2252)) = StringResourceReader.ReadString(815)
                    textLabel.Text = String.Concat(textParts)
                End If

                ' If the start and end lie closer than the stored thresholds on both axes,
                ' _selection is set at the start point with a stored fixed size. Otherwise this
                ' method leaves _selection unchanged. And evaluates both comparisons, so every
                ' array read here runs every time.
                If Math.Abs(_startX(BinaryResourceReader.ReadInt32(2256)) - _endX(BinaryResourceReader.ReadInt32(2260))) < BinaryResourceReader.ReadInt32(2264) And Math.Abs(_startY(BinaryResourceReader.ReadInt32(2268)) - _endY(BinaryResourceReader.ReadInt32(2272))) < BinaryResourceReader.ReadInt32(2276) Then
                    _selection.X = _startX(BinaryResourceReader.ReadInt32(2280))
                    _selection.Y = _startY(BinaryResourceReader.ReadInt32(2284))
                    _selection.Width = BinaryResourceReader.ReadInt32(2288)
                    _selection.Height = BinaryResourceReader.ReadInt32(2292)
                End If

            End If
        End If
        ' Runs on every call, including calls whose button check failed.
        Cursor = Cursors.Default
    End Sub
#End Region

#Region " BEDIENFELD - REC Button "

    ''' <summary>
    ''' Starts a request cycle; the lock it sets is released by HandleRefreshTick.
    ''' </summary>
    Private Sub HandleStartClick(a As Object, b As EventArgs)
        If serialPort1.IsOpen Then
            ' Zero marks the idle state. Any other value makes further clicks do nothing until
            ' HandleRefreshTick changes _requestMode.
            If _requestMode = 0 Then
                _requestMode = CByte(BinaryResourceReader.ReadInt32(2296))
                ' These enabled states hold until HandleRefreshTick sets the same five controls
                ' from its own stored values.
                checkBoxRec.Enabled = BinaryResourceReader.ReadInt32(2300) <> 0
                btInc.Enabled = BinaryResourceReader.ReadInt32(2304) <> 0
                btDec.Enabled = BinaryResourceReader.ReadInt32(2308) <> 0
                radioButton8by8.Enabled = BinaryResourceReader.ReadInt32(2312) <> 0
                radioButton16by16.Enabled = BinaryResourceReader.ReadInt32(2316) <> 0
                ' When _gridSide matches neither value, no packet is sent, but the timer below
                ' still starts.
                If _gridSide = BinaryResourceReader.ReadInt32(2320) Then
                    SendPacket(CUShort(BinaryResourceReader.ReadInt32(2324)))
                ElseIf _gridSide = BinaryResourceReader.ReadInt32(2328) Then
                    SendPacket(CUShort(BinaryResourceReader.ReadInt32(2332)))
                End If
                ' The packet goes out before the timer starts, and _requestInterval is passed for
                ' both timer arguments.
                SelfInstanceHolder104.Invoke(_captureTimer, _requestInterval, _requestInterval)
            End If
        Else
            ' With the port closed, only the message appears: no state changes and the timer does
            ' not start.
            MessageBox.Show(StringResourceReader.ReadString(818))
        End If
    End Sub

    ''' <summary>
    ''' Ends a cycle started by HandleStartClick and returns the controls to their idle state.
    ''' </summary>
    Private Sub HandleRefreshTick(a As Object, b As EventArgs)
        ' Uses the same helper as HandleStartClick but with stored values in place of
        ' _requestInterval, and runs first on each tick.
        SelfInstanceHolder104.Invoke(_captureTimer, BinaryResourceReader.ReadInt32(2336), BinaryResourceReader.ReadInt32(2340))

        ' This is a one-way transition: once moved to the second state, this branch does not
        ' fire again until something resets _alarmSounding.
        If _alarmSounding = BinaryResourceReader.ReadInt32(2344) Then
            _alarmSounding = CByte(BinaryResourceReader.ReadInt32(2348))
            ' Each time this runs it makes a new SoundPlayer, and Play returns without waiting for
            ' the sound to end.
            Call New Media.SoundPlayer(ResourceHolder.Resource).Play()
        End If
        ' Only this one stored value moves _requestMode on, so any other nonzero value keeps
        ' HandleStartClick ignoring clicks.
        If _requestMode = BinaryResourceReader.ReadInt32(2352) Then
            _requestMode = CByte(BinaryResourceReader.ReadInt32(2356))
        End If

        ' The record box is changed only while recording and only if it is checked, so an
        ' unchecked box is left alone.
        If _isRecording Then
            If checkBoxRec.Checked Then
                checkBoxRec.Checked = BinaryResourceReader.ReadInt32(2360) <> 0
            End If
        End If
        ' These five enabled states are applied on every tick, whatever the branches above did.
        btInc.Enabled = BinaryResourceReader.ReadInt32(2364) <> 0
        btDec.Enabled = BinaryResourceReader.ReadInt32(2368) <> 0
        radioButton8by8.Enabled = BinaryResourceReader.ReadInt32(2372) <> 0
        radioButton16by16.Enabled = BinaryResourceReader.ReadInt32(2376) <> 0
        checkBoxRec.Enabled = BinaryResourceReader.ReadInt32(2380) <> 0
    End Sub

#End Region

End Class
