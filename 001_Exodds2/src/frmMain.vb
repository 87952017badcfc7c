Public Class frmMain

    ''' <summary>
    ''' Lists the races of OdzPath\year\, one item per .wak file whose race date (from the file
    ''' name, e.g. 東京20240526R11) lies between the from and to month/day. A range that runs
    ''' into January (12/15 to 01/15) takes this year's races from its start on.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Dim Wak As New pWak
        Dim Srt As New Sort
        ' From 1 on, each race's sort key and then its columns, the last the key again, tab-separated.
        Dim Race(0), Key As String
        Dim Kikan() As String = {ToolStripComboBox1.Text & ToolStripComboBox2.Text, ToolStripComboBox3.Text & ToolStripComboBox4.Text}
        Dim Folder As String = OdzPath & NumericUpDown1.Value & "\"

        ListView1.Items.Clear()
        If Not IO.Directory.Exists(Folder) Then Exit Sub

        For Each FilName In IO.Directory.GetFiles(Folder, "*.wak")
            Dim Base As String = IO.Path.GetFileNameWithoutExtension(FilName)
            If Mid(Base, 7, 4) >= Kikan(0) And (Mid(Base, 7, 4) <= Kikan(1) Or Kikan(0) > Kikan(1)) Then
                Wak.Pat_Odds(FilName)
                Key = Mid(Base, 3, 8) & BabaNo_TohyoMax(Wak.Baba) & Wak.Race
                ReDim Preserve Race(Race.Length)
                Race(Race.Length - 1) = Key & vbTab & Mid(Base, 1, 10) & vbTab & Wak.Race & vbTab & Mid(Base, 3, 8) & vbTab & Base & vbTab &
                    Wak.Kaiji & "回" & Wak.Nichi & "日" & vbTab & Wak.Label & vbTab & Wak.Sara & " " & Wak.Joken & vbTab & Key
            End If
        Next
        Srt.Sort_Min_Text(Race, Race.Length - 1)
        For i As Integer = 1 To Race.Length - 1
            ListView1.Items.Add(New ListViewItem(Split(Mid(Race(i), InStr(Race(i), vbTab) + 1), vbTab)))
        Next
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Excel_JRA_Odds()
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        Excel_JRA_Odds_RTD()
    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        frmSet.ShowDialog()
    End Sub

End Class
