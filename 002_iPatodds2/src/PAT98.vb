' Builds the PAT98 text records from the same オッズ読込 data as PAT95, with the same per-instance
' capture of data objects and shared buffer. Runner, body-weight, pair-odds and bracket buffers
' are assembled exactly as in PAT95. The results record is shorter, and the pair-odds and bracket
' buffers go to the formatters Uma.PAT98 and Wak.PAT_95_98.
Option Compare Text

Public Class PAT98

    Dim Wak As pWak = オッズ読込.Wak
    Dim Uma As pUma = オッズ読込.Uma
    Dim Wide As pWide = オッズ読込.Wide
    Dim Tan As pTan2 = オッズ読込.Tan2
    Dim Fuk As pFuk3 = オッズ読込.Fuk
    Dim Tan3 As pTan3 = オッズ読込.Tan3
    Dim Den As pDen = オッズ読込.Den
    Dim Sei As pSei = オッズ読込.Sei
    Dim k As Integer = 0
    Dim UmaData As String
    Dim Odds As String
    Function Pat_Sei() As String
        UmaData = ""
        ' Same seven finisher slots as PAT95, 40 spaces each when the name is blank.
        For k = 1 To 7
            If Trim(Sei.Bamei(k)) = "" Then
                UmaData &= Space(40)
            Else
                UmaData = UmaData +
                 受渡.StrFont(Sei.Chakujun(k), 2) +   '着順
                        Sei.UmaNo(k) +                       '馬番
                 受渡.StrFont(StrConv(Sei.Bamei(k), VbStrConv.Narrow), 18) + '馬名
                 受渡.StrMoji(StrConv(Sei.Chakusa(k), VbStrConv.Narrow), 6) + '着差
                        Space(12) '(ダミー)
            End If
        Next

        ' Five characters instead of PAT95's seven, so every payout block after it starts two
        ' positions earlier than in the PAT95 record.
        UmaData &= "11111" '単複枠代金の予備

        '単勝情報ゲット ''----
        For k = 1 To 3
            ' A blank win payout gives 10 spaces, so the block stays three slots long.
            If Trim(Sei.TanPay(k)) = "" Then
                UmaData &= Space(10)
            Else
                UmaData = UmaData + Sei.Tan(k) + 受渡.StrMoji(Format(Sei.TanPay(k), "0"), 8)
            End If
        Next

        '複勝情報ゲット ''----
        For k = 1 To 5
            If Trim(Sei.FukPay(k)) = "" Then
                UmaData &= Space(10)
            Else
                UmaData = UmaData + Sei.Fuk(k) + 受渡.StrMoji(Format(Sei.FukPay(k), "0"), 8)
            End If
        Next

        '枠連情報ゲット ''----
        For k = 1 To 3
            If Trim(Sei.WakPay(k)) = "" Then
                UmaData &= Space(12)
            Else
                UmaData = UmaData + " " + Sei.Wak(k) + 受渡.StrMoji(Format(Sei.WakPay(k), "0"), 8)
            End If
        Next
        UmaData &= Space(1)

        '馬連情報ゲット ''----
        For k = 1 To 3
            If Trim(Sei.UmaPay(k)) = "" Then
                UmaData &= Space(14)
            Else
                UmaData = UmaData + Sei.Uma(k) + " " + 受渡.StrMoji(Format(Sei.UmaPay(k), "0"), 7) + " "
            End If
        Next

        'ワイド情報ゲット ''----
        For k = 1 To 6
            ' Six wide slots rather than nine, then one 14-space filler. No exacta or trio blocks
            ' follow, so the buffer ends here and goes to Sei.PAT_98.
            If Trim(Sei.WidePay(k)) = "" Then
                UmaData &= Space(14)
            Else
                UmaData = UmaData + Sei.Wide(k) + " " + 受渡.StrMoji(Format(Sei.WidePay(k), "0"), 7) + " "
            End If
        Next
        UmaData &= Space(14)  '振替（単複ダミー）

        Return Sei.PAT_98(UmaData)
    End Function


    Function Pat_Fuk3() As String

        Return ""

    End Function

    Function Pat_Tan() As String

        Return ""

    End Function


    Function Pat_Tan3() As String

        Return ""

    End Function

    Function Pat_Uma() As String
        Dim wideOdds As String = ""

        '馬連オッズ情報ゲット ''------

        Odds = ""
        UmaData = ""
        For k = 1 To 153
            ' Wide odds are attached to every pair as in PAT95, and 12 spaces are written when the
            ' wide file is absent.
            If Wide.FileExists = False Then
                wideOdds = Space(12)
            Else
                wideOdds = Me.Wide.zWideL(k) + Me.Wide.zWideH(k)
            End If
            If Trim(Uma.zUma1(k)) = "" Then
                UmaData = UmaData + Space(13) + wideOdds
            Else
                Dim tmpOdds3 As Double = Val(Trim(Uma.zOdds(k)))
                ' Odds over 9999.9 are replaced, so Val 10250 gives "9999.9", while other values
                ' are used as stored, without StrMoji.
                If tmpOdds3 > 9999.9 Then
                    Odds = "9999.9"
                Else
                    Odds = Uma.zOdds(k)
                End If
                UmaData = UmaData + "00" + Uma.zUma(k) + Odds + wideOdds
            End If
        Next

        ' Unlike PAT95, Wide.HyoUma is not passed, and Uma.PAT98 gets the buffer alone.
        Pat_Uma = Uma.PAT98(UmaData)

    End Function

    Function Pat_Wak() As String

        '枠単情報ゲット ''--

        UmaData = ""
        For k = 1 To 18
            If Trim(Wak.Tan(k)) = "" Then
                UmaData &= Space(18)
            Else
                UmaData = UmaData + "0" + Wak.Uma(k) + 受渡.StrMoji(Wak.Tan(k), 5) + 受渡.StrMoji(Wak.FukL(k), 5) + 受渡.StrMoji(Wak.FukH(k), 5)
            End If
        Next

        For k = 1 To 36
            Dim tmpOdds4 As Double = Val(Trim(Wak.zOdds(k)))
            ' Cap of 999.9 for the five-wide field: "1500.0" becomes "999.9", while "85.3" goes
            ' through StrMoji.
            If tmpOdds4 > 999.9 Then
                Odds = "999.9"
            Else
                Odds = 受渡.StrMoji(Wak.zOdds(k), 5)
            End If

            UmaData = UmaData + "0 " + Trim(Wak.zWak(k)) + Odds
        Next


        ' The buffer matches PAT95's bracket buffer, and only the formatter differs.
        Pat_Wak = Wak.PAT_95_98(UmaData)

    End Function

    Function Pat_Den() As String
        UmaData = ""
        For k = 1 To 18
            ' An empty horse name gives 48 spaces, and only the jockey name is made half-width.
            If Trim(Den.Bamei(k)) = "" Then
                UmaData &= Space(48)
            Else
                UmaData = UmaData + " " + Den.Wak(k) + Den.Uma(k) + Den.Syuso(k) + " " + 受渡.StrFont(Den.Bamei(k), 18) + 受渡.StrFont(StrConv(Den.Kisi(k), VbStrConv.Narrow), 18) + "0" + Den.MinaraiNo(k) + Den.Kinryo(k)
            End If
        Next
        Return Den.PAT_DENMA(UmaData)

    End Function

    Function Pat_Tkg() As String
        UmaData = ""
        For k = 1 To 18
            ' Body-weight slots are 10 spaces when Batai is blank.
            If Trim(Den.Batai(k)) = "" Then
                UmaData &= Space(10)
            Else
                UmaData = UmaData + Den.Uma(k) + Den.MinaraiNo(k) + Den.Batai(k) + 受渡.StrMoji(Den.Zogen(k), 2) + Den.PlsMns(k) + " "
            End If
        Next
        Return Den.PAT_BATAI(UmaData)
    End Function

End Class
