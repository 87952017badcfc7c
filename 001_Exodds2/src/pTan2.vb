' Parses fixed-width text records of pairwise odds data and exposes their fields through small
' accessors. Pat_Odds, Pat_Time and KS_READ each load one record into the shared fields DenBaba,
' DenDate, DenText and OdzText, then set t from Tosu. Every accessor slices those fields, so a
' load must come first, and each new load changes what they all return. OdzText holds t*(t-1)
' twelve-character slots, one per ordered pair of distinct numbers, and Sods locates each slot.
' Odds_Ninki and Odds_Ninki_Sort build the rankings that Rank, RankUma and the Srt accessors read,
' and PAT_50_60 assembles one output line from the parsed fields.
Option Strict Off
Option Explicit On

Imports System.Text

Public Class pTan2
	''' <summary>
	''' One row of the table filled by Odds_Ninki_Sort: the odds text and the two numbers of the
	''' pair it came from.
	''' </summary>
	Private Structure Odz_Srt_Info
		Dim Odds As String
		Dim Uma1 As Integer
		Dim Uma2 As Integer
	End Structure
		
	''' <summary>
	''' Set by a load routine once its file is found; while it is False, KS_READ, OddsTime,
	''' OddsTimeSeries and both ranking routines do nothing or return blank.
	''' </summary>
	Private OdzFile As Boolean
    Private strData As String
    Private DenText As String
	Private DenBaba As String
	Private DenDate As String
    Private OdzDate As String
    Private OdzText As String
    ''' <summary>
    ''' Scratch result shared by several functions; each one resets it before building and returning
    ''' it.
    ''' </summary>
    Private retText As String
    Private i As Integer
	Private j As Integer
    Private k As Integer
    Private u As Integer
    ''' <summary>
    ''' Count parsed from Tosu on each load; it bounds the pair numbers accepted by Uma, Odds and
    ''' Sods and sizes the ranking tables.
    ''' </summary>
    Private t As Integer
    ''' <summary>
    ''' Written by several routines: Pat_Odds leaves its line array's upper bound here, KS_OPEN the
    ''' line count and Odds_Ninki_Sort t*(t-1). Count returns whichever of these ran last.
    ''' </summary>
    Private kz As Integer
	Private OdzNinki() As String
	Private UmaNinki() As String
    Private Odz(153) As Odz_Srt_Info
    Private Srt As Sort
    Private SrtOdz(999, 9) As String
    ''' <summary>
    ''' Lines loaded by KS_OPEN, stored from index 1; index 0 is left unused.
    ''' </summary>
    Private strOdds() As String
	
	Public Sub Pat_Odds(ByVal Yomi As String)
        t = 0
		OdzFile = False
		strData = ""
		DenBaba = ""
		DenDate = ""
        DenText = ""
        OdzText = ""

        ' Characters 3 to 10 of the path string itself, not of the file contents; Date8 and
        ' Date8_PAT return it.
        OdzDate = Mid(Yomi, 3, 8)
		If System.IO.File.Exists(Yomi) Then
			Dim objStream As New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)
			strData = objStream.ReadToEnd


			Dim lines() As String
			lines = Split(strData, vbNewLine)

			kz = lines.GetUpperBound(0)
			strData = lines(kz)
            If (kz > 0) Then
                ' A trailing line break leaves a blank final element, so the line before it is
                ' taken. Only the last record in the file is used.
                If (strData.Trim = "") Then
                    strData = lines(kz - 1)
                End If
            End If

            objStream.Close()
            OdzFile = True
            ' Record layout: 12 characters of DenBaba, 12 of DenDate, 128 of DenText, then 3672
            ' characters of odds slots starting at position 153.
            DenBaba = 受渡.MidB(strData, 1, 12)
            DenDate = 受渡.MidB(strData, 13, 12)
            DenText = 受渡.MidB(strData, 25, 128)
            OdzText = 受渡.MidB(strData, 153, 3672)
            ' This must come after DenBaba is set, because Tosu slices DenBaba.
            t = 受渡.intVal(Tosu)

        End If
	End Sub
	Public Sub Pat_Time(ByVal Yomi As String, ByVal Manual As String)

        ' An empty Manual falls back to taking the file's last record.
        If Manual = "" Then
            Pat_Odds(Yomi)
            Exit Sub
        End If

        t = 0

        OdzFile = False
		strData = ""
		DenBaba = ""
		DenDate = ""
        DenText = ""
        OdzText = ""

        OdzDate = Mid(Yomi, 3, 8)
		If System.IO.File.Exists(Yomi) Then
			Dim objStream As New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)

            Do Until (objStream.EndOfStream)
                Dim stLine As String = objStream.ReadLine
                If Not (stLine.Trim = "") Then

                    strData = stLine
                    ' DenDate is refreshed for each line because Year, Month, Day and GetOdds all
                    ' read it; together they form a 12-character key that is compared as text with
                    ' Manual.
                    DenDate = 受渡.MidB(strData, 13, 12)
                    ' The scan stops at the first non-blank line whose key sorts after Manual and
                    ' keeps that line. On the same day, with Manual ending in 0940, lines at 0930
                    ' and 0945 give the 0945 line. If no line sorts after Manual, the last
                    ' non-blank line is kept.
                    If (Year() & Month() & Day() & GetOdds()) > Manual Then
                        Exit Do
                    End If
                End If
            Loop


			objStream.Close()
			OdzFile = True
			DenBaba = 受渡.MidB(strData, 1, 12)
			DenDate = 受渡.MidB(strData, 13, 12)
			DenText = 受渡.MidB(strData, 25, 128)
			OdzText = 受渡.MidB(strData, 153, 3672)
            t = 受渡.intVal(Tosu)

        End If
	End Sub
    Public Sub KS_OPEN(ByVal Yomi As String)
        k = 0
        kz = 0
        Erase strOdds
        OdzFile = False

        If System.IO.File.Exists(Yomi) Then
            Dim objStream As New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)
            DenText = objStream.ReadToEnd
            ' Counts lines by splitting the whole text; a trailing line break adds an empty
            ' element, so one is taken off.
            kz = DenText.Split(vbNewLine).Length
            If DenText.EndsWith(vbNewLine) Then
                kz -= 1
            End If
            ReDim Preserve strOdds(kz)
            objStream.Close()
            ' The file is opened a second time because ReadToEnd left the first reader at the end.
            objStream = New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)

            Do Until (objStream.EndOfStream)
                k += 1
                strOdds(k) = objStream.ReadLine
            Loop

            objStream.Close()
            OdzFile = True
        End If
    End Sub
    ''' <summary>
    ''' Index is expected in 1..Count; the line is parsed exactly as Pat_Odds parses the last
    ''' record.
    ''' </summary>
    Public Sub KS_READ(ByVal Index As Integer)
        If Not OdzFile Then Exit Sub
        strData = strOdds(Index)
        DenBaba = 受渡.MidB(strData, 1, 12)
        DenDate = 受渡.MidB(strData, 13, 12)
        DenText = 受渡.MidB(strData, 25, 128)
        OdzText = 受渡.MidB(strData, 153, 3672)
        t = 受渡.intVal(Tosu)
    End Sub
    Public Sub KS_Close()
        Erase strOdds
        If OdzFile Then
        End If
    End Sub
    Public Function Count() As Integer
        Return kz
    End Function
	Public Function FileExists() As Boolean
		FileExists = OdzFile
	End Function
	Public Function Baba() As String
		Baba = 受渡.MidB(DenBaba, 1, 4)
	End Function
	Public Function Race() As String
		Race = 受渡.MidB(DenBaba, 5, 2)
	End Function
	Public Function Tosu() As String
		Tosu = 受渡.MidB(DenBaba, 7, 2)
	End Function
	Public Function Kaiji() As String
		Kaiji = 受渡.MidB(DenBaba, 9, 2)
	End Function
	Public Function Nichi() As String
		Nichi = 受渡.MidB(DenBaba, 11, 2)
	End Function
	Public Function Year() As String
		Year = 受渡.MidB(DenDate, 1, 4)
	End Function
	Public Function Month() As String
		Month = 受渡.MidB(DenDate, 5, 2)
	End Function
	Public Function Day() As String
		Day = 受渡.MidB(DenDate, 7, 2)
	End Function
	Public Function Hour() As String
		Hour = 受渡.MidB(DenDate, 9, 2)
	End Function
	Public Function Minute() As String
		Minute = 受渡.MidB(DenDate, 11, 2)
	End Function
	Public Function GetOdds() As String
		GetOdds = Hour() & Minute()
	End Function
	''' <summary>
	''' Returns "1" only when the first DenText character is "1"; any other character gives "0".
	''' </summary>
	Public Function Kakutei() As String
		Kakutei = "0"
		If 受渡.MidB(DenText, 1, 1) = "1" Then Kakutei = "1"
	End Function
	Public Function Hondai() As String
		Hondai = 受渡.MidB(DenText, 2, 30).Trim
	End Function
	Public Function Sara() As String
        Sara = StrConv(受渡.MidB(DenText, 32, 10).Trim, vbWide)
	End Function
	Public Function Kigo() As String
        Kigo = 受渡.MidB(DenText, 42, 16).Trim
	End Function
	''' <summary>
	''' Every branch yields the trimmed 10-character field, so the G1 to G3 cases return the same
	''' text as Case Else.
	''' </summary>
	Public Function Joken() As String
		Select Case Trim(受渡.MidB(DenText, 58, 10))
			Case "G1"
				Joken = "G1"
			Case "G2"
				Joken = "G2"
			Case "G3"
				Joken = "G3"
			Case Else
                Joken = 受渡.MidB(DenText, 58, 10).Trim
		End Select
	End Function
	Public Function Kyori() As String
        Kyori = 受渡.MidB(DenText, 68, 4).Trim
	End Function
	Public Function Turf() As String
        Turf = StrConv(受渡.MidB(DenText, 72, 10).Trim, vbWide)
	End Function
	Public Function Tenki() As String
        Tenki = 受渡.MidB(DenText, 82, 8).Trim
	End Function
	Public Function Jotai() As String
        Jotai = 受渡.MidB(DenText, 90, 12).Trim
	End Function
	Public Function Start() As String
        Start = 受渡.MidB(DenText, 102, 5)
	End Function
	Public Function HyoUma() As String
        HyoUma = 受渡.MidB(DenText, 109, 10)
	End Function
	Public Function Hyo() As String
        Hyo = 受渡.MidB(DenText, 119, 10)
	End Function
	''' <summary>
	''' Removes the colon from Start and left-pads the result to four digits. "9:50 " gives "950"
	''' and then "0950", while "15:40" gives "1540". Any other length yields "0000", and a Start
	''' without a colon yields an empty string.
	''' </summary>
	Public Function Hasou() As String
		retText = ""

        If InStr(Start(), ":") Then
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
        Hasou = retText
	End Function
	''' <summary>
	''' If the date text fails to parse, DenDate1 keeps the default Date value and that date's
	''' weekday is returned. The abbreviation follows the current culture.
	''' </summary>
	Public Function Week() As String
		Dim DenDate1 As Date
        retText = Year() & "/" & Month() & "/" & Day()
		If Date.TryParse(retText, DenDate1) Then
			DenDate1 = Date.Parse((retText))
		End If
		Week = DenDate1.ToString("ddd")
	End Function
	Public Function GetDate() As String
        GetDate = Year() & "/" & Month() & "/" & Day()
	End Function
	Public Function GetDate8() As String
        GetDate8 = Year() & Month() & Day()
	End Function
	Public Function Date8() As String
		Date8 = OdzDate
	End Function
	''' <summary>
	''' Falls back to Sara and Kigo joined by a space when Hondai is blank.
	''' </summary>
	Public Function Label() As String
		If Hondai() = "" Then
			Label = Sara() & " " & Kigo()
		Else
			Label = Hondai()
		End If
	End Function
    ''' <summary>
    ''' A grade comes back only when Joken exactly equals one of the three literal texts; anything
    ''' else, including a bare "G1", returns an empty string.
    ''' </summary>
    Public Function Grade() As String
        retText = ""
        Dim JokenText As String = Joken()

        If JokenText = "G1 ｵｰﾌﾟﾝ" Then
            retText = "G1"
        ElseIf JokenText = "G2 ｵｰﾌﾟﾝ" Then
            retText = "G2"
        ElseIf JokenText = "G3 ｵｰﾌﾟﾝ" Then
            retText = "G3"
        End If
        Return retText
    End Function
    ''' <summary>
    ''' A record with Kakutei "1" shows the literal 確定 instead of a time, even when OdzFile is
    ''' False.
    ''' </summary>
    Public Function OddsTime() As String
        retText = ""

        If Kakutei() = "1" Then
            retText = "確定"
        Else
            If OdzFile Then
                retText = Hour() & ":" & Minute()
            End If
        End If
        OddsTime = retText
    End Function
    Public Function OddsTimeSeries() As String
        retText = ""

        If OdzFile Then
            retText = Hour() & ":" & Minute()
        End If
        OddsTimeSeries = retText
    End Function
    ''' <summary>
    ''' For each number i from 1 to t, sums its odds against every other j. Blank slots are skipped
    ''' and a zero is counted as 99999.9. For example, with t = 3, Odds(1,2) = "12.5" and Odds(1,3)
    ''' = "0.0" give 100012.4. Column 1 holds the sum and column 2 holds i.
    ''' </summary>
    Public Sub Odds_Ninki()
		Dim Odds2 As Double
		Dim OddsSum As Double

        If OdzFile Then
            Erase SrtOdz
			ReDim SrtOdz(t, 2)

            Srt = New Sort
            For i = 1 To t
                For j = 1 To t
                    If i <> j AndAlso Odds(i, j).Trim <> "" Then
                        If Val(Odds(i, j)) = 0 Then
                            Odds2 = 99999.9
                        Else
                            Odds2 = Val(Odds(i, j))
                        End If
                        OddsSum = OddsSum + Odds2
                    End If
                Next
                SrtOdz(i, 1) = CStr(OddsSum)
                SrtOdz(i, 2) = CStr(i)
                OddsSum = 0
            Next
            ' Once Sort_Min has reordered the rows by column 1, row position i is taken as the
            ' rank. OdzNinki maps a number to its rank, and UmaNinki maps a rank back to its
            ' number.
            Srt.Sort_Min(SrtOdz, t, 1, 2)
            ReDim OdzNinki(t)
            ReDim UmaNinki(t)
            For i = 1 To t
                OdzNinki(CInt(SrtOdz(i, 2))) = CStr(i)
                UmaNinki(i) = SrtOdz(i, 2)
            Next
            Srt = Nothing
        End If
    End Sub
    Public Sub Odds_Ninki_Sort()
        If OdzFile = False Then Exit Sub
        Erase Odz
        Erase SrtOdz
        Srt = New Sort
        ' One slot per ordered pair of distinct numbers. For example, t = 18 gives 306 slots,
        ' which at 12 characters each fill the 3672 characters of OdzText.
        kz = t * (t - 1)
        ReDim SrtOdz(kz, 3)
        ReDim Odz(kz)

        ' Pairs whose odds read as zero get 99999.9, so they sort last.
        For i = 1 To kz
            If Val(zOdds(i)) = 0 Then
                SrtOdz(i, 1) = "99999.9"
            Else
                ' Val().ToString normalises the slot text, so "  12.5" becomes "12.5".
                SrtOdz(i, 1) = Val(zOdds(i)).ToString
            End If
            ' The numbers come from the slot text itself, not from i.
            SrtOdz(i, 2) = zUma1(i)
            SrtOdz(i, 3) = zUma2(i)
        Next
        Srt.Sort_Min(SrtOdz, kz, 1, 3)
        For i = 1 To kz
            Odz(i).Odds = SrtOdz(i, 1)
            Odz(i).Uma1 = SrtOdz(i, 2)
            Odz(i).Uma2 = SrtOdz(i, 3)
        Next
        Srt = Nothing
    End Sub
    Public Function zUma(ByVal Index As Integer) As String
        zUma = zUma1(Index) & "-" & zUma2(Index)
    End Function
    ''' <summary>
    ''' Slot Index covers characters Index*12-11 to Index*12. zUma1 reads 2 characters at offset 2,
    ''' zUma2 reads 2 at offset 5 and zOdds reads 6 at offset 7; for slot 2 these are characters
    ''' 14-15, 17-18 and 19-24.
    ''' </summary>
    Public Function zUma1(ByVal Index As Integer) As String
        zUma1 = 受渡.MidB(OdzText, Index * 12 - 10, 2)
    End Function
    Public Function zUma2(ByVal Index As Integer) As String
        zUma2 = 受渡.MidB(OdzText, Index * 12 - 7, 2)
    End Function
    Public Function zOdds(ByVal Index As Integer) As String
        zOdds = 受渡.MidB(OdzText, Index * 12 - 5, 6)
    End Function
    ''' <summary>
    ''' Equal or out-of-range numbers return an empty string before Sods is called, so Sods never
    ''' yields slot 0 from these accessors.
    ''' </summary>
    Public Function Uma1(ByVal No1 As Integer, ByVal No2 As Integer) As String
		If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
		Else
            retText = zUma1(Sods(No1, No2))
		End If
		
		Uma1 = retText
	End Function
	Public Function Uma2(ByVal No1 As Integer, ByVal No2 As Integer) As String
		If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
		Else
            retText = zUma2(Sods(No1, No2))
		End If
		
		Uma2 = retText
	End Function
	Public Function Uma(ByVal No1 As Integer, ByVal No2 As Integer) As String
		If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma(Sods(No1, No2))
        End If

        Uma = retText
	End Function
	''' <summary>
	''' With t = 18, Odds(2,1) maps through Sods to slot 18 and reads characters 211 to 216 of
	''' OdzText.
	''' </summary>
	Public Function Odds(ByVal No1 As Integer, ByVal No2 As Integer) As String
		If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zOdds(Sods(No1, No2))
        End If

        Odds = retText
	End Function
	''' <summary>
	''' Only meaningful after Odds_Ninki; Index is a number from 1 to t, and the result is its rank
	''' position.
	''' </summary>
	Public Function Rank(ByVal Index As Integer) As Integer
        Rank = 受渡.intVal(OdzNinki(Index))
    End Function
    Public Function RankUma(ByVal Index As Integer) As Integer
        RankUma = 受渡.intVal(UmaNinki(Index))
    End Function
    ''' <summary>
    ''' Only meaningful after Odds_Ninki_Sort; Index runs from 1 to t*(t-1) in sorted order.
    ''' </summary>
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
    ''' Maps an ordered pair to its 1-based slot, row by row with the diagonal skipped, so row Uma1
    ''' starts at (Uma1-1)*(t-1)+1. With t = 18, (1,2) gives 1, (1,18) gives 17, (2,1) gives 18,
    ''' (2,3) gives 19 and (18,17) gives 306. Equal numbers give 0.
    ''' </summary>
    Private Function Sods(ByVal Uma1 As Integer, ByVal Uma2 As Integer) As Integer
		If Uma2 < Uma1 Then
            Sods = Uma1 * (t - 1) - (t - 1) + Uma2
        ElseIf Uma2 > Uma1 Then
            Sods = Uma1 * (t - 1) - t + Uma2
        Else
            Sods = 0
		End If
	End Function
	Public Function GetDate_PAT() As String
		
		GetDate_PAT = Year() & "/" & Month() & "/" & Day()
	End Function
	Public Function GetDate8_PAT() As String
		
		GetDate8_PAT = Year() & Month() & Day()
	End Function
	Public Function Date8_PAT() As String
		
		Date8_PAT = OdzDate
	End Function
	''' <summary>
	''' Concatenates in order: Date8 twice, "00", GetDate8, "00", Baba at width 4, Year, then Kaiji,
	''' Nichi and Race as two digits ("3" becomes "03"). Next come "0 ", the Hour and Minute from
	''' GetOdds, and the wide-converted Hondai, Sara and Joken&amp;Kigo at widths 28, 14 and 50. The
	''' line ends with Tosu as two digits, UmaData, the HyoUma number at width 11 and a closing "z".
	''' </summary>
	Public Function PAT_50_60(ByVal UmaData As String) As String
		PAT_50_60 = Date8() & Date8() & "00" & GetDate8() & "00" & 受渡.StrFont(Baba(), 4) & Year() & Val(Kaiji()).ToString("00") & Val(Nichi()).ToString("00") & Val(Race()).ToString("00") & "0 " & GetOdds() & 受渡.StrFont(StrConv(Hondai(), vbWide), 28) & 受渡.StrFont(StrConv(Sara(), vbWide), 14) & 受渡.StrFont(StrConv(Joken() & Kigo(), vbWide), 50) & Val(Tosu()).ToString("00") & UmaData & 受渡.StrNumber(関数.GetNumber(HyoUma()), 11) & "z"
    End Function
    Public Sub Odds_Rtd(ByVal Yomi As String)
    End Sub
End Class
