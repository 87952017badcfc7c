' Sorts DataGridView rows through DataGridView.Sort(IComparer). Each comparer casts both arguments
' to DataGridViewRow and turns the requested SortOrder into a sign that multiplies its result.
Option Compare Text

''' <summary>
''' Compares from the first cell onward, and the first unequal pair decides, e.g. rows (1, "b") and
''' (1, "a") tie on cell 0 and are ordered by cell 1.
''' </summary>
Public Class CustomComparer
    Implements IComparer
    Private sOrder As Integer
    Private comparer As Collections.Comparer


    Public Sub New(
      ByVal order As SortOrder)

        sOrder = CType(IIf(order = SortOrder.Descending, -1, 1), _
         Integer)

        ' Collections.Comparer compares through IComparable, using culture-aware string
        ' comparison; mixed value types within one column make it throw.
        comparer = New Collections.Comparer( _
         Globalization.CultureInfo.CurrentCulture)

    End Sub

    Public Function Compare( _
      ByVal x As Object, _
      ByVal y As Object) As Integer _
      Implements IComparer.Compare

        Dim returnValue As Integer = 0

        Dim row1 As DataGridViewRow = CType(x, DataGridViewRow)
        Dim row2 As DataGridViewRow = CType(y, DataGridViewRow)

        ' The bound comes from row1 alone, so row2 needs at least as many cells.
        For n As Integer = 0 To row1.Cells.Count - 1
            returnValue = comparer.Compare(row1.Cells(n).Value, row2.Cells(n).Value)

            If returnValue <> 0 Then
                Exit For
            End If
        Next

        Return returnValue * sOrder

    End Function
End Class

''' <summary>
''' Orders by the text of cell 1, then cell 0 on a tie; both cells need non-Nothing values, since
''' ToString is called on them.
''' </summary>
Public Class DataGridViewItemComparer
    Implements IComparer
    Private sortOrderModifier As Integer = 1

    Public Sub New(ByVal sortOrder As System.Windows.Forms.SortOrder)
        ' SortOrder.None keeps the default of 1 and sorts ascending.
        If sortOrder = Windows.Forms.SortOrder.Descending Then
            sortOrderModifier = -1
        ElseIf sortOrder = Windows.Forms.SortOrder.Ascending Then
            sortOrderModifier = 1
        End If
    End Sub

    Public Function Compare(ByVal x As Object, _
                            ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim compareResult As Integer
        Dim xDataGridViewRow As DataGridViewRow = CType(x, DataGridViewRow)
        Dim yDataGridViewRow As DataGridViewRow = CType(y, DataGridViewRow)

        ' String.Compare is culture- and case-sensitive and is not affected by Option Compare
        ' Text; numbers compare as text, so "10" sorts before "9".
        compareResult = String.Compare(xDataGridViewRow.Cells(1).Value.ToString(), _
                                       yDataGridViewRow.Cells(1).Value.ToString())

        If compareResult = 0 Then
            compareResult = String.Compare(xDataGridViewRow.Cells(0).Value.ToString(), _
                                           yDataGridViewRow.Cells(0).Value.ToString())
        End If

        Return compareResult * sortOrderModifier
    End Function
End Class
