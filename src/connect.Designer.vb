<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class connect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(connect))
        Me.LabelStartupMelding2 = New System.Windows.Forms.Label()
        Me.LabelStartupMelding = New System.Windows.Forms.Label()
        Me.ButtonConnect = New System.Windows.Forms.Button()
        Me.lblSelectie = New System.Windows.Forms.Label()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.RadioButtonCOMauto = New System.Windows.Forms.RadioButton()
        Me.RadioButtonCOMmanual = New System.Windows.Forms.RadioButton()
        Me.TimerCheckAvailableComPorts = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.RadioButtonDemo = New System.Windows.Forms.RadioButton()
        Me.ComboBoxConverterType = New System.Windows.Forms.ComboBox()
        Me.ButtonDemo = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelCP2102 = New System.Windows.Forms.LinkLabel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelStartupMelding2
        '
        Me.LabelStartupMelding2.AutoSize = True
        Me.LabelStartupMelding2.Location = New System.Drawing.Point(21, 157)
        Me.LabelStartupMelding2.Name = "LabelStartupMelding2"
        Me.LabelStartupMelding2.Size = New System.Drawing.Size(10, 13)
        Me.LabelStartupMelding2.TabIndex = 139
        Me.LabelStartupMelding2.Text = "-"
        '
        'LabelStartupMelding
        '
        Me.LabelStartupMelding.AutoSize = True
        Me.LabelStartupMelding.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelStartupMelding.Location = New System.Drawing.Point(21, 138)
        Me.LabelStartupMelding.Name = "LabelStartupMelding"
        Me.LabelStartupMelding.Size = New System.Drawing.Size(11, 13)
        Me.LabelStartupMelding.TabIndex = 138
        Me.LabelStartupMelding.Text = "-"
        '
        'ButtonConnect
        '
        Me.ButtonConnect.Enabled = False
        Me.ButtonConnect.Location = New System.Drawing.Point(104, 297)
        Me.ButtonConnect.Name = "ButtonConnect"
        Me.ButtonConnect.Size = New System.Drawing.Size(75, 23)
        Me.ButtonConnect.TabIndex = 144
        Me.ButtonConnect.Text = "Connect"
        Me.ButtonConnect.UseVisualStyleBackColor = True
        '
        'lblSelectie
        '
        Me.lblSelectie.Location = New System.Drawing.Point(104, 272)
        Me.lblSelectie.Name = "lblSelectie"
        Me.lblSelectie.Size = New System.Drawing.Size(74, 19)
        Me.lblSelectie.TabIndex = 143
        Me.lblSelectie.Text = "-"
        Me.lblSelectie.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(24, 186)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(74, 134)
        Me.ListBox1.TabIndex = 142
        '
        'RadioButtonCOMauto
        '
        Me.RadioButtonCOMauto.AutoSize = True
        Me.RadioButtonCOMauto.Location = New System.Drawing.Point(104, 217)
        Me.RadioButtonCOMauto.Name = "RadioButtonCOMauto"
        Me.RadioButtonCOMauto.Size = New System.Drawing.Size(170, 17)
        Me.RadioButtonCOMauto.TabIndex = 141
        Me.RadioButtonCOMauto.Text = "Automatic search and connect"
        Me.RadioButtonCOMauto.UseVisualStyleBackColor = True
        '
        'RadioButtonCOMmanual
        '
        Me.RadioButtonCOMmanual.AutoSize = True
        Me.RadioButtonCOMmanual.Checked = True
        Me.RadioButtonCOMmanual.Location = New System.Drawing.Point(104, 236)
        Me.RadioButtonCOMmanual.Name = "RadioButtonCOMmanual"
        Me.RadioButtonCOMmanual.Size = New System.Drawing.Size(158, 17)
        Me.RadioButtonCOMmanual.TabIndex = 140
        Me.RadioButtonCOMmanual.TabStop = True
        Me.RadioButtonCOMmanual.Text = "Manual search and connect"
        Me.RadioButtonCOMmanual.UseVisualStyleBackColor = True
        '
        'TimerCheckAvailableComPorts
        '
        '
        'ToolTip2
        '
        '
        'RadioButtonDemo
        '
        Me.RadioButtonDemo.AutoSize = True
        Me.RadioButtonDemo.Location = New System.Drawing.Point(104, 188)
        Me.RadioButtonDemo.Name = "RadioButtonDemo"
        Me.RadioButtonDemo.Size = New System.Drawing.Size(125, 17)
        Me.RadioButtonDemo.TabIndex = 146
        Me.RadioButtonDemo.Text = "Demonstration mode:"
        Me.RadioButtonDemo.UseVisualStyleBackColor = True
        '
        'ComboBoxConverterType
        '
        Me.ComboBoxConverterType.FormattingEnabled = True
        Me.ComboBoxConverterType.Location = New System.Drawing.Point(230, 186)
        Me.ComboBoxConverterType.Name = "ComboBoxConverterType"
        Me.ComboBoxConverterType.Size = New System.Drawing.Size(74, 21)
        Me.ComboBoxConverterType.TabIndex = 149
        '
        'ButtonDemo
        '
        Me.ButtonDemo.Enabled = False
        Me.ButtonDemo.Location = New System.Drawing.Point(310, 185)
        Me.ButtonDemo.Name = "ButtonDemo"
        Me.ButtonDemo.Size = New System.Drawing.Size(56, 23)
        Me.ButtonDemo.TabIndex = 150
        Me.ButtonDemo.Text = "Start"
        Me.ButtonDemo.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox1.Image = My.Resources.Resources.TS_Logo
        Me.PictureBox1.Location = New System.Drawing.Point(23, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(239, 101)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 151
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(192, 335)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 13)
        Me.Label1.TabIndex = 156
        Me.Label1.Text = "or"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.LinkColor = System.Drawing.Color.Black
        Me.LinkLabel1.Location = New System.Drawing.Point(207, 335)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(129, 13)
        Me.LinkLabel1.TabIndex = 155
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "this link for the USB driver"
        '
        'LinkLabelCP2102
        '
        Me.LinkLabelCP2102.AutoSize = True
        Me.LinkLabelCP2102.LinkColor = System.Drawing.Color.Black
        Me.LinkLabelCP2102.Location = New System.Drawing.Point(21, 335)
        Me.LinkLabelCP2102.Name = "LinkLabelCP2102"
        Me.LinkLabelCP2102.Size = New System.Drawing.Size(172, 13)
        Me.LinkLabelCP2102.TabIndex = 154
        Me.LinkLabelCP2102.TabStop = True
        Me.LinkLabelCP2102.Text = "Click this link for the latest software"
        '
        'connect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(391, 357)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.LinkLabelCP2102)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ButtonDemo)
        Me.Controls.Add(Me.ComboBoxConverterType)
        Me.Controls.Add(Me.RadioButtonDemo)
        Me.Controls.Add(Me.LabelStartupMelding2)
        Me.Controls.Add(Me.LabelStartupMelding)
        Me.Controls.Add(Me.ButtonConnect)
        Me.Controls.Add(Me.lblSelectie)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.RadioButtonCOMauto)
        Me.Controls.Add(Me.RadioButtonCOMmanual)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "connect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Setup converter connection"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelStartupMelding2 As System.Windows.Forms.Label
    Friend WithEvents LabelStartupMelding As System.Windows.Forms.Label
    Friend WithEvents ButtonConnect As System.Windows.Forms.Button
    Friend WithEvents lblSelectie As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents RadioButtonCOMauto As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonCOMmanual As System.Windows.Forms.RadioButton
    Friend WithEvents TimerCheckAvailableComPorts As System.Windows.Forms.Timer
    Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents RadioButtonDemo As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBoxConverterType As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonDemo As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelCP2102 As System.Windows.Forms.LinkLabel
End Class
