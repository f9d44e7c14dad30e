''' <summary>
''' An IdProgramacion that ties a customer to a seller on a Fecha.
''' </summary>
Public Class ProgramacionCliente
    Public Property IdProgramacion As Integer
    Public Property IdCliente As String
    Public Property IdVendedor As String
    Public Property Fecha As Date
End Class
