' Stand-in for the host library's extension interface (ESRI.ArcGIS.esriSystem.IExtension): the host creates each
' extension class, calls Startup with the application object and Shutdown when it closes.

Namespace ESRI.ArcGIS.esriSystem

    Public Interface IExtension
        ReadOnly Property Name As String
        Sub Startup(ByRef initializationData As Object)
        Sub Shutdown()
    End Interface

End Namespace
