Imports System.IO.Ports

Public Class SensorTests
    <Fact>
    Public Sub FindOpenAndCloseThePort()
        Dim form As ImageViewerForm = OpenForm()
        ' Clearing the list first means SensorPort can only appear there through the find button.
        form._comPortComboBox.Items.Clear()
        form._buttonFindCom.PerformClick()
        Assert.Contains(SensorPort, form._comPortComboBox.Items.Cast(Of String)())
        form._comPortComboBox.SelectedItem = SensorPort
        form._buttonComOpen.PerformClick()
        Assert.True(form.serialPort1.IsOpen)
        ' An open port puts its name in the status label, and closing the port turns the label's
        ' background pure red.
        Assert.Equal(SensorPort, form._comStatusLabel.Text)
        form._buttonComClose.PerformClick()
        Assert.False(form.serialPort1.IsOpen)
        Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), form._comStatusLabel.BackColor.ToArgb())
        CloseAnswering(form, DialogResult.Yes)
    End Sub

    <Fact>
    Public Sub LiveFramesFollowTheStandIn()
        Dim form As ImageViewerForm = OpenForm(SensorPort)
        form.btRequestRepeat.PerformClick()
        Assert.True(Pump(Function() form.lbPixelMax.Text <> ""))
        Dim readings As Short() = DirectCast(Field(form, "_readings"), Short())
        ' Both labels show the frame's extremes divided by ten, so _readings must hold the frame
        ' currently shown.
        Assert.Equal(Format(readings.Max() / 10, ""), form.lbPixelMax.Text)
        Assert.Equal(Format(readings.Min() / 10, ""), form.lbPixelMin.Text)
        Assert.InRange(readings.Max(), 300, 380)
        Assert.InRange(readings.Min(), 215, 260)
        Assert.NotNull(form._originPictureBox.Image)
        Dim first As String = form.lbPixelMax.Text & form.lbPixelMin.Text
        ' A later change in either label shows that frames keep arriving without another request.
        Assert.True(Pump(Function() form.lbPixelMax.Text & form.lbPixelMin.Text <> first))
        CloseAnswering(form, DialogResult.Yes)
    End Sub

    <Fact>
    Public Sub WrongLengthOrHeaderIsDroppedAndTheNextGoodFrameShown()
        Dim form As ImageViewerForm = OpenForm(FeedPort)
        Using feed As SerialPort = OpenFeed()
            Deliver(form, feed, Reply(8, Readings(250)))
            Assert.Equal("25", form.lbPixelMax.Text)
            ' An 8 by 8 reply is 135 bytes: two length bytes holding 133, two header bytes, 128
            ' data bytes and a three-byte trailer. Only the first 40 bytes arrive before the tick.
            Dim chunked As Byte() = Reply(8, Readings(260))
            feed.Write(chunked, 0, 40)
            Pump(Function() form.serialPort1.BytesToRead >= 40, 2000)
            ' The other 95 bytes are written 300 ms later, while the tick is running, so 26
            ' appears only if the tick collects a reply that arrives in two parts.
            Dim rest = Threading.Tasks.Task.Delay(300).ContinueWith(Sub(t) feed.Write(chunked, 40, chunked.Length - 40))
            CallPrivate(form, "HandleCaptureTick", True)
            rest.Wait()
            Assert.Equal("26", form.lbPixelMax.Text)
            ' With 63 readings this reply is 133 bytes in total but still declares 133 after its
            ' length bytes, so it is two bytes short. Zeroing byte 1 clears the next reply's low
            ' length byte, so that reply declares 0.
            Dim shortReply As Byte() = Reply(8, Readings(300, 63))
            Dim badHeader As Byte() = Reply(8, Readings(300))
            badHeader(1) = 0
            Deliver(form, feed, shortReply.Concat(badHeader).ToArray())
            ' A further tick over whatever remains of these 268 bytes still leaves the last good
            ' frame, 26, on show.
            CallPrivate(form, "HandleCaptureTick", True)
            Assert.Equal("26", form.lbPixelMax.Text)
            Deliver(form, feed, Reply(8, Readings(300)))
            Assert.Equal("30", form.lbPixelMax.Text)
        End Using
        CloseAnswering(form, DialogResult.Yes)
    End Sub

    <Fact>
    Public Sub ResolutionSwitchChangesGridAndRequest()
        Dim form As ImageViewerForm = OpenForm(FeedPort)
        Using feed As SerialPort = OpenFeed()
            ' Choosing 16 by 16 halves the scale to 20, which keeps the image 320 pixels wide.
            form.radioButton16by16.Checked = True
            Assert.Equal(16, Field(form, "_gridSide"))
            Assert.Equal(20, Field(form, "_scale"))
            form.btRequestRepeat.PerformClick()
            form.btComStop.PerformClick()
            ' Starting and stopping the repeat still sends one request. Its six bytes are the two
            ' header bytes, then 1 and 0, then the grid side 16, then a carriage return.
            Dim request(5) As Byte
            For i As Integer = 0 To 5
                request(i) = CByte(feed.ReadByte())
            Next
            Assert.Equal(New Byte() {&HA5, &H5A, 1, 0, 16, &HD}, request)
            Dim hotLast As Short() = Readings(200, 256)
            ' Only the last reading, the bottom-right cell, is hot. At scale 20 that cell spans x
            ' 300 to 319, so x 315 falls inside it and x 295 falls in its neighbour.
            hotLast(255) = 400
            Deliver(form, feed, Reply(16, hotLast))
            Assert.Equal(hotLast, DirectCast(Field(form, "_readings"), Short()))
            Assert.Equal("40", form.lbPixelMax.Text)
            Assert.NotEqual(Pixel(form._originPictureBox, 295, 318), Pixel(form._originPictureBox, 315, 318))
            form.radioButton8by8.Checked = True
            Assert.Equal(40, Field(form, "_scale"))
            Deliver(form, feed, Reply(8, Readings(270)))
            Assert.Equal("27", form.lbPixelMax.Text)
        End Using
        CloseAnswering(form, DialogResult.Yes)
    End Sub

    <Fact>
    Public Sub IntervalButtonsStepWithinBounds()
        Dim form As ImageViewerForm = OpenForm()
        form.btInc.PerformClick()
        Assert.Equal("300", form.lbInterval.Text)
        For i As Integer = 1 To 4
            form.btDec.PerformClick()
        Next
        ' Whatever the step size, the interval must end at 100 and the rate at 10, which is 1000
        ' ms divided by 100 ms.
        Assert.Equal("100", form.lbInterval.Text)
        Assert.Equal(10, Field(form, "_framesPerSecond"))
        CloseAnswering(form, DialogResult.Yes)
    End Sub

    <Fact>
    Public Sub ColourSchemeRecoloursHeatBarAndImage()
        Dim form As ImageViewerForm = OpenForm(FeedPort)
        Using feed As SerialPort = OpenFeed()
            ' Readings 200 to 263 give every cell a different value.
            Dim gradient As Short() = Enumerable.Range(0, 64).Select(Function(i) CShort(200 + i)).ToArray()
            Deliver(form, feed, Reply(8, gradient))
            Dim bar As Color = Pixel(form._heatBarPictureBox, 10, 2), image As Color = Pixel(form._originPictureBox, 300, 300)
            form.buttonSchemeInc.PerformClick()
            Assert.Equal("Winter", form.labelColorSchemes.Text)
            ' A new frame is delivered so the image is drawn with the new scheme before the
            ' colours are compared.
            Deliver(form, feed, Reply(8, gradient))
            Assert.NotEqual(bar, Pixel(form._heatBarPictureBox, 10, 2))
            Assert.NotEqual(image, Pixel(form._originPictureBox, 300, 300))
            form.buttonSchemeDec.PerformClick()
            Assert.Equal("Jet", form.labelColorSchemes.Text)
        End Using
        CloseAnswering(form, DialogResult.Yes)
    End Sub

    <Fact>
    Public Sub MirrorFlipsTheImage()
        Dim form As ImageViewerForm = OpenForm(FeedPort)
        Using feed As SerialPort = OpenFeed()
            Dim hotLeft As Short() = Readings(200)
            ' Only the top-left cell is hot. At scale 40, x 20 falls in the first column and x 300
            ' in the last, so mirroring should swap the two colours.
            hotLeft(0) = 400
            Deliver(form, feed, Reply(8, hotLeft))
            Dim left As Color = Pixel(form._originPictureBox, 20, 20), right As Color = Pixel(form._originPictureBox, 300, 20)
            form.radioButtonMirror.Checked = True
            Deliver(form, feed, Reply(8, hotLeft))
            Assert.Equal(left, Pixel(form._originPictureBox, 300, 20))
            Assert.Equal(right, Pixel(form._originPictureBox, 20, 20))
            Assert.NotEqual(left, right)
        End Using
        CloseAnswering(form, DialogResult.Yes)
    End Sub
End Class
