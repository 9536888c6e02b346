Imports Microsoft.Win32

''' <summary>
''' Drives the application's real startup from end to end: each test queues form handlers and
''' message-box answers on a Driver, then runs Startup.Main with no arguments. The handlers read
''' labels and click buttons in the order the forms are expected to open, and the last one closes
''' MainForm. Done and Messages then report whether every scripted step ran. After that, each test
''' checks what startup left behind, either in the current user's registry under
''' MainForm.license_registry or in a file written by the script set as BROWSER.
''' </summary>
Public Class StartupTests

    ''' <summary>The first start, with the user's proxy set for each protocol.</summary>
    <Fact>
    Public Sub FirstStartGivesFourteenDayTrialAndMainWindow()
        Dim reminder As String = Nothing
        Dim tab As String = Nothing
        Dim settings As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings")
        ' Any existing proxy value is kept as the http entry and an ftp entry is put in front of
        ' it, so with no prior value the setting ends with an empty "http=".
        settings.SetValue("ProxyServer", "ftp=127.0.0.1:1;http=" & CStr(settings.GetValue("ProxyServer")))
        Using d As New Driver
            ' The reminder text is captured before Try is clicked, because the form is gone once
            ' startup moves on.
            d.On(Of ReminderForm)(Sub(f)
                                      reminder = f.lblReminder.Text
                                      f.btnTry.PerformClick()
                                  End Sub)
            d.Answer("Start anyway?", DialogResult.Yes)
            d.On(Of MainForm)(Sub(f)
                                  tab = f.TabControl1.SelectedTab.Text
                                  f.Close()
                              End Sub)
            Startup.Main(New String() {})
            ' Messages goes into the failure text, so a run that misses a step shows what the
            ' Driver logged.
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.Contains("free for 14 days", reminder)
        Assert.Equal("Data Input", tab)
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(MainForm.license_registry)
        Dim code As String = CStr(key.GetValue("Code"))
        ' A trial code starts with the character 1, and decoding it with the stored Email must
        ' give an end date fourteen days from now in yyyy/M/d form.
        Assert.Equal("1"c, code(0))
        Dim ends As String = New LicenseKeyDecode().Decode(False, code, CStr(key.GetValue("Email")))
        Assert.Equal(DateTime.Now.AddDays(14).ToString("yyyy/M/d"), ends)
    End Sub

    <Fact>
    Public Sub MadeUpKeyLeavesTrialInPlace()
        Dim register As Action(Of RegisterForm) = Sub(f)
                                                      f.txtName.Text = "A User"
                                                      f.txtEmail.Text = "user@example.org"
                                                      f.txtLicense.Text = "ABCD-EFGH-JKLM"
                                                      f.btnOK.PerformClick()
                                                  End Sub
        Dim helpShown As Boolean = False
        Using d As New Driver
            ' The same register handler is queued twice, once after the reminder and once from the
            ' Help menu.
            d.On(Of ReminderForm)(Sub(f) f.btnRegister.PerformClick())
            d.On(register)
            d.Answer("Start anyway?", DialogResult.Yes)
            d.On(Of MainForm)(Sub(f)
                                  ' Register is still offered under Help, since the trial was
                                  ' never replaced.
                                  helpShown = f.HelpMenuItem.MenuItems.Contains(f.mnuHelpRegister)
                                  f.mnuHelpRegister.PerformClick()
                              End Sub)
            d.On(register)
            d.On(Of MainForm)(Sub(f) f.Close())
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.True(helpShown)
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(MainForm.license_registry)
        ' The code still starts with 1 and User is empty, so the made-up key was not stored on
        ' either attempt.
        Assert.Equal("1"c, CStr(key.GetValue("Code"))(0))
        Assert.Equal("", CStr(key.GetValue("User")))
    End Sub

    <Fact>
    Public Sub AboutSupportLinkOpensTheMailProgram()
        Dim home As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' The script writes its first argument to the opened file, and the test expects the link's
        ' launch to go through it.
        IO.File.WriteAllText(home & "/browser", "#!/bin/sh" & vbLf & "echo ""$1"" > """ & home & "/opened""" & vbLf)
        Process.Start("chmod", "+x """ & home & "/browser""").WaitForExit()
        Environment.SetEnvironmentVariable("BROWSER", home & "/browser")
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f) f.mnuHelpAbout.PerformClick())
            ' LinkLabel has no PerformClick, so its protected OnClick is invoked through
            ' reflection.
            d.On(Of AboutForm)(Sub(f) f.LinkLabel1.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                                   .Invoke(f.LinkLabel1, New Object() {EventArgs.Empty}))
            ' The About form is closed only once the opened file exists, since the launch runs in
            ' another process.
            d.When(Function() IO.File.Exists(home & "/opened"), Sub() Application.OpenForms.OfType(Of AboutForm)().First().Close())
            d.On(Of MainForm)(Sub(f) f.Close())
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        ' Trim drops the newline that echo adds.
        Assert.Equal("mailto:support@product-help.example?subject=Questions", IO.File.ReadAllText(home & "/opened").Trim())
    End Sub

End Class
