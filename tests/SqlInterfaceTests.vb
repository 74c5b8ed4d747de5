Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' SQL access through the library's interface and the filling of UI lists from the database,
''' against the stand-in SQL Server that tests/run.sh starts. The connection settings are written to the
''' registry by DatabaseFixture, as the host's installer would.
''' </summary>
<Collection("Database")>
Public Class SqlInterfaceTests

    ''' <summary>
    ''' Fails the test at once if the connection does not open, so later calls never run on a closed
    ''' interface. Callers close it with sqlCloseConnection.
    ''' </summary>
    Private Shared Function OpenInterface() As SAP2009sqlInterface
        Dim objSql As New SAP2009sqlInterface
        Assert.True(objSql.sqlOpenConnection())
        Return objSql
    End Function

    ''' <summary>
    ''' The test expects sqlDeleteTable to report success whether or not the table exists, so a
    ''' table left by an earlier run is dropped. The brackets are needed because the test names
    ''' contain spaces and hyphens.
    ''' </summary>
    Private Shared Sub CreateTable(ByVal objSql As SAP2009sqlInterface, ByVal strTable As String, ByVal strColumns As String)
        Assert.True(objSql.sqlDeleteTable(strTable))
        Assert.False(objSql.sqlCheckTable(strTable))
        Assert.True(objSql.sqlExecuteCommand("CREATE TABLE [" & strTable & "] (" & strColumns & ")"))
        Assert.True(objSql.sqlCheckTable(strTable))
    End Sub

    <Fact>
    Public Sub RowsAreWrittenFoundCountedAndTruncated()
        Dim objSql As SAP2009sqlInterface = OpenInterface()
        Const strTable As String = "991 RdSAP2009-Test_FuelPrices"
        Const strFields As String = "FuelCode, FuelType, UnitPrice, Community, DateUpdated"
        CreateTable(objSql, strTable, "FuelCode int NOT NULL, FuelType nvarchar(50) NOT NULL, UnitPrice float NOT NULL, Community bit NOT NULL, DateUpdated datetime NULL")

        Assert.True(objSql.sqlAppend(strTable, strFields, "1, " & objSql.sqlText("Gas") & ", 3.48, 0, " & objSql.sqlTime(#3/5/2011 1:04:00 PM#)))
        ' Starts a batch for the next two appends. Rows 2 and 3 are only checked after
        ' sqlBatchExecute.
        objSql.sqlBatchCreate()
        Assert.True(objSql.sqlBatchAppend(strTable, strFields, "2, " & objSql.sqlText("Electricity (Sold to Grid)") & ", 5.5, 0, NULL"))
        Assert.True(objSql.sqlBatchAppend(strTable, strFields, "3, " & objSql.sqlText("O'Brien's oil") & ", 1E-05, 1, " & objSql.sqlTime("nothing")))
        Assert.True(objSql.sqlBatchExecute())
        ' Text compares as SQL Server's default collation: case and trailing spaces are ignored.
        Assert.True(objSql.sqlUpdate(strTable, "UnitPrice = 12.5", "FuelType = 'electricity (sold to grid)  '"))

        Dim dr As SqlDataReader = Nothing
        Assert.True(objSql.sqlOpenDR(dr, strTable, "FuelCode, FuelType, UnitPrice, Community", "FuelCode > 1", "UnitPrice DESC", 1))
        Assert.Equal(2, dr("FuelCode"))
        Assert.Equal("Electricity (Sold to Grid)", dr("FuelType"))
        Assert.Equal(12.5, dr("UnitPrice"))
        Assert.Equal(False, dr("Community"))
        Assert.False(dr.Read())
        objSql.sqlCloseDR(dr)

        Dim objValue As Object = Nothing
        Assert.True(objSql.sqlFindField(strTable, "DateUpdated", objValue, "FuelType = 'GAS'"))
        Assert.Equal(#3/5/2011 1:04:00 PM#, objValue)
        ' The field name may be given in brackets.
        Assert.True(objSql.sqlFindField(strTable, "[FuelType]", objValue, "Community = 1"))
        Assert.Equal("O'Brien's oil", objValue)
        Assert.False(objSql.sqlFindField(strTable, "FuelType", objValue, "FuelCode = 99"))

        ' Counts come back as Long, with an optional WHERE clause. Only row 2 has both a NULL date
        ' and Community 0.
        Assert.Equal(3L, objSql.sqlCount(strTable))
        Assert.Equal(1L, objSql.sqlCount(strTable, "DateUpdated IS NULL AND Community = 0"))
        ' 3.48 + 12.5 + 0.00001 = 15.98001, compared to 9 decimal places.
        Assert.Equal(3.48 + 12.5 + 0.00001, objSql.sqlExecuteAggregate("SELECT SUM(UnitPrice) FROM [" & strTable & "]"), 9)
        ' A sum over no rows is NULL, and reads as 0.
        Assert.Equal(0.0, objSql.sqlExecuteAggregate("SELECT SUM(UnitPrice) FROM [" & strTable & "] WHERE FuelCode = 99"))
        Assert.True(objSql.sqlTruncate(strTable))
        Assert.Equal(0L, objSql.sqlCount(strTable))
        objSql.sqlCloseConnection()
    End Sub

    <Fact>
    Public Sub FailingQueryRaisesSqlExceptionAndTheConnectionGoesOn()
        Using objServer As Lifespan.Common.SQLServer = OpenInterface().CreateSqlServer()
            ' The table name the calculations leave empty (strTableNameFuelPrices) must fail as SQL Server fails.
            Assert.Throws(Of SqlException)(Sub() objServer.ExecuteScalar("SELECT * FROM [] WHERE FuelType = 'Gas'"))
            Assert.Throws(Of SqlException)(Sub() objServer.Execute("UPDATE [991 RdSAP2009-No such table] SET a = 1"))
            Assert.Equal(0, objServer.ExecuteScalar("SELECT COUNT(*) FROM [sysobjects] WHERE name = 'No such table'"))
        End Using
    End Sub

    <Fact>
    Public Sub ListsAreFilledFromAQuery()
        Dim objSql As SAP2009sqlInterface = OpenInterface()
        Const strTable As String = "991 RdSAP2009-Test_Orientation"
        CreateTable(objSql, strTable, "OrientationCode int NOT NULL, Orientation nvarchar(20) NOT NULL")
        objSql.sqlBatchCreate()
        ' Rows are added out of code order, so the ORDER BY in each query, not insertion order,
        ' decides the list order.
        For Each strRow As String In {"3, 'South'", "1, 'North'", "2, 'East'"}
            objSql.sqlBatchAppend(strTable, "OrientationCode, Orientation", strRow)
        Next
        Assert.True(objSql.sqlBatchExecute())

        Dim cb As New ComboBox
        ' The ComboBox takes the query's column in row order (North 1, East 2, South 3) and is
        ' enabled because rows came back.
        objSql.FillListDB(cb, "SELECT Orientation FROM [" & strTable & "] ORDER BY OrientationCode")
        Assert.True(cb.Enabled)
        Assert.Equal({"North", "East", "South"}, cb.Items.Cast(Of String)())
        Dim lv As New ListView
        ' Alphabetical order gives East, North, South and TOP 2 keeps East and North. The first
        ' column goes to Tag (2) and the second to Text (East).
        objSql.FillListViewDB(lv, "SELECT TOP 2 OrientationCode, Orientation FROM [" & strTable & "] ORDER BY Orientation")
        Assert.Equal(2, lv.Items.Count)
        Assert.Equal(2, lv.Items(0).Tag)
        Assert.Equal("East", lv.Items(0).Text)

        ' No rows: the list is emptied and disabled, and the lists filled after it still fill.
        objSql.FillListDB(cb, "SELECT Orientation FROM [" & strTable & "] WHERE Orientation = 'West'")
        ' The three earlier items are removed, not just hidden.
        Assert.False(cb.Enabled)
        Assert.Empty(cb.Items)
        ' Refilling re-enables the list and replaces its items rather than adding to them.
        objSql.FillListDB(cb, "SELECT Orientation FROM [" & strTable & "] WHERE Orientation = 'East'")
        Assert.True(cb.Enabled)
        Assert.Equal({"East"}, cb.Items.Cast(Of String)())
        ' Only code 3 passes, and the two earlier ListView items are replaced.
        objSql.FillListViewDB(lv, "SELECT OrientationCode, Orientation FROM [" & strTable & "] WHERE OrientationCode > 2")
        Assert.Equal("South", Assert.Single(lv.Items.Cast(Of ListViewItem)()).Text)
        objSql.sqlCloseConnection()
    End Sub

End Class
