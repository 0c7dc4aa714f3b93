Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' ComClass takes the type GUID from ClassId, and registration writes the CLSID key from that GUID,
''' so changing ClassId moves the toolbar to a new registry key.
''' </summary>
<ComClass(BarSIGOPRAM_Ramales.ClassId, BarSIGOPRAM_Ramales.InterfaceId, BarSIGOPRAM_Ramales.EventsId), ProgId("VELROLIX.BarSIGOPRAM_Ramales")> _
Public NotInheritable Class BarSIGOPRAM_Ramales
    Inherits BaseToolbar

#Region "COM GUIDs"
    Public Const ClassId As String = "8470fb54-96d6-421b-9018-52c74485edad"
    Public Const InterfaceId As String = "64caab46-bcf4-4129-a3a8-9e65ddbc1fb9"
    Public Const EventsId As String = "ef3cdd99-f913-4d51-9590-8b097485339f"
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
        ' Doubled braces print as literal braces, e.g.
        ' HKEY_CLASSES_ROOT\CLSID\{8470fb54-96d6-421b-9018-52c74485edad}.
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
        ' Items are named by ProgId string, so a misspelt name is not caught when compiling;
        ' buttons appear in the order they are added.
        AddItem("VELROLIX.MnuPerfilesRamales")
        AddItem("VELROLIX.cmdPerfilesVentosasDesagues")

        AddItem("VELROLIX.Tool_Ramal")
        AddItem("VELROLIX.ToolBuscaPK")
        AddItem("VELROLIX.cmdFlagNodeBuscar")
        AddItem("VELROLIX.Tool_Perfil_InsertarNodo")
        AddItem("VELROLIX.Tool_Ventosa")
        AddItem("VELROLIX.Tool_Desagues")


        AddItem("VELROLIX.Tool_ElementPlanta")
        AddItem("VELROLIX.Tool_MacizoV")

        AddItem("VELROLIX.Tool_MoverElemento")
        AddItem("VELROLIX.Tool_DeleteVentosaDesague")

        AddItem("VELROLIX.cmd_TAG_Asigna")

        AddItem("VELROLIX.Tool_MoverEstacion")
    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            ' With sVersion "3" and sSubVersio "2" this gives "SIGOPRAM V3.2 - Ramales y
            ' Perfiles".
            Return "SIGOPRAM V" & My.Settings.sVersion & "." & My.Settings.sSubVersio & " - Ramales y Perfiles"
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            ' Name is built like Caption, so it changes whenever either version setting changes.
            Return "SIGOPRAM V" & My.Settings.sVersion & "." & My.Settings.sSubVersio & " - Ramales y Perfiles"
        End Get
    End Property
End Class
