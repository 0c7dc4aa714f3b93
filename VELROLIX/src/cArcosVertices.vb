Option Compare Text

''' <summary>
''' Vertex of an arc along its branch: plan position, terrain/pipe height Z and its PK (chainage,
''' pkIn) on the branch iRamal. The Is* functions are predicates for List.FindAll, asked of a
''' reference vertex.
''' </summary>
Partial Public Class cArcosVertices
    Public Property pkIn As Double
    Public Property Z As Double
    Public Property IDArc As String
    Public Property oArco As cArcos
    Public Property X As Double
    Public Property Y As Double
    Public Property iRamal As Integer
    Public Property IDRamal As Integer
    Public Property IDAcuerdo As Integer = -1
    Public Property Tipo As TipoVertice
    Public Property XPerfilPlot As Double
    Public Property YPerfilPlot As Double
    Public Property OffsetYZFactor As Double
    Public Property isDensificado As Boolean
    Public Property OffsetYZ As Double
    Public Property OffsetXPk As Double
    Public Property PiezoEst As Double
    Public Property pkFi As Double
    Public Property PiezoDin As Double
    Public Property Hoja As Integer
    Public Property Rumbo1Rad As Double
    Public Property PiezoSubEst As Double
    Public Property ZUser As Double
    Public Property isBaseTuberia As Boolean
    ''' <summary>Slope stretches the vertex belongs to (one entry when it lies inside a single stretch).</summary>
    Public Property lTramoPend As List(Of Integer) = New List(Of Integer)

    Public Enum TipoVertice
        SinClasificar
        Minimo_Local
        Máximo_Local
        Insert_Limite_Hoja
    End Enum

    Public Sub New()

    End Sub

    ''' <summary>True when av belongs to the same vertical curve (acuerdo) as this vertex.</summary>
    Public Function IsAcuerdoValue(ByVal av As cArcosVertices) As Boolean
        Return av.IDAcuerdo = IDAcuerdo
    End Function

    ''' <summary>True when the node lies on the branch of this vertex, between its PK and pkFi.</summary>
    Public Function EsNodoEnTramo(ByVal oNodo As cNodos) As Boolean
        Return oNodo.idRamal = iRamal And oNodo.pK >= pkIn And oNodo.pK <= pkFi
    End Function

    ''' <summary>True when av lies between this vertex's PK and pkFi (one sheet of the profile).</summary>
    Public Function IsTubBoxMDT(ByVal av As cArcosVertices) As Boolean
        Return av.pkIn >= pkIn And av.pkIn <= pkFi
    End Function

    ''' <summary>True when av is a terrain vertex of this vertex's branch.</summary>
    Public Function IsTubMDT(ByVal av As cArcosVertices) As Boolean
        Return av.iRamal = iRamal
    End Function

    Public Function IsTubMinMDT(ByVal av As cArcosVertices) As Boolean
        Return IsTubMDT(av)
    End Function

    Public Function IsTubMaxMDT(ByVal av As cArcosVertices) As Boolean
        Return IsTubMDT(av)
    End Function

    ''' <summary>True when av belongs to the branch of this vertex.</summary>
    Public Function IsInRamal(ByVal av As cArcosVertices) As Boolean
        Return av.IDRamal = IDRamal
    End Function

End Class
