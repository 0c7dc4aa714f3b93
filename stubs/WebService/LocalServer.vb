' The HTTP loop of the local stand-in servers (WebServiceStandIn.exe, PVGISStandIn.exe): listens on 127.0.0.1 at
' the port of the command line and hands each request to the server's handler; stops when stdin closes or after
' the [seconds] of the command line (0 = no limit).
Imports System.Net
Imports System.Threading

Module LocalServer

    Private m_Listener As HttpListener

    ''' <summary>Runs the server: args are port [seconds]; exeName goes into the usage line.</summary>
    Function Run(args As String(), exeName As String, handle As Action(Of HttpListenerContext)) As Integer
        Dim port As Integer
        If args.Length < 1 OrElse Not Integer.TryParse(args(0), port) Then
            Console.Error.WriteLine("usage: " & exeName & " <port> [seconds]")
            Return 2
        End If
        Dim seconds As Integer = 0
        If args.Length > 1 Then Integer.TryParse(args(1), seconds)

        m_Listener = New HttpListener()
        m_Listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        m_Listener.Start()
        StartStopWatchers(seconds)
        Console.WriteLine("listening on http://127.0.0.1:" & port & "/")
        Console.Out.Flush()

        Do
            Dim ctx As HttpListenerContext
            Try
                ctx = m_Listener.GetContext()
            Catch ex As Exception
                Exit Do ' the listener was stopped
            End Try
            Try
                handle(ctx)
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
                Try
                    ctx.Response.Abort()
                Catch
                End Try
            End Try
        Loop
        Return 0
    End Function

    ''' <summary>Stops the listener when stdin reaches its end, or after the given seconds.</summary>
    Private Sub StartStopWatchers(seconds As Integer)
        Dim stdinWatcher As New Thread(Sub()
                                           Try
                                               Do While Console.In.ReadLine() IsNot Nothing
                                               Loop
                                           Catch
                                           End Try
                                           StopListener()
                                       End Sub)
        stdinWatcher.IsBackground = True
        stdinWatcher.Start()
        If seconds > 0 Then
            Dim timer As New Thread(Sub()
                                        Thread.Sleep(seconds * 1000)
                                        StopListener()
                                    End Sub)
            timer.IsBackground = True
            timer.Start()
        End If
    End Sub

    Private Sub StopListener()
        SyncLock m_Listener
            If m_Listener.IsListening Then m_Listener.Stop()
        End SyncLock
    End Sub

End Module
