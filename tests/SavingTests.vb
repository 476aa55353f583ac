Imports System.IO.Ports
Imports OpenCvSharp

Public Class SavingTests
    ''' <summary>
    ''' Picks the most recently written file that matches the pattern, or Nothing when the folder
    ''' holds no such file.
    ''' </summary>
    Private Shared Function Newest(folder As String, pattern As String) As String
        Return IO.Directory.GetFiles(folder, pattern).OrderBy(Function(f) IO.File.GetLastWriteTime(f)).LastOrDefault()
    End Function

    <Fact>
    Public Sub SnapshotWritesTheShownFrame()
        Dim form As ImageViewerForm = OpenForm(FeedPort)
        Dim folder As String = CStr(Field(form, "_captureFolder"))
        Dim before As Integer = IO.Directory.GetFiles(folder, "capture_*.png").Length
        Using feed As SerialPort = OpenFeed()
            Deliver(form, feed, Reply(8, Readings(250)))
            form._buttonCapture.PerformClick()
        End Using
        Assert.Equal(before + 1, IO.Directory.GetFiles(folder, "capture_*.png").Length)
        ' An 8 by 8 grid at the default scale of 40 gives the 320 by 320 image checked here.
        Using shot As Mat = Cv2.ImRead(Newest(folder, "capture_*.png"))
            Assert.Equal(New OpenCvSharp.Size(320, 320), shot.Size())
        End Using
        CloseAnswering(form, DialogResult.Yes)
    End Sub

    <Fact>
    Public Sub RecordingWritesAVideoOfTheStreamedFrames()
        Dim form As ImageViewerForm = OpenForm(SensorPort)
        Dim folder As String = CStr(Field(form, "_videoFolder"))
        Dim before As Integer = IO.Directory.GetFiles(folder, "video_*.avi").Length
        form.btRequestRepeat.PerformClick()
        ' The record box is checked for being enabled only after a first frame from SensorPort has
        ' reached the labels.
        Assert.True(Pump(Function() form.lbPixelMax.Text <> ""))
        Assert.True(form.checkBoxRec.Enabled)
        form.checkBoxRec.Checked = True
        Pump(Function() False, 1500)
        ' Stopping the stream must also uncheck the record box, because the video file is counted
        ' and read straight after.
        form.btComStop.PerformClick()
        Assert.False(form.checkBoxRec.Checked)
        Assert.Equal(before + 1, IO.Directory.GetFiles(folder, "video_*.avi").Length)
        Using video As New VideoCapture(Newest(folder, "video_*.avi")), frame As New Mat()
            Assert.True(video.Read(frame))
            Assert.Equal(New OpenCvSharp.Size(320, 320), frame.Size())
            ' About 1.5 seconds of streaming is expected to yield between 3 and 20 frames.
            Assert.InRange(video.FrameCount, 3, 20)
        End Using
        CloseAnswering(form, DialogResult.Yes)
    End Sub
End Class
