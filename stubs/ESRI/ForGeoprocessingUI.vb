' Stand-in for the host library types that the C# GeoprocessingUI interop declarations name (GP values, domains,
' data types and messages, the parameter direction, the edit template and the command interface).
' Those declarations call none of their members: only ICommand has members, the ones ImportScriptToolMenuItemsClass carries.

Namespace ESRI.ArcGIS.Geodatabase

    Public Interface IGPValue
    End Interface

    Public Interface IGPDomain
    End Interface

    Public Interface IGPDataType
    End Interface

    Public Interface IGPMessage
    End Interface

    Public Interface IEnumGPValue
    End Interface

End Namespace

Namespace ESRI.ArcGIS.Geoprocessing

    ' The declarations read no value of it; Visual Basic needs at least one member.
    Public Enum esriMdDirection
        esriMdDirectionInput = 0
    End Enum

End Namespace

Namespace ESRI.ArcGIS.Carto

    Public Interface IEditTemplate
    End Interface

End Namespace

Namespace ESRI.ArcGIS.SystemUI

    Public Interface ICommand
        ReadOnly Property Enabled As Boolean
        ReadOnly Property Checked As Boolean
        ReadOnly Property Name As String
        ReadOnly Property Caption As String
        ReadOnly Property Tooltip As String
        ReadOnly Property Message As String
        ReadOnly Property HelpFile As String
        ReadOnly Property HelpContextID As Integer
        ReadOnly Property Bitmap As Integer
        ReadOnly Property Category As String
        Sub OnCreate(hook As Object)
        Sub OnClick()
    End Interface

End Namespace
