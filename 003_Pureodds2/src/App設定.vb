Module App設定

    Public SoftName As String = "Pureodds2"
    Public OdzPath As String

    Public appSettings As iniXML

    ''' <summary>
    ''' dirOdz comes from this program's settings, else from iPatodds2's in the same folder; with
    ''' neither, the settings dialog opens.
    ''' </summary>
    Public Sub Confing_Open()

        appSettings = New iniXML(AppPath() & SoftName & ".ini.config")
        Dim dirOdz As String = appSettings.GetProfileString("dirOdz", "")

        If dirOdz = "" And IO.File.Exists(AppPath() & "iPatodds2.ini.config") Then
            dirOdz = New iniXML(AppPath() & "iPatodds2.ini.config").GetProfileString("dirOdz", "")
        End If
        If dirOdz = "" Then frmSET.ShowDialog()

        OdzPath = chkPath(dirOdz)

    End Sub

    ''' <summary>
    ''' "" or "\" gives AppPath(), and "C:\data" gives "C:\data\".
    ''' </summary>
    Public Function chkPath(Yomi As String) As String
        If Yomi = "\" Or Yomi = "" Then
            Return AppPath()
        ElseIf Right(Yomi, 1) <> "\" Then
            Return Yomi & "\"
        End If
        Return Yomi
    End Function

End Module
