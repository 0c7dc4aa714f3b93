' Collects, for one network, the data an SDO export needs, reading from the project model and from
' the geometry geodatabase. The constructor builds a cProjecte for the network, loads its
' hydrants, intakes and stations, and reassigns its arcs to branches. It also reads work tags from
' the current map selection, sets the folder paths, opens or creates the SDO geodatabase, and
' fills the publish list, ZM axes and pipe sections. The later list builders read the oProjecte,
' Red and paths that the constructor stored, so they rely on it having run. Option Compare Text
' makes string comparisons such as w.RED = aRED and w.TIPUS = "T" ignore case.
Option Compare Text
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB


Imports ESRI.ArcGIS.SystemUI
Imports System.Data.SqlClient
Imports ESRI.ArcGIS.esriSystem.UID
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesRaster
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Partial Public Class cSDO
#Region "properties"
    Public Property oProjecte As cProjecte
    Public Property sPathSimul As String
    Public Property sPathSDOgdb As String
    Public Property sPathGEOMdb As String
    Public Property sPathSDOGeoFolder As String
    Public Property sPathSDOPyFolder As String
    Public Property sPathDatosSDOFolder As String
    Public Property bInformarTodosHidrantes As Boolean
    Public Property oSDOFWS As IFeatureWorkspace
    Public Property Red As String
    ''' <summary>
    ''' Shared error state: CreateDic_Ejes3rias appends messages to sErrorMsg and sets hasError, and
    ''' nothing in this class resets either, so messages from earlier calls stay in them.
    ''' </summary>
    Public Property hasError As Boolean = False
    Public Property sErrorMsg As String
    Public Property lSdo_Estaciones As List(Of cSdo_Estaciones)
    Public Property lTramosTuberias As List(Of cSdo_TramosTuberia)
    Public Property lErrors As New List(Of String)
    Public lEjesZM As List(Of cSDO_Ejes_ZM)
    Public Property lSDO_publica As New List(Of cSDO_Publica)
    Public lDensidadPPIs As New List(Of cSDO_DensidadPPIs)
    ''' <summary>
    ''' Holds TAG_OBRA values from the selected stations followed by Agrupacio values from the
    ''' selected hydrants; each source is distinct on its own, but a value present in both appears
    ''' twice.
    ''' </summary>
    Public lSelectedTAGs_Obra As New List(Of String)
    Public SDODefaults As New SDODefaultsManager()
#End Region
    Public Sub New(oGlobals As cGlobals, aRed As String)

        Dim oProjGeoRed As New cProjecte(oGlobals.sConnString, aRed, oGlobals, 2, True, True, False, True, False, Nothing, False, False)

        oProjGeoRed.Get_ListaHidrantes(aRed)

        oProjGeoRed.Get_ListaTomas_lin(aRed)

        oProjGeoRed.Get_ListaEstaciones(aRed)

        ' Every arc is set to branch -1 before the classification runs, so an arc that the
        ' following calls leave unassigned does not keep a branch id from an earlier state.
        oProjGeoRed.lArcos.ForEach(Sub(w) w.iRamalId = -1)
        oProjGeoRed.CalsificaRamalsFromFlagNodes(aRed)
        oProjGeoRed.ClasificaNodosConRamalPks()
        g_oGlobalsArcGis.GetArcosVerticesSegments(oProjGeoRed, Nothing, "", "", False)
        '========================================================================================
        Dim featureSelection As IFeatureSelection = MODGIS_F.GetSelectedFeatures("Estaciones")
        ' The helper may return Nothing, for example with no selection; the list is replaced by an
        ' empty one so that the AddRange below always has a target.
        lSelectedTAGs_Obra = g_oGlobalsArcGis.GetDistinctValuesFromMapSelection(featureSelection, g_oGlobalsArcGis.oEstacionesFClass, "TAG_OBRA")
        If lSelectedTAGs_Obra Is Nothing Then
            lSelectedTAGs_Obra = New List(Of String)()

        End If

        featureSelection = MODGIS_F.GetSelectedFeatures("Hidrantes")
        Dim distinctValues As List(Of String) = g_oGlobalsArcGis.GetDistinctValuesFromMapSelection(featureSelection, g_oGlobalsArcGis.oHidFClass, "Agrupacio")
        If distinctValues IsNot Nothing Then
            lSelectedTAGs_Obra.AddRange(distinctValues)

        End If

        '========================================================================================


        sPathSimul = oGlobals.sSimulPath

        sPathSDOgdb = oGlobals.sSDOPath
        sPathGEOMdb = oGlobals.sGeoPath
        ' The folder of SDO.gdb: "...\Proj\SDO.gdb" becomes "...\Proj" (whichever separator the path uses).
        sPathSDOGeoFolder = System.IO.Path.GetDirectoryName(sPathSDOgdb)

        sPathSDOPyFolder = oGlobals.sDatosPath + "\SDO\py"
        sPathDatosSDOFolder = oGlobals.sDatosPath + "\SDO"

        ' When SDO.gdb is missing, the project folder is created; otherwise its workspace is
        ' opened into oSDOFWS.
        If Not SDOExists() Then
            CreateSDOProjectFolder()
        Else
            oSDOFWS = getWS(sPathSDOgdb)
        End If
        ' Red and oProjecte must be set before the next three calls, because CreateSDOPublica
        ' reads Me.oProjecte and GetEjesZM reads oProjecte.oGlobals.
        Me.Red = aRed
        Me.oProjecte = oProjGeoRed
        Me.lSDO_publica = CreateSDOPublica(aRed)
        Me.lEjesZM = GetEjesZM(oProjecte.oGlobals.sGeoPath)
        Me.lTramosTuberias = createList_SDO_TramosTuberia()
    End Sub

    ''' <summary>
    ''' Builds one publish row per branch of this network whose clave_obra is exactly four
    ''' characters long, in IDRamal order, leaving out tertiary branches and any branch that has no
    ''' node in lNodes.
    ''' </summary>
    Private Function CreateSDOPublica(aRED As String) As List(Of cSDO_Publica)
        Dim listaRamalsClass2 As List(Of cTab_Ramals) = Me.oProjecte.lTab_Ramals.FindAll(Function(w) Len(w.clave_obra) = 4)
        Dim listaByRED As List(Of cTab_Ramals) = listaRamalsClass2.FindAll(Function(w) w.RED = aRED)

        listaRamalsClass2 = listaByRED.OrderBy(Function(t) t.IDRamal).ToList
        'quitamos los ramales sin tramos colocados**************************************************************************************************************
        Dim lsdo_Publica As New List(Of cSDO_Publica)
        For Each oRamal As cTab_Ramals In listaRamalsClass2.FindAll(Function(r) Not r.bIsRamal3ria)
            Dim oItem As New cSDO_Publica
            oItem.idRamal = oRamal.IDRamal
            oItem.Ramal = oRamal.NomRamal
            oItem.Contratista = oRamal.contratista
            oItem.clave_obra = oRamal.clave_obra

            'miramos si pasan los nodos( clase método-raiz)****************************************
            Dim nodesFromList = Me.oProjecte.lNodes.FindAll(Function(e) e.iRamalId = oRamal.IDRamal)
            oItem.lnodos = nodesFromList
            oItem.pki = oItem.minPK
            If nodesFromList.Count > 0 Then
                ' The end PK is the largest node pK. For example, nodes at 0, 120.4 and 356.2 give
                ' pkf = 356.2 and maxPK = 357 after Ceiling.
                Dim oMaxValue As Object = nodesFromList.Max(Function(x) x.pK)
                Dim pkFin = CDbl(oMaxValue.ToString())
                oItem.maxPK = Math.Ceiling(pkFin)
                oItem.pkf = pkFin
                ' Default switches for a new row: earthworks, pipe laying and hydrants are on,
                ' while stations and publishing start off.
                oItem.movterrasPPI = True
                oItem.colocaTuberiasPPI = True
                oItem.hidrantes = True
                oItem.estaciones = False
                oItem.publicar = False

                ' hasFlagNode is true only when the branch's root node is present in lNodes with
                ' node type 17.
                If Me.oProjecte.lNodes.Find(Function(w) w.iNodeId = oRamal.rootNodeId AndAlso w.TipusNodeId = 17) IsNot Nothing Then
                    oItem.hasFlagNode = True
                Else
                    oItem.hasFlagNode = False
                End If


                lsdo_Publica.Add(oItem)
            End If

        Next
        '*****************************************************************************************************************************************************
        Return lsdo_Publica
    End Function


    ''' <summary>
    ''' Returns "?" when the branch id is not in dicTabRamals; that value is one character long, so
    ''' GetPks drops the PKs of unknown branches through its four-character test.
    ''' </summary>
    Public Function getClave_Obra(ByVal idRamal As Integer) As String
        Dim oRamal As cTab_Ramals
        oProjecte.dicTabRamals.TryGetValue(idRamal, oRamal)
        If oRamal IsNot Nothing Then
            Return oRamal.clave_obra
        Else
            Return "?"

        End If
    End Function


    ''' <summary>
    ''' Maps each requested field name to its FindField index, or to -1 when absent. Keys ignore
    ''' case, so a name repeated with different case overwrites one entry. "*" returns every field
    ''' of the class and never throws. For a list such as "IDRamal, pk,,Ramal", names are trimmed
    ''' and empty items dropped, giving three keys. With throwIfMissing, all missing names are
    ''' reported in one exception.
    ''' </summary>
    Public Function GetFieldIndexDictionary(fc As IFeatureClass _
                                          , fieldNamesCsv As String _
                                          , Optional throwIfMissing As Boolean = True) As Dictionary(Of String, Integer)

        If fc Is Nothing Then Throw New ArgumentNullException("fc")

        ' Comparación ordinal ignorando mayúsculas por si en SDE vienen con distinto case
        Dim dict As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)

        Dim fields = fc.Fields

        ' Si pides "*", devolvemos todos los campos disponibles (sin excepción)
        Dim names As IEnumerable(Of String)
        If fieldNamesCsv.Trim() = "*" Then
            names = Enumerable.Range(0, fields.FieldCount).Select(Function(i) fields.Field(i).Name)
        Else
            names = fieldNamesCsv.Split(","c).
                            Select(Function(f) f.Trim()).
                            Where(Function(f) Not String.IsNullOrEmpty(f))
        End If

        Dim missing As New List(Of String)()
        For Each f In names
            Dim idx As Integer = fields.FindField(f)
            dict(f) = idx
            If idx = -1 Then
                missing.Add(f)
            End If
        Next

        If throwIfMissing AndAlso missing.Any() Then
            Throw New Exception("Campos no encontrados: " & String.Join(", ", missing))
        End If

        Return dict
    End Function
    ''' <summary>
    ''' Tells apart the two failure cases: a name that was never requested has no key, and a name
    ''' that was requested but is not in the class is stored with index -1.
    ''' </summary>
    Public Function GetFieldIndexOrThrow(fieldDict As Dictionary(Of String, Integer), fieldName As String, Optional context As String = "") As Integer
        If Not fieldDict.ContainsKey(fieldName) Then
            Throw New Exception(String.Format("EL CAMPO '{0}' NO ESTÁ EN EL DICCIONARIO. {1}", fieldName, context))
        End If
        Dim idx = fieldDict(fieldName)
        If idx = -1 Then
            Throw New Exception(String.Format("EL CAMPO '{0}' NO ESTÁ EN LA FEATURECLASS.  {1}", fieldName, context))
        End If
        Return idx
    End Function

    ''' <summary>
    ''' Returns a two-item list, with the obra name at index 0 and the explotación name at index 1;
    ''' both hold the same placeholder text when the branch is not found.
    ''' </summary>
    Private Function GetNomRamal(ByVal idRamal As Integer) As List(Of String)
        Dim oRamal = Me.oProjecte.lTab_Ramals.Find(Function(w) w.IDRamal = idRamal)
        Dim sNomRamal As String
        Dim lNomRamal As String
        If Not oRamal Is Nothing Then
            sNomRamal = oRamal.NomRamal_obra
            lNomRamal = oRamal.NomRamal_Explota

        Else
            sNomRamal = "Nombre de ramal desconocido"
            lNomRamal = "Nombre de ramal desconocido"
        End If
        Dim llistaRamals As New List(Of String)
        llistaRamals.Add(sNomRamal)
        llistaRamals.Add(lNomRamal)
        Return llistaRamals

    End Function

    Public Function CreateDic_Ejes3rias(ByVal sGeoPath As String) As Dictionary(Of String, IGeometry)
        Dim diccionario As New Dictionary(Of String, IGeometry)
        Dim oeje3rias As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(sGeoPath, "Ejes_3rias", True)
        Dim qf As IQueryFilter = New QueryFilterClass()
        qf.WhereClause = "REGA ='SI'"
        ' Search is called with recycling off, so each feature is a separate object and the Shape
        ' stored in the dictionary is not overwritten by the next row.
        Dim cursor As IFeatureCursor = oeje3rias.Search(qf, False)
        Dim feature As IFeature = cursor.NextFeature
        Dim geom3D As IGeometry
        Dim explotacio As String
        Try


            While Not feature Is Nothing
                geom3D = feature.Shape

                If IsDBNull(feature.Value(feature.Fields.FindField("Explotacio"))) Then
                    hasError = True
                    sErrorMsg = sErrorMsg & "Ejes_3rias, campo Explotacio con valores nulos" & vbCrLf
                Else
                    explotacio = feature.Value(feature.Fields.FindField("Explotacio"))

                    ' On a repeated Explotacio, the first geometry read is kept and the repeat is
                    ' only reported.
                    If Not diccionario.ContainsKey(explotacio) Then
                        diccionario.Add(explotacio, geom3D)
                    Else
                        hasError = True
                        sErrorMsg = sErrorMsg & "Explotación " & explotacio & " repetida en Ejes_3rias" & vbCrLf

                    End If
                End If

                feature = cursor.NextFeature
            End While

            If Not cursor Is Nothing Then
                If Marshal.IsComObject(cursor) Then Marshal.FinalReleaseComObject(cursor)
            End If
            ' Errors are shown once, after the whole loop, as a single message box listing every
            ' bad row.
            If hasError Then
                MsgBox(sErrorMsg, MsgBoxStyle.Critical, "SIGOPRAM")
            End If

        Catch ex As Exception
            If Not cursor Is Nothing Then
                If Marshal.IsComObject(cursor) Then Marshal.FinalReleaseComObject(cursor)
            End If
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
        Return diccionario

    End Function

    ''' <summary>
    ''' Copies the X and Y of each vertex into a new polyline or polygon with one constant Z, then
    ''' marks it Z-aware. For example, (0,0),(10,5) with Z = 999 gives (0,0,999),(10,5,999). Any
    ''' other geometry type raises an error, which is caught here and shown, and the function then
    ''' returns Nothing.
    ''' </summary>
    Public Function ConvertGeometryTo3D(geometry2D As IGeometry, Optional Z As Double = 0) As IGeometry
        Try
            ' Comprobamos si la geometría implementa IPointCollection (línea o polígono)
            Dim pointCollection As IPointCollection = TryCast(geometry2D, IPointCollection)
            If pointCollection IsNot Nothing Then
                ' Creamos una nueva geometría del mismo tipo (IPolyline o IPolygon)
                Dim geometryType As IGeometry
                If TypeOf geometry2D Is IPolyline Then
                    geometryType = New PolylineClass()
                ElseIf TypeOf geometry2D Is IPolygon Then
                    geometryType = New PolygonClass()
                Else
                    Throw New ArgumentException("La geometría proporcionada no es un tipo compatible.")
                End If

                ' Convertimos los puntos a 3D
                Dim geometry3D As IPointCollection = CType(geometryType, IPointCollection)

                For i As Integer = 0 To pointCollection.PointCount - 1
                    Dim point2D As IPoint = pointCollection.Point(i)
                    Dim point3D As IPoint = New PointClass()
                    point3D.PutCoords(point2D.X, point2D.Y)
                    point3D.Z = Z ' Asignamos la coordenada Z
                    geometry3D.AddPoint(point3D)
                Next

                ' Marcamos la geometría como Z-aware
                Dim zAware As IZAware = CType(geometryType, IZAware)
                zAware.ZAware = True
                Return geometryType
            Else
                Throw New ArgumentException("La geometría proporcionada no es válida o no tiene una colección de puntos.")
            End If
        Catch ex As Exception
            MsgBox("Error al convertir geometría a 3D: " & ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds one tertiary for each arc of type "T" that has an intake with the same iArcId. When
    ''' bUseEjes3rias3D is False, the dictionary stays empty, so every shape comes from converting
    ''' the arc's own geometry.
    ''' </summary>
    Public Function createList_SDO_Terciarias(bUseEjes3rias3D As Boolean) As List(Of cSdo_Terciarias)
        Dim listaTerciarias As New List(Of cSdo_Terciarias)
        Dim oTerciaria As cSdo_Terciarias
        Dim dicEjes3rias As New Dictionary(Of String, IGeometry)
        If bUseEjes3rias3D Then
            dicEjes3rias = Me.CreateDic_Ejes3rias(Me.sPathGEOMdb)
        End If

        For Each oEje In oProjecte.lArcos.FindAll(Function(w) w.TIPUS = "T")
            Dim oToma = oProjecte.lTomas_lin.Find(Function(w) w.iArcId = oEje.iArcId)
            If oToma IsNot Nothing Then
                oTerciaria = New cSdo_Terciarias
                oTerciaria.IDRamal = oEje.iRamalId
                oTerciaria.Ramal = Me.GetNomRamal(oTerciaria.IDRamal)(0)
                oTerciaria.Ramal_explotacio = Me.GetNomRamal(oTerciaria.IDRamal)(1)
                oTerciaria.Clave_obra = getClave_Obra(oEje.iRamalId)

                oTerciaria.red = oEje.RED
                ' The PK is taken from the first node of the arc.
                oTerciaria.pk = oEje.lNodesArc.Item(0).pK
                oTerciaria.tub_Material = oEje.TUB_Material
                oTerciaria.explotacio = oToma.EXPLOTACIO
                oTerciaria.rega = oToma.ColocaToma
                oTerciaria.publicar = Me.SetPublica(oTerciaria.IDRamal, oTerciaria.pk, TipoSDOElement.Hidrantes)
                oTerciaria.contratista = oEje.contratista
                oTerciaria.projecte = oEje.projecte
                oTerciaria.obra = oEje.obra
                Dim pc As IPointCollection
                Dim g As IGeometry
                ' The geometry from Ejes_3rias whose Explotacio matches the intake is used when
                ' one exists; otherwise the arc's 2D shape is converted with Z = 999.
                If dicEjes3rias.ContainsKey(oTerciaria.explotacio) Then
                    g = dicEjes3rias.Item(oTerciaria.explotacio)
                Else
                    g = ConvertGeometryTo3D(oEje.shape, 999)
                End If

                pc = g
                Dim pt As IPoint = New PointClass
                ' ptPPi is the last vertex of whichever geometry was chosen.
                pc.QueryPoint(pc.PointCount - 1, pt)

                oTerciaria.Shape = g
                oTerciaria.ptPPi = pt
                listaTerciarias.Add(oTerciaria)
            End If
        Next
        Return listaTerciarias
    End Function

    ''' <summary>
    ''' Reads the PKs from the geometry geodatabase path stored by the constructor.
    ''' </summary>
    Public Function createList_SDO_PK() As List(Of cSdo_PK)
        Dim listaPK As List(Of cSdo_PK) = GetPks(Me.sPathGEOMdb)
        Return listaPK
    End Function
    ''' <summary>
    ''' Reads every feature of the "pk" class with no filter, but keeps only those whose branch has
    ''' a four-character clave_obra, the same test that CreateSDOPublica applies. On any exception,
    ''' the cursor is released and the function returns Nothing rather than a partial list.
    ''' </summary>
    Public Function GetPks(ByVal sGeoPath As String) As List(Of cSdo_PK)
        Dim listaPks As List(Of cSdo_PK) = New List(Of cSdo_PK)
        Dim oPK As cSdo_PK
        Dim oFC_PKs As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(sGeoPath, "pk", True)
        Dim ICursorPK As IFeatureCursor = oFC_PKs.Search(Nothing, False)
        Dim feature As IFeature = ICursorPK.NextFeature
        Try
            While (Not feature Is Nothing)
                oPK = New cSdo_PK
                oPK.Shape = feature.Shape
                oPK.IDRamal = feature.Value(feature.Fields.FindField("IDRamal"))
                oPK.Ramal = feature.Value(feature.Fields.FindField("Ramal"))
                oPK.clave_obra = getClave_Obra(oPK.IDRamal)
                ' red comes from this instance, not from the feature.
                oPK.red = Me.Red
                oPK.pk = feature.Value(feature.Fields.FindField("pk"))
                oPK.label = feature.Value(feature.Fields.FindField("label"))
                oPK.Tipus = feature.Value(feature.Fields.FindField("Tipus"))
                oPK.publicar = "SI"
                ' Joining with "" turns a null contratista into an empty string. The other fields
                ' have no such guard, so a null in them fails the conversion and lands in the
                ' Catch.
                oPK.contratista = feature.Value(feature.Fields.FindField("contratista")) & ""


                If (Len(oPK.clave_obra) = 4) Then
                    listaPks.Add(oPK)
                End If

                feature = ICursorPK.NextFeature
            End While
            If Not ICursorPK Is Nothing Then
                If Marshal.IsComObject(ICursorPK) Then Marshal.FinalReleaseComObject(ICursorPK)
            End If
        Catch ex As Exception
            If Not ICursorPK Is Nothing Then
                If Marshal.IsComObject(ICursorPK) Then Marshal.FinalReleaseComObject(ICursorPK)
            End If
            oPK = Nothing
            listaPks = Nothing
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
        Return listaPks
    End Function

    ''' <summary>
    ''' Reads the ZM axes from the geometry geodatabase path stored by the constructor, with the
    ''' same call the constructor uses to fill lEjesZM.
    ''' </summary>
    Public Function createList_SDO_EjesZM() As List(Of cSDO_Ejes_ZM)
        Dim listaEjes_ZM As List(Of cSDO_Ejes_ZM) = GetEjesZM((Me.sPathGEOMdb))
        Return listaEjes_ZM
    End Function




End Class
