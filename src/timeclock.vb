''' <summary>
''' Shows and edits a weekly grid of 24 hour rows by 7 day columns, whose ticks are packed into one
''' byte per hour. It also keeps polling a device over the serial link for its clock time, date and
''' winter/summer flag. After Load, a one-shot timer starts monitor, a loop on the UI thread that
''' calls Application.DoEvents and acts on flags set by the button and timer handlers, so a click
''' only raises a request and the loop does the sending. ShowClockData fills the grid from Clockbuf,
''' and the send and save code reads it back into bytes, with bit n standing for column n. The loop
''' ends when the form closes, when Connected is False, when setting the time fails, or after
''' Get_Data's request fails three times in a row.
''' </summary>
Public Class timeclock
    ''' <summary>
    ''' The request flags are set by click handlers and cleared by monitor's loop when it acts on
    ''' them.
    ''' </summary>
    Private RequestRefresh As Boolean = False
    Private RequestSendSetting As Boolean = False
    ''' <summary>
    ''' Set by FormClosing or by a failed time send; monitor checks it at the end of each pass and
    ''' returns.
    ''' </summary>
    Private Exitloop As Boolean = False
    ''' <summary>
    ''' Raised by each TimerStatus tick to tell the loop that a status poll is due.
    ''' </summary>
    Private TimerStatFlag As Boolean = False
    Private RequestGelijkZetten As Boolean = False

    Private Sub timeclock_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Application.DoEvents()
        DataGridView1.Visible = False
        Exitloop = False

        ' Monitor is started from a timer tick rather than from here so that Load can return and
        ' the form can appear; the monitor call does not return until its loop ends.
        TimerAppStart.Interval = 500
        TimerAppStart.Enabled = True
        TimerAppStart.Start()

    End Sub

    Private Sub timeclock_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        DataGridView1.Visible = False
        ' This only asks the loop to stop; monitor sees it at the end of its current pass.
        Exitloop = True
    End Sub

    ''' <summary>
    ''' Builds the grid, then loops with DoEvents, handling each pending request once per pass in
    ''' this order: refresh, send settings, set time, status poll.
    ''' </summary>
    Private Sub monitor()


        ' main.IgnoreChange stays raised while code fills the grid, so CellValueChanged does not
        ' treat those writes as user edits that enable Send and Refresh.
        main.IgnoreChange = True
        GridStart()
        ShowClockData()
        ButtonRefresh.Enabled = False
        DataGridView1.Enabled = True
        main.IgnoreChange = False

        ' The first poll comes 100 ms after start. Each later poll is rearmed 200 ms after the
        ' previous one is handled, so polls never overlap.
        TimerStatFlag = False
        TimerStatus.Interval = 100
        TimerStatus.Enabled = True
        TimerStatus.Start()

        Do
            ' Lets click and timer handlers run, and those handlers set the flags this loop reads.
            Application.DoEvents()

            If RequestRefresh = True Then
                RequestRefresh = False

                ' The grid and groups are locked while reloading. Send and Refresh stay disabled
                ' until a user edit enables them again through CellValueChanged.
                GroupBoxClock.Enabled = False
                GroupBoxTime.Enabled = False
                DataGridView1.Enabled = False
                ButtonRefresh.Enabled = False
                ButtonSendSettings.Enabled = False
                Application.DoEvents()
                main.IgnoreChange = True
                main.LoadClockData()
                ShowClockData()
                main.Wacht(100)
                main.IgnoreChange = False

                GroupBoxClock.Enabled = True
                GroupBoxClock.Focus()
                GroupBoxTime.Enabled = True
                DataGridView1.Enabled = True
            End If


            If RequestSendSetting = True Then

                Dim kol, row As Byte
                Dim maxbit As Byte
                Dim messw As String
                Dim clockbytes As String

                RequestSendSetting = False
                GroupBoxClock.Enabled = False
                DataGridView1.Enabled = False
                GroupBoxTime.Enabled = False
                ButtonRefresh.Enabled = False
                ButtonSendSettings.Enabled = False
                Cursor = Cursors.AppStarting

                ' Packs each hour row into one byte, with bit kol set when column kol holds
                ' CHECKMARK. For example, Monday and Wednesday ticked gives 1 + 4 = 5. Only bits 0
                ' to 6 are used, so a byte is at most 127.
                clockbytes = ""
                row = 0
                Do
                    maxbit = 0
                    kol = 0
                    Do
                        If DataGridView1(kol, row).Value = CHECKMARK Then
                            maxbit += Math.Pow(2, kol)
                        End If
                        kol = kol + 1
                    Loop Until kol > 6
                    clockbytes &= ChrW(maxbit)
                    row = row + 1
                Loop Until row > 23
                ' A final &H1 character follows the 24 hour bytes, making clockbytes 25 characters
                ' long.
                clockbytes &= ChrW(&H1)


                ' The 5-character header plus clockbytes gives 30 characters. In every CommS call
                ' in this file, the first argument equals the length of the message passed.
                messw = "þ" & ChrW(&H4) & ChrW(&H0) & ChrW(&H20) & ChrW(&H19) & clockbytes

                ' The controls disabled above are re-enabled after the send, whether it succeeded
                ' or not, so a failed send can be retried.
                If CommS(30, 1, 200, messw) = True Then
                    ' The second command goes out only when CommS reported the settings send as
                    ' successful; a one-second pause follows before the controls return.
                    main.Wacht(100)
                    CommS(2, 0, 300, "þ" & ChrW(&H39))
                    main.Wacht(1000)
                End If
                GroupBoxClock.Enabled = True
                GroupBoxTime.Enabled = True
                DataGridView1.Enabled = True

                Cursor = Cursors.Default
            End If


            If RequestGelijkZetten = True Then
                Dim dday, dmonth, dyear, dhour, dminute, dsecond, ddayofweek, dwintersummer As Byte
                Dim ddayW, dmonthW As Byte
                Dim dyearW As Integer
                Dim messw As String

                RequestGelijkZetten = False


                ButtonGelijkZetten.Enabled = False


                ' Now is read once so that every field comes from the same instant.
                Dim nu As Date = Now
                ddayW = nu.Day
                dday = DecToHex(ddayW)

                dmonthW = nu.Month
                dmonth = DecToHex(dmonthW)

                ' Only the last two digits of the year are kept: 2024 becomes 24 and 1999 becomes
                ' 99.
                dyearW = nu.Year
                If dyearW > 1999 Then
                    dyearW = dyearW - 2000
                Else
                    dyearW = dyearW - 1900
                End If

                dhour = nu.Hour
                dhour = DecToHex(dhour)

                dminute = nu.Minute
                dminute = DecToHex(dminute)

                dsecond = nu.Second
                dsecond = DecToHex(dsecond)

                ' Shifts DayOfWeek (Sunday 0) to Monday 0 through Sunday 6: Sunday becomes 7 and
                ' then 6, and Monday becomes 0. Get_Data adds 1 back when it picks a weekday name.
                ddayofweek = nu.DayOfWeek
                If ddayofweek = 0 Then ddayofweek = 7
                ddayofweek = ddayofweek - 1
                'wintersummer
                dwintersummer = 1

                ' Months 4 to 9 give 2, and months 1, 2, 11 and 12 keep 1. Because Mod binds
                ' tighter than minus, ddayW minus ((ddayofweek + 1) Mod 7) is the date of the
                ' latest Sunday on or before today. For example, Wednesday 28 March has ddayofweek
                ' 2, and 28 - 3 = 25 gives summertime. Saturday 27 March gives 27 - 6 = 21, so it
                ' stays wintertime.
                If dmonthW < 3 Then
                    'wintertime
                ElseIf dmonthW > 10 Then
                    'wintertime
                ElseIf dmonthW = 3 Then
                    ' March and October both have 31 days, so a Sunday on day 25 or later is the
                    ' last Sunday of the month, and the switch applies from it to the month's end.
                    ' In Get_Data, 1 is shown as wintertime and 2 as summertime.
                    If ddayW >= 25 Then
                        'last sunday
                        If ddayW - (ddayofweek + 1) Mod 7 >= 25 Then dwintersummer = 2
                    End If
                ElseIf dmonthW = 10 Then
                    dwintersummer = 2
                    ' October starts at 2 and falls back to 1 once the latest Sunday is the 25th
                    ' or later. Sunday 25 October gives 25 - 0 = 25.
                    If ddayW >= 25 Then
                        'last sunday
                        If ddayW - (ddayofweek + 1) Mod 7 >= 25 Then dwintersummer = 1
                    End If
                Else
                    dwintersummer = 2
                End If


                dyear = DecToHex(dyearW)
                ' Eight characters in the order day, month, year, hour, minute, second, weekday,
                ' wintersummer. Get_Data reads the same order from Recbuf indexes 0 to 7.
                messw = ChrW(dday) & ChrW(dmonth) & ChrW(dyear) & ChrW(dhour) & ChrW(dminute) & ChrW(dsecond) & ChrW(ddayofweek) & ChrW(dwintersummer)

                ' The timeout is divided by CommTimeOutFactor. A failed send ends monitoring
                ' through Exitloop.
                If CommS(10, 0, 2500 / CommTimeOutFactor, "þ" & ChrW(&H40) & messw) = False Then
                    Exitloop = True
                End If


            End If


            If TimerStatFlag = True Then
                TimerStatFlag = False

                Get_Data()
                main.Wacht(30)

                ' Leaving the Do also ends monitor, since nothing follows the loop.
                If Connected = False Then
                    Exit Do

                End If


                ' Get_Data increments Commfalsecounter on each failed request and resets it on
                ' success, so the third failure in a row lands here.
                If (main.Commfalsecounter > 2) Then
                    'error 

                    MsgBox("Communication lost." & vbCr & "Monitoring is stopped." & vbCr & "The converter could be in powerdown mode." & vbCr & "If not, check the connections, reset the converter and try again.", vbExclamation)

                    Connected = False

                    If main.SerPort.IsOpen Then
                        main.SerPort.Close()
                    End If

                    ' The port is closed and the connect form is switched to manual COM selection
                    ' before the loop ends.
                    connect.RadioButtonCOMmanual.Checked = True
                    TimerStatus.Enabled = False
                    TimerStatus.Stop()
                    TimerStatFlag = False
                    Exit Do
                Else

                    'timer set
                    TimerStatFlag = False
                    ' Rearms the one-shot status timer for the next poll.
                    TimerStatus.Interval = 200
                    TimerStatus.Enabled = True
                    TimerStatus.Start()
                End If
            End If
            ' Checked once per pass, after all requests in that pass have been handled.
            If Exitloop = True Then Exit Sub

        Loop

    End Sub


    ''' <summary>
    ''' Writes Clockbuf's 24 hour bytes into the grid, putting bit bitsh of each row's byte into
    ''' column bitsh; a byte of 5 ticks mon and wed. Clockbuf must hold at least 24 entries. Cleared
    ''' cells get a white background, and ticked cells keep theirs.
    ''' </summary>
    Public Sub ShowClockData()

        Dim row As Byte
        Dim clock As Byte
        Dim bitsh As Byte
        row = 0
        Do
            clock = Clockbuf(row)
            bitsh = 0
            Do
                If (clock And CInt(Math.Pow(2, bitsh))) > 0 Then
                    DataGridView1(bitsh, row).Value = CHECKMARK

                Else
                    DataGridView1(bitsh, row).Value = ""
                    DataGridView1(bitsh, row).Style.BackColor = Color.White

                End If

                bitsh = bitsh + 1
            Loop Until bitsh > 6
            row = row + 1
        Loop Until row > 23


    End Sub


    ''' <summary>
    ''' Requests the device's clock, shows it in the labels and returns True. A failed request
    ''' increments main.Commfalsecounter and returns False. Any exception is caught and also gives
    ''' False, without incrementing the counter.
    ''' </summary>
    Private Function Get_Data() As Boolean

        Get_Data = False

        ' The request passes 8 as its second argument, and the reply is read from Recbuf indexes 0
        ' to 7.
        Try
            'voltage

            If CommS(2, 8, 500, "þ" & ChrW(&H41)) = False Then
                main.Commfalsecounter += 1
                Exit Function
            End If
            main.Commfalsecounter = 0

            Dim yyear As String
            Dim ddaymonth As String
            Dim dtime As String
            Dim dhourW, dminuteW, dsecondW As String
            Dim dwintersummer As Byte

            ' Hex turns each byte into its hex digits, so &H14 becomes 14 before it goes through
            ' PadToTwoDigits.
            dhourW = PadToTwoDigits(Hex(Recbuf(3)))
            dminuteW = PadToTwoDigits(Hex(Recbuf(4)))
            dsecondW = PadToTwoDigits(Hex(Recbuf(5)))
            dtime = dhourW & ":" & dminuteW & ":" & dsecondW
            LabelApparaatTijd.Text = dtime

            Dim ind As Integer
            ' ind is Recbuf(6) plus 1. A value of 8 or more skips the date and winter/summer
            ' labels entirely.
            ind = Recbuf(6) + 1
            ddaymonth = HexToDec(Recbuf(1))
            yyear = " 20"

            If ind < 8 Then
                ' A month above 12 is replaced by 0 before Maand is indexed.
                If ddaymonth > 12 Then ddaymonth = "0"
                LabelApparaatDatum.Text = WeekdayNames(ind) & ", " &
                    Hex(Recbuf(0)) & " " & Maand(CInt(ddaymonth)) & yyear & PadToTwoDigits(Hex(Recbuf(2)))
                ' Only the low two bits are read. A value of 0 or 3 leaves LabelZomerWinterTijd as
                ' it was.
                dwintersummer = Recbuf(7) And 3
                If dwintersummer = 1 Then
                    LabelZomerWinterTijd.Text = "wintertime"
                ElseIf dwintersummer = 2 Then
                    LabelZomerWinterTijd.Text = "summertime"
                End If
            End If

            ButtonGelijkZetten.Enabled = True

            ' Any bytes still waiting on the port after the reply has been used are read and
            ' discarded.
            If main.SerPort.IsOpen Then
                Dim teller As Integer
                RecCount = main.SerPort.BytesToRead
                For teller = 1 To RecCount
                    main.SerPort.ReadByte()
                Next
            End If

            Get_Data = True

        Catch ex As Exception
        End Try


    End Function
    ''' <summary>
    ''' Rebuilds the grid from scratch with 7 read-only, unsortable day columns and 24 hour rows, so
    ''' cells change only through the click handlers and ShowClockData. The grid is hidden while it
    ''' is being built.
    ''' </summary>
    Public Sub GridStart()

        Dim rowCounter As Integer

        DataGridView1.Visible = False
        DataGridView1.Rows.Clear()
        DataGridView1.BackgroundColor = BackColor
        DataGridView1.Location = New System.Drawing.Point(6, 10)
        DataGridView1.Height = 550

        DataGridView1.ColumnCount = 7
        DataGridView1.Columns.Item(0).Name = "mon"
        DataGridView1.Columns.Item(1).Name = "tue"
        DataGridView1.Columns.Item(2).Name = "wed"
        DataGridView1.Columns.Item(3).Name = "thu"
        DataGridView1.Columns.Item(4).Name = "fri"
        DataGridView1.Columns.Item(5).Name = "sat"
        DataGridView1.Columns.Item(6).Name = "sun"

        DataGridView1.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        DataGridView1.Columns.Item(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.Columns.Item(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.Columns.Item(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.Columns.Item(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.Columns.Item(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.Columns.Item(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        DataGridView1.Columns.Item(0).DefaultCellStyle.SelectionBackColor = Color.White
        DataGridView1.Columns.Item(1).DefaultCellStyle.SelectionBackColor = Color.White
        DataGridView1.Columns.Item(2).DefaultCellStyle.SelectionBackColor = Color.White
        DataGridView1.Columns.Item(3).DefaultCellStyle.SelectionBackColor = Color.White
        DataGridView1.Columns.Item(4).DefaultCellStyle.SelectionBackColor = Color.White
        DataGridView1.Columns.Item(5).DefaultCellStyle.SelectionBackColor = Color.White
        DataGridView1.Columns.Item(6).DefaultCellStyle.SelectionBackColor = Color.White
        DataGridView1.Columns.Item(0).DefaultCellStyle.ForeColor = Color.Blue
        DataGridView1.Columns.Item(1).DefaultCellStyle.ForeColor = Color.Blue
        DataGridView1.Columns.Item(2).DefaultCellStyle.ForeColor = Color.Blue
        DataGridView1.Columns.Item(3).DefaultCellStyle.ForeColor = Color.Blue
        DataGridView1.Columns.Item(4).DefaultCellStyle.ForeColor = Color.Blue
        DataGridView1.Columns.Item(5).DefaultCellStyle.ForeColor = Color.Blue
        DataGridView1.Columns.Item(6).DefaultCellStyle.ForeColor = Color.Blue

        DataGridView1.Columns.Item(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns.Item(1).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns.Item(2).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns.Item(3).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns.Item(4).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns.Item(5).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns.Item(6).SortMode = DataGridViewColumnSortMode.NotSortable

        DataGridView1.Columns.Item(0).ReadOnly = True
        DataGridView1.Columns.Item(1).ReadOnly = True
        DataGridView1.Columns.Item(2).ReadOnly = True
        DataGridView1.Columns.Item(3).ReadOnly = True
        DataGridView1.Columns.Item(4).ReadOnly = True
        DataGridView1.Columns.Item(5).ReadOnly = True
        DataGridView1.Columns.Item(6).ReadOnly = True

        DataGridView1.RowHeadersWidth = 100
        DataGridView1.Columns.Item(0).Width = 36
        DataGridView1.Columns.Item(1).Width = 36
        DataGridView1.Columns.Item(2).Width = 36
        DataGridView1.Columns.Item(3).Width = 36
        DataGridView1.Columns.Item(4).Width = 36
        DataGridView1.Columns.Item(5).Width = 36
        DataGridView1.Columns.Item(6).Width = 36
        ' The total width is the 100-pixel row header plus 7 × 36 = 352, so the grid fits its
        ' columns exactly.
        Dim w As Integer = DataGridView1.RowHeadersWidth
        For colIndex = 0 To 6
            w = w + DataGridView1.Columns(colIndex).Width
        Next
        DataGridView1.Width = w


        For rowCounter = 0 To 23
            DataGridView1.Rows.Add()
        Next

        DataGridView1.Rows(0).HeaderCell.Value = "00:00-01:00"
        DataGridView1.Rows(1).HeaderCell.Value = "01:00-02:00"
        DataGridView1.Rows(2).HeaderCell.Value = "02:00-03:00"
        DataGridView1.Rows(3).HeaderCell.Value = "03:00-04:00"

        DataGridView1.Rows(4).HeaderCell.Value = "04:00-05:00"
        DataGridView1.Rows(5).HeaderCell.Value = "05:00-06:00"
        DataGridView1.Rows(6).HeaderCell.Value = "06:00-07:00"
        DataGridView1.Rows(7).HeaderCell.Value = "07:00-08:00"

        DataGridView1.Rows(8).HeaderCell.Value = "08:00-09:00"
        DataGridView1.Rows(9).HeaderCell.Value = "09:00-10:00"
        DataGridView1.Rows(10).HeaderCell.Value = "10:00-11:00"
        DataGridView1.Rows(11).HeaderCell.Value = "11:00-12:00"

        DataGridView1.Rows(12).HeaderCell.Value = "12:00-13:00"
        DataGridView1.Rows(13).HeaderCell.Value = "13:00-14:00"
        DataGridView1.Rows(14).HeaderCell.Value = "14:00-15:00"
        DataGridView1.Rows(15).HeaderCell.Value = "15:00-16:00"

        DataGridView1.Rows(16).HeaderCell.Value = "16:00-17:00"
        DataGridView1.Rows(17).HeaderCell.Value = "17:00-18:00"
        DataGridView1.Rows(18).HeaderCell.Value = "18:00-19:00"
        DataGridView1.Rows(19).HeaderCell.Value = "19:00-20:00"


        DataGridView1.Rows(20).HeaderCell.Value = "20:00-21:00"
        DataGridView1.Rows(21).HeaderCell.Value = "21:00-22:00"
        DataGridView1.Rows(22).HeaderCell.Value = "22:00-23:00"
        DataGridView1.Rows(23).HeaderCell.Value = "23:00-24:00"

        Application.DoEvents()
        DataGridView1.AllowUserToResizeRows = False
        DataGridView1.Visible = True
        ' Select followed by ClearSelection leaves the grid focused with no highlighted cell.
        DataGridView1.Select()
        DataGridView1.ClearSelection()
        Application.DoEvents()

    End Sub

    Private Sub TimerAppStart_Tick(sender As Object, e As EventArgs) Handles TimerAppStart.Tick

        TimerAppStart.Stop()
        TimerAppStart.Enabled = False

        monitor()

    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Toggles a cell between CHECKMARK and empty. The change to Value raises CellValueChanged,
    ''' which enables Send and Refresh.
    ''' </summary>
    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick

        ' A column or row index of -1 means a header click, which only clears the selection.
        If e.ColumnIndex > -1 And e.RowIndex > -1 Then

            If DataGridView1(e.ColumnIndex, e.RowIndex).Value = CHECKMARK Then 'ok
                DataGridView1(e.ColumnIndex, e.RowIndex).Style.BackColor = Color.White
                DataGridView1(e.ColumnIndex, e.RowIndex).Value = ""
            Else
                DataGridView1(e.ColumnIndex, e.RowIndex).Value = CHECKMARK
            End If

            DataGridView1.ClearSelection()
            Application.DoEvents()
        Else
            DataGridView1.ClearSelection()
            Application.DoEvents()

        End If

    End Sub

    ''' <summary>
    ''' Same toggle as CellClick, including the header check and the selection clear.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick

        If e.ColumnIndex > -1 And e.RowIndex > -1 Then

            If DataGridView1(e.ColumnIndex, e.RowIndex).Value = CHECKMARK Then 'ok
                DataGridView1(e.ColumnIndex, e.RowIndex).Style.BackColor = Color.White
                DataGridView1(e.ColumnIndex, e.RowIndex).Value = ""
            Else
                DataGridView1(e.ColumnIndex, e.RowIndex).Value = CHECKMARK
            End If

            DataGridView1.ClearSelection()
            Application.DoEvents()
        Else
            DataGridView1.ClearSelection()
            Application.DoEvents()

        End If

    End Sub

    ''' <summary>
    ''' Ignores changes made while main.IgnoreChange is raised and changes in the row header column
    ''' (-1). In demo mode the buttons stay as they are.
    ''' </summary>
    Private Sub DataGridView1_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged

        If main.IgnoreChange Then Exit Sub
        If e.ColumnIndex < 0 Then Exit Sub

        If main.DemoMode = False Then
            ButtonSendSettings.Enabled = True
            ButtonRefresh.Enabled = True

        End If


    End Sub

    Private Sub OpenToolStripButton_Click(sender As Object, e As EventArgs) Handles OpenToolStripButton.Click
        ' PathSettingsFiles_Last is updated only after a file has been read or written without an
        ' exception.
        OpenFileDialog1.InitialDirectory = PathSettingsFiles_Last
        OpenFileDialog1.FileName = ""
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then LoadSettingsFile(OpenFileDialog1.FileName)
    End Sub

    Private Sub SaveToolStripButton_Click(sender As Object, e As EventArgs) Handles SaveToolStripButton.Click
        SaveFileDialog1.InitialDirectory = PathSettingsFiles_Last
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then SaveSettingsFile(SaveFileDialog1.FileName)
    End Sub

    ''' <summary>
    ''' Reads a settings file, one line per hour with the hour's byte in decimal, into the grid. Like
    ''' a tick in the grid, this counts as a change.
    ''' </summary>
    Public Sub LoadSettingsFile(fileName As String)
        ' The file needs at least 24 lines, each a whole number from 0 to 255, or the indexing or
        ' CByte throws; lines after the 24th are ignored.
        Dim lines() As String = IO.File.ReadAllLines(fileName)
        Dim row As Byte
        ' ReDim gives Clockbuf 24 fresh entries, indexes 0 to 23.
        ReDim Clockbuf(23)
        For row = 0 To 23
            Clockbuf(row) = CByte(lines(row))
        Next
        PathSettingsFiles_Last = IO.Path.GetDirectoryName(fileName)
        ShowClockData()
    End Sub

    ''' <summary>
    ''' Writes the grid's 24 hour bytes (bit 0 Monday to bit 6 Sunday, as they are sent) to a text
    ''' file, one line per hour in decimal.
    ''' </summary>
    Public Sub SaveSettingsFile(fileName As String)
        Dim lines(23) As String
        Dim kol, row As Byte
        Dim maxbit As Byte
        For row = 0 To 23
            maxbit = 0
            For kol = 0 To 6
                If DataGridView1(kol, row).Value = CHECKMARK Then maxbit += Math.Pow(2, kol)
            Next
            ' The byte is stored as decimal text, which LoadSettingsFile reads back with CByte.
            lines(row) = maxbit
        Next
        IO.File.WriteAllLines(fileName, lines)
        PathSettingsFiles_Last = IO.Path.GetDirectoryName(fileName)
    End Sub

    Private Sub ButtonGelijkZetten_Click(sender As Object, e As EventArgs) Handles ButtonGelijkZetten.Click
        ' Only raises the request. The time is sent on monitor's next pass, so nothing happens
        ' once the loop has ended.
        RequestGelijkZetten = True
    End Sub

    ''' <summary>
    ''' One-shot: the timer stops itself, and monitor restarts it after handling the poll.
    ''' </summary>
    Private Sub TimerStatus_Tick(sender As Object, e As EventArgs) Handles TimerStatus.Tick


        TimerStatFlag = True
        TimerStatus.Enabled = False
        TimerStatus.Stop()

    End Sub

    Private Sub ButtonSendSettings_Click(sender As Object, e As EventArgs) Handles ButtonSendSettings.Click


        ' The grid is packed and sent on monitor's next pass, not here.
        RequestSendSetting = True

    End Sub

    Private Sub ButtonRefresh_Click(sender As Object, e As EventArgs) Handles ButtonRefresh.Click

        ' The reload happens on monitor's next pass; while the loop runs, the request is handled
        ' before any pending send.
        RequestRefresh = True
    End Sub


End Class
