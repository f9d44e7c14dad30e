''' <summary>
''' Returns every customer schedule row, read from tblprogramacioncliente.
''' </summary>
Public Class DALProgramacionCliente
    Private ReadOnly db As New Conection

    Public Function ListAll() As List(Of ProgramacionCliente)
        Return db.All(Of ProgramacionCliente)()
    End Function
End Class
