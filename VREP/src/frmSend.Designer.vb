<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSend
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSend))
        Me.txtSigner = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCertifikat = New System.Windows.Forms.Button()
        Me.txtPasword = New System.Windows.Forms.TextBox()
        Me.txtCertifikat = New System.Windows.Forms.TextBox()
        Me.lblPasword = New System.Windows.Forms.Label()
        Me.lblCertifikat = New System.Windows.Forms.Label()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.Worker = New System.ComponentModel.BackgroundWorker()
        Me.Status = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.lblOutput = New System.Windows.Forms.Label()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.panOutput = New System.Windows.Forms.Panel()
        Me.radISDS = New System.Windows.Forms.RadioButton()
        Me.radDisk = New System.Windows.Forms.RadioButton()
        Me.radInternet = New System.Windows.Forms.RadioButton()
        Me.cmbISDS = New System.Windows.Forms.ComboBox()
        Me.lblISDS = New System.Windows.Forms.Label()
        Me.MyRunner = New MyRunner()
        Me.Status.SuspendLayout()
        Me.panOutput.SuspendLayout()
        CType(Me.MyRunner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtSigner
        '
        Me.txtSigner.Enabled = False
        Me.txtSigner.Location = New System.Drawing.Point(192, 125)
        Me.txtSigner.Multiline = True
        Me.txtSigner.Name = "txtSigner"
        Me.txtSigner.Size = New System.Drawing.Size(337, 95)
        Me.txtSigner.TabIndex = 5
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(484, 235)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Storno"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Enabled = False
        Me.btnOk.Location = New System.Drawing.Point(38, 235)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 6
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCertifikat
        '
        Me.btnCertifikat.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnCertifikat.Location = New System.Drawing.Point(535, 68)
        Me.btnCertifikat.Name = "btnCertifikat"
        Me.btnCertifikat.Size = New System.Drawing.Size(24, 23)
        Me.btnCertifikat.TabIndex = 3
        Me.btnCertifikat.Text = "…"
        Me.btnCertifikat.UseVisualStyleBackColor = True
        '
        'txtPasword
        '
        Me.txtPasword.Location = New System.Drawing.Point(192, 97)
        Me.txtPasword.Name = "txtPasword"
        Me.txtPasword.Size = New System.Drawing.Size(180, 22)
        Me.txtPasword.TabIndex = 4
        Me.txtPasword.UseSystemPasswordChar = True
        '
        'txtCertifikat
        '
        Me.txtCertifikat.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.txtCertifikat.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.txtCertifikat.Location = New System.Drawing.Point(192, 68)
        Me.txtCertifikat.Name = "txtCertifikat"
        Me.txtCertifikat.Size = New System.Drawing.Size(337, 22)
        Me.txtCertifikat.TabIndex = 2
        '
        'lblPasword
        '
        Me.lblPasword.AutoSize = True
        Me.lblPasword.Location = New System.Drawing.Point(46, 98)
        Me.lblPasword.Name = "lblPasword"
        Me.lblPasword.Size = New System.Drawing.Size(120, 16)
        Me.lblPasword.TabIndex = 9
        Me.lblPasword.Text = "Heslo certifikátu"
        '
        'lblCertifikat
        '
        Me.lblCertifikat.AutoSize = True
        Me.lblCertifikat.Location = New System.Drawing.Point(35, 69)
        Me.lblCertifikat.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCertifikat.Name = "lblCertifikat"
        Me.lblCertifikat.Size = New System.Drawing.Size(131, 16)
        Me.lblCertifikat.TabIndex = 8
        Me.lblCertifikat.Text = "Cesta k certifikátu"
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog"
        '
        'Status
        '
        Me.Status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.Status.Location = New System.Drawing.Point(0, 262)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(575, 22)
        Me.Status.TabIndex = 16
        Me.Status.Text = "StatusStrip1"
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(138, 17)
        Me.StatusLabel.Text = "Vyberte certifikát k podpisu"
        '
        'Timer
        '
        Me.Timer.Interval = 1000
        '
        'lblOutput
        '
        Me.lblOutput.AutoSize = True
        Me.lblOutput.Location = New System.Drawing.Point(90, 16)
        Me.lblOutput.Name = "lblOutput"
        Me.lblOutput.Size = New System.Drawing.Size(76, 16)
        Me.lblOutput.TabIndex = 17
        Me.lblOutput.Text = "Výstup na"
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.Title = "Výstupní soubor pro ČSSZ"
        '
        'panOutput
        '
        Me.panOutput.Controls.Add(Me.radISDS)
        Me.panOutput.Controls.Add(Me.radDisk)
        Me.panOutput.Controls.Add(Me.radInternet)
        Me.panOutput.Location = New System.Drawing.Point(192, 3)
        Me.panOutput.Name = "panOutput"
        Me.panOutput.Size = New System.Drawing.Size(367, 59)
        Me.panOutput.TabIndex = 0
        '
        'radISDS
        '
        Me.radISDS.AutoSize = True
        Me.radISDS.Location = New System.Drawing.Point(6, 37)
        Me.radISDS.Name = "radISDS"
        Me.radISDS.Size = New System.Drawing.Size(207, 20)
        Me.radISDS.TabIndex = 1
        Me.radISDS.TabStop = True
        Me.radISDS.Text = "Internet - Datová schránka"
        Me.radISDS.UseVisualStyleBackColor = True
        '
        'radDisk
        '
        Me.radDisk.AutoSize = True
        Me.radDisk.Location = New System.Drawing.Point(217, 11)
        Me.radDisk.Name = "radDisk"
        Me.radDisk.Size = New System.Drawing.Size(125, 20)
        Me.radDisk.TabIndex = 2
        Me.radDisk.TabStop = True
        Me.radDisk.Text = "Disketa, Flash"
        Me.radDisk.UseVisualStyleBackColor = True
        '
        'radInternet
        '
        Me.radInternet.AutoSize = True
        Me.radInternet.Location = New System.Drawing.Point(6, 11)
        Me.radInternet.Name = "radInternet"
        Me.radInternet.Size = New System.Drawing.Size(131, 20)
        Me.radInternet.TabIndex = 0
        Me.radInternet.TabStop = True
        Me.radInternet.Text = "Internet - VREP"
        Me.radInternet.UseVisualStyleBackColor = True
        '
        'cmbISDS
        '
        Me.cmbISDS.FormattingEnabled = True
        Me.cmbISDS.Location = New System.Drawing.Point(192, 67)
        Me.cmbISDS.Name = "cmbISDS"
        Me.cmbISDS.Size = New System.Drawing.Size(180, 24)
        Me.cmbISDS.TabIndex = 1
        Me.cmbISDS.Visible = False
        '
        'lblISDS
        '
        Me.lblISDS.AutoSize = True
        Me.lblISDS.Location = New System.Drawing.Point(25, 70)
        Me.lblISDS.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblISDS.Name = "lblISDS"
        Me.lblISDS.Size = New System.Drawing.Size(141, 16)
        Me.lblISDS.TabIndex = 19
        Me.lblISDS.Text = "ID datové schránky"
        Me.lblISDS.Visible = False
        '
        'MyRunner
        '
        Me.MyRunner.Image = CType(resources.GetObject("MyRunner.Image"), System.Drawing.Image)
        Me.MyRunner.Location = New System.Drawing.Point(295, 66)
        Me.MyRunner.Name = "MyRunner"
        Me.MyRunner.Size = New System.Drawing.Size(50, 50)
        Me.MyRunner.TabIndex = 20
        Me.MyRunner.TabStop = False
        Me.MyRunner.Visible = False
        '
        'frmSend
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(575, 284)
        Me.Controls.Add(Me.MyRunner)
        Me.Controls.Add(Me.lblISDS)
        Me.Controls.Add(Me.cmbISDS)
        Me.Controls.Add(Me.panOutput)
        Me.Controls.Add(Me.lblOutput)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.txtSigner)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCertifikat)
        Me.Controls.Add(Me.txtPasword)
        Me.Controls.Add(Me.txtCertifikat)
        Me.Controls.Add(Me.lblPasword)
        Me.Controls.Add(Me.lblCertifikat)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSend"
        Me.Text = "frmSend"
        Me.Status.ResumeLayout(False)
        Me.Status.PerformLayout()
        Me.panOutput.ResumeLayout(False)
        Me.panOutput.PerformLayout()
        CType(Me.MyRunner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtSigner As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCertifikat As System.Windows.Forms.Button
    Friend WithEvents txtPasword As System.Windows.Forms.TextBox
    Friend WithEvents txtCertifikat As System.Windows.Forms.TextBox
    Friend WithEvents lblPasword As System.Windows.Forms.Label
    Friend WithEvents lblCertifikat As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents Status As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents panOutput As System.Windows.Forms.Panel
    Friend WithEvents radDisk As System.Windows.Forms.RadioButton
    Friend WithEvents radInternet As System.Windows.Forms.RadioButton
    Friend WithEvents radISDS As System.Windows.Forms.RadioButton
    Friend WithEvents cmbISDS As System.Windows.Forms.ComboBox
    Friend WithEvents lblISDS As System.Windows.Forms.Label
    Friend WithEvents MyRunner As MyRunner
End Class
