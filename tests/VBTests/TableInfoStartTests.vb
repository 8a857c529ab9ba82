Imports TableInfo

' TableInfo's main window under Xvfb, with the SQL Server stand-in of stubs/ running: the login dialog it
' shows on start is worked from a timer, which runs inside the dialog's modal loop.
Public Class TableInfoStartTests

    ''' <summary>
    ''' The timer only ticks while a message loop runs, so the work happens inside the login
    ''' dialog's modal loop started by frmMain's Shown.
    ''' </summary>
    Private Shared Sub WhenLoginShows(work As Action(Of frmlogin))
        Dim timer As New Timer() With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                ' Polls every 50 ms until a visible login dialog exists; one that is only created
                ' or still hidden is skipped.
                Dim login = Application.OpenForms.OfType(Of frmlogin)().FirstOrDefault(Function(f) f.Visible)
                If login Is Nothing Then Return
                ' Disposing the timer stops it, so the work runs exactly once.
                timer.Dispose()
                work(login)
            End Sub
        timer.Start()
    End Sub

    Private Shared Function Find(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    <Fact>
    Public Sub LoginOpensTheMainWindowWithOwnersAndTables()
        WhenLoginShows(Sub(login)
                           Find(Of TextBox)(login, "txtPassword").Text = "northwind"
                           Find(Of Button)(login, "cmdOK").PerformClick()
                       End Sub)
        Using run As New FormRun(New frmMain())
            Dim owner = run.Find(Of TreeView)("tvwTables").Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Northwind")
            ' Checks that frmMain re-enables itself after the dialog returns.
            Assert.True(run.Form.Enabled)
            ' The names are sorted, since the tree keeps the order of the query rows.
            Assert.Equal({"Categories", "Products", "Suppliers"}, owner.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).OrderBy(Function(n) n))
        End Using
    End Sub

    <Fact>
    Public Sub CancelEndsTheProgramAndWindowsSignInDisablesTheBoxes()
        WhenLoginShows(Sub(login)
                           Find(Of CheckBox)(login, "chkWindowsAuthentication").Checked = True
                           Assert.False(Find(Of TextBox)(login, "txtLoginName").Enabled)
                           Assert.False(Find(Of TextBox)(login, "txtPassword").Enabled)
                           Find(Of Button)(login, "cmdCancel").PerformClick()
                       End Sub)
        Dim main As New frmMain()
        Using run As New FormRun(main)
            ' Cancel leaves the Tag other than "OK", so Shown calls Close. That disposes the shown
            ' form before FormRun's constructor returns.
            Assert.True(main.IsDisposed)
        End Using
    End Sub
End Class
