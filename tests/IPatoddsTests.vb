Imports Xunit
Imports iPatodds2

Public Class IPatoddsTests
    Implements IDisposable

    Private ReadOnly odz As String = IO.Path.Combine(IO.Path.GetTempPath(), "ipat" & Guid.NewGuid.ToString("N")) & "\"

    Public Sub Dispose() Implements IDisposable.Dispose
        If IO.Directory.Exists(odz) Then IO.Directory.Delete(odz, True)
    End Sub

    ' One meeting, 東京 2回8日 2024/05/26, twelve races of 8 runners, read by frmMain at load.
    Private Function ShowMeeting() As frmMain
        IO.Directory.CreateDirectory(odz & "2024")
        IO.File.WriteAllText(AppPath() & "JraDen2.txt", String.Concat(Enumerable.Range(1, 12).Select(
            Function(r) "01," & r.ToString("00") & ",東京,02回,08日,2024/05/26,10:00,20240525,日,3歳未勝利,,,芝,1600,8,,x" & vbCrLf)))
        App設定.appSettings = New SetConfing
        App設定.OdzPath = odz
        PsCheck = False
        Dim frm = Global.iPatodds2.My.MyProject.Forms.frmMain
        frm.Show()
        IO.File.Delete(AppPath() & "JraDen2.txt")
        Return frm
    End Function

    ' Bytes 1-130 that every race file starts with: venue, race, runners, 回, 日, yyyyMMddHHmm, final
    ' flag, title, Sara, Kigo, Joken, Kyori, Turf, Tenki and Jotai, start time.
    Private Shared Function Header(flag As String) As String
        Return StrFont("東京", 4) & "01080208202405261000" & flag & StrFont("テスト特別", 30) & StrFont("サラ系3歳", 10) &
            Space(16) & StrFont("未勝利", 10) & "1600" & StrFont("芝", 10) & Space(20) & "10:00"
    End Function

    <Fact>
    Public Sub LicenceGateStaysClosedWithoutRegistration()
        ' The keys the code ships have all expired, so even a LoginID equal to one is refused.
        inf.LoginID = Pat_Number_Velvet_2022()
        Assert.False(Pat_Number_Check())
    End Sub

    <Fact>
    Public Sub MeetingListAndStatusGridFromJraDen2()
        IO.Directory.CreateDirectory(odz & "2024")
        IO.File.WriteAllText(odz & "2024\東京20240526R01.wak", "x" & vbCrLf)
        Dim frm = ShowMeeting()
        Assert.Equal({"全馬場", "東京０８日 05/26 (日)"}, frm.CheckedListBox2.Items.Cast(Of String))
        Assert.Equal("2024/05/26", KS(1).Today)
        Assert.Equal("3歳未勝利", KS(1).Label(12))
        Assert.Equal("08頭", KS(1).Tosu(12))

        frm.ToolStripComboBox8.SelectedIndex = 1
        Assert.Equal("×", frm.DataGridView1.Item(0, 0).Value)
        Assert.Equal("", frm.DataGridView1.Item(1, 0).Value)

        ' A file without its last line break, the first meeting held today; then no file at a first start.
        IO.File.WriteAllText(AppPath() & "JraDen2.txt", "01,01,東京,02回,08日," & Today.ToString("yyyy/MM/dd") & ",10:00,,日,,,,,,,,x" & vbCrLf &
            "02,01,京都,02回,08日," & Today.AddDays(1).ToString("yyyy/MM/dd") & ",10:00,,月,,,,,,,,x")
        KAISAI_FILE()
        IO.File.Delete(AppPath() & "JraDen2.txt")
        Assert.Equal(2, KsSum)
        Assert.Equal(Today.ToString("yyyy/MM/dd"), KsDate)
        KS = Nothing
        KAISAI_FILE()
        Assert.Equal(0, KsSum)
        frm.Close()
    End Sub

    <Fact>
    Public Sub PatFilesFromOneMeeting()
        ShowMeeting().Close()
        Dim den As String = Header("1"), wak As String = Header("1") & "  " & "   1234567   2345678   3456789   7080900"
        For h = 1 To 8
            den &= "1" & h & h.ToString("00") & StrFont("ウマ" & h, 30) & StrFont("牡3", 6) & "480-  2" & StrFont("騎手" & h, 20) & "57.0" & StrFont("調教師", 30)
            wak &= h & h.ToString("00") & (h + 0.5).ToString("0.0").PadLeft(6) & "   1.1   1.5"
        Next
        den &= Space(10 * 101)
        wak &= Space(10 * 21)
        For w1 = 1 To 8
            For w2 = w1 To 8
                wak &= " " & w1 & " " & w2 & (w1 * 10 + w2).ToString("0.0").PadLeft(6)
            Next
        Next
        IO.File.WriteAllText(odz & "2024\東京20240526R01.den", den & vbCrLf)
        IO.File.WriteAllText(odz & "2024\東京20240526R01.wak", wak & Space(2) & vbCrLf)

        For PatType = 0 To 3
            App設定.PatPath = odz & "PAT" & PatType & "\"
            Pat_Odds_Manual(PatType)
            ' Course 5 (東京), day 8, race 1; race 2 has no files.
            Assert.StartsWith("20240208011000芝  1600", IO.File.ReadAllText(PatPath & "DE-581.JRA"))
            Assert.Contains(StrFont("ウマ8", 18) & StrFont("騎手8", 18), IO.File.ReadAllText(PatPath & "DE-581.JRA"))
            Assert.Contains("080480", IO.File.ReadAllText(PatPath & "UT-581.JRA"))
            Assert.Contains("東京2024020801", IO.File.ReadAllText(PatPath & "ZO-581.JRA"))
            Assert.StartsWith("2024052620240526", IO.File.ReadAllText(PatPath & "ZO-581.JRA"))
            ' PAT60 writes each bracket pair's odds in six characters.
            If PatType = 3 Then Assert.Contains("0 1 2  12.0", IO.File.ReadAllText(PatPath & "ZO-581.JRA"))
            Assert.False(IO.File.Exists(PatPath & "DE-582.JRA"))
        Next

        ' The key-horse list of horse 3 pairs each other runner with it.
        Dim viewer = Global.iPatodds2.My.MyProject.Forms.frmDen
        viewer.Show()
        オッズ読込.Wak = New pWak
        オッズ読込.Wak.Pat_Odds(odz & "2024\東京20240526R01")
        オッズ読込.Wak.Odds_Ninki()
        Odds_Nagasi(3)
        Assert.Equal({"( 03-01 )", "01-03"}, {viewer.DataGridView4.Item(1, 0).Value, viewer.DataGridView4.Item(2, 0).Value})
        viewer.Close()
    End Sub

End Class
