' Scrapes the odds pages of a horse-racing website through the shared WebBrowser on frmIE and
' writes one comma-separated line per race that has odds. GET_ODZ_JRA opens the top page and
' follows the odds menu. It then collects one id per race meeting from the "thisweek" div and
' posts each id in turn. When the race-selection page appears, it calls Odds_Siki, which fills
' that meeting's entry in the module-level JraDB array and builds a Label string for each race.
' JraDB is indexed from 1 per meeting and from 1 to 12 per race, and it exists only while
' GET_ODZ_JRA runs, so Odds_Siki depends on being called from inside it.
Option Compare Text
Option Explicit On
Module JraOdz
    ''' <summary>
    ''' One entry per meeting, sized to the meeting count in GET_ODZ_JRA; slot 0 is never filled,
    ''' and the array is set back to Nothing at the end of each run.
    ''' </summary>
    Private JraDB() As RACE_INFO

    ''' <summary>
    ''' Holds one meeting: the scalar fields describe the meeting, and each array is indexed
    ''' directly by race number 1 to 12.
    ''' </summary>
    Private Structure RACE_INFO

        Dim Baba As String          '競馬場名
        Dim Race As String          'レース名
        Dim Kaiji As String         '開催回数
        Dim Nichi As String         '開催日数
        Dim Today As String         '本日（未使用）
        Dim Date8 As String         '開催日
        Dim Week As String          '曜日
        Dim BabaKaiNichi As String  '競馬場回数日数
        Dim HassoTime() As String   '発走時間
        Dim Sara() As String        '未使用
        Dim Joken() As String       '条件
        Dim Hondai() As String      'レース名称
        Dim Grade() As String       'グレード
        Dim Siki() As RACE_INFO_SIKI                                           '式別構造体の宣言
        Dim Label() As String       'ラベル用文字列
        Dim PostOdz() As String     'Post用レース名保存配列
        ''' <summary>
        ''' ReDim(12) gives slots 0 to 12 so race numbers index without an offset; until this runs
        ''' the arrays are Nothing, so it must precede any write or the later Siki(...).Tan checks.
        ''' </summary>
        Sub Initialize()
            ReDim Me.HassoTime(12)
            ReDim Me.Sara(12)
            ReDim Me.Hondai(12)
            ReDim Me.Joken(12)
            ReDim Me.Grade(12)
            ReDim Me.Siki(12)
            Label = New String(12) {}
            PostOdz = New String(12) {}
        End Sub


    End Structure

    ''' <summary>
    ''' Holds, for one race, the id that the page posts to open each bet type's odds page; an empty
    ''' or Nothing field means no button of that type was found.
    ''' </summary>
    Private Structure RACE_INFO_SIKI
        Dim Tan As String     '単勝
        Dim Wak As String     '枠連
        Dim Uma As String     '馬連
        Dim Wide As String    'ワイド
        Dim UmaTan As String  '馬単
        Dim SanFuk As String  '3連複
        Dim SanTan As String  '3連単
        Dim Ninki As String   '人気
    End Structure
    '-------------------------------------------------------
    Private strPrint As String = ""
    ''' <summary>
    ''' Drives the whole scrape: it navigates to the odds menu, gathers meeting ids, has Odds_Siki
    ''' parse each meeting, then writes the labels of races with a win/place id to Jraodz2.txt.
    ''' </summary>
    Sub GET_ODZ_JRA()
        Dim strAddress As String = "http://jra.jp/"

        Dim S_TEXT As String = ""                   'Post用レース名

        Dim iA_SIKI As Integer = 0                    '式別ループ
        Dim iA_BABA As Integer = 0

        Dim i_BabaNo As Integer = 0
        Dim i_BabaCnt As Integer = 0

        Dim S_BABAID As String = ""

        Dim iA_Start As Integer = 0
        Dim iA_Count As Integer = 0

        Dim SA_LINES() As String = Nothing          'CHECK指示
        Dim SA_BABAID() As String = Nothing          'CHECK指示

        Dim S_CLASS As String

        DoEvents()
        ' Everything that follows reads frmIE.WebBrowser1.Document, so it relies on that browser
        ' showing the page produced by each HtmPost call.
        Call ログイン.HtmPost(strAddress, "")

        i_BabaCnt = 0                                ' BABAカウント用
        '=== ②オッズ発表中の場名取得 ======================

        S_CLASS = ""
        Dim S_HTML As String = ""
        Dim S_MENUID As String = ""
        Dim r_CE = frmIE.WebBrowser1

        S_HTML = r_CE.Document.Body.OuterHtml

        ' When the known menu action is absent, the first line holding any accessO.html action
        ' supplies the menu id; otherwise that fixed id is posted directly.
        If InStr(S_HTML, "doAction('/JRADB/accessO.html','pw15oli00/6D')", CompareMethod.Text) = 0 Then

            SA_LINES = S_HTML.Split(ControlChars.Cr)
            For iA_SIKI = SA_LINES.GetLowerBound(0) To SA_LINES.GetUpperBound(0)
                DoEvents()

                S_HTML = SA_LINES(iA_SIKI).Trim
                If Not Trim(S_HTML) = "" Then
                    If InStr(S_HTML, "/JRADB/accessO.html','") Then

                        ' Example: for x('/JRADB/accessO.html','AB') the 22-character pattern
                        ' starts at 4, so iA_Start is 26, the first "')" is at 28, and Mid(S_HTML,
                        ' 26, 2) gives "AB".
                        iA_Start = InStr(S_HTML, "/JRADB/accessO.html','") + Len("/JRADB/accessO.html','")
                        iA_Count = InStr(S_HTML, "')")
                        S_MENUID = Mid(S_HTML, iA_Start, iA_Count - iA_Start)
                        Call ログイン.HtmPost("http://jra.jp/JRADB/accessO.html", "cname=" & S_MENUID)
                        Exit For
                    End If
                End If
            Next
        Else
            Call ログイン.HtmPost("http://jra.jp/JRADB/accessO.html", "cname=pw15oli00/6D")
        End If

        r_CE = Nothing
        '--------------------------------------------------------------
        'div要素でclassName=thisweekの中に開催毎のボタン一覧が記録されている
        '--------------------------------------------------------------
        frmIE.Text = "ＪＲＡオッズ読込。。。"

        Dim r_GEBT As HtmlElementCollection = frmIE.WebBrowser1.Document.GetElementsByTagName("div")
        ' Slot 0 is a placeholder so meeting ids start at index 1, matching JraDB.
        ReDim SA_BABAID(0)
        For iA_SIKI = 0 To r_GEBT.Count - 1

            DoEvents()
            S_TEXT = Trim(r_GEBT.Item(iA_SIKI).InnerText)
            S_HTML = Trim(r_GEBT.Item(iA_SIKI).InnerHtml)
            ' With no odds announced the method returns before anything is written, so an existing
            ' Jraodz2.txt is left as it was.
            If S_TEXT = "今週のオッズは未発表です。" Then Exit Sub

            ' Divs at or after the grade-race button block are not examined for meeting buttons.
            If (r_GEBT.Item(iA_SIKI).GetAttribute("className") = "grdRaceBtn") Then Exit For

            If (r_GEBT.Item(iA_SIKI).Id = "grade_race") Then Exit For
            '-------------------------------------------------------------
            ' <div id="thisweek" class="thisweek">発見！
            '-------------------------------------------------------------

            If (r_GEBT.Item(iA_SIKI).GetAttribute("className") = "thisweek") Then
                DoEvents()

                Dim r_ITEMS As HtmlElementCollection = r_GEBT.Item(iA_SIKI).All

                For iA_BABA = 0 To r_ITEMS.Count - 1
                    S_TEXT = Trim(r_ITEMS.Item(iA_BABA).InnerText)
                    S_HTML = Trim(r_ITEMS.Item(iA_BABA).InnerHtml)
                    S_CLASS = Trim(r_ITEMS.Item(iA_BABA).GetAttribute("className"))

                    ' Only list items count, and only those whose text has both 回 and 日, as a
                    ' meeting label such as 1回東京1日 does.
                    If r_ITEMS.Item(iA_BABA).TagName.ToLower <> "li" Then Continue For

                    If (InStr(S_TEXT, "回") = 0) Or (InStr(S_TEXT, "日") = 0) Then Continue For
                    If InStr(S_HTML, "return doAction('/JRADB/accessO.html','", CompareMethod.Text) <> 0 Then

                        i_BabaCnt = i_BabaCnt + 1
                        iA_Start = InStr(S_HTML, "return doAction('/JRADB/accessO.html','", CompareMethod.Text) + Len("return doAction('/JRADB/accessO.html','")
                        iA_Count = InStr(S_HTML, "')")
                        S_BABAID = Mid(S_HTML, iA_Start, iA_Count - iA_Start)

                        ' Grows by one per meeting, so ids sit at 1 to i_BabaCnt and match the
                        ' JraDB indexes.
                        ReDim Preserve SA_BABAID(i_BabaCnt)
                        SA_BABAID(i_BabaCnt) = S_BABAID

                    End If
                Next
            End If
        Next

        r_GEBT = Nothing


        '無ければ戻る
        If (i_BabaCnt = 0) Then Exit Sub

        ' Slots 0 to i_BabaCnt; index 0 stays unused, like SA_BABAID(0).
        ReDim JraDB(i_BabaCnt)
        '--------------------------------------------------------
        ' ④開催毎のレース選択画面を読み込む
        '--------------------------------------------------------


        strAddress = "http://jra.jp/JRADB/accessO.html"
        ' Title and guide text that together identify the race-selection page; Odds_Siki runs only
        ' when both appear.
        Dim Str_Title = "オッズ レース選択"
        Dim Str_Guide = "ご覧になりたいレースのボタンをクリックしてください。"

        Dim HtmlDoc As HtmlDocument = frmIE.WebBrowser1.Document
        ' Initialize runs for every meeting, even one whose page check below fails, so the Siki
        ' arrays exist for the Tan scans after this loop.
        For i_BabaNo = 1 To i_BabaCnt

            'JOB Initialize
            JraDB(i_BabaNo).Initialize()

            S_BABAID = SA_BABAID(i_BabaNo)

            Call ログイン.HtmPost(strAddress, "cname=" & S_BABAID)
            HtmlDoc = frmIE.WebBrowser1.Document
            S_HTML = HtmlDoc.Body.OuterHtml
            ' Read as (InStr(...) = 0) = False, which is True only when the text is found.
            If InStr(S_HTML, Str_Title, CompareMethod.Text) = 0 = False Then
                If InStr(S_HTML, Str_Guide, CompareMethod.Text) = 0 = False Then
                    Call Odds_Siki(i_BabaNo)
                End If
            End If
        Next

        ' Becomes True when any race of any meeting has a win/place id; the Exit For below leaves
        ' only the race loop.
        Dim i_ODZ_EX As Boolean = False

        For i_BabaNo = 1 To i_BabaCnt

            For iA_BABA = 1 To 12
                If Not JraDB(i_BabaNo).Siki(iA_BABA).Tan Is Nothing Then
                    i_ODZ_EX = True
                    Exit For
                End If
            Next
        Next

        If i_ODZ_EX Then
            ' The file is overwritten (append is False) in the system default encoding, with one
            ' line per race that has a Tan id, ordered by meeting and then by race.
            Dim oDsWrit As New IO.StreamWriter(AppPath() + "Jraodz2.txt", False, System.Text.Encoding.Default)
            For i_BabaNo = 1 To i_BabaCnt
                For iA_BABA = 1 To 12
                    If Not JraDB(i_BabaNo).Siki(iA_BABA).Tan Is Nothing Then
                        ' strPrint ends up holding the last label written.
                        strPrint = JraDB(i_BabaNo).Label(iA_BABA)
                        oDsWrit.WriteLine(JraDB(i_BabaNo).Label(iA_BABA))
                    End If
                Next
            Next
            oDsWrit.Close()
            oDsWrit.Dispose()
            ' The old-format odds index follows when the settings ask for it.
            If appSettings.OldFile Then ODDS_INFO_MAKE()
        End If
        SA_LINES = Nothing
        ' JraDB is cleared so the next call starts from fresh entries.
        JraDB = Nothing
        System.GC.Collect()
    End Sub
    ''' <summary>
    ''' Makes one pass over every element of the current page in document order. iA_RACE carries the
    ''' race number from the most recent race-number image, so times, names, grades and bet ids that
    ''' follow an image are stored under that race. Anything seen before the first image lands in
    ''' slot 0, which the label loop never reads.
    ''' </summary>
    Private Sub Odds_Siki(ByVal BabaNo As Integer)
        Dim strClass As String
        Dim strSikiID As String = ""
        Dim S_SRC As String

        Dim S_TEXT As String = ""
        Dim S_SIKI As String = ""

        Dim S_START As String
        Dim S_TIME As String
        Dim S_JOken_MAIN As String = ""
        Dim S_JOken_SUB As String = ""
        Dim S_NICHI As String = ""

        Dim iA_BABA As Integer = 0
        Dim iA_SIKI As Integer = 0
        Dim iA_START As Integer = 0
        Dim iA_COUNT As Integer = 0
        Dim iA_RACE As Integer = 0


        Dim SARRAY() As String

        ' Venue names searched in list order; the first one contained in the meeting label wins.
        Dim SA_BABA() As String = New String(9) {"札幌", "函館", "福島", "新潟", "東京", "中山", "中京", "京都", "阪神", "小倉"}

        Dim HtmlDoc As HtmlDocument = frmIE.WebBrowser1.Document

        Dim S_HTML_DOCU As HtmlDocument = frmIE.WebBrowser1.Document

        For iA_BABA = 0 To S_HTML_DOCU.All.Count - 1

            DoEvents()
            If iA_BABA = S_HTML_DOCU.All.Count Then Exit For

            S_TEXT = S_HTML_DOCU.All.Item(iA_BABA).InnerText       'race
            strClass = S_HTML_DOCU.All.Item(iA_BABA).GetAttribute("className")    'grdRaceBtn
            '----------------------------------------------------
            'ボタンの名前(レース回数、競馬場、レース日数)
            '####################################################################
            If S_HTML_DOCU.All.Item(iA_BABA).TagName.ToLower = "li" Then
                ' The list item with class "current" is the selected meeting's button.
                If S_HTML_DOCU.All.Item(iA_BABA).GetAttribute("className") = "current" Then

                    If Not ((InStr(S_TEXT, "回") = 0) Or (InStr(S_TEXT, "日") = 0)) Then
                        strSikiID = S_TEXT

                        ' Example: 1回東京1日 has 回 at position 2, so Left gives "1", Val gives 1, and
                        ' Kaiji becomes "01回".
                        JraDB(BabaNo).Kaiji = Val(Left(S_TEXT, InStr(S_TEXT, "回") - 1)).ToString("00") & "回"
                        '===============================================================
                        For iA_START = 0 To 9
                            If InStr(S_TEXT, SA_BABA(iA_START), CompareMethod.Text) <> 0 Then
                                JraDB(BabaNo).Baba = SA_BABA(iA_START)
                                Exit For
                            End If
                        Next
                        '===============================================================

                        If JraDB(BabaNo).Baba <> "" Then
                            ' The +1 skips the two characters of the venue name (every listed name
                            ' has two). For 1回東京1日 the venue is at 3, so iA_START is 4, Right
                            ' keeps "1日", and Nichi becomes "01日".
                            iA_START = InStr(S_TEXT, JraDB(BabaNo).Baba, CompareMethod.Text) + 1
                            S_NICHI = Right(S_TEXT, Len(S_TEXT) - iA_START)
                            JraDB(BabaNo).Nichi = Val(Left(S_NICHI, InStr(S_NICHI, "日") - 1)).ToString("00") & "日"
                        End If
                    End If
                End If
            End If
            '-------------
            'ボタン名の日の名前の取得
            If S_HTML_DOCU.All.Item(iA_BABA).TagName.ToLower = "h2" Then
                ' The heading must contain 年, 月 and both full-width parentheses. Date8 keeps the
                ' text up to and including the first 日, and Week keeps the trimmed text between
                ' the parentheses.
                If (InStr(S_TEXT, "年") = 0) Or (InStr(S_TEXT, "月") = 0) Or (InStr(S_TEXT, "（") = 0) Or (InStr(S_TEXT, "）") = 0) Then Continue For
                If InStr(S_TEXT, "日") <> 0 Then
                    JraDB(BabaNo).Date8 = Left(S_TEXT, InStr(S_TEXT, "日"))
                End If
                iA_START = InStr(S_TEXT, "（")
                iA_COUNT = InStr(S_TEXT, "）")
                JraDB(BabaNo).Week = Trim(Mid(S_TEXT, iA_START + 1, iA_COUNT - iA_START - 1))
            End If
            '----------------
            'イメージからレース番号及びグレードを取得する


            If S_HTML_DOCU.All.Item(iA_BABA).TagName.ToLower = "img" Then
                S_SRC = Trim(S_HTML_DOCU.All.Item(iA_BABA).GetAttribute("src"))
                ' The checks run from 1 to 12 and later matches overwrite earlier ones, so
                ' btn_race_num10, which also contains btn_race_num1, ends as 10.
                If InStr(S_SRC, "/JRADB/img/race_select/btn_race_num", CompareMethod.Text) <> 0 Then
                    If InStr(S_SRC, "btn_race_num1", CompareMethod.Text) <> 0 Then
                        iA_RACE = 1
                    End If
                    If InStr(S_SRC, "btn_race_num2", CompareMethod.Text) <> 0 Then
                        iA_RACE = 2
                    End If
                    If InStr(S_SRC, "btn_race_num3", CompareMethod.Text) <> 0 Then
                        iA_RACE = 3
                    End If
                    If InStr(S_SRC, "btn_race_num4", CompareMethod.Text) <> 0 Then
                        iA_RACE = 4
                    End If
                    If InStr(S_SRC, "btn_race_num5", CompareMethod.Text) <> 0 Then
                        iA_RACE = 5
                    End If
                    If InStr(S_SRC, "btn_race_num6", CompareMethod.Text) <> 0 Then
                        iA_RACE = 6
                    End If
                    If InStr(S_SRC, "btn_race_num7", CompareMethod.Text) <> 0 Then
                        iA_RACE = 7
                    End If
                    If InStr(S_SRC, "btn_race_num8", CompareMethod.Text) <> 0 Then
                        iA_RACE = 8
                    End If
                    If InStr(S_SRC, "btn_race_num9", CompareMethod.Text) <> 0 Then
                        iA_RACE = 9
                    End If
                    If InStr(S_SRC, "btn_race_num10", CompareMethod.Text) <> 0 Then
                        iA_RACE = 10
                    End If
                    If InStr(S_SRC, "btn_race_num11", CompareMethod.Text) <> 0 Then
                        iA_RACE = 11
                    End If
                    If InStr(S_SRC, "btn_race_num12", CompareMethod.Text) <> 0 Then
                        iA_RACE = 12
                    End If
                End If
                    ' Grade icons are checked on every image and are assigned to whichever race
                    ' number was set last.
                    If InStr(S_SRC, "icon_grade_s_g1", CompareMethod.Text) <> 0 Then
                        JraDB(BabaNo).Grade(iA_RACE) = "G1"
                    End If
                    If InStr(S_SRC, "icon_grade_s_g2", CompareMethod.Text) <> 0 Then
                        JraDB(BabaNo).Grade(iA_RACE) = "G2"
                    End If
                    If InStr(S_SRC, "icon_grade_s_g3", CompareMethod.Text) <> 0 Then
                        JraDB(BabaNo).Grade(iA_RACE) = "G3"
                    End If

            End If
            '---------------------------------



            If S_HTML_DOCU.All.Item(iA_BABA).TagName.ToLower = "td" Then

                ' Commas are stripped from the start time; text containing 済 is cut down to its
                ' last character.
                If (strClass = "time") Or (strClass = "time on") Then

                    JraDB(BabaNo).HassoTime(iA_RACE) = ArrayCSV(S_TEXT)
                    ' 発走時間
                    If InStr(S_TEXT, "済", CompareMethod.Text) Then
                        JraDB(BabaNo).HassoTime(iA_RACE) = Right(S_TEXT, 1)
                    End If
                End If
                'レース名称
                If strClass = "race_name" Then

                    Dim r_ITEMS As HtmlElementCollection = S_HTML_DOCU.All.Item(iA_BABA).All

                    For iA_SIKI = 0 To r_ITEMS.Count - 1
                        If r_ITEMS.Item(iA_SIKI).TagName.ToLower = "li" Then Exit For
                    Next

                    ' With exactly two lines, a blank second line means the first is the condition
                    ' and there is no title; otherwise the second line is the condition and the
                    ' first is the title. Any other line count leaves both values from the
                    ' previous race_name cell.
                    SARRAY = S_TEXT.Split(ControlChars.Cr)
                    If SARRAY.Count() = 2 Then
                        If SARRAY(1).Trim = "" Then
                            S_JOken_MAIN = SARRAY(0).Trim()
                            S_JOken_SUB = ""
                        Else
                            S_JOken_MAIN = SARRAY(1).Trim()
                            S_JOken_SUB = SARRAY(0).Trim()
                        End If
                    End If

                    ' Commas are removed so these values cannot add columns to the comma-separated
                    ' label.
                    S_JOken_MAIN = ArrayCSV(S_JOken_MAIN)
                    S_JOken_SUB = ArrayCSV(S_JOken_SUB)
                    JraDB(BabaNo).Joken(iA_RACE) = S_JOken_MAIN
                    JraDB(BabaNo).Hondai(iA_RACE) = S_JOken_SUB

                    ' SA_BABA is reused for class keywords; the first keyword found sets Grade
                    ' only when no grade icon already set it.
                    SA_BABA = New String(15) {"新馬", "未出走", "未勝利", "オープン", "1000万", "1100万", "1200万", "1300万", "1600万", "1700万", "1800万", "1900万", "500万", "600万", "700万", "800万"}

                    For iA_SIKI = 0 To UBound(SA_BABA)
                        If InStr(S_JOken_MAIN, SA_BABA(iA_SIKI), CompareMethod.Text) Then
                            If JraDB(BabaNo).Grade(iA_RACE) = "" Then
                                JraDB(BabaNo).Grade(iA_RACE) = SA_BABA(iA_SIKI)
                            End If
                            Exit For
                        End If
                    Next
                End If

            End If
            '----------------------------------------------------------

            If S_HTML_DOCU.All.Item(iA_BABA).TagName.ToLower = "li" Then
                ' The reset means a list item without an accessO.html action stores an empty id.
                strSikiID = ""
                S_SIKI = S_HTML_DOCU.All.Item(iA_BABA).InnerHtml

                ' Both action spellings, with and without a space after the comma, are accepted;
                ' if both appear, the second one wins.
                If InStr(S_SIKI, "return doAction('/JRADB/accessO.html', '", CompareMethod.Text) Then
                    iA_START = InStr(S_SIKI, "return doAction('/JRADB/accessO.html', '") + Len("return doAction('/JRADB/accessO.html', '")
                    iA_COUNT = InStr(S_SIKI, "')")
                    strSikiID = Mid(S_SIKI, iA_START, iA_COUNT - iA_START)
                End If

                If InStr(S_SIKI, "return doAction('/JRADB/accessO.html','", CompareMethod.Text) Then
                    iA_START = InStr(S_SIKI, "return doAction('/JRADB/accessO.html','") + Len("return doAction('/JRADB/accessO.html','")
                    iA_COUNT = InStr(S_SIKI, "')")
                    strSikiID = Mid(S_SIKI, iA_START, iA_COUNT - iA_START)

                End If


                '式別の取得
                Select Case strClass
                    ' The item's class picks the bet-type field that receives the id; other
                    ' classes are ignored.
                    Case "tanpuku"  '  <li class="tanpuku" onclick="return doAction('/JRADB/accessO.html', '221703')" >
                        JraDB(BabaNo).Siki(iA_RACE).Tan = strSikiID
                    Case "wakuren"
                        JraDB(BabaNo).Siki(iA_RACE).Wak = strSikiID
                    Case "umaren"
                        JraDB(BabaNo).Siki(iA_RACE).Uma = strSikiID
                    Case "wide"
                        JraDB(BabaNo).Siki(iA_RACE).Wide = strSikiID
                    Case "umatan"
                        JraDB(BabaNo).Siki(iA_RACE).UmaTan = strSikiID
                    Case "trio"
                        JraDB(BabaNo).Siki(iA_RACE).SanFuk = strSikiID
                    Case "tierce"
                        JraDB(BabaNo).Siki(iA_RACE).SanTan = strSikiID
                End Select
            End If
        Next
        S_HTML_DOCU = Nothing
        HtmlDoc = Nothing
        '----------------------------------------------
        '    各レースのラベル文字列を作成する
        '----------------------------------------------

        Dim S_KEY As String
        Dim D_Time As DateTime


        ' Builds a label for all 12 race slots, whether or not the page showed that race.
        For iA_RACE = 1 To 12
            S_KEY = ""
            S_START = ""
            S_TIME = ""

            ' When Date8 parses, the key is the date followed by 0000; it is replaced below if a
            ' start time also parses.
            If DateTime.TryParse(JraDB(BabaNo).Date8, D_Time) = True Then
                D_Time = DateTime.Parse(JraDB(BabaNo).Date8)
                S_KEY = D_Time.ToString("yyyyMMdd0000")
            End If

            ' When date and start time parse together, S_TIME becomes "yyyy/MM/dd,HH:mm".
            ' Otherwise it pairs D_Time's date with the raw time text, using D_Time from the last
            ' successful parse.
            If IsDate(JraDB(BabaNo).Date8 & " " & JraDB(BabaNo).HassoTime(iA_RACE)) = True Then
                S_START = JraDB(BabaNo).Date8 & " " & JraDB(BabaNo).HassoTime(iA_RACE)
                S_TIME = CDate(S_START).ToString("yyyy/MM/dd") & "," & CDate(S_START).ToString("HH:mm")
                S_KEY = CDate(S_TIME).ToString("yyyyMMddHHmm")
            Else
                S_TIME = D_Time.ToString("yyyy/MM/dd") & "," & JraDB(BabaNo).HassoTime(iA_RACE)
            End If

            ' Fallback grade taken from the condition text when neither an icon nor the earlier
            ' keyword scan set one.
            If JraDB(BabaNo).Grade(iA_RACE) = "" Then
                SA_BABA = New String(15) {"新馬", "未出走", "未勝利", "オープン", "1000万", "1100万", "1200万", "1300万", "1600万", "1700万", "1800万", "1900万", "500万", "600万", "700万", "800万"}

                For iA_SIKI = 0 To UBound(SA_BABA)
                    If InStr(JraDB(BabaNo).Joken(iA_RACE), SA_BABA(iA_SIKI), CompareMethod.Text) <> 0 = True Then

                        JraDB(BabaNo).Grade(iA_RACE) = SA_BABA(iA_SIKI)
                        Exit For
                    End If
                Next
            End If

            ' Both layouts give 19 columns, because S_TIME itself contains a comma. The short one
            ' has 9 filled columns and 10 empty ones; the full one adds condition, title, grade
            ' and the 7 bet-type ids.
            If オープン.KeyCheck(iA_RACE) = False Then
                JraDB(BabaNo).Label(iA_RACE) = BabaNo.ToString("00") & "," & iA_RACE.ToString("00") & "," & JraDB(BabaNo).Baba & "," & JraDB(BabaNo).Kaiji & "," & _
                JraDB(BabaNo).Nichi & "," & S_TIME & "," & S_KEY & "," & _
                JraDB(BabaNo).Week & ",,,,,,,,,,"

            Else
                JraDB(BabaNo).Label(iA_RACE) = BabaNo.ToString("00") & "," & iA_RACE.ToString("00") & "," & JraDB(BabaNo).Baba & "," & JraDB(BabaNo).Kaiji & "," & _
                JraDB(BabaNo).Nichi & "," & S_TIME & "," & S_KEY & "," & _
                JraDB(BabaNo).Week & "," & JraDB(BabaNo).Joken(iA_RACE) & "," & JraDB(BabaNo).Hondai(iA_RACE) & "," & JraDB(BabaNo).Grade(iA_RACE) & "," & _
                JraDB(BabaNo).Siki(iA_RACE).Tan & "," & JraDB(BabaNo).Siki(iA_RACE).Wak & "," & _
                JraDB(BabaNo).Siki(iA_RACE).Uma & "," & JraDB(BabaNo).Siki(iA_RACE).Wide & "," & _
                JraDB(BabaNo).Siki(iA_RACE).UmaTan & "," & JraDB(BabaNo).Siki(iA_RACE).SanFuk & "," & JraDB(BabaNo).Siki(iA_RACE).SanTan
            End If
        Next
    End Sub


    ''' <summary>
    ''' Removes every comma by splitting on commas and joining the pieces, so "1,000万" becomes
    ''' "1000万"; text without a comma is returned as it is.
    ''' </summary>
    Private Function ArrayCSV(ByVal Yomi As String) As String
        Dim SArray_Parts() As String

        If (InStr(Yomi, ",", CompareMethod.Text) = 0) Then
            ArrayCSV = Yomi
            Exit Function
        End If

        SArray_Parts = Yomi.Split(","c)
        For Each S_PART As String In SArray_Parts
            ArrayCSV = ArrayCSV & S_PART
        Next
    End Function
    ''' <summary>
    ''' Ignores its argument and only clears the status label text.
    ''' </summary>
    Private Sub Htm_Caption(ByVal Yomi As String)
        frmMain.ToolStripStatusLabel5.Text = ""
    End Sub
End Module
