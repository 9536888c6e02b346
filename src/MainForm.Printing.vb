Option Strict Off
Option Explicit On 
Imports System.Drawing.Printing
Imports System.Text
Imports Microsoft.Win32
Partial Public Class MainForm

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one page of the graphical view: a colour legend, a query scale, and for every hit on
    ''' the page its ID and one row per HSP. Hits are first split into pages that each hold whole
    ''' hits. growPageNum selects which page to draw, and it is advanced afterwards so the next
    ''' PrintPage call draws the following page. PrintHeader is drawn last, over the same page.
    ''' </summary>
    Private Sub PrintGraph(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim barBrush As Brush
        'Declare Local Variables
        Dim to_temp As Integer
        Dim from_temp As Integer
        Dim hit_to_temp As Integer
        Dim hit_from_temp As Integer
        Dim textfont As Font
        Dim font As Font
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim align_str As String
        Dim hSize As SizeF

        Dim pageRangeArray(0) As pageRange

        ' MarginBounds.Height is the height of the printable area, not a bottom coordinate.
        ' Positions below are built by adding offsets to margintop.
        Dim marginbottom As Integer = e.MarginBounds.Height
        'height of printable area
        Dim marginright As Integer = e.MarginBounds.Width
        'width of printable area
        Dim marginleft As Integer = e.MarginBounds.Left
        Dim margintop As Integer = e.MarginBounds.Top

        ' Number of HSP rows that fit on one page: the printable height, less two QHeight bands,
        ' divided by the row spacing. For example, a height of 900, QHeight of 50 and
        ' printlinespace of 20 give (900 - 100) / 20 = 40 rows.
        Dim white_QHeight As Integer = CType(Int((marginbottom - QHeight - QHeight) / printlinespace), Integer)
        'total handle (query target) number

        'Calculate left starting location for drawing the colorbar values.
        Dim x_colhandleval As Integer = CType(marginright + marginleft / 2 - printrightmargin, Integer)

        Dim graphdata As Integer
        Dim nH As Integer

        Dim align_count As Integer
        Dim scale_extents As Single

        ' One counter per hit, later filled with how many HSP rows that hit needs.
        Dim numHsper_Hid(HitId.Length - 1) As Integer
        Dim temp_hid As Integer

        For i = 0 To HitId.Length - 1
            numHsper_Hid(i) = 0
        Next
        temp_hid = 0
        ' hsp is read in order with a 1-based hitnum. Each entry whose hitnum differs from the
        ' current slot moves the count to the next slot, whatever the new hitnum is, so HSPs must
        ' be grouped by hit in ascending order.
        For j = 0 To HSPnumList.Count - 1
            If hsp(j).hitnum = temp_hid + 1 Then
                numHsper_Hid(temp_hid) += 1
            Else
                temp_hid = temp_hid + 1
                numHsper_Hid(temp_hid) += 1
            End If
        Next
        ' The first page always starts with hit 0, so its rows seed the running total.
        If HitId.Length > 0 Then align_count = numHsper_Hid(0)
        ' Collects the index of the first hit on each page as space-separated text. A new page
        ' starts at hit i when adding its rows would exceed white_QHeight, so a hit is never split
        ' across pages. With counts 20, 15 and 10 and a capacity of 40: 20 + 15 = 35 fits, but 35
        ' + 10 = 45 does not, giving "0 2".
        Dim sb As New StringBuilder("0 ")
        For i = 1 To HitId.Length - 1
            If align_count + numHsper_Hid(i) > white_QHeight Then
                sb.Append(CType(i, String) & " ")
                align_count = numHsper_Hid(i)
            Else
                align_count += numHsper_Hid(i)
            End If
        Next
        ' A length of exactly 2 means only the seed "0 " is present, so no page break was found.
        If sb.ToString.Length > 2 Then
            ' Drops the trailing space so Split does not produce an empty last element, which
            ' Convert.ToInt32 would reject.
            sb.Remove(sb.ToString.Length - 1, 1)
            Dim Rowpglist() As String = sb.ToString.Split(CType(" ", Char))
            ReDim pageRangeArray(Rowpglist.Length - 1)
            For i = 0 To Rowpglist.Length - 1
                pageRangeArray(i).fromthis = Convert.ToInt32(Rowpglist(i))
            Next
            ' The last page ends at the last hit, and each earlier page ends just before the next
            ' one starts. With "0 2" and five hits, the ranges are 0..1 and 2..4.
            pageRangeArray(Rowpglist.Length - 1).tothis = HitId.Length - 1
            For i = 0 To Rowpglist.Length - 2
                pageRangeArray(i).tothis = pageRangeArray(i + 1).fromthis - 1
            Next
            ' Kept in gNumPagesRow so PrintHeader can add the graph pages to the total page count.
            gNumPagesRow = Rowpglist.Length 'vertical pages
        Else
            ' Without breaks, every hit goes on one page, including the case of no hits, where the
            ' range is 0..-1.
            pageRangeArray(0).fromthis = 0
            pageRangeArray(0).tothis = HitId.Length - 1
            gNumPagesRow = 1
        End If
        
        ' Everything in the graph is pushed below the band that PrintHeader uses.
        margintop += headerspace
      
        'The code for colorbar and scale.
        Dim ColRegion_start As Integer
        ColRegion_start = x_colhandleval
      
        ' nH is the fixed vertical gap between the scale line and the rows, and it is reused as an
        ' offset when placing bars and coordinates.
        nH = 10
      
        'Calculate string lenght and left starting location for drawing strings.
        textfont = New Font("Arial", 6)
      
        Dim colorbarstrSize As SizeF
          
        ' The caption width is measured so the caption can be centred over the row of legend
        ' squares.
        colorbarstrSize = e.Graphics.MeasureString(colorbarStr, textfont)

        'Draw colorbar 
        e.Graphics.DrawString(colorbarStr, textfont, Brushes.Black, CType(ColRegion_start - (barColor.Length * colorbarwidth) / 2 - colorbarstrSize.Width / 2 + colorbarwidth, Single), margintop)

        ' One square is drawn per brush in barColor, with the last one ending at ColRegion_start.
        ' Each square is labelled 20 + i * 10, so five colours are labelled 20, 30, 40, 50 and 60.
        For i = 0 To barColor.Length - 1
            e.Graphics.FillRectangle(barColor(i), CType(ColRegion_start - (barColor.Length * colorbarwidth) + colorbarwidth * (i + 1), Single), colorbarstrSize.Height + margintop, colorbarwidth, colorbarwidth)
            e.Graphics.DrawString(Convert.ToString(20 + i * 10), textfont, Brushes.Black, CType(ColRegion_start - barColor.Length * colorbarwidth + colorbarwidth * (i + 1), Single), CType(colorbarwidth + colorbarstrSize.Height + margintop, Single))
        Next
        textfont.Dispose()

        'Set scale
        scale_extents = CType((marginright - IDwidth - printrightmargin) / Qlen, Single)
        'scale line
        e.Graphics.FillRectangle(Brushes.Black, marginleft + IDwidth, QHeight - nH + margintop, scale_extents * Qlen, linewidth)
        'scale range
        font = New Font("Arial", 6)
        ' scale_extents is the printed width per query position: (width - IDwidth -
        ' printrightmargin) / Qlen. For example, 700, 150, 50 and 500 give 1.0, so the scale line
        ' runs 500 units from marginleft + IDwidth.
        Dim strSize As SizeF

        ' Position 1 and position Qlen are each centred on their end of the scale line and drawn
        ' just above it.
        strSize = e.Graphics.MeasureString("1", font)
        e.Graphics.DrawString("1", font, Brushes.Black, CType(marginleft + IDwidth - strSize.Width / 2, Single), CType(QHeight - nH - strSize.Height + margintop, Single))
        strSize = e.Graphics.MeasureString(CStr(Qlen), font)
        e.Graphics.DrawString(CStr(Qlen), font, Brushes.Black, CType(marginleft + (scale_extents * Qlen) + IDwidth - strSize.Width / 2, Single), CType(QHeight - nH - strSize.Height + margintop, Single))

        'If user asks for a range of pages.
        If e.PageSettings.PrinterSettings.PrintRange = PrintRange.SomePages Then
            'e.PageSettings.PrinterSettings.FromPage - what user enters.
            'PrintPageStart - pagenumber that actually starts printing
            While CurrPage < e.PageSettings.PrinterSettings.FromPage
                ' Pages before the requested FromPage are skipped by moving growPageNum forward.
                ' CurrPage is rebuilt as a 1-based number from the graph, row and column page
                ' counters on each pass.
                growPageNum += 1
                CurrPage = growPageNum + rowPageNum + colPageNum * NumPagesRow + 1
            End While
        End If

        ' The user's graph font is used for hit IDs. Coordinates keep the small Arial font.
        textfont = New Font(graphFontface, CType(graphFontsize, Single))

        graphdata = 0
        align_count = 0
        i = 0
        ' Finds the first HSP of the page's first hit. hitnum is 1-based and hit indices are
        ' 0-based, hence the + 1. If there is no match, i stops at the list count.
        While i < HSPnumList.Count AndAlso hsp(i).hitnum <> pageRangeArray(growPageNum).fromthis + 1
            i += 1
        End While
        'Here is where the paging happens.
        For k = pageRangeArray(growPageNum).fromthis To pageRangeArray(growPageNum).tothis
          
            ' The display ID drops "gi|" and then keeps only what follows the next "|". For
            ' example, "gi|123|ref|X|" becomes "ref|X|". The result is then shortened to fit
            ' IDwidth.
            align_str = HitId(k)
            align_str = align_str.Replace("gi|", "")
            align_str = align_str.Substring(align_str.IndexOf("|") + 1)
            align_str = PrintTrimStr(align_str, textfont, IDwidth, e)
            
            ' A rule is drawn above each hit's block, and its ID is printed on the same baseline.
            e.Graphics.DrawLine(Pens.Black, marginleft + 0, printlinespace * align_count + margintop + QHeight, marginleft + marginright - printrightmargin, printlinespace * align_count + margintop + QHeight)
         
            e.Graphics.DrawString(align_str, textfont, Brushes.Black, CType(marginleft + 0, Single), CType(printlinespace * align_count + margintop + QHeight, Single))
            
            ' Draws one row per consecutive HSP of hit k. align_count is the row index on this
            ' page, and it advances once per HSP.
            While hsp(i).hitnum = k + 1 'cont. HSP
                graphdata = hsp(i).hitnum

                'Q should have lower number, H higher
                If hsp(i).Qfrom < hsp(i).Qto Then
                    ' The coordinates are ordered so from <= to, which keeps bar widths positive
                    ' when an HSP lists its query coordinates in descending order.
                    from_temp = hsp(i).Qfrom
                    to_temp = hsp(i).Qto
                Else
                    from_temp = hsp(i).Qto
                    to_temp = hsp(i).Qfrom
                End If
                'Allow for reverse ordering is H
                If hsp(i).Hfrom < hsp(i).Hto Then
                    ' Hit coordinates are ordered the same way. They only label the bar and do not
                    ' affect its position.
                    hit_from_temp = hsp(i).Hfrom
                    hit_to_temp = hsp(i).Hto
                Else
                    hit_from_temp = hsp(i).Hto
                    hit_to_temp = hsp(i).Hfrom
                End If

                ' The query start is drawn right-aligned to the bar's left end, and the query end
                ' starts at the bar's right end. Both sit above the bar.
                hSize = e.Graphics.MeasureString(CType(from_temp, String), font)
                e.Graphics.DrawString(CType(from_temp, String), font, Brushes.Black, CType(marginleft + scale_extents * from_temp + IDwidth - hSize.Width, Single), CType(align_count * printlinespace - 2 + margintop + nH - hSize.Height / 2 + QHeight, Single))

                hSize = e.Graphics.MeasureString(CType(to_temp, String), font)
                e.Graphics.DrawString(CType(to_temp, String), font, Brushes.Black, CType(marginleft + scale_extents * to_temp + IDwidth, Single), CType(align_count * printlinespace - 2 + margintop + nH - hSize.Height / 2 + QHeight, Single))

                ' Hit coordinates use the same x positions as the query ones but sit below the
                ' bar, so each end shows the query value over the hit value.
                hSize = e.Graphics.MeasureString(CType(hit_from_temp, String), font)
                e.Graphics.DrawString(CType(hit_from_temp, String), font, Brushes.Black, CType(marginleft + scale_extents * from_temp + IDwidth - hSize.Width, Single), CType(align_count * printlinespace - 1 - 4 + margintop + nH + hSize.Height / 2 + QHeight, Single))

                hSize = e.Graphics.MeasureString(CType(hit_to_temp, String), font)
                e.Graphics.DrawString(CType(hit_to_temp, String), font, Brushes.Black, CType(marginleft + scale_extents * to_temp + IDwidth, Single), CType(align_count * printlinespace - 1 - 4 + margintop + nH + hSize.Height / 2 + QHeight, Single))
               
                ' The bar colour comes from the HSP identity through GetbarColor. The bar spans
                ' from_temp to to_temp on the query scale. With from 100, to 250 and scale 1.0, it
                ' is 150 wide and starts 100 units right of marginleft + IDwidth.
                barBrush = GetbarColor(hsp(i).identity)
                e.Graphics.FillRectangle(barBrush, marginleft + scale_extents * from_temp + IDwidth, align_count * printlinespace + margintop + nH + QHeight, CType(scale_extents * (to_temp - from_temp), Single), printlinewidth)
               
                i += 1
                align_count += 1

            End While
           
        Next
        ' A closing rule is drawn under the last HSP row on the page.
        e.Graphics.DrawLine(Pens.Black, marginleft + 0, printlinespace * align_count + margintop + QHeight, marginleft + marginright - printrightmargin, printlinespace * align_count + margintop + QHeight)

        textfont.Dispose()
        font.Dispose()

        'Now print header
        PrintHeader(sender, e)

        ' Moves to the next graph page range for the next PrintPage call.
        growPageNum += 1

        'If they are using the print range option then we must watch for that boundary condition
        ' Otherwise we will print an extra page.
        If CurrPage < e.PageSettings.PrinterSettings.ToPage Then
            ' Printing continues while CurrPage is below the ToPage of the printer settings.
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If

        
    End Sub

    '*********************************************
    'Print header information
    Private Sub PrintHeader(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' Draws the job name top left, the page "current/total" top right and Qdesc on the bottom
        ' line of the margins.
        Dim font As New Font("Arial", 12)
        Dim font_height As Integer = font.Height
        Dim marginbottom As Integer = e.MarginBounds.Height
        Dim marginright As Integer = e.MarginBounds.Width
        Dim marginleft As Integer = e.MarginBounds.Left
        Dim margintop As Integer = e.MarginBounds.Top
        Dim titleLoc As RectangleF
        Dim titleText As String
        Dim strSize As SizeF
        Dim strWidth As Integer
        Dim iTotalPages As Integer

        'Print job name in left hand corner
        e.Graphics.DrawString("Job = " + jobname, font, Brushes.Black, marginleft, margintop)

        ' The total is the table pages (row pages times column pages) plus the graph pages. For
        ' example, 2 × 3 + 4 = 10. These counts must already have been set by PrintGraph,
        ' PrintTable or CountPages.
        iTotalPages = NumPagesRow * NumPagesCol + gNumPagesRow
        'Print page number and total pages in right hand corner
        titleText = CType(CurrPage, String) + "/" + CType(iTotalPages, String)
        ' The text is measured so it can be right-aligned against the right margin.
        strSize = e.Graphics.MeasureString(titleText, font)
        strWidth = CType(strSize.Width, Integer)
        e.Graphics.DrawString(titleText, font, Brushes.Black, marginleft + marginright - strWidth, margintop)

        'Print Query definition  in left hand corner

        titleLoc = New RectangleF(marginleft, margintop + marginbottom - font_height, marginright, font_height)
        ' Qdesc is laid out in a rectangle one font line high at the bottom of the margins, so
        ' longer text is clipped to that band.
        e.Graphics.DrawString(Qdesc, font, Brushes.Black, titleLoc)
        font.Dispose()

    End Sub

    '*********************************************
    'Print text table
    Private Sub PrintTable(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Prints one page of alignTable as a gray-ruled grid. Columns are split into column pages
        ' and rows into row pages. colPageNum and rowPageNum pick the page, and both are advanced
        ' at the end for the next PrintPage call.
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim n As Integer
        Dim font As Font
        Dim font_height As Integer
        Dim align_count As Integer
        Dim arrColWidth() As Integer
        Dim pageRangeArray() As pageRange

        Dim marginbottom As Integer = e.MarginBounds.Height
        'height of printable area
        Dim marginright As Integer = e.MarginBounds.Width
        'width of printable area
        Dim marginleft As Integer = e.MarginBounds.Left
        Dim margintop As Integer = e.MarginBounds.Top
        'get width of each column

        font = New Font(tableFontface, CType(tableFontsize, Single))
        ' The table font's line height sets both the row height and the number of rows per page.
        font_height = font.Height()
        margintop += headerspace

        'total handle number
        Dim totalhidOnpage As Integer = CType(Int((marginbottom - QHeight) / font_height), Integer) - 1
        'total column number
        Dim colnum As Integer = alignTable.Columns.Count
        ' Rows per page are (height - QHeight) / font_height less one for the header row. For
        ' example, (900 - 50) / 17 = 50, less 1 gives 49.
        Dim alignrow As Integer = alignTable.Rows.Count

        ReDim arrColWidth(colnum - 1)
        'Measure width of columns and store the widest string of the each column.
        For k = 0 To colnum - 1
            ' Each column starts as wide as its header, so a column is never narrower than its
            ' name.
            arrColWidth(k) = CType(e.Graphics.MeasureString(alignTable.Columns(k).ColumnName, font).Width, Integer)
        Next
        For i = 0 To alignrow - 1
            For k = 0 To colnum - 1
                ' Every cell in every row is measured, and each column keeps its widest string.
                n = CType(e.Graphics.MeasureString(Convert.ToString(alignTable.Rows(i).Item(k)), font).Width, Integer)
                If n > arrColWidth(k) Then arrColWidth(k) = n
            Next k
        Next i

        'Calculate the x-direction extent and break it into pageranges.
        '(If the column arrangement are exactly same in the PrintDocument_PrintPage sub routine, is unsuccessing.
        'Don't know why)
        Dim sb As New StringBuilder("0 ")
        'bug- cannot hadle pagebreaks correctly when # cols> #rows
        Dim strPageExtent As Integer = arrColWidth(0)
        ' Columns are split into horizontal pages the same greedy way hits are split in
        ' PrintGraph. A column wider than the page still gets a page of its own. Widths of 300,
        ' 250 and 200 on a 700-wide page give "0 2".
        For i = 1 To colnum - 1
            If strPageExtent + arrColWidth(i) > marginright Then
                sb.Append(CType(i, String) & " ")
                strPageExtent = arrColWidth(i)
            Else
                strPageExtent += arrColWidth(i)
            End If
        Next

        ' The builder always ends with a space here, so removing the last character is always
        ' possible.
        sb.Remove(sb.ToString.Length - 1, 1)
        Dim Colpglist() As String = sb.ToString.Split(CType(" ", Char))
        ReDim pageRangeArray(Colpglist.Length - 1)
        For i = 0 To Colpglist.Length - 1
            pageRangeArray(i).fromthis = Convert.ToInt32(Colpglist(i))
        Next
        ' The last column page ends at the last column, and each earlier one ends before the next
        ' one begins.
        pageRangeArray(Colpglist.Length - 1).tothis = colnum - 1
        For i = 0 To Colpglist.Length - 2
            pageRangeArray(i).tothis = pageRangeArray(i + 1).fromthis - 1
        Next
        NumPagesCol = Colpglist.Length

        Dim sb2 As New StringBuilder("0 ")
        'Calculate the y-direction extent and break it into pageranges.
        
        Dim NumRowPages As Integer
        ' Int rounds down, so 120 rows at 49 per page give Int(119 / 49) + 1 = 3 pages, starting
        ' at rows 0, 49 and 98. With no rows, Int(-1 / 49) is -1, so the count is 0 and the
        ' single-page branch below is used.
        NumRowPages = CType(Int((alignrow - 1) / totalhidOnpage) + 1, Integer)
        'Start a stringbuilder for each group for rows.
        For i = 1 To NumRowPages - 1
            sb2.Append(totalhidOnpage * i & " ")
        Next
        ' Holds one entry by default, which covers the single-page case.
        Dim alignrowPageRangeArray(0) As pageRange
        If NumRowPages > 1 Then
            sb2.Remove(sb2.ToString.Length - 1, 1)
            Dim Rowpglist() As String = sb2.ToString.Split(CType(" ", Char))
            ReDim alignrowPageRangeArray(Rowpglist.Length - 1)
            For i = 0 To Rowpglist.Length - 1
                alignrowPageRangeArray(i).fromthis = Convert.ToInt32(Rowpglist(i))
            Next
            ' The last row page ends at the final row, and earlier pages end where the next one
            ' begins.
            alignrowPageRangeArray(Rowpglist.Length - 1).tothis = alignrow - 1
            For i = 0 To Rowpglist.Length - 2
                alignrowPageRangeArray(i).tothis = alignrowPageRangeArray(i + 1).fromthis - 1
            Next
            NumPagesRow = Rowpglist.Length '### vertine pages
        Else
            alignrowPageRangeArray(0).fromthis = 0
            alignrowPageRangeArray(0).tothis = alignrow - 1
            ' With one row page the range is 0..alignrow - 1. This is 0..-1 when the table is
            ' empty, so no rows are drawn.
            NumPagesRow = 1
        End If

        'If user asks for a range of pages.
        If e.PageSettings.PrinterSettings.PrintRange = PrintRange.SomePages Then
            'e.PageSettings.PrinterSettings.FromPage - what user enters.
            'PrintPageStart - pagenumber that actually starts printing
            While CurrPage < e.PageSettings.PrinterSettings.FromPage
                ' Skips to FromPage in the same order pages are printed: all row pages of one
                ' column page, then the next column page.
                rowPageNum += 1
                If rowPageNum > NumPagesRow - 1 Then
                    rowPageNum = 0
                    colPageNum += 1
                End If
                CurrPage = growPageNum + rowPageNum + colPageNum * NumPagesRow + 1
            End While
        End If

        'print column by column
        strPageExtent = 0

        ' Header cells of the current column page are placed left to right using the measured
        ' column widths.
        For k = pageRangeArray(colPageNum).fromthis To pageRangeArray(colPageNum).tothis
            'draw box for column headers
            e.Graphics.DrawRectangle(Pens.Gray, marginleft + strPageExtent, margintop, arrColWidth(k), font_height)
            'print column header
            e.Graphics.DrawString(alignTable.Columns(k).ColumnName, font, Brushes.Black, CType(marginleft + strPageExtent, Single), CType(margintop, Single))
            strPageExtent += arrColWidth(k)
        Next
        'print each table row
        align_count = font_height
        ' Only the rows of the current row page are drawn, starting one line below the header row.
        For j = alignrowPageRangeArray(rowPageNum).fromthis To alignrowPageRangeArray(rowPageNum).tothis
            strPageExtent = 0
            For k = pageRangeArray(colPageNum).fromthis To pageRangeArray(colPageNum).tothis
                'draw box for each cell
                e.Graphics.DrawRectangle(Pens.Gray, marginleft + strPageExtent, margintop + align_count, arrColWidth(k), font_height)
                'print each cell
                e.Graphics.DrawString(Convert.ToString(alignTable.Rows(j).Item(k)), font, Brushes.Black, CType(marginleft + strPageExtent, Single), CType(margintop + align_count, Single))
                strPageExtent += arrColWidth(k)
            Next k
            align_count += font_height
        Next j
        'Now print header
        PrintHeader(sender, e)

        ' Moves to the next row page, or wraps to the first row page of the next column page.
        rowPageNum += 1
        If rowPageNum > NumPagesRow - 1 Then
            rowPageNum = 0
            colPageNum += 1
        End If

        'If they are using the print range option then we must watch for that boundary condition
        ' Otherwise we will print an extra page.
        If colPageNum < NumPagesCol And CurrPage < e.PageSettings.PrinterSettings.ToPage Then
            ' More pages follow only while column pages remain and CurrPage is below ToPage.
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If

        font.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the same page-splitting arithmetic as PrintGraph and PrintTable without drawing
    ''' anything, filling gNumPagesRow, NumPagesCol and NumPagesRow so PrintHeader can show a total.
    ''' It still needs the print Graphics, because the column widths come from measured strings.
    ''' </summary>
    Private Sub CountPages(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim font_height As Integer
        Dim font As Font
        Dim marginbottom As Integer = e.MarginBounds.Height
        'height of printable area
        Dim marginright As Integer = e.MarginBounds.Width
        'width of printable area
        Dim marginleft As Integer = e.MarginBounds.Left
        Dim margintop As Integer = e.MarginBounds.Top
        Dim totalhandleOnthisPage As Integer

        Dim i As Integer
        Dim j As Integer
        Dim n As Integer
        Dim k As Integer


        Dim align_count As Integer
        Dim temp_hid As Integer
        Dim pageRangeArray() As pageRange

        Dim Rowpglist() As String

        'total handle (query target) number
        font_height = CType(Int((marginbottom - QHeight - QHeight) / printlinespace), Integer)
        'Need to know # graph pages to calculate total pages.
        'Used in PrintHeader sub.
        Dim numHsper_Hid(HitId.Length - 1) As Integer
        ' At this point font_height holds the graph's rows per page, not a font height. It is
        ' reassigned once the table font is created.
        For i = 0 To HitId.Length - 1
            numHsper_Hid(i) = 0
        Next
        temp_hid = 0
        For j = 0 To HSPnumList.Count - 1
            If hsp(j).hitnum = temp_hid + 1 Then
                numHsper_Hid(temp_hid) += 1
            Else
                temp_hid = temp_hid + 1
                numHsper_Hid(temp_hid) += 1
            End If
        Next
        If HitId.Length > 0 Then align_count = numHsper_Hid(0)
        Dim sb2 As New StringBuilder("0 ")
        For i = 1 To HitId.Length - 1
            If align_count + numHsper_Hid(i) > font_height Then
                sb2.Append(CType(i, String) & " ")
                align_count = numHsper_Hid(i)
            Else
                align_count += numHsper_Hid(i)
            End If
        Next
        If sb2.ToString.Length > 2 Then
            sb2.Remove(sb2.ToString.Length - 1, 1)
            Rowpglist = sb2.ToString.Split(CType(" ", Char))
            ' Only the number of graph pages is kept. Their ranges are not needed for counting.
            gNumPagesRow = Rowpglist.Length

        Else
            gNumPagesRow = 1

        End If

        '### Now process alignments
        font = New Font(tableFontface, CType(tableFontsize, Single))
        ' From here on font_height is the table font's line height, matching PrintTable.
        font_height = font.Height

        Dim arrColWidth() As Integer
        margintop += headerspace
        'total handle number
        totalhandleOnthisPage = CType(Int((marginbottom - QHeight) / font_height) - 1, Integer)
        'total column number
        Dim colnum As Integer = alignTable.Columns.Count
        Dim alignrow As Integer = alignTable.Rows.Count

        ReDim arrColWidth(colnum - 1)
        'Measure width of columns and store the widest string of the each column.
        For k = 0 To colnum - 1
            arrColWidth(k) = CType(e.Graphics.MeasureString(alignTable.Columns(k).ColumnName, font).Width, Integer)
        Next
        For i = 0 To alignrow - 1
            For k = 0 To colnum - 1
                n = CType(e.Graphics.MeasureString(Convert.ToString(alignTable.Rows(i).Item(k)), font).Width, Integer)
                If n > arrColWidth(k) Then arrColWidth(k) = n
            Next k
        Next i
        Dim sb As New StringBuilder("0 ")
        'Calculate the x-direction extent and break it into pageranges.
        '(If the column arrangement are exactly same in the PrintDocument_PrintPage sub routine, is unsuccessing.
        'Don't know why)
        n = arrColWidth(0)
        ' n is reused as the running width of the current column page.
        For i = 1 To colnum - 1
            If n + arrColWidth(i) > marginright Then
                sb.Append(CType(i, String) & " ")
                n = arrColWidth(i)
            Else
                n += arrColWidth(i)
            End If
        Next

        sb.Remove(sb.ToString.Length - 1, 1)
        Dim Colpglist() As String = sb.ToString.Split(CType(" ", Char))
        ReDim pageRangeArray(Colpglist.Length - 1)
        For i = 0 To Colpglist.Length - 1
            pageRangeArray(i).fromthis = Convert.ToInt32(Colpglist(i))
        Next
        pageRangeArray(Colpglist.Length - 1).tothis = colnum - 1
        For i = 0 To Colpglist.Length - 2
            pageRangeArray(i).tothis = pageRangeArray(i + 1).fromthis - 1
        Next
        NumPagesCol = Colpglist.Length

        sb2 = New StringBuilder("0 ")
        'Calculate the y-direction extent and break it into pageranges.
        
        Dim NumRowPages As Integer
        ' Same row-page formula as PrintTable, so both agree on NumPagesRow.
        NumRowPages = CType(Int((alignrow - 1) / totalhandleOnthisPage) + 1, Integer)
        'Start a stringbuilder for each group for rows.
        For i = 1 To NumRowPages - 1
            sb2.Append(totalhandleOnthisPage * i & " ")
        Next
        If NumRowPages > 1 Then
            sb2.Remove(sb2.ToString.Length - 1, 1)
            Rowpglist = sb2.ToString.Split(CType(" ", Char))
           
            NumPagesRow = Rowpglist.Length '### vertine pages
        Else
           
            NumPagesRow = 1
        End If

        font.Dispose()

    End Sub

    '*********************************************
    'Trim a String ( For Display and Print)
    Private Function TrimStr(ByVal str As String, ByVal fnt As Font, ByVal w As Integer, ByVal e As System.Windows.Forms.PaintEventArgs) As String

        ' Returns str unchanged when it fits in w. Otherwise it drops one character at a time from
        ' the end, remeasuring each time, until the measured width is 150 or less.
        Dim strExtent As SizeF = e.Graphics.MeasureString(str, fnt)

        If strExtent.Width <= w Then
            Return str
        End If

        Dim sb As New StringBuilder(str)

        While strExtent.Width > 150
            sb.Remove(sb.Length - 1, 1)
            strExtent = e.Graphics.MeasureString(sb.ToString, fnt)
        End While

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Same trimming as TrimStr, but it measures with the printer's Graphics from
    ''' PrintPageEventArgs.
    ''' </summary>
    Private Function PrintTrimStr(ByVal str As String, ByVal fnt As Font, ByVal w As Integer, ByVal e As System.Drawing.Printing.PrintPageEventArgs) As String

        Dim strExtent As SizeF = e.Graphics.MeasureString(str, fnt)

        If strExtent.Width <= w Then
            Return str
        End If

        Dim sb As New StringBuilder(str)

        While strExtent.Width > 150
            sb.Remove(sb.Length - 1, 1)
            strExtent = e.Graphics.MeasureString(sb.ToString, fnt)
        End While

        Return sb.ToString

    End Function

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        ' The dialog is modal and owned by the form, and it is disposed once it closes.
        Dim aboutDialog As New AboutForm
        aboutDialog.ShowDialog(Me)
        aboutDialog.Dispose()
    End Sub

    Private Sub mnuHelpContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpContents.Click
        OpenDocument(HelpURL)
    End Sub

    ''' <summary>
    ''' Opens a web page or a document with the desktop's program. Mono's shell execute does not
    ''' hand them on to the desktop here, so xdg-open is asked directly when it fails.
    ''' </summary>
    Friend Shared Sub OpenDocument(ByVal target As String)
        ' A failure other than Win32Exception is not caught here. The target is quoted so a path
        ' containing spaces reaches xdg-open as one argument.
        Try
            System.Diagnostics.Process.Start(target)
        Catch ex As System.ComponentModel.Win32Exception
            System.Diagnostics.Process.Start("xdg-open", """" & target & """")
        End Try
    End Sub

    ''' <summary>
    ''' Values are stored only when the dialog returns OK and valid_code accepts the trimmed code
    ''' and email. Otherwise nothing is written and no message is shown. CreateSubKey opens the key
    ''' under HKEY_CURRENT_USER, or creates it if missing.
    ''' </summary>
    Private Sub mnuHelpRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpRegister.Click
        Dim Form As RegisterForm
        Dim RegKey As RegistryKey
        Form = New RegisterForm()
        If Form.ShowDialog() = DialogResult.OK Then
            If valid_code(LTrim(RTrim(Form.txtLicense.Text)), LTrim(RTrim(Form.txtEmail.Text))) Then
                RegKey = Registry.CurrentUser.CreateSubKey(license_registry)
                RegKey.SetValue("Code", LTrim(RTrim(Form.txtLicense.Text)))
                RegKey.SetValue("Email", LTrim(RTrim(Form.txtEmail.Text)))
                RegKey.SetValue("User", LTrim(RTrim(Form.txtName.Text)))
                RegKey.Close()
            End If
        End If
    End Sub

    Private Sub RemoveRegister()
        Dim LicenseKey As RegistryKey
        ' Opened read-only. If the key is missing, the register menu entries stay in place.
        LicenseKey = Registry.CurrentUser.OpenSubKey(license_registry, False)
        If Not (LicenseKey Is Nothing) Then
            Dim code As String
            Dim email As String
            code = LicenseKey.GetValue("Code", "")
            email = LicenseKey.GetValue("Email", "")
            ' The register item and its separator are removed together, so the Help menu keeps no
            ' stray separator.
            If registered_code(code, email) Then
                HelpMenuItem.MenuItems.Remove(mnuHelpRegister)
                HelpMenuItem.MenuItems.Remove(mnuHelpRegisterSep)
            End If
        End If
    End Sub

    ''' <summary>
    ''' True when LicenseKeyDecode.Decode returns anything other than one fixed sentinel string.
    ''' </summary>
    Private Function valid_code(ByVal code As String, ByVal email As String) As Boolean
        Dim v_code As Boolean
        Dim eval_key As String
        Dim datestr As String
        Dim decode As LicenseKeyDecode
        v_code = False
        decode = New LicenseKeyDecode
        eval_key = decode.Decode(False, code, email)
        If eval_key <> "1970/01/01" Then
            v_code = True

        End If
        Return v_code
    End Function

    ''' <summary>
    ''' Same check as valid_code, but it also requires that the code does not start with "1".
    ''' </summary>
    Private Function registered_code(ByVal code As String, ByVal email As String) As Boolean
        Dim r_code As Boolean
        Dim eval_key As String
        Dim datestr As String
        Dim decode As LicenseKeyDecode
        r_code = False
        decode = New LicenseKeyDecode
        eval_key = decode.Decode(False, code, email)
        If eval_key <> "1970/01/01" And code(0) <> "1" Then
            r_code = True
        End If
        Return r_code
    End Function


    Private Sub DataGrid1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseMove

        Dim myHitTestInfo As DataGrid.HitTestInfo

        myHitTestInfo = DataGrid1.HitTest(e.X, e.Y)

        ' The hand cursor shows only over an ID cell whose HitDef differs from noGID_def. On other
        ' ID cells the cursor is left as it was.
        If (myHitTestInfo.Type = DataGrid.HitTestType.Cell And myHitTestInfo.Column = 0) Then
            If HitDef(myHitTestInfo.Row) <> noGID_def Then
                DataGrid1.Parent.Cursor = Cursors.Hand
            End If
        Else
            DataGrid1.Parent.Cursor = Cursors.Default
        End If

        Dim tipStr As String = ""
        ' The tooltip matches the selected search source. Everywhere else it is set to an empty
        ' string, which clears it.
        If (myHitTestInfo.Type = DataGrid.HitTestType.Cell And myHitTestInfo.Column = 0) Then
            If HitDef(myHitTestInfo.Row) <> noGID_def Then
                If radEBIWU.Checked Then
                    tipStr = grpLinkTipEBI
                Else
                    tipStr = grpLinkTip
                End If
            End If
        End If
        ToolTip1.SetToolTip(DataGrid1, tipStr)

    End Sub

    Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp

        Dim myHitTestInfo As DataGrid.HitTestInfo

        myHitTestInfo = DataGrid1.HitTest(e.X, e.Y)

        ' Only a release on a cell in column 0 opens a link. OpenHitLink decides whether the row
        ' has one.
        Select Case myHitTestInfo.Type

            Case DataGrid.HitTestType.Cell

                Select Case myHitTestInfo.Column

                    Case 0 'ID column

                        OpenHitLink(myHitTestInfo.Row)
                End Select
        End Select


    End Sub

    ''' <summary>
    ''' Opens the database entry of hit row: Entrez for NCBI and Local searches, the EBI viewer for
    ''' EBI.
    ''' </summary>
    Private Sub OpenHitLink(ByVal row As Integer)
        ' The URL is built from the base strings for the selected search source, then opened
        ' through OpenDocument.
        Dim EntrezLink As String
        Dim hid As String
        Dim dbname As String

        If radNCBI.Checked Or radLocal.Checked Then
            'Go to Entrez link if NCBI radiobutton is selected or Blast is run locally                           
            EntrezLink = Entrez
            If HitDef(row) <> noGID_def Then
                hid = HitId(row)
                ' For NCBI and Local searches the identifier is the text before the first "|" once
                ' "gi|" is removed. For example, "gi|123|ref|X|" gives "123".
                hid = hid.Replace("gi|", "")
                hid = hid.Substring(0, hid.IndexOf("|"))
                ' Nucleotide database programs open the nucleotide record view. Every other
                ' program opens the protein view.
                If program = "blastn" Or program = "tblastn" Or program = "tblastx" Then
                    EntrezLink += "&db=Nucleotide&dopt=GenBank"
                Else
                    EntrezLink += "&db=Protein&dopt=GenPept"
                End If
                EntrezLink += "&list_uids=" + Uri.EscapeDataString(hid)
                OpenDocument(EntrezLink)
            End If

        ElseIf radEBIWU.Checked Then

            ' For EBI searches the whole hit ID is escaped and used. No gi prefix is stripped.
            hid = Uri.EscapeDataString(HitId(row))
            dbname = cbDbname_NCBI.SelectedItem

            ' The link format depends on the selected database: names starting with "uni" use
            ' EBIViewerUni, four named databases use EBIViewer with a "-id:" query, and any other
            ' name falls back to an embl-id query.
            If dbname.Substring(0, 3) = "uni" Then
                EntrezLink = EBIViewerUni + hid
            ElseIf dbname = "pdb" Or dbname = "prints" Or dbname = "ipi" Or dbname = "swissprot" Then
                EntrezLink = EBIViewer + dbname + "-id:" + hid + "]"
            Else
                EntrezLink = "http://srs.ebi.ac.uk/srsbin/cgi-bin/wgetz?-e+-noSession+[embl-id:" + hid + "]"
            End If
            OpenDocument(EntrezLink)
        End If
    End Sub

End Class
