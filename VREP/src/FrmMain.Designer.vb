<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.Worker = New System.ComponentModel.BackgroundWorker()
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.itmOprogramu = New System.Windows.Forms.ToolStripMenuItem()
        Me.itmPrehled = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.itmAdresare = New System.Windows.Forms.ToolStripMenuItem()
        Me.itmDownLoad = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.itmCertifikát = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.itmKonec = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.MyRunner = New VREP.MyRunner()
        Me.mnuContext.SuspendLayout()
        CType(Me.MyRunner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'NotifyIcon
        Me.NotifyIcon.ContextMenuStrip = Me.mnuContext
        Me.NotifyIcon.Icon = CType(resources.GetObject("NotifyIcon.Icon"), System.Drawing.Icon)
        Me.NotifyIcon.Text = "NotifyIcon1"
        Me.NotifyIcon.Visible = True
        'mnuContext
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.itmOprogramu, Me.itmPrehled, Me.ToolStripSeparator2, Me.itmAdresare, Me.itmDownLoad, Me.ToolStripSeparator1, Me.itmCertifikát, Me.ToolStripSeparator3, Me.itmKonec})
        Me.mnuContext.Name = "mnuContext"
        Me.mnuContext.Size = New System.Drawing.Size(216, 154)
        'itmOprogramu
        Me.itmOprogramu.Name = "itmOprogramu"
        Me.itmOprogramu.Size = New System.Drawing.Size(215, 22)
        Me.itmOprogramu.Text = "O programu"
        'itmPrehled
        Me.itmPrehled.Name = "itmPrehled"
        Me.itmPrehled.Size = New System.Drawing.Size(215, 22)
        Me.itmPrehled.Text = "Přehled podání"
        'ToolStripSeparator2
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(212, 6)
        'itmAdresare
        Me.itmAdresare.Name = "itmAdresare"
        Me.itmAdresare.Size = New System.Drawing.Size(215, 22)
        Me.itmAdresare.Text = "Sledované adresáře"
        'itmDownLoad
        Me.itmDownLoad.Name = "itmDownLoad"
        Me.itmDownLoad.Size = New System.Drawing.Size(215, 22)
        Me.itmDownLoad.Text = "Aktualizace programu"
        'ToolStripSeparator1
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(212, 6)
        'itmCertifikát
        Me.itmCertifikát.Name = "itmCertifikát"
        Me.itmCertifikát.Size = New System.Drawing.Size(215, 22)
        Me.itmCertifikát.Text = "Výběr certtifikátu"
        'ToolStripSeparator3
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(212, 6)
        'itmKonec
        Me.itmKonec.Name = "itmKonec"
        Me.itmKonec.Size = New System.Drawing.Size(215, 22)
        Me.itmKonec.Text = "Konec"
        'Timer
        Me.Timer.Interval = 1000
        'MyRunner
        Me.MyRunner.Image = CType(resources.GetObject("MyRunner.Image"), System.Drawing.Image)
        Me.MyRunner.Location = New System.Drawing.Point(69, 25)
        Me.MyRunner.Name = "MyRunner"
        Me.MyRunner.Size = New System.Drawing.Size(50, 50)
        Me.MyRunner.TabIndex = 1
        Me.MyRunner.TabStop = False
        Me.MyRunner.Visible = False
        'frmMain
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(200, 114)
        Me.Controls.Add(Me.MyRunner)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.ShowInTaskbar = False
        Me.Text = "Login"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.mnuContext.ResumeLayout(False)
        CType(Me.MyRunner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents mnuContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents itmOprogramu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmAdresare As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmKonec As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MyRunner As VREP.MyRunner
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents itmDownLoad As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents itmPrehled As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents itmCertifikát As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator

End Class
