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
    Public Function chkPath(Folder As String) As String
        If Folder = "\" Or Folder = "" Then
            Return AppPath()
        ElseIf Right(Folder, 1) <> "\" Then
            Return Folder & "\"
        End If
        Return Folder
    End Function

End Module
