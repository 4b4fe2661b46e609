' Stand-in for Internet Explorer's WebBrowser ActiveX control (AxSHDocVw) and its HTML document
' (mshtml), which are COM and can't be had here; only the members the forms call. It fetches each
' page itself (http through System.Net, so the proxy setting applies; anything else is a local file
' path), loads the page's frames too, shows the page's text and raises the control's events.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Threading
Imports mshtml

Namespace AxSHDocVw

    Public Class DWebBrowserEvents2_BeforeNavigate2Event
        Public uRL As Object
        Public Sub New(ByVal uRL As Object)
            Me.uRL = uRL
        End Sub
    End Class

    Public Class DWebBrowserEvents2_NavigateComplete2Event
        Public uRL As Object
        Public Sub New(ByVal uRL As Object)
            Me.uRL = uRL
        End Sub
    End Class

    Public Class AxWebBrowser
        Inherits System.Windows.Forms.TextBox
        Implements ISupportInitialize

        Public Event BeforeNavigate2(ByVal sender As Object, ByVal e As DWebBrowserEvents2_BeforeNavigate2Event)
        Public Event NavigateComplete2(ByVal sender As Object, ByVal e As DWebBrowserEvents2_NavigateComplete2Event)

        Private _busy As Boolean
        Private _navigation As Integer
        Private _document As HTMLDocument

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
        End Sub

        Public Property OcxState() As System.Windows.Forms.AxHost.State

        ' True from a Navigate until the loaded page's NavigateComplete2 handlers have run.
        Public ReadOnly Property Busy() As Boolean
            Get
                Return _busy
            End Get
        End Property

        Public ReadOnly Property Document() As Object
            Get
                Return _document
            End Get
        End Property

        ' Raises BeforeNavigate2, then loads on a worker thread and completes on the caller's
        ' thread. As in a browser, a new navigation drops the one still loading.
        Public Sub Navigate(ByVal URL As String)
            RaiseEvent BeforeNavigate2(Me, New DWebBrowserEvents2_BeforeNavigate2Event(URL))
            _navigation += 1
            _busy = True
            Dim navigation As Integer = _navigation
            Dim context As SynchronizationContext = If(SynchronizationContext.Current, New SynchronizationContext())
            ThreadPool.QueueUserWorkItem(Sub(state) context.Post(Sub(page) Loaded(CType(page, HTMLDocument), navigation), HTMLDocument.Load(URL, True)))
        End Sub

        Public Sub Navigate2(ByVal URL As String)
            Navigate(URL)
        End Sub

        Private Sub Loaded(ByVal page As HTMLDocument, ByVal navigation As Integer)
            If navigation <> _navigation Then Return
            Try
                _document = page
                Text = Regex.Replace(WebUtility.HtmlDecode(Regex.Replace(page.outerHTML, "<[^>]*>", "")), "\s*\n\s*", vbCrLf).Trim()
                For Each frame As HTMLWindow2Class In page.frameWindows
                    RaiseEvent NavigateComplete2(Me, New DWebBrowserEvents2_NavigateComplete2Event(CType(frame.document, HTMLDocument).url))
                Next
                RaiseEvent NavigateComplete2(Me, New DWebBrowserEvents2_NavigateComplete2Event(page.url))
            Finally
                ' A handler may have started another navigation, which keeps the control busy.
                _busy = navigation <> _navigation
            End Try
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace mshtml

    Public Interface IHTMLElement
        ReadOnly Property outerHTML() As String
    End Interface

    Public Interface IHTMLBodyElement
        Property scroll() As String
    End Interface

    Public Interface IHTMLFramesCollection2
        ReadOnly Property length() As Integer
        Function item(ByVal pvarIndex As Object) As Object
    End Interface

    Public Class HTMLWindow2Class
        Private ReadOnly _document As HTMLDocument

        Friend Sub New(ByVal document As HTMLDocument)
            _document = document
        End Sub

        Public ReadOnly Property document() As Object
            Get
                Return _document
            End Get
        End Property
    End Class

    ' A loaded page. Its text is the document element's outerHTML, and it serves as its own
    ' document element, body and frames collection.
    Public Class HTMLDocument
        Implements IHTMLElement, IHTMLBodyElement, IHTMLFramesCollection2

        Private ReadOnly _url As String
        Private ReadOnly _html As String
        Friend ReadOnly frameWindows As New List(Of HTMLWindow2Class)

        Private Sub New(ByVal url As String, ByVal html As String)
            _url = url
            _html = html
        End Sub

        ' Reads the page at url; a load that fails gives a page holding the error text.
        Friend Shared Function Load(ByVal url As String, ByVal withFrames As Boolean) As HTMLDocument
            Dim html As String
            Dim address As Uri = Nothing
            Dim isHttp As Boolean = Uri.TryCreate(url, UriKind.Absolute, address) AndAlso address.Scheme.StartsWith("http")
            Try
                If isHttp Then
                    Using client As New WebClient()
                        client.Encoding = System.Text.Encoding.UTF8
                        html = client.DownloadString(address)
                    End Using
                Else
                    html = File.ReadAllText(url)
                End If
            Catch ex As Exception
                html = ex.Message
            End Try
            Dim page As New HTMLDocument(url, html)
            If withFrames Then
                For Each frame As Match In Regex.Matches(html, "<i?frame\b[^>]*?\bsrc\s*=\s*[""']?([^""'\s>]+)", RegexOptions.IgnoreCase)
                    Dim src As String = frame.Groups(1).Value
                    src = If(isHttp, New Uri(address, src).AbsoluteUri, Path.Combine(Path.GetDirectoryName(url), src))
                    page.frameWindows.Add(New HTMLWindow2Class(Load(src, False)))
                Next
            End If
            Return page
        End Function

        Public ReadOnly Property url() As String
            Get
                Return _url
            End Get
        End Property

        Public ReadOnly Property documentElement() As IHTMLElement
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property body() As Object
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property frames() As Object
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property title() As String
            Get
                Return Regex.Match(_html, "<title>(.*?)</title>", RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value.Trim()
            End Get
        End Property

        Public ReadOnly Property outerHTML() As String Implements IHTMLElement.outerHTML
            Get
                Return _html
            End Get
        End Property

        Public Property scroll() As String Implements IHTMLBodyElement.scroll

        Public ReadOnly Property length() As Integer Implements IHTMLFramesCollection2.length
            Get
                Return frameWindows.Count
            End Get
        End Property

        Public Function item(ByVal pvarIndex As Object) As Object Implements IHTMLFramesCollection2.item
            Return frameWindows(CInt(pvarIndex))
        End Function
    End Class

End Namespace
