''' <summary>
''' Holds one curve with its start, end and central points, and an integer ID that defaults to -1
''' until set.
''' </summary>
Public Class cAcuerdos
    Public Property Curve As ESRI.ArcGIS.Geometry.ICurve
    Public Property ID As Integer = -1
    Public Property oFromPoint As ESRI.ArcGIS.Geometry.IPoint
    Public Property oToPoint As ESRI.ArcGIS.Geometry.IPoint
    Public Property oCentralPoint As ESRI.ArcGIS.Geometry.IPoint
End Class
