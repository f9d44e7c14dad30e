Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports System.Web.Http.ModelBinding
Imports Entities
Imports DAL
Imports System.Web.Http.Controllers

''' <summary>
''' Web API controller that serves a device's dosage record and accepts updates to it, turning every
''' failure into an HTTP error response instead of letting the exception escape.
''' </summary>
Public Class DosificacionController
    Inherits System.Web.Http.ApiController
    ''' <summary>
    ''' GET: the id string is passed first to searchByImei to find the device's parameter row and
    ''' then to searchAllofDefault to load the dosage.
    ''' </summary>
    <HttpGet>
    Public Function GetValue(ByVal id As String) As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Dim name As String = RequestContext.Principal.Identity.Name
        Try
            Dim dalDosificacion = New DALDosificacion()
            Dim objDalParametroMobil = New DALParametroMobil()
            Dim parametroMobil As Entities.ParametroMobil
            parametroMobil = objDalParametroMobil.searchByImei(id)

            ' The dosage is loaded only when the parameter row points at one (IdDosificacion above
            ' zero) and has Estado 1. Otherwise the client gets the "parametros incorrectos" 404.
            If parametroMobil.IdDosificacion > 0 And parametroMobil.Estado = 1 Then
                Dim lista As New Entities.Dosificacion()
                lista = dalDosificacion.searchAllofDefault(id)

                If lista IsNot Nothing Then
                    'validar fecha limite
                    Dim hoy As DateTime = Now

                    ' Inclusive comparison against the server's local clock, time of day included.
                    ' If FechaLimite carries a midnight time, a request at 10:00 on that same day
                    ' is already past it and gets the "vencida" 404.
                    If hoy <= lista.FechaLimite Then
                        response = Me.Request.CreateResponse(Of Entities.Dosificacion)(HttpStatusCode.OK, lista)
                    Else
                        response = Me.Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "DOSIFICACION vencida.!")
                    End If
                Else
                    response = Me.Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "DOSIFICACION No Encontrado.!")
                End If
            Else
                response = Me.Request.CreateResponse(Of String)(HttpStatusCode.NotFound, "Parametros de DOSIFICACION INCORRECTOS.!")
            End If

            Return response
        Catch ex As Exception
            ' Create a new HttpResponseMessage object with the error detail.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                                                   .Content = JsonContent.instance(getMessage(ex)),
                                                   .ReasonPhrase = "Server Error"
                                               })
        End Try
    End Function

    ''' <summary>
    ''' PUT: the route id does not choose the row. UpdateDosificacion receives the whole body, and
    ''' the 202 response echoes the body's IdDosificacion.
    ''' </summary>
    <HttpPut, Route("api/dosificacion/actualizar/{id}")>
    Public Function PutActualizar(ByVal id As Long, ByVal objDosificacion As Entities.Dosificacion) As HttpResponseMessage
        Try
            If Me.ModelState.IsValid Then
                Dim dal = New DALDosificacion()

                Dim ObjetoSave As Entities.Dosificacion
                ObjetoSave = objDosificacion

                Try
                    Call dal.UpdateDosificacion(ObjetoSave)


                    Dim response As HttpResponseMessage = Request.CreateResponse(Of String)(HttpStatusCode.Accepted,
                                      CStr(ObjetoSave.IdDosificacion))
                    Return response
                Catch ex1 As Exception
                    Dim response = New HttpResponseMessage(HttpStatusCode.BadRequest) With {
                .Content = JsonContent.instance(String.Format("Modelo no valido")),
                .ReasonPhrase = "Not Valid"
            }
                    Throw New HttpResponseException(response)
                End Try
            Else
                Dim response = New HttpResponseMessage(HttpStatusCode.BadRequest) With {
                .Content = JsonContent.instance(String.Format("Modelo no valido")),
                .ReasonPhrase = "Not Valid"
            }
                Throw New HttpResponseException(response)
            End If
        Catch ex As HttpResponseException
            ' Rethrowing keeps the 400 built above. Without this clause, the general catch below
            ' would rewrap it as a 404.
            Throw
        Catch ex As Exception
            ' Create a new HttpResponseMessage object with the error detail.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.NotFound) With {
                                                   .Content = JsonContent.instance(ex.Message),
                                                   .ReasonPhrase = "Not Found"
                                               })
        End Try
    End Function
End Class
