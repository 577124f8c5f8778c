''' <summary>
''' Checks the start of the program. Main shows the connect dialog modally over itself once visible,
''' demonstration mode closes that dialog with a converter type and version set, and unticking the
''' help option hides the help box at once and at the next start.
''' </summary>
Public Class StartTests

    <Fact>
    Sub StartShowsTheConnectDialogOverMain()
        RunUi(Sub()
                  Dim modalOverMain As Boolean
                  Answer(Of connect)(Sub(c)
                                         ' OpenConnect runs from main's Shown handler and passes
                                         ' Me to ShowDialog. That gives a modal dialog whose owner
                                         ' is already visible.
                                         modalOverMain = c.Modal AndAlso c.Owner Is TheMain() AndAlso TheMain().Visible
                                         c.Close()
                                     End Sub)
                  TheMain().Show()
                  Assert.True(WaitUntil(Function() modalOverMain))
              End Sub)
    End Sub

    <Fact>
    Sub DemonstrationModeClosesTheDialog()
        RunUi(Sub()
                  Answer(Of connect)(Sub(c)
                                         c.RadioButtonDemo.Checked = True
                                         c.ComboBoxConverterType.SelectedIndex = 1
                                         c.ButtonDemo.PerformClick()
                                     End Sub)
                  TheMain().Show()
                  Assert.True(WaitUntil(Function() TheMain().DemoMode AndAlso Not TheConnect().Visible))
                  Assert.Equal("TS4002", ConverterType)
                  Assert.Equal("ts42v10", TheMain().softwareversie)
              End Sub)
    End Sub

    <Fact>
    Sub UntickingShowHelpHidesTheHelpNowAndAtTheNextStart()
        RunUi(Sub()
                  Dim shown, extra As Boolean
                  ' main_Load reads the help setting under Application.ProductName, while the test
                  ' writes it under TSConfig, so the test relies on that being the product name.
                  SaveSetting("TSConfig", "options", "help", "1")
                  Dim answered As Integer
                  Answer(Of connect)(Sub(c)
                                         answered += 1
                                         c.Close()
                                     End Sub)
                  Answer(Of options)(Sub(o)
                                         o.CheckBoxHelp.Checked = False
                                         shown = TheMain().TextBoxHelp.Visible
                                         extra = o.CheckBoxShowAdvanced.Checked
                                         o.Close()
                                     End Sub)
                  TheMain().Show()
                  Assert.True(WaitUntil(Function() answered = 1 AndAlso Not TheConnect().Visible))
                  Assert.True(TheMain().TextBoxHelp.Visible)
                  TheMain().OptionsToolStripMenuItem.PerformClick()
                  Assert.False(shown)
                  ' Main shows its extra (Tx and Rx) panel, so the options show it ticked.
                  Assert.True(extra)
                  ' A new main runs main_Load again and reads the stored setting, which must no
                  ' longer be 1 since the help stays hidden.
                  TheMain().Dispose()
                  TheMain().Show()
                  Assert.True(WaitUntil(Function() answered = 2 AndAlso Not TheConnect().Visible))
                  Assert.False(TheMain().TextBoxHelp.Visible)
                  ' Turns help back on for later tests.
                  SaveSetting("TSConfig", "options", "help", "1")
              End Sub)
    End Sub

End Class
