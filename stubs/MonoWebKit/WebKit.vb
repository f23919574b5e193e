' Stand-in for the browser engine (IE / WebKit) behind Mono's WebBrowser control, not a real
' renderer: it fetches a page with HttpWebRequest and keeps its title and body as text. No layout,
' no script, no forms. Mono loads it with MONO_BROWSER_ENGINE=webkit from mono-webkit.dll beside
' the .exe.
Imports System.Net
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Activation
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports System.Runtime.Remoting.Services
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Mono.WebBrowser

Namespace Mono.WebKit

    ' What Mono creates. VB cannot declare IWebBrowser.CreateNewWindow (its delegate returns a
    ' Boolean), so no VB class can implement IWebBrowser: creating this class gives instead the
    ' proxy of an Engine, which takes every call of the engine's interfaces.
    <Engine.Maker>
    Public Class WebBrowser
        Inherits ContextBoundObject
    End Class

    ' The engine, its navigation, its document and the document's body in one object. A member of
    ' those interfaces that Engine lacks does nothing and returns Nothing, 0 or False.
    Friend Class Engine
        Inherits RealProxy
        Implements IRemotingTypeInfo

        <AttributeUsage(AttributeTargets.Class)>
        Friend Class Maker
            Inherits ProxyAttribute
            Public Overrides Function CreateInstance(t As Type) As MarshalByRefObject
                Return New Engine().Tp
            End Function
        End Class

        ' Shared as IE shares its cookies among all the browsers of a process. Those with an expiry
        ' date are kept across runs in one file beside the program, as IE keeps its cookie files.
        Private Shared ReadOnly Jar As New CookieContainer
        Private Shared ReadOnly Kept As New Dictionary(Of String, Cookie)
        Private Shared ReadOnly CookieFile As String = IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "cookies.txt")
        ' Comments and script text stay as they are; other tag names come back upper-cased, as IE.
        Private Shared ReadOnly Tags As New Regex("<!--[\s\S]*?-->|<(/?)([a-z]\w*)((?<=<script)[^>]*>[\s\S]*?(?=</script))?", RegexOptions.IgnoreCase)

        Private ReadOnly Tp As Object ' the proxy: what callers hold
        Private ui As System.Windows.Forms.Control
        Private n As Integer ' number of the current load; a later Go or Stop drops older ones
        Private loading As Boolean ' whether load n is under way
        Private mUrl, mBody As String
        Private ReadOnly behind As New Stack(Of String), ahead As New Stack(Of String) ' history

        Shared Sub New()
            If Not IO.File.Exists(CookieFile) Then Return
            Dim saved As Cookie() = IO.File.ReadAllLines(CookieFile).Select(Function(l) l.Split(ControlChars.Tab)).Select(
                Function(a) New Cookie(a(2), a(3), a(1), a(0)) With {.Expires = New Date(CLng(a(4)), DateTimeKind.Utc)}).ToArray()
            For Each c In saved
                Jar.Add(c) ' the jar skips an expired one
            Next
            Keep(saved)
        End Sub

        ' Writes the file anew when any of these cookies (already in the jar) has an expiry date; an
        ' expired one leaves it.
        Private Shared Sub Keep(cs As IEnumerable(Of Cookie))
            Dim lasting As Cookie() = cs.Where(Function(x) x.Expires <> Date.MinValue).ToArray()
            If lasting.Length = 0 Then Return
            SyncLock Kept
                For Each c In lasting
                    Kept(c.Domain & c.Path & ControlChars.Tab & c.Name) = c
                Next
                For Each k In Kept.Where(Function(x) x.Value.Expired).ToList()
                    Kept.Remove(k.Key)
                Next
                IO.File.WriteAllLines(CookieFile, Kept.Values.Select(Function(c) String.Join(ControlChars.Tab, c.Domain, c.Path, c.Name, c.Value, c.Expires.ToUniversalTime().Ticks)))
            End SyncLock
        End Sub

        Sub New()
            ' A proxy of the interface, not of the context-bound class: for that class Mono calls the
            ' interface's method itself, which fails, when finalizers run as the process ends.
            MyBase.New(GetType(IWebBrowser))
            Tp = GetTransparentProxy()
        End Sub

        Public Overrides Function Invoke(msg As IMessage) As IMessage
            If TypeOf msg Is IConstructionCallMessage Then Return EnterpriseServicesHelper.CreateConstructionReturnMessage(msg, Tp)
            Dim c As IMethodCallMessage = msg
            Dim t As Type = CType(c.MethodBase, MethodInfo).ReturnType
            Dim r As Object = If(t.IsValueType AndAlso t IsNot GetType(Void), Activator.CreateInstance(t), Nothing)
            Dim m As MethodInfo = GetType(Engine).GetMethod(c.MethodName, c.MethodSignature)
            If m IsNot Nothing Then r = m.Invoke(Me, c.Args)
            Return New ReturnMessage(r, Nothing, 0, c.LogicalCallContext, c)
        End Function

        Public Function CanCastTo(t As Type, o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
            Return t.Assembly Is GetType(IWebBrowser).Assembly
        End Function

        Public Property TypeName As String Implements IRemotingTypeInfo.TypeName

        Public Event LoadStarted As LoadStartedEventHandler
        Public Event LoadCommited As LoadCommitedEventHandler
        Public Event ProgressChanged As ProgressChangedEventHandler
        Public Event LoadFinished As LoadFinishedEventHandler

        Public Function Load(handle As IntPtr, width As Integer, height As Integer) As Boolean
            ' The control itself, so that the load's events come from its message loop.
            ui = System.Windows.Forms.Control.FromHandle(handle)
            Return True
        End Function

        Public Property Title As String = ""

        Public ReadOnly Property Document As Object
            Get
                Return Tp
            End Get
        End Property

        Public ReadOnly Property Navigation As Object
            Get
                Return Tp
            End Get
        End Property

        Public ReadOnly Property Owner As Object
            Get
                Return Tp
            End Get
        End Property

        Public ReadOnly Property Body As Object
            Get
                Return Tp
            End Get
        End Property

        Public Overrides Function Equals(obj As Object) As Boolean
            Return obj Is Tp
        End Function

        Public ReadOnly Property Url As String
            Get
                Return mUrl
            End Get
        End Property

        Public Property InnerHTML As String
            Get
                Return Tags.Replace(mBody, Function(m) If(m.Groups(2).Success, "<" & m.Groups(1).Value & m.Groups(2).Value.ToUpper() & m.Groups(3).Value, m.Value))
            End Get
            Set(value As String)
                mBody = value
            End Set
        End Property

        Public Sub Go(url As String)
            If Not (url.Contains("://") OrElse url.StartsWith("about:")) Then url = "http://" & url ' a typed address
            Start(url, 0)
        End Sub

        ' With no page behind or ahead, IE's GoBack and GoForward fail, as these do, and the page stays.
        Public Function Back() As Boolean
            If behind.Count = 0 Then KeepPage() : Throw New InvalidOperationException("No page to go back to")
            Start(behind.Peek(), 1)
            Return True
        End Function

        Public Function Forward() As Boolean
            If ahead.Count = 0 Then KeepPage() : Throw New InvalidOperationException("No page to go forward to")
            Start(ahead.Peek(), 2)
            Return True
        End Function

        Public Sub Reload(opt As ReloadOption)
            ' Mono's Control.OnEnabledChanged calls Refresh, which reloads a WebBrowser, whenever a
            ' message box opens or closes; IE only repaints then. So that call loads nothing.
            If New Diagnostics.StackTrace().GetFrames().Any(Function(f) f.GetMethod().Name = "OnEnabledChanged") Then
                KeepPage()
            ElseIf mUrl IsNot Nothing Then
                Start(mUrl, 3)
            End If
        End Sub

        ' Mono's control drops its document before it calls the engine. Where IE keeps the page, the
        ' control gets it back, unless a load under way will bring the next one.
        Private Sub KeepPage()
            If Not loading Then GetType(System.Windows.Forms.WebBrowserBase).GetField("documentReady", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(ui, True)
        End Sub

        Public Sub [Stop]()
            n += 1
            loading = False
        End Sub

        Public ReadOnly Property CanGoBack As Boolean
            Get
                Return behind.Count > 0
            End Get
        End Property

        Public ReadOnly Property CanGoForward As Boolean
            Get
                Return ahead.Count > 0
            End Get
        End Property

        ' kind: 0 a new page, 1 back, 2 forward, 3 reload. Navigating is raised from the message
        ' loop once Go has returned; the page is fetched on a pool thread, and the rest is raised
        ' from the message loop again.
        Private Sub Start(url As String, kind As Integer)
            n += 1
            loading = True
            Dim id As Integer = n
            ui.BeginInvoke(New Action(Sub() If id = n Then RaiseEvent LoadStarted(Tp, New LoadStartedEventArgs(url, ""))))
            ThreadPool.QueueUserWorkItem(
                Sub(o)
                    Dim final As String = url, html As String = ""
                    If Not url.StartsWith("about:") Then html = Fetch(final)
                    ui.BeginInvoke(New Action(Sub() Done(id, kind, final, html)))
                End Sub)
        End Sub

        Private Shared Function Fetch(ByRef url As String) As String
            Try
                Dim rq As HttpWebRequest = WebRequest.Create(url)
                rq.CookieContainer = Jar
                Dim rs As HttpWebResponse
                Try
                    rs = rq.GetResponse()
                Catch e As WebException When e.Response IsNot Nothing
                    rs = e.Response ' an error page is still a page
                End Try
                Keep(rs.Cookies.Cast(Of Cookie)())
                url = rs.ResponseUri.AbsoluteUri
                Dim cs As String = rs.CharacterSet ' the page's charset; with none, Latin-1 as IE
                Using r As New IO.StreamReader(rs.GetResponseStream(), Text.Encoding.GetEncoding(If(cs = "", "ISO-8859-1", cs)))
                    Return r.ReadToEnd()
                End Using
            Catch e As System.Exception
                Return "<title>Cannot display the webpage</title><body>" & WebUtility.HtmlEncode(e.Message) & "</body>"
            End Try
        End Function

        Private Sub Done(id As Integer, kind As Integer, url As String, html As String)
            If id <> n Then Return
            loading = False
            Select Case kind
                Case 0
                    If mUrl IsNot Nothing Then behind.Push(mUrl)
                    ahead.Clear()
                Case 1
                    ahead.Push(mUrl)
                    behind.Pop()
                Case 2
                    behind.Push(mUrl)
                    ahead.Pop()
            End Select
            mUrl = url
            Title = WebUtility.HtmlDecode(Regex.Match(html, "<title[^>]*>([\s\S]*?)</title>", RegexOptions.IgnoreCase).Groups(1).Value).Trim()
            Dim b As Match = Regex.Match(html, "<body[^>]*>([\s\S]*?)(?:</body>|$)", RegexOptions.IgnoreCase)
            mBody = If(b.Success, b.Groups(1).Value, html)
            ' A handler may start another load or stop this one: then the rest is not raised.
            RaiseEvent LoadCommited(Tp, New LoadCommitedEventArgs(url))
            If id = n Then RaiseEvent ProgressChanged(Tp, New ProgressChangedEventArgs(100, 100))
            If id = n Then RaiseEvent ProgressChanged(Tp, New ProgressChangedEventArgs(0, 0))
            If id = n Then RaiseEvent LoadFinished(Tp, New LoadFinishedEventArgs(url))
        End Sub

    End Class

End Namespace
