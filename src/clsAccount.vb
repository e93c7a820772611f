' Loads mail account settings from a sectioned text file into accs, lets callers read, replace,
' add and delete accounts by title, and writes them all back on Close. The constructor reads the
' file directly when its first line is the plain header. Otherwise it runs DecryptFile into a temp
' file and reads that instead. Close rewrites the whole file from accs through a temp file, using
' EncryptFile when EncFlag is set. It then sets accs to Nothing, so lookups after Close give
' Nothing or empty values until a new instance loads the file.
Option Explicit On
Option Strict On
Option Compare Binary

Imports System.IO

Public Class clsAccount
	''' <summary>
	''' Each member's value is the index of the same name in ParamName, so a key found at position i
	''' is cast to Param to pick the field.
	''' </summary>
	Private Enum Param
		UserName
		Password
		MailAddress
		POP3
		SMTP
		TemplateFile
		LogFile
		LogEnabled
		MailDeposit
		SendAfterRecive
	End Enum
	Private ParamName() As String = {"UserName", "Password", "MailAddress", "POP3", "SMTP", _
						"TemplateFile", "LogFile", "LogEnabled", "MailDeposit", "SendAfterRecive"}
	Private accFileName As String
	''' <summary>
	''' One element per [Title] section, in file order; Nothing until a section is read or an
	''' account is set.
	''' </summary>
	Private accs() As strAccount


	Friend Sub New(ByVal FileName As String)
		Dim tempFileName As String = ""

		accFileName = FileName

		Dim info As New FileInfo(accFileName)
		' A missing file leaves accs as Nothing, which the properties treat as having no accounts.
		If info.Exists = True Then
			Dim cnt As Integer = 0, AccNum As Integer
			Dim fNum As Integer = FreeFile()
			FileOpen(FileNumber:=fNum, FileName:=accFileName, Mode:=OpenMode.Input, Access:=OpenAccess.Read, Share:=OpenShare.Shared)
			' This read consumes the header line, so the loop starts after it; a decrypted temp
			' file's header is ignored later because it comes before any section.
			If LineInput(FileNumber:=fNum) <> "// Account File" Then
				FileClose(fNum)
				tempFileName = IO.Path.GetTempFileName
				DecryptFile(accFileName, tempFileName, EncKey)
				fNum = FreeFile()
				FileOpen(FileNumber:=fNum, FileName:=tempFileName, Mode:=OpenMode.Input, Access:=OpenAccess.Read, Share:=OpenShare.Shared)
			End If

			' AccNum stays -1 until the first section header, so key lines before any section are
			' ignored.
			AccNum = -1
			Do While Not EOF(fNum)
				Dim buf As String = LineInput(fNum)
				If buf.StartsWith("[") Then
					Dim fIndex As Integer = buf.IndexOf("]"c)
					If fIndex <> -1 Then
						' Takes the text between "[" and the first "]", so for "[Home]" fIndex is
						' 5 and the title is "Home"; duplicate titles become separate elements.
						Dim accTitle As String = buf.Substring(1, fIndex - 1)
						ReDim Preserve accs(cnt)
						accs(cnt).Title = accTitle
						AccNum = cnt
						cnt += 1
					End If
				ElseIf AccNum > -1 Then
					Dim strs() As String = buf.Split(New Char() {"="c}, 2)
					Dim i As Integer
					' When no name matches, i ends at ParamName.Length, which matches no Case, so
					' the line is skipped like any key without a Case below.
					For i = 0 To ParamName.Length - 1
						If strs(0) = ParamName(i) Then
							Exit For
						End If
					Next
					Select Case CType(i, Param)
						Case Param.UserName : accs(AccNum).UserName = strs(1).Trim
						Case Param.Password : accs(AccNum).Password = strs(1).Trim
						Case Param.MailAddress : accs(AccNum).MailAddress = strs(1).Trim
						Case Param.POP3 : accs(AccNum).POP3 = strs(1).Trim
						Case Param.SMTP : accs(AccNum).SMTP = strs(1).Trim

						' CBool parses the "True"/"False" text that Close writes with ToString.
						Case Param.MailDeposit : accs(AccNum).MailDeposit = CBool(strs(1).Trim)
						Case Param.SendAfterRecive : accs(AccNum).SendAfterRecive = CBool(strs(1).Trim)
					End Select
				End If
			Loop
			FileClose(fNum)

			' A temp copy exists only when DecryptFile was needed, and it is removed once read.
			If tempFileName <> "" Then
				Dim finf As New FileInfo(tempFileName)
				If finf.Exists Then
					Kill(tempFileName)
				End If
			End If
		End If
	End Sub
	Friend Sub Close()
		' With nothing loaded, the file on disk is left unchanged.
		If accs Is Nothing Then Exit Sub

		' Lines are built in a temp file first, so accFileName is replaced by EncryptFile or
		' FileCopy only after every line is written.
		Dim tempFileName As String = System.IO.Path.GetTempFileName
		Dim wNum As Integer = FreeFile()
		FileOpen(FileNumber:=wNum, FileName:=tempFileName, Mode:=OpenMode.Output, Access:=OpenAccess.Write)

		' Writing the plain header lets the constructor tell an unencrypted file apart.
		PrintLine(wNum, "// Account File")
		Dim cnt As Integer
		For cnt = 0 To accs.Length - 1
			PrintLine(wNum, "[" & accs(cnt).Title & "]")
			Dim i As Integer
			' Keys are written in ParamName order as Key=Value without spaces; names without a
			' Case produce no line.
			For i = 0 To ParamName.Length - 1
				Select Case CType(i, Param)
					Case Param.UserName : _
					 PrintLine(wNum, ParamName(i) & "=" & accs(cnt).UserName)
					Case Param.Password : _
					 PrintLine(wNum, ParamName(i) & "=" & accs(cnt).Password)
					Case Param.MailAddress : _
					 PrintLine(wNum, ParamName(i) & "=" & accs(cnt).MailAddress)
					Case Param.POP3 : _
					 PrintLine(wNum, ParamName(i) & "=" & accs(cnt).POP3)
					Case Param.SMTP : _
					 PrintLine(wNum, ParamName(i) & "=" & accs(cnt).SMTP)

					Case Param.MailDeposit : _
					 PrintLine(wNum, ParamName(i) & "=" & accs(cnt).MailDeposit.ToString)
					Case Param.SendAfterRecive : _
					 PrintLine(wNum, ParamName(i) & "=" & accs(cnt).SendAfterRecive.ToString)

				End Select
			Next
		Next
		FileClose(wNum)

		If EncFlag Then
			EncryptFile(tempFileName, accFileName, EncKey)
		Else
			FileCopy(tempFileName, accFileName)
		End If
		Dim info As New FileInfo(tempFileName)
		If info.Exists = True Then
			Kill(tempFileName)
		End If
		' Clearing accs makes a second Close return at once.
		accs = Nothing
	End Sub

	Friend ReadOnly Property Accounts() As strAccount()
		Get
			Return accs
		End Get
	End Property
	''' <summary>
	''' Get returns the first account whose Title equals the argument exactly, or a new empty
	''' strAccount. Set replaces the first match or appends Value; matching uses the Title argument,
	''' while the stored element keeps Value's own Title.
	''' </summary>
	Default Friend Property Account(ByVal Title As String) As strAccount
		Get
			If accs Is Nothing Then Return New strAccount
			For Each buf As strAccount In accs
				If buf.Title = Title Then
					Return buf
				End If
			Next
			Return New strAccount
		End Get
		Set(ByVal Value As strAccount)
			If accs Is Nothing Then
				ReDim accs(0)
				accs(0) = Value
			Else
				For i As Integer = 0 To accs.Length - 1
					If accs(i).Title = Title Then
						accs(i) = Value
						Exit Property
					End If
				Next
				Dim e As Integer = accs.Length
				ReDim Preserve accs(e)
				accs(e) = Value
			End If
		End Set
	End Property
	''' <summary>
	''' Each lookup below scans accs in order and returns the first exact title match; unknown
	''' titles and an empty store give Nothing.
	''' </summary>
	Friend ReadOnly Property UserName(ByVal Title As String) As String
		Get
			If accs Is Nothing Then Return Nothing
			For Each buf As strAccount In accs
				If buf.Title = Title Then
					Return buf.UserName
				End If
			Next
			Return Nothing
		End Get
	End Property
	Friend ReadOnly Property Password(ByVal Title As String) As String
		Get
			If accs Is Nothing Then Return Nothing
			For Each buf As strAccount In accs
				If buf.Title = Title Then
					Return buf.Password
				End If
			Next
			Return Nothing
		End Get
	End Property
	Friend ReadOnly Property MailAddress(ByVal Title As String) As String
		Get
			If accs Is Nothing Then Return Nothing
			For Each buf As strAccount In accs
				If buf.Title = Title Then
					Return buf.MailAddress
				End If
			Next
			Return Nothing
		End Get
	End Property
	Friend ReadOnly Property POP3(ByVal Title As String) As String
		Get
			If accs Is Nothing Then Return Nothing
			For Each buf As strAccount In accs
				If buf.Title = Title Then
					Return buf.POP3
				End If
			Next
			Return Nothing
		End Get
	End Property
	Friend ReadOnly Property SMTP(ByVal Title As String) As String
		Get
			If accs Is Nothing Then Return Nothing
			For Each buf As strAccount In accs
				If buf.Title = Title Then
					Return buf.SMTP
				End If
			Next
			Return Nothing
		End Get
	End Property
	''' <summary>
	''' For a Boolean, Return Nothing yields False, so a missing account reads the same as a False
	''' setting.
	''' </summary>
	Friend ReadOnly Property MailDeposit(ByVal Title As String) As Boolean
		Get
			If accs Is Nothing Then Return Nothing
			For Each buf As strAccount In accs
				If buf.Title = Title Then
					Return buf.MailDeposit
				End If
			Next
			Return Nothing
		End Get
	End Property
	Friend ReadOnly Property SendAfterRecive(ByVal Title As String) As Boolean
		Get
			If accs Is Nothing Then Return Nothing
			For Each buf As strAccount In accs
				If buf.Title = Title Then
					Return buf.SendAfterRecive
				End If
			Next
			Return Nothing
		End Get
	End Property

	Friend ReadOnly Property AllAccountTitle() As String()
		Get
			' Titles come back in file or insertion order; Nothing when no accounts are loaded.
			If accs Is Nothing Then Return Nothing
			Dim ret(accs.Length - 1) As String
			Dim i As Integer
			For i = 0 To (accs.Length - 1)
				ret(i) = accs(i).Title
			Next
			Return ret
		End Get
	End Property
	''' <summary>
	''' Removes every account with that title and returns how many were removed. When none
	''' remain, accs is left empty, so Close writes a file without accounts.
	''' </summary>
	Friend Function DeleteAccount(ByVal AccountTitle As String) As Integer
		' Works on a clone so accs can be rebuilt; the count removed is the old length minus those
		' kept, e.g. three accounts with one match give 3 - 2 = 1.
		Dim tacc() As strAccount = CType(accs.Clone, strAccount())
		accs = New strAccount() {}

		Dim i As Integer = 0, ret As Integer
		For Each buf As strAccount In tacc
			If buf.Title <> AccountTitle Then
				ReDim Preserve accs(i)
				accs(i) = buf
				i += 1
			End If
		Next
		ret = tacc.Length - i
		Return ret
	End Function
	Friend ReadOnly Property FileName() As String
		Get
			Return accFileName
		End Get
	End Property
End Class
