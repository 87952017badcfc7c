' Reads race snapshot lines from text files and exposes their fixed-position fields, runner odds,
' rankings and frame colours. Pat_Odds, Pat_Time and KS_OPEN with KS_READ each choose one line
' into strData. Each load also cuts OdzText (18 runner blocks of 21 characters) and WakText (36
' pair blocks of 10 characters) and sets the runner count t. The accessors slice those strings on
' every call. Odds_Ninki and Odds_Ninki_Sort must run after a load so the Rank* and Srt* readers
' return data for that line, and Wakjun, with the colour helpers, depends on t from the same load.
Imports System.IO
Imports System.Text
Public Class pWak

    ''' <summary>
    ''' i and j are fields, not locals: Odds_Ninki and Odds_Ninki_Sort use them as loop counters, so
    ''' their values change whenever either method runs.
    ''' </summary>
    Private i As Integer
    Private j As Integer
    Private k As Integer
    Private u As Integer
    ''' <summary>
    ''' t is the runner count parsed from Tosu on the last load; it bounds the ranking loops and
    ''' drives Wakjun's frame grouping.
    ''' </summary>
    Private t As Integer
    ''' <summary>
    ''' kz is the line count after KS_OPEN, but after Pat_Odds it is the upper bound of the CrLf
    ''' split, which is what Count reports.
    ''' </summary>
    Private kz As Integer
    ''' <summary>
    ''' Ranks per runner number, filled by Odds_Ninki; slot 0 is unused, so runners 1..18 fit.
    ''' </summary>
    Private TanNinki(18) As String
    Private LowNinki(18) As String
    Private FukNinki(18) As String
    ''' <summary>
    ''' WakNinki maps a rank position to a frame number, and NinkiRank maps a frame number back to
    ''' its position; Odds_Ninki fills both together, so they stay inverses.
    ''' </summary>
    Private WakNinki(8) As String
    Private NinkiRank(8) As String
    Private OdzNinki() As String
    Private UmaNinki() As String
    ''' <summary>
    ''' Filled by Odds_Ninki_Sort at the slot of each runner's own number, not at its rank.
    ''' </summary>
    Private TanSort(18) As Odz_Srt_Info
    ''' <summary>
    ''' Odz, unlike TanSort, is filled in sorted position order, 1 to 36, by Odds_Ninki_Sort.
    ''' </summary>
    Private Odz(36) As Odz_Srt_Info
    Private WakSort(36) As Odz_Srt_Info
    Private FklSort(18) As Odz_Srt_Info
    Private FkhSort(36) As Odz_Srt_Info
    Private OdzFile As Boolean
    Private strData As String
    Private strOdds As String
    Private DenText As String
    Private DenBaba As String
    Private DenDate As String
    Private OdzDate As String
    Private OdzText As String
    ''' <summary>
    ''' Shared scratch string written by many accessors; its value is only meaningful right after
    ''' the call that set it.
    ''' </summary>
    Private retText As String
    Private WakText As String
    Dim Srt As Sort
    Dim SrtOdz(999, 9) As String
    Dim strRTD() As String

    ''' <summary>
    ''' For frame pairs in Odz, Uma1 and Uma2 hold the two frame numbers; for single runners, Uma1
    ''' is the runner number and Wak1 its frame. Sisu is the formatted ratio to the next entry in
    ''' sort order.
    ''' </summary>
    Private Structure Odz_Srt_Info
        Dim Odds As String
        Dim Uma1 As Integer
        Dim Uma2 As Integer
        Dim Wak1 As Integer
        Dim Wak2 As Integer
        Dim Sisu As String
    End Structure

    ''' <summary>
    ''' Loads only the last line of the file, treating a trailing blank line as absent. A missing
    ''' file leaves OdzFile False, t zero and strData empty.
    ''' </summary>
    Public Sub Pat_Odds(ByVal Yomi As String)
        t = 0
        OdzFile = False
        strData = ""
        strOdds = ""
        ' Characters 3 to 10 of the path string itself, not the record, become the date returned
        ' by Date8.
        OdzDate = Mid(Yomi, 3, 8)
        If File.Exists(Yomi) Then
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)
            strData = sr.ReadToEnd()
            Dim strSplit() As String = Split(strData, vbCrLf)
            ' With a file ending in CrLf, the final split element is empty; the next check then
            ' steps back one element to the last real record.
            kz = strSplit.GetUpperBound(0)
            strData = strSplit(kz)
            If kz > 0 AndAlso strData.Trim = "" Then
                strData = strSplit(kz - 1)
            End If
            sr.Close()
            OdzFile = True
            OdzText = MidB(strData, 173, 740)
            ' OdzText ends up as 378 characters from position 173, which is 18 runner blocks of
            ' 21. WakText takes the 360 characters from 551, which is 36 pair blocks of 10.
            OdzText = MidB(strData, 173, 378)
            WakText = MidB(strData, 551, 360)
            ' intVal of the two-character Tosu field sets t, the runner count used by every later
            ' loop.
            t = intVal(Tosu())
        End If
    End Sub

    ''' <summary>
    ''' With an empty Manual this is Pat_Odds. Otherwise it scans non-blank lines in order and keeps
    ''' the first one whose timestamp is later than Manual, or the last non-blank line if none is
    ''' later.
    ''' </summary>
    Public Sub Pat_Time(ByVal Yomi As String, ByVal Manual As String)
        If Manual = "" Then
            Pat_Odds(Yomi)
        Else
            t = 0
            OdzFile = False
            strData = ""
            OdzText = ""
            OdzDate = Mid(Yomi, 3, 8)
            If File.Exists(Yomi) Then
                Dim sr As System.IO.StreamReader = New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)
                Do Until sr.EndOfStream
                    Dim d As String = sr.ReadLine
                    If d.Trim <> "" Then
                        strData = d
                        ' Year, Month, Day, Hour and Minute join into a 12-character stamp
                        ' compared as text against Manual. Because every field is fixed-width
                        ' digits, text order matches time order.
                        If Year() & Month() & Day() & GetOdds() > Manual Then
                            Exit Do
                        End If
                    End If
                Loop
                sr.Close()
                OdzFile = True
                OdzText = MidB(strData, 173, 740)
                OdzText = MidB(strData, 173, 378)
                WakText = MidB(strData, 551, 360)
                t = intVal(Tosu())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads every line of the file into strRTD, from 1 to kz, so that KS_READ can select a record
    ''' by index. The file is read twice: once to count, once to fill.
    ''' </summary>
    Public Sub KS_OPEN(ByVal Yomi As String)
        k = 0
        kz = 0
        strRTD = Nothing
        OdzFile = False
        If File.Exists(Yomi) Then
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)
            DenText = sr.ReadToEnd()
            ' The count is the number of CR-separated pieces, minus one when the text ends with
            ' CrLf. For example, "a" CrLf "b" CrLf splits into 3 pieces, giving 2 lines.
            kz = DenText.Split(vbCr).Length
            If DenText.EndsWith(vbCrLf) Then
                kz -= 1
            End If
            ' strRTD was set to Nothing above, so this allocates a fresh array; slot 0 stays empty
            ' because k is incremented before each store.
            ReDim Preserve strRTD(kz)
            sr.Close()
            sr = New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)
            ' ReadLine accepts CR, LF or CRLF endings. The array was sized from CR counts only, so
            ' mixed endings could make the two counts disagree.
            Do Until sr.EndOfStream
                k += 1
                strRTD(k) = sr.ReadLine()
            Loop
            sr.Close()
            OdzFile = True
        End If
    End Sub

    ''' <summary>
    ''' Valid indexes run from 1 to Count(). It re-slices OdzText and WakText and resets t exactly
    ''' as the single-line loaders do.
    ''' </summary>
    Public Sub KS_READ(ByVal Index As Integer)
        If OdzFile Then
            strData = strRTD(Index)
            OdzText = MidB(strData, 173, 740)
            OdzText = MidB(strData, 173, 378)
            WakText = MidB(strData, 551, 360)
            t = intVal(Tosu())
        End If
    End Sub

    Public Sub KS_Close()
        strRTD = Nothing
    End Sub

    ''' <summary>
    ''' Number of records usable by KS_READ after KS_OPEN; zero when the file was missing.
    ''' </summary>
    Public Function Count() As Integer
        Count = kz
    End Function

    Public Function FileExists() As Boolean
        FileExists = OdzFile
    End Function

    Public Function WakOdds() As Boolean
        WakOdds = True
        ' VB's And binds tighter than Or, so this reads as: eight or fewer runners, or nine
        ' runners where runner 8 or runner 9 shows ﾄﾘｹｼ in its win-odds field.
        If t <= 8 Or t = 9 And Tan(8).Trim = "ﾄﾘｹｼ" Or t = 9 And Tan(9).Trim = "ﾄﾘｹｼ" Then
            WakOdds = False
        End If
    End Function

    ''' <summary>
    ''' Fixed layout of strData: 1-4 Baba, 5-6 Race, 7-8 Tosu, 9-10 Kaiji, 11-12 Nichi, 13-20 date,
    ''' 21-24 time, 25 a flag, then the text fields, the vote totals at 133-172, and the runner
    ''' blocks from 173.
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

    Public Function GetOdds() As String
        GetOdds = Hour() & Minute()
    End Function

    ''' <summary>
    ''' Returns "1" when the flag at position 25 is "1". A 17:30 snapshot also counts when KsSum is
    ''' positive and the first KS entry's Date8 equals this record's date.
    ''' </summary>
    Public Function Kakutei() As String
        Dim kak As String = "0"
        If MidB(strData, 25, 1) = "1" Then
            kak = "1"
        Else
            ' GetOdds is Hour and Minute joined, so this matches the four characters 1730 exactly.
            If GetOdds() = "1730" Then
                If KsSum > 0 AndAlso KS(1).Date8 = Year() & Month() & Day() Then
                    kak = "1"
                End If
            End If
        End If
        Return kak
    End Function

    Public Function Hondai() As String
        Hondai = MidB(strData, 26, 30).Trim
    End Function

    Public Function Sara() As String
        Sara = StrConv(MidB(strData, 56, 26).Trim, VbStrConv.Wide)
    End Function

    Public Function Kigo() As String
        Kigo = ""
    End Function

    Public Function Joken() As String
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

    Public Function Hasou() As String
        retText = ""
        If InStr(Start(), ":") Then
            ' Drops the colon from the five-character Start field. For example, "15:40" becomes
            ' "1540", and " 9:40" becomes "940" after trimming, which the zero padding below turns
            ' into "0940".
            retText = Trim(Left(Start(), InStr(Start(), ":") - 1) & Right(Start(), Len(Start()) - InStr(Start(), ":")))
            Select Case Len(retText)
                Case 3
                    retText = "0" & retText
                Case 4
                    retText = retText
                ' Any other length gives "0000". A Start with no colon skips this block entirely
                ' and returns an empty string.
                Case Else
                    retText = "0000"
            End Select
        End If
        Hasou = retText
    End Function

    Public Function Week() As String
        retText = Year() & "/" & Month() & "/" & Day()
        Dim dt As Date

        ' If the date does not parse, dt keeps the default Date value and that value's weekday is
        ' returned. The name comes from "ddd" in the current culture.
        If Date.TryParse(retText, dt) Then
            dt = Date.Parse(retText)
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
    ''' Unlike GetDate8, which reads the record, this returns the path-derived date captured by
    ''' Pat_Odds or Pat_Time.
    ''' </summary>
    Public Function Date8() As String
        Date8 = OdzDate
    End Function

    Public Function Label() As String
        If Hondai() = "" Then
            ' Kigo always returns an empty string, so a race without Hondai gets Sara followed by
            ' a trailing space.
            Label = Sara() & " " & Kigo()
        Else
            Label = Hondai()
        End If
    End Function

    Public Function Grade() As String
        retText = ""
        ' Only an exact match of the whole trimmed Joken text yields a grade; anything else
        ' returns an empty string.
        Select Case Joken()
            Case "G1 ｵｰﾌﾟﾝ" : retText = "G1"
            Case "G2 ｵｰﾌﾟﾝ" : retText = "G2"
            Case "G3 ｵｰﾌﾟﾝ" : retText = "G3"
        End Select
        Grade = retText
    End Function

    Public Function OddsTime() As String
        retText = ""
        ' Finished races show 確定. Otherwise the record time is shown only when a file was loaded;
        ' OddsTimeSeries skips the finished check.
        Select Case Kakutei()
            Case "1" : retText = "確定"
            Case Else
                If OdzFile Then
                    retText = Hour() & ":" & Minute()
                End If
        End Select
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
    ''' Ranks each runner's win, low place and high place odds, then ranks the eight frames by their
    ''' summed pair odds.
    ''' </summary>
    Public Sub Odds_Ninki()
        Dim Tn As Double         '単勝ｵｯｽﾞ
        Dim Fkl As Double         '複勝ｵｯｽﾞ
        Dim Fkh As Double         '複勝ｵｯｽﾞ
        Dim Tn2 As Double         '単勝ｵｯｽﾞ
        Dim Fkl2 As Double         '複勝ｵｯｽﾞ
        Dim Fkh2 As Double         '複勝ｵｯｽﾞ
        Dim Chk01 As Integer
        Dim Chk02 As Integer
        Dim Chk03 As Integer
        Dim SM1 As Double
        Dim SortStruct As Sort

        ' A runner's rank is 1 plus the number of other runners with strictly lower positive odds,
        ' so ties share a rank. For example, odds 2.0, 3.5, 3.5 give ranks 1, 2, 2.
        For i = 1 To t
            Chk01 = 1
            Chk02 = 1
            Chk03 = 1
            Tn = Val(Tan(i))
            Fkl = Val(FukL(i))
            Fkh = Val(FukH(i))
            If Tn > 0 Then
                ' The comparison loop runs only for runners with positive win odds, so the place
                ' counters stay at 1 when the win odds are zero.
                For j = 1 To t
                    Tn2 = Val(Tan(j))
                    Fkl2 = Val(FukL(j))
                    Fkh2 = Val(FukH(j))
                    If Tn > Tn2 And Tn2 > 0 And i <> j Then
                        Chk01 = Chk01 + 1
                    End If
                    If Fkl > Fkl2 And Fkl2 > 0 And i <> j Then
                        Chk02 = Chk02 + 1
                    End If
                    If Fkh > Fkh2 And Fkh2 > 0 And i <> j Then
                        Chk03 = Chk03 + 1
                    End If
                Next
            End If
            Select Case Tn
                ' Zero or unparsed odds are ranked last, equal to t.
                Case 0
                    TanNinki(i) = t.ToString
                Case Else
                    TanNinki(i) = Chk01.ToString
            End Select
            Select Case Fkl
                Case 0
                    LowNinki(i) = t.ToString
                Case Else
                    LowNinki(i) = Chk02.ToString
            End Select
            Select Case Fkh
                Case 0
                    FukNinki(i) = t.ToString
                Case Else
                    FukNinki(i) = Chk03.ToString
            End Select
        Next
        '-------------
        '馬連
        '-------------
        Dim WakSisu(8, 5) As Double
        Dim DeltaOdds As Double
        Dim Sisu As Double
        For i = 1 To 8
            For j = 1 To 8
                ' Same-frame pairs are excluded, so each frame sums seven pair odds, with a blank
                ' or zero price counted as 999. Sisu is reset after each frame.
                If i <> j Then
                    SM1 = Val(Odds(i, j))
                    If SM1 = 0 Then
                        DeltaOdds = 999
                    Else
                        DeltaOdds = Val(Odds(i, j))
                    End If
                    Sisu += DeltaOdds
                End If
            Next
            WakSisu(i, 1) = Sisu
            WakSisu(i, 2) = i
            Sisu = 0
        Next
        SortStruct = New Sort
        ' Reorders the eight rows by column 1, keeping the frame number in column 2 attached to
        ' its sum.
        SortStruct.Sort_Min_Double(WakSisu, 8, 1, 2)
        SortStruct = Nothing
        '---------------
        '馬連Ninki を再計算
        '----------------------
        For i = 1 To 8
            ' After sorting, row i holds the frame at position i: WakNinki records position to
            ' frame, and NinkiRank records frame to position.
            u = intVal(WakSisu(i, 2).ToString)     '旧ﾊﾞﾝｺﾞｰ

            NinkiRank(u) = i.ToString   '順位１位の馬番＝１
            WakNinki(i) = WakSisu(i, 2).ToString
        Next

    End Sub

    ''' <summary>
    ''' Builds per-runner sorted views of the win and place odds and a fully sorted list of the 36
    ''' frame pairs.
    ''' </summary>
    Public Sub Odds_Ninki_Sort()

        Dim Tansort As Sort
        Dim OddsSort(18, 5) As Double
        Dim pUma As Integer
        Dim SM1(3) As Double

        ' Zero odds become 1000 for win and 100 for place, so such runners sort last. The runner
        ' number in column 4 and the frame in column 5 travel with each row through the sorts.
        For i = 1 To t
            If Val(Tan(i)) = 0 Then
                OddsSort(i, 1) = 1000
            Else
                OddsSort(i, 1) = Val(Tan(i))
            End If
            If Val(FukL(i)) = 0 Then
                OddsSort(i, 2) = 100
            Else
                OddsSort(i, 2) = Val(FukL(i))
            End If
            If Val(FukH(i)) = 0 Then
                OddsSort(i, 3) = 100
            Else
                OddsSort(i, 3) = Val(FukH(i))
            End If
            OddsSort(i, 4) = i
            OddsSort(i, 5) = Val(Wakjun(i))
        Next
        ' ReDim clears all entries, so no Odds or Sisu from a previous race survives into this
        ' one.
        ReDim Me.TanSort(18), FklSort(18), FkhSort(36)
        Tansort = New Sort
        For i = 1 To 3
            Tansort = New Sort
            ' Each pass re-sorts the same array on column i. Because column 4 still identifies the
            ' runner, the order left by the previous pass does no harm.
            Tansort.Sort_Min_Double(OddsSort, t, i, 5)
            For j = 1 To t
                ' Entries are written at the runner's own number, so each slot's Uma1 equals its
                ' index. The sorted order shows only through the Sisu ratio to the next runner.
                pUma = OddsSort(j, 4)
                SM1(1) = 0
                SM1(2) = 0
                Select Case i
                    Case 1
                        Me.TanSort(pUma).Odds = OddsSort(j, 1).ToString
                        Me.TanSort(pUma).Uma1 = intVal(OddsSort(j, 4).ToString)
                        Me.TanSort(pUma).Wak1 = intVal(OddsSort(j, 5).ToString)
                        SM1(1) = Val(OddsSort(j, 1))
                        ' Sisu = next runner's odds ÷ this runner's odds in sorted order, e.g. 2.0
                        ' then 3.5 gives "1.75". The last runner, and pairs involving a
                        ' placeholder (1000 win, 100 place), get none.
                        If t > j Then
                            If SM1(1) >= 1 And SM1(1) < 1000 Then
                                SM1(2) = Val(OddsSort(j + 1, 1))
                                If SM1(2) > 1 And SM1(2) < 1000 Then
                                    Me.TanSort(pUma).Sisu = (SM1(2) / SM1(1)).ToString("0.00")
                                End If
                            End If
                        End If
                    Case 2
                        FklSort(pUma).Odds = OddsSort(j, 2).ToString
                        FklSort(pUma).Uma1 = intVal(OddsSort(j, 4).ToString)
                        FklSort(pUma).Wak1 = intVal(OddsSort(j, 5).ToString)
                        SM1(1) = Val(OddsSort(j, 2))
                        ' Place odds use the 100 placeholder as their upper bound, in place of the
                        ' 1000 used for win odds.
                        If t > j Then
                            If SM1(1) >= 1 And SM1(1) < 100 Then
                                SM1(2) = Val(OddsSort(j + 1, 2))
                                If SM1(2) > 1 And SM1(2) < 100 Then
                                    FklSort(pUma).Sisu = (SM1(2) / SM1(1)).ToString("0.00")
                                End If
                            End If
                        End If
                    Case 3
                        FkhSort(pUma).Odds = OddsSort(j, 3).ToString
                        FkhSort(pUma).Uma1 = intVal(OddsSort(j, 4).ToString)
                        FkhSort(pUma).Wak1 = intVal(OddsSort(j, 5).ToString)
                        SM1(1) = Val(OddsSort(j, 3))
                        If t > j Then
                            If SM1(1) >= 1 And SM1(1) < 100 Then
                                SM1(2) = Val(OddsSort(j + 1, 3))
                                If SM1(2) > 1 And SM1(2) < 100 Then
                                    FkhSort(pUma).Sisu = (SM1(2) / SM1(1)).ToString("0.00")
                                End If
                            End If
                        End If
                End Select
            Next
            Tansort = Nothing
        Next
        '----------------------
        '馬連
        '------------------------
        Dim WakSortAry(36, 3) As Double
        ReDim Odz(36)
        For i = 1 To 36
            ' Missing pair odds become 999 so they sort to the end; columns 2 and 3 carry the two
            ' frame digits from each pair block.
            If Val(zOdds(i)) = 0 Then
                WakSortAry(i, 1) = 999
            Else
                WakSortAry(i, 1) = Val(zOdds(i))
            End If
            WakSortAry(i, 2) = Val(zWak1(i))
            WakSortAry(i, 3) = Val(zWak2(i))
        Next
        Tansort = New Sort
        ' Sorted by column 1 across all 36 rows; Odz(i) then holds the i-th cheapest pair, read
        ' back by SrtOdds, SrtWak1 and SrtWak2.
        Tansort.Sort_Min_Double(WakSortAry, 36, 1, 3)

        For i = 1 To 36
            Odz(i).Odds = WakSortAry(i, 1).ToString
            Odz(i).Uma1 = intVal(WakSortAry(i, 2).ToString)
            Odz(i).Uma2 = intVal(WakSortAry(i, 3).ToString)
        Next

        Tansort = Nothing

    End Sub

    ''' <summary>
    ''' Each 21-character runner block holds the frame at offset 1, the runner number at 2-3, win
    ''' odds at 4-9, low place at 10-15 and high place at 16-21. For example, Index 2 starts at
    ''' position 22.
    ''' </summary>
    Public Function uWak(ByVal Index As Integer) As String
        uWak = MidB(OdzText, 21 * Index - 20, 1)
    End Function

    Public Function Uma(ByVal Index As Integer) As String
        Uma = MidB(OdzText, 21 * Index - 19, 2)
    End Function

    Public Function Tan(ByVal Index As Integer) As String
        Tan = MidB(OdzText, 21 * Index - 17, 6)
    End Function

    Public Function FukL(ByVal Index As Integer) As String
        FukL = MidB(OdzText, 21 * Index - 11, 6)
    End Function

    Public Function FukH(ByVal Index As Integer) As String
        FukH = MidB(OdzText, 21 * Index - 5, 6)
    End Function

    ''' <summary>
    ''' Wods turns the frame pair into a block number, and the three characters at offset 2 hold
    ''' both frame digits. Either frame outside 1..8 returns an empty string.
    ''' </summary>
    Public Function Wak(ByVal u1 As Integer, ByVal u2 As Integer) As String
        Dim Pat As Integer
        retText = ""
        Pat = Wods(u1, u2)
        If u1 > 0 And u1 <= 8 And u2 > 0 And u2 <= 8 Then
            retText = MidB(WakText, 10 * Pat - 8, 3)
        End If
        Wak = retText
    End Function

    Public Function Wak1(ByVal u1 As Integer, ByVal u2 As Integer) As String
        Dim pt As Integer
        pt = Wods(u1, u2)
        If u1 > 0 And u1 <= 8 And u2 > 0 And u2 <= 8 Then
            ' Within a 10-character pair block, offset 2 is the first frame, offset 4 the second,
            ' and offsets 5-10 the odds; Odds reads that last slice.
            retText = MidB(WakText, 10 * pt - 8, 1)
        End If
        Wak1 = retText
    End Function

    Public Function Wak2(ByVal u1 As Integer, ByVal u2 As Integer) As String
        Dim pt As Integer
        pt = Wods(u1, u2)
        If u1 > 0 And u1 <= 8 And u2 > 0 And u2 <= 8 Then
            retText = MidB(WakText, 10 * pt - 6, 1)
        End If
        Wak2 = retText
    End Function

    Public Function Odds(ByVal u1 As Integer, ByVal u2 As Integer) As String
        Dim Pat As Integer
        Pat = Wods(u1, u2)
        If u1 > 0 And u1 <= 8 And u2 > 0 And u2 <= 8 Then
            retText = MidB(WakText, 10 * Pat - 5, 6)
        End If
        Odds = retText
    End Function

    ''' <summary>
    ''' Same slices as Wak, Wak1, Wak2 and Odds, but addressed directly by block number 1..36 rather
    ''' than by frame pair.
    ''' </summary>
    Public Function zWak(ByVal Index As Integer) As String
        zWak = MidB(WakText, 10 * Index - 8, 3)
    End Function

    Public Function zWak1(ByVal Index As Integer) As String
        zWak1 = MidB(WakText, 10 * Index - 8, 1)
    End Function

    Public Function zWak2(ByVal Index As Integer) As String
        zWak2 = MidB(WakText, 10 * Index - 6, 1)
    End Function

    Public Function zOdds(ByVal Index As Integer) As String
        zOdds = MidB(WakText, 10 * Index - 5, 6)
    End Function

    ''' <summary>
    ''' These return whatever Odds_Ninki last stored, or Nothing before its first run.
    ''' </summary>
    Public Function RankTan(ByVal Index As Integer) As String
        RankTan = TanNinki(Index)
    End Function

    Public Function RankFukL(ByVal Index As Integer) As String
        RankFukL = LowNinki(Index)
    End Function

    Public Function RankFukH(ByVal Index As Integer) As String
        RankFukH = FukNinki(Index)
    End Function

    Public Function RankWak(ByVal Index As Integer) As String
        RankWak = WakNinki(Index)
    End Function

    Public Function RankWakMX(ByVal Index As Integer) As String
        RankWakMX = NinkiRank(Index)
    End Function

    Public Function SrtTan(ByVal Index As Integer) As String
        ' Format is applied to the string held in Odds. The placeholders 1000 and 100 show as
        ' "1000.0" and "100.0".
        SrtTan = Format(TanSort(Index).Odds, "0.0")
    End Function

    Public Function SrtTanUma(ByVal Index As Integer) As String
        SrtTanUma = TanSort(Index).Uma1.ToString
    End Function

    Public Function SrtTanWak(ByVal Index As Integer) As String
        SrtTanWak = TanSort(Index).Wak1.ToString
    End Function

    Public Function SrtFukL(ByVal Index As Integer) As String
        SrtFukL = Format(FklSort(Index).Odds, "0.0")
    End Function

    Public Function SrtFukLUma(ByVal Index As Integer) As String
        SrtFukLUma = FklSort(Index).Uma1.ToString
    End Function

    Public Function SrtFukLWak(ByVal Index As Integer) As String
        SrtFukLWak = FklSort(Index).Wak1.ToString
    End Function

    Public Function SrtFukH(ByVal Index As Integer) As String
        SrtFukH = Format(FkhSort(Index).Odds, "0.0")
    End Function

    Public Function SrtFukHUma(ByVal Index As Integer) As String
        SrtFukHUma = FkhSort(Index).Uma1.ToString
    End Function

    Public Function SrtFukHWak(ByVal Index As Integer) As String
        SrtFukHWak = FkhSort(Index).Wak1.ToString
    End Function

    Public Function SrtTanSisu(ByVal Index As Integer) As String
        SrtTanSisu = TanSort(Index).Sisu
    End Function

    Public Function SrtFukLSisu(ByVal Index As Integer) As String
        SrtFukLSisu = FklSort(Index).Sisu
    End Function

    Public Function SrtFukHSisu(ByVal Index As Integer) As String
        SrtFukHSisu = FkhSort(Index).Sisu
    End Function

    Public Function SrtOdds(ByVal Index As Integer) As String
        ' Index is a sorted position from 1 to 36; unpriced pairs show as 999.0.
        SrtOdds = Format(Odz(Index).Odds, "0.0")
    End Function

    Public Function SrtWak1(ByVal Index As Integer) As Integer
        SrtWak1 = Odz(Index).Uma1
    End Function

    Public Function SrtWak2(ByVal Index As Integer) As Integer
        SrtWak2 = Odz(Index).Uma2
    End Function

    ''' <summary>
    ''' Maps an unordered frame pair to block numbers 1..36 in the order 1-1, 1-2 … 1-8, 2-2 … 8-8.
    ''' For example, (1,8) gives 8, (2,2) gives 16-1-6+0 = 9, and (8,8) gives 36.
    ''' </summary>
    Private Function Wods(ByVal Uma1 As Integer, ByVal Uma2 As Integer) As Integer
        If Uma2 < Uma1 Then
            Wods = 8 * (Uma2) - ((Uma2) * (Uma2 - 1)) / 2 - (8 - Uma2) + Math.Abs(Uma1 - Uma2)
        Else
            Wods = 8 * (Uma1) - ((Uma1) * (Uma1 - 1)) / 2 - (8 - Uma1) + Math.Abs(Uma1 - Uma2)
        End If
    End Function

    ''' <summary>
    ''' Assigns runner No1 to one of eight frames for t runners. With eight or fewer runners, each
    ''' runner gets its own frame.
    ''' </summary>
    Public Function Wakjun(ByVal No1 As Integer) As Integer
        Dim MaxTurn As Integer
        Dim MaxBan As Integer
        MaxBan = 8
        If t <= MaxBan Then
            Wakjun = No1
        Else
            ' The first (8 - t Mod 8) frames take MaxTurn runners and the rest take one more,
            ' counted back from frame 8. For example, with t = 10, runners 1-6 go to frames 1-6,
            ' 7-8 to frame 7, and 9-10 to frame 8.
            MaxTurn = Int(t / MaxBan)
            If No1 <= (MaxBan - (t Mod MaxBan)) * MaxTurn Then
                Wakjun = Int((No1 - 1) / MaxTurn) + 1
            Else
                Wakjun = MaxBan - Int((t - No1) / (MaxTurn + 1))
            End If
        End If
    End Function

    ''' <summary>
    ''' The table is rebuilt on each call and indexed by Wakjun's frame; it differs from WkRenColor
    ''' only at index 8.
    ''' </summary>
    Public Function WakColor(ByVal No1 As Integer) As System.Drawing.Color
        Dim WkColor(8) As System.Drawing.Color
        WkColor(1) = System.Drawing.Color.White
        WkColor(2) = System.Drawing.ColorTranslator.FromWin32(&H404040)
        WkColor(3) = System.Drawing.Color.Red
        WkColor(4) = System.Drawing.Color.Blue
        WkColor(5) = System.Drawing.Color.Yellow
        WkColor(6) = System.Drawing.Color.Green
        WkColor(7) = System.Drawing.ColorTranslator.FromWin32(&H80FF)
        WkColor(8) = System.Drawing.ColorTranslator.FromWin32(&HC0C0FF)
        WkColor(0) = System.Drawing.ColorTranslator.FromWin32(&HC0C0FF)
        WakColor = WkColor(Wakjun(No1))
    End Function

    ''' <summary>
    ''' Takes a frame number directly; values outside 0..8 raise an index error.
    ''' </summary>
    Public Function WkRenColor(ByVal WakBanColor As Integer) As System.Drawing.Color
        Dim WkColor(8) As System.Drawing.Color
        WkColor(1) = System.Drawing.Color.White
        WkColor(2) = System.Drawing.ColorTranslator.FromWin32(&H404040)
        WkColor(3) = System.Drawing.Color.Red
        WkColor(4) = System.Drawing.Color.Blue
        WkColor(5) = System.Drawing.Color.Yellow
        WkColor(6) = System.Drawing.Color.Green
        WkColor(7) = System.Drawing.ColorTranslator.FromWin32(&H80FF)
        WkColor(8) = System.Drawing.ColorTranslator.FromWin32(&HFF80FF)
        WkColor(0) = System.Drawing.ColorTranslator.FromWin32(&HC0C0FF)
        WkRenColor = WkColor(WakBanColor)
    End Function

    Public Function Wkcfont(ByVal No1 As Integer) As System.Drawing.Color
        ' Frames 2, 3 and 4 get white text and all others black, so the text contrasts with their
        ' background colours.
        Select Case Wakjun(No1)
            Case 2, 3, 4
                Wkcfont = System.Drawing.Color.White
            Case Else
                Wkcfont = System.Drawing.Color.Black
        End Select
    End Function

    Public Function WkRenfont(ByVal WakBanColor As Integer) As System.Drawing.Color
        Select Case WakBanColor
            Case 2, 3, 4
                WkRenfont = System.Drawing.Color.White
            Case Else
                WkRenfont = System.Drawing.Color.Black
        End Select
    End Function

    Public Function GetDate_PAT() As String
        GetDate_PAT = Year() & "/" & Month() & "/" & Day()
    End Function

    ''' <summary>
    ''' Builds one output line by concatenating 21 pieces: the path date twice, the record date, the
    ''' venue, two-digit meeting, day and race numbers, the HHMM time, widened title fields, the
    ''' runner count, the caller's runner data, three vote totals and a closing "z".
    ''' </summary>
    Public Function PAT_50_60(ByVal UmaData As String) As String
        Dim wkString(20) As String
        wkString(0) = Date8()
        wkString(1) = Date8()
        wkString(2) = "00"
        wkString(3) = GetDate8()
        wkString(4) = "00"
        wkString(5) = StrFont(Baba(), 4)
        wkString(6) = Year()
        ' Val followed by ToString("00") normalises fields with spaces; for example, " 3" becomes
        ' "03".
        wkString(7) = (Val(Kaiji())).ToString("00")
        wkString(8) = (Val(Nichi())).ToString("00")
        wkString(9) = (Val(Race())).ToString("00")
        wkString(10) = "0 "
        wkString(11) = GetOdds()
        wkString(12) = StrFont(StrConv(Hondai(), VbStrConv.Wide), 28)
        wkString(13) = StrFont(StrConv(Sara(), VbStrConv.Wide), 14)
        wkString(14) = StrFont(StrConv(Joken() & Kigo(), VbStrConv.Wide), 50)
        wkString(15) = (Val(Tosu())).ToString("00")
        wkString(16) = UmaData
        ' The vote totals pass through GetNumber, then StrNumber with width 11.
        wkString(17) = StrNumber(GetNumber(HyoTan()), 11)
        wkString(18) = StrNumber(GetNumber(HyoFuk()), 11)
        wkString(19) = StrNumber(GetNumber(HyoWak()), 11)
        wkString(20) = "z"
        PAT_50_60 = String.Concat(wkString)
    End Function

    ''' <summary>
    ''' Same layout as PAT_50_60 up to UmaData, but without the three vote totals before the closing
    ''' "z".
    ''' </summary>
    Public Function PAT_95_98(ByVal UmaData As String) As String
        Dim wkString(17) As String
        wkString(0) = Date8()
        wkString(1) = Date8()
        wkString(2) = "00"
        wkString(3) = GetDate8()
        wkString(4) = "00"
        wkString(5) = StrFont(Baba(), 4)
        wkString(6) = Year()
        wkString(7) = (Val(Kaiji())).ToString("00")
        wkString(8) = (Val(Nichi())).ToString("00")
        wkString(9) = (Val(Race())).ToString("00")
        wkString(10) = "0 "
        wkString(11) = GetOdds()
        wkString(12) = StrFont(StrConv(Hondai(), VbStrConv.Wide), 28)
        wkString(13) = StrFont(StrConv(Sara(), VbStrConv.Wide), 14)
        wkString(14) = StrFont(StrConv(Joken() & Kigo(), VbStrConv.Wide), 50)
        wkString(15) = (Val(Tosu())).ToString("00")
        wkString(16) = UmaData
        wkString(17) = "z"
        PAT_95_98 = String.Concat(wkString)
    End Function

End Class
