Option Explicit On

' Stands in for the view listeners of GeoMedia's command manager (Intergraph.GeoMedia.PCmdMgr).
' GeoMedia is not rebuilt; this is only the register that the host consults.
Namespace Intergraph.GeoMedia.PCmdMgr

    ''' <summary>
    ''' Registers which service listens to which window; a window of Nothing means all views. The
    ''' host announces a new window to the services registered for all views, and calls a window's
    ''' own listeners for the rest.
    ''' </summary>
    Public Class GMViewListeners
        Private ReadOnly mobjPairs As New List(Of Tuple(Of Object, Object))

        ''' <summary>
        ''' Adds the pair unless it is there already, so that it is kept once.
        ''' </summary>
        Public Sub Add(ByVal objWindow As Object, ByVal objService As Object)
            If Not mobjPairs.Contains(Tuple.Create(objWindow, objService)) Then mobjPairs.Add(Tuple.Create(objWindow, objService))
        End Sub

        Public Sub Remove(ByVal objWindow As Object, ByVal objService As Object)
            mobjPairs.Remove(Tuple.Create(objWindow, objService))
        End Sub

        ''' <summary>
        ''' The services registered for the window, or for all views when it is Nothing.
        ''' </summary>
        Public Function Listeners(ByVal objWindow As Object) As List(Of Object)
            Return mobjPairs.Where(Function(objPair) objPair.Item1 Is objWindow).Select(Function(objPair) objPair.Item2).ToList()
        End Function

        ''' <summary>
        ''' The windows the service is registered for, Nothing standing for all views.
        ''' </summary>
        Public Function Views(ByVal objService As Object) As List(Of Object)
            Return mobjPairs.Where(Function(objPair) objPair.Item2 Is objService).Select(Function(objPair) objPair.Item1).ToList()
        End Function
    End Class

End Namespace
