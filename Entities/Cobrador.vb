''' <summary>
''' Collector record with the management period and branch that are used to filter payments.
''' </summary>
Public Class Cobrador
    Public Property idCobrador As String
    Public Property Nombre As String
    Public Property idGestion As Integer
    Public Property idSucursal As Integer
End Class
