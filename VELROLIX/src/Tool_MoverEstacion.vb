' Provides an ArcMap tool that moves a station point onto an arc in two steps. OnClick loads the
' project feature classes, refuses to start when the node class is empty and sets up snapping. The
' first mouse-down snaps to an ESTACIONES feature, records its class, OID and RED value, and
' starts a rubber-band line. Mouse moves keep a snapped map point and that line following the
' cursor. A Shift+release on an ARCOS feature gets the arc's network, branch and arc ids, finds or
' builds that network's cProjecte, and passes everything to MovelElementoPerfilPlanta before
' returning to station picking. Option Compare Text makes the string tests below, such as sFClass
' = "ARCOS", case-insensitive.
Option Compare Text

Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Display

''' <summary>
''' Exposed to COM under the GUIDs below so ArcMap can create it by ProgId; as a BaseTool it
''' receives map mouse and key events while it is the active tool.
''' </summary>
<ComClass( _
     Tool_MoverEstacion.ClassId, Tool_MoverEstacion.InterfaceId, Tool_MoverEstacion.EventsId), _
 ProgId("VELROLIX.Tool_MoverEstacion")> Public NotInheritable Class Tool_MoverEstacion
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "b52821f1-6d0f-4866-899e-2b16fa8b6964"
    Public Const InterfaceId As String = "7f77ddd9-1d49-4971-ace8-9bdff9499aa8"
    Public Const EventsId As String = "23ad2bce-4710-4730-ac20-d671518d1702"
#End Region

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs when the assembly is registered for COM and adds the class to the ArcMap commands
    ''' component category.
    ''' </summary>
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces are format escapes, so the key ends in the class GUID wrapped in
        ' single braces, e.g. HKEY_CLASSES_ROOT\CLSID\{guid}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region

#Region "Class Constructor"

    Private m_application As ESRI.ArcGIS.Framework.IApplication
    ''' <summary>
    ''' True while the tool waits for a station pick; False after one is picked, while it waits for
    ''' a Shift+release on an arc. OnClick and a completed move set it back to True.
    ''' </summary>
    Private m_selectionMode As Boolean = True
    ''' <summary>
    ''' Class and OID of the picked station, set in OnMouseDown and read in OnMouseUp to say which
    ''' feature MovelElementoPerfilPlanta moves.
    ''' </summary>
    Private m_SelectedFClass As String
    Private m_SelectedFeatureOID As Long
    ''' <summary>
    ''' RED attribute of the picked station, kept alongside the pending move.
    ''' </summary>
    Private m_ClickedRed As String

    Public Sub New()
        MyBase.New()
        MyBase.m_category = "" 'localize text
        MyBase.m_caption = "Mover Estación"   'localize text 
        MyBase.m_message = "Mover Estación" 'localize text to description/objective of tool
        MyBase.m_toolTip = "" 'localize text
        MyBase.m_name = "" 'unique id, non-localizable 
        Dim sId As String = "VELROLIX.Tool_MoverEstacion"
        ' Both the caption and message keys must exist before either is replaced; the tooltip then
        ' mirrors the caption. E.g. the keys looked up are "VELROLIX.TOOL_MOVERESTACION.CAPTION"
        ' and "...MESSAGE".
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sId & ".caption")) And g_oRegional.dControlTextDic.ContainsKey(UCase(sId & ".message")) Then
            MyBase.m_caption = g_oRegional.GetRegionalText(UCase(sId & ".caption"))
            MyBase.m_toolTip = MyBase.m_caption
            MyBase.m_message = g_oRegional.GetRegionalText(UCase(sId & ".message"))
        End If

        Try
            Dim bitmapResourceName As String = Me.GetType().Name & ".bmp"
            ' Resources are named after the type, Tool_MoverEstacion.bmp and .cur. If the bitmap
            ' loads but the cursor does not, the bitmap is kept and the default cursor is used.
            MyBase.m_bitmap = New Drawing.Bitmap(Me.GetType(), bitmapResourceName)
            MyBase.m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name & ".cur")
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' The base enabled state is passed through when a connection string is set; without one the
    ''' tool is disabled.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            'Determine if this tool should be enabled based upon the application's state
            'The App checks other conditions       
            If (g_oGlobals.sConnString Is Nothing) Then
                ' Without a connection string there is no project database to work on, so the tool
                ' stays off whatever state the base class reports.
                Enabled = False
            Else
                Enabled = MyBase.Enabled
            End If
        End Get
    End Property

#Region "Overridden Class Methods"
    ''' <summary>
    ''' Occurs when this tool is created
    ''' </summary>
    ''' <param name="hook">Instance of the application</param>
    ''' <remarks></remarks>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If (Not hook Is Nothing) Then
            ' The hook is cast without a type test. A null hook leaves m_application unset and
            ' m_enabled at its base default, and only an IMxApplication host enables the tool.
            m_application = CType(hook, ESRI.ArcGIS.Framework.IApplication)
            m_application = CType(hook, ESRI.ArcGIS.Framework.IApplication)
            g_App = m_application


            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If

    End Sub


    ''' <summary>
    ''' Occurs when this tool is clicked
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub OnClick()

        ' Called with the license flag here but with False in OnMouseDown. When it returns False
        ' the click does nothing and m_selectionMode keeps its previous value.
        If g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic) Then
            ' A Nothing filter counts every feature, so an empty node class shows a warning and
            ' deactivates the tool before any picking starts.
            If g_oGlobalsArcGis.oNodFClass.FeatureCount(Nothing) = 0 Then 'sense nodes
                MsgBox(g_oRegional.GetRegionalText("spmsg149"), MsgBoxStyle.Exclamation, "SIGOPRAM")
                DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
                Exit Sub
            End If
            m_selectionMode = True
            ' Snapping is set for picking a station, with only the last flag on. OnMouseDown
            ' switches to the second flag alone once a station is chosen.
            SetSnapEnv(False, False, False, False, False, False, False, False, False, False, True)
        End If

    End Sub

    ''' <summary>
    ''' Occurs when this tool receives a mouse down event
    ''' </summary>
    ''' <param name="Button"></param>
    ''' <param name="Shift"></param>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <remarks></remarks>
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try

            If g_oGlobalsArcGis.GetProjectFClasses(False) Then

                ' Maps the uppercased display name of each layer found to its feature-class name,
                ' so a snap hit can be traced back to a class. If the layer is not in the map the
                ' dictionary stays empty and every click exits early.
                Dim dFeatSelList As New Dictionary(Of String, String)

                Dim sFeatClassList As New List(Of String)
                sFeatClassList.Add("ESTACIONES")

                For Each sFClass As String In sFeatClassList
                    Dim olayer As ILayer
                    olayer = GetFlayer(sFClass)
                    If Not (olayer Is Nothing) Then dFeatSelList.Add(UCase(olayer.Name), sFClass)
                Next


                If m_selectionMode Then

                    ' Snaps the point last stored by OnMouseMove rather than the X, Y arguments;
                    ' when nothing snaps, the click is ignored.
                    Dim pSnappingResult As ISnappingResult = m_Snapper.Snap(g_MousePoint)
                    If pSnappingResult Is Nothing Then Exit Sub
                    g_MousePoint = pSnappingResult.Location
                    Dim iDescr As Integer
                    iDescr = InStr(pSnappingResult.Description, ":")
                    If iDescr > 0 Then
                        ' The layer name is the text before the first colon of the snap
                        ' description, e.g. "Estaciones:Vertex" gives "ESTACIONES".
                        Dim sLayerName = UCase(Left(pSnappingResult.Description, InStr(pSnappingResult.Description, ":") - 1))
                        Dim sFClass As String = ""
                        dFeatSelList.TryGetValue(sLayerName, sFClass)
                        ' An unknown layer leaves sFClass as Nothing, and in VB Nothing = "" is
                        ' True, so hits on other layers exit here.
                        If sFClass = "" Then Exit Sub
                        'end layer check
                        Dim pFeatureCursor As IFeatureCursor
                        'Dentro de capa, estaciones
                        If (sFClass = "ESTACIONES") Then

                            Dim pFeature As IFeature
                            Dim pFeatClass As IFeatureClass
                            Dim pEstacionesFeatureClass As IFeatureClass

                            pFeatClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, sFClass, True)
                            pEstacionesFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, sFClass, True)
                            ' Only the first feature from the cursor at the snapped point is used.
                            ' The COM cursor is released at once rather than left for garbage
                            ' collection.
                            pFeatureCursor = SearchFeature(pEstacionesFeatureClass, g_MousePoint, "", "", -1)
                            pFeature = pFeatureCursor.NextFeature
                            If System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)

                            m_ClickedRed = pFeature.Value(pFeature.Fields.FindField("RED"))
                            m_SelectedFClass = sFClass
                            m_SelectedFeatureOID = pFeature.OID

                            ' Switches to target mode, starts the rubber-band line at the
                            ' station's snapped location and changes snapping for picking the arc.
                            m_selectionMode = False
                            FeedBackLineDraw2(g_MousePoint)
                            SetSnapEnv(False, True, False, False, False, False, False, False, False, False, False)
                        Else
                            If System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursor)
                            MsgBox("Debe clickar sobre un punto de la capa 'Estaciones'", vbInformation, "SIGOPRAM")
                            Exit Sub
                        End If
                    End If
                End If

            End If


        Catch ex As Exception
            ' Any failure here, including a missing feature or field, is reported with its stack
            ' trace instead of propagating to ArcMap.
            MsgBox(ex.Message & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Occurs when this tool receives a mouse move event
    ''' </summary>
    ''' <param name="Button"></param>
    ''' <param name="Shift"></param>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <remarks></remarks>
    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        ' Converts pixel coordinates to map coordinates and stores them globally, because the
        ' mouse-down and mouse-up handlers snap this stored point instead of converting their own
        ' X, Y.
        g_MousePoint = g_oGlobalsArcGis.oMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)
        Dim pSnappingResult As ISnappingResult = m_Snapper.Snap(g_MousePoint)
        'Update the feedback. SnapTooltip represents an instance of the SnapTooltip object
        'that is used to display the snapping type and feedback symbology when this object
        'snaps (for example, "Endpoint" displayed with a 'x' next to the snap location)
        'The 2nd argument allows an x,y offset position for the tooltip.
        m_SnappingFeedback.Update(pSnappingResult, 0)
        ' With no snap the unsnapped map point is kept, so the line still follows the cursor.
        If Not pSnappingResult Is Nothing Then g_MousePoint = pSnappingResult.Location()
        ' The rubber-band line only exists between a station pick and the end of the move, so the
        ' move is skipped at other times.
        If g_pNewlinefeedback IsNot Nothing Then g_pNewlinefeedback.MoveTo(g_MousePoint)
    End Sub

    ''' <summary>
    ''' Occurs when this tool receives a mouse up event
    ''' </summary>
    ''' <param name="Button"></param>
    ''' <param name="Shift"></param>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <remarks></remarks>
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Dim pFeature As IFeature
        Dim sIDRamal As String
        Dim sIDRed As String

        Dim dFeatSelList As New Dictionary(Of String, String)

        Dim sFeatClassList As New List(Of String)
        sFeatClassList.Add("ARCOS")

        For Each sFClass As String In sFeatClassList
            Dim olayer As ILayer
            olayer = GetFlayer(sFClass)
            If Not (olayer Is Nothing) Then dFeatSelList.Add(UCase(olayer.Name), sFClass)
        Next

        ' Shift = 1 means the Shift key is held. Releases without it, or before a station is
        ' picked, are ignored and the pending pick stays active.
        If Shift = 1 And Not m_selectionMode Then
            Dim aReds As New List(Of String)
            Dim pSnappingResult As ISnappingResult = m_Snapper.Snap(g_MousePoint)
            If pSnappingResult Is Nothing Then Exit Sub
            FeedBackLineDraw2(g_MousePoint)
            g_MousePoint = pSnappingResult.Location()
            Dim iDescr As Integer
            'Check if user clicks in "ARCOS"
            iDescr = InStr(pSnappingResult.Description, ":")
            If iDescr > 0 Then
                Dim sFClass As String = ""
                Dim sLayerName = UCase(Left(pSnappingResult.Description, iDescr - 1))
                dFeatSelList.TryGetValue(sLayerName, sFClass)
                If sFClass = "" Then Exit Sub
                'end layer check
                If (sFClass = "ARCOS") Then
                    Dim pFeatureClass As IFeatureClass
                    Dim ArcosFCursor As IFeatureCursor
                    ' Uses the arc class already loaded by GetProjectFClasses rather than opening
                    ' it by path.
                    pFeatureClass = g_oGlobalsArcGis.oArcFClass
                    ArcosFCursor = SearchFeature(pFeatureClass, g_MousePoint, "", "", -1)
                    pFeature = ArcosFCursor.NextFeature
                    If System.Runtime.InteropServices.Marshal.IsComObject(ArcosFCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(ArcosFCursor)
                    If pFeature Is Nothing Then
                        Exit Sub
                    End If
                    ' Network, branch and arc ids of the target arc. A missing field makes
                    ' FindField return -1, and reading that index throws.
                    sIDRed = pFeature.Value(pFeature.Fields.FindField("RED"))
                    sIDRamal = pFeature.Value(pFeature.Fields.FindField("IDRamal"))
                    Dim m_ClickedArc As String = pFeature.Value(pFeature.Fields.FindField("IDArc"))
                    aReds.Add(pFeature.Value(pFeature.Fields.FindField("RED")))
                    aReds = aReds.Distinct.ToList
                    Dim oProjecte As cProjecte
                    ' Projects are cached per network id in gm_dicProjectes. A new one is built
                    ' once, added to the cache and then loads its branch table, so later moves on
                    ' the same network reuse it.
                    If gm_dicProjectes.ContainsKey(sIDRed) Then
                        oProjecte = gm_dicProjectes(sIDRed)
                    Else
                        oProjecte = New cProjecte(g_oGlobals.sConnString, sIDRed, g_oGlobals, 2, False, False, False, True, False, Nothing, False, False)
                        gm_dicProjectes.Add(sIDRed, oProjecte)
                        oProjecte.Get_ListaTab_Ramals(sIDRed, Nothing)

                    End If
                    ' Ends the rubber-band line before the station is moved.
                    Dim oPolyline As IGeometry = g_pNewlinefeedback.Stop
                    ' Moves the selected station to the snapped point on the chosen arc, passing
                    ' the arc, network and branch ids together with the network's project.
                    g_oGlobalsArcGis.MovelElementoPerfilPlanta(m_SelectedFClass, m_SelectedFeatureOID, g_MousePoint, oProjecte, m_ClickedArc, sIDRed, sIDRamal)
                    ' Clearing the feedback stops OnMouseMove from dragging a line. Together with
                    ' the mode and snapping reset below, this leaves the tool ready to pick the
                    ' next station.
                    g_pNewlinefeedback = Nothing
                    g_hasMouseMoved = False
                    m_selectionMode = True
                    SetSnapEnv(False, False, False, False, False, False, False, False, False, False, True)

                    ' Redraws only the geography phase of the whole view so the moved station
                    ' shows.
                    g_oGlobalsArcGis.oMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Occurs when this tool receives a key down event
    ''' </summary>
    ''' <param name="keyCode"></param>
    ''' <param name="shift"></param>
    ''' <remarks></remarks>
    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
        ' Key code 27 is Escape. It only acts with no modifier held, and it ends the edit session
        ' as well as deactivating the tool.
        If keyCode = 27 And shift = 0 Then
            StopEditing()
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End If
    End Sub


#End Region
End Class
