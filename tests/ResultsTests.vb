Imports System.IO
Imports System.Xml

''' <summary>
''' Checks what a completed search shows: the result table, the identity bars, export, printing and
''' the report opened for viewing.
''' </summary>
Public Class ResultsTests

    ''' <summary>
    ''' There are nine bar colours in order of rising identity. The index (pct - 20) \ 10, clamped
    ''' to 0..8, picks one: 55% gives 35 \ 10 = 3 (Gray), 100% gives 8 (Crimson), and 5% gives a
    ''' negative index, clamped to 0.
    ''' </summary>
    Private Shared ReadOnly legend() As Color = {Color.Green, Color.LimeGreen, Color.LightBlue, Color.Gray, Color.Brown,
                                                 Color.Salmon, Color.SandyBrown, Color.MediumPurple, Color.Crimson}

    ''' <summary>Three DNA queries searched at the stand-in NCBI, results displayed.</summary>
    Private Shared Function Searched(ByVal d As Driver, ByVal name As String) As Driver
        d.Trial()
        ' The queries come from different sequences and offsets; for example, q1 is 240 letters of
        ' sequence 1 starting at offset 10.
        SearchTests.Submit(d, SearchTests.Query("dna.fasta", 1, 10, 240, "q1") & SearchTests.Query("dna.fasta", 3, 0, 300, "q2") &
                           SearchTests.Query("dna.fasta", 5, 50, 210, "q3"), Function(f) f.radNCBI, name)
        ' Yes on the completion prompt has the results displayed. The driver is returned so
        ' callers can keep adding steps.
        Return d.Answer("Search is completed.", DialogResult.Yes)
    End Function

    ''' <summary>Paints a control into a bitmap through its Paint handlers.</summary>
    Private Shared Function Painted(ByVal c As Control) As Bitmap
        ' The bitmap matches the control's size, and the white fill means any area left unpainted
        ' compares as white.
        Dim bmp As New Bitmap(c.Width, c.Height)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            ' OnPaint is protected. Invoking it raises the Paint handlers onto the bitmap's
            ' Graphics, with no need for the control to be on screen.
            c.GetType().GetMethod("OnPaint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                .Invoke(c, New Object() {New PaintEventArgs(g, New Rectangle(0, 0, c.Width, c.Height))})
        End Using
        Return bmp
    End Function

    <Fact>
    Public Sub NcbiResultsShowPerQueryAndReopen()
        Dim shown, third, cleared, reopened, copy As String
        Dim bars As New List(Of Color)
        Using d As New Driver
            Searched(d, "three")
            d.On(Of MainForm)(Sub(f)
                                  shown = f.TabControl1.SelectedTab.Text & "|" & CType(f.DataGrid1.DataSource, DataTable).Rows.Count & "|" &
                                          f.mnuFilePrint.Enabled & "|" & f.mnuFileExport.Enabled & "|" & f.btnRight.Enabled
                                  Dim bmp As Bitmap = Painted(f.PictureBox1)
                                  For k As Integer = 0 To CType(f.DataGrid1.DataSource, DataTable).Rows.Count - 1
                                      ' Bars are taken to be 20 pixels apart starting at y 10, so
                                      ' each sample hits the middle of a bar: row 0 at y 20, row 1
                                      ' at y 40, both at mid-width.
                                      bars.Add(bmp.GetPixel(f.PictureBox1.Width \ 2, 10 + k * 20 + 10))
                                  Next
                                  ' The track bar is 0-based, so value 2 shows the third query,
                                  ' whose first hit is expected to be XD000005.
                                  f.TrackBar1.Value = 2
                                  third = CStr(CType(f.DataGrid1.DataSource, DataTable).Rows(0)("Accession"))
                                  ' New and Save As while a control on the Results tab has the focus.
                                  f.TrackBar1.Focus()
                                  f.mnuFileNew.PerformClick()
                                  ' After New, only one tab page is expected, with export, preview
                                  ' and print all disabled.
                                  cleared = f.TabControl1.TabPages.Count & "|" & f.mnuFileExport.Enabled & "|" & f.mnuFilePreview.Enabled & "|" & f.mnuFilePrint.Enabled
                                  ' Recent entry 0 is still the "three" job here, and it must
                                  ' reopen on the Results tab with every row.
                                  f.mnuFileRec0.PerformClick()
                                  reopened = f.TabControl1.SelectedTab.Text & "|" & CType(f.DataGrid1.DataSource, DataTable).Rows.Count
                                  f.DataGrid1.Focus()
                                  f.mnuFileSaveAs.PerformClick()
                              End Sub)
            d.FileDialog(Function() Startup.BSForm.SaveFileDialog1, "copy")
            ' A job saved under a new name has no results to print, and reopens with none, ready to be submitted.
            d.On(Of MainForm)(Sub(f)
                                  copy = f.mnuFilePreview.Enabled & "|"
                                  f.mnuFileNew.PerformClick()
                                  ' After Save As, recent entry 0 is "copy". It reopens with a
                                  ' single tab page and Submit enabled.
                                  f.mnuFileRec0.PerformClick()
                                  copy &= f.Text & "|" & f.TabControl1.TabPages.Count & "|" & f.btnSubmit_NCBI.Enabled
                                  f.Close()
                              End Sub)
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Dim xml As New XmlDocument
        ' With no resolver, Load does not try to fetch any DTD that the result file may name.
        xml.XmlResolver = Nothing
        ' 0.xml is the first query's result and the source of the expected row count and bar
        ' colours.
        xml.Load(SearchTests.JobDir("three") & "XML/0.xml")
        Dim hits As XmlNodeList = xml.GetElementsByTagName("Hit")
        Assert.Equal("Results|" & hits.Count & "|True|True|False", shown)
        For k As Integer = 0 To hits.Count - 1
            Dim hspNode As XmlElement = CType(CType(hits(k), XmlElement).GetElementsByTagName("Hsp")(0), XmlElement)
            ' Identity is taken from each hit's first Hsp; for example, 240 identical out of 240
            ' aligned gives 100, which maps to bar index 8.
            Dim pct As Integer = CInt(100 * CInt(hspNode("Hsp_identity").InnerText) / CInt(hspNode("Hsp_align-len").InnerText))
            ' The colours are compared by ARGB because Color equality also compares how a colour
            ' was named, and a pixel read back carries no name.
            Assert.Equal(legend(Math.Min(8, Math.Max(0, (pct - 20) \ 10))).ToArgb(), bars(k).ToArgb())
        Next
        Assert.Equal("XD000005", third)
        Assert.Equal("1|False|False|False", cleared)
        Assert.Equal("Results|" & hits.Count, reopened)
        Assert.Equal("False|copy - BlastStation2|1|True", copy)
    End Sub

    <Fact>
    Public Sub EbiResultReadIntoTheTable()
        Dim row As String = Nothing
        Using d As New Driver
            d.Trial()
            SearchTests.Submit(d, SearchTests.Query("protein.fasta", 3, 10, 150, "p1"), Function(f) f.radEBIWU, "ebi")
            d.Answer("Search is completed.", DialogResult.Yes)
            d.On(Of MainForm)(Sub(f)
                                  Dim t As DataTable = CType(f.DataGrid1.DataSource, DataTable)
                                  ' Row 0 is expected to show XP0003 as both ID and Accession,
                                  ' with 100 in the identity column.
                                  row = String.Join("|", t.Rows(0)("ID"), t.Rows(0)("Accession"), t.Rows(0)("Definition"), t.Rows(0)("Identity (%)"), t.Rows.Count)
                                  f.Close()
                              End Sub)
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Dim xml As String = File.ReadAllText(SearchTests.JobDir("ebi") & "XML/0.xml")
        ' Rows are counted from the raw XML: n occurrences of "<hit " split the text into n + 1
        ' parts.
        Assert.Equal("XP0003|XP0003|Stand-in protein 3|100|" & (xml.Split(New String() {"<hit "}, StringSplitOptions.None).Length - 1), row)
    End Sub

    <Fact>
    Public Sub IdentityColourSteps()
        Dim colours As New List(Of Color)
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f)
                                  ' The values sit on the edges of the steps: 29 and 30 fall on
                                  ' either side of legend(0) and legend(1), and 89 and 90 on
                                  ' either side of legend(6) and legend(7).
                                  For Each pct As Integer In New Integer() {5, 20, 29, 30, 55, 89, 90, 99, 100}
                                      ' GetbarColor is not public. It returns a SolidBrush, and
                                      ' its Color is the value collected.
                                      colours.Add(CType(f.GetType().GetMethod("GetbarColor", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                                          .Invoke(f, New Object() {pct}), SolidBrush).Color)
                                  Next
                                  f.Close()
                              End Sub)
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.Equal(New Color() {legend(0), legend(0), legend(0), legend(1), legend(3), legend(6), legend(7), legend(7), legend(8)}, colours.ToArray())
    End Sub

    <Fact>
    Public Sub ExportWritesTheRowsOfOneOrAllQueries()
        Using d As New Driver
            Searched(d, "export")
            ' Export One writes the rows of the query shown, and Export All writes those of every
            ' query.
            d.On(Of MainForm)(Sub(f) f.mnuFileExportOne.PerformClick())
            d.FileDialog(Function() Startup.BSForm.SaveFileDialog1, "one.csv")
            d.On(Of MainForm)(Sub(f) f.mnuFileExportAll.PerformClick())
            d.FileDialog(Function() Startup.BSForm.SaveFileDialog1, "all.csv")
            d.On(Of MainForm)(Sub(f) f.Close())
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Dim bsj As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "/BlastStation Jobs/bsj/"
        Dim one() As String = File.ReadAllLines(bsj & "one.csv")
        Assert.Equal("""Query Desc"",""ID"",""Accession"",""Definition"",""Length"",""Score"",""E value"",""Identity (%)""", one(0))
        Assert.StartsWith("""q1"",""gi|9000001|gb|XD000001.1|"",""XD000001"",""Stand-in DNA sequence 1"",", one(1))
        Dim all() As String = File.ReadAllLines(bsj & "all.csv")
        ' All.csv repeats the header once for each of the three queries.
        Assert.Equal(3, all.Count(Function(l) l.StartsWith("""Query Desc""")))
        ' The first field of each data row is the query description, so exactly three distinct
        ' values mean that every query contributed rows.
        Assert.Equal(3, all.Where(Function(l) Not l.StartsWith("""Query Desc""")).Select(Function(l) l.Split(","c)(0)).Distinct().Count())
    End Sub

    <Fact>
    Public Sub PrintoutHasTheGraphPageThenTheTablePages()
        Dim pages As Integer = 0
        ' Counts every PrintPage raised on docToPrint after the handler is attached, across both
        ' the print and the preview.
        Dim counter As New Printing.PrintPageEventHandler(Sub(s, e) pages += 1)
        ' This is the per-user folder where the PDF printer writes its output. Starting one second
        ' back lets a file written at once still count as new.
        Dim spool As String = "/var/spool/cups-pdf/" & Environment.UserName
        Dim started As DateTime = DateTime.Now.AddSeconds(-1)
        Dim printed As Func(Of Boolean) = Function() Directory.Exists(spool) AndAlso
                                               Directory.GetFiles(spool).Any(Function(p) File.GetLastWriteTime(p) > started)
        Dim previewed As Integer
        Using d As New Driver
            d.Trial()
            ' The second query, named "none", is expected to find no hits.
            SearchTests.Submit(d, SearchTests.Query("dna.fasta", 1, 10, 240, "q1") & ">none" & vbLf & "GCTAAAGACAATTACATAACATACACGTCAGCACGAAACTTGTTGGCCCAGTGTGAATCG" & vbLf,
                               Function(f) f.radNCBI, "print")
            d.Answer("Search is completed.", DialogResult.Yes)
            d.On(Of MainForm)(Sub(f) f.mnuFilePrint.PerformClick())
            ' The print dialog is matched as a plain Form. The counter is attached before OK is
            ' pressed so that the printed pages are counted.
            d.On(Of Form)(Sub(f)
                              AddHandler Startup.BSForm.docToPrint.PrintPage, counter
                              Driver.All(Of Button)(f).Find(Function(b) b.Text = "OK").PerformClick()
                          End Sub)
            ' The query with no hits: its graph page, empty, and its table page, with no rows.
            d.On(Of MainForm)(Sub(f)
                                  ' Value 1 selects the query with no hits for the preview.
                                  f.TrackBar1.Value = 1
                                  f.mnuFilePreview.PerformClick()
                              End Sub)
            d.On(Of PrintPreviewDialog)(Sub(f)
                                            ' ToPage is read while the preview is open and is
                                            ' expected to be 2: one graph page and one table page.
                                            previewed = Startup.BSForm.docToPrint.PrinterSettings.ToPage
                                            f.Close()
                                        End Sub)
            d.On(Of MainForm)(Sub(f) f.Close())
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.Equal(2, previewed)
        ' Two pages printed, one counting run before the preview, two pages previewed.
        Assert.Equal(5, pages)
        ' The printer's file can appear after Main returns, so the loop polls up to 50 times at
        ' 200 ms, about 10 seconds in all.
        For i As Integer = 1 To 50
            If printed() Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Assert.True(printed())
    End Sub

    <Fact>
    Public Sub ViewOpensTheReportOfTheQueryShown()
        Dim home As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' A shell script copies the file it is given as its first argument to "viewed" in the home
        ' folder, so the test can read what was opened.
        File.WriteAllText(home & "/browser", "#!/bin/sh" & vbLf & "cat ""$1"" > """ & home & "/viewed""" & vbLf)
        Process.Start("chmod", "+x """ & home & "/browser""").WaitForExit()
        ' The program is expected to open the report through the command named in BROWSER.
        Environment.SetEnvironmentVariable("BROWSER", home & "/browser")
        Using d As New Driver
            Searched(d, "view")
            d.On(Of MainForm)(Sub(f)
                                  ' Selecting query 1 means the report opened should be
                                  ' OUTPUT/1.html.
                                  f.TrackBar1.Value = 1
                                  f.mnuJobView.PerformClick()
                              End Sub)
            ' Once the script has written its copy, the main form is closed to end the run.
            d.When(Function() File.Exists(home & "/viewed"), Sub() Startup.BSForm.Close())
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.Equal(File.ReadAllText(SearchTests.JobDir("view") & "OUTPUT/1.html"), File.ReadAllText(home & "/viewed"))
    End Sub

End Class
