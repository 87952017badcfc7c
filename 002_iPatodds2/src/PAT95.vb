' Turns the race data held in オッズ読込 into fixed-width PAT95 text records. Each Pat_ function clears
' the shared UmaData buffer and appends one padded block per horse, combination or payout slot. It
' then returns what the data object's formatter (PAT_50_60, PAT50, PAT_DENMA or PAT_BATAI) makes
' of that buffer. The fields below copy オッズ読込 members when an instance is created, so those
' members must be loaded first and a new instance made per race. Blank entries become spaces so
' later blocks keep their offsets, and because k, UmaData and Odds are instance state, calls on
' one instance must not overlap.
Option Compare Text

Public Class PAT95

    ''' <summary>
    ''' Evaluated once per instance, so reassigning an オッズ読込 member afterwards does not change what
    ''' this instance reads.
    ''' </summary>
    Dim Wak As pWak = オッズ読込.Wak
    Dim Uma As pUma = オッズ読込.Uma
    Dim Wide As pWide = オッズ読込.Wide
    Dim Tan As pTan2 = オッズ読込.Tan2
    Dim Fuk As pFuk3 = オッズ読込.Fuk
    Dim Tan3 As pTan3 = オッズ読込.Tan3
    Dim Den As pDen = オッズ読込.Den
    Dim Sei As pSei = オッズ読込.Sei

    Dim k As Integer
    Dim UmaData As String
    Dim Odds As String


    Function Pat_Sei() As String

        UmaData = ""

        ' Seven finisher slots: 40 spaces when the name is blank, otherwise position, horse
        ' number, half-width name, half-width margin and 12 filler spaces.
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

        UmaData &= "1111111"

        '単勝情報ゲット ''----
        For k = 1 To 3
            ' Payouts are formatted with no decimals and passed through StrMoji at width 8, while
            ' a blank payout gives 10 spaces.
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

        '馬連（馬単）情報ゲット ''----
        For k = 1 To 3
            If Trim(Sei.UmaPay(k)) = "" Then
                UmaData &= Space(14)
            Else
                UmaData = UmaData + Sei.Uma(k) + " " + 受渡.StrMoji(Format(Sei.UmaPay(k), "0"), 7) + " "
            End If
        Next

        'ワイド情報ゲット ''----
        For k = 1 To 9
            ' Nine wide slots come first, then a 14-space filler, then six exacta slots (UmaTan
            ' with Tan2Pay), all in the same 14-character pair shape.
            If Trim(Sei.WidePay(k)) = "" Then
                UmaData &= Space(14)
            Else
                UmaData = UmaData + Sei.Wide(k) + " " + 受渡.StrMoji(Format(Sei.WidePay(k), "0"), 7) + " "
            End If
        Next
        UmaData &= Space(14)  'ワイド残り３つは振替（単複ダミー）
        For k = 1 To 6
            If Trim(Sei.Tan2Pay(k)) = "" Then ''-----
                UmaData &= Space(14)
            Else
                UmaData = UmaData + Sei.UmaTan(k) + " " + 受渡.StrMoji(Format(Sei.Tan2Pay(k), "0"), 7) + " "
            End If
        Next

        '------複勝（３連率ボックス）情報ゲット ''-----
        For k = 1 To 4
            If Trim(Sei.Fuk3Pay(k)) = "" Then
                UmaData &= Space(17)
            Else
                UmaData = UmaData + Sei.Fuk3(k) + " " + 受渡.StrMoji(Format(Sei.Fuk3Pay(k), "0"), 7) + " "
            End If
        Next

        Return Sei.PAT_50_60(UmaData)
    End Function


    Function Pat_Fuk3() As String


        Odds = ""
        '複勝(3連率）情報ゲット ''------------

        UmaData = ""
        ' Odds above 9999.9 become the six-character literal: "12345.6" gives Val 12345.6, so
        ' "9999.9" is written. Text that Val cannot read yields 0 and is passed to StrMoji as it
        ' is. Blank slots take 15 spaces.
        For k = 1 To 816
            If Trim(Fuk.zUma1(k)) = "" Then
                UmaData &= Space(15)
            Else
                Dim tmpOdds3 As Double = Val(Trim(Fuk.zOdds(k)))
                If tmpOdds3 > 9999.9 Then
                    Odds = "9999.9"
                Else
                    Odds = 受渡.StrMoji(Fuk.zOdds(k), 6)
                End If
                UmaData = UmaData + "0" + Fuk.zUma(k) + Odds
            End If
        Next

        Pat_Fuk3 = Fuk.PAT_50_60(UmaData)
    End Function

    Function Pat_Tan() As String

        '単勝オッズ情報ゲット ''-------------
        Odds = ""
        UmaData = ""
        ' Same capping as Pat_Fuk3, but the combination is written as zUma1 > zUma2 and blank
        ' slots take 12 spaces.
        For k = 1 To 306
            If Trim(Tan.zUma1(k)) = "" Then
                UmaData &= Space(12)
            Else
                Dim tmpOdds3 As Double = Val(Trim(Tan.zOdds(k)))
                If tmpOdds3 > 9999.9 Then
                    Odds = "9999.9"
                Else
                    Odds = 受渡.StrMoji(Tan.zOdds(k), 6)
                End If
                UmaData = UmaData + "0" + Tan.zUma1(k) + ">" + Tan.zUma2(k) + Odds
            End If
        Next

        Pat_Tan = Tan.PAT_50_60(UmaData)
    End Function


    Function Pat_Uma() As String
        Dim wideOdds As String = ""

        '馬連オッズ情報ゲット ''--------------
        Odds = ""
        UmaData = ""
        For k = 1 To 153
            ' Wide low/high odds follow every pair, blank or not, and are 12 spaces when there is
            ' no wide file.
            If Wide.FileExists = False Then
                wideOdds = Space(12)
            Else
                wideOdds = Me.Wide.zWideL(k) + Me.Wide.zWideH(k)
            End If
            If Trim(Uma.zUma1(k)) = "" Then
                UmaData = UmaData + Space(13) + wideOdds
            Else
                Dim tmpOdds3 As Double = Val(Trim(Uma.zOdds(k)))
                If tmpOdds3 > 9999.9 Then
                    Odds = "9999.9"
                Else
                    Odds = Uma.zOdds(k)
                End If
                UmaData = UmaData + "00" + Uma.zUma(k) + Odds + wideOdds
            End If
        Next

        Pat_Uma = Uma.PAT50(UmaData, Wide.HyoUma)

    End Function

    Function Pat_Wak() As String
        '枠単情報ゲット ''----------------

        UmaData = ""
        For k = 1 To 18
            If Trim(Wak.Tan(k)) = "" Then
                UmaData &= Space(18)
            Else
                UmaData = UmaData + "0" + Wak.Uma(k) + 受渡.StrMoji(Wak.Tan(k), 5) + 受渡.StrMoji(Wak.FukL(k), 5) + 受渡.StrMoji(Wak.FukH(k), 5)
            End If
        Next

        ' The 36 combinations are written without a blank check, with the cap lowered to 999.9 to
        ' suit the width of 5.
        For k = 1 To 36
            Dim tmpOdds4 As Double = Val(Trim(Wak.zOdds(k)))
            If tmpOdds4 > 999.9 Then
                Odds = "999.9"
            Else
                Odds = 受渡.StrMoji(Wak.zOdds(k), 5)
            End If

            UmaData = UmaData + "0 " + Trim(Wak.zWak(k)) + Odds
        Next

        Pat_Wak = Wak.PAT_50_60(UmaData)

    End Function

    Function Pat_Den() As String

        UmaData = ""
        ' An empty horse name gives 48 spaces, and only the jockey name is converted to half-width
        ' here.
        For k = 1 To 18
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
            ' Slots are keyed on body weight and are 10 spaces when blank; the weight change
            ' passes through StrMoji at width 2 before its sign.
            If Trim(Den.Batai(k)) = "" Then
                UmaData &= Space(10)
            Else
                UmaData = UmaData + Den.Uma(k) + Den.MinaraiNo(k) + Den.Batai(k) + 受渡.StrMoji(Den.Zogen(k), 2) + Den.PlsMns(k) + " "
            End If
        Next
        Return Den.PAT_BATAI(UmaData)

    End Function

End Class
