' Exports time-series odds to Excel for each checked race in the main form's list. For each race
' it opens the matching odds files through the module-level readers, fills a seven-sheet workbook,
' saves it and unchecks the row. Excel_JRA_Odds_RTD drives the loop and replaces the readers for
' every row. Sheet_Odds relies on Wak having already read record 1. It lays out each sheet with
' label columns on the left and one column per stored snapshot, with row 3 holding each snapshot's
' time.
Option Explicit On
Imports Microsoft.Office.Interop


Module シート時系列

    ''' <summary>
    ''' Readers shared by both procedures. They are replaced with new instances for every list row
    ''' and set to Nothing at the end of that row.
    ''' </summary>
    Dim Wak As pWak
    Dim Uma As pUma
    Dim Wide As pWide
    Dim Tan2 As pTan2
    Dim Fuk3 As pFuk3
    Dim Tan3 As pTan3
    Dim Den As pDen

    ''' <summary>
    ''' Processes every checked row of frmMain.ListView1 in order, reporting progress in the status
    ''' bar and the elapsed time at the end. Unchecked rows are skipped but still advance the
    ''' progress bar.
    ''' </summary>
    Sub Excel_JRA_Odds_RTD()
        Dim i As Integer
        Dim FilName As String
        Dim Nen As String
        Dim t1 As Date

        t1 = Now


        With frmMain.ListView1.Items
            If .Count = 0 Then Exit Sub

            frmMain.ToolStripProgressBar1.Maximum = .Count
            frmMain.ToolStripProgressBar1.Value = 0

            For i = 0 To .Count - 1

                ' Fresh readers for each row keep state from the previous race from carrying over.
                ' This happens even for rows that are not checked.
                Wak = New pWak
                Uma = New pUma
                Wide = New pWide
                Tan2 = New pTan2
                Fuk3 = New pFuk3
                Tan3 = New pTan3
                Den = New pDen

                If .Item(i).Checked Then
                    DoEvents()

                    ' Takes the last eight characters of subitem 2 and keeps the first four of
                    ' those. That segment names the subfolder under both xlsPath and OdzPath. A
                    ' text shorter than eight characters is used whole before the Left.
                    Nen = Left(Right(.Item(i).SubItems(2).Text, 8), 4)

                    ' The workbook is prepared before any reader is opened. Everything later
                    ' reaches it only through xlApp.ActiveWorkbook, including the Save below.
                    GetExcel(xlsPath & Nen & "\", .Item(i).SubItems(3).Text, 7)
                    ' All seven files share this base path and differ only by extension, so they
                    ' must sit in the same folder.
                    FilName = OdzPath & Nen & "\" & .Item(i).SubItems(3).Text
                    Wak.KS_OPEN(FilName & ".wak")
                    Uma.KS_OPEN(FilName & ".uma")
                    Wide.KS_OPEN(FilName & ".wide")
                    Tan2.KS_OPEN(FilName & ".tan")
                    Fuk3.KS_OPEN(FilName & ".fuk3")
                    Tan3.KS_OPEN(FilName & ".tan3")
                    Den.Pat_Den(FilName & ".den")

                    ' Record 1 supplies the header fields and runner count that Sheet_Odds reads
                    ' before it walks the remaining records.
                    Wak.KS_READ(1)

                    ' When this check fails nothing is written or saved, but the row is still
                    ' unchecked and Excel_Nothing still runs.
                    If (Wak.FileExists) Then
                        ' Screen updating is off only while the sheets are filled, so the many
                        ' single-cell writes do not each repaint.
                        xlApp.ScreenUpdating = False
                        Sheet_Odds(intVal(Wak.Race))

                        xlApp.ScreenUpdating = True


                        xlApp.ActiveWorkbook.Save()
                    End If

                    ' Unchecking marks the row as done, so running the export again skips races
                    ' already written.
                    .Item(i).Checked = False

                    Excel_Nothing()

                End If

                Den = Nothing
                Wak = Nothing
                Uma = Nothing
                Tan2 = Nothing
                Wide = Nothing
                Fuk3 = Nothing
                Tan3 = Nothing

                GC.Collect()
                frmMain.ToolStripProgressBar1.Value = i
            Next i
        End With

        frmMain.ToolStripStatusLabel3.Text = ""
        frmMain.ToolStripStatusLabel4.Text = ""
        frmMain.ToolStripProgressBar1.Value = 0
        ' Subtracting two Date values gives a TimeSpan. The format shows only its minutes and
        ' seconds components, with the two literal characters escaped by backslashes.
        Dim t2 = Now - t1

        frmMain.ToolStripStatusLabel2.Text = "出力終了 " & t2.ToString("mm\分ss\秒")
    End Sub

    ''' <summary>
    ''' Rebuilds all seven sheets of the active workbook from the current readers. Each section
    ''' writes its label columns from the first record, then one odds column per record read with
    ''' KS_READ. The win/place and frame sheets are filled in one shared pass over Wak's records.
    ''' </summary>
    Private Sub Sheet_Odds(ByVal RaceNo As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim N As Integer
        Dim c As Integer
        Dim s As String
        Dim sheetname() As String

        Dim C_wakjun As Integer


        Dim Tosu As Integer
        Dim SeriesNo As Integer


        C_wakjun = 0

        Tosu = Wak.Tosu



        '=================================================
        ReDim Preserve sheetname(7)
        sheetname(0) = ""
        ' Element i of this array names sheet i in the loop below; element 0 is not used there.
        sheetname(1) = "単複"
        sheetname(2) = "枠連"
        sheetname(3) = "馬連"
        sheetname(4) = "ワイド"
        sheetname(5) = "馬単"
        sheetname(6) = "３連複"
        sheetname(7) = "３連単"


        frmMain.ToolStripStatusLabel2.Text = Wak.Year & "年 " & Wak.Month & "月 " & Wak.Day & "日 " & Wak.Baba & " " & Wak.Race & "R " & Wak.OddsTime

        '==============================================================================

        frmMain.ToolStripStatusLabel3.Text = " シート準備中。。。"

        ' Every sheet is cleared and given the same header row whether or not its odds file
        ' exists. A race missing a bet type therefore still gets a titled, empty sheet.
        For i = 1 To 7


            xlSheet = xlApp.ActiveWorkbook.Sheets(i)
            With xlSheet

                .Select()

                .Cells.Clear()

                ' Sheets 5 to 7 get wider columns than sheets 1 to 4.
                Select Case i
                    Case 1, 2, 3, 4
                        .Cells.ColumnWidth = 6
                    Case 5, 6, 7
                        .Cells.ColumnWidth = 8
                End Select
                .Cells.Interior.ColorIndex = 2

                .Range("A1:B1,I1").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                .Range("A1").Select()
                .Range("A1").Value = Wak.Race & "R"

                .Range("B1").Value = Wak.Baba
                .Range("C1").Value = Wak.Year & "年 " & Wak.Month & "月 " & Wak.Day & "日 " & Wak.Kaiji & "回 " & Wak.Nichi & "日"

                .Range("G1").Value = Den.Start & " 発走"
                .Range("I1").Value = Trim(Wak.Joken)
                .Range("J1").Value = Trim(Wak.Sara)
                .Range("N1").Value = Trim(Wak.Hondai)

                .Range("J2").Value = Trim(Den.Turf & " " & Den.Kyori)
                ' Sheets are addressed and renamed by position, so the workbook needs at least
                ' seven sheets in this order.
                .Name = sheetname(i)

            End With

        Next i


        '===============================
        '　単　勝
        '===============================
        Tosu = intVal(Wak.Tosu)

        frmMain.ToolStripStatusLabel3.Text = " 単複シート"

        xlSheet = xlApp.ActiveWorkbook.Sheets(1)

        With xlSheet

            ' Three stacked blocks share columns A and B. With Tosu = 16, the first header is row
            ' 3 with runners in rows 4 to 19. The second label is row 21, its header row 22 and
            ' its runners rows 23 to 38. The third label is row 40, its header row 41 and its
            ' runners rows 42 to 57.
            .Range("A2").Value = "単勝"
            .Range("A3").Value = "枠番"
            .Range("B3").Value = "馬番"

            .Range("A" & Tosu + 5).Value = "複勝L"
            .Range("A" & Tosu + 6).Value = "枠番"
            .Range("B" & Tosu + 6).Value = "馬番"

            .Range("A" & Tosu * 2 + 8).Value = "複勝H"
            .Range("A" & Tosu * 2 + 9).Value = "枠番"
            .Range("B" & Tosu * 2 + 9).Value = "馬番"

            For i = 1 To Tosu
                DoEvents()

                ' k is runner i's value from Wak.Wakjun, read from record 1. It supplies the
                ' column A value and its fill colour in all three blocks.
                k = Wak.Wakjun(i)

                .Range("A" & i + 3).Value = k
                .Range("B" & i + 3).Value = i


                .Range("A" & i + 3).Interior.ColorIndex = Wakjun_Color(k)

                .Range("B" & i + Tosu + 6).Value = i
                .Range("A" & i + Tosu + 6).Value = k
                .Range("A" & i + Tosu + 6).Interior.ColorIndex = Wakjun_Color(k)

                .Range("B" & i + Tosu * 2 + 9).Value = i
                .Range("A" & i + Tosu * 2 + 9).Value = k
                .Range("A" & i + Tosu * 2 + 9).Interior.ColorIndex = Wakjun_Color(k)

                ' Font index 2 is set only for the values 2, 3 and 4; all other values keep the
                ' default font colour.
                If k = 2 Or k = 3 Or k = 4 Then
                    .Range("A" & i + 3).Font.ColorIndex = 2
                    .Range("A" & i + Tosu + 6).Font.ColorIndex = 2
                    .Range("A" & i + Tosu * 2 + 9).Font.ColorIndex = 2
                End If
            Next i

            ' A single range covers all three blocks, from row 2 down to row 3·Tosu + 9 (B57 when
            ' Tosu is 16).
            .Range(.Range("A2"), .Range("B" & Tosu * 3 + 9)).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

        End With

        i = 0
        j = 0

        '===============================
        '　枠　連
        '===============================
        frmMain.ToolStripStatusLabel3.Text = " 枠連シート"
        xlSheet = xlApp.ActiveWorkbook.Sheets(2)

        With xlSheet
            .Range("A3").Value = "枠番"
            .Range("B3").Value = "枠番"

            ' Pair rows are written only when Wak.WakOdds is true. Otherwise sheet 2 keeps just
            ' its header and the two column labels.
            If Wak.WakOdds Then

                ' The 36 slots fill rows 4 to 39, with labels taken from record 1 of Wak.
                For i = 1 To 36
                    DoEvents()

                    k = intVal(Wak.zWak1(i))
                    N = intVal(Wak.zWak2(i))

                    .Range("A" & i + 3).Value = k
                    .Range("B" & i + 3).Value = N

                    .Range("A" & i + 3).Interior.ColorIndex = Wakjun_Color(k)
                    .Range("B" & i + 3).Interior.ColorIndex = Wakjun_Color(N)

                    If k = 2 Or k = 3 Or k = 4 Then .Range("A" & i + 3).Font.ColorIndex = 2
                    If N = 2 Or N = 3 Or N = 4 Then .Range("B" & i + 3).Font.ColorIndex = 2
                Next

                .Range("A3:B39").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            End If

        End With

        ' c, the record count of Wak, is also the number of snapshot columns. s is its text for
        ' the progress label.
        c = Wak.Count
        s = c.ToString

        frmMain.ToolStripStatusLabel3.Text = " 単複枠 "
        xlSheet = xlApp.ActiveWorkbook.Sheets(1)
        ' Sheet 2 is held separately so that one pass over Wak's records fills both sheets without
        ' reading any record twice.
        Dim xlsWakSheet As Excel.Worksheet = xlApp.ActiveWorkbook.Sheets(2)
        With xlSheet

            ' Snapshot j goes to column j + 2, so the first lands in column C, right after the two
            ' label columns.
            For j = 1 To Wak.Count

                frmMain.ToolStripStatusLabel4.Text = StrMoji(j.ToString, 3) & " / " & StrMoji(s, 3)
                Wak.KS_READ(j)


                .Cells(3, j + 2) = " " & Wak.OddsTimeSeries

                .Cells(Tosu + 6, j + 2) = " " & Wak.OddsTimeSeries
                .Cells(Tosu * 2 + 9, j + 2) = " " & Wak.OddsTimeSeries

                For N = 1 To Tosu
                    DoEvents()

                    ' Rows follow the block layout above. Win odds go to row N + 3, and the two
                    ' place blocks sit Tosu + 3 and 2·Tosu + 6 rows further down.
                    .Cells(N + 3, j + 2) = Wak.Tan(N)

                    .Cells(N + Tosu + 6, j + 2) = Wak.FukL(N)
                    .Cells(N + Tosu * 2 + 9, j + 2) = Wak.FukH(N)

                Next N

                If Wak.WakOdds Then
                    ' Sheet 2 gets its own time header in row 3, in the same column j + 2 as sheet
                    ' 1.
                    xlsWakSheet.Cells(3, j + 2) = " " & Wak.OddsTimeSeries

                    For N = 1 To 36
                        DoEvents()

                        ' Blank pairs are skipped, and each pair's odds go to row N + 3, beside its
                        ' labels.
                        If Trim(Wak.zWak1(N)) <> "" Then
                            xlsWakSheet.Cells(N + 3, j + 2) = Wak.zOdds(N)
                            frmMain.ToolStripStatusLabel3.Text = "単複枠 " & StrMoji(N.ToString, 2) & " / " & "36"
                        End If
                    Next N

                End If
            Next j


            SeriesNo = c

            ' The header row of each block is shaded with palette index 35 from column A across to
            ' column SeriesNo + 2.
            .Range(.Range("A3"), .Cells(3, SeriesNo + 2)).Interior.ColorIndex = 35

            .Range(.Range("A" & Tosu + 6), .Cells(Tosu + 6, SeriesNo + 2)).Interior.ColorIndex = 35
            .Range(.Range("A" & Tosu * 2 + 9), .Cells(Tosu * 2 + 9, SeriesNo + 2)).Interior.ColorIndex = 35

            ' SelectCell is assigned just before each BorderIn/BorderOut pair. Every framed block
            ' below keeps that same order.
            SelectCell = .Range(.Range("A3"), .Cells(Tosu + 3, SeriesNo + 2))
            BorderIn(2)
            BorderOut(2)


            SelectCell = .Range(.Range("A" & Tosu + 6), .Cells(Tosu * 2 + 6, SeriesNo + 2))
            BorderIn(2)
            BorderOut(2)

            SelectCell = .Range(.Range("A" & Tosu * 2 + 9), .Cells(Tosu * 3 + 9, SeriesNo + 2))
            BorderIn(2)
            BorderOut(2)

        End With
        ' The frame sheet is framed down to row 39, matching its 36 pair rows.
        If Wak.WakOdds Then
            xlsWakSheet = xlApp.ActiveWorkbook.Sheets(2)
            With xlsWakSheet
                .Range(.Range("A3"), .Cells(3, SeriesNo + 2)).Interior.ColorIndex = 35

                SelectCell = .Range(.Range("A3"), .Cells(39, SeriesNo + 2))
                BorderIn(2)
                BorderOut(2)
            End With
        End If
        '===============================
        '　馬　連
        '===============================

        N = 0
        If Uma.FileExists Then

            ' This counts unordered pairs of runners: Tosu = 16 gives 16·15/2 = 120 rows, 4 to
            ' 123. The product of two consecutive integers is even, so the division is exact
            ' before the Integer assignment.
            N = Tosu * (Tosu - 1) / 2

            frmMain.ToolStripStatusLabel3.Text = " 馬連"
            xlSheet = xlApp.ActiveWorkbook.Sheets(3)


            With xlSheet

                .Range("A3").Value = "馬番"
                .Range("B3").Value = "馬番"

                ' Record 1 supplies the pair labels. Their colours are looked up through
                ' Wak.Wakjun, which now holds whatever Wak's last KS_READ in the shared pass left
                ' there.
                Uma.KS_READ(1)
                For i = 1 To N
                    DoEvents()

                    k = Wak.Wakjun(intVal(Uma.zUma1(i)))
                    c = Wak.Wakjun(intVal(Uma.zUma2(i)))


                    .Range("A" & i + 3).Value = Uma.zUma1(i)
                    .Range("B" & i + 3).Value = Uma.zUma2(i)

                    .Range("A" & i + 3).Interior.ColorIndex = Wakjun_Color(k)
                    .Range("B" & i + 3).Interior.ColorIndex = Wakjun_Color(c)

                    If k = 2 Or k = 3 Or k = 4 Then .Range("A" & i + 3).Font.ColorIndex = 2
                    If c = 2 Or c = 3 Or c = 4 Then .Range("B" & i + 3).Font.ColorIndex = 2

                Next i

                ' After the loop i equals N + 1, so this range reaches row N + 4.
                .Range("A3:B" & i + 3).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                c = Uma.Count

                s = c.ToString

                ' Each record is read in turn, and its N odds fill column i + 2 in the same row
                ' order as the labels from record 1.
                For i = 1 To Uma.Count
                    DoEvents()

                    frmMain.ToolStripStatusLabel4.Text = StrMoji(i.ToString, 3) & " / " & StrMoji(s, 3)
                    Uma.KS_READ(i)

                    .Cells(3, i + 2) = " " & Uma.OddsTimeSeries

                    For j = 1 To N
                        .Cells(j + 3, i + 2) = Uma.zOdds(j)

                        frmMain.ToolStripStatusLabel3.Text = "馬連 " & StrMoji(j.ToString, 3) & " / " & StrMoji(N.ToString, 3)
                    Next j
                Next i
                SeriesNo = c

                .Range(.Range("A3"), .Cells(3, SeriesNo + 2)).Interior.ColorIndex = 35

                SelectCell = .Range(.Range("A3"), .Cells(N + 3, SeriesNo + 2))
                BorderIn(2)
                BorderOut(2)
            End With

        End If

        '===============================
        '　ワイド
        '===============================
        If Wide.FileExists Then
            ' Same pair count and layout as the previous section, read from the Wide reader.
            N = Tosu * (Tosu - 1) / 2

            frmMain.ToolStripStatusLabel3.Text = " ワイド"
            xlSheet = xlApp.ActiveWorkbook.Sheets(4)

            With xlSheet

                .Range("A3").Value = "馬番"
                .Range("B3").Value = "馬番"

                Wide.KS_READ(1)
                For i = 1 To N
                    DoEvents()


                    k = Wak.Wakjun(intVal(Wide.zUma1(i)))
                    c = Wak.Wakjun(intVal(Wide.zUma2(i)))


                    .Range("A" & i + 3).Value = Wide.zUma1(i)
                    .Range("B" & i + 3).Value = Wide.zUma2(i)

                    .Range("A" & i + 3).Interior.ColorIndex = Wakjun_Color(k)
                    .Range("B" & i + 3).Interior.ColorIndex = Wakjun_Color(c)

                    If k = 2 Or k = 3 Or k = 4 Then .Range("A" & i + 3).Font.ColorIndex = 2
                    If c = 2 Or c = 3 Or c = 4 Then .Range("B" & i + 3).Font.ColorIndex = 2
                Next i

                .Range("A3:B" & i + 3).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                c = Wide.Count

                s = c.ToString


                For i = 1 To Wide.Count
                    DoEvents()

                    frmMain.ToolStripStatusLabel4.Text = StrMoji(i.ToString, 3) & " / " & StrMoji(s, 3)

                    Wide.KS_READ(i)

                    .Cells(3, i + 2) = " " & Wide.OddsTimeSeries

                    For j = 1 To N
                        .Cells(j + 3, i + 2) = Wide.zOdds(j)

                        frmMain.ToolStripStatusLabel3.Text = "ワイド " & StrMoji(j.ToString, 3) & " / " & StrMoji(N.ToString, 3)
                    Next j
                Next i
                SeriesNo = c

                .Range(.Range("A3"), .Cells(3, SeriesNo + 2)).Interior.ColorIndex = 35

                SelectCell = .Range(.Range("A3"), .Cells(N + 3, SeriesNo + 2))
                BorderIn(2)
                BorderOut(2)

            End With
        End If

        '===============================
        '　馬単
        '===============================
        If Tan2.FileExists Then
            ' Ordered pairs, so there is no halving: Tosu = 16 gives 240 rows.
            N = Tosu * (Tosu - 1)

            frmMain.ToolStripStatusLabel3.Text = " 馬単"
            xlSheet = xlApp.ActiveWorkbook.Sheets(5)

            With xlSheet

                .Range("A3").Value = "馬番"
                .Range("B3").Value = "馬番"

                Tan2.KS_READ(1)
                For i = 1 To N
                    DoEvents()

                    k = Wak.Wakjun(intVal(Tan2.zUma1(i)))
                    c = Wak.Wakjun(intVal(Tan2.zUma2(i)))

                    .Range("A" & i + 3).Value = Tan2.zUma1(i)
                    .Range("B" & i + 3).Value = Tan2.zUma2(i)

                    .Range("A" & i + 3).Interior.ColorIndex = Wakjun_Color(k)
                    .Range("B" & i + 3).Interior.ColorIndex = Wakjun_Color(c)

                    If k = 2 Or k = 3 Or k = 4 Then .Range("A" & i + 3).Font.ColorIndex = 2
                    If c = 2 Or c = 3 Or c = 4 Then .Range("B" & i + 3).Font.ColorIndex = 2

                Next i

                .Range("A3:B" & i + 3).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                c = Tan2.Count

                s = c.ToString

                For i = 1 To Tan2.Count
                    DoEvents()

                    frmMain.ToolStripStatusLabel4.Text = StrMoji(i.ToString, 3) & " / " & StrMoji(s, 3)
                    Tan2.KS_READ(i)

                    .Cells(3, i + 2) = " " & Tan2.OddsTimeSeries

                    For j = 1 To N
                        .Cells(j + 3, i + 2) = Tan2.zOdds(j)

                        frmMain.ToolStripStatusLabel3.Text = "馬単 " & StrMoji(j.ToString, 3) & " / " & StrMoji(N.ToString, 3)
                    Next j
                Next i
                SeriesNo = c

                .Range(.Range("A3"), .Cells(3, SeriesNo + 2)).Interior.ColorIndex = 35

                SelectCell = .Range(.Range("A3"), .Cells(N + 3, SeriesNo + 2))
                BorderIn(2)
                BorderOut(2)

            End With
        End If

        '===============================
        '　３連複
        '===============================
        If Fuk3.FileExists And frmMain.CheckBox1.Checked Then
            ' This section runs only when the file exists and CheckBox1 on the main form is
            ' ticked. CheckBox2 gates the next section the same way.
            frmMain.ToolStripStatusLabel3.Text = " ３連複"
            ' Unordered triples: Tosu = 16 gives 16·15·14/6 = 560 rows. Three consecutive integers
            ' always multiply to a multiple of 6, so the division is exact.
            N = Tosu * (Tosu - 1) * (Tosu - 2) / 6

            xlSheet = xlApp.ActiveWorkbook.Sheets(6)

            With xlSheet

                .Range("A3").Value = "馬番"
                .Range("B3").Value = "馬番"
                .Range("C3").Value = "馬番"

                Fuk3.KS_READ(1)
                For i = 1 To N
                    DoEvents()

                    k = Wak.Wakjun(intVal(Fuk3.zUma1(i)))
                    c = Wak.Wakjun(intVal(Fuk3.zUma2(i)))
                    C_wakjun = Wak.Wakjun(intVal(Fuk3.zUma3(i)))

                    .Range("A" & i + 3).Value = Fuk3.zUma1(i)
                    .Range("B" & i + 3).Value = Fuk3.zUma2(i)
                    .Range("C" & i + 3).Value = Fuk3.zUma3(i)

                    .Range("A" & i + 3).Interior.ColorIndex = Wakjun_Color(k)
                    .Range("B" & i + 3).Interior.ColorIndex = Wakjun_Color(c)
                    .Range("C" & i + 3).Interior.ColorIndex = Wakjun_Color(C_wakjun)


                    If k = 2 Or k = 3 Or k = 4 Then .Range("A" & i + 3).Font.ColorIndex = 2
                    If c = 2 Or c = 3 Or c = 4 Then .Range("B" & i + 3).Font.ColorIndex = 2
                    If C_wakjun = 2 Or C_wakjun = 3 Or C_wakjun = 4 Then .Range("C" & i + 3).Font.ColorIndex = 2
                Next i

                .Range("A3:C" & i + 3).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                c = Fuk3.Count

                s = c.ToString

                For i = 1 To Fuk3.Count
                    DoEvents()

                    frmMain.ToolStripStatusLabel4.Text = StrMoji(i.ToString, 3) & " / " & StrMoji(s, 3)

                    Fuk3.KS_READ(i)

                    ' Three label columns push the first snapshot to column D, so columns here are
                    ' i + 3 rather than i + 2.
                    .Cells(3, i + 3) = " " & Fuk3.OddsTimeSeries

                    For j = 1 To N
                        .Cells(j + 3, i + 3) = Fuk3.zOdds(j)

                        frmMain.ToolStripStatusLabel3.Text = "３連複 " & StrMoji(j.ToString, 4) & " / " & StrMoji(N.ToString, 4)
                    Next j
                Next i
                SeriesNo = c

                ' Shading and framing also use SeriesNo + 3 to match the shifted snapshot columns.
                .Range(.Range("A3"), .Cells(3, SeriesNo + 3)).Interior.ColorIndex = 35

                SelectCell = .Range(.Range("A3"), .Cells(N + 3, SeriesNo + 3))
                BorderIn(2)
                BorderOut(2)

            End With
        End If


        '===============================
        '　３連単
        '===============================
        If Tan3.FileExists And frmMain.CheckBox2.Checked Then

            frmMain.ToolStripStatusLabel3.Text = " ３連単"
            ' Ordered triples: Tosu = 16 gives 16·15·14 = 3360 rows, the largest block this
            ' procedure writes.
            N = Tosu * (Tosu - 1) * (Tosu - 2)

            xlSheet = xlApp.ActiveWorkbook.Sheets(7)

            With xlSheet

                .Range("A3").Value = "馬番"
                .Range("B3").Value = "馬番"
                .Range("C3").Value = "馬番"

                Tan3.KS_READ(1)
                For i = 1 To N
                    DoEvents()

                    k = Wak.Wakjun(intVal(Tan3.zUma1(i)))
                    c = Wak.Wakjun(intVal(Tan3.zUma2(i)))
                    C_wakjun = Wak.Wakjun(intVal(Tan3.zUma3(i)))

                    .Range("A" & i + 3).Value = Tan3.zUma1(i)
                    .Range("B" & i + 3).Value = Tan3.zUma2(i)
                    .Range("C" & i + 3).Value = Tan3.zUma3(i)
                    .Range("A" & i + 3).Interior.ColorIndex = Wakjun_Color(k)
                    .Range("B" & i + 3).Interior.ColorIndex = Wakjun_Color(c)
                    .Range("C" & i + 3).Interior.ColorIndex = Wakjun_Color(C_wakjun)

                    If k = 2 Or k = 3 Or k = 4 Then .Range("A" & i + 3).Font.ColorIndex = 2
                    If c = 2 Or c = 3 Or c = 4 Then .Range("B" & i + 3).Font.ColorIndex = 2
                    If C_wakjun = 2 Or C_wakjun = 3 Or C_wakjun = 4 Then .Range("C" & i + 3).Font.ColorIndex = 2
                Next i
                .Range("A3:C" & i + 3).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter


                c = Tan3.Count
                s = c.ToString
                For i = 1 To Tan3.Count
                    DoEvents()

                    ' Both counters use width 4 here, since the record and row totals can reach
                    ' four digits.
                    frmMain.ToolStripStatusLabel4.Text = StrMoji(i.ToString, 4) & " / " & StrMoji(s, 4)


                    Tan3.KS_READ(i)


                    .Cells(3, i + 3) = " " & Tan3.OddsTimeSeries

                    For j = 1 To N
                        .Cells(j + 3, i + 3) = Tan3.zOdds(j)

                        frmMain.ToolStripStatusLabel3.Text = "３連単 " & StrMoji(j.ToString, 4) & " / " & StrMoji(N.ToString, 4)
                    Next j
                Next i
                SeriesNo = c

                .Range(.Range("A3"), .Cells(3, SeriesNo + 3)).Interior.ColorIndex = 35

                SelectCell = .Range(.Range("A3"), .Cells(N + 3, SeriesNo + 3))
                BorderIn(2)
                BorderOut(2)


            End With

        End If
        ' Sheet 1 is selected last, so the caller's Save stores the workbook with that sheet
        ' active.
        xlSheet = xlApp.ActiveWorkbook.Sheets(1)
        xlSheet.Select()
    End Sub


End Module
