Imports System.IO
Imports System.Reflection

''' <summary>
''' Drives the program as its user would: starts Main, presses the buttons of its message boxes
''' and waits on the message loop for its browser.
''' </summary>
Public Module Ui

    Public Answers As New Queue(Of String)
    ''' <summary>Caption and text of each message box, as "caption|text".</summary>
    Public Seen As New List(Of String)
    Private WithEvents Clicker As New Timer With {.Interval = 50}
    Private FirstSave As Byte()

    ''' <summary>A VBForums thread of the forum stand-in, with code in its posts.</summary>
    Public Const Thread As String = "http://vbforums.com/showthread.php?t=405872"

    Public ReadOnly SaveDat As String = Path.Combine(Application.StartupPath, "save.dat")

    ''' <summary>The buttons to press, in order, on the message boxes to come.</summary>
    Public Sub Answer(ByVal ParamArray buttons() As String)
        For Each b As String In buttons
            Answers.Enqueue(b)
        Next
        Clicker.Start()
    End Sub

    Private Sub Clicker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clicker.Tick
        For Each f As Form In Application.OpenForms
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible AndAlso f.Tag Is Nothing Then
                f.Tag = "answered"
                Seen.Add(f.Text & "|" & CStr(Field(f, "msgbox_text")))
                ' A box nobody expected gets its first button, and the test sees it in Seen.
                Dim press As String = If(Answers.Count > 0, Answers.Dequeue(), f.Controls(0).Text)
                For Each c As Control In f.Controls
                    ' Pressed after this tick, so that a box the press opens gets its answer too.
                    If c.Text = press Then f.BeginInvoke(New MethodInvoker(AddressOf CType(c, Button).PerformClick)) : Return
                Next
            End If
        Next
    End Sub

    ''' <summary>Runs the message loop until done() holds, failing after the given seconds.</summary>
    Public Sub Pump(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 30)
        Dim limit As Date = Now.AddSeconds(seconds)
        Do Until done()
            If Now > limit Then Assert.Fail("timed out; message boxes: " & String.Join(" / ", Seen))
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    ''' <summary>Runs the message loop until the browser has finished the page it is on.</summary>
    Public Sub Settle(ByVal m As Main)
        Pump(Function() Not m.IE.IsBusy)
    End Sub

    ''' <summary>Runs work, which waits on a flag of o's; a wait past the given seconds is ended by
    ''' clearing the flag, and fails.</summary>
    Public Sub Within(ByVal seconds As Integer, ByVal o As Object, ByVal flag As String, ByVal work As Action)
        Dim stuck As Boolean, guard As New Timer With {.Interval = seconds * 1000, .Enabled = True}
        AddHandler guard.Tick, Sub()
                                   stuck = True
                                   SetField(o, flag, False)
                               End Sub
        work()
        guard.Dispose()
        Assert.That(stuck, [Is].False, "waited past " & seconds & " s")
    End Sub

    ''' <summary>Starts the program as My.MyApplication does, answering its message boxes.</summary>
    Public Function Start(ByVal ParamArray buttons() As String) As Main
        Seen.Clear()
        Answers.Clear()
        Answer(buttons)
        ' HKCR\http\shell, as on any Windows, with another browser as the default.
        Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("http\shell").SetValue("", "open")
        Dim app As New Global.VBForumWrapper.My.MyApplication
        Invoke(app, "OnCreateMainForm")
        Dim m As Main = CType(app.GetType().GetProperty("MainForm", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(app), Main)
        m.Show()
        Settle(m)
        Return m
    End Function

    ''' <summary>Starts the program with no save.dat and lets its first run download everything.</summary>
    Public Function FirstRun() As Main
        File.Delete(SaveDat)
        Dim m As Main = Start("OK", "OK", "No")
        FirstSave = File.ReadAllBytes(SaveDat)
        Return m
    End Function

    ''' <summary>Starts the program again from the save.dat of a first run.</summary>
    Public Function Later(ByVal ParamArray buttons() As String) As Main
        Saved()
        Return Start(buttons)
    End Function

    ''' <summary>Puts the save.dat of a first run in place.</summary>
    Public Sub Saved()
        If FirstSave Is Nothing Then Finish(FirstRun())
        File.WriteAllBytes(SaveDat, FirstSave)
    End Sub

    ''' <summary>Loads a page in the window's browser and waits for it.</summary>
    Public Sub Go(ByVal m As Main, ByVal url As String)
        m.IE.Navigate(url)
        Settle(m)
    End Sub

    ''' <summary>Closes the window, answering the exit question.</summary>
    Public Sub Finish(ByVal m As Main, Optional ByVal button As String = "Yes")
        Answer(button)
        m.Close()
        Pump(Function() Answers.Count = 0)
    End Sub

    ''' <summary>Starts the program in a process of its own, as a shell would, with its output read.</summary>
    Public Function Child(ByVal args As String) As Process
        Dim exe As String = """" & Path.Combine(Application.StartupPath, "VBForumWrapper.exe") & """ "
        Return Process.Start(New ProcessStartInfo("mono", exe & args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
    End Function

    ''' <summary>Clicks the button of another process's window on the X display.</summary>
    Public Sub Click(ByVal button As String)
        Dim x As Process = Process.Start(New ProcessStartInfo("xdotool", "search --sync --name ""^" & button & "$"" sleep 1 mousemove --window %1 5 5 click 1") With {.UseShellExecute = False})
        Assert.That(x.WaitForExit(30000))
    End Sub

    Public Function Field(ByVal o As Object, ByVal name As String) As Object
        Return o.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(o)
    End Function

    Public Sub SetField(ByVal o As Object, ByVal name As String, ByVal value As Object)
        o.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(o, value)
    End Sub

    Public Function Invoke(ByVal o As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(o, args)
    End Function

End Module
