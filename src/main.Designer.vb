<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class main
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SerPort = New TSConfig.SerialPortMono(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ConnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimeClockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusConverterType = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelCOMpoort = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusConnect = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PanelMode = New System.Windows.Forms.Panel()
        Me.LabelTx = New System.Windows.Forms.Label()
        Me.LabelRx = New System.Windows.Forms.Label()
        Me.GroupBoxHelp = New System.Windows.Forms.GroupBox()
        Me.TextBoxHelp = New System.Windows.Forms.TextBox()
        Me.TimerTx = New System.Windows.Forms.Timer(Me.components)
        Me.TimerRx = New System.Windows.Forms.Timer(Me.components)
        Me.TimRecTimeout = New System.Windows.Forms.Timer(Me.components)
        Me.TimerWacht = New System.Windows.Forms.Timer(Me.components)
        Me.TimerReceive = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialogFirmware = New System.Windows.Forms.OpenFileDialog()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.PanelMode.SuspendLayout()
        Me.GroupBoxHelp.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConnectToolStripMenuItem, Me.TimeClockToolStripMenuItem, Me.OptionsToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(484, 24)
        Me.MenuStrip1.TabIndex = 0
        '
        'ConnectToolStripMenuItem
        '
        Me.ConnectToolStripMenuItem.Name = "ConnectToolStripMenuItem"
        Me.ConnectToolStripMenuItem.Text = "&Connect..."
        '
        'TimeClockToolStripMenuItem
        '
        Me.TimeClockToolStripMenuItem.Name = "TimeClockToolStripMenuItem"
        Me.TimeClockToolStripMenuItem.Text = "&Time clock..."
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Text = "&Options..."
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusConverterType, Me.ToolStripStatusLabelCOMpoort, Me.ToolStripStatusConnect})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 339)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(484, 22)
        Me.StatusStrip1.TabIndex = 1
        '
        'ToolStripStatusConverterType
        '
        Me.ToolStripStatusConverterType.Name = "ToolStripStatusConverterType"
        Me.ToolStripStatusConverterType.Text = "-"
        '
        'ToolStripStatusLabelCOMpoort
        '
        Me.ToolStripStatusLabelCOMpoort.Name = "ToolStripStatusLabelCOMpoort"
        Me.ToolStripStatusLabelCOMpoort.Visible = False
        '
        'ToolStripStatusConnect
        '
        Me.ToolStripStatusConnect.Name = "ToolStripStatusConnect"
        Me.ToolStripStatusConnect.Text = "Connected"
        Me.ToolStripStatusConnect.Visible = False
        '
        'PanelMode
        '
        Me.PanelMode.Controls.Add(Me.LabelTx)
        Me.PanelMode.Controls.Add(Me.LabelRx)
        Me.PanelMode.Location = New System.Drawing.Point(12, 36)
        Me.PanelMode.Name = "PanelMode"
        Me.PanelMode.Size = New System.Drawing.Size(460, 30)
        Me.PanelMode.TabIndex = 2
        '
        'LabelTx
        '
        Me.LabelTx.Location = New System.Drawing.Point(0, 5)
        Me.LabelTx.Name = "LabelTx"
        Me.LabelTx.Size = New System.Drawing.Size(24, 20)
        Me.LabelTx.Text = "Tx"
        Me.LabelTx.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelRx
        '
        Me.LabelRx.Location = New System.Drawing.Point(30, 5)
        Me.LabelRx.Name = "LabelRx"
        Me.LabelRx.Size = New System.Drawing.Size(24, 20)
        Me.LabelRx.Text = "Rx"
        Me.LabelRx.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBoxHelp
        '
        Me.GroupBoxHelp.Controls.Add(Me.TextBoxHelp)
        Me.GroupBoxHelp.Location = New System.Drawing.Point(12, 72)
        Me.GroupBoxHelp.Name = "GroupBoxHelp"
        Me.GroupBoxHelp.Size = New System.Drawing.Size(460, 260)
        Me.GroupBoxHelp.TabIndex = 3
        Me.GroupBoxHelp.TabStop = False
        Me.GroupBoxHelp.Text = "Help"
        '
        'TextBoxHelp
        '
        Me.TextBoxHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxHelp.Multiline = True
        Me.TextBoxHelp.Name = "TextBoxHelp"
        Me.TextBoxHelp.ReadOnly = True
        Me.TextBoxHelp.TabIndex = 0
        '
        'TimerReceive
        '
        Me.TimerReceive.Enabled = True
        Me.TimerReceive.Interval = 10
        '
        'OpenFileDialogFirmware
        '
        Me.OpenFileDialogFirmware.Title = "Firmware file"
        '
        'main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 361)
        Me.Controls.Add(Me.GroupBoxHelp)
        Me.Controls.Add(Me.PanelMode)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TSConfig"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.PanelMode.ResumeLayout(False)
        Me.GroupBoxHelp.ResumeLayout(False)
        Me.GroupBoxHelp.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SerPort As TSConfig.SerialPortMono
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ConnectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimeClockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusConverterType As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelCOMpoort As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusConnect As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PanelMode As System.Windows.Forms.Panel
    Friend WithEvents LabelTx As System.Windows.Forms.Label
    Friend WithEvents LabelRx As System.Windows.Forms.Label
    Friend WithEvents GroupBoxHelp As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxHelp As System.Windows.Forms.TextBox
    Friend WithEvents TimerTx As System.Windows.Forms.Timer
    Friend WithEvents TimerRx As System.Windows.Forms.Timer
    Friend WithEvents TimRecTimeout As System.Windows.Forms.Timer
    Friend WithEvents TimerWacht As System.Windows.Forms.Timer
    Friend WithEvents TimerReceive As System.Windows.Forms.Timer
    Friend WithEvents OpenFileDialogFirmware As System.Windows.Forms.OpenFileDialog
End Class
