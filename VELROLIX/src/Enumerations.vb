Option Compare Text

''' <summary>Enumerations shared by the network tools.</summary>
Public Module Enumerations

    ''' <summary>Criterion that picks the main branch at a fork: diameter, flow, or flow times downstream length.</summary>
    Public Enum enumOptimitzationMode
        HazenDN
        MQ
        MQPL
    End Enum

End Module
