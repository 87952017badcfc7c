Option Compare Text

Public Class frmMain

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i As Integer

        Me.Text = SoftText
        PsCheck = Pat_Number_Check()

        ' Index i holds the text of i, so items 0 to 120 map straight to their values and index 0
        ' selects "0".
        For i = 0 To 120
            ToolStripComboBox7.Items.Add(i.ToString)
        Next
        ToolStripComboBox7.SelectedIndex = 0
        ToolStripComboBox6.SelectedIndex = 0

        ' Twelve race columns 1R to 12R by eight rows, one per pool plus results and entries,
        ' labelled from Lbl in order.
        With DataGridView1
            .ColumnCount = 12
            .RowCount = 8
            For i = 0 To 11
                .Columns(i).HeaderText = (i + 1).ToString & "R"
            Next
            Dim Lbl() As String = {"単複枠", "馬連", "ワイド", "馬単", "３連複", "３連単", "成績", "出馬表"}
            For i = 0 To 7
                .Rows(i).HeaderCell.Value = Lbl(i)
            Next
        End With

        ' Without JraDen2.txt, which GET_DEN_JRA writes, startup skips KAISAI_FILE and the meeting
        ' list waits for KaisaiMenu.
        If IO.File.Exists(AppPath() & "JraDen2.txt") Then KAISAI_FILE()
        ' Item 0 is "all races", so list index j matches race j.
        CheckedListBox1.SetItemChecked(0, True)
    End Sub

    Private Sub frmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' appSettings, including the position and width frmDen stored as it closed, is written to
        ' the settings file here.
        Confing_Close()
    End Sub

    Private Sub ToolStripComboBox8_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox8.SelectedIndexChanged
        Padock_Kakutei()
    End Sub

    Private Sub CheckedListBox2_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles CheckedListBox2.ItemCheck
        ' OdzBaba needs a slot for each CheckedListBox2 item before any is checked, since it is
        ' indexed by list position.
        OdzBaba(e.Index) = (e.NewValue = CheckState.Checked)
    End Sub

    Private Sub CheckedListBox1_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles CheckedListBox1.ItemCheck
        ' NewValue is read because ItemCheck fires before the check state changes; OdzRace's 13
        ' slots match item 0 plus races 1 to 12.
        OdzRace(e.Index) = (e.NewValue = CheckState.Checked)
    End Sub

    Private Sub SetMenu_Click(sender As Object, e As EventArgs) Handles SetMenu.Click
        frmSET.ShowDialog()
    End Sub

    Private Sub PayMenu_Click(sender As Object, e As EventArgs) Handles PayMenu.Click
        frmPay.Show()
    End Sub

    Private Sub KaisaiMenu_Click(sender As Object, e As EventArgs) Handles KaisaiMenu.Click
        ' Each fetch menu clears StopMode first, so a Stop pressed earlier does not carry over.
        StopMode = False
        Get_KAISAI()
        KAISAI_FILE()
    End Sub

    Private Sub PadDockMenu_Click(sender As Object, e As EventArgs) Handles PadDockMenu.Click
        StopMode = False
        ' Load sets ToolStripComboBox6 to index 0, so that is passed until the user picks another.
        PadDock(ToolStripComboBox6.SelectedIndex)
    End Sub

    Private Sub SeiMenu_Click(sender As Object, e As EventArgs) Handles SeiMenu.Click
        StopMode = False
        GET_SEI_JRA(1)
    End Sub

    ''' <summary>
    ''' The items run PAT95, PAT98, PAT50 and PAT60, Pat_Odds_Manual's PatType 0 to 3.
    ''' </summary>
    Private Sub PatMenu_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles PatMenu.DropDownItemClicked
        Pat_Odds_Manual(PatMenu.DropDownItems.IndexOf(e.ClickedItem))
    End Sub

    Private Sub DenMenu_Click(sender As Object, e As EventArgs) Handles DenMenu.Click
        frmDen.Show()
    End Sub

    Private Sub OdzMenu_Click(sender As Object, e As EventArgs) Handles OdzMenu.Click
        StopMode = False
        GET_ODZ_JRA()
    End Sub

    Private Sub PayGetMenu_Click(sender As Object, e As EventArgs) Handles PayGetMenu.Click
        StopMode = False
        GET_PAY_JRA()
    End Sub

    Private Sub StopMenu_Click(sender As Object, e As EventArgs) Handles StopMenu.Click
        ' This also sets StopJra, though the fetch menus reset only StopMode.
        StopMode = True
        StopJra = True
    End Sub

    Private Sub IpatMenu_Click(sender As Object, e As EventArgs) Handles IpatMenu.Click
        IPAT_LOGIN_IE()
    End Sub

End Class
