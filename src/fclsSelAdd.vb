''' <summary>
''' 宛先選択画面。アドレス帳（AddressBook）の一覧から選んだアドレスを mailaddress で返す。
''' </summary>
Partial Public Class fclsSelAdd

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ' キャンセルフラグ（選んで OK した時だけ False）
    Private cFlag As Boolean = True
    ''' <summary>
    ''' Stays empty unless OK is pressed while a row is selected.
    ''' </summary>
    Private sAddress As String = ""

    Friend ReadOnly Property CancelFlag() As Boolean
        Get
            Return cFlag
        End Get
    End Property
    Friend ReadOnly Property mailaddress() As String
        Get
            Return sAddress
        End Get
    End Property

    ''' <summary>
    ''' Rows are added in AddressBook order with a 1-based number in the first column, so list index
    ''' i matches AddressBook(i), which cmdOK_Click relies on.
    ''' </summary>
    Private Sub fclsSelAdd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mItem As ListViewItem
        Dim cnt As Integer = 1
        ListView1.Items.Clear()
        For Each addr As strAddBook In AddressBook
            mItem = ListView1.Items.Add(CStr(cnt))
            mItem.SubItems.Add(addr.MailAddress)
            mItem.SubItems.Add(addr.AddName)
            cnt += 1
        Next
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' 選択なしは中止と同じ
        If ListView1.SelectedIndices.Count > 0 Then
            ' Only the first selected row is used; for example, selecting the second row gives
            ' index 1 and returns the address of AddressBook(1).
            sAddress = CType(AddressBook(ListView1.SelectedIndices(0)), strAddBook).MailAddress
            cFlag = False
        End If
        Me.Close()
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ' Double-clicking a row acts exactly like OK, including the check that a row is selected.
        cmdOK.PerformClick()
    End Sub

    Private Sub cmdCANCEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCANCEL.Click
        Me.Close()
    End Sub
End Class
