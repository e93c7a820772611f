' Stores settings in a sectioned text file named after the running assembly with a .cfg extension,
' creating it with a header line when absent. Each instance is bound to one section name given to
' the constructor, and the default Item property reads or writes keys only in that section.
' Section and key names are matched case-insensitively and values are trimmed on reading. Every
' read scans the file from the start and every write rewrites the whole file, so nothing is cached
' between calls.
Option Explicit On

Imports System
Imports System.IO
Imports System.Reflection
Imports System.Collections

Public Class clsConfig
	Private Structure strParam
		Friend item As String
		Friend value As String
	End Structure
	Private Structure strCfg
		Friend Name As String
		Friend Parameter() As strParam
	End Structure
	Private cfgFileName As String
	Private agm As String
	Friend Sub New(ByVal ArgmentName As String)
		' Cuts the assembly path at its last "." and adds ".cfg", so app.exe becomes app.cfg in
		' the same folder.
		Dim ePos As Integer = Assembly.GetExecutingAssembly.Location.LastIndexOf("."c)
		Me.cfgFileName = Assembly.GetExecutingAssembly.Location.Substring(0, ePos) & ".cfg"
		Dim Info As New IO.FileInfo(cfgFileName)

		If Not Info.Exists Then
			Dim fNum As Integer = FreeFile()
			FileOpen(FileNumber:=fNum, FileName:=cfgFileName, Mode:=OpenMode.Output, Access:=OpenAccess.Write)
			PrintLine(fNum, "// WpOp Config File")
			FileClose(fNum)
		End If
		' agm is the section name used by every Item get and set.
		agm = ArgmentName
	End Sub
	Friend ReadOnly Property FileName() As String
		Get
			Return cfgFileName
		End Get
	End Property
	Default Friend Property Item(ByVal ItemName As String) As String
		Get
			Return GetCfg(agm, ItemName)
		End Get
		Set(ByVal Value As String)
			' For the key "patth" only the part before the last backslash is stored, so
			' "dir\file.txt" is saved as "dir".
			If ItemName.ToLower = "patth" Then
				PutCfg(agm, ItemName, Value.Substring(0, Value.LastIndexOf("\"c)))
			Else
				PutCfg(agm, ItemName, Value)
			End If
		End Set
	End Property
	''' <summary>
	''' Collects every key=value pair of the named section in file order, stopping at the next
	''' header; lines without "=" are skipped, and Name and Parameter stay unset when the section is
	''' absent.
	''' </summary>
	Private Function GetCfg(ByVal cfgName As String) As strCfg
		Dim iNum As Integer = 0, nPos As Integer
		Dim fNum As Integer = FreeFile()

		Dim ret As strCfg
		FileOpen(FileNumber:=fNum, FileName:=cfgFileName, Mode:=OpenMode.Input, Access:=OpenAccess.Read, Share:=OpenShare.Shared)
		While Not EOF(fNum)
			Dim buf As String = LineInput(fNum)

			If buf.StartsWith("[") Then
				nPos = buf.IndexOf("]"c)

				If nPos <> -1 Then
					If buf.Substring(1, nPos - 1).ToLower = cfgName.ToLower Then
						ret.Name = cfgName

						While Not EOF(fNum)
							Dim strs() As String, buf2 As String = LineInput(fNum)
							If buf2.StartsWith("[") Then
								FileClose(fNum)
								Return ret
							Else
								strs = buf2.Split(New Char() {"="c}, 2)
								If strs.Length >= 2 Then
									ReDim Preserve ret.Parameter(iNum)
									ret.Parameter(iNum).item = strs(0).Trim
									ret.Parameter(iNum).value = strs(1).Trim
									iNum += 1
								End If
							End If
						End While
					End If
				End If
			End If
		End While
		FileClose(fNum)
		Return ret
	End Function
	''' <summary>
	''' Returns the trimmed value of the first matching key in the first section with that name, or
	''' an empty string when the key or section is missing; the limit of 2 keeps any "=" inside the
	''' value.
	''' </summary>
	Private Function GetCfg(ByVal cfgName As String, ByVal ParamItem As String) As String
		Dim nPos As Integer
		Dim fNum As Integer = FreeFile()

		Dim ret As strCfg
		FileOpen(FileNumber:=fNum, FileName:=cfgFileName, Mode:=OpenMode.Input, Access:=OpenAccess.Read, Share:=OpenShare.Shared)
		While Not EOF(fNum)
			Dim buf As String = LineInput(fNum)

			If buf.StartsWith("[") Then
				nPos = buf.IndexOf("]"c)

				If nPos <> -1 Then
					If buf.Substring(1, nPos - 1).ToLower = cfgName.ToLower Then
						ret.Name = cfgName

						While Not EOF(fNum)
							Dim strs() As String, buf2 As String = LineInput(fNum)
							If buf2.StartsWith("[") Then
								FileClose(fNum)
								Return ""
							Else
								strs = buf2.Split(New Char() {"="c}, 2)
								If strs.Length >= 2 Then
									If strs(0).Trim.ToLower = ParamItem.ToLower Then
										FileClose(fNum)
										Return strs(1).Trim
									End If
								End If
							End If
						End While
					End If
				End If
			End If
		End While
		FileClose(fNum)
		Return ""
	End Function
	Private Sub PutCfg(ByVal cfg As strCfg)
		Dim fIndex As Integer
		Dim fNum As Integer
		Dim lineBuf As String, txts As New ArrayList
		Dim filBuf() As String

		fNum = FreeFile()
		' The whole file is read before it is reopened for Output, because opening for Output
		' empties it.
		FileOpen(FileNumber:=fNum, FileName:=cfgFileName, Mode:=OpenMode.Input, Access:=OpenAccess.Read, Share:=OpenShare.Shared)
		While Not EOF(fNum)
			txts.Add(LineInput(fNum))
		End While
		FileClose(fNum)

		Dim fp As Integer = 0
		Dim i As Integer
		ReDim filBuf(txts.Count - 1)
		For i = 0 To txts.Count - 1
			If txts(i).Chars(0) = "["c Then
				fIndex = txts(i).IndexOf("]"c)
				If fIndex <> -1 Then
					If (txts(i).Substring(1, fIndex - 1)).ToLower = cfg.Name.ToLower Then
						i += 1
						Do
							lineBuf = LineInput(fNum)
							If txts(i).Chars(0) = "["c Then
								i -= 1
								Exit Do
							End If
						Loop
					End If
				End If
			End If
			filBuf(fp) = CType(txts(i), String)
			fp += 1
		Next
		ReDim Preserve filBuf(fp - 1)

		fNum = FreeFile()
		FileOpen(FileNumber:=fNum, _
		 FileName:=cfgFileName, Mode:=OpenMode.Output, _
		 Access:=OpenAccess.Write, Share:=OpenShare.LockWrite)
		Dim buf As String
		For Each buf In filBuf
			PrintLine(fNum, buf)
		Next
		' The section goes after all other kept lines, with spaces around "=", which readers trim.
		PrintLine(fNum, "[" & cfg.Name & "]")
		For i = 0 To cfg.Parameter.Length - 1
			PrintLine(fNum, cfg.Parameter(i).item & " = " & cfg.Parameter(i).value)
		Next
		FileClose(fNum)
	End Sub

	''' <summary>
	''' Sets one key in one section: an existing key line is replaced in place, a missing key is
	''' added at the end of its section, and a missing section is appended with the key.
	''' </summary>
	Private Sub PutCfg(ByVal cfgParam As String, ByVal cfgItem As String, ByVal cfgValue As String)
		Dim fIndex As Integer
		Dim fNum As Integer
		Dim txts As New ArrayList


		fNum = FreeFile()
		FileOpen(FileNumber:=fNum, FileName:=cfgFileName, Mode:=OpenMode.Input, Access:=OpenAccess.Read, Share:=OpenShare.Shared)
		While Not EOF(fNum)
			txts.Add(LineInput(fNum))
		End While
		FileClose(fNum)

		fNum = FreeFile()
		FileOpen(FileNumber:=fNum, FileName:=cfgFileName, Mode:=OpenMode.Output, Access:=OpenAccess.Write, Share:=OpenShare.LockWrite)

		Dim i As Integer = 0, flg As Integer = 0
		Dim strs() As String
		While i < txts.Count
			fIndex = txts(i).IndexOf("]"c)
			' AndAlso keeps Chars and Substring from running on an empty line or a line
			' without "]".
			If (fIndex <> -1) AndAlso (txts(i).Chars(0) = "["c) AndAlso _
			 ((txts(i).Substring(1, fIndex - 1)).ToLower = cfgParam.ToLower) Then
				PrintLine(fNum, txts(i))
				i += 1
				' Reaching the next header means the key was absent, so it is inserted before that
				' header; i is not advanced, so the outer loop copies the header next.
				While i < txts.Count
					If txts(i).StartsWith("[") Then
						PrintLine(fNum, cfgItem & "=" & cfgValue)
						flg = 1
						Exit While
					Else
						strs = txts(i).Split("="c)
						' The item name before "=" is compared trimmed and case-insensitively.
						If strs(0).Trim.ToLower = cfgItem.ToLower Then
							PrintLine(fNum, cfgItem & "=" & cfgValue)
							i += 1
							flg = 1
							Exit While

						Else
							PrintLine(fNum, txts(i))
						End If
					End If
					i += 1
				End While
				' The section ran to the end of the file without the key, so the key becomes the
				' last line.
				If flg = 0 Then
					PrintLine(fNum, cfgItem & "=" & cfgValue)
					flg = 1
				End If
			Else
				PrintLine(fNum, txts(i))
				i += 1
			End If
			If i >= txts.Count Then
				Exit While
			End If
		End While
		' flg is still 0 only when no header matched cfgParam.
		If flg = 0 Then
			PrintLine(fNum, "[" & cfgParam & "]")
			PrintLine(fNum, cfgItem & "=" & cfgValue)
		End If
		FileClose(fNum)
	End Sub


End Class
