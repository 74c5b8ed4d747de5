Option Compare Text
Option Strict Off
Option Explicit On

Imports System.IO
Imports NLog

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "SAP 2009 Database Structures"



    'returns boolean
    '' SAP Appendix D - Boilers - Cooker Boilers
    'D3.
    Private Function ImportCookerBoilerTable(ByVal objReader As StreamReader) As Boolean
        ' All rows are collected in one batch and sent by sqlBatchExecute after the loop. The
        ' batch is executed even when no row was appended.
        sqlBatchCreate()

        ' Each raw line is held here. Left and Mid return short or empty strings on short lines,
        ' so a blank line gives an empty FirstField and empty type fields rather than an error.
        Dim strLine As String
        ' One record is reused for every row. Each data row assigns all 32 of its fields before
        ' any of them is used, so nothing carries over from the previous row.
        Dim rcd As CookerBoilerRecord
        ' Holds only the result of the most recent sqlBatchAppend, since each accepted row
        ' overwrites it.
        Dim _BatchStarted As Boolean
        ' Receives the sqlBatchExecute result and combines with InVariableSection to form the
        ' return value.
        Dim _BatchFinished As Boolean
        ' Turns True on the first data row after the header. Like InDataSection, it only ever
        ' changes from False to True.
        Dim InVariableSection As Boolean = False
        ' Turns True when the header line with the cooker boiler type and format is found.
        Dim InDataSection As Boolean = False
        ' EOT is set by a "$" line after data, by a line holding terminator text once the header
        ' has been seen, or by end of stream.
        Dim EOT As Boolean = objReader.EndOfStream

        ' The column text, value text and table name are rebuilt from scratch for each row that
        ' passes the efficiency check.
        Dim sqlColumns As String
        Dim sqlValues As String
        Dim sqlTable As String

        ' Holds the first character of the line. "$" and "#" mark lines that are never imported as
        ' data.
        Dim FirstField As String
        ' Characters 2 to 4 of the line, compared with TypeCookerBoiler to recognise the header.
        Dim BoilerTypeField As String
        ' Characters 6 to 8 of the line, compared with FormatCookerBoiler. Both this and the type
        ' must match before anything is imported.
        Dim boilerformat As String


        ' EOT only stops the loop after the current line is fully processed. An empty stream skips
        ' the loop entirely.
        While (Not EOT)
            ' The reader is never rewound. When the loop stops, the caller's next read begins
            ' after the terminator line or at end of stream.
            strLine = objReader.ReadLine

            FirstField = Left(strLine, 1)

            'DEFAULTS (comment lines not present)
            BoilerTypeField = Mid(strLine, 2, 3)
            boilerformat = Mid(strLine, 6, 3)

            'Section triggers
            If Not InDataSection And BoilerTypeField = TypeCookerBoiler And boilerformat = FormatCookerBoiler Then
                ' The header only sets the flag. It is not imported, because InVariableSection is
                ' still False when the import check below runs.
                InDataSection = True
            ElseIf InDataSection And Not InVariableSection _
                                           And FirstField <> "$" And FirstField <> "#" And Len(strLine) > 0 Then
                ' The line that switches this flag on is also imported on this same pass, because
                ' the import check follows this If chain. Blank lines cannot start the data.
                InVariableSection = True
            ElseIf InDataSection And InVariableSection And FirstField = "$" Then
                ' A "$" line after data ends the table. It is not imported, because the import
                ' check excludes "$".
                EOT = True
            ElseIf InDataSection And (Contains(strLine, LineEOT) Or Contains(strLine, LineEOTalt)) Then
                ' This branch runs only when no earlier one matched. A data row holding the
                ' terminator text is imported and then ends the loop, while a "#" line holding it
                ' before any data ends the table with no rows, so the result is False.
                EOT = True
            End If

            '' SAP Appendix D - Cooker Boilers Data Table

            'A1.
            If InDataSection And InVariableSection And _
                FirstField <> "$" And FirstField <> "#" And Len(strLine) > 0 Then

                'A2.
                rcd.BoilerCode = Val(GetProductDatabaseField(strLine, 1))
                ' Val gives 0 for a code with no leading digits rather than raising an error.
                rcd.ManufacturerCode = Val(GetProductDatabaseField(strLine, 2))
                ' Read as text and later converted in place by DateValue. The method has no Try
                ' block, so an unparseable date propagates to the caller, and the batch built so
                ' far is then never executed.
                rcd.DateUpdated = GetProductDatabaseField(strLine, 3)
                rcd.OriginalManufacturer = GetProductDatabaseField(strLine, 4)
                rcd.Brand = GetProductDatabaseField(strLine, 5)
                rcd.Model = GetProductDatabaseField(strLine, 6)
                rcd.Version = GetProductDatabaseField(strLine, 7)
                rcd.ID = GetProductDatabaseField(strLine, 8)
                rcd.FirstYearOfManufacture = GetProductDatabaseField(strLine, 9)
                rcd.LastYearOfManufacture = GetProductDatabaseField(strLine, 10)
                rcd.Fuel = GetProductDatabaseField(strLine, 11)
                rcd.MainType = GetProductDatabaseField(strLine, 12)
                rcd.Condensing = GetProductDatabaseField(strLine, 13)
                rcd.FlueType = GetProductDatabaseField(strLine, 14)
                rcd.FanAssistance = GetProductDatabaseField(strLine, 15)
                ' Val turns a blank or non-numeric power, loss or efficiency field into 0.
                rcd.BoilerPowerBottomOfRange = Val(GetProductDatabaseField(strLine, 16))
                rcd.BoilerPowerTopOfRange = Val(GetProductDatabaseField(strLine, 17))
                rcd.CaseLoss = Val(GetProductDatabaseField(strLine, 18))
                rcd.OutputPower = Val(GetProductDatabaseField(strLine, 19))
                rcd.EfficiencyClass = GetProductDatabaseField(strLine, 20)
                ' This value decides whether the row is stored. A blank or non-numeric efficiency
                ' gives 0, so the row is skipped.
                rcd.Efficiency = Val(GetProductDatabaseField(strLine, 21))
                rcd.EfficiencyWinter = Val(GetProductDatabaseField(strLine, 22))
                rcd.EfficiencySummer = Val(GetProductDatabaseField(strLine, 23))
                rcd.EfficiencyHotWater = Val(GetProductDatabaseField(strLine, 24))
                rcd.EfficiencySAP2005 = Val(GetProductDatabaseField(strLine, 25))
                rcd.EfficiencyCategory = GetProductDatabaseField(strLine, 26)
                rcd.TestGasForLPG = GetProductDatabaseField(strLine, 27)
                rcd.SAPequationUsed = GetProductDatabaseField(strLine, 28)
                rcd.Ignition = GetProductDatabaseField(strLine, 29)
                rcd.BurnerControl = GetProductDatabaseField(strLine, 30)
                rcd.ElectricalPowerBoilerFiring = Val(GetProductDatabaseField(strLine, 31))
                rcd.ElectricalPowerBoilerNotFiring = Val(GetProductDatabaseField(strLine, 32))

                'TIDY UP
                rcd.DateUpdated = DateValue(rcd.DateUpdated)
                ' Blank text fields are stored as Unknown, so these columns never hold an empty
                ' string.
                If Len(rcd.Model) = 0 Then rcd.Model = DistributionLossSource_Unknown
                If Len(rcd.Version) = 0 Then rcd.Version = DistributionLossSource_Unknown
                If Len(rcd.ID) = 0 Then rcd.ID = DistributionLossSource_Unknown
                If Len(rcd.FirstYearOfManufacture) = 0 Then rcd.FirstYearOfManufacture = DistributionLossSource_Unknown
                If Len(rcd.LastYearOfManufacture) = 0 Then rcd.LastYearOfManufacture = DistributionLossSource_Unknown
                ' Codes not listed here become "Unknown" rather than keeping the raw code.
                If rcd.Fuel = "1" Then
                    ' For example, Fuel "2" becomes "LPG", while a code of "3" matches no branch
                    ' and becomes Unknown.
                    rcd.Fuel = "Gas"
                ElseIf rcd.Fuel = "2" Then
                    rcd.Fuel = "LPG"
                ElseIf rcd.Fuel = "4" Then
                    rcd.Fuel = "Oil"
                Else
                    rcd.Fuel = DistributionLossSource_Unknown
                End If
                If rcd.MainType = "1" Then
                    ' Only code "1" is recognised for this table. Any other main type code is
                    ' stored as Unknown, and the row is still inserted.
                    rcd.MainType = "Cooker Boiler"
                Else
                    rcd.MainType = DistributionLossSource_Unknown
                End If
                If rcd.Condensing = "1" Then
                    ' Code 1 means non-condensing and code 2 means condensing.
                    rcd.Condensing = "Non-Condensing"
                ElseIf rcd.Condensing = "2" Then
                    rcd.Condensing = "Condensing"
                Else
                    rcd.Condensing = DistributionLossSource_Unknown
                End If
                If rcd.FlueType = "1" Then
                    ' Code 3 covers a product that can be fitted either way.
                    rcd.FlueType = "Open"
                ElseIf rcd.FlueType = "2" Then
                    rcd.FlueType = "Room Sealed"
                ElseIf rcd.FlueType = "3" Then
                    rcd.FlueType = "Open or Room Sealed"
                Else
                    rcd.FlueType = DistributionLossSource_Unknown
                End If
                If rcd.FanAssistance = "1" Then
                    ' Code 1 means no fan assistance and code 2 means fan assisted. Ignition and
                    ' burner control below follow the same 1/2 pattern.
                    rcd.FanAssistance = "No"
                ElseIf rcd.FanAssistance = "2" Then
                    rcd.FanAssistance = "Yes"
                Else
                    rcd.FanAssistance = DistributionLossSource_Unknown
                End If
                ' Any non-blank efficiency class is kept as read.
                If Len(rcd.EfficiencyClass) = 0 Then rcd.EfficiencyClass = DistributionLossSource_Unknown
                If rcd.EfficiencyCategory = "1" Then
                    rcd.EfficiencyCategory = "Manufacturers Data - SEDBUK 2009"
                ElseIf rcd.EfficiencyCategory = "2" Then
                    ' Code 2 stores the value of BOILER_SOURCE_LIST rather than literal text, so
                    ' the text stored follows that constant.
                    rcd.EfficiencyCategory = BOILER_SOURCE_LIST
                ElseIf rcd.EfficiencyCategory = "3" Then
                    rcd.EfficiencyCategory = "Estimated"
                Else
                    rcd.EfficiencyCategory = DistributionLossSource_Unknown
                End If
                If rcd.TestGasForLPG = "0" Then
                    ' Here "0" means LPG and "1" means Gas, which differs from the Fuel coding
                    ' above, where "1" is Gas and "2" is LPG.
                    rcd.TestGasForLPG = "LPG"
                ElseIf rcd.TestGasForLPG = "1" Then
                    rcd.TestGasForLPG = "Gas"
                Else
                    rcd.TestGasForLPG = DistributionLossSource_Unknown
                End If
                ' Unlike the other fields, any code other than "0" or blank is kept as it stands.
                If rcd.SAPequationUsed = "0" Then
                    ' For example, "0" becomes "None", "" becomes Unknown, and any other code such
                    ' as "2" is stored as that raw text.
                    rcd.SAPequationUsed = "None"
                ElseIf Len(rcd.SAPequationUsed) = 0 Then
                    rcd.SAPequationUsed = DistributionLossSource_Unknown
                End If
                If rcd.Ignition = "1" Then
                    rcd.Ignition = "No"
                ElseIf rcd.Ignition = "2" Then
                    rcd.Ignition = "Yes"
                Else
                    rcd.Ignition = DistributionLossSource_Unknown
                End If
                If rcd.BurnerControl = "1" Then
                    rcd.BurnerControl = "On/Off"
                ElseIf rcd.BurnerControl = "2" Then
                    rcd.BurnerControl = "Variable (Stepped or Modulating)"
                Else
                    rcd.BurnerControl = DistributionLossSource_Unknown
                End If

                'sql batch
                If rcd.Efficiency > 0 Then
                    ' Only Efficiency gates the insert. Rows whose other fields decoded to Unknown
                    ' are still stored, while rows with zero or negative efficiency are left out.
                    sqlTable = "991 RdSAP2009-Product_MH_Cooker"

                    ' Column order here must match the value order built below, one for one.
                    sqlColumns = Nothing
                    ' Starting from Nothing works because & treats Nothing as an empty string. The
                    ' list ends with 32 columns, and the last has no trailing comma.
                    sqlColumns = sqlColumns & "BoilerCode, "
                    sqlColumns = sqlColumns & "ManufacturerCode, "
                    sqlColumns = sqlColumns & "DateUpdated, "
                    sqlColumns = sqlColumns & "OriginalManufacturer, "
                    sqlColumns = sqlColumns & "Brand, "
                    sqlColumns = sqlColumns & "Model, "
                    sqlColumns = sqlColumns & "Version, "
                    sqlColumns = sqlColumns & "ID, "
                    sqlColumns = sqlColumns & "FirstYearOfManufacture, "
                    sqlColumns = sqlColumns & "LastYearOfManufacture, "
                    sqlColumns = sqlColumns & "Fuel, "
                    sqlColumns = sqlColumns & "MainType, "
                    sqlColumns = sqlColumns & "Condensing, "
                    sqlColumns = sqlColumns & "FlueType, "
                    sqlColumns = sqlColumns & "FanAssistance, "
                    sqlColumns = sqlColumns & "BoilerPowerBottomOfRange, "
                    sqlColumns = sqlColumns & "BoilerPowerTopOfRange, "
                    sqlColumns = sqlColumns & "CaseLoss, "
                    sqlColumns = sqlColumns & "OutputPower, "
                    sqlColumns = sqlColumns & "EfficiencyClass, "
                    sqlColumns = sqlColumns & "Efficiency, "
                    sqlColumns = sqlColumns & "EfficiencyWinter, "
                    sqlColumns = sqlColumns & "EfficiencySummer, "
                    sqlColumns = sqlColumns & "EfficiencyHotWater, "
                    sqlColumns = sqlColumns & "EfficiencySAP2005, "
                    sqlColumns = sqlColumns & "EfficiencyCategory, "
                    sqlColumns = sqlColumns & "TestGasForLPG, "
                    sqlColumns = sqlColumns & "SAPequationUsed, "
                    sqlColumns = sqlColumns & "Ignition, "
                    sqlColumns = sqlColumns & "BurnerControl, "
                    sqlColumns = sqlColumns & "ElectricalPowerBoilerFiring, "
                    sqlColumns = sqlColumns & "ElectricalPowerBoilerNotFiring"

                    ' Numeric fields are appended unquoted as Val results. Text fields go through
                    ' sqlText, and the date goes through sqlTime.
                    sqlValues = Nothing
                    ' These two codes are concatenated directly rather than through Str, so their
                    ' text comes from the default conversion of their field type.
                    sqlValues = sqlValues & rcd.BoilerCode & ", "
                    sqlValues = sqlValues & rcd.ManufacturerCode & ", "
                    ' Receives the date already converted by DateValue.
                    sqlValues = sqlValues & sqlTime(rcd.DateUpdated) & ", "
                    sqlValues = sqlValues & sqlText(rcd.OriginalManufacturer) & ", "
                    sqlValues = sqlValues & sqlText(rcd.Brand) & ", "
                    sqlValues = sqlValues & sqlText(rcd.Model) & ", "
                    sqlValues = sqlValues & sqlText(rcd.Version) & ", "
                    sqlValues = sqlValues & sqlText(rcd.ID) & ", "
                    sqlValues = sqlValues & sqlText(rcd.FirstYearOfManufacture) & ", "
                    sqlValues = sqlValues & sqlText(rcd.LastYearOfManufacture) & ", "
                    sqlValues = sqlValues & sqlText(rcd.Fuel) & ", "
                    sqlValues = sqlValues & sqlText(rcd.MainType) & ", "
                    sqlValues = sqlValues & sqlText(rcd.Condensing) & ", "
                    sqlValues = sqlValues & sqlText(rcd.FlueType) & ", "
                    sqlValues = sqlValues & sqlText(rcd.FanAssistance) & ", "
                    ' Str always writes a period as the decimal separator and puts a leading space
                    ' before non-negative numbers, for example " 24.5".
                    sqlValues = sqlValues & Str(rcd.BoilerPowerBottomOfRange) & ", "
                    sqlValues = sqlValues & Str(rcd.BoilerPowerTopOfRange) & ", "
                    sqlValues = sqlValues & Str(rcd.CaseLoss) & ", "
                    sqlValues = sqlValues & Str(rcd.OutputPower) & ", "
                    sqlValues = sqlValues & sqlText(rcd.EfficiencyClass) & ", "
                    sqlValues = sqlValues & Str(rcd.Efficiency) & ", "
                    sqlValues = sqlValues & Str(rcd.EfficiencyWinter) & ", "
                    sqlValues = sqlValues & Str(rcd.EfficiencySummer) & ", "
                    sqlValues = sqlValues & Str(rcd.EfficiencyHotWater) & ", "
                    sqlValues = sqlValues & Str(rcd.EfficiencySAP2005) & ", "
                    sqlValues = sqlValues & sqlText(rcd.EfficiencyCategory) & ", "
                    sqlValues = sqlValues & sqlText(rcd.TestGasForLPG) & ", "
                    sqlValues = sqlValues & sqlText(rcd.SAPequationUsed) & ", "
                    sqlValues = sqlValues & sqlText(rcd.Ignition) & ", "
                    sqlValues = sqlValues & sqlText(rcd.BurnerControl) & ", "
                    sqlValues = sqlValues & Str(rcd.ElectricalPowerBoilerFiring) & ", "
                    sqlValues = sqlValues & Str(rcd.ElectricalPowerBoilerNotFiring)

                    ' One append per accepted row. Nothing reaches the database until
                    ' sqlBatchExecute runs after the loop.
                    _BatchStarted = sqlBatchAppend(sqlTable, sqlColumns, sqlValues)
                End If


            End If

            'end of file or exit
            If objReader.EndOfStream Then
                ' Stops the loop at end of stream even when no terminator line was found, so a
                ' file that ends mid-table still imports the rows read so far.
                EOT = True
            End If
        End While

        ' Runs however the loop ended, including when no header or no row was found.
        _BatchFinished = sqlBatchExecute()

        ' Returns True once any product row was reached and the batch ran, even if every row was
        ' skipped for zero efficiency. Returns False when the cooker boiler header was never found
        ' or the batch failed.
        ImportCookerBoilerTable = InVariableSection And _BatchFinished
    End Function

#End Region


End Class
