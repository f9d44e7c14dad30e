''' <summary>
''' A company's identifying details as plain settable properties, with no logic.
''' </summary>
Public Class Company
    Public Property IdEmpresa As Integer
    Public Property Nombre As String
    Public Property Nit As String
    Public Property Direccion As String
End Class
