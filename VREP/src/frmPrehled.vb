''' <summary>
''' Třída - formulář obsahující přehled všech odeslaných zpráv branou WS
''' </summary>
Public Class frmPrehled
    Public _Data As DataSet

    ''' <summary>
    ''' Holds one row per result folder, with columns DRUH (the folder under CommonData), STATUS (0,
    ''' 1 or 2), ID (the subfolder name) and DATUM (the subfolder's creation time); it is built in
    ''' frmPrehled_Load and bound to grdData.
    ''' </summary>
    Private g_Prehled As DataTable          'hlasi data s prehledem 
    ''' <summary>
    ''' Index of the highlighted grid row; SelectionChanged updates it and CellFormatting reads it
    ''' to choose each row's back color.
    ''' </summary>
    Private g_LastRow As Integer            'index posledniho oznaceneho radku
    Private g_Color As Color                'Back color pro normalni radky
    Private g_ColorBack As Color            'Back color pro oznakovany radek
    ''' <summary>
    ''' The list index equals the STATUS code: 0 unknown, 1 error, 2 ok, so CellPainting can index
    ''' it directly with the status value.
    ''' </summary>
    Private g_ImageStatus As List(Of Bitmap)                       'obrazky pro graficke zobrazeni stavu

    ''' <summary>
    ''' Vložení výsledky do přehledu
    ''' </summary>
    Private Sub FillResult(ByVal p_Dir As String)
        Dim xFile As String, v_DatumFile As Date
        Dim v_Status As Integer

        ' A missing folder or one with no subfolders adds nothing and returns quietly.
        If System.IO.Directory.Exists(CESTY.CommonData & p_Dir) Then
            If System.IO.Directory.GetDirectories(CESTY.CommonData & p_Dir).Length = 0 Then Exit Sub
        Else
            Exit Sub
        End If

        ' Each subfolder becomes one row; Error.xml is checked first, so a subfolder holding both
        ' Error.xml and Ok.xml gets status 1, and one holding neither Ok.xml nor Ok.zfo gets
        ' status 0.
        For Each xFile In System.IO.Directory.GetDirectories(CESTY.CommonData & p_Dir)
            v_DatumFile = System.IO.Directory.GetCreationTime(xFile)
            v_Status = 0
            If System.IO.File.Exists(xFile & "\Error.xml") Then
                g_Prehled.Rows.Add(p_Dir, 1, IO.Path.GetFileName(xFile), v_DatumFile)
            ElseIf System.IO.File.Exists(xFile & "\Ok.xml") Then
                g_Prehled.Rows.Add(p_Dir, 2, IO.Path.GetFileName(xFile), v_DatumFile)
            ElseIf System.IO.File.Exists(xFile & "\Ok.zfo") Then
                g_Prehled.Rows.Add(p_Dir, 2, IO.Path.GetFileName(xFile), v_DatumFile)
            Else
                g_Prehled.Rows.Add(p_Dir, 0, IO.Path.GetFileName(xFile), v_DatumFile)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uvolnění z paměti a zobrazení ikony hlavního formuláře v oznamovací oblasti
    ''' </summary>
    Private Sub frmPrehled_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes the form and shows the main form's tray icon again.
        Me.Dispose()
        frmMain.NotifyIcon.Visible = True
    End Sub

    ''' <summary>
    ''' Na základě dat v DataTable vytáhnout a zobrazit do DataGridView
    ''' </summary>
    Private Sub frmPrehled_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim v_ColumnStyle As DataGridViewCellStyle
        Dim v_ColumnImage As DataGridViewImageColumn
        Dim v_ColumnButton As DataGridViewButtonColumn
        Dim I, v_Sirka As Integer

        g_Prehled = New DataTable
        g_ImageStatus = New List(Of Bitmap)
        g_ImageStatus.Add(My.Resources.pngUnknow)
        g_ImageStatus.Add(My.Resources.pngError)
        g_ImageStatus.Add(My.Resources.pngOk)

        g_Prehled.Columns.Add(New DataColumn("DRUH", Type.GetType("System.String")))
        g_Prehled.Columns.Add(New DataColumn("STATUS", Type.GetType("System.Byte")))
        g_Prehled.Columns.Add(New DataColumn("ID", Type.GetType("System.String")))
        g_Prehled.Columns.Add(New DataColumn("DATUM", Type.GetType("System.DateTime")))

        ' Reads five fixed folders, then every folder named in the first column of
        ' frmMain._AdresarISDS, all into the same table.
        FillResult("CSSZ_RELDP")
        FillResult("CSSZ_ONZ")
        FillResult("CSSZ_PVPOJ")
        FillResult("CSSZ_HPN")
        FillResult("CSSZ_NEM_PRI")

        For I = 0 To frmMain._AdresarISDS.GetUpperBound(0)
            FillResult(frmMain._AdresarISDS(I, 0))
        Next

        ' With no rows, the form closes before grid setup, which would otherwise fail at Rows(0).
        If g_Prehled.Rows.Count = 0 Then
            MessageBox.Show(My.Resources.PrehledNoData, My.Resources.Hlavicka, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
            Exit Sub
        End If

        With Me.grdData
            v_ColumnStyle = New DataGridViewCellStyle With {.Format = "dd.MM.yyyy HH:mm:ss"}

            .DataSource = g_Prehled
            .ReadOnly = True
            g_LastRow = 0
            .RowHeadersVisible = False
            .Font = New Font("Courier New", 10, FontStyle.Bold)

            .Columns("ID").Width = 267
            ' STATUS stays in the data but is hidden; CellPainting shows it as an icon in
            ' imgStatus instead.
            .Columns.Item("STATUS").Visible = False

            v_ColumnImage = New DataGridViewImageColumn(False)
            v_ColumnImage.Name = "imgStatus"
            ' Display indexes put the Ukaz button column first and the status icon second.
            v_ColumnImage.DisplayIndex = 1
            .Columns.Add(v_ColumnImage)
            .Columns("imgStatus").HeaderText = ""
            .Columns("imgStatus").Width = 45

            .Columns.Item("DATUM").Width = 180
            .Columns.Item("DATUM").DefaultCellStyle = v_ColumnStyle

            .Columns.Item("DRUH").Width = 92

            v_ColumnButton = New DataGridViewButtonColumn
            v_ColumnButton.Name = "Ukaz"
            v_ColumnButton.HeaderText = ""
            v_ColumnButton.Text = "Ukaž"
            v_ColumnButton.UseColumnTextForButtonValue = True
            v_ColumnButton.Width = 45
            v_ColumnButton.DisplayIndex = 0
            .Columns.Add(v_ColumnButton)

            ' Form width is 18 plus each visible column's width plus 3, minus 3 at the end; for
            ' example ID 267, DATUM 180, DRUH 92 and the two 45-wide columns give 18 + 629 + 15 -
            ' 3 = 659.
            v_Sirka = 18
            For I = 0 To .Columns.Count - 1
                If .Columns(I).Visible Then v_Sirka += (.Columns(I).Width + 3)
            Next
            Me.Width = v_Sirka - 3
            ' Minimum and maximum share this width, so only the height can be resized, from 100 to
            ' 10000.
            Me.MaximumSize = New Size(v_Sirka - 3, 10000)                'Maximalni sirka formu

            Me.MinimumSize = New Size(v_Sirka - 3, 100)                'Minimalni sirka formu

            g_Color = .DefaultCellStyle.BackColor
            g_ColorBack = .DefaultCellStyle.SelectionBackColor

            ' Highlights row 0 to match g_LastRow = 0.
            .Rows(0).DefaultCellStyle.BackColor = g_ColorBack

            ' Newest results come first.
            .Sort(.Columns("DATUM"), System.ComponentModel.ListSortDirection.Descending)
        End With
    End Sub
    Private Sub GenerateProtokol(ByVal p_Index As Integer, ByVal p_Hlavicka As String)
        ' Passes the row's DRUH and ID, plus the given header, to frmResult.GenerateHTML.
        frmResult.GenerateHTML(CStr(grdData.Rows(p_Index).Cells("DRUH").Value), CStr(grdData.Rows(p_Index).Cells("ID").Value), p_Hlavicka)
    End Sub

    Private Sub ZOBRAZ(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdData.CellClick
        Dim v_Dir As String, v_Hlavicka As Object
        ' Reacts only to clicks on the Ukaz button column in data rows, not the header row.
        If e.RowIndex >= 0 And grdData.Columns.Item(e.ColumnIndex).Name = "Ukaz" Then
            ' Rebuilds the same result folder path that FillResult scanned: CommonData + DRUH +
            ' "\" + ID.
            v_Dir = CESTY.CommonData + grdData.Rows(e.RowIndex).Cells("DRUH").Value + "\" + grdData.Rows(e.RowIndex).Cells("ID").Value
            ' A folder with Ok.zfo is handled by frmResult.GenerateISDS; either way, Protokol.HTM
            ' is generated only when it does not exist yet.
            If System.IO.File.Exists(v_Dir & "\Ok.zfo") Then
                If Not System.IO.File.Exists(v_Dir & "\Protokol.HTM") Then
                    frmResult.GenerateISDS(v_Dir, CStr(grdData.Rows(e.RowIndex).Cells("DRUH").Value))
                End If
            Else
                ' The resource string named by DRUH gives the name of a resource set
                ' "VREP.<name>", and that set's FormHeader becomes the result window title and the
                ' protocol header.
                v_Hlavicka = New Resources.ResourceManager("VREP." & My.Resources.ResourceManager.GetString(CStr(grdData.Rows(e.RowIndex).Cells("DRUH").Value)), System.Reflection.Assembly.GetEntryAssembly).GetObject("FormHeader")
                frmResult.Text = CStr(v_Hlavicka + " - výsledek")
                If Not System.IO.File.Exists(v_Dir & "\Protokol.HTM") Then GenerateProtokol(e.RowIndex, CStr(v_Hlavicka))
            End If
            ' Whichever branch ran, the protocol is expected at Protokol.HTM in the result folder,
            ' shown in a modal dialog.
            frmResult.webRESULT.Navigate("file:\\\" & v_Dir & "\Protokol.HTM")
            frmResult.ShowDialog()
        End If
    End Sub

    Private Sub grdData_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles grdData.CellFormatting
        ' Repaints the highlight on each formatting pass, so only the row g_LastRow keeps the
        ' selection color.
        If e.RowIndex = g_LastRow Then
            e.CellStyle.BackColor = g_ColorBack
        Else
            e.CellStyle.BackColor = g_Color
        End If
    End Sub

    Private Sub grdData_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles grdData.CellPainting
        ' Only data cells of the imgStatus column are handled.
        If e.RowIndex < 0 OrElse e.ColumnIndex <> grdData.Columns("imgStatus").Index Then Exit Sub
        Dim v_Cell As DataGridViewCell = grdData.Rows(e.RowIndex).Cells(e.ColumnIndex)
        Dim v_Status As Object = grdData.Rows(e.RowIndex).Cells("STATUS").Value
        ' CInt of the status picks the icon; the tooltip shows "Nezpracováno" for 0, "Chyba" for 1
        ' and "Přijato" for any other value.
        v_Cell.Value = g_ImageStatus.Item(CInt(v_Status))
        v_Cell.ToolTipText = CStr(IIf(v_Status = 0, "Nezpracováno", IIf(v_Status = 1, "Chyba", "Přijato")))
    End Sub

    Private Sub grdData_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdData.SelectionChanged
        With CType(sender, DataGridView)
            If Not .CurrentRow Is Nothing Then
                If .CurrentRow.Index <> g_LastRow Then
                    ' Restores the previous row's color before highlighting the current one and
                    ' storing its index.
                    If g_LastRow >= 0 Then .Rows(g_LastRow).DefaultCellStyle.BackColor = g_Color
                    .CurrentRow.DefaultCellStyle.BackColor = g_ColorBack
                    g_LastRow = .CurrentRow.Index
                End If
            End If
        End With
    End Sub
End Class
