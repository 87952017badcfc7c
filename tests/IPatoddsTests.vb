Imports Xunit
Imports iPatodds2

Public Class IPatoddsTests

    <Fact>
    Public Sub LicenceGateStaysClosedWithoutRegistration()
        PsCheck = False
        Assert.False(KeyCheck(1))
        ' The keys the code ships have all expired, so even a LoginID equal to one is refused.
        inf.LoginID = Pat_Number_Velvet_2022()
        Assert.False(Pat_Number_Check())
        PsCheck = True
        Assert.True(KeyCheck(1))
        PsCheck = False
    End Sub

    <Fact>
    Public Sub MeetingListAndStatusGridFromJraDen2()
        Dim odz As String = IO.Path.Combine(IO.Path.GetTempPath(), "ipat" & Guid.NewGuid.ToString("N")) & "\"
        IO.Directory.CreateDirectory(odz & "2024")
        IO.File.WriteAllText(odz & "2024\東京20240526R01.wak", "x" & vbCrLf)
        IO.File.WriteAllText(AppPath() & "JraDen2.txt", String.Concat(Enumerable.Range(1, 12).Select(
            Function(r) "01," & r.ToString("00") & ",東京,02回,08日,2024/05/26,10:00,20240525,日,3歳未勝利,,,芝,1600,8,,x" & vbCrLf)))
        App設定.appSettings = New SetConfing
        App設定.OdzPath = odz
        PsCheck = False

        Dim frm = Global.iPatodds2.My.MyProject.Forms.frmMain
        frm.Show()
        Assert.Equal({"全馬場", "東京０８日 05/26 (日)"}, frm.CheckedListBox2.Items.Cast(Of String))
        Assert.Equal("2024/05/26", KS(1).Today)
        Assert.Equal("3歳未勝利", KS(1).Label(12))
        Assert.Equal("08頭", KS(1).Tosu(12))

        frm.ToolStripComboBox8.SelectedIndex = 1
        Assert.Equal("×", frm.DataGridView1.Item(0, 0).Value)
        Assert.Equal("", frm.DataGridView1.Item(1, 0).Value)
        frm.Close()
        IO.File.Delete(AppPath() & "JraDen2.txt")
    End Sub

End Class
