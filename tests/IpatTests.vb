Imports Xunit
Imports iPatodds2
Imports JraSite

' The IPAT sign-in drives the Internet Explorer stand-in through the site stand-in's IPAT pages.
Public Class IpatTests

    Private Shared ReadOnly Url As String = Site.Start(0)

    <Fact>
    Public Sub SignInPostsAccount1sNumbersAndReachesTheNotice()
        Environment.SetEnvironmentVariable("JRA_SITE", Url)
        App設定.appSettings = New SetConfing With {.PatNumber = 1}
        inf.Initialize()
        Dim dlg = Global.iPatodds2.My.MyProject.Forms.frmSET
        dlg.Show()
        dlg.TextBox5.Text = "AB12"
        dlg.TextBox6.Text = "1234"
        dlg.TextBox7.Text = "5678"
        dlg.TextBox8.Text = "9012"
        dlg.OK_Button.PerformClick()
        IO.File.Delete(AppPath() & "iPatodds2.ini.config")

        Dim frm = Global.iPatodds2.My.MyProject.Forms.frmMain
        frm.Show()
        frm.IpatMenu.PerformClick()
        Assert.Equal("IPAT", frm.ToolStripStatusLabel3.Text)
        frm.Close()
        ' The last post forwards the notice page's own fields.
        Assert.Equal({"pw_080_i.cgi?inetid=AB12&uh=&g=", "pw_020_i.cgi?uh=&inetid=AB12&g=&u=123456789012&i=1234&p=5678",
            "pw_020_i.cgi?uh=&inetid=AB12&g=&u=123456789012&nm=&zj="}, Site.IpatPosts)
    End Sub

End Class
