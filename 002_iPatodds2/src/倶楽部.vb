' Drives a visible Internet Explorer window through the IPAT login pages. Each login routine
' creates the browser into the shared ie and moves from page to page with HtmPost. After every
' call it reads ie.Document again, because each navigation replaces the page. HtmPost and HtmPage
' only use ie, so they work only while a login routine holds it. Credentials come from inf.PatNum
' entries 0 to 3. Hidden form values such as uh and g are copied from each page into the next POST
' body.
Option Compare Text
Imports MSHTML '旧仕様
Imports System.Text
Module 倶楽部

    ''' <summary>
    ''' Set when a login routine starts and cleared when it ends; HtmPost and HtmPage read it and
    ''' never create it.
    ''' </summary>
    Private ie As SHDocVw.InternetExplorer

    '新仕様
    Private Sub ie_Start()
        ' Creates a browser from its COM CLSID, shows it, then quits and releases it at once, so
        ' no window is left open and the shared ie is not touched.
        Dim ieWork As SHDocVw.InternetExplorer

        Dim t As New Guid("0002DF01-0000-0000-C000-000000000046")
        ieWork = Activator.CreateInstance(Runtime.InteropServices.Marshal.GetTypeFromCLSID(t))
        ieWork.Visible = True
        If Not ieWork Is Nothing Then
            ieWork.Quit()
        End If
        Runtime.InteropServices.Marshal.ReleaseComObject(ieWork)
        ieWork = Nothing
        DoEvents()
    End Sub

    '新仕様
    Public Sub IPAT_LOGIN_IE()

        Dim Doc As MSHTML.HTMLDocument
        Dim htmStr, postData, strURL As String
        Dim h1 As MSHTML.IHTMLElement
        Dim inetid, uh, g, u, i, p, r As MSHTML.IHTMLElement
        Dim nm, zj As MSHTML.IHTMLElement
        Dim Form1, Form2, Form3 As MSHTML.IHTMLFormElement

        '投票用
        ' A new browser is created for every login and released at the end of this routine, so
        ' HtmPost only works while this routine runs.
        ie = CreateObject("InternetExplorer.Application")
        ie.Visible = True

        postData = ""
        strURL = "http://www.ipat.jra.go.jp/"
        Call HtmPost(strURL, "")

        ' LocationName is the title of the page that just loaded, shown in the status bar.
        frmMain.ToolStripStatusLabel3.Text = ie.LocationName

        Doc = ie.Document
        htmStr = Doc.documentElement.outerHTML
        ' Goes on only if the first page has at least one INPUT and one h1; otherwise nothing is
        ' posted and the routine just clears ie.
        If Not (Doc.getElementsByTagName("INPUT").length = 0 _
                 Or Doc.getElementsByTagName("h1").length = 0) Then
            h1 = Doc.getElementsByTagName("h1").item(0)
            ' The first h1 identifies the page: the login heading starts the first step, which
            ' sends only inetid with the page's own uh and g.
            If h1.innerText = "ログイン" Then

                '==ログイン==
                Form1 = Doc.forms.item("FORM1")
                inetid = Form1.item("inetid")
                uh = Form1.item("uh")
                g = Form1.item("g")
                ' The value is written into the page element and read back into the body, so the
                ' body carries inf.PatNum(0).
                inetid.setAttribute("value", inf.PatNum(0))
                strURL = "https://www.ipat.jra.go.jp/pw_080_i.cgi"
                ' The body is key=value pairs joined by &; values are not URL-escaped, so they are
                ' sent exactly as they stand.
                postData = "inetid=" + inetid.getAttribute("value", 0).ToString + "&uh=" + uh.getAttribute("value", 0).ToString + "&g=" + g.getAttribute("value", 0).ToString
                Call HtmPost(strURL, postData)
                Doc = ie.Document
            End If
            htmStr = UCase(Doc.body.outerHTML)
            ' The second step runs only when all three labels appear in the body; if any one is
            ' missing, it is skipped.
            If Not (InStr(htmStr, "加入者番号") = 0 Or InStr(htmStr, "暗証番号") = 0 Or InStr(htmStr, "P-ARS番号") = 0) Then
                '==INETIDログイン2==
                Form1 = Doc.forms.item("FORM1")
                Form2 = Doc.forms.item("FORM2")
                Form3 = Doc.forms.item("FORM3")
                inetid = Form3.item("inetid")
                uh = Form3.item("uh")
                g = Form3.item("g")
                i = Form1.item("i")
                p = Form2.item("p")
                r = Form3.item("r")
                ' The page fields are filled, but the body below is built from inf.PatNum
                ' directly. Example: with PatNum(1)="1234", (2)="5678", (3)="9012", u is
                ' "123456789012", i is "1234" and p is "5678"; r travels only inside u.
                i.setAttribute("value", inf.PatNum(1))
                p.setAttribute("value", inf.PatNum(2))
                r.setAttribute("value", inf.PatNum(3))
                strURL = "https://www.ipat.jra.go.jp/pw_020_i.cgi"
                postData = "uh=" + uh.getAttribute("value", 0).ToString + "&inetid=" + inetid.getAttribute("value", 0).ToString + "&g=" + g.getAttribute("value", 0).ToString _
                    + "&u=" + inf.PatNum(1) + inf.PatNum(2) + inf.PatNum(3) + "&i=" + inf.PatNum(1) + "&p=" + inf.PatNum(2)
                Call HtmPost(strURL, postData)
                Doc = ie.Document
            End If


            '==ログイン2==
            h1 = Doc.getElementsByTagName("h1").item(0)
            ' The heading text contains a full-width space and is compared under Option Compare
            ' Text.
            If h1.innerText = "IPAT　お知らせ" Then
                Form1 = Doc.forms.item("FORM1")
                inetid = Form1.item("inetid")
                uh = Form1.item("uh")
                g = Form1.item("g")
                u = Form1.item("u")
                nm = Form1.item("nm")
                zj = Form1.item("zj")
                ' The notice page's hidden fields, including u, nm and zj, are posted back
                ' unchanged to move past it.
                postData = "uh=" + uh.getAttribute("value", 0).ToString + "&inetid=" + inetid.getAttribute("value", 0).ToString + "&g=" + g.getAttribute("value", 0).ToString _
                    + "&u=" + u.getAttribute("value", 0).ToString + "&nm=" + nm.getAttribute("value", 0).ToString + "&zj=" + zj.getAttribute("value", 0).ToString
                strURL = "https://www.ipat.jra.go.jp/pw_020_i.cgi"

                Call HtmPost(strURL, postData)
            End If
        End If

        ' ie is set to Nothing, so any later use of it fails at once.
        ie = Nothing
        ' Forces a collection so the COM wrapper that ie held can be finalised.
        GC.Collect()
    End Sub

    '旧仕様
    Public Sub IPAT_LOGIN_OLD()

        ' Starts like IPAT_LOGIN_IE. It differs at the second step, and at the end it releases Doc
        ' and ie explicitly.
        Dim Doc As MSHTML.HTMLDocument
        Dim htmStr, postData, strURL As String
        Dim h1 As MSHTML.IHTMLElement
        Dim inetid, uh, g, u, i, p, r As MSHTML.IHTMLElement
        Dim nm, zj As MSHTML.IHTMLElement
        Dim Form1, Form2, Form3 As MSHTML.IHTMLFormElement

        '投票用
        ie = CreateObject("InternetExplorer.Application")
        ie.Visible = True

        postData = ""
        strURL = "http://www.ipat.jra.go.jp/"
        Call HtmPost(strURL, "")

        frmMain.ToolStripStatusLabel3.Text = ie.LocationName

        Doc = ie.Document
        htmStr = Doc.documentElement.outerHTML
        If Not (Doc.getElementsByTagName("INPUT").length = 0 _
                 Or Doc.getElementsByTagName("h1").length = 0) Then
            h1 = Doc.getElementsByTagName("h1").item(0)
            If h1.innerText = "ログイン" Then

                '==ログイン==
                Form1 = Doc.forms.item("FORM1")
                inetid = Form1.item("inetid")
                uh = Form1.item("uh")
                g = Form1.item("g")
                inetid.setAttribute("value", inf.PatNum(0))
                strURL = "https://www.ipat.jra.go.jp/pw_080_i.cgi"
                postData = "inetid=" + inetid.getAttribute("value", 0).ToString + "&uh=" + uh.getAttribute("value", 0).ToString + "&g=" + g.getAttribute("value", 0).ToString
                Call HtmPost(strURL, postData)
                Doc = ie.Document
            End If
            htmStr = UCase(Doc.body.outerHTML)
            If Not (InStr(htmStr, "加入者番号") = 0 Or InStr(htmStr, "暗証番号") = 0 Or InStr(htmStr, "P-ARS番号") = 0) Then
                '==INETIDログイン2==
                Form1 = Doc.forms.item("FORM1")
                Form2 = Doc.forms.item("FORM2")
                Form3 = Doc.forms.item("FORM3")
                inetid = Form3.item("inetid")
                uh = Form3.item("uh")
                g = Form3.item("g")
                i = Form1.item("i")
                p = Form2.item("p")
                r = Form3.item("r")
                i.setAttribute("value", inf.PatNum(1))
                p.setAttribute("value", inf.PatNum(2))
                r.setAttribute("value", inf.PatNum(3))
                strURL = "https://www.ipat.jra.go.jp/pw_020_i.cgi"
                postData = "uh=" + uh.getAttribute("value", 0).ToString + "&inetid=" + inetid.getAttribute("value", 0).ToString + "&g=" + g.getAttribute("value", 0).ToString _
                    + "&u=" + inf.PatNum(1) + inf.PatNum(2) + inf.PatNum(3) + "&i=" + inf.PatNum(1) + "&p=" + inf.PatNum(2)

                ' This step does not post the body. Instead it runs the page's ToModernMenu script
                ' by navigating to a JavaScript: URL, and the empty POST makes HtmPost use a plain
                ' Navigate.
                Call HtmPost("JavaScript:ToModernMenu()", "")
                Doc = ie.Document
            End If

            '==ログイン2=
            h1 = Doc.getElementsByTagName("h1").item(0)
            If h1.innerText = "IPAT　お知らせ" Then
                Form1 = Doc.forms.item("FORM1")
                inetid = Form1.item("inetid")
                uh = Form1.item("uh")
                g = Form1.item("g")
                u = Form1.item("u")
                nm = Form1.item("nm")
                zj = Form1.item("zj")
                postData = "uh=" + uh.getAttribute("value", 0).ToString + "&inetid=" + inetid.getAttribute("value", 0).ToString + "&g=" + g.getAttribute("value", 0).ToString _
                    + "&u=" + u.getAttribute("value", 0).ToString + "&nm=" + nm.getAttribute("value", 0).ToString + "&zj=" + zj.getAttribute("value", 0).ToString
                strURL = "https://www.ipat.jra.go.jp/pw_020_i.cgi"
            End If
        End If
        ' Releases the wrappers for the last page and for the browser; neither may be used
        ' afterwards.
        System.Runtime.InteropServices.Marshal.ReleaseComObject(Doc)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(ie)
        ie = Nothing
        GC.Collect()
    End Sub

    'POST送信用　ex) Call HtmPost(strURL, "")
    Private Function HtmPost(ByVal URL As String, _
            ByVal POST As String) As Boolean
        '******************************************************************************
        '　機能　：　InternetExplorerに対して要求を発行し取得完了を待つ
        '******************************************************************************
        Dim headers As Object = "Content-Type: application/x-www-form-urlencoded" + Chr(13) + Chr(10) 'POSTデータのタイプ
        ' The body is encoded as EUC-JP bytes and passed as Navigate's PostData. The header
        ' declares those bytes as form-encoded.
        Dim encode As Encoding = System.Text.Encoding.GetEncoding("euc-jp")
        Dim postBytes As Object = encode.GetBytes(POST) 'POSTデータの送信データ
        Dim targetFrameName As Object = "" 'ターゲットフレーム名
        Dim resultFlg As Boolean = False 'complete待ち結果
        HtmPost = False '結果戻り値
        Dim endTime As DateTime
        ' Up to three tries, each one re-issuing the request and waiting up to one minute.
        ' TimeSpan.Parse reads "00:01" as hours:minutes, so the worst case is about three minutes
        ' before returning False.
        For retryCount As Integer = 1 To 3
            With ie
                endTime = DateTime.Now + System.TimeSpan.Parse("00:01")
                ' An empty POST string means a plain navigation; anything else is sent as a POST
                ' to the same frame.
                Select Case POST
                    Case ""
                        ' リクエストの発行
                        .Navigate(URL)
                    Case Else
                        ' HTTP POST時の追加パラメタをセットしてリクエストの発行
                        '　　引数１　URL
                        '　　引数２　フラグ（省略）
                        '　　引数３　ターゲットフレーム名
                        '　　引数４　POSTデータの送信データ
                        '　　引数５　ヘッダー（POSTデータのタイプ）
                        .Navigate(URL, , targetFrameName, postBytes, headers)
                End Select
                While Now < endTime
                    ' Pumps this thread's message queue while polling, so the form stays
                    ' responsive during the wait.
                    DoEvents()
                    ' Busy keeps the wait from ending on the previous page's complete state.
                    If Not .Busy And .ReadyState = SHDocVw.tagREADYSTATE.READYSTATE_COMPLETE Then
                        '取得完了の場合処理を抜ける
                        resultFlg = True
                        Exit While
                    End If
                End While
            End With
            ' The first try that reaches complete returns True without issuing the request again.
            If resultFlg Then
                HtmPost = True
                Exit For
            End If
        Next retryCount
    End Function

    'ページ切替用 ' Call HtmPage()
    Private Function HtmPage() As Boolean
        '******************************************************************************
        '　機能　：　InternetExplorerに対して取得完了を待つ
        '******************************************************************************
        Dim resultFlg As Boolean = False
        ' Waits up to one minute without navigating and without retrying. Unlike HtmPost, it tests
        ' only ReadyState and not Busy.
        Dim endTime As DateTime = DateTime.Now + System.TimeSpan.Parse("00:01")
        With ie
            While Now < endTime
                DoEvents()
                If .ReadyState = SHDocVw.tagREADYSTATE.READYSTATE_COMPLETE Then
                    '取得完了の場合処理を抜ける
                    resultFlg = True
                    Exit While
                End If
            End While
        End With
        HtmPage = resultFlg
    End Function

End Module
