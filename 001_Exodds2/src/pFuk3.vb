' Loads fixed-width trio odds records from a text file and answers questions about the race and
' its three-horse combinations. Pat_Odds, or Pat_Time for a chosen moment, takes one record and
' cuts it into header, date, race text and odds sections. It then reads the field size t from the
' header and builds the UmaFuk3 offset table. KS_OPEN and KS_READ instead keep every line and
' parse one of them by index. Accessors slice the cached sections, and Odds and Uma1-3 map three
' horse numbers to a slot through Yods. Odds_Ninki and Odds_Ninki_Sort need a loaded record, and
' Rank, RankUma, SrtOdds and SrtUma read the tables they leave behind.
#Region " Imports "

Imports System
Imports System.Math
Imports System.Array

#End Region

Public Class pFuk3

#Region " Declare "

    ''' <summary>
    ''' One row of the odds-ordered table that Odds_Ninki_Sort fills: the odds text and the three
    ''' horse numbers of that combination.
    ''' </summary>
    Private Structure Odz_Srt_Info
        Public Odds As String
        Public Uma1 As Integer
        Public Uma2 As Integer
        Public Uma3 As Integer
    End Structure

    ''' <summary>
    ''' Pat_Odds, Pat_Time and KS_OPEN set this to False before reading and to True after a file is
    ''' read. The methods that check it skip their work or return empty while it is False.
    ''' </summary>
    Private OdzFile As Boolean
    Private strData As String
    Private DenText As String ' 電文
    Private DenBaba As String ' 場名
    Private DenDate As String ' 発表年月日時間
    Private OdzDate As String
    ''' <summary>
    ''' Holds one 15-unit slot per combination, with slot n starting at unit 15n-14. 12240 units is
    ''' 816 slots, which is the count the kz formula in Odds_Ninki_Sort gives for t = 18.
    ''' </summary>
    Private OdzText As String ' オッズ部分
    ''' <summary>
    ''' Scratch result shared by several accessors. Each one assigns it before returning, so its
    ''' value only matters within a single call.
    ''' </summary>
    Private retText As String

    ''' <summary>
    ''' These loop counters are class fields shared across methods. A method looping on i, j or k
    ''' must not call another method that also loops on them.
    ''' </summary>
    Private i As Integer
    Private j As Integer
    Private k As Integer
    Private u As Integer ' ＥＸオッズ用ｶｳﾝﾀ
    Private t As Integer ' 頭数
    ''' <summary>
    ''' Pat_Odds sets this to the last split index, KS_OPEN to the line count and Odds_Ninki_Sort to
    ''' the combination count, so Count reflects whichever of them ran last.
    ''' </summary>
    Private kz As Integer ' 件数
    Private UmaSum As Integer ' 馬合計
    ''' <summary>
    ''' UmaFuk3(a) is the number of triples whose lowest horse is below a, which is the slot offset
    ''' where the block led by horse a begins. The load routines fill entries 1 to t-2.
    ''' </summary>
    Private UmaFuk3(18) As Integer ' 馬オフセット用配列
    Private OdzNinki() As String ' Index→人気順
    Private UmaNinki() As String ' 馬番→人気順
    Private Odz(153) As Odz_Srt_Info
    Private Srt As Sort
    ''' <summary>
    ''' Work grid for Sort_Min. Row 0 is unused, and both ranking methods ReDim it to their own
    ''' size.
    ''' </summary>
    Private SrtOdz(999, 9) As String ' オッズソート用配列
    ''' <summary>
    ''' KS_OPEN fills this from index 1, so index 0 stays empty.
    ''' </summary>
    Private strOdds() As String ' オッズファイル用配列

#End Region

#Region " PATデータ取得 "

    ''' <summary>
    ''' Clears every cached section first, so a missing file leaves t = 0 and empty fields rather
    ''' than the previous race.
    ''' </summary>
    Public Sub Pat_Odds(ByVal Yomi As String) ' 読み込みファイル名
        t = 0
        UmaSum = 0
        OdzFile = False
        strData = ""
        DenBaba = ""
        DenDate = ""
        DenText = ""
        OdzText = ""
        ' Takes characters 3 to 10 of the path string exactly as passed, directory part included.
        ' Date8 returns it unchanged.
        OdzDate = Mid(Yomi, 3, 8)
        If IO.File.Exists(Yomi) Then
            Dim Reader As New IO.StreamReader(Yomi, System.Text.Encoding.Default)
            strData = Reader.ReadToEnd
            Dim Splitor() As String = Strings.Split(strData, vbCrLf)
            kz = Splitor.GetUpperBound(0)
            strData = Splitor(kz)
            ' kz is the last split index. When the file ends in CRLF that element is blank, so the
            ' record above it is used. With a single line (kz = 0) no fallback is tried.
            If kz > 0 Then
                If strData.Trim = "" Then
                    strData = Splitor(kz - 1)
                End If
            End If
            Reader.Close()
            OdzFile = True
            ' Record layout: 12 units of race header, 12 of date and time, 128 of race text, then
            ' the odds section from unit 153.
            DenBaba = MidB(strData, 1, 12)
            DenDate = MidB(strData, 13, 12)
            DenText = MidB(strData, 25, 128)
            OdzText = MidB(strData, 153, 12240)
            ' The field size comes from header units 7-8. t drives the offset table below and
            ' every range check in the lookups.
            t = intVal(Tosu)
            ' Builds UmaFuk3 as a running sum of C(t-k, 2), the number of triples whose lowest
            ' horse is k. Example for t = 5: UmaFuk3(1) = 0, UmaFuk3(2) = 6 and UmaFuk3(3) = 9,
            ' because 6 triples are led by horse 1 and 3 by horse 2.
            For i = 1 To t - 2
                If i = 1 Then
                    UmaFuk3(1) = 0
                Else
                    k = i - 1
                    ' The product of two consecutive integers is even, so the Double from /
                    ' converts back to Integer exactly.
                    UmaSum = UmaSum + ((t - k) * (t - k - 1)) / 2
                    UmaFuk3(i) = UmaSum
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' With a non-empty Manual, this loads the first record later than Manual. The comparison is
    ''' string-based on year, month, day and HHMM joined together, so Manual must use the same
    ''' zero-padded 12-character form. An empty Manual defers to Pat_Odds.
    ''' </summary>
    Public Sub Pat_Time(ByVal Yomi As String, ByVal Manual As String) ' 読み込み時間 '2001/03/01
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
        Dim line As String
        OdzDate = Mid(Yomi, 3, 8)
        If IO.File.Exists(Yomi) Then
            Dim Reader As IO.StreamReader = New IO.StreamReader(Yomi, System.Text.Encoding.Default)
            Do Until Reader.EndOfStream
                line = Reader.ReadLine
                ' Blank lines are skipped, so they never replace the last real record.
                If Not line.Trim = "" Then
                    strData = line
                    ' DenDate is parsed inside the loop because Year, Month, Day and GetOdds read
                    ' it. The record that ends the loop is kept, and if no record is later, the
                    ' last non-blank one stays. Example: records at 1525, 1530 and 1535, with
                    ' Manual ending in 1530, load the 1535 record.
                    DenDate = MidB(strData, 13, 12)
                    If (Year() & Month() & Day() & GetOdds()) > Manual Then
                        Exit Do
                    End If
                End If
            Loop
            Reader.Close()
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
                    UmaSum = UmaSum + ((t - k) * (t - k - 1)) / 2
                    UmaFuk3(i) = UmaSum
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Reads the file twice. The first pass counts lines to size strOdds, and the second stores
    ''' each line at indices 1 to kz. Splitting on CR gives one more piece than there are CRs, and a
    ''' trailing CRLF adds an empty piece. For example, "a CRLF b CRLF" gives 3 pieces, minus 1 = 2.
    ''' </summary>
    Public Sub KS_OPEN(ByVal Yomi As String)
        k = 0
        kz = 0
        strOdds = Nothing
        OdzFile = False
        If IO.File.Exists(Yomi) Then
            Dim Reader As IO.StreamReader = New IO.StreamReader(Yomi, System.Text.Encoding.Default)
            ' DenText only holds the whole file here; KS_READ overwrites it.
            DenText = Reader.ReadToEnd
            kz = DenText.Split(Chr(13)).Length
            If DenText.EndsWith(vbCrLf) Then
                kz = kz - 1
            End If
            ' strOdds was cleared just above, so Preserve keeps nothing and the array is simply
            ' sized 0 to kz.
            ReDim Preserve strOdds(kz)
            Reader.Close()
            Reader = New IO.StreamReader(Yomi, System.Text.Encoding.Default)
            Do Until Reader.EndOfStream
                k = k + 1
                strOdds(k) = Reader.ReadLine
            Loop
            Reader.Close()
            OdzFile = True
        End If
    End Sub

    ''' <summary>
    ''' Parses record Index (1 to Count) with the same layout as Pat_Odds but does not rebuild
    ''' UmaFuk3. Combination lookups therefore use the table from the last Pat_Odds or Pat_Time
    ''' call.
    ''' </summary>
    Public Sub KS_READ(ByVal Index As Integer)
        If OdzFile Then
            strData = strOdds(Index)
            DenBaba = MidB(strData, 1, 12)
            DenDate = MidB(strData, 13, 12)
            DenText = MidB(strData, 25, 128)
            OdzText = MidB(strData, 153, 12240)
            t = intVal(Tosu)
        End If
    End Sub

    ''' <summary>
    ''' After this, KS_READ needs another KS_OPEN first.
    ''' </summary>
    Public Sub KS_Close()
        strOdds = Nothing
    End Sub

    Public Function Count() As Integer ' ファイル内データ数
        Return kz
    End Function

    Public Function FileExists() As Boolean
        Return OdzFile
    End Function

#End Region

#Region " PATロード関数 "

    ''' <summary>
    ''' Header accessors slice DenBaba: course in units 1-4, race in 5-6, field size in 7-8, then
    ''' the two page fields.
    ''' </summary>
    Public Function Baba() As String ' 競馬場
        Return MidB(DenBaba, 1, 4)
    End Function

    Public Function Race() As String ' レース番号
        Return MidB(DenBaba, 5, 2)
    End Function

    Public Function Tosu() As String 'レース頭数
        Return MidB(DenBaba, 7, 2)
    End Function

    Public Function Kaiji() As String 'ビデオページ(回)
        Return MidB(DenBaba, 9, 2)
    End Function

    Public Function Nichi() As String 'ビデオページ(日目)
        Return MidB(DenBaba, 11, 2)
    End Function

    ''' <summary>
    ''' Date accessors slice DenDate as YYYY MM DD HH MM. GetOdds joins hour and minute into the
    ''' HHMM key that Pat_Time compares.
    ''' </summary>
    Public Function Year() As String 'オッズ発表年
        Return MidB(DenDate, 1, 4)
    End Function

    Public Function Month() As String 'オッズ発表月
        Return MidB(DenDate, 5, 2)
    End Function

    Public Function Day() As String 'オッズ発表日
        Return MidB(DenDate, 7, 2)
    End Function

    Public Function Hour() As String 'オッズ発表時間
        Return MidB(DenDate, 9, 2)
    End Function

    Public Function Minute() As String 'オッズ発表分
        Return MidB(DenDate, 11, 2)
    End Function

    Public Function GetOdds() As String
        Return Hour() & Minute()
    End Function

    ''' <summary>
    ''' Returns "1" only when the first race-text unit is "1". Anything else, including an empty
    ''' record, gives "0".
    ''' </summary>
    Public Function Kakutei() As String 'オッズ確定情報
        Dim Kaku As String = "0"
        If MidB(DenText, 1, 1) = "1" Then
            Kaku = "1"
        End If
        Return Kaku
    End Function

    Public Function Hondai() As String 'レース本題
        Return MidB(DenText, 2, 30).Trim
    End Function

    ''' <summary>
    ''' Returned in full-width form through StrConv Wide, as Turf is.
    ''' </summary>
    Public Function Sara() As String 'レース副題
        Return StrConv(MidB(DenText, 32, 10).Trim, VbStrConv.Wide)
    End Function

    Public Function Kigo() As String 'レースが略称
        Return MidB(DenText, 42, 16).Trim
    End Function

    ''' <summary>
    ''' Collapses the three graded open labels to G1, G2 or G3, and returns every other condition
    ''' trimmed as stored. Grade depends on this mapping.
    ''' </summary>
    Public Function Joken() As String 'レース条件
        Dim JOKE As String
        Dim JP As String = Trim(MidB(DenText, 58, 10))
        If JP = "G1 ｵｰﾌﾟﾝ" Then
            JOKE = "G1"
        ElseIf JP = "G2 ｵｰﾌﾟﾝ" Then
            JOKE = "G2"
        ElseIf JP = "G3 ｵｰﾌﾟﾝ" Then
            JOKE = "G3"
        Else
            JOKE = MidB(DenText, 58, 10).Trim
        End If
        Return JOKE
    End Function

    Public Function Kyori() As String 'レース距離
        Return MidB(DenText, 68, 4).Trim
    End Function

    Public Function Turf() As String 'レースコース
        Return StrConv(MidB(DenText, 72, 10).Trim, VbStrConv.Wide)
    End Function

    Public Function Tenki() As String 'レース天気
        Return MidB(DenText, 82, 8).Trim
    End Function

    Public Function Jotai() As String 'レース状態
        Return MidB(DenText, 90, 12).Trim
    End Function

    Public Function Start() As String 'レース時刻
        Return MidB(DenText, 102, 5)
    End Function

    Public Function HyoUma() As String 'ヒョウシキバ
        Return MidB(DenText, 109, 10)
    End Function

    Public Function Hyo() As String 'ヒョウシキバスウ
        Return MidB(DenText, 119, 10)
    End Function

    ''' <summary>
    ''' Turns the start time into four digits by dropping the colon. "9:30" becomes "930" and then
    ''' "0930", and "15:40" becomes "1540". Any other length gives "0000", and a time with no colon
    ''' gives an empty string.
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
    ''' If the date text does not parse, dteDay keeps the default Date value, and that value's
    ''' weekday is returned. The day name uses the current culture's abbreviation.
    ''' </summary>
    Public Function Week() As String
        Dim dteDay As Date
        retText = Year() & "/" & Month() & "/" & Day()
        If Date.TryParse(retText, dteDay) Then
            dteDay = Date.Parse(retText)
        End If
        Return dteDay.ToString("ddd")
    End Function

    ''' <summary>
    ''' Uses the main title when present; otherwise it joins the subtitle and short name with a
    ''' space.
    ''' </summary>
    Public Function Label() As String
        Dim LabelText As String
        If Hondai() = "" Then
            LabelText = Sara() & " " & Kigo()
        Else
            LabelText = Hondai()
        End If
        Return LabelText
    End Function

    ''' <summary>
    ''' Returns an empty string for any race Joken does not report as G1, G2 or G3.
    ''' </summary>
    Public Function Grade() As String 'HTMLタグ用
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

#End Region

#Region " PATユーザー関数 "

    ''' <summary>
    ''' Shows "確定" for final odds, otherwise the announcement time as HH:MM, or an empty string if
    ''' no file was read.
    ''' </summary>
    Public Function OddsTime() As String
        retText = ""
        Dim fKaku As String = Kakutei() ' 確定情報
        If fKaku = "1" Then
            retText = "確定"
        Else
            If OdzFile Then
                retText = Hour() & ":" & Minute()
            End If
        End If
        Return retText
    End Function

    ''' <summary>
    ''' Gives the same time text as OddsTime but always as HH:MM, even for final odds.
    ''' </summary>
    Public Function OddsTimeSeries() As String 'ContextMenuStrip用（確定含）
        retText = ""
        If OdzFile Then
            retText = Hour() & ":" & Minute()
        End If
        Return retText
    End Function

    ''' <summary>
    ''' Ranks horses against a fixed Axis horse. Each horse i gets the sum of the odds of every
    ''' triple holding Axis and i, with missing or zero odds counted as 99999.9. Rows are then
    ''' ordered on that sum by Sort_Min. The Axis row is never added to and keeps a sum of 0.
    ''' </summary>
    Public Sub Odds_Ninki(ByVal Axis As Integer)
        If OdzFile Then
            SrtOdz = Nothing
            ReDim SrtOdz(t, 2)
            Srt = New Sort
            For i = 1 To t
                ' DblOdds has no initializer, and VB keeps such a local's value between loop
                ' passes, so the reset at the end of each i is required.
                Dim DblOdds As Double
                Dim OddsVal As Double
                Dim fVal As Double
                For j = 1 To t
                    If Not Axis = i And Not Axis = j And Not i = j Then
                        fVal = Val(Odds(Axis, i, j))
                        If fVal = 0 Then
                            OddsVal = 99999.9
                        Else
                            OddsVal = fVal
                        End If
                        DblOdds = DblOdds + OddsVal
                    End If
                Next j
                SrtOdz(i, 1) = DblOdds
                SrtOdz(i, 2) = i
                DblOdds = 0
            Next i
            Srt.Sort_Min(SrtOdz, t, 1, 2)
            ReDim OdzNinki(t)
            ReDim UmaNinki(t)
            ' Row i now holds the i-th horse in sorted order. If horse 7 lands in row 1, then
            ' OdzNinki(7) = 1 and UmaNinki(1) = 7.
            For i = 1 To t
                OdzNinki(SrtOdz(i, 2)) = i
                UmaNinki(i) = SrtOdz(i, 2)
            Next i
            Srt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Orders every combination slot by odds. kz becomes C(t,3); for t = 10 that is 10*9*8/6 = 120.
    ''' Each slot's odds and horse numbers are copied into SrtOdz, sorted on column 1 by Sort_Min,
    ''' and stored in Odz for SrtOdds and SrtUma1/2.
    ''' </summary>
    Public Sub Odds_Ninki_Sort()
        If OdzFile Then
            Odz = Nothing
            SrtOdz = Nothing
            Srt = New Sort
            kz = (t * (t - 1) * (t - 2)) / 6
            ReDim SrtOdz(kz, 4)
            ReDim Odz(kz)
            For i = 1 To kz
                ' Slots whose odds are zero or non-numeric get 99999.9, so they sort last.
                Dim dblVal As Double = Val(zOdds(i))
                If dblVal = 0 Then
                    SrtOdz(i, 1) = "99999.9"
                Else
                    SrtOdz(i, 1) = (Val(zOdds(i))).ToString
                End If
                SrtOdz(i, 2) = zUma1(i)
                SrtOdz(i, 3) = zUma2(i)
                SrtOdz(i, 4) = zUma3(i)
            Next i
            Srt.Sort_Min(SrtOdz, kz, 1, 4)
            For i = 1 To kz
                Odz(i).Odds = SrtOdz(i, 1)
                Odz(i).Uma1 = SrtOdz(i, 2)
                Odz(i).Uma2 = SrtOdz(i, 3)
                Odz(i).Uma3 = SrtOdz(i, 4)
            Next i
            Srt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Joins the slot's three horse numbers with hyphens, keeping their padding.
    ''' </summary>
    Public Function zUma(ByVal Index As Integer) As String
        Return zUma1(Index) & "-" & zUma2(Index) & "-" & zUma3(Index)
    End Function

    ''' <summary>
    ''' Slot accessors read by position: horse numbers at units 2, 5 and 8 of the 15-unit slot, odds
    ''' in units 10-15. Example for Index 2: the slot starts at 16, the horses are at 17, 20 and 23,
    ''' and the odds are at 25-30.
    ''' </summary>
    Public Function zUma1(ByVal Index As Integer) As String
        Return MidB(OdzText, ((Index * 15) - 13), 2)
    End Function

    Public Function zUma2(ByVal Index As Integer) As String
        Return MidB(OdzText, ((Index * 15) - 10), 2)
    End Function

    Public Function zUma3(ByVal Index As Integer) As String
        Return MidB(OdzText, ((Index * 15) - 7), 2)
    End Function

    Public Function zOdds(ByVal Index As Integer) As String
        Return MidB(OdzText, ((Index * 15) - 5), 6)
    End Function

    ''' <summary>
    ''' The lookups by horse number return empty when the first two numbers are equal or fall
    ''' outside 1 to t. No3 is passed straight to Yods.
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

    ''' <summary>
    ''' Meaningful only after Odds_Ninki. Index is a horse number, and the result is its rank.
    ''' </summary>
    Public Function Rank(ByVal Index As Integer) As Integer
        Return intVal(OdzNinki(Index))
    End Function

    ''' <summary>
    ''' Index is a rank position, and the result is the horse in that place.
    ''' </summary>
    Public Function RankUma(ByVal Index As Integer) As Integer
        Return intVal(UmaNinki(Index))
    End Function

    ''' <summary>
    ''' Meaningful only after Odds_Ninki_Sort. Index 1 is the first row in Sort_Min's order.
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
    ''' Converts three horse numbers to their 1-based slot in OdzText, where triples run in
    ''' ascending lexicographic order. RenStr3 is expected to give three two-digit numbers. a1 leads
    ''' the block, a2 and a3 are offsets from it, and x counts the horses above a1. The formula
    ''' expects a1 to be the smallest of the three.
    ''' </summary>
    Private Function Yods(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As Integer
        Dim RenStr As String = 関数.RenStr3(No1, No2, No3)
        If Len(RenStr) <> 6 Then
            Yods = 0
        End If
        Dim a1 As Integer = Left(RenStr, 2)
        Dim a2 As Integer = Mid(RenStr, 3, 2) - a1
        Dim a3 As Integer = Right(RenStr, 2) - a1
        Dim x As Integer = t - a1
        Dim p As Integer
        ' p is the position within the block led by a1. The two branches are the same formula with
        ' a2 and a3 swapped, so either order of the upper pair gives the same slot, and equal
        ' offsets leave p = 0. Example for t = 5 and triple 2-3-4: p = 2*1 - 0 - 2 + 1 = 1, so the
        ' slot is UmaFuk3(2) + 1 = 7.
        If a3 < a2 Then
            p = (x - 1) * a3 - (a3 * (a3 - 1)) / 2 - (x - a3) + Abs(a2 - a3)
        ElseIf a3 > a2 Then
            p = (x - 1) * a2 - (a2 * (a2 - 1)) / 2 - (x - a2) + Abs(a2 - a3)
        End If
        ' Block 1 starts at offset 0, so UmaFuk3 is added only for later blocks.
        If a1 = 1 Then
            Yods = p
        Else
            Yods = UmaFuk3(a1) + p
        End If
    End Function

#End Region

#Region " 日付系ユーザー関数 "

    Public Function GetDate() As String
        Return Year() & "/" & Month() & "/" & Day()
    End Function

    ''' <summary>
    ''' Announcement date as YYYYMMDD, unlike Date8, which comes from the path string.
    ''' </summary>
    Public Function GetDate8() As String '2001/02/28
        Return Year() & Month() & Day()
    End Function

    Public Function Date8() As String
        Return OdzDate
    End Function

#End Region

#Region " ユーザー関数 "

    ''' <summary>
    ''' Builds one export line in a fixed order: path date twice, "00", announcement date, "00",
    ''' course, year, two-digit page and race numbers, "0 ", HHMM, and title, subtitle and condition
    ''' plus short name passed through StrFont with widths 28, 14 and 50. It ends with the two-digit
    ''' field size, the caller's UmaData, the HyoUma number through StrNumber at 11, and "z".
    ''' Val(...).ToString("00") zero-fills blank or padded numbers.
    ''' </summary>
    Public Function PAT_50_60(ByVal UmaData As String) As String
        Return Date8() _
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
                & StrFont(StrConv(Hondai(), VbStrConv.Wide), 28) _
                & StrFont(StrConv(Sara(), VbStrConv.Wide), 14) _
                & StrFont(StrConv(Joken() + Kigo(), VbStrConv.Wide), 50) _
                & Val(Tosu).ToString("00") _
                & UmaData _
                & StrNumber(関数.GetNumber(HyoUma), 11) _
                & "z"
    End Function

#End Region

#Region " RTD関数 "

    Public Sub Odds_Rtd(ByVal Yomi As String)

    End Sub

#End Region

End Class
