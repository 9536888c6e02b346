Imports System.Reflection

''' <summary>
''' Answers the program's modal dialogs from a WinForms timer, in the order the steps were given,
''' as a user would. A dialog that no step expects is closed after the time limit, so a test fails
''' instead of hanging.
''' </summary>
Public Class Driver
    Implements IDisposable

    Private ReadOnly steps As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private WithEvents ticker As New Timer With {.Interval = 100}
    Private ReadOnly started As DateTime = DateTime.Now
    Public ReadOnly Messages As New List(Of String)
    Public LimitSeconds As Integer = 120

    Public Sub New()
        ticker.Start()
    End Sub

    ''' <summary>Runs action on the next shown form of type T.</summary>
    Public Function [On](Of T As Form)(ByVal action As Action(Of T)) As Driver
        steps.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) TypeOf f Is T, Sub(f) action(CType(f, T))))
        Return Me
    End Function

    ''' <summary>Closes the next message box whose text holds part with the given answer.</summary>
    Public Function Answer(ByVal part As String, ByVal result As DialogResult) As Driver
        steps.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) MessageText(f) IsNot Nothing AndAlso MessageText(f).Contains(part),
            Sub(f) f.DialogResult = result))
        Return Me
    End Function

    ''' <summary>Runs action once condition holds (checked on every tick).</summary>
    Public Function [When](ByVal condition As Func(Of Boolean), ByVal action As Action) As Driver
        steps.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) condition(), Sub(f) action()))
        Return Me
    End Function

    ''' <summary>The start of a trial user: Try on the reminder, Yes to "Start anyway?".</summary>
    Public Function Trial() As Driver
        [On](Of ReminderForm)(Sub(f) f.btnTry.PerformClick())
        Return Answer("Start anyway?", DialogResult.Yes)
    End Function

    ''' <summary>Types name into the shown file dialog and presses its Open or Save button.</summary>
    Public Function FileDialog(ByVal dialog As Func(Of FileDialog), ByVal name As String) As Driver
        steps.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) CType(Field(dialog(), "openSaveButton"), Button).FindForm() Is f,
            Sub(f)
                CType(Field(dialog(), "fileNameComboBox"), ComboBox).Text = name
                CType(Field(dialog(), "openSaveButton"), Button).PerformClick()
            End Sub))
        Return Me
    End Function

    ''' <summary>Picks a size in the shown font dialog and presses OK.</summary>
    Public Function FontSize(ByVal size As String) As Driver
        steps.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) All(Of ListBox)(f).Exists(Function(l) l.Items.Contains(size)),
            Sub(f)
                All(Of ListBox)(f).Find(Function(l) l.Items.Contains(size)).SelectedItem = size
                All(Of Button)(f).Find(Function(b) b.Text = "OK").PerformClick()
            End Sub))
        Return Me
    End Function

    Public Shared Function Field(ByVal o As Object, ByVal name As String) As Object
        Return o.GetType().BaseType.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function

    Public Shared Function All(Of T As Control)(ByVal root As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each c As Control In root.Controls
            If TypeOf c Is T Then found.Add(CType(c, T))
            found.AddRange(All(Of T)(c))
        Next
        Return found
    End Function

    ''' <summary>The text of a message box, Nothing for any other form.</summary>
    Public Shared Function MessageText(ByVal f As Form) As String
        Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If field Is Nothing Then Return Nothing
        Return CStr(field.GetValue(f))
    End Function

    Private failed As Boolean

    ''' <summary>Every step ran, and none failed.</summary>
    Public ReadOnly Property Done As Boolean
        Get
            Return steps.Count = 0 And Not failed
        End Get
    End Property

    Private Sub ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles ticker.Tick
        Dim shown As New List(Of Form)
        For Each f As Form In Application.OpenForms
            If f.Visible Then shown.Add(f)
        Next
        For Each f As Form In shown
            Dim text As String = MessageText(f)
            If text IsNot Nothing AndAlso Not Messages.Contains(text) Then Messages.Add(text)
        Next
        ' Only the newest form shown takes a step, as only the topmost dialog takes a user's input.
        If steps.Count > 0 AndAlso shown.Count > 0 AndAlso steps(0).Key(shown(shown.Count - 1)) Then
            Dim act As Action(Of Form) = steps(0).Value
            steps.RemoveAt(0)
            ' Run after this tick, so a dialog the action opens gets its own ticks.
            shown(shown.Count - 1).BeginInvoke(New Action(Of Form)(Sub(f)
                                                                       Try
                                                                           act(f)
                                                                       Catch ex As Exception
                                                                           failed = True
                                                                           Messages.Add(ex.ToString())
                                                                       End Try
                                                                   End Sub), shown(shown.Count - 1))
            Return
        End If
        If (DateTime.Now - started).TotalSeconds > LimitSeconds Then
            For Each f As Form In shown
                If f.Modal Then f.DialogResult = DialogResult.Cancel Else f.Close()
            Next
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ticker.Stop()
        ticker.Dispose()
    End Sub
End Class
