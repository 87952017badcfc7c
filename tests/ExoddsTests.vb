Imports Xunit
Imports Exodds2

' The programs' forms share one WinForms under Mono, which breaks when two test classes drive it at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ExoddsTests
    Implements IDisposable

    Private Shared ReadOnly Made As New List(Of String)

    ' Forms left to the finalizer stop the runner under Mono.
    Public Sub Dispose() Implements IDisposable.Dispose
        Global.Exodds2.My.MyProject.Forms.frmMain.Dispose()
        Global.Exodds2.My.MyProject.Forms.frmSet.Dispose()
        Made.ForEach(Sub(d) IO.Directory.Delete(d, True))
        Made.Clear()
    End Sub

    Private Shared Function TempDir() As String
        Dim d As String = IO.Path.Combine(IO.Path.GetTempPath(), "exo" & Guid.NewGuid.ToString("N")) & "\"
        IO.Directory.CreateDirectory(d)
        Made.Add(d)
        Return d
    End Function

    ' Odds right-aligned in w bytes; horse numbers " 01-02-03" as the pair and triple slots hold them.
    Private Shared Function O(x As Double, Optional w As Integer = 6) As String
        Return StrMoji(x.ToString("0.0"), w)
    End Function
    Private Shared Function P(ParamArray u() As Integer) As String
        Return " " & String.Join("-", u.Select(Function(x) x.ToString("00")))
    End Function

    ' Bytes 1-130 of every race file: n runners, snapshot s at 15:00 or 15:40, not final.
    Private Shared Function Head(base As String, s As Integer, n As Integer) As String
        Return StrFont(Left(base, 2), 4) & Right(base, 2) & n.ToString("00") & "0212" & Mid(base, 3, 8) & If(s = 1, "1500", "1540") & "0" &
            StrFont("日本ダービー", 30) & StrFont("サラ系３歳", 26) & StrFont("G1 ｵｰﾌﾟﾝ", 10) & "2400" & StrFont("芝", 10) &
            StrFont("晴", 8) & StrFont("良", 12) & "15:40"
    End Function

    ' The eight files of race base (e.g. 東京20240526R11) with two snapshot lines each. Odds tell
    ' their horses and snapshot: pair 1-2 is 12.s, triple 1-2-3 is 123.s, wide high adds 100.
    ' Runner 8 has no place-low odds. With 9 runners, 8 and 9 share bracket 8; the other
    ' same-bracket pairs are blank.
    Private Shared Sub WriteRace(folder As String, base As String, n As Integer)
        Dim r = Enumerable.Range(1, n), w = Enumerable.Range(1, 8)
        Dim Body As New Dictionary(Of String, Func(Of Integer, String)) From {
            {".wak", Function(s) Space(42) & String.Concat(r.Select(Function(i) Math.Min(i, 8) & i.ToString("00") & O(i + s / 10) & If(i = 8, Space(6), O(1 + i / 10)) & O(2 + i / 10))).PadRight(378) &
                String.Concat(From a In w From b In w Where a <= b Select If(a = b And a <= 16 - n, Space(10), " " & a & "-" & b & O(10 * a + b + s / 10))).PadRight(362)},
            {".uma", Function(s) Space(22) & String.Concat(From a In r From b In r Where a < b Select P(a, b) & O(10 * a + b + s / 10)).PadRight(1836)},
            {".wide", Function(s) Space(22) & String.Concat(From a In r From b In r Where a < b Select P(a, b) & O(10 * a + b + s / 10) & O(100 + 10 * a + b + s / 10)).PadRight(2754)},
            {".tan", Function(s) Space(22) & String.Concat(From a In r From b In r Where a <> b Select P(a, b) & O(10 * a + b + s / 10)).PadRight(3672)},
            {".fuk3", Function(s) Space(22) & String.Concat(From a In r From b In r From c In r Where a < b And b < c Select P(a, b, c) & O(100 * a + 10 * b + c + s / 10)).PadRight(12240)},
            {".tan3", Function(s) Space(22) & String.Concat(From a In r From b In r From c In r Where a <> b And b <> c And a <> c Select P(a, b, c) & O(100 * a + 10 * b + c + s / 10, 8)).PadRight(83232)},
            {".den", Function(s) String.Concat(r.Select(Function(i) "1" & i & i.ToString("00") & StrFont("ウマ" & i, 30) & "牡3   480+2  " & StrFont("騎手" & i, 20) & "57.0" & StrFont("調教師" & i, 30))) & Space(1818 - 101 * n)},
            {".sei2", Function(s) "1" & String.Concat(r.Select(Function(i) "  " & i.ToString("00") & i.ToString("00") & i.ToString("00") & StrFont("ウマ" & i, 30) & "2:24.0      ")) & Space(900 - 50 * n) &
                (P(1) & StrMoji("210", 10)).PadRight(149) & (" 0102" & StrMoji("1,230", 10)).PadRight(355) & (" 010203" & StrMoji("12,340", 10)).PadRight(288)}}
        For Each f In Body
            IO.File.WriteAllText(folder & base & f.Key, String.Concat({1, 2}.Select(Function(s) Head(base, s, n) & f.Value(s) & vbCrLf)))
        Next
    End Sub

    ' Three races under OdzPath\2024\ (9 runners in R01, else 8), the main window set up by Main,
    ' the list filled for 05/26.
    Private Shared Function Start() As frmMain
        OdzPath = TempDir()
        xlsPath = TempDir()
        IO.Directory.CreateDirectory(OdzPath & "2024")
        For Each base In {"東京20240525R11", "東京20240526R01", "東京20240526R11"}
            WriteRace(OdzPath & "2024\", base, If(base.EndsWith("R01"), 9, 8))
        Next
        オープン.Main()
        Dim frm = Global.Exodds2.My.MyProject.Forms.frmMain
        frm.Show()
        frm.NumericUpDown1.Value = 2024
        frm.ToolStripComboBox1.SelectedIndex = 5
        frm.ToolStripComboBox2.SelectedIndex = 26
        frm.ToolStripComboBox3.SelectedIndex = 5
        frm.ToolStripComboBox4.SelectedIndex = 26
        frm.ToolStripButton1.PerformClick()
        Return frm
    End Function

    Private Shared Function Book(file As String) As Microsoft.Office.Interop.Excel.Workbook
        Return New Microsoft.Office.Interop.Excel.Application().Workbooks.Open(xlsPath & "2024\" & file)
    End Function

    Private Shared Function Cells(sheet As Microsoft.Office.Interop.Excel.Worksheet, ParamArray a() As String) As String()
        Return a.Select(Function(x) CStr(sheet.Range(x).Value)).ToArray()
    End Function

    <Fact>
    Public Sub SettingsDialogOpensWithoutSettingsAndItsFoldersAreUsedNextStart()
        Dim odz As String = TempDir(), xls As String = TempDir(), shown As Integer = 0
        IO.File.Delete(AppPath() & "Exodds2.ini.config")
        ' iPatodds2's settings without a dirOdz leave the folders to the dialog too.
        IO.File.WriteAllText(AppPath() & "iPatodds2.ini.config", "<SetConfing />")
        Dim dlg = Global.Exodds2.My.MyProject.Forms.frmSet
        AddHandler dlg.VisibleChanged, Sub()
                                           If Not dlg.Visible Then Exit Sub
                                           shown += 1
                                           dlg.TextBox1.Text = odz
                                           dlg.TextBox2.Text = xls
                                           dlg.OK_Button.PerformClick()
                                       End Sub
        Confing_Open()
        OdzPath = ""
        xlsPath = ""
        Confing_Open()
        IO.File.Delete(AppPath() & "iPatodds2.ini.config")
        Assert.Equal(1, shown)
        Assert.Equal({odz, xls}, {OdzPath, xlsPath})
    End Sub

    <Fact>
    Public Sub RaceListHoldsTheRacesOfTheChosenDays()
        Dim frm = Start()
        Assert.Equal({"東京20240526", "01", "20240526", "東京20240526R01", "02回12日", "日本ダービー", "サラ系３歳 G1 ｵｰﾌﾟﾝ", "202405260501"},
                     frm.ListView1.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(x) x.Text))
        Assert.Equal({"東京20240526R01", "東京20240526R11"}, frm.ListView1.Items.Cast(Of ListViewItem).Select(Function(x) x.SubItems(3).Text))

        frm.ToolStripComboBox2.SelectedIndex = 25
        frm.ToolStripComboBox4.SelectedIndex = 25
        frm.ToolStripButton1.PerformClick()
        Assert.Equal("東京20240525R11", frm.ListView1.Items.Cast(Of ListViewItem).Single().SubItems(3).Text)
        frm.ToolStripComboBox1.SelectedIndex = 6
        frm.ToolStripComboBox3.SelectedIndex = 6
        frm.ToolStripButton1.PerformClick()
        Assert.Equal(0, frm.ListView1.Items.Count)
    End Sub

    <Fact>
    Public Sub LatestOddsSheetHoldsOddsResultsAndGridsAndIsSaved()
        Dim frm = Start()
        IO.File.Delete(OdzPath & "2024\東京20240526R01.wak")
        frm.CheckBox1.Checked = True
        frm.CheckBox2.Checked = False
        For Each it As ListViewItem In frm.ListView1.Items
            it.Checked = True
        Next
        Excel_JRA_Odds()

        Assert.All(frm.ListView1.Items.Cast(Of ListViewItem), Sub(x) Assert.False(x.Checked))
        Dim b = Book("東京20240526.xlsx")
        Assert.Equal(12, b.Worksheets.Count)
        Assert.Equal({"1R", Nothing}, {b.Sheets(1).Name, CStr(b.Sheets(1).Range("A1").Value)})
        Dim s = b.Sheets(11)
        Assert.Equal({"11R", "東京", "2024年 05月 26日 02回 12日", "15:40現在", "日本ダービー", "芝 2400"}, Cells(s, "A1", "B1", "C1", "A2", "M1", "H2"))
        ' Runner 1 and 8: number, name and jockey (left halves of merged pairs), win odds, the win
        ' ratio to the next favourite; runner 7 has no place-low ratio to runner 8's missing odds.
        Assert.Equal({"01", "ウマ1", "騎手1 ", "   1.2", "1.83", "08", "   8.2", Nothing}, Cells(s, "B4", "C4", "E4", "K4", "P4", "B11", "K11", "Q10"))
        ' Results and payouts, with no 返還 row for the blank refund slots.
        Assert.Equal({"1", "単勝", "01", "       210", "馬連", " 01-02", "３連単", " 01-02-03", Nothing}, Cells(s, "S4", "Z4", "AA4", "AB4", "Z5", "AA5", "Z6", "AA6", "Z7"))
        ' Grids: 枠連 from row 14, 馬連 25, ワイドL 36, ワイドH 47, 馬単 58, 3連複 blocks from 69; no 3連単.
        Assert.Equal({"枠連", "  12.2", "馬連", "  12.2", "  12.2", Nothing, "ワイドL", "  12.2", "ワイドH", " 112.2", "馬単", "  12.2", "  21.2"},
                     Cells(s, "A14", "B16", "A25", "B27", "C26", "B26", "A36", "B38", "A47", "B49", "A58", "B60", "C59"))
        Assert.Equal({"No 01", "３連複", " 123.2", "No 08", " 678.2", Nothing}, Cells(s, "A68", "A69", "C72", "A145", "G153", "A157"))
    End Sub

    <Fact>
    Public Sub TimeSeriesBookHasASheetPerBetTypeAndAColumnPerSnapshot()
        Dim frm = Start()
        frm.CheckBox1.Checked = True
        frm.CheckBox2.Checked = True
        For Each it As ListViewItem In frm.ListView1.Items
            it.Checked = True
        Next
        Excel_JRA_Odds_RTD()

        Dim b = Book("東京20240526R11.xlsx")
        Assert.Equal({"単複", "枠連", "馬連", "ワイド", "馬単", "３連複", "３連単"}, Enumerable.Range(1, 7).Select(Function(i) b.Sheets(i).Name))
        Assert.Equal({"11R", " 15:00", " 15:40", "   1.1", "   1.2", "   8.2", Nothing}, Cells(b.Sheets(1), "A1", "C3", "D3", "C4", "D4", "D11", "E4"))
        ' 枠連 of the 9 runners of R01: the odds of pair 1-2 stand beside its labels, below the blank 1-1.
        Assert.Equal({"1", "2", "  12.1", "  12.2"}, Cells(Book("東京20240526R01.xlsx").Sheets(2), "A5", "B5", "C5", "D5"))
        Assert.Equal({"01", "02", "  12.1", "  12.2", "07", "08", "  78.2"}, Cells(b.Sheets(3), "A4", "B4", "C4", "D4", "A31", "B31", "D31"))
        Assert.Equal({"  12.1"}, Cells(b.Sheets(4), "C4"))
        Assert.Equal({"02", "01", "  21.2"}, Cells(b.Sheets(5), "A11", "B11", "D11"))
        Assert.Equal({"01", "02", "03", " 123.1", " 123.2", "08", "07", "06", "   876.2"}, Cells(b.Sheets(6), "A4", "B4", "C4", "D4", "E4").Concat(Cells(b.Sheets(7), "A339", "B339", "C339", "E339")))
    End Sub

    ' A folder holding R01 (9 runners) and R11 (8 runners, G1) as WriteRace writes them.
    Private Shared Function TwoRaces() As String
        Dim d As String = TempDir()
        WriteRace(d, "東京20240526R01", 9)
        WriteRace(d, "東京20240526R11", 8)
        Return d
    End Function

    ' Exodds2's readers on the two races.
    <Fact>
    Public Sub ExoddsReadersTakeTheChosenSnapshotAndAnswerForTheFileLoaded()
        Dim d As String = TwoRaces()
        Dim f As String = d & "東京20240526R11"
        ' A manual time before 15:00 stops at the 15:00 snapshot; Grade after another getter is the race's.
        Dim t2 As New pTan2, t3 As New pTan3, um As New pUma, f3 As New pFuk3
        t2.Pat_Time(f & ".tan", "202405261400")
        t3.Pat_Time(f & ".tan3", "202405261400")
        um.Pat_Time(f & ".uma", "202405261400")
        f3.Pat_Time(f & ".fuk3", "202405261400")
        Assert.Equal({"15:00", "G1", "15:00", "G1", "15:00", "G1", "15:00", "G1"}, {t2.OddsTime, t2.Grade, t3.OddsTime, t3.Grade, um.OddsTime, um.Grade, f3.OddsTime, f3.Grade})
        ' Loaded again, the trio offsets start afresh; ranked by their odds with axis 8, the others follow 8 in order.
        f3.Pat_Odds(f & ".fuk3")
        f3.Odds_Ninki(8)
        t3.Odds_Ninki(8)
        Assert.Equal(" 234.2", f3.Odds(2, 3, 4))
        Assert.Equal({8, 1, 2, 3, 4, 5, 6, 7, 8, 1, 2, 3, 4, 5, 6, 7}, Enumerable.Range(1, 16).Select(Function(i) If(i <= 8, f3.RankUma(i), t3.RankUma(i - 8))))

        ' pTan reads pair 1-2's odds whole; pWak's pair sort is reachable and, over two races, leaves
        ' no win ratio to the last favourite.
        Dim tn As New pTan, wk As New pWak
        tn.Pat_Odds(f & ".wak")
        wk.Pat_Odds(d & "東京20240526R01.wak")
        wk.Odds_Ninki_Sort()
        wk.Pat_Odds(f & ".wak")
        wk.Odds_Ninki_Sort()
        Assert.Equal({"  12.2", "G1", "1", "2", "G1", Nothing}, {tn.Wak2(1, 2), tn.Grade, CStr(wk.SrtWak1(1)), CStr(wk.SrtWak2(1)), wk.Grade, wk.SrtTanSisu(8)})

        ' Not graded: Grade is empty after another getter. A pair without odds sorts last.
        For Each ext In {".wak", ".tan"}
            IO.File.WriteAllText(f & ext, IO.File.ReadAllText(f & ext).Replace("G1 ｵｰﾌﾟﾝ", "3歳ｵｰﾌﾟﾝ").Replace(" 01-02  12.2", " 01-02      "))
        Next
        tn.Pat_Odds(f & ".wak")
        t2.Pat_Odds(f & ".tan")
        t2.Odds_Ninki_Sort()
        Assert.Equal({"15:40", "", "15:40", "", "13.2", "99999.9"}, {tn.OddsTime, tn.Grade, t2.OddsTime, t2.Grade, t2.SrtOdds(1), t2.SrtOdds(56)})

        ' A missing file after a loaded one leaves nothing of it.
        Dim sei As New pSei
        sei.Pat_Sei(f & ".sei2")
        sei.Pat_Sei(f & ".none")
        Assert.Equal({"False", ""}, {CStr(sei.FileExists), sei.Tosu})

        ' A payout line ending in CRLF: 回 and 日 after the venue, the 3連単 payout whole.
        IO.File.WriteAllText(d & "東京20240526.pay", StrFont("東京", 4) & "0212" & "20240526" & Space(504) & " 010203" & StrMoji("12,340", 10) & Space(300) & vbCrLf)
        Dim py As New pPay
        py.Pat_Pay(d & "東京20240526.pay", 1)
        Assert.Equal({"02", "12", "01-02-03", "    12,340"}, {py.Kaiji, py.Nichi, py.Tan3(1), py.Tan3Pay(1)})
    End Sub

    ' iPatodds2's readers, which add the extension themselves, on the same files.
    <Fact>
    Public Sub IPatoddsReadersTakeTheChosenSnapshotAndAnswerForTheFileLoaded()
        Dim d As String = TwoRaces()
        Dim f As String = d & "東京20240526R11"
        Dim t2 As New iPatodds2.pTan2, t3 As New iPatodds2.pTan3, um As New iPatodds2.pUma, f3 As New iPatodds2.pFuk3, wd As New iPatodds2.pWide
        t2.Pat_Time(f, "202405261400")
        t3.Pat_Time(f, "202405261400")
        um.Pat_Time(f, "202405261400")
        f3.Pat_Time(f, "202405261400")
        wd.Pat_Time(f, "202405261400")
        ' Week leaves the date in the getters' shared text (OddsTime would need the meetings loaded).
        Dim W As String = New Date(2024, 5, 26).ToString("ddd")
        Assert.Equal({"1500", W, "G1", "1500", W, "G1", "1500", W, "G1", "1500", W, "G1", "1500", W, "G1"},
                     {t2.GetOdds, t2.Week, t2.Grade, t3.GetOdds, t3.Week, t3.Grade, um.GetOdds, um.Week, um.Grade, f3.GetOdds, f3.Week, f3.Grade, wd.GetOdds, wd.Week, wd.Grade})
        t3.Odds_Ninki(8)
        Assert.Equal({8, 1, 2, 3, 4, 5, 6, 7}, Enumerable.Range(1, 8).Select(Function(i) t3.RankUma(i)))

        ' Pair 1-2's odds whole; the bracket pair sort reachable; over two races no win ratio to the
        ' last favourite.
        Dim tn As New iPatodds2.pTan, wk As New iPatodds2.pWak
        tn.Pat_Odds(f)
        wk.Pat_Odds(d & "東京20240526R01")
        wk.Odds_Ninki_Sort()
        wk.Pat_Odds(f)
        wk.Odds_Ninki_Sort()
        Assert.Equal({"  12.2", "G1", "1", "2", Nothing}, {tn.Wak2(1, 2), tn.Grade, CStr(wk.SrtWak1(1)), CStr(wk.SrtWak2(1)), wk.SrtTanSisu(8)})

        For Each ext In {".wak", ".tan"}
            IO.File.WriteAllText(f & ext, IO.File.ReadAllText(f & ext).Replace("G1 ｵｰﾌﾟﾝ", "3歳ｵｰﾌﾟﾝ").Replace(" 01-02  12.2", " 01-02      "))
        Next
        tn.Pat_Odds(f)
        wk.Pat_Odds(f)
        t2.Pat_Odds(f)
        t2.Odds_Ninki_Sort()
        Assert.Equal({W, "", W, "", "13.2", "99999.9"}, {tn.Week, tn.Grade, wk.Week, wk.Grade, t2.SrtOdds(1), t2.SrtOdds(56)})

        Dim sei As New iPatodds2.pSei, den As New iPatodds2.pDen
        sei.Pat_Sei(f)
        den.Pat_Den(f)
        sei.Pat_Sei(f & "x")
        den.Pat_Den(f & "x")
        Assert.Equal({False, False}, {sei.FileExists, den.FileExists})
        Assert.Equal({"", ""}, {sei.Tosu, den.Bamei(1)})

        IO.File.WriteAllText(d & "東京20240526.pay2", StrFont("東京", 4) & "0212" & "20240526" & " 11R" & Space(504) & " 010203" & StrMoji("12,340", 10) & Space(300) & vbCrLf)
        Dim py As New iPatodds2.pPay
        py.Pat_Pay(d & "東京20240526", 1)
        Assert.Equal({"02", "12", "01-02-03", "    12,340"}, {py.Kaiji, py.Nichi, py.Tan3(1), py.Tan3Pay(1)})
    End Sub

End Class
