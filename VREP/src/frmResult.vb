''' <summary>
''' Builds HTML protocol pages that summarize a submission stored in a directory, and hosts a
''' browser control that displays and prints pages. GenerateISDS reads the signed Ok.zfo envelope
''' and lists its message metadata, annotation and attached files. GenerateHTML works from a
''' directory built from a kind and an id, and reads whichever of Send_Response.xml, Ok.xml,
''' Error.xml and Data.xml are present. Both methods assemble the same header table, close the HTML
''' themselves and overwrite Protokol.HTM in that directory. The DocumentCompleted handler forces
''' UTF-8 decoding of every page the browser loads.
''' </summary>
Public Class frmResult

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        ' Opens the browser control's own print dialog for the currently loaded page.
        webRESULT.ShowPrintDialog()
    End Sub

    Private Sub webRESULT_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles webRESULT.DocumentCompleted
        ' File.WriteAllText writes UTF-8 without a byte order mark, and the generated pages
        ' declare no charset, so the encoding is set explicitly to keep accented labels readable.
        webRESULT.Document.Encoding = "utf-8"
        ' Refresh reloads the current page so that it is displayed again using the encoding set
        ' above.
        webRESULT.Refresh()
    End Sub
    ''' <summary>
    ''' Writes Protokol.HTM into p_SubDir from the content of p_SubDir\Ok.zfo. p_Hlavicka is
    ''' inserted into the centered header cell as given, so it may contain markup.
    ''' </summary>
    Public Sub GenerateISDS(ByVal p_SubDir As String, ByVal p_Hlavicka As String)
        Dim l_html As String = "<HTML><BODY><TABLE width='100%'><TR><TD align='CENTER'>" & p_Hlavicka & "</TD></TR></TABLE><TABLE>"

        Dim l_signedCms As New System.Security.Cryptography.Pkcs.SignedCms
        ' Decode parses the CMS signed structure, and ContentInfo.Content yields the embedded
        ' payload bytes, which are read below as UTF-8 XML.
        l_signedCms.Decode(System.IO.File.ReadAllBytes(p_SubDir & "\Ok.zfo"))
        Dim xmlDoc As New System.Xml.XmlDocument
        xmlDoc.XmlResolver = Nothing
        xmlDoc.LoadXml(System.Text.Encoding.UTF8.GetString(l_signedCms.ContentInfo.Content))
        Dim xmlNamespaceManager As System.Xml.XmlNamespaceManager = New System.Xml.XmlNamespaceManager(xmlDoc.NameTable)
        ' The URI for prefix q is taken from the document's own xmlns:q attribute, so the XPath
        ' queries work whatever URI the file declares. If that attribute is missing, Attributes
        ' returns Nothing and .Value throws.
        xmlNamespaceManager.AddNamespace("q", xmlDoc.DocumentElement.Attributes("xmlns:q").Value)

        Dim l_Zprava As System.Xml.XmlNode = xmlDoc.DocumentElement.SelectSingleNode("q:dmReturnedMessage", xmlNamespaceManager)
        ' The sending date is the directory's creation time, not a value read from the message.
        l_html += "<TR><TD width=400 valign='TOP'>Datum&nbsp;odeslání</TD><TD>" & System.IO.Directory.GetCreationTime(p_SubDir).ToString & "</TD></TR>"
        l_html += "<TR><TD width=400 >Id podání</TD><TD>" & System.Net.WebUtility.HtmlEncode(l_Zprava.SelectSingleNode("q:dmDm/q:dmID", xmlNamespaceManager).InnerText) & "</TD></TR>"
        Dim l_Doruceno As System.Xml.XmlNode = l_Zprava.SelectSingleNode("q:dmDeliveryTime", xmlNamespaceManager)
        ' The delivery time element may be absent, and in that case a fixed placeholder text is
        ' shown instead of failing.
        l_html += "<TR><TD width=400 >Datum přijetí</TD><TD>" & If(l_Doruceno Is Nothing, "Není známo", System.Net.WebUtility.HtmlEncode(l_Doruceno.InnerText)) & "</TD></TR>"

        ' The annotation, then each file by its description; an XML file line by line as Data.xml is.
        l_html += "<TR><TD  width=400 valign='TOP'>Obsah podání</TD><TD><SAMP><NOBR><B>"
        l_html += System.Net.WebUtility.HtmlEncode(l_Zprava.SelectSingleNode("q:dmDm/q:dmAnnotation", xmlNamespaceManager).InnerText) & "<BR>"
        For Each xFile As Xml.XmlElement In l_Zprava.SelectNodes("q:dmDm/q:dmFiles/q:dmFile", xmlNamespaceManager)
            l_html += System.Net.WebUtility.HtmlEncode(xFile.GetAttribute("dmFileDescr")) & "<BR>"
            If xFile.GetAttribute("dmMimeType") = "application/xml" Then
                ' The base64 content is decoded as UTF-8, CRs are removed and the text is split on
                ' LF. For example, "a" CR LF "b" becomes the two lines "a" and "b", each rendered
                ' on its own row.
                For Each Radek In System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(xFile.SelectSingleNode("q:dmEncodedContent", xmlNamespaceManager).InnerText)).Replace(vbCr, "").Split(vbLf)
                    ' Spaces become non-breaking spaces, so the indentation of the XML survives
                    ' inside NOBR.
                    l_html += Radek.Replace("<", "&lt;").Replace(">", "&gt;").Replace(" ", "&nbsp;") & "<BR>"
                Next
            End If
        Next
        l_html += "</B></NOBR></SAMP></TD></TR></TABLE></BODY></HTML>"
        System.IO.File.WriteAllText(p_SubDir & "\Protokol.HTM", l_html)
    End Sub
    Public Sub GenerateHTML(p_Druh As String, ByVal p_Id As String, ByVal p_Hlavicka As String)
        ' The parts are concatenated directly. For example, "C:\Data\" & "X" & "\" & "42" gives
        ' C:\Data\X\42, so any separator after CommonData must already be part of that value.
        Dim l_SubDir As String = CESTY.CESTY.CommonData & p_Druh & "\" & p_Id
        Dim l_html As String = "<HTML><BODY><TABLE width='100%'><TR><TD align='CENTER'>" & p_Hlavicka & "</TD></TR></TABLE><TABLE>"
        l_html += "<TR><TD width=400 valign='TOP'>Datum&nbsp;odeslání</TD><TD>" & System.IO.Directory.GetCreationTime(l_SubDir).ToString & "</TD></TR>"
        l_html += "<TR><TD width=400 >Id podání</TD><TD>" & p_Id & "</TD></TR>"
        Dim XmlDoc As New System.Xml.XmlDocument
        XmlDoc.XmlResolver = Nothing
        If System.IO.File.Exists(l_SubDir & "\Send_Response.xml") Then
            XmlDoc.Load(l_SubDir & "\Send_Response.xml")
            Dim xmlNamespaceManager As System.Xml.XmlNamespaceManager = New System.Xml.XmlNamespaceManager(XmlDoc.NameTable)
            ' XPath cannot address a default namespace without a prefix, so the document's xmlns
            ' URI is bound to gov.
            xmlNamespaceManager.AddNamespace("gov", XmlDoc.DocumentElement.Attributes("xmlns").Value)
            l_html += "<TR><TD width=400 >Datum přijetí</TD><TD>" & System.Net.WebUtility.HtmlEncode(XmlDoc.SelectSingleNode("gov:GovTalkMessage/gov:Header/gov:MessageDetails/gov:GatewayTimestamp", xmlNamespaceManager).InnerText) & "</TD></TR>"
        Else
            l_html += "<TR><TD width=400 >Datum přijetí</TD><TD>Není známo</TD></TR>"
        End If

        ' When Ok.xml exists, the Error.xml branch is skipped and no status row is added.
        If System.IO.File.Exists(l_SubDir & "\Ok.xml") Then
        ElseIf System.IO.File.Exists(l_SubDir & "\Error.xml") Then
            Dim XmlDocError As New System.Xml.XmlDocument
            XmlDocError.XmlResolver = Nothing
            XmlDocError.Load(l_SubDir & "\Error.xml")
            Dim xmlNamespaceManagerError As System.Xml.XmlNamespaceManager = New System.Xml.XmlNamespaceManager(XmlDocError.NameTable)
            xmlNamespaceManagerError.AddNamespace("gov", XmlDocError.DocumentElement.Attributes("xmlns").Value)
            ' The timestamp is optional in the error file and is checked before it is read.
            If Not IsNothing(XmlDocError.SelectSingleNode("gov:GovTalkMessage/gov:Header/gov:MessageDetails/gov:GatewayTimestamp", xmlNamespaceManagerError)) Then
                l_html += "<TR><TD width=400 >Datum zpracování</TD><TD>" & System.Net.WebUtility.HtmlEncode(XmlDocError.SelectSingleNode("gov:GovTalkMessage/gov:Header/gov:MessageDetails/gov:GatewayTimestamp", xmlNamespaceManagerError).InnerText) & "</TD></TR>"
            End If
            l_html += "<TR><TD width=400 >Stav</TD><TD>Během zpracování vznikly chyby!</TD></TR>"

            Dim xmlDocBody As New System.Xml.XmlDocument
            xmlDocBody.XmlResolver = Nothing
            ' When a Keys element is present, the body's inner XML is parsed as its own document
            ' with a namespaced root. Otherwise, the outer XML is parsed after its namespace
            ' declarations are stripped. LoadXml throws if the inner XML has more than one root
            ' element.
            If Not IsNothing(XmlDocError.SelectSingleNode("gov:GovTalkMessage/gov:GovTalkDetails/gov:Keys", xmlNamespaceManagerError)) Then
                xmlDocBody.LoadXml(XmlDocError.SelectSingleNode("gov:GovTalkMessage/gov:Body", xmlNamespaceManagerError).InnerXml.ToString)
                Dim xmlNamespaceManagerBody As System.Xml.XmlNamespaceManager = New System.Xml.XmlNamespaceManager(xmlDocBody.NameTable)
                xmlNamespaceManagerBody.AddNamespace("cssz", xmlDocBody.DocumentElement.Attributes("xmlns").Value)
                l_html += "<TR><TD width=400 valign='TOP'>Popis chyby</TD><TD><B><TABLE>"
                ' Items, where there are any, are listed; without them the Error/Text lookup below.
                If xmlDocBody.SelectNodes("cssz:Message/cssz:Body/cssz:ProcessingResult/cssz:Details/cssz:Item", xmlNamespaceManagerBody).Count > 0 Then
                    For Each xElement As Xml.XmlElement In xmlDocBody.SelectNodes("cssz:Message/cssz:Body/cssz:ProcessingResult/cssz:Details/cssz:Item", xmlNamespaceManagerBody)
                        ' Every item whose result is anything other than OK is listed.
                        If xElement.Attributes("result").Value <> "OK" Then
                            l_html += "<TR><TD>"
                            Dim l_ERR = xElement.Attributes("errMsg").Value.Split(";")
                            ' errMsg is cleared before the element is echoed, so the message is
                            ' not repeated there. Instead, it is printed below, one dark red line
                            ' for each ;-separated part.
                            xElement.Attributes("errMsg").Value = ""
                            l_html += xElement.OuterXml.ToString.Replace("<", "&lt;").Replace(">", "&gt;").Replace(" ", "&nbsp;") & "<BR>"
                            For Each l_ERR_str In l_ERR
                                l_html += "<SAMP style=""color:#800000"">" & System.Net.WebUtility.HtmlEncode(l_ERR_str) & "</SAMP><BR>"
                            Next
                            l_html += "</TD></TR>"
                        End If
                    Next
                ElseIf Not IsNothing(xmlDocBody.SelectSingleNode("cssz:Message/cssz:Body/cssz:ProcessingResult/cssz:Error/cssz:Text", xmlNamespaceManagerBody)) Then
                    l_html += System.Net.WebUtility.HtmlEncode(xmlDocBody.SelectSingleNode("cssz:Message/cssz:Body/cssz:ProcessingResult/cssz:Error/cssz:Text", xmlNamespaceManagerBody).InnerText)
                End If
                l_html += "</TABLE></B></TD></TR>"
            Else
                ' The regex removes every xmlns and xmlns:prefix declaration. For example,
                ' xmlns="urn:a" and xmlns:b="urn:b" both vanish, which lets the unprefixed XPath
                ' below match the elements.
                xmlDocBody.LoadXml(System.Text.RegularExpressions.Regex.Replace(XmlDocError.SelectSingleNode("gov:GovTalkMessage/gov:Body", xmlNamespaceManagerError).OuterXml.ToString, "(xmlns:?[^=]*=[""][^""]*[""])", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Multiline))

                l_html += "<TR><TD width=400 valign='TOP'>Popis chyby</TD><TD><B><TABLE>"

                For Each xElement As Xml.XmlElement In xmlDocBody.SelectNodes("Body/ErrorResponse/Application/Protocol/error")
                    ' Unlike the namespaced branch, only elements whose result is exactly ERROR
                    ' are listed.
                    If xElement.Attributes("result").Value = "ERROR" Then
                        l_html += "<TR><TD>"
                        Dim l_ERR = xElement.Attributes("errMsg").Value.Split(";")
                        xElement.Attributes("errMsg").Value = ""
                        l_html += xElement.OuterXml.ToString.Replace("<", "&lt;").Replace(">", "&gt;").Replace(" ", "&nbsp;") & "<BR>"
                        For Each l_ERR_str In l_ERR
                            l_html += "<SAMP style=""color:#800000"">" & System.Net.WebUtility.HtmlEncode(l_ERR_str) & "</SAMP><BR>"
                        Next
                        l_html += "</TD></TR>"
                    End If
                Next
                l_html += "</TABLE></B></TD></TR>"
            End If
        Else
            ' Neither Ok.xml nor Error.xml exists, so the state row reports that the submission is
            ' not yet processed.
            l_html += "<TR><TD width=400 >Stav</TD><TD>Dosud nezpracováno!</TD></TR>"
        End If

        If System.IO.File.Exists(l_SubDir & "\Data.xml") Then

            l_html += "<TR><TD  width=400 valign='TOP'>Obsah podání</TD><TD><SAMP><NOBR><B>"
            ' The file is read line by line and escaped in the same way as the XML attachments in
            ' GenerateISDS.
            For Each Radek In IO.File.ReadLines(l_SubDir & "\Data.xml")
                l_html += Radek.Replace("<", "&lt;").Replace(">", "&gt;").Replace(" ", "&nbsp;") & "<BR>"
            Next
            l_html += "</B></NOBR></SAMP></TD></TR></TABLE></BODY></HTML>"
        Else
            ' Without Data.xml, only the outer table and the page are closed, because no content
            ' cell was opened.
            l_html += "</TABLE></BODY></HTML>"
        End If
        System.IO.File.WriteAllText(l_SubDir & "\Protokol.HTM", l_html)

    End Sub
End Class
