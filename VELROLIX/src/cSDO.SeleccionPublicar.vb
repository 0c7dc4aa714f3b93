' Writes the value passed in into the "Publicar" field of every selected feature in a fixed set of
' SDO layers, storing each feature as it goes. While walking the hydrant selection it collects
' each hydrant's "tag_Obra" code. It then scans every feature of the Terciarias_SDO and
' Tomas_Lin_SDO layers and marks those whose "explotacio" code starts with one of those tags.
' Option Compare Text makes the layer-name checks and the tag matching case-insensitive.
Option Compare Text

Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.SystemUI

Imports System.Math
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop


Imports System.Windows.Forms

Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq


Imports RestSharp
Imports System.Data.SqlClient

Partial Public Class cSDO

    ''' <summary>
    ''' sValor is written as-is into each touched feature's "Publicar" field, so all edited features
    ''' end up with the same value.
    ''' </summary>
    Public Sub UpdateSelectedFeaturesPublicar(ByVal sValor As String)
        ' Layers are handled in this order; the hydrant pass runs first and feeds the tag list
        ' used for the linear layers.
        Dim lista = New List(Of String)
        lista.Add("Hidrantes_SDO")
        lista.Add("MovTerras_SDO")
        lista.Add("Terciarias_SDO")
        lista.Add("TramosTuberias_SDO")
        lista.Add("Estaciones_SDO")
        lista.Add("Parcelas_SDO")
        lista.Add("TerciariasPPIs_SDO")

        Try
            For Each elemento As String In lista
                Dim tagObra As String
                Dim Cursor As IFeatureCursor = Nothing
                Dim flayer As IFeatureLayer = MODGIS_F.GetFlayer(elemento)
                Dim flsel As IFeatureSelection = flayer
                Dim selection As ISelectionSet = flsel.SelectionSet

                ' A Nothing filter returns every selected feature of the layer; an empty selection
                ' simply yields no features.
                selection.Search(Nothing, False, Cursor)

                Dim Feature As IFeature = Cursor.NextFeature
                Dim diccIDRamal As New Dictionary(Of Integer, List(Of Double))

                ' This holds only hydrant tags and is rebuilt for each layer, so only the hydrant
                ' pass can propagate to linear features.
                Dim CoorObras As New List(Of String)

                While Not Feature Is Nothing
                    If elemento = "Hidrantes_SDO" Then
                        tagObra = Feature.Value(Feature.Fields.FindField("tag_Obra"))
                        CoorObras.Add(tagObra)
                    End If
                    If elemento = "Hidrantes_SDO" Or elemento = "TramosTuberias_SDO" Then
                        Dim idRamal As Integer = Feature.Value(Feature.Fields.FindField("IDRamal"))
                        Dim pk As Double = Feature.Value(Feature.Fields.FindField("pk"))
                        If diccIDRamal.ContainsKey(idRamal) Then
                            Dim listaExistent As List(Of Double) = diccIDRamal(idRamal)
                            listaExistent.Add(pk)
                        Else
                            Dim item = New List(Of Double)
                            item.Add(pk)
                            diccIDRamal.Add(idRamal, item)
                        End If
                    End If
                    ' FindField returns -1 when a layer lacks "Publicar", which makes this
                    ' assignment throw and end the whole run.
                    Feature.Value(Feature.Fields.FindField("Publicar")) = sValor

                    Feature.Store()

                    Feature = Cursor.NextFeature
                End While

                ' The cursor is released before the variable is reused for the linear-layer
                ' searches below.
                If Cursor IsNot Nothing Then
                    If Marshal.IsComObject(Cursor) Then Marshal.FinalReleaseComObject(Cursor)
                End If

                If elemento = "Hidrantes_SDO" Or elemento = "TramosTuberias_SDO" Then
                    Dim listaupdateLineales = New List(Of String)
                    If elemento = "Hidrantes_SDO" Then
                        listaupdateLineales.Add("Terciarias_SDO")
                        listaupdateLineales.Add("Tomas_Lin_SDO")

                        For Each item In listaupdateLineales
                            flayer = MODGIS_F.GetFlayer(item)
                            ' This searches the whole feature class, not the selection, so
                            ' unselected linear features can be marked too.
                            Cursor = flayer.FeatureClass.Search(Nothing, False)
                            Feature = Cursor.NextFeature
                            While Not Feature Is Nothing

                                ' The first seven characters are the comparison key; for example,
                                ' "ABC1234-05" gives "ABC1234", which matches a hydrant tagged
                                ' "abc1234".
                                tagObra = Left(Feature.Value(Feature.Fields.FindField("explotacio")), 7)
                                If CoorObras.Exists(Function(obra) obra = tagObra) Then
                                    Feature.Value(Feature.Fields.FindField("Publicar")) = sValor
                                    Feature.Store()
                                End If

                                Feature = Cursor.NextFeature
                            End While
                            If Cursor IsNot Nothing Then
                                If Marshal.IsComObject(Cursor) Then Marshal.FinalReleaseComObject(Cursor)
                            End If
                        Next
                    ElseIf elemento = "TramosTuberias_SDO" Then

                    ElseIf elemento = "Parcelas_SDO" Then

                    End If
                End If

            Next
        Catch ex As Exception
            ' Any exception stops the remaining layers, but features already stored keep their new
            ' value.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub

End Class
