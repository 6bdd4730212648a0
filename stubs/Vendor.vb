' Stand-in for the vendor's site (www.vendor.example): the registration and verification call
' vb_prg.php, which is the program's licence check and here always refuses, and SIFRA.CER, the CSSZ
' encryption certificate that the program downloads at start (its private key stays here).
Public Module Vendor

    Public Function Handle(p_Req As Request) As Response
        Select Case p_Req.Path.ToLowerInvariant()
            Case "/vb_prg.php"
                Return New Response(200, "text/plain; charset=utf-8", "Program není registrován.")
            Case "/sifra.cer"
                Return New Response(200, "application/x-x509-ca-cert", LoadPfx("sifra.pfx").Export(Security.Cryptography.X509Certificates.X509ContentType.Cert))
        End Select
        Return New Response(404, "text/plain", "not found")
    End Function

End Module
