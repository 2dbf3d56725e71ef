Option Explicit On

''' <summary>
''' Plays GeoMedia's part for GMJump, and no more: it opens the windows named on the command line
''' ("map" for a map window, any other word for a window without a map), creates the service by its
''' ProgId, and forwards each command typed on standard input as GeoMedia would.
''' </summary>
Module modExample
    Private mobjGeoApp As New Intergraph.GeoMedia.GeoMedia.Application
    Private mobjListeners As New Intergraph.GeoMedia.PCmdMgr.GMViewListeners
    Private mobjService As Object

    Sub Main(ByVal sArgs() As String)
        For Each sArg As String In sArgs
            mobjGeoApp.OpenWindow(If(sArg = "map", "MapWindow", "DataWindow"))
        Next
        ' GeoMedia creates the service through COM by this ProgId.
        mobjService = CreateObject("GMJump.PanService")
        mobjService.Initialize(mobjGeoApp, mobjListeners)
        Run("activate")
        AddHandler mobjGeoApp.MainWindow.Shown, Sub() Call New Threading.Thread(AddressOf ReadCommands) With {.IsBackground = True}.Start()
        System.Windows.Forms.Application.Run(mobjGeoApp.MainWindow)
    End Sub

    ''' <summary>
    ''' Reads on its own thread, so the main window keeps taking the mouse; each command runs on the
    ''' window's thread, where the service's form lives. The end of input quits.
    ''' </summary>
    Private Sub ReadCommands()
        Dim sLine As String
        Do
            sLine = If(Console.ReadLine(), "quit").Trim()
            mobjGeoApp.MainWindow.Invoke(New Action(Of String)(AddressOf Run), sLine)
        Loop Until sLine = "quit"
    End Sub

    ''' <summary>
    ''' Forwards one command, then prints IsDone and the windows the service is registered for.
    ''' </summary>
    Private Sub Run(ByVal sLine As String)
        Dim sWords() As String = sLine.Split(" "c)
        Dim objWindow As Object
        Dim nIndex As Integer
        Console.WriteLine("> " & sLine)
        Select Case sWords(0)
            Case "open"
                objWindow = mobjGeoApp.OpenWindow("MapWindow")
                For Each objListener As Object In mobjListeners.Listeners(Nothing)
                    objListener.AddView(objWindow)
                    Console.WriteLine("AddView(window " & mobjGeoApp.Windows.Count & ")")
                Next
            Case "close", "ignore", "restore"
                If sWords.Length <> 2 OrElse Not Integer.TryParse(sWords(1), nIndex) OrElse nIndex < 1 OrElse nIndex > mobjGeoApp.Windows.Count Then
                    Console.WriteLine("no such window: " & sLine)
                    Return
                End If
                objWindow = mobjGeoApp.Windows(nIndex)
                Dim sMethod As String = If(sWords(0) = "close", "RemoveView", If(sWords(0) = "ignore", "IgnoreEvents", "RestoreEvents"))
                For Each objListener As Object In mobjListeners.Listeners(objWindow)
                    CallByName(objListener, sMethod, CallType.Method, objWindow)
                    Console.WriteLine(sMethod & "(window " & nIndex & ")")
                Next
                If sWords(0) = "close" Then mobjGeoApp.CloseWindow(objWindow)
            Case "deactivate"
                ' GeoMedia asks with the active window, here the last one opened.
                If mobjGeoApp.Windows.Count = 0 Then
                    Console.WriteLine("no window is active")
                    Return
                End If
                Dim bCanDeactivate As Boolean = mobjService.CanDeactivate(mobjGeoApp.Windows(mobjGeoApp.Windows.Count))
                Console.WriteLine("CanDeactivate: " & bCanDeactivate)
                If bCanDeactivate Then mobjService.Deactivate()
            Case "activate"
                Dim bCanActivate As Boolean = mobjService.CanEnable() AndAlso mobjService.CanActivate()
                Console.WriteLine("CanEnable and CanActivate: " & bCanActivate)
                If bCanActivate Then mobjService.Activate()
            Case "modal"
                mobjService.NotifyStartModal()
                mobjService.NotifyEndModal()
                Console.WriteLine("NotifyStartModal, NotifyEndModal")
            Case "help"
                Console.WriteLine("Help: " & mobjService.Help())
            Case "quit"
                mobjService.Terminate()
                mobjGeoApp.MainWindow.Close()
            Case Else
                Console.WriteLine("unknown command: " & sLine)
                Return
        End Select
        Console.WriteLine("IsDone: " & mobjService.IsDone & "; registered for: " & String.Join(", ", mobjListeners.Views(mobjService).Select(AddressOf WindowName)))
    End Sub

    Private Function WindowName(ByVal objWindow As Object) As String
        If objWindow Is Nothing Then Return "all views"
        Dim nIndex As Integer = mobjGeoApp.Windows.mobjItems.IndexOf(objWindow) + 1
        Return If(nIndex = 0, "a closed window", "window " & nIndex)
    End Function
End Module
