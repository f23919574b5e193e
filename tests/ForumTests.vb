''' <summary>What the program does with the forums' pages, against the forum stand-in.</summary>
Public Class ForumTests

    Private Shared Function Items(ByVal menu As MenuItem) As IEnumerable(Of MenuItem)
        ' Gives a menu's children typed as MenuItem, so LINQ can count the checked entries.
        Return menu.MenuItems.Cast(Of MenuItem)()
    End Function

    <Test()> Public Sub HiddenForumsAreCutFromEachIndexAndSaved()
        Dim m As Main = Later()
        ' The second VBForums entry is the forum with f=3, so after it is clicked the index page
        ' loses that forum's row while f=2 stays.
        m.MenuForums.MenuItems(1).PerformClick()
        Go(m, "http://vbforums.com/")
        Assert.That(m.IE.GetHTML, Does.Not.Contain("f=3""><STRONG>").And.Contain("f=2""><STRONG>"))
        ' The eighth entry is Toggle ALL; after it no forum link with a bold title is left on the
        ' index.
        m.MenuForums.MenuItems(7).PerformClick()
        Go(m, "http://vbforums.com/")
        Assert.That(m.IE.GetHTML, Does.Not.Match("f=\d+""><STRONG>"))
        ' The first CodeGuru entry is forum f=7, so it goes from the CodeGuru index while f=9
        ' stays.
        m.MenuForums2.MenuItems(0).PerformClick()
        Go(m, "http://codeguru.com/forum/")
        Assert.That(m.IE.GetHTML, Does.Not.Contain("f=7""><STRONG>").And.Contain("f=9""><STRONG>"))
        Finish(m)
        ' The menus are rebuilt from save.dat on a new start: one VBForums entry is checked and
        ' one CodeGuru entry is unchecked, matching the clicks made before.
        m = Start()
        Assert.That(Items(m.MenuForums).Count(Function(i) i.Checked), [Is].EqualTo(1))
        Assert.That(Items(m.MenuForums2).Count(Function(i) Not i.Checked), [Is].EqualTo(1))
        Finish(m)
    End Sub

    <Test()> Public Sub PerformUpdateRereadsEachForumList()
        ' Yes and OK are given twice, once for each of the two forum updates.
        Dim m As Main = Later("Yes", "OK", "Yes", "OK")
        m.MenuForums.MenuItems(0).PerformClick()
        m.MenuForums2.MenuItems(0).PerformClick()
        m.MenuItem8.PerformClick()
        m.MenuItem9.PerformClick()
        Assert.That(Seen.Where(Function(s) s.StartsWith("Really Update?|WARNING")).Count(), [Is].EqualTo(2))
        ' After both updates every entry in both menus is checked again (8 and 6, Toggle ALL
        ' included), so an update clears earlier hides.
        Assert.That(Items(m.MenuForums).Count(Function(i) i.Checked) = 8 AndAlso Items(m.MenuForums2).Count(Function(i) i.Checked) = 6)
        ' An index page whose last forumdisplay.php link is a forum's.
        Dim page As String = IO.Path.Combine(IO.Path.GetTempPath(), "index.html")
        IO.File.WriteAllText(page, "<a href=""forumdisplay.php?s=1&amp;f=5""><strong>Five</strong></a>")
        ' GetForums runs on a worker task with a ten second wait, so a read that never returns
        ' fails the test instead of hanging it; the page with one forum link gives one entry.
        Dim read = Task.Run(Function() CType(Invoke(m, "GetForums", New Uri(page).AbsoluteUri), ArrayList))
        Assert.That(read.Wait(10000) AndAlso read.Result.Count = 1)
        Finish(m)
    End Sub

    <Test()> Public Sub CacheUpdateReturnsToTheDefaultPage()
        ' Yes to the update, OK to the completion message with an empty title, and No to the
        ' default browser question, in the order of the titles checked below.
        Dim m As Main = Later("Yes", "OK", "No")
        ' Choosing CodeGuru as default unchecks the VBForums default, and the update returns to
        ' this page.
        m.DefaultCG.PerformClick()
        Assert.That(m.DefaultVB.Checked, [Is].False)
        Dim before As Date = CDate(Field(Field(m, "VBMembers"), "DateUpdated"))
        m.MenuItem18.PerformClick()
        Settle(m)
        Assert.That(Seen.Select(Function(s) s.Split("|"c)(0)), [Is].EqualTo({"Update?", "", "Default Browsers"}))
        Assert.That(CDate(Field(Field(m, "VBMembers"), "DateUpdated")), [Is].GreaterThan(before))
        ' Index 89 is the ninetieth name, so the CodeGuru list is filled to its full 90 members.
        Assert.That(CType(Field(Field(m, "CGMembers"), "UserName"), String())(89), [Is].Not.Null)
        Assert.That(m.IE.Url.OriginalString, [Is].EqualTo("http://codeguru.com/forum/"))
        ' A member list that comes as an error page, without the forum's footer, is read and left.
        Within(10, m, "wait4page", Sub() Invoke(m, "GetMembers", "http://vbforums.com/none"))
        Finish(m)
    End Sub

    <Test()> Public Sub VBForumsThreadIsColouredRankedAndThanked()
        Dim m As Main = Later()
        Go(m, Thread)
        Dim html As String = m.IE.GetHTML
        ' Keywords are blue, strings red and comments green inside the posts' code, as FONT tags
        ' in the page.
        Assert.That(html, Does.Contain("<FONT COLOR=#0000FF>Dim</FONT> parts").And.Contain("<FONT COLOR=#bb0000>""Field: ""</FONT>"))
        Assert.That(html, Does.Contain("<FONT COLOR=#00AA00>' TextFieldParser handles quoted fields too</FONT>"))
        ' Each post gets a VBForums rank badge and a gem image, and the Thread Tools button is
        ' kept.
        Assert.That(html, Does.Contain("<B>VBForums #").And.Contain("gem1.bmp").And.Contain("value=""Thread Tools"""))
        ' A thanks button on the two posts of others, none on the member's own.
        Assert.That(html.Split({"about:vbforums.com:thanks:"}, StringSplitOptions.None).Length, [Is].EqualTo(3))
        ' The same page for a member who is logged out: no welcome.
        m.IE.SetTitle("")
        ' temp.txt holds the page just processed. Loading it back without "Welcome, " and with the
        ' title cleared makes MenuItem13 treat it as a logged-out page, and the rank badge still
        ' appears.
        m.IE.Document.Body.InnerHtml = IO.File.ReadAllText(IO.Path.Combine(Application.StartupPath, "temp.txt")).Replace("Welcome, ", "")
        m.MenuItem13.PerformClick()
        Assert.That(m.IE.GetHTML, Does.Contain("<B>VBForums #"))
        ' With Smart code turned off, a new load of the thread has no keyword colour.
        m.menuSmart.PerformClick()
        Go(m, Thread)
        Assert.That(m.IE.GetHTML, Does.Not.Contain("<FONT COLOR=#0000FF>"))
        Finish(m)
    End Sub

    <Test()> Public Sub CodeGuruThreadIsRankedWithoutThanks()
        Dim m As Main = Later()
        Go(m, "http://codeguru.com/forum/showthread.php?t=382977")
        Dim html As String = m.IE.GetHTML
        ' CodeGuru posts get a CodeGurus rank badge and a Global Rep line but no thanks link,
        ' while their code is still coloured.
        Assert.That(html, Does.Contain("<B>CodeGurus #").And.Contain("Global Rep: ").And.Not.Contain("thanks:"))
        Assert.That(html, Does.Contain("<FONT COLOR=#0000FF>"))
        Finish(m)
    End Sub

    <Test()> Public Sub ThanksLinkOfThisRunLeadsToTheReplyFormOnce()
        Dim m As Main = Later()
        Dim link As String = "about:vbforums.com:thanks:2501138:TurboHornet:405872:"
        ' A thanks link with a key that is not this run's ThanksKey gives an empty page.
        Go(m, link & "0123456789ABCDEF0123456789ABCDEF")
        Assert.That(m.IE.GetHTML, [Is].Empty)
        Go(m, link & CStr(Field(m, "ThanksKey")))
        ' With the right key the page is the reputation form for post 2501138.
        Assert.That(m.IE.GetHTML, Does.Contain("action=""http://www.vbforums.com/reputation.php""").And.Contain("name=""p"" value=""2501138"""))
        ' Where IE would post that form, the reputation page it reaches:
        Go(m, "http://www.vbforums.com/reputation.php")
        ' The reputation page leads to an about:finishthanks address whose page carries thread
        ' 405872 and post 2501138.
        Assert.That(m.IE.Url.OriginalString, [Is].EqualTo("about:finishthanks:vbforums.com////"))
        Assert.That(m.IE.GetHTML, Does.Contain("value=405872 name=t").And.Contain("name=p value=2501138"))
        Go(m, "http://www.vbforums.com/reputation.php")
        ' A second visit gives an empty page, so each thanks goes through once.
        Assert.That(m.IE.GetHTML, [Is].Empty)
        Finish(m)
    End Sub

    <Test()> Public Sub ReplyPagesGetTheSmilieTableFourToARow()
        Dim m As Main = Later()
        ' Five smilies fill one row of four and start a second row.
        For i As Integer = 1 To 5
            m.Smilies.Add("http://vbforums.com/images/smilies/smile.gif")
            m.SmilieNames.Add("smile" & i)
        Next
        Go(m, "http://vbforums.com/newreply.php?do=newreply&t=405872")
        Dim html As String = m.IE.GetHTML
        Dim table As String = html.Substring(html.IndexOf("<TABLE><TR><TD><A onclick=""smilie('[IMG]"))
        ' Splitting the first row on <TD> gives five parts, that is four cells.
        Assert.That(table.Substring(0, table.IndexOf("</TR>")).Split({"<TD>"}, StringSplitOptions.None).Length, [Is].EqualTo(5))
        Assert.That(table, Does.Contain("title=""smile5""").And.Contain("</TR></TABLE></FIELDSET>"))
        Go(m, "http://codeguru.com/forum/newreply.php?do=newreply&t=382977")
        ' On CodeGuru's reply page the table closes and is followed by an empty cell.
        Assert.That(m.IE.GetHTML, Does.Contain("</TR></TABLE><TD>&nbsp;</TD>"))
        ' A reply page with smilies turned off has no smilie box, and gets no table.
        m.IE.SetTitle("")
        m.IE.Document.Body.InnerHtml = "<FORM name=vbform><TEXTAREA name=message></TEXTAREA></FORM>"
        m.MenuItem13.PerformClick()
        Assert.That(m.IE.GetHTML, Does.Not.Contain("<TABLE>"))
        Finish(m)
    End Sub

    <Test()> Public Sub SubscriptionsDialogUnsubscribesTheChecked()
        ' Yes and OK answer the first unsubscribe run; Answer queues the same pair again for the
        ' second.
        Dim m As Main = Later("Yes", "OK")
        Go(m, "http://vbforums.com/subscription.php")
        Dim s As Subscriptions = Application.OpenForms.OfType(Of Subscriptions).Single()
        ' With no answer from the network the dialog gives up and says so.
        Dim proxy As Net.IWebProxy = Net.WebRequest.DefaultWebProxy
        ' Every web request goes through this local proxy until the old one is put back after the
        ' run, so later loads still work.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:9")
        s.listThreads.SetItemChecked(0, True)
        ' The run has to end within 45 seconds, and the dialog closes with the message that not
        ' all threads were unsubscribed.
        Within(45, s, "Pause", AddressOf s.btnDoIt.PerformClick)
        Net.WebRequest.DefaultWebProxy = proxy
        Assert.That(s.IsDisposed AndAlso Seen.Last() = "Finished|The forum did not answer; not all of these threads were unsubscribed.")
        Answer("Yes", "OK")
        Go(m, "http://vbforums.com/subscription.php")
        s = Application.OpenForms.OfType(Of Subscriptions).Single()
        Assert.That(s.listThreads.Items.Cast(Of String), [Is].EqualTo({"Read a whole text file into a string", "Split a comma separated line", "Count the words in a string"}))
        s.Button1.PerformClick()
        ' After Button1 and DoIt no subscription is left: the next visit to the page opens no
        ' dialog.
        s.btnDoIt.PerformClick()
        Assert.That(s.IsDisposed AndAlso Seen.Last() = "Finished|Unsubscription Complete!")
        Go(m, "http://vbforums.com/subscription.php")
        Assert.That(Application.OpenForms.OfType(Of Subscriptions), [Is].Empty)
        Finish(m)
    End Sub

End Class
