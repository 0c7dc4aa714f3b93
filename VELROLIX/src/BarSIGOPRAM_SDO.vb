Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

<ComClass(BarSIGOPRAM_SDO.ClassId, BarSIGOPRAM_SDO.InterfaceId, BarSIGOPRAM_SDO.EventsId), ProgId("VELROLIX.BarSIGOPRAM_SDO")> _
Public NotInheritable Class BarSIGOPRAM_SDO
    Inherits BaseToolbar

#Region "COM GUIDs"
    ''' <summary>
    ''' These GUIDs must differ from those of BarSIGOPRAM_Ramales, since each ClassId becomes its
    ''' own HKEY_CLASSES_ROOT\CLSID key.
    ''' </summary>
    Public Const ClassId As String = "6325d476-f288-46e2-9106-4d673ae05261"
    Public Const InterfaceId As String = "f651859e-fa3d-4d6f-a435-ec3b7e063284"
    Public Const EventsId As String = "c0be68f9-5c3c-4d8c-a352-9846308fff51"
#End Region

    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    <ComRegisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub RegisterFunction([registerType] As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration([registerType])
    End Sub

    <ComUnregisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub UnregisterFunction([registerType] As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration([registerType])
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration([registerType] As Type)
        ' Yields e.g. HKEY_CLASSES_ROOT\CLSID\{6325d476-f288-46e2-9106-4d673ae05261}; the doubled
        ' braces print as literal braces.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", [registerType].GUID)
        MxCommandBars.Register(regKey)

    End Sub
    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration([registerType] As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", [registerType].GUID)
        MxCommandBars.Unregister(regKey)

    End Sub

#End Region

    Public Sub New()
        ' Each string must match a command ProgId exactly, as nothing checks it at compile time;
        ' the order added sets the button order.
        AddItem("VELROLIX.cmdCreaBD")
        AddItem("VELROLIX.cmd_ActualizaBD")
        AddItem("VELROLIX.cmdGridPublica")
        AddItem("VELROLIX.toolSDO_PublicaSI")
        AddItem("VELROLIX.ToolSDO_PublicaNO")
        AddItem("VELROLIX.cmdPublicaSDO")

        'Seguimiento Digital de Obra
        AddItem("VELROLIX.cmdPublicaSDOAsBuilt")

        'Seguimiento Digital de Obra
        AddItem("VELROLIX.cmdCheckSDOAsBuild")
    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            ' With sVersion "3" and sSubVersio "2" this reads "SIGOPRAM V3.2 - Seguimiento Digital
            ' de Obra (BETA!! - En desarrollo)".
            Return "SIGOPRAM V" & My.Settings.sVersion & "." & My.Settings.sSubVersio & " - Seguimiento Digital de Obra (BETA!! - En desarrollo)"
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            ' Kept identical to Caption, so both change together when the version settings change.
            Return "SIGOPRAM V" & My.Settings.sVersion & "." & My.Settings.sSubVersio & " - Seguimiento Digital de Obra (BETA!! - En desarrollo)"
        End Get
    End Property
End Class
