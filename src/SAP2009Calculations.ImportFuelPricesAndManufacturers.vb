' Reads fuel prices and manufacturer details from a product-database text file and writes them
' into SQL tables: prices become updates to the "Latest" price columns, and manufacturers become
' appended rows. Both methods use the same line scanner. A header whose ID (characters 2–4) and
' format (characters 6–8) match starts the table. The next line not starting with "$" or "#"
' starts the data. A later "$" or "#" line, an end-of-table marker or the end of the stream stops
' it. All writes happen between sqlBatchCreate and a single sqlBatchExecute. Option Compare Text
' makes the string comparisons here case-insensitive.
Option Compare Text

Imports RdSAP2009_991.Constants.ApplicationConstants
Imports System.IO
Imports NLog

Partial Public Class SAP2009Calculations
    Inherits RdSAP2009_991.SAP2009sqlInterface


    '-----------------------------------------------------------------------------------------------------
    ' Import/Update RdSAP2009 Fuel Prices Table from a version of product database without modifying sql database
#Region "Import/Update RdSAP2009 Fuel Prices Table from a version of product database without modifying sql database"


    ''' <summary>
    ''' Returns True only when at least one stored UnitPrice or AdditionalPrice differs from the
    ''' file's value; the result of sqlBatchExecute does not change it. strMessage always gets the
    ''' header text, even when nothing changed. The reader is read forward from its current position
    ''' and is never rewound.
    ''' </summary>
    Private Function ImportFuelPricesTable(ByVal objReader As System.IO.StreamReader, ByRef strMessage As String) As Boolean
        Dim i, strId, strUnit As String
        Dim dblAdditionalPriceCurrent, dblUnitPriceCurrent As Double
        Dim fOK, fStartOfTable, fStartOfData, fEndOfTable As Boolean
        Dim FPrecord As FuelPricesRecord
        Dim newValue As Object
        Dim strNewValue, Criteria As String
        ' newValue is reused as the output holder for every sqlFindField lookup below.
        newValue = Nothing
        ' Must come before the loop, because each sqlBatchUpdate below is issued into this batch
        ' and only sqlBatchExecute at the end runs it.
        Call sqlBatchCreate()

        ImportFuelPricesTable = False
        strMessage = "The Following Fuel Prices Have Changed:-" & vbNewLine & vbNewLine

        fStartOfTable = False
        fStartOfData = False
        ' If the stream is already exhausted the loop is skipped, an empty batch is executed and
        ' the function returns False.
        fEndOfTable = objReader.EndOfStream                                                                                                            ' set EOF
        While Not fEndOfTable
            Dim strLine As String
            strLine = objReader.ReadLine
            ' Left and Mid return shorter or empty strings on short lines instead of failing, so
            ' blank lines just fail every header test.
            i = Left(strLine, 1)
            strId = Mid(strLine, 2, 3)
            strUnit = Mid(strLine, 6, 3)                                                                                                             ' get format gftype

            ' Until a matching header line is seen, every line is ignored, so other tables earlier
            ' in the file are skipped.
            If (Not fStartOfTable) And (strId = TypeFuelPrices) And (strUnit = FormatFuelPrices) Then ' start of table
                fStartOfTable = True
            ElseIf (fStartOfTable And (Not fStartOfData) And (i <> "$") And (i <> "#")) Then ' start of data
                fStartOfData = True
            ElseIf fStartOfTable And fStartOfData And ((i = "$") Or (i = "#")) Then                                                              ' end of table
                fEndOfTable = True
            ElseIf fStartOfTable And ((Contains(strLine, LineEOT)) Or (Contains(strLine, LineEOTalt))) Then                                      ' end of table alternative version
                fEndOfTable = True
            End If

            ' Data lines are those inside the table whose first character is neither "$" nor "#".
            If fStartOfTable And fStartOfData And (i <> "$") And (i <> "#") Then
                ' Load up Values
                FPrecord.FuelCategory = GetProductDatabaseField(strLine, 1)
                FPrecord.FuelType = GetProductDatabaseField(strLine, 2)
                ' Val reads the leading numeric part and gives 0 for a blank or non-numeric field,
                ' so a missing price is stored and compared as 0.
                FPrecord.AdditionalPrice = Val(GetProductDatabaseField(strLine, 3))
                FPrecord.UnitPrice = Val(GetProductDatabaseField(strLine, 4))
                FPrecord.DateUpdated = GetProductDatabaseField(strLine, 5)
                ' The raw numeric FuelType code is replaced by the descriptive name used as the
                ' FuelType key in the SQL table. For example, category "1" with type "8" becomes
                ' "LNG", and category "4" with type "30" becomes Fuel_Standard. An unknown
                ' category or type falls to DistributionLossSource_Unknown, and the update still
                ' runs with that key.
                If FPrecord.FuelCategory = "1" Then                                                                                              ' Category Pipeline Gas
                    Select Case FPrecord.FuelType
                        Case "1"
                            FPrecord.FuelType = "Gas"
                        Case "2"
                            FPrecord.FuelType = "LPG"
                        Case "3"
                            FPrecord.FuelType = "Bottled LPG"
                        Case "8"
                            FPrecord.FuelType = "LNG"
                        Case "9"
                            FPrecord.FuelType = "LPG (subject to Special Condition 18)"
                        Case Else
                            FPrecord.FuelType = DistributionLossSource_Unknown
                    End Select
                ElseIf FPrecord.FuelCategory = "2" Then                                                                                           ' Category Liquid Fuels
                    Select Case FPrecord.FuelType
                        Case "4"
                            FPrecord.FuelType = "Oil"
                        Case "71"
                            FPrecord.FuelType = "Biodiesel from any biomass source"
                        Case "72"
                            FPrecord.FuelType = "Biodiesel from used cooking oil"
                        Case "73"
                            FPrecord.FuelType = "Rapeseed oil"
                        Case "74"
                            FPrecord.FuelType = "Mineral oil or liquid biofuel"
                        Case "75"
                            FPrecord.FuelType = "B30K"
                        Case "76"
                            FPrecord.FuelType = "Bioethanol from any biomass source"
                        Case Else
                            FPrecord.FuelType = DistributionLossSource_Unknown
                    End Select
                ElseIf FPrecord.FuelCategory = "3" Then                                                                                           ' Category Solid Fuels
                    Select Case FPrecord.FuelType
                        Case "10"
                            FPrecord.FuelType = "Dual fuel (mineral and wood)"
                        Case "11"
                            FPrecord.FuelType = "House coal"
                        Case "12"
                            FPrecord.FuelType = "Smokeless fuel"
                        Case "15"
                            FPrecord.FuelType = "Anthracite"
                        Case "20"
                            FPrecord.FuelType = "Wood Logs"
                        Case "21"
                            FPrecord.FuelType = "Wood Chips"
                        Case "22"
                            FPrecord.FuelType = "Wood Pellets (Secondary Heating)"
                        Case "23"
                            FPrecord.FuelType = "Wood Pellets (Main Heating)"
                        Case Else
                            FPrecord.FuelType = DistributionLossSource_Unknown
                    End Select
                ElseIf FPrecord.FuelCategory = "4" Then                                                                                           ' Category Electricity
                    Select Case FPrecord.FuelType
                        Case "30"
                            FPrecord.FuelType = Fuel_Standard
                        Case "31"
                            FPrecord.FuelType = Fuel_7L
                        Case "32"
                            FPrecord.FuelType = Fuel_7H
                        Case "33"
                            FPrecord.FuelType = Fuel_10L
                        Case "34"
                            FPrecord.FuelType = Fuel_10H
                        Case "35"
                            FPrecord.FuelType = Fuel_24
                        Case "36"
                            FPrecord.FuelType = "Electricity (Sold to Grid)"
                        Case Else
                            FPrecord.FuelType = DistributionLossSource_Unknown
                    End Select
                ElseIf FPrecord.FuelCategory = "5" Then                                                                                           ' Category Community Scheme
                    ' Category 5 and 6 rows ignore their type code; each maps to a single name
                    ' that fans out to several table rows below.
                    FPrecord.FuelType = "Community scheme"
                ElseIf FPrecord.FuelCategory = "6" Then                                                                                           ' Category CHP
                    FPrecord.FuelType = HeatSource_CHP
                Else
                    FPrecord.FuelType = DistributionLossSource_Unknown
                End If

                ' Now do the update
                Dim criteria2 As String
                Dim tableName As String

                tableName = "991 RdSAP2009-Product_FuelPrices"
                ' Str always writes a period as the decimal separator whatever the locale (e.g.
                ' 12.5 gives " 12.5"), which keeps the SQL text valid. This default SET clause is
                ' used only by the final Else branch.
                strNewValue = "UnitPriceLatest = " & Str(FPrecord.UnitPrice) & ", AdditionalPriceLatest = " & Str(FPrecord.AdditionalPrice) & ", DateUpdated = " & sqlTime(FPrecord.DateUpdated)

                ' Comment: We need to do 2 things here. We want to update the database, at the same time we want to have a 'log' of changes.
                ' Need to report on the 'changes' that have been made. Firstly, find the changes. Do this by pulling out the current 'values' and compare them to the 'new' values.

                Criteria = "FuelType = " & sqlText(FPrecord.FuelType)

                ' Under Option Compare Text this matches the "Community scheme" value set above.
                ' Grouped fuels are compared against one representative row because no row carries
                ' the grouped name itself.
                If FPrecord.FuelType = "Community Scheme" Then
                    criteria2 = "FuelType = " & sqlText("Community scheme - boilers (Gas)")                                                      ' 01A: community gas boilers.
                ElseIf FPrecord.FuelType = HeatSource_CHP Then
                    criteria2 = "FuelType = " & sqlText("Heat from CHP")
                ElseIf FPrecord.FuelType = "Anthracite" Then
                    criteria2 = "FuelType = " & sqlText("Anthracite Nuts")                                                                       ' 14A: Anthracite Nuts
                Else
                    criteria2 = Criteria
                End If


                ' Current values come from the UnitPrice and AdditionalPrice columns, while the
                ' updates write the *Latest columns. A missing row or a failed lookup counts as 0,
                ' so any non-zero new price is then reported as a change.
                If sqlFindField(tableName, "UnitPrice", newValue, criteria2, Nothing) Then
                    dblUnitPriceCurrent = NullToDouble(newValue, 0)
                Else
                    dblUnitPriceCurrent = 0
                End If
                If sqlFindField(tableName, "AdditionalPrice", newValue, criteria2, Nothing) Then
                    dblAdditionalPriceCurrent = NullToDouble(newValue, 0)
                Else
                    dblAdditionalPriceCurrent = 0
                End If

                ' The community-scheme record writes both prices and the date to all nine
                ' community boiler and heat-pump rows. It writes only AdditionalPriceLatest to the
                ' CHP, waste-heat and geothermal rows.
                If FPrecord.FuelType = "Community scheme" Then
                    strNewValue = "AdditionalPriceLatest = " & Str(FPrecord.AdditionalPrice) & ", UnitPriceLatest = " & Str(FPrecord.UnitPrice) & ", DateUpdated = " & sqlTime(FPrecord.DateUpdated)

                    Criteria = "FuelType = " & sqlText("Community scheme - boilers (Gas)")                                                      ' 01A: community gas boilers.
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)
                    Criteria = "FuelType = " & sqlText("Community scheme - boilers (LPG)")                                                      ' 02A: community LPG boilers.
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)
                    Criteria = "FuelType = " & sqlText("Community scheme - boilers (Oil)")                                                      ' 03A: community Oil boilers.
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)
                    Criteria = "FuelType = " & sqlText("Community scheme - boilers (B30D)")                                                      ' 04A: community boilers (B30D)
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)
                    Criteria = "FuelType = " & sqlText("Community scheme - boilers (Coal)")                                                      ' 05A: community Coal boilers.
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)
                    Criteria = "FuelType = " & sqlText("Community scheme - electric heat pump")                                                ' 06A: community electric heat pump.
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)
                    Criteria = "FuelType = " & sqlText("Community scheme - boilers (waste combustion)")                                          ' 07A: community waste combustion boilers.
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)
                    Criteria = "FuelType = " & sqlText("Community scheme - boilers (Biomass)")                                                  ' 08A: community biomass boilers.
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)
                    Criteria = "FuelType = " & sqlText("Community scheme - boilers (Biogas)")                                                   ' 09A: community biogas boilers.
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)

                    ' The three heat-network rows take only the additional price from this record;
                    ' their unit price and date come from the CHP record, so the two records write
                    ' separate columns and their order in the file does not matter.
                    strNewValue = "AdditionalPriceLatest = " & Str(FPrecord.AdditionalPrice)
                    Criteria = "FuelType = " & sqlText("Heat from CHP")
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)
                    Criteria = "FuelType = " & sqlText("Waste heat from power stations")                                                          ' 10A: waste heat from power stations.
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)
                    Criteria = "FuelType = " & sqlText("Geothermal heat source")                                                                  ' 11A: geothermal heat source.
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)

                ElseIf FPrecord.FuelType = HeatSource_CHP Then
                    ' The CHP record sets UnitPriceLatest and DateUpdated, but not the additional
                    ' price, on the same three rows the community record touches.
                    strNewValue = "UnitPriceLatest = " & Str(FPrecord.UnitPrice) & ", DateUpdated = " & sqlTime(FPrecord.DateUpdated)
                    Criteria = "FuelType = " & sqlText("Heat from CHP")
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)
                    Criteria = "FuelType = " & sqlText("Waste heat from power stations")                                                          ' 10A: waste heat from power stations.
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)
                    Criteria = "FuelType = " & sqlText("Geothermal heat source")                                                                  ' 11A: geothermal heat source.
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)

                ElseIf FPrecord.FuelType = "Anthracite" Then
                    ' One "Anthracite" price is copied to both the Nuts and Grains rows.
                    strNewValue = "AdditionalPriceLatest = " & Str(FPrecord.AdditionalPrice) & ", UnitPriceLatest = " & Str(FPrecord.UnitPrice) & ", DateUpdated = " & sqlTime(FPrecord.DateUpdated)
                    Criteria = "FuelType = " & sqlText("Anthracite Nuts")                                                                         ' 14A: solid fuel Anthracite Nuts
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)
                    Criteria = "FuelType = " & sqlText("Anthracite Grains")                                                                       ' 16A: solid fuel Anthracite Grains.
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)
                Else
                    ' Every other fuel updates only the row whose FuelType equals its mapped name,
                    ' using the default SET clause.
                    fOK = sqlBatchUpdate(tableName, strNewValue, Criteria)
                End If

                ' Construct a message about what has changed
                If (dblUnitPriceCurrent <> FPrecord.UnitPrice) Or (dblAdditionalPriceCurrent <> FPrecord.AdditionalPrice) Then
                    ' Comparisons are exact Double equality. For example, stored 3.5 with new 3.6
                    ' and an unchanged additional price appends "Gas : Unit Price = 3.6, "
                    ' followed by a new line. Values joined with & use the current culture's
                    ' number format, unlike Str.
                    ImportFuelPricesTable = True
                    strMessage = strMessage & FPrecord.FuelType & " : "
                    If Not dblUnitPriceCurrent = FPrecord.UnitPrice Then
                        strMessage = strMessage & "Unit Price = " & FPrecord.UnitPrice & ", "
                    End If
                    If Not dblAdditionalPriceCurrent = FPrecord.AdditionalPrice Then
                        strMessage = strMessage & "Additional Price = " & FPrecord.AdditionalPrice
                    End If
                    strMessage &= vbNewLine
                End If
            End If

            ' Checked after each line so a file that ends inside the table still stops the loop
            ' and reaches sqlBatchExecute.
            If objReader.EndOfStream Then
                fEndOfTable = True
            End If
        End While                                                                                                                                    ' end While loop

        ' Runs all updates collected since sqlBatchCreate in one go.
        fOK = sqlBatchExecute()
    End Function


    ' Import RdSAP2009 Manufacturer Details from product db
    Private Function ImportManufacturerTable(ByVal objReader As System.IO.StreamReader, ByVal fTable2 As Boolean) As Boolean
        ' fTable2 chooses both which header ID starts the table and which SQL table receives the
        ' rows.
        Dim strId As String
        Dim fOK As Boolean
        Dim fStartOfTable As Boolean
        Dim fStartOfData As Boolean
        Dim fEndOfTable As Boolean
        Dim recManufacturer As ManufacturerRecord

        ' Every sqlBatchAppend below goes into this batch, which runs only at sqlBatchExecute
        ' after the loop.
        Call sqlBatchCreate()

        fStartOfTable = False
        fStartOfData = False
        fEndOfTable = objReader.EndOfStream                                                                                                            ' set EOF
        While Not fEndOfTable
            Dim strLine As String
            strLine = objReader.ReadLine
            ' Same scanner layout as the fuel-price import: a marker character, an ID in
            ' characters 2–4 and a format in characters 6–8.
            Dim i = Left(strLine, 1)
            strId = Mid(strLine, 2, 3)
            Dim strUnit = Mid(strLine, 6, 3)                                                                                                             ' get format gftype
            ' Both tables require the format field "207"; only the ID constant differs between
            ' them.
            If (Not fStartOfTable) And (Not fTable2) And (strId = TypeManufacturer1) And (strUnit = "207") Then ' start of table 1
                fStartOfTable = True
            ElseIf (Not fStartOfTable) And (fTable2) And (strId = TypeManufacturer2) And (strUnit = "207") Then ' start of table 2
                fStartOfTable = True
            ElseIf (fStartOfTable And (Not fStartOfData) And (i <> "$") And (i <> "#")) Then ' start of data
                fStartOfData = True
            ElseIf fStartOfTable And fStartOfData And ((i = "$") Or (i = "#")) Then                                                              ' end of table
                fEndOfTable = True
            ElseIf fStartOfTable And ((Contains(strLine, LineEOT)) Or (Contains(strLine, LineEOTalt))) Then                                      ' end of table alternative version
                fEndOfTable = True
            End If

            ' A "$" or "#" line reached while in data mode also ends the table through the branch
            ' above, so it is never appended.
            If (fStartOfTable And fStartOfData) Then                                                                                             ' decode a data element
                If (i <> "$") And (i <> "#") Then ' first valid data line.
                    ' Read the next record
                    recManufacturer.ManufacturerCode = CLng(Val(GetProductDatabaseField(strLine, 1)))
                    recManufacturer.Manufacturer = GetProductDatabaseField(strLine, 2)
                    recManufacturer.Address1 = GetProductDatabaseField(strLine, 3)
                    recManufacturer.Address2 = GetProductDatabaseField(strLine, 4)
                    recManufacturer.Address3 = GetProductDatabaseField(strLine, 5)
                    recManufacturer.Address4 = GetProductDatabaseField(strLine, 6)
                    recManufacturer.Town = GetProductDatabaseField(strLine, 7)
                    recManufacturer.County = GetProductDatabaseField(strLine, 8)
                    recManufacturer.Postcode = GetProductDatabaseField(strLine, 9)
                    recManufacturer.Country = GetProductDatabaseField(strLine, 10)
                    recManufacturer.Telephone = GetProductDatabaseField(strLine, 11)
                    recManufacturer.Internet = GetProductDatabaseField(strLine, 12)
                    recManufacturer.DateUpdated = GetProductDatabaseField(strLine, 13)

                    ' A blank or missing country matches Case Nothing, because a Nothing string
                    ' equals "" in VB. Under Option Compare Text the UK names match in any letter
                    ' case, so "uk" also becomes "United Kingdom".
                    Select Case recManufacturer.Country
                        Case Nothing, "UK", "U.K.", "England", "Scotland", "Wales", "Northern Ireland", "N. Ireland", "NI", "N.I."
                            recManufacturer.Country = "United Kingdom"
                        Case "Republic of Ireland"
                            recManufacturer.Country = "Ireland"
                        Case Else                                                                                                           ' do nothing
                    End Select
                    Dim tableName As String
                    ' The target table follows the fTable2 flag, so the same parser loads either
                    ' manufacturer list.
                    If fTable2 Then
                        tableName = "991 RdSAP2009-Product_Manufacturer2"
                    Else
                        tableName = "991 RdSAP2009-Product_Manufacturer1"
                    End If
                    Dim strFieldList As String = "ManufacturerCode, Manufacturer, Address1, Address2, Address3, Address4, Town, County, Postcode, Country, Telephone, Internet, DateUpdated"
                    ' Values are joined in the same order as strFieldList; text fields go through
                    ' sqlText and the date through sqlTime, while the code is inserted as a bare
                    ' number.
                    Dim strValueList As String = CLng(recManufacturer.ManufacturerCode) & ", " & sqlText(recManufacturer.Manufacturer) & ", " & sqlText(recManufacturer.Address1) & ", " & sqlText(recManufacturer.Address2) & ", " & sqlText(recManufacturer.Address3) & ", " & sqlText(recManufacturer.Address4) & ", " & sqlText(recManufacturer.Town) & ", " & sqlText(recManufacturer.County) & ", " & sqlText(recManufacturer.Postcode) & ", " & sqlText(recManufacturer.Country) & ", " & sqlText(recManufacturer.Telephone) & ", " & sqlText(recManufacturer.Internet) & ", " & sqlTime(recManufacturer.DateUpdated)
                    ' Each record is appended as a new row; this method issues no updates or
                    ' deletes, so existing rows are left as they are.
                    fOK = sqlBatchAppend(tableName, strFieldList, strValueList)
                End If
            End If

            ' Ends the loop when the stream runs out, even if no closing "$", "#" or end-of-table
            ' line was found.
            If objReader.EndOfStream Then
                fEndOfTable = True
            End If
        End While                                                                                                                                    ' end While loop

        ' Executes all appends collected in the batch since sqlBatchCreate.
        fOK = sqlBatchExecute()
        ' Returns True once any data line was reached and the batch ran, even if no row passed
        ' the filter, and regardless of the result of the append calls.
        ImportManufacturerTable = fStartOfData And fOK

    End Function

#End Region

End Class
