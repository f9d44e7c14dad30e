Imports System.Net
Imports Newtonsoft.Json.Linq
Imports Xunit

Public Class CatalogTests
    Inherits ApiTest

    ' Each catalog route and the table(column) whose values it answers.
    Private ReadOnly catalogs As New Dictionary(Of String, String) From {
        {"api/motivos/list/", "tblmotivo(Descripcion)"}, {"api/zonas/list/", "tblzona(Descripcion)"},
        {"api/rutas/list/", "tblruta(Descripcion)"}, {"api/tiponegocio/list/", "tbltiponegocio(Descripcion)"},
        {"api/tiponota/list/", "tbltiponota(Descripcion)"}, {"api/origen/list/", "tblorigen(Descripcion)"},
        {"api/msgrupos", "tblmsgrupos(IdGrupo)"}, {"api/grupolocal", "tblgrupolocal(Descripcion)"},
        {"api/parametrosgeneralesmovil", "tblparametrosgeneralesmovil(Descripcion)"},
        {"api/programacioncliente/list", "tblprogramacioncliente(IdCliente)"},
        {"api/fotoproducto/list/", "tblproductofoto(IdProducto)"}, {"api/listaprecio", "tbllistaprecio(Descripcion)"},
        {"api/listaprecioproducto", "tbllistaprecioproducto(IdProducto)"},
        {"api/listapreciocliente", "tbllistaprecioproducto(IdProducto)"}}

    ''' <summary>
    ''' Reads the column of each row as text and sorts the values, so the comparison does not depend
    ''' on the order the API answers in.
    ''' </summary>
    Private Shared Function Values(answer As JToken, name As String) As String()
        Return answer.Select(Function(row) CStr(row(name))).OrderBy(Function(v) v).ToArray()
    End Function

    <Fact>
    Public Sub EachCatalogAnswersTheRowsOfItsTable()
        ' Every catalog starts empty because the base constructor truncated all public tables.
        For Each route In catalogs.Keys
            Assert.Empty(GetOk(route))
        Next
        ' Distinct is needed because api/listaprecioproducto and api/listapreciocliente share
        ' tbllistaprecioproducto; inserting twice would give that table four rows instead of two.
        For Each target In catalogs.Values.Distinct()
            ' Fills only the named column, as in insert into tblzona(Descripcion) values ('a'),
            ' ('b').
            db.Execute("insert into " & target & " values ('a'), ('b')")
        Next
        For Each catalog In catalogs
            ' Splitting on the parentheses gives the column: "tblzona(Descripcion)" becomes
            ' {"tblzona", "Descripcion", ""}, and item 1 is Descripcion.
            Assert.Equal({"a", "b"}, Values(GetOk(catalog.Key), catalog.Value.Split("("c, ")"c)(1)))
        Next
    End Sub

    <Fact>
    Public Sub DevicePriceListTakesItsWarehousesOnce()
        For Each almacen In {10, 20, 30}
            ' One price row for each warehouse, with the product named P plus the warehouse
            ' number: P10, P20 and P30.
            db.Insert("tbllistaprecioproducto", New Entities.ListaPrecioProducto With {.IdAlmacen = almacen, .IdProducto = "P" & almacen}, "IdTipo")
        Next
        db.Insert("tblparametromobil", New Entities.ParametroMobil With {.Imei = "A", .IdAlmacenP = 10, .IdAlmacenV = 20})
        ' Device B names warehouse 30 twice, as both IdAlmacenP and IdAlmacenV.
        db.Insert("tblparametromobil", New Entities.ParametroMobil With {.Imei = "B", .IdAlmacenP = 30, .IdAlmacenV = 30})
        Assert.Equal({"P10", "P20"}, GetOk("api/listaprecioproducto/A").Select(Function(row) CStr(row("IdProducto"))))
        ' B gets P30 once, not twice, although its warehouse appears in both columns.
        Assert.Equal({"P30"}, GetOk("api/listaprecioproducto/B").Select(Function(row) CStr(row("IdProducto"))))
    End Sub

    <Fact>
    Public Sub PriceListLookUpsAnswerTheProductOfTheNumberGiven()
        ' The three routes look up a product by number, each through its own query parameter name.
        Dim routes = {"api/listaprecio?idLista=1", "api/listapreciocliente?intLista=1", "api/listaprecioproducto?intLista=1"}
        ' A product with an empty code does not satisfy the lookup, so each route answers 404 with
        ' this message.
        db.Insert("tblproduct", New Entities.Product With {.IdProducto = "", .Descripcion = "sin codigo"})
        For Each route In routes
            Assert.Equal("Producto No Encontrado.!", CStr(Answer(HttpStatusCode.NotFound, "GET", route)))
        Next
        ' Once product 1 exists, each route answers it as a JSON object.
        db.Insert("tblproduct", New Entities.Product With {.IdProducto = "1", .Descripcion = "uno"})
        For Each route In routes
            Assert.Equal("uno", CStr(GetOk(route)("Descripcion")))
        Next
    End Sub
End Class
