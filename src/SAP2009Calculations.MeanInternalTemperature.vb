' Computes monthly heat-gain utilisation factors and mean internal temperatures for the living
' area, the rest of the dwelling and the whole dwelling, in heating and cooling variants, and from
' them a monthly space cooling requirement. CalculateSAP_SummerHeatingRequirement drives the
' cooling path: for each zone it runs CalculateSAP_UF and then CalculateSAP_MIT, blends the two
' zones into a whole-dwelling temperature, and runs CalculateSAP_UF again on that result. The
' methods share no fields of their own; they pass results through the pCalc arrays, so a method
' that reads an array must run after the one that writes it. CalculateSAP_HPT and
' GetVariableHeatingDays supply rest-of-dwelling heating temperatures and day counts for boiler
' heating patterns, and the cooling helpers read regional summer temperatures from a database
' table. Option Compare Text makes the = and <> string tests here case-insensitive, so a heating
' duration of "v" matches "V".
Option Compare Text

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    ''' <summary>
    ''' Living-area target temperature, and the base from which the rest-of-dwelling target is
    ''' lowered according to the heat loss parameter.
    ''' </summary>
    Public Const dblHeatingTemperature As Double = 21

#Region " Calculations - Summer Heating"

    '
    ' Calculate SAP space cooling requirements
    '
    Private Sub CalculateSAP_SummerHeatingRequirement(ByVal pData As SAP2009Data, ByRef pCalc As SAP2009Calculations.SAP2009XMLresults, ByVal intControlNumber As Integer, ByVal dblResponsiveness As Double, ByVal intControlNumber2 As Integer, ByVal dblResponsiveness2 As Double, ByVal dblTemperatureAdjustment As Double)
        '
        '' Living Area
        '
        CalculateSAP_UF(pCalc, sapTi.sapTi_LivingArea_Cooling, intControlNumber, pData.ITRegion, sapCalculationType.sapCalculationType_SAP)
        ' CalculateSAP_MIT reads aField86c, which the CalculateSAP_UF call just above writes, so
        ' these two calls must stay in this order.
        CalculateSAP_MIT(pCalc, sapTi.sapTi_LivingArea_Cooling, pData.ITRegion, pData.BoilerSelect, pData.BoilerCode, intControlNumber, dblResponsiveness, pData.PrimaryHeatingType, pData.BoilerFraction2, pData.NoOfHeatingSystems, intControlNumber2, dblResponsiveness2, sapCalculationType.sapCalculationType_SAP)

        '
        '' Rest of Dwelling
        '
        CalculateSAP_UF(pCalc, sapTi.sapTi_RestOfDwelling_Cooling, intControlNumber, pData.ITRegion, sapCalculationType.sapCalculationType_SAP)
        ' The same pairing for the rest of the dwelling: aField89c is written first and then read.
        ' CalculateSAP_MIT may also blend in the second heating system here.
        CalculateSAP_MIT(pCalc, sapTi.sapTi_RestOfDwelling_Cooling, pData.ITRegion, pData.BoilerSelect, pData.BoilerCode, intControlNumber, dblResponsiveness, pData.PrimaryHeatingType, pData.BoilerFraction2, pData.NoOfHeatingSystems, intControlNumber2, dblResponsiveness2, sapCalculationType.sapCalculationType_SAP)

        '
        '' Whole Dwelling
        '
        Dim i As Integer
        ' Weights the two zone temperatures by dblField91. For example, dblField91 0.3 with 22 and
        ' 20 gives 0.3 * 22 + 0.7 * 20 = 20.6.
        For i = 1 To 12
            pCalc.aField92c(i - 1) = pCalc.dblField91 * pCalc.aField87c(i - 1) + (1 - pCalc.dblField91) * pCalc.aField90c(i - 1)
        Next
        '
        '' Mean internal temperature
        '
        For i = 1 To 12
            ' aField93c must be filled before the whole-dwelling CalculateSAP_UF call below, which
            ' reads it as its target temperature.
            pCalc.aField93c(i - 1) = pCalc.aField92c(i - 1) + dblTemperatureAdjustment
        Next
        '
        '' Utilisation factor, summer period
        '
        CalculateSAP_UF(pCalc, sapTi.sapTi_WholeDwelling_Cooling, intControlNumber, pData.ITRegion, sapCalculationType.sapCalculationType_SAP)
        '
        '' Space cooling requirement (kWh/month)
        '
        For i = 1 To 12
            ' Months that IsSummerMonth rejects get zeros rather than keeping values from an
            ' earlier run.
            If IsSummerMonth(i) Then
                ' Usable gains are the whole-dwelling cooling utilisation factor times the
                ' aField103 gains.
                pCalc.aField95c(i - 1) = pCalc.aField94c(i - 1) * pCalc.aField103(i - 1)
                ' Loss rate is aField39 times the difference between the mean internal temperature
                ' and aField96.
                pCalc.aField97c(i - 1) = pCalc.aField39(i - 1) * (pCalc.aField93c(i - 1) - pCalc.aField96(i - 1))
                ' 0.024 is 24 hours divided by 1000, which turns the watt difference into kWh per
                ' day before it is multiplied by aField41.
                pCalc.aField98c(i - 1) = 0.024 * (pCalc.aField97c(i - 1) - pCalc.aField95c(i - 1)) * pCalc.aField41(i - 1)
            Else
                ' All three results are cleared together, so a summed cooling total counts only
                ' summer months.
                pCalc.aField95c(i - 1) = 0
                pCalc.aField97c(i - 1) = 0
                pCalc.aField98c(i - 1) = 0
            End If
        Next

    End Sub

#End Region

#Region " Calculations - UF"

    '
    ' Utilisation factor for the given zone
    '
    Private Sub CalculateSAP_UF(ByRef pCalc As SAP2009Calculations.SAP2009XMLresults, ByVal intType As SAP2009Calculations.sapTi, ByVal intControlNumber As Integer, ByVal strRegion As String, ByVal intCalculationType As SAP2009Calculations.sapCalculationType)
        ' Each month reads the same dblField35 value, while the heat loss parameter and
        ' coefficient change month by month.
        Dim dblTMP As Double ' thermal mass parameter (35)
        Dim dblTargetTemperature As Double
        Dim dblTau As Double
        Dim dblG As Double
        Dim dblGain As Double
        Dim dblLoss As Double
        Dim dblGainUtilisationFactor As Double
        Dim dblTauFactor As Double
        Dim dblHLP As Double
        Dim dblExternalTemperature As Double
        Dim dblGLR As Double ' Gain Loss Ratio
        Dim strMET As String
        Dim i As Integer
        For i = 1 To 12
            '
            ' Get input data
            '
            dblTMP = pCalc.dblField35
            ' Used uncapped here, unlike in CalculateSAP_MIT and CalculateSAP_HPT, which cap it at
            ' 6.
            dblHLP = pCalc.aField40(i - 1)
            ' Multiplies the target-minus-external difference to give the monthly loss.
            dblG = pCalc.aField39(i - 1)
            ' Every sapTi value at or above sapTi_LivingArea_Cooling is treated as a cooling zone,
            ' so the enum's member order matters. These zones use aField103 gains in summer
            ' months.
            If intType >= sapTi.sapTi_LivingArea_Cooling And IsSummerMonth(i) Then
                dblGain = pCalc.aField103(i - 1)
            Else
                ' Heating zones, and cooling zones outside summer, use the aField84 gains.
                dblGain = pCalc.aField84(i - 1)
            End If
            '
            '' Get target temperature
            '
            Select Case intType
                Case sapTi.sapTi_LivingArea, sapTi.sapTi_LivingArea_Cooling
                    dblTargetTemperature = dblHeatingTemperature
                Case sapTi.sapTi_RestOfDwelling, sapTi.sapTi_RestOfDwelling_MH2, sapTi.sapTi_RestOfDwelling_Cooling
                    Select Case intControlNumber
                        Case 1
                            ' For example, a heat loss parameter of 4 gives 21 - 2 = 19 for
                            ' control 1. Other controls give 21 - 4 + 0.085 * 16 = 18.36. No cap
                            ' at 6 applies in this method.
                            dblTargetTemperature = dblHeatingTemperature - 0.5 * dblHLP
                        Case Else
                            dblTargetTemperature = dblHeatingTemperature - dblHLP + 0.085 * dblHLP ^ 2
                    End Select
                ' Whole-dwelling targets come from aField93 or aField93c, so those arrays must
                ' already be filled when CalculateSAP_UF is called with these types.
                Case sapTi.sapTi_WholeDwelling
                    dblTargetTemperature = pCalc.aField93(i - 1)
                Case sapTi.sapTi_WholeDwelling_Cooling
                    dblTargetTemperature = pCalc.aField93c(i - 1)
            End Select
            '
            '' Get average external temperature for target region and month
            '
            If intType >= sapTi.sapTi_LivingArea_Cooling And IsSummerMonth(i) Then
                strMET = GetCoolingFieldNameMET(i)
                dblExternalTemperature = GetCoolingValue(strMET, strRegion)
            ElseIf UseLatestFuelPrices = True Or intCalculationType = sapCalculationType.sapCalculationType_RHI Then
                dblExternalTemperature = GetRHI_ExternalTemperature(strRegion, i)
            Else
                ' Otherwise the single monthly table value is used, whatever the region.
                dblExternalTemperature = GetMonthlyValue("ExternalTemperature", i)
            End If
            '
            '' Get Tau
            '
            dblTau = dblTMP / (3.6 * dblHLP)
            '
            ' Get Alpha
            '
            dblTauFactor = 1 + dblTau / 15
            '
            ' Calculate Gain Loss Ratio
            '
            dblLoss = dblG * (dblTargetTemperature - dblExternalTemperature)
            ' Tau = dblField35 / (3.6 * HLP) and the factor is 1 + tau / 15. For example, 250 and
            ' 2.5 give tau 27.78 and a factor of 2.85. With gain 400, coefficient 200, target 21
            ' and external 7, the loss is 2800 and the ratio is 0.143. Double division does not
            ' throw, so a zero loss yields infinity or NaN, which then passes into the branches
            ' below.
            dblGLR = dblGain / dblLoss
            '
            ' Calculate utilisation factor
            '
            If dblGLR <= 0 Then
                ' A ratio at or below zero gives a factor of 1. This covers zero gain, and a
                ' negative loss when the external temperature is above the target.
                dblGainUtilisationFactor = 1
            ElseIf dblGLR = 1 Then
                ' At a ratio of exactly 1, the general formula would be 0/0, so its limit a / (a +
                ' 1) is used. A factor of 2.85 gives 0.74.
                dblGainUtilisationFactor = dblTauFactor / (dblTauFactor + 1)
            Else
                ' For example, a ratio of 0.143 and a factor of 2.85 give (1 - 0.0039) / (1 -
                ' 0.00056), about 0.997.
                dblGainUtilisationFactor = (1 - dblGLR ^ dblTauFactor) / (1 - dblGLR ^ (dblTauFactor + 1))
            End If
            '
            '' Store Tau for use later
            '
            If intType >= sapTi.sapTi_LivingArea_Cooling Then
                ' Each cooling call overwrites aTau and aAlpha. In
                ' CalculateSAP_SummerHeatingRequirement, the whole-dwelling call comes last, so
                ' its values remain. aAlpha holds 1 + tau / 15, not the 4 + 0.25 * tau used in
                ' CalculateSAP_MIT.
                pCalc.aTau(i - 1) = dblTau
                pCalc.aAlpha(i - 1) = dblTauFactor
            End If

            ' Each zone type has its own output array. Cooling zones also keep the loss and
            ' gain-loss ratio, in aLoss1 to aLoss3 and aGLR1 to aGLR3.
            Select Case intType
                Case sapTi.sapTi_LivingArea
                    pCalc.aField86(i - 1) = dblGainUtilisationFactor
                Case sapTi.sapTi_RestOfDwelling
                    pCalc.aField89(i - 1) = dblGainUtilisationFactor
                Case sapTi.sapTi_WholeDwelling
                    pCalc.aField94(i - 1) = dblGainUtilisationFactor
                Case sapTi.sapTi_RestOfDwelling_MH2
                    pCalc.aField89b(i - 1) = dblGainUtilisationFactor
                Case sapTi.sapTi_LivingArea_Cooling
                    pCalc.aLoss1(i - 1) = dblLoss
                    pCalc.aGLR1(i - 1) = dblGLR
                    pCalc.aField86c(i - 1) = dblGainUtilisationFactor
                Case sapTi.sapTi_RestOfDwelling_Cooling
                    pCalc.aLoss2(i - 1) = dblLoss
                    pCalc.aGLR2(i - 1) = dblGLR
                    pCalc.aField89c(i - 1) = dblGainUtilisationFactor
                Case sapTi.sapTi_WholeDwelling_Cooling
                    pCalc.aLoss3(i - 1) = dblLoss
                    pCalc.aGLR3(i - 1) = dblGLR
                    pCalc.aField94c(i - 1) = dblGainUtilisationFactor
            End Select

        Next
    End Sub

#End Region

#Region " Calculations - Whole Dwelling Mean Internal Temperature"

    '
    ' Mean internal temperature for the given zone
    '
    Private Sub CalculateSAP_MIT(ByRef pCalc As SAP2009Calculations.SAP2009XMLresults, ByVal intType As SAP2009Calculations.sapTi, ByVal strRegion As String, ByVal strBoilerSource As String, ByVal lngBoilerCode As Long, ByVal intControlNumber As Integer, ByVal dblResponsiveness As Double, ByVal strPrimaryHeatingType As String, ByVal dblBoilerFraction2 As Double, ByVal strNoOfHeatingSystems As String, ByVal intControlNumber2 As Integer, ByVal dblResponsiveness2 As Double, ByVal intCalculationType As SAP2009Calculations.sapCalculationType)
        ' Remaining day budgets for the three pattern categories. The allocation loop below draws
        ' them down month by month.
        Dim dblB24_16_Part6 As Double
        Dim dblB24_9_Part6 As Double
        Dim dblB16_9_Part6 As Double
        Dim dblGA_months As Double ' utilisation factor
        Dim dblGB_months As Double ' heat transfer coefficient
        Dim dblGain As Double
        Dim dblTMP As Double
        Dim dblHLP As Double
        Dim dblTau As Double
        Dim dblAlpha As Double
        Dim dblHeatingTemperatureN As Double
        Dim dblTh As Double
        Dim dblExternalTemperature As Double
        Dim dblTotalResponsiveness As Double
        ' Temperature with no heating control. The second-system block reuses this variable for
        ' its own value.
        Dim dblMonthlyMeanTempSummer As Double ' internal temperature without control
        Dim dblMonthlyMeanTemp As Double
        Dim dblMonthlyMeanTempSummer2 As Double
        Dim dblMeanTempSummer2 As Double
        ' Set only inside the second-system block. It stays 0 when that block does not run, and
        ' the store step compares dblBoilerFraction2 against it.
        Dim dblMainFraction2 As Double = 0
        Dim dblTotalMainFraction As Double
        Dim dblSecondFraction As Double
        Dim dblHoursOff1 As Double
        Dim dblHoursOff2 As Double
        Dim dblU1_weekDay As Double
        Dim dblU2_weekDay As Double
        Dim dblT_weekDay As Double
        Dim dblU1_weekEnd As Double
        Dim dblU2_weekEnd As Double
        Dim dblT_weekEnd As Double
        Dim dblU1_weekDay2 As Double
        Dim dblU2_weekDay2 As Double
        Dim dblT_weekDay2 As Double
        Dim dblU1_weekEnd2 As Double
        Dim dblU2_weekEnd2 As Double
        Dim dblT_weekEnd2 As Double
        Dim blnNextMonth As Boolean
        Dim i As Integer
        Dim intArrayIndex As Integer
        Dim intWeekEndDays As Integer
        Dim intWeekDays As Integer
        Dim intWeekEndDays_CrossOver24_16 As Integer
        Dim intWeekDays_CrossOver24_9 As Integer
        Dim intWeekDays_CrossOver16_9 As Integer
        Dim intVariableDays24_9 As Integer
        Dim objResult As Object = Nothing
        ' Stays Nothing when the lookup is skipped or finds no row.
        Dim strWaterHeatingTime As String = Nothing
        Dim strTable As String
        Dim strField As String
        Dim strWhere As String
        '
        '' Get heating duration
        '
        If strCalculationType <> "FEE" And IsBoilerEfficiencySourcePackage(strBoilerSource) Then
            strTable = GetBoilerDatabaseTableName(strBoilerSource)
            strField = "HeatingDuration"
            ' The code is numeric and is concatenated into the filter unquoted.
            strWhere = "BoilerCode = " & lngBoilerCode
            If sqlFindField(strTable, strField, objResult, strWhere, Nothing) Then
                ' NullToZLS turns the found value into the heating duration string that the checks
                ' below compare.
                strWaterHeatingTime = NullToZLS(objResult, Nothing)
            End If

            '
            ' Variable heating duration, we assume a certain number of days depending
            ' on the PSR, some of these will have a crossover with the heating week
            ' end
            '
            If Me.EqualsPA(strWaterHeatingTime, "24", "16", "11", "V") Then
                ' a16_9 is written only when weekdays are left over, so clearing all three arrays
                ' first keeps values from a previous run out of months that get no allocation.
                For i = 1 To 12
                    intArrayIndex = i - 1
                    pCalc.a24_16(intArrayIndex) = 0
                    pCalc.a24_9(intArrayIndex) = 0
                    pCalc.a16_9(intArrayIndex) = 0
                Next
                If strWaterHeatingTime = "24" Then
                    ' Fixed budgets for the "24" code, consumed by the month loop below in the
                    ' order given.
                    dblB24_16_Part6 = 104
                    dblB24_9_Part6 = 261
                    dblB16_9_Part6 = 0
                ElseIf strWaterHeatingTime = "16" Then
                    dblB24_16_Part6 = 0
                    dblB24_9_Part6 = 0
                    dblB16_9_Part6 = 261
                ElseIf strWaterHeatingTime = "11" Then
                    dblB24_16_Part6 = 0
                    dblB24_9_Part6 = 0
                    ' With all budgets zero, every month's arrays stay 0, and the monthly average
                    ' becomes the actual weekday/weekend day-count split.
                    dblB16_9_Part6 = 0
                ElseIf strWaterHeatingTime = "V" Then
                    ' Budgets come from the PSR lookup table, interpolated and rounded to whole
                    ' days.
                    GetVariableHeatingDays(pCalc.dblPSR, dblB24_16_Part6, dblB24_9_Part6, dblB16_9_Part6)
                End If

                '
                '' Months are taken in the order Jan, Dec, Feb, Mar, Nov, Apr, Oct, then May to Sep
                '
                i = 1
                ' The Select Case at the end of the loop chains the months. Reaching 9, or any
                ' month outside the chain, ends the loop.
                blnNextMonth = True
                Do While blnNextMonth
                    intArrayIndex = i - 1
                    '
                    '' Extra heating days are first given to the week end days
                    '
                    intWeekEndDays = CInt(GetMonthlyValue("WeekEndDays", i))
                    intWeekDays = CInt(GetMonthlyValue("WeekDays", i))
                    ' Weekend days are filled first. For example, a budget of 104 with 9 weekend
                    ' days fills all 9 and leaves 95. A later budget of 3 fills 3 and leaves 6
                    ' weekend days over. A budget of 0 leaves all 9 over.
                    If dblB24_16_Part6 >= intWeekEndDays Then
                        pCalc.a24_16(intArrayIndex) = intWeekEndDays
                        intWeekEndDays_CrossOver24_16 = 0
                        dblB24_16_Part6 = dblB24_16_Part6 - intWeekEndDays
                    ElseIf dblB24_16_Part6 < intWeekEndDays And dblB24_16_Part6 > 0 Then
                        pCalc.a24_16(intArrayIndex) = dblB24_16_Part6
                        intWeekEndDays_CrossOver24_16 = CInt(intWeekEndDays - dblB24_16_Part6)
                        dblB24_16_Part6 = 0
                    Else
                        pCalc.a24_16(intArrayIndex) = 0
                        intWeekEndDays_CrossOver24_16 = intWeekEndDays
                    End If
                    ' Weekend days not taken by the first category join the weekdays. For example,
                    ' 22 weekdays plus 6 weekend days gives 28.
                    intVariableDays24_9 = intWeekDays + intWeekEndDays_CrossOver24_16
                    '
                    '' Then the week days and any week end days left over
                    '
                    If dblB24_9_Part6 >= intVariableDays24_9 Then
                        pCalc.a24_9(intArrayIndex) = intVariableDays24_9
                        intWeekDays_CrossOver24_9 = 0
                        dblB24_9_Part6 = dblB24_9_Part6 - intVariableDays24_9
                    ElseIf dblB24_9_Part6 < intVariableDays24_9 And dblB24_9_Part6 > 0 Then
                        pCalc.a24_9(intArrayIndex) = dblB24_9_Part6
                        intWeekDays_CrossOver24_9 = CInt(intWeekDays - dblB24_9_Part6)
                        dblB24_9_Part6 = 0
                    Else
                        pCalc.a24_9(intArrayIndex) = 0
                        intWeekDays_CrossOver24_9 = intWeekDays
                    End If
                    ' Weekdays left over are offered to the third budget. When the budget is
                    ' smaller, the month gets whatever is left, which may be 0.
                    intWeekDays_CrossOver16_9 = intWeekDays_CrossOver24_9
                    If intWeekDays_CrossOver16_9 > 0 Then
                        If dblB16_9_Part6 >= intWeekDays_CrossOver16_9 Then
                            pCalc.a16_9(intArrayIndex) = intWeekDays_CrossOver16_9
                            dblB16_9_Part6 = dblB16_9_Part6 - intWeekDays_CrossOver16_9
                        Else
                            pCalc.a16_9(intArrayIndex) = dblB16_9_Part6
                            dblB16_9_Part6 = 0
                        End If
                    End If
                    ' Next month in the allocation chain, so winter months draw from the budgets
                    ' before summer months.
                    Select Case i
                        Case 1
                            i = 12
                        Case 12
                            i = 2
                        Case 2
                            i = 3
                        Case 3
                            i = 11
                        Case 11
                            i = 4
                        Case 4
                            i = 10
                        Case 10
                            i = 5
                        Case 5
                            i = 6
                        Case 6
                            i = 7
                        Case 7
                            i = 8
                        Case 8
                            i = 9
                        Case Else
                            blnNextMonth = False
                    End Select
                Loop
            End If
        End If

        '
        '' Mean internal temperature per month
        '
        For i = 1 To 12
            intArrayIndex = i - 1
            '
            ' Get input data
            '
            dblTMP = pCalc.dblField35
            ' Heat loss parameter for this month. Rest-of-dwelling zones cap it on the next lines.
            dblHLP = pCalc.aField40(intArrayIndex)
            ' The rest of dwelling caps the heat loss parameter at 6, while the living area
            ' uses it as is. For example, 8 becomes 6, so control 1 gives 18.
            If (intType = sapTi.sapTi_RestOfDwelling Or intType = sapTi.sapTi_RestOfDwelling_Cooling) And dblHLP > 6 Then
                dblHLP = 6
            End If
            '
            '' Get Tau and hence Alpha
            '
            dblTau = dblTMP / (3.6 * dblHLP)
            ' For example, dblField35 250 and HLP 2.5 give tau 250 / 9 = 27.78 and alpha 4 + 6.94
            ' = 10.94.
            dblAlpha = 4 + 0.25 * dblTau
            '
            '' Get Heating Temperature
            '
            If intType = sapTi.sapTi_LivingArea Or intType = sapTi.sapTi_LivingArea_Cooling Then
                ' Same targets as in CalculateSAP_UF, but the rest-of-dwelling branch uses the
                ' capped HLP. For example, HLP 8 becomes 6, giving 21 - 6 + 3.06 = 18.06 for
                ' controls other than 1.
                dblHeatingTemperatureN = dblHeatingTemperature
            ElseIf intType = sapTi.sapTi_RestOfDwelling Or intType = sapTi.sapTi_RestOfDwelling_Cooling Then
                If intControlNumber = 1 Then
                    dblHeatingTemperatureN = dblHeatingTemperature - 0.5 * dblHLP
                Else
                    dblHeatingTemperatureN = dblHeatingTemperature - dblHLP + 0.085 * dblHLP ^ 2
                End If
            End If
            dblTh = dblHeatingTemperatureN
            '
            '' Get external temperature
            '
            If intType >= sapTi.sapTi_LivingArea_Cooling And IsSummerMonth(i) Then
                Dim strMET As String
                strMET = GetCoolingFieldNameMET(i)
                dblExternalTemperature = GetCoolingValue(strMET, strRegion)
            ElseIf UseLatestFuelPrices = True Or intCalculationType = sapCalculationType.sapCalculationType_RHI Then
                dblExternalTemperature = GetRHI_ExternalTemperature(strRegion, i)
            Else
                dblExternalTemperature = GetMonthlyValue("ExternalTemperature", i)
            End If
            '
            '' Responsiveness of controls
            '
            If IsMH_Community(strPrimaryHeatingType) Then
                dblTotalResponsiveness = dblResponsiveness
            ElseIf strNoOfHeatingSystems = HeatingSystem_Single Then
                dblTotalResponsiveness = dblResponsiveness
            Else
                dblTotalResponsiveness = dblBoilerFraction2 * dblResponsiveness2 + (1 - dblBoilerFraction2) * dblResponsiveness
            End If
            '
            '' Get utilisation factor
            '
            If intType = sapTi.sapTi_LivingArea Then
                dblGA_months = pCalc.aField86(intArrayIndex)
            ElseIf intType = sapTi.sapTi_RestOfDwelling Then
                dblGA_months = pCalc.aField89(intArrayIndex)
            ElseIf intType = sapTi.sapTi_LivingArea_Cooling Then
                dblGA_months = pCalc.aField86c(intArrayIndex)
            ElseIf intType = sapTi.sapTi_RestOfDwelling_Cooling Then
                dblGA_months = pCalc.aField89c(intArrayIndex)
            End If
            '
            '' Get gains
            '
            If intType = sapTi.sapTi_LivingArea Or intType = sapTi.sapTi_RestOfDwelling Then
                ' Unlike CalculateSAP_UF, cooling zones read aField103 for every month, not just
                ' summer months.
                dblGain = pCalc.aField84(intArrayIndex)
            Else
                dblGain = pCalc.aField103(intArrayIndex)
            End If
            ' Uncontrolled temperature = (1 - R) * (Th - 2) + R * (external + factor * gain /
            ' coefficient). For example, R 0.9, Th 21, external 7, factor 0.95, gain 400 and
            ' coefficient 200 give 0.1 * 19 + 0.9 * 8.9 = 9.91.
            dblGB_months = pCalc.aField39(intArrayIndex)
            ' Internal temperature (no control)
            dblMonthlyMeanTempSummer = (1 - dblTotalResponsiveness) * (dblTh - 2) + dblTotalResponsiveness * (dblExternalTemperature + dblGA_months * dblGain / dblGB_months)
            '
            '' Temperature reduction: weekday
            '
            If intType = sapTi.sapTi_LivingArea Or intType = sapTi.sapTi_LivingArea_Cooling Then
                ' Two off periods per weekday: 7 and 8 hours for the living area and for controls
                ' 1 and 2, and 9 and 8 hours for higher control numbers.
                dblHoursOff1 = 7
                dblHoursOff2 = 8
            ElseIf intControlNumber <= 2 Then
                dblHoursOff1 = 7
                dblHoursOff2 = 8
            Else
                dblHoursOff1 = 9
                dblHoursOff2 = 8
            End If
            ' The reduction is quadratic while the hours off fit within alpha and linear after. At
            ' hours off = alpha both give 0.5 * alpha * (Th - T) / 24, so there
            ' is no jump. For example, Th 21, uncontrolled 15, alpha 10.94 and 7 hours give 0.5 *
            ' 49 * 6 / (24 * 10.94) = 0.56.
            If dblHoursOff1 <= dblAlpha Then
                dblU1_weekDay = 0.5 * Math.Pow(dblHoursOff1, 2) * (dblTh - dblMonthlyMeanTempSummer) / (24 * dblAlpha)
            Else
                ' For example, alpha 6, Th 21, uncontrolled 15 and 7 hours off give 6 * (7 - 3) /
                ' 24 = 1.0.
                dblU1_weekDay = (dblTh - dblMonthlyMeanTempSummer) * (dblHoursOff1 - 0.5 * dblAlpha) / 24
            End If

            If dblHoursOff2 <= dblAlpha Then
                dblU2_weekDay = 0.5 * Math.Pow(dblHoursOff2, 2) * (dblTh - dblMonthlyMeanTempSummer) / (24 * dblAlpha)
            Else
                dblU2_weekDay = (dblTh - dblMonthlyMeanTempSummer) * (dblHoursOff2 - 0.5 * dblAlpha) / 24
            End If
            ' For example, alpha 10.94, Th 21 and uncontrolled 15 give reductions of 0.56 and
            ' 1.46, so the weekday temperature is 18.98.
            dblT_weekDay = dblTh - (dblU1_weekDay + dblU2_weekDay)
            '
            '' Temperature reduction: weekend
            '
            If intType = sapTi.sapTi_LivingArea Or intType = sapTi.sapTi_LivingArea_Cooling Then
                ' The living area and controls 1 and 2 have no first off period at weekends.
                ' Higher controls repeat the weekday hours, so their weekend and weekday
                ' temperatures match.
                dblHoursOff1 = 0
                dblHoursOff2 = 8
            ElseIf intControlNumber <= 2 Then
                dblHoursOff1 = 0
                dblHoursOff2 = 8
            Else
                dblHoursOff1 = 9
                dblHoursOff2 = 8
            End If
            If dblHoursOff1 <= dblAlpha Then
                ' Zero hours off take the quadratic branch and give a reduction of 0.
                dblU1_weekEnd = 0.5 * Math.Pow(dblHoursOff1, 2) * (dblTh - dblMonthlyMeanTempSummer) / (24 * dblAlpha)
            Else
                dblU1_weekEnd = (dblTh - dblMonthlyMeanTempSummer) * (dblHoursOff1 - 0.5 * dblAlpha) / 24
            End If

            If dblHoursOff2 <= dblAlpha Then
                dblU2_weekEnd = 0.5 * Math.Pow(dblHoursOff2, 2) * (dblTh - dblMonthlyMeanTempSummer) / (24 * dblAlpha)
            Else
                dblU2_weekEnd = (dblTh - dblMonthlyMeanTempSummer) * (dblHoursOff2 - 0.5 * dblAlpha) / 24
            End If
            ' Mean internal temperature (weekend)
            dblT_weekEnd = dblTh - (dblU1_weekEnd + dblU2_weekEnd)
            '
            '' Mean internal temperature - whole month
            '
            If strCalculationType <> "FEE" And IsBoilerEfficiencySourcePackage(strBoilerSource) Then
                If Me.EqualsPA(strWaterHeatingTime, "24", "16", "11", "V") Then
                    intWeekEndDays = CInt(GetMonthlyValue("WeekEndDays", i))
                    intWeekDays = CInt(GetMonthlyValue("WeekDays", i))
                    ' Allocated 24-hour days are held at Th. The remaining weekend days, plus the
                    ' 16_9 days, use the weekend temperature, and the remaining weekdays use the
                    ' weekday temperature. For example, with 9 weekend days and 22 weekdays fully
                    ' allocated to 24_16 and 24_9, the result is 31 * Th / 31 = Th.
                    dblMonthlyMeanTemp = (pCalc.a24_16(intArrayIndex) + pCalc.a24_9(intArrayIndex)) * dblTh
                    dblMonthlyMeanTemp = dblMonthlyMeanTemp + (intWeekEndDays - pCalc.a24_16(intArrayIndex) + pCalc.a16_9(intArrayIndex)) * dblT_weekEnd
                    dblMonthlyMeanTemp = dblMonthlyMeanTemp + (intWeekDays - pCalc.a16_9(intArrayIndex) - pCalc.a24_9(intArrayIndex)) * dblT_weekDay
                    dblMonthlyMeanTemp = dblMonthlyMeanTemp / (intWeekEndDays + intWeekDays)
                Else
                    ' For example, weekday 18.98 and weekend 19.54 give (94.9 + 39.08) / 7 =
                    ' 19.14.
                    dblMonthlyMeanTemp = (5 * dblT_weekDay + 2 * dblT_weekEnd) / 7
                End If
            Else
                dblMonthlyMeanTemp = (5 * dblT_weekDay + 2 * dblT_weekEnd) / 7
            End If
            '
            '' Mean internal temperature with different heating patterns for two heating systems (rest of dwelling)
            '
            If (intType = sapTi.sapTi_RestOfDwelling Or intType = sapTi.sapTi_RestOfDwelling_Cooling) And strNoOfHeatingSystems = HeatingSystem_Separate And intControlNumber2 <> intControlNumber Then
                ' This block overwrites the first-system working values (heat loss parameter, tau, alpha,
                ' Th, external temperature). Afterwards only the ...2 results, dblMonthlyMeanTemp
                ' and the first-system U and T values are read, and those are kept in separate
                ' variables.
                dblTMP = pCalc.dblField35
                dblHLP = pCalc.aField40(intArrayIndex)    ' heat loss parameter (40)
                ' The second system's rest-of-dwelling HLP is capped at 6, as for the first.
                If dblHLP > 6 Then
                    dblHLP = 6
                End If
                dblTau = dblTMP / (3.6 * dblHLP)    ' Time Constant
                dblAlpha = 4 + 0.25 * dblTau
                ' The heating temperature follows the second system's control number.
                If intControlNumber2 = 1 Then
                    dblHeatingTemperatureN = dblHeatingTemperature - 0.5 * dblHLP
                Else
                    dblHeatingTemperatureN = dblHeatingTemperature - dblHLP + 0.085 * dblHLP ^ 2
                End If
                dblTh = dblHeatingTemperatureN
                '
                '' Get external temperature
                '
                If intType >= sapTi.sapTi_LivingArea_Cooling And IsSummerMonth(i) Then
                    Dim strMET As String
                    strMET = GetCoolingFieldNameMET(i)
                    dblExternalTemperature = GetCoolingValue(strMET, strRegion)
                ElseIf UseLatestFuelPrices = True Or intCalculationType = sapCalculationType.sapCalculationType_RHI Then
                    dblExternalTemperature = GetRHI_ExternalTemperature(strRegion, i)
                Else
                    dblExternalTemperature = GetMonthlyValue("ExternalTemperature", i)
                End If

                ' Responsiveness of controls
                dblTotalResponsiveness = dblBoilerFraction2 * dblResponsiveness2 + (1 - dblBoilerFraction2) * dblResponsiveness
                '
                '' Get utilisation factor and gains
                '
                If intType = sapTi.sapTi_RestOfDwelling Then
                    ' Heating reads aField89b, which CalculateSAP_UF writes for
                    ' sapTi_RestOfDwelling_MH2. Cooling reuses aField89c from the first system.
                    dblGA_months = pCalc.aField89b(intArrayIndex)
                    dblGain = pCalc.aField84(intArrayIndex)
                Else
                    dblGA_months = pCalc.aField89c(intArrayIndex)
                    dblGain = pCalc.aField103(intArrayIndex)
                End If
                dblGB_months = pCalc.aField39(intArrayIndex)
                ' Internal temperature (no control)
                dblMonthlyMeanTempSummer = (1 - dblTotalResponsiveness) * (dblTh - 2) + dblTotalResponsiveness * (dblExternalTemperature + dblGA_months * dblGain / dblGB_months)
                '
                '' Temperature reduction: weekday
                '
                If intControlNumber2 <= 2 Then
                    dblHoursOff1 = 7
                    dblHoursOff2 = 8
                Else
                    dblHoursOff1 = 9
                    dblHoursOff2 = 8
                End If
                If dblHoursOff1 <= dblAlpha Then
                    dblU1_weekDay2 = 0.5 * Math.Pow(dblHoursOff1, 2) * (dblTh - dblMonthlyMeanTempSummer) / (24 * dblAlpha)
                Else
                    dblU1_weekDay2 = (dblTh - dblMonthlyMeanTempSummer) * (dblHoursOff1 - 0.5 * dblAlpha) / 24
                End If

                If dblHoursOff2 <= dblAlpha Then
                    dblU2_weekDay2 = 0.5 * Math.Pow(dblHoursOff2, 2) * (dblTh - dblMonthlyMeanTempSummer) / (24 * dblAlpha)
                Else
                    dblU2_weekDay2 = (dblTh - dblMonthlyMeanTempSummer) * (dblHoursOff2 - 0.5 * dblAlpha) / 24
                End If

                dblT_weekDay2 = dblTh - (dblU1_weekDay2 + dblU2_weekDay2)
                '
                '' Temperature reduction: weekend
                '
                If intControlNumber2 <= 2 Then
                    dblHoursOff1 = 0
                    dblHoursOff2 = 8
                Else
                    dblHoursOff1 = 9
                    dblHoursOff2 = 8
                End If
                If dblHoursOff1 <= dblAlpha Then
                    dblU1_weekEnd2 = 0.5 * Math.Pow(dblHoursOff1, 2) * (dblTh - dblMonthlyMeanTempSummer) / (24 * dblAlpha)
                Else
                    dblU1_weekEnd2 = (dblTh - dblMonthlyMeanTempSummer) * (dblHoursOff1 - 0.5 * dblAlpha) / 24
                End If

                If dblHoursOff2 <= dblAlpha Then
                    dblU2_weekEnd2 = 0.5 * Math.Pow(dblHoursOff2, 2) * (dblTh - dblMonthlyMeanTempSummer) / (24 * dblAlpha)
                Else
                    dblU2_weekEnd2 = (dblTh - dblMonthlyMeanTempSummer) * (dblHoursOff2 - 0.5 * dblAlpha) / 24
                End If
                ' Weekend temperature for the second system. It is combined with the weekday value
                ' in a fixed 5:2 ratio below, not by allocated days.
                dblT_weekEnd2 = dblTh - (dblU1_weekEnd2 + dblU2_weekEnd2)
                ' Mean internal temperature for heating system 2
                dblMonthlyMeanTempSummer2 = (5 * dblT_weekDay2 + 2 * dblT_weekEnd2) / 7

                '
                '' Rest of dwelling temperature weighted by the fractions of both heating systems
                '
                dblMainFraction2 = 1 - pCalc.dblField91
                ' When dblField203 exceeds 1 - dblField91, the weighted result is set to 0.
                If pCalc.dblField203 > dblMainFraction2 Then
                    dblMeanTempSummer2 = 0.0
                Else
                    ' The two weights sum to 1. For example, dblField91 0.3 and dblBoilerFraction2
                    ' 0.2 give 0.714 and 0.286, so 19.14 and 18.5 blend to about 18.96.
                    dblTotalMainFraction = (1 - dblBoilerFraction2 - pCalc.dblField91) / (1 - pCalc.dblField91)
                    dblSecondFraction = dblBoilerFraction2 / (1 - pCalc.dblField91)
                    dblMeanTempSummer2 = dblMonthlyMeanTemp * dblTotalMainFraction + dblMonthlyMeanTempSummer2 * dblSecondFraction
                End If
            End If
            '
            '' Store results
            '
            If intType = sapTi.sapTi_LivingArea Then
                ' Only the living-area heating case keeps the weekday and weekend intermediates.
                pCalc.aU1weekDay1(intArrayIndex) = dblU1_weekDay
                pCalc.aU2weekDay1(intArrayIndex) = dblU2_weekDay
                pCalc.aTweekDay1(intArrayIndex) = dblT_weekDay
                pCalc.aU1weekEnd1(intArrayIndex) = dblU1_weekEnd
                pCalc.aU2weekEnd1(intArrayIndex) = dblU2_weekEnd
                pCalc.aTweekEnd1(intArrayIndex) = dblT_weekEnd
                pCalc.aField87(intArrayIndex) = dblMonthlyMeanTemp
            ElseIf intType = sapTi.sapTi_LivingArea_Cooling Then
                pCalc.aField87c(intArrayIndex) = dblMonthlyMeanTemp
            ElseIf intType = sapTi.sapTi_RestOfDwelling Then
                ' The first-system weekday and weekend temperatures are kept for the rest of
                ' dwelling, whichever branch below sets aField90.
                pCalc.aTweekDay2(intArrayIndex) = dblT_weekDay
                pCalc.aTweekEnd2(intArrayIndex) = dblT_weekEnd
                If IsMH_Community(strPrimaryHeatingType) Then
                    pCalc.aField90(intArrayIndex) = dblMonthlyMeanTemp
                ElseIf strNoOfHeatingSystems = HeatingSystem_Separate And intControlNumber2 <> intControlNumber Then
                    ' Heating system 1 has a different heating pattern than heating system 2
                    If dblBoilerFraction2 > dblMainFraction2 Then
                        ' When the second system's fraction exceeds 1 - dblField91, its own
                        ' temperature is used alone, and the per-system breakdown arrays are not
                        ' written.
                        pCalc.aField90(intArrayIndex) = dblMonthlyMeanTempSummer2
                    Else
                        '
                        '' Main 1 Control 1
                        '
                        pCalc.aU1weekDay1R1(intArrayIndex) = dblU1_weekDay
                        ' Breakdown for the first control, stored alongside the second control's
                        ' values so that both can be reported.
                        pCalc.aU2weekDay1R1(intArrayIndex) = dblU2_weekDay
                        pCalc.aTweekDay1R1(intArrayIndex) = dblT_weekDay
                        pCalc.aU1weekEnd1R1(intArrayIndex) = dblU1_weekEnd
                        pCalc.aU2weekEnd1R1(intArrayIndex) = dblU2_weekEnd
                        pCalc.aTweekEnd1R1(intArrayIndex) = dblT_weekEnd
                        pCalc.aField90a(intArrayIndex) = dblMonthlyMeanTemp
                        '
                        '' Main 1 Control 2
                        '
                        pCalc.aU1weekDay1R2(intArrayIndex) = dblU1_weekDay2
                        pCalc.aU2weekDay1R2(intArrayIndex) = dblU2_weekDay2
                        pCalc.aTweekDay1R2(intArrayIndex) = dblT_weekDay2
                        pCalc.aU1weekEnd1R2(intArrayIndex) = dblU1_weekEnd2
                        pCalc.aU2weekEnd1R2(intArrayIndex) = dblU2_weekEnd2
                        pCalc.aTweekEnd1R2(intArrayIndex) = dblT_weekEnd2
                        pCalc.aField90b(intArrayIndex) = dblMonthlyMeanTempSummer2
                        '
                        '' Whole dwelling
                        '
                        pCalc.aField90(intArrayIndex) = dblMeanTempSummer2
                    End If
                Else
                    ' Single or same-control systems store the first-system average directly.
                    pCalc.aField90(intArrayIndex) = dblMonthlyMeanTemp
                End If
            ElseIf intType = sapTi.sapTi_RestOfDwelling_Cooling Then
                If IsMH_Community(strPrimaryHeatingType) Then
                    pCalc.aField90c(intArrayIndex) = dblMonthlyMeanTemp
                ElseIf strNoOfHeatingSystems = HeatingSystem_Separate And intControlNumber2 <> intControlNumber Then
                    ' The cooling variant has no dblBoilerFraction2 test and stores the weighted
                    ' value, which is 0 when the dblField203 check was met.
                    pCalc.aField90c(intArrayIndex) = dblMeanTempSummer2
                Else
                    pCalc.aField90c(intArrayIndex) = dblMonthlyMeanTemp
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Finds day budgets for a PSR: an exact table row if one exists, or else values interpolated
    ''' between the nearest lower and higher rows and rounded. A missing lower row gives fixed
    ''' budgets, and a missing higher row gives zeros. The ByRef outputs are cleared first, so every
    ''' path sets all three.
    ''' </summary>
    Private Sub GetVariableHeatingDays(ByVal dblPSR As Double, ByRef dbl24_16 As Double, ByRef dbl24_9 As Double, ByRef dbl16_9 As Double)
        Const intArray As Integer = 3
        Const intArray24_16 As Integer = 1
        Const intArray24_9 As Integer = 2
        Const intArray16_9 As Integer = 3
        '
        Dim strFields(intArray) As String
        Dim objValues(intArray) As Object
        '
        Dim dblPSR1 As Double
        Dim dblDays1_24_16 As Double
        Dim dblDays1_24_9 As Double
        Dim dblDays1_16_9 As Double
        Dim dblPSR2 As Double
        Dim dblDays2_24_16 As Double
        Dim dblDays2_24_9 As Double
        Dim dblDays2_16_9 As Double
        Dim blnFoundExact As Boolean = False
        Dim strTable As String
        Dim strWhere As String
        Dim strField As String
        '
        strFields(0) = "PSR"
        strFields(1) = "Days24_16"
        strFields(2) = "Days24_9"
        strFields(3) = "Days16_9"
        '
        dbl24_16 = 0.0
        dbl24_9 = 0.0
        dbl16_9 = 0.0
        strTable = "991 RdSAP2009-SAP_VariableHeatingDuration"
        strWhere = "PSR = " & dblPSR
        ' An exact PSR match sets all three outputs and skips both neighbour lookups.
        If sqlFindFields(strTable, strFields, objValues, strWhere, Nothing) Then
            '
            blnFoundExact = True
            dbl24_16 = NullToDouble(objValues(intArray24_16), 0.0)
            dbl24_9 = NullToDouble(objValues(intArray24_9), 0.0)
            dbl16_9 = NullToDouble(objValues(intArray16_9), 0.0)
        End If
        '
        If blnFoundExact = False Then
            strWhere = "PSR < " & dblPSR
            strField = "PSR DESC"
            ' The "PSR DESC" argument goes with the PSR < filter, and the row returned supplies
            ' the lower interpolation point.
            If sqlFindFields(strTable, strFields, objValues, strWhere, strField) Then
                dblPSR1 = NullToDouble(objValues(0), 0.0)
                dblDays1_24_16 = NullToDouble(objValues(intArray24_16), 0.0)
                dblDays1_24_9 = NullToDouble(objValues(intArray24_9), 0.0)
                dblDays1_16_9 = NullToDouble(objValues(intArray16_9), 0.0)
            Else
                ' With no lower row, fixed budgets are set and the flag stops the upper lookup and
                ' the interpolation.
                blnFoundExact = True
                dbl24_16 = 57.0
                dbl24_9 = 143.0
                dbl16_9 = 8.0
            End If
        End If

        If blnFoundExact = False Then
            strWhere = "PSR > " & dblPSR
            strField = "PSR"
            ' The "PSR" argument goes with the PSR > filter, and the row returned supplies the
            ' upper interpolation point.
            If sqlFindFields(strTable, strFields, objValues, strWhere, strField) Then
                dblPSR2 = NullToDouble(objValues(0), 0.0)
                dblDays2_24_16 = NullToDouble(objValues(intArray24_16), 0.0)
                dblDays2_24_9 = NullToDouble(objValues(intArray24_9), 0.0)
                dblDays2_16_9 = NullToDouble(objValues(intArray16_9), 0.0)
            Else
                ' With no higher row, all three budgets are zero.
                blnFoundExact = True
                dbl24_16 = 0.0
                dbl24_9 = 0.0
                dbl16_9 = 0.0
            End If
        End If

        If blnFoundExact = False Then
            dbl24_16 = InterPolate(dblPSR1, dblPSR2, dblPSR, dblDays1_24_16, dblDays2_24_16)
            dbl24_9 = InterPolate(dblPSR1, dblPSR2, dblPSR, dblDays1_24_9, dblDays2_24_9)
            dbl16_9 = InterPolate(dblPSR1, dblPSR2, dblPSR, dblDays1_16_9, dblDays2_16_9)
            ' Math.Round with no mode rounds halves to the even number, so 12.5 becomes 12 and
            ' 13.5 becomes 14.
            dbl24_16 = Math.Round(dbl24_16, 0)
            dbl24_9 = Math.Round(dbl24_9, 0)
            dbl16_9 = Math.Round(dbl16_9, 0)
        End If
    End Sub

#End Region

#Region " Calculations - Determine heating period temperature (HPT) for rest of dwelling "

    ''' <summary>
    ''' This writes the rest-of-dwelling heating temperature per month into aField88, with the
    ''' heat loss parameter capped at 6. For separate systems with different controls, the second
    ''' control's value overwrites aField88 when dblBoilerFraction2 exceeds 1 - dblField91, and
    ''' otherwise goes to aField88b.
    ''' </summary>
    Private Sub CalculateSAP_HPT(ByRef pCalc As SAP2009Calculations.SAP2009XMLresults, ByVal intControlNumber As Integer, ByVal strNoOfHeatingSystems As String, ByVal intControlNumber2 As Integer, ByVal dblBoilerFraction2 As Double)
        '
        Dim dblHLP As Double
        Dim dblMainFraction2 As Double = 0
        Dim dblHeatingTemperature_rest_of_dwelling As Double
        '
        ' Heating temperature for the rest of dwelling using heating system 1 control
        '
        For i As Integer = 1 To 12
            ' The cap means HLP 7 is treated as 6. Control 1 then gives 21 - 3 = 18, and other
            ' controls give 21 - 6 + 3.06 = 18.06.
            dblHLP = pCalc.aField40(i - 1)
            If dblHLP > 6 Then
                dblHLP = 6
            End If
            If intControlNumber = 1 Then
                dblHeatingTemperature_rest_of_dwelling = dblHeatingTemperature - 0.5 * dblHLP
            Else
                dblHeatingTemperature_rest_of_dwelling = dblHeatingTemperature - dblHLP + 0.085 * dblHLP ^ 2
            End If
            pCalc.aField88(i - 1) = dblHeatingTemperature_rest_of_dwelling
        Next

        ' The second pass runs only for separate systems with different control numbers, and uses
        ' the second control's formula.
        If strNoOfHeatingSystems = HeatingSystem_Separate And intControlNumber2 <> intControlNumber Then
            dblMainFraction2 = 1 - pCalc.dblField91
            For i As Integer = 1 To 12
                dblHLP = pCalc.aField40(i - 1)
                If dblHLP > 6 Then
                    dblHLP = 6
                End If
                If intControlNumber2 = 1 Then
                    dblHeatingTemperature_rest_of_dwelling = dblHeatingTemperature - 0.5 * dblHLP
                Else
                    dblHeatingTemperature_rest_of_dwelling = dblHeatingTemperature - dblHLP + 0.085 * dblHLP ^ 2
                End If
                ' Same test as in CalculateSAP_MIT's store step. When it passes, the second
                ' control's value replaces the first in aField88.
                If dblBoilerFraction2 > dblMainFraction2 Then
                    pCalc.aField88(i - 1) = dblHeatingTemperature_rest_of_dwelling  ' Main 1 Control 1
                Else
                    pCalc.aField88b(i - 1) = dblHeatingTemperature_rest_of_dwelling ' Main 1 Control 2
                End If
            Next
        End If

    End Sub

#End Region

#Region " Mean monthly temperature for cooling"

    ''' <summary>
    ''' Gives the cooling-table column for June, July or August, and Nothing for any other month.
    ''' The callers here reach it only when IsSummerMonth is true.
    ''' </summary>
    Private Function GetCoolingFieldNameMET(ByVal intMonth As Integer) As String
        If intMonth = 6 Then
            GetCoolingFieldNameMET = "MET_Jun"
        ElseIf intMonth = 7 Then
            GetCoolingFieldNameMET = "MET_Jul"
        ElseIf intMonth = 8 Then
            GetCoolingFieldNameMET = "MET_Aug"
        Else
            GetCoolingFieldNameMET = Nothing
        End If
    End Function

    ''' <summary>
    ''' Column-name counterpart for June to August. Other months give Nothing.
    ''' </summary>
    Private Function GetCoolingFieldNameSR(ByVal intMonth As Integer) As String
        If intMonth = 6 Then
            GetCoolingFieldNameSR = "SR_Jun"
        ElseIf intMonth = 7 Then
            GetCoolingFieldNameSR = "SR_Jul"
        ElseIf intMonth = 8 Then
            GetCoolingFieldNameSR = "SR_Aug"
        Else
            GetCoolingFieldNameSR = Nothing
        End If
    End Function

    ''' <summary>
    ''' Reads one column for the region, which sqlText quotes, from the cooling table. It returns
    ''' 0.0 when no row is found or the value is null.
    ''' </summary>
    Private Function GetCoolingValue(ByVal strFieldName As String, ByVal strRegion As String) As Double
        Dim objMET As Object = Nothing
        GetCoolingValue = 0.0
        If sqlFindField("991 RdSAP2009-SAP_MET", strFieldName, objMET, "Region = " & sqlText(strRegion), Nothing) Then
            GetCoolingValue = NullToDouble(objMET, 0.0)
        End If
    End Function

#End Region

End Class
