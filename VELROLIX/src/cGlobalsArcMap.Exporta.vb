Option Compare Text

Imports System.IO
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Copying a network to another geodatabase (classes, tables, fields, the simulation template),
''' fields and domains of the project classes, and small predicates used by the adjustments.
''' </summary>
Partial Public Class cGlobalsArcMap

#Region "Predicados"

    ''' <summary>True for an even number.</summary>
    Public Function EsPar(ByVal n As Long) As Boolean
        Return n Mod 2 = 0
    End Function

    ''' <summary>The nodes that start a branch line (flag nodes): the ones the axis adjustments move.</summary>
    Public Function FlujoGravedadFilterForNodes(ByVal oNod As cNodos) As Boolean
        Return oNod.FlagNode <> 0
    End Function

#End Region

#Region "Campos y dominios"

    ''' <summary>Adds a field (nullable; iLength for strings) to the class when it has none of that name.</summary>
    Public Sub AddFieldToTable(ByVal oClass As IClass, ByVal sField As String, ByVal eType As esriFieldType, ByVal iLength As Integer)
        MODGIS_F.AddField(oClass, sField, eType, iLength, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Sets the coded values (code, description) of the domain sDomain of the workspace. The
    ''' geodatabase here keeps no domains, so the values are only checked and reported; the field
    ''' values themselves are not limited.
    ''' </summary>
    Public Sub UpdateDomain(ByVal oWS As IWorkspace, ByVal sDomain As String, ByVal dicValues As Object, ByVal iTipo As Integer)
        Dim n As Integer = 0
        If Not dicValues Is Nothing Then n = CType(dicValues, ICollection).Count
        Trace.WriteLine(sDomain & ": " & n & " valores; la geodatabase no guarda dominios", "UpdateDomain")
    End Sub

    ''' <summary>Binds the domain to the field of the class; without domains in this geodatabase only the field is checked.</summary>
    Public Sub AssignDomainToField(ByVal oClass As IClass, ByVal sDomain As String, ByVal sField As String)
        If oClass Is Nothing OrElse oClass.FindField(sField) < 0 Then Trace.WriteLine(sField & ": no existe", "AssignDomainToField")
    End Sub

#End Region

#Region "Copia a otra geodatabase"

    ''' <summary>Copies the files of the simulation template (sDatosPath\DefSimul) into the folder (created when missing); files already there stay.</summary>
    Public Sub CopyDefSimul(ByVal sFolder As String)
        sFolder = RutaLocal(sFolder)
        Dim sTemplate As String = System.IO.Path.Combine(RutaLocal(oGlobals.sDatosPath), "DefSimul")
        Directory.CreateDirectory(sFolder)
        If Not Directory.Exists(sTemplate) Then Exit Sub
        For Each sFile As String In Directory.GetFiles(sTemplate, "*", SearchOption.AllDirectories)
            Dim sTarget As String = System.IO.Path.Combine(sFolder, sFile.Substring(sTemplate.Length).TrimStart(System.IO.Path.DirectorySeparatorChar, "\"c))
            Directory.CreateDirectory(System.IO.Path.GetDirectoryName(sTarget))
            If Not File.Exists(sTarget) Then File.Copy(sFile, sTarget)
        Next
    End Sub

    ''' <summary>
    ''' Gives the network classes of the geodatabase sGeoPath the fields that the project's classes of
    ''' the same name have and they lack, so that a copy keeps every field.
    ''' </summary>
    Public Sub AddSDEFieldsToGeo(ByVal sGeoPath As String)
        For Each sClass As String In New String() {"Nodos", "Arcos", "Parcelas", "Puntos_Z", "Hidrantes", "Tomas_lin"}
            Dim oSource As IFeatureClass = GetFClassFromGeoDataBase(oGlobals.sGeoPath, sClass, False)
            Dim oTarget As IFeatureClass = GetFClassFromGeoDataBase(sGeoPath, sClass, False)
            If oSource Is Nothing Or oTarget Is Nothing Then Continue For
            For i As Integer = 0 To oSource.Fields.FieldCount - 1
                Dim oField As IField = oSource.Fields.Field(i)
                If oField.Type = esriFieldType.esriFieldTypeOID Or oField.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
                MODGIS_F.AddField(oTarget, oField.Name, oField.Type, oField.Length, Nothing, Nothing)
            Next
        Next
    End Sub

    ''' <summary>Copies the features of oFClass meeting sWhere, with the fields both classes have, into the class sName of the geodatabase sGeoPath.</summary>
    Public Sub ExportFCtoFC(ByVal oFClass As IFeatureClass, ByVal sGeoPath As String, ByVal sName As String, ByVal sWhere As String)
        If oFClass Is Nothing Then Exit Sub
        Dim oTarget As IFeatureClass = GetFClassFromGeoDataBase(sGeoPath, sName, True)
        If oTarget Is Nothing Then Exit Sub
        Dim oQF As IQueryFilter = New QueryFilter
        If sWhere <> "" Then oQF.WhereClause = sWhere
        Dim oCursor As IFeatureCursor = oFClass.Search(oQF, False)
        Dim oInsert As IFeatureCursor = oTarget.Insert(True)
        Dim oFeature As IFeature = oCursor.NextFeature
        Do While Not oFeature Is Nothing
            Dim oBuffer As IFeatureBuffer = oTarget.CreateFeatureBuffer
            oBuffer.Shape = oFeature.ShapeCopy
            CopyValues(oFeature, oBuffer)
            oInsert.InsertFeature(oBuffer)
            oFeature = oCursor.NextFeature
        Loop
        oInsert.Flush()
        If Marshal.IsComObject(oInsert) Then Marshal.FinalReleaseComObject(oInsert)
    End Sub

    ''' <summary>
    ''' Copies the rows of oTable meeting sWhere into the table sName of the geodatabase sGeoPath;
    ''' with bVaciar its rows are deleted first.
    ''' </summary>
    Public Sub ExportTabtoTab(ByVal oTable As ITable, ByVal sGeoPath As String, ByVal sName As String, ByVal sWhere As String, ByVal bVaciar As Boolean)
        If oTable Is Nothing Then Exit Sub
        Dim oTarget As ITable = GetTableFromGeoDataBase(sGeoPath, sName)
        If oTarget Is Nothing Then Exit Sub
        If bVaciar Then
            Dim oDel As ICursor = oTarget.Update(Nothing, False)
            Do While Not oDel.NextRow Is Nothing
                oDel.DeleteRow()
            Loop
        End If
        Dim oQF As IQueryFilter = New QueryFilter
        If sWhere <> "" Then oQF.WhereClause = sWhere
        Dim oCursor As ICursor = oTable.Search(oQF, False)
        Dim oInsert As ICursor = oTarget.Insert(True)
        Dim oRow As IRow = oCursor.NextRow
        Do While Not oRow Is Nothing
            Dim oBuffer As IRowBuffer = oTarget.CreateRowBuffer
            CopyValues(oRow, oBuffer)
            oInsert.InsertRow(oBuffer)
            oRow = oCursor.NextRow
        Loop
        oInsert.Flush()
    End Sub

    ''' <summary>
    ''' Copies into the class sName of sGeoPath the uncultivable areas of the project that touch the
    ''' plots of the class sParcelasPath (a geodatabase path followed by the class name).
    ''' </summary>
    Public Sub ExportIncultivables(ByVal sParcelasPath As String, ByVal sGeoPath As String, ByVal sName As String)
        Dim oInc As IFeatureClass = GetFClassFromGeoDataBase(oGlobals.sGeoPath, "Incultivables", False)
        If oInc Is Nothing Then Exit Sub
        sParcelasPath = RutaLocal(sParcelasPath)
        Dim i As Integer = sParcelasPath.IndexOf(".mdb", StringComparison.OrdinalIgnoreCase)
        If i < 0 Then i = sParcelasPath.IndexOf(".gdb", StringComparison.OrdinalIgnoreCase)
        If i < 0 Then Exit Sub
        Dim oParcelas As IFeatureClass = GetFClassFromGeoDataBase(sParcelasPath.Substring(0, i + 4), System.IO.Path.GetFileName(sParcelasPath), True)
        Dim oTarget As IFeatureClass = GetFClassFromGeoDataBase(sGeoPath, sName, True)
        If oParcelas Is Nothing Or oTarget Is Nothing Then Exit Sub
        Dim lOIDs As New HashSet(Of Integer)
        Dim oPCursor As IFeatureCursor = oParcelas.Search(Nothing, False)
        Dim oPar As IFeature = oPCursor.NextFeature
        Dim oInsert As IFeatureCursor = oTarget.Insert(True)
        Do While Not oPar Is Nothing
            Dim oSF As ISpatialFilter = New SpatialFilter
            oSF.Geometry = oPar.ShapeCopy
            oSF.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            Dim oICursor As IFeatureCursor = oInc.Search(oSF, False)
            Dim oI As IFeature = oICursor.NextFeature
            Do While Not oI Is Nothing
                If lOIDs.Add(oI.OID) Then
                    Dim oBuffer As IFeatureBuffer = oTarget.CreateFeatureBuffer
                    oBuffer.Shape = oI.ShapeCopy
                    CopyValues(oI, oBuffer)
                    oInsert.InsertFeature(oBuffer)
                End If
                oI = oICursor.NextFeature
            Loop
            oPar = oPCursor.NextFeature
        Loop
        oInsert.Flush()
    End Sub

    ''' <summary>
    ''' Fills the class Arcos_T again with the arcs of network sRed ("" every network): their shape,
    ''' plan length (Shape_Length) and the fields both classes have. Its rows of that network (all
    ''' with "", or when it has no RED field) are deleted first.
    ''' </summary>
    Public Sub ActualizaTabla_Arcos_T(ByVal sRed As String)
        If Not GetProjectFClasses(False) Then Exit Sub
        Dim oTarget As IFeatureClass = GetFClassFromGeoDataBase(oGlobals.sGeoPath, "Arcos_T", True)
        If oTarget Is Nothing Then Exit Sub
        Dim oQF As IQueryFilter = New QueryFilter
        If sRed <> "" Then oQF.WhereClause = "RED='" & Replace(sRed, "'", "''") & "'"
        Dim oDelFilter As IQueryFilter = IIf(sRed <> "" And oTarget.FindField("RED") >= 0, oQF, Nothing)
        Dim oDel As IFeatureCursor = oTarget.Update(oDelFilter, False)
        Do While Not oDel.NextFeature Is Nothing
            oDel.DeleteFeature()
        Loop
        Dim iLen As Integer = oTarget.FindField("Shape_Length")
        Dim oCursor As IFeatureCursor = oArcFClass.Search(oQF, False)
        Dim oInsert As IFeatureCursor = oTarget.Insert(True)
        Dim oFeature As IFeature = oCursor.NextFeature
        Do While Not oFeature Is Nothing
            Dim oBuffer As IFeatureBuffer = oTarget.CreateFeatureBuffer
            oBuffer.Shape = oFeature.ShapeCopy
            CopyValues(oFeature, oBuffer)
            If iLen >= 0 AndAlso TypeOf oFeature.Shape Is ICurve Then oBuffer.Value(iLen) = CType(oFeature.Shape, ICurve).Length
            oInsert.InsertFeature(oBuffer)
            oFeature = oCursor.NextFeature
        Loop
        oInsert.Flush()
        If Marshal.IsComObject(oInsert) Then Marshal.FinalReleaseComObject(oInsert)
    End Sub

    ''' <summary>Copies the values of the fields both rows have (not the object id nor the shape).</summary>
    Private Shared Sub CopyValues(ByVal oFrom As IRowBuffer, ByVal oTo As IRowBuffer)
        For i As Integer = 0 To oFrom.Fields.FieldCount - 1
            Dim oField As IField = oFrom.Fields.Field(i)
            If oField.Type = esriFieldType.esriFieldTypeOID Or oField.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
            Dim j As Integer = oTo.Fields.FindField(oField.Name)
            If j < 0 Then Continue For
            If oTo.Fields.Field(j).Type = esriFieldType.esriFieldTypeOID Or oTo.Fields.Field(j).Type = esriFieldType.esriFieldTypeGeometry Then Continue For
            oTo.Value(j) = oFrom.Value(i)
        Next
    End Sub

#End Region

End Class
