Option Compare Text

Imports System.Linq

''' <summary>
''' Arc (pipe) of the network (Arcos feature class). lNodesArc holds its start node (0, upstream)
''' and its end node (1, downstream); lVertices its vertices in order with their PK (chainage)
''' along the branch iRamalId, which starts at pki and ends at pkf.
''' </summary>
Partial Public Class cArcos
    Public Property lNodesArc As List(Of cNodos) = New List(Of cNodos)
    Public Property TIPUS As String
    Public Property IDArc As String
    Public Property iRamalId As Integer
    Public Property TUB_Material As String
    Public Property NFIN As String
    Public Property NINI As String
    Public Property lVertices As List(Of cArcosVertices) = New List(Of cArcosVertices)
    Public Property RED As String
    Public Property lNodosAvall As List(Of cNodos) = New List(Of cNodos)
    Public Property TUB_DExt As Double
    Public Property TUB_DInt As Double
    Public Property TUB_Q As Double
    Public Property inNodesTom As Integer
    Public Property L As Double
    Public Property dCaudalDisseny As Double
    Public Property EN_Status As String
    Public Property R As Double
    Public Property SysTag As Object = 0 ' a mark of the network walks (0, -99) or the tag of inserted arcs ("MALLA")
    Public Property lNodesAmunt As List(Of cNodos) = New List(Of cNodos)
    Public Property lParamClementMensuals As List(Of DatosClementMensualesArcos) = New List(Of DatosClementMensualesArcos)
    Public Property lArcsAvall As List(Of cArcos) = New List(Of cArcos)
    Public Property TUB_PEstatica As Double
    Public Property pki As Double
    Public Property pkf As Double
    Public Property Q_Ac As Double
    Public Property Q_Sup As Double
    Public Property dLongitud As Double
    Public Property TUB_Rugosidad As Double
    Public Property OBJECTID As Long
    Public Property TUB_SubPEstatica As Double
    Public Property ID_Seccion As Integer
    Public Property bValidat As Boolean = True
    Public Property Q_Med As Double
    Public Property Q_Var As Double
    Public Property U As Double
    Public Property GS As Double
    Public Property Sup_Ac As Double
    Public Property CONECT As String
    Public Property lArcsAmunt As List(Of cArcos) = New List(Of cArcos)
    Public Property dLongitud3D As Double
    Public Property Q_User As Double?
    Public Property iMes As Short
    Public Property lLateralDrips As List(Of cDrips) = New List(Of cDrips)
    Public Property lLateralLinks As List(Of cDripLinks) = New List(Of cDripLinks)
    Public Property lSegmentos As List(Of cArcosSegmentos) = New List(Of cArcosSegmentos)
    Public Property PL_lTuberiasCandidatas As List(Of cTuberias) = New List(Of cTuberias)
    Public Property SUB_RED As String
    Public Property AGRUPACIO As String
    Public Property contratista As String
    Public Property projecte As String
    Public Property obra As String
    Public Property estat As String
    Public Property sGUID As String
    Public Property TUB_DN As String
    Public Property TUB_PN As Double
    Public Property VMin As Double
    Public Property VMax As Double
    Public Property SP_User As Double
    Public Property Q_Mes As Integer
    Public Property Q_AcEnetAdjust As Double
    Public Property Q_Turn As Double
    Public Property SysArcoFijo As String
    Public Property Orden As Long
    ''' <summary>Branch the arc belongs to (iRamalId), as the SDO earthworks pick a branch's arcs.</summary>
    Public ReadOnly Property iRamalAfecta As Integer
        Get
            Return iRamalId
        End Get
    End Property
    Public Property iAdemParcela As Integer
    Public Property IDNode1 As String
    Public Property IDParcela As String
    Public Property EMI_NLineas As Integer = 1
    Public Property LateralLongitudFicticia As Double
    ''' <summary>Branch id of the arc (iRamalId, stored in the IDRamal field).</summary>
    Public Property IDRamal As Integer
        Get
            Return iRamalId
        End Get
        Set(value As Integer)
            iRamalId = value
        End Set
    End Property
    ''' <summary>Numeric id of the arc (IDArc as a number; 0 when it is not one).</summary>
    Public ReadOnly Property iArcId As Integer
        Get
            Return CInt(Val(IDArc))
        End Get
    End Property
    ''' <summary>PK where the arc starts on its branch (pki).</summary>
    Public Property PkIniRamal As Double
        Get
            Return pki
        End Get
        Set(value As Double)
            pki = value
        End Set
    End Property
    Public Property pk_inicial As Double
        Get
            Return pki
        End Get
        Set(value As Double)
            pki = value
        End Set
    End Property
    Public Property pk_final As Double
        Get
            Return pkf
        End Get
        Set(value As Double)
            pkf = value
        End Set
    End Property

    Public Sub New()

    End Sub

    ''' <summary>PK where the arc ends on its branch.</summary>
    Public Function getPkFinRamal() As Double
        Return pkf
    End Function

    ''' <summary>
    ''' PK of the point of the arc closest to (X, Y): pki plus the plan length along the vertices up
    ''' to the foot of the perpendicular on the nearest segment.
    ''' </summary>
    Public Function GetPk(ByVal X As Double, ByVal Y As Double) As Double
        If lVertices.Count < 2 Then Return pki
        Dim dBest As Double = Double.MaxValue
        Dim dPkBest As Double = pki
        For i As Integer = 0 To lVertices.Count - 2
            Dim a As cArcosVertices = lVertices(i)
            Dim b As cArcosVertices = lVertices(i + 1)
            Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
            Dim dL2 As Double = dx * dx + dy * dy
            Dim t As Double = 0
            If dL2 > 0 Then t = Math.Max(0, Math.Min(1, ((X - a.X) * dx + (Y - a.Y) * dy) / dL2))
            Dim px As Double = a.X + t * dx, py As Double = a.Y + t * dy
            Dim d As Double = (X - px) * (X - px) + (Y - py) * (Y - py)
            If d < dBest Then
                dBest = d
                dPkBest = a.pkIn + t * (b.pkIn - a.pkIn)
            End If
        Next
        Return dPkBest
    End Function

    ''' <summary>Month iMes's results (lParamClementMensuals) become the arc's current design values.</summary>
    Public Sub SetCaudalMensualToArc(ByVal aMes As Integer)
        Dim oDat As DatosClementMensualesArcos = lParamClementMensuals.FindLast(Function(w) w.iMes = aMes)
        If oDat Is Nothing Then Exit Sub
        Q_Ac = oDat.dQ_Ac
        Q_AcEnetAdjust = oDat.dQ_AcEnetAdjust
        Q_Med = oDat.dQ_Medio
        Q_Var = oDat.dQ_Var
        Sup_Ac = oDat.Sup_Ac
        inNodesTom = oDat.NTomas
        If Q_User Is Nothing Then dCaudalDisseny = oDat.dQ_Disseny
    End Sub

    ''' <summary>
    ''' Fills the vertices' arc data (arc, branch, end PK) and their static and dynamic piezometric
    ''' heights, interpolated by PK between the end nodes. iVertice counts the vertices done.
    ''' </summary>
    Public Sub InformaVertices(ByRef iVertice As Integer)
        If lNodesArc.Count < 2 OrElse lNodesArc(0) Is Nothing OrElse lNodesArc(1) Is Nothing Then Exit Sub
        Dim n0 As cNodos = lNodesArc(0), n1 As cNodos = lNodesArc(1)
        Dim dL As Double = pkf - pki
        For Each oV As cArcosVertices In lVertices
            Dim t As Double = 0
            If dL > 0 Then t = (oV.pkIn - pki) / dL
            oV.oArco = Me
            oV.IDArc = IDArc
            oV.iRamal = iRamalId
            oV.pkFi = pkf
            oV.PiezoEst = (n0.Z + n0.NOD_PEstatica) + t * ((n1.Z + n1.NOD_PEstatica) - (n0.Z + n0.NOD_PEstatica))
            oV.PiezoSubEst = (n0.Z + n0.NOD_SubPEstatica) + t * ((n1.Z + n1.NOD_SubPEstatica) - (n0.Z + n0.NOD_SubPEstatica))
            oV.PiezoDin = (n0.Z + n0.NOD_PDinamica) + t * ((n1.Z + n1.NOD_PDinamica) - (n0.Z + n0.NOD_PDinamica))
            iVertice += 1
        Next
    End Sub

    ''' <summary>
    ''' How a mesh arc joins the tree: 1 when its start node is reached and its end node is not
    ''' (kept as it is), 2 when only its end node is reached (turned round), 0 when both or none
    ''' are (it closes a loop or is disconnected). "Reached" means numbered (L &lt;&gt; -1).
    ''' </summary>
    Public Function CheckArcoMalla() As Integer
        If lNodesArc.Count < 2 OrElse lNodesArc(0) Is Nothing OrElse lNodesArc(1) Is Nothing Then Return 0
        Dim b0 As Boolean = lNodesArc(0).L <> -1
        Dim b1 As Boolean = lNodesArc(1).L <> -1 And lNodesArc(1).oArcPare IsNot Nothing
        If b0 And Not b1 Then Return 1
        If b1 And Not b0 Then Return 2
        Return 0
    End Function

    Public Overrides Function ToString() As String
        Return IDArc
    End Function

End Class
