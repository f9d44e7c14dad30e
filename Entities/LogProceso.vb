''' <summary>
''' A logged step of a process for the device with this Imei, with its Descripcion and Fecha.
''' </summary>
Public Class LogProceso
    Public Property IdLog As Long
    Public Property Imei As String
    Public Property Proceso As String
    Public Property Descripcion As String
    Public Property Fecha As Date
End Class
