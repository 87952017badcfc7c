''' <summary>
''' Sorts 1-based tables in place by selection sort: for each position from 1 to Sum it scans the
''' rest of the range for the smallest (Min variants) or largest (Max variants) key and swaps it
''' into that position, so index 0 is never read or written. Arrays are passed ByVal, but an array
''' is a reference, so the caller sees the reordered elements. The one-dimensional variants sort
''' plain values, the row-first variants index Srt(row, field), and the Preserve variants index
''' Srt(field, row). The String variants share the instance fields Min, Max and Dat as scratch
''' values, while the Double and Integer variants use their own locals.
''' </summary>
Public Class Sort

    Dim i, j, k As Integer
    ''' <summary>
    ''' Dat, Min and Max are shared by every String method, so their values only last for the
    ''' current pass. The Double and Integer methods declare their own Min, Max and temporaries,
    ''' which hide these fields.
    ''' </summary>
    Dim Dat, Min, Max As String

    Private Sub Sort_Clear()

    End Sub

    ''' <summary>
    ''' Sorts Srt(1) to Srt(Sum) ascending. For example, with "c","a","b" the pass at k=1 finds "a"
    ''' at j=2 and gives a,c,b, and the pass at k=2 finds "b" at j=3 and gives a,b,c. If Sum is 0 or
    ''' less, the array is left unchanged.
    ''' </summary>
    Public Sub Sort_Min_Text(ByVal Srt() As String, ByVal Sum As Integer)
        Dim i, j, k As Integer
        For k = 1 To Sum
            Min = Srt(k)
            j = k
            For i = k + 1 To Sum
                ' The strict comparison keeps the first of several equal minimums. String ordering
                ' follows the file's Option Compare setting.
                If Srt(i) < Min Then
                    Min = Srt(i)
                    j = i
                End If
            Next i
            ' The swap also runs when j equals k, which leaves the element in place.
            Dat = Srt(k)
            Srt(k) = Srt(j)
            Srt(j) = Dat
        Next k
    End Sub

    ''' <summary>
    ''' Mirror of Sort_Min_Text that sorts descending by keeping the largest remaining value.
    ''' </summary>
    Public Sub Sort_Max_Text(ByVal Srt() As String, ByVal Sum As Integer)
        Dim i, j, k As Integer
        For k = 1 To Sum
            Max = Srt(k)
            j = k
            For i = k + 1 To Sum
                If Srt(i) > Max Then
                    Max = Srt(i)
                    j = i
                End If
            Next i
            Dat = Srt(k)
            Srt(k) = Srt(j)
            Srt(j) = Dat
        Next k
    End Sub


    ''' <summary>
    ''' Field-first layout Srt(field, row): the key is Srt(SortNo, k), and a row is the column k.
    ''' Fields 1 to Sortkz of columns k and j are exchanged, and fields above Sortkz stay with the
    ''' position rather than the row.
    ''' </summary>
    Public Sub Sort_Min_Preserve_Text(ByVal Srt(,) As String, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        Dim i, j, k As Integer
        For k = 1 To Sum
            Min = Srt(SortNo, k) : j = k
            For i = k + 1 To Sum
                If Srt(SortNo, i) < Min Then Min = Srt(SortNo, i) : j = i
            Next i
            For i = 1 To Sortkz
                Dat = Srt(i, k)
                Srt(i, k) = Srt(i, j)
                Srt(i, j) = Dat
            Next i
        Next k
    End Sub

    Public Sub Sort_Max_Preserve_Text(ByVal Srt(,) As String, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        Dim i, j, k As Integer
        For k = 1 To Sum
            Max = Srt(SortNo, k) : j = k
            For i = k + 1 To Sum
                If Srt(SortNo, i) > Max Then Max = Srt(SortNo, i) : j = i
            Next i
            For i = 1 To Sortkz
                Dat = Srt(i, k)
                Srt(i, k) = Srt(i, j)
                Srt(i, j) = Dat
            Next i
        Next k
    End Sub

    ''' <summary>
    ''' Row-first table, Srt(row, field), sorted by field SortNo, whose numbers compare by value.
    ''' Fields 1 to Sortkz are swapped between rows.
    ''' </summary>
    Public Sub Sort_Min(ByVal Srt(,) As String, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        Dim i, j, k As Integer
        For k = 1 To Sum
            DoEvents() : Min = Srt(k, SortNo) : j = k
            For i = k + 1 To Sum
                DoEvents()
                ' Val turns each text into a number before comparing, so "9" sorts before "10".
                ' Text with no leading number, such as "abc", counts as 0.
                If Val(Srt(i, SortNo)) < Val(Min) Then Min = Srt(i, SortNo) : j = i
            Next i
            For i = 1 To Sortkz
                Dat = Srt(k, i)
                Srt(k, i) = Srt(j, i)
                Srt(j, i) = Dat
            Next i
        Next k
    End Sub

    Public Sub Sort_Max(ByVal Srt(,) As String, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        Dim i, j, k As Integer
        For k = 1 To Sum
            DoEvents() : Max = Srt(k, SortNo) : j = k
            For i = k + 1 To Sum
                DoEvents()
                ' Keys are compared as text, not through Val. For example, "10","9","100" ends up
                ' as "9","100","10".
                If Srt(i, SortNo) > Max Then Max = Srt(i, SortNo) : j = i
            Next i
            For i = 1 To Sortkz
                Dat = Srt(k, i)
                Srt(k, i) = Srt(j, i)
                Srt(j, i) = Dat
            Next i
        Next k
    End Sub

    ''' <summary>
    ''' Same row-first layout as Sort_Min but with Double keys compared by value. Here j is the
    ''' position being filled and k marks the smallest row, the reverse of the roles in the String
    ''' methods.
    ''' </summary>
    Public Sub Sort_Min_Double(ByVal Srt(,) As Double, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        Dim i, j, k As Integer
        Dim dZ, Min As Double
        For j = 1 To Sum
            DoEvents() : Min = Srt(j, SortNo) : k = j
            For i = j + 1 To Sum
                DoEvents()
                If Srt(i, SortNo) < Min Then Min = Srt(i, SortNo) : k = i
            Next i
            For i = 1 To Sortkz
                dZ = Srt(j, i)
                Srt(j, i) = Srt(k, i)
                Srt(k, i) = dZ
            Next i
        Next j
    End Sub

    Public Sub Sort_Max_Double(ByVal Srt(,) As Double, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        Dim i, j, k As Integer
        Dim dZ, Max As Double
        For j = 1 To Sum
            DoEvents() : Max = Srt(j, SortNo) : k = j
            For i = j + 1 To Sum
                DoEvents()
                If Srt(i, SortNo) > Max Then Max = Srt(i, SortNo) : k = i
            Next i
            For i = 1 To Sortkz
                dZ = Srt(j, i)
                Srt(j, i) = Srt(k, i)
                Srt(k, i) = dZ
            Next i
        Next j
    End Sub

    ''' <summary>
    ''' Same as Sort_Min_Double but with Integer elements, so keys compare as whole numbers.
    ''' </summary>
    Public Sub Sort_Min_Integer(ByVal Srt(,) As Integer, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        Dim i, j, k As Integer
        Dim iz, Min As Integer
        For j = 1 To Sum
            DoEvents() : Min = Srt(j, SortNo) : k = j
            For i = j + 1 To Sum
                DoEvents()
                If Srt(i, SortNo) < Min Then Min = Srt(i, SortNo) : k = i
            Next i
            For i = 1 To Sortkz
                iz = Srt(j, i)
                Srt(j, i) = Srt(k, i)
                Srt(k, i) = iz
            Next i
        Next j
    End Sub

    Public Sub Sort_Max_Integer(ByVal Srt(,) As Integer, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        Dim i, j, k As Integer
        Dim iz, Max As Integer
        For j = 1 To Sum
            DoEvents() : Max = Srt(j, SortNo) : k = j
            For i = j + 1 To Sum
                DoEvents()
                If Srt(i, SortNo) > Max Then Max = Srt(i, SortNo) : k = i
            Next i
            For i = 1 To Sortkz
                iz = Srt(j, i)
                Srt(j, i) = Srt(k, i)
                Srt(k, i) = iz
            Next i
        Next j
    End Sub

    Public Sub Sort_Min_Lng(ByVal Srt(,) As String, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        Dim i, j, k As Integer
        For k = 1 To Sum
            DoEvents() : Min = Srt(k, SortNo) : j = k
            For i = k + 1 To Sum
                DoEvents()
                ' Keys are compared as strings, so "100" comes before "99" in ascending order.
                If Srt(i, SortNo) < Min Then Min = Srt(i, SortNo) : j = i
            Next i
            For i = 1 To Sortkz
                Dat = Srt(k, i)
                Srt(k, i) = Srt(j, i)
                Srt(j, i) = Dat
            Next i
        Next k
    End Sub

    Public Sub Sort_Max_Lng(ByVal Srt(,) As String, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        Dim i, j, k As Integer
        For k = 1 To Sum
            DoEvents() : Max = Srt(k, SortNo) : j = k
            For i = k + 1 To Sum
                DoEvents()
                If Srt(i, SortNo) > Max Then Max = Srt(i, SortNo) : j = i
            Next i
            For i = 1 To Sortkz
                Dat = Srt(k, i)
                Srt(k, i) = Srt(j, i)
                Srt(j, i) = Dat
            Next i
        Next k
    End Sub

    ''' <summary>
    ''' Same ascending sort as Sort_Min_Text on a one-dimensional array, with DoEvents called in
    ''' each outer and inner step.
    ''' </summary>
    Public Sub Sort_Min_S(ByVal Srt() As String, ByVal Sum As Integer)
        Dim i, j, k As Integer
        For k = 1 To Sum
            DoEvents() : Min = Srt(k) : j = k
            For i = k + 1 To Sum
                DoEvents()
                If Srt(i) < Min Then Min = Srt(i) : j = i
            Next i
            Dat = Srt(k)
            Srt(k) = Srt(j)
            Srt(j) = Dat
        Next k
    End Sub

    Public Sub Sort_Max_S(ByVal Srt() As String, ByVal Sum As Integer)
        Dim i, j, k As Integer
        For k = 1 To Sum
            DoEvents() : Max = Srt(k) : j = k
            For i = k + 1 To Sum
                DoEvents()
                If Srt(i) > Max Then Max = Srt(i) : j = i
            Next i
            Dat = Srt(k)
            Srt(k) = Srt(j)
            Srt(j) = Dat
        Next k
    End Sub

    ''' <summary>
    ''' Same field-first layout as Sort_Min_Preserve_Text, with DoEvents also called in the loop
    ''' that swaps fields.
    ''' </summary>
    Public Sub Sort_Min_Preserve(ByVal Srt(,) As String, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        Dim i, j, k As Integer
        For k = 1 To Sum
            DoEvents() : Min = Srt(SortNo, k) : j = k
            For i = k + 1 To Sum
                DoEvents()
                If Srt(SortNo, i) < Min Then Min = Srt(SortNo, i) : j = i
            Next i
            For i = 1 To Sortkz
                DoEvents() : Dat = Srt(i, k)
                Srt(i, k) = Srt(i, j)
                Srt(i, j) = Dat
            Next i
        Next k
    End Sub

    ''' <summary>
    ''' Descending counterpart of Sort_Min_Preserve: the largest remaining key in row SortNo moves
    ''' to column k.
    ''' </summary>
    Public Sub Sort_Max_Preserve(ByVal Srt(,) As String, ByVal Sum As Integer, ByVal SortNo As Integer, ByVal Sortkz As Integer)
        Dim i, j, k As Integer
        For k = 1 To Sum
            DoEvents() : Max = Srt(SortNo, k) : j = k
            For i = k + 1 To Sum
                DoEvents()
                If Srt(SortNo, i) > Max Then Max = Srt(SortNo, i) : j = i
            Next i
            For i = 1 To Sortkz
                DoEvents() : Dat = Srt(i, k)
                Srt(i, k) = Srt(i, j)
                Srt(i, j) = Dat
            Next i
        Next k
    End Sub

End Class
