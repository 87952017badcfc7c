''' <summary>
''' Loads the last record of a fixed-width payout file and exposes its header and each bet type's
''' winning numbers and payouts. Pat_Pay reads the record and cuts it into back-to-back sections.
''' Each accessor then slices one section by a 1-based entry index, so Pat_Pay must run first. An
''' entry whose first horse field is blank yields an empty combination string, which marks the end
''' of the filled entries.
''' </summary>
Public Class pPay

    ''' <summary>
    ''' Pat_Pay sets this to True after parsing a file.
    ''' </summary>
    Private PayFile As Boolean
    Private strData As String
    Private strOdds As String
    Private DenText As String ' 電文
    Private DenBaba As String ' 場名
    Private DenDate As String ' 発表年月日時間
    Private SeiText As String ' 成績情報部分
    Private PayText As String ' 払戻金部分
    Private strSei As String
    Private strTan As String
    Private strFuk As String
    Private strWak As String
    Private strUma As String
    Private strWide As String
    Private strWakTan As String
    Private strUmaTan As String
    Private strSanFuk As String
    Private strSanTan As String
    Private strHenkan As String
    Private retUma1 As String
    Private retUma2 As String
    Private retUma3 As String
    Private retText As String
    Private i As Integer
    Private j As Integer
    Private k As Integer
    Private u As Integer ' ＥＸオッズ用ｶｳﾝﾀ
    Private t As Integer ' 頭数
    Private kz As Integer ' 件数

#Region " PATデータ取得 "

    ''' <summary>
    ''' Reads the whole file and splits it on CRLF to reach the final record.
    ''' </summary>
    Public Sub Pat_Pay(ByVal Yomi As String, ByVal Index As Integer) ' 払戻ファイル名

        strData = ""
        If IO.File.Exists(Yomi) Then
            Dim Reader As New IO.StreamReader(Yomi, System.Text.Encoding.Default)
            strData = Reader.ReadToEnd
            Dim Splitor() As String = Split(strData, vbCrLf)
            kz = Splitor.GetUpperBound(0)
            ' Only the last record is used. A file ending in CRLF leaves an empty last element, so
            ' the line before it is taken.
            strData = Splitor(kz)
            If kz > 0 And strData.Trim = "" Then strData = Splitor(kz - 1)
            Reader.Close()
            PayFile = True
            DenBaba = MidB(strData, 1, 8)
            DenDate = MidB(strData, 9, 8)
            DenText = MidB(strData, 13, 4)
            ' Payout sections run back to back from unit 17, each a whole number of entries. Win
            ' is 39 = 3×13, place 65 = 5×13, bracket and quinella 45 = 3×15 each, and exacta 90 =
            ' 6×15. Wide is 135 = 9×15, trio 85 = 5×17, trifecta 153 = 9×17 and refunds 135 =
            ' 9×15.
            strTan = MidB(strData, 17, 39)
            strFuk = MidB(strData, 56, 65)
            strWak = MidB(strData, 121, 45)
            strUma = MidB(strData, 166, 45)
            strUmaTan = MidB(strData, 211, 90)
            strWide = MidB(strData, 301, 135)
            strSanFuk = MidB(strData, 436, 85)
            strSanTan = MidB(strData, 521, 153)
            strHenkan = MidB(strData, 674, 135)
        End If

    End Sub

#End Region

#Region " PATロード関数 "

    Public Function Baba() As String ' 競馬場
        Return MidB(DenBaba, 1, 4)
    End Function

    Public Function Kaiji() As String 'ビデオページ(回)
        Return MidB(DenBaba, 5, 2)
    End Function

    Public Function Nichi() As String 'ビデオページ(日目)
        Return MidB(DenBaba, 7, 2)
    End Function

    Public Function Year() As String 'オッズ発表年
        Return MidB(DenDate, 1, 4)
    End Function

    Public Function Month() As String 'オッズ発表月
        Return MidB(DenDate, 5, 2)
    End Function

    Public Function Day() As String 'オッズ発表日
        Return MidB(DenDate, 7, 2)
    End Function

    Public Function Race() As String
        Return MidB(DenText, 3, 2)
    End Function

#End Region

#Region " ユーザー関数 "

    ''' <summary>
    ''' Win and place use 13-unit entries: horse number at units 2-3 and payout at units 4-13. Entry
    ''' 2 spans units 14-26, with the horse at 15 and the payout at 17-26.
    ''' </summary>
    Public Function Tan(ByVal Index As Integer) As String '単勝馬番
        Return MidB(strTan, ((Index * 13) - 11), 2)
    End Function
    Public Function TanPay(ByVal Index As Integer) As String '単勝払戻金
        Return MidB(strTan, ((Index * 13) - 9), 10)
    End Function
    Public Function Fuk(ByVal Index As Integer) As String '複勝馬番
        Return MidB(strFuk, ((Index * 13) - 11), 2)
    End Function
    Public Function FukPay(ByVal Index As Integer) As String '複勝払戻金
        Return MidB(strFuk, ((Index * 13) - 9), 10)
    End Function
    ''' <summary>
    ''' This and the other two-horse accessors use 15-unit entries: first number at units 2-3,
    ''' second at 4-5, payout at 6-15. Wak and Uma trim the numbers, while Tan2, Wide and UmaTan
    ''' keep their padding.
    ''' </summary>
    Public Function Wak(ByVal Index As Integer) As String '枠連馬番
        retText = ""
        retUma1 = MidB(strWak, ((Index * 15) - 13), 2)
        If Not retUma1.Trim = "" Then
            retText = retUma1.Trim & "-" & MidB(strWak, ((Index * 15) - 11), 2).Trim
        End If
        Return retText
    End Function
    Public Function WakPay(ByVal Index As Integer) As String '枠連払戻金
        Return MidB(strWak, ((Index * 15) - 9), 10)
    End Function
    Public Function Uma(ByVal Index As Integer) As String '馬連馬番
        retText = ""
        retUma1 = MidB(strUma, ((Index * 15) - 13), 2)
        If Not retUma1.Trim = "" Then
            retText = retUma1.Trim & "-" & MidB(strUma, ((Index * 15) - 11), 2).Trim
        End If
        Return retText
    End Function
    Public Function UmaPay(ByVal Index As Integer) As String '馬連払戻金
        Return MidB(strUma, ((Index * 15) - 9), 10)
    End Function
    ''' <summary>
    ''' Reads the same section as UmaTan but joins the numbers with "-" instead of "&gt;".
    ''' </summary>
    Public Function Tan2(ByVal Index As Integer) As String '馬単馬番
        retText = ""
        retUma1 = MidB(strUmaTan, ((Index * 15) - 13), 2)
        If Not retUma1.Trim = "" Then
            retText = retUma1 & "-" & MidB(strUmaTan, ((Index * 15) - 11), 2)
        End If
        Return retText
    End Function
    Public Function Tan2Pay(ByVal Index As Integer) As String '馬単払戻金
        Return MidB(strUmaTan, ((Index * 15) - 9), 10)
    End Function
    Public Function Wide(ByVal Index As Integer) As String 'ワイド馬番
        retText = ""
        retUma1 = MidB(strWide, ((Index * 15) - 13), 2)
        If Not retUma1.Trim = "" Then
            retText = retUma1 & "-" & MidB(strWide, ((Index * 15) - 11), 2)
        End If
        Return retText
    End Function
    Public Function WidePay(ByVal Index As Integer) As String 'ワイド払戻金
        Return MidB(strWide, ((Index * 15) - 9), 10)
    End Function
    ''' <summary>
    ''' Trio and trifecta use 17-unit entries: numbers at units 2-3, 4-5 and 6-7, payout at 8-17.
    ''' </summary>
    Public Function Fuk3(ByVal Index As Integer) As String '３連複馬番
        retText = ""
        retUma1 = MidB(strSanFuk, ((Index * 17) - 15), 2)
        If Not retUma1.Trim = "" Then
            retText = retUma1 & "-" & MidB(strSanFuk, ((Index * 17) - 13), 2) & "-" & MidB(strSanFuk, ((Index * 17) - 11), 2)
        End If
        Return retText
    End Function
    Public Function Fuk3Pay(ByVal Index As Integer) As String '３連複払戻金
        Return MidB(strSanFuk, ((Index * 17) - 9), 10)
    End Function
    Public Function Tan3(ByVal Index As Integer) As String '３連単馬番
        retText = ""
        retUma1 = MidB(strSanTan, ((Index * 17) - 15), 2)
        If Not retUma1.Trim = "" Then
            retText = retUma1 & "-" & MidB(strSanTan, ((Index * 17) - 13), 2) & "-" & MidB(strSanTan, ((Index * 17) - 11), 2)
        End If
        Return retText
    End Function
    Public Function Tan3Pay(ByVal Index As Integer) As String '３連単払戻金
        Return MidB(strSanTan, ((Index * 17) - 9), 10)
    End Function
    ''' <summary>
    ''' Uses "&gt;" between numbers, like SanTan, and returns empty when the entry's first number is
    ''' blank.
    ''' </summary>
    Public Function UmaTan(ByVal Index As Integer) As String 'UMATAN馬番
        retText = ""
        retUma1 = MidB(strUmaTan, ((Index * 15) - 13), 2)
        If Not retUma1.Trim = "" Then
            retText = retUma1 & ">" & MidB(strUmaTan, ((Index * 15) - 11), 2)
        End If
        Return retText
    End Function
    Public Function SanTan(ByVal Index As Integer) As String '３連単馬番(URL用)
        retText = ""
        retUma1 = MidB(strSanTan, ((Index * 17) - 15), 2)
        If Not retUma1.Trim = "" Then
            retText = retUma1 & ">" & MidB(strSanTan, ((Index * 17) - 13), 2) & ">" & MidB(strSanTan, ((Index * 17) - 11), 2)
        End If
        Return retText
    End Function
    ''' <summary>
    ''' Returns the whole 15-unit refund entry, untrimmed, starting at unit 15·Index−14.
    ''' </summary>
    Public Function Henkan(ByVal Index As Integer) As String '返還馬番
        Return MidB(strHenkan, ((Index * 15) - 14), 15)
    End Function

#End Region

End Class
