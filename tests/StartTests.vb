Imports System.IO
Imports System.Net
Imports Xunit

Public Class StartTests

    <Fact>
    Public Sub EachLoadOfThePageShowsItsOwnFloorplanAndSettingsAreNotServed()
        Dim html = Server.Http.GetStringAsync(Server.Address & "/").Result
        Assert.Contains("new WebSocket(", html)
        Using first As New PageSession(), second As New PageSession()
            Assert.Equal("Floorplan", first.Page.GetProperty("n").GetString())
            Assert.Equal("Trace Blueprint", first.Find("cmdLoadBlueprint").GetProperty("t").GetString())
            Assert.False(first.Find("GrpCornersBlue").GetProperty("v").GetBoolean())
            ' Each PageSession loads the page and so gets its own session and page. Control ids
            ' come from one process-wide counter, so the two pages' ids differ.
            Assert.NotEqual(first.Page.GetProperty("i").GetInt32(), second.Page.GetProperty("i").GetInt32())
        End Using

        ' These files are written relative to the working directory. The checks below expect .txt
        ' files to be served and .json files, in any letter case, to answer 404.
        File.WriteAllText("probe.txt", "served")
        File.WriteAllText("probe.JSON", "{}")
        Assert.Equal(HttpStatusCode.OK, Server.Http.GetAsync(Server.Address & "/probe.txt").Result.StatusCode)
        Assert.Equal(HttpStatusCode.NotFound, Server.Http.GetAsync(Server.Address & "/Default.json").Result.StatusCode)
        Assert.Equal(HttpStatusCode.NotFound, Server.Http.GetAsync(Server.Address & "/probe.JSON").Result.StatusCode)
    End Sub

End Class
