Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework

<ComClass(Tool_MoverElemento.ClassId, Tool_MoverElemento.InterfaceId, Tool_MoverElemento.EventsId), _
     ProgId("VELROLIX.Tool_MoverElemento")> _
Public NotInheritable Class Tool_MoverElemento
    Inherits BaseTool

#Region "COM GUIDs"
    ''' <summary>
    ''' These GUIDs identify the tool to COM and ArcMap. Changing them needs re-registration, and
    ''' saved documents stop finding the tool under its old id.
    ''' </summary>
    Public Const ClassId As String = "e03ac2d2-08c1-4863-a7a7-ef5fdba6658f"
    Public Const InterfaceId As String = "761114b5-5597-403e-98e8-cb98e5970e07"
    Public Const EventsId As String = "44855698-0d52-4a16-b24b-173fcb614e7b"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As System.Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As System.Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces give literal braces, e.g.
        ' HKEY_CLASSES_ROOT\CLSID\{e03ac2d2-08c1-4863-a7a7-ef5fdba6658f}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

#End Region
#End Region

    Private m_application As IApplication
    ''' <summary>
    ''' The tool starts in pick mode.
    ''' </summary>
    Private m_selectionMode As Boolean = True
    Private m_SelectedFClass As String
    Private m_SelectedFeatureOID As Long
    Private m_ClickedRed As String
    Public Sub New()
        MyBase.New()

        m_category = ""  'localize text 
        m_caption = "Mover Elemento Perfil/Planta" 'localize text
        m_message = "Mover Elemento Perfil/Planta"  'localize text 
        m_toolTip = "Mover Elemento Perfil/Planta"  'localize text
        m_name = "" 'unique id, non-localizable (e.g. "MyCategory_ArcMapTool")
        Dim sClaveTexto As String = "VELROLIX.Tool_MoverElemento"
        ' Localised texts are used only when both the caption and the message key exist. Otherwise
        ' the Spanish defaults above stay.
        If g_oRegional.dControlTextDic.ContainsKey(UCase$(sClaveTexto & ".caption")) And g_oRegional.dControlTextDic.ContainsKey(UCase$(sClaveTexto & ".message")) Then
            m_caption = g_oRegional.GetRegionalText(UCase$(sClaveTexto & ".caption"), "", "", "", "")
            m_toolTip = m_caption
            m_message = g_oRegional.GetRegionalText(UCase$(sClaveTexto & ".message"), "", "", "", "")
        End If

        ' The bitmap and cursor are embedded resources named after the type, e.g.
        ' "Tool_MoverElemento.bmp". If one is missing, it is traced and the tool is still created.
        Try
            Dim bitmapResourceName As String = Me.GetType().Name & ".bmp"
            m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
            m_cursor = New Cursor(Me.GetType(), Me.GetType().Name & ".cur")
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled
            End If
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)

        ' The globals are set only when a hook is given. The tool is enabled only inside ArcMap.
        If Not hook Is Nothing Then
            m_application = hook
            m_application = hook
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
        '=========================================================================================================================
        'L'usuari fa un Click a l'eina de Moure ELEMENT
        'Lo primer es determinar si tenim alguna FeatureClass seleccionada en la taula de continguts.
        'Si n'hi ha alguna. aleshores tenim un menú contextual amb varies opcions. De totes aquestes nosaltres volem
        'la que incorpora l'eina d'edició
        '=========================================================================================================================
        If g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic) Then
            ' An empty node class means there is nothing to move. A message is shown and the tool
            ' is left.
            If g_oGlobalsArcGis.oNodFClass.FeatureCount(Nothing) = 0 Then
                MsgBox(g_oRegional.GetRegionalText("spmsg149", "", "", "", ""), vbExclamation, "SIGOPRAM")
                DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
                Exit Sub
            Else
                m_selectionMode = True
                ' Snapping for the pick phase.
                SetSnapEnv(False, False, False, False, False, False, True, False, True, False, True)
            End If
        End If
    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        '=========================================================================================================================
        ' Si estamos en el modo selección, hacemos click sobre una de las Ventosas, desagües o elementos genéricos, 
        ' y buscamos el ScreeningPoint correspondiente que está dibujado en el perfil.
        '=========================================================================================================================
        Dim pFeatureCursor As IFeatureCursor = Nothing
        Try
            If g_oGlobalsArcGis.GetProjectFClasses(False) Then
                '---------------------------------------------------------------------------------
                ' Construimos un Diccionario que nos servirá como llista para relacionar
                ' los elementos clickados con el Featureclas al que pertenece.
                '---------------------------------------------------------------------------------
                Const NOVAR = "VENTOSAS", NODESC = "DESAGUES", NOELEM = "ELEMENTOSGENERICOS", NOPP = "PERFILES_PT", NOEST = "ESTACIONES", NOMASC = "MACIZOSV", NOSECC = "SECCIONAMIENTOS"
                ' This is rebuilt on every click, so layers added, removed or renamed since the
                ' last click are taken into account.
                Dim gDicNomFeatClassClick As New Dictionary(Of String, String)
                Dim ListProv = New List(Of String) From {NOVAR, NODESC, NOELEM, NOPP, NOEST, NOMASC, NOSECC}
                Dim player As ILayer
                Dim AFC As String
                For Each AFC In ListProv
                    player = GetFlayer(AFC)
                    ' The key is the layer's display name upper-cased and the value is the fixed
                    ' class name, so a layer renamed in the table of contents still maps to its
                    ' class. A listed layer that GetFlayer cannot find simply cannot be picked.
                    ' Two listed layers with one display name make Add throw, which the Catch
                    ' below shows as a message.
                    If Not player Is Nothing Then gDicNomFeatClassClick.Add(UCase$(player.Name), AFC)
                Next

                ' True means the click picks an element. False means an element is already held
                ' and the click is ignored, since the drop happens in OnMouseUp.
                If m_selectionMode Then
                    ' Con la variable Snapper obtenemos un punto con la tolerancia de snupping establecida (Options de edicion) es
                    ' decir si clickamos en un rango de la tolerancia de snupping respecto de un elemento el punto pasa a ser ese elemento
                    Dim snapResult As ISnappingResult = m_Snapper.Snap(g_MousePoint)

                    If snapResult Is Nothing = False Then
                        ' g_MousePoint es la variable global con la posición del click
                        g_MousePoint = snapResult.Location

                        '-----------------------------------------------------------------------------------------------------------------------
                        ' Comprueba que el elemento clicado sea de una de las clases listadas abajo.
                        ' Como vemos solo son admitidas Ventosas, Desague y Elementos Genericos (que son los que aparecen en un perfil longitudinal)
                        '-----------------------------------------------------------------------------------------------------------------------
                        Dim iPos1 As Integer ' Clave potencial al diccionario

                        ' The snap description is read as "layer name:rest". The text before the
                        ' first colon is upper-cased and looked up in the dictionary. The
                        ' dictionary uses its default comparer, not Option Compare Text, so both
                        ' key and lookup must be upper-cased to match.
                        iPos1 = InStr(snapResult.Description, ":")
                        If iPos1 > 0 Then
                            Dim strClaveDic As String
                            Dim strFClassClick As String
                            strClaveDic = UCase$(Left(snapResult.Description, InStr(snapResult.Description, ":") - 1))
                            If gDicNomFeatClassClick.ContainsKey(strClaveDic) Then
                                strFClassClick = gDicNomFeatClassClick.Item(strClaveDic)
                            Else
                                strFClassClick = ""
                            End If
                            '--------------------------------------------------------------------------
                            ' Seleccionado un PP
                            '--------------------------------------------------------------------------
                            If (strFClassClick = NOPP) Then
                                Dim PPFC As IFeatureClass
                                PPFC = g_oGlobalsArcGis.oPerfilPT
                                Dim pFeatureSel As IFeature
                                'Creem el Cursor per iterar en els elements de l'Arxiu
                                'Grabem la Feature en una variable que posteriorment farem servir per modificar els Punters
                                pFeatureCursor = SearchFeature(PPFC, g_MousePoint, "", "", -1)
                                pFeatureSel = pFeatureCursor.NextFeature
                                'Grabem algunes Variables
                                m_SelectedFeatureOID = pFeatureSel.OID
                                m_SelectedFClass = strFClassClick
                                ' From now on OnMouseDown does nothing until OnMouseUp or OnClick
                                ' sets the mode back to True.
                                m_selectionMode = False
                                m_ClickedRed = pFeatureSel.Value(pFeatureSel.Fields.FindField("RED"))
                                'Pintem l'objecte seleccionat en forma de congelat
                                FeedBackLineDraw2(g_MousePoint)
                                ' The snapping environment is changed for the drop phase. The pick
                                ' settings come back in OnMouseUp after a move or a rejected drop.
                                SetSnapEnv(False, False, False, False, False, False, False, True, False, False, False)

                            ElseIf (strFClassClick = NOVAR) Or (strFClassClick = NODESC) Or (strFClassClick = NOELEM) Or (strFClassClick = NOEST) Or (strFClassClick = NOMASC) Or (strFClassClick = NOSECC) Then
                                '-------------------------------------------------------------------------------------------------
                                ' Pedimos realizar el movimiento de una ventosa, desagüe o estación
                                '-------------------------------------------------------------------------------------------------
                                Dim SpointFC As IFeatureClass
                                SpointFC = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, strFClassClick, True)
                                Dim pSPFC As IFeatureClass
                                pSPFC = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, strFClassClick, True)
                                Dim pFeatureSel As IFeature
                                'Creem el Cursor per iterar en els elements de l'Arxiu
                                'Grabem la Feature en una variable que posteriorment farem servir per modificar els Punters
                                pFeatureCursor = SearchFeature(pSPFC, g_MousePoint, "", "", -1)
                                pFeatureSel = pFeatureCursor.NextFeature
                                'Grabem algunes Variables
                                m_ClickedRed = pFeatureSel.Value(pFeatureSel.Fields.FindField("RED"))
                                m_SelectedFClass = strFClassClick
                                m_SelectedFeatureOID = pFeatureSel.OID
                                ' Pintem l'objecte seleccionat en forma de congelat
                                m_selectionMode = False
                                FeedBackLineDraw2(g_MousePoint)
                                ' Snapping for the drop phase, as set after a profile-point pick.
                                SetSnapEnv(False, True, False, False, False, False, False, False, False, False, False)
                            Else
                                'Liberamos memoria
                                If pFeatureCursor IsNot Nothing AndAlso Marshal.IsComObject(pFeatureCursor) Then Marshal.FinalReleaseComObject(pFeatureCursor)
                                MsgBox("Debe clickar sobre un punto del perfil correspondiente a una Ventosa, Desague o Elemento Genérico", MsgBoxStyle.Information, "SIGOPRAM")
                            End If
                        End If
                    End If
                End If
            End If
        Catch systemException As Exception
            MsgBox(systemException.Message & systemException.StackTrace)
        Finally
            If pFeatureCursor IsNot Nothing AndAlso Marshal.IsComObject(pFeatureCursor) Then Marshal.FinalReleaseComObject(pFeatureCursor)
        End Try
        '=========================================================================================================================
    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        '====================================================================================================
        'D'acord amb les caracteristiques del Snap definides a l'eina d'edició Determina quin cursor fem servir
        ' a l'hora de dibuixar una Linia
        '====================================================================================================
        g_MousePoint = g_oGlobalsArcGis.oMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)
        ' Snapping runs on every move so that the feedback line ends where a drop would land.
        Dim snapResult As ISnappingResult = m_Snapper.Snap(g_MousePoint)
        m_SnappingFeedback.Update(snapResult, 0)
        If snapResult Is Nothing = False Then g_MousePoint = snapResult.Location
        ' Feedback exists only after an element has been picked, so moves before that only update
        ' the snap marker.
        If g_pNewlinefeedback Is Nothing = False Then
            g_pNewlinefeedback.MoveTo(g_MousePoint)
        End If
    End Sub

    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        '=========================================================================================================================
        ' Al dejar suelto el botón del mouse, estamos en el final del movimiento. En éste punto ya sabemos que la ventosa (sea lo
        ' que sea) va a ser desplazada al nuevo punto clickado, y por tanto debemos ejecutar la primitiva que realice esta acción
        '=========================================================================================================================
        Dim sRed, sIdRamal As String
        Dim moProj As cProjecte

        ' Only the arc layer is a valid drop target.
        Dim gDicNomFeatClassClick As New Dictionary(Of String, String)
        Const NOPER = "ARCOS"
        Dim ListProv = New List(Of String) From {NOPER}
        Dim player As ILayer
        Dim AFC As String
        For Each AFC In ListProv
            player = GetFlayer(AFC)
            If Not player Is Nothing Then gDicNomFeatClassClick.Add(UCase$(player.Name), AFC)
        Next

        '------------------------------------------------------------------------------------------------------------------------------
        ' La versión más desarrollada (MoverElementoPerfilPlanta) no permite mover elementos de perfiles desde planta, sino sólo 
        ' desde el perfil mismo. El único código que está implementado es para mover ventosas, desagües y elementos genéricos
        '------------------------------------------------------------------------------------------------------------------------------
        If Shift <> 1 Then
            ' m_selectionMode is left False, so the picked element stays held and the feedback
            ' keeps following the mouse until a release with Shift.
            Exit Sub ' No se ha pulsado la tecla obligatoria para mover un elemento, y por tanto no hacemos nada
        End If

        Dim sIdArc As String
        Dim ListRedClicked As List(Of String) = New List(Of String)

        Dim snapResult As ISnappingResult = m_Snapper.Snap(g_MousePoint)
        'Realizamos un Freeze or CleanOut del elemento que estábamos moviendo (Mirar línea 1289 modGIS_Editor para saber que se pasa como variable a la Función
        FeedBackLineDraw2(g_MousePoint)
        If snapResult Is Nothing Then Exit Sub
        ' The drop point is the snapped location on the arc, not the raw mouse position.
        g_MousePoint = snapResult.Location

        '-----------------------------------------------------------------------------------------------------------------------
        ' Comprueba que el elemento clicado sea UN ARCO, de lo contrario estaríamos fuera de la ventana de edición
        ' (el caso de que seleccionara una ventosa, desagüe o elemento genérico iría dentro de ANALIZAR_EXISTENCIAS, donde
        ' usaríamos una función distinta en vez de MovePuntToOpenPerfPlanta
        '-----------------------------------------------------------------------------------------------------------------------
        Dim iPos1 As Integer ' Clave potencial al diccionario

        ' The same "layer name:" rule applies here. If the description has no colon, nothing below
        ' runs and the picked element stays held for another Shift release.
        iPos1 = InStr(snapResult.Description, ":")
        If iPos1 > 0 Then
            Dim strClaveDic As String
            Dim strFClassClick As String
            strClaveDic = UCase$(Left(snapResult.Description, iPos1 - 1))
            If gDicNomFeatClassClick.ContainsKey(strClaveDic) Then
                strFClassClick = gDicNomFeatClassClick.Item(strClaveDic)
            Else
                strFClassClick = ""
            End If
            'Seleccionado un arco
            If (strFClassClick = NOPER) Then
                ' Buscamos la feature a la que pertenece el punto clicado
                Dim PointFC As IFeatureClass
                PointFC = g_oGlobalsArcGis.oArcFClass
                Dim pFeatureCursor As IFeatureCursor
                Dim pFeatureSel As IFeature
                'Creem el cursor per iterar en els elements del ScreeningPoint
                'Grabem la Feature en una variable que posteriorment farem servir per modificar els Punters
                pFeatureCursor = SearchFeature(PointFC, g_MousePoint, "", "", -1)
                'Sólo debe ser una feature el resultado de la búsqueda
                pFeatureSel = pFeatureCursor.NextFeature
                ' If no arc is found at the point, nothing is reset and the element stays held.
                If Not pFeatureSel Is Nothing Then

                    sRed = pFeatureSel.Value(pFeatureSel.Fields.FindField("RED"))
                    sIdRamal = pFeatureSel.Value(pFeatureSel.Fields.FindField("IDRamal"))
                    sIdArc = pFeatureSel.Value(pFeatureSel.Fields.FindField("IDArc"))

                    '-------------------------------------------------------------
                    ' Buscamos la red del arco, en general será la misma que la que 
                    ' contiene al perfil, pero puede ser que el ramal principal 
                    ' no comience justo en el primer arco del perfil. Por lo tanto
                    ' podría tratarse de un arco de un perfil, que es contenido por 
                    ' otro perfil perteneciente a otra red, de modo que al parar buscar
                    '-------------------------------------------------------------

                    ListRedClicked.Add(pFeatureSel.Value(pFeatureSel.Fields.FindField("RED")))
                    ListRedClicked = ListRedClicked.Distinct().ToList

                    ' Projects are cached by RED value. A project is built and its branch table
                    ' loaded only the first time its network is met, and later drops reuse it.
                    If gm_dicProjectes.ContainsKey(sRed) Then
                        moProj = gm_dicProjectes.Item(sRed)
                    Else
                        moProj = New cProjecte(g_oGlobals.sConnString, sRed, g_oGlobals, 2, False, False, False, True, False, Nothing, False, False)
                        gm_dicProjectes.Add(sRed, moProj)
                        ' The branch table is loaded once, when the project is created.
                        moProj.Get_ListaTab_Ramals(sRed, Nothing)
                    End If

                    'Lee la Geometria 
                    Dim pNewPolylineGeometry = g_pNewlinefeedback.Stop()

                    ' The element is found by the class and OID stored at pick time. It is moved
                    ' to the snapped point and takes the arc's IDArc, RED and IDRamal.
                    g_oGlobalsArcGis.MovelElementoPerfilPlanta(m_SelectedFClass, m_SelectedFeatureOID, g_MousePoint, moProj, sIdArc, sRed, sIdRamal)

                    'Buidem variables i objectes          

                    g_pNewlinefeedback = Nothing
                    g_hasMouseMoved = False

                    ' Reset so the next click picks a new element.
                    m_selectionMode = True 'Para que vuelva a iniciar con selectionMode=True

                    ' Se deja la herramienta con el valor por defecto para la siguiente edición
                    ' habilitando la selección de elemento
                    SetSnapEnv(False, False, False, False, False, False, True, False, True, False, True)

                    ' Only the geography phase is redrawn, so the moved element shows in its new
                    ' place.
                    g_oGlobalsArcGis.oMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, Nothing, Nothing)

                End If
                If pFeatureCursor IsNot Nothing AndAlso Marshal.IsComObject(pFeatureCursor) Then Marshal.FinalReleaseComObject(pFeatureCursor)

            Else
                ' The drop landed on something that is not an arc. State is reset the same way as
                ' after a move, so the user must pick again.
                MsgBox("Función no implementada. Desplace los elementos del perfil desde la planta.", MsgBoxStyle.OkCancel, "SIGOPRAM")
                g_pNewlinefeedback = Nothing
                g_hasMouseMoved = False

                m_selectionMode = True 'Para que vuelva a iniciar con selectionMode=True

                ' Se deja la herramienta con el valor por defecto para la siguiente edición
                ' habilitando la selección de elemento
                SetSnapEnv(False, False, False, False, False, False, True, False, True, False, True)
            End If
        End If

    End Sub

    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
        '==========================================================================================================================================
        ' Es obligatorio teclar ESCAPE para salir de la posible edición que se está produciendo
        ' al desplazar un punto. De lo contrario, el programa seguiría en bucle pensando que
        ' queremos mover otro punto más.
        '==========================================================================================================================================
        If keyCode = 27 And shift = 0 Then
            ' The edit is stopped before the tool is deactivated.
            StopEditing()
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End If
    End Sub
End Class
