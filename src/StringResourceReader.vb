' Stand-in: the program's hidden strings are not in these sources, so every offset reads as an
' empty string.
Friend NotInheritable Class StringResourceReader
    Friend Shared Function ReadString(offset As Integer) As String
        Return String.Empty
    End Function
End Class
