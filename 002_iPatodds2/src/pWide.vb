' Parses fixed-width records from ".wide" text files, each cut into a 12-position header read by
' Baba/Race/Tosu/Kaiji/Nichi, a 12-position timestamp, a 128-position text block and a
' 2754-position block of 153 slots of 18 positions each. A record is loaded by Pat_Odds (last
' line), Pat_Time (first line later than a given stamp) or KS_OPEN followed by KS_READ (any line
' by index), and on success each of these sets DenBaba, DenDate, DenText, OdzText and t, which the
' accessors then read. Pair accessors turn two entry numbers into a slot index through Uods.
' Odds_Ninki and Odds_Ninki_Sort build ranking arrays that Rank, RankUma and the Srt* functions
' read only after those subs have run. Loop counters and retText are class fields shared by all
' methods, so calls on one instance must not overlap.
Option Compare Text
Public Class pWide
    Dim OdzFile As Boolean
    Dim strData As String
    Dim DenText, DenBaba, DenDate, OdzDate, OdzText As String
    Dim retText As String
    ''' <summary>
    ''' t holds intVal(Tosu()) of the loaded record and bounds every entry number the pair accessors
    ''' accept; kz is both a scratch count and the value Count() returns.
    ''' </summary>
    Dim i, j, k, u, t, kz As Integer
    Dim OdzNinki() As String
    Dim UmaNinki() As String
    Private Structure Odz_Srt_Info
        Dim Odds As String
        Dim Uma1 As Integer
        Dim Uma2 As Integer
    End Structure
    ''' <summary>
    ''' Filled 1-based by Odds_Ninki_Sort; 153 is the slot count of OdzText (2754 / 18), and the
    ''' array is resized to t*(t-1)/2 rows on each sort.
    ''' </summary>
    Dim Odz(153) As Odz_Srt_Info
    Dim Srt As Sort
    ''' <summary>
    ''' Scratch grid rebuilt by both ranking subs; column 1 is the key handed to Srt.Sort_Min and
    ''' the other columns carry entry numbers along with it.
    ''' </summary>
    Dim SrtOdz(999, 9) As String
    Dim strOdds() As String
    Sub Pat_Odds(ByVal Yomi As String)
        t = 0
        OdzFile = False
        strData = ""
        DenBaba = ""
        DenDate = ""
        DenText = ""
        OdzText = ""
        ' OdzDate comes from characters 3 to 10 of the path argument, not from the record, and is
        ' what Date8 returns.
        OdzDate = Mid(Yomi, 3, 8)
        If IO.File.Exists(Yomi & ".wide") Then
            Dim gyo As String()

            '2022/09/28(水) 確定前を取ってくるので、StreamReader を利用
            Dim sR As New IO.StreamReader(Yomi & ".wide", System.Text.Encoding.Default)
            strData = sR.ReadToEnd()
            ' The last split piece is used, or the one before it when the text ends with CRLF;
            ' e.g. "A" CRLF "B" CRLF splits into "A", "B", "", so kz = 2 and the blank piece gives
            ' way to "B".
            gyo = Split(strData, vbCrLf)
            kz = gyo.GetUpperBound(0)
            strData = gyo(kz)
            If kz > 0 Then
                If strData.Trim = "" Then
                    strData = gyo(kz - 1)
                End If
            End If
            sR.Close()

            OdzFile = True
            ' Record layout by MidB position: 1-12 header, 13-24 timestamp, 25-152 text block,
            ' 153-2906 pair slots.
            DenBaba = MidB(strData, 1, 12)
            DenDate = MidB(strData, 13, 12)
            DenText = MidB(strData, 25, 128)
            OdzText = MidB(strData, 153, 2754)
            t = intVal(Tosu())
        End If
    End Sub

    Sub Pat_Time(ByVal Yomi As String, ByVal Manual As String)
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
        If IO.File.Exists(Yomi & ".wide") Then
            Dim sR As New IO.StreamReader(Yomi & ".wide", System.Text.Encoding.Default)
            Do Until sR.EndOfStream
                Dim flDat As String = sR.ReadLine
                If flDat.Trim <> "" Then
                    strData = flDat
                    DenDate = MidB(strData, 13, 12)
                    ' The 12-character yyyymmddhhmm string is compared with Manual as text. The
                    ' loop stops on the first nonblank line later than Manual and keeps that line,
                    ' so for Manual "202209281500" and lines stamped 1455, 1500, 1505 the 1505
                    ' line is loaded. If no line is later, the last nonblank line stays.
                    If Year() & Month() & Day() & GetOdds() > Manual Then
                        Exit Do
                    End If
                End If
            Loop
            sR.Close()

            ' OdzFile becomes True even when every line was blank, in which case all fields are
            ' cut from an empty strData.
            OdzFile = True
            DenBaba = MidB(strData, 1, 12)
            DenDate = MidB(strData, 13, 12)
            DenText = MidB(strData, 25, 128)
            OdzText = MidB(strData, 153, 2754)
            t = intVal(Tosu())
        End If
    End Sub

    ''' <summary>
    ''' Loads every line of the file Yomi (full name, extension included) for KS_READ, which takes
    ''' 1 to Count(); element 0 stays empty.
    ''' </summary>
    Sub KS_OPEN(ByVal Yomi As String)
        k = 0
        kz = 0
        strOdds = Nothing
        OdzFile = False
        If IO.File.Exists(Yomi) Then
            Dim sR As New IO.StreamReader(Yomi, System.Text.Encoding.Default)
            DenText = sR.ReadToEnd()
            ' Counts CR-separated pieces, less one when the text ends with CRLF.
            kz = DenText.Split(vbCr).Length
            If DenText.EndsWith(vbCrLf) Then
                kz = kz - 1
            End If
            ReDim Preserve strOdds(kz)
            sR.Close()
            ' A second reader is opened because the first has already been read to the end; lines
            ' go into strOdds(1) upward, in the array sized by the first pass.
            sR = New IO.StreamReader(Yomi, System.Text.Encoding.Default)
            Do Until sR.EndOfStream
                k = k + 1
                strOdds(k) = sR.ReadLine
            Loop
            sR.Close()
            OdzFile = True
        End If
    End Sub

    Sub KS_READ(ByVal Index As Integer)
        If OdzFile Then
            ' Index must lie within 1 to Count(); strOdds(0) is never filled.
            strData = strOdds(Index)
            DenBaba = MidB(strData, 1, 12)
            DenDate = MidB(strData, 13, 12)
            DenText = MidB(strData, 25, 128)
            OdzText = MidB(strData, 153, 2754)
            t = intVal(Tosu())
        End If
    End Sub

    ''' <summary>
    ''' The line count after KS_OPEN; Pat_Odds and Odds_Ninki_Sort overwrite it.
    ''' </summary>
    Function Count() As Integer
        Return kz
    End Function

    Function FileExists() As Boolean
        Return OdzFile
    End Function
    Function Baba() As String
        Return MidB(DenBaba, 1, 4)
    End Function
    Function Race() As String
        Return MidB(DenBaba, 5, 2)
    End Function
    Function Tosu() As String
        Return MidB(DenBaba, 7, 2)
    End Function
    Function Kaiji() As String
        Return MidB(DenBaba, 9, 2)
    End Function
    Function Nichi() As String
        Return MidB(DenBaba, 11, 2)
    End Function

    Function Year() As String
        Return MidB(DenDate, 1, 4)
    End Function
    Function Month() As String
        Return MidB(DenDate, 5, 2)
    End Function
    Function Day() As String
        Return MidB(DenDate, 7, 2)
    End Function
    Function Hour() As String
        Return MidB(DenDate, 9, 2)
    End Function
    Function Minute() As String
        Return MidB(DenDate, 11, 2)
    End Function
    Function GetOdds() As String
        Return Hour() & Minute()
    End Function
    Function Kakutei() As String
        Dim FLG As String = "0"
        If MidB(DenText, 1, 1) = "1" Then
            FLG = "1"
        Else
            ' A record stamped 20:00 also counts as "1" when its own date equals KS(1).Date8.
            If GetOdds() = "2000" And KS(1).Date8 = Year() & Month() & Day() Then
                FLG = "1"
            End If
        End If
        Kakutei = FLG
    End Function
    Function Hondai() As String
        Return MidB(DenText, 2, 30).Trim
    End Function
    Function Sara() As String
        Return StrConv(MidB(DenText, 32, 10).Trim, vbWide)
    End Function
    Function Kigo() As String
        Return MidB(DenText, 42, 16).Trim
    End Function
    Function Joken() As String
        Dim retValue As String
        Dim wTemp As String = Trim(MidB(DenText, 58, 10))
        ' The three graded labels drop their suffix so that Grade can match "G1", "G2" or "G3"
        ' exactly; any other text is returned trimmed.
        If wTemp = "G1 ｵｰﾌﾟﾝ" Then
            retValue = "G1"
        ElseIf wTemp = "G2 ｵｰﾌﾟﾝ" Then
            retValue = "G2"
        ElseIf wTemp = "G3 ｵｰﾌﾟﾝ" Then
            retValue = "G3"
        Else
            retValue = MidB(DenText, 58, 10).Trim
        End If
        Return retValue
    End Function
    Function Kyori() As String
        Return MidB(DenText, 68, 4).Trim
    End Function
    Function Turf() As String
        Return StrConv(MidB(DenText, 72, 10).Trim, vbWide)
    End Function
    Function Tenki() As String
        Return MidB(DenText, 82, 8).Trim
    End Function
    Function Jotai() As String
        Return MidB(DenText, 90, 12).Trim
    End Function
    Function Start() As String
        Return MidB(DenText, 102, 5)
    End Function
    Function HyoUma() As String
        Return MidB(DenText, 109, 10)
    End Function
    Function Hyo() As String
        Return MidB(DenText, 119, 10)
    End Function
    Function Hasou() As String
        retText = ""
        If InStr(Start(), ":") = 0 Then
        Else
            ' The colon is removed and the result is padded to four digits, e.g. " 9:45" becomes
            ' "945" and then "0945". A result of another length gives "0000", and no colon at all
            ' gives "".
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
    Function Week() As String
        Dim dTemp As DateTime
        retText = Year() & "/" & Month() & "/" & Day()
        ' If the date does not parse, dTemp keeps its default value, so the weekday name returned
        ' is that of DateTime's default date, formatted by the current culture.
        If DateTime.TryParse(retText, dTemp) = True Then
            dTemp = DateTime.Parse(retText)
        End If
        Week = dTemp.ToString("ddd")
    End Function
    Function Label() As String
        If Hondai() = "" Then
            Label = Sara() & " " & Kigo()
        Else
            Label = Hondai()
        End If
    End Function
    Function Grade() As String
        retText = ""
        Dim washi As String = Joken()
        If washi = "G1" Then
            retText = "G1"
        ElseIf washi = "G2" Then
            retText = "G2"
        ElseIf washi = "G3" Then
            retText = "G3"
        End If
        Return retText
    End Function
    Function OddsTimeSeries() As String
        retText = ""
        If OdzFile Then
            retText = Hour() & ":" & Minute()
        End If
        Return retText
    End Function
    Function OddsTime() As String
        retText = ""
        If Kakutei() = "1" Then
            retText = "確定"
        ElseIf OdzFile = True Then
            retText = Hour() & ":" & Minute()
        End If
        Return retText
    End Function


    Sub Odds_Ninki()
        Dim intOdds As Double
        Dim Temp As Double
        Dim valOdds As Double
        If OdzFile = False Then Exit Sub
        SrtOdz = Nothing
        ' Row i stands for entry i, column 1 holds its summed WideL values and column 2 its
        ' number.
        ReDim SrtOdz(t, 2)
        Srt = New Sort
        For i = 1 To t
            For j = 1 To t
                If i <> j Then
                    If WideL(i, j).Trim = "" Then
                    Else
                        valOdds = Val(WideL(i, j))
                        ' A WideL that reads as 0 counts as 9999.9, while a blank one adds nothing
                        ' to the sum.
                        If valOdds = 0 Then
                            intOdds = 9999.9
                        Else
                            intOdds = Val(WideL(i, j))
                        End If
                        Temp += intOdds
                    End If
                End If
            Next j
            SrtOdz(i, 1) = Temp
            SrtOdz(i, 2) = i
            Temp = 0
        Next i
        ' After the sort, row i names the entry at position i, and the two arrays record that
        ' mapping in both directions. E.g. if the rows end up ordered 2, 3, 1, then OdzNinki(2)=1,
        ' OdzNinki(3)=2, OdzNinki(1)=3 and UmaNinki(1..3) = 2, 3, 1.
        Srt.Sort_Min(SrtOdz, t, 1, 2)
        ReDim OdzNinki(t)
        ReDim UmaNinki(t)
        For i = 1 To t
            OdzNinki(SrtOdz(i, 2)) = i
            UmaNinki(i) = SrtOdz(i, 2)
        Next
        Srt = Nothing
    End Sub
    Sub Odds_Ninki_Sort()
        If OdzFile = False Then Exit Sub
        Odz = Nothing
        SrtOdz = Nothing
        Srt = New Sort
        ' kz is the pair count and replaces whatever Count() returned before; t = 18 gives 18*17/2
        ' = 153.
        kz = t * (t - 1) / 2
        ReDim SrtOdz(kz, 3)
        ReDim Odz(kz)
        For i = 1 To kz
            ' Pairs whose odds read as 0 or blank get 9999.9, so they sort last.
            Dim intOdds As Double = Val(zOdds(i))
            If intOdds = 0 Then
                SrtOdz(i, 1) = "9999.9"
            Else
                SrtOdz(i, 1) = Val(zOdds(i)).ToString
            End If
            SrtOdz(i, 2) = zUma1(i)
            SrtOdz(i, 3) = zUma2(i)
        Next i
        Srt.Sort_Min(SrtOdz, kz, 1, 3)
        ' Odz takes the sorted rows; Uma1 and Uma2 are converted from the strings held in SrtOdz.
        For i = 1 To kz
            Odz(i).Odds = SrtOdz(i, 1)
            Odz(i).Uma1 = SrtOdz(i, 2)
            Odz(i).Uma2 = SrtOdz(i, 3)
        Next
        Srt = Nothing
    End Sub
    Function zUma(ByVal Index As Integer) As String
        Return zUma1(Index) & "-" & zUma2(Index)
    End Function
    Function zUma1(ByVal Index As Integer) As String
        ' Slot Index starts at position 18*(Index-1)+1: Uma1 sits 1 position in (2 long), Uma2 4
        ' in (2 long), WideL 6 in (6 long) and WideH 12 in (6 long).
        Return MidB(OdzText, Index * 18 - 16, 2)
    End Function
    Function zUma2(ByVal Index As Integer) As String
        Return MidB(OdzText, Index * 18 - 13, 2)
    End Function
    Function zWideL(ByVal Index As Integer) As String
        Return MidB(OdzText, Index * 18 - 11, 6)
    End Function
    Function zWideH(ByVal Index As Integer) As String
        Return MidB(OdzText, Index * 18 - 5, 6)
    End Function
    Function zOdds(ByVal Index As Integer) As String
        ' zOdds reads the same 6 positions as zWideL, so Odds and WideL return the same text.
        Return MidB(OdzText, Index * 18 - 11, 6)
    End Function
    Function Uma1(ByVal No1 As Integer, ByVal No2 As Integer) As String
        ' Equal numbers or numbers outside 1 to t return "" before Uods is reached, so every slot
        ' index computed lies within 1 to t*(t-1)/2.
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma1(Uods(No1, No2))
        End If
        Return retText
    End Function
    Function Uma2(ByVal No1 As Integer, ByVal No2 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma2(Uods(No1, No2))
        End If
        Return retText
    End Function
    Function Uma(ByVal No1 As Integer, ByVal No2 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma(Uods(No1, No2))
        End If
        Return retText
    End Function
    Function WideL(ByVal No1 As Integer, ByVal No2 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zWideL(Uods(No1, No2))
        End If
        Return retText
    End Function
    Function WideH(ByVal No1 As Integer, ByVal No2 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zWideH(Uods(No1, No2))
        End If
        Return retText
    End Function
    Function Odds(ByVal No1 As Integer, ByVal No2 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zOdds(Uods(No1, No2))
        End If
        Return retText
    End Function
    Function Rank(ByVal Index As Integer) As Integer
        ' OdzNinki and UmaNinki exist only after Odds_Ninki has run on the loaded record.
        Return intVal(OdzNinki(Index))
    End Function
    Function RankUma(ByVal Index As Integer) As Integer
        Return intVal(UmaNinki(Index))
    End Function
    Function SrtOdds(ByVal Index As Integer) As String
        ' Reads Odz as left by the last Odds_Ninki_Sort, 1-based in sorted order.
        Return Odz(Index).Odds
    End Function
    Function SrtUma1(ByVal Index As Integer) As Integer
        Return Odz(Index).Uma1
    End Function
    Function SrtUma2(ByVal Index As Integer) As Integer
        Return Odz(Index).Uma2
    End Function
    Private Function Uods(ByVal Uma1 As Integer, ByVal Uma2 As Integer) As Integer
        Dim x As Integer = t - 1
        If Uma2 < Uma1 Then
            ' The pair is ordered low-high, and the slot is counted as if slots run 1-2, 1-3 …
            ' 1-t, 2-3 … For t = 18: (1,2) gives 17-0-17+1 = 1, (2,3) gives 34-1-16+1 = 18 and
            ' (17,18) gives 289-136-1+1 = 153.
            Uods = x * Uma2 - Uma2 * (Uma2 - 1) / 2 - (t - Uma2) + Math.Abs(Uma1 - Uma2)
        ElseIf Uma2 > Uma1 Then
            Uods = x * Uma1 - Uma1 * (Uma1 - 1) / 2 - (t - Uma1) + Math.Abs(Uma1 - Uma2)
        Else
            Uods = 0
        End If
    End Function
    Function GetDate() As String
        Return Year() & "/" & Month() & "/" & Day()
    End Function
    Function GetDate8() As String
        Return Year() & Month() & Day()
    End Function
    Function Date8() As String
        ' Unlike GetDate8, this is taken from the path given to Pat_Odds or Pat_Time and is not
        ' changed by KS_OPEN or KS_READ.
        Return OdzDate
    End Function
End Class
