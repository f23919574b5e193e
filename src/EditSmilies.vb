Imports System.Net.WebClient
Imports System.IO.MemoryStream
Imports System.ComponentModel
''' <summary>
''' Smilies, SmilieNames, the image list and the list items are parallel: index i must mean the same
''' smiley in all four.
''' </summary>
Public Class EditSmilies

    Dim Mr As Main 'Mainref

    Public Sub New(ByRef frm As Main)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Mr = frm

    End Sub

    Private Sub LoadSmilies()

        ClearSmilies()

        For i As Integer = 0 To Mr.Smilies.Count - 1

            AddSmilie(Mr.Smilies.Item(i), Mr.SmilieNames.Item(i))

        Next

    End Sub

    Private Sub ClearSmilies()

        For i As Integer = 0 To ImageList1.Images.Count - 1

            ImageList1.Images.Item(i).Dispose()

        Next

        ImageList1.Images.Clear()

    End Sub

    Private Sub AddSmilie(ByVal url As String, ByVal name As String)

        Dim client As New Net.WebClient
        Try

            Dim bytes As Byte() = client.DownloadData(url)

            'Create a new stream object from type MemoryStream
            Dim ms As New IO.MemoryStream

            'Write the bytes array into a MemoryStream using the Write method
            ms.Write(bytes, 0, bytes.Length)
            ' Rewinds the stream, otherwise FromStream would start reading at its end.
            ms.Seek(0, IO.SeekOrigin.Begin)


            'Create a new Image object from the File class's FromStream method
            'Notice the parameter of ms (MemoryStream), not bytes

            ImageList1.Images.Add(Image.FromStream(ms))

            ms.Close()
        Catch

            ' Any download or decode failure adds error.bmp instead, so every item still gets one
            ' image. That file must exist in the startup folder.
            ImageList1.Images.Add(Image.FromFile(Application.StartupPath & "/error.bmp"))

        End Try
        client.Dispose()

        ' The image index is the count before adding, which is the image just added.
        ListSmiles.Items.Add(name, ListSmiles.Items.Count)

    End Sub

    Private Sub EditSmilies_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The form is shown before the images download one by one.
        Visible = True
        LoadSmilies()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Mr.Smilies.Add(txtURL.Text)
        Mr.SmilieNames.Add(txtName.Text)
        AddSmilie(txtURL.Text, txtName.Text)


        txtURL.Text = ""
        txtName.Text = ""
        Mr.SaveStuff()

    End Sub

    Private Sub EditSmilies_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ClearSmilies()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        If ListSmiles.SelectedIndices.Count > 0 Then

            Mr.Smilies.RemoveAt(ListSmiles.SelectedIndices.Item(0))
            Mr.SmilieNames.RemoveAt(ListSmiles.SelectedIndices.Item(0))
            ImageList1.Images.RemoveAt(ListSmiles.SelectedIndices.Item(0))
            ' The items after it move up one image, as their images did.
            For i As Integer = ListSmiles.SelectedIndices.Item(0) + 1 To ListSmiles.Items.Count - 1
                ListSmiles.Items(i).ImageIndex = i - 1
            Next
            ' The list item goes last because SelectedIndices is read from it; removing it first
            ' would clear the selection.
            ListSmiles.Items.RemoveAt(ListSmiles.SelectedIndices.Item(0))

        Else

            MessageBox.Show("No Smlie selected to be deleted.", "nothing to do.")

        End If

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Me.Close()

    End Sub

End Class
