' Provides an ArcMap tool that places a drain element on a pipe profile at the clicked position.
' OnClick loads the project feature classes, configures snapping and records the display name of
' the ARCOS layer. OnMouseMove keeps g_MousePoint at the snapped position. OnMouseDown handles two
' cases. A snap on that layer takes the network, branch and arc from the arc feature and computes
' the PK on the arc. Any other click takes the network from the combo box. Projects are cached per
' network in gm_dicProjectes, and an error clears that cache.
Option Compare Text

Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF.BaseClasses

Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.ArcMapUI

Imports System.Math


''' <summary>
''' Summary description for Tool_Desagues.
''' </summary>
<ComClass(Tool_Desagues.ClassId,
		 Tool_Desagues.InterfaceId,
		 Tool_Desagues.EventsId),
ProgId("VELROLIX.Tool_Desagues")>
Public NotInheritable Class Tool_Desagues
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool


#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs on COM registration and adds the class to the ArcMap commands category.
    ''' </summary>
    <ComRegisterFunction()>
    <ComVisible(False)>
    Shared Sub RegisterFunction(ByVal registerType As Type)
        'Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call
    End Sub

    ''' <summary>
    ''' Removes the category entry on COM unregistration.
    ''' </summary>
    <ComUnregisterFunction()>
    <ComVisible(False)>
    Shared Sub UnregisterFunction(ByVal registerType As Type)
        'Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces emit literal braces around the type's GUID in the registry key.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region


    Private m_application As ESRI.ArcGIS.Framework.IApplication
    ''' <summary>
    ''' Display name of the ARCOS layer, set in OnClick and compared with the snap description
    ''' prefix in OnMouseDown; it is Nothing until OnClick has succeeded once.
    ''' </summary>
    Private m_ArcosLayrName As String

    ''' <summary>
    ''' COM identities used by the ComClass attribute.
    ''' </summary>
    Public Const ClassId As String = "ef7c948e-9513-4432-85f2-a56f2d2f1be4"
    Public Const InterfaceId As String = "12582ac5-c654-4e57-8046-22f49434f0fc"
    Public Const EventsId As String = "2ed9baea-06ae-46bb-9929-5788956c794c"

    Public Sub New()
        MyBase.New()

        m_category = ""
        m_caption = "Colocar Desague"
        m_message = "Colocar Desague"
        m_toolTip = "Colocar Desagua"
        m_name = "" 'probably you want to define your own unique name

        ' Regional texts are looked up under this prefix and replace the defaults only when both
        ' the caption and message keys exist.
        Dim idxTxt As String = "VELROLIX.VELROLIX.Tool_Desague"

        If g_oRegional.dControlTextDic.ContainsKey(UCase(idxTxt & ".CAPTION")) And g_oRegional.dControlTextDic.ContainsKey(UCase(idxTxt & ".MESSAGE")) Then
            m_caption = g_oRegional.GetRegionalText(UCase(idxTxt & ".CAPTION"), "", "", "", "")
            m_toolTip = m_caption
            m_message = g_oRegional.GetRegionalText(UCase(idxTxt & ".MESSAGE"), "", "", "", "")
        End If

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
            m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name + ".cur")
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    ''' <summary>
    ''' Stays disabled while no connection string is set, whatever OnCreate decided.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled As Boolean
        Get
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            End If

            Return MyBase.Enabled
        End Get
    End Property

    ''' <summary>
    ''' Enabled only when hosted by ArcMap; a null hook leaves the state unchanged.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, ESRI.ArcGIS.Framework.IApplication)

            If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        If g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic) Then

            ' An empty arc class deactivates the tool and resets the shared mouse-moved flag.
            If g_oGlobalsArcGis.oArcFClass.FeatureCount(Nothing) = 0 Then
                MsgBox(g_oRegional.GetRegionalText("spmsg149", "", "", "", ""), MsgBoxStyle.Exclamation, "SIGOPRAM") 'No ha seleccionado ningún arco!
                DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
                g_hasMouseMoved = False
            Else
                SetSnapEnv(False, True, False, False, False, False, False, True, False, False, False) 'Desagues
            End If

            ' Read whenever the classes load, even on the empty-arcs path, so the name reflects
            ' the current map's ARCOS layer.
            Dim oLayer As ESRI.ArcGIS.Carto.ILayer = GetFLayer("ARCOS")
            m_ArcosLayrName = oLayer.Name
        End If

    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

        Dim oFCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor = Nothing
        Try
            Dim vCam As String
            Dim vCao As String
            Dim oFeature As ESRI.ArcGIS.Geodatabase.IFeature
            Dim bPrimerPunto As Boolean = False
            Dim oProj As cProjecte
            ' -1 stands for a PK not yet computed; in the fallback path it is passed in before
            ' being filled.
            Dim vPk As Double = -1.0
            If Button = 1 Then 'Boton izq del mouse
                Dim pSnappingResult As ISnappingResult = m_Snapper.Snap(g_MousePoint) 'Buscamos objetos a snapejar
                If pSnappingResult Is Nothing = False Then
                    g_MousePoint = pSnappingResult.Location

                    Dim lRedes As New List(Of String)

                    'Arco/Perfil?
                    Dim iPosObj As Integer
                    iPosObj = InStr(pSnappingResult.Description, ":")
                    ' A tangent snap forces iPosObj to 1, so it reaches the layer-name test even
                    ' without a colon, using a zero-length prefix.
                    If pSnappingResult.Type = esriSnappingType.esriSnappingTypeTangent Then
                        iPosObj = 1
                    End If
                    If iPosObj > 0 Then

                        ' The comparison is case-insensitive, both through UCase and Option
                        ' Compare Text; for example, "Arcos:12" matches a layer named "ARCOS".
                        If UCase(Left(pSnappingResult.Description, iPosObj - 1)) = UCase(m_ArcosLayrName) Then
                            oFCursor = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oArcFClass, g_MousePoint, "", "", -1)
                            oFeature = oFCursor.NextFeature
                            Dim vRed As String
                            If Not oFeature Is Nothing Then
                                vRed = oFeature.Value(oFeature.Fields.FindField("RED"))
                                vCam = oFeature.Value(oFeature.Fields.FindField("IDRamal"))
                                Dim vIdArco As String = oFeature.Value(oFeature.Fields.FindField("IDArc"))

                                lRedes.Add(oFeature.Value(oFeature.Fields.FindField("RED")))
                                lRedes = lRedes.Distinct.ToList

                                ' Each network's project is built and its branch table loaded only
                                ' once, then reused on later clicks until an error clears the
                                ' cache.
                                If gm_dicProjectes.ContainsKey(vRed) Then
                                    oProj = gm_dicProjectes.Item(vRed)
                                Else
                                    oProj = New cProjecte(g_oGlobals.sConnString, vRed, g_oGlobals, 2, False, False, False, True, False, Nothing, False, False)
                                    gm_dicProjectes.Add(vRed, oProj)
                                    oProj.Get_ListaTab_Ramals(vRed, Nothing)
                                End If

                                ' Prepares this arc's vertices and segments in oProj for the
                                ' branch before its PK is computed on the next line.
                                g_oGlobalsArcGis.GetArcosVerticesSegments(oProj, Nothing, vIdArco, vCam, True)

                                ' Converts the snapped map position into a PK along that arc.
                                vPk = oProj.GetArco2(vIdArco).GetPk(g_MousePoint.X, g_MousePoint.Y)

                                ' The profile is the branch whose IDRamal equals the arc's
                                ' IDRamal; Find returns Nothing when none matches.
                                Dim oPerfil As cTab_Ramals = oProj.lTab_Ramals.Find(Function(w) w.IDRamal = vCam)

                                If Not oPerfil Is Nothing Then
                                    ' Adds a Desague element at the computed PK, then redraws the
                                    ' view.
                                    g_oGlobalsArcGis.AddElementoPerfilPlanta(oProj, oPerfil, vPk, cGlobalsArcMap.tipoElementPerfilPlanta.Desague, "Tipo", "Label", "")
                                    g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
                                Else
                                    MsgBox("No existe ramal o perfil!", MsgBoxStyle.Exclamation, "SIGOPRAM")
                                    If System.Runtime.InteropServices.Marshal.IsComObject(oFCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCursor)
                                    Exit Sub
                                End If
                            End If

                            ' Every click on the arcs layer ends here, even when no arc feature
                            ' was found, so the fallback below runs only for other snaps or no
                            ' snap.
                            If System.Runtime.InteropServices.Marshal.IsComObject(oFCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCursor)
                            Exit Sub
                        End If
                    End If
                End If

                ' Fallback path: the network comes from the combo, and
                ' GetPerfilRamalPKfromMapPoint sets the branch and PK for the current point; a
                ' branch of "X" means none, and nothing is placed.
                Dim vRedSel As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
                g_oGlobalsArcGis.GetPerfilRamalPKfromMapPoint(vRedSel, vCam, vPk, False)
                If vCam <> "X" Then
                    ' With Shift held (value 1), the user can type the PK, starting from the
                    ' computed value; text that cannot convert to Double throws into the handler.
                    If Shift = 1 Then
                        vPk = InputBox("Entre PK (m)", "SIGOPRAM", vPk)
                    End If

                    ' Uses the same per-network cache as the arc path, keyed by the combo's
                    ' network.
                    If gm_dicProjectes.ContainsKey(vRedSel) Then
                        oProj = gm_dicProjectes.Item(vRedSel)
                    Else
                        oProj = New cProjecte(g_oGlobals.sConnString, vRedSel, g_oGlobals, 2, False, False, False, True, False, Nothing, False, False)
                        gm_dicProjectes.Add(vRedSel, oProj)
                        oProj.Get_ListaTab_Ramals(vRedSel, Nothing)
                    End If

                    bPrimerPunto = True

                    Dim oPerfil As cTab_Ramals = oProj.lTab_Ramals.Find(Function(w) w.IDRamal = vCam)
                    g_oGlobalsArcGis.AddElementoPerfilPlanta(oProj, oPerfil, vPk, cGlobalsArcMap.tipoElementPerfilPlanta.Desague, "Tipo", "Label", "")

                End If
            End If
        Catch ex As Exception
            ' On error, the message is shown and the project cache is cleared, so the next use
            ' rebuilds projects from the database; the cursor is then released and the tool
            ' deactivated.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            gm_dicProjectes.Clear()
            If Not oFCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oFCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCursor)
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End Try
    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        ' On Error Resume Next moves past any failure, so moving the mouse never raises an error.
        On Error Resume Next

        ' Screen pixels become map coordinates, replaced by the snap location when a snap occurs;
        ' OnMouseDown snaps this stored point again.
        g_MousePoint = g_oGlobalsArcGis.oMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)
        Dim pSnappingResult As ISnappingResult = m_Snapper.Snap(g_MousePoint) 'Buscamos objetos a snapejar
        m_SnappingFeedback.Update(pSnappingResult, 0)

        If pSnappingResult Is Nothing = False Then
            g_MousePoint = pSnappingResult.Location 'snap to a object
        End If

        ' Moves the shared line feedback only when one exists.
        If g_pNewlinefeedback Is Nothing = False Then
            g_pNewlinefeedback.MoveTo(g_MousePoint)
        End If
    End Sub

    ''' <summary>
    ''' Button release does nothing; placement happens in OnMouseDown.
    ''' </summary>
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub
End Class
