' Provides an ArcMap tool that deletes a clicked profile point, or a point element such as a valve
' or drain, by running SQL deletes on the project workspace. OnClick loads the project feature
' classes and either configures snapping or deactivates the tool when the arc class is empty.
' OnMouseMove keeps the shared g_MousePoint at the snapped map position. OnMouseDown snaps that
' point again and maps the snapped layer's alias to a class name. After confirmation it deletes
' the matching rows and refreshes the view. Option Compare Text makes the = and InStr string
' comparisons here case-insensitive.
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
''' Summary description for Tool_DeleteVentosaDesague.
''' </summary>
<ComClass(Tool_DeleteVentosaDesague.ClassId, Tool_DeleteVentosaDesague.InterfaceId, Tool_DeleteVentosaDesague.EventsId), ProgId("VELROLIX.Tool_DeleteVentosaDesague")> _
Public NotInheritable Class Tool_DeleteVentosaDesague
    Inherits BaseTool


#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs when the assembly is registered for COM and adds the class to the ArcMap commands
    ''' category, so the tool can be placed on a toolbar.
    ''' </summary>
    <ComRegisterFunction()> _
    <ComVisible(False)> _
    Shared Sub RegisterFunction(ByVal registerType As Type)
      ' Required for ArcGIS Component Category Registrar support
      ArcGISCategoryRegistration(registerType)

      'Add any COM registration code after the ArcGISCategoryRegistration() call
    End Sub

    ''' <summary>
    ''' Counterpart of RegisterFunction, run on COM unregistration to remove the category entry.
    ''' </summary>
    <ComUnregisterFunction()> _
    <ComVisible(False)> _
    Shared Sub UnregisterFunction(ByVal registerType As Type)
      ' Required for ArcGIS Component Category Registrar support
      ArcGISCategoryUnregistration(registerType)

      'Add any COM unregistration code after the ArcGISCategoryUnregistration() call

    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
      ' The doubled braces in the format string produce literal braces, so the key ends in the
      ' registered type's GUID wrapped in braces.
      Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
      MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
      Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
      MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region


    ''' <summary>
    ''' Host application received in OnCreate.
    ''' </summary>
    Private m_application As ESRI.ArcGIS.Framework.IApplication

    ''' <summary>
    ''' COM identities passed to the ComClass attribute; changing them makes ArcMap see the tool as
    ''' a different, newly registered command.
    ''' </summary>
    Public Const ClassId As String = "ff809430-8293-41bb-98ec-3c338440961f"
    Public Const InterfaceId As String = "44069374-e608-4d9f-8027-da0266c26fda"
    Public Const EventsId As String = "f049e7f1-618f-411c-b735-8ff8faf72d20"

    ''' <summary>
    ''' Sets Spanish default texts first, so the tool always has a caption even when no regional
    ''' entry exists.
    ''' </summary>
    Public Sub New()
      MyBase.New()

      m_category = ""
      m_caption = "Eliminar Ventosa/Desague"
      m_message = "Eliminar Ventosa/Desague"
      m_toolTip = "Eliminar Ventosa/Deaague"
      m_name = "" 'probably you want to define your own unique name

        Dim idxTxt As String = "VELROLIX.VELROLIX.Tool_DeleteVentosaDesague"
        ' Both the caption and message keys must exist before either is replaced, so a
        ' half-translated entry keeps both defaults; the tooltip always follows the caption.
        If g_oRegional.dControlTextDic.ContainsKey(UCase(idxTxt & ".CAPTION")) And g_oRegional.dControlTextDic.ContainsKey(UCase(idxTxt & ".MESSAGE")) Then
            m_caption = g_oRegional.GetRegionalText(UCase(idxTxt & ".CAPTION"), "", "", "", "")
            m_toolTip = m_caption
            m_message = g_oRegional.GetRegionalText(UCase(idxTxt & ".MESSAGE"), "", "", "", "")
        End If

        ' Icon and cursor come from embedded resources named after the type, such as the type name
        ' plus ".bmp"; if one is missing, the error is only traced and the tool is built without
        ' that image.
        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
            m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name + ".cur")
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    ''' <summary>
    ''' The hook is cast to IApplication whenever it is not Nothing, but the tool is enabled only
    ''' inside ArcMap (IMxApplication); a null hook leaves m_enabled unchanged.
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

    Public Overrides ReadOnly Property Enabled As Boolean
        Get
            ' Without a connection string, the tool stays disabled whatever OnCreate decided.
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            End If

            Return MyBase.Enabled
        End Get
    End Property


    Public Overrides Sub OnClick()
        ' Nothing happens unless the project feature classes load; an empty arc class deactivates
        ' the tool at once and resets the shared mouse-moved flag.
        If g_oGlobalsArcGis.GetProjectFClasses(g_oLicense.bFlagControlLic) Then
            If g_oGlobalsArcGis.oArcFClass.FeatureCount(Nothing) = 0 Then
                MsgBox(g_oRegional.GetRegionalText("spmsg149", "", "", "", ""), MsgBoxStyle.Exclamation, "SIGOPRAM") 'No ha seleccionado ningún arco!
                DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
                g_hasMouseMoved = False
            Else
                ' The positional flags of SetSnapEnv select which snapping is active; their order
                ' must match SetSnapEnv's parameter list.
                SetSnapEnv(False, False, False, False, False, False, True, False, True, False, False) 'Ventosas/Desagues
            End If
        End If
    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Dim oFCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim oFeature As ESRI.ArcGIS.Geodatabase.IFeature

        Try

            ' Maps each upper-cased layer alias to its fixed class name, only for the six classes
            ' that have a layer in the map; two layers with the same alias would make Add throw.
            Dim dicFeaturesLayers As New Dictionary(Of String, String)
            Dim lFeablesEspecials As New List(Of String) From {"VENTOSAS", "DESAGUES", "ELEMENTOSGENERICOS", "PERFILES_PT", "SECCIONAMIENTOS", "MACIZOSV"}
            For Each sFeaClass As String In lFeablesEspecials
                Dim vFLayer As ESRI.ArcGIS.Carto.ILayer = GetFLayer(sFeaClass)
                If vFLayer Is Nothing = False Then
                    Dim oFlayer As ESRI.ArcGIS.Carto.IFeatureLayer = vFLayer
                    dicFeaturesLayers.Add(UCase(oFlayer.FeatureClass.AliasName), sFeaClass)
                End If
            Next

            If Button = 1 Then 'Boton izq del mouse
                Dim pSnappingResult As ISnappingResult
                ' Snaps g_MousePoint as last set by OnMouseMove rather than this event's X and Y,
                ' so the click relies on a preceding mouse move.
                pSnappingResult = m_Snapper.Snap(g_MousePoint) 'Buscamos objetos a snapejar
                If pSnappingResult Is Nothing = False Then
                    g_MousePoint = pSnappingResult.Location

                    'Clase de barrera a eliminar?
                    Dim iPosObj As Integer
                    ' The snap description is expected to read "alias:..."; when there is no
                    ' colon, the click does nothing.
                    iPosObj = InStr(pSnappingResult.Description, ":")
                    If iPosObj > 0 Then
                        Dim vbTmp As MsgBoxResult = MsgBox("Esta seguro que desea eliminar el elemento?", MsgBoxStyle.OkCancel, "SIGOPRAM")
                        If vbTmp = vbCancel Then
                            Exit Sub
                        End If
                        ' The text before the first colon is upper-cased; for example,
                        ' "Ventosas:7" gives "VENTOSAS", and any alias beginning with PERFILES_PT
                        ' is folded to that key.
                        Dim sClass As String = UCase(Left(pSnappingResult.Description, InStr(pSnappingResult.Description, ":") - 1))
                        If sClass.StartsWith("PERFILES_PT") Then sClass = "PERFILES_PT"

                        Dim sNomFeaClass As String
                        ' An alias with no layer in the dictionary makes Item throw, which ends in
                        ' the message box of the handler below.
                        sNomFeaClass = dicFeaturesLayers.Item(sClass)

                        ' A profile point cascades: its ID comes from the first profile feature
                        ' under the click, and rows that reference it through ID_PerfilPT are
                        ' deleted from each dependent table along with the point itself.
                        If UCase(sNomFeaClass) = "PERFILES_PT" Then
                            oFCursor = MODGIS_F.SearchFeature(g_oGlobalsArcGis.oPerfilPT, g_MousePoint, "", "", -1)
                            ' When no feature lies under the point, NextFeature returns Nothing
                            ' and the next line throws into the handler.
                            oFeature = oFCursor.NextFeature
                            Dim vIdPerfilPT As String = oFeature.Value(oFeature.Fields.FindField("ID"))
                            ' The cursor's COM references are released before the SQL deletes
                            ' touch the same tables.
                            If System.Runtime.InteropServices.Marshal.IsComObject(oFCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCursor)

                            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * From Ventosas Where ID_PerfilPT = " & vIdPerfilPT)
                            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * From Desagues Where ID_PerfilPT = " & vIdPerfilPT)
                            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * From Perfiles_PT Where ID = " & vIdPerfilPT)
                            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * From ElementosGenericos Where ID_PerfilPT = " & vIdPerfilPT)
                            ' In Seccionamientos, ID_PerfilPT is compared as quoted text with any
                            ' single quotes doubled; the other tables compare it as a bare number.
                            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * From Seccionamientos Where ID_PerfilPT = '" & Replace(vIdPerfilPT, "'", "''") + "'")
                            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * From MacizosV Where ID_PerfilPT = " & vIdPerfilPT)

                            g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
                        Else
                            ' For the five point classes, the hit feature's row is deleted by
                            ' OBJECTID, and so is the profile point it references, if any.
                            If UCase(sNomFeaClass) = "DESAGUES" Or UCase(sNomFeaClass) = "ELEMENTOSGENERICOS" Or UCase(sNomFeaClass) = "VENTOSAS" Or UCase(sNomFeaClass) = "SECCIONAMIENTOS" Or UCase(sNomFeaClass) = "MACIZOSV" Then
                                Dim oFeatClassPT As ESRI.ArcGIS.Geodatabase.IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, sNomFeaClass, True)
                                Dim oFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, sNomFeaClass, True)
                                oFCursor = MODGIS_F.SearchFeature(oFeatClass, g_MousePoint, "", "", -1)
                                oFeature = oFCursor.NextFeature
                                ' Appending an empty string turns a null ID_PerfilPT into an empty
                                ' string, which skips the profile point delete below.
                                Dim vIdPerfilPT As String = oFeature.Value(oFeature.Fields.FindField("ID_PerfilPT")) & ""
                                Dim vId As String = oFeature.Value(oFeature.Fields.FindField("ObjectID"))
                                If System.Runtime.InteropServices.Marshal.IsComObject(oFCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCursor)
                                g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * From " & sNomFeaClass & " Where OBJECTID=" & vId)
                                If vIdPerfilPT <> "" Then
                                    g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * From Perfiles_PT Where ID = " & vIdPerfilPT)
                                End If
                                g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
                            Else
                                If System.Runtime.InteropServices.Marshal.IsComObject(oFCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFCursor)
                                MsgBox("Debe clickar sobre un punto del perfil correspondiente a una Ventosa, Desague o Elemento Genérico", MsgBoxStyle.Information, "SIGOPRAM")
                            End If
                        End If
                    End If
                End If
            Else 'boton der del mouse
                DeactivateTool(g_oGlobalsArcGis.oMxApp, False)
            End If
        Catch ex As Exception
            ' Every error is shown with its stack trace, and the tool stays active for another
            ' click.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        ' On Error Resume Next moves past any failing statement, so a move over the map never
        ' raises an error.
        On Error Resume Next

        ' Converts screen pixels to map coordinates, then replaces them with the snapped location
        ' when a snap occurs; OnMouseDown reads the result.
        g_MousePoint = g_oGlobalsArcGis.oMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)
        Dim pSnappingResult As ISnappingResult = m_Snapper.Snap(g_MousePoint) 'Buscamos objetos a snapejar
        m_SnappingFeedback.Update(pSnappingResult, 0)

        If pSnappingResult Is Nothing = False Then
            g_MousePoint = pSnappingResult.Location 'snap to a object
        End If

        ' Moves the shared new-line feedback only when another tool has created one.
        If g_pNewlinefeedback Is Nothing = False Then
            g_pNewlinefeedback.MoveTo(g_MousePoint)
        End If
    End Sub

    ''' <summary>
    ''' Nothing happens on button release; all work is done in OnMouseDown.
    ''' </summary>
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub
End Class
