' Builds, sends and reads GovTalk-style XML envelopes. It also wraps an input XML document into a
' second envelope whose body is gzipped, CMS-encrypted and carries a detached CMS signature.
' clsGov has two constructors: one takes a request template that Gov_Params and Gov_XML fill and
' Gov_Send posts; the other takes a finished answer and files it as Ok.xml or Error.xml. Response
' drives a poll-then-delete cycle whose state (Action, Time, URL, Id) lives in attributes of
' frmMain._XMLApp, so repeated calls advance it one step at a time. CSSZ_VREP picks the
' identifying value from the input according to its root element, then packs, encrypts and signs
' the data into the envelope.
Imports System.IO
Imports System.Security.Cryptography.X509Certificates

Public Class clsGov
    ''' <summary>
    ''' Request envelope and its "gov" prefix, bound to the root's default namespace; only the
    ''' string-envelope constructor sets them, so Gov_Params, Gov_XML and SaveRequest need that
    ''' constructor.
    ''' </summary>
    Private g_XMLEnvelope As New Xml.XmlDocument
    Private g_NameSpace As Xml.XmlNamespaceManager
    ''' <summary>
    ''' Replaced on every Gov_Send, so Gov_ParamsGet and Gov_AttributesGet always read the latest
    ''' answer.
    ''' </summary>
    Private g_ResultNameSpace As Xml.XmlNamespaceManager

    Public _Result As Boolean
    Public _XMLResult As New Xml.XmlDocument
    ''' <summary>
    ''' Filled only when the answer's Body has content; its InnerXml must then form a single-rooted
    ''' document or LoadXml throws.
    ''' </summary>
    Public _XMLCSSZMessage As New Xml.XmlDocument
    Public _CorrelationId As String
    Public _ResponseURL As String
    Public _Qualifier As String
    ''' <summary>
    ''' Set by Gov_Send to the current time plus the PollInterval seconds from the answer; Response
    ''' stores it as the next time to poll.
    ''' </summary>
    Public _TimeResponse As Date
    Public _Error As String

    ''' <summary>
    ''' The answer's root element must carry a default xmlns attribute, otherwise reading its Value
    ''' throws before anything is saved.
    ''' </summary>
    Public Sub New(ByVal p_Result As String, ByVal p_OnlyResult As Boolean)

        _XMLResult.LoadXml(p_Result)
        g_ResultNameSpace = New Xml.XmlNamespaceManager(_XMLResult.NameTable)
        '****************************************************************************
        ' Doplneno 20140106
        ' Kontrola zda neprisla chyba pri komunikaci s aplikaci (napr. ve spisce)
        g_ResultNameSpace.AddNamespace("gov", _XMLResult.DocumentElement.Attributes("xmlns").Value)
        ' An error number in the answer decides between Error.xml and Ok.xml in the ISDS-<Id>
        ' folder.
        If IsNothing(Gov_ParamsGet("GovTalkMessage/GovTalkDetails/GovTalkErrors/Error/Number")) Then
            ' Saved into the ISDS-<Id> folder under the class folder, the same folder the protocol
            ' view below reads from.
            _XMLResult.Save(CESTY.CESTY.CommonData & VREP.frmMain._XMLApp.GetAttribut("Class") & "\ISDS-" & VREP.frmMain._XMLApp.GetAttribut("Id") & "\Ok.xml")
        Else
            _XMLResult.Save(CESTY.CESTY.CommonData & VREP.frmMain._XMLApp.GetAttribut("Class") & "\ISDS-" & VREP.frmMain._XMLApp.GetAttribut("Id") & "\Error.xml")
            ' The dialog shows the error number and text; only a Yes answer opens the protocol
            ' window, a No leaves just Error.xml on disk.
            If MessageBox.Show(String.Format(My.Resources.Resources.PodaniErr, Gov_ParamsGet("GovTalkMessage/GovTalkDetails/GovTalkErrors/Error/Number"), Gov_ParamsGet("GovTalkMessage/GovTalkDetails/GovTalkErrors/Error/Text")), My.Resources.Resources.Hlavicka, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                Dim _Application As String = frmMain._XMLApp.GetAttribut("Class")
                ' The header text comes in two steps: the resource key equal to the Class
                ' attribute gives a resource set name, and "FormHeader" is read from that set.
                Dim _Hlavicka As Object = New System.Resources.ResourceManager("VREP." & My.Resources.Resources.ResourceManager.GetString(_Application), Reflection.Assembly.GetCallingAssembly).GetObject("FormHeader")

                frmResult.GenerateHTML(VREP.frmMain._XMLApp.GetAttribut("Class"), "ISDS-" & VREP.frmMain._XMLApp.GetAttribut("Id"), _Hlavicka)
                frmResult.Text = _Hlavicka + " - výsledek"
                frmResult.webRESULT.Navigate("file:\\\" & CESTY.CESTY.CommonData & VREP.frmMain._XMLApp.GetAttribut("Class") & "\ISDS-" & VREP.frmMain._XMLApp.GetAttribut("Id") & "\Protokol.HTM")
                frmResult.ShowDialog()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The template's root element must carry a default xmlns attribute; _Result starts False.
    ''' </summary>
    Public Sub New(ByVal p_GovEnvelope As String)
        g_XMLEnvelope.LoadXml(p_GovEnvelope)
        g_NameSpace = New Xml.XmlNamespaceManager(g_XMLEnvelope.NameTable)
        g_NameSpace.AddNamespace("gov", g_XMLEnvelope.DocumentElement.Attributes("xmlns").Value)
        _Result = False
    End Sub

    Public Sub SaveRequest(ByVal p_Cesta As String)
        g_XMLEnvelope.Save(p_Cesta)
    End Sub

    Public Sub Gov_Params(ByVal p_Xpath As String, ByVal p_Value As String)
        ' The path is prefixed step by step, e.g. "GovTalkMessage/Header/MessageDetails/Class"
        ' becomes "gov:GovTalkMessage/gov:Header/gov:MessageDetails/gov:Class". Only the first
        ' match is set, and a missing node throws a NullReferenceException.
        g_XMLEnvelope.SelectSingleNode("gov:" & p_Xpath.Replace("/", "/gov:"), g_NameSpace).InnerText = p_Value
    End Sub

    ''' <summary>
    ''' Returns Nothing for a missing node instead of throwing; the constructor relies on this to
    ''' tell an error answer from a good one.
    ''' </summary>
    Public Function Gov_ParamsGet(ByVal p_Xpath As String) As String
        If IsNothing(_XMLResult.SelectSingleNode("gov:" & p_Xpath.Replace("/", "/gov:"), g_ResultNameSpace)) Then
            Return Nothing
        End If
        Return _XMLResult.SelectSingleNode("gov:" & p_Xpath.Replace("/", "/gov:"), g_ResultNameSpace).InnerText
    End Function

    Public Function Gov_AttributesGet(ByVal p_Xpath As String, ByVal p_Attribut As String) As String
        ' Throws if either the node or the attribute is missing.
        Return _XMLResult.SelectSingleNode("gov:" & p_Xpath.Replace("/", "/gov:"), g_ResultNameSpace).Attributes(p_Attribut).Value
    End Function

    Public Sub Gov_XML(ByVal p_Xpath As String, ByRef p_XML As Xml.XmlElement)
        ' ImportNode with deep=True copies the whole element into the envelope's document, and it
        ' is appended as the last child.
        g_XMLEnvelope.SelectSingleNode("gov:" & p_Xpath.Replace("/", "/gov:"), g_NameSpace).AppendChild(g_XMLEnvelope.ImportNode(p_XML, True))
    End Sub

    ''' <summary>
    ''' Returns False only when the runner reports a failure, with its text in _Error; answers with
    ''' an "error" qualifier still return True and are handled below.
    ''' </summary>
    Public Function Gov_Send(ByVal p_URL As String, ByVal p_Runner As MyRunner) As Boolean
        p_Runner.xSet(p_URL, WebActions.Send, g_XMLEnvelope.OuterXml, "text/xml", "UTF-8")
        If p_Runner.xPROVED(True) Then
            _Result = False
            _Error = p_Runner._Error
            Return False
        End If


        _XMLResult.LoadXml(p_Runner._RESULT)
        g_ResultNameSpace = New Xml.XmlNamespaceManager(_XMLResult.NameTable)
        g_ResultNameSpace.AddNamespace("gov", _XMLResult.DocumentElement.Attributes("xmlns").Value)
        _CorrelationId = Gov_ParamsGet("GovTalkMessage/Header/MessageDetails/CorrelationID")
        _ResponseURL = Gov_ParamsGet("GovTalkMessage/Header/MessageDetails/ResponseEndPoint")
        _Qualifier = Gov_ParamsGet("GovTalkMessage/Header/MessageDetails/Qualifier")
        ' Val turns the attribute into seconds: "10" gives Now plus 10 s, and text that does not
        ' start with a number gives 0, so Now. A missing PollInterval attribute throws.
        _TimeResponse = DateAdd(DateInterval.Second, Val(Gov_AttributesGet("GovTalkMessage/Header/MessageDetails/ResponseEndPoint", "PollInterval")), Now)
        '****************************************************************************
        ' Doplneno 20140106
        ' Kontrola zda neprisla chyba pri komunikaci s aplikaci (napr. ve spisce)

        If _XMLResult.SelectSingleNode("gov:GovTalkMessage/gov:Body", g_ResultNameSpace).InnerXml <> "" Then
            _XMLCSSZMessage.LoadXml(_XMLResult.SelectSingleNode("gov:GovTalkMessage/gov:Body", g_ResultNameSpace).InnerXml)
        End If

        If _Qualifier = "error" Then
            Dim _Adresar As String = CESTY.CESTY.CommonData & VREP.frmMain._XMLApp.GetAttribut("Class") & "\"
            ' The correlation id comes from the answer and is used as a folder name, so it is only
            ' used for paths when it resolves to a folder inside the class folder.
            Dim _CorrelationIdPlatne As Boolean = JeVAdresari(_Adresar, _CorrelationId)
            If _CorrelationId <> "" AndAlso _CorrelationIdPlatne Then
                _XMLResult.Save(CESTY.CESTY.CommonData & VREP.frmMain._XMLApp.GetAttribut("Class") & "\" & _CorrelationId & "\Error.xml")
            End If
            If Gov_ParamsGet("GovTalkMessage/GovTalkDetails/GovTalkErrors/Error/Number") = "300" Then
                Dim _TextChyby As String = Gov_ParamsGet("GovTalkMessage/GovTalkDetails/GovTalkErrors/Error/Text")
                ' LastIndexOf finds where "CorrelationID" starts; adding 14 skips its 13 letters
                ' plus one separator character, and the next 32 characters are taken as the new
                ' id. If the word is absent the start becomes 13, and a text too short for 32
                ' characters throws ArgumentOutOfRangeException.
                Dim _NoveID As String = _TextChyby.Substring(_TextChyby.LastIndexOf("CorrelationID") + 14, 32)
                ' The new id must also stay inside the class folder and its folder must not exist
                ' yet. Data.xml is then copied to it, the app state is switched to the new id, and
                ' the qualifier is turned into "acknowledgement" so Response waits and polls again
                ' under the new id.
                If _CorrelationIdPlatne AndAlso JeVAdresari(_Adresar, _NoveID) AndAlso Not Directory.Exists(CESTY.CESTY.CommonData & VREP.frmMain._XMLApp.GetAttribut("Class") & "\" & _NoveID) Then
                    Directory.CreateDirectory(CESTY.CESTY.CommonData & VREP.frmMain._XMLApp.GetAttribut("Class") & "\" & _NoveID)
                    File.Copy(CESTY.CESTY.CommonData & VREP.frmMain._XMLApp.GetAttribut("Class") & "\" & _CorrelationId & "\Data.xml", CESTY.CESTY.CommonData & VREP.frmMain._XMLApp.GetAttribut("Class") & "\" & _NoveID & "\Data.xml")
                    VREP.frmMain._XMLApp.SetAttribut("Id", _NoveID)
                    VREP.frmMain._XMLApp.SetCurrentNode("//App/Portal/CorrelationId", "Id", _NoveID)
                    _Qualifier = "acknowledgement"
                    Return True
                End If
            ElseIf Gov_ParamsGet("GovTalkMessage/GovTalkDetails/GovTalkErrors/Error/Number") = "1701" Then
                ' Error 1701 is only reported; True is returned without any Yes/No prompt or
                ' protocol view.
                MessageBox.Show(String.Format(My.Resources.Resources.PodaniPortalErr, Gov_ParamsGet("GovTalkMessage/GovTalkDetails/GovTalkErrors/Error/Number")), My.Resources.Resources.Hlavicka, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return True
            End If
            ' The prompt is always shown; AndAlso then opens the protocol only when the
            ' correlation id passed the folder check.
            If MessageBox.Show(String.Format(My.Resources.Resources.PodaniErr, Gov_ParamsGet("GovTalkMessage/GovTalkDetails/GovTalkErrors/Error/Number"), Gov_ParamsGet("GovTalkMessage/GovTalkDetails/GovTalkErrors/Error/Text")), My.Resources.Resources.Hlavicka, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes AndAlso _CorrelationIdPlatne Then
                Dim _Application As String = frmMain._XMLApp.GetAttribut("Class")
                Dim _Hlavicka As Object = New System.Resources.ResourceManager("VREP." & My.Resources.Resources.ResourceManager.GetString(_Application), Reflection.Assembly.GetCallingAssembly).GetObject("FormHeader")
                frmResult.GenerateHTML(VREP.frmMain._XMLApp.GetAttribut("Class"), _CorrelationId, _Hlavicka)
                frmResult.Text = _Hlavicka + " - výsledek"
                frmResult.webRESULT.Navigate("file:\\\" & CESTY.CESTY.CommonData & VREP.frmMain._XMLApp.GetAttribut("Class") & "\" & _CorrelationId & "\Protokol.HTM")
                frmResult.ShowDialog()
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Both paths are made absolute and given one trailing separator, so "C:\D\App2\" does not
    ''' count as inside "C:\D\App\". A name like "..\x" resolves to "C:\D\x\" and gives False. An
    ''' empty name resolves to the base itself and gives True, which is why callers test for ""
    ''' separately. Invalid path characters throw and give False.
    ''' </summary>
    Private Shared Function JeVAdresari(ByVal p_Zaklad As String, ByVal p_Nazev As String) As Boolean
        Try
            Dim _Zaklad As String = Path.GetFullPath(If(p_Zaklad = "", ".", p_Zaklad)).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim _Cil As String = Path.GetFullPath(If(p_Zaklad & p_Nazev = "", ".", p_Zaklad & p_Nazev)).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            Return _Cil.StartsWith(_Zaklad, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True once the submission is finished (Action "Ok" or an error answer) and False when
    ''' another call is needed later.
    ''' </summary>
    Public Function Response(ByRef p_PortalID As String, Optional ByVal p_Run As Boolean = False) As Boolean
        ' Called with p_PortalID before any attribute of frmMain._XMLApp is read or written in
        ' this method.
        VREP.frmMain._XMLApp.SetCurrentNode("//App/Portal/CorrelationId", "Id", p_PortalID)

        If VREP.frmMain._XMLApp.GetAttribut("Action") = "Ok" Then
            Return True
        End If
        ' The stored Time must parse as a Date or CType throws; p_Run skips the wait.
        If (p_Run = True) OrElse (CType(frmMain._XMLApp.GetAttribut("Time"), Date) < Now) Then
            Gov_Params("GovTalkMessage/Header/MessageDetails/Class", VREP.frmMain._XMLApp.GetAttribut("Class"))
            Gov_Params("GovTalkMessage/Header/MessageDetails/CorrelationID", VREP.frmMain._XMLApp.GetAttribut("Id"))
            Gov_Params("GovTalkMessage/GovTalkDetails/Keys/Key", VREP.frmMain._XMLApp.GetAttribut("ICO"))
            ' The request is kept as <Action>.xml in the submission's folder, e.g. Poll.xml.
            SaveRequest(CESTY.CESTY.CommonData & VREP.frmMain._XMLApp.GetAttribut("Class") & "\" & p_PortalID & "\" & VREP.frmMain._XMLApp.GetAttribut("Action") + ".xml")

            If frmSend.Visible Then
                frmSend.StatusLabel.Text = My.Resources.ToolKontrola
            Else
                frmMain.NotifyIcon.ShowBalloonTip(5000, My.Resources.Hlavicka, My.Resources.ToolKontrola, ToolTipIcon.Info)
            End If

            ' On a send failure the retry time is _TimeResponse plus 60 s. Gov_Send returns before
            ' updating _TimeResponse, so this uses an earlier answer's value, or the Date default
            ' (year 1) if there was none, which makes the next call send at once.
            If Gov_Send(VREP.frmMain._XMLApp.GetAttribut("URL"), IIf(frmSend.Visible, frmSend.MyRunner, frmMain.MyRunner)) = False Then
                VREP.frmMain._XMLApp.SetAttribut("Time", DateAdd(DateInterval.Second, 60, _TimeResponse).ToString)
                Return False
            End If
            ' Acknowledgement means the answer is not ready yet: wait the PollInterval and try
            ' again.
            If _Qualifier = "acknowledgement" Then
                frmMain._XMLApp.SetAttribut("Time", _TimeResponse.ToString)
                Return False
            End If
            If _Qualifier = "error" Then
                Return True
            End If
            ' A finished poll stores the answer as Ok.xml and switches to a Delete request at the
            ' ResponseEndPoint URL; returning False makes the next call send it. Any other action
            ' is taken as that delete: its answer is stored and the submission is marked Ok.
            If VREP.frmMain._XMLApp.GetAttribut("Action") = "Poll" Then
                _XMLResult.Save(CESTY.CESTY.CommonData & frmMain._XMLApp.GetAttribut("Class") & "\" & p_PortalID & "\Ok.xml")
                frmMain._XMLApp.SetAttribut("Action", "Delete")
                frmMain._XMLApp.SetAttribut("URL", _ResponseURL)
                Return False
            Else
                _XMLResult.Save(CESTY.CESTY.CommonData & VREP.frmMain._XMLApp.GetAttribut("Class") & "\" & p_PortalID & "\Delete_Response.Xml")
                VREP.frmMain._XMLApp.SetAttribut("Action", "Ok")
                Return True
            End If
        End If
        ' Not due yet; nothing is sent.
        Return False
    End Function
End Class


''' <summary>
''' A failed constructor sets _CSSZEnvelope to Nothing, so callers can test it before using the
''' object.
''' </summary>
Public Class CSSZ_VREP
    Public _ICO As String
    Public _InData As String
    Public _Job As String
    Public _OutData As String
    Public _Podpis As String
    Public _CSSZEnvelope As New Xml.XmlDocument
    Private g_NameSpace As Xml.XmlNamespaceManager
    Private g_Podpis As X509Certificate2
    Private g_Sifra As X509Certificate2

    ''' <summary>
    ''' Input that does not parse is reported in a message box.
    ''' </summary>
    Public Sub New(ByRef p_CSSZEnvelope As String, ByVal p_InXML As String, Optional ByRef p_Podpis As X509Certificate2 = Nothing, Optional ByRef p_Sifra As X509Certificate2 = Nothing)
        Dim _InXML As New Xml.XmlDocument
        Try
            _InXML.LoadXml(p_InXML)
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.Resources.Hlavicka + " -  chybný formát souboru", MessageBoxButtons.OK, MessageBoxIcon.Error)
            _CSSZEnvelope = Nothing
            Return
        End Try

        Dim _NameSpace As New Xml.XmlNamespaceManager(_InXML.NameTable)
        _Job = _InXML.DocumentElement.Name
        ' A root named plainly "PodaniHPN" skips the namespace and identifier lookup. Without a
        ' default xmlns only "ns0" is registered, and reading xmlns:ns0 throws outside the Try if
        ' it is also absent. In that case the "cssz" paths below fail and are caught, so only the
        ' ns0 branch works.
        If _Job <> "PodaniHPN" Then
            If IsNothing(_InXML.DocumentElement.Attributes("xmlns")) Then
                _NameSpace.AddNamespace("ns0", _InXML.DocumentElement.Attributes("xmlns:ns0").Value)
            Else
                _NameSpace.AddNamespace("cssz", _InXML.DocumentElement.Attributes("xmlns").Value)
            End If
            _Job = _InXML.DocumentElement.Name
            Try
                ' A root that matches no branch leaves _ICO Nothing and construction goes on.
                If _Job = "RELDP" Then
                    _ICO = _InXML.SelectSingleNode("cssz:RELDP/cssz:eldp09/cssz:comp", _NameSpace).Attributes("vs").Value
                ElseIf _Job = "NEMPRI" Then
                    _ICO = _InXML.SelectSingleNode("cssz:NEMPRI/cssz:datovaVeta/cssz:zamestnani/cssz:VSZamestnavatel", _NameSpace).InnerText
                ElseIf _Job = "ONZ" Then
                    _ICO = _InXML.SelectSingleNode("cssz:ONZ/cssz:employee/cssz:comp", _NameSpace).Attributes("vs").Value
                ElseIf _Job = "pvpoj" Then
                    _ICO = _InXML.SelectSingleNode("cssz:pvpoj/cssz:prehled/cssz:zamestnavatel/cssz:vs", _NameSpace).InnerText
                ElseIf _Job = "ns0:PodaniHPN" Then
                    _Job = "PodaniHPN"
                    _ICO = _InXML.SelectSingleNode("ns0:PodaniHPN/ns0:FormulareHPN/ns0:FormularHPN/ns0:CisloHPN/ns0:ECN/ns0:ICPE", _NameSpace).InnerText
                End If
            Catch ex As Exception
                ' A missing node or attribute throws here and makes the whole object unusable.
                _CSSZEnvelope = Nothing
                Return
            End Try
        End If
        g_Podpis = p_Podpis
        g_Sifra = p_Sifra
        _InData = p_InXML
        ' The envelope template must carry a default xmlns attribute.
        _CSSZEnvelope.LoadXml(p_CSSZEnvelope)
        g_NameSpace = New Xml.XmlNamespaceManager(_CSSZEnvelope.NameTable)
        g_NameSpace.AddNamespace("cssz", _CSSZEnvelope.DocumentElement.Attributes("xmlns").Value)
        ' The UTF-8 bytes are gzipped, encrypted to g_Sifra and base64-encoded into Body, while
        ' the signature is computed over the uncompressed bytes. Without a signing certificate,
        ' Body and Signature stay as in the template.
        If Not p_Podpis Is Nothing Then
            Dim _Encoding As New System.Text.UTF8Encoding
            Dim _Bytes() As Byte = _Encoding.GetBytes(p_InXML)
            Dim _Zabalena() As Byte = PAKUJ(_Bytes)
            Dim _Zasifrovana() As Byte = SIFRUJ_PORTAL_CSSZ(g_Sifra, _Zabalena)
            _OutData = Convert.ToBase64String(_Zasifrovana)
            _Podpis = PODPIS_PORTAL_CSSZ(g_Podpis, _Bytes)
            CSSZ_Params("Message/Header/Signature", _Podpis)
            CSSZ_Params("Message/Body", _OutData)
        End If
    End Sub

    Public Sub CSSZ_Params(ByVal p_Xpath As String, ByVal p_Value As String)
        ' Same prefixing as in clsGov, with "cssz:" on every path step; a missing node throws.
        _CSSZEnvelope.SelectSingleNode("cssz:" & p_Xpath.Replace("/", "/cssz:"), g_NameSpace).InnerText = p_Value
    End Sub

    Public Function CSSZ_ParamsGet(ByVal p_Xpath As String) As String
        Return _CSSZEnvelope.SelectSingleNode("cssz:" & p_Xpath.Replace("/", "/cssz:"), g_NameSpace).InnerText
    End Function

    Public Function CSSZ_AttributesGet(ByVal p_Xpath As String, ByVal p_Attribut As String) As String
        Return _CSSZEnvelope.SelectSingleNode("cssz:" & p_Xpath.Replace("/", "/cssz:"), g_NameSpace).Attributes(p_Attribut).Value
    End Function

    Public Sub CSSZ_Attribute(ByVal p_Xpath As String, ByVal p_Attribute As String, ByVal p_Value As String)
        _CSSZEnvelope.SelectSingleNode("cssz:" & p_Xpath.Replace("/", "/cssz:"), g_NameSpace).Attributes(p_Attribute).Value = p_Value
    End Sub

    Public Function CSSZ_Get_Elements(ByVal p_Xpath As String) As Xml.XmlElement
        ' Returns Nothing when the node is missing.
        Return _CSSZEnvelope.SelectSingleNode("cssz:" & p_Xpath.Replace("/", "/cssz:"), g_NameSpace)
    End Function

    Public Function PAKUJ(ByRef p_In() As Byte) As Byte()
        Using _Out As New MemoryStream
            Using _Pakovani As New System.IO.Compression.GZipStream(_Out, System.IO.Compression.CompressionMode.Compress)
                _Pakovani.Write(p_In, 0, p_In.Length)
                ' Closing the gzip stream writes its footer before ToArray. It also closes the
                ' MemoryStream, whose ToArray still works after close.
                _Pakovani.Close()
            End Using
            Return _Out.ToArray()
        End Using
    End Function

    Public Function SIFRUJ_PORTAL_CSSZ(ByVal p_Certifikaty As System.Security.Cryptography.X509Certificates.X509Certificate2, ByRef p_SifrovanaData() As Byte) As Byte()
        Dim _PKCSContent As New System.Security.Cryptography.Pkcs.ContentInfo(p_SifrovanaData)
        ' EnvelopedCms with a single recipient; Encode returns the encoded envelope bytes.
        Dim _Zasifrovano As New System.Security.Cryptography.Pkcs.EnvelopedCms(_PKCSContent)
        Dim _Prijemce As New System.Security.Cryptography.Pkcs.CmsRecipient(p_Certifikaty)
        _Zasifrovano.Encrypt(_Prijemce)
        Return _Zasifrovano.Encode()
    End Function

    Public Function PODPIS_PORTAL_CSSZ(ByVal p_Certifikaty As System.Security.Cryptography.X509Certificates.X509Certificate2, ByRef p_PodepisovanaData() As Byte) As String
        Dim _PKCSContent As New System.Security.Cryptography.Pkcs.ContentInfo(p_PodepisovanaData)
        ' With detached=True the signature does not contain the data, so the receiver must match
        ' it against the uncompressed input. silent=False lets the key provider prompt, e.g. for a
        ' PIN.
        Dim _Podpisano As New System.Security.Cryptography.Pkcs.SignedCms(_PKCSContent, True)
        Dim _Podepisovatel As New System.Security.Cryptography.Pkcs.CmsSigner(p_Certifikaty)
        _Podpisano.ComputeSignature(_Podepisovatel, False)
        Return Convert.ToBase64String(_Podpisano.Encode())
    End Function
End Class
