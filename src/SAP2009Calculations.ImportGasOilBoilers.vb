' Reads one boiler table out of a product database text stream and turns each data row into an
' insert queued in a SQL batch, which is executed once at the end. The method walks the stream
' line by line as a small state machine: it skips lines until it finds the header for the chosen
' table variant, treats the first real line after that header as the start of the data, and stops
' at the next "$" line, at an end-of-table marker, or at the end of the stream. Each data line is
' split into BoilerRecord fields, and its numeric codes are mapped to display text. Rows with a
' positive efficiency are appended to the batch, so the calls run sqlBatchCreate, then the
' appends, then sqlBatchExecute. Option Compare Text makes every string comparison here
' case-insensitive, including the header match.
Option Compare Text
Option Explicit On

Imports System.IO

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "SAP 2009 product tables"

    ''' <summary>
    ''' Imports one boiler table from the product database text into the SQL batch. It reads from
    ''' the reader's current position until the table ends. fIllustrative selects the illustrative
    ''' table (header 105/209, with extra ProductType and ControlType fields) instead of the actual
    ''' one (104/208). Returns True only when at least one data line after the header was reached
    ''' and the batch execution succeeded.
    ''' </summary>
    Private Function ImportGasOilBoilerTable(ByVal objReader As StreamReader, ByVal fIllustrative As Boolean) As Boolean
        ' Holds the raw line read in each loop pass. ReadLine is only called after EndOfStream has
        ' been checked, so the value is never Nothing inside the loop.
        Dim strLine As String
        Dim strFirstChar As String
        Dim strType As String
        Dim strFormat As String
        Dim strText As String
        Dim strSQL As String
        Dim strItemList As String
        Dim fResult As Boolean
        ' One record is reused for every row. Each member this method touches is reassigned on
        ' every data line, so no value from the previous row carries over into the next insert.
        Dim b As BoilerRecord
        ' The three flags form the parsing state. fTypeMatch means the header has been seen,
        ' fFormatMatch means at least one data line has been reached, and fEOF stops the loop.
        Dim fTypeMatch As Boolean
        Dim fFormatMatch As Boolean
        Dim fEOF As Boolean
        Dim iOffset As Integer
        ' The batch must be started before any sqlBatchAppend call below. Rows only queue up here,
        ' and nothing is executed until sqlBatchExecute runs after the loop.
        sqlBatchCreate()
        ' The illustrative layout carries an extra field at position 3, so every later field index
        ' shifts by one. For example, DateUpdated is read from field 3 of an actual row but from
        ' field 4 of an illustrative row.
        iOffset = IIf(fIllustrative, 1, 0)
        fTypeMatch = False
        fFormatMatch = False
        ' If the stream is already at its end, the loop never runs. fFormatMatch stays False, so
        ' the function returns False whatever the empty batch execution reports.
        fEOF = objReader.EndOfStream
        While fEOF = False
            strLine = objReader.ReadLine()
            ' Left and Mid return shorter or empty strings rather than failing on short lines. A
            ' blank line therefore yields empty marker, type and format fields and simply matches
            ' no branch.
            strFirstChar = Left(strLine, 1)
            ' The header is recognised by position: characters 2 to 4 hold the table type and
            ' characters 6 to 8 hold the format. The character in position 5 is not checked.
            strType = Mid(strLine, 2, 3)
            strFormat = Mid(strLine, 6, 3)
            ' The Not fTypeMatch guard means only the first matching header counts. Because this
            ' test comes before the "$" test, the header line itself cannot end the table,
            ' whatever its first character is.
            If Not fTypeMatch And Not fIllustrative And strType = TypeGasOilBoiler And strFormat = FormatGasOilBoiler Then
                fTypeMatch = True
            ElseIf Not fTypeMatch And fIllustrative And strType = TypeGasOilBoilerI And strFormat = FormatGasOilBoilerI Then
                fTypeMatch = True
            ElseIf fTypeMatch And Not fFormatMatch And strFirstChar <> "$" And strFirstChar <> "#" And Len(strLine) > 0 Then
                fFormatMatch = True
            ElseIf fTypeMatch And fFormatMatch And strFirstChar = "$" Then
                fEOF = True
            ElseIf fTypeMatch And (Contains(strLine, LineEOT) = True Or Contains(strLine, LineEOTalt) = True) Then
                fEOF = True
            End If
            ' Lines before the header, the header itself, "#" lines, "$" lines and empty lines
            ' never reach the field parsing.
            If fTypeMatch = True _
                    And fFormatMatch = True _
                    And strFirstChar <> "$" _
                    And strFirstChar <> "#" And Len(strLine) > 0 Then
                ' Val returns 0 for empty or non-numeric text and reads a leading number only. For
                ' example, "12.5x" gives 12.5, so a missing numeric field becomes 0 rather than
                ' raising an error.
                b.BoilerCode = Val(GetProductDatabaseField(strLine, 1))
                b.ManufacturerCode = Val(GetProductDatabaseField(strLine, 2))
                ' IIf evaluates both of its arguments, so field 3 is read even for actual rows.
                ' For those rows the result is discarded and ProductType stays Nothing.
                b.ProductType = IIf(fIllustrative, GetProductDatabaseField(strLine, 3), Nothing)
                b.DateUpdated = GetProductDatabaseField(strLine, 3 + iOffset)
                b.OriginalManufacturer = GetProductDatabaseField(strLine, 4 + iOffset)
                b.Brand = GetProductDatabaseField(strLine, 5 + iOffset)
                b.Model = GetProductDatabaseField(strLine, 6 + iOffset)
                b.Version = GetProductDatabaseField(strLine, 7 + iOffset)
                b.ID = GetProductDatabaseField(strLine, 8 + iOffset)
                b.FirstYearOfManufacture = GetProductDatabaseField(strLine, 9 + iOffset)
                b.LastYearOfManufacture = GetProductDatabaseField(strLine, 10 + iOffset)
                b.Fuel = GetProductDatabaseField(strLine, 11 + iOffset)
                b.MountingPosition = GetProductDatabaseField(strLine, 12 + iOffset)
                b.ExposureRating = GetProductDatabaseField(strLine, 13 + iOffset)
                b.MainType = GetProductDatabaseField(strLine, 14 + iOffset)
                b.SubType = GetProductDatabaseField(strLine, 15 + iOffset)
                b.SubTypeTable = Val(GetProductDatabaseField(strLine, 16 + iOffset))
                b.SubTypeIndex = Val(GetProductDatabaseField(strLine, 17 + iOffset))
                b.Condensing = GetProductDatabaseField(strLine, 18 + iOffset)
                b.FlueType = GetProductDatabaseField(strLine, 19 + iOffset)
                b.FanAssistance = GetProductDatabaseField(strLine, 20 + iOffset)
                b.BoilerPowerBottomOfRange = Val(GetProductDatabaseField(strLine, 21 + iOffset))
                b.BoilerPowerTopOfRange = Val(GetProductDatabaseField(strLine, 22 + iOffset))
                b.EfficiencyClass = GetProductDatabaseField(strLine, 23 + iOffset)
                b.Efficiency = Val(GetProductDatabaseField(strLine, 24 + iOffset))
                b.EfficiencyWinter = Val(GetProductDatabaseField(strLine, 25 + iOffset))
                b.EfficiencySummer = Val(GetProductDatabaseField(strLine, 26 + iOffset))
                b.EfficiencyHotWater = Val(GetProductDatabaseField(strLine, 27 + iOffset))
                b.EfficiencySAP2005 = Val(GetProductDatabaseField(strLine, 28 + iOffset))
                b.EfficiencyCategory = GetProductDatabaseField(strLine, 29 + iOffset)
                b.TestGasForLPG = GetProductDatabaseField(strLine, 30 + iOffset)
                b.TestCorrectionForLPG = GetProductDatabaseField(strLine, 31 + iOffset)
                b.SAPequationUsed = GetProductDatabaseField(strLine, 32 + iOffset)
                b.Ignition = GetProductDatabaseField(strLine, 33 + iOffset)
                b.BurnerControl = GetProductDatabaseField(strLine, 34 + iOffset)
                b.ElectricalPowerBoilerFiring = Val(GetProductDatabaseField(strLine, 35 + iOffset))
                b.ElectricalPowerBoilerNotFiring = Val(GetProductDatabaseField(strLine, 36 + iOffset))
                b.StoreType = GetProductDatabaseField(strLine, 37 + iOffset)
                b.StoreLoss = GetProductDatabaseField(strLine, 38 + iOffset)
                b.SeparateStore = GetProductDatabaseField(strLine, 39 + iOffset)
                b.StoreVolume = Val(GetProductDatabaseField(strLine, 40 + iOffset))
                b.StoreSolarVolume = Val(GetProductDatabaseField(strLine, 41 + iOffset))
                b.StoreInsulationThickness = Val(GetProductDatabaseField(strLine, 42 + iOffset))
                b.StoreInsulationType = GetProductDatabaseField(strLine, 43 + iOffset)
                b.StoreTemperature = Val(GetProductDatabaseField(strLine, 44 + iOffset))
                b.StoreHeatLoss = Val(GetProductDatabaseField(strLine, 45 + iOffset))
                b.SeparateDHWTests = GetProductDatabaseField(strLine, 46 + iOffset)
                b.FuelEnergyHW_Test1 = Val(GetProductDatabaseField(strLine, 47 + iOffset))
                b.ElectricalEnergyHW_Test1 = Val(GetProductDatabaseField(strLine, 48 + iOffset))
                b.RejectedEnergyHW_Test1 = Val(GetProductDatabaseField(strLine, 49 + iOffset))
                b.StorageLossFactor_F1 = Val(GetProductDatabaseField(strLine, 50 + iOffset))
                b.FuelEnergyHW_Test2 = Val(GetProductDatabaseField(strLine, 51 + iOffset))
                b.ElectricalEnergyHW_Test2 = Val(GetProductDatabaseField(strLine, 52 + iOffset))
                b.RejectedEnergyHW_Test2 = Val(GetProductDatabaseField(strLine, 53 + iOffset))
                b.StorageLossFactor_F2 = Val(GetProductDatabaseField(strLine, 54 + iOffset))
                b.StorageLossFactor_F3 = Val(GetProductDatabaseField(strLine, 55 + iOffset))
                b.KeepHotFacility = GetProductDatabaseField(strLine, 56 + iOffset)
                b.KeepHotTimer = GetProductDatabaseField(strLine, 57 + iOffset)
                b.KeepHotElectric = Val(GetProductDatabaseField(strLine, 58 + iOffset))
                ' ControlType is filled only for illustrative rows. For actual rows it stays
                ' Nothing, and it is only written to SQL when fIllustrative is set.
                b.ControlType = IIf(fIllustrative, GetProductDatabaseField(strLine, 60), Nothing) ' not in actual

                'postprocess
                If b.ProductType = "0" Then b.ProductType = "Actual" Else b.ProductType = "Illustrative"
                ' DateValue raises an exception on empty or unparseable text. Since nothing here
                ' catches it, a bad date in any row ends the whole method before sqlBatchExecute
                ' runs, and none of the queued rows are executed.
                b.DateUpdated = DateValue(b.DateUpdated)

                ' Empty descriptive text is replaced by the unknown marker so the stored column is
                ' never blank. OriginalManufacturer and Brand are left as read.
                If Len(b.Model) = 0 Then b.Model = DistributionLossSource_Unknown
                If Len(b.Version) = 0 Then b.Version = DistributionLossSource_Unknown
                If Len(b.ID) = 0 Then b.ID = DistributionLossSource_Unknown
                If Len(b.FirstYearOfManufacture) = 0 Then b.FirstYearOfManufacture = DistributionLossSource_Unknown
                If Len(b.LastYearOfManufacture) = 0 Then b.LastYearOfManufacture = DistributionLossSource_Unknown
                ' Each coded field below is mapped from its digit to display text, and
                ' unrecognised or empty codes fall back to the unknown marker. For Fuel, codes 3
                ' and 4 both become "Oil".
                If b.Fuel = "1" Then
                    b.Fuel = "Gas"
                ElseIf b.Fuel = "2" Then
                    b.Fuel = "LPG"
                ElseIf b.Fuel = "3" Then
                    b.Fuel = "Oil"
                ElseIf b.Fuel = "4" Then
                    b.Fuel = "Oil"
                Else
                    b.Fuel = DistributionLossSource_Unknown
                End If

                If b.MountingPosition = "1" Then
                    b.MountingPosition = "Floor"
                ElseIf b.MountingPosition = "2" Then
                    b.MountingPosition = "Wall"
                ElseIf b.MountingPosition = "3" Then
                    b.MountingPosition = "Floor or Wall"
                ElseIf b.MountingPosition = "4" Then
                    b.MountingPosition = "Back Boiler"
                Else
                    b.MountingPosition = DistributionLossSource_Unknown
                End If

                If b.ExposureRating = "1" Then
                    b.ExposureRating = "Indoor"
                ElseIf b.ExposureRating = "2" Then
                    b.ExposureRating = "Outdoor"
                Else
                    b.ExposureRating = DistributionLossSource_Unknown
                End If

                If b.MainType = "1" Then
                    b.MainType = "Regular"
                ElseIf b.MainType = "2" Then
                    b.MainType = "Combi"
                ElseIf b.MainType = "3" Then
                    b.MainType = "CPSU"
                Else
                    b.MainType = DistributionLossSource_Unknown
                End If

                If b.Condensing = "1" Then
                    b.Condensing = "Non-Condensing"
                ElseIf b.Condensing = "2" Then
                    b.Condensing = "Condensing"
                Else
                    b.Condensing = DistributionLossSource_Unknown
                End If

                ' Unlike most mappings here, SubType has no unknown fallback: any value other than
                ' "1", including an empty one, becomes "None".
                If b.SubType = "1" Then
                    b.SubType = "Integral PFGHRD"
                Else
                    b.SubType = "None"
                End If

                If b.FlueType = "1" Then
                    b.FlueType = "Open"
                ElseIf b.FlueType = "2" Then
                    b.FlueType = "Room Sealed"
                ElseIf b.FlueType = "3" Then
                    b.FlueType = "Open or Room Sealed"
                Else
                    b.FlueType = DistributionLossSource_Unknown
                End If

                If b.FanAssistance = "1" Then
                    b.FanAssistance = "No"
                ElseIf b.FanAssistance = "2" Then
                    b.FanAssistance = "Yes"
                Else
                    b.FanAssistance = DistributionLossSource_Unknown
                End If

                ' Only an empty efficiency class is replaced; any non-empty class text is stored
                ' exactly as read.
                If Len(b.EfficiencyClass) = 0 Then b.EfficiencyClass = DistributionLossSource_Unknown

                ' Code 2 maps to the shared BOILER_SOURCE_LIST constant rather than to literal
                ' text, so the category stored for code 2 follows that constant.
                If b.EfficiencyCategory = "1" Then
                    b.EfficiencyCategory = "Manufacturers Data - SEDBUK 2009"
                ElseIf b.EfficiencyCategory = "2" Then
                    b.EfficiencyCategory = BOILER_SOURCE_LIST
                ElseIf b.EfficiencyCategory = "3" Then
                    b.EfficiencyCategory = "Estimated"
                Else
                    b.EfficiencyCategory = DistributionLossSource_Unknown
                End If

                ' In this field, code 0 maps to "LPG" and code 1 maps to "Gas".
                If b.TestGasForLPG = "0" Then
                    b.TestGasForLPG = "LPG"
                ElseIf b.TestGasForLPG = "1" Then
                    b.TestGasForLPG = "Gas"
                Else
                    b.TestGasForLPG = DistributionLossSource_Unknown
                End If

                ' Values other than 0 or 1, including empty ones, become s_NA rather than the
                ' unknown marker used by the neighbouring fields.
                If b.TestCorrectionForLPG = "0" Then
                    b.TestCorrectionForLPG = "No"
                ElseIf b.TestCorrectionForLPG = "1" Then
                    b.TestCorrectionForLPG = "Yes"
                Else
                    b.TestCorrectionForLPG = s_NA
                End If

                ' Only "0" is translated. An empty value becomes the unknown marker, and any other
                ' value is kept exactly as it appears in the source line.
                If b.SAPequationUsed = "0" Then
                    b.SAPequationUsed = "None"
                Else
                    If Len(b.SAPequationUsed) = 0 Then b.SAPequationUsed = DistributionLossSource_Unknown
                End If

                If b.Ignition = "1" Then
                    b.Ignition = "No"
                ElseIf b.Ignition = "2" Then
                    b.Ignition = "Yes"
                Else
                    b.Ignition = DistributionLossSource_Unknown
                End If

                If b.BurnerControl = "1" Then
                    b.BurnerControl = "On/Off"
                ElseIf b.BurnerControl = "2" Then
                    b.BurnerControl = "Variable (Stepped or Modulating)"
                Else
                    b.BurnerControl = DistributionLossSource_Unknown
                End If

                If b.StoreType = "1" Then
                    b.StoreType = "Storage Combination Boiler (Primary)"
                ElseIf b.StoreType = "2" Then
                    b.StoreType = "Storage Combination Boiler (Secondary)"
                ElseIf b.StoreType = "3" Then
                    b.StoreType = "CPSU"
                Else
                    b.StoreType = DistributionLossSource_Unknown
                End If

                If b.StoreLoss = "1" Then
                    b.StoreLoss = "Excluded"
                ElseIf b.StoreLoss = "2" Then
                    b.StoreLoss = "Included"
                Else
                    b.StoreLoss = DistributionLossSource_Unknown
                End If

                If b.SeparateStore = "0" Then
                    b.SeparateStore = "Internal"
                ElseIf b.SeparateStore = "1" Then
                    b.SeparateStore = "External"
                Else
                    b.SeparateStore = DistributionLossSource_Unknown
                End If

                If b.StoreInsulationType = "1" Then
                    b.StoreInsulationType = "Mineral Wool (Rock)"
                ElseIf b.StoreInsulationType = "2" Then
                    b.StoreInsulationType = "Polyurethane Foam"
                ElseIf b.StoreInsulationType = "3" Then
                    b.StoreInsulationType = "Mineral Wool (Glass)"
                ElseIf b.StoreInsulationType = "4" Then
                    b.StoreInsulationType = "Closest to Mineral Wool (Rock)"
                ElseIf b.StoreInsulationType = "5" Then
                    b.StoreInsulationType = "Closest to Polyurethane Foam"
                ElseIf b.StoreInsulationType = "6" Then
                    b.StoreInsulationType = "Closest to Mineral Wool (Glass)"
                Else
                    b.StoreInsulationType = DistributionLossSource_Unknown
                End If

                ' Values other than 1, 2 or 3, including an empty field, map to "None" rather than
                ' to the unknown marker.
                If b.SeparateDHWTests = "1" Then
                    b.SeparateDHWTests = "One test, using schedule 2"
                ElseIf b.SeparateDHWTests = "2" Then
                    b.SeparateDHWTests = "Two tests, using schedules 2 and 3"
                ElseIf b.SeparateDHWTests = "3" Then
                    b.SeparateDHWTests = "Two tests, using schedules 2 and 1"
                Else
                    b.SeparateDHWTests = "None"
                End If

                If b.KeepHotFacility = "0" Then
                    b.KeepHotFacility = "None"
                ElseIf b.KeepHotFacility = "1" Then
                    b.KeepHotFacility = "Gas/Oil Fuel"
                ElseIf b.KeepHotFacility = "2" Then
                    b.KeepHotFacility = "Electrical Power"
                ElseIf b.KeepHotFacility = "3" Then
                    b.KeepHotFacility = "Gas Fuel, Electrical Power"
                Else
                    b.KeepHotFacility = DistributionLossSource_Unknown
                End If

                If b.KeepHotTimer = "0" Then
                    b.KeepHotTimer = "No"
                ElseIf b.KeepHotTimer = "1" Then
                    b.KeepHotTimer = "Yes"
                Else
                    b.KeepHotTimer = DistributionLossSource_Unknown
                End If


                ' Rows whose efficiency parsed to zero or below are fully decoded but not stored.
                ' Because Val turns blank text into 0, a row with an empty efficiency field is
                ' dropped here.
                If b.Efficiency > 0 Then
                    ' The target table argument for sqlBatchAppend is chosen by variant, so actual
                    ' and illustrative rows are sent to different tables.
                    strText = IIf(fIllustrative, "991 RdSAP2009-Product_MH_GasOil_I", "991 RdSAP2009-Product_MH_GasOil")
                    ' Both lists are reset for each row. In VB, concatenating onto Nothing behaves
                    ' like concatenating onto an empty string, so the first += starts each list
                    ' cleanly.
                    strItemList = Nothing
                    strSQL = Nothing
                    ' Column names and values are built in lockstep, and each name is followed at
                    ' once by its value. Adding, removing or reordering a pair on one side without
                    ' the other would misalign every later column.
                    strItemList += "BoilerCode, "
                    strSQL += CStr(b.BoilerCode) + ", "
                    strItemList += "ManufacturerCode, "
                    strSQL += CStr(b.ManufacturerCode) + ", "
                    If fIllustrative Then
                        strItemList += "ProductType, "
                        strSQL += sqlText(b.ProductType) + ", "
                    End If
                    strItemList += "DateUpdated, "
                    ' Text fields go through sqlText and the date goes through sqlTime, while
                    ' numbers are written bare.
                    strSQL += sqlTime(b.DateUpdated) + ", "
                    strItemList += "OriginalManufacturer, "
                    strSQL += sqlText(b.OriginalManufacturer) + ", "
                    strItemList += "Brand, "
                    strSQL += sqlText(b.Brand) + ", "
                    strItemList += "Model, "
                    strSQL += sqlText(b.Model) + ", "
                    strItemList += "Version, "
                    strSQL += sqlText(b.Version) + ", "
                    strItemList += "ID, "
                    strSQL += sqlText(b.ID) + ", "
                    strItemList += "FirstYearOfManufacture, "
                    strSQL += sqlText(b.FirstYearOfManufacture) + ", "
                    strItemList += "LastYearOfManufacture, "
                    strSQL += sqlText(b.LastYearOfManufacture) + ", "
                    strItemList += "Fuel, "
                    strSQL += sqlText(b.Fuel) + ", "
                    strItemList += "MountingPosition, "
                    strSQL += sqlText(b.MountingPosition) + ", "
                    strItemList += "ExposureRating, "
                    strSQL += sqlText(b.ExposureRating) + ", "
                    strItemList += "MainType, "
                    strSQL += sqlText(b.MainType) + ", "
                    strItemList += "SubType, "
                    strSQL += sqlText(b.SubType) + ", "
                    strItemList += "SubTypeTable, "
                    strSQL += CStr(b.SubTypeTable) + ", "
                    strItemList += "SubTypeIndex, "
                    strSQL += CStr(b.SubTypeIndex) + ", "
                    strItemList += "Condensing, "
                    strSQL += sqlText(b.Condensing) + ", "
                    strItemList += "FlueType, "
                    strSQL += sqlText(b.FlueType) + ", "
                    strItemList += "FanAssistance, "
                    strSQL += sqlText(b.FanAssistance) + ", "
                    strItemList += "BoilerPowerBottomOfRange, "
                    ' Str always uses a period as the decimal separator and leaves a leading space
                    ' for non-negative numbers. For example, Str(87.5) gives " 87.5", which is
                    ' still a valid numeric literal in the value list.
                    strSQL += Str(b.BoilerPowerBottomOfRange) + ", "
                    strItemList += "BoilerPowerTopOfRange, "
                    strSQL += Str(b.BoilerPowerTopOfRange) + ", "
                    strItemList += "EfficiencyClass, "
                    strSQL += sqlText(b.EfficiencyClass) + ", "
                    strItemList += "Efficiency, "
                    strSQL += Str(b.Efficiency) + ", "
                    strItemList += "EfficiencyWinter, "
                    strSQL += Str(b.EfficiencyWinter) + ", "
                    strItemList += "EfficiencySummer, "
                    strSQL += Str(b.EfficiencySummer) + ", "
                    strItemList += "EfficiencyHotWater, "
                    strSQL += Str(b.EfficiencyHotWater) + ", "
                    strItemList += "EfficiencySAP2005, "
                    strSQL += Str(b.EfficiencySAP2005) + ", "
                    strItemList += "EfficiencyCategory, "
                    strSQL += sqlText(b.EfficiencyCategory) + ", "
                    strItemList += "TestGasForLPG, "
                    strSQL += sqlText(b.TestGasForLPG) + ", "
                    strItemList += "TestCorrectionForLPG, "
                    strSQL += sqlText(b.TestCorrectionForLPG) + ", "
                    strItemList += "SAPequationUsed, "
                    strSQL += sqlText(b.SAPequationUsed) + ", "
                    strItemList += "Ignition, "
                    strSQL += sqlText(b.Ignition) + ", "
                    strItemList += "BurnerControl, "
                    strSQL += sqlText(b.BurnerControl) + ", "
                    strItemList += "ElectricalPowerBoilerFiring, "
                    strSQL += Str(b.ElectricalPowerBoilerFiring) + ", "
                    strItemList += "ElectricalPowerBoilerNotFiring, "
                    strSQL += Str(b.ElectricalPowerBoilerNotFiring) + ", "
                    strItemList += "StoreType, "
                    strSQL += sqlText(b.StoreType) + ", "
                    strItemList += "StoreLoss, "
                    strSQL += sqlText(b.StoreLoss) + ", "
                    strItemList += "SeparateStore, "
                    strSQL += sqlText(b.SeparateStore) + ", "
                    strItemList += "StoreVolume, "
                    strSQL += Str(b.StoreVolume) + ", "
                    strItemList += "StoreSolarVolume, "
                    strSQL += Str(b.StoreSolarVolume) + ", "
                    strItemList += "StoreInsulationThickness, "
                    strSQL += CStr(b.StoreInsulationThickness) + ", "
                    strItemList += "StoreInsulationType, "
                    strSQL += sqlText(b.StoreInsulationType) + ", "
                    strItemList += "StoreTemperature, "
                    strSQL += CStr(b.StoreTemperature) + ", "
                    strItemList += "StoreHeatLoss, "
                    strSQL += CStr(b.StoreHeatLoss) + ", "
                    strItemList += "SeparateDHWTests, "
                    strSQL += sqlText(b.SeparateDHWTests) + ", "
                    strItemList += "FuelEnergyHW_Test1, "
                    strSQL += Str(b.FuelEnergyHW_Test1) + ", "
                    strItemList += "ElectricalEnergyHW_Test1, "
                    strSQL += Str(b.ElectricalEnergyHW_Test1) + ", "
                    strItemList += "RejectedEnergyHW_Test1, "
                    strSQL += Str(b.RejectedEnergyHW_Test1) + ", "
                    strItemList += "StorageLossFactor_F1, "
                    strSQL += Str(b.StorageLossFactor_F1) + ", "
                    strItemList += "FuelEnergyHW_Test2, "
                    strSQL += Str(b.FuelEnergyHW_Test2) + ", "
                    strItemList += "ElectricalEnergyHW_Test2, "
                    strSQL += Str(b.ElectricalEnergyHW_Test2) + ", "
                    strItemList += "RejectedEnergyHW_Test2, "
                    strSQL += Str(b.RejectedEnergyHW_Test2) + ", "
                    strItemList += "StorageLossFactor_F2, "
                    strSQL += Str(b.StorageLossFactor_F2) + ", "
                    strItemList += "StorageLossFactor_F3, "
                    strSQL += Str(b.StorageLossFactor_F3) + ", "
                    strItemList += "KeepHotFacility, "
                    strSQL += sqlText(b.KeepHotFacility) + ", "
                    strItemList += "KeepHotTimer, "
                    strSQL += sqlText(b.KeepHotTimer) + ", "
                    ' The last common column has no trailing comma. The illustrative ControlType
                    ' is therefore appended with a leading comma instead.
                    strItemList += "KeepHotElectric"
                    strSQL += Str(b.KeepHotElectric)
                    If fIllustrative Then
                        strItemList += ", ControlType"
                        strSQL += ", " + sqlText(b.ControlType)
                    End If
                    ' The row is only queued in the batch at this point; nothing reaches the
                    ' database until sqlBatchExecute after the loop.
                    fResult = sqlBatchAppend(strText, strItemList, strSQL)
                End If ' efficiency value > 0
            End If
            ' Reaching the end of the stream ends the loop even if no "$" line or end-of-table
            ' marker was found. Any rows already read stay queued and are still executed below.
            If objReader.EndOfStream Then
                fEOF = True
            End If
        End While
        ' The batch is executed even when no rows were appended. The result of this call replaces
        ' the per-row append results, so it alone feeds the return value alongside fFormatMatch.
        fResult = sqlBatchExecute()

        Return fFormatMatch And fResult
    End Function

#End Region

End Class
