Imports System.Net
Imports Xunit

Public Class RecordTests
    Inherits ApiTest

    <Fact>
    Public Sub StoresPositionsAndAnswersTheNewId()
        ' A row with IdRegistro 9 already exists, yet the posts answer 1 and 2.
        db.Execute("insert into tbluserpath (IdRegistro) values (9)")
        For i = 1 To 2
            ' The body of each 201 answer is the new record's id.
            Assert.Equal(CStr(i), CStr(Answer(HttpStatusCode.Created, "POST", "api/userpath", New Entities.UserPath With {.IdUsuario = "U" & i, .Latitud = -17.5})))
        Next
        ' The second post is stored as record 2 with its user and latitude.
        Assert.Equal("U2", CStr(db.Scalar("select IdUsuario from tbluserpath where IdRegistro=2 and Latitud=-17.5")))
        ' A latitude that is not a number fails binding and answers 400.
        Answer(HttpStatusCode.BadRequest, "POST", "api/userpath", New With {.Latitud = "x"})
    End Sub

    <Fact>
    Public Sub StoresAProcessLog()
        ' The first log answers id 1, and its process text is stored.
        Assert.Equal("1", CStr(Answer(HttpStatusCode.Created, "POST", "api/logproceso/insert/", New Entities.LogProceso With {.Imei = "A", .Proceso = "sync"})))
        Assert.Equal("sync", CStr(db.Scalar("select Proceso from tbllogproceso where Imei='A'")))
        ' A date that cannot be parsed answers 400.
        Answer(HttpStatusCode.BadRequest, "POST", "api/logproceso/insert/", New With {.Fecha = "x"})
    End Sub

    <Fact>
    Public Sub AnswersACompany()
        Dim company As New Entities.Company With {.Nombre = "Pelro"}
        db.Insert("tblcompany", company, "IdEmpresa")
        ' The generated IdEmpresa is written back by Insert and used to fetch the company.
        Assert.Equal("Pelro", CStr(GetOk("api/company/" & company.IdEmpresa)("Nombre")))
    End Sub

    <Fact>
    Public Sub AnswersTheDaysAndTheOrderRoutes()
        Assert.InRange(GetOk("api/default/day").ToObject(Of Date)(), Now.AddMinutes(-1), Now)
        ' nextday must be one day ahead of the current time, within a minute.
        Assert.InRange(GetOk("api/default/nextday").ToObject(Of Date)(), Now.AddDays(1).AddMinutes(-1), Now.AddDays(1))
        ' These order routes answer fixed values whatever is stored: a one-item list, "value", and
        ' 204 for POST and PUT.
        Assert.Equal({"1"}, GetOk("api/order").Select(Function(v) CStr(v)))
        Assert.Equal("value", CStr(GetOk("api/order/5")))
        Assert.Equal(HttpStatusCode.NoContent, Send("POST", "api/order", "x").StatusCode)
        Assert.Equal(HttpStatusCode.NoContent, Send("PUT", "api/order/5", "x").StatusCode)
        ' DELETE always answers 404 with this message, even with no data at all.
        Assert.Equal("No existen registros", CStr(Answer(HttpStatusCode.NotFound, "DELETE", "api/order/5")))
    End Sub
End Class
