Option Compare Text

Imports System.IO

''' <summary>
''' Licence of the add-in (g_oLicense). At start it looks for the licence of this machine; when
''' none passes the check the add-in runs in demo mode, where the commands that check it refuse
''' networks of more than nMaxNodes nodes.
''' </summary>
Public Class cLicense

    ''' <summary>Largest network (nodes) that demo mode accepts.</summary>
    Public Const MAX_NODES_DEMO As Long = 100

    Public oGlobals As cGlobals
    ''' <summary>The commands ask GetProjectFClasses to control the licence when this is set.</summary>
    Public bFlagControlLic As Boolean = True
    Public bLicenciaValida As Boolean = False
    Public bDemoMode As Boolean = True
    Public nMaxNodes As Long = MAX_NODES_DEMO
    ''' <summary>Licence file looked for: sDatosPath\Licencia.lic.</summary>
    Public sLicFile As String

    Public Sub New(ByVal oGlobalsProj As cGlobals)
        oGlobals = oGlobalsProj
        sLicFile = Path.Combine(oGlobals.sDatosPath, "Licencia.lic")
        ' Datos del equipo, enviados con las peticiones al servicio web.
        oGlobals.sPCName = Environment.MachineName
        oGlobals.sDomain = Environment.UserDomainName
        oGlobals.sLicUser = Environment.UserName
        CheckLicense()
    End Sub

    ''' <summary>
    ''' Looks for the licence of this machine. There is no licence key here, so no file passes:
    ''' the add-in stays in demo mode with the nMaxNodes limit.
    ''' </summary>
    Public Function CheckLicense() As Boolean
        bLicenciaValida = False
        If File.Exists(sLicFile) Then
            Trace.WriteLine("Licencia no válida para este equipo: " & sLicFile, "cLicense")
        Else
            Trace.WriteLine("No se encuentra licencia: " & sLicFile, "cLicense")
        End If
        bDemoMode = Not bLicenciaValida
        nMaxNodes = MAX_NODES_DEMO
        Return bLicenciaValida
    End Function

    ''' <summary>
    ''' Changes the password of the floating licence of sUser. Only a valid licence has a
    ''' password, and none passes here: the user is told so and nothing changes.
    ''' </summary>
    Public Sub SetNewPassWord(ByVal sUser As String, ByVal sNewPW As String)
        MsgBox("No hay licencia en este equipo (modo demo): la contraseña de " & sUser & " no se puede cambiar.", MsgBoxStyle.Exclamation)
    End Sub

End Class
