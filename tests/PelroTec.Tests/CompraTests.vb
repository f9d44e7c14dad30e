Imports System.Net
Imports Xunit

' Purchases, inventory counts and proformas: a header and its lines.
Public Class CompraTests
    Inherits ApiTest

    Public Sub New()
        ' One company, which gets IdEmpresa 1 because the truncate restarted the identities.
        db.Insert("tblcompany", New Entities.Company With {.Nombre = "E"}, "IdEmpresa")
        ' The device of seller V1, with IdAlmacenP 4 and IdAlmacenV 2.
        db.Execute("insert into tblparametromobil (Imei, IdVendedor, IdAlmacenP, IdAlmacenV) values ('I1','V1',4,2)")
    End Sub

    <Fact>
    Public Sub CompraStoresTheHeaderAndItsLines()
        ' A first purchase, so that the one checked below gets id 2.
        Answer(HttpStatusCode.Created, "POST", "api/compra", New With {.IdUsuario = 6, .lstCompraDetail = {New With {.IdProducto = "X"}}})
        Dim id = Answer(HttpStatusCode.Created, "POST", "api/compra", New With {.IdUsuario = 5, .IdEmpresa = 9,
            .lstCompraDetail = {New With {.IdProducto = "P1", .IdSucursal = 8}, New With {.IdProducto = "P2"}}}).ToObject(Of Long)()
        Assert.Equal(2L, id)
        ' The header stores the company's IdEmpresa, 1, not the 9 that was sent.
        Assert.Equal(1, db.Scalar("select IdEmpresa from tblcompras where IdCompra=@p0", id))
        ' Each line takes IdEmpresa 1 and IdSucursal 5, the IdUsuario that was sent, whatever
        ' IdSucursal it had: P1 + 1 + 5 gives P115 and P2 gives P215.
        Assert.Equal("P115;P215", db.Scalar("select string_agg(IdProducto || IdEmpresa || IdSucursal, ';' order by IdDetalle) from tbldetailcompras where IdCompra=@p0", id))
        ' A null line fails the whole purchase with 400 and leaves no header behind, so the count
        ' stays at 2.
        Answer(HttpStatusCode.BadRequest, "POST", "api/compra", New With {.IdUsuario = 5, .lstCompraDetail = {New With {.IdProducto = "P3"}, Nothing}})
        Assert.Equal(2L, db.Scalar("select count(*) from tblcompras"))
    End Sub

    <Fact>
    Public Sub InventarioStoresTheCountAndItsLines()
        ' This row is counted at the end together with the posted one.
        db.Execute("insert into tblinventariomobil (IdInventario) values (9)")
        Dim id = Answer(HttpStatusCode.Created, "POST", "api/inventariomobil", New With {.IdVendedor = "V1", .Estado = 7,
            .lstDetailInventarioMobil = {New With {.IdProducto = "P1", .Cantidad = 3}, New With {.IdProducto = "P2"}}}).ToObject(Of Long)()
        ' Estado is stored as 1 although 7 was sent.
        Assert.Equal(1, db.Scalar("select Estado from tblinventariomobil where IdInventario=@p0", id))
        ' Both lines are stored with Pos1 to Pos5 adding up to 5: the line with Cantidad 3 and the
        ' line with no Cantidad alike.
        Assert.Equal(2L, db.Scalar("select count(*) from tbldetinventariomobil where IdRegistro=@p0 and Pos1+Pos2+Pos3+Pos4+Pos5=5", id))
        ' A null line fails the whole count with 400, and so does an Estado that cannot bind.
        Answer(HttpStatusCode.BadRequest, "POST", "api/inventariomobil", New With {.IdVendedor = "V1", .lstDetailInventarioMobil = {New With {.IdProducto = "P3"}, Nothing}})
        Answer(HttpStatusCode.BadRequest, "POST", "api/inventariomobil", New With {.Estado = "x"})
        ' Two rows: the one inserted with id 9 and the one posted; the failed posts stored
        ' nothing.
        Assert.Equal(2L, db.Scalar("select count(*) from tblinventariomobil"))
    End Sub

    <Fact>
    Public Sub ProformaTakesTheCompanyAndTheSellersWarehouse()
        db.Execute("insert into tblproformas (IdProforma) values (9)")
        Dim id = Answer(HttpStatusCode.Created, "POST", "api/proformas", New With {.IdVendedor = "V1", .IdAlmacen = 9,
            .collectionDetProforma = {New With {.IdProducto = "P1"}, New With {.IdProducto = "P2"}}}).ToObject(Of Long)()
        ' "14" is IdEmpresa 1 followed by IdAlmacen 4: the company and V1's IdAlmacenP, not the 9
        ' that was sent.
        Assert.Equal("14", db.Scalar("select IdEmpresa || '' || IdAlmacen from tblproformas where IdProforma=@p0", id))
        Assert.Equal("P1;P2", db.Scalar("select string_agg(IdProducto, ';' order by IdDetalle) from tbldetproformas where IdProforma=@p0", id))
        ' An unknown seller, V9, answers 400 and stores no header.
        Answer(HttpStatusCode.BadRequest, "POST", "api/proformas", New With {.IdVendedor = "V9", .collectionDetProforma = {}})
        ' Two rows: the one inserted with id 9 and the one posted.
        Assert.Equal(2L, db.Scalar("select count(*) from tblproformas"))
    End Sub
End Class
