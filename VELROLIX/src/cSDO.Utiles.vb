Option Compare Text

Partial Public Class cSDO

    ''' <summary>
    ''' Branch id that BuscarxIDRamalText and BuscarxRamalint look for; GetEjesZM sets it to the
    ''' IDRamal of the axis point it is reading before each Find.
    ''' </summary>
    Private m_iIDRamalBuscado As Integer

    ''' <summary>
    ''' Find predicate over lTab_Ramals: the branch whose IDRamal is the one sought.
    ''' </summary>
    Private Function BuscarxIDRamalText(ByVal oRamal As cTab_Ramals) As Boolean
        Return oRamal.IDRamal = m_iIDRamalBuscado
    End Function

    ''' <summary>
    ''' Find predicate over lSDO_publica: the publishing entry of the branch sought.
    ''' </summary>
    Private Function BuscarxRamalint(ByVal oPublica As cSDO_Publica) As Boolean
        Return oPublica.idRamal = m_iIDRamalBuscado
    End Function

    ''' <summary>
    ''' Text for a field of iLong characters: line breaks and tabs become spaces, the ends are
    ''' trimmed and the rest is cut to iLong. Nothing gives "".
    ''' </summary>
    Public Function LimpiarCadena(ByVal sCadena As String, ByVal iLong As Integer) As String
        If sCadena Is Nothing Then Return ""
        sCadena = Trim(Replace(Replace(Replace(sCadena, vbCr, " "), vbLf, " "), vbTab, " "))
        If Len(sCadena) > iLong Then sCadena = Left(sCadena, iLong)
        Return sCadena
    End Function

    ''' <summary>
    ''' Runs the script sScript of the SDO py folder with python.exe and the given arguments, and
    ''' waits until it ends.
    ''' </summary>
    Public Sub ExecutePY(ByVal sScript As String, ByVal sArgs As String)
        Dim ProcInfo As New ProcessStartInfo("python.exe", Chr(34) & sPathSDOPyFolder & "\" & sScript & Chr(34) & " " & sArgs)
        ProcInfo.UseShellExecute = False
        ProcInfo.CreateNoWindow = True
        Dim Proc As Process = Process.Start(ProcInfo)
        Proc.WaitForExit()
    End Sub

End Class
