Imports Xunit
Imports iPatodds2
Imports JraSite

' The fetches run against the JRA site stand-in, started here on a free port; the browser stand-in
' reaches it through JRA_SITE. GET_PAY_JRA and GET_ODZ_JRA check no clock.
Public Class JraFetchTests

    Private Shared ReadOnly Url As String = Site.Start(0)

    Public Sub New()
        Environment.SetEnvironmentVariable("JRA_SITE", Url)
        App設定.appSettings = New SetConfing
        App設定.OdzPath = IO.Path.Combine(IO.Path.GetTempPath(), "jra" & Guid.NewGuid.ToString("N")) & "\"
        PsCheck = False
    End Sub

    <Fact>
    Public Sub PayoutsFetchWritesPay2AndTheViewerShowsIt()
        GET_PAY_JRA()
        Assert.True(IO.File.Exists(App設定.OdzPath & "2019\中山20190105.pay2"))

        Dim frm = Global.iPatodds2.My.MyProject.Forms.frmPay
        frm.Show()
        frm.NumericUpDown1.Value = 2019
        frm.ComboBox2.SelectedIndex = 1
        For Each r In Site.Meetings(0).Races
            Dim row As Integer = r.No * 3 - 3
            Assert.Equal(Site.Winners(r, 1)(0), Trim(frm.DataGridView1.Item(0, row).Value))
            Assert.Equal((Site.Odds(r, 1, Site.Winners(r, 1)(0)) * 100).ToString("#,0"), Trim(frm.DataGridView1.Item(1, row).Value))
            Dim w As String = Site.Winners(r, 8)(0)
            Assert.Equal(w, Replace(frm.DataGridView1.Item(18, row).Value, " ", ""))
            Assert.Equal((Site.Odds(r, 8, w) * 100).ToString("#,0"), Trim(frm.DataGridView1.Item(19, row).Value))
        Next
        ' Races 3 and 7 each refund one scratched runner, in their own first refund slot.
        Assert.Equal("2", Trim(frm.DataGridView1.Item(20, 6).Value))
        Assert.Equal("4", Trim(frm.DataGridView1.Item(20, 18).Value))
        frm.Close()
    End Sub

    <Fact>
    Public Sub OddsIndexFetchWritesJraodz2WithGatedRacesEmpty()
        GET_ODZ_JRA()
        Dim lines() As String = IO.File.ReadAllLines(AppPath() & "Jraodz2.txt")
        Assert.Equal(12, lines.Length)
        Assert.Equal("01,11,中山,01回,01日,2019/01/05,15:45,201901051545,土曜,,,,,,,,,,", lines(10))

        ' Registered, a race gets its conditions, title, grade (from the grade icon) and pool keys.
        PsCheck = True
        GET_ODZ_JRA()
        PsCheck = False
        Assert.Equal("01,11,中山,01回,01日,2019/01/05,15:45,201901051545,土曜,4歳以上オープン,新春記念,G3," &
            "pw15ou/01111,pw15ou/01112,pw15ou/01113,pw15ou/01114,pw15ou/01115,pw15ou/01116,pw15ou/01117",
            IO.File.ReadAllLines(AppPath() & "Jraodz2.txt")(10))
        IO.File.Delete(AppPath() & "Jraodz2.txt")
    End Sub

End Class
