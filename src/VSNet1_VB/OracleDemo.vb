' Walks through five ways of using an Oracle database via System.Data.OracleClient: opening a
' connection, streaming rows with a reader, filling and updating a DataSet through an adapter,
' binding a named query parameter, and reading rows from a stored procedure's output cursor. Main
' runs them in order on one instance. Each method builds its own connection and shares no state.
' Each catches exceptions and writes to the console, so a failure in one does not stop the later
' calls.
Imports System.Data.OracleClient

Class OracleDemo

    Public Sub TestConn()
        Dim Connection = New OracleConnection
        Connection.ConnectionString = "data source=zzz;user id=scott;password=<password>"
        Try
            Connection.Open()
            Console.WriteLine("Hello Oracle")
        Catch ex As Exception
            Console.WriteLine("Failed connect")
        Finally
            ' Close runs only if Open succeeded; Dispose runs whether or not the connection ever
            ' opened.
            If (Connection.State = ConnectionState.Open) Then
                Connection.Close()
            End If
            Connection.Dispose()
        End Try
    End Sub

    Public Sub UseDataReader()
        Dim Connection = New OracleClient.OracleConnection
        Connection.ConnectionString = "data source=zzz;user id=scott;password=<password>"
        Dim Command = New OracleClient.OracleCommand("select * from emp", Connection)
        Try
            Connection.Open()
            Dim DataReader As OracleClient.OracleDataReader
            DataReader = Command.ExecuteReader()
            ' Rows are read forward-only, one per Read call; the loop ends when Read returns
            ' False, so an empty result prints nothing.
            While (DataReader.Read() = True)
                Console.WriteLine("empno = {0}, ename = {1}", DataReader.Item("empno"), DataReader.Item("ename"))
            End While
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        Finally
            If (Connection.State = ConnectionState.Open) Then
                Connection.Close()
            End If
            Command.Dispose()
            Connection.Dispose()
        End Try
    End Sub

    Public Sub UseDataSet()
        Dim DataSet = New DataSet
        ' The adapter creates its own connection from the string, and Fill and Update open and
        ' close it themselves.
        Dim DataAdapter = New OracleClient.OracleDataAdapter("select * from emp", "data source=zvm43;user id=tiger;password=<password>")
        ' The builder derives the update commands from the adapter's select, which lets Update
        ' below write edits back to emp.
        Dim Builder = New OracleClient.OracleCommandBuilder(DataAdapter)
        Try
            DataAdapter.Fill(DataSet, "emp")
            Dim DataRow As DataRow
            For Each DataRow In DataSet.Tables(0).Rows
                Console.WriteLine("empno = {0}, ename = {1}", DataRow.Item("empno"), DataRow.Item("ename"))
            Next
            ' Item(2) is the third column by position in the first row; on an empty table Rows(0)
            ' throws, which the Catch reports.
            DataSet.Tables(0).Rows(0).Item(2) = "JONES"
            ' Update sends only rows whose state changed, here the single edited row.
            DataAdapter.Update(DataSet, "emp")
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    Public Sub UseParmQuery()
        Dim Connection = New OracleClient.OracleConnection("data source=zmv43;user id=scott;password=<password>")
        Dim Command = New OracleClient.OracleCommand("select * from emp where empno > :thenumber", Connection)
        ' The name is bound without the colon used in the SQL, so only rows with empno above 7000
        ' are returned.
        Command.Parameters.Add("thenumber", 7000)
        Try
            Connection.Open()
            Dim DataReader As OracleClient.OracleDataReader
            DataReader = Command.ExecuteReader()
            While (DataReader.Read() = True)
                Console.WriteLine("empno = {0}, ename = {1}", DataReader.Item("empno"), DataReader.Item("ename"))
            End While
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        Finally
            If (Connection.State = ConnectionState.Open) Then
                Connection.Close()
            End If
            Command.Dispose()
            Connection.Dispose()
        End Try
    End Sub

    Public Sub UseProcedure()
        Dim Connection = New OracleClient.OracleConnection("data source=zmv43;user id=scott;password=<password>")
        Dim Command = New OracleClient.OracleCommand("emputils.getemprecords", Connection)
        ' With StoredProcedure, CommandText is taken as a procedure name rather than SQL.
        Command.CommandType = CommandType.StoredProcedure
        Command.Parameters.Add("indept", 10)
        Command.Parameters.Add("perr", OracleClient.OracleType.VarChar)
        ' Parameters are indexed in Add order, so index 1 is perr and index 2 is pcur; reordering
        ' the Add calls would change which parameter these lines mark as output.
        Command.Parameters(1).Direction = ParameterDirection.Output
        Command.Parameters.Add("pcur", OracleClient.OracleType.Cursor)
        Command.Parameters(2).Direction = ParameterDirection.Output
        Try
            Connection.Open()
            Dim DataReader As OracleClient.OracleDataReader
            ' The reader's rows come from the cursor returned through the pcur output parameter.
            DataReader = Command.ExecuteReader()
            While (DataReader.Read() = True)
                Console.WriteLine("empno = {0}, ename = {1}", DataReader.Item("empno"), DataReader.Item("ename"))
            End While
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        Finally
            If (Connection.State = ConnectionState.Open) Then
                Connection.Close()
            End If
            Command.Dispose()
            Connection.Dispose()
        End Try
    End Sub
    Shared Sub Main()
        ' Declared As Object, so the calls below are late-bound and resolved at run time.
        Dim TestClass As Object = New OracleDemo
        TestClass.TestConn
        TestClass.UseDataReader
        TestClass.UseDataSet
        TestClass.UseParmQuery
        TestClass.UseProcedure
    End Sub
End Class
