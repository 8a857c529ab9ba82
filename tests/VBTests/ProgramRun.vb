Imports System.Diagnostics

' Runs a built console program of this solution under Mono, as the README does, and returns its lines.
Public Module ProgramRun
    Public Function OutputLines(exe As String, Optional environment As String = Nothing, Optional value As String = Nothing) As String()
        Dim info As New ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe))
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        info.RedirectStandardOutput = True
        If environment IsNot Nothing Then info.EnvironmentVariables(environment) = value
        Using process = System.Diagnostics.Process.Start(info)
            process.StandardInput.Close()
            Dim output = process.StandardOutput.ReadToEnd()
            process.WaitForExit()
            Return output.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function
End Module
