' Fills the frmDen odds grids from the loaded betting data objects Wak, Uma, Wide, Tan2, Fuk and
' Tan3, using each optional source only when its FileExists returns True. Odds_Ninki builds one
' row for every two-horse combination and one for every three-horse combination, taking the horse
' numbers in Uma's and Fuk's own order. It then adds popularity ranks, odds and labels from the
' other sources. Odds_Nagasi_DataGridView_Click does the same for the combinations that contain
' one key horse. Every non-empty method takes the horse count from Wak.Tosu and bracket numbers
' from Wakjun.
Option Compare Text

Module オッズ人気

  ''' <summary>
  ''' Loop counters and scratch values are module fields that all methods share, so each loop sets
  ''' its own counter before use and no value carries meaning between calls.
  ''' </summary>
  Dim i, j, k, n As Integer
  Dim u, s As Integer
  Dim n1, n2, n3 As Integer
  Dim s1, s2, s3 As Integer
  Public Sub Odds_Ninki()

    ' Both sources are required because Wak supplies the horse count and ranks, and Uma supplies
    ' the pair list.
    If Not Wak.FileExists() Or
       Not Uma.FileExists() Then
      Exit Sub
    End If
    
    Dim m As Integer = intVal(Wak.Tosu())
    ' Number of unordered pairs, for example m = 16 gives 16*15/2 = 120 rows; m*(m-1) is always
    ' even, so the division is exact.
    Dim cnt As Integer = (m * (m - 1)) / 2
    k = 0

    With frmDen.DataGridView6

      .Rows.Clear()
      .RowCount = cnt

      For i = 1 To cnt

        ' Pair i's horse numbers come from Uma's list, and s1/s2 then hold their RankTan positions
        ' for the popularity label.
        n1 = intVal(Uma.zUma1(i))
        n2 = intVal(Uma.zUma2(i))
        s1 = intVal(Wak.RankTan(n1))
        s2 = intVal(Wak.RankTan(n2))
        .Item(0, i - 1).Value = i.ToString("000")
        .Item(1, i - 1).Value = UmaNinki(s1, s2)
        .Item(2, i - 1).Value = UmaStr2(n1, n2)
        ' Columns 17 and 18 reuse s1/s2 for the RankFukL and RankFukH positions of the same two
        ' horses.
        s1 = intVal(Wak.RankFukL(n1))
        s2 = intVal(Wak.RankFukL(n2))
        .Item(17, i - 1).Value = UmaNinki(s1, s2)
        s1 = intVal(Wak.RankFukH(n1))
        s2 = intVal(Wak.RankFukH(n2))
        .Item(18, i - 1).Value = UmaNinki(s1, s2)
        .Item(3, i - 1).Value = Uma.zOdds(i)
        .Item(10, i - 1).Value = Uma.zUma(i)
        '-------------------------------------
        If Wide.FileExists() Then
          .Item(4, i - 1).Value = Wide.Odds(n1, n2)
          .Item(11, i - 1).Value = Wide.Uma(n1, n2)
        End If
        If Tan2.FileExists() Then
          ' Both orderings are shown: column 5 holds n1 then n2, and column 6 holds n2 then n1,
          ' with matching labels in 12 and 13.
          .Item(5, i - 1).Value = Tan2.Odds(n1, n2)
          .Item(6, i - 1).Value = Tan2.Odds(n2, n1)
          .Item(12, i - 1).Value = Tan2.Uma(n1, n2)
          .Item(13, i - 1).Value = Tan2.Uma(n2, n1)
        End If
        '-------------------------------------
        If Wak.FileExists() Then
          ' Horse numbers are converted to bracket numbers for the m-horse field before the
          ' bracket odds lookup.
          Dim w1 As Integer = Wakjun(n1, m)
          Dim w2 As Integer = Wakjun(n2, m)
          .Item(7, i - 1).Value = Wak.Odds(w1, w2)
          .Item(14, i - 1).Value = Wak.Wak(w1, w2)
        End If
        '-------------------------------------
      Next

    End With


    ' Without Fuk the trio grid is neither cleared nor refilled, so DataGridView7 keeps its
    ' previous contents.
    If Not Fuk.FileExists() Then
      Exit Sub
    End If

    k = 0
    ' Number of unordered triples, for example m = 16 gives 16*15*14/6 = 560 rows, shown with a
    ' four-digit index.
    cnt = (m * (m - 1) * (m - 2)) / 6

    With frmDen.DataGridView7

      .Rows.Clear()
      .RowCount = cnt

      For i = 1 To cnt
        n1 = intVal(Fuk.zUma1(i))
        n2 = intVal(Fuk.zUma2(i))
        n3 = intVal(Fuk.zUma3(i))
        s1 = intVal(Wak.RankTan(n1))
        s2 = intVal(Wak.RankTan(n2))
        s3 = intVal(Wak.RankTan(n3))

        .Item(0, i - 1).Value = i.ToString("0000")
        .Item(1, i - 1).Value = UmaNinki3(s1, s2, s3)
        .Item(2, i - 1).Value = UmaStr3(n1, n2, n3)
        .Item(3, i - 1).Value = Fuk.zOdds(i)
        .Item(10, i - 1).Value = Fuk.zUma(i)
        '-------------------------------------
        If Tan3.FileExists() Then
          ' All six finishing orders of the trio go in columns 4 to 9, and columns 11 to 16 hold
          ' their labels in the same order.
          .Item(4, i - 1).Value = Tan3.Odds(n1, n2, n3)
          .Item(5, i - 1).Value = Tan3.Odds(n1, n3, n2)
          .Item(6, i - 1).Value = Tan3.Odds(n2, n1, n3)
          .Item(7, i - 1).Value = Tan3.Odds(n2, n3, n1)
          .Item(8, i - 1).Value = Tan3.Odds(n3, n1, n2)
          .Item(9, i - 1).Value = Tan3.Odds(n3, n2, n1)
          .Item(11, i - 1).Value = UmaSanTanStr(n1, n2, n3)
          .Item(12, i - 1).Value = UmaSanTanStr(n1, n3, n2)
          .Item(13, i - 1).Value = UmaSanTanStr(n2, n1, n3)
          .Item(14, i - 1).Value = UmaSanTanStr(n2, n3, n1)
          .Item(15, i - 1).Value = UmaSanTanStr(n3, n1, n2)
          .Item(16, i - 1).Value = UmaSanTanStr(n3, n2, n1)
        End If
        '-------------------------------------


      Next

    End With

  End Sub
  Public Sub Odds_Ninki_San()
  End Sub
  ''' <summary>
  ''' Shows the pairs and trios that include the key horse, using the horse order listed in
  ''' DataGridView2 column 0. An Axis of 0 is treated as horse 1.
  ''' </summary>
  Public Sub Odds_Nagasi_DataGridView_Click(Axis As Integer)
    Dim Dgv2 As DataGridView
    Dim Axis1 As Integer
    Dim Dgv5 As DataGridView
    Dim m As Integer = intVal(Wak.Tosu())

    Axis1 = Axis
    If Axis1 = 0 Then Axis1 = 1

    Dim Axis2 As Integer = Wakjun(Axis1, m)

    Dgv2 = frmDen.DataGridView2
    Dgv5 = frmDen.DataGridView5
    Dgv5.Rows.Clear()
    ' Trios containing the key horse, for example m = 16 gives 15*14/2 = 105 rows, assuming
    ' DataGridView2 lists each horse once.
    Dgv5.RowCount = (m - 1) * (m - 2) / 2
    n = 0

    With frmDen.DataGridView4
      .Rows.Clear()
      .RowCount = m
      For i = 0 To m - 1
        u = Val(Dgv2.Rows(i).Cells(0).Value)
        Dim Axis3 As Integer = Wakjun(u, m)

        ' Horse numbers of 19 and above are skipped, so that row keeps no header or values.
        If Axis1 < 19 And u < 19 Then

          ' The row header shows the partner's bracket number and colour, not its horse number.
          .Rows(i).HeaderCell.Value = Axis3.ToString
          .Rows(i).HeaderCell.Style.Font = New Font("MS UI Gothic", 11)
          .Rows(i).HeaderCell.Style.ForeColor = Wkcfont(u, m)
          .Rows(i).HeaderCell.Style.BackColor = WkRenColor(Axis3)
          .Rows(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
          .Item(0, i).Value = u
        End If


        ' The key horse's own row gets no pair values and starts no inner loop.
        If Axis1 <> u And Axis1 < 19 And u < 19 Then
          n1 = intVal(Wak.RankTan(Axis1))
          n2 = intVal(Wak.RankTan(u))
          .Item(1, i).Value = UmaNinki(n1, n2)
          .Item(2, i).Value = UmaStr2(Axis1, u)
          s1 = intVal(Wak.RankFukL(Axis1))
          s2 = intVal(Wak.RankFukL(u))
          .Item(17, i).Value = UmaNinki(s1, s2)
          s1 = intVal(Wak.RankFukH(Axis1))
          s2 = intVal(Wak.RankFukH(u))
          .Item(18, i).Value = UmaNinki(s1, s2)
          '------------------------------------------
          If Uma.FileExists() Then
            .Item(3, i).Value = Uma.Odds(Axis1, u)
            .Item(10, i).Value = Uma.Uma(Axis1, u)
          End If
          If Wide.FileExists() Then     'ワイド　オッズ
            .Item(4, i).Value = Wide.Odds(Axis1, u)
            .Item(11, i).Value = Wide.Uma(Axis1, u)
          End If

          If Tan2.FileExists() Then
            .Item(5, i).Value = Tan2.Odds(Axis1, u)
            .Item(6, i).Value = Tan2.Odds(u, Axis1)
            .Item(12, i).Value = Tan2.Uma(Axis1, u)
            .Item(13, i).Value = Tan2.Uma(u, Axis1)
          End If

          If Wak.FileExists() Then    '枠連　オッズ
            ' Bracket odds use the key horse's bracket against the partner's bracket.
            .Item(7, i).Value = Wak.Odds(Axis2, Axis3)
            .Item(14, i).Value = Wak.Wak(Axis2, Axis3)
          End If
          '------------------------------------------

          For k = i + 1 To m - 1
            ' Because k starts after i, each unordered pair of partners is visited once, which
            ' matches the row count set for DataGridView5.
            s = Val(Dgv2.Rows(k).Cells(0).Value)

            If s <> Axis1 And s <> u And Axis1 <> u Then       '別の相手候補
              Dgv5.Rows(n).HeaderCell.Value = n.ToString
              Dgv5.Rows(n).HeaderCell.Style.Font = New Font("MS UI Gothic", 11)
              Dgv5.Rows(n).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
              n1 = intVal(Wak.RankTan(Axis1))
              n2 = intVal(Wak.RankTan(u))
              n3 = intVal(Wak.RankTan(s))
              ' Column 0 shows a one-based index, while the row header shows the zero-based n.
              Dgv5.Item(0, n).Value = (n + 1).ToString("0000")
              Dgv5.Item(1, n).Value = UmaNinki3(n1, n2, n3)
              Dgv5.Item(2, n).Value = UmaStr3(Axis1, u, s)
              ' Columns 10 to 16 are first filled with constructed labels and are overwritten
              ' below when Fuk or Tan3 data exists.
              Dgv5.Item(10, n).Value = UmaStr3(Axis1, u, s)
              Dgv5.Item(11, n).Value = Axis1.ToString("00") & "-" & u.ToString("00") & "-" & s.ToString("00")
              Dgv5.Item(12, n).Value = Axis1.ToString("00") & "-" & s.ToString("00") & "-" & u.ToString("00")
              Dgv5.Item(13, n).Value = u.ToString("00") & "-" & Axis1.ToString("00") & "-" & s.ToString("00")
              Dgv5.Item(14, n).Value = u.ToString("00") & "-" & s.ToString("00") & "-" & Axis1.ToString("00")
              Dgv5.Item(15, n).Value = s.ToString("00") & "-" & Axis1.ToString("00") & "-" & u.ToString("00")
              Dgv5.Item(16, n).Value = s.ToString("00") & "-" & u.ToString("00") & "-" & Axis1.ToString("00")

              If Fuk.FileExists() Then     '三連複　オッズ
                Dgv5.Item(3, n).Value = Fuk.Odds(Axis1, u, s)
                Dgv5.Item(10, n).Value = Fuk.Uma(Axis1, u, s)
              End If

              If Tan3.FileExists() Then
                Dgv5.Item(4, n).Value = Tan3.Odds(Axis1, u, s)
                Dgv5.Item(5, n).Value = Tan3.Odds(Axis1, s, u)
                Dgv5.Item(6, n).Value = Tan3.Odds(u, Axis1, s)
                Dgv5.Item(7, n).Value = Tan3.Odds(u, s, Axis1)
                Dgv5.Item(8, n).Value = Tan3.Odds(s, Axis1, u)
                Dgv5.Item(9, n).Value = Tan3.Odds(s, u, Axis1)
                Dgv5.Item(11, n).Value = Tan3.Uma(Axis1, u, s)
                Dgv5.Item(12, n).Value = Tan3.Uma(Axis1, s, u)
                Dgv5.Item(13, n).Value = Tan3.Uma(u, Axis1, s)
                Dgv5.Item(14, n).Value = Tan3.Uma(u, s, Axis1)
                Dgv5.Item(15, n).Value = Tan3.Uma(s, Axis1, u)
                Dgv5.Item(16, n).Value = Tan3.Uma(s, u, Axis1)
              End If


              ' n advances only when a trio row was written, so rows stay contiguous.
              n += 1
            End If
          Next
        End If
      Next
      ' Brings the tab with the results forward after both grids are filled.
      frmDen.TabControl2.SelectedTab = frmDen.TabPage6
    End With
  End Sub
  ''' <summary>
  ''' Fills DataGridView4 with one row per horse number 1..m, headed and coloured by bracket, plus
  ''' the pair with the key horse.
  ''' </summary>
  Public Sub Odds_Nagasi(Axis As Integer)
    Dim m As Integer = intVal(Wak.Tosu())

    With frmDen.DataGridView4
      .Rows.Clear()
      .RowCount = m

      For i = 0 To m - 1
        s1 = i + 1
        ' The bracket is stored in j and used for the header colour before j is reused as the
        ' inner loop counter.
        j = Wakjun(s1, m)
        .Rows(i).HeaderCell.Value = s1.ToString
        .Rows(i).HeaderCell.Style.Font = New Font("MS UI Gothic", 11)
        .Rows(i).HeaderCell.Style.ForeColor = Wkcfont(s1, m)
        .Rows(i).HeaderCell.Style.BackColor = WkRenColor(j)
        .Rows(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' The inner loop only matches s2 = Axis, so the key horse's own row and any Axis outside
        ' 1..m leave columns 0 to 2 empty.
        For j = 0 To m - 1
          s2 = j + 1
          ' Each row pairs its horse with the key horse only.
          If s1 <> s2 And s2 = Axis Then
            n1 = intVal(Wak.RankTan(s1))
            n2 = intVal(Wak.RankTan(s2))
            .Item(0, i).Value = s1
            ' Rank and label put the key horse first, for example Axis 3 with horse 7 gives
            ' "03-07".
            .Item(1, i).Value = UmaNinki(n2, n1)
            .Item(2, i).Value = UmaStr2(s2, s1)

          End If
        Next
      Next
    End With
  End Sub
  Public Sub Odds_Ninki_Uma(Axis As Integer)
  End Sub
  ''' <summary>
  ''' Formats two ranks with padding spaces, for example 3 and 12 give "( 03-12 )".
  ''' </summary>
  Private Function UmaNinki(u1 As Integer, u2 As Integer) As String
    Return ("( " & u1.ToString("00") & "-" & u2.ToString("00") & " )")
  End Function
  ''' <summary>
  ''' Formats three ranks without spaces, for example 1, 5 and 12 give "(01-05-12)".
  ''' </summary>
  Private Function UmaNinki3(u1 As Integer, u2 As Integer, u3 As Integer) As String
    Return ("(" & u1.ToString("00") & "-" & u2.ToString("00") & "-" & u3.ToString("00") & ")")
  End Function
  ''' <summary>
  ''' Builds the trio labels of DataGridView7 by passing each number through StrMoji with width 2
  ''' and joining them with hyphens.
  ''' </summary>
  Private Function UmaSanTanStr(u1 As Integer, u2 As Integer, u3 As Integer) As String
    Return StrMoji(u1.ToString(), 2) & "-" & StrMoji(u2.ToString(), 2) & "-" & StrMoji(u3.ToString(), 2)
  End Function

End Module
