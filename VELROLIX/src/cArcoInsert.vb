' Plain data holder pairing an ArcObjects polyline with three numeric fields and a string.
Imports ESRI.ArcGIS.Geometry

Public Class cArcoInsert
    Public Property PLine As IPolyline2
    Public Property INini As Long
    Public Property NFin As Long
    Public Property IDArc As Long
    Public Property Red As String
End Class
