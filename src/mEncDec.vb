Imports System.Text
Imports System.IO
Imports System.Math
Imports System.Security.Cryptography

''' <summary>
''' DES file encryption and decryption keyed by a text password. Both routines derive the key and IV
''' the same way, so a file decrypts only with the same password.
''' </summary>
Module mEncDec
    Public Sub EncryptFile(ByVal fileName As String, _
                           ByVal outFileName As String, _
                           ByVal key As String)

        ''ファイルの内容を全部読み込む
        Dim fs As New FileStream(fileName, FileMode.Open, FileAccess.Read)
        ' The whole input is read into memory, so its size must fit in an Integer.
        Dim srcBytes(CInt(fs.Length) - 1) As Byte
        fs.Read(srcBytes, 0, srcBytes.Length)
        fs.Close()

        ''DESオブジェクトの作成
        Dim des As New System.Security.Cryptography. _
            DESCryptoServiceProvider()
        ''共有キーと初期化ベクタを決定する
        Dim bKey As Byte() = System.Text.Encoding.UTF8.GetBytes(key)
        ' DES key and IV are both 8 bytes, and both come from the same password bytes, so the IV
        ' equals the key. For example, a 3-byte password gives its 3 bytes followed by five zeros.
        des.Key = ResizeBytesArray(bKey, des.Key.Length)
        des.IV = ResizeBytesArray(bKey, des.IV.Length)
        ''暗号化されたデータの出力先
        Dim msOut As New FileStream(outFileName, FileMode.Create, FileAccess.Write)
        ''DESの暗号化オブジェクトを作成する
        Dim encryptor As ICryptoTransform = des.CreateEncryptor()
        ''書き込み用CryptStreamの作成
        Dim cs As New CryptoStream(msOut, encryptor, CryptoStreamMode.Write)
        ''書き込む
        cs.Write(srcBytes, 0, srcBytes.Length)
        ''閉じる
        cs.Close()
        ' The CryptoStream is closed first because closing it writes the final padded block;
        ' without that, the output would be cut short.
        msOut.Close()
    End Sub

    ''' <summary>
    ''' Unlike EncryptFile, this streams the input through the decryptor instead of loading it
    ''' whole.
    ''' </summary>
    Public Sub DecryptFile(ByVal fileName As String, _
                           ByVal outfileName As String, _
                           ByVal key As String)

        ''DESオブジェクトの作成
        Dim des As New System.Security.Cryptography. _
            DESCryptoServiceProvider()
        ''共有キーと初期化ベクタを決定する
        ''パスワードをバイト配列にする
        Dim bKey As Byte() = System.Text.Encoding.UTF8.GetBytes(key)
        des.Key = ResizeBytesArray(bKey, des.Key.Length)
        des.IV = ResizeBytesArray(bKey, des.IV.Length)
        ''暗号化されたファイルのストリームを開く
        Dim msIn As New FileStream(fileName, FileMode.Open, FileAccess.Read)
        ''DESの複号化オブジェクトを作成する
        Dim decryptor As ICryptoTransform = des.CreateDecryptor()
        ''読み込み用CryptoStream
        Dim cs As New CryptoStream(msIn, decryptor, CryptoStreamMode.Read)
        ''複号化されたデータの出力先
        Dim SW As New FileStream(outfileName, FileMode.Create, FileAccess.Write)
        ' 結果 (バイトのまま書き出す)
        Try
            ' The output file already exists at this point, so a decryption failure leaves a
            ' partial output file, which the Finally block then closes.
            cs.CopyTo(SW)
            SW.Flush()
            cs.Close()
        Finally
            SW.Close()
            msIn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Fits the password bytes to newSize. Shorter input is zero-padded. Longer input keeps its
    ''' first newSize bytes and XORs each extra byte into positions 0, 1, ..., wrapping around. For
    ''' example, 10 bytes b0..b9 to size 8 give b0 Xor b8, b1 Xor b9, then b2..b7. Equal length is a
    ''' plain copy, and the loop does not run.
    ''' </summary>
    Private Function ResizeBytesArray(ByVal bytes() As Byte, ByVal newSize As Integer) As Byte()
        Dim newBytes(newSize - 1) As Byte
        Dim i As Integer
        Dim j As Integer
        Dim pos As Integer
        If bytes.Length < newSize Then
            For i = 0 To (bytes.Length - 1)
                newBytes(i) = bytes(i)
            Next
        Else
            Array.Copy(bytes, newBytes, newSize)
            j = 0
            For i = newSize To (bytes.Length - 1)
                pos = j
                newBytes(pos) = CByte(newBytes(pos) Xor bytes(i))
                j += 1
                If j >= newBytes.Length Then
                    j = 0
                End If
            Next
        End If
        Return newBytes
    End Function
End Module
