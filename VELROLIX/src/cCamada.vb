' Holds the data of one layer as plain auto-implemented properties with no logic of its own,
' combining an ArcGIS geometry, a point outline, elevations and widths, and excavation and fill
' totals.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports System.Drawing

Public Class cCamada

    Public Property Hpoints() As PointF()
    Public Property H() As Double
    Public Property ZMin() As Double
    Public Property Zmax() As Double
    Public Property LBase() As Double
    Public Property Ltopo() As Double
    Public Property Nom() As String
    Public Property pGeometry() As IGeometry
    ''' <summary>
    ''' Starts at -1 until a value is assigned.
    ''' </summary>
    Public Property index() As Integer = -1
    ''' <summary>
    ''' The surface and volume totals start at zero, so unassigned ones read as 0.
    ''' </summary>
    Public Property SExcavacion() As Double = 0
    Public Property SRelleno() As Double = 0
    Public Property VolRelleno() As Double = 0
    Public Property VolExcavacion() As Double = 0
    Public Property IDMaterial() As String
    Public Property PendentSuperiorCamada() As Double
    Public Property VolExcavacionOrigen() As Double = 0
    Public Property VolRellenoOrigen() As Double = 0
    ''' <summary>
    ''' Defaults to 1 rather than 0.
    ''' </summary>
    Public Property computaV() As Int16 = 1
End Class
