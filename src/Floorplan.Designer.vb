Imports System.Drawing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Floorplan
    Inherits Wisej.Web.Page

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    Private Sub InitializeComponent()
        panPicRoom = New Wisej.Web.Panel()
        TransPicRoom = New Wisej.Web.Panel()
        picRoom = New Wisej.Web.PictureBox()
        panCreateFloorplan = New Wisej.Web.Panel()
        GrpCornersBlue = New Wisej.Web.GroupBox()
        btnCancelOverlay = New Wisej.Web.Button()
        Label6 = New Wisej.Web.Label()
        btnScaleSetLength = New Wisej.Web.Button()
        btnScaleStart = New Wisej.Web.Button()
        btnResetOverlay = New Wisej.Web.Button()
        btnRoomComplete = New Wisej.Web.Button()
        CmdRestoreSaved = New Wisej.Web.Button()
        GrpMethodSet = New Wisej.Web.GroupBox()
        cmdChooseTemplate = New Wisej.Web.Button()
        cmdDrawFloorplan = New Wisej.Web.Button()
        cmdLoadBlueprint = New Wisej.Web.Button()
        GroupBox1 = New Wisej.Web.GroupBox()
        optMetric = New Wisej.Web.RadioButton()
        optImperial = New Wisej.Web.RadioButton()
        cmdDashboard = New Wisej.Web.Button()
        cmdClear = New Wisej.Web.Button()
        panPicRoom.SuspendLayout()
        DirectCast(picRoom, System.ComponentModel.ISupportInitialize).BeginInit()
        panCreateFloorplan.SuspendLayout()
        GrpCornersBlue.SuspendLayout()
        GrpMethodSet.SuspendLayout()
        GroupBox1.SuspendLayout()
        SuspendLayout()
        ' 
        ' panPicRoom
        ' 
        panPicRoom.BorderStyle = Wisej.Web.BorderStyle.Solid
        panPicRoom.Controls.Add(TransPicRoom)
        panPicRoom.Controls.Add(picRoom)
        panPicRoom.Location = New Point(101, 110)
        panPicRoom.Name = "panPicRoom"
        panPicRoom.ShowCloseButton = False
        panPicRoom.Size = New Size(413, 314)
        panPicRoom.TabIndex = 37
        panPicRoom.TabStop = True
        ' 
        ' TransPicRoom
        ' 
        TransPicRoom.BackColor = Color.FromName("@transparent")
        TransPicRoom.Location = New Point(156, 13)
        TransPicRoom.Name = "TransPicRoom"
        TransPicRoom.ShowCloseButton = False
        TransPicRoom.Size = New Size(112, 99)
        TransPicRoom.TabIndex = 67
        ' 
        ' picRoom
        ' 
        picRoom.BackColor = Color.White
        picRoom.BackgroundImageLayout = Wisej.Web.ImageLayout.Center
        picRoom.BorderStyle = Wisej.Web.BorderStyle.Solid
        picRoom.Location = New Point(0, 43)
        picRoom.Margin = New Wisej.Web.Padding(4)
        picRoom.Name = "picRoom"
        picRoom.Size = New Size(428, 221)
        ' 
        ' panCreateFloorplan
        ' 
        panCreateFloorplan.Controls.Add(GrpCornersBlue)
        panCreateFloorplan.Controls.Add(CmdRestoreSaved)
        panCreateFloorplan.Controls.Add(GrpMethodSet)
        panCreateFloorplan.Controls.Add(GroupBox1)
        panCreateFloorplan.Controls.Add(cmdDashboard)
        panCreateFloorplan.Controls.Add(cmdClear)
        panCreateFloorplan.Location = New Point(529, 68)
        panCreateFloorplan.Name = "panCreateFloorplan"
        panCreateFloorplan.ShowCloseButton = False
        panCreateFloorplan.ShowHeader = True
        panCreateFloorplan.Size = New Size(372, 593)
        panCreateFloorplan.TabIndex = 44
        panCreateFloorplan.TabStop = True
        panCreateFloorplan.Text = "Create Floorplan"
        ' 
        ' GrpCornersBlue
        ' 
        GrpCornersBlue.Controls.Add(btnCancelOverlay)
        GrpCornersBlue.Controls.Add(Label6)
        GrpCornersBlue.Controls.Add(btnScaleSetLength)
        GrpCornersBlue.Controls.Add(btnScaleStart)
        GrpCornersBlue.Controls.Add(btnResetOverlay)
        GrpCornersBlue.Controls.Add(btnRoomComplete)
        GrpCornersBlue.Location = New Point(22, 265)
        GrpCornersBlue.Name = "GrpCornersBlue"
        GrpCornersBlue.Size = New Size(333, 255)
        GrpCornersBlue.TabIndex = 80
        GrpCornersBlue.Text = "Trace Blueprint"
        GrpCornersBlue.Visible = False
        ' 
        ' btnCancelOverlay
        ' 
        btnCancelOverlay.BackColor = Color.FromName("@invalid")
        btnCancelOverlay.Location = New Point(195, 191)
        btnCancelOverlay.Name = "btnCancelOverlay"
        btnCancelOverlay.Size = New Size(134, 54)
        btnCancelOverlay.TabIndex = 87
        btnCancelOverlay.Text = "Cancel"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Location = New Point(41, 32)
        Label6.Name = "Label6"
        Label6.Size = New Size(243, 18)
        Label6.TabIndex = 86
        Label6.Text = "Click Start Scale to set or reset the scaling"
        ' 
        ' btnScaleSetLength
        ' 
        btnScaleSetLength.Location = New Point(196, 70)
        btnScaleSetLength.Name = "btnScaleSetLength"
        btnScaleSetLength.Size = New Size(134, 54)
        btnScaleSetLength.TabIndex = 85
        btnScaleSetLength.Text = "Set Scale"
        ' 
        ' btnScaleStart
        ' 
        btnScaleStart.Location = New Point(6, 71)
        btnScaleStart.Name = "btnScaleStart"
        btnScaleStart.Size = New Size(134, 54)
        btnScaleStart.TabIndex = 84
        btnScaleStart.Text = "Start Scale"
        ' 
        ' btnResetOverlay
        ' 
        btnResetOverlay.BackColor = Color.FromName("@invalid")
        btnResetOverlay.Location = New Point(195, 131)
        btnResetOverlay.Name = "btnResetOverlay"
        btnResetOverlay.Size = New Size(134, 54)
        btnResetOverlay.TabIndex = 52
        btnResetOverlay.Text = "New Image"
        ' 
        ' btnRoomComplete
        ' 
        btnRoomComplete.BackColor = Color.FromName("@switchOn")
        btnRoomComplete.Location = New Point(5, 132)
        btnRoomComplete.Name = "btnRoomComplete"
        btnRoomComplete.Size = New Size(134, 54)
        btnRoomComplete.TabIndex = 48
        btnRoomComplete.Text = "Room Complete"
        ' 
        ' CmdRestoreSaved
        ' 
        CmdRestoreSaved.BackColor = Color.FromName("@switchOn")
        CmdRestoreSaved.Location = New Point(217, 143)
        CmdRestoreSaved.Name = "CmdRestoreSaved"
        CmdRestoreSaved.Size = New Size(134, 54)
        CmdRestoreSaved.TabIndex = 43
        CmdRestoreSaved.Text = "Restore Saved"
        CmdRestoreSaved.ToolTipText = "Deletes all walls and features; can be undone once"
        ' 
        ' GrpMethodSet
        ' 
        GrpMethodSet.Controls.Add(cmdChooseTemplate)
        GrpMethodSet.Controls.Add(cmdDrawFloorplan)
        GrpMethodSet.Controls.Add(cmdLoadBlueprint)
        GrpMethodSet.Location = New Point(22, 6)
        GrpMethodSet.Name = "GrpMethodSet"
        GrpMethodSet.Size = New Size(144, 196)
        GrpMethodSet.TabIndex = 16
        GrpMethodSet.Text = "Method"
        ' 
        ' cmdChooseTemplate
        ' 
        cmdChooseTemplate.Location = New Point(5, 17)
        cmdChooseTemplate.Name = "cmdChooseTemplate"
        cmdChooseTemplate.Size = New Size(134, 54)
        cmdChooseTemplate.TabIndex = 11
        cmdChooseTemplate.Text = "Choose Template"
        cmdChooseTemplate.ToolTipText = "Allows you to choose from preset room shapes"
        ' 
        ' cmdDrawFloorplan
        ' 
        cmdDrawFloorplan.Location = New Point(5, 77)
        cmdDrawFloorplan.Name = "cmdDrawFloorplan"
        cmdDrawFloorplan.Size = New Size(134, 54)
        cmdDrawFloorplan.TabIndex = 15
        cmdDrawFloorplan.Text = "Draw Floorplan"
        cmdDrawFloorplan.ToolTipText = "Allows you to draw the walls directly"
        ' 
        ' cmdLoadBlueprint
        ' 
        cmdLoadBlueprint.Location = New Point(5, 137)
        cmdLoadBlueprint.Name = "cmdLoadBlueprint"
        cmdLoadBlueprint.Size = New Size(134, 54)
        cmdLoadBlueprint.TabIndex = 14
        cmdLoadBlueprint.Text = "Trace Blueprint"
        cmdLoadBlueprint.ToolTipText = "Allows you to upload a blueprint to trace the shape of the room"
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(optMetric)
        GroupBox1.Controls.Add(optImperial)
        GroupBox1.Location = New Point(22, 206)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(333, 50)
        GroupBox1.TabIndex = 42
        GroupBox1.Text = "Units"
        ' 
        ' optMetric
        ' 
        optMetric.Location = New Point(223, 18)
        optMetric.Name = "optMetric"
        optMetric.Size = New Size(67, 23)
        optMetric.TabIndex = 1
        optMetric.TabStop = True
        optMetric.Text = "Metric"
        ' 
        ' optImperial
        ' 
        optImperial.Location = New Point(51, 19)
        optImperial.Name = "optImperial"
        optImperial.Size = New Size(77, 23)
        optImperial.TabIndex = 0
        optImperial.TabStop = True
        optImperial.Text = "Imperial"
        ' 
        ' cmdDashboard
        ' 
        cmdDashboard.Location = New Point(216, 19)
        cmdDashboard.Name = "cmdDashboard"
        cmdDashboard.Size = New Size(134, 54)
        cmdDashboard.TabIndex = 9
        cmdDashboard.Text = "Dashboard"
        cmdDashboard.ToolTipText = "Returns user to dashboard"
        ' 
        ' cmdClear
        ' 
        cmdClear.BackColor = Color.FromName("@invalid")
        cmdClear.Location = New Point(217, 81)
        cmdClear.Name = "cmdClear"
        cmdClear.Size = New Size(134, 54)
        cmdClear.TabIndex = 8
        cmdClear.Text = "Start Over"
        cmdClear.ToolTipText = "Deletes all walls and features; can be undone once"
        ' 
        ' Floorplan
        ' 
        AutoScaleDimensions = New SizeF(7F, 18F)
        AutoScaleMode = Wisej.Web.AutoScaleMode.Font
        Controls.Add(panCreateFloorplan)
        Controls.Add(panPicRoom)
        Name = "Floorplan"
        Size = New Size(1430, 728)
        panPicRoom.ResumeLayout(False)
        DirectCast(picRoom, System.ComponentModel.ISupportInitialize).EndInit()
        panCreateFloorplan.ResumeLayout(False)
        GrpCornersBlue.ResumeLayout(False)
        GrpCornersBlue.PerformLayout()
        GrpMethodSet.ResumeLayout(False)
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        ResumeLayout(False)
    End Sub
    Friend WithEvents panPicRoom As Wisej.Web.Panel
    Friend WithEvents TransPicRoom As Wisej.Web.Panel
    Friend WithEvents picRoom As Wisej.Web.PictureBox
    Friend WithEvents panCreateFloorplan As Wisej.Web.Panel
    Friend WithEvents GrpCornersBlue As Wisej.Web.GroupBox
    Friend WithEvents btnCancelOverlay As Wisej.Web.Button
    Friend WithEvents Label6 As Wisej.Web.Label
    Friend WithEvents btnScaleSetLength As Wisej.Web.Button
    Friend WithEvents btnScaleStart As Wisej.Web.Button
    Friend WithEvents btnResetOverlay As Wisej.Web.Button
    Friend WithEvents btnRoomComplete As Wisej.Web.Button
    Friend WithEvents CmdRestoreSaved As Wisej.Web.Button
    Friend WithEvents GrpMethodSet As Wisej.Web.GroupBox
    Friend WithEvents cmdChooseTemplate As Wisej.Web.Button
    Friend WithEvents cmdDrawFloorplan As Wisej.Web.Button
    Friend WithEvents cmdLoadBlueprint As Wisej.Web.Button
    Friend WithEvents GroupBox1 As Wisej.Web.GroupBox
    Friend WithEvents optMetric As Wisej.Web.RadioButton
    Friend WithEvents optImperial As Wisej.Web.RadioButton
    Friend WithEvents cmdDashboard As Wisej.Web.Button
    Friend WithEvents cmdClear As Wisej.Web.Button
End Class
