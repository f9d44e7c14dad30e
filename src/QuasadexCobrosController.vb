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
Imports Entities.Enumerator

Public Class QuasadexCobrosController
    Inherits System.Web.Http.ApiController

    ''' <summary>
    ''' Opens a collector's working session: refuses with 404 when a pending movement already exists
    ''' for the collector, otherwise loads the collection rows, records an opening movement whose
    ''' initial balance is their total, and returns the rows.
    ''' </summary>
    <HttpGet()>
    Public Function GetValues(ByVal id As String) As System.Net.Http.HttpResponseMessage
        Dim response As System.Net.Http.HttpResponseMessage = Nothing
        Try

            ' If no collector matches, objCob is Nothing and reading idCobrador on the next line
            ' throws, which the Catch turns into a 500.
            Dim objCob As Cobrador = New DALCobrador().SearchByIdCobrador(id)

            Dim objMCobrosPendientes As DALMCobrosPendientes = New DALMCobrosPendientes
            Dim actuaMovimiento = objMCobrosPendientes.SearchByCobrador(objCob.idCobrador)
            If Not actuaMovimiento Is Nothing Then
                response = Request.CreateResponse(HttpStatusCode.NotFound, "Error Dia ya Iniciado.!")
            Else
                'Obejgos de Quasadex 
                Dim objCobros As New DALQuasadexCobros
                Dim lista As New List(Of QuasadexCobros)

                ' Rows are selected by the raw id together with the collector's idGestion.
                lista = objCobros.ListPedidoFood(id, objCob.idGestion)


                'Registar Movimiento
                actuaMovimiento = New MCobrosPendientes
                actuaMovimiento.idCobrador = objCob.idCobrador
                actuaMovimiento.apertura = Now
                actuaMovimiento.fecha = Now
                ' saldoInicial is the sum of montoSaldo over all rows, e.g. 120 and 80.5 give
                ' 200.5; an empty list gives 0.
                actuaMovimiento.saldoInicial = lista.Select(Function(obj) obj.montoSaldo).Sum
                actuaMovimiento.enuStatusType = Enumerator.StatusType.AC
                ' The movement is saved before the response is built, so a later call for which
                ' SearchByCobrador finds it gets the day-already-started 404; if Save throws, the
                ' client gets 500 and no list.
                objMCobrosPendientes.Save(actuaMovimiento)


                If Not lista Is Nothing Then
                    response = Request.CreateResponse(HttpStatusCode.OK, lista)
                Else
                    response = Request.CreateResponse(HttpStatusCode.NotFound, "Productos No Encontrados.!")
                End If
            End If
            Return response

        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                .Content = JsonContent.instance(Utils.getMessage(ex)),
                .ReasonPhrase = "Server Error"
            })
        End Try
    End Function

End Class
