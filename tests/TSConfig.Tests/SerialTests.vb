''' <summary>
''' Checks the serial connection against the converter program on /dev/ttyUSB0. It covers a connect
''' by hand, the automatic port search, a connect that gets no answer, and the low-level Comm call
''' with and without a reply.
''' </summary>
Public Class SerialTests

    <Fact>
    Sub ConnectByHand()
        RunUi(Sub()
                  StartConnected()
                  Assert.Equal("Connecting TS4002...", TheConnect().LabelStartupMelding2.Text)
                  Assert.Equal("TS4002", ConverterType)
                  Assert.Equal("TS4002", TheMain().ToolStripStatusConverterType.Text)
                  Assert.Equal("/dev/ttyUSB0", TheMain().ToolStripStatusLabelCOMpoort.Text)
                  Assert.True(TheMain().ToolStripStatusConnect.Visible)
              End Sub)
    End Sub

    <Fact>
    Sub AutomaticSearchFindsTheConverter()
        RunUi(Sub()
                  Answer(Of connect)(Sub(c) c.RadioButtonCOMauto.Checked = True)
                  TheMain().Show()
                  ' The automatic search gets up to 30 s to find the port and close the dialog.
                  Assert.True(WaitUntil(Function() Connected AndAlso Not TheConnect().Visible, 30000))
                  Assert.Equal("/dev/ttyUSB0", ComPoort)
                  Assert.Equal("TS4002", ConverterType)
              End Sub)
    End Sub

    <Fact>
    Sub ConnectFailsWhenNoConverterAnswers()
        ' StandIn("stop") runs before the window starts, so the connect gets no reply. The dialog
        ' must still be visible and enabled for another try.
        StandIn("stop")
        Try
            RunUi(Sub()
                      Dim usable As Boolean
                      Dim texts = Messages()
                      Answer(Of connect)(Sub(c)
                                             ConnectByHandToTheStandIn(c)
                                             usable = c.Visible AndAlso c.Enabled AndAlso c.ListBox1.Enabled
                                             c.Close()
                                         End Sub)
                      TheMain().Show()
                      Assert.True(WaitUntil(Function() Not TheConnect().Visible))
                      Assert.True(usable)
                      Assert.False(Connected)
                      Assert.Contains(texts, Function(t) t.StartsWith("The device is not responding"))
                  End Sub)
        Finally
            StandIn("start")
        End Try
    End Sub

    <Fact>
    Sub CommSendsBytesAndReadsTheReply()
        RunUi(Sub()
                  Answer(Of connect)(Sub(c) c.Close())
                  TheMain().Show()
                  Assert.True(WaitUntil(Function() TheMain().Visible AndAlso Not TheConnect().Visible))
                  ComPoort = "/dev/ttyUSB0"
                  ' Comm sends the single byte 05, which the converter answers with 04.
                  Assert.True(Comm(1, 1, 500, {5}))
                  Assert.Equal(4, Recbuf(0))
                  ' Receiving only waits for new bytes: the reply above does not count again.
                  Dim texts = Messages()
                  ' With nothing to send and no new byte arriving, Comm waits its 300 ms and fails
                  ' with its own Dutch timeout message.
                  Assert.False(Comm(0, 1, 300, Nothing))
                  Assert.Contains(texts, Function(t) t.StartsWith("Het apparaat reageert niet."))
              End Sub)
    End Sub

End Class
