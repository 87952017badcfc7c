''' <summary>
''' Selection sorts on 1-based arrays. Index 0 is never read or moved, and Sum is the last index
''' sorted. Arrays are reference types, so the caller's array is reordered in place even though it
''' is passed ByVal. A Sum of 0 or less leaves the array unchanged.
''' </summary>
Public Class Sort
    ''' <summary>
    ''' Only methods that declare no counters of their own use these class-level counters. The other
    ''' methods use locals with the same names.
    ''' </summary>
    Dim i As Integer
    Dim j As Integer
    Dim k As Integer
    ''' <summary>
    ''' Scratch values shared by every method. Each method sets them before reading them, so nothing
    ''' carries over between calls.
    ''' </summary>
    Dim Dat As String
    Dim Min As String
    Dim Max As String

    Private Sub Sort_Clear()

    End Sub
    '------------------------------------------
    Public Sub Sort_Min_Text(ByVal Srt() As String, ByVal Sum As Integer)
        Dim i, j, k As Integer

        ' A Sum past the array's upper bound throws IndexOutOfRangeException during the first
        ' pass's scan, before any swap, so the array is left as it was.
        For i = 1 To Sum
            ' Each pass i scans positions i+1 to Sum for the smallest text and swaps it into
            ' position i, so after pass i positions 1 to i hold the i smallest values in order.
            ' Example: with b, c, a in positions 1 to 3, pass 1 swaps a and b giving a, c, b; pass
            ' 2 swaps c and b giving a, b, c; pass 3 swaps position 3 with itself.
            Min = Srt(i)
            ' k starts at i, so when no later value is smaller the swap below exchanges position i
            ' with itself and changes nothing.
            k = i
            For j = i + 1 To Sum
                ' String "<" compares text character by character, so numbers held as text sort as
                ' text: "10" comes before "9".
                If Srt(j) < Min Then

                    ' Strict < keeps the earliest of equal values as the candidate.
                    Min = Srt(j)
                    k = j

                End If
            Next j

            ' The swap can carry the displaced value past its equals, so the order of equal values
            ' is not kept: keys 2a, 2b, 1 end as 1, 2b, 2a.
            Dat = Srt(i)
            Srt(i) = Srt(k)
            Srt(k) = Dat

        Next i
    End Sub
    '----------------------------------------------------------------------
    Public Sub Sort_Max_Text(ByVal Srt() As String, ByVal Sum As Integer)
        Dim i, j, k As Integer

        For i = 1 To Sum
            ' These are the same passes as Sort_Min_Text with > in place of <, giving descending
            ' text order, so "9" is placed ahead of "10".
            Max = Srt(i)
            k = i
            For j = i + 1 To Sum
                ' VB string comparison treats a Nothing element as an empty string, so it sorts to
                ' the end here and to the front in the ascending methods.
                If Srt(j) > Max Then

                    Max = Srt(j)
                    k = j

                End If
            Next j

            Dat = Srt(i)
            Srt(i) = Srt(k)
            Srt(k) = Dat

        Next i
    End Sub
    '--------------------------------------------------------------------------
    Public Sub Sort_Min_Preserve_Text(ByVal Srt(,) As String, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        'ソートされたレースNmberデーターも一緒に移動させる
        '------------------------------------------------
        Dim i, j, k As Integer

        For i = 1 To Sum
            ' Here each record is a column. Srt(SortNo, i) is the key of record i and rows 1 to
            ' Sortkz hold its fields, so the first dimension must reach SortNo and Sortkz and the
            ' second must reach Sum.
            Min = Srt(SortNo, i)
            k = i
            For j = i + 1 To Sum
                If Srt(SortNo, j) < Min Then

                    Min = Srt(SortNo, j)
                    k = j

                End If
            Next j

            ' Rows above Sortkz are not moved and stay in their old columns.
            For j = 1 To Sortkz

                ' Row 0 is never swapped. The key row moves with its record only when SortNo lies
                ' between 1 and Sortkz.
                Dat = Srt(j, i)
                Srt(j, i) = Srt(j, k)
                Srt(j, k) = Dat
            Next j

        Next i
    End Sub
    '----------------------------------------------------------------------
    Public Sub Sort_Max_Preserve_Text(ByVal Srt(,) As String, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        'ソートされたレースNmberデーターも一緒に移動させる
        '--------------------------------------------------
        Dim i, j, k As Integer

        For i = 1 To Sum
            ' This is the descending counterpart of Sort_Min_Preserve_Text on the same
            ' column-per-record layout, with text comparison.
            Max = Srt(SortNo, i)
            k = i
            For j = i + 1 To Sum
                If Srt(SortNo, j) > Max Then

                    Max = Srt(SortNo, j)
                    k = j

                End If
            Next j

            For j = 1 To Sortkz

                Dat = Srt(j, i)

                Srt(j, i) = Srt(j, k)
                Srt(j, k) = Dat
            Next j

        Next i
    End Sub
    '--------------------------------------------------------------------------
    '------------------------------------------------------------------------
    Public Sub Sort_Min(ByVal Srt(,) As String, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        'ソートされたレースNmberデーターも一緒に移動させる
        '------------------------------------------------
        Dim i, j, k As Integer

        For i = 1 To Sum
            受渡.DoEvents()
            ' Here each record is a row, the transpose of the Preserve methods. Srt(i, SortNo) is
            ' the key of record i, and whole rows are exchanged across columns 1 to Sortkz.
            Min = Srt(i, SortNo)
            k = i
            ' 受渡.DoEvents runs on every comparison, about Sum*Sum/2 times. For Sum = 1000 that is
            ' roughly 500,000 calls.
            For j = i + 1 To Sum
                受渡.DoEvents()
                ' Val turns both sides into Double on every comparison. It reads leading digits
                ' and stops at the first character it cannot use, so "9" sorts before "10",
                ' "12abc" counts as 12, and text such as "abc" counts as 0 and ties with "0".
                If Val(Srt(j, SortNo)) < Val(Min) Then

                    ' Min keeps the original text, not the Val result, so it is converted again at
                    ' each later comparison.
                    Min = Srt(j, SortNo)
                    k = j

                End If
            Next j

            ' A Sortkz past the last column throws during the first swap after the lower columns
            ' have been exchanged, leaving that record pair partly swapped when k differs from i.
            For j = 1 To Sortkz

                Dat = Srt(i, j)
                Srt(i, j) = Srt(k, j)
                Srt(k, j) = Dat
            Next j

        Next i
    End Sub
    '----------------------------------------------------------------------
    Public Sub Sort_Max(ByVal Srt(,) As String, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        'ソートされたレースNmberデーターも一緒に移動させる
        '--------------------------------------------------
        Dim i, j, k As Integer

        For i = 1 To Sum
            受渡.DoEvents()
            Max = Srt(i, SortNo)
            k = i
            For j = i + 1 To Sum
                受渡.DoEvents()
                ' Unlike Sort_Min, keys here are compared as text and not through Val, so "9"
                ' ranks above "10" and "100" falls below "20" in this descending order.
                If Srt(j, SortNo) > Max Then

                    Max = Srt(j, SortNo)
                    k = j

                End If
            Next j

            For j = 1 To Sortkz

                Dat = Srt(i, j)

                Srt(i, j) = Srt(k, j)
                Srt(k, j) = Dat
            Next j

        Next i
    End Sub
    '--------------------------------------------------------------------------
    '--------------------------------------------------------------------------
    Public Sub Sort_Min_Double(ByVal Srt(,) As Double, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        'ソートされたレースNmberデーターも一緒に移動させる
        '------------------------------------------------
        Dim Min1, Dat1 As Double
        Dim i, j, k As Integer
        '--------------------

        For i = 1 To Sum
            受渡.DoEvents()
            ' These are the same row-per-record passes as Sort_Min, but the Double keys are
            ' compared directly with no conversion, and Min1 and Dat1 are locals, so the String
            ' fields are not touched.
            Min1 = Srt(i, SortNo)
            k = i
            For j = i + 1 To Sum
                受渡.DoEvents()
                ' Every comparison with NaN is false, so a NaN key never becomes the candidate. A
                ' NaN already at position i is left there.
                If Srt(j, SortNo) < Min1 Then

                    Min1 = Srt(j, SortNo)
                    k = j

                End If
            Next j

            For j = 1 To Sortkz

                Dat1 = Srt(i, j)
                Srt(i, j) = Srt(k, j)
                Srt(k, j) = Dat1
            Next j

        Next i
    End Sub
    '------------------------------------------------------------------------
    Public Sub Sort_Max_Double(ByVal Srt(,) As Double, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        'ソートされたレースNmberデーターも一緒に移動させる
        '-------------------------------------------------
        Dim Max1, Dat1 As Double
        Dim i, j, k As Integer

        For i = 1 To Sum
            受渡.DoEvents()
            ' This is the descending counterpart of Sort_Min_Double. It sorts the whole rows 1 to
            ' Sortkz by the Double key in column SortNo.
            Max1 = Srt(i, SortNo)
            k = i
            For j = i + 1 To Sum
                受渡.DoEvents()
                If Srt(j, SortNo) > Max1 Then

                    Max1 = Srt(j, SortNo)
                    k = j

                End If
            Next j

            For j = 1 To Sortkz

                Dat1 = Srt(i, j)
                Srt(i, j) = Srt(k, j)
                Srt(k, j) = Dat1
            Next j

        Next i
    End Sub
    '----------------------------------------------------------------------
    Public Sub Sort_Min_Integer(ByVal Srt(,) As Integer, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        'ソートされたレースNmberデーターも一緒に移動させる
        '------------------------------------------------
        Dim Min1, Dat1 As Integer
        Dim i, j, k As Integer
        '--------------------

        For i = 1 To Sum
            受渡.DoEvents()
            ' Integer keys are only compared and copied, never added or subtracted, so extreme
            ' values such as Integer.MinValue sort without overflow.
            Min1 = Srt(i, SortNo)
            k = i
            For j = i + 1 To Sum
                受渡.DoEvents()
                If Srt(j, SortNo) < Min1 Then

                    Min1 = Srt(j, SortNo)
                    k = j

                End If
            Next j

            For j = 1 To Sortkz

                Dat1 = Srt(i, j)
                Srt(i, j) = Srt(k, j)
                Srt(k, j) = Dat1
            Next j

        Next i
    End Sub
    '------------------------------------------------------------------------
    Public Sub Sort_Max_Integer(ByVal Srt(,) As Integer, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        'ソートされたレースNmberデーターも一緒に移動させる
        Dim Max1, Dat1 As Integer
        Dim i, j, k As Integer

        For i = 1 To Sum
            受渡.DoEvents()
            ' This is the descending counterpart of Sort_Min_Integer, with the same row-per-record
            ' layout and the same Sortkz bound on the columns swapped.
            Max1 = Srt(i, SortNo)
            k = i
            For j = i + 1 To Sum
                受渡.DoEvents()
                If Srt(j, SortNo) > Max1 Then

                    Max1 = Srt(j, SortNo)
                    k = j

                End If
            Next j

            For j = 1 To Sortkz

                Dat1 = Srt(i, j)
                Srt(i, j) = Srt(k, j)
                Srt(k, j) = Dat1
            Next j

        Next i
    End Sub
    '------------------------------------------------------------------------
    Public Sub Sort_Min_Lng(ByVal Srt(,) As String, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        'ソートされたレースNmberデーターも一緒に移動させる
        '------------------------------------------------
        Dim i, j, k As Integer

        For i = 1 To Sum
            受渡.DoEvents()
            ' Keys are compared as text, not through Val as in Sort_Min, so "100" comes before
            ' "20" and "-5" comes before "-10".
            Min = Srt(i, SortNo)
            k = i
            For j = i + 1 To Sum
                受渡.DoEvents()
                If Srt(j, SortNo) < Min Then

                    Min = Srt(j, SortNo)
                    k = j

                End If
            Next j

            For j = 1 To Sortkz

                Dat = Srt(i, j)
                Srt(i, j) = Srt(k, j)
                Srt(k, j) = Dat
            Next j

        Next i
    End Sub
    '----------------------------------------------------------------------
    Public Sub Sort_Max_Lng(ByVal Srt(,) As String, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        'ソートされたレースNmberデーターも一緒に移動させる
        For i = 1 To Sum
            受渡.DoEvents()
            ' This method declares no counters, so it loops on the class fields i, j and k.
            Max = Srt(i, SortNo)
            ' Because i, j and k are fields here, their final values stay on the instance after
            ' the call returns. Each method that uses them sets every counter before reading it.
            k = i
            For j = i + 1 To Sum
                受渡.DoEvents()
                ' Keys are compared as text, as in Sort_Max, giving descending text order over
                ' rows 1 to Sum.
                If Srt(j, SortNo) > Max Then

                    Max = Srt(j, SortNo)
                    k = j

                End If
            Next j

            For j = 1 To Sortkz

                Dat = Srt(i, j)
                Srt(i, j) = Srt(k, j)
                Srt(k, j) = Dat
            Next j

        Next i
    End Sub
    '------------------------------------------------------------------------
    Public Sub Sort_Min_S(ByVal Srt() As String, ByVal Sum As Integer)
        '------------------------------------------------
        For i = 1 To Sum
            受渡.DoEvents()
            ' This method declares no counters, so it loops on the class fields i, j and k.
            Min = Srt(i)
            ' This follows the same passes as Sort_Min_Text on a 1-D array, adding 受渡.DoEvents
            ' calls on each pass and each comparison.
            k = i
            For j = i + 1 To Sum
                受渡.DoEvents()
                If Srt(j) < Min Then

                    ' Strict < keeps the earliest of equal strings as the candidate. The later
                    ' swap can still reorder equals, as in Sort_Min_Text.
                    Min = Srt(j)
                    k = j

                End If
            Next j

            Dat = Srt(i)
            Srt(i) = Srt(k)
            Srt(k) = Dat

        Next i
    End Sub
    '----------------------------------------------------------------------
    Public Sub Sort_Max_S(ByVal Srt() As String, ByVal Sum As Integer)
        '--------------------------------------------------
        Dim i, j, k As Integer

        ' This method uses local counters, unlike Sort_Min_S.
        For i = 1 To Sum
            受渡.DoEvents()
            ' These are the descending text passes of Sort_Max_Text, with 受渡.DoEvents calls added.
            ' Position 0 is never read.
            Max = Srt(i)
            k = i
            For j = i + 1 To Sum
                受渡.DoEvents()
                If Srt(j) > Max Then

                    Max = Srt(j)
                    k = j

                End If
            Next j

            Dat = Srt(i)
            Srt(i) = Srt(k)
            Srt(k) = Dat

        Next i
    End Sub
    '--------------------------------------------------------------------------
    Public Sub Sort_Min_Preserve(ByVal Srt(,) As String, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        'ソートされたレースNmberデーターも一緒に移動させる
        '------------------------------------------------
        For i = 1 To Sum
            受渡.DoEvents()
            ' Column-wise layout as in Sort_Min_Preserve_Text, with the class fields as counters.
            Min = Srt(SortNo, i)
            ' Each pass makes 1 + (Sum - i) + Sortkz calls to 受渡.DoEvents. With Sum = 3 and Sortkz
            ' = 2, the passes make 5, 4 and 3 calls, 12 in all.
            k = i
            For j = i + 1 To Sum
                受渡.DoEvents()
                If Srt(SortNo, j) < Min Then

                    Min = Srt(SortNo, j)
                    k = j

                End If
            Next j

            ' 受渡.DoEvents also runs once per swapped field here, adding Sortkz calls to each pass.
            For j = 1 To Sortkz
                受渡.DoEvents()
                ' The swap runs even when k equals i, exchanging each field with itself and
                ' leaving the column unchanged.
                Dat = Srt(j, i)
                Srt(j, i) = Srt(j, k)
                Srt(j, k) = Dat
            Next j

        Next i
    End Sub

    '----------------------------------------------------------------------
    Public Sub Sort_Max_Preserve(ByVal Srt(,) As String, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        'ソートされたレースNmberデーターも一緒に移動させる
        '--------------------------------------------------
        For i = 1 To Sum
            受渡.DoEvents()
            ' This is the descending counterpart of Sort_Min_Preserve. It uses the
            ' column-per-record layout and the class-field counters, and calls 受渡.DoEvents once
            ' per swapped field.
            Max = Srt(SortNo, i)
            k = i
            For j = i + 1 To Sum
                受渡.DoEvents()
                If Srt(SortNo, j) > Max Then

                    Max = Srt(SortNo, j)
                    k = j

                End If
            Next j

            For j = 1 To Sortkz
                受渡.DoEvents()
                ' Only rows 1 to Sortkz are exchanged between columns i and k. Row 0 and any rows
                ' past Sortkz keep their old columns.
                Dat = Srt(j, i)
                Srt(j, i) = Srt(j, k)
                Srt(j, k) = Dat
            Next j

        Next i
    End Sub

    '------------------------------------------------------------------------
End Class
