' Downloads race payout pages through the browser on frmIE and turns each meeting's page into a
' fixed-width .pay2 text file with one record per race. GET_PAY_JRA posts to the site and collects
' the cname keys of the meeting buttons into LIST. It then posts each key in turn and calls
' PAY_INFO when the loaded page holds both refund notice texts. PAY_INFO reads whatever document
' is in frmIE.WebBrowser1 at that moment and walks all its elements once, with Tokusyu, j and
' MAX_SEISEKI acting as a cursor that files each cell into the Races array, and then writes races
' 1 to 12 to disk. Option Compare Text makes the = and InStr tests below compare strings as text,
' so tag names and attribute values match without regard to case.
Option Compare Text

Module JraPay
    ''' <summary>
    ''' Parsed results of one race. The arrays are Nothing until Initialize runs, so every race must
    ''' be initialized before a field is written or read. The parser fills slots from 1 upward and
    ''' leaves slot 0 unused; slots run to 9, and Henkan runs to 10.
    ''' </summary>
    Private Structure RACE_INFO
        Dim Sei() As Chakujun_INFO
        Dim Tan() As Odds_INFO
        Dim Fuk() As Odds_INFO
        Dim Wak() As Odds_INFO
        Dim Uma() As Odds_INFO
        Dim Tan2() As Odds_INFO
        Dim Wide() As Odds_INFO
        Dim Fuk3() As Odds_INFO
        Dim Tan3() As Odds_INFO
        Dim Henkan() As String
        ''' <summary>
        ''' ReDim allocates new arrays, so calling this again throws away everything stored for the
        ''' race. PAY_INFO calls it at each race heading, and again before writing for any race that
        ''' never got a heading.
        ''' </summary>
        Sub Initialize()
            ReDim Sei(9)
            ReDim Tan(9)
            ReDim Fuk(9)
            ReDim Wak(9)
            ReDim Uma(9)
            ReDim Tan2(9)
            ReDim Wide(9)
            ReDim Fuk3(9)
            ReDim Tan3(9)
            ReDim Henkan(10)
        End Sub
    End Structure

    ''' <summary>
    ''' One row of the finish table. The five fields are filled from the first five TD cells that
    ''' follow a row marker, in the order they appear on the page.
    ''' </summary>
    Private Structure Chakujun_INFO
        Dim Chaku As String
        Dim Wak As String
        Dim Uma As String
        Dim Bamei As String
        Dim Time As String
    End Structure

    ''' <summary>
    ''' One payout line. Uma holds a single number, or a dash-joined combination such as "3-7". Odds
    ''' holds the payout with a trailing "円" removed. Ninki holds the popularity with a trailing
    ''' "番人気" removed.
    ''' </summary>
    Private Structure Odds_INFO
        Dim Uma As String
        Dim Odds As String
        Dim Ninki As String
    End Structure

    ''' <summary>
    ''' Drives the whole download. It opens the browser form, moves to a date page, collects the
    ''' meeting keys, and then loads each meeting page and parses it. Elapsed time is shown in the
    ''' status bar at the end.
    ''' </summary>
    Public Sub GET_PAY_JRA()                      '払戻データ取得
        Dim Yomi As String = ""
        Dim i As Integer = 0
        Dim count As Integer = 0
        Dim KenCode As String = ""                     '競馬協会場コード
        Dim ItemText As String = ""
        Dim start_time As Date
        Dim end_time As TimeSpan

        Dim UR As String = ""
        Dim IDX2 As Integer = 0
        Dim LEN2 As Integer = 0
        ' This start address is overwritten inside the meeting loop before the variable is used
        ' again.
        Dim URL As String = "http://jra.jp/"
        Dim LIST() As String = Nothing
        Dim Row() As String = Nothing
        ' Captured before any network work, so the times shown at the end include page loading.
        start_time = Now()
        ' The form has to be shown, and its messages pumped, before its WebBrowser1 is used. The
        ' next lines read WebBrowser1's document directly after each HtmPost, so they rely on the
        ' page having loaded by the time that call returns.
        frmIE.Show()
        DoEvents()
        HtmPost("http://jra.jp/", "")                              'JRA日付表示

        With frmIE.WebBrowser1
            Yomi = .Document.Body.OuterHtml
            ' If the home page lacks the fixed doAction call for 'pw01hli00/03', the first
            ' accessH.html call found in its markup supplies the key posted to accessD.html.
            ' Otherwise the fixed key is posted straight to accessH.html.
            If InStr(Yomi, "doAction('/JRADB/accessH.html','pw01hli00/03')") = 0 Then
                ' The markup is split into lines so that each line can be searched for the first
                ' doAction call on its own.
                Row = Yomi.Split(vbCrLf)
                For i = Row.GetLowerBound(0) To Row.GetUpperBound(0)
                    DoEvents()
                    Yomi = Row(i).Trim
                    If Trim(Yomi) <> "" Then
                        If InStr(Yomi, "/JRADB/accessH.html','") <> 0 Then
                            ' IDX2 points at the first character of the quoted argument and LEN2
                            ' at the closing "')". For example, if the 22-character marker starts
                            ' at position 10, IDX2 is 32; with "')" at 38, Mid takes the 6
                            ' characters at 32 to 37.
                            IDX2 = InStr(Yomi, "/JRADB/accessH.html','") + Len("/JRADB/accessH.html','")
                            LEN2 = InStr(Yomi, "')")
                            ItemText = Mid(Yomi, IDX2, LEN2 - IDX2)
                            HtmPost("http://jra.jp/JRADB/accessD.html", "cname=" & ItemText)             '日付指定
                            ' Only the first matching line is used.
                            Exit For
                        End If
                    End If
                Next
            Else
                HtmPost("http://jra.jp/JRADB/accessH.html", "cname=pw01hli00/03")
            End If
        End With

        ' Second pass over the date page. It collects meeting keys into LIST, where slot 0 stays
        ' empty and entries 1 to count hold the keys in page order.
        With frmIE.WebBrowser1.Document
            ReDim LIST(0)
            For i = 0 To .All.Count - 1
                DoEvents()
                ItemText = Trim(.All(i).InnerText)
                Yomi = Trim(.All(i).InnerHtml)
                ' Scanning stops at the image whose alt text is "過去の払戻金一覧", so meeting buttons
                ' placed after it are not collected.
                If .All(i).TagName = "IMG" AndAlso .All(i).GetAttribute("alt") = "過去の払戻金一覧" Then               '払い戻し一覧画面へ
                    Exit For
                End If
                ' A meeting button is a TD with class kaisaiBtn whose text contains both "回" and
                ' "日" and whose markup holds the accessH.html doAction call. Cells failing any of
                ' these tests are passed over.
                If .All(i).TagName = "TD" AndAlso .All(i).GetAttribute("className") = "kaisaiBtn" Then
                    If InStr(ItemText, "回") <> 0 And InStr(ItemText, "日") <> 0 Then
                        If InStr(Yomi, "return doAction('/JRADB/accessH.html','") <> 0 Then
                            count = count + 1               '開催日付リストカウント
                            'ＪＲＡ指定
                            IDX2 = InStr(Yomi, "return doAction('/JRADB/accessH.html','") + Len("return doAction('/JRADB/accessH.html','")
                            LEN2 = InStr(Yomi, "')")
                            ' Despite the variable used, the value extracted here is the doAction
                            ' argument (the cname key), not a venue name. It is cut out the same
                            ' way as the earlier key, between the marker and "')".
                            KenCode = Mid(Yomi, IDX2, LEN2 - IDX2)
                            ' LIST grows by one slot per key, and Preserve keeps the keys already
                            ' stored.
                            ReDim Preserve LIST(count) : LIST(count) = KenCode
                        End If
                    End If
                End If
            Next

            frmMain.ToolStripStatusLabel4.Text = "払戻"
            frmIE.WindowState = FormWindowState.Minimized
            ' A meeting page is parsed only when both of these notice texts appear in it. Pages
            ' lacking either are skipped without any message.
            Dim TEST0 As String = "勝馬投票に的中された方がいない場合"
            Dim TEST1 As String = "特定の馬番・組番に人気が著しく集中した場合"

            For i = 1 To count
                UR = LIST(i)
                URL = "http://jra.jp/JRADB/accessD.html"                     '馬柱指定
                ' The key is posted as the cname form field, which is the same form used for the
                ' date page above.
                HtmPost(URL, "cname=" & UR)

                Yomi = frmIE.WebBrowser1.Document.Body.OuterHtml
                If InStr(Yomi, TEST0) <> 0 And InStr(Yomi, TEST1) <> 0 Then                '返還馬番
                    ' PAY_INFO takes no arguments and reads frmIE.WebBrowser1.Document itself, so
                    ' it must run while this meeting's page is the loaded one.
                    PAY_INFO()
                End If
            Next
        End With
        frmMain.ToolStripStatusLabel4.Text = ""
        ' DateDiff counts whole seconds; \ 60 gives minutes and Mod 60 the remainder. For example,
        ' 135 seconds shows as "2 分 15 秒".
        frmMain.ToolStripStatusLabel5.Text = "取得時間　" & DateDiff("s", start_time, Now) \ 60 & " 分 " & DateDiff("s", start_time, Now) Mod 60 & " 秒"
        frmIE.Close()
        end_time = Now - start_time
        ' The TimeSpan custom format shows only the minutes and seconds components, with the two
        ' kanji escaped as literals. For example, 135 seconds gives "02分15秒", and any hours are
        ' not shown.
        frmMain.ToolStripStatusLabel5.Text = "払戻　" & end_time.ToString("mm\分ss\秒")
        GC.Collect()                                                 '使い終わったクラスのメモリ開放
    End Sub

    ''' <summary>
    ''' Parses one meeting page and writes it out. The first phase is a single pass over every
    ''' element; state carried between elements decides where each TD's text goes. Once the pass
    ''' ends, the collected races are written as fixed-width lines, provided a venue and a parsable
    ''' date were found.
    ''' </summary>
    Private Sub PAY_INFO()                      '払戻情報取得
        Dim Yomi As String
        Dim i As Integer = 0
        Dim n As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim Y4 As String
        ' Holds the 1-based line position within a multi-line payout cell, used as the slot index
        ' in the payout arrays.
        Dim MAX_RACE As Integer = 0
        ' Counts the TD cells seen since the last finish-row marker (a TR with bgColor #ffffff or
        ' #e8ecf5). Cells 1 to 5 map to the Chakujun_INFO fields, and later cells are ignored.
        Dim MAX_SEISEKI As Integer = 0
        ' Counts refund entries stored for the current race. It is cleared at each race heading.
        Dim max_henkan As Integer = 0
        Dim RaceNo As Integer = 0
        Dim Tokusyu As String = ""
        Dim KenCode As String = ""                     '競馬協会場コード
        Dim ItemText As String
        Dim Honbi As String = ""
        Dim Day As String = ""
        Dim Mojiretu As String = ""
        ' Indices 0 to 12. RaceNo from a heading selects the entry, so it must fall in that range;
        ' a heading whose text has no leading number gives 0.
        Dim Races(12) As RACE_INFO
        Dim WORKDATE As Date

        Dim ARRY() As String = Nothing
        Dim Row() As String = Nothing
        Dim KaisaiNum As String = ""
        Dim KaisaiJyo As String = ""
        Dim HenkanKB As String = ""
        Dim file2 As String
        Dim sw2 As System.IO.StreamWriter
        Dim CSV_WORK As String
        Dim CSV_WORK2 As String
        Dim CSV_WORK3 As String

        With frmIE.WebBrowser1.Document
            For i = 0 To .All.Count - 1
                DoEvents()
                If i = .All.Count Then Exit For
                ItemText = Trim(.All(i).InnerText)
                Yomi = Trim(.All(i).InnerHtml)
                ' Both colors mark the start of a finish-table row. Resetting the counter makes
                ' the next TD count as the place cell.
                If .All(i).TagName = "TR" AndAlso (.All(i).GetAttribute("bgColor").ToLower = "#ffffff" Or .All(i).GetAttribute("bgColor").ToLower = "#e8ecf5") Then
                    MAX_SEISEKI = 0
                End If
                ' A specialRace paragraph starts a new race. j, Tokusyu and the refund count are
                ' cleared so the cells that follow are not taken as part of the previous race.
                If .All(i).TagName.ToUpper = "P" AndAlso .All(i).GetAttribute("className") = "specialRace" Then
                    j = 0 : Tokusyu = "" : max_henkan = 0
                    ItemText = ArrayCSV(ItemText)                                                     '特殊レース
                    ' ArrayCSV removes commas, and Val reads the leading digits. For example, "11R
                    ' ..." gives RaceNo 11.
                    RaceNo = CInt(Val(ItemText))
                    Races(RaceNo).Initialize()                             '初期化
                    frmMain.ToolStripStatusLabel4.Text = Day & " " & ItemText
                End If

                If .All(i).TagName.ToUpper = "TD" Then
                    Dim KN As String
                    KN = .All(i).GetAttribute("className")
                    ' header3 cells carry the date and the meeting text. Each part is taken only
                    ' when its marker characters are present.
                    If KN = "header3" Then
                        ItemText = ArrayCSV(ItemText)
                        If InStr(ItemText, "月") <> 0 And InStr(ItemText, "日（") <> 0 And InStr(ItemText, "）") <> 0 Then
                            ' InStr returns the position of "日", and Left keeps up to and
                            ' including it. For example, "3月4日（日）" gives position 4 and Honbi
                            ' "3月4日".
                            Honbi = Left(ItemText, InStr(ItemText, "日（"))           '年月日取得
                        End If
                        If InStr(ItemText, "回") <> 0 And InStr(ItemText, "日") <> 0 Then
                            ' Mojiretu becomes everything after the first "）". Day ends up as the
                            ' tail of the text after a further "）", or the whole of Mojiretu if
                            ' there is none, and it feeds only the status label.
                            Mojiretu = Right(ItemText, Len(ItemText) - InStr(ItemText, "）"))              '開催式間取得
                            Day = Trim(Right(ItemText, Len(Mojiretu) - InStr(Mojiretu, "）")))
                            ' Keeps the text up to and including "回"; Val later reads its number.
                            ' For example, "1回東京5日" gives "1回" and then 1.
                            KaisaiNum = Trim(Left(Mojiretu, InStr(Mojiretu, "回"))).Trim
                            ' The venue is the first name in this list order that appears in the
                            ' text. If none matches, KenCode keeps whatever value it held before.
                            Dim KN2() As String = {"札幌", "函館", "福島", "新潟", "東京", "中山", "中京", "京都", "阪神", "小倉"}
                            For k = 0 To UBound(KN2)
                                If InStr(ItemText, KN2(k)) <> 0 Then
                                    KenCode = KN2(k)
                                    Exit For
                                End If
                            Next k
                            If KenCode <> "" Then
                                ' Venue names here are two characters, so k is the position of the
                                ' name's last character, and Right keeps what follows. For
                                ' example, "1回東京5日" has 東京 at 3, so k is 4 and Right(6 - 4) gives
                                ' "5日".
                                k = InStr(Mojiretu, KenCode) + 1
                                KaisaiJyo = Right(Mojiretu, Len(Mojiretu) - k).Trim
                            End If
                        End If
                    End If

                    If KN = "header3Text" AndAlso InStr(ItemText, "払戻期限") <> 0 Then
                        ItemText = ArrayCSV(ItemText)
                        HenkanKB = ItemText
                    End If

                    If Tokusyu = "" AndAlso (KN = "gray12" And .All(i).GetAttribute("bgColor").ToLower = "#eeeece") AndAlso InStr(ItemText, "m") <> 0 Then            '着順除外
                        ItemText = ArrayCSV(ItemText)
                    End If
                    ' A cell whose markup is exactly this time heading switches the cursor into
                    ' finish-table mode. The heading cell itself is excluded from the count by the
                    ' test that follows.
                    If Yomi.ToUpper = "<STRONG>タイム<BR>(着差)</STRONG>" Then
                        Tokusyu = "着差"
                    End If
                    ' header7 cells are bet-type headings. Their text becomes Tokusyu and must
                    ' equal one of the strings tested below, or the cells after it are not stored.
                    ' Tokusyu stays set until the next heading or race.
                    If KN = "header7" Then                      '券種区分見出し
                        Tokusyu = ItemText
                        j = 0 : MAX_RACE = 0
                    End If
                    '------着差情報取得--------------------------------------------
                    If Tokusyu = "着差" And Yomi.ToUpper <> "<STRONG>タイム<BR>(着差)</STRONG>" Then
                        MAX_SEISEKI = MAX_SEISEKI + 1
                        If MAX_SEISEKI = 1 Then
                            ' The first cell of a row starts a new finisher. j is shared with the
                            ' payout branches and is reset at each header7.
                            j = j + 1
                            Races(RaceNo).Sei(j).Chaku = ItemText
                        End If
                        If MAX_SEISEKI = 2 Then
                            ' The bracket number comes from the image file named in the cell.
                            ' Later tests overwrite earlier ones, and if no image matches, Wak
                            ' keeps its previous value (empty after Initialize).
                            If InStr(Yomi, "waku1.gif") <> 0 Then
                                Races(RaceNo).Sei(j).Wak = "1"
                            End If
                            If InStr(Yomi, "waku2.gif") <> 0 Then
                                Races(RaceNo).Sei(j).Wak = "2"
                            End If
                            If InStr(Yomi, "waku3.gif") <> 0 Then
                                Races(RaceNo).Sei(j).Wak = "3"
                            End If
                            If InStr(Yomi, "waku4.gif") <> 0 Then
                                Races(RaceNo).Sei(j).Wak = "4"
                            End If
                            If InStr(Yomi, "waku5.gif") <> 0 Then
                                Races(RaceNo).Sei(j).Wak = "5"
                            End If
                            If InStr(Yomi, "waku6.gif") <> 0 Then
                                Races(RaceNo).Sei(j).Wak = "6"
                            End If
                            If InStr(Yomi, "waku7.gif") <> 0 Then
                                Races(RaceNo).Sei(j).Wak = "7"
                            End If
                            If InStr(Yomi, "waku8.gif") <> 0 Then
                                Races(RaceNo).Sei(j).Wak = "8"
                            End If
                        End If
                        If MAX_SEISEKI = 3 Then
                            Races(RaceNo).Sei(j).Uma = ItemText
                        End If
                        If MAX_SEISEKI = 4 Then
                            Races(RaceNo).Sei(j).Bamei = ItemText
                        End If
                        If MAX_SEISEKI = 5 Then
                            Races(RaceNo).Sei(j).Time = ItemText
                        End If
                    End If

                    '------払戻し情報取得--------------------------------------------
                    '単勝
                    If Tokusyu = "単勝" And Tokusyu <> ItemText Then
                        ' The Tokusyu <> ItemText test skips the header7 cell itself. j then
                        ' counts cells within the bet type: 1 is the horse or combination, 2 the
                        ' payout, 3 the popularity.
                        j = j + 1
                        ' A cell without <BR> holds a single value for slot 1. A cell with <BR>
                        ' lists several winners on separate lines, one per slot.
                        If InStr(Yomi.ToUpper, "<BR>") = 0 Then
                            Mojiretu = ItemText
                            If InStr(Mojiretu, "円") <> 0 Then
                                ' Only the last character is dropped, so this assumes "円" ends the
                                ' text. For example, "1,230円" becomes "1,230"; the comma stays,
                                ' because this text was not passed through ArrayCSV.
                                Mojiretu = Left(Mojiretu, Len(Mojiretu) - 1)
                            End If
                            If InStr(Mojiretu, "番人気") <> 0 Then
                                ' Drops the three-character suffix. For example, "2番人気" becomes
                                ' "2".
                                Mojiretu = Left(Mojiretu, Len(Mojiretu) - 3)
                            End If
                            If j = 1 Then
                                ' Val normalises a single horse number, so "05" is stored as "5".
                                ' Combination bet types below store the text as is, because Val
                                ' would stop at the dash.
                                Races(RaceNo).Tan(1).Uma = Val(Mojiretu).ToString
                            End If
                            If j = 2 Then
                                Races(RaceNo).Tan(1).Odds = Mojiretu
                            End If
                            If j = 3 Then
                                Races(RaceNo).Tan(1).Ninki = Mojiretu
                            End If
                        Else
                            ' Each non-empty line n goes to slot n + 1. Blank lines still use up a
                            ' position, so Row {"3", "", "7"} fills slots 1 and 3.
                            Row = Split(ItemText, vbCrLf)
                            For n = LBound(Row) To UBound(Row)
                                DoEvents()
                                Mojiretu = Trim(Row(n))
                                If Trim(Mojiretu) <> "" Then
                                    MAX_RACE = n + 1
                                    If InStr(Mojiretu, "円") <> 0 Then
                                        Mojiretu = Left(Mojiretu, Len(Mojiretu) - 1)
                                    End If
                                    If InStr(Mojiretu, "番人気") <> 0 Then
                                        Mojiretu = Left(Mojiretu, Len(Mojiretu) - 3)
                                    End If
                                    If j = 1 Then
                                        Races(RaceNo).Tan(MAX_RACE).Uma = Val(Mojiretu).ToString
                                    End If
                                    If j = 2 Then
                                        Races(RaceNo).Tan(MAX_RACE).Odds = Mojiretu
                                    End If
                                    If j = 3 Then
                                        Races(RaceNo).Tan(MAX_RACE).Ninki = Mojiretu
                                    End If
                                End If
                            Next
                        End If
                    ElseIf Tokusyu = "馬単" And Tokusyu <> ItemText Then
                        j = j + 1
                        If InStr(Yomi.ToUpper, "<BR>") = 0 Then
                            Mojiretu = ItemText
                            If InStr(Mojiretu, "円") <> 0 Then
                                Mojiretu = Left(Mojiretu, Len(Mojiretu) - 1)
                            End If
                            If InStr(Mojiretu, "番人気") <> 0 Then
                                Mojiretu = Left(Mojiretu, Len(Mojiretu) - 3)
                            End If
                            If j = 1 Then
                                Races(RaceNo).Tan2(1).Uma = Mojiretu
                            End If
                            If j = 2 Then
                                Races(RaceNo).Tan2(1).Odds = Mojiretu
                            End If
                            If j = 3 Then
                                Races(RaceNo).Tan2(1).Ninki = Mojiretu
                            End If
                        Else
                            Row = Split(ItemText, vbCrLf)
                            For n = LBound(Row) To UBound(Row)
                                Mojiretu = Trim(Row(n))
                                If Trim(Mojiretu) <> "" Then
                                    MAX_RACE = n + 1
                                    If InStr(Mojiretu, "円") <> 0 Then
                                        Mojiretu = Left(Mojiretu, Len(Mojiretu) - 1)
                                    End If
                                    If InStr(Mojiretu, "番人気") <> 0 Then
                                        Mojiretu = Left(Mojiretu, Len(Mojiretu) - 3)
                                    End If
                                    If j = 1 Then
                                        Races(RaceNo).Tan2(MAX_RACE).Uma = Mojiretu
                                    End If
                                    If j = 2 Then
                                        Races(RaceNo).Tan2(MAX_RACE).Odds = Mojiretu
                                    End If
                                    If j = 3 Then
                                        Races(RaceNo).Tan2(MAX_RACE).Ninki = Mojiretu
                                    End If
                                End If
                            Next
                        End If
                        '複勝
                    ElseIf Tokusyu = "複勝" And Tokusyu <> ItemText Then
                        j = j + 1
                        If InStr(Yomi.ToUpper, "<BR>") = 0 Then
                            Mojiretu = ItemText
                            If InStr(Mojiretu, "円") <> 0 Then
                                Mojiretu = Left(Mojiretu, Len(Mojiretu) - 1)
                            End If
                            If InStr(Mojiretu, "番人気") <> 0 Then
                                Mojiretu = Left(Mojiretu, Len(Mojiretu) - 3)
                            End If
                            If j = 1 Then
                                Races(RaceNo).Fuk(1).Uma = Val(Mojiretu).ToString
                            End If
                            If j = 2 Then
                                Races(RaceNo).Fuk(1).Odds = Mojiretu
                            End If
                            If j = 3 Then
                                Races(RaceNo).Fuk(1).Ninki = Mojiretu
                            End If
                        Else
                            Row = Split(ItemText, vbCrLf)
                            For n = LBound(Row) To UBound(Row)
                                Mojiretu = Trim(Row(n))
                                If Trim(Mojiretu) <> "" Then
                                    MAX_RACE = n + 1
                                    If InStr(Mojiretu, "円") <> 0 Then
                                        Mojiretu = Left(Mojiretu, Len(Mojiretu) - 1)
                                    End If
                                    If InStr(Mojiretu, "番人気") <> 0 Then
                                        Mojiretu = Left(Mojiretu, Len(Mojiretu) - 3)
                                    End If
                                    If j = 1 Then
                                        Races(RaceNo).Fuk(MAX_RACE).Uma = Val(Mojiretu).ToString
                                    End If
                                    If j = 2 Then
                                        Races(RaceNo).Fuk(MAX_RACE).Odds = Mojiretu
                                    End If
                                    If j = 3 Then
                                        Races(RaceNo).Fuk(MAX_RACE).Ninki = Mojiretu
                                    End If
                                End If
                            Next
                        End If
                        'ワイド
                    ElseIf Tokusyu = "ワイド" And Tokusyu <> ItemText Then
                        j = j + 1
                        If InStr(Yomi.ToUpper, "<BR>") = 0 Then
                            Mojiretu = ItemText
                            If InStr(Mojiretu, "円") <> 0 Then
                                Mojiretu = Left(Mojiretu, Len(Mojiretu) - 1)
                            End If
                            If InStr(Mojiretu, "番人気") <> 0 Then
                                Mojiretu = Left(Mojiretu, Len(Mojiretu) - 3)
                            End If
                            If j = 1 Then
                                Races(RaceNo).Wide(1).Uma = Mojiretu
                            End If
                            If j = 2 Then
                                Races(RaceNo).Wide(1).Odds = Mojiretu
                            End If
                            If j = 3 Then
                                Races(RaceNo).Wide(1).Ninki = Mojiretu
                            End If
                        Else
                            Row = Split(ItemText, vbCrLf)
                            For n = LBound(Row) To UBound(Row)
                                Mojiretu = Trim(Row(n))
                                If Trim(Mojiretu) <> "" Then
                                    MAX_RACE = n + 1
                                    If InStr(Mojiretu, "円") <> 0 Then
                                        Mojiretu = Left(Mojiretu, Len(Mojiretu) - 1)
                                    End If
                                    If InStr(Mojiretu, "番人気") <> 0 Then
                                        Mojiretu = Left(Mojiretu, Len(Mojiretu) - 3)
                                    End If
                                    If j = 1 Then
                                        Races(RaceNo).Wide(MAX_RACE).Uma = Mojiretu
                                    End If
                                    If j = 2 Then
                                        Races(RaceNo).Wide(MAX_RACE).Odds = Mojiretu
                                    End If
                                    If j = 3 Then
                                        Races(RaceNo).Wide(MAX_RACE).Ninki = Mojiretu
                                    End If
                                End If
                            Next
                        End If
                        '枠連
                    ElseIf Tokusyu = "枠連" And Tokusyu <> ItemText Then
                        j = j + 1
                        If InStr(Yomi.ToUpper, "<BR>") = 0 Then
                            Mojiretu = ItemText
                            If InStr(Mojiretu, "円") <> 0 Then
                                Mojiretu = Left(Mojiretu, Len(Mojiretu) - 1)
                            End If
                            If InStr(Mojiretu, "番人気") <> 0 Then
                                Mojiretu = Left(Mojiretu, Len(Mojiretu) - 3)
                            End If
                            If j = 1 Then
                                Races(RaceNo).Wak(1).Uma = Mojiretu
                            End If
                            If j = 2 Then
                                Races(RaceNo).Wak(1).Odds = Mojiretu
                            End If
                            If j = 3 Then
                                Races(RaceNo).Wak(1).Ninki = Mojiretu
                            End If
                        Else
                            Row = Split(ItemText, vbCrLf)
                            For n = LBound(Row) To UBound(Row)
                                Mojiretu = Trim(Row(n))
                                If Trim(Mojiretu) <> "" Then
                                    MAX_RACE = n + 1
                                    If InStr(Mojiretu, "円") <> 0 Then
                                        Mojiretu = Left(Mojiretu, Len(Mojiretu) - 1)
                                    End If
                                    If InStr(Mojiretu, "番人気") <> 0 Then
                                        Mojiretu = Left(Mojiretu, Len(Mojiretu) - 3)
                                    End If
                                    If j = 1 Then
                                        Races(RaceNo).Wak(MAX_RACE).Uma = Mojiretu
                                    End If
                                    If j = 2 Then
                                        Races(RaceNo).Wak(MAX_RACE).Odds = Mojiretu
                                    End If
                                    If j = 3 Then
                                        Races(RaceNo).Wak(MAX_RACE).Ninki = Mojiretu
                                    End If
                                End If
                            Next
                        End If
                        '３連複
                    ElseIf Tokusyu = "３連複" And Tokusyu <> ItemText Then
                        j = j + 1
                        If InStr(Yomi.ToUpper, "<BR>") = 0 Then
                            Mojiretu = ItemText
                            If InStr(Mojiretu, "円") <> 0 Then
                                Mojiretu = Left(Mojiretu, Len(Mojiretu) - 1)
                            End If
                            If InStr(Mojiretu, "番人気") <> 0 Then
                                Mojiretu = Left(Mojiretu, Len(Mojiretu) - 3)
                            End If
                            If j = 1 Then
                                Races(RaceNo).Fuk3(1).Uma = Mojiretu
                            End If
                            If j = 2 Then
                                Races(RaceNo).Fuk3(1).Odds = Mojiretu
                            End If
                            If j = 3 Then
                                Races(RaceNo).Fuk3(1).Ninki = Mojiretu
                            End If
                        Else
                            Row = Split(ItemText, vbCrLf)
                            For n = LBound(Row) To UBound(Row)
                                Mojiretu = Trim(Row(n))
                                If Trim(Mojiretu) <> "" Then
                                    MAX_RACE = n + 1
                                    If InStr(Mojiretu, "円") <> 0 Then
                                        Mojiretu = Left(Mojiretu, Len(Mojiretu) - 1)
                                    End If
                                    If InStr(Mojiretu, "番人気") <> 0 Then
                                        Mojiretu = Left(Mojiretu, Len(Mojiretu) - 3)
                                    End If
                                    If j = 1 Then
                                        Races(RaceNo).Fuk3(MAX_RACE).Uma = Mojiretu
                                    End If
                                    If j = 2 Then
                                        Races(RaceNo).Fuk3(MAX_RACE).Odds = Mojiretu
                                    End If
                                    If j = 3 Then
                                        Races(RaceNo).Fuk3(MAX_RACE).Ninki = Mojiretu
                                    End If
                                End If
                            Next
                        End If
                        '馬連
                    ElseIf Tokusyu = "馬連" And Tokusyu <> ItemText Then
                        j = j + 1
                        If InStr(Yomi.ToUpper, "<BR>") = 0 Then
                            Mojiretu = ItemText
                            If InStr(Mojiretu, "円") <> 0 Then
                                Mojiretu = Left(Mojiretu, Len(Mojiretu) - 1)
                            End If
                            If InStr(Mojiretu, "番人気") <> 0 Then
                                Mojiretu = Left(Mojiretu, Len(Mojiretu) - 3)
                            End If
                            If j = 1 Then
                                Races(RaceNo).Uma(1).Uma = Mojiretu
                            End If
                            If j = 2 Then
                                Races(RaceNo).Uma(1).Odds = Mojiretu
                            End If
                            If j = 3 Then
                                Races(RaceNo).Uma(1).Ninki = Mojiretu
                            End If
                        Else
                            Row = Split(ItemText, vbCrLf)
                            For n = LBound(Row) To UBound(Row)
                                Mojiretu = Trim(Row(n))
                                If Trim(Mojiretu) <> "" Then
                                    MAX_RACE = n + 1
                                    If InStr(Mojiretu, "円") <> 0 Then
                                        Mojiretu = Left(Mojiretu, Len(Mojiretu) - 1)
                                    End If
                                    If InStr(Mojiretu, "番人気") <> 0 Then
                                        Mojiretu = Left(Mojiretu, Len(Mojiretu) - 3)
                                    End If
                                    If j = 1 Then
                                        Races(RaceNo).Uma(MAX_RACE).Uma = Mojiretu
                                    End If
                                    If j = 2 Then
                                        Races(RaceNo).Uma(MAX_RACE).Odds = Mojiretu
                                    End If
                                    If j = 3 Then
                                        Races(RaceNo).Uma(MAX_RACE).Ninki = Mojiretu
                                    End If
                                End If
                            Next
                        End If
                        '３連単
                    ElseIf Tokusyu = "３連単" And Tokusyu <> ItemText Then
                        j = j + 1
                        If InStr(Yomi.ToUpper, "<BR>") = 0 Then
                            Mojiretu = ItemText
                            If InStr(Mojiretu, "円") <> 0 Then
                                Mojiretu = Left(Mojiretu, Len(Mojiretu) - 1)
                            End If
                            If InStr(Mojiretu, "番人気") <> 0 Then
                                Mojiretu = Left(Mojiretu, Len(Mojiretu) - 3)
                            End If
                            If j = 1 Then
                                Races(RaceNo).Tan3(1).Uma = Mojiretu
                            End If
                            If j = 2 Then
                                Races(RaceNo).Tan3(1).Odds = Mojiretu
                            End If
                            If j = 3 Then
                                Races(RaceNo).Tan3(1).Ninki = Mojiretu
                            End If
                        Else
                            Row = Split(ItemText, vbCrLf)
                            For n = LBound(Row) To UBound(Row)
                                Mojiretu = Trim(Row(n))
                                If Trim(Mojiretu) <> "" Then
                                    MAX_RACE = n + 1
                                    If InStr(Mojiretu, "円") <> 0 Then
                                        Mojiretu = Left(Mojiretu, Len(Mojiretu) - 1)
                                    End If
                                    If InStr(Mojiretu, "番人気") <> 0 Then
                                        Mojiretu = Left(Mojiretu, Len(Mojiretu) - 3)
                                    End If
                                    If j = 1 Then
                                        Races(RaceNo).Tan3(MAX_RACE).Uma = Mojiretu
                                    End If
                                    If j = 2 Then
                                        Races(RaceNo).Tan3(MAX_RACE).Odds = Mojiretu
                                    End If
                                    If j = 3 Then
                                        Races(RaceNo).Tan3(MAX_RACE).Ninki = Mojiretu
                                    End If
                                End If
                            Next
                        End If

                        '返還列取得
                        If InStr(Mojiretu, "返還馬番") <> 0 Or InStr(Mojiretu, "返還同枠") <> 0 Or InStr(Mojiretu, "返還枠番") <> 0 Then
                            Y4 = ""
                            If InStr(Yomi.ToUpper, "<BR>") = 0 Then         '１行
                                Y4 = ""
                                ' Splitting at "返還" separates the entries. For example, "返還馬番 5
                                ' 返還同枠 3" gives "", "馬番 5 " and "同枠 3"; the two-character label is
                                ' then removed, leaving "5" and "3".
                                ARRY = Split(ItemText, "返還")
                                ' j is reused as this loop's index, so after a refund cell it
                                ' holds UBound(ARRY) + 1 rather than the cell count within the bet
                                ' type.
                                For j = LBound(ARRY) To UBound(ARRY)
                                    DoEvents()
                                    Mojiretu = Trim(ARRY(j))
                                    If Mojiretu <> "" Then
                                        If Left(Mojiretu, 2) = "馬番" Or Left(Mojiretu, 2) = "同枠" Or Left(Mojiretu, 2) = "枠番" Then
                                            Mojiretu = Right(Mojiretu, Len(Mojiretu) - 2)
                                        End If
                                        Y4 = Y4 & StrMoji(Mojiretu.Trim, 6)
                                    End If
                                Next j
                                ' Henkan has slots up to 10.
                                max_henkan = max_henkan + 1
                                Races(RaceNo).Henkan(max_henkan) = Y4
                            Else
                                ' In a multi-line cell, each line becomes its own Henkan entry,
                                ' built the same way as in the single-line case.
                                Row = Split(ItemText, vbCrLf)
                                For n = LBound(Row) To UBound(Row)      'レース別
                                    Y4 = ""
                                    Mojiretu = Trim(Row(n))             '列別
                                    ARRY = Split(Mojiretu, "返還")           '項目毎
                                    For j = LBound(ARRY) To UBound(ARRY)
                                        Mojiretu = Trim(ARRY(j))
                                        If Mojiretu <> "" Then
                                            If Left(Mojiretu, 2) = "馬番" Or Left(Mojiretu, 2) = "同枠" Or Left(Mojiretu, 2) = "枠番" Then
                                                Mojiretu = Right(Mojiretu, Len(Mojiretu) - 2)
                                            End If
                                            Y4 = Y4 & StrMoji(Mojiretu.Trim, 6)
                                        End If
                                    Next j
                                    max_henkan = max_henkan + 1
                                    Races(RaceNo).Henkan(max_henkan) = Y4
                                Next
                            End If
                        End If           '返還列取得

                    End If   '払戻金取得
                End If
            Next
        End With


        '-----------CSV書き込み-------------
        If KenCode = "" Or Honbi = "" Then
            Exit Sub
        End If

        ' If the date text does not parse, nothing is written for this page.
        If DateTime.TryParse(Honbi, WORKDATE) Then
            WORKDATE = CDate(Honbi)
            MakePathAux(OdzPath & WORKDATE.ToString("yyyy") & "\")
            ' One file per venue and day: the venue name followed by the eight-digit
            ' year-month-day, placed in a folder for the year under OdzPath.
            file2 = OdzPath & WORKDATE.ToString("yyyy") & "\" & KenCode & WORKDATE.ToString("yyyyMMdd") & ".pay2"
            ' False overwrites any existing file for the same venue and day, and the file is
            ' written in the system's default encoding.
            sw2 = New System.IO.StreamWriter(file2, False, System.Text.Encoding.Default)
            CSV_WORK = ""
            CSV_WORK2 = ""
            ' Record key: venue name, two-digit meeting number, two-digit day number and the date.
            ' For example, "1回" and "5日" become "01" and "05".
            CSV_WORK3 = KenCode & Val(KaisaiNum).ToString("00") & Val(KaisaiJyo).ToString("00") & WORKDATE.ToString("yyyyMMdd")
            ' A race that had no specialRace heading is initialized here, so it is written as an
            ' empty record. Slot 0 and race 0 are never written.
            For i = 1 To 12
                If Races(i).Tan Is Nothing Then Races(i).Initialize()
                CSV_WORK2 = CSV_WORK3 & " " & StrNumber(i.ToString, 2) & "R"
                ' Every record has the same number of slots per bet type (3, 5, 3, 3, 6, 9, 5, 9
                ' and then 9 refunds), whatever the race had. Parsed entries beyond these counts
                ' are not written.
                For n = 1 To 3                    '単勝
                    ' A slot whose number reads as 0, including an empty one, is written as 13
                    ' spaces, matching the separator plus the widths 2 and 10 of a filled slot.
                    If Val(Races(i).Tan(n).Uma) = 0 Then
                        CSV_WORK2 = CSV_WORK2 & Space(13)
                    Else
                        CSV_WORK2 = CSV_WORK2 & " " & StrMoji(Races(i).Tan(n).Uma, 2) & StrMoji(Races(i).Tan(n).Odds, 10)
                    End If
                Next n
                For n = 1 To 5                    '複勝
                    If Val(Races(i).Fuk(n).Uma) = 0 Then
                        CSV_WORK2 = CSV_WORK2 & Space(13)
                    Else
                        CSV_WORK2 = CSV_WORK2 & " " & StrMoji(Races(i).Fuk(n).Uma, 2) & StrMoji(Races(i).Fuk(n).Odds, 10)
                    End If
                Next n
                For n = 1 To 3                    '枠連
                    If Val(Races(i).Wak(n).Uma) = 0 Then
                        ' Pair slots are 15 wide when blank: the separator plus two widths of 2
                        ' and a width of 10.
                        CSV_WORK2 = CSV_WORK2 & Space(15)
                    Else
                        CSV_WORK = Races(i).Wak(n).Uma
                        ' The pair is split at the first dash. For example, "3-7" has its dash at
                        ' 2, so Left takes "3" and Right(3 - 2) takes "7". The text must hold a
                        ' dash whenever its leading number is nonzero, because Left with a length
                        ' of -1 throws.
                        Mojiretu = StrMoji(Left(CSV_WORK, InStr(CSV_WORK, "-") - 1), 2) & StrMoji(Right(CSV_WORK, Len(CSV_WORK) - InStr(CSV_WORK, "-")), 2)
                        CSV_WORK2 = CSV_WORK2 & " " & Mojiretu & StrMoji(Races(i).Wak(n).Odds, 10)
                    End If
                Next n
                For n = 1 To 3                    '馬連
                    If Val(Races(i).Uma(n).Uma) = 0 Then
                        CSV_WORK2 = CSV_WORK2 & Space(15)
                    Else
                        CSV_WORK = Races(i).Uma(n).Uma
                        Mojiretu = StrMoji(Left(CSV_WORK, InStr(CSV_WORK, "-") - 1), 2) & StrMoji(Right(CSV_WORK, Len(CSV_WORK) - InStr(CSV_WORK, "-")), 2)
                        CSV_WORK2 = CSV_WORK2 & " " & Mojiretu & StrMoji(Races(i).Uma(n).Odds, 10)
                    End If
                Next n
                For n = 1 To 6                    '馬単
                    If Val(Races(i).Tan2(n).Uma) = 0 Then
                        CSV_WORK2 = CSV_WORK2 & Space(15)
                    Else
                        CSV_WORK = Races(i).Tan2(n).Uma
                        Mojiretu = StrMoji(Left(CSV_WORK, InStr(CSV_WORK, "-") - 1), 2) & StrMoji(Right(CSV_WORK, Len(CSV_WORK) - InStr(CSV_WORK, "-")), 2)
                        CSV_WORK2 = CSV_WORK2 & " " & Mojiretu & StrMoji(Races(i).Tan2(n).Odds, 10)
                    End If
                Next n
                For n = 1 To 9                    'ワイド
                    If Val(Races(i).Wide(n).Uma) = 0 Then
                        CSV_WORK2 = CSV_WORK2 & Space(15)
                    Else
                        CSV_WORK = Races(i).Wide(n).Uma
                        Mojiretu = StrMoji(Left(CSV_WORK, InStr(CSV_WORK, "-") - 1), 2) & StrMoji(Right(CSV_WORK, Len(CSV_WORK) - InStr(CSV_WORK, "-")), 2)
                        CSV_WORK2 = CSV_WORK2 & " " & Mojiretu & StrMoji(Races(i).Wide(n).Odds, 10)
                    End If
                Next n
                For n = 1 To 5                    '３連複
                    If Val(Races(i).Fuk3(n).Uma) = 0 Then
                        ' Triple slots are 17 wide when blank: the separator plus a width of 6 and
                        ' a width of 10.
                        CSV_WORK2 = CSV_WORK2 & Space(17)
                    Else
                        CSV_WORK = ""
                        Mojiretu = Trim(Races(i).Fuk3(n).Uma)
                        ' Each dash-separated part goes through StrMoji at width 2 before the
                        ' joined text goes through it again at width 6. For example, "1-5-12"
                        ' yields parts 1, 5 and 12.
                        Row = Split(Mojiretu, "-")
                        For j = LBound(Row) To UBound(Row)
                            Mojiretu = Trim(Row(j))
                            If Mojiretu <> "" Then
                                CSV_WORK = CSV_WORK & StrMoji(Mojiretu, 2)
                            End If
                        Next
                        CSV_WORK2 = CSV_WORK2 & " " & StrMoji(CSV_WORK, 6) & StrMoji(Races(i).Fuk3(n).Odds, 10)
                    End If
                Next n
                For n = 1 To 9                    '３連単
                    If Val(Races(i).Tan3(n).Uma) = 0 Then
                        CSV_WORK2 = CSV_WORK2 & Space(17)
                    Else
                        CSV_WORK = ""
                        Mojiretu = Trim(Races(i).Tan3(n).Uma)
                        Row = Split(Mojiretu, "-")
                        For j = LBound(Row) To UBound(Row)
                            Mojiretu = Trim(Row(j))
                            If Mojiretu <> "" Then
                                CSV_WORK = CSV_WORK & StrMoji(Mojiretu, 2)
                            End If
                        Next
                        CSV_WORK2 = CSV_WORK2 & " " & StrMoji(CSV_WORK, 6) & StrMoji(Races(i).Tan3(n).Odds, 10)
                    End If
                Next n
                ' Refund slots 1 to 9 are written, and slot 10 is not. A filled entry goes through
                ' StrFont at width 15 with no leading separator.
                For n = 1 To 9                    '返還
                    If Races(i).Henkan(n) = "" Then
                        CSV_WORK2 = CSV_WORK2 & Space(15)
                    Else
                        CSV_WORK2 = CSV_WORK2 & StrFont(Races(i).Henkan(n), 15)
                    End If
                Next n
                ' Every record ends with "z" after its last slot.
                sw2.WriteLine(CSV_WORK2 & "z")
            Next i
            sw2.Close()
            sw2.Dispose()
        End If

        ' Releases the race arrays before the method returns.
        Erase Races
    End Sub

    ''' <summary>
    ''' Removes every comma by joining the comma-split pieces. For example, "1,230" becomes "1230",
    ''' and text without a comma is returned unchanged.
    ''' </summary>
    Private Function ArrayCSV(ByVal Yomi As String) As String
        Dim Mojiretu As String = ""
        Dim ARRY() As String
        Dim itm As String

        If InStr(Yomi, ",") = 0 Then
            Mojiretu = Yomi
            Return Mojiretu
        End If

        ARRY = Yomi.Split(",")
        For Each itm In ARRY
            Mojiretu = Mojiretu & itm
        Next
        Return Mojiretu
    End Function

End Module
