Imports System.Net
Imports Entities
Imports Xunit

Public Class CollectionsTests
    Inherits ApiTest

    ''' <summary>
    ''' Each test starts with collector C1, with idGestion 2024 and idSucursal 1.
    ''' </summary>
    Public Sub New()
        db.Insert("tblcobrador", New Cobrador With {.idCobrador = "C1", .Nombre = "Luis", .idGestion = 2024, .idSucursal = 1})
    End Sub

    Private Function Movements() As List(Of MCobrosPendientes)
        ' Sorted by idRegistro, so index 0 is the first day opened and index 1 the next.
        Return db.List(Of MCobrosPendientes)("select * from tblmcobrospendientes order by idRegistro")
    End Function

    <Fact>
    Public Sub GivesTheCollectorOr404()
        Assert.Equal("Luis", CStr(GetOk("api/cobrador/C1")("Nombre")))
        Assert.Equal("Usuario No Encontrado.!", CStr(Answer(HttpStatusCode.NotFound, "GET", "api/cobrador/C9")))
    End Sub

    <Fact>
    Public Sub OpensTheDayOnceWithItsPendingCollections()
        ' Only C1's rows with idGestion 2024 count: sales 1 and 2, for 50.5 + 20 = 70.5. Sale 3
        ' belongs to 2023 and sale 4 to another collector.
        db.Execute("insert into tblquasadexcobros (idCobrador, idGestion, IdVenta, montoSaldo) values ('C1',2024,1,50.5), ('C1',2024,2,20), ('C1',2023,3,99), ('C2',2024,4,7)")
        Dim list = GetOk("api/quasadexcobros/C1")
        Assert.Equal({1L, 2L}, list.Select(Function(c) CLng(c("IdVenta"))).OrderBy(Function(v) v))
        ' The GET opened exactly one day row for C1, with that sum as its saldoInicial.
        Dim day = Assert.Single(Movements())
        Assert.Equal("C1", day.idCobrador)
        Assert.Equal(70.5D, day.saldoInicial)
        Assert.InRange(day.apertura, Now.AddMinutes(-1), Now)
        ' GET api/mcobrospendientes answers the id of the collector's open day.
        Assert.Equal(day.idRegistro, CLng(GetOk("api/mcobrospendientes/C1")))

        ' A second opening while the day is open answers 404 and adds no row.
        Assert.Equal("Error Dia ya Iniciado.!", CStr(Answer(HttpStatusCode.NotFound, "GET", "api/quasadexcobros/C1")))
        Assert.Single(Movements())
    End Sub

    <Fact>
    Public Sub GivesThePaymentsOfTheCollectorsPeriodAndBranch()
        ' Only 5 and 6 match C1, idGestion 2024 and idSucursal 1; 7 is branch 2, 8 is 2023 and 9
        ' belongs to C2.
        db.Execute("insert into tblquasadexpagos (idCobrador, idGestion, idSucursal, monto) values ('C1',2024,1,5), ('C1',2024,1,6), ('C1',2024,2,7), ('C1',2023,1,8), ('C2',2024,1,9)")
        Dim list = GetOk("api/quasadexpagos/C1")
        Assert.Equal({5D, 6D}, list.Select(Function(p) CDec(p("monto"))).OrderBy(Function(m) m))
    End Sub

    <Fact>
    Public Sub ClosesTheDayWithWhatWasCollectedAndLetsANewOneOpen()
        db.Execute("insert into tblquasadexcobros (idCobrador, idGestion, montoSaldo) values ('C1',2024,70)")
        GetOk("api/quasadexcobros/C1")
        Dim id = Movements()(0).idRegistro
        ' The third payment names a day that does not exist, id + 1, yet it is still stored.
        Dim cobros = {New CobrosPendientes With {.idRegistro = id, .idCobrador = "C1", .IdCliente = "1", .monto = 30.5D},
                      New CobrosPendientes With {.idRegistro = id, .idCobrador = "C1", .monto = 10},
                      New CobrosPendientes With {.idRegistro = id + 1, .idCobrador = "C1", .monto = 1000}}
        ' Each POST answers 201 with the new row's id as text, here 1 to 3.
        Assert.Equal({"1", "2", "3"}, cobros.Select(Function(cobro) CStr(Answer(HttpStatusCode.Created, "POST", "api/cobrospendientes", cobro))))
        ' A body that cannot bind, with monto "x", answers 400 and this message.
        Assert.Equal("Modelo no valido", CStr(Answer(HttpStatusCode.BadRequest, "POST", "api/cobrospendientes", New With {.monto = "x"})))
        Dim stored = db.Find(Of CobrosPendientes)("select * from tblcobrospendientes where IdCliente='1'")
        Assert.Equal(30.5D, stored.monto)
        Assert.Equal(id, stored.idRegistro)

        ' Closing answers the id of the day it closed; the body needs only idCobrador.
        Assert.Equal(id, CLng(Answer(HttpStatusCode.Created, "POST", "api/mcobrospendientes", New Cobrador With {.idCobrador = "C1"})))
        Assert.Equal("Modelo no valido", CStr(Answer(HttpStatusCode.BadRequest, "POST", "api/mcobrospendientes", New With {.idGestion = "x"})))
        Dim day = Assert.Single(Movements())
        Assert.Equal(2, day.estado)
        ' cobrado sums the payments made on this day, 30.5 + 10 = 40.5; the 1000 on id + 1 is left
        ' out.
        Assert.Equal(40.5D, day.cobrado)
        ' saldoFinal is saldoInicial less cobrado: 70 − 40.5 = 29.5.
        Assert.Equal(29.5D, day.saldoFinal)
        Assert.InRange(day.cierre, Now.AddMinutes(-1), Now)

        ' After the close a new opening is allowed; it adds a second row, which becomes the open
        ' day.
        GetOk("api/quasadexcobros/C1")
        Assert.Equal(2, Movements().Count)
        Assert.Equal(Movements()(1).idRegistro, CLng(GetOk("api/mcobrospendientes/C1")))
    End Sub
End Class
