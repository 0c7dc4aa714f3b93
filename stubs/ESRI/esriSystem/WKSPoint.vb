' Stand-in for the host object library's esriSystem WKSPoint structure (a plain x/y pair).
Namespace ESRI.ArcGIS.esriSystem

    Public Structure WKSPoint
        Public X As Double
        Public Y As Double
    End Structure

End Namespace
