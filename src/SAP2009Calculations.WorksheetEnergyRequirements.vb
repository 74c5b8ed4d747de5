Option Compare Text

Imports System.Math

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region " Calculations - Sections 9 to 13, energy, costs, rating, CO2"

    ''' <summary>
    ''' Price, standing charge, CO2 and primary energy factors of one Table 12 fuel.
    ''' </summary>
    Private Structure WorksheetFuel
        Dim dblPrice As Double
        Dim dblStandingCharge As Double
        Dim dblEmissions As Double
        Dim dblPrimaryEnergy As Double
    End Structure

    ''' <summary>
    ''' A main heating system: winter (space) and summer (water) efficiency, and for micro-CHP the
    ''' electricity it generates per kWh of space and of water heat. A heat pump heats water at its
    ''' water heating efficiency all year.
    ''' </summary>
    Private Structure WorksheetSystem
        Dim dblWinter As Double
        Dim dblSummer As Double
        Dim fGasOilBoiler As Boolean
        Dim fCondensing As Boolean
        Dim fHeatPump As Boolean
        Dim dblElectricity As Double
        Dim dblElectricityWater As Double
    End Structure

    ''' <summary>
    ''' Sections 9a or 9b, 10, 11, 12 and 13 from the space and water heating requirements: the
    ''' electricity prices of the tariff (Table 12a high-rate fractions for pumps, fans and
    ''' lighting), pumps and fans, lighting, cooling, generation, the heating systems and their
    ''' costs, the SAP rating and CalculateSAP_CO2andPE.
    ''' </summary>
    Private Sub CalculateSAP_EnergyRequirements(ByRef pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults, ByRef CO2 As CO2Record,
                                                ByVal intCalculationType As sapCalculationType)
        Dim fCommunity As Boolean = IsMH_Community(pData.PrimaryHeatingType)

        With pCalc
            .dblFuelPriceOnPeak = GetWorksheetFuel(GetHighRateFuel(pData.ElectricityTariff)).dblPrice
            .dblFuelPriceOffPeak = GetWorksheetFuel(GetLowRateFuel(pData.ElectricityTariff)).dblPrice
            .dblFuelPricePumpsAndFans = GetTariffPrice(pData.ElectricityTariff, pCalc, 0.9, 0.8)
            .dblFuelPriceMV = GetTariffPrice(pData.ElectricityTariff, pCalc, 0.71, 0.58)
            .dblFuelPriceCooling = .dblFuelPriceOnPeak
            .dblLightingEnergy = .dblLightingEL
            .dblField232 = .dblLightingEL

            ' (209) energy efficiency ratio and (221) electricity of fixed air conditioning
            .dblField221 = 0
            If pData.FixedAirConditioningPresent Then
                .dblField209 = GetCoolingEER(pData)
                For T As Integer = 0 To 11
                    .aField221(T) = .aField107(T) / .dblField209
                    .dblField221 += .aField221(T)
                Next
            End If
        End With

        CalculateSAP_PumpsAndFans(pData, pCalc, fCommunity)
        CalculateSAP_PV(pData, pCalc, CO2, fCommunity)
        CalculateSAP_MWT(pData, pCalc, CO2, fCommunity)
        CalculateSAP_HE(pData, pCalc, CO2, fCommunity)
        CalculateSAP_NT(pData, pCalc, fCommunity)

        If fCommunity Then
            CalculateSAP_Community(pData, pCalc, CO2)
        Else
            CalculateSAP_Individual(pData, pCalc, CO2)
        End If

        If fOkToContinue Then
            CalculateSAP_Rating(pData, pCalc)
            CalculateSAP_CO2andPE(pData, pCalc, CO2)
            With pCalc
                If fCommunity Then
                    .dblField383PrimaryEnergy = .PrimaryEnergy
                    .dblField384PrimaryEnergy = .PrimaryEnergyM2
                Else
                    .dblField272PrimaryEnergy = .PrimaryEnergy
                    .dblField273PrimaryEnergy = .PrimaryEnergyM2
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Section 9a, 10a: fractions, efficiencies and monthly fuel of main systems 1 and 2, the
    ''' secondary system and the water heater (Table 13 high-rate fractions for off-peak
    ''' electricity), micro-CHP electricity, the fuel costs and standing charges, and the CO2 and
    ''' primary energy factors of each use.
    ''' </summary>
    Private Sub CalculateSAP_Individual(ByRef pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults, ByRef CO2 As CO2Record)
        Dim strType As String = pData.HotWaterHeatingType
        Dim fTwoSystems As Boolean = IsMH_TwoHeatingSystems(pData.NoOfHeatingSystems)
        Dim fPackage As Boolean = IsBoilerEfficiencySourcePackage(pData.BoilerSelect)
        Dim fSecondary As Boolean = pData.SecondaryHeatingType <> Nothing And pData.SecondaryHeatingType <> "None"
        Dim strSecondaryFuel As String = If(fSecondary, pData.SecondaryHeatingType, "Electricity")
        Dim objMain As WorksheetSystem
        Dim objMain2 As WorksheetSystem
        Dim objWaterSystem As WorksheetSystem
        Dim strWaterFuel As String
        Dim dblWaterWinter As Double
        Dim dblWaterSummer As Double
        Dim dblSpace As Double
        Dim dblWater As Double
        Dim dblHighRate As Double
        Dim fElectricKeepHot As Boolean
        Dim fWaterFromMain As Boolean = IsWH_FromMainHeatingSystem(strType)
        Dim fWaterFromMain2 As Boolean = IsWH_From2ndHeatingSystem(strType)
        Dim lstStanding As New List(Of String)

        objMain = GetMainSystem(pData, pCalc, 1)
        objMain2 = If(fTwoSystems, GetMainSystem(pData, pCalc, 2), New WorksheetSystem)
        objWaterSystem = If(fWaterFromMain2, objMain2, objMain)

        With pCalc
            ' (201) to (205) fractions: Table 11 with a secondary system, Appendix N for a heat pump
            ' or micro-CHP from the product database (direct electric heaters if there is no
            ' secondary system).
            If fPackage And .strHeatingDuration <> Nothing Then
                .dblField201 = GetSecondaryFraction(.dblPSR, .strHeatingDuration)
            ElseIf fSecondary Then
                .dblField201 = GetSecondaryFractionTable11(pData)
            End If
            .dblField202 = 1 - .dblField201
            .dblField203 = If(fTwoSystems, pData.BoilerFraction2, 0)
            .dblField204 = .dblField202 * (1 - .dblField203)
            .dblField205 = .dblField202 * .dblField203

            ' (206) to (208) efficiencies
            .dblField206 = objMain.dblWinter
            .dblField207 = objMain2.dblWinter
            If .dblField201 > 0 Then
                .intField208 = CInt(GetMainEfficiency(pData.GasFireEfficiency, pData.HeatingCodeSecondary))
                If .intField208 = 0 And IsMH_Fuel_Electric(strSecondaryFuel) Then .intField208 = 100
            End If
            ._fGasOilBoiler = objMain.fGasOilBoiler
            ._fGasOilBoiler2 = objMain2.fGasOilBoiler
            ._fReductionNoInterlock = objMain.fGasOilBoiler And Not pData.BoilerInterlock
            ._fCondensing = objMain.fCondensing
            ._fCondensing2 = objMain2.fCondensing
            ._fCylinderStatPossible = .dblField50 + .dblField47 > 0 And Not pData.CylinderStatPresent

            ' (216) water heater efficiency, winter and summer
            If fWaterFromMain Then
                dblWaterWinter = objWaterSystem.dblWinter
                dblWaterSummer = objWaterSystem.dblSummer
                ' A heat pump heats water at its own water heating efficiency; micro-CHP, like a
                ' boiler, by the monthly blend of (217).
                If objWaterSystem.fHeatPump Then dblWaterWinter = dblWaterSummer
            ElseIf IsWH_FromSecondaryHeating(strType) Or IsWH_FromGasBackBoilerSecondary(strType) Then
                dblWaterWinter = GetMainEfficiency(pData.GasFireEfficiency, pData.HeatingCodeSecondary)
                dblWaterSummer = dblWaterWinter
            ElseIf IsWH_ElectricImmersion(strType) Or IsWH_ElectricInstantaneous(strType) Or IsWH_CommunityHotWaterOnly(strType) Then
                dblWaterWinter = 100
                dblWaterSummer = 100
            Else
                dblWaterWinter = GetMainEfficiency(0, pData.HeatingCodeWater)
                dblWaterSummer = dblWaterWinter
            End If
            .dblField216 = dblWaterWinter
            .dblField216Summer = 100
            If .dblField206 <= 0 Or (fTwoSystems And .dblField207 <= 0) Or (.dblField201 > 0 And .intField208 <= 0) Or dblWaterWinter <= 0 Or dblWaterSummer <= 0 Then
                strErrorMessage = "No efficiency for a heating or water heating system"
                strErrorFieldName = "Heating"
                strErrorValue = pData.BoilerSelect
                lngErrorPageIndex = -1
                fOkToContinue = False
                Exit Sub
            End If

            ' Electric keep-hot of a combi: its electricity (230f) supplies the combi loss (61).
            fElectricKeepHot = (IsWH_FromCombi(strType) Or IsWH_FromStorageCombi(strType)) And Contains(pData.KeepHotFacility, "Electricity")
            .dblField230f = If(fElectricKeepHot, GetKeepHotElectricity(pData), 0)

            ' FGHRS savings (with their PV) go into (64) before the water heating fuel is worked out.
            .dblField230h = 0
            If pData.FGHRSPresent1 Or pData.FGHRSPresent2 Then
                CalculateSAP_FGHRS(pData, pCalc)
                If pData.FGHRSPVPresent1 Or pData.FGHRSPVPresent2 Then CalculateSAP_FGHRSSolar(pData, pCalc)
                SplitWaterHeatingOutput(pData, pCalc)
            End If
            .dblField231 = .dblField230a + .dblField230b + .dblField230c + .dblField230d + .dblField230e + .dblField230f + .dblField230g + .dblField230h

            For T As Integer = 0 To 11
                If .dblField206 > 0 Then .aField211(T) = .aField98(T) * .dblField204 * 100 / .dblField206
                If .dblField207 > 0 Then .aField213(T) = .aField98(T) * .dblField205 * 100 / .dblField207
                If .intField208 > 0 Then .aField215(T) = .aField98(T) * .dblField201 * 100 / .intField208
                ' (217) a boiler heating space and water: the monthly blend of its winter and
                ' summer efficiencies.
                dblSpace = .aField98(T) * If(fWaterFromMain2, .dblField205, .dblField204)
                dblWater = .aField64Winter(T) - If(fElectricKeepHot, .aField61(T), 0)
                If fWaterFromMain And dblWaterSummer <> dblWaterWinter And dblSpace + .aField64Winter(T) > 0 Then
                    .aField217(T) = (dblSpace + .aField64Winter(T)) / (dblSpace / dblWaterWinter + .aField64Winter(T) / dblWaterSummer)
                Else
                    .aField217(T) = dblWaterWinter
                End If
                .aField217Summer(T) = 100
                If Not IsWH_CommunityHotWaterOnly(strType) Then .aField219(T) = Max(dblWater, 0) * 100 / .aField217(T)
                .aField219Summer(T) = .aField64Summer(T)
            Next
            .dblField211 = .aField211.Sum()
            .dblField213 = .aField213.Sum()
            .dblField215 = .aField215.Sum()
            .dblField219 = .aField219.Sum()
            .dblField219Summer = .aField219Summer.Sum()
            ._dblEspace = .dblField211
            ._dblEwater = .dblField219

            ' (235) electricity generated by micro-CHP, negative, from its space and water heat
            If IsBoilerEfficiencySourceDatabase_Cogen(pData.BoilerSelect) Then
                .dblField235 = -(objMain.dblElectricity * .dblField98 * .dblField204 +
                                 If(fWaterFromMain And Not fWaterFromMain2, objMain.dblElectricityWater * .dblField64Winter, 0))
                CalculateSAP_MicroCHP(pCalc)
            End If

            ' (240) to (242) space heating costs; electric main heating on an off-peak tariff is
            ' split into its Table 12a high-rate and low-rate units.
            .dblFuelPriceMH = GetSpaceHeatingPrice(pData.ElectricityTariff, pData.PrimaryHeatingFuel, pData.BoilerSelect, pData.BoilerCode,
                                                   pData.BoilerType, pData.BoilerOptions, pCalc, dblHighRate)
            If IsMH_Fuel_ElectricOffPeak(pData.ElectricityTariff, pData.PrimaryHeatingFuel) Then
                ._fOffPeak = True
                If IsMH_ElectricCPSU(pData.BoilerOptions) Then SetElectricCPSUHighRate(pData, pCalc)
                For T As Integer = 0 To 11
                    If Not IsMH_ElectricCPSU(pData.BoilerOptions) Then .aOnPeakFraction(T) = dblHighRate
                    dblHighRate = .aOnPeakFraction(T)
                    .aField211OnPeak(T) = .aField211(T) * dblHighRate
                    .aField211OffPeak(T) = .aField211(T) * (1 - dblHighRate)
                Next
                .dblField211OnPeak = .aField211OnPeak.Sum()
                .dblField211OffPeak = .aField211OffPeak.Sum()
                .dblField240OnPeak = .dblField211OnPeak * .dblFuelPriceOnPeak / 100
                .dblField240OffPeak = .dblField211OffPeak * .dblFuelPriceOffPeak / 100
                If IsMH_ElectricCPSU(pData.BoilerOptions) And .dblField211 > 0 Then
                    .dblFuelPriceMH = (.dblField240OnPeak + .dblField240OffPeak) * 100 / .dblField211
                End If
            End If
            If fTwoSystems Then
                .dblFuelPriceMH2 = GetSpaceHeatingPrice(pData.ElectricityTariff, pData.PrimaryHeatingFuel2, pData.BoilerSelect2, pData.BoilerCode2,
                                                        pData.BoilerType2, pData.BoilerOptions2, pCalc, dblHighRate)
            End If
            .dblFuelPriceSH = GetSpaceHeatingPrice(pData.ElectricityTariff, strSecondaryFuel, Nothing, 0, "Electric room htrs", Nothing, pCalc, dblHighRate)
            .dblField240 = .dblField211 * .dblFuelPriceMH / 100
            .dblField241 = .dblField213 * .dblFuelPriceMH2 / 100
            .dblField242 = .dblField215 * .dblFuelPriceSH / 100

            ' (243) to (247) water heating costs: off-peak electric water heating split by its
            ' Table 13 high-rate fraction, a summer immersion likewise.
            strWaterFuel = GetWaterFuelType(pData.ElectricityTariff, GetPrimaryFuelType(pData.ElectricityTariff, pData.PrimaryHeatingFuel),
                                            GetPrimaryFuelType(pData.ElectricityTariff, pData.PrimaryHeatingFuel2),
                                            GetSecondaryFuelType(pData.ElectricityTariff, strSecondaryFuel), strType, pData.ElectricImmersionOffPeak)
            If fWaterFromMain And IsMH_Fuel_Electric(strWaterFuel) Then
                .dblFuelPriceDHW = If(fWaterFromMain2, .dblFuelPriceMH2, .dblFuelPriceMH)
            Else
                .dblFuelPriceDHW = GetWorksheetFuel(strWaterFuel).dblPrice
            End If
            .dblFuelPriceDHWSummer = GetWorksheetFuel(Fuel_Standard).dblPrice
            If IsElectricityTariffOffPeak(pData.ElectricityTariff) And (strWaterFuel = Fuel_7L Or strWaterFuel = Fuel_10L Or
                                                                       (fWaterFromMain And IsMH_Fuel_Electric(strWaterFuel))) Then
                .dblField243 = GetOffPeakFraction(strType, GetLowRateFuel(pData.ElectricityTariff), .dblField50, .dblField42,
                                                  If(fWaterFromMain2, pData.BoilerOptions2, pData.BoilerOptions))
                ' An electric CPSU heats water at the monthly high-rate fractions of Appendix F.
                If IsWH_FromElectricCPSU(strType) And .dblField219 > 0 Then
                    .dblField243 = 0
                    For T As Integer = 0 To 11
                        .dblField243 += .aField219(T) * .aOnPeakFraction(T) / .dblField219
                    Next
                End If
                .dblField244 = 1 - .dblField243
                .dblField219OnPeak = .dblField219 * .dblField243
                .dblField219OffPeak = .dblField219 * .dblField244
                For T As Integer = 0 To 11
                    .aField219OnPeak(T) = .aField219(T) * .dblField243
                    .aField219OffPeak(T) = .aField219(T) * .dblField244
                Next
                .dblField245 = .dblField219OnPeak * .dblFuelPriceOnPeak / 100
                .dblField246 = .dblField219OffPeak * .dblFuelPriceOffPeak / 100
            Else
                .dblField247 = .dblField219 * .dblFuelPriceDHW / 100
            End If
            If pData.SummerImmersionPresent And IsElectricityTariffOffPeak(pData.ElectricityTariff) Then
                .dblField243Summer = GetOffPeakFractionSummer(pData.ElectricityTariff, pData.SummerImmersionType, .dblField50, .dblField42)
                .dblField244Summer = 1 - .dblField243Summer
                .dblField219OnPeakSummer = .dblField219Summer * .dblField243Summer
                .dblField219OffPeakSummer = .dblField219Summer * .dblField244Summer
                .dblField245Summer = .dblField219OnPeakSummer * .dblFuelPriceOnPeak / 100
                .dblField246Summer = .dblField219OffPeakSummer * .dblFuelPriceOffPeak / 100
            Else
                .dblField247Summer = .dblField219Summer * .dblFuelPriceDHWSummer / 100
            End If

            ' Community hot water only: the heat of its sources and their costs.
            If IsWH_CommunityHotWaterOnly(strType) Then CalculateSAP_CommunityHotWater(pData, pCalc, CO2)

            ' (248) to (250) cooling, fans and pumps, lighting
            .dblField248 = .dblField221 * .dblFuelPriceCooling / 100
            .dblField249MV = .dblField230a * .dblFuelPriceMV / 100
            .dblField249 = (.dblField231 - .dblField230a) * .dblFuelPricePumpsAndFans / 100
            .dblField250 = .dblField232 * .dblFuelPricePumpsAndFans / 100

            ' (251) standing charges, once for each fuel of the main and water heating, and the
            ' off-peak tariff's own
            AddStandingCharge(lstStanding, GetPrimaryFuelType(pData.ElectricityTariff, pData.PrimaryHeatingFuel), .dblField251)
            If fTwoSystems Then AddStandingCharge(lstStanding, GetPrimaryFuelType(pData.ElectricityTariff, pData.PrimaryHeatingFuel2), .dblField251)
            AddStandingCharge(lstStanding, strWaterFuel, .dblField251)
            If IsElectricityTariffOffPeak(pData.ElectricityTariff) Or pData.ElectricityTariff = Tariff_24 Then
                .dblField251 += GetWorksheetFuel(GetLowRateFuel(pData.ElectricityTariff)).dblStandingCharge
            End If

            .dblField252Total = .dblField252PV + .dblField252MWT + .dblField252MC
            .dblField253Total = .dblField253a + .dblField253b + .dblField253c + .dblField253d + .dblField253e + .dblField253f + .dblField253g
            .dblField254Total = .dblField254a + .dblField254b + .dblField254c + .dblField254d + .dblField254e + .dblField254f + .dblField254g
            .dblField255 = .dblField240 + .dblField241 + .dblField242 + .dblField245 + .dblField246 + .dblField247 +
                           .dblField245Summer + .dblField246Summer + .dblField247Summer +
                           .dblField342a_DHW + .dblField342b_DHW + .dblField342c_DHW + .dblField248 + .dblField249 + .dblField249MV +
                           .dblField250 + .dblField251 + .dblField252Total + .dblField253Total + .dblField254Total
        End With

        ' Section 12 factors for CalculateSAP_CO2andPE
        SetFuelFactors(GetCO2Fuel_MH_Individual(pData.PrimaryHeatingFuel), CO2.dblEmissionsMain, CO2.dblPrimaryEnergyMain)
        SetFuelFactors(GetCO2Fuel_MH_Individual(pData.PrimaryHeatingFuel2), CO2.dblEmissionsMain2, CO2.dblPrimaryEnergyMain2)
        SetFuelFactors(GetCO2Fuel_SH(strSecondaryFuel), CO2.dblEmissionsSecondary, CO2.dblPrimaryEnergySecondary)
        strWaterFuel = GetCO2Fuel_WH_Individual(pData.ElectricityTariff, pData.PrimaryHeatingFuel, pData.PrimaryHeatingFuel2,
                                                strSecondaryFuel, strType, pData.WaterHeatingFuel)
        SetFuelFactors(If(strWaterFuel = Nothing, GetCO2Fuel_MH_Individual(pData.WaterHeatingFuel), strWaterFuel), CO2.dblEmissionsWater, CO2.dblPrimaryEnergyWater)
        SetFuelFactors(Fuel_Standard, CO2.dblEmissionsWaterSummer, CO2.dblPrimaryEnergyWaterSummer)
        CO2.dblEfficiency = pCalc.dblField206
        CO2.dblEfficiency2 = pCalc.dblField207
        CO2.dblEfficiencySummer = dblWaterSummer
    End Sub

    ''' <summary>
    ''' Winter and summer efficiency of main system 1 or 2: a manufacturer's SEDBUK 2009 or 2005
    ''' value through the Appendix D conversions, the product database's boiler, or its heat pump
    ''' or micro-CHP by Appendix N; else the Table 4a/4b value (the HETAS one if approved), with a
    ''' gas or oil boiler's summer value by the Appendix D difference. A gas or oil boiler without
    ''' interlock loses 5 points (Table 4c(1)), and the control adjustment of pData is added to winter.
    ''' </summary>
    Private Function GetMainSystem(ByVal pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults, ByVal intSystem As Integer) As WorksheetSystem
        Dim objSystem As New WorksheetSystem
        Dim astrFields() As String = {"EfficiencyWinter", "EfficiencySummer"}
        Dim astrFlags() As String = {"GasOilBoiler", "Condensing", "EfficiencyWinter", "HETASEfficiency"}
        Dim aValues(3) As Object
        Dim strSelect As String = If(intSystem = 1, pData.BoilerSelect, pData.BoilerSelect2)
        Dim strFuel As String = If(intSystem = 1, pData.PrimaryHeatingFuel, pData.PrimaryHeatingFuel2)
        Dim strBoilerType As String = If(intSystem = 1, pData.BoilerType, pData.BoilerType2)
        Dim strBoilerOptions As String = If(intSystem = 1, pData.BoilerOptions, pData.BoilerOptions2)
        Dim strBurnerControl As String = If(intSystem = 1, pData.BurnerControl, pData.BurnerControl2)
        Dim lngHeatingCode As Long = If(intSystem = 1, pData.HeatingCodePrimary, pData.HeatingCodePrimary2)
        Dim lngBoilerCode As Long = If(intSystem = 1, pData.BoilerCode, pData.BoilerCode2)
        Dim dblGiven As Double = If(intSystem = 1, pData.BoilerEfficiency, pData.BoilerEfficiency2)
        Dim fHetas As Boolean = If(intSystem = 1, pData.HetasApproved, CBool(Val(pData.HetasApproved2)))
        Dim fInterlock As Boolean = If(intSystem = 1, pData.BoilerInterlock, pData.BoilerInterlock2)
        Dim strEmitter As String = If(intSystem = 1, pData.EmitterType, pData.EmitterType2)
        Dim fConverted As Boolean

        If lngHeatingCode > 0 AndAlso sqlFindFields("991 RdSAP2009-SAP_HeatingSystems", astrFlags, aValues, "HeatingCode = " & lngHeatingCode, Nothing) Then
            objSystem.fGasOilBoiler = NullToBoolean(aValues(0))
            objSystem.fCondensing = NullToBoolean(aValues(1))
            If dblGiven <= 0 Then dblGiven = NullToDouble(If(fHetas And NullToDouble(aValues(3), 0) > 0, aValues(3), aValues(2)), 0)
        Else
            objSystem.fGasOilBoiler = IsMH_Fuel_GasOil(strFuel) And IsMH_Boiler(strBoilerType & " " & strBoilerOptions)
            objSystem.fCondensing = Contains(strBoilerOptions, "Condensing") And Not Contains(strBoilerOptions, "Non-condensing")
        End If

        If strSelect = BOILER_SOURCE_MANUFACTURER Then
            fConverted = ConvertSEDBUK2009_A2WS(pData.PrimaryHeatingType, strFuel, strBoilerType, strBoilerOptions, strBurnerControl, pData.HotWaterHeatingType,
                                                dblGiven, objSystem.dblWinter, objSystem.dblSummer)
        ElseIf strSelect = BOILER_SOURCE_MANUFACTURER_2005 Then
            fConverted = ConvertSEDBUK2005_A2WS(pData.PrimaryHeatingType, strFuel, strBoilerType, strBoilerOptions, strBurnerControl, pData.HotWaterHeatingType,
                                                dblGiven, objSystem.dblWinter, objSystem.dblSummer)
        ElseIf IsBoilerEfficiencySourcePackage(strSelect) Then
            fConverted = GetPackageEfficiency(pData, pCalc, strSelect, lngBoilerCode, objSystem)
        ElseIf IsBoilerEfficiencySourceDatabase(strSelect) Then
            If IsBoilerEfficiencySourceDatabase_SolidFuel(strSelect) Then astrFields = {"Efficiency", "Efficiency"}
            fConverted = sqlFindFields(GetBoilerDatabaseTableName(strSelect), astrFields, aValues, "BoilerCode = " & lngBoilerCode, Nothing)
            objSystem.dblWinter = NullToDouble(aValues(0), 0)
            objSystem.dblSummer = NullToDouble(aValues(1), 0)
            If objSystem.dblSummer <= 0 Then objSystem.dblSummer = objSystem.dblWinter
            fConverted = fConverted And objSystem.dblWinter > 0
        ElseIf objSystem.fGasOilBoiler AndAlso
               ConvertSEDBUK2009_A2WS(pData.PrimaryHeatingType, strFuel, strBoilerType, strBoilerOptions, strBurnerControl, pData.HotWaterHeatingType,
                                      dblGiven, objSystem.dblWinter, objSystem.dblSummer) Then
            ' A Table 4b winter efficiency: summer lower by the Appendix D difference for the type.
            objSystem.dblSummer = dblGiven + objSystem.dblSummer - objSystem.dblWinter
            objSystem.dblWinter = dblGiven
            fConverted = True
        End If
        If Not fConverted Then
            objSystem.dblWinter = dblGiven
            objSystem.dblSummer = dblGiven
        End If

        ' Table 4c(4), a heat pump of Table 4a: space heating with radiators at 0.7 of its
        ' efficiency (0.75 with a load or weather compensator), with fan coils 0.85, underfloor
        ' alone or warm air 1; water heating at 0.7.
        If Contains(strBoilerType, "Heat Pump") And Not IsBoilerEfficiencySourcePackage(strSelect) Then
            objSystem.fHeatPump = True
            If IsMH_Emitter_Radiators(strEmitter) Then
                objSystem.dblWinter *= If(IsMH_CompensatorPresent(If(intSystem = 1, pData.CompensatorType, pData.CompensatorType2)), 0.75, 0.7)
            ElseIf IsMH_Emitter_FanCoil(strEmitter) Then
                objSystem.dblWinter *= 0.85
            End If
            objSystem.dblSummer *= 0.7
        End If

        ' Hot water from a combi or CPSU, with no cylinder thermostat to interlock, keeps its
        ' efficiency.
        If objSystem.fGasOilBoiler And Not fInterlock Then
            objSystem.dblWinter -= 5
            If Not (IsWH_FromCombi(pData.HotWaterHeatingType) Or IsWH_FromStorageCombi(pData.HotWaterHeatingType) Or IsWH_FromCPSU(pData.HotWaterHeatingType)) Then objSystem.dblSummer -= 5
        End If
        objSystem.dblWinter += If(intSystem = 1, pData._ControlEfficiencyAdjustment, pData._ControlEfficiencyAdjustment2)
        Return objSystem
    End Function

    ''' <summary>
    ''' Appendix N for a heat pump or micro-CHP of the product database: design heat loss (39)
    ''' x 24.2 K, plant size ratio of the maximum output to it, and at that PSR the space
    ''' efficiency, the running hours and the electricity per unit of heat. An exhaust air heat
    ''' pump is tested at up to three air flow rates: its results are weighted between the two
    ''' either side of the dwelling's flow at 0.5 air changes an hour. A heat pump's efficiencies
    ''' take the in-use factors: space heating 0.95, water heating 0.95 with an integral vessel or
    ''' a specified one that the cylinder matches (volume, heat exchanger and loss), else 0.6, at
    ''' least 100 %. Also the heating duration, service provision and vessel of the product.
    ''' False if the product or its tests are missing.
    ''' </summary>
    Private Function GetPackageEfficiency(ByVal pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults, ByVal strSelect As String,
                                          ByVal lngBoilerCode As Long, ByRef objSystem As WorksheetSystem) As Boolean
        Dim dr As SqlClient.SqlDataReader = Nothing
        Dim fHeatPump As Boolean = IsBoilerEfficiencySourceDatabase_HeatPump(strSelect)
        Dim astrSets() As String = {If(fHeatPump, "1", Nothing)}
        Dim adblTest(2) As Double
        Dim adblTest2(2) As Double
        Dim dblFraction As Double
        Dim dblFlow As Double
        Dim dblSchedule As Double
        Dim dblInUse As Double = 0.6
        Dim intSet As Integer
        Dim fFound As Boolean

        If Not sqlOpenDR(dr, GetBoilerDatabaseTableName(strSelect), Nothing, "BoilerCode = " & lngBoilerCode, Nothing, 0, 1) Then
            sqlCloseDR(dr)
            Return False
        End If
        With pCalc
            .strHeatingDuration = NullToZLS(dr("HeatingDuration"), Nothing)
            .strServiceProvision = NullToZLS(dr("ServiceProvision"), Nothing)
            .strHWVessel = NullToZLS(dr("HWVessel"), Nothing)
            .dblMaximumOutput = NullToDouble(dr(If(fHeatPump, "MaximumOutput", "CogenPowerTopOfRange")), 0)
            .dblDesignHeatLoss = .dblField39 * 24.2
            .dblPSR = If(.dblDesignHeatLoss > 0, .dblMaximumOutput * 1000 / .dblDesignHeatLoss, 0)
            objSystem.fHeatPump = fHeatPump
            objSystem.dblSummer = NullToDouble(dr("EfficiencyWaterHeating_2"), 0)
            If Not fHeatPump Then
                ' Micro-CHP tested on hot water schedules 2 (100.2 litres a day) and 3 (199.8):
                ' interpolated at the dwelling's (43).
                objSystem.dblElectricityWater = NullToDouble(dr("ElectricityUsed_2"), 0)
                If NullToDouble(dr("EfficiencyWaterHeating_3"), 0) > 0 Then
                    dblSchedule = (.dblField43 - 100.2) / 99.6
                    objSystem.dblSummer += dblSchedule * (NullToDouble(dr("EfficiencyWaterHeating_3"), 0) - objSystem.dblSummer)
                    objSystem.dblElectricityWater += dblSchedule * (NullToDouble(dr("ElectricityUsed_3"), 0) - objSystem.dblElectricityWater)
                End If
            ElseIf IsHeatPumpExhaustAir(NullToZLS(dr("HeatSource"), Nothing)) And NullToInt(dr("TotalAirFlowRates"), 0) >= 2 Then
                dblFlow = 0.5 * .dblField5 / 3.6
                intSet = If(NullToInt(dr("TotalAirFlowRates"), 0) >= 3 And dblFlow >= NullToDouble(dr("AirFlowRate_2"), 0), 2, 1)
                astrSets = {CStr(intSet), CStr(intSet + 1)}
                dblFraction = (dblFlow - NullToDouble(dr("AirFlowRate_" & intSet), 0)) /
                              (NullToDouble(dr("AirFlowRate_" & intSet + 1), 0) - NullToDouble(dr("AirFlowRate_" & intSet), 0))
                dblFraction = Max(Min(dblFraction, 1), 0)
            End If
            fFound = InterpolatePackageTests(dr, astrSets(0), .dblPSR, fHeatPump, adblTest)
            If astrSets.Length > 1 Then fFound = fFound And InterpolatePackageTests(dr, astrSets(1), .dblPSR, fHeatPump, adblTest2)
            If fHeatPump And .strHWVessel = "Integral" Then
                dblInUse = 0.95
            ElseIf fHeatPump And .strHWVessel = "Separate, specified" Then
                If If(pData.HotWaterVolume = TB_SOURCE_OTHER, pData.OtherHotWaterVolume, Val(pData.HotWaterVolume)) >= NullToDouble(dr("VesselVolume"), 0) And pData.HeatExchangerArea >= NullToDouble(dr("VesselHeatExchangerArea"), 0) And
                   If(pData.HotWaterStorageLossKnown, .dblField47, .dblField50 * .dblField51 * .dblField52) <= NullToDouble(dr("VesselHeatLoss"), 0) Then dblInUse = 0.95
            End If
            sqlCloseDR(dr)
            If Not fFound Then Return False

            For i As Integer = 0 To 2
                adblTest(i) = (1 - dblFraction) * adblTest(i) + dblFraction * adblTest2(i)
            Next
            objSystem.dblWinter = adblTest(0)
            objSystem.dblElectricity = adblTest(1)
            .dblHhp = adblTest(2)
            If objSystem.dblSummer <= 0 Then objSystem.dblSummer = objSystem.dblWinter
            If fHeatPump Then
                objSystem.dblWinter *= 0.95
                objSystem.dblSummer = Max(objSystem.dblSummer * dblInUse, 100)
            End If
        End With
        Return True
    End Function

    ''' <summary>
    ''' The space efficiency (interpolated in 1 / efficiency), the electricity per unit of heat
    ''' and the running hours at dblPSR from the product's tests of one set (columns
    ''' PlantSizeRatio_A1 to _G1 for set "1"), in the order tested; outside them the nearest
    ''' test. False if the set has no test.
    ''' </summary>
    Private Function InterpolatePackageTests(ByVal dr As SqlClient.SqlDataReader, ByVal strSet As String, ByVal dblPSR As Double,
                                             ByVal fHeatPump As Boolean, ByRef adblResult() As Double) As Boolean
        Dim lstPSR As New List(Of Double)
        Dim lstEfficiency As New List(Of Double)
        Dim lstElectricity As New List(Of Double)
        Dim lstHours As New List(Of Double)
        Dim dblFraction As Double
        Dim i As Integer
        Dim j As Integer

        For Each strLetter As String In {"A", "B", "C", "D", "E", "F", "G"}
            If NullToDouble(dr("PlantSizeRatio_" & strLetter & strSet), 0) > 0 And NullToDouble(dr("Efficiency_" & strLetter & strSet), 0) > 0 Then
                lstPSR.Add(NullToDouble(dr("PlantSizeRatio_" & strLetter & strSet), 0))
                lstEfficiency.Add(NullToDouble(dr("Efficiency_" & strLetter & strSet), 0))
                lstElectricity.Add(NullToDouble(dr("Electricity_" & strLetter & strSet), 0))
                lstHours.Add(If(fHeatPump, NullToDouble(dr("Hours_" & strLetter & strSet), 0), 0))
            End If
        Next
        If lstPSR.Count = 0 Then Return False

        ' The tested ratios either side of the PSR; outside them the nearest test.
        j = lstPSR.Count - 1
        For k As Integer = 0 To lstPSR.Count - 1
            If lstPSR(k) <= dblPSR Then i = k
        Next
        If dblPSR <= lstPSR(0) Then
            j = 0
        ElseIf i < lstPSR.Count - 1 Then
            j = i + 1
        Else
            i = j
        End If
        dblFraction = If(j > i, (dblPSR - lstPSR(i)) / (lstPSR(j) - lstPSR(i)), 0)
        adblResult(0) = 1 / ((1 - dblFraction) / lstEfficiency(i) + dblFraction / lstEfficiency(j))
        adblResult(1) = (1 - dblFraction) * lstElectricity(i) + dblFraction * lstElectricity(j)
        adblResult(2) = (1 - dblFraction) * lstHours(i) + dblFraction * lstHours(j)
        Return True
    End Function

    ''' <summary>
    ''' Price of the fuel of a space heating system: for electricity on an off-peak tariff the
    ''' Table 12a blend of the system's high-rate fraction (returned in dblHighRate, 0 for storage
    ''' heating) and the low rate; on the 24-hour tariff its price; else the fuel's price.
    ''' </summary>
    Private Function GetSpaceHeatingPrice(ByVal strTariff As String, ByVal strFuel As String, ByVal strBoilerSelect As String, ByVal lngBoilerCode As Long,
                                          ByVal strBoilerType As String, ByVal strBoilerOptions As String, ByVal pCalc As SAP2009XMLresults,
                                          ByRef dblHighRate As Double) As Double
        Dim objValue As Object = Nothing
        Dim strHeatSource As String = Nothing

        dblHighRate = 0
        If IsMH_Fuel_ElectricOffPeak(strTariff, strFuel) Then
            If IsBoilerEfficiencySourceDatabase_HeatPump(strBoilerSelect) AndAlso
               sqlFindField(GetBoilerDatabaseTableName(strBoilerSelect), "HeatSource", objValue, "BoilerCode = " & lngBoilerCode, Nothing) Then
                strHeatSource = NullToZLS(objValue, Nothing)
            End If
            ApplyOnPeakFraction(strTariff, strHeatSource, strBoilerType, strBoilerOptions, 0, 1, 0, dblHighRate)
            Return pCalc.dblFuelPriceOffPeak + dblHighRate * (pCalc.dblFuelPriceOnPeak - pCalc.dblFuelPriceOffPeak)
        ElseIf IsMH_Fuel_Electric(strFuel) Then
            Return pCalc.dblFuelPriceOnPeak
        End If
        Return GetWorksheetFuel(GetPrimaryFuelType(strTariff, strFuel)).dblPrice
    End Function

    ''' <summary>
    ''' Price of other electricity on the tariff: the share dbl7Hour (7-hour) or dbl10Hour
    ''' (10-hour) at the high rate and the rest at the low rate (Table 12a); else the tariff's
    ''' single rate.
    ''' </summary>
    Private Function GetTariffPrice(ByVal strTariff As String, ByVal pCalc As SAP2009XMLresults, ByVal dbl7Hour As Double, ByVal dbl10Hour As Double) As Double
        Dim dblHighRate As Double = If(strTariff = Tariff_7, dbl7Hour, If(strTariff = Tariff_10, dbl10Hour, 1))
        Return dblHighRate * pCalc.dblFuelPriceOnPeak + (1 - dblHighRate) * pCalc.dblFuelPriceOffPeak
    End Function

    ''' <summary>
    ''' Electricity of a combi's electric keep-hot facility (Table 3a/4f): 8.76 x its power in W
    ''' for a product database boiler where the facility is worked out so, else the table's loss.
    ''' </summary>
    Private Function GetKeepHotElectricity(ByVal pData As SAP2009Data) As Double
        Dim astrFields() As String = {"CalculateKeepHotLoss", "KeepHotLoss"}
        Dim aValues(1) As Object

        If sqlFindFields("991 RdSAP2009-SAP_KeepHotLosses", astrFields, aValues, "KeepHotFacility = " & sqlText(pData.KeepHotFacility), Nothing) Then
            If NullToBoolean(aValues(0)) And IsBoilerEfficiencySourceDatabase_Gas(pData.BoilerSelect) Then Return 8.76 * pData.KeepHotElectric
            Return NullToDouble(aValues(1), 0)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Appendix F, an electric CPSU on an off-peak tariff: the low-rate heat available Cmax =
    ''' 0.1456 Vcs (Tw - 48) from the store volume and winter operating temperature (85 °C if not
    ''' given), and for each heating month the temperature Tmin = [(39)m (93)m - Cmax + 1000
    ''' (45)m / (24 nm) - (95)m] / (39)m down to which the low-rate heat suffices; the high-rate
    ''' energy 0.024 (39)m nm (Tmin - Te) / (1 - exp(Te - Tmin)) over (45)m + (98)m is the month's
    ''' high-rate fraction, none from June to September.
    ''' </summary>
    Private Sub SetElectricCPSUHighRate(ByVal pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults)
        Dim dblVolume As Double = If(pData.HotWaterVolume = TB_SOURCE_OTHER, pData.OtherHotWaterVolume, Val(pData.HotWaterVolume))
        Dim dblTemperature As Double = If(pData.WinterOperatingTemperature > 0, pData.WinterOperatingTemperature, 85)
        Dim dblDifference As Double
        Dim dblHighRate As Double

        With pCalc
            .dblCmax = 0.1456 * dblVolume * (dblTemperature - 48)
            For T As Integer = 0 To 11
                .aTmin(T) = (.aField39(T) * .aField93(T) - .dblCmax + 1000 * .aField45(T) / (24 * .aField41(T)) - .aField95(T)) / .aField39(T)
                dblDifference = .aTmin(T) - .aField96(T)
                dblHighRate = 0.024 * .aField39(T) * .aField41(T) * If(dblDifference = 0, 1, dblDifference / (1 - Exp(-dblDifference)))
                .aOnPeakFraction(T) = If(T >= 5 And T <= 8, 0, Min(dblHighRate / (.aField45(T) + .aField98(T)), 1))
            Next
        End With
    End Sub

    ''' <summary>
    ''' (252MC) and (269MC): micro-CHP electricity (235) credited at the dwelling's own
    ''' electricity price for the 40 % used in the dwelling and the export price for the rest, and
    ''' at the factors of grid electricity it displaces.
    ''' </summary>
    Private Sub CalculateSAP_MicroCHP(ByRef pCalc As SAP2009XMLresults)
        Dim objDisplaced As WorksheetFuel = GetWorksheetFuel("Electricity (displaced from grid)")

        With pCalc
            .dblProducedPriceMC = 0.4 * .dblFuelPricePumpsAndFans + 0.6 * GetWorksheetFuel("Electricity (sold to grid)").dblPrice
            .dblSavedEmissionsMC = objDisplaced.dblEmissions
            .dblSavedPrimaryEnergyMC = objDisplaced.dblPrimaryEnergy
            .dblField252MC = .dblField235 * .dblProducedPriceMC / 100
            .dblField269MC = .dblField235 * .dblSavedEmissionsMC
            .dblField269MCPrimaryEnergy = .dblField235 * .dblSavedPrimaryEnergyMC
        End With
    End Sub

    ''' <summary>
    ''' Section 9b, 10b: heat from up to five community sources with the Table 4c(3) charging
    ''' factors and the Table 12c distribution loss, the secondary system, hot water from the
    ''' scheme or from an immersion or instantaneous heater in the dwelling, the electricity to
    ''' distribute the heat (1 % of it), the fuel costs and the factors of each source.
    ''' </summary>
    Private Sub CalculateSAP_Community(ByRef pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults, ByRef CO2 As CO2Record)
        Dim astrSource() As String = {pData.CommunityHeatingSource1, pData.CommunityHeatingSource2, pData.CommunityHeatingSource3,
                                       pData.CommunityHeatingSource4, pData.CommunityHeatingSource5}
        Dim astrFuel() As String = {pData.CommunityHeatingFuel1, pData.CommunityHeatingFuel2, pData.CommunityHeatingFuel3,
                                     pData.CommunityHeatingFuel4, pData.CommunityHeatingFuel5}
        Dim adblFraction() As Double = {pData.CommunityHeatingFraction1, pData.CommunityHeatingFraction2, pData.CommunityHeatingFraction3,
                                         pData.CommunityHeatingFraction4, pData.CommunityHeatingFraction5}
        Dim adblSpace(4) As Double
        Dim adblWater(4) As Double
        Dim adblPrice(4) As Double
        Dim objFuel As WorksheetFuel
        Dim fSecondary As Boolean = pData.SecondaryHeatingType <> Nothing And pData.SecondaryHeatingType <> "None"
        Dim strType As String = pData.HotWaterHeatingType
        Dim fWaterFromScheme As Boolean = IsWH_FromCommunityScheme(strType)
        Dim strWaterFuel As String
        Dim dblHighRate As Double
        Dim i As Integer

        If adblFraction.Sum() = 0 Then adblFraction(0) = 1
        With pCalc
            ._strHeatSource = pData.CommunityHeatingSource1
            .dblField301 = If(fSecondary, GetSecondaryFractionTable11(pData), 0)
            .dblField302 = 1 - .dblField301
            .dblField303a = adblFraction(0) : .dblField303b = adblFraction(1) : .dblField303c = adblFraction(2)
            .dblField303d = adblFraction(3) : .dblField303e = adblFraction(4)
            .dblField304a = .dblField302 * .dblField303a : .dblField304b = .dblField302 * .dblField303b
            .dblField304c = .dblField302 * .dblField303c : .dblField304d = .dblField302 * .dblField303d
            .dblField304e = .dblField302 * .dblField303e
            GetChargingFactors(pData.CommunityHeatingControlType, .dblField305, .dblField305a)
            .dblField306 = GetDistributionLossFactor(pData.MainsDistributionLossFactor, pData.MainsDistributionType)
            For i = 0 To 4
                adblSpace(i) = .dblField98 * .dblField302 * adblFraction(i) * .dblField305 * .dblField306
                If fWaterFromScheme Then adblWater(i) = .dblField64 * adblFraction(i) * .dblField305a * .dblField306
            Next
            .dblField307a = adblSpace(0) : .dblField307b = adblSpace(1) : .dblField307c = adblSpace(2)
            .dblField307d = adblSpace(3) : .dblField307e = adblSpace(4)
            .dblField310a = adblWater(0) : .dblField310b = adblWater(1) : .dblField310c = adblWater(2)
            .dblField310d = adblWater(3) : .dblField310e = adblWater(4)
            If .dblField301 > 0 Then
                .dblField308 = GetMainEfficiency(pData.GasFireEfficiency, pData.HeatingCodeSecondary)
                If .dblField308 = 0 And IsMH_Fuel_Electric(pData.SecondaryHeatingType) Then .dblField308 = 100
                .dblField309 = If(.dblField308 > 0, .dblField98 * .dblField301 * 100 / .dblField308, 0)
            End If
            ' (311), (312) hot water from an immersion or instantaneous heater in the dwelling
            If Not fWaterFromScheme And Not IsWH_CommunityHotWaterOnly(strType) Then
                .dblField311 = 100
                .dblField312 = .dblField64 * 100 / .dblField311
            End If
            .dblField313 = 0.01 * (adblSpace.Sum() + adblWater.Sum())
            .dblField314 = .dblField209
            .dblField315 = .dblField221
            .dblField330a = .dblField230a
            .dblField330b = .dblField230b
            .dblField330g = .dblField230g
            .dblField331 = .dblField330a + .dblField330b + .dblField330g
            .dblField332 = .dblField232

            ' (340) to (342) costs at the heat price of each source's fuel, (341) the secondary's
            For i = 0 To 4
                If adblFraction(i) > 0 Then
                    objFuel = GetWorksheetFuel(GetFuel_MH_Community(pData.ElectricityTariff, astrFuel(i)))
                    adblPrice(i) = objFuel.dblPrice
                    SetCommunitySourceFactors(CO2, i, objFuel)
                End If
            Next
            .dblFuelPriceMH_CHP = adblPrice(0) : .dblFuelPriceDHW_CHP = adblPrice(0)
            .dblFuelPriceMH_C2 = adblPrice(1) : .dblFuelPriceDHW_C2 = adblPrice(1)
            .dblFuelPriceMH_C3 = adblPrice(2) : .dblFuelPriceDHW_C3 = adblPrice(2)
            .dblFuelPriceMH_C4 = adblPrice(3) : .dblFuelPriceDHW_C4 = adblPrice(3)
            .dblFuelPriceMH_C5 = adblPrice(4) : .dblFuelPriceDHW_C5 = adblPrice(4)
            .dblField340a = .dblField307a * adblPrice(0) / 100 : .dblField340b = .dblField307b * adblPrice(1) / 100
            .dblField340c = .dblField307c * adblPrice(2) / 100 : .dblField340d = .dblField307d * adblPrice(3) / 100
            .dblField340e = .dblField307e * adblPrice(4) / 100
            .dblField342a = .dblField310a * adblPrice(0) / 100 : .dblField342b = .dblField310b * adblPrice(1) / 100
            .dblField342c = .dblField310c * adblPrice(2) / 100 : .dblField342d = .dblField310d * adblPrice(3) / 100
            .dblField342e = .dblField310e * adblPrice(4) / 100
            .dblFuelPriceSH = GetSpaceHeatingPrice(pData.ElectricityTariff, pData.SecondaryHeatingType, Nothing, 0, "Electric room htrs", Nothing, pCalc, dblHighRate)
            .dblField341 = .dblField309 * .dblFuelPriceSH / 100

            ' (343) to (347) the immersion's Table 13 high-rate split, or the instantaneous heater
            strWaterFuel = GetWaterFuelType(pData.ElectricityTariff, Nothing, Nothing, Nothing, strType, pData.ElectricImmersionOffPeak)
            .dblFuelPriceDHW = GetWorksheetFuel(strWaterFuel).dblPrice
            If IsWH_ElectricImmersion(strType) And (strWaterFuel = Fuel_7L Or strWaterFuel = Fuel_10L) Then
                .dblField343 = GetOffPeakFraction(strType, strWaterFuel, .dblField50, .dblField42)
                .dblField344 = 1 - .dblField343
                .dblField345 = .dblField312 * .dblField343 * .dblFuelPriceOnPeak / 100
                .dblField346 = .dblField312 * .dblField344 * .dblFuelPriceOffPeak / 100
            Else
                .dblField347 = .dblField312 * .dblFuelPriceDHW / 100
            End If
            If IsWH_CommunityHotWaterOnly(strType) Then CalculateSAP_CommunityHotWater(pData, pCalc, CO2)

            .dblField348 = .dblField315 * .dblFuelPriceCooling / 100
            .dblField349MV = .dblField330a * .dblFuelPriceMV / 100
            .dblField349 = (.dblField331 - .dblField330a) * .dblFuelPricePumpsAndFans / 100
            .dblField350 = .dblField332 * .dblFuelPricePumpsAndFans / 100
            .dblField351 = GetWorksheetFuel(GetFuel_MH_Community(pData.ElectricityTariff, pData.CommunityHeatingFuel1)).dblStandingCharge
            If IsElectricityTariffOffPeak(pData.ElectricityTariff) Then .dblField351 += GetWorksheetFuel(GetLowRateFuel(pData.ElectricityTariff)).dblStandingCharge
            .dblField352Total = .dblField352PV + .dblField352MWT
            .dblField353Total = .dblField353a + .dblField353b + .dblField353c + .dblField353d + .dblField353e + .dblField353f + .dblField353g
            .dblField354Total = .dblField354a + .dblField354b + .dblField354c + .dblField354d + .dblField354e + .dblField354f + .dblField354g
            .dblField355 = .dblField340a + .dblField340b + .dblField340c + .dblField340d + .dblField340e + .dblField341 +
                           .dblField342a + .dblField342b + .dblField342c + .dblField342d + .dblField342e +
                           .dblField342a_DHW + .dblField342b_DHW + .dblField342c_DHW + .dblField345 + .dblField346 + .dblField347 +
                           .dblField348 + .dblField349 + .dblField349MV + .dblField350 + .dblField351 +
                           .dblField352Total + .dblField353Total + .dblField354Total
            .dblField255 = .dblField355
        End With

        ' Section 12 factors: CHP electricity credited at the displaced grid factor, distribution
        ' and the dwelling's electricity at the grid factor.
        objFuel = GetWorksheetFuel("Electricity (displaced from grid)")
        CO2.dblEmissionsCHPelectricityGenerated = objFuel.dblEmissions
        CO2.dblPrimaryEnergyCHPelectricity = objFuel.dblPrimaryEnergy
        CO2.dblEmissionsCHPelectricityDistribution = pCalc.dblEmissionsElectricity
        SetFuelFactors(GetCO2Fuel_SH(pData.SecondaryHeatingType), CO2.dblEmissionsSecondary, CO2.dblPrimaryEnergySecondary)
    End Sub

    ''' <summary>
    ''' The price and CO2 and primary energy factors of community heat source i (0 to 4) for the
    ''' space and water heating of CalculateSAP_CO2andPE; the first stands for CHP too.
    ''' </summary>
    Private Sub SetCommunitySourceFactors(ByRef CO2 As CO2Record, ByVal i As Integer, ByVal objFuel As WorksheetFuel)
        Select Case i
            Case 0
                CO2.dblEmissions_C1 = objFuel.dblEmissions : CO2.dblPrimaryEnergy_C1 = objFuel.dblPrimaryEnergy
                CO2.dblEmissionsMH_CHP = objFuel.dblEmissions : CO2.dblPrimaryEnergyMH_CHP = objFuel.dblPrimaryEnergy
                CO2.dblEmissionsDHW_CHP = objFuel.dblEmissions : CO2.dblPrimaryEnergyDHW_CHP = objFuel.dblPrimaryEnergy
            Case 1
                CO2.dblEmissions_C2 = objFuel.dblEmissions : CO2.dblPrimaryEnergy_C2 = objFuel.dblPrimaryEnergy
            Case 2
                CO2.dblEmissions_C3 = objFuel.dblEmissions : CO2.dblPrimaryEnergy_C3 = objFuel.dblPrimaryEnergy
            Case 3
                CO2.dblEmissions_C4 = objFuel.dblEmissions : CO2.dblPrimaryEnergy_C4 = objFuel.dblPrimaryEnergy
            Case 4
                CO2.dblEmissions_C5 = objFuel.dblEmissions : CO2.dblPrimaryEnergy_C5 = objFuel.dblPrimaryEnergy
        End Select
    End Sub

    ''' <summary>
    ''' Community hot water only beside individual space heating: the fuel factors and prices of
    ''' its one or two sources (the first in slot a if it is CHP, else in slot b), the heat and
    ''' CO2 of CalculateSAP_DHWonly and the costs (342)_DHW.
    ''' </summary>
    Private Sub CalculateSAP_CommunityHotWater(ByRef pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults, ByRef CO2 As CO2Record)
        Dim objFuel1 As WorksheetFuel = GetWorksheetFuel(GetFuel_MH_Community(pData.ElectricityTariff, pData.DHWonlyFuel))
        Dim objFuel2 As WorksheetFuel = GetWorksheetFuel(GetFuel_MH_Community(pData.ElectricityTariff, pData.DHWonlyFuel2))
        Dim objDisplaced As WorksheetFuel = GetWorksheetFuel("Electricity (displaced from grid)")

        With pCalc
            If pData.DHWonlySource = HeatSource_CHP Then
                .dblFuelPriceHWO_CHP = objFuel1.dblPrice : .dblFuelPriceHWO_C2 = objFuel2.dblPrice
                CO2.dblEmissionsHWO_CHP = objFuel1.dblEmissions : CO2.dblPrimaryEnergyHWO_CHP = objFuel1.dblPrimaryEnergy
                CO2.dblEmissionsHWO_C2 = objFuel2.dblEmissions : CO2.dblPrimaryEnergyHWO_C2 = objFuel2.dblPrimaryEnergy
            Else
                .dblFuelPriceHWO_C2 = objFuel1.dblPrice : .dblFuelPriceHWO_C3 = objFuel2.dblPrice
                CO2.dblEmissionsHWO_C2 = objFuel1.dblEmissions : CO2.dblPrimaryEnergyHWO_C2 = objFuel1.dblPrimaryEnergy
                CO2.dblEmissionsHWO_C3 = objFuel2.dblEmissions : CO2.dblPrimaryEnergyHWO_C3 = objFuel2.dblPrimaryEnergy
            End If
            CO2.dblEmissionsCHPelectricityGenerated = objDisplaced.dblEmissions
            CO2.dblPrimaryEnergyCHPelectricity = objDisplaced.dblPrimaryEnergy
            .dblField365Factor_DHW = CO2.dblEmissionsHWO_CHP : .dblField365PrimaryFactor_DHW = CO2.dblPrimaryEnergyHWO_CHP
            .dblField366Factor_DHW = objDisplaced.dblEmissions : .dblField366PrimaryFactor_DHW = objDisplaced.dblPrimaryEnergy
            .dblField368Factor_DHW = CO2.dblEmissionsHWO_C2 : .dblField368PrimaryFactor_DHW = CO2.dblPrimaryEnergyHWO_C2
            .dblField369Factor_DHW = CO2.dblEmissionsHWO_C3 : .dblField369PrimaryFactor_DHW = CO2.dblPrimaryEnergyHWO_C3
            .dblField372Factor_DHW = .dblEmissionsElectricity : .dblField372PrimaryFactor_DHW = .dblPrimaryEnergyElectricity

            If Not CalculateSAP_DHWonly(pData, pCalc, CO2) Then
                strErrorMessage = "No distribution loss factor for the community hot water"
                strErrorFieldName = "DHWonlyMainsDistributionType"
                strErrorValue = pData.DHWonlyMainsDistributionType
                lngErrorPageIndex = -1
                fOkToContinue = False
            End If
            .dblField342a_DHW = .dblField310a_DHW * .dblFuelPriceHWO_CHP / 100
            .dblField342b_DHW = .dblField310b_DHW * .dblFuelPriceHWO_C2 / 100
            .dblField342c_DHW = .dblField310c_DHW * .dblFuelPriceHWO_C3 / 100
        End With
    End Sub

    ''' <summary>
    ''' Table 4c(3) factors of the community heating control for space heating (flat rate charging
    ''' 1.10 without thermostatic control, else 1.05; charging linked to use 1.05 without TRVs,
    ''' else 1.0) and for water heating (flat rate 1.05, else 1.0).
    ''' </summary>
    Private Sub GetChargingFactors(ByVal strControlType As String, ByRef dblSpace As Double, ByRef dblWater As Double)
        If Contains(strControlType, "Flat rate") Then
            dblSpace = If(Contains(strControlType, "no thermostatic") Or Contains(strControlType, "no room thermostat"), 1.1, 1.05)
            dblWater = 1.05
        Else
            dblSpace = If(Contains(strControlType, "TRVs"), 1, 1.05)
            dblWater = 1
        End If
    End Sub

    ''' <summary>
    ''' Table 12c distribution loss factor: the value given, else the table's by the type of
    ''' mains distribution (its Unknown row if the type is not listed).
    ''' </summary>
    Private Function GetDistributionLossFactor(ByVal dblGiven As Double, ByVal strDistributionType As String) As Double
        Dim objValue As Object = Nothing

        If dblGiven > 0 Then Return dblGiven
        If sqlFindField("SAP_DistributionLossFactors", "Factor", objValue, "MainsDistributionType = " & sqlText(strDistributionType), Nothing) OrElse
           sqlFindField("SAP_DistributionLossFactors", "Factor", objValue, "MainsDistributionType = " & sqlText(DistributionLossSource_Unknown), Nothing) Then
            Return NullToDouble(objValue, 1)
        End If
        Return 1
    End Function

    ''' <summary>
    ''' (230a) to (230e), (230g): mechanical ventilation fans (in-use SFP x 1.22 V), warm air fans
    ''' 0.6 V (none with balanced ventilation), central heating pump 130 and oil pump 100 kWh
    ''' (x 1.3 without a room thermostat), 45 kWh a fan-assisted flue, solar water heating pump 75
    ''' (Table 4f); the dwelling of a community scheme has no pump or flue of its own.
    ''' </summary>
    Private Sub CalculateSAP_PumpsAndFans(ByVal pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults, ByVal fCommunity As Boolean)
        Dim fTwoSystems As Boolean = Not fCommunity And IsMH_TwoHeatingSystems(pData.NoOfHeatingSystems)
        Dim dblThermostat As Double = If(HasRoomThermostat(pData.HeatingSystemControlType), 1, 1.3)

        With pCalc
            If IsMEV(pData.VentilationType) Or pData.VentilationType = "Positive input (from outside)" Then
                .dblField230a = GetMVFanPower(pData) * 1.22 * .dblField5
            End If
            If (pData.WarmAirPresent Or (fTwoSystems And pData.WarmAirPresent2)) And Not IsMEVbalanced(pData.VentilationType) Then
                .dblField230b = 0.6 * .dblField5
            End If
            If Not fCommunity Then
                If IsMH_PumpPresent(pData.PumpType) Or (fTwoSystems And IsMH_PumpPresent(pData.PumpType2)) Then .dblField230c = 130 * dblThermostat
                If IsMH_OilPumpPresent(pData.OilPumpType) Or (fTwoSystems And IsMH_OilPumpPresent(pData.OilPumpType2)) Then .dblField230d = 100 * dblThermostat
                .dblField230e = If(pData.FanAssistedPresent, 45, 0) + If(fTwoSystems And pData.FanAssistedPresent2, 45, 0)
            End If
            .dblField230g = If(pData.SolarHeatingPresent And Not pData.SolarHeatingHeatPumpPresent, 75, 0)
            .dblField231 = .dblField230a + .dblField230b + .dblField230c + .dblField230d + .dblField230e + .dblField230g
        End With
    End Sub

    ''' <summary>
    ''' True for a Table 4e control with a room thermostat (or temperature zone control).
    ''' </summary>
    Private Function HasRoomThermostat(ByVal strControlType As String) As Boolean
        Return (Contains(strControlType, "room thermostat") And Not Contains(strControlType, "no room thermostat")) Or Contains(strControlType, "zone control")
    End Function

    ''' <summary>
    ''' Section 11: (256) deflator, (257) energy cost factor, (258) SAP value, the rating (at
    ''' least 1) and band, and the results that go back to SAP2009Data.
    ''' </summary>
    Private Sub CalculateSAP_Rating(ByRef pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults)
        With pCalc
            .dblField256 = dblEnergyCostDeflator
            .dblField257 = .dblField255 * .dblField256 / (.dblField4 + 45)
            If .dblField257 >= 3.5 Then
                .dblField258 = 117 - 121 * Log10(.dblField257)
            Else
                .dblField258 = 100 - 13.95 * .dblField257
            End If
            .intField258adjusted = CInt(Max(Round(.dblField258, MidpointRounding.AwayFromZero), MINIMUM_SAP))
            If IsMH_Community(pData.PrimaryHeatingType) Then
                .dblField356 = .dblField256 : .dblField357 = .dblField257 : .dblField358 = .dblField258
                .intField358adjusted = .intField258adjusted
            End If
            .SAPValue = .dblField258
            .SAPrating = .intField258adjusted
            .SAPBand = GetSAPBand(.SAPrating)
            .EnergyCost = .dblField255
            .EnergyCostM2 = .dblField255 / .dblField4
            .FEErating = .dblField109
            .WHRHSH = .dblField98
        End With
    End Sub

    ''' <summary>
    ''' The Table 12 row of a fuel in the price table in use; zeros if the fuel has none.
    ''' </summary>
    Private Function GetWorksheetFuel(ByVal strFuel As String) As WorksheetFuel
        Dim objFuel As New WorksheetFuel
        Dim astrFields() As String = {strFieldNameUnitPrice, strFieldNameAdditionalPrice, strFieldNameCO2Emissions, "PrimaryEnergyFactor"}
        Dim aValues(3) As Object

        If strFuel <> Nothing AndAlso sqlFindFields(strTableNameFuelPrices, astrFields, aValues, "FuelType = " & sqlText(strFuel), Nothing) Then
            objFuel.dblPrice = NullToDouble(aValues(0), 0)
            objFuel.dblStandingCharge = NullToDouble(aValues(1), 0)
            objFuel.dblEmissions = NullToDouble(aValues(2), 0)
            objFuel.dblPrimaryEnergy = NullToDouble(aValues(3), 0)
        End If
        Return objFuel
    End Function

    ''' <summary>
    ''' The CO2 and primary energy factors of a fuel into dblEmissions and dblPrimaryEnergy.
    ''' </summary>
    Private Sub SetFuelFactors(ByVal strFuel As String, ByRef dblEmissions As Double, ByRef dblPrimaryEnergy As Double)
        Dim objFuel As WorksheetFuel = GetWorksheetFuel(strFuel)
        dblEmissions = objFuel.dblEmissions
        dblPrimaryEnergy = objFuel.dblPrimaryEnergy
    End Sub

    Private Function GetHighRateFuel(ByVal strTariff As String) As String
        If strTariff = Tariff_7 Then Return Fuel_7H
        If strTariff = Tariff_10 Then Return Fuel_10H
        If strTariff = Tariff_24 Then Return Fuel_24
        Return Fuel_Standard
    End Function

    Private Function GetLowRateFuel(ByVal strTariff As String) As String
        If strTariff = Tariff_7 Then Return Fuel_7L
        If strTariff = Tariff_10 Then Return Fuel_10L
        If strTariff = Tariff_24 Then Return Fuel_24
        Return Fuel_Standard
    End Function

    ''' <summary>
    ''' Adds the standing charge of a fuel other than electricity to dblTotal once, however many
    ''' uses share the fuel.
    ''' </summary>
    Private Sub AddStandingCharge(ByVal lstFuels As List(Of String), ByVal strFuel As String, ByRef dblTotal As Double)
        If strFuel = Nothing OrElse IsMH_Fuel_Electric(strFuel) OrElse lstFuels.Contains(strFuel) Then Exit Sub
        lstFuels.Add(strFuel)
        dblTotal += GetWorksheetFuel(strFuel).dblStandingCharge
    End Sub

    ''' <summary>
    ''' An efficiency as given, or the Table 4a/4b winter efficiency of the heating code.
    ''' </summary>
    Private Function GetMainEfficiency(ByVal dblGiven As Double, ByVal lngHeatingCode As Long) As Double
        Dim objValue As Object = Nothing

        If dblGiven > 0 Then Return dblGiven
        If lngHeatingCode > 0 AndAlso sqlFindField("991 RdSAP2009-SAP_HeatingSystems", "EfficiencyWinter", objValue, "HeatingCode = " & lngHeatingCode, Nothing) Then
            Return NullToDouble(objValue, 0)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Table 11 fraction of space heat from the secondary system by the main system: electric
    ''' storage heaters 0.15 (fan or integrated storage/direct-acting 0.10), electric room heaters
    ''' 0.20, any other system (and community heating) 0.10.
    ''' </summary>
    Private Function GetSecondaryFractionTable11(ByVal pData As SAP2009Data) As Double
        If IsMH_Individual(pData.PrimaryHeatingType) Then
            If Contains(pData.BoilerType, "Storage") Then
                If Contains(pData.BoilerOptions, "Fan") Or Contains(pData.BoilerOptions, "Integrated") Then Return 0.1
                Return 0.15
            End If
            If Contains(pData.BoilerType, "Electric room htrs") Then Return 0.2
        End If
        Return 0.1
    End Function

    ''' <summary>
    ''' (209) seasonal energy efficiency ratio of fixed air conditioning: its energy efficiency
    ''' ratio (the value given, else Table 10c by energy label class) times 1.35 for a variable
    ''' speed compressor, else 1.25 for on/off control.
    ''' </summary>
    Private Function GetCoolingEER(ByVal pData As SAP2009Data) As Double
        Dim dblFactor As Double = If(pData.ACControlType = "Variable speed compressor", 1.35, 1.25)

        If pData.ACEERKnown And pData.ACEERValue > 0 Then Return pData.ACEERValue * dblFactor
        Select Case pData.ACEnergyLabelClass
            Case "A" : Return 3.2 * dblFactor
            Case "B" : Return 3.0 * dblFactor
            Case "C" : Return 2.8 * dblFactor
            Case "D" : Return 2.6 * dblFactor
            Case "E" : Return 2.4 * dblFactor
            Case "F" : Return 2.2 * dblFactor
            Case "G" : Return 2.0 * dblFactor
            Case Else : Return 2.5 * dblFactor
        End Select
    End Function

#End Region

End Class
