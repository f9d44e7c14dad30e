''' <summary>
''' Customer record, filled from tblclientes by column name and stored there by DALCLientes.
''' </summary>
Public Class Clientes
    Public Property IdCliente As String
    Public Property Nombre As String
    Public Property Direccion As String
    Public Property Telefono As String
    Public Property IdTipoCliente As String
    Public Property IdTablaPrecio As String
    Public Property IdSucursal As Integer
    ''' <summary>
    ''' Latitud and Longitud can also be written on their own, to both customer tables, by
    ''' UpdateClientePosicion.
    ''' </summary>
    Public Property Latitud As Double
    Public Property Longitud As Double
    ''' <summary>
    ''' Conection.Save reads this to choose between update and insert, and the enum is stored as its
    ''' Int32 value.
    ''' </summary>
    Public Property StatusType As Enumerator.StatusType
End Class
