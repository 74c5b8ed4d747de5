Option Compare Text

Imports System.Data.SqlClient

Public Class SAP2009sqlInterface
    Inherits SAP2009General

    Private Const lsTransactionName As String = "lsTransaction"
    ''' <summary>
    ''' Upper limit, in characters, of the accumulated batch text. When a new statement would push
    ''' the batch past it, the pending batch is sent first.
    ''' </summary>
    Private Const lsMaximumBatchSize As Integer = 65536
    Private Const lsCommandTimeout As Integer = 30

    ' the SQL Server object
    Private sqlServer As Lifespan.Common.SQLServer = Nothing
    ''' <summary>
    ''' Second wrapper, opened and closed separately by the "2" routines. sqlOpenDR and sqlOpenDR2
    ''' use it whenever intConnection is anything other than 1.
    ''' </summary>
    Private sqlServer2 As Lifespan.Common.SQLServer = Nothing

    ' the batch SQL command string
    Private strBatchSQL As String

    ''' <summary>
    ''' Shared by all instances. sqlExecuteCommand uses it only for statements that contain one
    ''' particular marker text.
    ''' </summary>
    Private Shared logger As NLog.Logger = NLog.LogManager.GetCurrentClassLogger

    ''' <summary>
    ''' DataSource and InitialCatalog are cached once they hold a non-empty value, so the registry
    ''' is read only until a value is found.
    ''' </summary>
    Private DataSource As String
    Private InitialCatalog As String

    ''' <summary>
    ''' Each call builds a new wrapper from the cached server and database names. The database name
    ''' gets an "ls" prefix, so a stored value of "Main" gives Initial Catalog=lsMain. The caller
    ''' owns the result; sqlCloseConnection disposes it.
    ''' </summary>
    Public Function CreateSqlServer() As Lifespan.Common.SQLServer
        If String.IsNullOrEmpty(DataSource) Then
            DataSource = Lifespan.Common.ConvertAdapter.ToString(ReadRegistry(Microsoft.Win32.Registry.CurrentUser, "Software\\AldaVia", "SQLServer"))
        End If
        If String.IsNullOrEmpty(InitialCatalog) Then
            InitialCatalog = Lifespan.Common.ConvertAdapter.ToString(ReadRegistry(Microsoft.Win32.Registry.CurrentUser, "Software\\AldaVia", "SQLDatabase"))
        End If

        Return New Lifespan.Common.SQLServer("Data Source=" & DataSource & ";user=appuser;pwd=<password>;Initial Catalog=ls" & InitialCatalog & ";")
    End Function

    ''' <summary>
    ''' Opens the key read-only and returns Nothing when the key or the value is absent. Any other
    ''' failure is rethrown as a plain Exception whose message is the prefix joined directly to the
    ''' original message; the original exception itself is not attached.
    ''' </summary>
    Private Function ReadRegistry(ByVal parentKey As Microsoft.Win32.RegistryKey, ByVal subKey As String, ByVal valueName As String) As String
        Try
            ' The Using block closes the key handle on every exit path, including the early Return
            ' Nothing lines.
            Using objRegisteredPath As Microsoft.Win32.RegistryKey = parentKey.OpenSubKey(subKey, False)
                If objRegisteredPath Is Nothing Then Return Nothing 'not set
                Dim oPath As Object = objRegisteredPath.GetValue(valueName)
                If oPath Is Nothing Then Return Nothing 'not set
                Return oPath.ToString()
            End Using
        Catch e As Exception
            Throw New Exception("Error occurs in ReadRegistry" & e.Message)
        End Try

    End Function
#Region "Connection Routines"

    ''' <summary>
    ''' Replaces sqlServer with a new wrapper. Only SqlException is turned into False, after
    ''' sqlError reports it; an exception from the registry read passes straight to the caller.
    ''' </summary>
    Public Function sqlOpenConnection() As Boolean

        Dim lbIsSuccessful As Boolean = True

        Try
            sqlServer = CreateSqlServer()
        Catch ex As SqlException
            lbIsSuccessful = False
            sqlError(ex)
        End Try

        Return lbIsSuccessful

    End Function


    Public Function sqlOpenConnection2() As Boolean

        Dim lbIsSuccessful As Boolean = True

        Try
            sqlServer2 = CreateSqlServer()
        Catch ex As SqlException
            lbIsSuccessful = False
            sqlError(ex)
        End Try

        Return lbIsSuccessful

    End Function

    ''' <summary>
    ''' "Open" here only means the field holds a wrapper. After it is disposed the field is cleared,
    ''' so sqlIsConnectionOpen turns False and a second call does nothing.
    ''' </summary>
    Public Sub sqlCloseConnection()

        If sqlIsConnectionOpen() Then
            sqlServer.Dispose()
            sqlServer = Nothing
        End If

    End Sub

    Public Sub sqlCloseConnection2()

        If sqlIsConnection2Open() Then
            sqlServer2.Dispose()
            sqlServer2 = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Reports only whether a wrapper object is held, not the state of the underlying connection.
    ''' </summary>
    Public Function sqlIsConnectionOpen() As Boolean
        Return Not IsNothing(sqlServer)
    End Function

    Public Function sqlIsConnection2Open() As Boolean
        Return Not IsNothing(sqlServer2)
    End Function
#End Region

#Region "Generic Command Routines"
    ''' <summary>
    ''' Single execution point for the class's non-query statements: deletes, updates, inserts,
    ''' batches, transactions and schema changes. It always uses the first connection. A
    ''' SqlException is reported and becomes False; any other exception propagates.
    ''' </summary>
    Public Function sqlExecuteCommand(ByVal strSQL As String) As Boolean

        Dim lbIsSuccessful As Boolean = True

        Try
            sqlServer.Execute(strSQL)
        Catch e As SqlException
            lbIsSuccessful = False
            ' Only failures of statements containing this marker are written to the log; every
            ' other failure goes only through sqlError.
            If strSQL.Contains("991 RdSAP2009-Product") Then logger.ErrorException("Sql error: ", e)
            sqlError(e)
        End Try

        Return lbIsSuccessful

    End Function

    ''' <summary>
    ''' Returns the first column of the first row as a Double. No row (Nothing) and DBNull, for
    ''' example SUM or MAX over no rows, both become 0, as does a reported SqlException, so callers
    ''' cannot tell these cases from a real zero. A non-numeric result raises an uncaught cast
    ''' exception.
    ''' </summary>
    Public Function sqlExecuteAggregate(ByVal strSQL As String) As Double

        Try
            Dim oResult As Object = sqlServer.ExecuteScalar(strSQL)
            If oResult Is Nothing OrElse IsDBNull(oResult) Then Return 0
            Return CType(oResult, Double)
        Catch ex As SqlException
            sqlError(ex)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Builds SELECT [TOP n] fields-or-* FROM [table] [WHERE ...] [ORDER BY ...]; for example table
    ''' Jobs, fields Ref, criteria "Id = 3" and top 1 give "SELECT TOP 1 Ref FROM [Jobs] WHERE Id =
    ''' 3". It returns True only when the reader is already on its first row, so the caller reads
    ''' that row without calling Read first and closes the reader with sqlCloseDR.
    ''' </summary>
    Public Function sqlOpenDR(ByRef dr As SqlDataReader, _
                              ByVal strTableName As String, _
                              Optional ByVal strFieldList As String = Nothing, _
                              Optional ByVal strWhereCriteria As String = Nothing, _
                              Optional ByVal strOrderBy As String = Nothing, _
                              Optional ByVal lngTopRecords As Long = 0, _
                              Optional ByVal intConnection As Integer = 1) As Boolean

        Dim lbFound As Boolean = True

        Dim strSQL As String = Nothing
        ' With VB string comparison, Nothing and "" are equal, so an empty field list also falls
        ' back to SELECT *. The same holds for the criteria and ORDER BY tests below.
        If strFieldList <> Nothing Then

            If lngTopRecords > 0 Then
                strSQL &= "SELECT TOP " & lngTopRecords & " " & strFieldList & " "
            Else
                strSQL &= "SELECT " & strFieldList & " "
            End If

        Else

            If lngTopRecords > 0 Then
                strSQL &= "SELECT TOP " & lngTopRecords & " * "
            Else
                strSQL &= "SELECT * "
            End If

        End If
        ' Only the table name is bracketed, so names containing spaces work. Field list, criteria
        ' and ordering are inserted verbatim, so text values inside them must already be quoted
        ' with sqlText.
        strSQL &= "FROM [" & strTableName & "]"
        If strWhereCriteria <> Nothing Then
            strSQL &= " WHERE " & strWhereCriteria
        End If
        If strOrderBy <> Nothing Then
            strSQL &= " ORDER BY " & strOrderBy
        End If

        ' Any reader the caller passes in is closed before the ByRef variable is overwritten, so
        ' the earlier result is released first.
        If Not dr Is Nothing Then
            If Not dr.IsClosed Then dr.Close()
        End If

        Try
            If intConnection = 1 Then
                dr = sqlServer.GetDataReader(strSQL)
            Else
                dr = sqlServer2.GetDataReader(strSQL)
            End If
        Catch e As SqlException
            lbFound = False
            sqlError(e)
        End Try

        ' A reader that comes back already closed counts as not found.
        If lbFound Then
            If dr.IsClosed Then lbFound = False
        End If

        ' Read moves to the first row. On True the reader already sits on row one, which is why
        ' FillListDB adds an item before calling Read again.
        If lbFound Then lbFound = dr.Read
        ' A reader without a row is closed, as sqlFindField closes its own: left open, it would hold
        ' the connection and the caller's next command on it would fail.
        If Not lbFound Then sqlCloseDR(dr)

        Return lbFound

    End Function


    ''' <summary>
    ''' Same contract as sqlOpenDR, including the close-on-no-row rule, but the caller's complete
    ''' statement is run unchanged.
    ''' </summary>
    Public Function sqlOpenDR2(ByRef dr As SqlDataReader, _
                               ByVal strSQL As String, _
                               Optional ByVal intConnection As Integer = 1) As Boolean

        Dim lbFound As Boolean = True

        If Not dr Is Nothing Then
            If Not dr.IsClosed Then dr.Close()
        End If

        Try
            If intConnection = 1 Then
                dr = sqlServer.GetDataReader(strSQL)
            Else
                dr = sqlServer2.GetDataReader(strSQL)
            End If
        Catch ex As SqlException
            lbFound = False
            sqlError(ex)
        End Try

        If lbFound Then
            If dr.IsClosed Then lbFound = False
        End If

        If lbFound Then lbFound = dr.Read
        If Not lbFound Then sqlCloseDR(dr)

        Return lbFound

    End Function

    ''' <summary>
    ''' Does nothing for Nothing or an already closed reader, so callers can call it unconditionally
    ''' after sqlOpenDR. The reference itself is left set.
    ''' </summary>
    Public Sub sqlCloseDR(ByRef dr As SqlDataReader)

        If dr Is Nothing Then Exit Sub
        If dr.IsClosed Then Exit Sub
        dr.Close()

    End Sub
#End Region

#Region "SELECT Statement Routines"
    ''' <summary>
    ''' Asks for TOP 1 of the single field, so the value comes from the first row under strOrderBy.
    ''' objFieldValue is left untouched when nothing is found and may receive DBNull when the column
    ''' is null.
    ''' </summary>
    Public Function sqlFindField(ByVal strTableName As String, _
                                 ByVal strFieldName As String, _
                                 ByRef objFieldValue As Object, _
                                 Optional ByVal strWhereCriteria As String = Nothing, _
                                 Optional ByVal strOrderBy As String = Nothing) As Boolean

        Dim drData As SqlDataReader = Nothing
        Dim lbFound As Boolean

        lbFound = sqlOpenDR(drData, strTableName, strFieldName, strWhereCriteria, strOrderBy, 1, 1)

        If lbFound Then
            ' The reader knows the column without brackets, so "[Job Ref]" is sent as written in
            ' the SELECT but looked up as "Job Ref".
            strFieldName = Replace(strFieldName, "[", Nothing)
            strFieldName = Replace(strFieldName, "]", Nothing)
            objFieldValue = drData(strFieldName)
        End If
        sqlCloseDR(drData)

        Return lbFound


    End Function

    ''' <summary>
    ''' Names are joined with ", ", so {"A", "B"} gives "SELECT TOP 1 A, B". Values are copied into
    ''' aFieldValues at the same index, so that array must already have at least as many slots.
    ''' Names are used unchanged for the reader lookup and must match the returned column names.
    ''' </summary>
    Public Function sqlFindFields(ByVal strTableName As String, _
                                  ByRef aFieldNames() As String, _
                                  ByRef aFieldValues() As Object, _
                                  Optional ByVal strWhereCriteria As String = Nothing, _
                                  Optional ByVal strOrderBy As String = Nothing) As Boolean

        Dim lbFound As Boolean
        Dim drData As SqlDataReader = Nothing

        'create the field list from the array of field names
        Dim strFieldList As String = Nothing
        Dim lngFieldNameIndex As Integer
        For lngFieldNameIndex = 0 To UBound(aFieldNames)
            If strFieldList <> Nothing Then strFieldList &= ", "
            strFieldList &= aFieldNames(lngFieldNameIndex)
        Next lngFieldNameIndex

        lbFound = sqlOpenDR(drData, strTableName, strFieldList, strWhereCriteria, strOrderBy, 1, 1)

        If lbFound Then
            For lngFieldNameIndex = 0 To UBound(aFieldNames)
                aFieldValues(lngFieldNameIndex) = drData(aFieldNames(lngFieldNameIndex))
            Next lngFieldNameIndex
        End If
        sqlCloseDR(drData)

        Return lbFound

    End Function

    ''' <summary>
    ''' SELECT TOP 1 * with the criteria; True means at least one matching row exists.
    ''' </summary>
    Public Function sqlHasRecords(ByVal strTableName As String, _
                                  Optional ByVal strWhereCriteria As String = Nothing) As Boolean

        Dim drData As SqlDataReader = Nothing
        Dim lbFound As Boolean

        lbFound = sqlOpenDR(drData, strTableName, Nothing, strWhereCriteria, Nothing, 1, 1)
        sqlCloseDR(drData)

        Return lbFound

    End Function

    ''' <summary>
    ''' No TOP is added to the caller's statement; only the first row is read before the reader is
    ''' closed.
    ''' </summary>
    Public Function sqlHasRecords2(ByVal strSQL As String) As Boolean

        Dim drData As SqlDataReader = Nothing
        Dim lbFound As Boolean

        lbFound = sqlOpenDR2(drData, strSQL, 1)
        sqlCloseDR(drData)

        Return lbFound

    End Function
#End Region

#Region "DELETE Statement Routines"
    ''' <summary>
    ''' With no criteria every row in the table is deleted.
    ''' </summary>
    Public Function sqlDelete(ByVal strTableName As String, _
                              Optional ByVal strWhereCriteria As String = Nothing) As Boolean

        Dim lbIsSuccessful As Boolean

        Dim strSQL As String = Nothing

        strSQL &= "DELETE FROM [" & strTableName & "]"

        If strWhereCriteria <> Nothing Then
            strSQL &= " WHERE " & strWhereCriteria
        End If

        lbIsSuccessful = sqlExecuteCommand(strSQL)

        Return lbIsSuccessful

    End Function

    ''' <summary>
    ''' The caller supplies everything after DELETE, for example "FROM [Jobs] WHERE Id = 3".
    ''' </summary>
    Public Function sqlDelete2(ByVal strSQL As String) As Boolean

        Dim lbIsSuccessful As Boolean

        strSQL = "DELETE " & strSQL

        lbIsSuccessful = sqlExecuteCommand(strSQL)

        Return lbIsSuccessful

    End Function
#End Region

#Region "TRUNCATE TABLE Statement Routines"
    ''' <summary>
    ''' Removes every row of the bracketed table in one statement; there is no criteria form.
    ''' </summary>
    Public Function sqlTruncate(ByVal strTableName As String) As Boolean

        Dim lbIsSuccessful As Boolean

        Dim strSQL As String = "TRUNCATE TABLE [" & strTableName & "]"
        lbIsSuccessful = sqlExecuteCommand(strSQL)

        Return lbIsSuccessful

    End Function
#End Region

#Region "UPDATE Statement Routines"
    ''' <summary>
    ''' Builds UPDATE [t] SET list [FROM ...] [WHERE ...]. Criteria that already start with "WHERE "
    ''' are not given a second keyword; under Option Compare Text the test ignores case, so "where
    ''' Id=1" is appended as is.
    ''' </summary>
    Public Function sqlUpdate(ByVal strTableName As String, _
                              ByVal strFieldList As String, _
                              Optional ByVal strWhereCriteria As String = Nothing, _
                              Optional ByVal strFromCriteria As String = Nothing) As Boolean

        Dim lbIsSuccessful As Boolean

        Dim strSQL As String = Nothing

        strSQL &= "UPDATE [" & strTableName & "] "
        strSQL &= "SET " & strFieldList
        If strFromCriteria <> Nothing Then
            strSQL &= " FROM " & strFromCriteria
        End If
        If strWhereCriteria <> Nothing Then
            If Left(strWhereCriteria, 6) <> "WHERE " Then
                strSQL &= " WHERE " & strWhereCriteria
            Else
                strSQL &= " " & strWhereCriteria
            End If
        End If

        lbIsSuccessful = sqlExecuteCommand(strSQL)

        Return lbIsSuccessful

    End Function
#End Region

#Region "INSERT INTO Statement Routines"
    ''' <summary>
    ''' Field and value lists are inserted verbatim, so text values should come from sqlText and
    ''' dates from sqlTime.
    ''' </summary>
    Public Function sqlAppend(ByVal strTableName As String, _
                              ByVal strFieldList As String, _
                              ByVal strValueList As String) As Boolean


        Dim lbIsSuccessful As Boolean

        Dim strSQL As String = Nothing
        strSQL &= "INSERT INTO [" & strTableName & "] (" & strFieldList & ") "
        strSQL &= "VALUES (" & strValueList & ")"

        lbIsSuccessful = sqlExecuteCommand(strSQL)

        Return lbIsSuccessful

    End Function
#End Region

#Region "Batch INSERT | UPDATE | DELETE commands"
    ''' <summary>
    ''' Starts a batch by clearing the text. The batch routines append ";"-terminated statements and
    ''' sqlBatchExecute sends them as one command. sqlBatchExecute leaves the text in place, so call
    ''' sqlBatchDestroy or sqlBatchCreate before the next batch or the same statements run again.
    ''' </summary>
    Public Sub sqlBatchCreate()
        strBatchSQL = Nothing
    End Sub

    Public Function sqlBatchAppend(ByVal strTableName As String, _
                                   ByVal strFieldList As String, _
                                   ByVal strValueList As String) As Boolean

        Dim lbIsSuccessful As Boolean = True

        Dim strSQL As String = Nothing
        strSQL &= "INSERT INTO [" & strTableName & "] (" & strFieldList & ") "
        strSQL &= "VALUES (" & strValueList & ")"

        ' Len of Nothing is 0 and the +1 counts the ";". For example, 65,500 pending + 40 new + 1
        ' = 65,541 > 65,536, so the pending batch is sent and the new statement starts a fresh
        ' batch. If that send fails, False is returned, the sent statements are discarded and the
        ' new one is still queued.
        If Len(strBatchSQL) + Len(strSQL) + 1 > lsMaximumBatchSize Then
            lbIsSuccessful = sqlExecuteCommand(strBatchSQL)
            strBatchSQL = Nothing
        End If

        strBatchSQL &= strSQL & ";"

        Return lbIsSuccessful

    End Function

    ''' <summary>
    ''' Same flush rule as sqlBatchAppend. Unlike sqlUpdate there is no FROM clause, and the
    ''' criteria always get their own WHERE keyword.
    ''' </summary>
    Public Function sqlBatchUpdate(ByVal strTableName As String, _
                                   ByVal strFieldList As String, _
                                   Optional ByVal strWhereCriteria As String = Nothing) As Boolean

        Dim lbIsSuccessful As Boolean = True

        Dim strSQL As String = Nothing

        strSQL &= "UPDATE [" & strTableName & "] "
        strSQL &= "SET " & strFieldList
        If strWhereCriteria <> Nothing Then
            strSQL &= " WHERE " & strWhereCriteria
        End If

        If Len(strBatchSQL) + Len(strSQL) + 1 > lsMaximumBatchSize Then
            lbIsSuccessful = sqlExecuteCommand(strBatchSQL)
            strBatchSQL = Nothing
        End If

        strBatchSQL &= strSQL & ";"

        Return lbIsSuccessful

    End Function

    ''' <summary>
    ''' Same flush rule as sqlBatchAppend; with no criteria the queued statement empties the table.
    ''' </summary>
    Public Function sqlBatchDelete(ByVal strTableName As String, _
                                   Optional ByVal strWhereCriteria As String = Nothing) As Boolean

        Dim lbIsSuccessful As Boolean = True

        Dim strSQL As String = Nothing

        strSQL &= "DELETE FROM [" & strTableName & "]"
        If strWhereCriteria <> Nothing Then
            strSQL &= " WHERE " & strWhereCriteria
        End If

        If Len(strBatchSQL) + Len(strSQL) + 1 > lsMaximumBatchSize Then
            lbIsSuccessful = sqlExecuteCommand(strBatchSQL)
            strBatchSQL = Nothing
        End If

        strBatchSQL &= strSQL & ";"

        Return lbIsSuccessful

    End Function

    ''' <summary>
    ''' An empty batch counts as success without sending anything.
    ''' </summary>
    Public Function sqlBatchExecute() As Boolean

        Dim lbIsSuccessful As Boolean

        If strBatchSQL <> Nothing Then
            lbIsSuccessful = sqlExecuteCommand(strBatchSQL)
        Else
            lbIsSuccessful = True
        End If

        Return lbIsSuccessful

    End Function

    Public Function sqlBatchSQL() As String
        Return strBatchSQL
    End Function

    ''' <summary>
    ''' Character count of the pending batch, 0 when it is empty.
    ''' </summary>
    Public Function sqlBatchSize() As Long
        Return Len(strBatchSQL)
    End Function

    Public Sub sqlBatchDestroy()
        strBatchSQL = Nothing
    End Sub
#End Region

#Region "COUNT() function Routines"
    ''' <summary>
    ''' The criteria are wrapped in parentheses, so OR expressions stay grouped. Any failure returns
    ''' 0, the same as an empty result.
    ''' </summary>
    Public Function sqlCount(ByVal strTableName As String, _
                             Optional ByVal strCriteria As String = Nothing) As Long

        Dim lngValue As Long

        Dim strSQL As String = Nothing

        strSQL &= "SELECT COUNT(*) FROM [" & strTableName & "]"
        If strCriteria <> Nothing Then
            strSQL &= " WHERE (" & strCriteria & ")"
        End If

        lngValue = CLng(sqlExecuteAggregate(strSQL))

        Return lngValue
    End Function

    ''' <summary>
    ''' The caller supplies the text from FROM onward, for example "FROM [Jobs] WHERE Open = 1".
    ''' </summary>
    Public Function sqlCount2(ByVal strSQL As String) As Long

        strSQL = "SELECT COUNT(*) " & strSQL

        Return CLng(sqlExecuteAggregate(strSQL))

    End Function
#End Region

#Region "MAX() function Routines"
    ''' <summary>
    ''' CLng rounds a fractional maximum to the nearest whole number, so the field is expected to be
    ''' integral. No matching rows, or an error, gives 0.
    ''' </summary>
    Public Function sqlMax(ByVal strTableName As String, _
                           ByVal strAggregateFieldName As String, _
                           Optional ByVal strCriteria As String = Nothing) As Long

        Dim lngValue As Long

        Dim strSQL As String = Nothing

        strSQL &= "SELECT MAX(" & strAggregateFieldName & ") " & _
                  "FROM [" & strTableName & "]"
        If strCriteria <> Nothing Then
            strSQL &= " WHERE (" & strCriteria & ")"
        End If

        lngValue = CLng(sqlExecuteAggregate(strSQL))

        Return lngValue

    End Function
#End Region

#Region "SUM() function Routines"
    ''' <summary>
    ''' Criteria are parenthesised as in sqlCount; no rows or all-null values give 0.
    ''' </summary>
    Public Function sqlSum(ByVal strTableName As String, _
                           ByVal strAggregateFieldName As String, _
                           Optional ByVal strCriteria As String = Nothing) As Double

        Dim dblValue As Double = 0

        Dim strSQL As String = Nothing

        strSQL &= "SELECT SUM(" & strAggregateFieldName & ") " & _
                  "FROM [" & strTableName & "]"
        If strCriteria <> Nothing Then
            strSQL &= " WHERE (" & strCriteria & ")"
        End If

        Try
            dblValue = sqlExecuteAggregate(strSQL)
        Catch ex As SqlException
            'pass error back up the call stack
            Throw ex
        End Try

        Return dblValue

    End Function
    ''' <summary>
    ''' The caller supplies the text from FROM onward; the field expression goes inside SUM().
    ''' </summary>
    Public Function sqlSum2(ByVal strAggregateFieldName As String, ByVal strSQL As String) As Double
        strSQL = "SELECT SUM(" & strAggregateFieldName & ") " & strSQL
        Return sqlExecuteAggregate(strSQL)

    End Function
#End Region

#Region "Identity Code, Incremental Index Number Routines"
    ''' <summary>
    ''' Returns one more than the highest value among the matching rows, or 1 when none match; rows
    ''' holding 3 and 7 give 8. Count and maximum are read by two separate queries.
    ''' </summary>
    Public Function sqlNextCode(ByVal strTableName As String, _
                                ByVal strFieldName As String, _
                                Optional ByVal strWhereCriteria As String = Nothing) As Long

        Dim lngNextId As Long

        If sqlCount(strTableName, strWhereCriteria) > 0 Then
            lngNextId = sqlMax(strTableName, strFieldName, strWhereCriteria) + 1
        Else
            lngNextId = 1
        End If

        Return lngNextId

    End Function
#End Region

#Region "Transaction Routines"
    Public Function sqlBeginTrans(Optional ByVal strTransactionName As String = Nothing) As Boolean

        Dim lbIsSuccessful As Boolean

        If strTransactionName = Nothing Then

            Dim lngTransactionCount As Long
            lngTransactionCount = sqlCountTrans() + 1
            strTransactionName = lsTransactionName & lngTransactionCount

        End If

        Dim strSQL = "BEGIN TRANSACTION " & strTransactionName

        lbIsSuccessful = sqlExecuteCommand(strSQL)

        Return lbIsSuccessful

    End Function

    ''' <summary>
    ''' Creates a savepoint inside the open transaction; passing the same name to sqlRollbackTrans
    ''' undoes work back to it while leaving the transaction open.
    ''' </summary>
    Public Function sqlSaveTrans(ByVal strSavepointName As String) As Boolean
        Dim lbIsSuccessful As Boolean
        Dim strSQL As String = "SAVE TRANSACTION " & strSavepointName
        lbIsSuccessful = sqlExecuteCommand(strSQL)
        Return lbIsSuccessful
    End Function


    Public Function sqlRollbackTrans(Optional ByVal strTransactionName As String = Nothing) As Boolean

        Dim lbIsSuccessful As Boolean

        If strTransactionName = Nothing Then

            ' nested transactions can only be rolled back as a whole
            strTransactionName = String.Empty

        End If

        Dim strSQL = "ROLLBACK TRANSACTION " & strTransactionName

        lbIsSuccessful = sqlExecuteCommand(strSQL)
        Return lbIsSuccessful
    End Function

    ''' <summary>
    ''' Same statement as an unnamed sqlRollbackTrans: every nesting level is undone at once.
    ''' </summary>
    Public Function sqlRollbackTransAll() As Boolean

        Dim lbIsSuccessful As Boolean

        Dim strSQL = "ROLLBACK TRANSACTION"

        lbIsSuccessful = sqlExecuteCommand(strSQL)
        Return lbIsSuccessful
    End Function


    Public Function sqlCommitTrans(Optional ByVal strTransactionName As String = Nothing) As Boolean

        Dim lbIsSuccessful As Boolean

        If strTransactionName = Nothing Then

            Dim lngTransactionCount As Long = sqlCountTrans()
            strTransactionName = lsTransactionName & lngTransactionCount

        End If

        Dim strSQL = "COMMIT TRANSACTION " & strTransactionName

        lbIsSuccessful = sqlExecuteCommand(strSQL)

        Return lbIsSuccessful

    End Function

    Public Function sqlCommitTransAll() As Boolean

        Dim lbIsSuccessful As Boolean
        Dim strSQL = "COMMIT TRANSACTION"

        Dim plCount As Long = sqlCountTrans()
        Dim plIndex As Long

        For plIndex = 1 To plCount
            lbIsSuccessful = sqlExecuteCommand(strSQL)
        Next plIndex

        Return lbIsSuccessful

    End Function

    Public Function sqlCountTrans() As Long
        Dim strSQL As String = "SELECT @@TRANCOUNT AS Result"
        Return CLng(sqlExecuteAggregate(strSQL))
    End Function

    Public Function sqlIsTrans() As Boolean
        Return sqlCountTrans() > 0
    End Function
#End Region

#Region "SET Property Routines"
    ''' <summary>
    ''' Runs the settings in order and stops at the first failure. They affect only this
    ''' connection's session, and DATEFORMAT dmy makes text such as '03/04/2010' read as 3 April.
    ''' </summary>
    Public Function sqlSetProperties() As Boolean

        Dim lbIsSuccessful As Boolean = sqlExecuteCommand("SET LANGUAGE 'British English'")
        If lbIsSuccessful Then lbIsSuccessful = sqlExecuteCommand("SET DATEFORMAT dmy")
        If lbIsSuccessful Then lbIsSuccessful = sqlExecuteCommand("SET NOCOUNT ON")

        Return lbIsSuccessful

    End Function
#End Region

#Region "Text, Date and Number Routines"
    ''' <summary>
    ''' Doubles embedded apostrophes and wraps the result in quotes: O'Neil becomes 'O''Neil'.
    ''' </summary>
    Public Function sqlText(ByVal strValue As String) As String
        Return "'" & sqlRemoveInvalid(strValue) & "'"
    End Function

    ''' <summary>
    ''' Wraps the value for a contains match: "ab" becomes '%ab%'. Only apostrophes are escaped, so
    ''' % and _ in the value still act as wildcards.
    ''' </summary>
    Public Function sqlLikeText(ByVal strValue As String) As String
        Return "'%" & sqlRemoveInvalid(strValue) & "%'"
    End Function

    ''' <summary>
    ''' The value is turned to text with CStr and parsed by SQL Server with style 103 (dd/mm/yyyy),
    ''' so the text must be in day/month/year order. Anything IsDate rejects becomes unquoted NULL.
    ''' </summary>
    Public Function sqlTime(ByVal varValue As Object) As String
        If IsDate(varValue) = True Then
            sqlTime = "CONVERT(DATETIME, '" & CStr(varValue) & "', 103)"
        Else
            sqlTime = "NULL"
        End If
    End Function

    ''' <summary>
    ''' Comparing an Integer with a Boolean converts True to -1, so Boolean True and False become -1
    ''' and 0 before formatting. The result is quoted: True gives '-1' and 5 gives '5'. Text that
    ''' CInt cannot convert raises an exception.
    ''' </summary>
    Public Function sqlInt(ByVal varValue As Object) As String
        If Not IsNull(varValue) Then
            If CInt(varValue) = True Then
                varValue = -1
            ElseIf CInt(varValue) = False Then
                varValue = 0
            End If
            sqlInt = "'" & CStr(varValue) & "'"
        Else
            sqlInt = "NULL"
        End If
    End Function

    ''' <summary>
    ''' Only apostrophes are changed, each doubled so SQL reads it as a literal character inside a
    ''' quoted string.
    ''' </summary>
    Public Function sqlRemoveInvalid(ByVal strData As String) As String
        sqlRemoveInvalid = Replace(strData, "'", "''")
    End Function
#End Region

#Region "SQL Error"
    ''' <summary>
    ''' Formats the message and ErrorCode into one text for InfoMessage. ErrorCode is the
    ''' exception's HRESULT, not the SQL Server error number. Nothing is rethrown; callers carry on
    ''' with their own failure value.
    ''' </summary>
    Public Sub sqlError(ByVal ex As SqlException)
        InfoMessage("Error Description = " & ex.Message & ", Error Code = " & ex.ErrorCode)
    End Sub
#End Region

#Region "Combo box and List view fill"
    ''' <summary>
    ''' Overload for callers with no caption label; it passes Nothing for the label.
    ''' </summary>
    Public Sub FillListDB(ByRef cb As ComboBox, ByVal strSQL As String)

        FillListDB(cb, strSQL, Nothing)
    End Sub

    ''' <summary>
    ''' Fills the combo from column 0 of each row. sqlOpenDR2 has already read the first row, so the
    ''' loop adds an item before calling Read. With no rows the combo is emptied, disabled and
    ''' greyed, and the label follows the same enabled state.
    ''' </summary>
    Public Sub FillListDB(ByRef cb As ComboBox, ByVal strSQL As String, ByRef lbl As Label)

        Dim drData As SqlDataReader = Nothing
        Dim pb As Boolean = True

        If sqlOpenDR2(drData, strSQL, 1) Then
            cb.Enabled = True
            cb.BackColor = Color.White
            cb.Items.Clear()
            cb.Text = Nothing
            cb.BeginUpdate()

            ' Runs until Read returns False; BeginUpdate and EndUpdate keep the combo from
            ' repainting on every added item.
            While pb
                cb.Items.Add(drData(0))
                pb = drData.Read
            End While

            cb.EndUpdate()
            sqlCloseDR(drData)

            If Not IsNull(lbl) Then lbl.Enabled = True
        Else
            cb.Enabled = False
            cb.BackColor = Color.Gainsboro
            cb.Items.Clear()
            cb.Text = Nothing
            If Not IsNull(lbl) Then lbl.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Column 0 of each row becomes the item's Tag and column 1 its text, so the query must return
    ''' at least two columns. With no rows the list is left exactly as it was, unlike FillListDB.
    ''' </summary>
    Public Sub FillListViewDB(ByRef lv As ListView, ByVal strSQL As String)

        Dim drData As SqlDataReader = Nothing
        Dim pb As Boolean = True

        If sqlOpenDR2(drData, strSQL, 1) Then
            lv.Enabled = True
            lv.BackColor = Color.White
            lv.Items.Clear()
            lv.Text = Nothing
            lv.BeginUpdate()

            While pb
                Dim objItem As New ListViewItem

                objItem.Tag = drData(0)
                objItem.Text = drData(1)

                lv.Items.Add(objItem)

                pb = drData.Read
            End While

            lv.EndUpdate()
            sqlCloseDR(drData)
        End If
    End Sub
#End Region

#Region "DROP TABLE Routines"
    ''' <summary>
    ''' Drops the table only when sqlCheckTable finds it, so a missing table counts as success.
    ''' </summary>
    Public Function sqlDeleteTable(ByVal strTableName As String) As Boolean

        Dim lbIsSuccessful As Boolean = True

        If sqlCheckTable(strTableName) Then
            Dim strSQL = "DROP TABLE [" & strTableName & "]"
            lbIsSuccessful = sqlExecuteCommand(strSQL)
        End If

        Return lbIsSuccessful

    End Function

    ''' <summary>
    ''' Looks for a user table (xtype 'U') with exactly this name in the current database's
    ''' sysobjects; the name is quoted through sqlText.
    ''' </summary>
    Public Function sqlCheckTable(ByVal strTableName As String) As Boolean

        Dim lbFound As Boolean
        Dim strSQL As String = Nothing

        strSQL &= "SELECT id "
        strSQL &= "FROM [sysobjects] "
        strSQL &= "WHERE ("
        strSQL &= "xtype = 'U' AND "
        strSQL &= "name = " & sqlText(strTableName)
        strSQL &= ")"

        lbFound = sqlHasRecords2(strSQL)

        Return lbFound

    End Function
#End Region

#Region "CREATE | DROP INDEX Routines"
    ''' <summary>
    ''' Any same-named index on the table is dropped first, so running this again rebuilds the index
    ''' instead of failing. The drop result is overwritten, so the return value reflects only CREATE
    ''' INDEX.
    ''' </summary>
    Public Function sqlCreateIndex(ByVal strTableName As String, _
                                   ByVal strIndexName As String, _
                                   ByVal strFieldList As String) As Boolean

        Dim lbIsSuccessful As Boolean

        lbIsSuccessful = sqlDeleteIndex(strTableName, strIndexName)

        Dim strSQL As String = Nothing

        strSQL &= "CREATE INDEX " & strIndexName & " "
        strSQL &= "ON [" & strTableName & "] (" & strFieldList & ")"

        lbIsSuccessful = sqlExecuteCommand(strSQL)

        Return lbIsSuccessful

    End Function

    ''' <summary>
    ''' Uses the table.index form of DROP INDEX. When no such index exists, nothing runs and False
    ''' is returned, unlike sqlDeleteTable, which returns True in that case.
    ''' </summary>
    Public Function sqlDeleteIndex(ByVal strTableName As String, ByVal strIndexName As String) As Boolean

        Dim lbIsSuccessful As Boolean

        If sqlCheckIndex(strTableName, strIndexName) Then
            Dim strSQL = "DROP INDEX [" & strTableName & "]." & strIndexName
            lbIsSuccessful = sqlExecuteCommand(strSQL)
        End If

        Return lbIsSuccessful

    End Function

    ''' <summary>
    ''' Joins sysobjects to sysindexes on the object id, so the index name only matches on the given
    ''' user table.
    ''' </summary>
    Public Function sqlCheckIndex(ByVal strTableName As String, _
                                  ByVal strIndexName As String) As Boolean

        Dim lbFound As Boolean
        Dim strSQL As String = Nothing

        strSQL &= "SELECT [sysobjects].id "
        strSQL &= "FROM [sysobjects] INNER JOIN "
        strSQL &= "[sysindexes] ON [sysobjects].id = [sysindexes].id "
        strSQL &= "WHERE ("
        strSQL &= "[sysobjects].xtype = 'U' AND "
        strSQL &= "[sysobjects].name = " & sqlText(strTableName) & " AND "
        strSQL &= "[sysindexes].name = " & sqlText(strIndexName)
        strSQL &= ")"

        lbFound = sqlHasRecords2(strSQL)

        Return lbFound

    End Function
#End Region

#Region "CREATE | DROP PRIMARY KEY Routines"
    ''' <summary>
    ''' Drops PK_&lt;table&gt; if present, then makes the column INTEGER NOT NULL, since primary key
    ''' columns cannot be null, then adds the constraint. The same text goes into ALTER COLUMN, so
    ''' strFieldList must name one column. Only the final statement's result is returned.
    ''' </summary>
    Public Function sqlCreatePrimaryKey(ByVal strTableName As String, _
                                        ByVal strFieldList As String) As Boolean

        Dim lbIsSuccessful As Boolean

        lbIsSuccessful = sqlDeletePrimaryKey(strTableName)

        Dim strConstraintName As String = "[PK_" & strTableName & "]"

        Dim strSQL As String = Nothing

        strSQL &= "ALTER TABLE [" & strTableName & "] "
        strSQL &= "ALTER COLUMN " & strFieldList & " INTEGER NOT NULL"
        lbIsSuccessful = sqlExecuteCommand(strSQL)

        strSQL = Nothing

        strSQL &= "ALTER TABLE [" & strTableName & "] "
        strSQL &= "ADD CONSTRAINT " & strConstraintName & " "
        strSQL &= "PRIMARY KEY (" & strFieldList & ")"

        lbIsSuccessful = sqlExecuteCommand(strSQL)

        Return lbIsSuccessful

    End Function

    ''' <summary>
    ''' Handles only a constraint named by the PK_&lt;table&gt; pattern; returns False when none is
    ''' found.
    ''' </summary>
    Public Function sqlDeletePrimaryKey(ByVal strTableName As String) As Boolean

        Dim lbIsSuccessful As Boolean
        Dim strPrimaryKeyName As String

        strPrimaryKeyName = "PK_" & strTableName

        If sqlCheckPrimaryKey(strPrimaryKeyName) Then

            Dim strSQL As String = Nothing

            strSQL &= "ALTER TABLE [" & strTableName & "] "
            strSQL &= "DROP CONSTRAINT [" & strPrimaryKeyName & "]"

            lbIsSuccessful = sqlExecuteCommand(strSQL)

        End If

        Return lbIsSuccessful

    End Function

    ''' <summary>
    ''' Matches by constraint name alone among sysobjects entries of type 'PK', so it does not check
    ''' which table owns the key.
    ''' </summary>
    Public Function sqlCheckPrimaryKey(ByVal strPrimaryKeyName As String) As Boolean

        Dim lbFound As Boolean
        Dim strTableName As String
        Dim strWhereCriteria As String

        strTableName = "sysobjects"
        strWhereCriteria = "name = " & sqlText(strPrimaryKeyName) & " AND xtype = 'PK'"

        lbFound = sqlHasRecords(strTableName, strWhereCriteria)

        Return lbFound

    End Function
#End Region

#Region "CREATE | DROP FOREIGN KEY Routines"
    ''' <summary>
    ''' The name is FK_&lt;foreign&gt;_&lt;primary&gt;, and any existing one is dropped first. The
    ''' same field list is used on both sides, so the columns must have the same names in both
    ''' tables. Deleting or changing a primary row cascades to its foreign rows.
    ''' </summary>
    Public Function sqlCreateRelationship(ByVal strPrimaryTableName As String, _
                                          ByVal strForeignTableName As String, _
                                          ByVal strFieldList As String) As Boolean

        Dim lbIsSuccessful As Boolean
        Dim strRelationshipName, strSQL As String

        lbIsSuccessful = sqlDeleteRelationship(strPrimaryTableName, strForeignTableName)

        strRelationshipName = "[FK_" & strForeignTableName & "_" & strPrimaryTableName & "]"

        strSQL = Nothing

        strSQL &= "ALTER TABLE [" & strForeignTableName & "] "
        strSQL &= "ADD CONSTRAINT " & strRelationshipName & " "
        strSQL &= "FOREIGN KEY (" & strFieldList & ") "
        strSQL &= "REFERENCES [" & strPrimaryTableName & "] (" & strFieldList & ") "
        strSQL &= "ON DELETE CASCADE "
        strSQL &= "ON UPDATE CASCADE"

        lbIsSuccessful = sqlExecuteCommand(strSQL)

        Return lbIsSuccessful

    End Function

    ''' <summary>
    ''' Drops the constraint only when one with the FK_&lt;foreign&gt;_&lt;primary&gt; name exists;
    ''' otherwise nothing runs and False is returned.
    ''' </summary>
    Public Function sqlDeleteRelationship(ByVal strPrimaryTableName As String, _
                                          ByVal strForeignTableName As String) As Boolean

        Dim lbIsSuccessful As Boolean
        Dim strRelationshipName As String

        strRelationshipName = "FK_" & strForeignTableName & "_" & strPrimaryTableName

        If sqlCheckRelationship(strRelationshipName) Then

            Dim strSQL As String = Nothing

            strSQL &= "ALTER TABLE [" & strForeignTableName & "] "
            strSQL &= "DROP CONSTRAINT [" & strRelationshipName & "]"

            lbIsSuccessful = sqlExecuteCommand(strSQL)

        End If

        Return lbIsSuccessful

    End Function

    ''' <summary>
    ''' Matches by name among sysobjects entries of type 'F' (foreign keys), regardless of the
    ''' owning table.
    ''' </summary>
    Public Function sqlCheckRelationship(ByVal strRelationshipName As String) As Boolean

        Dim lbFound As Boolean
        Dim strTableName As String
        Dim strWhereCriteria As String

        strTableName = "sysobjects"
        strWhereCriteria = "name = " & sqlText(strRelationshipName) & " AND xtype = 'F'"

        lbFound = sqlHasRecords(strTableName, strWhereCriteria)

        Return lbFound

    End Function
#End Region

End Class
