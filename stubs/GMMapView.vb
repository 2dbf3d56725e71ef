Option Explicit On

' Stands in for GeoMedia's map view control (Intergraph.GeoMedia.MapviewLib). GeoMedia is not
' rebuilt; this view draws nothing and only reports presses and releases.
Namespace Intergraph.GeoMedia.MapviewLib

    ''' <summary>
    ''' The view shown in a map window. Each press and release in it reaches every event control
    ''' that attached it with AddMapView, until RemoveMapView.
    ''' </summary>
    Public Class GMMapView
        Inherits Panel

        Friend ReadOnly mobjEventControls As New ArrayList

        ''' <summary>
        ''' Passes on a press with the codes that the host hands it: button 1 left, 2 right, 4
        ''' middle; key 1 Shift, 2 Ctrl, 4 Alt. A test presses through it without a real keyboard.
        ''' </summary>
        Public Sub Press(ByVal nButton As Short, ByVal nKey As Short)
            For Each objControl As AxIntergraph.GeoMedia.GMEventControlLib.AxEventControl In mobjEventControls.ToArray()
                objControl.RaiseMouseDown(nButton, nKey)
            Next
        End Sub

        Public Sub Release(ByVal nButton As Short, ByVal nKey As Short)
            For Each objControl As AxIntergraph.GeoMedia.GMEventControlLib.AxEventControl In mobjEventControls.ToArray()
                objControl.RaiseMouseUp(nButton, nKey)
            Next
        End Sub

        ' MouseButtons holds Left, Right and Middle as 1, 2 and 4 shifted by 20 bits, and Keys holds
        ' Shift, Control and Alt as 1, 2 and 4 shifted by 16, so the shifts give the host's codes.
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Press(CShort(CInt(e.Button) >> 20), CShort(CInt(ModifierKeys) >> 16))
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            Release(CShort(CInt(e.Button) >> 20), CShort(CInt(ModifierKeys) >> 16))
            MyBase.OnMouseUp(e)
        End Sub
    End Class

End Namespace
