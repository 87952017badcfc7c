' Fetches odds and race results for the loaded meetings, race by race, driven by per-race marks or
' by a mode flag. PadDock first refreshes meeting data through Get_KAISAI, stops outside the
' allowed clock windows, and then fills Pdk with marks according to its index. Odds codes are read
' from Jraodz2.txt into RACE_INFO rows and copied into KS(i).PostOdz by venue and date. For each
' marked race a code is posted to the odds page, and then an object of the matching get class runs
' Get_Odds. Results follow the same pattern through GET_SEI_JRA, JraSei2.txt, KS(i).PostSei and
' getSei, while the shared StopJra flag lets the loops end early.
Option Compare Text

Imports System.IO

Module オッズ取得
    ''' <summary>
    ''' Checked inside the fetch loops. PadDock sets it back to False only after Get_KAISAI has
    ''' returned, so a True set before or during that refresh does not stop the fetch that follows.
    ''' </summary>
    Public StopJra As Boolean = False

    ''' <summary>
    ''' Refreshes meeting data in a fixed order: it makes sure the output folder exists, calls
    ''' GET_DEN_JRA, writes the optional old-format files, and then calls GET_ODZ_JRA.
    ''' </summary>
    Sub Get_KAISAI()
        ' An empty path or a lone "\" falls through this empty branch, so no folder is created.
        ' Any other path is created only when it is missing.
        If OdzPath = "" Or OdzPath = "\" Then
        ElseIf Directory.Exists(OdzPath) = False Then
            MakePathAux(OdzPath)
        End If

        frmMain.Text = "開催情報。。。"
        GET_DEN_JRA(1)
        ' The old-format meeting files follow, from the meetings just fetched, when the settings
        ' ask for them.
        If appSettings.OldFile Then
            KAISAI_FILE()
            KAISAI_INFO_MAKE()
        End If

        frmMain.Text = "パドック読込中。。。"
        frmMain.ToolStripStatusLabel5.Text = ""

        GET_ODZ_JRA()

    End Sub

    ''' <summary>
    ''' Index selects the mode. 0, 2, 4 and 9 load marks through their Padock_Load variant. 5, 6 and
    ''' 7 set AllOdz, Fuku or OdzOnly. 1, 3 and 8 do neither, so they keep whatever Pdk already
    ''' holds.
    ''' </summary>
    Sub PadDock(Index As Integer)

        frmMain.Text = "開催情報。。。"
        If appSettings.WebBrowser = True Then
            frmIE.Show()
            frmIE.WindowState = FormWindowState.Minimized
        End If

        ' The meeting refresh runs before the clock check below, so it happens even when the fetch
        ' is then refused.
        Get_KAISAI()

        StopJra = False

        frmMain.Text = "開催情報読込中。。。"

        Dim C As Integer
        Dim R As Integer
        Dim K As Integer
        Dim i As Integer
        Dim AllOdz As Boolean
        Dim Sei As Boolean
        Dim Fuku As Boolean
        Dim OdzOnly As Boolean
        ' The start time is taken after Get_KAISAI, so the elapsed time shown at the end leaves
        ' out the meeting refresh.
        Dim DTst As Date = Now

        ' 取得可能時間の確認
        Dim NowTime As Date = Now
        ' All three windows are inclusive and compared to the second. At 17:30:00 the fetch goes
        ' ahead, but at 17:30:01 or at 18:00 the method exits here. 23:59:30 also falls outside,
        ' because the last window ends at 23:59:00.
        If Not ((NowTime >= Date.Parse(Today.ToString("yyyy/MM/dd 00:00:00")) AndAlso NowTime <= Date.Parse(Today.ToString("yyyy/MM/dd 00:06:59"))) OrElse
                (NowTime >= Date.Parse(Today.ToString("yyyy/MM/dd 07:00:00")) AndAlso NowTime <= Date.Parse(Today.ToString("yyyy/MM/dd 17:30:00"))) OrElse
                (NowTime >= Date.Parse(Today.ToString("yyyy/MM/dd 19:00:00")) AndAlso NowTime <= Date.Parse(Today.ToString("yyyy/MM/dd 23:59:00")))) Then
            frmMain.ToolStripStatusLabel5.Text = "時間外。。。"
            Exit Sub
        End If

        frmIE.Text = "ＪＲＡオッズ"
        KAISAI_FILE()

        frmMain.Text = "オッズパドック読込中。。。"
        DoEvents()

        AllOdz = False
        OdzOnly = False
        Fuku = False

        ' Only the flags decide later which fetches ignore the marks. The load calls only fill
        ' Pdk.
        Select Case Index
            Case 0
                Padock_Load()
            Case 1
            Case 2
                Padock_Load_Seiseki()
            Case 3
            Case 4
                Padock_Load_ALL()
            Case 5
                AllOdz = True
            Case 6
                Fuku = True
            Case 7
                OdzOnly = True
            Case 9
                Padock_Load_StartTime()
        End Select

        ' In modes 5 to 7 any loaded marks are dropped, and the flags decide what is fetched
        ' instead. A mode that loads no marks gets an empty set.
        If AllOdz Or OdzOnly Or Fuku Or Pdk Is Nothing Then
            Pdk = Nothing
            ReDim Pdk(KsSum)
            For i = 1 To KsSum : Pdk(i).Initialize() : Next
        End If

        Dim FuncItem(7) As String

        FuncItem(0) = ""
        FuncItem(1) = "単複枠"
        FuncItem(2) = "馬連"
        FuncItem(3) = "馬単"
        FuncItem(4) = "ワイド"
        FuncItem(5) = "３連複"
        FuncItem(6) = "３連単"
        FuncItem(7) = "出馬表"

        Dim Rn As Integer
        Dim iPos As Integer
        Dim Row As Integer
        Dim RaceInfo() As RACE_INFO
        Dim CsvData() As String = Nothing
        Dim tmpRaceNo As Integer

        Dim Odz_File As StreamReader
        Dim Csv_Line As String
        Dim Csv_Data As String

        Row = 0
        i = 0
        tmpRaceNo = 0
        Rn = 0
        ReDim RaceInfo(0)

        '///////////////////////////////////////////////
        ' オッズサイト //////////////////////////////////
        '///////////////////////////////////////////////
        frmMain.Text = "オッズサイト読込中。。。"

        ' When the file is missing, Row stays 0 and the whole odds section below is skipped. The
        ' results section still runs.
        If System.IO.File.Exists(AppPath() & "Jraodz2.txt") = True Then

            Odz_File = New StreamReader(AppPath() & "Jraodz2.txt", System.Text.Encoding.Default)

            With Odz_File
                Do While .EndOfStream = False

                    DoEvents()

                    Row = Row + 1

                    ' RaceInfo(0) stays empty. Rows are stored from 1 to Row, matching the 1-based
                    ' loop below.
                    ReDim Preserve RaceInfo(Row)
                    RaceInfo(Row).Initialize()

                    Csv_Line = .ReadLine()
                    CsvData = Csv_Line.Split(",")

                    ' Columns beyond 18 are ignored. A short line leaves the later POST entries as
                    ' Nothing, which the `<> ""` tests below treat as empty.
                    For iPos = CsvData.GetLowerBound(0) To CsvData.GetUpperBound(0)

                        Csv_Data = CsvData(iPos).Trim

                        With RaceInfo(Row)

                            Select Case iPos
                                Case 0
                                    .BabaNo = intVal(Csv_Data)
                                Case 1
                                    .RaceNo = intVal(Csv_Data)
                                Case 2
                                    .Baba = Csv_Data
                                Case 3
                                    .Kaiji = Csv_Data
                                Case 4
                                    .Nichi = Csv_Data
                                Case 5
                                    .Today = Csv_Data
                                Case 6
                                    .Start = Csv_Data
                                Case 7
                                    .Date8 = Csv_Data
                                Case 8
                                    .Week = Csv_Data
                                Case 9
                                    .Joken = Csv_Data
                                Case 10
                                    .Hondai = Csv_Data
                                Case 11
                                    .Grade = Csv_Data
                                Case 12
                                    ' POST is filled out of column order: column 12 goes to
                                    ' POST(1) and column 13 to POST(0). Later, POST(1) is posted
                                    ' to the page and POST(0) is handed to getTan.
                                    .POST(1) = Csv_Data
                                Case 13
                                    .POST(0) = Csv_Data
                                Case 14
                                    .POST(2) = Csv_Data
                                Case 15
                                    .POST(3) = Csv_Data
                                Case 16
                                    .POST(4) = Csv_Data
                                Case 17
                                    .POST(5) = Csv_Data
                                Case 18
                                    .POST(6) = Csv_Data
                            End Select

                        End With

                    Next
                Loop

                .Close()
            End With
        End If

        If Row <> 0 Then

            For i = 1 To KsSum
                For Rn = 1 To Row
                    ' Matching uses the venue name plus the first eight characters of the file's
                    ' date, so a longer date field in the file still matches KS(i).Date8. Every
                    ' matching row writes its codes at its own race number.
                    If KS(i).Baba & KS(i).Date8 = RaceInfo(Rn).Baba & Left(RaceInfo(Rn).Date8, 8) Then
                        ' The race number from the file becomes the first index of PostOdz. The
                        ' fetch loop reads it back as C for races 1 to 12.
                        R = RaceInfo(Rn).RaceNo
                        C = 0
                        Do
                            KS(i).PostOdz(R, C) = RaceInfo(Rn).POST(C)
                            C = C + 1
                        Loop Until C > 6
                    End If
                Next
            Next

            ' The array is rebuilt so that each index equals the k used in the Select below: 3 is
            ' ワイド (getWide) and 4 is 馬単 (getTan2). This is the reverse of the earlier order.
            FuncItem = New String(6) {}

            FuncItem(0) = ""
            FuncItem(1) = "単複枠"
            FuncItem(2) = "馬連"
            FuncItem(3) = "ワイド"
            FuncItem(4) = "馬単"
            FuncItem(5) = "３連複"
            FuncItem(6) = "３連単"

            Sei = False

            frmMain.Text = "オッズ取得開始。。。"

            Dim post As String = ""
            Dim POSTURL2 As String = "http://jra.jp/JRADB/accessO.html"

            Dim Fuk As getTan = Nothing
            Dim Uma As getUma = Nothing
            Dim Tan As getTan2 = Nothing
            Dim Tan3 As getTan3 = Nothing
            Dim Fuk3 As getFuk3 = Nothing
            Dim Wide As getWide = Nothing

            '------------------------------------------------------

            For i = 1 To KsSum

                ''''' 全オッズ ''''''''''''''''''''''''''''''''''''''

                DoEvents()
                If StopJra = True Then
                    Exit For
                End If

                '取得年月日
                '****************
                Dim DayYYYYMMDD As String = KS(i).Date8


                '取得年月日表示
                '****************
                frmMain.ToolStripStatusLabel4.Text = KS(i).Baba & " " & KS(i).Date8

                For C = 1 To 12

                    ' Pdk(i).Odds(0, 0) is the meeting-level mark. Any of the three mode flags
                    ' bypasses it, while KeyCheck(C) and the date threshold still apply.
                    If KeyCheck(C) And Val(DayYYYYMMDD) > 19810313 AndAlso (Pdk(i).Odds(0, 0) = "○" Or OdzOnly Or AllOdz Or Fuku) Then
                        Dim HondaiText As String =
                                StrFont(Left(KS(i).Hondai(C), 15), 30) &
                                StrFont(Left(KS(i).Joken(C), 13), 26) &
                                StrFont(Left(KS(i).Grade(C), 5), 10)

                        ' Win/place runs on its own ○ mark or in the 複勝 mode (Fuku). OdzOnly and
                        ' AllOdz do not force it, unlike the bet types in the k loop.
                        If (Pdk(i).Odds(C, 1) = "○" Or Fuku) AndAlso KS(i).PostOdz(C, 1) <> "" Then

                            Dim Param As String
                            Param = "cname=" & KS(i).PostOdz(C, 1)

                            HtmPost(POSTURL2, Param)

                            '複勝

                            Fuk = New getTan

                            Fuk.Get_Odds("cname=" & KS(i).PostOdz(C, 0), HondaiText)
                            Fuk = Nothing
                            GC.Collect()

                            frmIE.Text = "単複 " & C & "R " & KS(i).Baba

                            frmMain.Text = KS(i).Baba & " " & C & "R " & FuncItem(1)
                            frmMain.ToolStripStatusLabel5.Text =
                                    KS(i).Baba & " " &
                                    KS(i).Nichi & " " &
                                    C & "R " &
                                    FuncItem(1)
                        End If


                        For k = 2 To 6

                            '全オッズ

                            If StopJra = True Then
                                ' This leaves only the k loop. The race loop carries on, and its
                                ' win/place step has no check of its own. The run ends at the
                                ' meeting-level check when the next meeting starts.
                                Exit For
                            End If

                            post = KS(i).PostOdz(C, k)

                            ' OdzOnly and AllOdz fetch every bet type that has a code. Fuku is not
                            ' in this test, so in mode 6 these types still need their own ○ marks.
                            If (Pdk(i).Odds(C, k) = "○" Or OdzOnly Or AllOdz) AndAlso post <> "" Then

                                Dim param As String
                                param = "cname=" & post

                                HtmPost(POSTURL2, param)

                                frmIE.Text = FuncItem(k) & " " & C & "R " & KS(i).Baba
                                frmMain.Text = KS(i).Baba & " " &
                                                   KS(i).Nichi & " " &
                                                   C & "R " &
                                                   FuncItem(k)
                                frmMain.ToolStripStatusLabel5.Text = " " &
                                                                       KS(i).Baba & " " &
                                                                       KS(i).Nichi & " " &
                                                                       C & "R " &
                                                                       FuncItem(k)
                                ' Each bet type gets a fresh object. The object is released and a
                                ' collection is forced right after its Get_Odds call.
                                Select Case k
                                    Case 2
                                        Uma = New getUma

                                        Uma.Get_Odds()
                                        Uma = Nothing
                                        GC.Collect()

                                    Case 3
                                        Wide = New getWide

                                        Wide.Get_Odds()
                                        Wide = Nothing
                                        GC.Collect()

                                    Case 4
                                        Tan = New getTan2

                                        Tan.Get_Odds()
                                        Tan = Nothing
                                        GC.Collect()

                                    Case 5
                                        Fuk3 = New getFuk3

                                        Fuk3.Get_Odds()
                                        Fuk3 = Nothing
                                        GC.Collect()

                                    Case 6
                                        Tan3 = New getTan3

                                        Tan3.Get_Odds()
                                        Tan3 = Nothing
                                        GC.Collect()

                                End Select

                            End If
                        Next
                    End If

                Next

            Next

        End If

        RaceInfo = Nothing

        ' Runs in every mode, whether or not the odds file had rows.
        GET_SEI_JRA(3)

        ' Row is reset so it counts only the results file. RaceInfo was set to Nothing above, and
        ' ReDim Preserve builds a new array from that.
        Row = 0
        If System.IO.File.Exists(AppPath() & "JraSei2.txt") = True Then
            Odz_File = New StreamReader(AppPath() & "JraSei2.txt", System.Text.Encoding.Default)

            With Odz_File
                Do While .EndOfStream = False

                    DoEvents()

                    Row = Row + 1

                    ReDim Preserve RaceInfo(Row)
                    RaceInfo(Row).Initialize()

                    Csv_Line = .ReadLine()
                    CsvData = Csv_Line.Split(",")

                    ' In this file, columns 9 to 11 are read but not stored. Column 12 goes to
                    ' POST(7) and column 13 to POST(0).
                    For iPos = CsvData.GetLowerBound(0) To CsvData.GetUpperBound(0)

                        Csv_Data = CsvData(iPos).Trim

                        With RaceInfo(Row)

                            Select Case iPos
                                Case 0
                                    .BabaNo = intVal(Csv_Data)
                                Case 1
                                    .RaceNo = intVal(Csv_Data)
                                Case 2
                                    .Baba = Csv_Data
                                Case 3
                                    .Kaiji = Csv_Data
                                Case 4
                                    .Nichi = Csv_Data
                                Case 5
                                    .Week = Csv_Data
                                Case 6
                                    .Joken = Csv_Data
                                Case 7
                                    .Hondai = Csv_Data
                                Case 8
                                    .Grade = Csv_Data
                                Case 9
                                Case 10
                                Case 11
                                Case 12
                                    .POST(7) = Csv_Data
                                Case 13
                                    .POST(0) = Csv_Data
                            End Select

                        End With

                    Next
                Loop

                .Close()
                .Dispose()
            End With
        End If

        frmMain.ToolStripStatusLabel4.Text = ""

        If Row <> 0 Then

            For i = 1 To KsSum
                For Rn = 1 To Row
                    ' Results are matched by venue, round and day instead of by date as in the
                    ' odds file. Only POST(7) is copied, into PostSei at the file's race number.
                    If KS(i).Baba & KS(i).Kaiji & KS(i).Nichi = RaceInfo(Rn).Baba & RaceInfo(Rn).Kaiji & RaceInfo(Rn).Nichi Then
                        R = RaceInfo(Rn).RaceNo
                        KS(i).PostSei(R) = RaceInfo(Rn).POST(7)
                    End If
                Next
            Next

            Dim POSTURL As String = "http://jra.jp/JRADB/accessS.html"

            For i = 1 To KsSum

                For C = 1 To 12

                    ' This leaves only the race loop. The meeting loop has no check of its own, so
                    ' each later meeting enters and leaves at once.
                    If StopJra = True Then
                        Exit For
                    End If

                    ' Only the results mark or AllOdz triggers a results fetch. Modes 6 and 7
                    ' fetch no results.
                    If Pdk(i).Odds(C, 7) = "○" Or
                            AllOdz = True Then

                        ' The window caption takes its race number from KS(i).Race(C), while the
                        ' status texts use C itself.
                        frmIE.Text = "成績 " & KS(i).Baba & " " & KS(i).Race(C) & "R"
                        frmMain.Text = KS(i).Baba & " " &
                                       KS(i).Nichi & " " &
                                       C & "R"
                        frmMain.ToolStripStatusLabel5.Text = "成績 " & KS(i).Baba & " " &
                               KS(i).Nichi & " " &
                               C & "R " & " 成績"

                        ' The status texts above are updated even when the race has no results
                        ' code and nothing is posted.
                        If KS(i).PostSei(C) <> "" Then

                            Dim param As String
                            param = "cname=" & KS(i).PostSei(C)

                            HtmPost(POSTURL, param)

                            Dim SeiData As New getSei

                            SeiData.GET_SEI()
                            SeiData = Nothing
                            GC.Collect()

                        End If


                    End If

                Next
            Next

        End If

        DoEvents()

        frmIE.Close()

        frmMain.Text = SoftText
        frmMain.ToolStripStatusLabel5.Text = ""

        ' The elapsed time is shown only when both combo boxes are on their first entry. Otherwise
        ' the status stays blank.
        If frmMain.ToolStripComboBox6.SelectedIndex = 0 And frmMain.ToolStripComboBox7.SelectedIndex = 0 Then
            frmMain.ToolStripStatusLabel5.Text =
                  "取得時間　" &
                  DateDiff("s", DTst, Now) \ 60 &
                  " 分 " & DateDiff("s", DTst, Now) Mod 60 & " 秒"
            DoEvents()

            Dim tspn As TimeSpan
            tspn = Now - DTst

            DoEvents()

            ' This overwrites the DateDiff text above. The minutes count the whole hours too: for
            ' 3725 seconds the line above gives "62 分 5 秒", and this one gives "62分05秒".
            Dim str As String = "取得時間 " &
                         Int(tspn.TotalMinutes).ToString("00") & "分" & tspn.ToString("ss\秒")

            frmMain.ToolStripStatusLabel5.Text = str

        End If


        ' Clearing Pdk means the next call starts from the Pdk Is Nothing branch, unless its mode
        ' loads marks first.
        Pdk = Nothing
        RaceInfo = Nothing

        GC.Collect()

        frmIE.Close()

    End Sub

    ''' <summary>
    ''' Holds one line of either input file. POST(0) to POST(6) hold the odds-file codes in PostOdz
    ''' column order. POST(7) holds the results code, and the results file also overwrites POST(0).
    ''' </summary>
    Private Structure RACE_INFO
        Public BabaNo As Integer         ' 場コード
        Public RaceNo As Integer         ' レース№
        Public Baba As String            ' 場名
        Public Kaiji As String           ' 回
        Public Nichi As String           ' 日
        Public Today As String           ' 開催日
        Public Start As String           ' 発送時刻
        Public Date8 As String           ' ８桁開催日
        Public Week As String            ' 曜日
        Public Joken As String           ' レース条件
        Public Hondai As String          ' 本題
        Public Grade As String           ' 格付け
        Public Tosu As Integer           ' 頭数
        Public POST() As String          ' 出馬表
        ''' <summary>
        ''' Must be called before POST is indexed. A new row has no POST array until this sizes it
        ''' to 0 to 7.
        ''' </summary>
        Public Sub Initialize()

            ReDim POST(7)

        End Sub
    End Structure

End Module
