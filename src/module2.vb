' Turns location links and dotted degree.minute.second.hundredth text into strZahyou coordinates,
' shifts coordinates between the two eMAPKind systems with fixed linear corrections, stores and
' loads saved-mail lists, and validates comma-separated addresses. URL2Zahyou only extracts text
' and passes it to TextMap2Zahyou, which parses it without correcting it. The conversion functions
' share one pattern: fold the four integer parts into decimal degrees, correct the value, then
' split it back into parts and text. GetHozonMail reads the files that PutHozonMail writes.
Option Explicit On 
Option Strict On

Imports System.Runtime.Serialization.Formatters.Binary
Module Module2
    Private chkstr As String = "http://walk.eznavi.jp/map/?datum="

    Public Function URL2Zahyou(ByVal URL As String) As strZahyou
        Dim pos As Integer
        Dim pos2 As Integer

        pos = URL.IndexOf(chkstr)
        If pos < 0 Then
            Return Nothing
        End If
        pos = pos + chkstr.Length
        pos = URL.IndexOf("lat=", pos) + 4
        pos2 = URL.IndexOf("&", pos) + 1
        Dim tgo As String
        tgo = URL.Substring(pos, pos2 - pos - 1)
        tgo = tgo.Trim("+"c)
        Dim lon1 As String
        Dim lon2 As String
        Dim lon3 As String

        Dim lont As String
        pos = URL.IndexOf("lon=", pos2) + 4
        pos2 = URL.IndexOf(".", pos)
        lont = URL.Substring(pos, pos2 - pos)
        lon1 = lont.Trim("+"c)
        pos2 = pos2 + 1
        pos = URL.IndexOf(".", pos2)
        lon2 = URL.Substring(pos2, pos - pos2)
        pos = pos + 1
        pos2 = URL.IndexOf(".", pos)
        lon3 = URL.Substring(pos, pos2 - pos)
        pos2 = pos2 + 1

        Dim i As Integer
        ' The last longitude part has no closing character, so the loop stops at the first
        ' non-digit or at the end of the URL.
        For i = pos2 To URL.Length - 1
            If CType(URL.Chars(i), String) > "9" Or CType(URL.Chars(i), String) < "0" Then
                Exit For
            End If
        Next
        lont = URL.Substring(pos2, i - pos2)
        Dim sToukei As String
        sToukei = lon1 & "." & lon2 & "." & lon3 & "." & lont

        Return TextMap2Zahyou(sToukei, tgo)


    End Function
    ''' <summary>
    ''' Splits on dots and parses the first four parts with CInt; fewer parts throw
    ''' IndexOutOfRangeException, and text that is not a number throws InvalidCastException. The
    ''' first argument fills E and toukei, and the second fills N and hokui. KMap keeps its default
    ''' 0, which is eMAPKind.Tokyo.
    ''' </summary>
    Public Function TextMap2Zahyou(ByVal Toukei As String, ByVal Hokui As String) As strZahyou
        Dim astr_N() As String
        Dim astr_E() As String
        Dim i_N(3) As Integer
        Dim i_E(3) As Integer
        Dim i As Integer

        astr_E = Toukei.Split(New Char() {"."c})
        astr_N = Hokui.Split(New Char() {"."c})

        For i = 0 To 3
            i_N(i) = CInt(astr_N(i))
            i_E(i) = CInt(astr_E(i))
        Next

        Dim strZ As strZahyou
        strZ.N = i_N
        strZ.E = i_E
        strZ.toukei = Toukei
        strZ.hokui = Hokui
        Return strZ

    End Function
    ''' <summary>
    ''' Each array needs four elements: degrees, minutes, seconds and hundredths of a second. The
    ''' result is tagged eMAPKind.Tokyo.
    ''' </summary>
    Public Function ConvWT(ByVal wgs84N() As Integer, ByVal wgs84E() As Integer) As strZahyou
        Dim igpsE_1, igpsN_1 As Double
        Dim gpsN_1 As Double
        Dim gpsE_1 As Double

        ' Parts are summed in hundredths of a second and divided by 360000 per degree; / yields a
        ' Double. For {35,30,15,50} the sum is 12600000+180000+1500+50 = 12781550, which gives
        ' 35.5043056 degrees.
        gpsN_1 = (wgs84N(0) * 60 * 60 * 100 + wgs84N(1) * 60 * 100 + wgs84N(2) * 100 + wgs84N(3)) / 360000
        gpsE_1 = (wgs84E(0) * 60 * 60 * 100 + wgs84E(1) * 60 * 100 + wgs84E(2) * 100 + wgs84E(3)) / 360000

        '(度)=(秒)/3600, 1度=1/360000秒
        '微分多項式
        igpsN_1 = gpsN_1 + 0.00010696 * gpsN_1 - 0.000017467 * gpsE_1 - 0.004602
        ' Both lines read only the uncorrected gpsN_1 and gpsE_1, so their order does not matter.
        igpsE_1 = gpsE_1 + 0.000046047 * gpsN_1 + 0.000083049 * gpsE_1 - 0.010041

        Dim strZ As strZahyou
        strZ.E = New Integer(3) {}
        strZ.N = New Integer(3) {}
        ' Int keeps the whole units and the remaining fraction is scaled to the next unit:
        ' 35.5043056 gives 35, then 0.5043056*60 = 30.258 gives 30, then 0.258*60 = 15.5 gives 15,
        ' and 0.5*100 gives 50.
        strZ.N(0) = CType(Int(igpsN_1), Integer) : igpsN_1 = (igpsN_1 - strZ.N(0)) * 60
        strZ.N(1) = CType(Int(igpsN_1), Integer) : igpsN_1 = (igpsN_1 - strZ.N(1)) * 60
        strZ.N(2) = CType(Int(igpsN_1), Integer) : igpsN_1 = (igpsN_1 - strZ.N(2)) * 100
        strZ.N(3) = CType(Int(igpsN_1), Integer)

        '1/100秒単位
        strZ.E(0) = CType(Int(igpsE_1), Integer) : igpsE_1 = (igpsE_1 - strZ.E(0)) * 60
        strZ.E(1) = CType(Int(igpsE_1), Integer) : igpsE_1 = (igpsE_1 - strZ.E(1)) * 60
        strZ.E(2) = CType(Int(igpsE_1), Integer) : igpsE_1 = (igpsE_1 - strZ.E(2)) * 100
        strZ.E(3) = CType(Int(igpsE_1), Integer)

        strZ.hokui = strZ.N(0).ToString & "." & strZ.N(1).ToString & "." & strZ.N(2).ToString & "." & strZ.N(3).ToString
        strZ.toukei = strZ.E(0).ToString & "." & strZ.E(1).ToString & "." & strZ.E(2).ToString & "." & strZ.E(3).ToString
        strZ.KMap = eMAPKind.Tokyo
        Return strZ

    End Function

    ''' <summary>
    ''' This parses "d.m.s.h" strings with the same rules as TextMap2Zahyou, but here the first
    ''' argument is the latitude and becomes N.
    ''' </summary>
    Public Function ConvWT(ByVal swgs84N As String, ByVal swgs84E As String) As strZahyou
        Dim astr_N() As String
        Dim astr_E() As String
        Dim i_N(3) As Integer
        Dim i_E(3) As Integer
        Dim i As Integer

        astr_N = swgs84N.Split(New Char() {"."c})
        astr_E = swgs84E.Split(New Char() {"."c})

        For i = 0 To 3
            i_N(i) = CInt(astr_N(i))
            i_E(i) = CInt(astr_E(i))
        Next

        Dim igpsE_1, igpsN_1 As Double
        Dim gpsN_1 As Double
        Dim gpsE_1 As Double

        gpsN_1 = (i_N(0) * 60 * 60 * 100 + i_N(1) * 60 * 100 + i_N(2) * 100 + i_N(3)) / 360000
        gpsE_1 = (i_E(0) * 60 * 60 * 100 + i_E(1) * 60 * 100 + i_E(2) * 100 + i_E(3)) / 360000

        '(度)=(秒)/3600, 1度=1/360000秒
        '微分多項式
        igpsN_1 = gpsN_1 + 0.00010696 * gpsN_1 - 0.000017467 * gpsE_1 - 0.004602
        igpsE_1 = gpsE_1 + 0.000046047 * gpsN_1 + 0.000083049 * gpsE_1 - 0.010041

        Dim strZ As strZahyou
        strZ.E = New Integer(3) {}
        strZ.N = New Integer(3) {}
        strZ.N(0) = CType(Int(igpsN_1), Integer) : igpsN_1 = (igpsN_1 - strZ.N(0)) * 60
        strZ.N(1) = CType(Int(igpsN_1), Integer) : igpsN_1 = (igpsN_1 - strZ.N(1)) * 60
        strZ.N(2) = CType(Int(igpsN_1), Integer) : igpsN_1 = (igpsN_1 - strZ.N(2)) * 100
        strZ.N(3) = CType(Int(igpsN_1), Integer)

        '1/100秒単位
        strZ.E(0) = CType(Int(igpsE_1), Integer) : igpsE_1 = (igpsE_1 - strZ.E(0)) * 60
        strZ.E(1) = CType(Int(igpsE_1), Integer) : igpsE_1 = (igpsE_1 - strZ.E(1)) * 60
        strZ.E(2) = CType(Int(igpsE_1), Integer) : igpsE_1 = (igpsE_1 - strZ.E(2)) * 100
        strZ.E(3) = CType(Int(igpsE_1), Integer)

        strZ.hokui = strZ.N(0).ToString & "." & strZ.N(1).ToString & "." & strZ.N(2).ToString & "." & strZ.N(3).ToString
        strZ.toukei = strZ.E(0).ToString & "." & strZ.E(1).ToString & "." & strZ.E(2).ToString & "." & strZ.E(3).ToString
        strZ.KMap = eMAPKind.Tokyo
        Return strZ

    End Function

    ''' <summary>
    ''' Uses the same fold, correct and split steps as ConvWT, with coefficients of opposite sign,
    ''' and tags the result eMAPKind.Wgs84.
    ''' </summary>
    Public Function ConvTW(ByVal TokyoN() As Integer, ByVal TokyoE() As Integer) As strZahyou
        Dim gpsE As Double
        Dim gpsN As Double

        gpsN = (TokyoN(0) * 60 * 60 * 100 + TokyoN(1) * 60 * 100 + TokyoN(2) * 100 + TokyoN(3)) / 360000
        gpsE = (TokyoE(0) * 60 * 60 * 100 + TokyoE(1) * 60 * 100 + TokyoE(2) * 100 + TokyoE(3)) / 360000

        Dim dgpsN_1 As Double
        Dim dgpsE_1 As Double
        dgpsN_1 = gpsN - 0.00010695 * gpsN + 0.000017464 * gpsE + 0.0046017
        dgpsE_1 = gpsE - 0.000046038 * gpsN - 0.000083043 * gpsE + 0.01004

        Dim strZ As strZahyou
        strZ.E = New Integer(3) {}
        strZ.N = New Integer(3) {}
        strZ.N(0) = CType(Int(dgpsN_1), Integer) : dgpsN_1 = (dgpsN_1 - strZ.N(0)) * 60
        strZ.N(1) = CType(Int(dgpsN_1), Integer) : dgpsN_1 = (dgpsN_1 - strZ.N(1)) * 60
        strZ.N(2) = CType(Int(dgpsN_1), Integer) : dgpsN_1 = (dgpsN_1 - strZ.N(2)) * 100
        ' Here the hundredths go through CType instead of Int, so they are rounded to the nearest
        ' integer (halves to even), whereas ConvWT truncates at this step.
        strZ.N(3) = CType(dgpsN_1, Integer)

        '1/100秒単位
        strZ.E(0) = CType(Int(dgpsE_1), Integer) : dgpsE_1 = (dgpsE_1 - strZ.E(0)) * 60
        strZ.E(1) = CType(Int(dgpsE_1), Integer) : dgpsE_1 = (dgpsE_1 - strZ.E(1)) * 60
        strZ.E(2) = CType(Int(dgpsE_1), Integer) : dgpsE_1 = (dgpsE_1 - strZ.E(2)) * 100
        strZ.E(3) = CType(dgpsE_1, Integer)

        strZ.hokui = strZ.N(0).ToString & "." & strZ.N(1).ToString & "." & strZ.N(2).ToString & "." & strZ.N(3).ToString
        strZ.toukei = strZ.E(0).ToString & "." & strZ.E(1).ToString & "." & strZ.E(2).ToString & "." & strZ.E(3).ToString
        strZ.KMap = eMAPKind.Wgs84
        Return strZ

    End Function
    ''' <summary>
    ''' Serializes the whole list into one stream and replaces any existing file. A Nothing or empty
    ''' list deletes the file instead, and GetHozonMail then reads that back as an empty list;
    ''' File.Delete does not throw when the file is already absent.
    ''' </summary>
    Public Sub PutHozonMail(ByVal FileName As String, ByVal hzms As ArrayList)
        If hzms Is Nothing = False Then
            If hzms.Count > 0 Then
                Dim Strm As IO.FileStream = New IO.FileStream(FileName, IO.FileMode.Create)
                Dim binF As BinaryFormatter = New BinaryFormatter
                binF.Serialize(Strm, hzms) ' データの保存
                Strm.Close()
            Else
                IO.File.Delete(FileName)
            End If
        Else
            IO.File.Delete(FileName)
        End If
    End Sub

    ''' <summary>
    ''' Returns a new empty list when the file is missing, and also when deserialization fails or
    ''' yields something other than an ArrayList, because the DirectCast sits inside the Try.
    ''' Opening the file happens outside the Try.
    ''' </summary>
    Public Function GetHozonMail(ByVal FileName As String) As ArrayList
        Dim ars As New ArrayList
        Dim finfo As IO.FileInfo = New IO.FileInfo(FileName)
        If finfo.Exists = False Then Return ars

        Dim binf As BinaryFormatter = New BinaryFormatter
        Dim strm As IO.FileStream = New IO.FileStream(FileName, IO.FileMode.Open)
        Try
            ars = DirectCast(binf.Deserialize(strm), ArrayList)
        Catch ex As Exception
            strm.Close()
            Return ars
        End Try
        strm.Close()
        Return ars
    End Function
    ''' <summary>
    ''' Requires an @, a dot anywhere in the string, non-empty text on both sides of the first @,
    ''' and only letters, digits and the listed punctuation. A second @ fails because @ is not in
    ''' the allowed set. "a.b@host" passes because its dot comes before the @.
    ''' </summary>
    Public Function OneMailAddressCheck(ByVal ma As String) As Boolean


        Dim pos As Integer
        Dim i As Integer

        pos = ma.IndexOf("@")
        If pos < 0 Then
            Return False
        End If

        If ma.IndexOf(".") < 0 Then
            Return False
        End If
        Dim sUserName As String
        Dim sDomain As String
        sUserName = ma.Substring(0, pos)
        sDomain = ma.Substring(pos + 1)
        If sUserName = "" Or sDomain = "" Then
            Return False
        End If

        Dim memows As String
        memows = "abcdefghijklmnopqrstuvwxyz"
        memows = memows & "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        memows = memows & "_.-!#$%&`+'^{}"
        memows = memows & "1234567890"

        For i = 0 To sUserName.Length - 1
            If memows.IndexOf(sUserName.Chars(i)) < 0 Then
                Return False
            End If
        Next
        For i = 0 To sDomain.Length - 1
            If memows.IndexOf(sDomain.Chars(i)) < 0 Then
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Empty input counts as valid. Each comma-separated entry is trimmed and checked, and the
    ''' first bad one is shown in a message box and returns False, so a trailing comma fails on its
    ''' empty entry.
    ''' </summary>
    Public Function MailAddressCheck(ByVal ma As String) As Boolean
        If ma = "" Then Return True

        Dim addrs() As String
        Dim addr As String

        addrs = ma.Split(New Char() {","c})
        For Each addr In addrs
            If OneMailAddressCheck(addr.Trim) = False Then
                MsgBox(addr & vbCrLf & "宛先アドレスが正しくありません。" & vbCrLf & _
                "正しいアドレスを記入してください。")
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Runs the same check, with msg placed in front of the fixed wording of the message.
    ''' </summary>
    Public Function MailAddressCheck(ByVal ma As String, ByVal msg As String) As Boolean
        If ma = "" Then Return True

        Dim addrs() As String
        Dim addr As String

        addrs = ma.Split(New Char() {","c})
        For Each addr In addrs
            If OneMailAddressCheck(addr.Trim) = False Then
                MsgBox(addr & vbCrLf & msg & "アドレスが正しくありません。" & vbCrLf & _
                "正しいアドレスを記入してください。")
                Return False
            End If
        Next

        Return True

    End Function

    Public Enum eMAPKind
        Tokyo = 0
        Wgs84 = 1
    End Enum

    Public Structure strMAP
        Dim Tokyo As strZahyou
        Dim Wgs84 As strZahyou
    End Structure

    ''' <summary>
    ''' N and E hold degrees, minutes, seconds and hundredths of a second, and hokui and toukei hold
    ''' the same values as unpadded dotted text.
    ''' </summary>
    <Serializable()> _
    Public Structure strZahyou
        Dim KMap As eMAPKind
        Dim N As Integer()
        Dim E As Integer()
        Dim fn As Double
        Dim fe As Double
        Dim hokui As String
        Dim toukei As String
    End Structure
End Module
