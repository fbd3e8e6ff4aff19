Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Friend Class Encryption
    Private Const Pswd As String = "PLACEHOLDER_PASSPHRASE"

    ' The key and IV, not transforms: a transform is made for each call, because not every
    ' runtime resets one after its final block.
    Private ReadOnly _keyBytes As Byte()
    ''' <summary>
    ''' Allocated in the constructor at the provider's IV length and never refilled, so every call
    ''' on this instance uses the same IV.
    ''' </summary>
    Private ReadOnly _iv As Byte()
    ''' <summary>
    ''' Salt for key derivation; exposed as Base64 through Salt so it can be stored and passed back
    ''' to the constructor to rebuild the same key.
    ''' </summary>
    Private ReadOnly _saltValueBytes As Byte()

    Public Sub New(salt As String)
        ' A null or empty salt makes a fresh random one, so ciphertext from an earlier instance
        ' decrypts only if that instance's Salt value is passed back in.
        If String.IsNullOrEmpty(salt) Then
            _saltValueBytes = GenerateSalt()
        Else
            _saltValueBytes = Convert.FromBase64String(salt)
        End If
        Dim derivedPassword As New Rfc2898DeriveBytes(Encoding.Unicode.GetBytes(Pswd), _saltValueBytes, 1)
        Dim tripleDes As New TripleDESCryptoServiceProvider()
        _iv = New Byte(tripleDes.IV.Length - 1) {}
        ' KeySize is in bits, so the default 192-bit TripleDES key needs 192 / 8 = 24 derived
        ' bytes.
        _keyBytes = derivedPassword.GetBytes(CInt(tripleDes.KeySize / 8))
    End Sub

    Public ReadOnly Property Salt() As String
        Get
            Return Convert.ToBase64String(_saltValueBytes)
        End Get
    End Property

    Friend Function Encrypt(input As String) As String
        ' A fresh random salt of 8 to 12 bytes is prepended to the plaintext on every call, so the
        ' same input gives a different ciphertext each time.
        Dim dataBytes As Byte() = AddSalt(Encoding.UTF8.GetBytes(input))
        ' SyncLock Me serializes Encrypt and Decrypt calls on one instance.
        SyncLock Me
            Using cipherStream As New MemoryStream()
                Using cryptoStream As New CryptoStream(cipherStream, New TripleDESCryptoServiceProvider().CreateEncryptor(_keyBytes, _iv), CryptoStreamMode.Write)
                    cryptoStream.Write(dataBytes, 0, dataBytes.Length)
                    cryptoStream.FlushFinalBlock()
                    Return Convert.ToBase64String(cipherStream.ToArray())
                End Using
            End Using
        End SyncLock
    End Function

    Friend Function Decrypt(input As String) As String
        ' Null or empty input is returned unchanged rather than Base64-decoded.
        If String.IsNullOrEmpty(input) Then
            Return input
        End If
        Dim dataBytes As Byte() = Convert.FromBase64String(input)
        ' The buffer is sized to the ciphertext length, which is at least the padded plaintext
        ' length, so one Read has room for the result.
        Dim decryptedBytes As Byte() = New Byte(dataBytes.Length - 1) {}
        Dim len As Integer
        SyncLock Me
            Using cipherStream As New MemoryStream(dataBytes)
                Using cryptoStream As New CryptoStream(cipherStream, New TripleDESCryptoServiceProvider().CreateDecryptor(_keyBytes, _iv), CryptoStreamMode.Read)
                    len = cryptoStream.Read(decryptedBytes, 0, decryptedBytes.Length)
                End Using
            End Using
        End SyncLock
        ' Rebuilds the salt length from the bits GenerateSalt stored; for a 10-byte salt (binary
        ' 1010) byte 0 gives 2, byte 1 gives 8 and bytes 2 and 3 give 0, so 10 bytes are skipped.
        Dim saltLength As Integer = (decryptedBytes(0) And &H3) Or (decryptedBytes(1) And &HC) Or (decryptedBytes(2) And &H30) Or (decryptedBytes(3) And &HC0)
        ' len, not the buffer length, bounds the copy, because the buffer is longer than the
        ' decrypted data.
        Dim pwd As Byte() = New Byte(len - saltLength - 1) {}
        Array.Copy(decryptedBytes, saltLength, pwd, 0, len - saltLength)
        Return Encoding.UTF8.GetString(pwd)
    End Function

    Private Function AddSalt(plainTextBytes As Byte()) As Byte()
        Dim saltValueBytes As Byte() = GenerateSalt()
        ' Allocate array, which will hold salt and plain text.
        Dim plainTextWithSaltBytes As Byte() = New Byte(plainTextBytes.Length + saltValueBytes.Length - 1) {}
        ' Copy salt and plain text to the resulting array.
        Array.Copy(saltValueBytes, plainTextWithSaltBytes, saltValueBytes.Length)
        Array.Copy(plainTextBytes, 0, plainTextWithSaltBytes, saltValueBytes.Length, plainTextBytes.Length)
        Return plainTextWithSaltBytes
    End Function

    Private Shared Function GenerateSalt() As Byte()
        ' Random.Next excludes its upper bound, so the length is 8 to 12; with the bias at most
        ' 12, only the fields in bytes 0 and 1 carry nonzero bits.
        Dim bias As Integer = New Random().Next(8, &HD)
        Dim bytes As Byte() = New Byte(bias - 1) {}
        Dim rng As New RNGCryptoServiceProvider()
        rng.GetNonZeroBytes(bytes)
        ' stuff the first 4 bytes with bias
        bytes(0) = CByte((bytes(0) And &HFC) Or (bias And &H3))
        bytes(1) = CByte((bytes(1) And &HF3) Or (bias And &HC))
        bytes(2) = CByte((bytes(2) And &HCF) Or (bias And &H30))
        bytes(3) = CByte((bytes(3) And &H3F) Or (bias And &HC0))
        Return bytes
    End Function

End Class
