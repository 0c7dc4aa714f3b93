' Implements an ArcMap tool that places a MacizoV element, always with the properties Tipo and
' Label, on a network branch at a chainage pk. OnClick loads the project feature classes, sets up
' snapping and stores the arcs layer name. OnMouseMove keeps the shared g_MousePoint snapped to
' the cursor, and OnMouseDown reads that point rather than its own X and Y. A left click snapped
' to an arc takes network, branch and arc from the feature; otherwise the network chosen in the
' combo is used. Projects are cached by network id in gm_dicProjectes, and Escape stops editing
' and deactivates the tool.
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
''' Exposed to COM under the GUIDs and ProgId below; the registration functions add it to the ArcMap
''' command category.
''' </summary>
<ComClass(Tool_MacizoV.ClassId, Tool_MacizoV.InterfaceId, Tool_MacizoV.EventsId), _
 ProgId("VELROLIX.Tool_MacizoV")> _
Public NotInheritable Class Tool_MacizoV
    Inherits BaseTool

#Region "COM GUIDs"
    Public Const ClassId As String = "42d1bf00-35e4-446d-8c56-3650e9454fec"
    Public Const InterfaceId As String = "513ebcff-ba09-4981-a8d4-ae443dc1a6ef"
    Public Const EventsId As String = "a45917f1-316b-4d36-8995-231ddc815526"
#End Region

    ''' <summary>
    ''' Set in OnCreate and also copied to the global g_App.
    ''' </summary>
    Dim m_application As IApplication
    ''' <summary>
    ''' Display name of the ARCOS layer, set in OnClick and matched in OnMouseDown against the layer
    ''' prefix of a snap description.
    ''' </summary>
    Private m_arcosLayrName As String

    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    '''          Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' Doubled braces are literal, so for a GUID g the key reads HKEY_CLASSES_ROOT\CLSID\{g}.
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
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Called during COM registration; it only delegates to the category registration.
        ArcGISCategoryRegistration(registerType)
    End Sub

    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    '''          Do not modify the contents of this method with the code editor.
    ''' </summary>
    <ComUnregisterFunctionAttribute(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Called during COM unregistration; it removes the tool from the command category.
        ArcGISCategoryUnregistration(registerType)
    End Sub
#End Region

    Sub New()
        m_category = "" 'localizable text
        m_caption = "Colocar Macizo Vertical"  'localizable text 
        m_message = "Colocar Macizo Vertical"  'localizable text
        m_toolTip = "Colocar Macizo Vertical" 'localizable text
        m_name = ""   'unique id, non-localizable (e.g. "MyCategory_ArcMapTool")
        Dim sToolName As String = "VELROLIX.VELROLIX.Tool_MacizoV" 'IMPORTANT: change here too the project name
        ' Regional texts replace the defaults only when both the uppercased caption and message
        ' keys exist; the tooltip copies the caption.
        If (g_oRegional.dControlTextDic.ContainsKey(UCase(sToolName & ".caption")) And g_oRegional.dControlTextDic.ContainsKey(UCase(sToolName & ".message"))) Then
            m_caption = g_oRegional.GetRegionalText(UCase(sToolName & ".caption"), "", "", "", "")   'localizable text 
            m_toolTip = m_caption
            m_message = g_oRegional.GetRegionalText(UCase(sToolName & ".message"), "", "", "", "")
        End If
        ' Loads Tool_MacizoV.bmp and Tool_MacizoV.cur from embedded resources; a failure is only
        ' traced, keeping a bitmap loaded before a failing cursor.
        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp" 'IMPORTANT: change here too the project name
            m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
            m_cursor = New Cursor(Me.GetType(), Me.GetType().Name + ".cur")
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    ''' <summary>
    ''' Disabled until g_oGlobals has a connection string; then the base state set in OnCreate
    ''' decides.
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
    ''' A Nothing hook leaves the tool uninitialized; otherwise the cast to IApplication throws for
    ''' other types, and the tool is enabled only in ArcMap.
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
    ''' Warns and switches the tool off when the arc class is empty, else configures snapping; the
    ''' layer name is stored either way, and nothing happens if the feature classes fail to load.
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
            m_arcosLayrName = oArcLayr.Name
        End If
    End Sub
    ''' <summary>
    ''' Handles only the left button. On any exception it shows the message and stack trace, frees
    ''' the cursor, empties the project cache and deactivates the tool.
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
                ' No snap target gives Nothing, and the click goes to the combo fallback.
                Dim SnappingResult As ISnappingResult = m_Snapper.Snap(g_MousePoint)
                If SnappingResult IsNot Nothing Then
                    g_MousePoint = SnappingResult.Location

                    Dim listAlims As New System.Collections.Generic.List(Of String)
                    ' For a description "ARCOS: 15" InStr returns 6 and Left keeps ARCOS; snap
                    ' result type 32 forces position 1, giving a zero-length prefix.
                    Dim indexOfSemicolon As Integer = InStr(SnappingResult.Description, ":")
                    If SnappingResult.Type = 32 Then indexOfSemicolon = 1
                    If indexOfSemicolon > 0 Then
                        Dim snapLayer As String = Left(SnappingResult.Description, indexOfSemicolon - 1)
                        ' Case-insensitive match; snaps on other layers fall through to the combo
                        ' fallback.
                        If UCase(snapLayer) = UCase(m_arcosLayrName) Then
                            ' g_MousePoint already holds the snapped location here, so the search
                            ' and the pk use the snapped point.
                            oArcFCursor = SearchFeature(g_oGlobalsArcGis.oArcFClass, g_MousePoint, "", "", -1)
                            oArcFeat = oArcFCursor.NextFeature
                            If oArcFeat IsNot Nothing Then
                                ' RED keys the project cache, IDRamal selects the branch and IDArc
                                ' the arc to measure; only the cursor's first feature is read.
                                Dim sRed As String = oArcFeat.Value(oArcFeat.Fields.FindField("RED"))
                                Dim aut As String = oArcFeat.Value(oArcFeat.Fields.FindField("IDRamal"))
                                Dim sArc As String = oArcFeat.Value(oArcFeat.Fields.FindField("IDArc"))
                                listAlims.Add(oArcFeat.Value(oArcFeat.Fields.FindField("RED")))
                                listAlims = listAlims.Distinct.ToList
                                If gm_dicProjectes.ContainsKey(sRed) Then
                                    oProj = gm_dicProjectes.Item(sRed)
                                Else
                                    oProj = New cProjecte(g_oGlobals.sConnString, sRed, g_oGlobals, 2, False, False, False, True, False, Nothing, False, False)
                                    gm_dicProjectes.Add(sRed, oProj)
                                End If
                                ' Runs on every arc click, for cached and new projects alike, so
                                ' the branch list searched below is reloaded each time.
                                oProj.Get_ListaTab_Ramals(sRed, Nothing)
                                ' Called with project, arc and branch before GetArco2 looks up the
                                ' arc whose pk is measured from the snapped X and Y.
                                g_oGlobalsArcGis.GetArcosVerticesSegments(oProj, Nothing, sArc, aut, True)
                                pk = oProj.GetArco2(sArc).GetPk(g_MousePoint.X, g_MousePoint.Y)
                                Dim oRama As cTab_Ramals = oProj.lTab_Ramals.Find(Function(w) w.IDRamal = aut)
                                ' A branch id missing from the list warns the user and ends the
                                ' click without adding anything.
                                If (oRama IsNot Nothing) Then
                                    g_oGlobalsArcGis.AddElementoPerfilPlanta(oProj, oRama, pk, cGlobalsArcMap.tipoElementPerfilPlanta.MacizoV, "Tipo", "Label", "")
                                    g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
                                Else
                                    MsgBox("No existe ramal o perfil!", MsgBoxStyle.Exclamation, "SIGOPRAM")
                                    If Marshal.IsComObject(oArcFCursor) Then Marshal.FinalReleaseComObject(oArcFCursor)
                                    Exit Sub
                                End If
                            End If
                            ' Reached with or without a feature: frees the cursor and ends the
                            ' click, so arc snaps never reach the fallback.
                            If Marshal.IsComObject(oArcFCursor) Then Marshal.FinalReleaseComObject(oArcFCursor)
                            Exit Sub
                        End If
                    End If
                End If
                'Point not in bar
                Dim sRedCombo As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
                ' Fallback on the combo network; sAut and pk are read after this call, and sAut =
                ' "X" ends the click.
                g_oGlobalsArcGis.GetPerfilRamalPKfromMapPoint(sRedCombo, sAut, pk, False)
                If sAut = "X" Then Exit Sub
                ' With Shift held the user may type a pk, defaulting to the computed one;
                ' non-numeric or cancelled input makes CDbl throw into the Catch.
                If Shift = 1 Then
                    pk = CDbl(InputBox("Entre PK (m)", "SIGOPRAM", CStr(pk)))
                End If
                ' Here the branch list is loaded only when the project is first created.
                If gm_dicProjectes.ContainsKey(sRedCombo) Then
                    oProj = gm_dicProjectes.Item(sRedCombo)
                Else
                    oProj = New cProjecte(g_oGlobals.sConnString, sRedCombo, g_oGlobals, 2, False, False, False, True, False, Nothing, False, False)
                    gm_dicProjectes.Add(sRedCombo, oProj)
                    oProj.Get_ListaTab_Ramals(sRedCombo, Nothing)
                End If
                bNewProjecte = True
                Dim oRama1 As cTab_Ramals = oProj.lTab_Ramals.Find(Function(w) w.IDRamal = sAut)
                g_oGlobalsArcGis.AddElementoPerfilPlanta(oProj, oRama1, pk, cGlobalsArcMap.tipoElementPerfilPlanta.MacizoV, "Tipo", "Label", "")
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            If oArcFCursor IsNot Nothing AndAlso Marshal.IsComObject(oArcFCursor) Then Marshal.FinalReleaseComObject(oArcFCursor)
            gm_dicProjectes.Clear()
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps g_MousePoint snapped for OnMouseDown and moves any line feedback; with no error
    ''' handler, a failure in the transformation or snap reaches the caller.
    ''' </summary>
    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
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
    ''' Mouse up does nothing; all work happens on mouse down.
    ''' </summary>
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub
    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
        ' Escape (key code 27) without modifiers ends editing and switches the tool off; other
        ' keys are ignored.
        If keyCode = 27 And shift = 0 Then
            StopEditing()
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End If
    End Sub
End Class
