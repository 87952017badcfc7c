' A window that lists JRA payout files for a chosen year and month and lays out a grid with one
' column per bet type and payout. Load builds the grid and the year and month pickers, and setting
' those pickers can already run PAY_FILE. PAY_FILE fills ComboBox2 with matching .pay2 file names
' from the year folder under App設定.OdzPath. Choosing a file there hands its path to pPay.Pay_Form.
' The window's position and size are saved on close and restored on load through
' App設定.appSettings.
Option Compare Text
Imports System.Windows.Forms
Public Class frmPay

#Region " NVRAMへのデータ設定と解放 "

    Private Sub frmPay_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Saving the bounds here is what lets frmPay_Load reopen the window where it was left.
        App設定.appSettings.frmPayLocation = Me.Location
        App設定.appSettings.frmPayWidth = Me.Width
        App設定.appSettings.frmPayHeight = Me.Height

        DoEvents()

        'フォームを破棄する
        Me.Dispose()
        '不要になったリソースを解放する
        GC.Collect()
        DoEvents()

    End Sub

#End Region

#Region " フォーム リサイズ "

    Private Sub frmPay_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub   'あいこんか
        If Me.WindowState = FormWindowState.Maximized Or Me.WindowState = FormWindowState.Minimized Then Exit Sub
        ' In the normal state the window is kept at no less than 798 by 496.
        If Me.Width < 798 Then Me.Width = 798
        If Me.Height < 496 Then Me.Height = 496

    End Sub

#End Region

#Region " フォーム ロード "
    Private Sub frmPay_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i As Integer
        Dim j As Integer
        Dim HEADARRAY() As String = Nothing

        HEADARRAY = {"単勝", "配当",
                       "複勝", "配当", "複勝", "配当",
                       "枠連", "配当",
                       "馬連", "配当",
                       "馬単", "配当",
                       "ワイド", "配当", "ワイド", "配当",
                       "３連複", "配当",
                       "３連単", "配当",
                       "返還", "返還"}

        Me.Text = ("JRA 払戻")
        Me.Location = APP設定.appsettings.frmPayLocation
        Me.Width = APP設定.appsettings.frmPayWidth
        Me.Height = APP設定.appsettings.frmPayHeight

        With Me
            ' A saved position with a negative X or Y is moved back to the screen origin.
            If APP設定.appsettings.frmPayLocation.X < 0 Or APP設定.appsettings.frmPayLocation.Y < 0 Then .Location = New Point(0, 0)
            With .NumericUpDown1
                ' The selectable years run from 2000 to next year, starting on the current year;
                ' changing Value can raise ValueChanged and so run PAY_FILE.
                .Minimum = 2000
                .Maximum = Today.Year + 1
                .Value = Today.Year
            End With
            With .ComboBox1
                .Items.Add("全月")
                ' Index 0 means all months, so indexes 1 to 12 line up with the month numbers that
                ' PAY_FILE formats as two digits.
                For i = 1 To 12
                    .Items.Add(i.ToString("00月"))
                Next
                .SelectedIndex = 0
            End With
        End With

        With DataGridView1
            .Font = New Font("MS UI Gothic", 11)
            .EditMode = DataGridViewEditMode.EditProgrammatically
            .RowHeadersWidth = 42
            ' 36 rows give each of the 12 races three rows; only the first row of each set gets
            ' the race number.
            .RowCount = 36
            .ColumnCount = HEADARRAY.Length

            '行ヘッダにレース番号
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .TopLeftHeaderCell.Value = "発走"
            For i = 1 To 12
                .Rows((i * 3 - 3)).HeaderCell.Value = i.ToString
                Select Case i
                    ' Even-numbered races are shaded so that neighbouring three-row sets stand
                    ' apart.
                    Case 2, 4, 6, 8, 10, 12
                        For j = 0 To HEADARRAY.Length - 1
                            .Item(j, i * 3 - 3).Style.BackColor = Color.LightCyan
                            .Item(j, i * 3 - 2).Style.BackColor = Color.LightCyan
                            .Item(j, i * 3 - 1).Style.BackColor = Color.LightCyan
                        Next
                End Select
            Next
            For i = 0 To HEADARRAY.Length - 1
                .Columns(i).Name = HEADARRAY(i)
                .Columns(i).Width = 100
                .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                ' Columns 20 and 21 keep a width of 100 and centred text.
                If i < 20 Then
                    ' Dividing by 2 yields a decimal point only for odd indexes. Even columns,
                    ' which are the bet types, become 70 wide, and odd columns, which are the
                    ' payouts, are right-aligned.
                    If InStr((i / 2).ToString, ".") = 0 Then
                        .Columns(i).Width = 70
                    Else
                        .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                        .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End If
                End If
            Next

            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

        End With
    End Sub
#End Region

    Private Sub NumericUpDown1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        PAY_FILE()
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        PAY_FILE()
    End Sub

    Private Sub PAY_FILE()
        Dim HEAD月 As String
        Dim 検索ファイル As String
        Dim sFile As String
        Dim sFullPath As String
        Dim DirName As String

        Dim fName As String

        HEAD月 = NumericUpDown1.Value.ToString
        DirName = App設定.OdzPath & HEAD月 & "\"

        ' If the year folder is missing, the file list is left empty.
        ComboBox2.Items.Clear()
        ' Clearing the list before this exit means no stale names are left when the year folder
        ' does not exist.
        If Not IO.Directory.Exists(DirName) Then Exit Sub

        ' For example, year 2023 with index 4 gives "202304", which is compared with characters 3
        ' to 8 of each file name.
        HEAD月 = HEAD月 & ComboBox1.SelectedIndex.ToString("00")
        検索ファイル = "*.pay2"

        ' The summary entry sits at index 0, and the ComboBox2 handler ignores that index.
        ComboBox2.Items.Add("払戻一覧")


        For Each sFullPath In IO.Directory.GetFiles(DirName, 検索ファイル)
            sFile = IO.Path.GetFileName(sFullPath)
            If ComboBox1.SelectedIndex = 0 Then
                ComboBox2.Items.Add(sFile)
            Else
                If HEAD月 = Mid(sFile, 3, 6) Then
                    ComboBox2.Items.Add(sFile)
                End If
            End If
        Next
        ' Selecting index 0 raises ComboBox2's handler, which stops there, so no file is opened
        ' automatically.
        ComboBox2.SelectedIndex = 0

        For Each fName In IO.Directory.GetDirectories(DirName)
            Exit For
        Next

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        If ComboBox2.SelectedIndex = 0 Then Exit Sub

        With New pPay
            ' The path is built from the year folder and the selected file name, and pPay.Pay_Form
            ' is called with it.
            .Pay_Form(App設定.OdzPath & NumericUpDown1.Value & ComboBox1.SelectedText & "\" & ComboBox2.SelectedItem.ToString)
        End With


    End Sub
End Class
