Imports System.Net
Imports Xunit

Public Class EnvioFoodTests
    Inherits ApiTest

    <Fact>
    Public Sub GivesTheSentDeliveriesOnceAndMarksThemReceived()
        ' This order gets id 1 and state 1, and both deliveries below refer to it.
        db.Insert("tblpedidofood", New Entities.PedidoFood With {.Estado = 1}, "IdPedido")
        Answer(HttpStatusCode.Created, "POST", "api/enviofood", New With {.IdPedido = 1, .IdUsuario = "u1"})
        Answer(HttpStatusCode.Created, "POST", "api/enviofood", New With {.IdPedido = 1, .IdUsuario = "u2"})
        ' A NUL character in the user id makes storing fail, and the post answers 404 instead of
        ' 201.
        Assert.Equal(HttpStatusCode.NotFound, Send("POST", "api/enviofood", New With {.IdPedido = 1, .IdUsuario = "u" & ChrW(0)}).StatusCode)

        ' The first read gives u1 its one delivery. After the posts and this read, u1's delivery
        ' has state 40, u2's unread delivery has state 2, and the order has state 3.
        Assert.Equal(1L, CLng(GetOk("api/enviofood/u1").Single()("IdPedido")))
        Assert.Equal(40, db.Scalar("select Estado from tblenviofood where IdUsuario = 'u1'"))
        Assert.Equal(2, db.Scalar("select Estado from tblenviofood where IdUsuario = 'u2'"))
        Assert.Equal(3, db.Scalar("select Estado from tblpedidofood"))
        ' A second read finds nothing, because the delivery was already handed out once.
        Assert.Equal("Envios No Encontrados.!", CStr(Answer(HttpStatusCode.NotFound, "GET", "api/enviofood/u1")))
    End Sub
End Class
