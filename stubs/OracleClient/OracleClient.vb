' Stand-in for the members of System.Data.OracleClient that OracleDemo calls. Neither an
' Oracle server nor Oracle's client library can be had here, so every call is handed on to MariaDB
' through MySqlConnector: a user id names the MariaDB user and its database (in Oracle a user is a
' schema), every data source (TNS alias) reaches the one MariaDB server that MARIADB_HOST and
' MARIADB_PORT name (default this machine, port 3306), and :name bind variables become parameters.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports MySqlConnector

Namespace System.Data.OracleClient

    Public Enum OracleType
        Cursor
        VarChar
    End Enum

    Public NotInheritable Class OracleConnection
        Implements IDisposable

        Friend ReadOnly Inner As New MySqlConnection()
        Private m_connectionString As String

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString As String
            Get
                Return m_connectionString
            End Get
            Set(value As String)
                m_connectionString = value
                Inner.ConnectionString = ToMariaDB(value)
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub

        Friend Shared Function ToMariaDB(oracleConnectionString As String) As String
            Dim given As New DbConnectionStringBuilder() With {.ConnectionString = oracleConnectionString}
            Dim target As New MySqlConnectionStringBuilder()
            target.Server = If(Environment.GetEnvironmentVariable("MARIADB_HOST"), "localhost")
            target.Port = CUInt(If(Environment.GetEnvironmentVariable("MARIADB_PORT"), "3306"))
            target.UserID = CStr(given("user id"))
            target.Password = CStr(given("password"))
            target.Database = target.UserID
            Return target.ConnectionString
        End Function

        ' Oracle's :name bind variables, written as MySqlConnector's @name parameters.
        Friend Shared Function BindByName(commandText As String) As String
            Return Regex.Replace(commandText, ":(\w+)", "@$1")
        End Function
    End Class

    Public NotInheritable Class OracleParameter
        Friend ReadOnly Inner As MySqlParameter
        Friend ReadOnly IsCursor As Boolean

        Friend Sub New(inner As MySqlParameter, isCursor As Boolean)
            Me.Inner = inner
            Me.IsCursor = isCursor
        End Sub

        Public Property Direction As ParameterDirection
            Get
                Return Inner.Direction
            End Get
            Set(value As ParameterDirection)
                Inner.Direction = value
            End Set
        End Property
    End Class

    Public NotInheritable Class OracleParameterCollection
        Friend ReadOnly Items As New List(Of OracleParameter)

        Public Function Add(name As String, value As Object) As OracleParameter
            Return Add(New OracleParameter(New MySqlParameter(name, value), False))
        End Function

        ' A cursor is not bound: the rows of a cursor output are those of the procedure's result set.
        Public Function Add(name As String, type As OracleType) As OracleParameter
            Return Add(New OracleParameter(New MySqlParameter(name, MySqlDbType.VarChar), type = OracleType.Cursor))
        End Function

        Private Function Add(parameter As OracleParameter) As OracleParameter
            Items.Add(parameter)
            Return parameter
        End Function

        Default Public ReadOnly Property Item(index As Integer) As OracleParameter
            Get
                Return Items(index)
            End Get
        End Property
    End Class

    Public NotInheritable Class OracleCommand
        Implements IDisposable

        Private ReadOnly m_command As MySqlCommand
        Public ReadOnly Property Parameters As New OracleParameterCollection()

        Public Sub New(commandText As String, connection As OracleConnection)
            m_command = New MySqlCommand(commandText, connection.Inner)
        End Sub

        Public Property CommandType As CommandType
            Get
                Return m_command.CommandType
            End Get
            Set(value As CommandType)
                m_command.CommandType = value
            End Set
        End Property

        ' A stored procedure's name, package.procedure, is the name of one MariaDB procedure.
        Public Function ExecuteReader() As OracleDataReader
            If CommandType = CommandType.StoredProcedure Then
                ' The whole name is quoted as one identifier, so a "package.procedure" name is
                ' looked up as a single MariaDB procedure rather than resolved as package then
                ' procedure as Oracle does.
                m_command.CommandText = "`" & m_command.CommandText.Trim("`"c) & "`"
            Else
                m_command.CommandText = OracleConnection.BindByName(m_command.CommandText)
            End If
            m_command.Parameters.Clear()
            For Each parameter In Parameters.Items.Where(Function(p) Not p.IsCursor)
                m_command.Parameters.Add(parameter.Inner)
            Next
            Return New OracleDataReader(m_command.ExecuteReader())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            m_command.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' This reader has no Close or Dispose, unlike System.Data.OracleClient's reader, which is
    ''' disposable.
    ''' </summary>
    Public NotInheritable Class OracleDataReader
        Private ReadOnly m_reader As MySqlDataReader

        Friend Sub New(reader As MySqlDataReader)
            m_reader = reader
        End Sub

        Public Function Read() As Boolean
            Return m_reader.Read()
        End Function

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return m_reader(name)
            End Get
        End Property
    End Class

    Public NotInheritable Class OracleDataAdapter
        Friend ReadOnly Inner As MySqlDataAdapter

        Public Sub New(selectCommandText As String, selectConnectionString As String)
            Inner = New MySqlDataAdapter(OracleConnection.BindByName(selectCommandText),
                                         OracleConnection.ToMariaDB(selectConnectionString))
        End Sub

        Public Function Fill(dataSet As DataSet, srcTable As String) As Integer
            Return Inner.Fill(dataSet, srcTable)
        End Function

        Public Function Update(dataSet As DataSet, srcTable As String) As Integer
            Return Inner.Update(dataSet, srcTable)
        End Function
    End Class

    Public NotInheritable Class OracleCommandBuilder
        Private ReadOnly m_builder As MySqlCommandBuilder

        Public Sub New(adapter As OracleDataAdapter)
            m_builder = New MySqlCommandBuilder(adapter.Inner)
        End Sub
    End Class

End Namespace
