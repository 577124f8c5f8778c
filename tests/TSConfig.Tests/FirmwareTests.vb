''' <summary>
''' Drives firmware updates through the main window against the converter program on /dev/ttyUSB0.
''' It checks the version that the options dialog shows, a full update started from the options, an
''' update that fails when the converter stops answering, and an update started from the connect
''' dialog's bootloader mode. Each update test builds its own file and, in Finally, runs
''' StandIn("start") and deletes the file whether or not its asserts pass.
''' </summary>
Public Class FirmwareTests

    ''' <summary>
    ''' A firmware file of 200 bytes whose first 8 are the version name ts42v11, alone in a folder
    ''' that the file dialog then starts in.
    ''' </summary>
    Private Shared Function FirmwareFile() As String
        ' PathSoftwareFiles_Last is set first because AskFirmwareUpdate starts the file dialog in
        ' that folder.
        PathSoftwareFiles_Last = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "tsconfig-firmware")).FullName
        Dim file = IO.Path.Combine(PathSoftwareFiles_Last, "ts42v11.bin")
        Dim image = Enumerable.Range(0, 200).Select(Function(i) CByte(i)).ToArray()
        ' The first 8 bytes become "ts42v11 ", which the converter returns for FE 30 once flashed
        ' and ReadSoftwareVersion trims to ts42v11. With 200 bytes FirmwareUpdate sends blocks 0
        ' to 3, since (200 - 1) \ 64 = 3, and the last block holds bytes 192 to 199 and 56 FF
        ' bytes.
        Text.Encoding.ASCII.GetBytes("ts42v11 ").CopyTo(image, 0)
        IO.File.WriteAllBytes(file, image)
        Return file
    End Function

    <Fact>
    Sub OptionsShowsTheConvertersFirmwareVersion()
        RunUi(Sub()
                  StartConnected()
                  Dim shown As String = Nothing
                  Answer(Of options)(Sub(o)
                                         shown = o.LabelFirmwareversion.Text
                                         o.Close()
                                     End Sub)
                  TheMain().OptionsToolStripMenuItem.PerformClick()
                  ' ts42v10 is the version the converter program answers with when it is started
                  ' without a VERSION argument.
                  Assert.Equal("ts42v10", shown)
              End Sub)
    End Sub

    <Fact>
    Sub FirmwareUpdateFromTheOptions()
        Dim file = FirmwareFile()
        Try
            RunUi(Sub()
                      StartConnected()
                      Dim texts = Messages()
                      ' The update button must leave RequestFirmwareUpdate set, because that is
                      ' the only way the menu click reaches AskFirmwareUpdate. The click clears
                      ' the flag first, as the False assert below checks.
                      Answer(Of options)(Sub(o) o.ButtonFirmwareUpdate.PerformClick())
                      AnswerFirmwareFile(file)
                      TheMain().OptionsToolStripMenuItem.PerformClick()
                      Assert.Equal("ts42v11", TheMain().softwareversie)
                      Assert.True(FlashPerformed)
                      Assert.False(TheMain().RequestFirmwareUpdate)
                      Assert.Contains(texts, Function(t) t.StartsWith("The firmware update is done."))
                  End Sub)
        Finally
            StandIn("start")
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Sub UpdateFailsWhenTheConverterStopsAnswering()
        Dim file = IO.Path.GetTempFileName()
        ' An upper bound of 64 * 300 gives 19201 bytes, so 301 blocks, and the transfer is still
        ' running when the step below fires.
        IO.File.WriteAllBytes(file, New Byte(64 * 300) {})
        Try
            RunUi(Sub()
                      StartConnected()
                      Dim texts = Messages()
                      Dim sending = Diagnostics.Stopwatch.StartNew()
                      Steps(Function() sending.ElapsedMilliseconds > 300, Done(Sub() StandIn("stop")))
                      ' A failed block makes CommS or the 04 check false, so the loop exits and
                      ' AndAlso skips FE 51. FirmwareUpdate then returns False with the failure
                      ' message.
                      Assert.False(TheMain().FirmwareUpdate(file))
                      Assert.Contains(texts, Function(t) t.StartsWith("The firmware update failed."))
                      Assert.DoesNotContain(texts, Function(t) t.StartsWith("The firmware update is done."))
                  End Sub)
        Finally
            StandIn("start")
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Sub BootloaderModeUpdatesOnTheChosenPort()
        Dim file = FirmwareFile()
        Try
            RunUi(Sub()
                      Dim texts = Messages()
                      Answer(Of connect)(Sub(c)
                                             c.RadioButtonDemo.PerformClick()
                                             ' Reflection reaches the protected OnKeyDown to give
                                             ' ButtonDemo a B key press. The asserts below expect
                                             ' this to turn the demo choice into bootloader mode.
                                             GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c.ButtonDemo, {New KeyEventArgs(Keys.B)})
                                             c.ListBox1.SelectedItem = "/dev/ttyUSB0"
                                             c.ComboBoxConverterType.SelectedIndex = 1
                                             c.ButtonDemo.PerformClick()
                                         End Sub)
                      AnswerFirmwareFile(file)
                      TheMain().Show()
                      Assert.True(WaitUntil(Function() texts.Count > 0, 30000))
                      Assert.Equal("boot", TheMain().ConnectMode)
                      Assert.Equal("/dev/ttyUSB0", ComPoort)
                      Assert.Equal("Bootloader:", TheConnect().RadioButtonDemo.Text)
                      Assert.Equal("ts42v11", TheMain().softwareversie)
                      Assert.Contains(texts, Function(t) t.StartsWith("The firmware update is done."))
                  End Sub)
        Finally
            StandIn("start")
            IO.File.Delete(file)
        End Try
    End Sub

End Class
