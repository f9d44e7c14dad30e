Imports System.Net
Imports Xunit

Public Class StockTests
    Inherits ApiTest

    Private Sub Seed()
        ' Device I1 has two different warehouses, 1 and 2. I2 uses warehouse 3 twice, and I3 uses
        ' 5 twice.
        db.Execute("insert into tblparametromobil (Imei, IdVendedor, IdAlmacenP, IdAlmacenV) values ('I1','V1',1,2), ('I2','V2',3,3), ('I3','V3',5,5)")
        ' The last column is the quantity. Warehouse 7 belongs to no device, and one row in
        ' warehouse 2 has no product.
        db.Execute("insert into tblstock values (1,'P1','a',4), (1,'P2','b',6), (1,'P1','c',2), (2,'P1','d',3), (2,null,'e',1), (3,'P3','f',0), (7,'P1','g',100)")
    End Sub

    <Fact>
    Public Sub DisponibleSumsTheSellersWarehouses()
        Seed()
        ' V1's warehouses 1 and 2 sum to 4+6+2+3+1=16, including the row without a product.
        Assert.Equal(16.0, GetOk("api/stock/disponible/V1").ToObject(Of Double)())
        ' V2's only row holds 0, which counts as no stock available rather than not found.
        Assert.Equal("Sin Stock Disponible.!", Answer(HttpStatusCode.NotFound, "GET", "api/stock/disponible/V2").ToString())
        ' Warehouse 5 has no rows at all, which gives the not-found message.
        Assert.Equal("Stock No Encontrado.!", Answer(HttpStatusCode.NotFound, "GET", "api/stock/disponible/V3").ToString())
    End Sub

    <Fact>
    Public Sub ListGivesBothWarehousesOfTheDeviceWithAProduct()
        Seed()
        Dim rows = GetOk("api/stock/list/I1")
        ' Repeated P1 rows in warehouse 1 stay separate, and the row without a product is left
        ' out.
        Assert.Equal({"1P1", "1P1", "1P2", "2P1"}, rows.Select(Function(r) r("IdAlmacen").ToString() & r("IdProducto").ToString()).OrderBy(Function(s) s))
        ' Listing warehouse 3 for both columns still yields its single row once.
        Assert.Equal(1, GetOk("api/stock/list/I2").Count())
    End Sub

    <Fact>
    Public Sub ReporteSumsEachProductOfTheWarehouse()
        Seed()
        Dim rows = GetOk("api/reportedisponible/list/1")
        ' Quantities are summed per product in warehouse 1: P1 gives 4+2=6 and P2 gives 6.
        Assert.Equal({"P1=6", "P2=6"}, rows.Select(Function(r) r("IdProducto").ToString() & "=" & r("Disponible").ToObject(Of Double)()).OrderBy(Function(s) s))
        ' A warehouse with no stock gives an empty list, not a 404.
        Assert.Empty(GetOk("api/reportedisponible/list/9"))
    End Sub
End Class
