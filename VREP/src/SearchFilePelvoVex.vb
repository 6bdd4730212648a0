' Looks for a file in the root of each ready CD-ROM or removable drive. The constructor stops at
' the first hit and sets lFind and cFullName, which otherwise stay False and empty.
Imports System.IO

Public Class SearchFilePelvoVex

	Public lFind As Boolean = False
	Public cFullName As String = ""

	Public Sub New(pcFileName As String)

		' Search in CDROM and USB
		For Each drive As DriveInfo In DriveInfo.GetDrives()
			If ((drive.DriveType = DriveType.CDRom) Or (drive.DriveType = DriveType.Removable)) AndAlso drive.IsReady AndAlso File.Exists(drive.Name & pcFileName) Then
				lFind = True
				cFullName = drive.Name & pcFileName
				Return
			End If
		Next drive

	End Sub

End Class
