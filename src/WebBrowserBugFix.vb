Imports System.Runtime.InteropServices

''' <summary>
''' IE's extended navigation events, which the WebBrowser control does not raise itself: the COM
''' sink hands BeforeNavigate2 and NewWindow3 to the ForumModder that owns it.
''' </summary>
Namespace Global.WebBrowserBugFix

    ''' <summary>
    ''' DWebBrowserEvents2 declares, by dispatch id, the two IE events the sink takes.
    ''' WebBrowserExtendedEvents implements them by converting each call's Variant arguments to
    ''' strings, a byte array and NWMF flags. It then passes these, with the cancel flag, to the
    ''' ForumModder it was created with. The two EventArgs classes hold those same values as
    ''' read-only fields, with the Cancel flag they inherit.
    ''' </summary>
    <ComImport(), Guid("34A715A0-6587-11D0-924A-0020AFC7AC4D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface DWebBrowserEvents2
        ''' <summary>
        ''' IE finds each handler by its DispId (250 for BeforeNavigate2, 273 for NewWindow3), not
        ''' by its name, so the ids must stay as they are. The cancel argument is In/Out so that a
        ''' value set on it goes back to IE.
        ''' </summary>
        <DispId(250)> Sub BeforeNavigate2(<[In](), MarshalAs(UnmanagedType.IDispatch)> ByVal pDisp As Object, <[In]()> ByRef URL As Object, <[In]()> ByRef flags As Object, <[In]()> ByRef targetFrameName As Object, <[In]()> ByRef postData As Object, <[In]()> ByRef headers As Object, <[In](), Out()> ByRef cancel As Boolean)
        <DispId(273)> Sub NewWindow3(<[In](), Out(), MarshalAs(UnmanagedType.IDispatch)> ByRef ppDisp As Object, <[In](), Out()> ByRef Cancel As Boolean, <[In]()> ByVal dwFlags As UInteger, <[In](), MarshalAs(UnmanagedType.BStr)> ByVal bstrUrlContext As String, <[In](), MarshalAs(UnmanagedType.BStr)> ByVal bstrUrl As String)
    End Interface

    ''' <summary>Flags IE passes with NewWindow3.</summary>
    <Flags()> Public Enum NWMF
        NWMF_UNLOADING = &H1
        NWMF_USERINITED = &H2
        NWMF_FIRST = &H4
        NWMF_OVERRIDEKEY = &H8
        NWMF_SHOWHELP = &H10
        NWMF_HTMLDIALOG = &H20
        NWMF_FROMDIALOGCHILD = &H40
        NWMF_USERREQUESTED = &H80
        NWMF_USERALLOWED = &H100
    End Enum

    ''' <summary>
    ''' Inheriting StandardOleMarshalObject makes COM use the standard OLE marshaler for the sink.
    ''' The event calls then come in on the thread that created it rather than straight from another
    ''' thread.
    ''' </summary>
    Public Class WebBrowserExtendedEvents
        Inherits StandardOleMarshalObject
        Implements DWebBrowserEvents2

        Private Browser As VBForumWrapper.ForumModder

        Public Sub New(ByVal browser As VBForumWrapper.ForumModder)
            Me.Browser = browser
        End Sub

        Public Sub BeforeNavigate2(ByVal pDisp As Object, ByRef URL As Object, ByRef flags As Object, ByRef targetFrameName As Object, ByRef postData As Object, ByRef headers As Object, ByRef cancel As Boolean) Implements DWebBrowserEvents2.BeforeNavigate2
            ' CStr and CType pass a Nothing argument on as Nothing, so the handler may get no post
            ' data, frame name or headers.
            Browser.OnNavigatingExtended(CStr(URL), CStr(targetFrameName), CType(postData, Byte()), CStr(headers), cancel)
        End Sub

        Public Sub NewWindow3(ByRef ppDisp As Object, ByRef Cancel As Boolean, ByVal dwFlags As UInteger, ByVal bstrUrlContext As String, ByVal bstrUrl As String) Implements DWebBrowserEvents2.NewWindow3
            ' The order differs from NewWindow3's own: the URL comes first, then the cancel flag,
            ' the raw flags cast to NWMF, and the context URL last.
            Browser.OnNewWindowExtended(bstrUrl, Cancel, CType(dwFlags, NWMF), bstrUrlContext)
        End Sub
    End Class

    Public Class WebBrowserNavigatingExtendedEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public ReadOnly Url, Frame, Headers As String
        Public ReadOnly Postdata() As Byte

        Public Sub New(ByVal Url As String, ByVal Frame As String, ByVal Postdata() As Byte, ByVal Headers As String)
            Me.Url = Url
            Me.Frame = Frame
            Me.Postdata = Postdata
            Me.Headers = Headers
        End Sub
    End Class

    Public Class WebBrowserNewWindowExtendedEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public ReadOnly Url, UrlContext As String
        Public ReadOnly Flags As NWMF

        Public Sub New(ByVal Url As String, ByVal UrlContext As String, ByVal Flags As NWMF)
            Me.Url = Url
            Me.UrlContext = UrlContext
            Me.Flags = Flags
        End Sub
    End Class

End Namespace
