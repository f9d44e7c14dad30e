Imports System.Net.Http
Imports System.Net
Imports Entities
Imports DAL
Imports System.Web.Http
''' <summary>
''' Returns the customers that DALCustomer.ListCustomers yields for the id route value, as a Web API
''' response. A Nothing result becomes 404 with a message. Any exception becomes 500 with a body
''' built by Utils.getMessage. The LogFile created for each request is closed in the Finally block.
''' </summary>
Public Class CustomerController
    Inherits System.Web.Http.ApiController


    Public Sub New()
    End Sub


    <HttpGet()> _
    Public Function GetValues(ByVal id As String) As System.Net.Http.HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Dim cadena As String = Me.RequestContext.Principal.Identity.Name
        Dim logger As New LogFile(System.Configuration.ConfigurationManager.AppSettings("FileLogsPath"))
        Dim dtNow As DateTime = Now

        Try
            Dim bdItems As New DALCustomer
            Dim objItems As New List(Of Customer)
            objItems = bdItems.ListCustomers(id)
            ' An empty list is not Nothing, so it is returned as 200 with an empty JSON array;
            ' only a Nothing result gives 404.
            If objItems IsNot Nothing Then
                response = Request.CreateResponse(Of List(Of Customer))(HttpStatusCode.OK, objItems)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Clientes No Encontrados.!")
            End If
            Return response
        Catch ex As System.Exception
            Throw New HttpResponseException(
            New HttpResponseMessage(HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        Finally
            ' Finally runs on both the normal return and the thrown 500, so the log is closed on
            ' either path.
            If (logger.IsOpen()) Then
                logger.CloseLog()
            End If
        End Try
    End Function

End Class
