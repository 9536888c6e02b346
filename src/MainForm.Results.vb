#Region " Imports Lists "

Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Web
Imports Microsoft.Win32

#End Region

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


#Region " Results "
    ''' <summary>
    ''' The track bar chooses among this many queries; btnLeft and btnRight page through the rest.
    ''' </summary>
    Const resultsPerPage As Integer = 20

    ''' <summary>
    ''' Shows the results of a completed job: the Results tab with its first query, and the items
    ''' that act on results.
    ''' </summary>
    Private Sub ShowResults()
        num_output = CountOutput()
        If Not TabControl1.TabPages.Contains(tpResults) Then TabControl1.TabPages.Add(tpResults)
        TabControl1.SelectedTab = tpResults
        ' Showing results always restarts at the first page of queries. SetTrackBar then sizes the
        ' track bar for that page and sets the paging buttons.
        trackbarBegin = 0
        SetTrackBar()
        ' With no result files, no query is loaded.
        If num_output > 0 Then SetupResults(0)
        For Each item As MenuItem In New MenuItem() {mnuFileExport, mnuFilePagesetup, mnuFilePreview, mnuFilePrint, mnuJobView}
            item.Enabled = True
        Next
        tbbPrint.Enabled = True
        tbbView.Enabled = True
    End Sub

    ''' <summary>How many query results the job holds (XML\&lt;n&gt;.xml).</summary>
    Private Function CountOutput() As Integer
        ' Each finished query leaves one file, named by its number plus xmlext, so counting those
        ' files gives the number of results. A missing folder counts as none.
        Dim dir As String = bsjdirDirectory & jobname & "\" & jobdir_xml
        If Not IO.Directory.Exists(dir) Then Return 0
        Return IO.Directory.GetFiles(dir, "*" & xmlext).Length
    End Function

    ''' <summary>
    ''' Page start plus track bar position; e.g. page start 20 and position 3 give query 23.
    ''' </summary>
    Private Function CurrentQuery() As Integer
        Return trackbarBegin + TrackBar1.Value
    End Function

    Private Function LoadResult(ByVal n As Integer) As Xml.XmlDocument
        Dim doc As New Xml.XmlDocument
        ' With no resolver, Load fetches no external DTD or entity that the file refers to.
        doc.XmlResolver = Nothing
        ' Load throws if the file is missing or is not well-formed XML, and nothing here catches
        ' it.
        doc.Load(bsjdirDirectory & jobname & "\" & jobdir_xml & "\" & CStr(n) & xmlext)
        Return doc
    End Function

    ''' <summary>
    ''' Reads the BLAST XML result of query n (NCBI and Local searches).
    ''' </summary>
    Private Sub ReadNCBIXML(ByVal n As Integer)
        XMLdoc = LoadResult(n)
        Qdesc = XMLdoc.GetElementsByTagName(XML_qdeftag)(0).InnerText
        Qlen = CInt(XMLdoc.GetElementsByTagName(XML_qlentag)(0).InnerText)
        ' These HSP lists are flat over the whole document. Entry m of each list belongs to the
        ' m-th Hsp in document order, so each tag must occur exactly once per Hsp for the indexes
        ' to line up.
        idList = XMLdoc.GetElementsByTagName(XML_IDtag)
        defList = XMLdoc.GetElementsByTagName(XML_deftag)
        accList = XMLdoc.GetElementsByTagName(XML_acctag)
        lenList = XMLdoc.GetElementsByTagName(XML_lentag)
        HSPnumList = XMLdoc.GetElementsByTagName(XML_HSPnumtag)
        scoreList = XMLdoc.GetElementsByTagName(XML_HSPbscoretag)
        evalueList = XMLdoc.GetElementsByTagName(XML_HSPevaluetag)
        identList = XMLdoc.GetElementsByTagName(XML_HSPidenttag)
        alignList = XMLdoc.GetElementsByTagName(XML_HSPaligntag)
        QfromList = XMLdoc.GetElementsByTagName(XML_HSPQfrom)
        QtoList = XMLdoc.GetElementsByTagName(XML_HSPQto)
        HfromList = XMLdoc.GetElementsByTagName(XML_HSPHfrom)
        HtoList = XMLdoc.GetElementsByTagName(XML_HSPHto)
        Dim hits As Xml.XmlNodeList = XMLdoc.GetElementsByTagName("Hit")
        ' ReDim to Count - 1 gives exactly Count elements. With no hits the bound is -1 and the
        ' arrays are empty, which ShowHits and the graph treat as no hits.
        ReDim HitId(hits.Count - 1)
        ReDim HitDef(hits.Count - 1)
        ReDim HitAcc(hits.Count - 1)
        ReDim HitLen(hits.Count - 1)
        ' One spare element: the HSP walks of PrintGraph stop at its hit number 0.
        ReDim hsp(HSPnumList.Count)
        Dim m As Integer = 0
        ' m runs across all hits. Hit k takes as many entries from the flat lists as it has nested
        ' Hsp elements, so the HSPs stay grouped by hit, in order, with a 1-based hitnum.
        For k As Integer = 0 To hits.Count - 1
            HitId(k) = idList(k).InnerText
            HitDef(k) = defList(k).InnerText
            HitAcc(k) = accList(k).InnerText
            HitLen(k) = lenList(k).InnerText
            For h As Integer = 1 To CType(hits(k), Xml.XmlElement).GetElementsByTagName("Hsp").Count
                hsp(m).hitnum = k + 1
                hsp(m).hspnum = CInt(HSPnumList(m).InnerText)
                ' Val always reads a period as the decimal point and accepts exponents, so "1e-10"
                ' gives 1E-10 whatever the locale.
                hsp(m).score = CSng(Val(scoreList(m).InnerText))
                hsp(m).evalue = Val(evalueList(m).InnerText)
                ' Identities over alignment length as a whole percent; e.g. 45 of 50 gives 90.
                ' CInt rounds halves to even, so 1 of 8 (12.5) gives 12. A length of 0 makes the
                ' quotient infinite, and CInt then throws.
                hsp(m).identity = CInt(100 * CInt(identList(m).InnerText) / CInt(alignList(m).InnerText))
                hsp(m).Qfrom = CInt(QfromList(m).InnerText)
                hsp(m).Qto = CInt(QtoList(m).InnerText)
                hsp(m).Hfrom = CInt(HfromList(m).InnerText)
                hsp(m).Hto = CInt(HtoList(m).InnerText)
                m += 1
            Next
        Next
        ShowHits()
    End Sub

    ''' <summary>
    ''' Reads EBI's XML result of query n: sequence, hit and alignment elements, identity in percent.
    ''' </summary>
    Private Sub ReadWUXML(ByVal n As Integer)
        XMLdoc = LoadResult(n)
        ' Every lookup below passes the root's namespace, so only elements in that namespace
        ' match.
        Dim ns As String = XMLdoc.DocumentElement.NamespaceURI
        Dim query As Xml.XmlElement = CType(XMLdoc.GetElementsByTagName("sequence", ns)(0), Xml.XmlElement)
        Qdesc = query.GetAttribute("name")
        Qlen = CInt(query.GetAttribute("length"))
        Dim hits As Xml.XmlNodeList = XMLdoc.GetElementsByTagName("hit", ns)
        ' Here HSPnumList holds the alignment elements. Its Count is therefore the total number of
        ' HSPs, the bound that ShowHits and the graph code use for both formats.
        HSPnumList = XMLdoc.GetElementsByTagName("alignment", ns)
        ReDim HitId(hits.Count - 1)
        ReDim HitDef(hits.Count - 1)
        ReDim HitAcc(hits.Count - 1)
        ReDim HitLen(hits.Count - 1)
        ReDim hsp(HSPnumList.Count)
        Dim m As Integer = 0
        For k As Integer = 0 To hits.Count - 1
            Dim hit As Xml.XmlElement = CType(hits(k), Xml.XmlElement)
            ' GetAttribute gives an empty string for a missing attribute. An empty description
            ' later becomes noGID_def, while an empty number makes CInt throw.
            HitId(k) = hit.GetAttribute("id")
            HitDef(k) = hit.GetAttribute("description")
            HitAcc(k) = hit.GetAttribute("ac")
            HitLen(k) = hit.GetAttribute("length")
            ' The search covers this hit only, so m advances by this hit's alignments and the HSPs
            ' stay grouped by hit, as for NCBI results.
            For Each a As Xml.XmlElement In hit.GetElementsByTagName("alignment", ns)
                Dim q As Xml.XmlElement = CType(a.GetElementsByTagName("querySeq", ns)(0), Xml.XmlElement)
                Dim s As Xml.XmlElement = CType(a.GetElementsByTagName("matchSeq", ns)(0), Xml.XmlElement)
                hsp(m).hitnum = k + 1
                hsp(m).hspnum = CInt(a.GetAttribute("number"))
                hsp(m).score = CSng(Val(a.GetElementsByTagName("bits", ns)(0).InnerText))
                hsp(m).evalue = Val(a.GetElementsByTagName("expectation", ns)(0).InnerText)
                ' This identity is already a percent, so there is no division as in the NCBI
                ' reader.
                hsp(m).identity = CInt(a.GetElementsByTagName("identity", ns)(0).InnerText)
                hsp(m).Qfrom = CInt(q.GetAttribute("start"))
                hsp(m).Qto = CInt(q.GetAttribute("end"))
                hsp(m).Hfrom = CInt(s.GetAttribute("start"))
                hsp(m).Hto = CInt(s.GetAttribute("end"))
                m += 1
            Next
        Next
        ShowHits()
    End Sub

    ''' <summary>
    ''' Builds alignTable from the hits just read (one row per hit, its first HSP) and lays out the
    ''' graph for them.
    ''' </summary>
    Private Sub ShowHits()
        ' A fresh table is made each time. Columns added by name alone hold strings.
        alignTable = New DataTable("Hits")
        For Each col As String In New String() {"ID", "Accession", "Definition", "Length", "Score", "E value", "Identity (%)"}
            alignTable.Columns.Add(col)
        Next
        MaxHSPnum = 0
        Dim m As Integer = 0
        For k As Integer = 0 To HitId.Length - 1
            ' noGID_def also acts as a marker: MouseMove offers no link for a hit whose definition
            ' equals it.
            If HitDef(k) = "" Then HitDef(k) = noGID_def
            ' m indexes hit k's first HSP, so each row shows the score, E value and identity of
            ' that first HSP.
            alignTable.Rows.Add(New Object() {HitId(k), HitAcc(k), HitDef(k), HitLen(k), hsp(m).score, hsp(m).evalue, hsp(m).identity})
            Dim count As Integer = 0
            ' Steps past every HSP of hit k while counting them; e.g. hit numbers 1,1,2 give rows
            ' from hsp(0) and hsp(2) and a MaxHSPnum of 2. The Count bound keeps the spare last
            ' element out.
            While m < HSPnumList.Count AndAlso hsp(m).hitnum = k + 1
                count += 1
                m += 1
            End While
            MaxHSPnum = Math.Max(MaxHSPnum, count)
        Next
        Dim style As New DataGridTableStyle
        ' A table style applies only when its MappingName equals the bound table's name.
        style.MappingName = alignTable.TableName
        For Each col As DataColumn In alignTable.Columns
            Dim colstyle As DataGridColumnStyle
            ' Only the ID column gets the link-label style. Definition (ordinal 2) is 250 wide and
            ' all other columns are 100.
            If col.Ordinal = 0 Then colstyle = New BSJDataGridLinkLabelColumn Else colstyle = New DataGridTextBoxColumn
            colstyle.MappingName = col.ColumnName
            colstyle.HeaderText = col.ColumnName
            colstyle.Width = IIf(col.Ordinal = 2, 250, 100)
            style.GridColumnStyles.Add(colstyle)
        Next
        ' Clearing first leaves this the only style, so a style from an earlier result cannot
        ' apply.
        DataGrid1.TableStyles.Clear()
        DataGrid1.TableStyles.Add(style)
        DataGrid1.Font = New Font(tableFontface, tableFontsize)
        DataGrid1.DataSource = alignTable
        ' One line per hit, with at least one line for the no-hits message, plus a spare line;
        ' e.g. 3 hits give topmargin plus 4 lines.
        PictureBox1.Height = topmargin + Math.Max(1, HitId.Length) * linespace + linespace
        PictureBox1.Invalidate()
        PictureBox2.Invalidate()
    End Sub

    ''' <summary>
    ''' The legend brush of an identity in percent: steps of 10 from 20 (and below) to 100.
    ''' </summary>
    Private Function GetbarColor(ByVal identity As Integer) As Brush
        ' The swatch is (identity - 20) \ 10, clamped to 0..8. So 87 gives 6, the swatch labelled
        ' 80. 15 gives 0, since \ truncates toward zero. 100 and above give 8.
        Return barColor(Math.Min(barColor.Length - 1, Math.Max(0, (identity - 20) \ 10)))
    End Function

    Private Function GraphScale() As Single
        ' Pixels per residue across the graph area right of the ID column; e.g. 580 free pixels
        ' for a query of 290 give 2. PictureBox2 uses it too, so its scale bar lines up with the
        ' bars. Qlen 0 would give an infinite scale, so callers check Qlen first.
        Return CSng((PictureBox1.Width - leftmargin - IDwidth - rightmargin) / Qlen)
    End Function

    ''' <summary>
    ''' The legend of the identity colours and the query scale, above the hits.
    ''' </summary>
    Private Sub PictureBox2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox2.Paint
        ' Qlen stays 0 until a result has been read.
        If Qlen = 0 Then Exit Sub
        Dim font As New Font(graphFontface, graphFontsize)
        ' The smaller font never goes below 6 points.
        Dim small As New Font(graphFontface, Math.Max(6, graphFontsize - 2))
        ' The legend sits flush against the right margin, one swatch width per brush.
        Dim x0 As Integer = PictureBox2.Width - rightmargin - barColor.Length * colorbarwidth
        ' The query description is trimmed to the room left of the legend.
        e.Graphics.DrawString(TrimStr(Qdesc, font, x0 - leftmargin, e), font, Brushes.Black, leftmargin, 0)
        e.Graphics.DrawString(colorbarStr, small, Brushes.Black, x0, 0)
        For i As Integer = 0 To barColor.Length - 1
            e.Graphics.FillRectangle(barColor(i), x0 + colorbarwidth * i, small.Height, colorbarwidth, colorbarwidth)
            ' Each swatch is labelled with its lower bound, 20 + 10i, matching GetbarColor.
            e.Graphics.DrawString(Convert.ToString(20 + i * 10), small, Brushes.Black, x0 + colorbarwidth * i, small.Height + colorbarwidth)
        Next
        Dim y As Integer = PictureBox2.Height - linewidth - 2
        Dim x1 As Integer = leftmargin + IDwidth
        ' The bar spans the whole query, with 1 at its left end and Qlen right-aligned at its
        ' right end.
        e.Graphics.FillRectangle(Brushes.Black, x1, y, GraphScale() * Qlen, linewidth)
        e.Graphics.DrawString("1", small, Brushes.Black, x1, y - small.Height)
        Dim size As SizeF = e.Graphics.MeasureString(CStr(Qlen), small)
        e.Graphics.DrawString(CStr(Qlen), small, Brushes.Black, x1 + GraphScale() * Qlen - size.Width, y - small.Height)
        ' The fonts are made anew on each paint and disposed here.
        font.Dispose()
        small.Dispose()
    End Sub

    ''' <summary>
    ''' One line per hit: its id and its HSP bars, coloured by identity, on the query scale.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        ' alignTable is Nothing until ShowHits has run.
        If alignTable Is Nothing Then Exit Sub
        Dim font As New Font(graphFontface, graphFontsize)
        If Qlen = 0 Or HitId.Length = 0 Then
            ' When both cases apply, the no-length message is shown.
            e.Graphics.DrawString(IIf(Qlen = 0, noQlen_text, nohits_text), font, Brushes.Black, leftmargin, topmargin)
            font.Dispose()
            Exit Sub
        End If
        Dim scale As Single = GraphScale()
        ' m is not reset per row. Because HSPs are grouped by hit in order, each row continues
        ' where the previous one stopped, and every HSP is drawn once.
        Dim m As Integer = 0
        For k As Integer = 0 To HitId.Length - 1
            Dim y As Integer = topmargin + k * linespace
            ' e.g. "gi|123|ref|NM_1|" becomes "123|ref|NM_1|" and then "ref|NM_1|". With no bar
            ' left, IndexOf gives -1 and the whole id stays.
            Dim id As String = HitId(k).Replace("gi|", "")
            id = id.Substring(id.IndexOf("|") + 1)
            e.Graphics.DrawLine(Pens.LightGray, leftmargin + IDwidth, y + linespace \ 2, PictureBox1.Width - rightmargin, y + linespace \ 2)
            e.Graphics.DrawString(TrimStr(id, font, IDwidth, e), font, Brushes.Blue, leftmargin, y)
            While m < HSPnumList.Count AndAlso hsp(m).hitnum = k + 1
                ' Qfrom can exceed Qto, so the ends are ordered before drawing.
                Dim from_temp As Integer = Math.Min(hsp(m).Qfrom, hsp(m).Qto)
                Dim to_temp As Integer = Math.Max(hsp(m).Qfrom, hsp(m).Qto)
                ' Residue r starts at scale*(r-1). With scale 2, an HSP from 1 to 10 starts at the
                ' graph's left edge and is 20 pixels wide.
                e.Graphics.FillRectangle(GetbarColor(hsp(m).identity), leftmargin + IDwidth + scale * (from_temp - 1), _
                    y + (linespace - linewidth) \ 2, scale * (to_temp - from_temp + 1), linewidth)
                m += 1
            End While
        Next
        font.Dispose()
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        ' Both pictures depend on PictureBox1's width through GraphScale, so both are repainted.
        PictureBox1.Invalidate()
        PictureBox2.Invalidate()
    End Sub

    ''' <summary>
    ''' A hand and a tip over a hit's id (its database entry) or over one of its bars (its row).
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim tip As String = grpNoTip
        ' Each move starts from no link and no selection, so MouseUp acts only on what the pointer
        ' is over now.
        CurrentLink = -1
        CurrentSelection = -1
        Dim k As Integer = (e.Y - topmargin) \ linespace
        ' The e.Y test is needed because \ truncates toward zero, so a point a few pixels above
        ' topmargin would otherwise give row 0. AndAlso keeps HitDef(k) from being read for a row
        ' past the last hit.
        If Not alignTable Is Nothing AndAlso Qlen > 0 AndAlso e.Y >= topmargin AndAlso k < HitId.Length Then
            If e.X >= leftmargin And e.X < leftmargin + IDwidth Then
                If HitDef(k) <> noGID_def Then
                    CurrentLink = k
                    tip = IIf(radEBIWU.Checked, grpLinkTipEBI, grpLinkTip)
                End If
            Else
                ' Each HSP of row k is tested against the same extent as its painted bar, from
                ' scale*(min-1) to scale*max.
                For m As Integer = 0 To HSPnumList.Count - 1
                    If hsp(m).hitnum = k + 1 AndAlso e.X >= leftmargin + IDwidth + GraphScale() * (Math.Min(hsp(m).Qfrom, hsp(m).Qto) - 1) _
                        AndAlso e.X <= leftmargin + IDwidth + GraphScale() * Math.Max(hsp(m).Qfrom, hsp(m).Qto) Then
                        CurrentSelection = k
                        tip = grpBarTip
                    End If
                Next
            End If
        End If
        If tip = grpNoTip Then PictureBox1.Cursor = Cursors.Default Else PictureBox1.Cursor = Cursors.Hand
        ' The tip is set only when it changes, and grplastTip holds the current one.
        If tip <> grplastTip Then
            ToolTip1.SetToolTip(PictureBox1, tip)
            grplastTip = tip
        End If
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        ' A link set by the last MouseMove takes precedence over a bar selection.
        If CurrentLink >= 0 Then
            OpenHitLink(CurrentLink)
        ElseIf CurrentSelection >= 0 Then
            ' Grid row k is hit k, since ShowHits adds one row per hit in order.
            DataGrid1.CurrentRowIndex = CurrentSelection
            DataGrid1.Select(CurrentSelection)
        End If
    End Sub

    Private Sub SetTrackBar()
        TrackBar1.Minimum = 0
        ' Value goes to 0 before Maximum changes, so it lies within any new range.
        TrackBar1.Value = 0
        ' The positions cover the queries of this page; e.g. 45 results from a page start of 40
        ' give positions 0 to 4, which are queries 40 to 44. An empty job still gets the single
        ' position 0.
        TrackBar1.Maximum = Math.Max(0, Math.Min(resultsPerPage, num_output - trackbarBegin) - 1)
        btnLeft.Enabled = trackbarBegin > 0
        btnRight.Enabled = trackbarBegin + resultsPerPage < num_output
    End Sub

    Private Sub TrackBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.ValueChanged
        ' The bound check matters for an empty job, where position 0 names no result.
        If CurrentQuery() < num_output Then SetupResults(CurrentQuery())
    End Sub

    Private Sub btnLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeft.Click
        trackbarBegin = Math.Max(0, trackbarBegin - resultsPerPage)
        ' SetTrackBar puts the track bar at 0, so the new page opens at its first query.
        ' SetupResults is called directly because ValueChanged does not fire when the value was
        ' already 0.
        SetTrackBar()
        SetupResults(CurrentQuery())
    End Sub

    Private Sub btnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRight.Click
        ' There is no upper check here, because btnRight is enabled only while another page
        ' exists.
        trackbarBegin += resultsPerPage
        SetTrackBar()
        SetupResults(CurrentQuery())
    End Sub

    ''' <summary>
    ''' Opens the report of the query shown, as the help pages are opened.
    ''' </summary>
    Private Sub mnuJobView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuJobView.Click
        Dim ext As String = outputext
        If radEBIWU.Checked Then ext = EBIoutputext
        Dim report As String = bsjdirDirectory & jobname & "\" & jobdir_output & "\" & CStr(CurrentQuery()) & ext
        ' The path is built with backslashes and then converted to the platform separator.
        OpenDocument(report.Replace("\"c, IO.Path.DirectorySeparatorChar))
    End Sub
#End Region

#Region " Printing "
    Private Sub mnuFilePagesetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePagesetup.Click
        ' The dialog edits docToPrint's settings, which later previews and printouts then use.
        PageSetupDialog1.Document = docToPrint
        PageSetupDialog1.ShowDialog()
    End Sub

    Private Sub mnuFilePreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePreview.Click
        ' The page counts must be set before PrintPages runs.
        CountPrintPages()
        PrintPreviewDialog1.Document = docToPrint
        ' PrintPages is attached only while the modal preview is open, so the dry run in
        ' CountPrintPages never renders pages through it.
        AddHandler docToPrint.PrintPage, AddressOf PrintPages
        PrintPreviewDialog1.ShowDialog()
        RemoveHandler docToPrint.PrintPage, AddressOf PrintPages
    End Sub

    Private Sub mnuFilePrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrint.Click
        Dim total As Integer = CountPrintPages()
        PrintDialog1.Document = docToPrint
        PrintDialog1.AllowSomePages = True
        If PrintDialog1.ShowDialog() = DialogResult.OK Then
            ' Unless the user chose some pages, the range is reset to every page counted.
            If docToPrint.PrinterSettings.PrintRange <> PrintRange.SomePages Then
                docToPrint.PrinterSettings.FromPage = 1
                docToPrint.PrinterSettings.ToPage = total
            End If
            AddHandler docToPrint.PrintPage, AddressOf PrintPages
            docToPrint.Print()
            RemoveHandler docToPrint.PrintPage, AddressOf PrintPages
        End If
    End Sub

    ''' <summary>
    ''' Runs CountPages over the page settings without printing and returns the number of pages:
    ''' the graph pages, then the table pages.
    ''' </summary>
    Private Function CountPrintPages() As Integer
        ' The preview controller renders into memory, so this pass only lets CountPages set the
        ' counts, and nothing reaches the printer.
        docToPrint.PrintController = New PreviewPrintController
        AddHandler docToPrint.PrintPage, AddressOf CountPages
        docToPrint.Print()
        RemoveHandler docToPrint.PrintPage, AddressOf CountPages
        ' Print preview leaves its own controller in place too.
        docToPrint.PrintController = New StandardPrintController
        ' Graph pages plus table pages, with the table split both by rows and by columns of pages;
        ' e.g. 2 graph pages and a table of 3 by 2 pages give 8.
        Dim total As Integer = gNumPagesRow + NumPagesRow * NumPagesCol
        docToPrint.PrinterSettings.FromPage = 1
        docToPrint.PrinterSettings.ToPage = total
        Return total
    End Function

    ''' <summary>
    ''' One printed page: the graph pages first, then the table pages.
    ''' </summary>
    Private Sub PrintPages(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' CurrPage 0 marks the start of a printout, so the counters restart at the first page.
        If CurrPage = 0 Then
            ' The first page of a printout.
            growPageNum = 0
            rowPageNum = 0
            colPageNum = 0
        End If
        ' Graph pages come first, then the table pages, numbered down each column of pages. For
        ' example, with 3 row pages, growPageNum 2, rowPageNum 1 and colPageNum 1 give page 7.
        CurrPage = growPageNum + rowPageNum + colPageNum * NumPagesRow + 1
        If growPageNum < gNumPagesRow Then
            PrintGraph(sender, e)
        Else
            PrintTable(sender, e)
        End If
        ' After the last page CurrPage returns to 0, so the next preview or printout starts over.
        If Not e.HasMorePages Then CurrPage = 0
    End Sub
#End Region

End Class
