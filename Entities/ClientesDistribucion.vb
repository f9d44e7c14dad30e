''' <summary>
''' Adds distribution fields to a customer; DALCLientes stores each instance in both customer
''' tables.
''' </summary>
Public Class ClientesDistribucion
    Inherits Clientes
    Public Property IdGrupoCliente As String
    Public Property IdTipoCiudad As String
    Public Property IdNegocio As Integer
    Public Property IdRuta As Integer
    Public Property IdZona As Integer
End Class
