Option Strict Off
Option Explicit On 
Public Class LicenseKeyGen
	Private keystr As String = "AE5PBQW8CUDZ2FSGTHVYJRK7M9N3X46"
	Private start_2nd As String = "PEV2"
	Private yearstr As String = "AE5PBQW8CUDZ2FSGTHVYJRK7M9N3X46"
	Private monthstr As String = "AE5PBQW8CUDZ2FSGTHVYJRK7M9N3X46AE5PBQW8CUDZ2FSGTHVYJRK7M9N3X46"
	Private daystr As String = "6BUCYDS3E8FG7HJRKM5NPWQTVXZ2A496BUCYDS3E8FG7HJRKM5NPWQTVXZ2A49"

	''' <summary>
	''' Builds a key of three groups joined by dashes: four date characters, four characters from
	''' the serial number, and four from the email mixed with the first two date characters.
	''' LicenseKeyDecode reads these back at fixed positions: 1 to 3 for the date and 10 onward for
	''' the email group.
	''' </summary>
	Public Function GetKey(ByVal PlusFlag As Boolean, _
	ByVal email As String, ByVal serialstr As String, _
	ByVal y As Integer, ByVal m As Integer, _
	ByVal d As Integer) As String
		Dim temp As Integer
		Dim c1 As Char
		Dim c2 As Char
		Dim kt_month As Integer
		Dim kt2 As Integer = 0
		Dim kt_day As Integer
		Dim total As Integer = 0
		Dim i As Integer = 0
		Dim key As String
		' Convert.ToInt16 throws on text that is not a number or lies outside the Int16 range.
		Dim serialnum As Integer = Convert.ToInt16(serialstr)
		Dim kt3 As Integer

		email = email.ToUpper
		Dim str1 As String = ""

		' Example for 2010/3/15: the first character comes from index (2010+3+15) mod 30 = 18,
		' then yearstr index 5, monthstr index 2+5 = 7 and daystr index 14+5 = 19. A year before
		' 2005 gives a negative index and throws.
		str1 = yearstr(((y + m) + d) Mod 30) & _
		yearstr(y - 2005) & _
		monthstr(m - 1 + (y - 2005)) & _
		daystr(d - 1 + (y - 2005))

		Dim str2 As String = ""

		kt_month = keystr.Length
		temp = 0

		Dim Ctmp2 As Integer

		' Reads start_2nd as a number in base keystr.Length (31), each character worth its
		' position in keystr.
		For Ctmp2 = 0 To start_2nd.Length - 1
			temp = (keystr.IndexOf(start_2nd.Chars(Ctmp2)) + (temp * kt_month))
		Next
		Dim kt() As Integer
		ReDim kt(3)

		' The serial plus that offset is written as four base-31 digits, most significant first.
		' Higher digits beyond four are dropped.
		kt3 = serialnum + temp
		Dim Ctmp3 As Integer

		For Ctmp3 = 3 To 0 Step -1
			kt(Ctmp3) = kt3 Mod kt_month
			kt3 = kt3 \ kt_month
		Next

		Dim Ctmp4 As Integer

		For Ctmp4 = 0 To 3
			str2 = (str2 & keystr.Chars(kt(Ctmp4)))
		Next

		Dim str3 As String = ""

		' PlusFlag swaps which date character seeds the sum and which is added once per round, so
		' the two kinds of key give different third groups.
		If (PlusFlag = False) Then
			c1 = str1.Chars(0)
			c2 = str1.Chars(1)
		Else
			c1 = str1.Chars(1)
			c2 = str1.Chars(0)
		End If

		Dim Ctmp1 As Integer
		For Ctmp1 = 0 To 3
			Dim Ctmp5 As Integer
			For Ctmp5 = 0 To email.Length-1
				' kt2 carries over between the four rounds, and the character each round picks
				' becomes the next c1.
				kt2 += (CType(Convert.ToInt16(c1) + Convert.ToInt16(email.Chars(Ctmp5)), Short))
			Next
			kt2 += Convert.ToInt16(c2)
			str3 = (str3 & keystr.Chars(kt2 Mod keystr.Length))
			c1 = keystr.Chars(kt2 Mod keystr.Length)
		Next
		key = String.Concat(New Object() {str1, "-", str2, "-", str3})
		Return key
	End Function
End Class

Public Class LicenseKeyDecode
	Public Const trialFlag As String = "1"
	Public Const invaliddate As String = "1970/01/01"
	Private keystr As String = "AE5PBQW8CUDZ2FSGTHVYJRK7M9N3X46"
	Private start_2nd As String = "PEV2"
	Private yearstr As String = "AE5PBQW8CUDZ2FSGTHVYJRK7M9N3X46"
	Private monthstr As String = "AE5PBQW8CUDZ2FSGTHVYJRK7M9N3X46AE5PBQW8CUDZ2FSGTHVYJRK7M9N3X46"
	Private daystr As String = "6BUCYDS3E8FG7HJRKM5NPWQTVXZ2A496BUCYDS3E8FG7HJRKM5NPWQTVXZ2A49"

	''' <summary>
	''' Returns the date as "y/m/d" text, or invaliddate when a date character is not in its table
	''' or the email group does not match.
	''' </summary>
	Public Function Decode(ByVal PlusFlag As Boolean, _
		ByVal key As String, ByVal email As String) As String
		Dim c1 As Char
		Dim c2 As Char
		Dim z1 As Integer
		Dim z2 As Integer
		Dim z3 As Integer
		Dim retval As String = invaliddate
		Dim total As Integer = 0
		Dim test As String
		Dim y As Integer = Me.yearstr.IndexOf(key.Chars(1))
		Dim year As Integer
		If (y >= 0) Then
			year = y + 2005
		Else
			Return retval
		End If
		Dim m As Integer = Me.monthstr.IndexOf(key.Chars(2))
		Dim month As Integer
		If (m >= 0) Then
			' Example: in 2035, month 12 is written from index 41. IndexOf finds the same
			' character at 10, giving 11 - 30 = -19, so the LastIndexOf result of 41 is used
			' instead, giving 42 - 30 = 12.
			month = (m + 1) - (year - 2005)
			If (month <= 0) Then
				month = (Me.monthstr.LastIndexOf(key.Chars(2)) + 1) - (year - 2005)
			End If
		Else
			Return retval
		End If

		Dim d As Integer = Me.daystr.IndexOf(key.Chars(3))
		Dim day As Integer
		If (d >= 0) Then
			day = (d + 1) - (year - 2005)
			If (day <= 0) Then
				day = (Me.daystr.LastIndexOf(key.Chars(3)) + 1) - (year - 2005)
			End If
		Else
			Return retval
		End If
		' A trial key has trialFlag in place of its first date character and skips the email
		' check.
		If key(0) = LicenseKeyDecode.trialFlag Then
			Return year & "/" & month & "/" & day
		End If

		'license key
		email = email.ToUpper
		test = ""

		' The email group is rebuilt from the key's own first two characters, so it matches only
		' when the email given is the one used to build the key.
		If (PlusFlag = False) Then
			c1 = key.Chars(0)
			c2 = key.Chars(1)
		Else
			c1 = key.Chars(1)
			c2 = key.Chars(0)
		End If

		Dim i As Integer
		Dim j As Integer
		For i = 0 To 3
			For j = 0 To email.Length-1
				total += (CType(Convert.ToInt16(c1) + Convert.ToInt16(email.Chars(j)), Short))
			Next
			total += Convert.ToInt16(c2)
			test = (test & keystr.Chars(total Mod keystr.Length))
			c1 = keystr.Chars(total Mod keystr.Length)
		Next
		' Substring(10) is the group after the second dash. A key shorter than ten characters
		' throws here.
		If (test = key.Substring(10)) Then
		 	retval = year & "/" & month & "/" & day
		End If
		Return retval
	End Function
End Class
