' Holds the application reference shared by PanService and its form.
Option Explicit On

Module modPanService
    ''' <summary>
    ''' Assigned in PanService.Initialize and released in PanService.Terminate.
    ''' </summary>
    Friend gobjGeoApp As Intergraph.GeoMedia.GeoMedia.Application

End Module
