' Stand-in for Internet Explorer's WebBrowser ActiveX control, a renderer that is not rebuilt here.
' It shows a page as plain text, one label a line: tags are dropped, br, p, tr and headings break
' the line, a table cell is followed by a space, and each <a href> becomes a link. Navigate raises
' BeforeNavigate2 first, as the real control did, and loads only if that is not cancelled:
' about:blank is empty, and a file path or file:// URL is read through the .NET file APIs. A
' clicked link navigates to its href joined to the current page's folder with a backslash.
' Document gives a late-bound body with innerHTML and doScroll.

Public Class DWebBrowserEvents2_BeforeNavigate2Event
    Public uRL As Object
    Public cancel As Boolean

    Public Sub New(ByVal uRL As Object)
        Me.uRL = uRL
    End Sub
End Class

Public Class AxWebBrowser
    Inherits Panel
    Implements System.ComponentModel.ISupportInitialize

    Public Event BeforeNavigate2(ByVal sender As Object, ByVal e As DWebBrowserEvents2_BeforeNavigate2Event)

    Private pDocument As New HTMLDocument(Me)
    Private currentUrl As String = ""
    Private pOcxState As AxHost.State

    Public Sub New()
        BackColor = Color.White
        AutoScroll = True
    End Sub

    Public Property OcxState() As AxHost.State
        Get
            Return pOcxState
        End Get
        Set(ByVal value As AxHost.State)
            pOcxState = value
        End Set
    End Property

    Public ReadOnly Property Document() As Object
        Get
            Return pDocument
        End Get
    End Property

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
    End Sub

    Public Sub Navigate(ByVal url As String)
        Dim e As New DWebBrowserEvents2_BeforeNavigate2Event(url)
        RaiseEvent BeforeNavigate2(Me, e)
        If e.cancel Then Exit Sub
        currentUrl = url
        Dim path As String = url
        If path.StartsWith("file://") Then path = path.Substring(7)
        If IO.File.Exists(path) Then
            pDocument.body.innerHTML = IO.File.ReadAllText(path)
        Else
            pDocument.body.innerHTML = ""
        End If
    End Sub

    Private Sub Page_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
        Dim href As String = CStr(e.Link.LinkData)
        Dim folderEnd As Integer = currentUrl.LastIndexOfAny(New Char() {"\"c, "/"c})
        If href.IndexOf(":") < 0 And folderEnd >= 0 Then href = currentUrl.Substring(0, folderEnd) & "\" & href
        Navigate(href)
    End Sub

    ''' <summary>
    ''' Lays the page out as text with its links.
    ''' </summary>
    Friend Sub Render(ByVal html As String)
        Dim text As New Text.StringBuilder
        Dim linkStart As Integer = -1
        Dim href As String = ""
        Dim links As New List(Of LinkLabel.Link)
        html = Regex.Replace(html, "<(script|style)[^>]*>.*?</\1>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        For Each part As Match In Regex.Matches(html, "<(/?)(\w+)([^>]*)>|[^<]+")
            If Not part.Value.StartsWith("<") Then
                text.Append(Net.WebUtility.HtmlDecode(Regex.Replace(part.Value, "\s+", " ")))
                Continue For
            End If
            Dim tag As String = part.Groups(2).Value.ToLower
            If tag = "a" And part.Groups(1).Value = "" Then
                href = Regex.Match(part.Groups(3).Value, "href\s*=\s*['""]?([^'"" >]*)", RegexOptions.IgnoreCase).Groups(1).Value
                linkStart = text.Length
            ElseIf tag = "a" And linkStart >= 0 Then
                links.Add(New LinkLabel.Link(linkStart, text.Length - linkStart, href))
                linkStart = -1
            ElseIf tag = "br" Or tag = "p" Or tag = "tr" Or Regex.IsMatch(tag, "^h[1-6]$") Then
                text.Append(vbCrLf)
            ElseIf tag = "td" And part.Groups(1).Value = "/" Then
                text.Append(" ")
            End If
        Next
        ' One LinkLabel a line, since Mono's LinkLabel measures at most 32 pieces of text; the
        ' labels of the last page are disposed, which takes them off the control.
        While Controls.Count
            Controls(0).Dispose()
        End While
        Dim top As Integer = 4
        Dim lineStart As Integer = 0
        For Each line As String In text.ToString.Split(New String() {vbCrLf}, StringSplitOptions.None)
            Dim label As New LinkLabel
            label.AutoSize = True
            label.MaximumSize = New Size(Math.Max(Width - 24, 50), 0)
            label.Location = New Point(4, top)
            label.Text = line
            label.Links.Clear()
            For Each link As LinkLabel.Link In links
                If link.Start >= lineStart And link.Start < lineStart + line.Length Then
                    label.Links.Add(link.Start - lineStart, link.Length, link.LinkData)
                End If
            Next
            AddHandler label.LinkClicked, AddressOf Page_LinkClicked
            Controls.Add(label)
            top += label.Height
            lineStart += line.Length + vbCrLf.Length
        Next
    End Sub

    Friend Sub ScrollToEnd()
        If Controls.Count Then ScrollControlIntoView(Controls(Controls.Count - 1))
    End Sub
End Class

''' <summary>
''' The document the page is held in; callers reach its body by late binding.
''' </summary>
Public Class HTMLDocument
    Public body As HTMLBody

    Friend Sub New(ByVal browser As AxWebBrowser)
        body = New HTMLBody(browser)
    End Sub
End Class

Public Class HTMLBody
    Private browser As AxWebBrowser
    Private html As String = ""

    Friend Sub New(ByVal browser As AxWebBrowser)
        Me.browser = browser
    End Sub

    Public Property innerHTML() As String
        Get
            Return html
        End Get
        Set(ByVal value As String)
            html = value
            browser.Render(value)
        End Set
    End Property

    Public Sub doScroll()
        browser.ScrollToEnd()
    End Sub
End Class
