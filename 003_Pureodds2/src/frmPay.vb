''' <summary>
''' A form for browsing payout data. On load it restores its saved position and size, fills a year
''' spinner and a month list, and lays out a 36-row, 22-column grid that pairs each bet type with
''' its payout. Changing the year or the month runs PAY_FILE, which lists the .pay2 files in that
''' year's folder under OdzPath into ComboBox2. Choosing any entry after the first passes a built
''' path to pPay.Pay_Form. On close the form writes its position and size back through appSettings.
''' </summary>
Public Class frmPay

    Private Sub frmPay_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Location.X is stored under "frmPayTop" and Location.Y under "frmPayLeft", and
        ' frmPay_Load reads them back in the same pairing, so the saved position comes back
        ' unchanged.
        Call appSettings.WriteProfileString("frmPayTop", Me.Location.X.ToString)
        Call appSettings.WriteProfileString("frmPayLeft", Me.Location.Y.ToString)
        Call appSettings.WriteProfileString("frmPayWidth", Me.Width.ToString)
        Call appSettings.WriteProfileString("frmPayHeight", Me.Height.ToString)


        ' Pending window messages are handled before the collection runs.
        Call DoEvents()

        GC.Collect()
    End Sub

    Private Sub frmPay_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        ' Size limits apply only in the normal window state; the minimized and maximized states
        ' return before the checks.
        If WindowState = FormWindowState.Minimized Then Exit Sub
        If WindowState = FormWindowState.Maximized Or _
            WindowState = FormWindowState.Minimized Then Exit Sub
        ' Keeps the form at least 798 by 496, including when frmPay_Load sets a smaller stored
        ' size.
        If Me.Width < 798 Then Me.Width = 798
        If Me.Height < 496 Then Me.Height = 496
    End Sub

    Private Sub frmPay_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Dim start, indx As Integer
        Dim strClmHead() As String = New String(21) {
            "単勝", "配当",
            "複勝", "配当",
            "複勝", "配当",
            "枠連", "配当",
            "馬連", "配当",
            "馬単", "配当",
            "ワイド", "配当",
            "ワイド", "配当",
          "３連複", "配当",
          "３連単", "配当",
            "返還", "返還"}
        Dim x, y As Integer
        Me.Text = "JRA 払戻"

        ' The stored x and y go through Val, and a negative coordinate in either one moves the
        ' form to the screen origin.
        x = Val(appSettings.GetProfileString("frmPayTop", ""))
        y = Val(appSettings.GetProfileString("frmPayLeft", ""))
        Me.Location = New Point(x, y)
        If x < 0 Or y < 0 Then Me.Location = New Point(0, 0)

        ' Setting Width and Height raises Resize, so frmPay_Resize enlarges a stored size that is
        ' below the minimum.
        Me.Width = Val(appSettings.GetProfileString("frmPayWidth", ""))
        Me.Height = Val(appSettings.GetProfileString("frmPayHeight", ""))

        With Me
            ' Minimum is set before Value so that the current year falls in range. These
            ' assignments, like the ComboBox1 selection below, can raise their change handlers, so
            ' PAY_FILE may run during load.
            .NumericUpDown1.Minimum = 2000
            .NumericUpDown1.Maximum = Today.Year + 1
            .NumericUpDown1.Value = Today.Year


            ' Index 0 means every month; index n is month n formatted as two digits, for example 3
            ' gives "03月".
            .ComboBox1.Items.Add("全月")
            For start = 1 To 12
                .ComboBox1.Items.Add(start.ToString("00月"))
            Next
            .ComboBox1.SelectedIndex = 0


        End With
        With DataGridView1
            .Font = New Font("MS UI Gothic", 11)  '文字フォントの種類と大きさ
            .EditMode = DataGridViewEditMode.EditProgrammatically  '入力モードを禁止します
            .RowHeadersWidth = 42
            ' The 36 rows form 12 blocks of three, one per race number, as traced in the loop
            ' below.
            .RowCount = 36
            .ColumnCount = strClmHead.Length
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .TopLeftHeaderCell.Value = "発走"

            '背景色の設定
            For start = 1 To 12
                ' Block n takes rows 3n-3 to 3n-1 and labels only its first row. For n = 2 that is
                ' rows 3, 4 and 5, and because 2 is even all three rows are shaded.
                .Rows(start * 3 - 3).HeaderCell.Value = start.ToString
                Select Case start
                    Case 2, 4, 6, 8, 10, 12
                        For indx = 0 To strClmHead.Length - 1
                            .Item(indx, start * 3 - 3).Style.BackColor = Color.LightCyan
                            .Item(indx, start * 3 - 2).Style.BackColor = Color.LightCyan
                            .Item(indx, start * 3 - 1).Style.BackColor = Color.LightCyan
                        Next
                End Select

            Next

            '見出し


            For start = 0 To strClmHead.Length - 1
                .Columns(start).Name = strClmHead(start)
                .Columns(start).Width = 100

                '列の幅
                '見出し
                .Columns(start).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                '中央
                .Columns(start).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                'セル内部の文字配置

                If start < 20 Then
                    ' (start / 2).ToString has no decimal point only for an even start. Even
                    ' columns hold the bet type and are narrowed to 70, for example start = 4
                    ' gives "2". Odd columns hold the payout and are right-aligned, for example
                    ' start = 5 gives "2.5". Columns 20 and 21 keep width 100 and centred text.
                    If InStr((start / 2).ToString, ".") = 0 Then
                        .Columns(start).Width = 70
                    Else
                        .Columns(start).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight  '見出し
                        .Columns(start).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight  'セル内部の文字配置
                    End If
                End If


                'データソースとの連結なし
            Next

            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False    '改行無し

        End With


    End Sub

    Private Sub NumericUpDown1_ValueChanged(sender As Object, e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        Call PAY_FILE()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Call PAY_FILE()
    End Sub


    Private Sub PAY_FILE()
        Dim strPYMD As String
        Dim strFile As String
        Dim strPath As String


        strPYMD = NumericUpDown1.Value.ToString
        ' Files are looked up in a folder named after the selected year, directly under OdzPath.
        strPath = OdzPath & strPYMD & "\"
        ' Without a year folder, ComboBox2 is left empty.
        ComboBox2.Items.Clear()
        If IO.Directory.Exists(strPath) = False Then Exit Sub


        ' Appends the month index as two digits, so year 2023 with index 4 gives "202304". Mid
        ' then compares this with characters 3 to 8 of each file name.
        strPYMD = strPYMD & ComboBox1.SelectedIndex.ToString("00")
        strFile = "*.pay2"

        Dim fileName As String
        Dim filePath As String

        ' The first entry is a heading rather than a file, and ComboBox2_SelectedIndexChanged
        ' ignores it.
        ComboBox2.Items.Add("払戻一覧")

        For Each filePath In System.IO.Directory.GetFiles(strPath, strFile)
            fileName = System.IO.Path.GetFileName(filePath)
            ' With "全月" selected, every .pay2 file in the year folder is listed without checking
            ' its name.
            If ComboBox1.SelectedIndex = 0 Then
                ComboBox2.Items.Add(fileName)
            Else
                If strPYMD = Mid(fileName, 3, 6) Then
                    ComboBox2.Items.Add(fileName)
                End If
            End If
        Next
        ' Selecting the heading raises ComboBox2_SelectedIndexChanged, which returns without
        ' loading.
        ComboBox2.SelectedIndex = 0

        '指定したフォルダの下にあるフォルダについて繰り返し処理
        Dim subDirPath As String
        For Each subDirPath In System.IO.Directory.GetDirectories(strPath)
            Exit For
        Next
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        If ComboBox2.SelectedIndex <> 0 Then

            With New pPay
                ' Builds a new pPay and passes it a path made from OdzPath, the year,
                ' ComboBox1.SelectedText, a backslash and the chosen file name.
                Call .Pay_Form(OdzPath & NumericUpDown1.Value & ComboBox1.SelectedText & "\" & ComboBox2.SelectedItem.ToString)
            End With
        End If
    End Sub
End Class
