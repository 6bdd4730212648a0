<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmISDS
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmISDS))
        Me.lblISDS = New System.Windows.Forms.Label()
        Me.cmbISDS = New System.Windows.Forms.ComboBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.txtPasword = New System.Windows.Forms.TextBox()
        Me.lblPasword = New System.Windows.Forms.Label()
        Me.lblSchranka = New System.Windows.Forms.Label()
        Me.Status = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Status.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblISDS
        '
        Me.lblISDS.AutoSize = True
        Me.lblISDS.Location = New System.Drawing.Point(8, 72)
        Me.lblISDS.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblISDS.Name = "lblISDS"
        Me.lblISDS.Size = New System.Drawing.Size(141, 16)
        Me.lblISDS.TabIndex = 25
        Me.lblISDS.Text = "ID datové schránky"
        '
        'cmbISDS
        '
        Me.cmbISDS.FormattingEnabled = True
        Me.cmbISDS.Location = New System.Drawing.Point(175, 69)
        Me.cmbISDS.Name = "cmbISDS"
        Me.cmbISDS.Size = New System.Drawing.Size(180, 24)
        Me.cmbISDS.TabIndex = 20
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(280, 137)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 23
        Me.btnCancel.Text = "Storno"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Enabled = False
        Me.btnOk.Location = New System.Drawing.Point(11, 137)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 22
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'txtPasword
        '
        Me.txtPasword.Location = New System.Drawing.Point(175, 99)
        Me.txtPasword.Name = "txtPasword"
        Me.txtPasword.Size = New System.Drawing.Size(180, 22)
        Me.txtPasword.TabIndex = 21
        Me.txtPasword.UseSystemPasswordChar = True
        '
        'lblPasword
        '
        Me.lblPasword.AutoSize = True
        Me.lblPasword.Location = New System.Drawing.Point(29, 100)
        Me.lblPasword.Name = "lblPasword"
        Me.lblPasword.Size = New System.Drawing.Size(115, 16)
        Me.lblPasword.TabIndex = 24
        Me.lblPasword.Text = "Heslo schránky"
        '
        'lblSchranka
        '
        Me.lblSchranka.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblSchranka.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblSchranka.Location = New System.Drawing.Point(13, 9)
        Me.lblSchranka.Name = "lblSchranka"
        Me.lblSchranka.Size = New System.Drawing.Size(342, 51)
        Me.lblSchranka.TabIndex = 26
        Me.lblSchranka.Text = "Label1"
        Me.lblSchranka.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Status
        '
        Me.Status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.Status.Location = New System.Drawing.Point(0, 169)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(364, 22)
        Me.Status.TabIndex = 27
        Me.Status.Text = "StatusStrip1"
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(166, 17)
        Me.StatusLabel.Text = "Vyberte ID schránky pro odeslání"
        '
        'frmISDS
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(364, 191)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.lblSchranka)
        Me.Controls.Add(Me.lblISDS)
        Me.Controls.Add(Me.cmbISDS)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.txtPasword)
        Me.Controls.Add(Me.lblPasword)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmISDS"
        Me.Text = "Odeslání do datové schránky"
        Me.Status.ResumeLayout(False)
        Me.Status.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblISDS As System.Windows.Forms.Label
    Friend WithEvents cmbISDS As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents txtPasword As System.Windows.Forms.TextBox
    Friend WithEvents lblPasword As System.Windows.Forms.Label
    Friend WithEvents lblSchranka As System.Windows.Forms.Label
    Friend WithEvents Status As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
End Class
