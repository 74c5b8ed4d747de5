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
    ''' Sections 9a or 9b, 10, 11, 12 and 13 from the space and water heating requirements, and the
    ''' ratings written back to pData (RHI: the heat demand; FEE: the fabric energy efficiency).
    ''' </summary>
    Private Sub CalculateSAP_EnergyRequirements(ByRef pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults, ByRef CO2 As CO2Record,
                                                ByVal objControl As WorksheetControls, ByVal intCalculationType As sapCalculationType)
        Dim objElectricity As WorksheetFuel
        Dim objHighRate As WorksheetFuel
        Dim fCommunity As Boolean = IsMH_Community(pData.PrimaryHeatingType)

        strTableNameFuelPrices = "991 RdSAP2009-Product_FuelPrices"
        strFieldNameUnitPrice = If(UseLatestFuelPrices, "UnitPriceLatest", "UnitPrice")
        strFieldNameAdditionalPrice = If(UseLatestFuelPrices, "AdditionalPriceLatest", "AdditionalPrice")
        strFieldNameCO2Emissions = "CO2Emissions"

        ' Electricity for pumps, fans, lighting and cooling: standard tariff, or the high rate of
        ' an off-peak tariff.
        objElectricity = GetWorksheetFuel(Fuel_Standard)
        objHighRate = GetWorksheetFuel(GetHighRateFuel(pData.ElectricityTariff))
        With pCalc
            .dblEmissionsElectricity = objElectricity.dblEmissions
            .dblPrimaryEnergyElectricity = objElectricity.dblPrimaryEnergy
            .dblEmissionsCooling = objElectricity.dblEmissions
            .dblPrimaryEnergyCooling = objElectricity.dblPrimaryEnergy
            .dblFuelPricePumpsAndFans = objHighRate.dblPrice
            .dblFuelPriceMV = objHighRate.dblPrice
            .dblFuelPriceCooling = objHighRate.dblPrice
            .dblFuelPriceOnPeak = objHighRate.dblPrice
            .dblFuelPriceOffPeak = GetWorksheetFuel(GetLowRateFuel(pData.ElectricityTariff)).dblPrice
            .dblLightingEnergy = .aEL.Sum()
            .dblField232 = .dblLightingEnergy
            .dblField209 = GetCoolingEER(pData)
            .dblField221 = 0
            For T As Integer = 0 To 11
                If .dblField209 > 0 Then .aField221(T) = .aField107(T) / .dblField209
                .dblField221 += .aField221(T)
            Next
        End With

        CalculateSAP_PumpsAndFans(pData, pCalc)
        CalculateSAP_PV(pData, pCalc, CO2, fCommunity)
        CalculateSAP_MWT(pData, pCalc, CO2, fCommunity)
        CalculateSAP_HE(pData, pCalc, CO2, fCommunity)
        CalculateSAP_NT(pData, pCalc, fCommunity)

        If fCommunity Then
            CalculateSAP_Community(pData, pCalc, CO2)
        Else
            CalculateSAP_Individual(pData, pCalc, CO2, objControl)
        End If

        CalculateSAP_CO2andPE(pData, pCalc, CO2)
        CalculateSAP_Rating(pData, pCalc, intCalculationType)
    End Sub

    ''' <summary>
    ''' Section 9a, 10a: fractions, efficiencies and monthly fuel of main systems 1 and 2, the
    ''' secondary system and the water heater, with the fuel costs and standing charges.
    ''' </summary>
    Private Sub CalculateSAP_Individual(ByRef pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults, ByRef CO2 As CO2Record,
                                        ByVal objControl As WorksheetControls)
        Dim objMain As WorksheetFuel
        Dim objMain2 As WorksheetFuel
        Dim objSecondary As WorksheetFuel
        Dim objWater As WorksheetFuel
        Dim objSummer As WorksheetFuel
        Dim strWaterFuel As String
        Dim fSecondary As Boolean = pData.SecondaryHeatingType <> Nothing And pData.SecondaryHeatingType <> "None"
        Dim fTwoSystems As Boolean = IsMH_TwoHeatingSystems(pData.NoOfHeatingSystems)
        Dim dblWaterWinter As Double
        Dim dblWaterSummer As Double
        Dim dblSpace As Double
        Dim dblOffPeakFraction As Double
        Dim fWaterFromMain As Boolean = IsWH_FromMainHeatingSystem(pData.HotWaterHeatingType)
        Dim lstStanding As New List(Of String)

        objMain = GetWorksheetFuel(GetPrimaryFuelType(pData.ElectricityTariff, pData.PrimaryHeatingFuel))
        objMain2 = GetWorksheetFuel(GetPrimaryFuelType(pData.ElectricityTariff, pData.PrimaryHeatingFuel2))
        objSecondary = GetWorksheetFuel(GetSecondaryFuelType(pData.ElectricityTariff, pData.SecondaryHeatingType))
        strWaterFuel = GetWaterFuelType(pData.ElectricityTariff, GetPrimaryFuelType(pData.ElectricityTariff, pData.PrimaryHeatingFuel),
                                        GetPrimaryFuelType(pData.ElectricityTariff, pData.PrimaryHeatingFuel2),
                                        GetSecondaryFuelType(pData.ElectricityTariff, pData.SecondaryHeatingType),
                                        pData.HotWaterHeatingType, pData.ElectricImmersionOffPeak)
        objWater = GetWorksheetFuel(strWaterFuel)
        objSummer = GetWorksheetFuel(Fuel_Standard)

        With pCalc
            ' Electric main heating is priced by its tariff: the low rate, or the Table 12a split.
            .dblFuelPriceMH = objMain.dblPrice
            If IsMH_Fuel_ElectricOffPeak(pData.ElectricityTariff, pData.PrimaryHeatingFuel) Then
                .dblFuelPriceMH = .dblFuelPriceOffPeak
                ApplyOnPeakFraction(pData.ElectricityTariff, Nothing, pData.BoilerType, pData.BoilerOptions,
                                    .dblFuelPriceOffPeak, .dblFuelPriceOnPeak, 0, .dblFuelPriceMH)
                pCalc._fOffPeak = True
            ElseIf IsMH_Fuel_Electric(pData.PrimaryHeatingFuel) Then
                .dblFuelPriceMH = GetWorksheetFuel(If(pData.ElectricityTariff = Tariff_24, Fuel_24, Fuel_Standard)).dblPrice
            End If
            .dblFuelPriceMH2 = If(IsMH_Fuel_Electric(pData.PrimaryHeatingFuel2), .dblFuelPriceMH, objMain2.dblPrice)
            .dblFuelPriceSH = If(IsMH_Fuel_Electric(pData.SecondaryHeatingType), .dblFuelPriceOnPeak, objSecondary.dblPrice)
            .dblFuelPriceDHW = objWater.dblPrice
            .dblFuelPriceDHWSummer = objSummer.dblPrice

            ' (201) to (205) fractions
            .dblField201 = If(fSecondary, GetSecondaryFractionTable11(pData, pCalc), 0)
            .dblField202 = 1 - .dblField201
            .dblField203 = If(fTwoSystems, pData.BoilerFraction2, 0)
            .dblField204 = .dblField202 * (1 - .dblField203)
            .dblField205 = .dblField202 * .dblField203

            ' (206) to (208) efficiencies, with the Table 4c adjustment for a boiler without interlock
            .dblField206 = GetMainEfficiency(pData.BoilerEfficiency, pData.HeatingCodePrimary) + pData._ControlEfficiencyAdjustment
            .dblField207 = If(fTwoSystems, GetMainEfficiency(pData.BoilerEfficiency2, pData.HeatingCodePrimary2) + pData._ControlEfficiencyAdjustment2, 0)
            .intField208 = If(fSecondary, CInt(GetMainEfficiency(pData.GasFireEfficiency, pData.HeatingCodeSecondary)), 0)
            ._fGasOilBoiler = IsMH_Fuel_GasOil(pData.PrimaryHeatingFuel) And IsMH_Boiler(pData.BoilerType & " " & pData.BoilerOptions)
            ._fGasOilBoiler2 = fTwoSystems And IsMH_Fuel_GasOil(pData.PrimaryHeatingFuel2)
            ._fReductionNoInterlock = ._fGasOilBoiler And Not pData.BoilerInterlock
            If ._fReductionNoInterlock Then .dblField206 -= 5
            ._fCondensing = Contains(pData.BoilerOptions, "Condensing") Or Contains(pData.BoilerType, "condensing")
            ._fCondensing2 = Contains(pData.BoilerOptions2, "Condensing") Or Contains(pData.BoilerType2, "condensing")
            ._fCylinderStatPossible = .dblField47 > 0 And Not pData.CylinderStatPresent
            ._dblResponsiveness = objControl.dblResponsiveness
            ._dblResponsiveness2 = objControl.dblResponsiveness2

            ' (216) water heater efficiency, winter and summer
            If fWaterFromMain Then
                dblWaterWinter = If(IsWH_From2ndHeatingSystem(pData.HotWaterHeatingType), .dblField207, .dblField206)
                dblWaterSummer = If(IsWH_From2ndHeatingSystem(pData.HotWaterHeatingType), pData.BoilerEfficiencySummer2, pData.BoilerEfficiencySummer)
                If dblWaterSummer <= 0 Then dblWaterSummer = dblWaterWinter
                If ._fReductionNoInterlock And Not IsWH_From2ndHeatingSystem(pData.HotWaterHeatingType) Then dblWaterSummer -= 5
            ElseIf IsWH_FromSecondaryHeating(pData.HotWaterHeatingType) Or IsWH_FromGasBackBoilerSecondary(pData.HotWaterHeatingType) Then
                dblWaterWinter = .intField208
                dblWaterSummer = .intField208
            ElseIf IsMH_Fuel_Electric(strWaterFuel) Then
                dblWaterWinter = 100
                dblWaterSummer = 100
            Else
                dblWaterWinter = GetMainEfficiency(0, pData.HeatingCodeWater)
                dblWaterSummer = dblWaterWinter
            End If
            .dblField216 = dblWaterWinter
            .dblField216Summer = dblWaterSummer

            ' FGHRS savings go into (64) before the water heating fuel is worked out.
            If pData.FGHRSPresent1 Then CalculateSAP_FGHRS(pData, pCalc)

            .dblField211 = 0 : .dblField213 = 0 : .dblField215 = 0 : .dblField219 = 0 : .dblField219Summer = 0
            For T As Integer = 0 To 11
                If .dblField206 > 0 Then .aField211(T) = .aField98(T) * .dblField204 * 100 / .dblField206
                If .dblField207 > 0 Then .aField213(T) = .aField98(T) * .dblField205 * 100 / .dblField207
                If .intField208 > 0 Then .aField215(T) = .aField98(T) * .dblField201 * 100 / .intField208
                ' (217) a boiler heating space and water: the monthly blend of winter and summer
                dblSpace = .aField98(T) * If(IsWH_From2ndHeatingSystem(pData.HotWaterHeatingType), .dblField205, .dblField204)
                If fWaterFromMain And .aField64Winter(T) + dblSpace > 0 And dblWaterWinter > 0 And dblWaterSummer > 0 Then
                    .aField217(T) = (dblSpace + .aField64Winter(T)) / (dblSpace / dblWaterWinter + .aField64Winter(T) / dblWaterSummer)
                Else
                    .aField217(T) = dblWaterWinter
                End If
                .aField217Summer(T) = 100
                If .aField217(T) > 0 Then .aField219(T) = .aField64Winter(T) * 100 / .aField217(T)
                .aField219Summer(T) = .aField64Summer(T)
                .dblField211 += .aField211(T)
                .dblField213 += .aField213(T)
                .dblField215 += .aField215(T)
                .dblField219 += .aField219(T)
                .dblField219Summer += .aField219Summer(T)
            Next
            ._dblEspace = .dblField211
            ._dblEwater = .dblField219

            ' (240) to (255) fuel costs; an off-peak immersion splits (219) by its Table 13 fraction.
            .dblField240 = .dblField211 * .dblFuelPriceMH / 100
            .dblField241 = .dblField213 * .dblFuelPriceMH2 / 100
            .dblField242 = .dblField215 * .dblFuelPriceSH / 100
            If strWaterFuel = Fuel_7L Or strWaterFuel = Fuel_10L Then
                dblOffPeakFraction = GetOffPeakFraction(pData.HotWaterHeatingType, strWaterFuel, .dblField47, .dblField42, pData.BoilerOptions)
                .dblField243 = 1 - dblOffPeakFraction
                .dblField244 = dblOffPeakFraction
                .dblField245 = .dblField219 * .dblField243 * .dblFuelPriceOnPeak / 100
                .dblField246 = .dblField219 * .dblField244 * .dblFuelPriceOffPeak / 100
            Else
                .dblField247 = .dblField219 * .dblFuelPriceDHW / 100
            End If
            If pData.SummerImmersionPresent And IsElectricityTariffOffPeak(pData.ElectricityTariff) Then
                dblOffPeakFraction = GetOffPeakFractionSummer(pData.ElectricityTariff, pData.SummerImmersionType, .dblField47, .dblField42)
                .dblField243Summer = 1 - dblOffPeakFraction
                .dblField244Summer = dblOffPeakFraction
                .dblField245Summer = .dblField219Summer * .dblField243Summer * .dblFuelPriceOnPeak / 100
                .dblField246Summer = .dblField219Summer * .dblField244Summer * .dblFuelPriceOffPeak / 100
            Else
                .dblField247Summer = .dblField219Summer * .dblFuelPriceDHWSummer / 100
            End If
            .dblField248 = .dblField221 * .dblFuelPriceCooling / 100
            .dblField249MV = .dblField230a * .dblFuelPriceMV / 100
            .dblField249 = (.dblField231 - .dblField230a) * .dblFuelPricePumpsAndFans / 100
            .dblField250 = .dblField232 * .dblFuelPricePumpsAndFans / 100

            ' (251) standing charges, once for each fuel the heating and hot water use
            AddStandingCharge(lstStanding, GetPrimaryFuelType(pData.ElectricityTariff, pData.PrimaryHeatingFuel), objMain.dblStandingCharge, .dblField251)
            If fTwoSystems Then AddStandingCharge(lstStanding, GetPrimaryFuelType(pData.ElectricityTariff, pData.PrimaryHeatingFuel2), objMain2.dblStandingCharge, .dblField251)
            AddStandingCharge(lstStanding, strWaterFuel, objWater.dblStandingCharge, .dblField251)
            If IsElectricityTariffOffPeak(pData.ElectricityTariff) Then
                AddStandingCharge(lstStanding, GetLowRateFuel(pData.ElectricityTariff), GetWorksheetFuel(GetLowRateFuel(pData.ElectricityTariff)).dblStandingCharge, .dblField251)
            End If

            .dblField252MC = 0
            .dblField252Total = .dblField252PV + .dblField252MWT + .dblField252MC
            .dblField253Total = .dblField253a + .dblField253b + .dblField253c + .dblField253d + .dblField253e + .dblField253f + .dblField253g
            .dblField254Total = .dblField254a + .dblField254b + .dblField254c + .dblField254d + .dblField254e + .dblField254f + .dblField254g
            .dblField255 = .dblField240 + .dblField241 + .dblField242 + .dblField245 + .dblField246 + .dblField247 +
                           .dblField245Summer + .dblField246Summer + .dblField247Summer + .dblField248 + .dblField249 + .dblField249MV +
                           .dblField250 + .dblField251 + .dblField252Total + .dblField253Total + .dblField254Total

            ' Section 12 factors for CalculateSAP_CO2andPE
            objMain = GetWorksheetFuel(GetCO2Fuel_MH_Individual(pData.PrimaryHeatingFuel))
            objMain2 = GetWorksheetFuel(GetCO2Fuel_MH_Individual(pData.PrimaryHeatingFuel2))
            objSecondary = GetWorksheetFuel(GetCO2Fuel_SH(pData.SecondaryHeatingType))
            strWaterFuel = GetCO2Fuel_WH_Individual(pData.ElectricityTariff, pData.PrimaryHeatingFuel, pData.PrimaryHeatingFuel2,
                                                    pData.SecondaryHeatingType, pData.HotWaterHeatingType, pData.WaterHeatingFuel)
            objWater = GetWorksheetFuel(If(strWaterFuel = Nothing, GetCO2Fuel_MH_Individual(pData.WaterHeatingFuel), strWaterFuel))
            CO2.dblEmissionsMain = objMain.dblEmissions : CO2.dblPrimaryEnergyMain = objMain.dblPrimaryEnergy
            CO2.dblEmissionsMain2 = objMain2.dblEmissions : CO2.dblPrimaryEnergyMain2 = objMain2.dblPrimaryEnergy
            CO2.dblEmissionsSecondary = objSecondary.dblEmissions : CO2.dblPrimaryEnergySecondary = objSecondary.dblPrimaryEnergy
            CO2.dblEmissionsWater = objWater.dblEmissions : CO2.dblPrimaryEnergyWater = objWater.dblPrimaryEnergy
            CO2.dblEmissionsWaterSummer = objSummer.dblEmissions
            CO2.dblPrimaryEnergyWaterSummer = objSummer.dblPrimaryEnergy
            CO2.dblEfficiency = .dblField206
            CO2.dblEfficiency2 = .dblField207
            CO2.dblEfficiencySummer = dblWaterSummer
        End With
    End Sub

    ''' <summary>
    ''' Section 9b, 10b: heat from up to five community sources with the distribution loss and the
    ''' charging factor, the secondary system, hot water from the scheme or an immersion, the
    ''' electricity to distribute the heat (1 % of it), and the fuel costs.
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
        Dim adblCost(4) As Double
        Dim objFuel As WorksheetFuel
        Dim objSecondary As WorksheetFuel
        Dim dblHeatPrice As Double
        Dim fSecondary As Boolean = pData.SecondaryHeatingType <> Nothing And pData.SecondaryHeatingType <> "None"
        Dim fWaterFromScheme As Boolean = IsWH_FromCommunityScheme(pData.HotWaterHeatingType)
        Dim i As Integer

        objSecondary = GetWorksheetFuel(GetSecondaryFuelType(pData.ElectricityTariff, pData.SecondaryHeatingType))
        With pCalc
            ._strHeatSource = pData.CommunityHeatingSource1
            .dblField301 = If(fSecondary, 0.1, 0)
            .dblField302 = 1 - .dblField301
            .dblField303a = adblFraction(0) : .dblField303b = adblFraction(1) : .dblField303c = adblFraction(2)
            .dblField303d = adblFraction(3) : .dblField303e = adblFraction(4)
            If adblFraction.Sum() = 0 Then .dblField303a = 1 : adblFraction(0) = 1
            .dblField304a = .dblField302 * .dblField303a : .dblField304b = .dblField302 * .dblField303b
            .dblField304c = .dblField302 * .dblField303c : .dblField304d = .dblField302 * .dblField303d
            .dblField304e = .dblField302 * .dblField303e
            ' (305) Table 12c distribution loss factor, (305a) Table 4c(3) charging factor
            .dblField305 = If(pData.MainsDistributionLossFactor > 0, pData.MainsDistributionLossFactor, 1.5)
            .dblField305a = If(Contains(pData.CommunityHeatingControlType, "flat rate"), 1.05, 1)
            .dblField306 = .dblField98 * .dblField305a
            For i = 0 To 4
                adblSpace(i) = .dblField306 * .dblField302 * adblFraction(i) * .dblField305
                If fWaterFromScheme Then adblWater(i) = .dblField64 * adblFraction(i) * .dblField305
            Next
            .dblField307a = adblSpace(0) : .dblField307b = adblSpace(1) : .dblField307c = adblSpace(2)
            .dblField307d = adblSpace(3) : .dblField307e = adblSpace(4)
            .dblField310a = adblWater(0) : .dblField310b = adblWater(1) : .dblField310c = adblWater(2)
            .dblField310d = adblWater(3) : .dblField310e = adblWater(4)
            .dblField308 = If(fSecondary, GetMainEfficiency(pData.GasFireEfficiency, pData.HeatingCodeSecondary), 0)
            .dblField309 = If(.dblField308 > 0, .dblField98 * .dblField301 * 100 / .dblField308, 0)
            .dblField311 = .dblField306 * .dblField302 * .dblField305 + adblWater.Sum()
            ' (312) hot water from an immersion or instantaneous heater in the dwelling
            .dblField312 = If(fWaterFromScheme, 0, .dblField64)
            .dblField313 = 0.01 * .dblField311
            .dblField314 = 0
            .dblField315 = .dblField221
            .dblField330a = .dblField230a
            .dblField330b = .dblField230b
            .dblField330g = .dblField230g
            .dblField331 = .dblField330a + .dblField330b + .dblField330g
            .dblField332 = .dblField232

            ' (340) to (355) costs: the heat price of each source's fuel
            For i = 0 To 4
                If astrSource(i) <> Nothing And astrSource(i) <> HeatSource_None Then
                    objFuel = GetWorksheetFuel(GetFuel_MH_Community(pData.ElectricityTariff, astrFuel(i)))
                    dblHeatPrice = objFuel.dblPrice
                    adblCost(i) = (adblSpace(i) + adblWater(i)) * dblHeatPrice / 100
                    Select Case i
                        Case 0
                            .dblFuelPriceMH_CHP = dblHeatPrice : .dblFuelPriceDHW_CHP = dblHeatPrice
                            CO2.dblEmissions_C1 = objFuel.dblEmissions : CO2.dblPrimaryEnergy_C1 = objFuel.dblPrimaryEnergy
                            CO2.dblEmissionsMH_CHP = objFuel.dblEmissions : CO2.dblPrimaryEnergyMH_CHP = objFuel.dblPrimaryEnergy
                            CO2.dblEmissionsDHW_CHP = objFuel.dblEmissions : CO2.dblPrimaryEnergyDHW_CHP = objFuel.dblPrimaryEnergy
                        Case 1
                            .dblFuelPriceMH_C2 = dblHeatPrice : .dblFuelPriceDHW_C2 = dblHeatPrice
                            CO2.dblEmissions_C2 = objFuel.dblEmissions : CO2.dblPrimaryEnergy_C2 = objFuel.dblPrimaryEnergy
                        Case 2
                            .dblFuelPriceMH_C3 = dblHeatPrice : .dblFuelPriceDHW_C3 = dblHeatPrice
                            CO2.dblEmissions_C3 = objFuel.dblEmissions : CO2.dblPrimaryEnergy_C3 = objFuel.dblPrimaryEnergy
                        Case 3
                            .dblFuelPriceMH_C4 = dblHeatPrice : .dblFuelPriceDHW_C4 = dblHeatPrice
                            CO2.dblEmissions_C4 = objFuel.dblEmissions : CO2.dblPrimaryEnergy_C4 = objFuel.dblPrimaryEnergy
                        Case 4
                            .dblFuelPriceMH_C5 = dblHeatPrice : .dblFuelPriceDHW_C5 = dblHeatPrice
                            CO2.dblEmissions_C5 = objFuel.dblEmissions : CO2.dblPrimaryEnergy_C5 = objFuel.dblPrimaryEnergy
                    End Select
                End If
            Next
            ' CHP electricity: credited at the displaced grid factor, distribution at the grid factor
            objFuel = GetWorksheetFuel("Electricity (displaced from grid)")
            CO2.dblEmissionsCHPelectricityGenerated = objFuel.dblEmissions
            CO2.dblPrimaryEnergyCHPelectricity = objFuel.dblPrimaryEnergy
            CO2.dblEmissionsCHPelectricityDistribution = .dblEmissionsElectricity
            objSecondary = GetWorksheetFuel(GetCO2Fuel_SH(pData.SecondaryHeatingType))
            CO2.dblEmissionsSecondary = objSecondary.dblEmissions
            CO2.dblPrimaryEnergySecondary = objSecondary.dblPrimaryEnergy
            ' Sources left unset count as none, as CalculateSAP_CO2andPE reads them.
            If pData.CommunityHeatingSource2 = Nothing Then pData.CommunityHeatingSource2 = HeatSource_None
            If pData.CommunityHeatingSource3 = Nothing Then pData.CommunityHeatingSource3 = HeatSource_None
            If pData.CommunityHeatingSource4 = Nothing Then pData.CommunityHeatingSource4 = HeatSource_None
            If pData.CommunityHeatingSource5 = Nothing Then pData.CommunityHeatingSource5 = HeatSource_None

            .dblField340a = adblCost(0) : .dblField340b = adblCost(1) : .dblField340c = adblCost(2)
            .dblField340d = adblCost(3) : .dblField340e = adblCost(4)
            .dblFuelPriceSH = If(IsMH_Fuel_Electric(pData.SecondaryHeatingType), .dblFuelPriceOnPeak, objSecondary.dblPrice)
            .dblField341 = .dblField309 * .dblFuelPriceSH / 100
            .dblField342a = .dblField312 * .dblFuelPriceOnPeak / 100
            .dblField347 = .dblField315 * .dblFuelPriceCooling / 100
            .dblField349MV = .dblField330a * .dblFuelPriceMV / 100
            .dblField349 = (.dblField331 - .dblField330a) * .dblFuelPricePumpsAndFans / 100
            .dblField350 = .dblField332 * .dblFuelPricePumpsAndFans / 100
            .dblField351 = GetWorksheetFuel(GetFuel_MH_Community(pData.ElectricityTariff, pData.CommunityHeatingFuel1)).dblStandingCharge
            .dblField352Total = .dblField352PV + .dblField352MWT
            .dblField353Total = .dblField353a + .dblField353b + .dblField353c + .dblField353d + .dblField353e + .dblField353f + .dblField353g
            .dblField354Total = .dblField354a + .dblField354b + .dblField354c + .dblField354d + .dblField354e + .dblField354f + .dblField354g
            .dblField355 = adblCost.Sum() + .dblField341 + .dblField342a + .dblField347 + .dblField349 + .dblField349MV + .dblField350 +
                           .dblField351 + .dblField352Total + .dblField353Total + .dblField354Total
            .dblField255 = .dblField355
        End With
    End Sub

    ''' <summary>
    ''' (230a) to (231): mechanical ventilation fans, warm air fans, central heating and oil pumps,
    ''' flue fan and solar pump (Table 4f).
    ''' </summary>
    Private Sub CalculateSAP_PumpsAndFans(ByVal pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults)
        With pCalc
            If IsMEV(pData.VentilationType) Or pData.VentilationType = "Positive input (from outside)" Then
                .dblField230a = GetMVInUseFactor(pData, False) * pData.SFPValue * 1.22 * .dblField5
            End If
            .dblField230b = If(pData.WarmAirPresent, 0.4 * .dblField5, 0)
            .dblField230c = If(IsMH_PumpPresent(pData.PumpType), 130, 0)
            .dblField230d = If(IsMH_OilPumpPresent(pData.OilPumpType), 100, 0)
            .dblField230e = If(pData.FanAssistedPresent, 45, 0)
            .dblField230g = If(pData.SolarHeatingPresent And Not pData.SolarHeatingHeatPumpPresent, 75, 0)
            .dblField231 = .dblField230a + .dblField230b + .dblField230c + .dblField230d + .dblField230e + .dblField230f + .dblField230g + .dblField230h
        End With
    End Sub

    ''' <summary>
    ''' Section 11: (256) deflator, (257) energy cost factor, (258) SAP value, the rating (at
    ''' least 1) and band, and the values written back to pData.
    ''' </summary>
    Private Sub CalculateSAP_Rating(ByRef pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults, ByVal intCalculationType As sapCalculationType)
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

            pData.SAPValue = .SAPValue
            pData.SAPrating = .SAPrating
            pData.SAPBand = .SAPBand
            pData.EnergyCost = .EnergyCost
            pData.EnergyCostM2 = .EnergyCostM2
            pData.CO2EmissionsKG = .CO2EmissionsKG
            pData.RHISpaceHeating = .dblField98
            pData.RHIWaterHeating = .dblField64
            If intCalculationType = sapCalculationType.sapCalculationType_FEE Then pData.FEErating = .dblField109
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

    Private Function GetHighRateFuel(ByVal strTariff As String) As String
        If strTariff = Tariff_7 Then Return Fuel_7H
        If strTariff = Tariff_10 Then Return Fuel_10H
        Return Fuel_Standard
    End Function

    Private Function GetLowRateFuel(ByVal strTariff As String) As String
        If strTariff = Tariff_7 Then Return Fuel_7L
        If strTariff = Tariff_10 Then Return Fuel_10L
        If strTariff = Tariff_24 Then Return Fuel_24
        Return Fuel_Standard
    End Function

    ''' <summary>
    ''' Adds a fuel's standing charge to dblTotal once, however many uses share the fuel.
    ''' </summary>
    Private Sub AddStandingCharge(ByVal lstFuels As List(Of String), ByVal strFuel As String, ByVal dblCharge As Double, ByRef dblTotal As Double)
        If strFuel = Nothing OrElse lstFuels.Contains(strFuel) Then Exit Sub
        lstFuels.Add(strFuel)
        dblTotal += dblCharge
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
    ''' Table 11 secondary fraction: by PSR and heating duration for a product database heat pump
    ''' or micro-CHP, 0.15 for storage heaters, 0.2 for room heaters, else 0.1.
    ''' </summary>
    Private Function GetSecondaryFractionTable11(ByVal pData As SAP2009Data, ByVal pCalc As SAP2009XMLresults) As Double
        If pCalc.strHeatingDuration <> Nothing Then Return GetSecondaryFraction(pCalc.dblPSR, pCalc.strHeatingDuration)
        If Contains(pData.BoilerType, "Storage") Then Return 0.15
        If Contains(pData.BoilerType, "room htr") Or Contains(pData.BoilerType, "room heater") Then Return 0.2
        Return 0.1
    End Function

    ''' <summary>
    ''' (209) energy efficiency ratio of fixed air conditioning: the value given, else Table 10c by
    ''' energy label class.
    ''' </summary>
    Private Function GetCoolingEER(ByVal pData As SAP2009Data) As Double
        If pData.ACEERKnown And pData.ACEERValue > 0 Then Return pData.ACEERValue
        Select Case pData.ACEnergyLabelClass
            Case "A" : Return 3.2
            Case "B" : Return 3.0
            Case "C" : Return 2.8
            Case "D" : Return 2.6
            Case "E" : Return 2.4
            Case "F" : Return 2.2
            Case "G" : Return 2.0
            Case Else : Return 2.5
        End Select
    End Function

#End Region

End Class
