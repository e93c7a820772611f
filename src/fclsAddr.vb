' Shows and edits the shared AddressBook list of strAddBook records. It adds a record through the
' fclsEditAdd dialog, deletes the selected rows, and imports or exports the list as CSV. When the
' form closes, it saves the list to AddBookFile. Every change ends in subDispList, which rebuilds
' the list view with 1-based row numbers in the first column. subDel reads those numbers to find
' each record's position in AddressBook. Import and export both start in the folder stored under
' the "Path" key of the "AddressBook" config section.
Option Explicit On
Imports System.IO
Partial Public Class fclsAddr
    ''' <summary>
    ''' The values must match the toolbar button order: Create is index 0 and Delete is index 1.
    ''' ToolBar1_ButtonClick compares them against the clicked button's index.
    ''' </summary>
    Private Enum btn
        Create
        Delete
    End Enum

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    ''' <summary>
    ''' A cancelled dialog returns before AddressBook is touched. Otherwise the three entered fields
    ''' are copied into a new record, which is appended at the end of the list.
    ''' </summary>
    Private Sub subNew()
        Dim mFrm As New fclsEditAdd

        mFrm.ShowDialog()

        If mFrm.CancelFlag Then
            mFrm.Dispose()
            mFrm = Nothing
            Exit Sub
        End If
        Dim addr As strAddBook
        addr.MailAddress = mFrm.MailAddress
        addr.AddName = mFrm.AddName
        addr.TelNum = mFrm.TelNum
        mFrm.Dispose()
        AddressBook.Add(addr)

        '表示更新
        subDispList()
    End Sub
    Private Sub subDel()
        If Me.ListView1.SelectedItems.Count = 0 Then Exit Sub

        ' Works from the last selected row back to the first. For example, with rows 2 and 5
        ' selected, index 4 is removed before index 1, so the first removal does not shift the
        ' position of the second.
        For ii As Integer = Me.ListView1.SelectedItems.Count - 1 To 0 Step -1
            ' Column 0 holds the row number written by subDispList, so subtracting 1 gives the
            ' record's index in AddressBook.
            Dim idx As Integer = CInt(Me.ListView1.SelectedItems(ii).SubItems(0).Text) - 1
            AddressBook.RemoveAt(idx)
        Next

        subDispList()
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Select Case Me.ToolBar1.Buttons.IndexOf(e.Button)
            Case btn.Create
                subNew()

            Case btn.Delete
                subDel()
        End Select

        System.GC.Collect()
    End Sub

    Private Sub fclsAddr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        subDispList()
    End Sub
    ''' <summary>
    ''' When AddressBook already has records, the user must confirm first, because the import
    ''' replaces the whole list.
    ''' </summary>
    Private Sub subInPort()
        If AddressBook.Count > 0 Then
            ' Any answer other than Yes leaves the current list untouched.
            If MsgBox("アドレス帳のインポートを実行すると、現在の内容がなくなりますがよろしいですか？", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
        End If

        Dim cnf As New clsConfig("AddressBook")
        Dim mCH As Integer
        Dim tmpStr As String

        tmpStr = cnf("Path")

        If tmpStr <> "" Then
            OpenFileDialog1.Reset()
            Me.OpenFileDialog1.InitialDirectory = tmpStr
        End If

        Me.OpenFileDialog1.Title = "アドレス帳インポート"
        Me.OpenFileDialog1.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*"
        Me.OpenFileDialog1.FilterIndex = 1

        If tmpStr <> "" Then Me.OpenFileDialog1.InitialDirectory = tmpStr
        If Me.OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Saves only the folder part of the chosen file (the text before the last separator),
            ' so the next import or export opens there.
            cnf("Path") = OpenFileDialog1.FileName.Substring(0, OpenFileDialog1.FileName.LastIndexOf(IO.Path.DirectorySeparatorChar))
            mCH = FreeFile()
            FileOpen(mCH, OpenFileDialog1.FileName, OpenMode.Input, OpenAccess.Read)

            ' The current records are dropped only after the file has been opened, so cancelling
            ' the dialog keeps them.
            AddressBook.Clear()
            Dim addr As strAddBook
            Dim arrBuff() As String
            Dim tmpBuf As String

            'ヘッター行スキップ (空のファイルには何もない)
            If Not EOF(mCH) Then LineInput(mCH)

            Do While EOF(mCH) = False
                tmpBuf = LineInput(mCH)
                ' Fields are split on every comma. Only the first three fields are used: address,
                ' name and number. Any extra fields are ignored.
                arrBuff = tmpBuf.Split(","c)

                ' A line with fewer than three fields stops the import, but records read before it
                ' stay in the list.
                If arrBuff.Length < 3 Then
                    MsgBox("ファイル形式が不正です。")
                    Exit Do
                End If
                addr.MailAddress = arrBuff(0)
                addr.AddName = arrBuff(1)
                addr.TelNum = arrBuff(2)
                AddressBook.Add(addr)
            Loop

            FileClose(mCH)

            Me.ListView1.Items.Clear()
            subDispList()
        End If
    End Sub
    Private Sub subExPort()
        Dim cnf As New clsConfig("AddressBook")
        Dim tmpStr As String
        Dim mCH As Integer
        Dim mPath As String

        tmpStr = cnf("Path")

        If tmpStr <> "" Then
            SaveFileDialog1.Reset()
            Me.SaveFileDialog1.InitialDirectory = tmpStr
        End If

        Me.SaveFileDialog1.Title = "アドレス帳エクスポート"
        Me.SaveFileDialog1.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*"
        Me.SaveFileDialog1.FilterIndex = 1
        ' Unlike import, export does not write the chosen folder back to the config.
        Me.SaveFileDialog1.RestoreDirectory = True


        If Me.SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            mPath = SaveFileDialog1.FileName
            mCH = FreeFile()
            Dim mWrite(2) As String
            FileOpen(mCH, mPath, OpenMode.Output, OpenAccess.Write)

            ' Writes a header line, which matches the single line that subInPort skips on import.
            PrintLine(mCH, "アドレス,名前,番号")
            For Each addr As strAddBook In AddressBook
                mWrite(0) = addr.MailAddress
                mWrite(1) = addr.AddName
                mWrite(2) = addr.TelNum
                PrintLine(mCH, Join(mWrite, ","))
            Next

            FileClose(mCH)
        End If
    End Sub

    ''' <summary>
    ''' Clearing the items also clears the selection, so the Delete button and menu are disabled at
    ''' the end. Export (mnuPut) is enabled only when there is at least one record.
    ''' </summary>
    Private Sub subDispList()
        Dim mItem As ListViewItem
        Dim cnt As Integer = 1
        ListView1.Items.Clear()
        If AddressBook.Count > 0 Then
            For Each addr As strAddBook In AddressBook
                mItem = Me.ListView1.Items.Add(CStr(cnt))
                mItem.SubItems.Add(addr.MailAddress)
                mItem.SubItems.Add(addr.AddName)
                mItem.SubItems.Add(addr.TelNum)

                cnt += 1
            Next
            mnuPut.Enabled = True
        Else
            mnuPut.Enabled = False
        End If
        Me.ToolBar1.Buttons(btn.Delete).Enabled = False
        Me.mnuDel.Enabled = False
    End Sub

    Private Sub mnuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnd.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' An empty list deletes AddBookFile instead of leaving an empty file. Otherwise the file is
    ''' rewritten with one comma-joined line per record and no header line, unlike the export
    ''' format.
    ''' </summary>
    Private Sub fclsAddr_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If AddressBook.Count = 0 Then
            IO.File.Delete(AddBookFile)
            Exit Sub
        End If

        Dim mCH As Integer
        mCH = FreeFile()
        FileOpen(mCH, AddBookFile, OpenMode.Output, OpenAccess.Write)

        Dim mWrite(2) As String
        For Each addr As strAddBook In AddressBook
            mWrite(0) = addr.MailAddress
            mWrite(1) = addr.AddName
            mWrite(2) = addr.TelNum
            PrintLine(mCH, Join(mWrite, ","))
        Next

        FileClose(mCH)
    End Sub

    ''' <summary>
    ''' Delete is enabled only while at least one row is selected, which keeps subDel from running
    ''' with nothing to remove.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        If Me.ListView1.SelectedItems.Count > 0 Then
            Me.ToolBar1.Buttons(btn.Delete).Enabled = True
            Me.mnuDel.Enabled = True
        Else
            Me.ToolBar1.Buttons(btn.Delete).Enabled = False
            Me.mnuDel.Enabled = False
        End If
    End Sub

    Private Sub mnuDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDel.Click
        subDel()
    End Sub

    Private Sub mnuAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdd.Click
        subNew()
    End Sub

    Private Sub mnuGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGet.Click
        subInPort()
    End Sub

    Private Sub mnuPut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPut.Click
        subExPort()
    End Sub
End Class
