' Loads one fixed-layout race record from a .wak odds file named by the caller's path stem, then
' exposes its fields through accessors that slice text at fixed positions. Pat_Odds or Pat_Time
' must run first. They fill the shared fields strData (the whole record), strOdds (its odds block)
' and t (the runner count), and every other accessor reads only those. Header accessors slice
' strData, and the indexed accessors slice per-horse and bracket-pair slots out of strOdds.
' Bracket helpers map horse numbers to one of eight brackets and to colors, and PAT_50_60 and
' PAT_95_98 reassemble the values into outgoing fixed-width lines. Option Compare Text makes
' string = and > use text comparison under the system locale instead of binary ordering.
Option Compare Text

Public Class pTan
    Private OdzFile As Boolean
    Private strData As String
    Private strOdds As String
    Private DenText As String
    Private DenBaba As String
    Private DenDate As String
    Private OdzDate As String
    Private OdzText As String
    ''' <summary>
    ''' Shared scratch result written by several functions; any function that returns it without
    ''' assigning it first hands back whatever the last caller left there.
    ''' </summary>
    Private retText As String

    Private i As Integer
    Private j As Integer
    Private k As Integer
    Private u As Integer
    ''' <summary>
    ''' Runner count parsed from Tosu by the loaders; it stays 0 when no file was found, which makes
    ''' WakOdds False and Wakjun return the horse number unchanged.
    ''' </summary>
    Private t As Integer
    Private kz As Integer
    ''' <summary>
    ''' Loads the last record in the file, resetting every shared field first so a missing file
    ''' leaves empty strings and OdzFile False.
    ''' </summary>
    Public Sub Pat_Odds(ByVal Yomi As String)

        Dim strLines() As String

        t = 0
        OdzFile = False
        strData = ""
        strOdds = ""

        ' OdzDate comes from characters 3–10 of the path stem, not from the record, and is set
        ' even when the file is missing.
        OdzDate = Mid(Yomi, 3, 8)
        If (System.IO.File.Exists(Yomi & ".wak")) Then
            Dim sr As New System.IO.StreamReader(Yomi & ".wak", System.Text.Encoding.Default)
            strData = sr.ReadToEnd()
            strLines = Split(strData, vbCrLf)
            kz = strLines.GetUpperBound(0)
            ' A file ending in CRLF splits into a final empty element; for "A\r\nB\r\n", kz is 2
            ' and strLines(2) is blank, so the record becomes "B". An empty file leaves kz at 0
            ' and strData empty.
            strData = strLines(kz)
            If kz > 0 Then
                If strData.Trim = "" Then
                    strData = strLines(kz - 1)
                End If
            End If
            sr.Close()
            OdzFile = True
            ' The odds block is the 740 positions from 173 on: 18 horse slots of 21 (378) followed
            ' by 36 bracket-pair slots of 10.
            strOdds = MidB(strData, 173, 740)
            t = intVal(Tosu())
        End If

    End Sub
    ''' <summary>
    ''' An empty Manual delegates to Pat_Odds; otherwise the record is chosen by its time stamp
    ''' against Manual.
    ''' </summary>
    Public Sub Pat_Time(ByVal Yomi As String, Manual As String)

        Dim wkOdds As String

        If (Manual = "") Then Pat_Odds(Yomi) : Exit Sub

        t = 0
        OdzFile = False
        strData = ""
        strOdds = ""

        OdzDate = Mid(Yomi, 3, 8)
        If (System.IO.File.Exists(Yomi & ".wak")) Then
            Dim sr As New System.IO.StreamReader(Yomi & ".wak", System.Text.Encoding.Default)
            Do While (sr.EndOfStream = False)
                wkOdds = sr.ReadLine()
                If wkOdds.Trim <> "" Then
                    strData = wkOdds
                    ' The stamp is yyyyMMddHHmm built from the record. With Manual "202401011500"
                    ' and records stamped 1458 then 1503, the loop stops holding the 1503 record.
                    ' If no stamp is greater, strData keeps the last non-blank line.
                    If Year() & Month() & Day() & GetOdds() > Manual Then
                        Exit Do
                    End If
                End If
            Loop
            sr.Close()
            OdzFile = True
            t = intVal(Tosu())
            strOdds = MidB(strData, 173, 740)
        End If

    End Sub
    Public Function FileExists() As Boolean
        FileExists = OdzFile
    End Function
    ''' <summary>
    ''' Bracket-pair odds count as present only with 9 or more runners, and with exactly 9 only when
    ''' neither horse 8 nor horse 9 shows the ﾄﾘｹｼ marker in its Tan field.
    ''' </summary>
    Public Function WakOdds() As Boolean
        WakOdds = True
        If t <= 8 Or (t = 9 And Tan(8).Trim = "ﾄﾘｹｼ") Or (t = 9 And Tan(9).Trim = "ﾄﾘｹｼ") Then WakOdds = False
    End Function
    ''' <summary>
    ''' Positions 1–24 of strData hold Baba (4), Race, Tosu, Kaiji, Nichi (2 each), Year (4), then
    ''' Month, Day, Hour and Minute (2 each).
    ''' </summary>
    Public Function Baba() As String
        Baba = MidB(strData, 1, 4)
    End Function
    Public Function Race() As String
        Race = MidB(strData, 5, 2)
    End Function
    Public Function Tosu() As String
        Tosu = MidB(strData, 7, 2)
    End Function
    Public Function Kaiji() As String
        Kaiji = MidB(strData, 9, 2)
    End Function
    Public Function Nichi() As String
        Nichi = MidB(strData, 11, 2)
    End Function
    Public Function Year() As String
        Year = MidB(strData, 13, 4)
    End Function
    Public Function Month() As String
        Month = MidB(strData, 17, 2)
    End Function
    Public Function Day() As String
        Day = MidB(strData, 19, 2)
    End Function
    Public Function Hour() As String
        Hour = MidB(strData, 21, 2)
    End Function
    Public Function Minute() As String
        Minute = MidB(strData, 23, 2)
    End Function
    ''' <summary>
    ''' HHMM time of the record; Pat_Time, Kakutei and both PAT builders rely on this four-character
    ''' form.
    ''' </summary>
    Public Function GetOdds() As String
        GetOdds = Hour() & Minute()
    End Function
    ''' <summary>
    ''' Returns "1" when the flag at position 25 is "1", or when the record time is exactly "1730"
    ''' and its date matches the first 開催情報 entry.
    ''' </summary>
    Public Function Kakutei() As String
        Kakutei = "0"
        If MidB(strData, 25, 1) = "1" Then
            Kakutei = "1"
        ElseIf GetOdds() = "1730" Then
            ' The KsSum check comes before reading KS(1), so an empty 開催情報 list leaves the result
            ' "0".
            If 開催情報.KsSum > 0 Then
                If 開催情報.KS(1).Date8 = Year() & Month() & Day() Then
                    Kakutei = "1"
                End If
            End If
        End If
    End Function
    Public Function Hondai() As String
        Hondai = MidB(strData, 26, 30).Trim
    End Function
    Public Function Sara() As String
        Sara = StrConv(MidB(strData, 56, 10).Trim, VbStrConv.Wide)
    End Function
    Public Function Kigo() As String
        Kigo = MidB(strData, 66, 16).Trim
    End Function
    ''' <summary>
    ''' The three graded forms are shortened to "G1", "G2" or "G3"; any other value is returned
    ''' trimmed as it stands.
    ''' </summary>
    Public Function Joken() As String
        Dim ss As String
        ss = Trim(MidB(strData, 82, 10))
        If ss = "G1 ｵｰﾌﾟﾝ" Then Joken = "G1" : Exit Function
        If ss = "G2 ｵｰﾌﾟﾝ" Then Joken = "G2" : Exit Function
        If ss = "G3 ｵｰﾌﾟﾝ" Then Joken = "G3" : Exit Function
        Joken = MidB(strData, 82, 10).Trim
    End Function
    Public Function Kyori() As String
        Kyori = MidB(strData, 92, 4).Trim
    End Function
    Public Function Turf() As String
        Turf = StrConv(MidB(strData, 96, 10).Trim, VbStrConv.Wide)
    End Function
    Public Function Tenki() As String
        Tenki = MidB(strData, 106, 8).Trim
    End Function
    Public Function Jotai() As String
        Jotai = MidB(strData, 114, 12).Trim
    End Function
    ''' <summary>
    ''' Five characters such as "15:40" or " 9:50"; positions 131–132 are read by no accessor.
    ''' </summary>
    Public Function Start() As String
        Start = MidB(strData, 126, 5)
    End Function
    Public Function HyoTan() As String
        HyoTan = MidB(strData, 133, 10)
    End Function
    Public Function HyoFuk() As String
        HyoFuk = MidB(strData, 143, 10)
    End Function
    Public Function HyoWak() As String
        HyoWak = MidB(strData, 153, 10)
    End Function
    Public Function Hyo() As String
        Hyo = MidB(strData, 163, 10)
    End Function
    ''' <summary>
    ''' Removes the colon from Start and pads to four digits: " 9:50" gives "950" and then "0950",
    ''' while "15:40" gives "1540". Any other length gives "0000", and a Start with no colon gives
    ''' "".
    ''' </summary>
    Public Function Hasou() As String
        retText = ""
        If InStr(Start(), ":") Then
            retText = Trim(Left(Start(), InStr(Start(), ":") - 1) & Right(Start(), Len(Start()) - InStr(Start(), ":")))
            Select Case Len(retText)
                Case 3
                retText = "0" & retText
                Return retText
                Case 4
                retText = retText
                Return retText
            End Select
            retText = "0000"
        End If
        Hasou = retText
    End Function
    ''' <summary>
    ''' If the record date fails to parse, dt keeps the default DateTime value, and the day name of
    ''' that value is returned. "ddd" follows the current culture.
    ''' </summary>
    Public Function Week() As String
        Dim dt As DateTime
        retText = Year() & "/" & Month() & "/" & Day()
        If (DateTime.TryParse(retText, dt)) Then
            dt = DateTime.Parse(retText)
        End If
        Week = dt.ToString("ddd")
    End Function
    Public Function GetDate() As String
        GetDate = Year() & "/" & Month() & "/" & Day()
    End Function
    Public Function GetDate8() As String
        GetDate8 = Year() & Month() & Day()
    End Function
    ''' <summary>
    ''' Date8 is the date taken from the file name, while GetDate8 is the date inside the record;
    ''' PAT_50_60 writes both.
    ''' </summary>
    Public Function Date8() As String
        Date8 = OdzDate
    End Function
    Public Function Label() As String
        If Hondai() = "" Then
            Label = Sara() & " " & Kigo()
        Else
            Label = Hondai()
        End If
    End Function
    ''' <summary>
    ''' Non-empty only for the three grades Joken produces; every other condition returns "".
    ''' </summary>
    Public Function Grade() As String
        retText = ""
        Dim ss As String
        ss = Joken()
        If ss = "G1" Then retText = "G1" : Return retText
        If ss = "G2" Then retText = "G2" : Return retText
        If ss = "G3" Then retText = "G3" : Return retText
        Grade = retText
    End Function
    ''' <summary>
    ''' A confirmed record shows "確定" even when no file was loaded. Otherwise the result is "HH:MM"
    ''' only after a successful load.
    ''' </summary>
    Public Function OddsTime() As String
        retText = ""
        Select Case Kakutei()
            Case "1"
            retText = "確定"
            Case Else
                If OdzFile = True Then
                    retText = Hour() & ":" & Minute()
                End If
        End Select
        OddsTime = retText
    End Function
    ''' <summary>
    ''' Each horse occupies 21 positions of strOdds starting at 21*Index-20. For Index 2 that is
    ''' uWak at 22, Uma at 23–24, Tan at 25–30, FukL at 31–36 and FukH at 37–42.
    ''' </summary>
    Public Function uWak(Index As Integer) As String
        uWak = MidB(strOdds, 21 * Index - 20, 1)
    End Function
    Public Function Uma(Index As Integer) As String
        Uma = MidB(strOdds, 21 * Index - 19, 2)
    End Function
    Public Function Tan(Index As Integer) As String
        Tan = MidB(strOdds, 21 * Index - 17, 6)
    End Function
    Public Function FukL(Index As Integer) As String
        FukL = MidB(strOdds, 21 * Index - 11, 6)
    End Function
    Public Function FukH(Index As Integer) As String
        FukH = MidB(strOdds, 21 * Index - 5, 6)
    End Function
    ''' <summary>
    ''' Not binds tighter than And, so the test accepts only u1 and u2 from 1 to 8; Wak clears
    ''' retText first, so an out-of-range pair returns "".
    ''' </summary>
    Public Function Wak(u1 As Integer, u2 As Integer) As String
        retText = ""
        Dim Index As Integer = Wods(u1, u2)
        If Not u1 <= 0 And u1 <= 8 And u2 > 0 And u2 <= 8 Then
            ' Bracket pair slots are 10 characters wide and start after offset 378. For slot 1
            ' this field is at 380, the Wak1 field at 382 and the Wak2 field at 383.
            retText = MidB(strOdds, 10 * Index - 8 + 378, 1)
        End If
        Wak = retText
    End Function
    Public Function Wak1(u1 As Integer, u2 As Integer) As String
        Dim Index As Integer = Wods(u1, u2)
        If Not u1 <= 0 And u1 <= 8 And u2 > 0 And u2 <= 8 Then
            retText = MidB(strOdds, 10 * Index - 6 + 378, 1)
        End If
        Wak1 = retText
    End Function
    Public Function Wak2(u1 As Integer, u2 As Integer) As String
        Dim Index As Integer = Wods(u1, u2)
        If Not u1 <= 0 And u1 <= 8 And u2 > 0 And u2 <= 8 Then
            retText = MidB(strOdds, 10 * Index - 5 + 378, 6)
        End If
        Wak2 = retText
    End Function
    ''' <summary>
    ''' Same offsets as Wak, Wak1 and Wak2, but indexed by slot number 1–36 directly, with no range
    ''' check.
    ''' </summary>
    Public Function zWak(Index As Integer) As String
        zWak = MidB(strOdds, 10 * Index - 8 + 378, 1)
    End Function
    Public Function zWak1(Index As Integer) As String
        zWak1 = MidB(strOdds, 10 * Index - 6 + 378, 1)
    End Function
    Public Function zWak2(Index As Integer) As String
        zWak2 = MidB(strOdds, 10 * Index - 5 + 378, 6)
    End Function
    Public Function RankTan(Index As Integer) As String
        RankTan = retText
    End Function
    Public Function RankFukL(Index As Integer) As String
        RankFukL = retText
    End Function
    Public Function RankFukH(Index As Integer) As String
        RankFukH = retText
    End Function
    Public Function RankWak(Index As Integer) As String
        RankWak = retText
    End Function
    Public Function RankWakMX(Index As Integer) As String
        RankWakMX = retText
    End Function
    Public Function SrtTan(Index As Integer) As String
        SrtTan = retText
    End Function
    Public Function SrtTanUma(Index As Integer) As String
        SrtTanUma = retText
    End Function
    Public Function SrtTanWak(Index As Integer) As String
        SrtTanWak = retText
    End Function
    Public Function SrtFukL(Index As Integer) As String
        SrtFukL = retText
    End Function
    Public Function SrtFukLUma(Index As Integer) As String
        SrtFukLUma = retText
    End Function
    Public Function SrtFukLWak(Index As Integer) As String
        SrtFukLWak = retText
    End Function
    Public Function SrtFukH(Index As Integer) As String
        SrtFukH = retText
    End Function
    Public Function SrtFukHUma(Index As Integer) As String
        SrtFukHUma = retText
    End Function
    Public Function SrtFukHWak(Index As Integer) As String
        SrtFukHWak = retText
    End Function
    Public Function SrtTanSisu(Index As Integer) As String
        SrtTanSisu = retText
    End Function
    Public Function SrtFukLSisu(Index As Integer) As String
        SrtFukLSisu = retText
    End Function
    Public Function SrtFukHSisu(Index As Integer) As String
        SrtFukHSisu = retText
    End Function
    Public Function SrtOdds(Index As Integer) As String
        SrtOdds = retText
    End Function
    Public Function SrtWak1(Index As Integer) As Integer
        SrtWak1 = 0
    End Function
    Public Function SrtWak2(Index As Integer) As Integer
        SrtWak2 = 0
    End Function
    ''' <summary>
    ''' Numbers unordered bracket pairs 1–36 in the order (1,1)…(1,8), (2,2)…(8,8), using the
    ''' smaller bracket as the row. Wods(1,3) and Wods(3,1) both give 8-0-7+2 = 3, and (2,2) gives
    ''' 16-1-6+0 = 9. a(a-1) is always even, so the division is exact.
    ''' </summary>
    Private Function Wods(Uma1 As Integer, Uma2 As Integer) As Integer
        If Uma2 < Uma1 Then
            Wods = 8 * Uma2 - Uma2 * (Uma2 - 1) / 2 - (8 - Uma2) + System.Math.Abs(Uma1 - Uma2)
        Else
            Wods = 8 * Uma1 - Uma1 * (Uma1 - 1) / 2 - (8 - Uma1) + System.Math.Abs(Uma1 - Uma2)
        End If
    End Function
    ''' <summary>
    ''' With t up to 8 each horse is its own bracket. Otherwise the first 8-(t Mod 8) brackets take
    ''' j horses and the rest take j+1. For t=10, j=1: horses 1–6 map to brackets 1–6, horses 7–8 to
    ''' bracket 7 (8-Int(3/2)) and horses 9–10 to bracket 8.
    ''' </summary>
    Public Function Wakjun(No1 As Integer) As Integer
        Dim Tosu0 As Integer = 8, j As Integer
        If t <= Tosu0 Then
            Wakjun = No1
            Exit Function
        End If
        j = Int(t / Tosu0)
        If No1 <= (Tosu0 - (t Mod Tosu0)) * j Then
            Wakjun = Int((No1 - 1) / j) + 1
            Exit Function
        End If
        Wakjun = Tosu0 - Int((t - No1) / (j + 1))
    End Function
    ''' <summary>
    ''' Indexes the palette by Wakjun, so its result must be 0–8 or the array access throws.
    ''' FromWin32 reads the hex values in Win32 order, with blue in the high byte.
    ''' </summary>
    Public Function WakColor(No1 As Integer) As System.Drawing.Color

        Dim rc(8) As System.Drawing.Color

        rc(1) = System.Drawing.Color.White
        rc(2) = System.Drawing.ColorTranslator.FromWin32(&H404040)
        rc(3) = System.Drawing.Color.Red
        rc(4) = System.Drawing.Color.Blue
        rc(5) = System.Drawing.Color.Yellow
        rc(6) = System.Drawing.Color.Green
        rc(7) = System.Drawing.ColorTranslator.FromWin32(&H80FF)
        rc(8) = System.Drawing.ColorTranslator.FromWin32(&HC0C0FF)
        rc(0) = System.Drawing.ColorTranslator.FromWin32(&HC0C0FF)
        WakColor = rc(Wakjun(No1))

    End Function
    ''' <summary>
    ''' Takes a bracket number directly instead of a horse number. Entry 8 here differs from entry 8
    ''' in WakColor.
    ''' </summary>
    Public Function WkRenColor(WakBanColor As Integer) As System.Drawing.Color

        Dim rc(8) As System.Drawing.Color

        rc(1) = System.Drawing.Color.White
        rc(2) = System.Drawing.ColorTranslator.FromWin32(&H404040)
        rc(3) = System.Drawing.Color.Red
        rc(4) = System.Drawing.Color.Blue
        rc(5) = System.Drawing.Color.Yellow
        rc(6) = System.Drawing.Color.Green
        rc(7) = System.Drawing.ColorTranslator.FromWin32(&H80FF)
        rc(8) = System.Drawing.ColorTranslator.FromWin32(&HFF80FF)
        rc(0) = System.Drawing.ColorTranslator.FromWin32(&HC0C0FF)
        WkRenColor = rc(WakBanColor)

    End Function
    ''' <summary>
    ''' Brackets 2, 3 and 4 get white text and every other bracket gets black, matching WkRenfont
    ''' for bracket numbers.
    ''' </summary>
    Public Function Wkcfont(No1 As Integer) As System.Drawing.Color
        Select Case Wakjun(No1)
            Case 2, 3, 4
                Wkcfont = System.Drawing.Color.White
            Case Else : Wkcfont = System.Drawing.Color.Black
        End Select
    End Function
    Public Function WkRenfont(WakBanColor As Integer) As System.Drawing.Color
        Select Case WakBanColor
            Case 2, 3, 4
                WkRenfont = System.Drawing.Color.White
            Case Else : WkRenfont = System.Drawing.Color.Black
        End Select
    End Function
    Public Function GetDate_PAT() As String
        GetDate_PAT = Year() & "/" & Month() & "/" & Day()
    End Function
    ''' <summary>
    ''' Builds one fixed-width line in this order: file date twice, "00", record date, "00", Baba at
    ''' width 4, then the year. Kaiji, Nichi and Race follow as two digits, where Val turns
    ''' non-numeric text into 0 and so "00". Then come "0 ", the HHMM time, widened title fields at
    ''' widths 28, 14 and 50, and a two-digit runner count. The caller's UmaData, three vote totals
    ''' at width 11 and a closing "z" end the line.
    ''' </summary>
    Public Function PAT_50_60(UmaData As String) As String

        PAT_50_60 = Date8() & Date8() & "00" & GetDate8() & "00" &
            StrFont(Baba(), 4) & Year() &
            (Val(Kaiji())).ToString("00") & (Val(Nichi())).ToString("00") &
            (Val(Race())).ToString("00") & "0 " & GetOdds() &
            StrFont(StrConv(Hondai(), VbStrConv.Wide), 28) &
            StrFont(StrConv(Sara(), VbStrConv.Wide), 14) &
            StrFont(StrConv(Joken() & Kigo(), VbStrConv.Wide), 50) &
            ((Val(Tosu())).ToString("00")) & UmaData &
            StrNumber(GetNumber(HyoTan()), 11) &
            StrNumber(GetNumber(HyoFuk()), 11) &
            StrNumber(GetNumber(HyoWak()), 11) & "z"

    End Function
    ''' <summary>
    ''' Same layout as PAT_50_60 up to UmaData, but without the three vote totals before the closing
    ''' "z".
    ''' </summary>
    Public Function PAT_95_98(UmaData As String) As String

        PAT_95_98 = Date8() & Date8() & "00" & GetDate8() & "00" &
            StrFont(Baba(), 4) & Year() &
            (Val(Kaiji())).ToString("00") & (Val(Nichi())).ToString("00") &
            (Val(Race())).ToString("00") & "0 " & GetOdds() &
            StrFont(StrConv(Hondai(), VbStrConv.Wide), 28) &
            StrFont(StrConv(Sara(), VbStrConv.Wide), 14) &
            StrFont(StrConv(Joken() & Kigo(), VbStrConv.Wide), 50) &
            ((Val(Tosu())).ToString("00")) & UmaData & "z"

    End Function
End Class
