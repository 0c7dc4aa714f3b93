' Sets up a form that lists the branches of one network and prepares the data for editing elements
' along them. On load it subscribes to two global events, translates the controls, and forces
' comma decimals on the UI thread. It builds the view with SetUpForm and names the Excel import
' columns. SetUpForm rebuilds the project for a network, binds the sorted branch list, picks the
' profile configuration and terrain raster, then calls updateform. Closing unsubscribes and clears
' the global form reference.
Option Compare Text
Imports VELROLIX.ModFun
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.ArcMapUI
Partial Public Class frmVentosasDesagues
    Inherits System.Windows.Forms.Form

    '---------HANDLERS-----------------------------------
    Private Sub frmVentosasDesagues_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These subscriptions are removed in FormClosed; without that, the shared events would
        ' keep calling into a closed form.
        AddHandler cGlobalEvents.evCambiaRedEventRaised, AddressOf CambiaRedEventFired
        AddHandler cGlobalEvents.evCambiaRamalPKOrigenRaised, AddressOf CambiaPKorigenEventFired

        'Ponemos el texto de los controles segun el idioma elegido
        g_oRegional.UpdateControlText("", Me)

        Dim culture As System.Globalization.CultureInfo
        ' The current culture is cloned so it can be changed. The change lasts on the thread after
        ' the form closes, so "1.234,5" parses as 1234.5 in any later code on this thread.
        culture = CType(Application.CurrentCulture.Clone(), System.Globalization.CultureInfo)
        culture.NumberFormat.NumberDecimalSeparator = ","
        culture.NumberFormat.NumberGroupSeparator = "."
        System.Threading.Thread.CurrentThread.CurrentCulture = culture

        ' SetUpForm reads the profile configuration from sGeoPath, so without that path the list
        ' stays empty until a network-change event arrives.
        If g_oGlobals.sGeoPath IsNot Nothing Then Call SetUpForm(m_aRed, m_OrderByNombre)
        ProgressBar1.Value = 0

        'Poblamos los fields de la importación desde excel
        m_lExcelFields.Add("IDRamal")
        m_lExcelFields.Add("Ramal")
        m_lExcelFields.Add("Red")
        m_lExcelFields.Add("pk")
        m_lExcelFields.Add("Tipo")
        m_lExcelFields.Add("Obs")
        m_lExcelFields.Add("DN")
        m_lExcelFields.Add("PN")
        m_lExcelFields.Add("PROP2")
        m_lExcelFields.Add("PROP3")
        m_lExcelFields.Add("PROP4")
    End Sub
    Private Sub CambiaRedEventFired(ByVal sender As Object, ByVal typ As String, ByVal msg As String)
        Dim wwww As String
        ' Only a visible form reacts, so a hidden form is not rebuilt from the database.
        If Me.Visible Then
            wwww = String.Concat(Now.ToLocalTime.ToString, " received ", typ, " / ", msg, vbCrLf)

            ' The event's typ argument is the new network name. It is stored so later reloads,
            ' such as the branch-origin event, use it.
            m_aRed = typ
            Call SetUpForm(m_aRed, m_OrderByNombre)
        End If
    End Sub
    Private Sub CambiaPKorigenEventFired(ByVal sender As Object, ByVal msg As String)
        ' Reloads with the remembered network and sort order.
        If Me.Visible Then Call SetUpForm(m_aRed, m_OrderByNombre)
    End Sub

    Private Sub frmVentosasDesagues_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Clearing the shared reference lets other code tell that the form is gone and open a new
        ' one.
        theVentosasDesaguesForm = Nothing
        RemoveHandler cGlobalEvents.evCambiaRedEventRaised, AddressOf CambiaRedEventFired
        RemoveHandler cGlobalEvents.evCambiaRamalPKOrigenRaised, AddressOf CambiaPKorigenEventFired
        g_App.Visible = True 'No sé por qué se pilla el foco.
    End Sub
    Private Sub SetUpForm(ByVal aRED As String, ByVal ordenaNombre As Boolean)
        '1) Cargando elementos'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        m_oProjecte = New cProjecte(g_oGlobals.sConnString, aRED, g_oGlobals, 2, False, True, False, True, False, Nothing, False, False)
        g_oGlobalsArcGis.ActualizaTab_Ramales(m_oProjecte)
        m_oProjecte.ClasificaNodosConRamalPks()
        m_oProjecte.InformaPresionesArcosVertices()
        m_oProjecte.SetTuberiasDic(True)
        m_oProjecte.CalculaDExteriorTuberias()

        'Mejoramos el listado de ramales con un campo que permita saber si el ramal es de 2ria o de 3ria. NOs permtirá mejorar el listado mostrado
        m_oProjecte.Get_ListaTab_Ramals2(aRED)
        ' Each branch is flagged as tertiary or not so the list can tell the kinds apart.
        m_oProjecte.lTab_Ramals.ForEach(Sub(w) w.bIsRamal3ria = m_oProjecte.isRamal3ria(w.IDRamal))

        '2) Mostrando los elementos ramales. Pudiendo ordenarlos por IdRamal'''''''''''''''''''''''''''''''''
        Dim ll As List(Of cNodos) = m_oProjecte.lNodes.FindAll(Function(w) w.NODETYPE = enumEndNodeType.Node_Vertice_Final_rama)

        m_lTabRamals.Clear()
        For Each t As cNodos In ll
            ' There is one entry per end-of-branch vertex node. A missing branch record is
            ' reported and skipped, so the list may be shorter than ll.
            Dim oTabRamal As cTab_Ramals = m_oProjecte.dicTabRamals.Item(t.idRamalGen)
            If Not oTabRamal Is Nothing Then
                m_lTabRamals.Add(oTabRamal)
            Else
                MsgBox("Error! Verifique el ramal ID = " & t.idRamalGen, MsgBoxStyle.Critical, "SIGOPRAM")
            End If
        Next
        If ordenaNombre Then
            ' The sorted copy replaces the field, and that new list is what gets bound to
            ' lstRamales.
            m_lTabRamals = m_lTabRamals.OrderBy(Function(x) x.NomRamal).ToList
        Else
            m_lTabRamals = m_lTabRamals.OrderBy(Function(x) x.IDRamal).ToList
        End If
        lstRamales.DataSource = m_lTabRamals

        '3) Ponemos el grafico del ventosa------------------------------------------------------------------
        Dim oTab_PerfilConfig_Ventosa As New cTab_PerfilesConfig(g_oGlobals.sGeoPath)
        Dim ll2 As List(Of cTab_PerfilesConfig) = oTab_PerfilConfig_Ventosa.GetListOfElements
        'Buscamos la fila de la red con los datos del grafico. Asi ponemos el grafico en el Picturebox del tab de definicion del perfil
        oTab_PerfilConfig = ll2.Find(Function(w) w.Red = aRED)
        ' The lookup tries the row for this network first, then the "?" default row, then an empty
        ' configuration. In the fallback cases Red is set to the current network.
        If oTab_PerfilConfig Is Nothing Then
            oTab_PerfilConfig = ll2.Find(Function(w) w.Red = "?")
            If oTab_PerfilConfig Is Nothing Then
                oTab_PerfilConfig = New cTab_PerfilesConfig
            End If
            oTab_PerfilConfig.Red = aRED
        End If

        '4) Cargamos el MDT '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If oTab_PerfilConfig.sMDT Is Nothing Or oTab_PerfilConfig.sMDT = "" Then
            ' With no raster path, the global terrain model is used. If a named raster cannot be
            ' opened, oMDT_ keeps whatever it held.
            oTab_PerfilConfig.oMDT_ = g_oGlobalsArcGis.oMDT
        Else
            Dim oRasterDataset = g_oGlobalsArcGis.GetRasterDataset(oTab_PerfilConfig.sMDT)
            If Not oRasterDataset Is Nothing Then oTab_PerfilConfig.oMDT_ = oRasterDataset.CreateDefaultRaster
        End If
        '5) Ponemos los elementos ya definidos'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        updateform()
    End Sub
End Class
