Imports EncryptionTest

Public Class CryptoFormTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own temp folder, plain
    ''' file and form.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    Private ReadOnly plainFile As String = Path.Combine(folder, "cryptonotes.txt")
    Private ReadOnly plainText As String = "Secret notes" & vbCrLf & "second line"
    ''' <summary>
    ''' The form is shown during field initialisation, before the constructor body fills in the
    ''' passphrase and file name.
    ''' </summary>
    Private ReadOnly run As New FormRun(New frmCrypto())

    Public Sub New()
        Directory.CreateDirectory(folder)
        File.WriteAllText(plainFile, plainText)
        run.SetText("txtPassphrase", "open sesame")
        run.SetText("txtFilename", plainFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        run.Dispose()
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub CheckPassphraseShowsHexHashAndValidity()
        run.SetText("txtValidation", "open sesame")
        run.Click("btnCheck")
        ' 64 upper-case hex digits are the 32-byte SHA-256 shown by GetHashString.
        Assert.Matches("^[0-9A-F]{64}$", run.GetText("lblHash"))
        Assert.Equal("Passphrase is valid.", run.GetText("lblValidation"))

        ' One extra character changes the hash, so the second check fails.
        run.SetText("txtValidation", "open sesame!")
        run.Click("btnCheck")
        Assert.Equal("Passphrase is NOT valid.", run.GetText("lblValidation"))
    End Sub

    <Fact>
    Public Sub EncryptWritesEncFile()
        run.Click("btnEncrypt")
        Assert.Equal("Encryption successful to file: " & plainFile & ".enc", run.GetText("lblStatus"))
        ' The .enc file is salt, IV, cipher and MAC, so its bytes cannot equal the plain file's.
        Assert.NotEqual(File.ReadAllBytes(plainFile), File.ReadAllBytes(plainFile & ".enc"))
    End Sub

    <Fact>
    Public Sub DecryptWritesPlainFileAndShowsIt()
        run.Click("btnEncrypt")
        run.Click("btnDecrypt")
        ' With Replace File off, decrypt reads cryptonotes.txt.enc and writes _plain before the
        ' extension, in the same folder.
        Dim decrypted = Path.Combine(folder, "cryptonotes_plain.txt")
        Assert.Equal("Decryption successful to file: " & decrypted, run.GetText("lblStatus"))
        Assert.Equal(File.ReadAllBytes(plainFile), File.ReadAllBytes(decrypted))
        Assert.Equal(plainText, run.GetText("txtOutput"))
    End Sub

    <Fact>
    Public Sub ReplaceFileEncryptsAndDecryptsInPlace()
        ' Replace mode passes the same path as source and destination, so both steps overwrite
        ' cryptonotes.txt.
        run.Find(Of CheckBox)("chkReplace").Checked = True
        run.Click("btnEncrypt")
        Assert.NotEqual(plainText, File.ReadAllText(plainFile))
        run.Click("btnDecrypt")
        Assert.StartsWith("Decryption successful", run.GetText("lblStatus"))
        Assert.Equal(plainText, File.ReadAllText(plainFile))
    End Sub

    <Fact>
    Public Sub FailuresAreReported()
        run.SetText("txtFilename", "")
        run.Click("btnEncrypt")
        Assert.Equal("Please enter a filename to encrypt.", run.GetText("lblStatus"))

        ' A missing file makes ReadAllBytes throw FileNotFoundException, which EncryptFile turns
        ' into False.
        run.SetText("txtFilename", Path.Combine(folder, "missing.txt"))
        run.Click("btnEncrypt")
        Assert.StartsWith("*** Encryption Failed ***", run.GetText("lblStatus"))

        run.SetText("txtFilename", plainFile)
        run.Click("btnEncrypt")
        ' A different passphrase derives different keys, so the HMAC check fails before anything
        ' is written; the next assert depends on that.
        run.SetText("txtPassphrase", "another passphrase")
        run.Click("btnDecrypt")
        Assert.StartsWith("*** Decryption Failed ***", run.GetText("lblStatus"))
        Assert.False(File.Exists(Path.Combine(folder, "cryptonotes_plain.txt")))
    End Sub
End Class
