''' <summary>
''' Lets the user attach a converter over a serial port, either by picking a COM port from a list,
''' by letting a timer probe every port in turn, or by skipping hardware in demonstration or boot
''' mode. Load fills the port list and the converter-type combo box and starts
''' TimerCheckAvailableComPorts, whose ticks call CheckAvailableComPorts unless
''' DontCheckAvailableComPorts is set. Both ButtonConnect_Click and the automatic scan open
''' main.SerPort, drain stale bytes, send a first request through CommS and expect &amp;H4 back,
''' then request an ID byte in Recbuf(0) and map it to ConverterType. A match sets Connected,
''' updates main's status strip and closes the form with the port left open, while demo and boot
''' mode instead set main.DemoMode and main.softwareversie. ComPoort, Connected, ConverterType,
''' Recbuf and the check flag are shared with the rest of the program rather than held by this form.
''' </summary>
Public Class connect

    ''' <summary>
    ''' Runs when the form opens and puts every control into the manual-port state. Checking
    ''' RadioButtonCOMmanual here also raises its CheckedChanged handler, which writes the manual
    ''' prompt. lblSelectie gets "-" as its no-port placeholder, which ButtonDemo_Click tests for in
    ''' boot mode.
    ''' </summary>
    Private Sub connect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RadioButtonCOMmanual.Checked = True
        lblSelectie.Text = "-"
        ' Clear listbox before filling it
        ListBox1.Items.Clear()
        ' While this flag is True a timer tick returns without calling CheckAvailableComPorts; it
        ' is set back to False only after the setup below is done.
        Module1.DontCheckAvailableComPorts = True
        ' Takes a snapshot of the port names at load; later changes are picked up by
        ' CheckAvailableComPorts, which rebuilds the list when the number of ports differs from
        ' main.ComCount.
        For Each sp As String In My.Computer.Ports.SerialPortNames
            ListBox1.Items.Add(sp)
        Next
        ToolTip2.SetToolTip(RadioButtonCOMmanual, "Select the COM port that appears after connecting the USB cable to the converter" & Environment.NewLine & "Then click Connect")
        ToolTip2.SetToolTip(RadioButtonCOMauto, "All available COM ports are tested to search for a converter to connect with")
        ToolTip2.SetToolTip(ListBox1, "This is a list of all current available COM ports on this computer")

        ' Demo mode
        ConverterType = ""
        ' The eight entries keep a fixed order because ButtonDemo_Click maps SelectedIndex 0 to 7
        ' back to these types, so inserting or reordering an entry here must be mirrored there.
        ' The leading space in each entry is only shown; the code never reads the text.
        ComboBoxConverterType.Items.Clear()
        ComboBoxConverterType.Items.Add(" TS400")
        ComboBoxConverterType.Items.Add(" TS4002")
        ComboBoxConverterType.Items.Add(" TS800C")
        ComboBoxConverterType.Items.Add(" TS800C2")
        ComboBoxConverterType.Items.Add(" TS800C3")
        ComboBoxConverterType.Items.Add(" TS1600")
        ComboBoxConverterType.Items.Add(" TS16002")
        ComboBoxConverterType.Items.Add(" TSEV1000")
        ' Index 0, TS400, is the default; the box and ButtonDemo stay disabled until
        ' RadioButtonDemo is chosen.
        ComboBoxConverterType.SelectedIndex = 0
        ComboBoxConverterType.Enabled = False
        ButtonDemo.Enabled = False
        RadioButtonDemo.Text = "Demonstration mode:"
        ' Normal mode means ButtonDemo starts a demonstration; pressing B on ButtonDemo switches
        ' this to "boot" in ButtonDemo_KeyDown.
        main.ConnectMode = "normal"

        DontCheckAvailableComPorts = False
        main.DemoMode = False

        ' Start check com ports
        Me.TimerCheckAvailableComPorts.Interval = 200
        ' The first tick comes after 200 ms; the tick handler then sets 500 ms, so later checks
        ' come every half second.
        Me.TimerCheckAvailableComPorts.Enabled = True
        Me.TimerCheckAvailableComPorts.Start()


    End Sub

    ''' <summary>
    ''' Connects to the port shown in lblSelectie using the same two-step exchange as the automatic
    ''' scan. The button is disabled first so a second click cannot start another open on
    ''' main.SerPort while this one runs; if a device is already connected the handler stops there.
    ''' </summary>
    Private Sub ButtonConnect_Click(sender As Object, e As EventArgs) Handles ButtonConnect.Click
        ButtonConnect.Enabled = False
        If Connected Then Exit Sub
        ' Connect

        ComPoort = lblSelectie.Text
        ' Any exception from configuring, opening or talking to the port, for example a name that
        ' is no longer present or a port held by another program, lands in the Catch, which closes
        ' the port and shows the Windows message.
        Try
            LabelStartupMelding2.Text = "Testing port: " & ComPoort

            ' Buffer size, name, baud rate and the DTR and RTS lines are all set before Open,
            ' because SerialPort does not accept a new buffer size or port name once the port is
            ' open.
            main.SerPort.ReadBufferSize = 8192
            main.SerPort.PortName = ComPoort
            main.SerPort.BaudRate = Module1.BaudRateValue
            main.SerPort.DtrEnable = True
            main.SerPort.RtsEnable = True
            main.SerPort.Open()
            ' Bytes already waiting are read and thrown away so the reply that CommS collects next
            ' is not mixed with old data. The count is taken once, so bytes arriving during the
            ' loop stay in the buffer; with RecCount 0 the loop body does not run.
            RecCount = main.SerPort.BytesToRead
            For a = 1 To RecCount
                main.SerPort.ReadByte()
            Next
            ' Leaves before any request is sent when the program is shutting down.
            If ApplicationIsClosing Then Exit Sub
            ' First step: CommS is passed the character with code 5, and a True result with &H4 in
            ' Recbuf(0) is taken as a device answering, as the next status text says. Any other
            ' result skips straight to the Close below.
            If CommS(1, 1, 100, Chr(5)) Then
                ' Connected is reset here so that it becomes True only when one of the ID bytes
                ' below matches.
                Connected = False
                If Recbuf(0) = &H4 Then
                    LabelStartupMelding2.Text = "Device found..."
                    main.Wacht(500)
                    LabelStartupMelding2.Text = "Checking converter type..."
                    main.Wacht(500)

                    ' Second step: CommS is called with an empty string and 1000 in place of 100,
                    ' and the ID byte it leaves in Recbuf(0) selects the converter type in the
                    ' chain of checks below.
                    If CommS(5, 1, 1000, "") Then
                        ' Written before the checks on purpose: every matching branch overwrites
                        ' it and leaves the handler, so the text stays visible only when the ID
                        ' matches none of them, and it then shows the received byte as a decimal
                        ' number, for example 48 for &H30.
                        LabelStartupMelding2.Text = "Device (ID = " & Recbuf(0) & ") is not supported yet, please update TSConfig software"

                        ' Each ID branch follows the same pattern: mark Connected, record
                        ' ConverterType, raise DontCheckAvailableComPorts so timer ticks stop
                        ' checking, show the type and port on main's status strip, then close the
                        ' form. Exit Sub skips the Close at the end of the Try, so main.SerPort
                        ' stays open on this port after the form is gone.
                        If Recbuf(0) = &H36 Then
                            Connected = True

                            LabelStartupMelding2.Text = "Connecting TS800..."
                            ConverterType = "TS800"
                            DontCheckAvailableComPorts = True
                            main.ToolStripStatusConverterType.Text = ConverterType
                            main.ToolStripStatusLabelCOMpoort.Visible = True
                            main.ToolStripStatusLabelCOMpoort.Text = ComPoort
                            main.ToolStripStatusConnect.Visible = True
                            main.Wacht(700)
                            LabelStartupMelding.Text = ""
                            Me.Close()
                            Exit Sub
                        End If
                        If Recbuf(0) = &H47 Then
                            Connected = True

                            LabelStartupMelding2.Text = "Connecting TS800C..."
                            ConverterType = "TS800C"
                            DontCheckAvailableComPorts = True
                            main.ToolStripStatusConverterType.Text = ConverterType
                            main.ToolStripStatusLabelCOMpoort.Visible = True
                            main.ToolStripStatusLabelCOMpoort.Text = ComPoort
                            main.ToolStripStatusConnect.Visible = True
                            main.Wacht(700)
                            LabelStartupMelding.Text = ""
                            Me.Close()
                            Exit Sub
                        End If
                        If Recbuf(0) = &H59 Then
                            Connected = True

                            LabelStartupMelding2.Text = "Connecting TS800C2..."
                            ConverterType = "TS800C2"
                            DontCheckAvailableComPorts = True
                            main.ToolStripStatusConverterType.Text = ConverterType
                            main.ToolStripStatusLabelCOMpoort.Visible = True
                            main.ToolStripStatusLabelCOMpoort.Text = ComPoort
                            main.ToolStripStatusConnect.Visible = True
                            main.Wacht(700)
                            LabelStartupMelding.Text = ""
                            Me.Close()
                            Exit Sub
                        End If
                        If Recbuf(0) = &H6C Then
                            Connected = True

                            LabelStartupMelding2.Text = "Connecting TS800C3..."
                            ConverterType = "TS800C3"
                            DontCheckAvailableComPorts = True
                            main.ToolStripStatusConverterType.Text = ConverterType
                            main.ToolStripStatusLabelCOMpoort.Visible = True
                            main.ToolStripStatusLabelCOMpoort.Text = ComPoort
                            main.ToolStripStatusConnect.Visible = True
                            main.Wacht(700)
                            LabelStartupMelding.Text = ""
                            Me.Close()
                            Exit Sub
                        End If
                        ' This ID shows its own status text but stores the same ConverterType,
                        ' TS800C3, as the &H6C branch above.
                        If Recbuf(0) = &H71 Then
                            Connected = True

                            LabelStartupMelding2.Text = "Connecting TS800C5..."
                            ConverterType = "TS800C3"
                            DontCheckAvailableComPorts = True
                            main.ToolStripStatusConverterType.Text = ConverterType
                            main.ToolStripStatusLabelCOMpoort.Visible = True
                            main.ToolStripStatusLabelCOMpoort.Text = ComPoort
                            main.ToolStripStatusConnect.Visible = True
                            main.Wacht(700)
                            LabelStartupMelding.Text = ""
                            Me.Close()
                            Exit Sub
                        End If

                        If Recbuf(0) = &H70 Then
                            Connected = True

                            LabelStartupMelding2.Text = "Connecting TSEV1000..."
                            ConverterType = "TSEV1000"
                            DontCheckAvailableComPorts = True
                            main.ToolStripStatusConverterType.Text = ConverterType
                            main.ToolStripStatusLabelCOMpoort.Visible = True
                            main.ToolStripStatusLabelCOMpoort.Text = ComPoort
                            main.ToolStripStatusConnect.Visible = True
                            main.Wacht(700)
                            LabelStartupMelding.Text = ""
                            Me.Close()
                            Exit Sub
                        End If


                        ' Besides ConverterType, this branch sets TS4002type, which tells TS4002
                        ' and TS4003 apart while both share ConverterType "TS4002".
                        If Recbuf(0) = &H57 Then
                            Connected = True

                            LabelStartupMelding2.Text = "Connecting TS4002..."
                            ConverterType = "TS4002"
                            TS4002type = "TS4002"
                            DontCheckAvailableComPorts = True
                            main.ToolStripStatusConverterType.Text = ConverterType
                            main.ToolStripStatusLabelCOMpoort.Visible = True
                            main.ToolStripStatusLabelCOMpoort.Text = ComPoort
                            main.ToolStripStatusConnect.Visible = True
                            main.Wacht(700)
                            LabelStartupMelding.Text = ""
                            Me.Close()
                            Exit Sub
                        End If

                        ' &H62 keeps ConverterType at TS4002 but records TS4003 in TS4002type, and
                        ' the status strip shows TS4002type instead of ConverterType, so the user
                        ' sees TS4003.
                        If Recbuf(0) = &H62 Then
                            Connected = True

                            LabelStartupMelding2.Text = "Connecting TS4003..."
                            ConverterType = "TS4002"
                            TS4002type = "TS4003"
                            DontCheckAvailableComPorts = True
                            main.ToolStripStatusConverterType.Text = TS4002type
                            main.ToolStripStatusLabelCOMpoort.Visible = True
                            main.ToolStripStatusLabelCOMpoort.Text = ComPoort
                            main.ToolStripStatusConnect.Visible = True
                            main.Wacht(700)
                            LabelStartupMelding.Text = ""
                            Me.Close()
                            Exit Sub
                        End If

                        ' Two ID bytes, &H43 and &H55, both lead to TS1600. Or does not
                        ' short-circuit, but both sides only read Recbuf(0), so evaluating both
                        ' makes no difference.
                        If Recbuf(0) = &H43 Or Recbuf(0) = &H55 Then
                            Connected = True

                            LabelStartupMelding2.Text = "Connecting TS1600..."
                            ConverterType = "TS1600"
                            DontCheckAvailableComPorts = True
                            main.ToolStripStatusConverterType.Text = ConverterType
                            main.ToolStripStatusLabelCOMpoort.Visible = True
                            main.ToolStripStatusLabelCOMpoort.Text = ComPoort
                            main.ToolStripStatusConnect.Visible = True
                            main.Wacht(700)
                            LabelStartupMelding.Text = ""
                            Me.Close()
                            Exit Sub
                        End If
                        If Recbuf(0) = &H61 Then
                            Connected = True

                            LabelStartupMelding2.Text = "Connecting TS16002..."
                            ConverterType = "TS16002"
                            DontCheckAvailableComPorts = True
                            main.ToolStripStatusConverterType.Text = ConverterType
                            main.ToolStripStatusLabelCOMpoort.Visible = True
                            main.ToolStripStatusLabelCOMpoort.Text = ComPoort
                            main.ToolStripStatusConnect.Visible = True
                            main.Wacht(700)
                            LabelStartupMelding.Text = ""
                            Me.Close()
                            Exit Sub
                        End If


                        If Recbuf(0) = &H3F Then
                            Connected = True

                            LabelStartupMelding2.Text = "Connecting TS400..."
                            ConverterType = "TS400"
                            DontCheckAvailableComPorts = True
                            main.ToolStripStatusConverterType.Text = ConverterType
                            main.ToolStripStatusLabelCOMpoort.Visible = True
                            main.ToolStripStatusLabelCOMpoort.Text = ComPoort
                            main.ToolStripStatusConnect.Visible = True
                            main.Wacht(700)
                            LabelStartupMelding.Text = ""
                            Me.Close()
                            Exit Sub
                        End If
                        ' TS200 and TS100 can be connected here although the demo list built in
                        ' Load has no entry for them.
                        If Recbuf(0) = &H49 Then
                            Connected = True

                            LabelStartupMelding2.Text = "Connecting TS200..."
                            ConverterType = "TS200"
                            DontCheckAvailableComPorts = True
                            main.ToolStripStatusConverterType.Text = ConverterType
                            main.ToolStripStatusLabelCOMpoort.Visible = True
                            main.ToolStripStatusLabelCOMpoort.Text = ComPoort
                            main.ToolStripStatusConnect.Visible = True
                            main.Wacht(700)
                            LabelStartupMelding.Text = ""
                            Me.Close()
                            Exit Sub
                        End If
                        If Recbuf(0) = &H52 Then
                            Connected = True

                            LabelStartupMelding2.Text = "Connecting TS100..."
                            ConverterType = "TS100"
                            DontCheckAvailableComPorts = True
                            main.ToolStripStatusConverterType.Text = ConverterType
                            main.ToolStripStatusLabelCOMpoort.Visible = True
                            main.ToolStripStatusLabelCOMpoort.Text = ComPoort
                            main.ToolStripStatusConnect.Visible = True
                            main.Wacht(700)
                            LabelStartupMelding.Text = ""
                            Me.Close()
                            Exit Sub
                        End If
                    Else
                        ' Reached when the second CommS call returns False; this message replaces
                        ' the earlier status and the port is then closed below.
                        main.Wacht(500)
                        LabelStartupMelding2.Text = "Converter type unknown."
                    End If

                End If
            End If
            ' Every failed exchange ends here with the port closed, so the next attempt, by button
            ' or by timer, can set the name and buffer size again.
            If main.SerPort.IsOpen Then main.SerPort.Close()

        Catch ex As Exception
            ' Closes the port if Open had already succeeded before the failure, then reports
            ' ex.Message in an information box.
            If main.SerPort.IsOpen Then main.SerPort.Close()
            MsgBox("Error during connect." & vbCrLf & "This is the Windows error message:" & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Information)
        End Try
        ' The selection is cleared after any attempt that did not close the form, so a fresh pick
        ' in ListBox1 is needed; ButtonConnect stays disabled from the top of this handler until
        ' ListBox1_SelectedIndexChanged enables it again.
        lblSelectie.Text = ""


    End Sub

    ''' <summary>
    ''' Copies the chosen port name into lblSelectie, which ButtonConnect_Click and boot mode read,
    ''' and enables ButtonConnect. When the list is cleared SelectedItem becomes Nothing, and VB
    ''' compares Nothing as equal to an empty string, so the handler returns without touching the
    ''' label.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        If ListBox1.SelectedItem = "" Then Exit Sub
        lblSelectie.Text = ListBox1.SelectedItem
        ButtonConnect.Enabled = True
        ButtonConnect.Focus()
        LabelStartupMelding.Text = "Please select the converter COM port and connect..."
    End Sub

    ''' <summary>
    ''' Acts only when the demo option becomes checked, not when it is unchecked; enabling the combo
    ''' box and ButtonDemo and giving ButtonDemo focus lets the B and D keys reach
    ''' ButtonDemo_KeyDown.
    ''' </summary>
    Private Sub RadioButtonDemo_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonDemo.CheckedChanged
        If Not RadioButtonDemo.Checked Then Exit Sub
        LabelStartupMelding.Text = "Please select the converter type and click start..."
        ComboBoxConverterType.Enabled = True
        ButtonDemo.Enabled = True
        ButtonDemo.Focus()
    End Sub

    ''' <summary>
    ''' Starts demonstration or boot mode for the type chosen in ComboBoxConverterType without
    ''' talking to any device. The combo box and button are disabled first to block a second start;
    ''' the boot-mode check below re-enables them if it refuses.
    ''' </summary>
    Private Sub ButtonDemo_Click(sender As Object, e As EventArgs) Handles ButtonDemo.Click
        ButtonDemo.Enabled = False
        ComboBoxConverterType.Enabled = False
        LabelStartupMelding.Text = ""

        main.Wacht(50)

        'Check if demomode or bootmode; preselect com port for bootmode
        If main.ConnectMode = "boot" Then
            ' Boot mode needs a port: "-" is the placeholder from Load and list refreshes, and ""
            ' is what connect attempts and automatic mode leave, so either means no port is
            ' chosen. Demonstration mode skips this check and never sets ComPoort.
            If lblSelectie.Text = "-" Or lblSelectie.Text = "" Then
                LabelStartupMelding.Text = "Please select the COM port first..."
                ButtonDemo.Enabled = True
                ComboBoxConverterType.Enabled = True
                Exit Sub
            End If
        End If

        ' Demo /  boot mode
        If ComboBoxConverterType.SelectedIndex = 0 Then

            ' SelectedIndex follows the order of the items added in Load: 0 TS400, 1 TS4002, 2
            ' TS800C, 3 TS800C2, 4 TS800C3, 5 TS1600, 6 TS16002, 7 TSEV1000. Each branch sets
            ' ConverterType and a fixed main.softwareversie string, sets main.DemoMode True in
            ' both modes, and closes the form.
            If main.ConnectMode = "boot" Then
                ComPoort = lblSelectie.Text
                LabelStartupMelding.Text = "Bootmode TS400..."
            Else
                LabelStartupMelding.Text = "Demonstration mode TS400..."
            End If
            ConverterType = "TS400"
            ' main.softwareversie gets a fixed string per type here because no device is asked for
            ' one in this mode.
            main.softwareversie = "ts04v18"
            ButtonConnect.Enabled = False
            ' lblSelectie is cleared only after ComPoort has been copied from it, so boot mode
            ' keeps the port while the label no longer shows a selection.
            lblSelectie.Text = ""
            main.DemoMode = True
            main.Wacht(500)
            Me.Close()

        ElseIf ComboBoxConverterType.SelectedIndex = 1 Then
            If main.ConnectMode = "boot" Then
                ComPoort = lblSelectie.Text
                LabelStartupMelding.Text = "Bootmode TS4002..."
            Else
                LabelStartupMelding.Text = "Demonstration mode TS4002..."
            End If
            ConverterType = "TS4002"
            main.softwareversie = "ts42v10"
            ' TS4002 is the only demo type that also sets TS4002type, matching what the &H57 ID
            ' does in a real connect.
            TS4002type = "TS4002"
            ButtonConnect.Enabled = False
            lblSelectie.Text = ""
            main.DemoMode = True
            main.Wacht(500)
            Me.Close()

        ElseIf ComboBoxConverterType.SelectedIndex = 2 Then
            If main.ConnectMode = "boot" Then
                ComPoort = lblSelectie.Text
                LabelStartupMelding.Text = "Bootmode TS800C..."
            Else
                LabelStartupMelding.Text = "Demonstration mode TS800C..."
            End If
            ConverterType = "TS800C"
            main.softwareversie = "tsc08v15"
            ButtonConnect.Enabled = False
            lblSelectie.Text = ""
            main.DemoMode = True
            main.Wacht(500)
            Me.Close()

        ElseIf ComboBoxConverterType.SelectedIndex = 3 Then
            If main.ConnectMode = "boot" Then
                ComPoort = lblSelectie.Text
                LabelStartupMelding.Text = "Bootmode TS800C2..."
            Else
                LabelStartupMelding.Text = "Demonstration mode TS800C2..."
            End If
            ConverterType = "TS800C2"
            main.softwareversie = "tsc82v10"
            ButtonConnect.Enabled = False
            lblSelectie.Text = ""
            main.DemoMode = True
            main.Wacht(500)
            Me.Close()

        ElseIf ComboBoxConverterType.SelectedIndex = 4 Then
            If main.ConnectMode = "boot" Then
                ComPoort = lblSelectie.Text
                LabelStartupMelding.Text = "Bootmode TS800C3..."
            Else
                LabelStartupMelding.Text = "Demonstration mode TS800C3..."
            End If
            ConverterType = "TS800C3"
            main.softwareversie = "tsc83v10"
            ButtonConnect.Enabled = False
            lblSelectie.Text = ""
            main.DemoMode = True
            main.Wacht(500)
            Me.Close()

        ElseIf ComboBoxConverterType.SelectedIndex = 5 Then
            If main.ConnectMode = "boot" Then
                ComPoort = lblSelectie.Text
                LabelStartupMelding.Text = "Bootmode TS1600..."
            Else
                LabelStartupMelding.Text = "Demonstration mode TS1600..."
            End If
            ConverterType = "TS1600"
            main.softwareversie = "ts16v11"
            ButtonConnect.Enabled = False
            lblSelectie.Text = ""
            main.DemoMode = True
            main.Wacht(500)
            Me.Close()

        ElseIf ComboBoxConverterType.SelectedIndex = 6 Then
            If main.ConnectMode = "boot" Then
                ComPoort = lblSelectie.Text
                LabelStartupMelding.Text = "Bootmode TS16002..."
            Else
                LabelStartupMelding.Text = "Demonstration mode TS16002..."
            End If
            ConverterType = "TS16002"
            main.softwareversie = "ts162v10"
            ButtonConnect.Enabled = False
            lblSelectie.Text = ""
            main.DemoMode = True
            main.Wacht(500)
            Me.Close()

        ElseIf ComboBoxConverterType.SelectedIndex = 7 Then
            If main.ConnectMode = "boot" Then
                ComPoort = lblSelectie.Text
                LabelStartupMelding.Text = "Bootmode TSEV1000..."
            Else
                LabelStartupMelding.Text = "Demonstration mode TSEV1000..."
            End If
            ConverterType = "TSEV1000"
            main.softwareversie = "tse10v10"
            ButtonConnect.Enabled = False
            lblSelectie.Text = ""
            main.DemoMode = True
            main.Wacht(500)
            Me.Close()

        Else
            ' With no item selected SelectedIndex is -1 and the handler returns, leaving
            ' ButtonDemo and the combo box disabled.
            Exit Sub
        End If

    End Sub
    Private Sub ComboBoxConverterType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxConverterType.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Switching to automatic mode clears the manual selection and disables ButtonConnect; the
    ''' search itself starts on the next timer tick, when CheckAvailableComPorts sees this option
    ''' checked.
    ''' </summary>
    Private Sub RadioButtonCOMauto_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonCOMauto.CheckedChanged
        If RadioButtonCOMauto.Checked Then
            LabelStartupMelding.Text = "Searching for converter..."
            ButtonConnect.Enabled = False
            lblSelectie.Text = ""

        End If
    End Sub

    ''' <summary>
    ''' Also runs from Load, where this option is checked first. The second status line is cleared
    ''' so text left by an automatic scan disappears.
    ''' </summary>
    Private Sub RadioButtonCOMmanual_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonCOMmanual.CheckedChanged
        If RadioButtonCOMmanual.Checked Then
            LabelStartupMelding.Text = "Please select the converter COM port and connect..."
            LabelStartupMelding2.Text = ""
        End If
    End Sub


    ''' <summary>
    ''' Errors from starting the browser are caught and shown as a fixed message rather than left
    ''' unhandled.
    ''' </summary>
    Private Sub LinkLabelCP2102_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelCP2102.LinkClicked
        Try
            VisitLink()
        Catch ex As Exception
            MessageBox.Show("Unable to open the link that was clicked.")
        End Try

    End Sub
    ''' <summary>
    ''' Marks the link as visited before asking the shell to open the address in the default
    ''' browser; if Process.Start throws, the link stays marked.
    ''' </summary>
    Private Sub VisitLink()
        ' Change the color of the link text by setting LinkVisited
        ' to True.

        LinkLabelCP2102.LinkVisited = True
        'Call the Process.Start method to open the default browser
        'with a URL:
        System.Diagnostics.Process.Start("http://www.sylavik.example")
    End Sub

    ''' <summary>
    ''' Same pattern as the first link: the call is wrapped so a failure to start the browser shows
    ''' a short message.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            VisitLink2()
        Catch ex As Exception
            MessageBox.Show("Unable to open the link that was clicked.")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the second address the same way after marking LinkLabel1 visited.
    ''' </summary>
    Private Sub VisitLink2()
        ' Change the color of the link text by setting LinkVisited
        ' to True.

        LinkLabel1.LinkVisited = True
        'Call the Process.Start method to open the default browser
        'with a URL:
        System.Diagnostics.Process.Start("https://www.silabs.com/products/development-tools/software/usb-to-uart-bridge-vcp-drivers")

    End Sub

    ''' <summary>
    ''' Called from the timer on every tick that DontCheckAvailableComPorts allows. When connected
    ''' it only watches that ComPoort is still listed; otherwise it keeps the manual list current
    ''' or, in automatic mode, tries every port in turn with the same two-step exchange as
    ''' ButtonConnect_Click.
    ''' </summary>
    Sub CheckAvailableComPorts()

        ' check connection
        If Connected Then
            ' A connected port that vanishes from SerialPortNames, such as after unplugging the
            ' cable, sets Connected back to False; as long as the name is found the method returns
            ' at once.
            For Each sp As String In My.Computer.Ports.SerialPortNames
                If sp = ComPoort Then
                    Exit Sub
                End If
                ' Stops checking if the program is closing, leaving Connected unchanged.
                If ApplicationIsClosing Then Exit Sub
            Next
            Connected = False
        Else
            ' Check available com ports
            If RadioButtonCOMmanual.Checked Then
                ' Manual mode sets IgnoreTimeOut False, while automatic mode sets it True before
                ' its exchanges.
                Module1.IgnoreTimeOut = False
                ListBox1.Enabled = True
                LabelStartupMelding2.Text = ""
                Dim COMcount As Integer
                ' Only the number of ports is compared with main.ComCount, so the list is rebuilt
                ' when a port appears or disappears, for example 3 ports becoming 4, but not when
                ' one name replaces another at equal count. A rebuild drops the selection back to
                ' "-" and disables ButtonConnect, since the chosen port may be gone.
                COMcount = My.Computer.Ports.SerialPortNames.Count
                If main.ComCount <> COMcount Then
                    ListBox1.Items.Clear()
                    For Each sp As String In My.Computer.Ports.SerialPortNames
                        ListBox1.Items.Add(sp)
                    Next
                    lblSelectie.Text = "-"
                    ButtonConnect.Enabled = False

                    main.ComCount = COMcount
                    ' DoEvents lets the form repaint the new list within this tick.
                    Application.DoEvents()
                End If
            End If
            If RadioButtonCOMauto.Checked Then
                ' The list is disabled so the user cannot pick a port during the search. The flag
                ' stays raised for the whole scan, so ticks arriving while DoEvents pumps messages
                ' return at once instead of starting a second scan on the same SerialPort.
                ListBox1.Enabled = False
                DontCheckAvailableComPorts = True
                IgnoreTimeOut = True
                Dim COMcount As Integer
                ' The list is refreshed by the same count rule as in manual mode, but lblSelectie
                ' and ButtonConnect are left alone.
                COMcount = My.Computer.Ports.SerialPortNames.Count
                If main.ComCount <> COMcount Then
                    ListBox1.Items.Clear()
                    For Each sp As String In My.Computer.Ports.SerialPortNames
                        ListBox1.Items.Add(sp)
                    Next

                    main.ComCount = COMcount
                    Application.DoEvents()

                End If

                ' Search all available COM ports
                For Each sp As String In My.Computer.Ports.SerialPortNames
                    ' Lets the user stop the scan by choosing manual mode; the check runs before
                    ' each port, so the port being tried is finished first.
                    If RadioButtonCOMmanual.Checked Then Exit For

                    ' Each port gets its own Try, so a port that cannot be opened or throws during
                    ' the exchange is closed in the Catch and the scan moves on to the next name
                    ' without a message.
                    Try
                        ' ComPoort is overwritten for every port tried, so after a scan that finds
                        ' nothing it holds the last name tested.
                        ComPoort = sp
                        LabelStartupMelding2.Text = "Testing port: " & ComPoort

                        main.SerPort.ReadBufferSize = 8192
                        main.SerPort.PortName = ComPoort
                        main.SerPort.BaudRate = Module1.BaudRateValue
                        main.SerPort.DtrEnable = True
                        main.SerPort.RtsEnable = True
                        main.SerPort.Open()
                        RecCount = main.SerPort.BytesToRead
                        For a = 1 To RecCount
                            main.SerPort.ReadByte()
                        Next
                        ' Leaves the whole method, not just the loop, so
                        ' DontCheckAvailableComPorts stays raised and no further ticks scan while
                        ' the program closes.
                        If ApplicationIsClosing Then Exit Sub
                        If CommS(1, 1, 100, Chr(5)) Then
                            Connected = False
                            If Recbuf(0) = &H4 Then

                                LabelStartupMelding2.Text = "Device found..."
                                main.Wacht(500)

                                LabelStartupMelding2.Text = "Checking converter type..."
                                main.Wacht(500)

                                ' Same second step as in ButtonConnect_Click: the ID byte left in
                                ' Recbuf(0) picks the converter type below.
                                If CommS(5, 1, 1000, "") Then
                                    LabelStartupMelding2.Text = "Device (ID = " & Recbuf(0) & ") is not supported yet, please update TSConfig software"

                                    ' These ID branches match those in ButtonConnect_Click, except
                                    ' that they also copy ComPoort into lblSelectie for the status
                                    ' strip and leave with Exit For, which skips the Close below
                                    ' and keeps main.SerPort open on the found port. They do not
                                    ' set DontCheckAvailableComPorts; Connected being True sends
                                    ' later ticks to the watch branch instead.
                                    If Recbuf(0) = &H36 Then
                                        Connected = True
                                        LabelStartupMelding2.Text = "Connecting TS800..."
                                        ConverterType = "TS800"

                                        main.ToolStripStatusConverterType.Text = ConverterType
                                        lblSelectie.Text = ComPoort
                                        main.ToolStripStatusLabelCOMpoort.Visible = True
                                        main.ToolStripStatusLabelCOMpoort.Text = lblSelectie.Text
                                        main.ToolStripStatusConnect.Visible = True
                                        main.Wacht(700)
                                        LabelStartupMelding.Text = ""
                                        Me.Close()
                                        Exit For

                                    End If

                                    If Recbuf(0) = &H47 Then
                                        Connected = True
                                        LabelStartupMelding2.Text = "Connecting TS800C..."
                                        ConverterType = "TS800C"

                                        main.ToolStripStatusConverterType.Text = ConverterType
                                        lblSelectie.Text = ComPoort
                                        main.ToolStripStatusLabelCOMpoort.Visible = True
                                        main.ToolStripStatusLabelCOMpoort.Text = lblSelectie.Text
                                        main.ToolStripStatusConnect.Visible = True
                                        main.Wacht(700)
                                        LabelStartupMelding.Text = ""
                                        Me.Close()
                                        Exit For

                                    End If

                                    If Recbuf(0) = &H59 Then
                                        Connected = True
                                        LabelStartupMelding2.Text = "Connecting TS800C2..."
                                        ConverterType = "TS800C2"

                                        main.ToolStripStatusConverterType.Text = ConverterType
                                        lblSelectie.Text = ComPoort
                                        main.ToolStripStatusLabelCOMpoort.Visible = True
                                        main.ToolStripStatusLabelCOMpoort.Text = lblSelectie.Text
                                        main.ToolStripStatusConnect.Visible = True
                                        main.Wacht(700)
                                        LabelStartupMelding.Text = ""
                                        Me.Close()
                                        Exit For

                                    End If

                                    If Recbuf(0) = &H6C Then
                                        Connected = True
                                        LabelStartupMelding2.Text = "Connecting TS800C3..."
                                        ConverterType = "TS800C3"

                                        main.ToolStripStatusConverterType.Text = ConverterType
                                        lblSelectie.Text = ComPoort
                                        main.ToolStripStatusLabelCOMpoort.Visible = True
                                        main.ToolStripStatusLabelCOMpoort.Text = lblSelectie.Text
                                        main.ToolStripStatusConnect.Visible = True
                                        main.Wacht(700)
                                        LabelStartupMelding.Text = ""
                                        Me.Close()
                                        Exit For

                                    End If

                                    If Recbuf(0) = &H71 Then
                                        Connected = True
                                        LabelStartupMelding2.Text = "Connecting TS800C5..."
                                        ConverterType = "TS800C3"

                                        main.ToolStripStatusConverterType.Text = ConverterType
                                        lblSelectie.Text = ComPoort
                                        main.ToolStripStatusLabelCOMpoort.Visible = True
                                        main.ToolStripStatusLabelCOMpoort.Text = lblSelectie.Text
                                        main.ToolStripStatusConnect.Visible = True
                                        main.Wacht(700)
                                        LabelStartupMelding.Text = ""
                                        Me.Close()
                                        Exit For

                                    End If


                                    If Recbuf(0) = &H70 Then
                                        Connected = True
                                        LabelStartupMelding2.Text = "Connecting TSEV1000..."
                                        ConverterType = "TSEV1000"

                                        main.ToolStripStatusConverterType.Text = ConverterType
                                        lblSelectie.Text = ComPoort
                                        main.ToolStripStatusLabelCOMpoort.Visible = True
                                        main.ToolStripStatusLabelCOMpoort.Text = lblSelectie.Text
                                        main.ToolStripStatusConnect.Visible = True
                                        main.Wacht(700)
                                        LabelStartupMelding.Text = ""
                                        Me.Close()
                                        Exit For

                                    End If
                                    If Recbuf(0) = &H57 Then
                                        Connected = True
                                        LabelStartupMelding2.Text = "Connecting TS4002..."
                                        ConverterType = "TS4002"
                                        TS4002type = "TS4002"
                                        main.ToolStripStatusConverterType.Text = ConverterType
                                        lblSelectie.Text = ComPoort
                                        main.ToolStripStatusLabelCOMpoort.Visible = True
                                        main.ToolStripStatusLabelCOMpoort.Text = lblSelectie.Text
                                        main.ToolStripStatusConnect.Visible = True
                                        main.Wacht(700)
                                        LabelStartupMelding.Text = ""
                                        Me.Close()
                                        Exit For

                                    End If

                                    If Recbuf(0) = &H62 Then
                                        Connected = True
                                        LabelStartupMelding2.Text = "Connecting TS4003..."
                                        ConverterType = "TS4002"
                                        TS4002type = "TS4003"
                                        main.ToolStripStatusConverterType.Text = TS4002type
                                        lblSelectie.Text = ComPoort
                                        main.ToolStripStatusLabelCOMpoort.Visible = True
                                        main.ToolStripStatusLabelCOMpoort.Text = lblSelectie.Text
                                        main.ToolStripStatusConnect.Visible = True
                                        main.Wacht(700)
                                        LabelStartupMelding.Text = ""
                                        Me.Close()
                                        Exit For

                                    End If

                                    If Recbuf(0) = &H43 Or Recbuf(0) = &H55 Then
                                        Connected = True
                                        LabelStartupMelding2.Text = "Connecting TS1600..."
                                        ConverterType = "TS1600"

                                        main.ToolStripStatusConverterType.Text = ConverterType
                                        lblSelectie.Text = ComPoort
                                        main.ToolStripStatusLabelCOMpoort.Visible = True
                                        main.ToolStripStatusLabelCOMpoort.Text = lblSelectie.Text
                                        main.ToolStripStatusConnect.Visible = True
                                        main.Wacht(700)
                                        LabelStartupMelding.Text = ""
                                        Me.Close()
                                        Exit For

                                    End If

                                    If Recbuf(0) = &H61 Then
                                        Connected = True
                                        LabelStartupMelding2.Text = "Connecting TS16002..."
                                        ConverterType = "TS16002"
                                        main.ToolStripStatusConverterType.Text = ConverterType
                                        lblSelectie.Text = ComPoort
                                        main.ToolStripStatusLabelCOMpoort.Visible = True
                                        main.ToolStripStatusLabelCOMpoort.Text = lblSelectie.Text
                                        main.ToolStripStatusConnect.Visible = True
                                        main.Wacht(700)
                                        LabelStartupMelding.Text = ""
                                        Me.Close()
                                        Exit For

                                    End If
                                    If Recbuf(0) = &H3F Then
                                        Connected = True
                                        LabelStartupMelding2.Text = "Connecting TS400..."
                                        ConverterType = "TS400"
                                        main.ToolStripStatusConverterType.Text = ConverterType
                                        lblSelectie.Text = ComPoort
                                        main.ToolStripStatusLabelCOMpoort.Visible = True
                                        main.ToolStripStatusLabelCOMpoort.Text = lblSelectie.Text
                                        main.ToolStripStatusConnect.Visible = True
                                        main.Wacht(700)
                                        LabelStartupMelding.Text = ""
                                        Me.Close()
                                        Exit For

                                    End If
                                    If Recbuf(0) = &H49 Then
                                        Connected = True
                                        LabelStartupMelding2.Text = "Connecting TS200..."
                                        ConverterType = "TS200"
                                        main.ToolStripStatusConverterType.Text = ConverterType
                                        lblSelectie.Text = ComPoort
                                        main.ToolStripStatusLabelCOMpoort.Visible = True
                                        main.ToolStripStatusLabelCOMpoort.Text = lblSelectie.Text
                                        main.ToolStripStatusConnect.Visible = True
                                        main.Wacht(700)
                                        LabelStartupMelding.Text = ""
                                        Me.Close()
                                        Exit For

                                    End If
                                    If Recbuf(0) = &H52 Then
                                        Connected = True
                                        LabelStartupMelding2.Text = "Connecting TS100..."
                                        ConverterType = "TS100"
                                        main.ToolStripStatusConverterType.Text = ConverterType
                                        lblSelectie.Text = ComPoort
                                        main.ToolStripStatusLabelCOMpoort.Visible = True
                                        main.ToolStripStatusLabelCOMpoort.Text = lblSelectie.Text
                                        main.ToolStripStatusConnect.Visible = True
                                        main.Wacht(700)
                                        LabelStartupMelding.Text = ""
                                        Me.Close()
                                        Exit For

                                    End If
                                Else
                                    ' When the ID request fails and the user has meanwhile chosen
                                    ' manual mode, the port is closed and the scan stops;
                                    ' otherwise the message is shown and the scan goes on to the
                                    ' next port.
                                    If RadioButtonCOMmanual.Checked Then
                                        If main.SerPort.IsOpen Then main.SerPort.Close()
                                        Exit For
                                    Else
                                        main.Wacht(500)
                                        LabelStartupMelding2.Text = "Converter type unknown."
                                    End If
                                End If
                            End If
                        Else
                            ' Reached when the first CommS call fails; if manual mode has been
                            ' chosen the port is closed and the scan stops, otherwise the port is
                            ' closed at the end of this iteration.
                            If RadioButtonCOMmanual.Checked Then
                                If main.SerPort.IsOpen Then main.SerPort.Close()
                                Exit For
                            End If
                        End If
                        ' Closes the port after any failed exchange so the next iteration can
                        ' change PortName and ReadBufferSize.
                        If main.SerPort.IsOpen Then main.SerPort.Close()
                    Catch ex As Exception
                        If main.SerPort.IsOpen Then main.SerPort.Close()

                    End Try
                Next

                ' Lowered after the loop however it ended, by a match, by switching to manual mode
                ' or by running out of ports. With no match and automatic mode still chosen, the
                ' next tick starts a fresh scan of all ports.
                DontCheckAvailableComPorts = False

            End If
        End If
    End Sub

    ''' <summary>
    ''' Each tick sets the interval to 500 ms, replacing the 200 ms used for the first tick from
    ''' Load. The flag test keeps ticks from running the check while Load is setting up, while an
    ''' automatic scan is in progress, or after ButtonConnect_Click has connected.
    ''' </summary>
    Private Sub TimerCheckAvailableComPorts_Tick(sender As Object, e As EventArgs) Handles TimerCheckAvailableComPorts.Tick
        TimerCheckAvailableComPorts.Interval = 500
        If DontCheckAvailableComPorts Then Exit Sub
        CheckAvailableComPorts()
    End Sub

    ''' <summary>
    ''' Switches between demonstration and boot mode: pressing B or D while ButtonDemo has focus
    ''' changes main.ConnectMode and the radio button text, and ButtonDemo_Click reads ConnectMode
    ''' to decide whether a COM port is required. Other keys change nothing.
    ''' </summary>
    Private Sub ButtonDemo_KeyDown(sender As Object, e As KeyEventArgs) Handles ButtonDemo.KeyDown
        ' Determine if 'b' was pressed to enter bootmode
        If e.KeyCode = Keys.B Then
            RadioButtonDemo.Text = "Bootloader:"
            main.ConnectMode = "boot"
        ElseIf e.KeyCode = Keys.D Then
            RadioButtonDemo.Text = "Demonstration mode:"
            main.ConnectMode = "normal"
        End If
    End Sub

    ''' <summary>
    ''' Click is handled as well as CheckedChanged because clicking an option that is already
    ''' checked raises no CheckedChanged, yet an earlier ButtonDemo_Click may have disabled the
    ''' combo box and ButtonDemo; this re-enables them and puts focus on ButtonDemo for the B and D
    ''' keys.
    ''' </summary>
    Private Sub RadioButtonDemo_Click(sender As Object, e As EventArgs) Handles RadioButtonDemo.Click
        ComboBoxConverterType.Enabled = True
        ButtonDemo.Enabled = True
        ButtonDemo.Focus()
    End Sub
End Class
