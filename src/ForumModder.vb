' A WebBrowser that rewrites forum pages in place and reroutes some popup windows. SetHTML swaps
' certain navigation links in the page body for buttons that toggle their drop-down menus, and
' appends "[MODDED]" to the title so each document is rewritten only once; GetTitle strips that
' marker again. CreateSink connects a WebBrowserExtendedEvents sink to the control's
' DWebBrowserEvents2 connection point, and DetachSink disconnects it. OnNavigatingExtended and
' OnNewWindowExtended wrap their arguments in event args, raise the matching event, and return the
' handler's Cancel.
Imports System.Windows.Forms
Imports WebBrowserBugFix

Public Class ForumModder
    Inherits WebBrowser

    Private cookie As AxHost.ConnectionPointCookie
    Private wevents As WebBrowserExtendedEvents

    Sub New()

    End Sub

    Public Function GetHTML() As String

        Return Document.Body.InnerHtml

    End Function

    Public Function GetTitle() As String

        ' Replace removes every "[MODDED]", so callers get the title as it was before SetHTML.
        Return Replace(Document.Title, "[MODDED]", "")

    End Function

    Private Sub NewWindow2(ByVal sender As Object, ByVal e As WebBrowserBugFix.WebBrowserNewWindowExtendedEventArgs) Handles Me.NewWindowExtended

        Dim str As String = e.Url

        If str.IndexOf("reputation.php") = -1 AndAlso (str.IndexOf("vbforums.com") > -1 OrElse str.IndexOf("codeguru.com") > -1) Then

            e.Cancel = True
            ' The URL must arrive as one command-line argument, so spaces and quotes are encoded
            ' first. The program's path is quoted, as it may hold spaces.
            Shell("""" & Application.ExecutablePath & """ " & EncodeUrlArgument(str))

        End If

    End Sub

    ''' <summary>
    ''' Only characters up to a space, and double quotes, become "%" plus two hex digits, so "a b"
    ''' gives "a%20b" and a quote gives "%22"; two digits suffice because these codes are at most
    ''' 34.
    ''' </summary>
    Private Shared Function EncodeUrlArgument(ByVal url As String) As String

        Dim sb As New System.Text.StringBuilder(url.Length)
        For Each c As Char In url
            If c <= " "c OrElse c = """"c Then
                sb.Append("%" & AscW(c).ToString("X2"))
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString()

    End Function

    Public Sub SetHTML(ByVal html As String)

        ' A title already ending in the marker means the body was rewritten, so a second call
        ' leaves the page unchanged.
        If Document.Title.EndsWith("[MODDED]") = False Then

            Document.Body.InnerHtml = FixDropDowns(html)
            Document.Title &= "[MODDED]"

        End If

    End Sub

    Public Sub SetTitle(ByVal title As String)

        Document.Title = title

    End Sub

    Private Function FixDropDowns(ByVal html As String) As String

        'Why Correct it outselves?
        '1) Less Braches, Less bulkier, Less chance for Branch Prdiction Logic to fail
        '2) More Control, We can change anything anytime.
        '3) No interatcion with the Vb's  

        Dim s As String = Replace(Replace(html, "<A accessKey=4 href=""search.php?"">Search</A>", NewMenu("navbar_search", "Search", 50)), "<A href=""#usercptools"">Quick Links</A>", NewMenu("usercptools", "Quick Links", 75))
        ' Each Replace needs the exact anchor markup as InnerHtml renders it; a link that does not
        ' match is left as it is. The numbers are button widths in pixels.
        s = Replace(Replace(Replace(Replace(s, "<A accessKey=3 href=""#goto_threadtools"">Thread Tools</A>", NewMenu("threadtools", "Thread Tools", 90)), "<A href=""#goto_threadsearch"">Search this Thread</A>", NewMenu("threadsearch", "Search This Thread", 125)), "<A href=""#goto_threadrating"">Rate Thread</A>", NewMenu("threadrating", "Rate Thread", 90)), "<A href=""#goto_displaymodes"">Display Modes</A>", NewMenu("displaymodes", "Display Modes", 100))

        FixDropDowns = s

    End Function

    Private Function NewMenu(ByVal name As String, ByVal text As String, ByVal size As Integer) As String

        'CSS
        Dim style As String
        ' The size becomes the CSS width, so 90 gives "width: 90px;".
        style = "cursor: hand; color: #ffffff; background-color: #738FBF; border: 0px solid #000000; font: 11px verdana, geneva, lucida, 'lucida grande', arial, helvetica, sans-serif; font-weight: bold; margin: 0px; padding: 0px; width: " & size & "px;"

        ' The script goes inside a double-quoted onclick attribute, which works because
        ' NewMenuJavascript uses only single quotes.
        Return "<input type=button onclick=""" & NewMenuJavascript(name) & """ value=""" & text & """ style=""" & style & """>"

    End Function

    ''' <summary>
    ''' For name "threadtools", the script shows or hides threadtools_menu and places it under the
    ''' threadtools element, using fetch_object_posleft and fetch_object_postop, which must exist in
    ''' the page.
    ''' </summary>
    Private Function NewMenuJavascript(ByVal name As String) As String

        'Make it suck less, its really confusing/annoying if you cant predict what and where its going to open
        NewMenuJavascript = "if(" & name & "_menu.style.display=='none'){" & name & "_menu.style.display='';}else{" & name & "_menu.style.display='none';}" & name & "_menu.style.left = fetch_object_posleft(" & name & ") + 'px';" & name & "_menu.style.top = fetch_object_postop(" & name & ") + " & name & ".offsetHeight + 'px';"

    End Function

#Region "Won't be needed thanks to Windows.Fixes"

    ''' <summary>
    ''' The cookie is kept so that DetachSink can disconnect this sink.
    ''' </summary>
    Protected Overrides Sub CreateSink()
        MyBase.CreateSink()
        wevents = New WebBrowserExtendedEvents(Me)
        cookie = New AxHost.ConnectionPointCookie(Me.ActiveXInstance, wevents, GetType(WebBrowserBugFix.DWebBrowserEvents2))
    End Sub

    Protected Overrides Sub DetachSink()
        ' The cookie is Nothing if no sink was connected or it was already released.
        If cookie IsNot Nothing Then
            cookie.Disconnect()
            cookie = Nothing
        End If
        MyBase.DetachSink()
    End Sub

    Public Event NavigatingExtended As WebBrowserNavigatingExtendedEventHandler

    Public Event NewWindowExtended As WebBrowserNewWindowExtendedEventHandler

    ''' <summary>
    ''' Cancel is ByRef so the handler's choice in e.Cancel reaches whoever called this method.
    ''' </summary>
    Protected Friend Sub OnNavigatingExtended(ByVal Url As String, ByVal Frame As String, ByVal Postdata() As Byte, ByVal Headers As String, ByRef Cancel As Boolean)
        Dim e As New WebBrowserNavigatingExtendedEventArgs(Url, Frame, Postdata, Headers)
        RaiseEvent NavigatingExtended(Me, e)
        Cancel = e.Cancel
    End Sub

    Protected Friend Sub OnNewWindowExtended(ByVal Url As String, ByRef Cancel As Boolean, ByVal Flags As NWMF, ByVal UrlContext As String)
        Dim e As New WebBrowserNewWindowExtendedEventArgs(Url, UrlContext, Flags)
        RaiseEvent NewWindowExtended(Me, e)
        Cancel = e.Cancel
    End Sub

    Public Delegate Sub WebBrowserNavigatingExtendedEventHandler(ByVal sender As Object, ByVal e As WebBrowserBugFix.WebBrowserNavigatingExtendedEventArgs)

    Public Delegate Sub WebBrowserNewWindowExtendedEventHandler(ByVal sender As Object, ByVal e As WebBrowserBugFix.WebBrowserNewWindowExtendedEventArgs)

#End Region

End Class
