' Refreshes the local SDO geodatabase of the selected network from the project's current data.
' OnClick builds a cSDO for the network in the combo, loads the project's stations and hydrants,
' then walks five station classes, Hidrantes_SDO and Tomas_Lin_SDO with update cursors, copying
' shape, tags, branch names and pk from the matching project object and showing a message box for
' each unmatched row. Tomas_Lin rows get a new two-point line from hydrant to node. It then calls
' deleteSDO_FClasses and AppendSDO_FClassesContexto and reloads the network's pipe segments.
' Option Compare Text makes every string equality here, including the Find lookups,
' case-insensitive.
Option Compare Text

Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

<ComClass(cmd_ActualizaBD.ClassId, cmd_ActualizaBD.InterfaceId, cmd_ActualizaBD.EventsId), ProgId("VELROLIX.cmd_ActualizaBD")> _
Public NotInheritable Class cmd_ActualizaBD
    Inherits BaseCommand


    Public Const ClassId As String = "4f327ff1-9497-4c1f-9923-e189d29e49d6"
    Public Const InterfaceId As String = "a64c912e-f5ca-4c48-9da0-f1bba6f87f73"
    Public Const EventsId As String = "b43e6321-55ae-4ff6-a75a-1c665adf9216"
    Private m_application As IApplication
    Private m_docEvents As IDocumentEvents_Event

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region


    Public Sub New()
        MyBase.New()

        'Nombre en TOC y Ctrl+Z
        MyBase.m_category = "" 'localize text
        MyBase.m_caption = "Actualiza SDO.FGD" 'OK
        MyBase.m_message = "Reubica Estaciones y Hidrantes actualiza TAG y TAG_OBRA en SDO Local" 'OK
        MyBase.m_toolTip = ""  'localize text
        MyBase.m_name = ""
        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try


    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook IsNot Nothing Then
            m_application = CType(hook, IApplication)

            'Disable if it is not Arcmap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()

        Dim sRED As String
        sRED = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls)
        Dim oSDO As New cSDO(g_oGlobals, sRED)


        'Actualiza y reubica estaciones
        oSDO.oProjecte.Get_ListaEstaciones(oSDO.oProjecte.sRED)
        ' lEstaciones is read only after Get_ListaEstaciones has filled it for oProjecte.sRED;
        ' every station lookup below searches this list.
        Dim lListaEstacionesSig As List(Of cEstaciones)
        lListaEstacionesSig = oSDO.oProjecte.lEstaciones


        'Descartamos Válvulas, Macromedidores TAG_OBRa
        Dim lSDOClassesEstaciones As New List(Of String)
        lSDOClassesEstaciones.Add("Estaciones_SDO")
        lSDOClassesEstaciones.Add("Desagues_SDO")
        lSDOClassesEstaciones.Add("Ventosas_SDO")
        lSDOClassesEstaciones.Add("Genericas_SDO")
        lSDOClassesEstaciones.Add("Seccionamientos_SDO")

        ' Each listed class is updated the same way; only the id field name differs.
        For Each sSDOEstacionClass As String In lSDOClassesEstaciones
            Dim oSpaFil As IQueryFilter = New QueryFilter

            ' Single quotes in the network name are doubled to keep the literal valid, e.g.
            ' L'Horta becomes Red='L''Horta'; only rows of this network are visited.
            oSpaFil.WhereClause = "Red='" & Replace(sRED, "'", "''") & "'"
            Dim oEstacFeatClass As IFeatureClass = oSDO.oSDOFWS.OpenFeatureClass(sSDOEstacionClass)
            Dim oEstacFCursor As IFeatureCursor
            ' Recycling is False, so each NextFeature returns its own feature that can be edited
            ' and written back with Store inside the loop.
            oEstacFCursor = oEstacFeatClass.Update(oSpaFil, False)
            '20141022 -1 ampliar lista de campos a actualizar
            Dim oEstacFeature As IFeature
            oEstacFeature = oEstacFCursor.NextFeature
            Dim sField_ID As String = "idEstacion"
            ' Estaciones_SDO keys on ID and the other four classes on idEstacion; the class-name
            ' test ignores case under Option Compare Text.
            If sSDOEstacionClass = "Estaciones_SDO" Then sField_ID = "ID"
            Do Until oEstacFeature Is Nothing
                Dim iIdEstacion As Integer = oEstacFeature.Value(oEstacFeature.Fields.FindField(sField_ID))
                ' A null TAG_OBRA or TAG (e.g. a station not yet tagged) reads as "".
                Dim sTAG_OBRA As String = sNZ(oEstacFeature.Value(oEstacFeature.Fields.FindField("TAG_OBRA")))
                Dim sTAG As String = sNZ(oEstacFeature.Value(oEstacFeature.Fields.FindField("TAG")))
                Dim oEstac As cEstaciones
                ' Find returns the first project station with that id, or Nothing.
                oEstac = lListaEstacionesSig.Find(Function(w) w.ID = iIdEstacion)

                If Not oEstac Is Nothing Then
                    ' The project geometry replaces the SDO shape, relocating the point, and TAG,
                    ' TAG_Obra, Ramal and pk are overwritten with project values.
                    oEstacFeature.Shape = oEstac.Shape
                    oEstacFeature.Value(oEstacFeature.Fields.FindField("TAG")) = oEstac.tag
                    oEstacFeature.Value(oEstacFeature.Fields.FindField("TAG_Obra")) = oEstac.tag_obra
                    oEstacFeature.Value(oEstacFeature.Fields.FindField("Ramal")) = oEstac.Ramal
                    Dim oTabRamals As cTab_Ramals
                    ' ramal_explotacio comes from NomRamal_Explota of the branch row keyed by the
                    ' station's IDRamal, not from its Ramal text.
                    oTabRamals = oSDO.oProjecte.dicTabRamals(oEstac.IDRamal)
                    Dim sRamal As String
                    sRamal = oTabRamals.NomRamal_Explota
                    oEstacFeature.Value(oEstacFeature.Fields.FindField("ramal_explotacio")) = sRamal
                    oEstacFeature.Value(oEstacFeature.Fields.FindField("pk")) = oEstac.pk
                    oEstacFeature.Store()
                Else
                    ' An unmatched row keeps its old values and raises its own dialog, so many
                    ' unmatched rows mean many dialogs.
                    MsgBox("Estacion SDO Id/TAG_OBRA/TAG=" & iIdEstacion & "/" & sTAG_OBRA & "/" & sTAG & " no encontrada en SIGOPRAM", MsgBoxStyle.Exclamation, "SIGOPRAM")

                End If
                oEstacFeature = oEstacFCursor.NextFeature
            Loop
            ' Only the feature class is released; the loop then opens the next class.
            If Marshal.IsComObject(oEstacFeatClass) Then Marshal.FinalReleaseComObject(oEstacFeatClass)
        Next

        'OK 20141022 Lee Hidrantes y llena la nueva tabla SDO.HidrantesLin_SDo
        oSDO.oProjecte.Get_ListaHidrantes(oSDO.oProjecte.sRED)
        Dim lListaHidrantes As List(Of cHidrantes)
        lListaHidrantes = oSDO.oProjecte.lHidrantes
        Dim oHidranTFeatClass As IFeatureClass = oSDO.oSDOFWS.OpenFeatureClass("Hidrantes_SDO")
        ' A Nothing filter makes the update cursor return every Hidrantes_SDO row, of any network,
        ' unlike the station loop.
        Dim oSpaFil2 As IQueryFilter = Nothing
        Dim oHidranTFCursor As IFeatureCursor
        oHidranTFCursor = oHidranTFeatClass.Update(oSpaFil2, False)

        Dim oHidranTFeature As IFeature
        oHidranTFeature = oHidranTFCursor.NextFeature
        Do Until oHidranTFeature Is Nothing
            Dim sAgrTAG_OBRA As String = sNZ(oHidranTFeature.Value(oHidranTFeature.Fields.FindField("tag_obra")))
            Dim sAgrTAG_ESTACIO As String = sNZ(oHidranTFeature.Value(oHidranTFeature.Fields.FindField("tag_estacio")))
            ' A hydrant row matches the project hydrant whose Agrupacio equals its tag_obra;
            ' tag_estacio is only read for the message and is then overwritten with TAG.
            Dim oHidran As cHidrantes = lListaHidrantes.Find(Function(w) w.Agrupacio = sAgrTAG_OBRA)
            If Not oHidran Is Nothing Then
                oHidranTFeature.Shape = oHidran.Shape
                oHidranTFeature.Value(oHidranTFeature.Fields.FindField("tag_estacio")) = oHidran.TAG
                oHidranTFeature.Value(oHidranTFeature.Fields.FindField("ramal")) = oHidran.Ramal
                Dim oTabRamals As cTab_Ramals
                oTabRamals = oSDO.oProjecte.dicTabRamals(oHidran.idRamal)
                Dim sRamal As String
                sRamal = oTabRamals.NomRamal_Explota
                oHidranTFeature.Value(oHidranTFeature.Fields.FindField("ramal_explotacio")) = sRamal
                oHidranTFeature.Value(oHidranTFeature.Fields.FindField("pk")) = oHidran.pK
                oHidranTFeature.Store()

            Else

                MsgBox("Hidrante SDO Tag_obra=" & sAgrTAG_OBRA & "/" & sAgrTAG_ESTACIO & "  no encontrada en SIGOPRAM", vbExclamation, "SIGOPRAM")
            End If
            oHidranTFeature = oHidranTFCursor.NextFeature
        Loop
        If Marshal.IsComObject(oHidranTFeatClass) Then Marshal.FinalReleaseComObject(oHidranTFeatClass)

        'Actualiza/relocaliza Tomas_Lin
        oHidranTFeatClass = oSDO.oSDOFWS.OpenFeatureClass("Tomas_Lin_SDO")
        oHidranTFCursor = oHidranTFeatClass.Update(oSpaFil2, False)
        oHidranTFeature = oHidranTFCursor.NextFeature
        Do Until oHidranTFeature Is Nothing
            Dim sExplotacio As String
            Dim sAgrufacio As String
            sAgrufacio = sNZ(oHidranTFeature.Value(oHidranTFeature.Fields.FindField("Agrupacio")))
            sExplotacio = sNZ(oHidranTFeature.Value(oHidranTFeature.Fields.FindField("Explotacio")))
            Dim sSOR_TAG_Original As String
            sSOR_TAG_Original = sNZ(oHidranTFeature.Value(oHidranTFeature.Fields.FindField("sor_tag")))
            Dim sNodeTom As String
            ' A row whose Explotacio has no entry in lTomas_lin (e.g. of another network) gets no
            ' node and is reported as not found, like a row without its hydrant.
            sNodeTom = oSDO.oProjecte.lTomas_lin.Find(Function(w) w.EXPLOTACIO = sExplotacio)?.IDNode
            Dim oHidran As cHidrantes = lListaHidrantes.Find(Function(w) w.Agrupacio = sAgrufacio)
            ' Both the hydrant and the node must be found; either missing gives the not-found
            ' message and the row is left as it was.
            If Not oHidran Is Nothing AndAlso Not sNodeTom Is Nothing Then
                ' The new sor_tag is the hydrant TAG followed by the last four characters of the
                ' old one, e.g. TAG H12 and old XX-0005 give H120005; an old value shorter than
                ' four characters is appended whole.
                oHidranTFeature.Value(oHidranTFeature.Fields.FindField("sor_tag")) = oHidran.TAG & Right(sSOR_TAG_Original, 4)
                oHidranTFeature.Value(oHidranTFeature.Fields.FindField("ramal")) = oHidran.Ramal

                Dim oTabRamals As cTab_Ramals
                oTabRamals = oSDO.oProjecte.dicTabRamals(oHidran.idRamal)
                Dim sRamal As String
                sRamal = oTabRamals.NomRamal_Explota
                oHidranTFeature.Value(oHidranTFeature.Fields.FindField("ramal_explotacio")) = sRamal
                oHidranTFeature.Value(oHidranTFeature.Fields.FindField("pk")) = oHidran.pK

                ' The new shape is a polyline from the hydrant's X,Y to the node's X,Y, replacing
                ' the stored line.
                Dim oHidranPt As IPoint = New ESRI.ArcGIS.Geometry.Point
                Dim oNodePt As IPoint = New ESRI.ArcGIS.Geometry.Point
                Dim oLin As IPolyline = New ESRI.ArcGIS.Geometry.Polyline
                oHidranPt.PutCoords(oHidran.X, oHidran.Y)
                Dim oNodo As cNodos
                ' The node is found by matching IDNode as text, case ignored.
                oNodo = oSDO.oProjecte.lNodes.Find(Function(w) w.IDNode = sNodeTom)
                oNodePt.PutCoords(oNodo.X, oNodo.Y)
                oLin.FromPoint = oHidranPt
                oLin.ToPoint = oNodePt

                oHidranTFeature.Shape = oLin
                oHidranTFeature.Store()
            Else

                MsgBox("Hidrante SDO Tag_obra=" & sAgrufacio & "/" & sSOR_TAG_Original & "  no encontrada en SIGOPRAM", vbExclamation, "SIGOPRAM")
            End If
            oHidranTFeature = oHidranTFCursor.NextFeature
        Loop
        If Marshal.IsComObject(oHidranTFeatClass) Then Marshal.FinalReleaseComObject(oHidranTFeatClass)

        'Elimina y sustituye la Linea de Tomas
        oSDO.deleteSDO_FClasses(True, False)
        oSDO.AppendSDO_FClassesContexto(True)


        'Borra TramosTuberiasLin_SDO  y vuelve a Cargar Tuberias completas!!! 
        Dim oWspace As IWorkspace
        oWspace = oSDO.oSDOFWS
        ' All pipe-segment rows of oSDO.Red are removed before appendFClass_TramosTuberias_SDO
        ' reloads them from lTramosTuberias; in the reverse order the freshly appended rows would
        ' be deleted too.
        oWspace.ExecuteSQL("DELETE from TramosTuberiasLin_SDO where Red='" & Replace(oSDO.Red, "'", "''") & "'")
        oSDO.appendFClass_TramosTuberias_SDO(oSDO.lTramosTuberias)

        ' Reached only when no earlier step threw; rows already stored stay written either way.
        MsgBox("Proceso Concluido!", MsgBoxStyle.Information, "SIGOPRAM")
    End Sub

    ''' <summary>
    ''' A field value as text; a null (DBNull or Nothing) gives "".
    ''' </summary>
    Private Function sNZ(ByVal oValor As Object) As String
        If oValor Is Nothing OrElse IsDBNull(oValor) Then Return ""
        Return CStr(oValor)
    End Function

    Public Overloads Sub OnNewDocument()
    End Sub
End Class
