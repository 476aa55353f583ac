' Builds a colour-mapped level bar and manages the grid size and the rectangular area selection
' for this form. DrawHeatBar computes a byte level for each record in _areaRecords, copies the
' levels into _heatBarLevels, then converts, colour-maps, flips and resizes _heatBar before
' showing it, and the filter buttons step _filterIndex and redraw. InitializeGrid sets _gridSide
' and derives _lastPixel, the filters, _scale and the buffers from it. The selection code divides
' by _scale and multiplies by _gridSide, so InitializeGrid needs to have run first.
' OnMouseDownSelect stores a drag anchor, and UpdateSelection fills _selection, computes the first
' cell and writes a coordinate label.
Imports OpenCvSharp

Partial Public NotInheritable Class ImageViewerForm
    Inherits System.Windows.Forms.Form

    Private Sub DrawHeatBar()

        ' Both loops are Do...Loop While, so each body runs at least once even when the start
        ' index is already past the end bound.
        Dim index As Integer = BinaryResourceReader.ReadInt32(1612)
        Do
            ' CByte rounds the level and throws OverflowException if ComputeLevel returns a value
            ' outside 0 to 255.
            _areaRecords(index).Value.Item0 = CByte(ComputeLevel(index, BinaryResourceReader.ReadSingle(1616), BinaryResourceReader.ReadSingle(1620)))
            index += BinaryResourceReader.ReadInt32(1624)
        Loop While index <= BinaryResourceReader.ReadInt32(1628)

        Dim sampleIndex As Integer = BinaryResourceReader.ReadInt32(1632)
        Do
            ' Each record is written into the level Mat at the same index, so every index in the
            ' range must be valid in both _areaRecords and _heatBarLevels.
            _heatBarLevels.Set(Of LevelSample)(sampleIndex, _areaRecords(sampleIndex))
            sampleIndex += BinaryResourceReader.ReadInt32(1636)
        Loop While sampleIndex <= BinaryResourceReader.ReadInt32(1640)

        ' The conversion writes _heatBar, which the colour map, flip and resize below then
        ' change in place. Reordering them changes what is shown.
        Cv2.CvtColor(_heatBarLevels, _heatBar, CType(BinaryResourceReader.ReadInt32(1644), ColorConversionCodes), BinaryResourceReader.ReadInt32(1648))
        ' _filterIndex is used directly as the OpenCV colour map, which is why both filter
        ' handlers bound it before redrawing.
        Cv2.ApplyColorMap(_heatBar, _heatBar, CType(_filterIndex, ColormapTypes))
        Cv2.Flip(_heatBar, _heatBar, CType(BinaryResourceReader.ReadInt32(1652), FlipMode))
        Dim source As InputArray = _heatBar
        Dim destination As OutputArray = _heatBar
        Dim targetSize As New OpenCvSharp.Size
        SizeInitializer.Initialize(targetSize)
        ' Source and destination are both _heatBar, so the result replaces the bar that the
        ' picture box is given next.
        DefaultHolder08.Execute(source, destination, targetSize, BinaryResourceReader.ReadDouble(1656), BinaryResourceReader.ReadDouble(1664), CType(BinaryResourceReader.ReadInt32(1672), InterpolationFlags))

        _heatBarPictureBox.ImageIpl = _heatBar
    End Sub
    ''' <summary>
    ''' Steps _filterIndex down, stopping at a lower bound. The label shows the enum member name, or
    ''' just the number when no member has that value.
    ''' </summary>
    Private Sub OnFilterUpClick(sender As Object, e As EventArgs)
        If (_filterIndex > BinaryResourceReader.ReadInt32(1676)) Then
            _filterIndex -= BinaryResourceReader.ReadInt32(1680)
        End If

        labelColorSchemes.Text = CType(_filterIndex, ColormapTypes).ToString()

        DrawHeatBar()

    End Sub
    Private Sub OnFilterDownClick(sender As Object, e As EventArgs)
        ' The upper bound keeps the increment within the colour schemes the cast in DrawHeatBar
        ' accepts.
        If (_filterIndex < BinaryResourceReader.ReadInt32(1684)) Then
            ' The step is applied only when the index is below the bound, so repeated clicks at
            ' the top change nothing and only redraw.
            _filterIndex += BinaryResourceReader.ReadInt32(1688)
        End If

        labelColorSchemes.Text = CType(_filterIndex, ColormapTypes).ToString()

        DrawHeatBar()

    End Sub
    ''' <summary>
    ''' Everything after the mode branch depends on _gridSide, so this should run whenever the grid
    ''' mode changes and before any selection is computed.
    ''' </summary>
    Private Sub InitializeGrid(sender As Object, e As EventArgs)
        ' If neither mode is checked, _gridSide and _expectedFrameLength keep their previous values.
        If radioButton8by8.Checked Then
            _gridSide = BinaryResourceReader.ReadInt32(1692)
            _expectedFrameLength = BinaryResourceReader.ReadInt32(1696)

        ElseIf radioButton16by16.Checked Then

            _gridSide = BinaryResourceReader.ReadInt32(1700)
            _expectedFrameLength = BinaryResourceReader.ReadInt32(1704)
        End If
        ' This is derived from the square of the grid side. For example, _gridSide = 8 gives 64
        ' minus the offset.
        _lastPixel = _gridSide * _gridSide - BinaryResourceReader.ReadInt32(1708)

        SignalFilter.Channels = ChannelArrayHolder.Items
        FilterBank.Channels = ItemListHolder.Items
        _readings = ShortArrayHolder.Samples
        _sortedReadings = ShortArrayHolder.Samples
        _blockRecords = LevelSampleArrayHolder.Items

        ' The filters are sized from _gridSide. This must come after the mode branch above.
        SignalFilter.Initialize(CUInt(_gridSide))
        FilterBank.Initialize(CUInt(_gridSide))

        ' _scale is computed after both filters are initialised for the new grid side.
        ' UpdateSelection divides pixel positions by it to get cells.
        _scale = ScaleConverter.Execute(ComputeScaledValue())

        ' Each call replaces these buffers with new arrays sized from _lastPixel, so values read
        ' for the previous grid size are not carried over.
        _readings = ShortArrayFactory.Create(_lastPixel + BinaryResourceReader.ReadInt32(1712))
        _sortedReadings = ShortArrayFactory.Create(_lastPixel + BinaryResourceReader.ReadInt32(1716))
        ' VB array bounds are upper indices, so the -1 gives exactly _lastPixel plus the offset
        ' elements.
        _blockRecords = New LevelSample(_lastPixel + BinaryResourceReader.ReadInt32(1720) - 1) {}

    End Sub
    ''' <summary>
    ''' Only one mouse button starts a selection, and only in area mode. The anchor is stored as
    ''' both the drag origin and the first start coordinate.
    ''' </summary>
    Private Sub OnMouseDownSelect(sender As Object, e As MouseEventArgs)
        If CInt(MouseButtonReader.Invoke(e)) = BinaryResourceReader.ReadInt32(1724) Then

            If radioButtonArea.Checked Then

                Cursor = Cursors.Cross
                ' The flag is the result of comparing a stored integer with zero, not a literal
                ' True.
                _isDragging = BinaryResourceReader.ReadInt32(1728) <> 0
                _anchorPoint = New System.Drawing.Point(e.X, e.Y)

                _startX(BinaryResourceReader.ReadInt32(1732)) = _anchorPoint.X

                _startY(BinaryResourceReader.ReadInt32(1736)) = _anchorPoint.Y

            ElseIf radioButtonAlldata.Checked Then

            End If
        End If
    End Sub
    ''' <summary>
    ''' Start and end X are set to fixed values, and start and end Y are set only for the two grid
    ''' sides tested. Any other grid side leaves Y from earlier calls.
    ''' </summary>
    Private Sub UpdateSelection()
        _startX(BinaryResourceReader.ReadInt32(1740)) = BinaryResourceReader.ReadInt32(1744)
        _endX(BinaryResourceReader.ReadInt32(1748)) = BinaryResourceReader.ReadInt32(1752)

        If (_gridSide = BinaryResourceReader.ReadInt32(1756)) Then

            _startY(BinaryResourceReader.ReadInt32(1760)) = BinaryResourceReader.ReadInt32(1764)
            _endY(BinaryResourceReader.ReadInt32(1768)) = BinaryResourceReader.ReadInt32(1772)

        ElseIf (_gridSide = BinaryResourceReader.ReadInt32(1776)) Then

            _startY(BinaryResourceReader.ReadInt32(1780)) = BinaryResourceReader.ReadInt32(1784)
            _endY(BinaryResourceReader.ReadInt32(1788)) = BinaryResourceReader.ReadInt32(1792)

        End If
        ' _selection is rebuilt from the start and end arrays on every call, not from the mouse
        ' anchor directly.
        _selection.X = _startX(BinaryResourceReader.ReadInt32(1796))
        _selection.Y = _startY(BinaryResourceReader.ReadInt32(1800))
        ' _endX and _endY hold the far edge, not a size. The width and height here are edge
        ' minus anchor.
        _selection.Width = _endX(BinaryResourceReader.ReadInt32(1804)) - _startX(BinaryResourceReader.ReadInt32(1808))
        _selection.Height = _endY(BinaryResourceReader.ReadInt32(1812)) - _startY(BinaryResourceReader.ReadInt32(1816))

        If radioButtonNormal.Checked Then

            ' Integer division turns pixels into cells, and the index is row-major. For example,
            ' with _scale 10, x 35, y 22 and _gridSide 8, the result is 3 + 2 * 8 = 19.
            _areaFirstCell(BinaryResourceReader.ReadInt32(1820)) = _areaLeft(BinaryResourceReader.ReadInt32(1824)) \ _scale + (_areaTop(BinaryResourceReader.ReadInt32(1828)) \ _scale) * _gridSide

        ElseIf radioButtonMirror.Checked Then

            ' Mirror mode reflects the column. Because \ binds tighter than - and +, the column is
            ' _areaLeft \ _scale before it is subtracted from _gridSide minus the offset. With
            ' _scale 10 and x 35, column 3 becomes _gridSide minus the offset minus 3, and the row
            ' term is added unchanged.
            _areaFirstCell(BinaryResourceReader.ReadInt32(1832)) = _gridSide - BinaryResourceReader.ReadInt32(1836) - _areaLeft(BinaryResourceReader.ReadInt32(1840)) \ _scale + (_areaTop(BinaryResourceReader.ReadInt32(1844)) \ _scale) * _gridSide

        End If
        If radioButtonNormal.Checked Then

            ' The first cell above comes from _areaLeft and _areaTop, but the label is built from
            ' the start and end arrays. The two can disagree if those arrays differ.
            Dim targetLabel As Label = LabelLocator.Invoke(Me)
            Dim parts As String() = ArrayFactory.Create(BinaryResourceReader.ReadInt32(1848))
            parts(BinaryResourceReader.ReadInt32(1852)) = StringResourceReader.ReadString(773)
            ' Each coordinate is converted from pixels to cells by integer division before it is
            ' formatted, so the label shows cell indices.
            parts(BinaryResourceReader.ReadInt32(1856)) = Convert.ToString(Strings.Format(_startX(BinaryResourceReader.ReadInt32(1860)) \ _scale, StringResourceReader.ReadString(784)))
            parts(BinaryResourceReader.ReadInt32(1864)) = StringResourceReader.ReadString(789)
            parts(BinaryResourceReader.ReadInt32(1868)) = Convert.ToString(Strings.Format(_startY(BinaryResourceReader.ReadInt32(1872)) \ _scale, StringResourceReader.ReadString(784)))
            parts(BinaryResourceReader.ReadInt32(1876)) = StringResourceReader.ReadString(798)
            parts(BinaryResourceReader.ReadInt32(1880)) = Convert.ToString(Strings.Format(_endX(BinaryResourceReader.ReadInt32(1884)) \ _scale, StringResourceReader.ReadString(784)))
            parts(BinaryResourceReader.ReadInt32(1888)) = StringResourceReader.ReadString(789)
            parts(BinaryResourceReader.ReadInt32(1892)) = Convert.ToString(Strings.Format(_endY(BinaryResourceReader.ReadInt32(1896)) \ _scale, StringResourceReader.ReadString(784)))
            parts(BinaryResourceReader.ReadInt32(1900)) = StringResourceReader.ReadString(815)
            targetLabel.Text = String.Concat(parts)

        ElseIf radioButtonMirror.Checked Then

            ' The mirror label reflects both X values the same way as the first-cell formula,
            ' while the Y values stay as in normal mode.
            Dim targetLabel As Label = LabelLocator.Invoke(Me)
            Dim parts As String() = ArrayFactory.Create(BinaryResourceReader.ReadInt32(1904))
            parts(BinaryResourceReader.ReadInt32(1908)) = StringResourceReader.ReadString(773)
            parts(BinaryResourceReader.ReadInt32(1912)) = Convert.ToString(Strings.Format(_gridSide - BinaryResourceReader.ReadInt32(1916) - _startX(BinaryResourceReader.ReadInt32(1920)) \ _scale, StringResourceReader.ReadString(784)))
            parts(BinaryResourceReader.ReadInt32(1924)) = StringResourceReader.ReadString(789)
            parts(BinaryResourceReader.ReadInt32(1928)) = Convert.ToString(Strings.Format(_startY(BinaryResourceReader.ReadInt32(1932)) \ _scale, StringResourceReader.ReadString(784)))
            parts(BinaryResourceReader.ReadInt32(1936)) = StringResourceReader.ReadString(798)
            parts(BinaryResourceReader.ReadInt32(1940)) = Convert.ToString(Strings.Format(_gridSide - BinaryResourceReader.ReadInt32(1944) - _endX(BinaryResourceReader.ReadInt32(1948)) \ _scale, StringResourceReader.ReadString(784)))
            parts(BinaryResourceReader.ReadInt32(1952)) = StringResourceReader.ReadString(789)
            parts(BinaryResourceReader.ReadInt32(1956)) = Convert.ToString(Strings.Format(_endY(BinaryResourceReader.ReadInt32(1960)) \ _scale, StringResourceReader.ReadString(784)))
            parts(BinaryResourceReader.ReadInt32(1964)) = StringResourceReader.ReadString(815)
            targetLabel.Text = String.Concat(parts)

        End If

    End Sub
End Class
