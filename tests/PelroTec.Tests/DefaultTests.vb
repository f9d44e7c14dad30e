Imports System.Net
Imports Xunit

Public Class DefaultTests
    Inherits ApiTest

    <Fact>
    Public Sub AnswersAndGivesTheServerDate()
        Assert.Equal(HttpStatusCode.OK, Send("GET", "api/default").StatusCode)
        Dim serverDate = GetOk("api/default/serverdate").ToObject(Of Date)()
        ' Now is read after the request returns, so a server date taken during the call falls
        ' inside this one-minute window.
        Assert.InRange(serverDate, Now.AddMinutes(-1), Now)
    End Sub
End Class
