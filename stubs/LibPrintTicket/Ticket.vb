' Stand-in for the ticket printer library: these machines have no ticket printer, so a ticket is
' laid out as text lines and PrintTicket appends it to a file named after the printer, in the
' folder that the appSettings key "TicketsPath" names.
Imports System.Configuration
Imports System.IO

Public Class Ticket
    Private ReadOnly lines As New List(Of String)

    Public Sub AddHeaderLine(text As String)
        lines.Add(text)
    End Sub

    Public Sub AddSubHeaderLine(text As String)
        lines.Add(text)
    End Sub

    Public Sub AddItem(cantidad As String, descripcion As String, importe As String)
        lines.Add(String.Format("{0,-6} {1,-16} {2,8}", cantidad, descripcion, importe))
    End Sub

    Public Sub AddTotal(name As String, value As String)
        lines.Add(String.Format("{0,-23} {1,8}", name, value))
    End Sub

    Public Sub AddFooterLine(text As String)
        lines.Add(text)
    End Sub

    ' An empty printer name is the default printer.
    Public Sub PrintTicket(printerName As String)
        Dim folder = ConfigurationManager.AppSettings("TicketsPath")
        Directory.CreateDirectory(folder)
        Dim name = If(String.IsNullOrEmpty(printerName), "default", printerName)
        File.AppendAllLines(Path.Combine(folder, name & ".txt"), lines.Concat({""}))
    End Sub
End Class
