' Stand-in for the vendor's site (www.vendor.example): the registration and verification call
' vb_prg.php, which is the program's licence check and here always refuses; SIFRA.CER, the CSSZ
' encryption certificate that the program downloads at start (its private key stays here); and the
' program's updates: for each channel given with --update NAME=DIR, /NAME/VREP/INSTALL.XML names the
' version of the build in DIR and its files, and /NAME/VREP/__INSTALL.ZIP packs them.
Imports System.IO.Compression
Imports System.Security.Cryptography.X509Certificates

Public Module Vendor
    Private ReadOnly g_Updates As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>p_Spec is "channel=build folder".</summary>
    Public Sub AddUpdate(p_Spec As String)
        Dim aSpec() As String = p_Spec.Split(New Char() {"="c}, 2)
        g_Updates(aSpec(0)) = aSpec(1)
    End Sub

    Public Function Handle(p_Req As Request) As Response
        Select Case p_Req.Path.ToLowerInvariant()
            Case "/vb_prg.php"
                Return New Response(200, "text/plain; charset=utf-8", "Program není registrován.")
            Case "/sifra.cer"
                Return New Response(200, "application/x-x509-ca-cert", LoadPfx("sifra.pfx").Export(X509ContentType.Cert))
        End Select
        Dim aPath() As String = p_Req.Path.Trim("/"c).Split("/"c)
        If aPath.Length = 3 AndAlso g_Updates.ContainsKey(aPath(0)) AndAlso aPath(1).ToUpperInvariant() = "VREP" Then
            Dim cDir As String = g_Updates(aPath(0))
            Select Case aPath(2).ToUpperInvariant()
                Case "INSTALL.XML"
                    Return New Response(200, "text/xml; charset=utf-8", InstallXml(cDir))
                Case "__INSTALL.ZIP"
                    Return New Response(200, "application/zip", Zip(cDir))
            End Select
        End If
        Return New Response(404, "text/plain", "not found")
    End Function

    Private Function Files(p_Dir As String) As String()
        Return Array.FindAll(Directory.GetFiles(p_Dir), Function(f) Not f.EndsWith(".pdb") AndAlso Not Path.GetFileName(f).ToUpperInvariant().StartsWith("SIFRA"))
    End Function

    ''' <summary>The status file of an update: the version of the build's Vrep.exe and the files
    ''' besides it and the updater, at the phase a new update starts from.</summary>
    Private Function InstallXml(p_Dir As String) As String
        Dim cXml As String = "<?xml version=""1.0"" encoding=""utf-8""?><Instalation Name=""VREP"" Version=""" &
                             Reflection.AssemblyName.GetAssemblyName(Path.Combine(p_Dir, "Vrep.exe")).Version.ToString() & """><Files>"
        For Each cFile In Files(p_Dir)
            Dim cName As String = Path.GetFileName(cFile)
            If cName <> "Vrep.exe" AndAlso cName <> "PelvoVexInstall.exe" Then cXml &= "<OtherFile>" & Security.SecurityElement.Escape(cName) & "</OtherFile>"
        Next
        Return cXml & "</Files><OperationCompleted>None</OperationCompleted></Instalation>"
    End Function

    Private Function Zip(p_Dir As String) As Byte()
        Dim oZip As New MemoryStream
        Using oArchive As New ZipArchive(oZip, ZipArchiveMode.Create, True)
            For Each cFile In Files(p_Dir)
                oArchive.CreateEntryFromFile(cFile, Path.GetFileName(cFile))
            Next
        End Using
        Return oZip.ToArray()
    End Function

End Module
