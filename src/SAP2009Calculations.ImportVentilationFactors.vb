' Reads one ventilation factors table from a product reference file and queues each usable row as
' an insert into the database. The reader is scanned line by line until a header line with the
' expected type and format codes is found. Data lines then follow until a "$" line, an
' end-of-table marker or the end of the stream. Rows are collected in a SQL batch that is opened
' before the scan and submitted once after it, so create, append and execute must stay in that
' order.
Option Compare Text

Imports System.IO

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "Ventilation Table"
    Private Function ImportMVFactorsTable(ByVal objReader As System.IO.StreamReader) As Boolean
        Dim success As Boolean
        Dim blnTableFound, blnTableStarted, blnTableEnded As Boolean
        Dim strLine As String
        Dim strFirstCharOfString As String
        Dim strTypeOfString As String

        sqlBatchCreate()
        Dim objMVFRecord As MVFRecord

        blnTableFound = False
        blnTableStarted = False
        ' An empty stream skips the loop, so an empty batch is executed and the function returns
        ' False because no data line was seen.
        blnTableEnded = objReader.EndOfStream

        Do Until blnTableEnded

            strLine = objReader.ReadLine
            strFirstCharOfString = Left(strLine, 1)
            ' Characters 2 to 4 hold the table type code and characters 6 to 8 the format code.
            ' Under Option Compare Text these are matched against TypeMVF and FormatMVF without
            ' regard to case.
            strTypeOfString = Mid(strLine, 2, 3)
            Dim strFormatOfString As String
            Dim strTableIDString As String
            strFormatOfString = Mid(strLine, 6, 3)

            ' The header line only sets blnTableFound, and it is not itself processed because
            ' blnTableStarted is still False at the data check below.
            If Not blnTableFound And strTypeOfString = TypeMVF And strFormatOfString = FormatMVF Then 'RdSAP2009-Ventilation
                blnTableFound = True
            ElseIf blnTableFound And Not blnTableStarted And strFirstCharOfString <> "$" And strFirstCharOfString <> "#" Then
                blnTableStarted = True
            ElseIf blnTableStarted And blnTableFound And strFirstCharOfString = "$" Then
                blnTableEnded = True
            ElseIf blnTableFound And (Contains(strLine, LineEOT) Or Contains(strLine, LineEOTalt)) Then
                blnTableEnded = True
            End If

            'Process live records
            If blnTableFound And blnTableStarted And strFirstCharOfString <> "$" And strFirstCharOfString <> "#" Then

                ' Fields are read by position 1 to 12. Val yields 0 for text that does not start
                ' with a number, so a blank field such as "" is stored as 0 rather than rejected.
                objMVFRecord.MainType = GetProductDatabaseField(strLine, 1)
                objMVFRecord.SFP_Flexible_1 = Val(GetProductDatabaseField(strLine, 2))
                objMVFRecord.SFP_Rigid_1 = Val(GetProductDatabaseField(strLine, 3))
                objMVFRecord.SFP_None_1 = Val(GetProductDatabaseField(strLine, 4))
                objMVFRecord.MVHR_Uninsulated_1 = Val(GetProductDatabaseField(strLine, 5))
                objMVFRecord.MVHR_Insulated_1 = Val(GetProductDatabaseField(strLine, 6))
                objMVFRecord.SFP_Flexible_2 = Val(GetProductDatabaseField(strLine, 7))
                objMVFRecord.SFP_Rigid_2 = Val(GetProductDatabaseField(strLine, 8))
                objMVFRecord.SFP_None_2 = Val(GetProductDatabaseField(strLine, 9))
                objMVFRecord.MVHR_Uninsulated_2 = Val(GetProductDatabaseField(strLine, 10))
                objMVFRecord.MVHR_Insulated_2 = Val(GetProductDatabaseField(strLine, 11))
                objMVFRecord.DateUpdated = GetProductDatabaseField(strLine, 12)

                ' Only codes "1", "2", "3" and "10" are kept. Any other code, for example "4" or
                ' "01", becomes the unknown value and the row is dropped by the test below.
                Select Case objMVFRecord.MainType
                    Case "1" : objMVFRecord.MainType = "Mechanical extract (centralised)"
                    Case "2" : objMVFRecord.MainType = "Mechanical extract (decentralised)"
                    Case "3" : objMVFRecord.MainType = "Balanced mechanical"
                    Case "10" : objMVFRecord.MainType = VENTILATION_SOURCE_LIST
                    Case Else : objMVFRecord.MainType = DistributionLossSource_Unknown
                End Select

                If objMVFRecord.MainType <> DistributionLossSource_Unknown Then
                    ' This runs after the Unknown filter, so the date field is only parsed on
                    ' rows that are kept.
                    objMVFRecord.DateUpdated = DateValue(CStr(objMVFRecord.DateUpdated))
                    'insert changes into SQL DB
                    strTableIDString = "991 RdSAP2009-Product_MV_Factors"
                    Dim strSQLfields As String = Nothing
                    strSQLfields = strSQLfields & "MainType, "
                    strSQLfields = strSQLfields & "SFP_Flexible_1, "
                    strSQLfields = strSQLfields & "SFP_Rigid_1, "
                    strSQLfields = strSQLfields & "SFP_None_1, "
                    strSQLfields = strSQLfields & "MVHR_Uninsulated_1, "
                    strSQLfields = strSQLfields & "MVHR_Insulated_1, "
                    strSQLfields = strSQLfields & "SFP_Flexible_2, "
                    strSQLfields = strSQLfields & "SFP_Rigid_2, "
                    strSQLfields = strSQLfields & "SFP_None_2, "
                    strSQLfields = strSQLfields & "MVHR_Uninsulated_2, "
                    strSQLfields = strSQLfields & "MVHR_Insulated_2, "
                    strSQLfields = strSQLfields & "DateUpdated"
                    Dim strSQLvalues As String = Nothing
                    strSQLvalues = strSQLvalues & sqlText(objMVFRecord.MainType) & ", "
                    ' Str always writes a period as the decimal separator, whatever the locale.
                    ' For example, 1.5 gives " 1.5", so the values stay valid SQL numbers.
                    strSQLvalues = strSQLvalues & Str(objMVFRecord.SFP_Flexible_1) & ", "
                    strSQLvalues = strSQLvalues & Str(objMVFRecord.SFP_Rigid_1) & ", "
                    strSQLvalues = strSQLvalues & Str(objMVFRecord.SFP_None_1) & ", "
                    strSQLvalues = strSQLvalues & Str(objMVFRecord.MVHR_Uninsulated_1) & ", "
                    strSQLvalues = strSQLvalues & Str(objMVFRecord.MVHR_Insulated_1) & ", "
                    strSQLvalues = strSQLvalues & Str(objMVFRecord.SFP_Flexible_2) & ", "
                    strSQLvalues = strSQLvalues & Str(objMVFRecord.SFP_Rigid_2) & ", "
                    strSQLvalues = strSQLvalues & Str(objMVFRecord.SFP_None_2) & ", "
                    strSQLvalues = strSQLvalues & Str(objMVFRecord.MVHR_Uninsulated_2) & ", "
                    strSQLvalues = strSQLvalues & Str(objMVFRecord.MVHR_Insulated_2) & ", "
                    strSQLvalues = strSQLvalues & sqlTime(objMVFRecord.DateUpdated)
                    ' Each append result is replaced by the result of the later sqlBatchExecute,
                    ' so only the final submit decides the return value.
                    success = sqlBatchAppend(strTableIDString, strSQLfields, strSQLvalues)
                End If
            End If

            ' The terminating condition for the loop is necessary to cope with a ref table file
            ' that has no end of table marker!
            If objReader.EndOfStream() Then
                ' Ending at end of stream here stops the loop even when no "$" or end-of-table
                ' line closes the table.
                blnTableEnded = True
            End If

        Loop

        ' The following line submits the record insertions to the database.
        success = sqlBatchExecute()

        ' Returns True only if at least one data line followed the header and the batch was
        ' submitted, not merely if the header was found.
        Return blnTableStarted And success
    End Function
#End Region

End Class
