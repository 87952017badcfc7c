' Parses one fixed-layout results record. Pat_Sei reads a file, keeps only its first line, and
' cuts that line into consecutive slices held in private fields: meeting code, date, race text,
' finishing order, one slice per bet type, and refunds. The public functions then pick subfields
' out of those slices at fixed offsets. The indexed accessors find the Nth entry by multiplying
' Index by a fixed stride. Pat_Sei must run before any accessor is used, and after a call on a
' missing file every slice is empty. The PAT_ functions build an output line from the header
' accessors plus horse data supplied by the caller.
Imports System.IO

Public Class pSei

    ' プロパティ
    Private SeiFile As Boolean         ' ファイルあるなし

    ' 成績レコードデータ
    Private strData As String         ' 読込データ


    Private strOdds As String         ' オッズの時刻"0935"

    ' 開催データ部分
    Private DenText As String         ' 電文　成績表示.txtの７行
    Private DenBaba As String         ' 電文　馬場3200010302
    Private DenDate As String         ' 日付　200602140945

    ' 着順データパート
    Private SeiText As String         ' 入線、枠番、馬番、馬名、調教師、重量、騎手、負メモ＋

    Private PayText As String         ' 配当　単複　

    ' 成績データ部分
    Private strSei As String          ' 成績部分
    Private strTan As String          ' 単勝部分　030412423804400160100（１飛ぶ）
    Private strFuk As String          ' 複勝部分　030412423804400160100　　　　　　　（５飛ぶ）
    ' 枠連部分　0531124610質少 303912403100680060400 全角接頭：枠連　質・少金額無し
    ' 馬連部分　030412420261680060400 全角接頭：馬連
    Private strWak As String          ' 枠連部分　030412420261680060400 全角接頭：枠連
    Private strUma As String          ' 馬連部分　030412421382240141300 全角接頭：馬連
    Private strWide As String         ' ワイド３組び　1,3,43900072005200
    Private strWakTan As String       ' 枠単　030412423801501269103006360200 全角接頭：枠単
    Private strUmaTan As String       ' 馬単部分　030412423802590781303050040004390 全角接頭：馬単
    Private strSanFuk As String       ' 三連複　030412426014010332706340328054100144 全角接頭：3連複
    Private strSanTan As String       ' 三連単　030412426021070024002433214000057004377200000 全角接頭：3連単

    ' 返還馬データ
    Private strHenkan As String       ' 返還　1202219801053 2200720750   3200036540   4201210870
    ' 　馬番(2)、(19)（変更後単勝オッズ、距離）繰り返し13

    ' ローカル変数
    Private retUma1 As String
    Private retUma2 As String
    Private retUma3 As String
    ''' <summary>
    ''' Scratch fields shared by the pair- and triple-building functions; every call overwrites
    ''' them, so the result lives only in the return value.
    ''' </summary>
    Private retText As String
    Private i, j, k, u, t As Integer

    ''' <summary>
    ''' Holds the lower bound of the split array, which is 0 for Split, so strData ends up as the
    ''' file's first line.
    ''' </summary>
    Private kz As Integer

    ' メソッドコース

    Public Sub Pat_Sei(ByVal Yomi As String)

        ' 出力文字列
        strData = ""
        ' Resetting the flag and every slice means a second call on a missing file reports False
        ' and returns empty fields instead of the previous record's data.
        SeiFile = False
        DenBaba = "" : DenDate = "" : DenText = "" : strSei = ""
        strTan = "" : strFuk = "" : strWak = "" : strUma = "" : strUmaTan = ""
        strWide = "" : strSanFuk = "" : strSanTan = "" : strHenkan = ""

        ' When the file is missing, FileExists is False and every slice stays empty.
        If File.Exists(Yomi) Then
            ' Reads the whole file with the system default encoding; the slicing below works on
            ' the decoded text.
            Dim sr As StreamReader = New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)                ' 成績表示
            strData = sr.ReadToEnd                                  ' 全部読んでみて
            ' Splits only on CRLF, so a file with LF-only endings stays a single element and the
            ' slices run across what would be later lines.
            Dim strResult() As String = Split(strData, vbCrLf)      ' 行に分割
            kz = strResult.GetLowerBound(0)
            strData = strResult(kz)                                   ' １行目
            sr.Close()

            ' The flag turns True as soon as the file is read, even if the first line is too short
            ' to fill the slices.
            SeiFile = True
            ' The slices below are contiguous, with each start equal to the previous start plus
            ' its length (for example 132 + 900 = 1032), and the last ends at 1823. Changing one
            ' length shifts every later slice. strSei holds 18 records of 50.
            t = 受渡.intVal(Me.Tosu)
            ' 馬場データ
            DenBaba = (受渡.MidB(strData, 1, 12))
            '　日付データ
            DenDate = (受渡.MidB(strData, 13, 12))
            '　開催データ
            DenText = 受渡.MidB(strData, 25, 107)

            ' 成績データ部分切り出し
            strSei = 受渡.MidB(strData, 132, 900)
            ' 単勝データ部分切り出し
            strTan = 受渡.MidB(strData, 1032, 39)
            ' 複勝データ部分切り出し
            strFuk = 受渡.MidB(strData, 1071, 65)
            ' 枠連データ部分切り出し
            strWak = 受渡.MidB(strData, 1136, 45)
            ' 馬連データ部分切り出し
            strUma = 受渡.MidB(strData, 1181, 45)
            ' 馬単データ部分切り出し
            strUmaTan = 受渡.MidB(strData, 1226, 90)
            ' ワイドデータ部分切り出し
            strWide = 受渡.MidB(strData, 1316, 135)
            ' 3連複データ部分切り出し
            strSanFuk = 受渡.MidB(strData, 1451, 85)
            ' 3連単データ部分切り出し
            strSanTan = 受渡.MidB(strData, 1536, 153)
            ' 返還データ部分切り出し
            strHenkan = 受渡.MidB(strData, 1689, 135)

        End If
    End Sub

    ' 成績ファイルの有無
    Public Function FileExists() As Boolean
        ' Reports the flag from the most recent Pat_Sei call.
        Return SeiFile
    End Function

    Public Function Baba() As String
        ' DenBaba's 12 characters split as 4 + 2 + 2 + 2 + 2 across Baba, Race, Tosu, Kaiji and
        ' Nichi.
        Return 受渡.MidB(DenBaba, 1, 4)

    End Function

    Public Function Race() As String
        Return 受渡.MidB(DenBaba, 5, 2)
    End Function

    ' 追加
    Public Function Tosu() As String
        Return 受渡.MidB(DenBaba, 7, 2)
    End Function

    Public Function Kaiji() As String
        Return 受渡.MidB(DenBaba, 9, 2)
    End Function

    Public Function Nichi() As String
        Return 受渡.MidB(DenBaba, 11, 2)
    End Function

    Public Function Year() As String
        ' DenDate splits the same way: 4 for the year, then month, day, hour and minute at 2 each.
        Return 受渡.MidB(DenDate, 1, 4)
    End Function

    Public Function Month() As String
        Return 受渡.MidB(DenDate, 5, 2)
    End Function

    Public Function Day() As String
        Return 受渡.MidB(DenDate, 7, 2)
    End Function

    Public Function Hour() As String
        Return 受渡.MidB(DenDate, 9, 2)
    End Function

    Public Function Minute() As String
        Return 受渡.MidB(DenDate, 11, 2)
    End Function

    Public Function GetOdds() As String
        ' Joins hour and minute, for example "09" and "45" give "0945".
        Return Hour() & Minute()
    End Function

    Public Function Hondai() As String
        ' DenText fields run back to back from offset 2: Hondai 2–31, Sara 32–41, Kigo 42–57,
        ' Joken 58–67, Kyori 68–71, Turf 72–81, Tenki 82–89, Jotai 90–101, Start 102–106 and
        ' Kakutei 107, which fills all 107 characters.
        Return 受渡.MidB(DenText, 2, 30).Trim
    End Function

    Public Function Sara() As String
        ' Trims first, then converts to full-width characters.
        Return StrConv(受渡.MidB(DenText, 32, 10).Trim, VbStrConv.Wide)
    End Function

    Public Function Kigo() As String
        Return 受渡.MidB(DenText, 42, 16).Trim
    End Function

    Public Function Joken() As String
        Dim strJoken1 As String = Trim(受渡.MidB(DenText, 58, 10))
        Dim strJoken As String

        ' The three graded "ｵｰﾌﾟﾝ" strings collapse to "G1", "G2" and "G3"; any other value is
        ' returned as the trimmed field.
        If strJoken1 = "G1 ｵｰﾌﾟﾝ" Then
            strJoken = "G1"
        ElseIf strJoken1 = "G2 ｵｰﾌﾟﾝ" Then
            strJoken = "G2"
        ElseIf strJoken1 = "G3 ｵｰﾌﾟﾝ" Then
            strJoken = "G3"
        Else
            strJoken = 受渡.MidB(DenText, 58, 10).Trim
        End If

        Return strJoken
    End Function

    Public Function Kyori() As String
        Return 受渡.MidB(DenText, 68, 4).Trim
    End Function

    Public Function Turf() As String
        Return StrConv(受渡.MidB(DenText, 72, 10).Trim, VbStrConv.Wide)
    End Function

    Public Function Tenki() As String
        Return 受渡.MidB(DenText, 82, 8).Trim
    End Function

    Public Function Jotai() As String
        Return 受渡.MidB(DenText, 90, 12).Trim
    End Function

    Public Function Start() As String
        ' Start and Kakutei are not trimmed, so any padding is kept.
        Return 受渡.MidB(DenText, 102, 5)
    End Function

    Public Function Kakutei() As String
        Return 受渡.MidB(DenText, 107, 1)
    End Function

    Public Function Chakujun(ByVal Index As Integer) As String
        ' Each finisher takes a 50-character record with Index starting at 1: Index 1 reads at 3
        ' and Index 2 at 53. Within a record, WakNo is at 5, UmaNo at 7, Bamei at 9–38 and Chakusa
        ' at 39–50.
        Return 受渡.MidB(strSei, (Index * 50) - 47, 2)
    End Function

    Public Function WakNo(ByVal Index As Integer) As String
        Return 受渡.MidB(strSei, (Index * 50) - 45, 2)
    End Function

    Public Function UmaNo(ByVal Index As Integer) As String
        Return 受渡.MidB(strSei, (Index * 50) - 43, 2)
    End Function

    Public Function Bamei(ByVal Index As Integer) As String
        ' The name comes back as a full 30-character field, untrimmed.
        Return 受渡.MidB(strSei, (Index * 50) - 41, 30)
    End Function

    Public Function Chakusa(ByVal Index As Integer) As String
        Return 受渡.MidB(strSei, (Index * 50) - 11, 12)
    End Function

    Public Function Tan(ByVal Index As Integer) As String
        ' Entries are 13 wide, with the number at 2 and the payout at 4–13. The 39-character slice
        ' holds 3 entries.
        Return 受渡.MidB(strTan, ((Index * 13) - 11), 2)          ' 開始の2つ目から13
    End Function

    Public Function TanPay(ByVal Index As Integer) As String
        Return 受渡.MidB(strTan, ((Index * 13) - 9), 10)
    End Function

    Public Function Fuk(ByVal Index As Integer) As String
        ' Same layout as Tan; the 65-character slice holds 5 entries.
        Return 受渡.MidB(strFuk, ((Index * 13) - 11), 2)          ' 開始の2つ目から13
    End Function

    Public Function FukPay(ByVal Index As Integer) As String
        Return 受渡.MidB(strFuk, ((Index * 13) - 9), 10)
    End Function

    Public Function Wak(ByVal Index As Integer) As String
        retText = ""
        ' Entries are 15 wide, with numbers at 2 and 4 and the payout at 6–15. A blank first
        ' number returns "", so callers can stop at the first empty entry. Both numbers are
        ' trimmed, so " 3" and " 5" give "3-5". The slice holds 3 entries.
        retUma1 = 受渡.MidB(strWak, ((Index * 15) - 13), 2)
        If retUma1.Trim <> "" Then
            retText = retUma1.Trim & "-" & 受渡.MidB(strWak, ((Index * 15) - 11), 2).Trim          ' 開始の2つ目から15
        End If
        Return retText
    End Function

    Public Function WakPay(ByVal Index As Integer) As String
        Return 受渡.MidB(strWak, ((Index * 15) - 9), 10)
    End Function

    Public Function Uma(ByVal Index As Integer) As String
        retText = ""
        ' Same layout and trimming as Wak, with 3 entries.
        retUma1 = 受渡.MidB(strUma, ((Index * 15) - 13), 2)
        If retUma1.Trim <> "" Then
            retText = retUma1.Trim & "-" & 受渡.MidB(strUma, ((Index * 15) - 11), 2).Trim          ' 開始の2つ目から15
        End If
        Return retText
    End Function

    Public Function UmaPay(ByVal Index As Integer) As String
        Return 受渡.MidB(strUma, ((Index * 15) - 9), 10)
    End Function

    Public Function Tan2(ByVal Index As Integer) As String
        retText = ""
        ' Same 15-wide layout, but the numbers keep their padding untrimmed; the 90-character
        ' slice holds 6 entries.
        retUma1 = 受渡.MidB(strUmaTan, ((Index * 15) - 13), 2)
        If retUma1.Trim <> "" Then
            retText = retUma1 & "-" & 受渡.MidB(strUmaTan, ((Index * 15) - 11), 2)          ' 開始の2つ目から15
        End If
        Return retText
    End Function

    Public Function Tan2Pay(ByVal Index As Integer) As String
        Return 受渡.MidB(strUmaTan, ((Index * 15) - 9), 10)
    End Function

    Public Function Wide(ByVal Index As Integer) As String
        retText = ""
        ' Same untrimmed layout as Tan2; the 135-character slice holds 9 entries.
        retUma1 = 受渡.MidB(strWide, ((Index * 15) - 13), 2)
        If retUma1.Trim <> "" Then
            retText = retUma1 & "-" & 受渡.MidB(strWide, ((Index * 15) - 11), 2)          ' 開始の2つ目から15
        End If
        Return retText
    End Function

    Public Function WidePay(ByVal Index As Integer) As String
        Return 受渡.MidB(strWide, ((Index * 15) - 9), 10)
    End Function

    Public Function Fuk3(ByVal Index As Integer) As String
        retText = ""
        ' Entries are 17 wide, with numbers at 2, 4 and 6 and the payout at 8–17. For example,
        ' Index 2 reads numbers at 19, 21 and 23 and the payout at 25. The slice holds 5 entries.
        retUma1 = 受渡.MidB(strSanFuk, ((Index * 17) - 15), 2)
        If retUma1.Trim <> "" Then
            retText = retUma1 & "-" & 受渡.MidB(strSanFuk, ((Index * 17) - 13), 2) & "-" & 受渡.MidB(strSanFuk, ((Index * 17) - 11), 2)          ' 開始の2つ目から15
        End If
        Return retText
    End Function

    Public Function Fuk3Pay(ByVal Index As Integer) As String
        Return 受渡.MidB(strSanFuk, ((Index * 17) - 9), 10)
    End Function

    Public Function Tan3(ByVal Index As Integer) As String
        retText = ""
        ' Same 17-wide layout as Fuk3; the 153-character slice holds 9 entries.
        retUma1 = 受渡.MidB(strSanTan, ((Index * 17) - 15), 2)
        If retUma1.Trim <> "" Then
            retText = retUma1 & "-" & 受渡.MidB(strSanTan, ((Index * 17) - 13), 2) & "-" & 受渡.MidB(strSanTan, ((Index * 17) - 11), 2)          ' 開始の2つ目から15
        End If
        Return retText
    End Function

    Public Function Tan3Pay(ByVal Index As Integer) As String
        Return 受渡.MidB(strSanTan, ((Index * 17) - 9), 10)
    End Function


    ' 2005/04/13 追加
    Public Function UmaTan(ByVal Index As Integer) As String
        retText = ""
        ' Reads the same slice as Tan2, but joins with ">" to show the order.
        retUma1 = 受渡.MidB(strUmaTan, ((Index * 15) - 13), 2)
        If retUma1.Trim <> "" Then
            retText = retUma1 & ">" & 受渡.MidB(strUmaTan, ((Index * 15) - 11), 2)          ' 開始の2つ目から15
        End If
        Return retText
    End Function

    Public Function SanTan(ByVal Index As Integer) As String
        retText = ""
        ' Same entries as Tan3, joined with ">" instead of "-".
        retUma1 = 受渡.MidB(strSanTan, ((Index * 17) - 15), 2)
        If retUma1.Trim <> "" Then
            retText = retUma1 & ">" & 受渡.MidB(strSanTan, ((Index * 17) - 13), 2) & ">" & 受渡.MidB(strSanTan, ((Index * 17) - 11), 2)          ' 開始の2つ目から15
        End If
        Return retText
    End Function

    Public Function Henkan(ByVal Index As Integer) As String
        ' Unlike the other accessors, entries start at offset 1 and the whole 15-character entry
        ' is returned; 135 characters give 9 entries.
        Return 受渡.MidB(strHenkan, ((Index * 15) - 14), 15)
    End Function

    ' 21/10/24 追加　Date8　8桁の日
    Public Function Date8() As String
        ' The first 8 characters of DenDate, which is the same as Year & Month & Day.
        Return 受渡.MidB(DenDate, 1, 8)
    End Function

    ' ＪＲＡデータの パターン 11、12、13　95、98バイト
    Public Function PAT_50_60(ByVal UmaData As String) As String
        ' Val followed by "00" pads the numeric fields to two digits, so " 3" becomes "03" and an
        ' empty field becomes "00". Text fields are passed through StrFont with widths 4, 4, 8,
        ' 28, 14 and 14. All three PAT_ functions differ only in the spaces added before "z": 19
        ' here.
        Return Me.Date8 & 受渡.StrFont(Me.Baba, 4) & Me.Year & Val(Me.Kaiji).ToString("00") & Val(Me.Nichi).ToString("00") & Val(Me.Race).ToString("00") _
            & 受渡.StrFont(Me.Tenki, 4) & 受渡.StrFont(Me.Jotai, 8) & 受渡.StrFont(StrConv(Me.Hondai, VbStrConv.Wide), 28) _
            & 受渡.StrFont(StrConv(Me.Sara, VbStrConv.Wide), 14) & 受渡.StrFont(StrConv(Me.Joken, VbStrConv.Wide), 14) _
            & UmaData & Space(19) & "z"
    End Function

    Public Function PAT_98(ByVal UmaData As String) As String
        ' Same line as PAT_50_60 but with 78 trailing spaces.
        Return Me.Date8 & 受渡.StrFont(Me.Baba, 4) & Me.Year & Val(Me.Kaiji).ToString("00") & Val(Me.Nichi).ToString("00") & Val(Me.Race).ToString("00") _
            & 受渡.StrFont(Me.Tenki, 4) & 受渡.StrFont(Me.Jotai, 8) & 受渡.StrFont(StrConv(Me.Hondai, VbStrConv.Wide), 28) _
            & 受渡.StrFont(StrConv(Me.Sara, VbStrConv.Wide), 14) & 受渡.StrFont(StrConv(Me.Joken, VbStrConv.Wide), 14) _
            & UmaData & Space(78) & "z"
    End Function

    Public Function PAT_95(ByVal UmaData As String) As String
        ' Same line as PAT_50_60 but with 23 trailing spaces.
        Return Me.Date8 & 受渡.StrFont(Me.Baba, 4) & Me.Year & Val(Me.Kaiji).ToString("00") & Val(Me.Nichi).ToString("00") & Val(Me.Race).ToString("00") _
            & 受渡.StrFont(Me.Tenki, 4) & 受渡.StrFont(Me.Jotai, 8) & 受渡.StrFont(StrConv(Me.Hondai, VbStrConv.Wide), 28) _
            & 受渡.StrFont(StrConv(Me.Sara, VbStrConv.Wide), 14) & 受渡.StrFont(StrConv(Me.Joken, VbStrConv.Wide), 14) _
            & UmaData & Space(23) & "z"
    End Function

End Class
