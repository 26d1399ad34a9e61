' Entry point: sets the application's main page to a new Floorplan instance.
Imports Wisej.Web

Module Program

    Public Sub Main()

        Application.MainPage = New Floorplan()

    End Sub

End Module
