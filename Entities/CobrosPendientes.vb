''' <summary>
''' One pending collection, tied to a collection register by idRegistro.
''' </summary>
Public Class CobrosPendientes
    Public Property idCobro As Long
    Public Property idRegistro As Long
    Public Property idCobrador As String
    Public Property IdCliente As String
    Public Property IdVenta As Long
    Public Property monto As Decimal
    Public Property fecha As Date
    ''' <summary>
    ''' This chooses whether Save updates the row by idCobro or inserts a new one.
    ''' </summary>
    Public Property StatusType As Enumerator.StatusType
End Class
