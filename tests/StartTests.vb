''' <summary>
''' Checks the start-up state and the close question: the heat bar's size and colour ends, the 8 by
''' 8 grid at scale 40, the data folders, and whether the window closes on Yes or stays on No.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartShowsHeatBarResolutionAndDataFolders()
        Dim form As ImageViewerForm = OpenForm()
        Dim bar As PictureBox = form._heatBarPictureBox
        Assert.Equal(New Size(20, 320), bar.Image.Size)
        Dim top As Color = Pixel(bar, 10, 2), bottom As Color = Pixel(bar, 10, 317)
        Assert.True(top.R > top.B AndAlso bottom.B > bottom.R, top.ToString() & " " & bottom.ToString())
        Assert.Equal(8, Field(form, "_gridSide"))
        Assert.Equal(40, Field(form, "_scale"))
        For Each folder As String In {"_alarmFolder", "_videoFolder", "_captureFolder", "_logFolder"}
            Assert.True(IO.Directory.Exists(CStr(Field(form, folder))), folder)
        Next
        CloseAnswering(form, DialogResult.Yes)
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub AnsweringNoKeepsTheWindow()
        Dim form As ImageViewerForm = OpenForm()
        CloseAnswering(form, DialogResult.No)
        Assert.False(form.IsDisposed)
        Assert.True(form.Visible)
        ' A click after answering No shows that the form is still live before it is finally closed
        ' with Yes.
        form.buttonSchemeInc.PerformClick()
        CloseAnswering(form, DialogResult.Yes)
        Assert.True(form.IsDisposed)
    End Sub
End Class
