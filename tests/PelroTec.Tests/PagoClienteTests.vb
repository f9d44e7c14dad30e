Imports System.Net
Imports Xunit

Public Class PagoClienteTests
    Inherits ApiTest

    <Fact>
    Public Sub ListsTheOrdersWithTheirLines()
        db.Insert("tblpedidofood", New Entities.PedidoFood With {.Descripcion = "mesa 4"}, "IdPedido")
        ' The line points to order 1, the row inserted just before.
        db.Insert("tbldetpedidofood", New Entities.detPedidoFood With {.IdPedido = 1, .Cantidad = 2}, "IdDetalle")
        Dim order = GetOk("api/pagocliente").Single()
        Assert.Equal("mesa 4", CStr(order("Descripcion")))
        Assert.Equal(2D, CDec(order("CollectionDetailOrder").Single()("Cantidad")))
    End Sub

    <Fact>
    Public Sub StoresThePaymentWithNumberZero()
        ' Numero is sent as 5, but the stored payment must carry 0 while the other fields are
        ' kept. The answer "1" is the new IdPago.
        Dim body = New With {.IdVenta = 7, .IdCliente = "C1", .Numero = 5, .Monto = 100}
        Assert.Equal("1", CStr(Answer(HttpStatusCode.Created, "POST", "api/pagocliente", body)))
        Dim pago = db.Find(Of Entities.PagoCliente)("select * from tblpagocliente where IdPago = 1")
        Assert.Equal({"7", "C1", "0", "100"}, {CStr(pago.IdVenta), pago.IdCliente, CStr(pago.Numero), CStr(pago.Monto)})
    End Sub
End Class
