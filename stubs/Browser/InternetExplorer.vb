' Plain stand-in for Internet Explorer driven over COM (SHDocVw and MSHTML), a host program that
' cannot run here: only the members iPatodds2 calls. CreateObject("InternetExplorer.Application")
' makes one. It shows no window; each page is fetched and parsed by the WebBrowser stand-in beside
' it, so JRA_SITE sends it to the site stand-in as well.

Namespace SHDocVw

    Public Enum tagREADYSTATE
        READYSTATE_COMPLETE = WebBrowserReadyState.Complete
    End Enum

    <Runtime.InteropServices.ProgId("InternetExplorer.Application")>
    Public Class InternetExplorer
        Private ReadOnly Browser As New WebBrowser

        Public Property Visible As Boolean

        Public ReadOnly Property ReadyState As tagREADYSTATE
            Get
                Return CType(Browser.ReadyState, tagREADYSTATE)
            End Get
        End Property

        Public ReadOnly Property Busy As Boolean
            Get
                Return Browser.IsBusy
            End Get
        End Property

        ''' <summary>A new document for each navigation, as the WebBrowser's: a reference taken before a navigation keeps the page it was taken from.</summary>
        Public ReadOnly Property Document As MSHTML.HTMLDocument

        ''' <summary>The page's title, empty for a page without one.</summary>
        Public ReadOnly Property LocationName As String
            Get
                Dim title As MSHTML.IHTMLElement = Document.getElementsByTagName("title").item(0)
                Return If(title Is Nothing, "", title.innerText)
            End Get
        End Property

        Public Sub Navigate(ByVal URL As String, Optional ByVal Flags As Object = Nothing, Optional ByVal TargetFrameName As Object = Nothing,
                            Optional ByVal PostData As Object = Nothing, Optional ByVal Headers As Object = Nothing)
            Browser.Navigate(URL, CStr(TargetFrameName), CType(PostData, Byte()), CStr(Headers))
            _Document = New MSHTML.HTMLDocument(Browser.Document)
        End Sub

        Public Sub Quit()
            Browser.Dispose()
        End Sub
    End Class

End Namespace

Namespace MSHTML

    Public Class HTMLDocument
        Private ReadOnly Page As Global.HtmlDocument

        Friend Sub New(ByVal p As Global.HtmlDocument)
            Page = p
        End Sub

        Public ReadOnly Property documentElement As IHTMLElement
            Get
                Return getElementsByTagName("html").item(0)
            End Get
        End Property

        Public ReadOnly Property body As IHTMLElement
            Get
                Return getElementsByTagName("body").item(0)
            End Get
        End Property

        Public ReadOnly Property forms As IHTMLElementCollection
            Get
                Return getElementsByTagName("form")
            End Get
        End Property

        Public Function getElementsByTagName(ByVal v As String) As IHTMLElementCollection
            Return New IHTMLElementCollection(Page.GetElementsByTagName(v))
        End Function
    End Class

    Public Class IHTMLElementCollection
        Private ReadOnly Items As Global.HtmlElementCollection

        Friend Sub New(ByVal c As Global.HtmlElementCollection)
            Items = c
        End Sub

        Public ReadOnly Property length As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>By index, or by name or id (Nothing when none has it).</summary>
        Public Function item(ByVal name As Object) As IHTMLElement
            For i As Integer = 0 To Items.Count - 1
                Dim e As Global.HtmlElement = Items(i)
                If If(TypeOf name Is String, e.GetAttribute("name") = CStr(name) OrElse e.Id = CStr(name), i = CInt(name)) Then
                    Return If(e.TagName = "FORM", New IHTMLFormElement(e.Node), New IHTMLElement(e.Node))
                End If
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>The WebBrowser stand-in's element, whose members keep IE's names; attributes can be set.</summary>
    Public Class IHTMLElement
        Inherits Global.HtmlElement

        Friend Sub New(ByVal n As HtmlNode)
            MyBase.New(n)
        End Sub

        Public Overloads Function getAttribute(ByVal strAttributeName As String, ByVal lFlags As Integer) As Object
            Return GetAttribute(strAttributeName)
        End Function

        Public Sub setAttribute(ByVal strAttributeName As String, ByVal AttributeValue As Object)
            Node.SetAttributeValue(LCase(strAttributeName), CStr(AttributeValue))
        End Sub
    End Class

    Public Class IHTMLFormElement
        Inherits IHTMLElement

        Friend Sub New(ByVal n As HtmlNode)
            MyBase.New(n)
        End Sub

        ''' <summary>The form's control of that name.</summary>
        Public Function item(ByVal name As Object) As IHTMLElement
            Return New IHTMLElementCollection(All).item(name)
        End Function
    End Class

End Namespace
