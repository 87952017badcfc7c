''' <summary>
''' Parses one fixed-width race-card line into four slices: a 12-position venue/race header, a
''' 12-position date-time, a 106-position race text block and 18 horse slots of 101 positions each.
''' Accessor functions then cut fields out of those slices with MidB. Pat_Den must run first,
''' because the accessors only read the slices it stores. Per-horse accessors take a 1-based Index
''' and offset into slot Index*101. PAT_DENMA and PAT_BATAI join normalized race fields with a
''' caller-supplied horse string into one record, while scratch fields such as retText and i are
''' overwritten by every method that uses them.
''' </summary>
Public Class pDen
    ''' <summary>
    ''' Set only by Pat_Den: True once a file was found and read, reset to False at the start of
    ''' every call.
    ''' </summary>
    Private DenFile As Boolean
    Private strData As String
    Private strOdds As String

    ''' <summary>
    ''' Positions 25 to 130 of the line; Hondai, Sara, Joken, Kyori, Turf, Tenki, Jotai and Start
    ''' all cut from this slice.
    ''' </summary>
    Private DenText As String   'HONDAI,SARA,JOKEN,TOTAL,KYORI,etc
    Private DenBaba As String
    Private DenDate As String
    ''' <summary>
    ''' Starts at position 131 and spans 18*101 positions, one 101-position slot per horse, read by
    ''' the Index-based accessors.
    ''' </summary>
    Private DenBamei As String

    Private retUma1 As String
    Private retUma2 As String
    Private retUma3 As String
    ''' <summary>
    ''' Shared scratch result; Zogen, PlsMns, ZogenPlsMns, Kisi, Minarai, MinaraiNo, Chok and Hasou
    ''' each overwrite it.
    ''' </summary>
    Private retText As String

    ''' <summary>
    ''' Shared loop/result counter used by Zogen and MinaraiNo, so a nested call between them would
    ''' overwrite it.
    ''' </summary>
    Private i As Integer        'temp 使うときに宣言する！!!!
    Private j As Integer        'temp 使うときに宣言する！!!!
    Private k As Integer        'temp 使うときに宣言する！!!!
    Private u As Integer        'temp 使うときに宣言する！!!!
    Private t As Integer        'temp 使うときに宣言する！!!!
    Private kz As Integer       'temp 使うときに宣言する！!!!

    ''' <summary>
    ''' Only the first CRLF-separated line of the file is parsed; later lines are read and dropped.
    ''' When the file does not exist nothing is parsed, FileExists is False and the Den fields are
    ''' empty.
    ''' </summary>
    Public Sub Pat_Den(ByVal Yomi As String)
        ' All slices are cleared first, so a call with a missing path leaves no data from an
        ' earlier file.
        strData = ""
        DenFile = False
        DenBaba = "" : DenDate = "" : DenText = "" : DenBamei = ""
        If System.IO.File.Exists(Yomi) Then
            ' Encoding.Default decides how the text is decoded, and the MidB positions below
            ' assume that decoding.
            Dim sr As New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)
            strData = sr.ReadToEnd()
            Dim strR() As String = Split(strData, vbCrLf)
            kz = strR.GetLowerBound(0)
            strData = strR(kz)
            sr.Close()

            DenFile = True

            ' Positions 1-12 hold venue, race, runner count, meeting and day; 13-24 hold date and
            ' time.
            DenBaba = MidB(strData, 1, 12)
            DenDate = MidB(strData, 13, 12)
            DenText = MidB(strData, 25, 106)
            DenBamei = MidB(strData, 131, 18 * 101)
            ' Keeps the runner count from Tosu as an integer in t.
            t = intVal(Tosu())
        End If
    End Sub

    Public Function FileExists() As Boolean
        Return DenFile
    End Function

    Public Function Baba() As String
        Return MidB(DenBaba, 1, 4)
    End Function

    Public Function Race() As String
        Return MidB(DenBaba, 5, 2)
    End Function

    Public Function Tosu() As String
        Return MidB(DenBaba, 7, 2)
    End Function

    Public Function Kaiji() As String
        Return MidB(DenBaba, 9, 2)
    End Function

    Public Function Nichi() As String
        Return MidB(DenBaba, 11, 2)
    End Function

    Public Function Year() As String
        Return MidB(DenDate, 1, 4)
    End Function

    Public Function Month() As String
        Return MidB(DenDate, 5, 2)
    End Function

    Public Function Day() As String
        Return MidB(DenDate, 7, 2)
    End Function

    Public Function Hour() As String
        Return MidB(DenDate, 9, 2)
    End Function

    Public Function Minute() As String
        Return MidB(DenDate, 11, 2)
    End Function

    Public Function GetOdds() As String
        ' Hour and minute joined, so time positions "15" and "30" give "1530".
        Return Hour() & Minute()
    End Function

    Public Function Date8() As String
        ' Year, month and day positions together, for example "20xx" + "05" + "12".
        Return MidB(DenDate, 1, 8)
    End Function

    Public Function DateLabel() As String
        Return Trim(Baba() & " " & Race() & "R " & Year() & "年 " & Kaiji() & "回 " & Nichi() & "日 (" & Month() & "月 " & Day() & "日)")
    End Function

    Public Function Label() As String
        Dim ret As String = ""
        ' Falls back to the Sara text when the Hondai slice is blank after trimming.
        If Hondai() = "" Then
            ret = Sara()
        Else
            ret = Hondai()
        End If
        Return ret
    End Function

    Public Function Hondai() As String
        Return MidB(DenText, 2, 30).Trim
    End Function

    Public Function Sara() As String
        ' Converted to wide characters so half-width and full-width input compare and print alike.
        Return StrConv(MidB(DenText, 32, 26).Trim, vbWide)
    End Function

    Public Function Kigo() As String
        Return ""
    End Function

    Public Function Joken() As String
        Return MidB(DenText, 58, 10).Trim
    End Function

    Public Function Kyori() As String
        Return MidB(DenText, 68, 4).Trim
    End Function

    Public Function Turf() As String
        Return StrConv(MidB(DenText, 72, 10).Trim, vbWide)
    End Function

    Public Function Tenki() As String
        Return MidB(DenText, 82, 8).Trim
    End Function

    Public Function Jotai() As String
        Return MidB(DenText, 90, 12).Trim
    End Function

    Public Function Start() As String
        Return MidB(DenText, 102, 5)
    End Function

    ''' <summary>
    ''' Removes the colon and zero-pads to four digits: "12:34" gives "12" &amp; "34" = "1234",
    ''' while "9:30 " gives "930" and then "0930". Without a colon the result is "0000".
    ''' </summary>
    Public Function Hasou() As String
        Dim ret As String = Start()
        retText = "0000"
        If InStr(ret, ":") <> 0 Then
            retText = Left(ret, InStr(ret, ":") - 1) & Right(ret, Len(ret) - InStr(ret, ":"))
            retText = Val(retText.Trim).ToString("0000")
        End If
        Return retText
    End Function

    Public Function WakNo(ByVal Index As Integer) As String
        ' Slot-relative positions for Index 1 are 56-57 for WakNo, 58-59 for UmaNo and 60-89 for
        ' BameiDen. Each further Index adds 101.
        Return MidB(DenBamei, Index * 101 - (33 + 12), 2)
    End Function

    Public Function UmaNo(ByVal Index As Integer) As String
        Return MidB(DenBamei, Index * 101 - (31 + 12), 2)
    End Function

    Public Function BameiDen(ByVal Index As Integer) As String
        Return MidB(DenBamei, Index * 101 - (29 + 12), 30)
    End Function

    Public Function Syuso(ByVal Index As Integer) As String
        ' In slot terms, Syuso is position 1, Wak 2, Uma 3-4, Bamei 5-34, Age 35-40, Batai 41-43,
        ' Zogen 44-47, Kisi 48-67, Juryo 68-71 and Chok 72-101.
        Return MidB(DenBamei, Index * 101 - (88 + 12), 1)
    End Function

    Public Function Wak(ByVal Index As Integer) As String
        Return MidB(DenBamei, Index * 101 - (87 + 12), 1)
    End Function

    Public Function Uma(ByVal Index As Integer) As String
        Return MidB(DenBamei, Index * 101 - (86 + 12), 2)
    End Function

    Public Function Bamei(ByVal Index As Integer) As String
        Return MidB(DenBamei, Index * 101 - (84 + 12), 30).Trim
    End Function

    Public Function Age(ByVal Index As Integer) As String
        Return MidB(DenBamei, Index * 101 - (54 + 12), 6)
    End Function

    Public Function Juryo(ByVal Index As Integer) As String
        Return MidB(DenBamei, Index * 101 - (21 + 12), 4)
    End Function

    Public Function Kinryo(ByVal Index As Integer) As String
        Dim retString As String
        ' A two-character value is widened, a four-character value passes through, and any other
        ' length becomes four spaces.
        Select Case Len(Juryo(Index))
            Case 2
                retString = StrConv(Juryo(Index), vbWide)
            Case 4
                retString = Juryo(Index)
            Case Else
                retString = Space(4)
        End Select
        Return retString
    End Function

    Public Function Batai(ByVal Index As Integer) As String
        Return MidB(DenBamei, Index * 101 - (48 + 12), 3)        'BATAI
    End Function

    Public Function Zogen(ByVal Index As Integer) As String
            retText = StrConv(MidB(DenBamei, Index * 101 - (45 + 12), 4).Trim, vbNarrow)
        Dim ret As String
        If Len(retText) = 0 Then
            ret = "  "
        Else
            Dim retArray() As String
            Dim retWork As String
            ' Splitting on spaces and rejoining drops inner spaces, so "+ 4" becomes "+4" before
            ' the sign is read.
            retArray = retText.Split(" "c)
            retWork = ""
            For i = 0 To retArray.GetUpperBound(0)
                If retArray(i) <> " " Then
                    retWork = retWork + retArray(i)
                End If
            Next
            ' Signed values lose their sign: "-12" gives "12" and "+4" gives "4". "初" is kept, and
            ' any other text is returned as trimmed, not space-stripped.
            Select Case Left(retText, 1)
                Case "-"
                    ret = Math.Abs(intVal(retWork)).ToString
                Case "+"
                    ret = Math.Abs(intVal(retWork)).ToString
                Case "初"
                    ret = "初"
                Case Else
                    ret = retText
            End Select
        End If
        Return ret                                              '増減 4
    End Function

    Public Function PlsMns(ByVal Index As Integer) As String
            retText = StrConv(MidB(DenBamei, Index * 101 - (45 + 12), 4).Trim, vbNarrow)
        Dim ret As String
        ' Maps the change field to a code: blank is "0", "+" is "1", "-" is "2" and "初" is "7".
        If Len(retText) = 0 Then
            ret = "0"
        Else
            Select Case Left(retText, 1)
                Case "+"
                    ret = "1"
                Case "-"
                    ret = "2"
                Case "初"
                    ret = "7"
                Case Else
                    ' An unsigned value starting with a digit 1-9 counts as an increase ("1");
                    ' anything else, such as "0", gives "3".
                    Select Case Val(Left(retText, 1))
                        Case 1 To 9
                            ret = "1"
                        Case Else
                            ret = "3"
                    End Select
            End Select
        End If
        Return ret
    End Function

    Public Function ZogenPlsMns(ByVal Index As Integer) As String
            retText = StrConv(MidB(DenBamei, Index * 101 - (45 + 12), 4).Trim, vbNarrow)
        Dim ret As String
        If Len(retText) = 0 Then
            ret = ""
        ElseIf Left(retText, 1) = "-" Then
            ret = "-" & Zogen(Index)
        Else
            ret = Zogen(Index)
        End If
        Return ret
    End Function

    Public Function Kisi(ByVal Index As Integer) As String
        retText = MidB(DenBamei, Index * 101 - (41 + 12), 20)

        ' A leading △, ▲ or ☆ marker takes the first two MidB positions, so the name is read from
        ' position 3 for 18 positions.
        Select Case Left(retText, 1)
            Case "△"
                retText = MidB(retText, 3, 18)
            Case "▲"
                retText = MidB(retText, 3, 18)
            Case "☆"
                retText = MidB(retText, 3, 18)
            Case Else
                retText = MidB(retText, 1, 20)
        End Select
        Return retText.Trim()
    End Function

    Public Function Minarai(ByVal Index As Integer) As String
        retText = MidB(DenBamei, Index * 101 - (41 + 12), 20)

        Select Case Left(retText, 1)
            Case "△"
                retText = "△"
            Case "▲"
                retText = "▲"
            Case "☆"
                retText = "☆"
            Case Else
                retText = ""
        End Select
        Return retText.Trim()
    End Function

    Public Function MinaraiNo(ByVal Index As Integer) As String
        retText = MidB(DenBamei, Index * 101 - (41 + 12), 20)

        ' Marker codes are △=2, ▲=3 and ☆=4. Unmarked text gives "1" when Kisi contains a "." and
        ' "0" otherwise.
        Select Case Left(retText, 1)
            Case "△"
                i = 2
            Case "▲"
                i = 3
            Case "☆"
                i = 4
            Case Else
                ' Kisi overwrites retText here, which is safe only because retText is not read
                ' again in this method.
                i = InStr(Kisi(Index), ".")
                If i = 0 Then
                    i = 0
                Else
                    i = 1
                End If
        End Select

        Return i.ToString
    End Function

    Public Function Chok(ByVal Index As Integer) As String
        retText = MidB(DenBamei, Index * 101 - (17 + 12), 30)
        Return retText.Trim
    End Function

    Public Function PAT_DENMA(ByVal UmaData As String) As String
        Dim DataYear, DataKaiji, DataNichi, DataRace, DataHasou, _
            DataTurf, DataKyori, DataHondai, DataSara, DataJoken, DataKisu As String

        DataYear = Year()
        ' Val plus zero padding normalizes numbers, so a meeting value of " 3" becomes "03" and a
        ' distance of "1600" stays "1600".
        DataKaiji = Val(Kaiji()).ToString("00")
        DataNichi = Val(Nichi()).ToString("00")
        DataRace = Val(Race()).ToString("00")
        DataHasou = Hasou()
        ' The Turf, Hondai, Sara and Joken texts are widened and then passed to StrFont with
        ' target sizes 4, 28, 14 and 14.
        DataTurf = StrFont(StrConv(Turf, vbWide), 4)
        DataKyori = Val(Kyori()).ToString("0000")
        DataHondai = StrFont(StrConv(Hondai, vbWide), 28)
        DataSara = StrFont(StrConv(Sara, vbWide), 14)
        DataJoken = StrFont(StrConv(Joken, vbWide), 14)
        DataKisu = Val(Tosu()).ToString("00")

        ' The record order is year, meeting, day, race, start time, surface, distance, main title,
        ' sub title, conditions, runner count, the caller's horse data and a closing "z".
        Return DataYear & DataKaiji & DataNichi & DataRace & DataHasou & _
                DataTurf & DataKyori & DataHondai & DataSara & DataJoken & DataKisu & _
                UmaData & "z"
    End Function

    Public Function PAT_BATAI(ByVal UmaData As String) As String
        Dim DataYear, DataKaiji, DataNichi, DataRace, DataHasou, _
            DataKyori, DataHondai, DataSara, DataJoken, DataKisu As String

        DataYear = Year()
        DataKaiji = Val(Kaiji()).ToString("00")
        DataNichi = Val(Nichi()).ToString("00")
        DataRace = Val(Race()).ToString("00")
        DataHasou = Hasou()
        DataKyori = Val(Kyori()).ToString("0000")
        DataHondai = StrFont(StrConv(Hondai, vbWide), 28)
        DataSara = StrFont(StrConv(Sara, vbWide), 14)
        DataJoken = StrFont(StrConv(Joken, vbWide), 14)
        DataKisu = Val(Tosu()).ToString("00")

        ' Same layout as PAT_DENMA except that the surface field is left out.
        Return DataYear & DataKaiji & DataNichi & DataRace & DataHasou & _
                DataKyori & DataHondai & DataSara & DataJoken & DataKisu & _
                UmaData & "z"
    End Function
End Class
