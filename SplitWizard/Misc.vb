''' <summary>
''' Offers a reversible byte shift for strings, decryption of a Base64 trial key, and a digit score
''' for ten-digit codes. Encode adds 16 to each UTF-8 byte and Decrypt subtracts it. DecryptTrialKey
''' runs Decrypt on stored key material to recover the password from which its Rijndael key and IV
''' are derived.
''' </summary>
Public Class Misc

    Public Sub New()
    End Sub

    Public Function Encode(ByVal instring As String) As String
        Dim outstring As String = String.Empty
        Dim count As Integer = System.Text.Encoding.UTF8.GetByteCount(instring.ToCharArray())
        Dim byteSource(count - 1) As Byte
        Dim charSource() As Char = instring.ToCharArray()
        System.Text.Encoding.UTF8.GetBytes(charSource, 0, charSource.Length, byteSource, 0)
        Dim byteDest(count - 1) As Byte
        For i As Integer = 0 To byteSource.Length - 1 Step 1
            ' Convert.ToByte throws OverflowException for any byte above 239; for ASCII, 'A' (65)
            ' becomes 'Q' (81).
            byteDest(i) = System.Convert.ToByte(byteSource(i) + 16)
        Next
        outstring = System.Text.Encoding.UTF8.GetString(byteDest)
        Return outstring
    End Function

    Public Function Decrypt(ByVal encrypted As String) As String
        Dim outstring As String = String.Empty
        Dim count As Integer = System.Text.Encoding.UTF8.GetByteCount(encrypted.ToCharArray())
        Dim byteSource(count - 1) As Byte
        Dim charSource() As Char = encrypted.ToCharArray()
        System.Text.Encoding.UTF8.GetBytes(charSource, 0, charSource.Length, byteSource, 0)
        Dim byteDest(count - 1) As Byte
        For i As Integer = 0 To byteSource.Length - 1 Step 1
            byteDest(i) = System.Convert.ToByte(byteSource(i) - 16)
            ' Results below 32 fall back to the source byte, so bytes 16 to 47 pass through
            ' unchanged; 'Q' (81) becomes 'A' (65), while '!' (33) stays '!'. A source byte under
            ' 16 makes Convert.ToByte throw.
            If byteDest(i) < 32 Then
                byteDest(i) = byteSource(i)
            End If
        Next
        outstring = System.Text.Encoding.UTF8.GetString(byteDest)
        Return outstring
    End Function

    Public Function DecryptTrialKey(ByVal base64String As String) As String
        ' The shared trial limit on IntroForm is set on every call, whether or not decryption
        ' succeeds.
        IntroForm.maxTrialDate = New DateTime(2013, 3, 30)

        Dim EnteredLicense(0) As Byte
        Try
            'Convert the Base64 UUEncoded input into binary output.
            Dim binaryData() As Byte
            binaryData = System.Convert.FromBase64String(base64String)

            Dim iv As String = Decrypt(KeyMaterial.InitVector1)
            ' The password is the eight characters starting at index 15 of the decoded vector; a
            ' shorter string makes Substring throw, which the Catch turns into an empty result.
            Dim salt As String = iv.Substring(15, 8)
            Dim saltValueBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(KeyMaterial.SaltValue)

            Dim rfc2898DeriveBytes As New System.Security.Cryptography.Rfc2898DeriveBytes(salt, saltValueBytes)
            Dim rm As New System.Security.Cryptography.RijndaelManaged()
            rm.GenerateKey()
            ' Key and IV are read in sequence from one derivation stream, so their order matters:
            ' with the default sizes this takes 32 bytes, then 16. The key from GenerateKey is
            ' overwritten here.
            rm.Key = rfc2898DeriveBytes.GetBytes(rm.KeySize() \ 8)
            rm.IV = rfc2898DeriveBytes.GetBytes(rm.BlockSize() \ 8)

            Dim decryptor As System.Security.Cryptography.ICryptoTransform = rm.CreateDecryptor()

            Dim memStream As New System.IO.MemoryStream()
            Dim cryptStream As New System.Security.Cryptography.CryptoStream(memStream, decryptor, System.Security.Cryptography.CryptoStreamMode.Write)
            cryptStream.Write(binaryData, 0, binaryData.Length)
            cryptStream.Close()
            memStream.Close()
            EnteredLicense = memStream.ToArray()

        Catch
            ' Bad Base64, a wrong key or bad padding all end here, and the empty array decodes to
            ' an empty string.
            EnteredLicense = New Byte(-1) {}
        End Try

        If Not (EnteredLicense Is Nothing) Then
            'Convert the decrypted binary data back into a string.
            Return System.Text.UnicodeEncoding.UTF8.GetString(EnteredLicense)
        End If
        Return String.Empty

    End Function

    Public Function CheckSum(ByVal code As String) As Integer
        IntroForm.maxTrialDate = New DateTime(2013, 3, 30)
        Dim 数据 As Integer() = New Integer(9) {}
        Dim 数据进行计算 As Integer = 0
        ' Codes whose trimmed length isn't ten score 0; a non-digit character makes
        ' Convert.ToInt32 throw FormatException.
        If code.Trim().Length <> 10 Then
            Return 0
        End If

        Dim i As Integer = 0

        While i < 10
            数据(i) = Convert.ToInt32(code.Substring(i, 1))
            i += 1
        End While

        i = 0

        While i < 10
            数据进行计算 += If(数据(i) > 5, 数据(i) - 1, 数据(i) + 1)
            i += 1
        End While

        Return 数据进行计算

    End Function
End Class
