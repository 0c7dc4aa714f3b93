' Part of cGlobalsArcMap with ArcMap helpers for a pipe network. It locates a point on a branch by
' chainage (PK) and centres the profile plot on it, and wraps arcs and lines into polylines. It
' also fills empty GUID fields and copies TAGs onto enclosure polygons from the points inside
' them. UpdateRecintosTags calls SetPolygonTagFromPoints once per polygon, trying stations, then
' hydrants, then nodes. The feature classes used come from shared globals. Option Compare Text
' makes every string comparison here case-insensitive, so FCName = "hidrantes" still matches
' "Hidrantes".
Option Compare Text

Imports Microsoft.Office.Interop
Imports ESRI.ArcGIS.Geometry
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoprocessingUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Display

Partial Public Class cGlobalsArcMap

    ''' <summary>
    ''' Loads the branch's arcs and vertices, finds the vertex for the requested PK and builds the
    ''' pipe profile. It interpolates the vertex Z from the profile and places the point on the
    ''' profile plot. The map is then centred there, optionally adding a red labelled graphic.
    ''' </summary>
    Public Sub CenterAtPerfilPK(ByVal m_oProjecte As cProjecte, oTabRamal As cTab_Ramals, ByVal aPK As Double, ByVal bAddPoint As Boolean)

        Dim lID_Ramal As Integer = oTabRamal.IDRamal
        Call GetArcosVerticesSegments(m_oProjecte, Nothing, "", lID_Ramal, False)
        Dim oArcoVertice As cArcosVertices = m_oProjecte.GetPointFromRamalPK(lID_Ramal, aPK)
        'Selecciono el perfil
        Dim oPerfilesL As New cPerfilesL(m_oProjecte)
        oPerfilesL.GetPerfilTuberiaFromFeature(lID_Ramal, m_oProjecte.sRED, False)
        ' Without a profile only a warning is shown and nothing is centred.
        If oPerfilesL.IsEmpty = False Then
            Dim oPerfil As cPerfilesL = oPerfilesL
            ' When no vertex matches the PK the routine ends silently, even though a profile
            ' exists.
            If oArcoVertice Is Nothing Then Exit Sub
            ' The requested PK is replaced by the vertex's own pkIn, so the interpolation and the
            ' label use this value.
            aPK = oArcoVertice.pkIn
            oArcoVertice.Z = oPerfilesL.InterpolaZporPK2(aPK)

            Dim pPointView As ESRI.ArcGIS.Geometry.Point

            ' Items 0 and 1 of the returned list are read as the vertices before and after aPK.
            Dim oListAV As List(Of cArcosVertices) = oPerfilesL.GetBoundaryAv1Av2fromPK(oPerfilesL.lTuberiaAV, aPK)
            Dim x1 As Double = oListAV(1).XPerfilPlot - oListAV(0).XPerfilPlot
            Dim y1 As Double = oListAV(1).YPerfilPlot - oListAV(0).YPerfilPlot
            Dim pk1 As Double = oListAV(1).pkIn - oListAV(0).pkIn

            ' Linear interpolation along the plot segment. Example: vertex 0 at X=100, pk=200 and
            ' vertex 1 at X=140, pk=240, with aPK=210. Then x1=40, pk1=40 and xP=100+40/40*10=110.
            ' Y is computed the same way.
            Dim xP As Double = oListAV(0).XPerfilPlot + x1 / pk1 * (aPK - oListAV(0).pkIn)
            Dim yP As Double = oListAV(0).YPerfilPlot + y1 / pk1 * (aPK - oListAV(0).pkIn)

            pPointView = New PointClass
            pPointView.X = xP
            pPointView.Y = yP

            Dim MyRgbColor As System.Drawing.Color
            MyRgbColor = New System.Drawing.Color
            MyRgbColor = System.Drawing.Color.Red

            If bAddPoint = True Then
                ' Label is the branch name plus the PK rounded to one decimal, e.g. 123.456 gives
                ' "pk: 123.5".
                AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, pPointView, MyRgbColor, MyRgbColor, Nothing, Nothing, oTabRamal.NomRamal & vbCrLf & _
                                "pk: " & CStr(Math.Round(aPK, 1)) & vbCrLf & vbCrLf, True, 1, 1)
                ' The two CenterMapToPoint calls differ only in the third argument, True when a
                ' graphic was added.
                CenterMapToPoint(pPointView.X, pPointView.Y, True, True, "", System.Drawing.Color.Red, System.Drawing.Color.Red, 6)
            Else
                CenterMapToPoint(pPointView.X, pPointView.Y, False, True, "", System.Drawing.Color.Red, System.Drawing.Color.Red, 6)
            End If

        Else
            MsgBox("No existe perfil asociado!", MsgBoxStyle.Exclamation, "SIGOPRAM")
        End If


    End Sub

    ''' <summary>
    ''' Wraps one circular arc as the single segment of a Path, then adds that path as the only part
    ''' of a new Polyline. TryCast yields Nothing if the arc does not implement ISegment.
    ''' </summary>
    Function ToGeometry2(ByVal aCircularArc As ICircularArc) As IGeometry

        Dim pSegment As ISegment
        pSegment = TryCast(aCircularArc, ISegment)

        Dim pSCol As ISegmentCollection
        pSCol = New Path

        Dim missing As Object
        ' Type.Missing for the before/after arguments appends the segment and the path at the end
        ' of their collections.
        missing = Type.Missing
        pSCol.AddSegment(pSegment, missing, missing)

        Dim pPath As IPath = TryCast(pSCol, IPath)

        Dim pGCol As IGeometryCollection
        pGCol = New Polyline

        pGCol.AddGeometry(pPath, missing, missing)

        ToGeometry2 = pGCol

    End Function

    ''' <summary>
    ''' Builds a two-vertex polyline from the line's start and end points.
    ''' </summary>
    Function LineToPolyline(ByVal aLine As ILine) As IPolyline

        Dim aPolyline As Polyline = New Polyline
        aPolyline.AddPoint(aLine.FromPoint)
        aPolyline.AddPoint(aLine.ToPoint)

        LineToPolyline = aPolyline

    End Function

    ''' <summary>
    ''' Walks an update cursor over the features of one network and writes a new GUID string into
    ''' each feature whose sguid field is empty. Only "Hidrantes" and "Estaciones" select a feature
    ''' class. Any other name leaves the cursor Nothing, so the first call on it fails and the catch
    ''' shows the message.
    ''' </summary>
    Friend Sub asignaGUIDs(ByVal FCName As String, ByVal sRED As String)

        Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter
        Dim pFeatureCursor As IFeatureCursor
        Dim pFeature As IFeature
        Dim strQ As String
        Dim index As Integer

        Try
            pQueryFilter = New QueryFilterClass
            ' The network value is concatenated straight into the where clause.
            pQueryFilter.WhereClause = "red='" & sRED & "'"

            If FCName = "Hidrantes" Then pFeatureCursor = oHidFClass.Update(pQueryFilter, False)
            If FCName = "Estaciones" Then pFeatureCursor = oEstacionesFClass.Update(pQueryFilter, False)

            pFeature = pFeatureCursor.NextFeature

            index = pFeatureCursor.Fields.FindField("sguid")

            Do While Not pFeature Is Nothing
                ' Concatenating with "" turns a DBNull into an empty string, so null and blank
                ' values are both treated as missing.
                strQ = pFeature.Value(index) & ""
                If strQ = "" Then
                    Dim myGuid As Guid = Guid.NewGuid()
                    Dim auxsGUID As String = myGuid.ToString()
                    pFeature.Value(index) = auxsGUID

                    ' Each changed feature is stored at once. Features that already hold a value
                    ' are not touched.
                    pFeature.Store()
                End If
                pFeature = pFeatureCursor.NextFeature
            Loop

            ' Releases the COM cursor only when the loop finishes without an exception.
            If System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)
        Catch ex As Exception
            MsgBox("Error creando sguid en " & FCName, vbCritical, "SIGOPRAM")
        End Try


    End Sub

    ''' <summary>
    ''' Loads the project with its hydrant and tomas lists, warns about stations with a bad TAG and
    ''' then tags every enclosure polygon. The search has no filter, so it covers all enclosures
    ''' regardless of network. Returns False only when the user cancels; otherwise True.
    ''' </summary>
    Public Function UpdateRecintosTags(ByVal aRede As String) As Boolean

        ' Cargo recintos y parcelas
        Dim m_oProjecte As New cProjecte(g_oGlobals.sConnString, aRede, g_oGlobals, 6, False, True, True, True, False, Nothing, True, False)
        Call m_oProjecte.Get_ListaHidrantes(aRede)
        Call m_oProjecte.Get_ListaTomas_lin(aRede)

        ' cargo las capas necesarias
        Dim pfCursor As IFeatureCursor
        Dim pFeature As IFeature
        pfCursor = g_oGlobalsArcGis.oRecintosFClass.Search(Nothing, False)
        pFeature = pfCursor.NextFeature()


        ' verifico primero si hay elementos (Estaciones) sin TAG asignado o con formato erróneo

        Dim pQFilter As IQueryFilter
        pQFilter = New QueryFilter

        ' Flags stations of this network whose TAG is null or shorter than seven characters, e.g.
        ' "EST01" with five.
        pQFilter.WhereClause = "(Len([TAG] )<7 or [TAG] IS NULL) and [Red]='" & aRede & "'"
        If g_oGlobalsArcGis.oEstacionesFClass.FeatureCount(pQFilter) > 0 Then
            If MsgBox("Se han detectado Estaciones sin TAG o con formato incorrecto. Estos valores se trasladarán a la capa de recintos. Desea continuar", MsgBoxStyle.OkCancel, "SIGOPRAM") = MsgBoxResult.Cancel Then
                Return False
            End If
        End If


        Do While Not pFeature Is Nothing
            Dim pRecintosPolygon As ESRI.ArcGIS.Geometry.IGeometry = pFeature.Shape
            Dim iOID As Integer = pFeature.OID
            Dim sTAG_RECINTO As String
            Dim bResult As Boolean


            ' Cojo los puntos de la capa de estaciones que caen dentro  y asigno a la variable global la estación
            bResult = SetPolygonTagFromPoints(pFeature, pRecintosPolygon, g_oGlobalsArcGis.oEstacionesFClass, False)
            ' Sino cojo punto de Hidrantes
            If bResult = False Then
                ' Hydrant points are used the same way when no station point intersects the
                ' polygon.
                bResult = SetPolygonTagFromPoints(pFeature, pRecintosPolygon, g_oGlobalsArcGis.oHidFClass)
                If bResult = False Then
                    ' Si no hay estaciones obtengo el tag por la función Generación
                    bResult = SetPolygonTagFromPoints(pFeature, pRecintosPolygon, g_oGlobalsArcGis.oNodFClass, True, m_oProjecte.lParceles, m_oProjecte.lHidrantes, m_oProjecte.lTomas_lin)
                End If
            End If

            pFeature = pfCursor.NextFeature()

        Loop


        If System.Runtime.InteropServices.Marshal.IsComObject(pfCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pfCursor)


        Return True


    End Function

    '''<summary>
    ''' Ejecuta un geoproceso
    '''</summary>
    Function ExecuteGeoProcess(ByVal GPName As String, ByVal sPar As String)
        'sPar tiene que estar formato listo para usar -> separador "|", variables hehcas concatenandoo las necesarias
        Try

            ' Parameters come as one "|"-separated string, e.g. "in.shp|out.shp|10" gives three
            ' string values passed in that order.
            Dim sParList As List(Of String) = sPar.Split("|").ToList
            Dim aVariantArray As ESRI.ArcGIS.esriSystem.IVariantArray
            aVariantArray = New ESRI.ArcGIS.esriSystem.VarArray
            For Each aValue In sParList
                aVariantArray.Add(aValue)
            Next
            Dim gpResult As ESRI.ArcGIS.Geoprocessing.IGeoProcessorResult

            ' Errors from the geoprocessor are caught and reported with the tool name and the raw
            ' parameter string. The function sets no return value.
            gpResult = g_GP.Execute(GPName, aVariantArray, Nothing)

        Catch ex As Exception
            MsgBox("Error executing geoproces " & GPName & " params:" & sPar, MsgBoxStyle.Critical)
        End Try

    End Function

    ''' <summary>
    ''' Searches the point class for features intersecting the polygon and uses only the first one
    ''' the cursor returns. Normally it copies that point's TAG into the polygon. With bIisPericonet
    ''' it instead composes a TAG from the point's IDNode, using the parcel, hydrant and tomas
    ''' lists. Returns True after storing a TAG and False when no point is found or no parcel
    ''' matches. After an exception it shows the message and returns the default False.
    ''' </summary>
    Private Function SetPolygonTagFromPoints(ByRef pPolygonFeature As ESRI.ArcGIS.Geodatabase.IFeature, _
                                             ByRef pPolygonGeometry As ESRI.ArcGIS.Geometry.IGeometry, _
                                             ByRef pPointFclass As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                                             Optional bIisPericonet As Boolean = False, _
                                             Optional lPar As List(Of cParcelas) = Nothing, _
                                             Optional llHid As List(Of cHidrantes) = Nothing, _
                                             Optional lTomas As List(Of cTomas_Lin) = Nothing) As Boolean

        Dim iOID As Long
        iOID = pPolygonFeature.OID
        Try
            Dim pSpatialFilter As ISpatialFilter
            'I need to loop through each of the points and find all the points that
            'are contained by the polygon
            pSpatialFilter = New SpatialFilter
            pSpatialFilter.Geometry = pPolygonGeometry
            pSpatialFilter.SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelIntersects

            Dim pPointsFromPolygon As IFeatureCursor
            ' With a recycling cursor the feature object may be reused between NextFeature calls,
            ' which is harmless because only the first feature is read.
            pPointsFromPolygon = pPointFclass.Search(pSpatialFilter, True)

            Dim pPointFeature As ESRI.ArcGIS.Geodatabase.IFeature
            pPointFeature = pPointsFromPolygon.NextFeature
            If Not pPointFeature Is Nothing Then
                If bIisPericonet = False Then
                    Dim sTagPunto As String = pPointFeature.Value(pPointFeature.Fields.FindField("TAG")) & ""
                    If sTagPunto IsNot DBNull.Value Then
                        pPolygonFeature.Value(pPolygonFeature.Fields.FindField("TAG")) = sTagPunto
                        pPolygonFeature.Store()
                        If System.Runtime.InteropServices.Marshal.IsComObject(pPointsFromPolygon) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pPointsFromPolygon)
                        Return True
                    End If
                Else 'Ha detectado punto en un recinto y la fución de generación
                    Dim sIdNodo = pPointFeature.Value(pPointFeature.Fields.FindField("IDNode")) & ""
                    If sIdNodo IsNot DBNull.Value Then
                        'Obtengo el TAG del recinto de parcelas, hidrantes y tomas_Lin
                        Dim oParcela As cParcelas = lPar.Find(Function(w) w.ID_HID = sIdNodo)
                        If oParcela Is Nothing Then
                            MsgBox("Error al asignar TAG a recintos desde Estaciones y Hidrantes. No se encontró parcela con ID_HID='" & sIdNodo & "'", MsgBoxStyle.Exclamation, "SIGOPRAM")
                            Return False
                        Else
                            Dim oHidrante As cHidrantes = llHid.Find(Function(w) w.ID_ARQUETA = oParcela.ID_ARQUETA)
                            Dim oToma As cTomas_Lin = lTomas.Find(Function(w) w.IDNode = sIdNodo)

                            ' Example: hydrant TAG "H012" and TAG_NExplot 7 give "000"&"7" =
                            ' "0007". Right keeps "007", so the TAG is "H012VH007".
                            Dim sTAG As String = oHidrante.TAG & "VH" & Right("000" & oToma.TAG_NExplot, 3)
                            pPolygonFeature.Value(pPolygonFeature.Fields.FindField("TAG")) = sTAG
                            pPolygonFeature.Store()
                            If System.Runtime.InteropServices.Marshal.IsComObject(pPointsFromPolygon) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pPointsFromPolygon)
                            Return True

                        End If

                    End If

                End If

            End If
            Return False

        Catch ex As Exception
            MsgBox("Error Recinto OID=" & iOID & " " & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Adapts a raw window handle to IWin32Window, so a window known only by its IntPtr can be
    ''' passed wherever .NET Forms expects an owner window.
    ''' </summary>
    Public Class Win32Window
        Implements System.Windows.Forms.IWin32Window
        Private _hWnd As IntPtr

        Public Sub New(ByVal handle As IntPtr)
            _hWnd = handle
        End Sub

        Public ReadOnly Property Handle() As IntPtr Implements IWin32Window.Handle
            Get
                Return _hWnd
            End Get
        End Property

    End Class
End Class
