' Works out, for each meeting and race, which bet-type odds files still need fetching, and marks
' each such cell in Pdk with "○". A separate routine paints a status grid on the main form for one
' meeting. Each Padock_Load variant rebuilds Pdk from the meetings in 開催情報 and the filters in
' App設定. It asks Odds_Tosu which bet types the runner count allows, asks Odds_Kakutei whether a
' file is final, and uses Start_Check or a time window for time-based cases. Every variant ends by
' calling Padock_Check, which rolls the marks up into row 0 and column 0. The counters i, j and k
' are module fields that every method reuses as loop variables.
Option Compare Text

Module パドック
    ''' <summary>
    ''' Odds is indexed (race, column). Rows 1 to 12 are races and row 0 summarises the meeting.
    ''' Column k+1 holds the mark for extension Lbl(k), and column 0 summarises the race. Initialize
    ''' must run first because the array exists only after its ReDim. New entries are Nothing, which
    ''' compares equal to "" in VB string comparison.
    ''' </summary>
    Public Structure PADOCK_INFO                 'オッズ情報
        Dim PdkSum As Integer                      '有効データ数
        Dim Odds(,) As String                      'Odds[R, 0]レース確定
        '１・２・ワ・単・複・馬単・3複・3単・25枠50
        '8/27時点有効 6:3複 7:3単 9:25枠
        Public Sub Initialize()
            ReDim Odds(12, 9)
        End Sub
    End Structure

    Public PdkSum As Integer                       '処理数
    Public Pdk() As PADOCK_INFO
    ''' <summary>
    ''' The order here sets the bet-type index k shared by Odds_Tosu, App設定.OdzSiki and the Odds
    ''' columns. Padock_Kakutei replaces this with an eight-entry array ending in ".den", and the
    ''' replacement stays in place. Its first seven entries match, so loaders using k 0 to 6 see the
    ''' same names.
    ''' </summary>
    Dim Lbl() As String = {".wak", ".uma", ".wide", _
                           ".tan", ".fuk3", ".tan3", ".sei2"}
    ''' <summary>
    ''' These are module-wide and reused by every loop in this module, so after any call they hold
    ''' that method's final loop values.
    ''' </summary>
    Dim i As Integer = 0                          '処理№
    Dim j As Integer = 0                          'レース№
    Dim k As Integer = 0                          '最終レース
    Dim Tan As getTan = Nothing
    Dim Wak As getWak = Nothing
    Dim Uma As getUma = Nothing
    Dim Tan2 As getTan2 = Nothing
    Dim Tan3 As getTan3 = Nothing
    Dim Fuk3 As getFuk3 = Nothing
    Dim Wide As getWide = Nothing
    Dim Sei As getSei = Nothing
    '----------------------------------------------------
    '　
    '　オッズ・枠連オープン表示
    '　
    '----------------------------------------------------
    'オープンデータ "○"　：確定となっているレースが存在するもののキー
    'オッズ・枠連オープン表示
    'パドック情報（オッズ）が更新されているレースがあるもの表示
    'パドックの"○"(オッズ発表)

    Private Function Odds_Kakutei(ByVal Index As Integer, ByVal FileName As String) As Boolean
        ' Returns True only when the status character read from the file's last data line is "1".
        ' A missing file counts as not final.
        Dim Flg As Boolean = False
        Dim Pdk As String = ""

        If System.IO.File.Exists(FileName) Then
            Dim sr As New System.IO.StreamReader(FileName, System.Text.Encoding.Default)
            Dim Str As String = sr.ReadToEnd()
            ' When the file ends with CRLF, the last split element is blank, so the line before it
            ' is used instead.
            Dim Lbl() As String = Split(Str, vbCrLf, , CompareMethod.Text)
            Dim UB As Integer = Lbl.GetUpperBound(0)
            Str = Lbl(UB)
            ' A file with no line break (UB = 0) never sets Pdk, so it reads as not final.
            If UB > 0 Then
                If Str.Trim = "" Then Str = Lbl(UB - 1)
                Pdk = MidB(Str, 25, 1)
            End If
            sr.Close()
            sr.Dispose()
        End If
        If Pdk = "1" Then Flg = True
        Return Flg
    End Function
    Private Sub Odds_Tosu(ByVal Siki() As Boolean, ByVal Tosu As Integer)
        ' The array is cleared first because each caller reuses one Run array across races.
        ' Without the clear, flags from a larger field would carry over.
        Array.Clear(Siki, 0, Siki.Length)
        Select Case Tosu
            ' With 0 or 1 runners nothing is enabled. With 2, only k 0 and 6 are enabled; with 3,
            ' k 1 and 3 are added; with any other count, all of k 0 to 6 are enabled. Run slots 7
            ' and 8 are never set.
            Case 0, 1
            Case 2 '2頭　
                Siki(0) = True
                Siki(6) = True
            Case 3 '3頭　
                Siki(0) = True
                Siki(1) = True
                Siki(3) = True
                Siki(6) = True
            Case Else '0頭追加　その他は全て追加 2016/12/08
                Siki(0) = True
                Siki(1) = True
                Siki(2) = True
                Siki(3) = True
                Siki(4) = True
                Siki(5) = True
                Siki(6) = True
        End Select
    End Sub
    '発走時刻と現在時刻との比較
    Private Function Start_Check(ByVal Siki As Integer, ByVal Start As String) As String
        ' Returns "○" only once the clock has passed today's post time. For example, a start of
        ' "15:40" gives "○" at 15:41 and "" at 15:39. An unparsable start string gives "".
        Dim Str As String = ""
        Dim T1 As TimeSpan
        If TimeSpan.TryParse(Start, T1) Then
            Dim T2 As String = Today() & " " & TimeSpan.Parse(Start).ToString
            Dim T3 As DateTime
            If DateTime.TryParse(T2, T3) Then
                T3 = DateTime.Parse(T2)
                If Now > T3 Then Str = "○"
            End If
        End If
        Return Str
    End Function

    Public Sub Padock_Kakutei()
        ' The meeting index is the combo box's selected index, used directly as the KS index.
        i = frmMain.ToolStripComboBox8.SelectedIndex

        Dim RacePath As String
        Dim Base As String
        Lbl = {".wak", ".uma", ".wide", _
               ".tan", ".fuk3", ".tan3", ".sei2", ".den"}
        With frmMain.DataGridView1
            ' The race file path is Base, the two-digit race number and the extension, e.g. race
            ' 5's .uma file is Base & "05.uma".
            Base = App設定.OdzPath & 開催情報.KS(i).Year & "\" & 開催情報.KS(i).Baba & 開催情報.KS(i).Date8 & "R"
            For j = 1 To 12
                RacePath = Base & j.ToString("00")
                ' All eight rows of column j-1 are blanked first, so marks from a previously shown
                ' meeting do not remain.
                For k = 0 To 7
                    .Item(j - 1, k).Value = ""
                Next
                ' Grid columns are races and rows are bet types. A cell shows "" when the file is
                ' missing, "×" when KeyCheck rejects the race, "△" when the file is not final and
                ' "○" when it is final. Here "○" means final, the reverse of its meaning in Pdk.
                For k = 0 To 7
                    If System.IO.File.Exists(RacePath & Lbl(k)) = False Then
                        .Item(j - 1, k).Value = ""
                    Else
                        If KeyCheck(j) = False Then
                            .Item(j - 1, k).Value = "×"
                        Else
                            If Odds_Kakutei(k, RacePath & Lbl(k)) = False Then
                                .Item(j - 1, k).Value = "△"
                            Else
                                .Item(j - 1, k).Value = "○"
                            End If
                        End If
                    End If
                Next
            Next
        End With
    End Sub
    '-----------------------------------------------------------------------
    '　
    '　パドック一覧（オッズ）からパドックオッズ要否データに取り込む
    ' 発表レースはパドックデータから、未発表はオッズデータから作成する
    ' 単勝が発表にも関わらず複勝データが未発表の場合 オッズ作成時間と発走時刻をチェ
    ' ックし複勝の状況を作成する
    ' グリッドの設定順　単勝・複勝・枠連・馬連・ワイド・馬単・３複・３単
    '　
    '-----------------------------------------------------------------------
    Public Sub Padock_Load()
        ' Pdk is indexed from 1 to match KS, so slot 0 is never initialized or read.
        ReDim Pdk(開催情報.KsSum)

        Dim Run(8) As Boolean
        Dim RacePath As String
        Dim Base As String

        For i = 1 To 開催情報.KsSum
            ' Initialize runs before any skip, so skipped meetings still have an empty array for
            ' Padock_Check to scan.
            Pdk(i).Initialize()
            '当日　発表状況によらず取得　その他　発表が未終了なら当日のデータから作成する
            If 開催情報.KS(i).Maeuri = "終了" And App設定.appSettings.OdzToday Then Continue For
            ' OdzBaba(0) acts as a select-all flag for meetings, and OdzRace(0) does the same for
            ' races.
            If App設定.OdzBaba(0) Or App設定.OdzBaba(i) Then
                Base = App設定.OdzPath & 開催情報.KS(i).Year & "\" & 開催情報.KS(i).Baba & 開催情報.KS(i).Date8 & "R"

                For j = 1 To 12
                    If KeyCheck(j) = False Then Continue For
                    If App設定.OdzRace(0) Or App設定.OdzRace(j) Then
                        ' Run is recomputed for each race from that race's runner count.
                        Call Odds_Tosu(Run, intVal(開催情報.KS(i).Tosu(j)))

                        RacePath = Base & j.ToString("00")
                        For k = 0 To 6
                            If App設定.OdzSiki(k) Then
                                If Run(k) Then
                                    If System.IO.File.Exists(RacePath & Lbl(k)) = False Then
                                        ' A missing file always means the odds are still needed.
                                        Pdk(i).Odds(j, k + 1) = "○"
                                    Else
                                        ' For k below 6, a present but non-final file is still
                                        ' needed. For k = 6, a non-final file is marked only after
                                        ' post time, via Start_Check.
                                        If k < 6 Then
                                            If Odds_Kakutei(k, RacePath & Lbl(k)) = False Then
                                                Pdk(i).Odds(j, k + 1) = "○"
                                            End If
                                        Else
                                            '複勝の場合は発走時刻と比較して判定する
                                            If Odds_Kakutei(k, RacePath & Lbl(k)) = False Then
                                                Pdk(i).Odds(j, k + 1) = Start_Check(k, 開催情報.KS(i).Start(j))
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next i
        Call Padock_Check()
    End Sub
    Public Sub Padock_Load_ALL()
        ' Unlike Padock_Load, this marks every enabled bet type that the runner count allows as
        ' needed, without looking at any file.
        ReDim Pdk(開催情報.KsSum)

        Dim Run(8) As Boolean
        Dim Base As String

        For i = 1 To 開催情報.KsSum
            Pdk(i).Initialize()
            If App設定.OdzBaba(0) Or App設定.OdzBaba(i) Then
                Base = App設定.OdzPath & 開催情報.KS(i).Year & "\" & 開催情報.KS(i).Baba & 開催情報.KS(i).Date8 & "R"

                For j = 1 To 12
                    If App設定.OdzRace(0) Or App設定.OdzRace(j) Then
                        If KeyCheck(j) = False Then Continue For
                        Call Odds_Tosu(Run, intVal(開催情報.KS(i).Tosu(j)))

                        For k = 0 To 6
                            If App設定.OdzSiki(k) And Run(k) Then
                                Pdk(i).Odds(j, k + 1) = "○"
                            End If
                        Next
                    End If
                Next
            End If
        Next i
        Call Padock_Check()
    End Sub

    'パドックポジションにあわせる
    'パドック一覧（着順）からパドック着順要否データに取り込む
    'パドック着順（3複・3単）・１着・２着・３着の要否
    Public Sub Padock_Load_Seiseki()
        ' Only bet type k = 6 is evaluated, with the same missing-file and post-time rules as
        ' Padock_Load.
        ReDim Pdk(開催情報.KsSum)

        Dim Run(8) As Boolean
        Dim RacePath As String
        Dim Base As String

        For i = 1 To 開催情報.KsSum
            Pdk(i).Initialize()
            If App設定.OdzBaba(0) Or App設定.OdzBaba(i) Then
                Base = App設定.OdzPath & 開催情報.KS(i).Year & "\" & 開催情報.KS(i).Baba & 開催情報.KS(i).Date8 & "R"

                For j = 1 To 12
                    If App設定.OdzRace(0) Or App設定.OdzRace(j) Then
                        If KeyCheck(j) = False Then Continue For
                        Call Odds_Tosu(Run, intVal(開催情報.KS(i).Tosu(j)))

                        RacePath = Base & j.ToString("00")
                        k = 6
                        If App設定.OdzSiki(k) Then
                            If Run(k) Then
                                If System.IO.File.Exists(RacePath & Lbl(k)) = False Then
                                    Pdk(i).Odds(j, k + 1) = "○"
                                Else
                                    '複勝の場合は発走時刻と比較して判定する
                                    If Odds_Kakutei(k, RacePath & Lbl(k)) = False Then
                                        Pdk(i).Odds(j, k + 1) = Start_Check(k, 開催情報.KS(i).Start(j))
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next j
            End If
        Next i
        Call Padock_Check()

    End Sub
    'パドック情報（発表時刻）からパドックオッズ要否データに取り込む
    'パドック着順（3複・3単）用（発表時刻で設定している場合）
    Public Sub Padock_Load_StartTime()
        ReDim Pdk(開催情報.KsSum)

        Dim Run(8) As Boolean
        Dim RacePath As String
        Dim Base As String
        Dim S1 As TimeSpan
        Dim DTY, DT1 As DateTime
        Dim T1, T2 As TimeSpan
        ' The selected index counts minutes before post and is turned into an "hh:mm" string. For
        ' example, 45 gives "00:45", 75 gives "01:15" and 120 gives "02:00".
        Dim Mt As Integer = frmMain.ToolStripComboBox7.SelectedIndex
        Dim Str As String
        Str = Mt.ToString("00")
        Dim Sh As Double = Val(Str)
        If Sh >= 60 And Sh <= 119 Then
            Str = "01:" & (Val(Str) - 60).ToString("00")
        Else
            If Sh = 120 Then
                Str = "02:00"
            Else
                Str = "00:" & Str
            End If
        End If
        For i = 1 To 開催情報.KsSum
            Pdk(i).Initialize()

            ' Only meetings dated today are processed. All others stay empty.
            If Today.ToString("yyyyMMdd") = 開催情報.KS(i).Date8 Then       '当日である
                If App設定.OdzBaba(0) Or App設定.OdzBaba(i) Then
                    Base = App設定.OdzPath & 開催情報.KS(i).Year & "\" & 開催情報.KS(i).Baba & 開催情報.KS(i).Date8 & "R"

                    For j = 1 To 12
                        If App設定.OdzRace(0) Or App設定.OdzRace(j) Then
                            If KeyCheck(j) = False Then Continue For
                            Call Odds_Tosu(Run, intVal(開催情報.KS(i).Tosu(j)))

                            RacePath = Base & j.ToString("00")
                            For k = 0 To 5
                                If App設定.OdzSiki(k) And Run(k) Then
                                    If System.IO.File.Exists(RacePath & Lbl(k)) = False Then
                                        Pdk(i).Odds(j, k + 1) = "○"
                                    Else
                                        ' For k 0 to 5, a present file is marked only if the start
                                        ' time parses, the clock is inside the window and the file
                                        ' is not final.
                                        If TimeSpan.TryParse(開催情報.KS(i).Start(j), S1) Then
                                            DTY = DateTime.Parse(開催情報.KS(i).Start(j))
                                            DT1 = DTY.AddMinutes(-frmMain.ToolStripComboBox7.SelectedIndex)

                                            T1 = TimeSpan.Parse(開催情報.KS(i).Start(j))
                                            T2 = T1 - TimeSpan.Parse(Str) '発走時刻の設定時間前
                                            ' The window is open at both ends. For a 15:40 start
                                            ' with 30 minutes set, it runs from just after 15:10
                                            ' to just before 15:40.
                                            If Now.TimeOfDay < T1 And Now.TimeOfDay > T2 Then '発走時刻の設定時間前から発走まで
                                                If Odds_Kakutei(k, RacePath & Lbl(k)) = False Then
                                                    Pdk(i).Odds(j, k + 1) = "○"
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next k

                            ' After the window check for k 0 to 5, k = 6 gets the same post-time
                            ' rule as in Padock_Load.
                            k = 6
                            If App設定.OdzSiki(k) Then
                                If Run(k) Then
                                    If System.IO.File.Exists(RacePath & Lbl(k)) = False Then
                                        Pdk(i).Odds(j, k + 1) = "○"

                                    Else
                                        '複勝の場合は発走時刻と比較して判定する
                                        If Odds_Kakutei(k, RacePath & Lbl(k)) = False Then
                                            Pdk(i).Odds(j, k + 1) = Start_Check(k, 開催情報.KS(i).Start(j))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next j
                End If
            End If
        Next i
        Call Padock_Check()
    End Sub

    Private Sub Padock_Check()
        ' DoEvents lets the main form process pending messages before the scan.
        Call DoEvents()
        For i = 1 To 開催情報.KsSum

            ' If any race has "○" in columns 1 to 6, the meeting flag (0,0) is set, along with the
            ' flag in column 0 of each such race.
            If Pdk(i).Odds(0, 0) = "" Then
                For j = 1 To 12
                    For k = 1 To 6
                        If Pdk(i).Odds(j, k) = "○" Then
                            Pdk(i).Odds(0, 0) = "○"
                            Pdk(i).Odds(j, 0) = "○"
                        End If
                    Next k
                Next j
            End If
            ' Column 7 (k = 6) is rolled up separately into (0,7), whether or not (0,0) was
            ' already set.
            For j = 1 To 12
                If Pdk(i).Odds(j, 7) = "○" Then
                    Pdk(i).Odds(0, 7) = "○"
                End If
            Next j
        Next i
  End Sub
End Module
