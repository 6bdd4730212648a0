' Example of the ISDS library: sends a file to a data box, then reads back what the service keeps.
'   IsdsExample LOGIN PASSWORD RECIPIENT_BOX FILE [test]
' With "test" it talks to the test service (ws1.czebox.cz), as the program does for test companies.
Module Program

    Sub Main(p_Args() As String)
        Dim oISDS As New ISDS.ISDS(p_Args(0), p_Args(1), p_Args.Length > 4 AndAlso p_Args(4) = "test")
        Console.WriteLine("User: " & oISDS.ISDS_Get_User())

        Dim cId As String = Nothing
        Dim cStatus As String = oISDS.ISDS_Send_Message(p_Args(2), "Example " & IO.Path.GetFileName(p_Args(3)), p_Args(3), IO.Path.GetFileName(p_Args(3)), cId)
        Console.WriteLine("Send: status " & cStatus & ", dmID " & cId)
        If cStatus <> "0000" Then Exit Sub

        Dim oSent = oISDS.ISDS_Get_SentMessage(cId)
        Console.WriteLine("Signed sent message: " & oSent.dmSignature.Length & " bytes, status " & oSent.dmStatus.dmStatusCode)

        Dim cAnswer As String = oISDS.ISDS_Get_CSSZ_Result(cId)
        Console.WriteLine("CSSZ answer: " & If(cAnswer, "(none)"))
    End Sub

End Module
