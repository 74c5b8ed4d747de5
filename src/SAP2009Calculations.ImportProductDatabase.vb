Option Compare Text

Imports System.IO

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "Constants"

    Public Const intNoOfTB As Integer = 23

#End Region

    ''' <summary>
    ''' Header lines may appear anywhere and in any order. A table counts as present only when
    ''' both its type and its format version match. Returns False when the file is missing, when
    ''' any required table is absent or has another version, or when reading throws.
    ''' </summary>
    Private Function CheckInternetProductTableFormat(strFilename As String) As Boolean
        'This function reads the downloaded (internet) Product Database file (strFilename) and checks that each table is the correct format version

        Const C_FILE_NOT_FOUND As String = "Product Characteristics Efficiency Data File Not Found"
        Const C_INVALID_FILE As String = "The Product Characteristics Efficiency Data File Contains the Following Errors:-"
        Const C_REV_INFO_NOk As String = "Database Revision Information Not Found."
        Const C_FUEL_PRICES_NOK As String = "Fuel Prices Table Not Found."
        Const C_MANUFACTURER1_NOK As String = "Manufacturer Table (1) Not Found."
        Const C_MANUFACTURER2_NOK As String = "Manufacturer Table (2) Not Found."
        Const C_FGHRS_NOK As String = "Flue Gas Heat Recovery System Table Not Found."
        Const C_WWHRS_NOK As String = "Waste Water Heat Recovery System Table Not Found."
        Const C_MVC_NOK As String = "Centralised Mechanical Ventilation Table Not Found."
        Const C_MVD_NOK As String = "Decentralised Mechanical Ventilation Table Not Found."
        Const C_MVF_NOK As String = "Mechanical Ventilation Factors Table Not Found."
        Const C_GASOIL_BOILER_NOK As String = "Gas and Oil Boiler Table Not Found."
        Const C_COOKER_BOILER_NOK As String = "Cooker Boiler Table Not Found."
        Const C_SOLID_BOILER_NOK As String = "Solid Fuel Boiler Table Not Found."
        Const C_COGEN_BOILER_NOK As String = "Micro-Cogeneration Table Not Found."
        Const C_HEATPUMP_BOILER_NOK As String = "Heat Pump Table Not Found."

        Dim blnOK As Boolean = False
        Dim blnRevInfo As Boolean = False
        Dim blnFuelPrices As Boolean = False
        Dim blnManufacturer1 As Boolean = False
        Dim blnManufacturer2 As Boolean = False
        Dim blnFGHRS As Boolean = False
        Dim blnWWHRS As Boolean = False
        Dim blnMVC As Boolean = False
        Dim blnMVD As Boolean = False
        Dim blnMVF As Boolean = False
        Dim blnGasOilBoiler As Boolean = False
        Dim blnCookerBoiler As Boolean = False
        Dim blnSolidBoiler As Boolean = False
        Dim blnCogenBoiler As Boolean = False
        Dim blnHeatPump As Boolean = False

        Dim blnFileExists As Boolean = False
        Dim blnEndOfFile As Boolean = False
        Dim strReadline As String
        Dim strMessage As String = Nothing
        Dim strLineType As String
        Dim strLineFormat As String
        Dim strGoodFormat As String

        Try

            blnFileExists = IsFile(strFilename)

            If blnFileExists Then
                Dim fs As StreamReader = File.OpenText(strFilename)

                blnEndOfFile = fs.EndOfStream

                Do While Not blnEndOfFile

                    strReadline = fs.ReadLine()

                    strLineType = Left(strReadline, 1)
                    If strLineType = "$" Then
                        ' A header line carries the table type in characters 2-4 and the
                        ' format version in characters 6-8. Shorter lines give shorter or
                        ' empty strings, which never match.
                        strLineFormat = Mid(strReadline, 2, 3)
                        strGoodFormat = Mid(strReadline, 6, 3)

                        ' The revision line is accepted on its type alone; its format field is
                        ' not checked.
                        If strLineFormat = LineRevisionInformation Then blnRevInfo = True

                        If strLineFormat = TypeFuelPrices And strGoodFormat = FormatFuelPrices Then blnFuelPrices = True
                        ' Both manufacturer tables expect format version 207, which has no
                        ' named constant.
                        If strLineFormat = TypeManufacturer1 And strGoodFormat = "207" Then blnManufacturer1 = True
                        If strLineFormat = TypeManufacturer2 And strGoodFormat = "207" Then blnManufacturer2 = True
                        If strLineFormat = TypeFGHRS And strGoodFormat = FormatFGHRS Then blnFGHRS = True
                        If strLineFormat = TypeWWHRS And strGoodFormat = FormatWWHRS Then blnWWHRS = True
                        If strLineFormat = TypeMVC And strGoodFormat = FormatMVC Then blnMVC = True
                        If strLineFormat = TypeMVD And strGoodFormat = FormatMVD Then blnMVD = True
                        If strLineFormat = TypeMVF And strGoodFormat = FormatMVF Then blnMVF = True
                        If strLineFormat = TypeGasOilBoiler And strGoodFormat = FormatGasOilBoiler Then blnGasOilBoiler = True
                        If strLineFormat = TypeCookerBoiler And strGoodFormat = FormatCookerBoiler Then blnCookerBoiler = True
                        If strLineFormat = TypeSolidFuelBoiler And strGoodFormat = FormatSolidFuelBoiler Then blnSolidBoiler = True
                        If strLineFormat = TypeCogen And strGoodFormat = FormatCogen Then blnCogenBoiler = True
                        If strLineFormat = TypeHeatPump And strGoodFormat = FormatHeatPump Then blnHeatPump = True

                    End If

                    'check for end of file
                    blnEndOfFile = fs.EndOfStream

                Loop

                'close file
                fs.Close()

            End If

            ' Every listed table is required, so a single missing or mismatched table rejects
            ' the whole file.
            blnOK = blnFileExists And blnRevInfo And blnFuelPrices And blnManufacturer1 And blnManufacturer2 And blnFGHRS And blnWWHRS And blnMVC And blnMVD And blnMVF And blnGasOilBoiler And blnCookerBoiler And blnSolidBoiler And blnCogenBoiler And blnHeatPump

            'return error message(if any)
            If Not blnOK Then
                If Not blnFileExists Then
                    strMessage += C_FILE_NOT_FOUND
                Else
                    strMessage += C_INVALID_FILE & vbNewLine & vbNewLine
                    If Not blnRevInfo Then strMessage += C_REV_INFO_NOk & vbNewLine
                    If Not blnFuelPrices Then strMessage += C_FUEL_PRICES_NOK & vbNewLine
                    If Not blnManufacturer1 Then strMessage += C_MANUFACTURER1_NOK & vbNewLine
                    If Not blnManufacturer2 Then strMessage += C_MANUFACTURER2_NOK & vbNewLine
                    If Not blnFGHRS Then strMessage += C_FGHRS_NOK & vbNewLine
                    If Not blnWWHRS Then strMessage += C_WWHRS_NOK & vbNewLine
                    If Not blnMVC Then strMessage += C_MVC_NOK & vbNewLine
                    If Not blnMVD Then strMessage += C_MVD_NOK & vbNewLine
                    If Not blnMVF Then strMessage += C_MVF_NOK & vbNewLine
                    If Not blnGasOilBoiler Then strMessage += C_GASOIL_BOILER_NOK & vbNewLine
                    If Not blnCookerBoiler Then strMessage += C_COOKER_BOILER_NOK & vbNewLine
                    If Not blnSolidBoiler Then strMessage += C_SOLID_BOILER_NOK & vbNewLine
                    If Not blnCogenBoiler Then strMessage += C_COGEN_BOILER_NOK & vbNewLine
                    If Not blnHeatPump Then strMessage += C_HEATPUMP_BOILER_NOK & vbNewLine
                End If
                InfoMessage(strMessage)


            End If

            logger.Info("Check of ProductTableFormat successful.")

        Catch ex As Exception

            ' An exception during reading leaves the result False.
            logger.ErrorException("Check of ProductTableFormat unsuccessful.", ex)

        End Try

        Return blnOK

    End Function


    ''' <summary>
    ''' Returns True without asking when the file date is later than the stored date. Otherwise
    ''' the user decides, and False means the user declined.
    ''' </summary>
    Private Function CheckInternetProductDatabaseDate(strFilename As String, ByRef varNewDate As Object) As Boolean
        'This function reads the downloaded (internet) Product Database file (strFilename) and checks the date is more recent than the stored version
        'If a more recent version is found, this routine returns True; else it returns False and user can then overide this 

        Dim blnOK As Boolean
        Dim strMessage As String

        Dim varCurrDate As Object
        Dim varInternetDate As Object

        varCurrDate = GetCurrentProductDatabaseDate()

        varInternetDate = GetInternetProductDatabaseDate(strFilename)

        ' The file's date is passed back through varNewDate whatever the outcome, including
        ' when the user declines.
        varNewDate = varInternetDate

        ' An equal date counts as already up to date.
        If varInternetDate <= varCurrDate Then
            strMessage = "The Product Characteristics Database is Already Up-To-Date."
            strMessage += vbNewLine & vbNewLine
            strMessage += "Do you wish to continue?"
            blnOK = YesNo(strMessage)
        Else
            blnOK = True
        End If

        Return blnOK

    End Function


    Private Function GetInternetProductDatabaseVersion(strFilename As String) As String
        'This function reads the downloaded (internet) Product Database file (strFilename) and returns the data version
        '(Note: This function assumes the Revision Information to be first line in prod file)

        Dim strLineType As String
        Dim strLineFormat As String

        '----------- Declare local file handle
        Dim strReadline As String
        Dim blnEndOfFile As Boolean
        Dim fs As StreamReader

        '----------- Open file
        fs = File.OpenText(strFilename)

        '----------- Get date
        Dim strDatabaseVersion As String = Nothing

        '----------- Read first line of file

        blnEndOfFile = fs.EndOfStream

        ' The loop does not stop at the first line: it reads until the first "$001" line, and
        ' returns Nothing if the file has none.
        Do While Not blnEndOfFile


            strReadline = fs.ReadLine()


            strLineType = Left(strReadline, 1)
            If strLineType = "$" Then

                strLineFormat = Mid(strReadline, 2, 3)

                If strLineFormat = LineRevisionInformation Then
                    ' Only the first revision line is used; any later ones are never read.
                    blnEndOfFile = True

                    ' Field 2 of the revision line is the version.
                    strDatabaseVersion = GetProductDatabaseField(strReadline, 2)
                End If

            End If

            'check for end of file
            If fs.EndOfStream Then blnEndOfFile = True

        Loop

        'close file
        fs.Close()

        GetInternetProductDatabaseVersion = strDatabaseVersion

    End Function


    Private Function GetInternetProductDatabaseDate(strFilename As String) As Object
        'This function reads the downloaded (internet) Product Database file (strFilename) and returns the data date 
        '(Note: This function assumes the Revision Information to be first line in prod file)

        Dim strLineType As String
        Dim strLineFormat As String

        '----------- Declare local file handle
        Dim strReadline As String
        Dim blnEndOfFile As Boolean
        Dim fs As StreamReader

        '----------- Initialise date
        GetInternetProductDatabaseDate = Nothing


        '----------- Open file
        fs = File.OpenText(strFilename)
        Try

        '----------- Read first line of file
        blnEndOfFile = fs.EndOfStream
        strLineFormat = Nothing

        ' This is the same scan as in GetInternetProductDatabaseVersion: it stops at the first
        ' "$001" line, and the result stays Nothing if there is none.
        Do While Not blnEndOfFile

            strReadline = fs.ReadLine()


            strLineType = Left(strReadline, 1)
            If strLineType = "$" Then

                strLineFormat = Mid(strReadline, 2, 3)

                If strLineFormat = LineRevisionInformation Then
                    blnEndOfFile = True

                    '----------- Get date
                    Dim strYear As String
                    Dim strMonth As String
                    Dim strDay As String
                    Dim strDate As String

                    strYear = GetProductDatabaseField(strReadline, 3)
                    strMonth = GetProductDatabaseField(strReadline, 4)
                    strDay = GetProductDatabaseField(strReadline, 5)
                    ' Fields 3, 4 and 5 are year, month and day, rebuilt day first: 2011, 3
                    ' and 5 give "5/3/2011".
                    strDate = strDay & "/" & strMonth & "/" & strYear

                    ' DateValue parses with the current culture, so the day-first string is
                    ' read as 5 March 2011 only under a day-first locale. A string it cannot
                    ' parse raises an exception to the caller.
                    GetInternetProductDatabaseDate = DateValue(strDate)
                End If
            End If

            'check for end of file
            If fs.EndOfStream Then blnEndOfFile = True

        Loop

        Finally
            'close file
            fs.Close()
        End Try

    End Function

    ''' <summary>
    ''' Every import below reads forward from the one shared reader and never rewinds it, so the
    ''' calls must follow the order of the tables in the file: 191, 181, 171, the 301 group,
    ''' then the 102 group. When ImportPostcodes or ImportIndicativeCosts does not find its
    ''' header, it reads on to end of file, and every later import then finds nothing.
    ''' </summary>
    Private Function ImportProductTables(strFilename As String) As Boolean
        'This functions imports the downloaded (internet) Product Database file(strFilename) into the product tables within the data tables

        Dim blnOK As Boolean
        Dim blnOK1 As Boolean
        Dim blnManufacturer1 As Boolean
        Dim blnManufacturer2 As Boolean
        Dim objReader As StreamReader = Nothing
        Dim strTable As String
        Dim strFields As String
        Dim strRegionCode As String = Nothing
        Dim varNewDate As Object

        blnManufacturer1 = True
        blnManufacturer2 = True


        ' The connection stays open across all imports and the version update, and is closed
        ' only at the end.
        sqlOpenConnection()
        Try

        'Open file for import
        Try
            objReader = File.OpenText(strFilename)
            logger.Info("Streamreader opened file {0} for reading ", strFilename)

        Catch ex As Exception
            logger.ErrorException("Error opening text file for reading  ", ex)
            Return False
        End Try

        'Truncate tables
        blnOK = sqlTruncate("991 RdSAP2009-Product_IndicativeCosts")
        blnOK = sqlTruncate("991 RdSAP2009-Product_InterestRate")
        blnOK = sqlTruncate("991 RdSAP2009-Product_Postcodes")
        blnOK = sqlTruncate("991 RdSAP2009-Product_Manufacturer2")
        blnOK = sqlTruncate("991 RdSAP2009-Product_MH_GasOil_I")
        blnOK = sqlTruncate("991 RdSAP2009-Product_MH_SolidFuel_I")
        blnOK = sqlTruncate("991 RdSAP2009-Product_MH_Cogen_I")
        blnOK = sqlTruncate("991 RdSAP2009-Product_MH_HeatPump_I")
        blnOK = sqlTruncate("991 RdSAP2009-Product_FGHRS_I")
        blnOK = sqlTruncate("991 RdSAP2009-Product_WWHRS_I")
        blnOK = sqlTruncate("991 RdSAP2009-Product_FGHRS")
        blnOK = sqlTruncate("991 RdSAP2009-Product_WWHRS")
        blnOK = sqlTruncate("991 RdSAP2009-Product_MH_HeatPump")
        blnOK = sqlTruncate("991 RdSAP2009-Product_MV_Centralised")
        blnOK = sqlTruncate("991 RdSAP2009-Product_MV_Decentralised")
        blnOK = sqlTruncate("991 RdSAP2009-Product_MV_Factors")
        blnOK = sqlTruncate("991 RdSAP2009-Product_Manufacturer1")
        blnOK = sqlTruncate("991 RdSAP2009-Product_MH_GasOil")
        blnOK = sqlTruncate("991 RdSAP2009-Product_MH_SolidFuel")
        blnOK = sqlTruncate("991 RdSAP2009-Product_MH_Cooker")
        blnOK = sqlTruncate("991 RdSAP2009-Product_MH_Cogen")

        logger.Info("Product tables truncated")

        'import current records ........................

        'Fuel Prices Table (191)
        blnOK1 = ImportFuelPricesTable(objReader, strRegionCode)
        logger.Info("Fuel Prices Table imported")

        'Indicative Costs
        blnOK = ImportIndicativeCosts(objReader)
        If blnOK Then
            logger.Info("IndicativeCosts imported")
        Else
            logger.Info("IndicativeCosts not imported")
        End If

        'Postcode table
        blnOK = ImportPostcodes(objReader)
        If blnOK Then
            logger.Info("Postcodes imported")
        Else
            logger.Info("Postcodes not imported")
        End If


        'Manufacturer Table (2) (301)
        blnManufacturer2 = ImportManufacturerTable(objReader, True)
        If blnManufacturer2 Then
            logger.Info("ManufacturerTable2 imported")
        Else
            logger.Info("ManufacturerTable2 not imported")
        End If

        ' The tables that follow the 301 manufacturer list are imported only when that list
        ' was. Otherwise they stay empty after the truncation above.
        If blnManufacturer2 Then

            'Gas and Oil Boiler Table
            blnOK = ImportGasOilBoilerTable(objReader, True)

            'Solid Fuel Boiler Table
            blnOK = ImportSolidFuelBoilerTable(objReader, True)

            'Cogen Fuel Boiler Table
            blnOK = ImportCogenBoilerTable(objReader, True)

            'FGHRS_I Table
            blnOK = ImportFGHRSTable(objReader, False)

            'FGHRS Table
            blnOK = ImportFGHRSTable(objReader, True)

            'WWHRS_I Table
            blnOK = ImportWWHRSTable(objReader, False)

            'WWHRS Table
            blnOK = ImportWWHRSTable(objReader, True)

            'Heat pump Table
            blnOK = ImportHeatPumpTable(objReader, False)

            'Heat pump Table
            blnOK = ImportHeatPumpTable(objReader, True)

            'Mech Vent Table (Central)
            blnOK = ImportMVCentralisedTable(objReader)

            'Mech Vent Table (Decentral)
            blnOK = ImportMVDecentralisedTable(objReader)

            'Mech Vent Factors
            blnOK = ImportMVFactorsTable(objReader)

        End If

        'Manufacuterer (1) Table (102)
        blnManufacturer1 = ImportManufacturerTable(objReader, False)
        If blnManufacturer1 Then
            logger.Info("ManufacturerTable1 imported")
        Else
            logger.Info("ManufacturerTable1 not imported")
        End If

        ' The same rule applies to the tables after the 102 manufacturer list, which comes
        ' after the 301 group in the file.
        If blnManufacturer1 Then

            'Gas and Oil Boiler Table
            blnOK = ImportGasOilBoilerTable(objReader, False)

            'Solid Fuel Boiler Table
            blnOK = ImportSolidFuelBoilerTable(objReader, False)

            'Cooker Boiler Table
            blnOK = ImportCookerBoilerTable(objReader)

            'Cogen Fuel Boiler Table
            blnOK = ImportCogenBoilerTable(objReader, False)

        End If

        ' The reader is closed before the version and date are read, because both helpers
        ' reopen the file by name and scan it from the start.
        objReader.Close()

        'Set current version record
        Dim strVersion As String = Nothing
        Try
            strVersion = GetInternetProductDatabaseVersion(strFilename)
            logger.Info("Product Database version retrieved")
        Catch ex As Exception
            logger.ErrorException("Error getting Product Database version", ex)
        End Try
        ' If reading the version failed, Nothing is stored as the current version; the date
        ' below is handled the same way.
        SetCurrentProductDatabaseVersion(strVersion)
        logger.Info("Current Product Database version set")

        'Set current date record
        varNewDate = Nothing
        Try
            varNewDate = GetInternetProductDatabaseDate(strFilename)
        Catch ex As Exception
            logger.ErrorException("Error getting Product Database Date", ex)
        End Try
        SetCurrentProductDatabaseDate(varNewDate)


        strTable = "991 RdSAP2009-Product_DatabaseVersion"
        strFields = "ProductDatabaseVersion = " & sqlText(strVersion) & ", " &
                    "ProductDatabaseDate = " & sqlTime(varNewDate)
        blnOK = sqlUpdate(strTable, strFields, Nothing, Nothing)

        Finally
            If objReader IsNot Nothing Then objReader.Close()
            sqlCloseConnection()
        End Try
        ' Only the two manufacturer imports decide the result, so a failed fuel price,
        ' postcode, cost or product table import still returns True.
        Return blnManufacturer1 And blnManufacturer2
    End Function

    ''' <summary>
    ''' Reads only table 171 in format 271, starting at the reader's current position, and
    ''' leaves the reader just past the line that ended the table. Returns True once a data row
    ''' has been reached and the batch ran, even if the region check skipped every row.
    ''' </summary>
    Private Function ImportPostcodes(ByVal objReader As System.IO.StreamReader) As Boolean
        'This function reads Postcodes from the (internet) Product Database file and imports into SQL

        Dim oPostcodeRecord As PostcodeRecord = Nothing
        Dim strCriteria As String = Nothing
        Dim varRegion As Object = Nothing
        Dim blnOK As Boolean

        '----------- Initialise Data Records in SQL
        Call sqlBatchCreate()

        '----------- Initialise logical variables to control file reading
        Dim blnFormatOK As Boolean '     Good format for this table
        Dim blnDataStart As Boolean '    Beginning of data encountered
        Dim blnEndOfData As Boolean '    End of data encountered
        Dim strLineType As String '      Formatted line indicator
        Dim strReadline As String '     Line just read
        Dim strLineFormat As String ' Line format 
        Dim strTable As String
        Dim strFields As String
        Dim strValues As String
        Dim strGoodFormat As String ' Good format 

        '----------- Initialise flags
        blnFormatOK = False
        blnDataStart = False
        blnEndOfData = False

        '----------- Read first line of file
        blnEndOfData = objReader.EndOfStream

        Do While Not blnEndOfData

            strReadline = objReader.ReadLine()


            strLineType = Left(strReadline, 1)
            strLineFormat = Mid(strReadline, 2, 3)
            strGoodFormat = Mid(strReadline, 6, 3)

            ' Lines before the matching header, including whole other tables, are ignored. The
            ' order of these branches matters: the first plain line after the header starts
            ' the data here and is also written as a record in the block below.
            If Not blnFormatOK And
                strLineFormat = TypePostcodes And
                strGoodFormat = FormatPostcodes Then

                blnFormatOK = True
            ElseIf blnFormatOK And
                Not blnDataStart And
                Not strLineType = "$" And
                Not strLineType = "#" Then          '$ line after $validity is start of data but no $ line here, # not possible

                ' Lines starting with "$" between the header and the first data row are
                ' skipped and do not start the data.
                blnDataStart = True
            ElseIf blnFormatOK And
                blnDataStart And
                (strLineType = "$" Or
                strLineType = "#") Then             '$ line before $end of table is end of data

                ' The first "$" or "#" line after the data ends the table, whether or not it
                ' is the end-of-table line.
                blnEndOfData = True
            ElseIf blnFormatOK And
                (Contains(strReadline, LineEOT) Or
                Contains(strReadline, LineEOTalt)) Then

                ' This catches an end-of-table line starting with "$" or "#" that comes before
                ' any data row, so a table with no rows does not run on into the next table.
                blnEndOfData = True

            End If


            If blnFormatOK And
                blnDataStart And
                Not strLineType = "$" And
                Not strLineType = "#" Then         'set values and write record

                ' Fields are taken by position: area, district, region code, country, height
                ' above sea level, wind speed and date updated.
                oPostcodeRecord.Area = GetProductDatabaseField(strReadline, 1)
                oPostcodeRecord.District = GetProductDatabaseField(strReadline, 2)
                ' Val returns 0 for a blank or non-numeric field, so such rows fail the region
                ' check below and are skipped.
                oPostcodeRecord.RegionCode = CInt(Val(GetProductDatabaseField(strReadline, 3)))
                oPostcodeRecord.Country = GetProductDatabaseField(strReadline, 4)
                oPostcodeRecord.HeightAboveSeaLevel = Val(GetProductDatabaseField(strReadline, 5))
                oPostcodeRecord.WindSpeed = Val(GetProductDatabaseField(strReadline, 6))
                oPostcodeRecord.DateUpdated = GetProductDatabaseField(strReadline, 7)

                ' Rows with a region code outside 1 to 21 are dropped without notice.
                If oPostcodeRecord.RegionCode > 0 And oPostcodeRecord.RegionCode <= 21 Then ' number of SAP environment regions

                    ' A district of "*" is dropped, so the postcode is the area alone: "AB"
                    ' with "12" gives "AB12", and "AB" with "*" gives "AB".
                    If oPostcodeRecord.District = "*" Then oPostcodeRecord.District = Nothing

                    'Build Full Post Code 
                    oPostcodeRecord.Postcode = oPostcodeRecord.Area & oPostcodeRecord.District

                    ' Any country code other than "1" or "2", blank included, becomes Northern
                    ' Ireland.
                    If oPostcodeRecord.Country = "1" Then
                        oPostcodeRecord.Country = "England and Wales"
                    ElseIf oPostcodeRecord.Country = "2" Then
                        oPostcodeRecord.Country = "Scotland"
                    Else
                        oPostcodeRecord.Country = "Northern Ireland"
                    End If

                    strTable = "991 RdSAP2009-SAP_MET"
                    strFields = "Region"
                    strCriteria = "RegionCode = " & oPostcodeRecord.RegionCode
                    ' The region name comes from the SAP_MET table by region code. When no row
                    ' matches, Region is stored as Nothing.
                    blnOK = sqlFindField(strTable, strFields, varRegion, strCriteria, Nothing)
                    If blnOK Then
                        oPostcodeRecord.Region = NullToZLS(varRegion, Nothing)
                    Else
                        oPostcodeRecord.Region = Nothing
                    End If


                    strTable = "991 RdSAP2009-Product_Postcodes"
                    strFields = "Postcode, Region, Country, HeightAboveSeaLevel, WindSpeed, DateUpdated"
                    strValues = sqlText(oPostcodeRecord.Postcode) & ", " &
                            sqlText(oPostcodeRecord.Region) & ", " &
                            sqlText(oPostcodeRecord.Country) & ", " &
                            Str(oPostcodeRecord.HeightAboveSeaLevel) & ", " &
                            Str(oPostcodeRecord.WindSpeed) & ", " &
                            sqlTime(oPostcodeRecord.DateUpdated)

                    ' Rows are queued in the batch started by sqlBatchCreate above and are
                    ' written only by sqlBatchExecute after the loop.
                    blnOK = sqlBatchAppend(strTable, strFields, strValues)

                End If

            End If

            'check for end of file
            If objReader.EndOfStream Then blnEndOfData = True

        Loop

        'Write records to SQL file
        blnOK = sqlBatchExecute()

        Return blnDataStart And blnOK

    End Function

    ''' <summary>
    ''' Uses the same reading rules as ImportPostcodes, for table 181 in format 282. Rows whose
    ''' first field is "@" carry the interest rate and go to the interest rate table in the same
    ''' batch; all other rows are cost records.
    ''' </summary>
    Private Function ImportIndicativeCosts(ByVal objReader As System.IO.StreamReader) As Boolean
        'This function reads Indicative Costs from the (internet) Product Database file and imports into SQL

        Dim oIndicativeCostsRecord As IndicativeCostsRecord = Nothing

        '----------- Initialise Data Records in SQL
        Call sqlBatchCreate()

        '----------- Initialise logical variables to control file reading
        Dim blnStart As Boolean '     Beginning of table encountered
        Dim blnDataStart As Boolean '    Beginning of data encountered
        Dim blnEndOfData As Boolean '    End of data encountered
        Dim strReadline As String '     Line just read
        Dim strLineType As String '      Formatted line indicator
        Dim strLineFormat As String ' Line format 
        Dim strGoodFormat As String ' Good format 
        Dim strTable As String
        Dim strFields As String
        Dim strValues As String
        Dim blnFieldOK As Boolean

        '----------- Initialise flags
        blnStart = False
        blnDataStart = False
        blnEndOfData = False

        '----------- Read first line of file
        blnEndOfData = objReader.EndOfStream

        Do While Not blnEndOfData

            strReadline = objReader.ReadLine()

            strLineType = Left(strReadline, 1)
            strLineFormat = Mid(strReadline, 2, 3)
            strGoodFormat = Mid(strReadline, 6, 3)

            If Not blnStart And
                    strLineFormat = TypeIndicativeCosts And
                    strGoodFormat = FormatIndicativeCosts Then
                blnStart = True
            ElseIf blnStart And
                Not blnDataStart And
                Not strLineType = "$" And
                Not strLineType = "#" Then          '$ line after $validity is start of data but no $ line here, # not possible
                blnDataStart = True
            ElseIf blnStart And
                blnDataStart And
                (strLineType = "$" Or
                strLineType = "#") Then             '$ line before $end of table is end of data
                blnEndOfData = True
            ElseIf blnStart And
                (Contains(strReadline, LineEOT) Or
                Contains(strReadline, LineEOTalt)) Then
                blnEndOfData = True
            End If

            If blnStart And
                blnDataStart And
                Not strLineType = "$" And
                Not strLineType = "#" Then          'set values and write record

                oIndicativeCostsRecord.RecType = GetProductDatabaseField(strReadline, 1)

                If oIndicativeCostsRecord.RecType = "@" Then

                    Dim strInterestRate As String

                    strTable = "991 RdSAP2009-Product_InterestRate"
                    strFields = "InterestRate"
                    ' The rate is field 5; Val turns a blank or non-numeric value into "0".
                    strInterestRate = Str(Val(GetProductDatabaseField(strReadline, 5)))
                    blnFieldOK = sqlBatchAppend(strTable, strFields, strInterestRate)
                Else


                    ' Fields are taken by position: record number, cost range, cost type, cost
                    ' A bottom, cost B bottom, cost A top, cost B top, lifetime, GDCost,
                    ' eligibility, in-use factor, minimum SAP increase and date updated.
                    oIndicativeCostsRecord.RecNumber = CInt(Val(GetProductDatabaseField(strReadline, 2)))
                    oIndicativeCostsRecord.CostRange = GetProductDatabaseField(strReadline, 3)
                    oIndicativeCostsRecord.CostType = GetProductDatabaseField(strReadline, 4)
                    oIndicativeCostsRecord.CostA_BottomOfRange = Val(GetProductDatabaseField(strReadline, 5))
                    If oIndicativeCostsRecord.CostType = "1" Then ' for single cost type just enter 0 - no B bottom of range
                        oIndicativeCostsRecord.CostB_BottomOfRange = 0
                    Else
                        oIndicativeCostsRecord.CostB_BottomOfRange = Val(GetProductDatabaseField(strReadline, 6))
                    End If
                    oIndicativeCostsRecord.CostA_TopOfRange = Val(GetProductDatabaseField(strReadline, 7))
                    If oIndicativeCostsRecord.CostType = "1" Then 'for single cost type just enter 0 - no B top of range
                        oIndicativeCostsRecord.CostB_TopOfRange = 0
                    Else
                        oIndicativeCostsRecord.CostB_TopOfRange = Val(GetProductDatabaseField(strReadline, 8))
                    End If
                    oIndicativeCostsRecord.GDLifetime = NullToInt(GetProductDatabaseField(strReadline, 9), 0)
                    oIndicativeCostsRecord.GDCost = NullToDouble(GetProductDatabaseField(strReadline, 10), 0)
                    oIndicativeCostsRecord.GDEligible = GetProductDatabaseField(strReadline, 11)
                    oIndicativeCostsRecord.GDInUseFactor = NullToDouble(GetProductDatabaseField(strReadline, 12), 0)
                    oIndicativeCostsRecord.MinSAPIncrease = NullToDouble(GetProductDatabaseField(strReadline, 13), 0)
                    oIndicativeCostsRecord.DateUpdated = GetProductDatabaseField(strReadline, 14)

                    ' These codes are replaced by labels before the GDCost step, and that step
                    ' tests the labels rather than "1", so keep this order. Any value other
                    ' than "1" becomes "Range" or "Cost data B applicable".
                    If oIndicativeCostsRecord.CostRange = "1" Then oIndicativeCostsRecord.CostRange = "Single" Else oIndicativeCostsRecord.CostRange = "Range"
                    If oIndicativeCostsRecord.CostType = "1" Then oIndicativeCostsRecord.CostType = "Cost data B not applicable" Else oIndicativeCostsRecord.CostType = "Cost data B applicable"

                    'GDCost is an average value based on the costs range ie average of top of range and bottom of range for both cost A and cost B
                    'GDcost is used for the indicative cost calculation
                    If oIndicativeCostsRecord.GDCost = Nothing Then
                        ' This branch is reached when GDCost is 0, because a Double compared
                        ' with Nothing is compared with 0. A file value of 0 is therefore
                        ' treated like a missing one and replaced by a derived cost.
                        Dim dblCostA_BottomOfRange As Double
                        Dim dblCostA_TopOfRange As Double
                        ' For a single cost the bottom-of-range value is used, taken from B
                        ' whenever B applies.
                        If oIndicativeCostsRecord.CostRange = "Single" Then
                            If oIndicativeCostsRecord.CostType = "Cost data B not applicable" Then ' just CostA
                                oIndicativeCostsRecord.GDCost = oIndicativeCostsRecord.CostA_BottomOfRange
                            Else
                                oIndicativeCostsRecord.GDCost = oIndicativeCostsRecord.CostB_BottomOfRange
                            End If
                        Else 'cost range is a range
                            If oIndicativeCostsRecord.CostType = "Cost data B not applicable" Then ' just CostA
                                dblCostA_BottomOfRange = oIndicativeCostsRecord.CostA_BottomOfRange
                                dblCostA_TopOfRange = oIndicativeCostsRecord.CostA_TopOfRange
                            Else
                                dblCostA_BottomOfRange = oIndicativeCostsRecord.CostB_BottomOfRange
                                dblCostA_TopOfRange = oIndicativeCostsRecord.CostB_TopOfRange

                            End If
                            ' This is the midpoint of the chosen range: a bottom of 1200 and a
                            ' top of 1800 give 1200 + (600 / 2) = 1500. Despite their names,
                            ' these variables hold cost B whenever B applies.
                            oIndicativeCostsRecord.GDCost = dblCostA_BottomOfRange + ((dblCostA_TopOfRange - dblCostA_BottomOfRange) / 2)
                        End If

                    End If

                    ' Any value other than "1", blank included, becomes "No".
                    If oIndicativeCostsRecord.GDEligible = "1" Then oIndicativeCostsRecord.GDEligible = "Yes" Else oIndicativeCostsRecord.GDEligible = "No"

                    strTable = "991 RdSAP2009-Product_IndicativeCosts"
                    strFields = "RecType, RecNumber, CostRange, CostType, CostA_BottomOfRange, CostB_BottomOfRange, CostA_TopOfRange, CostB_TopOfRange, GDLifetime, GDCost, GDEligible, GDInUseFactor, MinSAPIncrease, DateUpdated"
                    strValues = sqlText(oIndicativeCostsRecord.RecType) & ", " &
                        oIndicativeCostsRecord.RecNumber & ", " &
                        sqlText(oIndicativeCostsRecord.CostRange) & ", " &
                        sqlText(oIndicativeCostsRecord.CostType) & ", " &
                        Str(oIndicativeCostsRecord.CostA_BottomOfRange) & ", " &
                        Str(oIndicativeCostsRecord.CostB_BottomOfRange) & ", " &
                        Str(oIndicativeCostsRecord.CostA_TopOfRange) & ", " &
                        Str(oIndicativeCostsRecord.CostB_TopOfRange) & ", " &
                        oIndicativeCostsRecord.GDLifetime & ", " &
                        Str(oIndicativeCostsRecord.GDCost) & ", " &
                        sqlText(oIndicativeCostsRecord.GDEligible) & ", " &
                        Str(oIndicativeCostsRecord.GDInUseFactor) & ", " &
                        Str(oIndicativeCostsRecord.MinSAPIncrease) & ", " &
                        sqlTime(oIndicativeCostsRecord.DateUpdated)
                    blnFieldOK = sqlBatchAppend(strTable, strFields, strValues)
                End If
            End If

            'check for end of file
            If objReader.EndOfStream Then blnEndOfData = True

        Loop

        blnFieldOK = sqlBatchExecute()
        ' As in ImportPostcodes, True means a data row was reached and the batch execution
        ' succeeded.
        Return blnDataStart And blnFieldOK

    End Function

End Class
