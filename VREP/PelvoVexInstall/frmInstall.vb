''' <summary>
''' Replaces an installed program with a new version in resumable stages, driven by an XML manifest
''' named on the command line. Instaluj reads the executable path and the manifest name. It archives
''' the current files to a folder named after the executable's file version, deletes them, and
''' copies replacements from the install subfolder. It then cleans up and starts Vrep.exe. After
''' each stage the manifest's OperationCompleted element is rewritten and saved, so a rerun skips
''' stages already recorded, while Prubeh logs progress to txtINFO and pumps messages so the window
''' repaints during the synchronous work.
''' </summary>
Public Class frmInstall

    Dim lcInstallName As String
    Dim lcCurrentVersion As String


    ''' <summary>
    ''' Copies a file into the archive folder, overwriting an earlier copy there; a file that does
    ''' not exist is skipped without error.
    ''' </summary>
    Private Sub Archivuj(pcFILE As String, pcKAM As String)
        If IO.File.Exists(pcFILE) Then
            Prubeh(" - " & IO.Path.GetFileName(pcFILE))
            IO.File.Copy(pcFILE, pcKAM & "/" & IO.Path.GetFileName(pcFILE), True)
            Prubeh()
        End If

    End Sub


    ''' <summary>
    ''' Deletes one file of the previous version if present; a missing file is skipped.
    ''' </summary>
    Private Sub Smaz(pcFILE As String)
        If IO.File.Exists(pcFILE) Then
            Prubeh(" - " & IO.Path.GetFileName(pcFILE))
            IO.File.Delete(pcFILE)
            Prubeh()
        End If
    End Sub

    ''' <summary>
    ''' Takes the target path of an installed file and copies its replacement from the install
    ''' subfolder beside it, for example C:\App\x.dll from C:\App\install\x.dll; when no replacement
    ''' exists the target is left unchanged.
    ''' </summary>
    Private Sub Nahraj(pcFILE As String)

        Dim lcDirectory As String = IO.Path.GetDirectoryName(pcFILE) & "\install\"
        Dim lcFILE As String = IO.Path.GetFileName(pcFILE)


        If IO.File.Exists(lcDirectory & lcFILE) Then
            Prubeh(" - " & lcFILE)
            IO.File.Copy(lcDirectory & lcFILE, pcFILE, True)
            Prubeh()
        End If

    End Sub

    ''' <summary>
    ''' Removes a staged copy from the install subfolder during cleanup; absent files are skipped.
    ''' </summary>
    Private Sub WorkFiles(pcFILE As String)
        If IO.File.Exists(pcFILE) Then
            Prubeh(" - " & IO.Path.GetFileName(pcFILE))
            IO.File.Delete(pcFILE)
            Prubeh()
        End If
    End Sub

    Private Sub Instaluj()

        Dim XD As New Xml.XmlDocument
        XD.XmlResolver = Nothing

        Dim lcEXEPath As String
        Dim lcXMLPath As String
        ' The command line is expected as "exe path,manifest name", with the manifest resolved in
        ' the executable's directory; without a comma lcList(1) does not exist.
        Dim lcList() As String = Command.Split(",")

        lcEXEPath = lcList(0)
        lcXMLPath = IO.Path.GetDirectoryName(lcList(0)) & "\" & lcList(1)

        'verze programu
        Dim lcVersion As String = Diagnostics.FileVersionInfo.GetVersionInfo(lcEXEPath).FileVersion

        XD.LoadXml(IO.File.ReadAllText(lcXMLPath))

        ' The stored stage name is parsed back into leStatus; each later block runs only while
        ' this value is below its own stage, so the order of those enum values decides which
        ' stages a rerun repeats.
        Dim lnStav As leStatus = [Enum].Parse(GetType(leStatus), XD.SelectSingleNode("Instalation/OperationCompleted").InnerText)


        'záhlaví
        Me.Text = "Instaluji " & XD.SelectSingleNode("Instalation").Attributes("Name").Value & " verze " & XD.SelectSingleNode("Instalation").Attributes("Version").Value

        'adresář pro kopírování aktuální verze
        Prubeh("Vytvářím adresář pro kopii stávající verse")
        ' The version is read from the executable before it is replaced, so the archive folder is
        ' named after the version whose files it holds.
        Dim lcPROJ_PrevDir As String = IO.Path.GetDirectoryName(lcEXEPath) & "\previous\" & lcVersion
        Application.DoEvents()
        If Not System.IO.Directory.Exists(lcPROJ_PrevDir) Then
            System.IO.Directory.CreateDirectory(lcPROJ_PrevDir)
        End If
        Prubeh()

        'program by měl bý ukončen, ale pro jistotu
        Prubeh("Ukončení běžících verzí programu")
        Dim P_running() As Diagnostics.Process = Diagnostics.Process.GetProcesses()
        For Each Process As Diagnostics.Process In P_running
            Try
                ' MainModule throws for processes this helper cannot inspect, and the empty Catch
                ' skips them.
                ' Kill only asks for the end: the program is waited for, so that its file is free.
                If Process.MainModule.FileName = lcEXEPath Then
                    Process.Kill()
                    Process.WaitForExit()
                End If
            Catch ex As Exception

            End Try
        Next
        Prubeh()


        '
        'kopie předcházející verze
        '
        If lnStav < leStatus.Copy Then

            ' Archive stage: the executable and every OtherFile entry are copied to the version
            ' folder before anything is deleted.
            Prubeh("Kopie předcházejíce verze" & Environment.NewLine)

            'samotný program
            Archivuj(lcEXEPath, lcPROJ_PrevDir)

            For Each lcItem As Xml.XmlNode In XD.SelectNodes("Instalation/Files/OtherFile")
                Archivuj(IO.Path.GetDirectoryName(lcEXEPath) & "\" & lcItem.InnerText, lcPROJ_PrevDir)
            Next

            'nalastavení stavu
            XD.SelectSingleNode("Instalation/OperationCompleted").InnerText = leStatus.Copy.ToString
            ' Persisting the stage right away lets a rerun resume after it instead of repeating
            ' it.
            XD.Save(lcXMLPath)

        End If

        '
        'mazání předcházející verze
        '
        If lnStav < leStatus.Deleted Then

            Prubeh("Mazání předcházející verze" & Environment.NewLine)

            For Each lcItem As Xml.XmlNode In XD.SelectNodes("Instalation/Files/OtherFile")
                ' Only OtherFile entries are deleted; the executable stays in place and is
                ' overwritten by Nahraj in the next stage.
                Smaz(IO.Path.GetDirectoryName(lcEXEPath) & "\" & lcItem.InnerText)
            Next

            'nalastavení stavu
            XD.SelectSingleNode("Instalation/OperationCompleted").InnerText = leStatus.Deleted.ToString
            XD.Save(lcXMLPath)

        End If


        '
        'kopie aktuální verze
        '
        If lnStav < leStatus.Instaled Then

            Prubeh("Instalace aktuální verze" & Environment.NewLine)

            ' Each OtherFile entry and then the executable are copied from the install subfolder
            ' over the current files.
            For Each lcItem As Xml.XmlNode In XD.SelectNodes("Instalation/Files/OtherFile")
                Nahraj(IO.Path.GetDirectoryName(lcEXEPath) & "\" & lcItem.InnerText)
            Next

            'plus akt. program
            Nahraj(lcEXEPath)

            'nalastavení stavu
            XD.SelectSingleNode("Instalation/OperationCompleted").InnerText = leStatus.Instaled.ToString
            XD.Save(lcXMLPath)

        End If

        '
        'uklizení - mazání konfiguráku
        '
        Prubeh("Mazání instalačních souborů" & Environment.NewLine)

        For Each lcItem As Xml.XmlNode In XD.SelectNodes("Instalation/Files/OtherFile")
            ' Cleanup runs on every start, whatever stage was recorded, and removes the staged
            ' copies from the install subfolder.
            WorkFiles(IO.Path.GetDirectoryName(lcEXEPath) & "\install\" & lcItem.InnerText)
        Next

        ' Deleting the manifest ends the resumable state; a later start with the same command line
        ' finds no manifest to read.
        IO.File.Delete(lcXMLPath)

        ' Clears any selection and puts the caret at the start of the log text.
        txtINFO.Select(0, 0)

        ' Vrep.exe is started from the installer's own directory, not from the directory of the
        ' executable named on the command line.
        Diagnostics.Process.Start(IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), "Vrep.exe"))

    End Sub

    ''' <summary>
    ''' Passing text appends it as a step caption; calling with no argument closes the current
    ''' caption with " - Ok" and a line break, so calls come in pairs around each step. DoEvents
    ''' lets the log repaint because the work runs on the UI thread.
    ''' </summary>
    Private Sub Prubeh(Optional pcDALSI As String = "")
        If pcDALSI = "" Then
            txtINFO.Text &= " - Ok" & Environment.NewLine
        Else
            txtINFO.Text &= pcDALSI
        End If
        Application.DoEvents()
    End Sub


    Private Sub Install_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The form is shown explicitly before installing, because Instaluj blocks inside Load and
        ' the window would otherwise appear only after it finishes.
        Me.Show()
        Instaluj()
    End Sub


    Private Sub Install_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Keeps the log box sized to the form with fixed margins.
        txtINFO.Width = Me.Width - 4
        txtINFO.Height = Me.Height - 34
    End Sub

End Class
