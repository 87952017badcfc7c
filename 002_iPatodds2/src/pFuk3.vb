' Reads one fixed-width record from a ".fuk3" file and exposes its header, timestamp, race text
' and a block of 15-character trio odds entries by slicing at fixed positions. Pat_Odds keeps the
' file's last record, and Pat_Time keeps the first record stamped after a given time. Either one
' must run first, because it sets t, the runner count, and the UmaFuk3 offsets that Yods uses to
' turn a trio into an entry index. Odds_Ninki ranks horses against a fixed axis, and Rank and
' RankUma read the result. Odds_Ninki_Sort orders every entry by odds for SrtOdds, SrtUma1 and
' SrtUma2. PAT_50_60 joins many of the fields into one output line.
Option Compare Text

Public Class pFuk3

    Private OdzFile As Boolean
    Private strData As String
    Private DenText As String
    Private DenBaba As String
    Private DenDate As String
    Private OdzDate As String
    Private OdzText As String
    Private retText As String

    ''' <summary>
    ''' i, j and k are class-level loop counters shared by Pat_Odds, Pat_Time, Odds_Ninki and
    ''' Odds_Ninki_Sort, so these methods must not run nested or concurrently on one instance.
    ''' </summary>
    Private i As Integer
    Private j As Integer
    Private k As Integer
    Private u As Integer
    Private t As Integer
    Private kz As Integer
    Private UmaSum As Integer
    ''' <summary>
    ''' UmaFuk3(n) counts the trio entries that come before the entries whose smallest horse is n.
    ''' Pat_Odds or Pat_Time fills it, and Yods reads it.
    ''' </summary>
    Private UmaFuk3(18) As Integer
    Private OdzNinki() As String
    Private UmaNinki() As String

    Private Structure Odz_Srt_Info

        Dim Odds As String
        Dim Uma1 As Integer
        Dim Uma2 As Integer
        Dim Uma3 As Integer

    End Structure

    ''' <summary>
    ''' Odds_Ninki_Sort resizes Odz to the trio count and fills it in odds order for SrtOdds,
    ''' SrtUma1 and SrtUma2.
    ''' </summary>
    Private Odz(153) As Odz_Srt_Info
    Private Srt As Sort
    ''' <summary>
    ''' SrtOdz is the string table handed to Sort_Min. Odds_Ninki reshapes it to (t, 2) and
    ''' Odds_Ninki_Sort reshapes it to (trio count, 4).
    ''' </summary>
    Private SrtOdz(999, 9) As String
    Private strOdds() As String

    Sub New()
    End Sub

    ''' <summary>
    ''' When the file is missing, OdzFile stays False and every text field stays empty, so the
    ''' accessors return empty slices.
    ''' </summary>
    Public Sub Pat_Odds(ByVal Yomi As String)

        Dim strList As String()

        ' These fields are reset first because UmaSum accumulates and the text fields would
        ' otherwise keep the previous file's record.
        t = 0
        UmaSum = 0
        OdzFile = False
        strData = ""
        DenBaba = ""
        DenDate = ""
        DenText = ""
        OdzText = ""

        ' OdzDate comes from characters 3 to 10 of the Yomi argument, not from the record, and
        ' Date8 returns it.
        OdzDate = Mid(Yomi, 3, 8)
        If System.IO.File.Exists(Yomi + ".fuk3") = True Then
            Dim sr As New System.IO.StreamReader(Yomi + ".fuk3", System.Text.Encoding.Default)
            strData = sr.ReadToEnd()

            strList = Split(strData, vbCrLf)
            kz = strList.GetUpperBound(0)
            strData = strList(kz)
            If kz > 0 Then
                If strData.Trim = "" Then
                    strData = strList(kz - 1)
                End If
            End If

            sr.Close()
            sr.Dispose()
            OdzFile = True

            ' The record holds a 12-character header, a 12-character timestamp and 128 characters
            ' of race text. From position 153 comes the odds block of 12240 = 816 × 15 characters,
            ' which is room for C(18,3) = 816 trio entries.
            DenBaba = MidB(strData, 1, 12)
            DenDate = MidB(strData, 13, 12)
            DenText = MidB(strData, 25, 128)
            OdzText = MidB(strData, 153, 12240)

            ' t drives the offset loop below, the trio count in Odds_Ninki_Sort and every range
            ' check in Uma1 through Odds.
            t = intVal(Tosu)

            ' The entries whose smallest horse is k number C(t−k, 2) = (t−k)(t−k−1)/2, and these
            ' counts are summed into prefix offsets. For t = 5 this gives UmaFuk3(1) = 0,
            ' UmaFuk3(2) = 6 and UmaFuk3(3) = 9. The product is always even, so the division is
            ' exact.
            For i = 1 To t - 2
                If i = 1 Then
                    UmaFuk3(1) = 0
                Else
                    k = i - 1
                    UmaSum = UmaSum + ((t - k) * (t - k - 1) / 2)

                    UmaFuk3(i) = UmaSum

                End If


            Next

        End If

    End Sub

    ''' <summary>
    ''' Manual is compared as text with each record's 12-character YYYYMMDDHHMM stamp.
    ''' </summary>
    Public Sub Pat_Time(ByVal Yomi As String, ByVal Manual As String)

        If Manual = "" Then
            Pat_Odds(Yomi)
            Exit Sub
        End If

        t = 0
        UmaSum = 0
        OdzFile = False
        strData = ""
        DenBaba = ""
        DenDate = ""
        DenText = ""
        OdzText = ""

        OdzDate = Mid(Yomi, 3, 8)
        If System.IO.File.Exists(Yomi + ".fuk3") = True Then
            Dim sr As New System.IO.StreamReader(Yomi + ".fuk3", System.Text.Encoding.Default)
            ' Reading stops at the first non-blank line whose stamp sorts after Manual, and that
            ' line is the one kept. If no line sorts after Manual, the last non-blank line
            ' remains. This is a string comparison, so it orders stamps only because both sides
            ' are fixed-width digits.
            While sr.EndOfStream <> True
                Dim line As String = sr.ReadLine()
                If line.Trim <> "" Then
                    strData = line
                    ' DenDate has to be set inside the loop because Year, Month, Day and GetOdds
                    ' all read it.
                    DenDate = MidB(strData, 13, 12)
                    If Year() + Month() + Day() + GetOdds() > Manual Then Exit While
                End If
            End While

            sr.Close()
            sr.Dispose()

            OdzFile = True

            DenBaba = MidB(strData, 1, 12)
            DenDate = MidB(strData, 13, 12)
            DenText = MidB(strData, 25, 128)
            OdzText = MidB(strData, 153, 12240)

            t = intVal(Tosu)


            For i = 1 To t - 2
                If i = 1 Then
                    UmaFuk3(1) = 0
                Else
                    k = i - 1
                    UmaSum = UmaSum + ((t - k) * (t - k - 1) / 2)

                    UmaFuk3(i) = UmaSum

                End If

            Next

        End If

    End Sub

    Public Function FileExists() As Boolean


        Return OdzFile

    End Function

    ''' <summary>
    ''' DenBaba holds Baba at 1–4, Race at 5–6, Tosu at 7–8, Kaiji at 9–10 and Nichi at 11–12.
    ''' DenDate holds year, month, day, hour and minute in that order.
    ''' </summary>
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

    ''' <summary>
    ''' Despite the name, this returns the record's time as HHMM, for example "2000" for 20:00.
    ''' </summary>
    Public Function GetOdds() As String

        Return Hour() + Minute()

    End Function

    ''' <summary>
    ''' Returns "1" when the race text starts with "1", or when the stamp is 20:00 and KS(1).Date8
    ''' equals this record's YYYYMMDD. Otherwise it returns "0".
    ''' </summary>
    Public Function Kakutei() As String

        Dim ret As String = "0"

        If MidB(DenText, 1, 1) = "1" Then
            ret = "1"
        ElseIf GetOdds() = "2000" And KS(1).Date8 = Year() + Month() + Day() Then
            ret = "1"
        End If

        Return ret

    End Function

    ''' <summary>
    ''' DenText holds a flag at 1, Hondai at 2–31, Sara at 32–41, Kigo at 42–57, Joken at 58–67,
    ''' Kyori at 68–71, Turf at 72–81, Tenki at 82–89, Jotai at 90–101, Start at 102–106, HyoUma at
    ''' 109–118 and Hyo at 119–128.
    ''' </summary>
    Public Function Hondai() As String

        Return MidB(DenText, 2, 30).Trim

    End Function

    Public Function Sara() As String

        Return StrConv(MidB(DenText, 32, 10).Trim, VbStrConv.Wide)

    End Function

    Public Function Kigo() As String

        Return MidB(DenText, 42, 16).Trim

    End Function

    Public Function Joken() As String

        Dim ret As String

        ' Three exact values are shortened to "G1", "G2" or "G3", and Grade depends on these short
        ' forms. Every other value is returned trimmed.
        Select Case Trim(MidB(DenText, 58, 10))
            Case "G1 ｵｰﾌﾟﾝ"
                ret = "G1"
            Case "G2 ｵｰﾌﾟﾝ"
                ret = "G2"
            Case "G3 ｵｰﾌﾟﾝ"
                ret = "G3"
            Case Else
                ret = MidB(DenText, 58, 10).Trim
        End Select

        Return ret

    End Function

    Public Function Kyori() As String

        Return MidB(DenText, 68, 4).Trim

    End Function

    Public Function Turf() As String

        Return StrConv(MidB(DenText, 72, 10).Trim, VbStrConv.Wide)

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

    Public Function HyoUma() As String

        Return MidB(DenText, 109, 10)

    End Function

    Public Function Hyo() As String

        Return MidB(DenText, 119, 10)

    End Function

    ''' <summary>
    ''' Removes the colon from Start and pads the result to four digits, so " 9:50" becomes "950"
    ''' and then "0950". Any other length gives "0000", and a Start without a colon gives "".
    ''' </summary>
    Public Function Hasou() As String
        retText = ""
        If InStr(Start, ":") <> 0 Then

            retText = Trim(Left(Start, InStr(Start, ":") - 1) + Right(Start, Len(Start) - InStr(Start, ":")))

            Select Case Len(retText)
                Case 3
                    retText = "0" + retText
                Case 4
                    retText = retText

                Case Else
                    retText = "0000"
            End Select

        End If

        Return retText

    End Function

    Public Function Week() As String

        retText = Year() + "/" + Month() + "/" + Day()

        Dim result As DateTime
        ' If the date does not parse, result keeps DateTime's default value and that day's name is
        ' returned. The day name follows the current culture.
        If DateTime.TryParse(retText, result) Then
            result = DateTime.Parse(retText)

        End If

        Return result.ToString("ddd")

    End Function

    ''' <summary>
    ''' Returns Hondai when it is not blank, and otherwise Sara and Kigo joined by a space.
    ''' </summary>
    Public Function Label() As String

        If Hondai() = "" Then
            Label = Sara() + " " + Kigo()
        Else
            Label = Hondai()
        End If

    End Function


    Public Function Grade() As String
        retText = ""

        ' Because of Option Compare Text, these Case matches ignore letter case.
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

    Public Function OddsTime() As String

        Dim strKakutei As String

        retText = ""
        strKakutei = Kakutei()

        ' The Kakutei marker takes precedence. Otherwise the result is HH:MM when a file was
        ' loaded, or "" when none was.
        If strKakutei = "1" Then
            retText = "確定"
        ElseIf OdzFile = True Then
            retText = Hour() + ":" + Minute()
        End If

        Return retText

    End Function
    ''' <summary>
    ''' Each horse i gets the sum of the odds of every trio made of Axis, i and a third horse j,
    ''' with blank or zero odds counted as 99999.9. The results fill OdzNinki (horse to rank) and
    ''' UmaNinki (rank to horse), which stay unset until this runs.
    ''' </summary>
    Public Sub Odds_Ninki(ByVal Axis As Integer)

        Dim Odds As Double
        Dim sum As Double

        If OdzFile = True Then
            SrtOdz = Nothing
            ReDim SrtOdz(t, 2)
            Srt = New Sort

            For i = 1 To t
                For j = 1 To t
                    ' For i = Axis this condition never holds, so Axis's own sum stays 0.
                    If Axis <> i And Axis <> j And i <> j Then
                        Dim A As Double = Val(Me.Odds(Axis, i, j))
                        If A = 0 Then
                            Odds = 99999.9
                        Else
                            Odds = A
                        End If

                        sum = sum + Odds

                    End If
                Next

                SrtOdz(i, 1) = sum

                SrtOdz(i, 2) = i

                ' sum is cleared here because it would otherwise carry over into the next horse's
                ' total.
                sum = 0.0
            Next

            ' Sort_Min receives t rows, key column 1 and width 2. Afterwards, row i is taken as
            ' rank i.
            Srt.Sort_Min(SrtOdz, t, 1, 2)
            ReDim OdzNinki(t)
            ReDim UmaNinki(t)

            For i = 1 To t

                ' The two arrays are inverse maps: if horse 7 lands in row 2, then OdzNinki(7) = 2
                ' and UmaNinki(2) = 7.
                OdzNinki(SrtOdz(i, 2)) = i
                UmaNinki(i) = SrtOdz(i, 2)

            Next

            Srt = Nothing

        End If

    End Sub
    Public Sub Odds_Ninki_Sort()

        If OdzFile = False Then Exit Sub

        Odz = Nothing
        SrtOdz = Nothing
        Srt = New Sort

        ' kz is the trio count C(t,3): 816 for t = 18, 1 for t = 3, and 0 for t below 3, in which
        ' case nothing is filled.
        kz = t * (t - 1) * (t - 2) / 6

        ReDim SrtOdz(kz, 4)
        ReDim Odz(kz)

        For i = 1 To kz
            ' Rows with blank or zero odds get 99999.9 in SrtOdz, so they sort last.

            Dim Odds As Double = Val(zOdds(i))

            If Odds = 0 Then
                SrtOdz(i, 1) = "99999.9"
            Else
                SrtOdz(i, 1) = Val(zOdds(i)).ToString()

            End If

            SrtOdz(i, 2) = zUma1(i)
            SrtOdz(i, 3) = zUma2(i)
            SrtOdz(i, 4) = zUma3(i)


        Next

        ' After sorting, Odz(i) copies row i of the sorted table.
        Srt.Sort_Min(SrtOdz, kz, 1, 4)

        For i = 1 To kz

            Odz(i).Odds = SrtOdz(i, 1)
            Odz(i).Uma1 = SrtOdz(i, 2)
            Odz(i).Uma2 = SrtOdz(i, 3)
            Odz(i).Uma3 = SrtOdz(i, 4)

        Next

        Srt = Nothing

    End Sub

    Public Function zUma(ByVal Index As Integer) As String


        Return zUma1(Index) + "-" + zUma2(Index) + "-" + zUma3(Index)

    End Function

    ''' <summary>
    ''' Entry Index spans characters Index×15−14 to Index×15 of OdzText. For Index 1, the horses sit
    ''' at 2–3, 5–6 and 8–9 and the odds at 10–15.
    ''' </summary>
    Public Function zUma1(ByVal Index As Integer) As String


        Return MidB(OdzText, Index * 15 - 13, 2)

    End Function

    Public Function zUma2(ByVal Index As Integer) As String


        Return MidB(OdzText, Index * 15 - 10, 2)

    End Function

    Public Function zUma3(ByVal Index As Integer) As String


        Return MidB(OdzText, Index * 15 - 7, 2)

    End Function

    Public Function zOdds(ByVal Index As Integer) As String

        Return MidB(OdzText, Index * 15 - 5, 6)

    End Function

    ''' <summary>
    ''' Only No1 and No2 are checked for range and distinctness, and a failed check returns ""
    ''' instead of reading an entry. No3 is passed to Yods as given. Uma2, Uma3, Uma and Odds use
    ''' the same guard.
    ''' </summary>
    Public Function Uma1(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String

        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma1(Yods(No1, No2, No3))
        End If

        Return retText

    End Function

    Public Function Uma2(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String

        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma2(Yods(No1, No2, No3))
        End If

        Return retText

    End Function

    Public Function Uma3(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String

        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma3(Yods(No1, No2, No3))
        End If

        Return retText

    End Function

    Public Function Uma(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String

        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma(Yods(No1, No2, No3))
        End If

        Return retText

    End Function

    Public Function Odds(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String

        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zOdds(Yods(No1, No2, No3))
        End If

        Return retText

    End Function

    Public Function Rank(ByVal Index As Integer) As Integer

        Rank = intVal(OdzNinki(Index))

    End Function

    Public Function RankUma(ByVal Index As Integer) As Integer

        RankUma = intVal(UmaNinki(Index))

    End Function

    Public Function SrtOdds(ByVal Index As Integer) As String

        SrtOdds = Odz(Index).Odds

    End Function

    Public Function SrtUma1(ByVal Index As Integer) As Integer

        SrtUma1 = Odz(Index).Uma1

    End Function

    Public Function SrtUma2(ByVal Index As Integer) As Integer

        SrtUma2 = Odz(Index).Uma2

    End Function

    ''' <summary>
    ''' Maps a trio to its 1-based entry index, assuming entries are ordered by first horse, then
    ''' second, then third. RenStr3 supplies six characters read as three two-digit numbers. The
    ''' offsets of the second and third numbers from the first give the position within the first
    ''' horse's group, and UmaFuk3 adds the groups that come before it.
    ''' </summary>
    Private Function Yods(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As Integer

        Dim RenStr As String
        Dim pUma1 As Integer
        Dim pUma2 As Integer
        Dim pTmp As Integer
        Dim hTmp As Integer
        Dim pyods As Integer

        RenStr = RenStr3(No1, No2, No3)

        If Len(RenStr) <> 6 Then Yods = 0
        pUma1 = Left(RenStr, 2)
        pTmp = Mid(RenStr, 3, 2) - pUma1    'A1
        pUma2 = Right(RenStr, 2) - pUma1     'A2
        hTmp = t - pUma1     'K

        ' For t = 5 and trio 2-3-4: pUma1 = 2, pTmp = 1, pUma2 = 2 and hTmp = 3, so the second
        ' branch gives 2 − 0 − 2 + 1 = 1. Yods is then UmaFuk3(2) + 1 = 7, after the six trios
        ' that start with 1. When the two offsets are equal, neither branch runs and pyods stays
        ' 0.
        If pUma2 < pTmp Then
            pyods = (hTmp - 1) * pUma2 - pUma2 * (pUma2 - 1) / 2 - (hTmp - pUma2) + Math.Abs(pTmp - pUma2)
        ElseIf pUma2 > pTmp Then
            pyods = (hTmp - 1) * pTmp - pTmp * (pTmp - 1) / 2 - (hTmp - pTmp) + Math.Abs(pTmp - pUma2)
        End If

        If pUma1 = 1 Then
            Yods = pyods
        Else
            Yods = UmaFuk3(pUma1) + pyods

        End If

    End Function

    Public Function GetDate() As String

        Return Year() + "/" + Month() + "/" + Day()

    End Function

    Public Function GetDate8() As String

        Return Year() + Month() + Day()

    End Function
    ''' <summary>
    ''' Date8 comes from the Yomi argument, whereas GetDate8 comes from the record's own timestamp.
    ''' </summary>
    Public Function Date8() As String
        Date8 = OdzDate
    End Function

    ''' <summary>
    ''' Concatenates 19 pieces into one fixed-layout line. The pieces include Date8 twice, the
    ''' record date, the course, the year, two-digit Kaiji, Nichi and Race, the HHMM time, the
    ''' widened race names padded by StrFont, a two-digit runner count, the caller's UmaData, a
    ''' number from HyoUma and a closing "z".
    ''' </summary>
    Public Function PAT_50_60(ByVal UmaData As String) As String

        Dim pStr(18) As String

        pStr(0) = Date8()
        pStr(1) = Date8()
        pStr(2) = "00"
        pStr(3) = GetDate8()
        pStr(4) = "00"

        pStr(5) = StrFont(Baba(), 4)
        pStr(6) = Year()
        ' Val turns blank or non-numeric text into 0, so these fields give "00" instead of
        ' failing.
        pStr(7) = (Val(Kaiji())).ToString("00")
        pStr(8) = Val(Nichi()).ToString("00")
        pStr(9) = Val(Race()).ToString("00")

        pStr(10) = "0 "
        pStr(11) = GetOdds()

        pStr(12) = StrFont(StrConv(Hondai(), VbStrConv.Wide), 28)
        pStr(13) = StrFont(StrConv(Sara(), VbStrConv.Wide), 14)
        pStr(14) = StrFont(StrConv(Joken() + Kigo(), VbStrConv.Wide), 50)

        pStr(15) = Val(Tosu()).ToString("00")

        pStr(16) = UmaData

        pStr(17) = StrNumber(GetNumber(HyoUma), 11)
        pStr(18) = "z"

        PAT_50_60 = pStr(0) + pStr(1) + pStr(2) + pStr(3) + pStr(4) + pStr(5) + pStr(6) +
                    pStr(7) + pStr(8) + pStr(9) + pStr(10) + pStr(11) + pStr(12) + pStr(13) +
                    pStr(14) + pStr(15) + pStr(16) + pStr(17) + pStr(18)

    End Function


End Class
