Option Compare Text

''' <summary>
''' Reads the race page loaded in frmIE: its heading and the cells of a class, for the page parsers
''' below and GET_DEN_JRA, and writes the race's files.
''' </summary>
Module 頁解析

    ''' <summary>The venue named in a text such as "1回中山1日".</summary>
    Function BabaName(ByVal Yomi As String) As String
        For Each Baba As String In {"札幌", "函館", "福島", "新潟", "東京", "中山", "中京", "京都", "阪神", "小倉"}
            If InStr(Yomi, Baba) <> 0 Then Return Baba
        Next
        Return ""
    End Function

    ''' <summary>The td cells of a class, in page order.</summary>
    Function Cells(ByVal Cls As String) As HtmlElement()
        Dim Td As HtmlElementCollection = frmIE.WebBrowser1.Document.GetElementsByTagName("td")
        Dim C(-1) As HtmlElement
        For i As Integer = 0 To Td.Count - 1
            If Td(i).GetAttribute("className") = Cls Then ReDim Preserve C(C.Length) : C(C.Length - 1) = Td(i)
        Next
        Return C
    End Function

    ''' <summary>The texts of the td cells of a class, in page order.</summary>
    Function Texts(ByVal Cls As String) As String()
        Dim C() As HtmlElement = Cells(Cls)
        Dim T(C.Length - 1) As String
        For i As Integer = 0 To C.Length - 1 : T(i) = Trim(C(i).InnerText) : Next
        Return T
    End Function

    ''' <summary>The grade ("G1".."G3") of a race_name cell's icon, or "".</summary>
    Function GradeIcon(ByVal E As HtmlElement) As String
        Dim i As Integer = InStr(E.InnerHtml, "icon_grade_s_g")
        Return If(i = 0, "", "G" & Mid(E.InnerHtml, i + 14, 1))
    End Function

    ''' <summary>
    ''' The 132-byte heading of a race's files, from the race heading on the page: venue, race,
    ''' runners, 回, 日, odds time, "1" for final odds, hondai66 (title 30, conditions 26, grade 10
    ''' bytes; from the page when Nothing), distance, course, weather, going, start.
    ''' </summary>
    Function Head(ByVal hondai66 As String) As String
        Dim Kai As String = Texts("kaisai")(0)
        Dim Baba As String = BabaName(Kai)
        Dim Start As String = Texts("time")(0)
        Dim Dt As String = Texts("date")(0)
        Dim OddsTime As String = Texts("odds_time")(0)
        Dim Kakutei As Boolean = InStr(OddsTime, "確定") <> 0
        If hondai66 Is Nothing Then
            Dim Nm() As String = Split(Cells("race_name")(0).InnerText, vbCrLf)
            hondai66 = StrFont(Left(Trim(Nm(0)), 15), 30) & StrFont(Left(Trim(Nm(Nm.Length - 1)), 13), 26) & StrFont(GradeIcon(Cells("race_name")(0)), 10)
        End If
        Return StrFont(Baba, 4) & Val(Texts("race_num")(0)).ToString("00") & Val(Texts("tosu")(0)).ToString("00") &
            Val(Kai).ToString("00") & Val(Mid(Kai, InStr(Kai, Baba) + 2)).ToString("00") &
            CDate(Left(Dt, InStr(Dt, "日"))).ToString("yyyyMMdd") & Replace(If(Kakutei, Start, Left(OddsTime, 5)), ":", "") & If(Kakutei, "1", "0") &
            hondai66 & StrFont(Replace(Replace(Texts("dist")(0), "メートル", ""), ",", ""), 4) & StrFont(Texts("course")(0), 10) &
            StrFont(Texts("weather")(0), 8) & StrFont(Texts("going")(0), 12) & StrFont(Start, 5) & Space(2)
    End Function

    ''' <summary>The page's odds by combination ("1-2" at (1, 2, 0)), from its combo and odds cells.</summary>
    Function OddsTable() As String(,,)
        Dim K() As String = Texts("combo"), O() As String = Texts("odds")
        Dim D(18, 18, 18) As String
        For i As Integer = 0 To K.Length - 1
            Dim N() As String = Split(K(i) & "-0", "-")
            D(Val(N(0)), Val(N(1)), Val(N(2))) = O(i)
        Next
        Return D
    End Function

    ''' <summary>
    ''' One slot of Size bytes: a space, the numbers (C unless 0) in format Fmt joined by "-", then the
    ''' combination's odds (a "low-high" range as two) fitted to Width bytes each.
    ''' </summary>
    Function Slot(ByVal D(,,) As String, ByVal Fmt As String, ByVal Width As Integer, ByVal Size As Integer, ByVal A As Integer, ByVal B As Integer, ByVal C As Integer) As String
        Dim S As String = " " & A.ToString(Fmt) & "-" & B.ToString(Fmt)
        If C > 0 Then S &= "-" & C.ToString(Fmt)
        For Each V As String In Split(D(A, B, C), "-") : S &= StrMoji(V, Width) : Next
        Return S & Space(Size - LenB(S))
    End Function

    ''' <summary>
    ''' Appends the line of the pool page loaded: heading, the pool's votes, then a slot of Size bytes
    ''' (odds of Width bytes) for each K (2 or 3) of the runners, in order: ascending, or every order
    ''' when Ordered, so (1,2), (1,3) .. or (1,2), (1,3) .. (2,1), (2,3) ..
    ''' </summary>
    Sub PoolOdds(ByVal Ext As String, ByVal K As Integer, ByVal Ordered As Boolean, ByVal Width As Integer, ByVal Size As Integer, ByVal LineSize As Integer)
        Dim Line As String = Head(Nothing) & StrMoji(Texts("vote")(0), 10) & Space(10)
        Dim D(,,) As String = OddsTable()
        Dim T As Integer = Val(MidB(Line, 7, 2))
        Dim a, b, c As Integer
        For a = 1 To T
            For b = 1 To T
                If K = 2 And b <> a And (Ordered Or b > a) Then Line &= Slot(D, "00", Width, Size, a, b, 0)
                For c = 1 To T
                    If K = 3 And b <> a And c <> a And c <> b And (Ordered Or (b > a And c > b)) Then Line &= Slot(D, "00", Width, Size, a, b, c)
                Next
            Next
        Next
        Append(Ext, Line, LineSize, True)
    End Sub

    ''' <summary>
    ''' Writes a line, padded to Size bytes, to the race's file OdzPath\yyyy\venue yyyyMMdd R nn Ext
    ''' named from the line's heading: appended to the odds files, replacing .den and .sei2.
    ''' </summary>
    Sub Append(ByVal Ext As String, ByVal Line As String, ByVal Size As Integer, ByVal Add As Boolean)
        Dim Dir As String = OdzPath & MidB(Line, 13, 4) & "\"
        MakePathAux(Dir)
        Dim Sw As New IO.StreamWriter(Dir & Trim(MidB(Line, 1, 4)) & MidB(Line, 13, 8) & "R" & MidB(Line, 5, 2) & Ext, Add, System.Text.Encoding.Default)
        Sw.Write(Line & Space(Size - LenB(Line)) & vbCrLf)
        Sw.Close()
    End Sub

End Module

' The page parsers of the odds fetch (パドック holds one of each). Each reads the page loaded in
' frmIE and appends a line to the race's file in the layout its reader (pWak, pUma ...) reads.
Public Class getTan
    ''' <summary>
    ''' A .wak line from the win/place page: heading, votes, 18 runner slots, then the 36 bracket
    ''' pairs of the 枠連 page, posted first unless postWak is the bare "cname=".
    ''' </summary>
    Public Sub Get_Odds(ByVal postWak As String, ByVal hondai66 As String)
        Dim Line As String = Head(hondai66)
        Dim Hyo() As String = Texts("vote")
        Dim Wak() As String = Texts("waku"), No() As String = Texts("umaban")
        Dim Tan() As String = Texts("odds_tan"), Fuk() As String = Texts("odds_fuku")
        Dim Body As String = ""
        For i As Integer = 0 To No.Length - 1
            Dim F() As String = Split(Fuk(i) & "-", "-")
            Body &= StrFont(Wak(i), 1) & Val(No(i)).ToString("00") & StrMoji(If(Tan(i) = "取消", "ﾄﾘｹｼ", Tan(i)), 6) & StrMoji(F(0), 6) & StrMoji(F(1), 6)
        Next
        Body &= Space(378 - LenB(Body))
        Dim WakHyo As String = ""
        Dim D(18, 18, 18) As String
        If postWak <> "cname=" Then
            HtmPost("http://jra.jp/JRADB/accessO.html", postWak)
            D = OddsTable()
            WakHyo = Texts("vote")(0)
        End If
        For w1 As Integer = 1 To 8
            For w2 As Integer = w1 To 8
                Body &= Slot(D, "0", 6, 10, w1, w2, 0)
            Next
        Next
        Append(".wak", Line & StrMoji(Hyo(0), 10) & StrMoji(Hyo(1), 10) & StrMoji(WakHyo, 10) & Space(10) & Body, 912, True)
    End Sub
End Class
Public Class getWak
End Class
Public Class getUma
    ''' <summary>A .uma line from the 馬連 page.</summary>
    Public Sub Get_Odds()
        PoolOdds(".uma", 2, False, 6, 12, 1988)
    End Sub
End Class
Public Class getWide
    ''' <summary>A .wide line from the ワイド page: each pair with its low and high odds.</summary>
    Public Sub Get_Odds()
        PoolOdds(".wide", 2, False, 6, 18, 2906)
    End Sub
End Class
Public Class getTan2
    ''' <summary>A .tan line from the 馬単 page.</summary>
    Public Sub Get_Odds()
        PoolOdds(".tan", 2, True, 6, 12, 3824)
    End Sub
End Class
Public Class getFuk3
    ''' <summary>A .fuk3 line from the 3連複 page.</summary>
    Public Sub Get_Odds()
        PoolOdds(".fuk3", 3, False, 6, 15, 12392)
    End Sub
End Class
Public Class getTan3
    ''' <summary>A .tan3 line from the 3連単 page.</summary>
    Public Sub Get_Odds()
        PoolOdds(".tan3", 3, True, 8, 17, 83384)
    End Sub
End Class
Public Class getSei
    ''' <summary>
    ''' The race's .sei2 from its result page: heading with the final flag at 131, 18 finishing rows
    ''' (place, bracket, number, name, time), then the payouts of 単勝 複勝 枠連 馬連 馬単 ワイド 3連複
    ''' 3連単 and the refunds, in .pay2's slots.
    ''' </summary>
    Public Sub GET_SEI()
        Dim Line As String = MidB(Head(Nothing), 1, 130) & "1"
        Dim Place() As String = Texts("place"), Wak() As String = Texts("waku"), No() As String = Texts("umaban")
        Dim Horse() As String = Texts("horse"), Time() As String = Texts("result_time")
        For i As Integer = 0 To No.Length - 1
            Line &= Space(2) & StrMoji(If(Val(Place(i)) = 0, "", Place(i)), 2) & StrMoji(Wak(i), 2) & StrMoji(No(i), 2) & StrFont(Horse(i), 30) & StrFont(Time(i), 12)
        Next
        Line &= Space(1031 - LenB(Line))
        Dim Pool() As String = Texts("pool"), Combo() As String = Texts("combo"), Pay() As String = Texts("pay")
        For Each P As String In {"単勝,3,13", "複勝,5,13", "枠連,3,15", "馬連,3,15", "馬単,6,15", "ワイド,9,15", "３連複,5,17", "３連単,9,17", "返還,9,15"}
            Dim F() As String = Split(P, ",")
            Dim S As String = ""
            For i As Integer = 0 To Pool.Length - 1
                If Pool(i) = F(0) And F(0) = "返還" Then
                    S &= StrFont(Combo(i), 15)
                ElseIf Pool(i) = F(0) Then
                    S &= " "
                    For Each N As String In Split(Combo(i), "-") : S &= StrMoji(N, 2) : Next
                    S &= StrMoji(Replace(Pay(i), "円", ""), 10)
                End If
            Next
            Line &= S & Space(CInt(F(1)) * CInt(F(2)) - LenB(S))
        Next
        Append(".sei2", Line, 1823, False)
    End Sub
End Class
