Imports Xunit
Imports iPatodds2

''' <summary>
''' The odds viewer (frmDen) on one meeting of two 8-runner races at 東京 on 2024/05/26: every odds
''' file, .den and .sei2 written below, KS loaded from JraDen2.txt by frmMain, the viewer opened
''' from frmMain's menu.
''' </summary>
Public Class ViewerTests
    Implements IDisposable

    ' Win odds of horses 1-8, so the favourites run 2, 6, 4, 8, 1, 7, 3, 5. Every other odds value
    ' grows with the product of its horses' win odds, so every per-horse ranking follows Rank.
    Private Shared ReadOnly T() As Double = {0, 12, 2.5, 35, 6.5, 80, 4, 20.5, 9}
    ''' <summary>
    ''' Rank(h) is h's favourite position, so lower T means better rank; T(2) = 2.5 gives rank 1,
    ''' and T(6) = 4 gives rank 2. Index 0 of T and Rank is unused.
    ''' </summary>
    Private Shared ReadOnly Rank() As Integer = {0, 5, 1, 7, 3, 8, 2, 6, 4}
    ' Finishing order.
    Private Shared ReadOnly Place() As Integer = {6, 2, 4, 8, 1, 7, 3, 5}
    ''' <summary>
    ''' Horse a gets Kisi(a Mod 3) and Chok(a Mod 2). The ▲ before 山本 is shown in its own column in
    ''' the entries grid.
    ''' </summary>
    Private Shared ReadOnly Kisi() As String = {"佐藤", "鈴木", "▲山本"}
    Private Shared ReadOnly Chok() As String = {"田中", "伊藤"}

    Private ReadOnly Main As frmMain
    Private ReadOnly Den As frmDen
    Private ReadOnly Odz As String = IO.Path.Combine(IO.Path.GetTempPath(), "den" & Guid.NewGuid.ToString("N")) & "\"

    Private Shared Function F2(h As Integer) As String
        Return h.ToString("00")
    End Function

    ''' <summary>
    ''' Fixed width with one decimal; for example, N(2.5, 6) gives "   2.5", and width 0 leaves no
    ''' padding.
    ''' </summary>
    Private Shared Function N(x As Double, w As Integer) As String
        Return x.ToString("0.0").PadLeft(w)
    End Function

    Private Shared Function Bamei(r As Integer, h As Integer) As String
        ' For example, race 2, horse 1 gives テスト２ホース１.
        Return StrConv("テスト" & r & "ホース" & h, VbStrConv.Wide)
    End Function

    ' Bytes 1-130 of every file: venue, race, runners, 回, 日, time, final flag, title, Sara/Kigo,
    ' Joken, Kyori, Turf, Tenki, Jotai, start.
    Private Shared Function Header(r As Integer, flag As String) As String
        ' Byte offsets: runners at 7-8, date and time at 13-24, the flag at 25, and the title at
        ' 26-55. The course text falls at 96-105, the bytes the win/place test reads with MidB.
        ' Odds files get flag "0", .den " ", and .sei2 "1".
        Return StrFont("東京", 4) & F2(r) & "08" & "02" & "08" & "202405261530" & flag & StrFont("テスト特別", 30) &
            StrFont("サラ系3歳", 26) & StrFont("未勝利", 10) & "1600" & StrFont("芝", 10) & StrFont("晴", 8) & StrFont("良", 12) & "15:40"
    End Function

    Private Shared Sub WriteRace(f As String, r As Integer)
        Dim H = Enumerable.Range(1, 8)
        ' Each file is one line padded on the right to a fixed width, plus a CRLF.
        Dim Put = Sub(ext As String, x As String, w As Integer) IO.File.WriteAllText(f & ext, x.PadRight(w) & vbCrLf)
        ' Hd is the 130-byte header plus 22 spaces, so each pool file's combinations start after
        ' byte 152.
        Dim Hd = Header(r, "0") & Space(22)
        ' The pair section runs a <= b; same-number pairs get six blank bytes, and for example 2-6
        ' gets 2.5 × 4 / 3 = 3.3.
        Put(".wak", Header(r, "0") & Space(42) & String.Concat(From a In H Select a & F2(a) & N(T(a), 6) & N(T(a) / 3, 6) & N(T(a) / 2, 6)) & Space(210) &
            String.Concat(From a In H, b In H Where a <= b Select " " & a & "-" & b & If(a < b, N(T(a) * T(b) / 3, 6), Space(6))), 912)
        ' 28 unordered pairs; for example, 2-6 gives 2.5 × 4 / 2 = 5.0.
        Put(".uma", Hd & String.Concat(From a In H, b In H Where a < b Select " " & F2(a) & " " & F2(b) & N(T(a) * T(b) / 2, 6)), 1988)
        Put(".wide", Hd & String.Concat(From a In H, b In H Where a < b Select " " & F2(a) & " " & F2(b) & N(T(a) * T(b) / 6, 6) & N(T(a) * T(b) / 4, 6)), 2906)
        ' 56 ordered pairs; adding T(a) makes a-b differ from b-a. For example, 6-2 gives 9 + 4 =
        ' 13.0, while 2-6 gives 11.5.
        Put(".tan", Hd & String.Concat(From a In H, b In H Where a <> b Select " " & F2(a) & " " & F2(b) & N(T(a) * T(b) * 0.9 + T(a), 6)), 3824)
        Put(".fuk3", Hd & String.Concat(From a In H, b In H, c In H Where a < b And b < c Select " " & F2(a) & " " & F2(b) & " " & F2(c) & N(T(a) * T(b) * T(c) / 50, 6)), 12392)
        ' 336 ordered trios with eight-byte values, since they run larger than the other pools.
        Put(".tan3", Hd & String.Concat(From a In H, b In H, c In H Where a <> b And b <> c And a <> c Select " " & F2(a) & " " & F2(b) & " " & F2(c) & N(T(a) * T(b) * T(c) / 10 + T(a) + T(b) / 2, 8)), 83384)
        Put(".den", Header(r, " ") & String.Concat(From a In H Select "1" & a & F2(a) & StrFont(Bamei(r, a), 30) & StrFont("牡3", 6) & (470 + a) & "+  2" &
            StrFont(Kisi(a Mod 3), 20) & "57.0" & StrFont(Chok(a Mod 2), 30)), 1948)
        ' Results in finishing order, then the payout slots: 単, 複, 枠連 (none with 8 runners), 馬連,
        ' 馬単, ワイド, 3連複, 3連単; no refunds.
        Put(".sei2", Header(r, "1") & "1" & String.Concat(From i In H Select "  " & i.ToString.PadLeft(2) & F2(Place(i - 1)) & F2(Place(i - 1)) &
            StrFont(Bamei(r, Place(i - 1)), 30) & StrFont(If(i = 1, "1:35.0", "クビ"), 12)) & Space(500) &
            " 06       400" & Space(26) & " 06       150 02       110 04       180" & Space(26) & Space(45) & " 0206       500" & Space(30) &
            " 0602       900" & Space(75) & " 0206       200 0406       350 0204       260" & Space(90) & " 020406       700" & Space(68) &
            " 060204      2400" & Space(136), 1823)
    End Sub

    ''' <summary>
    ''' The files are written before frmMain opens, because it loads KS from JraDen2.txt and the
    ''' menu click then opens the viewer on them.
    ''' </summary>
    Public Sub New()
        IO.Directory.CreateDirectory(Odz & "2024")
        WriteRace(Odz & "2024\東京20240526R01", 1)
        WriteRace(Odz & "2024\東京20240526R02", 2)
        IO.File.WriteAllText(AppPath() & "JraDen2.txt",
            "01,01,東京,02回,08日,2024/05/26,10:00,20240525,日,3歳未勝利,,,芝,1600,8,,x" & vbCrLf &
            "01,02,東京,02回,08日,2024/05/26,10:30,20240525,日,4歳以上1勝クラス,テスト特別,,ダート,1400,8,,x" & vbCrLf)
        App設定.appSettings = New SetConfing
        App設定.OdzPath = Odz
        PsCheck = False

        Main = Global.iPatodds2.My.MyProject.Forms.frmMain
        Main.Show()
        Main.DenMenu.PerformClick()
        Den = Global.iPatodds2.My.MyProject.Forms.frmDen
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Den.Close()
        Main.Close()
        IO.File.Delete(AppPath() & "JraDen2.txt")
        IO.Directory.Delete(Odz, True)
    End Sub

    ' A click on row r of grid g, as the user makes it.
    Private Shared Sub Click(g As DataGridView, r As Integer)
        ' Invoking the protected OnCellClick raises CellClick for column 0 of row r, just as a
        ' mouse click would, without needing screen coordinates.
        GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {New DataGridViewCellEventArgs(0, r)})
    End Sub

    Private Shared Function Row(g As DataGridView, i As Integer) As String
        ' String.Join turns a Nothing cell into an empty string, so blank cells show as "||" in
        ' the expected rows.
        Return String.Join("|", From c As DataGridViewCell In g.Rows(i).Cells Select c.Value)
    End Function

    <Fact>
    Public Sub MainMenuOpensTheViewerOnTheMeetingsRaces()
        Assert.True(Den.Visible)
        Assert.Equal("オッズビュア", Den.Text)
        Assert.Equal(2, Den.DataGridView1.RowCount)
        Assert.Equal("東京|1|未勝利||1600|8|芝|10:00|終了|20240526", Row(Den.DataGridView1, 0))
        ' This row shows 1400 and ダ from JraDen2.txt, although the race's file headers say 1600
        ' and 芝.
        Assert.Equal("東京|2|1勝|テスト特別|1400|8|ダ|10:30|終了|20240526", Row(Den.DataGridView1, 1))

        Den.Location = New Point(40, 30)
        Den.Width = 900
        Den.Close()
        Main.DenMenu.PerformClick()
        Assert.Equal(New Point(40, 30), Global.iPatodds2.My.MyProject.Forms.frmDen.Location)
        Assert.Equal(900, Global.iPatodds2.My.MyProject.Forms.frmDen.Width)
    End Sub

    ' Place (1-8) of horse h.
    Private Shared Function Chaku(h As Integer) As Integer
        ' For example, Chaku(6) = 1 and Chaku(5) = 8.
        Return Array.IndexOf(Place, h) + 1
    End Function

    ' A click on race 2 fills the horse table, the entries, the result, the payouts and the pair and
    ' trio tables.
    <Fact>
    Public Sub ChosenRaceFillsEveryGrid()
        Click(Den.DataGridView1, 1)
        With Den.DataGridView2
            Assert.Equal(8, .RowCount)
            For h = 1 To 8
                ' No, win odds, then the win, 馬連, ワイド and 馬単 ranks; 着; win and place odds;
                ' win and place ranks; the next favourite's win odds over this one's.
                Dim nx As Integer = Array.IndexOf(Rank, Rank(h) + 1)
                ' Val turns the padded texts into numbers, since the grid holds numbers; every
                ' pool rank equals Rank(h) because all odds grow with the win odds.
                Assert.Equal(String.Join("|", h, T(h), Rank(h), Rank(h), Rank(h), Rank(h), Chaku(h), Val(N(T(h), 6)), Val(N(T(h) / 3, 6)), Val(N(T(h) / 2, 6)),
                                         Rank(h), Rank(h), If(nx < 0, "", Val((T(nx) / T(h)).ToString("0.00")))),
                             String.Join("|", {0, 1, 2, 3, 4, 5, 10, 11, 12, 13, 14, 15, 16}.Select(Function(c) .Item(c, h - 1).Value)))
                Assert.Equal(Bamei(2, h), .Item(6, h - 1).Value)
            Next
        End With

        Assert.Equal(8, Den.DataGridView3.RowCount)
        ' Horse 1: 12 / 3 = 4.0 and 12 / 2 = 6.0, jockey Kisi(1) = 鈴木, and weight 470 + 1.
        Assert.Equal("01|テスト２ホース１|鈴木||57.0|471|2|12.0|4.0|6.0|牡3|5|クビ|01", Row(Den.DataGridView3, 0))
        Assert.Equal("02|テスト２ホース２|山本|▲|57.0|472|2|2.5|" & N(2.5 / 3, 0) & "|" & N(1.25, 0) & "|牡3|2|クビ|02", Row(Den.DataGridView3, 1))

        Assert.Equal(Enumerable.Range(1, 8).Select(Function(i) i & "|" & F2(Place(i - 1)) & "|" & Bamei(2, Place(i - 1)) & "|" & If(i = 1, "1:35.0", "クビ") & "|"),
                     Enumerable.Range(0, Den.DataGridView17.RowCount).Select(Function(i) Row(Den.DataGridView17, i)))

        ' The 枠連 slot is blank, so no row is shown for it; the rows follow the slot order of the
        ' .sei2 file.
        Assert.Equal({"単勝|06|400", "複勝|06|150", "複勝|02|110", "複勝|04|180", "馬連|02-06|500", "馬単|06-02|900", "ワイド|02-06|200", "ワイド|04-06|350",
                      "ワイド|02-04|260", "３連複|02-04-06|700", "３連単|06-02-04|2400"},
                     Enumerable.Range(0, Den.DataGridView18.RowCount).Select(Function(i) Row(Den.DataGridView18, i)))

        Dim Nos = Enumerable.Range(1, 8)
        Dim Pairs = (From a In Nos, b In Nos Where a < b Select a, b).ToArray
        Assert.Equal(28, Den.DataGridView6.RowCount)
        For i = 0 To 27
            Dim a = Pairs(i).a, b = Pairs(i).b
            ' Columns 5 and 6 are 馬単 both ways: a-b adds T(a), and b-a adds T(b).
            Assert.Equal({"( " & F2(Rank(a)) & "-" & F2(Rank(b)) & " )", F2(a) & "-" & F2(b), N(T(a) * T(b) / 2, 6), N(T(a) * T(b) / 6, 6),
                          N(T(a) * T(b) * 0.9 + T(a), 6), N(T(a) * T(b) * 0.9 + T(b), 6), N(T(a) * T(b) / 3, 6)},
                         {1, 2, 3, 4, 5, 6, 7}.Select(Function(c) Den.DataGridView6.Item(c, i).Value))
        Next
        Dim Trios = (From a In Nos, b In Nos, c In Nos Where a < b And b < c Select {a, b, c}).ToArray
        ' Tan3 gives the 3連単 odds of trio u taken in the order x, y, z, so the six calls cover
        ' every permutation.
        Dim Tan3 = Function(u() As Integer, x As Integer, y As Integer, z As Integer) N(T(u(x)) * T(u(y)) * T(u(z)) / 10 + T(u(x)) + T(u(y)) / 2, 8)
        Assert.Equal(56, Den.DataGridView7.RowCount)
        For i = 0 To 55
            Dim u = Trios(i)
            Assert.Equal({String.Join("-", u.Select(AddressOf F2)), N(T(u(0)) * T(u(1)) * T(u(2)) / 50, 6), Tan3(u, 0, 1, 2), Tan3(u, 0, 2, 1), Tan3(u, 1, 0, 2),
                          Tan3(u, 1, 2, 0), Tan3(u, 2, 0, 1), Tan3(u, 2, 1, 0)},
                         {2, 3, 4, 5, 6, 7, 8, 9}.Select(Function(c) Den.DataGridView7.Item(c, i).Value))
        Next
    End Sub

    <Fact>
    Public Sub HorseClickFillsTheKeyHorseTables()
        Click(Den.DataGridView1, 0)
        ' Row 5 is horse 6, whose win odds are 4, which is why the factor 4 appears throughout the
        ' expected values.
        Click(Den.DataGridView2, 5)
        Assert.Same(Den.TabPage6, Den.TabControl2.SelectedTab)
        With Den.DataGridView4
            Assert.Equal(8, .RowCount)
            For u = 1 To 8
                If u <> 6 Then
                    Assert.Equal({u, "( 02-" & F2(Rank(u)) & " )", UmaStr2(6, u), N(4 * T(u) / 2, 6), N(4 * T(u) / 6, 6), N(4 * T(u) * 0.9 + 4, 6), N(4 * T(u) * 0.9 + T(u), 6)},
                                 {0, 1, 2, 3, 4, 5, 6}.Select(Function(c) .Item(c, u - 1).Value))
                End If
            Next
        End With
        ' The seven horses other than 6 give 21 pairs.
        Dim Others = {1, 2, 3, 4, 5, 7, 8}
        Dim Pairs = (From u In Others, s In Others Where u < s Select u, s).ToArray
        Assert.Equal(21, Den.DataGridView5.RowCount)
        For k = 0 To 20
            Dim u = Pairs(k).u, s = Pairs(k).s
            ' Column 4 is the order 6, u, s, while column 9 is s, u, 6.
            Assert.Equal({UmaStr3(6, u, s), N(4 * T(u) * T(s) / 50, 6), N(4 * T(u) * T(s) / 10 + 4 + T(u) / 2, 8), N(4 * T(u) * T(s) / 10 + T(s) + T(u) / 2, 8)},
                         {2, 3, 4, 9}.Select(Function(c) Den.DataGridView5.Item(c, k).Value))
        Next
    End Sub

    <Fact>
    Public Sub JockeyTabListsJockeysAndTrainers()
        Den.TabControl1.SelectedTab = Den.TabPage20
        ' Counts span both races: 鈴木 rides horses 1, 4 and 7 in each, giving 6; 佐藤 rides horses 3
        ' and 6, giving 4. 田中 trains the even horses and 伊藤 the odd ones, giving 8 each.
        Assert.Equal({"001|鈴木|006", "002|山本|006", "003|佐藤|004"}, Enumerable.Range(0, Den.DataGridView20.RowCount).Select(Function(i) Row(Den.DataGridView20, i)))
        Assert.Equal({"001|田中|008", "002|伊藤|008"}, Enumerable.Range(0, Den.DataGridView21.RowCount).Select(Function(i) Row(Den.DataGridView21, i)))
    End Sub

    ' Each history row: date, venue, race, horse, its win rank and place, jockey and trainer.
    Private Shared Function History(g As DataGridView) As String()
        Return Enumerable.Range(0, g.RowCount).Select(Function(i) String.Join("|", {0, 1, 2, 7, 9, 10, 12, 13, 18}.Select(Function(c) g.Item(c, i).Value))).ToArray
    End Function

    Private Shared Function Runs(h() As Integer) As String()
        ' Builds the expected history rows of horses h in both races, with ▲ in its own field
        ' where u Mod 3 = 2.
        Return (From r In {1, 2}, u In h Select "20240526|東京|" & F2(r) & "|" & F2(u) & "|" & Rank(u) & "|" & Chaku(u) & "|" &
                    If(u Mod 3 = 2, "▲", "") & "|" & Kisi(u Mod 3).Replace("▲", "") & "|" & Chok(u Mod 2)).ToArray
    End Function

    <Fact>
    Public Sub JockeyClickShowsTheJockeysRides()
        Den.TabControl1.SelectedTab = Den.TabPage20
        Click(Den.DataGridView20, 1)
        Assert.Equal(5, Den.TabControl2.SelectedIndex)
        ' Both sides are sorted, so the grid's row order is not checked.
        Assert.Equal(Runs({2, 5, 8}).OrderBy(Function(x) x), History(Den.DataGridView8).OrderBy(Function(x) x))
    End Sub

    <Fact>
    Public Sub TrainerClickShowsTheTrainersRunners()
        Den.TabControl1.SelectedTab = Den.TabPage20
        Click(Den.DataGridView21, 1)
        Assert.Equal(6, Den.TabControl2.SelectedIndex)
        ' Row 1 is 伊藤, who trains horses 1, 3, 5 and 7.
        Assert.Equal(Runs({1, 3, 5, 7}).OrderBy(Function(x) x), History(Den.DataGridView9).OrderBy(Function(x) x))
    End Sub

End Class
