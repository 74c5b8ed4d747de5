' Builds the energy-banding table for one dwelling, giving each element a description and a 1–5
' cost rating and CO2 rating (0 where none applies). Walls, roof, floor and windows are rated from
' area-weighted U-values found by walking the dwelling's envelopes and openings. Main heating, its
' controls and hot water are rated from cost and CO2 per kWh of heat, taken from objCalc and
' handed to CalculateEnergyBanding_MH and CalculateEnergyBanding_MHControls. Lighting and air
' tightness are rated from the low-energy lighting percentage and the air permeability. The
' database connection is opened before the Try and closed in its Finally, so the window glazing
' lookups need it open for the whole run. Option Compare Text makes every = and <> string test in
' the file case-insensitive.
Option Compare Text

Imports System.Math
Imports RdSAP2009_991.General
Imports RdSAP2009_991.SAP2009Calculations
Imports RdSAP2009_991.RdSAPCalculations
Imports RdSAP2009_991.DataCalculations

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    '-----------------------------------------------------------------------------------------------
    Sub CalculateEnergyBanding(ByVal objData As SAP2009Data, _
                               ByVal objCalc As SAP2009XMLresults, _
                               ByRef objBanding As SAP2009EnergyBanding, _
                               Optional ByVal fMainHeatingSwitched As Boolean = False, _
                               Optional ByVal fMainHeatingAssumed As Boolean = False, _
                               Optional ByVal fSecondaryHeatingAssumed As Boolean = False, _
                               Optional ByVal fWaterHeatingAssumed As Boolean = False, _
                               Optional ByVal fSupplementaryImmersion As Boolean = False, _
                               Optional ByVal fElectricImmersionSeparateCylinder As Boolean = False)

        'objCalc contains calculation results from the assumed deemed to satisfy system
        'objBanding returns the energy banding results
        'fMainHeatingSwitched is true if the main heating was assumed as electric storage heaters
        'fMainHeatingAssumed is true if the main heating type and/or fuel was assumed
        'fSecondaryHeatingAssumed is true if the secondary heating was assumed
        'fWaterHeatingAssumed is true if the water heating was assumed as regular electric
        'fSupplementaryImmersion is true if the water has a supplementary immersion heater (in addition to regular system)
        'fElectricImmersionSeparateCylinder is true if there is a regular electric immersion heater in a separate cylinder

        'Misc variables
        Dim strWalls As String, strSentence As String, strUValue As String

        ' Blended responsiveness of the heating system(s), used in the factor (1 + 0.29 × (1 − R))
        ' that raises the per-kWh cost and CO2 as R falls.
        Dim dblResponsiveness As Double
        Dim dblFuelPriceGas As Double
        Dim dblTempPercentage As Double, dblPressureTest As Double
        Dim dblGasFuelFactor As Double, dblGasFuelFactor2 As Double
        Dim dblCommunitySourceCHP_Offset As Double
        ' Fraction of community heat whose CHP electricity credit is subtracted, paired with the
        ' electrical efficiency held in dblCommunitySourceCHP_Offset.
        Dim dblCommunitySourceCHP_OffsetFraction As Double

        'Return banding values
        Dim dblMHCost1 As Double, dblMHCO21 As Double
        ' Per-source community heating costs for sources 2–5; a source marked "None" leaves its
        ' variable at the Double default of 0, so it adds nothing to the sums.
        Dim dblMHCost2 As Double, dblMHCost3 As Double
        Dim dblMHCost4 As Double, dblMHCost5 As Double
        Dim dblMHSummerCost1 As Double, dblMHSummerCO21 As Double
        Dim dblMHCommunityCost1 As Double, dblMHCommunityCost2 As Double
        Dim dblMHCommunityCost3 As Double, dblMHCommunityCost4 As Double
        Dim dblMHCommunityCost5 As Double
        ' Community heating sums are kept apart from the SBAP variables, because those are
        ' overwritten by the second heating system and the water heating section reuses these
        ' values later.
        Dim dblMHCommunityCostSum As Double, dblMHCommunityCO2Sum As Double
        Dim dblMHSummerCommunityCost1 As Double, dblMHSummerCommunityCost2 As Double

        'Text variables
        Dim strDescription As String
        Dim strMHType As String, strMHFuel As String
        Dim strFuelContractor As String
        Dim strPressureTestType As String

        'Boolean variables
        Dim fMatched As Boolean

        ' Loop variables for the Envelopes and Openings collections of objData.
        Dim colEnvelopes As SAP2009Data_Envelopes
        Dim colOpenings As SAP2009Data_Openings

        ' Running totals of net area and of U × area, one pair per element group; each average
        ' U-value is U × area divided by area.
        Dim dblTotalAreaWalls As Double
        Dim dblTotalRoofArea As Double
        Dim dblTotalFloorArea As Double
        Dim dblWallsUxArea As Double, dblFloorUxArea As Double, dblRoofUxArea As Double

        Dim dblTotalWindowArea As Double
        Dim dblTotalWindowsUxArea As Double
        Dim fWindowsSingleGlazed As Boolean, fWindowsDoubleGlazed As Boolean
        Dim fWindowsTripleGlazed As Boolean, fWindowsSecondaryGlazing As Boolean
        Dim fMultipleGlazing As Boolean, fSomeMultipleGlazing As Boolean
        ' Despite its name, only double, triple and secondary glazed openings add to this total;
        ' single glazed windows set their flag but add no area.
        Dim dblTotalAreaSingleGlazedWindows As Double
        Dim strGlazingType As String, strTypes As String

        ' Main heating, then the second system, then hot water each reuse these two variables,
        ' first as cost and CO2 per kWh and, in the hot water section, then as band numbers.
        Dim dbl_SBAP_MHSCSum As Double
        Dim dbl_SBAP_MHCO2Sum As Double
        ' Seasonal efficiency values for the water heating, averaged from aField217 in the water
        ' heating section.
        Dim dblHWShowers_void As Double, dblHWBaths_void As Double
        Dim fMC_OnPeakEfficiency As Boolean
        Dim fControlsOnPeak As Boolean, fControlsOnPeak2 As Boolean

        ' The flags and totals are reset here so every call starts from zero before the loops add
        ' to them.
        fMC_OnPeakEfficiency = False
        fControlsOnPeak = False
        fControlsOnPeak2 = False
        dblTotalRoofArea = 0
        dblTotalAreaWalls = 0
        dblTotalFloorArea = 0
        dblTotalWindowArea = 0
        dblTotalWindowsUxArea = 0
        dblFloorUxArea = 0
        dblRoofUxArea = 0
        dblWallsUxArea = 0

        fWindowsSingleGlazed = False
        fWindowsDoubleGlazed = False
        fWindowsTripleGlazed = False
        fWindowsSecondaryGlazing = False
        fSomeMultipleGlazing = False
        fMultipleGlazing = False

        dblTotalAreaSingleGlazedWindows = 0

        'ENERGY BANDING ---------------------------------------------------------------------------

        sqlOpenConnection()
        ' Everything from here to the end runs inside Try so that sqlCloseConnection in Finally
        ' runs even if a step throws.
        Try

        '....................................
        'Envelope areas - just use the SAP fields

        For Each colEnvelopes In objData.Envelopes
            With colEnvelopes
                ' Pitched and flat roofs, external and party walls, and ground and exposed floors
                ' each form one group; every other envelope type is ignored.
                Select Case .EnvelopeTypeCode
                    Case sapEnvelopeType.sapEnvelopeType_PitchedRoof, sapEnvelopeType.sapEnvelopeType_FlatRoof
                        ' Weighting by net area makes large surfaces dominate: walls of 20 m² at
                        ' 0.5 and 30 m² at 1.5 give U × area 10 + 45 = 55 over 50 m², an average
                        ' of 1.1.
                        dblTotalRoofArea = dblTotalRoofArea + .AreaNet
                        dblRoofUxArea = dblRoofUxArea + (.UValue * .AreaNet)
                    Case sapEnvelopeType.sapEnvelopeType_ExternalWall, sapEnvelopeType.sapEnvelopeType_PartyWall
                        dblTotalAreaWalls = dblTotalAreaWalls + .AreaNet
                        dblWallsUxArea = dblWallsUxArea + (.UValue * .AreaNet)
                    Case sapEnvelopeType.sapEnvelopeType_GroundFloor, sapEnvelopeType.sapEnvelopeType_ExposedFloor
                        dblTotalFloorArea = dblTotalFloorArea + .AreaNet
                        dblFloorUxArea = dblFloorUxArea + (.UValue * .AreaNet)
                End Select
            End With
        Next

        For Each colOpenings In objData.Openings
            With colOpenings
                ' Only glazed opening types that are not named as part of a conservatory count
                ' toward the window U-value, the window area and the glazing description.
                If IsOpeningTypeGlazing(.OpeningTypeCode) And Not Contains(.Name, "Conservatory") Then
                    dblTotalWindowsUxArea = dblTotalWindowsUxArea + (.UValue * .Area)
                    dblTotalWindowArea = dblTotalWindowArea + .Area

                    ' strTableName, strFieldName, strCriteria and objResult are not declared in
                    ' this method, so they are shared with the SQL helpers rather than held
                    ' locally.
                    strTableName = "991 RdSAP2009-SAP_Windows"
                    strFieldName = "ConstructionType"
                    strCriteria = "ConstructionCode = " & .ConstructionCode
                    ' If the construction code has no row in the table, the opening still counts
                    ' toward U-value and area but sets no glazing flag, so it cannot affect the
                    ' glazing wording.
                    fMatched = sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing)
                    If fMatched Then
                        strGlazingType = NullToZLS(objResult, Nothing)

                        ' The glazing text is tested in a fixed order and only the first match
                        ' counts, so a type naming both single and double glazing counts as
                        ' single.
                        If Contains(strGlazingType, "Single glazed") Then
                            fWindowsSingleGlazed = True
                        ElseIf Contains(strGlazingType, "Double glazed") Then
                            fWindowsDoubleGlazed = True
                            ' This area feeds the percentage that chooses between the "Some",
                            ' "Partial", "Mostly" and full-coverage descriptions below.
                            dblTotalAreaSingleGlazedWindows = dblTotalAreaSingleGlazedWindows + .Area
                        ElseIf Contains(strGlazingType, "Triple glazed") Then
                            fWindowsTripleGlazed = True
                            dblTotalAreaSingleGlazedWindows = dblTotalAreaSingleGlazedWindows + .Area
                        ElseIf Contains(strGlazingType, "Secondary glazing") Then
                            fWindowsSecondaryGlazing = True
                            dblTotalAreaSingleGlazedWindows = dblTotalAreaSingleGlazedWindows + .Area
                        End If
                    End If
                End If
            End With
        Next

        '....................................
        ' REEB12

        '------------------
        'WALLS

        If dblTotalAreaWalls > 0 Then
            '   REEB12-D2 (WALLS UVALUE)
            '---------------
            objBanding.WallsUValue = dblWallsUxArea / dblTotalAreaWalls
            ' FormatUValue turns the average into the text shown in the description; the rating
            ' below is chosen from the unformatted value.
            strUValue = FormatUValue(objBanding.WallsUValue)

            '   REEB12-D3 (WALLS COST)
            'Working out which band to position the 'U' value in the worksheet table
            '----------------------------------------------------------------------
            If objBanding.WallsUValue < TARGET_WALL_UVALUE Then
                ' Lower U-values earn higher ratings; the bands above TARGET_WALL_UVALUE split at
                ' 0.6, 1 and 1.6, and anything above 1.6 rates 1.
                objBanding.WallsCostRating = 5
            ElseIf objBanding.WallsUValue >= (TARGET_WALL_UVALUE) And objBanding.WallsUValue <= 0.6 Then
                objBanding.WallsCostRating = 4
            ElseIf objBanding.WallsUValue > 0.6 And objBanding.WallsUValue <= 1 Then
                objBanding.WallsCostRating = 3
            ElseIf objBanding.WallsUValue > 1 And objBanding.WallsUValue <= 1.6 Then
                objBanding.WallsCostRating = 2
            Else
                objBanding.WallsCostRating = 1
            End If

            ' The Welsh and English labels are written here directly, not passed through
            ' TranslateText.
            If objData.WelshEPC Then
                strWalls = "Waliau"
                strSentence = "Trawsyriannedd thermol cyfartalog"
            Else
                strWalls = "Walls"
                strSentence = "Average thermal transmittance"
            End If

            ' The element name and description are set only when there is wall area; with none,
            ' the row is blanked below.
            objBanding.WallsElement = strWalls
            objBanding.WallsDescription = strSentence & " " & strUValue & " W/m²K"

        Else
            ' With no wall area the U-value and rating are 0 and both text fields are emptied, so
            ' this row carries no content.
            objBanding.WallsUValue = 0
            objBanding.WallsCostRating = 0
            objBanding.WallsElement = vbNullString
            objBanding.WallsDescription = vbNullString

        End If

        ' The walls CO2 rating simply copies the cost rating; the roof, floor, windows, lighting
        ' and air tightness do the same.
        objBanding.WallsCO2Rating = objBanding.WallsCostRating

        '------------------
        ' ROOF

        If objData.WelshEPC Then
            ' strWalls serves here only as a label holder; unlike the walls, the roof element name
            ' is set even when there is no roof area.
            strWalls = "To"
        Else
            strWalls = "Roof"
        End If
        objBanding.RoofElement = strWalls

        '   REEB12-D4 (ROOFS UVALUE)
        '-------------------
        If dblTotalRoofArea > 0 Then
            ' This is the same area-weighted average as for walls, using the pitched and flat roof
            ' totals.
            objBanding.RoofUValue = dblRoofUxArea / dblTotalRoofArea

            strUValue = FormatUValue(objBanding.RoofUValue)

            '   REEB12-D5 (ROOF COST)
            'Working out which band to position the 'U' value in the worksheet table
            '---------------------------------------------------------------------
            If objBanding.RoofUValue < 0.15 Then
                ' The roof bands are tighter than the wall bands: below 0.15 rates 5, and the
                ' upper bands split at TARGET_WALL_UVALUE, 0.5 and 1.
                objBanding.RoofCostRating = 5
            ElseIf objBanding.RoofUValue >= 0.15 And objBanding.RoofUValue <= TARGET_WALL_UVALUE Then
                objBanding.RoofCostRating = 4
            ElseIf objBanding.RoofUValue > TARGET_WALL_UVALUE And objBanding.RoofUValue <= 0.5 Then
                objBanding.RoofCostRating = 3
            ElseIf objBanding.RoofUValue > 0.5 And objBanding.RoofUValue <= 1 Then
                objBanding.RoofCostRating = 2
            Else
                objBanding.RoofCostRating = 1
            End If

            If objData.WelshEPC Then
                strSentence = "Trawsyriannedd thermol cyfartalog"
            Else
                strSentence = "Average thermal transmittance"
            End If

            objBanding.RoofDescription = strSentence & " " & strUValue & " W/m²K"
        Else
            ' No roof area means another dwelling is above, so the rating is 0 and the description
            ' says so instead of showing a U-value.
            objBanding.RoofUValue = 0
            objBanding.RoofCostRating = 0
            objBanding.RoofDescription = "(other premises above)"
        End If

        ' Copying happens after both branches, so a dwelling with premises above gets a CO2 rating
        ' of 0 too.
        objBanding.RoofCO2Rating = objBanding.RoofCostRating

        '------------------
        ' FLOORS

        If objData.WelshEPC Then
            strWalls = "Llawr"
        Else
            strWalls = "Floor"
        End If
        ' The floor label is always set, matching the roof and not the walls.
        objBanding.FloorElement = strWalls


        '   REEB12-D6 (FLOOR UVALUE)
        '-------------------
        If dblTotalFloorArea > 0 Then
            objBanding.FloorUValue = dblFloorUxArea / dblTotalFloorArea

            strUValue = FormatUValue(objBanding.FloorUValue)

            '   REEB14-G2 (FLOOR COST)
            'Working out which band to position the 'U' value in the worksheet table
            '-----------------------------------------------------------------------
            If objBanding.FloorUValue <= 0.2 Then
                ' Unlike walls and roof, the top floor band includes its limit: exactly 0.2 still
                ' rates 5.
                objBanding.FloorCostRating = 5
            ElseIf objBanding.FloorUValue > 0.2 And objBanding.FloorUValue <= TARGET_WALL_UVALUE Then
                objBanding.FloorCostRating = 4
            ElseIf objBanding.FloorUValue > TARGET_WALL_UVALUE And objBanding.FloorUValue <= 0.45 Then
                objBanding.FloorCostRating = 3
            ElseIf objBanding.FloorUValue > 0.45 And objBanding.FloorUValue <= 0.7 Then
                objBanding.FloorCostRating = 2
            Else
                objBanding.FloorCostRating = 1
            End If

            If objData.WelshEPC Then
                strSentence = "Trawsyriannedd thermol cyfartalog"
            Else
                strSentence = "Average thermal transmittance"
            End If

            objBanding.FloorDescription = strSentence & " " & strUValue & " W/m²K"
        Else
            ' No ground or exposed floor means another dwelling is below; the rating is 0 and the
            ' description says so.
            objBanding.FloorUValue = 0
            objBanding.FloorCostRating = 0
            objBanding.FloorDescription = "(other premises below)"
        End If

        objBanding.FloorCO2Rating = objBanding.FloorCostRating

        '------------------
        'WINDOWS

        If dblTotalWindowArea > 0 Then
            ' The window element label is set only when glazed area exists; otherwise the blanking
            ' branch clears it.
            If objData.WelshEPC Then
                strWalls = "Ffenestri"
            Else
                strWalls = "Windows"
            End If
            objBanding.WindowsElement = strWalls

            'REEB14-D9

            objBanding.WindowsUValue = dblTotalWindowsUxArea / dblTotalWindowArea

            ' Band limits are 1.7, 2.5, 3.3 and 4.4; an average of 2.8, for example, lies above
            ' 2.5 and at most 3.3, so it rates 3.
            If objBanding.WindowsUValue < 1.7 Then
                objBanding.WindowsCostRating = 5
            ElseIf objBanding.WindowsUValue >= 1.7 And objBanding.WindowsUValue <= 2.5 Then
                objBanding.WindowsCostRating = 4
            ElseIf objBanding.WindowsUValue > 2.5 And objBanding.WindowsUValue <= 3.3 Then
                objBanding.WindowsCostRating = 3
            ElseIf objBanding.WindowsUValue > 3.3 And objBanding.WindowsUValue <= 4.4 Then
                objBanding.WindowsCostRating = 2
            Else
                objBanding.WindowsCostRating = 1
            End If

            'New treatment of windows glazing description
            If fWindowsDoubleGlazed Or fWindowsTripleGlazed Or fWindowsSecondaryGlazing Then
                ' "Multiple glazing" means at least two different non-single kinds are present,
                ' such as double with triple or double with secondary glazing.
                If fWindowsDoubleGlazed And (fWindowsTripleGlazed Or fWindowsSecondaryGlazing) Then
                    fMultipleGlazing = True
                ElseIf fWindowsTripleGlazed And (fWindowsDoubleGlazed Or fWindowsSecondaryGlazing) Then
                    fMultipleGlazing = True
                End If

                ' The "multiple glazing" wording for partial cover is used only when single
                ' glazing is also present alongside two or more other kinds.
                If fWindowsSingleGlazed And fMultipleGlazing Then
                    fSomeMultipleGlazing = True
                End If

                ' The percentage is of double, triple and secondary glazed area over all counted
                ' window area; for example 4 m² double glazing out of 10 m² gives 40, which picks
                ' the "Partial" wording.
                Dim dblPercentGlazedGlass As Double = Percentage(dblTotalAreaSingleGlazedWindows, dblTotalWindowArea)
                ' When fMultipleGlazing is true but no single glazing exists, fSomeMultipleGlazing
                ' stays false and the chain falls through to the first matching single kind, such
                ' as double.
                If dblPercentGlazedGlass <= 30 Then
                    If fSomeMultipleGlazing Then
                        strTypes = "Some multiple glazing"
                    ElseIf fWindowsDoubleGlazed Then
                        strTypes = "Some double glazing"
                    ElseIf fWindowsTripleGlazed Then
                        strTypes = "Some triple glazing"
                    ElseIf fWindowsSecondaryGlazing Then
                        strTypes = "Some secondary glazing"
                    End If

                ElseIf dblPercentGlazedGlass > 30 And dblPercentGlazedGlass <= 79 Then
                    If fSomeMultipleGlazing Then
                        strTypes = "Partial multiple glazing"
                    ElseIf fWindowsDoubleGlazed Then
                        strTypes = "Partial double glazing"
                    ElseIf fWindowsTripleGlazed Then
                        strTypes = "Partial triple glazing"
                    ElseIf fWindowsSecondaryGlazing Then
                        strTypes = "Partial secondary glazing"
                    End If

                ElseIf dblPercentGlazedGlass > 79 And dblPercentGlazedGlass <= 99 Then
                    ' The "Mostly" band covers percentages above 79 and up to 99.
                    If fSomeMultipleGlazing Then
                        strTypes = "Mostly multiple glazing"
                    ElseIf fWindowsDoubleGlazed Then
                        strTypes = "Mostly double glazing"
                    ElseIf fWindowsTripleGlazed Then
                        strTypes = "Mostly triple glazing"
                    ElseIf fWindowsSecondaryGlazing Then
                        strTypes = "Mostly secondary glazing"
                    End If

                ElseIf objBanding.WindowsUValue < 1.7 Then
                    ' Above 99 per cent coverage, an average U-value below 1.7 takes precedence
                    ' over the kind of glazing in the wording.
                    strTypes = "High performance glazing"
                ElseIf fMultipleGlazing Then
                    strTypes = "Multiple glazing throughout"
                ElseIf fWindowsDoubleGlazed Then
                    strTypes = "Fully double glazed"
                ElseIf fWindowsTripleGlazed Then
                    strTypes = "Fully triple glazed"
                ElseIf fWindowsSecondaryGlazing Then
                    strTypes = "Full secondary glazing"
                End If

            Else
                ' Reached when no opening matched a double, triple or secondary glazing row,
                ' including when every lookup failed.
                strTypes = "Single glazed"
            End If

            ' Only the English wording is built above; TranslateText with the "Windows" category
            ' gives the Welsh text when WelshEPC is set.
            strTypes = TranslateText(objData.WelshEPC, "Windows", strTypes)
            objBanding.WindowsDescription = strTypes
        Else
            objBanding.WindowsUValue = 0
            objBanding.WindowsCostRating = 0
            objBanding.WindowsElement = vbNullString
            objBanding.WindowsDescription = vbNullString
        End If

        ' Set after both branches, so a dwelling with no counted windows also gets a CO2 rating of
        ' 0.
        objBanding.WindowsCO2Rating = objBanding.WindowsCostRating

        '....................................
        ' REEB13
        ' NB must calculate in the same order as REEB13

        'MAIN HEATING
        '------------
        If objData.WelshEPC Then
            strWalls = "Prif ddull o wresogi"
        Else
            strWalls = "Main heating"
        End If
        ' The main heating label stays in strWalls until the controls section, and the second
        ' heating system row reuses it.
        objBanding.MHElement = strWalls


        'Only calculate the cost if there's no community heating
        '-------------------------------------------------------
        If IsMH_Individual(objData.PrimaryHeatingType) Then

            'Responsiveness of the individual heating system
            '-----------------------------------------------
            If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) And Not objData.BoilerDHWOnly2 Then
                ' With two individual systems and the second not hot-water only, responsiveness is
                ' weighted by BoilerFraction2; for example R1 = 1, R2 = 0.5 and a fraction of 0.2
                ' give 1 × 0.8 + 0.5 × 0.2 = 0.9.
                dblResponsiveness = objCalc._dblResponsiveness * (1 - objData.BoilerFraction2) + objCalc._dblResponsiveness2 * objData.BoilerFraction2
            Else
                dblResponsiveness = objCalc._dblResponsiveness
            End If

            ' For a CHP boiler selection, the efficiency comes from dblField206 instead of
            ' BoilerEfficiency, and a credit for generated electricity is then subtracted.
            If IsBoilerEfficiencySourceDatabase_Cogen(objData.BoilerSelect) Then 'CHP

                ' Price divided by efficiency as a fraction, raised by the responsiveness factor:
                ' price 4, R 0.9 and efficiency 80 give 4 × 1.029 / 0.8 ≈ 5.15.
                dbl_SBAP_MHSCSum = objCalc.dblFuelPriceMH * _
                                   (1 + 0.29 * (1 - dblResponsiveness)) / (objCalc.dblField206 * 0.01)
                ' Abs makes the electricity credit always lower the per-kWh cost, whatever the
                ' sign of _dblEspace.
                dbl_SBAP_MHSCSum = dbl_SBAP_MHSCSum - System.Math.Abs(objCalc._dblEspace) * objCalc.dblProducedPriceMC

                dbl_SBAP_MHCO2Sum = objCalc.dblField261Factor * (1 + 0.29 * (1 - dblResponsiveness)) / _
                                    (objCalc.dblField206 * 0.01)
                dbl_SBAP_MHCO2Sum = dbl_SBAP_MHCO2Sum - System.Math.Abs(objCalc._dblEspace) * objCalc.dblSavedEmissionsMC

            Else
                ' For an electric CPSU the price is a blend of on-peak and off-peak tariffs;
                ' dblMHCost1 and dblMHCO21 are reused here as the on-peak and off-peak fractions.
                If IsMH_ElectricCPSU(objData.BoilerOptions) Then
                    ' The on-peak fraction is the sum of aOnPeakFraction divided by
                    ' dblHeaderFontSize, and the off-peak fraction is what remains of 1.
                    dblMHCost1 = aSum(objCalc.aOnPeakFraction) / dblHeaderFontSize
                    dblMHCO21 = 1 - dblMHCost1
                    dblFuelPriceGas = dblMHCost1 * objCalc.dblFuelPriceOnPeak + dblMHCO21 * objCalc.dblFuelPriceOffPeak
                Else
                    dblFuelPriceGas = objCalc.dblFuelPriceMH
                End If
                ' BoilerEfficiency is a percentage, hence × 0.01; a value of 0 would divide by
                ' zero here.
                dbl_SBAP_MHSCSum = dblFuelPriceGas * (1 + 0.29 * (1 - dblResponsiveness)) / (objData.BoilerEfficiency * 0.01)
                ' A heat pump feeding radiators has its cost divided by 0.7, which raises it; the
                ' CO2 line below does the same.
                If IsMH_HeatPump(objData.BoilerType) And IsMH_Emitter_Radiators(objData.EmitterType) Then dbl_SBAP_MHSCSum = dbl_SBAP_MHSCSum / 0.7

                dbl_SBAP_MHCO2Sum = objCalc.dblField261Factor * (1 + 0.29 * (1 - dblResponsiveness)) / _
                                    (objData.BoilerEfficiency * 0.01)
                If IsMH_HeatPump(objData.BoilerType) And IsMH_Emitter_Radiators(objData.EmitterType) Then dbl_SBAP_MHCO2Sum = dbl_SBAP_MHCO2Sum / 0.7
            End If

        Else
            '---------------------------------------
            'BEGIN COMMUNITY HEATING
            '---------------------------------------
            'For Community heating, the SBAP (cost and CO2 costs per kWh heat) for each fraction.
            dblMHCost1 = objData.CommunityHeatingFraction1 * objCalc.dblFuelPriceMH_CHP * _
                         objData.MainsDistributionLossFactor
            ' Cost for source 1 is its share of heat × its price × the mains distribution loss
            ' factor; CO2 depends on whether the source is CHP.
            If objData.CommunityHeatingSource1 = HeatSource_CHP Then
                '(k) Deduct SBAP for power generation – see table 12b
                dblMHSummerCost1 = objData.CommunityHeatingFraction1 * objCalc.dblField363Factor
                ' For CHP the CO2 is the fuel emissions share minus electrical efficiency × the
                ' displaced electricity share, all divided by the heat efficiency of the source.
                dblCommunitySourceCHP_Offset = objData.CHPElectricalEfficiency1 * 0.01
                dblCommunitySourceCHP_OffsetFraction = objData.CommunityHeatingFraction1 * objCalc.dblField364Factor
                dblMHCommunityCost1 = dblMHSummerCost1 - dblCommunitySourceCHP_Offset * dblCommunitySourceCHP_OffsetFraction
                dblMHCO21 = dblMHCommunityCost1 / (objData.CommunityHeatingEfficiency1 * 0.01)

            Else
                ' For a source that is not CHP, CO2 is share × emission factor × distribution
                ' loss, divided by heat efficiency as a fraction.
                dblMHCO21 = objData.CommunityHeatingFraction1 * objCalc.dblField366Factor * _
                            objData.MainsDistributionLossFactor / (objData.CommunityHeatingEfficiency1 * 0.01)
            End If

            ' Each extra source adds cost and CO2 only when its source is not "None"; its own
            ' price field and emission factor field are used.
            If objData.CommunityHeatingSource2 <> "None" Then
                dblMHCost2 = objData.CommunityHeatingFraction2 * objCalc.dblFuelPriceMH_C2 * _
                             objData.MainsDistributionLossFactor
                dblMHCommunityCost2 = objData.CommunityHeatingFraction2 * objCalc.dblField368Factor * _
                                      objData.MainsDistributionLossFactor / (objData.CommunityHeatingEfficiency2 * 0.01)
            End If
            If objData.CommunityHeatingSource3 <> "None" Then
                dblMHCost3 = objData.CommunityHeatingFraction3 * objCalc.dblFuelPriceMH_C3 * _
                             objData.MainsDistributionLossFactor
                dblMHCommunityCost3 = objData.CommunityHeatingFraction3 * objCalc.dblField369Factor * _
                                      objData.MainsDistributionLossFactor / (objData.CommunityHeatingEfficiency3 * 0.01)
            End If
            If objData.CommunityHeatingSource4 <> "None" Then
                dblMHCost4 = objData.CommunityHeatingFraction4 * objCalc.dblFuelPriceMH_C4 * _
                             objData.MainsDistributionLossFactor
                dblMHCommunityCost4 = objData.CommunityHeatingFraction4 * objCalc.dblField370Factor * _
                                      objData.MainsDistributionLossFactor / (objData.CommunityHeatingEfficiency4 * 0.01)
            End If
            If objData.CommunityHeatingSource5 <> "None" Then
                dblMHCost5 = objData.CommunityHeatingFraction5 * objCalc.dblFuelPriceMH_C5 * _
                             objData.MainsDistributionLossFactor
                dblMHCommunityCost5 = objData.CommunityHeatingFraction5 * objCalc.dblField371Factor * _
                                      objData.MainsDistributionLossFactor / (objData.CommunityHeatingEfficiency5 * 0.01)
            End If
            ' The per-source values are already weighted by their fractions, so they are simply
            ' added.
            dbl_SBAP_MHSCSum = dblMHCost1 + dblMHCost2 + dblMHCost3 + dblMHCost4 + dblMHCost5
            dbl_SBAP_MHCO2Sum = dblMHCO21 + dblMHCommunityCost2 + dblMHCommunityCost3 + dblMHCommunityCost4 + dblMHCommunityCost5

            ' These copies survive the overwrite by the second system and are reused for hot water
            ' when community main heating also heats the water; the sums are then banded by
            ' CalculateEnergyBanding_MH with the primary heating data.
            dblMHCommunityCostSum = dbl_SBAP_MHSCSum
            dblMHCommunityCO2Sum = dbl_SBAP_MHCO2Sum

            '----------------------------------------------------------------
            'END of COMMUNITY HEATING section
            '----------------------------------------------------------------
        End If

        '---------------------------------
        ' Primary heating system
        '---------------------------------

        CalculateEnergyBanding_MH(objData.WelshEPC, objData.PrimaryHeatingType, _
                                  objData.PrimaryHeatingFuel, objData.BoilerSelect, objData.BoilerType, _
                                  objData.BoilerOptions, objData.PrimaryHeatingGroup, _
                                  objData.EmitterType, objCalc._strHeatSource, _
                                  dbl_SBAP_MHSCSum, dbl_SBAP_MHCO2Sum, _
                                  objBanding.MHDescription, objBanding.MHCostRating, objBanding.MHCO2Rating, _
                                  fMainHeatingSwitched, fMainHeatingAssumed)

        '---------------------------------
        ' Second main heating system

        If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) And Not objData.BoilerDHWOnly2 Then
            ' The second system row repeats the test used for blended responsiveness, so it is
            ' filled only when two individual systems exist and the second is not hot-water only.
            objBanding.MHElement2 = strWalls

            ' The second system uses its own price, BoilerEfficiency2 and dblField262Factor, but
            ' the same blended responsiveness as the first system.
            dblFuelPriceGas = objCalc.dblFuelPriceMH2

            dblResponsiveness = objCalc._dblResponsiveness * (1 - objData.BoilerFraction2) + objCalc._dblResponsiveness2 * objData.BoilerFraction2
            dbl_SBAP_MHSCSum = dblFuelPriceGas * (1 + 0.29 * (1 - dblResponsiveness)) / (objData.BoilerEfficiency2 * 0.01)
            If IsMH_HeatPump(objData.BoilerType2) And IsMH_Emitter_Radiators(objData.EmitterType2) Then dbl_SBAP_MHSCSum = dbl_SBAP_MHSCSum / 0.7

            ' As for the first system, a heat pump with radiators has its CO2 per kWh divided by
            ' 0.7.
            dbl_SBAP_MHCO2Sum = objCalc.dblField262Factor * (1 + 0.29 * (1 - dblResponsiveness)) / (objData.BoilerEfficiency2 * 0.01)
            If IsMH_HeatPump(objData.BoilerType2) And IsMH_Emitter_Radiators(objData.EmitterType2) Then dbl_SBAP_MHCO2Sum = dbl_SBAP_MHCO2Sum / 0.7

            ' PrimaryHeatingType of the first system is passed for both systems; the heat source
            ' is empty and both assumed flags are False for the second system.
            CalculateEnergyBanding_MH(objData.WelshEPC, objData.PrimaryHeatingType, _
                                  objData.PrimaryHeatingFuel2, objData.BoilerSelect2, objData.BoilerType2, _
                                  objData.BoilerOptions2, objData.PrimaryHeatingGroup2, _
                                  objData.EmitterType2, vbNullString, _
                                  dbl_SBAP_MHSCSum, dbl_SBAP_MHCO2Sum, _
                                  objBanding.MHDescription2, objBanding.MHCostRating2, objBanding.MHCO2Rating2, _
                                  False, False)

        Else
            ' Without a second banded system its row is emptied and both ratings set to 0.
            objBanding.MHElement2 = vbNullString
            objBanding.MHDescription2 = vbNullString
            objBanding.MHCostRating2 = 0
            objBanding.MHCO2Rating2 = 0
        End If

        '---------------------------------
        'REEB12-D8 (MAIN HEATING CONTROLS)

        If objData.WelshEPC Then
            ' The controls label overwrites strWalls, so any later main heating label use must
            ' come before this point.
            strWalls = "Prif offer rheoli gwres"
        Else
            strWalls = "Main heating controls"
        End If

        objBanding.MHControlsElement = strWalls

        ' The primary controls banding receives both the individual and community control types
        ' along with the condensing flag and the control efficiency adjustment.
        CalculateEnergyBanding_MHControls(objData.WelshEPC, objData.PrimaryHeatingType, objData.BoilerSelect, _
                                          objData.PrimaryHeatingGroup, objData.EmitterType, objData.CompensatorType, _
                                          objCalc._fCondensing, objData.HeatingSystemControlType, objData.CommunityHeatingControlType, _
                                          objData._ControlEfficiencyAdjustment, objBanding.MHControlsDescription, _
                                          objBanding.MHControlsCostRating, objBanding.MHControlsCO2Rating, _
                                          fControlsOnPeak, fMainHeatingAssumed)

        'Second main heating system
        If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            ' Unlike the second heating row, this test does not look at BoilerDHWOnly2, so a
            ' second controls row is produced whenever two individual systems exist.
            objBanding.MHControlsElement2 = strWalls
            CalculateEnergyBanding_MHControls(objData.WelshEPC, objData.PrimaryHeatingType, _
                                              objData.BoilerSelect2, objData.PrimaryHeatingGroup2, _
                                              objData.EmitterType2, objData.CompensatorType2, _
                                              objCalc._fCondensing2, objData.HeatingSystemControlType2, vbNullString, _
                                              objData._ControlEfficiencyAdjustment2, objBanding.MHControlsDescription2, _
                                              objBanding.MHControlsCostRating2, objBanding.MHControlsCO2Rating2, _
                                              fControlsOnPeak2, False)

        Else
            objBanding.MHControlsElement2 = vbNullString
            objBanding.MHControlsDescription2 = vbNullString
            objBanding.MHControlsCostRating2 = 0
            objBanding.MHControlsCO2Rating2 = 0
        End If


        'SECONDARY HEATING
        '-----------------
        'No energy cost band is calculated for the secondary heating (N.A.),
        'only the description is set.

        If objData.WelshEPC Then
            ' Secondary heating gets a description only; its ratings are fixed at 0 further down.
            strWalls = "Gwres eilaidd"
        Else
            strWalls = "Secondary heating"
        End If
        If objData.SecondaryHeatingType = "None" Then
            ' With no secondary heating recorded, portable electric heaters are reported as
            ' assumed only for individual main heating whose dblField201 exceeds 0.1.
            If IsMH_Individual(objData.PrimaryHeatingType) And objCalc.dblField201 > 0.1 Then
                strDescription = "Portable electric heaters (assumed)"
            Else
                strDescription = "None"
            End If
        ElseIf objData.SecondaryHeatingSubType = "Portable electric htrs" Then
            If fSecondaryHeatingAssumed Then
                strDescription = "Portable electric heaters (assumed)"
            Else
                strDescription = "Portable electric heaters"
            End If
        Else
            ' With a CHP boiler selection and dblField201 of at least 0.1, portable electric
            ' heaters are reported whatever secondary heating type was recorded.
            If IsBoilerEfficiencySourceDatabase_Cogen(objData.BoilerSelect) And objCalc.dblField201 >= 0.1 Then
                strDescription = "Portable electric heaters"
            Else
                strDescription = "Room heaters"
                ' strMHFuel is given a value only on this room-heater branch, so the fuel suffix
                ' can appear only for room heaters.
                strMHFuel = CalculateEnergyBanding_MHFuel(objData.SecondaryHeatingType)
            End If
        End If

        ' The English description and fuel are each translated through their own category before
        ' being joined.
        strDescription = TranslateText(objData.WelshEPC, "Main heating", strDescription)
        strMHFuel = TranslateText(objData.WelshEPC, "Main heating fuel", strMHFuel)

        objBanding.SHElement = strWalls

        ' A fuel is appended after a comma only when the translated fuel text is non-empty.
        If strMHFuel <> vbNullString Then
            objBanding.SHDescription = strDescription & ", " & strMHFuel
        Else
            objBanding.SHDescription = strDescription
        End If
        objBanding.SHCostRating = 0
        objBanding.SHCO2Rating = 0

        '---------------------------------------
        ' WATER HEATING

        If objData.WelshEPC Then
            ' The hot water label is held in strWalls until the description and ratings are
            ' written.
            strWalls = "Dwr poeth"
        Else
            strWalls = "Hot water"
        End If

        ' The chain is ordered: assumed immersion comes first, then any supply from the main,
        ' second, heat pump or circulator system, or from a supplementary immersion, and then the
        ' individual water heater types.
        If fWaterHeatingAssumed Then
            strDescription = "No system present: electric immersion assumed"
        ElseIf IsWH_FromMainHeatingSystem(objData.HotWaterHeatingType) Or _
            IsWH_From2ndHeatingSystem(objData.HotWaterHeatingType) Or _
            IsWH_FromHeatPump(objData.HotWaterHeatingType) Or _
            IsWH_FromCirculator(objData.HotWaterHeatingType) Or _
            (IsWH_ElectricImmersion(objData.HotWaterHeatingType) And fSupplementaryImmersion) Or _
            (IsWH_FromGasBackBoiler(objData.HotWaterHeatingType) And Not IsWH_FromGasBackBoilerSecondary(objData.HotWaterHeatingType)) Then
            ' A gas back boiler counts as the main system unless it is the secondary back boiler
            ' type, which is reported two branches below.
            strDescription = "From main system"
        ElseIf IsWH_FromCommunityScheme(objData.HotWaterHeatingType) Then
            strDescription = "Community scheme"
        ElseIf IsWH_FromSecondaryHeating(objData.HotWaterHeatingType) Or IsWH_FromGasBackBoilerSecondary(objData.HotWaterHeatingType) Then
            strDescription = "From secondary system"
        ElseIf IsWH_ElectricImmersionOffPeak(objData.HotWaterHeatingType, objData.ElectricImmersionOffPeak) Then
            strDescription = "Electric immersion, off-peak"
        ElseIf IsWH_ElectricImmersion(objData.HotWaterHeatingType) Then
            strDescription = "Electric immersion, standard tariff"
        ElseIf Contains(objData.HotWaterHeatingType, "Gas multi point") Then
            strDescription = "Gas multipoint"
        ElseIf Contains(objData.HotWaterHeatingType, "Gas single point") Then
            strDescription = "Gas instantaneous at point of use"
        ElseIf IsWH_ElectricInstantaneous(objData.HotWaterHeatingType) Then
            strDescription = "Electric instantaneous at point of use"
        ElseIf objData.HotWaterHeatingType = "Gas boiler/circulator" Or _
            objData.HotWaterHeatingType = "LPG boiler/circulator" Or _
            objData.HotWaterHeatingType = "Bottled LPG boiler/circulator" Then
            strDescription = "Gas boiler/circulator"
        ElseIf objData.HotWaterHeatingType = "Oil boiler/circulator" Then
            strDescription = "Oil boiler/circulator"
        ElseIf objData.HotWaterHeatingType = "Solid fuel boiler/circulator" Then
            strDescription = "Solid fuel boiler/circulator"
        ElseIf IsWH_RangeCookerGas(objData.HotWaterHeatingType) Then
            strDescription = "Gas range cooker"
        ElseIf IsWH_RangeCookerOil(objData.HotWaterHeatingType) Then
            strDescription = "Oil range cooker"
        ElseIf IsWH_RangeCookerSolidFuel(objData.HotWaterHeatingType) Then
            strDescription = "Solid fuel range cooker"
        ElseIf IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then
            strDescription = "Community scheme"
        End If

        'Add comment if there's no cylinderstat
        '------------------
        If objCalc._fCylinderStatPossible And Not objData.CylinderStatPresent Then
            ' This text is held in strPressureTestType and appended after the main description is
            ' translated; the variable is reused in the air tightness section.
            strPressureTestType = "no cylinder thermostat"
            strPressureTestType = TranslateText(objData.WelshEPC, "Water heating", strPressureTestType)
        End If

        ' ", plus solar" is added before translation, so the translated lookup is for the whole
        ' phrase.
        If objData.SolarHeatingPresent Then strDescription = strDescription & ", plus solar"
        strDescription = TranslateText(objData.WelshEPC, "Water heating", strDescription)

        ' strPressureTestType has been given a value at this point only when a cylinder thermostat
        ' is possible but absent.
        If strPressureTestType <> vbNullString Then
            strDescription = strDescription & ", " & strPressureTestType
        End If

        'Add comment if there's FGHRS related to main heating
        '------------------
        If objData.FGHRSPresent1 Or objData.FGHRSPresent2 Then
            ' strMHFuel is reused for the flue gas heat recovery note, overwriting the secondary
            ' heating fuel, which has already been written out.
            strMHFuel = "flue gas heat recovery"
            strMHFuel = TranslateText(objData.WelshEPC, "Main heating", strMHFuel)
            strDescription = strDescription & ", " & strMHFuel
        End If

        'Add comment if there's WWHRS related to water heating
        '------------------
        If objData.WWHRSPresent1 Or objData.WWHRSPresent2 Then
            ' Each recovery note is translated alone and appended after a comma, giving
            ' descriptions such as "From main system, flue gas heat recovery, waste water heat
            ' recovery".
            strFuelContractor = "waste water heat recovery"
            strFuelContractor = TranslateText(objData.WelshEPC, "Water heating", strFuelContractor)
            strDescription = strDescription & ", " & strFuelContractor
        End If

        '-----------
        'If community heating scheme then
        '-----------
        If IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then
            'REEB13 G13
            '   Cost of water heating
            'Two elements, community heating and otherwise
            '---------------------

            If objData.DHWonlySource = HeatSource_CHP Then
                ' The price comes from the DHW fields for individual main heating and from the HWO
                ' fields otherwise; the CHP source also gets the electricity credit used for
                ' community main heating.
                dblFuelPriceGas = IIF(IsMH_Individual(objData.PrimaryHeatingType), objCalc.dblFuelPriceDHW_CHP, objCalc.dblFuelPriceHWO_CHP)
                dblGasFuelFactor = objData.DHWonlyFraction * dblFuelPriceGas * objCalc._MainsDistributionLossFactorHWO
                ' As with community main heating, CO2 is the fuel share minus electrical
                ' efficiency × the displaced share, divided by the DHW heat efficiency.
                dblMHSummerCost1 = objData.DHWonlyFraction * objCalc.dblField365Factor_DHW
                dblCommunitySourceCHP_Offset = objData.DHWonlyElectricalEfficiency * 0.01
                dblCommunitySourceCHP_OffsetFraction = objData.DHWonlyFraction * objCalc.dblField366Factor_DHW
                dblMHCommunityCost1 = dblMHSummerCost1 - dblCommunitySourceCHP_Offset * dblCommunitySourceCHP_OffsetFraction
                dblMHSummerCommunityCost1 = dblMHCommunityCost1 / (objData.DHWonlyHeatEfficiency * 0.01)
            Else
                ' A first source that is not CHP takes its prices from the C2 fields and its
                ' emissions from dblField368Factor_DHW.
                dblFuelPriceGas = IIF(IsMH_Individual(objData.PrimaryHeatingType), objCalc.dblFuelPriceDHW_C2, objCalc.dblFuelPriceHWO_C2)
                dblGasFuelFactor = objData.DHWonlyFraction * dblFuelPriceGas * objCalc._MainsDistributionLossFactorHWO
                dblMHSummerCommunityCost1 = objData.DHWonlyFraction * objCalc.dblField368Factor_DHW * _
                    objCalc._MainsDistributionLossFactorHWO / (objData.DHWonlyHeatEfficiency * 0.01)
            End If

            If objData.DHWonlySource2 <> "None" Then
                ' The second source shifts along one slot: it uses the C2 fields and factor 368
                ' when the first source is CHP, or the C3 fields and factor 369 when it is not.
                If objData.DHWonlySource = HeatSource_CHP Then
                    dblFuelPriceGas = IIF(IsMH_Individual(objData.PrimaryHeatingType), objCalc.dblFuelPriceDHW_C2, objCalc.dblFuelPriceHWO_C2)
                    dblGasFuelFactor2 = objData.DHWonlyFraction2 * dblFuelPriceGas * objCalc._MainsDistributionLossFactorHWO
                    dblMHSummerCommunityCost2 = objData.DHWonlyFraction2 * objCalc.dblField368Factor_DHW * _
                        objCalc._MainsDistributionLossFactorHWO / (objData.DHWonlyHeatEfficiency2 * 0.01)
                Else
                    dblFuelPriceGas = IIF(IsMH_Individual(objData.PrimaryHeatingType), objCalc.dblFuelPriceDHW_C3, objCalc.dblFuelPriceHWO_C3)
                    dblGasFuelFactor2 = objData.DHWonlyFraction2 * dblFuelPriceGas * objCalc._MainsDistributionLossFactorHWO
                    dblMHSummerCommunityCost2 = objData.DHWonlyFraction2 * objCalc.dblField369Factor_DHW * _
                        objCalc._MainsDistributionLossFactorHWO / (objData.DHWonlyHeatEfficiency2 * 0.01)
                End If
            Else
                ' With no second source both of its parts are zero, so the totals below come from
                ' the first source alone.
                dblGasFuelFactor2 = 0
                dblMHSummerCommunityCost2 = 0
            End If

            ' The per-kWh values for this branch come only from the two source sums;
            ' fMC_OnPeakEfficiency stays False, so the band adjustments further down do not apply.
            dblMHSummerCost1 = dblGasFuelFactor + dblGasFuelFactor2
            dblMHSummerCO21 = dblMHSummerCommunityCost1 + dblMHSummerCommunityCost2
            dbl_SBAP_MHSCSum = dblMHSummerCost1
            dbl_SBAP_MHCO2Sum = dblMHSummerCO21

        ElseIf IsMH_Community(objData.PrimaryHeatingType) Then

            ' Under community main heating, an electric immersion or instantaneous heater is
            ' priced as electricity instead of using the community sums.
            If IsWH_ElectricImmersion(objData.HotWaterHeatingType) Or IsWH_Instantaneous(objData.HotWaterHeatingType) Then
                fMC_OnPeakEfficiency = True

                ' With an off-peak tariff the price is the dblField343 and dblField344 blend of
                ' on-peak and off-peak prices; otherwise the plain DHW price is used.
                If objCalc._fOffPeak Then
                    dblFuelPriceGas = objCalc.dblField343 * objCalc.dblFuelPriceOnPeak + objCalc.dblField344 * objCalc.dblFuelPriceOffPeak
                Else
                    dblFuelPriceGas = objCalc.dblFuelPriceDHW
                End If

                ' Efficiency dblField311 is a percentage; the CO2 uses the electricity emission
                ' factor.
                dbl_SBAP_MHSCSum = dblFuelPriceGas / (objCalc.dblField311 * 0.01)
                dbl_SBAP_MHCO2Sum = objCalc.dblEmissionsElectricity / (objCalc.dblField311 * 0.01)
            Else
                fMC_OnPeakEfficiency = True
                ' Water heated by the community scheme takes the cost and CO2 per kWh worked out
                ' for main heating, so that section must run first.
                dbl_SBAP_MHSCSum = dblMHCommunityCostSum '<< this calculated in the main heating section earlier
                dbl_SBAP_MHCO2Sum = dblMHCommunityCO2Sum
            End If

        Else
            '       REEBWH.35 (Boiler seasonal efficiency)
            '---------------------

            If IsBoilerEfficiencySourceDatabase_Cogen(objData.BoilerSelect) And IsWH_FromMainHeating(objData.HotWaterHeatingType) Or IsWH_FromCogen(objData.HotWaterHeatingType) Then 'CHP
                ' This branch runs when the water comes from CHP, because And binds tighter than
                ' Or in the condition: a CHP boiler selection with water from main heating, or any
                ' cogeneration water source.
                If objData.SummerImmersionPresent Then
                    ' With a summer immersion the aField217 sum is divided by 8; otherwise by
                    ' dblHeaderFontSize.
                    dblHWShowers_void = aSum(objCalc.aField217) / 8
                Else
                    dblHWShowers_void = aSum(objCalc.aField217) / dblHeaderFontSize
                End If
                dbl_SBAP_MHSCSum = objCalc.dblFuelPriceMH / (dblHWShowers_void * 0.01)
                ' As for CHP space heating, Abs makes the electricity credit always lower the
                ' per-kWh cost and CO2.
                dbl_SBAP_MHSCSum = dbl_SBAP_MHSCSum - Abs(objCalc._dblEwater) * objCalc.dblProducedPriceMC

                dbl_SBAP_MHCO2Sum = objCalc.dblField261Factor / (dblHWShowers_void * 0.01)
                dbl_SBAP_MHCO2Sum = dbl_SBAP_MHCO2Sum - Abs(objCalc._dblEwater) * objCalc.dblSavedEmissionsMC

            Else

                '       REEBBFS!D9 (Energy costs of electricity)
                If IsWH_FromElectricCPSU(objData.HotWaterHeatingType) Then
                    ' An electric CPSU blends on-peak and off-peak prices in the same way as the
                    ' main heating CPSU branch.
                    dblMHCost1 = aSum(objCalc.aOnPeakFraction) / dblHeaderFontSize
                    dblMHCO21 = 1 - dblMHCost1
                    dblFuelPriceGas = dblMHCost1 * objCalc.dblFuelPriceOnPeak + dblMHCO21 * objCalc.dblFuelPriceOffPeak
                Else
                    ' Other off-peak water heating blends prices with dblField243 and dblField244;
                    ' without off-peak the plain DHW price is used.
                    If objCalc._fOffPeak Then
                        dblFuelPriceGas = objCalc.dblField243 * objCalc.dblFuelPriceOnPeak + objCalc.dblField244 * objCalc.dblFuelPriceOffPeak
                    Else
                        dblFuelPriceGas = objCalc.dblFuelPriceDHW
                    End If
                End If

                ' Setting this flag means the cylinder thermostat, recovery and storage loss
                ' adjustments apply to the bands of this branch.
                fMC_OnPeakEfficiency = True
                'FUEL TYPE - NOT COGEN
                If objData.SummerImmersionPresent Then
                    dblHWShowers_void = aSum(objCalc.aField217) / 8
                    ' With _fReductionNoInterlock set, 5 is added to the averaged efficiency
                    ' before dividing: a sum of 640 over 8 gives 80, then 85, so a price of 4
                    ' gives 4 / 0.85 ≈ 4.71.
                    If objCalc._fReductionNoInterlock Then dblHWShowers_void = dblHWShowers_void + 5
                    dbl_SBAP_MHSCSum = dblFuelPriceGas / (dblHWShowers_void * 0.01)
                    dbl_SBAP_MHCO2Sum = objCalc.dblField264Factor / (dblHWShowers_void * 0.01)
                Else
                    ' Identical to the summer immersion branch except that the aField217 sum is
                    ' divided by dblHeaderFontSize instead of 8.
                    dblHWBaths_void = aSum(objCalc.aField217) / dblHeaderFontSize
                    If objCalc._fReductionNoInterlock Then dblHWBaths_void = dblHWBaths_void + 5
                    dbl_SBAP_MHSCSum = dblFuelPriceGas / (dblHWBaths_void * 0.01)
                    dbl_SBAP_MHCO2Sum = objCalc.dblField264Factor / (dblHWBaths_void * 0.01)
                End If
            End If

        End If

        ' Cost per kWh becomes a band: up to 3.4 is 5, 3.4–4.7 is 4, 4.7–6.6 is 3, 6.6–9.5 is 2,
        ' above is 1; the 4.71 example above becomes 3.
        If dbl_SBAP_MHSCSum <= 3.4 Then
            dbl_SBAP_MHSCSum = 5
        ElseIf dbl_SBAP_MHSCSum > 3.4 And dbl_SBAP_MHSCSum <= 4.7 Then
            dbl_SBAP_MHSCSum = 4
        ElseIf dbl_SBAP_MHSCSum > 4.7 And dbl_SBAP_MHSCSum <= 6.6 Then
            dbl_SBAP_MHSCSum = 3
        ElseIf dbl_SBAP_MHSCSum > 6.6 And dbl_SBAP_MHSCSum <= 9.5 Then
            dbl_SBAP_MHSCSum = 2
        Else
            dbl_SBAP_MHSCSum = 1
        End If

        ' CO2 per kWh is banded in place the same way, with limits 0.2, TARGET_WALL_UVALUE, 0.4
        ' and 0.5.
        If dbl_SBAP_MHCO2Sum <= 0.2 Then
            dbl_SBAP_MHCO2Sum = 5
        ElseIf dbl_SBAP_MHCO2Sum > 0.2 And dbl_SBAP_MHCO2Sum <= TARGET_WALL_UVALUE Then
            dbl_SBAP_MHCO2Sum = 4
        ElseIf dbl_SBAP_MHCO2Sum > TARGET_WALL_UVALUE And dbl_SBAP_MHCO2Sum <= 0.4 Then
            dbl_SBAP_MHCO2Sum = 3
        ElseIf dbl_SBAP_MHCO2Sum > 0.4 And dbl_SBAP_MHCO2Sum <= 0.5 Then
            dbl_SBAP_MHCO2Sum = 2
        Else
            dbl_SBAP_MHCO2Sum = 1
        End If

        'Adjust the bands for cylinder thermostat, solar and heat recovery, and storage loss
        '---------------------------------------------------------------------
        If fMC_OnPeakEfficiency Then
            ' A missing but possible cylinder thermostat drops each band by one, never below 1;
            ' band 3 becomes 2.
            If objCalc._fCylinderStatPossible And Not objData.CylinderStatPresent Then
                If dbl_SBAP_MHSCSum > 1 Then dbl_SBAP_MHSCSum = dbl_SBAP_MHSCSum - 1
                If dbl_SBAP_MHCO2Sum > 1 Then dbl_SBAP_MHCO2Sum = dbl_SBAP_MHCO2Sum - 1
            End If
            ' Solar heating, or flue gas or waste water heat recovery on either system, raises
            ' each band by one, never above 5.
            If objData.SolarHeatingPresent Or objData.FGHRSPresent1 Or objData.FGHRSPresent2 Or objData.WWHRSPresent1 Or objData.WWHRSPresent2 Then
                If dbl_SBAP_MHSCSum < 5 Then dbl_SBAP_MHSCSum = dbl_SBAP_MHSCSum + 1
                If dbl_SBAP_MHCO2Sum < 5 Then dbl_SBAP_MHCO2Sum = dbl_SBAP_MHCO2Sum + 1
            End If

            ' Unknown storage loss together with no cylinder insulation drops each band by one
            ' again; band 3 without a thermostat, with solar and uninsulated ends as 3 − 1 + 1 − 1
            ' = 2.
            If Not objData.HotWaterStorageLossKnown And objData.HotWaterInsulationThickness = "None" Then
                If dbl_SBAP_MHSCSum > 1 Then dbl_SBAP_MHSCSum = dbl_SBAP_MHSCSum - 1
                If dbl_SBAP_MHCO2Sum > 1 Then dbl_SBAP_MHCO2Sum = dbl_SBAP_MHCO2Sum - 1
            End If
        End If

        objBanding.HWElement = strWalls
        objBanding.HWDescription = strDescription

        ' After banding, the variables hold whole numbers from 1 to 5, so CInt only converts the
        ' type.
        objBanding.HWCostRating = CInt(dbl_SBAP_MHSCSum)
        objBanding.HWCO2Rating = CInt(dbl_SBAP_MHCO2Sum)

        '....................................
        ' REEB14

        '----------------------
        ' LIGHTING

        If objData.WelshEPC Then
            strWalls = "Goleuo"
        Else
            strWalls = "Lighting"
        End If
        ' The lighting rating depends only on PercentLowEnergyLights; the description has three
        ' wordings.
        objBanding.LightingElement = strWalls


        '   REEB14-F3 (LOW ENERGY LIGHTING) 
        dblTempPercentage = objData.PercentLowEnergyLights

        ' 0 reads "no low energy lighting", values above 0 and up to 99 quote the percentage, and
        ' anything else uses the "all fixed outlets" wording.
        If dblTempPercentage = 0 Then
            objBanding.LightingDescription = IIf(objData.WelshEPC, "Dim goleuadau ynni-isel", "No low energy lighting")
        ElseIf dblTempPercentage > 0 And dblTempPercentage <= 99 Then
            If objData.WelshEPC Then
                objBanding.LightingDescription = "Goleuadau ynni-isel mewn " & objData.PercentLowEnergyLights & "% o'r mannau gosod"
            Else
                objBanding.LightingDescription = "Low energy lighting in " & objData.PercentLowEnergyLights & "% of fixed outlets"
            End If
        Else
            objBanding.LightingDescription = IIf(objData.WelshEPC, "Goleuadau ynni-isel ym mhob un o'r mannau gosod", "Low energy lighting in all fixed outlets")
        End If

        ' Above 69 per cent rates 5, 45–69 rates 4, 25 to under 45 rates 3, 10 to under 25 rates
        ' 2, and less rates 1; 50 per cent, for example, rates 4.
        If dblTempPercentage > 69 Then
            objBanding.LightingCostRating = 5
        ElseIf dblTempPercentage >= 45 And dblTempPercentage <= 69 Then
            objBanding.LightingCostRating = 4
        ElseIf dblTempPercentage >= 25 And dblTempPercentage < 45 Then
            objBanding.LightingCostRating = 3
        ElseIf dblTempPercentage >= 10 And dblTempPercentage < 25 Then
            objBanding.LightingCostRating = 2
        Else
            objBanding.LightingCostRating = 1
        End If

        ' Lighting CO2 rating copies the cost rating.
        objBanding.LightingCO2Rating = objBanding.LightingCostRating


        '---------------------------
        ' AIR TIGHTNESS

        If objData.WelshEPC Then
            strWalls = "Aerglosrwydd"
        Else
            strWalls = "Air tightness"
        End If
        ' Air tightness is rated only from a test value; the untested types get a description but
        ' a rating of 0.
        objBanding.ATElement = strWalls


        '   CALCULATING THE ELEMENT DESCRIPTION
        If objData.PressureTestType = PRESSURE_TEST_ASSUMED Or objData.PressureTestType = PRESSURE_TEST_SMALL Or objData.PressureTestType = PRESSURE_TEST_NONE Then

            'no pressure test
            objBanding.ATDescription = IIf(objData.WelshEPC, "(heb ei brofi)", "(not tested)")
            ' Assumed, small and no pressure test types all count as untested and skip the
            ' permeability text.
            objBanding.ATCostRating = 0
        Else

            ' Predicted and completed tests read "as tested", the average type reads "assessed
            ' average", and any other tested type reads "assumed".
            If objData.PressureTestType = PRESSURE_TEST_PREDICTED Or objData.PressureTestType = PRESSURE_TEST_COMPLETED Then
                strPressureTestType = IIf(objData.WelshEPC, " (wedi'i brofi)", " (as tested)")
            ElseIf objData.PressureTestType = PRESSURE_TEST_AVERAGE Then
                strPressureTestType = IIf(objData.WelshEPC, " (cyfartaledd wedi'i asesu)", " (assessed average)")
            Else
                strPressureTestType = IIf(objData.WelshEPC, " (rhagdybiaeth)", " (assumed)")
            End If

            ' For the average type the permeability comes from dblField17 of objCalc instead of
            ' the entered test value.
            If objData.PressureTestType = PRESSURE_TEST_AVERAGE Then
                dblPressureTest = objCalc.dblField17
            Else
                dblPressureTest = objData.PressureTestValue
            End If

            'Correct rounding issue using VB spreadsheet function
            If dblPressureTest < 1 Then
                ' RoundUp is to two places below 1 and to one place otherwise, and the band below
                ' is taken from this rounded value, so rounding can move a value across a limit
                ' such as 3 or 7.
                dblPressureTest = RoundUp(dblPressureTest, 2)
            Else
                dblPressureTest = RoundUp(dblPressureTest, 1)
            End If

            ' Str writes whole numbers without a decimal point, so ".0" is added to show one
            ' place, giving "5.0" instead of "5".
            strMHType = Str(dblPressureTest)
            If Not Contains(strMHType, ".") Then strMHType = strMHType & ".0"

            objBanding.ATDescription = IIf(objData.WelshEPC, "Athreiddedd aer ", "Air permeability ") & strMHType & " m³/h.m²" & strPressureTestType

            ' Limits are 3, 7, 13 and 20, each upper limit excluded: 6.95 rounded to 7.0 rates 3,
            ' not 4.
            If dblPressureTest < 3 Then
                objBanding.ATCostRating = 5
            ElseIf dblPressureTest >= 3 And dblPressureTest < 7 Then
                objBanding.ATCostRating = 4
            ElseIf dblPressureTest >= 7 And dblPressureTest < 13 Then
                objBanding.ATCostRating = 3
            ElseIf dblPressureTest >= 13 And dblPressureTest < 20 Then
                objBanding.ATCostRating = 2
            Else
                objBanding.ATCostRating = 1
            End If
        End If 'True for pressure test done or partmet calc

        ' Untested dwellings get a CO2 rating of 0 here as well, copied from the cost rating.
        objBanding.ATCO2Rating = objBanding.ATCostRating

        Finally
            ' Runs whether the banding finishes or throws, closing the connection opened before
            ' the Try.
            sqlCloseConnection()
        End Try

    End Sub

End Class
