' Deletes parcels from the "Parcelas" table by running SQL directly on the workspace. OnClick
' deletes the whole current selection of the Parcelas layer after one confirmation. OnMouseDown
' deletes the single parcel under the cursor together with its Puntos_Z rows, then reloads the
' parcel list and passes the deleted parcel's AGRUPACIO to ActualizaAgrupacioesn2. Option Compare
' Text makes string comparisons such as the workspace-type test case-insensitive.
Option Compare Text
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
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Data.OleDb
Imports ESRI.ArcGIS.Carto

<ComClass(Tool_ParcelaBorrra.ClassId, Tool_ParcelaBorrra.InterfaceId, Tool_ParcelaBorrra.EventsId), _
 System.Runtime.InteropServices.ProgId("VELROLIX.Tool_ParcelaBorrra")> _
Public NotInheritable Class Tool_ParcelaBorrra
    Inherits BaseTool

#Region "Class Constructor"
    Public Sub New()
        MyBase.New()

        m_category = ""  'localizable text
        m_caption = "Borrar Parcela"
        m_message = ""
        ' These defaults stay in place unless both regional keys exist, in which case the caption
        ' also replaces this longer tooltip.
        m_toolTip = "Borra la parcela a seleccionar o la seleccion de parcelas existente."
        m_name = "" 'unique id, non-localizable (e.g. "MyCategory_MyTool")

        Dim sKey As String = "VELROLIX.Tool_ParcelaBorrra"

        ' The bitmap and cursor are loaded from embedded resources named "Tool_ParcelaBorrra.bmp"
        ' and ".cur". A failure is only traced.
        Try
            Dim bitmapResourceName As String = GetType(Tool_ParcelaBorrra).Name + ".bmp"
            m_bitmap = New Bitmap(GetType(Tool_ParcelaBorrra), bitmapResourceName)
            m_cursor = New System.Windows.Forms.Cursor(GetType(Tool_ParcelaBorrra), GetType(Tool_ParcelaBorrra).Name + ".cur")
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

        If g_oRegional.dControlTextDic.ContainsKey(UCase(sKey & ".caption")) And _
            g_oRegional.dControlTextDic.ContainsKey(UCase(sKey & ".message")) Then

            m_caption = g_oRegional.GetRegionalText(UCase(sKey & ".caption"), "", "", "", "")
            m_toolTip = m_caption
            m_message = g_oRegional.GetRegionalText(UCase(sKey & ".message"), "", "", "", "")
        End If


    End Sub
#End Region

    Private m_application As IApplication

    ' A creatable COM class must have a Guid attribute to specify 
    'a fixed GUID, and a ProgId attribute to specify the string name 
    'that identifies the class to COM. If either attribute is missing or 
    ' invalid, the class cannot be registered.
    ' DO NOT change the GUID value below, unless you are defining
    ' a different CoClass with the same programmatic identifier (ProgId).

    Public Const ClassId As String = "abfa6eb1-c417-44b9-89ca-90811a93d4c2"
    Public Const InterfaceId As String = "44981e05-d340-4a6a-a3b2-4697659d278d"
    Public Const EventsId As String = "38b75aa7-fd83-4338-8362-7adf41441c52"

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
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

#Region "Estat de la comanda"

    ''' <summary>
    ''' The tool is disabled while no connection string is set.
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

#End Region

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

        ' The application is also published as the shared oMxApp, which ToolVSP passes to
        ' DeactivateTool. This runs even when the hook is Nothing, and then stores Nothing.
        g_oGlobalsArcGis.oMxApp = CType(m_application, IMxApplication)
    End Sub

#Region "events"

    Public Overrides Sub OnClick()

        ' The workspace is refreshed from sGeoPath before any ExecuteSQL call uses it.
        g_oGlobalsArcGis.GetWorkspace(g_oGlobals.sGeoPath)

        Dim oActiveView As IActiveView = g_oGlobalsArcGis.oMxDoc.ActiveView
        Dim pFeatLayer As IFeatureLayer = GetFlayer(g_oGlobalsArcGis.oMxDoc, "Parcelas", g_oGlobals.sSimulName, "")
        ' This implicit interface cast works because Option Strict is Off. It fails if GetFlayer
        ' returned Nothing.
        Dim pFeatSel As IFeatureSelection = pFeatLayer

        ' With no selection the click does nothing, and single-parcel deletion is left to
        ' OnMouseDown.
        If pFeatSel.SelectionSet.Count <> 0 Then

            Dim oFcursor As IFeatureCursor
            Dim oArcFeat As IFeature
            Dim sOid As String = Nothing

            pFeatSel.SelectionSet.Search(Nothing, False, oFcursor)

            oArcFeat = oFcursor.NextFeature
            Do Until oArcFeat Is Nothing
                ' The OIDs are collected as a comma list with a trailing comma; for example,
                ' selected OIDs 3, 7 and 12 give "3,7,12,".
                sOid &= oArcFeat.Value(oArcFeat.Fields.FindField("OBJECTID")) & ","
                oArcFeat = oFcursor.NextFeature
            Loop
            If System.Runtime.InteropServices.Marshal.IsComObject(oFcursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFcursor)

            ' This drops the trailing comma, so "3,7,12," becomes "3,7,12". The list is never
            ' empty here because the selection count was non-zero.
            sOid = sOid.Substring(0, sOid.Length - 1)

            Dim dr As System.Windows.Forms.DialogResult

            dr = MessageBox.Show("¿Está seguro de que desea borrar las parcelas seleccionadas?", "SIGOPRAM", System.Windows.Forms.MessageBoxButtons.YesNo)

            If dr = System.Windows.Forms.DialogResult.Yes Then

                ' Non-SDE workspaces get the "DELETE * FROM" form and SDE gets standard "DELETE
                ' FROM". Because Option Compare Text is on, "sde" also matches.
                If g_oGlobalsArcGis.sWorkSpaceType = "SDE" Then
                    g_oGlobalsArcGis.oWorkspace.ExecuteSQL("DELETE FROM Parcelas WHERE OBJECTID in (" + sOid + ")")
                Else
                    g_oGlobalsArcGis.oWorkspace.ExecuteSQL("DELETE * FROM Parcelas WHERE OBJECTID in (" + sOid + ")")
                End If
                oActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Unlike ToolVSP, the click point is taken straight from X and Y with no snapping.
    ''' </summary>
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

        g_oGlobalsArcGis.GetWorkspace(g_oGlobals.sGeoPath)

        Dim oActiveView As IActiveView = g_oGlobalsArcGis.oMxDoc.ActiveView

        If Not oActiveView Is Nothing Then

            Dim pMap As IMap
            pMap = oActiveView.FocusMap

            g_MousePoint = oActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(X, Y)
            ' Only OBJECTID, AGRUPACIO and ID_PAR are requested, and these are the three fields
            ' read below.
            Dim oArcFCursor As IFeatureCursor = SearchUpdateFeature(g_oGlobalsArcGis.oParFClass, g_MousePoint, "", "OBJECTID,AGRUPACIO, ID_PAR")

            Dim oArcFeat As IFeature
            Dim lsAgrupacions_env As List(Of String) = New List(Of String)

            ' Only the first parcel under the point is handled. If none is found, the code skips
            ' to releasing the cursor and refreshing.
            oArcFeat = oArcFCursor.NextFeature

            If Not oArcFeat Is Nothing Then

                Dim sOid As String = oArcFeat.Value(oArcFeat.Fields.FindField("OBJECTID"))
                Dim sIdPar As String = oArcFeat.Value(oArcFeat.Fields.FindField("ID_PAR"))

                ' The previous selection is cleared and the clicked parcel is selected by OID, so
                ' it is highlighted while the confirmation dialog is open.
                g_oGlobalsArcGis.oMxDoc.ActiveView.FocusMap.ClearSelection()

                SelectFeatureByAtribute(g_oGlobalsArcGis.oMxDoc, g_oGlobalsArcGis.GetLayer("Parcelas"), "OBJECTID = " + sOid, esriSelectionResultEnum.esriSelectionResultNew, True)

                ' The parcel's AGRUPACIO is kept in a list so its group can be updated after the
                ' parcel is gone.
                Dim sAgrupacio As String = oArcFeat.Value(oArcFeat.Fields.FindField("AGRUPACIO"))
                lsAgrupacions_env.Add(sAgrupacio)

                Dim dr As System.Windows.Forms.DialogResult

                dr = MessageBox.Show("¿Está seguro de que desea borrar esta parcela OID=" + sOid + "?", "SIGOPRAM", System.Windows.Forms.MessageBoxButtons.YesNo)

                If dr = System.Windows.Forms.DialogResult.Yes Then

                    If g_oGlobalsArcGis.sWorkSpaceType = "SDE" Then
                        g_oGlobalsArcGis.oWorkspace.ExecuteSQL("DELETE From Parcelas Where OBJECTID = " + sOid)
                        ' Single quotes in ID_PAR are doubled so the value stays inside the SQL
                        ' string literal. Every Puntos_Z row with that ID_PAR is removed along
                        ' with the parcel.
                        g_oGlobalsArcGis.oWorkspace.ExecuteSQL("DELETE From Puntos_Z Where ID_PAR= '" + Replace(sIdPar, "'", "''") + "'")
                    Else
                        g_oGlobalsArcGis.oWorkspace.ExecuteSQL("DELETE * from Parcelas where OBJECTID = " + sOid)
                        g_oGlobalsArcGis.oWorkspace.ExecuteSQL("DELETE * from Puntos_Z where ID_PAR= '" + Replace(sIdPar, "'", "''") + "'")
                    End If

                    ' The parcel list is rebuilt after the deletes, so ActualizaAgrupacioesn2 sees
                    ' the state without the removed parcel.
                    Dim agrups As cParcelas = New cParcelas(g_oGlobals.sGeoPath)
                    Dim Lista_Agrups As List(Of cParcelas) = agrups.GetListOfParcelas("", False, Nothing)

                    ActualizaAgrupacioesn2(lsAgrupacions_env, Lista_Agrups)

                End If

            End If

            ' The cursor is released whether or not the user confirmed.
            If System.Runtime.InteropServices.Marshal.IsComObject(oArcFCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oArcFCursor)

            ' The temporary highlight is cleared and the whole view is redrawn, both after a
            ' deletion and after a refusal.
            g_oGlobalsArcGis.oMxDoc.ActiveView.FocusMap.ClearSelection()
            g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
        End If

    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub

    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub

#End Region


End Class
