' Loads the race-meeting schedule from JraDen2.txt into KS, one RACE_INFO per venue with per-race
' arrays indexed by race number, then rebuilds the venue controls on frmMain. KAISAI_FILE first
' snapshots the current venue check states. It then reads the file twice: once to size KS from the
' last line's venue number, and once to fill it. Each venue's date is classified against today,
' and the saved checks are restored into OdzBaba and the rebuilt list. KS, KsSum and KsDate are
' left as module-level results.
Option Compare Text

Imports System.IO.File

Module 開催情報

    ''' <summary>
    ''' Holds one venue's meeting: the scalar fields describe the venue and day, while the array
    ''' fields hold one entry per race and must be sized by Initialize before any race is written.
    ''' </summary>
    Public Structure RACE_INFO
        Dim BabaNo As String
        Dim Baba As String
        Dim Kaiji As String
        Dim Nichi As String
        Dim Date8 As String
        Dim Date4 As String

        Dim Today As String
        Dim Year As String
        Dim Week As String
        Dim Maeuri As String
        Dim GetDate As String
        Dim GetDate8 As String
        Dim Tenki As String
        Dim Siba As String
        Dim Dirt As String
        Dim Race() As String
        Dim Turf() As String
        Dim Start() As String
        Dim Tosu() As String
        Dim Kyori() As String
        Dim Henko() As String
        Dim Tohyo() As String
        Dim Ijo() As String
        Dim PostDen As String
        Dim PostOdz(,) As String
        Dim PostSei() As String
        Dim Label() As String
        Dim Joken() As String
        Dim Hondai() As String
        Dim Grade() As String

        ''' <summary>
        ''' Sizes each per-race array to indexes 0 through 12 so race numbers 1 to 12 index
        ''' directly; PostOdz becomes a 13 by 7 grid, and ReDim discards earlier contents.
        ''' </summary>
        Public Sub Initialize()
            ReDim Race(12)
            ReDim Start(12)
            ReDim Tosu(12)
            ReDim Turf(12)
            ReDim Kyori(12)
            ReDim Henko(12)
            ReDim Tohyo(12)
            ReDim Ijo(12)

            ReDim PostOdz(12, 6)
            ReDim PostSei(12)

            ReDim Label(12)
            ReDim Hondai(12)
            ReDim Joken(12)
            ReDim Grade(12)

        End Sub
    End Structure
    ''' <summary>
    ''' Indexed by the venue number in the file's first column; the loading loop never fills slot 0.
    ''' </summary>
    Public KS() As RACE_INFO
    ''' <summary>
    ''' Venue index of the last valid line read; 0 when the file is absent or has no valid line.
    ''' </summary>
    Public KsSum As Integer
    ''' <summary>
    ''' Date in yyyy/MM/dd form of the venue racing today, otherwise of the venue in KsSum.
    ''' </summary>
    Public KsDate As String

    Public Sub KAISAI_FILE()
        KsSum = 0
        Dim K, R, Maeuri, ODZL, Cur_Index, MaeuriC, BTC As Integer
        Dim Cur_Date As Date
        Dim min As TimeSpan
        Dim workL As Boolean
        Dim BK As String = ""
        Cur_Date = Now

        Dim sum As Integer
        Dim opts() As Boolean
        With frmMain
            ' Check states are captured here because the list is cleared further down, so the
            ' user's venue selection survives a reload.
            Dim BTC2 As Integer = .CheckedListBox2.Items.Count()
            ReDim opts(BTC2)
            For Cur_Index = 0 To BTC2 - 1
                opts(Cur_Index) = .CheckedListBox2.GetItemChecked(Cur_Index)
            Next
        End With

        ' The venues whose check states were saved; item 0 is "all venues".
        sum = UBound(opts) - 1
        ' When the file is missing, KS keeps only slot 0.
        ReDim KS(KsSum)
        If Exists(AppPath() & "JraDen2.txt") Then
            GC.Collect()
            Dim objReader As New System.IO.StreamReader(AppPath() & "JraDen2.txt", System.Text.Encoding.Default)
            BK = objReader.ReadToEnd()
            BTC = BK.Split(vbCrLf).Length - 1
            If BK.EndsWith(vbCrLf) Then
                BTC = BTC - 1
            End If

            Dim strFeld() As String
            strFeld = Split(BK, vbCrLf)
            If strFeld(BTC) = "" Then
                BTC = BTC - 1
            End If

            ' The venue count comes from the first two characters of the last non-empty line, so
            ' the file is expected to end with the highest-numbered venue; e.g. a last line
            ' starting "03,12," gives BTC 3 and KS slots 0 to 3.
            BTC = intVal(Left(strFeld(BTC), 2))

            ReDim KS(BTC)
            KS.Initialize()
            For K = 1 To BTC
                KS(K).Initialize()
            Next

            objReader.Close()
            ' Reopened to read from the start again, this time line by line.
            objReader = New System.IO.StreamReader(AppPath() & "JraDen2.txt", System.Text.Encoding.Default)
            While Not objReader.EndOfStream

                BK = objReader.ReadLine
                If BK.Trim <> "" Then

                    strFeld = Split(BK, ",")
                    DoEvents

                    ' Lines with 16 or fewer fields are skipped; field 1 is the race number and
                    ' must lie in 0 to 12 to fit the per-race arrays.
                    If strFeld.Count > 16 Then
                        K = intVal(strFeld(0))
                        R = intVal(strFeld(1))
                        KS(K).Race(R) = strFeld(1).Trim
                        KS(K).BabaNo = strFeld(0).Trim
                        KS(K).Baba = strFeld(2).Trim
                        KS(K).Kaiji = strFeld(3).Trim
                        KS(K).Nichi = strFeld(4).Trim
                        Dim workD As Date
                        ' The date-derived fields and Tohyo are set only when field 5 parses;
                        ' Tohyo is the start time less one minute, e.g. start "15:40" gives
                        ' "15:39:00".
                        If Date.TryParse(strFeld(5), workD) Then
                            workD = CDate(strFeld(5))
                            KS(K).Today = workD.ToString("yyyy/MM/dd")
                            KS(K).Date4 = workD.ToString("MM/dd")
                            KS(K).Date8 = workD.ToString("yyyyMMdd")
                            KS(K).Year = workD.ToString("yyyy")
                            KS(K).Tohyo(R) = (TimeSpan.Parse(strFeld(6).Trim) - TimeSpan.Parse("00:01")).ToString
                        End If
                        KS(K).Start(R) = strFeld(6).Trim
                        KS(K).GetDate8 = strFeld(7).Trim
                        KS(K).Week = strFeld(8).Trim

                        KS(K).Label(R) = strFeld(9).Trim
                        KS(K).Joken(R) = JokenLbl(strFeld(9).Trim)
                        KS(K).Hondai(R) = strFeld(10).Trim
                        KS(K).Grade(R) = strFeld(11).Trim

                        ' For a graded race whose condition maps to オープン, the condition shows the
                        ' grade in full-width form instead.
                        If KS(K).Grade(R) <> "" Then
                            If KS(K).Joken(R) = "オープン" Then
                                KS(K).Joken(R) = StrConv(strFeld(11).Trim, VbStrConv.Wide)
                            End If
                        End If

                        If KS(K).Hondai(R) = "" Then
                            If InStr(strFeld(9), "障害") <> 0 Then
                                KS(K).Hondai(R) = "障害"
                            End If
                        End If

                        KS(K).Turf(R) = strFeld(12).Trim
                        KS(K).Kyori(R) = strFeld(13).Trim
                        ' Zero-padded with the 頭 suffix, e.g. "8" becomes "08頭".
                        KS(K).Tosu(R) = Val(strFeld(14)).ToString("00頭")
                        KS(K).Henko(R) = strFeld(15).Trim
                        KS(K).PostDen = strFeld(16).Trim

                        ' Ends as the venue of the last valid line, not necessarily the largest
                        ' venue seen.
                        KsSum = K

                        ' Fixed-width yyyyMMdd strings compare in date order, so the branches mark
                        ' the meeting as today's, finished or upcoming; Maeuri keeps the last
                        ' venue found racing today.
                        If KS(K).Date8 = Today.ToString("yyyyMMdd") Then
                            KS(K).Maeuri = "当日"
                            Maeuri = intVal(KS(K).BabaNo)
                        ElseIf KS(K).Date8 < Today.ToString("yyyyMMdd") Then
                            KS(K).Maeuri = "終了"
                        ElseIf KS(K).Date8 > Today.ToString("yyyyMMdd") Then
                            KS(K).Maeuri = "前日"
                        End If
                    End If
                End If
            End While

            objReader.Close()
            objReader.Dispose()

        End If
        ' When no venue races today, Maeuri stays 0 and KsDate falls back to the KsSum venue's
        ' date.
        KsDate = KS(Maeuri).Today
        If Maeuri = 0 Then KsDate = KS(KsSum).Today
        MaeuriC = 0
        ODZL = 0
        ' One flag per venue plus slot 0 for all venues, all starting False.
        OdzBaba = New Boolean(KsSum) {}
        workL = False

        With frmMain
            If KsSum = 0 Then
                .ToolStripStatusLabel1.Text = Today.ToString("yy年M月d日") & " (" & Today.ToString("ddd") & ")"
            Else
                .ToolStripStatusLabel1.Text = KS(1).Today & " (" & KS(1).Week & ")"
            End If
            .CheckedListBox2.Items.Clear()
            .CheckedListBox2.Items.Add("全馬場")
            .CheckedListBox2.SetItemChecked(0, OdzBaba(0))
            .ToolStripComboBox8.Items.Clear()
            .ToolStripComboBox8.Items.Add("馬場別取得状況")
            .ToolStripComboBox8.SelectedIndex = 0
            .ToolStripComboBox8.IntegralHeight = False
            ' Caps the dropdown at ten visible rows when there are more than ten venues.
            If KsSum > 10 Then
                .ToolStripComboBox8.MaxDropDownItems = 10
            End If

            For K = 1 To KsSum

                .ToolStripComboBox8.Items.Add(KS(K).Baba & KS(K).Nichi & "")
                .CheckedListBox2.Items.Add(
                    KS(K).Baba & StrConv(KS(K).Nichi, VbStrConv.Wide) &
                    " " & KS(K).Date4 & " (" & KS(K).Week & ")")

                ' Saved states are matched by position, and only for venues within the old list's
                ' count; e.g. with 3 old venues and 4 new ones, venue 4 starts unchecked.
                If K <= sum Then
                    .CheckedListBox2.SetItemChecked(K, opts(K))
                    OdzBaba(K) = opts(K)
                End If

                If OdzBaba(K) = True Then workL = True
            Next
            ' If nothing was saved or no venue ended up checked, item 0 (all venues) is checked so
            ' a selection is always active.
            If sum <= 0 Or workL = False Then
                .CheckedListBox2.SetItemChecked(0, True)
                OdzBaba(0) = True

            End If

        End With
        ' Elapsed load time is measured from Cur_Date, taken at entry.
        min = Now - Cur_Date
        frmMain.ToolStripStatusLabel5.Text = "開催情報 " & min.ToString("mm\分ss\秒")
        frmMain.ToolStripStatusLabel5.Text = ""
        opts = Nothing
        GC.Collect()
    End Sub


End Module
