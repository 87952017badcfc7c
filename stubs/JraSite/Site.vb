' Stand-in for the JRA web site (jra.jp), which cannot be had here. It serves on 127.0.0.1 the pages
' that iPatodds2 reads, rendered from the meetings, races and runners of a data file (site.txt
' beside the program). The pools' odds come from the runners' win odds (Harville's rule) and the
' payouts from the final odds. Pages are told apart by the posted cname, as on the site.
'   JraSite.exe [port [data file]]     (port 8080 by default)
Module Site

    Class Runner
        Public No, Name, SexAge, Weight, Change, Jockey, Carried, Trainer, Time As String
        Public Odds As Double           ' 0: scratched
        Public Place As Integer
        Public Wak As Integer
    End Class

    Class Race
        Public No As Integer
        Public Start, Title, Joken, Grade, Course, Kyori As String
        Public Runners As New List(Of Runner)
        ''' <summary>The runners that start.</summary>
        Function Field() As List(Of Runner)
            Return Runners.Where(Function(h) h.Odds > 0).ToList
        End Function
        Function Finisher(ByVal place As Integer) As Runner
            Return Runners.Find(Function(h) h.Place = place)
        End Function
        ''' <summary>枠連 is sold with more than 8 starters.</summary>
        Function WakuSold() As Boolean
            Return Field.Count > 8
        End Function
    End Class

    Class Meeting
        Public No, Kai, Nichi As Integer
        Public Baba, Tenki, Jotai As String
        Public Day As Date
        Public Races As New List(Of Race)
        Function Name() As String
            Return Kai & "回" & Baba & Nichi & "日"
        End Function
        Function DayText() As String
            Return Day.ToString("yyyy年M月d日") & "（" & "日月火水木金土".Substring(Day.DayOfWeek, 1) & "曜）"
        End Function
    End Class

    Friend ReadOnly Meetings As New List(Of Meeting)
    Private Listener As HttpListener

    Sub Main(ByVal args() As String)
        Console.WriteLine(Start(If(args.Length > 0, CInt(args(0)), 8080), If(args.Length > 1, args(1), "")))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Loads the data and serves in the background on 127.0.0.1:port (port 0: a free one); gives
    ''' the site's address.
    ''' </summary>
    Function Start(ByVal port As Integer, Optional ByVal dataFile As String = "") As String
        If dataFile = "" Then dataFile = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Site).Assembly.Location), "site.txt")
        Load(dataFile)
        If port = 0 Then
            Dim t As New Sockets.TcpListener(IPAddress.Loopback, 0)
            t.Start()
            port = CType(t.LocalEndpoint, IPEndPoint).Port
            t.Stop()
        End If
        Listener = New HttpListener
        Listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        Listener.Start()
        Dim th As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        th.Start()
        Return "http://127.0.0.1:" & port & "/"
    End Function

    Private Sub Load(ByVal dataFile As String)
        Meetings.Clear()
        For Each line As String In IO.File.ReadAllLines(dataFile)
            Dim f() As String = line.Split(","c)
            Select Case f(0)
                Case "M"
                    Meetings.Add(New Meeting With {.No = CInt(f(1)), .Kai = CInt(f(2)), .Baba = f(3), .Nichi = CInt(f(4)), .Day = Date.Parse(f(5)), .Tenki = f(6), .Jotai = f(7)})
                Case "R"
                    Meetings.Last.Races.Add(New Race With {.No = CInt(f(1)), .Start = f(2), .Title = f(3), .Joken = f(4), .Grade = f(5), .Course = f(6), .Kyori = f(7)})
                Case "H"
                    Meetings.Last.Races.Last.Runners.Add(New Runner With {.No = f(1), .Name = f(2), .SexAge = f(3), .Weight = f(4), .Change = f(5), .Jockey = f(6),
                        .Carried = f(7), .Trainer = f(8), .Odds = Val(f(9)), .Place = CInt(Val(f(10))), .Time = f(11)})
            End Select
        Next
        For Each m In Meetings
            For Each r In m.Races
                For Each h In r.Runners
                    h.Wak = Wakuban(CInt(h.No), r.Runners.Count)
                Next
            Next
        Next
    End Sub

    ''' <summary>JRA's bracket draw: up to 8 runners one each; beyond, the last brackets take more.</summary>
    Private Function Wakuban(ByVal no As Integer, ByVal tosu As Integer) As Integer
        If tosu <= 8 Then Return no
        Dim ct As Integer = tosu \ 8
        If no <= (8 - tosu Mod 8) * ct Then Return (no - 1) \ ct + 1
        Return 8 - (tosu - no) \ (ct + 1)
    End Function

    Private Sub Serve()
        Do
            Dim c As HttpListenerContext = Listener.GetContext()
            Dim body As String = New IO.StreamReader(c.Request.InputStream).ReadToEnd()
            Dim html As String = Page(If(body.StartsWith("cname="), Mid(body, 7), ""))
            If c.Request.Url.AbsolutePath.StartsWith("/ipat/") Then html = Ipat(Mid(c.Request.Url.AbsolutePath, 7), body)
            Dim b() As Byte = Text.Encoding.UTF8.GetBytes(html)
            c.Response.ContentType = "text/html; charset=UTF-8"
            c.Response.OutputStream.Write(b, 0, b.Length)
            c.Response.Close()
        Loop
    End Sub

    ''' <summary>
    ''' Keys are "kind/" then the meeting, race (2 digits each) and pool (1 digit) they are for.
    ''' </summary>
    Private Function Key(ByVal kind As String, ByVal m As Meeting, Optional ByVal r As Integer = 0, Optional ByVal t As Integer = 0) As String
        Return kind & "/" & m.No.ToString("00") & r.ToString("00") & If(t = 0, "", t.ToString)
    End Function

    Function Page(ByVal cname As String) As String
        Dim n As String = Mid(cname, InStr(cname, "/") + 1)
        Dim m As Meeting = Meetings.Find(Function(x) x.No = Val(Left(n, 2)))
        Dim r As Race = If(m Is Nothing, Nothing, m.Races.Find(Function(x) x.No = Val(Mid(n, 3, 2))))
        Select Case Left(cname, InStr(cname & "/", "/") - 1)
            Case "pw01dli00" : Return Menu("D", "pw01drl", "出馬表")
            Case "pw01drl" : Return DenRaces(m)
            Case "pw01dde" : Return DenRace(m, r)
            Case "pw15ou" : Return OddsPage(m, r, CInt(Val(Mid(n, 5, 1))))
            Case "pw01sde" : Return SeiRace(m, r)
            Case "pw15oli00" : Return OddsMenu()
            Case "pw15orl" : Return OddsRaces(m)
            Case "pw01hli00" : Return PayMenu()
            Case "pw01hde" : Return PayDay(m)
            Case "pw01sli00" : Return Menu("S", "pw01srl", "レース結果")
            Case "pw01srl" : Return SeiRaces(m)
        End Select
        Return Html("JRA", "<ul class=""menu"">", "<li>" & Act("D", "pw01dli00/F3", "出馬表") & "</li>",
            "<li>" & Act("O", "pw15oli00/6D", "オッズ") & "</li>",
            "<li>" & Act("S", "pw01sli00/AF", "レース結果") & "</li>",
            "<li>" & Act("H", "pw01hli00/03", "払戻金") & "</li>", "</ul>")
    End Function

    Private Function Html(ByVal title As String, ByVal ParamArray body() As String) As String
        Return "<html>" & vbCrLf & "<head><meta charset=""UTF-8""><title>" & title & "</title></head>" & vbCrLf &
            "<body>" & vbCrLf & String.Join(vbCrLf, body) & vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf
    End Function

    Private Function Act(ByVal page As String, ByVal cname As String, ByVal text As String) As String
        Return "<a href=""#"" onclick=""return doAction('/JRADB/access" & page & ".html','" & cname & "')"">" & text & "</a>"
    End Function

    Private Function RaceImg(ByVal r As Race) As String
        Return "<img src=""/JRADB/img/race_select/btn_race_num" & r.No & ".png"" alt=""" & r.No & "レース"">"
    End Function

    ''' <summary>The race name cell: title, grade icon, a line break, then the conditions.</summary>
    Private Function RaceName(ByVal r As Race) As String
        Dim g As String = If(r.Grade = "", "", "<img src=""/JRADB/img/icon/icon_grade_s_" & LCase(r.Grade) & ".png"" alt=""" & r.Grade & """>")
        Return "<td class=""race_name"">" & r.Title & g & "<br>" & r.Joken & "</td>"
    End Function

    Private Function OddsMenu() As String
        Dim b As New List(Of String) From {"<div id=""contentsBody"">", "<h1>オッズ</h1>", "<div id=""thisweek"" class=""thisweek"">", "<ul>"}
        For Each m In Meetings
            b.Add("<li>" & Act("O", Key("pw15orl", m), m.Name) & "</li>")
        Next
        b.AddRange({"</ul>", "</div>", "<div id=""grade_race"" class=""grdRaceBtn""><h2>重賞レース</h2></div>", "</div>"})
        Return Html("オッズ", b.ToArray)
    End Function

    Private Function OddsRaces(ByVal m As Meeting) As String
        Dim b As New List(Of String) From {"<h1>オッズ レース選択</h1>", "<ul class=""kaisai""><li class=""current"">" & m.Name & "</li></ul>",
            "<h2>" & m.DayText & "</h2>", "<p>ご覧になりたいレースのボタンをクリックしてください。</p>", "<table class=""race_select"">"}
        Dim cls() As String = {"tanpuku", "wakuren", "umaren", "wide", "umatan", "trio", "tierce"}
        Dim lbl() As String = {"単勝・複勝", "枠連", "馬連", "ワイド", "馬単", "3連複", "3連単"}
        For Each r In m.Races
            b.Add("<tr><th>" & RaceImg(r) & "</th><td class=""time"">" & r.Start & "</td>" & RaceName(r) & "<td><ul class=""btn_list"">")
            For t = 0 To 6
                If t <> 1 OrElse r.WakuSold Then b.Add("<li class=""" & cls(t) & """>" & Act("O", Key("pw15ou", m, r.No, t + 1), lbl(t)) & "</li>")
            Next
            b.Add("</ul></td></tr>")
        Next
        b.Add("</table>")
        Return Html("オッズ レース選択", b.ToArray)
    End Function

    Private Function PayMenu() As String
        Dim b As New List(Of String) From {"<h1>払戻金</h1>", "<table class=""kaisai""><tr>"}
        For Each m In Meetings
            b.Add("<td class=""kaisaiBtn"">" & Act("H", Key("pw01hde", m), m.Name) & "</td>")
        Next
        b.Add("</tr></table>")
        b.Add("<p><a href=""#""><img src=""/JRADB/img/btn_past_pay.png"" alt=""過去の払戻金一覧""></a></p>")
        Return Html("払戻金", b.ToArray)
    End Function

    ''' <summary>
    ''' Each pool's combinations with their chance, by Harville's rule from the win odds: pool 1 単勝,
    ''' 2 複勝, 3 枠連, 4 馬連, 5 ワイド, 6 馬単, 7 3連複, 8 3連単. Keys are the numbers joined by "-".
    ''' </summary>
    Function Chances(ByVal r As Race, ByVal t As Integer) As Dictionary(Of String, Double)
        Dim f As List(Of Runner) = r.Field
        Dim s As Double = f.Sum(Function(h) 1 / h.Odds)
        Dim d As New Dictionary(Of String, Double)
        For Each a In f
            For Each b In f
                For Each c In f
                    If a Is b OrElse b Is c OrElse a Is c Then Continue For
                    Dim pa As Double = 1 / a.Odds / s, pb As Double = 1 / b.Odds / s
                    Dim q As Double = pa * pb / (1 - pa) * (1 / c.Odds / s) / (1 - pa - pb)
                    Dim u() As Runner = {a, b, c}
                    Dim keys As New List(Of String)
                    Select Case t
                        Case 1 : keys.Add(a.No)
                        Case 2 : keys.AddRange(u.Take(If(f.Count >= 8, 3, 2)).Select(Function(h) h.No))
                        Case 3 : keys.Add(Join2(a.Wak, b.Wak))
                        Case 4 : keys.Add(Join2(a.No, b.No))
                        Case 5 : keys.AddRange({Join2(a.No, b.No), Join2(a.No, c.No), Join2(b.No, c.No)})
                        Case 6 : keys.Add(a.No & "-" & b.No)
                        Case 7 : keys.Add(String.Join("-", u.Select(Function(h) CInt(h.No)).OrderBy(Function(x) x)))
                        Case 8 : keys.Add(a.No & "-" & b.No & "-" & c.No)
                    End Select
                    For Each k In keys
                        d(k) = If(d.ContainsKey(k), d(k), 0) + q
                    Next
                Next
            Next
        Next
        Return d
    End Function

    Private Function Join2(ByVal a As Integer, ByVal b As Integer) As String
        Return Math.Min(a, b) & "-" & Math.Max(a, b)
    End Function

    ''' <summary>The odds of a combination: the win odds as given, the rest 75% (place 80%) of the pool over its chance.</summary>
    Function Odds(ByVal r As Race, ByVal t As Integer, ByVal combo As String, Optional ByVal d As Dictionary(Of String, Double) = Nothing) As Double
        If t = 1 Then Return r.Runners.Find(Function(h) h.No = combo).Odds
        If d Is Nothing Then d = Chances(r, t)
        ' On the real site each pool's odds come from the money bet in that pool, less a take that
        ' differs between pools. Here they come only from the chance given by Chances and one
        ' fixed share per pool.
        Return Math.Max(1.0, Int(If(t = 2, 0.8, 0.75) / d(combo) * 10) / 10)
    End Function

    ''' <summary>Rank of a combination's odds in its pool (1 = lowest).</summary>
    Function Ninki(ByVal r As Race, ByVal t As Integer, ByVal combo As String) As Integer
        Dim d As Dictionary(Of String, Double) = Chances(r, t)
        Dim o As Double = Odds(r, t, combo, d)
        Return d.Keys.Where(Function(k) Odds(r, t, k, d) < o).Count + 1
    End Function

    ''' <summary>The winning combinations of each pool, in the order of the payout table.</summary>
    Function Winners(ByVal r As Race, ByVal t As Integer) As String()
        Dim a As Runner = r.Finisher(1), b As Runner = r.Finisher(2), c As Runner = r.Finisher(3)
        Select Case t
            Case 1 : Return {a.No}
            ' JRA sells no 複勝 in a race of four or fewer starters. This stub still returns two
            ' places for any field smaller than eight.
            Case 2 : Return If(r.Field.Count >= 8, {a.No, b.No, c.No}, {a.No, b.No})
            Case 3 : Return {Join2(a.Wak, b.Wak)}
            Case 4 : Return {Join2(a.No, b.No)}
            Case 5 : Return {Join2(a.No, b.No), Join2(a.No, c.No), Join2(b.No, c.No)}
            Case 6 : Return {a.No & "-" & b.No}
            Case 7 : Return {String.Join("-", {CInt(a.No), CInt(b.No), CInt(c.No)}.OrderBy(Function(x) x))}
        End Select
        Return {a.No & "-" & b.No & "-" & c.No}
    End Function

    Private Function PayDay(ByVal m As Meeting) As String
        Dim pool() As String = {"", "単勝", "複勝", "枠連", "馬連", "ワイド", "馬単", "３連複", "３連単"}
        Dim b As New List(Of String) From {"<h1>払戻金</h1>", "<table><tr><td class=""header3"">" & m.DayText & m.Name & "</td></tr></table>"}
        For Each r In m.Races
            b.Add("<p class=""specialRace"">" & r.No & "R " & r.Title & " " & r.Joken & "</p>")
            b.Add("<table class=""result""><tr><td>着順</td><td>枠</td><td>馬番</td><td>馬名</td><td><strong>タイム<br>(着差)</strong></td></tr>")
            For p = 1 To 3
                Dim h As Runner = r.Finisher(p)
                b.Add("<tr bgcolor=""" & If(p Mod 2 = 1, "#ffffff", "#e8ecf5") & """><td>" & p & "</td><td><img src=""/JRADB/img/waku" & h.Wak & ".gif"" alt=""枠" & h.Wak & """></td><td>" &
                    h.No & "</td><td>" & h.Name & "</td><td>" & h.Time & "</td></tr>")
            Next
            b.Add("</table>")
            b.Add("<table class=""pay"">")
            For t = 1 To 8
                If t = 3 AndAlso Not r.WakuSold Then Continue For
                Dim w() As String = Winners(r, t)
                b.Add("<tr><td class=""header7"">" & pool(t) & "</td><td>" & String.Join("<br>", w) & "</td><td>" &
                    String.Join("<br>", w.Select(Function(k) (Odds(r, t, k) * 100).ToString("#,0") & "円")) & "</td><td>" &
                    String.Join("<br>", w.Select(Function(k) Ninki(r, t, k) & "番人気")) & "</td></tr>")
            Next
            For Each h In r.Runners.Where(Function(x) x.Odds = 0)
                b.Add("<tr><td colspan=""4"">返還馬番 " & h.No & "</td></tr>")
            Next
            b.Add("</table>")
        Next
        b.Add("<p>勝馬投票に的中された方がいない場合は、特払いとなります。</p>")
        b.Add("<p>特定の馬番・組番に人気が著しく集中した場合は、元返しとなることがあります。</p>")
        Return Html("払戻金", b.ToArray)
    End Function

    ''' <summary>The meetings of the week, for the entries (D) or the results (S).</summary>
    Private Function Menu(ByVal page As String, ByVal kind As String, ByVal title As String) As String
        Dim b As New List(Of String) From {"<h1>" & title & "</h1>", "<ul class=""kaisai"">"}
        For Each m In Meetings
            b.Add("<li>" & Act(page, Key(kind, m), m.Name) & "</li>")
        Next
        b.AddRange({"</ul>", "<h2>重賞レース結果</h2>", "<h2>過去のレース結果</h2>"})
        Return Html(title, b.ToArray)
    End Function

    Private Function SeiRaces(ByVal m As Meeting) As String
        Dim b As New List(Of String) From {"<h1>レース結果</h1>", "<ul class=""kaisai""><li class=""current"">" & m.Name & "</li></ul>",
            "<h2>" & m.DayText & "</h2>", "<p>ご覧になりたいレースのレース結果ボタンをクリックしてください。</p>", "<table class=""race_select"">"}
        For Each r In m.Races
            b.Add("<tr><th>" & RaceImg(r) & Act("S", Key("pw01sde", m, r.No), "結果") & "</th>" & RaceName(r) &
                "<td class=""dist"">" & CInt(r.Kyori).ToString("#,0") & "メートル</td><td class=""course"">" & r.Course & "</td><td class=""num"">" &
                r.Field.Count & "頭</td><td>" & Act("O", Key("pw15ou", m, r.No, 1), "オッズ") & "</td></tr>")
        Next
        b.Add("</table>")
        Return Html("レース結果", b.ToArray)
    End Function

    Private Function Dist(ByVal r As Race) As String
        Return "<td class=""dist"">" & CInt(r.Kyori).ToString("#,0") & "メートル</td><td class=""course"">" & r.Course & "</td>"
    End Function

    ''' <summary>The race's heading on its entries, odds and result pages.</summary>
    Private Function RaceHead(ByVal m As Meeting, ByVal r As Race) As String
        Return "<table class=""race_header""><tr><td class=""kaisai"">" & m.Name & "</td><td class=""race_num"">" & r.No & "R</td><td class=""date"">" &
            m.DayText & "</td><td class=""time"">" & r.Start & "</td>" & RaceName(r) & Dist(r) & "<td class=""weather"">" & m.Tenki & "</td><td class=""going"">" &
            m.Jotai & "</td><td class=""tosu"">" & r.Runners.Count & "頭</td><td class=""odds_time"">" & If(r.Finisher(1) Is Nothing, Now.ToString("HH:mm") & "現在", "確定") & "</td></tr></table>"
    End Function

    Private Function DenRaces(ByVal m As Meeting) As String
        Dim b As New List(Of String) From {"<h1>出馬表</h1>", "<ul class=""kaisai""><li class=""current"">" & m.Name & "</li></ul>",
            "<h2>" & m.DayText & "</h2>", "<table class=""race_select"">"}
        For Each r In m.Races
            b.Add("<tr><th>" & RaceImg(r) & Act("D", Key("pw01dde", m, r.No), "出馬表") & "</th><td class=""time"">" & r.Start & "</td>" & RaceName(r) & Dist(r) &
                "<td class=""num"">" & r.Runners.Count & "頭</td><td class=""henko"">" & String.Join(" ", r.Runners.Where(Function(h) h.Odds = 0).Select(Function(h) h.No & "番取消")) & "</td></tr>")
        Next
        b.Add("</table>")
        Return Html("出馬表", b.ToArray)
    End Function

    Private Function DenRace(ByVal m As Meeting, ByVal r As Race) As String
        Dim b As New List(Of String) From {"<h1>出馬表</h1>", RaceHead(m, r), "<table class=""syutsuba"">"}
        For Each h In r.Runners
            b.Add("<tr><td class=""waku"">" & h.Wak & "</td><td class=""umaban"">" & h.No & "</td><td class=""horse"">" & h.Name & "</td><td class=""age"">" & h.SexAge &
                "</td><td class=""weight"">" & If(h.Odds = 0, "取消", h.Weight & "(" & h.Change & ")") & "</td><td class=""jockey"">" & h.Jockey & "</td><td class=""carried"">" & h.Carried &
                "</td><td class=""trainer"">" & h.Trainer & "</td></tr>")
        Next
        b.Add("</table>")
        Return Html("出馬表", b.ToArray)
    End Function

    ''' <summary>Votes of a pool: each combination's chance times its odds, in units of 10,000.</summary>
    Function Votes(ByVal r As Race, ByVal t As Integer) As String
        Dim d As Dictionary(Of String, Double) = Chances(r, t)
        ' The real site shows the money actually sold in each pool. This figure is built from the
        ' stub's own chances and odds: each combination's chance times its odds, summed and scaled
        ' by 10,000.
        Return Int(d.Keys.Sum(Function(k) d(k) * Odds(r, t, k, d)) * 10000).ToString("#,0")
    End Function

    ''' <summary>Low and high odds of a place or wide combination.</summary>
    Function Range(ByVal r As Race, ByVal t As Integer, ByVal k As String, Optional ByVal d As Dictionary(Of String, Double) = Nothing) As String
        Dim o As Double = Odds(r, t, k, d)
        ' The upper end here is always one and a half times the lower, floored to 0.1: for
        ' example, 2.3 gives Int(34.5) / 10 = 3.4. The real site works out both ends from the
        ' money in the pool.
        Return o.ToString("0.0") & "-" & (Int(o * 15) / 10).ToString("0.0")
    End Function

    ''' <summary>
    ''' A race's odds page of one pool (1 単勝・複勝, 2 枠連, 3 馬連, 4 ワイド, 5 馬単, 6 3連複, 7 3連単),
    ''' with the tabs of the other pools.
    ''' </summary>
    Private Function OddsPage(ByVal m As Meeting, ByVal r As Race, ByVal t As Integer) As String
        Dim lbl() As String = {"", "単勝・複勝", "枠連", "馬連", "ワイド", "馬単", "3連複", "3連単"}
        Dim b As New List(Of String) From {"<h1>オッズ " & lbl(t) & "</h1>", RaceHead(m, r), "<ul class=""nav pills mt10"">"}
        For p = 1 To 7
            If p <> 2 OrElse r.WakuSold Then b.Add("<li>" & Act("O", Key("pw15ou", m, r.No, p), lbl(p)) & "</li>")
        Next
        b.Add("</ul>")
        If t = 1 Then
            Dim d As Dictionary(Of String, Double) = Chances(r, 2)
            b.Add("<table class=""vote""><tr><th>単勝</th><td class=""vote"">" & Votes(r, 1) & "</td><th>複勝</th><td class=""vote"">" & Votes(r, 2) & "</td></tr></table>")
            b.Add("<table class=""tanpuku"">")
            For Each h In r.Runners
                b.Add("<tr><td class=""waku"">" & h.Wak & "</td><td class=""umaban"">" & h.No & "</td><td class=""horse"">" & h.Name & "</td><td class=""odds_tan"">" &
                    If(h.Odds = 0, "取消</td><td class=""odds_fuku"">", h.Odds.ToString("0.0") & "</td><td class=""odds_fuku"">" & Range(r, 2, h.No, d)) & "</td></tr>")
            Next
        Else
            Dim d As Dictionary(Of String, Double) = Chances(r, t + 1)
            b.Add("<table class=""vote""><tr><th>" & lbl(t) & "</th><td class=""vote"">" & Votes(r, t + 1) & "</td></tr></table>")
            b.Add("<table class=""odds"">")
            For Each k In d.Keys.OrderBy(Function(x) x.Split("-"c).Aggregate(0, Function(a, n) a * 100 + CInt(n)))
                b.Add("<tr><td class=""combo"">" & k & "</td><td class=""odds"">" & If(t = 4, Range(r, 5, k, d), Odds(r, t + 1, k, d).ToString("0.0")) & "</td></tr>")
            Next
        End If
        b.Add("</table>")
        Return Html("オッズ", b.ToArray)
    End Function

    ''' <summary>A race's result: the finishing order, then one row per winning combination and refund.</summary>
    Private Function SeiRace(ByVal m As Meeting, ByVal r As Race) As String
        Dim pool() As String = {"", "単勝", "複勝", "枠連", "馬連", "ワイド", "馬単", "３連複", "３連単"}
        Dim b As New List(Of String) From {"<h1>レース結果</h1>", RaceHead(m, r), "<table class=""result"">"}
        For Each h In r.Runners.OrderBy(Function(x) If(x.Place = 0, 99, x.Place))
            b.Add("<tr><td class=""place"">" & If(h.Place = 0, "取消", h.Place.ToString) & "</td><td class=""waku"">" & h.Wak & "</td><td class=""umaban"">" & h.No &
                "</td><td class=""horse"">" & h.Name & "</td><td class=""result_time"">" & h.Time & "</td></tr>")
        Next
        b.Add("</table>")
        b.Add("<table class=""pay"">")
        For t = 1 To 8
            If t = 3 AndAlso Not r.WakuSold Then Continue For
            For Each k In Winners(r, t)
                b.Add("<tr><td class=""pool"">" & pool(t) & "</td><td class=""combo"">" & k & "</td><td class=""pay"">" & (Odds(r, t, k) * 100).ToString("#,0") &
                    "円</td><td class=""ninki"">" & Ninki(r, t, k) & "番人気</td></tr>")
            Next
        Next
        For Each h In r.Runners.Where(Function(x) x.Odds = 0)
            b.Add("<tr><td class=""pool"">返還</td><td class=""combo"">" & h.No & "</td><td class=""pay""></td><td class=""ninki""></td></tr>")
        Next
        b.Add("</table>")
        Return Html("レース結果", b.ToArray)
    End Function

    Friend ReadOnly IpatPosts As New List(Of String)

    ''' <summary>
    ''' IPAT's sign-in pages, told apart by the path: the start page, the numbers' page, the notice
    ''' page, then the menu. Each form carries the posted fields on; nothing is checked. The posts
    ''' are kept in IpatPosts.
    ''' </summary>
    Private Function Ipat(ByVal path As String, ByVal body As String) As String
        If body <> "" Then IpatPosts.Add(path & "?" & body)
        Dim f As New Dictionary(Of String, String)
        For Each kv As String In body.Split("&"c)
            f(Split(kv, "=")(0)) = Mid(kv, InStr(kv, "=") + 1)
        Next
        Dim hid = Function(k() As String) String.Join("", k.Select(Function(x) "<input type=""hidden"" name=""" & x & """ value=""" & If(f.ContainsKey(x), f(x), "") & """>"))
        Select Case path
            Case "pw_080_i.cgi"
                Return Html("IPAT", "<h1>ログイン</h1>", "<form name=""FORM1"">加入者番号 <input name=""i""></form>",
                    "<form name=""FORM2"">暗証番号 <input type=""password"" name=""p""></form>",
                    "<form name=""FORM3"">P-ARS番号 <input type=""password"" name=""r"">" & hid({"inetid", "uh", "g"}) & "</form>")
            Case "pw_020_i.cgi"
                If f.ContainsKey("i") Then Return Html("IPAT", "<h1>IPAT　お知らせ</h1>", "<form name=""FORM1"">" & hid({"inetid", "uh", "g", "u", "nm", "zj"}) & "</form>")
                Return Html("IPAT", "<h1>IPAT　メニュー</h1>")
        End Select
        Return Html("IPAT", "<h1>ログイン</h1>", "<form name=""FORM1"">INET-ID <input name=""inetid"">" & hid({"uh", "g"}) & "</form>")
    End Function

End Module
