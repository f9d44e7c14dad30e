Imports System.Configuration
Imports System.Threading
Imports Microsoft.Owin.Hosting

Module Program
    ' Serves the API on the address of the appSettings key "ListenAddress" until the process is stopped.
    Sub Main()
        Dim address = ConfigurationManager.AppSettings("ListenAddress")
        Using WebApp.Start(Of Startup)(address)
            Console.WriteLine("Listening on " & address)
            Thread.Sleep(Timeout.Infinite)
        End Using
    End Sub
End Module
