Imports System.Net

''' <summary>
''' Akce, kterou MyRunner provede s adresou URL.
''' </summary>
Public Enum WebActions
    DonwLoad
    Send
End Enum

''' =======================================================================================
''' TRIDA     : MyRunner
''' POPIS     : obrazek, ktery formular ukazuje po dobu behu pozadavku na server;
'''             xSet si pozadavek pripravi, xPROVED jej provede
''' =======================================================================================
Public Class MyRunner
    Inherits PictureBox

    Public _RESULT As String
    Public _Error As String

    Private g_URL As String
    Private g_Action As WebActions
    Private g_Data As String
    Private g_ContentType As String
    Private g_Charset As String

    ''' <summary>
    ''' p_Data is the target file for DonwLoad and the posted text for Send.
    ''' </summary>
    Public Sub xSet(ByVal p_URL As String, ByVal p_Action As WebActions, ByVal p_Data As String, ByVal p_ContentType As String, ByVal p_Charset As String)
        g_URL = p_URL
        g_Action = p_Action
        g_Data = p_Data
        g_ContentType = p_ContentType
        g_Charset = p_Charset
    End Sub

    ''' <summary>
    ''' Returns True on failure, with the message in _Error; p_Silent leaves showing it to the
    ''' caller.
    ''' </summary>
    Public Function xPROVED(ByVal p_Silent As Boolean) As Boolean
        _RESULT = Nothing
        _Error = Nothing
        Visible = True
        Refresh()
        Try
            Using oWEB As New WebClient
                oWEB.Proxy = WebRequest.DefaultWebProxy
                oWEB.Encoding = System.Text.Encoding.UTF8
                If g_Action = WebActions.DonwLoad Then
                    oWEB.DownloadFile(g_URL, g_Data)
                Else
                    oWEB.Headers.Add("Content-Type", g_ContentType & IIf(g_Charset = "", "", "; charset=" & g_Charset))
                    _RESULT = oWEB.UploadString(g_URL, "POST", g_Data)
                End If
            End Using
            Return False
        Catch ex As Exception
            _Error = ex.Message
            If Not p_Silent Then
                MessageBox.Show(_Error, My.Resources.Hlavicka, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return True
        Finally
            Visible = False
        End Try
    End Function

End Class
