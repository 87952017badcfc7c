Option Compare Text

''' <summary>
''' Reads the week's entries (出馬表) from the site in frmIE's browser: each meeting's race list
''' gives JraDen2.txt, each open race's entries page its .den file.
''' </summary>
Module JraDen

    ''' <summary>
    ''' Overwrites JraDen2.txt with one line per race, meetings in page order, so the last line has
    ''' the highest meeting number. Races that the licence gate closes keep only their meeting, date
    ''' and start fields, in JraDen2.txt and in a .den heading, and their entries are not read.
    ''' Index is not read.
    ''' </summary>
    Public Sub GET_DEN_JRA(ByVal Index As Integer)
        Dim Url As String = "http://jra.jp/JRADB/accessD.html"
        Dim Pre As String = "return doAction('/JRADB/accessD.html','"
        Dim Keys(-1), Den(-1), Lines As String
        Dim H As String

        ログイン.HtmPost("http://jra.jp/", "")
        ログイン.HtmPost(Url, "cname=pw01dli00/F3")
        With frmIE.WebBrowser1.Document.GetElementsByTagName("li")
            For i As Integer = 0 To .Count - 1
                H = .Item(i).InnerHtml
                If InStr(.Item(i).InnerText, "回") <> 0 And InStr(.Item(i).InnerText, "日") <> 0 And InStr(H, Pre) <> 0 Then
                    H = Mid(H, InStr(H, Pre) + Len(Pre))
                    ReDim Preserve Keys(Keys.Length)
                    Keys(Keys.Length - 1) = Left(H, InStr(H, "')") - 1)
                End If
            Next
        End With

        For m As Integer = 1 To Keys.Length
            ログイン.HtmPost(Url, "cname=" & Keys(m - 1))
            frmMain.ToolStripStatusLabel5.Text = "出馬表 " & m
            Dim Doc As HtmlDocument = frmIE.WebBrowser1.Document
            Dim Kai As String = ""
            With Doc.GetElementsByTagName("li")
                For i As Integer = 0 To .Count - 1
                    If .Item(i).GetAttribute("className") = "current" Then Kai = Trim(.Item(i).InnerText)
                Next
            End With
            Dim Baba As String = BabaName(Kai)
            Dim Dt As String = Trim(Doc.GetElementsByTagName("h2")(0).InnerText)
            Dim Day As Date = CDate(Left(Dt, InStr(Dt, "日")))
            Dim Lbl As String = "," & Baba & "," & Val(Kai).ToString("00") & "回," & Val(Mid(Kai, InStr(Kai, Baba) + 2)).ToString("00") & "日," &
                Day.ToString("yyyy/MM/dd") & ","
            Dim Week As String = "," & Today.ToString("yyyyMMdd") & "," & Mid(Dt, InStr(Dt, "（") + 1, 1)
            Dim Th As HtmlElementCollection = Doc.GetElementsByTagName("th")
            Dim Nm() As HtmlElement = Cells("race_name")
            Dim Tm() As String = Texts("time"), Dist() As String = Texts("dist"), Course() As String = Texts("course")
            Dim Num() As String = Texts("num"), Henko() As String = Texts("henko")
            For i As Integer = 0 To Th.Count - 1
                H = Th(i).InnerHtml
                Dim R As Integer = Val(Mid(H, InStr(H, "btn_race_num") + 12))
                H = Mid(H, InStr(H, Pre) + Len(Pre))
                H = Left(H, InStr(H, "')") - 1)
                Dim L As String = m.ToString("00") & "," & R.ToString("00") & Lbl & Tm(i) & Week
                If KeyCheck(R) Then
                    Dim T() As String = Split(Nm(i).InnerText, vbCrLf)
                    Lines &= L & "," & Trim(T(T.Length - 1)) & "," & Trim(T(0)) & "," & GradeIcon(Nm(i)) & "," & Course(i) & "," &
                        Replace(Replace(Dist(i), "メートル", ""), ",", "") & "," & Val(Num(i)) & "," & Henko(i) & "," & H & vbCrLf
                    ReDim Preserve Den(Den.Length)
                    Den(Den.Length - 1) = H
                Else
                    Lines &= L & ",,,,,,,," & vbCrLf
                    Append(".den", StrFont(Baba, 4) & R.ToString("00") & Space(2) & Val(Kai).ToString("00") & Val(Mid(Kai, InStr(Kai, Baba) + 2)).ToString("00") &
                        Day.ToString("yyyyMMdd") & Replace(Tm(i), ":", ""), 1948, False)
                End If
            Next
        Next

        If Lines <> "" Then IO.File.WriteAllText(AppPath() & "JraDen2.txt", Lines, System.Text.Encoding.Default)

        For Each K As String In Den
            ログイン.HtmPost(Url, "cname=" & K)
            DEN_INFO()
        Next
        frmMain.ToolStripStatusLabel5.Text = ""
    End Sub

    ''' <summary>
    ''' The race's .den from its entries page: heading, then 18 runner slots of 101 bytes (starts
    ''' "1" or scratched "0", bracket, number, name, sex/age, weight, change, jockey, carried, trainer).
    ''' </summary>
    Private Sub DEN_INFO()
        Dim Line As String = MidB(Head(Nothing), 1, 130)
        Dim Wak() As String = Texts("waku"), No() As String = Texts("umaban"), Horse() As String = Texts("horse")
        Dim Age() As String = Texts("age"), Weight() As String = Texts("weight"), Jockey() As String = Texts("jockey")
        Dim Carried() As String = Texts("carried"), Trainer() As String = Texts("trainer")
        For i As Integer = 0 To No.Length - 1
            ' "480(+2)": 480 and "+  2"; a scratched runner's cell reads 取消.
            Dim W As String = Weight(i), P As Integer = InStr(Weight(i), "(")
            Dim C As String = If(P = 0, "", Mid(W, P + 1, Len(W) - P - 1))
            Line &= If(P = 0, "0", "1") & StrFont(Wak(i), 1) & Val(No(i)).ToString("00") & StrFont(Horse(i), 30) & StrFont(Age(i), 6) &
                If(P = 0, Space(7), StrMoji(Left(W, P - 1), 3) & If(Val(C) = 0, StrMoji(C, 4), Left(C, 1) & StrMoji(Mid(C, 2), 3))) &
                StrFont(Jockey(i), 20) & StrFont(Carried(i), 4) & StrFont(Trainer(i), 30)
        Next
        Append(".den", Line, 1948, False)
    End Sub

End Module
