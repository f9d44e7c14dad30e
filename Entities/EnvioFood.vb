''' <summary>
''' An EnvioFood row for an IdPedido; its StatusType can also be set through enuStatusType.
''' </summary>
Public Class EnvioFood
    Inherits EnuStatusEntity
    Public Property IdEnvio As Long
    Public Property IdPedido As Long
    Public Property IdUsuario As String
    Public Property Fecha As Date
    Public Property Estado As Integer
End Class
