Option Compare Text
Option Explicit On
Imports System.Text
Imports System.Data.OleDb
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Carto
Imports System.Net.Http

Partial Public Class cSimulador

    Private Sub InicializaDiccionarios(ByVal iMes As Integer)

        Dim iIndex As Integer
        Dim sbNodeName As New StringBuilder
        Dim nNumNodes, nNumTanks As Long
        Dim nIndex As Integer
        Dim nNodeIndex As Long
        Dim sTipusNode As String
        Dim nConsum As Double
        Dim dProb As Double
        Dim nQ As Double

        Dim nlTOMIdLargerDemand As Long = 0

        clsEPANET.ENgetcount(0, nNumNodes)
        clsEPANET.ENgetcount(2, nNumTanks)

        ' Cleared on each call because Add throws on a key already present.
        Me.dicIDNodeJunctionIndex.Clear()
        Me.dOriginalDemands.Clear()
        Me.dOriginalProbs.Clear()
        Me.lDemandJunctionsIndexes.Clear()

        'recorro tots els nodes
        Try

            ' EPANET node indexes run from 1 to the node count.
            For nIndex = 1 To nNumNodes

                clsEPANET.ENgetnodeid(nIndex, sbNodeName)

                Dim IDNode As String = sbNodeName.ToString
                ' -- omplo el diccionari per que generara els resultats per IDDemanda

                Me.dicIDNodeJunctionIndex.Add(IDNode, nIndex)

                'mirem el tipus de node i si es un tanc el posem a la seva cota mínima
                'i es un consumidor preparem la demanda per dagra a dia

                With oProjecte.lNodes.Find(Function([oN]) [oN].ID = IDNode)
                    sTipusNode = .TIPUS

                    If .TIPUS = "RES" Then
                        nQ = .PMin + .Z
                        clsEPANET.ENgetnodeindex(IDNode, nNodeIndex)
                        ' Property code 0 is elevation; for a reservoir it fixes the head, here
                        ' minimum pressure plus ground level.
                        clsEPANET.ENsetnodevalue(nNodeIndex, 0, nQ)
                    End If

                    If sTipusNode <> "RES" Then

                        ' CRC nodes are then handled as VRP, so they get probability 0.
                        If sTipusNode = "CRC" Then sTipusNode = "VRP"
                        If sTipusNode = "EMI" Or sTipusNode = "TOM" Or sTipusNode = "RED" Or sTipusNode = "DRIP" Then
                            ' -- Miro si té algun turnat d'obertura per pondrar-la
                            iIndex = .TURNO

                            If iIndex = -1 Then iIndex = 0
                        Else
                            iIndex = 0
                        End If

                        'esborrem la probabilitat de demanda
                        If sTipusNode = "TOM" Then

                            If TipoEscenario = TipoEscenarioEPANET.Escenario_Usuario Then
                                dProb = 1
                            ElseIf TipoEscenario = TipoEscenarioEPANET.Apertura_Turnos_100 Then
                                dProb = 1
                            Else
                                dProb = 0
                            End If

                            ' A user-given flow takes precedence over the nominal one.
                            If .Q_user > 0 Then
                                nConsum = .Q_user
                            Else
                                nConsum = .Qn
                            End If

                        Else

                            If sTipusNode = "RED" Then
                                dProb = 100
                            Else
                                dProb = 0
                            End If

                        End If

                        'agafem el valor de la demanda al temps 0 de l'original epanet
                        clsEPANET.ENgetnodeindex(IDNode, nNodeIndex)
                        ' Property code 1 reads the base demand held in the network file; it is
                        ' stored as the original demand.
                        clsEPANET.ENgetnodevalue(nNodeIndex, 1, nQ)
                        ' -- GUARDO EL VALOR DE LA DEMANDA

                        Me.dOriginalDemands.Add(nNodeIndex, nQ)

                        If sTipusNode = "TOM" And nQ > 0 Then
                            ' For outlets the scenario probability is scaled by consumption over
                            ' model base demand, e.g. 1 × (2 / 4) = 0.5; the nQ > 0 test keeps a
                            ' zero demand out of the division and leaves the probability at 0.
                            dProb = dProb * (nConsum / nQ)
                        ElseIf sTipusNode = "RED" Then
                            dProb = 100
                        Else
                            'TOM amb consum a 0 o altres tipus de node
                            dProb = 0
                        End If

                        ' -- GUARDO LA PROBABILITAT
                        Me.dOriginalProbs.Add(nNodeIndex, dProb)

                        ' -- guardo els índexs dels demand junctions
                        If UCase(sTipusNode) = "TOM" Or UCase(sTipusNode) = "EMI" Or UCase(sTipusNode) = "DRIP" Then
                            ' -- tambe el potencialment oberts
                            Me.lDemandJunctionsIndexes.Add(nNodeIndex)

                        End If

                    End If

                End With

            Next nIndex

        Catch oEx As Exception
            ' Any failure, including a node ID not found in lNodes, ends the loop, so the
            ' collections hold only the nodes before it.
            MsgBox(oEx.Message)
            Throw
        End Try

    End Sub

End Class
