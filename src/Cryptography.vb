Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Module Cryptography

    ''' <summary>
    ''' Encrypts with Rijndael, keyed by the 16-byte MD5 hash of the UTF-8 password, which makes a
    ''' 128-bit key. It returns Base64 of the 16-byte IV followed by the ciphertext, the layout
    ''' getDecodeString reads back.
    ''' </summary>
    Public Function getEncodeString(ByVal source As String, ByVal password As String) As String

        Dim rm As New RijndaelManaged
        Dim md5 As New MD5CryptoServiceProvider

        Dim pwdHash As Byte() = md5.ComputeHash(Encoding.UTF8.GetBytes(password))
        md5.Clear()
        rm.Key = pwdHash
        ' A new random IV is made on every call, so the same text and password give different
        ' output each time. It is stored unencrypted at the front so decryption can recover it.
        rm.GenerateIV()

        Dim IV As Byte() = rm.IV

        Dim ms As New MemoryStream
        ms.Write(IV, 0, IV.Length)

        Dim encrypter As CryptoStream = New CryptoStream(ms, rm.CreateEncryptor(), CryptoStreamMode.Write)

        Dim bSource As Byte() = Encoding.UTF8.GetBytes(source)
        encrypter.Write(bSource, 0, bSource.Length)
        ' FlushFinalBlock writes the padded last block, so ms must only be read after it. A 5-byte
        ' source pads to one 16-byte block, giving 32 bytes and 44 Base64 characters.
        encrypter.FlushFinalBlock()

        Dim fData As Byte() = ms.ToArray
        Dim result As String = Convert.ToBase64String(fData)

        encrypter.Close()
        rm.Clear()

        Return result

    End Function

    ''' <summary>
    ''' Reverses getEncodeString: the first 16 bytes are taken as the IV, and the rest is decrypted
    ''' with the same MD5-derived key.
    ''' </summary>
    Public Function getDecodeString(ByVal source As String, ByVal password As String) As String
        Dim rm As New RijndaelManaged
        Dim md5 As New MD5CryptoServiceProvider
        Dim IV_len As Integer = 16 '16Bytes

        Dim pwdHash As Byte() = md5.ComputeHash(Encoding.UTF8.GetBytes(password))
        md5.Clear()

        Dim crypted As Byte() = Convert.FromBase64String(source)
        Dim ms As New MemoryStream(crypted)

        Dim IV As Byte() = New Byte(15) {}
        ms.Read(IV, 0, IV_len)
        rm.IV = IV
        rm.Key = pwdHash

        Dim decrypter As CryptoStream = New CryptoStream(ms, rm.CreateDecryptor, CryptoStreamMode.Read)
        ' The plaintext is never longer than the ciphertext, because padding is stripped, so this
        ' buffer is big enough. length records how many bytes were filled, and only those are
        ' decoded.
        Dim decrypted As Byte() = New Byte(CInt(ms.Length - IV_len)) {}
        Dim length As Integer = decrypter.Read(decrypted, 0, decrypted.Length)
        Dim result As String = Encoding.UTF8.GetString(decrypted, 0, length)

        decrypter.Close()
        rm.Clear()

        Return result
    End Function

    ''' <summary>
    ''' Returns the MD5 hash of input as a hexadecimal string, using the ASP.NET
    ''' forms-authentication helper.
    ''' </summary>
    Public Function getMD5Web(ByVal input As String) As String
        Return System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(input, "MD5")
    End Function

End Module
