Imports Newtonsoft.Json
Imports System.Net.Http
Imports RestSharp

''' <summary>
''' Calls a SIGOPRAM service function and leaves the parsed reply in respWS.
''' </summary>
Public Class WebSerSigo(Of T)

    ''' <summary>
    ''' Nothing if the call throws, including on a reused instance.
    ''' </summary>
    Public respWS As RespuestaWS(Of T)

    Public Sub RunWS(functionName As String, dicParameters As Dictionary(Of String, String))
        Try

            'Creamos el cliente para conectar al servidor
            Dim client = New RestClient
            With client
                .BaseUrl = New Uri(My.Settings.sWebServiceUrl)
            End With


            'Definimos el tipo de Request y la función que queremos ejecutar
            Dim request = New RestRequest("SigopramWS.asmx/" + functionName)

            'Pasamos el tipo de parámetro (POST, GET...)
            With request
                .Method = Method.POST
            End With


            'Introducimos los parametros de la funcion
            For Each parameter As KeyValuePair(Of String, String) In dicParameters
                ' With POST, GetOrPost sends these as form body fields.
                request.AddParameter(parameter.Key, parameter.Value, ParameterType.GetOrPost)
            Next

            'Ejecutamos
            Dim response = client.Execute(request)


            'Deserializamos la respuesta en el formato que nos ha definido
            respWS = JsonConvert.DeserializeObject(Of RespuestaWS(Of T))(response.Content)

            'Si el servidor nos da un error
            If respWS.responseStatus <> 0 Then
                ' A nonzero status is only shown; respWS still holds the reply.
                MsgBox(respWS.returnMessage, vbCritical + vbOKOnly, "SIGOPRAM")
            End If


        Catch ex As Exception
            ' An empty or non-JSON body makes deserializing or reading responseStatus throw,
            ' ending here.
            respWS = Nothing
            MsgBox("Error de conexión con WebServices de SIGOPRAM!" & vbNewLine & ex.Message, vbCritical + vbOKOnly, "SIGOPRAM webService)")
        End Try

    End Sub

End Class

''' <summary>
''' Field names must match the reply's JSON keys.
''' </summary>
Public Class RespuestaWS(Of T)
    Public responseStatus As Integer
    Public serviceResult As T
    Public returnMessage As String
End Class
