' Parses fixed-width odds records, one record per text line, into a header and a long block of
' 17-character entries, each holding three two-digit numbers and an 8-character odds value. A
' record is loaded in one of three ways: Pat_Odds takes the file's last nonblank line, Pat_Time
' takes the first line whose timestamp passes a cutoff, and KS_OPEN buffers every line so that
' KS_READ can parse one by index. Every loader refills the same fields (DenBaba, DenDate, DenText,
' OdzText, t), and all accessors read those fields, so they describe whichever record was loaded
' last. Odds_Ninki and Odds_Ninki_Sort build ranked tables from the loaded entries, and Rank,
' RankUma and the Srt accessors read those tables, so a loader must run before them.
Option Strict Off
Option Explicit On
Public Class pTan3

    ''' <summary>
    ''' One row of the table built by Odds_Ninki_Sort. Under Option Strict Off the two-digit number
    ''' strings such as "07" are converted to Integer 7 when assigned to the Uma fields.
    ''' </summary>
    Private Structure Odz_Srt_Info
        Dim Odds As String
        Dim Uma1 As Integer
        Dim Uma2 As Integer
        Dim Uma3 As Integer
    End Structure

    ''' <summary>
    ''' Set True only after a file was found and read; Odds_Ninki, Odds_Ninki_Sort, KS_READ and the
    ''' time functions check it before using the parsed fields.
    ''' </summary>
    Dim OdzFile As Boolean
    Dim strData As String

    Dim DenText As String
    Dim DenBaba As String
    Dim DenDate As String
    Dim OdzDate As String
    Dim OdzText As String
    Dim retText As String

    ''' <summary>
    ''' Class-level loop counters: i and j are reused by the ranking routines, and k counts lines in
    ''' KS_OPEN.
    ''' </summary>
    Dim i, j, k As Integer
    ''' <summary>
    ''' t is the entry count parsed from Tosu by each loader, and it bounds every index calculation.
    ''' kz is shared: it holds the line count after KS_OPEN, but the combination count after
    ''' Odds_Ninki_Sort, and Count returns whichever was set last.
    ''' </summary>
    Dim u, t, kz As Integer
    ''' <summary>
    ''' Indexed by entry number, giving that entry's rank as text; filled by Odds_Ninki.
    ''' </summary>
    Dim OdzNinki() As String
    ''' <summary>
    ''' Indexed by rank position, giving the entry number at that position; filled by Odds_Ninki.
    ''' </summary>
    Dim UmaNinki() As String
    ''' <summary>
    ''' The starting size is replaced by ReDim in Odds_Ninki_Sort, which gives it one row per
    ''' combination.
    ''' </summary>
    Dim Odz(153) As Odz_Srt_Info
    Dim Srt As Sort
    ''' <summary>
    ''' Sort buffer passed to Srt.Sort_Min; each ranking routine reallocates it to its own shape
    ''' before use.
    ''' </summary>
    Dim SrtOdz(4999, 9) As String

    ''' <summary>
    ''' Filled by KS_OPEN from index 1 upward; index 0 is left unused.
    ''' </summary>
    Dim strOdds() As String
    ' **************************************************
    ' ***** オッズデータの読込み                    *****
    ' **************************************************
    Public Sub Pat_Odds(ByVal Yomi As String)
        ' Resets every parsed field first, so a missing file leaves OdzFile False and t at 0
        ' rather than keeping data from an earlier record.
        t = 0
        OdzFile = False
        strData = ""

        DenBaba = ""
        DenDate = ""
        DenText = ""
        OdzText = ""

        ' Taken from characters 3 to 10 of the path string itself, not from the file contents, so
        ' Date8 depends on the form of the path the caller passes.
        OdzDate = Mid$(Yomi, 3, 8)

        If System.IO.File.Exists(Yomi) Then
            Dim objA As New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)
            strData = objA.ReadToEnd()

            Dim strLine As String() = Split(strData, vbCrLf)
            kz = strLine.GetUpperBound(0)
            ' When the file ends with a line break, the last split piece is blank and the line
            ' before it is used. Only one step back is taken, and a single-piece file uses that
            ' piece as is.
            strData = strLine(kz)
            If kz > 0 Then
                If strData.Trim = "" Then
                    strData = strLine(kz - 1)
                End If
            End If

            objA.Close()
            OdzFile = True

            ' Record layout by position: 1 to 12 is the header block, 13 to 24 the timestamp, 25
            ' to 152 the description, and 153 onward the entries. 83232 is 4896 entries of 17
            ' characters, which equals 18*17*16.
            DenBaba = MidB(strData, 1, 12)
            DenDate = MidB(strData, 13, 12)
            DenText = MidB(strData, 25, 128)
            OdzText = MidB(strData, 153, 83232)

            t = intVal(Tosu())
        End If
    End Sub
    ' **************************************************
    Public Sub Pat_Time(ByVal Yomi As String, ByVal Manual As String)
        ' An empty Manual falls back to the last-record behaviour of Pat_Odds.
        Dim D As String

        If Manual = "" Then
            Call Pat_Odds(Yomi)
            Exit Sub
        End If
        t = 0
        OdzFile = False
        strData = ""

        DenBaba = ""
        DenDate = ""
        DenText = ""
        OdzText = ""

        OdzDate = Mid$(Yomi, 3, 8)
        If System.IO.File.Exists(Yomi) Then
            Dim Read As New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)
            Do Until Read.EndOfStream
                D = Read.ReadLine()
                If D.Trim <> "" Then
                    strData = D
                    DenDate = MidB(strData, 13, 12)

                    ' Builds a twelve-character year-month-day-hour-minute string and compares it
                    ' as text with Manual, which only orders correctly when both have the same
                    ' fixed-width digit form. The loop stops on the first line later than Manual,
                    ' and that line stays in strData. If no line is later, the last nonblank line
                    ' is used.
                    If Year() & Month() & Day() & GetOdds() > Manual Then
                        Exit Do
                    End If
                End If
            Loop
            Read.Close()
            OdzFile = True

            DenBaba = MidB(strData, 1, 12)
            DenDate = MidB(strData, 13, 12)
            DenText = MidB(strData, 25, 128)
            OdzText = MidB(strData, 153, 83232)

            t = intVal(Tosu())
        End If
    End Sub

    ''' <summary>
    ''' The file is read twice: first to size strOdds from the number of line pieces (less one for a
    ''' trailing line break), then line by line to fill it from index 1. Only after this call are
    ''' the rows ready for KS_READ with indexes from 1 to Count().
    ''' </summary>
    Public Sub KS_OPEN(ByVal Yomi As String)
        k = 0
        kz = 0
        Erase strOdds
        OdzFile = False
        If System.IO.File.Exists(Yomi) Then
            Dim objA As New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)
            DenText = objA.ReadToEnd()
            Dim lines() As String = DenText.Split(vbCrLf)
            kz = lines.Length
            If DenText.EndsWith(vbCrLf) Then kz -= 1
            ReDim Preserve strOdds(kz)

            objA.Close()
            objA = New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)
            Do Until objA.EndOfStream
                k = k + 1
                strOdds(k) = objA.ReadLine()
            Loop
            objA.Close()
            OdzFile = True
        End If
    End Sub
    ''' <summary>
    ''' Parses the buffered line with the same field offsets as Pat_Odds, replacing whatever record
    ''' was loaded before.
    ''' </summary>
    Public Sub KS_READ(ByVal Index As Integer)
        If OdzFile Then
            strData = strOdds(Index)
            DenBaba = MidB(strData, 1, 12)
            DenDate = MidB(strData, 13, 12)
            DenText = MidB(strData, 25, 128)
            OdzText = MidB(strData, 153, 83232)
            t = intVal(Tosu())
        End If
    End Sub
    Public Sub KS_Close()
        ' OdzFile is left as it was, so it still reads True after the buffer is erased.
        Erase strOdds
        If OdzFile Then
        End If
    End Sub
    ' **************************************************
    Public Function Count() As Integer
        Count = kz
    End Function
    ' **************************************************
    Public Function FileExists() As Boolean
        FileExists = OdzFile
    End Function
    ' **************************************************
    Public Function Baba() As String
        Baba = MidB(DenBaba, 1, 4)
    End Function
    ' **************************************************
    Public Function Race() As String
        Race = MidB(DenBaba, 5, 2)
    End Function
    ' **************************************************
    Public Function Tosu() As String
        Tosu = MidB(DenBaba, 7, 2)
    End Function
    ' **************************************************
    Public Function Kaiji() As String
        Kaiji = MidB(DenBaba, 9, 2)
    End Function
    ' **************************************************
    Public Function Nichi() As String
        Nichi = MidB(DenBaba, 11, 2)
    End Function
    ' **************************************************
    Public Function Year() As String
        Year = MidB(DenDate, 1, 4)
    End Function
    ' **************************************************
    Public Function Month() As String
        Month = MidB(DenDate, 5, 2)
    End Function
    ' **************************************************
    Public Function Day() As String
        Day = MidB(DenDate, 7, 2)
    End Function
    ' **************************************************
    Public Function Hour() As String
        Hour = MidB(DenDate, 9, 2)
    End Function
    ' **************************************************
    Public Function Minute() As String
        Minute = MidB(DenDate, 11, 2)
    End Function
    ' **************************************************
    Public Function GetOdds() As String
        GetOdds = Hour() & Minute()
    End Function
    ' **************************************************
    Public Function Kakutei() As String
        Kakutei = "0"
        ' Returns "1" only when the first description character is exactly "1"; any other value
        ' gives "0".
        If MidB(DenText, 1, 1) = "1" Then Kakutei = "1"
    End Function
    ' **************************************************
    Public Function Hondai() As String
        Hondai = MidB(DenText, 2, 30).Trim
    End Function
    ' **************************************************
    Public Function Sara() As String
        ' StrConv with VbStrConv.Wide turns half-width characters into full-width ones.
        Sara = StrConv(MidB(DenText, 32, 10).Trim, VbStrConv.Wide)
    End Function
    ' **************************************************
    Public Function Kigo() As String
        Kigo = MidB(DenText, 42, 16).Trim
    End Function
    ' **************************************************
    Public Function Joken() As String
        Dim Temp As String

        Temp = Trim(MidB(DenText, 58, 10))
        ' The three open grade labels are shortened to G1, G2 and G3; any other value is returned
        ' trimmed as it stands.
        If Temp = "G1 ｵｰﾌﾟﾝ" Then
            Joken = "G1"
        ElseIf Temp = "G2 ｵｰﾌﾟﾝ" Then
            Joken = "G2"
        ElseIf Temp = "G3 ｵｰﾌﾟﾝ" Then
            Joken = "G3"
        Else
            Joken = MidB(DenText, 58, 10).Trim
        End If
    End Function
    ' **************************************************
    Public Function Kyori() As String
        Kyori = MidB(DenText, 68, 4).Trim
    End Function
    ' **************************************************
    Public Function Turf() As String
        Turf = StrConv(MidB(DenText, 72, 10).Trim, VbStrConv.Wide)
    End Function
    ' **************************************************
    Public Function Tenki() As String
        Tenki = MidB(DenText, 82, 8).Trim
    End Function
    ' **************************************************
    Public Function Jotai() As String
        Jotai = MidB(DenText, 90, 12).Trim
    End Function
    ' **************************************************
    Public Function Start() As String
        Start = MidB(DenText, 102, 5)
    End Function
    ' **************************************************
    Public Function HyoUma() As String
        HyoUma = MidB(DenText, 109, 10)
    End Function
    ' **************************************************
    Public Function Hyo() As String
        Hyo = MidB(DenText, 119, 10)
    End Function
    ' **************************************************
    Public Function Hasou() As String
        ' Start is a 5-character time such as " 9:30". The colon is removed and the result is
        ' trimmed, giving "930", which is padded to "0930". A 4-digit result passes unchanged, and
        ' any other length becomes "0000". With no colon, InStr gives 0 and "" is returned.
        retText = ""
        If InStr(Start(), ":") <> Nothing Then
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
    ' **************************************************
    Public Function Week() As String
        Dim d As Date

        ' If the date text does not parse, d keeps its default value and the weekday of that
        ' default is returned. The "ddd" format gives the abbreviated day name in the current
        ' culture.
        retText = Year() & "/" & Month() & "/" & Day()
        If Date.TryParse(retText, d) Then
            d = Date.Parse(retText)
        End If
        Return d.ToString("ddd")
    End Function
    ' **************************************************
    Public Function Label() As String
        ' Falls back to Sara and Kigo joined by a space when Hondai is blank.
        If Hondai() = "" Then
            Label = Sara() & " " & Kigo()
        Else
            Label = Hondai()
        End If
    End Function
    ' **************************************************
    Public Function Grade() As String
        Dim Temp As String

        retText = ""
        ' Unlike Joken, returns "" for anything other than the three open grade labels.
        Temp = Trim(MidB(DenText, 58, 10))
        If Temp = "G1 ｵｰﾌﾟﾝ" Then
            retText = "G1"
        ElseIf Temp = "G2 ｵｰﾌﾟﾝ" Then
            retText = "G2"
        ElseIf Temp = "G3 ｵｰﾌﾟﾝ" Then
            retText = "G3"
        End If

        Return retText
    End Function
    ' **************************************************
    Public Function OddsTime() As String
        retText = ""
        ' A record whose Kakutei flag is "1" shows the literal label instead of a time;
        ' OddsTimeSeries always shows the time.
        Select Case Kakutei()
            Case "1"
                retText = "確定"
            Case Else
                If OdzFile Then retText = Hour() & ":" & Minute()
        End Select
        Return retText
    End Function
    ' **************************************************
    Public Function OddsTimeSeries() As String
        retText = ""
        If OdzFile Then retText = Hour() & ":" & Minute()
        Return retText
    End Function
    ' **************************************************
    Public Sub Odds_Ninki(ByVal Axis As Integer)
        ' For each entry i, sums the odds of every triple that starts with Axis and has i second,
        ' counting a zero or non-numeric odds value as 99999.9. The row for i = Axis never meets
        ' the inner condition, so its total is 0. After Sort_Min reorders the rows, the row at
        ' position i holds rank i.
        Dim OddsTerm, Total As Double
        Dim OddsVal As Double
        If OdzFile = False Then : Exit Sub : End If

        SrtOdz = Nothing
        ReDim SrtOdz(t, 2)
        Srt = New Sort
        For i = 1 To t
            For j = 1 To t
                If Axis <> i And Axis <> j And i <> j Then
                    OddsVal = Val(Odds(Axis, i, j))
                    If OddsVal = 0 Then
                        OddsTerm = 99999.9
                    Else
                        OddsTerm = OddsVal
                    End If
                    Total = Total + OddsTerm

                    If Odds(i, j, k).Trim <> "" Then
                    End If
                End If
            Next j
            SrtOdz(i, 1) = Total
            SrtOdz(i, 2) = i
            Total = 0
        Next i
        Srt.Sort_Min(SrtOdz, t, 1, 2)

        ReDim OdzNinki(t)
        ReDim UmaNinki(t)

        For i = 1 To t
            ' OdzNinki maps an entry number to its rank, and UmaNinki maps a rank to its entry
            ' number; Rank and RankUma read them in those two directions.
            OdzNinki(SrtOdz(i, 2)) = CStr(i)
            UmaNinki(i) = SrtOdz(i, 2)
        Next i
        Srt = Nothing
    End Sub
    Public Sub Odds_Ninki_Sort()
        If OdzFile = False Then : Exit Sub : End If

        Erase Odz
        SrtOdz = Nothing
        Srt = New Sort

        ' Number of ordered triples of distinct entries: for t = 18 this is 18*17*16 = 4896, which
        ' matches the 4896 entry slots in OdzText.
        kz = t * (t - 1) * (t - 2)
        ReDim SrtOdz(kz, 4)
        ReDim Odz(kz)
        For i = 1 To kz
            ' Combinations whose odds are zero or non-numeric get 99999.9, so they sort last.
            Dim OddsVal As Double = Val(zOdds(i))
            If OddsVal = 0 Then
                SrtOdz(i, 1) = "99999.9"
            Else
                SrtOdz(i, 1) = Val(zOdds(i)).ToString()
            End If
            SrtOdz(i, 2) = zUma1(i)
            SrtOdz(i, 3) = zUma2(i)
            SrtOdz(i, 4) = zUma3(i)
        Next i
        ' Sorts all four columns together so that each odds value keeps its three numbers. The
        ' sorted rows are then copied into Odz for SrtOdds, SrtUma1 and SrtUma2.
        Srt.Sort_Min(SrtOdz, kz, 1, 4)
        For i = 1 To kz
            Odz(i).Odds = SrtOdz(i, 1)
            Odz(i).Uma1 = SrtOdz(i, 2)
            Odz(i).Uma2 = SrtOdz(i, 3)
            Odz(i).Uma3 = SrtOdz(i, 4)
        Next i
        Srt = Nothing
    End Sub
    ' **************************************************
    ' ***** オッズデータから馬番の取出し(8桁の生デー  *****
    ' ***** タより1~5番目までの３桁連結番号)          *****
    ' **************************************************
    Public Function zUma(ByVal Index As Integer) As String
        zUma = zUma1(Index) & "-" & zUma2(Index) & "-" & zUma3(Index)
    End Function
    ' **************************************************
    ' ***** オッズデータから馬番の取出し(8桁の生デー  *****
    ' ***** タより1~2番目)                            *****
    ' **************************************************
    Public Function zUma1(ByVal Index As Integer) As String
        ' Entry Index starts at position Index*17-16. The three numbers sit at offsets +1, +4 and
        ' +7 and the 8-character odds at +9. For Index 1 that is positions 2, 5, 8 and 10 to 17.
        zUma1 = MidB(OdzText, Index * 17 - 15, 2)
    End Function
    ' **************************************************
    ' ***** オッズデータから馬番の取出し(8桁の生デー  *****
    ' ***** タより2~5番目)                            *****
    ' **************************************************
    Public Function zUma2(ByVal Index As Integer) As String
        zUma2 = MidB(OdzText, Index * 17 - 12, 2)
    End Function
    ' **************************************************
    ' ***** オッズデータから馬番の取出し(8桁の生デー  *****
    ' ***** タより5~8番目)                            *****
    ' **************************************************
    Public Function zUma3(ByVal Index As Integer) As String
        zUma3 = MidB(OdzText, Index * 17 - 9, 2)
    End Function
    ' **************************************************
    Public Function zOdds(ByVal Index As Integer) As String
        zOdds = MidB(OdzText, Index * 17 - 7, 8)
    End Function
    ' **************************************************
    Public Function Uma1(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String
        ' Only No1 and No2 are range-checked, and they must differ. No3 goes to Tods as given.
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma1(Tods(No1, No2, No3))
        End If
        Return retText
    End Function
    ' **************************************************
    Public Function Uma2(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma2(Tods(No1, No2, No3))
        End If
        Return retText
    End Function
    ' **************************************************
    Public Function Uma3(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma3(Tods(No1, No2, No3))
        End If
        Return retText
    End Function
    ' **************************************************
    Public Function Uma(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma(Tods(No1, No2, No3))
        End If
        Return retText
    End Function
    ' **************************************************
    Public Function Odds(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zOdds(Tods(No1, No2, No3))
        End If
        Return retText
    End Function
    ' **************************************************
    Public Function Rank(ByVal Index As Integer) As Integer
        Rank = intVal(OdzNinki(Index))
    End Function
    ' **************************************************
    Public Function RankUma(ByVal Index As Integer) As Integer
        RankUma = intVal(UmaNinki(Index))
    End Function
    ' **************************************************
    Public Function SrtOdds(ByVal Index As Integer) As String
        SrtOdds = Odz(Index).Odds
    End Function
    ' **************************************************
    Public Function SrtUma1(ByVal Index As Integer) As Integer
        SrtUma1 = Odz(Index).Uma1
    End Function
    ' **************************************************
    Public Function SrtUma2(ByVal Index As Integer) As Integer
        SrtUma2 = Odz(Index).Uma2
    End Function
    ' **************************************************
    Private Function Tods(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As Integer
        ' Maps an ordered triple to its 1-based entry index. Entries are grouped by No1 in blocks
        ' of (t-1)(t-2), then by No2 in runs of t-2, then by No3. No2 and No3 are each shifted
        ' down by one when they exceed No1.
        Dim UB As Integer
        Dim UC As Integer
        Dim UT As Integer

        Select Case No1
            Case 1
                UB = 0
            Case Else
                UB = (t - 1) * (t - 2) * (No1 - 1)
        End Select
        ' UC is the position of No2 among the t-1 numbers other than No1.
        If No1 < No2 Then
            UC = No2 - 1
        Else
            UC = No2
        End If
        If No1 < No3 Then
            UT = No3 - 1
        Else
            UT = No3
        End If

        ' When UT is past UC it is shifted down one more, so No3 skips No2 as well. For t = 18:
        ' (1,2,3) gives 0*16+2-1 = 1, (1,3,2) gives 1*16+1 = 17, and (2,1,3) gives 272+1 = 273. A
        ' UT equal to UC gives 0.
        If UT < UC Then
            Tods = UC * (t - 2) - (t - 2) + UT + UB
        ElseIf UT > UC Then
            Tods = UC * (t - 2) - (t - 1) + UC + UT - UC + UB
        Else
            Tods = 0
        End If

    End Function
    ' **************************************************
    ' **** 日付データを取り出す                      ***
    ' **************************************************
    Public Function GetDate() As String
        GetDate = Year() & "/" & Month() & "/" & Day()
    End Function
    ' **************************************************
    Public Function GetDate8() As String
        GetDate8 = Year() & Month() & Day()
    End Function

    Public Function Date8() As String
        Date8 = OdzDate
    End Function
    ' **************************************************
    Public Function PAT60(ByVal UmaData As String) As String
        ' Joins the header fields into one line: the path date twice, the record date, the course
        ' field padded to 4, and the year. Kaiji, Nichi and Race follow as two digits (a Race of
        ' "5 " becomes "05"), then the hhmm time, the full-width title fields padded to 28, 14 and
        ' 50, the two-digit Tosu, the caller's UmaData, HyoUma through StrNumber to 11, and a
        ' closing "z".
        PAT60 = Date8() _
              & Date8() _
              & "00" _
              & GetDate8() _
              & "00" _
              & StrFont(Baba(), 4) _
              & Year() _
              & Val(Kaiji()).ToString("00") _
              & Val(Nichi()).ToString("00") _
              & Val(Race()).ToString("00") _
              & "0 " _
              & GetOdds() _
              & StrFont(StrConv(Hondai(), VbStrConv.Wide), 28) _
              & StrFont(StrConv(Sara(), VbStrConv.Wide), 14) _
              & StrFont(StrConv(Joken() & Kigo(), VbStrConv.Wide), 50) _
              & Val(Tosu()).ToString("00") _
              & UmaData _
              & StrNumber(Format(HyoUma(), "0"), 11) _
              & "z"

    End Function
    ' **************************************************
    Public Sub Odds_Rtd(ByVal Yomi As String)

    End Sub
End Class
