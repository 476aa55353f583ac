Friend NotInheritable Class TextHolder
    Friend Shared FirstText As String
    Friend Shared SecondText As String
End Class

Friend NotInheritable Class ItemListHolder
    ''' <summary>
    ''' Nothing until assigned, so indexing it earlier throws NullReferenceException.
    ''' </summary>
    Friend Shared Items As FilterBank.ChannelBuffer()
End Class

Friend NotInheritable Class ValueHolder
    Friend Shared Value As Object
End Class

Friend NotInheritable Class ErrorHolder
    ''' <summary>
    ''' Stays Nothing until an exception is first stored.
    ''' </summary>
    Friend Shared [Error] As Exception
End Class

Friend NotInheritable Class StringHolder
    Friend Shared Text As String
End Class

Friend NotInheritable Class ChannelArrayHolder
    Friend Shared Items As SignalFilter.FilterChannel()
End Class

Friend NotInheritable Class ShortArrayHolder
    Friend Shared Samples As Short()
End Class

Friend NotInheritable Class VideoWriterHolder
    Friend Shared Video As OpenCvSharp.VideoWriter
End Class

Friend NotInheritable Class ArrayFactory
    Friend Shared Function Create(count As Integer) As String()
        Return New String(count - 1) {}
    End Function
End Class

Friend NotInheritable Class ShortArrayFactory
    Friend Shared Function Create(count As Integer) As Short()
        Return New Short(count - 1) {}
    End Function
End Class

Friend NotInheritable Class ArrayHelper
    Friend Shared Function CreateDoubleArray(count As Integer) As Double()
        Return New Double(count - 1) {}
    End Function
End Class

Friend NotInheritable Class ScaleConverter
    Friend Shared Function Execute(value As Object) As Integer
        Return CInt(value)
    End Function
End Class

Friend NotInheritable Class DefaultHolder05
    Friend Shared Function Execute(value As Object) As Byte
        Return CByte(value)
    End Function
End Class

Friend NotInheritable Class DefaultHolder31
    Friend Shared Function RoundToInteger(value As Double) As Double
        Return Math.Round(value)
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder094
    Friend Shared Function InvokeStatic(value As Integer) As Integer
        Return Math.Abs(value)
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder130
    Friend Shared Function Execute(value As Object, style As String) As String
        Return Format(value, style)
    End Function
    Friend Shared Function InvokeStatic(value As Object, style As String) As String
        Return Execute(value, style)
    End Function
    Friend Shared Function [Call](value As Object, style As String) As String
        Return Execute(value, style)
    End Function
    Friend Shared Function Run(value As Object, style As String) As String
        Return Execute(value, style)
    End Function
End Class

Friend NotInheritable Class SharedHolder32
    Friend Shared Function Invoke(value As Object) As String
        Return value.ToString()
    End Function
End Class

Friend NotInheritable Class DefaultHolder23
    Friend Shared Function Execute(parts As String()) As String
        Return String.Concat(parts)
    End Function
    Friend Shared Function InvokeStatic(parts As String()) As String
        Return Execute(parts)
    End Function
    Friend Shared Function [Call](parts As String()) As String
        Return Execute(parts)
    End Function
    Friend Shared Function Run(parts As String()) As String
        Return Execute(parts)
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder103
    Friend Shared Function Execute(index As Byte) As String
        Return CType(index, OpenCvSharp.ColormapTypes).ToString()
    End Function
End Class

Friend NotInheritable Class ByteValueReader
    Friend Shared Function Run(value As Integer) As Byte
        Return CByte(value)
    End Function
End Class

Friend NotInheritable Class InstanceHolder57
    Friend Shared Function Run(value As UShort) As Byte
        Return CByte(value)
    End Function
End Class

Friend NotInheritable Class InstanceHolder34
    Friend Shared Function Run(value As Byte) As Byte
        Return Convert.ToByte(value)
    End Function
End Class

Friend NotInheritable Class SourceFormReader
    Friend Shared Function Invoke(form As ImageViewerForm) As IO.Ports.SerialPort
        Return form.serialPort1
    End Function
End Class

Friend NotInheritable Class InstanceHolder17
    Friend Shared Function Invoke(form As ImageViewerForm) As RadioButton
        Return form.radioButton8by8
    End Function
End Class

Friend NotInheritable Class ModeFourLocator
    Friend Shared Function Invoke(form As ImageViewerForm) As RadioButton
        Return form.radioButton16by16
    End Function
End Class

Friend NotInheritable Class SharedHolder78
    Friend Shared Function Invoke(form As ImageViewerForm) As CheckBox
        Return form.checkBoxRec
    End Function
End Class

Friend NotInheritable Class SharedHolder18
    Friend Shared Function Invoke(form As ImageViewerForm) As Button
        Return form.btInc
    End Function
End Class

Friend NotInheritable Class SharedHolder80
    Friend Shared Function Invoke(form As ImageViewerForm) As Button
        Return form.btDec
    End Function
End Class

Friend NotInheritable Class SharedHolder23
    Friend Shared Function Invoke(form As ImageViewerForm) As RadioButton
        Return form.radioButtonArea
    End Function
End Class

Friend NotInheritable Class SharedHolder50
    Friend Shared Function Invoke(form As ImageViewerForm) As RadioButton
        Return form.radioButtonAlldata
    End Function
End Class

Friend NotInheritable Class FormEnabledProvider
    Friend Shared Function Invoke(form As ImageViewerForm) As RadioButton
        Return SharedHolder50.Invoke(form)
    End Function
End Class

Friend NotInheritable Class InstanceHolder70
    Friend Shared Function Invoke(form As ImageViewerForm) As RadioButton
        Return form.radioButtonNormal
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder095
    Friend Shared Function Invoke(form As ImageViewerForm) As RadioButton
        Return form.radioButtonMirror
    End Function
End Class

Friend NotInheritable Class LabelLocator
    Friend Shared Function Invoke(form As ImageViewerForm) As Label
        Return form._labelXy
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder062
    Friend Shared Function Invoke(form As ImageViewerForm) As Label
        Return form.labelColorSchemes
    End Function
End Class

Friend NotInheritable Class ViewerWindowLocator
    Friend Shared Function Invoke(form As ImageViewerForm) As OpenCvSharp.UserInterface.PictureBoxIpl
        Return form._heatBarPictureBox
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder058
    Friend Shared Function Invoke(form As ImageViewerForm) As Label
        Return form.lbInterval
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder017
    Friend Shared Function Invoke(form As ImageViewerForm) As CheckBox
        Return form.checkBoxFir
    End Function
End Class

Friend NotInheritable Class SharedHolder36
    Friend Shared Function Invoke(form As ImageViewerForm) As Label
        Return form._comStatusLabel
    End Function
End Class

Friend NotInheritable Class SharedHolder62
    Friend Shared Function Invoke(form As ImageViewerForm) As NumericUpDown
        Return form._numericUpDownScaleMinFixed
    End Function
End Class

Friend NotInheritable Class SharedHolder67
    Friend Shared Function Invoke(form As ImageViewerForm) As NumericUpDown
        Return form._numericUpDownScaleMaxFixed
    End Function
End Class

Friend NotInheritable Class LogCheckBoxLocator
    Friend Shared Function Invoke(form As ImageViewerForm) As CheckBox
        Return form._checkBoxSaveTemp
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder067
    Friend Shared Function Invoke(button As RadioButton) As Boolean
        Return button.Checked
    End Function
End Class

Friend NotInheritable Class CheckedStateReader
    Friend Shared Function Invoke(box As CheckBox) As Boolean
        Return box.Checked
    End Function
End Class

Namespace Global
    Friend NotInheritable Class Enabled
        Friend Shared Function Invoke(box As CheckBox) As Boolean
            Return App.CheckedStateReader.Invoke(box)
        End Function
    End Class
End Namespace

Friend NotInheritable Class SelfInstanceHolder009
    Friend Shared Sub Invoke(box As CheckBox, value As Boolean)
        box.Checked = value
    End Sub
End Class

Friend NotInheritable Class SharedHolder02
    Friend Shared Sub Invoke(control As Control, value As Boolean)
        control.Enabled = value
    End Sub
End Class

Friend NotInheritable Class SharedHolder86
    Friend Shared Sub Invoke(control As Control, value As String)
        control.Text = value
    End Sub
End Class

Friend NotInheritable Class SharedHolder77
    Friend Shared Sub Invoke(control As Control, value As Color)
        control.BackColor = value
    End Sub
End Class

Friend NotInheritable Class SelfInstanceHolder010
    Friend Shared Function Run(red As Integer, green As Integer, blue As Integer) As Color
        Return Color.FromArgb(red, green, blue)
    End Function
End Class

Friend NotInheritable Class SharedHolder05
    Friend Shared Function Invoke(box As CheckBox) As CheckState
        Return box.CheckState
    End Function
End Class

Friend NotInheritable Class SharedHolder19
    Friend Shared Function Invoke(box As NumericUpDown) As Decimal
        Return box.Value
    End Function
End Class

Friend NotInheritable Class ValueSetter
    Friend Shared Sub Invoke(box As NumericUpDown, value As Decimal)
        box.Value = value
    End Sub
End Class

Friend NotInheritable Class SelfInstanceHolder046
    Friend Shared Function Run(first As Decimal, second As Decimal) As Integer
        Return Decimal.Compare(first, second)
    End Function
End Class

Friend NotInheritable Class DefaultHolder03
    Friend Shared Function Run(first As Decimal, second As Decimal) As Decimal
        Return Decimal.Subtract(first, second)
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder064
    Friend Shared Sub Invoke(box As OpenCvSharp.UserInterface.PictureBoxIpl, image As OpenCvSharp.Mat)
        box.ImageIpl = image
    End Sub
End Class

Friend NotInheritable Class OverlayRenderer
    Friend Shared Sub Invoke(form As Form, cursor As Cursor)
        form.Cursor = cursor
    End Sub
End Class

Friend NotInheritable Class OverlayValueProvider
    Friend Shared Function Execute() As Cursor
        Return Cursors.Cross
    End Function
End Class

Friend NotInheritable Class DefaultHolder20
    Friend Shared Function InvokeStatic() As Cursor
        Return Cursors.Default
    End Function
End Class

Friend NotInheritable Class DefaultHolder36
    Friend Shared Function InvokeStatic(text As String) As DialogResult
        Return MessageBox.Show(text)
    End Function
End Class

Friend NotInheritable Class InstanceHolder46
    Friend Shared Function [Call](text As String, caption As String, buttons As MessageBoxButtons) As DialogResult
        Return MessageBox.Show(text, caption, buttons)
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder034
    Friend Shared Sub Invoke(e As ComponentModel.CancelEventArgs, value As Boolean)
        e.Cancel = value
    End Sub
End Class

Friend NotInheritable Class SharedHolder40
    Friend Shared Sub Invoke(value As IDisposable)
        value.Dispose()
    End Sub
End Class

Friend NotInheritable Class MouseButtonReader
    Friend Shared Function Invoke(e As MouseEventArgs) As MouseButtons
        Return e.Button
    End Function
End Class

Friend NotInheritable Class InstanceHolder56
    Friend Shared Function Invoke(e As MouseEventArgs) As Integer
        Return e.X
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder053
    Friend Shared Function Invoke(e As MouseEventArgs) As Integer
        Return e.Y
    End Function
End Class

Friend NotInheritable Class DefaultHolder30
    Friend Shared Function Execute(point As Point) As Integer
        Return point.X
    End Function
    Friend Shared Function InvokeStatic(point As Point) As Integer
        Return Execute(point)
    End Function
End Class

Friend NotInheritable Class DefaultHolder45
    Friend Shared Function Execute(point As Point) As Integer
        Return point.Y
    End Function
    Friend Shared Function InvokeStatic(point As Point) As Integer
        Return Execute(point)
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder108
    Friend Shared Sub InvokeStatic(ByRef point As Point, value As Integer)
        point.X = value
    End Sub
End Class

Friend NotInheritable Class SelfInstanceHolder090
    Friend Shared Sub InvokeStatic(ByRef point As Point, value As Integer)
        point.Y = value
    End Sub
End Class

Friend NotInheritable Class PointClamper
    ''' <summary>
    ''' The image starts at the picture box's corner, so a negative coordinate lies outside it.
    ''' </summary>
    Friend Shared Sub Apply(ByRef point As Point)
        point = New Point(Math.Max(point.X, 0), Math.Max(point.Y, 0))
    End Sub
End Class

Friend NotInheritable Class SharedHolder68
    Friend Shared Function Invoke(port As IO.Ports.SerialPort) As Boolean
        Return port.IsOpen
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder077
    Friend Shared Sub Invoke(port As IO.Ports.SerialPort)
        port.Close()
    End Sub
End Class

Friend NotInheritable Class SelfInstanceHolder019
    Friend Shared Sub Invoke(port As IO.Ports.SerialPort)
        port.DiscardInBuffer()
    End Sub
End Class

Friend NotInheritable Class SelfInstanceHolder037
    Friend Shared Sub Invoke(port As IO.Ports.SerialPort, buffer As Byte(), offset As Integer, count As Integer)
        port.Write(buffer, offset, count)
    End Sub
End Class

Friend NotInheritable Class SelfInstanceHolder104
    Friend Shared Function Invoke(timer As Threading.Timer, dueTime As Integer, period As Integer) As Boolean
        Return timer.Change(dueTime, period)
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder096
    Friend Shared Sub Invoke(timer As Threading.Timer)
        timer.Dispose()
    End Sub
End Class

Friend NotInheritable Class InstanceHolder05
    Friend Shared Function Run() As Date
        Return Now
    End Function
End Class

Friend NotInheritable Class InstanceHolder43
    Friend Shared Function Run(stamp As Date) As Integer
        Return Hour(stamp)
    End Function
End Class

Friend NotInheritable Class DatePartReader
    Friend Shared Function Run(stamp As Date) As Integer
        Return Minute(stamp)
    End Function
End Class

Friend NotInheritable Class DefaultHolder18
    Friend Shared Function Run(stamp As Date) As Integer
        Return Second(stamp)
    End Function
End Class

Friend NotInheritable Class InstanceHolder19
    Friend Shared Function Run(path As String, append As Boolean, encoding As Text.Encoding) As IO.StreamWriter
        Return New IO.StreamWriter(path, append, encoding)
    End Function
End Class

Friend NotInheritable Class InstanceHolder66
    Friend Shared Function Run() As Text.Encoding
        Return Text.Encoding.Default
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder036
    Friend Shared Sub Invoke(writer As IO.StreamWriter, line As String)
        writer.WriteLine(line)
    End Sub
End Class

Friend NotInheritable Class SelfInstanceHolder112
    Friend Shared Sub Invoke(writer As IO.StreamWriter)
        writer.Flush()
    End Sub
End Class

Friend NotInheritable Class InstanceHolder40
    Friend Shared Sub Invoke(writer As IO.StreamWriter)
        writer.Close()
    End Sub
End Class

Friend NotInheritable Class InputArrayConverter
    Friend Shared Function Execute(image As OpenCvSharp.Mat) As OpenCvSharp.InputArray
        Return image
    End Function
End Class

Friend NotInheritable Class DefaultHolder46
    Friend Shared Function Execute(image As OpenCvSharp.Mat) As OpenCvSharp.OutputArray
        Return image
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder068
    Friend Shared Sub Execute(source As OpenCvSharp.InputArray, destination As OpenCvSharp.OutputArray, code As OpenCvSharp.ColorConversionCodes, channels As Integer)
        OpenCvSharp.Cv2.CvtColor(source, destination, code, channels)
    End Sub
End Class

Friend NotInheritable Class ColorMapApplier
    Friend Shared Sub Execute(source As OpenCvSharp.InputArray, destination As OpenCvSharp.OutputArray, colorMap As OpenCvSharp.ColormapTypes)
        OpenCvSharp.Cv2.ApplyColorMap(source, destination, colorMap)
    End Sub
End Class

Friend NotInheritable Class DefaultHolder51
    Friend Shared Sub Execute(source As OpenCvSharp.InputArray, destination As OpenCvSharp.OutputArray, mode As OpenCvSharp.FlipMode)
        OpenCvSharp.Cv2.Flip(source, destination, mode)
    End Sub
End Class

Friend NotInheritable Class DefaultHolder08
    Friend Shared Sub Execute(source As OpenCvSharp.InputArray, destination As OpenCvSharp.OutputArray, size As OpenCvSharp.Size, factorX As Double, factorY As Double, interpolation As OpenCvSharp.InterpolationFlags)
        OpenCvSharp.Cv2.Resize(source, destination, size, factorX, factorY, interpolation)
    End Sub
End Class

Friend NotInheritable Class SizeInitializer
    Friend Shared Sub Initialize(ByRef size As OpenCvSharp.Size)
        size = New OpenCvSharp.Size()
    End Sub
End Class

Friend NotInheritable Class SelfInstanceHolder073
    Friend Shared Sub Invoke(value As IDisposable)
        value.Dispose()
    End Sub
End Class

Friend NotInheritable Class InstanceHolder01
    Friend Shared Function Invoke(sound As IO.Stream) As Media.SoundPlayer
        Return New Media.SoundPlayer(sound)
    End Function
End Class

Friend NotInheritable Class SelfInstanceHolder057
    Friend Shared Sub Invoke(player As Media.SoundPlayer)
        player.Play()
    End Sub
End Class

Friend NotInheritable Class ResourceHolder
    Friend Shared ReadOnly Property Resource As IO.Stream
        Get
            Return GetType(ResourceHolder).Assembly.GetManifestResourceStream("Resource.wav")
        End Get
    End Property
    Friend Shared ReadOnly Property Entry As IO.Stream
        Get
            Return GetType(ResourceHolder).Assembly.GetManifestResourceStream("Entry.wav")
        End Get
    End Property
End Class
