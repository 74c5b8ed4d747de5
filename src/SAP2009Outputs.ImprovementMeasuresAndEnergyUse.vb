' Runs a set of improvement measures against a dwelling and reports, for each one, whether it is
' recommended along with its rating change, cost saving and indicative cost. Each measure edits
' two working data sets, Energy_Enhanced and Energy_Normal2. Energy_Enhanced is recalculated with
' UseLatestFuelPrices False to get the rating change, and Energy_Normal2 is recalculated with it
' True to get the cost saving. The edits are kept only if the SAP gain passes a threshold, so each
' later measure starts from whatever earlier measures left in place. CalculateEnergyUse turns a
' data and results pair into rounded energy use, CO2 and cost figures. Option Compare Text makes
' every string test here, such as "House" or "Combi", case-insensitive.
Option Compare Text

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

#Region "IMs"
    ''' <summary>
    ''' Returns boolCalcsWorked, which holds the result of the last CalculateSAP2009 call that
    ''' assigned it: the baseline run, or the second recalculation of the last measure that was
    ''' tried. The IM and EnergyUse ByRef arguments carry the results, and Energy_Enhanced,
    ''' Calculations_Enhanced and Calculations_Enhanced2 come back holding the state left after all
    ''' accepted measures.
    ''' </summary>
    Public Function CalculateImprovementMeasures(ByRef Energy_Normal As SAP2009Data, _
                                                 ByRef Energy_Enhanced As SAP2009Data, _
                                                 ByRef Calculations_Enhanced As SAP2009XMLresults, _
                                                 ByRef IM As SAP2009Improvements, _
                                                 ByRef EnergyUse As SAP2009EnergyUse, _
                                                 ByRef Calculations_Enhanced2 As SAP2009XMLresults) As Boolean

        Dim Calculations_Normal As New SAP2009XMLresults
        Dim Energy_Normal2 As New SAP2009Data

        ' The _XX variables receive the working data and results just before a measure is applied.
        ' They serve as the baseline for that measure's SAP, EI and cost differences, and they are
        ' assigned back when the measure is rejected.
        Dim Energy_Enhanced_XX As New SAP2009Data
        Dim Energy_Normal_XX As New SAP2009Data
        Dim Energy_Normal2_XX As New SAP2009Data
        Dim Calculations_Enhanced_XX As SAP2009XMLresults
        Dim Calculations_Enhanced2_XX As SAP2009XMLresults

        Dim boolResult As Boolean
        Dim boolHasCombiB As Boolean = False
        Dim sngHotWaterVolume As Double = 0
        Dim sngHotWaterVolume_Norm As Double = 0
        Dim boolCalcsWorked As Boolean = True
        ' Working values for rescaling the hot water standing loss factor when the Improvement N
        ' block enlarges the cylinder to 190 litres.
        Dim sngHWSLF1 As Double
        Dim sngHWSLF2 As Double
        Dim sngVF1 As Double
        Dim sngVF2 As Double


        ' Set before any calculation so that every CalculateSAP2009 call below runs with this
        ' calculation type.
        Me.strCalculationType = "SAPi"

        ' The rating run for Energy_Enhanced is made with UseLatestFuelPrices off, and the flag is
        ' switched back on straight away. Energy_Normal2 is then priced with the latest prices.
        ' Every measure below repeats this same off, calculate, on sequence.
        Me.UseLatestFuelPrices = False
        boolResult = Me.CalculateSAP2009(Energy_Enhanced, Calculations_Enhanced, sapCalculationType.sapCalculationType_SAP, False)
        Me.UseLatestFuelPrices = True

        Energy_Normal2 = Energy_Normal

        boolResult = Me.CalculateSAP2009(Energy_Normal2, Calculations_Enhanced2, sapCalculationType.sapCalculationType_SAP, False)


        ' Energy_Normal_XX and Calculations_Normal form the baseline run. It is the only
        ' assignment to boolCalcsWorked before the measures, and it feeds all three energy-use
        ' sets below.
        Energy_Normal_XX = Energy_Normal

        boolCalcsWorked = Me.CalculateSAP2009(Energy_Normal_XX, Calculations_Normal, sapCalculationType.sapCalculationType_SAP, False)


        ' Current, Potential and Enhanced all start equal to the baseline rating. Later, only an
        ' accepted lighting measure moves Potential, while each accepted measure moves Enhanced.
        With IM
            .Current_SAPvalue = Energy_Enhanced.SAPValue
            .Current_SAPrating = Energy_Enhanced.SAPrating
            .Current_SAPband = Energy_Enhanced.SAPBand
            .Current_EIvalue = Energy_Enhanced.EIValue
            .Current_EIrating = Energy_Enhanced.EIRating
            .Current_EIband = Energy_Enhanced.EIBand

            .Potential_SAPvalue = Energy_Enhanced.SAPValue
            .Potential_SAPrating = Energy_Enhanced.SAPrating
            .Potential_SAPband = Energy_Enhanced.SAPBand
            .Potential_EIvalue = Energy_Enhanced.EIValue
            .Potential_EIrating = Energy_Enhanced.EIRating
            .Potential_EIband = Energy_Enhanced.EIBand

            .Enhanced_SAPvalue = Energy_Enhanced.SAPValue
            .Enhanced_SAPrating = Energy_Enhanced.SAPrating
            .Enhanced_SAPband = Energy_Enhanced.SAPBand
            .Enhanced_EIvalue = Energy_Enhanced.EIValue
            .Enhanced_EIrating = Energy_Enhanced.EIRating
            .Enhanced_EIband = Energy_Enhanced.EIBand
        End With

        ' All three energy-use sets first get the baseline figures. The Potential set is
        ' overwritten only when the lighting measure is recommended, and the Enhanced set is
        ' overwritten by each recommended N, U or V measure.
        Me.CalculateEnergyUse(Energy_Normal_XX, Calculations_Normal, EnergyUse.Current_EnergyUse, EnergyUse.Current_CO2Emissions, EnergyUse.Current_LightingCost, EnergyUse.Current_HeatingCost, EnergyUse.Current_HWCost, EnergyUse.Current_CO2EmissionsKG)
        Me.CalculateEnergyUse(Energy_Normal_XX, Calculations_Normal, EnergyUse.Potential_EnergyUse, EnergyUse.Potential_CO2Emissions, EnergyUse.Potential_LightingCost, EnergyUse.Potential_HeatingCost, EnergyUse.Potential_HWCost, EnergyUse.Potential_CO2EmissionsKG)
        Me.CalculateEnergyUse(Energy_Normal_XX, Calculations_Normal, EnergyUse.Enhanced_EnergyUse, EnergyUse.Enhanced_CO2Emissions, EnergyUse.Enhanced_LightingCost, EnergyUse.Enhanced_HeatingCost, EnergyUse.Enhanced_HWCost, EnergyUse.Enhanced_CO2EmissionsKG)

        '****************************************************************************************************
        ' Improvement E
        If Energy_Normal.PercentLowEnergyLights < 75 Then

            ' Lighting measure: it is tried only when fewer than 75 percent of the original lights
            ' are low-energy. Both working data sets are switched to 100 percent by making the
            ' low-energy count equal to the total count.
            Energy_Enhanced_XX = Energy_Enhanced
            Energy_Normal2_XX = Energy_Normal2
            Calculations_Enhanced_XX = Calculations_Enhanced
            Calculations_Enhanced2_XX = Calculations_Enhanced2

            Energy_Enhanced.NoOfLowEnergyLights = Energy_Enhanced.NoOfLights
            Energy_Enhanced.PercentLowEnergyLights = 100

            Energy_Normal2.NoOfLowEnergyLights = Energy_Normal2.NoOfLights
            Energy_Normal2.PercentLowEnergyLights = 100

            Me.UseLatestFuelPrices = False
            boolCalcsWorked = Me.CalculateSAP2009(Energy_Enhanced, Calculations_Enhanced, sapCalculationType.sapCalculationType_SAP, False)
            Me.UseLatestFuelPrices = True

            boolCalcsWorked = Me.CalculateSAP2009(Energy_Normal2, Calculations_Enhanced2, sapCalculationType.sapCalculationType_SAP, False)

            ' The measure is kept when the SAP value rises by at least 0.45. For example, a rise
            ' from 60.20 to 60.60 is 0.40, so the status becomes s_SITS and the four working
            ' objects are reassigned from their _XX values.
            If (Energy_Enhanced.SAPValue - Energy_Enhanced_XX.SAPValue) >= 0.45 Then
                IM.E_Status = s_R
            Else
                IM.E_Status = s_SITS
                Energy_Enhanced = Energy_Enhanced_XX
                Energy_Normal2 = Energy_Normal2_XX
                Calculations_Enhanced = Calculations_Enhanced_XX
                Calculations_Enhanced2 = Calculations_Enhanced2_XX
            End If

        ElseIf Energy_Normal.PercentLowEnergyLights >= 75 Then

            ' The two branches cover every value of PercentLowEnergyLights, so E_Status is always
            ' set before it is tested below.
            IM.E_Status = s_AI

        End If

        If IM.E_Status = s_R Then

            IM.E_RecNumber = 35

            IM.E_SAPvalue = Energy_Enhanced.SAPValue
            IM.E_EIvalue = Energy_Enhanced.EIValue
            IM.E_SAPrating = Energy_Enhanced.SAPrating
            IM.E_EIrating = Energy_Enhanced.EIRating
            IM.E_SAPband = Energy_Enhanced.SAPBand
            IM.E_EIband = Energy_Enhanced.EIBand

            ' The indicative cost uses the light counts from the untouched Energy_Normal, not the
            ' working copies that were set to full coverage.
            IM.E_IndicativeCost = Me.GetIndicativeCost("E", Energy_Normal.NoOfLights, Energy_Normal.NoOfLowEnergyLights, 0, 0, 0)

            ' The saving is the price-run cost before the measure minus the cost after it, so it
            ' is positive when the measure lowers the bill.
            IM.E_CostSaving = Energy_Normal2_XX.EnergyCost - Energy_Normal2.EnergyCost
            ' The SAP and EI changes are measured against the state before this measure only, not
            ' against the baseline. This is because earlier accepted measures are already included
            ' in Energy_Enhanced_XX.
            IM.E_SAPchange = Me.RoundUp(Energy_Enhanced.SAPValue - Energy_Enhanced_XX.SAPValue, 2)
            IM.E_EIchange = Me.RoundUp(Energy_Enhanced.EIValue - Energy_Enhanced_XX.EIValue, 2)

            IM.Potential_SAPvalue = Energy_Enhanced.SAPValue
            IM.Potential_SAPrating = Energy_Enhanced.SAPrating
            IM.Potential_SAPband = Energy_Enhanced.SAPBand
            IM.Potential_EIvalue = Energy_Enhanced.EIValue
            IM.Potential_EIrating = Energy_Enhanced.EIRating
            IM.Potential_EIband = Energy_Enhanced.EIBand

            IM.Enhanced_SAPvalue = Energy_Enhanced.SAPValue
            IM.Enhanced_SAPrating = Energy_Enhanced.SAPrating
            IM.Enhanced_SAPband = Energy_Enhanced.SAPBand
            IM.Enhanced_EIvalue = Energy_Enhanced.EIValue
            IM.Enhanced_EIrating = Energy_Enhanced.EIRating
            IM.Enhanced_EIband = Energy_Enhanced.EIBand

            ' Only this measure updates the Potential energy-use set. It uses the latest-price
            ' run, Energy_Normal2 with Calculations_Enhanced2.
            Me.CalculateEnergyUse(Energy_Normal2, Calculations_Enhanced2, EnergyUse.Potential_EnergyUse, EnergyUse.Potential_CO2Emissions, EnergyUse.Potential_LightingCost, EnergyUse.Potential_HeatingCost, EnergyUse.Potential_HWCost, EnergyUse.Potential_CO2EmissionsKG)


        Else

            ' When the measure is not recommended, its result fields are zeroed and its bands
            ' cleared. E_IndicativeCost is left as it was.
            IM.E_RecNumber = 0
            IM.E_SAPvalue = 0
            IM.E_EIvalue = 0
            IM.E_SAPrating = 0
            IM.E_EIrating = 0
            IM.E_SAPband = Nothing
            IM.E_EIband = Nothing
            IM.E_CostSaving = 0
            IM.E_SAPchange = 0
            IM.E_EIchange = 0

        End If


        '****************************************************************************************************
        ' Improvement N
        If (Energy_Normal.DwellingType1 = "House" Or Energy_Normal.DwellingType1 = "Bungalow") And Not Energy_Normal.SolarHeatingPresent Then

            ' The boiler lookup below needs a database connection. The Finally block closes it
            ' even if a lookup throws, so the connection is never left open for later calls.
            sqlOpenConnection()
            Try

            ' For gas-database boilers, the boiler counts as a combi when the MainType found for
            ' its BoilerCode equals "Combi", compared without regard to case. If the lookup finds
            ' nothing, boolHasCombiB stays False.
            If IsBoilerEfficiencySourceDatabase_Gas(Energy_Normal.BoilerSelect) Then
                Me.strTableName = GetBoilerDatabaseTableName(Energy_Normal.BoilerSelect)
                Me.strFieldName = "MainType"
                Me.strCriteria = "BoilerCode = " & Energy_Normal.BoilerCode
                If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                    boolHasCombiB = (NullToZLS(objResult, vbNullString) = "Combi")
                End If
            ElseIf IsBoilerEfficiencySourceDatabase(Energy_Normal.BoilerSelect) Then
                ' For other database-sourced systems, the Combi flag is read from the heating
                ' systems table, keyed on the primary heating code.
                Me.strTableName = "991 RdSAP2009-SAP_HeatingSystems"
                Me.strFieldName = "Combi"
                ' 2011-08-16 - We must rely on the code for the Heat System since we're between two - this is not neccessarily unique, but it's consistent.
                Me.strCriteria = "HeatingCode = " & Energy_Normal.HeatingCodePrimary
                If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                    boolHasCombiB = NullToBoolean(objResult)
                End If
            End If

            Finally
                sqlCloseConnection()
            End Try

            ' The storage choice below rests on this flag as well as the hot water and
            ' thermal store checks.

            Energy_Enhanced_XX = Energy_Enhanced
            ' Solar water heating measure: it applies to houses and bungalows without solar
            ' heating. Both working data sets get the same collector of 3 m² net, evacuated tube,
            ' south facing at 30 degrees with modest shading.
            Energy_Normal2_XX = Energy_Normal2
            Calculations_Enhanced_XX = Calculations_Enhanced
            Calculations_Enhanced2_XX = Calculations_Enhanced2

            Energy_Enhanced.SolarHeatingPresent = True
            Energy_Enhanced.SolarHeatingCollectorType = "Evacuated tube"
            Energy_Enhanced.SolarHeatingAreaType = "Net"
            Energy_Enhanced.SolarHeatingArea = 3
            Energy_Enhanced.SolarHeatingZLCEfficiencyKnown = True
            Energy_Enhanced.SolarHeatingZLCEfficiency = 0.7
            Energy_Enhanced.SolarHeatingCollectorHeatLossKnown = True
            Energy_Enhanced.SolarHeatingCollectorHeatLoss = 1.8
            Energy_Enhanced.SolarHeatingCollectorOrientation = "South"
            Energy_Enhanced.SolarHeatingCollectorAngle = "30 degrees"
            Energy_Enhanced.SolarHeatingShading = "Modest"

            ' When the system is a combi, a CPSU, a heat pump, or has a thermal store, the solar
            ' input goes to a separate pre-heat store. Otherwise, it goes into a combined cylinder
            ' when a cylinder volume is known.
            If boolHasCombiB Or IsWH_FromCombi(Energy_Normal.HotWaterHeatingType) Or IsWH_FromStorageCombi(Energy_Normal.HotWaterHeatingType) Or IsWH_FromCPSU(Energy_Normal.HotWaterHeatingType) Or IsWH_FromElectricCPSU(Energy_Normal.HotWaterHeatingType) Or IsMH_ThermalStorePresent(Energy_Normal.ThermalStoreType) Or IsWH_FromHeatPump(Energy_Normal.HotWaterHeatingType) Then
                ' 2011-03-15 ThermalStoreType


                Energy_Enhanced.SolarHeatingStorageVolumeType = "Pre-heat store"

            Else


                If Not (Val(Energy_Normal.HotWaterVolume) > 0 Or Energy_Normal.OtherHotWaterVolume > 0) Then
                    Energy_Enhanced.SolarHeatingStorageVolumeType = "Pre-heat store"
                Else

                    ' 2011-01-15 calc the standing loss factor = needs the volume figure
                    If Val(Energy_Normal.HotWaterVolume) > 0 Then
                        ' Val reads the leading number of the text, so a value such as "120
                        ' litres" gives 120. When that gives zero, the numeric OtherHotWaterVolume
                        ' is used instead.
                        sngHotWaterVolume = Val(Energy_Normal.HotWaterVolume)
                    Else
                        sngHotWaterVolume = Energy_Normal.OtherHotWaterVolume
                    End If

                    ' A cylinder smaller than 190 litres is replaced by a 190 litre one. Its
                    ' standing loss factor is rescaled only when the measured loss is known.
                    ' Otherwise the loss factor is left unchanged.
                    If sngHotWaterVolume < 190 Then
                        Energy_Enhanced.HotWaterVolume = "190 litres"

                        If Energy_Normal.HotWaterStorageLossKnown = True Then

                            sngHotWaterVolume_Norm = 190
                            ' The new loss factor is the mean of a linear volume ratio and a
                            ' cube-root ratio referenced to 120 litres. For 120 litres and a
                            ' factor of 0.02: VF1 is 1, VF2 is about 0.858, HWSLF1 is 0.02×190/120
                            ' ≈ 0.0317, and HWSLF2 is 0.02/0.858 ≈ 0.0233. Their mean, about
                            ' 0.0275, is then passed through RoundUp to three places.
                            sngVF1 = (120 / sngHotWaterVolume) ^ (1 / 3)
                            sngVF2 = (120 / sngHotWaterVolume_Norm) ^ (1 / 3)
                            sngHWSLF1 = Energy_Normal.HotWaterStorageLossFactor * (sngHotWaterVolume_Norm / sngHotWaterVolume)
                            sngHWSLF2 = Energy_Normal.HotWaterStorageLossFactor * (sngVF1 / sngVF2)

                            Energy_Enhanced.HotWaterStorageLossFactor = RoundUp((sngHWSLF1 + sngHWSLF2) / 2, 3)

                        End If

                    End If

                    ' This is reached only when some volume is known, whether or not it was
                    ' enlarged.
                    Energy_Enhanced.SolarHeatingStorageVolumeType = "Combined cylinder"

                End If
            End If

            ' The 75 litre solar storage volume and the SolarHeatingHeatPumpPresent flag are set
            ' whichever store type was chosen.
            Energy_Enhanced.SolarHeatingStorageVolume = 75

            Energy_Enhanced.SolarHeatingHeatPumpPresent = True


            Energy_Normal2.SolarHeatingPresent = True
            Energy_Normal2.SolarHeatingCollectorType = "Evacuated tube"
            Energy_Normal2.SolarHeatingAreaType = "Net"
            Energy_Normal2.SolarHeatingArea = 3
            Energy_Normal2.SolarHeatingZLCEfficiencyKnown = True
            Energy_Normal2.SolarHeatingZLCEfficiency = 0.7
            Energy_Normal2.SolarHeatingCollectorHeatLossKnown = True
            Energy_Normal2.SolarHeatingCollectorHeatLoss = 1.8
            Energy_Normal2.SolarHeatingCollectorOrientation = "South"
            Energy_Normal2.SolarHeatingCollectorAngle = "30 degrees"
            Energy_Normal2.SolarHeatingShading = "Modest"

            ' This repeats the store-type choice for Energy_Normal2, still testing the untouched
            ' Energy_Normal. It writes the same volume and loss factor, so both runs share one
            ' configuration.
            If boolHasCombiB Or IsWH_FromCombi(Energy_Normal.HotWaterHeatingType) Or IsWH_FromStorageCombi(Energy_Normal.HotWaterHeatingType) Or IsWH_FromCPSU(Energy_Normal.HotWaterHeatingType) Or IsWH_FromElectricCPSU(Energy_Normal.HotWaterHeatingType) Or IsMH_ThermalStorePresent(Energy_Normal.ThermalStoreType) Or IsWH_FromHeatPump(Energy_Normal.HotWaterHeatingType) Then
                ' 2011-03-15 ThermalStoreType

                Energy_Normal2.SolarHeatingStorageVolumeType = "Pre-heat store"

            Else

                If Val(Energy_Normal.HotWaterVolume) > 0 Or Energy_Normal.OtherHotWaterVolume > 0 Then

                    ' 2011-01-15 calc the standing loss factor = needs the volume figure
                    If Val(Energy_Normal.HotWaterVolume) > 0 Then
                        sngHotWaterVolume = Val(Energy_Normal.HotWaterVolume)
                    Else
                        sngHotWaterVolume = Energy_Normal.OtherHotWaterVolume
                    End If

                    If sngHotWaterVolume < 190 Then
                        Energy_Normal2.HotWaterVolume = "190 litres"

                        If Energy_Normal.HotWaterStorageLossKnown = True Then

                            sngHotWaterVolume_Norm = 190
                            sngVF1 = (120 / sngHotWaterVolume) ^ (1 / 3)
                            sngVF2 = (120 / sngHotWaterVolume_Norm) ^ (1 / 3)
                            sngHWSLF1 = Energy_Normal.HotWaterStorageLossFactor * (sngHotWaterVolume_Norm / sngHotWaterVolume)
                            sngHWSLF2 = Energy_Normal.HotWaterStorageLossFactor * (sngVF1 / sngVF2)

                            Energy_Normal2.HotWaterStorageLossFactor = RoundUp((sngHWSLF1 + sngHWSLF2) / 2, 3)
                        End If

                    End If

                    Energy_Normal2.SolarHeatingStorageVolumeType = "Combined cylinder"

                Else

                    Energy_Normal2.SolarHeatingStorageVolumeType = "Pre-heat store"

                End If

            End If

            Energy_Normal2.SolarHeatingStorageVolume = 75
            Energy_Normal2.SolarHeatingHeatPumpPresent = True

            Me.UseLatestFuelPrices = False
            boolCalcsWorked = Me.CalculateSAP2009(Energy_Enhanced, Calculations_Enhanced, sapCalculationType.sapCalculationType_SAP, False)
            Me.UseLatestFuelPrices = True

            boolCalcsWorked = Me.CalculateSAP2009(Energy_Normal2, Calculations_Enhanced2, sapCalculationType.sapCalculationType_SAP, False)

            ' The solar, PV and wind measures all use a higher acceptance threshold of 0.95 SAP
            ' points, compared with 0.45 for lighting.
            If (Energy_Enhanced.SAPValue - Energy_Enhanced_XX.SAPValue) >= 0.95 Then
                IM.N_Status = s_R
            Else
                IM.N_Status = s_SITS

                Energy_Enhanced = Energy_Enhanced_XX
                Energy_Normal2 = Energy_Normal2_XX
                Calculations_Enhanced = Calculations_Enhanced_XX
                Calculations_Enhanced2 = Calculations_Enhanced2_XX
            End If

        ElseIf (Energy_Normal.DwellingType1 = "House" Or Energy_Normal.DwellingType1 = "Bungalow") And Energy_Normal.SolarHeatingPresent Then

            ' The three branches cover all cases: a house or bungalow that already has solar
            ' heating gets s_AI, and any other dwelling type gets s_NA. N_Status is therefore
            ' always set.
            IM.N_Status = s_AI

        ElseIf Not (Energy_Normal.DwellingType1 = "House") And Not (Energy_Normal.DwellingType1 = "Bungalow") Then

            IM.N_Status = s_NA


        End If

        If IM.N_Status = s_R Then

            IM.N_RecNumber = 19

            IM.N_SAPvalue = Energy_Enhanced.SAPValue
            IM.N_EIvalue = Energy_Enhanced.EIValue
            IM.N_SAPrating = Energy_Enhanced.SAPrating
            IM.N_EIrating = Energy_Enhanced.EIRating
            IM.N_SAPband = Energy_Enhanced.SAPBand
            IM.N_EIband = Energy_Enhanced.EIBand

            ' Accepted solar, PV and wind measures update only the Enhanced rating and Enhanced
            ' energy-use set. The Potential figures keep whatever the lighting step left.
            IM.N_IndicativeCost = Me.GetIndicativeCost("N", 0, 0, 0, 0, 0)

            IM.N_CostSaving = Energy_Normal2_XX.EnergyCost - Energy_Normal2.EnergyCost

            IM.N_SAPchange = Me.RoundUp(Energy_Enhanced.SAPValue - Energy_Enhanced_XX.SAPValue, 2)
            IM.N_EIchange = Me.RoundUp(Energy_Enhanced.EIValue - Energy_Enhanced_XX.EIValue, 2)

            IM.Enhanced_SAPvalue = Energy_Enhanced.SAPValue
            IM.Enhanced_SAPrating = Energy_Enhanced.SAPrating
            IM.Enhanced_SAPband = Energy_Enhanced.SAPBand
            IM.Enhanced_EIvalue = Energy_Enhanced.EIValue
            IM.Enhanced_EIrating = Energy_Enhanced.EIRating
            IM.Enhanced_EIband = Energy_Enhanced.EIBand

            ' The Enhanced energy-use figures are taken from the latest-price run, after this
            ' measure has been applied.
            Me.CalculateEnergyUse(Energy_Normal2, Calculations_Enhanced2, EnergyUse.Enhanced_EnergyUse, EnergyUse.Enhanced_CO2Emissions, EnergyUse.Enhanced_LightingCost, EnergyUse.Enhanced_HeatingCost, EnergyUse.Enhanced_HWCost, EnergyUse.Enhanced_CO2EmissionsKG)

        Else

            ' Any status other than s_R zeroes the measure's outputs. N_IndicativeCost is not
            ' touched here.
            IM.N_RecNumber = 0
            IM.N_SAPvalue = 0
            IM.N_EIvalue = 0
            IM.N_SAPrating = 0
            IM.N_EIrating = 0
            IM.N_SAPband = Nothing
            IM.N_EIband = Nothing
            IM.N_CostSaving = 0
            IM.N_SAPchange = 0
            IM.N_EIchange = 0

        End If
        '****************************************************************************************************
        ' Improvement U
        If (Energy_Normal.DwellingType1 = "House" Or Energy_Normal.DwellingType1 = "Bungalow") And Not Energy_Normal.PVPresent Then

            ' Photovoltaic measure: it applies to houses and bungalows without PV. Any solar
            ' heating kept by the previous step stays in place, so the gain here is measured on
            ' top of it.
            Energy_Enhanced_XX = Energy_Enhanced
            Energy_Normal2_XX = Energy_Normal2
            Calculations_Enhanced_XX = Calculations_Enhanced
            Calculations_Enhanced2_XX = Calculations_Enhanced2

            ' Both working data sets get the same array: 2.5 PV power, south facing at 30 degrees,
            ' with modest shading.
            Energy_Enhanced.PVPresent = True
            Energy_Enhanced.PVPower = 2.5
            Energy_Enhanced.PVOrientation = "South"
            Energy_Enhanced.PVAngle = "30 degrees"
            Energy_Enhanced.PVShading = "Modest"

            Energy_Normal2.PVPresent = True
            Energy_Normal2.PVPower = 2.5
            Energy_Normal2.PVOrientation = "South"
            Energy_Normal2.PVAngle = "30 degrees"
            Energy_Normal2.PVShading = "Modest"

            Me.UseLatestFuelPrices = False
            boolCalcsWorked = Me.CalculateSAP2009(Energy_Enhanced, Calculations_Enhanced, sapCalculationType.sapCalculationType_SAP, False)
            Me.UseLatestFuelPrices = True

            boolCalcsWorked = Me.CalculateSAP2009(Energy_Normal2, Calculations_Enhanced2, sapCalculationType.sapCalculationType_SAP, False)

            ' If the gain is under 0.95, the working objects are reassigned from the state saved
            ' just before the PV edits. Any earlier accepted measures are kept.
            If (Energy_Enhanced.SAPValue - Energy_Enhanced_XX.SAPValue) >= 0.95 Then
                IM.U_Status = s_R
            Else
                IM.U_Status = s_SITS

                Energy_Enhanced = Energy_Enhanced_XX
                Energy_Normal2 = Energy_Normal2_XX
                Calculations_Enhanced = Calculations_Enhanced_XX
                Calculations_Enhanced2 = Calculations_Enhanced2_XX
            End If

        ElseIf (Energy_Normal.DwellingType1 = "House" Or Energy_Normal.DwellingType1 = "Bungalow") And Energy_Normal.PVPresent Then

            ' As with solar heating, a house or bungalow that already has PV gets s_AI, and other
            ' dwelling types get s_NA.
            IM.U_Status = s_AI

        ElseIf Not (Energy_Normal.DwellingType1 = "House") And Not (Energy_Normal.DwellingType1 = "Bungalow") Then

            IM.U_Status = s_NA

        End If

        If IM.U_Status = s_R Then

            IM.U_RecNumber = 34

            IM.U_SAPvalue = Energy_Enhanced.SAPValue
            IM.U_EIvalue = Energy_Enhanced.EIValue
            IM.U_SAPrating = Energy_Enhanced.SAPrating
            IM.U_EIrating = Energy_Enhanced.EIRating
            IM.U_SAPband = Energy_Enhanced.SAPBand
            IM.U_EIband = Energy_Enhanced.EIBand

            IM.U_IndicativeCost = Me.GetIndicativeCost("U", 0, 0, 0, 0, 0)

            ' The cost saving covers this measure alone, because Energy_Normal2_XX already
            ' includes the earlier accepted measures.
            IM.U_CostSaving = Energy_Normal2_XX.EnergyCost - Energy_Normal2.EnergyCost
            IM.U_SAPchange = Me.RoundUp(Energy_Enhanced.SAPValue - Energy_Enhanced_XX.SAPValue, 2)
            IM.U_EIchange = Me.RoundUp(Energy_Enhanced.EIValue - Energy_Enhanced_XX.EIValue, 2)

            IM.Enhanced_SAPvalue = Energy_Enhanced.SAPValue
            IM.Enhanced_SAPrating = Energy_Enhanced.SAPrating
            IM.Enhanced_SAPband = Energy_Enhanced.SAPBand
            IM.Enhanced_EIvalue = Energy_Enhanced.EIValue
            IM.Enhanced_EIrating = Energy_Enhanced.EIRating
            IM.Enhanced_EIband = Energy_Enhanced.EIBand

            Me.CalculateEnergyUse(Energy_Normal2, Calculations_Enhanced2, EnergyUse.Enhanced_EnergyUse, EnergyUse.Enhanced_CO2Emissions, EnergyUse.Enhanced_LightingCost, EnergyUse.Enhanced_HeatingCost, EnergyUse.Enhanced_HWCost, EnergyUse.Enhanced_CO2EmissionsKG)

        Else

            IM.U_RecNumber = 0
            IM.U_SAPvalue = 0
            IM.U_EIvalue = 0
            IM.U_SAPrating = 0
            IM.U_EIrating = 0
            IM.U_SAPband = Nothing
            IM.U_EIband = Nothing
            IM.U_CostSaving = 0
            IM.U_SAPchange = 0
            IM.U_EIchange = 0

        End If

        '****************************************************************************************************
        ' Improvement V
        If (Energy_Normal.DwellingType1 = "House" Or Energy_Normal.DwellingType1 = "Bungalow") And Not Energy_Normal.MWT_Present Then

            ' Micro wind turbine measure: it applies to houses and bungalows without one. It adds
            ' one turbine with rotor diameter 2 and height 2 to both working data sets.
            Energy_Enhanced_XX = Energy_Enhanced
            Energy_Normal2_XX = Energy_Normal2
            Calculations_Enhanced_XX = Calculations_Enhanced
            Calculations_Enhanced2_XX = Calculations_Enhanced2

            Energy_Enhanced.MWT_Present = True
            Energy_Enhanced.MWT_NoOfTurbines = 1
            Energy_Enhanced.MWT_RotorDiameter = 2
            Energy_Enhanced.MWT_TurbineHeight = 2

            Energy_Normal2.MWT_Present = True
            Energy_Normal2.MWT_NoOfTurbines = 1
            Energy_Normal2.MWT_RotorDiameter = 2
            Energy_Normal2.MWT_TurbineHeight = 2

            Me.UseLatestFuelPrices = False
            boolCalcsWorked = Me.CalculateSAP2009(Energy_Enhanced, Calculations_Enhanced, sapCalculationType.sapCalculationType_SAP, False)
            Me.UseLatestFuelPrices = True

            boolCalcsWorked = Me.CalculateSAP2009(Energy_Normal2, Calculations_Enhanced2, sapCalculationType.sapCalculationType_SAP, False)

            ' This uses the same 0.95 SAP threshold and restore-on-rejection step as the PV and
            ' solar measures.
            If (Energy_Enhanced.SAPValue - Energy_Enhanced_XX.SAPValue) >= 0.95 Then
                IM.V_Status = s_R
            Else
                IM.V_Status = s_SITS
                Energy_Enhanced = Energy_Enhanced_XX
                Energy_Normal2 = Energy_Normal2_XX
                Calculations_Enhanced = Calculations_Enhanced_XX
                Calculations_Enhanced2 = Calculations_Enhanced2_XX
            End If

        ElseIf (Energy_Normal.DwellingType1 = "House" Or Energy_Normal.DwellingType1 = "Bungalow") And Energy_Normal.MWT_Present Then

            IM.V_Status = s_AI

        ElseIf Not (Energy_Normal.DwellingType1 = "House") And Not (Energy_Normal.DwellingType1 = "Bungalow") Then

            IM.V_Status = s_NA

        End If

        ' When recommended, the wind measure's figures become the final Enhanced rating and energy
        ' use, because it is the last measure evaluated.
        If IM.V_Status = s_R Then

            IM.V_RecNumber = 44

            IM.V_SAPvalue = Energy_Enhanced.SAPValue
            IM.V_EIvalue = Energy_Enhanced.EIValue
            IM.V_SAPrating = Energy_Enhanced.SAPrating
            IM.V_EIrating = Energy_Enhanced.EIRating
            IM.V_SAPband = Energy_Enhanced.SAPBand
            IM.V_EIband = Energy_Enhanced.EIBand

            IM.V_IndicativeCost = Me.GetIndicativeCost("V", 0, 0, 0, 0, 0)
            IM.V_CostSaving = Energy_Normal2_XX.EnergyCost - Energy_Normal2.EnergyCost

            IM.V_SAPchange = Me.RoundUp(Energy_Enhanced.SAPValue - Energy_Enhanced_XX.SAPValue, 2)
            IM.V_EIchange = Me.RoundUp(Energy_Enhanced.EIValue - Energy_Enhanced_XX.EIValue, 2)

            IM.Enhanced_SAPvalue = Energy_Enhanced.SAPValue
            IM.Enhanced_SAPrating = Energy_Enhanced.SAPrating
            IM.Enhanced_SAPband = Energy_Enhanced.SAPBand
            IM.Enhanced_EIvalue = Energy_Enhanced.EIValue
            IM.Enhanced_EIrating = Energy_Enhanced.EIRating
            IM.Enhanced_EIband = Energy_Enhanced.EIBand

            Me.CalculateEnergyUse(Energy_Normal2, Calculations_Enhanced2, EnergyUse.Enhanced_EnergyUse, EnergyUse.Enhanced_CO2Emissions, EnergyUse.Enhanced_LightingCost, EnergyUse.Enhanced_HeatingCost, EnergyUse.Enhanced_HWCost, EnergyUse.Enhanced_CO2EmissionsKG)

        Else

            IM.V_RecNumber = 0
            IM.V_SAPvalue = 0
            IM.V_EIvalue = 0
            IM.V_SAPrating = 0
            IM.V_EIrating = 0
            IM.V_SAPband = Nothing
            IM.V_EIband = Nothing
            IM.V_CostSaving = 0
            IM.V_SAPchange = 0
            IM.V_EIchange = 0

        End If

        ' The flag is left off on exit. Any later calculation on this object therefore uses the
        ' prices used for the rating runs unless the caller changes it.
        Me.UseLatestFuelPrices = False

        Return boolCalcsWorked

    End Function
#End Region

#Region "Energy Use"
    ''' <summary>
    ''' Fills the six ByRef outputs from one data and results pair. Which results fields are read
    ''' depends on whether the main heating is individual: individual systems use the 2xx fields,
    ''' and the other branch uses the 3xx fields.
    ''' </summary>
    Public Sub CalculateEnergyUse(ByVal objData As SAP2009Data, ByVal objCalc As SAP2009XMLresults, ByRef dblEnergyUse As Double, ByRef dblCO2Emissions As Double, ByRef dblLightingCost As Double, _
                                  ByRef dblHeatingCost As Double, ByRef dblHWCost As Double, ByRef dblCO2EmissionsKG As Double)

        Dim dblInPUFansPumpsCosts As Double
        Dim dblInSAFansPumpsCosts As Double
        Dim dblSAPumpsFansCosts As Double

        ' Energy use is the primary energy per square metre, passed through RoundUp to whole
        ' units.
        dblEnergyUse = RoundUp(objData.PrimaryEnergyM2, 0)

        ' The kg figure is kept unrounded, and the tonne figure is the kg value divided by 1000.
        If IsMH_Individual(objData.PrimaryHeatingType) Then
            dblCO2Emissions = (objCalc.dblField272 / 1000)
            dblCO2EmissionsKG = objCalc.dblField272
        Else
            dblCO2Emissions = (objCalc.dblField383 / 1000)
            dblCO2EmissionsKG = objCalc.dblField383
        End If

        ' Tonnes below 9.95 are rounded to one decimal and larger values to whole tonnes. For
        ' example, 4321 kg gives 4.321, rounded to one place, while 12345 kg gives 12.345, rounded
        ' to a whole number.
        If dblCO2Emissions < 9.95 Then
            dblCO2Emissions = RoundUp(dblCO2Emissions, 1)
        Else
            dblCO2Emissions = RoundUp(dblCO2Emissions, 0)
        End If

        If IsMH_Individual(objData.PrimaryHeatingType) Then

            dblLightingCost = RoundUp(objCalc.dblField250, 0)

            ' Pump and fan costs are energy multiplied by the pumps-and-fans price, scaled by
            ' 0.01.
            dblSAPumpsFansCosts = (objCalc.dblField230f * objCalc.dblFuelPricePumpsAndFans * 0.01)
            dblInPUFansPumpsCosts = (objCalc.dblField230g * objCalc.dblFuelPricePumpsAndFans * 0.01)

            ' Both pump and fan cost items are subtracted from heating here and added to hot water
            ' on the next line. This moves that share between the two totals without changing
            ' their sum before rounding.
            dblHeatingCost = RoundUp(objCalc.dblField240 + objCalc.dblField241 + objCalc.dblField242 + objCalc.dblField249 + objCalc.dblField249MV - dblSAPumpsFansCosts - dblInPUFansPumpsCosts + objCalc.dblField251, 0)
            ' Hot water cost adds the main and summer water heating fields, the three 342 DHW
            ' fields and the pump and fan cost moved out of heating.
            dblHWCost = RoundUp(objCalc.dblField245 + objCalc.dblField245Summer + objCalc.dblField246 + objCalc.dblField246Summer + objCalc.dblField247 + objCalc.dblField247Summer + objCalc.dblField342a_DHW + objCalc.dblField342b_DHW + objCalc.dblField342c_DHW + dblSAPumpsFansCosts + dblInPUFansPumpsCosts, 0)

        Else

            dblLightingCost = RoundUp(objCalc.dblField350, 0)

            ' Only one pump and fan item is moved in this branch. It comes from field 330g and is
            ' taken out of heating and added to hot water.
            dblInSAFansPumpsCosts = (objCalc.dblField330g * objCalc.dblFuelPricePumpsAndFans * 0.01)

            ' Heating cost sums the five 340 fields and fields 341, 349, 349MV and 351, less the
            ' moved pump and fan cost, passed through RoundUp to whole units.
            dblHeatingCost = RoundUp(objCalc.dblField340a + objCalc.dblField340b + objCalc.dblField340c + objCalc.dblField340d + objCalc.dblField340e + objCalc.dblField341 + objCalc.dblField349 + objCalc.dblField349MV - dblInSAFansPumpsCosts + objCalc.dblField351, 0)
            ' Hot water cost sums the five 342 fields, the three 342 DHW fields and fields 345 to
            ' 347, plus the pump and fan cost moved out of heating.
            dblHWCost = RoundUp(objCalc.dblField342a + objCalc.dblField342b + objCalc.dblField342c + objCalc.dblField342d + objCalc.dblField342e + objCalc.dblField342a_DHW + objCalc.dblField342b_DHW + objCalc.dblField342c_DHW + objCalc.dblField345 + objCalc.dblField346 + objCalc.dblField347 + dblInSAFansPumpsCosts, 0)

        End If

    End Sub
#End Region

End Class
