''' --------------------------------------------------------------------------------
''' <summary>
'''   メール添付ファイルクラス
''' </summary>
''' <remarks>内容を返します</remarks>
''' --------------------------------------------------------------------------------
Public Class MailAttachment
#Region "Local Member"

    '添付ファイル名	
    Dim strFileName As String
    '添付ファイルサイズ
    Dim intFileSize As Integer
    'Attachment
    Dim bytAttachment() As Byte
#End Region

#Region "Public Property"
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   添付ファイル名
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Public Property FileName() As String
        Get
            Return strFileName
        End Get
        Set(ByVal Value As String)
            strFileName = Value
        End Set
    End Property

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   ファイルサイズ
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Public ReadOnly Property FileSize() As Integer
        Get
            ' Set only by the Attachment setter, so it stays 0 for an attachment that has no data
            ' yet.
            Return intFileSize
        End Get
    End Property

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   添付ファイル
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Public Property Attachment() As Byte()
        Get
            Return bytAttachment
        End Get
        Set(ByVal Value As Byte())
            bytAttachment = Value
            ' Value must not be Nothing, since its Length is read here; this keeps FileSize in
            ' step with the array.
            intFileSize = bytAttachment.Length
        End Set
    End Property
#End Region

#Region "Public Method"

    ''' --------------------------------------------------------------------------------
    ''' <remarks>
    '''    コンストラクタ
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Public Sub New()
        ' Leaves bytAttachment as Nothing, so save throws an ArgumentException until Attachment is
        ' set.
        strFileName = ""
        intFileSize = 0
    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   コンストラクタ
    ''' </summary>
    ''' <param name="strFilename">添付ファイル名</param>
    ''' <param name="bytAttachment">添付ファイルバイナリ</param>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Public Sub New(ByVal strFilename As String, ByVal bytAttachment As Byte())
        Try
            FileName = strFilename
            ' Goes through the property so FileSize is set; a Nothing array makes the setter
            ' throw, which is rethrown as ArgumentException.
            Attachment = bytAttachment
        Catch ex As Exception
            Throw New ArgumentException(ex.ToString)
        End Try
    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   指定されたフォルダーに添付ファイルを保存
    ''' </summary>
    ''' <param name="strDirectory">保存先のフォルダー</param>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Public Sub save(ByVal strDirectory As String)
        Try
            ' An empty array writes no file.
            If bytAttachment.Length > 0 Then
                ' strDirectory is joined by plain concatenation, so it needs a trailing separator
                ' for the file to land inside it.
                Dim strPath As String = strDirectory & strFileName
                ' Throws unless the path resolves directly inside strDirectory, with no subfolder
                ' and no ".." leading out.
                If Not IsInDirectory(strDirectory, strPath) Then
                    Throw New ArgumentException("Invalid file name:" & strFileName)
                End If
                ' FileMode.Create replaces an existing file of the same name.
                Dim fs As New System.IO.FileStream(strPath, IO.FileMode.Create, IO.FileAccess.Write)
                Try
                    fs.Write(bytAttachment, 0, bytAttachment.Length)
                Finally
                    fs.Close()
                End Try
            End If
        Catch ex As Exception
            ' Every failure, including the directory check above, reaches the caller as an
            ' ArgumentException wrapping the inner text.
            Throw New ArgumentException(ex.ToString)
        End Try
    End Sub

    Private Shared Function IsInDirectory(ByVal strDirectory As String, ByVal strPath As String) As Boolean
        ' The "_" makes GetDirectoryName return strDirectory's own full path, so "D:\out\" gives
        ' "D:\out". The ordinal, case-insensitive compare then needs the file's parent folder to
        ' be exactly that.
        Dim strBase As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(strDirectory & "_"))
        Dim strTarget As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(strPath))
        Return String.Equals(strBase, strTarget, StringComparison.OrdinalIgnoreCase)
    End Function
#End Region
End Class

''' --------------------------------------------------------------------------------
''' <summary>
'''   メール添付ファイルコレクション
''' </summary>
''' <remarks>
''' </remarks>
''' --------------------------------------------------------------------------------
Public Class MailAttachmentCollection
    Inherits CollectionBase

    ''' --------------------------------------------------------------------------------
    ''' <remarks>
    '''    コンストラクタ
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    Sub New()
    End Sub

    Default Public Property Item(ByVal intIndex As Integer) As MailAttachment
        Get
            ' Casts the stored object back; the overrides below keep every stored item a
            ' MailAttachment.
            Return CType(List(intIndex), MailAttachment)
        End Get
        Set(ByVal Value As MailAttachment)
            List(intIndex) = Value
        End Set
    End Property

    Public Sub Add(ByVal objMailAttachment As MailAttachment)
        List.Add(objMailAttachment)
    End Sub

    Public Sub Insert(ByVal intIndex As Integer, ByVal objMailAttachment As MailAttachment)
        List.Insert(intIndex, objMailAttachment)
    End Sub

    Public Sub Remove(ByVal objMailAttachment As MailAttachment)
        List.Remove(objMailAttachment)
    End Sub

    Public Sub CopyTo(ByVal objArray() As MailAttachment, ByVal intIndex As Int32)
        ' Copies in list order into objArray, starting at intIndex.
        CType(List, ICollection).CopyTo(objArray, intIndex)
    End Sub

    Protected Overrides Sub OnInsert(ByVal intIndex As Int32, ByVal objValue As Object)
        ' TypeOf on Nothing is False, so Nothing is rejected as well as other types.
        If Not TypeOf (objValue) Is MailAttachment Then
            Throw New ArgumentException("型が無効です")
        End If
    End Sub
    Protected Overrides Sub OnSet(ByVal intIndex As Int32, ByVal objOldValue As Object, ByVal objNewValue As Object)
        If Not TypeOf (objNewValue) Is MailAttachment Then
            Throw New ArgumentException("型が無効です")
        End If
    End Sub
    ''' <summary>
    ''' CollectionBase calls this for adds, inserts, sets and removes, so Remove with a
    ''' non-MailAttachment also throws.
    ''' </summary>
    Protected Overrides Sub OnValidate(ByVal objValue As Object)
        If Not TypeOf (objValue) Is MailAttachment Then
            Throw New ArgumentException("型が無効です")
        End If
    End Sub
End Class
