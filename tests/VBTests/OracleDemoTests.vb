Imports MySqlConnector

' Runs OracleDemo once against the seeded MariaDB (stubs/start.sh) and checks each call's lines.
Public Class OracleDemoRun
    ''' <summary>
    ''' The output of one program run is shared by every test through IClassFixture.
    ''' </summary>
    Public ReadOnly Lines As String()

    Public Sub New()
        ' UseDataSet writes the third column of tiger's first row; the seed's value is put back first.
        Using connection = OracleDemoTests.Open("tiger"),
              command As New MySqlCommand("UPDATE emp SET JOB = @job ORDER BY EMPNO LIMIT 1", connection)
            ' The first tiger row by EMPNO is reset, so the later "JONES" check can only pass if
            ' this run's UseDataSet wrote it.
            command.Parameters.AddWithValue("@job", "ANALYST")
            command.ExecuteNonQuery()
        End Using
        Lines = OutputLines("VSNet1VB.exe")
    End Sub
End Class

Public Class OracleDemoTests
    Implements IClassFixture(Of OracleDemoRun)

    Private ReadOnly lines As String()

    Public Sub New(run As OracleDemoRun)
        lines = run.Lines
    End Sub

    Friend Shared Function Open(user As String) As MySqlConnection
        ' Connects straight to MariaDB, with the database named after the user, matching how the
        ' stub maps a user id.
        Dim connection As New MySqlConnection("Server=localhost;User ID=" & user & ";Password=<password>;Database=" & user)
        connection.Open()
        Return connection
    End Function

    ' The lines OracleDemo should print for these rows of the user's emp.
    Private Shared Function Expected(user As String, where As String) As String()
        Dim rows As New List(Of String)
        Using connection = Open(user), command As New MySqlCommand("SELECT EMPNO, ENAME FROM emp " & where & " ORDER BY EMPNO", connection),
              reader = command.ExecuteReader()
            While reader.Read()
                ' The format must match the demo's printed lines exactly, because whole arrays are
                ' compared.
                rows.Add(String.Format("empno = {0}, ename = {1}", reader(0), reader(1)))
            End While
        End Using
        Return rows.ToArray()
    End Function

    <Fact>
    Public Sub TestConnSaysHelloOrFailedConnect()
        Assert.Equal("Hello Oracle", lines(0))
        ' A separate run with MARIADB_PORT=1 makes the stub's connection fail, so the first line
        ' must be the failure message.
        Assert.Equal("Failed connect", OutputLines("VSNet1VB.exe", "MARIADB_PORT", "1")(0))
    End Sub

    <Fact>
    Public Sub UseDataReaderPrintsEveryRowOfScottsEmp()
        Dim rows = Expected("scott", "")
        ' Output order is the hello line, all of scott's rows, all of tiger's, scott's EMPNO >
        ' 7000, then scott's department 10. Each test skips by the counts before it; for example,
        ' with 14 and 14 rows the parameter query starts at index 29.
        Assert.Equal(rows, lines.Skip(1).Take(rows.Length))
    End Sub

    <Fact>
    Public Sub UseDataSetPrintsTigersRowsAndWritesJonesBack()
        Dim rows = Expected("tiger", "")
        Assert.Equal(rows, lines.Skip(1 + Expected("scott", "").Length).Take(rows.Length))
        Using connection = Open("tiger"), command As New MySqlCommand("SELECT JOB FROM emp ORDER BY EMPNO LIMIT 1", connection)
            Assert.Equal("JONES", command.ExecuteScalar())
        End Using
    End Sub

    <Fact>
    Public Sub UseParmQueryPrintsOnlyEmpnoAbove7000()
        Dim rows = Expected("scott", "WHERE EMPNO > 7000")
        Dim before = 1 + Expected("scott", "").Length + Expected("tiger", "").Length
        Assert.Equal(rows, lines.Skip(before).Take(rows.Length))
        ' Guards against a filter that happens to keep every row, which would make the slice check
        ' above meaningless.
        Assert.NotEqual(Expected("scott", "").Length, rows.Length)
    End Sub

    <Fact>
    Public Sub UseProcedurePrintsDepartment10ThroughTheCursor()
        Dim rows = Expected("scott", "WHERE DEPTNO = 10")
        Assert.Equal(rows, lines.Skip(lines.Length - rows.Length))
        ' The total count shows there are no lines beyond the five expected groups.
        Assert.Equal(1 + Expected("scott", "").Length + Expected("tiger", "").Length +
                     Expected("scott", "WHERE EMPNO > 7000").Length + rows.Length, lines.Length)
    End Sub
End Class
