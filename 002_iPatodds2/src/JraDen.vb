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
        Dim Keys As New List(Of String), Lines As New List(Of String), Den As New List(Of String)
        Dim H As String

        ログイン.HtmPost("http://jra.jp/", "")
        ログイン.HtmPost(Url, "cname=pw01dli00/F3")
        With frmIE.WebBrowser1.Document.GetElementsByTagName("li")
            For i As Integer = 0 To .Count - 1
                H = .Item(i).InnerHtml
                If InStr(.Item(i).InnerText, "回") <> 0 And InStr(.Item(i).InnerText, "日") <> 0 And InStr(H, Pre) <> 0 Then
                    H = Mid(H, InStr(H, Pre) + Len(Pre))
                    Keys.Add(Left(H, InStr(H, "')") - 1))
                End If
            Next
        End With

        For m As Integer = 1 To Keys.Count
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
            Dim Lbl As String = m.ToString("00") & ",{0}," & Baba & "," & Val(Kai).ToString("00") & "回," & Val(Mid(Kai, InStr(Kai, Baba) + 2)).ToString("00") & "日," &
                Day.ToString("yyyy/MM/dd") & ",{1}," & Today.ToString("yyyyMMdd") & "," & Mid(Dt, InStr(Dt, "（") + 1, 1)
            Dim Th As HtmlElementCollection = Doc.GetElementsByTagName("th")
            Dim Nm As List(Of HtmlElement) = Cells("race_name")
            Dim Tm As List(Of String) = Texts("time"), Dist As List(Of String) = Texts("dist"), Course As List(Of String) = Texts("course")
            Dim Num As List(Of String) = Texts("num"), Henko As List(Of String) = Texts("henko")
            For i As Integer = 0 To Th.Count - 1
                H = Th(i).InnerHtml
                Dim R As Integer = Val(Mid(H, InStr(H, "btn_race_num") + 12))
                H = Mid(H, InStr(H, Pre) + Len(Pre))
                H = Left(H, InStr(H, "')") - 1)
                Dim L As String = String.Format(Lbl, R.ToString("00"), Tm(i))
                If KeyCheck(R) Then
                    Dim T() As String = Split(Nm(i).InnerText, vbCrLf)
                    Lines.Add(L & "," & Trim(T(T.Length - 1)) & "," & Trim(T(0)) & "," & GradeIcon(Nm(i)) & "," & Course(i) & "," &
                        Replace(Replace(Dist(i), "メートル", ""), ",", "") & "," & Val(Num(i)) & "," & Henko(i) & "," & H)
                    Den.Add(H)
                Else
                    Lines.Add(L & ",,,,,,,,")
                    Append(".den", StrFont(Baba, 4) & R.ToString("00") & Space(2) & Val(Kai).ToString("00") & Val(Mid(Kai, InStr(Kai, Baba) + 2)).ToString("00") &
                        Day.ToString("yyyyMMdd") & Replace(Tm(i), ":", ""), 1948, False)
                End If
            Next
        Next

        If Lines.Count > 0 Then IO.File.WriteAllText(AppPath() & "JraDen2.txt", String.Join(vbCrLf, Lines) & vbCrLf, System.Text.Encoding.Default)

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
        Dim Wak As List(Of String) = Texts("waku"), No As List(Of String) = Texts("umaban"), Horse As List(Of String) = Texts("horse")
        Dim Age As List(Of String) = Texts("age"), Weight As List(Of String) = Texts("weight"), Jockey As List(Of String) = Texts("jockey")
        Dim Carried As List(Of String) = Texts("carried"), Trainer As List(Of String) = Texts("trainer")
        For i As Integer = 0 To No.Count - 1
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
