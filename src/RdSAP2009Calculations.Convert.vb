Option Compare Text

Imports System.Data.SqlClient

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

    ''' <summary>
    ''' Expands the RdSAP 2009 (9.91) survey objRdData into the full SAP data objData by the rules
    ''' of SAP 2009 Appendix S, then rates it with CalculateSAP2009 into objCalc unless
    ''' fConvertOnly. The envelope and window index fields are left 1-based for RDAdjustIndexes, and
    ''' the derived U-values and areas are written back to objRdData, with the results of a SAP
    ''' rating that FormatReducedEnergyCalculatedFields saves. A missing required answer
    ''' stops the run with ErrorFieldNameRDSAP and ErrorPageIndexRDSAP set. fStandalone goes to
    ''' CalculateSAP2009, which shows its error message only then.
    ''' </summary>
    Public Function CalculateRDSAP2009(ByRef objRdData As RdSAP2009Data, ByRef objData As SAP2009Data, ByRef objCalc As SAP2009XMLresults,
                                       ByVal intCalculationType As sapCalculationType, ByVal fCalculateImprovements As Boolean,
                                       ByVal intImprovementIndex As Integer, ByVal strImprovementMeasure As String,
                                       ByVal fConvertOnly As Boolean, ByVal fStandalone As Boolean) As Boolean
        Dim fOpen As Boolean
        Dim fOK As Boolean

        CalculateRDSAP2009_Initialise()
        intRDSAPcounter += 1
        Me.fCalculateImprovements = fCalculateImprovements
        If fCalculateImprovements Then Me.strImprovementMeasure = strImprovementMeasure
        fWelshEPC = objRdData.WelshEPC

        fOpen = sqlIsConnectionOpen()
        If Not fOpen Then sqlOpenConnection()

        fOK = Not RDIsSurveyIncomplete(objRdData)
        If fOK Then
            objData = InitEnergyData()
            RDConvertGeneral(objRdData, objData)
            RDConvertBuildingParts(objRdData, objData)
            RDConvertMainHeating(objRdData, objData)
            RDConvertWaterHeating(objRdData, objData)
            RDConvertVentilation(objRdData, objData)
            ' The energy banding reads the net areas of roofs and floors too.
            For i As Integer = 1 To intEnvCount
                If objData.Envelopes(i).AreaNet = 0 Then objData.Envelopes(i).AreaNet = objData.Envelopes(i).Area
            Next
            ' Slot 0 was never filled. The index fields keep counting from 1 until RDAdjustIndexes.
            RDDeleteEnvelope(objData, 0)
        End If

        If Not fOpen Then sqlCloseConnection()

        If fOK And Not fConvertOnly Then
            fOK = CalculateSAP2009(objData, objCalc, intCalculationType, fStandalone)
            If fOK And intCalculationType = sapCalculationType.sapCalculationType_SAP Then
                objRdData.SAPValue = objData.SAPValue
                objRdData.SAPrating = CInt(objData.SAPrating)
                objRdData.SAPBand = objData.SAPBand
                objRdData.EIValue = objData.EIValue
                objRdData.EIRating = CInt(objData.EIRating)
                objRdData.EIBand = objData.EIBand
                objRdData.RHISpaceHeating = objData.RHISpaceHeating
                objRdData.RHIWaterHeating = objData.RHIWaterHeating
                objRdData.CO2Emissions = objData.CO2Emissions
                objRdData.CO2EmissionsM2 = objData.CO2EmissionsM2
                objRdData.CO2EmissionsKG = objData.CO2EmissionsKG
                objRdData.PrimaryEnergy = objData.PrimaryEnergy
                objRdData.PrimaryEnergyM2 = objData.PrimaryEnergyM2
                objRdData.EnergyCost = objData.EnergyCost
                objRdData.EnergyCostM2 = objData.EnergyCostM2
            End If
            If Not fOK Then
                strErrorFieldNameRDSAP = ErrorFieldName
                lngErrorPageIndexRDSAP = ErrorPageIndex
            End If
        End If

        Return fOK
    End Function

    ''' <summary>
    ''' True when an answer the conversion cannot do without is empty; the first one found is
    ''' reported through the RdSAP error fields, with the input page that holds it.
    ''' </summary>
    Private Function RDIsSurveyIncomplete(ByVal objRdData As RdSAP2009Data) As Boolean
        With objRdData
            ' Or evaluates every test, and only the first missing answer is recorded.
            Return RDIsAnswerMissing(.DwellingType1, "DwellingType1", lsClassificationIndex) Or
                   RDIsAnswerMissing(.DwellingType2, "DwellingType2", lsClassificationIndex) Or
                   RDIsAnswerMissing(.AgeBandMain, "AgeBandMain", lsClassificationIndex) Or
                   RDIsAnswerMissing(CStr(IIf(.GroundFloorArea > 0, .GroundFloorArea, Nothing)), "GroundFloorArea", lsDimensionsIndex) Or
                   RDIsAnswerMissing(.WallConstructionMain, "WallConstructionMain", lsWallsIndex) Or
                   RDIsAnswerMissing(.WallInsulationMain, "WallInsulationMain", lsWallsIndex) Or
                   RDIsAnswerMissing(.WindowAreaMain, "WindowAreaMain", lsWindowsIndex) Or
                   RDIsAnswerMissing(.GroundFloorType, "GroundFloorType", lsFloorsIndex) Or
                   RDIsAnswerMissing(.RoofConstructionMain, "RoofConstructionMain", lsRoofsIndex) Or
                   RDIsAnswerMissing(.PrimaryHeatingType1, "PrimaryHeatingType1", lsMainHeatingIndex) Or
                   RDIsAnswerMissing(.WaterHeatingType, "WaterHeatingType", lsWaterHeatingIndex)
        End With
    End Function

    Private Function RDIsAnswerMissing(ByVal strValue As String, ByVal strFieldName As String, ByVal lngPageIndex As Long) As Boolean
        ' Nothing and an empty string compare equal.
        If strValue <> Nothing Then Return False
        If strErrorFieldNameRDSAP = Nothing Then
            strErrorFieldNameRDSAP = strFieldName
            lngErrorPageIndexRDSAP = lngPageIndex
        End If
        Return True
    End Function

    ''' <summary>
    ''' The dwelling as a whole: classification, climate region, rooms, lighting, and the Appendix S
    ''' defaults for thermal mass (250) and thermal bridging (y by age band, Table S13).
    ''' </summary>
    Private Sub RDConvertGeneral(ByVal objRdData As RdSAP2009Data, ByRef objData As SAP2009Data)
        Dim objValue As Object = Nothing

        With objData
            .PropertyCode = objRdData.PropertyCode
            .EnergyCode = objRdData.EnergyCode
            .SAPSystem = SAP_SYSTEM_EXISTING
            .Region = objRdData.Region
            .ITRegion = objRdData.Region2
            .WelshEPC = objRdData.WelshEPC
            .SurveyDate = objRdData.SurveyDate
            .TransactionType = objRdData.TransactionType
            If sqlFindField("991 RdSAP2009-ED_RPD", "EnglishText", objValue, "Code = " & objRdData.RPD, Nothing) Then .RPD = NullToZLS(objValue, .RPD)
            .DwellingType1 = objRdData.DwellingType1
            .DwellingType2 = objRdData.DwellingType2
            .YearOfConstruction = objRdData.AgeBandMain
            .MWT_TerrainType = objRdData.TerrainType
            .NoOfHabitableRooms = objRdData.NoOfRooms
            .NoOfHeatedHabitableRooms = objRdData.NoOfHeatedRooms
            .NoOfStoreys = objRdData.NoOfStoreys
            .PercentDraughtStripped = objRdData.PercentDraughtStripped

            ' The share of fixed outlets with low energy lamps, from the counts when there are any.
            .NoOfLights = objRdData.NoOfLights
            .NoOfLowEnergyLights = objRdData.NoOfLEL
            .PercentLowEnergyLights = CInt(IIf(objRdData.NoOfLights > 0, Math.Round(100 * objRdData.NoOfLEL / Math.Max(objRdData.NoOfLights, 1)), objRdData.LELPercentage))

            .TMPKnown = SELECT_TMP
            .ThermalMass = "Medium"
            .TMPValue = 250
            .TBknown = False
            Select Case objRdData.AgeBandMain
                Case "J" : .TBYValue = 0.11
                Case "K" : .TBYValue = 0.08
                Case Else : .TBYValue = 0.15
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Main heating: system 1 and, where the survey has one, system 2 (heating the whole dwelling
    ''' with system 1 or separate parts of it, its fraction the share of the floor area it serves, or
    ''' hot water only), or a community scheme; the electricity tariff (S12, unless an improvement
    ''' run sets it); the secondary system as recorded, or assumed as portable electric heaters where
    ''' habitable rooms are unheated or the main system is off-peak storage or slab underfloor
    ''' heating.
    ''' </summary>
    Private Sub RDConvertMainHeating(ByVal objRdData As RdSAP2009Data, ByRef objData As SAP2009Data)
        Dim objSystem2 As New SAP2009Data
        Dim objValue As Object = Nothing

        With objData
            .NoOfHeatingSystems = HeatingSystem_Single
            RDConvertHeatingSystem(objRdData, 1, objData)
            If RDIsCommunity(objRdData.PrimaryHeatingType1) Then
                RDConvertCommunityHeating(objRdData, objData)
            ElseIf objRdData.PrimaryHeatingType1_2 <> Nothing And objRdData.PrimaryHeatingType1_2 <> "None" Then
                RDConvertHeatingSystem(objRdData, 2, objSystem2)
                .NoOfHeatingSystems = If(objRdData.HeatingSeparate, HeatingSystem_Separate, HeatingSystem_WholeHouse)
                .BoilerFraction2 = If(objRdData.BoilerDHWOnly_2, 0, objRdData.BoilerFraction_2)
                .BoilerDHWOnly2 = objRdData.BoilerDHWOnly_2
                .PrimaryHeatingFuel2 = objSystem2.PrimaryHeatingFuel
                .FuelCodePrimary2 = objSystem2.FuelCodePrimary
                .BoilerSelect2 = objSystem2.BoilerSelect
                .BoilerCode2 = objSystem2.BoilerCode
                .BoilerMainType2 = objSystem2.BoilerMainType
                .BoilerType2 = objSystem2.BoilerType
                .BoilerOptions2 = objSystem2.BoilerOptions
                .HeatingCodePrimary2 = objSystem2.HeatingCodePrimary
                .BoilerEfficiency2 = objSystem2.BoilerEfficiency
                .BoilerEfficiencySummer2 = objSystem2.BoilerEfficiencySummer
                .BoilerECase2 = objSystem2.BoilerECase
                .BoilerEWater2 = objSystem2.BoilerEWater
                .PrimaryHeatingGroup2 = objSystem2.PrimaryHeatingGroup
                .HeatingSystemControlType2 = objSystem2.HeatingSystemControlType
                .HeatingCodeControls2 = objSystem2.HeatingCodeControls
                .EmitterType2 = objSystem2.EmitterType
                .FlueType2 = objSystem2.FlueType
                .FanAssistedPresent2 = objSystem2.FanAssistedPresent
                .WarmAirPresent2 = objSystem2.WarmAirPresent
                .PumpType2 = objSystem2.PumpType
                .OilPumpType2 = objSystem2.OilPumpType
                .FGHRSPresent2 = objSystem2.FGHRSPresent1
                .FGHRSCode2 = objSystem2.FGHRSCode1
                .FGHRSCloseCoupledStore2 = objSystem2.FGHRSCloseCoupledStore1
                .FGHRSPVPresent2 = objSystem2.FGHRSPVPresent1
                .FGHRSPVPower2 = objSystem2.FGHRSPVPower1
                .FGHRSPVOrientation2 = objSystem2.FGHRSPVOrientation1
                .FGHRSPVAngle2 = objSystem2.FGHRSPVAngle1
                .FGHRSPVShading2 = objSystem2.FGHRSPVShading1
                ._FGHRSIllustrative2 = objRdData._FGHRSIllustrative2
            End If
            ._FGHRSIllustrative1 = objRdData._FGHRSIllustrative1

            ' Improvement runs may set the tariff themselves.
            If strElectricityTariff <> Nothing Then
                .ElectricityTariff = strElectricityTariff
            Else
                .ElectricityTariff = RDGetElectricityTariff(objRdData.MeterType, objRdData.BoilerSelect, objRdData.PrimaryHeatingType3, objRdData.PrimaryHeatingType4,
                                                           objRdData.BoilerSelect_2, objRdData.PrimaryHeatingType3_2, objRdData.PrimaryHeatingType4_2, RDGetHeatSource(objRdData))
            End If
            If .FuelCodePrimary = 0 Then .FuelCodePrimary = RDGetFuelCodePrimary(objRdData.MeterType, .PrimaryHeatingFuel)

            ' The secondary system as recorded; its efficiency comes from Table 4a by its code.
            .SecondaryHeatingType = objRdData.SecondaryHeatingType1
            .SecondaryHeatingSubType = objRdData.SecondaryHeatingType2
            .HeatingCodeSecondary = objRdData.HeatingCodeSecondary
            .FuelCodeSecondary = objRdData.FuelCodeSecondary
            .GasFireSelect = "SAP 2009 Table 4a"
            If IsSecondaryHeatingAssumed(objRdData.NoOfRooms, objRdData.NoOfHeatedRooms, objRdData.PrimaryHeatingType1, objRdData.PrimaryHeatingType3,
                                         objRdData.PrimaryHeatingType4, objRdData.SecondaryHeatingType1) Then
                .SecondaryHeatingType = "Electricity"
                .SecondaryHeatingSubType = "Portable electric htrs"
                .HeatingCodeSecondary = 693
                .FuelCodeSecondary = 30
            End If
            If .HeatingCodeSecondary = 0 And .SecondaryHeatingType <> Nothing And .SecondaryHeatingType <> "None" AndAlso
               sqlFindField("991 RdSAP2009-SAP_HeatingSystems", "HeatingCode", objValue, "PrimaryHeatingFuel = " & sqlText(.SecondaryHeatingType) &
                            " AND BoilerOptions = " & sqlText(.SecondaryHeatingSubType) & " AND [Group] = 6", Nothing) Then
                .HeatingCodeSecondary = NullToLong(objValue, 0)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Main heating system intSystem (1 or 2) into the system 1 fields of objSystem: the Table
    ''' 4a/4b system the survey names (its row gives the code, group, wet system and oil pump) or a
    ''' product database boiler, heat pump or micro-CHP, with its controls, emitters, flue, pump and
    ''' flue gas heat recovery. No main heating is taken as portable electric heaters.
    ''' </summary>
    Private Sub RDConvertHeatingSystem(ByVal objRdData As RdSAP2009Data, ByVal intSystem As Integer, ByRef objSystem As SAP2009Data)
        Dim dr As SqlDataReader = Nothing
        Dim objValue As Object = Nothing
        Dim strWhere As String
        Dim fWetSystem As Boolean = False
        Dim fOilPump As Boolean = False

        objRdData.pSelectedIndex = intSystem
        With objSystem
            .PrimaryHeatingType = objRdData.pPrimaryHeatingType1
            .PrimaryHeatingFuel = objRdData.pPrimaryHeatingType2
            .FuelCodePrimary = objRdData.pFuelCodePrimary
            .BoilerSelect = objRdData.pBoilerSelect
            .BoilerCode = objRdData.pBoilerCode
            .BoilerMainType = objRdData.p_MainType
            .BoilerType = objRdData.pPrimaryHeatingType3
            .BoilerOptions = objRdData.pPrimaryHeatingType4
            .HeatingCodePrimary = objRdData.pHeatingCodePrimary
            .BoilerEfficiency = objRdData.pBoilerEfficiency
            .BoilerECase = objRdData.p_BoilerECase
            .BoilerEWater = objRdData.p_BoilerEWater
            .PrimaryHeatingGroup = objRdData.pPrimaryHeatingGroup
            .HeatingSystemControlType = objRdData.pPrimaryHeatingControlType
            .HeatingCodeControls = objRdData.pHeatingCodeControls
            .EmitterType = objRdData.pPrimaryHeatingEmitterType
            .FlueType = objRdData.pFlueType
            .FanAssistedPresent = objRdData.pFanAssistedPresent Or objRdData.pAutoFanAssisted
            .WarmAirPresent = objRdData.pNoOfWarmAir > 0
            .FGHRSPresent1 = objRdData.pFGHRSPresent
            .FGHRSCode1 = objRdData.pFGHRSCode
            .FGHRSCloseCoupledStore1 = objRdData.pFGHRSCloseCoupledStore
            .FGHRSPVPresent1 = objRdData.pFGHRSPVPresent
            .FGHRSPVPower1 = objRdData.pFGHRSPVPower
            .FGHRSPVOrientation1 = objRdData.pFGHRSPVOrientation
            .FGHRSPVAngle1 = objRdData.pFGHRSPVAngle
            .FGHRSPVShading1 = objRdData.pFGHRSPVShading

            If objRdData.pPrimaryHeatingType1 = "None" Then
                ' No main heating: portable electric heaters without thermostatic control.
                .PrimaryHeatingType = "Individual heating system"
                .PrimaryHeatingFuel = "Electricity"
                .FuelCodePrimary = 30
                .BoilerSelect = BOILER_SOURCE_LIST
                .BoilerType = "Electric room htrs"
                .BoilerOptions = "Portable electric htrs"
                .HeatingCodePrimary = 693
                .BoilerEfficiency = 100
                .PrimaryHeatingGroup = 6
                .HeatingSystemControlType = "No thermostatic control of room temperature"
                .HeatingCodeControls = 2601
            End If
            If RDIsCommunity(objRdData.pPrimaryHeatingType1) Then Exit Sub

            If IsBoilerEfficiencySourceDatabase(.BoilerSelect) Then
                ' A product database boiler heats water through radiators; an oil one has its pump.
                fWetSystem = True
                fOilPump = IsMH_Fuel_Oil(.PrimaryHeatingFuel)
                If IsBoilerEfficiencySourceDatabase_Gas(.BoilerSelect) AndAlso
                   sqlFindField(GetBoilerDatabaseTableName(.BoilerSelect), "EfficiencySummer", objValue, "BoilerCode = " & .BoilerCode, Nothing) Then
                    .BoilerEfficiencySummer = NullToDouble(objValue, 0)
                End If
            Else
                If .HeatingCodePrimary > 0 Then
                    strWhere = "HeatingCode = " & .HeatingCodePrimary
                Else
                    strWhere = "PrimaryHeatingType = " & sqlText(.PrimaryHeatingType) & " AND PrimaryHeatingFuel = " & sqlText(.PrimaryHeatingFuel) &
                               " AND BoilerType = " & sqlText(.BoilerType) & " AND BoilerOptions = " & sqlText(.BoilerOptions) & " AND ExcludeRDSAP = 0"
                End If
                If sqlOpenDR(dr, "991 RdSAP2009-SAP_HeatingSystems", Nothing, strWhere, Nothing, 0, 1) Then
                    .HeatingCodePrimary = NullToLong(dr("HeatingCode"), 0)
                    .PrimaryHeatingGroup = NullToInt(dr("Group"), .PrimaryHeatingGroup)
                    ' The energy banding rates the system on its efficiency.
                    If .BoilerEfficiency <= 0 Then .BoilerEfficiency = NullToDouble(dr("EfficiencyWinter"), 0)
                    fWetSystem = CBool(dr("WetSystem"))
                    fOilPump = CBool(dr("OilPump"))
                End If
                sqlCloseDR(dr)
            End If

            ' Table 5a/4f: the central heating pump (and an oil boiler's pump) in heated space.
            If fWetSystem Then .PumpType = "Heated Space"
            If fOilPump Then .OilPumpType = "Heated Space"
        End With
    End Sub

    ''' <summary>
    ''' A community scheme (S10): its heat from boilers of the scheme's fuel, from CHP (its fuel,
    ''' efficiencies and fraction as surveyed) with boilers for the rest, from a heat pump, waste heat
    ''' or geothermal heat, at the Table 4a efficiencies where the survey gives none (boilers 80%,
    ''' heat pump 300%, CHP 50% heat and 25% electricity on 35% of the heat); its charging and
    ''' controls (Table 4c(3)), and the loss of its distribution system (Table 12c, unknown if not
    ''' surveyed).
    ''' </summary>
    Private Sub RDConvertCommunityHeating(ByVal objRdData As RdSAP2009Data, ByRef objData As SAP2009Data)
        Dim objValue As Object = Nothing
        Dim dblCHPFraction As Double = CDbl(IIf(objRdData.CHPfraction > 0, objRdData.CHPfraction, 0.35))

        With objData
            .PrimaryHeatingType = "Community scheme"
            .PrimaryHeatingGroup = 3
            .BoilerSelect = BOILER_SOURCE_LIST
            .CommunityHeatingControlType = objRdData.PrimaryHeatingControlType
            .CommunityHeatingControlCode = objRdData.HeatingCodeControls
            .MainsDistributionType = CStr(IIf(objRdData.MainsDistributionType = Nothing Or objRdData.MainsDistributionType = s_NA, DistributionLossSource_Unknown, objRdData.MainsDistributionType))
            RDSetCommunitySource(objData, 2, HeatSource_None, Nothing, 0, 0)
            Select Case objRdData.PrimaryHeatingType1
                Case "Community scheme - CHP"
                    RDSetCommunitySource(objData, 1, HeatSource_CHP, objRdData.CHPFuel, CDbl(IIf(objRdData.CHPHeatEfficiency > 0, objRdData.CHPHeatEfficiency, 50)), dblCHPFraction)
                    .CHPElectricalEfficiency1 = CDbl(IIf(objRdData.CHPElectricalEfficiency > 0, objRdData.CHPElectricalEfficiency, 25))
                    RDSetCommunitySource(objData, 2, HeatSource_Boilers, objRdData.PrimaryHeatingType2, 80, 1 - dblCHPFraction)
                Case "Community scheme - heat pump"
                    RDSetCommunitySource(objData, 1, HeatSource_HeatPump, "Electricity", 300, 1)
                Case "Community scheme - waste heat"
                    RDSetCommunitySource(objData, 1, HeatSource_WasteHeat, "Waste heat from power stations", 100, 1)
                Case "Community scheme - geothermal"
                    RDSetCommunitySource(objData, 1, HeatSource_Geothermal, "Geothermal heat source", 100, 1)
                Case Else
                    RDSetCommunitySource(objData, 1, HeatSource_Boilers, objRdData.PrimaryHeatingType2, 80, 1)
            End Select
            .BoilerType = .CommunityHeatingSource1
            .BoilerOptions = s_NA
            .PrimaryHeatingFuel = .CommunityHeatingFuel1
            .FuelCodePrimary = .CommunityFuelCode1
            If sqlFindField("991 RdSAP2009-SAP_HeatingSystems", "HeatingCode", objValue, "PrimaryHeatingType = " & sqlText(.PrimaryHeatingType) &
                            " AND BoilerType = " & sqlText(.BoilerType), Nothing) Then
                .HeatingCodePrimary = NullToLong(objValue, 0)
            End If
        End With
    End Sub

    Private Sub RDSetCommunitySource(ByRef objData As SAP2009Data, ByVal intSource As Integer, ByVal strSource As String, ByVal strFuel As String,
                                     ByVal dblEfficiency As Double, ByVal dblFraction As Double)
        With objData
            If intSource = 1 Then
                .CommunityHeatingSource1 = strSource : .CommunityHeatingFuel1 = strFuel : .CommunityFuelCode1 = GetFuelCodeCommunity(strFuel)
                .CommunityHeatingEfficiency1 = dblEfficiency : .CommunityHeatingFraction1 = dblFraction
            Else
                .CommunityHeatingSource2 = strSource : .CommunityHeatingFuel2 = strFuel : .CommunityFuelCode2 = GetFuelCodeCommunity(strFuel)
                .CommunityHeatingEfficiency2 = dblEfficiency : .CommunityHeatingFraction2 = dblFraction
            End If
        End With
    End Sub

    ''' <summary>
    ''' The heat source (Ground, Water or Air) of a product database heat pump among the main
    ''' systems, which decides the tariff of an unknown meter.
    ''' </summary>
    Private Function RDGetHeatSource(ByVal objRdData As RdSAP2009Data) As String
        Dim objValue As Object = Nothing

        For intSystem As Integer = 1 To 2
            objRdData.pSelectedIndex = intSystem
            If IsBoilerEfficiencySourceDatabase_HeatPump(objRdData.pBoilerSelect) AndAlso
               sqlFindField(GetBoilerDatabaseTableName(objRdData.pBoilerSelect), "HeatSource", objValue, "BoilerCode = " & objRdData.pBoilerCode, Nothing) Then
                Return NullToZLS(objValue, Nothing)
            End If
        Next
        Return objRdData._HeatSource
    End Function

    ''' <summary>
    ''' Water heating as surveyed: from the main system (a combi, storage combi or CPSU by its
    ''' type), an immersion (standard tariff unless the meter is off-peak) or none, which is taken
    ''' as an electric immersion. The cylinder takes its Table S17 size and the surveyed insulation,
    ''' or the Table S18 defaults when it could not be inspected. Then the boiler interlock.
    ''' </summary>
    Private Sub RDConvertWaterHeating(ByVal objRdData As RdSAP2009Data, ByRef objData As SAP2009Data)
        Dim strType As String = objRdData.WaterHeatingType
        Dim strInsulationType As String = objRdData.CylinderInsulationType
        Dim strInsulationThickness As String = objRdData.CylinderInsulationThickness
        Dim dblVolume As Double
        Dim fRoomThermostat As Boolean

        With objData
            If strType = "From main heating system" Then
                If IsMH_Combi(.BoilerOptions) Or objRdData._Combi Then strType = "From combi boiler"
                If objRdData._StorageCombi Then strType = "From storage combi boiler"
                If IsMH_CPSU(.BoilerType) Then strType = "From CPSU"
                If IsMH_ElectricCPSU(.BoilerOptions) Then strType = "From electric CPSU"
                ' Electric systems without a boiler heat the water with an immersion.
                If .PumpType = Nothing And IsMH_Fuel_Electric(.PrimaryHeatingFuel) And Not IsMH_ElectricCPSU(.BoilerOptions) Then strType = "Electric immersion"
            ElseIf strType = "None" Then
                strType = "Electric immersion"
            End If
            If IsWH_ElectricImmersion(strType) And Not IsElectricityTariffOffPeak(.ElectricityTariff) Then strType = "Electric immersion"
            .HotWaterHeatingType = strType
            .ElectricImmersionOffPeak = objRdData.ElectricImmersionOffPeak
            .WaterHeatingFuel = objRdData.WaterHeatingFuel
            .HeatingCodeWater = objRdData.HeatingCodeWater
            .FuelCodeWater = objRdData.FuelCodeWater

            Select Case objRdData.CylinderSize
                Case "Normal (90-130 litres)" : dblVolume = 110
                Case "Medium (131-170 litres)" : dblVolume = 160
                Case "Large (Greater than 170 litres)" : dblVolume = 210
                Case "No Access"
                    If objRdData.WaterHeatingType = "Electric dual immersion" And objRdData.ElectricImmersionOffPeak Then
                        dblVolume = 210
                    ElseIf IsMH_Fuel_Solid(.PrimaryHeatingFuel) And IsWH_FromMainHeatingSystem(strType) Then
                        dblVolume = 160
                    Else
                        dblVolume = 110
                    End If
                Case s_NA, Nothing : dblVolume = CDbl(IIf(objRdData.WaterHeatingType = "None", 110, 0))
                Case Else : dblVolume = objRdData.OtherCylinderSize
            End Select
            If objRdData.CylinderSize = "No Access" Or objRdData.WaterHeatingType = "None" Then
                Select Case objRdData.AgeBandMain
                    Case "G", "H" : strInsulationType = "Foam" : strInsulationThickness = "25mm"
                    Case "I", "J", "K" : strInsulationType = "Foam" : strInsulationThickness = "38mm"
                    Case Else : strInsulationType = "Jacket" : strInsulationThickness = "12mm"
                End Select
            End If
            ' Volume and thickness go in as "Other" values. Foam is SAP's factory insulation, and a
            ' jacket (or none, of no thickness) a loose jacket.
            .HotWaterVolume = TB_SOURCE_OTHER
            .OtherHotWaterVolume = dblVolume
            .CylinderPresent = dblVolume > 0
            .HotWaterStoragePresent = dblVolume > 0
            .HotWaterInsulationType = CStr(IIf(strInsulationType = "Foam", "Factory insulated", "Loose jacket"))
            .HotWaterInsulationThickness = TB_SOURCE_OTHER
            .OtherHotWaterInsulationThickness = Val(strInsulationThickness)
            .CylinderStatPresent = objRdData.CylinderStatPresent
            .TimerPresent = objRdData._TimerPresent
            ' Table S18: primary pipework insulated in age band K only.
            .PipeInsulationPresent = objRdData.AgeBandMain = "K"

            ' Interlock: a room thermostat, and a cylinder thermostat where the boiler heats a
            ' cylinder.
            fRoomThermostat = (Contains(.HeatingSystemControlType, "room thermostat") And Not Contains(.HeatingSystemControlType, "no room thermostat")) Or
                              Contains(.HeatingSystemControlType, "zone control") Or Contains(.HeatingSystemControlType, "flow switch") Or
                              Contains(.HeatingSystemControlType, "boiler energy manager")
            .BoilerInterlock = fRoomThermostat And (.CylinderStatPresent Or Not (IsWH_FromMainHeating(strType) And .CylinderPresent))
        End With
    End Sub

    ''' <summary>
    ''' Table S5: open chimneys and flues of the heating appliances, flueless gas fires, extract
    ''' fans by age band and room count, sheltered sides, draught lobby and the wall structure.
    ''' </summary>
    Private Sub RDConvertVentilation(ByVal objRdData As RdSAP2009Data, ByRef objData As SAP2009Data)
        Dim objValue As Object = Nothing
        Dim fFlat As Boolean = objRdData.DwellingType1 = "Flat" Or objRdData.DwellingType1 = "Maisonette"

        With objData
            .VentilationType = CStr(IIf(objRdData.VentilationType <> Nothing, objRdData.VentilationType, "Natural"))
            .NoOfChimneysOther = objRdData.NoOfOpenChimneys
            If objRdData.FlueType = "Open" Then .NoOfFluesMH = 1
            If sqlFindField("991 RdSAP2009-SAP_SecondaryHeating", "FlueType", objValue, "HeatingType1 = " & sqlText(.SecondaryHeatingType) &
                            " AND HeatingType2 = " & sqlText(.SecondaryHeatingSubType), Nothing) AndAlso NullToZLS(objValue, Nothing) = "Open" Then
                .NoOfFluesSH = 1
            End If
            If .BoilerOptions = "Flueless gas fire" Then .NoOfGasFires += 1
            If .SecondaryHeatingSubType = "Flueless gas fire" Then .NoOfGasFires += 1

            Select Case objRdData.AgeBandMain
                Case "A", "B", "C", "D", "E" : .NoOfFans = 0
                Case "F", "G" : .NoOfFans = 1
                Case Else
                    .NoOfFans = CInt(IIf(objRdData.NoOfRooms <= 2, 1, IIf(objRdData.NoOfRooms <= 5, 2, IIf(objRdData.NoOfRooms <= 8, 3, 4))))
            End Select
            .NoOfVents = 0

            ' Flats and maisonettes up to the third storey above ground have 4 sheltered sides.
            .NoOfShelteredSides = CDbl(IIf(fFlat And objRdData.BlockFloorLevel <= 3, 4, 2))
            .DraughtLobbyPresent = fFlat And (objRdData.BlockCorridorType = "Heated Corridor" Or objRdData.BlockCorridorType = "Unheated Corridor")
            .WallStructure = CStr(IIf(objRdData.WallConstructionMain = "Timber Frame", "Timber frame", "Masonry"))
        End With
    End Sub

End Class
