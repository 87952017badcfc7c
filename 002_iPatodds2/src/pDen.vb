' Parses a fixed-layout ".den" race-card file into one header record, then exposes the race fields
' and per-horse fields as string slices taken by position. Pat_Den must run first: it loads the
' first line into strData and copies the horse block into DenBamei, and every other accessor only
' slices those two strings, returning empty or blank text when no file was found. The class-level
' fields retText and i are scratch values reused by several accessors, so each call overwrites
' them. PAT_DENMA and PAT_BATAI recombine the header fields into fixed-width output lines. Option
' Compare Text makes the "=" and InStr checks against marks such as "初" or "△" compare as text
' rather than by binary value.
Option Compare Text
Public Class pDen
    Dim DenFile As Boolean
    Dim strData As String
    Private strOdds As String

    Private DenBamei As String

    Dim retUma1 As String
    Dim retUma2 As String
    Dim retUma3 As String
    Dim retText As String

    Dim i As Int32, j As Int32, k As Int32, u As Int32, t As Int32
    Private kz As Integer

    Public Sub New()


    End Sub

    Public Sub Pat_Den(ByVal Yomi As String)
        strData = ""
        DenFile = False
        DenBamei = ""

        ' When the file is missing, strData and DenBamei are left empty and FileExists is False.
        If System.IO.File.Exists(Yomi & ".den") Then

            ' The file is read with the system default encoding, and only the first line (index
            ' kz, the lower bound 0) is kept, so any later lines are ignored.
            Dim oStreamReader As New System.IO.StreamReader(Yomi & ".den", System.Text.Encoding.Default)
            strData = oStreamReader.ReadToEnd
            Dim strR() As String = Split(strData, vbCrLf)
            kz = strR.GetLowerBound(0)
            strData = strR(kz)
            oStreamReader.Close()
            oStreamReader.Dispose()
            DenFile = True

            ' The horse block starts at position 131, right after the header fields that end with
            ' Start, and is 1818 long, which is 18 records of 101 each.
            DenBamei = MidB(strData, 131, 1818)

            t = intVal(Tosu)
        End If
    End Sub

    Public Function FileExists() As Boolean
        FileExists = DenFile
    End Function

    '場所
    '場コード
    Public Function Baba() As String
        Baba = MidB(strData, 1, 4)
    End Function

    'レース番号
    Public Function Race() As String
        Race = MidB(strData, 5, 2)
    End Function
    '頭数
    Public Function Tosu() As String
        Tosu = MidB(strData, 7, 2)
    End Function
    '回次
    Public Function Kaiji() As String
        Kaiji = MidB(strData, 9, 2)
    End Function

    '日次
    Public Function Nichi() As String
        Nichi = MidB(strData, 11, 2)
    End Function
    '年
    '４桁
    Public Function Year() As String
        Year = MidB(strData, 13, 4)
    End Function

    '月
    Public Function Month() As String
        Month = MidB(strData, 17, 2)
    End Function
    '日
    Public Function Day() As String
        Day = MidB(strData, 19, 2)
    End Function
    '時
    Public Function Hour() As String
        Hour = MidB(strData, 21, 2)
    End Function
    '分
    Public Function Minute() As String
        Minute = MidB(strData, 23, 2)
    End Function
    Public Function Kakutei() As String
        Kakutei = MidB(strData, 25, 1)
    End Function
    '時分（時刻テーブル用）
    Public Function GetOdds() As String
        ' Joins two-digit hour and minute, for example "12" and "05" give "1205".
        GetOdds = Hour() & Minute()
    End Function

    '年月日　year + month + day
    Public Function Date8() As String
        Date8 = MidB(strData, 13, 8)
    End Function

    '場所、ラベル用
    Public Function DateLabel() As String
        DateLabel = Trim(Baba() & " " & Race() & "R " & Year() & "年 " & Kaiji() & "回 " & _
            Nichi() & "日 (" & Month() & "月 " & Day() & "日)")
    End Function

    '単勝式のラベル
    Public Function Label() As String
        Label = ""
        ' Hondai is already trimmed, so a blank title falls back to Sara plus Kigo; Kigo is always
        ' empty, so that label ends in a space.
        If Hondai() = "" Then
            Label = Sara() & " " & Kigo()
        Else
            Label = Hondai()
        End If
    End Function

    '本題
    Public Function Hondai() As String
        Hondai = MidB(strData, 26, 30).Trim
    End Function

    Public Function Sara() As String
        Sara = StrConv(MidB(strData, 56, 26).Trim, vbWide, 0)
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
        Turf = StrConv(MidB(strData, 96, 10).Trim, vbWide, 0)
    End Function

    Public Function Tenki() As String
        Tenki = MidB(strData, 106, 8).Trim
    End Function

    Public Function Jotai() As String
        Jotai = MidB(strData, 114, 12).Trim
    End Function

    '出走時刻（予定）右５桁
    Public Function Start() As String
        Start = MidB(strData, 126, 5)
    End Function
    Public Function Hasou() As String
        Dim s As String
        s = Start()
        retText = "0000"
        ' InStr returns 0 when there is no colon, which counts as False, so the result stays
        ' "0000".
        If InStr(s, ":") Then
            ' Removes the colon and pads through Val, so "11:55" becomes "1155" and "9:30" becomes
            ' "930", then "0930".
            retText = Left(s, InStr(s, ":") - 1) & Right(s, Len(s) - InStr(s, ":"))
            retText = Val(retText.Trim).ToString("0000")
        End If
        Hasou = retText
    End Function

    ''' <summary>
    ''' Each horse record is 101 wide, and Index is 1-based, so record Index begins at
    ''' Index*101-100; the accessors below read fixed offsets inside that record.
    ''' </summary>
    Public Function WakNo(ByVal Index As Integer) As String
        WakNo = MidB(DenBamei, Index * 101 - 45, 2)
    End Function
    Public Function UmaNo(ByVal Index As Integer) As String
        UmaNo = MidB(DenBamei, Index * 101 - 43, 2)
    End Function
    Public Function BameiDen(ByVal Index As Integer) As String
        BameiDen = MidB(DenBamei, Index * 101 - 41, 30)
    End Function
    Public Function Syuso(ByVal Index As Integer) As String
        Syuso = MidB(DenBamei, Index * 101 - 100, 1)
    End Function

    Public Function Wak(ByVal Index As Integer) As String
        Wak = MidB(DenBamei, Index * 101 - 99, 1)
    End Function
    Public Function Uma(ByVal Index As Integer) As String
        Uma = MidB(DenBamei, Index * 101 - 98, 2)
    End Function
    Public Function Bamei(ByVal Index As Integer) As String
        Bamei = (MidB(DenBamei, Index * 101 - 96, 30)).Trim
    End Function

    Public Function Age(ByVal Index As Integer) As String
        Age = MidB(DenBamei, Index * 101 - 66, 6)
    End Function
    Public Function Juryo(ByVal Index As Integer) As String
        Juryo = MidB(DenBamei, Index * 101 - 33, 4)
    End Function
    Public Function Kinryo(ByVal Index As Integer) As String

        ' Dispatches on the length of the weight slice: a two-character value is widened, a
        ' four-character value is passed through, and any other length gives four spaces.
        Select Case Len(Juryo(Index))
            Case 2 '59kg
                Kinryo = StrConv(Juryo(Index), vbWide, 0)
            Case 4 '+14 +5
                Kinryo = Juryo(Index)
            Case 3 'NG 59.5 or OK +33
                Kinryo = Space(4)
            Case Else
                Kinryo = Space(4)
        End Select
    End Function
    Public Function Batai(ByVal Index As Integer) As String
        Batai = MidB(DenBamei, Index * 101 - 60, 3)
    End Function
    Public Function Zogen(ByVal Index As Integer) As String
        Dim x() As String
        Dim temp As String
        Dim y As String

        ' The change field is narrowed and trimmed; an empty field returns two spaces rather than
        ' an empty string.
        retText = StrConv(MidB(DenBamei, Index * 101 - 57, 4).Trim, vbNarrow, 0)
        If Len(retText) = 0 Then
            Zogen = "  "
        Else
            ' Splits on spaces and rejoins the pieces, so "+ 4" becomes "+4" before it is handed
            ' to intVal.
            x = retText.Split(" "c)
            temp = ""
            For i = 0 To x.GetUpperBound(0)
                If x(i) <> " " Then
                    temp = temp & x(i)
                End If
            Next

            y = Left(retText, 1)
            ' A leading "+" or "-" is dropped by taking the absolute value, so both "-6" and "+6"
            ' give "6"; ZogenPlsMns restores the minus.
            If y = "-" Then

                Zogen = Math.Abs(intVal(temp)).ToString
            ElseIf y = "+" Then

                Zogen = Math.Abs(intVal(temp)).ToString
            ElseIf y = "初" Then

                Zogen = "初"
            Else
                Zogen = retText
            End If

        End If
    End Function
    Public Function PlsMns(ByVal Index As Integer) As String
        Dim y As Double
        Dim s As String

        ' Encodes the sign of the weight change: empty gives "0", "+" gives "1", "-" gives "2",
        ' "初" gives "7", a leading digit from 1 to 9 gives "1", and anything else gives "3".
        retText = StrConv(MidB(DenBamei, Index * 101 - 57, 4).Trim, vbNarrow, 0)
        If Len(retText) = 0 Then
            PlsMns = "0"
        Else
            s = Left(retText, 1)
            If s = "+" Then
                PlsMns = "1"
            ElseIf s = "-" Then

                PlsMns = "2"
            ElseIf s = "初" Then

                PlsMns = "7"
            Else
                '何もない
                y = Val(Left(retText, 1))
                If y >= 1 And y <= 9 Then
                    PlsMns = "1"
                Else
                    PlsMns = "3"
                End If
            End If
        End If
    End Function

    Public Function ZogenPlsMns(ByVal Index As Integer) As String
        Dim y As String

        retText = StrConv(MidB(DenBamei, Index * 101 - 57, 4).Trim, vbNarrow, 0)
        If Len(retText) = 0 Then
            ZogenPlsMns = ""
        Else
            y = Left(retText, 1)
            If y = "-" Then

                ' Only negative changes keep a sign, so "-6" stays "-6" while "+4" becomes "4".
                ZogenPlsMns = "-" & Zogen(Index)

            Else
                ZogenPlsMns = Zogen(Index)
            End If

        End If
    End Function

    Public Function Kisi(ByVal Index As Integer) As String
        Dim s As String
        retText = MidB(DenBamei, Index * 101 - 53, 20)
        s = Left(retText, 1)
        ' A leading △, ▲ or ☆ mark is removed together with the next position by slicing from
        ' position 3; otherwise the whole 20-wide field is kept.
        If s = "△" Then

            retText = MidB(retText, 3, 18)
        ElseIf s = "▲" Then

            retText = MidB(retText, 3, 18)
        ElseIf s = "☆" Then

            retText = MidB(retText, 3, 18)
        Else
            retText = MidB(retText, 1, 20)
        End If

        Kisi = StrConv(retText.Trim, vbNarrow, 0)
    End Function
    ''' <summary>
    ''' Returns just the leading mark, or an empty string when the jockey field has none.
    ''' </summary>
    Public Function Minarai(ByVal Index As Integer) As String
        Dim s As String
        retText = MidB(DenBamei, Index * 101 - 53, 20)
        s = Left(retText, 1)
        If s = "△" Then

            retText = "△"
        ElseIf s = "▲" Then

            retText = "▲"
        ElseIf s = "☆" Then

            retText = "☆"
        Else
            retText = ""
        End If

        Minarai = StrConv(retText.Trim, vbNarrow, 0)

    End Function

    Public Function MinaraiNo(ByVal Index As Integer) As String

        Dim s As String
        Dim n As Integer
        retText = MidB(DenBamei, Index * 101 - 53, 20)
        s = Left(retText, 1)
        ' Codes are 2, 3 and 4 for △, ▲ and ☆; for an unmarked jockey, 1 means the name contains a
        ' "." and 0 means it does not. The shared field i holds the code.
        If s = "△" Then

            i = 2
        ElseIf s = "▲" Then
            i = 3
        ElseIf s = "☆" Then
            i = 4
        Else
            n = InStr(Kisi(Index), ".")
            If n = 0 Then
                i = 0
            Else
                i = 1
            End If
        End If

        MinaraiNo = i.ToString

    End Function

    Public Function Chok(ByVal Index As Integer) As String
        retText = MidB(DenBamei, Index * 101 - 29, 30)
        Chok = StrConv(retText.Trim, vbNarrow, 0)
    End Function

    ''' <summary>
    ''' Builds one fixed-width line in the column order of the table: numeric fields are zero-padded
    ''' through Val (Kaiji "2" becomes "02"), text fields are widened and sized by StrFont to the
    ''' listed widths, and UmaData plus a closing "z" end the line.
    ''' </summary>
    Function PAT_DENMA(ByVal UmaData As String) As String
        '1   TEXT[2]   年   1   "2014"
        '2   TEXT[2]   回次   3   "02"
        '3   TEXT[2]   日次   5   "03"
        '4   TEXT[2]   R   7   "11"
        '5   TEXT[4]   発走時刻   9   "1155"
        '6   TEXT[4]   芝、ダート   13   "芝"
        '7   TEXT[4]   距離   17   "2000"
        '8   TEXT[28]   競走名   21   "皐月賞"
        '9   TEXT[14]   格   35   "G1"
        '10   TEXT[14]   条件   49   "サラ系3歳"
        '11   TEXT[2]   頭数   63   "03"

        PAT_DENMA = Year() & Val(Kaiji).ToString("00") & Val(Nichi).ToString("00") & Val(Race).ToString("00") & Hasou() &
                   StrFont(StrConv(Turf, vbWide, 0), 4) & Val(Kyori).ToString("0000") &
                   StrFont(StrConv(Hondai, vbWide, 0), 28) & StrFont(StrConv(Sara, vbWide, 0), 14) & StrFont(StrConv(Joken, vbWide, 0), 14) & Val(Tosu).ToString("00") & UmaData & "z"
    End Function

    Function PAT_BATAI(ByVal UmaData As String) As String
        ' Same layout as PAT_DENMA but without the turf field, so every column after the start
        ' time moves forward by four.
        PAT_BATAI = Year() & Val(Kaiji).ToString("00") & Val(Nichi).ToString("00") & Val(Race).ToString("00") & Hasou() &
                   Val(Kyori).ToString("0000") &
                   StrFont(StrConv(Hondai, vbWide, 0), 28) & StrFont(StrConv(Sara, vbWide, 0), 14) & StrFont(StrConv(Joken, vbWide, 0), 14) & Val(Tosu).ToString("00") & UmaData & "z"
    End Function

End Class
