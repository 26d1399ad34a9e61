Imports System.Drawing
Imports Wisej.Web

Public Class Floorplan

    ''' <summary>
    ''' Corners is Nothing until Init runs.
    ''' </summary>
    Private Structure OverlayMirror
        Public PxPerFoot As Double
        Public ScaleCommitted As Boolean
        Public Corners As List(Of PointF)

        Public Sub Init()
            PxPerFoot = 0.0
            ScaleCommitted = False
            Corners = New List(Of PointF)
        End Sub
    End Structure

    Private Mirror As OverlayMirror
    Private _overlayInitialized As Boolean
    Private _overlayClientReady As Boolean
    ''' <summary>
    ''' Calls made before the browser side reports ready wait here and run in the order they were
    ''' queued.
    ''' </summary>
    Private ReadOnly _overlayCalls As New Queue(Of Action)
    Private _overlayMenu As ContextMenu
    Private OverlayWidget As OverlayCanvasWidget

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' ensure floorplan panel is on top
        With panCreateFloorplan
            .Top = panPicRoom.Top
            .Width = 372
            ' With the designer sizes, 1430 - 372 - 10 = 1048.
            .Left = Me.Width - panCreateFloorplan.Width - 10
        End With
        ' place pic and trans panel on top of canvas
        With panPicRoom
            .Top = Me.Top + 3
            .Left = Me.Left + 3
            .Height = Me.Height - 7
            ' With the designer sizes, 1430 - 372 - 25 = 1033, which leaves a gap before the side
            ' panel.
            .Width = Me.Width - panCreateFloorplan.Width - 25
            .SendToBack()
        End With
        With picRoom
            .Top = 0
            .Left = 0
            .Height = panPicRoom.Height
            .Width = panPicRoom.Width
        End With
        With TransPicRoom
            .Top = 0
            .Left = 0
            .Width = 1
            .Height = 1
            .Visible = False
            .BringToFront()
        End With
    End Sub

    Private Sub cmdLoadBlueprint_Click(sender As Object, e As EventArgs) Handles cmdLoadBlueprint.Click
        BeginOverlaySession(False)
    End Sub

    Private Sub BeginOverlaySession(Optional autoPaste As Boolean = False)
        EnsureOverlayInitializedOnce()

        ' always (re)configure the overlay state from the server:
        EnqueueOverlay(
        Sub()
            OverlayWidget.Call("setUseClientMenu", False)
            OverlayWidget.Call("setVisible", True)
            OverlayWidget.Call("setPointerEvents", True)

            ' clear any stale UI message and show the instruction again
            OverlayWidget.Call("clearUiMessage")
            OverlayWidget.Call("setUiMessage", "Paste (Ctrl+V) or right-click to paste/load.")

            ' give focus to the hidden, keyboard-safe paste target
            OverlayWidget.Call("focusPasteCatcher")
        End Sub)
    End Sub

    Private Sub EnsureOverlayInitializedOnce()
        ' Setup runs only once per page. Later sessions only queue the overlay configuration
        ' again.
        If _overlayInitialized Then Exit Sub

        If OverlayWidget Is Nothing Then
            OverlayWidget = New OverlayCanvasWidget()
            _overlayMenu = New ContextMenu()
            _overlayMenu.MenuItems.Add(New MenuItem("Paste", Sub(s, e) OverlayWidget.Call("pasteFromClipboard")))
            _overlayMenu.MenuItems.Add(New MenuItem("Load image...", Sub(s, e) OverlayWidget.Call("loadImageFile")))
            OverlayWidget.ContextMenu = _overlayMenu
        End If

        If OverlayWidget.Parent IsNot panPicRoom Then
            panPicRoom.Controls.Add(OverlayWidget)
        End If

        ' Make sure we subscribe exactly once
        RemoveHandler OverlayWidget.WidgetEvent, AddressOf HandleOverlayWebEvent
        AddHandler OverlayWidget.WidgetEvent, AddressOf HandleOverlayWebEvent

        Debug.WriteLine("Overlay instance hash = " & OverlayWidget.GetHashCode())

        OverlayWidget.Dock = DockStyle.Fill
        OverlayWidget.Visible = True
        OverlayWidget.BringToFront()
        OverlayWidget.RefreshInitScript()

        ' Fallback in case events don’t fire for any reason
        ArmClientReadyFallback()

        _overlayInitialized = True
    End Sub

    Private Sub ArmClientReadyFallback()
        Dim t As New Wisej.Web.Timer With {.Interval = 120}
        AddHandler t.Tick,
        Sub(ss, ee)
            Try
                ' Once the client is ready, by its event or by a ping, the timer only stops.
                If _overlayClientReady Then Exit Sub
                Dim s As String = TryCast(OverlayWidget.Call("getApiVersion"), String)
                Debug.WriteLine("Overlay ping getApiVersion = " & If(s, "(null)"))

                ' Checking the flag stops the queue from being replayed twice when the clientready
                ' event has already arrived. A null or empty version means the client script is
                ' not loaded yet.
                If Not _overlayClientReady AndAlso Not String.IsNullOrEmpty(s) Then
                    _overlayClientReady = True
                    FlushOverlayQueue()
                    Debug.WriteLine("[Overlay] clientReady (server-ping)")
                End If
            Finally
                ' Until then it pings again each tick.
                If _overlayClientReady Then t.Stop() : t.Dispose()
            End Try
        End Sub
        t.Start()
    End Sub

    Private Sub HandleOverlayWebEvent(sender As Object, e As WidgetEventArgs)
        ' Dump everything so we know what our overlay emits
        Debug.WriteLine($"[WidgetEvent] {e.Type} data={Convert.ToString(e.Data)}")

        ' announce readiness from client JS
        Dim t As String = e.Type.ToLowerInvariant()

        ' The type is lowercased first, so "clientReady" in any casing matches.
        If t = "clientready" Then
            _overlayClientReady = True
            FlushOverlayQueue()
            Debug.WriteLine("[Overlay] clientReady ✓ (from JS)")
            Exit Sub
        End If

    End Sub

    Private Sub EnqueueOverlay(a As System.Action)
        If _overlayClientReady Then
            Try
                a.Invoke()
            Catch
            End Try
        Else
            _overlayCalls.Enqueue(a)
        End If
    End Sub

    Private Sub FlushOverlayQueue()
        ' A failing action is skipped and the rest of the queue still runs.
        While _overlayCalls.Count > 0
            Dim a As System.Action = _overlayCalls.Dequeue()
            Try
                a.Invoke()
            Catch
                ' swallow
            End Try
        End While
    End Sub

End Class
