' Stand-in for the internet as the program sees it: an HTTP proxy (http_proxy and https_proxy point
' at it) that answers plain requests ("GET http://host/path") itself and, for "CONNECT host:443",
' speaks TLS with a self-signed certificate naming the hosts below, then answers the requests inside
' the tunnel. Each outside server is a module of this program: Vendor (the vendor's site), Isds
' (the data-box service), Cssz (the CSSZ's VREP gateway) and Portals (the health insurers' portals).
'
'   Stubs.exe PORT CERT_DIR [--box login:password:box id:user name]... [--zpmv pin:password:icz:ico]...
'              [--update channel=build folder]...
'
' CERT_DIR holds proxy.pfx (the TLS certificate), sifra.pfx (the CSSZ encryption certificate with
' its key), isds.pfx (the data-box service's signing certificate), portal.pfx (the portals' signing
' certificate) and user.pfx (the user's certificate), all with the password "stub".
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading

Public Class Request
    Public Method As String
    ''' <summary>http, or https inside a CONNECT tunnel.</summary>
    Public Scheme As String
    Public Host As String
    Public Path As String
    Public Query As String = ""
    Public Headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Body As Byte() = {}

    Public ReadOnly Property Text As String
        Get
            Return Encoding.UTF8.GetString(Body)
        End Get
    End Property

    Public Function Header(p_Name As String) As String
        Return If(Headers.ContainsKey(p_Name), Headers(p_Name), "")
    End Function
End Class

Public Class Response
    Public Status As Integer = 200
    Public ContentType As String = "text/plain; charset=utf-8"
    Public Body As Byte() = {}
    Public Headers As New Dictionary(Of String, String)

    Public Sub New(p_Status As Integer, p_ContentType As String, p_Body As Byte())
        Status = p_Status
        ContentType = p_ContentType
        Body = p_Body
    End Sub

    Public Sub New(p_Status As Integer, p_ContentType As String, p_Text As String)
        Me.New(p_Status, p_ContentType, Encoding.UTF8.GetBytes(p_Text))
    End Sub
End Class

Public Module Server
    Public CertDir As String
    Private g_TlsCert As X509Certificate2

    Public Function LoadPfx(p_Name As String) As X509Certificate2
        Return New X509Certificate2(Path.Combine(CertDir, p_Name), "stub", X509KeyStorageFlags.Exportable)
    End Function

    Public Sub Main(p_Args() As String)
        Dim nPort As Integer = CInt(p_Args(0))
        CertDir = p_Args(1)
        For I As Integer = 2 To p_Args.Length - 2
            If p_Args(I) = "--box" Then Isds.AddLogin(p_Args(I + 1))
            If p_Args(I) = "--zpmv" Then Portals.AddZpmv(p_Args(I + 1))
            If p_Args(I) = "--update" Then Vendor.AddUpdate(p_Args(I + 1))
        Next
        g_TlsCert = LoadPfx("proxy.pfx")
        Dim oListener As New TcpListener(IPAddress.Loopback, nPort)
        oListener.Start()
        Console.WriteLine("stand-ins listening on 127.0.0.1:" & nPort)
        Do
            Dim oClient As TcpClient = oListener.AcceptTcpClient()
            Dim oThread As New Thread(Sub() Serve(oClient))
            oThread.IsBackground = True
            oThread.Start()
        Loop
    End Sub

    Private Sub Serve(p_Client As TcpClient)
        Try
            Using p_Client
                Dim oStream As Stream = p_Client.GetStream()
                Dim oReq As Request = ReadRequest(oStream, Nothing)
                If oReq Is Nothing Then Exit Sub
                If oReq.Method = "CONNECT" Then
                    Dim cHost As String = oReq.Path.Split(":"c)(0)
                    WriteText(oStream, "HTTP/1.1 200 Connection established" & vbCrLf & vbCrLf)
                    Using oTls As New SslStream(oStream, False)
                        oTls.AuthenticateAsServer(g_TlsCert, False, Global.System.Security.Authentication.SslProtocols.Tls12, False)
                        oReq = ReadRequest(oTls, cHost)
                        If oReq IsNot Nothing Then WriteResponse(oTls, Dispatch(oReq))
                    End Using
                Else
                    WriteResponse(oStream, Dispatch(oReq))
                End If
            End Using
        Catch ex As Exception
            Console.WriteLine("stand-ins: " & ex.Message)
        End Try
    End Sub

    Private Function Dispatch(p_Req As Request) As Response
        Console.WriteLine(p_Req.Method & " " & p_Req.Scheme & "://" & p_Req.Host & p_Req.Path & p_Req.Query)
        Try
            Select Case p_Req.Host.ToLowerInvariant()
                Case "www.vendor.example"
                    Return Vendor.Handle(p_Req)
                Case "ws1.mojedatovaschranka.cz", "ws1.czebox.cz"
                    Return Isds.Handle(p_Req)
                Case "vrep1.cssz.cz", "vrep2.cssz.cz", "vrep1-t.cssz.cz", "vrep2-t.cssz.cz"
                    Return Cssz.Handle(p_Req)
                Case "portal.vzp.cz", "portal.vozp.cz", "portalz.cpzp.cz", "portal.ozp.cz", "portal.zpskoda.cz", "eforms.zpmvcr.cz", "portal.rbp-zp.cz", "portal.zpma.cz", "mportal.mediazp.cz"
                    Return Portals.Handle(p_Req)
            End Select
            Return New Response(404, "text/plain", "no stand-in for " & p_Req.Host)
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            Return New Response(500, "text/plain", ex.Message)
        End Try
    End Function

    Private Function ReadLine(p_Stream As Stream) As String
        Dim oLine As New MemoryStream
        Do
            Dim nByte As Integer = p_Stream.ReadByte()
            If nByte < 0 Then Return If(oLine.Length = 0, Nothing, Encoding.ASCII.GetString(oLine.ToArray()))
            If nByte = 10 Then Exit Do
            If nByte <> 13 Then oLine.WriteByte(CByte(nByte))
        Loop
        Return Encoding.ASCII.GetString(oLine.ToArray())
    End Function

    ''' <summary>
    ''' Reads one request; p_Host is the tunnel's host, Nothing for a plain proxy request whose
    ''' target is an absolute URI.
    ''' </summary>
    Private Function ReadRequest(p_Stream As Stream, p_Host As String) As Request
        Dim cLine As String = ReadLine(p_Stream)
        If String.IsNullOrEmpty(cLine) Then Return Nothing
        Dim aParts() As String = cLine.Split(" "c)
        Dim oReq As New Request With {.Method = aParts(0), .Host = p_Host, .Scheme = If(p_Host Is Nothing, "http", "https")}
        Dim cTarget As String = aParts(1)
        Do
            cLine = ReadLine(p_Stream)
            If String.IsNullOrEmpty(cLine) Then Exit Do
            Dim nColon As Integer = cLine.IndexOf(":"c)
            oReq.Headers(cLine.Substring(0, nColon).Trim()) = cLine.Substring(nColon + 1).Trim()
        Loop
        If oReq.Method = "CONNECT" Then
            oReq.Path = cTarget
            Return oReq
        End If
        If cTarget.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Then
            Dim oUri As New Uri(cTarget)
            oReq.Host = oUri.Host
            cTarget = oUri.PathAndQuery
        ElseIf oReq.Host Is Nothing Then
            oReq.Host = oReq.Header("Host").Split(":"c)(0)
        End If
        Dim nQuery As Integer = cTarget.IndexOf("?"c)
        oReq.Path = If(nQuery < 0, cTarget, cTarget.Substring(0, nQuery))
        If nQuery >= 0 Then oReq.Query = cTarget.Substring(nQuery)
        If oReq.Header("Expect").ToLowerInvariant() = "100-continue" Then
            WriteText(p_Stream, "HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
        End If
        ' Only a Content-Length body is read. A chunked request body, which a real HTTP/1.1 server
        ' must accept, has no Content-Length and so reads as empty.
        Dim nLength As Integer = CInt(Val(oReq.Header("Content-Length")))
        Dim aBody(nLength - 1) As Byte
        Dim nRead As Integer = 0
        While nRead < nLength
            Dim nNow As Integer = p_Stream.Read(aBody, nRead, nLength - nRead)
            If nNow <= 0 Then Exit While
            nRead += nNow
        End While
        oReq.Body = aBody
        Return oReq
    End Function

    Private Sub WriteText(p_Stream As Stream, p_Text As String)
        Dim aBytes() As Byte = Encoding.ASCII.GetBytes(p_Text)
        p_Stream.Write(aBytes, 0, aBytes.Length)
        p_Stream.Flush()
    End Sub

    Private Sub WriteResponse(p_Stream As Stream, p_Resp As Response)
        Dim cHead As String = "HTTP/1.1 " & p_Resp.Status & " " & CType(p_Resp.Status, HttpStatusCode).ToString() & vbCrLf &
                              "Content-Type: " & p_Resp.ContentType & vbCrLf &
                              "Content-Length: " & p_Resp.Body.Length & vbCrLf & "Connection: close" & vbCrLf
        For Each oHeader In p_Resp.Headers
            cHead &= oHeader.Key & ": " & oHeader.Value & vbCrLf
        Next
        WriteText(p_Stream, cHead & vbCrLf)
        p_Stream.Write(p_Resp.Body, 0, p_Resp.Body.Length)
        p_Stream.Flush()
    End Sub
End Module
