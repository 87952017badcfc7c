' Sets up the odds-viewer screen on frmDen and shows one race in it. Odds_Viewer fills the
' selector controls, gives each grid its columns and header styling, and ends by calling
' KAISAI_Viewer to list every race of the loaded meetings in DataGridView1. Race_Viewer takes a
' row of that list and builds a file path from its cells. It loads each odds, entry and result
' reader from that path and writes their data into the grids Odds_Viewer laid out. Odds_Viewer
' must therefore run first, so the column counts exist before Race_Viewer writes by column index.
' SeiNo links a horse number to its slot in the loaded result.
Option Compare Text

Module オッズビュア
    ''' <summary>
    ''' Scratch array of header labels for whichever grid is being configured. Each grid block
    ''' assigns a new array to it, so the labels of one grid never leak into the next. KAISAI_Viewer
    ''' also reassigns it.
    ''' </summary>
    Dim Lbl() As String
    ''' <summary>
    ''' Column widths, read in step with Lbl. Every loop that indexes Wide(i) over Lbl's bounds
    ''' needs at least as many widths as labels, or it throws an index-out-of-range error. Blocks
    ''' that use fixed widths still assign it but never index it.
    ''' </summary>
    Dim Wide() As Integer

    ''' <summary>
    ''' Builds the whole screen in one pass: selectors first, then grids 1–7, 17 and 18, then the
    ''' race list, then grids 8–16, 20 and 21. Race_Viewer relies on the column counts set here.
    ''' </summary>
    Public Sub Odds_Viewer()
        Dim i, j As Integer
        ' Venue names. ListBox1 shows them in this order, and the meeting-matching loop below
        ' compares its items against KS(i).Baba.
        Dim BabaName() As String = {"札幌", "函館", "福島", "新潟", "東京", "中山", "中京", "京都", "阪神", "小倉"}

        Lbl = BabaName

        With frmDen
            .Text = "オッズビュア"

            ' The manager is built on TabControl2 and then called with page index 7 and False.
            Dim T As New TabPageManager(.TabControl2)
            T.ChangeTabPageVisible(7, False)

            '開催情報のセットアップ
            .ListBox1.Items.AddRange(Lbl)

            ' Years run from 2000 through next year, so a meeting early in the coming year can
            ' still be chosen. The value starts at the current year.
            .NumericUpDown1.Minimum = 2000
            .NumericUpDown1.Maximum = Today.Year + 1
            .NumericUpDown1.Value = Today.Year

            ' Each combo gets a placeholder at index 0, so a numeric entry lands at the index
            ' equal to its number. For example, "07" sits at index 7.
            .ToolStripComboBox1.Items.Add("月") : .ToolStripComboBox2.Items.Add("日") : .ToolStripComboBox3.Items.Add("00") : .ComboBox2.Items.Add("発走")
            ' One loop fills the month combo, the hour-style combo ToolStripComboBox3 and the race
            ' combo ("01R" to "12R") with twelve entries each.
            For i = 1 To 12
                .ToolStripComboBox1.Items.Add(i.ToString("00"))
                .ToolStripComboBox3.Items.Add(i.ToString("00"))
                .ComboBox2.Items.Add(i.ToString("00R"))
            Next
            For i = 1 To 31
                .ToolStripComboBox2.Items.Add(i.ToString("00"))
            Next
            ' The placeholder offset lets the date select directly: month 7 selects index 7, "07",
            ' and day 31 selects index 31, "31".
            .ToolStripComboBox1.SelectedIndex = Today.Month
            .ToolStripComboBox2.SelectedIndex = Today.Day
            .ToolStripComboBox3.SelectedIndex = 0
            .ComboBox2.SelectedIndex = 0

            .ComboBox1.Items.Add("開催馬場")
            ' KS is read from 1 to KsSum. With no meetings, ComboBox1 keeps only its placeholder,
            ' and nothing selects it.
            If KsSum <> 0 Then
                For i = 1 To KsSum
                    ' The item text is the venue name followed directly by the meeting's Date8
                    ' string.
                    .ComboBox1.Items.Add(KS(i).Baba & KS(i).Date8)

                    '未選択なら開催地の場所をコンボボックスから選択
                    For j = 0 To .ListBox1.Items.Count - 1
                        ' The SelectedIndex < 0 test lets only the first meeting whose venue
                        ' appears in the list choose the selection; later meetings leave it alone.
                        If .ListBox1.SelectedIndex < 0 AndAlso .ListBox1.Items(j).ToString = KS(i).Baba Then
                            .ListBox1.SelectedIndex = j
                        End If
                    Next
                Next
                ' Index 0 is the "開催馬場" placeholder, so no meeting is preselected.
                .ComboBox1.SelectedIndex = 0
            End If

            '未選択なら開催地の場所をコンボボックスから選択(連結用）
            If .ListBox1.SelectedIndex < 0 Then .ListBox1.SelectedIndex = 2

            .ComboBox3.Items.Add("３連複（軸馬）") : .ComboBox4.Items.Add("３連単（軸馬）")
            .ComboBox3.SelectedIndex = 0 : .ComboBox4.SelectedIndex = 0

            .ComboBox5.Items.Add("時") : .ComboBox6.Items.Add("分")
            ' Hours 10 through 20 give eleven entries after the "時" placeholder.
            For i = 10 To 20
                .ComboBox5.Items.Add(i.ToString("00"))
            Next
            ' Minutes advance in five-minute steps, 00 to 55, giving twelve entries.
            For i = 0 To 55 Step 5
                .ComboBox6.Items.Add(i.ToString("00"))
            Next
            .ComboBox5.SelectedIndex = 0 : .ComboBox6.SelectedIndex = 0

            '投票マトリックス設定
            Dim LstStr() As String = {"流し", "ボックス", "フォーメーション"}

            Lbl = LstStr
            .ListBox2.Items.AddRange(Lbl)

        End With

        '開催リストのセットアップ(DataGridView1)
        With frmDen.DataGridView1
            ' Ten labels and ten widths, paired by index. Column 3 (特別名) is the only left-aligned
            ' one.
            Dim LS() As String = {"馬場", "Ｒ", "ｸﾗｽ", "特別名", "距離", "頭数", "芝ダ", "発走", "締切", "開催日"}
            Dim Wa() As Integer = {60, 30, 60, 135, 45, 35, 35, 50, 60, 80}

            Lbl = LS
            Wide = Wa

            .TopLeftHeaderCell.Style.SelectionForeColor = Color.Black
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .TopLeftHeaderCell.Style.Font = New Font("MS UI Gothic", 11)

            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .AllowUserToAddRows = False
            .EnableHeadersVisualStyles = False
            .EditMode = DataGridViewEditMode.EditProgrammatically

            .RowHeadersWidth = 50
            ' ColumnCount must be set before the loop so that Columns(i) exists for every label
            ' index.
            .ColumnCount = Lbl.Length
            For i = 0 To Lbl.GetUpperBound(0)
                If i = 3 Then
                    .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                Else
                    .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                End If
                .Columns(i).Width = Wide(i)
                .Columns(i).HeaderText = Lbl(i).Trim
                .Columns(i).HeaderCell.Style.Font = New Font("MS UI Gothic", 9)
                .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            .DefaultCellStyle.SelectionBackColor = Color.WhiteSmoke
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With

        '２連馬連単情報
        With frmDen.DataGridView2
            .AllowUserToAddRows = False
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .EditMode = DataGridViewEditMode.EditProgrammatically

            .TopLeftHeaderCell.Style.SelectionBackColor = Color.White
            .TopLeftHeaderCell.Style.SelectionForeColor = Color.Black
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .TopLeftHeaderCell.Style.Font = New Font("MS UI Gothic", 11)
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

            'ラベル設定
            Dim LS() As String = {"No", "単勝", "単勝", "馬連", "ワ", "馬単", "馬名", "１", "２", "３", "着", "単勝", "複Ｌ", "複Ｈ", "単勝", "複勝", "断層"}
            ' Seventeen widths matching the seventeen labels; column 6 holds the horse name and
            ' gets the widest column.
            Dim Wa() As Integer = {30, 45, 35, 35, 35, 35, 90, 30, 30, 30, 30, 50, 50, 50, 50, 50, 50}

            Lbl = LS
            Wide = Wa

            .ColumnCount = Lbl.Length
            For i = 0 To Lbl.GetUpperBound(0)
                ' Columns 1 and 11–13 are right-aligned numbers, and column 6 is the left-aligned
                ' name with no value type set. Every other column is centered and typed Double,
                ' matching the Val and CDbl values Race_Viewer writes.
                If i = 1 Or i = 11 Or i = 12 Or i = 13 Then
                    .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .Columns(i).ValueType = GetType(Double)
                ElseIf i = 6 Then
                    .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                Else
                    .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .Columns(i).ValueType = GetType(Double)
                End If
                .Columns(i).Width = Wide(i)
                .Columns(i).HeaderText = Lbl(i)
                .Columns(i).HeaderCell.Style.Font = New Font("MS UI Gothic", 9)
                .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Next

            .DefaultCellStyle.SelectionBackColor = Color.WhiteSmoke
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .EnableHeadersVisualStyles = False
            .RowHeadersWidth = 45
            .Rows.Clear()

        End With

        'レース出馬情報
        With frmDen.DataGridView3

            ' Fourteen labels and widths. The horse number appears as both the first and the last
            ' column, and Race_Viewer writes Den.Uma(i) into both.
            Dim LS() As String = {"馬", "馬名", "騎手", "見習", "斤量", "馬体", "増減", "単勝", "複勝L", "複勝H", "性年", "着順", "着差", "馬"}
            Dim Wa() As Integer = {40, 120, 80, 40, 50, 70, 60, 60, 60, 60, 60, 50, 100, 40}
            Lbl = LS
            Wide = Wa

            .AllowUserToAddRows = False
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .EditMode = DataGridViewEditMode.EditProgrammatically
            .ColumnCount = Lbl.Length
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False   'ヘッダーの折り返し表示をなくす

            .TopLeftHeaderCell.Style.SelectionBackColor = Color.White
            .TopLeftHeaderCell.Style.SelectionForeColor = Color.Black
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .TopLeftHeaderCell.Style.Font = New Font("MS UI Gothic", 11)

            .RowHeadersWidth = 50
            For i = 0 To Lbl.GetUpperBound(0)
                ' The custom header cell replaces the default one before the text and styles are
                ' set. Assigning it afterwards would drop them with the old cell.
                .Columns(i).HeaderCell = New dgvColumnHeaderCell()
                .Columns(i).Width = Wide(i)
                .Columns(i).HeaderText = Lbl(i)
                If i = 1 Then
                    .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                ElseIf i = 7 Or i = 8 Or i = 9 Or i = 12 Then
                    .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Else
                    .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                End If
                .Columns(i).HeaderCell.Style.Font = New Font("MS UI Gothic", 9)
                .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Next
            .EnableHeadersVisualStyles = False

            .DefaultCellStyle.SelectionBackColor = Color.WhiteSmoke
            .DefaultCellStyle.SelectionForeColor = Color.Black

        End With

        '複勝馬連位置および馬単情報
        With frmDen.DataGridView4
            ' Nineteen labels: horse, popularity, combination, then two seven-column blocks, 3–9
            ' and 10–16, followed by the two place-popularity columns 17 and 18. Only the first
            ' block is right-aligned below.
            Dim LS() As String = {"馬", _
                                  "単勝人気", "馬番連勝", "馬連", "ワイド", _
                                  "馬単", "馬単", "枠連", "枠単", "枠単", _
                                  "馬連", "ワイド", _
                                  "馬単", "馬単", "枠連", "枠単", "枠単", _
                                  "複勝L人気", "複勝H人気"}
            ' This grid sets each width to 70 in the loop, so these four widths are never indexed.
            Dim Wa() As Integer = {40, 120, 90, 50}
            Lbl = LS
            Wide = Wa

            .ReadOnly = True
            .ColumnCount = Lbl.Length
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False   'ヘッダーの折り返し表示をなくす

            .AllowUserToAddRows = False
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

            .RowHeadersWidth = 50
            .TopLeftHeaderCell.Value = "枠"
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .TopLeftHeaderCell.Style.Font = New Font("MS UI Gothic", 11)

            For i = 0 To Lbl.GetUpperBound(0)
                .Columns(i).HeaderCell = New dgvColumnHeaderCell()
                .Columns(i).Width = 70
                .Columns(i).HeaderText = Lbl(i)
                Select Case i
                    Case 3, 4, 5, 6, 7, 8, 9
                        .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Case Else
                        .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                End Select

                .Columns(i).HeaderCell.Style.Font = New Font("MS UI Gothic", 9)
                .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            Next
            ' Applied after the loop so that it overrides the uniform 70 given to every column.
            .Columns(0).Width = 40
            .EnableHeadersVisualStyles = False
            .DefaultCellStyle.SelectionBackColor = Color.WhiteSmoke
            .DefaultCellStyle.SelectionForeColor = Color.Black

            ' The two 枠単 columns of each block (8-9 and 15-16) are narrowed instead of removed, so
            ' every later column keeps its index. Mono refuses a width below MinimumWidth, which .NET
            ' quietly takes instead.
            .Columns(8).Width = .Columns(8).MinimumWidth
            .Columns(9).Width = .Columns(9).MinimumWidth
            .Columns(15).Width = .Columns(15).MinimumWidth
            .Columns(16).Width = .Columns(16).MinimumWidth
        End With

        '３連複３着番組
        With frmDen.DataGridView5
            ' Seventeen labels: No, popularity, combination, then two seven-column blocks, 3–9 and
            ' 10–16. Each block is a trio column followed by the six orderings of A, B and C.
            Dim LS() As String = {"No", _
                                  "単勝人気", "馬番連勝", "三連複", "ＡＢＣ", "ＡＣＢ", "ＢＡＣ", "ＢＣＡ", "ＣＡＢ", "ＣＢＡ", _
                                  "三連複", "ＡＢＣ", "ＡＣＢ", "ＢＡＣ", "ＢＣＡ", "ＣＡＢ", "ＣＢＡ"}
            Dim Wa() As Integer = {40, 120, 90, 50}
            Lbl = LS
            Wide = Wa

            .ReadOnly = True
            .ColumnCount = Lbl.Length
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False  'ヘッダーの折り返し表示をなくす
            .AllowUserToAddRows = False
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

            .RowHeadersVisible = False
            .RowHeadersWidth = 50
            .TopLeftHeaderCell.Value = "枠"
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .TopLeftHeaderCell.Style.Font = New Font("MS UI Gothic", 11)

            For i = 0 To Lbl.GetUpperBound(0)

                .Columns(i).HeaderCell = New dgvColumnHeaderCell()
                .Columns(i).HeaderText = Lbl(i)
                Select Case i
                    ' Widths come from the column index rather than from Wide: 50 for No, 70 for
                    ' the first block and 90 for everything else, including the second block.
                    Case 0 : .Columns(i).Width = 50
                    Case 3, 4, 5, 6, 7, 8, 9 : .Columns(i).Width = 70
                    Case Else : .Columns(i).Width = 90
                End Select
                Select Case i
                    Case 3, 4, 5, 6, 7, 8, 9
                        .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Case Else
                        .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                End Select

                .Columns(i).HeaderCell.Style.Font = New Font("MS UI Gothic", 9)
                .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            Next

            .EnableHeadersVisualStyles = False
            .DefaultCellStyle.SelectionBackColor = Color.WhiteSmoke
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With

        '２馬単複勝位置情報(４・５着追加）
        With frmDen.DataGridView6
            ' Same nineteen-column layout as DataGridView4, but without row headers.
            Dim LS() As String = {"No", _
                      "単勝人気", "馬番連勝", "馬連", "ワイド", _
                      "馬単", "馬単", "枠連", "枠単", "枠単", _
                      "馬連", "ワイド", _
                      "馬単", "馬単", "枠連", "枠単", "枠単", _
                      "複勝L人気", "複勝H人気"}
            Dim Wa() As Integer = {40, 120, 90, 50}
            Lbl = LS
            Wide = Wa

            .ReadOnly = True
            .ColumnCount = Lbl.Length

            .AllowUserToAddRows = False
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False   'ヘッダーの折り返し表示をなくす
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .RowHeadersWidth = 50
            .RowHeadersVisible = False
            .TopLeftHeaderCell.Value = "枠"
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .TopLeftHeaderCell.Style.Font = New Font("MS UI Gothic", 11)
            For i = 0 To Lbl.GetUpperBound(0)

                .Columns(i).HeaderCell = New dgvColumnHeaderCell()
                .Columns(i).Width = 70
                .Columns(i).HeaderText = Lbl(i)
                Select Case i
                    Case 3, 4, 5, 6, 7, 8, 9
                        .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Case Else
                        .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                End Select
                .Columns(i).HeaderCell.Style.Font = New Font("MS UI Gothic", 9)
                .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            Next

            .Columns(0).Width = 50
            ' Columns 8–9 and 15–16 are hidden here and also narrowed below; every later column
            ' keeps its index.
            .Columns(8).Visible = False
            .Columns(9).Visible = False
            .Columns(15).Visible = False
            .Columns(16).Visible = False

            .EnableHeadersVisualStyles = False
            .DefaultCellStyle.SelectionBackColor = Color.WhiteSmoke
            .DefaultCellStyle.SelectionForeColor = Color.Black
            .Columns(8).Width = .Columns(8).MinimumWidth
            .Columns(9).Width = .Columns(9).MinimumWidth
            .Columns(15).Width = .Columns(15).MinimumWidth
            .Columns(16).Width = .Columns(16).MinimumWidth
        End With

        '３連単
        With frmDen.DataGridView7
            ' Same seventeen-column trio layout and width rule as DataGridView5.
            Dim LS() As String = {"No", _
                                 "単勝人気", "馬番連勝", "三連複", "ＡＢＣ", "ＡＣＢ", "ＢＡＣ", "ＢＣＡ", "ＣＡＢ", "ＣＢＡ", _
                                 "三連複", "ＡＢＣ", "ＡＣＢ", "ＢＡＣ", "ＢＣＡ", "ＣＡＢ", "ＣＢＡ"}
            Dim Wa() As Integer = {40, 120, 90, 50}
            Lbl = LS
            Wide = Wa

            .ReadOnly = True
            .ColumnCount = Lbl.Length

            .AllowUserToAddRows = False
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False   'ヘッダーの折り返し表示をなくす
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .RowHeadersWidth = 50

            .RowHeadersVisible = False
            .TopLeftHeaderCell.Value = "枠"
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .TopLeftHeaderCell.Style.Font = New Font("MS UI Gothic", 11)

            For i = 0 To Lbl.GetUpperBound(0)

                .Columns(i).HeaderCell = New dgvColumnHeaderCell()
                .Columns(i).HeaderText = Lbl(i)
                Select Case i
                    Case 0 : .Columns(i).Width = 50
                    Case 3, 4, 5, 6, 7, 8, 9 : .Columns(i).Width = 70
                    Case Else : .Columns(i).Width = 90
                End Select
                Select Case i
                    Case 3, 4, 5, 6, 7, 8, 9
                        .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Case Else
                        .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                End Select

                .Columns(i).HeaderCell.Style.Font = New Font("MS UI Gothic", 9)
                .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            Next

            .EnableHeadersVisualStyles = False
            .DefaultCellStyle.SelectionBackColor = Color.WhiteSmoke
            .DefaultCellStyle.SelectionForeColor = Color.Black

        End With

        'Ｒ結果
        With frmDen.DataGridView17
            'データグリッドビュー設定
            Dim LS() As String = {"着", "馬", "馬名", "着差", "異常"}
            ' Five labels and widths. Race_Viewer fills only the first four columns, so 異常 stays
            ' empty.
            Dim Wa() As Integer = {40, 40, 130, 90, 140}
            Lbl = LS
            Wide = Wa

            .RowHeadersVisible = False
            .AllowUserToAddRows = False
            .EditMode = DataGridViewEditMode.EditProgrammatically
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

            .ColumnCount = Lbl.Length
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False   'ヘッダーの折り返し表示をなくす
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .TopLeftHeaderCell.Style.Font = New Font("MS UI Gothic", 11)

            For i = 0 To Lbl.GetUpperBound(0)
                .Columns(i).HeaderCell = New dgvColumnHeaderCell()
                .Columns(i).Width = Wide(i)
                .Columns(i).HeaderText = Lbl(i)
                Select Case i
                    Case 2 : .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Case 3 : .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Case Else : .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                End Select

                .Columns(i).HeaderCell.Style.Font = New Font("MS UI Gothic", 9)
                .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' Sorting is disabled so that rows stay in the order Race_Viewer adds them.
                .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            .EnableHeadersVisualStyles = False
            .DefaultCellStyle.SelectionBackColor = Color.WhiteSmoke
            .DefaultCellStyle.SelectionForeColor = Color.Black

        End With

        'Ｒ配当
        With frmDen.DataGridView18
            'データグリッドビュー設定
            Dim LS() As String = {"式別", "馬番", "配当"}
            Dim Wa() As Integer = {80, 140, 140}
            Lbl = LS
            Wide = Wa

            .RowHeadersVisible = False
            .AllowUserToAddRows = False
            .EditMode = DataGridViewEditMode.EditProgrammatically
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ColumnCount = Lbl.Length
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False   'ヘッダーの折り返し表示をなくす
            ' The fixed upper bound 2 matches the three labels; a label added above also needs
            ' this bound raised.
            For i = 0 To 2
                .Columns(i).HeaderCell = New dgvColumnHeaderCell()
                .Columns(i).Width = Wide(i)
                .Columns(i).HeaderText = Lbl(i)
                Select Case i
                    Case 2 : .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                    Case Else : .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                End Select
                .Columns(i).HeaderCell.Style.Font = New Font("MS UI Gothic", 9)
                .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            .EnableHeadersVisualStyles = False
            .DefaultCellStyle.SelectionBackColor = Color.WhiteSmoke
            .DefaultCellStyle.SelectionForeColor = Color.Black
        End With

        '開催一覧のオブジェクトセット
        KAISAI_Viewer()

        '騎手と調教師と前走情報のセットアップ(DataGridView8 - 21)
        Dim DGV(12) As DataGridView
        ' DGV slots 0–8 hold DataGridView8 to 16, slot 9 holds DataGridView20 and slot 10 holds
        ' DataGridView21. Only slots 0–10 are assigned.
        With frmDen
            DGV(0) = .DataGridView8 : DGV(1) = .DataGridView9 : DGV(2) = .DataGridView10 : DGV(3) = .DataGridView11 : DGV(4) = .DataGridView12
            DGV(5) = .DataGridView13 : DGV(6) = .DataGridView14 : DGV(7) = .DataGridView15 : DGV(8) = .DataGridView16 : DGV(9) = .DataGridView20
            DGV(10) = .DataGridView21
            .ComboBox1.Focus()
        End With

        ' One width array serves both three-column grids configured in the next loop.
        Wide = {60, 100, 50}

        ' Only slots 9 and 10 are handled here; they share the layout and differ only in their
        ' labels.
        For i = 9 To 10
            DoEvents()
            With DGV(i)
                Dim LS() As String
                ' Exactly one of the two If lines runs for each i, so LS is always assigned before
                ' use.
                If i = 9 Then LS = {"No", "騎手", "RACE"}
                If i = 10 Then LS = {"No", "調教師", "頭数"}
                Lbl = LS

                .RowHeadersVisible = False
                .AllowUserToAddRows = False
                .EditMode = DataGridViewEditMode.EditProgrammatically
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                .ColumnCount = Lbl.Length
                .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False   'ヘッダーの折り返し表示をなくす
                .AllowUserToResizeColumns = False    '列幅を変えない
                .AllowUserToResizeRows = False       '行幅を変えない
                .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .TopLeftHeaderCell.Style.Font = New Font("MS UI Gothic", 11)

                For j = 0 To Lbl.GetUpperBound(0)
                    .Columns(j).HeaderCell = New dgvColumnHeaderCell()
                    .Columns(j).Width = Wide(j)
                    .Columns(j).HeaderText = Lbl(j)
                    ' With three labels, j runs only from 0 to 2, so each column falls to the
                    ' centered branch.
                    Select Case j
                        Case 4 : .Columns(j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        Case 5 : .Columns(j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        Case Else : .Columns(j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    End Select

                    .Columns(j).HeaderCell.Style.Font = New Font("MS UI Gothic", 9)
                    .Columns(j).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                Next

                .EnableHeadersVisualStyles = False
                .DefaultCellStyle.SelectionBackColor = Color.WhiteSmoke
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
        Next

        '前走情報のセットアップ(DataGridView8 - 10)
        Dim Lbl2() As String = {"開催日", "馬場", "発走", "条件", "芝ダ", "頭", "枠", "馬", "馬名", "人気", "着", "単勝", "見習", "騎手", "斤量", "馬体", "増減", "本題", "調教師", "着差", "１(２)着馬"}
        ' Twenty-one labels and widths paired by index, shared by DataGridView8 through 10.
        Dim Wide2() As Integer = {100, 60, 50, 80, 50, 40, 40, 40, 150, 50, 50, 80, 50, 110, 60, 70, 50, 200, 110, 100, 150}
        Lbl = Lbl2
        Wide = Wide2
        ' Slots 0–2 get identical layouts. Calling DoEvents between grids spreads the work across
        ' the three.
        For i = 0 To 2
            DoEvents()
            With DGV(i)
                .RowHeadersVisible = False
                .AllowUserToAddRows = False
                .EditMode = DataGridViewEditMode.EditProgrammatically
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                .ColumnCount = Lbl.Length
                .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False   'ヘッダーの折り返し表示をなくす

                .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .TopLeftHeaderCell.Style.Font = New Font("MS UI Gothic", 11)
                For j = 0 To Lbl.GetUpperBound(0)
                    .Columns(j).HeaderCell = New dgvColumnHeaderCell()
                    .Columns(j).Width = Wide(j)
                    .Columns(j).HeaderText = Lbl(j)
                    ' Name, title and the horse in column 20 are left-aligned; the odds (11) and
                    ' margin (19) are right-aligned.
                    Select Case j
                        Case 8, 17, 20
                            .Columns(j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        Case 11, 19
                            .Columns(j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        Case Else
                            .Columns(j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    End Select

                    .Columns(j).HeaderCell.Style.Font = New Font("MS UI Gothic", 9)
                    .Columns(j).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .Columns(j).SortMode = DataGridViewColumnSortMode.NotSortable
                Next
                .EnableHeadersVisualStyles = False
                .DefaultCellStyle.SelectionBackColor = Color.WhiteSmoke
                .DefaultCellStyle.SelectionForeColor = Color.Black
            End With
        Next

        '自由投票(DataGridView11 - 16）
        For i = 3 To 8
            With DGV(i)
                .ReadOnly = True
                .AllowUserToAddRows = False
                .EnableHeadersVisualStyles = False
                .EditMode = DataGridViewEditMode.EditProgrammatically
                .DefaultCellStyle.SelectionBackColor = Color.WhiteSmoke
                .DefaultCellStyle.SelectionForeColor = Color.Black
                .TopLeftHeaderCell.Style.SelectionBackColor = Color.White
                .TopLeftHeaderCell.Style.SelectionForeColor = Color.Black
                .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .TopLeftHeaderCell.Style.Font = New Font("MS UI Gothic", 11)
                ' These six grids get sixteen columns but no header text. Headers and cells both
                ' default to right alignment in size 11.
                .ColumnCount = 16
                .ColumnHeadersDefaultCellStyle.Font = New Font("MS UI Gothic", 11)
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                .Rows.Clear()
                .RowHeadersWidth = 50

                .RowsDefaultCellStyle.Font = New Font("MS UI Gothic", 11)
                .RowsDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .RowHeadersDefaultCellStyle.Font = New Font("MS UI Gothic", 11)
                .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                If i = 0 Or i = 1 Then
                    .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
                    .RowHeadersWidth = 40
                End If
            End With
        Next
        DoEvents()
    End Sub

    ''' <summary>
    ''' Rebuilds DataGridView1 with one row per existing race of every loaded meeting, numbered from
    ''' 1 in the row headers.
    ''' </summary>
    Public Sub KAISAI_Viewer()

        Lbl = {"馬場", "Ｒ", "ｸﾗｽ", "特別名", "距離", "頭数", "負担", "発走", "締切", "開催日"}
        Dim i, j, cnt As Integer
        i = 0 : j = 0 : cnt = 0

        With frmDen.DataGridView1

            ' Clearing first keeps cnt equal to the index of the row just added, since rows are
            ' only appended.
            .Rows.Clear()
            For i = 1 To KsSum
                DoEvents()

                For j = 1 To 12
                    ' A race is listed only when both its meeting's venue and its Race(j) entry
                    ' are non-empty. Example: meeting 1 with races 1–12 and meeting 2 with races
                    ' 1–11 give 23 rows, and row index 12 is meeting 2, race 1.
                    If KS(i).Baba <> "" And KS(i).Race(j) <> "" Then

                        .Rows.Add(KS(i).Baba)
                        ' The race number is stored as an integer. Race_Viewer formats it with
                        ' "00" to build the file name.
                        .Rows(cnt).Cells(1).Value = j
                        .Rows(cnt).Cells(3).Value = KS(i).Hondai(j)
                        .Rows(cnt).Cells(4).Value = intVal(KS(i).Kyori(j))
                        .Rows(cnt).Cells(5).Value = intVal(KS(i).Tosu(j))
                        ' Only the first character of the Turf text is kept, to fit the 35-pixel
                        ' column.
                        .Rows(cnt).Cells(6).Value = Left(KS(i).Turf(j), 1)
                        .Rows(cnt).Cells(7).Value = KS(i).Start(j)
                        .Rows(cnt).Cells(8).Value = KS(i).Maeuri
                        .Rows(cnt).Cells(9).Value = KS(i).Date8

                        ' With no grade, the condition label from JokenLabel is converted to
                        ' half-width. A grade is converted to full-width instead.
                        If KS(i).Grade(j) = "" Then
                            .Rows(cnt).Cells(2).Value = StrConv(JokenLabel(KS(i).Joken(j)), VbStrConv.Narrow)
                        Else
                            .Rows(cnt).Cells(2).Value = StrConv(KS(i).Grade(j), VbStrConv.Wide)
                        End If
                        ' The row header shows the 1-based position, so the first race listed
                        ' reads "1".
                        .Rows(cnt).HeaderCell.Value = (cnt + 1).ToString
                        .Rows(cnt).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                        cnt += 1
                    End If
                Next
            Next
        End With

    End Sub

    ''' <summary>
    ''' Loads the race on row Index of DataGridView1 through the readers of オッズ読込, fills the
    ''' per-horse table, the entries, the result and the payouts, then the pair and trio tables.
    ''' </summary>
    Public Sub Race_Viewer(ByVal Index As Integer)
        Dim i, j, n As Integer
        Dim Yomi As String
        ' Index must be a row of DataGridView1 as KAISAI_Viewer filled it; cells 0, 1 and 9 hold
        ' the venue, race number and date string.
        With frmDen.DataGridView1.Rows(Index)
            ' Path = OdzPath & the first four characters of the date & "\" & venue & date & "R" &
            ' the two-digit race. Example: venue 東京 with date YYYYMMDD and race 5 gives OdzPath &
            ' "YYYY\東京YYYYMMDDR05".
            Yomi = OdzPath & Left(.Cells(9).Value, 4) & "\" & .Cells(0).Value & .Cells(9).Value & "R" & Format(.Cells(1).Value, "00")
        End With
        ' Every reader is replaced with a fresh instance before loading, so no data from a
        ' previously viewed race remains.
        Den = New pDen : Den.Pat_Den(Yomi)
        Wak = New pWak : Wak.Pat_Odds(Yomi) : Wak.Odds_Ninki() : Wak.Odds_Ninki_Sort()
        Uma = New pUma : Uma.Pat_Odds(Yomi) : Uma.Odds_Ninki()
        オッズ読込.Wide = New pWide : オッズ読込.Wide.Pat_Odds(Yomi) : オッズ読込.Wide.Odds_Ninki()
        Tan2 = New pTan2 : Tan2.Pat_Odds(Yomi) : Tan2.Odds_Ninki()
        Fuk = New pFuk3 : Fuk.Pat_Odds(Yomi)
        Tan3 = New pTan3 : Tan3.Pat_Odds(Yomi)
        ' Sei must be loaded before the grids below, since SeiNo searches Sei.UmaNo.
        Sei = New pSei : Sei.Pat_Sei(Yomi)

        With frmDen.DataGridView2
            .Rows.Clear()
            ' Rows follow Wak.Tosu, horse numbers 1 to Tosu. Columns 7–9 are not written here.
            For i = 1 To intVal(Wak.Tosu)
                ' Rows.Add returns the new row's index, and the Item calls below use it as n.
                n = .Rows.Add(i, Val(Wak.Tan(i)), Val(Wak.RankTan(i)))
                ' The pair-bet rank columns are filled only when that reader reports its file
                ' exists; otherwise the cells stay empty.
                If Uma.FileExists Then .Item(3, n).Value = CDbl(Uma.Rank(i))
                If オッズ読込.Wide.FileExists Then .Item(4, n).Value = CDbl(オッズ読込.Wide.Rank(i))
                If Tan2.FileExists Then .Item(5, n).Value = CDbl(Tan2.Rank(i))
                .Item(6, n).Value = Den.Bamei(i)
                ' The finishing position is written only for horses found in the result; SeiNo
                ' returns 0 for the others.
                If SeiNo(i) > 0 Then .Item(10, n).Value = Val(Sei.Chakujun(SeiNo(i)))
                .Item(11, n).Value = Val(Wak.Tan(i))
                .Item(12, n).Value = Val(Wak.FukL(i))
                .Item(13, n).Value = Val(Wak.FukH(i))
                .Item(14, n).Value = Val(Wak.RankTan(i))
                .Item(15, n).Value = Val(Wak.RankFukL(i))
                ' The 断層 cell is left empty when the sorted index string is empty, rather than
                ' showing Val's 0.
                If Wak.SrtTanSisu(i) <> "" Then .Item(16, n).Value = Val(Wak.SrtTanSisu(i))
            Next
        End With

        With frmDen.DataGridView3
            .Rows.Clear()
            For i = 1 To intVal(Den.Tosu)
                ' For a horse missing from the result, n is 0, so slot 0 of Chakujun and Chakusa
                ' is read for that row.
                n = SeiNo(i)
                ' The fourteen values match DataGridView3's fourteen columns in order; every text
                ' value except the name, jockey, apprentice flag and weight change is trimmed.
                .Rows.Add(Den.Uma(i), Den.Bamei(i), Den.Kisi(i), Den.Minarai(i), Den.Juryo(i).Trim, Den.Batai(i).Trim, Den.ZogenPlsMns(i),
                          Wak.Tan(i).Trim, Wak.FukL(i).Trim, Wak.FukH(i).Trim, Den.Age(i).Trim, Sei.Chakujun(n).Trim, Sei.Chakusa(n).Trim, Den.Uma(i))
            Next
        End With

        With frmDen.DataGridView17
            .Rows.Clear()
            For i = 1 To intVal(Sei.Tosu)
                ' Rows follow the result's finishing order, slots 1 to Sei.Tosu, and fill four of
                ' the five columns.
                .Rows.Add(Sei.Chakujun(i).Trim, Sei.UmaNo(i).Trim, Sei.Bamei(i).Trim, Sei.Chakusa(i).Trim)
            Next
        End With

        '式別ごとの払戻枠数と馬番・配当
        Dim Siki() As String = {"単勝", "複勝", "枠連", "馬連", "馬単", "ワイド", "３連複", "３連単", "返還"}
        ' Max(i) is the number of slots read for Siki(i). Example: 複勝 reads slots 1–5, so a race
        ' paying three places adds three rows.
        Dim Max() As Integer = {3, 5, 3, 3, 6, 9, 5, 9, 9}
        Dim Kumi, Pay As String
        With frmDen.DataGridView18
            .Rows.Clear()
            For i = 0 To Siki.GetUpperBound(0)
                ' Each Case assigns both Kumi and Pay, and i covers 0–8, so neither is read before
                ' it is set.
                For j = 1 To Max(i)
                    Select Case i
                        Case 0 : Kumi = Sei.Tan(j) : Pay = Sei.TanPay(j)
                        Case 1 : Kumi = Sei.Fuk(j) : Pay = Sei.FukPay(j)
                        Case 2 : Kumi = Sei.Wak(j) : Pay = Sei.WakPay(j)
                        Case 3 : Kumi = Sei.Uma(j) : Pay = Sei.UmaPay(j)
                        Case 4 : Kumi = Sei.Tan2(j) : Pay = Sei.Tan2Pay(j)
                        Case 5 : Kumi = Sei.Wide(j) : Pay = Sei.WidePay(j)
                        Case 6 : Kumi = Sei.Fuk3(j) : Pay = Sei.Fuk3Pay(j)
                        Case 7 : Kumi = Sei.Tan3(j) : Pay = Sei.Tan3Pay(j)
                        Case 8 : Kumi = Sei.Henkan(j) : Pay = ""
                    End Select
                    ' Empty slots are skipped, so only paid combinations appear. Refunds (返還) are
                    ' listed with a blank payout.
                    If Kumi.Trim <> "" Then .Rows.Add(Siki(i), Kumi.Trim, Pay.Trim)
                Next
            Next
        End With

        ' Runs after Sei and the odds readers are loaded, so it sees this race's data.
        Odds_Ninki()
    End Sub

    ''' <summary>
    ''' The result slot (1-18) of horse Uma, or 0 when the result does not list it.
    ''' </summary>
    Private Function SeiNo(ByVal Uma As Integer) As Integer
        ' The function name is the loop counter, so Exit Function returns the matching slot.
        ' Because the loop counts down, the highest matching slot wins if a number repeats. If
        ' nothing matches, the counter steps past 1 to 0, and that becomes the return value.
        For SeiNo = 18 To 1 Step -1
            If intVal(Sei.UmaNo(SeiNo)) = Uma Then Exit Function
        Next
    End Function

End Module
