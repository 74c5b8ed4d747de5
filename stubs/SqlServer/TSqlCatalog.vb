' Part of SqlServerStandIn, a stand-in for SQL Server (see Program.vb): one session's catalog, a SQLite
' file, and the translation of the T-SQL that the library sends into SQLite.
Option Strict On

Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

''' <summary>The TDS type a result column is sent as.</summary>
Public Enum ColumnKind
    Int
    BigInt
    Float
    Bit
    NVarChar
    DateTime
End Enum

Public Class ResultColumn
    Public Name As String
    Public Kind As ColumnKind
    ''' <summary>An nvarchar(max) column, sent in PLP chunks because a value is over 4000 characters.</summary>
    Public IsLong As Boolean
End Class

''' <summary>What one statement of a batch gave: a result set, a row count, or an error.</summary>
Public Class StatementResult
    Public Columns As List(Of ResultColumn)
    Public Rows As New List(Of Object())
    ''' <summary>Rows affected, or -1 when the statement reports no count.</summary>
    Public RowCount As Long = -1
    Public ErrorNumber As Integer
    Public ErrorText As String
End Class

''' <summary>An error with the number SQL Server gives it.</summary>
Public Class TSqlError
    Inherits Exception
    Public ReadOnly Number As Integer
    Public Sub New(ByVal intNumber As Integer, ByVal strMessage As String)
        MyBase.New(strMessage)
        Number = intNumber
    End Sub
End Class

''' <summary>
''' One client session on one catalog: its own SQLite connection, its T-SQL transaction count and its
''' SET NOCOUNT option. Text columns compare as SQL Server's default collation does: case-insensitive,
''' trailing spaces ignored (the SQLite collation SQLCI, given to every text column a CREATE TABLE makes).
''' </summary>
Public Class TSqlCatalog
    Implements IDisposable

    Public Shared DataFolder As String
    Public Shared ReadOnly ScriptFiles As New List(Of String)
    Private Shared ReadOnly objCreateLock As New Object

    Private ReadOnly cn As SqliteConnection
    Private intTranCount As Integer
    Private strOuterTransaction As String = ""
    Public NoCount As Boolean

    Private Const Options As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline Or RegexOptions.CultureInvariant
    Private Shared ReadOnly rxConvert As New Regex("CONVERT\s*\(\s*(?:SMALL)?DATETIME2?\s*,\s*'((?:[^']|'')*)'\s*(?:,\s*\d+\s*)?\)", Options)
    Private Shared ReadOnly rxDbo As New Regex("(?:(?:\[[^\]']*\]|\w+)\s*\.\s*)?(?:\[dbo\]|\bdbo)\s*\.\s*", Options)
    Private Shared ReadOnly rxTransaction As New Regex("^(BEGIN|SAVE|COMMIT|ROLLBACK)(?:\s+TRAN(?:SACTION)?)?(?:\s+(\[[^\]]*\]|\w+))?$", Options)
    Private Shared ReadOnly rxSet As New Regex("^SET\s+(\w+)\s*(.*)$", Options)
    Private Shared ReadOnly rxTop As New Regex("^SELECT\s+TOP\s*\(?\s*(\d+)\s*\)?\s+(.*)$", Options)
    Private Shared ReadOnly rxTruncate As New Regex("^TRUNCATE\s+TABLE\s+", Options)
    Private Shared ReadOnly rxDeleteWithoutFrom As New Regex("^DELETE\s+(?!FROM\b)", Options)
    Private Shared ReadOnly rxDropIndex As New Regex("^DROP\s+INDEX\s+(?:\[[^\]]*\]|\w+)\s*\.\s*", Options)
    Private Shared ReadOnly rxCreateTable As New Regex("^CREATE\s+TABLE\b", Options)
    Private Shared ReadOnly rxGo As New Regex("^[ \t]*GO[ \t]*;?[ \t]*\r?$", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
    Private Shared ReadOnly astrDateFormats As String() = {
        "d/M/yyyy", "d/M/yyyy H:mm", "d/M/yyyy H:mm:ss", "d/M/yyyy h:mm:ss tt", "yyyy/M/d", "yyyy/M/d H:mm:ss", "yyyy/MMM/d",
        "yyyy-M-d", "yyyy-M-d H:mm", "yyyy-M-d H:mm:ss", "yyyy-M-d H:mm:ss.FFFFFFF", "yyyy-M-dTH:mm:ss", "yyyyMMdd"}

    ''' <summary>Opens the catalog's SQLite file; a catalog named for the first time is created and given the scripts.</summary>
    Public Sub New(ByVal strCatalog As String)
        Dim strName As String = If(String.IsNullOrWhiteSpace(strCatalog), "master", strCatalog.Trim())
        If strName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 OrElse strName.StartsWith(".") Then
            Throw New TSqlError(4060, "Cannot open database """ & strName & """ requested by the login. The login failed.")
        End If
        Dim strFile As String = Path.Combine(DataFolder, strName & ".db")
        SyncLock objCreateLock
            ' A catalog with no file is created here on its first login, whereas SQL Server
            ' refuses a login that names a missing database, with error 4060.
            Dim fNew As Boolean = Not File.Exists(strFile)
            Dim objBuilder As New SqliteConnectionStringBuilder With {.DataSource = strFile, .DefaultTimeout = 30, .Pooling = False}
            cn = New SqliteConnection(objBuilder.ToString())
            cn.Open()
            cn.CreateCollation("SQLCI", Function(a, b) String.Compare(a.TrimEnd(" "c), b.TrimEnd(" "c), StringComparison.OrdinalIgnoreCase))
            Try
                If fNew Then
                    Raw("PRAGMA journal_mode=WAL")
                    For Each strScript As String In ScriptFiles
                        LoadScript(strScript)
                    Next
                End If
            Catch
                cn.Dispose()
                File.Delete(strFile)
                Throw
            End Try
            ' The system catalogue views the library's DDL helpers look in.
            Raw("CREATE TEMP VIEW sysobjects AS SELECT rowid AS id, name COLLATE SQLCI AS name, " &
                "CASE type WHEN 'table' THEN 'U' ELSE 'V' END AS xtype FROM main.sqlite_master " &
                "WHERE type IN ('table', 'view') AND name NOT LIKE 'sqlite%'")
            ' Each index gives only its table's id and its name, while SQL Server's sysindexes
            ' also holds rows for heaps and statistics and columns such as indid.
            Raw("CREATE TEMP VIEW sysindexes AS SELECT t.rowid AS id, i.name COLLATE SQLCI AS name " &
                "FROM main.sqlite_master i INNER JOIN main.sqlite_master t ON t.name = i.tbl_name AND t.type = 'table' " &
                "WHERE i.type = 'index'")
        End SyncLock
    End Sub

    Private Sub LoadScript(ByVal strFile As String)
        Raw("BEGIN")
        For Each strChunk As String In rxGo.Split(File.ReadAllText(strFile))
            For Each objResult As StatementResult In RunBatch(strChunk)
                If objResult.ErrorText IsNot Nothing Then Throw New InvalidDataException(strFile & ": " & objResult.ErrorText)
            Next
        Next
        Raw("COMMIT")
        Console.WriteLine("loaded " & strFile)
    End Sub

    Private Sub Raw(ByVal strSQL As String)
        Using cmd As SqliteCommand = cn.CreateCommand()
            cmd.CommandText = strSQL
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>The reset of a pooled connection: SET options are dropped, open transactions rolled back unless kept.</summary>
    Public Sub Reset(ByVal fRollback As Boolean)
        ' Only the transaction and NOCOUNT are reset, whereas SQL Server's reset also drops the
        ' session's temporary tables and restores every other SET option.
        If fRollback AndAlso intTranCount > 0 Then
            Raw("ROLLBACK")
            intTranCount = 0
        End If
        NoCount = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Reset(True)
        Catch ex As SqliteException
        End Try
        cn.Dispose()
    End Sub

    ''' <summary>Runs the statements of a batch in turn; the batch stops at the first error.</summary>
    Public Function RunBatch(ByVal strBatch As String) As List(Of StatementResult)
        Dim lstResults As New List(Of StatementResult)
        For Each strStatement As String In SplitStatements(strBatch)
            Dim objResult As New StatementResult
            lstResults.Add(objResult)
            Try
                Dim strSQL As String = Translate(strStatement)
                If strSQL IsNot Nothing Then Query(strSQL, objResult)
            Catch ex As TSqlError
                objResult.ErrorNumber = ex.Number
                objResult.ErrorText = ex.Message
            Catch ex As Exception
                ' SQLite failures all carry 50000 and SQLite's message, where SQL Server gives
                ' each error its own number, such as 208 for an unknown object or 2627 for a
                ' duplicate key.
                objResult.ErrorNumber = 50000
                objResult.ErrorText = ex.Message
            End Try
            If objResult.ErrorText IsNot Nothing Then
                Console.Error.WriteLine("error " & objResult.ErrorNumber & ": " & objResult.ErrorText & " in: " & strStatement)
                ' Any error ends the batch here, while in SQL Server most statement errors, such
                ' as a constraint violation, end only that statement and the batch goes on.
                Exit For
            End If
        Next
        Return lstResults
    End Function

    Private Sub Query(ByVal strSQL As String, ByVal objResult As StatementResult)
        Using cmd As SqliteCommand = cn.CreateCommand()
            cmd.CommandText = strSQL
            Using rd As SqliteDataReader = cmd.ExecuteReader()
                If rd.FieldCount = 0 Then
                    If Regex.IsMatch(strSQL, "^\s*(INSERT|UPDATE|DELETE)\b", Options) Then objResult.RowCount = rd.RecordsAffected
                    Return
                End If
                Dim astrDeclared(rd.FieldCount - 1) As String
                Dim fFirst As Boolean = True
                While rd.Read()
                    Dim aRow(rd.FieldCount - 1) As Object
                    For intColumn As Integer = 0 To rd.FieldCount - 1
                        If fFirst Then astrDeclared(intColumn) = DeclaredType(rd, intColumn)
                        aRow(intColumn) = rd.GetValue(intColumn)
                    Next
                    fFirst = False
                    objResult.Rows.Add(aRow)
                End While
                objResult.Columns = New List(Of ResultColumn)
                For intColumn As Integer = 0 To rd.FieldCount - 1
                    If fFirst Then astrDeclared(intColumn) = DeclaredType(rd, intColumn)
                    objResult.Columns.Add(ChooseColumn(rd.GetName(intColumn), astrDeclared(intColumn), objResult.Rows, intColumn))
                Next
                objResult.RowCount = objResult.Rows.Count
            End Using
        End Using
    End Sub

    Private Shared Function DeclaredType(ByVal rd As SqliteDataReader, ByVal intColumn As Integer) As String
        Try
            Return rd.GetDataTypeName(intColumn).ToLowerInvariant()
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>The column's TDS type: from its declared type where its values fit it, else from the values.</summary>
    Private Shared Function ChooseColumn(ByVal strName As String, ByVal strDeclared As String, ByVal lstRows As List(Of Object()), ByVal intColumn As Integer) As ResultColumn
        Dim fAny, fBig As Boolean
        Dim fAllInteger As Boolean = True, fAllNumber As Boolean = True, fAllDate As Boolean = True
        Dim fDateDeclared As Boolean = strDeclared.Contains("date") OrElse strDeclared.Contains("time")
        Dim intLongest As Integer = 0
        Dim dtValue As DateTime
        For Each aRow As Object() In lstRows
            Dim objValue As Object = aRow(intColumn)
            If TypeOf objValue Is DBNull Then Continue For
            fAny = True
            If TypeOf objValue Is Long Then
                Dim lngValue As Long = CLng(objValue)
                If lngValue < Integer.MinValue OrElse lngValue > Integer.MaxValue Then fBig = True
                fAllDate = False
            ElseIf TypeOf objValue Is Double Then
                fAllInteger = False
                fAllDate = False
            Else
                fAllInteger = False
                fAllNumber = False
                If fDateDeclared AndAlso Not ParseDate(ValueText(objValue), dtValue) Then fAllDate = False
            End If
            intLongest = Math.Max(intLongest, ValueText(objValue).Length)
        Next

        Dim eKind As ColumnKind = ColumnKind.NVarChar
        If strDeclared.Contains("char") OrElse strDeclared.Contains("text") OrElse strDeclared.Contains("clob") Then
            eKind = ColumnKind.NVarChar
        ElseIf fDateDeclared Then
            If fAllDate Then eKind = ColumnKind.DateTime
        ElseIf strDeclared = "bit" OrElse strDeclared.StartsWith("bool") Then
            If fAllNumber Then eKind = ColumnKind.Bit
        ElseIf (strDeclared.Contains("int") OrElse strDeclared = "") AndAlso fAllInteger AndAlso (fAny OrElse strDeclared <> "") Then
            ' Declared smallint and tinyint columns go out as 4-byte int, where SQL Server sends
            ' 2- and 1-byte integers that the client reads as Int16 and Byte.
            eKind = If(fBig OrElse strDeclared = "bigint", ColumnKind.BigInt, ColumnKind.Int)
        ElseIf fAllNumber AndAlso (fAny OrElse strDeclared <> "") AndAlso Not strDeclared.Contains("blob") Then
            ' Decimal, numeric and money columns land here as float, read by the client as Double,
            ' where SQL Server sends decimal or money, read as Decimal.
            eKind = ColumnKind.Float
        End If
        Return New ResultColumn With {.Name = strName, .Kind = eKind, .IsLong = eKind = ColumnKind.NVarChar AndAlso intLongest > 4000}
    End Function

    Public Shared Function ValueText(ByVal objValue As Object) As String
        If TypeOf objValue Is Double Then Return CDbl(objValue).ToString("R", CultureInfo.InvariantCulture)
        ' Blobs go out as hexadecimal text in an nvarchar column, where SQL Server sends
        ' varbinary, read by the client as a byte array.
        If TypeOf objValue Is Byte() Then Return Convert.ToHexString(CType(objValue, Byte()))
        Return Convert.ToString(objValue, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Dates as the library writes them (dd/mm/yyyy, the raw yyyy/mm/dd of product files) and as stored (ISO).</summary>
    Public Shared Function ParseDate(ByVal strValue As String, ByRef dtValue As DateTime) As Boolean
        ' Slashed dates are read day first, so '03/04/2020' is 3 April, while SQL Server under
        ' us_english, the language the login reports, reads it as 4 March.
        Return DateTime.TryParseExact(strValue.Trim(), astrDateFormats, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, dtValue)
    End Function

    ''' <summary>Splits a batch at the semicolons that stand outside quotes, brackets and comments.</summary>
    Public Shared Function SplitStatements(ByVal strBatch As String) As List(Of String)
        Dim lstStatements As New List(Of String)
        Dim sbStatement As New StringBuilder
        For Each objPart As KeyValuePair(Of Boolean, String) In Segments(strBatch)
            If Not objPart.Key Then
                sbStatement.Append(objPart.Value)
                Continue For
            End If
            Dim astrPieces As String() = objPart.Value.Split(";"c)
            For intPiece As Integer = 0 To astrPieces.Length - 1
                If intPiece > 0 Then
                    lstStatements.Add(sbStatement.ToString())
                    sbStatement.Clear()
                End If
                sbStatement.Append(astrPieces(intPiece))
            Next
        Next
        lstStatements.Add(sbStatement.ToString())
        lstStatements.RemoveAll(Function(s) StripComments(s).Trim() = "")
        Return lstStatements
    End Function

    Private Shared Function StripComments(ByVal strSQL As String) As String
        Dim sb As New StringBuilder
        For Each objPart As KeyValuePair(Of Boolean, String) In Segments(strSQL)
            If objPart.Key OrElse Not objPart.Value.StartsWith("-") AndAlso Not objPart.Value.StartsWith("/") Then sb.Append(objPart.Value)
        Next
        Return sb.ToString()
    End Function

    ''' <summary>Cuts text into code (True) and quoted strings, bracketed names and comments (False).</summary>
    Private Shared Function Segments(ByVal strSQL As String) As List(Of KeyValuePair(Of Boolean, String))
        Dim lstParts As New List(Of KeyValuePair(Of Boolean, String))
        Dim intStart As Integer = 0, intPos As Integer = 0
        While intPos < strSQL.Length
            Dim chr As Char = strSQL(intPos)
            Dim intEnd As Integer = -1
            If chr = "'"c OrElse chr = """"c Then
                intEnd = intPos + 1
                Do While intEnd < strSQL.Length
                    If strSQL(intEnd) = chr Then
                        If intEnd + 1 < strSQL.Length AndAlso strSQL(intEnd + 1) = chr Then
                            intEnd += 1
                        Else
                            Exit Do
                        End If
                    End If
                    intEnd += 1
                Loop
            ElseIf chr = "["c Then
                intEnd = strSQL.IndexOf("]"c, intPos)
            ElseIf chr = "-"c AndAlso intPos + 1 < strSQL.Length AndAlso strSQL(intPos + 1) = "-"c Then
                intEnd = strSQL.IndexOf(ControlChars.Lf, intPos)
            ElseIf chr = "/"c AndAlso intPos + 1 < strSQL.Length AndAlso strSQL(intPos + 1) = "*"c Then
                intEnd = strSQL.IndexOf("*/", intPos + 2, StringComparison.Ordinal)
                If intEnd >= 0 Then intEnd += 1
            Else
                intPos += 1
                Continue While
            End If
            If intEnd < 0 OrElse intEnd >= strSQL.Length Then intEnd = strSQL.Length - 1
            If intPos > intStart Then lstParts.Add(New KeyValuePair(Of Boolean, String)(True, strSQL.Substring(intStart, intPos - intStart)))
            lstParts.Add(New KeyValuePair(Of Boolean, String)(False, strSQL.Substring(intPos, intEnd - intPos + 1)))
            intPos = intEnd + 1
            intStart = intPos
        End While
        If intStart < strSQL.Length Then lstParts.Add(New KeyValuePair(Of Boolean, String)(True, strSQL.Substring(intStart)))
        Return lstParts
    End Function

    ''' <summary>Applies a rewrite to the code outside quotes, brackets and comments; drops the N of N'...'.</summary>
    Private Shared Function MapCode(ByVal strSQL As String, ByVal fnRewrite As Func(Of String, String)) As String
        Dim sb As New StringBuilder
        Dim lstParts As List(Of KeyValuePair(Of Boolean, String)) = Segments(strSQL)
        For intPart As Integer = 0 To lstParts.Count - 1
            Dim strText As String = lstParts(intPart).Value
            If lstParts(intPart).Key Then
                strText = fnRewrite(strText)
                If intPart + 1 < lstParts.Count AndAlso lstParts(intPart + 1).Value.StartsWith("'") Then
                    strText = Regex.Replace(strText, "(?<![\w\]@#$])N$", "", Options)
                End If
            End If
            sb.Append(strText)
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' One T-SQL statement as SQLite text, or Nothing for the statements the session itself carries out
    ''' (transactions, SET).
    ''' </summary>
    Private Function Translate(ByVal strStatement As String) As String
        Dim strSQL As String = StripComments(strStatement).Trim()
        strSQL = rxConvert.Replace(strSQL, AddressOf IsoDateLiteral)
        strSQL = rxDbo.Replace(strSQL, "")
        strSQL = MapCode(strSQL, Function(s) Regex.Replace(Regex.Replace(s, "\bIsNull\s*\(", "IFNULL(", Options),
                                                              "@@TRANCOUNT\b", intTranCount.ToString(CultureInfo.InvariantCulture), Options))

        Dim m As Match = rxTransaction.Match(strSQL)
        If m.Success Then
            RunTransaction(m.Groups(1).Value.ToUpperInvariant(), m.Groups(2).Value.Trim("["c, "]"c))
            Return Nothing
        End If
        m = rxSet.Match(strSQL)
        If m.Success Then
            If m.Groups(1).Value.Equals("NOCOUNT", StringComparison.OrdinalIgnoreCase) Then
                NoCount = m.Groups(2).Value.Trim().Equals("ON", StringComparison.OrdinalIgnoreCase)
            End If
            ' Any other SET option, such as XACT_ABORT or DATEFORMAT, is accepted and has no
            ' effect, while SQL Server applies it.
            Return Nothing
        End If
        m = rxTop.Match(strSQL)
        If m.Success Then strSQL = "SELECT " & m.Groups(2).Value & " LIMIT " & m.Groups(1).Value
        strSQL = rxTruncate.Replace(strSQL, "DELETE FROM ")
        strSQL = rxDeleteWithoutFrom.Replace(strSQL, "DELETE FROM ")
        strSQL = rxDropIndex.Replace(strSQL, "DROP INDEX ")
        If rxCreateTable.IsMatch(strSQL) Then strSQL = MapCode(strSQL, AddressOf SqliteColumnTypes)
        Return strSQL
    End Function

    Private Shared Function IsoDateLiteral(ByVal m As Match) As String
        Dim dtValue As DateTime
        ' The CONVERT style number is ignored, whereas SQL Server reads the text by that style,
        ' such as 101 for mm/dd/yyyy or 103 for dd/mm/yyyy.
        If Not ParseDate(m.Groups(1).Value.Replace("''", "'"), dtValue) Then
            Throw New TSqlError(241, "Conversion failed when converting date and/or time from character string.")
        End If
        Return "'" & dtValue.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
    End Function

    ''' <summary>CREATE TABLE: text columns get the SQL Server-like collation; (max), IDENTITY and COLLATE names go.</summary>
    Private Shared Function SqliteColumnTypes(ByVal strCode As String) As String
        strCode = Regex.Replace(strCode, "\bCOLLATE\s+\w+", "", Options)
        strCode = Regex.Replace(strCode, "\bIDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)", "", Options)
        strCode = Regex.Replace(strCode, "\(\s*max\s*\)", "", Options)
        Return Regex.Replace(strCode, "\b(?:n?(?:var)?char|n?text|sysname)\b(?:\s*\(\s*\d+\s*\))?", "$0 COLLATE SQLCI", Options)
    End Function

    ''' <summary>
    ''' T-SQL transactions: only the outermost BEGIN starts one and only the last COMMIT commits it;
    ''' ROLLBACK without a name, or with the outermost name, rolls all back; SAVE sets a savepoint.
    ''' </summary>
    Private Sub RunTransaction(ByVal strVerb As String, ByVal strName As String)
        Dim strQuoted As String = """" & strName.Replace("""", """""") & """"
        Select Case strVerb
            Case "BEGIN"
                If intTranCount = 0 Then
                    Raw("BEGIN")
                    strOuterTransaction = strName
                End If
                intTranCount += 1
            Case "SAVE"
                If intTranCount = 0 Then Throw New TSqlError(628, "Cannot issue SAVE TRANSACTION when there is no active transaction.")
                Raw("SAVEPOINT " & strQuoted)
            Case "COMMIT"
                If intTranCount = 0 Then Throw New TSqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
                intTranCount -= 1
                If intTranCount = 0 Then Raw("COMMIT")
            Case Else
                If intTranCount = 0 Then Throw New TSqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
                If strName = "" OrElse strName.Equals(strOuterTransaction, StringComparison.OrdinalIgnoreCase) Then
                    Raw("ROLLBACK")
                    intTranCount = 0
                Else
                    Raw("ROLLBACK TO " & strQuoted)
                End If
        End Select
    End Sub

End Class
