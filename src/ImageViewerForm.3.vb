Imports OpenCvSharp

Partial Public NotInheritable Class ImageViewerForm
    Inherits Form

    ''' <summary>
    ''' Renders one frame: fills the sample matrix, optionally blurs it, colours, mirrors and
    ''' enlarges it, draws the grid, then labels either every cell or the max and min of the
    ''' selected area.
    ''' </summary>
    Private Sub DrawOverlay()
        Dim pixelIndex As UShort = CUShort(BinaryResourceReader.ReadInt32(720))
        For blockIndex As Integer = BinaryResourceReader.ReadInt32(724) To _frameIndex Step BinaryResourceReader.ReadInt32(728)
            ' Stores each reading's level as a byte. CByte throws OverflowException for a
            ' result outside 0 to 255.
            _blockRecords(blockIndex).Value.Item0 = CByte(ComputeLevelPercent(_pointsX(blockIndex), _hysteresisValue, _alarmLowerLimit))
        Next

        If _command = BinaryResourceReader.ReadInt32(732) Then
            For row As Integer = BinaryResourceReader.ReadInt32(740) To _command - BinaryResourceReader.ReadInt32(736) Step BinaryResourceReader.ReadInt32(760)
                For col As Integer = BinaryResourceReader.ReadInt32(748) To _command - BinaryResourceReader.ReadInt32(744) Step BinaryResourceReader.ReadInt32(756)
                    ' Cells are filled in row-major order, the same order in which _pointsX is
                    ' indexed for the labels. pixelIndex is a UShort, so CUShort throws once
                    ' it passes 65535.
                    _edgeFrame.Set(Of AreaSample)(row, col, _blockRecords(pixelIndex))
                    pixelIndex = CUShort(pixelIndex + BinaryResourceReader.ReadInt32(752))
                Next
            Next
            If checkBoxGaussian.Checked Then
                ' Blurring happens on the raw levels, before colour conversion and the
                ' colormap. OpenCV requires each kernel dimension in _frameSize to be odd and
                ' positive, or zero so that it is derived from the sigmas.
                Cv2.GaussianBlur(_edgeFrame, _edgeFrame, _frameSize, BinaryResourceReader.ReadDouble(764), BinaryResourceReader.ReadDouble(772), CType(BinaryResourceReader.ReadInt32(780), BorderTypes))
            End If
            Cv2.CvtColor(_edgeFrame, _frame, CType(BinaryResourceReader.ReadInt32(784), ColorConversionCodes), BinaryResourceReader.ReadInt32(788))
        ElseIf _command = BinaryResourceReader.ReadInt32(792) Then
            For row As Integer = BinaryResourceReader.ReadInt32(800) To _command - BinaryResourceReader.ReadInt32(796) Step BinaryResourceReader.ReadInt32(820)
                For col As Integer = BinaryResourceReader.ReadInt32(808) To _command - BinaryResourceReader.ReadInt32(804) Step BinaryResourceReader.ReadInt32(816)
                    _currentFrame.Set(Of AreaSample)(row, col, _blockRecords(pixelIndex))
                    pixelIndex = CUShort(pixelIndex + BinaryResourceReader.ReadInt32(812))
                Next
            Next
            If checkBoxGaussian.Checked Then
                Cv2.GaussianBlur(_currentFrame, _currentFrame, _frameSize, BinaryResourceReader.ReadDouble(824), BinaryResourceReader.ReadDouble(832), CType(BinaryResourceReader.ReadInt32(840), BorderTypes))
            End If
            Cv2.CvtColor(_currentFrame, _frame, CType(BinaryResourceReader.ReadInt32(844), ColorConversionCodes), BinaryResourceReader.ReadInt32(848))
        End If

        ' ApplyColorMap accepts only 8-bit input with one or three channels, which is why the
        ' byte levels are converted into _frame first.
        Cv2.ApplyColorMap(_frame, _frame, CType(_filterIndex, ColormapTypes))

        If radioButtonMirror.Checked Then
            ' Flipping runs before resizing and before the grid and labels, so those are drawn
            ' on the mirrored image and are never reversed themselves.
            Cv2.Flip(_frame, _frame, CType(BinaryResourceReader.ReadInt32(852), FlipMode))
        End If

        If radioButtonResize1.Checked Then
            ' An empty Size makes Resize take the output size from the factors. Both branches
            ' enlarge by _scale and differ only in interpolation. Grid and label positions
            ' assume _scale pixels per cell.
            Cv2.Resize(_frame, _frame, New OpenCvSharp.Size(), _scale, _scale, CType(BinaryResourceReader.ReadInt32(856), InterpolationFlags))
        ElseIf radioButtonResize2.Checked Then
            Cv2.Resize(_frame, _frame, New OpenCvSharp.Size(), _scale, _scale, CType(BinaryResourceReader.ReadInt32(860), InterpolationFlags))
        End If

        'grid lines
        If checkBoxGrid.Checked Then
            ' Vertical lines start one cell width in and then step by _scale, so they assume
            ' width \ _command equals _scale. For example, 32 columns enlarged by 20 give a
            ' width of 640 and lines at 20, 40, and so on.
            _centerPoint.X = _frame.Size().Width \ _command
            _centerPoint.Y = BinaryResourceReader.ReadInt32(864)
            _cursorPoint.X = _frame.Size().Width \ _command
            _cursorPoint.Y = _frame.Size().Height
            For col As Integer = BinaryResourceReader.ReadInt32(872) To _command - BinaryResourceReader.ReadInt32(868) Step BinaryResourceReader.ReadInt32(888)
                Cv2.Line(_frame, _centerPoint, _cursorPoint, Scalar.White, BinaryResourceReader.ReadInt32(876), CType(BinaryResourceReader.ReadInt32(880), LineTypes), BinaryResourceReader.ReadInt32(884))
                _centerPoint.X += _scale
                _cursorPoint.X += _scale
            Next

            ' Horizontal lines span the full width, starting one cell (_scale) below the top.
            _centerPoint.X = BinaryResourceReader.ReadInt32(892)
            _cursorPoint.X = _frame.Size().Width
            _centerPoint.Y = _scale
            _cursorPoint.Y = _scale
            For row As Integer = BinaryResourceReader.ReadInt32(900) To _command - BinaryResourceReader.ReadInt32(896) Step BinaryResourceReader.ReadInt32(916)
                Cv2.Line(_frame, _centerPoint, _cursorPoint, Scalar.White, BinaryResourceReader.ReadInt32(904), CType(BinaryResourceReader.ReadInt32(908), LineTypes), BinaryResourceReader.ReadInt32(912))
                _centerPoint.Y += _scale
                _cursorPoint.Y += _scale
            Next
        End If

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

        If radioButtonAlldata.Checked Then
            'value of every pixel
            If checkBoxShowValue.Checked Then
                If _command = BinaryResourceReader.ReadInt32(940) Then
                    For row As Integer = BinaryResourceReader.ReadInt32(944) To BinaryResourceReader.ReadInt32(1048) Step BinaryResourceReader.ReadInt32(1044)
                        For col As Integer = BinaryResourceReader.ReadInt32(948) To BinaryResourceReader.ReadInt32(1040) Step BinaryResourceReader.ReadInt32(1036)
                            ' Text origin for this cell: the cell's pixel corner after
                            ' scaling, plus a fixed offset.
                            _hotSpotPoint.X = col * _scale + BinaryResourceReader.ReadInt32(952)
                            _hotSpotPoint.Y = row * _scale + BinaryResourceReader.ReadInt32(956)
                            If radioButtonMirror.Checked Then
                                ' Reads each row from the opposite end so the value printed in
                                ' a cell matches the flipped image. The running pixelIndex
                                ' fits only the unmirrored order.
                                Cv2.PutText(_frame, Format(_pointsX(BinaryResourceReader.ReadInt32(960) * row + BinaryResourceReader.ReadInt32(964) - col) / BinaryResourceReader.ReadDouble(968), StringResourceReader.ReadString(731)).ToString(), _hotSpotPoint, CType(BinaryResourceReader.ReadInt32(976), HersheyFonts), BinaryResourceReader.ReadDouble(980), _lowColor, BinaryResourceReader.ReadInt32(988), CType(BinaryResourceReader.ReadInt32(992), LineTypes), CBool(BinaryResourceReader.ReadInt32(996)))
                            Else
                                Cv2.PutText(_frame, Format(_pointsX(pixelIndex) / BinaryResourceReader.ReadDouble(1000), StringResourceReader.ReadString(731)).ToString(), _hotSpotPoint, CType(BinaryResourceReader.ReadInt32(1008), HersheyFonts), BinaryResourceReader.ReadDouble(1012), _lowColor, BinaryResourceReader.ReadInt32(1020), CType(BinaryResourceReader.ReadInt32(1024), LineTypes), CBool(BinaryResourceReader.ReadInt32(1028)))
                            End If
                            pixelIndex = CUShort(pixelIndex + BinaryResourceReader.ReadInt32(1032))
                        Next
                    Next
                ElseIf _command = BinaryResourceReader.ReadInt32(1052) Then
                    For row As Integer = BinaryResourceReader.ReadInt32(1056) To BinaryResourceReader.ReadInt32(1160) Step BinaryResourceReader.ReadInt32(1156)
                        For col As Integer = BinaryResourceReader.ReadInt32(1060) To BinaryResourceReader.ReadInt32(1152) Step BinaryResourceReader.ReadInt32(1148)
                            _hotSpotPoint.X = col * _scale + BinaryResourceReader.ReadInt32(1064)
                            _hotSpotPoint.Y = row * _scale + BinaryResourceReader.ReadInt32(1068)
                            If radioButtonMirror.Checked Then
                                Cv2.PutText(_frame, Format(_pointsX(BinaryResourceReader.ReadInt32(1072) * row + BinaryResourceReader.ReadInt32(1076) - col) / BinaryResourceReader.ReadDouble(1080), StringResourceReader.ReadString(731)).ToString(), _hotSpotPoint, CType(BinaryResourceReader.ReadInt32(1088), HersheyFonts), BinaryResourceReader.ReadDouble(1092), _lowColor, BinaryResourceReader.ReadInt32(1100), CType(BinaryResourceReader.ReadInt32(1104), LineTypes), CBool(BinaryResourceReader.ReadInt32(1108)))
                            Else
                                Cv2.PutText(_frame, Format(_pointsX(pixelIndex) / BinaryResourceReader.ReadDouble(1112), StringResourceReader.ReadString(731)).ToString(), _hotSpotPoint, CType(BinaryResourceReader.ReadInt32(1120), HersheyFonts), BinaryResourceReader.ReadDouble(1124), _lowColor, BinaryResourceReader.ReadInt32(1132), CType(BinaryResourceReader.ReadInt32(1136), LineTypes), CBool(BinaryResourceReader.ReadInt32(1140)))
                            End If
                            pixelIndex = CUShort(pixelIndex + BinaryResourceReader.ReadInt32(1144))
                        Next
                    Next
                End If
            End If
        ElseIf radioButtonArea.Checked Then
            'maximum and minimum of the selected area
            If checkBoxShowValue.Checked Then
                Cv2.Rectangle(_frame, _selection, _highColor, BinaryResourceReader.ReadInt32(1164), CType(BinaryResourceReader.ReadInt32(1168), LineTypes), BinaryResourceReader.ReadInt32(1172))
            End If

            ' Orders the selection's x corners so _cellWidths holds the left edge and
            ' _labelIndex the right edge, whichever way the mouse was dragged. The spans and
            ' cell indexes below rely on left <= right.
            If _xCoords(BinaryResourceReader.ReadInt32(1176)) > _widths(BinaryResourceReader.ReadInt32(1180)) Then
                _cellWidths(BinaryResourceReader.ReadInt32(1184)) = _widths(BinaryResourceReader.ReadInt32(1188))
                _labelIndex(BinaryResourceReader.ReadInt32(1192)) = _xCoords(BinaryResourceReader.ReadInt32(1196))
            Else
                _cellWidths(BinaryResourceReader.ReadInt32(1200)) = _xCoords(BinaryResourceReader.ReadInt32(1204))
                _labelIndex(BinaryResourceReader.ReadInt32(1208)) = _widths(BinaryResourceReader.ReadInt32(1212))
            End If
            ' Same ordering for y: _cellHeights becomes the top edge and _offsetTable the
            ' bottom edge.
            If _yCoords(BinaryResourceReader.ReadInt32(1216)) > _heights(BinaryResourceReader.ReadInt32(1220)) Then
                _cellHeights(BinaryResourceReader.ReadInt32(1224)) = _heights(BinaryResourceReader.ReadInt32(1228))
                _offsetTable(BinaryResourceReader.ReadInt32(1232)) = _yCoords(BinaryResourceReader.ReadInt32(1236))
            Else
                _cellHeights(BinaryResourceReader.ReadInt32(1240)) = _yCoords(BinaryResourceReader.ReadInt32(1244))
                _offsetTable(BinaryResourceReader.ReadInt32(1248)) = _heights(BinaryResourceReader.ReadInt32(1252))
            End If

            ' Width of the selection in whole cells, from integer division of each edge by the
            ' cell size. With _scale 10, left 25 and right 87 this gives 8 - 2 = 6. CByte
            ' throws OverflowException if the span exceeds 255.
            _packetBytes(BinaryResourceReader.ReadInt32(1256)) = CByte(_labelIndex(BinaryResourceReader.ReadInt32(1260)) \ _scale - _cellWidths(BinaryResourceReader.ReadInt32(1264)) \ _scale)
            _responseBytes(BinaryResourceReader.ReadInt32(1268)) = CByte(_offsetTable(BinaryResourceReader.ReadInt32(1272)) \ _scale - _cellHeights(BinaryResourceReader.ReadInt32(1276)) \ _scale)

            If radioButtonNormal.Checked Then
                ' Row-major index in _pointsX of the selection's top-left cell. With _scale
                ' 10, _command 32, left 25 and top 47 this gives 2 + 4 * 32 = 130.
                _cellResults(BinaryResourceReader.ReadInt32(1280)) = _cellWidths(BinaryResourceReader.ReadInt32(1284)) \ _scale + (_cellHeights(BinaryResourceReader.ReadInt32(1288)) \ _scale) * _command
            ElseIf radioButtonMirror.Checked Then
                ' With the image flipped, the selected column is counted back from the end of
                ' the row. The index then points at the reading shown under the selection.
                _cellResults(BinaryResourceReader.ReadInt32(1292)) = _command - BinaryResourceReader.ReadInt32(1296) - _cellWidths(BinaryResourceReader.ReadInt32(1300)) \ _scale + (_cellHeights(BinaryResourceReader.ReadInt32(1304)) \ _scale) * _command
            End If

            _firHistory(BinaryResourceReader.ReadInt32(1308)) = (_packetBytes(BinaryResourceReader.ReadInt32(1312)) + BinaryResourceReader.ReadInt32(1316)) * (_responseBytes(BinaryResourceReader.ReadInt32(1320)) + BinaryResourceReader.ReadInt32(1324))

            If _cellWidths(BinaryResourceReader.ReadInt32(1328)) > BinaryResourceReader.ReadInt32(1332) Then
                _endPoint.X = BinaryResourceReader.ReadInt32(1336)
                _originPoint.X = BinaryResourceReader.ReadInt32(1340)
            Else
                _endPoint.X = _cellWidths(BinaryResourceReader.ReadInt32(1344))
                _originPoint.X = _cellWidths(BinaryResourceReader.ReadInt32(1348))
            End If
            ' The minimum label is placed from the bottom edge and the maximum label from the
            ' top edge.
            _endPoint.Y = _offsetTable(BinaryResourceReader.ReadInt32(1352)) - BinaryResourceReader.ReadInt32(1356)
            _originPoint.Y = _cellHeights(BinaryResourceReader.ReadInt32(1360)) + BinaryResourceReader.ReadInt32(1364)

            ' Max and min are seeded from the top-left cell so the scan compares against a
            ' real reading. When no scan runs, both labels show that one cell.
            _centerTable(BinaryResourceReader.ReadInt32(1368)) = _pointsX(_cellResults(BinaryResourceReader.ReadInt32(1372)))
            _borderTable(BinaryResourceReader.ReadInt32(1376)) = _pointsX(_cellResults(BinaryResourceReader.ReadInt32(1380)))

            If _packetBytes(BinaryResourceReader.ReadInt32(1384)) = BinaryResourceReader.ReadInt32(1388) And _responseBytes(BinaryResourceReader.ReadInt32(1392)) = BinaryResourceReader.ReadInt32(1396) Then
                _originPoint.Y = _cellHeights(BinaryResourceReader.ReadInt32(1400)) - BinaryResourceReader.ReadInt32(1404)
                ' Equal corners on both axes mean a click without a drag. In that case the
                ' maximum label gets its own offset from the top edge.
                If _labelIndex(BinaryResourceReader.ReadInt32(1408)) = _cellWidths(BinaryResourceReader.ReadInt32(1412)) And _offsetTable(BinaryResourceReader.ReadInt32(1416)) = _cellHeights(BinaryResourceReader.ReadInt32(1420)) Then
                    _originPoint.Y = _cellHeights(BinaryResourceReader.ReadInt32(1424)) - BinaryResourceReader.ReadInt32(1428)
                End If
            Else
                If radioButtonNormal.Checked Then
                    For row As Integer = BinaryResourceReader.ReadInt32(1436) To _responseBytes(BinaryResourceReader.ReadInt32(1432)) Step BinaryResourceReader.ReadInt32(1472)
                        ' Start index of this row of the area, since consecutive rows lie
                        ' _command readings apart in _pointsX.
                        _sampleCount = _command * row + _cellResults(BinaryResourceReader.ReadInt32(1440))
                        For col As Integer = BinaryResourceReader.ReadInt32(1448) To _packetBytes(BinaryResourceReader.ReadInt32(1444)) Step BinaryResourceReader.ReadInt32(1468)
                            ' _centerTable keeps the maximum and _borderTable the minimum.
                            ' Every index _sampleCount + col must stay inside _pointsX, so the
                            ' selection has to lie within the image.
                            If _centerTable(BinaryResourceReader.ReadInt32(1452)) < _pointsX(_sampleCount + col) Then
                                _centerTable(BinaryResourceReader.ReadInt32(1456)) = _pointsX(_sampleCount + col)
                            End If
                            If _borderTable(BinaryResourceReader.ReadInt32(1460)) > _pointsX(_sampleCount + col) Then
                                _borderTable(BinaryResourceReader.ReadInt32(1464)) = _pointsX(_sampleCount + col)
                            End If
                        Next
                    Next
                ElseIf radioButtonMirror.Checked Then
                    For row As Integer = BinaryResourceReader.ReadInt32(1480) To _responseBytes(BinaryResourceReader.ReadInt32(1476)) Step BinaryResourceReader.ReadInt32(1516)
                        _sampleCount = _command * row + _cellResults(BinaryResourceReader.ReadInt32(1484))
                        For col As Integer = BinaryResourceReader.ReadInt32(1492) To _packetBytes(BinaryResourceReader.ReadInt32(1488)) Step BinaryResourceReader.ReadInt32(1512)
                            ' In mirror mode the area is walked leftwards in _pointsX. This
                            ' matches the left-to-right screen order after the flip.
                            If _centerTable(BinaryResourceReader.ReadInt32(1496)) < _pointsX(_sampleCount - col) Then
                                _centerTable(BinaryResourceReader.ReadInt32(1500)) = _pointsX(_sampleCount - col)
                            End If
                            If _borderTable(BinaryResourceReader.ReadInt32(1504)) > _pointsX(_sampleCount - col) Then
                                _borderTable(BinaryResourceReader.ReadInt32(1508)) = _pointsX(_sampleCount - col)
                            End If
                        Next
                    Next
                End If
                If _responseBytes(BinaryResourceReader.ReadInt32(1520)) <= BinaryResourceReader.ReadInt32(1524) Then
                    _originPoint.Y = _cellHeights(BinaryResourceReader.ReadInt32(1528)) - BinaryResourceReader.ReadInt32(1532)
                End If
            End If

            If checkBoxShowValue.Checked Then
                ' Minimum is drawn at _endPoint and maximum at _originPoint, both in the
                ' colour picked for the current colormap.
                Cv2.PutText(_frame, StringResourceReader.ReadString(755) & Format(_borderTable(BinaryResourceReader.ReadInt32(1536)) / BinaryResourceReader.ReadDouble(1540), StringResourceReader.ReadString(731)).ToString(), _endPoint, CType(BinaryResourceReader.ReadInt32(1548), HersheyFonts), BinaryResourceReader.ReadDouble(1552), _highColor, BinaryResourceReader.ReadInt32(1560), CType(BinaryResourceReader.ReadInt32(1564), LineTypes), CBool(BinaryResourceReader.ReadInt32(1568)))
                Cv2.PutText(_frame, StringResourceReader.ReadString(764) & Format(_centerTable(BinaryResourceReader.ReadInt32(1572)) / BinaryResourceReader.ReadDouble(1576), StringResourceReader.ReadString(731)).ToString(), _originPoint, CType(BinaryResourceReader.ReadInt32(1584), HersheyFonts), BinaryResourceReader.ReadDouble(1588), _highColor, BinaryResourceReader.ReadInt32(1596), CType(BinaryResourceReader.ReadInt32(1600), LineTypes), CBool(BinaryResourceReader.ReadInt32(1604)))
            End If
        End If

        ' The frame is handed to the picture box only after all drawing is done.
        pictureBoxIpl1.ImageIpl = _frame
        pixelIndex = CUShort(BinaryResourceReader.ReadInt32(1608))
    End Sub

End Class
