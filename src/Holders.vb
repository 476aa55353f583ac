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
