''' <summary>
''' An about dialog that shows the application's product version; its link calls Navigate on the
''' owning Main form's IE with a fixed address, and both the button and the link close the dialog by
''' disposing it.
''' </summary>
Public Class About
    Inherits System.Windows.Forms.Form
    Private Mr As Main

    Sub New(ByRef frm As Main)
        MyBase.New()
        InitializeComponent()
        ' Stored so the link handler can reach the IE member of Main.
        Mr = frm
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Dispose()
    End Sub

    Private Sub About_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblVersion.Text = "Version " + Application.ProductVersion
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Mr.IE.Navigate("http://www.forum.example/member.php?u=10001")
        Me.Dispose()
    End Sub
End Class
