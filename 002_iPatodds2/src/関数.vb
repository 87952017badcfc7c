Option Compare Text

Module 関数

    ' JRA course codes, 札幌 1 to 小倉 10.
    Private ReadOnly BabaName() As String = {"札幌", "函館", "福島", "新潟", "東京", "中山", "中京", "京都", "阪神", "小倉"}

    ''' <summary>
    ''' The three horse numbers in ascending order, two digits each: (7, 2, 11) gives "020711".
    ''' </summary>
    Public Function RenStr3(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String
        Dim u() As Integer = {No1, No2, No3}
        Array.Sort(u)
        Return u(0).ToString("00") & u(1).ToString("00") & u(2).ToString("00")
    End Function

    ''' <summary>
    ''' The digits of a vote total: "1,234,567" gives "1234567".
    ''' </summary>
    Public Function GetNumber(ByVal Yomi As String) As String
        GetNumber = ""
        For i As Integer = 1 To Len(Yomi)
            If Char.IsDigit(Yomi, i - 1) Then GetNumber &= Mid(Yomi, i, 1)
        Next
    End Function

    ''' <summary>
    ''' Two horses in ascending order, "aa-bb": (9, 3) gives "03-09".
    ''' </summary>
    Public Function UmaStr2(ByVal No1 As Integer, ByVal No2 As Integer) As String
        Return Math.Min(No1, No2).ToString("00") & "-" & Math.Max(No1, No2).ToString("00")
    End Function

    Public Function UmaStr3(ByVal No1 As Integer, ByVal No2 As Integer, ByVal No3 As Integer) As String
        Dim s As String = RenStr3(No1, No2, No3)
        Return Left(s, 2) & "-" & Mid(s, 3, 2) & "-" & Right(s, 2)
    End Function

    ''' <summary>
    ''' The bracket (1-8) of a horse in a field of Tosu runners, by the rule of pWak.Wakjun.
    ''' </summary>
    Public Function Wakjun(ByVal No1 As Integer, ByVal Tosu As Integer) As Integer
        Dim Ct As Integer
        If Tosu <= 8 Then Return No1
        Ct = Int(Tosu / 8)
        If No1 <= (8 - (Tosu Mod 8)) * Ct Then Return Int((No1 - 1) / Ct) + 1
        Return 8 - Int((Tosu - No1) / (Ct + 1))
    End Function

    ''' <summary>
    ''' White text on the dark brackets 2-4, black on the others.
    ''' </summary>
    Public Function Wkcfont(ByVal No1 As Integer, ByVal Tosu As Integer) As Color
        Select Case Wakjun(No1, Tosu)
            Case 2, 3, 4
                Return Color.White
            Case Else
                Return Color.Black
        End Select
    End Function

    ''' <summary>
    ''' The colour of bracket 1-8, as pWak.WkRenColor; 0 gives the colour of an unknown bracket.
    ''' </summary>
    Public Function WkRenColor(ByVal WakBanColor As Integer) As Color
        Dim f() As Color = {ColorTranslator.FromWin32(&HC0C0FF), Color.White, ColorTranslator.FromWin32(&H404040), Color.Red, Color.Blue,
            Color.Yellow, Color.Green, ColorTranslator.FromWin32(&H80FF), ColorTranslator.FromWin32(&HFF80FF)}
        Return f(WakBanColor)
    End Function

    ''' <summary>
    ''' The class of a race label: "3歳未勝利" gives "未勝利", "4歳以上オープン" gives "オープン". A
    ''' label without a known class comes back as it is.
    ''' </summary>
    Public Function JokenLbl(ByVal Label As String) As String
        For Each Joken In {"新馬", "未勝利", "1勝クラス", "2勝クラス", "3勝クラス", "オープン"}
            If InStr(Label, Joken) <> 0 Then Return Joken
        Next
        Return Label
    End Function

    ''' <summary>
    ''' The short form of a class: "1勝クラス" gives "1勝", "オープン" gives "OP".
    ''' </summary>
    Public Function JokenLabel(ByVal Joken As String) As String
        Joken = Replace(JokenLbl(Joken), "クラス", "")
        If Joken = "オープン" Then Return "OP"
        Return Joken
    End Function

    ''' <summary>
    ''' The venue's course code as a fixed-width sort key: "東京" gives "05"; an unknown venue "99".
    ''' </summary>
    Public Function BabaNo_TohyoMax(ByVal Baba As String) As String
        Dim i As Integer = Array.IndexOf(BabaName, Trim(Baba)) + 1
        If i = 0 Then Return "99"
        Return i.ToString("00")
    End Function

    ''' <summary>
    ''' The venue's course code as one hex digit, for PAT file names: "東京" gives "5", "小倉" "A".
    ''' </summary>
    Public Function BabaNumHex(ByVal Baba As String) As String
        Return Hex(Val(BabaNo_TohyoMax(Baba)))
    End Function

End Module
