''' <summary>
''' Parses fixed-width text records of pair-combination odds and exposes their header fields,
''' per-pair odds and popularity orderings. A record is loaded into the shared string fields in one
''' of three ways: Pat_Odds takes the final record of a file, Pat_Time takes the first line stamped
''' later than a given time, and KS_OPEN followed by KS_READ takes any line by 1-based index. Every
''' accessor then slices those fields with MidB by start and length. Loading also sets t, the runner
''' count, which bounds the pair lookups, the two ranking routines and the PAT builders, so a record
''' must be loaded first. The kz field is shared, and Count returns whatever the last loader or
''' Odds_Ninki_Sort left in it.
''' </summary>
Public Class pUma

  Dim OdzFile As Boolean
  Dim strData As String
  Dim DenText As String
  Dim DenBaba As String
  Dim DenDate As String
  Dim OdzDate As String
  Dim OdzText As String
  Dim retText As String
  ''' <summary>
  ''' i and j are reused as loop counters by Odds_Ninki and Odds_Ninki_Sort, and k counts lines read
  ''' by KS_OPEN.
  ''' </summary>
  Dim i As Integer
  Dim j As Integer
  Dim k As Integer
  Dim u As Integer

  ''' <summary>
  ''' Runner count parsed from Tosu when a record is loaded; pair lookups accept only runner numbers
  ''' 1 to t.
  ''' </summary>
  Dim t As Integer
  ''' <summary>
  ''' Holds the last line index in Pat_Odds, the line count in KS_OPEN and the pair count in
  ''' Odds_Ninki_Sort.
  ''' </summary>
  Dim kz As Integer

  ''' <summary>
  ''' OdzNinki is indexed by runner and holds its rank as text; UmaNinki is indexed by rank and
  ''' holds the runner. Both are filled by Odds_Ninki.
  ''' </summary>
  Dim OdzNinki() As String
  Dim UmaNinki() As String

  ''' <summary>
  ''' 153 entries match the 1836-byte OdzText block split into 12-byte pair entries, which is
  ''' t*(t-1)/2 for t = 18; Odds_Ninki_Sort resizes it to the actual pair count.
  ''' </summary>
  Dim Odz(153) As Odz_Srt_Info

  Dim Srt As Sort
  ''' <summary>
  ''' Scratch table for Sort_Min, used from row 1 with the sort key in column 1; each ranking
  ''' routine resizes it.
  ''' </summary>
  Dim SrtOdz(999, 9) As String

  ''' <summary>
  ''' Lines of the file read by KS_OPEN, stored from index 1 so index 0 stays unused.
  ''' </summary>
  Dim strOdds() As String
  Private Structure Odz_Srt_Info
    Public Odds As String
    Public Uma1 As Integer
    Public Uma2 As Integer
  End Structure


  Public Sub Pat_Odds(Yomi As String)

    t = 0
    OdzFile = False
    strData = ""
    DenBaba = ""
    DenDate = ""
    DenText = ""
    OdzText = ""

    ' OdzDate is characters 3 to 10 of the path string as passed, so it depends on how the caller
    ' forms the path; Date8 and the PAT builders use it.
    OdzDate = Mid(Yomi, 3, 8)
    If System.IO.File.Exists(Yomi) Then
      Dim objStreamReader As New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)
      strData = objStreamReader.ReadToEnd
      Dim lines() As String
      lines = Split(strData, vbCrLf)
      kz = lines.GetUpperBound(0)
      strData = lines(kz)
      ' A trailing CRLF leaves an empty last element after Split, so the line before it is used;
      ' "A\r\nB\r\n" gives "A", "B", "" and B is chosen.
      If kz > 0 AndAlso strData.Trim = "" Then
        strData = lines(kz - 1)
      End If

      objStreamReader.Close()
      OdzFile = True

      ' Record layout by start and length: 12 for the race key, 12 for the timestamp, 128 for race
      ' text, then 1836 for the pair odds block.
      DenBaba = MidB(strData, 1, 12)
      DenDate = MidB(strData, 13, 12)
      DenText = MidB(strData, 25, 128)
      OdzText = MidB(strData, 153, 1836)
      t = intVal(Tosu())

    End If

  End Sub

  Public Sub Pat_Time(Yomi As String, Manual As String)

    ' An empty Manual means load the final record, exactly as Pat_Odds does.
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
      Dim objStreamReader As New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)
      Do Until objStreamReader.EndOfStream
        Dim Line As String = objStreamReader.ReadLine()
        If Not Line.Trim = "" Then
          strData = Line
          ' DenDate is refreshed for each line because the comparison below reads it through Year
          ' to Minute.
          DenDate = MidB(strData, 13, 12)
          ' The parts join into a 12-character yyyymmddhhmm string compared as text with Manual.
          ' The loop stops at the first record stamped later than Manual, and that record is
          ' loaded. With Manual ending in 1030, a record ending in 1031 stops the loop but one
          ' ending in 1030 does not. If no record is later, the last non-blank line stays in
          ' strData.
          If Year() & Month() & Day() & GetOdds() > Manual Then
            Exit Do
          End If
        End If
      Loop

      objStreamReader.Close()
      OdzFile = True

      DenBaba = MidB(strData, 1, 12)
      DenDate = MidB(strData, 13, 12)
      DenText = MidB(strData, 25, 128)
      OdzText = MidB(strData, 153, 1836)
      t = intVal(Tosu())


    End If

  End Sub


  Public Sub KS_OPEN(Yomi As String)
    k = 0
    kz = 0
    strOdds = Nothing
    OdzFile = False
    If System.IO.File.Exists(Yomi) Then
      Dim objStreamReader As New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)
      DenText = objStreamReader.ReadToEnd
      ' Splitting on CR gives one piece more than the line count when the text ends in CRLF;
      ' "a\r\nb\r\n" splits into 3 pieces and kz becomes 2.
      kz = DenText.Split(vbCr).Length
      If DenText.EndsWith(vbCrLf) Then
        kz = kz - 1
      End If
      ' strOdds was set to Nothing above, so this allocates indices 0 to kz.
      ReDim Preserve strOdds(kz)
      objStreamReader.Close()
      ' The file is reopened so the same text is read again line by line from the start.
      objStreamReader = New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)
      Do Until objStreamReader.EndOfStream
        k = k + 1
        strOdds(k) = objStreamReader.ReadLine
      Loop
      objStreamReader.Close()
      OdzFile = True
    End If
  End Sub

  ''' <summary>
  ''' Index runs from 1 to Count(), and the call does nothing unless KS_OPEN found the file.
  ''' </summary>
  Public Sub KS_READ(Index As Integer)
    If OdzFile Then
      strData = strOdds(Index)

      DenBaba = MidB(strData, 1, 12)
      DenDate = MidB(strData, 13, 12)
      DenText = MidB(strData, 25, 128)
      OdzText = MidB(strData, 153, 1836)
      t = intVal(Tosu())
    End If
  End Sub

  Public Sub KS_Close()
    strOdds = Nothing
    If OdzFile Then

    End If
  End Sub

  Public Function Count() As Integer
    Return kz
  End Function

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

  Public Function Kakutei() As String
    Dim kstmp As String = "0"
    If MidB(DenText, 1, 1) = "1" Then
      kstmp = "1"
    End If
    Return kstmp
  End Function

  Public Function Hondai() As String
    Return MidB(DenText, 2, 30).Trim
  End Function

  Public Function Sara() As String
    Return StrConv(MidB(DenText, 32, 10).Trim, vbWide)
  End Function

  Public Function Kigo() As String
    Return MidB(DenText, 42, 16).Trim
  End Function

  Public Function Joken() As String
    Dim rtmp As String
    ' Half-width open-grade values such as "G1 ｵｰﾌﾟﾝ" are cut to the grade alone; other values are
    ' returned trimmed.
    Select Case Trim(MidB(DenText, 58, 10))
      Case "G1 ｵｰﾌﾟﾝ"
        rtmp = "G1"
      Case "G2 ｵｰﾌﾟﾝ"
        rtmp = "G2"
      Case "G3 ｵｰﾌﾟﾝ"
        rtmp = "G3"
      Case Else
        rtmp = MidB(DenText, 58, 10).Trim
    End Select
    Return rtmp
  End Function

  Public Function Kyori() As String
    Return MidB(DenText, 68, 4).Trim
  End Function

  Public Function Turf() As String
    Return StrConv(MidB(DenText, 72, 10).Trim, vbWide)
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

  Public Function Hasou() As String
    retText = ""
    ' The first colon is removed from Start, so "15:40" gives "1540" and " 9:40" trims to "940"
    ' and is padded to "0940". Any other length gives "0000", and a Start with no colon gives an
    ' empty string.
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
    Return retText
  End Function

  Public Function Week() As String
    Dim D1 As Date

    retText = Year() & "/" & Month() & "/" & Day()
    ' If the date does not parse, D1 keeps the default Date value and that day's name is returned
    ' instead of an empty string; names follow the current culture.
    If DateTime.TryParse(retText, D1) Then
      D1 = Date.Parse(retText)
    End If

    Return D1.ToString("ddd")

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
    retText = ""
    ' A record whose first race-text byte is "1" reports the label 確定 instead of its time, while
    ' OddsTimeSeries reports the time regardless of that flag.
    Select Case Kakutei()
      Case "1"
        retText = "確定"
      Case Else
        If OdzFile Then
          retText = Hour() & ":" & Minute()
        End If
    End Select
    Return retText
  End Function

  Public Function OddsTimeSeries() As String
    retText = ""
    If OdzFile Then
      retText = Hour() & ":" & Minute()
    End If
    Return retText
  End Function

  ''' <summary>
  ''' Ranks runners by the sum of the odds of every pair they appear in. Blank odds are skipped, and
  ''' zero or non-numeric odds add 99999.9, which pushes such runners back.
  ''' </summary>
  Public Sub Odds_Ninki()
    Dim oddsValue, tanTOTAL As Double
    tanTOTAL = 0
    If OdzFile Then
      Erase SrtOdz
      ReDim SrtOdz(t, 2)
      Srt = New Sort
      For i = 1 To t
        For j = 1 To t
          ' Odds is order-insensitive through Uods, so each pair adds to the totals of both its
          ' runners.
          If i <> j AndAlso Odds(i, j).Trim <> "" Then
            Dim xx As Double = Val(Odds(i, j))
            If xx = 0 Then
              oddsValue = 99999.9
            Else
              oddsValue = Val(Odds(i, j))
            End If
            tanTOTAL = tanTOTAL + oddsValue
          End If

        Next
        ' Example with t = 3 and odds 1-2 = 4.0, 1-3 = 6.0 and 2-3 = 10.0: the totals are 10, 14
        ' and 16 for runners 1, 2 and 3.
        SrtOdz(i, 1) = tanTOTAL
        SrtOdz(i, 2) = i
        tanTOTAL = 0
      Next

      ' After Sort_Min, row i holds the runner placed i-th in column 2, and the next loop turns
      ' this into both lookup directions.
      Srt.Sort_Min(SrtOdz, t, 1, 2)

      ReDim OdzNinki(t)
      ReDim UmaNinki(t)

      For i = 1 To t
        ' If row 1 holds runner 5, then OdzNinki(5) becomes "1" and UmaNinki(1) becomes 5.
        OdzNinki(SrtOdz(i, 2)) = CStr(i)
        UmaNinki(i) = SrtOdz(i, 2)
      Next
      Srt = Nothing

    End If

  End Sub

  Public Sub Odds_Ninki_Sort()
    If Not OdzFile Then
      Exit Sub
    End If
    Erase Odz
    Erase SrtOdz
    Srt = New Sort

    ' Pair count for t runners, so t = 18 gives 153 and t = 5 gives 10; this overwrites kz, so
    ' Count no longer returns the KS_OPEN line count.
    kz = t * (t - 1) / 2
    ReDim SrtOdz(kz, 3)
    ReDim Odz(kz)

    For i = 1 To kz
      ' Combinations with zero or non-numeric odds get 99999.9, so they sort last.
      Dim xx As Double = Val(zOdds(i))
      If xx = 0 Then
        SrtOdz(i, 1) = "99999.9"
      Else
        SrtOdz(i, 1) = Val(zOdds(i)).ToString
      End If
      SrtOdz(i, 2) = zUma1(i)
      SrtOdz(i, 3) = zUma2(i)
    Next
    ' The sort carries three columns so that both runner numbers stay attached to their odds.
    Srt.Sort_Min(SrtOdz, kz, 1, 3)
    For i = 1 To kz
      Odz(i).Odds = SrtOdz(i, 1)
      Odz(i).Uma1 = SrtOdz(i, 2)
      Odz(i).Uma2 = SrtOdz(i, 3)
    Next
    Srt = Nothing


  End Sub

  Public Function zUma(Index As Integer) As String
    Return zUma1(Index) & "-" & zUma2(Index)
  End Function

  ''' <summary>
  ''' Each pair entry is 12 bytes. Within entry n, the first runner is at bytes 2-3, the second at
  ''' 5-6 and the odds at 7-12, so entry 2 reads runners at 14 and 17 and odds from 19.
  ''' </summary>
  Public Function zUma1(Index As Integer) As String
    Return MidB(OdzText, (Index * 12) - 10, 2)
  End Function

  Public Function zUma2(Index As Integer) As String
    Return MidB(OdzText, (Index * 12) - 7, 2)
  End Function

  Public Function zOdds(Index As Integer) As String
    Return MidB(OdzText, (Index * 12) - 5, 6)
  End Function

  Public Function Uma1(No1 As Integer, No2 As Integer) As String
    ' Runner numbers outside 1 to t or equal to each other give an empty string, and Uma2, Uma and
    ' Odds apply the same check.
    If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
      retText = ""
    Else
      retText = zUma1(Uods(No1, No2))
    End If
    Return retText
  End Function

  Public Function Uma2(No1 As Integer, No2 As Integer) As String
    If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
      retText = ""
    Else
      retText = zUma2(Uods(No1, No2))
    End If
    Return retText
  End Function

  Public Function Uma(No1 As Integer, No2 As Integer) As String
    If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
      retText = ""
    Else
      retText = zUma(Uods(No1, No2))
    End If
    Return retText
  End Function

  Public Function Odds(No1 As Integer, No2 As Integer) As String
    ' Odds(3, 1) and Odds(1, 3) read the same entry, because Uods maps both orders to one index.
    If No1 = No2 Or No1 <= 0 Or No1 > t Or No2 <= 0 Or No2 > t Then
      retText = ""
    Else
      retText = zOdds(Uods(No1, No2))
    End If
    Return retText
  End Function

  Public Function Rank(Index As Integer) As Integer
    Return intVal(OdzNinki(Index))
  End Function

  Public Function RankUma(Index As Integer) As Integer
    Return intVal(UmaNinki(Index))
  End Function
  Public Function SrtOdds(Index As Integer) As String
    Return Odz(Index).Odds
  End Function

  Public Function SrtUma1(Index As Integer) As Integer
    Return Odz(Index).Uma1
  End Function

  Public Function SrtUma2(Index As Integer) As Integer
    Return Odz(Index).Uma2
  End Function

  ''' <summary>
  ''' Maps an unordered runner pair to its 1-based entry number when pairs are listed as 1-2, 1-3 …
  ''' 1-t, 2-3 and so on. With smaller a and larger b it computes (t-1)*a - a*(a-1)/2 - (t-a) +
  ''' (b-a). For t = 5, a = 2, b = 4 this gives 8 - 1 - 3 + 2 = 6, the entry after 1-2, 1-3, 1-4,
  ''' 1-5 and 2-3. Equal runners give 0.
  ''' </summary>
  Private Function Uods(Uma1 As Integer, Uma2 As Integer) As Integer
    Dim b1 As Integer = t - 1
    Dim rtmp As Integer
    If Uma2 < Uma1 Then
      rtmp = b1 * (Uma2) - Uma2 * (Uma2 - 1) / 2 - (t - Uma2) + Math.Abs(Uma1 - Uma2)
    ElseIf Uma2 > Uma1 Then
      rtmp = b1 * (Uma1) - Uma1 * (Uma1 - 1) / 2 - (t - Uma1) + Math.Abs(Uma1 - Uma2)
    Else
      rtmp = 0
    End If
    Return rtmp
  End Function


  Public Function GetDate() As String
    Return Year() & "/" & Month() & "/" & Day()
  End Function

  Public Function GetDate8() As String
    Return Year() & Month() & Day()
  End Function

  ''' <summary>
  ''' Date8 comes from the path, while GetDate8 comes from the record timestamp, so the two can
  ''' differ.
  ''' </summary>
  Public Function Date8() As String
    Return OdzDate
  End Function

  ''' <summary>
  ''' Builds one output line from fixed pieces: the path date twice, the record date, the race key,
  ''' the hhmm time, widened titles, the runner count, the caller's UmaData, two vote fields and a
  ''' closing "z".
  ''' </summary>
  Public Function PAT60(UmaData As String, WideHyo As String) As String

    Dim rtmp As String
    rtmp = Date8()
    rtmp = rtmp & Date8()
    rtmp = rtmp & "00"
    rtmp = rtmp & GetDate8()
    rtmp = rtmp & "00"
    rtmp = rtmp & StrFont(Baba, 4)
    rtmp = rtmp & Year()
    ' Val with "00" formatting turns a field of "3 " into "03" and a blank field into "00".
    rtmp = rtmp & Val(Kaiji()).ToString("00")
    rtmp = rtmp & Val(Nichi()).ToString("00")
    rtmp = rtmp & Val(Race()).ToString("00")
    rtmp = rtmp & "0 "
    rtmp = rtmp & GetOdds()
    rtmp = rtmp & StrFont(StrConv(Hondai(), vbWide), 28)
    rtmp = rtmp & StrFont(StrConv(Sara, vbWide), 14)
    rtmp = rtmp & StrFont(StrConv(Joken() & Kigo(), vbWide), 50)
    rtmp = rtmp & Val(Tosu()).ToString("00")
    rtmp = rtmp & "11"
    rtmp = rtmp & UmaData
    rtmp = rtmp & StrNumber(GetNumber(HyoUma()), 11)
    ' Here WideHyo goes through GetNumber and StrNumber with width 12.
    rtmp = rtmp & StrNumber(GetNumber(WideHyo), 12)
    rtmp = rtmp & "z"

    Return rtmp
  End Function

  Public Function PAT50(UmaData As String, WideHyo As String) As String
    Dim rtmp As String
    rtmp = Date8()
    rtmp = rtmp & Date8()
    rtmp = rtmp & "00"
    rtmp = rtmp & GetDate8()
    rtmp = rtmp & "00"
    rtmp = rtmp & StrFont(Baba, 4)
    rtmp = rtmp & Year()
    rtmp = rtmp & Val(Kaiji()).ToString("00")
    rtmp = rtmp & Val(Nichi()).ToString("00")
    rtmp = rtmp & Val(Race()).ToString("00")
    rtmp = rtmp & "0 "
    rtmp = rtmp & GetOdds()
    rtmp = rtmp & StrFont(StrConv(Hondai(), vbWide), 28)
    rtmp = rtmp & StrFont(StrConv(Sara, vbWide), 14)
    rtmp = rtmp & StrFont(StrConv(Joken() & Kigo(), vbWide), 50)
    rtmp = rtmp & Val(Tosu()).ToString("00")
    rtmp = rtmp & "11"
    rtmp = rtmp & UmaData
    rtmp = rtmp & StrNumber(GetNumber(HyoUma()), 11)
    ' Unlike PAT60, WideHyo is appended exactly as given.
    rtmp = rtmp & WideHyo
    rtmp = rtmp & "z"
    Return rtmp
  End Function

  ''' <summary>
  ''' Same layout as PAT50 but without the two vote fields.
  ''' </summary>
  Public Function PAT98(UmaData As String) As String
    Dim rtmp As String
    rtmp = Date8()
    rtmp = rtmp & Date8()
    rtmp = rtmp & "00"
    rtmp = rtmp & GetDate8()
    rtmp = rtmp & "00"
    rtmp = rtmp & StrFont(Baba, 4)
    rtmp = rtmp & Year()
    rtmp = rtmp & Val(Kaiji()).ToString("00")
    rtmp = rtmp & Val(Nichi()).ToString("00")
    rtmp = rtmp & Val(Race()).ToString("00")
    rtmp = rtmp & "0 "
    rtmp = rtmp & GetOdds()
    rtmp = rtmp & StrFont(StrConv(Hondai(), vbWide), 28)
    rtmp = rtmp & StrFont(StrConv(Sara, vbWide), 14)
    rtmp = rtmp & StrFont(StrConv(Joken() & Kigo(), vbWide), 50)
    rtmp = rtmp & Val(Tosu()).ToString("00")
    rtmp = rtmp & "11"
    rtmp = rtmp & UmaData
    rtmp = rtmp & "z"
    Return rtmp
  End Function

  ''' <summary>
  ''' Same as PAT98 except that the "11" between the runner count and UmaData is left out.
  ''' </summary>
  Public Function PAT95(UmaData As String) As String

    Dim rtmp As String

    rtmp = Date8()
    rtmp = rtmp & Date8()
    rtmp = rtmp & "00"
    rtmp = rtmp & GetDate8()
    rtmp = rtmp & "00"
    rtmp = rtmp & StrFont(Baba, 4)
    rtmp = rtmp & Year()
    rtmp = rtmp & Val(Kaiji()).ToString("00")
    rtmp = rtmp & Val(Nichi()).ToString("00")
    rtmp = rtmp & Val(Race()).ToString("00")
    rtmp = rtmp & "0 "
    rtmp = rtmp & GetOdds()
    rtmp = rtmp & StrFont(StrConv(Hondai(), vbWide), 28)
    rtmp = rtmp & StrFont(StrConv(Sara, vbWide), 14)
    rtmp = rtmp & StrFont(StrConv(Joken() & Kigo(), vbWide), 50)
    rtmp = rtmp & Val(Tosu()).ToString("00")
    rtmp = rtmp & UmaData
    rtmp = rtmp & "z"
    Return rtmp

  End Function


  Public Sub Odds_Rtd(Yomi As String)

  End Sub

End Class
