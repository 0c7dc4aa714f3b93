' Implements an ArcMap tool that places a Ventosa element on a branch profile/plan at the clicked
' map point. OnClick prepares the tool: it loads the project feature classes, warns and
' deactivates if the arc feature class is empty, otherwise sets up snapping, and records the ARCOS
' layer name. OnMouseMove keeps the shared g_MousePoint snapped to the nearest feature, and
' OnMouseDown reads that point. A left click snapped onto the ARCOS layer takes the branch,
' IDRamal and arc from the feature under the point and computes the PK along that arc. Any other
' left click takes the branch from the combo and the PK from the map point. Escape stops editing
' and deactivates the tool.
Option Compare Text

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Geodatabase

<ComClass(Tool_Ventosa.ClassId, Tool_Ventosa.InterfaceId, Tool_Ventosa.EventsId), ProgId("VELROLIX.Tool_Ventosa")>
Public NotInheritable Class Tool_Ventosa
    Inherits BaseTool

#Region "COM GUIDs"
    ''' <summary>
    ''' ClassId is the CLSID written to the registry by ArcGISCategoryRegistration, so changing it
    ''' registers the tool as a different COM class.
    ''' </summary>
    Public Const ClassId As String = "5015895d-adca-44df-ba27-bf8fd077b3e1"
    Public Const InterfaceId As String = "67032b4c-a3b0-489f-9726-d42f121f00c7"
    Public Const EventsId As String = "e355a912-285f-4741-aa2d-12bdb4151c1b"
#End Region

    Private m_application As IApplication
    ''' <summary>
    ''' Set in OnClick and compared in OnMouseDown with the text before the colon in the snap
    ''' description; it stays Nothing until OnClick has run.
    ''' </summary>
    Private m_arcosLayrName As String

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)>
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)>
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces are escapes for literal braces, giving a key such as
        ' HKEY_CLASSES_ROOT\CLSID\{guid} for MxCommands, the ArcMap commands category.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region

    Public Sub New()
        MyBase.m_category = ""  'localizable text 
        MyBase.m_caption = "Colocar Ventosa"   'localizable text 
        MyBase.m_message = "Colocar Ventosa"   'localizable text 
        MyBase.m_toolTip = "Colocar Ventosa"   'localizable text
        MyBase.m_name = "" 'unique id, non-localizable (e.g. "MyCategory_MyTool")

        Dim sControlId As String = "VELROLIX.VELROLIX.Tool_Ventosa"
        ' Both the caption key and the message key must exist, otherwise all default texts stay;
        ' the tooltip always mirrors the regional caption.
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sControlId & ".caption")) And g_oRegional.dControlTextDic.ContainsKey(UCase(sControlId & ".message")) Then
            MyBase.m_caption = g_oRegional.GetRegionalText(UCase(sControlId & ".caption"), "", "", "", "")
            MyBase.m_toolTip = MyBase.m_caption
            MyBase.m_message = g_oRegional.GetRegionalText(UCase(sControlId & ".message"), "", "", "", "")
        End If

        ' Bitmap and cursor come from embedded resources named after the type (Tool_Ventosa.bmp
        ' and Tool_Ventosa.cur). If the bitmap fails, the cursor is never attempted, and the error
        ' is only traced.
        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
            MyBase.m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name + ".cur")
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' The tool stays greyed out until a connection string exists; after that the base
            ' property decides, which reflects m_enabled from OnCreate.
            If g_oGlobals.sConnString Is Nothing Then
                Enabled = False
            Else : Enabled = MyBase.Enabled
            End If
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)
            ' The hook is also published in the global g_App for code outside this class.
            g_App = m_application

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If

        End If
    End Sub

    Public Overrides Sub OnClick()
        ' All later steps, including OnMouseDown, use g_oGlobalsArcGis.oArcFClass, which this call
        ' must fill first.
        If g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic) = True Then
            ' With no arcs there is nothing to snap to, so the user is warned, the tool is
            ' deactivated and the mouse-moved flag is reset.
            If g_oGlobalsArcGis.oArcFClass.FeatureCount(Nothing) = 0 Then
                MsgBox(g_oRegional.GetRegionalText("spmsg149", "", "", "", ""), vbExclamation, "SIGOPRAM")
                DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
                g_hasMouseMoved = False
            Else
                SetSnapEnv(False, True, False, False, False, False, False, True, False, False, False)
            End If
            ' This runs in both branches above, including right after deactivation for an empty
            ' class.
            Dim oFLayer As ILayer = GetFlayer("ARCOS")
            m_arcosLayrName = oFLayer.Name
        End If

    End Sub

    ''' <summary>
    ''' Has two paths: a snap hit on the ARCOS layer computes the PK along the hit arc, and
    ''' otherwise the combo branch and a PK derived from the map point are used.
    ''' </summary>
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Dim oFeatCursor As IFeatureCursor = Nothing
        Try
            Dim oNomTramos As List(Of String)
            Dim arcoid As String
            Dim cat As String
            Dim pkinible As Double

            If Button = 1 Then
                Dim ramal As String
                Dim oSnapResults As ISnappingResult
                Dim oFeat As IFeature
                Dim bFlagSelRamal As Boolean = False
                Dim oRamal As cProjecte

                'extremo de Ramal
                pkinible = -1
                ' Snaps the point left by OnMouseMove; a hit replaces g_MousePoint with the exact
                ' snapped location.
                oSnapResults = m_Snapper.Snap(g_MousePoint)

                If Not oSnapResults Is Nothing Then
                    g_MousePoint = oSnapResults.Location
                    oNomTramos = New List(Of String)()
                    ' The description is read as "Layer: ...". For example, "Arcos: vertex" gives
                    ' iPos 6 and compares Left(...,5) = "Arcos", case-insensitively, with
                    ' m_arcosLayrName.
                    Dim iPos As Integer = InStr(oSnapResults.Description, ":", vbTextCompare)
                    ' For this snapping type iPos is forced to 1, so the layer check runs even
                    ' when the description has no colon.
                    If oSnapResults.Type = CType(32, esriSnappingType) Then iPos = 1
                    If iPos > 0 Then
                        If UCase(Left(oSnapResults.Description, iPos - 1)) = UCase(m_arcosLayrName) Then
                            Dim iIndex As Integer = -1
                            ' Only the first feature found at the point is used.
                            oFeatCursor = SearchFeature(g_oGlobalsArcGis.oArcFClass, g_MousePoint, "", "", iIndex)
                            oFeat = oFeatCursor.NextFeature()

                            If Not oFeat Is Nothing Then
                                ' RED keys the project cache, IDRamal selects the row in
                                ' lTab_Ramals, and IDArc selects the arc whose geometry yields the
                                ' PK.
                                ramal = CStr(oFeat.Value(oFeat.Fields.FindField("RED")))
                                cat = CStr(oFeat.Value(oFeat.Fields.FindField("IDRamal")))
                                arcoid = CStr(oFeat.Value(oFeat.Fields.FindField("IDArc")))

                                oNomTramos.Add(oFeat.Value(oFeat.Fields.FindField("RED")))
                                oNomTramos = oNomTramos.Distinct.ToList
                                ' Projects are cached per RED value across clicks and built only
                                ' on first use; the Catch clears the whole cache.
                                If gm_dicProjectes.ContainsKey(ramal) Then
                                    oRamal = gm_dicProjectes.Item(ramal)
                                Else
                                    oRamal = New cProjecte(g_oGlobals.sConnString, ramal, g_oGlobals, 2, False, False, False, True, False, Nothing, False, False)
                                    gm_dicProjectes.Add(ramal, oRamal)
                                End If

                                ' On this path the branch table is reloaded on every click, while
                                ' the fallback path loads it only when it creates the project.
                                oRamal.Get_ListaTab_Ramals(ramal, Nothing)

                                ' Loads vertices and segments for this arc into oRamal, then GetPk
                                ' measures the snapped X,Y along arc arcoid to give pkinible.
                                g_oGlobalsArcGis.GetArcosVerticesSegments(oRamal, Nothing, arcoid, cat, True)
                                pkinible = oRamal.GetArco2(arcoid).GetPk(g_MousePoint.X, g_MousePoint.Y)

                                ' Find returns Nothing when no row has this IDRamal, which leads
                                ' to the message below.
                                Dim ramalSelect As cTab_Ramals = oRamal.lTab_Ramals.Find(Function(w) w.IDRamal = cat)
                                If Not ramalSelect Is Nothing Then
                                    ' The element is added at the computed PK, and the active view
                                    ' is refreshed so it shows.
                                    g_oGlobalsArcGis.AddElementoPerfilPlanta(oRamal, ramalSelect, pkinible, cGlobalsArcMap.tipoElementPerfilPlanta.Ventosa, "Tipo", "Label", "")
                                    g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
                                Else
                                    MsgBox("No existe ramal o perfil!", vbExclamation, "SIGOPRAM")
                                    ' There is no Finally block, so each early exit must release
                                    ' the COM cursor itself.
                                    If Marshal.IsComObject(oFeatCursor) Then Marshal.FinalReleaseComObject(oFeatCursor)
                                    Exit Sub
                                End If

                            End If
                            If Marshal.IsComObject(oFeatCursor) Then Marshal.FinalReleaseComObject(oFeatCursor)
                            ' Any snap onto the ARCOS layer ends here, so the fallback below runs
                            ' only when the snap missed that layer.
                            Exit Sub
                        End If
                    End If
                End If
                'Sino estamos en el extremo de un ramal, came from codigo de siempre
                ramal = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
                g_oGlobalsArcGis.GetPerfilRamalPKfromMapPoint(ramal, cat, pkinible, False)
                ' A cat of "X" after the lookup means nothing is placed.
                If cat <> "X" Then
                    If shift = 1 Then
                        ' Shift-click lets the user type the PK, with the computed value as
                        ' default. A cancelled or non-numeric entry fails the conversion to Double
                        ' and ends in the Catch.
                        pkinible = InputBox("Entre PK (m)", "SIGOPRAM", pkinible)
                    End If

                    If gm_dicProjectes.ContainsKey(ramal) Then
                        oRamal = gm_dicProjectes.Item(ramal)
                    Else
                        oRamal = New cProjecte(g_oGlobals.sConnString, ramal, g_oGlobals, 2, False, False, False, True, False, Nothing, False, False)
                        gm_dicProjectes.Add(ramal, oRamal)
                        ' Here the branch table is loaded only when the project is newly created.
                        oRamal.Get_ListaTab_Ramals(ramal, Nothing)
                    End If
                    bFlagSelRamal = True
                    Dim cu As cTab_Ramals = oRamal.lTab_Ramals.Find(Function(w) w.IDRamal = cat)
                    g_oGlobalsArcGis.AddElementoPerfilPlanta(oRamal, cu, pkinible, cGlobalsArcMap.tipoElementPerfilPlanta.Ventosa, "Tipo", "Label", "")
                End If
            End If
        Catch ex As Exception
            ' On any error the message and stack are shown, the cursor is released, every cached
            ' project is dropped so the next click rebuilds it, and the tool is deactivated.
            MsgBox(ex.Message + vbNewLine + ex.StackTrace)
            If oFeatCursor IsNot Nothing AndAlso Marshal.IsComObject(oFeatCursor) Then Marshal.FinalReleaseComObject(oFeatCursor)
            gm_dicProjectes.Clear()
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)

        End Try


    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        ' Converts the screen pixel to map coordinates, snaps it, and updates the snapping
        ' feedback. The snapped location is stored in the global g_MousePoint, which OnMouseDown
        ' uses.
        g_MousePoint = g_oGlobalsArcGis.oMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)
        Dim oSnapResults As ISnappingResult = m_Snapper.Snap(g_MousePoint)
        m_SnappingFeedback.Update(oSnapResults, 0)
        If Not oSnapResults Is Nothing Then
            g_MousePoint = oSnapResults.Location
        End If
        ' Moves the rubber-band line when one is active.
        If Not g_pNewlinefeedback Is Nothing Then g_pNewlinefeedback.MoveTo(g_MousePoint)

    End Sub

    ''' <summary>
    ''' Placement happens on mouse down, so mouse up does nothing.
    ''' </summary>
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub

    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
        ' 27 is the Escape key; with no modifier pressed it ends editing and deactivates the tool.
        If keyCode = 27 And shift = 0 Then
            StopEditing()
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End If
    End Sub
End Class
