Imports System
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Drawing
Imports System.Windows.Forms
Public Class MyDes

    ''' <summary>
    ''' DesKey comes from GetLove in the constructor. Its first 8 chars are the inner DES key, its
    ''' last 8 the IV, and 8 chars from its middle are the password for the outer EncryptorClass
    ''' layer.
    ''' </summary>
    Private DesKey As String = ""
    Private InPutS As String = ""
    Private OutS As String = ""
    Private Fname As String = ""
    Public Delegate Sub ReturnStrEventHandler(ByVal str As String)
    ''' <summary>
    ''' Carries "SaveOk" or "SaveErr" from WriteStr, or the decrypted text from ReadStr.
    ''' </summary>
    Public Event ReturnStr As ReturnStrEventHandler

    Sub New(ByVal str As String, ByVal f As String)
        DesKey = GetLove()
        InPutS = str
        Fname = f
    End Sub

    Public Sub WriteStr()
        ' The middle slice starts at (Len - 8) / 2, where "/" gives a Double rounded to an Integer
        ' for Mid; a 24-char key gives start 8, i.e. chars 8 to 15. Mid throws when the start is 0
        ' or less, so DesKey needs at least 10 chars (a 9-char key gives 0.5, which rounds to 0).
        Dim SK As New EncryptorClass(Mid(DesKey, (Len(DesKey) - 8) / 2, 8))
        ' The text is encrypted twice: first to hex by encrypt, then again by EncSaveFile. An
        ' exception from encrypt is not caught here.
        If SK.EncSaveFile(Me.encrypt(), Fname) Then
            RaiseEvent ReturnStr("SaveOk")
        Else
            RaiseEvent ReturnStr("SaveErr")
        End If
    End Sub

    Public Sub ReadStr()
        Try
            Dim SK As New EncryptorClass(Mid(DesKey, (Len(DesKey) - 8) / 2, 8))
            ' Reverses WriteStr: EncryptorClass decrypts the file, then decrypt turns the hex back
            ' into text; any exception goes to a message box instead of the event.
            RaiseEvent ReturnStr(Me.decrypt(SK.EncGetFile(Fname)))
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        
    End Sub

    Public Function ReadStrFn()
        Dim SK As New EncryptorClass(Mid(DesKey, (Len(DesKey) - 8) / 2, 8))
        ' Same chain as ReadStr, but exceptions from Mid or EncryptorClass reach the caller.
        Return Me.decrypt(SK.EncGetFile(Fname))
    End Function


    '/// 使用默认密钥字符串加密(八位) 
    Public Function encrypt() As String
        Dim des As New DESCryptoServiceProvider
        Dim inputByteArray() As Byte
        ' Encoding.Default is the system ANSI code page, which decrypt also uses, so the text only
        ' round-trips under the same code page.
        inputByteArray = Encoding.Default.GetBytes(InPutS)

        '建立加密对象的密钥和偏移量，此值重要，不能修改 
        des.Key = ASCIIEncoding.ASCII.GetBytes(Left(DesKey, 8))
        ' ASCII maps each char to one byte, so 8 chars give the 8-byte key and IV that DES needs;
        ' a DesKey shorter than 8 chars makes these assignments throw.
        des.IV = ASCIIEncoding.ASCII.GetBytes(Right(DesKey, 8))

        Dim ms As New System.IO.MemoryStream()
        Dim cs As New CryptoStream(ms, des.CreateEncryptor, CryptoStreamMode.Write)

        cs.Write(inputByteArray, 0, inputByteArray.Length)
        ' FlushFinalBlock writes the padded last block; with the default PKCS7 padding, 5 input
        ' bytes become 8 cipher bytes and so 16 hex chars.
        cs.FlushFinalBlock()

        Dim ret As New StringBuilder()
        Dim b As Byte
        For Each b In ms.ToArray()
            ' Always two lowercase digits per byte, leading zero kept, so decrypt can read the
            ' text back in fixed pairs.
            ret.AppendFormat("{0:x2}", b)
        Next
        Return ret.ToString()
    End Function

    ''' <summary>
    ''' 使用DES方式解密
    ''' </summary>
    Public Function decrypt(ByVal s As String) As String
        ' A failing statement is skipped and execution goes on with the next one, so malformed
        ' input does not throw to the caller.
        On Error Resume Next
        Dim s1 As String = ""
        ' Text from EncGetFile ends in zero bytes from its oversized buffer, which decode to NUL
        ' chars; stopping at the first NUL keeps only the hex digits.
        For x As Integer = 1 To s.Length
            Dim y As String = Mid(s, x, 1)
            If Asc(y) = 0 Then Exit For
            s1 = s1 & y
        Next
        s = s1
        Dim des As New DESCryptoServiceProvider
        ' Two hex chars per byte: 16 chars give upper bound 7, i.e. 8 bytes.
        Dim inputByteArray(((s.Length) / 2) - 1) As Byte
        For x As Integer = 0 To ((s.Length / 2) - 1)
            Dim i As Integer = Convert.ToInt32(s.Substring(x * 2, 2), 16)
            inputByteArray(x) = CType(i, Byte)
        Next

        des.Key = ASCIIEncoding.ASCII.GetBytes(Left(DesKey, 8))
        des.IV = ASCIIEncoding.ASCII.GetBytes(Right(DesKey, 8))
        Dim ms As New System.IO.MemoryStream()
        Dim cs As New CryptoStream(ms, des.CreateDecryptor, CryptoStreamMode.Write)
        cs.Write(inputByteArray, 0, inputByteArray.Length)
        cs.FlushFinalBlock()
        Return Encoding.Default.GetString(ms.ToArray())
    End Function

    ''' <summary>
    ''' The shared overload takes the key as an argument and uses the same string as both key and
    ''' IV. It neither strips NULs nor suppresses errors, and sKey must encode to exactly 8 ASCII
    ''' bytes.
    ''' </summary>
    Public Shared Function decrypt(ByVal pToDecrypt As String, ByVal sKey As String) As String
        Dim des As New DESCryptoServiceProvider
        Dim inputByteArray(((pToDecrypt.Length) / 2) - 1) As Byte
        For x As Integer = 0 To ((pToDecrypt.Length / 2) - 1)
            Dim i As Integer = Convert.ToInt32(pToDecrypt.Substring(x * 2, 2), 16)
            inputByteArray(x) = CType(i, Byte)
        Next

        des.Key = ASCIIEncoding.ASCII.GetBytes(sKey)
        des.IV = ASCIIEncoding.ASCII.GetBytes(sKey)
        Dim ms As New System.IO.MemoryStream()
        Dim cs As New CryptoStream(ms, des.CreateDecryptor, CryptoStreamMode.Write)

        cs.Write(inputByteArray, 0, inputByteArray.Length)
        cs.FlushFinalBlock()
        Return Encoding.Default.GetString(ms.ToArray())
    End Function

    Public Function MD5Y(ByVal strSource As String, ByVal Code As Int16) As String

        ' ASCII turns every non-ASCII char into "?", so such inputs of equal length that differ
        ' only in those chars hash the same.
        Dim data As Byte() = New ASCIIEncoding().GetBytes(strSource)

        '计算MD5哈希码 
        Dim b As Byte() = CType(CryptoConfig.CreateFromName("MD5"), HashAlgorithm).ComputeHash(data)

        Dim str As String = ""
        Dim i As Integer
        Select Case Code
            ' Bytes 4 to 11 of the 16-byte digest are 8 bytes, i.e. 16 hex chars from the middle
            ' of the 32-char form.
            Case 16
                '16位密文取32位密文的第9位到25位 
                For i = 4 To 11
                    ' Hex gives uppercase with no leading zero, so 10 becomes "A" and then "0a"
                    ' after PadLeft and ToLower.
                    str += Hex(b(i)).PadLeft(2, "0"c).ToLower
                Next
            Case 32
                For i = 0 To 15
                    str += Hex(b(i)).PadLeft(2, "0"c).ToLower
                Next
            ' Any Code other than 16 gives the full 32-char form.
            Case Else
                For i = 0 To 15
                    str += Hex(b(i)).PadLeft(2, "0"c).ToLower
                Next
        End Select

        Return str
    End Function
End Class

Public Class EncryptorClass

    ''' <summary>
    ''' Key and IV are set once in the constructor and reused by every save and load on this
    ''' instance.
    ''' </summary>
    Private ENC As SymmetricAlgorithm = New DESCryptoServiceProvider

    ''' <summary>构造函数：需要指定密钥字符串</summary>
    ''' <param name="key">密钥字符串</param>
    ''' <remarks>加密类的构造函数。</remarks>
    Public Sub New(ByVal key As String)
        Dim salt() As Byte = {0, 0, 0, 0, 0, 0, 0, 0}
        Dim password As String = key
        ' PBKDF2 is deterministic, so the same key string always yields the same DES key and IV,
        ' and files written by one instance open in another built with that string.
        Dim pwdBytes As Rfc2898DeriveBytes = _
            New Rfc2898DeriveBytes(password, salt)
        With ENC
            ' For DES both minimum sizes are 64 bits, so each takes 8 bytes. Key is drawn first
            ' and IV next from the same stream, so swapping these lines changes both values and
            ' existing files stop decrypting.
            .Key = pwdBytes.GetBytes(.LegalKeySizes(0).MinSize / 8)
            .IV = pwdBytes.GetBytes(.LegalBlockSizes(0).MinSize / 8)
        End With
    End Sub

    ''' <summary>保存文本文件的加密形式。</summary>
    ''' <param name="txtText">要保存的文本。</param>
    ''' <param name="encFile">加密文件名。</param>
    ''' <returns>是否成功。</returns>
    ''' <remarks>保存文本文件的加密形式。</remarks>
Public Function EncSaveFile(ByVal txtText As String, ByVal encFile As String) As Boolean
        Dim csEncrypt As CryptoStream
        Dim msKey As FileStream = Nothing
        Try
            msKey = New FileStream(encFile, FileMode.OpenOrCreate)
        Catch ex As Exception
            If Not (msKey Is Nothing) Then
                msKey.Close()
            End If
            Return False
        End Try
        ' OpenOrCreate keeps an existing file's length; truncating here stops a shorter new
        ' ciphertext from leaving old bytes after it.
        msKey.SetLength(0)

        csEncrypt = Nothing

        Try
            csEncrypt = New CryptoStream(msKey, _
                    ENC.CreateEncryptor, CryptoStreamMode.Write)
            Dim bWrite() As Byte
            ' Stored as UTF-16, matching the Encoding.Unicode decode in EncGetFile.
            bWrite = Encoding.Unicode.GetBytes(txtText)
            csEncrypt.Write(bWrite, 0, bWrite.Length)
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not (csEncrypt Is Nothing) Then
                ' Closing the CryptoStream writes the final padded block, so it must close before
                ' msKey does.
                csEncrypt.Close()
            End If
            msKey.Close()
        End Try
    End Function

    ''' <summary>获取加密文本文件的原始文本。</summary>
    ''' <param name="encFile">加密文本文件文件名。</param>
    ''' <returns>获取的文本。如果没有获取返回空。</returns>
    ''' <remarks>获取加密文本文件的原始文本。</remarks>
Public Function EncGetFile(ByVal encFile As String) As String
        Dim msKey As FileStream = Nothing
        Dim csDecrypt As CryptoStream = Nothing

        Try
            msKey = New FileStream(encFile, FileMode.Open)
            csDecrypt = New CryptoStream(msKey, _
                ENC.CreateDecryptor, _
                CryptoStreamMode.Read)
            'Initialize a new byte 
            Dim bRead(CInt(msKey.Length)) As Byte

            'read from crypto stream 
            csDecrypt.Read(bRead, 0, Convert.ToInt32(msKey.Length))
            Return Encoding.Unicode.GetString(bRead)
        Catch ex As Exception
            ' A missing file, a wrong key or any other failure gives an empty string.
            Return ""
        Finally
            If Not (msKey Is Nothing) Then
                msKey.Close()
            End If
        End Try
    End Function

    ''' <summary>获取加密图片文件的原始图片。</summary>
    ''' <param name="encFile">加密图片文件文件名。</param>
    ''' <param name="pic">要显示图片的PictureBox控件。</param>
    ''' <returns>是否成功。</returns>
    ''' <remarks>获取加密图片文件的原始图片。</remarks>
Public Function EncGetImage(ByVal encFile As String, _
    ByVal pic As PictureBox) As Boolean
        Dim msKey As FileStream = Nothing
        Dim csDecrypt As CryptoStream = Nothing

        Try
            msKey = New FileStream(encFile, FileMode.Open)
            csDecrypt = New CryptoStream(msKey, _
                ENC.CreateDecryptor, CryptoStreamMode.Read)
            ' The image is decoded straight from the decrypting stream, so no plaintext copy is
            ' written to disk.
            pic.Image = Image.FromStream(csDecrypt)
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not (msKey Is Nothing) Then
                msKey.Close()
            End If
        End Try
    End Function

End Class
