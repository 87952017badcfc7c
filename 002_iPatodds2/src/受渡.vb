' Shared helpers: number parsing with Val, fixed-width field formatting, path helpers, message
' pumping, a duplicate-process test, and Left/Mid/Right/Len counted in Shift_JIS bytes. The Str*
' formatters trim their input, then cut it with MidB or pad it with spaces up to the width that
' LenB reports. Full-width characters therefore take two columns.
Option Compare Text
Imports System.Text
Module 受渡


    '***数値変換
    Public Function intVal(ByVal Target As String) As Integer
        ' Val reads the leading number and ignores the rest, so "12abc" gives 12 and "" gives 0.
        ' The Double is then rounded to Integer with banker's rounding, so "2.5" gives 2.
        intVal = Val(Target)
    End Function
    Public Function dblVal(ByVal Target As String) As Double
        dblVal = Val(Target)
    End Function

    '***ファイル作成用関数
    Public Function StrFont(ByVal Target As String, ByVal Unit As Integer) As String
        Dim IsTarget As String

        '文字前後スペース削除
        IsTarget = Trim(Target)
        Select Case IsTarget
            Case ""
                StrFont = Space(Unit) '長さ合わせ
            Case Else
                ' Example: "あいう" is 6 bytes. With Unit 5, MidB cuts through "う", so the decoded
                ' text is not a prefix of the input. The result becomes "あい" plus a space, still 5
                ' bytes.
                If Unit < LenB(IsTarget) Then '切る場合
                    StrFont = MidB(IsTarget, 1, Unit)
                    ' A cut through a double-byte character gives a space for its half.
                    If InStr(1, IsTarget, StrFont, CompareMethod.Binary) <> 1 Then StrFont = MidB(IsTarget, 1, Unit - 1) & " "
                Else '不足しているスペースを追加する場合
                    StrFont = IsTarget & Space(Unit - LenB(IsTarget))
                End If
        End Select
    End Function
    Public Function StrMoji(ByVal Target As String, ByVal Unit As Integer) As String
        Dim IsTarget As String

        '文字前後スペース削除
        IsTarget = Trim(Target)
        Select Case IsTarget
            Case ""
                StrMoji = Space(Unit) '長さ合わせ
            Case Else
                If Unit < LenB(IsTarget) Then '切る場合
                    StrMoji = MidB(IsTarget, 1, Unit)
                    ' Right-aligned counterpart of StrFont: both the padding and the space for a
                    ' split character go on the left.
                    If InStr(1, IsTarget, StrMoji, CompareMethod.Binary) <> 1 Then StrMoji = " " & MidB(IsTarget, 1, Unit - 1)
                Else '不足しているスペースを追加する場合
                    StrMoji = Space(Unit - LenB(IsTarget)) & IsTarget
                End If
        End Select
    End Function
    Public Function StrNumber(ByVal Target As String, ByVal Unit As Integer) As String
        Dim IsTarget As String

        '文字前後スペース削除
        IsTarget = Trim(Target)
        ' Val turns the text into a number and back. "007" becomes "7", text without a leading
        ' number becomes "0", and IsTarget is never empty after this line.
        IsTarget = Val(IsTarget)
        Select Case IsTarget
            Case ""
                StrNumber = Space(Unit) '長さ合わせ
            Case Else
                If Unit < LenB(IsTarget) Then '切る場合
                    ' A number that is too long keeps its leading bytes, so "12345" with Unit 3
                    ' gives "123".
                    StrNumber = MidB(IsTarget, 1, Unit)
                Else '不足しているスペースを追加する場合
                    StrNumber = Space(Unit - LenB(IsTarget)) & IsTarget
                End If
        End Select
    End Function
    Public Function StrKazu(ByVal Target As String, ByVal Unit As Integer) As String
        Dim IsTarget As String

        '文字前後スペース削除
        IsTarget = Trim(Target)
        IsTarget = Val(IsTarget)
        Select Case IsTarget
            Case ""
                StrKazu = Space(Unit) '長さ合わせ
            Case Else
                If Unit < LenB(IsTarget) Then '切る場合
                    StrKazu = MidB(IsTarget, 1, Unit)
                Else '不足しているスペースを追加する場合
                    ' Works like StrNumber but is left-aligned, with the padding on the right.
                    StrKazu = IsTarget & Space(Unit - LenB(IsTarget))
                End If
        End Select
    End Function
    Public Function Dec(ByVal Index As String) As String
        ' Reads Index as hexadecimal through the &H prefix and the & (Long) suffix, then formats
        ' it with at least two decimal digits: "A" gives "10" and "5" gives "05".
        Dec = Format(Val("&H" & Trim(Index) & "&"), "00")
    End Function

    'プログラムパス
    Function AppPath() As String

        ' 実行ファイルのパスを取得
        AppPath = My.Application.Info.DirectoryPath
        ' 末尾に「\」を追加
        ' 既に付いていた場合は追加しない
        If Not Strings.Right(AppPath, 1) = "\" Then
            ' The trailing backslash lets callers append a file name directly.
            AppPath = AppPath & "\"
        End If
    End Function

    Sub MakePathAux(ByVal strFolder As String)
        ' "" and "\" are ignored. CreateDirectory also creates missing parent folders and does
        ' nothing if the folder already exists.
        If strFolder = "\" Or strFolder = "" Then
            Exit Sub

        End If
        If Not Strings.Right(strFolder, 1) = "\" Then
            IO.Directory.CreateDirectory(strFolder & "\")
        Else
            IO.Directory.CreateDirectory(strFolder)
        End If
    End Sub
    '***一時停止
    Public Sub DoEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Public Sub Wait_Sleep(ByVal Wait As Short)

        Application.DoEvents()
        ' Pumps messages before and after the pause. Wait is in milliseconds and, as a Short, is
        ' at most 32767.
        System.Threading.Thread.Sleep(Wait)
        Application.DoEvents()
    End Sub
    '***二重起動対策
    Public Function AppPrevInstance() As Boolean

        ' The count includes this process, so a count above one means another process with the
        ' same name is running.
        If Diagnostics.Process.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName).Length > 1 Then
            'すでに起動していると判断する
            Return True
        Else
            'まだ起動していないと判断する
            Return False
        End If
    End Function

    Function PrevInstance_MSDN() As Boolean
        'MSDN　サンプル例
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            Return True
        End If
    End Function
    '左から○桁分取得[ 文字列 , 止める位置 ]
    Public Function vbLeft(ByVal Yomi As String, ByVal Length As Integer) As String


        Return Strings.Left(Yomi, Length)

    End Function
    '右から○桁分取得[ 文字列 , 止める位置 ]
    Public Function vbRight(ByVal Yomi As String, ByVal Length As Integer) As String

        Return Strings.Right(Yomi, Length)

    End Function

    ''***全角対応
    '指定された位置から指定されたバイト数の文字列を返します
    ' Mid(文字列, 開始位置, バイト数)
    Public Function MidB(ByVal stTarget As String, ByVal iStart As Integer, ByVal iByteSize As Integer) As String

        ' An empty string also equals Nothing here, so empty input returns "".
        If stTarget = Nothing Or iStart <= 0 Then Return ""

        '文字列をバイト配列に変換
        Dim originalByte As Byte()
        Dim encoding As Encoding = Encoding.GetEncoding("Shift_JIS")
        originalByte = encoding.GetBytes(stTarget)

        ' All or nothing: if the range runs past the end, the result is "" rather than a shorter
        ' string, e.g. MidB("ABC", 2, 5) gives "". A range that ends inside a double-byte
        ' character decodes to something other than that character.
        If originalByte.Length >= iStart + iByteSize - 1 Then
            Return encoding.GetString(originalByte, iStart - 1, iByteSize)
        Else
            Return ""
        End If
    End Function

    ''***全角対応
    '指定バイト数の文字列を左端から返します
    ' Left(文字列, バイト数)
    Public Function LeftB(ByVal stTarget As String, ByVal iByteSize As Integer) As String

        '文字列をバイト配列に変換
        Dim originalByte As Byte()
        Dim encoding As Encoding = Encoding.GetEncoding("Shift_JIS")
        originalByte = encoding.GetBytes(stTarget)

        '抽出結果を返す
        Return encoding.GetString(originalByte, 0, iByteSize)
    End Function

    ''***全角対応
    '指定バイト数の文字列を右端から返します
    ' Right(文字列, バイト数)
    Public Function RightB(ByVal stTarget As String, ByVal iByteSize As Integer) As String

        '文字列をバイト配列に変換
        Dim originalByte As Byte()
        Dim encoding As Encoding = Encoding.GetEncoding("Shift_JIS")
        originalByte = encoding.GetBytes(stTarget)

        '抽出結果を返す
        Return encoding.GetString(originalByte, originalByte.Length - iByteSize, iByteSize)
    End Function

    ''***全角対応
    '文字列のバイト数を返します
    Public Function LenB(ByVal stTarget As String) As Integer

        If Len(stTarget) = 0 Then Return 0

        ' Half-width characters count as one byte and full-width characters as two.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function
End Module
