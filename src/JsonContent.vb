Imports System.Net.Http
Imports System.Text
Imports Newtonsoft.Json

Public Class JsonContent
    ' The body of an error response: the text as a JSON string.
    Public Shared Function instance(text As String) As HttpContent
        Return New StringContent(JsonConvert.SerializeObject(text), Encoding.UTF8, "application/json")
    End Function
End Class
