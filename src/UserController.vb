Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports Entities
Imports DAL
Imports LibPrintTicket
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports Newtonsoft.Json.Linq
Imports log4net
Imports System.Configuration
Imports System.Web

Public Class UserController
    Inherits System.Web.Http.ApiController

    ' GET action
    <HttpGet()>
    Public Function GetValue(ByVal id As String) As System.Net.Http.HttpResponseMessage
        ' Resolves a user in two steps: the id is looked up as a UserImei record, whose IdUsuario
        ' then selects the User, and a miss at either step gives the same 404 message.
        Dim response As System.Net.Http.HttpResponseMessage = Nothing
        ' Log of actions
        Dim usuario As String
        usuario = (RequestContext.Principal.Identity.Name)

        ' Created before the Try, so a failure while opening it is not turned into the JSON 500;
        ' Finally closes it only while IsOpen.
        Dim log As LogFile = New LogFile(ConfigurationManager.AppSettings("FileLogsPath"))
        Dim start As DateTime = Now
        Try
            Dim objUserImei As DAL.DALUserImei = New DALUserImei
            Dim objUserDAO As New DAL.DALUser
            Dim objEntityImei As New Entities.UserImei
            Dim objEntity As New Entities.User
            objEntityImei = objUserImei.SearchById(id)
            If Not objEntityImei Is Nothing Then
                ' Only the User entity is returned; the UserImei record serves only to supply
                ' IdUsuario.
                objEntity = objUserDAO.SearchById(objEntityImei.IdUsuario)
                If Not objEntity Is Nothing Then
                    response = Request.CreateResponse(HttpStatusCode.OK, objEntity)
                Else
                    response = Request.CreateResponse(HttpStatusCode.NotFound, "Usuario No Encontrado.!")
                End If

            Else
                response = Request.CreateResponse(HttpStatusCode.NotFound, "Usuario No Encontrado.!")
            End If
            Return response

        Catch ex As Exception
            ' Exceptions from either DAL call become 500 with the Utils.getMessage body, and
            ' Finally still runs afterwards.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {
                .Content = JsonContent.instance(Utils.getMessage(ex)),
                .ReasonPhrase = "Server Error"
            })
        Finally
            If log.IsOpen Then log.CloseLog()
        End Try
    End Function

End Class
