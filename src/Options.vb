''' <summary>
''' Options dialog that restores saved registry flags for advanced mode and help, and applies the
''' help choice directly to the main form's help box. Only user clicks after loading save changes
''' back.
''' </summary>
Public Class options

	''' <summary>
	''' True only while the form loads, so CheckedChanged does not re-save values that are merely
	''' being restored.
	''' </summary>
	Dim ignorechange As Boolean = False

	Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
		Me.Close()
	End Sub

	Private Sub options_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		Dim setting As Integer
		Dim tempx As Integer
		Dim tempy As Integer

		ignorechange = True
		' figure out position and set options window position accordingly
		tempx = main.Location.X + 30
		' Offsets the dialog from the main form, e.g. main at (100, 200) places it at (130, 250).
		tempy = main.Location.Y + 50
		Me.Location = New Point(tempx, tempy)
		' see advanced button state
		setting = CInt(Val(GetSetting(Application.ProductName, "options", "advanced", "0")))
		' Advanced shows as checked if it was saved as 1 or main's mode panel is visible, and the
		' user cannot toggle it here.
		If setting = 1 Or main.PanelMode.Visible Then
			CheckBoxShowAdvanced.Checked = True
		End If
		CheckBoxShowAdvanced.Enabled = False
		' Default "1" turns help on when nothing is saved. Val turns non-numeric text into 0, so
		' such a value means off.
		setting = CInt(Val(GetSetting(Application.ProductName, "options", "help", "1")))
		If setting = 1 Then
			CheckBoxHelp.Checked = True
			main.TextBoxHelp.Visible = True
			main.GroupBoxHelp.Text = "Help"
			main.TextBoxHelp.Text = "Click anywhere to show help on topics..."
		Else
			CheckBoxHelp.Checked = False
			main.TextBoxHelp.Visible = False
			main.GroupBoxHelp.Text = "Help (disabled in options)"
		End If
		ignorechange = False
		LabelFirmwareversion.Text = main.softwareversie
		GroupBox1.Focus()
	End Sub

	Private Sub CheckBoxHelp_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxHelp.CheckedChanged
		If ignorechange Then
			Exit Sub
		End If
		If CheckBoxHelp.Checked Then
			main.TextBoxHelp.Visible = True
			main.GroupBoxHelp.Text = "Help"
			main.TextBoxHelp.Text = "Click anywhere to show help on topics..."
			SaveSetting(Application.ProductName, "options", "help", "1")
		Else
			main.TextBoxHelp.Visible = False
			main.GroupBoxHelp.Text = "Help (disabled in options)"
			SaveSetting(Application.ProductName, "options", "help", "0")
		End If
	End Sub

	Private Sub ButtonFirmwareUpdate_Click(sender As Object, e As EventArgs) Handles ButtonFirmwareUpdate.Click
		' Only raises a flag on main, which is left to act on it.
		main.RequestFirmwareUpdate = True
	End Sub

End Class
