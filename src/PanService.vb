Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' The host creates this class through COM by this ProgId, so renaming it breaks registration.
''' </summary>
<ProgId("GMJump.PanService")> _
Public Class PanService
    Private mobjGeoViewListeners As Intergraph.GeoMedia.PCmdMgr.GMViewListeners
    '}*******************************************************************************
    '  Module: PanService.cls
    '  ClassName: PanService
    '  Generated: 03-Oct-2012
    '  Purpose: To provide "Pan" Feature for Pan Command
    '*******************************************************************************}
    '{NO_CODE}
    '{DECL}
    Private mbImDone As Boolean
    ''' <summary>
    ''' Map windows attached to the event control. When RemoveView empties this list, the service
    ''' reports done, so the next Activate scans the windows again.
    ''' </summary>
    Dim MyMapWindows As New ArrayList
    Dim MyEventServerObject As Object '' Holds an IUnknown pointer as object

    ''' <summary>
    ''' Holds the event control that receives the mouse events. It must live as long as the service
    ''' and is closed in Terminate.
    ''' </summary>
    Private frmPanService As New frmPanService

    ' Following are required interface methods/properties
    ' for a service.
    '

    ' Define a property indicating we are done.
    Public ReadOnly Property IsDone() As Boolean
        Get
            ' Write your code to return if we are done (if we
            ' want our own Enable() function to always get
            ' calles to these interface methods).
            '
            IsDone = mbImDone
        End Get
    End Property
    '{END_DECL}

    ' The following property and methods are accessed by the
    ' framework when first starting the service
    '
    Public Sub Initialize( _
    ByVal objApplication As Object, _
    ByVal objViewListeners As Object)
        '{BODY_Initialize}
        gobjGeoApp = DirectCast(objApplication, Intergraph.GeoMedia.GeoMedia.Application)
        mobjGeoViewListeners = DirectCast(objViewListeners, Intergraph.GeoMedia.PCmdMgr.GMViewListeners)
        ' Terminate removes this same Nothing registration, so the two calls must stay paired.
        mobjGeoViewListeners.Add(Nothing, Me)
        ' This call is late-bound on Object. The event server is passed to every AddMapView and
        ' released in Terminate.
        MyEventServerObject = objApplication.CreateService("GeoMedia.EventServer")

        ' Starting as done makes the first Activate take the full attach path.
        mbImDone = True        ' Done with input
        '{END_BODY_Initialize}
    End Sub

    Public Sub Activate()
        '{BODY_Activate}
        Dim bDoneWasTrue As Boolean
        ' True means nothing is attached: this is the first run, or Deactivate ran, or the last
        ' window closed. Windows are then enumerated afresh; otherwise the cached list only needs
        ' its listeners added again.
        bDoneWasTrue = mbImDone
        mbImDone = False
        ' Get the current Window object
        Dim objGeoAppWindows As Intergraph.GeoMedia.GeoMedia.Windows = Nothing 'MapWindow Collection
        Dim theMapView As Intergraph.GeoMedia.MapviewLib.GMMapView = Nothing
        Dim nWindowIndex As Integer

        Try
            If bDoneWasTrue Then        ' Set all map window listeners now..
                objGeoAppWindows = gobjGeoApp.Windows  'GeoMedia  Application Object
                ' Attach to all view windows.
                With objGeoAppWindows
                    ' The host Windows collection is 1-based.
                    For nWindowIndex = 1 To (.Count)
                        ' Only map windows have a MapView; other window types are skipped.
                        If .Item(nWindowIndex).Type = "MapWindow" Then
                            mobjGeoViewListeners.Add(.Item(nWindowIndex), Me)
                            theMapView = .Item(nWindowIndex).MapView
                            Me.frmPanService.EventControl1.AddMapView(theMapView, MyEventServerObject)
                            MyMapWindows.Add(.Item(nWindowIndex))
                        End If
                    Next
                End With
            Else    ' turn them back on
                ' The ArrayList is 0-based, unlike the host Windows collection.
                For nWindowIndex = 0 To MyMapWindows.Count - 1
                    mobjGeoViewListeners.Add(MyMapWindows(nWindowIndex), Me)
                Next nWindowIndex
            End If
        Catch
        Finally
            ' Releases the runtime wrappers taken here; the windows themselves stay referenced in
            ' MyMapWindows.
            If Not (objGeoAppWindows Is Nothing) Then Runtime.InteropServices.Marshal.ReleaseComObject(objGeoAppWindows)
            If Not (theMapView Is Nothing) Then Runtime.InteropServices.Marshal.ReleaseComObject(theMapView)
        End Try
        '{END_BODY_Activate}
    End Sub

    Public Function CanDeactivate( _
    ByVal objViewWindow As Object) As Boolean
        ' Releases the wrapper passed in. Returning True always allows deactivation.
        Runtime.InteropServices.Marshal.ReleaseComObject(objViewWindow)
        '{BODY_CanDeactivate}

        CanDeactivate = True
        '{END_BODY_CanDeactivate}
    End Function

    Public Function CanEnable() As Boolean
        '{BODY_CanEnable}
        CanEnable = True
        '{END_BODY_CanEnable}
    End Function

    Public Function CanActivate() As Boolean
        '{BODY_CanActivate}
        'Return True if you want this command to be active
        'for every window
        CanActivate = True
        '{END_BODY_CanActivate}
    End Function

    Public Sub Deactivate()
        '{BODY_Deactivate}

        Dim lngWindowIndex As Long
        Try
            ' Walks backwards because RemoveView takes each entry out of MyMapWindows; a forward
            ' walk would skip items.
            For lngWindowIndex = MyMapWindows.Count - 1 To 0 Step -1
                RemoveView(MyMapWindows(lngWindowIndex))
            Next
        Catch

        Finally
        End Try

        ' Marks done so the next Activate enumerates the windows again.
        mbImDone = True
        ' Forces released COM wrappers to be finalized before the host continues.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        '{END_BODY_Deactivate}
    End Sub


    ' The following methods LISTEN to the view that
    ' this service is listening to.
    '
    Public Sub AddView(ByVal objViewWindow As Object)
        '{BODY_AddView}
        Dim theMapView As Intergraph.GeoMedia.MapviewLib.GMMapView = Nothing
        Try
            ' The window is recorded first, so Deactivate can still detach it if a later step
            ' throws.
            MyMapWindows.Add(objViewWindow)
            mobjGeoViewListeners.Add(objViewWindow, Me)
            theMapView = objViewWindow.MapView
            Me.frmPanService.EventControl1.AddMapView(objViewWindow.MapView, MyEventServerObject)
        Catch

        Finally
            ' The window itself is not released: MyMapWindows keeps it for RemoveView.
            If Not (theMapView Is Nothing) Then Runtime.InteropServices.Marshal.ReleaseComObject(theMapView)
        End Try
        '{END_BODY_AddView}
    End Sub

    Public Sub RemoveView(ByVal objViewWindow As Object)
        '{BODY_RemoveView}
        Dim theMapView As Intergraph.GeoMedia.MapviewLib.GMMapView = Nothing
        ' Removed before any COM call, so the list stays accurate even if the calls below fail.
        MyMapWindows.Remove(objViewWindow)

        Try
            theMapView = objViewWindow.MapView
            mobjGeoViewListeners.Remove(objViewWindow, Me)
            Me.frmPanService.EventControl1.RemoveMapView(theMapView)
            If MyMapWindows.Count = 0 Then mbImDone = True

        Catch

        Finally
            If Not (objViewWindow Is Nothing) Then Runtime.InteropServices.Marshal.ReleaseComObject(objViewWindow)
            If Not (theMapView Is Nothing) Then Runtime.InteropServices.Marshal.ReleaseComObject(theMapView)
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try


        Try
            If MyMapWindows.Count = 0 Then mbImDone = True
        Catch ex As Exception
        End Try

        Try
            ' Repeats the release until the count it returns reaches zero; errors are ignored.
            Do
            Loop While Runtime.InteropServices.Marshal.ReleaseComObject(objViewWindow) > 0
        Catch ex As Exception
        End Try

        '{END_BODY_RemoveView}
    End Sub

    ''' <summary>
    ''' Stops mouse events for one window without unregistering it; RestoreEvents adds it back.
    ''' </summary>
    Public Sub IgnoreEvents(ByVal objViewWindow As Object)
        '{BODY_IgnoreEvents}
        Dim theMapView As Intergraph.GeoMedia.MapviewLib.GMMapView = Nothing
        Try
            theMapView = objViewWindow.MapView
            Me.frmPanService.EventControl1.RemoveMapView(objViewWindow.MapView)
        Catch

        Finally
            If Not (theMapView Is Nothing) Then Runtime.InteropServices.Marshal.ReleaseComObject(theMapView)
            If Not (objViewWindow Is Nothing) Then Runtime.InteropServices.Marshal.ReleaseComObject(objViewWindow)
        End Try
        '{END_BODY_IgnoreEvents}
    End Sub

    Public Sub RestoreEvents(ByVal objViewWindow As Object)
        '{BODY_RestoreEvents}
        Dim theMapView As Intergraph.GeoMedia.MapviewLib.GMMapView = Nothing
        Try
            theMapView = objViewWindow.MapView
            Me.frmPanService.EventControl1.AddMapView(theMapView, MyEventServerObject)
        Catch

        Finally
            If Not (theMapView Is Nothing) Then Runtime.InteropServices.Marshal.ReleaseComObject(theMapView)
            If Not (objViewWindow Is Nothing) Then Runtime.InteropServices.Marshal.ReleaseComObject(objViewWindow)
        End Try
        '{END_BODY_RestoreEvents}
    End Sub

    Public Sub Terminate()
        '{BODY_Terminate}
        If Not gobjGeoApp Is Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(gobjGeoApp)
        End If
        mobjGeoViewListeners.Remove(Nothing, Me)
        If Not MyEventServerObject Is Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(MyEventServerObject)
        End If

        ' Must run before mobjGeoViewListeners is released, because RemoveView still calls into
        ' it.
        If MyMapWindows.Count <> 0 Then
            Deactivate()
        End If
        If Not mobjGeoViewListeners Is Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(mobjGeoViewListeners)
        End If
        ' Comes after all map views are removed from the event control on this form.
        Me.frmPanService.Close()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        '{END_BODY_Terminate}
    End Sub

    Public Function Help() As Boolean
        '{BODY_Help}
        Help = False
        '{END_BODY_Help}
    End Function

    Public Sub NotifyStartModal()
        '{BODY_NotifyStartModal}
        'Put optional code here
        '{END_BODY_NotifyStartModal}
    End Sub

    Public Sub NotifyEndModal()
        '{BODY_NotifyEndModal}
        'Put optional code here
        '{END_BODY_NotifyEndModal}
    End Sub

End Class
