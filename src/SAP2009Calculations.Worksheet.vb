Option Compare Text

Imports System.Math

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region " Calculations - SAP 2009 worksheet"

    ''' <summary>
    ''' The SAP 2009 (9.90) worksheet: fills pCalc from pData, section by section, and writes the
    ''' ratings back to pData. intCalculationType selects the variant (SAP, DER, TER, FEE, RHI).
    ''' fStandalone is True for a single run of its own and False for the improvement trial runs;
    ''' only a standalone run shows the error message. Returns False when a section fails.
    ''' </summary>
    Public Function CalculateSAP2009(ByRef pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults,
                                     ByVal intCalculationType As sapCalculationType, ByVal fStandalone As Boolean) As Boolean
        Dim CO2 As New CO2Record
        Dim objData As SAP2009Data = GetWorksheetData(pData)
        Dim objControl As WorksheetControls = Nothing
        Dim fOpen As Boolean

        fOkToContinue = True
        strErrorMessage = Nothing
        strErrorPageName = Nothing
        strErrorFieldName = Nothing
        strErrorValue = Nothing
        lngErrorPageIndex = 0
        InitSAP2009Counter()
        intCalculationCounter += 1

        ' LoadStaticValues opens and closes connection 1 itself: it is opened again for the run and
        ' left as the caller had it.
        fOpen = sqlIsConnectionOpen()
        LoadStaticValues()
        sqlOpenConnection()

        InitSAP2009Results(objData, pCalc)

        ' The fuel price table in use, and the electricity factors that section 5 already needs
        ' for the emissions of appliances.
        strTableNameFuelPrices = "991 RdSAP2009-Product_FuelPrices"
        strFieldNameUnitPrice = If(UseLatestFuelPrices, "UnitPriceLatest", "UnitPrice")
        strFieldNameAdditionalPrice = If(UseLatestFuelPrices, "AdditionalPriceLatest", "AdditionalPrice")
        strFieldNameCO2Emissions = "CO2Emissions"
        SetFuelFactors(Fuel_Standard, pCalc.dblEmissionsElectricity, pCalc.dblPrimaryEnergyElectricity)
        pCalc.dblEmissionsCooling = pCalc.dblEmissionsElectricity
        pCalc.dblPrimaryEnergyCooling = pCalc.dblPrimaryEnergyElectricity

        CalculateSAP_Dimensions(objData, pCalc)
        If pCalc.dblField4 <= 0 Then
            strErrorMessage = "The total floor area is zero"
            strErrorFieldName = "Envelopes"
            strErrorValue = "TFA = 0"
            lngErrorPageIndex = -1
            fOkToContinue = False
        End If

        If fOkToContinue Then
            CalculateSAP_Ventilation(objData, pCalc)
            CalculateSAP_HeatLosses(objData, pCalc)
            CalculateSAP_WaterHeating(objData, pCalc)
            CalculateSAP_InternalGains(pCalc, objData, CO2, GetPumpsFansGains(objData, pCalc), False,
                                       intCalculationType = sapCalculationType.sapCalculationType_FEE, intCalculationType)
            CalculateSAP_SolarGains(pCalc, objData, False, intCalculationType)
        End If

        If fOkToContinue Then
            objControl = GetWorksheetControls(objData, intCalculationType)
            pCalc._dblResponsiveness = objControl.dblResponsiveness
            pCalc._dblResponsiveness2 = objControl.dblResponsiveness2
            CalculateSAP_MeanTemperature(objData, pCalc, objControl, intCalculationType)
            CalculateSAP_SpaceHeating(objData, pCalc, intCalculationType)
            CalculateSAP_SpaceCooling(objData, pCalc, objControl, intCalculationType)
            CalculateSAP_EnergyRequirements(objData, pCalc, CO2, intCalculationType)
        End If

        If fOkToContinue Then
            pCalc.ElementalCompliance = IsElementalCompliant(objData)
            ' A new dwelling's compliance extras: Appendix P overheating, zero carbon and the Code
            ' for Sustainable Homes level against the TER the dwelling holds (0 until the caller has
            ' run the TER and copied it in; CalculateSAP_CSH can score it again later).
            If intCalculationType = sapCalculationType.sapCalculationType_DER Then
                If Not IsProjectTypeExisting(objData.SAPSystem) And objData.ITPresent Then
                    CalculateSAP_Overheating(objData, pCalc)
                    pCalc.ITRating = Array.IndexOf({"Not Significant", "Slight", "Medium", "High"}, pCalc.ITBand) + 1
                End If
                CalculateSAP_ZC(objData, pCalc, pCalc)
                If objData.ZCpresent Then
                    With pCalc
                        .ZC8 = .ZC4 + .ZC5 + .ZC7
                        .ZCpassHLP = .dblField40 <= 0.8
                        .ZCpassDER = .DERValue <= 0
                        .ZCpassCO2 = .ZC8 <= 0
                        .ZCpass = .ZCpassHLP And .ZCpassDER And .ZCpassCO2
                        objData.ZCpass = .ZCpass
                    End With
                End If
                CalculateSAP_CSH(objData, pCalc)
                pData.CSH = objData.CSH
                pData.ZCpass = objData.ZCpass
                pData.ITBand = objData.ITBand
            End If
            SetWorksheetResults(pData, pCalc, intCalculationType)
        End If

        If Not fOpen Then sqlCloseConnection()

        If Not fOkToContinue And fStandalone Then SAPMessage(strErrorMessage)

        Return fOkToContinue
    End Function

    ''' <summary>
    ''' The copy of pData the worksheet runs on, so that nothing but its results reaches the
    ''' caller's data: no envelopes or openings count as none, unset community heat sources as
    ''' "None". Electric storage heaters and off-peak electric underfloor heating always have a
    ''' secondary system: portable electric heaters (Table 4a 693) if none is given.
    ''' </summary>
    Private Function GetWorksheetData(ByVal pData As SAP2009Data) As SAP2009Data
        If IsMH_Individual(pData.PrimaryHeatingType) And (pData.SecondaryHeatingType = Nothing Or pData.SecondaryHeatingType = "None") And
           (Contains(pData.BoilerType, "Storage") Or (Contains(pData.BoilerType, "Electric underfloor") And pData.ElectricityTariff <> Tariff_Standard)) Then
            pData.SecondaryHeatingType = "Electricity"
            pData.HeatingCodeSecondary = 693
            pData.GasFireEfficiency = 0
        End If
        If pData.Envelopes Is Nothing Then pData.Envelopes = New SAP2009Data_Envelopes() {}
        If pData.Openings Is Nothing Then pData.Openings = New SAP2009Data_Openings() {}
        If pData.CommunityHeatingSource2 = Nothing Then pData.CommunityHeatingSource2 = HeatSource_None
        If pData.CommunityHeatingSource3 = Nothing Then pData.CommunityHeatingSource3 = HeatSource_None
        If pData.CommunityHeatingSource4 = Nothing Then pData.CommunityHeatingSource4 = HeatSource_None
        If pData.CommunityHeatingSource5 = Nothing Then pData.CommunityHeatingSource5 = HeatSource_None
        If pData.DHWonlySource2 = Nothing Then pData.DHWonlySource2 = HeatSource_None
        Return pData
    End Function

    ''' <summary>
    ''' The results the worksheet writes back to pData: SAP value, rating and band, costs, CO2,
    ''' DER, environmental impact, primary energy, elemental compliance; the FEE for an FEE run and
    ''' the heat demand for an RHI run.
    ''' </summary>
    Private Sub SetWorksheetResults(ByRef pData As SAP2009Data, ByVal pCalc As SAP2009XMLresults, ByVal intCalculationType As sapCalculationType)
        With pCalc
            pData.SAPValue = .SAPValue
            pData.SAPrating = .SAPrating
            pData.SAPBand = .SAPBand
            pData.EnergyCost = .EnergyCost
            pData.EnergyCostM2 = .EnergyCostM2
            pData.CO2Emissions = .CO2Emissions
            pData.CO2EmissionsM2 = .CO2EmissionsM2
            pData.CO2EmissionsKG = .CO2EmissionsKG
            pData.DERValue = .DERValue
            pData.DERrating = .DERrating
            pData.EIValue = .EIValue
            pData.EIRating = .EIRating
            pData.EIBand = .EIBand
            pData.PrimaryEnergy = .PrimaryEnergy
            pData.PrimaryEnergyM2 = .PrimaryEnergyM2
            pData.ElementalCompliance = .ElementalCompliance
            If intCalculationType = sapCalculationType.sapCalculationType_FEE Then pData.FEErating = .dblField109
            If intCalculationType = sapCalculationType.sapCalculationType_RHI Then
                pData.RHISpaceHeating = .dblField98
                pData.RHIWaterHeating = .dblField64
            End If
        End With
    End Sub

    ''' <summary>
    ''' Elemental compliance of the fabric: for external walls, party walls, floors, roofs and
    ''' openings with curtain walling, the area-weighted U-value within its target and the worst
    ''' element within its maximum.
    ''' </summary>
    Private Function IsElementalCompliant(ByVal pData As SAP2009Data) As Boolean
        Dim adblTarget() As Double = {TARGET_WALL_UVALUE, TARGET_PARTY_WALL_UVALUE, TARGET_FLOOR_UVALUE, TARGET_ROOF_UVALUE, TARGET_WINDOW_UVALUE}
        Dim adblMaximum() As Double = {MAXIMUM_WALL_UVALUE, MAXIMUM_PARTY_WALL_UVALUE, MAXIMUM_FLOOR_UVALUE, MAXIMUM_ROOF_UVALUE, MAXIMUM_WINDOW_UVALUE}
        Dim adblArea(4) As Double
        Dim adblAU(4) As Double
        Dim adblHighest(4) As Double
        Dim i As Integer

        For Each objEnvelope As SAP2009Data_Envelopes In pData.Envelopes
            Select Case objEnvelope.EnvelopeTypeCode
                Case sapEnvelopeType.sapEnvelopeType_ExternalWall : i = 0
                Case sapEnvelopeType.sapEnvelopeType_PartyWall : i = 1
                Case sapEnvelopeType.sapEnvelopeType_GroundFloor, sapEnvelopeType.sapEnvelopeType_ExposedFloor : i = 2
                Case sapEnvelopeType.sapEnvelopeType_PitchedRoof, sapEnvelopeType.sapEnvelopeType_FlatRoof : i = 3
                Case sapEnvelopeType.sapEnvelopeType_CurtainWalling : i = 4
                Case Else : Continue For
            End Select
            adblArea(i) += objEnvelope.Area
            adblAU(i) += objEnvelope.Area * objEnvelope.UValue
            adblHighest(i) = Max(adblHighest(i), objEnvelope.UValue)
        Next
        For Each objOpening As SAP2009Data_Openings In pData.Openings
            adblArea(4) += objOpening.Area
            adblAU(4) += objOpening.Area * objOpening.UValue
            adblHighest(4) = Max(adblHighest(4), objOpening.UValue)
        Next
        For i = 0 To 4
            If adblArea(i) > 0 AndAlso (adblAU(i) / adblArea(i) > adblTarget(i) Or adblHighest(i) > adblMaximum(i)) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Table 4e control type, Table 4d responsiveness and the Table 4e temperature adjustment of
    ''' the main system(s), as the mean internal temperature steps take them.
    ''' </summary>
    Private Structure WorksheetControls
        Dim intControlNumber As Integer
        Dim intControlNumber2 As Integer
        Dim dblResponsiveness As Double
        Dim dblResponsiveness2 As Double
        Dim dblTemperatureAdjustment As Double
    End Structure

    ''' <summary>
    ''' Fresh arrays for every monthly, per-element and Appendix P member, so that a copy of the
    ''' results taken before this run keeps its own values; the scalars start at zero again.
    ''' </summary>
    Private Sub InitSAP2009Results(ByVal pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults)
        ' CalculateTER2009 sets the fuel factor before its run and reads it after.
        Dim dblFuelFactor As Double = pCalc.FuelFactor

        pCalc = New SAP2009XMLresults
        pCalc.FuelFactor = dblFuelFactor
        pCalc.PropertyCode = pData.PropertyCode
        pCalc.EnergyCode = pData.EnergyCode

        ReDim pCalc.aField22(11) : ReDim pCalc.aField22a(11) : ReDim pCalc.aField22b(11)
        ReDim pCalc.aField24a(11) : ReDim pCalc.aField24b(11) : ReDim pCalc.aField24c(11) : ReDim pCalc.aField24d(11)
        ReDim pCalc.aField25(11) : ReDim pCalc.aField38(11) : ReDim pCalc.aField39(11) : ReDim pCalc.aField40(11)
        ReDim pCalc.aField41(11) : ReDim pCalc.aField44(11) : ReDim pCalc.aField45(11) : ReDim pCalc.aField46(11)
        ReDim pCalc.aField56(11) : ReDim pCalc.aField57(11) : ReDim pCalc.aPrimaryCircuitLossFactor(11)
        ReDim pCalc.aField59(11) : ReDim pCalc.aField59Summer(11) : ReDim pCalc.aField61(11) : ReDim pCalc.aField62(11)
        ReDim pCalc.aField63(11) : ReDim pCalc.aField63b(11) : ReDim pCalc.aField63c(11)
        ReDim pCalc.aField64(11) : ReDim pCalc.aField64Winter(11) : ReDim pCalc.aField64Summer(11)
        ReDim pCalc.aWWHRSsavings(11) : ReDim pCalc.aFGHRSsavings(11) : ReDim pCalc.aField65(11)
        ReDim pCalc.aField66(11) : ReDim pCalc.aField67(11) : ReDim pCalc.aField68(11) : ReDim pCalc.aField69(11)
        ReDim pCalc.aField70(11) : ReDim pCalc.aField71(11) : ReDim pCalc.aField72(11) : ReDim pCalc.aField73(11)
        ReDim pCalc.aEL(11) : ReDim pCalc.aEA(11)
        ReDim pCalc.aField66c(11) : ReDim pCalc.aField67c(11) : ReDim pCalc.aField68c(11) : ReDim pCalc.aField69c(11)
        ReDim pCalc.aField70c(11) : ReDim pCalc.aField71c(11) : ReDim pCalc.aField72c(11) : ReDim pCalc.aField73c(11)
        ReDim pCalc.aELc(11) : ReDim pCalc.aEAc(11)
        ReDim pCalc.aField83(11) : ReDim pCalc.aField84(11) : ReDim pCalc.aField83c(11)
        ReDim pCalc.aTau(11) : ReDim pCalc.aAlpha(11)
        ReDim pCalc.aLoss1(11) : ReDim pCalc.aGLR1(11) : ReDim pCalc.aLoss2(11) : ReDim pCalc.aGLR2(11)
        ReDim pCalc.aLoss3(11) : ReDim pCalc.aGLR3(11)
        ReDim pCalc.aField86(11) : ReDim pCalc.aField86c(11)
        ReDim pCalc.aU1weekDay1(11) : ReDim pCalc.aU2weekDay1(11) : ReDim pCalc.aTweekDay1(11)
        ReDim pCalc.aU1weekEnd1(11) : ReDim pCalc.aU2weekEnd1(11) : ReDim pCalc.aTweekEnd1(11)
        ReDim pCalc.a24_16(11) : ReDim pCalc.a24_9(11) : ReDim pCalc.a16_9(11)
        ReDim pCalc.aField87(11) : ReDim pCalc.aField87c(11) : ReDim pCalc.aField88(11) : ReDim pCalc.aField88b(11)
        ReDim pCalc.aField89(11) : ReDim pCalc.aField89b(11) : ReDim pCalc.aField89c(11)
        ReDim pCalc.aTweekDay2(11) : ReDim pCalc.aTweekEnd2(11) : ReDim pCalc.aField90(11)
        ReDim pCalc.aU1weekDay1R1(11) : ReDim pCalc.aU2weekDay1R1(11) : ReDim pCalc.aTweekDay1R1(11)
        ReDim pCalc.aU1weekEnd1R1(11) : ReDim pCalc.aU2weekEnd1R1(11) : ReDim pCalc.aTweekEnd1R1(11)
        ReDim pCalc.aField90a(11)
        ReDim pCalc.aU1weekDay1R2(11) : ReDim pCalc.aU2weekDay1R2(11) : ReDim pCalc.aTweekDay1R2(11)
        ReDim pCalc.aU1weekEnd1R2(11) : ReDim pCalc.aU2weekEnd1R2(11) : ReDim pCalc.aTweekEnd1R2(11)
        ReDim pCalc.aField90b(11) : ReDim pCalc.aField90c(11)
        ReDim pCalc.aField92(11) : ReDim pCalc.aField92c(11) : ReDim pCalc.aField93(11) : ReDim pCalc.aField93c(11)
        ReDim pCalc.aField94(11) : ReDim pCalc.aField94c(11) : ReDim pCalc.aField95(11) : ReDim pCalc.aField95c(11)
        ReDim pCalc.aField96(11) : ReDim pCalc.aField97(11) : ReDim pCalc.aField97c(11)
        ReDim pCalc.aField98(11) : ReDim pCalc.aField98c(11)
        ReDim pCalc.aField100(11) : ReDim pCalc.aField101(11) : ReDim pCalc.aField102(11) : ReDim pCalc.aField103(11)
        ReDim pCalc.aField104(11) : ReDim pCalc.aField106(11) : ReDim pCalc.aField107(11)
        ReDim pCalc.aField211(11) : ReDim pCalc.aField211OnPeak(11) : ReDim pCalc.aField211OffPeak(11)
        ReDim pCalc.aTmin(11) : ReDim pCalc.aOnPeakFraction(11)
        ReDim pCalc.aField213(11) : ReDim pCalc.aField215(11) : ReDim pCalc.aField217(11) : ReDim pCalc.aField217Summer(11)
        ReDim pCalc.aField219(11) : ReDim pCalc.aField219Summer(11) : ReDim pCalc.aField219OnPeak(11) : ReDim pCalc.aField219OffPeak(11)
        ReDim pCalc.aField221(11)
        ' Appendix P: June to August, and the per-window arrays that its window loop grows.
        ReDim pCalc.aP3(2) : ReDim pCalc.aInternalGains(2) : ReDim pCalc.aP4(2) : ReDim pCalc.aP5(2)
        ReDim pCalc.aP6(2) : ReDim pCalc.aP7(2) : ReDim pCalc.aTESummer(2) : ReDim pCalc.aITBand(2)
        ReDim pCalc.aOpeningName(-1) : ReDim pCalc.aOrientation(-1) : ReDim pCalc.aMultiplier(-1)
        ReDim pCalc.aZ(-1) : ReDim pCalc.aZOverhangs(-1) : ReDim pCalc.aZSummer(-1) : ReDim pCalc.aGSummerSolar(-1)
        ReDim pCalc.aSF(-1) : ReDim pCalc.aG(-1) : ReDim pCalc.aFF(-1)
        ' Per opening (section 6) and per element (section 3), sized again by their sections.
        ReDim pCalc.aField74Name(-1) : ReDim pCalc.aField74OrientationCode(-1) : ReDim pCalc.aField74Factor(-1)
        ReDim pCalc.aField74Area(-1) : ReDim pCalc.aField74G(-1) : ReDim pCalc.aField74FF(-1) : ReDim pCalc.aField74Multiplier(-1)
        ReDim pCalc.aField74Flux(-1, 11) : ReDim pCalc.aField74(-1, 11) : ReDim pCalc.aField74cFlux(-1, 11) : ReDim pCalc.aField74c(-1, 11)

        For j As Integer = 1 To 12
            pCalc.aField41(j - 1) = CInt(GetMonthlyValue("NoOfDays", j))
            pCalc.aPrimaryCircuitLossFactor(j - 1) = 1
        Next
    End Sub

#End Region

#Region " Calculations - Section 1, dimensions"

    ''' <summary>
    ''' (1) to (5): one row per floor element of pData.Envelopes, storey by storey, with its area,
    ''' its own height and their product; (4) and (5) their sums.
    ''' </summary>
    Private Sub CalculateSAP_Dimensions(ByVal pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults)
        Dim lstFloors As New List(Of SAP2009Data_Envelopes)
        Dim i As Integer

        For Each objEnvelope As SAP2009Data_Envelopes In pData.Envelopes
            If IsEnvelopeTypeFloor(objEnvelope.EnvelopeTypeCode) Then lstFloors.Add(objEnvelope)
        Next
        lstFloors = lstFloors.OrderBy(Function(objFloor) objFloor.Storey).ToList()

        ReDim pCalc.aFieldFloorName(lstFloors.Count - 1)
        ReDim pCalc.aField1(lstFloors.Count - 1)
        ReDim pCalc.aField2(lstFloors.Count - 1)
        ReDim pCalc.aField3(lstFloors.Count - 1)
        pCalc.dblField4 = 0
        pCalc.dblField5 = 0

        For i = 0 To lstFloors.Count - 1
            pCalc.aFieldFloorName(i) = lstFloors(i).Name
            pCalc.aField1(i) = lstFloors(i).Area
            pCalc.aField2(i) = lstFloors(i).Height
            pCalc.aField3(i) = lstFloors(i).Area * lstFloors(i).Height
            pCalc.dblField4 += pCalc.aField1(i)
            pCalc.dblField5 += pCalc.aField3(i)
        Next
    End Sub

#End Region

#Region " Calculations - Section 2, ventilation"

    ''' <summary>
    ''' (6a) to (25): openings, infiltration from the pressure test or from the structure, shelter,
    ''' the monthly wind factor and the effective air change rate for the ventilation type.
    ''' </summary>
    Private Sub CalculateSAP_Ventilation(ByVal pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults)
        Dim j As Integer
        Dim T As Integer

        With pCalc
            .intField6a = pData.NoOfChimneysMH + pData.NoOfChimneysSH + pData.NoOfChimneysOther
            .intField6b = pData.NoOfFluesMH + pData.NoOfFluesSH + pData.NoOfFluesOther
            .intField7a = pData.NoOfFans
            .intField7b = pData.NoOfVents
            .intField7c = pData.NoOfGasFires
            .dblField8a = 40 * .intField6a + 20 * .intField6b + 10 * .intField7a + 10 * .intField7b + 40 * .intField7c
            .dblField8 = .dblField8a / .dblField5

            If pData.PressureTestType <> Nothing And pData.PressureTestType <> PRESSURE_TEST_NONE Then
                ' (17) air permeability at 50 Pa: the test, the development's average of tests plus 2, or
                ' the assumed 15 of a small development; (18) = (17) / 20 + (8)
                If pData.PressureTestType = PRESSURE_TEST_SMALL Then
                    .dblField17 = ASSUMED_PRESSURE_TEST_LEAKAGE_RATE
                Else
                    .dblField17 = pData.PressureTestValue + If(pData.PressureTestType = PRESSURE_TEST_AVERAGE, 2, 0)
                End If
                .dblField18 = .dblField17 / 20 + .dblField8
            Else
                .intField9 = If(pData.NoOfStoreys > 0, pData.NoOfStoreys, pData.Envelopes.Where(Function(objEnvelope) IsEnvelopeTypeFloor(objEnvelope.EnvelopeTypeCode)).Select(Function(objEnvelope) objEnvelope.Storey).Distinct().Count())
                .dblField10 = (.intField9 - 1) * 0.1
                ' Steel or timber frame 0.25, masonry 0.35
                .dblField11 = If(Contains(pData.WallStructure, "timber") Or Contains(pData.WallStructure, "steel"), 0.25, 0.35)
                If Contains(pData.FloorType, "unsealed") Then
                    .dblField12 = 0.2
                ElseIf Contains(pData.FloorType, "sealed") Then
                    .dblField12 = 0.1
                Else
                    .dblField12 = 0
                End If
                .dblField13 = If(pData.DraughtLobbyPresent, 0, 0.05)
                .intField14 = pData.PercentDraughtStripped
                .dblField15 = 0.25 - 0.2 * .intField14 / 100
                .dblField16 = .dblField8 + .dblField10 + .dblField11 + .dblField12 + .dblField13 + .dblField15
                .dblField18 = .dblField16
            End If

            .dblField19 = pData.NoOfShelteredSides
            .dblField20 = 1 - 0.075 * .dblField19
            .dblField21 = .dblField18 * .dblField20

            ' (23a) mechanical ventilation at 0.5 air changes an hour, (23b) with the exhaust air
            ' heat pump factor (1: none here), (23c) heat recovery efficiency with its in-use factor.
            .dblFmv = 1
            If IsMEV(pData.VentilationType) Or pData.VentilationType = "Positive input (from outside)" Then
                .dblField23a = 0.5
                .dblField23b = .dblField23a * .dblFmv
                .dblDwellingAFR = .dblField23b * .dblField5 / 3.6
            End If
            If IsMVHR(pData.VentilationType) Then
                .dblField23c = pData.MVHRValue * GetMVInUseFactor(pData, True, Nothing)
            End If

            For j = 1 To 12
                T = j - 1
                .aField22(T) = GetMonthlyValue("WindSpeed", j)
                .aField22a(T) = .aField22(T) / 4
                .aField22b(T) = .dblField21 * .aField22a(T)
                If IsMVHR(pData.VentilationType) Then
                    .aField24a(T) = .aField22b(T) + .dblField23b * (1 - .dblField23c / 100)
                    .aField25(T) = .aField24a(T)
                ElseIf IsMVnoHR(pData.VentilationType) Then
                    .aField24b(T) = .aField22b(T) + .dblField23b
                    .aField25(T) = .aField24b(T)
                ElseIf IsMEVunbalanced(pData.VentilationType) Or pData.VentilationType = "Positive input (from outside)" Then
                    .aField24c(T) = If(.aField22b(T) < 0.5 * .dblField23b, .dblField23b, .aField22b(T) + 0.5 * .dblField23b)
                    .aField25(T) = .aField24c(T)
                Else
                    ' Natural ventilation or positive input from the loft
                    .aField24d(T) = If(.aField22b(T) >= 1, .aField22b(T), 0.5 + .aField22b(T) ^ 2 * 0.5)
                    .aField25(T) = .aField24d(T)
                End If
            Next
            .dblField22 = .aField22.Average()
            .dblField22a = .aField22a.Average()
            .dblField22b = .aField22b.Average()
            .dblField24a = .aField24a.Average()
            .dblField24b = .aField24b.Average()
            .dblField24c = .aField24c.Average()
            .dblField24d = .aField24d.Average()
            .dblField25 = .aField25.Average()
        End With
    End Sub

    ''' <summary>
    ''' The Table 4h in-use factor of the product database's MV factors table for the system type
    ''' (the Table 4g row for default data): the heat recovery efficiency factor when fHeatRecovery,
    ''' else the SFP factor for the ducting. The second set of columns applies to an approved
    ''' installation scheme. 1 if there is no row.
    ''' </summary>
    Private Function GetMVInUseFactor(ByVal pData As SAP2009Data, ByVal fHeatRecovery As Boolean, ByVal strDucting As String) As Double
        Dim objValue As Object = Nothing
        Dim strMainType As String
        Dim strField As String

        If pData.VentilationSource = VENTILATION_SOURCE_LIST Or pData.VentilationSource = Nothing Then
            strMainType = VENTILATION_SOURCE_LIST
        ElseIf IsMEVbalanced(pData.VentilationType) Then
            strMainType = "Balanced mechanical"
        Else
            strMainType = pData.VentilationType
        End If
        If strDucting = Nothing Then strDucting = pData.VentilationDuctingType

        If fHeatRecovery Then
            strField = If(pData.VentilationDuctingInsulated, "MVHR_Insulated", "MVHR_Uninsulated")
        ElseIf Contains(strDucting, "Rigid") Then
            strField = "SFP_Rigid"
        ElseIf Contains(strDucting, "Flexible") Then
            strField = "SFP_Flexible"
        Else
            strField = "SFP_None"
        End If
        strField &= If(pData.ApprovedInsulationScheme, "_2", "_1")

        If sqlFindField("991 RdSAP2009-Product_MV_Factors", strField, objValue, "MainType = " & sqlText(strMainType), Nothing) Then
            Return NullToDouble(objValue, 1)
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Specific fan power in use, W/(l/s): the fan's SFP times its in-use factor; for
    ''' decentralised extract the flow-weighted average of the kitchen (13 l/s) and other wet room
    ''' (8 l/s) fans, in room, in duct and through the wall.
    ''' </summary>
    Private Function GetMVFanPower(ByVal pData As SAP2009Data) As Double
        Dim adblKitchenSFP() As Double = {pData.KitchenSFP1, pData.KitchenSFP2, pData.KitchenSFP3}
        Dim adblOtherSFP() As Double = {pData.OtherSFP1, pData.OtherSFP2, pData.OtherSFP3}
        Dim aintKitchenFans() As Integer = {pData.KitchenNoOfFans1, pData.KitchenNoOfFans2, pData.KitchenNoOfFans3}
        Dim aintOtherFans() As Integer = {pData.OtherNoOfFans1, pData.OtherNoOfFans2, pData.OtherNoOfFans3}
        Dim dblFlow As Double = 0
        Dim dblPower As Double = 0
        Dim dblFactor As Double

        If Not IsMEVdecentralised(pData.VentilationType) Then
            Return pData.SFPValue * GetMVInUseFactor(pData, False, Nothing)
        End If
        For i As Integer = 0 To 2
            dblFactor = GetMVInUseFactor(pData, False, If(i = 1, Nothing, "None"))
            dblPower += (aintKitchenFans(i) * 13 * adblKitchenSFP(i) + aintOtherFans(i) * 8 * adblOtherSFP(i)) * dblFactor
            dblFlow += aintKitchenFans(i) * 13 + aintOtherFans(i) * 8
        Next
        Return If(dblFlow > 0, dblPower / dblFlow, 0)
    End Function

#End Region

#Region " Calculations - Section 3, heat losses"

    ''' <summary>
    ''' (26) to (41): one row per opening and per envelope element (net of its openings), the
    ''' fabric loss, heat capacity and thermal mass parameter, thermal bridges, and the monthly
    ''' ventilation loss, heat transfer coefficient and heat loss parameter.
    ''' </summary>
    Private Sub CalculateSAP_HeatLosses(ByVal pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults)
        Dim intCount As Integer
        Dim intRow As Integer
        Dim dblU As Double
        Dim dblOpenings As Double
        Dim j As Integer

        intCount = If(pData.Openings Is Nothing, 0, pData.Openings.Length) + If(pData.Envelopes Is Nothing, 0, pData.Envelopes.Length)
        With pCalc
            ReDim .aField26SAPFieldNumber(intCount - 1)
            ReDim .aField26ElementName(intCount - 1)
            ReDim .aField26AreaGross(intCount - 1)
            ReDim .aField26AreaOpenings(intCount - 1)
            ReDim .aField26AreaNet(intCount - 1)
            ReDim .aField26UValue(intCount - 1)
            ReDim .aField26AU(intCount - 1)
            ReDim .aField26KValue(intCount - 1)
            ReDim .aField26AK(intCount - 1)
            .dblField31 = 0
            .dblField33 = 0
            .dblField34 = 0
            intRow = 0

            If pData.Openings IsNot Nothing Then
                For Each objOpening As SAP2009Data_Openings In pData.Openings
                    dblU = GetOpeningUValue(objOpening)
                    If IsOpeningTypeGlazing(objOpening.OpeningTypeCode) Then
                        ' Windows and rooflights take the effective U-value with curtains.
                        dblU = 1 / (1 / dblU + 0.04)
                        .aField26SAPFieldNumber(intRow) = If(IsOpeningTypeRooflight(objOpening.OpeningTypeCode), "27a", "27")
                    Else
                        .aField26SAPFieldNumber(intRow) = "26"
                    End If
                    .aField26ElementName(intRow) = objOpening.Name
                    .aField26AreaGross(intRow) = objOpening.Area
                    .aField26AreaNet(intRow) = objOpening.Area
                    .aField26UValue(intRow) = dblU
                    .aField26AU(intRow) = objOpening.Area * dblU
                    .dblField31 += objOpening.Area
                    .dblField33 += .aField26AU(intRow)
                    intRow += 1
                Next
            End If

            If pData.Envelopes IsNot Nothing Then
                For Each objEnvelope As SAP2009Data_Envelopes In pData.Envelopes
                    dblOpenings = 0
                    If pData.Openings IsNot Nothing Then
                        For Each objOpening As SAP2009Data_Openings In pData.Openings
                            If objOpening.EnvelopeCode = objEnvelope.EnvelopeCode Then dblOpenings += objOpening.Area
                        Next
                    End If
                    .aField26SAPFieldNumber(intRow) = GetElementFieldNumber(objEnvelope.EnvelopeTypeCode)
                    .aField26ElementName(intRow) = objEnvelope.Name
                    .aField26AreaGross(intRow) = objEnvelope.Area
                    .aField26AreaOpenings(intRow) = dblOpenings
                    .aField26AreaNet(intRow) = objEnvelope.Area - dblOpenings
                    .aField26UValue(intRow) = objEnvelope.UValue
                    .aField26KValue(intRow) = objEnvelope.KValue
                    .aField26AK(intRow) = .aField26AreaNet(intRow) * objEnvelope.KValue
                    .dblField34 += .aField26AK(intRow)
                    ' Elements next to heated space lose no heat; party walls keep their U-value.
                    If IsEnvelopeTypeExternal(objEnvelope.EnvelopeTypeCode) Then
                        .aField26AU(intRow) = .aField26AreaNet(intRow) * objEnvelope.UValue
                        .dblField31 += .aField26AreaNet(intRow)
                    ElseIf objEnvelope.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_PartyWall Then
                        .aField26AU(intRow) = .aField26AreaNet(intRow) * objEnvelope.UValue
                    End If
                    .dblField33 += .aField26AU(intRow)
                    intRow += 1
                Next
            End If

            ' (35) thermal mass parameter: calculated, or the value given (known or indicative)
            If pData.TMPKnown = SAP_TMP Then
                .dblField35 = .dblField34 / .dblField4
            Else
                .dblField35 = pData.TMPValue
            End If

            ' (36) thermal bridges: the sum of length times psi when known, else y times (31)
            If pData.TBknown Then
                .dblField36 = GetThermalBridgesHeatLoss(pData)
            Else
                .dblField36 = pData.TBYValue * .dblField31
            End If
            .dblField37 = .dblField33 + .dblField36

            For j = 0 To 11
                .aField38(j) = 0.33 * .aField25(j) * .dblField5
                .aField39(j) = .dblField37 + .aField38(j)
                .aField40(j) = .aField39(j) / .dblField4
            Next
            .dblField39 = .aField39.Average()
            .dblField40 = .aField40.Average()
            .intField41 = 0
            For j = 0 To 11
                .intField41 += .aField41(j)
            Next
        End With
    End Sub

    ''' <summary>
    ''' The U-value of an opening: Tables 6b/6c/6e through GetWindowUValue for list windows and
    ''' glazed doors, else (and for a construction the table does not hold) the value given.
    ''' </summary>
    Private Function GetOpeningUValue(ByVal objOpening As SAP2009Data_Openings) As Double
        Dim dblU As Double

        If objOpening.SourceCode <> lngWindowSourceList Or objOpening.OpeningTypeCode = sapOpeningType.sapOpeningType_DoorSolidWooden Then
            Return objOpening.UValue
        End If
        Select Case objOpening.OpeningTypeCode
            Case sapOpeningType.sapOpeningType_DoorHalfGlazed
                dblU = GetWindowUValue("Half glazed door", objOpening.ConstructionCode)
            Case sapOpeningType.sapOpeningType_RooflightLessThan70, sapOpeningType.sapOpeningType_RooflightGreaterThan70
                dblU = GetWindowUValue("Rooflight", objOpening.ConstructionCode)
            Case Else
                dblU = GetWindowUValue("Window", objOpening.ConstructionCode)
        End Select
        Return If(dblU > 0, dblU, objOpening.UValue)
    End Function

    ''' <summary>
    ''' The worksheet box an element's row belongs to.
    ''' </summary>
    Private Function GetElementFieldNumber(ByVal intType As sapEnvelopeType) As String
        Select Case intType
            Case sapEnvelopeType.sapEnvelopeType_BasementFloor : Return "28"
            Case sapEnvelopeType.sapEnvelopeType_GroundFloor : Return "28a"
            Case sapEnvelopeType.sapEnvelopeType_ExposedFloor : Return "28b"
            Case sapEnvelopeType.sapEnvelopeType_BasementWall : Return "29"
            Case sapEnvelopeType.sapEnvelopeType_PitchedRoof, sapEnvelopeType.sapEnvelopeType_FlatRoof : Return "30"
            Case sapEnvelopeType.sapEnvelopeType_PartyWall : Return "32"
            Case sapEnvelopeType.sapEnvelopeType_PartyFloor : Return "32a"
            Case sapEnvelopeType.sapEnvelopeType_PartyCeiling : Return "32b"
            Case sapEnvelopeType.sapEnvelopeType_InternalWall : Return "32c"
            Case sapEnvelopeType.sapEnvelopeType_InternalFloor : Return "32d"
            Case sapEnvelopeType.sapEnvelopeType_InternalCeiling : Return "32e"
            Case Else : Return "29a"
        End Select
    End Function

    ''' <summary>
    ''' Sum of psi times length over the 23 thermal bridge slots of pData.
    ''' </summary>
    Private Function GetThermalBridgesHeatLoss(ByVal pData As SAP2009Data) As Double
        With pData
            Return .TBvalue1 * .TBlength1 + .TBvalue2 * .TBlength2 + .TBvalue3 * .TBlength3 + .TBvalue4 * .TBlength4 +
                   .TBvalue5 * .TBlength5 + .TBvalue6 * .TBlength6 + .TBvalue7 * .TBlength7 + .TBvalue8 * .TBlength8 +
                   .TBvalue9 * .TBlength9 + .TBvalue10 * .TBlength10 + .TBvalue11 * .TBlength11 + .TBvalue12 * .TBlength12 +
                   .TBvalue13 * .TBlength13 + .TBvalue14 * .TBlength14 + .TBvalue15 * .TBlength15 + .TBvalue16 * .TBlength16 +
                   .TBvalue17 * .TBlength17 + .TBvalue18 * .TBlength18 + .TBvalue19 * .TBlength19 + .TBvalue20 * .TBlength20 +
                   .TBvalue21 * .TBlength21 + .TBvalue22 * .TBlength22 + .TBvalue23 * .TBlength23
        End With
    End Function

#End Region

End Class
