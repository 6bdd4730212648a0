Imports System.IO
Imports System.Resources
Imports System.Text

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Rules that the sending jobs rest on, run through the program's own classes and resources.
''' </summary>
Public Class RulesTests

    ''' <summary>
    ''' Reads the program's own resources from frmMain's assembly, so the tests use the same message
    ''' templates as the program.
    ''' </summary>
    Private Shared ReadOnly g_Resources As New ResourceManager("VREP.Resources", GetType(VREP.frmMain).Assembly)

    Private Shared Function TempFile(p_Lines() As String, p_Encoding As Encoding) As String
        ' GetTempFileName creates the file, and WriteAllLines overwrites it; nothing deletes it
        ' afterwards.
        Dim cFILE As String = Path.GetTempFileName()
        File.WriteAllLines(cFILE, p_Lines, p_Encoding)
        Return cFILE
    End Function

    ''' <summary>Fixed-width record built from its fields, each padded to its width.</summary>
    Private Shared Function Veta(p_Fields() As String, p_Widths() As Integer) As String
        Dim cVETA As String = ""
        For I As Integer = 0 To p_Widths.Length - 1
            ' Each field is padded to its width, and missing fields become blanks; PadRight never
            ' truncates, so a longer field would push the next ones along. Example:
            ' Veta({"D","000001"},{1,6,2}) gives "D000001" plus 2 spaces.
            cVETA &= If(I < p_Fields.Length, p_Fields(I), "").PadRight(p_Widths(I))
        Next
        Return cVETA
    End Function

    <Fact>
    Public Sub XMLSetings_keeps_nodes_and_attributes_in_the_setting()
        Dim oXML As New VREP.XMLSetings("cXMLApp", {"MoonDirs", "Portal"})
        ' Both sections are emptied first, so that the first MoonDir and the count below are
        ' known.
        oXML.DeleteSubNodes("App/MoonDirs")
        oXML.DeleteSubNodes("App/Portal")
        oXML.Add("App/MoonDirs", "MoonDir", "/data/mzdy")
        oXML.AddAttributes("App/Portal", "CorrelationId", {{"Id", "A1"}, {"Action", "Poll"}})
        oXML.AddAttributes("App/Portal", "CorrelationId", {{"Id", "B2"}, {"Action", "Poll"}})
        ' Selects the CorrelationId whose Id is B2; SetAttribut then changes only that node,
        ' leaving A1 as "Poll".
        oXML.SetCurrentNode("App/Portal/CorrelationId", "Id", "B2")
        oXML.SetAttribut("Action", "Delete")

        ' A second instance over the same setting shows that the changes were stored, not only
        ' kept in oXML.
        Dim oAgain As New VREP.XMLSetings("cXMLApp", {"MoonDirs", "Portal"})
        Assert.Equal("/data/mzdy", oAgain.Nodes("App/MoonDirs/MoonDir")(0).InnerText)
        oAgain.SetCurrentNode("App/Portal/CorrelationId", "Id", "A1")
        Assert.Equal("Poll", oAgain.GetAttribut("Action"))
        oAgain.SetCurrentNode("App/Portal/CorrelationId", "Id", "B2")
        Assert.Equal("Delete", oAgain.GetAttribut("Action"))

        oAgain.Delete("//App/Portal/CorrelationId", "Id", "B2")
        ' After the current node is deleted, GetAttribut is expected to return Nothing.
        Assert.Null(oAgain.GetAttribut("Action"))
        ' A fresh instance counts the single A1 node that is left.
        Assert.Equal(1L, New VREP.XMLSetings("cXMLApp", {"Portal"}).Count("App/Portal"))
    End Sub

    <Fact>
    Public Sub DAVKA_reads_the_periods_and_headers_of_an_FDAVKA_batch()
        ' The aV widths sum to 168 and the aD widths to 48, the same lengths as the V and D
        ' records sent in PortalTests.
        Dim aV() As Integer = {1, 10, 8, 8, 2, 4, 18, 16, 18, 6, 2, 2, 73}
        Dim aD() As Integer = {1, 6, 2, 4, 1, 16, 18}
        Dim cFILE As String = TempFile({
            Veta({"F", "0001"}, {1, 4, 8, 8, 2, 3, 4, 2, 2, 4, 10, 6, 10, 1, 4}),
            Veta({"V", "1", "31032011", "15042011", "03", "2011"}, aV),
            Veta({"D", "000001", "03", "2011"}, aD),
            Veta({"V", "2", "28022011", "15032011", "02", "2011"}, aV),
            Veta({"D", "999901", "02", "2011"}, aD),
            Veta({"Z", "1"}, {1, 10, 8, 8, 2, 4, 18, 2, 1, 1, 2, 71})}, Encoding.GetEncoding(852))

        Dim oDAVKA As New VREP._DAVKA(cFILE, True)

        ' The period is expected to run from the first day of the earlier V record's month to the
        ' last day of the later one's, whatever order the records come in.
        Assert.Equal("20110201", oDAVKA.cOBDOBIod)
        Assert.Equal("20110331", oDAVKA.cOBDOBIdo)
        Assert.Equal(1, oDAVKA.nPocD_VET)
        ' VREP__DAVKA splits the second line, a V record, into 13 fields, one per aV width.
        Assert.Equal(13, oDAVKA.VETY(1).Length)
    End Sub

    <Fact>
    Public Sub DAVKA_reads_a_VREP_batch_by_the_type_of_its_D_records()
        ' A zero width yields an empty field, so aD and aDLong give the same number of fields but
        ' lines of different lengths.
        Dim aD() As Integer = {1, 1, 2, 8, 4, 4, 2, 6, 3, 11, 18, 1, 0, 0, 1}
        Dim aDLong() As Integer = {1, 1, 2, 8, 4, 4, 2, 6, 3, 11, 18, 1, 13, 13, 1}
        Dim cFILE As String = TempFile({
            Veta({"D", "1", "98", "", "", "", "", "000001"}, aD),
            Veta({"V", "12345678"}, {1, 8, 5, 1, 3, 5, 5, 1}),
            Veta({"D", "1", "05", "", "", "", "", "000002"}, aDLong),
            Veta({"V", "12345678"}, {1, 8, 10, 5, 5, 1}),
            "X"}, Encoding.GetEncoding(852))

        Dim oDAVKA As New VREP._DAVKA(cFILE, False)

        ' The third field of a D record is its type, looked up by the six-digit field; an unknown
        ' number gives "".
        Assert.Equal("98", oDAVKA.GetDVetaTyp("000001"))
        Assert.Equal("05", oDAVKA.GetDVetaTyp("000002"))
        Assert.Equal("", oDAVKA.GetDVetaTyp("999999"))
        ' The V record after the type-98 D splits into 8 fields and the one after the type-05 D
        ' into 6, so a V record's layout follows the D record before it.
        Assert.Equal(8, oDAVKA.VETY(1).Length)
        Assert.Equal(6, oDAVKA.VETY(3).Length)
        Assert.Equal(15, oDAVKA.VETY(2).Length)
    End Sub

    Private Shared Function ReldpFile(p_Comp As String) As String
        Return TempFile({"<?xml version=""1.0"" encoding=""utf-8""?>",
                         "<RELDP xmlns=""http://schemas.cssz.cz/RELDP"" version=""1"">",
                         "  <eldp09>",
                         "    " & p_Comp,
                         "  </eldp09>",
                         "</RELDP>"}, New UTF8Encoding(False))
    End Function

    <Fact>
    Public Sub XMLPelvoVex_checks_a_form_against_the_schema_of_its_kind()
        Dim oSET As New ResourceManager("VREP.resRELDP", GetType(VREP.frmMain).Assembly)
        ' Two lookups: Main_XSD gives the name of the resource, and that resource holds the schema
        ' text.
        Dim cXSD As String = oSET.GetString(oSET.GetString("Main_XSD"))

        Dim oGOOD As New VREP.XMLPelvoVex(ReldpFile("<comp vs=""1234567890"" />"), cXSD, Nothing)
        Assert.True(oGOOD._ResultOk)

        Dim oBAD As New VREP.XMLPelvoVex(ReldpFile("<comp nm=""Firma"" />"), cXSD, Nothing)
        ' A comp with nm but no vs fails; the plain-text errors quote the line, mark it with "^"
        ' and start with "Chyba : ", and the HTML errors name vs.
        Assert.False(oBAD._ResultOk)
        Assert.Contains("<comp nm=""Firma"" />", oBAD._Errors)
        Assert.Contains("^", oBAD._Errors)
        Assert.Contains("Chyba : ", oBAD._Errors)
        Assert.Contains("vs", oBAD._ErrorsHTML)

        ' A value that a message quotes is text in the page, not markup: here a number that is none.
        Dim oMARKUP As New VREP.XMLPelvoVex(ReldpFile("<comp vs=""&lt;b&gt;1"" />"), cXSD.Replace("xs:string", "xs:int"), Nothing)
        Assert.False(oMARKUP._ResultOk)
        Assert.DoesNotContain("<b>", oMARKUP._ErrorsHTML)
    End Sub

    <Fact>
    Public Sub CSSZ_VREP_takes_the_kind_and_ICO_of_a_form()
        Dim oRELDP As New VREP.CSSZ_VREP(g_Resources.GetString("CSSZ_Message"), File.ReadAllText(ReldpFile("<comp vs=""1234567890"" />")))
        ' The job is taken from the root element's local name and the ICO from the vs attribute of
        ' comp.
        Assert.Equal("RELDP", oRELDP._Job)
        Assert.Equal("1234567890", oRELDP._ICO)

        Dim oHPN As New VREP.CSSZ_VREP(g_Resources.GetString("CSSZ_Message"),
            "<ns0:PodaniHPN xmlns:ns0=""http://schemas.cssz.cz/PodaniHPN""><ns0:FormulareHPN><ns0:FormularHPN><ns0:CisloHPN><ns0:ECN><ns0:ICPE>87654321</ns0:ICPE></ns0:ECN></ns0:CisloHPN></ns0:FormularHPN></ns0:FormulareHPN></ns0:PodaniHPN>")
        ' For the prefixed HPN form, the prefix is dropped from the job name and the ICO comes
        ' from ICPE.
        Assert.Equal("PodaniHPN", oHPN._Job)
        Assert.Equal("87654321", oHPN._ICO)

        oHPN.CSSZ_Attribute("Message", "eType", "HPN")
        ' The attribute is expected on the envelope's root element, so Message is that root.
        Assert.Equal("HPN", oHPN._CSSZEnvelope.DocumentElement.GetAttribute("eType"))
    End Sub

    <Fact>
    Public Sub Crypt_gives_back_exactly_the_login_it_encrypted()
        Dim oCRYPT As New ISDS.Crypt("0f8fad5b-d9cb-469f-a165-70867728950e", "CRYPT_KEY_PLACEHOLDER")
        ' The login mixes "|" and the non-ASCII "ř", so the round trip also has to keep the
        ' characters intact.
        Dim cLOGIN As String = "abc12de|Heslo123ř"

        Dim cENCRYPTED As String = oCRYPT.Encrypt(cLOGIN)

        ' The encrypted text must differ from the login, and Decrypt must give it back unchanged.
        Assert.NotEqual(cLOGIN, cENCRYPTED)
        Assert.Equal(cLOGIN, oCRYPT.Decrypt(cENCRYPTED))
    End Sub

End Class
