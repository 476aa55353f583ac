Imports System.IO.Ports
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the real form: the sensor stand-in answers on /dev/ttyS99; /dev/ttyS98 is one end of a
''' pty pair whose other end, FeedEnd, lets a test play the sensor byte by byte (tests/run.sh
''' starts both).
''' </summary>
Friend Module Harness
    Friend Const SensorPort As String = "/dev/ttyS99"
    Friend Const FeedPort As String = "/dev/ttyS98"
    Friend Const FeedEnd As String = "/tmp/thermal-feed"
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Friend Function Field(form As ImageViewerForm, name As String) As Object
        Return GetType(ImageViewerForm).GetField(name, Flags).GetValue(form)
    End Function

    Friend Function CallPrivate(form As ImageViewerForm, name As String, ParamArray args As Object()) As Object
        Return GetType(ImageViewerForm).GetMethod(name, Flags).Invoke(form, args)
    End Function

    Friend Sub Raise(control As Control, eventMethod As String, e As EventArgs)
        GetType(Control).GetMethod(eventMethod, Flags).Invoke(control, {e})
    End Sub

    Friend Function Pump(condition As Func(Of Boolean), Optional milliseconds As Integer = 5000) As Boolean
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        Do Until condition() OrElse Date.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return condition()
    End Function

    Friend Function OpenForm(Optional port As String = Nothing) As ImageViewerForm
        Dim form As New ImageViewerForm()
        form.Show()
        Pump(Function() False, 100)
        If port IsNot Nothing Then
            form._comPortComboBox.SelectedItem = port
            form._buttonComOpen.PerformClick()
        End If
        Return form
    End Function

    ''' <summary>
    ''' Closes the form, giving the close question the answer.
    ''' </summary>
    Friend Sub CloseAnswering(form As ImageViewerForm, answer As DialogResult)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                       timer.Stop()
                                       dialog.DialogResult = answer
                                   Next
                               End Sub
        timer.Start()
        form.Close()
        timer.Dispose()
    End Sub

    ''' <summary>
    ''' The test's end of the pty pair, with nothing left over from an earlier test.
    ''' </summary>
    Friend Function OpenFeed() As SerialPort
        Dim feed As New SerialPort(FeedEnd) With {.ReadTimeout = 2000}
        feed.Open()
        feed.DiscardInBuffer()
        Return feed
    End Function

    ''' <summary>
    ''' A reply as the sensor sends it: two length bytes, header, two bytes a reading, trailer with the side.
    ''' </summary>
    Friend Function Reply(side As Integer, readings As Short()) As Byte()
        Dim n As Integer = 2 * side * side + 5
        Dim bytes As New List(Of Byte) From {CByte(n >> 8), CByte(n And &HFF), &HA5, &H5A}
        For Each reading As Short In readings
            bytes.Add(CByte((reading >> 8) And &HFF))
            bytes.Add(CByte(reading And &HFF))
        Next
        bytes.AddRange({&HD, &HA, CByte(side)})
        Return bytes.ToArray()
    End Function

    ''' <summary>
    ''' Sends a reply and lets the form take it as its capture timer would.
    ''' </summary>
    Friend Sub Deliver(form As ImageViewerForm, feed As SerialPort, reply As Byte())
        feed.Write(reply, 0, reply.Length)
        Pump(Function() form.serialPort1.BytesToRead >= reply.Length, 2000)
        CallPrivate(form, "HandleCaptureTick", True)
    End Sub

    Friend Function Readings(first As Short, Optional count As Integer = 64) As Short()
        Return Enumerable.Repeat(first, count).ToArray()
    End Function

    Friend Function Pixel(box As PictureBox, x As Integer, y As Integer) As Color
        Return DirectCast(box.Image, Bitmap).GetPixel(x, y)
    End Function
End Module
