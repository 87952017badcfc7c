Option Compare Text

Public Class frmDen

    Private Sub frmDen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Location and width come from appSettings as the form last closed; a width of 0 or less
        ' keeps the designed width.
        Me.Location = appSettings.frmDenLocation
        If appSettings.frmDenWidth > 0 Then Me.Width = appSettings.frmDenWidth
        Odds_Viewer()
    End Sub

    Private Sub frmDen_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' These are stored in appSettings only; the file gets them when Confing_Close next runs,
        ' as when frmMain closes.
        appSettings.frmDenLocation = Me.Location
        appSettings.frmDenWidth = Me.Width
    End Sub

    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' Header clicks report RowIndex -1, so only data rows reach Race_Viewer.
        If e.RowIndex >= 0 Then Race_Viewer(e.RowIndex)
    End Sub

    Private Sub DataGridView2_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellClick
        If e.RowIndex >= 0 Then Odds_Nagasi_DataGridView_Click(CInt(DataGridView2.Item(0, e.RowIndex).Value))
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' TabPage20's contents are built on each selection of that tab rather than at load.
        If TabControl1.SelectedTab Is TabPage20 Then Pat_Kisi()
    End Sub

    Private Sub DataGridView20_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView20.CellClick
        ' Both this grid and DataGridView21 pass column 1 of the clicked row.
        If e.RowIndex >= 0 Then Form_Kisi(DataGridView20.Item(1, e.RowIndex).Value)
    End Sub

    Private Sub DataGridView21_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView21.CellClick
        If e.RowIndex >= 0 Then Form_Chok(DataGridView21.Item(1, e.RowIndex).Value)
    End Sub

End Class
