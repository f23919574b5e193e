' Stand-in for IE's ActiveX interop (AxSHDocVw.AxWebBrowser), which needs COM and IE: a hidden
' control that really requests the URL it is sent to, through WebClient so the http_proxy setting
' applies, and raises ProgressChange once the request has gone out. A request that gets no answer
' at all raises nothing, as IE with no network. It renders nothing.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class AxWebBrowser
    Inherits Control
    Implements ISupportInitialize

    Public Event ProgressChange(ByVal sender As Object, ByVal e As DWebBrowserEvents2_ProgressChangeEvent)

    Public Property OcxState As AxHost.State

    Public Sub Navigate(ByVal URL As String)
        Dim page As Byte()
        Try
            page = New Net.WebClient().DownloadData(URL)
        Catch e As Net.WebException When e.Response Is Nothing
            Return
        End Try
        RaiseEvent ProgressChange(Me, New DWebBrowserEvents2_ProgressChangeEvent(page.Length, page.Length))
    End Sub

    ' The page has come in whole before ProgressChange is raised: nothing is left to stop.
    Public Sub [Stop]()
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub

End Class

Public Class DWebBrowserEvents2_ProgressChangeEvent
    Public progress, progressMax As Integer

    Public Sub New(ByVal progress As Integer, ByVal progressMax As Integer)
        Me.progress = progress
        Me.progressMax = progressMax
    End Sub
End Class
