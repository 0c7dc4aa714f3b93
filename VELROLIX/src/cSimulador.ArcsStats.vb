' Builds per-arc velocity statistics for a simulation set, optionally limited to one series.
' Merged arc results with positive flow are grouped by arc ID to get each arc's average and
' maximum velocity, and the first record of each group supplies the arc's label.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Management
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports stdole
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.Editor
Imports Microsoft.Office.Interop
Imports ESRI.ArcGIS.DataSourcesGDB
Imports System.Data.Common
Imports ESRI.ArcGIS.esriEditEventSystem
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class cSimulador

    Partial Public Class cSimulationsSet

        ''' <summary>
        ''' aSerieID is passed straight to GetMergedArcsResults to choose which results are merged.
        ''' </summary>
        Public Function GetArcsStats(Optional ByVal aSerieID As String = Nothing) As List(Of cSimulador.clsArcStats)
            'Obtener resultados mergeados por arco:
            Dim oMergedArcsResults As List(Of cSimulador.clsArcResults) = Me.GetMergedArcsResults(aSerieID)
            Dim oListaArcsStats As New List(Of cSimulador.clsArcStats)
            ' The Key field makes groups compare by IDArc alone. For example, arc 7 with
            ' velocities 10 and 20 plus a zero-flow record gives an average of 15 and a maximum of
            ' 20.
            Dim oMyGroupedArcs As Object = oMergedArcsResults.FindAll(Function(x) x.ArcFlow > 0) _
                        .GroupBy(Function(g) New With {Key .IDArc = g.oArc.IDArc}) _
                        .Select(Function(group) New With {
                            .IDArc = group.Key.IDArc,
                            .AvgVel = group.Average(Function(a) a.ArcVelocity),
                            .MaxVel = group.Max(Function(b) b.ArcVelocity),
                            .oArco = group.FirstOrDefault()
                        })

            ' The query is held As Object, so item members are resolved at run time.
            For Each item In oMyGroupedArcs
                Dim oNewArcStat As New cSimulador.clsArcStats
                If item.oArco IsNot Nothing Then
                    ' An arc with a blank label is shown by its ID, so arc 7 becomes "(7)".
                    If item.oArco.oArc.sLabel = "" Then
                        oNewArcStat.sLabel = "(" & item.oArco.oArc.IDArc & ")"
                    Else
                        oNewArcStat.sLabel = item.oArco.oArc.sLabel
                    End If
                End If
                oNewArcStat.IDArc = item.IDArc
                ' Math.Round rounds midpoints to even by default, so 12.25 becomes 12.2.
                oNewArcStat.maxVel = Math.Round(item.MaxVel, 1)
                oNewArcStat.avgVel = Math.Round(item.AvgVel, 1)
                ' The median is not computed here and is set to -1.
                oNewArcStat.medianVel = -1
                oListaArcsStats.Add(oNewArcStat)
            Next
            ' Arcs with no positive-flow result are left out.
            Return oListaArcsStats
        End Function

    End Class

End Class
