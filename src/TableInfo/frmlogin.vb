' A login dialog that collects a SQL Server name, database and credentials, and checks them by
' opening and closing a connection before accepting. Callers can preset or read the fields through
' the properties and learn the result from Tag. Load sets Tag to empty, OK sets it to "OK" only
' after a successful test, and Cancel just hides the form, so Tag stays empty.
Imports System.Data.SqlClient

Namespace TableInfo
Public Class frmlogin

    Public Property SQLServer() As String
        Get
            Return txtSQLServer.Text
        End Get
        Set(ByVal Value As String)
            txtSQLServer.Text = Value
        End Set
    End Property

    Public Property Database() As String
        Get
            Return txtDatabase.Text
        End Get
        Set(ByVal Value As String)
            txtDatabase.Text = Value
        End Set
    End Property

    Public Property LoginName() As String
        Get
            Return txtLoginName.Text
        End Get
        Set(ByVal Value As String)
            txtLoginName.Text = Value
            ' An empty login name turns on Windows authentication, and the CheckedChanged handler
            ' then disables both credential boxes.
            If Value = "" Then chkWindowsAuthentication.Checked = True
        End Set
    End Property

    Public Property Password() As String
        Get
            Return txtPassword.Text
        End Get
        Set(ByVal Value As String)
            txtPassword.Text = Value
        End Set
    End Property

    Private Sub chkWindowsAuthentication_CheckedChanged( _
        ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkWindowsAuthentication.CheckedChanged

        txtLoginName.Enabled = Not chkWindowsAuthentication.Checked
        txtPassword.Enabled = Not chkWindowsAuthentication.Checked
    End Sub

    Private Sub frmlogin_Load( _
        ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load

        Me.Tag = ""
    End Sub

    Private Sub cmdOK_Click( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cmdOK.Click

        Try
            If chkWindowsAuthentication.Checked Then
                ' Clearing these means LoginName and Password read back empty afterwards, which
                ' the LoginName setter maps back to Windows authentication.
                txtLoginName.Text = ""
                txtPassword.Text = ""
            End If

            Cursor.Current = Cursors.WaitCursor

            TestConnection()

            Cursor.Current = Cursors.Default

            Me.Tag = "OK"
            Me.Hide()
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            ' Any failure, such as an unreachable server or a rejected login, leaves the form open
            ' with Tag still empty so the user can retry.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub cmdCancel_Click( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cmdCancel.Click

        Me.Hide()
    End Sub

    Private Sub TestConnection()
        ' The rewrite happens in the text box itself, so the SQLServer property returns "(local)"
        ' after a test.
        If txtSQLServer.Text.Trim = "." Then txtSQLServer.Text = "(local)"

        Dim ConnectionString As String
        Dim Builder As New SqlConnectionStringBuilder()

        Builder.DataSource = txtSQLServer.Text
        Builder.InitialCatalog = txtDatabase.Text

        If chkWindowsAuthentication.Checked Then
            Builder.IntegratedSecurity = True
        Else
            Builder.UserID = txtLoginName.Text
            Builder.Password = txtPassword.Text
        End If

        ConnectionString = Builder.ConnectionString

        Dim TestCnn As New SqlConnection(ConnectionString)

        ' Open throws on failure, which reaches the Catch in cmdOK_Click; the connection is only a
        ' probe and is closed at once.
        TestCnn.Open()
        TestCnn.Close()
    End Sub

    Private Sub txtSQLServer_Leave( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txtSQLServer.Leave

        ' Trimming on leave keeps stray spaces out of the values that TestConnection and the
        ' properties read.
        txtSQLServer.Text = txtSQLServer.Text.Trim
    End Sub

    Private Sub txtDatabase_Leave( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txtDatabase.Leave

        txtDatabase.Text = txtDatabase.Text.Trim
    End Sub

    Private Sub txtLoginName_Leave( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txtLoginName.Leave

        txtLoginName.Text = txtLoginName.Text.Trim
    End Sub

End Class
End Namespace
