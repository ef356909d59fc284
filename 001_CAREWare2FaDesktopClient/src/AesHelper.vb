' Encrypts and decrypts byte arrays or strings with AES-256 in CBC mode plus an HMAC-SHA256 tag,
' using one 32-byte key for both. Encrypt emits the IV, ciphertext and tag as one array, and
' Decrypt splits that layout, checks the tag and then decrypts. StringToKey hashes a passphrase
' into a key of the required length, and the string helpers convert through raw UTF-16 code units.
Imports System.IO
Imports System.Security.Cryptography

Public Class AesHelper

    ''' <summary>
    ''' A shared generator supplies a fresh random IV for every Encrypt call, so encrypting the same
    ''' data twice gives different output.
    ''' </summary>
    Private Shared rnd As RandomNumberGenerator = RandomNumberGenerator.Create()

    Public Shared Function EncryptString(data As String, key As Byte()) As Byte()
        Return Encrypt(StringToBytes(data), key)
    End Function

    Public Shared Function DecryptToString(data As Byte(), key As Byte()) As String
        Return BytesToString(Decrypt(data, key))
    End Function

    Public Shared Function Encrypt(data As Byte(), key As Byte()) As Byte()
        ' Validation.
        If data.Length < 1 Then
            Throw New Exception("Data length cannot be zero.")
        End If
        If key.Length <> 32 Then
            Throw New Exception("Key length must be 32.")
        End If

        Dim returnValue As Byte()
        Dim cipherText As Byte()
        Dim iv As Byte() = New Byte(15) {}
        ' This will be 16 bytes

        ' Create random IV.
        rnd.GetBytes(iv)

        ' Setup up AES.
        Using aes = New AesCryptoServiceProvider()
            aes.Mode = CipherMode.CBC
            aes.Padding = PaddingMode.PKCS7
            aes.Key = key
            aes.IV = iv

            ' Encrypt and add IV to the beginning.
            Using ms As MemoryStream = New MemoryStream(), transform = aes.CreateEncryptor(), cs = New CryptoStream(ms, transform, CryptoStreamMode.Write)
                cs.Write(data, 0, data.Length)
                ' FlushFinalBlock writes the PKCS7-padded last block before ms is read; without it
                ' the final block would be missing.
                cs.FlushFinalBlock()
                cipherText = ms.ToArray()
            End Using
        End Using

        ' Create HMAC of the cipherText.
        Dim hash = CreateHmac(key, cipherText)

        ' Copy values to the return byte array.
        returnValue = New Byte(iv.Length + cipherText.Length + hash.Length - 1) {}
        ' The layout is IV (16) | ciphertext | HMAC (32). For example, 5 bytes of data pad to one
        ' 16-byte block, giving 16 + 16 + 32 = 64 bytes.
        Buffer.BlockCopy(iv, 0, returnValue, 0, iv.Length)
        Buffer.BlockCopy(cipherText, 0, returnValue, iv.Length, cipherText.Length)
        Buffer.BlockCopy(hash, 0, returnValue, iv.Length + cipherText.Length, hash.Length)
        Return returnValue
    End Function

    ''' <summary>
    ''' Reverses Encrypt with the same key, and throws before any decryption if the tag over the
    ''' ciphertext does not match.
    ''' </summary>
    Public Shared Function Decrypt(data As Byte(), key As Byte()) As Byte()
        ' Validation.
        If data.Length < 49 Then
            Throw New Exception("Encrypted slice length cannot be zero.")
        End If
        If key.Length <> 32 Then
            Throw New Exception("Key length must be 32.")
        End If

        Dim returnValue As Byte()
        Dim iv = New Byte(15) {}
        ' This will be 16 bytes
        Dim cipherText = New Byte(data.Length - 16 - 32 - 1) {} ' (data length) - (IV length) - (HMAC length) - 1
        Dim hmacReceived = New Byte(31) {}
        ' Copy values to the return byte array.
        Buffer.BlockCopy(data, 0, iv, 0, iv.Length)
        ' The ciphertext is everything between the first 16 and the last 32 bytes; for a 64-byte
        ' input that is bytes 16 to 47.
        Buffer.BlockCopy(data, iv.Length, cipherText, 0, cipherText.Length)
        Buffer.BlockCopy(data, iv.Length + cipherText.Length, hmacReceived, 0, hmacReceived.Length)

        ' Check HMAC.
        Dim hmacCompare As IStructuralEquatable = hmacReceived
        ' Compares the received and recomputed tags element by element. The tag covers only the
        ' ciphertext, not the IV.
        If Not hmacCompare.Equals(CreateHmac(key, cipherText), StructuralComparisons.StructuralEqualityComparer) Then
            Throw New Exception("Invalid HMAC.")
        End If

        ' Setup up AES.
        Using aes = New AesCryptoServiceProvider()
            aes.Mode = CipherMode.CBC
            aes.Padding = PaddingMode.PKCS7
            aes.Key = key
            aes.IV = iv

            ' Decrypt.
            Using ms As MemoryStream = New MemoryStream(), transform = aes.CreateDecryptor(), cs = New CryptoStream(ms, transform, CryptoStreamMode.Write)
                cs.Write(cipherText, 0, cipherText.Length)
                cs.FlushFinalBlock()
                returnValue = ms.ToArray()
            End Using
        End Using

        Return returnValue
    End Function

    Public Shared Function StringToBytes(str As String) As Byte()
        If String.IsNullOrEmpty(str) Then
            Throw New Exception("String cannot be null or zero length.")
        End If
        Dim length = str.Length
        ' Len(New Char) is 2, so each UTF-16 code unit becomes two bytes in memory order with no
        ' encoding conversion; "abc" yields 6 bytes.
        Dim data = New Byte(length * Len(New Char) - 1) {}
        System.Buffer.BlockCopy(str.ToCharArray(), 0, data, 0, data.Length)
        Return data
    End Function

    Public Shared Function BytesToString(bytes As Byte()) As String
        Dim length As Double = bytes.Length
        ' Halves the byte count to size the char array, matching output from StringToBytes; 6
        ' bytes give 3 chars.
        Dim data = New Char(length / Len(New Char) - 1) {}
        System.Buffer.BlockCopy(bytes, 0, data, 0, bytes.Length)
        Return New String(data)
    End Function

    Public Shared Function StringToKey(key As String) As Byte()
        Using sha = SHA256.Create()
            ' SHA-256 always yields 32 bytes, the exact key length Encrypt and Decrypt demand,
            ' whatever the passphrase length.
            Return sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(key))
        End Using
    End Function

    Private Shared Function CreateHmac(key As Byte(), data As Byte()) As Byte()
        Using hm = New HMACSHA256(key)
            Return hm.ComputeHash(data)
        End Using
    End Function
End Class
