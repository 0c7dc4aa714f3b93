' An ArcMap tool that finds the PK and Ramal of the point clicked on an arc and shows them in the
' frmBuscarPK form if it is open, or else in a message box. OnClick must run first: it loads the
' project feature classes, stops if the arc class is empty, sets up snapping and opens the form.
' OnMouseMove keeps the shared g_MousePoint up to date in map coordinates. OnMouseDown then snaps
' that point, finds the arc feature under it, and builds or refreshes the cached cProjecte for the
' feature's RED value. It then asks that project's arc for the PK at the point.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

<ComClass(ToolBuscaPK.ClassId, ToolBuscaPK.InterfaceId, ToolBuscaPK.EventsId), ProgId("VELROLIX.ToolBuscaPK")> _
Public NotInheritable Class ToolBuscaPK
    Inherits BaseTool

#Region "COM GUIDs"
    ''' <summary>
    ''' These GUIDs identify the class to COM and to the ArcMap command registration, so changing
    ''' them makes ArcMap treat the tool as a different command.
    ''' </summary>
    Public Const ClassId As String = "24e5420b-7220-4cbc-a1fa-1a50dee192c5"
    Public Const InterfaceId As String = "ac970ec6-b533-4eb8-9bdc-7de2309d6c23"
    Public Const EventsId As String = "99dcfa15-8d15-4f38-9eb6-0f609c78eead"
#End Region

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

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces are escapes in String.Format, so the key ends in the GUID wrapped in
        ' single literal braces, e.g. CLSID\{24e5420b-...}.
        Dim sKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(sKey)

        'Add any COM registration code after the ArcGISCategoryRegistration() call

    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim sKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(sKey)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call

    End Sub

#End Region


    Private m_application As ESRI.ArcGIS.Framework.IApplication

    Public Sub New()
        MyBase.m_category = "" 'localizable text
        MyBase.m_caption = "Buscar Pk"  'localizable text
        MyBase.m_message = "Haga click en un arco para obtener Ramal y PK o entre Ramal y PK en ventana apriete buscar para ubicarlo"     'localizable text 
        MyBase.m_toolTip = "Buscar Pk" 'localizable text 
        MyBase.m_name = ""  'unique id, non-localizable (e.g. "MyCategory_ArcMapTool")

        ' Regional lookup keys are the upper-cased full type name plus ".caption" or ".message".
        ' Both keys must exist, otherwise the Spanish defaults set above are kept.
        Dim sTag As String = Me.[GetType]().ToString
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sTag & ".caption")) And g_oRegional.dControlTextDic.ContainsKey(UCase(sTag & ".message")) Then
            m_caption = g_oRegional.GetRegionalText(UCase(sTag & ".caption"))
            m_toolTip = m_caption
            m_message = g_oRegional.GetRegionalText(UCase(sTag & ".message"))
        End If

        Try

            ' The bitmap and cursor come from embedded resources named after the class. If the
            ' bitmap is missing, the exception skips the cursor too and is only traced, so the
            ' tool loads without an icon or cursor.
            Dim sBmpResourceName As String = [GetType]().Name + ".bmp"
            MyBase.m_bitmap = New Bitmap([GetType](), sBmpResourceName)
            MyBase.m_cursor = New System.Windows.Forms.Cursor([GetType](), [GetType]().Name + ".cur")

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean

        Get
            ' Until a connection string is set, the tool stays disabled whatever m_enabled holds.
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled
            End If
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook IsNot Nothing Then
            ' The hook is stored globally as g_App, whose hWnd OnClick later uses to parent the
            ' form.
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

    Public Overrides Sub OnClick()
        ' Nothing runs if the project feature classes cannot be loaded. An arc class with no
        ' features shows a message and deactivates the tool instead of leaving it active.
        If g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic) = False Then Exit Sub

        theRedesListCtrl.RefreshRedes()

        If g_oGlobalsArcGis.oArcFClass.FeatureCount(Nothing) = 0 Then
            MsgBox(g_oRegional.GetRegionalText("spmsg149"), MsgBoxStyle.Exclamation, "SIGOPRAM")
            Call DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
            Exit Sub
        End If

        ' The mouse-moved flag is reset and snapping is configured before any mouse event relies
        ' on m_Snapper.
        g_hasMouseMoved = False
        Call SetSnapEnv(True, True)

        Dim sRed As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls)

        ' The form is created once and then reused. m_sRed is only set at creation, so picking
        ' another network later does not update an open form.
        If theBuscarPKForm Is Nothing Then
            theBuscarPKForm = New frmBuscarPK
            theBuscarPKForm.m_sRed = sRed
            theBuscarPKForm.Show(New Win32HWNDWrapper(g_App.hWnd))
            ' With GWL_HWNDPARENT this makes the ArcMap main window the form's
            ' owner and keeps the form above it.
            Call SetWindowLong(theBuscarPKForm.Handle.ToInt32(), GWL_HWNDPARENT, m_application.hWnd)
        End If


    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        ' Only the left button (1) picks a point. Any other button deactivates the tool.
        If Button = 1 Then

            Dim pSnappedResult As ESRI.ArcGIS.Controls.ISnappingResult
            ' g_MousePoint holds the last point from OnMouseMove and is snapped again here so the
            ' PK is taken on the arc itself.
            pSnappedResult = m_Snapper.Snap(g_MousePoint)

            If Not pSnappedResult Is Nothing Then

                'Set new vertex position
                g_MousePoint = pSnappedResult.Location

                ' A vertex snap ends the click without computing anything, so only snaps to an
                ' edge produce a PK.
                If pSnappedResult.Type = ESRI.ArcGIS.Controls.esriSnappingType.esriSnappingTypeVertex Then Exit Sub

                Dim pFeatCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
                pFeatCursor = SearchFeature(g_oGlobalsArcGis.oArcFClass, g_MousePoint)

                Dim pFeature As ESRI.ArcGIS.Geodatabase.IFeature
                pFeature = pFeatCursor.NextFeature

                Dim IDRamal As Integer
                Dim sRed As String, IDArc As String

                If Not pFeature Is Nothing Then
                    sRed = pFeature.Value(pFeature.Fields.FindField("RED"))
                    IDArc = pFeature.Value(pFeature.Fields.FindField("IDArc"))
                    IDRamal = pFeature.Value(pFeature.Fields.FindField("IDRamal"))
                End If
                ' The geodatabase cursor is released right away rather than left for garbage
                ' collection.
                If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)

                'obtm projecte
                Dim oProjecte As cProjecte
                gm_dicProjectes.TryGetValue(sRed, oProjecte)

                Dim oTopo As cTopologia
                ' On the first click for a network, a project is created and cached. Later clicks
                ' build a fresh cProjecte that reuses the cached topology, so the topology is not
                ' rebuilt while the other data is reloaded, and the fresh project replaces the
                ' dictionary entry.
                If oProjecte Is Nothing Then
                    oProjecte = New cProjecte(g_oGlobals.sConnString, sRed, g_oGlobals)
                    gm_dicProjectes.Add(sRed, oProjecte)
                Else
                    oTopo = oProjecte.GetTopologia
                    oProjecte = New cProjecte(g_oGlobals.sConnString, sRed, g_oGlobals, , , , , , , oTopo)
                    gm_dicProjectes.Item(sRed) = oProjecte
                End If

                ' Only the clicked arc and its Ramal are loaded into the project, which GetArco2
                ' then looks up by IDArc.
                g_oGlobalsArcGis.GetArcosVerticesSegments(oProjecte, , IDArc, CStr(IDRamal))
                Dim fnc As cArcos = oProjecte.GetArco2(IDArc)

                Dim dPk As Double = fnc.GetPk(g_MousePoint.X, g_MousePoint.Y)

                ' With no form open, the Ramal name is taken from the network's Ramal list and the
                ' PK is rounded to two decimals, e.g. 1234.5678 shows as 1234.57.
                If theBuscarPKForm Is Nothing Then
                    Dim oTabRamals As cTab_Ramals
                    oTabRamals = New cTab_Ramals(g_oGlobals.sConnString)
                    Dim col As List(Of cTab_Ramals)
                    col = oTabRamals.GetListOfRamlas(sRed)
                    oTabRamals.Dispose()

                    MessageBox.Show("PK=" + CStr(Math.Round(dPk, 2)) + vbCrLf + "Ramal: " + col.Find(Function(w) w.IDRamal = fnc.iRamalId).NomRamal, "SIGOPRAM", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' The combo's DataSource is treated as a List(Of cTab_Ramals). If no entry
                    ' matches the arc's iRamalId, Find returns Nothing and the combo selection is
                    ' cleared.
                    Dim colComboTaulesRamals As List(Of cTab_Ramals) = theBuscarPKForm.cbxRamals.DataSource
                    Dim iRamal As cTab_Ramals = colComboTaulesRamals.Find(Function(w) w.IDRamal = fnc.iRamalId)


                    theBuscarPKForm.cbxRamals.SelectedItem = iRamal
                    ' The rounded Double is put into Text through implicit conversion, which
                    ' Option Strict Off allows.
                    theBuscarPKForm.txtPK.Text = Math.Round(dPk, 2)
                End If

            End If

        Else
            Call DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End If
    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        ' Errors are skipped line by line, so a failed snap or transformation leaves g_MousePoint
        ' at its previous or unsnapped value instead of raising.
        On Error Resume Next

        ' With no line feedback active, the point is converted from screen pixels, snapped, and
        ' the snapping feedback is updated so the user sees the snap target. Otherwise the
        ' document's current location is used to move the line feedback.
        If g_pNewlinefeedback Is Nothing Then
            'Ge the current location in map coordinates
            g_MousePoint = g_oGlobalsArcGis.oMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)

            Dim pSnappedResult As ESRI.ArcGIS.Controls.ISnappingResult
            pSnappedResult = m_Snapper.Snap(g_MousePoint)

            'Advise the feedback
            m_SnappingFeedback.Update(pSnappedResult, 0)

            'Set new vertex position
            If Not pSnappedResult Is Nothing Then
                g_MousePoint = pSnappedResult.Location
            End If

            If Not g_pNewlinefeedback Is Nothing Then
                g_pNewlinefeedback.MoveTo(g_MousePoint)
            End If
        Else
            g_MousePoint = g_oGlobalsArcGis.oMxDoc.CurrentLocation
            g_pNewlinefeedback.MoveTo(g_MousePoint)
        End If

    End Sub

    ''' <summary>
    ''' All picking happens on mouse down, so mouse up is deliberately empty.
    ''' </summary>
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub

    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
        ' Only Escape with no modifier keys stops editing and deactivates the tool.
        If keyCode = Keys.Escape And shift = 0 Then
            Call StopEditing()
            Call DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End If
    End Sub

End Class
