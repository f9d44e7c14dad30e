Imports System.Net.Http
Imports System.Net
Imports Entities
Imports DAL
Imports System.Web.Http
''' <summary>
''' Serves product data over Web API. GetValues lists local products through
''' DALProductLocal.lstProducts, and GetValue looks up one product through DALProduct. Both map a
''' Nothing result to 404 with a message and any exception to 500 with text from Utils.getMessage.
''' Both close the LogFile created for each request in Finally.
''' </summary>
Public Class ProductLocalController
    Inherits System.Web.Http.ApiController

    Public Sub New()
    End Sub
#Region "PRODUCTOS"

    <HttpGet()> _
    Public Function GetValues() As System.Net.Http.HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Dim cadena As String = Me.RequestContext.Principal.Identity.Name
        Dim logger As New LogFile(System.Configuration.ConfigurationManager.AppSettings("FileLogsPath"))
        Dim dtNow As DateTime = Now

        Try
            Dim bdProducts As New DALProductLocal
            Dim objProducts As New List(Of ProductLocal)
            ' The list is always requested with the fixed argument 1. An empty but non-null list
            ' still answers 200 with an empty array.
            objProducts = bdProducts.lstProducts(1)
            If objProducts IsNot Nothing Then
                response = Request.CreateResponse(Of List(Of ProductLocal))(HttpStatusCode.OK, objProducts)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Productos No Encontrados.!")
            End If
            Return response
        Catch ex As System.Exception
            Throw New HttpResponseException(
            New HttpResponseMessage(HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        Finally
            ' Finally runs on both the return and the thrown 500, so the log is closed either way.
            If (logger.IsOpen()) Then
                logger.CloseLog()
            End If
        End Try
    End Function

    <HttpGet()> _
    Public Function GetValue(ByVal id As String) As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Dim cadena As String = Me.RequestContext.Principal.Identity.Name
        Dim logger As New LogFile(System.Configuration.ConfigurationManager.AppSettings("FileLogsPath"))
        Dim dtNow As DateTime = Now
        Try
            ' This lookup goes through DALProduct and returns a Product entity, not the
            ' ProductLocal items that GetValues lists.
            Dim bdProduct As New DALProduct
            Dim objProduct As New Product
            objProduct = bdProduct.SearchById(id)
            ' Only a Nothing result from SearchById gives 404; a lookup that throws becomes 500
            ' instead.
            If objProduct IsNot Nothing Then
                response = Request.CreateResponse(Of Product)(HttpStatusCode.OK, objProduct)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Producto No Encontrado.!")
            End If
            Return response
        Catch ex As System.Exception
            Throw New HttpResponseException(
            New HttpResponseMessage(HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        Finally
            If (logger.IsOpen()) Then
                logger.CloseLog()
            End If
        End Try
    End Function


#End Region


End Class
