' Loads one race's odds snapshot from the file Yomi & ".tan", keeps a single line of it and slices
' that line by position into a course/race header, a timestamp, a race-description block and a
' block of 12-position pair records. Pat_Odds or Pat_Time must run first, because every accessor
' reads the shared strings and the runner count t that they fill. Lookups by two horse numbers go
' through Sods to find a record index. Odds_Ninki and Odds_Ninki_Sort build ranking arrays from
' those records, which Rank, RankUma and the Srt accessors read. PAT_50_60 reassembles the parsed
' fields into one output record.
Option Compare Text
Option Explicit On
Option Strict On

Public Class pTan2
    Private OdzFile As Boolean
    Private strData As String
    Private DenText, DenBaba, DenDate As String
    Private OdzDate, OdzText As String
    Private retText As String
    ''' <summary>
    ''' i, j, k and u are loop counters shared at class level, and kz holds the last line index
    ''' while loading and the pair count in Odds_Ninki_Sort. t is the runner count and bounds every
    ''' pair lookup.
    ''' </summary>
    Private i, j, k, u, t, kz As Integer
    Private OdzNinki(), UmaNinki() As String
    ''' <summary>
    ''' Sorted pair records; Odds_Ninki_Sort re-dimensions this to t*(t-1) entries and leaves index
    ''' 0 unused.
    ''' </summary>
    Private Odz(153) As Odz_Srt_Info
    Private Structure Odz_Srt_Info  '  ソート用
        Dim Odds As String
        Dim Uma1 As Integer
        Dim Uma2 As Integer
    End Structure
    Private Srt As Sort
    Private SrtOdz(999, 9) As String    'Sort用配列(０行目は０以外に入れる。 ０を入れるとゼロを返す。)
    Private strOdds() As String
    ''' <summary>
    ''' Resets all state first, so a missing file leaves FileExists False and t at zero. Otherwise
    ''' it parses the last line of the file.
    ''' </summary>
    Public Sub Pat_Odds(ByVal Yomi As String)
        t = 0
        OdzFile = False
        strData = ""
        DenBaba = ""
        DenDate = ""
        DenText = ""
        OdzText = ""
        ' Taken from characters 3 to 10 of Yomi itself, not from the file, and returned by Date8
        ' and Date8_PAT.
        OdzDate = Mid(Yomi, 3, 8)
        If System.IO.File.Exists((Yomi & ".tan")) = True Then
            Dim objReader As New System.IO.StreamReader((Yomi & ".tan"), System.Text.Encoding.Default)
            strData = objReader.ReadToEnd()
            Dim lines() = Split(strData, vbCrLf)
            kz = lines.GetUpperBound(0)
            strData = lines(kz)
            ' Splitting on CRLF leaves an empty last element when the file ends with a line break,
            ' so one step back is taken. For example "A" CRLF "B" CRLF gives A, B, "" and B is
            ' used. Only one trailing blank is skipped.
            If kz > 0 Then
                If strData.Trim = "" Then
                    strData = lines(kz - 1)
                End If
            End If
            objReader.Close()
            OdzFile = True
            ' The layout is positions 1-12, 13-24 and 25-152, then 3672 positions from 153, which
            ' is 306 records of 12, matching 18*17 ordered pairs.
            DenBaba = 受渡.MidB(strData, 1, 12)                    '場名、回数、日数、レース数
            DenDate = 受渡.MidB(strData, 13, 12)                    '年月日・時間
            DenText = 受渡.MidB(strData, 25, 128)                  '本題～走時(Pat.})
            OdzText = 受渡.MidB(strData, 153, 3672)                 'オッズ文字列
            ' Tosu reads DenBaba, so DenBaba must be set before t is taken.
            t = 受渡.intVal(Tosu)
        End If
    End Sub
    ''' <summary>
    ''' With a blank Manual this is Pat_Odds; otherwise the lines are scanned in order instead of
    ''' taking the last one.
    ''' </summary>
    Public Sub Pat_Time(ByVal Yomi As String, ByVal Manual As String)
        If Manual = "" Then
            Pat_Odds(Yomi)
        Else
            t = 0
            OdzFile = False
            strData = ""
            DenBaba = ""
            DenDate = ""
            DenText = ""
            OdzText = ""
            OdzDate = Mid(Yomi, 3, 8)
            If System.IO.File.Exists((Yomi & ".tan")) = True Then
                Dim objReader As New System.IO.StreamReader((Yomi & ".tan"), System.Text.Encoding.Default)
                Do Until objReader.EndOfStream
                    Dim strLine = objReader.ReadLine()
                    If strLine.Trim <> "" Then
                        strData = strLine
                        ' DenDate is set inside the loop because Year, Month, Day and GetOdds read
                        ' it. The loop stops at the first nonblank line whose year+month+day+hhmm
                        ' text compares greater than Manual, and if none does, strData keeps the
                        ' last nonblank line.
                        DenDate = 受渡.MidB(strData, 13, 12)
                        If (Year() + Month() + Day() + GetOdds()) > Manual Then
                            Exit Do
                        End If
                    End If
                Loop

                objReader.Close()
                OdzFile = True
                DenBaba = 受渡.MidB(strData, 1, 12)                    '場名、回数、日数、レース数
                DenDate = 受渡.MidB(strData, 13, 12)                    '年月日・時間
                DenText = 受渡.MidB(strData, 25, 128)                  '本題～走時(Pat.})
                OdzText = 受渡.MidB(strData, 153, 3672)                 'オッズ文字列
                t = 受渡.intVal(Tosu)
            End If
        End If
    End Sub
    Public Function FileExists() As Boolean
        Return OdzFile
    End Function
    Public Function Baba() As String
        Return 受渡.MidB(DenBaba, 1, 4)
    End Function
    Public Function Race() As String
        Return 受渡.MidB(DenBaba, 5, 2)
    End Function
    Public Function Tosu() As String
        Return 受渡.MidB(DenBaba, 7, 2)
    End Function
    Public Function Kaiji() As String
        Return 受渡.MidB(DenBaba, 9, 2)
    End Function
    Public Function Nichi() As String
        Return 受渡.MidB(DenBaba, 11, 2)
    End Function
    Public Function Year() As String
        Return 受渡.MidB(DenDate, 1, 4)
    End Function
    Public Function Month() As String
        Return 受渡.MidB(DenDate, 5, 2)
    End Function
    Public Function Day() As String
        Return 受渡.MidB(DenDate, 7, 2)
    End Function
    Public Function Hour() As String
        Return 受渡.MidB(DenDate, 9, 2)
    End Function
    Public Function Minute() As String
        Return 受渡.MidB(DenDate, 11, 2)
    End Function
    ''' <summary>
    ''' Hour and minute joined, e.g. "15" and "30" give "1530".
    ''' </summary>
    Public Function GetOdds() As String
        Return Hour() & Minute()
    End Function
    ''' <summary>
    ''' Returns "1" when the first DenText position is "1", or when the stamp is "2000" and the date
    ''' equals 開催情報.KS(1).Date8; otherwise "0".
    ''' </summary>
    Public Function Kakutei() As String
        Dim Value As String = "0"
        If 受渡.MidB(DenText, 1, 1) = "1" Then                 '確定フラグ
            Value = "1"
        ElseIf GetOdds() = "2000" And 開催情報.KS(1).Date8 = Year() & Month() & Day() Then
            Value = "1"
        End If
        Return Value
    End Function
    Public Function Hondai() As String
        Return 受渡.MidB(DenText, 2, 30).Trim
    End Function
    Public Function Sara() As String
        Return StrConv(受渡.MidB(DenText, 32, 10).Trim, vbWide)
    End Function
    Public Function Kigo() As String
        Return 受渡.MidB(DenText, 42, 16).Trim
    End Function
    ''' <summary>
    ''' Only the three exact "Gn ｵｰﾌﾟﾝ" texts are shortened; under Option Compare Text these Case
    ''' matches use text comparison.
    ''' </summary>
    Public Function Joken() As String
        Dim strJoken As String
        Select Case Trim(受渡.MidB(DenText, 58, 10))
            Case "G1 ｵｰﾌﾟﾝ"
                strJoken = "G1"
            Case "G2 ｵｰﾌﾟﾝ"
                strJoken = "G2"
            Case "G3 ｵｰﾌﾟﾝ"
                strJoken = "G3"
            Case Else
                strJoken = 受渡.MidB(DenText, 58, 10).Trim
        End Select
        Return strJoken
    End Function
    Public Function Kyori() As String
        Return 受渡.MidB(DenText, 68, 4).Trim
    End Function
    Public Function Turf() As String
        Return StrConv(受渡.MidB(DenText, 72, 10).Trim, vbWide)
    End Function
    Public Function Tenki() As String
        Return 受渡.MidB(DenText, 82, 8).Trim
    End Function
    Public Function Jotai() As String
        Return 受渡.MidB(DenText, 90, 12).Trim
    End Function
    Public Function Start() As String
        Return 受渡.MidB(DenText, 102, 5)
    End Function
    Public Function HyoUma() As String
        Return 受渡.MidB(DenText, 109, 10)
    End Function
    Public Function Hyo() As String
        Return 受渡.MidB(DenText, 119, 10)
    End Function
    ''' <summary>
    ''' Removes the colon from Start and pads to four digits, e.g. "9:45" becomes "945" then "0945",
    ''' and "15:40" becomes "1540". Any other length gives "0000", and no colon gives "".
    ''' </summary>
    Public Function Hasou() As String
        retText = ""
        If InStr(Start, ":") <> 0 Then
            retText = Trim(Left(Start, InStr(Start, ":") - 1) & Right(Start, Len(Start) - InStr(Start, ":")))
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
    ''' <summary>
    ''' If the date text does not parse, d stays the default DateTime and its day name is returned.
    ''' The name follows the current culture.
    ''' </summary>
    Public Function Week() As String
        Dim d As DateTime
        retText = Year() & "/" & Month() & "/" & Day()
        If DateTime.TryParse(retText, d) Then
            d = DateTime.Parse(retText)
        End If
        Return d.ToString("ddd")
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
    ''' <summary>
    ''' Falls back to Sara and Kigo joined by a space when Hondai is blank.
    ''' </summary>
    Public Function Label() As String
        If Hondai() = "" Then
            Return Sara() & " " & Kigo()
        Else
            Return Hondai()
        End If
    End Function
    Public Function Grade() As String
        retText = ""
        Select Case Joken()
            Case "G1"
                retText = "G1"
            Case "G2"
                retText = "G2"
            Case "G3"
                retText = "G3"
        End Select
        Return retText
    End Function
    ''' <summary>
    ''' Gives "確定" when Kakutei is "1", "hh:mm" when a file was loaded, else "".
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
        Return retText
    End Function
    ''' <summary>
    ''' For each horse i, sums the odds of every pair (i, j) with j not equal to i, skipping blank
    ''' entries and counting zero or non-numeric odds as 99999.9. With t=3, odds 5.0 for (1,2) and 0
    ''' for (1,3) give 100004.9 for horse 1.
    ''' </summary>
    Public Sub Odds_Ninki()
        Dim z, w As Double
        If OdzFile = True Then
            Erase SrtOdz
            ReDim SrtOdz(t, 2)
            Srt = New Sort()
            w = 0
            For i = 1 To t
                For j = 1 To t
                    If i <> j Then
                        If Odds(i, j).Trim <> "" Then
                            If Val(Odds(i, j)) = 0 Then
                                z = 99999.9
                            Else
                                z = Val(Odds(i, j))
                            End If
                            w = w + z
                        End If
                    End If
                Next
                ' Column 1 holds the sum and column 2 the horse number. After Sort_Min, the next
                ' loop treats row position as rank, so OdzNinki is indexed by horse and UmaNinki
                ' by rank.
                SrtOdz(i, 1) = CStr(w)
                SrtOdz(i, 2) = CStr(i)
                w = 0
            Next
            Srt.Sort_Min(SrtOdz, t, 1, 2)
            ReDim OdzNinki(t), UmaNinki(t)
            For i = 1 To t
                OdzNinki(CInt(SrtOdz(i, 2))) = CStr(i)
                UmaNinki(i) = SrtOdz(i, 2)
            Next
            Srt = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Copies all t*(t-1) pair records into SrtOdz with zero odds replaced by 99999.9. It passes
    ''' them to Sort_Min on column 1, then stores the resulting row order in Odz for SrtOdds,
    ''' SrtUma1 and SrtUma2.
    ''' </summary>
    Public Sub Odds_Ninki_Sort()
        If OdzFile = False Then Return
        Erase Odz : Erase SrtOdz
        Srt = New Sort()
        kz = t * (t - 1)
        ReDim SrtOdz(kz, 3)
        ReDim Odz(kz)
        For i = 1 To kz
            If Val(zOdds(i)) = 0 Then
                SrtOdz(i, 1) = "99999.9"
            Else
                ' Val(...).ToString drops padding, e.g. " 12.3" becomes "12.3".
                SrtOdz(i, 1) = Val(zOdds(i)).ToString
            End If
            SrtOdz(i, 2) = zUma1(i)
            SrtOdz(i, 3) = zUma2(i)
        Next
        Srt.Sort_Min(SrtOdz, kz, 1, 3)
        For i = 1 To kz
            Odz(i).Odds = SrtOdz(i, 1)
            Odz(i).Uma1 = CInt(SrtOdz(i, 2))
            Odz(i).Uma2 = CInt(SrtOdz(i, 3))
        Next
        Srt = Nothing
    End Sub
    ''' <summary>
    ''' Record Index covers positions (Index-1)*12+1 to Index*12. Within it, the first horse is at
    ''' offset 2, the second at offset 5 and six positions of odds at offset 7, so Index 1 reads
    ''' positions 2, 5 and 7.
    ''' </summary>
    Public Function zUma(ByVal Index As Integer) As String
        Return zUma1(Index) & "-" & zUma2(Index)
    End Function
    Public Function zUma1(ByVal Index As Integer) As String
        Return 受渡.MidB(OdzText, (Index * 12) - 10, 2)
    End Function
    Public Function zUma2(ByVal Index As Integer) As String
        Return 受渡.MidB(OdzText, (Index * 12) - 7, 2)
    End Function
    Public Function zOdds(ByVal Index As Integer) As String
        Return 受渡.MidB(OdzText, (Index * 12) - 5, 6)
    End Function
    ''' <summary>
    ''' Uma1, Uma2, Uma and Odds return "" for equal numbers or numbers outside 1..t, so Sods is
    ''' only called for valid ordered pairs.
    ''' </summary>
    Public Function Uma1(ByVal No1 As Integer, ByVal No2 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma1(Sods(No1, No2))
        End If
        Return retText
    End Function
    Public Function Uma2(ByVal No1 As Integer, ByVal No2 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma2(Sods(No1, No2))
        End If
        Return retText
    End Function
    Public Function Uma(ByVal No1 As Integer, ByVal No2 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma(Sods(No1, No2))
        End If
        Return retText
    End Function
    Public Function Odds(ByVal No1 As Integer, ByVal No2 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zOdds(Sods(No1, No2))
        End If
        Return retText
    End Function
    ''' <summary>
    ''' Index is a horse number; Odds_Ninki must have run, since OdzNinki is unset before it.
    ''' </summary>
    Public Function Rank(ByVal Index As Integer) As Integer
        Return 受渡.intVal(OdzNinki(Index))
    End Function
    ''' <summary>
    ''' Index is a rank from 1 to t, and the result is the horse number at that rank.
    ''' </summary>
    Public Function RankUma(ByVal Index As Integer) As Integer
        Return 受渡.intVal(UmaNinki(Index))
    End Function
    ''' <summary>
    ''' Index is a sorted position from 1 to t*(t-1), valid after Odds_Ninki_Sort.
    ''' </summary>
    Public Function SrtOdds(ByVal Index As Integer) As String
        Return Odz(Index).Odds
    End Function
    Public Function SrtUma1(ByVal Index As Integer) As Integer
        Return Odz(Index).Uma1
    End Function
    Public Function SrtUma2(ByVal Index As Integer) As Integer
        Return Odz(Index).Uma2
    End Function
    ''' <summary>
    ''' Maps an ordered pair to its record index, with records grouped by the first horse and the
    ''' self-pair skipped: index = (Uma1-1)*(t-1) + Uma2, minus 1 when Uma2 &gt; Uma1. With t=18,
    ''' (1,2) gives 1, (1,18) gives 17 and (2,1) gives 18. Equal numbers give 0.
    ''' </summary>
    Private Function Sods(ByVal Uma1 As Integer, ByVal Uma2 As Integer) As Integer
        Dim z As Integer
        If Uma2 < Uma1 Then
            z = Uma1 * (t - 1) - (t - 1) + Uma2
        ElseIf Uma2 > Uma1 Then
            z = Uma1 * (t - 1) - t + Uma2
        Else
            z = 0
        End If
        Return z
    End Function
    '・・・・・・ｐ＿ａｔオッズ用・・・・・
    Public Function GetDate_PAT() As String
        Return Year() & "/" & Month() & "/" & Day()
    End Function
    Public Function GetDate8_PAT() As String
        Return Year() & Month() & Day()
    End Function
    Public Function Date8_PAT() As String
        Return OdzDate
    End Function
    ''' <summary>
    ''' Joins fixed fields in order: Date8 twice, "00", GetDate8, "00", then Baba fitted to 4 by
    ''' StrFont, and Year. Kaiji, Nichi and Race follow as two digits, e.g. " 3" becomes "03". Then
    ''' come "0 ", hhmm, and the widened Hondai, Sara and Joken&amp;Kigo at widths 28, 14 and 50.
    ''' The record ends with two-digit Tosu, the caller's UmaData, HyoUma through GetNumber and
    ''' StrNumber at width 11, and "z".
    ''' </summary>
    Public Function PAT_50_60(ByVal UmaData As String) As String
        Return Date8() & Date8() & "00" & GetDate8() _
            & "00" & 受渡.StrFont(Baba, 4) & Year _
            & (Val(Kaiji())).ToString("00") _
            & (Val(Nichi())).ToString("00") _
            & (Val(Race())).ToString("00") & "0 " & GetOdds() _
            & 受渡.StrFont(StrConv(Hondai, vbWide), 28) _
            & 受渡.StrFont(StrConv(Sara, vbWide), 14) _
            & 受渡.StrFont(StrConv(Joken & Kigo, vbWide), 50) _
            & (Val(Tosu())).ToString("00") & UmaData _
            & 受渡.StrNumber(関数.GetNumber(HyoUma), 11) & "z"
    End Function
End Class
