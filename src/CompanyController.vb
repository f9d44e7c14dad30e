Imports System.Web.Http
Imports System.Net
Imports System.Net.Http
Imports System.Configuration
Imports Entities
Public Class CompanyController
    Inherits ApiController
    ''' <summary>
    ''' There is no not-found branch. Whatever searchAllofDefault returns is serialized as the body.
    ''' </summary>
    <HttpGet()>
    Function GetValue(ByVal id As Integer) As Company
        Dim login As String = RequestContext.Principal.Identity.Name
        Dim log As LogFile = New LogFile(ConfigurationManager.AppSettings("FileLogsPath"))
        Dim TimeInitRequest As Date = Now
        Try
            Dim dao As New DAL.DALCompany
            Dim dto As New Company
            dto = dao.searchAllofDefault(id)
            Return dto
        Catch ex As Exception
            ' Any exception from the lookup becomes a 500 whose message comes from
            ' Utils.getMessage.
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.InternalServerError) With {.Content = JsonContent.instance(Utils.getMessage(ex)), .ReasonPhrase = "Server Error"})
        Finally
            ' The log is closed in Finally, so it runs on both success and failure.
            If log.IsOpen Then log.CloseLog()
        End Try
    End Function

End Class
