Option Compare Text

Imports System.Xml

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    ' TO SPEED UP NOTICES, USE A COUNTER CLASS AND SEND BY REF TO ROUTINES.

    Private Function GetProductDatabaseField(ByVal strBuffer As String, ByVal intFieldNumber As Integer) As String
        ' Field numbers start at 1, e.g. "a,b,c" with field 2 gives "b". A comma inside quotes
        ' still ends a field.
        Dim intLenLine As Integer = Len(strBuffer)
        Dim intStartPos As Integer
        Dim intCommaCount As Integer = 1
        Dim strReturn As String

        GetProductDatabaseField = Nothing
        strReturn = Nothing
        ' Mid is 1-based, so scanning starts at 1.
        intStartPos = 1 ' starting at 1 on first iteration

        'Loop through each character in the string
        Do While intCommaCount <= intFieldNumber And intStartPos <= intLenLine
            ' Punctuation counter
            If Mid(strBuffer, intStartPos, 1) = "," Then
                ' The loop ends once the count passes the wanted field, so the rest of the line is
                ' not scanned.
                intCommaCount = intCommaCount + 1
                ' if its not a comma, only concatenate the value if we are supposed to be caputuring that ordinal fieldNumber
            ElseIf intCommaCount = intFieldNumber Then
                strReturn = strReturn + Mid(strBuffer, intStartPos, 1)
            End If
            intStartPos = intStartPos + 1
        Loop

        ' An empty or out-of-range field leaves strReturn as Nothing when it reaches here.
        strReturn = sqlRemoveInvalid(strReturn)
        GetProductDatabaseField = strReturn
    End Function

    Public Function ImportExternalDefinitions() As Boolean
        Dim strFileName As String
        Dim objXMLReader As XmlReader
        Dim blnOK As Boolean = False
        Dim intMeanSAPRating As Integer
        Dim strCountry As String = Nothing
        Dim strSampleDate As String
        Dim strCountry_EW As String
        Dim strEDVersion As String = Nothing
        Dim strTable As String
        Dim strFields As String
        Dim strWhere As String = Nothing
        Dim strValues As String
        Dim TimeHolder As Object = Nothing
        Dim strID As String

        'Check default return value for this Type
        ImportExternalDefinitions = False

        ShowHourglass(True)

        ' Set the default value for all the fields
        sqlOpenConnection()

        ' Every region's texts are blanked first, so a measure or region missing from the file is
        ' left empty instead of keeping older text.
        strTable = "991 RdSAP2009-ED_ImprovementMeasures"
        strFields = "RecAction = '', RecTitle = '', RecText = '', RecAction_Welsh = '', RecTitle_Welsh = '', RecText_Welsh = '', RecAction_Scotland = '', RecTitle_Scotland = '', RecText_Scotland = '', RecAction_NI = '', RecTitle_NI = '', RecText_NI = ''"
        sqlUpdate(strTable, strFields, Nothing, Nothing)
        ' Emptied before the appends below, so a repeat import does not duplicate rows.
        blnOK = sqlTruncate("991 RdSAP2009-ED_Addenda")
        blnOK = sqlTruncate("991 RdSAP2009-ED_RPD")
        blnOK = sqlTruncate("ED_MeanSAPRatings")
        ' The reset and truncations above run before the batch starts; everything after is queued
        ' until sqlBatchExecute.
        sqlBatchCreate()


        strFileName = "c:\RdSAP2009_991\ProductDatabaseAndExternalDefinitions\ExternalDefinitions_3-9c.xml"

        'Use the XMLreader object
        Try
        objXMLReader = XmlReader.Create(strFileName)

        'Read each element in the file until the end of the file has been reached.
        'If it is the start of a web section, check which web section it is and call the relevant method to
        'save the data
        Do While objXMLReader.Read()
            ' A non-empty node is followed by one more Read, so the name tested below is that of
            ' its first child, the first field of a section.
            If Not objXMLReader.IsEmptyElement Then
                objXMLReader.Read()

                If objXMLReader.IsStartElement Then
                End If
                If objXMLReader.Name = "Revision-Number" Then
                    ' Each ReadElementString consumes a whole element and the following Read steps
                    ' to the next one, so the fields must appear in exactly this order.
                    strEDVersion = objXMLReader.ReadElementString()
                    objXMLReader.Read()
                    strSampleDate = objXMLReader.ReadElementString()
                    ' Turns a yyyy-mm-dd value into dd/mm/yyyy for DateValue, e.g. "2010-03-15"
                    ' becomes "15/03/2010"; any other layout gives the wrong parts.
                    strSampleDate = Right(strSampleDate, 2) + "/" + Mid(strSampleDate, 6, 2) + "/" + Left(strSampleDate, 4)
                    TimeHolder = DateValue(strSampleDate)
                    strTable = "ED_DatabaseVersion"
                    strFields = "EDVersion = " & sqlText(strEDVersion) & _
                                ",EDDate = " & sqlTime(TimeHolder)
                    strWhere = ""
                    ' Given no condition, so the version and date go on every row of
                    ' ED_DatabaseVersion.
                    sqlBatchUpdate(strTable, strFields, Nothing)
                ElseIf objXMLReader.Name = "Country-Code" Then
                    strCountry = objXMLReader.ReadElementString()
                    objXMLReader.Read()
                    ' Create a shorter reference to the country name. This will then become a variable in the database
                    If strCountry = "EAW" Then
                        strCountry_EW = "England and Wales"
                    Else
                        If strCountry = "SCT" Then
                            strCountry_EW = "Scotland"
                        Else
                            ' Any code other than EAW or SCT is stored as Northern Ireland.
                            strCountry_EW = "Northern Ireland"
                        End If
                    End If
                    ' Val gives 0 for a non-numeric rating, so a bad value is stored as 0 and
                    ' raises no error.
                    intMeanSAPRating = CInt(Val(objXMLReader.ReadElementString))
                    ' Save the mean SAP rating to a new table in the database
                    strFields = "Country, MeanSAPRating"
                    strValues = sqlText(strCountry_EW) & ", " & intMeanSAPRating
                    sqlBatchAppend("ED_MeanSAPRatings", strFields, strValues)
                ElseIf objXMLReader.Name = "Improvement-Number" Then
                    ' Set the default value for all the fields
                    strTable = "991 RdSAP2009-ED_ImprovementMeasures"
                    strFields = ""
                    ' Get the improvement ID and wind onwards and capture data.
                    strID = objXMLReader.ReadElementString()
                    objXMLReader.Read()
                    ' Check what region this pertains to
                    ' >>>>>>> We MUST test for region in same order as
                    ' the ED as the case based on the country driver gets
                    ' changed over successive case statements. In other
                    ' words Englan and Wales uses both Welsh_RecAction and
                    ' Welsh_RecText and is overwritten by subsequent regions
                    ' for those client databases that use them. Similar
                    ' changes to other regions.

                    If strCountry = "EAW" Then
                        strFields = strFields & "RecAction = " & sqlText(objXMLReader.ReadElementString()) & ","
                        objXMLReader.Read()
                        strFields = strFields & "RecAction_Welsh = " & sqlText(objXMLReader.ReadElementString()) & ","
                        objXMLReader.Read()
                        strFields = strFields & "RecTitle = " & sqlText(objXMLReader.ReadElementString()) & ","
                        objXMLReader.Read()
                        strFields = strFields & "RecTitle_Welsh = " & sqlText(objXMLReader.ReadElementString()) & ","
                        objXMLReader.Read()
                        strFields = strFields & "RecText = " & sqlText(objXMLReader.ReadElementString()) & ","
                        objXMLReader.Read()
                        strFields = strFields & "RecText_Welsh = " & sqlText(objXMLReader.ReadElementString())
                    Else
                        If strCountry = "SCT" Then
                            strFields = strFields & "RecAction_Scotland = " & sqlText(objXMLReader.ReadElementString()) & ","
                            objXMLReader.Read()
                            strFields = strFields & "RecTitle_Scotland = " & sqlText(objXMLReader.ReadElementString()) & ","
                            objXMLReader.Read()
                            strFields = strFields & "RecText_Scotland = " & sqlText(objXMLReader.ReadElementString())
                        Else
                            If strCountry = "NIR" Then
                                strFields = strFields & "RecAction_NI = " & sqlText(objXMLReader.ReadElementString()) & ","
                                objXMLReader.Read()
                                strFields = strFields & "RecTitle_NI = " & sqlText(objXMLReader.ReadElementString()) & ","
                                objXMLReader.Read()
                                strFields = strFields & "RecText_NI = " & sqlText(objXMLReader.ReadElementString())
                            End If
                        End If
                    End If
                    ' Save the data to the database
                    strWhere = "RecNumber = " & sqlText(strID)
                    sqlBatchUpdate(strTable, strFields, strWhere)
                ElseIf objXMLReader.Name = "Addendum-Number" Then
                    strTable = "991 RdSAP2009-ED_Addenda"
                    strFields = "Code, Circumstance, EnglishText, WelshText"
                    strValues = ""
                    strValues = strValues & objXMLReader.ReadElementString() & ","
                    objXMLReader.Read()
                    strValues = strValues & sqlText(objXMLReader.ReadElementString()) & ","
                    objXMLReader.Read()
                    strValues = strValues & sqlText(objXMLReader.ReadElementString()) & ","
                    objXMLReader.Read()
                    strValues = strValues & sqlText(objXMLReader.ReadElementString())
                    sqlBatchAppend(strTable, strFields, strValues)
                ElseIf objXMLReader.Name = "Disclosure-Code" Then
                    strTable = "991 RdSAP2009-ED_RPD"
                    strFields = "Code, EnglishText, WelshText"
                    strValues = Nothing
                    strValues = strValues & objXMLReader.ReadElementString() & ", "
                    objXMLReader.Read()
                    strValues = strValues & sqlText(objXMLReader.ReadElementString()) & ","
                    objXMLReader.Read()
                    strValues = strValues & sqlText(objXMLReader.ReadElementString())
                    sqlBatchAppend(strTable, strFields, strValues)
                End If
            End If
        Loop
        Catch
            If objXMLReader IsNot Nothing Then objXMLReader.Close()
            sqlCloseConnection()
            ShowHourglass(False)
            Throw
        End Try
        objXMLReader.Close()

        ' The returned result depends only on the batch; the truncation results above are
        ' overwritten.
        blnOK = sqlBatchExecute()

        ' Version and date are recorded only when the batch succeeded; TimeHolder is still Nothing
        ' if the file had no Revision-Number.
        If blnOK Then
            ' Set the ED Version
            SetCurrentEDVersion(strEDVersion)
            SetCurrentEDDate(TimeHolder)
        End If

        sqlCloseConnection()

        ShowHourglass(False)

        Return blnOK

    End Function

    Public Sub InitSAP2009Counter()
        ' Sets the counters held in objSAPCounter to zero before a new run.
        objSAPCounter.SAP_MonthlyValues = 0
        objSAPCounter.SAP_Windows = 0
        objSAPCounter.SAP_Unknown = 0
    End Sub

End Class
