Public Class MCobrosPendientes
    Public Property idRegistro As Long
    Public Property idCobrador As String
    Public Property apertura As Date
    Public Property cierre As Date
    Public Property fecha As Date
    Public Property saldoInicial As Decimal
    Public Property cobrado As Decimal
    Public Property saldoFinal As Decimal
    Public Property estado As Integer
    Public Property StatusType As Enumerator.StatusType

    ' The same value as StatusType, under the name that some callers use.
    Public Property enuStatusType As Enumerator.StatusType
        Get
            Return StatusType
        End Get
        Set(value As Enumerator.StatusType)
            StatusType = value
        End Set
    End Property
End Class
