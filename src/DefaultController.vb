Imports System.Net.Http
Imports System.Web.Http
Imports Entities
Imports DAL
Imports LibPrintTicket
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports Newtonsoft.Json.Linq

Public Class DefaultController
    Inherits System.Web.Http.ApiController

    ''' <summary>
    ''' Answers 200 with no body, so it can serve as a simple liveness check.
    ''' </summary>
    Public Function GetInfo() As System.Web.Http.IHttpActionResult

        Return Ok()

    End Function

    ''' <summary>
    ''' Returns the server's local clock from DateTime.Now, not UTC; GetServerDate returns the same
    ''' value.
    ''' </summary>
    <Web.Http.Route("api/default/day")>
    Public Function GetDay() As DateTime

        Return Now


    End Function

    ''' <summary>
    ''' Same local clock plus one day, e.g. 23:30 on one day gives 23:30 on the next.
    ''' </summary>
    <Web.Http.Route("api/default/nextday")>
    Public Function GetNextDay() As DateTime

        Return Now.AddDays(1)

    End Function

    <Web.Http.Route("api/default/serverdate")>
    Public Function GetServerDate() As DateTime

        Return Now

    End Function


End Class
