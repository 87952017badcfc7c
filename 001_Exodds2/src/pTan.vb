Imports System.IO
Public Class pTan
    ''' <summary>
    ''' OdzFile becomes True only after Pat_Odds or Pat_Time has read an existing file. While it is
    ''' False, OddsTimeSeries returns an empty time, and OddsTime does too unless the record is
    ''' marked final.
    ''' </summary>
    Private OdzFile As Boolean
    ''' <summary>
    ''' strData holds the single record line that every header accessor slices. strOdds is the
    ''' 740-character span of that line starting at position 173: per-horse blocks come first, then
    ''' bracket-pair blocks.
    ''' </summary>
    Private strData As String
    Private strOdds As String
    Private DenText As String
    Private DenBaba As String
    Private DenDate As String
    Private OdzDate As String
    Private OdzText As String
    ''' <summary>
    ''' retText is a shared scratch result. Hasou, Week, Grade, OddsTime, OddsTimeSeries and Wak
    ''' overwrite it on each call, so its value only lasts until the next such call.
    ''' </summary>
    Private retText As String
    Private i As Integer
    Private j As Integer
    Private k As Integer
    Private u As Integer
    ''' <summary>
    ''' t is the runner count parsed from Tosu when a file loads. WakOdds and Wakjun depend on it,
    ''' so a file must be loaded before they are called.
    ''' </summary>
    Private t As Integer
    Private kz As Integer

    Public Sub Pat_Odds(ByVal Yomi As String)
        ' All state is reset first, so a missing file leaves empty fields, t = 0 and FileExists
        ' False.
        t = 0
        OdzFile = False
        strData = ""
        strOdds = ""
        ' OdzDate takes characters 3 to 10 of the path string itself, not of the file contents.
        ' Date8 and the PAT_ builders emit it unchanged.
        OdzDate = Mid(Yomi, 3, 8)
        If File.Exists(Yomi) Then
            Dim sr As New StreamReader(Yomi, System.Text.Encoding.Default)
            strData = sr.ReadToEnd()
            ' Splitting on CRLF yields an empty last element when the file ends with a line break,
            ' so the code steps back to the line before it. A one-line file with no break gives kz
            ' = 0, and that line is used as is.
            Dim strDataAll() As String = Split(strData, Microsoft.VisualBasic.ControlChars.CrLf)
            kz = strDataAll.GetUpperBound(0)
            strData = strDataAll(kz)
            If kz > 0 Then
                If strData.Trim = "" Then
                    strData = strDataAll(kz - 1)
                End If
            End If
            sr.Close()
            OdzFile = True
            ' The odds span is cut after Tosu is readable from the same line. The span covers up
            ' to 18 horse blocks of 21 (378) plus 36 pair blocks of 10 (360), 738 of its 740
            ' characters.
            strOdds = 受渡.MidB(strData, 173, 740)
            t = 受渡.intVal(Tosu())
        End If
    End Sub

    Public Sub Pat_Time(ByVal Yomi As String, ByVal Manual As String)
        ' An empty Manual means the latest record is wanted, which is exactly what Pat_Odds picks.
        If Manual = "" Then
            Pat_Odds(Yomi)
        Else
            t = 0
            OdzFile = False
            strData = ""
            strOdds = ""
            OdzDate = Mid(Yomi, 3, 8)
            If File.Exists(Yomi) Then
                Dim sr As New StreamReader(Yomi, System.Text.Encoding.Default)
                While sr.EndOfStream = False
                    Dim p() As String
                    ' ReadLine already drops the line end, so p normally has one element, and p(0)
                    ' is the whole line.
                    p = Split(sr.ReadLine(), Microsoft.VisualBasic.ControlChars.CrLf)
                    If p(0).Trim = "" Then Continue While
                    strData = p(0)
                    ' The key is year, month, day, hour and minute, 12 characters compared as a
                    ' string with Manual. The loop stops at the first line whose key sorts after
                    ' Manual and keeps that line. If no line does, the last non-blank line
                    ' remains.
                    If Year() & Month() & Day() & GetOdds() > Manual Then
                        Exit While
                    End If
                End While
                sr.Close()
                OdzFile = True
                t = 受渡.intVal(Tosu())
                strOdds = 受渡.MidB(strData, 173, 740)
            End If
        End If
    End Sub

    Public Function FileExists() As Boolean
        Return OdzFile
    End Function

    Public Function WakOdds() As Boolean
        WakOdds = True
        ' Bracket odds are reported as unavailable for 8 or fewer runners. With exactly 9 runners,
        ' they are also unavailable when horse 8 or horse 9 has "ﾄﾘｹｼ" in its win field.
        If t <= 8 Or (t = 9 And Tan(8).Trim = "ﾄﾘｹｼ") Or (t = 9 And Tan(9).Trim = "ﾄﾘｹｼ") Then
            WakOdds = False
        End If
    End Function

    Public Function Baba() As String
        Return 受渡.MidB(strData, 1, 4)
    End Function

    Public Function Race() As String
        Return 受渡.MidB(strData, 5, 2)
    End Function

    Public Function Tosu() As String
        Return 受渡.MidB(strData, 7, 2)
    End Function

    Public Function Kaiji() As String
        Return 受渡.MidB(strData, 9, 2)
    End Function

    Public Function Nichi() As String
        Return 受渡.MidB(strData, 11, 2)
    End Function

    Public Function Year() As String
        Return 受渡.MidB(strData, 13, 4)
    End Function

    Public Function Month() As String
        Return 受渡.MidB(strData, 17, 2)
    End Function

    Public Function Day() As String
        Return 受渡.MidB(strData, 19, 2)
    End Function

    Public Function Hour() As String
        Return 受渡.MidB(strData, 21, 2)
    End Function

    Public Function Minute() As String
        Return 受渡.MidB(strData, 23, 2)
    End Function

    Public Function GetOdds() As String
        Return Hour() & Minute()
    End Function

    Public Function Kakutei() As String
        Kakutei = "0"
        ' Only the character "1" at position 25 counts as final. Any other character, including a
        ' blank, yields "0".
        If 受渡.MidB(strData, 25, 1) = "1" Then
            Kakutei = "1"
        End If
    End Function

    Public Function Hondai() As String
        Return 受渡.MidB(strData, 26, 30).Trim
    End Function

    Public Function Sara() As String
        Return StrConv(受渡.MidB(strData, 56, 10).Trim, VbStrConv.Wide)
    End Function

    Public Function Kigo() As String
        Return 受渡.MidB(strData, 66, 16).Trim
    End Function

    Public Function Joken() As String
        Dim Mj As String
        Mj = Trim(受渡.MidB(strData, 82, 10))
        ' Only the three exact strings are shortened. Anything else, such as "G1" followed by
        ' other text, is returned trimmed but unchanged, and Grade then reports no grade for it.
        If Mj = "G1 ｵｰﾌﾟﾝ" Then
            Joken = "G1"
        ElseIf Mj = "G2 ｵｰﾌﾟﾝ" Then
            Joken = "G2"
        ElseIf Mj = "G3 ｵｰﾌﾟﾝ" Then
            Joken = "G3"
        Else
            Joken = 受渡.MidB(strData, 82, 10).Trim
        End If
    End Function

    Public Function Kyori() As String
        Return 受渡.MidB(strData, 92, 4).Trim
    End Function

    Public Function Turf() As String
        Return StrConv(受渡.MidB(strData, 96, 10).Trim, VbStrConv.Wide)
    End Function

    Public Function Tenki() As String
        Return 受渡.MidB(strData, 106, 8).Trim
    End Function

    Public Function Jotai() As String
        Return 受渡.MidB(strData, 114, 12).Trim
    End Function

    Public Function Start() As String
        Return 受渡.MidB(strData, 126, 5)
    End Function

    Public Function HyoTan() As String
        Return 受渡.MidB(strData, 133, 10)
    End Function

    Public Function HyoFuk() As String
        Return 受渡.MidB(strData, 143, 10)
    End Function

    Public Function HyoWak() As String
        Return 受渡.MidB(strData, 153, 10)
    End Function

    Public Function Hyo() As String
        Return 受渡.MidB(strData, 163, 10)
    End Function

    ''' <summary>
    ''' Hasou removes the colon from Start and left-pads the result to four digits. For " 9:40": "
    ''' 9" &amp; "40" trims to "940", which becomes "0940". Any other length gives "0000", and no
    ''' colon gives "".
    ''' </summary>
    Public Function Hasou() As String
        retText = ""
        If InStr(Start(), ":") <> 0 Then
            retText = Trim(Left(Start(), InStr(Start(), ":") - 1) & Right(Start(), Len(Start()) - InStr(Start(), ":")))
            Select Case Len(retText)
                Case 3
                    retText = "0" & retText
                Case 4
                    retText = retText
                Case Else
                    retText = "0000"
            End Select
        End If
        Return retText
    End Function

    Public Function Week() As String
        retText = Year() & "/" & Month() & "/" & Day()
        Dim dtTime As DateTime
        If (DateTime.TryParse(retText, dtTime) = True) Then
            dtTime = DateTime.Parse(retText)
        End If
        ' The "ddd" pattern gives the abbreviated day name in the current culture.
        Return dtTime.ToString("ddd")
    End Function

    Public Function GetDate() As String
        Return Year() & "/" & Month() & "/" & Day()
    End Function

    Public Function GetDate8() As String
        Return Year() & Month() & Day()
    End Function

    Public Function Date8() As String
        Return OdzDate
    End Function

    Public Function Label() As String
        ' When the main title is blank, the label falls back to the Sara and Kigo fields joined by
        ' a space.
        If Hondai() = "" Then
            Label = Sara() & " " & Kigo()
        Else
            Label = Hondai()
        End If
    End Function

    Public Function Grade() As String
        retText = ""
        Dim Mj As String
        Mj = Joken()
        If Mj = "G1" Then
            retText = "G1"
        ElseIf Mj = "G2" Then
            retText = "G2"
        ElseIf Mj = "G3" Then
            retText = "G3"
        End If
        Return retText
    End Function

    Public Function OddsTime() As String
        retText = ""
        Dim Mj As String
        Mj = Kakutei()
        ' A final record shows "確定" even when OdzFile is False, because Kakutei is tested first.
        If Mj = "1" Then
            retText = "確定"
        Else
            If OdzFile = True Then
                retText = Hour() & ":" & Minute()
            End If
        End If
        Return retText
    End Function

    Public Function OddsTimeSeries() As String
        retText = ""
        If OdzFile = True Then
            retText = Hour() & ":" & Minute()
        End If
        Return retText
    End Function

    ''' <summary>
    ''' Each horse occupies 21 characters of strOdds: bracket (1), number (2), win (6), place low
    ''' (6), place high (6). Horse 2 therefore starts at position 22, and its Tan field is at 25–30.
    ''' </summary>
    Public Function uWak(Index As Integer) As String
        Return 受渡.MidB(strOdds, 21 * Index - 20, 1)
    End Function

    Public Function Uma(Index As Integer) As String
        Return 受渡.MidB(strOdds, 21 * Index - 19, 2)
    End Function

    Public Function Tan(Index As Integer) As String
        Return 受渡.MidB(strOdds, 21 * Index - 17, 6)
    End Function

    Public Function FukL(Index As Integer) As String
        Return 受渡.MidB(strOdds, 21 * Index - 11, 6)
    End Function

    Public Function FukH(Index As Integer) As String
        Return 受渡.MidB(strOdds, 21 * Index - 5, 6)
    End Function

    Public Function Wak(u1 As Integer, u2 As Integer) As String
        retText = ""
        Dim u As Integer = Wods(u1, u2)
        ' Wods is computed before the range check. Only brackets 1..8 read strOdds; otherwise this
        ' returns "".
        If u1 > 0 And u1 <= 8 And u2 > 0 And u2 <= 8 Then
            ' Each bracket pair takes 10 positions after position 378 of strOdds (550 of the
            ' line), placed by its Wods number. Example: pair (1,1) reads position 380.
            retText = 受渡.MidB(strOdds, (10 * u - 8) + 378, 1)
        End If
        Return retText
    End Function

    Public Function Wak1(u1 As Integer, u2 As Integer) As String
        Dim u As Integer = Wods(u1, u2)
        If u1 > 0 And u1 <= 8 And u2 > 0 And u2 <= 8 Then
            ' Wak1 reads the character two places after the one Wak reads. Pair (1,1) gives
            ' position 382.
            retText = 受渡.MidB(strOdds, (10 * u - 6) + 378, 1)
        End If
        Return retText
    End Function

    Public Function Wak2(u1 As Integer, u2 As Integer) As String
        Dim u As Integer = Wods(u1, u2)
        If u1 > 0 And u1 <= 8 And u2 > 0 And u2 <= 8 Then
            ' Wak2 reads a 6-character field at offset 5 of the pair block. Pair (8,8) has Wods
            ' 36, giving positions 733–738, inside the 740-character strOdds.
            retText = 受渡.MidB(strOdds, (10 * u - 5) + 378, 6)
        End If
        Return retText
    End Function

    Public Function zWak(Index As Integer) As String
        ' The z variants take the pair number 1..36 directly, skipping Wods and the bracket range
        ' check.
        Return 受渡.MidB(strOdds, (10 * Index - 8) + 378, 1)
    End Function

    Public Function zWak1(Index As Integer) As String
        Return 受渡.MidB(strOdds, (10 * Index - 6) + 378, 1)
    End Function

    Public Function zWak2(Index As Integer) As String
        Return 受渡.MidB(strOdds, (10 * Index - 5) + 378, 6)
    End Function

    Public Function RankTan(Index As Integer) As String
        Return retText
    End Function

    Public Function RankFukL(Index As Integer) As String
        Return retText
    End Function

    Public Function RankFukH(Index As Integer) As String
        Return retText
    End Function

    Public Function RankWak(Index As Integer) As String
        Return retText
    End Function

    Public Function RankWakMX(Index As Integer) As String
        Return retText
    End Function

    Public Function SrtTan(Index As Integer) As String
        Return retText
    End Function

    Public Function SrtTanUma(Index As Integer) As String
        Return retText
    End Function

    Public Function SrtTanWak(Index As Integer) As String
        Return retText
    End Function

    Public Function SrtFukL(Index As Integer) As String
        Return retText
    End Function

    Public Function SrtFukLUma(Index As Integer) As String
        Return retText
    End Function

    Public Function SrtFukLWak(Index As Integer) As String
        Return retText
    End Function

    Public Function SrtFukH(Index As Integer) As String
        Return retText
    End Function

    Public Function SrtFukHUma(Index As Integer) As String
        Return retText
    End Function

    Public Function SrtFukHWak(Index As Integer) As String
        Return retText
    End Function

    Public Function SrtTanSisu(Index As Integer) As String
        Return retText
    End Function

    Public Function SrtFukLSisu(Index As Integer) As String
        Return retText
    End Function

    Public Function SrtFukHSisu(Index As Integer) As String
        Return retText
    End Function

    Public Function SrtOdds(Index As Integer) As String
        Return retText
    End Function

    Public Function SrtWak1(Index As Integer) As Integer
        Return 0
    End Function

    Public Function SrtWak2(Index As Integer) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Wods numbers the 36 unordered bracket pairs row by row, with the smaller bracket first, so
    ''' argument order does not matter. For example, (1,1)=1, (1,8)=8, (2,2)=9, (2,8)=15 and
    ''' (8,8)=36, and (2,1) gives 2, the same as (1,2). The halved product is always even, so the
    ''' division is exact.
    ''' </summary>
    Private Function Wods(Uma1 As Integer, Uma2 As Integer) As Integer
        If Uma2 < Uma1 Then
            Wods = 8 * Uma2 - (Uma2 * (Uma2 - 1) / 2) - (8 - Uma2) + Math.Abs(Uma1 - Uma2)
        Else
            Wods = 8 * Uma1 - (Uma1 * (Uma1 - 1) / 2) - (8 - Uma1) + Math.Abs(Uma1 - Uma2)
        End If
    End Function

    '馬番からの逆変換
    Public Function Wakjun(ByVal No1 As Integer) As Integer
        Dim Sp As Integer   '分割の大きさ
        Dim Rt As Integer   '戻り配列
        Dim Sw As Integer

        Sp = 8
        ' With 8 or fewer runners, each horse is alone in the bracket matching its number.
        If t <= Sp Then
            Rt = No1
        Else
            ' Sw is the base bracket size. The first (8 - t Mod 8) brackets hold Sw horses each,
            ' and the remaining brackets hold Sw+1 each, counted back from bracket 8. For t = 18:
            ' Sw = 2, so horses 1–12 fill brackets 1–6. Horse 13 gives 8 - Int(5/3) = 7, and horse
            ' 16 gives 8 - Int(2/3) = 8.
            Sw = Int(t / Sp)
            If No1 <= (Sp - t Mod Sp) * Sw Then
                Rt = Int((No1 - 1) / Sw) + 1
            Else
                Rt = Sp - Int((t - No1) / (Sw + 1))
            End If
        End If

        Wakjun = Rt

    End Function

    '馬用の色の作成
    Public Function WakColor(ByVal No1 As Integer) As System.Drawing.Color
        ' The table has nine slots, indexed 0..8 by bracket. Slot 0 is reached when Wakjun returns
        ' 0, as for horse number 0 with t ≤ 8. FromWin32 reads the RGB-packed value in Win32
        ' channel order.
        Dim Waku(8) As System.Drawing.Color

        Waku(1) = Color.White
        Waku(2) = ColorTranslator.FromWin32(RGB(64, 64, 64))
        Waku(3) = System.Drawing.Color.Red
        Waku(4) = System.Drawing.Color.Blue
        Waku(5) = System.Drawing.Color.Yellow
        Waku(6) = System.Drawing.Color.Green
        Waku(7) = ColorTranslator.FromWin32(RGB(255, 128, 0))
        Waku(8) = ColorTranslator.FromWin32(RGB(255, 192, 192))
        Waku(0) = ColorTranslator.FromWin32(RGB(255, 192, 192))

        WakColor = Waku(Wakjun(No1))

    End Function

    '連枠の作成
    Public Function WkRenColor(ByVal WakBanColor As Integer) As System.Drawing.Color  '連枠
        ' This is the same table as WakColor except for slot 8. It is indexed directly by the
        ' caller's bracket number, so that number must be 0..8.
        Dim Waku(8) As System.Drawing.Color

        Waku(1) = Color.White
        Waku(2) = ColorTranslator.FromWin32(RGB(64, 64, 64))
        Waku(3) = System.Drawing.Color.Red
        Waku(4) = System.Drawing.Color.Blue
        Waku(5) = System.Drawing.Color.Yellow
        Waku(6) = System.Drawing.Color.Green
        Waku(7) = ColorTranslator.FromWin32(RGB(255, 128, 0))
        Waku(8) = ColorTranslator.FromWin32(RGB(255, 128, 255))
        Waku(0) = ColorTranslator.FromWin32(RGB(255, 192, 192))

        WkRenColor = Waku(WakBanColor)

    End Function

    '馬番のフォントカラー設定
    Public Function Wkcfont(ByVal No1 As Integer) As System.Drawing.Color  '枠色
        ' White text is used on brackets 2, 3 and 4, whose fills are dark gray, red and blue.
        ' Every other bracket gets black text.
        Select Case Wakjun(No1)
            Case 2, 3, 4
                Wkcfont = Color.White
            Case Else
                Wkcfont = Color.Black
        End Select
    End Function

    '連枠のフォントカラー設定
    Public Function WkRenfont(ByVal WakBanColor As Integer) As System.Drawing.Color  '連枠
        Select Case WakBanColor
            Case 2, 3, 4
                WkRenfont = Color.White
            Case Else
                WkRenfont = Color.Black
        End Select
    End Function

    Public Function GetDate_PAT() As String
        Return Year() & "/" & Month() & "/" & Day()
    End Function

    Public Function PAT_50_60(ByVal UmaData As String) As String
        ' PAT_50_60 builds one fixed-layout record: OdzDate twice, the record date, and the course
        ' padded through StrFont. It then adds meeting, day and race numbers as two digits (Val of
        ' a blank gives "00") and the HHMM odds time. Titles are widened to full-width at 28, 14
        ' and 50 places, followed by the runner count, the caller's UmaData, three totals at 11
        ' places, and the terminator "z".
        Return Date8() & Date8() & "00" & GetDate8() & "00" & 受渡.StrFont(Baba(), 4) & Year() & Val(Kaiji()).ToString("00") & Val(Nichi()).ToString("00") & _
               Val(Race()).ToString("00") & "0 " & GetOdds() & _
               受渡.StrFont(StrConv(Hondai(), VbStrConv.Wide), 28) & 受渡.StrFont(StrConv(Sara(), VbStrConv.Wide), 14) & _
               受渡.StrFont(StrConv(Joken() & Kigo(), VbStrConv.Wide), 50) & Val(Tosu()).ToString("00") & UmaData & _
               受渡.StrNumber(関数.GetNumber(HyoTan()), 11) & 受渡.StrNumber(関数.GetNumber(HyoFuk()), 11) & _
               受渡.StrNumber(関数.GetNumber(HyoWak()), 11) & "z"
    End Function

    Public Function PAT_95_98(ByVal UmaData As String) As String
        ' PAT_95_98 builds the same layout as PAT_50_60 without the three totals, so UmaData is
        ' followed directly by "z".
        Return Date8() & Date8() & "00" & GetDate8() & "00" & 受渡.StrFont(Baba(), 4) & Year() & Val(Kaiji()).ToString("00") & Val(Nichi()).ToString("00") & _
               Val(Race()).ToString("00") & "0 " & GetOdds() & _
               受渡.StrFont(StrConv(Hondai(), VbStrConv.Wide), 28) & 受渡.StrFont(StrConv(Sara(), VbStrConv.Wide), 14) & _
               受渡.StrFont(StrConv(Joken() & Kigo(), VbStrConv.Wide), 50) & Val(Tosu()).ToString("00") & UmaData & "z"
    End Function

    Public Sub Odds_Rtd(ByVal Yomi As String)
    End Sub

End Class
