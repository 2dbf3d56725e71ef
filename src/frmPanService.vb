Option Explicit On

''' <summary>
''' Carries the event control that reports mouse events from every attached map view.
''' </summary>
Public Class frmPanService

    ' Uses following object of Intergraph GeoMedia.MapviewLib.
    '   GMEventControl                      "Event Control" control.
    '   GMMapView                           Intergraph GeoMedia Map View.
    'Uses following enumerations.
    '   GMEventKey                      Indicates status of CONTROL and/or ALT key.
    '   GMEventConstants.gmEventKeyAlt  CONTROL or ALT key pressed.
    '   GMEventMouse                    gmEventMouseDown.

    ' Event control just handles MouseDown, 
    ' we handle those mouse downs, not other services!!
    Const WM_COMMAND = &H111
    ''' <summary>
    ''' Set only when a press started the command, so a release sends Escape only for presses this
    ''' form acted on.
    ''' </summary>
    Dim IsPanning As Boolean
    Private Declare Function PostMessage Lib "user32" Alias "PostMessageA" ( _
    ByVal hwnd As Integer, ByVal wMsg As Integer, _
    ByVal wParam As Integer, ByVal lParam As Integer) As Long

    Private Sub EventControl1_MouseDownEvent(ByVal sender As Object, ByVal e As AxIntergraph.GeoMedia.GMEventControlLib._DGMEventControlEvents_MouseDownEvent) Handles EventControl1.MouseDownEvent
        ' Both codes must match as the event control reports them.
        If e.key = 4 And e.button = 1 Then
            ' Posts rather than sends, so the command runs after this handler returns.
            PostMessage(gobjGeoApp.AppMainhWnd, WM_COMMAND, 40057, 0)
            IsPanning = True
        End If
    End Sub

    Private Sub EventControl1_MouseUpEvent(ByVal sender As Object, ByVal e As AxIntergraph.GeoMedia.GMEventControlLib._DGMEventControlEvents_MouseUpEvent) Handles EventControl1.MouseUpEvent
        If IsPanning Then
            ' Escape ends the command started on mouse down. True waits until the keystroke is
            ' processed.
            My.Computer.Keyboard.SendKeys("{ESC}", True)
            IsPanning = False
        End If
    End Sub

End Class
