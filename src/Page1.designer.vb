Imports Wisej.Web

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Page1
    Inherits Page

    ' Required by the Wisej.NET Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        ' This call is required by the Wisej.NET Designer.
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Wisej.NET Designer
    'You can modify this procedure using the Wisej.NET Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        SuspendLayout()
        ' 
        ' Page1
        ' 
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Drawing.Size(613, 432)
        Name = "Page1"
        Text = "Page1"
        ResumeLayout(False)
    End Sub

End Class
