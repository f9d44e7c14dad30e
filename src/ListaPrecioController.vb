Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports Entities
Imports DAL
Imports System.Collections.Generic
Imports LibPrintTicket
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports Newtonsoft.Json.Linq
Imports log4net
Imports System.Configuration
Imports System.Web

Public Class ListaPrecioController
    Inherits System.Web.Http.ApiController

    ''' <summary>
    ''' Returns every price list from listAll as 200; a Nothing result gives 404 with a text
    ''' message, while an empty list still gives 200 with an empty JSON array.
    ''' </summary>
    Public Function GetValues() As System.Net.Http.HttpResponseMessage
        Dim response As System.Net.Http.HttpResponseMessage = Nothing
        ' Log of actions
        Dim usuario As String
        ' Identity.Name is read before the Try, so if no principal were set the resulting error
        ' would not be turned into the JSON 500 below.
        usuario = (RequestContext.Principal.Identity.Name)
        Try
            Dim lista As List(Of ListaPrecio) = New DALListaPrecio().listAll()

            If Not lista Is Nothing Then
                response = Request.CreateResponse(HttpStatusCode.OK, lista)
            Else
                response = Request.CreateResponse(HttpStatusCode.NotFound, "Lista de Precio no Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                .Content = JsonContent.instance(Utils.getMessage(ex)),
                .ReasonPhrase = "Server Error"
            })
        End Try
    End Function
    ' GET action
    Public Function GetValue(ByVal idLista As Integer) As System.Net.Http.HttpResponseMessage
        Dim response As System.Net.Http.HttpResponseMessage = Nothing
        ' Log of actions
        Dim usuario As String
        usuario = (RequestContext.Principal.Identity.Name)

        ' The log is created outside the Try from the FileLogsPath app setting, and Finally closes
        ' it only while IsOpen, so it is released on every exit from the Try, thrown or returned.
        Dim log As LogFile = New LogFile(ConfigurationManager.AppSettings("FileLogsPath"))
        Dim start As DateTime = Now
        ' CStr gives the decimal text of the route value, e.g. 42 becomes "42", and that text is
        ' what SearchById receives.
        Dim id As String = CStr(idLista)
        Try
            Dim objProduct As New DAL.DALProduct
            Dim objEntity As New Entities.Product

            objEntity = objProduct.SearchById(id)
            ' A lookup that yields Nothing gives 404 with a text message; a found entity is
            ' serialised as the 200 body.
            If Not objEntity Is Nothing Then
                response = Request.CreateResponse(HttpStatusCode.OK, objEntity)
            Else
                response = Request.CreateResponse(HttpStatusCode.NotFound, "Producto No Encontrado.!")
            End If
            Return response

        Catch ex As Exception
            ' Errors inside the Try become a 500 with a Utils.getMessage body, and Finally still
            ' runs after the throw.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                .Content = JsonContent.instance(Utils.getMessage(ex)),
                .ReasonPhrase = "Server Error"
            })
        Finally
            If log.IsOpen Then log.CloseLog()
        End Try
    End Function
End Class
