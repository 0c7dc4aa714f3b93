' An ArcMap command registered for COM that writes one value, typed by the user, into the Tag_Obra
' field of every selected feature in the layers Ventosas, Desagues, ElementosGenericos and
' Seccionamientos. OnClick asks again until the input is empty or at most seven characters long.
' Each layer is then fetched through GetFlayer with g_oGlobals.sSimulName, its selection set is
' walked with a feature cursor, and each edited feature is stored. The cursor's COM object is
' released before the next layer is handled. The constructor only sets the caption, the message
' and the bitmap the framework shows.
Option Compare Text

Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports Microsoft.Office.Interop
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog

<ComClass("311de3de-2076-4053-91e2-47efafa22e6f", "9be0bcdc-2b79-490f-bac6-182a66924dcf", "2f3a9f00-c90c-4521-8987-fad23fe7fe4d"), ProgId("VELROLIX.cmd_TAG_Asigna")>
Public NotInheritable Class cmd_TAG_Asigna
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand
#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "311de3de-2076-4053-91e2-47efafa22e6f"
    Public Const InterfaceId As String = "9be0bcdc-2b79-490f-bac6-182a66924dcf"
    Public Const EventsId As String = "2f3a9f00-c90c-4521-8987-fad23fe7fe4d"
#End Region

    ''' <summary>
    ''' Sets the base command's display strings, then loads an embedded bitmap named after the class
    ''' plus ".bmp". A missing resource only writes a trace line, so the command is still created
    ''' without an icon.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        MyBase.m_category = "" 'localizable text 
        MyBase.m_caption = "Asignar TAG"  'localizable text 
        MyBase.m_message = "Asigna un TAG a las entidades de tipo 'Ventosa', 'Desague', 'Seccionamiento' o 'Elemento Genérico' seleccionados en planta."  'localizable text 
        MyBase.m_toolTip = "" 'localizable text 
        MyBase.m_name = "" 'unique id, non-localizable (e.g. "ATall_cmd_madeitup")

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    ''' <summary>
    ''' The hook is not kept, and OnClick reaches the map document through g_oGlobalsArcGis.oMxDoc
    ''' instead.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
    End Sub

    Public Overrides Sub OnClick()
' Retry point: input longer than seven characters jumps back here and prompts again. For example,
' "123D0011" (8 characters) asks again, while "123D001" (7) is accepted. Cancel or an empty entry
' gives "" and exits without touching any feature.
Reintenta:
        Dim sValor As String = InputBox("Introduzca TAG_OBRA a asignar a los elementos seleccionados", "SIGOPRAM", "123D001")
        If sValor = "" Then Exit Sub
        If Len(sValor) > 7 Then GoTo Reintenta

        Dim alLayers As New List(Of String)
        alLayers.Add("Ventosas")
        alLayers.Add("Desagues")
        alLayers.Add("ElementosGenericos")
        alLayers.Add("Seccionamientos")


        Dim pSelSet As ISelectionSet
        Dim pCursor As IFeatureCursor
        Dim pFSelection As IFeatureSelection
        Dim pFeatureLayer As IFeatureLayer
        Dim pFeature As IFeature


        ' The feature layer is cast to IFeatureSelection so its current selection set can be
        ' searched with no filter, which gives a cursor over the selected features only. Passing
        ' False asks for a non-recycling cursor, so each NextFeature returns its own object that
        ' can be edited and stored.
        pFeatureLayer = GetFlayer(g_oGlobalsArcGis.oMxDoc, "Ventosas", g_oGlobals.sSimulName, "")
        pFSelection = pFeatureLayer
        pSelSet = pFSelection.SelectionSet
        pSelSet.Search(Nothing, False, pCursor)
        pFeature = pCursor.NextFeature
        Do Until pFeature Is Nothing
            ' FindField looks up the column index by name. Store writes the change back before the
            ' cursor moves on, so every selected feature is saved one at a time.
            pFeature.Value(pFeature.Fields.FindField("Tag_Obra")) = sValor
            pFeature.Store()
            pFeature = pCursor.NextFeature
        Loop
        ' Frees the cursor's COM reference at once, before pCursor is reused by the next layer's
        ' Search.
        If Not pCursor Is Nothing AndAlso Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)

        ' Same steps for the selected Desagues features, with the same value.
        pFeatureLayer = GetFlayer(g_oGlobalsArcGis.oMxDoc, "Desagues", g_oGlobals.sSimulName, "")
        pFSelection = pFeatureLayer
        pSelSet = pFSelection.SelectionSet
        pSelSet.Search(Nothing, False, pCursor)
        pFeature = pCursor.NextFeature
        Do Until pFeature Is Nothing
            pFeature.Value(pFeature.Fields.FindField("Tag_Obra")) = sValor
            pFeature.Store()
            pFeature = pCursor.NextFeature
        Loop
        If Not pCursor Is Nothing AndAlso Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)

        ' Same steps for the selected ElementosGenericos features.
        pFeatureLayer = GetFlayer(g_oGlobalsArcGis.oMxDoc, "ElementosGenericos", g_oGlobals.sSimulName, "")
        pFSelection = pFeatureLayer
        pSelSet = pFSelection.SelectionSet
        pSelSet.Search(Nothing, False, pCursor)
        pFeature = pCursor.NextFeature
        Do Until pFeature Is Nothing
            pFeature.Value(pFeature.Fields.FindField("Tag_Obra")) = sValor
            pFeature.Store()
            pFeature = pCursor.NextFeature
        Loop
        If Not pCursor Is Nothing AndAlso Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)


        ' Same steps for the selected Seccionamientos features, the last of the four layers.
        pFeatureLayer = GetFlayer(g_oGlobalsArcGis.oMxDoc, "Seccionamientos", g_oGlobals.sSimulName, "")
        pFSelection = pFeatureLayer
        pSelSet = pFSelection.SelectionSet
        pSelSet.Search(Nothing, False, pCursor)
        pFeature = pCursor.NextFeature
        Do Until pFeature Is Nothing
            pFeature.Value(pFeature.Fields.FindField("Tag_Obra")) = sValor
            pFeature.Store()
            pFeature = pCursor.NextFeature
        Loop
        If Not pCursor Is Nothing AndAlso Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)

    End Sub
End Class
