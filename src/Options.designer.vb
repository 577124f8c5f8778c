<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class options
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(options))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LabelFirmwareversion = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonFirmwareUpdate = New System.Windows.Forms.Button()
        Me.CheckBoxHelp = New System.Windows.Forms.CheckBox()
        Me.CheckBoxShowAdvanced = New System.Windows.Forms.CheckBox()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LabelFirmwareversion)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ButtonFirmwareUpdate)
        Me.GroupBox1.Controls.Add(Me.CheckBoxHelp)
        Me.GroupBox1.Controls.Add(Me.CheckBoxShowAdvanced)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(285, 163)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'LabelFirmwareversion
        '
        Me.LabelFirmwareversion.AutoSize = True
        Me.LabelFirmwareversion.Location = New System.Drawing.Point(103, 16)
        Me.LabelFirmwareversion.Name = "LabelFirmwareversion"
        Me.LabelFirmwareversion.Size = New System.Drawing.Size(10, 13)
        Me.LabelFirmwareversion.TabIndex = 197
        Me.LabelFirmwareversion.Text = "-"
        Me.ToolTip1.SetToolTip(Me.LabelFirmwareversion, "Current firmware version in the converter")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 13)
        Me.Label1.TabIndex = 196
        Me.Label1.Text = "Firmware version:"
        '
        'ButtonFirmwareUpdate
        '
        Me.ButtonFirmwareUpdate.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonFirmwareUpdate.Location = New System.Drawing.Point(18, 40)
        Me.ButtonFirmwareUpdate.Name = "ButtonFirmwareUpdate"
        Me.ButtonFirmwareUpdate.Size = New System.Drawing.Size(129, 25)
        Me.ButtonFirmwareUpdate.TabIndex = 195
        Me.ButtonFirmwareUpdate.Text = "Firmware &update..."
        Me.ToolTip1.SetToolTip(Me.ButtonFirmwareUpdate, "Click to update the firmware in the converter")
        Me.ButtonFirmwareUpdate.UseVisualStyleBackColor = True
        '
        'CheckBoxHelp
        '
        Me.CheckBoxHelp.AutoSize = True
        Me.CheckBoxHelp.Location = New System.Drawing.Point(18, 129)
        Me.CheckBoxHelp.Name = "CheckBoxHelp"
        Me.CheckBoxHelp.Size = New System.Drawing.Size(76, 17)
        Me.CheckBoxHelp.TabIndex = 194
        Me.CheckBoxHelp.Text = "Show help"
        Me.CheckBoxHelp.UseVisualStyleBackColor = True
        '
        'CheckBoxShowAdvanced
        '
        Me.CheckBoxShowAdvanced.AutoSize = True
        Me.CheckBoxShowAdvanced.Location = New System.Drawing.Point(18, 96)
        Me.CheckBoxShowAdvanced.Name = "CheckBoxShowAdvanced"
        Me.CheckBoxShowAdvanced.Size = New System.Drawing.Size(118, 17)
        Me.CheckBoxShowAdvanced.TabIndex = 193
        Me.CheckBoxShowAdvanced.Text = "Show extra settings"
        Me.CheckBoxShowAdvanced.UseVisualStyleBackColor = True
        '
        'ButtonClose
        '
        Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonClose.Location = New System.Drawing.Point(231, 181)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(66, 25)
        Me.ButtonClose.TabIndex = 2
        Me.ButtonClose.Text = "&Close"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 200
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 200
        Me.ToolTip1.ReshowDelay = 40
        '
        'options
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonClose
        Me.ClientSize = New System.Drawing.Size(309, 213)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "options"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents ButtonClose As Button
    Friend WithEvents CheckBoxShowAdvanced As CheckBox
    Friend WithEvents CheckBoxHelp As CheckBox
    Friend WithEvents ButtonFirmwareUpdate As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents LabelFirmwareversion As Label
    Friend WithEvents Label1 As Label
End Class
