Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Web.Http
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Xunit

' The tests share one database: they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Sends requests in memory to the API as the program configures it, on a database emptied before each test.
Public MustInherit Class ApiTest
    Private Shared ReadOnly client As HttpClient = CreateClient()
    Protected ReadOnly db As New DAL.Conection

    Private Shared Function CreateClient() As HttpClient
        Dim config As New HttpConfiguration
        PelroTec.Startup.Register(config)
        Return New HttpClient(New HttpServer(config)) With {.BaseAddress = New Uri("http://localhost/")}
    End Function

    Protected Sub New()
        db.Execute("do $$ begin execute (select 'truncate ' || string_agg(tablename, ',') || ' restart identity' from pg_tables where schemaname = 'public'); end $$")
    End Sub

    Protected Function Send(method As String, url As String, Optional body As Object = Nothing) As HttpResponseMessage
        Dim request As New HttpRequestMessage(New HttpMethod(method), url)
        If body IsNot Nothing Then request.Content = New StringContent(JsonConvert.SerializeObject(body), Encoding.UTF8, "application/json")
        Return client.SendAsync(request).Result
    End Function

    ' The JSON body of the answer, once its status is checked.
    Protected Function Answer(status As HttpStatusCode, method As String, url As String, Optional body As Object = Nothing) As JToken
        Dim response = Send(method, url, body)
        Dim text = response.Content.ReadAsStringAsync().Result
        Assert.True(status = response.StatusCode, response.StatusCode & " " & text)
        Return If(text = "", Nothing, JToken.Parse(text))
    End Function

    Protected Function GetOk(url As String) As JToken
        Return Answer(HttpStatusCode.OK, "GET", url)
    End Function
End Class
