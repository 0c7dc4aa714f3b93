' Provides an ArcMap tool that turns a click on the pipe network into a pk on a ramal, then either
' centres the profile at that pk or marks and centres it on the map. OnMouseMove keeps the shared
' g_MousePoint snapped under the cursor, and OnMouseDown snaps it again to decide between two
' paths. A snap on the ARCOS layer goes through the clicked feature's arc to CenterAtPerfilPK.
' Other snaps use the network chosen in the combo and GetPerfilRamalPKfromMapPoint, ending in
' MarcarPKenPlanta. Projects are cached per network name in gm_dicProjectes and reused across
' clicks, and any error in OnMouseDown empties that cache and deactivates the tool.
Option Compare Text

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Controls
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Drawing

''' <summary>
''' Exposed as a COM class with fixed identifiers so ArcMap can create the tool by its ProgId; the
''' constants below must stay in step with this attribute.
''' </summary>
<ComClass(Tool_Perfil_InsertarNodo.ClassId, Tool_Perfil_InsertarNodo.InterfaceId, Tool_Perfil_InsertarNodo.EventsId), _
ProgId("VELROLIX.Tool_Perfil_InsertarNodo")> _
Public NotInheritable Class Tool_Perfil_InsertarNodo
    Inherits BaseTool
#Region "COM Registration Function(s)"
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

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces in the format string produce literal braces, so the key reads
        ' HKEY_CLASSES_ROOT\CLSID\{33e0dcca-...} with the class GUID inside.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    ''' <summary>
    ''' Must build exactly the same key as the registration routine, or the unregister call would
    ''' target a different entry.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
    ''' <summary>
    ''' Changing any of these identifiers makes ArcMap treat the tool as a different component, so
    ''' existing registrations would no longer match.
    ''' </summary>
    Public Const ClassId As String = "33e0dcca-cab6-4820-af79-3af2fea13620" 'CLSID Of OBJECT
    Public Const InterfaceId As String = "187864e3-88df-4a47-8431-eb00298e4088"    'IID of INTERFACE

    Public Const EventsId As String = "c4885ec2-e78d-4d8a-b31f-932e1c8a1b8d"     'CLSID of the OBJECTS EVENTS INTERFACE

    ''' <summary>
    ''' Filled in OnCreate from the hook and also copied into the global g_App.
    ''' </summary>
    Private m_application As IApplication
    ''' <summary>
    ''' Refreshed on every mouse down from the ARCOS layer and compared with the layer part of the
    ''' snap description; it stays empty until that layer is found.
    ''' </summary>
    Private m_ArcosLayrName As String = ""

    Public Sub New()
        MyBase.m_category = ""  'localizable text 
        MyBase.m_caption = "Pk to XY"  'localizable text 
        MyBase.m_message = "Marca en el mapa el pk clickado en el perfil"  'localizable text
        MyBase.m_toolTip = "Marca en el mapa el pk clickado en el perfil" 'localizable text 
        MyBase.m_name = ""   'unique Id, non-localizable (e.g. "MyCategory_MyTool")


        Dim currentClass As String = "VELROLIX.Tool_Perfil_InsertarNodo"
        ' Regional texts replace the defaults only when both the caption and the message keys
        ' exist, so a partial translation keeps all the built-in texts; the tooltip then reuses
        ' the caption.
        If g_oRegional.dControlTextDic.ContainsKey(UCase(currentClass & ".caption")) And g_oRegional.dControlTextDic.ContainsKey(UCase(currentClass & ".message")) Then
            MyBase.m_caption = g_oRegional.GetRegionalText(UCase(currentClass & ".caption"), "", "", "", "")
            MyBase.m_toolTip = MyBase.m_caption
            MyBase.m_message = g_oRegional.GetRegionalText(UCase(currentClass & ".message"), "", "", "", "")
        End If

        ' The bitmap and cursor are read from embedded resources named after the type, such as
        ' Tool_Perfil_InsertarNodo.bmp; a missing resource is only traced and construction still
        ' completes.
        Try
            Dim bitmapName As String = Me.GetType().Name & ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapName)
            MyBase.m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name & ".cur")
        Catch ex As System.Exception
            Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' Return false if you want your tool to be disabled.
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled
            End If
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook IsNot Nothing Then
            m_application = CType(hook, IApplication)
            g_App = m_application
            ' Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        ' When GetProjectFClasses returns False nothing is set up and the click is ignored.
        If g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic) Then
            ' An empty arc feature class gives nothing to snap to, so the user is warned and the
            ' tool is switched off at once.
            If g_oGlobalsArcGis.oArcFClass.FeatureCount(Nothing) = 0 Then
                MsgBox(g_oRegional.GetRegionalText("spmsg149", "", "", "", ""), MsgBoxStyle.Exclamation, "SIGOPRAM")
                DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
                g_hasMouseMoved = False
                Exit Sub
            End If

            ' Configures the snapping environment used by m_Snapper in the mouse handlers.
            SetSnapEnv(False, True, False, False, False, False, False, True, False, False, False)
        Else
            'No inicializado el SIG
        End If
    End Sub


    ''' <summary>
    ''' Finds the map point for pk aPK on the given ramal after loading that ramal's vertices and
    ''' segments, then draws a short tick perpendicular to the ramal's bearing there; with AddPoint
    ''' False it only centres the map.
    ''' </summary>
    Private Sub MarcarPKenPlanta(ByVal m_oProjecte As cProjecte, ByVal oTabRamal As cTab_Ramals, ByVal aPK As Double, ByVal AddPoint As Boolean)
        Dim IDRamal As Integer = oTabRamal.IDRamal
        g_oGlobalsArcGis.GetArcosVerticesSegments(m_oProjecte, Nothing, "", IDRamal, False)

        Dim oArcPoint As cArcosVertices = m_oProjecte.GetPointFromRamalPK(IDRamal, aPK)
        If oArcPoint IsNot Nothing Then
            Dim RumboAngle1 As Double = oArcPoint.Rumbo1Rad
            ' For a bearing of 0 rad this is PI/2, so adding a further PI below points the tick at
            ' angle 3PI/2.
            Dim RumboAngle2 As Object = RumboAngle1 + (Math.PI / 2)
            Dim aPoint As IPoint = New ESRI.ArcGIS.Geometry.Point
            Dim r As Integer = 10
            Dim x1 As Object = oArcPoint.X + r * Math.Cos(RumboAngle2)
            Dim y1 As Object = oArcPoint.Y + r * Math.Sin(RumboAngle2)
            ' With r = 10 and a bearing of 0, x2 = X + 10*cos(3PI/2) = X and y2 = Y +
            ' 10*sin(3PI/2) = Y - 10, giving a tick 10 map units long.
            Dim x2 As Object = oArcPoint.X + r * Math.Cos(RumboAngle2 + Math.PI)
            Dim y2 As Object = oArcPoint.Y + r * Math.Sin(RumboAngle2 + Math.PI)
            Dim lPoint1 As New ESRI.ArcGIS.Geometry.Point()
            lPoint1.PutCoords(oArcPoint.X, oArcPoint.Y)
            Dim lPoint2 As New ESRI.ArcGIS.Geometry.Point
            lPoint2.PutCoords(x2, y2)

            Dim aLine As New ESRI.ArcGIS.Geometry.Polyline

            aLine.AddPoint(lPoint1)
            aLine.AddPoint(lPoint2)
            Dim lColor As Color = New Color
            lColor = System.Drawing.Color.Red
            'Crear Graphics 
            If AddPoint Then
                ' The label sits at the outer end of the tick and shows the ramal name and the pk
                ' rounded to one decimal, so 1234.56 appears as 1234.6.
                AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, lPoint2, lColor, lColor, Nothing, Nothing, oTabRamal.NomRamal & vbCrLf & "pk: " & Math.Round(aPK, 1) & vbCrLf & vbCrLf, True, 1, 1)
                AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, aLine, lColor, lColor, Nothing, Nothing, "", True, 6, 1)
                CenterMapToPoint(lPoint1.X, lPoint1.Y, True, True, "", System.Drawing.Color.Red, System.Drawing.Color.Red, 6)
            Else
                CenterMapToPoint(lPoint1.X, lPoint1.Y, False, True, "", System.Drawing.Color.Red, System.Drawing.Color.Red, 6)
            End If
        Else
            'No hay coordenadas para ese PK.
        End If
    End Sub
    ''' <summary>
    ''' Works on the point left in g_MousePoint by OnMouseMove rather than converting X and Y
    ''' itself.
    ''' </summary>
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        'Seleccionar el RAMAL que corresponde al punto seleccionado y
        'mostrar su corte longitudinal sobre la vista.
        Dim FeatureCursor As IFeatureCursor = Nothing
        Try
            Dim IDRamal As String
            Dim m_oLayer As ILayer
            Dim oFeature As IFeature
            Dim lpk As Double = -1
            Dim aRedname As String
            Dim m_oProjecte As cProjecte
            Dim bCambiosRamals As Boolean = False
            'Seleccionar el punto de la tuberia (Seleccionar otra configuracion si está activo)
            'Si usamos un diccionario guardamos el nombre de la red y el navegador?

            m_oLayer = GetFlayer("ARCOS")
            If Not m_oLayer Is Nothing Then
                m_ArcosLayrName = m_oLayer.Name
            End If

            ' Only the left button is handled; other buttons do nothing.
            If Button = 1 Then
                'Seleccionar elemento RED  más cercano
                Dim lSnapResult As ISnappingResult = m_Snapper.Snap(g_MousePoint)

                If Not lSnapResult Is Nothing Then
                    g_MousePoint = lSnapResult.Location
                    Dim oArcosList As New List(Of String)
                    Dim pos As Integer = InStr(lSnapResult.Description, ":", CompareMethod.Text)
                    'Si es un vertice es que es el punto dentro de la tuberia. No etiqueta.
                    If lSnapResult.Type = CType(32, esriSnappingType) Then pos = 1

                    If pos > 0 Then
                        Dim layerNm As String = UCase(Left(lSnapResult.Description, pos - 1))

                        'Si es la capa de redes 
                        If layerNm = UCase(m_ArcosLayrName) Then
                            ' Only the first feature returned at the mouse point is used.
                            FeatureCursor = SearchFeature(g_oGlobalsArcGis.oArcFClass, g_MousePoint, "", "", -1)
                            oFeature = FeatureCursor.NextFeature
                            If Not oFeature Is Nothing Then
                                aRedname = oFeature.Value(oFeature.Fields.FindField("RED"))
                                Dim IDArco As String
                                'Warning Convert to cArcos
                                'Buscar el más cercano dentro de la RedName seleccionada
                                'Buscar el ramal más cercano en el punto del RAMAL seleccionado
                                IDRamal = CInt(oFeature.Value(oFeature.Fields.FindField("IDRamal")))
                                IDArco = CStr(oFeature.Value(oFeature.Fields.FindField("IDArc")))
                                oArcosList.Add(oFeature.Value(oFeature.Fields.FindField("RED")))
                                oArcosList = oArcosList.Distinct.ToList
                                'Warning mirar si ya tenemos el proyecto, si todonodos lo montamos
                                If gm_dicProjectes.ContainsKey(aRedname) Then
                                    m_oProjecte = gm_dicProjectes(aRedname)
                                Else
                                    'Montar proyecto
                                    m_oProjecte = New cProjecte(g_oGlobals.sConnString, aRedname, g_oGlobals, 2, False, False, False, True, False, Nothing, False, False)
                                    gm_dicProjectes.Add(aRedname, m_oProjecte)
                                    m_oProjecte.Get_ListaTab_Ramals(aRedname, Nothing)
                                End If

                                ' The arc's vertices must be loaded before GetArco2 can measure
                                ' the pk of the mouse point along it.
                                g_oGlobalsArcGis.GetArcosVerticesSegments(m_oProjecte, Nothing, IDArco, IDRamal, True)
                                With m_oProjecte
                                    lpk = .GetArco2(IDArco).GetPk(g_MousePoint.X, g_MousePoint.Y)
                                End With
                                Dim aTabRamal As cTab_Ramals = m_oProjecte.lTab_Ramals.Find(Function(w) w.IDRamal = IDRamal)
                                If Not aTabRamal Is Nothing Then
                                    ' The flag is True only when Shift equals vbShiftMask exactly,
                                    ' so Shift combined with another modifier counts as False.
                                    g_oGlobalsArcGis.CenterAtPerfilPK(m_oProjecte, aTabRamal, lpk, Shift = vbShiftMask)
                                Else
                                    MsgBox("No existe ramal o perfil!", MsgBoxStyle.Exclamation, "SIGOPRAM")
                                    ' The COM cursor is released on every early exit, since the
                                    ' garbage collector would otherwise keep the underlying cursor
                                    ' alive.
                                    If System.Runtime.InteropServices.Marshal.IsComObject(FeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(FeatureCursor)
                                    Exit Sub
                                End If
                            End If

                            ' This exit is reached even when no feature was found, so the combo
                            ' path below runs only for snaps outside the ARCOS layer.
                            If System.Runtime.InteropServices.Marshal.IsComObject(FeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(FeatureCursor)
                            Exit Sub
                        End If
                    End If
                Else
                    MsgBox("Debe clickar sobre una tuberia de la red!", MsgBoxStyle.Exclamation, "SIGOPRAM")
                    Exit Sub
                End If

                ' Fallback path: the network comes from the selected combo entry instead of the
                ' clicked feature.
                aRedname = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)

                ' After this call, a value of "X" in IDRamal is treated as no ramal found for the
                ' map point.
                g_oGlobalsArcGis.GetPerfilRamalPKfromMapPoint(aRedname, IDRamal, lpk, False)
                If IDRamal <> "X" Then
                    If gm_dicProjectes.ContainsKey(aRedname) Then
                        m_oProjecte = gm_dicProjectes(aRedname)
                    Else
                        'Montar proyecto
                        m_oProjecte = New cProjecte(g_oGlobals.sConnString, aRedname, g_oGlobals, 2, False, False, False, True, False, Nothing, False, False)
                        gm_dicProjectes.Add(aRedname, m_oProjecte)
                    End If
                    ' Unlike the ARCOS path, the ramal list is reloaded on every click here, even
                    ' for a cached project.
                    m_oProjecte.Get_ListaTab_Ramals2(aRedname)

                    bCambiosRamals = True
                    Dim aTabRamal As cTab_Ramals = m_oProjecte.lTab_Ramals.Find(Function(w) w.IDRamal = IDRamal)
                    ' The tertiary flag is refreshed on the ramal entry before it is marked.
                    aTabRamal.bIsRamal3ria = m_oProjecte.isRamal3ria(IDRamal)

                    ' Shift alone makes the tick and label permanent graphics; a plain click only
                    ' centres the map.
                    MarcarPKenPlanta(m_oProjecte, m_oProjecte.dicTabRamals(IDRamal), lpk, Shift = vbShiftMask)

                Else
                    ''No hay ramal, o no pertenece a ninguna red
                End If
            End If
        Catch ex As Exception
            ' The cursor may still be open if the failure happened after the search, so it is
            ' released here too.
            If FeatureCursor IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(FeatureCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(FeatureCursor)
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            ' Emptying the cache forces every project to be rebuilt on the next click, discarding
            ' any state that may have been left inconsistent by the error.
            gm_dicProjectes.Clear()
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End Try
    End Sub
    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

        ' Errors are ignored so that a failed conversion or snap never interrupts mouse tracking;
        ' g_MousePoint keeps whatever was last assigned.
        On Error Resume Next

        g_MousePoint = g_oGlobalsArcGis.oMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)
        Dim lSnapResult As ISnappingResult = m_Snapper.Snap(g_MousePoint)
        ' The snapping feedback is drawn for the raw snap result, including when nothing was
        ' snapped.
        m_SnappingFeedback.Update(lSnapResult, 0)

        ' Storing the snapped location means OnMouseDown starts from a point already on a feature.
        If Not lSnapResult Is Nothing Then g_MousePoint = lSnapResult.Location
        If Not g_pNewlinefeedback Is Nothing Then
            g_pNewlinefeedback.MoveTo(g_MousePoint)
        End If
    End Sub
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub
    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
        ' Only Escape without modifiers ends editing and deactivates the tool; Shift+Escape is
        ' ignored.
        If keyCode = Keys.Escape And shift = 0 Then
            StopEditing()
            DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
        End If
    End Sub

End Class
