Imports System
Imports System.Runtime
Imports Microsoft.AspNetCore.Builder
Imports Microsoft.AspNetCore.Hosting
Imports Microsoft.Extensions.Configuration
Imports Microsoft.Extensions.DependencyInjection
Imports Microsoft.Extensions.Hosting
Imports Microsoft.AspNetCore.StaticFiles
Imports Microsoft.AspNetCore.Http
Imports Wisej.Core

Public Class Startup
    <STAThread>
    Public Shared Sub Main(args As String())

        Dim builder = WebApplication.CreateBuilder(New WebApplicationOptions With {
            .Args = args,
            .WebRootPath = "./"
        })

        Dim app = builder.Build()
        app.UseWisej()


        ' Paths ending in ".json", in any casing, bypass the file server.
        app.UseWhen(Function(context As HttpContext) Not context.Request.Path.Value.EndsWith(".json", StringComparison.OrdinalIgnoreCase),
            Sub(appBuilder As IApplicationBuilder)
                appBuilder.UseFileServer()
            End Sub)

        app.Run()

    End Sub
End Class
