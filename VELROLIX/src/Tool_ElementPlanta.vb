' Implements an ArcMap tool that places a generic element, with two user-typed properties, on a
' network branch at a chainage pk, for both profile and plan. OnClick loads the project feature
' classes, sets up snapping and stores the arcs layer name. OnMouseMove keeps the shared
' g_MousePoint snapped to the cursor, and OnMouseDown reads that point rather than its own X and
' Y, so a move must come before a click. A left click snapped to an arc of that layer takes the
' network, branch and arc from the feature; any other left click falls back to the network chosen
' in the combo. Projects are cached by network id in gm_dicProjectes.
Option Compare Text
Option Explicit On
Imports System.Collections.Generic
Imports System.Linq
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.esriSystem

''' <summary>
''' Exposed to COM under the GUIDs and ProgId below so ArcMap can create it; the registration
''' functions further down add it to the ArcMap command category.
''' </summary>
<ComClass(Tool_ElementPlanta.ClassId, Tool_ElementPlanta.InterfaceId, Tool_ElementPlanta.EventsId), _
 ProgId("VELROLIX.Tool_ElementPlanta")> _
Public NotInheritable Class Tool_ElementPlanta
    Inherits BaseTool

#Region "COM GUIDs"
    Public Const ClassId As String = "d2d969eb-93d9-48a0-8ad3-529d92eb2ef4"
    Public Const InterfaceId As String = "9a1d6e67-b50c-426a-b506-a035cba8fe43"
    Public Const EventsId As String = "27943da8-2635-47a5-a767-611a0c6b77d4"
#End Region

    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    '''          Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' Doubled braces are literal in String.Format, so for a GUID g the key reads
        ' HKEY_CLASSES_ROOT\CLSID\{g}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    '''          Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    '''          Do not modify the contents of this method with the code editor.
    ''' </summary>
    <ComRegisterFunctionAttribute(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(registerType As Type)
        ' Called during COM registration of the assembly; it only delegates to the category
        ' registration above.
        ArcGISCategoryRegistration(registerType)
    End Sub

    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    '''          Do not modify the contents of this method with the code editor.
    ''' </summary>
    <ComUnregisterFunctionAttribute(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(registerType As Type)
        ' Called during COM unregistration; it removes the tool from the same command category.
        ArcGISCategoryUnregistration(registerType)
    End Sub
#End Region

    ''' <summary>
    ''' Default values for the two properties; each click overwrites them with what the user typed,
    ''' so the next prompt offers the last values entered.
    ''' </summary>
    Dim m_prop1 As String = "Tipo"
    Dim m_Prop2 As String = "Label"
    ''' <summary>
    ''' Set in OnCreate and also copied to the global g_App.
    ''' </summary>
    Dim m_application As IApplication
    ''' <summary>
    ''' Display name of the ARCOS feature layer, set in OnClick and compared in OnMouseDown with the
    ''' layer prefix of a snap description; unset until OnClick has loaded the project feature
    ''' classes.
    ''' </summary>
    Private m_ArcosLayrName As String

    Sub New()
        m_category = "" 'localizable text
        m_caption = "Insertar elemento genérico en perfil y planta"  'localizable text 
        m_message = "Insertar elemento genérico en perfil y planta"  'localizable text
        m_toolTip = "Insertar elemento genérico en perfil y planta" 'localizable text
        m_name = ""   'unique id, non-localizable (e.g. "MyCategory_ArcMapTool")
        Dim sToolName As String = "VELROLIX.VELROLIX.Tool_ElementPlanta" 'IMPORTANT: change here too the project name
        ' Regional texts replace the Spanish defaults only when both the caption and message keys
        ' exist, e.g. VELROLIX.VELROLIX.TOOL_ELEMENTPLANTA.CAPTION; the tooltip always copies the
        ' caption.
        If (g_oRegional.dControlTextDic.ContainsKey(UCase(sToolName & ".caption")) And g_oRegional.dControlTextDic.ContainsKey(UCase(sToolName & ".message"))) Then
            m_caption = g_oRegional.GetRegionalText(UCase(sToolName & ".caption"), "", "", "", "")   'localizable text 
            m_toolTip = m_caption
            m_message = g_oRegional.GetRegionalText(UCase(sToolName & ".message"), "", "", "", "")
        End If
        ' Bitmap and cursor are embedded resources named after the class, e.g.
        ' Tool_ElementPlanta.bmp and Tool_ElementPlanta.cur. A failure is only traced, and a
        ' bitmap loaded before a failing cursor is kept.
        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp" 'IMPORTANT: change here too the project name
            m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
            m_cursor = New Cursor(Me.GetType(), Me.GetType().Name + ".cur")
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub
    ''' <summary>
    ''' The tool stays disabled until g_oGlobals has a connection string; after that the base state
    ''' set in OnCreate decides.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled As Boolean
        Get
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled
            End If
        End Get
    End Property

    ''' <summary>
    ''' A Nothing hook leaves the tool uninitialized. Otherwise the hook is cast to IApplication,
    ''' which throws for any other type, and the tool is enabled only inside ArcMap.
    ''' </summary>
    Public Overloads Overrides Sub OnCreate(ByVal hook As Object)
        If (Nothing Is hook) Then 'in ET, hook is nothing
            Exit Sub
        End If
        m_application = CType(hook, IApplication)
        g_App = m_application
        If TypeOf hook Is IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs when the tool is picked. If the arc class holds no features the user is warned and the
    ''' tool is switched off; otherwise snapping is configured. The ARCOS layer name is stored in
    ''' both cases, and nothing happens when the feature classes cannot be loaded.
    ''' </summary>
    Public Overrides Sub OnClick()
        Dim oArcLayr As ILayer
        If g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic) Then
            If g_oGlobalsArcGis.oArcFClass.FeatureCount(Nothing) = 0 Then
                MsgBox(g_oRegional.GetRegionalText("spmsg149", "", "", "", ""), MsgBoxStyle.Exclamation, "SIGOPRAM")
                DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
                g_hasMouseMoved = False
            Else
                SetSnapEnv(False, True, False, False, False, False, False, True, False, False, False)
            End If
            oArcLayr = MODGIS_F.GetFlayer("ARCOS")
            m_ArcosLayrName = oArcLayr.Name
        End If
    End Sub
    ''' <summary>
    ''' Handles only the left button. Any exception shows its message and stack trace, frees the
    ''' cursor, empties the project cache so later clicks rebuild projects from the database, and
    ''' deactivates the tool.
    ''' </summary>
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Dim sAut As String
        Dim oArcFCursor As IFeatureCursor = Nothing
        Dim oArcFeat As IFeature
        Dim bNewProjecte As Boolean = False
        Dim oProj As cProjecte
        Dim pk As Double = -1
        Try
            If Button = 1 Then
                ' Snaps the last mouse-move point again; Nothing means no snap target, and the
                ' click then goes to the combo fallback below.
                Dim SnappingResult As ISnappingResult = m_Snapper.Snap(g_MousePoint)
                If SnappingResult IsNot Nothing Then
                    g_MousePoint = SnappingResult.Location
                    Dim pointResult As New ESRI.ArcGIS.Geometry.Point
                    pointResult = g_MousePoint
                    ' The default text shows the current values, e.g. "Tipo | Label" on first use.
                    Dim resp As String = InputBox("Introduzca 2 Propiedades para el Elemento Generico separadas por '|'." & vbCrLf & _
                                                  "Se corresponderá respectivamente con:" & vbCrLf & _
                                                  "Campos [Prop1] y [Prop2] en capa 'ElementosGenericos'" & vbCrLf & _
                                                  "Campos [Tipo] y [Label] en capa 'Perfiles_Pt'", _
                                                  "SIGOPRAM", m_prop1 & " | " & m_Prop2)
                    ' Cancelling or clearing the box yields an empty string and ends the click
                    ' without adding anything.
                    If resp = "" Then Exit Sub
                    ' For "Valvula | V1" Split gives "Valvula " and " V1", trimmed to Valvula and
                    ' V1. Without a '|' only the first property changes; text after a second '|'
                    ' is ignored.
                    Dim sRes() As String = Split(resp, "|")
                    m_prop1 = Trim(sRes(0))
                    If InStr(resp, "|") <> 0 Then m_Prop2 = Trim(sRes(1))

                    Dim listAlims As New System.Collections.Generic.List(Of String)
                    ' A snap description is read as layer name, colon, detail: for "ARCOS: 15"
                    ' InStr returns 6 and Left takes the 5 characters ARCOS.
                    Dim indexOfSemicolon As Integer = InStr(SnappingResult.Description, ":")
                    ' For snap result type 32 the colon position is overridden with 1, so the
                    ' prefix taken below has zero length.
                    If SnappingResult.Type = 32 Then indexOfSemicolon = 1
                    If indexOfSemicolon > 0 Then
                        Dim snapLayer As String = Left(SnappingResult.Description, indexOfSemicolon - 1)
                        ' The comparison ignores case; a snap on any other layer falls through to
                        ' the combo fallback.
                        If UCase(snapLayer) = UCase(m_ArcosLayrName) Then
                            ' Only the first feature the cursor returns at the snapped point is
                            ' used.
                            oArcFCursor = SearchFeature(g_oGlobalsArcGis.oArcFClass, pointResult, "", "", -1)
                            oArcFeat = oArcFCursor.NextFeature
                            If oArcFeat IsNot Nothing Then
                                ' RED keys the project cache, IDRamal selects the branch in
                                ' lTab_Ramals and IDArc selects the arc whose pk is measured.
                                Dim sRed As String = oArcFeat.Value(oArcFeat.Fields.FindField("RED"))
                                Dim aut As String = oArcFeat.Value(oArcFeat.Fields.FindField("IDRamal"))
                                Dim sArc As String = oArcFeat.Value(oArcFeat.Fields.FindField("IDArc"))
                                listAlims.Add(oArcFeat.Value(oArcFeat.Fields.FindField("RED")))
                                listAlims = listAlims.Distinct.ToList
                                ' A project is built once per network and reused; its branch list
                                ' is loaded only when it is first created, so later clicks search
                                ' the list as loaded then.
                                If gm_dicProjectes.ContainsKey(sRed) Then
                                    oProj = gm_dicProjectes.Item(sRed)
                                Else
                                    oProj = New cProjecte(g_oGlobals.sConnString, sRed, g_oGlobals, 2, False, False, False, True, False, Nothing, False, False)
                                    gm_dicProjectes.Add(sRed, oProj)
                                    oProj.Get_ListaTab_Ramals(sRed, Nothing)
                                End If

                                ' Called with the project, arc and branch before GetArco2 looks
                                ' the arc up; the pk is then measured on that arc from the snapped
                                ' X and Y.
                                g_oGlobalsArcGis.GetArcosVerticesSegments(oProj, Nothing, sArc, aut, True)
                                pk = oProj.GetArco2(sArc).GetPk(pointResult.X, pointResult.Y)
                                ' When the arc's branch id is not in the project's branch list,
                                ' the user is warned and the click ends without adding an element.
                                Dim oRama As cTab_Ramals = oProj.lTab_Ramals.Find(Function(w) w.IDRamal = aut)
                                If (oRama IsNot Nothing) Then
                                    g_oGlobalsArcGis.AddElementoPerfilPlanta(oProj, oRama, pk, cGlobalsArcMap.tipoElementPerfilPlanta.ElementoGenerico, _
                                                                             m_prop1, m_Prop2, "")
                                    ' Redraws the map so the new element shows at once.
                                    g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
                                Else
                                    MsgBox("No existe ramal o perfil!", MsgBoxStyle.Exclamation, "SIGOPRAM")
                                    If Marshal.IsComObject(oArcFCursor) Then Marshal.FinalReleaseComObject(oArcFCursor)
                                    Exit Sub
                                End If
                            End If
                            ' Reached whether or not a feature was found: the cursor is freed and
                            ' the click ends, so an arcs-layer snap never reaches the combo
                            ' fallback.
                            If Marshal.IsComObject(oArcFCursor) Then Marshal.FinalReleaseComObject(oArcFCursor)
                            Exit Sub
                        End If
                    End If
                End If
                'Point not in bar
                Dim sRedCombo As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
                ' Fallback using the network selected in the combo; sAut and pk are read after
                ' this call, and sAut = "X" ends the click.
                g_oGlobalsArcGis.GetPerfilRamalPKfromMapPoint(sRedCombo, sAut, pk, False)
                If sAut = "X" Then Exit Sub
                ' Holding Shift lets the user replace the pk, offered with the computed value; a
                ' cancelled or non-numeric entry makes CDbl throw, and the Catch deactivates the
                ' tool.
                If Shift = 1 Then
                    pk = CDbl(InputBox("Entre PK (m)", "SIGOPRAM", CStr(pk)))
                End If
                ' Same cache lookup as for arc snaps, keyed by the combo network.
                If gm_dicProjectes.ContainsKey(sRedCombo) Then
                    oProj = gm_dicProjectes.Item(sRedCombo)
                Else
                    oProj = New cProjecte(g_oGlobals.sConnString, sRedCombo, g_oGlobals, 2, False, False, False, True, False, Nothing, False, False)
                    gm_dicProjectes.Add(sRedCombo, oProj)
                    oProj.Get_ListaTab_Ramals(sRedCombo, Nothing)
                End If
                bNewProjecte = True
                Dim oRama1 As cTab_Ramals = oProj.lTab_Ramals.Find(Function(w) w.IDRamal = sAut)
                g_oGlobalsArcGis.AddElementoPerfilPlanta(oProj, oRama1, pk, cGlobalsArcMap.tipoElementPerfilPlanta.ElementoGenerico, _
                                                         m_prop1, m_Prop2, "")
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            If oArcFCursor IsNot Nothing AndAlso Marshal.IsComObject(oArcFCursor) Then Marshal.FinalReleaseComObject(oArcFCursor)
            gm_dicProjectes.Clear()
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps g_MousePoint at the snapped cursor position for OnMouseDown and moves any active line
    ''' feedback to it; On Error Resume Next skips failing steps, so a failed snap leaves the
    ''' unsnapped map point.
    ''' </summary>
    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        On Error Resume Next
        g_MousePoint = g_oGlobalsArcGis.oMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)
        Dim SnappingResult As ISnappingResult = m_Snapper.Snap(g_MousePoint)
        m_SnappingFeedback.Update(SnappingResult, 0)

        If SnappingResult IsNot Nothing Then
            g_MousePoint = SnappingResult.Location
        End If

        If g_pNewlinefeedback IsNot Nothing Then
            g_pNewlinefeedback.MoveTo(g_MousePoint)
        End If
    End Sub
    ''' <summary>
    ''' Mouse up and key presses do nothing; all work happens on mouse down.
    ''' </summary>
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub

    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
    End Sub
End Class
