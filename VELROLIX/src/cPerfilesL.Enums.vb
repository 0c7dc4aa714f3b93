' Declares, inside the partial class cPerfilesL, an enumeration of five named integer codes
' numbered 0 through 4.
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Microsoft.Office.Interop.Access.Dao
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.DataSourcesFile
Partial Public Class cPerfilesL
    ''' <summary>
    ''' Each member has an explicit value, so its number stays fixed even if the members are
    ''' reordered.
    ''' </summary>
    Public Enum AVProperty
        Z = 0
        PiezoDinamica = 1
        PiezoEstatica = 2
        Zuser = 3
        PiezoSubEstatica = 4
    End Enum
End Class
