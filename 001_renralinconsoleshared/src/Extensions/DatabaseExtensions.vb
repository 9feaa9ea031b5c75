Imports System.Data.SqlClient
Imports System.Transactions
Imports bravovel.globals.shared.Database

Namespace Extensions

  <System.Diagnostics.DebuggerStepThrough>
  Public Module DatabaseExtensions
    <System.Runtime.CompilerServices.Extension>
    Public Function GetQueryData(dbConnection As clsDatabaseConnection, query As String) As DataTable
      Return dbConnection.GetQueryData(query, New Dictionary(Of String, Object))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function GetQueryData(dbConnection As clsDatabaseConnection, query As String, parameters As IDictionary(Of String, Object)) As DataTable
      ' The connection is opened here if needed but never closed, so later calls and a surrounding
      ' transaction scope keep using the same open connection.
      Dim ConnectionObject = dbConnection.oConnection

      Using Command = ConnectionObject.CreateCommand()
        Command.CommandText = query

        For Each parameter In parameters.ToSQLParameter
          Command.Parameters.Add(parameter)
        Next

        Dim Table = New DataTable

        ' Open is called only when the state is not Open, so calling Open on an already open
        ' connection is avoided.
        If ConnectionObject.State <> ConnectionState.Open Then ConnectionObject.Open()
        Table.Load(Command.ExecuteReader)

        Return Table
      End Using
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ExecuteSQL(dbConnection As clsDatabaseConnection, query As String) As Boolean
      Return dbConnection.ExecuteSQL(query, New Dictionary(Of String, Object))
    End Function
    ''' <summary>
    ''' Returns True whenever the command runs. Errors surface as exceptions and never as False.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ExecuteSQL(dbConnection As clsDatabaseConnection, query As String, parameters As IDictionary(Of String, Object)) As Boolean
      Dim ConnectionObject = dbConnection.oConnection

      Using Command = ConnectionObject.CreateCommand()
        Command.CommandText = query

        For Each parameter In parameters.ToSQLParameter
          Command.Parameters.Add(parameter)
        Next

        If ConnectionObject.State <> ConnectionState.Open Then ConnectionObject.Open()
        Command.ExecuteNonQuery()

        Return True
      End Using

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function CreateTransactionScope(dbConnection As clsDatabaseConnection) As TransactionScope
      ' The connection is closed before the scope is created and reopened inside it, because
      ' SqlConnection enlists in the ambient transaction only when it opens. The caller must call
      ' Complete before disposing the scope, or the work is rolled back.
      dbConnection.oConnection.Close()
      Dim scope As TransactionScope = New TransactionScope()
      dbConnection.oConnection.Open()
      ' Closed once the transaction ends, so the next call opens the connection again outside
      ' it (Mono's SqlClient refuses a connection still bound to a finished transaction).
      AddHandler Transaction.Current.TransactionCompleted, Sub(sender, e) dbConnection.oConnection.Close()
      Return scope
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function CreateTransactionScope(dbConnection As clsDatabaseConnection, timeout As Integer) As TransactionScope
      dbConnection.oConnection.Close()
      ' timeout is in seconds, so 90 gives 1:30. Required joins an existing ambient transaction or
      ' starts a new one.
      Dim scope As New TransactionScope(TransactionScopeOption.Required, New TimeSpan(0, 0, timeout))
      dbConnection.oConnection.Open()
      ' Closed once the transaction ends, so the next call opens the connection again outside
      ' it (Mono's SqlClient refuses a connection still bound to a finished transaction).
      AddHandler Transaction.Current.TransactionCompleted, Sub(sender, e) dbConnection.oConnection.Close()
      Return scope
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ExistsColumn(dbConnection As clsDatabaseConnection, column As String, table As String) As Boolean
      ' Matches on table and column name only, so a column of that name in a same-named table in
      ' any schema counts.
      Dim query = "SELECT TABLE_SCHEMA FROM information_Schema.COLUMNS WHERE TABLE_NAME = @tablename AND COLUMN_NAME = @columnname "
      Dim parameters = New Dictionary(Of String, Object)

      parameters.Add("@tablename", table)
      parameters.Add("@columnname", column)

      Using resultTable As DataTable = dbConnection.GetQueryData(query, parameters)
        ' True when at least one row came back.
        Return resultTable.HasValues
      End Using
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ExistsTable(dbConnection As clsDatabaseConnection, table As String) As Boolean

      Dim parameters = New Dictionary(Of String, Object)

      parameters.Add("@tablename", table)

      ' Matches on the table name in any schema. TOP 1 is enough because only existence matters.
      Using resultTable As DataTable = dbConnection.GetQueryData("SELECT Top 1 TABLE_SCHEMA FROM information_Schema.TABLES WHERE TABLE_NAME = @tablename ", parameters)
        Return resultTable.HasValues
      End Using
    End Function

    ''' <summary>
    ''' Can be used to check, if a DataEntry isset in the database
    ''' </summary>
    ''' <param name="table">Loads the Table</param>
    <System.Runtime.CompilerServices.Extension>
    Public Function ExistsRow(dbConnection As clsDatabaseConnection, table As String) As Boolean
      ' Without a clause, any row in the table makes this True.
      Return ExistsRow(dbConnection, table, String.Empty, New Dictionary(Of String, Object))
    End Function

    ''' <summary>
    ''' Can be used to check, if a DataEntry isset in the database
    ''' </summary>
    ''' <param name="table">Loads the Table</param>
    ''' <param name="clause">The SQL clause, used as WHERE clause</param>
    <System.Runtime.CompilerServices.Extension>
    Public Function ExistsRow(dbConnection As clsDatabaseConnection, table As String, clause As String) As Boolean
      Return ExistsRow(dbConnection, table, clause, New Dictionary(Of String, Object))
    End Function

    ''' <summary>
    ''' Can be used to check, if a DataEntry isset in the database
    ''' </summary>
    ''' <param name="dbConnection">The Database Connection instance</param>
    ''' <param name="table">The Name of the Table to check. For example "Session"</param>
    ''' <param name="clause">The SQL clause like "1 > @DBInformation And column = @columnname". Will be filled like: WHERE $clause$</param>
    ''' <param name="parameters">The IDictionary, containing the name and values of the @-values from the clause. For example: (("@DBInformation", 4), ("@columnname", "hallo@"))</param>
    <System.Runtime.CompilerServices.Extension>
    Public Function ExistsRow(dbConnection As clsDatabaseConnection, table As String, clause As String, parameters As IDictionary(Of String, Object)) As Boolean
      ' Closing brackets in the table name are doubled, so a]b stays one identifier. The clause is
      ' inserted verbatim, so its values belong in parameters. Example: "Session" with "Id = @id"
      ' gives SELECT TOP 1 1 FROM [Session] WHERE Id = @id.
      Dim DatabaseQuery = String.Format("SELECT TOP 1 1 FROM [{0}] {1}", If(table, String.Empty).Replace("]", "]]"), If(clause.IsFilled, "WHERE " + clause, String.Empty))

      Using resultTable As DataTable = dbConnection.GetQueryData(DatabaseQuery, parameters)
        Return resultTable.HasValues
      End Using
    End Function

  End Module
End Namespace
