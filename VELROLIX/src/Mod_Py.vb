''' <summary>
''' Runs a Python script from the py subfolder of g_DatosPath, passing the X and Y coordinates as
''' two comma-joined arguments, and reads everything the script prints. It strips square brackets
''' from that output and parses the space-separated numbers into a three-slot Double array. It
''' returns Nothing if the output contains "ERROR" or an exception occurs.
''' </summary>
Module Mod_Py
    Public Function ExecuteCommandSync(pyFile As String, XList As List(Of Double), YList As List(Of Double)) As Array
        Try

            Dim errore As Integer
            errore = 0

            Dim i As Integer

            Dim XCoordlist As String = ""
            Dim YCoordlist As String = ""
            ' YList is read with the same index, so it needs at least XList.Count items. A comma
            ' inside a value becomes a dot, so it cannot be taken for a separator; for example,
            ' 1,5 and 2 give "1.5,2".
            For i = 0 To XList.Count - 1
                If i = 0 Then
                    XCoordlist = XCoordlist & Replace(XList(i), ",", ".")
                    YCoordlist = YCoordlist & Replace(YList(i), ",", ".")
                Else
                    XCoordlist = XCoordlist & "," & Replace(XList(i), ",", ".")
                    YCoordlist = YCoordlist & "," & Replace(YList(i), ",", ".")
                End If
            Next

            errore = 1

            Dim ArgIn As String = Chr(34) & g_DatosPath & "\py\" & pyFile & Chr(34) & " " & XCoordlist & " " & YCoordlist

            Dim ProcInfo As New ProcessStartInfo("python.exe", ArgIn)
            errore = 2

            ProcInfo.RedirectStandardOutput = True
            ProcInfo.UseShellExecute = False
            ProcInfo.CreateNoWindow = True


            errore = 3

            Dim Proc As New Process
            Proc.StartInfo = ProcInfo
            Proc.Start()

            errore = 4
            ' Reading all output before WaitForExit avoids a deadlock when the script fills the
            ' output pipe.
            Dim Result As String = Proc.StandardOutput.ReadToEnd
            Proc.WaitForExit()
            Proc.Dispose()

            ' The array has indexes 0 to 2. A fourth number overflows it and lands in the Catch
            ' block. Missing numbers stay zero, so "[1.0 2.5]" gives {1.0, 2.5, 0}.
            Dim ResOut(2) As Double
            Result = Replace(Result, "[", "")
            Result = Replace(Result, "]", "")
            Dim spaceStrings() As String = Result.Split(" ")

            Dim cont As Integer = 0
            errore = 5
            If InStr(Result, "ERROR") <= 0 Then
                For i = 0 To UBound(spaceStrings)
                    If Not spaceStrings(i) = "" Then
                        ' Values are parsed with the invariant culture, where the dot is the decimal separator.
                        ResOut(cont) = Double.Parse(Trim(spaceStrings(i)), Globalization.CultureInfo.InvariantCulture)
                        cont = cont + 1
                    End If
                Next
            Else
                Return Nothing
            End If

            errore = 6

            Return ResOut
        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try
    End Function
End Module
