''' <summary>The Custom Smilies and About dialogs and the page's own menu.</summary>
Public Class DialogTests

    <Test()> Public Sub CustomSmiliesListAddSaveAndDelete()
        Dim m As Main = Later("OK")
        ' One smilie is put straight into Main's two lists, so the dialog opens with one list item
        ' and one image.
        m.Smilies.Add("http://vbforums.com/images/smilies/smile.gif")
        m.SmilieNames.Add("smile")
        m.MenuItem7.PerformClick()
        Dim es As EditSmilies = Application.OpenForms.OfType(Of EditSmilies).Single()
        Assert.That(es.ListSmiles.Items.Count = 1 AndAlso es.ImageList1.Images.Count = 1)
        es.txtURL.Text = "http://vbforums.com/images/smilies/biggrin.gif"
        es.txtName.Text = "grin"
        ' Button1 adds the URL and name; after two adds there are three images, one of them the
        ' fallback for the URL with no image.
        es.Button1.PerformClick()
        ' A URL with no image behind it gets error.bmp.
        es.txtURL.Text = "http://vbforums.com/images/smilies/none.gif"
        es.txtName.Text = "none"
        es.Button1.PerformClick()
        Assert.That(es.ImageList1.Images.Count, [Is].EqualTo(3))
        ' save.dat already holds all three names in the order added, so each add is saved at once.
        Assert.That(Field(FileRAM.OpenObject("save.dat"), "SmilieNames"), [Is].EqualTo({"smile", "grin", "none"}))
        es.ListSmiles.Items(1).Selected = True
        ' Deleting the middle smilie closes the gap: the items left point at images 0 and 1, not 0
        ' and 2.
        es.Button2.PerformClick()
        Assert.That(m.SmilieNames, [Is].EqualTo({"smile", "none"}))
        Assert.That(es.ListSmiles.Items.Cast(Of ListViewItem).Select(Function(i) i.Text), [Is].EqualTo({"smile", "none"}))
        Assert.That(es.ListSmiles.Items.Cast(Of ListViewItem).Select(Function(i) i.ImageIndex), [Is].EqualTo({0, 1}))
        ' After the delete nothing is selected, so a second delete only shows a message.
        es.Button2.PerformClick()
        Assert.That(Seen.Single(), [Is].EqualTo("nothing to do.|No Smlie selected to be deleted."))
        es.Button3.PerformClick()
        Assert.That(es.IsDisposed)
        Finish(m)
    End Sub

    <Test()> Public Sub PasteCodeColoursTheClipboardAsBBCode()
        Dim m As Main = Later()
        ' The clipboard line ends in a line break, which is why the [code] block below has two
        ' line breaks before its closing tag.
        Clipboard.SetText("Dim s As String = ""x"" ' note" & vbCrLf)
        ' Mono's ExecCommand throws where IE would paste; what the program put on the clipboard for it:
        Assert.Throws(Of NotImplementedException)(Sub() m.PasteCodeToolStripMenuItem.PerformClick())
        ' Dim, As and String are blue, the string is red and the comment is green, all as BBCode
        ' [COLOR] tags inside [code] tags.
        Assert.That(Clipboard.GetText(), [Is].EqualTo("[code]" & vbCrLf & "[COLOR=#0000FF]Dim[/COLOR] s [COLOR=#0000FF]As[/COLOR] [COLOR=#0000FF]String[/COLOR] = [COLOR=#bb0000]""x""[/COLOR] [COLOR=#00AA00]' note[/COLOR]" & vbCrLf & vbCrLf & "[/code]"))
        Go(m, Thread)
        ' IsWebBrowserContextMenuEnabled is off once a thread page has loaded, and
        ' ReturnNormalMenu turns it back on.
        Assert.That(m.IE.IsWebBrowserContextMenuEnabled, [Is].False)
        m.ReturnNormalMenuToolStripMenuItem.PerformClick()
        Assert.That(m.IE.IsWebBrowserContextMenuEnabled)
        Finish(m)
    End Sub

    <Test()> Public Sub AboutShowsTheVersionAndOpensTheAuthorsProfile()
        Dim m As Main = Later()
        m.MenuItem12.PerformClick()
        Dim ab As About = Application.OpenForms.OfType(Of About).Single()
        Assert.That(ab.lblVersion.Text, [Is].EqualTo("Version 1.0.0"))
        Invoke(ab, "LinkLabel1_LinkClicked", ab.LinkLabel1, New LinkLabelLinkClickedEventArgs(ab.LinkLabel1.Links(0)))
        Settle(m)
        ' The link click closes About and loads the member profile address in the Main form.
        Assert.That(ab.IsDisposed AndAlso m.IE.Url.OriginalString = "http://www.forum.example/member.php?u=10001")
        Assert.That(m.IE.GetHTML, Does.Contain("SilverMole74"))
        m.MenuItem12.PerformClick()
        ab = Application.OpenForms.OfType(Of About).Single()
        ' About can be opened again after it was closed, and Button1 just closes it.
        ab.Button1.PerformClick()
        Assert.That(ab.IsDisposed)
        Finish(m)
    End Sub

End Class
