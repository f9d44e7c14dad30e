''' <summary>
''' A price list: an IdLista and the Descripcion that api/listaprecio lists.
''' </summary>
Public Class ListaPrecio
    Public Property IdLista As Integer
    Public Property Descripcion As String
End Class
