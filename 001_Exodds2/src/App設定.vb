''' <summary>
''' Loads and saves the program's folder settings, kept as an XML-serialized SetConfing object in a
''' config file in the application folder. Confing_Open must run before anything reads appSettings,
''' OdzPath or xlsPath. It deserializes the file if present and normalizes both folders with
''' chkPath. When the odds folder is blank or missing, it falls back to a dirOdz value from an
''' iPatodds2 config, or to the settings dialog. Confing_Close writes appSettings back.
''' </summary>
Module App設定

    Private strFILE As String = 受渡.AppPath() & "Exodds2.ini.config"

    Public SoftName As String = "Exodds2"
    Public SoftText As String = "Exodds2 for JRA"
    Public SoftVersion As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    Public OdzPath As String
    Public xlsPath As String

    Public appSettings As SetConfing

    Public Sub Confing_Open()

        appSettings = New SetConfing

        Dim DatPath As String = 受渡.AppPath() & SoftName & ".ini.config"

        If System.IO.File.Exists(DatPath) Then
            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(SetConfing))
            Using fs As New System.IO.FileStream(DatPath, System.IO.FileMode.Open)
                appSettings = CType(serializer.Deserialize(fs), SetConfing)
            End Using
        End If

        ' A blank or "\" folder becomes the application folder here, so OdzPath is never empty.
        OdzPath = chkPath(appSettings.dirJra)
        xlsPath = chkPath(appSettings.dirXLS)

        ' The fallback below sets only OdzPath, not appSettings.dirJra, so Confing_Close does not
        ' save it.
        If appSettings.dirJra = "" Or appSettings.dirJra = "\" Or Not IO.Directory.Exists(OdzPath) Then
            If IO.File.Exists(受渡.AppPath() & "iPatodds2.ini.config") Then
                Dim xmlDoc As New System.Xml.XmlDocument
                xmlDoc.XmlResolver = Nothing
                xmlDoc.Load(受渡.AppPath() & "iPatodds2.ini.config")
                ' Takes the first dirOdz element. If the file has none, the settings dialog asks
                ' for the folders instead.
                Dim OdzNode As System.Xml.XmlNode = xmlDoc.GetElementsByTagName("dirOdz").Item(0)
                If OdzNode Is Nothing Then frmSet.ShowDialog() Else OdzPath = OdzNode.InnerText
            Else
                frmSet.ShowDialog()
            End If
        End If
        ' Only a blank value is checked; a nonexistent Excel folder passes.
        If appSettings.dirXLS = "" Or appSettings.dirXLS = "\" Then
            frmSet.ShowDialog()
        End If

    End Sub

    Public Sub Confing_Close()

        Dim DatPath As String = 受渡.AppPath() & SoftName & ".ini.config"
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(SetConfing))
        ' FileMode.Create overwrites any existing settings file.
        Dim fs As New System.IO.FileStream(DatPath, System.IO.FileMode.Create)
        serializer.Serialize(fs, appSettings)

        fs.Close()

    End Sub

    ''' <summary>
    ''' Example: "C:\data" gives "C:\data\", "C:\data\" is returned unchanged, and "" gives the
    ''' application folder.
    ''' </summary>
    Function chkPath(ByVal Folder As String) As String

        If Folder = "\" Or Folder = "" Then
            Return 受渡.AppPath()
        Else
            If Right(Folder, 1) <> "\" Then
                Return Folder & "\"
            Else
                Return Folder
            End If
        End If

    End Function

    ''' <summary>
    ''' Unlike chkPath, a blank folder gives a subfolder of the application folder named by Entry.
    ''' </summary>
    Private Function DirPath(ByVal Folder As String, ByVal Entry As String) As String

        DirPath = Folder

        If Folder = "\" Or Folder = "" Then
            DirPath = 受渡.AppPath() & Entry & "\"
        Else
            If Right(Folder, 1) <> "\" Then
                DirPath = Folder & "\"
            End If
        End If

    End Function

End Module
