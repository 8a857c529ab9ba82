' A Windows Forms test window that drives the Crypto class for password hashing, password
' checking, and file encryption and decryption. Each button handler creates its own Crypto, reads
' the passphrase and filename boxes, makes one Crypto call, and reports the result in the labels.
' When Replace is unchecked, encryption and decryption share a naming rule: encryption writes
' name.enc, and decryption reads name.enc and writes a "_plain" copy next to the original.
Option Explicit On

Imports System.Environment
Imports System.IO
Imports TALRONORGettingStarted.Utility.Encryption

Public Class frmCrypto

    Public Const CodeVersion As String = "01.00.01"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New frmCrypto)
    End Sub

    Private Sub frmCrypto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Adds the code version to the designer's caption, so the title ends in " - V01.00.01".
        Text = Text & " - V" & CodeVersion
        lblValidation.Text = String.Empty
        lblHash.Text = String.Empty
    End Sub

#Region " End User Event Handlers "

    Private Sub btnCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheck.Click
        Dim objCrypto As Crypto = New Crypto
        Dim strHash As String

        ' The hash comes from the passphrase box, and the validation box is then checked against
        ' that hash, so the result compares the two boxes.
        strHash = objCrypto.GetHashString(txtPassphrase.Text)
        lblHash.Text = strHash
        If objCrypto.ValidPassword(txtValidation.Text, strHash) Then
            lblValidation.Text = "Passphrase is valid."
        Else
            lblValidation.Text = "Passphrase is NOT valid."
        End If

    End Sub

    Private Sub btnEncrypt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEncrypt.Click
        ' The key object is built from the trimmed passphrase, while the Check button hashes the
        ' untrimmed text.
        Dim objCrypto As Crypto = New Crypto(txtPassphrase.Text.Trim)
        Dim strFile As String
        Dim blnSuccess As Boolean

        strFile = txtFilename.Text.Trim
        If strFile.Length > 0 Then
            Cursor.Current = Cursors.WaitCursor
            lblStatus.Text = "Encrypting..."
            lblStatus.Refresh()
            txtOutput.Text = String.Empty
            txtOutput.Refresh()
            ' The one-argument overload encrypts in place, so strFile still names the file shown
            ' afterwards.
            If chkReplace.Checked Then
                blnSuccess = objCrypto.EncryptFile(strFile)
            Else
                ' For example, C:\data.txt is encrypted to C:\data.txt.enc. strFile is reassigned
                ' so the output box shows the encrypted file.
                strFile = strFile & ".enc"
                blnSuccess = objCrypto.EncryptFile(txtFilename.Text.Trim, strFile)
            End If
            If blnSuccess Then
                txtOutput.Text = GetFileContents(strFile)
                lblStatus.Text = "Encryption successful to file: " & strFile
            Else
                lblStatus.Text = "*** Encryption Failed *** - check that the file " & _
                    "to encrypt exists and is not locked."
            End If
            Cursor.Current = Cursors.Default
        Else
            lblStatus.Text = "Please enter a filename to encrypt."
        End If

    End Sub

    Private Sub btnDecrypt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecrypt.Click
        Dim objCrypto As Crypto = New Crypto(txtPassphrase.Text.Trim)
        Dim strFile As String
        Dim strEncrypted As String
        Dim blnSuccess As Boolean
        Dim intDot As Integer

        strFile = txtFilename.Text.Trim
        If strFile.Length > 0 Then
            Cursor.Current = Cursors.WaitCursor
            lblStatus.Text = "Decrypting..."
            lblStatus.Refresh()
            txtOutput.Text = String.Empty
            txtOutput.Refresh()
            If chkReplace.Checked Then
                blnSuccess = objCrypto.DecryptFile(strFile)
            Else
                ' For example, C:\data.txt decrypts C:\data.txt.enc into C:\data_plain.txt. A name
                ' with no dot, such as readme, gets the suffix at the end and becomes
                ' readme_plain.
                strEncrypted = strFile & ".enc"
                intDot = strFile.LastIndexOf(".")
                If intDot < 0 Then intDot = strFile.Length
                strFile = strFile.Insert(intDot, "_plain")
                blnSuccess = objCrypto.DecryptFile(strEncrypted, strFile)
            End If
            If blnSuccess Then
                ' Shows the file that was written: the original path when replacing in place, or
                ' the "_plain" copy otherwise.
                txtOutput.Text = GetFileContents(strFile)
                lblStatus.Text = "Decryption successful to file: " & strFile
            Else
                lblStatus.Text = "*** Decryption Failed *** - check that the file " & _
                "to decrypt exists and is not locked."
            End If
            Cursor.Current = Cursors.Default
        Else
            lblStatus.Text = "Please enter a filename to decrypt."
        End If
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        With OpenFileDialog1
            .FileName = txtFilename.Text
            .InitialDirectory = CurrentDirectory
            .CheckFileExists = True
            ' The dialog result is not checked. Whatever FileName holds afterwards is copied back
            ' to the textbox.
            .ShowDialog()
            txtFilename.Text = .FileName
        End With
    End Sub
#End Region

#Region " Private Routines "
    ''' <summary>
    ''' Reads the whole file as text with StreamReader's default decoding, so encrypted output may
    ''' show as unreadable characters. A missing file gives an empty string instead of an error.
    ''' </summary>
    Private Function GetFileContents(ByVal FileName As String) As String
        Dim strContents As String
        If File.Exists(FileName) Then
            Dim objReader As StreamReader = New StreamReader(FileName)

            strContents = objReader.ReadToEnd()
            objReader.Close()
            Return strContents
        Else
            Return String.Empty
        End If

    End Function

#End Region

End Class
