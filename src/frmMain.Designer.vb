<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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
    Friend WithEvents menuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents picModule As System.Windows.Forms.PictureBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents cmbPort As System.Windows.Forms.ComboBox
    Friend WithEvents lblBaudRate As System.Windows.Forms.Label
    Friend WithEvents cmbBaudRate As System.Windows.Forms.ComboBox
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents ssMain As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents comPort As System.IO.Ports.SerialPort
    Friend WithEvents tmrReceive As System.Windows.Forms.Timer

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.menuMain = New System.Windows.Forms.MenuStrip()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.picModule = New System.Windows.Forms.PictureBox()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.cmbPort = New System.Windows.Forms.ComboBox()
        Me.lblBaudRate = New System.Windows.Forms.Label()
        Me.cmbBaudRate = New System.Windows.Forms.ComboBox()
        Me.btnOpen = New System.Windows.Forms.Button()
        Me.ssMain = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.comPort = New System.IO.Ports.SerialPort(Me.components)
        Me.tmrReceive = New System.Windows.Forms.Timer(Me.components)
        Me.menuMain.SuspendLayout()
        CType(Me.picModule, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ssMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'menuMain
        '
        Me.menuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAbout})
        Me.menuMain.Location = New System.Drawing.Point(0, 0)
        Me.menuMain.Name = "menuMain"
        Me.menuMain.Size = New System.Drawing.Size(600, 24)
        Me.menuMain.TabIndex = 0
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(44, 20)
        Me.mnuAbout.Text = "关于"
        '
        'picModule
        '
        Me.picModule.Image = My.Resources.Resources.I_7065D
        Me.picModule.Location = New System.Drawing.Point(0, 24)
        Me.picModule.Name = "picModule"
        Me.picModule.Size = New System.Drawing.Size(300, 470)
        Me.picModule.TabIndex = 1
        Me.picModule.TabStop = False
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Location = New System.Drawing.Point(320, 44)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(41, 12)
        Me.lblPort.TabIndex = 2
        Me.lblPort.Text = "端口:"
        '
        'cmbPort
        '
        Me.cmbPort.Location = New System.Drawing.Point(380, 40)
        Me.cmbPort.Name = "cmbPort"
        Me.cmbPort.Size = New System.Drawing.Size(140, 20)
        Me.cmbPort.TabIndex = 3
        '
        'lblBaudRate
        '
        Me.lblBaudRate.AutoSize = True
        Me.lblBaudRate.Location = New System.Drawing.Point(320, 74)
        Me.lblBaudRate.Name = "lblBaudRate"
        Me.lblBaudRate.Size = New System.Drawing.Size(53, 12)
        Me.lblBaudRate.TabIndex = 4
        Me.lblBaudRate.Text = "波特率:"
        '
        'cmbBaudRate
        '
        Me.cmbBaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBaudRate.Location = New System.Drawing.Point(380, 70)
        Me.cmbBaudRate.Name = "cmbBaudRate"
        Me.cmbBaudRate.Size = New System.Drawing.Size(140, 20)
        Me.cmbBaudRate.TabIndex = 5
        '
        'btnOpen
        '
        Me.btnOpen.Location = New System.Drawing.Point(380, 104)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(140, 26)
        Me.btnOpen.TabIndex = 6
        Me.btnOpen.Text = "打开端口"
        '
        'ssMain
        '
        Me.ssMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.ssMain.Location = New System.Drawing.Point(0, 496)
        Me.ssMain.Name = "ssMain"
        Me.ssMain.Size = New System.Drawing.Size(600, 22)
        Me.ssMain.TabIndex = 7
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 17)
        '
        'tmrReceive
        '
        Me.tmrReceive.Interval = 50
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 518)
        Me.Controls.Add(Me.ssMain)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.cmbBaudRate)
        Me.Controls.Add(Me.lblBaudRate)
        Me.Controls.Add(Me.cmbPort)
        Me.Controls.Add(Me.lblPort)
        Me.Controls.Add(Me.picModule)
        Me.Controls.Add(Me.menuMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = My.Resources.Resources.twitter_bot
        Me.MainMenuStrip = Me.menuMain
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.Text = "I-7065D 模拟器"
        Me.menuMain.ResumeLayout(False)
        Me.menuMain.PerformLayout()
        CType(Me.picModule, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ssMain.ResumeLayout(False)
        Me.ssMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
