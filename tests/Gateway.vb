Imports System.IO
Imports System.Net

''' <summary>
''' A server on this machine that answers the requests it gets, one after another, with the given
''' texts: the answers of an outside server in the cases its stand-in does not give.
''' </summary>
Public Module Gateway

    ''' <summary>Gives the server's URL.</summary>
    Public Function Serve(ParamArray p_Answers() As String) As String
        Dim oListener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        oListener.Start()
        Dim oThread As New Threading.Thread(
            Sub()
                For Each cAnswer As String In p_Answers
                    Using oClient As Sockets.TcpClient = oListener.AcceptTcpClient(), oReader As New StreamReader(oClient.GetStream())
                        Dim nLength As Integer = 0
                        Dim cLine As String = oReader.ReadLine()
                        Do While cLine <> ""
                            If cLine.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase) Then nLength = CInt(cLine.Substring(15))
                            cLine = oReader.ReadLine()
                        Loop
                        If nLength > 0 Then oReader.ReadBlock(New Char(nLength - 1) {}, 0, nLength)
                        Dim aBody() As Byte = Text.Encoding.UTF8.GetBytes(cAnswer)
                        Dim aHead() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: text/xml" & vbCrLf & "Content-Length: " & aBody.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                        oClient.GetStream().Write(aHead, 0, aHead.Length)
                        oClient.GetStream().Write(aBody, 0, aBody.Length)
                    End Using
                Next
                oListener.Stop()
            End Sub)
        oThread.IsBackground = True
        oThread.Start()
        Return "http://127.0.0.1:" & CType(oListener.LocalEndpoint, IPEndPoint).Port & "/"
    End Function

End Module
