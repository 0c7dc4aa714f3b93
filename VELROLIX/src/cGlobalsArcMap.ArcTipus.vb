Option Compare Text

''' <summary>
''' Type of a new arc from the types of its end nodes.
''' </summary>
Partial Public Class cGlobalsArcMap

    ''' <summary>
    ''' Type of an arc from the types of its start and end nodes: "D" to a drain (DES), "T" a tertiary
    ''' to an outlet (TOM) or leaving a hydrant (HID), "E" a service connection to a hydrant, "L"
    ''' the first line leaving a source (RES; the caller makes it "R" when the network has other
    ''' arcs), "R" any other pipe of the network. sStd returns the rule applied. Without bPermiteTodos only
    ''' network pipes ("R") are allowed: any other type gives "" and sStd says why. In interior
    ''' irrigation (bRegInterior) the pipes to outlets are laterals of the plot, type "T" as well.
    ''' </summary>
    Public Function GetArcTipus(ByVal sTipoIni As String, ByVal sTipoFin As String, ByRef sStd As String, ByVal bPermiteTodos As Boolean,
                                ByVal bRegInterior As Boolean) As String
        Dim sIni As String = UCase(Trim(sTipoIni & "")), sFin As String = UCase(Trim(sTipoFin & ""))
        Dim sTipus As String
        If sFin = "DES" Or sIni = "DES" Then
            sTipus = "D" : sStd = "Desagüe"
        ElseIf sFin = "TOM" Or sIni = "HID" Then
            sTipus = "T" : sStd = IIf(bRegInterior, "Lateral de parcela", "Terciaria")
        ElseIf sFin = "HID" Then
            sTipus = "E" : sStd = "Acometida"
        ElseIf sIni = "RES" Then
            sTipus = "L" : sStd = "Línea desde el origen"
        Else
            sTipus = "R" : sStd = "Red"
        End If
        If Not bPermiteTodos And sTipus <> "R" And sTipus <> "L" Then
            sStd = "Tipo " & sTipus & " no permitido: " & sStd
            Return ""
        End If
        Return sTipus
    End Function

End Class
