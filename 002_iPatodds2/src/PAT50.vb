' Builds fixed-width text records from the race data objects exposed by オッズ読込 and returns what
' each object's own output method makes of them. Each function walks a fixed number of numbered
' slots on one object and appends one segment per slot. When a slot's key field is blank, it
' appends spaces instead, so later fields keep their offsets. The finished string goes to that
' object's PAT_50_60, PAT50, PAT_DENMA or PAT_BATAI method. The functions share the scratch fields
' k, UmaData and Odds, and each one clears UmaData before building its own record.
Option Compare Text

Public Class PAT50
    ''' <summary>
    ''' Each field takes the object exposed by オッズ読込 when the instance is created, so every function
    ''' reads the same objects that the output methods are later called on.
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
			' A blank name marks an empty placing and is written as 40 spaces. This keeps all
			' seven placing slots at fixed offsets ahead of the payout block.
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

		' This literal is written as-is between the placings and the payouts, regardless of the
		' data.
		UmaData = UmaData & "1111111"

        For k = 1 To 3
			' In every payout loop below, a blank payout writes as many spaces as a filled entry
			' takes, so each later payout kind starts at a fixed offset.
			If Trim(Sei.TanPay(k)) = "" Then
				UmaData = UmaData & Space(10)
			Else
                UmaData = UmaData & Sei.Tan(k) & StrMoji(Format(Sei.TanPay(k), "0"), 8)
			End If
		Next k

		For k = 1 To 5
			If Trim(Sei.FukPay(k)) = "" Then
				UmaData = UmaData & Space(10)
			Else
                UmaData = UmaData & Sei.Fuk(k) & StrMoji(Format(Sei.FukPay(k), "0"), 8)
			End If
		Next k

		For k = 1 To 3
			If Trim(Sei.WakPay(k)) = "" Then
				UmaData = UmaData & Space(12)
			Else
                UmaData = UmaData & " " & Sei.Wak(k) & StrMoji(Format(Sei.WakPay(k), "0"), 8)
			End If
		Next k
		UmaData = UmaData & Space(1)
		For k = 1 To 3
			If Trim(Sei.UmaPay(k)) = "" Then
				UmaData = UmaData & Space(14)
			Else
				UmaData = UmaData & Sei.Uma(k) & " " & StrMoji(Format(Sei.UmaPay(k), "0"), 7) & " "
			End If
		Next k

        For k = 1 To 9
            If Trim(Sei.WidePay(k)) = "" Then
                UmaData = UmaData & Space(14)
            Else
                UmaData = UmaData & Sei.Wide(k) & " " & StrMoji(Format(Sei.WidePay(k), "0"), 7) & " "
            End If
        Next k

        ' An empty 14-character slot always comes before the six UmaTan payouts, even when no
        ' entry is present.
        UmaData = UmaData & Space(14)
        For k = 1 To 6
            If Trim(Sei.Tan2Pay(k)) = "" Then
                UmaData = UmaData & Space(14)
            Else
                UmaData = UmaData & Sei.UmaTan(k) & " " & StrMoji(Format(Sei.Tan2Pay(k), "0"), 7) & " "
            End If
        Next k

        ' Only four Fuk3 payouts are written in this record, and each blank one takes 17 spaces.
        For k = 1 To 4
			If Trim(Sei.Fuk3Pay(k)) = "" Then
				UmaData = UmaData & Space(17)
			Else
				UmaData = UmaData & Sei.Fuk3(k) & " " & StrMoji(Format(Sei.Fuk3Pay(k), "0"), 7) & " "
			End If
		Next k

        ' The Sei object's PAT_50_60 turns the assembled string into the returned text.
        Return Sei.PAT_50_60(UmaData)
	End Function
	'------------------------------------------
	Function Pat_Fuk3() As String
		Dim Odds_f As Double
		Odds = ""
		UmaData = ""

        For k = 1 To 816
            If Trim(Fuk.zUma1(k)) = "" Then
                UmaData = UmaData & Space(15)
            Else
                ' Val reads the leading number of the trimmed text and gives 0 when there is none,
                ' so non-numeric odds pass through uncapped. For example, "12345.6" gives 12345.6,
                ' which is above 9999.9, so the literal "9999.9" is written instead.
                Odds_f = Val(Trim(Fuk.zOdds(k)))
                If Odds_f > 9999.9 Then
                    Odds = "9999.9"
                Else
                    Odds = StrMoji(Fuk.zOdds(k), 6)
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
                UmaData = UmaData & Space(12)
            Else
                Odds_f = Val(Trim(Tan.zOdds(k)))
                If Odds_f > 9999.9 Then
                    Odds = "9999.9"
                Else
                    Odds = StrMoji(Tan.zOdds(k), 6)
                End If
                ' Each filled slot is written as "0", zUma1, ">", zUma2 and the odds. A blank
                ' zUma1 writes 12 spaces instead.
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
            If Not Wide.FileExists Then
                tstr = Space(12)
            Else
                ' Wide data is appended for every index, even when the Uma slot itself is blank.
                ' When the wide file is absent, 12 spaces take its place.
                tstr = Wide.zWideL(k) & Wide.zWideH(k)
            End If
            '--------------------------------------------------------------
            If Trim(Uma.zUma1(k)) = "" Then
                UmaData = UmaData & Space(13) & tstr
            Else
                Odds_f = Val(Trim(Uma.zOdds(k)))
                If Odds_f > 9999.9 Then
                    Odds = "9999.9"
                Else
                    ' Below the cap, the raw zOdds text is appended without StrMoji, unlike the
                    ' other odds in this class.
                    Odds = Uma.zOdds(k)
                End If
                UmaData = UmaData & "00" & Uma.zUma(k) & Odds & tstr
            End If
        Next

        ' Wide.HyoUma is passed along with the record to Uma.PAT50.
        Return Uma.PAT50(UmaData, Wide.HyoUma)
	End Function
	'---------------------------------------------------
	' 　枠連のｵｯｽﾞ出力ルーチン
	Function Pat_Wak() As String
		Dim Odds_f As Double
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

        ' All 36 entries are written with no blank check, so a missing entry still emits "0 ", the
        ' trimmed zWak and its odds. The cap here is 999.9, one digit lower than the other odds.
        For k = 1 To 36
            Odds_f = Val(Trim(Wak.zOdds(k)))
            If Odds_f > 999.9 Then
                Odds = "999.9"
            Else
                Odds = StrMoji(Wak.zOdds(k), 5)
            End If
            UmaData = UmaData & "0 " & Trim(Wak.zWak(k)) & Odds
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
				' Kisi is narrowed to half-width before StrFont, but Bamei is passed as stored.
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

        Return Den.PAT_BATAI(UmaData)
	End Function
End Class
