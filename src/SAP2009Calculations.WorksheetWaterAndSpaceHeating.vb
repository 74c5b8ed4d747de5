Option Compare Text

Imports System.Math

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region " Calculations - Section 4, water heating"

    ''' <summary>
    ''' (42) to (65): occupancy, demand (Tables 1c/1d), distribution, storage (Tables 2, 2a, 2b),
    ''' primary circuit (Table 3, Table H5 with solar) and combi losses (Tables 3a to 3c), solar
    ''' water heating and WWHRS (Appendices H and G), the output of the water heater and its gains.
    ''' A summer immersion heats the water from June to September with the boiler off.
    ''' </summary>
    Private Sub CalculateSAP_WaterHeating(ByRef pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults)
        Dim strType As String = pData.HotWaterHeatingType
        Dim fPointOfUse As Boolean
        Dim fStorage As Boolean
        Dim dblVolume As Double
        Dim dblSolarVolume As Double
        Dim dblThickness As Double
        Dim strInsulation As String
        Dim dblTemperatureFactor As Double
        Dim fSummerImmersion As Boolean = pData.SummerImmersionPresent
        Dim j As Integer
        Dim T As Integer

        With pCalc
            .dblField42 = If(.dblField4 > 13.9, 1 + 1.76 * (1 - Exp(-0.000349 * (.dblField4 - 13.9) ^ 2)) + 0.0013 * (.dblField4 - 13.9), 1)
            .dblField43 = (25 * .dblField42 + 36) * If(pData.WaterUse125Litres, 0.95, 1)
            For j = 1 To 12
                T = j - 1
                .aField44(T) = GetMonthlyValue("HotWaterUse", j) * .dblField43
                .aField45(T) = 4.19 * .aField44(T) * .aField41(T) * GetMonthlyValue("TemperatureRise", j) / 3600
            Next
            .dblField44 = .aField44.Sum()
            .dblField45 = .aField45.Sum()

            ' Instantaneous heating at the point of use has no distribution or storage losses.
            fPointOfUse = IsWH_Instantaneous(strType) Or strType = "None" Or strType = Nothing

            ' Storage volume: the cylinder or store, 110 litres for community heating without one
            ' in the dwelling, none for an instantaneous combi.
            strInsulation = pData.HotWaterInsulationType
            If pData.HotWaterInsulationThickness = TB_SOURCE_OTHER Then
                dblThickness = pData.OtherHotWaterInsulationThickness
            Else
                dblThickness = Val(pData.HotWaterInsulationThickness)
            End If
            dblVolume = If(pData.HotWaterVolume = TB_SOURCE_OTHER, pData.OtherHotWaterVolume, Val(pData.HotWaterVolume))
            If fPointOfUse Or IsWH_FromCombi(strType) Then
                fStorage = False
            ElseIf (IsWH_FromCommunityScheme(strType) Or IsWH_CommunityHotWaterOnly(strType)) And Not pData.CylinderPresent Then
                fStorage = True
                dblVolume = 110
                strInsulation = "Factory insulated"
                dblThickness = 50
            Else
                fStorage = dblVolume > 0
            End If

            ' (47) to (49) from a declared loss (kWh/day), else (50) to (54) from the cylinder
            ' volume and insulation; (55) the daily loss.
            If fStorage Then
                dblTemperatureFactor = GetStorageTemperatureFactor(pData, dblVolume)
                If pData.HotWaterStorageLossKnown Then
                    .dblField47 = pData.HotWaterStorageLossFactor
                    .dblField48 = dblTemperatureFactor
                    .dblField49 = .dblField47 * .dblField48
                    .dblField55 = .dblField49
                Else
                    .dblField50 = dblVolume
                    .dblField51 = GetHotWaterStorageLossFactor(strInsulation, dblThickness)
                    .dblField52 = (120 / dblVolume) ^ (1 / 3)
                    .dblField53 = dblTemperatureFactor
                    .dblField54 = .dblField50 * .dblField51 * .dblField52 * .dblField53
                    .dblField55 = .dblField54
                End If
                ' A solar store in the same vessel keeps its own share of the loss out of (57).
                If pData.SolarHeatingPresent And pData.SolarHeatingStorageVolumeType = "Combined cylinder" Then
                    dblSolarVolume = Min(pData.SolarHeatingStorageVolume, dblVolume)
                End If
            Else
                dblVolume = 0
            End If

            .dblField58 = If(fPointOfUse, 0, GetPrimaryCircuitLoss(pData, fStorage))

            For j = 1 To 12
                T = j - 1
                If Not fPointOfUse Then .aField46(T) = 0.15 * .aField45(T)
                .aField56(T) = .dblField55 * .aField41(T)
                .aField57(T) = If(dblVolume > 0, .aField56(T) * (dblVolume - dblSolarVolume) / dblVolume, 0)
                If pData.SolarHeatingPresent And pData.CylinderStatPresent Then
                    .aPrimaryCircuitLossFactor(T) = GetMonthlyValue("Solar_H5", j)
                End If
                ' With a summer immersion the primary circuit is off from June to September.
                If Not (fSummerImmersion And j >= 6 And j <= 9) Then
                    .aField59(T) = .dblField58 / 365 * .aField41(T) * .aPrimaryCircuitLossFactor(T)
                End If
                .aField59Summer(T) = .aField59(T)
                .aField61(T) = GetCombiLoss(pData, pCalc, dblVolume, T)
                .aField62(T) = 0.85 * .aField45(T) + .aField46(T) + .aField57(T) + .aField59(T) + .aField61(T)
                .aField64(T) = .aField62(T)
            Next
            .dblField58Summer = .aField59Summer.Sum()
        End With

        ' (63) solar input, negative; WWHRS savings go straight into (64).
        If pData.SolarHeatingPresent Or (pData.WWHRSPresent1 And pData.WWHRSRooms > 0) Then
            CalculateSAP_Solar(pData, pCalc)
        End If

        With pCalc
            For j = 1 To 12
                T = j - 1
                .aField64(T) = Max(.aField64(T) + .aField63(T), 0)
                .aField65(T) = 0.25 * (0.85 * .aField45(T) + .aField61(T)) + 0.8 * (.aField46(T) + .aField57(T) + .aField59(T))
            Next
        End With
        SplitWaterHeatingOutput(pData, pCalc)
    End Sub

    ''' <summary>
    ''' (64) and its split into the water heater's share and, with a summer immersion, the
    ''' immersion's share from June to September; again after FGHRS has changed (64).
    ''' </summary>
    Private Sub SplitWaterHeatingOutput(ByVal pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults)
        With pCalc
            For T As Integer = 0 To 11
                If pData.SummerImmersionPresent And T >= 5 And T <= 8 Then
                    .aField64Summer(T) = .aField64(T)
                    .aField64Winter(T) = 0
                Else
                    .aField64Winter(T) = .aField64(T)
                    .aField64Summer(T) = 0
                End If
            Next
            .dblField64 = .aField64.Sum()
            .dblField64Summer = .aField64Summer.Sum()
            .dblField64Winter = .aField64Winter.Sum()
        End With
    End Sub

    ''' <summary>
    ''' (61)m combi loss of month T: Table 3b or 3c for a product database combi with hot water
    ''' test data (r1 and F1; with a second test F2, F3 and the daily volume factor 100.2 - Vd,m,
    ''' not below 0), else Table 3a: 600 x fu without keep-hot (fu = (43) / 100 up to 1), the
    ''' keep-hot loss of the facility, or for a storage combi under 55 litres (600 - (Vc - 15) x
    ''' 15) x fu.
    ''' </summary>
    Private Function GetCombiLoss(ByVal pData As SAP2009Data, ByVal pCalc As SAP2009XMLresults, ByVal dblVolume As Double, ByVal T As Integer) As Double
        Dim strType As String = pData.HotWaterHeatingType
        Dim astrFields() As String = {"SeparateDHWTests", "RejectedEnergyHW_Test1", "StorageLossFactor_F1", "StorageLossFactor_F2", "StorageLossFactor_F3"}
        Dim aValues(4) As Object
        Dim objValue As Object = Nothing
        Dim strBoilerSelect As String = If(IsWH_From2ndHeatingSystem(strType), pData.BoilerSelect2, pData.BoilerSelect)
        Dim lngBoilerCode As Long = If(IsWH_From2ndHeatingSystem(strType), pData.BoilerCode2, pData.BoilerCode)
        Dim dblAnnual As Double

        If Not (IsWH_FromCombi(strType) Or IsWH_FromStorageCombi(strType)) Then Return 0

        If IsWH_FromCombi(strType) And IsBoilerEfficiencySourceDatabase_Gas(strBoilerSelect) AndAlso
           sqlFindFields(GetBoilerDatabaseTableName(strBoilerSelect), astrFields, aValues, "BoilerCode = " & lngBoilerCode, Nothing) AndAlso
           Val(NullToZLS(aValues(0), Nothing)) > 0 Then
            If Val(NullToZLS(aValues(0), Nothing)) >= 2 Then
                Return pCalc.aField45(T) * (NullToDouble(aValues(1), 0) + Max(100.2 - pCalc.aField44(T), 0) * NullToDouble(aValues(4), 0)) +
                       NullToDouble(aValues(3), 0) * pCalc.aField41(T)
            End If
            Return pCalc.aField45(T) * NullToDouble(aValues(1), 0) + NullToDouble(aValues(2), 0) * pCalc.aField41(T)
        End If

        If IsWH_FromStorageCombi(strType) Then
            dblAnnual = If(dblVolume >= 55, 0, (600 - (dblVolume - 15) * 15) * Min(pCalc.dblField43 / 100, 1))
        ElseIf pData.KeepHotFacility <> Nothing And pData.KeepHotFacility <> "None" AndAlso
               sqlFindField("991 RdSAP2009-SAP_KeepHotLosses", "KeepHotLoss", objValue, "KeepHotFacility = " & sqlText(pData.KeepHotFacility), Nothing) Then
            dblAnnual = NullToDouble(objValue, 0)
        Else
            dblAnnual = 600 * Min(pCalc.dblField43 / 100, 1)
        End If
        Return dblAnnual / 365 * pCalc.aField41(T)
    End Function

    ''' <summary>
    ''' Table 2b temperature factor for the store of this water heating type; an indirect cylinder
    ''' or store takes 1.3 without a thermostat and 0.9 with separate timing of the hot water, an
    ''' electric CPSU 1.09 + 0.012 x (winter operating temperature - 85).
    ''' </summary>
    Private Function GetStorageTemperatureFactor(ByVal pData As SAP2009Data, ByVal dblVolume As Double) As Double
        Dim strType As String = pData.HotWaterHeatingType
        Dim dblFactor As Double

        If IsWH_FromStorageCombi(strType) Then
            Return If(dblVolume >= 115, 0.82, 0.82 + 0.0022 * (115 - dblVolume))
        ElseIf IsWH_FromElectricCPSU(strType) Then
            Return 1.09 + 0.012 * (If(pData.WinterOperatingTemperature > 0, pData.WinterOperatingTemperature, 85) - 85)
        ElseIf IsWH_ElectricImmersion(strType) Then
            Return 0.6
        ElseIf IsWH_FromCPSU(strType) Or IsWH_FromThermalStore(strType) Then
            dblFactor = 0.89
        Else
            dblFactor = 0.6
        End If
        If Not pData.CylinderStatPresent Then dblFactor *= 1.3
        If pData.TimerPresent Then dblFactor *= 0.9
        Return dblFactor
    End Function

    ''' <summary>
    ''' Table 3 primary circuit loss in kWh per year: none for immersion, combi and CPSU, a store in
    ''' one casing or close-coupled by insulated pipework; 360 for community heating; else by pipe
    ''' insulation (and length to a thermal store) and cylinder thermostat.
    ''' </summary>
    Private Function GetPrimaryCircuitLoss(ByVal pData As SAP2009Data, ByVal fStorage As Boolean) As Double
        Dim strType As String = pData.HotWaterHeatingType

        If Not fStorage Or IsWH_ElectricImmersion(strType) Or IsWH_FromCombi(strType) Or IsWH_FromStorageCombi(strType) Or
           IsWH_FromCPSU(strType) Or IsWH_FromElectricCPSU(strType) Then
            Return 0
        ElseIf IsWH_FromCommunityScheme(strType) Or IsWH_CommunityHotWaterOnly(strType) Then
            Return 360
        ElseIf IsWH_FromThermalStore(strType) Then
            If pData.ThermalStoreType = "Integrated" Then Return 0
            If Not pData.PipeInsulationPresent Then Return 470
            Return If(pData.PipeMoreThan15, 280, 0)
        ElseIf pData.CylinderStatPresent Then
            Return If(pData.PipeInsulationPresent, 360, 610)
        Else
            Return If(pData.PipeInsulationPresent, 610, 1220)
        End If
    End Function

#End Region

#Region " Calculations - Sections 5 and 7, gains and controls"

    ''' <summary>
    ''' Table 5a pump and fan gains in W: a central heating pump and an oil boiler pump in heated
    ''' space 10 each, warm air fans 0.06 V (none with balanced ventilation), and with their
    ''' in-use SFP the fans of balanced ventilation without heat recovery 0.06 V and of positive
    ''' input from outside 0.12 V.
    ''' </summary>
    Private Function GetPumpsFansGains(ByVal pData As SAP2009Data, ByVal pCalc As SAP2009XMLresults) As Double
        Dim dblGains As Double = 0
        Dim fTwoSystems As Boolean = IsMH_TwoHeatingSystems(pData.NoOfHeatingSystems)

        If pData.PumpType = "Heated Space" Or (fTwoSystems And pData.PumpType2 = "Heated Space") Then dblGains += 10
        If pData.OilPumpType = "Heated Space" Or (fTwoSystems And pData.OilPumpType2 = "Heated Space") Then dblGains += 10
        If (pData.WarmAirPresent Or (fTwoSystems And pData.WarmAirPresent2)) And Not IsMEVbalanced(pData.VentilationType) Then
            dblGains += 0.06 * pCalc.dblField5
        End If
        If IsMVnoHR(pData.VentilationType) Then
            dblGains += GetMVFanPower(pData) * 0.06 * pCalc.dblField5
        ElseIf pData.VentilationType = "Positive input (from outside)" Then
            dblGains += GetMVFanPower(pData) * 0.12 * pCalc.dblField5
        End If
        Return dblGains
    End Function

    ''' <summary>
    ''' Table 4e control type and temperature adjustment from the controls table, for the control
    ''' and heating group of each main system (or the community control), and Table 4d
    ''' responsiveness. FEE takes control type 2 and responsiveness 1.
    ''' </summary>
    Private Function GetWorksheetControls(ByVal pData As SAP2009Data, ByVal intCalculationType As sapCalculationType) As WorksheetControls
        Dim objControl As New WorksheetControls
        Dim dblAdjustment2 As Double

        If intCalculationType = sapCalculationType.sapCalculationType_FEE Then
            objControl.intControlNumber = 2
            objControl.intControlNumber2 = 2
            objControl.dblResponsiveness = 1
            objControl.dblResponsiveness2 = 1
            Return objControl
        End If

        If IsMH_Community(pData.PrimaryHeatingType) Then
            GetControlType(pData.CommunityHeatingControlType, 3, objControl.intControlNumber, objControl.dblTemperatureAdjustment)
        Else
            GetControlType(pData.HeatingSystemControlType, pData.PrimaryHeatingGroup, objControl.intControlNumber, objControl.dblTemperatureAdjustment)
        End If
        objControl.dblResponsiveness = GetResponsiveness(pData.EmitterType, pData.HeatingCodePrimary)
        objControl.intControlNumber2 = objControl.intControlNumber
        objControl.dblResponsiveness2 = objControl.dblResponsiveness
        If IsMH_Individual(pData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(pData.NoOfHeatingSystems) Then
            GetControlType(pData.HeatingSystemControlType2, pData.PrimaryHeatingGroup2, objControl.intControlNumber2, dblAdjustment2)
            objControl.dblResponsiveness2 = GetResponsiveness(pData.EmitterType2, pData.HeatingCodePrimary2)
            ' Both systems heating the whole house: the adjustment is weighted by their fractions.
            objControl.dblTemperatureAdjustment = (1 - pData.BoilerFraction2) * objControl.dblTemperatureAdjustment + pData.BoilerFraction2 * dblAdjustment2
        End If
        Return objControl
    End Function

    ''' <summary>
    ''' Control type (1, 2 or 3) and temperature adjustment of a Table 4e control; a heating group
    ''' of 0 matches the control in any group. Type 1 and no adjustment if the control is not listed.
    ''' </summary>
    Private Sub GetControlType(ByVal strControlType As String, ByVal lngGroup As Long, ByRef intControlNumber As Integer, ByRef dblAdjustment As Double)
        Dim astrFields() As String = {"Control", "TemperatureAdjustment"}
        Dim aValues(1) As Object
        Dim strWhere As String = "ControlType = " & sqlText(strControlType)

        If lngGroup > 0 Then strWhere &= " AND [Group] = " & lngGroup
        intControlNumber = 1
        dblAdjustment = 0
        If sqlFindFields("991 RdSAP2009-SAP_HeatingSystemControls", astrFields, aValues, strWhere, Nothing) Then
            intControlNumber = NullToInt(aValues(0), 1)
            dblAdjustment = NullToDouble(aValues(1), 0)
        End If
    End Sub

    ''' <summary>
    ''' Table 4d responsiveness: with radiators, underfloor heating or fan coils by the emitters
    ''' (underfloor in a concrete slab 0.25, in screed 0.75, else 1); any other system from its
    ''' Table 4a row of the heating systems table (1 if none).
    ''' </summary>
    Private Function GetResponsiveness(ByVal strEmitterType As String, ByVal lngHeatingCode As Long) As Double
        Dim objValue As Object = Nothing

        If IsMH_Emitter_RadiatorsOrUnderFloor(strEmitterType) Or IsMH_Emitter_FanCoil(strEmitterType) Then
            If IsMH_Emitter_UnderFloor(strEmitterType) And Contains(strEmitterType, "concrete slab") Then Return 0.25
            If IsMH_Emitter_UnderFloor(strEmitterType) And Contains(strEmitterType, "screed") Then Return 0.75
            Return 1
        End If
        If lngHeatingCode > 0 AndAlso sqlFindField("991 RdSAP2009-SAP_HeatingSystems", "Responsiveness", objValue, "HeatingCode = " & lngHeatingCode, Nothing) Then
            Return NullToDouble(objValue, 1)
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Monthly external temperature: the region's for the latest prices and RHI, else Table U1.
    ''' </summary>
    Private Function GetExternalTemperature(ByVal pData As SAP2009Data, ByVal intMonth As Integer, ByVal intCalculationType As sapCalculationType) As Double
        If UseLatestFuelPrices Or intCalculationType = sapCalculationType.sapCalculationType_RHI Then
            Return GetRHI_ExternalTemperature(pData.ITRegion, intMonth)
        End If
        Return GetMonthlyValue("ExternalTemperature", intMonth)
    End Function

#End Region

#Region " Calculations - Sections 7 and 8, mean internal temperature and space heating"

    ''' <summary>
    ''' (85) to (94): living area and rest of dwelling temperatures through CalculateSAP_UF, _MIT
    ''' and _HPT, the whole dwelling mean with the Table 4e adjustment, and its utilisation factor.
    ''' </summary>
    Private Sub CalculateSAP_MeanTemperature(ByVal pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults,
                                             ByVal objControl As WorksheetControls, ByVal intCalculationType As sapCalculationType)
        Dim dblFraction2 As Double

        pCalc.dblField85 = dblHeatingTemperature
        pCalc.dblField91 = pData.LivingRoomArea / pCalc.dblField4
        ' (203) is the share of main heating from main system 2, which MIT reads for the rest of
        ' the dwelling.
        If IsMH_Individual(pData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(pData.NoOfHeatingSystems) Then
            dblFraction2 = pData.BoilerFraction2
        End If
        pCalc.dblField203 = dblFraction2

        With objControl
            CalculateSAP_UF(pCalc, sapTi.sapTi_LivingArea, .intControlNumber, pData.ITRegion, intCalculationType)
            CalculateSAP_MIT(pCalc, sapTi.sapTi_LivingArea, pData.ITRegion, pData.BoilerSelect, pData.BoilerCode, .intControlNumber,
                             .dblResponsiveness, pData.PrimaryHeatingType, dblFraction2, pData.NoOfHeatingSystems,
                             .intControlNumber2, .dblResponsiveness2, intCalculationType)
            CalculateSAP_HPT(pCalc, .intControlNumber, pData.NoOfHeatingSystems, .intControlNumber2, dblFraction2)
            CalculateSAP_UF(pCalc, sapTi.sapTi_RestOfDwelling, .intControlNumber, pData.ITRegion, intCalculationType)
            If pData.NoOfHeatingSystems = HeatingSystem_Separate And .intControlNumber2 <> .intControlNumber Then
                CalculateSAP_UF(pCalc, sapTi.sapTi_RestOfDwelling_MH2, .intControlNumber2, pData.ITRegion, intCalculationType)
            End If
            CalculateSAP_MIT(pCalc, sapTi.sapTi_RestOfDwelling, pData.ITRegion, pData.BoilerSelect, pData.BoilerCode, .intControlNumber,
                             .dblResponsiveness, pData.PrimaryHeatingType, dblFraction2, pData.NoOfHeatingSystems,
                             .intControlNumber2, .dblResponsiveness2, intCalculationType)

            For T As Integer = 0 To 11
                pCalc.aField92(T) = pCalc.dblField91 * pCalc.aField87(T) + (1 - pCalc.dblField91) * pCalc.aField90(T)
                pCalc.aField93(T) = pCalc.aField92(T) + .dblTemperatureAdjustment
            Next
            CalculateSAP_UF(pCalc, sapTi.sapTi_WholeDwelling, .intControlNumber, pData.ITRegion, intCalculationType)
        End With
    End Sub

    ''' <summary>
    ''' (95) to (99): useful gains, heat loss at the mean temperature and the space heating
    ''' requirement for October to May, none below zero; kWh per month, year and m².
    ''' </summary>
    Private Sub CalculateSAP_SpaceHeating(ByVal pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults, ByVal intCalculationType As sapCalculationType)
        Dim T As Integer

        With pCalc
            .dblField98 = 0
            For j As Integer = 1 To 12
                T = j - 1
                .aField95(T) = .aField94(T) * .aField84(T)
                .aField96(T) = GetExternalTemperature(pData, j, intCalculationType)
                .aField97(T) = .aField39(T) * (.aField93(T) - .aField96(T))
                If IsHeatingMonth(j) Then
                    .aField98(T) = Max(0.024 * (.aField97(T) - .aField95(T)) * .aField41(T), 0)
                Else
                    .aField98(T) = 0
                End If
                .dblField98 += .aField98(T)
            Next
            .dblField99 = .dblField98 / .dblField4
        End With
    End Sub

    ''' <summary>
    ''' (100) to (109): for fixed air conditioning (always for FEE) the summer gains, loss
    ''' utilisation and cooling requirement of June to August at 24 °C, the cooled fraction and the
    ''' intermittency factor 0.25; (109) fabric energy efficiency = (99) + (108).
    ''' </summary>
    Private Sub CalculateSAP_SpaceCooling(ByVal pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults,
                                          ByVal objControl As WorksheetControls, ByVal intCalculationType As sapCalculationType)
        Dim T As Integer

        If pData.FixedAirConditioningPresent Or intCalculationType = sapCalculationType.sapCalculationType_FEE Then
            CalculateSAP_InternalGains(pCalc, pData, New CO2Record, 0, True, False, intCalculationType)
            CalculateSAP_SolarGains(pCalc, pData, True, intCalculationType)
            CalculateSAP_UFC(pCalc, pData.ITRegion)
            With objControl
                CalculateSAP_SummerHeatingRequirement(pData, pCalc, .intControlNumber, .dblResponsiveness, .intControlNumber2,
                                                      .dblResponsiveness2, .dblTemperatureAdjustment)
            End With

            With pCalc
                .dblField104 = 0
                .dblField105 = Min(pData.ACCooledArea / .dblField4, 1)
                .dblField107 = 0
                For j As Integer = 1 To 12
                    T = j - 1
                    If IsSummerMonth(j) Then
                        .aField100(T) = .aField39(T) * (dblSummerTemperature - GetCoolingValue(GetCoolingFieldNameMET(j), pData.ITRegion))
                        .aField102(T) = .aField101(T) * .aField100(T)
                        .aField104(T) = Max(0.024 * (.aField103(T) - .aField102(T)) * .aField41(T), 0)
                        If .aField104(T) < 3 * .aField98(T) Then .aField104(T) = 0
                        .aField106(T) = 0.25
                    End If
                    .aField107(T) = .aField104(T) * .dblField105 * .aField106(T)
                    .dblField104 += .aField104(T)
                    .dblField107 += .aField107(T)
                Next
                .dblField106 = 0.25
                .dblField108 = .dblField107 / .dblField4
            End With
        End If
        pCalc.dblField109 = pCalc.dblField99 + pCalc.dblField108
    End Sub

#End Region

End Class
