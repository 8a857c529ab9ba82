Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace Global.TALRONORGettingStarted.Utility.Encryption

    ''' <summary>
    ''' Hashes passphrases and encrypts files with AES, keyed from the passphrase. An encrypted file
    ''' holds the salt, the IV, the cipher text and an HMAC over all three, so a wrong passphrase
    ''' is told apart from the right one before anything is written.
    ''' </summary>
    Public Class Crypto

        ''' <summary>
        ''' Salt, IV and MAC sizes fix the file layout: salt (16) | IV (16) | cipher text | HMAC
        ''' (32). A file shorter than 64 bytes cannot hold one.
        ''' </summary>
        Private Const SaltSize As Integer = 16
        Private Const IVSize As Integer = 16
        ''' <summary>
        ''' 32 is the length of an HMAC-SHA256 result, which DecryptFile compares against the file's
        ''' last 32 bytes.
        ''' </summary>
        Private Const MacSize As Integer = 32
        ''' <summary>
        ''' Only KeyBytes reads the passphrase, so the hashing methods give the same result
        ''' whichever constructor was used.
        ''' </summary>
        Private ReadOnly m_passphrase As String

        Public Sub New()
            Me.New(String.Empty)
        End Sub

        Public Sub New(ByVal passphrase As String)
            m_passphrase = passphrase
        End Sub

        ''' <summary>
        ''' The SHA-256 hash of the text's UTF-8 bytes, as upper-case hexadecimal.
        ''' </summary>
        Public Function GetHashString(ByVal text As String) As String
            Using sha As SHA256 = SHA256.Create()
                ' BitConverter.ToString gives pairs like "AB-CD-…". Removing the hyphens leaves 64
                ' upper-case hex characters for the 32-byte hash.
                Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(text))).Replace("-", "")
            End Using
        End Function

        Public Function ValidPassword(ByVal text As String, ByVal hash As String) As Boolean
            ' The comparison ignores case, so a stored lower-case hex hash still matches.
            Return String.Equals(GetHashString(text), hash, StringComparison.OrdinalIgnoreCase)
        End Function

        Public Function EncryptFile(ByVal path As String) As Boolean
            ' Working in place is possible because ReadAllBytes loads the whole source before
            ' WriteAllBytes replaces it.
            Return EncryptFile(path, path)
        End Function

        Public Function EncryptFile(ByVal source As String, ByVal destination As String) As Boolean
            Try
                Dim plain As Byte() = File.ReadAllBytes(source)
                Dim salt As Byte() = New Byte(SaltSize - 1) {}
                ' A fresh random salt on each call gives a new key each time, so the same file and
                ' passphrase never produce the same output.
                Using random As New RNGCryptoServiceProvider()
                    random.GetBytes(salt)
                End Using
                ' The 64 derived bytes are split: bytes 0–31 become the AES-256 key and bytes
                ' 32–63 the HMAC key.
                Dim key As Byte() = KeyBytes(salt)
                Using aes As Aes = Aes.Create(), mac As New HMACSHA256(key.Skip(32).ToArray())
                    aes.Key = key.Take(32).ToArray()
                    Dim cipher As Byte() = aes.CreateEncryptor().TransformFinalBlock(plain, 0, plain.Length)
                    ' Aes.Create makes a random IV, which is stored after the salt. For example,
                    ' 25 bytes of plain text pad to 32 bytes of cipher (CBC with PKCS7 by
                    ' default), so the body is 64 bytes and the file 96.
                    Dim body As Byte() = salt.Concat(aes.IV).Concat(cipher).ToArray()
                    File.WriteAllBytes(destination, body.Concat(mac.ComputeHash(body)).ToArray())
                End Using
                Return True
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                Return False
            End Try
        End Function

        Public Function DecryptFile(ByVal path As String) As Boolean
            Return DecryptFile(path, path)
        End Function

        Public Function DecryptFile(ByVal source As String, ByVal destination As String) As Boolean
            Try
                Dim data As Byte() = File.ReadAllBytes(source)
                If data.Length < SaltSize + IVSize + MacSize Then Return False
                Dim salt As Byte() = data.Take(SaltSize).ToArray()
                ' The body is everything before the trailing MAC: salt, IV and cipher.
                Dim body As Byte() = data.Take(data.Length - MacSize).ToArray()
                ' Rederiving from the stored salt with the same passphrase gives the same 64 key
                ' bytes as at encryption.
                Dim key As Byte() = KeyBytes(salt)
                Using aes As Aes = Aes.Create(), mac As New HMACSHA256(key.Skip(32).ToArray())
                    ' The MAC is checked before any decryption or write. A wrong passphrase
                    ' derives a different MAC key, so it returns False and leaves the destination
                    ' untouched.
                    If Not mac.ComputeHash(body).SequenceEqual(data.Skip(body.Length)) Then Return False
                    aes.Key = key.Take(32).ToArray()
                    aes.IV = body.Skip(SaltSize).Take(IVSize).ToArray()
                    Dim start As Integer = SaltSize + IVSize
                    ' The cipher text starts at offset 32, after salt and IV, and runs to the end
                    ' of the body.
                    File.WriteAllBytes(destination, aes.CreateDecryptor().TransformFinalBlock(body, start, body.Length - start))
                End Using
                Return True
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                Return False
            End Try
        End Function

        Private Function KeyBytes(ByVal salt As Byte()) As Byte()
            ' PBKDF2 with 10000 iterations; this constructor uses HMAC-SHA1 as its pseudo-random
            ' function.
            Using derive As New Rfc2898DeriveBytes(Encoding.UTF8.GetBytes(m_passphrase), salt, 10000)
                Return derive.GetBytes(64)
            End Using
        End Function

    End Class

End Namespace
