' Runs a browser window around the IE control and rewrites pages from two forum sites before they
' are shown. At startup Main_Load restores the forum lists, reputation caches, smilies and window
' layout from save.dat, or downloads them on first run, and SaveStuff writes the same set back
' when the form closes. Every finished page passes through IE_DocumentCompleted, DocComplete and
' DoMods, which choose a rewrite by URL: hide forums, add smilies, colour code blocks, add rank
' badges and thanks buttons. A thanks link runs MODThanks, a reputation post, IE_Navigated and
' then FinishThanks, with SendThanks carrying the thread and post IDs between those steps.
' GetMembers waits on wait4page, which IE_Navigated sets and DocComplete clears while GetMembers
' pumps messages.
Imports System.IO
Imports System.Security.Cryptography
Imports Microsoft.Win32

Partial Public Class Main

    'forum details and structures
    Private VBForums, CGForums As ArrayList
    ''' <summary>
    ''' One forum as GetForums scrapes it: ID is the text after ';f=' in its link, Name is the text
    ''' inside its strong tag, and Hide, when True, makes MODIndex remove its row. Because this is a
    ''' structure, a value read from an ArrayList is a copy, so after a change it must be stored
    ''' back, as the menu handlers do.
    ''' </summary>
    <Serializable()> Structure ForumDetails
        Dim ID As String
        Dim Name As String
        Dim Hide As Boolean
    End Structure

    'memberlist info :D
    Private VBMembers, CGMembers As UserCache
    ''' <summary>
    ''' Reputation list from GetMembers, held as three parallel arrays: slot n holds the member
    ''' ranked n+1 by reputation, with the name in lower case. MODThread uses the slot index as the
    ''' rank, and GetReputation reads UserRating at the same index. DateUpdated is when the download
    ''' began, and Main_Load offers a refresh once it is two weeks old.
    ''' </summary>
    <Serializable()> Private Structure UserCache
        Dim DateUpdated As Date
        Dim UserID() As Integer
        Dim UserName() As String
        Dim UserRating() As Integer
    End Structure

    'smiley stuff
    Public Smilies As New ArrayList
    ''' <summary>
    ''' Parallel to Smilies: entry i is the title and alt text for the image URL at Smilies(i) in
    ''' MODReplies, so both lists must stay the same length and order.
    ''' </summary>
    Public SmilieNames As New ArrayList

    'the mod
    Private SmartCode As Boolean

    'used to save alot of stuff
    <Serializable()> Private Structure SaveSettings
        'this is the background thread things
        Dim VB, CG As ArrayList
        ''' <summary>
        ''' Hold the two forums' member caches, which is why UserCache carries the Serializable
        ''' attribute as well.
        ''' </summary>
        Dim VBm, CGm As UserCache
        'extra stuff lol
        Dim Smilies, SmilieNames As ArrayList
        ''' <summary>
        ''' VBDefault is taken from DefaultVB.Checked and picks which forum's home page opens at the
        ''' next start.
        ''' </summary>
        Dim VBDefault, SmartCode, FormMaximised As Boolean
        ''' <summary>
        ''' Main_Load applies either this rectangle or the maximised state, never both.
        ''' </summary>
        Dim FormPosition As Drawing.Rectangle
        'add your own variable here to save it. if you wanna save soem more stuff
        'js add it and recompile, 4 mins 2 days work.
    End Structure

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Dim test As New About(Me)
        ' The program ends at once unless the About form's LinkLabel1 holds exactly this text, so
        ' that label must not be changed.
        If test.LinkLabel1.Text <> "DevAuthor" Then End
        test.Dispose()

    End Sub

    ''' <summary>
    ''' Runs once when the form loads: restores or downloads state, sets up the forum menus, opens a
    ''' home page and then handles a URL passed on the command line.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' ###################################################################################################
        ' #
        ' #   open stuff up!
        ' #
        ' ###################################################################################################

        Application.EnableVisualStyles()
        ' The form is made visible and the browser control created before any of the navigation
        ' below.
        Me.Visible = True
        IE.CreateControl()

        ' A missing or unreadable save.dat falls into the first-run path, which downloads everything
        ' again. An exception once it is read is shown, and the saved settings are kept.
        Dim Loaded As Boolean = False
        Try
            'I tried to maje this somewhat 'modular', but no promises :)

            'load all the data saved from last run. if it registers as not existing, this is the first time the
            'program has run. (or the user has deleted it) so download it riught now!
            Dim Save As SaveSettings = DirectCast(FileRAM.OpenObject("save.dat"), SaveSettings)
            Loaded = True

            ' These assignments replace the field defaults, so the empty Smilies and SmilieNames
            ' lists made with the form are dropped for the saved ones.
            VBForums = Save.VB
            CGForums = Save.CG
            VBMembers = Save.VBm
            CGMembers = Save.CGm
            Smilies = Save.Smilies
            SmilieNames = Save.SmilieNames
            SmartCode = Save.SmartCode
            ' Kept in step with SmartCode, because menuSmart_Click flips the check and copies it
            ' back into SmartCode.
            menuSmart.Checked = SmartCode

            'maximise window
            If Save.FormMaximised Then
                Me.WindowState = FormWindowState.Maximized
            Else
                Me.Location = Save.FormPosition.Location
                Me.Size = Save.FormPosition.Size
            End If

            'setup toolstrip
            SetupMenu()

            'check memberlist date diff
            Dim DateTestVB As TimeSpan = Now.Subtract(VBMembers.DateUpdated)
            ' Days counts whole days, so the prompt appears from 14 days on; an age of 13 days and
            ' 23 hours still gives 13 and no prompt.
            If DateTestVB.Days > 13 Then

                If MessageBox.Show("User Reputation Cache is " & Now.Subtract(VBMembers.DateUpdated).Days & _
                    " Days old, Do you want to redownload now?", "Update Memberlist", MessageBoxButtons.YesNo, _
                    MessageBoxIcon.Question) = DialogResult.Yes Then

                    ' GetMembers pumps messages until each page is read, so the two downloads run
                    ' one after the other, VB first, before the message box appears.
                    VBMembers = GetMembers("http://vbforums.com")
                    CGMembers = GetMembers("http://codeguru.com/forum")
                    MessageBox.Show("Update Complete.")

                    ' The default-browser question is asked here only after a cache refresh, not
                    ' on every start.
                    CheckDefaultBrowser()

                End If
            End If

            'dunno im skool tired. this can just be saved from last time :pahaha:
            If Save.VBDefault Then
                ' PerformClick raises the home button's Click handler, which navigates to that
                ' forum's home page.
                btnHome1.PerformClick()
            Else
                DefaultVB.Checked = False
                DefaultCG.Checked = True
                btnHome2.PerformClick()
            End If

            'MODIFIED: set the vbforums wrapper as default browser, passing urls from the shell is easy i figure, just use
            '"%1" which is passed as the first arguement. :D
            If Not Environment.CommandLine Is Nothing AndAlso Environment.CommandLine.Length > 0 Then

                Dim URLIndex As Integer = Environment.CommandLine.IndexOf("http://")

                If URLIndex > -1 Then
                    'strip it down to just the 'http://www...'
                    txtAddress.Text = Environment.CommandLine.Substring(URLIndex, Environment.CommandLine.Length - URLIndex)

                    'is it a forum url? send to vbforum wrapper :D
                    '(it would probably be a foum url if set as default browser :))
                    If txtAddress.Text.IndexOf("vbforums.com") > -1 OrElse txtAddress.Text.IndexOf("codeguru.com") > -1 Then

                        'navigate to it
                        IE.Navigate(txtAddress.Text)
                        ' With NoWarning set, Main_Closing skips its question and goes straight to
                        ' saving.
                        NoWarning = True

                    Else

                        'send to explorere
                        Try
                            ' Quotes are removed from the URL so that it stays one quoted argument
                            ' for Explorer; the program then ends, whether or not Shell succeeded.
                            Shell("Explorer """ & txtAddress.Text.Replace("""", "") & """", AppWinStyle.MinimizedFocus)
                        Catch
                            MessageBox.Show(Err.Description)
                        End Try

                        End

                    End If

                End If

            End If

        Catch When Loaded

            ' Fields assigned before the error keep their loaded values, and the program carries
            ' on with them.
            MessageBox.Show(Err.Description)

        Catch

            'first time run! get everything :D
            If MessageBox.Show("This must be the first time you've run me! I need to download information " & _
                "from VBForums and CodeGuru before you can begin using me, this should " & _
                "only take a minute... please do not interupt the browser, you will recieve a message " & _
                "when the operation is complete. (Press OK to continue, or Cancel to close the application)", "Download Forums", _
                MessageBoxButtons.OKCancel) = DialogResult.OK Then

                ' The form is shown while GetForums blocks on its downloads and GetMembers drives
                ' the browser.
                Me.Show()

                'download forum data
                VBForums = GetForums("http://vbforums.com")
                ' Both lists start with every forum shown, since GetForums sets Hide to False on
                ' each entry.
                CGForums = GetForums("http://codeguru.com/forum/")

                VBMembers = GetMembers("http://vbforums.com")
                CGMembers = GetMembers("http://codeguru.com/forum")

                'default settings
                menuSmart.Checked = True
                ' SmartCode starts switched on for a new install.
                SmartCode = True

                'toolstrip
                SetupMenu()

                'now we have everything, save it
                SaveStuff()

                'load homepage of vbforums
                btnHome1.PerformClick()

                MessageBox.Show("Downlaod complete! if at any time Admins update either forum, there is an 'Perform Update' " & _
                    "tool located in the file menu within each forum which will perform this task again.")

                'check default browsers :D
                CheckDefaultBrowser()

            Else

                'cancelled :(
                End

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Collects every value the next start needs into one SaveSettings and writes it to save.dat,
    ''' the same name Main_Load reads; Main_Closing calls it on every close that goes ahead.
    ''' </summary>
    Public Sub SaveStuff()

        'put everything the next run needs into one structure and write it to save.dat
        Dim Save As SaveSettings
        With Save
            .VB = VBForums
            .CG = CGForums
            .VBm = VBMembers
            .CGm = CGMembers
            .Smilies = Smilies
            .SmilieNames = SmilieNames
            .VBDefault = DefaultVB.Checked
            .SmartCode = SmartCode
            ' The bounds are stored even when the window is maximised, and Main_Load ignores them
            ' in that case.
            .FormMaximised = Me.WindowState = FormWindowState.Maximized
            .FormPosition = New Drawing.Rectangle(Me.Location, Me.Size)
        End With

        ' FileRAM.SaveObject receives the whole structure at once, so any field added to
        ' SaveSettings must also be filled in here and read back in Main_Load.
        FileRAM.SaveObject("save.dat", Save)

    End Sub

    ''' <summary>
    ''' Offers to make this program the handler for http URLs by writing a shell verb under
    ''' HKEY_CLASSES_ROOT\http\shell.
    ''' </summary>
    Private Sub CheckDefaultBrowser()

        'check web browsers
        Dim key As RegistryKey = Registry.ClassesRoot.OpenSubKey("http", True).OpenSubKey("shell", True)

        ' The default value of the shell key names the verb the shell runs for http URLs; any
        ' value other than openVBFW means another handler is set, so the user is asked.
        If CStr(key.GetValue("")) <> "openVBFW" Then

            If MessageBox.Show("Do you want VBForumsWrapper and Internet Explorer to be your default browsers? " & _
                    "(that means that vbforums & codeguru URLs will open VBForumsWrapper and any other " & _
                    "URL will open Internet Explorer", "Default Browsers", _
                    MessageBoxButtons.YesNo) = DialogResult.Yes Then

                ' Once this verb is the default, the shell runs the command written below with the
                ' URL as %1, which Main_Load then finds in the command line.
                key.SetValue("", "openVBFW")
                ' Registry key names ignore case, so "OpenVBFW" matches the "openVBFW" verb set
                ' above. The program's path is quoted, as it may hold spaces.
                key.CreateSubKey("OpenVBFW").CreateSubKey("command").SetValue("", """" & Application.ExecutablePath & """ %1")

            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds both forum menus from VBForums and CGForums, so both lists must be filled before it
    ''' runs.
    ''' </summary>
    Private Sub SetupMenu()

        ' Menus are cleared first so a rebuild after an update leaves no old entries; afterwards
        ' item i of each menu matches entry i of its ArrayList, which every click handler relies
        ' on.
        MenuForums.MenuItems.Clear()
        MenuForums2.MenuItems.Clear()

        'load forum menu data
        For Each Forum As ForumDetails In VBForums
            ' A checked item means the forum is shown on the index page.
            Dim item As New MenuItem(Forum.Name, AddressOf VBMenu_Clicked)

            item.Checked = Not Forum.Hide
            MenuForums.MenuItems.Add(item)

        Next
        ' Toggle ALL is added last, so its Index equals the number of forums, which the ALL
        ' handlers use as their loop bound.
        MenuForums.MenuItems.Add(New MenuItem("Toggle ALL", AddressOf VBMenuAll_Clicked))
        ' It always starts checked, whatever the forums' Hide flags are.
        MenuForums.MenuItems(MenuForums.MenuItems.Count - 1).Checked = True

        For Each Forum As ForumDetails In CGForums
            Dim item As New MenuItem(Forum.Name, AddressOf CGMenu_Clicked)

            item.Checked = Not Forum.Hide
            MenuForums2.MenuItems.Add(item)

        Next
        MenuForums2.MenuItems.Add(New MenuItem("Toggle ALL", AddressOf CGMenuAll_Clicked))
        MenuForums2.MenuItems(MenuForums2.MenuItems.Count - 1).Checked = True

    End Sub

    Private Sub VBMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim mnuItem As MenuItem = CType(sender, MenuItem)
        ' mnuItem.Index is the forum's position in VBForums because SetupMenu added the items in
        ' list order; Forum is an unboxed copy, so the change is stored back into the list.
        Dim Forum As ForumDetails = CType(VBForums(mnuItem.Index), ForumDetails)

        ' Hide takes the check state from before the click: clicking a checked (shown) forum hides
        ' it, and clicking an unchecked one shows it again.
        Forum.Hide = mnuItem.Checked
        VBForums(mnuItem.Index) = Forum

        mnuItem.Checked = Not mnuItem.Checked
        ' Raises the Click event of the parent VB forums menu.
        MenuForums.PerformClick()

    End Sub

    Private Sub VBMenuAll_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim mnuItem As MenuItem = CType(sender, MenuItem)
        ' The new check state drives every forum: checked shows them all, unchecked hides them
        ' all. With 12 forums, Toggle ALL has Index 12 and the loop covers 0 to 11.
        mnuItem.Checked = Not mnuItem.Checked

        For i As Integer = 0 To mnuItem.Index - 1
            Dim Forum As ForumDetails = CType(VBForums(i), ForumDetails)
            Forum.Hide = Not mnuItem.Checked
            VBForums(i) = Forum

            MenuForums.MenuItems(i).Checked = mnuItem.Checked
        Next

        MenuForums.PerformClick()

    End Sub

    Private Sub CGMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim mnuItem As MenuItem = CType(sender, MenuItem)
        ' Same steps as VBMenu_Clicked, applied to the CodeGuru list and its menu.
        Dim Forum As ForumDetails = CType(CGForums(mnuItem.Index), ForumDetails)

        Forum.Hide = mnuItem.Checked
        CGForums(mnuItem.Index) = Forum

        mnuItem.Checked = Not mnuItem.Checked
        MenuForums2.PerformClick()

    End Sub

    Private Sub CGMenuAll_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim mnuItem As MenuItem = CType(sender, MenuItem)
        ' Same steps as VBMenuAll_Clicked, applied to the CodeGuru list and its menu.
        mnuItem.Checked = Not mnuItem.Checked

        For i As Integer = 0 To mnuItem.Index - 1
            Dim Forum As ForumDetails = CType(CGForums(i), ForumDetails)
            Forum.Hide = Not mnuItem.Checked
            CGForums(i) = Forum

            MenuForums2.MenuItems(i).Checked = mnuItem.Checked
        Next

        MenuForums2.PerformClick()

    End Sub

    Private Sub Main_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        IE.Width = Me.DisplayRectangle.Width
        ' The browser fills the client area from its top edge down to the lower bar, and the
        ' progress bar sits 3 pixels inside that bar.
        IE.Height = Me.DisplayRectangle.Height - LowerBar.Height - IE.Top
        PBar.Top = LowerBar.Top + 3

        txtAddress.Width = Me.DisplayRectangle.Width - txtAddress.Left - 5

    End Sub

    Private Sub MODIndex(ByVal ForumArray As ArrayList)

        ' Takes the rendered page, removes the row of each hidden forum through RemoveForum, and
        ' writes the result back in a single SetHTML call; hidden forums missing from the page
        ' leave it unchanged.
        Dim html As String = IE.GetHTML

        'remove hidden forums
        For Each Forum As ForumDetails In ForumArray

            If Forum.Hide Then
                html = RemoveForum(html, Forum.ID)
            End If

        Next

        IE.SetHTML(html)

    End Sub

#Region " Network & Download Stuff "
    ''' <summary>
    ''' True while GetMembers waits for a page; IE_Navigated sets it and DocComplete clears it once
    ''' the document is complete.
    ''' </summary>
    Dim wait4page As Boolean

    Private Function GetMembers(ByVal url As String) As UserCache

        ' The browser is hidden while the member pages load and shown again at the end, where it
        ' opens the home of whichever forum DefaultVB picks, not the url argument.
        IE.Visible = False

        Dim defaultPage As String = "http://vbforums.com"
        If Not DefaultVB.Checked Then defaultPage = "http://codeguru.com/forum"

        Dim CacheIndex As Integer = 0
        Dim UserCache As UserCache

        With UserCache
            ' ReDim 90 gives 91 slots, indexes 0 to 90; the loop below fills at most 90 of them (0
            ' to 89), and slots it never reaches stay Nothing or 0.
            ReDim .UserID(90)
            ReDim .UserName(90)
            ReDim .UserRating(90)

            ' Stamped before the download begins, so the age test in Main_Load counts from the
            ' start of the download.
            .DateUpdated = Now()
        End With

        ' Up to three member pages in descending reputation order; CacheIndex carries over, so
        ' page 2 continues the ranks after page 1.
        For Index As Integer = 1 To 3

            ' get reputation from page
            Application.DoEvents()

            ' DocComplete clears this flag once the page is complete, and IE_Navigated sets it again.
            ' The DoEvents loop keeps messages pumping so those events can fire.
            wait4page = True
            IE.Navigate(url & "/memberlist.php?&order=DESC&sort=reputation&page=" & Index)
            Do While wait4page : Application.DoEvents() : System.Threading.Thread.Sleep(5) : Loop

            Application.DoEvents()

            Dim html As String = IE.GetHTML
            If html Is Nothing Then
                ' A page with no markup ends the download and returns whatever the earlier pages
                ' filled in.
                Return UserCache
            End If
            ' Adding 13 moves past the start of the page's first member.php?u= link, so the search
            ' below begins at its next occurrence; on a page with none, IndexOf gives -1 and the
            ' search starts at 12.
            Dim i As Integer = html.IndexOf("member.php?u=") + 13

            Do While CacheIndex < 90

                'get members name
                i = html.IndexOf("member.php?u=", i)
                If i > -1 Then

                    'get ID
                    UserCache.UserID(CacheIndex) = Integer.Parse(html.Substring(i + 13, html.IndexOf(""""c, i + 13) - i - 13))
                    Dim p As Integer = html.IndexOf(">", i)
                    If p > -1 Then

                        'get name and rating
                        UserCache.UserName(CacheIndex) = html.Substring(p + 1, html.IndexOf("</A", i) - p - 1).ToLower

                        'fix for text in the username tag, names with beta signature
                        'complete with gradient background! grr ie crashing
                        Do While UserCache.UserName(CacheIndex).Substring(0, 1) = "<"
                            ' A name that begins with a tag loses one layer per pass: from
                            ' '<b>joe</b>', the text after the first '>' up to '</' gives 'joe'.
                            ' Here i is only scratch; it is reset from p before the rating search.
                            i = UserCache.UserName(CacheIndex).IndexOf(">"c) + 1
                            Dim i2 As Integer = UserCache.UserName(CacheIndex).IndexOf("</")
                            If i2 = -1 Then i2 = UserCache.UserName(CacheIndex).Length
                            UserCache.UserName(CacheIndex) = UserCache.UserName(CacheIndex).Substring(i, i2 - i)
                        Loop

                        ' The rating comes after the name, from the next '(' to the next '+', with
                        ' any '<' removed before parsing: '(1234+' gives 1234. A member with no
                        ' '(' after the name ends this page.
                        i = html.IndexOf("("c, p)
                        If i > -1 Then
                            UserCache.UserRating(CacheIndex) = Integer.Parse(Replace(html.Substring(i + 1, html.IndexOf("+", i) - i - 1), "<", ""))
                            ' CacheIndex moves on only after the ID, name and rating of this slot
                            ' are all set.
                            CacheIndex += 1
                        Else
                            Exit Do
                        End If

                    End If
                Else
                    Exit Do
                End If

            Loop

            ' Stops the current load before the next page is requested.
            IE.Stop()

        Next

        ' after all that, carry on on old page
        IE.Visible = True
        IE.Navigate(defaultPage)

        Return UserCache

    End Function

    Public Function GetForums(ByVal url As String) As ArrayList

        Dim dataimage As Byte()

        'download
        Using client As New System.Net.WebClient
            ' DownloadData blocks until the whole page is read and does not go through the IE
            ' control, so no page events fire for it.
            dataimage = client.DownloadData(url)
        End Using
        ' ASCII decoding turns every byte above 127 into '?', so forum names lose any such
        ' characters.
        Dim html As String = System.Text.Encoding.ASCII.GetString(dataimage)
        Array.Clear(dataimage, 0, dataimage.Length)

        'parse strings
        Dim StartIndex, Index As Integer
        Index = 0
        StartIndex = 0

        Dim list As New ArrayList

        Do
            ' "forumdisplay.php?" is 17 characters. The ID follows the next ";f=" and ends at a
            ' quote. With no forumdisplay.php? link left, the list is done.
            StartIndex = html.IndexOf("forumdisplay.php?", StartIndex)
            If StartIndex > -1 Then StartIndex = html.IndexOf(";f=", StartIndex + 17)
            If StartIndex > -1 Then

                Dim forum As New ForumDetails

                'get id
                forum.ID = html.Substring(StartIndex + 3, html.IndexOf(""""c, StartIndex) - StartIndex - 3)

                'get title
                Index = html.IndexOf("<strong>", StartIndex)
                ' The strong tag must begin no more than 7 characters after ';f='. For
                ' ';f=12"><strong>General' it begins exactly 7 after, so 'General' is read as a
                ' forum; a later strong tag counts as a section heading and is skipped.
                If Index > StartIndex + 7 Then

                    'do nothing, "section heading"

                    StartIndex += 10

                Else

                    ' The search goes on from the strong tag, and the name is the text between
                    ' '<strong>' (8 characters) and '</strong>'.
                    StartIndex = Index
                    forum.Name = html.Substring(StartIndex + 8, html.IndexOf("</strong>", StartIndex) - StartIndex - 8)

                    forum.Hide = False
                    list.Add(forum)

                End If

            Else
                ' With no more links the list is returned, possibly empty; forums keep page order,
                ' which also becomes their menu order.
                Return list
            End If
        Loop

    End Function

    Private Sub IE_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles IE.DocumentCompleted

        ' The address box and window title follow every completed document, including the about:
        ' pages this program builds.
        txtAddress.Text = IE.Url.OriginalString
        Me.Text = IE.GetTitle

        DocComplete()

    End Sub

    Private Sub IE_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles IE.Navigated

        ' Reaching reputation.php, the page that follows the form MODThanks submits, stops loading
        ' and opens the about:finish address instead, so that DoMods calls FinishThanks.
        If IE.Url.OriginalString.IndexOf("reputation.php") > -1 Then
            IE.Stop()
            IE.Navigate("about:finishthanks:vbforums.com////")
        Else
            ' Any other navigation marks a page as pending, which keeps GetMembers waiting until
            ' DocComplete sees a complete document.
            wait4page = True
        End If

    End Sub

    Private Sub IE_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles IE.Navigating

    End Sub


    Private Sub IE_NewWindow(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles IE.NewWindow

    End Sub

    Private Sub IE_ProgressChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserProgressChangedEventArgs) Handles IE.ProgressChanged

        PBar.Maximum = CInt(e.MaximumProgress)
        ' Progress -1 means the load is done, which fills the bar.
        PBar.Value = CInt(If(e.CurrentProgress < 0, e.MaximumProgress, e.CurrentProgress))

        ' The bar is shown only while the browser reports a positive maximum.
        PBar.Visible = PBar.Maximum > 0

    End Sub

#End Region

#Region " Other useful generic functions "
    Private Function SmartCodeIt(ByVal html As String, ByVal postmode As Boolean) As String

        Try

            'make sure it can start checking after the first > in this pathetic font tag :P
            Dim output As String = html
            ' Visual Basic names ignore case, so the Index used by the comment and string passes
            ' below is this same variable.
            Dim index As Integer = 0

            'this appears on a normal post, its to ensure the ending font tag isnt highlighted
            Dim before As String = ""
            If Not postmode Then
                ' Outside post mode the input begins with two tags; everything up to the second
                ' '>' goes into before and the rest is coloured. For '<a><font style="x">Dim y',
                ' output becomes 'Dim y ' and before gets a white background put at the front of
                ' the style.
                index = html.IndexOf(">"c, html.IndexOf(">"c) + 1)
                output = html.Substring(index + 1, html.Length - index - 1) & " "
                before = Replace(html.Substring(0, index + 1), "style=""", "style=""BACKGROUND-COLOR: #fff;")
            End If

            'create a splits between words
            Dim chrSplits As Char() = {" "c, "("c, ")"c, "."c, ","c, ";"c, "{"c, "}"c, "["c, "]"c, ControlChars.Lf, ControlChars.Cr}

            'split the html into words
            Dim words() As String = output.Split(chrSplits)
            ' CurrentIndex only moves forward across all keywords, so each keyword is looked for
            ' after the place where the previous one was coloured.
            Dim CurrentIndex As Integer = 0

            'search for keywords
            For Each word As String In words

                'keyword?
                If Array.IndexOf(KeyWords, word) > -1 Then

                    'find index of word, repeat until either:
                    '*the word is not suitabely isolated (a keyword could be in a string)
                    '*no more numbers in the same words (its a variable)
                    Do

                        ' KeyWords is matched with Array.IndexOf, which is case-sensitive, so
                        ' 'Dim' is coloured and 'dim' is not.
                        Dim WordIndex As Integer = output.IndexOf(word, CurrentIndex)

                        'totally failed? (word not there)
                        If WordIndex = -1 Then Exit Do
                        CurrentIndex = WordIndex

                        ' A match counts only with a separator or the start of the text before it,
                        ' and a separator or the end after it; in 'Dimmer', 'Dim' fails the second
                        ' test and the search moves one character on.
                        If CurrentIndex = 0 OrElse Array.IndexOf(chrSplits, output.Chars(CurrentIndex - 1)) > -1 Then
                            'satisfied with {space}{word}

                            If CurrentIndex + word.Length >= output.Length - 1 OrElse Array.IndexOf(chrSplits, output.Chars(CurrentIndex + word.Length)) > -1 Then
                                'satisfied with {word}{space}

                                output = Mid(output, 1, CurrentIndex) & (CheckPostMode("<FONT COLOR=#0000FF>", postmode)) & _
                                     word & (CheckPostMode("</FONT>", postmode)) & Mid(output, CurrentIndex + word.Length + 1, output.Length - CurrentIndex - word.Length)

                                ' The next search starts 17 characters on from where the keyword
                                ' began, and the inner loop ends so the next word of the split is
                                ' looked up.
                                CurrentIndex = CurrentIndex + 17 : Exit Do

                            Else
                                'fails second test and () parenthesis fix
                                CurrentIndex = CurrentIndex + 1
                            End If

                        Else
                            'fails first test and () parenthesis fix
                            CurrentIndex = CurrentIndex + 1
                        End If
                    Loop

                End If

            Next

            'parse for comments '// ''
            Dim colorTextGreen As Boolean
            ' Comments run from '//' to the next CrLf; a '//' with no CrLf after it is left
            ' uncoloured. StripFonts removes any keyword colour already put inside the comment.
            Index = -1
            Do
                Index = output.IndexOf("//", Index + 1)
                If Index > -1 Then

                    Dim FinalIndex As Integer = output.IndexOf(vbCrLf, Index)
                    If FinalIndex > -1 Then
                        colorTextGreen = True
                        output = output.Substring(0, Index) & (CheckPostMode("<FONT COLOR=#00AA00>", postmode)) & StripFonts(output.Substring(Index, FinalIndex - Index), postmode) & _
                           (CheckPostMode("</FONT>", postmode)) & output.Substring(FinalIndex, output.Length - FinalIndex)

                        'skip over green comments
                        Index = output.IndexOf(vbCrLf, Index)
                        ' The search goes on from the end of the coloured line, so text inside a
                        ' comment is not matched again.
                        If Index >= output.Length Then Exit Do

                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop

            ' Apostrophe comments are looked for only when no '//' comment was coloured, so each
            ' text gets one comment style.
            If Not colorTextGreen Then
                Index = -1
                Do
                    Index = output.IndexOf("'", Index + 1)
                    If Index > -1 Then

                        Dim LineEndIndex As Integer = output.IndexOf(vbCrLf, Index)
                        ' An apostrophe on the same line, from two characters on, stops the whole
                        ' pass, so "'a'" is not coloured; an apostrophe on a later line does not
                        ' count.
                        Dim LinePrematureEndIndex As Integer = output.IndexOf("'"c, Index + 2)

                        If LineEndIndex > -1 AndAlso (LinePrematureEndIndex = -1 Or LinePrematureEndIndex > LineEndIndex) Then

                            output = output.Substring(0, Index) & (CheckPostMode("<FONT COLOR=#00AA00>", postmode)) & StripFonts(output.Substring(Index, LineEndIndex - Index), postmode) & _
                                    (CheckPostMode("</FONT>", postmode)) & output.Substring(LineEndIndex, output.Length - LineEndIndex)

                            'skip over green comments
                            Index = output.IndexOf(vbCrLf, Index)
                            If Index >= output.Length Then Exit Do

                        Else
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                Loop
            End If

            'colour strings red
            Index = -1
            ' Strings run from one double quote to the next, both quotes included.
            Do

                'did itreach a string?
                Index = output.IndexOf("""", Index + 1)
                If Index > -1 Then

                    ' StringEnd is one past the closing quote; IndexOf's -1 becomes 0 when there
                    ' is no closing quote, which the next test catches.
                    Dim StringEnd As Integer = output.IndexOf("""", Index + 1) + 1
                    If StringEnd > 0 Then

                        ' Mid counts from 1, so this reads the character right after the closing
                        ' quote; "a"c is a Char literal and is left uncoloured.
                        If Mid(output, StringEnd + 1, 1) <> "c" Then

                            'colour string
                            output = output.Substring(0, Index) & (CheckPostMode("<FONT COLOR=#bb0000>", postmode)) & StripFonts(output.Substring(Index, StringEnd - Index), postmode) & _
                                (CheckPostMode("</FONT>", postmode)) & output.Substring(StringEnd, output.Length - StringEnd)

                            'search for another incase the developer wants to declare an ANSI string firstly
                            Index = output.IndexOf((CheckPostMode("</FONT>", postmode)), Index) + 6
                            ' In HTML mode Index lands on the last character of the 7-character
                            ' '</FONT>', so the next search starts right after the coloured
                            ' string.
                            If Index >= output.Length Then Exit Do

                        Else

                            'found an ansi string, skip its chr signature from the next search
                            Index = StringEnd

                        End If

                    Else
                        'no ending for string?
                        Exit Do
                    End If

                Else
                    'no string?
                    Exit Do

                End If

            Loop

            ' Outside post mode the two leading tags saved in before go back in front of the
            ' coloured text.
            Return before & output

        Catch

            ' Any exception, such as a Substring past the end, gives back the input unchanged.
            Return html

        End Try

    End Function

    Private Function CheckPostMode(ByVal tag As String, ByVal postmode As Boolean) As String

        If postmode Then
            ' Turns a font tag into forum markup: '<FONT COLOR=#0000FF>' becomes '[COLOR=#0000FF>'
            ' and then '[COLOR=#0000FF]', '</FONT>' becomes '[/COLOR]', and a lone '>' becomes
            ' ']'.
            Return Replace(Replace(Replace(tag, "<FONT COLOR=", "[COLOR="), "</FONT>", "[/COLOR]"), ">", "]")
        Else
            Return tag
        End If

    End Function

    ''' <summary>
    ''' Removes each FONT opening tag and its first closing tag, keeping the text between them. For
    ''' example, "x &lt;FONT COLOR=#0000FF&gt;Dim&lt;/FONT&gt; y" becomes "x Dim y". In post mode
    ''' the tags are [COLOR=...] and [/COLOR].
    ''' </summary>
    Private Function StripFonts(ByVal txt As String, ByVal postmode As Boolean) As String
        'added to remove font tags while inside comments

        Dim index As Integer = 0
        ' The closing tag in the chosen mode; its length decides how much is cut after the kept
        ' text.
        Dim closing As String = CheckPostMode("</FONT>", postmode)
        Do
            ' Each pass removes the first remaining opening tag and the first closing tag after
            ' it, until no opening tag is left or one has no closing tag.
            index = txt.IndexOf(If(postmode, "[COLOR", "<FONT"))
            If index > -1 Then
                Dim endindex As Integer = txt.IndexOf(closing, index)
                If endindex > -1 Then
                    Dim tagend As Integer = txt.IndexOf(CheckPostMode(">", postmode), index)
                    ' Without a '>' (or ']') before the closing tag, the tag is taken to end just
                    ' before it, so nothing between the two is kept.
                    If tagend = -1 OrElse tagend >= endindex Then tagend = endindex - 1
                    ' Mid counts from 1: the first part is the text before the tag, the second is
                    ' the text from just after tagend up to the closing tag, and the third is
                    ' everything after the closing tag.
                    txt = Mid(txt, 1, index) & Mid(txt, tagend + 2, endindex - tagend - 1) & Mid(txt, endindex + closing.Length + 1, txt.Length - endindex - closing.Length)
                Else
                    Return txt
                End If
            Else
                Return txt
            End If
        Loop

    End Function

    Private Function RemoveForum(ByVal html As String, ByVal forumID As String) As String

        'locate starting and ending indexes
        Dim StartIndex, EndIndex As Integer
        ' The search text follows the rendered markup, with upper-case tag names, as in
        ' 'forumdisplay.php?f=12"><STRONG>'.
        Dim ForumTXT As String = "forumdisplay.php?f=" & forumID & """><STRONG>"

        'remove forums from page
        StartIndex = html.IndexOf(ForumTXT)
        If StartIndex = -1 Then
            Return html
        Else

            ' EndIndex is the first '</TR>' after the link, so the removed row ends there.
            EndIndex = html.IndexOf("</TR>", StartIndex)

            'navigate to start of the <TR> beginning tag.
            Dim index As Integer = StartIndex
            ' Walks back one character at a time to the nearest '<TR' before the link, then cuts
            ' from there through the five characters of '</TR>'.
            Do While index >= 0

                If html.Substring(index, 3) = "<TR" Then
                    Return html.Substring(0, index) & html.Substring(EndIndex + 5, html.Length - EndIndex - 5)
                End If

                index -= 1
            Loop

            ' With no '<TR' before the link, the page is returned unchanged.
            Return html

        End If

    End Function

    Public Sub WriteFile(ByVal filename As String, ByVal txt As String)

        'writes file of fixed name :/
        Dim file As New FileStream(filename, FileMode.Create)
        ' ASCII encoding turns characters above 127 into '?', and FileMode.Create replaces any
        ' earlier file of that name.
        Dim x() As Byte = System.Text.Encoding.ASCII.GetBytes(txt)
        file.Write(x, 0, x.Length)
        file.Close()

    End Sub

    Private Sub MenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem3.Click

        ' Reloads by navigating to the current address again.
        IE.Navigate(IE.Url.OriginalString)

    End Sub

#End Region

    'used to not save data on exit
    Private NoWarning As Boolean = False

    'keywords highlighted by SmartCode
    Private KeyWords() As String = {"private", "public", "this", "this.", "new", "object", "Object", "string", "int", "Point", _
        "bool", "true", "false", "set", "get", "if", "else", "return", "null", "for", _
        "while", "each", "void", "protected", "namespace", "using", "class", "var", "double", "do", _
        "in", "byte", "override", "try", "catch", "long", "implicit", "extern", "finally", "fixed", _
        "goto", "abstract", "as", "base", "break", "case", "char", "checked", "const", "continue", _
        "decimal", "default", "delegate", "enum", "event", "interface", "internal", "lock", "operator", "out", _
        "params", "readonly", "ref", "sbyte", "sealed", "short", "sizeof", "stackalloc", "AddressOf", "static", _
        "switch", "struct", "throw", "typeof", "uint", "ulong", "unchecked", "unsafe", "ushort", "using", _
        "virtual", "volatile", "Dim", "Private", "Public", "Protected", "ByVal", "ByRef", "Integer", "String", _
        "Mod", "Integer", "Double", "Char", "Xor", "Or", "And", "OrElse", "AndAlso", "If", _
        "Then", "Else", "End", "Exit", "Do", "Loop", "For", "Next", "Class", "Module", _
        "Namespace", "Inherits", "Imports", "CLng", "CInt", "CStr", "Replace", "Mid", "AddHandler", "Long", _
        "LCase", "UCase", "Try", "Catch", "Finally", "As", "Is", "Nothing", "Not", "Const", _
        "Shadows", "Override", "ElseIf", "New", "Until", "While", "Each", "True", "False", "Function", _
        "Return", "try", "catch", "Sub", "Handles"}

    ' some forum functions :D

#Region " VB SmartCode Mod "

    Private Sub MenuItem6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem6.Click

        ' Closing raises Main_Closing, which asks before closing and saves the settings.
        Me.Close()

    End Sub

    Private Sub Main_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Unless NoWarning is set, the user must answer Yes to close, and any other answer
        ' cancels. Every close that goes ahead saves, so a close after a command-line forum URL
        ' still writes save.dat.
        If Not NoWarning AndAlso MessageBox.Show("You really want to go back to work?", "Leave?", MessageBoxButtons.YesNo, _
                MessageBoxIcon.Question) <> DialogResult.Yes Then

            e.Cancel = True

        Else
            SaveStuff()
        End If

    End Sub

    'does either send thanks, add js, or espand smilies. point is, the html is all editable (javasscript is run
    'from form, edits html. woo hoo!) i love web browsers.

#End Region

    Private Sub DocComplete()

        ' The rendered markup of each completed page is written to temp.txt in the program folder,
        ' replacing the last one.
        Dim html As String = IE.GetHTML()

        WriteFile(Application.StartupPath & "\temp.txt", html)

        ' The context menu is turned back on for each page; MODReplies and MODThread turn it off
        ' again for the pages they rewrite.
        IE.IsWebBrowserContextMenuEnabled = True

        ' A whole page, modded or not (an error page), ends the wait in GetMembers.
        If IE.ReadyState = WebBrowserReadyState.Complete Then wait4page = False

        'i know this is wrong, but im so tired none of my other ideas will work right.
        If Not (IE.Url.OriginalString.StartsWith("about:") OrElse IE.Url.OriginalString.EndsWith("reputation.php") OrElse _
            IE.GetHTML.IndexOf("Copyright Jupitermedia Corp.") > -1) Then

            Exit Sub

        Else

            wait4page = False
            PBar.Visible = False

            ' DoMods runs only for pages that pass the test above, after wait4page is already
            ' cleared.
            DoMods()

        End If

    End Sub

    Private Sub DoMods()

        'funkiness
        If IE.Url.OriginalString.IndexOf("vbforums.com") > -1 Then

            ' ###################################################################################################
            ' #
            ' #   VBForums
            ' #
            ' ###################################################################################################

            If IE.Url.OriginalString.EndsWith(".com") OrElse IE.Url.OriginalString.EndsWith(".com/") _
                OrElse IE.Url.OriginalString.IndexOf("index.php") > -1 Then

                ' The vbforums index page is any URL ending in '.com' or '.com/' or naming
                ' index.php.
                MODIndex(VBForums)

            ElseIf IE.Url.OriginalString.IndexOf("newreply.php") > -1 OrElse _
                IE.Url.OriginalString.IndexOf("newthread.php") > -1 OrElse _
                IE.Url.OriginalString.IndexOf("editpost.php") > -1 Then

                ' True picks the vbforums marker for placing the smilie table.
                MODReplies(True)

            ElseIf IE.Url.OriginalString.IndexOf("subscription.php") > -1 Then

                MODSubscriptions()

            ElseIf IE.Url.OriginalString.StartsWith("about:finish") Then

                ' The about:finishthanks address set by IE_Navigated contains 'vbforums.com', so
                ' it is handled in this branch.
                FinishThanks()

            ElseIf IE.Url.OriginalString.IndexOf("thanks:") > -1 Then

                ' Thanks links built by MODThread start with 'about:' and contain ':thanks:'.
                MODThanks()

            End If

            If IE.Url.OriginalString.IndexOf("showthread.php") > -1 OrElse IE.Url.OriginalString.IndexOf("private.php") > -1 Then

                ' This test stands apart from the chain above, so thread and private-message pages
                ' get rank badges whatever else matched.
                MODThread(True)

            End If

        ElseIf IE.Url.OriginalString.IndexOf("codeguru.com") > -1 Then

            ' ###################################################################################################
            ' #
            ' #   CodeGuru
            ' #
            ' ###################################################################################################

            If IE.Url.OriginalString.EndsWith("forum/") OrElse IE.Url.OriginalString.IndexOf("index.php") > -1 Then

                ' The CodeGuru index page is a URL ending in 'forum/' or naming index.php.
                MODIndex(CGForums)

            ElseIf IE.Url.OriginalString.IndexOf("newreply.php") > -1 OrElse _
                  IE.Url.OriginalString.IndexOf("newthread.php") > -1 OrElse _
                  IE.Url.OriginalString.IndexOf("editpost.php") > -1 OrElse _
                  IE.Url.OriginalString.IndexOf("editpost.php") > -1 Then

                MODReplies(False)

            ElseIf IE.Url.OriginalString.IndexOf("thanks:") > -1 Then

                MODThanks()

            ElseIf IE.Url.OriginalString.IndexOf("reputation.php") > -1 Then

                IE.Stop() : FinishThanks() 'self thanks is not allowed, psot has been vored by link clicked.

            End If

            If IE.Url.OriginalString.IndexOf("showthread.php") > -1 OrElse IE.Url.OriginalString.IndexOf("private.php") > -1 Then

                MODThread(False)

            End If

        End If

    End Sub

    Private Sub MenuItem8_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem8.Click

        If MessageBox.Show("WARNING: your forum display settings will be erased, only perform an update if you need to " & _
                "(if the Admins have added another forum to the list, meaning you ar eunable to hide it until you update)", _
                "Really Update?", MessageBoxButtons.YesNo) = DialogResult.Yes Then

            'update
            VBForums = GetForums("http://vbforums.com")
            ' GetForums returns every forum with Hide False, so the rebuilt menu shows all forums
            ' again, as the warning says.
            SetupMenu()
            MessageBox.Show("Update Complete.")

        End If

    End Sub

    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click

        Try
            IE.GoBack()
        Catch
            MessageBox.Show("I Can't Do It Cappin! I Just Don't Have Da Powa!", "Can't Go Back", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    Private Sub btnForward_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnForward.Click

        Try
            IE.GoForward()
        Catch
            MessageBox.Show("I'd Love to, but I can't", "Can't Go Foward", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click

        IE.Stop()

    End Sub

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click

        IE.Navigate(IE.Url.OriginalString)

    End Sub

    Private Sub btnHome1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHome1.Click

        IE.Navigate("http://vbforums.com")

    End Sub

    Private Sub btnHome2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHome2.Click

        IE.Navigate("http://codeguru.com/forum")

    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        ' Printing is skipped while the progress bar is visible, that is while the browser still
        ' reports loading progress.
        If Not PBar.Visible Then

            Try
                IE.Print()
            Catch
                MessageBox.Show("No Document to Print", "Error")
            End Try

        End If

    End Sub

    Private Sub txtAddress_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAddress.KeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            ' The typed text goes to Navigate exactly as entered.
            IE.Navigate(txtAddress.Text)
        End If

    End Sub

    Private Sub MenuItem9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem9.Click

        If MessageBox.Show("WARNING: your forum display settings will be erased, only perform an update if you need to " & _
                "(if the Admins have added another forum to the list, meaning you are unable to hide it until you update)", _
                "Really Update?", MessageBoxButtons.YesNo) = DialogResult.Yes Then

            'update
            CGForums = GetForums("http://codeguru.com/forum")
            SetupMenu()
            MessageBox.Show("Update Complete.")

        End If

    End Sub

    Private Sub DefaultVB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DefaultVB.Click

        ' The two default items act as a pair, and SaveStuff stores DefaultVB.Checked for the next
        ' start.
        DefaultVB.Checked = True
        DefaultCG.Checked = False

    End Sub

    Private Sub DefaultCG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DefaultCG.Click

        DefaultVB.Checked = False
        DefaultCG.Checked = True

    End Sub

    Private Sub MenuItem7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem7.Click

        Dim es As New EditSmilies(Me)
        es.Show()

    End Sub

    Private Sub MenuItem12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem12.Click

        Dim ab As New About(Me)
        ab.Show()

    End Sub

    Private Sub menuSmart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuSmart.Click
        menuSmart.Checked = Not menuSmart.Checked
        ' SmartCode is read by MODThread on the next thread page it rewrites.
        SmartCode = menuSmart.Checked
    End Sub

    Private Sub MenuItem13_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
        ' Runs the page rewrites again on the current document without reloading it.
        DoMods()
    End Sub

    Private Sub PasteCodeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteCodeToolStripMenuItem.Click

        'save multiple formats in clipboard (the current clipboard data to be exact)
        Dim text As String = CType(Clipboard.GetData(DataFormats.Text), String)
        ' Post mode gives [COLOR] tags, so the coloured code is forum markup inside [code] tags.
        Dim smartCoded As String = "[code]" & vbCrLf & SmartCodeIt(text, True) & vbCrLf & "[/code]"

        'paste using the webbrowsers execcommand - really REALLY fast!
        Clipboard.Clear()
        Clipboard.SetData(DataFormats.Text, smartCoded)
        ' The browser's paste command reads the clipboard, so the wrapped text is put there first
        ' and the user's own text is restored afterwards.
        IE.Document.ExecCommand("paste", True, Nothing)

        'return original data to clipboard
        Clipboard.Clear()
        Clipboard.SetData(DataFormats.Text, text)

    End Sub
    Private Sub PasteNormalToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteNormalToolStripMenuItem.Click

        'paste using the document.execcommand function of webrowser
        IE.Document.ExecCommand("paste", True, Nothing)

    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        IE.Document.ExecCommand("copy", False, Nothing)
    End Sub

    Private Sub MenuItem18_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem18.Click

        If MessageBox.Show("Are you sure you want to update the user reputation cache? it may take several minutes", "Update?", _
                MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            ' Both caches are downloaded again in turn, VB first, each blocking until its pages
            ' are read.
            VBMembers = GetMembers("http://vbforums.com")
            CGMembers = GetMembers("http://codeguru.com/forum")
            MessageBox.Show("Update Complete.")

            CheckDefaultBrowser()

        End If

    End Sub

    Private Sub ReturnNormalMenuToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReturnNormalMenuToolStripMenuItem.Click

        IE.IsWebBrowserContextMenuEnabled = True

    End Sub

#Region " Replies MOD "

    Private Sub MODReplies(ByVal VB As Boolean)

        Dim html As String = IE.GetHTML()

        Dim StartFrom As String
        If VB Then
            ' The marker that the smilie table goes in front of differs between the two forums.
            StartFrom = "</FIELDSET>"
        Else
            StartFrom = "<TD>&nbsp;</TD>"
        End If

        ' The smilie table goes just before the first StartFrom marker found after the ":)" smilie
        ' link. A page without them (smilies turned off) gets no table.
        Dim Index As Integer = html.IndexOf("onclick=""smilie(':)')")
        If Index > -1 Then Index = html.IndexOf(StartFrom, Index)

        'build smilies
        Dim Output As String = "<TABLE><TR>"
        ' Smilies and SmilieNames are read at the same index. A row closes after every fourth
        ' image, so six smilies give a row of four and a row of two.
        For i As Integer = 0 To Smilies.Count - 1
            ' Clicking an image calls the page's smilie function with the URL inside [IMG] tags
            ' and returns false, so the '#' link is not followed.
            Output &= "<TD><A onclick=""smilie('[IMG]" & Smilies(i) & "[/IMG]'); return false;"" href=""#""><IMG title=""" & _
                SmilieNames(i) & """ alt=""" & SmilieNames(i) & """ src=""" & Smilies(i) & """ border=0></A></TD>"
            If (i + 1) Mod 4 = 0 Then Output &= "</TR><TR>"
        Next
        Output &= "</TR></TABLE>"

        'inject smilies into web page
        If Index > -1 Then IE.SetHTML(html.Substring(0, Index) & Output & html.Substring(Index, html.Length - Index))

        'disable webbrowsers built-in context menu
        IE.IsWebBrowserContextMenuEnabled = False

    End Sub

#End Region

#Region " Subscriptions MOD "

    Private Sub MODSubscriptions()

        Dim html As String = IE.GetHTML

        Dim Index As Integer
        Dim NewSubscribe As New Subscriptions

        Index = 0
        Do
            ' 26 is the length of '<A href="showthread.php?t='; the thread ID runs from there to
            ' the next double quote, and the link text from the tag's '>' to the next '<'.
            Index = html.IndexOf("<A href=""showthread.php?t=", Index)
            If Index > -1 Then
                ' IDs and listThreads.Items are filled in the same order, so entry i of each
                ' belongs to the same thread.
                NewSubscribe.IDs.Add(html.Substring(Index + 26, html.IndexOf(""""c, Index + 26) - Index - 26))
                Index = html.IndexOf(">", Index)
                NewSubscribe.listThreads.Items.Add(html.Substring(Index + 1, html.IndexOf("<", Index) - Index - 1))
            Else
                ' The form is shown only when at least one thread link was found; otherwise it is
                ' disposed unseen.
                If NewSubscribe.IDs.Count > 0 Then NewSubscribe.Show() Else NewSubscribe.Dispose()
                Exit Do
            End If
        Loop

    End Sub

#End Region

#Region " Thread MODS "

    Private Sub MODThread(ByVal VB As Boolean)

        Dim forumURL As String = "vbforums.com"
        If Not VB Then forumURL = "codeguru.com"
        Dim html As String = IE.GetHTML
        Dim thread As String

        'get the logged in user's name
        Dim Index As Integer = html.IndexOf("<STRONG>Welcome, ")
        ' "<STRONG>Welcome, " is 17 characters, and the name runs to the next '.'. A name
        ' containing a dot is cut at that dot. A logged-out page has no welcome and no name.
        Dim User As String = ""
        If Index > -1 Then User = html.Substring(Index + 17, html.IndexOf(".", Index) - Index - 17)

        'get thread ID
        Index = html.IndexOf("showthread.php?t=") + 17
        ' The thread ID follows 'showthread.php?t=' (17 characters) in the page's first such link
        ' and ends at a double quote on vbforums and at '&' on codeguru.
        If VB Then
            thread = html.Substring(Index, html.IndexOf("""", Index) - Index)
        Else
            thread = html.Substring(Index, html.IndexOf("&", Index) - Index)
        End If

        Dim SmartIndex As Integer = 0
        If SmartCode Then

            Do
                ' Each 'Code:</DIV>' heading (11 characters) is followed by the code up to the
                ' next '</DIV>'; that text goes through SmartCodeIt outside post mode and is put
                ' back. SmartIndex then points at the start of the coloured text, so the next
                ' search finds the following block.
                SmartIndex = html.IndexOf("Code:</DIV>", SmartIndex)
                If SmartIndex > -1 Then
                    SmartIndex += 11

                    Dim IndexEnd As Integer = html.IndexOf("</DIV>", SmartIndex)

                    Dim source As String = html.Substring(SmartIndex, IndexEnd - SmartIndex)
                    source = SmartCodeIt(source, False)

                    html = html.Substring(0, SmartIndex) & source & html.Substring(IndexEnd, html.Length - IndexEnd)
                Else
                    Exit Do
                End If
            Loop

        End If

        Dim CurrentIndex As Integer
        If VB Then
            ' On vbforums the search starts past the prefix of the first member link (13
            ' characters).
            CurrentIndex = html.IndexOf("member.php?u=") + 13
        Else
            CurrentIndex = 0
            Index = html.IndexOf("reputation(")
        End If

        Do While CurrentIndex > -1

            ' Each post's author link has the class bigusername; ExitIndex keeps its position so
            ' the thanks search below starts within the same post.
            CurrentIndex = html.IndexOf("<A class=bigusername href=""member.php?u=", CurrentIndex)
            Dim ExitIndex As Integer = CurrentIndex

            If CurrentIndex > -1 Then
                CurrentIndex = html.IndexOf(">", CurrentIndex) + 1
                Dim UserName As String = html.Substring(CurrentIndex, html.IndexOf("</A", CurrentIndex) - CurrentIndex).ToLower()

                'fix for text in the username tag, names with beta signature
                'complete with gradient background! grr ie crashing
                If UserName IsNot Nothing AndAlso UserName.Length > 0 AndAlso UserName.Substring(0, 1) = "<" Then
                    ' Only one layer of tags is removed here, keeping the text from the first '>'
                    ' to the next '<'.
                    Dim i2 As Integer = UserName.IndexOf(">") + 1
                    UserName = UserName.Substring(i2, UserName.IndexOf("<", i2) - i2)
                End If

                'get users rank
                Dim VBRank As Integer = Array.IndexOf(VBMembers.UserName, UserName)
                Dim CGRank As Integer = Array.IndexOf(CGMembers.UserName, UserName)

                If VB Then
                    ' The vbforums rank is shown when the name sits at a higher slot number in
                    ' that cache than in the CodeGuru cache, which a name missing from CodeGuru
                    ' (-1) always meets; otherwise any CodeGuru rank is shown. VBRank 4 with
                    ' CGRank -1 gives 'VBForums #5' in RankFont(5), size 2.
                    If VBRank > -1 AndAlso VBRank > CGRank Then
                        ' The badge goes before the first inline image after the name.
                        CurrentIndex = html.IndexOf("<IMG class=inlineimg", CurrentIndex)
                        html = html.Substring(0, CurrentIndex) & "<br>" & RankFont(VBRank + 1) & "<b>VBForums #" & _
                            (VBRank + 1) & "</b></FONT><br>" & html.Substring(CurrentIndex, html.Length - CurrentIndex)

                        ' also accomodate both VB and CG global rep
                        CurrentIndex = html.IndexOf("</DIV", CurrentIndex)
                        ' The gems go in at the next '</DIV' only if the name is also in the
                        ' CodeGuru cache.
                        If Array.IndexOf(CGMembers.UserName, UserName) > -1 Then
                            html = html.Substring(0, CurrentIndex) & "<br>" & GetReputation(UserName) & _
                                html.Substring(CurrentIndex, html.Length - CurrentIndex)
                        End If

                    Else
                        If CGRank > -1 Then
                            CurrentIndex = html.IndexOf("<IMG class=inlineimg", CurrentIndex)
                            html = html.Substring(0, CurrentIndex) & "<br>" & RankFont(CGRank + 1) & "<b>CodeGurus #" & _
                                (CGRank + 1) & "</b></FONT><br>" & html.Substring(CurrentIndex, html.Length - CurrentIndex)

                            ' also accomodate both VB and CG global rep
                            CurrentIndex = html.IndexOf("</DIV", CurrentIndex)
                            html = html.Substring(0, CurrentIndex) & "<br>" & GetReputation(UserName) & _
                                html.Substring(CurrentIndex, html.Length - CurrentIndex)

                        End If
                    End If

                Else
                    ' CodeGuru pages follow the same rules the other way round, with the badge
                    ' before 'Reputation: ' and the gems labelled 'Global Rep:'.
                    If CGRank > -1 AndAlso CGRank > VBRank Then
                        CurrentIndex = html.IndexOf("Reputation: ", CurrentIndex)
                        html = html.Substring(0, CurrentIndex) & "<br>" & RankFont(CGRank + 1) & "<b>CodeGurus #" & _
                            (CGRank + 1) & "</b></FONT><br>" & html.Substring(CurrentIndex, html.Length - CurrentIndex)

                        ' also accomodate both VB and CG global rep
                        CurrentIndex = html.IndexOf("</DIV", CurrentIndex)
                        If Array.IndexOf(CGMembers.UserName, UserName) > -1 Then
                            html = html.Substring(0, CurrentIndex) & "<br>Global Rep: " & GetReputation(UserName) & _
                                html.Substring(CurrentIndex, html.Length - CurrentIndex)
                        End If

                    Else
                        If VBRank > -1 Then
                            CurrentIndex = html.IndexOf("Reputation: ", CurrentIndex)
                            html = html.Substring(0, CurrentIndex) & "<br>" & RankFont(VBRank + 1) & "<b>VBForums #" & _
                                (VBRank + 1) & "</b></FONT><br>" & html.Substring(CurrentIndex, html.Length - CurrentIndex)

                            ' also accomodate both VB and CG global rep
                            CurrentIndex = html.IndexOf("</DIV", CurrentIndex)
                            html = html.Substring(0, CurrentIndex) & "<br>Global Rep: " & GetReputation(UserName) & _
                                html.Substring(CurrentIndex, html.Length - CurrentIndex)

                        End If
                    End If
                End If

            Else
                Exit Do
            End If

            ' ###################################################################################################
            ' #
            ' #   Auto Thanks
            ' #
            ' ###################################################################################################

            If VB Then

                'add 'thanks' button
                CurrentIndex = html.IndexOf("reputation(", ExitIndex)
                ' Only on vbforums: the post's reputation( call supplies the post ID, taken from
                ' between 'reputation(' (11 characters) and ')'.
                If CurrentIndex > -1 Then

                    'has already been thanked?
                    Dim ThanksString As String = html.Substring(CurrentIndex + 11, html.IndexOf(")", CurrentIndex) - CurrentIndex - 11)
                    ' 17 is the length of '<!-- controls -->', so ExitIndex lands on the '<A
                    ' href=' of the post's first control link, where the thanks button goes in.
                    ExitIndex = html.IndexOf("<!-- controls --><A href=", ExitIndex) + 17
                    ' When the page's 'Add to <user>'s' text, built with the logged-in name, lies
                    ' between the reputation call and the controls, no button is added.
                    Dim Thanked As Integer = html.IndexOf("Add to " & User & "'s", CurrentIndex)

                    If (Thanked > CurrentIndex And Thanked < ExitIndex) Then
                        'do nothing :)

                    Else
                        ' The link holds forum, post ID, user, thread ID and ThanksKey as fields
                        ' split by colons, as in 'about:vbforums.com:thanks:555:joe:77:<key>',
                        ' which MODThanks splits apart again.
                        Dim link As String = "<A href=""about:" & forumURL & ":thanks:" & ThanksString & ":" & _
                            User & ":" & thread & ":" & ThanksKey & """><IMG src=""file:////" & Application.StartupPath & "\thanks.bmp"" " & _
                            "title=""Send Thanks to This User"" alt=""Send Thanks to This User"" border=""0""></A>&nbsp;"
                        html = html.Substring(0, ExitIndex) & link & html.Substring(ExitIndex, html.Length - ExitIndex)

                    End If
                Else
                    ' With no reputation call after this post, the next author search starts one
                    ' character past this one.
                    CurrentIndex = ExitIndex + 1
                End If
            End If

        Loop

        'set html for web page
        IE.SetHTML(html)

        'disable webbrowsers built-in context menu
        IE.IsWebBrowserContextMenuEnabled = False

    End Sub

    Private Function GetReputation(ByVal user As String) As String

        Dim rep As Integer = 0

        'add up the users rating from both forums
        Dim index As Integer = Array.IndexOf(VBMembers.UserName, user)
        ' Ratings from both caches are added together; a name in neither gives 0 and no gems.
        If index > -1 Then
            rep += VBMembers.UserRating(index)
        End If

        index = Array.IndexOf(CGMembers.UserName, user)
        If index > -1 Then
            rep += CGMembers.UserRating(index)
        End If

        Dim gems As String = ""
        If rep >= 100 Then

            ' rep becomes whole hundreds: 750 gives 7, shown in the title as '700+'.
            rep = CInt(Math.Floor(rep / 100))
            Dim title As String = user & "'s Global Rating (" & rep & "00+)"

            ' First comes one small gem for each step from 0 to 4 that is not above rep, so rep 1
            ' (100 to 199) gets two and rep 4 or more gets five.
            For i As Integer = 0 To 4
                If i > rep Then Return gems
                gems &= "<img class=inlineimg src=""file:///" & Application.StartupPath & "\gem1.bmp"" title=""" & title & """>"
            Next

            ' Then one medium gem for each of 5, 7, 9, 11 and 13 that is not above rep: rep 7 adds
            ' two, for seven gems in all.
            For i As Integer = 5 To 13 Step 2
                If i > rep Then Return gems
                gems &= "<img class=inlineimg src=""file:///" & Application.StartupPath & "\gem2.bmp"" title=""" & title & """>"
            Next

            ' Only rep 13 or more reaches this line; BigGems adds large gems from rep 15.
            Return gems & GetBigGems(rep, title)

        Else
            Return ""
        End If

    End Function

    Private Function GetBigGems(ByVal rep As Integer, ByVal title As String) As String

        Dim gems As String = ""
        For i As Integer = 1 To BigGems(rep)
            gems &= "<img class=inlineimg src=""file:///" & Application.StartupPath & "\gem3.bmp"" title=""" & title & """>"
        Next
        Return gems

    End Function

    Private Function BigGems(ByVal rep As Integer) As Integer

        ' Thresholds are in hundreds of rating: 1500 gives one large gem, and 6000 or more gives
        ' the top count of five.
        If rep >= 60 Then
            Return 5
        ElseIf rep >= 40 Then
            Return 4
        ElseIf rep >= 30 Then
            Return 3
        ElseIf rep >= 20 Then
            Return 2
        ElseIf rep >= 15 Then
            Return 1
        Else
            Return 0
        End If

    End Function

    Private Function RankFont(ByVal rank As Integer) As String

        ' Rank counts from 1. Rank 1 gets the largest and brightest font, 2 to 4 size 3, 5 to 9
        ' size 2, 10 to 29 the default size, and the rest a darker green; rank 5 fails 'Is < 5'
        ' and matches 'Is < 10'.
        Select Case rank
            Case 1
                Return "<FONT COLOR=""#00AA00"" size=""4"">"
            Case Is < 5
                Return "<FONT COLOR=""#009900"" size=""3"">"
            Case Is < 10
                Return "<FONT COLOR=""#009900"" size=""2"">"
            Case Is < 30
                Return "<FONT COLOR=""#008800"">"
            Case Else
                Return "<FONT COLOR=""#007700"">"
        End Select

    End Function

#End Region

#Region " MODS for Thanks function"

    ''' <summary>
    ''' Carries the thread ID (slot 0) and post ID (slot 1) from MODThanks to FinishThanks across
    ''' the reputation page load; FinishThanks clears them.
    ''' </summary>
    Private SendThanks(2) As String

    'key placed in the thanks links this program builds, so only those links send thanks
    Private ThanksKey As String = NewThanksKey()

    Private Shared Function NewThanksKey() As String
        ' 16 random bytes become 32 hex digits once the dashes from BitConverter.ToString are
        ' removed. Each Main makes a new key, so thanks links from an earlier run no longer match.
        Dim bytes(15) As Byte
        Dim rng As New RNGCryptoServiceProvider
        rng.GetBytes(bytes)
        Return BitConverter.ToString(bytes).Replace("-", "")
    End Function

    Private Sub MODThanks()
        'modpage to send Thanks from About:blank addy

        Dim Command() As String = IE.Url.OriginalString.Split(":"c)

        ' Splitting at ':' gives about, forum, 'thanks', post ID, user, thread ID and key in slots
        ' 0 to 6; any other shape, or a key from another run, does nothing.
        Dim VB As Boolean = (Command(1) = "vbforums.com")

        If Command.Length > 6 AndAlso Command(2) = "thanks" AndAlso Command(6) = ThanksKey Then

            Dim reputation As String = "Thanks! [" & Command(4) & "]"
            Dim link As String
            ' The reason sent is this single space; the text built just above is replaced.
            reputation = " " 'temp

            'To Send Thanks, you only need to change vbforums.com to codeguru.com/forum and it will post there as soon as you hit the submit button
            link = "<form name=""Form1"" action=""[SITE]reputation.php"" method=""post"">" & _
                "<input type=""hidden"" name=""reputation"" value=""pos"" id=""rb_reputation_pos"">" & _
                "<input type=""hidden"" name=""reason"" value=""" & reputation & """>" & _
                "<input type=""hidden"" name=""do"" value=""addreputation"">" & _
                "<input type=""hidden"" name=""p"" value=""" & Command(3) & """>" & _
                "<input type=""submit"" value=""If Nothing Appears to Happen, Click Me!"">" & _
                "</form>"

            ' [SITE] picks which forum's reputation.php receives the post.
            If VB Then
                'Format link
                link = Replace(link, "[SITE]", "http://www.vbforums.com/")
            Else
                link = Replace(link, "[SITE]", "http://www.codeguru.com/forum/")
            End If

            'add to final page
            SendThanks(0) = Command(5)
            ' Kept for FinishThanks, which posts the reply once the reputation page comes back.
            SendThanks(1) = Command(3)

            'set html for web page
            IE.SetHTML(link)

            'send [Tab][Enter] to auto submit the form :D
            IE.Focus()
            ' After the browser takes focus, Tab moves to the submit button, the form's only
            ' visible control, and Enter presses it; the reputation.php page that follows is
            ' caught by IE_Navigated.
            System.Windows.Forms.SendKeys.Send("{TAB}{ENTER}")

        End If

    End Sub

    Private Sub FinishThanks()

        'only finish a thanks that was started from one of this program's thanks links
        If SendThanks(0) Is Nothing OrElse SendThanks(1) Is Nothing Then Exit Sub

        Dim link As String

        ' Builds a quick-reply form that posts 'Thanks!' as title and message to thread
        ' SendThanks(0), with the post ID in p.
        link = "<FORM name=vbform action=""http://[SITE]/newreply.php"" method=post>" & _
            "<INPUT type=hidden value=1 name=fromquickreply>" & _
            "<INPUT type=hidden value=1 name=signature>" & _
            "<INPUT type=hidden value=""Thanks!"" name=s>" & _
            "<INPUT type=hidden value=""Thanks!"" name=title>" & _
            "<INPUT type=hidden value=postreply name=do>" & _
            "<INPUT id=qr_threadid type=hidden value=" & SendThanks(0) & " name=t>" & _
            "<INPUT type=hidden value="" Thanks!  "" name=message>" & _
            "<INPUT type=hidden value=1 name=parseurl>" & _
            "<INPUT type=hidden name=clickedelm>" & _
            "<INPUT type=hidden name=p value=" & SendThanks(1) & ">" & _
            "If Nothing Appears to Hapenn, <input type=""submit"" value=""Click Me!"">" & _
            "</FORM>"

        ' [SITE] is chosen from the current address.
        If IE.Url.OriginalString.IndexOf("vbforums.com") > -1 Then
            link = Replace(link, "[SITE]", "vbforums.com")
        Else
            link = Replace(link, "[SITE]", "codeguru.com/forum")
        End If

        ' Cleared before submitting, so another finish page does nothing until MODThanks runs
        ' again.
        SendThanks(0) = Nothing
        SendThanks(1) = Nothing

        'set html for web page
        IE.SetHTML(link)

        'send [Tab][Enter] to auto submit the form :D
        Me.Show()
        IE.Focus()
        ' Same Tab and Enter submission as MODThanks, sent once the form is shown and the browser
        ' has focus.
        System.Windows.Forms.SendKeys.Send("{TAB}{ENTER}")

    End Sub

#End Region

End Class
