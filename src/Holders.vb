''' <summary>
''' Shared fields hold state reached from anywhere in the assembly: texts, a value, the stored
''' exception, sample and channel arrays, and a video writer. The small static helpers each wrap one
''' call: sizing new arrays, converting to Integer, showing a message box, cancelling an event,
''' rescheduling a timer, closing a writer, resizing with OpenCV, and opening embedded WAV
''' resources. No helper keeps state of its own, so callers exchange data only through these fields
''' and must read them after they are assigned.
''' </summary>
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
        ' The argument is the upper bound, so count 5 gives indices 0 to 4 and count 0 gives an
        ' empty array.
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
        ' CInt rounds halves to even, so 2.5 gives 2 and 3.5 gives 4; Nothing gives 0 and values
        ' outside the Integer range throw OverflowException.
        Return CInt(value)
    End Function
End Class

Friend NotInheritable Class LabelLocator
    Friend Shared Function Invoke(form As ImageViewerForm) As Label
        Return form._labelXy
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

Friend NotInheritable Class MouseButtonReader
    Friend Shared Function Invoke(e As MouseEventArgs) As MouseButtons
        Return e.Button
    End Function
End Class

Friend NotInheritable Class PointClamper
    ''' <summary>
    ''' The image starts at the picture box's corner, so a negative coordinate lies outside it.
    ''' </summary>
    Friend Shared Sub Apply(ByRef point As Point)
        ' Each axis is clamped on its own, so (-3, 7) becomes (0, 7).
        point = New Point(Math.Max(point.X, 0), Math.Max(point.Y, 0))
    End Sub
End Class

Friend NotInheritable Class SelfInstanceHolder104
    Friend Shared Function Invoke(timer As Threading.Timer, dueTime As Integer, period As Integer) As Boolean
        ' A dueTime of Timeout.Infinite stops the timer, and a period of Timeout.Infinite makes it
        ' fire once only.
        Return timer.Change(dueTime, period)
    End Function
End Class

Friend NotInheritable Class InstanceHolder40
    Friend Shared Sub Invoke(writer As IO.StreamWriter)
        writer.Close()
    End Sub
End Class

Friend NotInheritable Class DefaultHolder08
    Friend Shared Sub Execute(source As OpenCvSharp.InputArray, destination As OpenCvSharp.OutputArray, size As OpenCvSharp.Size, factorX As Double, factorY As Double, interpolation As OpenCvSharp.InterpolationFlags)
        ' When size is 0 by 0, as SizeInitializer produces, OpenCV derives the output size from
        ' factorX and factorY instead.
        OpenCvSharp.Cv2.Resize(source, destination, size, factorX, factorY, interpolation)
    End Sub
End Class

Friend NotInheritable Class SizeInitializer
    Friend Shared Sub Initialize(ByRef size As OpenCvSharp.Size)
        size = New OpenCvSharp.Size()
    End Sub
End Class

Friend NotInheritable Class ResourceHolder
    Friend Shared ReadOnly Property Resource As IO.Stream
        Get
            ' Each read opens a new stream that the caller must dispose; the result is Nothing
            ' when no resource has exactly this name.
            Return GetType(ResourceHolder).Assembly.GetManifestResourceStream("Resource.wav")
        End Get
    End Property
    Friend Shared ReadOnly Property Entry As IO.Stream
        Get
            Return GetType(ResourceHolder).Assembly.GetManifestResourceStream("Entry.wav")
        End Get
    End Property
End Class
