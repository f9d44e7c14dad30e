''' <summary>
''' A proforma header with its lines in collectionDetProforma. api/proformas stores it with the
''' company's IdEmpresa and takes the seller's IdAlmacenP as the warehouse, not the IdAlmacen that
''' was sent.
''' </summary>
Public Class Proformas
    Public Property IdProforma As Long
    Public Property IdEmpresa As Integer
    Public Property IdVendedor As String
    Public Property IdAlmacen As Integer
    Public Property IdCliente As String
    Public Property Fecha As Date
    Public Property Total As Decimal
    Public Property StatusType As Enumerator.StatusType
    Public Property collectionDetProforma As List(Of DetProformas)
End Class
