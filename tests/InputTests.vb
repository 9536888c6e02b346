''' <summary>
''' Both tests start the program through Startup.Main with a Driver that takes the trial start, then
''' act on MainForm as a user would and record control states into local flags. The flags are
''' asserted only after the Using block ends and the driver is disposed. The first test checks that
''' DNA input enables the DNA programs and submit, while mixed or invalid data disables submit. The
''' second checks the database list and the genetic code list as the program and machine change.
''' d.Done passes only if every queued step ran without an exception, and it shows the collected
''' message texts on failure.
''' </summary>
Public Class InputTests

    <Fact>
    Public Sub QueryTypeChoosesProgramsAndMixedOrInvalidDataIsRefused()
        Dim dnaPrograms, proteinPrograms, dnaSubmit, mixedSubmit, invalidSubmit As Boolean
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f)
                                  ' The two DNA records, one lowercase and one with a space
                                  ' inside, must still count as DNA for dnaSubmit to hold.
                                  f.tbxSeq.Text = ">q1" & vbLf & "acgtacgtaagg" & vbLf & ">q2" & vbLf & "TTGACC AGTA" & vbLf
                                  dnaPrograms = f.radBlastn_NCBI.Enabled And f.radBlastx_NCBI.Enabled And f.radTblastx_NCBI.Enabled
                                  proteinPrograms = f.radBlastp_NCBI.Enabled Or f.radTblastn_NCBI.Enabled
                                  dnaSubmit = f.btnSubmit_NCBI.Enabled And f.mnuJobSubmit.Enabled
                                  f.tbxSeq.Focus()
                                  f.tbxSeq.Text &= ">p1" & vbLf & "MKWVTFISLLFLFSSAYS" & vbLf
                                  mixedSubmit = f.btnSubmit_NCBI.Enabled
                                  f.cbDbname_NCBI.Focus()
                                  f.tbxSeq.Focus()
                                  f.tbxSeq.Text = ">x" & vbLf & "ACGT123" & vbLf
                                  invalidSubmit = f.btnSubmit_NCBI.Enabled
                                  f.cbDbname_NCBI.Focus()
                                  f.tbxSeq.Text = ""
                                  f.Close()
                              End Sub)
            ' These are queued after the MainForm step, so the mixed-data box must appear before
            ' the invalid-character box.
            d.Answer("DNA and protein data are mixed.", DialogResult.OK)
            d.Answer("Invalid characters for FASTA data exist.", DialogResult.OK)
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.True(dnaPrograms)
        Assert.False(proteinPrograms)
        Assert.True(dnaSubmit)
        Assert.False(mixedSubmit)
        Assert.False(invalidSubmit)
    End Sub

    <Fact>
    Public Sub DatabaseListAndGeneticCodeFollowProgramAndMachine()
        Dim ncbiProtein, ncbiBlastxCode, ebiDna, ebiBlastxCode As Boolean
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f)
                                  f.radBlastp_NCBI.Checked = True
                                  ' Having swissprot without est shows that blastp switched the
                                  ' list to protein databases.
                                  ncbiProtein = f.cbDbname_NCBI.Items.Contains("swissprot") And Not f.cbDbname_NCBI.Items.Contains("est")
                                  f.radBlastx_NCBI.Checked = True
                                  ncbiBlastxCode = f.cbGeneticCode.Visible
                                  ' The genetic code list is read under NCBI blastx and again
                                  ' after radEBIWU; the asserts expect it shown, then hidden.
                                  f.radEBIWU.Checked = True
                                  ebiBlastxCode = f.cbGeneticCode.Visible
                                  f.radBlastn_NCBI.Checked = True
                                  ebiDna = f.cbDbname_NCBI.Items.Contains("embl") And f.cbDbname_NCBI.Visible
                                  f.Close()
                              End Sub)
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.True(ncbiProtein)
        Assert.True(ncbiBlastxCode)
        Assert.False(ebiBlastxCode)
        Assert.True(ebiDna)
    End Sub

End Class
