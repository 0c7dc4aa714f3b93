Option Compare Text

Imports System.Linq
Imports System.Text

''' <summary>
''' Checks of a loaded network (cProjecte): each Validate* adds the elements found wrong to its
''' warning list, with the reason, and clears bValidat. ShowWarnings lists them for the user.
''' </summary>
Public Class cValidador
    Private m_oProjecte As cProjecte
    Private m_lMensajes As New List(Of String)

    Public Property bValidat As Boolean = True
    Public Property bErrorAvanceObra As Boolean
    Public Property lArcosWarnings As List(Of cArcos) = New List(Of cArcos)
    Public Property lNodosWarnings As List(Of cNodos) = New List(Of cNodos)
    Public Property lParcelasWarnings As List(Of cParcelas) = New List(Of cParcelas)

    Public Sub New(ByVal oProjecte As cProjecte)
        m_oProjecte = oProjecte
    End Sub

    Public Sub reset()
        bValidat = True
        bErrorAvanceObra = False
        lArcosWarnings.Clear()
        lNodosWarnings.Clear()
        lParcelasWarnings.Clear()
        m_lMensajes.Clear()
    End Sub

    Private Sub AddArco(ByVal oArco As cArcos, ByVal sMsg As String)
        oArco.bValidat = False
        If Not lArcosWarnings.Contains(oArco) Then lArcosWarnings.Add(oArco)
        m_lMensajes.Add("Arco " & oArco.IDArc & ": " & sMsg)
        bValidat = False
    End Sub

    Private Sub AddNodo(ByVal oNodo As cNodos, ByVal sMsg As String)
        If Not lNodosWarnings.Contains(oNodo) Then lNodosWarnings.Add(oNodo)
        m_lMensajes.Add("Nodo " & oNodo.IDNode & ": " & sMsg)
        bValidat = False
    End Sub

    ''' <summary>Arcs whose end nodes are missing or equal, or that have no length.</summary>
    Public Sub ValidateArcs(ByVal bSoloRedSeleccionada As Boolean)
        For Each oArco As cArcos In m_oProjecte.lArcos.FindAll(Function(w) Not bSoloRedSeleccionada Or w.RED = m_oProjecte.sRED)
            If oArco.lNodesArc.Count < 2 OrElse oArco.lNodesArc(0) Is Nothing OrElse oArco.lNodesArc(1) Is Nothing Then
                AddArco(oArco, "sin nodo inicial o final")
            ElseIf oArco.NINI = oArco.NFIN Then
                AddArco(oArco, "nodo inicial igual al final")
            ElseIf oArco.dLongitud <= 0 Then
                AddArco(oArco, "longitud nula")
            End If
        Next
    End Sub

    ''' <summary>Nodes with no type, and outlets (TOM) with no irrigation pattern.</summary>
    Public Sub ValidateNodes(ByVal bSoloRedSeleccionada As Boolean)
        For Each oNodo As cNodos In m_oProjecte.lNodes.FindAll(Function(w) Not bSoloRedSeleccionada Or w.RED = m_oProjecte.sRED)
            If oNodo.TIPUS Is Nothing OrElse oNodo.TIPUS = "" Then
                AddNodo(oNodo, "sin tipo")
            ElseIf oNodo.TIPUS = "TOM" And oNodo.oPatroReg Is Nothing And oNodo.RED <> "?" Then
                AddNodo(oNodo, "toma sin patrón de riego")
            End If
        Next
    End Sub

    ''' <summary>RED nodes without a row in the network-nodes table.</summary>
    Public Sub ValidateNodosRed(ByVal bSoloRedSeleccionada As Boolean)
        If m_oProjecte.lNodosRED Is Nothing Then Exit Sub
        For Each oNodo As cNodos In m_oProjecte.lNodes.FindAll(Function(w) w.TIPUS = "RED" And (Not bSoloRedSeleccionada Or w.RED = m_oProjecte.sRED))
            Dim sId As String = oNodo.IDNode
            If Not m_oProjecte.lNodosRED.Exists(Function(w) w.IDNode = sId) Then AddNodo(oNodo, "nodo RED sin datos en TAB_NodosRed")
        Next
    End Sub

    ''' <summary>Patterns without allocation and with no irrigation time.</summary>
    Public Sub ValidatePatronesdeRiego()
        If m_oProjecte.lPatronsReg Is Nothing Then Exit Sub
        For Each oPat As cPatronesReg In m_oProjecte.lPatronsReg
            If oPat.oDotacio Is Nothing Then
                m_lMensajes.Add("Patrón " & oPat.ID_REG & ": sin dotación " & oPat.ID_DOT)
                bValidat = False
            ElseIf oPat.HRiego * oPat.DRiego <= 0 Then
                m_lMensajes.Add("Patrón " & oPat.ID_REG & ": sin horas o días de riego")
                bValidat = False
            End If
        Next
    End Sub

    ''' <summary>Plots with no outlet (ID_ARQUETA) or pattern (ID_HID).</summary>
    Public Sub ValidateParcels(ByVal bSoloRedSeleccionada As Boolean)
        If m_oProjecte.lParceles Is Nothing Then Exit Sub
        For Each oPar As cParcelas In m_oProjecte.lParceles
            If oPar.ID_HID = -1 Then Continue For
            If oPar.ID_ARQUETA Is Nothing OrElse oPar.ID_ARQUETA = "" Then
                oPar.lWarnigsMessages.Add("Parcela sin toma (ID_ARQUETA)")
                If Not lParcelasWarnings.Contains(oPar) Then lParcelasWarnings.Add(oPar)
                m_lMensajes.Add("Parcela " & oPar.ID_PAR & ": sin toma (ID_ARQUETA)")
                bValidat = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Construction follow-up integrity of network sRed: every arc must belong to a branch that
    ''' TAB_Ramals holds.
    ''' </summary>
    Public Sub ValidaPackSeguimientoObraTCQ(ByVal sRed As String)
        Dim lIds As New List(Of Integer)
        If m_oProjecte.lTab_Ramals IsNot Nothing Then lIds = m_oProjecte.lTab_Ramals.Select(Function(w) CInt(w.IDRamal)).ToList
        For Each oArco As cArcos In m_oProjecte.lArcos.FindAll(Function(w) w.RED = sRed)
            If oArco.iRamalId = -1 Then
                AddArco(oArco, "sin ramal")
            ElseIf Not lIds.Contains(oArco.iRamalId) Then
                AddArco(oArco, "ramal " & oArco.iRamalId & " sin fila en TAB_Ramals")
            End If
        Next
    End Sub

    ''' <summary>The warnings into oFrm's RichTextBox1 (a report window), or a message box when oFrm is Nothing.</summary>
    Public Sub ShowWarnings(Optional ByVal oFrm As Object = Nothing)
        Dim sb As New StringBuilder
        For Each s As String In m_lMensajes
            sb.AppendLine(s)
        Next
        If oFrm Is Nothing Then
            If sb.Length > 0 Then MsgBox(sb.ToString, MsgBoxStyle.Exclamation, "SIGOPRAM")
        Else
            oFrm.RichTextBox1.Text = oFrm.RichTextBox1.Text & vbCrLf & sb.ToString
        End If
    End Sub

    Public Sub ShowCustomMessage(ByVal sTitulo As String, ByVal sMensaje As String)
        MsgBox(sTitulo & vbCrLf & sMensaje, MsgBoxStyle.Exclamation, "SIGOPRAM")
    End Sub

End Class
