<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents LowerBar As System.Windows.Forms.StatusBar
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnForward As System.Windows.Forms.Button
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnHome1 As System.Windows.Forms.Button
    Friend WithEvents btnHome2 As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents IE As VBForumWrapper.ForumModder
    Friend WithEvents WebMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteNormalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ReturnNormalMenuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents DefaultVB As System.Windows.Forms.MenuItem
    Friend WithEvents DefaultCG As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents menuSmart As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuForums As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuForums2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents PasteCodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.LowerBar = New System.Windows.Forms.StatusBar
        Me.PBar = New System.Windows.Forms.ProgressBar
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnForward = New System.Windows.Forms.Button
        Me.btnStop = New System.Windows.Forms.Button
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.btnHome1 = New System.Windows.Forms.Button
        Me.btnHome2 = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.lblAddress = New System.Windows.Forms.Label
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteNormalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteCodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WebMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ReturnNormalMenuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem18 = New System.Windows.Forms.MenuItem
        Me.MenuItem19 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.DefaultVB = New System.Windows.Forms.MenuItem
        Me.DefaultCG = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.menuSmart = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuForums = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuForums2 = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.IE = New VBForumWrapper.ForumModder
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.WebMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'LowerBar
        '
        Me.LowerBar.Location = New System.Drawing.Point(0, 309)
        Me.LowerBar.Name = "LowerBar"
        Me.LowerBar.Size = New System.Drawing.Size(595, 20)
        Me.LowerBar.TabIndex = 1
        Me.LowerBar.Text = "VBForums Wrapper"
        '
        'PBar
        '
        Me.PBar.Location = New System.Drawing.Point(104, 408)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(88, 14)
        Me.PBar.TabIndex = 2
        Me.PBar.Visible = False
        '
        'btnBack
        '
        Me.btnBack.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnBack.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnBack.FlatAppearance.BorderSize = 0
        Me.btnBack.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLight
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBack.Image = CType(resources.GetObject("btnBack.Image"), System.Drawing.Image)
        Me.btnBack.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBack.Location = New System.Drawing.Point(8, 8)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(72, 32)
        Me.btnBack.TabIndex = 4
        Me.btnBack.Text = "Back"
        Me.btnBack.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'btnForward
        '
        Me.btnForward.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnForward.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnForward.FlatAppearance.BorderSize = 0
        Me.btnForward.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLight
        Me.btnForward.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnForward.Image = CType(resources.GetObject("btnForward.Image"), System.Drawing.Image)
        Me.btnForward.Location = New System.Drawing.Point(88, 8)
        Me.btnForward.Name = "btnForward"
        Me.btnForward.Size = New System.Drawing.Size(32, 32)
        Me.btnForward.TabIndex = 5
        Me.btnForward.UseVisualStyleBackColor = False
        '
        'btnStop
        '
        Me.btnStop.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnStop.FlatAppearance.BorderSize = 0
        Me.btnStop.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLight
        Me.btnStop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnStop.Image = CType(resources.GetObject("btnStop.Image"), System.Drawing.Image)
        Me.btnStop.Location = New System.Drawing.Point(128, 8)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(32, 32)
        Me.btnStop.TabIndex = 6
        '
        'btnRefresh
        '
        Me.btnRefresh.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefresh.FlatAppearance.BorderSize = 0
        Me.btnRefresh.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLight
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.Location = New System.Drawing.Point(168, 8)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(32, 32)
        Me.btnRefresh.TabIndex = 7
        '
        'btnHome1
        '
        Me.btnHome1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHome1.FlatAppearance.BorderSize = 0
        Me.btnHome1.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLight
        Me.btnHome1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHome1.Image = CType(resources.GetObject("btnHome1.Image"), System.Drawing.Image)
        Me.btnHome1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHome1.Location = New System.Drawing.Point(208, 8)
        Me.btnHome1.Name = "btnHome1"
        Me.btnHome1.Size = New System.Drawing.Size(92, 32)
        Me.btnHome1.TabIndex = 8
        Me.btnHome1.Text = "VBForums"
        Me.btnHome1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnHome2
        '
        Me.btnHome2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHome2.FlatAppearance.BorderSize = 0
        Me.btnHome2.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLight
        Me.btnHome2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHome2.Image = CType(resources.GetObject("btnHome2.Image"), System.Drawing.Image)
        Me.btnHome2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHome2.Location = New System.Drawing.Point(306, 8)
        Me.btnHome2.Name = "btnHome2"
        Me.btnHome2.Size = New System.Drawing.Size(97, 32)
        Me.btnHome2.TabIndex = 9
        Me.btnHome2.Text = "CodeGuru"
        Me.btnHome2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnPrint
        '
        Me.btnPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrint.FlatAppearance.BorderSize = 0
        Me.btnPrint.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLight
        Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.Location = New System.Drawing.Point(409, 8)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(32, 32)
        Me.btnPrint.TabIndex = 10
        '
        'lblAddress
        '
        Me.lblAddress.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblAddress.Location = New System.Drawing.Point(5, 46)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(56, 16)
        Me.lblAddress.TabIndex = 11
        Me.lblAddress.Text = "Address:"
        Me.lblAddress.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(53, 46)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(376, 20)
        Me.txtAddress.TabIndex = 12
        Me.txtAddress.Text = "http://"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'PasteNormalToolStripMenuItem
        '
        Me.PasteNormalToolStripMenuItem.Name = "PasteNormalToolStripMenuItem"
        Me.PasteNormalToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.PasteNormalToolStripMenuItem.Text = "Paste"
        '
        'PasteCodeToolStripMenuItem
        '
        Me.PasteCodeToolStripMenuItem.Name = "PasteCodeToolStripMenuItem"
        Me.PasteCodeToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.PasteCodeToolStripMenuItem.Text = "Paste Code"
        '
        'WebMenu
        '
        Me.WebMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem, Me.PasteNormalToolStripMenuItem, Me.PasteCodeToolStripMenuItem, Me.ToolStripSeparator1, Me.ReturnNormalMenuToolStripMenuItem})
        Me.WebMenu.Name = "WebMenu"
        Me.WebMenu.Size = New System.Drawing.Size(184, 98)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(180, 6)
        '
        'ReturnNormalMenuToolStripMenuItem
        '
        Me.ReturnNormalMenuToolStripMenuItem.Name = "ReturnNormalMenuToolStripMenuItem"
        Me.ReturnNormalMenuToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.ReturnNormalMenuToolStripMenuItem.Text = "Return Normal Menu"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItem5, Me.MenuItem4, Me.MenuItem11})
        Me.MainMenu1.RightToLeft = System.Windows.Forms.RightToLeft.No
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem18, Me.MenuItem19, Me.MenuItem6, Me.MenuItem17})
        Me.MenuItem1.Text = "File"
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = 0
        Me.MenuItem18.Text = "Update Reputation Cache"
        '
        'MenuItem19
        '
        Me.MenuItem19.Index = 1
        Me.MenuItem19.Text = "-"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 2
        Me.MenuItem6.Text = "Exit"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem10, Me.MenuItem7, Me.menuSmart, Me.MenuItem14, Me.MenuItem3, Me.MenuItem13})
        Me.MenuItem2.Text = "View"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 0
        Me.MenuItem10.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.DefaultVB, Me.DefaultCG})
        Me.MenuItem10.Text = "Default Page"
        '
        'DefaultVB
        '
        Me.DefaultVB.Checked = True
        Me.DefaultVB.Index = 0
        Me.DefaultVB.RadioCheck = True
        Me.DefaultVB.Text = "VBForums"
        '
        'DefaultCG
        '
        Me.DefaultCG.Index = 1
        Me.DefaultCG.RadioCheck = True
        Me.DefaultCG.Text = "CodeGuru"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 1
        Me.MenuItem7.Shortcut = System.Windows.Forms.Shortcut.Ins
        Me.MenuItem7.Text = "Custom Smilies"
        '
        'menuSmart
        '
        Me.menuSmart.Index = 2
        Me.menuSmart.Text = "Smart [code]"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 3
        Me.MenuItem14.Text = "-"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 4
        Me.MenuItem3.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.MenuItem3.Text = "Refresh"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 5
        Me.MenuItem13.Shortcut = System.Windows.Forms.Shortcut.F6
        Me.MenuItem13.Text = "Refresh 2"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 2
        Me.MenuItem5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuForums, Me.MenuItem15, Me.MenuItem8})
        Me.MenuItem5.Text = "VBForums"
        '
        'MenuForums
        '
        Me.MenuForums.Index = 0
        Me.MenuForums.RadioCheck = True
        Me.MenuForums.Text = "Show Forums"
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 1
        Me.MenuItem15.Text = "-"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 2
        Me.MenuItem8.Text = "Perform Update"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 3
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuForums2, Me.MenuItem16, Me.MenuItem9})
        Me.MenuItem4.Text = "CodeGuru"
        '
        'MenuForums2
        '
        Me.MenuForums2.Index = 0
        Me.MenuForums2.Text = "Show Forums"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 1
        Me.MenuItem16.Text = "-"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 2
        Me.MenuItem9.Text = "Perform Update"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 4
        Me.MenuItem11.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem12})
        Me.MenuItem11.Text = "Help"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 0
        Me.MenuItem12.Text = "About"
        '
        'IE
        '
        Me.IE.ContextMenuStrip = Me.WebMenu
        Me.IE.Location = New System.Drawing.Point(0, 72)
        Me.IE.MinimumSize = New System.Drawing.Size(20, 20)
        Me.IE.Name = "IE"
        Me.IE.Size = New System.Drawing.Size(277, 74)
        Me.IE.TabIndex = 14
        '
        'MenuItem17
        '
        Me.MenuItem17.Index = 3
        Me.MenuItem17.Text = "test"
        '
        'Main
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(595, 329)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.IE)
        Me.Controls.Add(Me.btnHome2)
        Me.Controls.Add(Me.txtAddress)
        Me.Controls.Add(Me.btnHome1)
        Me.Controls.Add(Me.lblAddress)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.btnForward)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.PBar)
        Me.Controls.Add(Me.LowerBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "Main"
        Me.Text = "VBForums Wrapper"
        Me.WebMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
