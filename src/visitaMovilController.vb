' Returns the visit settings for the device identified by the id in the URL. It resolves the
' device's mobile parameter record first, then loads the visit data by that record's IdCodigo.
Imports System.Net
Imports System.Net.Http
Imports System.Web.Http
Imports DAL
Imports Entities

Public Class VisitaMovilController
    Inherits ApiController

    ' GET api/<controller>
    <HttpGetAttribute()> _
    Public Function GetValue(ByVal id As String) As HttpResponseMessage
        Dim response As HttpResponseMessage = Nothing
        Try
            Dim oDal As New DALParametroMobil()
            ' The id is used as an IMEI. If the lookup returns Nothing, reading IdCodigo on the
            ' next line throws, and the request ends in the 500 response.
            Dim oParametro As Entities.ParametroMobil = oDal.searchByImei(id)
            Dim _DALVisitaMovil As New DALVisitaMovil
            Dim _visitaMovil As Entities.VisitaMovil = _DALVisitaMovil.GetVisitaMovil(oParametro.IdCodigo)
            If Not _visitaMovil Is Nothing Then
                response = Request.CreateResponse(Of Entities.VisitaMovil)(HttpStatusCode.OK, _visitaMovil)
            Else
                ' A missing visit is answered with a new, empty VisitaMovil and status 200, so
                ' clients always receive the same object shape rather than a 404.
                response = Request.CreateResponse(Of Entities.VisitaMovil)(HttpStatusCode.OK, New Entities.VisitaMovil())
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
