''' <summary>
''' Writes race odds, entry details and, when the results data loads, results and payouts into Excel
''' sheets, one sheet per race, for each checked row of frmMain.ListView1. Excel_JRA_Odds walks the
''' list, opens the workbook for the row's year through GetExcel, loads eight data objects from
''' files sharing one base name, and hands control to Sheet_Odds when the Wak data reports
''' FileExists. Sheet_Odds takes only the race number and reads the module-level objects directly,
''' so the Pat_Odds, Pat_Den and Pat_Sei calls must run first for the same row. It clears the sheet
''' picked by race number, then writes a runner table, an optional result and payout block, and a
''' series of odds grids stacked downward through a running row counter.
''' </summary>
Module シートオッズ

    ''' <summary>
    ''' These eight objects are shared between the two methods: Excel_JRA_Odds creates and loads
    ''' them for one list item, then Sheet_Odds reads them while writing that item's sheet.
    ''' </summary>
    Dim Wak As pWak
    Dim Uma As pUma
    Dim Wide As pWide
    Dim Tan2 As pTan2
    Dim Fuk3 As pFuk3
    Dim Tan3 As pTan3
    Dim Den As pDen
    Dim Sei As pSei

    ''' <summary>
    ''' Reused as a handle to each header cell being coloured in Sheet_Odds, so after a sheet is
    ''' written it still holds the last cell touched, which Excel_JRA_Odds releases.
    ''' </summary>
    Dim xlRange As Microsoft.Office.Interop.Excel.Range

    ''' <summary>
    ''' Processes every checked list item in list order, writes one race sheet per item and saves
    ''' the workbook once per group of consecutive items with the same base file name, then reports
    ''' the elapsed time in the status bar.
    ''' </summary>
    Public Sub Excel_JRA_Odds()

        Dim starttime As Date = Now

        Dim Last As Integer

        'リストボックスの項目をコレクション
        Dim Items = frmMain.ListView1.Items
        ' An empty list returns before the progress bar, status labels or timer text are touched.
        If Items.Count = 0 Then
            Exit Sub
        End If
        frmMain.ToolStripProgressBar1.Maximum = Items.Count
        frmMain.ToolStripProgressBar1.Value = 0

        With Items

            ' Last is the last index, and only items before it have a next item to compare with.
            Last = Items.Count - 1

            ' Every item is visited, checked or not, so the progress bar advances across the whole
            ' list while unchecked items do no work.
            For i As Integer = 0 To Items.Count - 1

                ' Fresh instances for each item mean no odds, entry or result data from a previous
                ' race can carry into this one.
                Wak = New pWak
                Uma = New pUma
                Wide = New pWide
                Tan2 = New pTan2
                Fuk3 = New pFuk3
                Tan3 = New pTan3
                Den = New pDen
                Sei = New pSei

                ' Only checked items are written; each is unchecked after processing, so running
                ' this again skips races already done.
                If .Item(i).Checked Then

                    受渡.DoEvents()

                    ' The year folder name comes from the last eight characters of the third
                    ' column, keeping the first four of them; for example "abc12345678" gives
                    ' "12345678" and then "1234".
                    Dim Nen As String = Left(Right(.Item(i).SubItems(2).Text, 8), 4)

                    ' The workbook folder and the odds folder below both use the same year
                    ' subfolder, so one item's workbook and data files are found with one derived
                    ' value.
                    Call GetExcel(xlsPath & Nen & "\", .Item(i).Text, 12)

                    ' FilName is a base name without extension; each loader below appends its own
                    ' extension, while Wide.Pat_Odds receives the base name as it stands.
                    Dim FilName As String = OdzPath & Nen & "\" & .Item(i).SubItems(3).Text

                    ' All eight loads run before the FileExists check, so Den, Sei and the other
                    ' objects are ready by the time Sheet_Odds reads them.
                    Wak.Pat_Odds(FilName & ".wak")
                    Uma.Pat_Odds(FilName & ".uma")
                    Wide.Pat_Odds(FilName)
                    Tan2.Pat_Odds(FilName & ".tan")
                    Fuk3.Pat_Odds(FilName & ".fuk3")
                    Tan3.Pat_Odds(FilName & ".tan3")
                    Den.Pat_Den(FilName & ".den")
                    Sei.Pat_Sei(FilName & ".sei2")

                    ' Sheet writing is gated on the Wak data alone, because Sheet_Odds takes the
                    ' race number, runner count, headings and frame numbers from it; the save
                    ' check and unchecking below still run when it is missing.
                    If Wak.FileExists Then

                        ' Screen updating is off only around the sheet write, so Excel does not
                        ' redraw after each of the many cell writes.
                        xlApp.ScreenUpdating = False

                        ' The race number doubles as the sheet index, so race 11 is written to the
                        ' workbook's eleventh sheet.
                        Call Sheet_Odds(CInt(Wak.Race))
                        ' Sheet_Odds leaves its last cell in the module field xlRange, and this
                        ' drops that COM reference once the sheet is finished.
                        If System.Runtime.InteropServices.Marshal.IsComObject(xlRange) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(xlRange)

                        xlApp.ScreenUpdating = True
                    End If

                    ' A save happens when the next list item, checked or not, has a different
                    ' FilName, so consecutive items sharing one are saved together, and after the
                    ' last item.
                    If i = Last OrElse FilName <> OdzPath & Nen & "\" & .Item(i + 1).SubItems(3).Text Then
                        '保存
                        xlApp.ActiveWorkbook.Save()
                    End If

                    .Item(i).Checked = False

                    ' Called after the save, once per processed item, whether or not a sheet was
                    ' written.
                    Call Excel_Nothing()

                End If

                ' Clearing the shared objects and forcing a collection each pass keeps only one
                ' race's data alive at a time.
                Den = Nothing
                Sei = Nothing
                Wak = Nothing
                Uma = Nothing
                Tan2 = Nothing
                Wide = Nothing
                Fuk3 = Nothing
                Tan3 = Nothing
                GC.Collect()

                ' The bar shows the index of the item just handled, so it ends one short of
                ' Maximum before being reset below.
                frmMain.ToolStripProgressBar1.Value = i
            Next
        End With

        frmMain.ToolStripStatusLabel3.Text = ""
        frmMain.ToolStripStatusLabel4.Text = ""
        frmMain.ToolStripProgressBar1.Value = 0

        ' The TimeSpan format escapes the kanji as literals, so 3 minutes 5 seconds shows as
        ' "03分05秒".
        Dim elapsedTime = Now - starttime
        frmMain.ToolStripStatusLabel2.Text = "出力終了 " & elapsedTime.ToString("mm\分ss\秒")

    End Sub

    ''' <summary>
    ''' Rebuilds one race sheet from scratch using the module-level Wak, Den, Sei, Uma, Wide, Tan2,
    ''' Fuk3 and Tan3 objects; row rw tracks where the next block starts, and every block after the
    ''' runner table is placed relative to the one before it.
    ''' </summary>
    Private Sub Sheet_Odds(RaceNo As Integer)

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim RowTitle As String
        Dim Tosu As Integer
        Dim Wakjun As Integer
        Dim Pyou() As String
        Dim rw As Integer

        RowTitle = Wak.Year & "年 " & Wak.Month & "月 " & Wak.Day & "日 " & Wak.Baba & " " & Wak.Race & "R"
        frmMain.ToolStripStatusLabel2.Text = RowTitle

        i = 0
        j = 0
        k = 0

        ' Tosu, the runner count, sizes every table: runner rows run from 4 to 3 + Tosu, and each
        ' horse grid is Tosu columns by Tosu rows plus headers.
        Tosu = CInt(Wak.Tosu)

        ' Sheets is indexed by position, so the caller's race number selects the sheet in workbook
        ' order, not by sheet name.
        xlSheet = xlApp.ActiveWorkbook.Sheets(RaceNo)

        With xlSheet

            .Select()  ' シートの選択
            ' Clearing contents and formats, then filling every cell with colour index 2, wipes
            ' any earlier run's layout before the new one is written.
            .Cells.Clear()
            .Cells.Interior.ColorIndex = 2
            .Columns.ColumnWidth = 7

            .Range("A1").Select()

            .Range("A1").Value = Wak.Race & "R"
            .Range("B1").Value = Wak.Baba
            .Range("C1").Value = Wak.Year & "年 " & Wak.Month & "月 " & Wak.Day & "日 " & Wak.Kaiji & "回 " & Wak.Nichi & "日"

            ' A value containing a colon gets "現在" appended, so "10:30" is written as "10:30現在";
            ' any other value is written unchanged.
            If InStr(Wak.OddsTime, ":") = 0 Then
                .Range("A2").Value = Wak.OddsTime
            Else
                .Range("A2").Value = Wak.OddsTime & "現在"
            End If

            .Range("H1").Value = Trim(Wak.Joken)
            .Range("I1").Value = Trim(Wak.Sara)
            .Range("M1").Value = Trim(Wak.Hondai)

            .Range("H2").Value = Trim(Den.Turf & " " & Den.kyori)

            .Range("A1,H1,A3:R3").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            .Range(.Cells(4, 1), .Cells(3 + Tosu, 2)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            .Range(.Cells(4, 5), .Cells(3 + Tosu, 10)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            .Range(.Cells(4, 14), .Cells(3 + Tosu, 15)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            Pyou = {"", "馬番", "単勝", _
                     "複勝L", "複勝H", _
                     "単人気", "複人気", "人気", _
                     "馬番", "単勝", "人気", _
                     "馬番", "複勝L", "人気", _
                     "馬番", "複勝H"}
            ' Index 0 of each Pyou array is a blank placeholder so Pyou(i) lands in column i.
            For i = 1 To UBound(Pyou)
                .Cells(3, i) = Pyou(i)
            Next

            ' The blank entries at positions 4, 6 and 15 sit in columns D, F and O, which are
            ' merged into C, E and N below, and positions 16 to 18 head the P to R index columns.
            Pyou = {"", "枠番", "馬番", "馬名", "", "騎手", "", "斤量", "馬体", "増減", "人気", "単勝", _
                     "複勝L", "複勝H", "調教師", "", "単勝", "複勝L", "複勝H"}
            For i = 1 To UBound(Pyou)
                .Cells(3, i) = Pyou(i)
            Next

            .Range("R2").Value = "断層値"

            ' Both calls run before the row loop, which reads Wak.RankTan and the SrtTanSisu,
            ' SrtFukLSisu and SrtFukHSisu values.
            Wak.Odds_Ninki()
            Wak.Odds_Ninki_Sort()

            ' The jockey and trainer columns, E and N, use a smaller font.
            .Range(.Cells(4, 5), .Cells(3 + Tosu, 5)).Font.Size = 10
            .Range(.Cells(4, 14), .Cells(3 + Tosu, 14)).Font.Size = 10

            ' The header merges match the per-row merges of C:D, E:F and N:O inside the loop, so
            ' the name, jockey and trainer columns line up.
            .Range("C3:D3").MergeCells = True
            .Range("E3:F3").MergeCells = True
            .Range("N3:O3").MergeCells = True

            frmMain.ToolStripStatusLabel3.Text = "単複"

            ' Horse i goes to row i + 3: horse 1 on row 4, and with 16 runners the last on row 19.
            For i = 1 To Tosu

                受渡.DoEvents()

                frmMain.ToolStripStatusLabel4.Text = " " & i & " / " & Tosu

                Wakjun = CInt(Wak.Wakjun(i))

                .Range("A" & i + 3).Value = Wakjun
                .Range("B" & i + 3).Value = Wak.Uma(i)
                .Range("C" & i + 3).Value = Den.Bamei(i)
                ' The jockey name and the Minarai value are joined with one space into the merged
                ' E:F cell.
                .Range("E" & i + 3).Value = Den.Kisi(i) & " " & Den.Minarai(i)
                .Range("G" & i + 3).Value = Den.Juryo(i)
                .Range("H" & i + 3).Value = Den.Batai(i)
                .Range("I" & i + 3).Value = Den.ZogenPlsMns(i)
                .Range("J" & i + 3).Value = Wak.RankTan(i)
                .Range("K" & i + 3).Value = Wak.Tan(i)
                .Range("L" & i + 3).Value = Wak.FukL(i)
                .Range("M" & i + 3).Value = Wak.FukH(i)
                .Range("N" & i + 3).Value = Den.Chok(i)

                ' The frame number in column A is filled with that frame's colour, and frames 2, 3
                ' and 4 also get colour index 2 text.
                .Range("A" & i + 3).Interior.ColorIndex = Wakjun_Color(Wakjun)

                If Wakjun = 2 Or Wakjun = 3 Or Wakjun = 4 Then
                    .Range("A" & i + 3).Font.ColorIndex = 2
                End If

                .Range(.Range("C" & i + 3), .Range("D" & i + 3)).MergeCells = True
                .Range(.Range("E" & i + 3), .Range("F" & i + 3)).MergeCells = True
                .Range(.Range("N" & i + 3), .Range("O" & i + 3)).MergeCells = True

                .Range("P" & i + 3).Value = Wak.SrtTanSisu(i)
                .Range("Q" & i + 3).Value = Wak.SrtFukLSisu(i)
                .Range("R" & i + 3).Value = Wak.SrtFukHSisu(i)

            Next

            ' Columns 16 to 18 are P to R, the three index columns, shown with two decimals.
            .Range(.Cells(4, 16), .Cells(3 + Tosu, 18)).NumberFormatLocal = "0.00"

            ' Each BorderIn and BorderOut pair in this method comes right after SelectCell is set
            ' to the table just written, here A3 down to the last runner row in column R.
            SelectCell = .Range(.Range("A3"), .Range("R" & 3 + Tosu))
            Call BorderIn(2)
            Call BorderOut(2)

            .Range("A3:R3").Font.ColorIndex = 2
            .Range("A3:R3").Interior.ColorIndex = 39

            ' The runner table ends on row 3 + Tosu, so starting at Tosu + 6 leaves two blank
            ' rows; with 16 runners the table ends on row 19 and the next block starts on row 22.
            rw = Tosu + 6

            ' The result and payout block sits to the right of the runner table in columns S to AB
            ' and is written only when the results file loaded.
            If Sei.FileExists Then

                frmMain.ToolStripStatusLabel3.Text = "成績"
                .Range("S3:Y3").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                .Range("S4:U" & 3 + Tosu).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                .Range("X4:Y" & 3 + Tosu).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                .Range("V3:W3").MergeCells = True
                .Range("X3:Y3").MergeCells = True

                SelectCell = .Range("S3:Y" & 3 + Tosu)
                Call BorderIn(2)
                Call BorderOut(2)

                .Range("S3:Y3").Interior.ColorIndex = 36

                .Range(("AB:AC")).ColumnWidth = 10

                Pyou = {"", "着順", "枠番", "馬番", "馬名", "", "タイム着差"}
                For i = 1 To 6
                    ' Offsetting by 18 puts the six headings in columns S to X, with the blank
                    ' over W and the time and margin heading in X, which is merged with Y.
                    .Cells(3, i + 18) = Pyou(i)
                Next
                ' The payout header cells Z3:AB3 are coloured here, before their text is written
                ' further down.
                .Range("Z3:AB3").Font.ColorIndex = 2
                .Range("Z3:AB3").Interior.ColorIndex = 39

                ' Result row i shares row i + 3 with runner row i, and any row whose horse number
                ' is blank is skipped and left empty.
                For i = 1 To Tosu
                    If Trim(Sei.UmaNo(i)) <> "" Then
                        .Range("S" & i + 3).Value = CInt(Sei.Chakujun(i))
                        .Range("T" & i + 3).Value = CInt(Sei.WakNo(i))
                        .Range("U" & i + 3).Value = CInt(Sei.UmaNo(i))
                        .Range("V" & i + 3).Value = Sei.Bamei(i)
                        .Range("X" & i + 3).Value = " " & Trim(Sei.Chakusa(i))
                        .Range(.Range("V" & i + 3), .Range("W" & i + 3)).MergeCells = True
                        .Range(.Range("X" & i + 3), .Range("Y" & i + 3)).MergeCells = True
                    End If
                Next

                frmMain.ToolStripStatusLabel3.Text = "払戻"

                Pyou = {"", "式別", "枠馬", "配当"}
                For i = 1 To 3
                    ' Offsetting by 25 puts the three payout headings in columns Z, AA and AB.
                    .Cells(3, i + 25) = Pyou(i)
                Next

                ' k is one counter shared by all bet types, so their rows stack directly under
                ' each other; one win, three place and one bracket payout fill rows 4, 5 to 7 and
                ' 8.
                k = 0

                ' Each bet type is scanned up to a fixed slot count (3, 5, 3, 3, 9, 6, 5, 9 and 9
                ' for refunds), and only slots with a non-blank payout take a row.
                For i = 1 To 3
                    If Trim(Sei.TanPay(i)) <> "" Then
                        k = k + 1
                        .Range("Z" & k + 3).Value = "単勝"
                        .Range("AA" & k + 3).Value = Sei.Tan(i)
                        .Range("AB" & k + 3).Value = Sei.TanPay(i)
                    End If
                Next

                For i = 1 To 5
                    If Trim(Sei.FukPay(i)) <> "" Then
                        k = k + 1
                        .Range("Z" & k + 3).Value = "複勝"
                        .Range("AA" & k + 3).Value = Sei.Fuk(i)
                        .Range("AB" & k + 3).Value = Sei.FukPay(i)
                    End If
                Next

                For i = 1 To 3
                    If Trim(Sei.WakPay(i)) <> "" Then
                        k = k + 1
                        .Range("Z" & k + 3).Value = "枠連"
                        .Range("AA" & k + 3).Value = " " & Sei.Wak(i)
                        .Range("AB" & k + 3).Value = Sei.WakPay(i)
                    End If
                Next

                For i = 1 To 3
                    If Trim(Sei.UmaPay(i)) <> "" Then
                        k = k + 1
                        .Range("Z" & k + 3).Value = "馬連"
                        .Range("AA" & k + 3).Value = " " & Sei.Uma(i)
                        .Range("AB" & k + 3).Value = Sei.UmaPay(i)
                    End If
                Next

                For i = 1 To 9
                    受渡.DoEvents()
                    If Trim(Sei.WidePay(i)) <> "" Then
                        k = k + 1
                        .Range("Z" & k + 3).Value = "ワイド"
                        .Range("AA" & k + 3).Value = " " & Sei.Wide(i)
                        .Range("AB" & k + 3).Value = Sei.WidePay(i)
                    End If
                Next

                For i = 1 To 6
                    If Trim(Sei.Tan2Pay(i)) <> "" Then
                        k = k + 1
                        .Range("Z" & k + 3).Value = "馬単"
                        .Range("AA" & k + 3).Value = " " & Sei.Tan2(i)
                        .Range("AB" & k + 3).Value = Sei.Tan2Pay(i)
                    End If
                Next

                For i = 1 To 5
                    If Trim(Sei.Fuk3Pay(i)) <> "" Then
                        k = k + 1
                        .Range("Z" & k + 3).Value = "３連複"
                        .Range("AA" & k + 3).Value = " " & Sei.Fuk3(i)
                        .Range("AB" & k + 3).Value = Sei.Fuk3Pay(i)
                    End If
                Next

                For i = 1 To 9

                    If Trim(Sei.Tan3Pay(i)) <> "" Then
                        k = k + 1
                        .Range("Z" & k + 3).Value = "３連単"
                        .Range("AA" & k + 3).Value = " " & Sei.Tan3(i)
                        .Range("AB" & k + 3).Value = Sei.Tan3Pay(i)
                    End If
                Next

                For i = 1 To 9

                    ' Refund rows get no amount in AB.
                    If Trim(Sei.Henkan(i)) <> "" Then
                        k = k + 1
                        .Range("Z" & k + 3).Value = "返還"
                        .Range("AA" & k + 3).Value = Trim(Sei.Henkan(i))
                    End If

                Next

                .Range("Z3:AB3").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                ' With no payout rows k stays 0, so this range becomes Z4:AA3 and the border below
                ' covers only the header row Z3:AB3.
                .Range("Z4:AA" & k + 3).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                ' Columns 26 to 28 are Z to AB, from the header down to the last payout row k + 3.
                SelectCell = .Range(.Cells(3, 26), .Cells(k + 3, 28))
                Call BorderIn(2)
                Call BorderOut(2)

            End If

            '枠順オッズ

            frmMain.ToolStripStatusLabel3.Text = "枠連"

            .Cells(rw, 1) = "枠連"

            .Range(.Cells(rw, 1), .Cells(rw, 9)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            .Range(.Cells(rw, 1), .Cells(rw + 8, 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            For i = 1 To 8
                受渡.DoEvents()
                frmMain.ToolStripStatusLabel4.Text = i & " / " & 8
                .Cells(rw, i + 1) = i

                .Cells(i + rw, 1) = i
                xlRange = .Cells(rw, i + 1) '色
                xlRange.Interior.ColorIndex = Wakjun_Color(i)
                xlRange = .Cells(i + rw, 1) '色
                xlRange.Interior.ColorIndex = Wakjun_Color(i)
                If i = 2 Or i = 4 Then
                    xlRange = .Cells(rw, i + 1) '色
                    xlRange.Font.ColorIndex = 2
                    xlRange = .Cells(i + rw, 1) '色
                    xlRange.Font.ColorIndex = 2
                End If

                For j = 1 To 8
                    ' The first frame picks the column and the second the row, and the same-frame
                    ' diagonal is filled too, unlike the horse grids below.
                    .Cells(j + rw, i + 1) = Wak.Odds(i, j)
                Next
            Next

            SelectCell = .Range(.Range("A" & rw), .Range("I" & rw + 8))
            Call BorderIn(2)
            Call BorderOut(2)

            ' The bracket grid spans rows rw to rw + 8, so adding 11 leaves two blank rows; a grid
            ' starting on row 22 ends on row 30 and the next block starts on row 33.
            rw = rw + 11

            frmMain.ToolStripStatusLabel3.Text = "馬連"

            ' Each pair grid below only moves rw when its file loaded, so a missing file closes
            ' the gap instead of leaving empty space.
            If Uma.FileExists Then
                .Cells(rw, 1) = "馬連"

                .Range(.Cells(rw, 1), .Cells(rw, Tosu + 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                .Range(.Cells(rw, 1), .Cells(rw + Tosu + 1, 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                For i = 1 To Tosu
                    受渡.DoEvents()
                    frmMain.ToolStripStatusLabel4.Text = i & " / " & Tosu
                    Wakjun = CInt(Wak.Wakjun(i))
                    .Cells(rw, i + 1) = i
                    .Cells(i + rw, 1) = i
                    xlRange = .Cells(rw, i + 1) '色
                    xlRange.Interior.ColorIndex = Wakjun_Color(Wakjun)
                    xlRange = .Cells(i + rw, 1) '色
                    xlRange.Interior.ColorIndex = Wakjun_Color(Wakjun)
                    If Wakjun = 2 Or Wakjun = 3 Or Wakjun = 4 Then
                        xlRange = .Cells(rw, i + 1) '色
                        xlRange.Font.ColorIndex = 2
                        xlRange = .Cells(i + rw, 1) '色
                        xlRange.Font.ColorIndex = 2
                    End If
                    For j = 1 To Tosu
                        If i <> j Then
                            ' Horse i sets the column and horse j the row, and the diagonal where
                            ' a horse would pair with itself stays blank.
                            .Cells(j + rw, i + 1) = Uma.Odds(i, j)
                        End If
                    Next
                Next

                SelectCell = .Range(.Cells(rw, 1), .Cells(rw + Tosu, Tosu + 1))
                Call BorderIn(2)
                Call BorderOut(2)

                ' The grid spans rw to rw + Tosu, so adding Tosu + 3 leaves two blank rows before
                ' the next block.
                rw = rw + Tosu + 3
            End If

            frmMain.ToolStripStatusLabel3.Text = "ワイドＬ"

            ' One file check gates both the low and the high wide grids, written one under the
            ' other.
            If Wide.FileExists Then

                .Cells(rw, 1) = "ワイドL"
                .Range(.Cells(rw, 1), .Cells(rw, Tosu + 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                .Range(.Cells(rw, 1), .Cells(rw + Tosu + 1, 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                For i = 1 To Tosu
                    frmMain.ToolStripStatusLabel4.Text = i & " / " & Tosu
                    受渡.DoEvents()
                    Wakjun = CInt(Wak.Wakjun(i))
                    .Cells(rw, i + 1) = i
                    .Cells(i + rw, 1) = i
                    xlRange = .Cells(rw, i + 1) '色
                    xlRange.Interior.ColorIndex = Wakjun_Color(Wakjun)
                    xlRange = .Cells(i + rw, 1) '色
                    xlRange.Interior.ColorIndex = Wakjun_Color(Wakjun)
                    If Wakjun = 2 Or Wakjun = 3 Or Wakjun = 4 Then
                        xlRange = .Cells(rw, i + 1) '色
                        xlRange.Font.ColorIndex = 2
                        xlRange = .Cells(i + rw, 1) '色
                        xlRange.Font.ColorIndex = 2
                    End If
                    For j = 1 To Tosu
                        If i <> j Then
                            .Cells(j + rw, i + 1) = Wide.WideL(i, j)
                        End If
                    Next
                Next

                SelectCell = .Range(.Cells(rw, 1), .Cells(rw + Tosu, Tosu + 1))
                Call BorderIn(2)
                Call BorderOut(2)

                rw = rw + Tosu + 3

                frmMain.ToolStripStatusLabel3.Text = "ワイドＨ"

                .Cells(rw, 1) = "ワイドH"
                .Range(.Cells(rw, 1), .Cells(rw, Tosu + 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                .Range(.Cells(rw, 1), .Cells(rw + Tosu + 1, 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                For i = 1 To Tosu
                    frmMain.ToolStripStatusLabel4.Text = i & " / " & Tosu

                    Wakjun = CInt(Wak.Wakjun(i))
                    .Cells(rw, i + 1) = i
                    .Cells(i + rw, 1) = i
                    xlRange = .Cells(rw, i + 1) '色
                    xlRange.Interior.ColorIndex = Wakjun_Color(Wakjun)
                    xlRange = .Cells(i + rw, 1) '色
                    xlRange.Interior.ColorIndex = Wakjun_Color(Wakjun)
                    If Wakjun = 2 Or Wakjun = 3 Or Wakjun = 4 Then
                        xlRange = .Cells(rw, i + 1) '色
                        xlRange.Font.ColorIndex = 2
                        xlRange = .Cells(i + rw, 1) '色
                        xlRange.Font.ColorIndex = 2
                    End If
                    For j = 1 To Tosu
                        If i <> j Then
                            .Cells(j + rw, i + 1) = Wide.WideH(i, j)
                        End If
                    Next
                Next

                SelectCell = .Range(.Cells(rw, 1), .Cells(rw + Tosu, Tosu + 1))
                Call BorderIn(2)
                Call BorderOut(2)

                rw = rw + Tosu + 3

            End If

            frmMain.ToolStripStatusLabel3.Text = "馬単"

            If Tan2.FileExists Then
                .Cells(rw, 1) = "馬単"

                .Range(.Cells(rw, 1), .Cells(rw, Tosu + 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                .Range(.Cells(rw, 1), .Cells(rw + Tosu + 1, 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                For i = 1 To Tosu
                    受渡.DoEvents()
                    frmMain.ToolStripStatusLabel4.Text = i & " / " & Tosu
                    Wakjun = CInt(Wak.Wakjun(i))
                    .Cells(rw, i + 1) = i
                    .Cells(i + rw, 1) = i
                    xlRange = .Cells(rw, i + 1) '色
                    xlRange.Interior.ColorIndex = Wakjun_Color(Wakjun)
                    xlRange = .Cells(i + rw, 1) '色
                    xlRange.Interior.ColorIndex = Wakjun_Color(Wakjun)
                    If Wakjun = 2 Or Wakjun = 3 Or Wakjun = 4 Then
                        xlRange = .Cells(rw, i + 1) '色
                        xlRange.Font.ColorIndex = 2
                        xlRange = .Cells(i + rw, 1) '色
                        xlRange.Font.ColorIndex = 2
                    End If
                    For j = 1 To Tosu
                        If i <> j Then
                            .Cells(j + rw, i + 1) = Tan2.Odds(i, j)
                        End If
                    Next
                Next

                SelectCell = .Range(.Cells(rw, 1), .Cells(rw + Tosu, Tosu + 1))
                Call BorderIn(2)
                Call BorderOut(2)

                rw = rw + Tosu + 3
            End If

            frmMain.ToolStripStatusLabel3.Text = "３連複"

            ' Both the file and CheckBox1 must be on; the block then writes one grid per first
            ' horse, so 16 runners give 16 grids of 17 rows each plus spacing.
            If Fuk3.FileExists And frmMain.CheckBox1.Checked Then

                For i = 1 To Tosu
                    受渡.DoEvents()
                    .Cells(rw, 1) = "３連複"
                    ' The label row rw - 1 falls in the second blank row left by the previous
                    ' block's spacing, holding "No 01" style numbering and the horse name
                    ' converted to full-width characters.
                    .Cells((rw - 1), 1) = "No " & Format(i, "00")  '馬番号
                    .Cells((rw - 1), 2) = StrConv(Den.Bamei(i), vbWide) '縦じゃん
                    .Range(.Cells(rw, 1), .Cells(rw, Tosu + 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    .Range(.Cells(rw, 1), .Cells(rw + Tosu + 1, 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    For j = 1 To Tosu
                        Wakjun = CInt(Wak.Wakjun(j))
                        .Cells(rw, j + 1) = j
                        .Cells(j + rw, 1) = j
                        xlRange = .Cells(rw, j + 1) '色
                        xlRange.Interior.ColorIndex = Wakjun_Color(Wakjun)
                        xlRange = .Cells(j + rw, 1) '色
                        xlRange.Interior.ColorIndex = Wakjun_Color(Wakjun)
                        If Wakjun = 2 Or Wakjun = 3 Or Wakjun = 4 Then
                            xlRange = .Cells(rw, j + 1) '色
                            xlRange.Font.ColorIndex = 2
                            xlRange = .Cells(j + rw, 1) '色
                            xlRange.Font.ColorIndex = 2
                        End If
                        For k = 1 To Tosu
                            ' A cell is filled only when all three horses differ, so the column
                            ' and row of the horses already fixed by i stay blank.
                            If (i <> j) And (i <> k) And (j <> k) Then
                                .Cells(k + rw, j + 1) = Fuk3.Odds(i, j, k)
                            End If
                        Next
                    Next

                    frmMain.ToolStripStatusLabel4.Text = i & " / " & Tosu

                    SelectCell = .Range(.Cells(rw, 1), .Cells(rw + Tosu, Tosu + 1))
                    Call BorderIn(2)
                    Call BorderOut(2)

                    ' Each first-horse grid advances rw by Tosu + 3, so the next grid's label row
                    ' lands just above it.
                    rw = rw + Tosu + 3
                Next
            End If

            frmMain.ToolStripStatusLabel3.Text = "３連単"

            ' The trifecta grids use the same layout as the trio grids above but are gated on
            ' CheckBox2, with i fixed as the first horse, j the column and k the row.
            If Tan3.FileExists And frmMain.CheckBox2.Checked Then

                For i = 1 To Tosu
                    受渡.DoEvents()
                    .Cells(rw, 1) = "３連単"
                    .Cells((rw - 1), 1) = "No " & Format(i, "00") '馬番
                    .Cells((rw - 1), 2) = StrConv(Den.Bamei(i), vbWide) '縦じゃん
                    .Range(.Cells(rw, 1), .Cells(rw, Tosu + 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    .Range(.Cells(rw, 1), .Cells(rw + Tosu + 1, 1)).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                    For j = 1 To Tosu
                        Wakjun = CInt(Wak.Wakjun(j))
                        .Cells(rw, j + 1) = j
                        .Cells(j + rw, 1) = j
                        xlRange = .Cells(rw, j + 1) '色
                        xlRange.Interior.ColorIndex = Wakjun_Color(Wakjun)
                        xlRange = .Cells(j + rw, 1) '色
                        xlRange.Interior.ColorIndex = Wakjun_Color(Wakjun)
                        If Wakjun = 2 Or Wakjun = 3 Or Wakjun = 4 Then
                            xlRange = .Cells(rw, j + 1) '色
                            xlRange.Font.ColorIndex = 2
                            xlRange = .Cells(j + rw, 1) '色
                            xlRange.Font.ColorIndex = 2
                        End If
                        For k = 1 To Tosu
                            If (i <> j) And (i <> k) And (j <> k) Then
                                ' Tan3.Odds is indexed in the same i, j, k order as the trio odds,
                                ' with the same rule that all three horses must differ.
                                .Cells(k + rw, j + 1) = Tan3.Odds(i, j, k)
                            End If
                        Next
                    Next

                    frmMain.ToolStripStatusLabel4.Text = i & " / " & Tosu

                    SelectCell = .Range(.Cells(rw, 1), .Cells(rw + Tosu, Tosu + 1))
                    Call BorderIn(2)
                    Call BorderOut(2)

                    rw = rw + Tosu + 3
                Next
            End If
        End With
    End Sub

End Module
