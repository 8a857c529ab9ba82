Imports System.Data.SqlClient
Imports TableInfoData

Namespace TableInfo
    ''' <summary>
    ''' The main window: on start it shows the login dialog over itself, then lists the owners with
    ''' their tables; double-clicking a table shows its details.
    ''' </summary>
    Public Class frmMain
        Inherits Form

        ''' <summary>
        ''' WithEvents is what lets the Handles clause below bind the double-click handler.
        ''' </summary>
        Private WithEvents tvwTables As New TreeView()
        ''' <summary>
        ''' Set in Shown after a successful login and reused for every details window.
        ''' </summary>
        Private m_ConnectionString As String

        <STAThread()>
        Public Shared Sub Main()
            Application.Run(New frmMain)
        End Sub

        Public Sub New()
            Text = "TableInfo"
            ClientSize = New Drawing.Size(360, 480)
            tvwTables.Name = "tvwTables"
            tvwTables.Dock = DockStyle.Fill
            Controls.Add(tvwTables)
        End Sub

        ''' <summary>
        ''' Using Shown rather than Load lets the login dialog appear over an already visible main
        ''' window.
        ''' </summary>
        Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
            Dim Login As New frmlogin()
            Login.ShowDialog(Me)
            ' Mono leaves the owner disabled when a dialog hides itself instead of closing.
            Enabled = True
            ' Only a Tag of "OK" continues; anything else, including Nothing, closes the main form
            ' and so ends Application.Run.
            If CStr(Login.Tag) <> "OK" Then
                Close()
                Return
            End If

            ' An empty login name means Windows sign-in.
            Dim Builder As New SqlConnectionStringBuilder()
            Builder.DataSource = Login.SQLServer
            Builder.InitialCatalog = Login.Database
            If Login.LoginName = "" Then
                Builder.IntegratedSecurity = True
            Else
                Builder.UserID = Login.LoginName
                Builder.Password = Login.Password
            End If
            m_ConnectionString = Builder.ConnectionString
            ' The dialog is disposed only after its server, database and credentials have been
            ' read.
            Login.Dispose()

            Dim TableInfo As DataSet = New SQLTableDetails().GetTableList(m_ConnectionString)
            ' For each owner, every table row is scanned and kept when its schema value equals the
            ' owner's. An owner with no matching tables still gets an empty node.
            For Each Owner As DataRow In TableInfo.Tables("TableOwners").Rows
                Dim OwnerNode As TreeNode = tvwTables.Nodes.Add(Owner("Table_Schema").ToString())
                For Each Table As DataRow In TableInfo.Tables("TableList").Rows
                    If Table("Table_Schema").Equals(Owner("Table_Schema")) Then OwnerNode.Nodes.Add(Table("Table_Name").ToString())
                Next
            Next
            tvwTables.ExpandAll()
        End Sub

        Private Sub tvwTables_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) _
            Handles tvwTables.NodeMouseDoubleClick

            ' Root nodes are owners, so only a table node (one with a parent) opens details.
            If e.Node.Parent Is Nothing Then Return
            Dim Details As New frmTableInfo()
            Details.ConnectionString = m_ConnectionString
            ' Gives "owner.table", for example "Northwind.Products".
            Details.TableName = e.Node.Parent.Text & "." & e.Node.Text
            Details.ShowDialog(Me)
            Details.Dispose()
        End Sub
    End Class
End Namespace
