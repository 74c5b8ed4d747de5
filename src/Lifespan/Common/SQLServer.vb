' Wraps one SqlConnection so callers can run SQL text as a non-query command, a scalar query, a
' reader, a first row, a full table or a result schema. Each of these methods first opens the
' shared connection if it is not open. Each then builds a command that joins the transaction field
' whenever that field is set. BeginTransaction, CommitTransaction and RollbackTransaction manage
' that one field, so the query calls made after BeginTransaction run inside it. Dispose closes the
' connection.
Imports System.Data.SqlClient
Imports System

Namespace Lifespan.Common

Public Class SQLServer
     Implements IDisposable

#Region "Fields"
    Private _ConnectionString As String
    ''' <summary>
    ''' Created with the instance and shared by every command; the parameterless constructor leaves
    ''' its connection string unset.
    ''' </summary>
    Private connection As New SqlConnection()
    ''' <summary>
    ''' Set by BeginTransaction; while it is not Nothing, each command is built with it, which
    ''' SqlClient requires when the connection has a pending local transaction.
    ''' </summary>
    Private transaction As SqlTransaction
#End Region

#Region "Properties"
    Public ReadOnly Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
    End Property
#End Region

#Region "Constructors"
    Public Sub New()
    End Sub

    Public Sub New(ByVal connectionString As String)
        Me._ConnectionString = connectionString
        connection.ConnectionString = connectionString
    End Sub
#End Region

#Region "Public Methods"
    Private Sub SafelyOpenConnection()
        ' Checking the state lets every public method call this repeatedly on the one connection,
        ' since calling Open on an already open SqlConnection throws.
        If Not (Me.connection.State = ConnectionState.Open) Then
            connection.Open()
        End If
    End Sub

    'Executes a command against the database
    Public Sub Execute(ByVal sql As String)
        SafelyOpenConnection()
        Dim cmd As SqlCommand

        If Not (transaction Is Nothing) Then
            cmd = New SqlCommand(sql, connection, transaction)
        Else
            cmd = New SqlCommand(sql, connection)
        End If
        ' Zero means the command waits with no time limit instead of the default 30 seconds.
        cmd.CommandTimeout = 0

        cmd.ExecuteNonQuery()
    End Sub

    'Excecutes a query against the database and returns a single value
    Public Function ExecuteScalar(ByVal sql As String) As Object
        SafelyOpenConnection()
        Dim cmd As SqlCommand

        If Not (transaction Is Nothing) Then
            cmd = New SqlCommand(sql, connection, transaction)
        Else
            cmd = New SqlCommand(sql, connection)
        End If

        ' No CommandTimeout is set here, so the default limit applies.
        Return cmd.ExecuteScalar()
    End Function

    'Executes a query against the database and returns results in a database reader
    Public Function GetDataReader(ByVal sql As String) As SqlDataReader
        SafelyOpenConnection()
        Dim cmd As SqlCommand

        If Not (transaction Is Nothing) Then
            cmd = New SqlCommand(sql, connection, transaction)
        Else
            cmd = New SqlCommand(sql, connection)
        End If
        cmd.CommandTimeout = 0

        ' The open reader keeps the shared connection busy until the caller closes it, so another
        ' command on this object fails before then unless multiple active result sets are enabled.
        Return cmd.ExecuteReader()
    End Function

    'Executes a query against the database and returns the first row of results
    Public Function GetDataRow(ByVal sql As String) As DataRow
        SafelyOpenConnection()
        Dim dataset As DataTable = New DataTable
        Dim cmd As SqlCommand

        If Not (transaction Is Nothing) Then
            cmd = New SqlCommand(sql, connection, transaction)
        Else
            cmd = New SqlCommand(sql, connection)
        End If
        cmd.CommandTimeout = 0

        Dim adapter As New SqlDataAdapter(cmd)
        ' Because the connection is already open, Fill leaves it open afterwards.
        adapter.Fill(dataset)

        ' A query returning three rows yields Rows(0), the first; zero rows yields Nothing, which
        ' callers must check for.
        If dataset.Rows.Count <> 0 Then
            Return dataset.Rows(0)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetDataTable(ByVal sql As String) As DataTable
        SafelyOpenConnection()
        Dim dataset As DataTable = New DataTable
        Dim cmd As SqlCommand

        If Not (transaction Is Nothing) Then
            cmd = New SqlCommand(sql, connection, transaction)
        Else
            cmd = New SqlCommand(sql, connection)
        End If
        cmd.CommandTimeout = 0

        Dim adapter As New SqlDataAdapter(cmd)
        adapter.Fill(dataset)

        Return dataset
    End Function

    'Execute a SQL query against the database, retrieve the schema for the query
    'and return results as a data table of results.
    Public Function GetSchemaTable(ByVal sql As String) As DataTable
        SafelyOpenConnection()
        Dim cmd As SqlCommand

        If Not (transaction Is Nothing) Then
            cmd = New SqlCommand(sql, connection, transaction)
        Else
            cmd = New SqlCommand(sql, connection)
        End If
        cmd.CommandTimeout = 0
        Dim schemaTable As DataTable = Nothing

        ' KeyInfo adds key and base-table column details to the schema, and Using closes the
        ' reader so the connection is free again.
        Using reader As SqlDataReader = cmd.ExecuteReader(CommandBehavior.KeyInfo)
            schemaTable = reader.GetSchemaTable()
        End Using

        ' GetSchemaTable gives Nothing when the command produces no result set, such as an UPDATE,
        ' and that case becomes an exception here.
        If Not (schemaTable Is Nothing) Then
            Return schemaTable
        Else
            Throw New Exception("The database returned no results.")
        End If
    End Function

    Public Sub BeginTransaction()
        SafelyOpenConnection()
        ' SqlConnection does not support parallel transactions, so calling this while one is still
        ' pending throws.
        transaction = connection.BeginTransaction()
    End Sub

    Public Sub CommitTransaction()
        ' The field is not cleared after Commit, so it still refers to the finished transaction.
        If transaction Is Nothing Then
            Throw New Exception("The transaction must be started before attempting to Commit.")
        End If
        transaction.Commit()
    End Sub

    Public Sub RollbackTransaction()
        ' Does nothing when no transaction was begun or its connection is gone, so error handlers
        ' can call it without extra checks.
        If Not transaction Is Nothing Then
            If Not transaction.Connection Is Nothing Then
                'note that the transaction may have already been
                'destroyed by the SQL Server if there was a severe
                'error, such as the connection being dropped,
                'so check that the connection is not closed
                If transaction.Connection.State <> ConnectionState.Closed Then
                    transaction.Rollback()
                End If
            End If
        End If
    End Sub
#End Region

#Region "IDisposable Members"
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If connection IsNot Nothing Then
                If connection.State <> ConnectionState.Closed Then
                    ' Errors from Close are swallowed so that Dispose itself does not throw.
                    Try
                        connection.Close()
                    Catch
                    End Try
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub Finalize()
        ' Only the base finalizer runs; Dispose(False) is never reached from here.
        MyBase.Finalize()
    End Sub
#End Region
End Class
End Namespace
