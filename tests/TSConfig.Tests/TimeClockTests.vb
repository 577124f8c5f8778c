''' <summary>
''' Drives the time clock window against the converter program. The window must show the converter's
''' clock and keep it running, set it to the computer's time, send and refresh the 24 hour bytes,
''' and save and load the grid. It must also stay usable when the converter stops answering or the
''' cable goes. The helpers write the converter's clock and hour bytes directly with CommS. The
''' checks given to Steps act on the window that the following menu click opens as a dialog.
''' </summary>
Public Class TimeClockTests

    ''' <summary>Sets the stand-in's clock as the time clock does: FE 40 and 8 BCD bytes.</summary>
    Private Shared Sub SetConverterClock(ParamArray bytes As Byte())
        ' Ten characters go out: FE 40, then 8 bytes as day, month, year, hour, minute, second,
        ' weekday and winter/summer. The converter sends nothing back, so 0 bytes are expected,
        ' and it ignores the weekday byte and works its own out from the date.
        Assert.True(CommS(10, 0, 500, "þ" & ChrW(&H40) & String.Concat(bytes.Select(Function(b) ChrW(b)))))
    End Sub

    ''' <summary>Writes the converter's 24 hour bytes as the time clock sends them.</summary>
    Private Shared Sub SetConverterHours(hour7 As Byte)
        Dim hours = New String(ChrW(0), 24).ToCharArray()
        hours(7) = ChrW(hour7)
        ' FE 04 writes at address 0020 a count of 19 hex, which is 25 bytes: the 24 hours and one
        ' more byte, 1. The converter answers one 04, and LoadClockData reads the same 25 bytes
        ' back but keeps only the first 24.
        Assert.True(CommS(30, 1, 500, "þ" & ChrW(&H4) & ChrW(&H0) & ChrW(&H20) & ChrW(&H19) & hours & ChrW(1)))
    End Sub

    Private Shared Function Monitoring() As Boolean
        ' The device time label leaves "-" once the window has read the converter's clock.
        Return TheTimeclock().Visible AndAlso TheTimeclock().LabelApparaatTijd.Text <> "-"
    End Function

    Private Shared Function Ticks(row As Integer) As String
        ' Gives one character per day column, x where ticked. Hour byte 5 showing as x.x.... pairs
        ' bit 0 with column 0 and bit 2 with column 2.
        Return String.Concat(Enumerable.Range(0, 7).Select(Function(k) If(TheTimeclock().DataGridView1(k, row).Value = "✓", "x", ".")))
    End Function

    <Fact>
    Sub ShowsTheConvertersDateAndTimeAndKeepsThemUpToDate()
        RunUi(Sub()
                  StartConnected()
                  ' The clock is set to 16 December 2026, 10:20:30. The converter sends weekday 2
                  ' back for that date, since (Wednesday 3 + 6) Mod 7 = 2.
                  SetConverterClock(&H16, &H12, &H26, &H10, &H20, &H30, 2, 1)
                  Dim dates As New List(Of String)
                  Dim times As New List(Of String)
                  Steps(AddressOf Monitoring,
                        Function()
                            dates.Add(TheTimeclock().LabelApparaatDatum.Text)
                            If Not times.Contains(TheTimeclock().LabelApparaatTijd.Text) Then times.Add(TheTimeclock().LabelApparaatTijd.Text)
                            ' The step ends once two different times have been shown, which proves
                            ' the clock runs on.
                            Return times.Count > 1
                        End Function,
                        Done(Sub() TheTimeclock().Close()))
                  TheMain().TimeClockToolStripMenuItem.PerformClick()
                  Assert.Equal("wednesday, 16 december 2026", dates.Last)
                  ' Every time shown must lie between 10:20:30 and 10:20:39, so the window shows
                  ' the converter's clock rather than the computer's.
                  Assert.All(times, Sub(t) Assert.Matches("^10:20:3\d$", t))
              End Sub)
    End Sub

    <Fact>
    Sub SetsTheComputersDateAndTimeInTheConverter()
        RunUi(Sub()
                  StartConnected()
                  ' After the button is pressed, the next step waits until the date label ends
                  ' with the computer's year.
                  SetConverterClock(&H1, &H1, &H25, &H0, &H0, &H0, 2, 1)
                  Steps(AddressOf Monitoring,
                        Done(Sub() TheTimeclock().ButtonGelijkZetten.PerformClick()),
                        Function() TheTimeclock().LabelApparaatDatum.Text.EndsWith(Now.Year.ToString),
                        Done(Sub() TheTimeclock().Close()))
                  TheMain().TimeClockToolStripMenuItem.PerformClick()
                  ' FE 41 is 2 characters and brings back 8 bytes. Bytes 0 to 5 are BCD day,
                  ' month, year, hour, minute and second, decoded below with HexToDec.
                  Assert.True(CommS(2, 8, 500, "þ" & ChrW(&H41)))
                  Dim clock As New Date(2000 + HexToDec(Recbuf(2)), HexToDec(Recbuf(1)), HexToDec(Recbuf(0)), HexToDec(Recbuf(3)), HexToDec(Recbuf(4)), HexToDec(Recbuf(5)))
                  ' Three seconds either way allows for the time between setting the clock and
                  ' reading it back.
                  Assert.InRange((Now - clock).TotalSeconds, -3, 3)
              End Sub)
    End Sub

    <Fact>
    Sub SendsTheTicksToTheConverter()
        RunUi(Sub()
                  StartConnected()
                  SetConverterHours(0)
                  Steps(AddressOf Monitoring,
                        Function()
                            ' Ticking day columns 0 and 2 of hour row 7 must enable the send
                            ' button. After sending, the step waits until the button is disabled
                            ' again and the clock group is enabled.
                            TheTimeclock().DataGridView1(0, 7).Value = "✓"
                            TheTimeclock().DataGridView1(2, 7).Value = "✓"
                            Return TheTimeclock().ButtonSendSettings.Enabled
                        End Function,
                        Done(Sub() TheTimeclock().ButtonSendSettings.PerformClick()),
                        Function() Not TheTimeclock().ButtonSendSettings.Enabled AndAlso TheTimeclock().GroupBoxClock.Enabled,
                        Done(Sub() TheTimeclock().Close()))
                  TheMain().TimeClockToolStripMenuItem.PerformClick()
                  TheMain().LoadClockData()
                  ' LoadClockData reads the hour bytes back from address 0020, and row 7 with
                  ' columns 0 and 2 must have arrived as 5.
                  Assert.Equal(5, Clockbuf(7))
              End Sub)
    End Sub

    <Fact>
    Sub AFailedSendLeavesTheGridToTickAndSendAgain()
        Try
            RunUi(Sub()
                      StartConnected()
                      SetConverterHours(0)
                      Dim texts = Messages()
                      Dim usable As Boolean
                      Steps(AddressOf Monitoring,
                            Function()
                                TheTimeclock().DataGridView1(0, 7).Value = "✓"
                                TheTimeclock().ButtonSendSettings.PerformClick()
                                ' The send is clicked and then StandIn("stop") runs. Once
                                ' Connected falls, the grid and both groups must be enabled so the
                                ' user can tick and send again.
                                StandIn("stop")
                                Return True
                            End Function,
                            Function() Not Connected,
                            Function()
                                usable = TheTimeclock().DataGridView1.Enabled AndAlso TheTimeclock().GroupBoxClock.Enabled AndAlso TheTimeclock().GroupBoxTime.Enabled
                                TheTimeclock().Close()
                                Return True
                            End Function)
                      TheMain().TimeClockToolStripMenuItem.PerformClick()
                      Assert.Contains(texts, Function(t) t.StartsWith("The device is not responding"))
                      Assert.True(usable)
                  End Sub)
        Finally
            StandIn("start")
        End Try
    End Sub

    <Fact>
    Sub RefreshShowsWhatTheConverterHolds()
        RunUi(Sub()
                  StartConnected()
                  SetConverterHours(5)
                  Dim before, ticked, after As String
                  Steps(AddressOf Monitoring,
                        Function()
                            before = Ticks(7)
                            TheTimeclock().DataGridView1(3, 7).Value = "✓"
                            ticked = Ticks(7)
                            TheTimeclock().ButtonRefresh.PerformClick()
                            Return True
                        End Function,
                        Function() TheTimeclock().GroupBoxClock.Enabled AndAlso Not TheTimeclock().ButtonRefresh.Enabled,
                        Function()
                            after = Ticks(7)
                            TheTimeclock().Close()
                            Return True
                        End Function)
                  TheMain().TimeClockToolStripMenuItem.PerformClick()
                  ' Hour byte 5 shows as x.x..... The tick in column 3 exists only on screen, so
                  ' Refresh brings back what the converter holds.
                  Assert.Equal("x.x....", before)
                  Assert.Equal("x.xx...", ticked)
                  Assert.Equal("x.x....", after)
              End Sub)
    End Sub

    <Fact>
    Sub SaveThenLoadGivesTheSameGrid()
        Dim file = IO.Path.GetTempFileName()
        RunUi(Sub()
                  StartConnected()
                  SetConverterHours(0)
                  Dim saved, cleared, loaded As String
                  Dim changed As Boolean
                  Steps(AddressOf Monitoring,
                        Function()
                            TheTimeclock().DataGridView1(6, 0).Value = "✓"
                            TheTimeclock().DataGridView1(1, 23).Value = "✓"
                            saved = Ticks(0) & Ticks(23)
                            TheTimeclock().SaveSettingsFile(file)
                            TheTimeclock().DataGridView1(6, 0).Value = ""
                            TheTimeclock().DataGridView1(1, 23).Value = ""
                            cleared = Ticks(0) & Ticks(23)
                            ' The send button is forced off, so its state after LoadSettingsFile
                            ' shows whether loading marks the grid as changed.
                            TheTimeclock().ButtonSendSettings.Enabled = False
                            TheTimeclock().LoadSettingsFile(file)
                            loaded = Ticks(0) & Ticks(23)
                            changed = TheTimeclock().ButtonSendSettings.Enabled
                            TheTimeclock().Close()
                            Return True
                        End Function)
                  TheMain().TimeClockToolStripMenuItem.PerformClick()
                  ' Row 0 gives ......x and row 23 gives .x....., joined into 14 characters.
                  Assert.Equal("......x.x.....", saved)
                  Assert.Equal("..............", cleared)
                  Assert.Equal(saved, loaded)
                  Assert.True(changed)
                  ' The settings file's folder must end up in PathSettingsFiles_Last.
                  Assert.Equal(IO.Path.GetDirectoryName(file), PathSettingsFiles_Last)
              End Sub)
        IO.File.Delete(file)
    End Sub

    <Fact>
    Sub LosingTheConverterStopsMonitoring()
        Try
            RunUi(Sub()
                      StartConnected()
                      Dim texts = Messages()
                      Dim shown As String = Nothing
                      Dim quiet As Diagnostics.Stopwatch = Nothing
                      Dim usable As Boolean
                      Steps(AddressOf Monitoring,
                            Function()
                                StandIn("stop")
                                Return True
                            End Function,
                            Function() texts.Count > 0,
                            Function()
                                ' shown starts as Nothing, so the first pass starts the stopwatch,
                                ' and each new time restarts it. The step ends once the time label
                                ' has stayed the same for over 1.5 s, which means monitoring has
                                ' stopped.
                                If TheTimeclock().LabelApparaatTijd.Text <> shown Then
                                    shown = TheTimeclock().LabelApparaatTijd.Text
                                    quiet = Diagnostics.Stopwatch.StartNew()
                                End If
                                Return quiet.ElapsedMilliseconds > 1500
                            End Function,
                            Function()
                                usable = TheTimeclock().Visible AndAlso TheTimeclock().Enabled AndAlso TheTimeclock().DataGridView1.Enabled
                                TheTimeclock().Close()
                            Return True
                            End Function)
                      TheMain().TimeClockToolStripMenuItem.PerformClick()
                      Assert.Contains(texts, Function(t) t.StartsWith("The device is not responding"))
                      ' Exactly one message is allowed, so the loss of the converter is reported
                      ' only once.
                      Assert.Single(texts)
                      Assert.True(usable)
                  End Sub)
        Finally
            StandIn("start")
        End Try
    End Sub

    <Fact>
    Sub PullingTheCableStopsMonitoringAndAConnectWorksAgain()
        Try
            RunUi(Sub()
                      StartConnected()
                      ' CommS's timeout message comes when the cable goes while a reply is awaited;
                      ' a failed write sets CommErrorFatal instead. Messages closes what comes.
                      Messages()
                      Dim stopped As Boolean
                      Steps(AddressOf Monitoring,
                            Done(Sub() StandIn("stop all")),
                            Function() Not Connected,
                            Function()
                                ' The time clock window is expected to stay open after the
                                ' connection is lost.
                                stopped = TheTimeclock().Visible AndAlso Not Connected
                                TheTimeclock().Close()
                                Return True
                            End Function)
                      TheMain().TimeClockToolStripMenuItem.PerformClick()
                      Assert.True(stopped)
                      Assert.True(TheMain().Visible)
                      StandIn("start")
                      Answer(Of connect)(AddressOf ConnectByHandToTheStandIn)
                      ' After StandIn("start"), a connect by hand from the menu must succeed
                      ' again. OpenConnect closes the port first, so the connect starts afresh.
                      TheMain().ConnectToolStripMenuItem.PerformClick()
                      Assert.True(Connected)
                      Assert.Equal("TS4002", TheMain().ToolStripStatusConverterType.Text)
                  End Sub)
        Finally
            StandIn("start")
        End Try
    End Sub

End Class
