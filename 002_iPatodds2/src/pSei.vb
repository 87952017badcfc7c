' Reads one fixed-width record from a ".sei2" file and exposes its race header, finishing order
' and payout entries as string accessors. Pat_Sei must run first: it keeps only the file's first
' CRLF-separated line, cuts it into header, date, race-text, result and per-bet-type slices, and
' stores them in fields that every accessor reads. Indexed accessors take a 1-based Index and find
' their slot from a fixed record width inside one slice. PAT_50_60, PAT_95 and PAT_98 reassemble
' header values around caller-supplied horse data into one output line. Option Compare Text makes
' string comparisons here, such as Joken's Select Case, case-insensitive.
Option Compare Text
Option Explicit On
Public Class pSei
    ''' <summary>
    ''' Set only by Pat_Sei: True after a successful read, False after a reset or a missing file.
    ''' </summary>
    Private SeiFile As Boolean
    Dim strData As String
    Dim strOdds As String

    Dim DenText As String
    Dim DenBaba As String
    Dim DenDate As String

    Dim SeiText As String
    Dim PayText As String

    Dim strSei As String
    Dim strTan As String
    Dim strFuk As String
    Dim strWak As String
    Dim strUma As String
    Dim strWide As String
    Dim strWakTan As String
    Dim strUmaTan As String
    Dim strSanFuk As String
    Dim strSanTan As String
    Dim strHenkan As String

    ''' <summary>
    ''' Scratch fields shared by the pair and trio accessors, overwritten on every call, so a
    ''' returned value must be used before the next call.
    ''' </summary>
    Dim retUma1, retUma2, retUma3, retText As String
    Dim i, j, k, u, t, kz As Integer

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Yomi is the path without extension; ".sei2" is appended. When the file is absent, nothing is
    ''' loaded, FileExists is False and every slice below stays empty.
    ''' </summary>
    Public Sub Pat_Sei(ByVal Yomi As String)
        ' Every slice is cleared first, so a missing file after an earlier successful load leaves
        ' no stale data behind.
        strData = ""
        SeiFile = False
        DenBaba = "" : DenDate = "" : DenText = "" : strSei = ""
        strTan = "" : strFuk = "" : strWak = "" : strUma = "" : strUmaTan = ""
        strWide = "" : strSanFuk = "" : strSanTan = "" : strHenkan = ""
        If System.IO.File.Exists(Yomi & ".sei2") Then
            Dim sr As New System.IO.StreamReader(Yomi & ".sei2", System.Text.Encoding.Default)
            strData = sr.ReadToEnd()

            Dim saToujitsu() As String
            saToujitsu = Split(strData, vbCrLf, -1, CompareMethod.Text)
            ' Split returns a zero-based array, so kz picks the first line; any later lines in the
            ' file are ignored.
            kz = saToujitsu.GetLowerBound(0)
            strData = saToujitsu(kz)

            sr.Close()
            SeiFile = True
            t = intVal(Tosu())

            ' Header layout: DenBaba spans positions 1-12, DenDate 13-24 and DenText 25-131, with
            ' the result block starting right after at 132.
            DenBaba = MidB(strData, 1, 12)
            DenDate = MidB(strData, 13, 12)
            DenText = MidB(strData, 25, 107)

            ' Each block starts where the previous one ends: 132+900=1032, 1032+39=1071, and so on
            ' up to strHenkan, which ends at 1823.
            strSei = MidB(strData, 132, 900)  '50/頭 * 18頭
            ' Win and place use 13-wide records, so 39 holds 3 entries and 65 holds 5.
            strTan = MidB(strData, 1032, 39)  '13バイト
            strFuk = MidB(strData, 1071, 65)  '13バイト
            ' The 15-wide blocks hold 3 frame-pair, 3 pair, 6 ordered-pair, 9 wide and 9 Henkan
            ' records.
            strWak = MidB(strData, 1136, 45)  '15バイト
            strUma = MidB(strData, 1181, 45)  '15バイト
            strUmaTan = MidB(strData, 1226, 90)  '15バイト
            strWide = MidB(strData, 1316, 135)  '15バイト
            ' The 17-wide blocks hold 5 entries here and 9 in strSanTan.
            strSanFuk = MidB(strData, 1451, 85)  '17バイト
            strSanTan = MidB(strData, 1536, 153)  '17バイト
            strHenkan = MidB(strData, 1689, 135)  '15バイト
        End If
    End Sub

    ''' <summary>
    ''' Reflects only the most recent Pat_Sei call.
    ''' </summary>
    Public Function FileExists() As Boolean
        FileExists = SeiFile
    End Function

    Public Function Baba() As String
        Baba = MidB(DenBaba, 1, 4)
    End Function

    Public Function Race() As String
        Race = MidB(DenBaba, 5, 2)
    End Function

    Public Function Tosu() As String
        Tosu = MidB(DenBaba, 7, 2)
    End Function

    Public Function Kaiji() As String
        Kaiji = MidB(DenBaba, 9, 2)
    End Function

    Public Function Nichi() As String
        Nichi = MidB(DenBaba, 11, 2)
    End Function

    Public Function Year() As String
        Year = MidB(DenDate, 1, 4)
    End Function

    Public Function Month() As String
        Month = MidB(DenDate, 5, 2)
    End Function

    Public Function Day() As String
        Day = MidB(DenDate, 7, 2)
    End Function
    Public Function Hour() As String
        Hour = MidB(DenDate, 9, 2)
    End Function
    Public Function Minute() As String
        Minute = MidB(DenDate, 11, 2)
    End Function

    Public Function GetOdds() As String
        ' Hour and minute joined, e.g. "14" and "30" give "1430".
        GetOdds = Hour() & Minute()
    End Function

    Public Function Hondai() As String
        Hondai = MidB(DenText, 2, 30).Trim
    End Function

    Public Function Sara() As String
        ' vbWide turns half-width characters into their full-width forms before returning.
        Sara = StrConv(MidB(DenText, 32, 10).Trim, vbWide)
    End Function

    Public Function Kigo() As String
        Kigo = MidB(DenText, 42, 16).Trim
    End Function

    Public Function Joken() As String
        ' Graded open races are shortened to the grade alone, e.g. "G2 ｵｰﾌﾟﾝ" returns "G2"; any
        ' other value is returned trimmed.
        Select Case Trim(MidB(DenText, 58, 10))
            Case "G1 ｵｰﾌﾟﾝ"
                Joken = "G1"
            Case "G2 ｵｰﾌﾟﾝ"
                Joken = "G2"
            Case "G3 ｵｰﾌﾟﾝ"
                Joken = "G3"
            Case Else
                Joken = MidB(DenText, 58, 10).Trim
        End Select
    End Function

    Public Function Kyori() As String
        Kyori = MidB(DenText, 68, 4).Trim
    End Function

    Public Function Turf() As String
        Turf = StrConv(MidB(DenText, 72, 10).Trim, vbWide)
    End Function

    Public Function Tenki() As String
        Tenki = MidB(DenText, 82, 8).Trim
    End Function

    Public Function Jotai() As String
        Jotai = MidB(DenText, 90, 12).Trim
    End Function

    Public Function Start() As String
        ' Returned untrimmed, unlike most header fields.
        Start = MidB(DenText, 102, 5)
    End Function

    Public Function Kakutei() As String
        ' The last position of the 107-wide DenText slice.
        Kakutei = MidB(DenText, 107, 1)
    End Function

    Public Function Chakujun(ByVal Index As Integer) As String
        ' Each horse has a 50-wide record; for Index 1 the finish is at 3-4, frame 5-6, horse 7-8,
        ' name 9-38 and margin 39-50, and Index 2 starts 50 later at 53.
        Chakujun = MidB(strSei, Index * 50 - 47, 2)
    End Function

    Public Function WakNo(ByVal Index As Integer) As String
        WakNo = MidB(strSei, Index * 50 - 45, 2)
    End Function

    Public Function UmaNo(ByVal Index As Integer) As String
        UmaNo = MidB(strSei, Index * 50 - 43, 2)
    End Function

    Public Function Bamei(ByVal Index As Integer) As String
        Bamei = MidB(strSei, Index * 50 - 41, 30)
    End Function

    Public Function Chakusa(ByVal Index As Integer) As String
        Chakusa = MidB(strSei, Index * 50 - 11, 12)
    End Function

    Public Function Tan(ByVal Index As Integer) As String
        ' Each 13-wide record skips its first position, then holds a 2-wide number and a 10-wide
        ' payout; Index 1 reads 2-3 and 4-13, Index 2 reads 15-16 and 17-26.
        Tan = MidB(strTan, Index * 13 - 11, 2)
    End Function

    Public Function TanPay(ByVal Index As Integer) As String
        TanPay = MidB(strTan, Index * 13 - 9, 10)
    End Function

    Public Function Fuk(ByVal Index As Integer) As String
        Fuk = MidB(strFuk, Index * 13 - 11, 2)
    End Function

    Public Function FukPay(ByVal Index As Integer) As String
        FukPay = MidB(strFuk, Index * 13 - 9, 10)
    End Function

    Public Function Wak(ByVal Index As Integer) As String
        retText = ""
        ' 15-wide record: numbers at 2-3 and 4-5, payout at 6-15; Index 2 reads 17, 19 and 21. A
        ' blank first number means an unused slot, and "" is returned.
        retUma1 = MidB(strWak, Index * 15 - 13, 2)
        If retUma1.Trim <> "" Then
            retText = retUma1.Trim & "-" & MidB(strWak, Index * 15 - 11, 2).Trim
        End If
        Wak = retText
    End Function

    Public Function WakPay(ByVal Index As Integer) As String
        WakPay = MidB(strWak, Index * 15 - 9, 10)
    End Function

    Public Function Uma(ByVal Index As Integer) As String
        retText = ""
        retUma1 = MidB(strUma, Index * 15 - 13, 2)
        If retUma1.Trim <> "" Then
            retText = retUma1.Trim & "-" & MidB(strUma, Index * 15 - 11, 2).Trim
        End If
        Uma = retText
    End Function

    Public Function UmaPay(ByVal Index As Integer) As String
        UmaPay = MidB(strUma, Index * 15 - 9, 10)
    End Function

    Public Function Tan2(ByVal Index As Integer) As String
        retText = ""
        retUma1 = MidB(strUmaTan, Index * 15 - 13, 2)
        If retUma1.Trim <> "" Then
            ' Unlike Wak and Uma, the two slices are joined untrimmed, so any padding inside them
            ' stays in the result.
            retText = retUma1 & "-" & MidB(strUmaTan, Index * 15 - 11, 2)
        End If
        Tan2 = retText
    End Function

    Public Function Tan2Pay(ByVal Index As Integer) As String
        Tan2Pay = MidB(strUmaTan, Index * 15 - 9, 10)
    End Function

    Public Function Wide(ByVal Index As Integer) As String
        retText = ""
        retUma1 = MidB(strWide, Index * 15 - 13, 2)
        If retUma1.Trim <> "" Then
            retText = retUma1 & "-" & MidB(strWide, Index * 15 - 11, 2)
        End If
        Wide = retText
    End Function

    Public Function WidePay(ByVal Index As Integer) As String
        WidePay = MidB(strWide, Index * 15 - 9, 10)
    End Function

    Public Function Fuk3(ByVal Index As Integer) As String
        retText = ""
        retUma1 = MidB(strSanFuk, Index * 17 - 15, 2)
        If retUma1.Trim <> "" Then
            ' 17-wide record: three 2-wide numbers at 2, 4 and 6, payout at 8-17; Index 1 of
            ' Fuk3Pay therefore reads 8-17.
            retText = retUma1 & "-" & MidB(strSanFuk, Index * 17 - 13, 2) & "-" & MidB(strSanFuk, Index * 17 - 11, 2)
        End If
        Fuk3 = retText
    End Function

    Public Function Fuk3Pay(ByVal Index As Integer) As String
        Fuk3Pay = MidB(strSanFuk, Index * 17 - 9, 10)
    End Function

    Public Function Tan3(ByVal Index As Integer) As String
        retText = ""
        retUma1 = MidB(strSanTan, Index * 17 - 15, 2)
        If retUma1.Trim <> "" Then
            retText = retUma1 & "-" & MidB(strSanTan, Index * 17 - 13, 2) & "-" & MidB(strSanTan, Index * 17 - 11, 2)
        End If
        Tan3 = retText
    End Function

    Public Function Tan3Pay(ByVal Index As Integer) As String
        Tan3Pay = MidB(strSanTan, Index * 17 - 9, 10)
    End Function

    Public Function UmaTan(ByVal Index As Integer) As String
        retText = ""
        retUma1 = MidB(strUmaTan, Index * 15 - 13, 2)
        If retUma1.Trim <> "" Then
            ' Reads the same slots as Tan2 but joins with ">" to show finishing order.
            retText = retUma1 & ">" & MidB(strUmaTan, Index * 15 - 11, 2)
        End If
        UmaTan = retText
    End Function

    Public Function SanTan(ByVal Index As Integer) As String
        retText = ""
        retUma1 = MidB(strSanTan, Index * 17 - 15, 2)
        If retUma1.Trim <> "" Then
            retText = retUma1 & ">" & MidB(strSanTan, Index * 17 - 13, 2) & ">" & MidB(strSanTan, Index * 17 - 11, 2)
        End If
        SanTan = retText
    End Function

    Public Function Henkan(ByVal Index As Integer) As String
        ' Returns the whole 15-wide record, first position included, with no splitting.
        Henkan = MidB(strHenkan, Index * 15 - 14, 15)
    End Function

    ''' <summary>
    ''' Equals Year, Month and Day joined, since DenDate stores them at 1-8.
    ''' </summary>
    Public Function Date8() As String
        Date8 = MidB(DenDate, 1, 8)
    End Function

    Public Function PAT_50_60(ByVal UmaData As String) As String
        ' Val makes counters two digits, e.g. Kaiji " 3" gives 3 and then "03"; non-numeric text
        ' gives "00". Text fields are widened to full width and passed through StrFont with a
        ' fixed width, then UmaData, 19 spaces and a closing "z" follow.
        PAT_50_60 = Date8() & StrFont(Baba, 4) & Year() & Val(Kaiji).ToString("00") & Val(Nichi).ToString("00") & Val(Race).ToString("00") & StrFont(Tenki, 4) & StrFont(Jotai, 8) & StrFont(StrConv(Hondai, vbWide), 28) & StrFont(StrConv(Sara, vbWide), 14) & StrFont(StrConv(Joken, vbWide), 14) & UmaData & Space(19) & "z"
    End Function

    Public Function PAT_98(ByVal UmaData As String) As String
        ' Same layout as PAT_50_60 except for 78 trailing spaces before "z".
        PAT_98 = Date8() & StrFont(Baba, 4) & Year() & Val(Kaiji).ToString("00") & Val(Nichi).ToString("00") & Val(Race).ToString("00") & StrFont(Tenki, 4) & StrFont(Jotai, 8) & StrFont(StrConv(Hondai, vbWide), 28) & StrFont(StrConv(Sara, vbWide), 14) & StrFont(StrConv(Joken, vbWide), 14) & UmaData & Space(78) & "z"
    End Function

    Public Function PAT_95(ByVal UmaData As String) As String
        ' Same layout again, with 23 trailing spaces before "z".
        PAT_95 = Date8() & StrFont(Baba, 4) & Year() & Val(Kaiji).ToString("00") & Val(Nichi).ToString("00") & Val(Race).ToString("00") & StrFont(Tenki, 4) & StrFont(Jotai, 8) & StrFont(StrConv(Hondai, vbWide), 28) & StrFont(StrConv(Sara, vbWide), 14) & StrFont(StrConv(Joken, vbWide), 14) & UmaData & Space(23) & "z"
    End Function

End Class
