Imports System.IO

''' <summary>
''' New folders of the tests' own under the temporary folder.
''' </summary>
Public Module Folders

    ''' <summary>A new folder; with p_Sub, its new subfolder of that name (a watched folder's VREP).</summary>
    Public Function NewFolder(Optional p_Sub As String = "") As String
        Dim cDir As String = Path.Combine(Path.GetTempPath(), "vrep-" & Guid.NewGuid().ToString("N"), p_Sub)
        Directory.CreateDirectory(cDir)
        Return cDir
    End Function

End Module
