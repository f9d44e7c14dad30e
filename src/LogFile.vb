Imports System.IO

' The request log: a file per day in the folder given, opened for appending while a request runs.
Public Class LogFile
    Private writer As StreamWriter

    Public Sub New(path As String)
        Directory.CreateDirectory(path)
        Dim file = IO.Path.Combine(path, Today.ToString("yyyyMMdd") & ".log")
        writer = New StreamWriter(New FileStream(file, FileMode.Append, FileAccess.Write, FileShare.ReadWrite))
    End Sub

    Public ReadOnly Property IsOpen As Boolean
        Get
            Return writer IsNot Nothing
        End Get
    End Property

    Public Sub CloseLog()
        writer.Close()
        writer = Nothing
    End Sub
End Class
