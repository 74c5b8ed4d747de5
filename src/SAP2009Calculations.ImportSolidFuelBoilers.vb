' Imports one solid-fuel boiler table from a product-database text stream into SQL. The function
' scans for the header line whose table and format numbers match either the actual or the
' illustrative table. It parses each following data line into a record and replaces numeric codes
' with text labels. When no efficiency is given, it derives one from the test figures, then queues
' an insert for every record with a positive efficiency into a batch that is executed once the
' table ends. Option Compare Text makes every string "=" test below case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.IO

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    ' Terminator for tables (the last line)

    Public Const intDaysInFeb As Integer = 28

    ''' <summary>
    ''' Reads one solid-fuel boiler table (actual or illustrative) and queues a batch insert for
    ''' each record with a positive efficiency. Returns True once a data line has been reached
    ''' and the batch execution succeeded.
    ''' </summary>
    Private Function ImportSolidFuelBoilerTable(ByVal objReader As StreamReader, ByVal fIllustrative As Boolean) As Boolean

        ' The batch is opened before any reading, so every append in the loop joins it. It is
        ' executed after the loop even when no rows were queued.
        sqlBatchCreate()
        ' Holds the result of the latest batch call; each append overwrites it, and the final
        ' execute decides the returned value.
        Dim flgOK As Boolean

        Dim LineItem As String
        Dim strKEY As String
        Dim dblEfficiency1 As Double
        Dim dblEfficiency2 As Double

        Dim fAppend As Boolean
        Dim fStart As Boolean
        Dim fEndOfTable As Boolean

        Dim intShift As Integer

        Dim tb As SolidFuelBoilerRecord

        ' Illustrative tables carry an extra ProductType field at position 3, so every later field
        ' moves one place right. For example, DateUpdated is field 3 in an actual table and field
        ' 4 in an illustrative one.
        intShift = IIf(fIllustrative, 1, 0)

        fStart = False
        fAppend = False
        ' An already-exhausted stream skips the loop entirely, leaves fAppend False and makes the
        ' function return False.
        fEndOfTable = objReader.EndOfStream

        Do While Not fEndOfTable

            LineItem = objReader.ReadLine()

            ' The first character classifies the line: "$" and "#" lines are never treated as
            ' data.
            strKEY = Left(LineItem, 1)

            ' Header lines hold the table number in characters 2-4 and the format number in
            ' characters 6-8. Mid returns shorter or empty text on short lines, so those simply
            ' fail to match.
            Dim strTableNum As String = Mid(LineItem, 2, 3)
            Dim strFormatNum As String = Mid(LineItem, 6, 3)

            ' A small state machine: a matching header sets fStart, the first non-empty line after
            ' it that is not "$" or "#" sets fAppend, and a "$" line after data or an end-of-table
            ' marker stops the loop. Headers are only recognised before fStart, so a later header
            ' does not restart the table.
            If Not fStart And Not fIllustrative And strTableNum = TypeSolidFuelBoiler And strFormatNum = FormatSolidFuelBoiler Then
                fStart = True
            ElseIf Not fStart And fIllustrative And strTableNum = TypeSolidFuelBoilerI And strFormatNum = FormatSolidFuelBoilerI Then
                fStart = True
            ElseIf fStart And Not fAppend And strKEY <> "$" And strKEY <> "#" And Len(LineItem) > 0 Then
                fAppend = True  ' Ready for checking the data
            ElseIf fStart And fAppend And strKEY = "$" Then
                fEndOfTable = True ' End of this table and if we have a match on Table Number and Version we process the data.
            ElseIf fStart And ((Contains(LineItem, LineEOT)) Or (Contains(LineItem, LineEOTalt))) Then
                fEndOfTable = True
            End If

            ' The header line never reaches here because fAppend is still False on that iteration,
            ' and a closing "$" line fails the key test.
            If fStart And fAppend And strKEY <> "$" And strKEY <> "#" And Len(LineItem) > 0 Then
                ' A Data Line
                tb.BoilerCode = Val(GetProductDatabaseField(LineItem, 1))
                tb.ManufacturerCode = Val(GetProductDatabaseField(LineItem, 2))
                ' Actual tables have no ProductType field, so Nothing is stored and the column is
                ' left out of their insert.
                tb.ProductType = IIf(fIllustrative, GetProductDatabaseField(LineItem, 3), Nothing)
                tb.DateUpdated = GetProductDatabaseField(LineItem, intShift + 3)
                tb.OriginalManufacturer = GetProductDatabaseField(LineItem, intShift + 4)
                tb.Brand = GetProductDatabaseField(LineItem, intShift + 5)
                tb.Model = GetProductDatabaseField(LineItem, intShift + 6)
                tb.Version = GetProductDatabaseField(LineItem, intShift + 7)
                tb.ID = GetProductDatabaseField(LineItem, intShift + 8)
                tb.FirstYearOfManufacture = GetProductDatabaseField(LineItem, intShift + 9)
                tb.LastYearOfManufacture = GetProductDatabaseField(LineItem, intShift + 10)
                tb.Fuel = GetProductDatabaseField(LineItem, intShift + 11)
                tb.MainType = GetProductDatabaseField(LineItem, intShift + 12)
                tb.FlueType = GetProductDatabaseField(LineItem, intShift + 13)
                tb.FanAssistance = GetProductDatabaseField(LineItem, intShift + 14)
                tb.FuelFeed = GetProductDatabaseField(LineItem, intShift + 15)
                tb.BoilerPowerBottomOfRange = Val(GetProductDatabaseField(LineItem, intShift + 16))
                tb.BoilerPowerTopOfRange = Val(GetProductDatabaseField(LineItem, intShift + 17))
                tb.BoilerPowerMinimumBurnRate = Val(GetProductDatabaseField(LineItem, intShift + 18))
                tb.EfficiencyClass = GetProductDatabaseField(LineItem, intShift + 19)
                tb.Efficiency = Val(GetProductDatabaseField(LineItem, intShift + 20))
                tb.EfficiencyCategory = GetProductDatabaseField(LineItem, intShift + 21)
                tb.FuelInputFull = Val(GetProductDatabaseField(LineItem, intShift + 22))
                tb.HeatOutputWaterFull = Val(GetProductDatabaseField(LineItem, intShift + 23))
                tb.HeatOutputRoomFull = Val(GetProductDatabaseField(LineItem, intShift + 24))
                tb.FuelInputPartial = Val(GetProductDatabaseField(LineItem, intShift + 25))
                tb.HeatOutputWaterPartial = Val(GetProductDatabaseField(LineItem, intShift + 26))
                tb.HeatOutputRoomPartial = Val(GetProductDatabaseField(LineItem, intShift + 27))
                tb.PLETestMethod = GetProductDatabaseField(LineItem, intShift + 28)
                tb.BurnerControl = GetProductDatabaseField(LineItem, intShift + 29)
                tb.ElectricalPowerBoilerFiring = Val(GetProductDatabaseField(LineItem, intShift + 30))
                tb.ElectricalPowerBoilerNotFiring = Val(GetProductDatabaseField(LineItem, intShift + 31))
                tb.VentilationRate = Val(GetProductDatabaseField(LineItem, intShift + 32))

                ' Code "0" becomes "Actual" and anything else "Illustrative". The label is only
                ' written to the database for illustrative tables.
                If tb.ProductType = "0" Then tb.ProductType = "Actual" Else tb.ProductType = "Illustrative"
                ' DateValue parses the text date and, with Option Strict Off, the result is
                ' converted back into the field. An unparseable date raises an exception out of
                ' the function before sqlBatchExecute is reached.
                tb.DateUpdated = DateValue(tb.DateUpdated)

                ' Blank text fields are replaced by the shared unknown label so the stored columns
                ' are never empty strings.
                If Len(tb.Model) = 0 Then tb.Model = DistributionLossSource_Unknown
                If Len(tb.Version) = 0 Then tb.Version = DistributionLossSource_Unknown
                If Len(tb.ID) = 0 Then tb.ID = DistributionLossSource_Unknown
                If Len(tb.FirstYearOfManufacture) = 0 Then tb.FirstYearOfManufacture = DistributionLossSource_Unknown
                If Len(tb.LastYearOfManufacture) = 0 Then tb.LastYearOfManufacture = DistributionLossSource_Unknown

                ' Only the listed fuel codes map to names, and any other code, including a blank
                ' one, becomes the unknown label. The comparison is textual, so a padded value
                ' such as "011" would not match "11".
                If tb.Fuel = "11" Then
                    tb.Fuel = "House Coal"
                ElseIf tb.Fuel = "12" Then
                    tb.Fuel = "Smokeless Fuel"
                ElseIf tb.Fuel = "15" Then
                    tb.Fuel = "Anthracite Nuts"
                ElseIf tb.Fuel = "20" Then
                    tb.Fuel = "Wood Logs"
                ElseIf tb.Fuel = "21" Then
                    tb.Fuel = "Wood Chips"
                ElseIf tb.Fuel = "23" Then
                    tb.Fuel = "Wood Pellets"
                Else
                    tb.Fuel = DistributionLossSource_Unknown
                End If

                If tb.MainType = "1" Then
                    tb.MainType = "Open Fire with Boiler"
                ElseIf tb.MainType = "2" Then
                    tb.MainType = "Closed Room Heater with Boiler"
                ElseIf tb.MainType = "3" Then
                    tb.MainType = "Independent Boiler"
                Else
                    tb.MainType = DistributionLossSource_Unknown
                End If

                If tb.FlueType = "1" Then
                    tb.FlueType = "Open"
                ElseIf tb.FlueType = "2" Then
                    tb.FlueType = "Room Sealed"
                ElseIf tb.FlueType = "3" Then
                    tb.FlueType = "Open or Room Sealed"
                ElseIf tb.FlueType = "4" Then
                    tb.FlueType = "Open Chimney"
                Else
                    tb.FlueType = DistributionLossSource_Unknown
                End If

                If tb.FanAssistance = "1" Then
                    tb.FanAssistance = "No"
                ElseIf tb.FanAssistance = "2" Then
                    tb.FanAssistance = "Yes"
                Else
                    tb.FanAssistance = DistributionLossSource_Unknown
                End If

                If tb.FuelFeed = "1" Then
                    tb.FuelFeed = "Manual Feed"
                ElseIf tb.FuelFeed = "2" Then
                    tb.FuelFeed = "Gravity Feed"
                ElseIf tb.FuelFeed = "3" Then
                    tb.FuelFeed = "Screw Feed"
                ElseIf tb.FuelFeed = "4" Then
                    ' Code 4 uses the shared "other" constant rather than a literal label.
                    tb.FuelFeed = TB_SOURCE_OTHER
                Else
                    tb.FuelFeed = DistributionLossSource_Unknown
                End If

                ' EfficiencyClass is kept as given and only filled in when empty.
                If Len(tb.EfficiencyClass) = 0 Then tb.EfficiencyClass = DistributionLossSource_Unknown
                If tb.EfficiencyCategory = "1" Then
                    tb.EfficiencyCategory = "HETAS Declaration"
                ElseIf tb.EfficiencyCategory = "2" Then
                    tb.EfficiencyCategory = "Certified Measurement to BS EN Stnadard"
                ElseIf tb.EfficiencyCategory = "3" Then
                    tb.EfficiencyCategory = "Estimated"
                Else
                    tb.EfficiencyCategory = DistributionLossSource_Unknown
                End If

                If tb.BurnerControl = "1" Then
                    tb.BurnerControl = "On/Off"
                ElseIf tb.BurnerControl = "2" Then
                    tb.BurnerControl = "Variable (Stepped or Modulating)"
                Else
                    tb.BurnerControl = DistributionLossSource_Unknown
                End If

                ' Calculate efficiency if none given
                If tb.Efficiency <= 0 Then
                    ' Efficiency is derived only when the full-load fuel input is positive;
                    ' otherwise it stays at zero or below and the record is skipped later.
                    ' Example: full-load outputs 10 and 2 over an input of 15 give 0.8.
                    ' Partial-load outputs 5 and 1 over an input of 8 give 0.75, so the average is
                    ' 0.775, which becomes 77.5.
                    If tb.FuelInputFull > 0.0 Then

                        dblEfficiency1 = (tb.HeatOutputWaterFull + tb.HeatOutputRoomFull) / tb.FuelInputFull

                        If tb.FuelInputPartial > 0.0 Then
                            dblEfficiency2 = (tb.HeatOutputWaterPartial + tb.HeatOutputRoomPartial) / tb.FuelInputPartial
                            tb.Efficiency = 0.5 * (dblEfficiency1 + dblEfficiency2)
                        Else
                            ' Without partial-load data, the full-load ratio is reduced by 2.5%;
                            ' for example, 0.8 becomes 0.78, stored as 78.0.
                            tb.Efficiency = 0.975 * dblEfficiency1
                        End If

                        ' Converts the fraction to a percentage with one decimal. Round uses
                        ' banker's rounding, so midpoint values go to the even digit.
                        tb.Efficiency = Round(tb.Efficiency * 100, 1)
                    End If
                End If

                ' Records still lacking a positive efficiency are dropped silently and produce no
                ' insert.
                If tb.Efficiency > 0 Then
                    ' Actual and illustrative records go to separate tables whose names differ
                    ' only by the "_I" suffix.
                    Dim strTable As String = IIf(fIllustrative, "991 RdSAP2009-Product_MH_SolidFuel_I", "991 RdSAP2009-Product_MH_SolidFuel")

                    ' The column list and the value list below must stay in exactly the same
                    ' order. ProductType is inserted at the same position in both, and only for
                    ' illustrative tables.
                    Dim columns As String = Nothing

                    columns += "BoilerCode, "
                    columns += "ManufacturerCode, "
                    If fIllustrative Then columns += "ProductType, "
                    columns += "DateUpdated, "
                    columns += "OriginalManufacturer, "
                    columns += "Brand, "
                    columns += "Model, "
                    columns += "Version, "
                    columns += "ID, "
                    columns += "FirstYearOfManufacture, "
                    columns += "LastYearOfManufacture, "
                    columns += "Fuel, "
                    columns += "MainType, "
                    columns += "FlueType, "
                    columns += "FanAssistance, "
                    columns += "FuelFeed, "
                    columns += "BoilerPowerBottomOfRange, "
                    columns += "BoilerPowerTopOfRange, "
                    columns += "EfficiencyClass, "
                    columns += "Efficiency, "
                    columns += "EfficiencyCategory, "
                    columns += "FuelInputFull, "
                    columns += "HeatOutputWaterFull, "
                    columns += "HeatOutputRoomFull, "
                    columns += "FuelInputPartial, "
                    columns += "HeatOutputWaterPartial, "
                    columns += "HeatOutputRoomPartial, "
                    columns += "PLETestMethod, "
                    columns += "BurnerControl, "
                    columns += "ElectricalPowerBoilerFiring, "
                    columns += "ElectricalPowerBoilerNotFiring, "
                    columns += "VentilationRate"

                    Dim values As String = Nothing

                    ' Integer codes are concatenated as they are, text goes through sqlText, the
                    ' date through sqlTime, and doubles through Str. Str always uses a period as
                    ' the decimal separator, whatever the locale.
                    values += tb.BoilerCode & ", "
                    values += tb.ManufacturerCode & ", "
                    If fIllustrative Then values += sqlText(tb.ProductType) & ", "
                    values += sqlTime(tb.DateUpdated) & ", "
                    values += sqlText(tb.OriginalManufacturer) & ", "
                    values += sqlText(tb.Brand) & ", "
                    values += sqlText(tb.Model) & ", "
                    values += sqlText(tb.Version) & ", "
                    values += sqlText(tb.ID) & ", "
                    values += sqlText(tb.FirstYearOfManufacture) & ", "
                    values += sqlText(tb.LastYearOfManufacture) & ", "
                    values += sqlText(tb.Fuel) & ", "
                    values += sqlText(tb.MainType) & ", "
                    values += sqlText(tb.FlueType) & ", "
                    values += sqlText(tb.FanAssistance) & ", "
                    values += sqlText(tb.FuelFeed) & ", "
                    values += Str(tb.BoilerPowerBottomOfRange) & ", "
                    values += Str(tb.BoilerPowerTopOfRange) & ", "
                    values += sqlText(tb.EfficiencyClass) & ", "
                    values += Str(tb.Efficiency) & ", "
                    values += sqlText(tb.EfficiencyCategory) & ", "
                    values += Str(tb.FuelInputFull) & ", "
                    values += Str(tb.HeatOutputWaterFull) & ", "
                    values += Str(tb.HeatOutputRoomFull) & ", "
                    values += Str(tb.FuelInputPartial) & ", "
                    values += Str(tb.HeatOutputWaterPartial) & ", "
                    values += Str(tb.HeatOutputRoomPartial) & ", "
                    values += sqlText(tb.PLETestMethod) & ", "
                    values += sqlText(tb.BurnerControl) & ", "
                    values += Str(tb.ElectricalPowerBoilerFiring) & ", "
                    values += Str(tb.ElectricalPowerBoilerNotFiring) & ", "
                    values &= Str(tb.VentilationRate)

                    ' Each append overwrites flgOK, so an append's result only matters until the
                    ' next call.
                    flgOK = sqlBatchAppend(strTable, columns, values)
                End If

            End If

            ' End of file also ends the loop when no "$" line or marker closes the table.
            If objReader.EndOfStream Then fEndOfTable = True

        Loop

        ' All queued inserts are executed in one call, and its result replaces any earlier append
        ' result.
        flgOK = sqlBatchExecute()
        ' True requires at least one data line to have been seen and a successful execute. A table
        ' whose lines were all skipped for lacking efficiency still returns True.
        Return fAppend And flgOK

    End Function

End Class
