''' <summary>
''' Reads local invoices, either all of them or by date range, and gives per-day sales counts and
''' totals.
''' </summary>
Public Class DALFacturaLocal
    Private ReadOnly db As New Conection

    Public Function ListAll() As List(Of FacturaLocal)
        Return db.All(Of FacturaLocal)()
    End Function

    Public Function ListAllByDate(initDate As Date, finalDate As Date) As List(Of FacturaLocal)
        ' Both sides are cast to date, so the range takes whole days: a final date of the 5th
        ' still includes invoices stamped late on the 5th.
        Return db.List(Of FacturaLocal)("select * from tblfacturalocal where Fecha::date between @p0::date and @p1::date", initDate, finalDate)
    End Function

    ' The count and amount of the invoices of each day in the range.
    Public Function GetVentasByDate(initDate As Date, finalDate As Date) As List(Of CantVentas)
        ' A day with no invoices produces no row. The rows come back in day order.
        Return db.List(Of CantVentas)("select Fecha::date as Fecha, count(*) as Cantidad, sum(Total) as Total from tblfacturalocal where Fecha::date between @p0::date and @p1::date group by Fecha::date order by 1", initDate, finalDate)
    End Function
End Class
