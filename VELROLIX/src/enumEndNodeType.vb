''' <summary>
''' Kinds of end node a network node can be (cNodos.NODETYPE): a flag node closes its branch
''' (idRamalGen), so it is the branch's final vertex.
''' </summary>
Public Enum enumEndNodeType
    Node_Vertice_Final_rama = 1
End Enum
