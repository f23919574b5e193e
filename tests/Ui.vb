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
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                Seen.Add(f.Text & "|" & CStr(Field(f, "msgbox_text")))
                ' A box nobody expected gets its first button, and the test sees it in Seen.
                Dim press As String = If(Answers.Count > 0, Answers.Dequeue(), f.Controls(0).Text)
                For Each c As Control In f.Controls
                    If c.Text = press Then CType(c, Button).PerformClick() : Return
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
        Pump(Function() m.IE.ReadyState = WebBrowserReadyState.Complete AndAlso Not m.IE.IsBusy)
    End Sub

    ''' <summary>Starts the program as My.MyApplication does, answering its message boxes.</summary>
    Public Function Start(ByVal ParamArray buttons() As String) As Main
        Seen.Clear()
        Answers.Clear()
        Answer(buttons)
        Dim app As New My.MyApplication
        Call Invoke(app, "OnCreateMainForm")
        Dim m As Main = CType(app.GetType().GetProperty("MainForm", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(app), Main)
        m.Show()
        Settle(m)
        Return m
    End Function

    ''' <summary>Closes the window, answering the exit question.</summary>
    Public Sub Finish(ByVal m As Main, Optional ByVal button As String = "Yes")
        Answer(button)
        m.Close()
        Pump(Function() Answers.Count = 0)
    End Sub

    Public Function Field(ByVal o As Object, ByVal name As String) As Object
        Return o.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(o)
    End Function

    Public Function Invoke(ByVal o As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(o, args)
    End Function

End Module
