Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports Entities
Imports DAL
Public Class OrderController
    Inherits ApiController


    ''' <summary>
    ''' Returns a one-element array; the Integer 1 is converted implicitly to the string "1".
    ''' </summary>
    Public Function GetValues() As IEnumerable(Of String)
        Dim obj As New DAL.Conection
        Return New String() {1}
    End Function

    ''' <summary>
    ''' Always returns the literal "value", whatever id is.
    ''' </summary>
    Public Function GetValue(ByVal id As Integer) As String
        Return "value"
    End Function

    ''' <summary>
    ''' Accepts the body and ignores it; Web API answers a Sub action with 204 No Content.
    ''' </summary>
    Public Sub PostValue(<FromBody()> ByVal value As String)

    End Sub

    Public Sub PutValue(ByVal id As Integer, <FromBody()> ByVal value As String)

    End Sub

    ''' <summary>
    ''' Always answers 404 with the JSON message No existen registros by throwing, whatever id is;
    ''' nothing is deleted.
    ''' </summary>
    Public Sub DeleteValue(ByVal id As Integer)
        Dim resp = New HttpResponseMessage(HttpStatusCode.NotFound)
        resp.Content = JsonContent.instance(String.Format("No existen registros"))
        resp.ReasonPhrase = "Not Found"
        Throw New HttpResponseException(resp)
    End Sub

End Class
