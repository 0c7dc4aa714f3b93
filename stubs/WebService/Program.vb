' Stand-in for the add-in maker's web service (the ".asmx/<function>" POST calls of cWebSerSigo.vb, RestSharp form
' fields, JSON reply {responseStatus, serviceResult, returnMessage}). That server is licence-gated and is not rebuilt:
' this one runs on 127.0.0.1 and refuses every licence (responseStatus 1), so the add-in takes its refusal path.
' Usage: WebServiceStandIn.exe <port> [seconds]. It stops when its stdin closes or after [seconds] (0 = no limit).
Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json

Module Program

    ''' <summary>responseStatus the add-in reads as success; anything else is a refusal.</summary>
    Private Const STATUS_OK As Integer = 0
    Private Const STATUS_LICENCE_REFUSED As Integer = 1
    Private Const STATUS_UNKNOWN_FUNCTION As Integer = 2

    ''' <summary>Functions of the service the add-in calls.</summary>
    Private ReadOnly KnownFunctions As String() = {"GetEnetPart1"}

    Function Main(args As String()) As Integer
        Return LocalServer.Run(args, "WebServiceStandIn.exe", AddressOf Handle)
    End Function

    Private Sub Handle(ctx As HttpListenerContext)
        Dim req = ctx.Request
        Dim path As String = req.Url.AbsolutePath
        Dim iAsmx As Integer = path.IndexOf(".asmx/", StringComparison.OrdinalIgnoreCase)
        If iAsmx < 0 Then
            Reply(ctx, 404, "text/plain", "not found")
            Return
        End If
        If req.HttpMethod <> "POST" Then
            Reply(ctx, 405, "text/plain", "POST only")
            Return
        End If
        Dim functionName As String = path.Substring(iAsmx + ".asmx/".Length).Trim("/"c)

        Dim body As String
        Using reader As New StreamReader(req.InputStream, If(req.ContentEncoding, Encoding.UTF8))
            body = reader.ReadToEnd()
        End Using
        Dim fields As NameValueCollection = System.Web.HttpUtility.ParseQueryString(body)

        Dim status As Integer
        Dim message As String
        If Array.IndexOf(KnownFunctions, functionName) < 0 Then
            status = STATUS_UNKNOWN_FUNCTION
            message = "Función desconocida: " & functionName
        Else
            ' Every licence is refused: there is no licence server here.
            status = STATUS_LICENCE_REFUSED
            message = "Licencia no válida para el usuario '" & fields("user") & "' en el equipo '" & fields("pcName") &
                      "' (dominio '" & fields("dominio") & "'): servicio de licencias no disponible."
        End If
        Console.WriteLine(req.HttpMethod & " " & path & " -> " & status)

        Dim answer As New Dictionary(Of String, Object) From {
            {"responseStatus", status},
            {"serviceResult", Nothing},
            {"returnMessage", message}}
        Reply(ctx, 200, "application/json; charset=utf-8", JsonConvert.SerializeObject(answer))
    End Sub

    Private Sub Reply(ctx As HttpListenerContext, code As Integer, contentType As String, text As String)
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(text)
        ctx.Response.StatusCode = code
        ctx.Response.ContentType = contentType
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.OutputStream.Close()
    End Sub

End Module
