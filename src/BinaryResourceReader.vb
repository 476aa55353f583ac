''' <summary>
''' Reads the program's numeric constants, little-endian, by byte offset from the embedded
''' Resources/Constants.bin.
''' </summary>
Friend NotInheritable Class BinaryResourceReader
    ''' <summary>
    ''' Loaded once, on first use of the class, and shared by every read.
    ''' </summary>
    Private Shared ReadOnly Data As Byte() = Load()

    Private Shared Function Load() As Byte()
        Using stream As IO.Stream = GetType(BinaryResourceReader).Assembly.GetManifestResourceStream("Constants.bin"), buffer As New IO.MemoryStream()
            stream.CopyTo(buffer)
            ' Offsets count from the resource's first byte.
            Return buffer.ToArray()
        End Using
    End Function

    Friend Shared Function ReadInt32(offset As Integer) As Integer
        ' Reads four bytes at offset. ReadSingle also reads four and ReadDouble eight, and
        ' BitConverter throws when fewer remain.
        Return BitConverter.ToInt32(Data, offset)
    End Function

    Friend Shared Function ReadSingle(offset As Integer) As Single
        Return BitConverter.ToSingle(Data, offset)
    End Function

    Friend Shared Function ReadDouble(offset As Integer) As Double
        Return BitConverter.ToDouble(Data, offset)
    End Function
End Class
