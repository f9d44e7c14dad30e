Imports System.IO
Imports System.Web.Http
Imports System.Web.Http.Description
Imports PelroTec.Areas.HelpPage
Imports Xunit

Public Class DocumentationTests
    <Fact>
    Public Sub ApiExplorerGivesTheTextsOfTheDocumentationFile()
        Dim config As New HttpConfiguration
        ' Registering the app must install an XmlDocumentationProvider by default.
        PelroTec.Startup.Register(config)
        Assert.IsType(Of XmlDocumentationProvider)(config.Services.GetDocumentationProvider())
        Dim file = Path.GetTempFileName()
        ' Members are keyed as in compiled XML docs: "T:" marks a type and "M:" marks a method
        ' with its full parameter types. A summary becomes the action text, a param element
        ' becomes the parameter text, and returns becomes the response text.
        IO.File.WriteAllText(file, "<doc><members>" &
            "<member name='T:PelroTec.DosificacionController'><summary> Dosificaciones </summary></member>" &
            "<member name='M:PelroTec.DosificacionController.PutActualizar(System.Int64,Entities.Dosificacion)'>" &
            "<summary>Guarda</summary><param name='id'>Su id</param><returns>El id</returns></member></members></doc>")
        Dim provider As New XmlDocumentationProvider(file)
        ' Swapping the service makes ApiExplorer read its texts from the temporary file.
        config.Services.Replace(GetType(IDocumentationProvider), provider)
        Dim descriptions = config.Services.GetApiExplorer().ApiDescriptions
        Dim put = descriptions.First(Function(d) d.ActionDescriptor.ActionName = "PutActualizar")
        Assert.Equal("Guarda", put.Documentation)
        Assert.Equal("El id", put.ResponseDescription.Documentation)
        Assert.Equal("Su id", put.ParameterDescriptions.First(Function(p) p.Name = "id").Documentation)
        ' objDosificacion has no param element, so its text stays Nothing rather than an empty
        ' string.
        Assert.Null(put.ParameterDescriptions.First(Function(p) p.Name = "objDosificacion").Documentation)
        ' The controller summary " Dosificaciones " comes back trimmed.
        Assert.Equal("Dosificaciones", provider.GetDocumentation(put.ActionDescriptor.ControllerDescriptor))
        ' GetDay and its controller have no member in the file, so both texts are Nothing.
        Dim day = descriptions.First(Function(d) d.ActionDescriptor.ActionName = "GetDay")
        Assert.Null(day.Documentation)
        Assert.Null(provider.GetDocumentation(day.ActionDescriptor.ControllerDescriptor))
        IO.File.Delete(file)
    End Sub
End Class
