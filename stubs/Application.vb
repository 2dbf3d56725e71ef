Option Explicit On

' Stands in for GeoMedia's application library (Intergraph.GeoMedia.GeoMedia): the application,
' its windows, its main window and its event server. GeoMedia is a whole host program and is not
' rebuilt; this is a plain stand-in that lets the plug-in run.
Namespace Intergraph.GeoMedia.GeoMedia

    ''' <summary>
    ''' The host application. The example and the tests open and close its windows, as a user would.
    ''' </summary>
    Public Class Application
        Public ReadOnly MainWindow As New MainWindow
        Private ReadOnly mobjWindows As New Windows

        Public ReadOnly Property Windows() As Windows
            Get
                Return Marshal.AddRef(mobjWindows)
            End Get
        End Property

        Public ReadOnly Property AppMainhWnd() As Integer
            Get
                Return MainWindow.Handle.ToInt32()
            End Get
        End Property

        ''' <summary>
        ''' Creates the object registered under the ProgId, as COM would.
        ''' </summary>
        Public Function CreateService(ByVal sProgId As String) As Object
            Return Marshal.AddRef(CreateObject(sProgId))
        End Function

        ''' <summary>
        ''' Opens a window of the given type. Only a map window has a map view, shown in the main
        ''' window. The window is handed out once, as GeoMedia hands a new window to AddView.
        ''' </summary>
        Public Function OpenWindow(ByVal sType As String) As MapWindow
            Dim objWindow As New MapWindow With {.Type = sType}
            If sType = "MapWindow" Then
                objWindow.mobjMapView = New MapviewLib.GMMapView With {.Dock = DockStyle.Left, .Width = 120, .BackColor = Drawing.Color.White, .BorderStyle = BorderStyle.FixedSingle}
                MainWindow.Controls.Add(objWindow.mobjMapView)
            End If
            mobjWindows.mobjItems.Add(objWindow)
            Return Marshal.AddRef(objWindow)
        End Function

        Public Sub CloseWindow(ByVal objWindow As MapWindow)
            mobjWindows.mobjItems.Remove(objWindow)
            MainWindow.Controls.Remove(objWindow.mobjMapView)
        End Sub
    End Class

    ''' <summary>
    ''' The open windows, counted from 1 as the host's collections are.
    ''' </summary>
    Public Class Windows
        Friend ReadOnly mobjItems As New ArrayList

        Public ReadOnly Property Count() As Integer
            Get
                Return mobjItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal nIndex As Integer) As Object
            Get
                Return Marshal.AddRef(mobjItems(nIndex - 1))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Any window of the host. Type tells a map window ("MapWindow") from the others, which have no
    ''' map view.
    ''' </summary>
    Public Class MapWindow
        Public Type As String
        Friend mobjMapView As MapviewLib.GMMapView

        ''' <summary>
        ''' Throws as a COM wrapper does once the plug-in has released the window down to zero.
        ''' </summary>
        Public ReadOnly Property MapView() As MapviewLib.GMMapView
            Get
                If Marshal.IsSeparated(Me) Then Throw New System.Runtime.InteropServices.InvalidComObjectException()
                Return Marshal.AddRef(mobjMapView)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The host's event server. The stand-in map views report to their event controls themselves,
    ''' so it has no members.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("GeoMedia.EventServer")> _
    Public Class EventServer
    End Class

    ''' <summary>
    ''' The host's main window. Messages posted to its handle through user32's PostMessageA arrive
    ''' here; it prints each WM_COMMAND and each key, so that the pan command and its Escape are seen.
    ''' </summary>
    Public Class MainWindow
        Inherits Form

        Private Const WM_COMMAND As Integer = &H111
        Private Delegate Function PostMessageCallback(ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        Private Declare Sub SetPostMessage Lib "user32" (ByVal fnCallback As PostMessageCallback)
        ''' <summary>
        ''' Held here so that the collector never frees the callback that libuser32 keeps.
        ''' </summary>
        Private Shared ReadOnly mfnPostMessage As PostMessageCallback = AddressOf PostMessage

        ''' <summary>
        ''' The command of each WM_COMMAND received, so a test can see what was posted.
        ''' </summary>
        Public ReadOnly Commands As New ArrayList

        Shared Sub New()
            SetPostMessage(mfnPostMessage)
        End Sub

        Public Sub New()
            Text = "GeoMedia"
            Width = 640
            KeyPreview = True
        End Sub

        ''' <summary>
        ''' Queues the message for the main window with that handle, so it arrives after the caller
        ''' returns, as a posted message does.
        ''' </summary>
        Private Shared Function PostMessage(ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
            Dim objWindow As MainWindow = TryCast(FromHandle(New IntPtr(hwnd)), MainWindow)
            If objWindow Is Nothing Then Return 0
            Dim objMessage As Message = Message.Create(New IntPtr(hwnd), wMsg, New IntPtr(wParam), New IntPtr(lParam))
            objWindow.BeginInvoke(New MethodInvoker(Sub() objWindow.WndProc(objMessage)))
            Return 1
        End Function

        Protected Overrides Sub WndProc(ByRef m As Message)
            If m.Msg = WM_COMMAND Then
                Commands.Add(m.WParam.ToInt32())
                Console.WriteLine("WM_COMMAND " & m.WParam.ToInt32())
            End If
            MyBase.WndProc(m)
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Console.WriteLine("key " & CInt(e.KeyCode))
            MyBase.OnKeyDown(e)
        End Sub
    End Class

End Namespace
