''' <summary>
''' Reads stock rows by warehouse, either from a seller's parameter warehouses or from one given
''' warehouse.
''' </summary>
Public Class DALStock
    Private ReadOnly db As New Conection

    ' The stock in the warehouses of the seller's parameters.
    Public Function ListByAlmacen(IdVendedor As String) As List(Of Stock)
        ' Both the IdAlmacenP and the IdAlmacenV of each of the seller's parameter rows count, and
        ' @p0 is used in both subqueries.
        Return db.List(Of Stock)("select * from tblstock where IdAlmacen in (select IdAlmacenP from tblparametromobil where IdVendedor=@p0 union select IdAlmacenV from tblparametromobil where IdVendedor=@p0)", IdVendedor)
    End Function

    Public Function ListByAlmacen(IdVendedor As String, IdAlmacen As Integer) As List(Of Stock)
        ' IdVendedor takes no part here; only the warehouse filters.
        Return db.List(Of Stock)("select * from tblstock where IdAlmacen=@p0", IdAlmacen)
    End Function

    Public Function ListByAlmacenVenta(IdVendedor As String, IdAlmacen As Integer) As List(Of Stock)
        ' Gives the same rows as ListByAlmacen for that warehouse.
        Return ListByAlmacen(IdVendedor, IdAlmacen)
    End Function
End Class
