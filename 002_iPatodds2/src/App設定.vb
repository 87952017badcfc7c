' Holds the program's global settings. Confing_Open builds a fresh SetConfing and loads it from
' the XML config file beside the program when that file exists. It then copies the bet-type flags
' into OdzSiki and the account fields into inf, and derives OdzPath, OldPath and PatPath.
' Confing_Close writes appSettings back to the same file, so it must run after any settings change
' that should be kept, and the other public fields are only filled after Confing_Open has run.
' ID_Number reverses the character shift that ID_Change applies.
Option Compare Text

Module App設定

    Private strFILE As String = AppPath() & "iPatodds2.ini.config"
    Public SoftName As String = "iPatodds2"
    Public SoftText As String = "iPatodds2 for JRA"
    Public SoftVersion As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    Public OdzPath As String
    Public OldPath As String
    Public PatPath As String
    Public BetPath As String
    Public LogPath As String

    Public StopMode As Boolean = False

    Public OdzBaba() As Boolean
    Public OdzRace(12) As Boolean
    Public OdzSiki(8) As Boolean

    Public PatNum(3) As String
    Public PatNumber As Integer

    Public appSettings As SetConfing

    ''' <summary>
    ''' Holds three accounts of four fields each, in the order inetID, kanyu, ansyou, ARS, plus
    ''' PatNum holding a copy of the chosen account; Initialize must run first, since every array is
    ''' Nothing until then.
    ''' </summary>
    Public Structure SETEI_INFO
        Public LoginID As String
        Public PatNum() As String
        Public PatNo1() As String
        Public PatNo2() As String
        Public PatNo3() As String
        Public Sub Initialize()
            ReDim PatNum(3)
            ReDim PatNo1(3)
            ReDim PatNo2(3)
            ReDim PatNo3(3)
        End Sub
    End Structure
    Public inf As SETEI_INFO

    Public Sub Confing_Open()

        ' Resetting before loading means a missing file leaves default settings and empty
        ' four-slot arrays, not values from an earlier call.
        appSettings = New SetConfing
        inf.Initialize()

        Dim strIni As String = AppPath() & SoftName & ".ini.config"
        If IO.File.Exists(strIni) Then
            Dim objser As New System.Xml.Serialization.XmlSerializer(GetType(SetConfing))
            ' FileMode.Open needs an existing file, which the Exists check has just confirmed;
            ' content that is not valid SetConfing XML makes Deserialize throw.
            Using fstr As New System.IO.FileStream(strIni, System.IO.FileMode.Open)
                appSettings = CType(objser.Deserialize(fstr), SetConfing)
            End Using
            ' Code reading OdzSiki by index relies on the slot order 0 to 8 set here.
            OdzSiki(0) = appSettings.sikiWak
            OdzSiki(1) = appSettings.sikiUma
            OdzSiki(2) = appSettings.sikiWide
            OdzSiki(3) = appSettings.sikiTan2
            OdzSiki(4) = appSettings.sikiFuk3
            OdzSiki(5) = appSettings.sikiTan3
            OdzSiki(6) = appSettings.sikiSei
            OdzSiki(7) = appSettings.sikiDen
            OdzSiki(8) = appSettings.sikiPay

            inf.LoginID = appSettings.LoginID
            inf.PatNo1(0) = ID_Number(appSettings.Pat1_inetID)
            inf.PatNo1(1) = ID_Number(appSettings.Pat1_kanyu)
            inf.PatNo1(2) = ID_Number(appSettings.Pat1_ansyou)
            inf.PatNo1(3) = ID_Number(appSettings.Pat1_ARS)
            inf.PatNo2(0) = ID_Number(appSettings.Pat2_inetID)
            inf.PatNo2(1) = ID_Number(appSettings.Pat2_kanyu)
            inf.PatNo2(2) = ID_Number(appSettings.Pat2_ansyou)
            inf.PatNo2(3) = ID_Number(appSettings.Pat2_ARS)
            inf.PatNo3(0) = ID_Number(appSettings.Pat3_inetID)
            inf.PatNo3(1) = ID_Number(appSettings.Pat3_kanyu)
            inf.PatNo3(2) = ID_Number(appSettings.Pat3_ansyou)
            inf.PatNo3(3) = ID_Number(appSettings.Pat3_ARS)
            ' The saved account number picks the sign-in account as frmSET's OK does.
            Select Case appSettings.PatNumber
                ' Clone gives PatNum its own array, so later writes to PatNo1 don't show through
                ' it; any number other than 1 or 2, including 0, picks account 3.
                Case 1
                    inf.PatNum = inf.PatNo1.Clone
                Case 2
                    inf.PatNum = inf.PatNo2.Clone
                Case Else
                    inf.PatNum = inf.PatNo3.Clone
            End Select
        End If
        ' CreateSubKey opens the per-user key or creates it, and the value named after
        ' iPatodds2.exe sets the browser emulation mode for web browser controls in that process.
        Dim strUrl As String = "Software\Microsoft\Internet Explorer\Main\" +
                                "FeatureControl\FEATURE_BROWSER_EMULATION"
        Dim regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(strUrl)
        regkey.SetValue("iPatodds2.exe", 11000)
        regkey.Close()

        ' chkPath turns an empty or "\" folder into AppPath(), while PatPath falls back to a PAT
        ' subfolder of AppPath() instead.
        OdzPath = chkPath(appSettings.dirOdz)
        OldPath = chkPath(appSettings.dirOld)
        PatPath = DirPath(appSettings.dirBet, "PAT")
        ' An unset odds folder replaces chkPath's result with an Odds subfolder and opens the
        ' settings dialog modally, so Confing_Open returns only after the user closes it.
        If appSettings.dirOdz = "" Or appSettings.dirOdz = "\" Then
            OdzPath = AppPath() & "Odds\"
            frmSET.ShowDialog()
        End If

    End Sub

    Public Sub Confing_Close()

        Dim strIni As String = AppPath() & SoftName & ".ini.config"

        Dim objser As New System.Xml.Serialization.XmlSerializer(GetType(SetConfing))
        ' FileMode.Create truncates an existing file, so the whole file is rewritten from
        ' appSettings each time.
        Dim fstr As New System.IO.FileStream(strIni, System.IO.FileMode.Create)
        objser.Serialize(fstr, appSettings)

        fstr.Close()

    End Sub

    ''' <summary>
    ''' Adds a missing trailing backslash, e.g. "C:\Odds" becomes "C:\Odds\"; empty or "\" gives
    ''' AppPath().
    ''' </summary>
    Public Function chkPath(Folder As String) As String
        If Folder = "\" Or Folder = "" Then
            Return AppPath()
        ElseIf Right(Folder, 1) <> "\" Then
            Return Folder & "\"
        End If
        Return Folder
    End Function

    ''' <summary>
    ''' Like chkPath, but an empty or "\" folder gives a subfolder of AppPath() named by Entry, e.g.
    ''' Entry "PAT" gives AppPath() &amp; "PAT\".
    ''' </summary>
    Private Function DirPath(Folder As String, Entry As String) As String
        Dim strTmp As String = Folder
        If Folder = "\" Or Folder = "" Then
            strTmp = AppPath() & Entry & "\"
        ElseIf Right(Folder, 1) <> "\" Then
            strTmp = Folder & "\"
        End If
        Return strTmp
    End Function

    ''' <summary>
    ''' Trims and narrows full-width input to half-width, then shifts each character by range:
    ''' digits +20, so "0" (48) becomes 68; uppercase +101, so "A" (65) becomes 166; lowercase +95,
    ''' so "a" (97) becomes 192. Other characters are dropped, and blank input gives "". Codes above
    ''' 127 pass through Chr and Asc, so the result depends on the system ANSI code page.
    ''' </summary>
    Public Function ID_Change(Yomi As String) As String
        Dim strRet As String = ""
        If Not Trim(Yomi) = "" Then
            Dim strID As String = StrConv(Trim(Yomi), VbStrConv.Narrow)
            Dim i As Integer
            For i = 1 To Len(strID)
                Select Case Val(Asc(Mid(strID, i, 1)))
                    Case 48 To 57
                        strRet = strRet & Chr(Asc(Mid(strID, i, 1)) + 20)
                    Case 65 To 90
                        strRet = strRet & Chr(Asc(Mid(strID, i, 1)) + 101)
                    Case 97 To 122
                        strRet = strRet & Chr(Asc(Mid(strID, i, 1)) + 95)
                End Select
            Next
        End If
        Return strRet
    End Function

    ''' <summary>
    ''' Reverses ID_Change: 68 minus 20 gives back "0", 166 to 191 minus 101 give uppercase, 192 to
    ''' 221 minus 95 give lowercase, and other codes are dropped. Plain letters in 65 to 90 are
    ''' shifted too, e.g. "A" (65) becomes "-" (45).
    ''' </summary>
    Private Function ID_Number(Yomi As String) As String
        Dim strRet As String = ""
        If Not Trim(Yomi) = "" Then
            Dim strID As String = StrConv(Trim(Yomi), VbStrConv.Narrow)
            For i = 1 To Len(strID)
                Select Case Val(Asc(Mid(strID, i, 1)))
                    Case 65 To 90
                        strRet = strRet & Chr(Asc(Mid(strID, i, 1)) - 20)
                    Case 166 To 191
                        strRet = strRet & Chr(Asc(Mid(strID, i, 1)) - 101)
                    Case 192 To 221
                        strRet = strRet & Chr(Asc(Mid(strID, i, 1)) - 95)
                End Select

            Next

        End If
        Return strRet
    End Function

End Module
