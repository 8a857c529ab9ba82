' Shows a real form (under Xvfb where there is no display) and works it through its controls by name.
Public Class FormRun
    Implements IDisposable

    Public ReadOnly Form As Form

    Public Sub New(form As Form)
        Me.Form = form
        form.Show()
        Application.DoEvents()
    End Sub

    Public Function Find(Of T As Control)(name As String) As T
        Return CType(Form.Controls.Find(name, True).Single(), T)
    End Function

    Public Sub SetText(name As String, text As String)
        Find(Of Control)(name).Text = text
    End Sub

    Public Function GetText(name As String) As String
        Return Find(Of Control)(name).Text
    End Function

    Public Sub Click(name As String)
        Find(Of Button)(name).PerformClick()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
        Form.Dispose()
    End Sub
End Class
