Imports System.Net
Imports Xunit

Public Class ProductLocalTests
    Inherits ApiTest

    <Fact>
    Public Sub ListsTheActiveLocalProductsAndFindsAProduct()
        ' "Viejo" has state 0 and must not appear in the list.
        For Each p In {"Pizza:1", "Cerveza:1", "Viejo:0"}
            db.Insert("tblproductlocal", New Entities.ProductLocal With {.Descripcion = p.Split(":")(0), .Estado = CInt(p.Split(":")(1))}, "IdProducto")
        Next
        db.Insert("tblproduct", New Entities.Product With {.IdProducto = "P1", .Descripcion = "Harina"})

        Assert.Equal({"Cerveza", "Pizza"}, GetOk("api/productlocal").Select(Function(p) CStr(p("Descripcion"))).OrderBy(Function(d) d))
        ' Lookup by id reads tblproduct with its text ids, not the local products listed above.
        Assert.Equal("Harina", CStr(GetOk("api/productlocal/P1")("Descripcion")))
        ' An unknown id answers 404 with only the message.
        Assert.Equal("Producto No Encontrado.!", CStr(Answer(HttpStatusCode.NotFound, "GET", "api/productlocal/P9")))
    End Sub
End Class
