Imports System.Net
Imports Entities
Imports Xunit

Public Class CustomersTests
    Inherits ApiTest

    ''' <summary>
    ''' Joins the sorted IdCliente values, such as "1,2,3", so the comparison does not depend on the
    ''' order of the answer.
    ''' </summary>
    Private Function Ids(list As Newtonsoft.Json.Linq.JToken) As String
        Return String.Join(",", list.Select(Function(c) CStr(c("IdCliente"))).OrderBy(Function(id) id))
    End Function

    Private Function Stored(table As String, nit As String) As ClientesDistribucion
        ' Reads the row with this IdCliente from either customer table as a ClientesDistribucion.
        Return db.Find(Of ClientesDistribucion)("select * from " & table & " where IdCliente=@p0", nit)
    End Function

    <Fact>
    Public Sub ListsTheCustomersTheSuppliersAndThoseOfTheSellersBranch()
        ' The row with an empty IdCliente is not listed, and customer 3 belongs to branch 2.
        db.Execute("insert into tblclientes (IdCliente, IdTipoCliente, IdSucursal) values ('1','CLIENTE',1), ('2','PROVEEDOR',1), ('3','CLIENTE',2), ('','CLIENTE',1)")
        db.Insert("tblvendedor", New Vendedor With {.IdVendedor = "V1", .idSucursal = 1})
        ' Without a seller, every type and branch is listed except the empty id.
        Assert.Equal("1,2,3", Ids(GetOk("api/clientes/list/")))
        ' With V1, only V1's branch 1 is listed, so customer 3 drops out.
        Assert.Equal("1,2", Ids(GetOk("api/clientes/list/V1")))
        ' The supplier route lists only IdTipoCliente PROVEEDOR.
        Assert.Equal("2", Ids(GetOk("api/clientes/proveedores/list/")))
    End Sub

    <Fact>
    Public Sub ListsTheDistributionCustomersInUpperCase()
        ' The empty id is again left out, and the names are stored in lower case.
        db.Execute("insert into tblclientesdistribucion (IdCliente, Nombre, IdSucursal) values ('1','ana',1), ('2','luis',2), ('','x',1)")
        db.Insert("tblvendedordistribucion", New VendedorDistribucion With {.IdVendedor = "V1", .idSucursal = 2, .Imei = "I1"})
        Dim all = GetOk("api/clientes/distribucion/list/")
        Assert.Equal("1,2", Ids(all))
        ' Names are answered upper-cased: ana and luis become ANA and LUIS.
        Assert.Equal("ANA,LUIS", String.Join(",", all.Select(Function(c) CStr(c("Nombre"))).OrderBy(Function(n) n)))
        ' Device I1 belongs to V1 in branch 2, so only customer 2 is listed.
        Dim branch = GetOk("api/clientes/distribucion/listfilter/I1")
        Assert.Equal("2", Ids(branch))
        Assert.Equal("LUIS", CStr(branch(0)("Nombre")))
    End Sub

    <Fact>
    Public Sub GivesTheOrderHistoryOfTheDaysGiven()
        ' Customer 1 has orders 2, 5 and 40 days old; customer 2 has one from today.
        db.Execute("insert into tblpedidomovil (IdCliente, Fecha, Total) values ('1', now() - interval '2 days', 10), ('1', now() - interval '5 days', 2.5), ('1', now() - interval '40 days', 100), ('2', now(), 7)")
        ' Over 30 days, customer 1 has the 2- and 5-day orders, so CantPedidos is 2 and Total is
        ' 10 + 2.5 = 12.5; the 40-day order falls outside.
        Dim hist = GetOk("api/clientes/histpedidos/30/1")
        Assert.Equal(2, CInt(hist("CantPedidos")))
        Assert.Equal(12.5D, CDec(hist("Total")))
    End Sub

    <Fact>
    Public Sub PostStoresANewDistributionCustomerOnlyForAnUnknownNit()
        Dim cliente As New ClientesDistribucion With {.IdCliente = "7", .Nombre = "Ana", .IdTablaPrecio = "T1", .IdZona = 3}
        ' A new NIT is stored and answers 1.
        Assert.Equal("1", CStr(Answer(HttpStatusCode.Created, "POST", "api/clientes", cliente)))
        cliente.Nombre = "Otra"
        ' Posting the same NIT again also answers 1 but changes nothing, so Nombre stays Ana.
        Assert.Equal("1", CStr(Answer(HttpStatusCode.Created, "POST", "api/clientes", cliente)))
        For Each table In {"tblclientes", "tblclientesdistribucion"}
            Assert.Equal("Ana", Stored(table, "7").Nombre)
            ' The customer is stored in both tables with IdTipoCliente CLIENTE.
            Assert.Equal("CLIENTE", Stored(table, "7").IdTipoCliente)
        Next
        ' IdZona is kept in tblclientesdistribucion.
        Assert.Equal(3, Stored("tblclientesdistribucion", "7").IdZona)
        ' An IdZona that cannot bind answers 400 and this message.
        Assert.Equal("Modelo no valido", CStr(Answer(HttpStatusCode.BadRequest, "POST", "api/clientes", New With {.IdCliente = "8", .IdZona = "x"})))
    End Sub

    <Fact>
    Public Sub InsertStoresACustomerWithoutPriceListOrAnswers2ForAKnownNit()
        Dim cliente As New Clientes With {.IdCliente = "7", .Nombre = "Ana", .IdTablaPrecio = "T1"}
        ' api/clientes/insert/ answers 1 for a new NIT and 2 for one already stored, and leaves
        ' the stored row unchanged.
        Assert.Equal("1", CStr(Answer(HttpStatusCode.Created, "POST", "api/clientes/insert/", cliente)))
        cliente.Nombre = "Otra"
        Assert.Equal("2", CStr(Answer(HttpStatusCode.Created, "POST", "api/clientes/insert/", cliente)))
        Dim row = Stored("tblclientes", "7")
        Assert.Equal("Ana", row.Nombre)
        ' The price list that was sent, T1, is not stored.
        Assert.Null(row.IdTablaPrecio)
        Assert.Equal("CLIENTE", row.IdTipoCliente)
    End Sub

    <Fact>
    Public Sub UpdatesADistributionCustomerAndItsPosition()
        Dim cliente As New ClientesDistribucion With {.IdCliente = "7", .Nombre = "Ana", .IdTablaPrecio = "T1"}
        Answer(HttpStatusCode.Created, "POST", "api/clientes", cliente)
        cliente.Nombre = "Ana Maria"
        cliente.IdZona = 4
        ' actualizar answers 1 and changes both Nombre and IdZona.
        Assert.Equal("1", CStr(Answer(HttpStatusCode.Created, "POST", "api/clientes/actualizar/", cliente)))
        cliente.Latitud = -17.5
        cliente.Longitud = -63.25
        ' The position update answers 202 with the customer's IdTablaPrecio, T1.
        Assert.Equal("T1", CStr(Answer(HttpStatusCode.Accepted, "PUT", "api/clientes/actualizarposicion/7", cliente)))
        ' Both tables carry the new name and the new position.
        For Each table In {"tblclientes", "tblclientesdistribucion"}
            Dim row = Stored(table, "7")
            Assert.Equal("Ana Maria", row.Nombre)
            Assert.Equal(-17.5, row.Latitud)
            Assert.Equal(-63.25, row.Longitud)
        Next
        Assert.Equal(4, Stored("tblclientesdistribucion", "7").IdZona)
    End Sub

    <Fact>
    Public Sub GivesTheSaleCustomerByNitOr404()
        db.Insert("tblclienteventa", New ClienteVenta With {.Nit = "N1", .RazonSocial = "Uno"})
        Assert.Equal("Uno", CStr(GetOk("api/clienteventa/N1")("RazonSocial")))
        ' An unknown Nit answers 404 and this message.
        Assert.Equal("Cliente No Encontrados.!", CStr(Answer(HttpStatusCode.NotFound, "GET", "api/clienteventa/N2")))
    End Sub

    <Fact>
    Public Sub ListsTheCustomersOfTheSeller()
        For Each v In {"V1", "V1", "V2"}
            ' Three customers, two of them belonging to V1.
            db.Insert("tblcustomer", New Customer With {.Nombre = "c", .IdVendedor = v}, "IdCustomer")
        Next
        Dim list = GetOk("api/customer/V1")
        Assert.Equal(2, list.Count)
        ' Only V1's customers are listed.
        Assert.All(list, Sub(c) Assert.Equal("V1", CStr(c("IdVendedor"))))
    End Sub
End Class
