''' <summary>
''' The settings of the device with this Imei and its seller. IdAlmacenP and IdAlmacenV are the
''' warehouses whose prices api/listaprecioproducto/{imei} answers, and api/proformas takes
''' IdAlmacenP as the proforma's warehouse.
''' </summary>
Public Class ParametroMobil
    Public Property Imei As String
    Public Property IdVendedor As String
    Public Property IdCodigo As Integer
    Public Property IdDosificacion As Integer
    Public Property Estado As Integer
    Public Property IdAlmacenP As Integer
    Public Property IdAlmacenV As Integer
    Public Property Par3 As String
End Class
