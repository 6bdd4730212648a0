''' =======================================================================================
''' TRIDA     : _DAVKA
''' PARENT    : 
''' DATE      : 31.juku.2011, 01:30:11
''' POPIS     : trida pro nacteni daveny VREP...pak je mozne ji zde vyuzit
''' =======================================================================================
Public Class _DAVKA

	' VETY = vety davky nacteny pres "::ParseVeta"
	Public VETY()() As String
	' OBDOBI OD ("500001")
	Public cOBDOBIod As String = "XXXXXXXX"
	' OBodbi DO ("413131")
	Public cOBDOBIdo As String = "        "
	'=== počet vět D hlavičky ===
	Public nPocD_VET As Integer = 0

	'---------------------------------------------------------
	' GetDVetaTyp ( cDAVKA )
	'---------------------------------------------------------
	Public Function GetDVetaTyp(cDAVKA As String) As String
		Dim i As Integer

		' Only D records whose field 7 equals cDAVKA count, and field 2 of the first match is
		' returned. Only D records read with lFDAVKA False have a field 7.
		For i = 0 To VETY.Length - 1
			If VETY(i)(0) = "D" AndAlso VETY(i)(7) = cDAVKA Then
				Return VETY(i)(2)
			End If
		Next i

		Return ""

	End Function

	'---------------------------------------------------------
	' New ( cFILE, lFDAVKA )
	'---------------------------------------------------------
	Public Sub New(cFILE As String, lFDAVKA As Boolean)

		Dim aRADKY() As String
		Dim cDVetaTyp As String = ""
		Dim cTyp, cOBDOBI As String
		Dim dDate As Date
		Dim nVETY As Integer

		' FDAVKA
		aRADKY = System.IO.File.ReadAllLines(cFILE, System.Text.Encoding.GetEncoding(852))

		' There is one slot per file line. In the non-FDAVKA branch, unknown types get {""}. In
		' FDAVKA mode, lines of other types are left as Nothing.
		ReDim VETY(aRADKY.Length - 1)
		For nVETY = 0 To aRADKY.Length - 1
			cTyp = Left(aRADKY(nVETY), 1)
			If lFDAVKA Then 'FDAVKA ---------------------------------------------
				If cTyp = "F" Then
					VETY(nVETY) = ParseVeta(aRADKY(nVETY), New Integer() {1, 4, 8, 8, 2, 3, 4, 2, 2, 4, 10, 6, 10, 1, 4})
				ElseIf cTyp = "V" Then
					VETY(nVETY) = ParseVeta(aRADKY(nVETY), New Integer() {1, 10, 8, 8, 2, 4, 18, 16, 18, 6, 2, 2, 73})
					' ====================================
					cOBDOBI = VETY(nVETY)(5) & VETY(nVETY)(4) & "01"
					' The period keys are fixed-width digits, so string comparison orders them.
					' The start value "XXXXXXXX" sorts above any digit and spaces sort below, so
					' the first V record replaces both.
					If cOBDOBIod > cOBDOBI Then cOBDOBIod = cOBDOBI
					If cOBDOBIdo < cOBDOBI Then cOBDOBIdo = cOBDOBI
				ElseIf cTyp = "D" Then
					VETY(nVETY) = ParseVeta(aRADKY(nVETY), New Integer() {1, 6, 2, 4, 1, 16, 18})
					'...... pocet dhlavicek kvuli zametu red bloku
					If Left(VETY(nVETY)(1), 4) <> "9999" Then nPocD_VET = nPocD_VET + 1
				ElseIf cTyp = "Z" Then
					VETY(nVETY) = ParseVeta(aRADKY(nVETY), New Integer() {1, 10, 8, 8, 2, 4, 18, 2, 1, 1, 2, 71})
				End If
			Else 'VREP (FDAVKA = .F.) -------------------------------------------
				If cTyp = "D" Then
					' The widths add up to 62, with fields 12 and 13 empty. The other layout fills
					' them with 13 characters each, so it needs 88 characters.
					If aRADKY(nVETY).Length = 62 Then
						VETY(nVETY) = ParseVeta(aRADKY(nVETY), New Integer() {1, 1, 2, 8, 4, 4, 2, 6, 3, 11, 18, 1, 0, 0, 1})
					Else
						VETY(nVETY) = ParseVeta(aRADKY(nVETY), New Integer() {1, 1, 2, 8, 4, 4, 2, 6, 3, 11, 18, 1, 13, 13, 1})
					End If
					' Each later V line is parsed by the type of the most recent D line.
					cDVetaTyp = VETY(nVETY)(2)
				ElseIf cTyp = "A" Then
					VETY(nVETY) = ParseVeta(aRADKY(nVETY), New Integer() {1, 7, 1, 1, 3, 3, 1, 8, 6, 3, 10, 5, 1, 8, 7, 10, 10, 7, 1})
				ElseIf cTyp = "E" Then
					VETY(nVETY) = ParseVeta(aRADKY(nVETY), New Integer() {1, 7, 1, 1, 3, 3, 1, 8, 6, 3, 10, 5, 1, 8, 7, 8, 10, 7, 3, 6, 1})
				ElseIf cTyp = "H" Then
					VETY(nVETY) = ParseVeta(aRADKY(nVETY), New Integer() {1, 3, 8, 7, 4, 2, 3, 1})
				ElseIf cTyp = "V" Then
					If cDVetaTyp = "98" Then
						'...... R19 a vyssi .....
						VETY(nVETY) = ParseVeta(aRADKY(nVETY), New Integer() {1, 8, 5, 1, 3, 5, 5, 1})
						' .....R18 a nizsi .....
					ElseIf cDVetaTyp = "90" Then
						VETY(nVETY) = ParseVeta(aRADKY(nVETY), New Integer() {1, 8, 5, 1, 1})
					ElseIf cDVetaTyp = "05" Then
						VETY(nVETY) = ParseVeta(aRADKY(nVETY), New Integer() {1, 8, 10, 5, 5, 1})
					Else
						VETY(nVETY) = New String() {""}
					End If
				ElseIf cTyp = "G" Then
					VETY(nVETY) = ParseVeta(aRADKY(nVETY), New Integer() {1, 5, 1})
				Else
					VETY(nVETY) = New String() {""}
				End If
			End If
		Next nVETY

		If lFDAVKA Then
			' This needs at least one V record, so that cOBDOBIdo holds a real period instead of
			' spaces.
			dDate = New Date(CInt(Val(Left(cOBDOBIdo, 4))), CInt(Val(cOBDOBIdo.Substring(4, 2))), 1)
			' Adding one month and then taking away one day gives the month's last day. For
			' example, 20140301 becomes 20140331.
			cOBDOBIdo = DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, 1, dDate)).ToString("yyyyMMdd")
		End If

	End Sub

	'---------------------------------------------------------
	' ParseVeta ( cVETA, aDELKY )
	'---------------------------------------------------------
	Private Function ParseVeta(cVETA As String, ByRef aDELKY() As Integer) As String()

		Dim nPOCAT As Integer
		Dim nVETA As Integer
		' There is one result field for each width.
		Dim aRETURN(aDELKY.Length - 1) As String

		nPOCAT = 0
		For nVETA = 0 To aDELKY.Length - 1
			' Widths are taken in order from the start of the line. Text past their sum is
			' ignored, and a line shorter than that sum makes Substring throw.
			aRETURN(nVETA) = cVETA.Substring(nPOCAT, aDELKY(nVETA))
			nPOCAT = nPOCAT + aDELKY(nVETA)
		Next nVETA

		Return aRETURN

	End Function

End Class
