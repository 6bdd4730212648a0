' Stand-in for the CSSZ's VREP gateway (vrep1/vrep2.cssz.cz and their test twins -t): GovTalk over
' HTTPS POST. A submission is decrypted with the private key of the SIFRA.CER that the vendor's
' stand-in serves, unpacked and its signature checked; it is acknowledged with a new CorrelationID, a
' ResponseEndPoint and a PollInterval. A poll answers with the processing result made from the
' submitted form (an error answer when the form fails the check), a delete answers and forgets the
' submission, and an unknown CorrelationID gets an error answer. The submissions are kept as files in
' the stand-ins' folder, so that the stand-in started again (./start.sh with an update) knows them.
Imports System.IO.Compression
Imports System.Security.Cryptography.Pkcs

Public Module Cssz
    Private Const GOV As String = "http://www.govtalk.gov.uk/CM/envelope"
    Private Const POLL_INTERVAL As Integer = 10

    Private Class Submission
        Public [Class], Key, Errors As String
    End Class

    Private ReadOnly g_Submissions As New Object

    ''' <summary>The file of a submission: its class, key and errors, a line each.</summary>
    Private Function Stored(p_Id As String) As String
        Return Path.Combine(Directory.CreateDirectory(Path.Combine(CertDir, "cssz")).FullName, p_Id & ".txt")
    End Function
    ' Root element of each CSSZ form (in the namespace http://schemas.cssz.cz/<root>) and its GovTalk class.
    Private ReadOnly g_Forms As New Dictionary(Of String, String) From {
        {"RELDP", "CSSZ_RELDP"}, {"NEMPRI", "CSSZ_NEM_PRI"}, {"ONZ", "CSSZ_ONZ"}, {"pvpoj", "CSSZ_PVPOJ"}, {"PodaniHPN", "CSSZ_HPN"}}

    Public Function Handle(p_Req As Request) As Response
        Dim oDoc As New XmlDocument
        oDoc.LoadXml(p_Req.Text)
        Dim oNames As New XmlNamespaceManager(oDoc.NameTable)
        oNames.AddNamespace("g", GOV)
        Dim cClass As String = Value(oDoc, "//g:MessageDetails/g:Class", oNames)
        Dim cId As String = Value(oDoc, "//g:MessageDetails/g:CorrelationID", oNames)
        Dim cKey As String = Value(oDoc, "//g:Keys/g:Key", oNames)
        Dim cQualifier As String = Value(oDoc, "//g:MessageDetails/g:Qualifier", oNames)
        Dim cFunction As String = Value(oDoc, "//g:MessageDetails/g:Function", oNames)
        Dim cEndPoint As String = "https://" & p_Req.Host & "/VREP/poll"
        SyncLock g_Submissions
            If cQualifier = "request" AndAlso cFunction = "submit" Then
                Dim oSub As New Submission With {.Class = cClass, .Key = cKey}
                Try
                    oSub.Errors = Check(Unpack(oDoc.SelectSingleNode("//g:Body", oNames).FirstChild), cClass)
                Catch ex As Exception
                    Return Answer("error", cClass, "", cKey, cEndPoint, "", Fault("2010", "Podání nelze rozšifrovat nebo ověřit jeho podpis: " & ex.Message))
                End Try
                cId = Guid.NewGuid().ToString("N").ToUpperInvariant()
                File.WriteAllLines(Stored(cId), {oSub.Class, oSub.Key, oSub.Errors})
                Console.WriteLine("  CSSZ submission " & cId & " " & cClass & If(oSub.Errors = "", " ok", " with errors: " & oSub.Errors))
                Return Answer("acknowledgement", cClass, cId, cKey, cEndPoint, "", "")
            End If
            Dim cStored As String = Stored(cId)
            If Not File.Exists(cStored) Then
                Return Answer("error", cClass, cId, cKey, cEndPoint, "", Fault("2020", "CorrelationID " & cId & " není známo."))
            End If
            Dim aKnown() As String = File.ReadAllLines(cStored)
            Dim oKnown As New Submission With {.Class = aKnown(0), .Key = aKnown(1), .Errors = aKnown(2)}
            If cFunction = "delete" Then
                File.Delete(cStored)
                Return Answer("response", cClass, cId, cKey, cEndPoint, "", "")
            End If
            If oKnown.Errors <> "" Then
                Return Answer("error", oKnown.Class, cId, oKnown.Key, cEndPoint, Result("ERROR", oKnown.Errors), Fault("3001", oKnown.Errors))
            End If
            Return Answer("response", oKnown.Class, cId, oKnown.Key, cEndPoint, Result("OK", ""), "")
        End SyncLock
    End Function

    ''' <summary>The form inside a CSSZ message: Body decrypted and gunzipped, Signature checked on it.</summary>
    Private Function Unpack(p_Message As XmlNode) As Byte()
        Dim oEnveloped As New EnvelopedCms()
        oEnveloped.Decode(Convert.FromBase64String(p_Message.SelectSingleNode("*[local-name()='Body']").InnerText))
        oEnveloped.Decrypt(New Security.Cryptography.X509Certificates.X509Certificate2Collection(LoadPfx("sifra.pfx")))
        Dim oForm As New MemoryStream
        Using oZip As New GZipStream(New MemoryStream(oEnveloped.ContentInfo.Content), CompressionMode.Decompress)
            oZip.CopyTo(oForm)
        End Using
        Dim oSigned As New SignedCms(New ContentInfo(oForm.ToArray()), True)
        oSigned.Decode(Convert.FromBase64String(p_Message.SelectSingleNode("*[local-name()='Header']/*[local-name()='Signature']").InnerText))
        oSigned.CheckSignature(True)
        Return oForm.ToArray()
    End Function

    ''' <summary>
    ''' The CSSZ's check of a form: its kind and namespace, its class when p_Class is given, and the
    ''' employer's number (digits only) where the form holds it; "" when it passes.
    ''' </summary>
    Public Function Check(p_Form As Byte(), Optional p_Class As String = Nothing) As String
        Dim oForm As New XmlDocument
        Try
            oForm.LoadXml(Encoding.UTF8.GetString(p_Form))
        Catch ex As XmlException
            Return "Podání není dokument XML."
        End Try
        Dim cRoot As String = oForm.DocumentElement.LocalName
        If Not g_Forms.ContainsKey(cRoot) Then Return "Neznámý druh podání " & cRoot & "."
        If oForm.DocumentElement.NamespaceURI <> "http://schemas.cssz.cz/" & cRoot Then Return "Podání " & cRoot & " není v oboru názvů http://schemas.cssz.cz/" & cRoot & "."
        If p_Class IsNot Nothing AndAlso g_Forms(cRoot) <> p_Class Then Return "Podání " & cRoot & " nepatří do třídy " & p_Class & "."
        Dim oNumber As XmlNode = oForm.SelectSingleNode("/*/*[local-name()='eldp09' or local-name()='employee']/*[local-name()='comp']/@vs | //*[local-name()='VSZamestnavatel' or local-name()='ICPE'] | //*[local-name()='zamestnavatel']/*[local-name()='vs']")
        If oNumber IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(oNumber.InnerText, "^[0-9]+$") Then
            Return "Číslo zaměstnavatele " & oNumber.InnerText & " není číslo."
        End If
        Return ""
    End Function

    ''' <summary>The GovTalk class of a form's root element.</summary>
    Public Function FormClass(p_Root As String) As String
        Return If(g_Forms.ContainsKey(p_Root), g_Forms(p_Root), "CSSZ")
    End Function

    Private Function Result(p_Status As String, p_Error As String) As String
        Return "<Message xmlns=""http://www.cssz.cz/XMLSchema/envelope""><Body><ProcessingResult><Status>" & p_Status & "</Status>" &
               If(p_Error = "", "", "<Error><Text>" & Security.SecurityElement.Escape(p_Error) & "</Text></Error>") & "</ProcessingResult></Body></Message>"
    End Function

    Private Function Fault(p_Number As String, p_Text As String) As String
        Return "<GovTalkErrors><Error><RaisedBy>Gateway</RaisedBy><Number>" & p_Number & "</Number><Type>fatal</Type><Text>" & Security.SecurityElement.Escape(p_Text) & "</Text></Error></GovTalkErrors>"
    End Function

    Private Function Answer(p_Qualifier As String, p_Class As String, p_Id As String, p_Key As String, p_EndPoint As String, p_Body As String, p_Errors As String) As Response
        Return New Response(200, "text/xml; charset=utf-8",
            "<?xml version=""1.0"" encoding=""utf-8""?><GovTalkMessage xmlns=""" & GOV & """><EnvelopeVersion>2.0</EnvelopeVersion><Header><MessageDetails>" &
            "<Class>" & p_Class & "</Class><Qualifier>" & p_Qualifier & "</Qualifier><Function>submit</Function><CorrelationID>" & p_Id & "</CorrelationID>" &
            "<ResponseEndPoint PollInterval=""" & POLL_INTERVAL & """>" & p_EndPoint & "</ResponseEndPoint><GatewayTimestamp>" & Now.ToString("s") & "</GatewayTimestamp>" &
            "</MessageDetails></Header><GovTalkDetails><Keys><Key>" & Security.SecurityElement.Escape(p_Key) & "</Key></Keys>" & p_Errors & "</GovTalkDetails>" &
            "<Body>" & p_Body & "</Body></GovTalkMessage>")
    End Function

    Private Function Value(p_Doc As XmlDocument, p_Path As String, p_Names As XmlNamespaceManager) As String
        Dim oNode As XmlNode = p_Doc.SelectSingleNode(p_Path, p_Names)
        Return If(oNode Is Nothing, "", oNode.InnerText)
    End Function

End Module
