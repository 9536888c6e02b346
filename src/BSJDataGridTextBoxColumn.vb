Option Strict Off
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
' The BSJDataGridTextBoxColumn
Public Class BSJDataGridTextBoxColumn
    Inherits DataGridTextBoxColumn
    ' Made once: the cell is painted at every repaint.
    Private Shared ReadOnly highlitBack As Brush = New SolidBrush(Color.FromArgb(0, 78, 152))
    Protected Overloads Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
        ' The group is the text after the first "-" in the mapping name, so "Score-2"
        ' gives 2. With no "-", the whole name is converted, and non-numeric text throws.
        Dim group As Integer = CType(MyBase.MappingName.Substring(MyBase.MappingName.IndexOf("-") + 1), Integer)
        ' Each group has a column three apart, starting at 4, so group 2 highlights
        ' column 7, and only in the current row.
        If CBool(MyBase.DataGridTableStyle.DataGrid.CurrentCell.RowNumber = rowNum) And _
            MyBase.DataGridTableStyle.DataGrid.CurrentCell.ColumnNumber = 4 + (group - 1) * 3 Then
            foreBrush = Brushes.White ' The color of the highlit text
            backBrush = highlitBack ' The color of highlit cell
        End If
        MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
    End Sub
End Class
' The BSJDataGridLinkLabelColumn
Public Class BSJDataGridLinkLabelColumn
    Inherits DataGridTextBoxColumn
    ''' <summary>
    ''' Left empty so the cell never enters edit mode and no text box appears.
    ''' </summary>
    Protected Overloads Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As Rectangle, ByVal [readOnly] As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)
    End Sub
    Protected Overloads Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)
        Dim strbCaption As String = MyBase.GetColumnValueAtRow(source, rowNum).ToString
        Dim fmt As System.Drawing.StringFormat = New StringFormat
        ' set format according to the MyBase.Alignment property
        Select Case MyBase.Alignment
            Case HorizontalAlignment.Left
                fmt.Alignment = StringAlignment.Near
            Case HorizontalAlignment.Right
                fmt.Alignment = StringAlignment.Far
            Case HorizontalAlignment.Center
                fmt.Alignment = StringAlignment.Center
        End Select
        ' set the text to be written from right to left if needed
        If alignToRight Then
            fmt.FormatFlags = fmt.FormatFlags Or StringFormatFlags.DirectionRightToLeft
        End If
        ' fill background
        g.FillRectangle(backBrush, bounds)
        ' creates the foreground brush for the text
        Dim defaultForeBrush As System.Drawing.Brush = System.Drawing.Brushes.Blue
        ' assign the font
        Dim myFont As Font = New Font(MyBase.DataGridTableStyle.DataGrid.Font.FontFamily, MyBase.DataGridTableStyle.DataGrid.Font.Size, MyBase.DataGridTableStyle.DataGrid.Font.Style Or FontStyle.Underline)
        Dim bound As System.Drawing.RectangleF = New RectangleF(bounds.X, bounds.Y, bounds.Width, bounds.Height)
        ' A negative inflate shrinks the rectangle by the margin on each side, so a margin of
        ' (2, 1) turns 100 x 20 into 96 x 18.
        bound.Inflate(-_margin.X, -_margin.Y)
        ' The text is always blue and ignores foreBrush, so selection does not recolour it.
        g.DrawString(strbCaption, myFont, defaultForeBrush, bound, fmt)
        fmt.Dispose()
        myFont.Dispose()
    End Sub
    Private _dataGrid As DataGrid
    Private _margin As Point
End Class
