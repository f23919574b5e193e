Imports System.Reflection

''' <summary>The rules the jobs rest on: Smart [code]'s colouring, cutting a forum's row, ranks and gems.</summary>
Public Class RuleTests

    ''' <summary>
    ''' One Main is shared by every test here, created once and disposed once, so caches filled by
    ''' Cache stay set for later tests.
    ''' </summary>
    Private M As Main

    <OneTimeSetUp()> Public Sub Create()
        M = New Main
    End Sub

    <OneTimeTearDown()> Public Sub Dispose()
        M.Dispose()
    End Sub

    Private Function Post(ByVal code As String) As String
        ' True asks for forum-post output with [COLOR] tags; False, used below, gives page output
        ' with FONT tags.
        Return CStr(Invoke(M, "SmartCodeIt", code, True))
    End Function

    ''' <summary>Fills one of Main's reputation caches.</summary>
    Private Sub Cache(ByVal name As String, ByVal users() As String, ByVal ratings() As Integer)
        Dim f As FieldInfo = GetType(Main).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic)
        ' The caches are structures, so the instance is made boxed and its fields are set on the
        ' box; a plain structure variable would be copied and the SetValue calls would be lost.
        ' The box is then stored into Main's field.
        Dim c As ValueType = CType(Activator.CreateInstance(f.FieldType), ValueType)
        f.FieldType.GetField("UserName").SetValue(c, users)
        f.FieldType.GetField("UserRating").SetValue(c, ratings)
        f.SetValue(M, c)
    End Sub

    <Test()> Public Sub SmartCodeColoursWholeKeywordsStringsAndComments()
        ' Only whole words are coloured: "inset" begins with "in" but stays plain.
        Assert.That(Post("Dim inset As Integer"), [Is].EqualTo("[COLOR=#0000FF]Dim[/COLOR] inset [COLOR=#0000FF]As[/COLOR] [COLOR=#0000FF]Integer[/COLOR]"))
        ' A Char literal stays plain; a quote closed before the line's end is no comment.
        Assert.That(Post("x = "",""c"), [Is].EqualTo("x = "",""c"))
        Assert.That(Post("x = 'a' ' note" & vbCrLf), [Is].EqualTo("x = 'a' ' note" & vbCrLf))
        ' A keyword inside a string or a comment keeps only their colour.
        Assert.That(Post("x = ""a If b"" ' If so" & vbCrLf), [Is].EqualTo("x = [COLOR=#bb0000]""a If b""[/COLOR] [COLOR=#00AA00]' If so[/COLOR]" & vbCrLf))
    End Sub

    <Test()> Public Sub SmartCodeInAPageKeepsTheBlocksTagsOnWhite()
        ' In page mode the PRE gets a white background ahead of its own style, and a space follows
        ' the final line break.
        Dim html As String = CStr(Invoke(M, "SmartCodeIt", "<PRE style=""x""><CODE>int x = 1; // set int" & vbCrLf, False))
        ' A // comment is green with no keyword colour inside it.
        Assert.That(html, [Is].EqualTo("<PRE style=""BACKGROUND-COLOR: #fff;x""><CODE><FONT COLOR=#0000FF>int</FONT> x = 1; <FONT COLOR=#00AA00>// set int</FONT>" & vbCrLf & " "))
    End Sub

    <Test()> Public Sub RemoveForumCutsOnlyThatForumsRow()
        Dim page As String = "<TABLE><TR><TD>a</TD></TR><TR><TD><A href=""forumdisplay.php?f=3""><STRONG>B</STRONG></A></TD></TR></TABLE>"
        ' The whole TR holding forum 3's link goes, and the page is returned unchanged for a forum
        ' id it does not hold.
        Assert.That(Invoke(M, "RemoveForum", page, "3"), [Is].EqualTo("<TABLE><TR><TD>a</TD></TR></TABLE>"))
        Assert.That(Invoke(M, "RemoveForum", page, "4"), [Is].EqualTo(page))
    End Sub

    <Test()> Public Sub GemsCountBothForumsInHundreds()
        ' The global rating adds both forums: a has 1234 + 560 = 1794, b has only 150, and c's 99
        ' is under a hundred, which gives an empty string.
        Cache("VBMembers", {"a", "b", "c"}, {1234, 150, 99})
        Cache("CGMembers", {"a"}, {560})
        ' 1794 is 17 hundreds: five small, five medium and one big gem.
        Dim gems As String = CStr(Invoke(M, "GetReputation", "a"))
        Assert.That(gems.Split({"<img"}, StringSplitOptions.None).Length - 1, [Is].EqualTo(11))
        Assert.That(gems, Does.Contain("gem3.bmp"" title=""a's Global Rating (1700+)"""))
        Assert.That(CStr(Invoke(M, "GetReputation", "b")).Split({"gem1.bmp"}, StringSplitOptions.None).Length - 1, [Is].EqualTo(2))
        Assert.That(Invoke(M, "GetReputation", "c"), [Is].Empty)
        ' The number of big gems steps up at 15, 20, 30, 40 and 60, and 14 gives none.
        Assert.That({14, 15, 20, 30, 40, 60}.Select(Function(r) CInt(Invoke(M, "BigGems", r))), [Is].EqualTo({0, 1, 2, 3, 4, 5}))
    End Sub

    <Test()> Public Sub RankBadgesShrinkAndDarkenDownTheList()
        ' Ranks 1, 4 and 9 get sizes 4, 3 and 2, 29 has no size, and 30 is one shade darker.
        Assert.That({1, 4, 9, 29, 30}.Select(Function(r) CStr(Invoke(M, "RankFont", r))), [Is].EqualTo({
            "<FONT COLOR=""#00AA00"" size=""4"">", "<FONT COLOR=""#009900"" size=""3"">", "<FONT COLOR=""#009900"" size=""2"">",
            "<FONT COLOR=""#008800"">", "<FONT COLOR=""#007700"">"}))
    End Sub

    <Test()> Public Sub PopUpUrlIsHandedOnAsOneArgument()
        Dim encode As MethodInfo = GetType(ForumModder).GetMethod("EncodeUrlArgument", BindingFlags.Static Or BindingFlags.NonPublic)
        ' The space and the double quote are percent-encoded, so the URL passes as one argument.
        Assert.That(encode.Invoke(Nothing, {"http://vbforums.com/a b""c"}), [Is].EqualTo("http://vbforums.com/a%20b%22c"))
    End Sub

End Class
