' Collects race results and odds for the race meetings JRA lists by driving the browser in frmIE
' and scraping each page it loads. GET_SEI_JRA posts through ログイン.HtmPost one step at a time and
' reads frmIE.WebBrowser1.Document after each post. It gathers one results-list key per meeting
' and calls SEI_INFO to fill that meeting's entry in the module-level JraDB array. Depending on
' Index it then hands each race's results page to getSei, has Odds_INFO walk each race's odds
' tabs, or does both. JraDB entries must be sized by Initialize before SEI_INFO writes to them,
' Odds_INFO reads the keys SEI_INFO stored, and the array is released at the end of every run.
' Option Compare Text makes the file's string = tests, InStr defaults and Select Case matches
' textual rather than binary.
Option Compare Text

Module JraSei

    ''' <summary>
    ''' Index 0 runs both the results pass and the odds pass, 1 only the results pass and 2 only the
    ''' odds pass; any other value only loads the meeting lists and may write the summary file. Each
    ''' meeting found is numbered from 1 (Kai), and that number indexes both tmp4 and JraDB.
    ''' </summary>
    Public Sub GET_SEI_JRA(ByVal Index As Integer)

        Dim HtmlID As String
        Dim HtmlCls As String
        Dim Select_flg As Boolean
        Dim htd As HtmlDocument
        Dim tmp As String = ""
        Dim tmp_p As String = ""
        Dim Url As String = "http://jra.jp/"
        Dim WB1H As String
        Dim Sp As String = ""
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim BabaNo As Integer = 0
        Dim Gn As Integer = 0
        Dim n As TimeSpan
        Dim Dt As DateTime
        Dim Kai As Integer = 0
        Dim G1 As getSei

        Dim tmp4() As String = Nothing
        Dim fromPos, toPos As Integer

        ' Taken before any page is loaded, so the elapsed time shown at the end covers the whole
        ' run.
        Dim StartTime As DateTime = Now

        ' The browser form is only shown, minimized, when the setting is on; the code below reads
        ' frmIE.WebBrowser1 either way.
        If (App設定.appSettings.WebBrowser = True) Then
            frmIE.Show()
            frmIE.Text = "ＪＲＡ"
            frmIE.WindowState = FormWindowState.Minimized
        End If

        受渡.DoEvents()
        ログイン.HtmPost("http://jra.jp/", "")

        ' Every HtmPost here is followed by a read of frmIE.WebBrowser1.Document, so the code
        ' relies on that call having loaded the response into this browser before it returns.
        WB1H = frmIE.WebBrowser1.Document.Body.OuterHtml

        ' When the top page lacks the fixed results-menu action, the first accessS key found in
        ' the page is posted instead; otherwise the Else branch posts the fixed key directly.
        If (InStr(WB1H, "doAction('/JRADB/accessS.html','pw01sli00/AF')", vbTextCompare) = 0) Then

            ' Splitting the serialized HTML on carriage returns gives roughly one element per
            ' line, and Exit For means only the first line carrying an accessS action is used.
            Dim Rec() As String = WB1H.Split(ControlChars.Cr)
            For i = Rec.GetLowerBound(0) To Rec.GetUpperBound(0)

                受渡.DoEvents()

                tmp = Rec(i).Trim
                If Trim(tmp) <> "" Then
                    If (InStr(tmp, "/JRADB/accessS.html','", CompareMethod.Text) <> 0) Then

                        ' fromPos is the first character after the key prefix. toPos is the first
                        ' "')" in the line, so the key is the text between them. With a prefix
                        ' ending at 30 and "')" at 41, Mid takes 11 characters.
                        fromPos = InStr(tmp, "/JRADB/accessS.html','", CompareMethod.Text) + Len("/JRADB/accessS.html','")
                        toPos = InStr(tmp, "')", CompareMethod.Text)

                        tmp_p = Mid(tmp, fromPos, toPos - fromPos)
                        ログイン.HtmPost("http://jra.jp/JRADB/accessS.html", "cname=" & tmp_p)
                        Exit For

                    End If

                End If

            Next

        Else

            ログイン.HtmPost("http://jra.jp/JRADB/accessS.html", "cname=pw01sli00/AF")

        End If

        ' Scans every element of the results menu in document order, nested ones included, and
        ' collects one accessS key per meeting link; tmp4(0) stays unused so keys line up with
        ' meeting numbers 1..Kai.
        With frmIE.WebBrowser1.Document

            ReDim tmp4(0)
            For i = 0 To .All.Count - 1

                受渡.DoEvents()
                tmp_p = Trim(.All(i).InnerText)
                tmp = Trim(.All(i).InnerHtml)

                ' Everything after either of these section headings is ignored, so only meeting
                ' links placed before them are collected.
                If tmp_p = "重賞レース結果" Or tmp_p = "過去のレース結果" Then
                    Exit For
                End If

                If .All(i).TagName.ToLower = "li" Then

                    ' A meeting link is recognized by its text holding both 回 and 日; that text is
                    ' also shown on the status bar while scanning.
                    If (InStr(tmp_p, "回", CompareMethod.Text) <> 0 And InStr(tmp_p, "日", CompareMethod.Text) <> 0) Then

                        frmMain.ToolStripStatusLabel5.Text = tmp_p

                        ' Kai counts only items whose HTML carries the accessS action, so a
                        ' matching label without one is shown but not stored.
                        If (InStr(tmp, "return doAction('/JRADB/accessS.html','", CompareMethod.Text)) <> 0 Then
                            Kai = Kai + 1

                            fromPos = InStr(tmp, "return doAction('/JRADB/accessS.html','", CompareMethod.Text) + Len("return doAction('/JRADB/accessS.html','")
                            toPos = InStr(tmp, "')", CompareMethod.Text)

                            HtmlID = Mid(tmp, fromPos, toPos - fromPos)

                            ' The array grows by one per key; after three meetings tmp4 has
                            ' indexes 0 to 3 with keys in 1 to 3.
                            ReDim Preserve tmp4(Kai)
                            tmp4(Kai) = HtmlID

                        End If

                    End If

                End If

            Next

        End With

        frmMain.ToolStripStatusLabel5.Text = "レース結果 馬場別を読込み。。。"

        ' Sized Kai+1 so entries match meeting numbers 1..Kai; entry 0 is never initialized or
        ' read. With Kai = 0 every loop below does nothing and no file is written.
        ReDim JraDB(Kai)

        htd = frmIE.WebBrowser1.Document
        HtmlID = "/JRADB/img/keiba/h_seiseki2.gif"
        HtmlCls = "レース結果(競馬メニュー)"

        tmp = ""
        For BabaNo = 1 To Kai

            ' Initialize must run before SEI_INFO, which writes into the per-race arrays without
            ' sizing them.
            JraDB(BabaNo).Initialize()

            WB1H = tmp4(BabaNo)
            Url = "http://jra.jp/JRADB/accessS.html"
            ログイン.HtmPost(Url, "cname=" & WB1H)
            htd = frmIE.WebBrowser1.Document

            WB1H = htd.Body.OuterHtml

            ' SEI_INFO only runs when the loaded page shows the race-list prompt; otherwise the
            ' entry keeps its empty arrays, its Tosu values count as 0 in the check below, and its
            ' 12 Label lines are written as blank lines.
            If (InStr(WB1H, "ご覧になりたいレースのレース結果ボタンをクリックしてください。", CompareMethod.Text) <> 0) Then

                Call SEI_INFO(BabaNo)

                If (Date.TryParse(JraDB(BabaNo).Date8, Dt)) Then

                    Dt = CDate(JraDB(BabaNo).Date8)

                    Sp = App設定.OdzPath & Dt.ToString("yyyy") & "\" & Dt.ToString("yyyyMMdd") & "\"

                    If (System.IO.Directory.Exists(Sp) = False) Then
                    End If

                End If

            End If

        Next

        If Index = 7 Then
        End If

        ' Results pass: for each meeting and each race 1 to 12 that オープン.KeyCheck allows and that
        ' has a stored results key, the key is posted and a new getSei runs GET_SEI with that page
        ' loaded.
        If Index = 0 Or Index = 1 Then

            Url = "http://jra.jp/JRADB/accessS.html"
            For BabaNo = 1 To Kai
                frmMain.ToolStripStatusLabel5.Text = JraDB(BabaNo).Baba & " " & JraDB(BabaNo).Kaiji & " " & JraDB(BabaNo).Nichi
                For j = 1 To 12
                    If (オープン.KeyCheck(j) = True) Then
                        If (JraDB(BabaNo).PostSei(j) <> "") Then
                            ログイン.HtmPost(Url, "cname=" & JraDB(BabaNo).PostSei(j))
                            frmMain.ToolStripStatusLabel5.Text = JraDB(BabaNo).Baba & " " & JraDB(BabaNo).Kaiji & " " & JraDB(BabaNo).Nichi
                            G1 = New getSei
                            G1.GET_SEI()
                            G1 = Nothing
                        End If
                    End If
                Next
            Next
        End If

        ' The odds pass runs after the results pass when both are chosen, using the odds keys
        ' SEI_INFO stored in PostOdz.
        If Index = 0 Or Index = 2 Then
            Call Odds_INFO(Kai)
        End If

        n = Now - StartTime

        ' The backslashes make 分 and 秒 literal, so a run of 125 seconds shows as 02分05秒; only the
        ' minutes and seconds parts of the span are printed.
        frmMain.ToolStripStatusLabel5.Text = "取得時間　" & n.ToString("mm\分ss\秒")

        ' The summary file is written only if at least one race at any meeting has a nonzero
        ' runner count; Val reads the leading number, so a stored 16頭 counts as 16. Exit For
        ' leaves only the inner loop, but the flag stays set.
        Select_flg = False
        For BabaNo = 1 To Kai

            For Gn = 1 To 12

                If Val(JraDB(BabaNo).Tosu(Gn)) <> 0 Then
                    Select_flg = True
                    Exit For
                End If

            Next

        Next

        If Select_flg = True Then
            ' Overwrites JraSei2.txt in the application folder using the system default encoding,
            ' writing 12 Label lines per meeting in meeting order, then race order.
            Dim objWriter As New System.IO.StreamWriter(AppPath() & "JraSei2.txt", False, System.Text.Encoding.Default)
            For BabaNo = 1 To Kai
                For Gn = 1 To 12
                    objWriter.WriteLine(JraDB(BabaNo).Label(Gn))
                Next
            Next
            objWriter.Close()
            objWriter.Dispose()
        End If

        ' JraDB is dropped after each run, so SEI_INFO and Odds_INFO only have data to work on
        ' while GET_SEI_JRA is running.
        JraDB = Nothing
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Module-level store shared by GET_SEI_JRA, SEI_INFO and Odds_INFO: one entry per meeting,
    ''' indexed from 1.
    ''' </summary>
    Private JraDB() As RACE_INFO
    ''' <summary>
    ''' One meeting's fields plus per-race arrays indexed by race number 1 to 12. Label is the
    ''' comma-joined line written to the summary file; PostSei and PostOdz are the keys posted for
    ''' the results and odds pages.
    ''' </summary>
    Private Structure RACE_INFO

        Public Baba As String
        Public Kaiji As String
        Public Nichi As String
        Public Date8 As String
        Public Week As String
        Public BabaKaiNichi As String
        Public Hondai() As String
        Public Sara() As String
        Public Joken() As String
        Public Grade() As String
        Public Kyori() As String
        Public Turf() As String
        Public Tosu() As String
        Public RaceNo() As String
        Public Label() As String
        Public PostSei() As String
        Public PostOdz() As String
        Public Siki() As RACE_INFO_SIKI

        ''' <summary>
        ''' ReDim (12) gives indexes 0 to 12, so race numbers index directly; slot 0 only receives
        ''' values written before any race-number button has been seen.
        ''' </summary>
        Public Sub Initialize()
            ReDim Hondai(12)
            ReDim Sara(12)
            ReDim Joken(12)
            ReDim Grade(12)
            ReDim Kyori(12)
            ReDim Turf(12)
            ReDim Tosu(12)
            ReDim RaceNo(12)
            ReDim Label(12)
            ReDim Siki(12)
            ReDim PostSei(12)
            ReDim PostOdz(12)
        End Sub

    End Structure

#Disable Warning IDE1006 ' 命名スタイル
    ''' <summary>
    ''' Per-race string arrays sized the same way as RACE_INFO, so race numbers 1 to 12 index them
    ''' directly.
    ''' </summary>
    Private Structure Den_INFO
#Enable Warning IDE1006 ' 命名スタイル
        Public BabaKaiNichi() As String
        Public Date8() As String
        Public Race() As String
        Public Start() As String
        Public Sub Initialize()
            ReDim BabaKaiNichi(12)
            ReDim Date8(12)
            ReDim Race(12)
            ReDim Start(12)
        End Sub
    End Structure

    ''' <summary>
    ''' Eight string fields; RACE_INFO keeps one of these per race in Siki, sized by Initialize.
    ''' </summary>
    Private Structure RACE_INFO_SIKI

        Dim Tan As String
        Dim Wak As String
        Dim Uma As String
        Dim Wide As String
        Dim UmaTan As String
        Dim SanFuk As String
        Dim SanTan As String
        Dim Ninki As String

    End Structure

    ''' <summary>
    ''' Fills JraDB(BabaNo) from the race list page currently loaded in frmIE, then builds its 12
    ''' Label lines. It walks every element in document order and keeps the current race number in
    ''' renban, taken from race-number button images, so each later grade icon and td cell is stored
    ''' under the last race button seen before it.
    ''' </summary>
    Private Sub SEI_INFO(ByVal BabaNo As Integer)

        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim x As Integer = 0
        Dim fromPos As Integer = 0
        Dim toPos As Integer = 0
        Dim renban As Integer = 0

        Dim RaceCnt1 As String
        Dim SeiKey As String = ""

        ' Venue names are tested in this order and the first one found in the meeting label wins;
        ' every name is two characters long, which the day parsing below relies on.
        Dim BabaAll(0 To 9) As String
        BabaAll(0) = "札幌"
        BabaAll(1) = "函館"
        BabaAll(2) = "福島"
        BabaAll(3) = "新潟"
        BabaAll(4) = "東京"
        BabaAll(5) = "中山"
        BabaAll(6) = "中京"
        BabaAll(7) = "京都"
        BabaAll(8) = "阪神"
        BabaAll(9) = "小倉"

        Dim RecX() As String = Nothing
        Dim tmp, tmp2, Html, cls As String

        With frmIE.WebBrowser1.Document

            For i = 0 To .All.Count - 1
                受渡.DoEvents()

                If (i = .All.Count) Then
                    Exit For
                End If
                ' These are read once per element; an outer element's text includes all of its
                ' descendants, so it can pass the same tests as the children it contains.
                Html = Trim(.All(i).InnerHtml)
                tmp = Trim(.All(i).InnerText)
                cls = .All(i).GetAttribute("className")

                If .All(i).TagName.ToLower = "li" Then

                    ' Only the list item marked current describes the loaded meeting, and its text
                    ' must contain both 回 and 日 to be parsed.
                    If (.All(i).GetAttribute("className") = "current") Then

                        If (InStr(tmp, "回", CompareMethod.Text) = 0 Or InStr(tmp, "日", CompareMethod.Text) = 0) Then
                        Else

                            RaceCnt1 = tmp

                            ' The number before 回 is padded to two digits: for 5回東京8日, Left takes
                            ' 5 and Kaiji becomes 05回.
                            JraDB(BabaNo).Kaiji = Val(Microsoft.VisualBasic.Left(tmp, InStr(tmp, "回", CompareMethod.Text) - 1)).ToString("00") & "回"
                            For j = 0 To 9
                                If (InStr(tmp, BabaAll(j), CompareMethod.Text)) <> 0 Then
                                    JraDB(BabaNo).Baba = BabaAll(j)
                                    Exit For
                                End If
                            Next

                            If (JraDB(BabaNo).Baba <> "") Then
                                ' j lands one past the venue's first character, so Right keeps
                                ' what follows a two-character name: in 5回東京8日 the venue starts at
                                ' 3, j is 4, Right keeps the last 6-4=2 characters 8日, and Nichi
                                ' becomes 08日. Nichi stays unset when no venue matched.
                                j = InStr(tmp, JraDB(BabaNo).Baba, CompareMethod.Text) + 1
                                tmp2 = Microsoft.VisualBasic.Right(tmp, Len(tmp) - j)
                                JraDB(BabaNo).Nichi = Val(Microsoft.VisualBasic.Left(tmp2, InStr(tmp2, "日", CompareMethod.Text) - 1)).ToString("00") & "日"
                            End If

                        End If

                    End If

                End If

                If .All(i).TagName.ToLower = "h2" Then

                    ' A date heading must hold 年, 月 and full-width parentheses; Date8 keeps the
                    ' text up to and including the first 日, and Week gets the trimmed text between
                    ' the parentheses.
                    If (InStr(tmp, "年", CompareMethod.Text) = 0 Or InStr(tmp, "月", CompareMethod.Text) = 0 _
                          Or InStr(tmp, "（", CompareMethod.Text) = 0 Or InStr(tmp, "）", CompareMethod.Text) = 0) Then
                    Else

                        If (InStr(tmp, "日", CompareMethod.Text) <> 0) Then
                            JraDB(BabaNo).Date8 = Microsoft.VisualBasic.Left((tmp), InStr(tmp, "日", CompareMethod.Text))
                        End If

                        x = InStr(tmp, "（", CompareMethod.Text)
                        j = InStr(tmp, "）", CompareMethod.Text)

                        JraDB(BabaNo).Week = Trim(Mid(tmp, x + 1, j - x - 1))

                    End If

                End If

                If .All(i).TagName.ToLower = "img" Then

                    Dim wrk As String = .All(i).GetAttribute("src")

                    ' The tests run from 1 to 12 and each match overwrites renban, so a src
                    ' containing btn_race_num10 first matches btn_race_num1 and then ends on 10.
                    ' renban keeps its value until the next button image.
                    If (InStr(wrk, "btn_race_num1", CompareMethod.Text) <> 0) Then
                        renban = 1
                    End If
                    If (InStr(wrk, "btn_race_num2", CompareMethod.Text) <> 0) Then
                        renban = 2
                    End If
                    If (InStr(wrk, "btn_race_num3", CompareMethod.Text) <> 0) Then
                        renban = 3
                    End If
                    If (InStr(wrk, "btn_race_num4", CompareMethod.Text) <> 0) Then
                        renban = 4
                    End If
                    If (InStr(wrk, "btn_race_num5", CompareMethod.Text) <> 0) Then
                        renban = 5
                    End If
                    If (InStr(wrk, "btn_race_num6", CompareMethod.Text) <> 0) Then
                        renban = 6
                    End If
                    If (InStr(wrk, "btn_race_num7", CompareMethod.Text) <> 0) Then
                        renban = 7
                    End If
                    If (InStr(wrk, "btn_race_num8", CompareMethod.Text) <> 0) Then
                        renban = 8
                    End If
                    If (InStr(wrk, "btn_race_num9", CompareMethod.Text) <> 0) Then
                        renban = 9
                    End If
                    If (InStr(wrk, "btn_race_num10", CompareMethod.Text) <> 0) Then
                        renban = 10
                    End If
                    If (InStr(wrk, "btn_race_num11", CompareMethod.Text) <> 0) Then
                        renban = 11
                    End If
                    If (InStr(wrk, "btn_race_num12", CompareMethod.Text) <> 0) Then
                        renban = 12
                    End If

                    If (InStr(wrk, "btn_race_num", CompareMethod.Text) <> 0) Then
                    End If

                    ' A grade icon is stored under the race set by the most recent button; an icon
                    ' seen before any button lands in slot 0.
                    If (InStr(wrk, "icon_grade_s_g1", CompareMethod.Text) <> 0) Then
                        JraDB(BabaNo).Grade(renban) = "G1"
                    End If
                    If (InStr(wrk, "icon_grade_s_g2", CompareMethod.Text) <> 0) Then
                        JraDB(BabaNo).Grade(renban) = "G2"
                    End If
                    If (InStr(wrk, "icon_grade_s_g3", CompareMethod.Text) <> 0) Then
                        JraDB(BabaNo).Grade(renban) = "G3"
                    End If

                End If

                If .All(i).TagName.ToLower = "th" Then
                    ' The results key from a th is held in SeiKey until the next race_name cell. The
                    ' th must come before its race_name cell in document order, or that race gets
                    ' the previous race's key.
                    If (InStr(Html, "return doAction('/JRADB/accessS.html','", CompareMethod.Text) <> 0) Then
                        fromPos = InStr(Html, "return doAction('/JRADB/accessS.html','", CompareMethod.Text) + Len("return doAction('/JRADB/accessS.html','")
                        toPos = InStr(Html, "')", CompareMethod.Text)
                        SeiKey = Mid(Html, fromPos, toPos - fromPos)
                    End If
                End If

                If .All(i).TagName.ToLower = "td" Then

                    ' An accessO action in a cell becomes the odds key for the current race;
                    ' Odds_INFO posts it later.
                    If (InStr(Html, "return doAction('/JRADB/accessO.html','", CompareMethod.Text) <> 0) Then

                        fromPos = InStr(Html, "return doAction('/JRADB/accessO.html','", CompareMethod.Text) + Len("return doAction('/JRADB/accessO.html','")
                        toPos = InStr(Html, "')", CompareMethod.Text)
                        JraDB(BabaNo).PostOdz(renban) = Mid(Html, fromPos, toPos - fromPos)

                    End If

                    ' The race name cell stamps the race number and takes the pending SeiKey as
                    ' that race's results key.
                    If (cls = "race_name") Then

                        JraDB(BabaNo).RaceNo(renban) = renban.ToString
                        JraDB(BabaNo).PostSei(renban) = SeiKey


                        Dim RecA As HtmlElementCollection = .All(i).GetElementsByTagName("td")

                        Dim Honn As String = ""
                        Dim Saa As String = ""

                        ' InnerText is split at carriage returns, and Trim drops the line feed
                        ' left on the second piece. With exactly two lines, a blank second line
                        ' sends the first to Joken with Hondai empty; otherwise the second goes to
                        ' Joken and the first to Hondai. Any other line count leaves both empty.
                        RecX = tmp.Split(ControlChars.Cr)

                        If RecX.Count() = 2 Then
                            If (RecX(1).Trim = "") Then
                                Honn = RecX(0).Trim
                                Saa = ""
                            Else
                                Honn = RecX(1).Trim
                                Saa = RecX(0).Trim
                            End If

                        End If

                        ' Commas are removed so these values cannot add fields to the comma-joined
                        ' Label.
                        Honn = ArrayCSV(Honn)
                        Saa = ArrayCSV(Saa)

                        JraDB(BabaNo).Joken(renban) = Honn
                        JraDB(BabaNo).Hondai(renban) = Saa

                        ' When no grade icon has set Grade, the first of these labels found in the
                        ' Joken text is used. Longer labels come before shorter ones they contain,
                        ' so text holding 1600万 matches 1600万 before 600万 is tried.
                        Dim rec1() As String = New String(15) {}

                        rec1(0) = "新馬"
                        rec1(1) = "未出走"
                        rec1(2) = "未勝利"
                        rec1(3) = "オープン"
                        rec1(4) = "1000万"
                        rec1(5) = "1100万"
                        rec1(6) = "1200万"
                        rec1(7) = "1300万"
                        rec1(8) = "1600万"
                        rec1(9) = "1700万"
                        rec1(10) = "1800万"
                        rec1(11) = "1900万"
                        rec1(12) = "500万"
                        rec1(13) = "600万"
                        rec1(14) = "700万"
                        rec1(15) = "800万"

                        For j = 0 To UBound(rec1)
                            If (InStr(Honn, rec1(j), CompareMethod.Text) <> 0) Then
                                If (JraDB(BabaNo).Grade(renban) = "") Then
                                    JraDB(BabaNo).Grade(renban) = rec1(j)
                                End If
                                Exit For
                            End If
                        Next

                    End If

                    ' Kyori takes the text before メートル without commas; when the cell text also
                    ' holds a line break, the text before that break plus m replaces it, so 1,200
                    ' followed by a line break gives 1200m.
                    If (cls = "dist") Then
                        If (InStr(tmp, "メートル", CompareMethod.Text) <> 0) Then
                            JraDB(BabaNo).Kyori(renban) = ArrayCSV(Microsoft.VisualBasic.Left(tmp, InStr(tmp, "メートル", CompareMethod.Text) - 1))
                            If (InStr(tmp, vbCrLf, CompareMethod.Text) <> 0) Then
                                JraDB(BabaNo).Kyori(renban) = ArrayCSV(Microsoft.VisualBasic.Left(tmp, InStr(tmp, vbCrLf, CompareMethod.Text) - 1)) & "m"
                            End If
                        End If
                    End If

                    If (cls = "course") Then
                        JraDB(BabaNo).Turf(renban) = tmp
                    End If


                    ' Tosu keeps the count with its 頭 suffix, such as 16頭, which Val later reads
                    ' as 16.
                    If (cls = "num") Then

                        If (InStr(tmp, "頭", CompareMethod.Text) <> 0) Then
                            JraDB(BabaNo).Tosu(renban) = ArrayCSV(Microsoft.VisualBasic.Left(tmp, InStr(tmp, "頭", CompareMethod.Text)))
                        End If

                    End If

                End If

            Next

        End With


        Dim Dt As DateTime


        ' Builds one Label per race 1 to 12. Both forms have 14 comma-separated fields: a race
        ' that オープン.KeyCheck rejects keeps only meeting number, race number, Baba, Kaiji, Nichi
        ' and Week, followed by eight empty fields.
        For i = 1 To 12

            If (Date.TryParse(JraDB(BabaNo).Date8, Dt)) Then

                Dt = Date.Parse(JraDB(BabaNo).Date8)

            End If

            '日付時刻

            Dim date8Sub As String = ""

            If (IsDate(JraDB(BabaNo).Date8 & " 0000") = True) Then

                date8Sub = JraDB(BabaNo).Date8 & " 0000"

                date8Sub = CDate(date8Sub).ToString("yyyy/MM/dd") & "," & CDate(date8Sub).ToString("HH:mm")
            End If

            Dim Turf_course As String = ""

            If JraDB(BabaNo).Turf(i) <> "" Then
                Turf_course = JraDB(BabaNo).Turf(i)
            End If

            If (オープン.KeyCheck(i) = False) Then
                JraDB(BabaNo).Label(i) = BabaNo.ToString("00") & "," & i.ToString("00") & "," & JraDB(BabaNo).Baba & "," & JraDB(BabaNo).Kaiji & "," & JraDB(BabaNo).Nichi & "," & JraDB(BabaNo).Week & ",,,,,,,,"
            Else
                JraDB(BabaNo).Label(i) = BabaNo.ToString("00") & "," & i.ToString("00") & "," & JraDB(BabaNo).Baba & "," & JraDB(BabaNo).Kaiji & "," & JraDB(BabaNo).Nichi & "," & JraDB(BabaNo).Week & "," & JraDB(BabaNo).Joken(i) & "," & JraDB(BabaNo).Hondai(i) & "," & JraDB(BabaNo).Grade(i) & "," & Turf_course & "," & JraDB(BabaNo).Kyori(i) & "," & JraDB(BabaNo).Tosu(i) & "," & JraDB(BabaNo).PostSei(i) & "," & JraDB(BabaNo).PostOdz(i)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Walks the odds pages for meetings 1 to kz. For each race that オープン.KeyCheck allows and that
    ''' has an odds key, it posts that key, reads the bet-type tab keys from the loaded page into
    ''' rec1, passes slot 0 and a caption to getTan, then posts each remaining tab key and runs the
    ''' reader for that bet type.
    ''' </summary>
    Private Sub Odds_INFO(ByVal kz As Integer)

        Dim i As Integer
        Dim j As Integer
        Dim G1 As getFuk3
        Dim G2 As getTan
        Dim G3 As getTan2
        Dim G4 As getTan3
        Dim G5 As getUma
        Dim G7 As getWide
        Dim tmp As String
        Dim x1 As Integer = 0
        Dim x2 As Integer = 0
        Dim x3 As Integer
        Dim key3(6) As String
        Dim rec1() As String
        Dim OdzKey As String
        Dim SetKey As String
        Dim Url As String
        Dim htc As HtmlElementCollection
        Dim ul As HtmlElementCollection
        Dim tmp3, tmp4 As String
        Dim H As Integer

        ' Captions indexed by rec1 slot: slot 1's caption is shown for the getTan step, and slots
        ' 2 to 6 name each tab as it is loaded.
        key3(0) = ""
        key3(1) = "単複枠"
        key3(2) = "馬連"
        key3(3) = "ワイド"
        key3(4) = "馬単"
        key3(5) = "３連複"
        key3(6) = "３連単"

        SetKey = "cname="
        Url = "http://jra.jp/JRADB/accessO.html"

        For i = 1 To kz

            受渡.DoEvents()

            For j = 1 To 12

                If (オープン.KeyCheck(j) = True) Then

                    If (JraDB(i).PostOdz(j) <> "") Then
                        ログイン.HtmPost(Url, "cname=" & JraDB(i).PostOdz(j))

                        frmMain.ToolStripStatusLabel5.Text = JraDB(i).Baba & " " & JraDB(i).Nichi

                        ' A fresh array per race keeps the previous race's tab keys from carrying
                        ' over; a slot with no tab stays Nothing, which VB compares equal to "",
                        ' so it is skipped below.
                        rec1 = New String(6) {}

                        With frmIE.WebBrowser1.Document

                            ul = .GetElementsByTagName("ul")

                            ' Every ul on the page is checked, so if more than one carries the tab
                            ' class, later keys overwrite earlier ones in the same slots.
                            For H = 0 To ul.Count - 1

                                受渡.DoEvents()

                                htc = ul.Item(H).All

                                ' Only the tab bar with this exact class string is read; every
                                ' other ul is passed over.
                                If ul.Item(H).GetAttribute("className") = "nav pills mt10" Then

                                    For x3 = 0 To htc.Count - 1

                                        If htc.Item(x3).TagName.ToLower = "li" Then

                                            tmp3 = Trim(htc.Item(x3).InnerText)

                                            tmp4 = Trim(htc.Item(x3).InnerHtml)

                                            If (InStr(tmp4, "return doAction('/JRADB/accessO.html','", CompareMethod.Text) <> 0) Then

                                                x1 = InStr(tmp4, "return doAction('/JRADB/accessO.html','", CompareMethod.Text) + Len("return doAction('/JRADB/accessO.html','")
                                                x2 = InStr(tmp4, "')", CompareMethod.Text)

                                                OdzKey = Mid(tmp4, x1, x2 - x1)

                                                ' Tab labels map to fixed slots: 枠連 0, 単勝・複勝 1, 馬連
                                                ' 2, ワイド 3, 馬単 4, 3連複 5, 3連単 6. A label not listed
                                                ' leaves its key unused.
                                                Select Case tmp3
                                                    Case "単勝・複勝"
                                                        rec1(1) = OdzKey
                                                    Case "枠連"
                                                        rec1(0) = OdzKey
                                                    Case "馬連"
                                                        rec1(2) = OdzKey
                                                    Case "ワイド"
                                                        rec1(3) = OdzKey
                                                    Case "馬単"
                                                        rec1(4) = OdzKey
                                                    Case "3連複"
                                                        rec1(5) = OdzKey
                                                    Case "3連単"
                                                        rec1(6) = OdzKey
                                                End Select


                                            End If

                                        End If

                                    Next

                                End If

                            Next

                        End With

                        ' The caption joins Hondai, Joken and Grade, cut to 15, 13 and 5
                        ' characters and passed to 受渡.StrFont with 30, 26 and 10.
                        tmp = 受渡.StrFont((Left(JraDB(i).Hondai(j), 15)), 30) & 受渡.StrFont(Left(JraDB(i).Joken(j), 13), 26) & 受渡.StrFont((Left(JraDB(i).Grade(j), 5)), 10)

                        ' getTan receives slot 0's key with the cname= prefix, along with the
                        ' caption, while the odds page first posted for this race is still loaded.
                        G2 = New getTan
                        G2.Get_Odds("cname=" & rec1(0), tmp)
                        G2 = Nothing

                        frmIE.Text = key3(1) & " " & j & "R " & JraDB(i).Baba
                        frmMain.Text = JraDB(i).Baba & " " & j & "R " & key3(1)
                        frmMain.ToolStripStatusLabel5.Text = " " & j & "R " & key3(1)

                        ' Slots 2 to 6 are loaded one at a time, and each reader runs right after
                        ' its own post so it sees that tab's page: 2 getUma, 3 getWide, 4 getTan2,
                        ' 5 getFuk3, 6 getTan3.
                        For x2 = 2 To 6

                            OdzKey = rec1(x2)
                            If OdzKey <> "" Then
                                frmIE.Text = key3(x2) & " " & j & "R " & JraDB(i).Baba
                                frmMain.Text = JraDB(i).Baba & " " & JraDB(i).Nichi & " " & j & "R " & key3(x2)
                                frmMain.ToolStripStatusLabel5.Text = " " & j & "R " & key3(x2)

                                ログイン.HtmPost(Url, "cname=" & OdzKey)

                                Select Case x2
                                    Case 2
                                        G5 = New getUma
                                        G5.Get_Odds()
                                        G5 = Nothing
                                    Case 3
                                        G7 = New getWide
                                        G7.Get_Odds()
                                        G7 = Nothing
                                    Case 4
                                        G3 = New getTan2
                                        G3.Get_Odds()
                                        G3 = Nothing

                                    Case 5
                                        G1 = New getFuk3
                                        G1.Get_Odds()
                                        G1 = Nothing

                                    Case 6
                                        G4 = New getTan3
                                        G4.Get_Odds()
                                        G4 = Nothing

                                End Select

                            End If

                        Next

                    End If

                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' Returns Yomi with every comma removed by splitting on commas and joining the pieces, so
    ''' 1,200 gives 1200; text with no comma, an empty string included, comes back unchanged.
    ''' </summary>
    Private Function ArrayCSV(ByVal Yomi As String) As String

        Dim tmp As String = ""
        Dim tmp2() As String
        Dim rec As String


        If InStr(Yomi, ",", CompareMethod.Text) = 0 Then

            ArrayCSV = Yomi

        Else

            tmp2 = Yomi.Split(","c)
            For Each rec In tmp2
                tmp = tmp & rec
            Next

            ArrayCSV = tmp

        End If

    End Function

    ''' <summary>
    ''' Clears the status bar text; Yomi is not read.
    ''' </summary>
    Private Sub Htm_Caption(ByVal Yomi As String)

        frmMain.ToolStripStatusLabel5.Text = ""

    End Sub

End Module
