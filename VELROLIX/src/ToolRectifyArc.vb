' Implements an ArcMap tool that builds a straight route between two clicked points on pipe arcs
' and, after confirmation, applies it to the network. OnMouseMove keeps the shared g_MousePoint
' updated with the snapped cursor location, and OnMouseDown reads that point instead of its own
' X/Y arguments. The number of stored clicks in m_lPTClick decides each step: a first click loads
' the project and sets the start, a shift click sets the end and draws the bridge, and two stored
' points lead to a confirmation prompt. Escape clears graphics and points and deactivates the
' tool.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Controls

<ComClass(ToolRectifyArc.ClassId, ToolRectifyArc.InterfaceId, ToolRectifyArc.EventsId)>
<ProgId("VELROLIX.ToolRectifyArc")>
Public NotInheritable Class ToolRectifyArc
  Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool

#Region "COM GUIDs"
  ''' <summary>
  ''' ComClass above uses these GUIDs, and the registration helpers build the registry key from the
  ''' class GUID.
  ''' </summary>
  Public Const ClassId As String = "80c97e8c-97b8-49e0-9323-8a0fff3751ec"
  Public Const InterfaceId As String = "8c084aa4-ba80-4719-9ffe-1593945652d5"
  Public Const EventsId As String = "c6ce65a9-ee06-44c0-98fa-6dbf381239a5"
#End Region

#Region "COM Registration Function(s)"
  <ComRegisterFunction(), ComVisible(False)>
  Public Shared Sub RegisterFunction(ByVal registerType As Type)
    'Required for ArcGIS Component Category Registrar support
    ArcGISCategoryRegistration(registerType)
  End Sub

  <ComUnregisterFunction(), ComVisible(False)>
  Public Shared Sub UnregisterFunction(ByVal registerType As Type)
    'Required for ArcGIS Component Category Registrar support
    ArcGISCategoryUnregistration(registerType)
  End Sub

  Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
    ' Doubled braces produce literal braces, so a GUID g becomes HKEY_CLASSES_ROOT\CLSID\{g}, the
    ' key passed to MxCommands.
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Register(regKey)
  End Sub
  Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Unregister(regKey)
  End Sub

#End Region

#Region "Private Properties"
  ''' <summary>
  ''' OnCreate sets this from the hook and also copies it to the global g_App.
  ''' </summary>
  Private m_application As IApplication
  ''' <summary>
  ''' Created on the first click and reused for the second, so both points feed the same route
  ''' object.
  ''' </summary>
  Private m_oAcuerdoRecto As cTrazado.cAcuerdoRecto
  ''' <summary>
  ''' Loaded from the RED value of the first clicked arc; the second click's arc is looked up in
  ''' this project's arc list.
  ''' </summary>
  Private m_oProjecte As cProjecte
  Private m_sRed As String
  ''' <summary>
  ''' Holds 0, 1 or 2 clicked points, and its Count drives the steps in OnMouseDown.
  ''' </summary>
  Private m_lPTClick As New List(Of ESRI.ArcGIS.Geometry.IPoint)
#End Region
#Region "Constructor"
  Public Sub New()
    MyBase.New()
    m_category = "" 'localizable text 
    m_caption = "Alineamiento Recto"  'localizable text 
    m_message = "Crea trazado recto entre 2 puntos." & vbCrLf & "1º click en punto o nodo aguas arriba." & vbCrLf & "2º click (shift) en punto o nodo aguas abajo." & vbCrLf & "Click para repetir 1º punto"   'localizable text 
    m_toolTip = "Alineamiento Recto"  'localizable text 
    m_name = "" 'unique id, non-localizable (e.g. "MyCategory_ArcMapTool")
    Try
      ' Resources are named after the type, for example ToolRectifyArc.bmp; if one is missing, the
      ' error is traced and the tool continues without an image.
      Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
      m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
      m_cursor = New Cursor(Me.GetType(), Me.GetType().Name + ".cur")
    Catch ex As Exception
      System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
    End Try
  End Sub

#End Region
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' The tool stays disabled until a connection string exists, whatever m_enabled says.
            If g_oGlobals.sConnString Is Nothing Then Return False Else Return MyBase.Enabled
        End Get
    End Property
  Public Overrides Sub OnCreate(hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)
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
    Try
      ' The click list, snapping and graphics are reset only when the project feature classes
      ' load.
      If g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic) Then
        m_lPTClick.Clear()
        ModGIS_Snap2.SetSnapEnv(False, True, False, False, False, False, False, False, False, False, False)
        Dim pGrafics As IGraphicsContainer = g_oGlobalsArcGis.oMxDoc.FocusMap
        pGrafics.DeleteAllElements()

      End If
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Sub
  Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    Dim pGrafics As IGraphicsContainer = g_oGlobalsArcGis.oMxDoc.FocusMap
    Dim pEL As IElement
    Try

      ' Localiza si se ha pulsado en un nodo de tuberia o en un arco de tuberia
      ' en caso de no haber pulsado en nada coge el punto directamente

      Dim pfClass As IFeatureClass = g_oGlobalsArcGis.oArcFClass
      ' g_MousePoint is the snapped location stored by the last OnMouseMove.
      Dim pPoint As IPoint = g_MousePoint
      Dim sWhereClause As String = ""
      Dim sPointWhereClause As String = ""

      Dim pFCursor As IFeatureCursor
      Dim pFeat As IFeature
      Dim x1 As Double
      Dim y1 As Double
      Dim lcountSearch As Integer = -1

      pFCursor = SearchFeature(pfClass, pPoint, sWhereClause, sPointWhereClause, lcountSearch)

      x1 = g_MousePoint.X
      y1 = g_MousePoint.Y

      ' Only the first feature found is used, and the cursor is released at once to free the COM
      ' object.
      pFeat = pFCursor.NextFeature
      If Marshal.IsComObject(pFCursor) Then Marshal.ReleaseComObject(pFCursor)

      ' A click that does not hit an arc changes nothing.
      If Not pFeat Is Nothing Then
        Dim idarco As Long = pFeat.OID

        If m_lPTClick.Count = 0 Then
          ' The network key comes from the arc's RED field and also serves later for
          ' synchronization.
          m_sRed = pFeat.Value(pFeat.Fields.FindField("RED"))
          m_oProjecte = New cProjecte(g_oGlobals.sConnString, m_sRed, g_oGlobals, 6, False, False, False, True, False, Nothing, False, False)
          m_oProjecte.Get_ListTabTuberias()
          m_oAcuerdoRecto = New cTrazado.cAcuerdoRecto(g_oGlobalsArcGis, m_oProjecte)
        End If

        Dim pptClick As ESRI.ArcGIS.Geometry.IPoint = New ESRI.ArcGIS.Geometry.Point
        pptClick.X = x1
        pptClick.Y = y1

        ' Find returns Nothing when the OID is not in the project's arc list, and that Nothing is
        ' passed on as the arc.
        Dim oArco As cArcos = m_oProjecte.lArcos.Find(Function(w) w.OBJECTID = idarco)
        ' A click with no stored point, or an unshifted click with one point stored, starts over;
        ' with Shift and Ctrl together (Shift = 3), neither branch runs.
        If (m_lPTClick.Count = 0) Or (m_lPTClick.Count = 1 And Shift = 0) Then

          m_lPTClick.Clear()
          pGrafics.DeleteAllElements()

          m_oAcuerdoRecto.oPT1 = pptClick
          m_oAcuerdoRecto.oArc1 = oArco

          Dim oACirc As New cTrazado.cAcuerdoCircular(g_oGlobalsArcGis, m_oProjecte)
          oACirc.oPT1 = pptClick
          oACirc.oArc1 = oArco
          ' A circular-fit helper draws an extended tangent from the start arc; 1 and 3000.0 are
          ' passed as given.
          oACirc.CreaSegmentoTangenteExtendido(1, 3000.0)
          m_lPTClick.Add(pptClick)

          'pintar punto 
          AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, pptClick, Color.Red, Color.Red, pEL, "", True, True, 6, 1)
          ' Starts a rubber-band line from the start point, which OnMouseMove moves while
          ' g_pNewlinefeedback is set.
          FeedBackLineDraw(pptClick, TipoElemento.Arc_Ramal, False)

        ElseIf m_lPTClick.Count = 1 And Shift = 1 Then
          m_oAcuerdoRecto.oPT2 = pptClick
          m_oAcuerdoRecto.oArc2 = oArco
          m_oAcuerdoRecto.dibujaPuenteRecto()
          m_lPTClick.Add(pptClick)
        End If

        ' The count can reach 2 only through the shift branch above.
        If m_lPTClick.Count = 2 Then
          Dim ret As MsgBoxResult = MsgBox("Rectificar trazado?", MsgBoxStyle.OkCancel, "SIGOPRAM")
          If ret = MsgBoxResult.Ok Then
            'Implantar aquí
            Dim oTraz As cTrazado = m_oAcuerdoRecto.GetTrazado()

            oTraz.ImplantaTrazado(10000.0)

            ' The points are cleared here and on Cancel. Setting the feedback to Nothing
            ' stops OnMouseMove from moving it.
            m_lPTClick.Clear()
            ' Clearing the feedback stops OnMouseMove from moving it.
            g_pNewlinefeedback = Nothing
            ' The branch for the project's RED is synchronized after the route is applied.
            g_oGlobalsArcGis.SincronizaRamal(m_oProjecte.sRED, -1, Nothing)
            'clickar para empezar de nuevo
          Else
            ' On Cancel, the graphics stay until the next click, which sees no stored points and
            ' clears them.
            m_lPTClick.Clear()
          End If
        End If


      End If

    Catch ex As Exception

      ' Any failure drops the graphics and stored points, so the next click starts a new route.
      ' The error message is shown.
      pGrafics.DeleteAllElements()
      m_lPTClick.Clear()
      MsgBox(ex.Message)

    End Try
  End Sub
  Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    ' Pixel coordinates become map coordinates, and a snap result, when present, replaces the raw
    ' point.
    g_MousePoint = g_oGlobalsArcGis.oMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)
    Dim pSnappingResult As ISnappingResult = m_Snapper.Snap(g_MousePoint)
    m_SnappingFeedback.Update(pSnappingResult, 0)
    If Not pSnappingResult Is Nothing Then
      g_MousePoint = pSnappingResult.Location
    End If

    If Not g_pNewlinefeedback Is Nothing Then g_pNewlinefeedback.MoveTo(g_MousePoint)

  End Sub
  Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

  End Sub
  Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
    ' Key code 27 is Escape; it acts only with no modifier held.
    If keyCode = 27 And shift = 0 Then
      Dim pGrafics As IGraphicsContainer = g_oGlobalsArcGis.oMxDoc.FocusMap
      pGrafics.DeleteAllElements()

      ' A graphics-only partial refresh makes the deleted elements disappear at once.
      g_oGlobalsArcGis.oMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)

      m_lPTClick.Clear()

      ' Editing stops before the tool is deactivated.
      StopEditing()
      DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
    End If
  End Sub

End Class
