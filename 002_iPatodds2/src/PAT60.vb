' Builds the same kinds of fixed-width records as PAT50 from the objects exposed by オッズ読込, in a
' wider layout, and adds a record for the Tan3 odds. Each function walks a fixed number of
' numbered slots, appends one segment per slot or equal-width spaces when the slot's key field is
' blank, and hands the string to the object's output method. Compared with PAT50, payout fields
' are one character wider and odds caps one digit higher. Most odds are also written through
' Format with "0.0". The shared fields k, UmaData and Odds are reused by every function, and each
' function resets UmaData first.
Option Compare Text

Public Class PAT60
    ''' <summary>
    ''' Each field takes the object exposed by オッズ読込 when the instance is created, so the functions
    ''' read the same objects whose output methods they call.
    ''' </summary>
    Private Wak As pWak = オッズ読込.Wak
    Private Uma As pUma = オッズ読込.Uma
    Private Wide As pWide = オッズ読込.Wide
    Private Tan As pTan2 = オッズ読込.Tan2
    Private Fuk As pFuk3 = オッズ読込.Fuk
    Private Tan3 As pTan3 = オッズ読込.Tan3
    Private Den As pDen = オッズ読込.Den
    Private Sei As pSei = オッズ読込.Sei
    Private k As Integer
    Private UmaData As String
    Private Odds As String
    Function Pat_Sei() As String
        UmaData = ""
        For k = 1 To 7
            ' A blank name writes 40 spaces, keeping all seven placing slots at fixed offsets
            ' ahead of the payouts.
            If Trim(Sei.Bamei(k)) = "" Then
                UmaData = UmaData & Space(40)
            Else
                UmaData = UmaData & StrFont(Sei.Chakujun(k), 2) & _
                                    Sei.UmaNo(k) & _
                                    StrFont(StrConv(Sei.Bamei(k), VbStrConv.Narrow), 18) & _
                                    StrMoji(StrConv(Sei.Chakusa(k), VbStrConv.Narrow), 6) & _
                                    Space(12)
            End If
        Next k

        ' Eight ones are written here where PAT50 writes seven, which shifts every payout field
        ' after it by one character.
        UmaData = UmaData & "11111111"
        For k = 1 To 3
            ' Payout fields here are one character wider than in PAT50: StrMoji gets width 9, and
            ' blank entries take 11, 13, 15 or 18 spaces to match the filled width.
            If Trim(Sei.TanPay(k)) = "" Then
                UmaData = UmaData & Space(11)
            Else
                UmaData = UmaData & Sei.Tan(k) & StrMoji(Format(Sei.TanPay(k), "0"), 9)
            End If
        Next k

        For k = 1 To 5
            If Trim(Sei.FukPay(k)) = "" Then
                UmaData = UmaData & Space(11)
            Else
                UmaData = UmaData & Sei.Fuk(k) & StrMoji(Format(Sei.FukPay(k), "0"), 9)
            End If
        Next k

        For k = 1 To 3
            If Trim(Sei.WakPay(k)) = "" Then
                UmaData = UmaData & Space(13)
            Else
                UmaData = UmaData & " " & Sei.Wak(k) & StrMoji(Format(Sei.WakPay(k), "0"), 9)
            End If
        Next k

        UmaData = UmaData & Space(1)
        For k = 1 To 3
            If Trim(Sei.UmaPay(k)) = "" Then
                UmaData = UmaData & Space(15)
            Else
                ' No space is inserted between the combination and the amount here. The trailing
                ' space still brings each filled entry to the 15-character blank width.
                UmaData = UmaData & Sei.Uma(k) & StrMoji(Format(Sei.UmaPay(k), "0"), 9) & " "
            End If
        Next k

        For k = 1 To 9
            If Trim(Sei.WidePay(k)) = "" Then
                UmaData = UmaData & Space(15)
            Else
                UmaData = UmaData & Sei.Wide(k) & StrMoji(Format(Sei.WidePay(k), "0"), 9) & " "
            End If
        Next k

        ' A fixed 15-space slot always comes before the six UmaTan payouts.
        UmaData = UmaData & Space(15)
        For k = 1 To 6
            If Trim(Sei.Tan2Pay(k)) = "" Then
                UmaData = UmaData & Space(15)
            Else
                UmaData = UmaData & Sei.UmaTan(k) & StrMoji(Format(Sei.Tan2Pay(k), "0"), 9) & " "
            End If
        Next k

        ' Only three Fuk3 payouts are written in this layout, each 18 characters when blank. Seven
        ' Tan3 payouts with their SanTan combinations follow.
        For k = 1 To 3
            If Trim(Sei.Fuk3Pay(k)) = "" Then
                UmaData = UmaData & Space(18)
            Else
                UmaData = UmaData & Sei.Fuk3(k) & StrMoji(Format(Sei.Fuk3Pay(k), "0"), 9) & " "
            End If
        Next k
        For k = 1 To 7
            If Trim(Sei.Tan3Pay(k)) = "" Then
                UmaData = UmaData & Space(18)
            Else
                UmaData = UmaData & Sei.SanTan(k) & StrMoji(Format(Sei.Tan3Pay(k), "0"), 9) & " "
            End If
        Next k
        ' The whole string, including the Tan3 payouts, goes to Sei.PAT_50_60.
        Return Sei.PAT_50_60(UmaData)
	End Function
	'------------------------------------------
	' 　３連単の 出力ルーチン
	Function Pat_Tan3() As String
		Dim Odds_f As Double
		Odds = ""
		UmaData = ""

        For k = 1 To 4896
            If Trim(Tan3.zUma1(k)) = "" Then
                ' A blank zUma1 writes 17 spaces, so all 4896 slots take fixed positions in the
                ' record.
                UmaData = UmaData & Space(17)
            Else
                Odds_f = Val(Trim(Tan3.zOdds(k)))
                ' Val gives 0 for non-numeric text, which therefore skips the cap. Below 999999.9,
                ' the raw zOdds text is appended with no Format or StrMoji.
                If Odds_f > 999999.9 Then
                    Odds = "999999.9"
                Else
                    Odds = Tan3.zOdds(k)
                End If
                UmaData = UmaData & "0" & Tan3.zUma(k) & Odds
            End If
        Next

        ' This record is returned through Tan3.PAT60 rather than a PAT_50_60 method.
        Return Tan3.PAT60(UmaData)
	End Function
	'------------------------------------------
	Function Pat_Fuk3() As String
		Dim Odds_f As Double
		Odds = ""
		UmaData = ""

        For k = 1 To 816
            If Trim(Fuk.zUma1(k)) = "" Then
                UmaData = UmaData & Space(16)
            Else
                Odds_f = Val(Trim(Fuk.zOdds(k)))
                ' The cap is 99999.9, ten times the PAT50 cap. Values at or below it are formatted
                ' to one decimal place and passed to StrMoji with width 7.
                If Odds_f > 99999.9 Then
                    Odds = "99999.9"
                Else
                    Odds = StrMoji(Format(Fuk.zOdds(k), "0.0"), 7)
                End If
                UmaData = UmaData & "0" & Fuk.zUma(k) & Odds
            End If
        Next

		Return Fuk.PAT_50_60(UmaData)
	End Function
	'-----------------------------------------------
	Function Pat_Tan() As String
		Dim Odds_f As Double
		Odds = ""
		UmaData = ""
        For k = 1 To 306
            If Trim(Tan.zUma1(k)) = "" Then
                ' A blank zUma1 writes 13 spaces, one more than in PAT50, because the odds field
                ' is now 7 wide.
                UmaData = UmaData & Space(13)
            Else
                Odds_f = Val(Trim(Tan.zOdds(k)))
                If Odds_f > 99999.9 Then
                    Odds = "99999.9"
                Else
                    Odds = StrMoji(Format(Tan.zOdds(k), "0.0"), 7)
                End If
                UmaData = UmaData & "0" & Tan.zUma1(k) & ">" & Tan.zUma2(k) & Odds
            End If
        Next
		Return Tan.PAT_50_60(UmaData)
	End Function
	'--------------------------------------
	Function Pat_Uma() As String
        Dim tstr As String = ""
        Dim Odds_f As Double
        Odds = ""
        UmaData = ""
        For k = 1 To 153
            '--------------------------------------------------------------
            '　配当を出すルーチン 20080512
            If Wide.FileExists = False Then
                ' When the wide file is absent, 12 spaces replace the two wide fields. They are
                ' still appended for every slot, blank or not.
                tstr = Space(12)
            Else
                tstr = Wide.zWideL(k) & Wide.zWideH(k)
            End If
            '--------------------------------------------------------------
            If Trim(Uma.zUma1(k)) = "" Then
                ' A blank Uma slot takes 14 spaces, matching "00", zUma and the 7-wide odds field.
                UmaData = UmaData & Space(14) & tstr
            Else
                Odds_f = Val(Trim(Uma.zOdds(k)))
                If Odds_f > 99999.9 Then
                    Odds = "99999.9"
                Else
                    Odds = StrMoji(Format(Uma.zOdds(k), "0.0"), 7)
                End If
                UmaData = UmaData & "00" & Uma.zUma(k) & Odds & tstr
            End If
        Next
        ' Wide.HyoUma is passed along with the record to Uma.PAT60.
        Return Uma.PAT60(UmaData, Wide.HyoUma)
	End Function
	'---------------------------------------------------
	' 　枠連のｵｯｽﾞ出力ルーチン
	Function Pat_Wak() As String
		Dim Odds_f As Double
		Odds = ""
		UmaData = ""
        For k = 1 To 18
            If Trim(Wak.Tan(k)) = "" Then
                UmaData = UmaData & Space(18)
            Else
                UmaData = UmaData & "0" & Wak.Uma(k) &
                                    StrMoji(Wak.Tan(k), 5) &
                                    StrMoji(Wak.FukL(k), 5) &
                                    StrMoji(Wak.FukH(k), 5)
            End If
        Next

        For k = 1 To 36
            ' Unlike PAT50, a blank zWak1 is checked here. It still writes "0 " and the untrimmed
            ' pair label, followed by six spaces in place of the odds.
            If Trim(Wak.zWak1(k)) = "" Then
                UmaData = UmaData & "0 " & Wak.zWak(k) & Space(6)
            Else
                Odds_f = Val(Trim(Wak.zOdds(k)))
                If Odds_f > 9999.9 Then
                    Odds = "9999.9"
                Else
                    ' This branch formats the parsed number rather than the text. For example,
                    ' Odds_f 7 gives "7.0" from Format, and StrMoji then fits it to width 6.
                    Odds = StrMoji(Format(Odds_f, "0.0"), 6)
                End If
                UmaData = UmaData & "0 " & Trim(Wak.zWak(k)) & Odds
            End If
        Next

        Return Wak.PAT_50_60(UmaData)
	End Function
	'----------------------------------------
	' 　出走馬データ出力ルーチン
	Function Pat_Den() As String
		UmaData = ""
        For k = 1 To 18
            If Trim(Den.Bamei(k)) = "" Then
                UmaData = UmaData & Space(48)
            Else
                ' Kisi is narrowed to half-width before StrFont, while Bamei is passed as stored.
                ' A blank Bamei writes 48 spaces.
                UmaData = UmaData & " " & Den.Wak(k) & Den.Uma(k) _
                                    & Den.Syuso(k) & " " _
                                    & StrFont(Den.Bamei(k), 18) _
                                    & StrFont(StrConv(Den.Kisi(k), VbStrConv.Narrow), 18) _
                                    & "0" & Den.MinaraiNo(k) & Den.Kinryo(k)
            End If
        Next k

		Return Den.PAT_DENMA(UmaData)
	End Function
	'-----------------------------------------------------
	' 　馬体重・増減データ出力ルーチン
	Function Pat_Tkg() As String
		UmaData = ""
		For k = 1 To 18
			' A blank Batai writes 10 spaces for the whole entry, so its Uma, MinaraiNo and change
			' fields are dropped as well.
			If Trim(Den.Batai(k)) = "" Then
				UmaData = UmaData & Space(10)
			Else
				UmaData = UmaData & Den.Uma(k) & Den.MinaraiNo(k) _
				                    & Den.Batai(k) _
				                    & StrMoji(Den.Zogen(k), 2) _
				                    & Den.PlsMns(k) & " "
			End If
		Next k
		' Den.PAT_BATAI turns the body-weight string into the returned text.
		Return Den.PAT_BATAI(UmaData)
	End Function
End Class
