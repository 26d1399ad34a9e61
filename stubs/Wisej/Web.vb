' Stand-in for Wisej.Web, which the package registry here does not serve: only the members that
' OverlayTest calls. Each control describes itself to the browser (see Core.vb and wisej.js).
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Text.Json
Imports System.Threading
Imports Wisej.Core

Namespace Wisej.Web

    Public Enum BorderStyle
        None
        Solid
    End Enum

    Public Enum DockStyle
        None
        Fill
    End Enum

    Public Enum ImageLayout
        None
        Center
    End Enum

    Public Enum AutoScaleMode
        None
        Font
    End Enum

    Public Structure Padding
        Public All As Integer
        Public Sub New(all As Integer)
            Me.All = all
        End Sub
    End Structure

    Public Class Control
        Inherits Component

        Private Shared _lastId As Integer
        Friend ReadOnly Id As Integer = Interlocked.Increment(_lastId)

        Public Sub New()
            Controls = New ControlCollection(Me)
        End Sub

        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Text As String = ""
        Public Property Name As String = ""
        Public Property Visible As Boolean = True
        Public Property BackColor As Color
        Public Property BorderStyle As BorderStyle
        ''' <summary>
        ''' Dock reaches the browser only as the "f" flag, and this stub arranges no child. Wisej,
        ''' like Windows Forms, sizes a Fill control to its parent's client area.
        ''' </summary>
        Public Property Dock As DockStyle
        Public Property Margin As Padding
        Public Property TabIndex As Integer
        Public Property TabStop As Boolean
        Public Property ToolTipText As String = ""
        Public Property ContextMenu As ContextMenu
        Public Property Parent As Control
        Public ReadOnly Property Controls As ControlCollection

        Public Event Click As EventHandler

        Public Property Location As Point
            Get
                Return New Point(Left, Top)
            End Get
            Set(value As Point)
                Left = value.X : Top = value.Y
            End Set
        End Property

        Public Property Size As Size
            Get
                Return New Size(Width, Height)
            End Get
            Set(value As Size)
                Width = value.Width : Height = value.Height
            End Set
        End Property

        Public Sub BringToFront()
            MoveTo(0)
        End Sub

        Public Sub SendToBack()
            MoveTo(-1)
        End Sub

        ' Index 0 of the parent's Controls is the front.
        Private Sub MoveTo(index As Integer)
            If Parent Is Nothing Then Return
            Dim siblings = Parent.Controls
            siblings.Remove(Me)
            siblings.Insert(If(index < 0, siblings.Count, index), Me)
        End Sub

        ''' <summary>
        ''' SuspendLayout, ResumeLayout and PerformLayout have empty bodies here, while in Wisej
        ''' they pause, resume and force the layout of child controls.
        ''' </summary>
        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(performLayout As Boolean)
        End Sub

        Public Sub PerformLayout()
        End Sub

        ' What the browser draws: the name of the stand-in's class, such as "button" or "widget".
        Private Function Kind() As String
            Dim type = Me.GetType()
            While type.Assembly IsNot GetType(Control).Assembly
                type = type.BaseType
            End While
            Return type.Name.ToLowerInvariant()
        End Function

        ''' <summary>What the browser draws of this control and its children; index gets the ids that
        ''' browser events may name.</summary>
        Friend Overridable Function Describe(index As Dictionary(Of Integer, Control)) As Dictionary(Of String, Object)
            index(Id) = Me
            Dim d As New Dictionary(Of String, Object) From {
                {"i", Id}, {"k", Kind}, {"n", Name}, {"x", Left}, {"y", Top}, {"w", Width}, {"h", Height},
                {"t", Text}, {"v", Visible}, {"b", Css(BackColor)}, {"bd", BorderStyle = BorderStyle.Solid},
                {"tt", ToolTipText}, {"f", Dock = DockStyle.Fill},
                {"c", Controls.Select(Function(c) c.Describe(index)).ToList()}}
            If ContextMenu IsNot Nothing Then
                d("m") = ContextMenu.MenuItems.Select(Function(m) m.Describe(index)).ToList()
            End If
            Return d
        End Function

        Private Shared Function Css(c As Color) As String
            If c.IsEmpty Then Return Nothing
            If c.Name = "@transparent" Then Return "transparent"
            If c.Name.StartsWith("@") Then Return If(c.Name = "@invalid", "#f6d0d0", "#d0f0d0")
            Return $"rgba({c.R},{c.G},{c.B},{c.A / 255})"
        End Function

        ''' <summary>Raises the event that the browser reported for this control.</summary>
        Friend Overridable Sub Fire(message As JsonElement)
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ControlCollection
        Inherits Collection(Of Control)

        Private ReadOnly _owner As Control

        Friend Sub New(owner As Control)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Control)
            If item.Parent IsNot Nothing AndAlso item.Parent IsNot _owner Then item.Parent.Controls.Remove(item)
            item.Parent = _owner
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class Page
        Inherits Control

        Public Property AutoScaleDimensions As SizeF
        Public Property AutoScaleMode As AutoScaleMode

        Public Property ClientSize As Size
            Get
                ' ClientSize is simply Size here; in Wisej, as in Windows Forms, it is the area
                ' inside the control's borders.
                Return Size
            End Get
            Set(value As Size)
                Size = value
            End Set
        End Property
    End Class

    Public Class Panel
        Inherits Control

        Public Property ShowHeader As Boolean
        ''' <summary>
        ''' ShowCloseButton is stored but never sent to the browser, so no close button appears,
        ''' unlike in a Wisej Panel showing its header.
        ''' </summary>
        Public Property ShowCloseButton As Boolean

        Friend Overrides Function Describe(index As Dictionary(Of Integer, Control)) As Dictionary(Of String, Object)
            Dim d = MyBase.Describe(index)
            d("hd") = ShowHeader
            Return d
        End Function
    End Class

    Public Class GroupBox
        Inherits Control
    End Class

    Public Class Button
        Inherits Control
    End Class

    Public Class Label
        Inherits Control

        Public Property AutoSize As Boolean
    End Class

    Public Class RadioButton
        Inherits Control
    End Class

    Public Class PictureBox
        Inherits Control
        Implements ISupportInitialize

        Public Property BackgroundImageLayout As ImageLayout

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class ContextMenu
        Public ReadOnly Property MenuItems As New List(Of MenuItem)
    End Class

    Public Class MenuItem
        Inherits Control

        Public Sub New(text As String, onClick As EventHandler)
            Me.Text = text
            AddHandler Click, onClick
        End Sub
    End Class

    Public Class WidgetEventArgs
        Inherits EventArgs

        Public ReadOnly Property Type As String
        Public ReadOnly Property Data As Object

        Friend Sub New(type As String, data As Object)
            Me.Type = type
            Me.Data = data
        End Sub
    End Class

    Public Delegate Sub WidgetEventHandler(sender As Object, e As WidgetEventArgs)

    ''' <summary>A control whose browser side is InitScript, run with this as the widget's browser
    ''' object.</summary>
    Public Class Widget
        Inherits Control

        Public Overridable Property InitScript As String

        Public Event WidgetEvent As WidgetEventHandler

        ''' <summary>Runs the browser function and returns what it returned, or Nothing when no answer
        ''' comes in time.</summary>
        Public Function [Call](name As String, ParamArray args As Object()) As Object
            Return Session.Current?.Call(Id, name, args)
        End Function

        Friend Overrides Function Describe(index As Dictionary(Of Integer, Control)) As Dictionary(Of String, Object)
            Dim d = MyBase.Describe(index)
            d("init") = InitScript
            Return d
        End Function

        Friend Overrides Sub Fire(message As JsonElement)
            Dim type As JsonElement
            If message.TryGetProperty("y", type) Then
                RaiseEvent WidgetEvent(Me, New WidgetEventArgs(type.GetString(), Session.Value(message, "d")))
            Else
                MyBase.Fire(message)
            End If
        End Sub
    End Class

    ''' <summary>Ticks on the server each Interval, as one of the session's events, until the session
    ''' ends.</summary>
    Public Class Timer
        Inherits Component

        Private _timer As Threading.Timer

        Public Property Interval As Integer = 100

        Public Event Tick As EventHandler

        Public Sub Start()
            Dim session = Core.Session.Current
            [Stop]()
            _timer = New Threading.Timer(Sub() If session.Ended Then [Stop]() Else session.Post(AddressOf OnTick), Nothing, Interval, Interval)
        End Sub

        Private Sub OnTick()
            If _timer IsNot Nothing Then RaiseEvent Tick(Me, EventArgs.Empty)
        End Sub

        Public Sub [Stop]()
            _timer?.Dispose()
            _timer = Nothing
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            [Stop]()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public NotInheritable Class Application
        ''' <summary>The current session's page.</summary>
        Public Shared Property MainPage As Page
            Get
                Return Session.Current?.MainPage
            End Get
            Set(value As Page)
                Session.Current.MainPage = value
            End Set
        End Property
    End Class

End Namespace
