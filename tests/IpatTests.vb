Imports Xunit
Imports iPatodds2
Imports JraSite

' The IPAT sign-in drives the Internet Explorer stand-in through the site stand-in's IPAT pages.
Public Class IpatTests

    Private Shared ReadOnly Url As String = Site.Start(0)

    <Fact>
    Public Sub SignInPostsAccount1sNumbersAndReachesTheNotice()
        Environment.SetEnvironmentVariable("JRA_SITE", Url)
        App設定.appSettings = New SetConfing With {.PatNumber = 1, .dirOdz = IO.Path.GetTempPath(), .Pat1_inetID = ID_Change("AB12"),
            .Pat1_kanyu = ID_Change("1234"), .Pat1_ansyou = ID_Change("5678"), .Pat1_ARS = ID_Change("9012")}
        Confing_Close()
        Confing_Open()
        IO.File.Delete(AppPath() & "iPatodds2.ini.config")

        Dim frm = Global.iPatodds2.My.MyProject.Forms.frmMain
        frm.Show()
        frm.IpatMenu.PerformClick()
        Assert.Equal("IPAT", frm.ToolStripStatusLabel3.Text)
        ' The last post forwards the notice page's own fields.
        Assert.Equal({"pw_080_i.cgi?inetid=AB12&uh=&g=", "pw_020_i.cgi?uh=&inetid=AB12&g=&u=123456789012&i=1234&p=5678",
            "pw_020_i.cgi?uh=&inetid=AB12&g=&u=123456789012&nm=&zj="}, Site.IpatPosts)

        ' With the site out of reach the error page has no title, and nothing is posted.
        Environment.SetEnvironmentVariable("JRA_SITE", "http://127.0.0.1:1/")
        frm.IpatMenu.PerformClick()
        Assert.Equal("", frm.ToolStripStatusLabel3.Text)
        Assert.Equal(3, Site.IpatPosts.Count)
        frm.Close()
    End Sub

End Class
