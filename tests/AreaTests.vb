Imports System.IO.Ports

Public Class AreaTests
    ''' <summary>
    ''' Cell (row, column) reads 200 + 8 * row + column.
    ''' </summary>
    Private Shared ReadOnly Ramp As Short() = Enumerable.Range(0, 64).Select(Function(i) CShort(200 + i)).ToArray()

    ''' <summary>
    ''' Raises only mouse down and mouse up on _originPictureBox, with no move between them, so the
    ''' selection comes from those two points alone.
    ''' </summary>
    Private Shared Sub Drag(form As ImageViewerForm, fromX As Integer, fromY As Integer, toX As Integer, toY As Integer)
        Raise(form._originPictureBox, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, fromX, fromY, 0))
        Raise(form._originPictureBox, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, toX, toY, 0))
    End Sub

    ''' <summary>
    ''' Returns element 0 of _areaMax and element 0 of _areaMin as a max, min pair.
    ''' </summary>
    Private Shared Function AreaMaxMin(form As ImageViewerForm) As Integer()
        Return {DirectCast(Field(form, "_areaMax"), Integer())(0), DirectCast(Field(form, "_areaMin"), Integer())(0)}
    End Function

    <Fact>
    Public Sub DragSelectsCellsAndAreaMaxMin()
        Dim form As ImageViewerForm = OpenForm(FeedPort)
        Using feed As SerialPort = OpenFeed()
            form.radioButtonArea.Checked = True
            form.checkBoxShowValue.Checked = True
            Drag(form, 50, 90, 170, 210)
            ' Ramp gives 244 at row 5, column 4 and 217 at row 2, column 1, so this drag covers
            ' columns 1 to 4 and rows 2 to 5, matching the digits 1, 2, 4, 5 in the label.
            Assert.Equal("1245", form._labelXy.Text)
            Deliver(form, feed, Reply(8, Ramp))
            Assert.Equal({244, 217}, AreaMaxMin(form))

            ' This drag runs past the right edge and above the top; 223 (row 2, column 7) and 202
            ' (row 0, column 2) show it is held to column 7 and row 0, while the label still gives
            ' the mouse-down cell first: 2, 2, then 7, 0.
            Drag(form, 100, 100, 400, -30)
            Assert.Equal("2270", form._labelXy.Text)
            Deliver(form, feed, Reply(8, Ramp))
            Assert.Equal({223, 202}, AreaMaxMin(form))
        End Using
        CloseAnswering(form, DialogResult.Yes)
    End Sub

    <Fact>
    Public Sub MirroredDragCountsColumnsFromTheRight()
        Dim form As ImageViewerForm = OpenForm(FeedPort)
        Using feed As SerialPort = OpenFeed()
            form.radioButtonArea.Checked = True
            form.radioButtonMirror.Checked = True
            ' In mirror mode column c is labelled 7 minus c, so the same drag turns columns 1 and
            ' 4 into 6 and 3, and 246 (row 5, column 6) and 219 (row 2, column 3) confirm the
            ' mirrored cells.
            Drag(form, 50, 90, 170, 210)
            Assert.Equal("6235", form._labelXy.Text)
            Deliver(form, feed, Reply(8, Ramp))
            Assert.Equal({246, 219}, AreaMaxMin(form))
        End Using
        CloseAnswering(form, DialogResult.Yes)
    End Sub
End Class
