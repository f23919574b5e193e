Imports System.IO

''' <summary>The start, the first and later runs, a URL on the command line, the default browser.</summary>
Public Class StartTests

    <Test()> Public Sub StartOpensTheWindowWithItsMenus()
        Dim m As Main = Later()
        Assert.That(m.Visible AndAlso m.IE.Visible AndAlso m.txtAddress.Visible AndAlso m.btnHome1.Visible)
        Assert.That(m.Menu.MenuItems.Cast(Of MenuItem).Select(Function(i) i.Text), [Is].EqualTo({"File", "View", "VBForums", "CodeGuru", "Help"}))
        Finish(m)
    End Sub

    <Test()> Public Sub FirstRunDownloadsBothForumsAndSaves()
        Dim m As Main = FirstRun()
        ' A first run shows the download prompt, a completion message with an empty title, then
        ' the default browser question.
        Assert.That(Seen.Select(Function(s) s.Substring(0, 12)), [Is].EqualTo({"Download For", "|Downlaod co", "Default Brow"}))
        ' The forums of each forum, section headings left out, then Toggle ALL.
        Assert.That(m.MenuForums.MenuItems.Cast(Of MenuItem).Select(Function(i) i.Text), [Is].EqualTo({"Visual Basic 6 and Earlier", "Visual Basic .NET", "Database Development", "C#", "ASP, VB Script", "Chit-Chat", "Forum Feedback", "Toggle ALL"}))
        ' The CodeGuru menu has six entries, Toggle ALL included.
        Assert.That(m.MenuForums2.MenuItems.Count, [Is].EqualTo(6))
        ' 90 members a forum, highest reputation first.
        Dim vb As Object = Field(m, "VBMembers")
        Dim ratings() As Integer = CType(Field(vb, "UserRating"), Integer())
        Assert.That(CType(Field(vb, "UserName"), String()).Take(2), [Is].EqualTo({"noisypointer", "wildheron"}))
        Assert.That(ratings.Take(90), [Is].Ordered.Descending.And.All.GreaterThan(0))
        ' The top member is ID 82140 with 8106, and all 90 ratings are positive and fall in order.
        Assert.That(CType(Field(vb, "UserID"), Integer())(0) = 82140 AndAlso ratings(0) = 8106)
        ' A nonzero ID at index 89 shows the CodeGuru list is also filled to 90.
        Assert.That(CType(Field(Field(m, "CGMembers"), "UserID"), Integer())(89), [Is].Not.EqualTo(0))
        ' Smart code is on after a first run, and save.dat has been written.
        Assert.That(m.menuSmart.Checked AndAlso File.Exists(SaveDat))
        Assert.That(m.IE.Url.OriginalString, [Is].EqualTo("http://vbforums.com/"))
        Finish(m)
    End Sub

    <Test()> Public Sub CancelOnFirstRunEnds()
        ' Without save.dat the child process takes the first-run path; Cancel at the download
        ' prompt ends it and nothing is saved.
        File.Delete(SaveDat)
        Dim p As Process = Child("")
        Click("Cancel")
        Assert.That(p.WaitForExit(30000) AndAlso Not File.Exists(SaveDat))
    End Sub

    <Test()> Public Sub LaterRunRestoresWhatWasSaved()
        Dim m As Main = Later()
        ' Smart code off, CodeGuru default, one forum hidden, an extra smilie and new bounds are
        ' all saved by Finish and checked after Start.
        m.menuSmart.PerformClick()
        m.DefaultCG.PerformClick()
        m.MenuForums.MenuItems(1).PerformClick()
        m.Smilies.Add("http://vbforums.com/images/smilies/cool.png")
        m.SmilieNames.Add("cool")
        m.Bounds = New Drawing.Rectangle(40, 30, 700, 500)
        Finish(m)
        m = Start()
        ' A later run with a fresh cache asks nothing.
        Assert.That(Seen, [Is].Empty)
        Assert.That(m.menuSmart.Checked OrElse m.MenuForums.MenuItems(1).Checked, [Is].False)
        Assert.That(m.SmilieNames.Cast(Of String).Last(), [Is].EqualTo("cool"))
        Assert.That(m.Bounds, [Is].EqualTo(New Drawing.Rectangle(40, 30, 700, 500)))
        Assert.That(m.DefaultCG.Checked AndAlso m.IE.Url.OriginalString = "http://codeguru.com/forum/")
        Assert.That(CType(Field(Field(m, "CGMembers"), "UserName"), String())(0), [Is].EqualTo("wildhornet"))
        Finish(m)
    End Sub

    <Test()> Public Sub OldReputationCacheOffersTheDownload()
        Dim m As Main = Later()
        ' Typed ValueType, so that the boxed cache is changed, not a copy of it.
        Dim cache As ValueType = CType(Field(m, "VBMembers"), ValueType)
        ' DateUpdated set 14 days back makes the next start offer the download.
        cache.GetType().GetField("DateUpdated").SetValue(cache, Now.AddDays(-14))
        SetField(m, "VBMembers", cache)
        Finish(m)
        ' Yes to the update, OK to its completion message, No to the default browser question.
        m = Start("Yes", "OK", "No")
        Assert.That(Seen(0), Does.StartWith("Update Memberlist|User Reputation Cache is 14 Days old"))
        Assert.That(CDate(Field(Field(m, "VBMembers"), "DateUpdated")), [Is].EqualTo(Now).Within(1).Minutes)
        ' The same start with a forum hidden, where the default-browser check after the update fails
        ' (no HKCR\http): the error is shown and the saved forums are kept.
        m.MenuForums.MenuItems(1).PerformClick()
        SetField(m, "VBMembers", cache)
        m.SaveStuff()
        ' Removing the http key makes the default-browser check after the update fail.
        Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree("http")
        Answer("Yes", "OK", "OK")
        Invoke(m, "Main_Load", m, EventArgs.Empty)
        ' No forum download is offered and the hidden forum stays hidden, so the failure does not
        ' reset the saved forums.
        Assert.That(Seen.Where(Function(x) x.StartsWith("Download Forums|")), [Is].Empty)
        Assert.That(m.MenuForums.MenuItems(1).Checked, [Is].False)
        Finish(m)
    End Sub

    <Test()> Public Sub OtherUrlGoesToExplorerAndEnds()
        Saved()
        ' A URL outside the forums is handed to Explorer still encoded, and the process then
        ' exits.
        Dim p As Process = Child("http://example.com/a%20page")
        Assert.That(p.WaitForExit(60000))
        Assert.That(p.StandardOutput.ReadToEnd(), Does.Contain("Explorer: asked to open http://example.com/a%20page"))
    End Sub

    <Test()> Public Sub ForumUrlOpensInTheWindow()
        Saved()
        Dim temp As String = Path.Combine(Application.StartupPath, "temp.txt")
        File.Delete(temp)
        Dim p As Process = Child(Thread)
        ' A forum thread URL keeps the process running; the thread's title shows up in temp.txt
        ' within 60 seconds, and the test then kills the process.
        Pump(Function() File.Exists(temp) AndAlso File.ReadAllText(temp).Contains("Split a comma separated line"), 60)
        Assert.That(p.HasExited, [Is].False)
        p.Kill()
    End Sub

    <Test()> Public Sub YesMakesThisTheDefaultBrowserOnce()
        Dim m As Main = Later()
        Answer("Yes")
        ' Yes makes the program the http handler: openVBFW becomes the default verb, with a
        ' command that quotes the executable's path and passes %1.
        Invoke(m, "CheckDefaultBrowser")
        Dim shell As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("http\shell")
        Assert.That(shell.GetValue(""), [Is].EqualTo("openVBFW"))
        Assert.That(shell.OpenSubKey("OpenVBFW\command").GetValue(""), [Is].EqualTo("""" & Application.ExecutablePath & """ %1"))
        Invoke(m, "CheckDefaultBrowser")
        ' Only one message across both checks, so the question is not asked again once the program
        ' is the handler.
        Assert.That(Seen.Single(), Does.StartWith("Default Browsers|"))
        Finish(m)
    End Sub

End Class
