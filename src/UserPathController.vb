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
Imports System.Web

Public Class UserPathController
    Inherits System.Web.Http.ApiController
    ''' <summary>
    ''' Stores one posted UserPath with status AC and answers 201 with the new IdRegistro as text
    ''' and a Location from the DefaultApi route.
    ''' </summary>
    Public Function PostValue(objOrder As UserPath) As System.Net.Http.HttpResponseMessage
        Try

            ' Binding errors become 400 before anything is saved.
            If Not ModelState.IsValid Then
                Dim resp = New System.Net.Http.HttpResponseMessage(HttpStatusCode.BadRequest)
                resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                resp.ReasonPhrase = "Not Valid"
                Throw New HttpResponseException(resp)
            End If
            Dim objFood As New DAL.DALUserPath
            Dim newOrder As New Entities.UserPath
            'Se crea la variable de tipo entidad a insertar
            newOrder = objOrder
            newOrder.StatusType = Entities.Enumerator.StatusType.AC
            Dim index As Long = 0
            Try
                objFood.Save(newOrder)
                ' IdRegistro is read after Save, so Save must fill it; e.g. a record saved with
                ' IdRegistro 12 gives body "12" and a Location with id 12.
                index = newOrder.IdRegistro
                Dim response = Request.CreateResponse(HttpStatusCode.Created, CStr(index))
                response.Headers.Location = New Uri(Url.Link("DefaultApi", New With {.id = index}))
                Return response

            Catch ex As Exception
                ' Any failure in Save or while building the Location is reported as 400 Modelo no
                ' valido.
                Dim resp = New System.Net.Http.HttpResponseMessage(HttpStatusCode.BadRequest)
                resp.Content = JsonContent.instance(String.Format("Modelo no valido"))
                resp.ReasonPhrase = "Not Valid"
                Throw New HttpResponseException(resp)
            End Try

        Catch ex As HttpResponseException
            ' Lets the 400 responses above pass unchanged instead of being rewrapped as 404 by the
            ' generic Catch.
            Throw
        Catch ex As Exception
            Throw New HttpResponseException(New HttpResponseMessage(HttpStatusCode.NotFound) With {
                .Content = JsonContent.instance(ex.Message),
                .ReasonPhrase = "Not Found"
            })
        End Try
    End Function
End Class
