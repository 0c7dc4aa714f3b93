Option Compare Text

''' <summary>
''' Plot (Parcelas feature class): its grouping (AGRUPACIO, also its ID), the outlet that serves
''' it (ID_ARQUETA), its pattern (ID_HID), net area and the construction follow-up data.
''' </summary>
Partial Public Class cParcelas
    Public Property OBJECTID As Long
    Public Property ID_PAR As String
    Public Property AGRUPACIO As String
    Public Property ID_ARQUETA As String
    Public Property ID_HID As Integer = -1
    Public Property RED As String
    Public Property EXPLOTACIO As String
    Public Property ExplotacioColgant As String
    Public Property NPARCELA As String
    Public Property AREA_NETA As Double
    Public Property IDParcel As Integer
    Public Property projecte As String
    Public Property obra As String
    Public Property SDO_Contratistas As String
    Public Property SIT_ID As Long
    Public Property SIT_Link As String
    Public Property SIT_Nom As String
    Public Property SIT_rega As String
    Public Property SIT_Tel As String
    Public Property oPatroReg As cPatronesReg
    ''' <summary>Emitter nodes inside the plot.</summary>
    Public Property lNodosEmi As List(Of cNodos) = New List(Of cNodos)
    Public Property lWarnigsMessages As List(Of String) = New List(Of String)
    ''' <summary>Id of the plot as the hydrants and arcs name it (its grouping).</summary>
    Public Property ID As String
        Get
            Return AGRUPACIO
        End Get
        Set(value As String)
            AGRUPACIO = value
        End Set
    End Property

    Public Sub New()

    End Sub

End Class
