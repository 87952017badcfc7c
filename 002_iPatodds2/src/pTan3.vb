' Loads one snapshot line from a ".tan3" odds file for a race and exposes its fixed-position
' fields: a 12-position header (course, race, runner count, meeting, day), a 12-position
' timestamp, a 128-position race description and a block of 17-position trifecta records. Pat_Odds
' or Pat_Time must run first, because they fill DenBaba, DenDate, DenText, OdzText and the runner
' count t, which every accessor reads. Odds and its siblings map a horse triple to a record
' through Tods. Odds_Ninki ranks horses around one axis horse, Odds_Ninki_Sort orders every
' record, and PAT60 packs the fields into one output string.
Option Compare Text
Public Class pTan3
    Dim OdzFile As Boolean
    Dim strData As String

    Dim DenText As String
    Dim DenBaba As String
    Dim DenDate As String

    Dim OdzDate As String
    Dim OdzText As String
    ''' <summary>
    ''' Scratch result shared by several accessors; each one overwrites it before returning, so its
    ''' value is only meaningful right after a call.
    ''' </summary>
    Dim retText As String

    ''' <summary>
    ''' Counters shared by all methods; kz holds the split upper bound while loading and the
    ''' combination count while sorting.
    ''' </summary>
    Dim i, j, k, u, t, kz As Integer
    Dim OdzNinki() As String
    Dim UmaNinki() As String

    Dim Odz(153) As Odz_Srt_Info

    ''' <summary>
    ''' One sorted trifecta record as Odds_Ninki_Sort stores it, read back by SrtOdds, SrtUma1 and
    ''' SrtUma2.
    ''' </summary>
    Private Structure Odz_Srt_Info
        Public Odds As String       'オッズ
        Public Uma1 As Integer      '馬命１
        Public Uma2 As Integer      '馬命２
        Public Uma3 As Integer      '馬命３
    End Structure
    Dim Srt As Sort
    Dim SrtOdz(4999, 9) As String
    Dim strOdds() As String

    Public Sub Pat_Odds(ByVal Yomi As String)

        'オッズ情報をロードする
        t = 0
        OdzFile = False
        strData = ""
        DenBaba = ""        'クリア
        DenDate = ""        'クリア
        DenText = ""        'クリア
        OdzText = ""        'クリア
        ' Characters 3 to 10 of the path argument, kept as is and returned unchanged by Date8.
        OdzDate = Mid(Yomi, 3, 8)
        If System.IO.File.Exists(Yomi & ".tan3") Then
            Dim sr As New System.IO.StreamReader(Yomi & ".tan3", System.Text.Encoding.Default)
            strData = sr.ReadToEnd()       '入力ファイルをすべて読み込み
            Dim spData() As String
            spData = Split(strData, vbCrLf)
            ' Only the last line is used; a trailing CRLF leaves a blank final element, so the
            ' element before it is taken when there are at least two.
            kz = spData.GetUpperBound(0)
            strData = spData(kz)
            If kz > 0 Then
                If strData.Trim = "" Then
                    strData = spData(kz - 1)
                End If
            End If
            sr.Close()
            OdzFile = True
            ' Header at 1-12, timestamp at 13-24, description at 25-152, records from 153; 83232
            ' positions hold 4896 records of 17, which equals 18*17*16 ordered triples.
            DenBaba = MidB(strData, 1, 12)
            DenDate = MidB(strData, 13, 12)
            DenText = MidB(strData, 25, 128)
            OdzText = MidB(strData, 153, 83232)
            ' Set last because Tosu reads DenBaba; all index and combination arithmetic below
            ' depends on t.
            t = intVal(Tosu)
        End If

    End Sub

    ''' <summary>
    ''' Manual is compared against a YYYYMMDDHHMM string; an empty Manual falls back to the
    ''' last-line behaviour of Pat_Odds.
    ''' </summary>
    Public Sub Pat_Time(ByVal Yomi As String, ByVal Manual As String)

        'オッズ情報をロードする
        If Manual = "" Then
            Call Pat_Odds(Yomi)
            Return
        End If
        t = 0
        OdzFile = False
        strData = ""
        DenBaba = ""        'クリア
        DenDate = ""        'クリア
        DenText = ""        'クリア
        OdzText = ""        'クリア
        OdzDate = Mid(Yomi, 3, 8)
        If System.IO.File.Exists(Yomi & ".tan3") Then
            Dim sr As New System.IO.StreamReader(Yomi & ".tan3", System.Text.Encoding.Default)
            Do While sr.EndOfStream = False
                Dim sLine As String = sr.ReadLine()       '入力ファイルを１行読み込み
                If sLine.Trim <> "" Then
                    strData = sLine
                    ' DenDate is refreshed per line so Year, Month, Day and GetOdds describe that
                    ' line; the loop keeps the first line stamped later than Manual, else the last
                    ' non-blank line. For example, with Manual ending 1530 and same-day lines at
                    ' 1520, 1530 and 1540, the 1540 line is kept.
                    DenDate = MidB(strData, 13, 12)
                    If Year() & Month() & Day() & GetOdds() > Manual Then
                        Exit Do
                    End If
                End If
            Loop
            sr.Close()
            OdzFile = True
            ' Fields are re-read from the chosen line; if every line was blank, strData stays
            ' empty yet OdzFile is still set.
            DenBaba = MidB(strData, 1, 12)
            DenDate = MidB(strData, 13, 12)
            DenText = MidB(strData, 25, 128)
            OdzText = MidB(strData, 153, 83232)
            t = intVal(Tosu)
        End If

    End Sub

    Public Function FileExists() As Boolean
        Return OdzFile
    End Function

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

    Public Function GetOdds() As String
        Return Hour() & Minute()
    End Function

    ''' <summary>
    ''' Returns "1" when the description starts with "1", or when the snapshot is stamped 2000 on
    ''' the date in 開催情報.KS(1).Date8; otherwise "0".
    ''' </summary>
    Public Function Kakutei() As String
        Kakutei = "0"
        If MidB(DenText, 1, 1) = "1" Then
            Kakutei = "1"
        ElseIf GetOdds() = "2000" And 開催情報.KS(1).Date8 = Year() & Month() & Day() Then
            Kakutei = "1"
        End If
    End Function

    Public Function Hondai() As String
        Return MidB(DenText, 2, 30).Trim
    End Function

    Public Function Sara() As String
        Return StrConv(MidB(DenText, 32, 10).Trim, VbStrConv.Wide)
    End Function

    Public Function Kigo() As String
        Return MidB(DenText, 42, 16).Trim
    End Function

    ''' <summary>
    ''' The three graded labels lose their ｵｰﾌﾟﾝ suffix so Grade can match them exactly; any other
    ''' value comes back trimmed.
    ''' </summary>
    Public Function Joken() As String
        Dim strJoken As String = Trim(MidB(DenText, 58, 10))
        If strJoken = "G1 ｵｰﾌﾟﾝ" Then
            Return "G1"
        ElseIf strJoken = "G2 ｵｰﾌﾟﾝ" Then
            Return "G2"
        ElseIf strJoken = "G3 ｵｰﾌﾟﾝ" Then
            Return "G3"
        Else
            Return MidB(DenText, 58, 10).Trim
        End If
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
    ''' Removes the colon and pads to four digits: "9:40 " becomes "940" then "0940", "15:40"
    ''' becomes "1540", any other length gives "0000", and no colon gives "".
    ''' </summary>
    Public Function Hasou() As String
        retText = ""
        If InStr(Start, ":", CompareMethod.Text) <> 0 Then
            retText = Trim(Left(Start, InStr(Start, ":", CompareMethod.Text) - 1) & Right(Start, Len(Start) - InStr(Start, ":", CompareMethod.Text)))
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
    ''' If parsing fails, d keeps DateTime's default value and that day's name is returned; the
    ''' abbreviation follows the current culture.
    ''' </summary>
    Public Function Week() As String
        retText = Year() & "/" & Month() & "/" & Day()
        Dim d As DateTime
        If DateTime.TryParse(retText, d) Then
            d = DateTime.Parse(retText)
        End If
        Return d.ToString("ddd")
    End Function

    Public Function Label() As String
        If Hondai() = "" Then
            Return Sara() & " " & Kigo()
        Else
            Return Hondai()
        End If
    End Function

    Public Function Grade() As String
        retText = ""
        Dim strJoken As String = Joken()
        If strJoken = "G1" Then
            retText = "G1"
        ElseIf strJoken = "G2" Then
            retText = "G2"
        ElseIf strJoken = "G3" Then
            retText = "G3"
        End If
        Return retText
    End Function

    ''' <summary>
    ''' "確定" takes priority over the time, and nothing loaded gives "".
    ''' </summary>
    Public Function OddsTime() As String
        retText = ""
        If Kakutei() = "1" Then
            retText = "確定"
        ElseIf OdzFile = True Then
            retText = Hour() & ":" & Minute()
        End If
        Return retText
    End Function

    ''' <summary>
    ''' Ranks every horse by the sum of the odds for Axis first, that horse second and each other
    ''' horse third; a lower sum gives a better rank.
    ''' </summary>
    Public Sub Odds_Ninki(ByVal Axis As Integer)
        Dim Odz1 As Double
        Dim Odz2 As Double = 0
        Dim Odz3 As Double = 0
        If OdzFile = False Then
            Exit Sub
        End If
        SrtOdz = Nothing
        ReDim SrtOdz(t, 2)
        Srt = New Sort
        For i = 1 To t
            For j = 1 To t
                If Not Axis = i And Not Axis = j And Not i = j Then
                    Odz2 = Val(Odds(Axis, i, j))
                    ' Val reads a blank or unparsable field as 0, so missing odds count as 99999.9
                    ' and push the sum up.
                    If Odz2 = 0# Then
                        Odz1 = 99999.9
                    Else
                        Odz1 = Odz2
                    End If
                    Odz3 = Odz3 + Odz1
                    If Not Odds(i, j, k).Trim = "" Then
                    End If
                End If
            Next j
            ' When i equals Axis the inner test fails for every j, so the axis horse's sum stays
            ' 0.
            SrtOdz(i, 1) = Odz3
            SrtOdz(i, 2) = i
            Odz3 = 0
        Next i
        ' After sorting on column 1, row order is the rank: OdzNinki maps a horse number to its
        ' rank and UmaNinki maps a rank to its horse number.
        Srt.Sort_Min(SrtOdz, t, 1, 2)
        ReDim OdzNinki(t)
        ReDim UmaNinki(t)
        For i = 1 To t
            OdzNinki(SrtOdz(i, 2)) = i
            UmaNinki(i) = SrtOdz(i, 2)
        Next i
        Srt = Nothing
    End Sub

    ''' <summary>
    ''' Copies every record into a buffer, sorts it on the odds column with Sort_Min, and stores the
    ''' result in Odz for the Srt accessors.
    ''' </summary>
    Public Sub Odds_Ninki_Sort()
        If OdzFile = False Then
            Exit Sub
        End If
        Odz = Nothing
        SrtOdz = Nothing
        Srt = New Sort
        'オッズ情報ソート用バッファをセットする
        kz = (t * (t - 1)) * (t - 2)                    '組み合わせ数を求める
        ReDim SrtOdz(kz, 4)             '組み合わせ数分のバッファを確保する
        ReDim Odz(kz)
        'オッズ情報のソート処理を行う
        For i = 1 To kz
            ' Rows whose odds read as zero get 99999.9 in the buffer, so they sort last.
            Dim OddsVal As Double = Val(zOdds(i))
            If OddsVal = 0# Then
                ' Rows whose odds are zero or blank get 99999.9.
                SrtOdz(i, 1) = "99999.9"
            Else
                SrtOdz(i, 1) = Val(zOdds(i)).ToString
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
    End Sub

    Public Function zUma(ByVal Index As Integer) As String
        Return zUma1(Index) & "-" & zUma2(Index) & "-" & zUma3(Index)
    End Function

    ''' <summary>
    ''' Record n starts at position n*17-16 and is laid out as 1 filler, 2 for horse 1, 1 filler, 2
    ''' for horse 2, 1 filler, 2 for horse 3 and 8 for odds.
    ''' </summary>
    Public Function zUma1(ByVal Index As Integer) As String
        Return MidB(OdzText, Index * 17 - 15, 2)
    End Function

    Public Function zUma2(ByVal Index As Integer) As String
        Return MidB(OdzText, Index * 17 - 12, 2)
    End Function

    Public Function zUma3(ByVal Index As Integer) As String
        Return MidB(OdzText, Index * 17 - 9, 2)
    End Function

    Public Function zOdds(ByVal Index As Integer) As String
        Return MidB(OdzText, Index * 17 - 7, 8)
    End Function

    ''' <summary>
    ''' Only No1 and No2 are range-checked and compared; No3 goes straight to Tods, which returns 0
    ''' when No3 lands on No2's position.
    ''' </summary>
    Public Function Uma1(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma1(Tods(No1, No2, No3))
        End If
        Return retText
    End Function

    Public Function Uma2(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma2(Tods(No1, No2, No3))
        End If
        Return retText
    End Function

    Public Function Uma3(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma3(Tods(No1, No2, No3))
        End If
        Return retText
    End Function

    Public Function Uma(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zUma(Tods(No1, No2, No3))
        End If
        Return retText
    End Function

    Public Function Odds(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String
        If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
            retText = ""
        Else
            retText = zOdds(Tods(No1, No2, No3))
        End If
        Return retText
    End Function

    ''' <summary>
    ''' Indexed by horse number; valid only after Odds_Ninki has run.
    ''' </summary>
    Public Function Rank(ByVal Index As Integer) As Integer
        Return intVal(OdzNinki(Index))
    End Function

    ''' <summary>
    ''' Indexed by rank; returns the horse holding that rank after Odds_Ninki.
    ''' </summary>
    Public Function RankUma(ByVal Index As Integer) As Integer
        Return intVal(UmaNinki(Index))
    End Function

    ''' <summary>
    ''' Position 1 holds the lowest odds after Odds_Ninki_Sort; before that call Odz may be Nothing.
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
    ''' Turns a triple into a 1-based record index, with blocks of (t-1)(t-2) per first horse. dt1
    ''' renumbers No2 among horses other than No1, dt2 does the same for No3, and the dt2 &gt; dt1
    ''' branch simplifies to (dt1-1)(t-2)+dt2-1+work. With t=18, (1,2,3) gives 1, (1,3,2) gives 17
    ''' and (2,1,3) gives 273.
    ''' </summary>
    Private Function Tods(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As Integer
        Dim dt1 As Integer
        Dim dt2 As Integer
        Dim work As Integer
        Select Case No1
            Case 1
                work = 0
            Case Else
                work = (t - 1) * (t - 2) * (No1 - 1)
        End Select
        If No1 < No2 Then
            dt1 = No2 - 1
        Else
            dt1 = No2
        End If
        If No1 < No3 Then
            dt2 = No3 - 1
        Else
            dt2 = No3
        End If
        If dt2 < dt1 Then
            Tods = (dt1 * (t - 2)) - (t - 2) + dt2 + work
        ElseIf dt2 > dt1 Then
            Tods = (dt1 * (t - 2)) - (t - 1) + dt1 + dt2 - dt1 + work
        Else
            Tods = 0
        End If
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
    ''' Fixed-width record: loaded date twice, snapshot date, course via StrFont, year, meeting, day
    ''' and race as two digits, HHMM, wide-converted titles padded by StrFont, runner count, the
    ''' caller's UmaData, HyoUma via StrNumber to 11, and a closing "z".
    ''' </summary>
    Public Function PAT60(ByVal UmaData As String) As String
        PAT60 = Date8() & Date8() & "00" & GetDate8() & "00" &
            StrFont(Baba(), 4) & Year() & Val(Kaiji()).ToString("00") & Val(Nichi()).ToString("00") & Val(Race()).ToString("00") & "0 " & GetOdds() &
            StrFont(StrConv(Hondai(), VbStrConv.Wide), 28) &
            StrFont(StrConv(Sara(), VbStrConv.Wide), 14) &
            StrFont(StrConv(Joken() & Kigo(), VbStrConv.Wide), 50) &
            Val(Tosu()).ToString("00") & UmaData &
            StrNumber(Format(HyoUma(), "0"), 11) & "z"
    End Function

End Class
