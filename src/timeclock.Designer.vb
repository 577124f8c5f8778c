<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class timeclock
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(timeclock))
        Me.GroupBoxClock = New System.Windows.Forms.GroupBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.TimerAppStart = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.OpenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBoxTime = New System.Windows.Forms.GroupBox()
        Me.CheckBox26 = New System.Windows.Forms.CheckBox()
        Me.ButtonGelijkZetten = New System.Windows.Forms.Button()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.LabelZomerWinterTijd = New System.Windows.Forms.Label()
        Me.LabelApparaatTijd = New System.Windows.Forms.Label()
        Me.LabelApparaatDatum = New System.Windows.Forms.Label()
        Me.LabelTijd = New System.Windows.Forms.Label()
        Me.LabelDatum = New System.Windows.Forms.Label()
        Me.TimerStatus = New System.Windows.Forms.Timer(Me.components)
        Me.ButtonSendSettings = New System.Windows.Forms.Button()
        Me.ButtonRefresh = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBoxClock.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBoxTime.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxClock
        '
        Me.GroupBoxClock.Controls.Add(Me.DataGridView1)
        Me.GroupBoxClock.Location = New System.Drawing.Point(9, 36)
        Me.GroupBoxClock.Name = "GroupBoxClock"
        Me.GroupBoxClock.Size = New System.Drawing.Size(362, 566)
        Me.GroupBoxClock.TabIndex = 0
        Me.GroupBoxClock.TabStop = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToOrderColumns = True
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Enabled = False
        Me.DataGridView1.Location = New System.Drawing.Point(18, 28)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGridView1.Size = New System.Drawing.Size(240, 150)
        Me.DataGridView1.TabIndex = 0
        '
        'TimerAppStart
        '
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripButton, Me.SaveToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(653, 25)
        Me.ToolStrip1.TabIndex = 199
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'OpenToolStripButton
        '
        Me.OpenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenToolStripButton.Image = CType(resources.GetObject("OpenToolStripButton.Image"), System.Drawing.Image)
        Me.OpenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenToolStripButton.Name = "OpenToolStripButton"
        Me.OpenToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.OpenToolStripButton.Text = "&Load settings"
        Me.OpenToolStripButton.ToolTipText = "Load settings (default or from file)"
        '
        'SaveToolStripButton
        '
        Me.SaveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveToolStripButton.Image = CType(resources.GetObject("SaveToolStripButton.Image"), System.Drawing.Image)
        Me.SaveToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveToolStripButton.Name = "SaveToolStripButton"
        Me.SaveToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.SaveToolStripButton.Text = "Save settings to file..."
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'GroupBoxTime
        '
        Me.GroupBoxTime.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxTime.Controls.Add(Me.CheckBox26)
        Me.GroupBoxTime.Controls.Add(Me.ButtonGelijkZetten)
        Me.GroupBoxTime.Controls.Add(Me.LabelStatus)
        Me.GroupBoxTime.Controls.Add(Me.LabelZomerWinterTijd)
        Me.GroupBoxTime.Controls.Add(Me.LabelApparaatTijd)
        Me.GroupBoxTime.Controls.Add(Me.LabelApparaatDatum)
        Me.GroupBoxTime.Controls.Add(Me.LabelTijd)
        Me.GroupBoxTime.Controls.Add(Me.LabelDatum)
        Me.GroupBoxTime.Location = New System.Drawing.Point(387, 460)
        Me.GroupBoxTime.Name = "GroupBoxTime"
        Me.GroupBoxTime.Size = New System.Drawing.Size(250, 142)
        Me.GroupBoxTime.TabIndex = 200
        Me.GroupBoxTime.TabStop = False
        Me.GroupBoxTime.Text = "Time/date in converter"
        '
        'CheckBox26
        '
        Me.CheckBox26.AutoSize = True
        Me.CheckBox26.Location = New System.Drawing.Point(17, 65)
        Me.CheckBox26.Name = "CheckBox26"
        Me.CheckBox26.Size = New System.Drawing.Size(182, 17)
        Me.CheckBox26.TabIndex = 187
        Me.CheckBox26.Text = "automatic wintertime/summertime"
        Me.CheckBox26.UseVisualStyleBackColor = True
        Me.CheckBox26.Visible = False
        '
        'ButtonGelijkZetten
        '
        Me.ButtonGelijkZetten.Location = New System.Drawing.Point(17, 105)
        Me.ButtonGelijkZetten.Name = "ButtonGelijkZetten"
        Me.ButtonGelijkZetten.Size = New System.Drawing.Size(216, 26)
        Me.ButtonGelijkZetten.TabIndex = 142
        Me.ButtonGelijkZetten.Text = "Set computer date/time in converter"
        Me.ButtonGelijkZetten.UseVisualStyleBackColor = True
        '
        'LabelStatus
        '
        Me.LabelStatus.AutoSize = True
        Me.LabelStatus.Location = New System.Drawing.Point(14, 85)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(40, 13)
        Me.LabelStatus.TabIndex = 141
        Me.LabelStatus.Text = "Status:"
        '
        'LabelZomerWinterTijd
        '
        Me.LabelZomerWinterTijd.Location = New System.Drawing.Point(54, 85)
        Me.LabelZomerWinterTijd.Name = "LabelZomerWinterTijd"
        Me.LabelZomerWinterTijd.Size = New System.Drawing.Size(88, 16)
        Me.LabelZomerWinterTijd.TabIndex = 140
        '
        'LabelApparaatTijd
        '
        Me.LabelApparaatTijd.AutoSize = True
        Me.LabelApparaatTijd.Location = New System.Drawing.Point(54, 27)
        Me.LabelApparaatTijd.Name = "LabelApparaatTijd"
        Me.LabelApparaatTijd.Size = New System.Drawing.Size(10, 13)
        Me.LabelApparaatTijd.TabIndex = 139
        Me.LabelApparaatTijd.Text = "-"
        '
        'LabelApparaatDatum
        '
        Me.LabelApparaatDatum.AutoSize = True
        Me.LabelApparaatDatum.Location = New System.Drawing.Point(54, 43)
        Me.LabelApparaatDatum.Name = "LabelApparaatDatum"
        Me.LabelApparaatDatum.Size = New System.Drawing.Size(10, 13)
        Me.LabelApparaatDatum.TabIndex = 138
        Me.LabelApparaatDatum.Text = "-"
        '
        'LabelTijd
        '
        Me.LabelTijd.AutoSize = True
        Me.LabelTijd.Location = New System.Drawing.Point(14, 27)
        Me.LabelTijd.Name = "LabelTijd"
        Me.LabelTijd.Size = New System.Drawing.Size(33, 13)
        Me.LabelTijd.TabIndex = 137
        Me.LabelTijd.Text = "Time:"
        '
        'LabelDatum
        '
        Me.LabelDatum.AutoSize = True
        Me.LabelDatum.Location = New System.Drawing.Point(14, 43)
        Me.LabelDatum.Name = "LabelDatum"
        Me.LabelDatum.Size = New System.Drawing.Size(33, 13)
        Me.LabelDatum.TabIndex = 136
        Me.LabelDatum.Text = "Date:"
        '
        'TimerStatus
        '
        '
        'ButtonSendSettings
        '
        Me.ButtonSendSettings.Enabled = False
        Me.ButtonSendSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSendSettings.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ButtonSendSettings.Location = New System.Drawing.Point(387, 159)
        Me.ButtonSendSettings.Name = "ButtonSendSettings"
        Me.ButtonSendSettings.Size = New System.Drawing.Size(250, 25)
        Me.ButtonSendSettings.TabIndex = 201
        Me.ButtonSendSettings.Text = "Send clock settings to converter"
        Me.ButtonSendSettings.UseVisualStyleBackColor = True
        '
        'ButtonRefresh
        '
        Me.ButtonRefresh.Enabled = False
        Me.ButtonRefresh.Location = New System.Drawing.Point(387, 190)
        Me.ButtonRefresh.Name = "ButtonRefresh"
        Me.ButtonRefresh.Size = New System.Drawing.Size(250, 25)
        Me.ButtonRefresh.TabIndex = 202
        Me.ButtonRefresh.Text = "Refresh settings"
        Me.ButtonRefresh.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(384, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(240, 13)
        Me.Label1.TabIndex = 211
        Me.Label1.Text = "Set the clock times for the converter to be active."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(384, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(264, 13)
        Me.Label2.TabIndex = 212
        Me.Label2.Text = "When active, the converter monitors the input voltage."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(384, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(244, 13)
        Me.Label3.TabIndex = 213
        Me.Label3.Text = "The converter switches on when the input voltage"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(384, 102)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(220, 13)
        Me.Label4.TabIndex = 214
        Me.Label4.Text = "is high enough and the vehicle is not moving."
        '
        'timeclock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(653, 611)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButtonRefresh)
        Me.Controls.Add(Me.ButtonSendSettings)
        Me.Controls.Add(Me.GroupBoxTime)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.GroupBoxClock)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "timeclock"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Time clock"
        Me.GroupBoxClock.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBoxTime.ResumeLayout(False)
        Me.GroupBoxTime.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBoxClock As System.Windows.Forms.GroupBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TimerAppStart As System.Windows.Forms.Timer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents OpenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GroupBoxTime As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox26 As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonGelijkZetten As System.Windows.Forms.Button
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents LabelZomerWinterTijd As System.Windows.Forms.Label
    Friend WithEvents LabelApparaatTijd As System.Windows.Forms.Label
    Friend WithEvents LabelApparaatDatum As System.Windows.Forms.Label
    Friend WithEvents LabelTijd As System.Windows.Forms.Label
    Friend WithEvents LabelDatum As System.Windows.Forms.Label
    Friend WithEvents TimerStatus As System.Windows.Forms.Timer
    Friend WithEvents ButtonSendSettings As System.Windows.Forms.Button
    Friend WithEvents ButtonRefresh As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
