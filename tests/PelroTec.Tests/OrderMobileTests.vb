Imports System.Net
Imports Entities
Imports Xunit

Public Class OrderMobileTests
    Inherits ApiTest

    <Fact>
    Public Sub StoresAndGivesAnOrder()
        ' A row with IdPedido 50 already exists, yet the posts still answer 1 and 2. The answered
        ' id therefore does not continue from this row.
        db.Execute("insert into tblordermobile (IdPedido) values (50)")
        ' The total is 2*10 + 3*2.5 = 27.5, which the stored header must carry.
        Dim lines = {New With {.IdProducto = "P1", .Cantidad = 2, .Precio = 10}, New With {.IdProducto = "P2", .Cantidad = 3, .Precio = 2.5}}
        ' An empty tipoPago and a missing IdUsuario are stored as "CRE" and "DEMO".
        Assert.Equal("1", Answer(HttpStatusCode.Created, "POST", "api/ordermobile", New With {.IdCliente = "C1", .tipoPago = "", .collectionDetailOrder = lines}).ToString())
        Assert.Equal("2", Answer(HttpStatusCode.Created, "POST", "api/ordermobile", New With {.IdCliente = "C2", .IdUsuario = "U2", .tipoPago = "CON", .collectionDetailOrder = lines}).ToString())
        ' The second line's NUL character makes the line insert fail, after the first line would
        ' be valid.
        Dim unstorable = {lines(0), New With {.IdProducto = "P" & ChrW(0), .Cantidad = 1, .Precio = 10}}
        ' The failed post answers 404 and leaves neither a header for C3 nor any of its lines.
        ' Only orders 1 and 2 keep two lines each.
        Assert.Equal(HttpStatusCode.NotFound, Send("POST", "api/ordermobile", New With {.IdCliente = "C3", .collectionDetailOrder = unstorable}).StatusCode)
        Dim order = GetOk("api/ordermobile/1")
        Assert.Equal("C1 DEMO CRE 27.5", order("IdCliente").ToString() & " " & order("IdUsuario").ToString() & " " & order("tipoPago").ToString() & " " & CDec(order("total")))
        Assert.Equal("CON U2", GetOk("api/ordermobile/2")("tipoPago").ToString() & " " & GetOk("api/ordermobile/2")("IdUsuario").ToString())
        Assert.Equal({1L, 1, 2, 2}, db.All(Of DetOrderMobile)().Select(Function(d) d.IdPedido).OrderBy(Function(i) i))
        Assert.Equal(0L, db.Scalar("select count(*) from tblordermobile where IdCliente='C3'"))
        Assert.Equal("Pedido No Encontrado.!", Answer(HttpStatusCode.NotFound, "GET", "api/ordermobile/9").ToString())
    End Sub
End Class
