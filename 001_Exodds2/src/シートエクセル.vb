' Drives Excel through module-level state. GetExcel attaches to a running instance or starts one,
' activates, opens or creates the named workbook in a minimized window, and pads it to a requested
' sheet count. The Border routines then format whatever range the caller has stored in SelectCell.
' Err_Check and Excel_Nothing release the shared COM references, so they come after the formatting
' calls. Excel_Extension reads xlApp, so xlApp must be assigned before it is called.
Imports Microsoft.Office.Interop

Module シートエクセル

    Public xlApp As Excel.Application

    ''' <summary>
    ''' Holds the bare book name when an already-open book is searched for, but the full path when
    ''' the book is opened or created.
    ''' </summary>
    Dim xlsFile As String = ""
    Public xlSheet As Excel.Worksheet
    Public SelectCell As Excel.Range

    ''' <summary>
    ''' Sheet_Add uses i and Sum as loop counter and shortfall.
    ''' </summary>
    Dim i, j, k, t, Sum As Integer

    Public Sub Excel_Start()
        ' The new instance is held only in a local, so later calls reach it through GetObject
        ' rather than through xlApp.
        If System.Diagnostics.Process.GetProcessesByName("Excel").Length = 0 Then
            Dim xlStartApp As Excel.Application
            xlStartApp = New Excel.Application
            xlStartApp.ScreenUpdating = True
        End If
    End Sub

    Public Sub GetExcel(ByVal subPath As String, ByVal xlsBook As String, ByVal Count As Integer)
        Dim BookOpen As Boolean

        Dim xlBook As Excel.Workbook

        If System.Diagnostics.Process.GetProcessesByName("Excel").Length = 0 Then
            xlApp = New Excel.Application
        Else
            xlApp = GetObject(, "Excel.Application")
            ' Open workbooks are matched by Name, which carries no folder, so a book of the same
            ' name from another folder also counts as open.
            xlsFile = xlsBook & Excel_Extension()

            For Each xlBook In xlApp.Workbooks
                If xlBook.Name = xlsFile Then
                    BookOpen = True
                    xlBook.Activate()
                    Exit For
                End If
            Next
        End If

        With xlApp
            .Visible = True
            If .Application.WindowState <> Excel.XlWindowState.xlMinimized Then
                .Application.WindowState = Excel.XlWindowState.xlMinimized
            End If
        End With

        If BookOpen = False Then
            System.IO.Directory.CreateDirectory(subPath)
            ' subPath is joined directly to the name, so it must already end with a path
            ' separator.
            xlsFile = subPath & xlsBook & Excel_Extension()
            If System.IO.File.Exists(xlsFile) = False Then
                xlApp.Workbooks.Add()
                xlApp.ActiveWorkbook.SaveAs(xlsFile)

            Else
                xlApp.Workbooks.Open(xlsFile)
            End If
        End If

        Sheet_Add(Count)
    End Sub

    Private Sub Sheet_Add(ByVal Count As Integer)

        If Count <= 0 Then Exit Sub
        With xlApp.ActiveWorkbook

            ' Example: Count 3 on a one-sheet book gives Sum 2, so two sheets are added and all
            ' three are renamed 1R, 2R, 3R. If the book already has Count or more sheets, nothing
            ' is added or renamed.
            Sum = Count - .Worksheets.Count

            If Sum > 0 Then
                For i = 1 To Sum
                    xlSheet = .Worksheets.Add
                    ' Worksheets.Add inserts before the active sheet, so each new sheet is moved
                    ' to the end.
                    xlSheet.Move(After:=.Worksheets(.Worksheets.Count))
                Next i
                For i = 1 To Count
                    xlSheet = .Worksheets(i)
                    xlSheet.Name = i & "R"
                Next i
            End If
            '払戻情報のシート名を変更
            If Count = 13 Then
                ' With Count 13, any sheets just added make this overwrite the name 13R.
                xlSheet = .Worksheets(13)
                xlSheet.Name = "払戻"
            End If

        End With

    End Sub

    Public Sub Err_Check()

        If System.Diagnostics.Process.GetProcessesByName("Excel").Length = 0 Then Exit Sub

        xlApp = GetObject(, "Excel.Application")

        With xlApp
            .ScreenUpdating = True
            .Application.Visible = True

            ' Only a minimized window is changed; normal and maximized states are left as they
            ' are.
            Select Case .Application.WindowState
                Case Excel.XlWindowState.xlNormal
                Case Excel.XlWindowState.xlMaximized
                Case Excel.XlWindowState.xlMinimized
                    .Application.WindowState = Excel.XlWindowState.xlNormal
            End Select
        End With
        '順序**********************Xln4や書式の解放を入れるとエラーがでる
        System.Runtime.InteropServices.Marshal.ReleaseComObject(SelectCell)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(xlSheet)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(xlApp)

        On Error Resume Next

        xlApp = Nothing
        SelectCell = Nothing

        System.GC.Collect()

        On Error GoTo 0
    End Sub

    Public Sub Excel_Nothing()

        ' Covers the release calls below, so a failed release does not stop the cleanup.
        On Error Resume Next

        If System.Diagnostics.Process.GetProcessesByName("Excel").Length <> 0 Then

            System.Runtime.InteropServices.Marshal.ReleaseComObject(xlSheet)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(xlApp)

            xlApp = Nothing
            SelectCell = Nothing

            System.GC.Collect()
        End If

        On Error GoTo 0
    End Sub

    Public Sub Excel_Save(ByVal xlsBook As String)
        Dim xlAppTemp As Excel.Application

        If System.Diagnostics.Process.GetProcessesByName("Excel").Length <> 0 Then
            ' Works on the running instance found by GetObject, independent of xlApp. If no open
            ' book matches the name, nothing is saved.
            xlAppTemp = GetObject(, "Excel.Application")

            ' This uses the same version rule as Excel_Extension, so the name matches the one given
            ' to the book in GetExcel.
            If xlAppTemp.Application.Version > 11 Then
                xlsFile = xlsBook & ".xlsx"
            Else
                xlsFile = xlsBook & ".xls"
            End If

            For Each xlBook As Excel.Workbook In xlAppTemp.Workbooks
                If xlBook.Name = xlsFile Then
                    xlBook.Save()
                    Exit For
                End If
            Next
            System.Runtime.InteropServices.Marshal.ReleaseComObject(xlAppTemp)
        End If
    End Sub

    Public Function Excel_Extension() As String
        If xlApp.Application.Version > 11 Then
            Return ".xlsx"
        Else
            Return ".xls"
        End If
    End Function

    Public Function Excel_Start_Check() As Boolean
        Dim Check_Time As Date

        Excel_Start_Check = False

        ' TimeSpan.Parse reads "00:01" as hours:minutes, so the deadline is one minute ahead.
        Check_Time = Date.Now + TimeSpan.Parse("00:01")

        Do While Now() < Check_Time
            Wait_Sleep(3000)

            ' The process check falls between the two waits of each pass. The function returns
            ' False if the deadline passes with no Excel process found.
            If System.Diagnostics.Process.GetProcessesByName("Excel").Length <> 0 Then
                Excel_Start_Check = True
                GoTo Michi
            End If

            Wait_Sleep(1000)

        Loop
Michi:

    End Function

    Public Function Wakjun_Color(ByVal Wakjun As Integer) As Integer

        ' Numbers 1 to 8 map to the same codes as Sheet_Color; any other number gives 1.
        Wakjun_Color = 1

        Select Case Wakjun
            Case 1
                Wakjun_Color = 2 '赤
            Case 2
                Wakjun_Color = 1 '青
            Case 3
                Wakjun_Color = 3 '黄
            Case 4
                Wakjun_Color = 5 '水
            Case 5
                Wakjun_Color = 6 '紫
            Case 6
                Wakjun_Color = 4 '緑
            Case 7
                Wakjun_Color = 45 '橙
            Case 8
                Wakjun_Color = 38 '黒
            Case Else
                Wakjun_Color = 1

        End Select
    End Function

    Public Function Wak_Line(ByVal Tosu As Integer) As String

        ' Returned for any Tosu below 9 or above 18. For 9 to 18, the digits always add up to
        ' Tosu. Example: 12 gives "11112222", four 1s plus four 2s.
        Wak_Line = "11111111"

        Select Case Tosu
            Case 9

                Return "11111112"

            Case 10

                Return "11111122"

            Case 11

                Return "11111222"

            Case 12

                Return "11112222"

            Case 13

                Return "11122222"

            Case 14

                Return "11222222"

            Case 15

                Return "12222222"

            Case 16

                Return "22222222"

            Case 17

                ' Past 16, every position is already 2, so the trailing digits become 3.
                Return "22222223"

            Case 18

                Return "22222233"

        End Select
    End Function

    Public Function Sheet_Color(ByVal WakNo As Integer) As Integer

        Sheet_Color = 1

        Select Case WakNo
            Case 1
                Return 2     '赤
            Case 2
                Return 1     '青
            Case 3
                Return 3     '黄
            Case 4
                Return 5     '水
            Case 5
                Return 6     '紫
            Case 6
                Return 4     '緑
            Case 7
                Return 45    '橙
            Case 8
                Return 38    '黒
            Case Else
                Return 1

        End Select
    End Function

    Public Function Sheet_Font(ByVal WakNo As Integer) As Integer

        ' Only numbers 2 and 4 get font code 2.
        Select Case WakNo
            Case 2
                Return 2
            Case 4
                Return 2
            Case Else
                Return 1

        End Select
    End Function

    Public Sub BorderIn(ByVal Cell_Line As Integer)

        ' SelectCell must be set to the target range by the caller first.
        With SelectCell
            ' Inner vertical lines are always drawn. Cell_Line 0 adds the top and bottom edges,
            ' and 2 or more adds inner horizontals. A value of 1 or below zero draws the vertical
            ' lines only.
            .Borders(Excel.XlBordersIndex.xlInsideVertical).Weight = Excel.XlBorderWeight.xlHairline
            If Cell_Line = 0 Then
                .Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlHairline
                .Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlHairline
            End If
            If Cell_Line >= 2 Then
                .Borders(Excel.XlBordersIndex.xlInsideHorizontal).Weight = Excel.XlBorderWeight.xlHairline
            End If
        End With
    End Sub

    Public Sub BorderLight(ByVal dummy As Integer)

        With SelectCell
            ' Draws a hairline box on all four outer edges, with no inner lines.
            .Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlHairline
            .Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = Excel.XlBorderWeight.xlHairline
            .Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlHairline
            .Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlHairline
        End With
    End Sub

    Public Sub BorderOut(ByVal dummy As Integer)

        With SelectCell
            ' Same four edges as BorderLight, but in the heavier thin weight.
            .Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = Excel.XlBorderWeight.xlThin
            .Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlThin
            .Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin
            .Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlThin
        End With
    End Sub

End Module
