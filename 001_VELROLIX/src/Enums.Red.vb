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

''' <summary>Trench bed layer: pipe or backfill.</summary>
Public Enum TipoCama
    TUB
    TV
End Enum

Public Enum TAG_ILICIT
    NORMAL
End Enum
