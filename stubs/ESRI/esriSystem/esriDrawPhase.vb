' Stand-in for the host library's draw phases (ESRI.ArcGIS.esriSystem.esriDrawPhase), named by the active view's
' AfterItemDraw event.
Namespace ESRI.ArcGIS.esriSystem

    <Flags>
    Public Enum esriDrawPhase
        esriDPGeography = 1
        esriDPAnnotation = 2
        esriDPSelection = 4
    End Enum

End Namespace
