' Sets up the main window at startup. It first stops the program if today is past a fixed limit
' date, then fills the status bar, the year spinner, two month/day pickers and the list's columns
' on frmMain.
Option Explicit On

Module オープン

    Sub Main()

        Const SoftLimit As Date = #12/31/2030#
        If Today > SoftLimit Then
            MessageBox.Show("最新版へバージョンアップしてください", SoftText, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End If
        DoEvents()
        Dim F As Integer

        With frmMain
            .Text = SoftText
            .ToolStripStatusLabel1.Text = "ver " & SoftVersion
            .ToolStripStatusLabel2.Text = ""
            .ToolStripStatusLabel2.Spring = True
            .ToolStripStatusLabel3.Text = ""
            .ToolStripStatusLabel4.Text = ""
            ' Typing is blocked, but the arrows still move the year within 1986 to next year.
            .NumericUpDown1.ReadOnly = True
            .NumericUpDown1.Minimum = 1986
            .NumericUpDown1.Maximum = Year(Today) + 1
            .NumericUpDown1.Value = Today.Year
            ' Index 0 holds a label, so index N is month or day N. In March, SelectedIndex 3
            ' selects "03".
            .ToolStripComboBox1.Items.Add("月")
            .ToolStripComboBox2.Items.Add("日")
            .ToolStripComboBox3.Items.Add("月")
            .ToolStripComboBox4.Items.Add("日")

            For F = 1 To 31

                If F <= 12 Then
                    .ToolStripComboBox1.Items.Add(Format(F, "00"))
                    .ToolStripComboBox3.Items.Add(Format(F, "00"))
                End If
                .ToolStripComboBox2.Items.Add(Format(F, "00"))
                .ToolStripComboBox4.Items.Add(Format(F, "00"))

            Next
            .ToolStripComboBox1.SelectedIndex = Today.Month
            ' AddMonths clamps the day to the target month, so on Jan 31 the second pair shows 02
            ' and 28.
            .ToolStripComboBox3.SelectedIndex = Today.AddMonths(1).Month
            .ToolStripComboBox2.SelectedIndex = Today.Day
            .ToolStripComboBox4.SelectedIndex = Today.AddMonths(1).Day
        End With
        With frmMain.ListView1
            .View = View.Details
            .FullRowSelect = True
            ' Checkboxes let each row be ticked on its own.
            .CheckBoxes = True
            .Columns.Clear()
            .Columns.Add("馬場", 130, HorizontalAlignment.Center)
            .Columns.Add("Ｒ", 35, HorizontalAlignment.Center)
            .Columns.Add("File Date", 100, HorizontalAlignment.Center)
            .Columns.Add("ファイル", 150, HorizontalAlignment.Center)
            .Columns.Add("回日", 100, HorizontalAlignment.Center)
            .Columns.Add("特別名", 150, HorizontalAlignment.Left)
            .Columns.Add("条件", 200, HorizontalAlignment.Left)
            .Columns.Add("Sort", 100, HorizontalAlignment.Center)
        End With
    End Sub
End Module
