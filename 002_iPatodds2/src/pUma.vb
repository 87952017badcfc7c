' Reads one fixed-layout record from the file "<Yomi>.uma" and exposes its slices as string
' accessors, pair odds looked up through a triangular index, popularity rankings and fixed-format
' output lines. Pat_Odds or Pat_Time must run first: they fill DenBaba, DenDate, DenText and
' OdzText and set t, and every accessor reads those shared fields. Odds_Ninki must run before Rank
' and RankUma, and Odds_Ninki_Sort before SrtOdds, SrtUma1 and SrtUma2. Under Option Compare Text,
' string equality and ordering tests in this file ignore case.
Option Compare Text

Imports System.IO

Public Class pUma
    ''' <summary>
    ''' Set True only when the .uma file existed and was read; Odds_Ninki, Odds_Ninki_Sort and
    ''' OddsTime do nothing or return blank while it is False.
    ''' </summary>
    Private OdzFile As Boolean
    Private strData As String
    Private DenText As String
    Private DenBaba As String
    Private DenDate As String
    ''' <summary>
    ''' Characters 3 to 10 of the Yomi argument, kept apart from the file content and returned by
    ''' Date8.
    ''' </summary>
    Private OdzDate As String
    ''' <summary>
    ''' Pair block of 1836 positions, read as 153 records of 12 positions each by zUma1, zUma2 and
    ''' zOdds.
    ''' </summary>
    Private OdzText As String
    ''' <summary>
    ''' Shared scratch result, overwritten by several accessors on every call.
    ''' </summary>
    Private retText As String
    Private i As Integer
    Private j As Integer
    Private k As Integer
    Private u As Integer
    ''' <summary>
    ''' Count read from Tosu when a record loads; entry numbers 1 to t bound every pair lookup and
    ''' ranking loop.
    ''' </summary>
    Private t As Integer
    Private kz As Integer
    ''' <summary>
    ''' OdzNinki maps entry number to rank and UmaNinki maps rank to entry number; both are filled
    ''' by Odds_Ninki.
    ''' </summary>
    Private OdzNinki() As String
    Private UmaNinki() As String
    ''' <summary>
    ''' Pairs in sorted order, sized for the 153-record maximum until Odds_Ninki_Sort resizes it to
    ''' the actual pair count.
    ''' </summary>
    Private Odz(153) As Odz_Srt_Info
    Private Srt As Sort
    ''' <summary>
    ''' Work table for Sort_Min; rows start at 1, and row 0 and column 0 are unused.
    ''' </summary>
    Private SrtOdz(999, 9) As String
    Private strOdds() As String

    Private Structure Odz_Srt_Info
        Dim Odds As String
        Dim Uma1 As Integer
        Dim Uma2 As Integer
    End Structure

    ''' <summary>
    ''' Loads the last line of the file. A trailing CRLF leaves an empty final element after Split,
    ''' so one blank last element is skipped.
    ''' </summary>
    Sub Pat_Odds(Yomi As String)

        t = 0
        OdzFile = False
        strData = ""
        DenBaba = ""
        DenDate = ""
        DenText = ""
        OdzText = ""

        OdzDate = Mid$(Yomi, 3, 8)

        If File.Exists(Yomi & ".uma") Then
            Dim F As New StreamReader(Yomi & ".uma", System.Text.Encoding.Default)

            strData = F.ReadToEnd()
            Dim str As String() = Split(strData, vbCrLf)
            kz = str.GetUpperBound(0)
            strData = str(kz)

            If kz > 0 Then If strData.Trim = "" Then strData = str(kz - 1)

            F.Close()

            OdzFile = True

            ' Record layout by MidB position: 1-12 header, 13-24 timestamp, 25-152 race text, 153
            ' onward the pair block.
            DenBaba = MidB(strData, 1, 12)
            DenDate = MidB(strData, 13, 12)
            DenText = MidB(strData, 25, 128)
            OdzText = MidB(strData, 153, 1836)
            t = intVal(Tosu)

        End If
    End Sub

    ''' <summary>
    ''' With a blank Manual this is Pat_Odds. Otherwise it scans non-blank lines in order and stops
    ''' at the first one whose date and time sorts after Manual, using that line. When no line does,
    ''' the last non-blank line is used.
    ''' </summary>
    Sub Pat_Time(Yomi As String, Manual As String)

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

        OdzDate = Mid$(Yomi, 3, 8)

        If File.Exists(Yomi & ".uma") Then
            Dim F As New StreamReader(Yomi & ".uma", System.Text.Encoding.Default)

            While Not F.EndOfStream
                Dim Tmp As String = F.ReadLine
                If Tmp.Trim <> "" Then
                    strData = Tmp
                    DenDate = MidB(strData, 13, 12)
                    ' Compares yyyyMMdd & HHmm as text, e.g. "202301011530" > "202301011500", so
                    ' Manual must use the same 12-character form.
                    If Year() & Month() & Day() & GetOdds() > Manual Then Exit While
                End If
            End While

            F.Close()

            ' Set even when every line was blank, which leaves all fields and t empty or zero.
            OdzFile = True

            DenBaba = MidB(strData, 1, 12)
            DenDate = MidB(strData, 13, 12)
            DenText = MidB(strData, 25, 128)
            OdzText = MidB(strData, 153, 1836)
            t = intVal(Tosu)
        End If

    End Sub

    Function FileExists() As Boolean
        FileExists = OdzFile
    End Function

    Function Baba() As String
        Baba = MidB(DenBaba, 1, 4)
    End Function

    Function Race() As String
        Race = MidB(DenBaba, 5, 2)
    End Function

    Function Tosu() As String
        Tosu = MidB(DenBaba, 7, 2)
    End Function

    Function Kaiji() As String
        Kaiji = MidB(DenBaba, 9, 2)
    End Function

    Function Nichi() As String
        Nichi = MidB(DenBaba, 11, 2)
    End Function

    Function Year() As String
        Year = MidB(DenDate, 1, 4)
    End Function

    Function Month() As String
        Month = MidB(DenDate, 5, 2)
    End Function

    Function Day() As String
        Day = MidB(DenDate, 7, 2)
    End Function

    Function Hour() As String
        Hour = MidB(DenDate, 9, 2)
    End Function

    Function Minute() As String
        Minute = MidB(DenDate, 11, 2)
    End Function

    Function GetOdds() As String
        GetOdds = Hour() & Minute()
    End Function

    ''' <summary>
    ''' Returns "1" when the first position of DenText is "1", or when the time is 2000 and
    ''' KS(1).Date8 equals the record's date.
    ''' </summary>
    Function Kakutei() As String
        Kakutei = "0"
        If MidB(DenText, 1, 1) = "1" Then
            Kakutei = "1"
        ElseIf GetOdds() = "2000" And KS(1).Date8 = Year() & Month() & Day() Then
            Kakutei = "1"
        End If
    End Function

    Function Hondai() As String
        Hondai = MidB(DenText, 2, 30).Trim
    End Function

    Function Sara() As String
        Sara = StrConv(MidB(DenText, 32, 10).Trim, VbStrConv.Wide, 0)
    End Function

    Function Kigo() As String
        Kigo = MidB(DenText, 42, 16).Trim
    End Function

    ''' <summary>
    ''' Collapses "G1 ｵｰﾌﾟﾝ", "G2 ｵｰﾌﾟﾝ" and "G3 ｵｰﾌﾟﾝ" to their grade; any other value is returned
    ''' trimmed.
    ''' </summary>
    Function Joken() As String

        Dim Tmp As String = Trim(MidB(DenText, 58, 10))

        If Tmp = "G1 ｵｰﾌﾟﾝ" Then
            Joken = "G1"
        ElseIf Tmp = "G2 ｵｰﾌﾟﾝ" Then
            Joken = "G2"
        ElseIf Tmp = "G3 ｵｰﾌﾟﾝ" Then
            Joken = "G3"
        Else
            Joken = MidB(DenText, 58, 10).Trim

        End If


    End Function

    Function Kyori() As String
        Kyori = MidB(DenText, 68, 4).Trim
    End Function

    Function Turf() As String
        Turf = StrConv(MidB(DenText, 72, 10).Trim, VbStrConv.Wide, 0)
    End Function

    Function Tenki() As String
        Tenki = MidB(DenText, 82, 8).Trim
    End Function

    Function Jotai() As String
        Jotai = MidB(DenText, 90, 12).Trim
    End Function

    Function Start() As String
        Start = MidB(DenText, 102, 5)
    End Function

    Function HyoUma() As String
        HyoUma = MidB(DenText, 109, 10)
    End Function

    Function Hyo() As String
        Hyo = MidB(DenText, 119, 10)
    End Function

    ''' <summary>
    ''' Removes the colon from Start and pads it to four digits: "9:30" gives "930" and then "0930",
    ''' "15:40" gives "1540", and other lengths give "0000". When Start has no colon the result is
    ''' "".
    ''' </summary>
    Function Hasou() As String
        retText = ""
        If InStr(Start, ":") Then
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

        Hasou = retText
    End Function

    ''' <summary>
    ''' Returns the abbreviated day name for the current culture. If the date does not parse, tm
    ''' keeps its default DateTime value.
    ''' </summary>
    Function Week() As String

        retText = Year() & "/" & Month() & "/" & Day()

        Dim tm As DateTime
        If DateTime.TryParse(retText, tm) Then

            tm = DateTime.Parse(retText)

        End If

        Week = tm.ToString("ddd")

    End Function

    ''' <summary>
    ''' Falls back to Sara and Kigo joined by a space when Hondai is blank.
    ''' </summary>
    Function Label() As String
        If Hondai() = "" Then
            Label = Sara() & " " & Kigo()
        Else
            Label = Hondai()
        End If
    End Function

    Function Grade() As String
        retText = ""

        Dim Tmp As String = Joken()

        If Tmp = "G1" Then
            retText = "G1"
        ElseIf Tmp = "G2" Then
            retText = "G2"
        ElseIf Tmp = "G3" Then
            retText = "G3"
        End If

        Grade = retText

    End Function

    ''' <summary>
    ''' A finalised race gives "確定"; otherwise "HH:MM" once a file is loaded, and "" when none is.
    ''' </summary>
    Function OddsTime() As String

        retText = ""

        Select Case Kakutei()
            Case "1"
                retText = "確定"
            Case Else
                If OdzFile Then retText = Hour() & ":" & Minute()

        End Select

        OddsTime = retText
    End Function

    ''' <summary>
    ''' Ranks each entry by the sum of its odds with every partner. A blank pair is skipped, and a
    ''' zero or unparseable pair adds 99999.9 so that it pushes the entry down. For example, with
    ''' t=3, entry 1 with pairs 2.5 and 4.0 totals 6.5.
    ''' </summary>
    Sub Odds_Ninki()

        Dim zt, SrtTmp As Double
        Dim ev As Double

        If OdzFile = False Then Exit Sub

        SrtOdz = Nothing
        ReDim SrtOdz(t, 2)
        Srt = New Sort
        For i = 1 To t
            For j = 1 To t
                If i <> j Then
                    If Odds(i, j).Trim <> "" Then
                        ev = Val(Odds(i, j))
                        If ev = 0 Then
                            SrtTmp = 99999.9
                        Else
                            SrtTmp = Val(Odds(i, j))
                        End If

                        ' zt is reset after each row, so each total covers one entry only.
                        zt = zt + SrtTmp
                    End If
                End If
            Next j
            SrtOdz(i, 1) = zt
            SrtOdz(i, 2) = i
            zt = 0
        Next i

        ' After Sort_Min reorders rows 1 to t on column 1 and carries column 2 along, row i's
        ' entry receives rank i.
        Srt.Sort_Min(SrtOdz, t, 1, 2)
        ReDim OdzNinki(t), UmaNinki(t)

        For i = 1 To t
            OdzNinki(SrtOdz(i, 2)) = i
            UmaNinki(i) = SrtOdz(i, 2)
        Next i

        Srt = Nothing

    End Sub

    ''' <summary>
    ''' Builds a list of all pairs, each with its odds and both entry numbers, reordered by Sort_Min
    ''' on the odds column and read back by SrtOdds, SrtUma1 and SrtUma2.
    ''' </summary>
    Sub Odds_Ninki_Sort()

        Dim ev As Double

        If OdzFile = False Then Exit Sub

        Erase Odz
        SrtOdz = Nothing
        Srt = New Sort
        ' Number of unordered pairs; t=18 gives 153, the capacity of OdzText.
        kz = t * (t - 1) / 2
        ReDim SrtOdz(kz, 3)
        ReDim Odz(kz)

        For i = 1 To kz
            ' Pairs with zero or unparseable odds get 99999.9, so they sort last.
            ev = Val(zOdds(i))
            If ev = 0 Then
                SrtOdz(i, 1) = "99999.9"
            Else
                SrtOdz(i, 1) = Val(zOdds(i)).ToString
            End If
            SrtOdz(i, 2) = zUma1(i)
            SrtOdz(i, 3) = zUma2(i)
        Next i

        Srt.Sort_Min(SrtOdz, kz, 1, 3)

        For i = 1 To kz
            Odz(i).Odds = SrtOdz(i, 1)
            Odz(i).Uma1 = SrtOdz(i, 2)
            Odz(i).Uma2 = SrtOdz(i, 3)
        Next i

        Srt = Nothing

    End Sub

    Function zUma(Index As Integer) As String
        zUma = zUma1(Index) & "-" & zUma2(Index)
    End Function

    ''' <summary>
    ''' Within record n, Uma1 starts at position 12n-10 (2 wide), Uma2 at 12n-7 (2 wide) and the
    ''' odds at 12n-5 (6 wide); for n=1 these are positions 2, 5 and 7 to 12.
    ''' </summary>
    Function zUma1(Index As Integer) As String
        zUma1 = MidB(OdzText, Index * 12 - 10, 2)
    End Function

    Function zUma2(Index As Integer) As String
        zUma2 = MidB(OdzText, Index * 12 - 7, 2)
    End Function

    Function zOdds(Index As Integer) As String
        zOdds = MidB(OdzText, Index * 12 - 5, 6)
    End Function

    ''' <summary>
    ''' Equal, zero or out-of-range numbers give "" instead of reaching Uods, which would return 0
    ''' for an equal pair.
    ''' </summary>
    Function Uma1(No1 As Integer, No2 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma1(Uods(No1, No2))
        End If

        Uma1 = retText
    End Function

    Function Uma2(No1 As Integer, No2 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma2(Uods(No1, No2))
        End If

        Uma2 = retText
    End Function

    Function Uma(No1 As Integer, No2 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma(Uods(No1, No2))
        End If

        Uma = retText
    End Function

    ''' <summary>
    ''' Argument order does not matter: Uods maps (5,3) and (3,5) to the same record.
    ''' </summary>
    Function Odds(No1 As Integer, No2 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zOdds(Uods(No1, No2))
        End If

        Odds = retText
    End Function

    ''' <summary>
    ''' Reads OdzNinki, so Odds_Ninki must have run for the loaded record and Index must lie in 0 to
    ''' t.
    ''' </summary>
    Function Rank(Index As Integer) As Integer
        Rank = 0
        Rank = intVal(OdzNinki(Index))
    End Function

    Function RankUma(Index As Integer) As Integer
        RankUma = 0
        RankUma = intVal(UmaNinki(Index))
    End Function

    ''' <summary>
    ''' Index is a sorted position from 1 to kz and is valid only after Odds_Ninki_Sort.
    ''' </summary>
    Function SrtOdds(Index As Integer) As String
        SrtOdds = Odz(Index).Odds
    End Function

    Function SrtUma1(Index As Integer) As Integer
        SrtUma1 = Odz(Index).Uma1
    End Function

    Function SrtUma2(Index As Integer) As Integer
        SrtUma2 = Odz(Index).Uma2
    End Function

    ''' <summary>
    ''' Maps the smaller number a and larger number b to the 1-based record of the pair in the order
    ''' (1,2),(1,3)...(1,t),(2,3)...: (t-1)a - a(a-1)/2 - (t-a) + (b-a). With t=18, (1,2) gives 1,
    ''' (2,3) gives 34-1-16+1=18, and (17,18) gives 289-136-1+1=153.
    ''' </summary>
    Private Function Uods(Uma1 As Integer, Uma2 As Integer) As Integer
        Dim kt As Integer = t - 1

        If Uma2 < Uma1 Then
            Uods = kt * Uma2 - Uma2 * (Uma2 - 1) / 2 - (t - Uma2) + Math.Abs(Uma1 - Uma2)
        ElseIf Uma2 > Uma1 Then
            Uods = kt * Uma1 - Uma1 * (Uma1 - 1) / 2 - (t - Uma1) + Math.Abs(Uma1 - Uma2)

        Else
            Uods = 0
        End If
    End Function

    Function GetDate() As String
        GetDate = Year() & "/" & Month() & "/" & Day()
    End Function

    Function GetDate8() As String
        GetDate8 = Year() & Month() & Day()
    End Function

    ''' <summary>
    ''' Date taken from the Yomi argument, not from the record; it can differ from GetDate8.
    ''' </summary>
    Function Date8() As String
        Date8 = OdzDate
    End Function

    ''' <summary>
    ''' Common header: the Yomi date twice, the record date, the header fields as two-digit numbers
    ''' (blank gives "00"), the time, the full-width titles fitted to 28, 14 and 50, the count, "11"
    ''' and UmaData. PAT60 then appends HyoUma and WideHyo as number fields of 11 and 12 and ends
    ''' with "z".
    ''' </summary>
    Function PAT60(UmaData As String, WideHyo As String) As String

        PAT60 = Date8() _
                & Date8() _
                & "00" _
                & GetDate8() _
                & "00" _
                & StrFont(Baba, 4) _
                & Year() _
                & Val(Kaiji).ToString("00") _
                & Val(Nichi).ToString("00") _
                & Val(Race).ToString("00") _
                & "0 " _
                & GetOdds() _
                & StrFont(StrConv(Hondai, VbStrConv.Wide, 0), 28) _
                & StrFont(StrConv(Sara, VbStrConv.Wide, 0), 14) _
                & StrFont(StrConv(Joken() & Kigo(), VbStrConv.Wide, 0), 50) _
                & Val(Tosu).ToString("00") _
                & "11" _
                & UmaData _
                & StrNumber(GetNumber(HyoUma()), 11) _
                & StrNumber(GetNumber(WideHyo), 12) _
                & "z"

    End Function

    ''' <summary>
    ''' Same header as PAT60, but WideHyo is appended exactly as passed.
    ''' </summary>
    Function PAT50(UmaData As String, WideHyo As String) As String

        PAT50 = Date8() _
                & Date8() _
                & "00" _
                & GetDate8() _
                & "00" _
                & StrFont(Baba, 4) _
                & Year() _
                & Val(Kaiji).ToString("00") _
                & Val(Nichi).ToString("00") _
                & Val(Race).ToString("00") _
                & "0 " _
                & GetOdds() _
                & StrFont(StrConv(Hondai, VbStrConv.Wide, 0), 28) _
                & StrFont(StrConv(Sara, VbStrConv.Wide, 0), 14) _
                & StrFont(StrConv(Joken() & Kigo(), VbStrConv.Wide, 0), 50) _
                & Val(Tosu).ToString("00") _
                & "11" _
                & UmaData _
                & StrNumber(GetNumber(HyoUma()), 11) _
                & WideHyo _
                & "z"

    End Function

    ''' <summary>
    ''' Header and UmaData only, with no Hyo fields.
    ''' </summary>
    Function PAT98(UmaData As String) As String

        PAT98 = Date8() _
                & Date8() _
                & "00" _
                & GetDate8() _
                & "00" _
                & StrFont(Baba, 4) _
                & Year() _
                & Val(Kaiji).ToString("00") _
                & Val(Nichi).ToString("00") _
                & Val(Race).ToString("00") _
                & "0 " _
                & GetOdds() _
                & StrFont(StrConv(Hondai, VbStrConv.Wide, 0), 28) _
                & StrFont(StrConv(Sara, VbStrConv.Wide, 0), 14) _
                & StrFont(StrConv(Joken() & Kigo(), VbStrConv.Wide, 0), 50) _
                & Val(Tosu).ToString("00") _
                & "11" _
                & UmaData _
                & "z"
    End Function

    ''' <summary>
    ''' Like PAT98 but without the "11" marker before UmaData.
    ''' </summary>
    Function PAT95(UmaData As String) As String

        PAT95 = Date8() _
                & Date8() _
                & "00" _
                & GetDate8() _
                & "00" _
                & StrFont(Baba, 4) _
                & Year() _
                & Val(Kaiji).ToString("00") _
                & Val(Nichi).ToString("00") _
                & Val(Race).ToString("00") _
                & "0 " _
                & GetOdds() _
                & StrFont(StrConv(Hondai, VbStrConv.Wide, 0), 28) _
                & StrFont(StrConv(Sara, VbStrConv.Wide, 0), 14) _
                & StrFont(StrConv(Joken() & Kigo(), VbStrConv.Wide, 0), 50) _
                & Val(Tosu).ToString("00") _
                & UmaData _
                & "z"

    End Function

End Class
