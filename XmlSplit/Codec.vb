' Decrypts Base64 text with a Rijndael cipher whose key and IV are derived from a password
' recovered from a byte-shifted string table entry, and also offers a digit checksum and a pair of
' byte-shifting transforms. ShiftBytesDown undoes the +16 shift of ShiftBytesUp for bytes that
' land at 32 or above, and DecryptFromBase64 uses it to recover its password. Any decryption
' failure sets a shared error code on XmlSplitter and yields an empty string.
Imports System.IO
Imports System.Security.Cryptography


Public Class Codec
Public Function DecryptFromBase64(ByVal base64String As String) As String
Dim decrypted As Byte() = New Byte(0) {}
Try
    Dim cipherText As Byte() = Convert.FromBase64String(base64String)


    Dim tempA As String
    tempA = ShiftBytesDown(StringTable.CipherKeySource)
    ' The password is the eight characters from index 15 of the unshifted source, so that source
    ' must hold at least 23 characters or Substring throws into the Catch.
    Dim newNumber As String = tempA.Substring(15, 8)

    Dim saltStringBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(StringTable.CipherSaltSource)
    'New derive bytes creation
    Dim derivedBytes As New Rfc2898DeriveBytes(newNumber, saltStringBytes)

    Dim decryptor As System.Security.Cryptography.ICryptoTransform
    Dim crypto As New System.Security.Cryptography.RijndaelManaged()
    crypto.GenerateKey()

    ' Key and IV are read in order from one derivation stream, so the IV is the bytes after the
    ' key: with the default 256-bit key and 128-bit block that is 32 bytes, then 16.
    crypto.Key = derivedBytes.GetBytes(crypto.KeySize \ 8)
    crypto.IV = derivedBytes.GetBytes(crypto.BlockSize \ 8)
    decryptor = crypto.CreateDecryptor()

    Dim ms As MemoryStream = New MemoryStream()
    Dim cs As CryptoStream = New CryptoStream(ms, decryptor, CryptoStreamMode.Write)
    cs.Write(cipherText, 0, cipherText.Length)
    ' Closing the CryptoStream flushes the final block and removes padding, which must happen
    ' before ToArray reads the plaintext.
    cs.Close()
    ms.Close()
    decrypted = ms.ToArray()
Catch
    XmlSplit.Program.XmlSplitter.ErrorCode = 15
    ' An empty array makes the method return an empty string instead of throwing.
    decrypted = New Byte(-1) {}
End Try
If decrypted IsNot Nothing Then
    Return System.Text.Encoding.UTF8.GetString(decrypted)
Else
    Return String.Empty
End If
End Function

Public Function ComputeCheckSum(ByVal code As String) As Integer
Dim tNumB As Integer = 0
Dim aNumArr As Integer() = New Integer(9) {}
Dim xNum As Integer

'check if the code is correct lengt  if its not correct then return 0
If code.Trim().Length <> 10 Then
    Return 0
End If

'fill an array with integer values for each charactar in the code
xNum = 0
While xNum < 10
    ' Any non-digit character makes Convert.ToInt32 throw.
    aNumArr(xNum) = Convert.ToInt32(code.Substring(xNum, 1))
    xNum += 1
End While

'create a new value base on the aNumArr
xNum = 0
While xNum < 10
    ' Digits above 5 count one less and the rest count one more, so 0123456789 sums to
    ' 1+2+3+4+5+6+5+6+7+8 = 47.
    tNumB += If(aNumArr(xNum) > 5, aNumArr(xNum) - 1, aNumArr(xNum) + 1)
    xNum += 1
End While

Return tNumB
End Function

Public Function ShiftBytesUp(ByVal instring As String) As String
Dim returnString As String = String.Empty

Dim len1 As Integer = System.Text.Encoding.UTF8.GetByteCount(instring.ToCharArray())

Dim bytebuff1 As Byte() = New Byte(len1 - 1) {}
Dim charbuff As Char() = instring.ToCharArray()
System.Text.Encoding.UTF8.GetBytes(charbuff, 0, charbuff.Length, bytebuff1, 0)

Dim returnBuff As Byte() = New Byte(len1 - 1) {}

Dim i As Integer = 0
While i < bytebuff1.Length
    ' Any byte above 239 overflows 255 here, and Convert.ToByte throws.
    returnBuff(i) = Convert.ToByte(bytebuff1(i) + 16)
    i += 1
End While
returnString = System.Text.Encoding.UTF8.GetString(returnBuff)
Return returnString
End Function


Public Function ShiftBytesDown(ByVal encrypted As String) As String
Dim returnString As String = String.Empty

Dim len1 As Integer = System.Text.Encoding.UTF8.GetByteCount(encrypted.ToCharArray())

Dim bytebuff1 As Byte() = New Byte(len1 - 1) {}
Dim charbuff As Char() = encrypted.ToCharArray()
System.Text.Encoding.UTF8.GetBytes(charbuff, 0, charbuff.Length, bytebuff1, 0)

Dim returnBuff As Byte() = New Byte(len1 - 1) {}

Dim i As Integer = 0
While i < bytebuff1.Length
    returnBuff(i) = Convert.ToByte(bytebuff1(i) - 16)
    ' Results below 32 keep the original byte: 0x30 becomes 0x20, but 0x2F stays 0x2F. Bytes below
    ' 16 make Convert.ToByte throw on the negative result.
    If returnBuff(i) < 32 Then
        returnBuff(i) = bytebuff1(i)
    End If
    i += 1
End While
returnString = System.Text.Encoding.UTF8.GetString(returnBuff)
Return returnString
End Function


End Class
