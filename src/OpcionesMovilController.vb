' Returns every mobile option after first looking up the mobile parameter record for the id in the
' URL. When the data layer returns Nothing it still answers 200, with a message string in place of
' the list, and any exception answers 500.
Imports System.Net
Imports System.Net.Http
Imports System.Collections.Generic
Imports System.Web.Http
Imports DAL
Imports Entities

Public Class OpcionesMovilController
    Inherits System.Web.Http.ApiController

    ' GET api/<controller>
    <HttpGetAttribute()> _
    Public Function GetValues(ByVal id As String) As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Try


            Dim DALParametrosMovil As New DALParametroMobil
            Dim oEntityParametrosMovil As New ParametroMobil
            ' Runs before the options are listed. If this lookup throws, the request ends in the
            ' 500 response and no options are returned.
            oEntityParametrosMovil = DALParametrosMovil.searchAllofDefault(id)

            Dim _DALOpcionesMovil As New DALOpcionesMovil
            Dim _ListOpcionesMovil As New List(Of OpcionMovil)
            _ListOpcionesMovil = _DALOpcionesMovil.ListAll()
            If Not _ListOpcionesMovil Is Nothing Then
                response = Request.CreateResponse(Of List(Of OpcionMovil))(HttpStatusCode.OK, _ListOpcionesMovil)
            Else
                ' The status stays 200, so clients tell this case apart by the string body rather
                ' than by the status code.
                response = Request.CreateResponse(Of String)(HttpStatusCode.OK, "Opciones No Encontrados.!")
            End If
            Return response
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(System.Net.HttpStatusCode.InternalServerError) With {
                 .Content = JsonContent.instance(Utils.getMessage(ex)),
                 .ReasonPhrase = "Server Error"
             })
        End Try
    End Function

End Class
