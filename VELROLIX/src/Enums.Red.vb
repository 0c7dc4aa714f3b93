Option Compare Text

' Enumerations of the network model used across the add-in.

Public Enum TipoSDOElement
    Hidrantes
    Estaciones
    Desagues
    EjesZM
    ColocaTuberiaPPI
    MovTerrasPPI
End Enum

''' <summary>Flow used to size pipes: design (turns), Clement or the stored pipe flow.</summary>
Public Enum EnumModoQ
    QTurnos
    Qclem
    Tub_Q
End Enum

Public Enum TipoElemento
    Arc_Ramal
    Arc_Desague
End Enum

''' <summary>Trench layer index: the pipe (0) or the topsoil (5, above the zones 1-4 of cTab_SeccionesTipo).</summary>
Public Enum TipoCama
    TUB
    TV = 5
End Enum

Public Enum TAG_ILICIT
    NORMAL
End Enum
