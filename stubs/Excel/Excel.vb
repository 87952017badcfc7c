' A plain stand-in for the Excel host program, which cannot run here: only the members that
' Exodds2 calls. Each sheet keeps real cell values; formats are taken and dropped. Save writes the
' book as text: a line "[sheet name]" per sheet, then one line per used row, the row number and
' the cells from column A on, separated by tabs. Open reads that form back.

Public Enum XlHAlign
    xlHAlignCenter
    xlHAlignRight
End Enum

Public Enum XlWindowState
    xlMinimized
    xlNormal
    xlMaximized
End Enum

Public Enum XlBordersIndex
    xlInsideVertical
    xlInsideHorizontal
    xlEdgeTop
    xlEdgeBottom
    xlEdgeLeft
    xlEdgeRight
End Enum

Public Enum XlBorderWeight
    xlHairline
    xlThin
End Enum

<System.Runtime.InteropServices.ProgId("Excel.Application")>
Public Class Application
    Public Property ScreenUpdating As Boolean = True
    Public Property Visible As Boolean
    Public Property WindowState As XlWindowState = XlWindowState.xlNormal
    ''' <summary>
    ''' A fixed version string is given whatever runs the code; Excel reports its own version.
    ''' </summary>
    Public ReadOnly Property Version As String = "16.0"
    Public ReadOnly Property Workbooks As New Workbooks(Me)
    Public Property ActiveWorkbook As Workbook

    Public ReadOnly Property Application As Application
        Get
            Return Me
        End Get
    End Property
End Class

Public Class Workbooks
    Implements IEnumerable

    Private ReadOnly App As Application
    Private ReadOnly Books As New List(Of Workbook)

    Friend Sub New(App As Application)
        Me.App = App
    End Sub

    ''' <summary>A new book with three empty sheets becomes the active one.</summary>
    Public Function Add() As Workbook
        Dim Book As New Workbook(App)
        Book.Name = "Book" & (Books.Count + 1)
        For i = 1 To 3
            Book.Worksheets.Add()
        Next
        Books.Add(Book)
        Book.Activate()
        Return Book
    End Function

    Public Function Open(Filename As String) As Workbook
        Dim Book As New Workbook(App)
        Dim Sheet As Worksheet = Nothing
        Book.SetPath(Filename)
        For Each Line In IO.File.ReadAllLines(Filename)
            If Line.StartsWith("[") Then
                Sheet = Book.Worksheets.Add()
                Sheet.Name = Line.Substring(1, Line.Length - 2)
            ElseIf Line <> "" Then
                Dim f() As String = Line.Split(vbTab)
                For c = 1 To f.Length - 1
                    If f(c) <> "" Then Sheet.Cells(CInt(f(0)), c) = f(c)
                Next
            End If
        Next
        Books.Add(Book)
        Book.Activate()
        Return Book
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Books.GetEnumerator()
    End Function
End Class

Public Class Workbook
    Private ReadOnly App As Application
    Private FullName As String

    Public Property Name As String
    Public ReadOnly Property Worksheets As New Sheets

    Friend Sub New(App As Application)
        Me.App = App
    End Sub

    Public ReadOnly Property Sheets As Sheets
        Get
            Return Worksheets
        End Get
    End Property

    Friend Sub SetPath(Filename As String)
        FullName = Filename
        Name = IO.Path.GetFileName(Filename)
    End Sub

    Public Sub Activate()
        App.ActiveWorkbook = Me
    End Sub

    Public Sub SaveAs(Filename As String)
        SetPath(Filename)
        Save()
    End Sub

    Public Sub Save()
        Using w As New IO.StreamWriter(FullName, False, Text.Encoding.UTF8)
            For Each Sheet In Worksheets.List
                w.WriteLine("[" & Sheet.Name & "]")
                For Each Row In Sheet.Values.GroupBy(Function(v) v.Key \ Worksheet.RowKey)
                    Dim f(CInt(Row.Max(Function(v) v.Key Mod Worksheet.RowKey))) As String
                    f(0) = Row.Key.ToString
                    For Each v In Row
                        f(CInt(v.Key Mod Worksheet.RowKey)) = CStr(v.Value)
                    Next
                    w.WriteLine(String.Join(vbTab, f))
                Next
            Next
        End Using
    End Sub
End Class

Public Class Sheets
    Friend ReadOnly List As New List(Of Worksheet)

    ''' <summary>Sheets count from 1, in tab order.</summary>
    Default Public ReadOnly Property Item(Index As Integer) As Worksheet
        Get
            ' Only a 1-based number is taken here, while Excel's Sheets also accepts a sheet's
            ' name as the index.
            Return List(Index - 1)
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return List.Count
        End Get
    End Property

    ''' <summary>The new sheet goes last.</summary>
    Public Function Add() As Worksheet
        Dim Sheet As New Worksheet(Me)
        ' Excel's Sheets.Add with no Before or After argument puts the new sheet ahead of the
        ' active sheet, but this stub always appends it.
        List.Add(Sheet)
        Sheet.Name = "Sheet" & List.Count
        Return Sheet
    End Function
End Class

Public Class Worksheet
    ' A cell's key is row * RowKey + column, so sorted keys run row by row.
    Friend Const RowKey As Long = 100000
    Friend ReadOnly Values As New SortedDictionary(Of Long, Object)
    Private ReadOnly Book As Sheets

    Public Property Name As String

    Friend Sub New(Book As Sheets)
        Me.Book = Book
    End Sub

    Public ReadOnly Property Cells As Range
        Get
            Return New Range(Me, 1, 1, Integer.MaxValue, Integer.MaxValue)
        End Get
    End Property

    Public ReadOnly Property Columns As Range
        Get
            Return Cells
        End Get
    End Property

    ''' <summary>
    ''' An address ("A1", "A3:R3", "AB:AC", "A1,H1,A3:R3") or two corner cells; the range spans
    ''' every cell between the outermost of them.
    ''' </summary>
    Public Function Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
        Dim r As Range = If(TypeOf Cell1 Is Range, DirectCast(Cell1, Range), Nothing)
        If r Is Nothing Then
            For Each Part In CStr(Cell1).Split(","c, ":"c)
                ' Excel also accepts lower-case letters and $ signs in an address, but here such a
                ' part fails the pattern. Both groups then come back empty, so c and p stay 0 and
                ' the part spans the whole sheet.
                Dim m = Text.RegularExpressions.Regex.Match(Part.Trim, "^([A-Z]*)([0-9]*)$")
                Dim c As Integer = 0
                For Each ch In m.Groups(1).Value
                    c = c * 26 + AscW(ch) - 64
                Next
                Dim p As Integer = If(m.Groups(2).Value = "", 0, CInt(m.Groups(2).Value))
                Dim a As New Range(Me, If(p = 0, 1, p), If(c = 0, 1, c), If(p = 0, Integer.MaxValue, p), If(c = 0, Integer.MaxValue, c))
                r = If(r Is Nothing, a, r.Join(a))
            Next
        End If
        Return If(Cell2 Is Nothing, r, r.Join(Range(Cell2)))
    End Function

    ''' <summary>
    ''' This does nothing, whereas Excel makes the sheet the active one.
    ''' </summary>
    Public Sub [Select]()
    End Sub

    Public Sub Move(After As Worksheet)
        Book.List.Remove(Me)
        Book.List.Insert(Book.List.IndexOf(After) + 1, Me)
    End Sub
End Class

Public Class Range
    Private ReadOnly Sheet As Worksheet
    Private ReadOnly Row1, Col1, Row2, Col2 As Integer

    Public Property ColumnWidth As Object
    Public Property HorizontalAlignment As Object
    Private Merged As Object

    ''' <summary>Set True, the range keeps only its first cell's value, as a merged cell does.</summary>
    Public Property MergeCells As Object
        Get
            Return Merged
        End Get
        Set(v As Object)
            Merged = v
            If CBool(v) Then
                Dim First As Object = Value
                Clear()
                If First IsNot Nothing Then Value = First
            End If
        End Set
    End Property
    Public Property NumberFormatLocal As Object
    Public ReadOnly Property Interior As New Interior
    Public ReadOnly Property Font As New Font

    Friend Sub New(Sheet As Worksheet, Row1 As Integer, Col1 As Integer, Row2 As Integer, Col2 As Integer)
        Me.Sheet = Sheet
        Me.Row1 = Row1
        Me.Col1 = Col1
        Me.Row2 = Row2
        Me.Col2 = Col2
    End Sub

    Friend Function Join(r As Range) As Range
        Return New Range(Sheet, Math.Min(Row1, r.Row1), Math.Min(Col1, r.Col1), Math.Max(Row2, r.Row2), Math.Max(Col2, r.Col2))
    End Function

    ''' <summary>The cell at (RowIndex, ColumnIndex), counted from the range's first cell; set, its value.</summary>
    Default Public Property Item(RowIndex As Integer, ColumnIndex As Integer) As Object
        Get
            Return New Range(Sheet, Row1 + RowIndex - 1, Col1 + ColumnIndex - 1, Row1 + RowIndex - 1, Col1 + ColumnIndex - 1)
        End Get
        Set(value As Object)
            CType(Item(RowIndex, ColumnIndex), Range).Value = value
        End Set
    End Property

    ''' <summary>The value of the range's first cell.</summary>
    Public Property Value As Object
        Get
            Dim v As Object = Nothing
            Sheet.Values.TryGetValue(Row1 * Worksheet.RowKey + Col1, v)
            Return v
        End Get
        Set(v As Object)
            ' Only the range's first cell is written. Excel writes the value into every cell of a
            ' multi-cell range, and its getter returns an array for such a range rather than the
            ' first cell alone.
            Sheet.Values(Row1 * Worksheet.RowKey + Col1) = v
        End Set
    End Property

    Public Sub Clear()
        For Each k In Sheet.Values.Keys.ToList()
            If k \ Worksheet.RowKey >= Row1 AndAlso k \ Worksheet.RowKey <= Row2 AndAlso k Mod Worksheet.RowKey >= Col1 AndAlso k Mod Worksheet.RowKey <= Col2 Then Sheet.Values.Remove(k)
        Next
    End Sub

    ''' <summary>
    ''' This does nothing, whereas Excel selects the range.
    ''' </summary>
    Public Sub [Select]()
    End Sub

    Public Function Borders(Index As XlBordersIndex) As Border
        Return New Border
    End Function
End Class

Public Class Interior
    Public Property ColorIndex As Object
End Class

Public Class Font
    Public Property ColorIndex As Object
    Public Property Size As Object
End Class

Public Class Border
    Public Property Weight As Object
End Class
