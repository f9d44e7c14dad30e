Imports Xunit

Public Class FacturaLocalTests
    Inherits ApiTest

    <Fact>
    Public Sub ListsTheInvoicesWithTheirLinesAndTheSalesOfEachDay()
        db.Insert("tblproductlocal", New Entities.ProductLocal With {.Descripcion = "Pizza"}, "IdProducto")
        ' Each string holds an invoice number, a date-time and a total, separated by spaces.
        For Each f In {"100 2026-12-01T10:00 100", "101 2026-12-01T18:30 45", "102 2026-12-03T09:00 15", "103 2026-12-09T09:00 7"}
            Dim v = f.Split(" "c)
            Dim factura As New Entities.FacturaLocal With {.NroFactura = CLng(v(0)), .Fecha = Date.Parse(v(1)), .Total = CDec(v(2))}
            db.Insert("tblfacturalocal", factura, "IdFactura")
            ' Every invoice gets one line for product 1, which the test expects to be the Pizza
            ' row inserted first.
            db.Insert("tbldetfacturalocal", New Entities.DetFacturaLocal With {.IdFactura = factura.IdFactura, .IdProducto = 1}, "IdDetalle")
        Next

        Dim all = GetOk("api/facturalocal")
        Assert.Equal(4, all.Count)
        Assert.All(all, Sub(f) Assert.Equal("Pizza", CStr(f("collectionDetFacturasLocal").Single()("ProductLocal")("Descripcion"))))
        ' Invoice 102 at 09:00 on the end date is included, so the end date covers that whole day.
        ' Invoice 103 on 12-09 is left out.
        Dim inRange = GetOk("api/facturalocal/listByDate/2026-12-01/2026-12-03")
        Assert.Equal({100L, 101L, 102L}, inRange.Select(Function(f) CLng(f("NroFactura"))).OrderBy(Function(n) n))
        ' Lines are loaded for the date-filtered list too, not only for the full list.
        Assert.Equal(1, inRange.First()("collectionDetFacturasLocal").Count)

        Dim ventas = GetOk("api/facturalocal/VentasByDate/2026-12-01/2026-12-03")
        ' Sales are grouped by day. On 12-01, invoices 100 and 101 give a count of 2 and a total
        ' of 100+45=145. On 12-03, invoice 102 gives 1 and 15. Days with no invoice, such as
        ' 12-02, produce no row.
        Assert.Equal({"2026-12-01 2 145", "2026-12-03 1 15"}, ventas.Select(Function(d) CDate(d("Fecha")).ToString("yyyy-MM-dd") & " " & CStr(d("Cantidad")) & " " & CDec(d("Total"))))
    End Sub
End Class
