Imports System.Configuration
Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports Entities
Imports DAL

''' <summary>
''' Neither action carries route or verb attributes, so both are reached through convention routing,
''' where the Get name prefix selects HTTP GET.
''' </summary>
Public Class ListaPrecioClienteController
    Inherits System.Web.Http.ApiController

    ''' <summary>
    ''' Returns every product price list from DALListaPrecioProducto.listAll. A Nothing result gives
    ''' 404, an empty list gives 200 with an empty array, and exceptions give 500 with the
    ''' Utils.getMessage text.
    ''' </summary>
    Public Function GetValues() As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Dim strUser As String = RequestContext.Principal.Identity.Name
        Try
            Dim objDL As DALListaPrecioProducto = New DALListaPrecioProducto()
            Dim objListaPrecio As List(Of ListaPrecioProducto) = objDL.listAll()
            If (objListaPrecio IsNot Nothing) Then
                response = Request.CreateResponse(Of List(Of ListaPrecioProducto))(HttpStatusCode.OK, objListaPrecio)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Lista de Precio no Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            Dim resp = New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                .Content = JsonContent.instance(Utils.getMessage(ex)),
                .ReasonPhrase = "Server Error"
            }
            Throw New HttpResponseException(resp)
        End Try
    End Function

    ''' <summary>
    ''' Looks up a single Product rather than a price list. The integer is turned into its decimal
    ''' string, e.g. 42 becomes "42", for DALProduct.SearchById.
    ''' </summary>
    Public Function GetValue(ByVal intLista As Integer) As HttpResponseMessage

        Dim response As HttpResponseMessage = Nothing
        Dim strUser As String = RequestContext.Principal.Identity.Name
        ' The log file from the FileLogsPath setting is created outside the Try and is closed in
        ' the Finally only when it reports being open.
        Dim objFile As LogFile = New LogFile(System.Configuration.ConfigurationManager.AppSettings("FileLogsPath"))
        Dim day As DateTime = Now
        Dim id As String = CStr(intLista)
        Try
            Dim objDL As DALProduct = New DALProduct()
            Dim objProduct As Product = New Product()
            objProduct = objDL.SearchById(id)
            If (objProduct IsNot Nothing) Then
                response = Request.CreateResponse(Of Product)(HttpStatusCode.OK, objProduct)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Producto No Encontrado.!")
            End If
            Return response
        Catch ex As Exception
            Dim resp As New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
            .Content = JsonContent.instance(Utils.getMessage(ex)),
            .ReasonPhrase = "Server Error"
            }
            Throw New HttpResponseException(resp)
        Finally
            If objFile.IsOpen Then
                objFile.CloseLog()
            End If
        End Try
    End Function

End Class
