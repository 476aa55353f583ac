' Stand-in for OpenCvSharp.UserInterface.PictureBoxIpl, which no OpenCvSharp4 package serves:
' a PictureBox that shows the OpenCV Mat handed to ImageIpl.
Namespace Global.OpenCvSharp.UserInterface
    Public Class PictureBoxIpl
        Inherits System.Windows.Forms.PictureBox

        Private _imageIpl As Mat

        Public Property ImageIpl As Mat
            Get
                Return _imageIpl
            End Get
            Set(value As Mat)
                _imageIpl = value
                Dim previous As System.Drawing.Image = Image
                If value Is Nothing OrElse value.Empty() Then
                    Image = Nothing
                Else
                    Using stream As New System.IO.MemoryStream(value.ToBytes(".png")), decoded As System.Drawing.Image = System.Drawing.Image.FromStream(stream)
                        Image = New System.Drawing.Bitmap(decoded)
                    End Using
                End If
                If previous IsNot Nothing Then previous.Dispose()
            End Set
        End Property
    End Class
End Namespace
