Option Explicit On

''' <summary>
''' One test a job of PanService, created by its ProgId and joined to the stand-in GeoMedia as the
''' example joins it, so that each fails when the line its job rests on breaks.
''' </summary>
Public Class PanServiceTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with its own application, no
    ''' windows and an empty register.
    ''' </summary>
    Private ReadOnly mobjGeoApp As New Application
    Private ReadOnly mobjListeners As New Intergraph.GeoMedia.PCmdMgr.GMViewListeners

    ''' <summary>
    ''' Opens windows of the given types, then creates and initializes the service as GeoMedia does.
    ''' </summary>
    Private Function StartService(ByVal ParamArray sTypes() As String) As Object
        ' Windows opened here exist before Initialize, so the service can only find them by
        ' scanning the application's Windows, not through AddView.
        For Each sType As String In sTypes
            mobjGeoApp.OpenWindow(sType)
        Next
        ' Assigning to the function name sets the return value; the late-bound Object lets the
        ' test call the service's members without referencing its type.
        StartService = CreateObject("GMJump.PanService")
        StartService.Initialize(mobjGeoApp, mobjListeners)
    End Function

    ''' <summary>
    ''' Presses in the window's view with the host's codes, Alt and left unless told otherwise, and
    ''' tells whether the pan command reached the main window.
    ''' </summary>
    Private Function PostsPan(ByVal objWindow As MapWindow, Optional ByVal nKey As Short = 4, Optional ByVal nButton As Short = 1) As Boolean
        ' Clearing first means a WM_COMMAND left from an earlier press cannot make this one pass.
        mobjGeoApp.MainWindow.Commands.Clear()
        ' Reading the Friend field rather than MapView takes no reference and skips the separation
        ' check, so the test's own presses leave the counts unchanged.
        objWindow.mobjMapView.Press(nButton, nKey)
        ' PostMessage only queues the message through BeginInvoke, so DoEvents is needed to
        ' deliver it before Commands is read.
        System.Windows.Forms.Application.DoEvents()
        ' Contains checks only that 40057 was received, not that it was the only command.
        Return mobjGeoApp.MainWindow.Commands.Contains(40057)
    End Function

    <Fact>
    Public Sub InitializeRegistersForAllViewsAndStartsDone()
        Dim objService As Object = StartService()
        ' Views lists the all-views registration as Nothing, so this checks one registration for
        ' all views and none for a window.
        Assert.Equal(New Object() {Nothing}, mobjListeners.Views(objService))
        Assert.True(objService.IsDone)
    End Sub

    <Fact>
    Public Sub ActivateAttachesEveryMapWindowAndLaterOnlyReaddsTheCachedOnes()
        ' Windows 1 and 3 are map windows and 2 is a data window, so only 1 and 3 should be
        ' attached.
        Dim objService As Object = StartService("MapWindow", "DataWindow", "MapWindow")
        Dim objWindows As Windows = mobjGeoApp.Windows
        objService.Activate()
        Assert.False(objService.IsDone)
        ' Assert.Equal compares in order: the all-views entry first, then the windows in the order
        ' they were opened.
        Assert.Equal(New Object() {Nothing, objWindows(1), objWindows(3)}, mobjListeners.Views(objService))
        ' And, unlike AndAlso, runs both presses even when the first fails.
        Assert.True(PostsPan(objWindows(1)) And PostsPan(objWindows(3)))

        ' Dropping window 1 from the register behind the service's back, and opening window 4
        ' without AddView, shows that the second Activate re-adds only windows it already knew and
        ' does not scan again.
        mobjListeners.Remove(objWindows(1), objService)
        Dim objOpened As MapWindow = mobjGeoApp.OpenWindow("MapWindow")
        objService.Activate()
        Assert.Contains(objWindows(1), mobjListeners.Views(objService))
        Assert.DoesNotContain(objOpened, mobjListeners.Views(objService))
        Assert.False(PostsPan(objOpened))
    End Sub

    <Fact>
    Public Sub OnlyAltWithTheLeftButtonPostsThePanCommand()
        Dim objService As Object = StartService("MapWindow")
        objService.Activate()
        Assert.True(PostsPan(mobjGeoApp.Windows(1)))
        Assert.False(PostsPan(mobjGeoApp.Windows(1), nKey:=0))
        Assert.False(PostsPan(mobjGeoApp.Windows(1), nButton:=2))
    End Sub

    <Fact>
    Public Sub AddViewAttachesAndRemovingTheLastViewMakesDone()
        Dim objService As Object = StartService("MapWindow")
        objService.Activate()
        Dim objOpened As MapWindow = mobjGeoApp.OpenWindow("MapWindow")
        objService.AddView(objOpened)
        Assert.Contains(objOpened, mobjListeners.Views(objService))
        Assert.True(PostsPan(objOpened))

        objService.RemoveView(objOpened)
        Assert.DoesNotContain(objOpened, mobjListeners.Views(objService))
        Assert.False(PostsPan(objOpened))
        Assert.False(objService.IsDone)
        objService.RemoveView(mobjGeoApp.Windows(1))
        Assert.True(objService.IsDone)
    End Sub

    <Fact>
    Public Sub IgnoreEventsStopsPressesUntilRestoreEvents()
        Dim objService As Object = StartService("MapWindow")
        objService.Activate()
        objService.IgnoreEvents(mobjGeoApp.Windows(1))
        Assert.False(PostsPan(mobjGeoApp.Windows(1)))
        objService.RestoreEvents(mobjGeoApp.Windows(1))
        Assert.True(PostsPan(mobjGeoApp.Windows(1)))
    End Sub

    <Fact>
    Public Sub DeactivateDetachesAllAndTheNextActivateScansTheWindowsAgain()
        ' With only a data window, the first Activate attaches nothing; the two map windows opened
        ' after Deactivate are attached only if the next Activate scans the windows again.
        Dim objService As Object = StartService("DataWindow")
        objService.Activate()
        objService.Deactivate()
        Assert.True(objService.IsDone)
        Dim objFirst As MapWindow = mobjGeoApp.OpenWindow("MapWindow")
        Dim objSecond As MapWindow = mobjGeoApp.OpenWindow("MapWindow")
        objService.Activate()
        Assert.True(PostsPan(objFirst) And PostsPan(objSecond))
        Dim objOpened As MapWindow = mobjGeoApp.OpenWindow("MapWindow")
        objService.AddView(objOpened)

        objService.Deactivate()
        Assert.Equal(New Object() {Nothing}, mobjListeners.Views(objService))
        Assert.True(objService.IsDone)
        ' Or runs all three presses, so every window is checked.
        Assert.False(PostsPan(objFirst) Or PostsPan(objSecond) Or PostsPan(objOpened))
    End Sub

    <Fact>
    Public Sub TerminateRemovesEveryRegistration()
        Dim objService As Object = StartService("MapWindow")
        objService.Activate()
        objService.Terminate()
        ' Unlike Deactivate, which keeps the all-views entry, Terminate leaves nothing registered.
        Assert.Empty(mobjListeners.Views(objService))
    End Sub

    <Fact>
    Public Sub QueriesAllowEverythingAndOfferNoHelp()
        Dim objService As Object = StartService("MapWindow")
        Assert.True(objService.CanActivate())
        Assert.True(objService.CanEnable())
        Assert.True(objService.CanDeactivate(mobjGeoApp.Windows(1)))
        Assert.False(objService.Help())
    End Sub
End Class
