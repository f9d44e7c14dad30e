''' <summary>
''' A mobile order header: the customer, seller, IdTransportista, warehouse and Dosificacion, with
''' Total, Anticipo, NroFactura and ControlCode. Its lines are held in collectionDetPedidosMobil and
''' its payments in collectionPagos, beside a single PagoCliente in resumePagos. StatusType holds
''' the Save action, and api/clientes/histpedidos counts these rows by IdCliente and Fecha.
''' </summary>
Public Class PedidoMovil
    Public Property IdPedido As Long
    Public Property IdPedidoServer As Long
    Public Property IdCliente As String
    Public Property IdVendedor As String
    Public Property IdTransportista As String
    Public Property IdAlmacen As Integer
    Public Property IdDosificacion As Integer
    Public Property Tipo As Integer
    Public Property Fecha As Date
    Public Property Total As Decimal
    Public Property Anticipo As Decimal
    Public Property estado As Integer
    Public Property ControlCode As String
    Public Property NroFactura As Long
    Public Property StatusType As Enumerator.StatusType
    Public Property resumePagos As PagoCliente
    Public Property collectionDetPedidosMobil As List(Of DetPedidoMovil)
    Public Property collectionPagos As List(Of PagoCliente)
End Class
