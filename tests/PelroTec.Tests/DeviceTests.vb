Imports System.Net
Imports Xunit

Public Class DeviceTests
    Inherits ApiTest

    ''' <summary>
    ''' Adds one tblparametromobil row for a device. The seller is derived as "V" &amp; imei, so
    ''' device "A" gets seller "VA". Unless the caller says otherwise, the device has state 1 and
    ''' dosage and visit code 0.
    ''' </summary>
    Private Sub Device(imei As String, Optional idDosificacion As Integer = 0, Optional estado As Integer = 1, Optional idCodigo As Integer = 0)
        db.Insert("tblparametromobil", New Entities.ParametroMobil With {.Imei = imei, .IdDosificacion = idDosificacion, .Estado = estado, .IdCodigo = idCodigo, .IdVendedor = "V" & imei})
    End Sub

    <Fact>
    Public Sub OptionsAndParametersOfADevice()
        Device("A")
        db.Insert("tblopcionmovil", New Entities.OpcionMovil With {.Descripcion = "cobrar"}, "IdOpcion")
        Assert.Equal("cobrar", CStr(GetOk("api/opcionesmovil/A")(0)("Descripcion")))
        ' "VA" is the seller that the Device helper derived for device "A".
        Assert.Equal("VA", CStr(GetOk("api/parametrosmobil/A")("IdVendedor")))
        ' An IMEI with no parameter row answers 404, and the body holds only the message text.
        Assert.Equal("PARAMETRO No Encontrado.!", CStr(Answer(HttpStatusCode.NotFound, "GET", "api/parametrosmobil/X")))
    End Sub

    <Fact>
    Public Sub UserOfADevice()
        db.Insert("tbluserimei", New Entities.UserImei With {.Imei = "A", .IdUsuario = "U1"})
        ' Device "B" maps to user U2, but U2 has no tbluser row.
        db.Insert("tbluserimei", New Entities.UserImei With {.Imei = "B", .IdUsuario = "U2"})
        db.Insert("tbluser", New Entities.User With {.IdUsuario = "U1", .Nombre = "Ana"})
        Assert.Equal("Ana", CStr(GetOk("api/user/A")("Nombre")))
        ' A mapping without a user row and an IMEI without any mapping both give the same 404
        ' message.
        For Each imei In {"B", "X"}
            Assert.Equal("Usuario No Encontrado.!", CStr(Answer(HttpStatusCode.NotFound, "GET", "api/user/" & imei)))
        Next
    End Sub

    <Fact>
    Public Sub VisitPlanOfADevice()
        Dim visita As New Entities.VisitaMovil With {.IdRuta = 4}
        db.Insert("tblvisitamovil", visita, "IdCodigo")
        ' This reads visita.IdCodigo right after the insert, so Insert with a key name is relied
        ' on to write the generated key back into the entity.
        Device("A", idCodigo:=visita.IdCodigo)
        Device("B", idCodigo:=99)
        Assert.Equal(4, CInt(GetOk("api/visitamovil/A")("IdRuta")))
        ' Device "B" points to visit code 99, which has no row. The endpoint still answers 200
        ' with an empty object whose IdCodigo is 0, not a 404.
        Assert.Equal(0, CInt(GetOk("api/visitamovil/B")("IdCodigo")))
    End Sub

    <Fact>
    Public Sub DosageOfADeviceUntilItsLimitDate()
        ' Days 1 and -1 give device "D1", whose dosage runs until tomorrow, and "D-1", whose
        ' dosage ran out yesterday.
        For Each days In {1, -1}
            Dim dosificacion As New Entities.Dosificacion With {.NroAutorizacion = "N" & days, .FechaLimite = Now.AddDays(days)}
            db.Insert("tbldosificacion", dosificacion, "IdDosificacion")
            Device("D" & days, dosificacion.IdDosificacion)
        Next
        ' "Missing" points to dosage 99, which does not exist. "None" keeps dosage id 0.
        ' "Inactive" has state 0.
        Device("Missing", 99)
        Device("None")
        Device("Inactive", 1, 0)
        Assert.Equal("N1", CStr(GetOk("api/dosificacion/D1")("NroAutorizacion")))
        Assert.Equal("DOSIFICACION vencida.!", CStr(Answer(HttpStatusCode.NotFound, "GET", "api/dosificacion/D-1")))
        Assert.Equal("DOSIFICACION No Encontrado.!", CStr(Answer(HttpStatusCode.NotFound, "GET", "api/dosificacion/Missing")))
        ' A device with no dosage id and an inactive device both fail the parameter check. This is
        ' a different message from a dosage id that does not exist.
        For Each imei In {"None", "Inactive"}
            Assert.Equal("Parametros de DOSIFICACION INCORRECTOS.!", CStr(Answer(HttpStatusCode.NotFound, "GET", "api/dosificacion/" & imei)))
        Next
    End Sub

    <Fact>
    Public Sub UpdatesADosage()
        Dim dosificacion As New Entities.Dosificacion With {.NroFactura = 1}
        db.Insert("tbldosificacion", dosificacion, "IdDosificacion")
        dosificacion.NroFactura = 42
        Dim id = dosificacion.IdDosificacion
        ' The PUT answers 202 and echoes the id as the body.
        Assert.Equal(CStr(id), CStr(Answer(HttpStatusCode.Accepted, "PUT", "api/dosificacion/actualizar/" & id, dosificacion)))
        ' The changed invoice number must be stored, read back as a Long.
        Assert.Equal(42L, CLng(db.Scalar("select NroFactura from tbldosificacion where IdDosificacion=@p0", id)))
    End Sub
End Class
