' ForumServer: a small stand-in for the two forum servers (VBForums and CodeGuru), for running the
' program here. It listens on 127.0.0.1 as an HTTP proxy (http_proxy=http://127.0.0.1:PORT), builds
' every page from forum.txt and keeps the changes made by posts in memory for the run.
' Usage: mono ForumServer.exe [port]   (default 8080)
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Main reads forum.txt once through LoadData into the shared lists, then gives each accepted
''' connection its own thread running Serve. Serve reads the request line, the headers and a
''' Content-Length body. Then, under Lck, it sets the module's per-request fields and calls Handle,
''' which picks the site by host, parses query and body into Q, and builds the page or redirect.
''' Unlike a real forum server, it answers one request at a time and asks for no login: every page
''' and post is as the member named on the me line. It also sends a blank white image for every
''' known image path.
''' </summary>
Module ForumServer

    Class Member
        Public Name As String, Id(1) As Integer, Rep(1) As Integer
    End Class

    Class Forum
        Public Site, Id, Parent As Integer, Name, Desc As String
    End Class

    Class Topic
        Public Site, Id, Forum As Integer, Title As String, Posts As New List(Of Post)
    End Class

    Class Post
        Public Site, Id As Integer, T As Topic, Author, Title, Body As String
    End Class

    ' Site 0 is VBForums, 1 CodeGuru.
    Dim Members As New List(Of Member), Forums As New List(Of Forum), Topics As New List(Of Topic)
    Dim Pms As New List(Of Post), Subs As New List(Of String), Smilies As New List(Of String())
    Dim Images As New HashSet(Of String), MeName As String, NextPost As Integer
    Dim Lck As New Object, Latin As Encoding = Encoding.GetEncoding(28591)
    Const TB As String = "<table class=""tborder"" width=""100%"">"

    Sub Main(args As String())
        LoadData(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "forum.txt"))
        Dim port = If(args.Length > 0, Integer.Parse(args(0)), 8080)
        Dim l As New TcpListener(IPAddress.Loopback, port)
        l.Start()
        Console.WriteLine("Forum stand-in on 127.0.0.1:" & port)
        Do
            Dim c = l.AcceptTcpClient()
            Dim th As New Threading.Thread(Sub() Serve(c)) With {.IsBackground = True}
            th.Start()
        Loop
    End Sub

    Function SiteOf(s As String) As Integer
        Return If(s = "cg", 1, 0)
    End Function

    Sub LoadData(file As String)
        Dim lines = IO.File.ReadAllLines(file), t As Topic = Nothing, i = 0
        While i < lines.Length
            Dim a = lines(i).Split("|"c)
            i += 1
            Select Case a(0)
                Case "me" : MeName = a(1)
                Case "f" : Forums.Add(New Forum With {.Site = SiteOf(a(1)), .Id = a(2), .Parent = a(3), .Name = a(4), .Desc = a(5)})
                Case "m"
                    Dim m As New Member With {.Name = a(1)}
                    For s = 0 To 1
                        If a(2 + 2 * s) <> "-" Then m.Id(s) = a(2 + 2 * s) : m.Rep(s) = a(3 + 2 * s)
                    Next
                    Members.Add(m)
                Case "t"
                    t = New Topic With {.Site = SiteOf(a(1)), .Id = a(2), .Forum = a(3), .Title = a(4)}
                    Topics.Add(t)
                Case "p", "pm"
                    Dim b As New StringBuilder
                    While lines(i) <> "."
                        b.Append(lines(i) & vbCrLf)
                        i += 1
                    End While
                    i += 1
                    If a(0) = "p" Then
                        t.Posts.Add(New Post With {.Site = t.Site, .Id = a(1), .T = t, .Author = a(2), .Title = "", .Body = b.ToString()})
                        NextPost = Math.Max(NextPost, CInt(a(1)) + 1)
                    Else
                        Pms.Add(New Post With {.Site = SiteOf(a(1)), .Id = a(2), .Author = a(3), .Title = a(4), .Body = b.ToString()})
                    End If
                Case "sub" : Subs.Add(SiteOf(a(1)) & ":" & a(2))
                Case "smilie" : Smilies.Add(a) : Images.Add("/images/smilies/" & a(2))
                Case "img" : Images.Add(a(1))
            End Select
        End While
    End Sub

    ' One request a connection, proxy-style ("GET http://host/path HTTP/1.1"); POST bodies are form-encoded.
    Sub Serve(c As TcpClient)
        Try
            Using c
                Dim ns = c.GetStream(), rd As New StreamReader(ns, Latin), rl = rd.ReadLine().Split(" "c), hd As New Dictionary(Of String, String), body = ""
                Do
                    Dim l = rd.ReadLine(), p = If(l, "").IndexOf(":"c)
                    If String.IsNullOrEmpty(l) Then Exit Do
                    If p > 0 Then hd(l.Substring(0, p).Trim().ToLower()) = l.Substring(p + 1).Trim()
                Loop
                If hd.ContainsKey("content-length") Then
                    If hd.ContainsKey("expect") Then Send(ns, "HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
                    Dim buf(CInt(hd("content-length")) - 1) As Char, got = 0, n = 1
                    While got < buf.Length AndAlso n > 0
                        n = rd.Read(buf, got, buf.Length - got)
                        got += n
                    End While
                    body = New String(buf, 0, got)
                End If
                Dim url = rl(1)
                If url.StartsWith("/") Then url = "http://" & If(hd.ContainsKey("host"), hd("host"), "localhost") & url
                SyncLock Lck
                    Method = rl(0) : U = New Uri(url) : Status = 200 : Site = 0 : Mime = "text/html; charset=ISO-8859-1" : Location = Nothing
                    ' Like the forum software: a request without the session cookie gets a new session hash,
                    ' and one with no cookie of the forum gets links that carry it.
                    Dim ck = If(hd.ContainsKey("cookie"), hd("cookie"), "")
                    Hash = If(ck.Contains("bbsessionhash="), Nothing, Guid.NewGuid().ToString("N"))
                    Bare = Not ck.Contains("bbsessionhash=") AndAlso Not ck.Contains("bblastvisit=")
                    Dim data = Handle(body)
                    ' One request a connection: through a proxy, Mono's client reads Proxy-Connection for that.
                    Dim h = "HTTP/1.1 " & Status & If(Status = 200, " OK", If(Status = 302, " Found", " Not Found")) & vbCrLf &
                        "Content-Type: " & Mime & vbCrLf & "Content-Length: " & data.Length & vbCrLf & "Connection: close" & vbCrLf & "Proxy-Connection: close" & vbCrLf
                    If Location IsNot Nothing Then h &= "Location: " & Location & vbCrLf
                    ' The session cookie, and the last-visit cookie that lasts a year.
                    If Hash IsNot Nothing AndAlso Status = 200 AndAlso Mime.StartsWith("text") Then h &= "Set-Cookie: bbsessionhash=" & Hash & "; path=/" & vbCrLf &
                        "Set-Cookie: bblastvisit=" & DateTimeOffset.UtcNow.ToUnixTimeSeconds() & "; expires=" & Date.UtcNow.AddYears(1).ToString("r") & "; path=/" & vbCrLf
                    Send(ns, h & vbCrLf)
                    ns.Write(data, 0, data.Length)
                    Console.WriteLine(Method & " " & url & " " & Status)
                End SyncLock
            End Using
        Catch ex As Exception
            Console.WriteLine("error: " & ex.Message)
        End Try
    End Sub

    Sub Send(ns As Stream, s As String)
        Dim b = Latin.GetBytes(s)
        ns.Write(b, 0, b.Length)
    End Sub

    Function Enc(s As String) As String
        Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    Function Mem(name As String) As Member
        Return Members.Find(Function(m) m.Name = name)
    End Function

    ' A blank 16x16 image of the asked kind.
    Function Blank(ext As String) As Byte()
        Using bm As New Drawing.Bitmap(16, 16), ms As New MemoryStream
            Drawing.Graphics.FromImage(bm).Clear(Drawing.Color.White)
            bm.Save(ms, If(ext = ".png", Drawing.Imaging.ImageFormat.Png, If(ext = ".bmp", Drawing.Imaging.ImageFormat.Bmp, Drawing.Imaging.ImageFormat.Gif)))
            Return ms.ToArray()
        End Using
    End Function

    ' Post text: a [code] block becomes a code box whose lines end in CRLF; other lines end in <br>.
    Function Msg(b As String) As String
        Dim o As New StringBuilder, i = 0
        Do
            Dim a = b.IndexOf("[code]", i, StringComparison.OrdinalIgnoreCase)
            If a < 0 Then a = b.Length
            o.Append(Enc(b.Substring(i, a - i)).Replace(vbCrLf, "<br>" & vbCrLf))
            If a = b.Length Then Return o.ToString()
            Dim e = b.IndexOf("[/code]", a, StringComparison.OrdinalIgnoreCase)
            If e < 0 Then e = b.Length
            Dim src = b.Substring(a + 6, e - a - 6)
            If src.StartsWith(vbCrLf) Then src = src.Substring(2)
            o.Append("<div style=""margin:20px; margin-top:5px""><div class=""smallfont"">Code:</div><pre class=""alt2"" style=""border:1px inset; overflow:auto""><code>" &
                Enc(src) & "</code></pre></div>")
            i = Math.Min(e + 7, b.Length)
        Loop
    End Function

    Function H(name As String, value As Object) As String
        Return "<input type=""hidden"" name=""" & name & """ value=""" & value & """>"
    End Function

    ' A drop-down's cell (its link the program turns into a button) and its hidden menu.
    Function Drop(id As String, link As String) As String
        Return "<td class=""vbmenu_control"" id=""" & id & """>" & link & "</td>"
    End Function

    Function Menu(id As String, content As String) As String
        Return "<div class=""vbmenu_popup"" id=""" & id & "_menu"" style=""display:none"">" & content & "</div>" & vbCrLf
    End Function

    ' The request being answered; requests are answered one at a time (under Lck).
    Dim Method, Mime, Location, Hash, Base As String, U As Uri, Status, Site As Integer, Q As Dictionary(Of String, String), Bare As Boolean

    Function A(k As String) As String
        Return If(Q.ContainsKey(k), Q(k), "")
    End Function

    Sub Parse(s As String)
        For Each kv In s.Split("&"c)
            Dim p = kv.IndexOf("="c)
            If p > 0 Then Q(kv.Substring(0, p)) = Uri.UnescapeDataString(kv.Substring(p + 1).Replace("+", " "))
        Next
    End Sub

    Function NotFound() As Byte()
        Status = 404
        Return Latin.GetBytes("<html><body><h1>404 Not Found</h1></body></html>")
    End Function

    Function Redirect(rel As String) As Byte()
        Status = 302
        Location = "http://" & U.Authority & Base & rel
        Return New Byte() {}
    End Function

    ' Without a cookie of the forum, forum links carry the session hash.
    Function FD(rest As String) As String
        Return "forumdisplay.php?" & If(Bare, "s=" & Hash & "&amp;", "") & rest
    End Function

    Function Handle(body As String) As Byte()
        Dim p = U.AbsolutePath, html As String = Nothing
        Q = New Dictionary(Of String, String)
        Select Case U.Host.ToLower()
            Case "vbforums.com", "www.vbforums.com", "www.forum.example"
                Base = "/"
            Case "codeguru.com", "www.codeguru.com"
                Site = 1 : Base = "/forum/"
                If p = "/forum" Then Return Redirect("")
                If Not p.StartsWith(Base) Then Return NotFound()
                p = p.Substring(6)
            Case Else
                Return NotFound()
        End Select
        Parse(U.Query.TrimStart("?"c))
        Parse(body)
        Dim ext = Path.GetExtension(p).ToLower()
        If ext = ".gif" OrElse ext = ".png" OrElse ext = ".bmp" Then
            If Not Images.Contains(p) Then Return NotFound()
            Mime = "image/" & ext.Substring(1)
            Return Blank(ext)
        End If
        Select Case p
            Case "/", "/index.php" : html = Index()
            Case "/forumdisplay.php"
                If A("do") = "markread" Then Return Redirect("index.php")
                html = ForumPage()
            Case "/showthread.php" : html = ThreadPage()
            Case "/memberlist.php" : html = MemberList()
            Case "/member.php" : html = Profile()
            Case "/newreply.php", "/newthread.php", "/editpost.php"
                If Method = "POST" AndAlso p = "/newreply.php" AndAlso A("do") = "postreply" Then Return Reply()
                html = Editor(p.Substring(1))
            Case "/reputation.php" : If Method = "POST" AndAlso A("do") = "addreputation" Then html = Reputation()
            Case "/subscription.php" : html = Subscriptions()
            Case "/private.php" : html = PmPage()
        End Select
        Return If(html Is Nothing, NotFound(), Latin.GetBytes(html))
    End Function

    ' Head, navbar (welcome, own profile link, Search and Quick Links drop-downs), body, footer.
    Function Page(title As String, crumb As String, body As String) As String
        Dim sn = If(Site = 0, "VBForums", "CodeGuru Forums")
        Return "<html><head><title>" & sn & " - " & Enc(title) & "</title><script type=""text/javascript"">" &
            "function fetch_object_posleft(o){var l=o.offsetLeft;while((o=o.offsetParent)!=null){l+=o.offsetLeft;}return l;}" &
            "function fetch_object_postop(o){var t=o.offsetTop;while((o=o.offsetParent)!=null){t+=o.offsetTop;}return t;}" &
            "function smilie(s){document.vbform.message.value+=s;return false;}</script></head><body>" & vbCrLf &
            "<a href=""index.php""><img src=""images/misc/logo.gif"" alt=""" & sn & """ border=""0""></a>" & vbCrLf & TB &
            "<tr><td class=""alt1""><a href=""index.php"">" & sn & "</a>" & crumb & "</td><td class=""alt2"" nowrap><div class=""smallfont""><strong>Welcome, " & MeName &
            ".</strong><br><a href=""member.php?u=" & Mem(MeName).Id(Site) & """>Your Profile</a></div></td></tr></table>" & vbCrLf & TB &
            "<tr><td class=""vbmenu_control""><a href=""memberlist.php"">Members List</a></td>" & Drop("navbar_search", "<a accessKey=4 href=""search.php?"">Search</a>") &
            Drop("usercptools", "<a href=""#usercptools"">Quick Links</a>") & "</tr></table>" & vbCrLf &
            Menu("navbar_search", "<form action=""search.php""><input name=""query""></form>") &
            Menu("usercptools", "<a href=""subscription.php"">Subscribed Threads</a><br><a href=""private.php"">Private Messages</a>") & body & vbCrLf & "<br><div class=""smallfont"" align=""center"">Copyright Jupitermedia Corp. All rights reserved.</div></body></html>"
    End Function

    Function Children(id As Integer) As List(Of Forum)
        Return Forums.FindAll(Function(f) f.Site = Site AndAlso f.Parent = id)
    End Function

    Function Threads(f As Integer) As List(Of Topic)
        Return Topics.FindAll(Function(t) t.Site = Site AndAlso t.Forum = f)
    End Function

    Function FindTopic(id As String) As Topic
        Return Topics.Find(Function(t) t.Site = Site AndAlso t.Id = Val(id))
    End Function

    Function FindPost(id As String) As Post
        Return Topics.Where(Function(t) t.Site = Site).SelectMany(Function(t) t.Posts).FirstOrDefault(Function(p) p.Id = Val(id))
    End Function

    ' One <tr> a forum, its name in <strong> right after the link.
    Function ForumRow(f As Forum) As String
        Dim l = Threads(f.Id)
        Return "<tr><td class=""alt1Active""><div><a href=""" & FD("f=" & f.Id) & """><strong>" & Enc(f.Name) & "</strong></a></div><div class=""smallfont"">" & Enc(f.Desc) &
            "</div></td><td class=""alt2"">" & l.Count & "</td><td class=""alt1"">" & l.Sum(Function(t) t.Posts.Count) & "</td></tr>" & vbCrLf
    End Function

    ' Section headings (no <strong> after the link), their forums, then Mark Forums Read as the last forumdisplay.php link.
    Function Index() As String
        Dim b As New StringBuilder(TB & "<tr><td class=""thead"">Forum</td><td class=""thead"">Threads</td><td class=""thead"">Posts</td></tr>" & vbCrLf)
        For Each s In Children(0)
            b.Append("<tr><td class=""tcat"" colspan=""3""><a href=""" & FD("f=" & s.Id) & """>" & Enc(s.Name) & "</a></td></tr>" & vbCrLf)
            For Each f In Children(s.Id)
                b.Append(ForumRow(f))
            Next
        Next
        Return Page("Forums", "", b.ToString() & "</table>" & vbCrLf & "<div class=""smallfont""><a href=""" & FD("do=markread") & """>Mark Forums Read</a></div>")
    End Function

    Function ForumPage() As String
        Dim f = Forums.Find(Function(x) x.Site = Site AndAlso x.Id = Val(A("f")))
        If f Is Nothing Then Return Nothing
        Dim b As New StringBuilder(TB)
        For Each c In Children(f.Id)
            b.Append(ForumRow(c))
        Next
        If f.Parent > 0 Then b.Append("<tr><td class=""thead""><a href=""newthread.php?do=newthread&amp;f=" & f.Id & """>New Thread</a></td></tr>" & vbCrLf)
        For Each t In Threads(f.Id)
            b.Append("<tr><td class=""alt1""><a href=""showthread.php?t=" & t.Id & """>" & Enc(t.Title) & "</a><div class=""smallfont"">" & t.Posts(0).Author &
                ", " & t.Posts.Count - 1 & " replies</div></td></tr>" & vbCrLf)
        Next
        Return Page(f.Name, " &gt; <strong>" & Enc(f.Name) & "</strong>", b.ToString() & "</table>")
    End Function

    ' Poster link (class=bigusername), an inlineimg and </div>, Reputation: ; then reputation(ID), the
    ' "Add to NAME's Reputation" image and <!-- controls --><a href=... for thread posts.
    Function PostBit(p As Post, n As Integer, title As String, controls As Boolean) As String
        Dim m = Mem(p.Author)
        Dim s = "<table class=""tborder"" id=""post" & p.Id & """ width=""100%""><tr><td class=""thead""><a name=""post" & p.Id & """></a>#" & n & "</td></tr>" & vbCrLf &
            "<tr><td class=""alt2""><div id=""postmenu_" & p.Id & """><a class=bigusername href=""member.php?u=" & m.Id(Site) & """>" & m.Name & "</a> " &
            "<img class=inlineimg src=""images/statusicon/user_offline.gif"" alt=""" & m.Name & " is offline"" border=""0""></div>" & vbCrLf &
            "<div class=""smallfont"">Reputation: " & m.Rep(Site) & "</div></td></tr>" & vbCrLf & "<tr><td class=""alt1"">" &
            If(title = "", "", "<div class=""smallfont""><strong>" & Enc(title) & "</strong></div><hr>") & "<div id=""post_message_" & p.Id & """>" & Msg(p.Body) & "</div></td></tr>" & vbCrLf
        If controls Then s &= "<tr><td class=""alt2""><a href=""reputation.php?p=" & p.Id & """ onclick=""return reputation(" & p.Id & ")"">" &
            "<img class=inlineimg src=""images/buttons/reputation.gif"" alt=""Add to " & m.Name & "'s Reputation"" title=""Add to " & m.Name & "'s Reputation"" border=""0""></a>" & vbCrLf &
            "<!-- controls --><a href=""newreply.php?do=newreply&amp;p=" & p.Id & """><img src=""images/buttons/quote.gif"" alt=""Reply With Quote"" border=""0""></a></td></tr>" & vbCrLf
        Return s & "</table><br>" & vbCrLf
    End Function

    ' The first showthread.php?t=ID is VBForums' reload link (then ") or CodeGuru's display mode link (then &amp;).
    Function ThreadPage() As String
        Dim t = FindTopic(A("t"))
        If t Is Nothing Then Return Nothing
        Dim f = Forums.Find(Function(x) x.Site = Site AndAlso x.Id = t.Forum), id = t.Id, lk = "<a href=""showthread.php?t=" & id
        Dim b As New StringBuilder("<table class=""tborder""><tr><td class=""vbmenu_control""><a href=""newreply.php?do=newreply&amp;t=" & id & """>Post Reply</a></td>" &
            Drop("threadtools", "<a accessKey=3 href=""#goto_threadtools"">Thread Tools</a>") & Drop("threadsearch", "<a href=""#goto_threadsearch"">Search this Thread</a>") &
            Drop("threadrating", "<a href=""#goto_threadrating"">Rate Thread</a>") & Drop("displaymodes", "<a href=""#goto_displaymodes"">Display Modes</a>") & "</tr></table>" & vbCrLf &
            Menu("threadtools", "<a href=""newreply.php?do=newreply&amp;t=" & id & """>Reply to Thread</a>") &
            Menu("threadsearch", "<form action=""search.php"">" & H("searchthreadid", id) & "<input name=""query""></form>") & Menu("threadrating", "") &
            Menu("displaymodes", lk & "&amp;mode=linear"">Linear Mode</a><br>" & lk & "&amp;mode=threaded"">Threaded Mode</a>"))
        For n = 0 To t.Posts.Count - 1
            b.Append(PostBit(t.Posts(n), n + 1, If(n = 0, t.Title, t.Posts(n).Title), True))
        Next
        Return Page(t.Title, " &gt; <a href=""" & FD("f=" & f.Id) & """>" & Enc(f.Name) & "</a> &gt; " &
            If(Site = 0, lk & """><img src=""images/misc/navbits_finallink.gif"" alt=""Reload this Page"" border=""0""></a> ", "") & "<strong>" & Enc(t.Title) & "</strong>", b.ToString())
    End Function

    ' 30 members a page, each <a href="member.php?u=ID">NAME</a> then (RATING+), the highest reputation first.
    Function MemberList() As String
        Dim l = Members.FindAll(Function(m) m.Id(Site) > 0)
        l.Sort(Function(x, y) If(x.Rep(Site) = y.Rep(Site), String.Compare(x.Name, y.Name, True), y.Rep(Site).CompareTo(x.Rep(Site))))
        Dim pg = Math.Max(1, CInt(Val(A("page")))), pages = (l.Count + 29) \ 30
        Dim b As New StringBuilder(TB & "<tr><td class=""thead"">User Name</td><td class=""thead"">Reputation</td></tr>" & vbCrLf)
        For i = (pg - 1) * 30 To Math.Min(pg * 30, l.Count) - 1
            b.Append("<tr><td class=""alt1""><a href=""member.php?u=" & l(i).Id(Site) & """>" & l(i).Name & "</a></td><td class=""alt2"">(" & l(i).Rep(Site) & "+)</td></tr>" & vbCrLf)
        Next
        b.Append("</table>" & vbCrLf & "<div class=""pagenav"">Page " & pg & " of " & pages & If(pg < pages, " <a href=""memberlist.php?&amp;order=DESC&amp;sort=reputation&amp;page=" & pg + 1 & """>Next &gt;</a>", "") & "</div>")
        Return Page("Members List", " &gt; <strong>Members List</strong>", b.ToString())
    End Function

    Function Profile() As String
        Dim m = Members.Find(Function(x) x.Id(Site) > 0 AndAlso x.Id(Site) = Val(A("u")))
        If m Is Nothing Then Return Nothing
        Return Page("View Profile: " & m.Name, " &gt; <strong>View Profile</strong>", TB & "<tr><td class=""tcat""><strong>" & m.Name & "</strong></td></tr><tr><td class=""alt1"">Reputation: " &
            m.Rep(Site) & "</td></tr></table>")
    End Function

    ' The editor of newreply.php (t or p), newthread.php (f) and editpost.php (p); the smilie links are
    ' followed by </fieldset> on VBForums and by <td>&nbsp;</td> on CodeGuru.
    Function Editor(pg As String) As String
        Dim p = FindPost(A("p")), t = If(p Is Nothing, FindTopic(A("t")), p.T), f = Forums.Find(Function(x) x.Site = Site AndAlso x.Id = Val(A("f")))
        Dim hidden, title As String, text = ""
        If pg = "newreply.php" AndAlso t IsNot Nothing Then
            hidden = H("do", "postreply") & H("t", t.Id) & H("p", If(p, t.Posts(0)).Id) : title = "Reply to Thread"
        ElseIf pg = "newthread.php" AndAlso f IsNot Nothing Then
            hidden = H("do", "postthread") & H("f", f.Id) : title = "Post New Thread"
        ElseIf pg = "editpost.php" AndAlso p IsNot Nothing Then
            hidden = H("do", "updatepost") & H("p", p.Id) : title = "Edit Post" : text = Enc(p.Body)
        Else
            Return Nothing
        End If
        Dim sm As New StringBuilder
        For Each s In Smilies
            Dim l = "<a href=""#"" onclick=""smilie('" & s(1) & "'); return false;""><img src=""images/smilies/" & s(2) & """ alt=""" & s(3) & """ border=""0""></a>"
            sm.Append(If(Site = 0, l & " ", "<td>" & l & "</td>"))
        Next
        Return Page(title, " &gt; <strong>" & title & "</strong>", "<form action=""" & pg & """ method=""post"" name=""vbform"">" & hidden & vbCrLf &
            "<div>Title: <input type=""text"" name=""title""></div><table><tr><td><textarea name=""message"" rows=""12"" cols=""70"">" & text & "</textarea></td><td>" &
            If(Site = 0, "<fieldset><legend>Smilies</legend>" & sm.ToString() & "</fieldset>", "<table><tr>" & sm.ToString() & "<td>&nbsp;</td></tr></table>") &
            "</td></tr></table>" & vbCrLf & "<input type=""submit"" value=""Submit""></form>")
    End Function

    ' POST do=postreply: adds the post to thread t as the logged-in member and sends the browser to the thread.
    Function Reply() As Byte()
        Dim p = FindPost(A("p")), t = FindTopic(A("t"))
        If t Is Nothing AndAlso p IsNot Nothing Then t = p.T
        If t Is Nothing Then Return NotFound()
        t.Posts.Add(New Post With {.Site = Site, .Id = NextPost, .T = t, .Author = MeName, .Title = A("title"), .Body = A("message").Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)})
        NextPost += 1
        Return Redirect("showthread.php?t=" & t.Id)
    End Function

    ' POST do=addreputation: adds the giver's reputation power (1 + reputation / 100) to the post's author.
    Function Reputation() As String
        Dim p = FindPost(A("p"))
        If p Is Nothing Then Return Nothing
        Dim m = Mem(p.Author), pw = 1 + Mem(MeName).Rep(Site) \ 100
        m.Rep(Site) += If(A("reputation") = "neg", -pw, pw)
        Return Page("Reputation", "", "Thank you for adding to " & m.Name & "'s reputation.<br><a href=""showthread.php?t=" & p.T.Id & """>Return to the thread</a>")
    End Function

    ' Each subscribed thread as <a href="showthread.php?t=ID">TITLE</a>, no other link of that form.
    Function Subscriptions() As String
        If A("do") = "removesubscription" Then Subs.Remove(Site & ":" & CInt(Val(A("t"))))
        Dim b As New StringBuilder(TB & "<tr><td class=""thead"">Subscribed Threads</td></tr>" & vbCrLf)
        For Each t In Topics.FindAll(Function(x) x.Site = Site AndAlso Subs.Contains(Site & ":" & x.Id))
            b.Append("<tr><td class=""alt1""><a href=""showthread.php?t=" & t.Id & """>" & Enc(t.Title) & "</a></td></tr>" & vbCrLf)
        Next
        Return Page("Subscriptions", " &gt; <strong>Subscriptions</strong>", b.ToString() & "</table>")
    End Function

    Function PmPage() As String
        Dim l = Pms.FindAll(Function(x) x.Site = Site)
        If A("do") = "showpm" Then
            Dim p = l.Find(Function(x) x.Id = Val(A("pmid")))
            Return If(p Is Nothing, Nothing, Page(p.Title, " &gt; <a href=""private.php"">Private Messages</a>", PostBit(p, 1, p.Title, False)))
        End If
        Dim b As New StringBuilder(TB)
        For Each p In l
            b.Append("<tr><td class=""alt1""><a href=""private.php?do=showpm&amp;pmid=" & p.Id & """>" & Enc(p.Title) & "</a> from " & p.Author & "</td></tr>" & vbCrLf)
        Next
        Return Page("Private Messages", " &gt; <strong>Private Messages</strong>", b.ToString() & "</table>")
    End Function
End Module
