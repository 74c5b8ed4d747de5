' Works out a dwelling's monthly internal heat gains and its solar gains through glazing, reading
' factors from lookup tables through the inherited SQL helpers. CalculateSAP_InternalGains fills
' per-month gain arrays on pCalc for occupants, lighting, appliances, cooking, pumps and fans,
' water heating and losses, and totals them. CalculateSAP_SolarGains then builds per-opening solar
' gains and adds them to that total, so it needs the internal totals to exist first. Both run
' either as a heating pass, which fills the plain arrays for all twelve months, or as a cooling
' pass, which fills only the arrays ending in c, and only for summer months. Option Compare Text
' makes the string equality tests below case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Math

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    Public Const dblSummerTemperature As Double = 24 '59(6)
    ''' <summary>
    ''' Fixed latitude in degrees that CalculateSAP_SolarGains uses in the heating pass when no
    ''' regional latitude is read.
    ''' </summary>
    Public Const dblLatitudeUK As Double = 53.4 '59(8)

#Region "Error Variables"

#End Region

    ''' <summary>
    ''' Each monthly loop maps month j (1 to 12) to array slot j - 1. When fCalculateCooling is set,
    ''' only the c arrays are written, and only for months where IsSummerMonth is true; the other
    ''' months and the plain arrays are left as they were. When it is clear, the plain arrays are
    ''' written for all months. The CO2 and summary fields are set only in the heating pass.
    ''' </summary>
    Private Sub CalculateSAP_InternalGains(ByRef pCalc As SAP2009XMLresults, ByVal pData As SAP2009Data, ByRef CO2 As CO2Record,
                                           ByVal dblPumpsFansGains As Double, ByVal fCalculateCooling As Boolean,
                                           ByVal fReducedGains As Boolean, ByVal intCalculationType As sapCalculationType) '59(1a) 
        '-- local variables
        ' from the Method
        Dim pc As Double '59(2b)
        Dim ez As Double '59(2)
        Dim L2 As Double '59(2a)
        Dim c2 As Double '59(1c)
        Dim gL As Double '59(1b)
        Dim L4 As Double '59(1a)
        Dim M As Double '59(5)
        Dim za As Double '59(7)
        Dim H As Double '59(6a)
        Dim ea As Double '59(3a)
        Dim BB As Double '59(4)
        Dim gF As Double '59(6b)

        ' from the Sample Calcs (Combined Worksheets)
        Dim dblFloorArea As Double
        Dim L5 As Double
        Dim dblLightingDaylightFactor As Double
        Dim dblShadingFactorVeryLittle As Double
        Dim strFilter As String
        Dim dblTransmittanceFactor As Double
        Dim objOpening As SAP2009Data_Openings
        Dim objValue As Object = Nothing
        Dim T As Integer
        Dim j As Integer

        pc = pCalc.dblField42

        ' Reduced gains apply only in the heating pass; the cooling pass always uses the full
        ' factors. For example, with dblField42 = 2.5, occupants give 125 reduced against 150
        ' full, and cooking gives 35.5 against 52.5. Water heating za is -100 in both cases.
        If Not fCalculateCooling And fReducedGains Then
            pc = 50 * pCalc.dblField42
            BB = 0.4
            gF = 0.67
            H = (23 + 5 * pCalc.dblField42)
            za = -40 * pCalc.dblField42
        Else
            pc = 60 * pCalc.dblField42
            BB = 1
            gF = 1
            H = (35 + 7 * pCalc.dblField42)
            za = -40 * pCalc.dblField42
        End If

        'column 3 of section 3a - Heat from occupants in month
        For j = 1 To 12
            T = j - 1
            If fCalculateCooling And IsSummerMonth(j) Then
                pCalc.aField66c(T) = pc
            ElseIf Not fCalculateCooling Then
                pCalc.aField66(T) = pc
            End If
        Next j

        'Column 2 of 3b annual average lighting energy
        dblFloorArea = pCalc.dblField4
        ' Annual lighting base grows with floor area times dblField42 raised to 0.4714. For
        ' example, 100 × 2.5 = 250 and 250^0.4714 ≈ 13.50, so ez ≈ 806.
        ez = 59.73 * Pow(dblFloorArea * pCalc.dblField42, 0.4714)

        'calulate fraction (L2) of installed low energy light fittings
        If pData.PercentLowEnergyLights > 0 Then 'low energy lights chosen
            ' Each percent of low energy lights removes half a percent of the base. For example,
            ' 40% gives L2 = 1 - 0.5 × 0.4 = 0.8, and 100% gives 0.5.
            L2 = 1 - (0.5 * (pData.PercentLowEnergyLights / 100))
        Else
            L2 = 1
        End If
        '-item 5
        'calculate reduction factor (L5) due to solar gains through windows for lighting

        strFilter = "Shading = " + sqlText(pData.Shading)
        ' The first lookup takes the light factor for the dwelling's own shading into
        ' dblShadingFactorVeryLittle. The second takes the factor for the "Very little" row into
        ' dblLightingDaylightFactor. A missing row or null becomes 0, which zeroes the daylight
        ' contribution of the openings that use it.
        sqlFindField("991 RdSAP2009-SAP_SolarAccessFactors",
                     "LightFactor",
                     objValue,
                     strFilter,
                     Nothing)
        dblShadingFactorVeryLittle = NullToDouble(objValue, 0)
        strFilter = "Shading = " + sqlText("Very little")
        sqlFindField("991 RdSAP2009-SAP_SolarAccessFactors",
                     "LightFactor",
                     objValue,
                     strFilter,
                     Nothing)
        dblLightingDaylightFactor = NullToDouble(objValue, 0)

        L5 = 0
        For Each objOpening In pData.Openings ' step through the openings collection
            With objOpening
                If IsOpeningTypeGlazing(.OpeningTypeCode) Then 'add up areas of windows
                    ' Window-type openings use the dwelling's own shading factor; other glazing
                    ' types use the "Very little" factor. Each glazed opening adds 0.9 × area ×
                    ' glazing factor × frame factor × this factor, as worked out in GetL5.
                    dblTransmittanceFactor = IIf(IsOpeningTypeWindow(.OpeningTypeCode),
                                                 dblShadingFactorVeryLittle,
                                                 dblLightingDaylightFactor)
                    L5 = L5 + GetL5(.SourceCode,
                                    .ConstructionCode,
                                    .Area,
                                    .FrameFactor,
                                    dblTransmittanceFactor)

                End If
            End With
        Next
        ' Daylight ratio: the summed effective glazing area per square metre of floor.
        gL = L5 / dblFloorArea


        ' The quadratic meets the flat 0.96 almost exactly at the threshold. At gL = 0.095 it
        ' gives 0.4711 - 0.9443 + 1.433 ≈ 0.9598. At gL = 0.05 it gives about 1.067, so very
        ' little glazing raises lighting use.
        If gL <= 0.095 Then
            c2 = 52.2 * Pow(gL, 2) - 9.94 * gL + 1.433
        Else
            c2 = 0.96
        End If
        L4 = ez * L2 * c2


        'column 3 of section 3b
        For j = 1 To 12 'E9 =$C$59*(1+0.5*COS(2*PI()*(9-0.2)/12))*B67/365
            ' Monthly lighting share peaks in winter. For j = 1 the factor is 1 + 0.5 × cos(0.419)
            ' ≈ 1.457, and for j = 7 it is about 0.543. It is then scaled by aField41(T)/365,
            ' treating aField41 as that month's day count.
            T = j - 1
            If fCalculateCooling And IsSummerMonth(j) Then
                pCalc.aELc(T) = (L4 * (1 + 0.5 * Cos(2 * PI * (j - 0.2) / 12)) * pCalc.aField41(T) / 365)
            ElseIf Not fCalculateCooling Then
                pCalc.aEL(T) = (L4 * (1 + 0.5 * Cos(2 * PI * (j - 0.2) / 12)) * pCalc.aField41(T) / 365)
            End If
        Next j
        ' M is the year's lighting energy in the heating pass, or the summer months only in the
        ' cooling pass. Only the heating total is kept in CO2.
        M = 0
        For j = 1 To 12
            T = j - 1
            If fCalculateCooling And IsSummerMonth(j) Then
                M = M + pCalc.aELc(T)
            ElseIf Not fCalculateCooling Then
                M = M + pCalc.aEL(T)
            End If
        Next j
        If Not fCalculateCooling Then
            CO2.dblLightingEnergy = M
        End If

        ' Converts monthly kWh to an average power in watts by dividing by 24 × the day count,
        ' keeping 85% and scaling by BB. For example, 60 kWh in a 31-day month with BB = 1 gives
        ' 60 × 0.85 × 1000 / 744 ≈ 68.5.
        For j = 1 To 12 'E9 =$C$63*C39*$C$64/1000/24/B67
            T = j - 1
            If fCalculateCooling And IsSummerMonth(j) Then
                pCalc.aField67c(T) = BB * pCalc.aELc(T) * 0.85 * 1000 / (24 * pCalc.aField41(T))
            ElseIf Not fCalculateCooling Then
                pCalc.aField67(T) = BB * pCalc.aEL(T) * 0.85 * 1000 / (24 * pCalc.aField41(T))
            End If
        Next j

        '-- Calculation for appliance gains < From SAP Worksheets - Combined Version.XLS - Worksheet 3 >

        'Annual average appliance energy
        ea = 207.8 * Pow(dblFloorArea * pCalc.dblField42, 0.4714) '59(3a)

        For j = 1 To 12
            ' Appliance use varies by ±15.7% over the year, peaking near the start. For j = 2 the
            ' factor is 1 + 0.157 × cos(0.115) ≈ 1.156.
            T = j - 1
            If fCalculateCooling And IsSummerMonth(j) Then
                pCalc.aEAc(T) = ea * (1 + 0.157 * Cos(2 * PI * (j - 1.78) / 12)) * pCalc.aField41(T) / 365
            ElseIf Not fCalculateCooling Then
                pCalc.aEA(T) = ea * (1 + 0.157 * Cos(2 * PI * (j - 1.78) / 12)) * pCalc.aField41(T) / 365
            End If
        Next j

        ' ea is reused: it is reset and becomes the sum of the monthly values just stored. Because
        ' of the cosine weighting and day counts, this can differ from the annual average above.
        ' That sum is what the appliance emissions line uses.
        ea = 0
        For j = 1 To 12
            T = j - 1
            If fCalculateCooling And IsSummerMonth(j) Then
                ea = ea + pCalc.aEAc(T)
            ElseIf Not fCalculateCooling Then
                ea = ea + pCalc.aEA(T)
            End If
        Next j

        ' Appliance energy becomes average watts the same way as lighting, but with gF in place of
        ' BB and no 0.85 factor.
        For j = 1 To 12
            T = j - 1
            If fCalculateCooling And IsSummerMonth(j) Then
                pCalc.aField68c(T) = gF * pCalc.aEAc(T) * 1000 / (24 * pCalc.aField41(T))
            ElseIf Not fCalculateCooling Then
                pCalc.aField68(T) = gF * pCalc.aEA(T) * 1000 / (24 * pCalc.aField41(T))
            End If
        Next j

        ' Appliance CO2 per m2 for the zero carbon check: the year's appliance energy, from the
        ' heating pass only, at the electricity factor.
        If Not fCalculateCooling Then pCalc.SHemissionsAppliances = ea * pCalc.dblEmissionsElectricity / dblFloorArea

        ' Section 3 - Heat from Cooking
        For j = 1 To 12
            ' Cooking gain is the same constant H in every month written.
            T = j - 1
            If fCalculateCooling And IsSummerMonth(j) Then
                pCalc.aField69c(T) = H
            ElseIf Not fCalculateCooling Then
                pCalc.aField69(T) = H
            End If
        Next j

        ' Cooking emissions per square metre come from a fixed term plus one per unit of
        ' dblField42. For example, 2.5 gives 179 divided by floor area. This runs in both passes.
        pCalc.SHemissionsCooking = (119 + 24 * pCalc.dblField42) / dblFloorArea '59(7) & 59(8)

        ' Both branches store the same lighting intermediates, so the summary values do not depend
        ' on whether low energy lights were chosen. The lighting total is copied only in the
        ' heating pass, after CO2.dblLightingEnergy has been set above.
        If pData.PercentLowEnergyLights > 0 Then
            pCalc.dblLightingEB = ez
            pCalc.dblLightingC1 = L2
            pCalc.dblLightingC2 = c2
            pCalc.dblLightingGL = gL
            If Not fCalculateCooling Then pCalc.dblLightingEL = CO2.dblLightingEnergy
        Else
            pCalc.dblLightingEB = ez
            pCalc.dblLightingC1 = L2
            pCalc.dblLightingC2 = c2
            pCalc.dblLightingGL = gL
            If Not fCalculateCooling Then pCalc.dblLightingEL = CO2.dblLightingEnergy
        End If

        'column 3 of section 3f 
        For j = 1 To 12
            T = j - 1
            ' The FEE calculation type zeroes both the heating and cooling pump and fan arrays for
            ' every month, whichever pass is running. Otherwise the cooling pass writes zero and
            ' the heating pass writes the caller's dblPumpsFansGains.
            If intCalculationType = sapCalculationType.sapCalculationType_FEE Then
                pCalc.aField70(T) = 0.0 ' Pumps fans usage is given in section 9
                pCalc.aField70c(T) = 0.0 ' Pumps fans usage is given in section 9
            ElseIf fCalculateCooling And IsSummerMonth(j) Then
                pCalc.aField70c(T) = 0.0
            ElseIf Not fCalculateCooling Then
                pCalc.aField70(T) = dblPumpsFansGains
            End If
        Next j

        For j = 1 To 12 'column 3 of section 3g water heating heat gains
            T = j - 1
            ' Water heating gain za is stored unchanged in every month written.
            If fCalculateCooling And IsSummerMonth(j) Then
                pCalc.aField71c(T) = za
            ElseIf Not fCalculateCooling Then
                pCalc.aField71(T) = za
            End If
        Next j


        'Section 3h - Losses
        For j = 1 To 12
            ' Converts aField65 from a monthly energy into average watts, so aField65 and aField41
            ' must already be filled for every month this pass writes.
            T = j - 1
            If fCalculateCooling And IsSummerMonth(j) Then
                pCalc.aField72c(T) = 1000 * pCalc.aField65(T) / (pCalc.aField41(T) * 24) 'Column 3 of section 3h - Losses
            ElseIf Not fCalculateCooling Then
                pCalc.aField72(T) = 1000 * pCalc.aField65(T) / (pCalc.aField41(T) * 24) 'Column 3 of section 3h - Losses
            End If
        Next j

        'Section 3 - Totals
        For j = 1 To 12
            ' The total is the plain sum of the seven components for the same slot, so each one
            ' must already be set for that month in this pass.
            T = j - 1
            If fCalculateCooling And IsSummerMonth(j) Then
                pCalc.aField73c(T) = pCalc.aField66c(T) + pCalc.aField67c(T) + pCalc.aField68c(T) +
                                     pCalc.aField69c(T) +
                                     pCalc.aField70c(T) + pCalc.aField71c(T) + pCalc.aField72c(T)
            ElseIf Not fCalculateCooling Then
                pCalc.aField73(T) = pCalc.aField66(T) + pCalc.aField67(T) + pCalc.aField68(T) + pCalc.aField69(T) +
                                    pCalc.aField70(T) + pCalc.aField71(T) + pCalc.aField72(T)
            End If
        Next j
    End Sub

    ''' <summary>
    ''' Returns the effective daylight area of one opening: 0.9 × area × glazing factor × frame
    ''' factor × dblZL. It returns 0 when no windows row matches the construction code. For example,
    ''' 2 m² of double glazing in UPVC with dblZL = 0.83 gives 0.9 × 2 × 0.8 × 0.7 × 0.83 ≈ 0.837.
    ''' </summary>
    Private Function GetL5(lngSourceCode As Long,
                           lngConstructionCode As Long,
                           dblWindowArea As Double,
                           dblFrameFactor As Double,
                           dblZL As Double) As Double
        Dim strConstructionType As String
        Dim strFrameType As String
        Dim dblAg As Double
        Dim dblZG As Double
        Dim dblZF As Double
        Dim dblL5 As Double
        Dim objSqlDataReader As SqlDataReader = Nothing
        Dim strFilter As String
        Dim fOK As Boolean

        dblAg = 0
        dblZG = 0
        dblZF = 0
        dblL5 = 0

        ' Counts each windows-table lookup made by this method.
        objSAPCounter.SAP_Windows += 1

        strFilter = "ConstructionCode = " & lngConstructionCode
        ' Reads at most one row of the windows table for this construction code.
        fOK = sqlOpenDR(objSqlDataReader,
                        "991 RdSAP2009-SAP_Windows",
                        Nothing,
                        strFilter,
                        Nothing,
                        0,
                        1)
        If fOK Then
            strConstructionType = objSqlDataReader("ConstructionType")
            strFrameType = objSqlDataReader("FrameType")

            ' The reader is closed once the two fields are read; the close after the If also runs
            ' when no row was read.
            sqlCloseDR(objSqlDataReader)

            dblAg = dblWindowArea

            ' Curtain walling is matched exactly before the substring tests. Single, double and
            ' triple glazing are then found anywhere in the type, and any type not matched gets a
            ' glazing factor of 0.
            If strConstructionType = "Curtain Walling" Then
                dblZG = 0.8
            Else

                If Contains(strConstructionType, "Single glazed") Then
                    dblZG = 0.9
                Else
                    If Contains(strConstructionType, "Double glazed") Then
                        dblZG = 0.8
                    Else
                        If Contains(strConstructionType, "Triple glazed") Then
                            dblZG = 0.7
                        Else
                            If strConstructionType = "Secondary glazing" Then
                                dblZG = 0.8
                            Else
                                dblZG = 0
                            End If
                        End If
                    End If
                End If
            End If
            ' Frame factor depends on the source code. Code 2 always gives 0.7, and code 1 takes
            ' it from the table's frame type. Any other code uses the opening's own
            ' dblFrameFactor. Under code 1, curtain walling gives 1, and unknown frame types give
            ' 0, which makes the result 0.
            If lngSourceCode = 2 Then
                dblZF = 0.7
            Else
                If lngSourceCode = 1 Then
                    If strConstructionType = "Curtain Walling" Then
                        dblZF = 1
                    Else
                        If strFrameType = "Wood" Then
                            dblZF = 0.7
                        Else
                            If Contains(strFrameType, "Metal") Then
                                dblZF = 0.8
                            Else
                                If strFrameType = "UPVC" Then
                                    dblZF = 0.7
                                Else
                                    dblZF = 0
                                End If
                            End If
                        End If
                    End If
                Else
                    dblZF = dblFrameFactor
                End If
            End If

            dblL5 = 0.9 * dblAg * dblZG * dblZF * dblZL
        End If
        sqlCloseDR(objSqlDataReader)

        Return dblL5

    End Function

    ''' <summary>
    ''' Gives the same result as GetL5 does for curtain walling under source code 1, with glazing
    ''' factor 0.8 and frame factor 1, but without a table lookup. For example, 10 m² with dblZL = 1
    ''' gives 7.2.
    ''' </summary>
    Private Function GetL5_CurtainWalling(dblWindowArea As Double,
                                          dblZL As Double) As Double
        Dim dblAg As Double
        Dim dblZG As Double
        Dim dblZF As Double
        Dim dblL5 As Double

        dblAg = 0
        dblZG = 0
        dblZF = 0
        dblL5 = 0

        dblAg = dblWindowArea
        dblZG = 0.8
        dblZF = 1

        dblL5 = 0.9 * dblAg * dblZG * dblZF * dblZL
        Return dblL5

    End Function


    ''' <summary>
    ''' The overshading factor comes from the SummerFactor column in the cooling pass and
    ''' WinterFactor in the heating pass. Rooflights always use 1. If the shading row is missing,
    ''' the error fields are set and fOkToContinue is cleared, so nothing else runs. The monthly
    ''' solar gains of each glazed opening are summed into aField83 and added to the aField73
    ''' internal total to give aField84.
    ''' </summary>
    Private Sub CalculateSAP_SolarGains(ByRef pCalc As SAP2009XMLresults, ByVal pData As SAP2009Data, ByVal fCalculateCooling As Boolean,
                                        ByVal intCalculationType As sapCalculationType)
        ' local variables
        Dim overshadingRooflight As Double
        Dim g As Double
        Dim g_cool As Double
        Dim dblOvershading As Double
        Dim strFilter As String
        Dim objOpening As SAP2009Data_Openings
        Dim blnOkToCalculate As Boolean
        Dim D As Double '62b declination
        Dim dblLatitude As Double
        Dim O As Double 'orientation in radians
        Dim f1 As Double
        Dim G1 As Double
        Dim G2 As Double
        Dim G3 As Double
        Dim strFieldName As String
        Dim objValue As Object = Nothing

        Dim lngCount As Double
        Dim j As Integer
        Dim lngIndex2 As Integer
        Dim lngIndex3 As Integer

        'Initialise First Field Name
        strFieldName = If(fCalculateCooling, "SummerFactor", "WinterFactor")

        strFilter = "Shading = " + sqlText(pData.Shading)

        If sqlFindField("991 RdSAP2009-SAP_SolarAccessFactors",
                        strFieldName,
                        objValue,
                        strFilter,
                        Nothing) Then
            dblOvershading = NullToDouble(objValue, 0)
            overshadingRooflight = 1
        Else
            strErrorMessage = "Invalid Overshading"
            strErrorFieldName = "Shading"
            strErrorValue = "Overshading = " & pData.Shading
            lngErrorPageIndex = -1
            fOkToContinue = False
        End If

        'assume each opening will have unique field 74 data
        ' so set up arrays to store that information
        If fOkToContinue Then
            ' The glazed openings are counted first, so every per-opening array has one row for
            ' each of them. With no glazing, the arrays get zero length and the summing loop
            ' further on does nothing.
            lngCount = 0
            For Each objOpening In pData.Openings ' step through the openings collection
                If IsOpeningTypeGlazing(objOpening.OpeningTypeCode) Then
                    lngCount += 1
                End If
            Next

            ' The cooling pass resizes only the two c arrays but still writes name, orientation,
            ' factor, area, multiplier, G and frame factor by index. It also reads aField74
            ' further on, so the heating pass must already have sized those arrays for the same
            ' openings.
            If fCalculateCooling Then
                ReDim pCalc.aField74cFlux(lngCount - 1, 11)
                ReDim pCalc.aField74c(lngCount - 1, 11)
            Else

                ReDim pCalc.aField74Name(lngCount - 1)
                ReDim pCalc.aField74OrientationCode(lngCount - 1)
                ReDim pCalc.aField74Factor(lngCount - 1)
                ReDim pCalc.aField74Area(lngCount - 1)
                ReDim pCalc.aField74Flux(lngCount - 1, 11)
                ReDim pCalc.aField74Multiplier(lngCount - 1)
                ReDim pCalc.aField74G(lngCount - 1)
                ReDim pCalc.aField74FF(lngCount - 1)
                ReDim pCalc.aField74(lngCount - 1, 11)
                ReDim pCalc.aField74cFlux(lngCount - 1, 11)
                ReDim pCalc.aField74c(lngCount - 1, 11)
            End If

            lngIndex3 = 0
            For Each objOpening In pData.Openings ' step through the openings collection
                If IsOpeningTypeGlazing(objOpening.OpeningTypeCode) Then
                    pCalc.aField74Name(lngIndex3) = objOpening.Name
                    pCalc.aField74OrientationCode(lngIndex3) = objOpening.OrientationCode
                    pCalc.aField74Factor(lngIndex3) = IIf(IsOpeningTypeRooflight(objOpening.OpeningTypeCode),
                                                          overshadingRooflight,
                                                          dblOvershading)
                    pCalc.aField74Area(lngIndex3) = objOpening.Area
                    For j = 1 To 12
                        lngIndex2 = j - 1
                        g = 0.0
                        ' dblLatitude first holds the orientation's degrees from the lookup, which
                        ' are also turned into O in radians. In the tilted branch it is then
                        ' overwritten with a true latitude.
                        dblLatitude = GetDegrees(objOpening.OrientationCode)
                        O = DegreesToRadians(dblLatitude)

                        ' A rooflight with a non-zero orientation takes the horizontal monthly
                        ' radiation as its flux unchanged. Other openings, and any rooflight whose
                        ' orientation reads 0 degrees, go through the orientation correction
                        ' below.
                        If IsOpeningTypeRooflight(objOpening.OpeningTypeCode) And dblLatitude <> 0.0 Then
                            If fCalculateCooling And IsSummerMonth(j) Then
                                strFieldName = GetCoolingFieldNameSR(j)
                                g = GetCoolingValue(strFieldName, pData.ITRegion)
                            ElseIf Not fCalculateCooling Then

                                ' Regional radiation is used with the latest-prices setting or the
                                ' RHI calculation type; otherwise a single monthly value is used.
                                If UseLatestFuelPrices Or intCalculationType = sapCalculationType.sapCalculationType_RHI Then
                                    g = GetRHI_SolarRadiation(pData.ITRegion, j)
                                Else
                                    g = GetMonthlyValue("SolarRadiation", j)
                                End If

                            End If
                        Else

                            ' The cooling pass uses regional radiation and latitude. The heating
                            ' pass uses the regional pair under latest prices or RHI, and
                            ' otherwise the monthly value with the fixed latitude. In non-summer
                            ' months of the cooling pass, the flux stays 0.
                            If fCalculateCooling And IsSummerMonth(j) Then
                                blnOkToCalculate = True
                                strFieldName = GetCoolingFieldNameSR(j)
                                g_cool = GetCoolingValue(strFieldName, pData.ITRegion)
                                dblLatitude = GetCoolingValue("Latitude", pData.ITRegion)
                            ElseIf Not fCalculateCooling Then
                                blnOkToCalculate = True
                                If UseLatestFuelPrices Or intCalculationType = sapCalculationType.sapCalculationType_RHI Then
                                    g_cool = GetRHI_SolarRadiation(pData.ITRegion, j)
                                    dblLatitude = GetCoolingValue("Latitude", pData.ITRegion)
                                Else
                                    g_cool = GetMonthlyValue("SolarRadiation", j)
                                    dblLatitude = dblLatitudeUK
                                End If
                            Else
                                blnOkToCalculate = False
                            End If

                            If blnOkToCalculate Then

                                D = GetMonthlyValue("SolarDeclination", j)
                                ' Three quadratics in latitude minus declination weight the
                                ' orientation terms. With a difference of 50, G1 ≈ 0.617, G2 ≈
                                ' -0.247 and G3 ≈ -0.0155. That gives f1 ≈ 0.354 for O = 0 and ≈
                                ' 0.849 for O = π, scaling the radiation.
                                G1 = 0.702 - 0.0119 * (dblLatitude - D) + 0.000204 * Pow(dblLatitude - D, 2)
                                G2 = -0.107 + 0.0081 * (dblLatitude - D) - 0.000218 * Pow(dblLatitude - D, 2)
                                G3 = 0.117 - 0.0098 * (dblLatitude - D) + 0.000143 * Pow(dblLatitude - D, 2)
                                f1 = G1 + G2 * Cos(O) + G3 * Cos(2 * O)
                                g = f1 * g_cool
                            End If
                        End If

                        ' The heating pass stores the flux and zeroes the cooling flux; the
                        ' cooling pass fills the cooling flux only for summer months.
                        If fCalculateCooling And IsSummerMonth(j) Then
                            pCalc.aField74cFlux(lngIndex3, lngIndex2) = g
                        ElseIf Not fCalculateCooling Then
                            pCalc.aField74Flux(lngIndex3, lngIndex2) = g
                            pCalc.aField74cFlux(lngIndex3, lngIndex2) = 0
                        End If
                    Next j

                    ' Openings with source code 2 keep the full flux, and all others keep 90%.
                    pCalc.aField74Multiplier(lngIndex3) = IIf(objOpening.SourceCode = 2, 1, 0.9)
                    ' Source code 1 takes g and frame factor from the windows table by
                    ' construction code. Source code 2 uses the opening's GValue with a frame
                    ' factor of 1. Any other code uses the opening's own GValue and FrameFactor.
                    If objOpening.SourceCode = 1 Then
                        pCalc.aField74G(lngIndex3) = GetSolarTransmittanceFactor(objOpening.ConstructionCode)
                        pCalc.aField74FF(lngIndex3) = GetFrameFactor(objOpening.ConstructionCode,
                                                                     objOpening.SourceCode)
                    Else
                        pCalc.aField74G(lngIndex3) = objOpening.GValue
                        If objOpening.SourceCode = 2 Then
                            pCalc.aField74FF(lngIndex3) = 1
                        Else
                            pCalc.aField74FF(lngIndex3) = objOpening.FrameFactor
                        End If
                    End If

                    For j = 1 To 12 ' 74) solar gains for each window type as a total for all windows of that type in each month
                        lngIndex2 = j - 1
                        If fCalculateCooling And IsSummerMonth(j) Then
                            ' Monthly gain is factor × area × flux × multiplier × g × frame
                            ' factor. For example, a rooflight of 1 m² with flux 100, multiplier
                            ' 0.9, g 0.76 and frame factor 0.7 gives 100 × 0.9 × 0.76 × 0.7 =
                            ' 47.88.
                            pCalc.aField74c(lngIndex3, lngIndex2) =
                                pCalc.aField74Factor(lngIndex3) *
                                pCalc.aField74Area(lngIndex3) * pCalc.aField74cFlux(lngIndex3, lngIndex2) *
                                pCalc.aField74Multiplier(lngIndex3) * pCalc.aField74G(lngIndex3) *
                                pCalc.aField74FF(lngIndex3)

                        ElseIf Not fCalculateCooling Then
                            pCalc.aField74(lngIndex3, lngIndex2) =
                                pCalc.aField74Factor(lngIndex3) *
                                pCalc.aField74Area(lngIndex3) * pCalc.aField74Flux(lngIndex3, lngIndex2) *
                                pCalc.aField74Multiplier(lngIndex3) * pCalc.aField74G(lngIndex3) *
                                pCalc.aField74FF(lngIndex3)
                            pCalc.aField74c(lngIndex3, lngIndex2) = 0.0
                        End If
                    Next j
                    lngIndex3 += 1
                End If
            Next
            'fieldsets 83 & 84
        End If
        If fOkToContinue Then

            ' Resizing clears aField83, aField83c and aField84 in both passes. The cooling pass
            ' then rebuilds aField83 and aField84 from the heating-pass aField74 and aField73
            ' values, while aField103 is written only for summer months.
            ReDim pCalc.aField83c(11)
            ReDim pCalc.aField83(11)
            ReDim pCalc.aField84(11)

            'aField83c =sum(field74c)
            'aField83=sum(field74)
            'aField84=aField73+ aField83 by month so total gains
            For j = 1 To 12

                lngIndex2 = j - 1
                pCalc.aField83(lngIndex2) = 0
                If fCalculateCooling And IsSummerMonth(j) Then
                    pCalc.aField83c(lngIndex2) = 0
                End If
                ' Sums the gains of every glazed opening for the month; aField83 accumulates in
                ' both passes.
                For lngIndex3 = 1 To lngCount
                    If fCalculateCooling And IsSummerMonth(j) Then
                        pCalc.aField83c(lngIndex2) += pCalc.aField74c(lngIndex3 - 1, lngIndex2)
                    End If
                    pCalc.aField83(lngIndex2) += pCalc.aField74(lngIndex3 - 1, lngIndex2)
                Next lngIndex3
            Next j
            For j = 1 To 12

                lngIndex2 = j - 1
                If fCalculateCooling And IsSummerMonth(j) Then
                    pCalc.aField103(lngIndex2) = pCalc.aField73c(lngIndex2) + pCalc.aField83c(lngIndex2)
                End If
                pCalc.aField84(lngIndex2) = pCalc.aField73(lngIndex2) + pCalc.aField83(lngIndex2)
            Next j

        End If


    End Sub

    Private Function DegreesToRadians(dblDegrees As Double) As Double
        ' For example, 90 degrees gives π/2 ≈ 1.5708.
        Return dblDegrees * (PI / 180)
    End Function

    ''' <summary>
    ''' Looks up the region's row in the RHI solar radiation table. The column is named by the
    ''' abbreviated month name that MonthName gives in the current culture. It returns 0 when the
    ''' row is missing or the value is null.
    ''' </summary>
    Private Function GetRHI_SolarRadiation(strRegion As String, ByVal intMonth As Integer) As Double
        Dim strFieldName As String
        Dim strFilter As String
        Dim dblValue As Double
        Dim strTableName As String
        Dim objValue As Object = Nothing
        dblValue = 0
        strTableName = "991 RdSAP2009-SAP_RHI_SR"

        strFieldName = MonthName(intMonth, True)
        strFilter = "Region = " & sqlText(strRegion)

        If sqlFindField(strTableName,
                        strFieldName,
                        objValue,
                        strFilter,
                        Nothing) Then
            dblValue = NullToDouble(objValue, 0)
        End If
        Return dblValue

    End Function

    ''' <summary>
    ''' Same lookup pattern as GetRHI_SolarRadiation but against the RHI external temperature table.
    ''' A missing region or null gives 0.
    ''' </summary>
    Private Function GetRHI_ExternalTemperature(strRegion As String, ByVal intMonth As Integer) As Double
        Dim strFieldName As String
        Dim strFilter As String
        Dim dblValue As Double
        Dim strTableName As String
        Dim objValue As Object = Nothing
        dblValue = 0
        strTableName = "991 RdSAP2009-SAP_RHI_MET"

        strFieldName = MonthName(intMonth, True)
        strFilter = "Region = " & sqlText(strRegion)

        If sqlFindField(strTableName,
                        strFieldName,
                        objValue,
                        strFilter,
                        Nothing) Then
            dblValue = NullToDouble(objValue, 0)
        End If
        Return dblValue

    End Function
    ''' <summary>
    ''' Reads the single Factor column for the region from the RHI regional factor table, or 0 when
    ''' absent or null.
    ''' </summary>
    Private Function GetRHI_RegionalFactor(strRegion As String) As Double
        Dim strFieldName As String
        Dim strFilter As String
        Dim dblValue As Double
        Dim strTableName As String
        Dim objValue As Object = Nothing
        dblValue = 0
        strTableName = "991 RdSAP2009-SAP_RHI_RF_RDSAP"

        strFieldName = "Factor"
        strFilter = "Region = " & sqlText(strRegion)

        If sqlFindField(strTableName,
                        strFieldName,
                        objValue,
                        strFilter,
                        Nothing) Then
            dblValue = NullToDouble(objValue, 0)
        End If
        Return dblValue

    End Function

    ''' <summary>
    ''' Returns the orientation's degrees from the orientation table, or 0 when the code is not
    ''' found. A zero result makes a rooflight take the orientation-corrected path in
    ''' CalculateSAP_SolarGains.
    ''' </summary>
    Private Function GetDegrees(ByVal lngOrientationCode As Long) As Double
        Dim dblReturn As Double
        Dim objValue As Object = Nothing
        Dim strFilter As String

        dblReturn = 0
        strFilter = "OrientationCode = " & lngOrientationCode
        If sqlFindField("991 RdSAP2009-SAP_Orientation", "Degrees", objValue, strFilter, Nothing) Then
            dblReturn = NullToDouble(objValue, 0)
        End If

        Return dblReturn
    End Function
    ''' <summary>
    ''' Opens the connection only when none is open and closes it only in that case, leaving a
    ''' caller's open connection as it was. Returns 0 when no windows row matches.
    ''' </summary>
    Public Function GetWindowUValue(strOpeningType As String, lngConstructionCode As Long) As Double
        Dim strFilter As String
        Dim strTable As String
        Dim objSqlDataReader As SqlDataReader = Nothing
        Dim blnOpen As Boolean
        Dim dblReturn As Double

        dblReturn = 0

        objSAPCounter.SAP_Windows += 1

        blnOpen = sqlIsConnectionOpen()
        If Not blnOpen Then
            sqlOpenConnection()
        End If

        strTable = "991 RdSAP2009-SAP_Windows"
        strFilter = "ConstructionCode = " & lngConstructionCode
        If sqlOpenDR(objSqlDataReader,
                     strTable,
                     Nothing,
                     strFilter,
                     Nothing,
                     0,
                     1) Then

            ' U-value is the table value plus the thermal break adjustment. A half glazed door
            ' averages that with 3, so 2.0 becomes 2.5. A type containing Rooflight adds the
            ' rooflight adjustment instead.
            dblReturn = objSqlDataReader.Item("UValue") + objSqlDataReader.Item("ThermalBreakAdjustment")
            If strOpeningType = "Half glazed door" Then
                dblReturn = 0.5 * (dblReturn + 3)
            ElseIf Contains(strOpeningType, "Rooflight") Then
                dblReturn = dblReturn + objSqlDataReader.Item("RooflightAdjustment")
            End If
        End If
        sqlCloseDR(objSqlDataReader)

        If Not blnOpen Then
            sqlCloseConnection()
        End If

        Return dblReturn
    End Function

    ''' <summary>
    ''' Maps the construction type's text to a solar transmittance g, checking exact single,
    ''' secondary and plain double or triple names and low-E substrings. The low-E cases pick a
    ''' value by hard or soft coating. Any type matching none of these, or a missing row, gives 0.
    ''' Connection handling follows the same rule as GetWindowUValue.
    ''' </summary>
    Public Function GetSolarTransmittanceFactor(lngConstructionCode As Long) As Double
        Dim dblReturn As Double
        Dim fOpen As Boolean
        Dim objValue As Object = Nothing
        Dim strConstructionType As String
        Dim strSurface As String = Nothing
        Dim strFilter As String

        dblReturn = 0

        objSAPCounter.SAP_Windows += 1

        fOpen = sqlIsConnectionOpen()
        If Not fOpen Then
            sqlOpenConnection()
        End If

        strFilter = "ConstructionCode = " & lngConstructionCode
        If sqlFindField("991 RdSAP2009-SAP_Windows", "ConstructionType", objValue, strFilter, Nothing) Then
            strConstructionType = NullToZLS(objValue, Nothing)
            ' Coating is read from the type text before the type tests, because the low-E branches
            ' choose their value by it.
            If Contains(strConstructionType, "hard coating") Then
                strSurface = "Hard"
            ElseIf Contains(strConstructionType, "soft coating") Then
                strSurface = "Soft"
            End If

            If strConstructionType = "Single glazed" Then
                dblReturn = 0.85
            ElseIf strConstructionType = "Secondary glazing" Then
                dblReturn = 0.76
            ElseIf Contains(strConstructionType, "Double glazed, air filled, low-E") Or _
                        Contains(strConstructionType, "Double glazed, argon filled, low-E") Then
                If strSurface = "Soft" Then
                    dblReturn = 0.63
                ElseIf strSurface = "Hard" Or strSurface = DistributionLossSource_Unknown Then
                    dblReturn = REFERENCE_WINDOW_GVALUE
                End If
            ElseIf strConstructionType = "Double glazed, air filled" Or _
                        strConstructionType = "Double glazed, argon filled" Then
                dblReturn = 0.76
            ElseIf Contains(strConstructionType, "Triple glazed, air filled, low-E") Or _
                        Contains(strConstructionType, "Triple glazed, argon filled, low-E") Then
                If strSurface = "Soft" Then
                    dblReturn = 0.57
                ElseIf strSurface = "Hard" Or strSurface = DistributionLossSource_Unknown Then
                    dblReturn = 0.64
                End If
            ElseIf strConstructionType = "Triple glazed, air filled" Or _
                        strConstructionType = "Triple glazed, argon filled" Then
                dblReturn = 0.68
            End If
        End If

        If Not fOpen Then
            sqlCloseConnection()
        End If

        Return dblReturn

    End Function

    ''' <summary>
    ''' Curtain walling gives 1 before the source code is checked. Source code 2 gives 0 here,
    ''' unlike GetL5. Otherwise wood and UPVC give 0.7, any frame type containing Metal gives 0.8,
    ''' and anything else gives 0. CalculateSAP_SolarGains calls this only for source code 1.
    ''' </summary>
    Public Function GetFrameFactor(lngConstructionCode As Long,
                                   lngSourceCode As Long) As Double
        Dim dblReturn As Double
        Dim fOpen As Boolean
        Dim strConstructionType As String
        Dim strFrameType As String
        Dim objSqlDataReader As SqlDataReader = Nothing
        Dim strFilter As String

        dblReturn = 0

        objSAPCounter.SAP_Windows += 1

        fOpen = sqlIsConnectionOpen()
        If Not fOpen Then
            sqlOpenConnection()
        End If

        strFilter = "ConstructionCode = " & lngConstructionCode
        If sqlOpenDR(objSqlDataReader,
                     "991 RdSAP2009-SAP_Windows",
                     Nothing,
                     strFilter,
                     Nothing,
                     0,
                     1) Then
            strConstructionType = objSqlDataReader.Item("ConstructionType")
            strFrameType = objSqlDataReader.Item("FrameType")
            ' Closed after reading both fields; the second close below covers the path where no
            ' row was read.
            sqlCloseDR(objSqlDataReader)

            If strConstructionType = "Curtain Walling" Then
                dblReturn = 1
            ElseIf lngSourceCode = 2 Then
                dblReturn = 0
            ElseIf strFrameType = "Wood" Then
                dblReturn = 0.7
            ElseIf Contains(strFrameType, "Metal") Then
                dblReturn = 0.8
            ElseIf strFrameType = "UPVC" Then
                dblReturn = 0.7
            Else
                dblReturn = 0
            End If
        End If
        sqlCloseDR(objSqlDataReader)

        If Not fOpen Then
            sqlCloseConnection()
        End If

        Return dblReturn

    End Function

End Class
