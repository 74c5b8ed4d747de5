' Parses one ventilation product table out of a text stream and writes its rows to a database
' table through a SQL batch. The batch is created first, each qualifying line appends one insert,
' and the batch is executed once after the loop, so nothing reaches the database until the table
' has been read to its terminator or to end of stream. Three flags move the reader from searching
' for the header, to reading data rows, to finished. Each data line is split into positional
' fields, up to ten five-field test blocks are read according to a count field, and coded values
' are turned into descriptive text. Option Compare Text makes every string comparison here
' case-insensitive, including the header type and format checks.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Math

Partial Public Class SAP2009Calculations
	Inherits SAP2009sqlInterface

#Region "data records"

#End Region
    '
    '
    ' MVC
    '
    '
#Region "MVC table"


    ''' <summary>
    ''' Reads from the reader's current position and never rewinds it. Lines are consumed up to and
    ''' including the terminator, or to end of stream if none is met, so the caller's next read
    ''' starts after this table. Returns True once the table header has been seen and at least one
    ''' data row followed it and the batch ran, even if no row passed the ducting filter. On an
    ''' empty stream it still creates and executes an empty batch and returns False.
    ''' </summary>
    Private Function ImportMVCentralisedTable(ByVal objReader As StreamReader) As Boolean
        ' Each append overwrites blnOK, and the execute after the loop overwrites it again. Only
        ' the execute result reaches the return value, so a failed append does not by itself make
        ' the function return False.
        Dim blnOK As Boolean
        ' One record is reused for every data row. Each of the ten test slots is either filled or
        ' reset to Nothing on every pass, so values from an earlier row are never written out with
        ' a later one.
        Dim MvcRecord As MVCRecord
        '
        sqlBatchCreate()
        '
        Dim PreDataFlag As String
        ' blnStarted turns on at the header line, and blnInData turns on at the first real data
        ' line after it. Neither is ever turned off, so once a line has been imported, every later
        ' non-blank line that is not flagged "$" or "#" is imported too until the loop ends.
        Dim blnStarted As Boolean
        Dim blnInData As Boolean
        Dim blnFinished As Boolean
        blnStarted = False
        blnInData = False

        ' On a stream that is already exhausted the loop never runs. The empty batch is still
        ' executed, and the result is False because blnInData stays False.
        blnFinished = objReader.EndOfStream

        While Not blnFinished

			' Lines are read one at a time with no peeking back, so the line that ends the table
			' (a "$" line or an end-of-table line) is consumed here as well.
			Dim strPreviousRecord As String = objReader.ReadLine()
			' The first character acts as a line flag. Lines flagged "$" or "#" are never imported
			' as rows, and an empty line yields an empty flag.
			PreDataFlag = Left(strPreviousRecord, 1)

			' Mid counts from 1, so the type is characters 2 to 4 and the format is characters 6
			' to 8; character 5 is not examined. For a line "xABCyDEF" the type is "ABC" and the
			' format is "DEF". On a short line Mid returns a shorter or empty string rather than
			' failing.
			Dim RecType As String = Mid(strPreviousRecord, 2, 3)
			Dim RecFormat As String = Mid(strPreviousRecord, 6, 3)
			' Only the first matching case runs, so each line causes at most one state change.
			' Every case except the header test needs blnStarted. Lines before the header are
			' therefore ignored, including any that carry the end-of-table marker.
			Select Case True
				' The header line only sets blnStarted. blnInData is still False when the If below
				' runs, so the header itself is never imported.
				Case (Not blnStarted) And (RecType = TypeMVC) And (RecFormat = FormatMVC)
					blnStarted = True
				' The line that switches blnInData on is also imported as a row on this same pass,
				' because the If below runs after the Select. A blank line has an empty flag, and
				' it is skipped rather than taken as a data row.
				Case blnStarted And (Not blnInData) And (PreDataFlag <> "$") And (PreDataFlag <> "#") And (Len(strPreviousRecord) > 0)
					blnInData = True
				' A "$" line ends the table only after data has begun. A "$" line between the
				' header and the first data row falls through to the next case and is skipped
				' unless it carries the end-of-table marker.
				Case blnStarted And blnInData And (PreDataFlag = "$")
					blnFinished = True
				' The end-of-table marker stops reading whether or not any data row was seen. For
				' a header followed directly by the marker, the batch runs empty and the function
				' returns False.
				Case blnStarted And (Contains(strPreviousRecord, LineEOT) Or Contains(strPreviousRecord, LineEOTalt))
					blnFinished = True
			End Select
            '
            If (blnStarted) And (blnInData) And (PreDataFlag <> "$") And (PreDataFlag <> "#") And (Len(strPreviousRecord) > 0) Then
				'
				With MvcRecord
					' GetProductDatabaseField is given 1-based field positions within the line.
					' Val turns the text into a number and gives 0 for empty or non-numeric text;
					' for example "12abc" becomes 12.
					.ProductCode = Val(GetProductDatabaseField(strPreviousRecord, 1))
					.ManufacturerCode = Val(GetProductDatabaseField(strPreviousRecord, 2))
					' The date is kept as text for now and is converted with DateValue only after
					' all fields have been read.
					.DateUpdated = GetProductDatabaseField(strPreviousRecord, 3)
					.OriginalManufacturer = GetProductDatabaseField(strPreviousRecord, 4)
					.Brand = GetProductDatabaseField(strPreviousRecord, 5)
					.Model = GetProductDatabaseField(strPreviousRecord, 6)
					.Version = GetProductDatabaseField(strPreviousRecord, 7)
					.FirstYearOfManufacture = GetProductDatabaseField(strPreviousRecord, 8)
					.LastYearOfManufacture = GetProductDatabaseField(strPreviousRecord, 9)
					'
					.MainType = GetProductDatabaseField(strPreviousRecord, 10)
					.IntegralOnly = GetProductDatabaseField(strPreviousRecord, 11)
					.DuctingType = GetProductDatabaseField(strPreviousRecord, 12)
					.DuctSize = GetProductDatabaseField(strPreviousRecord, 13)
					.SummerBypass = GetProductDatabaseField(strPreviousRecord, 14)
					' This count decides how many test blocks are read. Zero or a negative value
					' leaves all ten slots at Nothing. A value above 10 still reads only ten
					' blocks, but the count itself is stored unchanged.
					.NoOfTests = Val(GetProductDatabaseField(strPreviousRecord, 15))
				End With
				'
				Dim i As Integer = 16
				' The blocks are read in order, each guarded by NoOfTests >= k. The line must
				' therefore hold exactly the first NoOfTests blocks back to back, starting at
				' field 16, with no gaps.
				If MvcRecord.NoOfTests >= 1 Then
					With MvcRecord
						.NoOfWetRooms_1 = Val(GetProductDatabaseField(strPreviousRecord, i))
						.TestFlowRate_1 = Val(GetProductDatabaseField(strPreviousRecord, i + 1))
						.FanSpeedSetting_1 = GetProductDatabaseField(strPreviousRecord, i + 2)
						.SFP_1 = Val(GetProductDatabaseField(strPreviousRecord, i + 3))
						.HeatExchangerEfficiency_1 = Val(GetProductDatabaseField(strPreviousRecord, i + 4))
					End With
					' i moves on only when a block was read. Because the guards rise with k, a
					' skipped block means every later block is skipped too. With NoOfTests = 3,
					' fields 16–20, 21–25 and 26–30 are read and i ends at 31; block 10 would
					' occupy fields 61–65.
					i = i + 5
				Else
					With MvcRecord
						' For members of a numeric type, Nothing is the type's default of zero.
						' That zero is what Str writes into the insert for an absent test.
						.NoOfWetRooms_1 = Nothing
						.TestFlowRate_1 = Nothing
						.FanSpeedSetting_1 = Nothing
						.SFP_1 = Nothing
						.HeatExchangerEfficiency_1 = Nothing
					End With
				End If
				If MvcRecord.NoOfTests >= 2 Then
					With MvcRecord
						.NoOfWetRooms_2 = Val(GetProductDatabaseField(strPreviousRecord, i))
						.TestFlowRate_2 = Val(GetProductDatabaseField(strPreviousRecord, i + 1))
						.FanSpeedSetting_2 = GetProductDatabaseField(strPreviousRecord, i + 2)
						.SFP_2 = Val(GetProductDatabaseField(strPreviousRecord, i + 3))
						.HeatExchangerEfficiency_2 = Val(GetProductDatabaseField(strPreviousRecord, i + 4))
					End With
					i = i + 5
                Else
					With MvcRecord
						.NoOfWetRooms_2 = Nothing
						.TestFlowRate_2 = Nothing
						.FanSpeedSetting_2 = Nothing
						.SFP_2 = Nothing
						.HeatExchangerEfficiency_2 = Nothing
					End With
				End If
				If MvcRecord.NoOfTests >= 3 Then
					With MvcRecord
						.NoOfWetRooms_3 = Val(GetProductDatabaseField(strPreviousRecord, i))
						.TestFlowRate_3 = Val(GetProductDatabaseField(strPreviousRecord, i + 1))
						.FanSpeedSetting_3 = GetProductDatabaseField(strPreviousRecord, i + 2)
						.SFP_3 = Val(GetProductDatabaseField(strPreviousRecord, i + 3))
						.HeatExchangerEfficiency_3 = Val(GetProductDatabaseField(strPreviousRecord, i + 4))
					End With
					i = i + 5
                Else
					With MvcRecord
						.NoOfWetRooms_3 = Nothing
						.TestFlowRate_3 = Nothing
						.FanSpeedSetting_3 = Nothing
						.SFP_3 = Nothing
						.HeatExchangerEfficiency_3 = Nothing
					End With
				End If
				If MvcRecord.NoOfTests >= 4 Then
					With MvcRecord
						.NoOfWetRooms_4 = Val(GetProductDatabaseField(strPreviousRecord, i))
						.TestFlowRate_4 = Val(GetProductDatabaseField(strPreviousRecord, i + 1))
						.FanSpeedSetting_4 = GetProductDatabaseField(strPreviousRecord, i + 2)
						.SFP_4 = Val(GetProductDatabaseField(strPreviousRecord, i + 3))
						.HeatExchangerEfficiency_4 = Val(GetProductDatabaseField(strPreviousRecord, i + 4))
					End With
					i = i + 5
                Else
					With MvcRecord
						.NoOfWetRooms_4 = Nothing
						.TestFlowRate_4 = Nothing
						.FanSpeedSetting_4 = Nothing
						.SFP_4 = Nothing
						.HeatExchangerEfficiency_4 = Nothing
					End With
				End If
				If MvcRecord.NoOfTests >= 5 Then
					With MvcRecord
						.NoOfWetRooms_5 = Val(GetProductDatabaseField(strPreviousRecord, i))
						.TestFlowRate_5 = Val(GetProductDatabaseField(strPreviousRecord, i + 1))
						.FanSpeedSetting_5 = GetProductDatabaseField(strPreviousRecord, i + 2)
						.SFP_5 = Val(GetProductDatabaseField(strPreviousRecord, i + 3))
						.HeatExchangerEfficiency_5 = Val(GetProductDatabaseField(strPreviousRecord, i + 4))
					End With
					i = i + 5
                Else
					With MvcRecord
						.NoOfWetRooms_5 = Nothing
						.TestFlowRate_5 = Nothing
						.FanSpeedSetting_5 = Nothing
						.SFP_5 = Nothing
						.HeatExchangerEfficiency_5 = Nothing
					End With
				End If
				If MvcRecord.NoOfTests >= 6 Then
					With MvcRecord
						.NoOfWetRooms_6 = Val(GetProductDatabaseField(strPreviousRecord, i))
						.TestFlowRate_6 = Val(GetProductDatabaseField(strPreviousRecord, i + 1))
						.FanSpeedSetting_6 = GetProductDatabaseField(strPreviousRecord, i + 2)
						.SFP_6 = Val(GetProductDatabaseField(strPreviousRecord, i + 3))
						.HeatExchangerEfficiency_6 = Val(GetProductDatabaseField(strPreviousRecord, i + 4))
					End With
					i = i + 5
                Else
					With MvcRecord
						.NoOfWetRooms_6 = Nothing
						.TestFlowRate_6 = Nothing
						.FanSpeedSetting_6 = Nothing
						.SFP_6 = Nothing
						.HeatExchangerEfficiency_6 = Nothing
					End With
				End If
				If MvcRecord.NoOfTests >= 7 Then
					With MvcRecord
						.NoOfWetRooms_7 = Val(GetProductDatabaseField(strPreviousRecord, i))
						.TestFlowRate_7 = Val(GetProductDatabaseField(strPreviousRecord, i + 1))
						.FanSpeedSetting_7 = GetProductDatabaseField(strPreviousRecord, i + 2)
						.SFP_7 = Val(GetProductDatabaseField(strPreviousRecord, i + 3))
						.HeatExchangerEfficiency_7 = Val(GetProductDatabaseField(strPreviousRecord, i + 4))
					End With
					i = i + 5
                Else
					With MvcRecord
						.NoOfWetRooms_7 = Nothing
						.TestFlowRate_7 = Nothing
						.FanSpeedSetting_7 = Nothing
						.SFP_7 = Nothing
						.HeatExchangerEfficiency_7 = Nothing
					End With
				End If
				If MvcRecord.NoOfTests >= 8 Then
					With MvcRecord
						.NoOfWetRooms_8 = Val(GetProductDatabaseField(strPreviousRecord, i))
						.TestFlowRate_8 = Val(GetProductDatabaseField(strPreviousRecord, i + 1))
						.FanSpeedSetting_8 = GetProductDatabaseField(strPreviousRecord, i + 2)
						.SFP_8 = Val(GetProductDatabaseField(strPreviousRecord, i + 3))
						.HeatExchangerEfficiency_8 = Val(GetProductDatabaseField(strPreviousRecord, i + 4))
					End With
					i = i + 5
                Else
					With MvcRecord
						.NoOfWetRooms_8 = Nothing
						.TestFlowRate_8 = Nothing
						.FanSpeedSetting_8 = Nothing
						.SFP_8 = Nothing
						.HeatExchangerEfficiency_8 = Nothing
					End With
				End If
				If MvcRecord.NoOfTests >= 9 Then
					With MvcRecord
						.NoOfWetRooms_9 = Val(GetProductDatabaseField(strPreviousRecord, i))
						.TestFlowRate_9 = Val(GetProductDatabaseField(strPreviousRecord, i + 1))
						.FanSpeedSetting_9 = GetProductDatabaseField(strPreviousRecord, i + 2)
						.SFP_9 = Val(GetProductDatabaseField(strPreviousRecord, i + 3))
						.HeatExchangerEfficiency_9 = Val(GetProductDatabaseField(strPreviousRecord, i + 4))
					End With
					i = i + 5
                Else
					With MvcRecord
						.NoOfWetRooms_9 = Nothing
						.TestFlowRate_9 = Nothing
						.FanSpeedSetting_9 = Nothing
						.SFP_9 = Nothing
						.HeatExchangerEfficiency_9 = Nothing
					End With
				End If
				If MvcRecord.NoOfTests >= 10 Then
					With MvcRecord
						.NoOfWetRooms_10 = Val(GetProductDatabaseField(strPreviousRecord, i))
						.TestFlowRate_10 = Val(GetProductDatabaseField(strPreviousRecord, i + 1))
						.FanSpeedSetting_10 = GetProductDatabaseField(strPreviousRecord, i + 2)
						.SFP_10 = Val(GetProductDatabaseField(strPreviousRecord, i + 3))
						.HeatExchangerEfficiency_10 = Val(GetProductDatabaseField(strPreviousRecord, i + 4))
					End With
					i = i + 5
                Else
					With MvcRecord
						.NoOfWetRooms_10 = Nothing
						.TestFlowRate_10 = Nothing
						.FanSpeedSetting_10 = Nothing
						.SFP_10 = Nothing
						.HeatExchangerEfficiency_10 = Nothing
					End With
				End If
				'
				With MvcRecord
                    ' DateValue parses the text using the current culture. Empty or unreadable
                    ' date text throws, which leaves the loop before sqlBatchExecute is reached,
                    ' so no row of the batch is written.
                    .DateUpdated = DateValue(.DateUpdated)
                    ' Blank text in these four fields is replaced by the shared unknown marker, so
                    ' those columns are never inserted empty.
                    If Len(.Model) = 0 Then
                        .Model = DistributionLossSource_Unknown
                    End If
                    If Len(.Version) = 0 Then
                        .Version = DistributionLossSource_Unknown
                    End If
                    If Len(.FirstYearOfManufacture) = 0 Then
                        .FirstYearOfManufacture = DistributionLossSource_Unknown
                    End If
                    If Len(.LastYearOfManufacture) = 0 Then
                        .LastYearOfManufacture = DistributionLossSource_Unknown
                    End If
                    ' Only codes 1, 3 and 4 get a description. Any other code, blank included,
                    ' becomes the unknown marker.
                    If .MainType = "1" Then
                        .MainType = "Mechanical extract (centralised)"
                    ElseIf .MainType = "3" Then
                        .MainType = "Balanced mechanical (heat recovery)"
                    ElseIf .MainType = "4" Then
                        .MainType = "Balanced mechanical (no heat recovery)"
                    Else
                        .MainType = DistributionLossSource_Unknown
                    End If
                    ' IntegralOnly becomes "Yes" for 1 and "No" for 0; anything else becomes the
                    ' unknown marker.
                    If .IntegralOnly = "1" Then
                        .IntegralOnly = "Yes"
                    ElseIf .IntegralOnly = "0" Then
                        .IntegralOnly = "No"
                    Else
                        .IntegralOnly = DistributionLossSource_Unknown
                    End If
                    ' The text produced here also decides, further down, whether the row is
                    ' written at all. Only codes 1 and 2 lead to an insert.
                    If .DuctingType = "1" Then
                        .DuctingType = "Flexible"
                    ElseIf .DuctingType = "2" Then
                        .DuctingType = "Rigid"
                    Else
                        .DuctingType = DistributionLossSource_Unknown
                    End If
                    ' Unlike its neighbours, this mapping has no Else. A code other than 1 or 2,
                    ' blank included, is stored as it came rather than as the unknown marker.
                    If .DuctSize = "1" Then
                        .DuctSize = "125mm diameter or 204mm x 60mm rectangular or larger"
                    ElseIf .DuctSize = "2" Then
                        .DuctSize = "100mm diameter or 100mm x 50mm rectangular"
                    End If
                    ' SummerBypass codes 1, 2 and 3 map to "No", "Optional" and "Yes"; any other
                    ' code becomes the unknown marker.
                    If .SummerBypass = "1" Then
                        .SummerBypass = "No"
                    ElseIf .SummerBypass = "2" Then
                        .SummerBypass = "Optional"
                    ElseIf .SummerBypass = "3" Then
                        .SummerBypass = "Yes"
                    Else
                        .SummerBypass = DistributionLossSource_Unknown
                    End If
                    '
                    If (MvcRecord.DuctingType <> DistributionLossSource_Unknown) Then
                        Dim strTable As String = "991 RdSAP2009-Product_MV_Centralised"
                        Dim strSqlFields As String = Nothing

                        ' The column list must match the value list below one-to-one and in the
                        ' same order. There are 15 header columns plus ten blocks of five, 65 in
                        ' all. Adding a column means inserting it at the same position in both
                        ' lists.
                        strSqlFields = strSqlFields & "ProductCode, "
                        strSqlFields = strSqlFields & "ManufacturerCode, "
                        strSqlFields = strSqlFields & "DateUpdated, "
                        strSqlFields = strSqlFields & "OriginalManufacturer, "
                        strSqlFields = strSqlFields & "Brand, "
                        strSqlFields = strSqlFields & "Model, "
                        strSqlFields = strSqlFields & "Version, "
                        strSqlFields = strSqlFields & "FirstYearOfManufacture, "
                        strSqlFields = strSqlFields & "LastYearOfManufacture, "
                        strSqlFields = strSqlFields & "MainType, "
                        strSqlFields = strSqlFields & "IntegralOnly, "
                        strSqlFields = strSqlFields & "DuctingType, "
                        strSqlFields = strSqlFields & "DuctSize, "
                        strSqlFields = strSqlFields & "SummerBypass, "
                        strSqlFields = strSqlFields & "NoOfTests, "
                        strSqlFields = strSqlFields & "NoOfWetRooms_1, "
                        strSqlFields = strSqlFields & "TestFlowRate_1, "
                        strSqlFields = strSqlFields & "FanSpeedSetting_1, "
                        strSqlFields = strSqlFields & "SFP_1, "
                        strSqlFields = strSqlFields & "HeatExchangerEfficiency_1, "
                        strSqlFields = strSqlFields & "NoOfWetRooms_2, "
                        strSqlFields = strSqlFields & "TestFlowRate_2, "
                        strSqlFields = strSqlFields & "FanSpeedSetting_2, "
                        strSqlFields = strSqlFields & "SFP_2, "
                        strSqlFields = strSqlFields & "HeatExchangerEfficiency_2, "
                        strSqlFields = strSqlFields & "NoOfWetRooms_3, "
                        strSqlFields = strSqlFields & "TestFlowRate_3, "
                        strSqlFields = strSqlFields & "FanSpeedSetting_3, "
                        strSqlFields = strSqlFields & "SFP_3, "
                        strSqlFields = strSqlFields & "HeatExchangerEfficiency_3, "
                        strSqlFields = strSqlFields & "NoOfWetRooms_4, "
                        strSqlFields = strSqlFields & "TestFlowRate_4, "
                        strSqlFields = strSqlFields & "FanSpeedSetting_4, "
                        strSqlFields = strSqlFields & "SFP_4, "
                        strSqlFields = strSqlFields & "HeatExchangerEfficiency_4, "
                        strSqlFields = strSqlFields & "NoOfWetRooms_5, "
                        strSqlFields = strSqlFields & "TestFlowRate_5, "
                        strSqlFields = strSqlFields & "FanSpeedSetting_5, "
                        strSqlFields = strSqlFields & "SFP_5, "
                        strSqlFields = strSqlFields & "HeatExchangerEfficiency_5, "
                        strSqlFields = strSqlFields & "NoOfWetRooms_6, "
                        strSqlFields = strSqlFields & "TestFlowRate_6, "
                        strSqlFields = strSqlFields & "FanSpeedSetting_6, "
                        strSqlFields = strSqlFields & "SFP_6, "
                        strSqlFields = strSqlFields & "HeatExchangerEfficiency_6, "
                        strSqlFields = strSqlFields & "NoOfWetRooms_7, "
                        strSqlFields = strSqlFields & "TestFlowRate_7, "
                        strSqlFields = strSqlFields & "FanSpeedSetting_7, "
                        strSqlFields = strSqlFields & "SFP_7, "
                        strSqlFields = strSqlFields & "HeatExchangerEfficiency_7, "
                        strSqlFields = strSqlFields & "NoOfWetRooms_8, "
                        strSqlFields = strSqlFields & "TestFlowRate_8, "
                        strSqlFields = strSqlFields & "FanSpeedSetting_8, "
                        strSqlFields = strSqlFields & "SFP_8, "
                        strSqlFields = strSqlFields & "HeatExchangerEfficiency_8, "
                        strSqlFields = strSqlFields & "NoOfWetRooms_9, "
                        strSqlFields = strSqlFields & "TestFlowRate_9, "
                        strSqlFields = strSqlFields & "FanSpeedSetting_9, "
                        strSqlFields = strSqlFields & "SFP_9, "
                        strSqlFields = strSqlFields & "HeatExchangerEfficiency_9, "
                        strSqlFields = strSqlFields & "NoOfWetRooms_10, "
                        strSqlFields = strSqlFields & "TestFlowRate_10, "
                        strSqlFields = strSqlFields & "FanSpeedSetting_10, "
                        strSqlFields = strSqlFields & "SFP_10, "
                        ' The final column has no trailing comma, so the list can be placed
                        ' straight into the insert.
                        strSqlFields = strSqlFields & "HeatExchangerEfficiency_10"

                        ' Starting from Nothing works because the & operator treats Nothing as an
                        ' empty string.
                        Dim strSqlValues As String = Nothing

                        ' The two codes are concatenated bare as numbers. Text columns go through
                        ' sqlText and the date goes through sqlTime, and each part is followed by
                        ' a comma except the last.
                        strSqlValues = strSqlValues & .ProductCode & ", "
                        strSqlValues = strSqlValues & .ManufacturerCode & ", "
                        strSqlValues = strSqlValues & sqlTime(.DateUpdated) & ", "
                        strSqlValues = strSqlValues & sqlText(.OriginalManufacturer) & ", "
                        strSqlValues = strSqlValues & sqlText(.Brand) & ", "
                        strSqlValues = strSqlValues & sqlText(.Model) & ", "
                        strSqlValues = strSqlValues & sqlText(.Version) & ", "
                        strSqlValues = strSqlValues & sqlText(.FirstYearOfManufacture) & ", "
                        strSqlValues = strSqlValues & sqlText(.LastYearOfManufacture) & ", "
                        strSqlValues = strSqlValues & sqlText(.MainType) & ", "
                        strSqlValues = strSqlValues & sqlText(.IntegralOnly) & ", "
                        strSqlValues = strSqlValues & sqlText(.DuctingType) & ", "
                        strSqlValues = strSqlValues & sqlText(.DuctSize) & ", "
                        strSqlValues = strSqlValues & sqlText(.SummerBypass) & ", "
                        ' Str always uses a period as the decimal separator, whatever the current
                        ' culture, and adds a leading space to non-negative numbers; 2.5 becomes "
                        ' 2.5". A culture that uses a comma would otherwise split one decimal
                        ' value into two entries of the comma-separated value list.
                        strSqlValues = strSqlValues & Str(.NoOfTests) & ", "
                        strSqlValues = strSqlValues & Str(.NoOfWetRooms_1) & ", "
                        strSqlValues = strSqlValues & Str(.TestFlowRate_1) & ", "
                        strSqlValues = strSqlValues & sqlText(.FanSpeedSetting_1) & ", "
                        strSqlValues = strSqlValues & Str(.SFP_1) & ", "
                        strSqlValues = strSqlValues & Str(.HeatExchangerEfficiency_1) & ", "
                        strSqlValues = strSqlValues & Str(.NoOfWetRooms_2) & ", "
                        strSqlValues = strSqlValues & Str(.TestFlowRate_2) & ", "
                        strSqlValues = strSqlValues & sqlText(.FanSpeedSetting_2) & ", "
                        strSqlValues = strSqlValues & Str(.SFP_2) & ", "
                        strSqlValues = strSqlValues & Str(.HeatExchangerEfficiency_2) & ", "
                        strSqlValues = strSqlValues & Str(.NoOfWetRooms_3) & ", "
                        strSqlValues = strSqlValues & Str(.TestFlowRate_3) & ", "
                        strSqlValues = strSqlValues & sqlText(.FanSpeedSetting_3) & ", "
                        strSqlValues = strSqlValues & Str(.SFP_3) & ", "
                        strSqlValues = strSqlValues & Str(.HeatExchangerEfficiency_3) & ", "
                        strSqlValues = strSqlValues & Str(.NoOfWetRooms_4) & ", "
                        strSqlValues = strSqlValues & Str(.TestFlowRate_4) & ", "
                        strSqlValues = strSqlValues & sqlText(.FanSpeedSetting_4) & ", "
                        strSqlValues = strSqlValues & Str(.SFP_4) & ", "
                        strSqlValues = strSqlValues & Str(.HeatExchangerEfficiency_4) & ", "
                        strSqlValues = strSqlValues & Str(.NoOfWetRooms_5) & ", "
                        strSqlValues = strSqlValues & Str(.TestFlowRate_5) & ", "
                        strSqlValues = strSqlValues & sqlText(.FanSpeedSetting_5) & ", "
                        strSqlValues = strSqlValues & Str(.SFP_5) & ", "
                        strSqlValues = strSqlValues & Str(.HeatExchangerEfficiency_5) & ", "
                        strSqlValues = strSqlValues & Str(.NoOfWetRooms_6) & ", "
                        strSqlValues = strSqlValues & Str(.TestFlowRate_6) & ", "
                        strSqlValues = strSqlValues & sqlText(.FanSpeedSetting_6) & ", "
                        strSqlValues = strSqlValues & Str(.SFP_6) & ", "
                        strSqlValues = strSqlValues & Str(.HeatExchangerEfficiency_6) & ", "
                        strSqlValues = strSqlValues & Str(.NoOfWetRooms_7) & ", "
                        strSqlValues = strSqlValues & Str(.TestFlowRate_7) & ", "
                        strSqlValues = strSqlValues & sqlText(.FanSpeedSetting_7) & ", "
                        strSqlValues = strSqlValues & Str(.SFP_7) & ", "
                        strSqlValues = strSqlValues & Str(.HeatExchangerEfficiency_7) & ", "
                        strSqlValues = strSqlValues & Str(.NoOfWetRooms_8) & ", "
                        strSqlValues = strSqlValues & Str(.TestFlowRate_8) & ", "
                        strSqlValues = strSqlValues & sqlText(.FanSpeedSetting_8) & ", "
                        strSqlValues = strSqlValues & Str(.SFP_8) & ", "
                        strSqlValues = strSqlValues & Str(.HeatExchangerEfficiency_8) & ", "
                        strSqlValues = strSqlValues & Str(.NoOfWetRooms_9) & ", "
                        strSqlValues = strSqlValues & Str(.TestFlowRate_9) & ", "
                        strSqlValues = strSqlValues & sqlText(.FanSpeedSetting_9) & ", "
                        strSqlValues = strSqlValues & Str(.SFP_9) & ", "
                        strSqlValues = strSqlValues & Str(.HeatExchangerEfficiency_9) & ", "
                        strSqlValues = strSqlValues & Str(.NoOfWetRooms_10) & ", "
                        strSqlValues = strSqlValues & Str(.TestFlowRate_10) & ", "
                        strSqlValues = strSqlValues & sqlText(.FanSpeedSetting_10) & ", "
                        strSqlValues = strSqlValues & Str(.SFP_10) & ", "
                        strSqlValues = strSqlValues & Str(.HeatExchangerEfficiency_10)

                        ' The insert joins the batch opened at the start of the function and is
                        ' sent to the database only when the batch is executed after the loop.
                        blnOK = sqlBatchAppend(strTable, strSqlFields, strSqlValues)
                    End If
                End With
            End If

            ' This check runs after every line. A table with no "$" line or end-of-table marker is
            ' therefore read to the end of the stream, and all of its rows are still imported.
            If objReader.EndOfStream Then
                blnFinished = True
            End If
        End While
        '
        blnOK = sqlBatchExecute()
        '
        ImportMVCentralisedTable = blnInData And blnOK
    End Function
    '
    '
    ' MVC
    '
    '


#End Region

End Class
