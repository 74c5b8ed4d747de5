' Reads the heat pump section of a product data text file and turns each record line into one row
' for either the actual or the illustrative product table. A single pass over the reader finds the
' matching header, marks the first record line, and stops at a "$" line after the records, at a
' terminator line or at the end of the stream. Each record line is split by field position into a
' reused record, where the counts of air flow rates and plant size ratios decide how many
' four-field groups follow and so where each later field sits. Coded values are then replaced by
' descriptive text, and the record is written as a column list and a matching value list appended
' to a batch that runs once after the loop. Option Compare Text makes the = and <> string tests
' and the Select Case on fuel codes ignore letter case, including the header checks.
Option Compare Text

Imports System.Math
Imports System.IO

Imports NLog

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "RdSAP Record Import Methods"

    ''' <summary>
    ''' Parses one heat pump table from a product data file. Lines are skipped until a header with
    ''' the expected type and format for the chosen kind, actual or illustrative, appears. A file of
    ''' the other kind never starts a session, so nothing is appended and False is returned. Each
    ''' record line becomes one row appended to the batch opened below, and the batch is executed
    ''' once after the loop. The return value is True when at least one record line was reached and
    ''' the final execute succeeded. It does not reflect whether the appends succeeded.
    ''' </summary>
    Private Function ImportHeatPumpTable(ByVal objReader As System.IO.StreamReader, ByVal fIllustrative As Boolean) As Boolean
        '---------------------------------------------------------------------------------------------------------------------
        ' PURPOSE:
        '  Import heat pump product records from a text file tabular format to the RdSAP database
        '---------------------------------------------------------------------------------------------------------------------
        Dim strLine As String
        ' Holds only the first character of the line, the marker tested against "$" and "#"; Left
        ' gives an empty string for an empty line, so an empty line never matches either marker
        ' and is kept out by the Len tests instead.
        Dim strFieldName As String
        ' Filled field by field for each record line and reused for the next one. Every field that
        ' reaches the insert is assigned again on each pass, either from the line or to Nothing,
        ' so no value carries over from the previous record.
        Dim rec As HeatPumpRecord

        ' Chosen from fIllustrative for each record, though it cannot change during one call.
        Dim strTableName As String

        ' The column list and the value list are built side by side; the value at each position is
        ' stored in the column at the same position, so both must keep the same order and count.
        Dim strFieldText As String
        Dim strValueText As String

        ' 1 for illustrative files, whose extra ProductType column sits at position 3 and pushes
        ' every later field one place to the right; 0 for actual files.
        Dim intShift As Integer

        ' Holds the result of the latest batch call; each append result is replaced by the next
        ' one and finally by the execute result.
        Dim fOK As Boolean
        ' Set when the header line for the chosen kind is read; nothing is parsed before then.
        Dim fSessionStarted As Boolean
        ' Loop control, set at the end of the reader, at a "$" line once records have begun, or at
        ' a terminator line once the session has begun.
        Dim fEndOfStream As Boolean
        ' Set on the first record line and never cleared, so it also tells the caller whether any
        ' record line was reached.
        Dim fRecordStarted As Boolean

        ' Position of the next field to read in the variable part of the line; it moves on by four
        ' for each group that is read and stays put for each group that is skipped.
        Dim intRecordFieldIndex As Integer

        ' The batch is created before any line is read, so it exists even when the file holds no
        ' heat pump table, and the execute after the loop runs in that case too.
        sqlBatchCreate()

        ' IIf evaluates both of its value arguments; here they are constants, so nothing else is
        ' computed.
        intShift = IIf(fIllustrative, 1, 0)

        ' Both flags start False and nothing in the loop sets them back, so a second header line
        ' later in the file is not recognised as a header and cannot start a second session.
        fSessionStarted = False
        fRecordStarted = False
        ' Reading EndOfStream before the loop means an empty stream skips the loop entirely; the
        ' method then executes the empty batch and returns False because fRecordStarted stays
        ' False.
        fEndOfStream = objReader.EndOfStream

        ' Each pass reads one line, moves the state flags through at most one step of the ElseIf
        ' chain, then runs the separate parse test on the same line.
        Do While Not fEndOfStream
            strLine = objReader.ReadLine()
            strFieldName = Left(strLine, 1)
            ' Header test: characters 2 to 4 must equal the type code and characters 6 to 8 the
            ' format code for the kind chosen by fIllustrative, while character 5 is not checked.
            ' Because the branches form one ElseIf chain, at most one of them acts on a line, and
            ' these first two can act only before the session starts.
            If Not fSessionStarted _
               And Not fIllustrative _
               And (Mid(strLine, 2, 3) = TypeHeatPump) And (Mid(strLine, 6, 3) = FormatHeatPump) Then 'start of properly formatted HEATPUMP records
                ' The header line itself is never parsed, because the parse test below also needs
                ' fRecordStarted, which is still False on this pass.
                fSessionStarted = True
            ElseIf Not fSessionStarted _
               And fIllustrative _
               And (Mid(strLine, 2, 3) = TypeHeatPumpI) And (Mid(strLine, 6, 3) = FormatHeatPumpI) Then 'start of properly formatted illustrative HEATPUMP records
                ' Same as the actual header: only the state changes, and a file of the other kind
                ' keeps the session closed for the whole read.
                fSessionStarted = True
            ElseIf fSessionStarted _
               And (Not fRecordStarted) _
               And (strFieldName <> "$") _
               And (strFieldName <> "#") And (Len(strLine) > 0) Then 'first record line
                ' The first line after the header that does not start with "$" or "#" opens the
                ' records. It is parsed in this same pass, because the parse test below is a
                ' separate If. An empty line has no first character, and it is skipped rather
                ' than taken as a record line.
                fRecordStarted = True
            ElseIf fSessionStarted _
               And fRecordStarted _
               And (strFieldName = "$") Then 'to dump record after EOT symbols
                ' Once records have begun, the first line starting with "$" ends the loop; that
                ' line fails the parse test below, so it is never stored. Lines starting with "#"
                ' between records are skipped but do not end the table.
                fEndOfStream = True
            ElseIf fSessionStarted And (Contains(strLine, LineEOT) Or Contains(strLine, LineEOTalt)) Then  'end of HEATPUMP table records
                ' This branch is reached only when none of the earlier ones matched. Before the
                ' records start, a terminator line that does not begin with "$" or "#" is taken by
                ' the first-record branch instead. After the records start, a terminator line not
                ' beginning with "$" sets the flag here, and the parse test below still runs on it
                ' in this same pass, since the loop condition is checked only at the next Do
                ' While.
                fEndOfStream = True
            End If


            ' Lines before the header, the header itself, lines starting with "$" or "#" and empty
            ' lines all fail this test, so only record lines after the header are split into
            ' fields.
            If fSessionStarted _
               And fRecordStarted _
               And (strFieldName <> "$") _
               And (strFieldName <> "#") And (Len(strLine) > 0) Then 'OK to read items appropriate to this subtable
                ' Inside the With block each member assignment writes to rec, and the value list
                ' further down reads rec directly, so both see the same record.
                With rec
                    ' Val reads the leading number of the text and returns 0 for an empty or
                    ' non-numeric field, always taking a period as the decimal point; for example
                    ' "12abc" gives 12 and "abc" gives 0.
                    .BoilerCode = Val(GetProductDatabaseField(strLine, 1))
                    .ManufacturerCode = Val(GetProductDatabaseField(strLine, 2))
                    ' IIf evaluates both arguments, so field 3 is read for actual files too, but
                    ' the result is dropped and ProductType is Nothing there; this value is
                    ' written only for the illustrative table.
                    .ProductType = IIf(fIllustrative, GetProductDatabaseField(strLine, 3), Nothing)
                    ' From here on every position adds intShift: DateUpdated is field 3 in an
                    ' actual file and field 4 in an illustrative one, and Hours_A1 likewise moves
                    ' from 41 to 42.
                    .DateUpdated = GetProductDatabaseField(strLine, 3 + intShift) 'search key
                    .APMVersionNumber = GetProductDatabaseField(strLine, 4 + intShift)
                    ' Text fields are copied as they are; the coded ones among them are turned
                    ' into descriptions after all fields have been read.
                    .OriginalManufacturer = GetProductDatabaseField(strLine, 5 + intShift)
                    .Brand = GetProductDatabaseField(strLine, 6 + intShift)
                    .Model = GetProductDatabaseField(strLine, 7 + intShift)
                    .Version = GetProductDatabaseField(strLine, 8 + intShift)
                    .FirstYearOfManufacture = GetProductDatabaseField(strLine, 9 + intShift)
                    .LastYearOfManufacture = GetProductDatabaseField(strLine, 10 + intShift)
                    .DataQuality = GetProductDatabaseField(strLine, 11 + intShift)
                    .Fuel = GetProductDatabaseField(strLine, 12 + intShift)
                    .EmitterType = GetProductDatabaseField(strLine, 13 + intShift)
                    .FlueType = GetProductDatabaseField(strLine, 14 + intShift)
                    .HeatSource = GetProductDatabaseField(strLine, 15 + intShift)
                    .ServiceProvision = GetProductDatabaseField(strLine, 16 + intShift)
                    .HWVessel = GetProductDatabaseField(strLine, 17 + intShift)
                    ' Measured values go through Val, so an empty column in the file is stored as
                    ' 0 rather than left out.
                    .VesselVolume = Val(GetProductDatabaseField(strLine, 18 + intShift))
                    .VesselHeatLoss = Val(GetProductDatabaseField(strLine, 19 + intShift))
                    .VesselHeatExchangerArea = Val(GetProductDatabaseField(strLine, 20 + intShift))
                    .EfficiencyClass = GetProductDatabaseField(strLine, 21 + intShift)
                    .EfficiencyWaterHeating_2 = Val(GetProductDatabaseField(strLine, 22 + intShift))
                    .ElectricityUsed_2 = Val(GetProductDatabaseField(strLine, 23 + intShift))
                    .EfficiencyWaterHeating_3 = Val(GetProductDatabaseField(strLine, 24 + intShift))
                    .ElectricityUsed_3 = Val(GetProductDatabaseField(strLine, 25 + intShift))
                    .Reversible = GetProductDatabaseField(strLine, 26 + intShift)
                    .EER = Val(GetProductDatabaseField(strLine, 27 + intShift))
                    .MaximumOutput = Val(GetProductDatabaseField(strLine, 28 + intShift))
                    .HeatingDuration = GetProductDatabaseField(strLine, 29 + intShift)
                    .VentilationCode = Val(GetProductDatabaseField(strLine, 30 + intShift))
                    .CompensatorEffect = GetProductDatabaseField(strLine, 31 + intShift)
                    .SeparateCirculator = GetProductDatabaseField(strLine, 32 + intShift)
                    ' This count and TotalPlantSizeRatios below decide how many repeating groups
                    ' follow and where each one starts, so both must be read before the group
                    ' blocks.
                    .TotalAirFlowRates = Val(GetProductDatabaseField(strLine, 33 + intShift))

                    ' The three air flow rate values are always read from fixed positions,
                    ' whatever TotalAirFlowRates says.
                    .AirFlowRate_1 = Val(GetProductDatabaseField(strLine, 34 + intShift))
                    .AirFlowRate_2 = Val(GetProductDatabaseField(strLine, 35 + intShift))
                    .AirFlowRate_3 = Val(GetProductDatabaseField(strLine, 36 + intShift))
                    .TotalPlantSizeRatios = Val(GetProductDatabaseField(strLine, 37 + intShift))

                    ' First position after the fixed fields: 38 in an actual file and 39 in an
                    ' illustrative one.
                    intRecordFieldIndex = 38 + intShift

                    ' Each group is four consecutive fields, read in the order ratio, efficiency,
                    ' electricity and hours. A group is read only when the ratio count reaches its
                    ' letter, A for 1 up to G for 7, so a count of 0 reads no group and a count
                    ' above 7 still reads only seven.
                    If .TotalPlantSizeRatios >= 1 Then
                        .PlantSizeRatio_A1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                        .Efficiency_A1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                        .Electricity_A1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                        .Hours_A1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                        intRecordFieldIndex = intRecordFieldIndex + 4
                    Else
                        ' Setting Nothing gives each field the default value of its type, so an
                        ' absent group holds no value from the previous record.
                        .PlantSizeRatio_A1 = Nothing
                        .Efficiency_A1 = Nothing
                        .Electricity_A1 = Nothing
                        .Hours_A1 = Nothing
                    End If

                    ' Worked example for an actual file with two ratios and one air flow rate: A1
                    ' takes fields 38 to 41, B1 takes 42 to 45, the index ends at 46, and C1 to G1
                    ' and every later set are cleared.
                    If .TotalPlantSizeRatios >= 2 Then
                        .PlantSizeRatio_B1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                        .Efficiency_B1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                        .Electricity_B1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                        .Hours_B1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                        intRecordFieldIndex = intRecordFieldIndex + 4
                    Else
                        .PlantSizeRatio_B1 = Nothing
                        .Efficiency_B1 = Nothing
                        .Electricity_B1 = Nothing
                        .Hours_B1 = Nothing
                    End If
                    ' The C to F blocks follow the same rule; each one reads from the current
                    ' index only when the count reaches it, so read groups sit next to each other
                    ' with no gaps for skipped ones.
                    If .TotalPlantSizeRatios >= 3 Then
                        .PlantSizeRatio_C1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                        .Efficiency_C1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                        .Electricity_C1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                        .Hours_C1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                        intRecordFieldIndex = intRecordFieldIndex + 4
                    Else
                        .PlantSizeRatio_C1 = Nothing
                        .Efficiency_C1 = Nothing
                        .Electricity_C1 = Nothing
                        .Hours_C1 = Nothing
                    End If
                    If .TotalPlantSizeRatios >= 4 Then
                        .PlantSizeRatio_D1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                        .Efficiency_D1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                        .Electricity_D1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                        .Hours_D1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                        intRecordFieldIndex = intRecordFieldIndex + 4
                    Else
                        .PlantSizeRatio_D1 = Nothing
                        .Efficiency_D1 = Nothing
                        .Electricity_D1 = Nothing
                        .Hours_D1 = Nothing
                    End If
                    If .TotalPlantSizeRatios >= 5 Then
                        .PlantSizeRatio_E1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                        .Efficiency_E1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                        .Electricity_E1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                        .Hours_E1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                        intRecordFieldIndex = intRecordFieldIndex + 4
                    Else
                        .PlantSizeRatio_E1 = Nothing
                        .Efficiency_E1 = Nothing
                        .Electricity_E1 = Nothing
                        .Hours_E1 = Nothing
                    End If
                    If .TotalPlantSizeRatios >= 6 Then
                        .PlantSizeRatio_F1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                        .Efficiency_F1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                        .Electricity_F1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                        .Hours_F1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                        intRecordFieldIndex = intRecordFieldIndex + 4
                    Else
                        .PlantSizeRatio_F1 = Nothing
                        .Efficiency_F1 = Nothing
                        .Electricity_F1 = Nothing
                        .Hours_F1 = Nothing
                    End If

                    ' G is the seventh and last group in each air flow rate set.
                    If .TotalPlantSizeRatios >= 7 Then
                        .PlantSizeRatio_G1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                        .Efficiency_G1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                        .Electricity_G1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                        .Hours_G1 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                        intRecordFieldIndex = intRecordFieldIndex + 4
                    Else
                        .PlantSizeRatio_G1 = Nothing
                        .Efficiency_G1 = Nothing
                        .Electricity_G1 = Nothing
                        .Hours_G1 = Nothing
                    End If

                    ' The second set of groups is read only when there are at least two air flow
                    ' rates, with the same ratio count as the first set, and it starts where the
                    ' first set ended. Continuing the example with two air flow rates: A2 takes
                    ' fields 46 to 49, B2 takes 50 to 53, and the index ends at 54.
                    If .TotalAirFlowRates >= 2 Then
                        If .TotalPlantSizeRatios >= 1 Then
                            .PlantSizeRatio_A2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                            .Efficiency_A2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                            .Electricity_A2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                            .Hours_A2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                            intRecordFieldIndex = intRecordFieldIndex + 4
                        Else
                            .PlantSizeRatio_A2 = Nothing
                            .Efficiency_A2 = Nothing
                            .Electricity_A2 = Nothing
                            .Hours_A2 = Nothing
                        End If
                        ' Inside the second set the per-group rule is the same as in the first, so
                        ' the number of groups is the same for every air flow rate.
                        If .TotalPlantSizeRatios >= 2 Then
                            .PlantSizeRatio_B2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                            .Efficiency_B2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                            .Electricity_B2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                            .Hours_B2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                            intRecordFieldIndex = intRecordFieldIndex + 4
                        Else
                            .PlantSizeRatio_B2 = Nothing
                            .Efficiency_B2 = Nothing
                            .Electricity_B2 = Nothing
                            .Hours_B2 = Nothing
                        End If
                        If .TotalPlantSizeRatios >= 3 Then
                            .PlantSizeRatio_C2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                            .Efficiency_C2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                            .Electricity_C2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                            .Hours_C2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                            intRecordFieldIndex = intRecordFieldIndex + 4
                        Else
                            .PlantSizeRatio_C2 = Nothing
                            .Efficiency_C2 = Nothing
                            .Electricity_C2 = Nothing
                            .Hours_C2 = Nothing
                        End If
                        If .TotalPlantSizeRatios >= 4 Then
                            .PlantSizeRatio_D2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                            .Efficiency_D2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                            .Electricity_D2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                            .Hours_D2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                            intRecordFieldIndex = intRecordFieldIndex + 4
                        Else
                            .PlantSizeRatio_D2 = Nothing
                            .Efficiency_D2 = Nothing
                            .Electricity_D2 = Nothing
                            .Hours_D2 = Nothing
                        End If
                        If .TotalPlantSizeRatios >= 5 Then
                            .PlantSizeRatio_E2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                            .Efficiency_E2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                            .Electricity_E2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                            .Hours_E2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                            intRecordFieldIndex = intRecordFieldIndex + 4
                        Else
                            .PlantSizeRatio_E2 = Nothing
                            .Efficiency_E2 = Nothing
                            .Electricity_E2 = Nothing
                            .Hours_E2 = Nothing
                        End If
                        If .TotalPlantSizeRatios >= 6 Then
                            .PlantSizeRatio_F2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                            .Efficiency_F2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                            .Electricity_F2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                            .Hours_F2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                            intRecordFieldIndex = intRecordFieldIndex + 4
                        Else
                            .PlantSizeRatio_F2 = Nothing
                            .Efficiency_F2 = Nothing
                            .Electricity_F2 = Nothing
                            .Hours_F2 = Nothing
                        End If

                        If .TotalPlantSizeRatios >= 7 Then
                            .PlantSizeRatio_G2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                            .Efficiency_G2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                            .Electricity_G2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                            .Hours_G2 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                            intRecordFieldIndex = intRecordFieldIndex + 4
                        Else
                            .PlantSizeRatio_G2 = Nothing
                            .Efficiency_G2 = Nothing
                            .Electricity_G2 = Nothing
                            .Hours_G2 = Nothing
                        End If
                    Else
                        ' With fewer than two air flow rates, 0 and 1 included, the whole second
                        ' set is cleared and the index does not move.
                        .PlantSizeRatio_A2 = Nothing
                        .Efficiency_A2 = Nothing
                        .Electricity_A2 = Nothing
                        .Hours_A2 = Nothing
                        .PlantSizeRatio_B2 = Nothing
                        .Efficiency_B2 = Nothing
                        .Electricity_B2 = Nothing
                        .Hours_B2 = Nothing
                        .PlantSizeRatio_C2 = Nothing
                        .Efficiency_C2 = Nothing
                        .Electricity_C2 = Nothing
                        .Hours_C2 = Nothing
                        .PlantSizeRatio_D2 = Nothing
                        .Efficiency_D2 = Nothing
                        .Electricity_D2 = Nothing
                        .Hours_D2 = Nothing
                        .PlantSizeRatio_E2 = Nothing
                        .Efficiency_E2 = Nothing
                        .Electricity_E2 = Nothing
                        .Hours_E2 = Nothing
                        .PlantSizeRatio_F2 = Nothing
                        .Efficiency_F2 = Nothing
                        .Electricity_F2 = Nothing
                        .Hours_F2 = Nothing
                        .PlantSizeRatio_G2 = Nothing
                        .Efficiency_G2 = Nothing
                        .Electricity_G2 = Nothing
                        .Hours_G2 = Nothing
                    End If

                    ' The third set is read only when there are at least three air flow rates and
                    ' starts after the second set. Continuing the example with three rates: A3
                    ' takes fields 54 to 57, B3 takes 58 to 61, and the index ends at 62; in an
                    ' illustrative file every one of these positions is one higher.
                    If .TotalAirFlowRates >= 3 Then
                        If .TotalPlantSizeRatios >= 1 Then
                            .PlantSizeRatio_A3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                            .Efficiency_A3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                            .Electricity_A3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                            .Hours_A3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                            intRecordFieldIndex = intRecordFieldIndex + 4
                        Else
                            .PlantSizeRatio_A3 = Nothing
                            .Efficiency_A3 = Nothing
                            .Electricity_A3 = Nothing
                            .Hours_A3 = Nothing
                        End If
                        ' Same per-group rule as in the first two sets, reading on from where the
                        ' previous group stopped.
                        If .TotalPlantSizeRatios >= 2 Then
                            .PlantSizeRatio_B3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                            .Efficiency_B3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                            .Electricity_B3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                            .Hours_B3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                            intRecordFieldIndex = intRecordFieldIndex + 4
                        Else
                            .PlantSizeRatio_B3 = Nothing
                            .Efficiency_B3 = Nothing
                            .Electricity_B3 = Nothing
                            .Hours_B3 = Nothing
                        End If
                        If .TotalPlantSizeRatios >= 3 Then
                            .PlantSizeRatio_C3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                            .Efficiency_C3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                            .Electricity_C3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                            .Hours_C3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                            intRecordFieldIndex = intRecordFieldIndex + 4
                        Else
                            .PlantSizeRatio_C3 = Nothing
                            .Efficiency_C3 = Nothing
                            .Electricity_C3 = Nothing
                            .Hours_C3 = Nothing
                        End If
                        If .TotalPlantSizeRatios >= 4 Then
                            .PlantSizeRatio_D3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                            .Efficiency_D3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                            .Electricity_D3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                            .Hours_D3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                            intRecordFieldIndex = intRecordFieldIndex + 4
                        Else
                            .PlantSizeRatio_D3 = Nothing
                            .Efficiency_D3 = Nothing
                            .Electricity_D3 = Nothing
                            .Hours_D3 = Nothing
                        End If
                        If .TotalPlantSizeRatios >= 5 Then
                            .PlantSizeRatio_E3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                            .Efficiency_E3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                            .Electricity_E3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                            .Hours_E3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                            intRecordFieldIndex = intRecordFieldIndex + 4
                        Else
                            .PlantSizeRatio_E3 = Nothing
                            .Efficiency_E3 = Nothing
                            .Electricity_E3 = Nothing
                            .Hours_E3 = Nothing
                        End If
                        If .TotalPlantSizeRatios >= 6 Then
                            .PlantSizeRatio_F3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                            .Efficiency_F3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                            .Electricity_F3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                            .Hours_F3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                            intRecordFieldIndex = intRecordFieldIndex + 4
                        Else
                            .PlantSizeRatio_F3 = Nothing
                            .Efficiency_F3 = Nothing
                            .Electricity_F3 = Nothing
                            .Hours_F3 = Nothing
                        End If

                        If .TotalPlantSizeRatios >= 7 Then
                            .PlantSizeRatio_G3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex))
                            .Efficiency_G3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 1))
                            .Electricity_G3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 2))
                            .Hours_G3 = Val(GetProductDatabaseField(strLine, intRecordFieldIndex + 3))
                            intRecordFieldIndex = intRecordFieldIndex + 4
                        Else
                            .PlantSizeRatio_G3 = Nothing
                            .Efficiency_G3 = Nothing
                            .Electricity_G3 = Nothing
                            .Hours_G3 = Nothing
                        End If
                    Else
                        ' With fewer than three air flow rates the whole third set is cleared, so
                        ' the insert always gets values for all three sets.
                        .PlantSizeRatio_A3 = Nothing
                        .Efficiency_A3 = Nothing
                        .Electricity_A3 = Nothing
                        .Hours_A3 = Nothing
                        .PlantSizeRatio_B3 = Nothing
                        .Efficiency_B3 = Nothing
                        .Electricity_B3 = Nothing
                        .Hours_B3 = Nothing
                        .PlantSizeRatio_C3 = Nothing
                        .Efficiency_C3 = Nothing
                        .Electricity_C3 = Nothing
                        .Hours_C3 = Nothing
                        .PlantSizeRatio_D3 = Nothing
                        .Efficiency_D3 = Nothing
                        .Electricity_D3 = Nothing
                        .Hours_D3 = Nothing
                        .PlantSizeRatio_E3 = Nothing
                        .Efficiency_E3 = Nothing
                        .Electricity_E3 = Nothing
                        .Hours_E3 = Nothing
                        .PlantSizeRatio_F3 = Nothing
                        .Efficiency_F3 = Nothing
                        .Electricity_F3 = Nothing
                        .Hours_F3 = Nothing
                        .PlantSizeRatio_G3 = Nothing
                        .Efficiency_G3 = Nothing
                        .Electricity_G3 = Nothing
                        .Hours_G3 = Nothing
                    End If

                    'Results and conversion from coded descriptions -
                    If .ProductType = "0" Then .ProductType = "Actual" Else .ProductType = "Illustrative"
                    ' DateValue parses the text with the current culture's date rules and keeps
                    ' only the date part. Text it cannot read as a date throws, and nothing in
                    ' this method catches it, so the exception leaves the method before the batch
                    ' is executed.
                    .DateUpdated = DateValue(.DateUpdated)

                    ' Empty text fields are replaced with the shared unknown text, so the stored
                    ' row has no empty Model, Version or year columns; Len gives 0 for both an
                    ' empty string and Nothing.
                    If Len(.Model) = 0 Then .Model = DistributionLossSource_Unknown
                    If Len(.Version) = 0 Then .Version = DistributionLossSource_Unknown
                    If Len(.FirstYearOfManufacture) = 0 Then .FirstYearOfManufacture = DistributionLossSource_Unknown
                    If Len(.LastYearOfManufacture) = 0 Then .LastYearOfManufacture = DistributionLossSource_Unknown

                    ' Codes are matched as whole text, so "1" matches but "01" or " 1" does not.
                    ' This one-line If chain stops at its first match, and any other value, empty
                    ' included, becomes the unknown text.
                    If .DataQuality = "1" Then .DataQuality = "UKAS or equivalent" _
                    Else If .DataQuality = "2" Then .DataQuality = "MCS accredited on or after 1 November 2009" _
                    Else If .DataQuality = "3" Then .DataQuality = "MCS accredited before 1 November 2009" _
                    Else .DataQuality = DistributionLossSource_Unknown

                    ' Fuel codes follow the same whole-text rule; the codes are not contiguous,
                    ' and since each Case value is distinct their order does not change the
                    ' result.
                    Select Case .Fuel
                        Case "1"
                            .Fuel = "Gas"
                        Case "2"
                            .Fuel = "LPG"
                        Case "3"
                            .Fuel = "Bottled LPG"
                        Case "8"
                            .Fuel = "LNG"
                        Case "9"
                            .Fuel = "LPG (subject to Special Condition 18)"
                        Case "4"
                            .Fuel = "Oil"
                        Case "71"
                            .Fuel = "Biodiesel from any biomass source"
                        Case "72"
                            .Fuel = "Biodiesel from used cooking oil"
                        Case "73"
                            .Fuel = "Rapeseed oil"
                        Case "74"
                            .Fuel = "Mineral oil or liquid biofuel"
                        Case "75"
                            .Fuel = "B30K"
                        Case "76"
                            .Fuel = "Bioethanol from any biomass source"
                        Case "39"
                            .Fuel = "Electricity"
                        Case Else
                            .Fuel = DistributionLossSource_Unknown
                    End Select


                    ' EmitterType has to be decoded before VersionRDSAP is built below, because
                    ' that column uses the decoded text.
                    If .EmitterType = "1" Then .EmitterType = "Radiators" _
                     Else If .EmitterType = "2" Then .EmitterType = "Fan coil units" _
                     Else If .EmitterType = "3" Then .EmitterType = "Underfloor" _
                     Else If .EmitterType = "4" Then .EmitterType = "Warm air system" _
                     Else .EmitterType = DistributionLossSource_Unknown

                    ' Codes 1 to 4 each have a description; any other value becomes the unknown
                    ' text.
                    If .FlueType = "1" Then .FlueType = "Open" _
                     Else If .FlueType = "2" Then .FlueType = "Room sealed" _
                     Else If .FlueType = "3" Then .FlueType = "Open or room sealed" _
                     Else If .FlueType = "4" Then .FlueType = "None" _
                     Else .FlueType = DistributionLossSource_Unknown

                    ' Six heat source codes are decoded here, three of them exhaust air variants;
                    ' any other value becomes the unknown text.
                    If .HeatSource = "1" Then .HeatSource = "Ground" _
                     Else If .HeatSource = "2" Then .HeatSource = "Water" _
                     Else If .HeatSource = "3" Then .HeatSource = "Air" _
                     Else If .HeatSource = "4" Then .HeatSource = "Exhaust air MEV" _
                     Else If .HeatSource = "5" Then .HeatSource = "Exhaust air MVHR" _
                     Else If .HeatSource = "6" Then .HeatSource = "Exhaust air mixed" _
                     Else .HeatSource = DistributionLossSource_Unknown

                    ' Codes 1 to 4 each have a description; any other value becomes the unknown
                    ' text.
                    If .ServiceProvision = "1" Then .ServiceProvision = "Space and water heating all year" _
                     Else If .ServiceProvision = "2" Then .ServiceProvision = "Space and water heating during heating season only" _
                     Else If .ServiceProvision = "3" Then .ServiceProvision = "Space heating only" _
                     Else If .ServiceProvision = "4" Then .ServiceProvision = "Water heating only" _
                     Else .ServiceProvision = DistributionLossSource_Unknown

                    ' Codes 1 to 4 each have a description; any other value becomes the unknown
                    ' text.
                    If .HWVessel = "1" Then .HWVessel = "Integral" _
                     Else If .HWVessel = "2" Then .HWVessel = "Separate, specified" _
                     Else If .HWVessel = "3" Then .HWVessel = "Separate, unspecified" _
                     Else If .HWVessel = "4" Then .HWVessel = "None" _
                     Else .HWVessel = DistributionLossSource_Unknown

                    ' Here 1 means No and 2 means Yes, the opposite of CompensatorEffect below,
                    ' where 1 means Yes; keep each mapping as it stands when editing either one.
                    If .Reversible = "1" Then .Reversible = "No" _
                     Else If .Reversible = "2" Then .Reversible = "Yes" _
                     Else .Reversible = DistributionLossSource_Unknown

                    ' The efficiency class is kept as given; only an empty value is replaced.
                    If Len(.EfficiencyClass) = 0 Then .EfficiencyClass = DistributionLossSource_Unknown

                    If .CompensatorEffect = "1" Then .CompensatorEffect = "Yes" _
                     Else If .CompensatorEffect = "2" Then .CompensatorEffect = "No" _
                     Else .CompensatorEffect = DistributionLossSource_Unknown
                    ' Unlike the other decodes, "0" gives the unknown text, while any other
                    ' unlisted value, empty included, gives s_NA.
                    If .SeparateCirculator = "0" Then .SeparateCirculator = DistributionLossSource_Unknown _
                     Else If .SeparateCirculator = "1" Then .SeparateCirculator = "Within" _
                     Else If .SeparateCirculator = "2" Then .SeparateCirculator = "Separate" _
                     Else .SeparateCirculator = s_NA

                    ' Built after Version has its default and EmitterType is decoded, so it joins
                    ' two texts: Version "V2" with emitter code "1" gives "V2 - Radiators", and an
                    ' empty Version gives the unknown text followed by " - Radiators". Moving this
                    ' line above the decoding would store the raw code.
                    .VersionRDSAP = .Version & " - " & .EmitterType

                    ' The illustrative table name is used only when fIllustrative is set, and its
                    ' column list below is the one that includes ProductType.
                    strTableName = IIf(fIllustrative, "991 RdSAP2009-Product_MH_HeatPump_I", "991 RdSAP2009-Product_MH_HeatPump")
                    ' Starting from Nothing works because &= treats Nothing as an empty string.
                    strFieldText = Nothing
                    strFieldText &= "BoilerCode, "
                    strFieldText &= "ManufacturerCode, "
                    ' The ProductType column is added only for the illustrative table, matching
                    ' the value added under the same condition in the value list.
                    If fIllustrative Then
                        strFieldText &= "ProductType, "
                    End If
                    strFieldText &= "DateUpdated, "
                    strFieldText &= "APMVersionNumber, "
                    strFieldText &= "OriginalManufacturer, "
                    strFieldText &= "Brand, "
                    strFieldText &= "Model, "
                    strFieldText &= "Version, "
                    strFieldText &= "VersionRDSAP, "
                    strFieldText &= "FirstYearOfManufacture, "
                    strFieldText &= "LastYearOfManufacture, "
                    strFieldText &= "DataQuality, "
                    strFieldText &= "Fuel, "
                    strFieldText &= "EmitterType, "
                    strFieldText &= "FlueType, "
                    strFieldText &= "HeatSource, "
                    strFieldText &= "ServiceProvision, "
                    strFieldText &= "HWVessel, "
                    strFieldText &= "VesselVolume, "
                    strFieldText &= "VesselHeatLoss, "
                    strFieldText &= "VesselHeatExchangerArea, "
                    strFieldText &= "EfficiencyClass, "
                    strFieldText &= "EfficiencyWaterHeating_2, "
                    strFieldText &= "ElectricityUsed_2, "
                    strFieldText &= "EfficiencyWaterHeating_3, "
                    strFieldText &= "ElectricityUsed_3, "
                    strFieldText &= "Reversible, "
                    strFieldText &= "EER, "
                    strFieldText &= "MaximumOutput, "
                    strFieldText &= "HeatingDuration, "
                    strFieldText &= "VentilationCode, "
                    strFieldText &= "CompensatorEffect, "
                    strFieldText &= "SeparateCirculator, "

                    ' After the fixed columns come the two counts and the three air flow rate
                    ' values, in the same order as they were read from the line.
                    strFieldText &= "TotalAirFlowRates, "
                    strFieldText &= "AirFlowRate_1, "
                    strFieldText &= "AirFlowRate_2, "
                    strFieldText &= "AirFlowRate_3, "
                    strFieldText &= "TotalPlantSizeRatios, "

                    ' All 84 group columns (three air flow rate sets of seven groups of four
                    ' fields) are always listed, whatever the counts say; groups that were not
                    ' read carry the default values set when they were cleared.
                    strFieldText &= "PlantSizeRatio_A1, "
                    strFieldText &= "Efficiency_A1, "
                    strFieldText &= "Electricity_A1, "
                    strFieldText &= "Hours_A1, "

                    strFieldText &= "PlantSizeRatio_B1, "
                    strFieldText &= "Efficiency_B1, "
                    strFieldText &= "Electricity_B1, "
                    strFieldText &= "Hours_B1, "

                    strFieldText &= "PlantSizeRatio_C1, "
                    strFieldText &= "Efficiency_C1, "
                    strFieldText &= "Electricity_C1, "
                    strFieldText &= "Hours_C1, "

                    strFieldText &= "PlantSizeRatio_D1, "
                    strFieldText &= "Efficiency_D1, "
                    strFieldText &= "Electricity_D1, "
                    strFieldText &= "Hours_D1, "

                    strFieldText &= "PlantSizeRatio_E1, "
                    strFieldText &= "Efficiency_E1, "
                    strFieldText &= "Electricity_E1, "
                    strFieldText &= "Hours_E1, "

                    strFieldText &= "PlantSizeRatio_F1, "
                    strFieldText &= "Efficiency_F1, "
                    strFieldText &= "Electricity_F1, "
                    strFieldText &= "Hours_F1, "

                    strFieldText &= "PlantSizeRatio_G1, "
                    strFieldText &= "Efficiency_G1, "
                    strFieldText &= "Electricity_G1, "
                    strFieldText &= "Hours_G1, "

                    strFieldText &= "PlantSizeRatio_A2, "
                    strFieldText &= "Efficiency_A2, "
                    strFieldText &= "Electricity_A2, "
                    strFieldText &= "Hours_A2, "

                    strFieldText &= "PlantSizeRatio_B2, "
                    strFieldText &= "Efficiency_B2, "
                    strFieldText &= "Electricity_B2, "
                    strFieldText &= "Hours_B2, "

                    strFieldText &= "PlantSizeRatio_C2, "
                    strFieldText &= "Efficiency_C2, "
                    strFieldText &= "Electricity_C2, "
                    strFieldText &= "Hours_C2, "

                    strFieldText &= "PlantSizeRatio_D2, "
                    strFieldText &= "Efficiency_D2, "
                    strFieldText &= "Electricity_D2, "
                    strFieldText &= "Hours_D2, "

                    strFieldText &= "PlantSizeRatio_E2, "
                    strFieldText &= "Efficiency_E2, "
                    strFieldText &= "Electricity_E2, "
                    strFieldText &= "Hours_E2, "

                    strFieldText &= "PlantSizeRatio_F2, "
                    strFieldText &= "Efficiency_F2, "
                    strFieldText &= "Electricity_F2, "
                    strFieldText &= "Hours_F2, "

                    strFieldText &= "PlantSizeRatio_G2, "
                    strFieldText &= "Efficiency_G2, "
                    strFieldText &= "Electricity_G2, "
                    strFieldText &= "Hours_G2, "

                    strFieldText &= "PlantSizeRatio_A3, "
                    strFieldText &= "Efficiency_A3, "
                    strFieldText &= "Electricity_A3, "
                    strFieldText &= "Hours_A3, "

                    strFieldText &= "PlantSizeRatio_B3, "
                    strFieldText &= "Efficiency_B3, "
                    strFieldText &= "Electricity_B3, "
                    strFieldText &= "Hours_B3, "

                    strFieldText &= "PlantSizeRatio_C3, "
                    strFieldText &= "Efficiency_C3, "
                    strFieldText &= "Electricity_C3, "
                    strFieldText &= "Hours_C3, "

                    strFieldText &= "PlantSizeRatio_D3, "
                    strFieldText &= "Efficiency_D3, "
                    strFieldText &= "Electricity_D3, "
                    strFieldText &= "Hours_D3, "

                    strFieldText &= "PlantSizeRatio_E3, "
                    strFieldText &= "Efficiency_E3, "
                    strFieldText &= "Electricity_E3, "
                    strFieldText &= "Hours_E3, "

                    strFieldText &= "PlantSizeRatio_F3, "
                    strFieldText &= "Efficiency_F3, "
                    strFieldText &= "Electricity_F3, "
                    strFieldText &= "Hours_F3, "

                    strFieldText &= "PlantSizeRatio_G3, "
                    strFieldText &= "Efficiency_G3, "
                    strFieldText &= "Electricity_G3, "
                    ' The last column has no trailing separator, and the last value in the value
                    ' list below matches it.
                    strFieldText &= "Hours_G3"

                    ' Text fields go through sqlText and the date goes through sqlTime, while
                    ' whole numbers are concatenated as they are. Fractional fields go through Str,
                    ' which always writes a period as the decimal point, whatever the current
                    ' culture.
                    strValueText = Nothing
                    ' The value list mirrors the column order exactly; a column added above needs
                    ' its value at the same position here, including the conditional ProductType.
                    strValueText &= rec.BoilerCode & ", "
                    strValueText &= rec.ManufacturerCode & ", "
                    If fIllustrative Then
                        strValueText &= sqlText(rec.ProductType) & ", "
                    End If
                    ' The date produced by DateValue is written here in place of the original text
                    ' of the field.
                    strValueText &= sqlTime(rec.DateUpdated) & ", "
                    strValueText &= sqlText(rec.APMVersionNumber) & ", "
                    strValueText &= sqlText(rec.OriginalManufacturer) & ", "
                    strValueText &= sqlText(rec.Brand) & ", "
                    strValueText &= sqlText(rec.Model) & ", "
                    strValueText &= sqlText(rec.Version) & ", "
                    strValueText &= sqlText(rec.VersionRDSAP) & ", "
                    strValueText &= sqlText(rec.FirstYearOfManufacture) & ", "
                    strValueText &= sqlText(rec.LastYearOfManufacture) & ", "
                    strValueText &= sqlText(rec.DataQuality) & ", "
                    strValueText &= sqlText(rec.Fuel) & ", "
                    strValueText &= sqlText(rec.EmitterType) & ", "
                    strValueText &= sqlText(rec.FlueType) & ", "
                    strValueText &= sqlText(rec.HeatSource) & ", "
                    strValueText &= sqlText(rec.ServiceProvision) & ", "
                    strValueText &= sqlText(rec.HWVessel) & ", "
                    ' Str puts a leading space before a non-negative number, so 2.5 becomes " 2.5"
                    ' and -2.5 becomes "-2.5"; the space falls between the separator and the
                    ' number.
                    strValueText &= Str(rec.VesselVolume) & ", "
                    strValueText &= Str(rec.VesselHeatLoss) & ", "
                    strValueText &= Str(rec.VesselHeatExchangerArea) & ", "
                    strValueText &= sqlText(rec.EfficiencyClass) & ", "
                    strValueText &= Str(rec.EfficiencyWaterHeating_2) & ", "
                    strValueText &= Str(rec.ElectricityUsed_2) & ", "
                    strValueText &= Str(rec.EfficiencyWaterHeating_3) & ", "
                    strValueText &= Str(rec.ElectricityUsed_3) & ", "
                    strValueText &= sqlText(rec.Reversible) & ", "
                    strValueText &= Str(rec.EER) & ", "
                    strValueText &= Str(rec.MaximumOutput) & ", "
                    strValueText &= sqlText(rec.HeatingDuration) & ", "
                    ' VentilationCode is concatenated directly, like the two counts and the hours
                    ' fields.
                    strValueText &= rec.VentilationCode & ", "
                    strValueText &= sqlText(rec.CompensatorEffect) & ", "
                    strValueText &= sqlText(rec.SeparateCirculator) & ", "

                    ' The two counts are written as read, even when they exceed the number of
                    ' groups that could be stored.
                    strValueText &= rec.TotalAirFlowRates & ", "
                    strValueText &= Str(rec.AirFlowRate_1) & ", "
                    strValueText &= Str(rec.AirFlowRate_2) & ", "
                    strValueText &= Str(rec.AirFlowRate_3) & ", "
                    strValueText &= rec.TotalPlantSizeRatios & ", "

                    ' For a group that was not read, these fields hold the default value of their
                    ' type from the Nothing assignment, and that default is what gets written.
                    strValueText &= Str(rec.PlantSizeRatio_A1) & ", "
                    strValueText &= Str(rec.Efficiency_A1) & ", "
                    strValueText &= Str(rec.Electricity_A1) & ", "
                    ' Hours fields are concatenated directly, unlike the other three fields of
                    ' each group, which go through Str.
                    strValueText &= rec.Hours_A1 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_B1) & ", "
                    strValueText &= Str(rec.Efficiency_B1) & ", "
                    strValueText &= Str(rec.Electricity_B1) & ", "
                    strValueText &= rec.Hours_B1 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_C1) & ", "
                    strValueText &= Str(rec.Efficiency_C1) & ", "
                    strValueText &= Str(rec.Electricity_C1) & ", "
                    strValueText &= rec.Hours_C1 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_D1) & ", "
                    strValueText &= Str(rec.Efficiency_D1) & ", "
                    strValueText &= Str(rec.Electricity_D1) & ", "
                    strValueText &= rec.Hours_D1 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_E1) & ", "
                    strValueText &= Str(rec.Efficiency_E1) & ", "
                    strValueText &= Str(rec.Electricity_E1) & ", "
                    strValueText &= rec.Hours_E1 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_F1) & ", "
                    strValueText &= Str(rec.Efficiency_F1) & ", "
                    strValueText &= Str(rec.Electricity_F1) & ", "
                    strValueText &= rec.Hours_F1 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_G1) & ", "
                    strValueText &= Str(rec.Efficiency_G1) & ", "
                    strValueText &= Str(rec.Electricity_G1) & ", "
                    strValueText &= rec.Hours_G1 & ", "

                    ' The second and third sets are written in the same four-field order as the
                    ' first, one group after another from A to G.
                    strValueText &= Str(rec.PlantSizeRatio_A2) & ", "
                    strValueText &= Str(rec.Efficiency_A2) & ", "
                    strValueText &= Str(rec.Electricity_A2) & ", "
                    strValueText &= rec.Hours_A2 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_B2) & ", "
                    strValueText &= Str(rec.Efficiency_B2) & ", "
                    strValueText &= Str(rec.Electricity_B2) & ", "
                    strValueText &= rec.Hours_B2 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_C2) & ", "
                    strValueText &= Str(rec.Efficiency_C2) & ", "
                    strValueText &= Str(rec.Electricity_C2) & ", "
                    strValueText &= rec.Hours_C2 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_D2) & ", "
                    strValueText &= Str(rec.Efficiency_D2) & ", "
                    strValueText &= Str(rec.Electricity_D2) & ", "
                    strValueText &= rec.Hours_D2 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_E2) & ", "
                    strValueText &= Str(rec.Efficiency_E2) & ", "
                    strValueText &= Str(rec.Electricity_E2) & ", "
                    strValueText &= rec.Hours_E2 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_F2) & ", "
                    strValueText &= Str(rec.Efficiency_F2) & ", "
                    strValueText &= Str(rec.Electricity_F2) & ", "
                    strValueText &= rec.Hours_F2 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_G2) & ", "
                    strValueText &= Str(rec.Efficiency_G2) & ", "
                    strValueText &= Str(rec.Electricity_G2) & ", "
                    strValueText &= rec.Hours_G2 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_A3) & ", "
                    strValueText &= Str(rec.Efficiency_A3) & ", "
                    strValueText &= Str(rec.Electricity_A3) & ", "
                    strValueText &= rec.Hours_A3 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_B3) & ", "
                    strValueText &= Str(rec.Efficiency_B3) & ", "
                    strValueText &= Str(rec.Electricity_B3) & ", "
                    strValueText &= rec.Hours_B3 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_C3) & ", "
                    strValueText &= Str(rec.Efficiency_C3) & ", "
                    strValueText &= Str(rec.Electricity_C3) & ", "
                    strValueText &= rec.Hours_C3 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_D3) & ", "
                    strValueText &= Str(rec.Efficiency_D3) & ", "
                    strValueText &= Str(rec.Electricity_D3) & ", "
                    strValueText &= rec.Hours_D3 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_E3) & ", "
                    strValueText &= Str(rec.Efficiency_E3) & ", "
                    strValueText &= Str(rec.Electricity_E3) & ", "
                    strValueText &= rec.Hours_E3 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_F3) & ", "
                    strValueText &= Str(rec.Efficiency_F3) & ", "
                    strValueText &= Str(rec.Electricity_F3) & ", "
                    strValueText &= rec.Hours_F3 & ", "

                    strValueText &= Str(rec.PlantSizeRatio_G3) & ", "
                    strValueText &= Str(rec.Efficiency_G3) & ", "
                    strValueText &= Str(rec.Electricity_G3) & ", "
                    ' The final value has no trailing separator, to match the last column.
                    strValueText &= rec.Hours_G3


                    ' Each record line is appended on its own, and the loop carries on to the next
                    ' line whatever this call returns.
                    fOK = sqlBatchAppend(strTableName, strFieldText, strValueText)

                End With
            End If

            ' Checked after each line has been handled, so the loop also ends after the last line
            ' of a file with no terminator; without this test ReadLine would be called again past
            ' the end.
            If objReader.EndOfStream Then
                fEndOfStream = True
            End If
        Loop
        ' Runs even when no header matched or no record line was found, on whatever the batch
        ' holds at that point.
        fOK = sqlBatchExecute()
        ' For example, a header followed by two record lines returns True when the execute
        ' succeeds, while a header with no record lines after it returns False whatever the
        ' execute returns.
        Return fRecordStarted And fOK

    End Function


#End Region

End Class
