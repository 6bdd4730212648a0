Imports System.IO
Imports System.Reflection

''' <summary>
''' The update: the program itself against the vendor's stand-in, which tests/run.sh starts offering
''' the program built as version 1.0.0.1 (bin/update), and the updater resuming an interrupted run.
''' Both run as programs of their own, in a folder of the test's.
''' </summary>
Public Class UpdateTests
    Private Shared ReadOnly g_Bin As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(UpdateTests).Assembly.Location), "../../../../bin"))

    Private Shared Function Start(p_Exe As String, Optional p_Args As String = "") As Process
        ' Its output goes nowhere, so that no program it starts holds the test run's output open.
        Return Process.Start(New ProcessStartInfo("sh", "-c 'exec mono """ & p_Exe & """ " & p_Args & " >/dev/null 2>&1'") With {.UseShellExecute = False})
    End Function

    ''' <summary>Waits until p_Done, then tells whether a program of the folder still runs, and ends it.</summary>
    Private Shared Function WaitFor(p_Done As Func(Of Boolean), p_Dir As String) As Boolean
        Try
            Dim dEnd As Date = Now.AddSeconds(90)
            While Not p_Done() AndAlso Now < dEnd
                Threading.Thread.Sleep(500)
            End While
            Threading.Thread.Sleep(3000)
            Dim oRunning As Process = Process.Start("pgrep", "-f " & p_Dir & "/Vrep.exe")
            oRunning.WaitForExit()
            Return oRunning.ExitCode = 0
        Finally
            Process.Start("pkill", "-f " & p_Dir).WaitForExit()
        End Try
    End Function

    <Fact>
    Public Sub Newer_version_is_installed_and_the_program_starts_again()
        Dim cDir As String = Folders.NewFolder()
        For Each cFile In Directory.GetFiles(g_Bin)
            File.Copy(cFile, Path.Combine(cDir, Path.GetFileName(cFile)))
        Next
        Dim cExe As String = Path.Combine(cDir, "Vrep.exe")
        Dim oFirst As Process = Start(cExe)
        Assert.True(WaitFor(Function()
                                ' A program that staged the update and ended before it could start
                                ' the updater leaves that to its next start.
                                If oFirst.HasExited AndAlso File.Exists(Path.Combine(cDir, "Install.XML")) AndAlso File.Exists(Path.Combine(cDir, "PelvoVexInstall.exe")) AndAlso
                                   Not Directory.Exists(Path.Combine(cDir, "previous")) Then oFirst = Start(cExe)
                                Return AssemblyName.GetAssemblyName(cExe).Version.ToString() = "1.0.0.1" AndAlso Not File.Exists(Path.Combine(cDir, "Install.XML"))
                            End Function, cDir), "the program started again")

        Assert.Equal("1.0.0.1", AssemblyName.GetAssemblyName(cExe).Version.ToString())
        Assert.Equal("1.0.0.0", AssemblyName.GetAssemblyName(Path.Combine(cDir, "previous", "1.0.0.0", "Vrep.exe")).Version.ToString())
        Assert.Equal("1.0.0.1", AssemblyName.GetAssemblyName(Path.Combine(cDir, "ISDS.dll")).Version.ToString())
        ' The update was fetched through TLS only, as the stand-ins' log shows.
        Dim cLog As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), ".local/share/vrep-stubs/stubs-" & Environment.GetEnvironmentVariable("STUB_PORT") & ".log")
        Using oLog As New StreamReader(New FileStream(cLog, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Dim cSeen As String = oLog.ReadToEnd()
            Assert.Contains("GET https://www.vendor.example/download/", cSeen)
            Assert.DoesNotContain("GET http://www.vendor.example/download/", cSeen)
        End Using
    End Sub

    <Fact>
    Public Sub Common_data_is_one_folder_for_every_version()
        ' A newer version polls and lists what an earlier one sent: the version folder is left out.
        Assert.Equal(Path.GetDirectoryName(Windows.Forms.Application.CommonAppDataPath) & "\", VREP.CESTY.CommonData)
    End Sub

    <Theory>
    <InlineData("None", True, False)>
    <InlineData("Copy", False, False)>
    <InlineData("Deleted", False, True)>
    Public Sub Updater_resumes_after_the_phases_already_done(p_Status As String, p_Archived As Boolean, p_Kept As Boolean)
        Dim cDir As String = Folders.NewFolder()
        Directory.CreateDirectory(Path.Combine(cDir, "install"))
        ' A small program stands for the old and the new Vrep.exe, which the updater starts again.
        File.Copy(Path.Combine(g_Bin, "example", "IsdsExample.exe"), Path.Combine(cDir, "Vrep.exe"))
        File.Copy(Path.Combine(g_Bin, "example", "IsdsExample.exe"), Path.Combine(cDir, "install", "Vrep.exe"))
        File.Copy(Path.Combine(g_Bin, "PelvoVexInstall", "PelvoVexInstall.exe"), Path.Combine(cDir, "PelvoVexInstall.exe"))
        File.WriteAllText(Path.Combine(cDir, "a.txt"), "old")
        File.WriteAllText(Path.Combine(cDir, "b.txt"), "old")
        File.WriteAllText(Path.Combine(cDir, "install", "a.txt"), "new")
        File.WriteAllText(Path.Combine(cDir, "Install.XML"), "<Instalation Name=""VREP"" Version=""1.0.0.1""><Files><OtherFile>a.txt</OtherFile><OtherFile>b.txt</OtherFile></Files>" &
                                                             "<OperationCompleted>" & p_Status & "</OperationCompleted></Instalation>")

        Start(Path.Combine(cDir, "PelvoVexInstall.exe"), Path.Combine(cDir, "Vrep.exe") & ",Install.XML")
        WaitFor(Function() Not File.Exists(Path.Combine(cDir, "Install.XML")), cDir)

        Assert.False(File.Exists(Path.Combine(cDir, "Install.XML")))
        Assert.Equal("new", File.ReadAllText(Path.Combine(cDir, "a.txt")))
        Assert.False(File.Exists(Path.Combine(cDir, "install", "a.txt")))
        Assert.Equal(p_Archived, File.Exists(Path.Combine(cDir, "previous", "1.0.0.0", "a.txt")))
        Assert.Equal(p_Kept, File.Exists(Path.Combine(cDir, "b.txt")))
    End Sub

End Class
