' Stand-in for the licence web service that Evolution's SOAP client (com.fenvolia.www.Service)
' calls (see README.md). It answers the four operations on this machine and always refuses,
' whatever it is sent. Usage: LicenceService.exe [prefix], by default http://localhost:8090/.
Imports System.Net

Module Program

    ''' <summary>The refusal for each operation, in the type that the client parses.</summary>
    Private Function Refusal(ByVal operation As String) As String
        Select Case operation
            Case "usercodeexists" : Return "false"
            Case "aunthenticateuser", "registeruser" : Return "0"
            Case "createuser" : Return "false"
            Case Else : Return Nothing
        End Select
    End Function

    Sub Main(ByVal args As String())
        Dim listener As New HttpListener
        listener.Prefixes.Add(If(args.Length > 0, args(0), "http://localhost:8090/"))
        listener.Start()
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim action As String = If(context.Request.Headers("SOAPAction"), "").Trim(""""c)
            Dim operation As String = action.Substring(action.LastIndexOf("/"c) + 1)
            Dim answer As String = Refusal(operation)
            Dim body As String
            If answer Is Nothing Then
                context.Response.StatusCode = 500
                body = "<soap:Fault><faultcode>soap:Client</faultcode><faultstring>Unknown operation " & operation & "</faultstring></soap:Fault>"
            Else
                body = "<" & operation & "Response xmlns=""http://fenvolia.com/""><" & operation & "Result>" & answer &
                       "</" & operation & "Result></" & operation & "Response>"
            End If
            Dim reply As Byte() = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" &
                "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" & body & "</soap:Body></soap:Envelope>")
            context.Response.ContentType = "text/xml; charset=utf-8"
            context.Response.ContentLength64 = reply.Length
            context.Response.OutputStream.Write(reply, 0, reply.Length)
            context.Response.Close()
            Console.WriteLine(operation & " -> " & If(answer, "fault"))
        Loop
    End Sub
End Module
