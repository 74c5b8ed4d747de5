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
            RDConvertRenewables(objRdData, objData)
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
    ''' Water heating as surveyed: from the main system (system 2 where it supplies hot water only;
    ''' by its kind: a community scheme, heat pump or micro-CHP of the product database, a combi,
    ''' storage combi, CPSU or electric CPSU, else through a cylinder; electric systems without a
    ''' boiler by an immersion), an immersion (standard tariff unless the meter is off-peak), a
    ''' community scheme for hot water only, any other heater as it is, or none, which is taken as
    ''' an electric immersion. The cylinder takes its Table S17 size and the surveyed insulation, or
    ''' the Table S18 defaults when it could not be inspected; a CPSU or storage combi its store.
    ''' A dual immersion a solid fuel boiler replaced stays for the summer. Then solar water heating,
    ''' waste water heat recovery and the boiler interlock.
    ''' </summary>
    Private Sub RDConvertWaterHeating(ByVal objRdData As RdSAP2009Data, ByRef objData As SAP2009Data)
        Dim strType As String = objRdData.WaterHeatingType
        Dim strInsulationType As String = objRdData.CylinderInsulationType
        Dim strInsulationThickness As String = objRdData.CylinderInsulationThickness
        Dim fSecond As Boolean = IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) And objRdData.BoilerDHWOnly_2
        Dim dblVolume As Double

        With objData
            If strType = "From main heating system" Then
                objRdData.pSelectedIndex = If(fSecond, 2, 1)
                If IsMH_Community(.PrimaryHeatingType) Then
                    strType = "From community scheme"
                ElseIf IsBoilerEfficiencySourceDatabase_HeatPump(objRdData.pBoilerSelect) Then
                    strType = "From heat pump"
                ElseIf IsBoilerEfficiencySourceDatabase_Cogen(objRdData.pBoilerSelect) Then
                    strType = "From micro-cogeneration"
                ElseIf objRdData.p_StorageCombi Then
                    strType = "From storage combi boiler"
                ElseIf IsMH_Combi(objRdData.pPrimaryHeatingType4) Or objRdData.p_Combi Then
                    strType = "From combi boiler"
                ElseIf IsMH_ElectricCPSU(objRdData.pPrimaryHeatingType4) Then
                    strType = "From electric CPSU"
                ElseIf IsMH_CPSU(objRdData.pPrimaryHeatingType3) Or objRdData.p_MainType = "CPSU" Then
                    strType = "From CPSU"
                ElseIf If(fSecond, .PumpType2, .PumpType) = Nothing And IsMH_Fuel_Electric(objRdData.pPrimaryHeatingType2) Then
                    ' Electric systems without a boiler heat the water with an immersion.
                    strType = "Electric immersion"
                End If
                If fSecond And Left(strType, 5) = "From " Then strType &= " (second)"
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
            ' The store of a product database CPSU or storage combi.
            If dblVolume = 0 And objRdData.p_StoreVolume > 0 And (IsWH_FromCPSU(strType) Or IsWH_FromStorageCombi(strType)) Then
                dblVolume = objRdData.p_StoreVolume
                strInsulationType = CStr(IIf(Contains(objRdData.p_StoreInsulationType, "Foam"), "Foam", "Jacket"))
                strInsulationThickness = objRdData.p_StoreInsulationThickness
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
            If fSummerImmersionDual And IsWH_FromMainHeatingSystem(strType) Then
                .SummerImmersionPresent = True
                .SummerImmersionType = "Dual"
            End If

            If objRdData.WaterHeatingType = "Community scheme - hot water only" Then
                .DHWonlySource = objRdData.DHWOnlySource
                .DHWonlyFuel = objRdData.DHWOnlyFuel
                .DHWonlyHeatEfficiencyKnown = objRdData.DHWOnlyHeatEfficiency > 0
                .DHWonlyHeatEfficiency = objRdData.DHWOnlyHeatEfficiency
                .DHWonlyFraction = CDbl(IIf(objRdData.DHWOnlyFraction > 0, objRdData.DHWOnlyFraction, 1))
                .DHWonlyElectricalEfficiency = objRdData.DHWOnlyElectricalEfficiency
                .DHWonlyHeatingCode = objRdData.DHWOnlyHeatingCode
                .DHWonlyFuelCode = objRdData.DHWOnlyFuelCode
                .DHWOnlyCharging = objRdData.DHWOnlyCharging
                .DHWonlyMainsDistributionType = CStr(IIf(objRdData.DHWOnlyMainsDistributionType = Nothing Or objRdData.DHWOnlyMainsDistributionType = s_NA,
                                                         DistributionLossSource_Unknown, objRdData.DHWOnlyMainsDistributionType))
            End If

            ' Interlock: a room thermostat, and a cylinder thermostat where the boiler heats a
            ' cylinder.
            .BoilerInterlock = RDIsRoomThermostat(.HeatingSystemControlType) And (.CylinderStatPresent Or Not (IsWH_FromMainHeating(strType) And Not fSecond And .CylinderPresent))
            .BoilerInterlock2 = RDIsRoomThermostat(.HeatingSystemControlType2) And (.CylinderStatPresent Or Not (IsWH_FromMainHeating(strType) And fSecond And .CylinderPresent))
        End With
        RDConvertSolarWaterHeating(objRdData, objData)
    End Sub

    Private Function RDIsRoomThermostat(ByVal strControlType As String) As Boolean
        Return (Contains(strControlType, "room thermostat") And Not Contains(strControlType, "no room thermostat")) Or
               Contains(strControlType, "zone control") Or Contains(strControlType, "flow switch") Or Contains(strControlType, "boiler energy manager")
    End Function

    ''' <summary>
    ''' Solar water heating with its collector as surveyed, or where its details are not known a
    ''' flat plate collector of 3 m² facing south at 30° with modest overshading and the Table H1
    ''' efficiency and heat loss; its store as surveyed, else 75 litres of solar storage in the
    ''' cylinder. Waste water heat recovery systems of the product database with the showers they
    ''' serve and the rooms with a mixer shower.
    ''' </summary>
    Private Sub RDConvertSolarWaterHeating(ByVal objRdData As RdSAP2009Data, ByRef objData As SAP2009Data)
        With objData
            .SolarHeatingPresent = objRdData.SolarHeatingPresent
            If objRdData.SolarHeatingPresent Then
                .SolarHeatingCollectorType = CStr(IIf(objRdData.SolarHeatingKnown And objRdData.SolarHeatingCollectorType <> "Flat plate", objRdData.SolarHeatingCollectorType, "Flat plate - glazed"))
                .SolarHeatingAreaType = "Aperture"
                .SolarHeatingArea = CDbl(IIf(objRdData.SolarHeatingKnown, objRdData.SolarHeatingArea, 3))
                .SolarHeatingZLCEfficiencyKnown = objRdData.SolarHeatingKnown And objRdData.SolarHeatingCollectorSource = "Declared value"
                .SolarHeatingZLCEfficiency = objRdData.SolarHeatingZLCEfficiency
                .SolarHeatingCollectorHeatLossKnown = .SolarHeatingZLCEfficiencyKnown
                .SolarHeatingCollectorHeatLoss = objRdData.SolarHeatingAreaCollectorHeatLoss
                .SolarHeatingCollectorOrientation = CStr(IIf(objRdData.SolarHeatingKnown, objRdData.SolarHeatingCollectorOrientation, "South"))
                .SolarHeatingCollectorAngle = CStr(IIf(objRdData.SolarHeatingKnown, objRdData.SolarHeatingCollectorAngle, "30 degrees"))
                .SolarHeatingShading = CStr(IIf(objRdData.SolarHeatingKnown, objRdData.SolarHeatingShading, "Modest"))
                .SolarHeatingHeatPumpPresent = objRdData.SolarHeatingPumpType = "PV powered"
                If objRdData.SolarHeatingStorageKnown Then
                    .SolarHeatingStorageVolumeType = CStr(IIf(objRdData.SolarHeatingStorageCombined, "Combined cylinder", "Separate solar cylinder"))
                    .SolarHeatingStorageVolume = objRdData.SolarHeatingStorageVolume
                Else
                    .SolarHeatingStorageVolumeType = "Combined cylinder"
                    .SolarHeatingStorageVolume = 75
                End If
            End If

            .WWHRSRooms = CInt(IIf(objRdData.WWHRSRooms2 + objRdData.WWHRSRooms3 > 0, objRdData.WWHRSRooms2 + objRdData.WWHRSRooms3, objRdData.WWHRSRooms))
            .WWHRSPresent1 = objRdData.WWHRSPresent1
            .WWHRSCode1 = objRdData.WWHRSCode1
            .WWHRSShowersBath1 = objRdData.WWHRSShowersBath1
            .WWHRSShowersNoBath1 = objRdData.WWHRSShowersNoBath1
            .WWHRSPresent2 = objRdData.WWHRSPresent2
            .WWHRSCode2 = objRdData.WWHRSCode2
            .WWHRSShowersBath2 = objRdData.WWHRSShowersBath2
            .WWHRSShowersNoBath2 = objRdData.WWHRSShowersNoBath2
            ._WWHRSIllustrative1 = objRdData._WWHRSIllustrative1
            ._WWHRSIllustrative2 = objRdData._WWHRSIllustrative2
        End With
    End Sub

    ''' <summary>
    ''' Table S5: open chimneys and flues of the heating appliances, flueless gas fires, extract
    ''' fans by age band and room count, sheltered sides, draught lobby and the wall structure.
    ''' Mechanical ventilation takes the Table 4g defaults: extract at 0.8 W/(l/s), balanced with
    ''' heat recovery at 2.0 W/(l/s) and 66% efficiency.
    ''' </summary>
    Private Sub RDConvertVentilation(ByVal objRdData As RdSAP2009Data, ByRef objData As SAP2009Data)
        Dim objValue As Object = Nothing
        Dim fFlat As Boolean = objRdData.DwellingType1 = "Flat" Or objRdData.DwellingType1 = "Maisonette"

        With objData
            Select Case objRdData.VentilationType
                Case "Mechanical"
                    .VentilationType = "Mechanical extract (centralised)"
                    .VentilationSource = VENTILATION_SOURCE_LIST
                    .SFPValue = 0.8
                Case "Mechanical with Heat Recovery"
                    .VentilationType = "Balanced mechanical (heat recovery)"
                    .VentilationSource = VENTILATION_SOURCE_LIST
                    .SFPValue = 2.0
                    .MVHRValue = 66
                Case Else
                    .VentilationType = "Natural"
            End Select
            .NoOfChimneysOther = objRdData.NoOfOpenChimneys
            If objRdData.FlueType = "Open" Then .NoOfFluesMH = 1
            If IsMH_TwoHeatingSystems(.NoOfHeatingSystems) And objRdData.FlueType_2 = "Open" Then .NoOfFluesMH += 1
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
            .PressureTestType = PRESSURE_TEST_NONE

            ' Flats and maisonettes up to the third storey above ground have 4 sheltered sides.
            .NoOfShelteredSides = CDbl(IIf(fFlat And objRdData.BlockFloorLevel <= 3, 4, 2))
            .DraughtLobbyPresent = fFlat And (objRdData.BlockCorridorType = "Heated Corridor" Or objRdData.BlockCorridorType = "Unheated Corridor")
            .WallStructure = CStr(IIf(objRdData.WallConstructionMain = "Timber Frame", "Timber frame", "Masonry"))
        End With
    End Sub

    ''' <summary>
    ''' S11: photovoltaics as surveyed (up to three arrays) or, where their details are not known,
    ''' 0.12 kWp a m² of the surveyed share of the roof area, facing south at 30° with modest
    ''' overshading (the peak power kept in the survey); a wind turbine as surveyed, else one of
    ''' 2 m rotor diameter 2 m above the ridge; fixed air conditioning cooling the whole dwelling at
    ''' the Table 10c default efficiency.
    ''' </summary>
    Private Sub RDConvertRenewables(ByRef objRdData As RdSAP2009Data, ByRef objData As SAP2009Data)
        Dim dblRoofArea As Double = objRdData._RoofArea + objRdData._RoofAreaExtension + objRdData._RoofAreaExtension2 + objRdData._RoofAreaExtension3 + objRdData._RoofAreaExtension4 +
                                    objRdData.RoofFloorArea + objRdData.RoofFloorAreaExtension + objRdData.RoofFloorAreaExtension2 + objRdData.RoofFloorAreaExtension3 + objRdData.RoofFloorAreaExtension4

        With objData
            .PVPresent = objRdData.PVPresent
            If objRdData.PVPresent And objRdData.PVKnown Then
                .PVPower = objRdData.PVPower : .PVOrientation = objRdData.PVOrientation : .PVAngle = objRdData.PVAngle : .PVShading = objRdData.PVShading
                .PVPresent2 = objRdData.PVPower2 > 0
                .PVPower2 = objRdData.PVPower2 : .PVOrientation2 = objRdData.PVOrientation2 : .PVAngle2 = objRdData.PVAngle2 : .PVShading2 = objRdData.PVShading2
                .PVPresent3 = objRdData.PVPower3 > 0
                .PVPower3 = objRdData.PVPower3 : .PVOrientation3 = objRdData.PVOrientation3 : .PVAngle3 = objRdData.PVAngle3 : .PVShading3 = objRdData.PVShading3
            ElseIf objRdData.PVPresent Then
                .PVPower = 0.12 * dblRoofArea * objRdData.PVPercentage / 100
                .PVOrientation = "South"
                .PVAngle = "30 degrees"
                .PVShading = "Modest"
            End If
            objRdData._PVPower = .PVPower + .PVPower2 + .PVPower3

            .MWT_Present = objRdData.WTPresent
            If objRdData.WTPresent Then
                .MWT_NoOfTurbines = CInt(IIf(objRdData.WTKnown, objRdData.WTNoOfTurbines, 1))
                .MWT_RotorDiameter = CDbl(IIf(objRdData.WTKnown, objRdData.WTRotorDiameter, 2))
                .MWT_TurbineHeight = CDbl(IIf(objRdData.WTKnown, objRdData.WTTurbineHeight, 2))
            End If

            .FixedAirConditioningPresent = objRdData.FixedAirConditioningPresent
            If .FixedAirConditioningPresent Then
                .ACFuel = "Electricity"
                .ACEERKnown = False
                .ACCooledArea = .Envelopes.Where(Function(objEnvelope) IsEnvelopeTypeFloor(objEnvelope.EnvelopeTypeCode)).Sum(Function(objEnvelope) objEnvelope.Area)
            End If
        End With
    End Sub

End Class
