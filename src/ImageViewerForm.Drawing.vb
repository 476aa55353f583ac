' Renders one frame of sensor readings into the picture box. Each reading becomes a display level
' in _blockRecords, and the levels are packed row by row into _levels8 or _levels16, chosen by
' _gridSide. That grid is optionally blurred, colour-converted into _frame and colormapped, then
' optionally flipped and enlarged by _scale. Grid lines and text are drawn on the enlarged _frame,
' so their positions are in screen pixels derived from _scale. Form fields carry all shared state:
' _readings, _blockRecords, the selection corners, the _area* arrays and _frame itself, which is
' reused on every call.
Imports OpenCvSharp

Partial Public NotInheritable Class ImageViewerForm
    Inherits Form

    ''' <summary>
    ''' Rebuilds _frame on each call from the current _readings and control states. Loop bounds,
    ''' steps, offsets, fonts, thicknesses, blur sigmas and OpenCV enum codes are read from
    ''' BinaryResourceReader by offset, so behaviour changes come from those stored values rather
    ''' than from literals here.
    ''' </summary>
    Private Sub DrawOverlay()
        ' Running index shared by the cell copy and the per-cell labels. It is reset at the label
        ' stage so both passes walk _readings from the same start.
        Dim pixelIndex As UShort = CUShort(BinaryResourceReader.ReadInt32(720))
        ' Updates only Item0 of each record's Value. ComputeLevel maps a reading between
        ' _displayMin and _displayMax, and CByte throws OverflowException if the result falls
        ' outside 0 to 255.
        For blockIndex As Integer = BinaryResourceReader.ReadInt32(724) To _lastPixel Step BinaryResourceReader.ReadInt32(728)
            _blockRecords(blockIndex).Value.Item0 = CByte(ComputeLevel(_readings(blockIndex), _displayMin, _displayMax))
        Next

        ' Only two grid sizes are handled. For any other _gridSide neither level matrix is filled
        ' and _frame is not reconverted, yet the colormap, flip and resize below still run on the
        ' previous _frame.
        If _gridSide = BinaryResourceReader.ReadInt32(732) Then
            For row As Integer = BinaryResourceReader.ReadInt32(740) To _gridSide - BinaryResourceReader.ReadInt32(736) Step BinaryResourceReader.ReadInt32(760)
                For col As Integer = BinaryResourceReader.ReadInt32(748) To _gridSide - BinaryResourceReader.ReadInt32(744) Step BinaryResourceReader.ReadInt32(756)
                    ' Cells are filled in row-major order, the same order in which _readings is
                    ' indexed for the labels. pixelIndex is a UShort, so CUShort throws once
                    ' it passes 65535.
                    _levels8.Set(Of LevelSample)(row, col, _blockRecords(pixelIndex))
                    ' Advances by a stored step, which must match the step used when the labels
                    ' index _readings.
                    pixelIndex = CUShort(pixelIndex + BinaryResourceReader.ReadInt32(752))
                Next
            Next
            If checkBoxGaussian.Checked Then
                ' Blurring happens on the raw levels, before colour conversion and the
                ' colormap. OpenCV requires each kernel dimension in _gaussianKernel to be odd and
                ' positive, or zero so that it is derived from the sigmas.
                Cv2.GaussianBlur(_levels8, _levels8, _gaussianKernel, BinaryResourceReader.ReadDouble(764), BinaryResourceReader.ReadDouble(772), CType(BinaryResourceReader.ReadInt32(780), BorderTypes))
            End If
            ' Writes into the reused _frame. The conversion code and destination channel count
            ' both come from stored values.
            Cv2.CvtColor(_levels8, _frame, CType(BinaryResourceReader.ReadInt32(784), ColorConversionCodes), BinaryResourceReader.ReadInt32(788))
        ElseIf _gridSide = BinaryResourceReader.ReadInt32(792) Then
            ' Mirrors the branch above, but fills _levels16 with its own stored bounds and steps.
            For row As Integer = BinaryResourceReader.ReadInt32(800) To _gridSide - BinaryResourceReader.ReadInt32(796) Step BinaryResourceReader.ReadInt32(820)
                For col As Integer = BinaryResourceReader.ReadInt32(808) To _gridSide - BinaryResourceReader.ReadInt32(804) Step BinaryResourceReader.ReadInt32(816)
                    _levels16.Set(Of LevelSample)(row, col, _blockRecords(pixelIndex))
                    pixelIndex = CUShort(pixelIndex + BinaryResourceReader.ReadInt32(812))
                Next
            Next
            If checkBoxGaussian.Checked Then
                ' Uses the same _gaussianKernel as the other branch, but reads separate sigma and
                ' border values.
                Cv2.GaussianBlur(_levels16, _levels16, _gaussianKernel, BinaryResourceReader.ReadDouble(824), BinaryResourceReader.ReadDouble(832), CType(BinaryResourceReader.ReadInt32(840), BorderTypes))
            End If
            Cv2.CvtColor(_levels16, _frame, CType(BinaryResourceReader.ReadInt32(844), ColorConversionCodes), BinaryResourceReader.ReadInt32(848))
        End If

        ' _filterIndex is cast directly to ColormapTypes, so it must hold a valid OpenCV colormap
        ' id. The same index later selects the text colour.
        Cv2.ApplyColorMap(_frame, _frame, CType(_filterIndex, ColormapTypes))

        If radioButtonMirror.Checked Then
            ' The flip happens before enlargement and before any text. This is why mirrored labels
            ' below read _readings with a reversed column index instead of flipping text.
            Cv2.Flip(_frame, _frame, CType(BinaryResourceReader.ReadInt32(852), FlipMode))
        End If

        ' An empty Size tells Resize to use the _scale factors. For example, a frame 24 cells wide
        ' with _scale 10 becomes 240 pixels wide. With neither radio checked, _frame stays at grid
        ' size.
        If _nearestRadioButton.Checked Then
            Cv2.Resize(_frame, _frame, New OpenCvSharp.Size(), _scale, _scale, CType(BinaryResourceReader.ReadInt32(856), InterpolationFlags))
        ElseIf _cubicRadioButton.Checked Then
            Cv2.Resize(_frame, _frame, New OpenCvSharp.Size(), _scale, _scale, CType(BinaryResourceReader.ReadInt32(860), InterpolationFlags))
        End If

        'grid lines
        If checkBoxGrid.Checked Then
            ' Vertical lines start one cell width in and then step by _scale, so they assume
            ' width \ _gridSide equals _scale. For example, 32 columns enlarged by 20 give a
            ' width of 640 and lines at 20, 40, and so on.
            _lineStart.X = _frame.Size().Width \ _gridSide
            ' Each vertical line runs from a stored top y down to the full frame height.
            _lineStart.Y = BinaryResourceReader.ReadInt32(864)
            _lineEnd.X = _frame.Size().Width \ _gridSide
            _lineEnd.Y = _frame.Size().Height
            For col As Integer = BinaryResourceReader.ReadInt32(872) To _gridSide - BinaryResourceReader.ReadInt32(868) Step BinaryResourceReader.ReadInt32(888)
                ' The trailing arguments are thickness, line type and fractional shift bits, all
                ' stored values.
                Cv2.Line(_frame, _lineStart, _lineEnd, Scalar.White, BinaryResourceReader.ReadInt32(876), CType(BinaryResourceReader.ReadInt32(880), LineTypes), BinaryResourceReader.ReadInt32(884))
                _lineStart.X += _scale
                _lineEnd.X += _scale
            Next

            ' Horizontal lines span the whole width, start one _scale down and move by _scale per
            ' row.
            _lineStart.X = BinaryResourceReader.ReadInt32(892)
            _lineEnd.X = _frame.Size().Width
            _lineStart.Y = _scale
            _lineEnd.Y = _scale
            For row As Integer = BinaryResourceReader.ReadInt32(900) To _gridSide - BinaryResourceReader.ReadInt32(896) Step BinaryResourceReader.ReadInt32(916)
                Cv2.Line(_frame, _lineStart, _lineEnd, Scalar.White, BinaryResourceReader.ReadInt32(904), CType(BinaryResourceReader.ReadInt32(908), LineTypes), BinaryResourceReader.ReadInt32(912))
                _lineStart.Y += _scale
                _lineEnd.Y += _scale
            Next
        End If

        ' Restarts the index so the per-cell labels walk _readings from the stored start,
        ' independently of the copy loops above.
        pixelIndex = CUShort(BinaryResourceReader.ReadInt32(920))

        'text color for the selected color map
        If _filterIndex = BinaryResourceReader.ReadInt32(924) Or _filterIndex = BinaryResourceReader.ReadInt32(928) Or _filterIndex = BinaryResourceReader.ReadInt32(932) Then
            _lowColor = Scalar.Crimson
            _highColor = Scalar.Crimson
        ElseIf _filterIndex = BinaryResourceReader.ReadInt32(936) Then
            _lowColor = Scalar.DarkCyan
            _highColor = Scalar.DarkCyan
        Else
            _lowColor = Scalar.Black
            _highColor = Scalar.Black
        End If

        ' There are three display modes: per-cell values, min and max of a dragged area, or no
        ' text.
        If radioButtonAlldata.Checked Then
            'value of every pixel
            If checkBoxShowValue.Checked Then
                ' The label loops run to fixed stored bounds rather than to _gridSide, so each
                ' grid-size branch carries its own row and column limits.
                If _gridSide = BinaryResourceReader.ReadInt32(940) Then
                    For row As Integer = BinaryResourceReader.ReadInt32(944) To BinaryResourceReader.ReadInt32(1048) Step BinaryResourceReader.ReadInt32(1044)
                        For col As Integer = BinaryResourceReader.ReadInt32(948) To BinaryResourceReader.ReadInt32(1040) Step BinaryResourceReader.ReadInt32(1036)
                            ' Places the text at the cell's top-left corner in the enlarged frame,
                            ' plus a stored offset. For example, col 3 with _scale 20 gives x = 60
                            ' + offset.
                            _textOrigin.X = col * _scale + BinaryResourceReader.ReadInt32(952)
                            _textOrigin.Y = row * _scale + BinaryResourceReader.ReadInt32(956)
                            If radioButtonMirror.Checked Then
                                ' The frame was flipped, so the reading index is computed as
                                ' stride * row + constant - col, which reads each row from the
                                ' right. Each reading is divided by a stored double and formatted
                                ' with a stored format string.
                                Cv2.PutText(_frame, Format(_readings(BinaryResourceReader.ReadInt32(960) * row + BinaryResourceReader.ReadInt32(964) - col) / BinaryResourceReader.ReadDouble(968), StringResourceReader.ReadString(731)).ToString(), _textOrigin, CType(BinaryResourceReader.ReadInt32(976), HersheyFonts), BinaryResourceReader.ReadDouble(980), _lowColor, BinaryResourceReader.ReadInt32(988), CType(BinaryResourceReader.ReadInt32(992), LineTypes), CBool(BinaryResourceReader.ReadInt32(996)))
                            Else
                                ' Unmirrored labels use pixelIndex, which walks _readings in the
                                ' same row-major order as the cells.
                                Cv2.PutText(_frame, Format(_readings(pixelIndex) / BinaryResourceReader.ReadDouble(1000), StringResourceReader.ReadString(731)).ToString(), _textOrigin, CType(BinaryResourceReader.ReadInt32(1008), HersheyFonts), BinaryResourceReader.ReadDouble(1012), _lowColor, BinaryResourceReader.ReadInt32(1020), CType(BinaryResourceReader.ReadInt32(1024), LineTypes), CBool(BinaryResourceReader.ReadInt32(1028)))
                            End If
                            ' pixelIndex is a UShort, so CUShort throws once the sum exceeds
                            ' 65535.
                            pixelIndex = CUShort(pixelIndex + BinaryResourceReader.ReadInt32(1032))
                        Next
                    Next
                ElseIf _gridSide = BinaryResourceReader.ReadInt32(1052) Then
                    For row As Integer = BinaryResourceReader.ReadInt32(1056) To BinaryResourceReader.ReadInt32(1160) Step BinaryResourceReader.ReadInt32(1156)
                        For col As Integer = BinaryResourceReader.ReadInt32(1060) To BinaryResourceReader.ReadInt32(1152) Step BinaryResourceReader.ReadInt32(1148)
                            _textOrigin.X = col * _scale + BinaryResourceReader.ReadInt32(1064)
                            _textOrigin.Y = row * _scale + BinaryResourceReader.ReadInt32(1068)
                            If radioButtonMirror.Checked Then
                                ' Same mirrored indexing as in the other grid branch, with its own
                                ' stored stride and constant.
                                Cv2.PutText(_frame, Format(_readings(BinaryResourceReader.ReadInt32(1072) * row + BinaryResourceReader.ReadInt32(1076) - col) / BinaryResourceReader.ReadDouble(1080), StringResourceReader.ReadString(731)).ToString(), _textOrigin, CType(BinaryResourceReader.ReadInt32(1088), HersheyFonts), BinaryResourceReader.ReadDouble(1092), _lowColor, BinaryResourceReader.ReadInt32(1100), CType(BinaryResourceReader.ReadInt32(1104), LineTypes), CBool(BinaryResourceReader.ReadInt32(1108)))
                            Else
                                Cv2.PutText(_frame, Format(_readings(pixelIndex) / BinaryResourceReader.ReadDouble(1112), StringResourceReader.ReadString(731)).ToString(), _textOrigin, CType(BinaryResourceReader.ReadInt32(1120), HersheyFonts), BinaryResourceReader.ReadDouble(1124), _lowColor, BinaryResourceReader.ReadInt32(1132), CType(BinaryResourceReader.ReadInt32(1136), LineTypes), CBool(BinaryResourceReader.ReadInt32(1140)))
                            End If
                            pixelIndex = CUShort(pixelIndex + BinaryResourceReader.ReadInt32(1144))
                        Next
                    Next
                End If
            End If
        ElseIf radioButtonArea.Checked Then
            'maximum and minimum of the selected area
            If checkBoxShowValue.Checked Then
                ' Outlines the current selection in the colormap's text colour before the
                ' statistics are drawn.
                Cv2.Rectangle(_frame, _selection, _highColor, BinaryResourceReader.ReadInt32(1164), CType(BinaryResourceReader.ReadInt32(1168), LineTypes), BinaryResourceReader.ReadInt32(1172))
            End If

            ' Orders the selection's x corners so _areaLeft holds the left edge and
            ' _areaRight the right edge, whichever way the mouse was dragged. The spans and
            ' cell indexes below rely on left <= right.
            If _startX(BinaryResourceReader.ReadInt32(1176)) > _endX(BinaryResourceReader.ReadInt32(1180)) Then
                _areaLeft(BinaryResourceReader.ReadInt32(1184)) = _endX(BinaryResourceReader.ReadInt32(1188))
                _areaRight(BinaryResourceReader.ReadInt32(1192)) = _startX(BinaryResourceReader.ReadInt32(1196))
            Else
                _areaLeft(BinaryResourceReader.ReadInt32(1200)) = _startX(BinaryResourceReader.ReadInt32(1204))
                _areaRight(BinaryResourceReader.ReadInt32(1208)) = _endX(BinaryResourceReader.ReadInt32(1212))
            End If
            ' Same ordering for y: _areaTop becomes the top edge and _areaBottom the
            ' bottom edge.
            If _startY(BinaryResourceReader.ReadInt32(1216)) > _endY(BinaryResourceReader.ReadInt32(1220)) Then
                _areaTop(BinaryResourceReader.ReadInt32(1224)) = _endY(BinaryResourceReader.ReadInt32(1228))
                _areaBottom(BinaryResourceReader.ReadInt32(1232)) = _startY(BinaryResourceReader.ReadInt32(1236))
            Else
                _areaTop(BinaryResourceReader.ReadInt32(1240)) = _startY(BinaryResourceReader.ReadInt32(1244))
                _areaBottom(BinaryResourceReader.ReadInt32(1248)) = _endY(BinaryResourceReader.ReadInt32(1252))
            End If

            ' Spans are counted in cells, not pixels: the difference of the corners' cell indexes.
            ' For example, _scale 10, left 25 and right 58 give 5 - 2 = 3. CByte throws if the
            ' result is negative or above 255, and the corner ordering above keeps it
            ' non-negative.
            _areaColumnSpan(BinaryResourceReader.ReadInt32(1256)) = CByte(_areaRight(BinaryResourceReader.ReadInt32(1260)) \ _scale - _areaLeft(BinaryResourceReader.ReadInt32(1264)) \ _scale)
            _areaRowSpan(BinaryResourceReader.ReadInt32(1268)) = CByte(_areaBottom(BinaryResourceReader.ReadInt32(1272)) \ _scale - _areaTop(BinaryResourceReader.ReadInt32(1276)) \ _scale)

            If radioButtonNormal.Checked Then
                ' Row-major index in _readings of the selection's top-left cell. With _scale
                ' 10, _gridSide 32, left 25 and top 47 this gives 2 + 4 * 32 = 130.
                _areaFirstCell(BinaryResourceReader.ReadInt32(1280)) = _areaLeft(BinaryResourceReader.ReadInt32(1284)) \ _scale + (_areaTop(BinaryResourceReader.ReadInt32(1288)) \ _scale) * _gridSide
            ElseIf radioButtonMirror.Checked Then
                ' In mirror mode the left screen edge maps to a cell counted from the right end of
                ' the row. The first cell is therefore the rightmost reading of the area in that
                ' row.
                _areaFirstCell(BinaryResourceReader.ReadInt32(1292)) = _gridSide - BinaryResourceReader.ReadInt32(1296) - _areaLeft(BinaryResourceReader.ReadInt32(1300)) \ _scale + (_areaTop(BinaryResourceReader.ReadInt32(1304)) \ _scale) * _gridSide
            End If

            ' Cell count is the product of the two spans, each adjusted by a stored amount.
            _areaCellCount(BinaryResourceReader.ReadInt32(1308)) = (_areaColumnSpan(BinaryResourceReader.ReadInt32(1312)) + BinaryResourceReader.ReadInt32(1316)) * (_areaRowSpan(BinaryResourceReader.ReadInt32(1320)) + BinaryResourceReader.ReadInt32(1324))

            ' Once the selection's left edge passes a stored threshold, both labels move to a
            ' fixed stored x. Otherwise they align with the selection's left edge.
            If _areaLeft(BinaryResourceReader.ReadInt32(1328)) > BinaryResourceReader.ReadInt32(1332) Then
                _areaMinTextPoint.X = BinaryResourceReader.ReadInt32(1336)
                _areaMaxTextPoint.X = BinaryResourceReader.ReadInt32(1340)
            Else
                _areaMinTextPoint.X = _areaLeft(BinaryResourceReader.ReadInt32(1344))
                _areaMaxTextPoint.X = _areaLeft(BinaryResourceReader.ReadInt32(1348))
            End If
            ' The min label sits just above the bottom edge and the max label just below the top
            ' edge.
            _areaMinTextPoint.Y = _areaBottom(BinaryResourceReader.ReadInt32(1352)) - BinaryResourceReader.ReadInt32(1356)
            _areaMaxTextPoint.Y = _areaTop(BinaryResourceReader.ReadInt32(1360)) + BinaryResourceReader.ReadInt32(1364)

            ' Max and min are seeded with the first cell's reading, so the scans only need to
            ' compare. If the scan is skipped, both values stay at that reading.
            _areaMax(BinaryResourceReader.ReadInt32(1368)) = _readings(_areaFirstCell(BinaryResourceReader.ReadInt32(1372)))
            _areaMin(BinaryResourceReader.ReadInt32(1376)) = _readings(_areaFirstCell(BinaryResourceReader.ReadInt32(1380)))

            ' When both spans equal their stored values, the area is not scanned and only the max
            ' label moves above the top edge. The inner check covers a selection with identical
            ' corners, meaning a click without a drag.
            If _areaColumnSpan(BinaryResourceReader.ReadInt32(1384)) = BinaryResourceReader.ReadInt32(1388) And _areaRowSpan(BinaryResourceReader.ReadInt32(1392)) = BinaryResourceReader.ReadInt32(1396) Then
                _areaMaxTextPoint.Y = _areaTop(BinaryResourceReader.ReadInt32(1400)) - BinaryResourceReader.ReadInt32(1404)
                If _areaRight(BinaryResourceReader.ReadInt32(1408)) = _areaLeft(BinaryResourceReader.ReadInt32(1412)) And _areaBottom(BinaryResourceReader.ReadInt32(1416)) = _areaTop(BinaryResourceReader.ReadInt32(1420)) Then
                    _areaMaxTextPoint.Y = _areaTop(BinaryResourceReader.ReadInt32(1424)) - BinaryResourceReader.ReadInt32(1428)
                End If
            Else
                If radioButtonNormal.Checked Then
                    ' Rows run from a stored start up to _areaRowSpan, so the bound is inclusive
                    ' of the last row.
                    For row As Integer = BinaryResourceReader.ReadInt32(1436) To _areaRowSpan(BinaryResourceReader.ReadInt32(1432)) Step BinaryResourceReader.ReadInt32(1472)
                        ' Start index of this row of the area, since consecutive rows lie
                        ' _gridSide readings apart in _readings.
                        _areaRowStart = _gridSide * row + _areaFirstCell(BinaryResourceReader.ReadInt32(1440))
                        For col As Integer = BinaryResourceReader.ReadInt32(1448) To _areaColumnSpan(BinaryResourceReader.ReadInt32(1444)) Step BinaryResourceReader.ReadInt32(1468)
                            ' _areaMax keeps the maximum and _areaMin the minimum.
                            ' Every index _areaRowStart + col must stay inside _readings, so the
                            ' selection has to lie within the image.
                            If _areaMax(BinaryResourceReader.ReadInt32(1452)) < _readings(_areaRowStart + col) Then
                                _areaMax(BinaryResourceReader.ReadInt32(1456)) = _readings(_areaRowStart + col)
                            End If
                            If _areaMin(BinaryResourceReader.ReadInt32(1460)) > _readings(_areaRowStart + col) Then
                                _areaMin(BinaryResourceReader.ReadInt32(1464)) = _readings(_areaRowStart + col)
                            End If
                        Next
                    Next
                ElseIf radioButtonMirror.Checked Then
                    For row As Integer = BinaryResourceReader.ReadInt32(1480) To _areaRowSpan(BinaryResourceReader.ReadInt32(1476)) Step BinaryResourceReader.ReadInt32(1516)
                        ' Same row stride as the normal scan, but from the mirrored first cell,
                        ' which lies at the right end of the row.
                        _areaRowStart = _gridSide * row + _areaFirstCell(BinaryResourceReader.ReadInt32(1484))
                        For col As Integer = BinaryResourceReader.ReadInt32(1492) To _areaColumnSpan(BinaryResourceReader.ReadInt32(1488)) Step BinaryResourceReader.ReadInt32(1512)
                            ' In mirror mode the area is walked leftwards in _readings. This
                            ' matches the left-to-right screen order after the flip.
                            If _areaMax(BinaryResourceReader.ReadInt32(1496)) < _readings(_areaRowStart - col) Then
                                _areaMax(BinaryResourceReader.ReadInt32(1500)) = _readings(_areaRowStart - col)
                            End If
                            If _areaMin(BinaryResourceReader.ReadInt32(1504)) > _readings(_areaRowStart - col) Then
                                _areaMin(BinaryResourceReader.ReadInt32(1508)) = _readings(_areaRowStart - col)
                            End If
                        Next
                    Next
                End If
                ' For areas only a few rows tall, the max label is lifted above the rectangle
                ' rather than drawn inside it.
                If _areaRowSpan(BinaryResourceReader.ReadInt32(1520)) <= BinaryResourceReader.ReadInt32(1524) Then
                    _areaMaxTextPoint.Y = _areaTop(BinaryResourceReader.ReadInt32(1528)) - BinaryResourceReader.ReadInt32(1532)
                End If
            End If

            If checkBoxShowValue.Checked Then
                ' Minimum is drawn at _areaMinTextPoint and maximum at _areaMaxTextPoint, both in the
                ' colour picked for the current colormap.
                Cv2.PutText(_frame, StringResourceReader.ReadString(755) & Format(_areaMin(BinaryResourceReader.ReadInt32(1536)) / BinaryResourceReader.ReadDouble(1540), StringResourceReader.ReadString(731)).ToString(), _areaMinTextPoint, CType(BinaryResourceReader.ReadInt32(1548), HersheyFonts), BinaryResourceReader.ReadDouble(1552), _highColor, BinaryResourceReader.ReadInt32(1560), CType(BinaryResourceReader.ReadInt32(1564), LineTypes), CBool(BinaryResourceReader.ReadInt32(1568)))
                ' Each label is prefixed with its own stored string, and the value is scaled and
                ' formatted the same way as the per-cell labels.
                Cv2.PutText(_frame, StringResourceReader.ReadString(764) & Format(_areaMax(BinaryResourceReader.ReadInt32(1572)) / BinaryResourceReader.ReadDouble(1576), StringResourceReader.ReadString(731)).ToString(), _areaMaxTextPoint, CType(BinaryResourceReader.ReadInt32(1584), HersheyFonts), BinaryResourceReader.ReadDouble(1588), _highColor, BinaryResourceReader.ReadInt32(1596), CType(BinaryResourceReader.ReadInt32(1600), LineTypes), CBool(BinaryResourceReader.ReadInt32(1604)))
            End If
        End If

        ' Assigning ImageIpl hands the finished _frame to the picture box. It comes last so the
        ' display sees every overlay drawn above.
        _originPictureBox.ImageIpl = _frame
        pixelIndex = CUShort(BinaryResourceReader.ReadInt32(1608))
    End Sub

End Class
