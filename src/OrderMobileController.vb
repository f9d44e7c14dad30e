Imports System.Web.Http
Imports System.Net.Http
Imports System.Net
Imports Entities
Imports DAL
''' <summary>
''' Creates and reads mobile orders over Web API. PostValue fills in defaults and recomputes the
''' total from the detail lines. It then saves the header and every detail line in one transaction,
''' so each detail row carries the new order number. GetValue reads one order back by id with the
''' same 200/404/500 pattern as the other read endpoints.
''' </summary>
Public Class OrderMobileController
    Inherits System.Web.Http.ApiController

    Private ReadOnly Log As log4net.ILog

    ' Constructor para cargar la variable Log con las opciones del Web.Config
    Public Sub New()
        ' The logger is named after the declaring type, so log4net takes its level and appenders
        ' for OrderMobileController from configuration.
        Log = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    End Sub

#Region "CREAR PEDIDO"
    ' Se inserta Un Pednido de productos
    <HttpPost()> _
    Public Function PostValue(objOrder As Entities.OrderMobile) As System.Net.Http.HttpResponseMessage
        Try
            If ModelState.IsValid Then
                Dim bd As New DALOrderMobile
                Dim order As New OrderMobile
                Dim detalle As New DALDetailOrderMobile
                order = objOrder
                ' VB string comparison treats Nothing as equal to "", so both a missing and an
                ' empty payment type become "CRE"; IdUsuario below gets "DEMO" under the same
                ' rule.
                If order.tipoPago = "" Then
                    order.tipoPago = "CRE"
                End If
                If order.IdUsuario = "" Then
                    order.IdUsuario = "DEMO"
                End If
                ' Any total sent by the client is overwritten: lines of 2 × 3.50 and 1 × 5.00 give
                ' 7.00 + 5.00 = 12.00.
                Dim total As Decimal = 0
                For Each detail As Entities.DetOrderMobile In order.collectionDetailOrder
                    Dim subtotal As Decimal = detail.Cantidad * detail.Precio
                    total = total + subtotal

                Next
                order.total = total
                order.StatusType = Entities.Enumerator.StatusType.Active
                Dim nroPed As Long = 0
                Try
                    ' The header is saved first because its IdPedido, read right after Save, is
                    ' stamped on every detail line. If any save throws, Complete is skipped and
                    ' disposing the scope rolls back the work enlisted in it.
                    Using scope As New Transactions.TransactionScope()
                        bd.Save(order)
                        Log.Debug("GUARDO ITEM")
                        nroPed = order.IdPedido

                        For Each dti As Entities.DetOrderMobile In order.collectionDetailOrder
                            dti.IdPedido = nroPed
                            dti.StatusType = Entities.Enumerator.StatusType.Active
                            detalle.Save(dti)
                        Next
                        scope.Complete()
                    End Using

                Catch ex As Exception
                    Log.Error(ex.ToString)
                    ' After logging, the rethrow reaches the outer handler, which turns it into
                    ' 404 carrying the exception message.
                    Throw
                End Try
                ' The body is the new order number, and the Location header points at GetValue
                ' through DefaultApi with that number as id.
                Dim response = Request.CreateResponse(Of String)(HttpStatusCode.Created, nroPed)
                ' Set the Location response header to the newly created item.
                ' This is an absolute URL consisting of the base URL plus the
                ' relative URL that maps to the GetValue() method.
                response.Headers.Location = New Uri(Url.Link("DefaultApi",
                New With {.id = nroPed}))
                Return response
            Else
                Dim response = New HttpResponseMessage(HttpStatusCode.BadRequest)
                response.Content = JsonContent.instance(String.Format("Modelo no valido"))
                response.ReasonPhrase = "Not Valid"
                Throw New HttpResponseException(response)
            End If
        Catch ex As HttpResponseException
            Throw
        Catch ex As Exception
            Throw New HttpResponseException(
            New HttpResponseMessage(HttpStatusCode.NotFound) With {.Content = JsonContent.instance(ex.Message), .ReasonPhrase = "Not Found"})
        End Try
    End Function
#End Region
    <HttpGet()> _
    Public Function GetValue(ByVal id As String) As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Dim cadena As String = Me.RequestContext.Principal.Identity.Name
        Dim logger As New LogFile(System.Configuration.ConfigurationManager.AppSettings("FileLogsPath"))
        Dim dtNow As DateTime = Now
        Try
            Dim bdOrder As New DALOrderMobile
            Dim objOrder As New OrderMobile
            objOrder = bdOrder.SearchById(id)
            If objOrder IsNot Nothing Then
                response = Request.CreateResponse(Of OrderMobile)(HttpStatusCode.OK, objOrder)
            Else
                response = Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Pedido No Encontrado.!")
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

End Class
