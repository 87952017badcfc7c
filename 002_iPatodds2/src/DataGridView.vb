' Header cells that paint through the base class but always leave out the ContentBackground part.
' They take effect only once a grid assigns them as a row's or a column's HeaderCell.
Option Compare Text

''' <summary>
''' Row header cell with the fixed paint mask described below.
''' </summary>
Public Class dgvRowHeaderCell
    Inherits DataGridViewRowHeaderCell

    Protected Overrides Sub Paint( _
                                ByVal graphics As System.Drawing.Graphics, _
                                ByVal clipBounds As System.Drawing.Rectangle, _
                                ByVal cellBounds As System.Drawing.Rectangle, _
                                ByVal rowIndex As Integer, _
                                ByVal cellState As System.Windows.Forms.DataGridViewElementStates, _
                                ByVal value As Object, _
                                ByVal formattedValue As Object, _
                                ByVal errorText As String, _
                                ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, _
                                ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, _
                                ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
        ' Not applied to ContentBackground (4) gives -5, which keeps Background, Border,
        ' ContentForeground, ErrorIcon, Focus and SelectionBackground. The paintParts argument
        ' from the grid is not used, so parts the grid asked to skip are drawn anyway.
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, _
                                    cellStyle, advancedBorderStyle, Not DataGridViewPaintParts.ContentBackground)
    End Sub

End Class

''' <summary>
''' Column header cell with the same painting rule as dgvRowHeaderCell.
''' </summary>
Public Class dgvColumnHeaderCell
    Inherits DataGridViewColumnHeaderCell

    Protected Overrides Sub Paint( _
                                ByVal graphics As System.Drawing.Graphics, _
                                ByVal clipBounds As System.Drawing.Rectangle, _
                                ByVal cellBounds As System.Drawing.Rectangle, _
                                ByVal rowIndex As Integer, _
                                ByVal cellState As System.Windows.Forms.DataGridViewElementStates, _
                                ByVal value As Object, _
                                ByVal formattedValue As Object, _
                                ByVal errorText As String, _
                                ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, _
                                ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, _
                                ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
        ' Uses the same fixed mask as the row header cell, so a change to the drawn parts has to
        ' be made in both classes to keep row and column headers alike.
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, _
                                    cellStyle, advancedBorderStyle, Not DataGridViewPaintParts.ContentBackground)
    End Sub

End Class
