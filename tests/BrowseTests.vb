Imports System.IO

''' <summary>Browsing, print, Refresh 2 and exit, through the window's own controls.</summary>
Public Class BrowseTests

    ''' <summary>
    ''' The thread is opened from the address bar, so the back, forward, back sequence that follows
    ''' only works if the window had already loaded the vbforums home page before it.
    ''' </summary>
    <Test()> Public Sub AddressBarTitleAndHistory()
        Dim m As Main = Later()
        m.txtAddress.Text = Thread
        Invoke(m, "txtAddress_KeyDown", m.txtAddress, New KeyEventArgs(Keys.Enter))
        Settle(m)
        Assert.That(m.Text, [Is].EqualTo("VBForums - Split a comma separated line"))
        m.btnBack.PerformClick()
        Settle(m)
        Assert.That(m.txtAddress.Text, [Is].EqualTo("http://vbforums.com/"))
        m.btnForward.PerformClick()
        Settle(m)
        Assert.That(m.txtAddress.Text, [Is].EqualTo(Thread))
        ' Forward from the newest entry shows the first message. Back then returns to the home
        ' page, and a second Back at the oldest entry shows the second message, so Seen holds
        ' exactly these two in that order.
        m.btnForward.PerformClick()
        m.btnBack.PerformClick()
        Settle(m)
        m.btnBack.PerformClick()
        Assert.That(Seen, [Is].EqualTo({"Can't Go Foward|I'd Love to, but I can't", "Can't Go Back|I Can't Do It Cappin! I Just Don't Have Da Powa!"}))
        Finish(m)
    End Sub

    <Test()> Public Sub HomeButtonsRefreshStopProgressAndTempFile()
        Dim m As Main = Later()
        Dim loads As Integer, shown As Boolean
        ' Counts finished loads: the second home button, Refresh and MenuItem3 each load a page,
        ' which gives the three expected below.
        AddHandler m.IE.DocumentCompleted, Sub() loads += 1
        ' OrElse keeps shown True once PBar has been seen visible during any progress event, even
        ' after the bar is hidden again.
        AddHandler m.IE.ProgressChanged, Sub() shown = shown OrElse m.PBar.Visible
        m.btnHome2.PerformClick()
        Settle(m)
        Assert.That(m.txtAddress.Text, [Is].EqualTo("http://codeguru.com/forum/"))
        m.btnRefresh.PerformClick()
        Settle(m)
        m.MenuItem3.PerformClick()
        Settle(m)
        Assert.That(loads = 3 AndAlso shown AndAlso Not m.PBar.Visible)
        ' IE's progress -1 at the end of a load.
        Invoke(m, "IE_ProgressChanged", m.IE, New WebBrowserProgressChangedEventArgs(-1, 100))
        ' A value of -1 is not set as it stands; the bar is expected to sit at its maximum of 100
        ' afterwards.
        Assert.That(m.PBar.Value, [Is].EqualTo(100))
        ' temp.txt in the startup folder holds the HTML of the last loaded page, checked here for
        ' a table row and the page footer.
        Assert.That(File.ReadAllText(Path.Combine(Application.StartupPath, "temp.txt")), Does.Contain("<TR").And.Contain("Copyright Jupitermedia Corp."))
        m.btnHome1.PerformClick()
        m.btnStop.PerformClick()
        ' One second of pumping gives a load that Stop failed to cancel time to complete; the
        ' count staying at three and the address unchanged show the first home page never loaded.
        Dim wait As Date = Now.AddSeconds(1)
        Pump(Function() Now > wait)
        Assert.That(loads = 3 AndAlso m.txtAddress.Text = "http://codeguru.com/forum/")
        Finish(m)
    End Sub

    <Test()> Public Sub PrintSaysWhenItCannot()
        Dim m As Main = Later()
        ' With no page loaded, Print shows an error message instead of printing.
        m.btnPrint.PerformClick()
        Assert.That(Seen, [Is].EqualTo({"Error|No Document to Print"}))
        Finish(m)
    End Sub

    <Test()> Public Sub Refresh2AppliesTheModsAgain()
        Dim m As Main = Later()
        Go(m, "http://vbforums.com/subscription.php")
        ' Opening the subscriptions page brings up the Subscriptions dialog; Button3 closes it,
        ' and MenuItem13 has to bring it up again for the same page.
        Application.OpenForms.OfType(Of Subscriptions).Single().Button3.PerformClick()
        Assert.That(Application.OpenForms.OfType(Of Subscriptions), [Is].Empty)
        m.MenuItem13.PerformClick()
        Application.OpenForms.OfType(Of Subscriptions).Single().Close()
        Finish(m)
    End Sub

    <Test()> Public Sub ExitAsksAndYesSaves()
        Dim m As Main = Later("No")
        ' The menuSmart click turns Smart code off, so the False read back from save.dat after the
        ' window is disposed shows the setting was saved on the way out.
        m.menuSmart.PerformClick()
        m.MenuItem6.PerformClick()
        ' "No" to the Leave? prompt keeps the window open, and that prompt is the only message
        ' shown.
        Assert.That(m.Visible AndAlso Seen.Single().StartsWith("Leave?|"))
        Finish(m)
        Assert.That(m.IsDisposed)
        Assert.That(CBool(Field(FileRAM.OpenObject("save.dat"), "SmartCode")), [Is].False)
    End Sub

End Class
