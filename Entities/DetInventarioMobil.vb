''' <summary>
''' One line of a mobile inventory, tied to its inventory by IdRegistro.
''' </summary>
Public Class DetInventarioMobil
    Public Property IdDetalle As Long
    Public Property IdRegistro As Long
    Public Property IdProducto As String
    Public Property Cantidad As Decimal
    ''' <summary>
    ''' List fills these from same-named columns, and null columns leave them at 0.
    ''' </summary>
    Public Property Pos1 As Integer
    Public Property Pos2 As Integer
    Public Property Pos3 As Integer
    Public Property Pos4 As Integer
    Public Property Pos5 As Integer
    ''' <summary>
    ''' This chooses whether DALDetInventarioMobil.Save updates by IdDetalle or inserts.
    ''' </summary>
    Public Property StatusType As Enumerator.StatusType
End Class
