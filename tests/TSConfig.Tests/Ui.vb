Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test's forms on one thread of their own, as the program runs them, and answers the
''' windows that they open modally.
''' </summary>
Module Ui

    Function TheMain() As TSConfig.main
        Return Global.TSConfig.My.MyProject.Forms.main
    End Function

    Function TheConnect() As TSConfig.connect
        Return Global.TSConfig.My.MyProject.Forms.connect
    End Function

    Function TheTimeclock() As TSConfig.timeclock
        Return Global.TSConfig.My.MyProject.Forms.timeclock
    End Function

    ''' <summary>Starts main and connects by hand to the stand-in on /dev/ttyUSB0.</summary>
    Sub StartConnected()
        Answer(Of connect)(Sub(c)
                               c.ListBox1.SelectedItem = "/dev/ttyUSB0"
                               c.ButtonConnect.PerformClick()
                           End Sub)
        TheMain().Show()
        Assert.True(WaitUntil(Function() Connected AndAlso Not TheConnect().Visible))
    End Sub

    ''' <summary>
    ''' Runs the steps one after another from a timer, the current one at each tick until it returns
    ''' True, so that they run inside whatever loop the forms are in; True once all have.
    ''' </summary>
    Function Steps(ParamArray todo As Func(Of Boolean)()) As Func(Of Boolean)
        Dim i As Integer
        Dim tm As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                tm.Stop()
                                If todo(i)() Then i += 1
                                If i < todo.Length Then tm.Start()
                            End Sub
        tm.Start()
        Return Function() i = todo.Length
    End Function

    ''' <summary>A step that does act and is done.</summary>
    Function Done(act As Action) As Func(Of Boolean)
        Return Function()
                   act()
                   Return True
               End Function
    End Function

    ''' <summary>Runs body on a new thread, where the default instances are new, then closes the port.</summary>
    Sub RunUi(body As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    body()
                                Catch ex As Exception
                                    failure = ExceptionDispatchInfo.Capture(ex)
                                Finally
                                    If TheMain().SerPort.IsOpen Then TheMain().SerPort.Close()
                                    For Each f In Application.OpenForms.Cast(Of Form).ToList()
                                        f.Dispose()
                                    Next
                                    Connected = False
                                    ApplicationIsClosing = False
                                    IgnoreTimeOut = False
                                End Try
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        If Not t.Join(60000) Then Throw New TimeoutException("the forms did not finish")
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    ''' <summary>Hands each window of type T to act, each time it becomes visible.</summary>
    Sub Answer(Of T As Form)(act As Action(Of T))
        Dim seen As New List(Of Form)
        Dim tm As New System.Windows.Forms.Timer With {.Interval = 100}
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

    ''' <summary>Closes every message box that opens and returns the list of their texts.</summary>
    Function Messages() As List(Of String)
        Dim texts As New List(Of String)
        Dim tm As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each f In Application.OpenForms.Cast(Of Form).ToList()
                                    If f.Visible AndAlso f.GetType.Assembly Is GetType(Form).Assembly Then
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
