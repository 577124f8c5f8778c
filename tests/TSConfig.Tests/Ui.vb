Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the tests' forms on one thread, as the program runs them, and answers the windows that
''' they open modally.
''' </summary>
Module Ui

    Private ReadOnly work As New Concurrent.BlockingCollection(Of Action)
    Private ReadOnly timers As New List(Of System.Windows.Forms.Timer)
    Private uiThread As Thread

    Function TheMain() As TSConfig.main
        Return Global.TSConfig.My.MyProject.Forms.main
    End Function

    Function TheConnect() As TSConfig.connect
        Return Global.TSConfig.My.MyProject.Forms.connect
    End Function

    Function TheTimeclock() As TSConfig.timeclock
        Return Global.TSConfig.My.MyProject.Forms.timeclock
    End Function

    ''' <summary>
    ''' Runs body on the one thread that holds the forms; then closes the port, drops the default
    ''' instances and the test's timers, and puts back what a new start of the program finds.
    ''' </summary>
    Sub RunUi(body As Action)
        If uiThread Is Nothing Then
            uiThread = New Thread(Sub()
                                      For Each act In work.GetConsumingEnumerable()
                                          act()
                                      Next
                                  End Sub) With {.IsBackground = True}
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.Start()
        End If
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim finished As New ManualResetEventSlim()
        work.Add(Sub()
                     Try
                         body()
                     Catch ex As Exception
                         failure = ExceptionDispatchInfo.Capture(ex)
                     Finally
                         timers.ForEach(Sub(tm) tm.Dispose())
                         timers.Clear()
                         If TheMain().SerPort.IsOpen Then TheMain().SerPort.Close()
                         Global.TSConfig.My.MyProject.Forms.timeclock = Nothing
                         Global.TSConfig.My.MyProject.Forms.options = Nothing
                         Global.TSConfig.My.MyProject.Forms.connect = Nothing
                         Global.TSConfig.My.MyProject.Forms.main = Nothing
                         Connected = False
                         ApplicationIsClosing = False
                         IgnoreTimeOut = False
                         finished.Set()
                     End Try
                 End Sub)
        If Not finished.Wait(60000) Then Throw New TimeoutException("the forms did not finish")
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    Private Function NewTimer(interval As Integer) As System.Windows.Forms.Timer
        Dim tm As New System.Windows.Forms.Timer With {.Interval = interval}
        timers.Add(tm)
        Return tm
    End Function

    ''' <summary>Chooses /dev/ttyUSB0 in the connect dialog and clicks Connect.</summary>
    Sub ConnectByHandToTheStandIn(c As connect)
        c.ListBox1.SelectedItem = "/dev/ttyUSB0"
        c.ButtonConnect.PerformClick()
    End Sub

    ''' <summary>Starts main and connects by hand to the stand-in.</summary>
    Sub StartConnected()
        Answer(Of connect)(AddressOf ConnectByHandToTheStandIn)
        TheMain().Show()
        Assert.True(WaitUntil(Function() Connected AndAlso Not TheConnect().Visible))
    End Sub

    ''' <summary>
    ''' Runs the steps one after another from a timer, the current one at each tick until it returns
    ''' True, so that they run inside whatever loop the forms are in.
    ''' </summary>
    Sub Steps(ParamArray todo As Func(Of Boolean)())
        Dim i As Integer
        Dim tm = NewTimer(50)
        AddHandler tm.Tick, Sub()
                                tm.Stop()
                                If todo(i)() Then i += 1
                                If i < todo.Length Then tm.Start()
                            End Sub
        tm.Start()
    End Sub

    ''' <summary>A step that does act and is done.</summary>
    Function Done(act As Action) As Func(Of Boolean)
        Return Function()
                   act()
                   Return True
               End Function
    End Function

    ''' <summary>Hands each window of type T to act, each time it becomes visible.</summary>
    Sub Answer(Of T As Form)(act As Action(Of T))
        Dim seen As New List(Of Form)
        Dim tm = NewTimer(100)
        AddHandler tm.Tick, Sub()
                                Dim f = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible AndAlso Not seen.Contains(x))
                                If f Is Nothing Then Exit Sub
                                seen.Add(f)
                                Dim hidden As EventHandler = Nothing
                                hidden = Sub()
                                             seen.Remove(f)
                                             RemoveHandler f.VisibleChanged, hidden
                                         End Sub
                                AddHandler f.VisibleChanged, hidden
                                tm.Stop()
                                act(f)
                                tm.Start()
                            End Sub
        tm.Start()
    End Sub

    ''' <summary>Answers the firmware file dialog with path, as a user types it and clicks Open.</summary>
    Sub AnswerFirmwareFile(path As String)
        Answer(Of Form)(Sub(f)
                            If f.Text <> "Firmware file" Then Exit Sub
                            Dim all = Descendants(f).ToList()
                            all.OfType(Of ComboBox).First(Function(c) c.Visible AndAlso c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = path
                            all.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                        End Sub)
    End Sub

    Private Function Descendants(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Descendants(x)))
    End Function

    ''' <summary>Closes every message box that opens and returns the list of their texts.</summary>
    Function Messages() As List(Of String)
        Dim texts As New List(Of String)
        Dim tm = NewTimer(100)
        AddHandler tm.Tick, Sub()
                                For Each f In Application.OpenForms.Cast(Of Form).ToList()
                                    If f.Visible AndAlso f.GetType.Assembly Is GetType(Form).Assembly AndAlso f.Text <> "Firmware file" Then
                                        Dim field = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                        texts.Add(If(field Is Nothing, f.Text, field.GetValue(f)))
                                        f.Close()
                                    End If
                                Next
                            End Sub
        tm.Start()
        Return texts
    End Function

    ''' <summary>Starts or stops the converter's stand-in (stubs/converter.sh).</summary>
    Sub StandIn(args As String)
        Dim info As New Diagnostics.ProcessStartInfo("bash", Environment.GetEnvironmentVariable("TSCONFIG_CONVERTER") & " " & args) With {.UseShellExecute = False}
        Using p = Diagnostics.Process.Start(info)
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>Lets the forms work until cond holds; False when ms pass first.</summary>
    Function WaitUntil(cond As Func(Of Boolean), Optional ms As Integer = 10000) As Boolean
        Dim sw = Diagnostics.Stopwatch.StartNew()
        Do Until cond()
            If sw.ElapsedMilliseconds > ms Then Return False
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
        Return True
    End Function

End Module
