Imports System.Net
Imports Entities
Imports Newtonsoft.Json.Linq
Imports Xunit

Public Class PedidoMovilTests
    Inherits ApiTest

    ''' <summary>
    ''' xUnit builds a new instance for each fact, so every test starts with these two devices and a
    ''' 'DISTRIBUCION' general type. Later checks show that V1 gives transporter T1, warehouse 3 and
    ''' dosage 7, and V2 gives T2 and warehouse 4.
    ''' </summary>
    Public Sub New()
        db.Execute("insert into tblparametromobil values ('IMEI1','V1',1,7,1,2,3,'T1'),('IMEI2','V2',2,8,1,2,4,'T2')")
        db.Execute("insert into tblparametrosgeneralesmovil (Tipo) values ('DISTRIBUCION')")
    End Sub

    ''' <summary>
    ''' Stores a header for transporter T1 with one P1 line that has no subtotal, and returns the
    ''' generated IdPedido.
    ''' </summary>
    Private Function Order(cliente As String, tipo As Integer, total As Decimal, Optional estado As Integer = 0) As Long
        Dim p As New PedidoMovil With {.IdCliente = cliente, .Tipo = tipo, .Total = total, .IdTransportista = "T1", .estado = estado}
        db.Insert("tblpedidomovil", p, "IdPedido")
        db.Insert("tbldetpedidomovil", New DetPedidoMovil With {.IdPedido = p.IdPedido, .IdProducto = "P1", .IdTipo = 1}, "IdDetalle")
        Return p.IdPedido
    End Function

    ''' <summary>
    ''' Builds an update payload with one line of 3 at price 2 (subtotal 6) and an advance of 3
    ''' charged to the same order id.
    ''' </summary>
    Private Function Body(id As Long, total As Decimal) As Object
        Return New With {.IdPedido = id, .IdPedidoServer = id, .IdCliente = "C1", .Total = total, .Anticipo = 8, .ControlCode = "AB", .NroFactura = 15,
            .collectionDetPedidosMobil = {New With {.IdProducto = "P2", .Cantidad = 3, .Precio = 2}}, .resumePagos = New With {.IdVenta = id, .Monto = 3}}
    End Function

    <Fact>
    Public Sub PostStoresOrderLinesAndAdvance()
        Dim lines = {New With {.IdProducto = "P1", .Cantidad = 2, .Peso = 3.5, .Precio = 10}, New With {.IdProducto = "P2", .Cantidad = 3, .Peso = 0, .Precio = 2}}
        ' Under DISTRIBUCION, a subtotal is quantity times price: P1 gives 2*10=20 and P2 gives
        ' 3*2=6.
        Assert.Equal("1", Answer(HttpStatusCode.Created, "POST", "api/pedidomovil", New With {.IdCliente = "C1", .IdVendedor = "V1", .Total = 26,
            .collectionDetPedidosMobil = lines, .resumePagos = New With {.IdVenta = 1, .Monto = 5}}).ToString())
        ' Under AVICOLA, a subtotal is weight times price: P1 gives 3.5*10=35, and P2 with weight
        ' 0 gives 0.
        db.Execute("update tblparametrosgeneralesmovil set Tipo='AVICOLA'")
        ' This advance has IdVenta 0. Only one payment exists afterwards, so it is not stored.
        Assert.Equal("2", Answer(HttpStatusCode.Created, "POST", "api/pedidomovil", New With {.IdCliente = "C2", .IdVendedor = "V2",
            .collectionDetPedidosMobil = lines, .resumePagos = New With {.IdVenta = 0, .Monto = 5}}).ToString())
        ' A Nothing line answers 400, and no header for C3 remains.
        Answer(HttpStatusCode.BadRequest, "POST", "api/pedidomovil", New With {.IdCliente = "C3", .IdVendedor = "V1", .collectionDetPedidosMobil = {lines(0), Nothing}, .resumePagos = New With {.IdVenta = 1, .Monto = 5}})
        ' Transporter and warehouse come from the seller's device row: V1 gives T1 and 3, V2 gives
        ' T2 and 4.
        Assert.Equal("1 T1 3 2 T2 4", String.Join(" ", db.List(Of PedidoMovil)("select * from tblpedidomovil order by IdPedido").Select(Function(p) p.IdPedido & " " & p.IdTransportista & " " & p.IdAlmacen)))
        Assert.Equal({20D, 6, 35, 0}, db.List(Of DetPedidoMovil)("select * from tbldetpedidomovil order by IdPedido, IdDetalle").Select(Function(d) d.SubTotal))
        Dim pago = db.All(Of PagoCliente)().Single()
        ' The advance's description is "ANTICIPO MOVIL NRO PEDIDO:" followed by the new order id.
        Assert.Equal("1 ANTICIPO MOVIL NRO PEDIDO:1 5", pago.IdVenta & " " & pago.Descripcion & " " & pago.Monto)
    End Sub

    <Fact>
    Public Sub ListsTheTransporterOrdersAndGetsOneWithProducts()
        db.Execute("insert into tblproduct values ('P1','Pollo',10)")
        db.Execute("insert into tbllistaprecioproducto (IdLista,IdProducto,Precio) values (1,'P1',11)")
        Order("C1", 1, 10) : Order("C2", 1, 20)
        ' Moving order 2 to T2 leaves only order 1 for IMEI1, whose transporter is T1.
        db.Execute("update tblpedidomovil set IdTransportista='T2' where IdPedido=2")
        Dim list = GetOk("api/pedidomovil/list/IMEI1")
        Assert.Equal(1L, CLng(list.Single()("IdPedido")))
        Assert.Single(list(0)("collectionDetPedidosMobil"))
        ' An unknown IMEI gives an empty list, not a 404.
        Assert.Empty(GetOk("api/pedidomovil/list/NONE"))
        ' Fetching by id ignores the transporter. The line carries its product and its entry in
        ' price list 1 (price 11), not the product's own price of 10.
        Dim det = GetOk("api/pedidomovil/getpedido/2")("collectionDetPedidosMobil").Single()
        Assert.Equal("Pollo", CStr(det("product")("Descripcion")))
        Assert.Equal(11D, CDec(det("priceListProduct")("Precio")))
        ' An unknown order id answers JSON null with status OK.
        Assert.Equal(JTokenType.Null, GetOk("api/pedidomovil/getpedido/9").Type)
    End Sub

    <Fact>
    Public Sub ListsTheBalancesOfTodaysVisitPlan()
        db.Execute("insert into tblvisitamovil (IdGrupo,IdDia) values ('G1',1)")
        db.Execute("insert into tblclientesdistribucion (IdCliente,IdGrupoCliente) values ('C1','G1'),('C2','G1'),('C3','G2'),('C4','G1')")
        ' Weekday counts 1 to 7 from Sunday. Weekday-1 therefore names today in a 0-to-6 scale,
        ' and Weekday Mod 7 names tomorrow. C1, C3 and C4 visit today, and C2 visits tomorrow.
        db.Execute("insert into tblclientediames values ('C1',@p0),('C2',@p1),('C3',@p0),('C4',@p0)", Weekday(Now) - 1, Weekday(Now) Mod 7)
        Order("C1", 1, 10) : Order("C2", 1, 10) : Order("C3", 1, 10) : Order("C4", 1, 10)
        ' C1 has paid 4 of its 10. C4 has paid all 10 of its 10.
        db.Execute("insert into tblpagocliente (IdVenta,Monto) values (1,4),(4,10)")
        Dim list = GetOk("api/pedidomovil/listsaldos/IMEI1")
        ' Only C1 is listed. C2 is not due today, C3 is in group G2, and C4 has no balance left.
        Assert.Equal("C1", CStr(list.Single()("IdCliente")))
        Assert.Equal(4D, CDec(list(0)("collectionPagos").Single()("Monto")))
        Assert.Empty(GetOk("api/pedidomovil/listsaldos/NONE"))
    End Sub

    <Fact>
    Public Sub GivesTheLastOrderOfACustomer()
        db.Execute("insert into tblclientesdistribucion (IdCliente) values ('C1'),('C2'),('C3')")
        ' These five orders get ids 1 to 5. C1 has two type-1 orders and one type-2 order, C2 has
        ' one type-1 order, and C3 has only a type-2 order.
        Order("C1", 1, 10) : Order("C1", 1, 20) : Order("C1", 2, 30) : Order("C2", 1, 40) : Order("C3", 2, 50)
        Dim list = GetOk("api/pedidomovil/listultpedido/")
        ' The plain list gives 2 and 4: the latest type-1 order of C1 and of C2. C3 has no type-1
        ' order, so it does not appear.
        Assert.Equal({2L, 4}, list.Select(Function(p) CLng(p("IdPedido"))).OrderBy(Function(i) i))
        Assert.Single(list(0)("collectionDetPedidosMobil"))
        Assert.Equal(3L, CLng(GetOk("api/pedidomovil/listultpedido/C1/tipo/2")("IdPedido")))
        Assert.Single(GetOk("api/pedidomovil/listultpedido/C1/tipo/1")("collectionDetPedidosMobil"))
        ' A known customer with no order of that type gets an object whose fields are null. A
        ' customer who is not known, as checked next, gets plain null.
        Assert.Equal(JTokenType.Null, GetOk("api/pedidomovil/listultpedido/C2/tipo/2")("IdCliente").Type)
        Assert.Equal(JTokenType.Null, GetOk("api/pedidomovil/listultpedido/C9/tipo/1").Type)
    End Sub

    <Fact>
    Public Sub UpdatesOnlyANewOrder()
        ' Order 1 keeps state 0, and order 2 is created with state 1.
        Order("C1", 1, 10) : Order("C1", 1, 20, 1)
        Assert.Equal("1", Answer(HttpStatusCode.Accepted, "PUT", "api/pedidomovil/actualizarpedido/1", Body(1, 6)).ToString())
        ' Order 2 also answers 202 with its id, but the checks below show it is left untouched.
        Assert.Equal("2", Answer(HttpStatusCode.Accepted, "PUT", "api/pedidomovil/actualizarpedido/2", Body(2, 6)).ToString())
        Assert.Equal({6D, 20}, db.List(Of PedidoMovil)("select * from tblpedidomovil order by IdPedido").Select(Function(p) p.Total))
        ' Only order 1 has its lines replaced, by P2 with subtotal 3*2=6. Order 2 keeps its P1
        ' line with subtotal 0, and the only payment stored is order 1's advance of 3.
        Assert.Equal("1 P2 6|2 P1 0", String.Join("|", db.List(Of DetPedidoMovil)("select * from tbldetpedidomovil order by IdPedido").Select(Function(d) d.IdPedido & " " & d.IdProducto & " " & d.SubTotal)))
        Assert.Equal("1 3 ANTICIPO MOVIL NRO PEDIDO:1", db.All(Of PagoCliente)().Select(Function(p) p.IdVenta & " " & p.Monto & " " & p.Descripcion).Single())
    End Sub

    <Fact>
    Public Sub StoresTheHeaderAdvanceAndInvoice()
        Order("C1", 1, 10) : Order("C1", 1, 10) : Order("C1", 1, 10)
        Assert.Equal("1", Answer(HttpStatusCode.Accepted, "PUT", "api/pedidomovil/actualizar/1", Body(1, 11)).ToString())
        For Each time In {1, 2}
            ' The PUT is sent twice, yet only one advance payment for order 2 exists afterwards.
            Assert.Equal("2", Answer(HttpStatusCode.Accepted, "PUT", "api/pedidomovil/2", Body(2, 12)).ToString())
        Next
        ' The invoice post answers 201 and stores the total.
        Assert.Equal("3", Answer(HttpStatusCode.Created, "POST", "api/pedidomovil/factura/IMEI1", Body(3, 13)).ToString())
        Assert.Equal({11D, 12, 13}, db.List(Of PedidoMovil)("select * from tblpedidomovil order by IdPedido").Select(Function(p) p.Total))
        Dim f = db.Find(Of PedidoMovil)("select * from tblpedidomovil where IdPedido=3")
        ' The invoice marks the order state 1 and takes dosage 7 from IMEI1's device row. The
        ' control code comes from the body.
        Assert.Equal("1 7 AB", f.estado & " " & f.IdDosificacion & " " & f.ControlCode)
        ' The single payment belongs to order 2, so neither "actualizar" nor the invoice post
        ' stores an advance.
        Assert.Equal("2 ANTICIPO MOVIL NRO PEDIDO:2", db.All(Of PagoCliente)().Select(Function(p) p.IdVenta & " " & p.Descripcion).Single())
    End Sub
End Class
