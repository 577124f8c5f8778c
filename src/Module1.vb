''' <summary>
''' Shared state and helpers for exchanging bytes with a device over the serial port owned by the
''' form main. Comm sends a byte array and CommS sends a string; both open the port on demand and
''' arm the timer TimRecTimeout before writing. They then spin on Application.DoEvents until
''' Ontvangst or RecTimeOut becomes True, since neither function sets those flags inside its wait
''' loop. Reply bytes are read from Recbuf, which StringUitRecBuf and SoftwareVersieDatumUitRecBuf
''' turn into text. The remaining functions convert paths, packed-decimal bytes, binary text and
''' padded numbers, and hold month and weekday name tables.
''' </summary>
Module Module1

    Public SoftwareversieNummeruitBestand As Integer
    Public typeC5 As Boolean = False
    Public TS4002type As String = "TS4002"
    Public FlashImax As Boolean = False
    Public WarningImax As Boolean = False
    Public CanTempConfigured As Boolean = False
    Public FlashPerformed As Boolean = False
    Public Clockbuf() As Byte
    Public Const CHECKMARK As String = "✓"
    Public MaxStroomConfigured As Byte
    Public ConverterType As String
    Public OpenSelect As Integer
    Public TaalIndex As Integer
    Public RecBufString As String
    ''' <summary>
    ''' When True, the wait loop in CommS counts a reply as arrived once more than one byte is
    ''' waiting in the port, and CommS then leaves RecBufString as it was.
    ''' </summary>
    Public TestInbufferCount As Boolean
    Public TestInbufferCount2 As Boolean
    Public PathScriptFiles As String
    Public PathScriptFiles_Last As String
    Public PathRapportFiles As String
    Public PathRapportFiles_Last As String
    Public PathSettingsFiles As String
    Public PathSettingsFiles_Last As String
    Public PathSoftwareFiles As String
    Public PathSoftwareFiles_Last As String
    Public ReportFolder As String
    Public ReportFileName As String
    Public HistoryTexts() As String
    Public NumHisTekst As Integer
    Public PathLogbookFiles As String

    Public BaudRateValue As Integer
    Public BaudRateValueDefault As Integer

    ''' <summary>
    ''' Cleared by Comm and CommS after the first reply they accept.
    ''' </summary>
    Public NoConnectionYet As Boolean = True
    Public IgnoreTimeOut As Boolean = False
    ''' <summary>
    ''' Suppresses the "not responding" message box on timeout, but Connected is still cleared.
    ''' </summary>
    Public SkipTimeoutMessage As Boolean = False
    ''' <summary>
    ''' Set with CommErrorMessage when CommS fails to write, so the caller can report the error
    ''' instead of a message box.
    ''' </summary>
    Public CommErrorFatal As Boolean = False
    Public CommErrorMessage As String
    Public CommErrorTeller As Integer
    ''' <summary>
    ''' Reply-arrived flag. Comm and CommS clear it before sending and only read it afterwards, so
    ''' the wait ends only when other code sets it.
    ''' </summary>
    Public Ontvangst As Boolean = False
    ''' <summary>
    ''' Timeout flag, cleared before each exchange. The wait loops return False once it becomes
    ''' True.
    ''' </summary>
    Public RecTimeOut As Boolean = False
    Public Connected As Boolean = False
    ''' <summary>
    ''' Reply buffer read by CommS, StringUitRecBuf and SoftwareVersieDatumUitRecBuf. None of them
    ''' fills it, so it must already hold the reply when they run.
    ''' </summary>
    Public Recbuf() As Byte
    Public RecCount As Integer
    Public SendBuf() As Byte
    Public RecString As String
    Public ComPoort As String
    Public ComFout As Boolean
    Public AutoConnect As Boolean = False
    Public CancelComms As Boolean = False
    Public ApplicationIsClosing As Boolean = False
    Public DontCheckAvailableComPorts As Boolean = False
    ''' <summary>
    ''' Multiplies the timeout in CommS only when bytes are sent. A listen-only call uses the plain
    ''' timeout.
    ''' </summary>
    Public CommTimeOutFactor As Integer = 1
    Public BlockClose As Boolean = False
    Public Disconnecting As Boolean = False
    Public IgnoreCellChange As Boolean = False
    Public SelectedConfRowNumber As Integer = -1
    Public SelectedConfItemChanged As Boolean = False
    Public Blockduringoptionsload As Boolean = False
    Public HisTemp(2, 2) As String
    Public Hissort(2, 2) As String

    Public IgnoreReceivedBytes As Boolean = False
    Public TimDelayTimeOut As Boolean = False

    ''' <summary>
    ''' Drops everything up to the last backslash and, unless extension is True, everything from the
    ''' first dot onward. For example "C:\a\rep.v1.txt" gives "rep", or "rep.v1.txt" when extension
    ''' is True.
    ''' </summary>
    Public Function NamefromPath(ByVal s As String, ByVal [extension] As Boolean) As String
        Dim p As Integer

        p = InStr(s, "\")
        ' Each pass cuts through the next backslash, so the loop ends after the last one.
        Do While p > 0
            s = Mid(s, p + 1)
            p = InStr(s, "\")
        Loop
        p = InStr(s, ".")
        ' A dot at position 1 or no dot (p = 0) leaves the name whole, so ".cfg" stays ".cfg".
        If p > 1 Then
            If Not [extension] Then s = Left$(s, p - 1)
            NamefromPath = s
        Else
            NamefromPath = s
        End If
    End Function

    ''' <summary>
    ''' Returns the text up to and including the last backslash. "C:\a\b.txt" gives "C:\a\", and a
    ''' string with no backslash gives "".
    ''' </summary>
    Public Function PathfromPath(ByVal s As String) As String
        Dim p1 As Integer, p2 As Integer

        p1 = 0
        Do
            p2 = InStr(p1 + 1, s, "\")
            If p2 > 0 Then p1 = p2
        Loop While p2
        PathfromPath = Left$(s, p1)
    End Function


    ''' <summary>
    ''' Sends numsend bytes of sbuf and waits up to timeout ms for numrec bytes. It returns True on
    ''' a reply, or at once when numrec is 0. Every failure path returns Nothing, which a Boolean
    ''' function returns as False.
    ''' </summary>
    Public Function Comm(ByVal numsend As Integer, ByVal numrec As Integer, ByVal timeout As Integer, ByVal sbuf As Byte()) As Boolean
        'numsend is aantal te zenden bytes (1 - 256)
        'numrec is aantal te ontvangen bytes (1 - 250)
        'sbuf de te zenden buffer
        'timeout is maximaal toelaatbare beantwoordingstijd in ms, 200 < timeout < 60000
        ComFout = False
        If (main.SerPort.IsOpen = True) Then
            ' port was already open
        Else
            Try
                DontCheckAvailableComPorts = True
                ' The port is opened only when ComPoort is among the names the system reports.
                ' Otherwise it stays closed and the "not available" branch below runs.
                For Each Port As String In My.Computer.Ports.SerialPortNames
                    If Port = ComPoort Then
                        ' Port settings are applied before Open. After opening, DoEvents and a 300
                        ' ms Wacht run before anything is sent.
                        main.SerPort.ReadBufferSize = 8192
                        main.SerPort.PortName = ComPoort
                        main.SerPort.BaudRate = BaudRateValue
                        main.SerPort.DtrEnable = True
                        main.SerPort.RtsEnable = True
                        main.SerPort.Open()
                        Application.DoEvents()
                        main.Wacht(300)
                    End If
                Next
                DontCheckAvailableComPorts = False
            Catch ex As Exception
                Connected = False
                ' port could not be opened, because it may be locked by another application
                If TaalIndex = 0 Then
                    MsgBox(ex.Message & vbCrLf & "De oorzaak kan zijn dat een andere applicatie al gebruik maakt van dezelfde poort." & vbCrLf & vbCrLf & "Sluit de andere applicatie of gebruik een andere communicatie poort." & vbCrLf & vbCrLf & "Een tweede mogelijke oplossing is: " & vbCrLf & "Verwijder kortstondig de USB kabel uit de computer zodat het apparaat zich opnieuw kan aanmelden.")
                ElseIf TaalIndex = 1 Then
                    MsgBox(ex.Message & vbCrLf & "Another application could be using the same communication port." & vbCrLf & vbCrLf & "Close the other application or use another communication port." & vbCrLf & vbCrLf & "Second possible solution might be: " & vbCrLf & "Remove and reconnect the USB cable in order to let the device sign up again.")
                End If
                ' ComFout marks a failure to open the port, as distinct from a timeout.
                ComFout = True
                Return Nothing
            End Try

        End If

        If main.SerPort.IsOpen Then
            If numsend > 0 Then
                ' Turns the transmit indicator red and starts TimerTx with a 100 ms interval.
                main.LabelTx.BackColor = Color.Red
                main.TimerTx.Interval = 100
                main.TimerTx.Enabled = True
                main.TimerTx.Start()
                Try
                    If numrec > 0 Then
                        ' The serial port raises its DataReceived event once numrec bytes are
                        ' buffered. The timer and the flags are reset before Write, so a reply
                        ' that arrives at once is still counted.
                        main.SerPort.ReceivedBytesThreshold = numrec
                        main.TimRecTimeout.Interval = timeout
                        main.TimRecTimeout.Enabled = True
                        main.TimRecTimeout.Start()
                        RecTimeOut = False
                        Ontvangst = False
                    End If
                    main.SerPort.Write(sbuf, 0, numsend)
                Catch ex As Exception
                    Connected = False
                    MsgBox(ex.Message)
                    Return Nothing
                End Try
            ElseIf numrec > 0 Then
                main.SerPort.ReceivedBytesThreshold = numrec
                main.TimRecTimeout.Interval = timeout
                main.TimRecTimeout.Enabled = True
                main.TimRecTimeout.Start()
                RecTimeOut = False
                Ontvangst = False
            End If
            If numrec > 0 Then
                ' DoEvents lets timer ticks and port events run on this thread. Without it neither
                ' flag could change and the loop would never end.
                Do Until Ontvangst
                    Application.DoEvents()
                    If RecTimeOut Then
                        ' IgnoreTimeOut makes a timeout return False silently and leaves Connected
                        ' unchanged.
                        If IgnoreTimeOut Then
                            Return Nothing
                        End If
                        If Not SkipTimeoutMessage Then
                            If TaalIndex = 0 Then
                                MsgBox("Het apparaat reageert niet." & vbCrLf & "Controleer of het apparaat aangesloten en ingeschakeld is.", MsgBoxStyle.Exclamation)
                            ElseIf TaalIndex = 1 Then
                                MsgBox("The device is not responding." & vbCrLf & "Check if the device is connected and switched on.", MsgBoxStyle.Exclamation)
                            End If
                        End If
                        Connected = False
                        Return Nothing
                    End If
                Loop
                ' The timer is stopped only after a reply. The timeout returns leave it as it is.
                main.TimRecTimeout.Stop()
                main.TimRecTimeout.Enabled = False
                If Ontvangst Then
                    Connected = True
                    NoConnectionYet = False
                    main.LabelRx.BackColor = Color.Green
                    main.TimerRx.Interval = 100
                    main.TimerRx.Enabled = True
                    main.TimerRx.Start()
                    Return True
                End If
            Else
                ' When no reply is requested, a successful write counts as connected.
                Connected = True
                Return True
            End If
        Else
            If TaalIndex = 0 Then
                MsgBox("De ingestelde communicatie poort " & ComPoort & " is niet beschikbaar." & vbCrLf & "Verbindt de communicatie kabel met het apparaat zodat " & ComPoort & " (of een andere poort) kan worden gebruikt.", MsgBoxStyle.Exclamation)
            ElseIf TaalIndex = 1 Then
                MsgBox("The selected communication port " & ComPoort & " is not available." & vbCrLf & "Connect the device to the computer in order to use " & ComPoort & " (or another port).", MsgBoxStyle.Exclamation)
            End If
            Connected = False
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Works like Comm, but sends the characters of sbuf as bytes and copies the reply into
    ''' RecBufString. Write errors and timeouts are reported through flags and a single English
    ''' message instead of per-language boxes.
    ''' </summary>
    Public Function CommS(ByVal numsend As Integer, ByVal numrec As Integer, ByVal timeout As Integer, ByVal sbuf As String) As Boolean
        'numsend is aantal te zenden bytes (1 - 256)
        'numrec is aantal te ontvangen bytes (1 - 250)
        'sbuf de te zenden string (ASCII)
        'timeout is maximaal toelaatbare beantwoordingstijd in ms, 200 < timeout < 60000
        ComFout = False
        Dim wf As Integer
        ' Send buffer of 257 bytes. A longer sbuf, or a character code above 255, raises an error
        ' inside the Try below, which sets CommErrorFatal.
        Dim Sbuftemp(256) As Byte
        Dim i As Integer
        If (main.SerPort.IsOpen = True) Then
            ' port was already open
        Else
            Try
                DontCheckAvailableComPorts = True
                For Each Port As String In My.Computer.Ports.SerialPortNames
                    If Port = ComPoort Then
                        main.SerPort.ReadBufferSize = 8192
                        main.SerPort.PortName = ComPoort
                        main.SerPort.BaudRate = BaudRateValue
                        main.SerPort.DtrEnable = True
                        main.SerPort.RtsEnable = True
                        main.SerPort.Open()
                        ' Bytes already waiting when the port opens are read and discarded, so
                        ' stale data is not taken as the reply. After that the code waits 200 ms.
                        RecCount = main.SerPort.BytesToRead
                        For wf = 1 To RecCount
                            main.SerPort.ReadByte()
                        Next
                        Application.DoEvents()
                        main.Wacht(200)

                    End If
                Next
                DontCheckAvailableComPorts = False
            Catch ex As Exception
                Connected = False
                ' port could not be opened, because it may be locked by another application
                If TaalIndex = 0 Then
                    MsgBox(ex.Message & vbCrLf & "De oorzaak kan zijn dat een andere applicatie al gebruik maakt van dezelfde poort." & vbCrLf & vbCrLf & "Sluit de andere applicatie of gebruik een andere communicatie poort." & vbCrLf & vbCrLf & "Een tweede mogelijke oplossing is: " & vbCrLf & "Verwijder kortstondig de USB kabel uit de computer zodat het apparaat zich opnieuw kan aanmelden.")
                ElseIf TaalIndex = 1 Then
                    MsgBox(ex.Message & vbCrLf & "Another application could be using the same communication port." & vbCrLf & vbCrLf & "Close the other application or use another communication port." & vbCrLf & vbCrLf & "Second possible solution might be: " & vbCrLf & "Remove and reconnect the USB cable in order to let the device sign up again.")
                End If
                ComFout = True
                Return Nothing
            End Try
        End If

        If main.SerPort.IsOpen Then
            If numsend > 0 Then
                main.LabelTx.BackColor = Color.Red
                main.TimerTx.Interval = 100
                main.TimerTx.Enabled = True
                main.TimerTx.Start()
                Try
                    If numrec > 0 Then
                        main.SerPort.ReceivedBytesThreshold = numrec
                        ' For example, a timeout of 500 with CommTimeOutFactor 3 arms a 1500 ms
                        ' timer.
                        main.TimRecTimeout.Interval = timeout * CommTimeOutFactor
                        main.TimRecTimeout.Enabled = True
                        main.TimRecTimeout.Start()
                        RecTimeOut = False
                        Ontvangst = False
                    End If
                    ' Each character becomes one byte at index i - 1. Write then sends numsend
                    ' bytes, so a numsend larger than sbuf.Length also sends the zero bytes that
                    ' follow the text.
                    For i = 1 To sbuf.Length
                        Sbuftemp(i - 1) = AscW(Mid(sbuf, i, 1))
                    Next
                    main.SerPort.Write(Sbuftemp, 0, numsend)
                Catch ex As Exception
                    Connected = False
                    CommErrorFatal = True
                    CommErrorMessage = ex.Message
                    Return Nothing
                End Try

            Else
                If numrec > 0 Then
                    main.SerPort.ReceivedBytesThreshold = numrec
                    main.TimRecTimeout.Interval = timeout
                    main.TimRecTimeout.Enabled = True
                    main.TimRecTimeout.Start()
                    RecTimeOut = False
                    Ontvangst = False
                End If
            End If
            If numrec > 0 Then
                Do Until Ontvangst
                    Application.DoEvents()
                    If RecTimeOut Then
                        ' CancelComms, IgnoreTimeOut and ApplicationIsClosing each end the wait
                        ' without a message. Only the first two also leave Connected unchanged.
                        If CancelComms Then Return Nothing
                        If IgnoreTimeOut Then
                            Return Nothing
                        End If
                        If Not SkipTimeoutMessage Then
                            If ApplicationIsClosing Then
                                Return Nothing
                            End If
                            MsgBox("The device is not responding or is not a converter." & vbCrLf &
                                   "Check the cable and the power supply.", MsgBoxStyle.Information)
                        End If
                        Connected = False
                        Return Nothing
                    Else
                        If TestInbufferCount Then
                            wf = main.SerPort.BytesToRead
                            ' With TestInbufferCount set, two or more waiting bytes count as a
                            ' reply, regardless of ReceivedBytesThreshold.
                            If wf > 1 Then
                                Ontvangst = True
                            End If
                        End If
                    End If
                Loop
                main.TimRecTimeout.Stop()
                main.TimRecTimeout.Enabled = False
                If Ontvangst Then
                    ' RecBufString is rebuilt from the first numrec bytes of Recbuf, one character
                    ' per byte, so Recbuf must hold at least numrec bytes.
                    If Not TestInbufferCount Then
                        RecBufString = ""
                        For wf = 0 To numrec - 1
                            RecBufString &= ChrW(Recbuf(wf))
                        Next
                    End If
                    Connected = True
                    NoConnectionYet = False
                    main.LabelRx.BackColor = Color.Green
                    main.TimerRx.Interval = 100
                    main.TimerRx.Enabled = True
                    main.TimerRx.Start()
                    Return True
                End If
            Else
                Connected = True
                Return True
            End If
        Else
            Connected = False
            ComFout = True
            MsgBox("The selected communication port " & ComPoort & " is not available." & vbCrLf &
                   "Connect the device to the computer in order to use " & ComPoort & " (or another port).", MsgBoxStyle.Exclamation)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds text from aantal bytes of Recbuf starting at index ArrayPos. For example, ArrayPos 2
    ''' and aantal 3 read Recbuf(2) to Recbuf(4). A zero byte in the range returns "onbekend" or
    ''' "unknown" when TaalIndex is 0 or 1. For any other TaalIndex the zero is kept and reading
    ''' goes on.
    ''' </summary>
    Public Function StringUitRecBuf(ArrayPos As Byte, aantal As Byte) As String
        Dim TotalRecString As String
        Dim i As Byte
        TotalRecString = ""
        ' ArrayPos: index responds to decimal value is index +1
        For i = ArrayPos To ArrayPos + (aantal - 1)
            TotalRecString = TotalRecString & ChrW(Recbuf(i))
            If Recbuf(i) = 0 Then
                If TaalIndex = 0 Then
                    Return "onbekend"
                ElseIf TaalIndex = 1 Then
                    Return "unknown"
                End If
            End If
        Next
        Return TotalRecString
    End Function

    ''' <summary>
    ''' Reads the first eight bytes of Recbuf as characters and inserts "20" after the sixth. Bytes
    ''' spelling "abcdefgh" give "abcdef20gh". Any zero byte returns the English "unknown" whatever
    ''' TaalIndex is.
    ''' </summary>
    Public Function SoftwareVersieDatumUitRecBuf() As String
        Dim TotalRecString As String
        Dim i As Byte
        TotalRecString = ""
        For i = 0 To 7
            TotalRecString = TotalRecString & ChrW(Recbuf(i))
            If i = 5 Then TotalRecString = TotalRecString & "20" ' 2 merged bytes encoded, insert 20 again to year info
            If Recbuf(i) = 0 Then
                Return "unknown"
            End If
        Next
        Return TotalRecString
    End Function

    ''' <summary>
    ''' Reads a byte whose hex digits are decimal digits as that decimal number. For example,
    ''' &amp;H25 (37) gives "25" and then 2 * 10 + 5 = 25.
    ''' </summary>
    Public Function HexToDec(x As Byte) As Byte
        Dim tempstring As String
        ' Values below 16 have a single hex digit equal to the decimal one, so x is returned
        ' unchanged.
        If x < 16 Then
            tempstring = Format(x, "")
        Else
            tempstring = Hex(x)
        End If

        ' A hex digit A to F makes the text non-numeric in most cases, for example &H2A gives
        ' "2A", and such bytes return 0.
        If IsNumeric(tempstring) Then
            If Len(tempstring) = 2 Then
                Return Val(Left(tempstring, 1)) * 10 + Val(Right(tempstring, 1))
            Else
                Return x
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Inverse of HexToDec for 10 to 99. Each decimal digit becomes a hex digit, so 25 gives 2 * 16
    ''' + 5 = 37 (&amp;H25). Single-digit values and values of 100 or more come back unchanged.
    ''' </summary>
    Public Function DecToHex(x As Byte) As Byte
        Dim tempstring As String
        tempstring = Format(x, "")

        If Len(tempstring) = 2 Then
            Return Val(Left(tempstring, 1)) * 16 + Val(Right(tempstring, 1))
        Else
            Return x
        End If
    End Function

    ''' <summary>
    ''' Returns all eight bits, most significant first, as "0" and "1" characters. For example 5
    ''' gives "00000101" and 200 gives "11001000".
    ''' </summary>
    Public Function DecToBin(ByVal x As Byte) As String
        ' Check higher weight first, step down by substracting
        Dim w As Byte
        w = x
        DecToBin = ""
        If w >= 128 Then
            DecToBin = DecToBin & "1"
            w = w - 128
        Else
            DecToBin = DecToBin & "0"
        End If
        If w >= 64 Then
            DecToBin = DecToBin & "1"
            w = w - 64
        Else
            DecToBin = DecToBin & "0"
        End If
        If w >= 32 Then
            DecToBin = DecToBin & "1"
            w = w - 32
        Else
            DecToBin = DecToBin & "0"
        End If
        If w >= 16 Then
            DecToBin = DecToBin & "1"
            w = w - 16
        Else
            DecToBin = DecToBin & "0"
        End If
        If w >= 8 Then
            DecToBin = DecToBin & "1"
            w = w - 8
        Else
            DecToBin = DecToBin & "0"
        End If
        If w >= 4 Then
            DecToBin = DecToBin & "1"
            w = w - 4
        Else
            DecToBin = DecToBin & "0"
        End If
        If w >= 2 Then
            DecToBin = DecToBin & "1"
            w = w - 2
        Else
            DecToBin = DecToBin & "0"
        End If
        If w >= 1 Then
            DecToBin = DecToBin & "1"
            w = w - 1
        Else
            DecToBin = DecToBin & "0"
        End If

        Return DecToBin
    End Function


    Public Function PadToTwoDigits(x As String) As String
        PadToTwoDigits = x  ' Function to add leading zero to String For date input when value is 0 to 9
        ' Only a one-character string gets a leading zero, so "" stays "" and "123" stays "123".
        If Len(PadToTwoDigits) = 1 Then PadToTwoDigits = "0" & PadToTwoDigits
        Return PadToTwoDigits
    End Function

    Public Function PadToDigits(x As String, num As Byte) As String
        Dim i As Byte
        PadToDigits = x  ' Function to add leading zero's to String 
        ' Each pass adds at most one zero while the text is shorter than num. Because there are
        ' num passes, a string of any length up to num reaches num characters, so "7" with num 3
        ' gives "007". Longer strings are left as they are.
        For i = 1 To num ' repeat added zero for num values given 
            If PadToDigits.Length < num Then PadToDigits = "0" & PadToDigits
        Next
        Return PadToDigits
    End Function

    ''' <summary>
    ''' Index 0 holds the unknown entry, so a month number from 1 to 12 indexes its name directly.
    ''' Maand_EN has the same layout.
    ''' </summary>
    Public Maand As String() = {"onbekend", "januari", "februari", "maart", "april", "mei", "juni", "juli", "augustus", "september", "oktober", "november", "december"}
    Public Maand_EN As String() = {"unknown", "January", "February", "March", "April", "May", "June", "July", "August", "September", "October", "November", "December"}
    ''' <summary>
    ''' Eight entries with "sunday" at both index 0 and index 7, so a Sunday numbered 0 or 7 finds
    ''' the same name.
    ''' </summary>
    Public WeekdayNames As String() = {"sunday", "monday", "tuesday", "wednesday", "thursday", "friday", "saturday", "sunday"}

End Module
