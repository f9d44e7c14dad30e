''' <summary>
''' Finds the user linked to a device IMEI, or gives Nothing when there is none.
''' </summary>
Public Class DALUserImei
    Private ReadOnly db As New Conection

    Public Function SearchById(imei As String) As UserImei
        Return db.Find(Of UserImei)("select * from tbluserimei where Imei=@p0", imei)
    End Function
End Class
