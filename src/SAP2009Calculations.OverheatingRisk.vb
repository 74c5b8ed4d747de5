' Estimates a dwelling's summer overheating risk for June, July and August by summing solar gains
' through each glazed opening, adding internal gains, dividing by the heat loss coefficient, and
' adding the mean external temperature and a thermal mass adjustment to get a mean internal
' temperature per month. CalculateSAP_Overheating resets the results, derives the ventilation,
' blind and solar access factors into pCalc, then calls CalculateSAP_Overheating_P7 and reduces
' the three monthly temperature bands to one band. CalculateSAP_Overheating_P7 calls
' GetSolarShadingSummer, which uses GetZOverhangs, once per opening, and GetSolarFluxSummer once
' per month per opening. State passes through pCalc fields (dblP2, dblZ1, dblZBlinds, aP3 to aP7),
' so they must be filled in that order. Option Compare Text makes every string comparison and
' Select Case here case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Math

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface


#Region "Overheating"

#Region "Mean Internal Temerature"




    ''' <summary>
    ''' Entry point for the overheating result: returns True with ITBand left as Nothing for
    ''' existing dwellings, otherwise the value of CalculateSAP_Overheating_P7, and writes the
    ''' overall band to both pCalc.ITBand and pData.ITBand.
    ''' </summary>
    Private Function CalculateSAP_Overheating(ByRef pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults) As Boolean

        Dim strWinCurt As String
        Dim fResult As Boolean
        Dim intDwlIndex As Integer
        Dim intMonth As Integer
        Dim ret As Object
        Dim strFieldName As String
        Dim strDwellingOrientation As String
        Dim strWhere As String
        Dim strReturnFieldName As String = Nothing

        ret = Nothing

        strDwellingOrientation = Nothing

        fResult = True

        ' The monthly arrays get three slots (indices 0 to 2) for June, July and August; Preserve
        ' keeps any earlier values until the loop below zeroes them.
        ReDim Preserve pCalc.aP3(2)
        ReDim Preserve pCalc.aInternalGains(2)
        ReDim Preserve pCalc.aP4(2)
        ReDim Preserve pCalc.aP5(2)
        ReDim Preserve pCalc.aP6(2)
        ReDim Preserve pCalc.aTESummer(2)
        ReDim Preserve pCalc.aP7(2)
        ReDim Preserve pCalc.aITBand(2)

        ' Per-opening arrays are cleared so CalculateSAP_Overheating_P7 can regrow them from index
        ' 0 with exactly one element per glazed opening.
        pCalc.aOpeningName = Nothing ' names of windows
        pCalc.aZOverhangs = Nothing
        pCalc.aZSummer = Nothing
        pCalc.aSF = Nothing
        pCalc.aG = Nothing
        pCalc.aFF = Nothing
        pCalc.aGSummerSolar = Nothing

        pCalc.dblACH = 0
        pCalc.dblP1 = 0
        pCalc.dblP2 = 0
        pCalc.dblZBlinds = 0
        pCalc.dblZBlindsR = 0
        pCalc.dblZ1 = 0
        pCalc.dblZ2 = 0

        ' Despite its name, intMonth here only counts the three summer slots; the real month
        ' numbers are 6 to 8.
        For intMonth = 1 To 3
            intDwlIndex = intMonth - 1
            pCalc.aP3(intDwlIndex) = 0
            pCalc.aInternalGains(intDwlIndex) = 0
            pCalc.aP4(intDwlIndex) = 0
            pCalc.aP5(intDwlIndex) = 0
            pCalc.aP6(intDwlIndex) = 0
            pCalc.aTESummer(intDwlIndex) = 0
            pCalc.aP7(intDwlIndex) = 0
            pCalc.aITBand(intDwlIndex) = Nothing
        Next intMonth

        pCalc.dblTMass = 0
        pCalc.ITBand = Nothing
        pData.ITBand = Nothing

        ' Existing dwellings skip the whole calculation, so their band stays Nothing and fResult
        ' stays True.
        If pData.SAPSystem <> SAP_SYSTEM_EXISTING Then
            pCalc.dblACH = pData.ITACHValue
            ' P1 is 0.33 times the air change rate times dblField5, and P2 adds dblField37 to it;
            ' for example ACH 4 and dblField5 250 give P1 = 330, and dblField37 100 gives P2 =
            ' 430, the divisor for the monthly gains in CalculateSAP_Overheating_P7.
            pCalc.dblP1 = 0.33 * pCalc.dblACH * pCalc.dblField5
            pCalc.dblP2 = pCalc.dblField37 + pCalc.dblP1

            strWinCurt = pData.ITCurtains
            strFieldName = "SAP_CurtainsBlinds"
            strReturnFieldName = "ShadingFactor"

            ' A missing curtain type row leaves dblZBlinds at 0, which later forces every window's
            ' summer shading factor to 0.
            strWhere = "Type = " & sqlText(strWinCurt)
            If sqlFindField(strFieldName, strReturnFieldName, ret, strWhere, Nothing) Then
                pCalc.dblZBlinds = NullToDouble(ret, 0)
            Else
                pCalc.dblZBlinds = 0
            End If

            ' dblCurtainFraction starts at 0, so when the percentage is 0 and the new-design
            ' "None" case does not apply, the table factor is kept unchanged.
            Dim dblCurtainFraction As Double
            If pData.ITPercentage > 0 Then
                dblCurtainFraction = pData.ITPercentage / 100.0
            ElseIf pData.SAPSystem = SAP_SYSTEM_NEW_DESIGNED And strWinCurt = "None" Then
                dblCurtainFraction = 1.0
            End If

            ' Blends the blind factor with 1 for the uncovered share; for example 60 percent
            ' coverage and a table factor of 0.8 give 0.6 × 0.8 + 0.4 = 0.88, while a fraction of
            ' 1 leaves the table factor as it is.
            If dblCurtainFraction > 0.0 Then
                pCalc.dblZBlinds = dblCurtainFraction * pCalc.dblZBlinds + (1.0 - dblCurtainFraction)
            End If

            strFieldName = "991 RdSAP2009-SAP_SolarAccessFactors"
            strReturnFieldName = "SummerFactor"

            ' Z1 is the summer solar access factor for the dwelling's shading category; windows
            ' use it, while rooflights look up their own factor in CalculateSAP_Overheating_P7.
            strWhere = "Shading = " & sqlText(pData.Shading)
            If sqlFindField(strFieldName, strReturnFieldName, ret, strWhere, Nothing) Then
                pCalc.dblZ1 = NullToDouble(ret, 0)
            Else
                pCalc.dblZ1 = 0 ' effective solar access factor
            End If

            ' WorstCaseOrientation is cleared in both branches; only the dwelling orientation
            ' string differs, being "East" when the orientation is unknown.
            If pData.ITOrientation = DistributionLossSource_Unknown Then
                strDwellingOrientation = "East"
                pCalc.WorstCaseOrientation = Nothing
            Else
                strDwellingOrientation = Nothing
                pCalc.WorstCaseOrientation = Nothing
            End If

            ' Fills aP3 to aP7 for the three summer months; aP7 holds the mean internal
            ' temperatures banded below.
            fResult = CalculateSAP_Overheating_P7(strDwellingOrientation, strWinCurt, pData, pCalc)

            ' find minimum temperature band in order of decreasing importance
            For intMonth = 1 To 3
                intDwlIndex = intMonth - 1
                strFieldName = "991 RdSAP2009-SAP_HIT"
                strReturnFieldName = "Band"

                ' Picks the band whose temperature range contains that month's mean internal
                ' temperature; no matching row or a null value leaves the slot as Nothing.
                strWhere = "MinimumTemperature <= " & CStr(pCalc.aP7(intDwlIndex)) & _
                    " AND MaximumTemperature >= " & CStr(pCalc.aP7(intDwlIndex))

                If sqlFindField(strFieldName, strReturnFieldName, ret, strWhere, Nothing) Then
                    pCalc.aITBand(intDwlIndex) = NullToZLS(ret, Nothing)
                Else
                    pCalc.aITBand(intDwlIndex) = Nothing
                End If
            Next intMonth


            ' Bands are tested from most to least severe, so any month in the High band makes the
            ' whole dwelling High, and with no recognised band at all the result is "Not
            ' Significant".
            If EqualsArray("High", pCalc.aITBand) Then
                pCalc.ITBand = "High"
            ElseIf EqualsArray("Medium", pCalc.aITBand) Then
                pCalc.ITBand = "Medium"
            ElseIf EqualsArray("Slight", pCalc.aITBand) Then
                pCalc.ITBand = "Slight"
            Else
                pCalc.ITBand = "Not Significant"
            End If

            pData.ITBand = pCalc.ITBand ' store equivalent field
        End If 'pData.SAPSystem <> SAP_SYSTEM_EXISTING

        Return fResult
    End Function

    'Calculate P7 ==================
    'this sub was created just to make it easier to see the code in
    'the previous sub
    Private Function CalculateSAP_Overheating_P7(ByVal strDwellingOrientation As String, _
        ByVal strITCurtains As String, _
        ByRef pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults) As Boolean
        ' Works in two passes: the first loops over glazed openings and adds each one's monthly
        ' solar gain into aP3, and the second combines aP3 with internal gains, P2, external
        ' temperature and thermal mass into aP7 for each summer month.
        Dim dblArea As Double
        Dim dblSolarTransmittanceFactor As Double
        Dim dblF As Double
        Dim dblZ As Double
        Dim dblZBlinds As Double
        Dim rdrOpening As SqlDataReader = Nothing
        Dim fRooflight As Boolean
        Dim intDwlIndex As Integer
        Dim intWindowIndex As Integer
        Dim intMonth As Integer
        Dim intApplicableMonth As Integer
        Dim ret As Object = Nothing
        Dim strWindowConstruction As String = Nothing
        Dim strFieldName As String
        Dim strWhere As String
        Dim strSummerFieldName As String = Nothing
        Dim strFrameType As String = Nothing
        Dim strUValueSource As String

        intWindowIndex = 0

        Dim fResult As Boolean = True

        ' The monthly accumulators must be zero before the opening loop, because aP3 is summed
        ' with += across all openings.
        For intMonth = 1 To 3
            intDwlIndex = intMonth - 1
            pCalc.aP3(intDwlIndex) = 0
            pCalc.aInternalGains(intDwlIndex) = 0
            pCalc.aP4(intDwlIndex) = 0
            pCalc.aP5(intDwlIndex) = 0
            pCalc.aP6(intDwlIndex) = 0
            pCalc.aTESummer(intDwlIndex) = 0
            pCalc.aP7(intDwlIndex) = 0
        Next intMonth

        ' ============================================
        ' Calculate Gsummer_solar and pCalc.aP3 (solar gains) etc.
        ' ============================================

        For Each opening As SAP2009Data_Openings In pData.Openings
            ' Only glazing takes a per-opening index, so intWindowIndex counts glazed openings
            ' rather than all openings.
            If IsOpeningTypeGlazing(opening.OpeningTypeCode) Then
                Dim strWindowOrientation As String
                ' Rooflights always keep their recorded orientation; any other glazing is treated
                ' as facing East when the dwelling orientation is unknown, whatever orientation
                ' code the opening holds.
                If opening.OpeningTypeCode = sapOpeningType.sapOpeningType_RooflightLessThan70 Then
                    strWindowOrientation = GetNameFrom_SAPTable("Orientation", opening.OrientationCode)
                Else
                    If pData.ITOrientation <> DistributionLossSource_Unknown Then
                        strWindowOrientation = GetNameFrom_SAPTable("Orientation", opening.OrientationCode)
                    Else ' pData.ITOrientation is "Unknown"
                        strWindowOrientation = GetNameFrom_SAPTable("Orientation", opening.OrientationCode)
                        strWindowOrientation = "East"
                    End If
                End If

                Dim strOverhangWidth As String = GetNameFrom_SAPTable("OverhangWidth", opening.OverhangWidthCode)
                Dim strOverhangRatio As String = opening.OverhangRatio

                ' Windows share the dwelling's Z1 and blind factor; rooflights look up the "Very
                ' little" shading row for Z2 and take a blind factor of 1 when the curtain type
                ' mentions an external shutter, otherwise the window blind factor.
                If IsOpeningTypeWindow(opening.OpeningTypeCode) Then
                    dblZ = pCalc.dblZ1
                    dblZBlinds = pCalc.dblZBlinds
                    fRooflight = False
                Else ' rooflights
                    strFieldName = "991 RdSAP2009-SAP_SolarAccessFactors"
                    strSummerFieldName = "SummerFactor"

                    strWhere = "Shading = " & sqlText("Very little")

                    If sqlFindField(strFieldName, strSummerFieldName, ret, strWhere, Nothing) Then
                        pCalc.dblZ2 = NullToDouble(ret, 0)
                    Else
                        pCalc.dblZ2 = 0
                    End If

                    dblZ = pCalc.dblZ2

                    If Contains(strITCurtains, "external shutter") Then
                        pCalc.dblZBlindsR = 1
                    Else
                        pCalc.dblZBlindsR = pCalc.dblZBlinds
                    End If
                    dblZBlinds = pCalc.dblZBlindsR
                    fRooflight = True
                End If

                ' ============================================
                ' Solar shading factors and others (Overheating p3)
                ' ============================================

                ReDim Preserve pCalc.aOpeningName(intWindowIndex)
                ' Each per-opening array grows by one element for this opening, all kept in step
                ' at index intWindowIndex.
                ReDim Preserve pCalc.aOrientation(intWindowIndex)
                ReDim Preserve pCalc.aMultiplier(intWindowIndex)
                ReDim Preserve pCalc.aZ(intWindowIndex)
                ReDim Preserve pCalc.aZOverhangs(intWindowIndex) ' Overhangs shading factor
                ReDim Preserve pCalc.aZSummer(intWindowIndex)
                ReDim Preserve pCalc.aSF(intWindowIndex) ' solar flux
                ReDim Preserve pCalc.aG(intWindowIndex)
                ReDim Preserve pCalc.aFF(intWindowIndex)
                ReDim Preserve pCalc.aGSummerSolar(intWindowIndex)

                pCalc.aOpeningName(intWindowIndex) = opening.Name ' help find culprit
                pCalc.aOrientation(intWindowIndex) = strWindowOrientation
                pCalc.aZ(intWindowIndex) = dblZ
                pCalc.aFF(intWindowIndex) = opening.FrameFactor

                ' Writes the overhang factor and the combined summer shading factor for this
                ' opening straight into pCalc through the ByRef arguments.
                GetSolarShadingSummer(strWindowOrientation, _
                    strOverhangWidth, strOverhangRatio, dblZ, dblZBlinds, _
                    pCalc.aZOverhangs(intWindowIndex), _
                    pCalc.aZSummer(intWindowIndex))

                ' Only the first matching construction row is read; with no row, construction and
                ' frame type stay Nothing, so GetSolarFluxSummer falls through to its frame-type
                ' branches.
                strWhere = "ConstructionCode = " & opening.ConstructionCode
                strWindowConstruction = Nothing
                strFrameType = Nothing
                If sqlOpenDR(rdrOpening, "991 RdSAP2009-SAP_Windows", Nothing, strWhere, Nothing, 0, 1) Then
                    strWindowConstruction = CStr(rdrOpening.Item("ConstructionType")) ' construction type
                    strFrameType = CStr(rdrOpening.Item("FrameType"))
                    sqlCloseDR(rdrOpening)
                End If
                ' A zero g-value on the opening means the construction's tabulated solar
                ' transmittance is used instead.
                dblSolarTransmittanceFactor = If(opening.GValue <> 0, opening.GValue, GetSolarTransmittanceFactor(opening.ConstructionCode))
                dblArea = opening.Area
                strWhere = "SourceCode = " & opening.SourceCode

                If sqlFindField("991 RdSAP2009-SAP_UValueSource", "Source", ret, strWhere, Nothing) Then
                    strUValueSource = NullToZLS(ret, Nothing)
                Else
                    strUValueSource = Nothing
                End If

                ' Steps through the months as 0 to 6 (slot 0), then 6 to 8 (slot 2), then 8 to 7
                ' (slot 1), and stops once July is processed; the order does not matter because
                ' each month adds into its own aP3 slot.
                intMonth = 0
                Do While intMonth <> 7
                    If intMonth = 0 Then
                        intMonth = 6
                    ElseIf intMonth = 6 Then
                        intMonth = 8
                    Else
                        intMonth = 7
                    End If
                    intDwlIndex = intMonth - 6 ' One array element per month: June = 0, July = 1, August = 2

                    ' Calculate solar energy flux for each month and window
                    GetSolarFluxSummer(intMonth, pData.ITRegion, strWindowOrientation, strWindowConstruction, _
                        strFrameType, dblSolarTransmittanceFactor, dblArea, strUValueSource, _
                        fRooflight, pCalc.aZSummer(intWindowIndex), pCalc.aMultiplier(intWindowIndex), _
                        pCalc.aSF(intWindowIndex), pCalc.aG(intWindowIndex), pCalc.aFF(intWindowIndex), _
                        pCalc.aGSummerSolar(intWindowIndex))

                    ' summing gain for all glazing
                    pCalc.aP3(intDwlIndex) += pCalc.aGSummerSolar(intWindowIndex)

                Loop
                ' The index moves on only after all three months, so each opening's per-window
                ' results hold its last processed month, July.
                intWindowIndex += 1
            End If
        Next ' opening

        ' intDwlIndex indexes the twelve-month field arrays (June = 5), while intMonth is reused
        ' as the summer slot (June = 0).
        For intApplicableMonth = 6 To 8
            intDwlIndex = intApplicableMonth - 1
            intMonth = intApplicableMonth - 6 ' summer arrays: June = 0, July = 1, August = 2

            ' Internal Heat Gains
            If pData.SummerImmersionPresent Then
                ' With a summer immersion, a further aField59 × 0.8 / 8.76 is removed; for example
                ' aField73 500, aField70 50 and aField59 876 give 500 − 50 − 80 = 370.
                pCalc.aInternalGains(intMonth) = pCalc.aField73(intDwlIndex) _
                            - pCalc.aField70(intDwlIndex) - pCalc.aField59(intDwlIndex) * 0.8 / 8.76
            Else
                pCalc.aInternalGains(intMonth) = pCalc.aField73(intDwlIndex) - pCalc.aField70(intDwlIndex)
            End If

            ' D  Gains (gains from p4 are internal gains)
            pCalc.aP5(intMonth) = pCalc.aP3(intMonth) + pCalc.aInternalGains(intMonth)

            ' E (ratio between the total solar & internal gains, and the heat loss coefficient for the building in Watts/K)
            pCalc.aP6(intMonth) = pCalc.aP5(intMonth) / pCalc.dblP2

            ' F (mean external temperature)
            strFieldName = GetCoolingFieldNameMET(intApplicableMonth)
            pCalc.aTESummer(intMonth) = GetCoolingValue(strFieldName, pData.ITRegion)

            ' The thermal mass adjustment depends only on dblField35 and the night ventilation
            ' flag, so it is the same for all three months; for example 200 gives 2 − 1.4 = 0.6,
            ' 285 gives 0, and 385 gives −0.2 with night ventilation and 0 without.
            dblF = pCalc.dblField35
            If dblF < 285 Then
                pCalc.dblTMass = 2 - 0.007 * dblF
            Else
                If pData.ITNightVentilation Then
                    pCalc.dblTMass = -0.002 * (dblF - 285)
                Else
                    pCalc.dblTMass = 0
                End If
            End If

            ' J (mean internal temperature)
            pCalc.aP7(intMonth) = pCalc.aTESummer(intMonth) + pCalc.aP6(intMonth) + pCalc.dblTMass

        Next intApplicableMonth
        Return fResult
    End Function
#End Region

#Region "Solar Shading"

    ''' <summary>
    ''' Works out an opening's overhang factor from its orientation and overhang, then combines it
    ''' as ZBlinds × (Z + ZOverhangs − 1), with a floor of a tenth of ZBlinds; it returns False for
    ''' an unrecognised orientation.
    ''' </summary>
    Private Function GetSolarShadingSummer(ByVal strOrientation As String, ByVal strOverhangWidth As String, _
                                           ByVal strOverhangRatio As String, ByVal dblZ As Double, _
                                           ByVal dblZBlinds As Double, ByRef dblZOverhangs As Double, _
                                            ByRef dblZSummer As Double) As Boolean

        Dim fResult As Boolean = True

        Dim strFieldName As String = Nothing

        ' Mirror-image orientations share one overhang table column, and an unknown orientation is
        ' treated as East.
        Select Case strOrientation
            Case "North"
                strFieldName = "North"
            Case "North east", "North west"
                strFieldName = "NorthEast"
            Case "East", "West", DistributionLossSource_Unknown
                strFieldName = "East"
            Case "South east", "South west"
                strFieldName = "SouthEast"
            Case "South"
                strFieldName = "South"
            Case "Inside 30 degrees of North"
                strFieldName = "North"
            Case "Outside 30 degrees of North"
                strFieldName = "South"
            Case Else
                ' An unrecognised orientation records an error but still goes on with a Nothing
                ' column name, so the overhang lookup that follows finds no usable row.
                strErrorMessage = "Invalid Window Orientation"
                fResult = False
        End Select

        dblZOverhangs = GetZOverhangs(strOverhangWidth, strOverhangRatio, strFieldName)

        'Z = Z1 x Z_blinds AND Z = Z2 x Z_blinds for rooflights

        dblZSummer = dblZBlinds * (dblZ + dblZOverhangs - 1)

        ' Floors the combined factor; for example ZBlinds 0.85, Z 0.5 and ZOverhangs 0.5 give 0,
        ' which is raised to 0.085, while Z 0.9 and ZOverhangs 0.6 give 0.425 and are kept.
        If dblZSummer < (0.1 * dblZBlinds) Then
            dblZSummer = 0.1 * dblZBlinds
        End If

        Return fResult
    End Function

    ''' <summary>
    ''' Returns the overhang shading factor for one width and orientation column: first an exact
    ''' ratio row, otherwise interpolation between a row below and a row above the ratio, and 0 when
    ''' either side is missing.
    ''' </summary>
    Private Function GetZOverhangs(ByVal strOverhangWidth As String, ByVal strOverhangRatio As String, _
                                   ByVal strFieldName As String) As Double

        ' Search for closest valid ratio (example: Wide 0.0, 1.2, 999.0)
        ' Use values 1.2 to 999.9 for overhang ratio 1.2 or more
        ' to calculate shading factor
        ' Use nearest 0.1 values on either side of stated overhang (bracketing)
        ' Calculate z for bracketing cases
        ' Select z for smallest width if the solar shading factors (Z) are the same
        ' Interpolate for other values

        Dim strFields(1) As String
        ' Fields(0) receives RatioValue and Fields(1) the orientation column, matching the order
        ' of strFields.
        Dim Fields(1) As Object

        Dim dblOverhangRatioA As Double
        Dim dblZOverhangA1 As Double
        Dim dblOverhangRatio As Double
        Dim dblOverhangRatioB As Double
        Dim dblZOverhangB1 As Double
        Dim dblZOverhangs As Double

        Dim fFirstPass As Boolean = True
        Dim ret As Object = Nothing
        Dim strWhere As String
        Dim strOrderBy As String

        Dim strTableName As String

        strFields(0) = "RatioValue"
        strFields(1) = strFieldName
        ' A width of "None" means a ratio of 0; otherwise text is parsed with Val, which reads
        ' only a leading number (non-numeric text gives 0), and the result is clamped to 0 to 1.2,
        ' as is "1.2 or more".
        If strOverhangWidth = "None" Then
            dblOverhangRatio = 0
        Else
            If strOverhangRatio = "1.2 or more" Then
                dblOverhangRatio = 1.2
            Else
                dblOverhangRatio = Val(strOverhangRatio)
                If dblOverhangRatio < 0 Then
                    dblOverhangRatio = 0
                ElseIf dblOverhangRatio > 1.2 Then
                    dblOverhangRatio = 1.2
                End If
            End If
        End If


        'Find Z for exact overhang ratio (no interpolation)
        dblZOverhangs = 0

        ' The ratio is appended as a number, so an exact row exists only when the stored
        ' RatioValue equals it exactly.
        strTableName = "991 RdSAP2009-SAP_Overhangs"
        strWhere = "Width = " & sqlText(strOverhangWidth) & " AND RatioValue = " & dblOverhangRatio
        strOrderBy = Nothing

        ' fFirstPass stays True only while interpolation is still needed; an exact match clears it
        ' and skips both bracketing queries.
        If sqlFindField(strTableName, strFieldName, ret, strWhere, strOrderBy) Then
            fFirstPass = False
            dblZOverhangs = CDbl(ret)
        End If

        ' Select bracketing cases and find A1

        If fFirstPass Then
            ' The lower bracket is a row with a smaller ratio, sorted ascending by the
            ' orientation's shading column.
            strWhere = "Width = " & sqlText(strOverhangWidth) & " AND RatioValue < " & dblOverhangRatio
            strOrderBy = strFieldName

            If sqlFindFields(strTableName, strFields, Fields, strWhere, strOrderBy) Then
                dblOverhangRatioA = CDbl(Fields(0))
                dblZOverhangA1 = CDbl(Fields(1))
            Else
                ' With no row below the ratio, interpolation is abandoned and the factor is 0.
                fFirstPass = False
                dblZOverhangs = 0
            End If
        End If

        ' Select bracketing cases and find B1

        If fFirstPass Then
            strWhere = "Width = " & sqlText(strOverhangWidth) & " AND RatioValue > " & dblOverhangRatio
            ' The upper bracket is a row with a larger ratio, sorted descending by the shading
            ' column.
            strOrderBy = strFieldName & " DESC"

            If sqlFindFields(strTableName, strFields, Fields, strWhere, strOrderBy) Then
                dblOverhangRatioB = CDbl(Fields(0))
                dblZOverhangB1 = CDbl(Fields(1))
            Else
                fFirstPass = False
                dblZOverhangs = 0
            End If
        End If

        ' Interpolate to find shading factor
        If fFirstPass Then
            ' Both brackets were found, so the factor is interpolated between the two ratios and
            ' their shading values.
            dblZOverhangs = InterPolate(dblOverhangRatioA, dblOverhangRatioB, dblOverhangRatio, dblZOverhangA1, dblZOverhangB1)
        End If

        Return dblZOverhangs
    End Function
#End Region

#Region "Solar Flux"
    'calculates the  solar flux
    '----------------------------------------------------------------

    Private Function GetSolarFluxSummer(ByVal intMonth As Integer, ByVal strRegion As String, _
                                        ByVal strOrientation As String, ByVal strConstruction As String, _
                                        ByVal strFrame As String, ByVal dblSolarTransmittanceFactor As Double, _
                                        ByVal dblArea As Double, ByVal strSource As String, _
                                        ByVal fRooflight As Boolean, ByVal dblZSummer As Double, _
                                        ByRef dblMultiplier As Double, ByRef dblSF As Double, _
                                        ByRef dblG As Double, ByRef dblFF As Double, _
                                        ByRef dblGSummerSolar As Double) As Boolean
        ' Computes one month's summer solar gain for an opening as multiplier × area × flux × g ×
        ' frame factor × shading factor, and also hands back the multiplier, flux, g and frame
        ' factor it used through ByRef arguments.
        Dim dblDecimalSolarAlt As Double
        Dim dblRadians As Double
        Dim dblLat As Double
        Dim dblSolarDec As Double
        Dim dblDegrees As Double
        Dim dblD2 As Double
        Dim dblD1 As Double
        Dim dblD0 As Double
        Dim fResult As Boolean = True
        Dim strFieldName As String

        ' CalculateSAP_Overheating_P7 passes the table's g for an opening without a GValue, so a
        ' 0 here is the table's own g for the construction (as for curtain walling).
        dblG = dblSolarTransmittanceFactor

        ' BFRC-sourced glazing takes frame factor and multiplier of 1; curtain walling keeps a
        ' multiplier of 0.9 with a frame factor of 1.
        If strSource = WINDOW_SOURCE_BFRC Then
            dblFF = 1.0
            dblMultiplier = 1.0
        Else
            If strConstruction = "Curtain Walling" Then
                dblFF = 1.0
                dblMultiplier = 0.9
            Else
                ' Under VB rules a Nothing string equals "", so an empty frame type also skips
                ' GetFrameFactor2 and the frame factor passed in, the opening's own FrameFactor,
                ' is kept.
                If strFrame <> "N/A" And strFrame <> Nothing Then 'VDT t9.2   strFrame can be Nothing 
                    dblFF = GetFrameFactor2(strFrame)
                    dblMultiplier = 0.9      ' VDT t8.1 page 259
                Else
                    dblMultiplier = 0.9      ' VDT t8.1 page 259
                End If
            End If
        End If


        ' Starts from the region's monthly flux value; rooflights use it unchanged and other
        ' glazing scales it below.
        strFieldName = GetCoolingFieldNameSR(intMonth)
        dblSF = GetCoolingValue(strFieldName, strRegion)

        If Not fRooflight Then

            ' VDT t8.2 page 259 is modified
            If strOrientation = "Inside 30 degrees of North" Then
                strOrientation = "North"
            End If

            dblDegrees = GetDegrees2(strOrientation)
            dblRadians = DegreesToRadians(dblDegrees)

            dblLat = GetCoolingValue("Latitude", strRegion)

            dblSolarDec = GetMonthlyValue("SolarDeclination", intMonth)

            ' Each coefficient is a quadratic in latitude minus solar declination; for example a
            ' difference of 29 gives D0 = 0.702 − 0.3451 + 0.171564 = 0.528464, and the conversion
            ' factor is D0 + D1·cos(a) + D2·cos(2a) for orientation angle a.
            dblD0 = 0.702 - 0.0119 * (dblLat - dblSolarDec) + 0.000204 * (dblLat - dblSolarDec) ^ 2
            dblD1 = -0.107 + 0.0081 * (dblLat - dblSolarDec) - 0.000218 * (dblLat - dblSolarDec) ^ 2
            dblD2 = 0.117 - 0.0098 * (dblLat - dblSolarDec) + 0.000143 * (dblLat - dblSolarDec) ^ 2
            dblDecimalSolarAlt = dblD0 + dblD1 * Cos(dblRadians) + dblD2 * Cos(2 * dblRadians)
            dblSF = dblDecimalSolarAlt * dblSF

        End If
        ' For example multiplier 0.9, area 2, flux 100, g 0.63, frame factor 0.7 and shading 0.8
        ' give a gain of 63.504.
        dblGSummerSolar = (dblMultiplier * dblArea * dblSF * dblG * dblFF * dblZSummer)

        Return fResult

    End Function


    ''' <summary>
    ''' The match is case-insensitive under Option Compare Text: "Wood" and "UPVC" give 0.7, any
    ''' name containing "Metal" gives 0.8, and every other name gives 0, which makes that opening's
    ''' gain 0.
    ''' </summary>
    Private Function GetFrameFactor2(ByVal strFrame As String) As Double
        Dim dblFF As Double

        Select Case strFrame
            Case "Wood"
                dblFF = 0.7
            Case Else
                If Contains(strFrame, "Metal") Then
                    dblFF = 0.8
                ElseIf strFrame = "UPVC" Then
                    dblFF = 0.7
                Else
                    dblFF = 0.0
                End If
        End Select

        Return dblFF
    End Function

    ''' <summary>
    ''' Returns the tabulated angle for an orientation name, or 0 when the name is not found or its
    ''' value is null.
    ''' </summary>
    Private Function GetDegrees2(ByVal strOrientation As String) As Double
        Dim Result As Object = Nothing
        Dim strWhere As String
        Dim dblDegrees As Double

        dblDegrees = 0

        strWhere = "Orientation = " & sqlText(strOrientation)

        If sqlFindField("991 RdSAP2009-SAP_Orientation", "Degrees", Result, strWhere, Nothing) Then
            dblDegrees = NullToDouble(Result, 0)
        End If

        Return dblDegrees
    End Function

    ''' <summary>
    ''' Adds the dwelling's and the window's tabulated angles and returns the orientation name at
    ''' the total; for example 270 + 135 = 405 wraps to 45.
    ''' </summary>
    Private Function AddDwellingOrientationOffset(ByVal strDwellingOrientation As String, _
                                                 ByVal strWindowOrientation As String) As String

        Dim strTotalOrientation As String
        Dim ret As Object = Nothing
        Dim strWhere As String
        Dim dblDwellingDegrees As Double

        Dim dblWindowDegrees As Double
        Dim dblTotalDegrees As Double

        dblDwellingDegrees = 0
        dblWindowDegrees = 0
        dblTotalDegrees = 0

        strTotalOrientation = Nothing

        strWhere = "Orientation = " & sqlText(strDwellingOrientation)
        If sqlFindField("991 RdSAP2009-SAP_Orientation", "Degrees", ret, strWhere, Nothing) Then
            dblDwellingDegrees = NullToDouble(ret, 0)
        End If

        strWhere = "Orientation = " & sqlText(strWindowOrientation)
        If sqlFindField("991 RdSAP2009-SAP_Orientation", "Degrees", ret, strWhere, Nothing) Then
            dblWindowDegrees = NullToDouble(ret, 0)
        End If

        dblTotalDegrees = dblDwellingDegrees + dblWindowDegrees

        ' A single subtraction brings totals from 360 to 719 into range.
        If dblTotalDegrees >= 360 Then
            dblTotalDegrees = dblTotalDegrees - 360
        End If

        ' Needs an orientation row at exactly that angle other than the Unknown row; if none
        ' matches, the result is Nothing.
        strWhere = "Degrees = " & dblTotalDegrees & " AND Orientation <> " & sqlText(DistributionLossSource_Unknown)
        If sqlFindField("991 RdSAP2009-SAP_Orientation", "Orientation", ret, strWhere, Nothing) Then
            strTotalOrientation = NullToZLS(ret, Nothing)
        End If

        Return strTotalOrientation
    End Function

#End Region 'Solar Flux

#End Region ' Overheating

End Class
