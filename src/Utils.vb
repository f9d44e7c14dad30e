Public Module Utils
    ' The text of an error response: the exception's message followed by those of its inner exceptions.
    Public Function getMessage(ex As Exception) As String
        If ex.InnerException Is Nothing Then Return ex.Message
        Return ex.Message & " " & getMessage(ex.InnerException)
    End Function
End Module
