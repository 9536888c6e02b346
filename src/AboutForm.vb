Option Strict Off
Option Explicit On
Imports System
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Public Class AboutForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Const registereduser1 As String = "This copy is licensed to"
    Private Const unregistered As String = "Unregistered"
    Private Sub AboutForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim AssemblyInfo As System.Reflection.Assembly
        Dim AssemblyVersion As System.Version
        Dim AssemblyProduct As System.Reflection.AssemblyProductAttribute
        Dim AssemblyCopyright As System.Reflection.AssemblyCopyrightAttribute
        Dim AssemblyDescription As System.Reflection.AssemblyDescriptionAttribute
        AssemblyInfo = System.Reflection.Assembly.GetExecutingAssembly
        AssemblyVersion = AssemblyInfo.GetName.Version
        Dim AssemblyVersionString As String = System.Convert.ToString(AssemblyVersion)
        Dim versionRegex As New Regex("(?<major>\d+)\.(?<minor>\d+)\.\d+\.\d+")
        Dim m As Match = versionRegex.Match(AssemblyVersionString)
        AssemblyVersionString = (m.Groups("major")).Value + "." + (m.Groups("minor")).Value
        AssemblyProduct = _
        CType(System.Attribute.GetCustomAttribute(System.Reflection.Assembly.GetExecutingAssembly, _
                                                  GetType(System.Reflection.AssemblyProductAttribute)), _
                                                  System.Reflection.AssemblyProductAttribute)
        Dim AssemblyProductString As String = AssemblyProduct.Product
        AssemblyDescription = _
CType(System.Attribute.GetCustomAttribute(System.Reflection.Assembly.GetExecutingAssembly, _
                                          GetType(System.Reflection.AssemblyDescriptionAttribute)), _
                                          System.Reflection.AssemblyDescriptionAttribute)
        Dim AssemblyDescriptionString As String = AssemblyDescription.Description
        lblVersion.Text = AssemblyProductString + " version " + AssemblyVersionString + " " + AssemblyDescriptionString
        AssemblyCopyright = _
        CType(System.Attribute.GetCustomAttribute(System.Reflection.Assembly.GetExecutingAssembly, _
                                                  GetType(System.Reflection.AssemblyCopyrightAttribute)), _
                                                  System.Reflection.AssemblyCopyrightAttribute)
        Dim AssemblyCopyrightString As String = AssemblyCopyright.Copyright
        lblCopyright.Text = AssemblyCopyrightString
        Dim lkey As RegistryKey
        ' When the key is missing, lblUser keeps whatever text it already had.
        lkey = Registry.CurrentUser.OpenSubKey("Software\BraviRa\BlastStation2\License", False)
        'Get the value of the "User" name key from the License key
        If Not (lkey Is Nothing) Then
            Dim sValue1 As String
            sValue1 = CStr(lkey.GetValue("User", ""))
            lkey.Close()
            ' The "" default makes a missing User value behave like an empty one, which leaves the
            ' label unchanged.
            If sValue1 <> "" Then
                lblUser.Text = sValue1
            End If
        End If
        'Get the value of the "Code" key from the License key
        Dim EncodedKey As String
        Dim CodeEmail As String
        ' The key is opened again because the first handle was closed right after reading User.
        lkey = Registry.CurrentUser.OpenSubKey("Software\BraviRa\BlastStation2\License", False)
        If Not (lkey Is Nothing) Then
            EncodedKey = CType(lkey.GetValue("Code", ""), String)
            CodeEmail = CType(lkey.GetValue("Email", ""), String)
            Dim licenseKeyDecode As New LicenseKeyDecode()
            Dim decodedKey As String = licenseKeyDecode.Decode(False, EncodedKey, CodeEmail)
            ' The decoded value must split on "/" into at least three parts. The first part moves
            ' to the end, so "A/B/C" is shown as "B/C/A".
            Dim dateParts() As String = Split(decodedKey, "/")
            decodedKey = dateParts(1) + "/" + dateParts(2) + "/" + dateParts(0)
            lblValidDate.Text = decodedKey
        End If
    End Sub

    Private Sub LinkLabel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabel1.Click
        ' This line will cause the LinkLabel control to change the color of 
        ' the link to indicate that the link has been visited. 
        Me.LinkLabel1.LinkVisited = True
        ' Here's the code that sends the e-mail. The string is a URL, so 
        ' Windows automatically creates and sends an email.'
        MainForm.OpenDocument("mailto:support@product-help.example?subject=Questions")
    End Sub

#End Region
End Class
