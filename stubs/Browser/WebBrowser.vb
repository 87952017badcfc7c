' Stand-in for the Windows Forms WebBrowser control (Internet Explorer), which does not load pages
' under Mono. It fetches each page over HTTP (a GET, or a POST of the bytes given) and parses it with
' HtmlAgilityPack. The hosts jra.jp and www.ipat.jra.go.jp are sent to the address in the
' environment variable JRA_SITE (e.g. http://127.0.0.1:8080), where the JRA site stand-in of
' stubs/JraSite serves (IPAT's pages under /ipat/); the programs keep their URLs.

Public Enum WebBrowserReadyState
    Uninitialized
    Loading
    Loaded
    Interactive
    Complete
End Enum

Public Class WebBrowser
    Inherits Control

    Public ReadOnly Property ReadyState As WebBrowserReadyState
    ''' <summary>True while a navigation is under way.</summary>
    Public ReadOnly Property IsBusy As Boolean
        Get
            Return ReadyState <> WebBrowserReadyState.Complete
        End Get
    End Property
    ''' <summary>
    ''' A new document for each navigation, as IE makes: a reference taken before a navigation
    ''' keeps showing the page it was taken from.
    ''' </summary>
    Public ReadOnly Property Document As HtmlDocument

    ''' <summary>
    ''' Loads the page before it returns, so ReadyState is Complete when the caller polls. A page
    ''' that cannot be had shows IE's error text.
    ''' </summary>
    Public Sub Navigate(ByVal urlString As String, ByVal targetFrameName As String, ByVal postData As Byte(), ByVal additionalHeaders As String)
        _ReadyState = WebBrowserReadyState.Loading
        Dim url As New Uri(urlString)
        Dim site As String = Environment.GetEnvironmentVariable("JRA_SITE")
        If site <> "" AndAlso (url.Host = "jra.jp" OrElse url.Host = "www.ipat.jra.go.jp") Then url = New Uri(New Uri(site), If(url.Host = "jra.jp", "", "/ipat") & url.PathAndQuery)
        Dim html As String
        Try
            Using web As New Net.WebClient
                For Each h As String In Split(additionalHeaders, vbCrLf)
                    If h <> "" Then web.Headers.Add(h)
                Next
                If postData Is Nothing OrElse postData.Length = 0 Then
                    html = System.Text.Encoding.UTF8.GetString(web.DownloadData(url))
                Else
                    html = System.Text.Encoding.UTF8.GetString(web.UploadData(url, postData))
                End If
            End Using
        Catch ex As Net.WebException
            html = "<html><body>ページを表示できません</body></html>"
        End Try
        _Document = New HtmlDocument
        _Document.Load(html)
        _ReadyState = WebBrowserReadyState.Complete
    End Sub
End Class

Public Class HtmlDocument
    Private Page As HtmlAgilityPack.HtmlDocument
    Private AllItems As HtmlElementCollection

    Friend Sub Load(ByVal html As String)
        Page = New HtmlAgilityPack.HtmlDocument
        Page.LoadHtml(html)
        AllItems = Nothing
    End Sub

    Public ReadOnly Property Body As HtmlElement
        Get
            Return New HtmlElement(Page.DocumentNode.SelectSingleNode("//body"))
        End Get
    End Property

    ''' <summary>Every element in document order; kept until the next page, as callers index it in loops.</summary>
    Public ReadOnly Property All As HtmlElementCollection
        Get
            If AllItems Is Nothing Then AllItems = New HtmlElementCollection(Page.DocumentNode.Descendants())
            Return AllItems
        End Get
    End Property

    Public Function GetElementsByTagName(ByVal tagName As String) As HtmlElementCollection
        Return New HtmlElementCollection(Page.DocumentNode.Descendants(LCase(tagName)))
    End Function
End Class

Public Class HtmlElementCollection
    Private ReadOnly Items As New List(Of HtmlElement)

    Friend Sub New(ByVal nodes As IEnumerable(Of HtmlNode))
        For Each n As HtmlNode In nodes
            If n.NodeType = HtmlNodeType.Element Then Items.Add(New HtmlElement(n))
        Next
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As HtmlElement
        Get
            Return Items(index)
        End Get
    End Property
End Class

Public Class HtmlElement
    Friend ReadOnly Node As HtmlNode

    Friend Sub New(ByVal n As HtmlNode)
        Node = n
    End Sub

    ''' <summary>Upper case, as IE gives it.</summary>
    Public ReadOnly Property TagName As String
        Get
            Return UCase(Node.Name)
        End Get
    End Property

    Public ReadOnly Property Id As String
        Get
            Return Node.GetAttributeValue("id", "")
        End Get
    End Property

    ''' <summary>IE's property names: "className" gives the class attribute; a missing one gives "".</summary>
    Public Function GetAttribute(ByVal attributeName As String) As String
        If LCase(attributeName) = "classname" Then attributeName = "class"
        Return Node.GetAttributeValue(LCase(attributeName), "")
    End Function

    Public ReadOnly Property InnerHtml As String
        Get
            Return Node.InnerHtml
        End Get
    End Property

    Public ReadOnly Property OuterHtml As String
        Get
            Return Node.OuterHtml
        End Get
    End Property

    ''' <summary>The text as IE renders it: white space runs become one space and each br a CRLF.</summary>
    Public ReadOnly Property InnerText As String
        Get
            Dim s As New System.Text.StringBuilder
            For Each n As HtmlNode In Node.Descendants()
                If n.Name = "br" Then s.Append(vbCrLf)
                If n.NodeType = HtmlNodeType.Text Then s.Append(System.Text.RegularExpressions.Regex.Replace(HtmlEntity.DeEntitize(n.InnerText), "\s+", " "))
            Next
            Return s.ToString
        End Get
    End Property

    Public ReadOnly Property OuterText As String
        Get
            Return InnerText
        End Get
    End Property

    Public ReadOnly Property All As HtmlElementCollection
        Get
            Return New HtmlElementCollection(Node.Descendants())
        End Get
    End Property

    Public Function GetElementsByTagName(ByVal tagName As String) As HtmlElementCollection
        Return New HtmlElementCollection(Node.Descendants(LCase(tagName)))
    End Function
End Class
