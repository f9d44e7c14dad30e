Imports System.Web.Http
Imports System.Net.Http
Imports System.Net
Imports Entities
Imports DAL
Imports LibPrintTicket
Imports System.Drawing.Printing
Imports System.Drawing

''' <summary>
''' Prints kitchen tickets for a food order through LibPrintTicket, one ticket per printer that the
''' ordered products are assigned to. Each POST first loads the ProductLocal record for every detail
''' line. It then takes each distinct Impresora value and prints, on that printer, only the lines
''' whose product belongs to it. PostValue prints a "COMANDA" with the order's own number and
''' seller. PostValueDetalle prints a "PEDIDO" with a number from DALPedidoFood.FindMaxId, the user
''' and each line's subtotal. A failed product lookup or an invalid model answers 400; other
''' failures answer 404 with the exception message.
''' </summary>
Public Class PrintController
    Inherits System.Web.Http.ApiController

#Region "Imprimir Comanda"

    ''' <summary>
    ''' The posted PedidoFood's CollectionDetailOrder drives both the product lookup and the ticket
    ''' lines; nothing is saved here.
    ''' </summary>
    <HttpPost()> _
    Public Function PostValue(objOrder As Entities.PedidoFood) As System.Net.Http.HttpResponseMessage
        Try
            If ModelState.IsValid Then
                Dim bd As New DALPedidoFood
                Dim pedido As New PedidoFood

                Dim listProduct As New List(Of ProductLocal)
                Dim detalle As New DALDetailOrderMobile
                pedido = objOrder

                'obtener el producto para la impresion

                Try
                    Dim bdprod As New DALProductLocal
                    ' listProduct gets one entry per detail line, in order, so a product ordered
                    ' twice appears twice; the FirstOrDefault lookup later makes the duplicate
                    ' harmless.
                    For Each det As detPedidoFood In pedido.CollectionDetailOrder
                        Dim prod As New ProductLocal
                        prod = bdprod.SearchById(det.IdProducto.ToString)
                        listProduct.Add(prod)
                    Next

                Catch ex As Exception
                    Dim response = New HttpResponseMessage(HttpStatusCode.BadRequest)
                    response.Content = JsonContent.instance(String.Format("Modelo no valido"))
                    response.ReasonPhrase = "Not Valid"
                    Throw New HttpResponseException(response)
                End Try

                'lista de impresoras
                Dim listPrint = listProduct.Where(Function(objLocal As ProductLocal) objLocal.Impresora IsNot Nothing).Select(Function(objLocal As ProductLocal) objLocal.Impresora).Distinct.ToList

                Try
                    For Each print In listPrint
                        Dim ticket As New Ticket
                        Dim bdlocal As New DALProductLocal
                        ' FindMaxId is called once per printer, but its value is not written on
                        ' the comanda.
                        Dim nroPrint = bd.FindMaxId

                        'Header del Ticket
                        ticket.AddHeaderLine("             COMANDA")
                        ticket.AddHeaderLine(" ***********LOCAL***************")
                        ticket.AddHeaderLine("--------------------------------")
                        ticket.AddHeaderLine("            PEDIDO No:" & pedido.IdPedido)
                        ticket.AddHeaderLine("            USUARIO: " & pedido.IdVendedor)
                        ticket.AddHeaderLine("--------------------------------")
                        ' Date and time come from the server clock at print time, formatted in the
                        ' server's culture.
                        ticket.AddSubHeaderLine("Fecha: " & DateTime.Now.ToShortDateString & " " & DateTime.Now.ToShortTimeString)
                        ticket.AddSubHeaderLine("Descripcion: " & pedido.Descripcion)


                        'detalle del Pedido
                        For Each dpedido In pedido.CollectionDetailOrder

                            'busco el producto
                            Dim objProd = listProduct.Where(Function(objProduct As ProductLocal) objProduct.IdProducto = dpedido.IdProducto And objProduct.Impresora = print).FirstOrDefault

                            If objProd IsNot Nothing Then
                                ' Each matched line prints as two rows: the quantity with the
                                ' product's description, then the order line's own Descripcion.
                                ticket.AddItem(dpedido.Cantidad.ToString, objProd.Descripcion, "")
                                ticket.AddItem(dpedido.Descripcion, "", "")
                            End If

                        Next

                        ' AddTotal gets empty strings, so the comanda shows no amount.
                        ticket.AddTotal("", "")
                        ticket.AddFooterLine("Elaborado por: proveedor.example")
                        ' A printing failure passes through the inner Catch, which rethrows it, to
                        ' the outer handler, so it becomes 404.
                        ticket.PrintTicket(print)
                    Next

                    ' The response is 201 with body 1 and a Location built with id 1; both are
                    ' fixed values, not the order number.
                    Dim response = Request.CreateResponse(Of String)(HttpStatusCode.Created, 1)
                    ' Set the Location response header to the newly created item.
                    response.Headers.Location = New Uri(Url.Link("DefaultApi",
                    New With {.id = 1}))
                    Return response
                Catch ex As Exception
                    Throw
                End Try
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
    ''' <summary>
    ''' Attribute route api/print/detalle/ exposes this variant alongside the default-route
    ''' PostValue.
    ''' </summary>
    <HttpPost()> _
    <Route("api/print/detalle/")> _
    Public Function PostValueDetalle(objOrder As Entities.PedidoFood) As System.Net.Http.HttpResponseMessage
        Try
            If ModelState.IsValid Then
                Dim bd As New DALPedidoFood
                Dim pedido As New PedidoFood

                Dim listProduct As New List(Of ProductLocal)
                Dim detalle As New DALDetailOrderMobile
                pedido = objOrder

                'obtener el producto para la impresion

                Try
                    Dim bdprod As New DALProductLocal
                    For Each det As detPedidoFood In pedido.CollectionDetailOrder
                        Dim prod As New ProductLocal
                        prod = bdprod.SearchById(det.IdProducto)
                        listProduct.Add(prod)
                    Next

                Catch ex As Exception
                    Dim response = New HttpResponseMessage(HttpStatusCode.BadRequest)
                    response.Content = JsonContent.instance(String.Format("Modelo no valido"))
                    response.ReasonPhrase = "Not Valid"
                    Throw New HttpResponseException(response)
                End Try

                'lista de impresoras
                Dim listPrint = listProduct.Select(Function(objLocal As ProductLocal) objLocal.Impresora).Distinct.ToList
                Dim nroPed As Long = 0
                Try
                    For Each print In listPrint
                        Dim ticket As New Ticket
                        Dim bdlocal As New DALProductLocal
                        ' The number printed as "PEDIDO No" comes from FindMaxId at print time,
                        ' fetched again for each printer, not from the posted order.
                        nroPed = bd.FindMaxId
                        'Header del Ticket
                        ticket.AddHeaderLine("             PEDIDO")
                        ticket.AddHeaderLine(" ***********LOCAL***************")
                        ticket.AddHeaderLine("--------------------------------")
                        ticket.AddHeaderLine("            PEDIDO No:" & nroPed)
                        ticket.AddHeaderLine("            USUARIO:" & pedido.IdUsuario)
                        ticket.AddHeaderLine("--------------------------------")
                        ticket.AddSubHeaderLine("Fecha: " & DateTime.Now.ToShortDateString & " " & DateTime.Now.ToShortTimeString)

                        ticket.AddSubHeaderLine("Descripcion: " & pedido.Descripcion)

                        'detalle del Pedido
                        For Each dpedido In pedido.CollectionDetailOrder

                            'busco el producto
                            Dim objProd = listProduct.Where(Function(objProduct As ProductLocal) objProduct.IdProducto = dpedido.IdProducto And objProduct.Impresora = print).FirstOrDefault
                            If objProd IsNot Nothing Then
                                ' The third column carries the line's SubTotal, which the comanda
                                ' variant leaves empty.
                                ticket.AddItem(dpedido.Cantidad.ToString, objProd.Descripcion, dpedido.SubTotal.ToString)
                                ticket.AddItem(dpedido.Descripcion, "", "")
                            End If
                        Next
                        ticket.AddTotal("", "")
                        ticket.AddFooterLine("Elaborado por: proveedor.example")
                        ticket.PrintTicket(print)
                    Next

                    ' As in PostValue, the response is 201 with fixed body 1; the Location route
                    ' values also set controller to print.
                    Dim response = Request.CreateResponse(Of String)(HttpStatusCode.Created, 1)
                    ' Set the Location response header to the newly created item.
                    response.Headers.Location = New Uri(Url.Link("DefaultApi",
                    New With {.controller = "print", .id = 1}))
                    Return response
                Catch ex As Exception
                    Throw
                End Try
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


    ''' <summary>
    ''' Has the PrintPage handler signature. It draws "Hola, Mundo" in 24-point bold Arial at the
    ''' left margin, at a y offset of one font line height. Setting HasMorePages to False ends the
    ''' job after this single page.
    ''' </summary>
    Private Sub print_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim mensaje As String = "Hola, Mundo"
        Dim xPos As Single = e.MarginBounds.Left
        ' Declare old-school-style font for sample text
        Dim fontToUse As New Font("Arial", 24, FontStyle.Bold)
        Dim yPos As Single = fontToUse.GetHeight(e.Graphics)
        ' Draw the line with the font defined above
        e.Graphics.DrawString(mensaje, fontToUse, Brushes.Black, xPos, yPos)
        ' Let the print controller know that we're all done
        e.HasMorePages = False
    End Sub

End Class
