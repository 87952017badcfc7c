' Checks inf.LoginID against four built-in keys, decides whether the matched key's cutoff has
' passed, and supplies fixed UI text. Each key is assembled by a Pat_Number_Velvet* function. It
' is paired with an index for Pat_Year_Check and a date in Pat_Number_Date8, and these pairings
' must be changed together. Under Option Compare Text, the = and Select Case matches ignore letter
' case.
Option Compare Text
Module 定義
    Public Function Pat_Number_Check() As Boolean
        Dim Num_Logic_2, Num_Flg2 As Boolean

        Num_Logic_2 = False
        Num_Flg2 = False
        ' Keys are tried in the order shown. Once a key matches and is in date, Num_Logic_2
        ' becomes True and the later tests are skipped. A match past its cutoff only sets
        ' Num_Flg2, and the search goes on.
        If Not Num_Logic_2 AndAlso inf.LoginID = Pat_Number_Velvet_2021() Then
            Select Case Pat_Year_Check(0)
                Case 0
                    Num_Logic_2 = True
                Case 1
                    Num_Flg2 = True
                Case Else
                    Exit Select
            End Select
        End If
        If Not Num_Logic_2 AndAlso inf.LoginID = Pat_Number_Velvet_2020() Then
            Select Case Pat_Year_Check(1)
                Case 0
                    Num_Logic_2 = True
                Case 1
                    Num_Flg2 = True
                Case Else
                    Exit Select
            End Select
        End If
        If Not Num_Logic_2 AndAlso inf.LoginID = Pat_Number_Velvet_2022() Then
            Select Case Pat_Year_Check(2)
                Case 0
                    Num_Logic_2 = True
                Case 1
                    Num_Flg2 = True
                Case Else
                    Exit Select
            End Select
        End If
        If Not Num_Logic_2 AndAlso inf.LoginID = Pat_Number_Velvet() Then
            ' This key uses index 4 of Pat_Year_Check; no key uses index 3.
            Select Case Pat_Year_Check(4)
                Case 0
                    Num_Logic_2 = True
                Case 1
                    Num_Flg2 = True
                Case Else
                    Exit Select
            End Select
        End If
        ' The expired text appears only if some matched key was past its cutoff. The result is
        ' True only for a key still in date, and False otherwise, including when nothing matches.
        If Num_Flg2 = True _
        Then
            frmMain.ToolStrip1.Text = "期限切れ"
        End If
        Return Num_Logic_2
    End Function

    ''' <summary>
    ''' Index 1 to 6 picks a fixed message; any other index gives "".
    ''' </summary>
    Public Function TextMessage(ByVal Index As Integer) As String
        Select Case Index
            Case 1 : TextMessage = "ﾕｰｻﾞｰﾈｰﾑ"
            Case 2 : TextMessage = "登録"
            Case 3 : TextMessage = "登録に失敗しました"
            Case 4 : TextMessage = "登録番号が不正です"
            Case 5 : TextMessage = "再登録"
            Case 6 : TextMessage = "未登録"
            Case Else : TextMessage = ""
        End Select
    End Function

    Public Function IniText() As String
        IniText = "LoginID"
    End Function

    ''' <summary>
    ''' Returns 1 when today is after the cutoff literal for Nendo, and 0 otherwise. An index with
    ''' no branch, such as 3, always gives 0.
    ''' </summary>
    Public Function Pat_Year_Check(ByVal Nendo As Integer) As Integer
        Pat_Year_Check = 0
        If Nendo = 0 Then
            If Today > #12/31/2021# Then Pat_Year_Check = 1
        End If

        If Nendo = 1 Then
            If Today > #12/31/2020# Then Pat_Year_Check = 1
        End If

        If Nendo = 2 Then
            If Today > #12/31/2022# Then Pat_Year_Check = 1
        End If

        If Nendo = 4 Then
            If Today > #12/31/2019# Then Pat_Year_Check = 1
        End If
    End Function
    Public Function Pat_Year_Date() As String

        ' An empty LoginID gives empty text; otherwise the result is the cutoff from
        ' Pat_Number_Date8, formatted as year/month/day.
        If inf.LoginID = "" Then
            Pat_Year_Date = ""
        Else
            Pat_Year_Date = Pat_Number_Date8().ToString("yyyy/MM/dd")
        End If
    End Function
    Public Function Pat_Number_Date8() As Date

        ' This fixed default is returned when LoginID is empty or matches no key.
        Pat_Number_Date8 = #3/13/1981#
        If inf.LoginID = "" Then
            Exit Function
        End If
        ' The cases follow the order used in Pat_Number_Check, and the first matching key wins.
        Select Case inf.LoginID
            Case Pat_Number_Velvet_2021()
                Pat_Number_Date8 = #12/31/2021#
            Case Pat_Number_Velvet_2020()
                Pat_Number_Date8 = #12/31/2020#
            Case Pat_Number_Velvet_2022()
                Pat_Number_Date8 = #12/31/2022#
            Case Pat_Number_Velvet()
                Pat_Number_Date8 = #12/31/2019#
        End Select
    End Function
    Public Function Pat_Number_Velvet() As String
        ' The key is parts 2, 0 and 1 joined in that order and then upper-cased; part 3 is not
        ' included.
        Pat_Number_Velvet = UCase(Pat_Number(2) & Pat_Number(0) & Pat_Number(1))
    End Function
    Public Function Pat_Number(ByVal Index As Integer) As String
        Select Case Index
            Case 0 : Pat_Number = "SAK4OWO5TSUBAME2URA19AK794MU"
            Case 1 : Pat_Number = "SAZE0311KIHA0000REDAR"
            Case 2 : Pat_Number = "RO011ASOOBLUETRAIN0IC"
            Case 3 : Pat_Number = "4196"
            Case Else : Pat_Number = ""
        End Select
    End Function
    Public Function Pat_Number_Velvet_2022() As String
        ' Builds its key the same way as Pat_Number_Velvet, from the Pat_Number_2022 parts.
        Pat_Number_Velvet_2022 = UCase(Pat_Number_2022(2) & Pat_Number_2022(0) & Pat_Number_2022(1))
    End Function
    Public Function Pat_Number_2022(ByVal Index As Integer) As String
        Select Case Index
            Case 0 : Pat_Number_2022 = "TDK963741MAXCELLE459"
            Case 1 : Pat_Number_2022 = "SYO153741MSYOWA"
            Case 2 : Pat_Number_2022 = "64JITJCDIOAXCELAIKAI"
            Case 3 : Pat_Number_2022 = "7090"
            Case Else : Pat_Number_2022 = ""
        End Select
    End Function
    Public Function Pat_Number_Velvet_2020() As String
        ' Builds its key the same way, from the Pat_Number_2020 parts.
        Pat_Number_Velvet_2020 = UCase(Pat_Number_2020(2) & Pat_Number_2020(0) & Pat_Number_2020(1))
    End Function
    Public Function Pat_Number_2020(ByVal Index As Integer) As String
        Select Case Index
            Case 0 : Pat_Number_2020 = "EN1763MONGO08POK25AS"
            Case 1 : Pat_Number_2020 = "AMANOJACK2JCDIO3806T"
            Case 2 : Pat_Number_2020 = "0120327TATOK54NTOW4"
            Case 3 : Pat_Number_2020 = "5913"
            Case Else : Pat_Number_2020 = ""
        End Select
    End Function
    Public Function Pat_Number_Velvet_2021() As String
        ' Builds its key the same way, from the Pat_Number_2021 parts.
        Pat_Number_Velvet_2021 = UCase(Pat_Number_2021(2) & Pat_Number_2021(0) & Pat_Number_2021(1))
    End Function
    Public Function Pat_Number_2021(ByVal Index As Integer) As String
        Select Case Index
            Case 0 : Pat_Number_2021 = "HAYAB88TSUBKIU34HAY1ATE1AC99"
            Case 1 : Pat_Number_2021 = "TE1AC99A19NASBIKOUMA19SA06NO"
            Case 2 : Pat_Number_2021 = "11KO9YMHI8ASA9333TOBK"
            Case 3 : Pat_Number_2021 = "4801"
            Case Else : Pat_Number_2021 = ""
        End Select
    End Function

End Module
