Imports System.Net
Imports Xunit

Public Class TraspasoTests
    Inherits ApiTest

    <Fact>
    Public Sub PostListAndApprove()
        ' The company gets IdEmpresa 1, which the listed transfer must carry.
        db.Insert("tblcompany", New Entities.Company With {.Nombre = "E"}, "IdEmpresa")
        db.Execute("insert into tblparametromobil (Imei, IdVendedor, IdAlmacenP, IdAlmacenV) values ('I1','V1',1,2)")
        ' The 201 body is the new IdTraspaso.
        Dim id = Answer(HttpStatusCode.Created, "POST", "api/traspaso", New With {.IdVendedor = "V1", .IdAlmacenOrigen = 1, .IdAlmacenDestino = 2,
            .collectionDetTraspaso = {New With {.IdProducto = "P1", .Cantidad = 2}, New With {.IdProducto = "P2", .Cantidad = 1.5}}}).ToObject(Of Long)()
        ' A transfer with no lines and no origin is still created.
        Answer(HttpStatusCode.Created, "POST", "api/traspaso", New With {.IdVendedor = "V1", .IdAlmacenDestino = 1, .collectionDetTraspaso = {}})
        ' A Nothing line answers 400.
        Answer(HttpStatusCode.BadRequest, "POST", "api/traspaso", New With {.IdVendedor = "V1", .IdAlmacenDestino = 2, .collectionDetTraspaso = {New With {.IdProducto = "P3"}, Nothing}})
        ' A destination that is not a number fails binding and answers 400.
        Answer(HttpStatusCode.BadRequest, "POST", "api/traspaso", New With {.IdAlmacenDestino = "x"})

        Dim list = GetOk("api/traspaso/list/V1")
        ' Only the first transfer, with destination 2, is listed. The second, with destination 1,
        ' is not, although it is stored.
        Assert.Equal(id, list.Single()("IdTraspaso").ToObject(Of Long)())
        ' Listed transfers carry this fixed description and the company id.
        Assert.Equal("Traspaso desde Movil", list(0)("Descripcion").ToString())
        Assert.Equal(1, list(0)("IdEmpresa").ToObject(Of Integer)())
        Assert.Equal({"P1", "P2"}, list(0)("collectionDetTraspaso").Select(Function(d) d("IdProducto").ToString()).OrderBy(Function(s) s))

        ' Approval answers 202 with the id and stores the APPROVED status.
        Assert.Equal(id, Answer(HttpStatusCode.Accepted, "PUT", "api/traspaso/" & id, New With {.IdTraspaso = id, .IdEmpresa = 1, .IdAlmacenDestino = 2}).ToObject(Of Long)())
        Assert.Equal(Entities.Enumerator.StatusType.APPROVED, CType(db.Scalar("select statustype from tbltraspaso where idtraspaso=@p0", id), Entities.Enumerator.StatusType))
        ' An id that is not a number answers 400.
        Answer(HttpStatusCode.BadRequest, "PUT", "api/traspaso/" & id, New With {.IdTraspaso = "x"})
        ' Only the two created transfers exist. Failed posts and the approval add no rows.
        Assert.Equal(2L, db.Scalar("select count(*) from tbltraspaso"))
    End Sub
End Class
