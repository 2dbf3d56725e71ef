Option Explicit On

' Stands in for GeoMedia's imported event control (AxIntergraph.GeoMedia.GMEventControlLib) and its
' event arguments. GeoMedia is not rebuilt; this control only hands on the views' mouse codes.
Namespace AxIntergraph.GeoMedia.GMEventControlLib

    ''' <summary>
    ''' Raises MouseDownEvent and MouseUpEvent for the map views attached to it. It derives from
    ''' AxHost, as an imported ActiveX control does; on Mono that works while its form is not shown.
    ''' </summary>
    Public Class AxEventControl
        Inherits AxHost

        Public Event MouseDownEvent(ByVal sender As Object, ByVal e As _DGMEventControlEvents_MouseDownEvent)
        Public Event MouseUpEvent(ByVal sender As Object, ByVal e As _DGMEventControlEvents_MouseUpEvent)

        Public Sub New()
            MyBase.New("6d1a5c3e-0b7f-4c41-9a52-3f0e8b2d7c94")
        End Sub

        ''' <summary>
        ''' Attaches a view once. The event server is the host's; the stand-in view reports to this
        ''' control itself, so the server is not used.
        ''' </summary>
        Public Sub AddMapView(ByVal objMapView As Intergraph.GeoMedia.MapviewLib.GMMapView, ByVal objEventServer As Object)
            If Not objMapView.mobjEventControls.Contains(Me) Then objMapView.mobjEventControls.Add(Me)
        End Sub

        Public Sub RemoveMapView(ByVal objMapView As Intergraph.GeoMedia.MapviewLib.GMMapView)
            objMapView.mobjEventControls.Remove(Me)
        End Sub

        Friend Sub RaiseMouseDown(ByVal nButton As Short, ByVal nKey As Short)
            RaiseEvent MouseDownEvent(Me, New _DGMEventControlEvents_MouseDownEvent With {.button = nButton, .key = nKey})
        End Sub

        Friend Sub RaiseMouseUp(ByVal nButton As Short, ByVal nKey As Short)
            RaiseEvent MouseUpEvent(Me, New _DGMEventControlEvents_MouseUpEvent With {.button = nButton, .key = nKey})
        End Sub
    End Class

    Public Class _DGMEventControlEvents_MouseDownEvent
        Public button As Short
        Public key As Short
    End Class

    Public Class _DGMEventControlEvents_MouseUpEvent
        Public button As Short
        Public key As Short
    End Class

End Namespace
