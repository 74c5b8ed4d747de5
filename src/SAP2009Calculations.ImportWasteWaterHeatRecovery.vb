Option Compare Text

Imports System.IO

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    'keys for ColumnIndex

    '***********************************************************************************
    Private Function ImportWWHRSTable(ByVal objReader As StreamReader, _
                                       ByVal fIllustrative As Boolean _
                                       ) As Boolean
        '**********************************************************
        'Generic import cell record;
        'Reads from opened table the Product Index table IF FOUND
        'if NOT FOUND, return is false and reader is returned to where called from
        'if FOUND, reads all the available lines and extracts into database
        'updates containing function commitSqlBatch
        'Returns true if success
        '***********************************************************

        'Terms in the record XML documwent: Format EXCLUSIVE

        'Extracts = ProductCode as long
        '           ManufacturerCode as long
        '           Brand as string
        '           Model as string
        '           Description as string for display as selector for database match
        '           Datebuilt as Date
        '           ExtensionCode as string
        '           ExtensionDescription as string


        'Terms in the record ELSEWHERE: structure for compiling, manipulating and extracting data
        'Lines of data in XML are fixed with of PAGEWIDTH;
        'TABLE   = a set of lines bounded by start and end TYPE line
        'RECORD  = a line of table data starting with IDENTIFICATION
        'KEYS    = fixed string in table used to declare court of step
        'COLUMNS = column as read into datatable being a string of length COLUMNWIDTH;
        'FIELD   = a subtring of CELL;

        'this version combines type and format within extractlinedata call
        'this version also uses sqlBatchExecute() for add and append, addDatabaseRecord and deleteDatabaseRecordSafe
        Dim fStarted As Boolean
        Dim fTypeUnknown As Boolean
        Dim strLine As String
        Dim strCode As String
        Dim strType As String
        Dim strFormat As String
        Dim strName As String
        Dim strFieldList As String
        Dim strValueList As String

        'Value equivalents of CELLS in record
        Dim WWHRSProduct As WWHRSRecord
        Dim ReturnValue As Boolean
        Dim fBatchOK As Boolean = True

        Dim FieldOffset As Integer = 0 'offset to shift fields in WWCS and WWHRS tables to accommodate 'ProductType' for Ildus entries

        'negative line loop for end of file
        'positive line loop for next table
        ReturnValue = False
        ' Illustrative lines carry an extra ProductType column at field 3, so every later field
        ' moves one place right. DateUpdated is field 3 in the real table and field 4 in the
        ' illustrative one.
        FieldOffset = CInt(IIf(fIllustrative, 1, 0)) 'Illustrative have ProductType value
        ' The batch is opened once and executed once after the loop, even when no rows were
        ' appended.
        sqlBatchCreate()

        fStarted = False
        fTypeUnknown = False

        ' An empty stream skips the loop, so the function returns False.
        Dim fEndOfFile As Boolean = objReader.EndOfStream
        Do Until fEndOfFile

            'reads the line and extracts
            'a line is recognised as start of field with KEYB

            strLine = objReader.ReadLine
            strCode = Left(strLine, 1)

            'nb REQUIRES fStarted=True unless spelling in code error
            strType = Mid(strLine, 2, 3)
            ' For a header such as "$351 451", strType is "351" and strFormat is "451". A shorter
            ' line yields a shorter or empty string, which never matches.
            strFormat = Mid(strLine, 6, 3)
            'not sure if Short or a Long Table needs to be identified - 351 & 352 file content appears to be the same...

            'check for Type 351 and Format 451
            If Not fStarted And Not fIllustrative And strType = TypeWWHRS And strFormat = FormatWWHRS Then
                ' Only the header of the requested variant starts the table. Lines before it, and
                ' a header of the other variant, are ignored.
                fStarted = True

                'check for Type 352 and Format 452
            ElseIf Not fStarted And fIllustrative And strType = TypeWWHRSI And strFormat = FormatWWHRSI Then
                fStarted = True

                'check for KEYB within a file
            ElseIf fStarted And Not fTypeUnknown And strCode <> "$" And strCode <> "#" And Len(strLine) > 0 Then
                ' The first line after the header that does not start with "$" or "#" marks the
                ' start of data. It is extracted in this same pass because the extraction test
                ' below runs after this flag is set.
                fTypeUnknown = True

            ElseIf fStarted And fTypeUnknown And strCode = "$" Then
                ' The next "$" line after data ends the table. That line has already been read, so
                ' it is consumed here.
                fEndOfFile = True
            ElseIf fStarted And (Contains(strLine, LineEOT) Or Contains(strLine, LineEOTalt)) Then
                ' Matching end-of-table text stops the import even before any data line has been
                ' read.
                fEndOfFile = True

            End If
            'check for KEYB within a file
            If fStarted And fTypeUnknown And strCode <> "$" And strCode <> "#" And Len(strLine) > 0 Then

                'continue with extraction here
                'populate WWHRSProduct getting values from the recordArray
                'WWHRS Tables have a differing number of columns in the 'original' and 'illustrative' versions and populates accordingly

                WWHRSProduct.ProductCode = CLng(Val(GetProductDatabaseField(strLine, 1)))
                ' Val turns empty or non-numeric text into 0 and always reads "." as the decimal
                ' point. CLng raises OverflowException beyond the Long range.
                WWHRSProduct.ManufacturerCode = CLng(Val(GetProductDatabaseField(strLine, 2)))
                WWHRSProduct.ProductType = CStr(IIf(fIllustrative, GetProductDatabaseField(strLine, 3), Nothing))
                WWHRSProduct.DateUpdated = GetProductDatabaseField(strLine, FieldOffset + 3)
                WWHRSProduct.OriginalManufacturer = GetProductDatabaseField(strLine, FieldOffset + 4)
                WWHRSProduct.Brand = GetProductDatabaseField(strLine, FieldOffset + 5)
                WWHRSProduct.Model = GetProductDatabaseField(strLine, FieldOffset + 6)
                WWHRSProduct.Version = GetProductDatabaseField(strLine, FieldOffset + 7)
                WWHRSProduct.FirstYearOfManufacture = GetProductDatabaseField(strLine, FieldOffset + 8)
                WWHRSProduct.LastYearOfManufacture = GetProductDatabaseField(strLine, FieldOffset + 9)
                WWHRSProduct.Efficiency = Val(GetProductDatabaseField(strLine, FieldOffset + 10))
                WWHRSProduct.Factor = Val(GetProductDatabaseField(strLine, FieldOffset + 11))

                'extract is done before check for 'active' tests to ensure that pointer in file read is always in the right place
                'Ildus entry, empty value, and values not from table but by formula or table (according to data provider )

                If WWHRSProduct.ProductType = "0" Then
                    ' Only "0" maps to "Actual"; any other value, including empty, becomes
                    ' "Illustrative".
                    WWHRSProduct.ProductType = "Actual"
                Else
                    WWHRSProduct.ProductType = "Illustrative" 'Illustrative
                End If
                ' DateValue raises InvalidCastException for an empty or unparsable date, which
                ' leaves this function before the batch is executed.
                WWHRSProduct.DateUpdated = DateValue(WWHRSProduct.DateUpdated)
                If Len(WWHRSProduct.Model) = 0 Then WWHRSProduct.Model = DistributionLossSource_Unknown
                If Len(WWHRSProduct.Version) = 0 Then WWHRSProduct.Version = DistributionLossSource_Unknown
                If Len(WWHRSProduct.FirstYearOfManufacture) = 0 Then WWHRSProduct.FirstYearOfManufacture = DistributionLossSource_Unknown
                If Len(WWHRSProduct.LastYearOfManufacture) = 0 Then WWHRSProduct.LastYearOfManufacture = DistributionLossSource_Unknown

                'set fieldwriting commands from productCode
                'and write the record to sqlbatch
                'set two command strings and execute sql batch

                strName = IIf(fIllustrative, "991 RdSAP2009-Product_WWHRS_I", "991 RdSAP2009-Product_WWHRS")
                ' Field order must match the order of strValueList below, including the
                ' conditional ProductType entry.
                strFieldList = Nothing
                strFieldList += "ProductCode" & ", "
                strFieldList += "ManufacturerCode" & ", "
                If fIllustrative Then strFieldList += "ProductType" & ", "
                strFieldList += "DateUpdated" & ", "
                strFieldList += "OriginalManufacturer" & ", "
                strFieldList += "Brand" & ", "
                strFieldList += "Model" & ", "
                strFieldList += "Version" & ", "
                strFieldList += "FirstYearOfManufacture" & ", "
                strFieldList += "LastYearOfManufacture" & ", "
                strFieldList += "Efficiency" & ", "
                strFieldList += "Factor"

                strValueList = Nothing
                strValueList += WWHRSProduct.ProductCode & ", "
                strValueList += WWHRSProduct.ManufacturerCode & ", "
                ' ProductType is written only for illustrative tables, matching its conditional
                ' field name.
                If fIllustrative Then strValueList += sqlText(WWHRSProduct.ProductType) & ", "
                strValueList += sqlTime(WWHRSProduct.DateUpdated) & ", "
                strValueList += sqlText(WWHRSProduct.OriginalManufacturer) & ", "
                strValueList += sqlText(WWHRSProduct.Brand) & ", "
                strValueList += sqlText(WWHRSProduct.Model) & ", "
                strValueList += sqlText(WWHRSProduct.Version) & ", "
                strValueList += sqlText(WWHRSProduct.FirstYearOfManufacture) & ", "
                strValueList += sqlText(WWHRSProduct.LastYearOfManufacture) & ", "
                strValueList += Str(WWHRSProduct.Efficiency) & ", "
                strValueList &= Str(WWHRSProduct.Factor)

                'append command to batch
                ReturnValue = sqlBatchAppend(strName, strFieldList, strValueList)
                If Not ReturnValue Then fBatchOK = False
            End If
            ' Tested after processing so the last line of the file is still handled.
            If objReader.EndOfStream Then fEndOfFile = True
        Loop

        'execute the batch to database
        'returning if no record found
        ReturnValue = sqlBatchExecute()
        ' Reports whether any data line followed the header and every append and the batch
        ' execution succeeded.
        Return fTypeUnknown And fBatchOK And ReturnValue
    End Function
End Class
