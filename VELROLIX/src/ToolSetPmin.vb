Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Controls
Imports ADODB
Imports System.Data.OleDb
Imports System.Drawing.Icon
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataSourcesFile

''' <summary>
''' ArcMap tool for map clicks. A node under the pointer opens the form that matches its Tipus. With
''' no node there, the pipe under the pointer is shown. With the profile check box set, two node
''' clicks open a profile chart.
''' </summary>
<ComClass(ToolSetPmin.ClassId, ToolSetPmin.InterfaceId, ToolSetPmin.EventsId), ProgId("VELROLIX.ToolEditPmin")> _
Public NotInheritable Class ToolSetPmin
    Inherits BaseTool

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "46694e88-8098-44ec-b081-e8359a6e5f94"
    Public Const InterfaceId As String = "7c2bf134-016d-42e8-95c6-c8ba74082fad"
    Public Const EventsId As String = "88e2322f-74d2-4811-b44e-ed22898554e2"
#End Region

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs at COM registration and files the class under the MxCommands category, which ArcMap
    ''' uses to list commands. Unregistration below removes that entry with the same key.
    ''' </summary>
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call

    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call

    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region

    Private m_application As IApplication
    ''' <summary>
    ''' Holds the second node clicked in profile mode, the end of the profile.
    ''' </summary>
    Private Property g_theFinPerfilNode As String

    Public Sub New()
        MyBase.New()
        With Me
            .m_category = ""                        'localizable text
            .m_caption = "Información"                   'localizable text
            .m_message = ""   'localizable text
            .m_toolTip = "Información"             'localizable text 
            .m_name = ""                               'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

        End With
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then

            ' Kept so that each form opened by this tool can be given ArcMap's window as its
            ' parent.
            m_application = hook

            'Disable if it is not ArcMap

            If TypeOf hook Is IMxApplication Then
                ' Enabled only inside ArcMap. With a Nothing hook, the enabled flag keeps the base
                ' class default.
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If


        End If


    End Sub

    Public Overrides Sub OnClick()
        Dim strSimulPath As String
        Try
            ' Check Current Simulation

            If Not CheckCurrentSimul(False) Then Exit Sub

            ' Fill the Toolbar Redes List
            FillToolbarRedesList()

            strSimulPath = g_SimulPath + "\" + g_Simul + "\Lyrs"

            'Check Layers
            If g_ArcFClass.FeatureCount(Nothing) = 0 Then
                MsgBox("No hay red")
                DeactivateTool(g_App)
                Exit Sub
            End If

            'Set Outline Snap
            SetSnapEnv(True, False)
            g_hasMouseMoved = False

            ' OnMouseDown reads chkAt and chkPer on this form, so it must exist before the first
            ' map click. It is created once and shown again on later clicks.
            If theNodeInfoForm Is Nothing Then
                theNodeInfoForm = New frmNodeInfo
                theNodeInfoForm.Show()
                Dim hWnd As IntPtr = theNodeInfoForm.Handle
                ' Set the form's parent to the HWND of ArcMap.
                SetWindowLong(hWnd.ToInt32(), GWL_HWNDPARENT, m_application.hWnd)
            Else
                theNodeInfoForm.Show()
            End If

        Catch ex As Exception
            ' Failures here are only traced and never shown to the user.
            Trace.WriteLine(Err.Description, "ToolSetPmin_Click")
        End Try
    End Sub

    ''' <summary>
    ''' The point used is g_MousePoint, the last snapped position set in OnMouseMove, not X and Y.
    ''' Nodes take precedence. Pipes are searched only when no node is under that point.
    ''' </summary>
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Dim pFeatCursor As IFeatureCursor = Nothing
        Try
            Dim pRs As Recordset
            Dim pFeat As IFeature
            Dim theIDNode As String
            Dim Tipus As String
            Dim pFeatCursorx As IFeatureCursor
            Dim pFeatNode As IFeature

            pRs = New Recordset

            pFeatCursor = SearchFeature(g_NodFClass, g_MousePoint, "")

            'Defining the active feature from the form annotation
            pFeat = pFeatCursor.NextFeature

            If Not pFeat Is Nothing Then

                ' FindField gives -1 for a missing field, and Value(-1) raises an error that ends
                ' in the message box below.
                theIDNode = pFeat.Value(pFeat.Fields.FindField("IDNode"))
                Tipus = CStr(pFeat.Value(pFeat.Fields.FindField("Tipus")))
                g_ClickRed = pFeat.Value(pFeat.Fields.FindField("RED"))

                ' Check if the ToolBtnNodeInfo is checked 
                If theNodeInfoForm.chkAt.Checked Then

                    ' Only "TOM" is matched regardless of case. The other type codes must match
                    ' exactly as written.
                    If UCase(Tipus) = "TOM" Then

                        ' Hide other forms 
                        If Not theEBForm Is Nothing Then theEBForm.Close()
                        If Not theVRPForm Is Nothing Then theVRPForm.Close()
                        ' Check to see whether the Pmin form is open or not
                        If theSetPMinForm Is Nothing Then
                            ' Manage the Node Info form instance (no form becomes available)
                            theSetPMinForm = New frmSetPmin
                            ' A new form is filled before it is shown. An existing form is only
                            ' refilled, not shown again.
                            theSetPMinForm.FillForm(pFeat)
                            theSetPMinForm.Show()
                            Dim hWnd As IntPtr = theSetPMinForm.Handle

                            ' Set the form's parent to the HWND of ArcMap.
                            SetWindowLong(hWnd.ToInt32(), GWL_HWNDPARENT, m_application.hWnd)
                        Else
                            theSetPMinForm.FillForm(pFeat)
                        End If


                    ElseIf Tipus = "EB" Or Tipus = "LEQ" Then

                        ' Hide other forms 
                        If Not theSetPMinForm Is Nothing Then theSetPMinForm.Close()
                        If Not theVRPForm Is Nothing Then theVRPForm.Close()
                        ' Check to see whether the Pmin form is open or not
                        If theEBForm Is Nothing Then
                            ' Manage the Node Info form instance (no form becomes available)
                            theEBForm = New frmEB
                            theEBForm.FillForm(pFeat)
                            theEBForm.Show()
                            Dim hWnd As IntPtr = theEBForm.Handle
                            ' Set the form's parent to the HWND of ArcMap.
                            SetWindowLong(hWnd.ToInt32(), GWL_HWNDPARENT, m_application.hWnd)
                        Else
                            theEBForm.FillForm(pFeat)
                        End If

                    ElseIf Tipus = "RED" Then

                        If Not theNodoRedFicticiaForm Is Nothing Then theNodoRedFicticiaForm.Close()

                        ' Hide other forms 
                        If Not theSetPMinForm Is Nothing Then theSetPMinForm.Close()
                        If Not theEBForm Is Nothing Then theEBForm.Close()
                        If Not theVRPForm Is Nothing Then theVRPForm.Close()
                        ' Check to see whether the Pmin form is open or not
                        If theNodoRedFicticiaForm Is Nothing Then
                            ' Manage the Node Info form instance (no form becomes available)
                            theNodoRedFicticiaForm = New frmNodoRedFicticia
                            theNodoRedFicticiaForm.Show()
                            ' This form is shown before it is filled. A null Pmin makes CDbl raise
                            ' an error, which is reported in the message box.
                            theNodoRedFicticiaForm.FillFormNodoRedFicticia(CStr(pFeat.Value(pFeat.Fields.FindField("IDNode"))), CDbl(pFeat.Value(pFeat.Fields.FindField("Pmin"))), "", -1)

                            Dim hWnd As IntPtr = theNodoRedFicticiaForm.Handle
                            ' Set the form's parent to the HWND of ArcMap.
                            SetWindowLong(hWnd.ToInt32(), GWL_HWNDPARENT, m_application.hWnd)
                        Else
                            theNodoRedFicticiaForm.FillFormNodoRedFicticia(CStr(pFeat.Value(pFeat.Fields.FindField("IDNode"))), CDbl(pFeat.Value(pFeat.Fields.FindField("Pmin"))), "", -1)
                        End If


                    ElseIf Tipus = "VRP" Then

                        ' Hide other forms 
                        If Not theSetPMinForm Is Nothing Then theSetPMinForm.Close()
                        If Not theEBForm Is Nothing Then theEBForm.Close()
                        ' Check to see whether the Pmin form is open or not
                        If theVRPForm Is Nothing Then
                            ' Manage the Node Info form instance (no form becomes available)
                            theVRPForm = New frmVRP
                            theVRPForm.FillVRPForm(pFeat)
                            theVRPForm.Show()
                            Dim hWnd As IntPtr = theVRPForm.Handle
                            ' Set the form's parent to the HWND of ArcMap.
                            SetWindowLong(hWnd.ToInt32(), GWL_HWNDPARENT, m_application.hWnd)
                        Else
                            theVRPForm.FillVRPForm(pFeat)
                        End If

                    ElseIf Tipus = "HID" Then

                        ' The first feature of g_ParFClass at the node's geometry supplies the
                        ' AGRUPACIO key. If there is no such feature, pFeatNode is Nothing, and
                        ' the next line fails with the error shown to the user.
                        pFeatCursorx = SearchFeature(g_ParFClass, pFeat.Shape, "")
                        pFeatNode = pFeatCursorx.NextFeature()
                        Dim idhid As String = pFeatNode.Value(pFeatNode.Fields.FindField("AGRUPACIO"))
                        If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursorx) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursorx)
                        pFeatCursorx = Nothing
                        If theSetPMinForm IsNot Nothing Then theSetPMinForm.Close()
                        If theEBForm IsNot Nothing Then theEBForm.Close()
                        ' Check to see whether the Pmin form is open or not
                        If theInfoHidForm Is Nothing Then
                            ' Manage the Node Info form instance (no form becomes available)
                            theInfoHidForm = New frmInfoHid
                            theInfoHidForm.FillForm(idhid)
                            theInfoHidForm.Show()
                            Dim hWnd As IntPtr = theInfoHidForm.Handle
                            ' Set the form's parent to the HWND of ArcMap.
                            SetWindowLong(hWnd.ToInt32(), GWL_HWNDPARENT, m_application.hWnd)
                        Else
                            theInfoHidForm.FillForm(idhid)
                        End If
                    ElseIf Tipus = "NOD" Then

                        ' Hide other forms 
                        If Not theSetPMinForm Is Nothing Then theSetPMinForm.Close()
                        If Not theEBForm Is Nothing Then theEBForm.Close()
                        If Not theVRPForm Is Nothing Then theVRPForm.Close()
                        ' Check to see whether the Pmin form is open or not
                        If theNodeInfoForm2 Is Nothing Then
                            ' Manage the Node Info form instance (no form becomes available)
                            theNodeInfoForm2 = New frmNodeInfo2
                            theNodeInfoForm2.FillNodeInfoForm(pFeat)
                            theNodeInfoForm2.Show()
                            Dim hWnd As IntPtr = theNodeInfoForm2.Handle
                            ' Set the form's parent to the HWND of ArcMap.
                            SetWindowLong(hWnd.ToInt32(), GWL_HWNDPARENT, m_application.hWnd)
                        Else
                            theNodeInfoForm2.FillNodeInfoForm(pFeat)
                        End If
                    ElseIf Tipus = "RES" Then
                        ' Hide other forms 
                        If Not theSetPMinForm Is Nothing Then theSetPMinForm.Close()
                        If Not theEBForm Is Nothing Then theEBForm.Close()
                        If Not theVRPForm Is Nothing Then theVRPForm.Close()
                        ' Check to see whether the Pmin form is open or not
                        If theBalsasForm Is Nothing Then
                            ' Manage the Node Info form instance (no form becomes available)
                            theBalsasForm = New frmBalsas
                            theBalsasForm.FillBalsaForm(pFeat)
                            theBalsasForm.Show()
                            Dim hWnd As IntPtr = theBalsasForm.Handle
                            ' Set the form's parent to the HWND of ArcMap.
                            SetWindowLong(hWnd.ToInt32(), GWL_HWNDPARENT, m_application.hWnd)
                        Else
                            theBalsasForm.FillBalsaForm(pFeat)
                        End If
                    End If

                    ' Check if the ToolBtnPerfil is activated
                ElseIf theNodeInfoForm.chkPer.Checked Then
                    ' The first click only records the start node. The start is not cleared here,
                    ' so every later click keeps that start and replaces only the end node before
                    ' the chart is rebuilt.
                    If g_theIniPerfilNode = "" Then
                        g_theIniPerfilNode = theIDNode
                    Else
                        g_theFinPerfilNode = theIDNode
                        ' Check to see whether the chartPerfil form is open or not 
                        If theChartPerfilForm Is Nothing Then
                            ' New instance of chart form , no open instance should be available
                            theChartPerfilForm = New frmChartPerfil(g_theIniPerfilNode, g_theFinPerfilNode)
                            theChartPerfilForm.Show() 'set the parent form of ArcMap 
                            Dim hWnd As IntPtr = theChartPerfilForm.Handle
                            ' Set the form's parent to the HWND of ArcMap.
                            SetWindowLong(hWnd.ToInt32(), GWL_HWNDPARENT, m_application.hWnd)
                        Else
                            ' The chart form takes both nodes in its constructor, so a new pair
                            ' means closing the old form and building a new one.
                            theChartPerfilForm.Close()
                            theChartPerfilForm = New frmChartPerfil(g_theIniPerfilNode, g_theFinPerfilNode)
                            theChartPerfilForm.Show() 'set the parent form of ArcMap 
                            Dim hWnd As IntPtr = theChartPerfilForm.Handle
                            ' Set the form's parent to the HWND of ArcMap.
                            SetWindowLong(hWnd.ToInt32(), GWL_HWNDPARENT, m_application.hWnd)
                        End If
                    End If
                End If
            Else
                'buscar el feat de les tuberies
                If Not pFeatCursor Is Nothing Then
                    If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
                End If
                pFeatCursor = Nothing
                pFeatCursor = SearchFeature(g_ArcFClass, g_MousePoint, "")

                'Defining the active feature from the form annotation
                pFeat = pFeatCursor.NextFeature

                If Not pFeat Is Nothing Then
                    If theTuberiasInfoForm Is Nothing Then
                        theTuberiasInfoForm = New frmTuberiasInfo
                        theTuberiasInfoForm.FillArcInfoForm(pFeat)
                        theTuberiasInfoForm.Show()
                        Dim hWnd As IntPtr = theTuberiasInfoForm.Handle
                        ' Set the form's parent to the HWND of ArcMap.
                        SetWindowLong(hWnd.ToInt32(), GWL_HWNDPARENT, m_application.hWnd)
                    Else
                        theTuberiasInfoForm.FillArcInfoForm(pFeat)
                    End If
                End If
            End If
            If Not pFeatCursor Is Nothing Then
                ' Releases the COM cursor at once instead of waiting for garbage collection to
                ' free it.
                If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
            End If
            pFeatCursor = Nothing

            Exit Sub

        Catch ex As Exception
            ' Any failure while identifying or filling a form is shown to the user as a message
            ' box.
            MsgBox(Err.Description())
            If Not pFeatCursor Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(pFeatCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatCursor)
            End If
            pFeatCursor = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Converts screen pixels to map units and snaps the result. The click handler relies on this
    ''' point, so a click without a prior move uses a stale position.
    ''' </summary>
    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        ' Setting the MousePoint variable of the MapForm
        g_MousePoint = g_App.Display.DisplayTransformation.ToMapPoint(X, Y)

        ' Snapping the MousePoint variable to the
        Dim ptemp As ISnappingResult
        ptemp = m_Snapper.Snap(g_MousePoint)
        m_SnappingFeedback.Update(ptemp, 0)
        ' Without a snap hit, the raw map point is kept.
        If ptemp IsNot Nothing Then
            g_MousePoint = ptemp.Location
        End If

        'Modificat aquests 2 linies
        On Error Resume Next
        g_pNewlinefeedback.MoveTo(g_MousePoint)

    End Sub

    ''' <summary>
    ''' Nothing happens on release. All work is done in OnMouseDown.
    ''' </summary>
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub

End Class 'ToolEditPmin
