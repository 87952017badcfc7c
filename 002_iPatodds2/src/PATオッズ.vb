' Writes the PAT files for each race of each meeting in 開催情報. For every race it loads the runner
' and bracket data into オッズ読込, builds the records with a fresh PATxx object, and writes only the
' files whose source exists. The load must come before New PATxx, because those classes copy オッズ読込
' members when created.
Option Compare Text

Module PATオッズ

    Dim i As Integer
    Dim j As Integer
    Dim tmpFile As String

    Dim OdzFile As String
    Dim Denma As String
    Dim Batai As String
    Dim Odds As String

    ''' <summary>
    ''' PatType selects the terminal format: 0 PAT95, 1 PAT98, 2 PAT50, 3 PAT60. Any other value
    ''' leaves Denma and Batai holding the previous race's text. Runs once per race day for each of
    ''' twelve races.
    ''' </summary>
    Public Sub Pat_Odds_Manual(ByVal PatType As Integer)
        '-------------------------------------------------------------------
        '        初期処理
        '-------------------------------------------------------------------

        If 開催情報.KsSum = 0 Then Exit Sub
        MakePathAux(PatPath)
        Dim obj95 As PAT95
        Dim obj98 As PAT98
        Dim obj50 As PAT50
        Dim obj60 As PAT60
        For i = 1 To 開催情報.KsSum
            ' Twelve races are tried per meeting. The source path is OdzPath, the year folder,
            ' then course, Date8 and "R" with a two-digit race number, so race 7 ends in "R07".
            For j = 1 To 12 ' レース数
                ' The race's files are read first: the PATxx records are built from them.
                tmpFile = OdzPath & 開催情報.KS(i).Year & "\" & 開催情報.KS(i).Baba & 開催情報.KS(i).Date8 & "R" & j.ToString("00")
                オッズ読込.Den = New pDen
                オッズ読込.Den.Pat_Den(tmpFile)
                オッズ読込.Wak = New pWak
                オッズ読込.Wak.Pat_Odds(tmpFile)

                ' All three records are built before any existence check, so they are made even
                ' when their file will not be written.
                Select Case PatType
                    Case 0
                        obj95 = New PAT95
                        Denma = obj95.Pat_Den
                        Batai = obj95.Pat_Tkg
                        Odds = obj95.Pat_Wak
                    Case 1
                        obj98 = New PAT98
                        Denma = obj98.Pat_Den
                        Batai = obj98.Pat_Tkg
                        Odds = obj98.Pat_Wak
                    Case 2
                        obj50 = New PAT50
                        Denma = obj50.Pat_Den
                        Batai = obj50.Pat_Tkg
                        Odds = obj50.Pat_Wak
                    Case 3
                        obj60 = New PAT60
                        Denma = obj60.Pat_Den
                        Batai = obj60.Pat_Tkg
                        Odds = obj60.Pat_Wak
                End Select


                ' File names use hexadecimal digits: Nichi "03" gives Val 3 and "3", and race 11
                ' gives "B", so races 10 to 12 still take one character.
                If オッズ読込.Den.FileExists = True Then
                    '電話申込データ
                    OdzFile = "DE-" + BabaNumHex(開催情報.KS(i).Baba) + Hex(Val(開催情報.KS(i).Nichi)) + Hex(j) + ".JRA"
                    ' False overwrites an existing file, and Encoding.Default selects the
                    ' platform's default encoding.
                    With New System.IO.StreamWriter(PatPath & OdzFile, False, System.Text.Encoding.Default)
                        .WriteLine(Denma)
                        .Close()
                        .Dispose()
                    End With
                    ' The body-weight file is written only when Den.Kakutei is "1", and never
                    ' without the runner file.
                    If オッズ読込.Den.Kakutei = "1" Then
                        '手渡データ
                        OdzFile = "UT-" + BabaNumHex(開催情報.KS(i).Baba) + Hex(Val(開催情報.KS(i).Nichi)) + Hex(j) + ".JRA"
                        With New System.IO.StreamWriter(PatPath & OdzFile, False, System.Text.Encoding.Default)
                            .WriteLine(Batai)
                            .Close()
                            .Dispose()
                        End With
                    End If
                End If
                オッズ読込.Den = Nothing

                ' The odds file depends only on the bracket source existing, not on the runner
                ' file.
                If オッズ読込.Wak.FileExists = True Then
                    'ＺＯ－データ
                    OdzFile = "ZO-" + BabaNumHex(開催情報.KS(i).Baba) + Hex(Val(開催情報.KS(i).Nichi)) + Hex(j) + ".JRA"
                    With New System.IO.StreamWriter(PatPath & OdzFile, False, System.Text.Encoding.Default)
                        .WriteLine(Odds)
                        .Close()
                        .Dispose()
                    End With
                End If
                オッズ読込.Wak = Nothing

            Next
        Next

    End Sub


End Module
