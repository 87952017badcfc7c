' Loads one fixed-width odds record from a text file named after the race path plus ".wak" and
' exposes its fields through MidB byte offsets: a header, a 21-byte-per-horse odds block and a
' 36-entry bracket-pair block. Pat_Odds or Pat_Time must run first, because every accessor reads
' the shared strData, OdzText and WakText and the horse count t that they set. Odds_Ninki and
' Odds_Ninki_Sort then fill the rank and sort arrays that the Rank* and Srt* getters return, and
' those arrays stay empty until they run. Bracket numbers, colours and two fixed-layout output
' lines are built from the same loaded record. Option Compare Text makes every string = and > here
' a case-insensitive text comparison.
Option Compare Text

Imports System.Text

Public Class pWak

    ''' <summary>
    ''' Set to True once a .wak file has been found and read; FileExists and OddsTime report it.
    ''' </summary>
    Private OdzFile As Boolean
    ''' <summary>
    ''' The single record line chosen by Pat_Odds or Pat_Time; every header accessor slices it at
    ''' fixed byte positions.
    ''' </summary>
    Private strData As String
    Private DenText As String
    Private DenBaba As String
    Private DenDate As String
    Private OdzDate As String
    ''' <summary>
    ''' Per-horse block: 378 bytes from position 173, which is 18 slots of 21 bytes read by uWak,
    ''' Uma, Tan, FukL and FukH.
    ''' </summary>
    Private OdzText As String
    Private retText As String
    ''' <summary>
    ''' Bracket-pair block: 360 bytes from position 551, directly after OdzText, as 36 entries of 10
    ''' bytes addressed through Wods or by entry number.
    ''' </summary>
    Private WakText As String

    ''' <summary>
    ''' Row type for the sorted tables; Odz keeps bracket numbers in Uma1 and Uma2, while TanSort,
    ''' FklSort and FkhSort use Uma1, Wak1 and Sisu.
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
    ''' Counters shared at class level; t is the horse count taken from Tosu when a record loads. It
    ''' bounds every per-horse loop and Wakjun reads it, so it stays 0 until Pat_Odds or Pat_Time
    ''' finds a file.
    ''' </summary>
    Dim i, j, k, u, t, kz As Integer
    ''' <summary>
    ''' Rank arrays indexed by horse number 1 to 18 (slot 0 unused), filled by Odds_Ninki.
    ''' </summary>
    Dim TanNinki(18) As String
    Dim LowNinki(18) As String
    Dim FukNinki(18) As String
    ''' <summary>
    ''' WakNinki maps rank to bracket number and NinkiRank maps bracket number to rank, both over 1
    ''' to 8.
    ''' </summary>
    Dim WakNinki(8) As String
    Dim NinkiRank(8) As String
    Dim OdzNinki() As String
    Dim UmaNinki() As String
    ''' <summary>
    ''' Odz holds the 36 bracket-pair entries in ascending odds order; TanSort, FklSort and FkhSort
    ''' are indexed by horse number (see Odds_Ninki_Sort).
    ''' </summary>
    Dim Odz(36) As Odz_Srt_Info
    Dim TanSort(18) As Odz_Srt_Info
    Dim WakSort(36) As Odz_Srt_Info
    Dim FklSort(18) As Odz_Srt_Info
    Dim FkhSort(36) As Odz_Srt_Info
    Dim Srt As Sort

    Public Sub Pat_Odds(ByVal Yomi As String)
        ' Clears the previous load first, so when the file is missing FileExists returns False and
        ' both blocks are empty strings.
        t = 0
        OdzFile = False
        strData = ""
        OdzText = ""
        WakText = ""
        ' Date8 returns the 8 characters after the 2-character venue in the file name.
        OdzDate = Mid(Mid(Yomi, InStrRev(Yomi, "\") + 1), 3, 8)

        ' Only the last record in the file is kept: the text is split on CRLF and the final
        ' element taken.
        If System.IO.File.Exists(Yomi & ".wak") Then
            Dim Sr As System.IO.StreamReader
            Sr = New System.IO.StreamReader(Yomi & ".wak", System.Text.Encoding.Default)
            strData = Sr.ReadToEnd()
            Dim dt() As String = Split(strData, vbCrLf)
            kz = dt.GetUpperBound(0)
            strData = dt(kz)
            ' A file ending in CRLF leaves an empty last element, so the line before it is used.
            ' The kz > 0 guard keeps a single-line file from indexing dt(-1), and only one
            ' trailing blank line is stepped over.
            If kz > 0 Then
                If strData.Trim = "" Then strData = dt(kz - 1)
            End If
            Sr.Close()
            OdzFile = True
            OdzText = MidB(strData, 173, 740)
            OdzText = MidB(strData, 173, 378)
            ' Bytes 173 to 550 are the 18 horse slots and 551 to 910 the 36 pair entries, so the
            ' two blocks sit back to back.
            WakText = MidB(strData, 551, 360)
            ' Tosu reads strData, so t can only be set after strData holds its final line.
            t = 受渡.intVal(Tosu)
        End If
    End Sub

    Public Sub Pat_Time(ByVal Yomi As String, ByVal Manual As String)

        ' An empty Manual means no cut-off time, so the last record is loaded instead.
        If Manual = "" Then
            Call Pat_Odds(Yomi)
            Exit Sub
        End If

        t = 0
        OdzFile = False
        strData = ""
        OdzText = ""
        WakText = ""
        OdzDate = Mid(Mid(Yomi, InStrRev(Yomi, "\") + 1), 3, 8)

        If System.IO.File.Exists(Yomi & ".wak") Then
            Dim Sr As System.IO.StreamReader
            Sr = New System.IO.StreamReader(Yomi & ".wak", System.Text.Encoding.Default)

            ' Lines are scanned in file order. Each non-blank line becomes strData, and the loop
            ' stops at the first line whose 12-character yyyyMMddHHmm stamp sorts after Manual, so
            ' that later record is the one kept; if none is later, the last non-blank line stays.
            ' Example: with records at 1500 and 1510 on Manual's date and Manual ending in 1505,
            ' the 1510 record is kept. This is a string comparison, so Manual must use the same
            ' 12-digit form.
            Do Until Sr.EndOfStream
                Dim Wak As String = Sr.ReadLine()
                If Wak.Trim <> "" Then
                    strData = Wak
                    If Year() & Month() & Day() & GetOdds() > Manual Then Exit Do
                End If
            Loop

            Sr.Close()
            ' OdzFile becomes True even when no non-blank line was found, which leaves strData
            ' empty.
            OdzFile = True
            OdzText = MidB(strData, 173, 740)
            OdzText = MidB(strData, 173, 378)
            WakText = MidB(strData, 551, 360)
            t = 受渡.intVal(Tosu)
        End If
    End Sub

    Public Function FileExists() As Boolean
        Return (OdzFile)
    End Function

    Public Function WakOdds() As Boolean
        Dim z As Boolean = True
        ' Pair odds count as available only with more than 8 horses; a 9-horse field also fails
        ' when horse 8 or 9 shows the marker string in its Tan field. Or evaluates every operand,
        ' so Tan(8) and Tan(9) are read even when t <= 8.
        If t <= 8 Or (t = 9 And Tan(8).Trim = "ﾄﾘｹｼ") Or (t = 9 And Tan(9).Trim = "ﾄﾘｹｼ") Then
            z = False
        End If
        Return (z)
    End Function

    ''' <summary>
    ''' Header layout in bytes: 1-4 Baba, 5-6 Race, 7-8 Tosu, 9-10 Kaiji, 11-12 Nichi, 13-24 date
    ''' and time, and 25 the flag read by Kakutei; the text fields follow up to byte 172.
    ''' </summary>
    Public Function Baba() As String
        Return (MidB(strData, 1, 4))
    End Function

    Public Function Race() As String
        Return (MidB(strData, 5, 2))
    End Function

    Public Function Tosu() As String
        Return (MidB(strData, 7, 2))
    End Function

    Public Function Kaiji() As String
        Return (MidB(strData, 9, 2))
    End Function

    Public Function Nichi() As String
        Return (MidB(strData, 11, 2))
    End Function

    ' ===[時間受渡し]===

    Public Function Year() As String
        Return (MidB(strData, 13, 4))
    End Function

    Public Function Month() As String
        Return (MidB(strData, 17, 2))
    End Function

    Public Function Day() As String
        Return (MidB(strData, 19, 2))
    End Function

    Public Function Hour() As String
        Return (MidB(strData, 21, 2))
    End Function

    Public Function Minute() As String
        Return (MidB(strData, 23, 2))
    End Function

    Public Function GetOdds() As String
        Return (Hour() & Minute())
    End Function

    Public Function Kakutei() As String
        Dim a As String = "0"
        ' A "1" in byte 25 marks the record directly. Otherwise a record timed 1730 also counts
        ' when KsSum is positive and its date equals the Date8 of the first 開催情報.KS entry; AndAlso
        ' skips KS(1) when KsSum is 0.
        If MidB(strData, 25, 1) = "1" Then
            a = "1"
        ElseIf GetOdds() = "1730" Then
            If 開催情報.KsSum > 0 AndAlso 開催情報.KS(1).Date8 = Year() & Month() & Day() Then
                a = "1"
            End If
        End If
        Return (a)
    End Function

    ' ===[本題受渡し]===

    Public Function Hondai() As String
        Return (MidB(strData, 26, 30).Trim)
    End Function

    Public Function Sara() As String
        ' StrConv with vbWide turns half-width characters into full-width after trimming.
        Return (StrConv(MidB(strData, 56, 26).Trim, vbWide))
    End Function

    Public Function Kigo() As String
        Return ("")
    End Function

    Public Function Joken() As String
        Return (MidB(strData, 82, 10).Trim)
    End Function

    ' ===[ 距離]===

    Public Function Kyori() As String
        Return (MidB(strData, 92, 4).Trim)
    End Function

    Public Function Turf() As String
        Return (StrConv(MidB(strData, 96, 10).Trim, vbWide))
    End Function

    Public Function Tenki() As String
        Return (MidB(strData, 106, 8).Trim)
    End Function

    Public Function Jotai() As String
        Return (MidB(strData, 114, 12).Trim)
    End Function

    ''' <summary>
    ''' Five raw bytes including the colon, left untrimmed; Hasou reshapes them.
    ''' </summary>
    Public Function Start() As String
        Return (MidB(strData, 126, 5))
    End Function

    Public Function HyoTan() As String
        Return (MidB(strData, 133, 10))
    End Function

    Public Function HyoFuk() As String
        Return (MidB(strData, 143, 10))
    End Function

    Public Function HyoWak() As String
        Return (MidB(strData, 153, 10))
    End Function

    Public Function Hyo() As String
        Return (MidB(strData, 163, 10))
    End Function

    ' ===[出走時間受渡し]===

    Public Function Hasou() As String
        retText = ""
        ' Removes the colon and pads to four digits: "9:30 " becomes "9" & "30 ", trimmed to
        ' "930", then "0930". Any other length gives "0000", and a Start without a colon gives an
        ' empty string.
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
        Return (retText)
    End Function

    ' ===[曜日返し]===

    Public Function Week() As String
        retText = Year() & "/" & Month() & "/" & Day()
        ' If the date fails to parse, dt stays at DateTime's default and that day's weekday is
        ' returned.
        Dim dt As DateTime
        If DateTime.TryParse(retText, dt) Then
            dt = DateTime.Parse(retText) '曜日を表示（例："2008/04/12"なら土が返る）
        End If
        ' ToString("ddd") uses the current culture's abbreviated day name.
        Return (dt.ToString("ddd"))
    End Function

    Public Function Label() As String
        ' An empty Hondai falls back to Sara joined with Kigo.
        If Hondai() = "" Then
            Return (Sara() & " " & Kigo())
        Else
            Return (Hondai())
        End If
    End Function

    Public Function Grade() As String
        retText = ""
        ' Only these three exact Joken values map to a grade, compared case-insensitively under
        ' Option Compare Text; any other value, including one with different spacing, yields an
        ' empty string.
        Dim Joken As String = Me.Joken
        If Joken = "G1 ｵｰﾌﾟﾝ" Then
            retText = "G1"
        ElseIf Joken = "G2 ｵｰﾌﾟﾝ" Then
            retText = "G2"
        ElseIf Joken = "G3 ｵｰﾌﾟﾝ" Then
            retText = "G3"
        End If
        Return (retText)
    End Function

    Public Function OddsTime() As String
        retText = ""
        ' Kakutei takes priority over the time, and the time is shown only when a file was loaded.
        If Kakutei() = "1" Then
            retText = "確定"
        ElseIf OdzFile Then
            retText = Hour() & ":" & Minute()
        End If
        Return (retText)
    End Function

    Public Sub Odds_Ninki()
        Dim Toansu As Double
        Dim LowDng As Double
        Dim FukDng As Double
        Dim Angsu As Double
        Dim LowAng As Double
        Dim FukAng As Double
        ' These locals hide the class arrays of the same names, which is why the results are
        ' written through Me.
        Dim TanNinki As Integer
        Dim LowNinki As Integer
        Dim FukNinki As Integer

        ' Each horse's rank is 1 plus the number of other horses with a positive, strictly smaller
        ' value, so ties share a rank and the next rank is skipped. Example with t = 4 and Tan
        ' values 2.5, 4.0, 2.5 and 0: the ranks are 1, 3, 1 and 4, because a zero value is given
        ' rank t.
        For i = 1 To t
            TanNinki = 1
            LowNinki = 1
            FukNinki = 1

            ' Val yields 0 for blank or non-numeric fields, and 0 is treated as no odds.
            Toansu = Val(Tan(i)) '単正
            LowDng = Val(FukL(i)) '複正
            FukDng = Val(FukH(i))

            If Toansu > 0 Then

                For j = 1 To t

                    Angsu = Val(Tan(j)) '単相
                    LowAng = Val(FukL(j)) '複相
                    FukAng = Val(FukH(j))

                    If Toansu > Angsu And Angsu > 0 And i <> j Then
                        TanNinki = TanNinki + 1
                    End If
                    If LowDng > LowAng And LowAng > 0 And i <> j Then
                        LowNinki = LowNinki + 1
                    End If
                    If FukDng > FukAng And FukAng > 0 And i <> j Then
                        FukNinki = FukNinki + 1
                    End If
                Next

            End If

            Select Case Toansu
                Case 0
                    Me.TanNinki(i) = t.ToString
                Case Else
                    Me.TanNinki(i) = TanNinki.ToString
            End Select
            Select Case LowDng
                Case 0
                    Me.LowNinki(i) = t.ToString
                Case Else
                    Me.LowNinki(i) = LowNinki.ToString
            End Select
            Select Case FukDng
                Case 0
                    Me.FukNinki(i) = t.ToString
                Case Else
                    Me.FukNinki(i) = FukNinki.ToString
            End Select
        Next

        'Wak ninki

        Dim tmpDbl(,) As Double = New Double((8), (5)) {}
        Dim nbDbl As Double

        ' Scores each bracket by summing its pair odds against the seven other brackets, with a
        ' missing value counted as 999 so it pushes the bracket down; column 2 carries the bracket
        ' number through the sort.
        For i = 1 To 8
            For j = 1 To 8
                If i <> j Then
                    Select Case Val(Odds(i, j))
                        Case 0
                            Angsu = 999
                        Case Else
                            Angsu = Val(Odds(i, j))
                    End Select
                    nbDbl = nbDbl + Angsu
                End If
            Next
            tmpDbl(i, 1) = nbDbl
            tmpDbl(i, 2) = i
            ' Reset for each bracket; the first time, nbDbl starts at 0 as a fresh Double.
            nbDbl = 0
        Next

        ' The loop below takes each row's position after Sort_Min_Double as its rank, so rank 1 is
        ' the row left in slot 1.
        Dim r As New Sort
        r.Sort_Min_Double(tmpDbl, 8, 1, 2)
        r = Nothing

        ' Example: if bracket 5 ends up in slot 1, WakNinki(1) = "5" and NinkiRank(5) = "1".
        For i = 1 To 8
            u = 受渡.intVal(tmpDbl(i, 2).ToString)
            Me.NinkiRank(u) = i.ToString
            Me.WakNinki(i) = tmpDbl(i, 2).ToString
        Next

    End Sub

    Public Sub Odds_Ninki_Sort()

        Dim Srt As Sort
        ' Columns 1-3 hold Tan, FukL and FukH, column 4 the horse number and column 5 its bracket
        ' from Wakjun; rows 1 to t are used.
        Dim uOz(,) As Double = New Double((18), (5)) {}
        Dim uNo As Integer

        Dim uOdz As Double 'Odz
        Dim uFkl As Double 'FukL


        For i = 1 To t

            'Odds
            If Val(Tan(i)) = 0 Then
                uOz(i, 1) = 1000
            Else
                uOz(i, 1) = Val(Tan(i))
            End If
            If Val(FukL(i)) = 0 Then
                uOz(i, 2) = 100
            Else
                uOz(i, 2) = Val(FukL(i))
            End If
            If Val(FukH(i)) = 0 Then
                uOz(i, 3) = 100
            Else
                uOz(i, 3) = Val(FukH(i))
            End If

            uOz(i, 4) = i

            uOz(i, 5) = Val(Wakjun(i))


        Next

        ' ReDim discards earlier results, including Sisu strings, before the arrays are refilled.
        ReDim TanSort(18), FklSort(18), FkhSort(36)
        Srt = New Sort

        For i = 1 To 3

            Srt = New Sort
            ' uOz is sorted in place on each pass, so row order changes between passes while
            ' column 4 keeps each row tied to its horse.
            Srt.Sort_Min_Double(uOz, t, i, 5)

            For j = 1 To t

                ' Results are stored at the horse's own number, not at the sorted position; the
                ' sort only decides which horse comes next for Sisu.
                uNo = uOz(j, 4)
                uOdz = 0.0
                uFkl = 0.0

                Select Case i
                    Case 1
                        TanSort(uNo).Odds = uOz(j, 1).ToString
                        TanSort(uNo).Uma1 = 受渡.intVal(uOz(j, 4).ToString)
                        TanSort(uNo).Wak1 = 受渡.intVal(uOz(j, 5).ToString)
                        uOdz = Val(uOz(j, 1))
                        ' Sisu is the next sorted value divided by this one, and it is written
                        ' only when a next row exists and both values are real odds in range.
                        ' Sorted Tan 2.0 then 3.5 gives "1.75"; the last row and placeholder
                        ' values get no Sisu.
                        If t > j And uOdz >= 1.0 And uOdz < 1000.0 Then
                            uFkl = Val(uOz(j + 1, 1))
                            If uFkl > 1.0 And uFkl < 1000.0 Then
                                TanSort(uNo).Sisu = (uFkl / uOdz).ToString("0.00")
                            End If
                        End If
                    Case 2
                        FklSort(uNo).Odds = uOz(j, 2).ToString
                        FklSort(uNo).Uma1 = 受渡.intVal(uOz(j, 4).ToString)
                        FklSort(uNo).Wak1 = 受渡.intVal(uOz(j, 5).ToString)
                        uOdz = Val(uOz(j, 2))
                        If t > j And uOdz >= 1.0 And uOdz < 100.0 Then
                            uFkl = Val(uOz(j + 1, 2))
                            If uFkl > 1.0 And uFkl < 100.0 Then
                                FklSort(uNo).Sisu = (uFkl / uOdz).ToString("0.00")
                            End If
                        End If
                    Case 3
                        FkhSort(uNo).Odds = uOz(j, 3).ToString
                        FkhSort(uNo).Uma1 = 受渡.intVal(uOz(j, 4).ToString)
                        FkhSort(uNo).Wak1 = 受渡.intVal(uOz(j, 5).ToString)
                        uOdz = Val(uOz(j, 3))
                        If t > j And uOdz >= 1.0 And uOdz < 100.0 Then
                            uFkl = Val(uOz(j + 1, 3))
                            If uFkl > 1.0 And uFkl < 100.0 Then
                                FkhSort(uNo).Sisu = (uFkl / uOdz).ToString("0.00")
                            End If
                        End If
                End Select

            Next

            Srt = Nothing

        Next i

        ' Reallocates uOz for the 36 pair entries (24 * 1 + 12 = 36), with columns 1-3 holding
        ' odds, first bracket and second bracket.
        uOz = New Double((24 * 1 + 12), (4 - 1)) {}

        ReDim Odz(((24 * 1) + 12))

        For i = 1 To (((24 * 1) + 12))

            ' A missing pair odds becomes 999 so it sorts last.
            If Val(zOdds(i)) = 0 Then
                uOz(i, 1) = 999
            Else
                uOz(i, 1) = Val(zOdds(i))
            End If
            uOz(i, 2) = Val(zWak1(i))
            uOz(i, 3) = Val(zWak2(i))

        Next


        Srt = New Sort
        Srt.Sort_Min_Double(uOz, ((24 * 1) + 12), 1, 3)

        ' Unlike the per-horse tables, Odz is filled by sorted position, so SrtOdds(1) is the
        ' lowest pair odds and SrtWak1/SrtWak2 give its brackets.
        For i = 1 To (24 * 1) + 12

            Odz(i).Odds = uOz(i, 1).ToString
            Odz(i).Uma1 = 受渡.intVal(uOz(i, 2).ToString)
            Odz(i).Uma2 = 受渡.intVal(uOz(i, 3).ToString)

        Next

        Srt = Nothing

    End Sub

    ''' <summary>
    ''' Each horse takes 21 bytes: byte 1 read by uWak, 2-3 by Uma, 4-9 by Tan, 10-15 by FukL and
    ''' 16-21 by FukH. Horse 2 therefore starts at byte 22 and its Tan at 25.
    ''' </summary>
    Public Function uWak(ByVal Index As Integer) As String
        Return (MidB(OdzText, 21 * Index - 20, 1))
    End Function

    Public Function Uma(ByVal Index As Integer) As String
        Return (MidB(OdzText, 21 * Index - 19, 2))
    End Function

    Public Function Tan(ByVal Index As Integer) As String
        Return (MidB(OdzText, 21 * Index - 17, 6))
    End Function

    Public Function FukL(ByVal Index As Integer) As String
        Return (MidB(OdzText, 21 * Index - 11, 6))
    End Function

    Public Function FukH(ByVal Index As Integer) As String
        Return (MidB(OdzText, 21 * Index - 5, 6))
    End Function

    Public Function Wak(ByVal u1 As Integer, ByVal u2 As Integer) As String
        Dim d As Integer
        retText = ""
        ' Wods turns the bracket pair into an entry number from 1 to 36. In each 10-byte entry,
        ' Wak reads bytes 2-4, Wak1 byte 2, Wak2 byte 4 and Odds bytes 5-10.
        d = Wods(u1, u2)
        If u1 > 0 And u1 <= 8 And u2 > 0 And u2 <= 8 Then retText = MidB(WakText, 10 * d - 8, 3)
        Return (retText)
    End Function

    Public Function Wak1(ByVal u1 As Integer, ByVal u2 As Integer) As String
        Dim d As Integer
        d = Wods(u1, u2)
        If u1 > 0 And u1 <= 8 And u2 > 0 And u2 <= 8 Then retText = MidB(WakText, 10 * d - 8, 1)
        Return (retText)
    End Function

    Public Function Wak2(ByVal u1 As Integer, ByVal u2 As Integer) As String
        Dim d As Integer
        d = Wods(u1, u2)
        If u1 > 0 And u1 <= 8 And u2 > 0 And u2 <= 8 Then retText = MidB(WakText, 10 * d - 6, 1)
        Return (retText)
    End Function

    Public Function Odds(ByVal u1 As Integer, ByVal u2 As Integer) As String
        Dim d As Integer
        d = Wods(u1, u2)
        If u1 > 0 And u1 <= 8 And u2 > 0 And u2 <= 8 Then retText = MidB(WakText, 10 * d - 5, 6)
        Return (retText)
    End Function

    ''' <summary>
    ''' Same entry layout as Wak, but addressed by flat entry number 1-36 instead of by a bracket
    ''' pair.
    ''' </summary>
    Public Function zWak(ByVal Index As Integer) As String
        Return (MidB(WakText, 10 * Index - 8, 3))
    End Function

    Public Function zWak1(ByVal Index As Integer) As String
        Return (MidB(WakText, 10 * Index - 8, 1))
    End Function

    Public Function zWak2(ByVal Index As Integer) As String
        Return (MidB(WakText, 10 * Index - 6, 1))
    End Function

    Public Function zOdds(ByVal Index As Integer) As String
        Return (MidB(WakText, 10 * Index - 5, 6))
    End Function

    ''' <summary>
    ''' Filled only by Odds_Ninki; before that the entries are Nothing.
    ''' </summary>
    Public Function RankTan(ByVal Index As Integer) As String
        Return (TanNinki(Index))
    End Function

    Public Function RankFukL(ByVal Index As Integer) As String
        Return (LowNinki(Index))
    End Function

    Public Function RankFukH(ByVal Index As Integer) As String
        Return (FukNinki(Index))
    End Function

    Public Function RankWak(ByVal Index As Integer) As String
        Return WakNinki(Index)
    End Function

    Public Function RankWakMX(ByVal Index As Integer) As String
        Return NinkiRank(Index)
    End Function

    ''' <summary>
    ''' Indexed by horse number (see Odds_Ninki_Sort); Format renders the stored numeric text with
    ''' one decimal, so a 1000 placeholder shows as "1000.0".
    ''' </summary>
    Public Function SrtTan(ByVal Index As Integer) As String
        Return Format(TanSort(Index).Odds, "0.0")
    End Function

    Public Function SrtTanUma(ByVal Index As Integer) As String
        Return TanSort(Index).Uma1.ToString
    End Function

    Public Function SrtTanWak(ByVal Index As Integer) As String
        Return TanSort(Index).Wak1.ToString
    End Function

    Public Function SrtFukL(ByVal Index As Integer) As String
        Return Format(FklSort(Index).Odds, "0.0")
    End Function

    Public Function SrtFukLUma(ByVal Index As Integer) As String
        Return FklSort(Index).Uma1.ToString
    End Function

    Public Function SrtFukLWak(ByVal Index As Integer) As String
        Return FklSort(Index).Wak1.ToString
    End Function

    Public Function SrtFukH(ByVal Index As Integer) As String
        Return Format(FkhSort(Index).Odds, "0.0")
    End Function

    Public Function SrtFukHUma(ByVal Index As Integer) As String
        Return FkhSort(Index).Uma1.ToString
    End Function

    Public Function SrtFukHWak(ByVal Index As Integer) As String
        Return FkhSort(Index).Wak1.ToString
    End Function

    Public Function SrtTanSisu(ByVal Index As Integer) As String
        Return TanSort(Index).Sisu
    End Function

    Public Function SrtFukLSisu(ByVal Index As Integer) As String
        Return FklSort(Index).Sisu
    End Function

    Public Function SrtFukHSisu(ByVal Index As Integer) As String
        Return FkhSort(Index).Sisu
    End Function

    ''' <summary>
    ''' Indexed by sorted position 1-36; a missing pair odds shows as "999.0".
    ''' </summary>
    Public Function SrtOdds(ByVal Index As Integer) As String
        Return Format(Odz(Index).Odds, "0.0")
    End Function

    Public Function SrtWak1(ByVal Index As Integer) As Integer
        Return (Odz(Index).Uma1)
    End Function

    Public Function SrtWak2(ByVal Index As Integer) As Integer
        Return (Odz(Index).Uma2)
    End Function

    ''' <summary>
    ''' Numbers bracket pairs with first &lt;= second, row by row: (1,1) to (1,8) are 1-8, (2,2) is
    ''' 9 and (8,8) is 36. With a as the smaller bracket, the entry is 8a - a(a-1)/2 - (8-a) + the
    ''' difference, so Wods(3,5) = 24 - 3 - 5 + 2 = 18. Argument order does not change the result.
    ''' </summary>
    Private Function Wods(ByVal Uma1 As Integer, ByVal Uma2 As Integer) As Integer
        If Uma2 < Uma1 Then
            Return (8 * Uma2 - Uma2 * (Uma2 - 1) / 2 - (8 - Uma2) + Math.Abs(Uma1 - Uma2))
        Else
            Return (8 * Uma1 - Uma1 * (Uma1 - 1) / 2 - (8 - Uma1) + Math.Abs(Uma1 - Uma2))
        End If
    End Function


    ' ===[枠順（1-8）]===

    Public Function Wakjun(ByVal No1 As Integer) As Integer

        '* ----------------------------------------------
        '* 説明　: 枠順を求める
        '*     　 Return値:枠順（1-8）
        '*　    　 No1:馬カウンタ
        '****************************************************************

        Dim MaxBan As Integer = 8
        Dim Ct As Integer

        ' Up to 8 horses each get their own bracket. Beyond that, Ct = t \ 8 horses go into each
        ' of the first 8 - (t Mod 8) brackets and Ct + 1 into each of the rest, counted back from
        ' bracket 8. Example t = 10: horses 1-6 take brackets 1-6, horses 7-8 bracket 7 and horses
        ' 9-10 bracket 8.
        If t <= MaxBan Then
            Wakjun = No1
        Else
            Ct = Int(t / MaxBan)
            If No1 <= (MaxBan - (t Mod MaxBan)) * Ct Then
                Wakjun = Int((No1 - 1) / Ct) + 1
            Else
                Wakjun = MaxBan - Int((t - No1) / (Ct + 1))
            End If
        End If
    End Function

    ' ===[枠色]===

    Public Function WakColor(ByVal No1 As Integer) As Color

        '* ----------------------------------------------
        '* 説明　: 枠順から馬枠色を返す
        '*     　 Return値:馬枠色
        '*　    　 No1:馬カウンタ
        '****************************************************************

        Dim f() As Color = New Color(8) {}
        f(1) = Color.White
        f(2) = ColorTranslator.FromWin32(&H404040)
        f(3) = Color.Red
        f(4) = Color.Blue
        f(5) = Color.Yellow
        f(6) = Color.Green
        f(7) = ColorTranslator.FromWin32(&H80FF)

        f(8) = ColorTranslator.FromWin32(&HC0C0FF)
        f(0) = ColorTranslator.FromWin32(&HC0C0FF)

        WakColor = f(Me.Wakjun(No1))

    End Function


    ''' <summary>
    ''' Takes the bracket number itself rather than a horse number.
    ''' </summary>
    Public Function WkRenColor(ByVal WakBanColor As Integer) As Color

        '* ----------------------------------------------
        '* 説明　: 枠番から馬枠色を返す
        '*     　 Return値:馬枠色
        '*　    　 WakBanColor:枠番
        '****************************************************************

        Dim f() As Color = New Color(8) {}
        f(1) = Color.White
        f(2) = ColorTranslator.FromWin32(&H404040)
        f(3) = Color.Red
        f(4) = Color.Blue
        f(5) = Color.Yellow
        f(6) = Color.Green
        f(7) = ColorTranslator.FromWin32(&H80FF)

        f(8) = ColorTranslator.FromWin32(&HFF80FF)
        f(0) = ColorTranslator.FromWin32(&HC0C0FF)

        WkRenColor = f(WakBanColor)

    End Function

    Public Function Wkcfont(ByVal No1 As Integer) As Color

        '* ----------------------------------------------
        '* 説明　: 枠順から色文字色の白から黒を返す
        '*     　 Return値:枠色白から
        '*　    　 No1:馬カウンタ
        '****************************************************************

        Select Case Wakjun(No1)
            ' Brackets 2, 3 and 4 get white text and all others black; the bracket comes from
            ' Wakjun, so the argument is a horse number.
            Case 2, 3, 4
                Wkcfont = System.Drawing.Color.White
            Case Else
                Wkcfont = System.Drawing.Color.Black
        End Select
    End Function

    Public Function WkRenfont(ByVal WakBanColor As Integer) As Color

        '* ----------------------------------------------
        '* 説明　: 枠番から色文字色の白から黒を返す
        '*     　 Return値:枠色白から
        '*　    　 WakBanColor:枠番
        '****************************************************************

        Select Case WakBanColor '1:白　2:黒　3:赤　4:青　5:黄　6:緑　7:橙　8:桃
            Case 2, 3, 4
                WkRenfont = System.Drawing.Color.White
            Case Else
                WkRenfont = System.Drawing.Color.Black
        End Select
    End Function

    ''' <summary>
    ''' These dates come from the record header, while Date8 returns the date cut from the file name
    ''' in Pat_Odds/Pat_Time, so the two can differ.
    ''' </summary>
    Public Function GetDate() As String
        Return (Year() & "/" & Month() & "/" & Day())
    End Function

    Public Function GetDate8() As String
        Return (Year() & Month() & Day())
    End Function

    Function Date8() As String
        Return (OdzDate)
    End Function

    ''' <summary>
    ''' Joins fixed pieces into one output line: the file-name date twice, the record date, the
    ''' venue padded by StrFont, the year, Kaiji, Nichi and Race as two digits, the record time,
    ''' full-width title fields, the horse count, the caller's UmaData, three numeric fields and a
    ''' closing "z".
    ''' </summary>
    Function PAT_50_60(ByVal UmaData As String) As String
        Dim s(20) As String

        s(0) = Date8()
        s(1) = Date8()
        s(2) = "00"
        s(3) = GetDate8()
        s(4) = "00"
        s(5) = StrFont(Baba(), 4)
        s(6) = Year()
        ' Val ignores spaces, so " 3" becomes "03", and blank text becomes "00".
        s(7) = Val(Kaiji()).ToString("00")
        s(8) = Val(Nichi()).ToString("00")
        s(9) = Val(Race()).ToString("00")
        s(10) = "0 "
        s(11) = GetOdds()
        ' Hondai is widened to full-width before StrFont fits it to 28.
        s(12) = StrFont(StrConv(Hondai(), vbWide), 28)
        s(13) = StrFont(StrConv(Sara(), vbWide), 14)
        s(14) = StrFont(StrConv(Joken() & Kigo(), vbWide), 50)
        s(15) = Val(Tosu()).ToString("00")
        s(16) = UmaData
        s(17) = StrNumber(GetNumber(HyoTan()), 11)
        s(18) = StrNumber(GetNumber(HyoFuk()), 11)
        s(19) = StrNumber(GetNumber(HyoWak()), 11)
        s(20) = "z"
        PAT_50_60 = s(0) & s(1) & s(2) & s(3) & s(4) & s(5) & s(6) & s(7) & s(8) & s(9) & s(10) & s(11) & s(12) & s(13) & s(14) & s(15) & s(16) & s(17) & s(18) & s(19) & s(20)
    End Function

    ''' <summary>
    ''' Same layout as PAT_50_60 without the three numeric fields before "z", so s has 18 pieces.
    ''' </summary>
    Function PAT_95_98(ByVal UmaData As String) As String
        Dim s(17) As String

        s(0) = Date8()
        s(1) = Date8()
        s(2) = "00"
        s(3) = GetDate8()
        s(4) = "00"
        s(5) = StrFont(Baba(), 4)
        s(6) = Year()
        s(7) = Val(Kaiji()).ToString("00")
        s(8) = Val(Nichi()).ToString("00")
        s(9) = Val(Race()).ToString("00")
        s(10) = "0 "
        s(11) = GetOdds()
        s(12) = StrFont(StrConv(Hondai(), vbWide), 28)
        s(13) = StrFont(StrConv(Sara(), vbWide), 14)
        s(14) = StrFont(StrConv(Joken() & Kigo(), vbWide), 50)
        s(15) = Val(Tosu()).ToString("00")
        s(16) = UmaData
        s(17) = "z"
        PAT_95_98 = s(0) & s(1) & s(2) & s(3) & s(4) & s(5) & s(6) & s(7) & s(8) & s(9) & s(10) & s(11) & s(12) & s(13) & s(14) & s(15) & s(16) & s(17)
    End Function

End Class
