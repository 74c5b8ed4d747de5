Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Xunit

''' <summary>
''' The product database update from a PCDF file and the External Definitions import,
''' through their public calls against the stand-in database. The library's message boxes are
''' answered as a user would, with Yes or OK, and counted: every SQL error adds one.
''' </summary>
<Collection("Database")>
Public Class ProductDatabaseTests

    Private ReadOnly objCalc As New SAP2009Calculations

    Public Sub New(ByVal objDatabase As DatabaseFixture)
    End Sub

    ''' <summary>
    ''' Places the lines where UpdateProductTables finds its local file, runs it and returns the
    ''' number of message boxes it showed.
    ''' </summary>
    Private Function UpdateProductTablesFrom(ByVal aLines As IEnumerable(Of String), ByRef fResult As Boolean) As Integer
        File.WriteAllLines(objCalc.GetApplicationPath() & "auto_pcdf2009.dat", aLines)
        Using objAnswerer As New MessageBoxAnswerer
            fResult = objCalc.UpdateProductTables()
            Return objAnswerer.Answered
        End Using
    End Function

    Private Function FindField(ByVal strTable As String, ByVal strField As String, ByVal strWhere As String) As Object
        Dim objValue As Object = Nothing
        Assert.True(objCalc.sqlFindField(strTable, strField, objValue, strWhere), strTable & " has no row " & strWhere)
        Return objValue
    End Function

    <Fact>
    Public Sub ProductUpdateFillsEveryTableFromTheFile()
        Dim fResult As Boolean
        ' One question (use the local file?) and one notice (imported).
        Assert.Equal(2, UpdateProductTablesFrom(File.ReadAllLines("data/pcdf2009.dat"), fResult))
        Assert.True(fResult)

        objCalc.sqlOpenConnection()
        Assert.Equal("271", objCalc.GetCurrentProductDatabaseVersion())
        Assert.Equal(#3/5/2011#, objCalc.GetCurrentProductDatabaseDate())
        Assert.Equal("271", FindField("991 RdSAP2009-Product_DatabaseVersion", "ProductDatabaseVersion", Nothing))
        ' The tables follow one another in the file: each holds its own rows.
        For Each objTable In {("MH_GasOil", 2), ("MH_GasOil_I", 7), ("MH_SolidFuel", 1), ("MH_SolidFuel_I", 2),
                              ("MH_Cooker", 1), ("MH_Cogen", 1), ("MH_Cogen_I", 1), ("MH_HeatPump", 1), ("MH_HeatPump_I", 6),
                              ("FGHRS", 1), ("FGHRS_I", 2), ("WWHRS", 1), ("WWHRS_I", 1), ("MV_Centralised", 1),
                              ("MV_Decentralised", 1), ("MV_Factors", 2), ("Manufacturer1", 2), ("Manufacturer2", 1),
                              ("Postcodes", 3), ("IndicativeCosts", 33), ("InterestRate", 1)}
            Assert.True(objTable.Item2 = objCalc.sqlCount("991 RdSAP2009-Product_" & objTable.Item1), objTable.Item1)
        Next
        Assert.Equal(89.6, FindField("991 RdSAP2009-Product_MH_GasOil", "Efficiency", "BoilerCode = 10001"))
        Assert.Equal("Combi", FindField("991 RdSAP2009-Product_MH_GasOil", "MainType", "BoilerCode = 10001"))
        Assert.Equal("Oil", FindField("991 RdSAP2009-Product_MH_GasOil_I", "Fuel", "BoilerCode = 690006"))
        ' A solid fuel boiler listed without an efficiency gets the mean of its full and part load tests.
        Assert.Equal(77.5, FindField("991 RdSAP2009-Product_MH_SolidFuel", "Efficiency", "BoilerCode = 20001"))
        Assert.Equal(250.0, FindField("991 RdSAP2009-Product_MH_HeatPump", "Efficiency_B1", "BoilerCode = 60001"))
        ' Heating durations as the worksheet's Appendix N look-ups name their columns (24, 16, 11, V).
        Assert.Equal("24", FindField("991 RdSAP2009-Product_MH_HeatPump", "HeatingDuration", "BoilerCode = 60001"))
        Assert.Equal("16", FindField("991 RdSAP2009-Product_MH_Cogen", "HeatingDuration", "BoilerCode = 40001"))
        Assert.Equal(58.2, FindField("991 RdSAP2009-Product_WWHRS", "Efficiency", "ProductCode = 70001"))
        Assert.Equal("United Kingdom", FindField("991 RdSAP2009-Product_Manufacturer1", "Country", "ManufacturerCode = 500002"))
        Assert.Equal("Scotland", FindField("991 RdSAP2009-Product_Postcodes", "Country", "Postcode = 'AB10'"))
        ' A cost range without a Green Deal cost is costed at its midpoint.
        Assert.Equal(225.0, FindField("991 RdSAP2009-Product_IndicativeCosts", "GDCost", "RecType = 'A'"))
        Assert.Equal(3.65, FindField("991 RdSAP2009-Product_FuelPrices", "UnitPriceLatest", "FuelType = 'Gas'"))
        objCalc.sqlCloseConnection()
    End Sub

    <Fact>
    Public Sub ProductUpdateUnderADecimalCommaWithBlankLinesKeepsTheFractions()
        ' A blank line after each table's header; a French culture writes 89.6 as "89,6".
        Dim aLines As New List(Of String)
        For Each strLine As String In File.ReadAllLines("data/pcdf2009.dat")
            aLines.Add(strLine)
            If strLine.StartsWith("$") And Not strLine.StartsWith("$end") And Not strLine.StartsWith("$001") Then aLines.Add("")
        Next
        Dim objCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Dim fResult As Boolean
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Try
            Assert.Equal(2, UpdateProductTablesFrom(aLines, fResult))
        Finally
            Thread.CurrentThread.CurrentCulture = objCulture
        End Try
        Assert.True(fResult)

        objCalc.sqlOpenConnection()
        Assert.Equal(89.6, FindField("991 RdSAP2009-Product_MH_GasOil", "Efficiency", "BoilerCode = 10001"))
        Assert.Equal(77.5, FindField("991 RdSAP2009-Product_MH_SolidFuel", "Efficiency", "BoilerCode = 20001"))
        Assert.Equal(58.2, FindField("991 RdSAP2009-Product_WWHRS", "Efficiency", "ProductCode = 70001"))
        Assert.Equal(3.65, FindField("991 RdSAP2009-Product_FuelPrices", "UnitPriceLatest", "FuelType = 'Gas'"))
        Assert.Equal(1, objCalc.sqlCount("991 RdSAP2009-Product_MV_Centralised"))
        objCalc.sqlCloseConnection()
    End Sub

    <Fact>
    Public Sub ProductFileMissingATableIsRefusedAndTheTablesAreKept()
        objCalc.sqlOpenConnection()
        objCalc.SetCurrentProductDatabaseVersion("kept")
        objCalc.sqlAppend("991 RdSAP2009-Product_MH_Cooker", "BoilerCode, Efficiency", "39999, 70")
        objCalc.sqlCloseConnection()

        ' The file without its waste water heat recovery table (351).
        Dim fSkip As Boolean
        Dim aLines As New List(Of String)
        For Each strLine As String In File.ReadAllLines("data/pcdf2009.dat")
            If strLine.StartsWith("$") Then fSkip = strLine.StartsWith("$351")
            If Not fSkip Then aLines.Add(strLine)
        Next
        Dim fResult As Boolean = True
        ' The question, the missing table, then the notice that the file could not be imported.
        Assert.Equal(3, UpdateProductTablesFrom(aLines, fResult))
        Assert.False(fResult)

        objCalc.sqlOpenConnection()
        Assert.Equal("kept", objCalc.GetCurrentProductDatabaseVersion())
        Assert.Equal(70.0, FindField("991 RdSAP2009-Product_MH_Cooker", "Efficiency", "BoilerCode = 39999"))
        objCalc.sqlCloseConnection()
    End Sub

    <Fact>
    Public Sub ExternalDefinitionsFillTheTextsAndVersion()
        ' Mono maps the library's fixed path c:\RdSAP2009_991\... to a folder c: under the working folder.
        Directory.CreateDirectory("c:/RdSAP2009_991/ProductDatabaseAndExternalDefinitions")
        File.Copy("data/ExternalDefinitions.xml", "c:\RdSAP2009_991\ProductDatabaseAndExternalDefinitions\ExternalDefinitions_3-9c.xml", True)
        Const ED_IM As String = "991 RdSAP2009-ED_ImprovementMeasures"
        objCalc.sqlOpenConnection()
        objCalc.sqlUpdate(ED_IM, "RecTitle = 'Old title'", "RecNumber = 2")
        objCalc.sqlCloseConnection()
        Using objAnswerer As New MessageBoxAnswerer
            Assert.True(objCalc.ImportExternalDefinitions())
            Assert.Equal(0, objAnswerer.Answered)
        End Using

        objCalc.sqlOpenConnection()
        Assert.Equal("3.9c", objCalc.GetCurrentEDVersion())
        Assert.Equal(#3/5/2011#, objCalc.GetCurrentEDDate())
        Assert.Equal("Loft insulation", FindField(ED_IM, "RecTitle", "RecNumber = 5"))
        Assert.Equal("Inswleiddio llofft", FindField(ED_IM, "RecTitle_Welsh", "RecNumber = 5"))
        Assert.Equal("Insulating the loft of a Scottish home keeps heat in.", FindField(ED_IM, "RecText_Scotland", "RecNumber = 5"))
        Assert.Equal("Cylinder thermostat", FindField(ED_IM, "RecTitle", "RecNumber = 4"))
        ' A measure the file leaves out loses its old texts.
        Assert.Equal("", FindField(ED_IM, "RecTitle", "RecNumber = 2"))
        Assert.Equal(57, FindField("ED_MeanSAPRatings", "MeanSAPRating", "Country = 'Scotland'"))
        Assert.Equal(3L, objCalc.sqlCount("ED_MeanSAPRatings"))
        Assert.Equal("Wall type not in the table", FindField("991 RdSAP2009-ED_Addenda", "Circumstance", "Code = 1"))
        Assert.Equal("Parti cysylltiedig: yr aseswr yw'r perchennog.", FindField("991 RdSAP2009-ED_RPD", "WelshText", "Code = 1"))
        objCalc.sqlCloseConnection()
    End Sub

End Class
