Imports System.Configuration
Imports System.Net.Sockets

''' <summary>
''' Runs the licence stand-in from stubs/ where the program's setting points, as the README's
''' start command does, unless one already answers there. Mono's settings provider reads the
''' test host's own configuration, so the setting is carried over from App.config first.
''' </summary>
Public Class LicenceService
    Implements IDisposable
    Private Const Setting As String = "Evolution_com_fenvolia_www_Service"
    Private ReadOnly _process As Process

    Public Sub New()
        Dim section As ClientSettingsSection = ConfigurationManager.GetSection("applicationSettings/My.MySettings")
        Global.My.MySettings.Default(Setting) = section.Settings.Get(Setting).Value.ValueXml.InnerText
        Dim address As New Uri(New Evolution.com.fenvolia.www.Service().Url)
        If Answers(address) Then Return
        Dim program As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LicenceService.exe")
        _process = Process.Start(New ProcessStartInfo("mono", """" & program & """ " & address.GetLeftPart(UriPartial.Authority) & "/") With {.UseShellExecute = False})
        For attempt As Integer = 1 To 50
            If Answers(address) Then Return
            Threading.Thread.Sleep(200)
        Next
    End Sub

    Private Shared Function Answers(ByVal address As Uri) As Boolean
        Try
            Using client As New TcpClient(address.Host, address.Port)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If _process IsNot Nothing Then _process.Kill()
    End Sub
End Class
