' A shared event hub lets any code raise a notification that every subscriber receives. Callers
' invoke a shared method, which raises the matching shared event. Because the events are Shared,
' handlers attach through AddHandler on the class, not on an instance.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Public Class cGlobalEvents

    ''' <summary>
    ''' The [type] argument receives the selected network name passed to CambiaRedEvent.
    ''' </summary>
    Public Shared Event evCambiaRedEventRaised(sender As Object, [type] As String, msg As String)
    'Evento que se activa cuando se cambia de PK origen de un ramal
    Public Shared Event evCambiaRamalPKOrigenRaised(sender As Object, msg As String)
    Public Shared Event evAddFlagNode(sender As Object, msg As String, idFlagNode As String)

    Public Shared Sub CambiaRedEvent(ByVal sender As Object, sSelectedRed As String, msg As String)
        RaiseEvent evCambiaRedEventRaised(sender, sSelectedRed, msg)
    End Sub

    Public Shared Sub CambiaRamalPKOrigen(ByVal sender As Object, msg As String)
        ' The dictionary is cleared before the event is raised, so every handler runs with
        ' gm_dicProjectes already empty.
        gm_dicProjectes.Clear()

        RaiseEvent evCambiaRamalPKOrigenRaised(sender, msg)
    End Sub

    Public Shared Sub addFlagNode(ByVal sender As Object, msg As String, idFlagNode As String)
        RaiseEvent evAddFlagNode(sender, msg, idFlagNode)
    End Sub

End Class
