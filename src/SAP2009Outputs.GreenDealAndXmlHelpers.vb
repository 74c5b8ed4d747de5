' Looks up per-recommendation figures by record type in the indicative-costs table and turns them
' into report values: an in-use factor, a scaled cost saving, a formatted cost or cost range, a
' finance verdict and a minimum SAP increase. It also picks localised measure text, writes XML
' elements, formats dates and maps survey labels to codes. Each lookup opens the connection, sets
' the class-level strTableName and strCriteria fields and the dr reader, reads a row, then closes
' the reader before the connection. Because those fields are shared, two lookups must not
' interleave. Option Compare Text makes every string comparison and Select Case here
' case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Math

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    ''' <summary>
    ''' Returns the GDInUseFactor of the row matching strRecType. When no row matches it stays 1, so
    ''' the caller gets an unscaled value.
    ''' </summary>
    Public Function GetGDInUseFactor(ByVal strRecType As String) As Double
        Dim dblGDInUseFactor As Double = 1

        Call sqlOpenConnection()

        strTableName = "991 RdSAP2009-Product_IndicativeCosts"
        strCriteria = "RecType = " & sqlText(strRecType)
        If sqlOpenDR(dr, strTableName, Nothing, strCriteria, Nothing, 0L, 1) Then
            dblGDInUseFactor = CDbl(dr("GDInUseFactor"))
            ' The reader is closed only when it was opened, and always before the connection is
            ' closed.
            Call sqlCloseDR(dr)
        End If

        Call sqlCloseConnection()

        GetGDInUseFactor = dblGDInUseFactor
    End Function

    ''' <summary>
    ''' The saving is (energy cost minus improved cost) times the in-use factor. For example, 500 -
    ''' 380 = 120, and with a factor of 0.8 the result is 96.
    ''' </summary>
    Public Function GetGDCostSaving(ByVal strRecType As String, ByVal dblEnergyCost As Double, ByVal dblImprovedEnergyCost As Double) As Double
        Dim dblAnnualCostSaving As Double
        Dim dblGDInUseFactor As Double = 1

        ' The saving is not clamped, so an improved cost above the current cost gives a negative
        ' saving.
        dblAnnualCostSaving = dblEnergyCost - dblImprovedEnergyCost

        Call sqlOpenConnection()

        strTableName = "991 RdSAP2009-Product_IndicativeCosts"
        strCriteria = "RecType = " & sqlText(strRecType)
        If sqlOpenDR(dr, strTableName, Nothing, strCriteria, Nothing, 0L, 1) Then
            dblGDInUseFactor = CDbl(dr("GDInUseFactor"))
            Call sqlCloseDR(dr)
        End If

        Call sqlCloseConnection()

        dblAnnualCostSaving = dblAnnualCostSaving * dblGDInUseFactor
        GetGDCostSaving = dblAnnualCostSaving
    End Function

    ''' <summary>
    ''' Builds display text for the indicative cost: one amount when CostRange is "Single",
    ''' otherwise "bottom - top". Type "E" is scaled by lights that are not low-energy, "X" by
    ''' uninsulated doors, and "L" by habitable rooms. The result stays Nothing when no row matches.
    ''' </summary>
    Public Function GetIndicativeCost(ByVal strRecType As String, Optional ByVal intNoOfLights As Integer = 0, Optional ByVal intNoOfLowEnergyLights As Integer = 0, Optional ByVal intNoOfHabitableRooms As Integer = 0, _
            Optional ByVal intNoOfDoors As Integer = 0, Optional ByVal intNoOfInsulatedDoors As Integer = 0) As String
        Dim dblBottomCost As Double = 0
        Dim dblTopCost As Double = 0
        Dim strCost As String = Nothing

        Call sqlOpenConnection()

        strTableName = "991 RdSAP2009-Product_IndicativeCosts"
        strCriteria = "RecType = " & sqlText(strRecType)
        If sqlOpenDR(dr, strTableName, Nothing, strCriteria, Nothing, 0L, 1) Then
            ' Any CostRange value other than "Single" takes the range branch.
            If dr("CostRange") = "Single" Then
                ' Rows whose CostType is "Cost data B applicable" use the B columns; every other
                ' row uses the A columns.
                If dr("CostType") = "Cost data B applicable" Then
                    dblBottomCost = CDbl(dr("CostB_BottomOfRange"))
                Else
                    dblBottomCost = CDbl(dr("CostA_BottomOfRange"))
                End If
                Select Case strRecType
                    Case "E"
                        ' For example, a unit cost of 10 with 12 lights of which 4 are low-energy
                        ' gives 10 * 8 = 80. FormatCurrency then shows it with no decimals in the
                        ' current culture's currency format. Other single-cost types keep the unit
                        ' cost unscaled.
                        dblBottomCost = dblBottomCost * (intNoOfLights - intNoOfLowEnergyLights)
                    Case "X"
                        dblBottomCost = dblBottomCost * (intNoOfDoors - intNoOfInsulatedDoors)
                End Select
                strCost = FormatCurrency(dblBottomCost, 0)
            Else
                If dr("CostType") = "Cost data B applicable" Then
                    dblBottomCost = CDbl(dr("CostB_BottomOfRange"))
                    dblTopCost = CDbl(dr("CostB_TopOfRange"))
                Else
                    dblBottomCost = CDbl(dr("CostA_BottomOfRange"))
                    dblTopCost = CDbl(dr("CostA_TopOfRange"))
                End If
                Select Case strRecType
                    Case "L"
                        ' For example, a range of 100-200 with 5 habitable rooms becomes 500-1000.
                        ' Both ends are scaled by the same count.
                        dblBottomCost = dblBottomCost * intNoOfHabitableRooms
                        dblTopCost = dblTopCost * intNoOfHabitableRooms
                End Select
                strCost = FormatCurrency(dblBottomCost, 0) & " - " & FormatCurrency(dblTopCost, 0)
            End If

            Call sqlCloseDR(dr)
        End If

        Call sqlCloseConnection()

        GetIndicativeCost = strCost
    End Function

    ''' <summary>
    ''' Returns s_NA for Northern Ireland and "Yes" for type "Q" without any lookup, and s_NA for
    ''' the listed non-eligible types. For all other types it compares the saving with the yearly
    ''' repayment on the Green Deal cost. It returns Nothing when the interest rate or the type's
    ''' row cannot be read.
    ''' </summary>
    Public Function GetGDFinance(ByVal strRegion As String, ByVal strRecType As String, ByVal dblAnnualCostSaving As Double) As String
        Dim intGDLifetime As Integer = 0
        Dim dblGDMaxAmount As Double = 0
        Dim sngInterestRate As Double = 0
        Dim dblMaxAmount As Double = 0
        Dim strGDFinance As String = Nothing
        Dim value As Object = Nothing

        If strRegion = "Northern Ireland" Then
            strGDFinance = s_NA
        Else
            If strRecType = "Q" Then
                strGDFinance = "Yes"
            ElseIf strRecType = "Q2" Or strRecType = "J2" Or strRecType = "Z1" Or strRecType = "Z2" Or strRecType = "Z3" Then
                strGDFinance = s_NA
            Else
                Call sqlOpenConnection()

                strTableName = "991 RdSAP2009-Product_InterestRate"
                ' The interest rate is read first; the cost row is fetched only if this succeeds.
                If sqlFindField(strTableName, "InterestRate", value, Nothing, Nothing) Then
                    strTableName = "991 RdSAP2009-Product_IndicativeCosts"
                    strCriteria = "RecType = " & sqlText(strRecType)
                    If sqlOpenDR(dr, strTableName, Nothing, strCriteria, Nothing, 0L, 1) Then
                        If dr("GDEligible") = "Yes" Then
                            dblGDMaxAmount = CDbl(dr("GDCost"))
                            intGDLifetime = CInt(dr("GDLifetime"))
                            ' The rate is stored as a percentage, so 7 becomes 0.07.
                            sngInterestRate = NullToDouble(value, 0) / 100

                            ' This is the annuity repayment formula. For example, a cost of 1000
                            ' at 0.07 over 10 years gives 1.07^-10 ≈ 0.5083, so 70 / 0.4917 ≈
                            ' 142.4 a year. A saving of 142.4 or more yields "Yes". A zero rate
                            ' makes this 0/0 (NaN), so the comparison below is false and the
                            ' result is "No".
                            dblMaxAmount = dblGDMaxAmount * sngInterestRate / (1 - Pow(1 + sngInterestRate, -intGDLifetime))
                            If dblAnnualCostSaving >= dblMaxAmount Then
                                strGDFinance = "Yes"
                            Else
                                strGDFinance = "No"
                            End If
                        Else
                            strGDFinance = s_NA
                        End If

                        Call sqlCloseDR(dr)
                    End If
                End If

                Call sqlCloseConnection()
            End If
        End If

        GetGDFinance = strGDFinance
    End Function

    ''' <summary>
    ''' Returns fixed averages for two regions; any other region, Scotland included, returns 0.
    ''' </summary>
    Private Function GetAverageSapRating(ByVal region As String) As Integer
        If region = "England and Wales" Then
            Return 60
        ElseIf region = "Northern Ireland" Then
            Return 57
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns MinSAPIncrease for the record type, or 0 when no field value is found.
    ''' </summary>
    Public Function GetMinSAPIncrease(ByVal strRecType As String) As Double
        Dim value As Object = Nothing

        GetMinSAPIncrease = 0

        Call sqlOpenConnection()

        strTableName = "991 RdSAP2009-Product_IndicativeCosts"
        strCriteria = "RecType = " & sqlText(strRecType)
        If sqlFindField(strTableName, "MinSAPIncrease", value, strCriteria, Nothing) Then
            GetMinSAPIncrease = NullToDouble(value, 0)
        End If

        Call sqlCloseConnection()
    End Function

    ''' <summary>
    ''' The Welsh flag overrides the country and selects the Welsh column. An unmatched country, or
    ''' no row for the record number, returns Nothing.
    ''' </summary>
    Public Function GetMeasure(ByVal strCountry As String, ByVal fWelshEPC As Boolean, ByVal intRecNumber As Integer) As String
        Dim strMeasure As String = Nothing

        Call sqlOpenConnection()

        strTableName = "991 RdSAP2009-ED_ImprovementMeasures"
        strCriteria = "RecNumber = " & CStr(intRecNumber)
        If sqlOpenDR(dr, strTableName, Nothing, strCriteria, Nothing, 0L, 1) Then
            If fWelshEPC Then
                strMeasure = CStr(dr("RecAction_Welsh"))
            ElseIf strCountry = "England and Wales" Then
                strMeasure = CStr(dr("RecAction"))
            ElseIf strCountry = "Scotland" Then
                strMeasure = CStr(dr("RecAction_Scotland"))
            ElseIf strCountry = "Northern Ireland" Then
                strMeasure = CStr(dr("RecAction_NI"))
            End If

            Call sqlCloseDR(dr)
        End If

        Call sqlCloseConnection()

        GetMeasure = strMeasure
    End Function


    ''' <summary>
    ''' Writes a complete prefixed, namespaced element holding the value as text. XmlWriter escapes
    ''' special characters in the text.
    ''' </summary>
    Private Sub WriteStartElementString(ByRef objWriter As Xml.XmlWriter, ByVal strPrefix As String, ByVal strNameSpace As String, ByVal strName As String, ByVal strValue As String)
        objWriter.WriteStartElement(strPrefix, strName, strNameSpace)
        objWriter.WriteString(strValue)
        objWriter.WriteEndElement()
    End Sub

    Private Sub WriteStartElementWithAttributeString(ByRef objWriter As Xml.XmlWriter, ByVal strPrefix As String, ByVal strNameSpace As String, _
                                                     ByVal strName As String, ByVal strValue As String, ByVal strAttribute As String, ByVal strAttributeVal As String)
        ' The attribute must follow WriteStartElement and come before WriteString. XmlWriter does
        ' not allow attributes after content.
        objWriter.WriteStartElement(strPrefix, strName, strNameSpace)
        objWriter.WriteAttributeString(strAttribute, strAttributeVal)
        objWriter.WriteString(strValue)
        objWriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' This variant passes no prefix or namespace, so the element takes whatever default namespace
    ''' is in scope.
    ''' </summary>
    Private Sub WriteStartElementString2(ByRef objWriter As Xml.XmlWriter, ByVal strName As String, ByVal strValue As String)
        objWriter.WriteStartElement(strName)
        objWriter.WriteString(strValue)
        objWriter.WriteEndElement()
    End Sub

    Private Function FormatDateXML(ByVal strDate As String) As String
        ' DateValue parses using the current culture and drops any time part. Unparseable text
        ' raises an exception.
        Dim dtmDate As DateTime = DateValue(strDate)
        Return Format(dtmDate, "yyyy-MM-dd")
    End Function

    Private Function FormatMonthYearXML(ByVal strDate As String) As String
        Dim dtmDate As DateTime = DateValue(strDate)
        ' MMM gives the culture's abbreviated month name, for example "Mar-2010" in English
        ' cultures.
        Return Format(dtmDate, "MMM-yyyy")
    End Function

    Private Function FormatCurrentTimeXML() As String
        ' Uses UTC time; T and Z are copied literally and f gives tenths of a second.
        Dim dtmDate As DateTime = DateTime.UtcNow
        Return Format(dtmDate, "yyyy-MM-ddTHH:mm:ss.fZ")
    End Function

    ''' <summary>
    ''' Maps the five glazed-area labels to codes 1 to 5. Any other label throws, so an unexpected
    ''' survey value stops the export.
    ''' </summary>
    Private Function GlazedAreaCode(ByVal value As String) As Integer
        Select Case value
            Case "Typical"
                Return 1
            Case "Greater than Typical"
                Return 2
            Case "Less than Typical"
                Return 3
            Case "Much Greater than Typical"
                Return 4
            Case "Much Less than Typical"
                Return 5
            Case Else
                Throw New Exception("Invalid GlazedArea value """ & value & """")
        End Select
    End Function

    Private Function MeasurementTypeCode(ByVal value As String) As Integer
        Select Case value
            Case "Internal"
                Return 1
            Case "External"
                Return 2
            Case Else
                Throw New Exception("Invalid MeasurementTypeCode specified """ & value & """")
        End Select
    End Function

    ''' <summary>
    ''' Turns a flag into the single-letter Y/N form used in the XML.
    ''' </summary>
    Private Function BooleanToYN(ByVal value As Boolean) As String
        If value Then
            Return "Y"
        Else
            Return "N"
        End If
    End Function

    ''' <summary>
    ''' Precedence: "ND" for a much smaller or much larger window area or for multiple glazing, then
    ''' "5" when there is no double-glazing percentage. Known values map Secondary/Double/Triple to
    ''' 4/7/8. Otherwise Double is split by install band into 1/2/3, Secondary gives 4 and Triple
    ''' gives 6.
    ''' </summary>
    Private Function GlazingTypeCode(ByVal objRdData As SAP2009Calculations.RdSAP2009Data) As String
        Dim strGlazingType As String = Nothing

        Dim strDoubleGlazingType As String = objRdData.DoubleGlazingTypeMain
        If objRdData.WindowAreaMain = "Much Less than Typical" Or _
           objRdData.WindowAreaMain = "Much Greater than Typical" Or _
           objRdData.DoubleGlazingMultipleMain Then
            strGlazingType = "ND"
        ElseIf objRdData.DoubleGlazingPercentageMain = 0 Then
            strGlazingType = "5"
        ElseIf objRdData.DoubleGlazingValuesKnown Then
            Select Case strDoubleGlazingType
                Case "Secondary" : strGlazingType = "4"
                Case "Double" : strGlazingType = "7"
                Case "Triple" : strGlazingType = "8"
            End Select
        Else
            Select Case strDoubleGlazingType
                Case "Double"
                    Select Case objRdData.DoubleGlazingInstalledMain
                        ' The Pre and Later variants of each band share one code.
                        Case "A] Pre 2002", "A] Pre 2003", "A] Pre 2006" : strGlazingType = "1"
                        Case "B] 2002 or Later", "B] 2003 or Later", "B] 2006 or Later" : strGlazingType = "2"
                        Case "C] Unknown Date" : strGlazingType = "3"
                    End Select
                Case "Secondary" : strGlazingType = "4"
                Case "Triple" : strGlazingType = "6"
            End Select
        End If

        ' The code is still unset when no branch matched, for example Double glazing with an
        ' install band not listed above. The method then throws rather than returning no code.
        If strGlazingType = Nothing Then
            Throw New Exception("Invalid GlazingTypeCode")
        Else
            Return strGlazingType
        End If
    End Function

End Class
