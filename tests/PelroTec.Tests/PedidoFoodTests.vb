Imports System.Net
Imports Xunit

Public Class PedidoFoodTests
    Inherits ApiTest

    <Fact>
    Public Sub StoresAnOrderWithItsLinesAndListsIt()
        Dim pizza As New Entities.ProductLocal With {.Descripcion = "Pizza"}
        db.Insert("tblproductlocal", pizza, "IdProducto")
        ' The existing order of u2 takes id 1, so the posted order answers 2.
        db.Insert("tblpedidofood", New Entities.PedidoFood With {.IdUsuario = "u2"}, "IdPedido")
        Dim lines = {New With {.IdProducto = pizza.IdProducto, .Cantidad = 2}, New With {.IdProducto = pizza.IdProducto, .Cantidad = 3}}
        Dim body = New With {.IdUsuario = "u1", .Descripcion = "mesa 4", .Estado = 1, .CollectionDetailOrder = lines}
        Assert.Equal("2", CStr(Answer(HttpStatusCode.Created, "POST", "api/pedidofood", body)))
        ' A Nothing entry among the lines answers 400, and no third order is stored.
        Answer(HttpStatusCode.BadRequest, "POST", "api/pedidofood", New With {.IdUsuario = "u3", .CollectionDetailOrder = {lines(0), Nothing}})

        Assert.Equal(2, GetOk("api/pedidofood").Count)
        Dim order = GetOk("api/pedidofood/2").Single()
        Assert.Equal("mesa 4", CStr(order("Descripcion")))
        ' The quantities are sorted because the order of lines in the answer is not fixed.
        Assert.Equal({2D, 3D}, order("CollectionDetailOrder").Select(Function(l) CDec(l("Cantidad"))).OrderBy(Function(c) c))
        Dim mine = GetOk("api/pedidofood/listbyIdUsuario/u1").Single()
        ' The list by user holds only u1's order, and each line carries its Product with the
        ' description.
        Assert.Equal(2, mine("CollectionDetailOrder").Count(Function(l) CStr(l("Product")("Descripcion")) = "Pizza"))
    End Sub

    <Fact>
    Public Sub AddsLinesOnlyWhileTheOrderIsOpen()
        db.Insert("tblpedidofood", New Entities.PedidoFood With {.Estado = 1}, "IdPedido")
        Dim body = New With {.IdPedido = 1, .CollectionDetailOrder = {New With {.IdProducto = 5, .Cantidad = 1}}}
        ' While the order has state 1, the PUT adds the line and answers 202 with the order id.
        Assert.Equal("1", CStr(Answer(HttpStatusCode.Accepted, "PUT", "api/pedidofood/1", body)))
        db.Execute("update tblpedidofood set Estado = 3")
        ' Once the state is 3, the same PUT answers 304. The count below proves that no second
        ' line for product 5 was added.
        Assert.Equal(HttpStatusCode.NotModified, Send("PUT", "api/pedidofood/1", body).StatusCode)
        Assert.Equal(1L, db.Scalar("select count(*) from tbldetpedidofood where IdPedido = 1 and IdProducto = 5"))
    End Sub
End Class
