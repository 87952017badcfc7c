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
    Private Shared ReadOnly Rank() As Integer = {0, 5, 1, 7, 3, 8, 2, 6, 4}
    ' Finishing order.
    Private Shared ReadOnly Place() As Integer = {6, 2, 4, 8, 1, 7, 3, 5}
    Private Shared ReadOnly Kisi() As String = {"佐藤", "鈴木", "▲山本"}
    Private Shared ReadOnly Chok() As String = {"田中", "伊藤"}

    Private ReadOnly Main As frmMain
    Private ReadOnly Den As frmDen

    Private Shared Function F2(h As Integer) As String
        Return h.ToString("00")
    End Function

    Private Shared Function N(x As Double, w As Integer) As String
        Return x.ToString("0.0").PadLeft(w)
    End Function

    Private Shared Function Bamei(h As Integer) As String
        Return "テストホース" & StrConv(h.ToString, VbStrConv.Wide)
    End Function

    ' Bytes 1-130 of every file: venue, race, runners, 回, 日, time, final flag, title, Sara/Kigo,
    ' Joken, Kyori, Turf, Tenki, Jotai, start.
    Private Shared Function Header(r As Integer, flag As String) As String
        Return StrFont("東京", 4) & F2(r) & "08" & "02" & "08" & "202405261530" & flag & StrFont("テスト特別", 30) &
            StrFont("サラ系3歳", 26) & StrFont("未勝利", 10) & "1600" & StrFont("芝", 10) & StrFont("晴", 8) & StrFont("良", 12) & "15:40"
    End Function

    Private Shared Sub WriteRace(f As String, r As Integer)
        Dim H = Enumerable.Range(1, 8)
        Dim Put = Sub(ext As String, x As String, w As Integer) IO.File.WriteAllText(f & ext, x.PadRight(w) & vbCrLf)
        Dim Odz = Header(r, "0") & Space(22)
        Put(".wak", Header(r, "0") & Space(42) & String.Concat(From a In H Select a & F2(a) & N(T(a), 6) & N(T(a) / 3, 6) & N(T(a) / 2, 6)) & Space(210) &
            String.Concat(From a In H, b In H Where a <= b Select " " & a & "-" & b & If(a < b, N(T(a) * T(b) / 3, 6), Space(6))), 912)
        Put(".uma", Odz & String.Concat(From a In H, b In H Where a < b Select " " & F2(a) & " " & F2(b) & N(T(a) * T(b) / 2, 6)), 1988)
        Put(".wide", Odz & String.Concat(From a In H, b In H Where a < b Select " " & F2(a) & " " & F2(b) & N(T(a) * T(b) / 6, 6) & N(T(a) * T(b) / 4, 6)), 2906)
        Put(".tan", Odz & String.Concat(From a In H, b In H Where a <> b Select " " & F2(a) & " " & F2(b) & N(T(a) * T(b) * 0.9 + T(a), 6)), 3824)
        Put(".fuk3", Odz & String.Concat(From a In H, b In H, c In H Where a < b And b < c Select " " & F2(a) & " " & F2(b) & " " & F2(c) & N(T(a) * T(b) * T(c) / 50, 6)), 12392)
        Put(".tan3", Odz & String.Concat(From a In H, b In H, c In H Where a <> b And b <> c And a <> c Select " " & F2(a) & " " & F2(b) & " " & F2(c) & N(T(a) * T(b) * T(c) / 10 + T(a), 8)), 83384)
        Put(".den", Header(r, " ") & String.Concat(From a In H Select "1" & a & F2(a) & StrFont(Bamei(a), 30) & StrFont("牡3", 6) & (470 + a) & "+  2" &
            StrFont(Kisi(a Mod 3), 20) & "57.0" & StrFont(Chok(a Mod 2), 30)), 1948)
        ' Results in finishing order, then the payout slots: 単, 複, 枠連 (none with 8 runners), 馬連,
        ' 馬単, ワイド, 3連複, 3連単; no refunds.
        Put(".sei2", Header(r, "1") & "1" & String.Concat(From i In H Select "  " & i.ToString.PadLeft(2) & F2(Place(i - 1)) & F2(Place(i - 1)) &
            StrFont(Bamei(Place(i - 1)), 30) & StrFont(If(i = 1, "1:35.0", "クビ"), 12)) & Space(500) &
            " 06       400" & Space(26) & " 06       150 02       110 04       180" & Space(26) & Space(45) & " 0206       500" & Space(30) &
            " 0602       900" & Space(75) & " 0206       200 0406       350 0204       260" & Space(90) & " 020406       700" & Space(68) &
            " 060204      2400" & Space(136), 1823)
    End Sub

    Public Sub New()
        Dim odz As String = IO.Path.Combine(IO.Path.GetTempPath(), "den" & Guid.NewGuid.ToString("N")) & "\"
        IO.Directory.CreateDirectory(odz & "2024")
        WriteRace(odz & "2024\東京20240526R01", 1)
        WriteRace(odz & "2024\東京20240526R02", 2)
        IO.File.WriteAllText(AppPath() & "JraDen2.txt",
            "01,01,東京,02回,08日,2024/05/26,10:00,20240525,日,3歳未勝利,,,芝,1600,8,,x" & vbCrLf &
            "01,02,東京,02回,08日,2024/05/26,10:30,20240525,日,4歳以上1勝クラス,テスト特別,,ダート,1400,8,,x" & vbCrLf)
        App設定.appSettings = New SetConfing
        App設定.OdzPath = odz
        PsCheck = False
        KisiSum = 0

        Main = Global.iPatodds2.My.MyProject.Forms.frmMain
        Main.Show()
        Main.DenMenu.PerformClick()
        Den = Global.iPatodds2.My.MyProject.Forms.frmDen
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Den.Close()
        Main.Close()
        IO.File.Delete(AppPath() & "JraDen2.txt")
    End Sub

    Private Shared Function Row(g As DataGridView, i As Integer) As String
        Return String.Join("|", From c As DataGridViewCell In g.Rows(i).Cells Select c.Value)
    End Function

    <Fact>
    Public Sub MainMenuOpensTheViewerOnTheMeetingsRaces()
        Assert.True(Den.Visible)
        Assert.Equal("オッズビュア", Den.Text)
        Assert.Equal(2, Den.DataGridView1.RowCount)
        Assert.Equal("東京|1|未勝利||1600|8|芝|10:00|終了|20240526", Row(Den.DataGridView1, 0))
        Assert.Equal("東京|2|1勝|テスト特別|1400|8|ダ|10:30|終了|20240526", Row(Den.DataGridView1, 1))

        Den.Location = New Point(40, 30)
        Den.Width = 900
        Den.Close()
        Main.DenMenu.PerformClick()
        Assert.Equal(New Point(40, 30), Global.iPatodds2.My.MyProject.Forms.frmDen.Location)
        Assert.Equal(900, Global.iPatodds2.My.MyProject.Forms.frmDen.Width)
    End Sub

End Class
