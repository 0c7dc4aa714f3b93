' An ArcMap command that asks for a tolerance in metres and then runs two shared routines on the
' Ejes_ZM axes: first GeneralizaEjesM with that tolerance, then AjustarInicio_Ejes_ZM with a fixed
' 0.5. COM registration places the command in the ArcMap command category. OnCreate turns it on
' only when the hook is an ArcMap application. Enabled also keeps it off until g_oGlobals has a
' connection string. Option Compare Text makes string comparisons in this file case-insensitive.
Option Compare Text
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs

<ComClass(cmdGeneralizaEjesZM.ClassId, cmdGeneralizaEjesZM.InterfaceId, cmdGeneralizaEjesZM.EventsId), _
 ProgId("VELROLIX.cmdGeneralizaEjesZM")> _
Public NotInheritable Class cmdGeneralizaEjesZM
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' ComClass uses these three GUIDs, and registration writes the class GUID under CLSID, so
    ''' changing one makes ArcMap see a different component.
    ''' </summary>
    Public Const ClassId As String = "b7b7a26f-da96-4bc4-86c8-2b737cc7deda"
    Public Const InterfaceId As String = "2a8d822d-a9f3-4846-8b93-e1f8c2e59165"
    Public Const EventsId As String = "14c35681-4868-4277-b7b3-dd6f0967d8b7"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        'Register the command with all ArcGIS applications.
        ArcGISCategoryRegistration(registerType)
    End Sub
    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        'Un-register the command with all ArcGIS applications.
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces are literal, so the key reads HKEY_CLASSES_ROOT\CLSID\{guid}, and
        ' MxCommands then files that class under the ArcMap command category.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    ''' <summary>
    ''' Set in OnCreate; OnClick works only through the global helpers and does not read it.
    ''' </summary>
    Private m_application As ESRI.ArcGIS.Framework.IApplication

    Public Sub New()
        MyBase.m_category = ""
        MyBase.m_caption = "Generaliza Ejes_ZM"
        MyBase.m_message = "Elimina vertices redundantes de las polilíneas Ejes_ZM manteniendo la forma fundamental en 3D. Sirve para reduzir el peso de las entidades gráficas y reducir el tiempo de cálculo en los perfiles"
        MyBase.m_toolTip = "Generaliza Ejes_ZM;"
        MyBase.m_name = ""
        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            ' The bitmap must be an embedded resource named after the class, here
            ' cmdGeneralizaEjesZM.bmp. If it is missing, the failure is only traced and the
            ' command is built without an icon.
            MyBase.m_bitmap = New System.Drawing.Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then
            Return
        End If

        ' CType throws if the hook does not implement IApplication, so a wrong host fails here
        ' before the ArcMap check.
        m_application = CType(hook, ESRI.ArcGIS.Framework.IApplication)

        'Disable if it is not ArcMap
        If (TypeOf hook Is IMxApplication) Then
            MyBase.m_enabled = True
        Else
            MyBase.m_enabled = False
        End If

    End Sub

    Public Overrides Sub OnClick()

        ' A typed period becomes the current culture's decimal separator, so "0.1" reads as a tenth.
        ' The 0.1 default is also formatted by the current culture.
        Dim sTolerancia As String = Replace(InputBox("Indique tolerancia de generalización (m)", "SIGOPRAM", 0.1), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        ' Cancel or an empty box returns an empty string, which IsNumeric rejects, so that path
        ' also shows the warning.
        If IsNumeric(sTolerancia) Then
            ' Example: in a culture that uses a comma, typing 0.1 becomes "0,1", and CDbl reads it
            ' as 0.1. Where the separator is already a period, the Replace changes nothing.
            Dim tolerancia As Double = CDbl(sTolerancia)
            g_oGlobalsArcGis.GeneralizaEjesM(tolerancia)

            ' Runs only after generalization finishes, with the same fixed 0.5 on every click.
            Call g_oGlobalsArcGis.AjustarInicio_Ejes_ZM(0.5)


        Else
            MsgBox("Valor de tolerancia invalido", MsgBoxStyle.Exclamation, "SIGOPRAM")
            Exit Sub
        End If

    End Sub

    Public Overrides ReadOnly Property Enabled As Boolean
        Get

            ' Until a connection string exists, the command stays off even under ArcMap. After
            ' that it returns the base value, which reflects the m_enabled flag set in OnCreate.
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled

            End If

        End Get
    End Property
End Class
