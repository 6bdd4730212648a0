' Builds folder paths for the application as strings that always end in a backslash. Temp and
' CommonData pass through lsCheckPath first, so reading either one also creates its folder.
' ExtraPath is module state that only CommonData reads, so it must be set before CommonData is
' read to get that subfolder.
Namespace CESTY
<HideModuleName()>
Module CESTY

	''' <summary>
	''' An empty value means CommonData adds no extra subfolder.
	''' </summary>
	Dim lcExtraPath As String = ""

	Friend Property ExtraPath As String
		Get
			Return lcExtraPath
		End Get
		Set(value As String)
			lcExtraPath = value
		End Set
	End Property

	'TEMP ===========================================================================
	Friend ReadOnly Property Temp As String
		Get
			' The path is system temp, then company name, then product name. The folder is created
			' on any read where it is missing.
			Return lsAddBs(lsCheckPath(System.IO.Path.Combine(System.IO.Path.GetTempPath, Application.CompanyName, Application.ProductName)))
		End Get
	End Property

	'AppPath =======================================================================
	Friend ReadOnly Property AppPath As String
		Get
			Return lsAddBs(System.IO.Path.GetDirectoryName(Application.ExecutablePath))
		End Get
	End Property

	' CommonData =====================================================================
	Friend ReadOnly Property CommonData As String
		Get
			Return lsAddBs(lsCheckPath(Application.CommonAppDataPath.Replace(IO.Path.DirectorySeparatorChar & Application.ProductVersion, "") + _
																	IIf(lcExtraPath = "", "", "\" & lcExtraPath)))
		End Get
	End Property

	' LocalData ======================================================================
	Friend ReadOnly Property LocalData As String
		Get
			' This strips the version the same way but skips lsCheckPath, so this property does
			' not create the returned folder.
			Return lsAddBs(Application.LocalUserAppDataPath.Replace("\" & Application.ProductVersion, ""))
		End Get
	End Property

	Private Function lsCheckPath(pcCesta As String) As String
		If Not System.IO.Directory.Exists(pcCesta) Then
			System.IO.Directory.CreateDirectory(pcCesta)
		End If

		Return pcCesta
	End Function

	''' <summary>
	''' A path that already ends in "\" is returned unchanged, so applying this twice adds no second
	''' separator.
	''' </summary>
	Private Function lsAddBs(pcCesta As String) As String
		If Not pcCesta.EndsWith("\") Then
			pcCesta &= "\"
		End If

		Return pcCesta
	End Function

End Module
End Namespace
