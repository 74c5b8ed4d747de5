' Reads a cogeneration boiler table from a product database text stream and queues one SQL insert
' per data row, then runs the batch. ImportCogenBoilerTable scans lines until a header with the
' matching type and format codes appears. It treats the next non-marker line as the start of data,
' and stops at a '$' line, an end-of-table marker or the end of the stream. Each row is split into
' positional fields, its coded values are turned into display text, and it is appended to a batch
' that sqlBatchCreate opens and sqlBatchExecute runs once. Option Compare Text makes every string
' comparison here case-insensitive.
Option Compare Text

Imports System.IO

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region " Constants "


#End Region

#Region "Products - Cogen"

    ''' <summary>
    ''' Fields are read by position through GetProductDatabaseField, so fIllustrative decides both
    ''' which header line is accepted and where each column sits in a row.
    ''' </summary>
    Private Function ImportCogenBoilerTable(ByVal objReader As StreamReader, ByVal fIllustrative As Boolean) As Boolean

        Dim fOK As Boolean
        Dim sDType As String
        ' One record is reused for every data row; every field is assigned from the current line
        ' before use, so no value carries over from the previous row.
        Dim rPB As SAP2009Calculations.CogenRecord
        ' fBoilerTable means the header has been seen and fValid means data rows have started.
        ' Setting fEOT only stops the loop after the current line has been handled.
        Dim fBoilerTable As Boolean
        Dim fValid As Boolean
        Dim fEOT As Boolean
        Dim sLine As String
        Dim sType As String
        Dim sFormat As String
        Dim sTable As String
        Dim sHdr As String
        Dim sData As String
        Dim intShift As Integer

        sqlBatchCreate()

        ' Illustrative rows carry an extra ProductType column at position 3, so every later field
        ' moves right by one. For example, DateUpdated is field 3 for actual products and field 4
        ' for illustrative ones, and Electricity_G is field 46 or 47.
        intShift = CInt(IIf(fIllustrative = True, 1, 0))

        fBoilerTable = False
        fValid = False
        ' An empty stream skips the loop entirely. The batch still executes, and the function
        ' returns False because fValid never becomes True.
        fEOT = objReader.EndOfStream

        Do Until fEOT = True
            sLine = objReader.ReadLine

            ' Character 1 is the record marker tested for '$' and '#', characters 2 to 4 hold the
            ' table type and 6 to 8 the format. Mid returns an empty string when the line is
            ' shorter, so short lines never match a header.
            sDType = Left(sLine, 1)
            sType = Mid(sLine, 2, 3)
            sFormat = Mid(sLine, 6, 3)


            ' Only the header branch for the current fIllustrative value can fire, and once
            ' fBoilerTable is True any later header line is ignored.
            If fBoilerTable = False And fIllustrative = False And sType = TypeCogen And sFormat = FormatCogen Then
                fBoilerTable = True
            ElseIf fBoilerTable = False And fIllustrative = True And sType = TypeCogenI And sFormat = FormatCogenI Then
                fBoilerTable = True
            ElseIf fBoilerTable = True And fValid = False And sDType <> "$" And sDType <> "#" And Len(sLine) > 0 Then
                fValid = True
            ElseIf fBoilerTable = True And fValid = True And sDType = "$" Then
                fEOT = True
            ElseIf fBoilerTable = True And (Contains(sLine, LineEOT) = True Or Contains(sLine, LineEOTalt) = True) Then
                fEOT = True
            End If
            ' Data rows are exactly the lines that could set fValid: non-blank and not starting
            ' with '$' or '#'.
            If fBoilerTable = True And fValid = True And sDType <> "$" And sDType <> "#" And Len(sLine) > 0 Then
                ' Val reads the leading number and returns 0 for blank or non-numeric text, so a
                ' missing numeric field is stored as 0 rather than failing. For example,
                ' Val("12.5") is 12.5 and Val("") is 0.
                rPB.BoilerCode = Val(GetProductDatabaseField(sLine, 1))
                rPB.ManufacturerCode = Val(GetProductDatabaseField(sLine, 2))
                ' For actual products this stays Nothing. It is written to the table only in the
                ' illustrative case, where field 3 holds the code mapped below.
                rPB.ProductType = CStr(IIf(fIllustrative = True, GetProductDatabaseField(sLine, 3), Nothing))

                rPB.DateUpdated = GetProductDatabaseField(sLine, intShift + 3)
                rPB.APMVersionNumber = Val(GetProductDatabaseField(sLine, intShift + 4))
                rPB.OriginalManufacturer = GetProductDatabaseField(sLine, intShift + 5)
                rPB.Brand = GetProductDatabaseField(sLine, intShift + 6)
                rPB.Model = GetProductDatabaseField(sLine, intShift + 7)
                rPB.Version = GetProductDatabaseField(sLine, intShift + 8)
                rPB.FirstYearOfManufacture = GetProductDatabaseField(sLine, intShift + 9)
                rPB.LastYearOfManufacture = GetProductDatabaseField(sLine, intShift + 10)
                rPB.Fuel = GetProductDatabaseField(sLine, intShift + 11)     ' 1 = GA
                rPB.Condensing = GetProductDatabaseField(sLine, intShift + 12)
                rPB.FlueType = GetProductDatabaseField(sLine, intShift + 13)
                rPB.ServiceProvision = GetProductDatabaseField(sLine, intShift + 14)
                rPB.HWVessel = GetProductDatabaseField(sLine, intShift + 15)
                rPB.EfficiencyClass = GetProductDatabaseField(sLine, intShift + 16)
                rPB.EfficiencyWaterHeating_2 = Val(GetProductDatabaseField(sLine, intShift + 17))
                rPB.ElectricityUsed_2 = Val(GetProductDatabaseField(sLine, intShift + 18))
                rPB.EfficiencyWaterHeating_3 = Val(GetProductDatabaseField(sLine, intShift + 19))
                rPB.ElectricityUsed_3 = Val(GetProductDatabaseField(sLine, intShift + 20))

                rPB.CogenPowerBottomOfRange = Val(GetProductDatabaseField(sLine, intShift + 21))
                rPB.CogenPowerTopOfRange = Val(GetProductDatabaseField(sLine, intShift + 22))
                rPB.HeatingDuration = GetProductDatabaseField(sLine, intShift + 23)
                rPB.SeparateCirculator = GetProductDatabaseField(sLine, intShift + 24)
                ' CInt rounds the Val result to the nearest integer, with halves going to the even
                ' number, so "2.5" becomes 2.
                rPB.TotalPlantSizeRatios = CInt(Val(GetProductDatabaseField(sLine, intShift + 25)))
                rPB.PlantSizeRatio_A = Val(GetProductDatabaseField(sLine, intShift + 26))
                rPB.Efficiency_A = Val(GetProductDatabaseField(sLine, intShift + 27))
                rPB.Electricity_A = Val(GetProductDatabaseField(sLine, intShift + 28))
                rPB.PlantSizeRatio_B = Val(GetProductDatabaseField(sLine, intShift + 29))
                rPB.Efficiency_B = Val(GetProductDatabaseField(sLine, intShift + 30))
                rPB.Electricity_B = Val(GetProductDatabaseField(sLine, intShift + 31))
                rPB.PlantSizeRatio_C = Val(GetProductDatabaseField(sLine, intShift + 32))
                rPB.Efficiency_C = Val(GetProductDatabaseField(sLine, intShift + 33))
                rPB.Electricity_C = Val(GetProductDatabaseField(sLine, intShift + 34))
                rPB.PlantSizeRatio_D = Val(GetProductDatabaseField(sLine, intShift + 35))
                rPB.Efficiency_D = Val(GetProductDatabaseField(sLine, intShift + 36))
                rPB.Electricity_D = Val(GetProductDatabaseField(sLine, intShift + 37))
                rPB.PlantSizeRatio_E = Val(GetProductDatabaseField(sLine, intShift + 38))
                rPB.Efficiency_E = Val(GetProductDatabaseField(sLine, intShift + 39))
                rPB.Electricity_E = Val(GetProductDatabaseField(sLine, intShift + 40))
                rPB.PlantSizeRatio_F = Val(GetProductDatabaseField(sLine, intShift + 41))
                rPB.Efficiency_F = Val(GetProductDatabaseField(sLine, intShift + 42))
                rPB.Electricity_F = Val(GetProductDatabaseField(sLine, intShift + 43))
                rPB.PlantSizeRatio_G = Val(GetProductDatabaseField(sLine, intShift + 44))
                rPB.Efficiency_G = Val(GetProductDatabaseField(sLine, intShift + 45))
                rPB.Electricity_G = Val(GetProductDatabaseField(sLine, intShift + 46))
                ' A code of "0" means an actual product; any other value, including blank, is
                ' labelled Illustrative.
                If rPB.ProductType = "0" Then rPB.ProductType = "Actual" Else rPB.ProductType = "Illustrative"
                ' DateValue throws when the text cannot be read as a date. The exception leaves
                ' this function before sqlBatchExecute is reached, so any rows already queued are
                ' not executed here.
                rPB.DateUpdated = DateValue(CStr(rPB.DateUpdated))
                ' Blank descriptive fields are replaced with DistributionLossSource_Unknown, so
                ' these columns never receive empty text.
                If Len(rPB.Model) = 0 Then rPB.Model = DistributionLossSource_Unknown
                If Len(rPB.Version) = 0 Then rPB.Version = DistributionLossSource_Unknown
                If Len(rPB.FirstYearOfManufacture) = 0 Then rPB.FirstYearOfManufacture = DistributionLossSource_Unknown
                If Len(rPB.LastYearOfManufacture) = 0 Then rPB.LastYearOfManufacture = DistributionLossSource_Unknown

                ' FUEL - 1 = GA, 2 = LPG, 3 = Oil, 11 = house coal, 12 = smokeless fuel, 13 = anthracite nuts, 14 = anthracite grains, 20 = Standard wood logs, 21 = Dry wood chips (moisture content < 40 %), 23 = Wood pellets (mechanically loaded)
                If rPB.Fuel = "1" Then
                    ' Fuel arrives as a numeric code string and is replaced in place by its label,
                    ' so after this block the field holds text, not the code.
                    rPB.Fuel = "Gas"
                ElseIf rPB.Fuel = "2" Then
                    rPB.Fuel = "LPG"
                ElseIf rPB.Fuel = "3" Then
                    rPB.Fuel = "Oil"
                ElseIf rPB.Fuel = "11" Then
                    rPB.Fuel = "House Coal"
                ElseIf rPB.Fuel = "12" Then
                    rPB.Fuel = "Smokeless Fuel"
                ElseIf rPB.Fuel = "13" Then
                    rPB.Fuel = "Anthracite Nuts"
                ElseIf rPB.Fuel = "14" Then
                    rPB.Fuel = "Anthracite Grains"
                ElseIf rPB.Fuel = "20" Then
                    rPB.Fuel = "Wood Logs"
                ElseIf rPB.Fuel = "21" Then
                    rPB.Fuel = "Wood Chips"
                ElseIf rPB.Fuel = "23" Then
                    rPB.Fuel = "Wood Pellets"
                Else
                    ' Codes missing from the list above, including blank, become the unknown value
                    ' rather than raising an error.
                    rPB.Fuel = DistributionLossSource_Unknown
                End If

                ' CONDENSING - 1 = NC, 2 = Cd 
                If rPB.Condensing = "1" Then
                    rPB.Condensing = "Non-Condensing"
                ElseIf rPB.Condensing = "2" Then
                    rPB.Condensing = "Condensing"
                Else
                    rPB.Condensing = DistributionLossSource_Unknown
                End If
                ' FLUE TYPE = 1 = Open, 2 = Room Sealed, 3 = Open or Room Sealed
                If rPB.FlueType = "1" Then
                    rPB.FlueType = "Open"
                ElseIf rPB.FlueType = "2" Then
                    rPB.FlueType = "Room Sealed"
                ElseIf rPB.FlueType = "3" Then
                    rPB.FlueType = "Open or Room Sealed"
                Else
                    ' The condensing and flue blocks follow the same pattern: listed codes get a
                    ' label, and anything else becomes DistributionLossSource_Unknown.
                    rPB.FlueType = DistributionLossSource_Unknown
                End If

                ' SERVICE PROVISION - 1 = space and water heating all year
                '                     2 = space and water heating during heating season only
                '                     3 = space heating only
                '                     4 = water heating only
                If rPB.ServiceProvision = "1" Then
                    rPB.ServiceProvision = "Space and water heating all year"
                ElseIf rPB.ServiceProvision = "2" Then
                    rPB.ServiceProvision = "Space and water heating during heating season only"
                ElseIf rPB.ServiceProvision = "3" Then
                    rPB.ServiceProvision = "Space heating only"
                ElseIf rPB.ServiceProvision = "4" Then
                    rPB.ServiceProvision = "Water heating only"
                Else
                    rPB.ServiceProvision = DistributionLossSource_Unknown
                End If

                ' HW VESSEL - 1 = heat store integral to boiler
                '             3 = separate cylinder
                If rPB.HWVessel = "1" Then
                    rPB.HWVessel = "Integral"
                ElseIf rPB.HWVessel = "3" Then
                    rPB.HWVessel = "Separate cylinder"
                Else
                    ' Any code other than 1 or 3, including blank or 2, is stored as None rather
                    ' than as unknown.
                    rPB.HWVessel = "None"
                End If



                ' The efficiency class is stored as given, and only a blank value is replaced.
                If Len(rPB.EfficiencyClass) = 0 Then rPB.EfficiencyClass = DistributionLossSource_Unknown
                ' SEPARATE CIRCULATOR 0 unknown 1 within; 2 separate;
                If rPB.SeparateCirculator = "0" Then
                    rPB.SeparateCirculator = DistributionLossSource_Unknown
                ElseIf rPB.SeparateCirculator = "1" Then
                    rPB.SeparateCirculator = "Within"
                ElseIf rPB.SeparateCirculator = "2" Then
                    rPB.SeparateCirculator = "Separate"
                Else
                    ' Code 0 is stored as unknown, while any code outside 0 to 2, including blank,
                    ' falls through to s_NA.
                    rPB.SeparateCirculator = s_NA
                End If
                ' Actual and illustrative rows go to separate tables. The column list and the
                ' value list below must name the same columns in the same order, including
                ' ProductType, which is added to both only for illustrative tables.
                sTable = CStr(IIf(fIllustrative = True, "991 RdSAP2009-Product_MH_Cogen_I", "991 RdSAP2009-Product_MH_Cogen"))
                sHdr = Nothing
                sHdr &= "BoilerCode, "
                sHdr &= "ManufacturerCode, "

                If fIllustrative = True Then sHdr &= "ProductType, "

                sHdr &= "DateUpdated, "
                sHdr &= "APMVersionNumber, "
                sHdr &= "OriginalManufacturer, "
                sHdr &= "Brand, "
                sHdr &= "Model, "
                sHdr &= "Version, "
                sHdr &= "FirstYearOfManufacture, "
                sHdr &= "LastYearOfManufacture, "
                sHdr &= "Fuel, "

                sHdr &= "Condensing, "
                sHdr &= "FlueType, "
                sHdr &= "ServiceProvision, "
                sHdr &= "HWVessel, "
                sHdr &= "EfficiencyClass, "
                sHdr &= "EfficiencyWaterHeating_2, "
                sHdr &= "ElectricityUsed_2, "
                sHdr &= "EfficiencyWaterHeating_3, "
                sHdr &= "ElectricityUsed_3, "
                sHdr &= "CogenPowerBottomOfRange, "
                sHdr &= "CogenPowerTopOfRange, "
                sHdr &= "HeatingDuration, "
                sHdr &= "SeparateCirculator, "
                sHdr &= "TotalPlantSizeRatios, "
                sHdr &= "PlantSizeRatio_A, "
                sHdr &= "Efficiency_A, "
                sHdr &= "Electricity_A, "
                sHdr &= "PlantSizeRatio_B, "
                sHdr &= "Efficiency_B, "
                sHdr &= "Electricity_B, "
                sHdr &= "PlantSizeRatio_C, "
                sHdr &= "Efficiency_C, "
                sHdr &= "Electricity_C, "
                sHdr &= "PlantSizeRatio_D, "
                sHdr &= "Efficiency_D, "
                sHdr &= "Electricity_D, "
                sHdr &= "PlantSizeRatio_E, "
                sHdr &= "Efficiency_E, "
                sHdr &= "Electricity_E, "
                sHdr &= "PlantSizeRatio_F, "
                sHdr &= "Efficiency_F, "
                sHdr &= "Electricity_F, "
                sHdr &= "PlantSizeRatio_G, "
                sHdr &= "Efficiency_G, "
                sHdr &= "Electricity_G"

                sData = Nothing

                ' Numbers go through Str, which always uses a period as the decimal separator and
                ' prefixes non-negative values with a space. For example, Str(12.5) gives " 12.5",
                ' so the SQL text is the same in every locale. Text values are passed through
                ' sqlText.
                sData &= CStr(rPB.BoilerCode) & ", "
                sData &= CStr(rPB.ManufacturerCode) & ", "
                If fIllustrative = True Then sData &= sqlText(rPB.ProductType) & ", "

                sData &= sqlTime(rPB.DateUpdated) & ", "
                sData &= Str(rPB.APMVersionNumber) & ", "
                sData &= sqlText(rPB.OriginalManufacturer) & ", "
                sData &= sqlText(rPB.Brand) & ", "
                sData &= sqlText(rPB.Model) & ", "
                sData &= sqlText(rPB.Version) & ", "
                sData &= sqlText(rPB.FirstYearOfManufacture) & ", "
                sData &= sqlText(rPB.LastYearOfManufacture) & ", "
                sData &= sqlText(rPB.Fuel) & ", "

                sData &= sqlText(rPB.Condensing) & ", "
                sData &= sqlText(rPB.FlueType) & ", "
                sData &= sqlText(rPB.ServiceProvision) & ", "
                sData &= sqlText(rPB.HWVessel) & ", "
                sData &= sqlText(rPB.EfficiencyClass) & ", "
                sData &= Str(rPB.EfficiencyWaterHeating_2) & ", "
                sData &= Str(rPB.ElectricityUsed_2) & ", "
                sData &= Str(rPB.EfficiencyWaterHeating_3) & ", "
                sData &= Str(rPB.ElectricityUsed_3) & ", "

                sData &= Str(rPB.CogenPowerBottomOfRange) & ", "
                sData &= Str(rPB.CogenPowerTopOfRange) & ", "
                sData &= sqlText(rPB.HeatingDuration) & ", "
                sData &= sqlText(rPB.SeparateCirculator) & ", "
                sData &= CStr(rPB.TotalPlantSizeRatios) & ", "
                sData &= Str(rPB.PlantSizeRatio_A) & ", "
                sData &= Str(rPB.Efficiency_A) & ", "
                sData &= Str(rPB.Electricity_A) & ", "
                sData &= Str(rPB.PlantSizeRatio_B) & ", "
                sData &= Str(rPB.Efficiency_B) & ", "
                sData &= Str(rPB.Electricity_B) & ", "
                sData &= Str(rPB.PlantSizeRatio_C) & ", "
                sData &= Str(rPB.Efficiency_C) & ", "
                sData &= Str(rPB.Electricity_C) & ", "
                sData &= Str(rPB.PlantSizeRatio_D) & ", "
                sData &= Str(rPB.Efficiency_D) & ", "
                sData &= Str(rPB.Electricity_D) & ", "
                sData &= Str(rPB.PlantSizeRatio_E) & ", "
                sData &= Str(rPB.Efficiency_E) & ", "
                sData &= Str(rPB.Electricity_E) & ", "
                sData &= Str(rPB.PlantSizeRatio_F) & ", "
                sData &= Str(rPB.Efficiency_F) & ", "
                sData &= Str(rPB.Electricity_F) & ", "
                sData &= Str(rPB.PlantSizeRatio_G) & ", "
                sData &= Str(rPB.Efficiency_G) & ", "
                sData &= Str(rPB.Electricity_G)

                ' The result of each append is overwritten later by sqlBatchExecute, so only the
                ' final execute decides the return value.
                fOK = sqlBatchAppend(sTable, sHdr, sData)

            End If
            ' Checked after every line, so the loop ends at the last line even when no end marker
            ' appears.
            If objReader.EndOfStream = True Then fEOT = True

        Loop

        ' All queued rows run together once scanning stops, whether it stopped at a marker or at
        ' the end of the stream.
        fOK = sqlBatchExecute()

        ' True once at least one data row has been queued and the batch ran. False if the header
        ' was never found, no data line followed it, or the batch failed.
        Return fValid And fOK

    End Function


#End Region

End Class
