' Lets the user choose the font face and size for the fasta, graph and table views of the MainForm
' that owns this form. On load it copies the owner's six font fields into private working copies.
' Each font button opens a FontDialog, and unless the dialog is cancelled, it updates only that
' area's working copy. OK writes all six values back to the owner. The Owner must be set to a
' MainForm before the form loads, because every handler casts it.
Option Strict On
Option Explicit On 
Public Class PreferencesForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Working copies of the owner's font choices, held here until OK so that the picks can be
    ''' discarded.
    ''' </summary>
    Private fastaFontface As String
    Private graphFontface As String
    Private tableFontface As String

    Private fastaFontsize As Integer
    Private graphFontsize As Integer
    Private tableFontsize As Integer

    ''' <summary>
    ''' Fills the working copies that the dialogs and the OK button later read and change.
    ''' </summary>
    Private Sub PreferencesForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fastaFontface = CType(Owner, MainForm).fastaFontface
        fastaFontsize = CType(Owner, MainForm).fastaFontsize

        graphFontface = CType(Owner, MainForm).graphFontface
        graphFontsize = CType(Owner, MainForm).graphFontsize

        tableFontface = CType(Owner, MainForm).tableFontface
        tableFontsize = CType(Owner, MainForm).tableFontsize
    End Sub


    Private Sub btnFastaFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFastaFont.Click
        Dim fd As New FontDialog

        ' Seeds the dialog from the owner's saved values, not from a working copy set by an
        ' earlier pick in this session.
        fd.Font = New System.Drawing.Font(CType(Owner, MainForm).fastaFontface, CType(Owner, MainForm).fastaFontsize)
        ' Limits the sizes the user can select to the range of 6 through 14 points.
        fd.MaxSize = 14
        fd.MinSize = 6
        fd.FontMustExist = True
        fd.AllowVerticalFonts = False
        fd.ShowColor = False
        fd.ShowEffects = False
        fd.FixedPitchOnly = False
        fd.AllowVectorFonts = True

        Dim res As DialogResult = fd.ShowDialog()

        If res = DialogResult.Cancel Then
            Return
        Else
            Me.fastaFontface = fd.Font.Name
            ' CType rounds a fractional point size to the nearest even integer at halves, so 10.5
            ' becomes 10 and 11.5 becomes 12.
            Me.fastaFontsize = CType(fd.Font.Size, Integer)
        End If
    End Sub

    Private Sub btnGraphFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGraphFont.Click
        Dim fd As New FontDialog

        ' Uses the same dialog settings as the fasta button, applied to the graph fields.
        fd.Font = New System.Drawing.Font(CType(Owner, MainForm).graphFontface, CType(Owner, MainForm).graphFontsize)
        fd.MaxSize = 14
        fd.MinSize = 6
        fd.FontMustExist = True
        fd.AllowVerticalFonts = False
        fd.ShowColor = False
        fd.ShowEffects = False
        fd.FixedPitchOnly = False
        fd.AllowVectorFonts = True

        Dim res As DialogResult = fd.ShowDialog()

        If res = DialogResult.Cancel Then
            Return
        Else
            Me.graphFontface = fd.Font.Name
            Me.graphFontsize = CType(fd.Font.Size, Integer)
        End If
    End Sub

    Private Sub btnTableFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTableFont.Click
        Dim fd As New FontDialog

        ' Uses the same dialog settings again, this time for the table fields.
        fd.Font = New System.Drawing.Font(CType(Owner, MainForm).tableFontface, CType(Owner, MainForm).tableFontsize)
        fd.MaxSize = 14
        fd.MinSize = 6
        fd.FontMustExist = True
        fd.AllowVerticalFonts = False
        fd.ShowColor = False
        fd.ShowEffects = False
        fd.FixedPitchOnly = False
        fd.AllowVectorFonts = True

        Dim res As DialogResult = fd.ShowDialog()

        If res = DialogResult.Cancel Then
            Return
        Else
            Me.tableFontface = fd.Font.Name
            Me.tableFontsize = CType(fd.Font.Size, Integer)
        End If
    End Sub

    ''' <summary>
    ''' Copies back all six values. A font that was never changed keeps the value read at load.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        CType(Owner, MainForm).fastaFontface = fastaFontface
        CType(Owner, MainForm).fastaFontsize = fastaFontsize
        CType(Owner, MainForm).graphFontface = graphFontface
        CType(Owner, MainForm).graphFontsize = graphFontsize
        CType(Owner, MainForm).tableFontface = tableFontface
        CType(Owner, MainForm).tableFontsize = tableFontsize
    End Sub

End Class
