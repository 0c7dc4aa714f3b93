' Provides an ArcMap tool that places a node of type "VSP" on an existing arc at the snapped mouse
' position. OnClick prepares the session: it clears the shared project dictionary, loads the
' project feature classes and sets up snapping, or deactivates the tool when the arc feature class
' is empty. OnMouseMove keeps the shared g_MousePoint snapped, and OnMouseDown builds the node
' from that stored point rather than from its own X and Y. The class shares state with other tools
' through globals such as g_MousePoint, g_pNewlinefeedback, m_Snapper and gm_dicProjectes.
Option Strict Off
Option Explicit On


Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Data.OleDb
Imports ESRI.ArcGIS.Controls

<ComClass(ToolVSP.ClassId, ToolVSP.InterfaceId, ToolVSP.EventsId), _
 System.Runtime.InteropServices.ProgId("VELROLIX.ToolVSP")> _
Public NotInheritable Class ToolVSP
    Inherits BaseTool

#Region "Class Constructor"

    Public Sub New()

        m_category = ""  'localizable text
        m_caption = "Coloca Nodo VSP"
        m_message = ""
        m_toolTip = "Coloca Nodo VSP" 'localizable text
        m_name = "" 'unique id, non-localizable (e.g. "MyCategory_MyTool")

        Dim sKey As String = "VELROLIX.ToolVSP"

        ' Regional text replaces the default Spanish labels only when both the caption key and the
        ' message key exist, and the caption is then reused as the tooltip.
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sKey & ".caption")) And _
         g_oRegional.dControlTextDic.ContainsKey(UCase(sKey & ".message")) Then

            m_caption = g_oRegional.GetRegionalText(UCase(sKey & ".caption"), "", "", "", "")
            m_toolTip = m_caption
            m_message = g_oRegional.GetRegionalText(UCase(sKey & ".message"), "", "", "", "")
        End If

        ' The image and cursor come from embedded resources named after the class, here
        ' "ToolVSP.bmp" and "ToolVSP.cur". A load failure is only traced, and the tool is still
        ' built.
        Try
            Dim bitmapResourceName As String = GetType(ToolVSP).Name + ".bmp"
            m_bitmap = New Bitmap(GetType(ToolVSP), bitmapResourceName)
            m_cursor = New System.Windows.Forms.Cursor(GetType(ToolVSP), GetType(ToolVSP).Name + ".cur")

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

#End Region

    Private m_application As IApplication

    ' A creatable COM class must have a Guid attribute to specify 
    'a fixed GUID, and a ProgId attribute to specify the string name 
    'that identifies the class to COM. If either attribute is missing or 
    ' invalid, the class cannot be registered.
    ' DO NOT change the GUID value below, unless you are defining
    ' a different CoClass with the same programmatic identifier (ProgId).

    Public Const ClassId As String = "8e6d3a3a-7d22-4a2d-b5a0-ff809b562c73"
    Public Const InterfaceId As String = "6ba15954-949f-455d-9297-31321174cde8"
    Public Const EventsId As String = "9f6cad0b-c225-4e22-ba4f-ba43d07f5a8b"

    ' These routines are called when the class is registered, or unregistered,
    ' from the Component Category Registrar. Do not modify these routines.
    'Registers the ArcGIS Desktop commands category.
    <System.Runtime.InteropServices.ComRegisterFunction(), System.Runtime.InteropServices.ComVisible(False)> _
     Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ArcGISCategoryRegistration(registerType)
    End Sub

    'Unregisters the ArcGIS Desktop commands category.
    <System.Runtime.InteropServices.ComUnregisterFunction(), System.Runtime.InteropServices.ComVisible(False)> _
     Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces in the format string produce literal braces, so the key becomes
        ' HKEY_CLASSES_ROOT\CLSID\{guid} for the registered type.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' The tool is enabled only when the hook is the ArcMap application. When the hook is Nothing,
    ''' m_enabled keeps its previous value.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook IsNot Nothing Then
            m_application = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If (TypeOf hook Is IMxApplication) Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' The tool stays greyed out until a connection string has been set, whatever OnCreate decided.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled
            End If
        End Get
    End Property

#Region "events"

    Public Overrides Sub OnClick()

        ' The project dictionary is emptied on every activation, so the lookup in OnMouseDown only
        ' finds entries added after this point.
        gm_dicProjectes.Clear()

        If g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic) Then

            ' FeatureCount with a Nothing filter counts every arc. A node needs an arc to sit on,
            ' so an empty class warns the user and deactivates the tool.
            If g_oGlobalsArcGis.oArcFClass.FeatureCount(Nothing) = 0 Then

                MsgBox(g_oRegional.GetRegionalText("spmsg149", "", "", "", ""), MsgBoxStyle.Exclamation, "SIGOPRAM")
                DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
                g_hasMouseMoved = False
            Else
                ' These are the same snapping flags that OnMouseDown sets again after each node is
                ' placed.
                SetSnapEnv(False, True, True, False, False, False, False, False, False, False, False)
            End If

        End If


    End Sub
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

        If Button = 1 Then

            ' The click snaps the point left by the last OnMouseMove, not the X and Y passed here.
            ' If nothing snaps, the click is ignored.
            Dim pSnappingResult As ISnappingResult = m_Snapper.Snap(g_MousePoint)

            If Not pSnappingResult Is Nothing Then
                ' Update the location of the mouse to be that of the snap result
                g_MousePoint = pSnappingResult.Location

                ' A node is created only when this check returns False; otherwise the user is
                ' warned that the point is already a node.
                If Not ChequeaSiPuntoSobreVariosArcos(g_MousePoint, False) Then

                    Dim iCount As Integer = -1
                    Dim oFcursor As IFeatureCursor

                    If oFcursor IsNot Nothing Then
                        If System.Runtime.InteropServices.Marshal.IsComObject(oFcursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFcursor)
                    End If

                    oFcursor = SearchFeature(g_oGlobalsArcGis.oArcFClass, g_MousePoint, "", "", iCount)

                    ' Only the first arc found at the point is used. When no arc is found, the
                    ' cursor is released and the click ends.
                    Dim oArcFeat As IFeature = oFcursor.NextFeature
                    If oArcFeat Is Nothing Then
                        If System.Runtime.InteropServices.Marshal.IsComObject(oFcursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFcursor)
                        Exit Sub
                    End If
                    ' The trailing & "" turns a null RED value into an empty string, so it can
                    ' serve as a dictionary key.
                    Dim sNameRed As String = oArcFeat.Value(oArcFeat.Fields.FindField("RED")) & ""

                    If System.Runtime.InteropServices.Marshal.IsComObject(oFcursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFcursor)

                    Dim oProjecte As cProjecte

                    ' TryGetValue leaves oProjecte as Nothing when the network name has no entry,
                    ' and CreaNodo_ then receives Nothing.
                    gm_dicProjectes.TryGetValue(sNameRed, oProjecte)

                    StopEditing()

                    Dim oArcFeatNew As IFeature = Nothing
                    Dim lIdCreat As Long

                    ' CreaNodo_ returns a keyed result, and the "NewIDNode" entry is converted to
                    ' Long implicitly because Option Strict is Off.
                    lIdCreat = CreaNodo_(g_MousePoint, "VSP", oArcFeatNew, "", "", "", g_oGlobalsArcGis.bUse3D, oProjecte, True)("NewIDNode")

                    SetSnapEnv(False, True, True, False, False, False, False, False, False, False, False)

                    ' Only the geography phase is redrawn, which is enough to show the new node.
                    g_oGlobalsArcGis.oMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

                    If System.Runtime.InteropServices.Marshal.IsComObject(oFcursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFcursor)

                Else
                    MsgBox("El punto seleccionado ya es un nodo!", MsgBoxStyle.Exclamation, "Imposible introducir nodo")
                End If

            End If

        Else

            ' Any button other than the left one deactivates the tool.
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)

        End If

    End Sub
    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

        ' The snapped location is stored in the shared g_MousePoint, which OnMouseDown reads on
        ' the next click.
        g_MousePoint = g_oGlobalsArcGis.oMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)
        Dim pSnappingResult As ISnappingResult = m_Snapper.Snap(g_MousePoint)

        m_SnappingFeedback.Update(pSnappingResult, 0)

        If Not pSnappingResult Is Nothing Then
            g_MousePoint = pSnappingResult.Location
        End If

        ' The line feedback belongs to shared state and may be Nothing for this tool, so it is
        ' moved only when it exists.
        If Not g_pNewlinefeedback Is Nothing Then
            g_pNewlinefeedback.MoveTo(g_MousePoint)
        End If
    End Sub
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub
    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
        ' Key code 27 is Escape, and shift = 0 means it only acts when no modifier is held.
        If keyCode = 27 And shift = 0 Then
            StopEditing()
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End If
    End Sub

#End Region

End Class
