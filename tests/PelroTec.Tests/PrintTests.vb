Imports System.Configuration
Imports System.IO
Imports System.Net
Imports Xunit

Public Class PrintTests
    Inherits ApiTest

    ''' <summary>
    ''' Ticket files are written under this configured folder and read back from there.
    ''' </summary>
    Private ReadOnly folder As String = ConfigurationManager.AppSettings("TicketsPath")

    ' Pizza goes to the kitchen, Cerveza to the bar, Postre has no printer.
    Private Function Order() As Object
        ' The products get ids 1, 2 and 3 in this order, and an empty printer name is stored as
        ' Nothing.
        For Each p In {"Pizza:cocina", "Cerveza:barra", "Postre:"}
            Dim v = p.Split(":"c)
            db.Insert("tblproductlocal", New Entities.ProductLocal With {.Descripcion = v(0), .Impresora = If(v(1) = "", Nothing, v(1))}, "IdProducto")
        Next
        ' Emptying the folder first keeps files from earlier runs out of Tickets.
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Dim lines = {New With {.IdProducto = 1, .Cantidad = 2, .SubTotal = 100, .Descripcion = "sin cebolla"},
                     New With {.IdProducto = 2, .Cantidad = 3, .SubTotal = 45, .Descripcion = "fria"},
                     New With {.IdProducto = 3, .Cantidad = 1, .SubTotal = 10, .Descripcion = "extra"}}
        Return New With {.IdPedido = 7, .IdVendedor = "V1", .IdUsuario = "u1", .Descripcion = "mesa 4", .CollectionDetailOrder = lines}
    End Function

    Private Function Tickets() As Dictionary(Of String, String())
        ' Maps each file name in the folder to its lines, trimmed so that padded ticket columns
        ' compare as plain text.
        Return Directory.GetFiles(folder).ToDictionary(Function(f) Path.GetFileName(f), Function(f) File.ReadAllLines(f).Select(Function(l) l.Trim()).ToArray())
    End Function

    <Fact>
    Public Sub PrintsACommandTicketForEachPrinter()
        Assert.Equal("1", CStr(Answer(HttpStatusCode.Created, "POST", "api/print", Order())))
        Dim t = Tickets()
        ' Each printer gets a ticket named after it, and Postre, which has no printer, gets none
        ' from this route.
        Assert.Equal({"barra.txt", "cocina.txt"}, t.Keys.OrderBy(Function(k) k))
        ' After dropping blank lines, separators, the date and the footer, the kitchen ticket
        ' holds the header, order 7, seller V1, the table text, then quantity with product and its
        ' note.
        Assert.Equal({"COMANDA", "PEDIDO No:7", "USUARIO: V1", "Descripcion: mesa 4", "2      Pizza", "sin cebolla"}, t("cocina.txt").Where(Function(l) l <> "" AndAlso Not l.StartsWith("*") AndAlso Not l.StartsWith("-") AndAlso Not l.StartsWith("Fecha") AndAlso Not l.StartsWith("Elaborado")))
        Assert.Contains("3      Cerveza", t("barra.txt"))
        ' An IdPedido that is not a number fails binding and answers 400 with this text.
        Assert.Equal("Modelo no valido", CStr(Answer(HttpStatusCode.BadRequest, "POST", "api/print", New With {.IdPedido = "x"})))
        ' With tickets named after the printer, a name holding a slash points into a missing
        ' subfolder. The post then answers 404.
        db.Execute("update tblproductlocal set Impresora='sin/papel'")
        Assert.Equal(HttpStatusCode.NotFound, Send("POST", "api/print", Order()).StatusCode)
    End Sub

    <Fact>
    Public Sub PrintsAnOrderTicketNumberedWithTheLastOrder()
        ' Two orders exist, so the detail ticket carries the last order number 2, not the posted
        ' IdPedido 7.
        db.Insert("tblpedidofood", New Entities.PedidoFood, "IdPedido")
        db.Insert("tblpedidofood", New Entities.PedidoFood, "IdPedido")
        Assert.Equal("1", CStr(Answer(HttpStatusCode.Created, "POST", "api/print/detalle/", Order())))
        Dim t = Tickets()
        ' Besides one ticket per printer, the detail route writes default.txt, which also holds
        ' the product without a printer.
        Assert.Equal({"barra.txt", "cocina.txt", "default.txt"}, t.Keys.OrderBy(Function(k) k))
        Assert.Contains("PEDIDO No:2", t("default.txt"))
        ' This ticket shows the posted IdUsuario, while the command ticket shows IdVendedor.
        Assert.Contains("USUARIO:u1", t("default.txt"))
        Assert.Contains(t("default.txt"), Function(l) l.StartsWith("1      Postre") AndAlso l.EndsWith(" 10"))
        ' Detail lines end with the subtotal, here 100 for the 2 pizzas.
        Assert.Contains(t("cocina.txt"), Function(l) l.StartsWith("2      Pizza") AndAlso l.EndsWith(" 100"))
        ' Each printer's ticket holds only its own products.
        Assert.DoesNotContain(t("cocina.txt"), Function(l) l.Contains("Postre") OrElse l.Contains("Cerveza"))
        Assert.Equal("Modelo no valido", CStr(Answer(HttpStatusCode.BadRequest, "POST", "api/print/detalle/", New With {.IdPedido = "x"})))
        db.Execute("update tblproductlocal set Impresora='sin/papel'")
        Assert.Equal(HttpStatusCode.NotFound, Send("POST", "api/print/detalle/", Order()).StatusCode)
    End Sub
End Class
