' Prepares dwelling input for four SAP 2009 runs (FEE, RHI, DER and TER) and maps a SAP rating to
' its letter band. Each Calculate method writes its tag to the class field strCalculationType and
' overrides fields of the caller's pData in place. It then passes pData and pCalc to
' CalculateSAP2009 with the matching sapCalculationType and returns that Boolean. CalculateTER2009
' goes further: it replaces the dwelling's envelopes, openings, ventilation and heating with fixed
' reference values, looks up fuel factors from the fuel price table, and after the run derives the
' target emission rate from pCalc's result fields. Because pData is changed and never restored, a
' caller that needs the original inputs must keep its own copy. Option Compare Text makes the
' string tests here, such as those on Shading and Region, case-insensitive.
Option Compare Text

Imports RdSAP2009_991.SAP2009Calculations

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    Public Const MAXIMUM_SAP As Integer = 100
    ''' <summary>
    ''' Written to TMPKnown in CalculateTER2009 to select the indicative thermal mass parameter for
    ''' the reference dwelling.
    ''' </summary>
    Public Const SELECT_TMP As String = "Indicative Value"

    ' 	Description:	Get the SAP Rating band given the SAP Value
    '	Parameters:		intSAPRating:   SAP Rating (value)
    '	Returns:		Band	

    Public Function GetSAPBand(intSAPRating As Integer) As String
        ' Ratings below 1 match no branch, so the function returns Nothing.
        If intSAPRating >= 1 And intSAPRating <= 20 Then
            ' The bands are contiguous integer ranges, so each rating from 1 upward meets exactly
            ' one test; for example 55 fails the G, F and E ranges and meets the D range of 55 to
            ' 68.
            GetSAPBand = "G"
        ElseIf intSAPRating >= 21 And intSAPRating <= 38 Then
            GetSAPBand = "F"
        ElseIf intSAPRating >= 39 And intSAPRating <= 54 Then
            GetSAPBand = "E"
        ElseIf intSAPRating >= 55 And intSAPRating <= 68 Then
            GetSAPBand = "D"
        ElseIf intSAPRating >= 69 And intSAPRating <= 80 Then
            GetSAPBand = "C"
        ElseIf intSAPRating >= 81 And intSAPRating <= 91 Then
            GetSAPBand = "B"
        ElseIf intSAPRating >= 92 Then
            ' No upper limit is tested, so a rating above 100 also returns A.
            GetSAPBand = "A"
        End If

    End Function

    ''' <summary>
    ''' Runs the FEE calculation after forcing fixed settings onto the caller's data: natural
    ''' ventilation with fans sized by floor area, air conditioning, instantaneous electric hot
    ''' water and all-low-energy lighting.
    ''' </summary>
    Public Function CalculateFEE2009(ByRef pData As SAP2009Calculations.SAP2009Data, ByRef pCalc As SAP2009Calculations.SAP2009XMLresults) _
                  As Boolean
        Dim bolOK As Boolean
        Dim dblTFA As Double

        ' Each Calculate method in this class writes its own tag to this shared field before
        ' calling CalculateSAP2009.
        strCalculationType = "FEE"

        pData.VentilationType = "Natural"

        ' The floor area is read from pCalc.dblField4 as it stands on entry, so pCalc must already
        ' hold it from an earlier calculation. For 85 m² the first test fails and the second
        ' passes, giving 3 fans; 70 m² or less gives 2, and over 100 m² gives 4.
        dblTFA = pCalc.dblField4
        If (dblTFA <= 70) Then
            pData.NoOfFans = 2
        ElseIf (dblTFA <= 100) Then
            pData.NoOfFans = 3
        Else
            pData.NoOfFans = 4
        End If
        pData.NoOfVents = 0

        ' Air conditioning is assumed over the whole floor, so the cooled area equals the floor
        ' area read above.
        pData.FixedAirConditioningPresent = True
        pData.ACCooledArea = dblTFA

        pData.HotWaterHeatingType = "Electric instantaneous at point of use"

        pData.PercentLowEnergyLights = 100
        'SAP 2009 calcualtion fails if shading set to V Low
        If pData.Shading = "Very little" Then pData.Shading = "Average/unknown"

        ' The result of CalculateSAP2009 is returned unchanged, and the overrides above stay in
        ' the caller's pData afterwards.
        bolOK = CalculateSAP2009(pData, pCalc, sapCalculationType.sapCalculationType_FEE, True)

        Return bolOK


    End Function
    ''' <summary>
    ''' Runs the RHI calculation with solar water heating switched off in pData; the rest of the
    ''' caller's data is used as given.
    ''' </summary>
    Public Function CalculateRHI2009(ByRef pData As SAP2009Calculations.SAP2009Data, ByRef pCalc As SAP2009Calculations.SAP2009XMLresults) _
              As Boolean

        Dim bolOK As Boolean

        strCalculationType = "RHI"
        pData.SolarHeatingPresent = False

        bolOK = CalculateSAP2009(pData, pCalc, sapCalculationType.sapCalculationType_RHI, True)

        Return bolOK

    End Function
    ''' <summary>
    ''' Runs the DER calculation on the actual dwelling, changing only the pressure test and shading
    ''' fields below.
    ''' </summary>
    Public Function CalculateDER2009(ByRef pData As SAP2009Data, ByRef pCalculations As SAP2009Calculations.SAP2009XMLresults) As Boolean

        Dim bolOK As Boolean

        strCalculationType = "DER"

        'assume new dwelling is pressure tested if old one was not 
        If pData.PressureTestType = PRESSURE_TEST_NONE Then
            ' Only a dwelling with no pressure test is changed; any other test type and its value
            ' are kept.
            pData.PressureTestType = PRESSURE_TEST_ASSUMED
            pData.PressureTestValue = ASSUMED_PRESSURE_TEST_LEAKAGE_RATE
        End If
        'SAP 2009 calcualtion fails if shading set to V Low
        If pData.Shading = "Very little" Then pData.Shading = "Average/unknown"

        bolOK = CalculateSAP2009(pData, pCalculations, sapCalculationType.sapCalculationType_DER, True)

        Return bolOK

    End Function

    ''' <summary>
    ''' Builds a reference dwelling from the actual one and computes its target emission rate. It
    ''' keeps the actual floors, basement walls, party walls and internal elements, merges walls and
    ''' roofs into one element each, and replaces openings with a reference door and window sized
    ''' from floor area. It then sets fixed ventilation, heating and hot water. The actual heating
    ''' fuel is captured first and is used only to look up the fuel factors that weight the result.
    ''' </summary>
    Public Function CalculateTER2009(ByRef pData As SAP2009Data, ByRef pCalc As SAP2009Calculations.SAP2009XMLresults) As Boolean

        Dim bolOK As Boolean
        Dim objReader As System.Data.SqlClient.SqlDataReader = Nothing
        Dim strTable As String
        Dim strCriteria As String
        Dim aryEnvelopesTER() As SAP2009Calculations.SAP2009Data_Envelopes
        Dim aryOpeningsTER() As SAP2009Calculations.SAP2009Data_Openings
        Dim intIndex As Integer
        Dim dblOpeningFlatRoofArea As Double
        Dim dblEmissionRate As Double
        Dim dblFuelCost As Double
        Dim dblTFA As Double
        Dim dblTotalExposedArea As Double
        Dim dblRoofArea As Double
        Dim dblWallArea As Double
        Dim dblWindowDoorArea As Double
        Dim dblDoorArea As Double
        Dim strMainHeatingType As String
        Dim strMainHeatingFuel As String
        Dim strMainHeatingFuel2 As String
        Dim strSecondaryFuelCode As String
        Dim strSecondaryFuel As String
        Dim strSecondaryHeatingType As String
        Dim strHotWaterHeatingType As String
        Dim dblEmissionsHeating As Double
        Dim dblEmissionsLighting As Double
        Dim dblEFA_fuel As Double
        Dim dblEFA_Standard As Double
        Dim fOpen As Boolean

        dblWallArea = 0
        dblWindowDoorArea = 0
        dblOpeningFlatRoofArea = 0
        dblDoorArea = 0
        dblTotalExposedArea = 0
        dblTFA = 0
        dblRoofArea = 0
        ' The openings array always has two slots, door then window; the envelope array starts
        ' with one slot and is regrown below as entries are added.
        ReDim aryEnvelopesTER(0)
        ReDim aryOpeningsTER(1)


        strCalculationType = "TER"

        With pData

            ' This value is read before the run, so it is the exposed area from whatever
            ' calculation last filled pCalc; it sizes the thermal bridging loss further down.
            dblTotalExposedArea = pCalc.dblField31

            ' The original heating fields are captured here, before the reference settings below
            ' overwrite them.
            strMainHeatingType = pData.PrimaryHeatingType
            strMainHeatingFuel = pData.PrimaryHeatingFuel
            strMainHeatingFuel2 = pData.PrimaryHeatingFuel2
            strSecondaryHeatingType = pData.SecondaryHeatingType
            strHotWaterHeatingType = pData.HotWaterHeatingType
            strSecondaryFuel = pData.WaterHeatingFuel

            ' The fuel of the actual dwelling's heating, before the reference settings below
            ' replace it.
            If IsMH_Individual(strMainHeatingType) Then
                ' The captured original heating values decide the fuel. Gas is chosen when EqualsPA
                ' matches it among them.
                If EqualsPA("Gas", strMainHeatingFuel, strMainHeatingFuel2, strSecondaryHeatingType, strSecondaryFuel) Then
                    strSecondaryFuelCode = "Gas"

                ElseIf (1 - .BoilerFraction2 >= 0.5) Then
                    ' With gas ruled out, the fuel of the larger boiler share is used. A
                    ' BoilerFraction2 of 0.3 leaves 0.7 for the first system, so its fuel is
                    ' taken; at exactly 0.5 the first system still wins.
                    strSecondaryFuelCode = strMainHeatingFuel
                Else

                    ' For example, a BoilerFraction2 of 0.6 leaves 0.4, which is below 0.5, so the
                    ' second system's fuel is taken.
                    strSecondaryFuelCode = strMainHeatingFuel2
                End If


                ' The chosen name is mapped through GetCO2Fuel_MH_Individual, and the mapped value
                ' becomes the key for the fuel price lookup below.
                strSecondaryFuelCode = GetCO2Fuel_MH_Individual(strSecondaryFuelCode)

            Else
                ' For community heating, gas is selected if EqualsPA matches Gas among the
                ' community fuels.
                If EqualsPA("Gas", .CommunityHeatingFuel1, .CommunityHeatingFuel2, .CommunityHeatingFuel3, .CommunityHeatingFuel3, .CommunityHeatingFuel4, .CommunityHeatingFuel5) Then
                    strSecondaryFuelCode = "Gas"

                Else
                    ' Here dblFuelCost holds the largest of the five heat fractions, not a cost.
                    ' Select Case takes the first source whose fraction equals it, so a tie goes
                    ' to the lower-numbered source, and source 5 is used when none of the first
                    ' four matches.
                    dblFuelCost = Maximum(.CommunityHeatingFraction1, .CommunityHeatingFraction2, .CommunityHeatingFraction3, .CommunityHeatingFraction4, .CommunityHeatingFraction5)
                    Select Case dblFuelCost
                        Case .CommunityHeatingFraction1
                            strSecondaryFuelCode = .CommunityHeatingFuel1
                        Case .CommunityHeatingFraction2
                            strSecondaryFuelCode = .CommunityHeatingFuel2
                        Case .CommunityHeatingFraction3
                            strSecondaryFuelCode = .CommunityHeatingFuel3
                        Case .CommunityHeatingFraction4
                            strSecondaryFuelCode = .CommunityHeatingFuel4
                        Case Else
                            strSecondaryFuelCode = .CommunityHeatingFuel5
                    End Select

                End If

                ' The community fuel is mapped together with the electricity tariff before it is
                ' used as the lookup key.
                strSecondaryFuelCode = GetFuel_MH_Community(pData.ElectricityTariff, strSecondaryFuelCode)

            End If


            ' At this point dblTFA is the sum of envelope areas for which
            ' IsEnvelopeTypeFloorNotExposed is true. It sizes the glazing and the fan count, and
            ' after the run it is replaced by pCalc.dblField4.
            For Each oEnv As SAP2009Data_Envelopes In pData.Envelopes
                If IsEnvelopeTypeFloorNotExposed(oEnv.EnvelopeTypeCode) Then
                    dblTFA += oEnv.Area
                End If


            Next

            ' Glazing is a quarter of that area, door included: 80 m² gives 20 m², and after the
            ' fixed 1.85 m² door 18.15 m² remains for the window.
            dblWindowDoorArea = dblTFA * 0.25

            dblDoorArea = 1.85

            For Each oOpen As SAP2009Data_Openings In pData.Openings

                If IsOpeningTypeRooflight(oOpen.OpeningTypeCode) Then
                    dblOpeningFlatRoofArea += oOpen.Area
                End If

            Next

            'assume window door always same
            intIndex = 0
            ' Both openings use EnvelopeCode 1, the same code given to the combined wall entry
            ' added further down.
            aryOpeningsTER(intIndex).EnvelopeCode = 1
            aryOpeningsTER(intIndex).OpeningTypeCode = sapOpeningType.sapOpeningType_DoorFullyGlazed
            aryOpeningsTER(intIndex).Name = "Doors Type 1"
            aryOpeningsTER(intIndex).OrientationCode = 12
            aryOpeningsTER(intIndex).ConstructionCode = REFERENCE_WINDOW_CODE
            aryOpeningsTER(intIndex).SourceCode = lngWindowSourceList
            aryOpeningsTER(intIndex).UValue = 2
            aryOpeningsTER(intIndex).GValue = 0
            aryOpeningsTER(intIndex).FrameFactor = 0
            aryOpeningsTER(intIndex).Area = dblDoorArea
            aryOpeningsTER(intIndex).OverhangWidthCode = 1
            aryOpeningsTER(intIndex).OverhangRatio = "None"

            intIndex = 1
            aryOpeningsTER(intIndex).EnvelopeCode = 1
            aryOpeningsTER(intIndex).OpeningTypeCode = sapOpeningType.sapOpeningType_Window
            aryOpeningsTER(intIndex).Name = "Windows Type 1"
            aryOpeningsTER(intIndex).OrientationCode = REFERENCE_ORIENTATION_CODE
            aryOpeningsTER(intIndex).ConstructionCode = REFERENCE_WINDOW_CODE
            aryOpeningsTER(intIndex).SourceCode = lngWindowSourceList
            aryOpeningsTER(intIndex).UValue = REFERENCE_WINDOW_UVALUE
            aryOpeningsTER(intIndex).GValue = REFERENCE_WINDOW_GVALUE
            aryOpeningsTER(intIndex).FrameFactor = REFERENCE_WINDOW_FF
            ' The window takes whatever part of the 25% glazing allowance the door does not use.
            aryOpeningsTER(intIndex).Area = dblWindowDoorArea - dblDoorArea
            aryOpeningsTER(intIndex).OverhangWidthCode = 1
            aryOpeningsTER(intIndex).OverhangRatio = "None"

            ' Starting at -1 puts the first element found into slot 0, the slot made by the
            ' initial ReDim. Each later element grows the array by one with ReDim Preserve, which
            ' keeps the earlier entries.
            intIndex = -1

            ' Each loop adds one element type, so the reference array lists basement floors,
            ' ground floors and exposed floors in that order. Every floor keeps its name, KValue,
            ' area and height but gets a U-value of 0.25.
            For Each oEnv As SAP2009Data_Envelopes In pData.Envelopes
                If oEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_BasementFloor Then
                    intIndex += 1
                    ReDim Preserve aryEnvelopesTER(intIndex)
                    aryEnvelopesTER(intIndex).EnvelopeTypeCode = oEnv.EnvelopeTypeCode
                    aryEnvelopesTER(intIndex).Name = oEnv.Name
                    aryEnvelopesTER(intIndex).UValue = 0.25
                    aryEnvelopesTER(intIndex).KValue = oEnv.KValue
                    aryEnvelopesTER(intIndex).Area = oEnv.Area
                    aryEnvelopesTER(intIndex).Height = oEnv.Height
                End If
            Next

            For Each oEnv As SAP2009Data_Envelopes In pData.Envelopes
                If oEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_GroundFloor Then
                    intIndex += 1
                    ReDim Preserve aryEnvelopesTER(intIndex)
                    aryEnvelopesTER(intIndex).EnvelopeTypeCode = oEnv.EnvelopeTypeCode
                    aryEnvelopesTER(intIndex).Name = oEnv.Name
                    aryEnvelopesTER(intIndex).UValue = 0.25
                    aryEnvelopesTER(intIndex).KValue = oEnv.KValue
                    aryEnvelopesTER(intIndex).Area = oEnv.Area
                    aryEnvelopesTER(intIndex).Height = oEnv.Height
                End If
            Next

            For Each oEnv As SAP2009Data_Envelopes In pData.Envelopes
                If oEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_ExposedFloor Then
                    intIndex += 1
                    ReDim Preserve aryEnvelopesTER(intIndex)
                    aryEnvelopesTER(intIndex).EnvelopeTypeCode = oEnv.EnvelopeTypeCode
                    aryEnvelopesTER(intIndex).Name = oEnv.Name
                    aryEnvelopesTER(intIndex).UValue = 0.25
                    aryEnvelopesTER(intIndex).KValue = oEnv.KValue
                    aryEnvelopesTER(intIndex).Area = oEnv.Area
                    aryEnvelopesTER(intIndex).Height = oEnv.Height
                End If
            Next

            For Each oEnv As SAP2009Data_Envelopes In pData.Envelopes
                ' Basement walls come after the floors, with a U-value of 0.35 and a height of 0.
                If oEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_BasementWall Then
                    intIndex += 1
                    ReDim Preserve aryEnvelopesTER(intIndex)
                    aryEnvelopesTER(intIndex).EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_BasementWall
                    aryEnvelopesTER(intIndex).Name = oEnv.Name
                    aryEnvelopesTER(intIndex).UValue = 0.35
                    aryEnvelopesTER(intIndex).KValue = oEnv.KValue
                    aryEnvelopesTER(intIndex).Area = oEnv.Area
                    aryEnvelopesTER(intIndex).Height = 0
                End If
            Next

            ' External walls and curtain walling are summed into one area rather than being copied
            ' one by one.
            For Each oEnv As SAP2009Data_Envelopes In pData.Envelopes
                If oEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_ExternalWall Or oEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_CurtainWalling Then
                    dblWallArea += oEnv.Area
                End If
            Next

            ' The combined wall is always added, even when the sum is 0. If no floor or basement
            ' wall was found, intIndex goes from -1 to 0 and the wall fills the first slot.
            intIndex += 1
            ReDim Preserve aryEnvelopesTER(intIndex)
            aryEnvelopesTER(intIndex).EnvelopeCode = 1
            aryEnvelopesTER(intIndex).EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_ExternalWall
            aryEnvelopesTER(intIndex).Name = "Walls Type 1"
            aryEnvelopesTER(intIndex).UValue = 0.35
            aryEnvelopesTER(intIndex).KValue = 70
            aryEnvelopesTER(intIndex).Area = dblWallArea
            aryEnvelopesTER(intIndex).Height = 0

            ' Every element that IsEnvelopeTypeRoof accepts is merged into one pitched roof with
            ' the reference U-value and a KValue of 9; when the total is 0, no roof element is
            ' added.
            For Each oEnv As SAP2009Data_Envelopes In pData.Envelopes
                If IsEnvelopeTypeRoof(oEnv.EnvelopeTypeCode) Then
                    dblRoofArea += oEnv.Area
                End If
            Next

            If dblRoofArea > 0 Then
                intIndex += 1
                ReDim Preserve aryEnvelopesTER(intIndex)
                aryEnvelopesTER(intIndex).EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_PitchedRoof
                aryEnvelopesTER(intIndex).Name = "Roofs Type 1"
                aryEnvelopesTER(intIndex).UValue = REFERENCE_ROOF_UVALUE
                aryEnvelopesTER(intIndex).KValue = 9
                aryEnvelopesTER(intIndex).Area = dblRoofArea
                aryEnvelopesTER(intIndex).Height = 0
            End If

            For Each oEnv As SAP2009Data_Envelopes In pData.Envelopes
                ' Party walls are copied with a U-value of 0.
                If oEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_PartyWall Then
                    intIndex += 1
                    ReDim Preserve aryEnvelopesTER(intIndex)
                    aryEnvelopesTER(intIndex).EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_PartyWall
                    aryEnvelopesTER(intIndex).Name = oEnv.Name
                    aryEnvelopesTER(intIndex).UValue = 0
                    aryEnvelopesTER(intIndex).KValue = oEnv.KValue
                    aryEnvelopesTER(intIndex).Area = oEnv.Area
                    aryEnvelopesTER(intIndex).Height = 0
                End If
            Next

            For Each oEnv As SAP2009Data_Envelopes In pData.Envelopes
                ' Internal walls, floors and ceilings, party floors and ceilings, and other
                ' elements are copied with their own U-values unchanged.
                If oEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_InternalWall Or _
                   oEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_InternalFloor Or _
                   oEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_InternalCeiling Or _
                   oEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_PartyFloor Or _
                   oEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_PartyCeiling Or _
                   oEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_OtherElement Then
                    intIndex += 1
                    ReDim Preserve aryEnvelopesTER(intIndex)
                    aryEnvelopesTER(intIndex).EnvelopeTypeCode = oEnv.EnvelopeTypeCode
                    aryEnvelopesTER(intIndex).Name = oEnv.Name
                    aryEnvelopesTER(intIndex).UValue = oEnv.UValue
                    aryEnvelopesTER(intIndex).KValue = oEnv.KValue
                    aryEnvelopesTER(intIndex).Area = oEnv.Area
                    aryEnvelopesTER(intIndex).Height = oEnv.Height
                End If
            Next

            ' The caller's envelopes and openings are replaced here, so every read of the actual
            ' geometry must happen in the loops above.
            pData.Envelopes = Nothing
            pData.Openings = Nothing
            pData.Envelopes = aryEnvelopesTER
            pData.Openings = aryOpeningsTER

            ' Thermal mass is set to the indicative Medium value of 250.
            pData.TMPKnown = SELECT_TMP
            pData.ThermalMass = "Medium"
            pData.TMPValue = 250

            pData.NoOfChimneysMH = 0
            pData.NoOfChimneysSH = 0
            pData.NoOfChimneysOther = 0
            pData.NoOfFluesMH = 0
            pData.NoOfFluesSH = 0
            pData.NoOfFluesOther = 0
            ' This uses the floor sum from the envelopes, not pCalc.dblField4: more than 80 m²
            ' gives 3 fans, otherwise 2. These thresholds differ from those in CalculateFEE2009.
            If dblTFA > 80 Then
                pData.NoOfFans = 3
            Else
                pData.NoOfFans = 2
            End If
            pData.NoOfVents = 0
            pData.NoOfGasFires = 0
            pData.NoOfShelteredSides = 2
            pData.TBknown = False
            pData.TBtype = DistributionLossSource_Calculated
            pData.TBReference = Nothing
            ' Thermal bridging loss is the y-value times the exposed area read at the start; for
            ' example, 0.11 × 200 m² gives 22.
            pData.TBYValue = 0.11
            pData.TBHeatLoss = pData.TBYValue * dblTotalExposedArea

            pData.VentilationType = "Natural"
            ' Air leakage is set to the predicted target value, regardless of any test the actual
            ' dwelling had.
            pData.PressureTestType = PRESSURE_TEST_PREDICTED
            pData.PressureTestValue = TARGET_PRESSURE_TEST_LEAKAGE_RATE
            pData.Shading = "Average/unknown"
            pData.PercentLowEnergyLights = 30

            ' From here the reference heating replaces the actual system with a single condensing
            ' gas boiler, a room-sealed fan-assisted flue, radiators, and a programmer, room
            ' thermostat and TRVs. The second-system, community, water-only and renewable fields
            ' are cleared below.
            pData.PrimaryHeatingType = "Individual heating system"
            pData.NoOfHeatingSystems = "One heating system"
            pData.PrimaryHeatingFuel = "Gas"
            pData.BoilerSelect = "Manufacturers Data - SEDBUK 2009"
            pData.BoilerCode = Nothing
            pData.BoilerMainType = Nothing
            pData.BoilerType = "Gas boilers Pre 1998, fan assisted flue"
            pData.BoilerOptions = "Condensing"
            pData.BurnerControl = "On/off"
            pData.HetasApproved = False
            pData.BoilerDescription = Nothing
            pData.BoilerEfficiency = REFERENCE_BOILER_EFFICIENCY
            pData.BoilerEfficiencySummer = Nothing
            pData.PrimaryHeatingGroup = 1
            pData.HeatingSystemControlType = "Programmer, room thermostat and TRVs"
            pData.PumpType = "Heated space"
            pData.OilPumpType = Nothing
            pData.FlueType = "Room sealed"
            pData.FanAssistedPresent = True
            pData.WarmAirPresent = False
            pData.EmitterType = "Radiators"
            pData.CompensatorType = "None"
            pData.ThermalStoreType = "None"
            pData.BoilerInterlock = True

            ' Main heating 2
            pData.PrimaryHeatingFuel2 = Nothing
            pData.BoilerSelect2 = Nothing
            pData.BoilerCode2 = Nothing
            pData.BoilerMainType2 = Nothing
            pData.BoilerType2 = Nothing
            pData.BoilerOptions2 = Nothing
            pData.BurnerControl2 = Nothing
            pData.HetasApproved2 = False
            pData.BoilerDescription2 = Nothing
            pData.BoilerEfficiency2 = Nothing
            pData.BoilerEfficiencySummer2 = Nothing
            pData.BoilerFraction2 = Nothing
            pData.PrimaryHeatingGroup2 = Nothing
            pData.HeatingSystemControlType2 = Nothing
            pData.PumpType2 = Nothing
            pData.OilPumpType2 = Nothing
            pData.FlueType2 = Nothing
            pData.FanAssistedPresent2 = False
            pData.WarmAirPresent2 = False
            pData.EmitterType2 = Nothing
            pData.CompensatorType2 = Nothing
            pData.ThermalStoreType2 = Nothing
            pData.BoilerInterlock2 = False
            pData.FGHRSPresent1 = False
            pData.FGHRSPVPresent1 = False
            pData.FGHRSPresent2 = False
            pData.FGHRSPVPresent2 = False
            pData.CommunityHeatingSource1 = Nothing
            pData.CommunityHeatingFuel1 = Nothing
            pData.CommunityHeatingEfficiencyKnown1 = False
            pData.CommunityHeatingEfficiency1 = Nothing
            pData.CommunityHeatingFraction1 = Nothing
            pData.CHPElectricalEfficiency1 = Nothing


            pData.CommunityHeatingSource2 = Nothing
            pData.CommunityHeatingFuel2 = Nothing
            pData.CommunityHeatingEfficiencyKnown2 = False
            pData.CommunityHeatingEfficiency2 = Nothing
            pData.CommunityHeatingFraction2 = Nothing


            pData.CommunityHeatingSource3 = Nothing
            pData.CommunityHeatingFuel3 = Nothing
            pData.CommunityHeatingEfficiencyKnown3 = False
            pData.CommunityHeatingEfficiency3 = Nothing
            pData.CommunityHeatingFraction3 = Nothing


            pData.CommunityHeatingSource4 = Nothing
            pData.CommunityHeatingFuel4 = Nothing
            pData.CommunityHeatingEfficiencyKnown4 = False
            pData.CommunityHeatingEfficiency4 = Nothing
            pData.CommunityHeatingFraction4 = Nothing


            pData.CommunityHeatingSource5 = Nothing
            pData.CommunityHeatingFuel5 = Nothing
            pData.CommunityHeatingEfficiencyKnown5 = False
            pData.CommunityHeatingEfficiency5 = Nothing
            pData.CommunityHeatingFraction5 = Nothing

            pData.CommunityHeatingControlType = Nothing
            pData.MainsDistributionLossFactorSource = Nothing
            pData.MainsDistributionType = Nothing
            pData.MainsDistributionLossFactor = Nothing

            ' Secondary heating is set to electric panel, convector or radiant heaters.
            pData.SecondaryHeatingType = "Electricity"
            pData.GasFireSelect = "SAP 2009 Table 4a"
            pData.GasFireManufacturer = Nothing
            pData.GasFireModel = Nothing
            pData.GasFireTestMethod = Nothing
            pData.GasFireEfficiency = 100
            pData.SecondaryHeatingSubType = "Panel, conv or radiant emitters"

            ' Hot water comes from the main boiler through a 150 litre cylinder with 35 mm of
            ' factory insulation, a cylinder thermostat and a timer.
            pData.HotWaterHeatingType = "From main heating system"
            pData.ElectricImmersionOffPeak = False
            pData.HWOnlyBoilerSelect = Nothing
            pData.HWOnlyBoilerCode = Nothing
            pData.CommunityPlateHeatExchanger = False
            pData.StorageCombinationBoiler = Nothing
            pData.KeepHotFacility = Nothing
            pData.CombiTestMethod = Nothing
            pData.ThermalStoreCPSUairingCupboard = False
            pData.WinterOperatingTemperature = 0
            pData.PipeInsulationPresent = False
            pData.PipeMoreThan15 = False
            pData.SummerImmersionPresent = False
            pData.CylinderPresent = True
            pData.CylinderStatPresent = True
            pData.TimerPresent = True
            pData.HeatExchangerArea = 0
            pData.HotWaterVolume = "Other"
            pData.OtherHotWaterVolume = 150
            pData.HotWaterStorageLossKnown = False
            pData.HotWaterStorageLossFactor = 0
            pData.HotWaterInsulationThickness = "Other"
            pData.OtherHotWaterInsulationThickness = 35
            pData.HotWaterInsulationType = "Factory insulated"
            pData.WaterUse125Litres = False

            pData.DHWonlySource = Nothing
            pData.DHWonlyFuel = Nothing
            pData.DHWonlyHeatEfficiencyKnown = False
            pData.DHWonlyHeatEfficiency = Nothing
            pData.DHWonlyFraction = Nothing
            pData.DHWonlyElectricalEfficiency = Nothing
            pData.DHWonlySource2 = Nothing
            pData.DHWonlyFuel2 = Nothing
            pData.DHWonlyHeatEfficiencyKnown2 = False
            pData.DHWonlyHeatEfficiency2 = Nothing
            pData.DHWonlyFraction2 = Nothing

            pData.WWHRSPresent1 = False
            pData.WWHRSPresent2 = False
            pData.SolarHeatingPresent = False
            pData.SolarHeatingHeatPumpPresent = False
            pData.CommunitySolarHeatingPresent = False
            pData.CommunityTotalFloorArea = 0
            pData.CommunitySolarHeatingArea = 0
            pData.CommunitySolarHeatingStorageVolume = 0

            pData.NTPresent = False
            pData.NTPresent2 = False
            pData.NTPresent3 = False
            pData.NTPresent4 = False
            pData.NTPresent5 = False
            pData.NTPresent6 = False
            pData.NTACRPresent = False

            ' One connection serves both fuel lookups; it is closed before the calculation runs if
            ' this call opened it, and the caller's open connection stays open.
            fOpen = sqlIsConnectionOpen()
            If Not fOpen Then sqlOpenConnection()

            'Get fuel factor for actual fuel from DB (in case used in makeup heating)
            strTable = "991 RdSAP2009-Product_FuelPrices"
            ' The key is the fuel chosen before the reference settings overwrote the heating
            ' fields. If no row is found, pCalc.FuelFactor keeps its value on entry and
            ' dblEFA_fuel stays 0, which makes the heating term of the TER zero.
            strCriteria = "FuelType = " & sqlText(strSecondaryFuelCode)
            If sqlOpenDR(objReader, strTable, Nothing, strCriteria, Nothing, 0, 1) Then
                pCalc.FuelFactor = objReader("FuelFactor")
                dblEFA_fuel = objReader("EFA")
                sqlCloseDR(objReader)
            End If

            'Get fuel factor for Standard Elec from DB (For specific electircity supply applied to SAP disstribution loss)
            strSecondaryFuelCode = Fuel_Standard
            strCriteria = "FuelType = " & sqlText(strSecondaryFuelCode)
            If sqlOpenDR(objReader, strTable, Nothing, strCriteria, Nothing, 0, 1) Then
                ' If this row is missing, dblEFA_Standard stays 0 and the lighting term drops out
                ' of the TER.
                dblEFA_Standard = objReader("EFA")
                sqlCloseDR(objReader)
            End If


            If Not fOpen Then sqlCloseConnection()

            ' The TER below is computed whether or not this run reports success; bolOK is only
            ' passed back to the caller.
            bolOK = CalculateSAP2009(pData, pCalc, sapCalculationType.sapCalculationType_TER, True)

            ' From here dblTFA is the floor area the calculation produced, replacing the envelope
            ' sum used above.
            dblTFA = pCalc.dblField4

            ' This tests the reference heating type set above, not the captured original, and the
            ' two branches read different pCalc result fields. A floor area of 0 gives Infinity or
            ' NaN in these Double divisions rather than an error.
            If IsMH_Individual(pData.PrimaryHeatingType) Then
                dblEmissionsHeating = (pCalc.dblField265 + pCalc.dblField267) / dblTFA
                dblEmissionsLighting = (pCalc.dblField268) / dblTFA

            Else
                dblEmissionsHeating = pCalc.dblField373 / dblTFA
                dblEmissionsLighting = pCalc.dblField379 / dblTFA
            End If
            ' Both the heating term and the lighting term are reduced by this factor of 0.4.
            dblEmissionRate = 0.4

            'Apply IF to Effeciency
            'Carbont Compliance Section 4.2 (C19)
            'B20-D20
            If pData.Region = "England and Wales" Then
                ' For example, heating 20 and lighting 2 per m² with FuelFactor 1.1, EFA_fuel 1.0
                ' and EFA_Standard 1.0 give (22 + 2) × 0.6 = 14.4. A region matching none of the
                ' three tests leaves TERValue as it was.
                pData.TERValue = ((dblEmissionsHeating * pCalc.FuelFactor * dblEFA_fuel) + (dblEmissionsLighting * dblEFA_Standard)) * (1 - dblEmissionRate)
            ElseIf pData.Region = "Northern Ireland" Then
                pData.TERValue = 0
            ElseIf pData.Region = "Scotland" Then
                pData.TERValue = 0
            End If


            ' The rating is the value rounded to two decimals, so 14.4368 becomes 14.44. The
            ' rating, the value and the per-area emissions are all copied into pCalc for the
            ' caller.
            pData.TERRating = Math.Round(pData.TERValue, 2)
            pCalc.EmissionsHeating = dblEmissionsHeating
            pCalc.EmissionsLighting = dblEmissionsLighting
            pCalc.TERValue = pData.TERValue
            pCalc.TERRating = pData.TERRating

        End With

        Return bolOK

    End Function


End Class
