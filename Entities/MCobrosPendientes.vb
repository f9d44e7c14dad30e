''' <summary>
''' A collector's day. GET api/quasadexcobros opens it, with saldoInicial set to the sum of the
''' pending balances. POST api/mcobrospendientes closes it and sets estado 2, cobrado, saldoFinal
''' and cierre; its StatusType can also be set as enuStatusType.
''' </summary>
Public Class MCobrosPendientes
    Inherits EnuStatusEntity
    Public Property idRegistro As Long
    Public Property idCobrador As String
    Public Property apertura As Date
    Public Property cierre As Date
    Public Property fecha As Date
    Public Property saldoInicial As Decimal
    Public Property cobrado As Decimal
    Public Property saldoFinal As Decimal
    Public Property estado As Integer
End Class
