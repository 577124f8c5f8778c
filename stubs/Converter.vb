''' <summary>
''' The converter's stand-in, not the converter: a device is not rebuilt. It sits on the far end of
''' a linked pseudo-terminal pair whose other end is /dev/ttyUSB0 and answers TSConfig's serial
''' protocol (shared/NOTES.md) from its own state in memory: its ID byte, its clock (running on
''' with real time once set), a 256-byte settings memory and its firmware image, whose first 8
''' bytes are its version name.
''' Usage: mono Converter.exe PATH [ID in hex, default 57: a TS4002] [VERSION, default ts42v10]
''' </summary>
Module Converter

    ' Mono's FileStream writes back the bytes that it has read when it both reads and writes:
    ' the two directions get a stream each.
    Private input As FileStream
    Private output As FileStream
    Private id As Byte = &H57
    Private clockSet As DateTime = DateTime.Now
    Private clockRun As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
    Private wintersummer As Byte = 1
    Private memory(255) As Byte
    Private image As Byte()
    Private flash As New List(Of Byte)

    Sub Main(args As String())
        input = New FileStream(args(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        output = New FileStream(args(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        If args.Length > 1 Then id = Convert.ToByte(args(1), 16)
        image = Text.Encoding.ASCII.GetBytes(If(args.Length > 2, args(2), "ts42v10").PadRight(8))
        Console.WriteLine("ready")
        Do
            Select Case Take()
                Case &H5
                    Send(&H4)
                Case &H0
                    ' the ID request is five zero bytes
                    Take(4)
                    Send(id)
                Case &HFE
                    Command(Take())
            End Select
        Loop
    End Sub

    Private Sub Command(c As Byte)
        Select Case c
            Case &H41
                Dim now = clockSet + clockRun.Elapsed
                Send(Bcd(now.Day), Bcd(now.Month), Bcd(now.Year Mod 100), Bcd(now.Hour), Bcd(now.Minute), Bcd(now.Second),
                     CByte((now.DayOfWeek + 6) Mod 7), wintersummer)
            Case &H40
                Dim b = Take(8)
                Try
                    clockSet = New DateTime(2000 + Dec(b(2)), Dec(b(1)), Dec(b(0)), Dec(b(3)), Dec(b(4)), Dec(b(5)))
                    clockRun.Restart()
                    wintersummer = b(7)
                Catch ex As ArgumentOutOfRangeException
                    ' not a date: the clock runs on as it was
                End Try
            Case &H4
                Dim a = Take(3)
                Dim data = Take(a(2))
                For i = 0 To data.Length - 1
                    memory((a(0) * 256 + a(1) + i) And 255) = data(i)
                Next
                Send(&H4)
            Case &H3
                Dim a = Take(3)
                Send(Enumerable.Range(0, a(2)).Select(Function(i) memory((a(0) * 256 + a(1) + i) And 255)).ToArray())
            Case &H39
                ' stores the settings: they are kept in memory already
            Case &H30
                Send(image.Take(8).ToArray())
            Case &H50
                Dim a = Take(2)
                Dim block = Take(64)
                Dim at = (a(0) * 256 + a(1)) * 64
                Do While flash.Count < at + 64
                    flash.Add(&HFF)
                Loop
                For i = 0 To 63
                    flash(at + i) = block(i)
                Next
                Send(&H4)
            Case &H51
                ' the new image runs from now on
                image = flash.ToArray()
                flash.Clear()
                Send(&H4)
        End Select
    End Sub

    Private Function Take() As Byte
        Dim b = input.ReadByte()
        If b < 0 Then End
        Return b
    End Function

    Private Function Take(count As Integer) As Byte()
        Return Enumerable.Range(0, count).Select(Function(i) Take()).ToArray()
    End Function

    Private Sub Send(ParamArray bytes As Byte())
        output.Write(bytes, 0, bytes.Length)
        output.Flush()
    End Sub

    Private Function Bcd(v As Integer) As Byte
        Return (v \ 10) * 16 + v Mod 10
    End Function

    Private Function Dec(b As Byte) As Integer
        Return (b >> 4) * 10 + (b And 15)
    End Function

End Module
