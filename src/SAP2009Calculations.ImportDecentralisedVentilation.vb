' Imports one table of decentralised mechanical-extract ventilation products from a line-based
' product-database text stream into the SQL layer. A flag-driven loop first finds the table's
' header line by codes at fixed character positions, then treats each later non-blank line that
' does not start with "$" or "#" as one product. Each product is parsed into a single reused
' MVDRecord, its numeric codes are turned into text labels, and it is queued into a SQL batch only
' when its ducting code is recognised. The batch must be opened with sqlBatchCreate before any
' append, and it is executed once after the loop with sqlBatchExecute. Option Compare Text makes
' every "=" string comparison in this file case-insensitive, including the header-code and
' record-marker tests.
Option Compare Text
Imports System.IO
Imports System.Math
Imports System.Globalization
Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface


    ''' <summary>
    ''' Reads forward from the reader's current position until the table ends or the stream runs
    ''' out, so the caller decides where reading starts. The If/ElseIf chain at the top of the loop
    ''' only moves the state flags; the separate row check after it does the parsing. This means the
    ''' line that opens the body is itself parsed as the first product.
    ''' </summary>
    Private Function ImportMVDecentralisedTable(ByVal objReader As StreamReader) As Boolean
        ' Running 1-based field index into the current line. It points at the next unread test
        ' block and advances by four after each block it reads.
        Dim I As Integer
        ' Holds the latest append or execute result. Only the value from sqlBatchExecute survives
        ' to the return statement.
        Dim result As Boolean
        Dim TextLine As String
        Dim RecordID As String
        Dim RecID As String
        Dim ProductDBcols As String
        Dim ProductDBvals As String
        ' Set once the table's header line has been seen. It is never cleared, so a second
        ' matching header later in the stream is not treated as a new start.
        Dim InTable As Boolean
        ' Set by the first qualifying data line after the header. Until then, "$" and "#" lines
        ' and blank lines are passed over without ending the table.
        Dim InBody As Boolean
        ' Acts as the loop's stop flag: setting it True ends the Do Until after the current
        ' iteration finishes.
        Dim InRows As Boolean
        ' One record is reused for every product line. Each row overwrites every field, with
        ' unused test slots set to defaults, so no values carry over from the previous product.
        Dim ProductRecord As MVDRecord

        ' Opens the batch that sqlBatchAppend adds to and sqlBatchExecute runs. It must come
        ' before the loop.
        sqlBatchCreate()
        InTable = False
        InBody = False
        ' For an already-exhausted stream the loop body never runs. Control goes straight to
        ' sqlBatchExecute, and because InBody stays False the function returns False.
        InRows = objReader.EndOfStream
        Do Until InRows
            'ProductCode,ManufacturerCode,DateUpdated,OriginalManufacturer,Brand,Model,Version,FirstYearOfManufacture,LastYearOfManufacture,MainType,DuctingType,NoOfTests,
            'Configuration,TestFlowRate,FanSpeedSetting,SFP
            TextLine = objReader.ReadLine
            ' Fixed-position layout: character 1 is the record marker, characters 2–4 the table
            ' code and 6–8 the subschema code, while character 5 is not examined. Left and Mid
            ' return shorter or empty strings on short or blank lines rather than failing, so
            ' every line can go through these tests.
            RecordID = Left(TextLine, 1)
            Dim TableCode As String = Mid(TextLine, 2, 3)
            Dim SubSchemaCode As String = Mid(TextLine, 6, 3)
            ' The header must match both codes at once. A line with the right table code but
            ' another subschema is skipped, and searching continues.
            If Not InTable And (TableCode = TypeMVD) And (SubSchemaCode = FormatMVD) Then
                InTable = True
            ElseIf InTable And (Not InBody) And (Not (RecordID = "$")) And (Not (RecordID = "#")) And (Len(TextLine) > 0) Then
                InBody = True
            ElseIf InTable And InBody And (RecordID = "$") Then
                InRows = True
            ElseIf InTable And (Contains(TextLine, LineEOT) Or Contains(TextLine, LineEOTalt)) Then
                InRows = True
            End If
            ' A line is parsed only when the table and body have both been entered and the line is
            ' non-empty and not a "$" or "#" line.
            If InTable And InBody And
                Not (RecordID = "$") And
                Not (RecordID = "#") And (Len(TextLine) > 0) Then
                ' Val reads a leading number and returns 0 for empty or non-numeric text. A
                ' missing code therefore becomes 0 rather than raising an error.
                ProductRecord.ProductCode = Val(GetProductDatabaseField(TextLine, 1))
                ProductRecord.ManufacturerCode = Val(GetProductDatabaseField(TextLine, 2))
                ProductRecord.DateUpdated = GetProductDatabaseField(TextLine, 3)
                ProductRecord.OriginalManufacturer = GetProductDatabaseField(TextLine, 4)
                ProductRecord.Brand = GetProductDatabaseField(TextLine, 5)
                ProductRecord.Model = GetProductDatabaseField(TextLine, 6)
                ProductRecord.Version = GetProductDatabaseField(TextLine, 7)
                ProductRecord.FirstYearOfManufacture = GetProductDatabaseField(TextLine, 8)
                ProductRecord.LastYearOfManufacture = GetProductDatabaseField(TextLine, 9)
                ProductRecord.MainType = GetProductDatabaseField(TextLine, 10)
                ProductRecord.DuctingType = GetProductDatabaseField(TextLine, 11)
                ProductRecord.NoOfTests = Val(GetProductDatabaseField(TextLine, 12))
                ' Fields 1–12 are fixed, so the first test block starts at field 13. Each block is
                ' four fields: configuration, flow rate, fan speed setting and SFP.
                I = 13
                If (ProductRecord.NoOfTests >= 1) Then
                    ProductRecord.Configuration_1 = GetProductDatabaseField(TextLine, I + 0)
                    ProductRecord.TestFlowRate_1 = Val(GetProductDatabaseField(TextLine, I + 1))
                    ProductRecord.FanSpeedSetting_1 = GetProductDatabaseField(TextLine, I + 2)
                    ProductRecord.SFP_1 = Val(GetProductDatabaseField(TextLine, I + 3))
                    I = I + 4
                Else
                    ' Default for an untested slot. Because the configuration 0 matches none of
                    ' the codes "1"–"6" below, it is later stored as "None".
                    ProductRecord.Configuration_1 = 0
                    ProductRecord.TestFlowRate_1 = 0
                    ProductRecord.FanSpeedSetting_1 = vbNullString
                    ProductRecord.SFP_1 = 0
                End If
                If (ProductRecord.NoOfTests >= 2) Then
                    ProductRecord.Configuration_2 = GetProductDatabaseField(TextLine, I + 0)
                    ProductRecord.TestFlowRate_2 = Val(GetProductDatabaseField(TextLine, I + 1))
                    ProductRecord.FanSpeedSetting_2 = GetProductDatabaseField(TextLine, I + 2)
                    ProductRecord.SFP_2 = Val(GetProductDatabaseField(TextLine, I + 3))
                    I = I + 4
                Else
                    ProductRecord.Configuration_2 = 0
                    ProductRecord.TestFlowRate_2 = 0
                    ProductRecord.FanSpeedSetting_2 = vbNullString
                    ProductRecord.SFP_2 = 0
                End If
                If (ProductRecord.NoOfTests >= 3) Then
                    ProductRecord.Configuration_3 = GetProductDatabaseField(TextLine, I + 0)
                    ProductRecord.TestFlowRate_3 = Val(GetProductDatabaseField(TextLine, I + 1))
                    ProductRecord.FanSpeedSetting_3 = GetProductDatabaseField(TextLine, I + 2)
                    ProductRecord.SFP_3 = Val(GetProductDatabaseField(TextLine, I + 3))
                    I = I + 4
                Else
                    ProductRecord.Configuration_3 = 0
                    ProductRecord.TestFlowRate_3 = 0
                    ProductRecord.FanSpeedSetting_3 = vbNullString
                    ProductRecord.SFP_3 = 0
                End If
                If (ProductRecord.NoOfTests >= 4) Then
                    ProductRecord.Configuration_4 = GetProductDatabaseField(TextLine, I + 0)
                    ProductRecord.TestFlowRate_4 = Val(GetProductDatabaseField(TextLine, I + 1))
                    ProductRecord.FanSpeedSetting_4 = GetProductDatabaseField(TextLine, I + 2)
                    ProductRecord.SFP_4 = Val(GetProductDatabaseField(TextLine, I + 3))
                    I = I + 4
                Else
                    ProductRecord.Configuration_4 = 0
                    ProductRecord.TestFlowRate_4 = 0
                    ProductRecord.FanSpeedSetting_4 = vbNullString
                    ProductRecord.SFP_4 = 0
                End If
                If (ProductRecord.NoOfTests >= 5) Then
                    ProductRecord.Configuration_5 = GetProductDatabaseField(TextLine, I + 0)
                    ProductRecord.TestFlowRate_5 = Val(GetProductDatabaseField(TextLine, I + 1))
                    ProductRecord.FanSpeedSetting_5 = GetProductDatabaseField(TextLine, I + 2)
                    ProductRecord.SFP_5 = Val(GetProductDatabaseField(TextLine, I + 3))
                    I = I + 4
                Else
                    ProductRecord.Configuration_5 = 0
                    ProductRecord.TestFlowRate_5 = 0
                    ProductRecord.FanSpeedSetting_5 = vbNullString
                    ProductRecord.SFP_5 = 0
                End If
                If (ProductRecord.NoOfTests >= 6) Then
                    ProductRecord.Configuration_6 = GetProductDatabaseField(TextLine, I + 0)
                    ProductRecord.TestFlowRate_6 = Val(GetProductDatabaseField(TextLine, I + 1))
                    ProductRecord.FanSpeedSetting_6 = GetProductDatabaseField(TextLine, I + 2)
                    ProductRecord.SFP_6 = Val(GetProductDatabaseField(TextLine, I + 3))
                    I = I + 4
                Else
                    ProductRecord.Configuration_6 = 0
                    ProductRecord.TestFlowRate_6 = 0
                    ProductRecord.FanSpeedSetting_6 = vbNullString
                    ProductRecord.SFP_6 = 0
                End If
                If (ProductRecord.NoOfTests >= 7) Then
                    ProductRecord.Configuration_7 = GetProductDatabaseField(TextLine, I + 0)
                    ProductRecord.TestFlowRate_7 = Val(GetProductDatabaseField(TextLine, I + 1))
                    ProductRecord.FanSpeedSetting_7 = GetProductDatabaseField(TextLine, I + 2)
                    ProductRecord.SFP_7 = Val(GetProductDatabaseField(TextLine, I + 3))
                    I = I + 4
                Else
                    ProductRecord.Configuration_7 = 0
                    ProductRecord.TestFlowRate_7 = 0
                    ProductRecord.FanSpeedSetting_7 = vbNullString
                    ProductRecord.SFP_7 = 0
                End If
                If (ProductRecord.NoOfTests >= 8) Then
                    ProductRecord.Configuration_8 = GetProductDatabaseField(TextLine, I + 0)
                    ProductRecord.TestFlowRate_8 = Val(GetProductDatabaseField(TextLine, I + 1))
                    ProductRecord.FanSpeedSetting_8 = GetProductDatabaseField(TextLine, I + 2)
                    ProductRecord.SFP_8 = Val(GetProductDatabaseField(TextLine, I + 3))
                    I = I + 4
                Else
                    ProductRecord.Configuration_8 = 0
                    ProductRecord.TestFlowRate_8 = 0
                    ProductRecord.FanSpeedSetting_8 = vbNullString
                    ProductRecord.SFP_8 = 0
                End If
                If (ProductRecord.NoOfTests >= 9) Then
                    ProductRecord.Configuration_9 = GetProductDatabaseField(TextLine, I + 0)
                    ProductRecord.TestFlowRate_9 = Val(GetProductDatabaseField(TextLine, I + 1))
                    ProductRecord.FanSpeedSetting_9 = GetProductDatabaseField(TextLine, I + 2)
                    ProductRecord.SFP_9 = Val(GetProductDatabaseField(TextLine, I + 3))
                    I = I + 4
                Else
                    ProductRecord.Configuration_9 = 0
                    ProductRecord.TestFlowRate_9 = 0
                    ProductRecord.FanSpeedSetting_9 = vbNullString
                    ProductRecord.SFP_9 = 0
                End If
                ' The tenth slot is the last one, so at most fields 13–52 are read. A NoOfTests
                ' above 10 is still stored unchanged, but any later blocks on the line are
                ' ignored.
                If (ProductRecord.NoOfTests >= 10) Then
                    ProductRecord.Configuration_10 = GetProductDatabaseField(TextLine, I + 0)
                    ProductRecord.TestFlowRate_10 = Val(GetProductDatabaseField(TextLine, I + 1))
                    ProductRecord.FanSpeedSetting_10 = GetProductDatabaseField(TextLine, I + 2)
                    ProductRecord.SFP_10 = Val(GetProductDatabaseField(TextLine, I + 3))
                    I = I + 4
                Else
                    ProductRecord.Configuration_10 = 0
                    ProductRecord.TestFlowRate_10 = 0
                    ProductRecord.FanSpeedSetting_10 = vbNullString
                    ProductRecord.SFP_10 = 0
                End If
                ' DateValue turns the raw text into a date with no time part. Text it cannot read
                ' as a date raises an exception that this function does not catch, so the loop
                ' stops and the batch is never executed.
                ProductRecord.DateUpdated = DateValue(ProductRecord.DateUpdated)

                ' Empty descriptive fields are replaced with DistributionLossSource_Unknown so
                ' that no empty strings are written for them.
                If Len(ProductRecord.Model) = 0 Then ProductRecord.Model = DistributionLossSource_Unknown
                If Len(ProductRecord.Version) = 0 Then ProductRecord.Version = DistributionLossSource_Unknown
                If Len(ProductRecord.FirstYearOfManufacture) = 0 Then ProductRecord.FirstYearOfManufacture = DistributionLossSource_Unknown
                If Len(ProductRecord.LastYearOfManufacture) = 0 Then ProductRecord.LastYearOfManufacture = DistributionLossSource_Unknown

                ' Only main-type code "2" gets a label. Any other code, including an empty field,
                ' becomes DistributionLossSource_Unknown; this does not stop the product from
                ' being queued.
                If (ProductRecord.MainType = "2") Then
                    ProductRecord.MainType = "Mechanical extract (decentralised)"
                Else
                    ProductRecord.MainType = DistributionLossSource_Unknown
                End If
                ' Ducting code "1" maps to Flexible and "2" to Rigid, and anything else becomes
                ' DistributionLossSource_Unknown. That last result is what the insert filter
                ' further down tests.
                If ProductRecord.DuctingType = "1" Then
                    ProductRecord.DuctingType = "Flexible"
                ElseIf ProductRecord.DuctingType = "2" Then
                    ProductRecord.DuctingType = "Rigid"
                Else
                    ProductRecord.DuctingType = DistributionLossSource_Unknown
                End If
                ' V1–V10 hold each slot's raw configuration code, so that the slot field can be
                ' overwritten with its label in the same step.
                Dim V1 As String
                Dim V2 As String
                Dim V3 As String
                Dim V4 As String
                Dim V5 As String
                Dim V6 As String
                Dim V7 As String
                Dim V8 As String
                Dim V9 As String
                Dim V10 As String
                ' Every slot uses the same six-entry table. Codes "1"–"6" map to in-room, in-duct
                ' or through-wall fans for a kitchen or other wet room; anything else, including
                ' the 0 default, becomes "None".
                V1 = ProductRecord.Configuration_1
                If V1 = "1" Then
                    ProductRecord.Configuration_1 = "In-room fan, kitchen"
                ElseIf V1 = "2" Then
                    ProductRecord.Configuration_1 = "In-room fan, other wet room"
                ElseIf V1 = "3" Then
                    ProductRecord.Configuration_1 = "In-duct fan, kitchen"
                ElseIf V1 = "4" Then
                    ProductRecord.Configuration_1 = "In-duct fan, other wet room"
                ElseIf V1 = "5" Then
                    ProductRecord.Configuration_1 = "Through-wall fan, kitchen"
                ElseIf V1 = "6" Then
                    ProductRecord.Configuration_1 = "Through-wall fan, other wet room"
                Else
                    ProductRecord.Configuration_1 = "None"
                End If
                V2 = ProductRecord.Configuration_2
                If V2 = "1" Then
                    ProductRecord.Configuration_2 = "In-room fan, kitchen"
                ElseIf V2 = "2" Then
                    ProductRecord.Configuration_2 = "In-room fan, other wet room"
                ElseIf V2 = "3" Then
                    ProductRecord.Configuration_2 = "In-duct fan, kitchen"
                ElseIf V2 = "4" Then
                    ProductRecord.Configuration_2 = "In-duct fan, other wet room"
                ElseIf V2 = "5" Then
                    ProductRecord.Configuration_2 = "Through-wall fan, kitchen"
                ElseIf V2 = "6" Then
                    ProductRecord.Configuration_2 = "Through-wall fan, other wet room"
                Else
                    ProductRecord.Configuration_2 = "None"
                End If
                V3 = ProductRecord.Configuration_3
                If V3 = "1" Then
                    ProductRecord.Configuration_3 = "In-room fan, kitchen"
                ElseIf V3 = "2" Then
                    ProductRecord.Configuration_3 = "In-room fan, other wet room"
                ElseIf V3 = "3" Then
                    ProductRecord.Configuration_3 = "In-duct fan, kitchen"
                ElseIf V3 = "4" Then
                    ProductRecord.Configuration_3 = "In-duct fan, other wet room"
                ElseIf V3 = "5" Then
                    ProductRecord.Configuration_3 = "Through-wall fan, kitchen"
                ElseIf V3 = "6" Then
                    ProductRecord.Configuration_3 = "Through-wall fan, other wet room"
                Else
                    ProductRecord.Configuration_3 = "None"
                End If
                V4 = ProductRecord.Configuration_4
                If V4 = "1" Then
                    ProductRecord.Configuration_4 = "In-room fan, kitchen"
                ElseIf V4 = "2" Then
                    ProductRecord.Configuration_4 = "In-room fan, other wet room"
                ElseIf V4 = "3" Then
                    ProductRecord.Configuration_4 = "In-duct fan, kitchen"
                ElseIf V4 = "4" Then
                    ProductRecord.Configuration_4 = "In-duct fan, other wet room"
                ElseIf V4 = "5" Then
                    ProductRecord.Configuration_4 = "Through-wall fan, kitchen"
                ElseIf V4 = "6" Then
                    ProductRecord.Configuration_4 = "Through-wall fan, other wet room"
                Else
                    ProductRecord.Configuration_4 = "None"
                End If
                V5 = ProductRecord.Configuration_5
                If V5 = "1" Then
                    ProductRecord.Configuration_5 = "In-room fan, kitchen"
                ElseIf V5 = "2" Then
                    ProductRecord.Configuration_5 = "In-room fan, other wet room"
                ElseIf V5 = "3" Then
                    ProductRecord.Configuration_5 = "In-duct fan, kitchen"
                ElseIf V5 = "4" Then
                    ProductRecord.Configuration_5 = "In-duct fan, other wet room"
                ElseIf V5 = "5" Then
                    ProductRecord.Configuration_5 = "Through-wall fan, kitchen"
                ElseIf V5 = "6" Then
                    ProductRecord.Configuration_5 = "Through-wall fan, other wet room"
                Else
                    ProductRecord.Configuration_5 = "None"
                End If
                V6 = ProductRecord.Configuration_6
                If V6 = "1" Then
                    ProductRecord.Configuration_6 = "In-room fan, kitchen"
                ElseIf V6 = "2" Then
                    ProductRecord.Configuration_6 = "In-room fan, other wet room"
                ElseIf V6 = "3" Then
                    ProductRecord.Configuration_6 = "In-duct fan, kitchen"
                ElseIf V6 = "4" Then
                    ProductRecord.Configuration_6 = "In-duct fan, other wet room"
                ElseIf V6 = "5" Then
                    ProductRecord.Configuration_6 = "Through-wall fan, kitchen"
                ElseIf V6 = "6" Then
                    ProductRecord.Configuration_6 = "Through-wall fan, other wet room"
                Else
                    ProductRecord.Configuration_6 = "None"
                End If
                V7 = ProductRecord.Configuration_7
                If V7 = "1" Then
                    ProductRecord.Configuration_7 = "In-room fan, kitchen"
                ElseIf V7 = "2" Then
                    ProductRecord.Configuration_7 = "In-room fan, other wet room"
                ElseIf V7 = "3" Then
                    ProductRecord.Configuration_7 = "In-duct fan, kitchen"
                ElseIf V7 = "4" Then
                    ProductRecord.Configuration_7 = "In-duct fan, other wet room"
                ElseIf V7 = "5" Then
                    ProductRecord.Configuration_7 = "Through-wall fan, kitchen"
                ElseIf V7 = "6" Then
                    ProductRecord.Configuration_7 = "Through-wall fan, other wet room"
                Else
                    ProductRecord.Configuration_7 = "None"
                End If
                V8 = ProductRecord.Configuration_8
                If V8 = "1" Then
                    ProductRecord.Configuration_8 = "In-room fan, kitchen"
                ElseIf V8 = "2" Then
                    ProductRecord.Configuration_8 = "In-room fan, other wet room"
                ElseIf V8 = "3" Then
                    ProductRecord.Configuration_8 = "In-duct fan, kitchen"
                ElseIf V8 = "4" Then
                    ProductRecord.Configuration_8 = "In-duct fan, other wet room"
                ElseIf V8 = "5" Then
                    ProductRecord.Configuration_8 = "Through-wall fan, kitchen"
                ElseIf V8 = "6" Then
                    ProductRecord.Configuration_8 = "Through-wall fan, other wet room"
                Else
                    ProductRecord.Configuration_8 = "None"
                End If
                V9 = ProductRecord.Configuration_9
                If V9 = "1" Then
                    ProductRecord.Configuration_9 = "In-room fan, kitchen"
                ElseIf V9 = "2" Then
                    ProductRecord.Configuration_9 = "In-room fan, other wet room"
                ElseIf V9 = "3" Then
                    ProductRecord.Configuration_9 = "In-duct fan, kitchen"
                ElseIf V9 = "4" Then
                    ProductRecord.Configuration_9 = "In-duct fan, other wet room"
                ElseIf V9 = "5" Then
                    ProductRecord.Configuration_9 = "Through-wall fan, kitchen"
                ElseIf V9 = "6" Then
                    ProductRecord.Configuration_9 = "Through-wall fan, other wet room"
                Else
                    ProductRecord.Configuration_9 = "None"
                End If
                ' The last slot is mapped the same way as the others. After this step, every
                ' configuration field holds a label instead of a code.
                V10 = ProductRecord.Configuration_10
                If V10 = "1" Then
                    ProductRecord.Configuration_10 = "In-room fan, kitchen"
                ElseIf V10 = "2" Then
                    ProductRecord.Configuration_10 = "In-room fan, other wet room"
                ElseIf V10 = "3" Then
                    ProductRecord.Configuration_10 = "In-duct fan, kitchen"
                ElseIf V10 = "4" Then
                    ProductRecord.Configuration_10 = "In-duct fan, other wet room"
                ElseIf V10 = "5" Then
                    ProductRecord.Configuration_10 = "Through-wall fan, kitchen"
                ElseIf V10 = "6" Then
                    ProductRecord.Configuration_10 = "Through-wall fan, other wet room"
                Else
                    ProductRecord.Configuration_10 = "None"
                End If

                ' Only products with a recognised ducting type are queued. For example, a line
                ' with ducting code "3" is fully parsed but produces no row; an unknown main type
                ' alone does not block the insert.
                If ProductRecord.DuctingType <> DistributionLossSource_Unknown Then
                    ' The same identifier goes with every append made by this importer.
                    RecID = "991 RdSAP2009-Product_MV_Decentralised"

                    ' The column list has 52 names: 12 fixed fields and then four per test slot
                    ' for ten slots. It must stay in the same order and count as the value list
                    ' built below.
                    ProductDBcols = vbNullString
                    ProductDBcols = ProductDBcols & "ProductCode, "
                    ProductDBcols = ProductDBcols & "ManufacturerCode, "
                    ProductDBcols = ProductDBcols & "DateUpdated, "
                    ProductDBcols = ProductDBcols & "OriginalManufacturer, "
                    ProductDBcols = ProductDBcols & "Brand, "
                    ProductDBcols = ProductDBcols & "Model, "
                    ProductDBcols = ProductDBcols & "Version, "
                    ProductDBcols = ProductDBcols & "FirstYearOfManufacture, "
                    ProductDBcols = ProductDBcols & "LastYearOfManufacture, "
                    ProductDBcols = ProductDBcols & "MainType, "
                    ProductDBcols = ProductDBcols & "DuctingType, "
                    ProductDBcols = ProductDBcols & "NoOfTests, "
                    ProductDBcols = ProductDBcols & "Configuration_1, "
                    ProductDBcols = ProductDBcols & "TestFlowRate_1, "
                    ProductDBcols = ProductDBcols & "FanSpeedSetting_1, "
                    ProductDBcols = ProductDBcols & "SFP_1, "
                    ProductDBcols = ProductDBcols & "Configuration_2, "
                    ProductDBcols = ProductDBcols & "TestFlowRate_2, "
                    ProductDBcols = ProductDBcols & "FanSpeedSetting_2, "
                    ProductDBcols = ProductDBcols & "SFP_2, "
                    ProductDBcols = ProductDBcols & "Configuration_3, "
                    ProductDBcols = ProductDBcols & "TestFlowRate_3, "
                    ProductDBcols = ProductDBcols & "FanSpeedSetting_3, "
                    ProductDBcols = ProductDBcols & "SFP_3, "
                    ProductDBcols = ProductDBcols & "Configuration_4, "
                    ProductDBcols = ProductDBcols & "TestFlowRate_4, "
                    ProductDBcols = ProductDBcols & "FanSpeedSetting_4, "
                    ProductDBcols = ProductDBcols & "SFP_4, "
                    ProductDBcols = ProductDBcols & "Configuration_5, "
                    ProductDBcols = ProductDBcols & "TestFlowRate_5, "
                    ProductDBcols = ProductDBcols & "FanSpeedSetting_5, "
                    ProductDBcols = ProductDBcols & "SFP_5, "
                    ProductDBcols = ProductDBcols & "Configuration_6, "
                    ProductDBcols = ProductDBcols & "TestFlowRate_6, "
                    ProductDBcols = ProductDBcols & "FanSpeedSetting_6, "
                    ProductDBcols = ProductDBcols & "SFP_6, "
                    ProductDBcols = ProductDBcols & "Configuration_7, "
                    ProductDBcols = ProductDBcols & "TestFlowRate_7, "
                    ProductDBcols = ProductDBcols & "FanSpeedSetting_7, "
                    ProductDBcols = ProductDBcols & "SFP_7, "
                    ProductDBcols = ProductDBcols & "Configuration_8, "
                    ProductDBcols = ProductDBcols & "TestFlowRate_8, "
                    ProductDBcols = ProductDBcols & "FanSpeedSetting_8, "
                    ProductDBcols = ProductDBcols & "SFP_8, "
                    ProductDBcols = ProductDBcols & "Configuration_9, "
                    ProductDBcols = ProductDBcols & "TestFlowRate_9, "
                    ProductDBcols = ProductDBcols & "FanSpeedSetting_9, "
                    ProductDBcols = ProductDBcols & "SFP_9, "
                    ProductDBcols = ProductDBcols & "Configuration_10, "
                    ProductDBcols = ProductDBcols & "TestFlowRate_10, "
                    ProductDBcols = ProductDBcols & "FanSpeedSetting_10, "
                    ProductDBcols = ProductDBcols & "SFP_10"

                    ' Values are joined with ", " in column order. Text goes through SqlText, the
                    ' date through SqlTime, and integer codes are written bare.
                    ProductDBvals = vbNullString
                    ProductDBvals = ProductDBvals & ProductRecord.ProductCode & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.ManufacturerCode & ", "
                    ' DateUpdated already holds the value converted by DateValue above, so SqlTime
                    ' receives a date and not the raw field text.
                    ProductDBvals = ProductDBvals & SqlTime(ProductRecord.DateUpdated) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.OriginalManufacturer) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.Brand) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.Model) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.Version) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.FirstYearOfManufacture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.LastYearOfManufacture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.MainType) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.DuctingType) & ", "
                    ' The raw test count is stored, even when it is above ten or when fewer blocks
                    ' were actually read.
                    ProductDBvals = ProductDBvals & ProductRecord.NoOfTests & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.Configuration_1) & ", "
                    ' Flow rates and SFPs are written with the invariant culture, so the decimal
                    ' separator is always a point. On a comma-decimal locale, 0.35 would otherwise
                    ' become "0,35" and split into two entries of this comma-separated value list.
                    ProductDBvals = ProductDBvals & ProductRecord.TestFlowRate_1.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.FanSpeedSetting_1) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.SFP_1.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.Configuration_2) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.TestFlowRate_2.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.FanSpeedSetting_2) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.SFP_2.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.Configuration_3) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.TestFlowRate_3.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.FanSpeedSetting_3) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.SFP_3.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.Configuration_4) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.TestFlowRate_4.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.FanSpeedSetting_4) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.SFP_4.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.Configuration_5) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.TestFlowRate_5.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.FanSpeedSetting_5) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.SFP_5.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.Configuration_6) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.TestFlowRate_6.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.FanSpeedSetting_6) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.SFP_6.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.Configuration_7) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.TestFlowRate_7.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.FanSpeedSetting_7) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.SFP_7.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.Configuration_8) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.TestFlowRate_8.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.FanSpeedSetting_8) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.SFP_8.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.Configuration_9) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.TestFlowRate_9.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.FanSpeedSetting_9) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.SFP_9.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.Configuration_10) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.TestFlowRate_10.ToString(CultureInfo.InvariantCulture) & ", "
                    ProductDBvals = ProductDBvals & SqlText(ProductRecord.FanSpeedSetting_10) & ", "
                    ProductDBvals = ProductDBvals & ProductRecord.SFP_10.ToString(CultureInfo.InvariantCulture)

                    ' Each append's result is overwritten by the next append and finally by
                    ' sqlBatchExecute. A failed append therefore does not stop the loop.
                    result = sqlBatchAppend(RecID, ProductDBcols, ProductDBvals)
                End If
            End If
            ' Ends the loop when the data runs out, even when no "$" line or end-of-table marker
            ' was found. Rows queued so far are still executed.
            If objReader.EndOfStream Then
                InRows = True
            End If
        Loop
        ' Runs once after the loop, whether or not any product was appended and even when the
        ' table header was never found.
        result = sqlBatchExecute()
        ' True means a body line was reached after the header and the batch succeeded. It does not
        ' mean any product was queued. A stream without the table, or an empty stream, gives
        ' False.
        Return InBody And result
    End Function

End Class
