''' <summary>
''' Ties an IdCodigo to its IdGrupo, IdTipoCiudad, IdTipoNegocio, IdRuta, IdZona and IdDia.
''' </summary>
Public Class VisitaMovil
    Public Property IdCodigo As Integer
    Public Property IdGrupo As String
    Public Property IdTipoCiudad As String
    Public Property IdTipoNegocio As Integer
    Public Property IdRuta As Integer
    Public Property IdZona As Integer
    Public Property IdDia As Integer
End Class
