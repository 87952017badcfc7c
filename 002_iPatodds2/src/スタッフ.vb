' Builds a per-runner history of jockeys and trainers from race files on disk and shows it in
' frmDen's grids. Pat_Kisi parses each race's files through pDen, pWak and pSei into the 33-column
' SrtDen table. It sorts that table to list distinct jockeys and trainers with their ride counts,
' then sorts by a date, venue and race key and copies every row into Kisi. Form_Kisi and Form_Chok
' filter Kisi by name into detail grids, and they run Pat_Kisi first when KisiSum is 0. All state,
' including the loop counters, lives in module-level fields, and Option Compare Text makes every
' string = and InStr here case-insensitive.
Option Compare Text

Imports System.Windows.Forms
Imports System.IO

Module スタッフ

    ''' <summary>
    ''' k, n and t are shared by all procedures here. k is the runner number in Pat_Kisi and the
    ''' next grid row in Form_Kisi and Form_Chok, so those two reset it only after any Pat_Kisi
    ''' call.
    ''' </summary>
    Private k As Integer
    Private n As Integer
    ''' <summary>
    ''' t holds the runner count parsed from the race file and bounds the per-runner loop.
    ''' </summary>
    Private t As Integer


    ''' <summary>
    ''' Number of result rows searched for a horse number in each race; it is set to 18 only once a
    ''' .den file has been found.
    ''' </summary>
    Private SeiCount As Integer

    ''' <summary>
    ''' Age keeps its last value when a runner's age text matches neither sex marker, so that runner
    ''' reuses the previous runner's age in the KisiAge maximum.
    ''' </summary>
    Private Age As Integer

    ''' <summary>
    ''' i and j are module-level too, so a Pat_Kisi call made from Form_Kisi or Form_Chok overwrites
    ''' them before those callers start their own loops.
    ''' </summary>
    Private i As Integer, j As Integer
    ''' <summary>
    ''' kz counts runner rows written to SrtDen across all races, drives the progress bar and ends
    ''' up as KisiSum.
    ''' </summary>
    Private kz As Integer

    ' 文字列関数
    Private Yomi As String

    ''' <summary>
    ''' The first index is the field number 1..33, as in the inline comments, and the second is the
    ''' runner row 1..kz, with 0 unused. Runners sit in the last dimension because ReDim Preserve
    ''' can only grow that one.
    ''' </summary>
    Private SrtDen(,) As String

    ' クラス
    Private Srt As Sort
    ''' <summary>
    ''' Den, Wak and Sei are recreated for every race so nothing parsed for one race leaks into the
    ''' next.
    ''' </summary>
    Private Den As pDen
    Private Wak As pWak
    Private Sei As pSei


    ''' <summary>
    ''' Kisi holds SrtDen's rows in final sort order at indices 1..KisiSum; Form_Kisi and Form_Chok
    ''' both read it.
    ''' </summary>
    Public Kisi() As Chok_Info
    Public Chok() As Chok_Info

    ''' <summary>
    ''' KisiAge is the largest age parsed during the last Pat_Kisi run.
    ''' </summary>
    Public KisiAge As Integer
    Public ChokAge As Integer
    ''' <summary>
    ''' KisiSum is the total number of runner rows; 0 makes Form_Kisi and Form_Chok build the table
    ''' first.
    ''' </summary>
    Public KisiSum As Integer
    Public ChokSum As Integer

    ''' <summary>
    ''' One runner in one race, with every field kept as text; the numbered SrtDen columns are
    ''' copied into these fields by position.
    ''' </summary>
    Structure Chok_Info
        Public Baba As String
        Public Kaiji As String
        Public Nichi As String
        Public Date8 As String
        Public Race As String
        Public Tosu As String
        Public Hasou As String
        Public Sara As String
        Public Kigo As String
        Public Hondai As String
        Public Joken As String
        Public Turf As String
        Public Kyori As String
        Public Jotai As String
        Public Tenki As String
        Public Wak As String
        Public Uma As String
        Public Bamei As String
        Public Age As String
        Public Batai As String
        Public Futan As String
        Public Kisi As String
        Public Minarai As String
        Public Zogen As String
        Public Chok As String
        Public Tan As String
        Public Ninki As String
        Public GetOdds As String
        Public Chakujun As String
        Public Chakusa As String
        Public Chaku01 As String
        Public ChakuTime As String
        Public Sort As String
    End Structure



    ''' <summary>
    ''' Scans up to 12 races for each combo entry after index 0 and collects one row per runner. It
    ''' fills the jockey grid (DataGridView20) and the trainer grid (DataGridView21) with distinct
    ''' names and counts, then stores all rows in Kisi.
    ''' </summary>
    Public Sub Pat_Kisi()

        kz = 0
        ChokAge = 0
        KisiAge = 0
        KisiSum = 0

        ' Dropping the array and re-dimensioning it to zero runners makes a repeated run start
        ' empty, matching kz = 0 above.
        SrtDen = Nothing
        ReDim SrtDen(33, 0)

        Dim Rc As Integer

        Dim m As Integer

        With frmDen
            ' Rc counts the combo entries after index 0, which are the only ones scanned.
            Rc = .ComboBox1.Items.Count - 1
            .ToolStripProgressBar1.Value = 0
            ' Provisional maximum for 12 races of 18 runners per entry; for example, Rc = 3 gives
            ' 648. It is replaced by the real row count after the loops.
            .ToolStripProgressBar1.Maximum = Rc * 12 * 18

            For i = 1 To .ComboBox1.Items.Count - 1     ' 年月
                For j = 1 To 12     ' ないし 3 ~ 4 回
                    ' The base path joins OdzPath, the first four of the entry's last eight
                    ' characters as a folder, the entry text and a two-digit race suffix (j = 5
                    ' gives "R05"). ".den" is appended only for the existence test; the parsers
                    ' receive the base path.
                    Yomi = App設定.OdzPath & Left(Right(.ComboBox1.Items(i).ToString, 8), 4) & "\" & .ComboBox1.Items(i).ToString & "R" & Format(j, "00")

                    Den = New pDen
                    Wak = New pWak
                    Sei = New pSei

                    ' When the .den file is absent none of the three parsers runs, and the
                    ' FileExists test below decides whether this race contributes rows.
                    If File.Exists(Yomi & ".den") Then
                        Den.Pat_Den(Yomi)
                        Sei.Pat_Sei(Yomi)
                        Wak.Pat_Odds(Yomi)
                        SeiCount = 18
                    End If
                    If Den.FileExists = True Then   ' DEN ファイルをチェック

                        t = intVal(Den.Tosu)        ' 頭数を取得
                        ' 配当
                        Wak.Odds_Ninki()

                        For k = 1 To t      ' k は 出走 番
                            ' DoEvents lets the form repaint the progress bar during the long
                            ' scan.
                            DoEvents()
                            kz += 1
                            .ToolStripProgressBar1.Value = kz

                            ' Each runner grows the array by one row, keeping all earlier rows.
                            ReDim Preserve SrtDen(33, kz)

                            ' Age text carrying a one-character sex marker loses its first
                            ' character before Val, for example "牡4" gives 4. Text that contains
                            ' せん once widened loses two characters instead.
                            If (InStr(Den.Age(k), "牡") > 0 Or InStr(Den.Age(k), "牝") > 0) Then
                                Age = CInt(Val(Microsoft.VisualBasic.Right(Den.Age(k), Len(Den.Age(k)) - 1)))
                            ElseIf InStr(StrConv(Den.Age(k), VbStrConv.Wide), "せん") > 0 Then
                                Age = CInt(Val(Microsoft.VisualBasic.Right(Den.Age(k), Len(Den.Age(k)) - 2)))
                            End If

                            ' KisiAge keeps the maximum age over all runners read.
                            If KisiAge < Age Then
                                KisiAge = Age
                            End If

                            ' 1.馬場
                            SrtDen(1, kz) = Den.Baba
                            ' 2.回次
                            SrtDen(2, kz) = Den.Kaiji
                            ' 3.日次
                            SrtDen(3, kz) = Den.Nichi
                            ' 4.年月日
                            SrtDen(4, kz) = Den.Date8
                            ' 5.RaceNo
                            SrtDen(5, kz) = Den.Race
                            ' 6.頭数
                            SrtDen(6, kz) = Den.Tosu
                            ' 7.発走
                            SrtDen(7, kz) = Den.Hasou
                            ' 8.更新日次
                            SrtDen(8, kz) = Den.Sara
                            ' 9.記号
                            SrtDen(9, kz) = Den.Kigo
                            ' 10.本題
                            SrtDen(10, kz) = Den.Hondai
                            ' 11.条件
                            If InStr(Den.Joken, "G") <> 0 Or InStr(Den.Joken, "J") <> 0 Then
                                ' Conditions containing G or J (either case, under Option Compare
                                ' Text) are widened to full-width characters; all others are
                                ' stored as read.
                                SrtDen(11, kz) = StrConv(Den.Joken, VbStrConv.Wide)
                            Else
                                SrtDen(11, kz) = Den.Joken
                            End If

                            ' 12.距離
                            SrtDen(12, kz) = Den.Kyori
                            ' 13.芝・ダ
                            SrtDen(13, kz) = Den.Turf
                            ' 14.状態
                            SrtDen(14, kz) = Den.Jotai
                            ' 15.天気
                            SrtDen(15, kz) = Den.Tenki
                            ' 16.枠番
                            SrtDen(16, kz) = Den.Wak(k)
                            ' 17.馬番
                            SrtDen(17, kz) = Trim(Den.Uma(k))
                            ' 18.馬名
                            SrtDen(18, kz) = Den.Bamei(k)
                            ' 19.Ag
                            SrtDen(19, kz) = Den.Age(k)
                            ' 20.馬体重
                            SrtDen(20, kz) = Den.Batai(k)
                            ' 21.負担重量
                            SrtDen(21, kz) = Den.Juryo(k)
                            ' 22.騎手
                            SrtDen(22, kz) = Den.Kisi(k)
                            ' 23.見習騎手等
                            SrtDen(23, kz) = Den.Minarai(k)
                            ' 24.増減
                            SrtDen(24, kz) = Den.ZogenPlsMns(k)
                            ' 25.調教師
                            SrtDen(25, kz) = Den.Chok(k)

                            ' Without an odds file, columns 26 to 28 stay Nothing for this runner.
                            If Wak.FileExists = True Then
                                ' 26.単勝
                                SrtDen(26, kz) = Wak.Tan(k)
                                ' 27.人気
                                SrtDen(27, kz) = Wak.RankTan(k)
                                '  28.レース配当
                                SrtDen(28, kz) = Wak.GetOdds
                            End If

                            ' Result columns 29 to 32 are filled only when the result file was
                            ' parsed.
                            If Sei.FileExists = True Then
                                ' 29.着順
                                For n = 1 To SeiCount
                                    ' Searches result rows 1..SeiCount for this runner's horse
                                    ' number; Val ignores padding in the stored number. With no
                                    ' matching row, columns 29 and 30 stay Nothing.
                                    If k = Val(Sei.UmaNo(n)) Then
                                        ' The finish position is stored as the text of intVal's
                                        ' result, and the test against "1" below depends on that
                                        ' form.
                                        SrtDen(29, kz) = intVal(Trim(Sei.Chakujun(n))).ToString
                                        ' 30.着差
                                        SrtDen(30, kz) = Trim(Sei.Chakusa(n))
                                    End If
                                Next


                                '  31.１着馬
                                '  32.１着馬とのタイム差
                                If SrtDen(29, kz) = "1" Then
                                    ' A winner takes its name and margin from result row 2, and
                                    ' every other runner takes them from row 1.
                                    SrtDen(31, kz) = Sei.Bamei(2).Trim
                                    SrtDen(32, kz) = Sei.Chakusa(2).Trim
                                Else
                                    SrtDen(31, kz) = Sei.Bamei(1).Trim
                                    SrtDen(32, kz) = Sei.Chakusa(1).Trim
                                End If
                            End If
                            ' ソート キー
                            SrtDen(33, kz) = Den.Date8 & BabaNo_TohyoMax(Den.Baba) & Format((12 - Val(Den.Race)), "00")

                        Next k

                    End If

                    ' The three parsers are released here; the next iteration creates fresh ones.
                    Den = Nothing
                    Wak = Nothing
                    Sei = Nothing

                Next j

            Next i

            ' The maximum is set to the real row count so the bar ends full.
            .ToolStripProgressBar1.Maximum = kz
        End With


        ' distinct 騎手
        KisiSum = kz


        ' Yomi holds the previous row's name during the distinct pass, so it is cleared before the
        ' pass starts.
        k = 0
        n = 0
        Yomi = ""

        Srt = New Sort
        ' Sorts the KisiSum rows on the jockey column 22, with column 33 also passed. The distinct
        ' pass below needs equal names to sit next to each other.
        Srt.Sort_Max_Preserve(SrtDen, KisiSum, 22, 33)
        Srt = Nothing

        m = 1

        ' サブメニュー 騎手
        With frmDen.DataGridView20
            .Rows.Clear()
            .Invalidate()
            ' For each row, n counts matching names from i to the end. A grid row is added only
            ' when the name differs from the previous one, which is at the first row of each
            ' group, so n is that group's size. For example, names A, A, B give rows "001 A 002"
            ' and "002 B 001".
            For i = 1 To KisiSum
                DoEvents()

                n = 0
                For j = i To KisiSum
                    If SrtDen(22, i) = SrtDen(22, j) Then
                        n += 1
                    End If
                Next j

                If Yomi <> SrtDen(22, i) Then
                    Yomi = SrtDen(22, i)

                    .Rows.Add(m.ToString("000"), Yomi, n.ToString("000"))

                    k += 1
                    m += 1

                End If
            Next i

            .Update()
        End With  ' DataGridView20

        k = 0
        n = 0
        Yomi = ""

        Srt = New Sort
        ' Same pass as for jockeys, on the trainer column 25, filling DataGridView21.
        Srt.Sort_Max_Preserve(SrtDen, KisiSum, 25, 33)
        Srt = Nothing


        ' distinct 調教師
        m = 1

        ' サブメニュー 調教師
        With frmDen.DataGridView21
            .Rows.Clear()

            ' Counting and first-of-group detection work exactly as in the jockey pass above.
            For i = 1 To KisiSum
                DoEvents()

                n = 0
                For j = i To KisiSum
                    If SrtDen(25, i) = SrtDen(25, j) Then
                        n += 1
                    End If
                Next j

                If Yomi <> SrtDen(25, i) Then
                    Yomi = SrtDen(25, i)

                    .Rows.Add(m.ToString("000"), Yomi, n.ToString("000"))

                    k += 1
                    m += 1

                End If

            Next i
            .Update()
        End With ' DataGridView21

        Srt = New Sort
        ' Column 33 is Date8, then the venue code from BabaNo_TohyoMax, then 12 minus the race
        ' number in two digits. Race 11 gives "01" and race 3 gives "09", so within one date and
        ' venue the key order is the reverse of race order.
        Srt.Sort_Max_Preserve(SrtDen, KisiSum, 33, 33)
        Srt = Nothing

        Erase Kisi
        ' Kisi gets KisiSum + 1 elements; element 0 stays empty so its indices line up with
        ' SrtDen's rows.
        ReDim Kisi(KisiSum)

        For i = 1 To KisiSum
            DoEvents()

            Kisi(i).Baba = SrtDen(1, i)
            Kisi(i).Kaiji = SrtDen(2, i)
            Kisi(i).Nichi = SrtDen(3, i)
            Kisi(i).Date8 = SrtDen(4, i)
            Kisi(i).Race = SrtDen(5, i)
            Kisi(i).Tosu = SrtDen(6, i)
            Kisi(i).Hasou = SrtDen(7, i)
            Kisi(i).Sara = SrtDen(8, i)
            Kisi(i).Kigo = SrtDen(9, i)
            Kisi(i).Hondai = SrtDen(10, i)
            Kisi(i).Joken = SrtDen(11, i)
            Kisi(i).Kyori = SrtDen(12, i)
            Kisi(i).Turf = SrtDen(13, i)
            Kisi(i).Jotai = SrtDen(14, i)
            Kisi(i).Tenki = SrtDen(15, i)
            Kisi(i).Wak = SrtDen(16, i)
            Kisi(i).Uma = SrtDen(17, i)
            Kisi(i).Bamei = SrtDen(18, i)
            Kisi(i).Age = SrtDen(19, i)
            Kisi(i).Batai = SrtDen(20, i)
            Kisi(i).Futan = SrtDen(21, i)
            Kisi(i).Kisi = SrtDen(22, i)
            Kisi(i).Minarai = SrtDen(23, i)
            Kisi(i).Zogen = SrtDen(24, i)
            Kisi(i).Chok = SrtDen(25, i)
            Kisi(i).Tan = SrtDen(26, i)
            Kisi(i).Ninki = SrtDen(27, i)
            Kisi(i).GetOdds = SrtDen(28, i)
            Kisi(i).Chakujun = SrtDen(29, i)
            Kisi(i).Chakusa = SrtDen(30, i)
            Kisi(i).Chaku01 = SrtDen(31, i)
            Kisi(i).ChakuTime = SrtDen(32, i)
        Next

        ' Brings TabPage20 forward so the rebuilt lists are visible.
        With frmDen.TabControl1
            .Select()
            .SelectedTab = frmDen.TabPage20
        End With

        On Error GoTo ErrPROC
ExitPROC:
        Exit Sub
ErrPROC:
        Resume ExitPROC
    End Sub

    ''' <summary>
    ''' Lists every stored ride of one jockey in DataGridView8, colouring the popularity, finish and
    ''' weight-change cells.
    ''' </summary>
    Public Sub Form_Kisi(ByVal KisiName As String)

        ' A blank name leaves the grid untouched.
        If Trim(KisiName) = "" Then
            Exit Sub
        End If

        ' The table is built on first use only; later calls reuse Kisi until Pat_Kisi runs again.
        If KisiSum = 0 Then
            Pat_Kisi()
        End If
        DoEvents()

        ' k tracks the row that Rows.Add has just created, which holds only because the grid is
        ' cleared first.
        k = 0

        With frmDen.DataGridView8
            .Rows.Clear()
            .RowCount = 0
        End With


        For i = 1 To KisiSum
            ' Under Option Compare Text this name match is case-insensitive.
            If Kisi(i).Kisi = KisiName Then

                With frmDen.DataGridView8
                    ' Rows.Add with one value fills column 0 with the date; the other columns are
                    ' set by index through k.
                    .Rows.Add(Kisi(i).Date8)
                    .Item(1, k).Value = Kisi(i).Baba
                    .Item(2, k).Value = Kisi(i).Race
                    .Item(3, k).Value = Kisi(i).Joken
                    .Item(4, k).Value = Kisi(i).Turf & Kisi(i).Kyori
                    .Item(5, k).Value = Kisi(i).Tosu
                    .Item(6, k).Value = Kisi(i).Wak
                    .Item(7, k).Value = Kisi(i).Uma
                    .Item(8, k).Value = Kisi(i).Bamei
                    .Item(9, k).Value = Kisi(i).Ninki
                    .Item(10, k).Value = Kisi(i).Chakujun
                    .Item(11, k).Value = Kisi(i).Tan
                    .Item(12, k).Value = Kisi(i).Minarai
                    .Item(13, k).Value = Kisi(i).Kisi
                    .Item(14, k).Value = Kisi(i).Futan
                    .Item(15, k).Value = Kisi(i).Batai
                    .Item(16, k).Value = Kisi(i).Zogen
                    .Item(17, k).Value = Kisi(i).Hondai
                    .Item(18, k).Value = Kisi(i).Chok
                    .Item(19, k).Value = Kisi(i).Chakusa
                    .Item(20, k).Value = Kisi(i).Chaku01

                    ' Popularity ranks 1 to 5 each give column 9 a fixed OLE colour; any other
                    ' value, including non-numeric text that Val reads as 0, keeps the default
                    ' colour.
                    Select Case Val(Kisi(i).Ninki)
                        Case 1 : .Rows(k).Cells(9).Style.BackColor = ColorTranslator.FromOle(&HC0C0FF)
                        Case 2 : .Rows(k).Cells(9).Style.BackColor = ColorTranslator.FromOle(&HFFFF80)
                        Case 3 : .Rows(k).Cells(9).Style.BackColor = ColorTranslator.FromOle(&H80FFFF)
                        Case 4 : .Rows(k).Cells(9).Style.BackColor = ColorTranslator.FromOle(&HC0FFC0)
                        Case 5 : .Rows(k).Cells(9).Style.BackColor = ColorTranslator.FromOle(&HE0E0E0)
                    End Select


                    Select Case Val(Kisi(i).Chakujun)
                        Case 1 : .Rows(k).Cells(10).Style.BackColor = ColorTranslator.FromOle(&HC0C0FF)
                        Case 2 : .Rows(k).Cells(10).Style.BackColor = ColorTranslator.FromOle(&HFFFF80)
                        Case 3 : .Rows(k).Cells(10).Style.BackColor = ColorTranslator.FromOle(&H80FFFF)
                        Case 4 : .Rows(k).Cells(10).Style.BackColor = ColorTranslator.FromOle(&HC0FFC0)
                        Case 5 : .Rows(k).Cells(10).Style.BackColor = ColorTranslator.FromOle(&HE0E0E0)
                    End Select

                    ' Val reads signed weight changes, so "-12" gives -12 and a pink cell, and
                    ' "+10" gives 10 and an aquamarine cell. Changes from -9 to 9 keep the default
                    ' colour.
                    Select Case Val(Kisi(i).Zogen)
                        Case -99 To -10
                            .Rows(k).Cells(16).Style.BackColor = Color.LightPink
                        Case 10 To 99
                            .Rows(k).Cells(16).Style.BackColor = Color.Aquamarine
                    End Select

                End With

                k += 1
            End If
        Next i

        With frmDen.TabControl2
            ' The tab switches only when at least one ride matched.
            If k > 0 Then
                .Select()
                .SelectedTab = .TabPages(5)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Lists every stored runner of one trainer in DataGridView9, with the same columns and
    ''' colouring as Form_Kisi.
    ''' </summary>
    Public Sub Form_Chok(ByVal ChokName As String)

        If Trim(ChokName) = "" Then
            Exit Sub
        End If

        If KisiSum = 0 Then
            Pat_Kisi()
        End If
        DoEvents()

        k = 0

        With frmDen.DataGridView9
            .Rows.Clear()
            .RowCount = 0
        End With
        With frmDen.DataGridView9
            For i = 1 To KisiSum
                ' Under Option Compare Text this name match is case-insensitive.
                If Kisi(i).Chok = ChokName Then

                    .Rows.Add(Kisi(i).Date8)

                    .Item(1, k).Value = Kisi(i).Baba
                    .Item(2, k).Value = Kisi(i).Race
                    .Item(3, k).Value = Kisi(i).Joken
                    .Item(4, k).Value = Kisi(i).Turf & Kisi(i).Kyori
                    .Item(5, k).Value = Kisi(i).Tosu
                    .Item(6, k).Value = Kisi(i).Wak
                    .Item(7, k).Value = Kisi(i).Uma
                    .Item(8, k).Value = Kisi(i).Bamei
                    .Item(9, k).Value = Kisi(i).Ninki
                    .Item(10, k).Value = Kisi(i).Chakujun
                    .Item(11, k).Value = Kisi(i).Tan
                    .Item(12, k).Value = Kisi(i).Minarai
                    .Item(13, k).Value = Kisi(i).Kisi
                    .Item(14, k).Value = Kisi(i).Futan
                    .Item(15, k).Value = Kisi(i).Batai
                    .Item(16, k).Value = Kisi(i).Zogen
                    .Item(17, k).Value = Kisi(i).Hondai
                    .Item(18, k).Value = Kisi(i).Chok
                    .Item(19, k).Value = Kisi(i).Chakusa
                    ' Rows(k).Cells(20) is the same cell that Item(20, k) would address.
                    .Rows(k).Cells(20).Value = Kisi(i).Chaku01

                    Select Case Val(Kisi(i).Ninki)
                        Case 1 : .Item(9, k).Style.BackColor = ColorTranslator.FromOle(&HC0C0FF)
                        Case 2 : .Item(9, k).Style.BackColor = ColorTranslator.FromOle(&HFFFF80)
                        Case 3 : .Item(9, k).Style.BackColor = ColorTranslator.FromOle(&H80FFFF)
                        Case 4 : .Item(9, k).Style.BackColor = ColorTranslator.FromOle(&HC0FFC0)
                        Case 5 : .Item(9, k).Style.BackColor = ColorTranslator.FromOle(&HE0E0E0)
                    End Select

                    Select Case Val(Kisi(i).Chakujun)
                        Case 1 : .Item(10, k).Style.BackColor = ColorTranslator.FromOle(&HC0C0FF)
                        Case 2 : .Item(10, k).Style.BackColor = ColorTranslator.FromOle(&HFFFF80)
                        Case 3 : .Item(10, k).Style.BackColor = ColorTranslator.FromOle(&H80FFFF)
                        Case 4 : .Item(10, k).Style.BackColor = ColorTranslator.FromOle(&HC0FFC0)
                        Case 5 : .Item(10, k).Style.BackColor = ColorTranslator.FromOle(&HE0E0E0)
                    End Select

                    Select Case Val(Kisi(i).Zogen)
                        Case -99 To -10
                            .Rows(k).Cells(16).Style.BackColor = Color.LightPink
                        Case 10 To 99
                            .Rows(k).Cells(16).Style.BackColor = Color.Aquamarine
                    End Select

                    k += 1
                End If
            Next i
        End With

        With frmDen.TabControl2
            If k > 0 Then
                .Select()
                ' The trainer view is tab index 6, one after the jockey view's tab 5.
                .SelectedTab = .TabPages(6)
            End If
        End With

    End Sub


    Public Sub PAT_DB_Text(ByVal Nendo As String)


    End Sub

    Public Sub PAT_DB_READ(ByVal Nendo As String, ByVal Index As Integer)


    End Sub

    Public Sub DataBase_Kisi(ByVal KisiName As String, ByVal dbNendo As String, ByVal dbData As Integer)

    End Sub

End Module
