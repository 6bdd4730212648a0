Imports System.IO
Imports System.Xml
Imports System.Xml.Schema
Imports VREP.CESTY

''' =======================================================================================
''' TRIDA     : XMLPelvoVex
''' PARENT    : 
''' DATE      : 11, 15:39:00
''' POPIS     : trida, obsahujici funkce pro kontrolu XML dokumentu a jejich nasledne 
'''             zobrazeni v pripade ze nejsou validni...
''' =======================================================================================
Public Class XMLPelvoVex

	'Validation result    
	Public _ResultOk As Boolean = False
	Public _Errors As String = ""
	Public _ErrorsText As String = "Chyba : "
	Public _ErrorsHTML As String = ""

	Private aXmlLines() As String
	Private cCurLine, cErrLine As String
	Private g_IsError As Boolean

	Private oXmlReader = Nothing

	'---------------------------------------------------------
	' New ( p_XMLFile, p_XSD )
	'---------------------------------------------------------
	Public Sub New(p_XMLFile As String, p_XSD As String, Optional p_XSD2 As String = Nothing)

		Dim mCurLine As Integer = -1

		' if sablona is nothing -> no check
		_ResultOk = True
		' Without a schema nothing is checked, _ResultOk stays True and _ErrorsHTML stays empty.
		If p_XSD Is Nothing Then Exit Sub

		_Errors = "" 'TMM for errors
		_ErrorsText = "Chyba : "
		_ErrorsHTML = "<HTML><BODY>" 'TMM for html  

		' create schema collection class
		Dim xml_schema_set As XmlSchemaSet = New XmlSchemaSet()

		' add XML schemas to validate XML against to schema set 
		' (note: first parameter not used)			
		If Not IsNothing(p_XSD2) Then
			System.IO.File.WriteAllText(CESTY.Temp & "_base.xsd", p_XSD2)
			' Add reads the file at once, so the temporary file can be deleted right after; the
			' base schema is added before the main one.
			xml_schema_set.Add(Nothing, CESTY.Temp & "_base.xsd")
			System.IO.File.Delete(CESTY.Temp & "_base.xsd")
		End If
		System.IO.File.WriteAllText(CESTY.Temp & "_sablona.xsd", p_XSD)
		xml_schema_set.Add(Nothing, CESTY.Temp & "_sablona.xsd")
		System.IO.File.Delete(CESTY.Temp & "_sablona.xsd")

		' create XML reader settings class
		Dim xml_reader_settings As XmlReaderSettings = New XmlReaderSettings()

		' configure XML reader
		xml_reader_settings.ValidationType = ValidationType.Schema   ' set validation type to schema
		xml_reader_settings.IgnoreWhitespace = True                  ' ignore whitespace in XML document
		xml_reader_settings.Schemas = xml_schema_set                 ' set schema collection for validation
		AddHandler xml_reader_settings.ValidationEventHandler,
					AddressOf XmlValidateHandler            ' XmlValidateHandler procedure - handling validation errors

		' open file lines for errors
		aXmlLines = System.IO.File.ReadAllLines(p_XMLFile)

		' open XML file with validation
		oXmlReader = System.Xml.XmlReader.Create(p_XMLFile, xml_reader_settings)

		' read XML file (during reading validation handler procedure is activated ...)
		g_IsError = False

		' The validation handler runs inside Read, so an error it flags is written out in this
		' same pass, below the source line.
		' The reader is closed, and the file let go, also when a document that is not well-formed
		' stops Read.
		Try
			While oXmlReader.Read()
				' Several nodes can share a line; LineNumber is 1-based, and each line is copied only
				' once.
				If mCurLine <> oXmlReader.linenumber - 1 Then
					_Errors &= aXmlLines(oXmlReader.LineNumber - 1) & vbCrLf ' vsechny chyby
					_ErrorsHTML &= "<SAMP style=""color:#000000""><NOBR>" & _
						aXmlLines(oXmlReader.LineNumber - 1). _
							Replace("&", "&amp;"). _
							Replace("<", "&lt;"). _
							Replace(">", "&gt;"). _
							Replace(" ", "&nbsp;") & _
									 "</NOBR></SAMP><BR>"
					mCurLine = oXmlReader.LineNumber - 1
				End If

				If g_IsError Then
					g_IsError = False
					' out errors
					_Errors &= cErrLine & vbCrLf & _
							   _ErrorsText & vbCrLf & "********************************" & vbCrLf
					_ErrorsHTML &= "<SAMP style=""color:#800000""><NOBR>" & _
							 cErrLine.Replace(" ", "&nbsp;") & "</NOBR><BR><B>" & _
							 System.Net.WebUtility.HtmlEncode(_ErrorsText) & "</B></SAMP><BR>"
					' Resets the message for the next error block.
					_ErrorsText = "Chyba : "
					cErrLine = ""
				End If
			End While
		Finally
			oXmlReader.close()
		End Try
		_ErrorsHTML &= "</BODY></HTML>"

		Try
			System.IO.File.Delete(CESTY.Temp & "_sablona.xsd")
		Catch ex As Exception
		End Try

	End Sub

	'Validation function (triggered by xmlReader.Read() function) 
	Private Sub XmlValidateHandler(sender As Object, e As ValidationEventArgs)

		' exception
		_ResultOk = False
		g_IsError = True

		' prepare strings
		' error text
		_ErrorsText &= e.Message & " "
		' error line
		If cErrLine = "" Then
			' The caret line starts as spaces as wide as the offending line.
			cErrLine = Space(aXmlLines(oXmlReader.LineNumber - 1).Length)
		End If
		' Puts a caret at the 1-based LinePosition and keeps the length, e.g. position 5 gives 4
		' spaces then ^. Further errors before the flush add more carets.
		cErrLine = Left(cErrLine, oXmlReader.LinePosition - 1) & "^" & _
				   Mid(cErrLine, oXmlReader.LinePosition + 1)
	End Sub

	Public Sub ShowErrors()

		Dim oForm As New System.Windows.Forms.Form
		oForm.Text = "Chyba ověření XML"
		Dim oWebBrowser As New WebBrowser
		oWebBrowser.DocumentText = _ErrorsHTML
		Dim oTextBox As New TextBox()
		oForm.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
		oTextBox.Text = _Errors
		oTextBox.Multiline = True
		oTextBox.WordWrap = False
		oTextBox.Location = New Point(0, 0)
		oTextBox.SelectionStart = 0
		oTextBox.SelectionLength = 0
		oTextBox.ScrollBars = ScrollBars.Both
		oForm.Controls.Add(oWebBrowser)
		oForm.ShowInTaskbar = False
		oForm.BringToFront()
		' Called once by hand so the browser fills the form before any resize.
		oFormResize(oForm, System.EventArgs.Empty)
		AddHandler oForm.Resize, AddressOf oFormResize
		oForm.ShowDialog()
		oForm.Dispose()

	End Sub

	Private Sub oFormResize(sender As Object, e As EventArgs)

		Dim oForm = DirectCast(sender, Form)
		' Controls(0) is the WebBrowser, the only control added to the form.
		oForm.Controls.Item(0).Size = oForm.DisplayRectangle.Size

	End Sub

End Class
