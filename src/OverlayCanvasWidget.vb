' Loads a JavaScript resource embedded in the assembly and assigns it as the widget's client init
' script, appending a comment line holding the current UTC tick count.
Imports System.ComponentModel
Imports System.Reflection
Imports System.IO
Imports Wisej.Web


<ToolboxItem(True)>
Public Class OverlayCanvasWidget
    Inherits Widget

    Private Const ResourceName As String = "OverlayTest.OverlayCanvasWidget.js"

    Public Sub New()
        InitScript = GetJs() & vbLf & "//overlay-boot=" & System.DateTime.UtcNow.Ticks
    End Sub

    Public Sub RefreshInitScript()
        ' Rebuilds the script with a fresh tick suffix, so the assigned text normally differs from
        ' the previous value.
        InitScript = GetJs() & vbLf & "//tick=" & System.DateTime.UtcNow.Ticks
    End Sub

    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overrides Property InitScript As String
        Get
            Return MyBase.InitScript
        End Get
        Set(value As String)
            MyBase.InitScript = value
        End Set
    End Property

    Private Shared Function GetJs() As String
        ' GetManifestResourceStream returns Nothing when the name matches no embedded resource,
        ' and the StreamReader constructor then throws.
        Using s As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(ResourceName)
            Using sr As New StreamReader(s)
                Return sr.ReadToEnd()
            End Using
        End Using
    End Function

End Class
