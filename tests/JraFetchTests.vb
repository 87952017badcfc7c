Imports Xunit
Imports iPatodds2
Imports JraSite

' The fetches run against the JRA site stand-in, started here on a free port; the browser stand-in
' reaches it through JRA_SITE. Of the routines run here only PadDock checks the clock (see its test).
Public Class JraFetchTests
    Implements IDisposable

    ''' <summary>
    ''' The field is Shared, so the server and its meetings are created once and shared by every
    ''' test in the class; a test that changes a meeting must restore it, as the race 12 check below
    ''' does.
    ''' </summary>
    Private Shared ReadOnly Url As String = Site.Start(0)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets fresh settings and its own
    ''' empty OdzPath; the trailing backslash matters because paths below are built by plain
    ''' concatenation such as OdzPath &amp; "2019\...".
    ''' </summary>
    Public Sub New()
        Environment.SetEnvironmentVariable("JRA_SITE", Url)
        App設定.appSettings = New SetConfing
        App設定.OdzPath = IO.Path.Combine(IO.Path.GetTempPath(), "jra" & Guid.NewGuid.ToString("N")) & "\"
        ' Tests start unregistered; those that set PsCheck to True set it back to False before
        ' they assert, so a failed assertion does not leave it on for the next test's fetch.
        PsCheck = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only OdzPath is removed here; JraDen2.txt, Jraodz2.txt and JraSei2.txt are written under
        ' AppPath(), so each test deletes those itself.
        If IO.Directory.Exists(App設定.OdzPath) Then IO.Directory.Delete(App設定.OdzPath, True)
    End Sub

    <Fact>
    Public Sub PayoutsFetchWritesPay2AndTheViewerShowsIt()
        GET_PAY_JRA()
        ' The payout file is named from the year folder, the venue and the date of
        ' Site.Meetings(0), which is 中山 on 2019/01/05.
        Assert.True(IO.File.Exists(App設定.OdzPath & "2019\中山20190105.pay2"))

        Dim frm = Global.iPatodds2.My.MyProject.Forms.frmPay
        frm.Show()
        frm.NumericUpDown1.Value = 2019
        frm.ComboBox2.SelectedIndex = 1
        For Each r In Site.Meetings(0).Races
            ' Each race takes three grid rows, so race r starts at row 3r-3: race 1 at row 0, race
            ' 3 at row 6, and race 7 at row 18, as the refund checks below use.
            Dim row As Integer = r.No * 3 - 3
            Assert.Equal(Site.Winners(r, 1)(0), Trim(frm.DataGridView1.Item(0, row).Value))
            ' The payout is the odds times 100 with thousands separators; for example, odds of
            ' 12.3 give "1,230".
            Assert.Equal((Site.Odds(r, 1, Site.Winners(r, 1)(0)) * 100).ToString("#,0"), Trim(frm.DataGridView1.Item(1, row).Value))
            Dim w As String = Site.Winners(r, 8)(0)
            ' Site's pool 8 combination is shown in column 18 with padding spaces, so the spaces
            ' are removed before comparing.
            Assert.Equal(w, Replace(frm.DataGridView1.Item(18, row).Value, " ", ""))
            Assert.Equal((Site.Odds(r, 8, w) * 100).ToString("#,0"), Trim(frm.DataGridView1.Item(19, row).Value))
        Next
        ' Races 3 and 7 each refund one scratched runner, in their own first refund slot.
        Assert.Equal("2", Trim(frm.DataGridView1.Item(20, 6).Value))
        Assert.Equal("4", Trim(frm.DataGridView1.Item(20, 18).Value))
        frm.Close()

        ' A day page without race 12 still gives its twelve records.
        Dim r12 As Site.Race = Site.Meetings(0).Races(11)
        ' Races belongs to the shared server, so the race is put back in Finally even if the fetch
        ' throws; later tests and the loop above rely on twelve races.
        Site.Meetings(0).Races.Remove(r12)
        Try
            GET_PAY_JRA()
        Finally
            Site.Meetings(0).Races.Add(r12)
        End Try
        ' Twelve lines after a second fetch into the same file name show that the file is
        ' rewritten, not appended to.
        Assert.Equal(12, IO.File.ReadAllLines(App設定.OdzPath & "2019\中山20190105.pay2").Length)
    End Sub

    <Fact>
    Public Sub OddsIndexFetchWritesJraodz2WithGatedRacesEmpty()
        GET_ODZ_JRA()
        ' Jraodz2.txt is written under AppPath(), not under OdzPath.
        Dim lines() As String = IO.File.ReadAllLines(AppPath() & "Jraodz2.txt")
        Assert.Equal(12, lines.Length)
        ' Index 10 is race 11. Unregistered, every field after the weekday is empty, and the key
        ' 201901051545 joins the date and the post time 15:45.
        Assert.Equal("01,11,中山,01回,01日,2019/01/05,15:45,201901051545,土曜,,,,,,,,,,", lines(10))

        ' Registered, a race gets its conditions, title, grade (from the grade icon) and pool keys.
        PsCheck = True
        ' The second fetch replaces race 11's line instead of adding one; the assertion below
        ' still reads index 10.
        GET_ODZ_JRA()
        PsCheck = False
        Assert.Equal("01,11,中山,01回,01日,2019/01/05,15:45,201901051545,土曜,4歳以上オープン,新春記念,G3," &
            "pw15ou/01111,pw15ou/01112,pw15ou/01113,pw15ou/01114,pw15ou/01115,pw15ou/01116,pw15ou/01117",
            IO.File.ReadAllLines(AppPath() & "Jraodz2.txt")(10))
        ' Deleted here because Dispose only removes OdzPath.
        IO.File.Delete(AppPath() & "Jraodz2.txt")
    End Sub

    Private Shared ReadOnly R11 As Site.Race = Site.Meetings(0).Races(10)

    ''' <summary>Loads a pool page of race 11 (1 単勝・複勝 .. 7 3連単); gives the race's file base.</summary>
    Private Shared Function Race11(ByVal pool As Integer) As String
        ' Pool n posts the cname pw15ou/0111n. The parameterless Get_Odds calls in the pool tests
        ' read the page that this post loads, so Race11 must run just before them.
        HtmPost("http://jra.jp/JRADB/accessO.html", "cname=pw15ou/0111" & pool)
        Return App設定.OdzPath & "2019\中山20190105R11"
    End Function

    <Fact>
    Public Sub MeetingInfoFetchWritesJraDen2AndDenFilesThatTheMainWindowShows()
        Get_KAISAI()
        Dim lines() As String = IO.File.ReadAllLines(AppPath() & "JraDen2.txt")
        Assert.Equal(12, lines.Length)
        ' The eighth field is matched only as eight digits, so its value is not fixed by the test.
        Assert.Matches("^01,11,中山,01回,01日,2019/01/05,15:45,\d{8},土,,,,,,,,$", lines(10))

        Dim frm = Global.iPatodds2.My.MyProject.Forms.frmMain
        frm.Show()
        Assert.Equal({"全馬場", "中山０１日 01/05 (土)"}, frm.CheckedListBox2.Items.Cast(Of String))
        frm.ToolStripComboBox8.SelectedIndex = 1
        ' Index 1 of ToolStripComboBox8 switches the main grid to a view in which cell (10, 7)
        ' shows "×".
        Assert.Equal("×", frm.DataGridView1.Item(10, 7).Value)
        ' A reload keeps the venues checked.
        frm.CheckedListBox2.SetItemChecked(1, True)
        ' KAISAI_FILE rebuilds the venue list; the check that follows shows that an item checked
        ' beforehand is still checked.
        KAISAI_FILE()
        Assert.True(frm.CheckedListBox2.GetItemChecked(1))
        frm.Close()

        ' Registered, a race's line gets its details and entries key, and its .den the runners.
        PsCheck = True
        ' Registered, GET_DEN_JRA(1) fills race 11's line in JraDen2.txt and writes the .den
        ' files; race 3's file is read back below.
        GET_DEN_JRA(1)
        PsCheck = False
        Assert.EndsWith(",土,4歳以上オープン,新春記念,G3,芝・右,2000,10,,pw01dde/0111", IO.File.ReadAllLines(AppPath() & "JraDen2.txt")(10))
        Dim den As New pDen
        den.Pat_Den(App設定.OdzPath & "2019\中山20190105R03")
        Assert.Equal("07", den.Tosu)
        Assert.Equal({"1", "カワセミ", "468", "0"}, {den.Syuso(3), den.Bamei(3), den.Batai(3), den.Syuso(2)})
        IO.File.Delete(AppPath() & "JraDen2.txt")
        IO.File.Delete(AppPath() & "Jraodz2.txt")
    End Sub

    <Fact>
    Public Sub MeetingInfoFetchWritesTheOldFormatFilesWhenAsked()
        App設定.appSettings.OldFile = True
        ' OldPath points at the temporary OdzPath, so Dispose also removes the old-format files.
        App設定.OldPath = App設定.OdzPath
        Dim frm = Global.iPatodds2.My.MyProject.Forms.frmMain
        frm.Show()
        Get_KAISAI()
        frm.Close()
        ' The expected line embeds today's date, so it is built from Today rather than fixed; the
        ' weather fields stay blank but padded.
        Assert.Equal({"01回中山01日20190105(土)" & Today.ToString("yyyyMMdd") & "天候:         芝:           ダート:       "},
            IO.File.ReadAllLines(OldPath & "Jrainfo.txt"))
        Dim time As String = IO.File.ReadAllLines(OldPath & "Jratime.txt").Single
        Assert.StartsWith("第01回  中山競馬  第01日  (土)       天候:", time)
        ' Jratime.txt is fixed width: the line ends with race 12's closing time and 30 spaces.
        Assert.EndsWith("12R16:20 00締切 " & Space(30), time)
        Dim odds() As String = IO.File.ReadAllLines(OldPath & "Jraodds.txt")
        Assert.Equal(12, odds.Length)
        Assert.Equal("2019010501回中山01日 0111 20190105" & Space(320), odds(10))
        IO.File.Delete(AppPath() & "JraDen2.txt")
        IO.File.Delete(AppPath() & "Jraodz2.txt")
    End Sub

    <Fact>
    Public Sub PadDockWithoutLicenceFetchesNoRace()
        ' Between 17:30 and 19:00 PadDock stops after the meeting info, at other times every race
        ' is gated: either way no odds or result file is written, whatever the clock.
        Global.iPatodds2.My.MyProject.Forms.frmMain.Show()
        PadDock(5)
        PadDock(1)
        Assert.True(IO.File.Exists(AppPath() & "JraDen2.txt"))
        ' The .den files are allowed because the meeting info fetch writes them; any other file in
        ' the year folder would mean that a race was fetched.
        Assert.Empty(IO.Directory.GetFiles(App設定.OdzPath & "2019").Where(Function(f) Not f.EndsWith(".den")))
        Global.iPatodds2.My.MyProject.Forms.frmMain.Close()
        For Each f In {"JraDen2.txt", "Jraodz2.txt", "JraSei2.txt"}
            IO.File.Delete(AppPath() & f)
        Next
    End Sub

    <Fact>
    Public Sub PlaceModeFetchesEveryRacesWinPlaceOdds()
        ' 複勝 (6), registered: each race's win/place page, and no other pool; out of hours nothing.
        Dim frm = Global.iPatodds2.My.MyProject.Forms.frmMain
        frm.Show()
        PsCheck = True
        PadDock(6)
        PsCheck = False
        ' The status label is read before Close. The .wak file must exist exactly when the fetch
        ' ran in hours, and the .uma file never does, because only the win/place pool is fetched.
        Dim inHours As Boolean = frm.ToolStripStatusLabel5.Text <> "時間外。。。"
        frm.Close()
        Assert.Equal({inHours, False}, {IO.File.Exists(App設定.OdzPath & "2019\中山20190105R11.wak"), IO.File.Exists(App設定.OdzPath & "2019\中山20190105R11.uma")})
        For Each f In {"JraDen2.txt", "Jraodz2.txt", "JraSei2.txt"}
            IO.File.Delete(AppPath() & f)
        Next
    End Sub

    <Fact>
    Public Sub AllModeMarksEveryChosenPoolOfOpenRaces()
        ' frmMain starts with 全レース checked; the marks follow its race list.
        Dim frm = Global.iPatodds2.My.MyProject.Forms.frmMain
        frm.Show()
        KsSum = 1
        ' KS is used from index 1 here; KS(1) is the single meeting, and only races 3 and 11 are
        ' given a Tosu value.
        ReDim KS(1)
        KS(1).Initialize()
        KS(1).Tosu(3) = "10頭"
        KS(1).Tosu(11) = "10頭"
        ' OdzBaba and OdzSiki choose which meeting and which pool are marked; this test turns on
        ' meeting 0 and pool 1 only.
        OdzBaba = {True, False}
        OdzSiki(1) = True
        PsCheck = True
        Padock_Load_ALL()
        Assert.Equal({"○", "○", Nothing, "○", "○"}, {Pdk(1).Odds(11, 2), Pdk(1).Odds(0, 0), Pdk(1).Odds(11, 1), Pdk(1).Odds(11, 0), Pdk(1).Odds(3, 2)})
        ' With the race list checks changed, the second Padock_Load_ALL redoes the marks: race 11
        ' loses its mark, while race 3 keeps its mark.
        frm.CheckedListBox1.SetItemChecked(0, False)
        frm.CheckedListBox1.SetItemChecked(3, True)
        Padock_Load_ALL()
        PsCheck = False
        OdzSiki(1) = False
        frm.Close()
        Assert.Equal({Nothing, "○"}, {Pdk(1).Odds(11, 2), Pdk(1).Odds(3, 2)})
    End Sub

    <Fact>
    Public Sub WinPlaceParserWritesWakLine()
        Dim base As String = Race11(1)
        ' The second argument is a fixed-width title block of 30 + 26 + 10 bytes built by StrFont,
        ' which the .wak file carries as 題, 条件 and grade.
        Call New getTan().Get_Odds("cname=pw15ou/01112", StrFont("新春記念", 30) & StrFont("オープン", 26) & StrFont("G3", 10))
        Dim w As New pWak
        w.Pat_Odds(base)
        ' MidB(…, 96, 10) reads bytes 96-105 of the .wak line, which hold the course text.
        Assert.Equal({"10", "1", "新春記念", "G3", "芝・右"}, {w.Tosu, w.Kakutei, w.Hondai, w.Joken, Trim(MidB(IO.File.ReadAllText(base & ".wak"), 96, 10))})
        For Each h In R11.Runners
            Assert.Equal(h.Odds.ToString("0.0"), Trim(w.Tan(h.No)))
            ' Place odds are kept as a low and a high value, which are joined here to match Site's
            ' "low-high" range.
            Assert.Equal(Site.Range(R11, 2, h.No), Trim(w.FukL(h.No)) & "-" & Trim(w.FukH(h.No)))
        Next
        ' The .wak file also holds Site's pool 3 pair odds, including a same-number pair such as
        ' 8-8.
        Assert.Equal(Site.Odds(R11, 3, "7-8").ToString("0.0"), Trim(w.Odds(7, 8)))
        Assert.Equal(Site.Odds(R11, 3, "8-8").ToString("0.0"), Trim(w.Odds(8, 8)))
    End Sub

    ' Pools 3 馬連, 4 ワイド, 5 馬単, 6 3連複, 7 3連単: every combination the site shows reads back.
    <Theory>
    <InlineData(3)>
    <InlineData(4)>
    <InlineData(5)>
    <InlineData(6)>
    <InlineData(7)>
    Public Sub PoolParserWritesTheLineItsReaderReads(ByVal pool As Integer)
        Dim base As String = Race11(pool)
        ' Each reader is wrapped so that a key's numbers map onto the reader's own index order.
        Dim read As Func(Of Integer(), String) = Nothing
        Select Case pool
            Case 3
                Call New getUma().Get_Odds()
                Dim u As New pUma
                u.Pat_Odds(base)
                ' pUma is indexed with the second number first.
                read = Function(n) u.Odds(n(1), n(0))
            Case 4
                Call New getWide().Get_Odds()
                Dim u As New pWide
                u.Pat_Odds(base)
                read = Function(n) Trim(u.WideL(n(0), n(1))) & "-" & Trim(u.WideH(n(0), n(1)))
            Case 5
                Call New getTan2().Get_Odds()
                Dim u As New pTan2
                u.Pat_Odds(base)
                read = Function(n) u.Odds(n(0), n(1))
            Case 6
                Call New getFuk3().Get_Odds()
                Dim u As New pFuk3
                u.Pat_Odds(base)
                ' pFuk3 is indexed with the third number first.
                read = Function(n) u.Odds(n(2), n(0), n(1))
            Case 7
                Call New getTan3().Get_Odds()
                Dim u As New pTan3
                u.Pat_Odds(base)
                read = Function(n) u.Odds(n(0), n(1), n(2))
        End Select
        ' Site numbers its pools one above the page pools, so page pool 3 is checked against Site
        ' pool 4. Wide is checked as a range against Site pool 5.
        For Each k In Site.Chances(R11, pool + 1).Keys
            Assert.Equal(If(pool = 4, Site.Range(R11, 5, k), Site.Odds(R11, pool + 1, k).ToString("0.0")), Trim(read(k.Split("-"c).Select(Function(x) CInt(x)).ToArray)))
        Next
    End Sub

    <Fact>
    Public Sub ResultsFetchWritesSei2AndJraSei2()
        PsCheck = True
        GET_SEI_JRA(1)
        PsCheck = False
        Dim lines() As String = IO.File.ReadAllLines(AppPath() & "JraSei2.txt")
        ' The file is deleted before the asserts, so a failed assert does not leave it behind
        ' under AppPath().
        IO.File.Delete(AppPath() & "JraSei2.txt")
        Assert.Equal(12, lines.Length)
        ' Unlike the .den Tosu of "07", this line gives the runner count with 頭 and carries both
        ' the result key and the odds key.
        Assert.Equal("01,11,中山,01回,01日,土曜,4歳以上オープン,新春記念,G3,芝・右,2000,10頭,pw01sde/0111,pw15ou/01111", lines(10))
        ' Each race's .sei2: the winner and its payout; race 3 also its refund and 3連単.
        For Each r In Site.Meetings(0).Races
            Dim s As New pSei
            s.Pat_Sei(App設定.OdzPath & "2019\中山20190105R" & r.No.ToString("00"))
            ' Finisher(1) is the winner; its number must appear in both the finish table and the
            ' win payout slot.
            Dim w As String = r.Finisher(1).No
            Assert.Equal({"1", w, r.Finisher(1).Name, r.Finisher(1).Time, "1", w, (Site.Odds(r, 1, w) * 100).ToString("#,0")},
                         {Trim(s.Chakujun(1)), Trim(s.UmaNo(1)), Trim(s.Bamei(1)), Trim(s.Chakusa(1)), s.Kakutei, Trim(s.Tan(1)), Trim(s.TanPay(1))})
        Next
        Dim r3 As Site.Race = Site.Meetings(0).Races(2)
        Dim s3 As New pSei
        s3.Pat_Sei(App設定.OdzPath & "2019\中山20190105R03")
        Dim t3 As String = Site.Winners(r3, 8)(0)
        ' Race 3's first refund slot holds horse 2, the same runner the payout grid shows in
        ' column 20.
        Assert.Equal({t3, (Site.Odds(r3, 8, t3) * 100).ToString("#,0"), "2"}, {Replace(s3.Tan3(1), " ", ""), Trim(s3.Tan3Pay(1)), Trim(s3.Henkan(1))})
    End Sub

End Class
