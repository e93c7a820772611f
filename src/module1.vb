' Declares the shared records and module-level state used across the program: address book
' entries, account settings, the classification tag on a mail header, and the saved-mail record
' that bundles a header, a body and a strZahyou coordinate. The header, classification and
' saved-mail structures are marked Serializable because Module2 writes whole ArrayLists of saved
' mail with BinaryFormatter.
Option Explicit On 
Option Strict On

Module Module1
    Friend Structure strAddBook
        Friend MailAddress As String
        Friend AddName As String
        Friend TelNum As String

    End Structure

    Friend Structure strAccount
        Friend Title As String
        Friend UserName As String
        Friend Password As String
        Friend MailAddress As String
        Friend POP3 As String
        Friend SMTP As String
        Friend MailDeposit As Boolean
        Friend SendAfterRecive As Boolean
    End Structure

    ''' <summary>
    ''' BinaryFormatter throws on any field whose type lacks Serializable, so this attribute is
    ''' needed on every structure nested in strHozonMail, including strZahyou in Module2.
    ''' </summary>
    <Serializable()> _
    Friend Structure strKindOfMail
        Dim Classify As mClassify
        Dim ClassKind As KindOfClass
        Dim Code As String
        Dim Type As String
    End Structure

    Friend Enum mClassify
        unknown = 0
        Good = 1
        Bad = 2
    End Enum

    ''' <summary>
    ''' Values are distinct bits (1, 2, 4, 8, 16), so they can be combined with Or and tested with
    ''' And, with Non as the empty set.
    ''' </summary>
    Friend Enum KindOfClass
        Non = 0
        From = 1
        Domain = 2
        KeyWord = 4
        DifMidRpt = 8
        SubKeyWord = 16
    End Enum

    <Serializable()> _
   Friend Structure strsHeader
        Dim hds() As String
        Dim sSubject As String
        Dim sFrom As String
        Dim sDate As Date
        Dim sReturnPath As String
        Dim sMessageID As String
        Dim Kind As strKindOfMail
    End Structure

    <Serializable()> _
        Friend Structure strHozonMail
        Dim Header As strsHeader
        Dim Body As String
        Dim Zahyou As strZahyou
    End Structure

    Friend Const LocalTimeOffset As Integer = 900

    Friend MapTmpFile As String

    Friend EncFlag As Boolean
    Friend EncKey As String
    Friend Account As strAccount
    Friend AccountsInfo As clsAccount
    Friend UserName As String
    Friend Mail As clsMail
    Friend AddressBook As ArrayList

    Friend AddBookFile As String = "abook.csv"
    Friend VerBeta As String = ""

    '自動取得/削除用
    Friend AutoTime As Date
    Friend TimerOperation As TimerOperationKind
    Friend TimerOperation2 As TimerOperationKind

    ''' <summary>
    ''' MailAuto's value 3 is the bit union of MailCheck (1) and MailDelete (2).
    ''' </summary>
    Friend Enum TimerOperationKind
        MailNon = 0
        MailCheck = 1
        MailDelete = 2
        MailAuto = 3
    End Enum
    '表示されているメールのデフォルトフォルダ
    Friend HozonMail As ArrayList
    Friend HozonMailFileName As String
    Friend TimerInterval As Integer
    '作業一時フォルダ
    Friend MailWorkPath As String
End Module
