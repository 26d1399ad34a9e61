Imports System.IO
Imports Xunit

Public Class TraceBlueprintTests

    Private Shared ReadOnly Configuration As String() =
        {"setUseClientMenu", "setVisible", "setPointerEvents", "clearUiMessage", "setUiMessage", "focusPasteCatcher"}

    <Fact>
    Public Sub TraceBlueprintLaysTheOverlayAndConfiguresItOnceReady()
        Using page As New PageSession()
            page.Click("cmdLoadBlueprint")
            ' The fallback ping comes first; unanswered, as before the script runs, it queues nothing.
            Assert.Equal("getApiVersion", page.NextCall())
            Dim overlay = Assert.Single(page.Overlays())
            Assert.True(overlay.GetProperty("f").GetBoolean())
            Using script As New StreamReader(GetType(OverlayCanvasWidget).Assembly.GetManifestResourceStream("OverlayTest.OverlayCanvasWidget.js"))
                Assert.StartsWith(script.ReadToEnd(), overlay.GetProperty("init").GetString())
            End Using
            page.Fire(overlay, "clientReady")
            Assert.Equal(Configuration, page.Calls(6))
        End Using
    End Sub

    <Fact>
    Public Sub OverlayIsLaidOnceAndItsQueueRunsOnce()
        ' A second click adds no second overlay and configures it again at once.
        Using page As New PageSession()
            page.Click("cmdLoadBlueprint")
            page.NextCall()
            page.Fire(page.Overlays()(0), "clientReady")
            page.Calls(6)
            page.Click("cmdLoadBlueprint")
            Assert.Equal(Configuration, page.Calls(6))
            Assert.Single(page.Overlays())
        End Using
        ' A ping answered before "clientReady" runs the queue; the late report runs nothing more
        ' before the next click's configuration.
        Using page As New PageSession()
            page.Click("cmdLoadBlueprint")
            Assert.Equal("getApiVersion", page.NextCall("1.0"))
            Assert.Equal(Configuration, page.Calls(6))
            page.Fire(page.Overlays()(0), "clientReady")
            page.Click("cmdLoadBlueprint")
            Assert.Equal(Configuration, page.Calls(6))
        End Using
    End Sub

End Class
