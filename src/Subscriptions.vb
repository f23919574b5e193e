''' <summary>
''' Unsubscribes the user from the threads they check in the list by pointing the embedded browser
''' at a removal page for each one in turn. IDs supplies the thread number for each list position.
''' Pause links the click handler's wait loop to the browser's progress event. Controls stay
''' disabled for the run, and the form closes when it ends.
''' </summary>
Public Class Subscriptions
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Set before each request and cleared by Slave_ProgressChange; if it is still True after the
    ''' wait, the time limit ran out.
    ''' </summary>
    Dim Pause As Boolean
    ''' <summary>
    ''' Must hold one ID per listThreads item at the same index, because btnDoIt_Click reads IDs(I)
    ''' for checked item I.
    ''' </summary>
    Public IDs As New ArrayList

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim I As Integer
        For I = 0 To Me.listThreads.Items.Count - 1
            Me.listThreads.SetItemChecked(I, True)
        Next
    End Sub

    Private Sub btnDoIt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDoIt.Click
        If MessageBox.Show("Really Unsubscribe these " & Me.listThreads.CheckedIndices.Count & " threads?", "Really?", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            ' DoEvents below still processes clicks, so the controls are disabled to keep the user
            ' from starting a second run or closing mid-loop.
            listThreads.Enabled = False
            Button1.Enabled = False
            btnDoIt.Enabled = False
            Button3.Enabled = False

            Dim I As Integer
            For I = 0 To Me.listThreads.Items.Count - 1
                If Me.listThreads.GetItemChecked(I) Then
                    Pause = True
                    Slave.Navigate("http://vbforums.com/subscription.php?do=removesubscription&t=" & Me.IDs(I))
                    ' DoEvents keeps messages flowing so the browser events can arrive. With no
                    ' event in 30 seconds the forum is taken as out of reach, and the rest stop.
                    Dim Limit As Date = Now.AddSeconds(30)
                    While Pause AndAlso Now < Limit
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(5)
                    End While
                    If Pause Then Exit For
                End If
            Next

            MessageBox.Show(If(Pause, "The forum did not answer; not all of these threads were unsubscribed.", "Unsubscription Complete!"), "Finished")

            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' The first progress report stops the load and releases the wait, so the loop moves on without
    ''' waiting for the page to finish.
    ''' </summary>
    Private Sub Slave_ProgressChange(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_ProgressChangeEvent) Handles Slave.ProgressChange
        Slave.Stop()
        Pause = False
    End Sub

    Private Sub listThreads_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listThreads.SelectedIndexChanged

    End Sub
End Class
