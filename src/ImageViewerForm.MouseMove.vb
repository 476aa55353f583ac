' Tracks a rubber-band selection while the left mouse button drags, rebuilding _selection on every
' mouse move. Each axis is compared with _anchorPoint on its own, so the cursor and the anchor are
' sorted into the top-left and bottom-right corners. Readings beyond limits read through
' BinaryResourceReader are replaced by stored values. The chosen coordinates are also copied into
' _endX and _endY.
Imports OpenCvSharp.UserInterface

Partial Public NotInheritable Class ImageViewerForm
    Inherits Form

    Private Sub HandleMouseMove(sender As Object, e As MouseEventArgs)

        ' Reads the control's live MouseButtons state rather than e.Button, and compares with
        ' equality, so holding any second button alongside the left one leaves the selection
        ' unchanged.
        If MouseButtons = Windows.Forms.MouseButtons.Left Then

            If _isDragging Then
                ' When the cursor is left of the anchor, the cursor sets the left edge in _selectionTopLeft and
                ' the anchor sets the right edge in _selectionBottomRight, so the width stays positive whichever way
                ' the user drags.
                If e.Location.X < _anchorPoint.X Then

                    ' Past the threshold read from the resource, a stored value replaces the
                    ' cursor X in both _selectionTopLeft and _endX.
                    If e.Location.X < BinaryResourceReader.ReadInt32(1968) Then
                        _selectionTopLeft.X = BinaryResourceReader.ReadInt32(1972)
                        ' _endX and _endY must be allocated before a drag starts.
                        _endX(BinaryResourceReader.ReadInt32(1976)) = BinaryResourceReader.ReadInt32(1980)
                    Else
                        _selectionTopLeft.X = e.Location.X
                        _endX(BinaryResourceReader.ReadInt32(1984)) = e.Location.X
                    End If

                    _selectionBottomRight.X = _anchorPoint.X

                Else
                    ' A cursor exactly on the anchor's X falls into this branch, giving a zero
                    ' width rather than a negative one.
                    If e.Location.X > BinaryResourceReader.ReadInt32(1988) Then
                        _selectionBottomRight.X = BinaryResourceReader.ReadInt32(1992)
                        _endX(BinaryResourceReader.ReadInt32(1996)) = BinaryResourceReader.ReadInt32(2000)
                    Else
                        _selectionBottomRight.X = e.Location.X
                        _endX(BinaryResourceReader.ReadInt32(2004)) = e.Location.X
                    End If

                    _selectionTopLeft.X = _anchorPoint.X
                End If

                ' The vertical axis mirrors the horizontal one: above the anchor the cursor sets
                ' the top edge, otherwise the bottom edge.
                If e.Location.Y < _anchorPoint.Y Then

                    If e.Location.Y < BinaryResourceReader.ReadInt32(2008) Then
                        _selectionTopLeft.Y = BinaryResourceReader.ReadInt32(2012)
                        _endY(BinaryResourceReader.ReadInt32(2016)) = BinaryResourceReader.ReadInt32(2020)
                    Else
                        _selectionTopLeft.Y = e.Location.Y
                        _endY(BinaryResourceReader.ReadInt32(2024)) = e.Location.Y
                    End If

                    _selectionBottomRight.Y = _anchorPoint.Y
                Else
                    If e.Location.Y > BinaryResourceReader.ReadInt32(2028) Then
                        _selectionBottomRight.Y = BinaryResourceReader.ReadInt32(2032)
                        _endY(BinaryResourceReader.ReadInt32(2036)) = BinaryResourceReader.ReadInt32(2040)
                    Else
                        _selectionBottomRight.Y = e.Location.Y
                        _endY(BinaryResourceReader.ReadInt32(2044)) = e.Location.Y
                    End If

                    _selectionTopLeft.Y = _anchorPoint.Y
                End If

                ' Runs only after both axes are settled. For example, anchor (50,40) and cursor
                ' (20,70) within the limits give X=20, Y=40, Width=30, Height=30.
                _selection.X = _selectionTopLeft.X
                _selection.Y = _selectionTopLeft.Y
                _selection.Width = _selectionBottomRight.X - _selectionTopLeft.X
                _selection.Height = _selectionBottomRight.Y - _selectionTopLeft.Y
            End If
        End If
    End Sub
End Class
