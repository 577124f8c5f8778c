Public Class main

    Public softwareversie As String = ""
    Public RequestFirmwareUpdate As Boolean = False
    Public ConnectMode As String = "normal"
    Public DemoMode As Boolean = False
    Public ComCount As Integer
    Public IgnoreChange As Boolean = False
    Public Commfalsecounter As Integer

    Private Sub main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        BaudRateValueDefault = 9600
        BaudRateValue = BaudRateValueDefault
        ReDim Recbuf(8191)
        ' The help setting is applied as the options dialog applies it.
        If CInt(Val(GetSetting(Application.ProductName, "options", "help", "1"))) = 1 Then
            TextBoxHelp.Visible = True
            GroupBoxHelp.Text = "Help"
            TextBoxHelp.Text = "Click anywhere to show help on topics..."
        Else
            TextBoxHelp.Visible = False
            GroupBoxHelp.Text = "Help (disabled in options)"
        End If
    End Sub

    Private Sub main_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        OpenConnect()
    End Sub

    Private Sub main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ApplicationIsClosing = True
        If SerPort.IsOpen Then SerPort.Close()
    End Sub

    ''' <summary>
    ''' Opens the connect dialog; a connect made earlier ends first. After a connect the firmware
    ''' version is read; after Start in bootloader mode the firmware update begins.
    ''' </summary>
    Private Sub OpenConnect()
        If SerPort.IsOpen Then SerPort.Close()
        Connected = False
        ToolStripStatusConnect.Visible = False
        connect.ShowDialog(Me)
        If ConnectMode = "boot" AndAlso DemoMode Then
            AskFirmwareUpdate()
        ElseIf Connected Then
            ReadSoftwareVersion()
        End If
    End Sub

    Private Sub ReadSoftwareVersion()
        If CommS(2, 8, 1000, "þ" & ChrW(&H30)) Then softwareversie = RTrim(StringUitRecBuf(0, 8))
    End Sub

    Private Sub ConnectToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConnectToolStripMenuItem.Click
        OpenConnect()
    End Sub

    Private Sub TimeClockToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TimeClockToolStripMenuItem.Click
        LoadClockData()
        timeclock.ShowDialog(Me)
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OptionsToolStripMenuItem.Click
        options.ShowDialog(Me)
        If RequestFirmwareUpdate Then
            RequestFirmwareUpdate = False
            AskFirmwareUpdate()
        End If
    End Sub

    Private Sub AskFirmwareUpdate()
        OpenFileDialogFirmware.InitialDirectory = PathSoftwareFiles_Last
        If OpenFileDialogFirmware.ShowDialog(Me) = DialogResult.OK Then FirmwareUpdate(OpenFileDialogFirmware.FileName)
    End Sub

    ''' <summary>
    ''' Sends a firmware file to the converter in 64-byte blocks (FE 50, the block number, 64 bytes,
    ''' the last block padded with FF), each answered 04, then FE 51, answered 04. On a missing or
    ''' wrong answer it stops and says that the update failed.
    ''' </summary>
    Public Function FirmwareUpdate(fileName As String) As Boolean
        Dim image() As Byte = IO.File.ReadAllBytes(fileName)
        Dim block, i As Integer
        Dim messw As String
        Dim ok As Boolean = True
        PathSoftwareFiles_Last = IO.Path.GetDirectoryName(fileName)
        For block = 0 To (image.Length - 1) \ 64
            messw = "þ" & ChrW(&H50) & ChrW(block \ 256) & ChrW(block Mod 256)
            For i = block * 64 To block * 64 + 63
                messw &= ChrW(If(i < image.Length, image(i), &HFF))
            Next
            ok = CommS(68, 1, 1000, messw) AndAlso Recbuf(0) = &H4
            If Not ok Then Exit For
        Next
        ok = ok AndAlso CommS(2, 1, 1000, "þ" & ChrW(&H51)) AndAlso Recbuf(0) = &H4
        If ok Then
            FlashPerformed = True
            ReadSoftwareVersion()
            MsgBox("The firmware update is done." & vbCrLf & "Firmware version: " & softwareversie, MsgBoxStyle.Information)
        Else
            MsgBox("The firmware update failed." & vbCrLf & "Check the connection and try again.", MsgBoxStyle.Exclamation)
        End If
        Return ok
    End Function

    ''' <summary>
    ''' Fills Clockbuf with the converter's 24 hour bytes, read from address 0020. In demonstration
    ''' mode, with no converter, they are all zero.
    ''' </summary>
    Public Sub LoadClockData()
        ReDim Clockbuf(23)
        If DemoMode Then Exit Sub
        If CommS(5, 25, 1000, "þ" & ChrW(&H3) & ChrW(&H0) & ChrW(&H20) & ChrW(&H19)) Then
            Array.Copy(Recbuf, Clockbuf, 24)
        End If
    End Sub

    ''' <summary>
    ''' Waits ms milliseconds while the window goes on working.
    ''' </summary>
    Public Sub Wacht(ByVal ms As Integer)
        TimDelayTimeOut = False
        TimerWacht.Interval = ms
        TimerWacht.Start()
        Do Until TimDelayTimeOut
            Application.DoEvents()
        Loop
    End Sub

    Private Sub TimerWacht_Tick(sender As Object, e As EventArgs) Handles TimerWacht.Tick
        TimerWacht.Stop()
        TimDelayTimeOut = True
    End Sub

    Private Sub TimRecTimeout_Tick(sender As Object, e As EventArgs) Handles TimRecTimeout.Tick
        TimRecTimeout.Stop()
        RecTimeOut = True
    End Sub

    ''' <summary>
    ''' While a reply is awaited, moves the waiting bytes into Recbuf once SerPort's threshold is
    ''' reached (what DataReceived would do). When the port cannot be read, because the converter
    ''' has gone, nothing is received, and CommS's timeout ends the wait.
    ''' </summary>
    Private Sub TimerReceive_Tick(sender As Object, e As EventArgs) Handles TimerReceive.Tick
        If Ontvangst OrElse Not SerPort.IsOpen Then Exit Sub
        Try
            If SerPort.BytesToRead >= SerPort.ReceivedBytesThreshold Then
                RecCount = SerPort.Read(Recbuf, 0, SerPort.BytesToRead)
                Ontvangst = True
            End If
        Catch ex As IO.IOException
        End Try
    End Sub

    Private Sub TimerTx_Tick(sender As Object, e As EventArgs) Handles TimerTx.Tick
        TimerTx.Stop()
        LabelTx.BackColor = SystemColors.Control
    End Sub

    Private Sub TimerRx_Tick(sender As Object, e As EventArgs) Handles TimerRx.Tick
        TimerRx.Stop()
        LabelRx.BackColor = SystemColors.Control
    End Sub

End Class
