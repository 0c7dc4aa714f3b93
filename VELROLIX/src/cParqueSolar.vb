' Maps features of a "ParqueSolar" feature class to and from in-memory objects that hold a polygon
' and photovoltaic and pumping parameters. An instance built with a geodatabase path acts as the
' gateway. GetListOfParquesSolares reads matching features into new instances, SaveParqueSolar
' inserts the current instance as a new feature, and DeleteParqueSolar removes one feature by
' OBJECTID. All three open the class through g_oGlobalsArcGis using sGeoPath, so that path must be
' set before any call. Errors are shown in message boxes instead of being thrown to the caller.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display
Imports System.Data.SqlClient
Imports System.Web.Services.Protocols
Imports System.Windows.Forms.Application
Imports System.Web
Imports System.Xml.XPath
Imports ESRI.ArcGIS.SystemUI


Public Class cParqueSolar
    ''' <summary>
    ''' Filled from the feature's ShapeCopy when read, and written back as the buffer's Shape when
    ''' saved.
    ''' </summary>
    Public Property MatrizGeometry As IGeometry
    ''' <summary>
    ''' Filled on read but never written by SaveParqueSolar, because the geodatabase assigns a new
    ''' OBJECTID on every insert.
    ''' </summary>
    Public Property OBJECTID As Long
    Public Property lat As Double
    Public Property lon As Double
    Public Property peakpowerPlaca As Double
    Public Property loss As Double
    ''' <summary>
    ''' Persisted in the "angle" column, while azimuth below is persisted in "aspect", so property
    ''' and column names differ.
    ''' </summary>
    Public Property inclinacion As Double
    Public Property azimuth As Double
    Public Property getOptimalAngles As Boolean
    ''' <summary>
    ''' Persisted in the "NumPlacas" column.
    ''' </summary>
    Public Property NumPlacasTotalParque As Integer
    Public Property peakpowerTotal As Double
    Public Property HMano As Double
    Public Property bUsaQMes As Boolean
    Public Property EFMotor As Double
    Public Property QMax As Double
    Public Property ratio As Double
    ''' <summary>
    ''' Instances created by GetListOfParquesSolares use the parameterless constructor and leave
    ''' this empty, so it must be assigned before Save or Delete is called on them.
    ''' </summary>
    Public Property sGeoPath As String
    ''' <summary>
    ''' This property and the ones after it are neither read nor written by the persistence methods
    ''' here and exist only in memory.
    ''' </summary>
    Public Property NumPlacasCadena As Double
    Public Property NumCadenas As Double
    Public Property EntrePlacas As Double
    Public Property EntreCadenas As Double
    Public Property Entrepasillo As Double
    Public Property NumMatriz As Double
    Public Property HPlaca As Double
    Public Property LPlaca As Double
    Public Property HPlacaPlanta As Double
    Public Property LTot As Double
    Public Property HTot As Double
    Public Property studyNode As cNodos

    Public Sub New(ByVal aGeoPath As String)
        sGeoPath = aGeoPath
    End Sub

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Returns Nothing, not an empty list, when any error occurs, so callers must check for
    ''' Nothing. An empty sRed returns every feature.
    ''' </summary>
    Public Function GetListOfParquesSolares(Optional sRed As String = "") As List(Of cParqueSolar)
        Dim oParSolar As cParqueSolar
        Dim oListParSolar As New List(Of cParqueSolar)

        Try
            Dim pQueryfilter As IQueryFilter = New QueryFilterClass
            If sRed = "" Then
                pQueryfilter.WhereClause = ""
            Else
                ' Single quotes are doubled to keep the SQL literal intact, for example A'B
                ' becomes RED = 'A''B'.
                pQueryfilter.WhereClause = "RED = '" & sRed.Replace("'", "''") & "'"
            End If

            Dim oFeatCursor As IFeatureCursor
            Dim oFeatClass As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(sGeoPath, "ParqueSolar", True)
            ' A non-recycling cursor returns a separate feature object per row, so each one read
            ' here is independent of the next.
            oFeatCursor = oFeatClass.Search(pQueryfilter, False)
            Dim oFeat As IFeature
            oFeat = oFeatCursor.NextFeature()

            While Not oFeat Is Nothing
                oParSolar = New cParqueSolar
                ' Each column is guarded against DBNull, so a null value leaves the property at
                ' its default, which is 0 or False.
                If Not TypeOf oFeat.Value(oFeat.Fields.FindField("OBJECTID")) Is System.DBNull Then
                    oParSolar.OBJECTID = oFeat.Value(oFeat.Fields.FindField("OBJECTID"))
                End If
                ' ShapeCopy gives each object its own geometry, separate from the cursor's row.
                oParSolar.MatrizGeometry = oFeat.ShapeCopy
                If Not TypeOf oFeat.Value(oFeat.Fields.FindField("lat")) Is System.DBNull Then
                    oParSolar.lat = oFeat.Value(oFeat.Fields.FindField("lat"))
                End If
                If Not TypeOf oFeat.Value(oFeat.Fields.FindField("lon")) Is System.DBNull Then
                    oParSolar.lon = oFeat.Value(oFeat.Fields.FindField("lon"))
                End If
                If Not TypeOf oFeat.Value(oFeat.Fields.FindField("peakpowerPlaca")) Is System.DBNull Then
                    oParSolar.peakpowerPlaca = oFeat.Value(oFeat.Fields.FindField("peakpowerPlaca"))
                End If
                If Not TypeOf oFeat.Value(oFeat.Fields.FindField("loss")) Is System.DBNull Then
                    oParSolar.loss = oFeat.Value(oFeat.Fields.FindField("loss"))
                End If
                If Not TypeOf oFeat.Value(oFeat.Fields.FindField("angle")) Is System.DBNull Then
                    oParSolar.inclinacion = oFeat.Value(oFeat.Fields.FindField("angle"))
                End If
                If Not TypeOf oFeat.Value(oFeat.Fields.FindField("aspect")) Is System.DBNull Then
                    oParSolar.azimuth = oFeat.Value(oFeat.Fields.FindField("aspect"))
                End If
                If Not TypeOf oFeat.Value(oFeat.Fields.FindField("getOptimalAngles")) Is System.DBNull Then
                    ' Under Option Strict Off the stored value is converted implicitly, so any
                    ' nonzero number becomes True.
                    oParSolar.getOptimalAngles = oFeat.Value(oFeat.Fields.FindField("getOptimalAngles"))
                End If
                If Not TypeOf oFeat.Value(oFeat.Fields.FindField("NumPlacas")) Is System.DBNull Then
                    oParSolar.NumPlacasTotalParque = oFeat.Value(oFeat.Fields.FindField("NumPlacas"))
                End If
                If Not TypeOf oFeat.Value(oFeat.Fields.FindField("peakpowerTotal")) Is System.DBNull Then
                    oParSolar.peakpowerTotal = oFeat.Value(oFeat.Fields.FindField("peakpowerTotal"))
                End If
                If Not TypeOf oFeat.Value(oFeat.Fields.FindField("HMano")) Is System.DBNull Then
                    oParSolar.HMano = oFeat.Value(oFeat.Fields.FindField("HMano"))
                End If
                If Not TypeOf oFeat.Value(oFeat.Fields.FindField("bUsaQMes")) Is System.DBNull Then
                    oParSolar.bUsaQMes = oFeat.Value(oFeat.Fields.FindField("bUsaQMes"))
                End If
                If Not TypeOf oFeat.Value(oFeat.Fields.FindField("EFMotor")) Is System.DBNull Then
                    oParSolar.EFMotor = oFeat.Value(oFeat.Fields.FindField("EFMotor"))
                End If
                If Not TypeOf oFeat.Value(oFeat.Fields.FindField("QMax")) Is System.DBNull Then
                    oParSolar.QMax = oFeat.Value(oFeat.Fields.FindField("QMax"))
                End If
                If Not TypeOf oFeat.Value(oFeat.Fields.FindField("ratio")) Is System.DBNull Then
                    oParSolar.ratio = oFeat.Value(oFeat.Fields.FindField("ratio"))
                End If

                oListParSolar.Add(oParSolar)
                oFeat = oFeatCursor.NextFeature()
            End While
            ' The cursor is released explicitly so the COM object does not hold geodatabase
            ' resources until garbage collection.
            If System.Runtime.InteropServices.Marshal.IsComObject(oFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatCursor)

        Catch ex As Exception
            ' Partial results are discarded, so a failure part way through never returns a
            ' truncated list.
            oParSolar = Nothing
            oListParSolar = Nothing
            MessageBox.Show("Could not read get MacizosV List: " & ex.Message & ex.StackTrace, "SIGOPRAM")
        End Try

        Return oListParSolar
    End Function

    ''' <summary>
    ''' Deletes at most the first feature that matches. An ID with no match does nothing and shows
    ''' no message.
    ''' </summary>
    Public Sub DeleteParqueSolar(ByVal objectID As Integer)

        Dim oFeatClass As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(sGeoPath, "ParqueSolar", True)

        Dim queryFilter As IQueryFilter = New QueryFilterClass
        ' The ID is numeric, so it is concatenated without quotes.
        queryFilter.WhereClause = "OBJECTID = " & objectID
        Dim oCurs As IFeatureCursor
        oCurs = Nothing
        Try
            ' An update cursor is needed because DeleteFeature acts on the row the cursor
            ' currently points at.
            oCurs = oFeatClass.Update(queryFilter, False)

            Dim Feat As IFeature
            Feat = oCurs.NextFeature()

            If Not Feat Is Nothing Then
                ' Deletes the row most recently returned by NextFeature, so NextFeature must be
                ' called first.
                oCurs.DeleteFeature()
            End If
        Catch exb As Exception
            MsgBox("Error borrando ParqueSolar: " & exb.Message)
        Finally
            ' oCurs starts as Nothing, so this check also covers the case where Update itself
            ' failed.
            If Not oCurs Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(oCurs) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oCurs)
            End If
        End Try 'Try End
    End Sub

    ''' <summary>
    ''' Always inserts a new feature, even when OBJECTID already refers to an existing one, so
    ''' saving twice produces two features.
    ''' </summary>
    Public Sub SaveParqueSolar()
        Dim oFeatClass As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(sGeoPath, "ParqueSolar", True)
        Dim oFeatCursor As IFeatureCursor = Nothing
        Try
            ' Insert(True) opens a buffered cursor, so rows can wait in memory until Flush below
            ' writes them.
            oFeatCursor = oFeatClass.Insert(True)
            Dim oFBuffer As IFeatureBuffer
            oFBuffer = oFeatClass.CreateFeatureBuffer

            ' Shape is assigned directly, without the existence check that SafePut applies to the
            ' attribute fields.
            oFBuffer.Shape = MatrizGeometry
            ' Columns missing from the class are skipped, so the remaining values still save
            ' against an older schema.
            SafePut(oFBuffer, "lat", lat)
            SafePut(oFBuffer, "lon", lon)
            SafePut(oFBuffer, "peakpowerPlaca", peakpowerPlaca)
            SafePut(oFBuffer, "loss", loss)
            SafePut(oFBuffer, "angle", inclinacion)
            SafePut(oFBuffer, "aspect", azimuth)
            SafePut(oFBuffer, "getOptimalAngles", getOptimalAngles)
            SafePut(oFBuffer, "NumPlacas", NumPlacasTotalParque)
            SafePut(oFBuffer, "peakpowerTotal", peakpowerTotal)
            SafePut(oFBuffer, "HMano", HMano)
            SafePut(oFBuffer, "bUsaQMes", bUsaQMes)
            SafePut(oFBuffer, "EFMotor", EFMotor)
            SafePut(oFBuffer, "QMax", QMax)
            SafePut(oFBuffer, "ratio", ratio)

            oFeatCursor.InsertFeature(oFBuffer)
            ' Forces the buffered insert to be written now, so a flush failure is caught here and
            ' reported in the message.
            oFeatCursor.Flush()
        Catch exb As Exception
            MsgBox("Error insertando ParqueSolar: " & exb.Message)
        Finally
            If Not oFeatCursor Is Nothing Then
                ' Runs in Finally, so the cursor is released whether the insert succeeded or
                ' failed.
                If System.Runtime.InteropServices.Marshal.IsComObject(oFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFeatCursor)
            End If
        End Try
    End Sub

    ' Helper: set value only if field exists in feature buffer
    Private Sub SafePut(fb As IFeatureBuffer, fieldName As String, value As Object)
        ' FindField returns -1 when the column does not exist, which the next line treats as
        ' "skip".
        Dim idx As Integer = fb.Fields.FindField(fieldName)
        If idx < 0 Then Exit Sub
        ' SaveParqueSolar passes only value-type properties, which arrive boxed and never as
        ' Nothing, so a zero is stored as 0 rather than null.
        If value Is Nothing Then
            fb.Value(idx) = DBNull.Value
        Else
            fb.Value(idx) = value
        End If
    End Sub


End Class
