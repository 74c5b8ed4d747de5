' Produces a fresh SAP2009Data record holding the starting values for a new assessment.
' InitEnergyData creates the object, stamps it with the SAP version and with the product-database
' and ED version and date taken from helper calls, then gives every other input and result member
' a neutral default. Most members are set to zero, False or Nothing. A few get fixed text or
' numbers: the region, the transaction type, the shading, the related-party text, the "None" fuel
' and source labels, and the primary heating group. No state is shared between calls, so each call
' hands back a separate object that the caller then fills in.
Imports System
Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface



#Region " RdSAP Overall Control Program "

    ''' <summary>
    ''' Builds and returns a new record on every call and never reads or changes any member of the
    ''' class instance. Calling it again discards nothing: the earlier record is untouched and the
    ''' new one starts from the same defaults, apart from the version stamps and the survey date,
    ''' which are re-read at call time.
    ''' </summary>
    Public Function InitEnergyData() As SAP2009Data

        ' Everything below runs against this local object through the With block, so each
        ' assignment targets pData and nothing else.
        Dim pData As New SAP2009Data

        With pData
            ' The version constant and the four helper results below are the only values copied in
            ' from outside, so a record made here is tied to the versions current when it was
            ' created.
            .SAPversion = SAP_VERSION
            .ProductDatabaseVersion = GetCurrentProductDatabaseVersion()
            .ProductDatabaseDate = GetCurrentProductDatabaseDate()
            .EDVersion = GetCurrentEDVersion()
            .EDDate = GetCurrentEDDate()
            ' All rating, band and result members start at zero or Nothing, so a fresh record
            ' carries no score until the calculation fills these in.
            .TERValue = 0
            .TERRating = 0
            .DERValue = 0
            .DERrating = 0
            .EIValue = 0
            .EIRating = 0
            ' In Visual Basic, assigning Nothing leaves a reference-typed member (such as a
            ' String) empty and sets a value-typed member to its type's default. This applies to
            ' every "= Nothing" in this method.
            .EIBand = Nothing
            .SAPValue = 0
            .SAPrating = 0
            .SAPBand = Nothing
            .FEErating = 0
            .RHIWaterHeating = 0
            .RHISpaceHeating = 0
            .CSH = 0
            .ZCpass = False
            .CO2Emissions = 0
            .CO2EmissionsM2 = 0
            .PrimaryEnergy = 0
            .PrimaryEnergyM2 = 0
            .EnergyCost = 0
            ' The record starts in the new-design mode named by this constant, which matches the
            ' "New Dwelling" transaction type set a few lines down.
            .SAPSystem = SAP_SYSTEM_NEW_DESIGNED
            ' The region defaults to this exact text and WelshEPC starts False. Code that compares
            ' the region as a string will see this literal until a caller changes it.
            .Region = "England and Wales"

            .WelshEPC = False

            .ITRegion = Nothing
            ' Today gives the current date at midnight, so two records built on the same day carry
            ' equal survey dates whatever the time of the call.
            .SurveyDate = Today
            ' Like the related-party text below, this is fixed text, so any comparison against it
            ' must use the same spelling.
            .TransactionType = "New Dwelling"
            .RPD = "No related party"

            .DwellingType1 = Nothing
            .DwellingType2 = Nothing
            .YearOfConstruction = Nothing
            .ElectricityTariff = Nothing

            ' The lighting counts and the low-energy percentage all start at zero together, so
            ' they agree for a fresh record: no lights and 0 percent.
            .NoOfLights = 0
            .NoOfLowEnergyLights = 0
            .PercentLowEnergyLights = 0

            .SeparatedConservatoryPresent = False

            .MWT_TerrainType = Nothing

            .NoOfHabitableRooms = 0
            .NoOfHeatedHabitableRooms = 0

            ' The thermal-mass inputs use numbered slots. Descriptions and k-values exist only for
            ' positions 44 to 47.
            .TMPKnown = Nothing
            .ThermalMass = Nothing
            .TMPValue = 0
            .TMPDescription44 = Nothing
            .TMPDescription45 = Nothing
            .TMPDescription46 = Nothing
            .TMPDescription47 = Nothing
            .TMPKValue44 = 0
            .TMPKValue45 = 0
            .TMPKValue46 = 0
            .TMPKValue47 = 0

            ' The thermal-mass area slots run from 1 to 47, each starting at zero.
            .TMPArea1 = 0
            .TMPArea2 = 0
            .TMPArea3 = 0
            .TMPArea4 = 0
            .TMPArea5 = 0
            .TMPArea6 = 0
            .TMPArea7 = 0
            .TMPArea8 = 0
            .TMPArea9 = 0
            .TMPArea10 = 0
            .TMPArea11 = 0
            .TMPArea12 = 0
            .TMPArea13 = 0
            .TMPArea14 = 0
            .TMPArea15 = 0
            .TMPArea16 = 0
            .TMPArea17 = 0
            .TMPArea18 = 0
            .TMPArea19 = 0
            .TMPArea20 = 0
            .TMPArea21 = 0
            .TMPArea22 = 0
            .TMPArea23 = 0
            .TMPArea24 = 0
            .TMPArea25 = 0
            .TMPArea26 = 0
            .TMPArea27 = 0
            .TMPArea28 = 0
            .TMPArea29 = 0
            .TMPArea30 = 0
            .TMPArea31 = 0
            .TMPArea32 = 0
            .TMPArea33 = 0
            .TMPArea34 = 0
            .TMPArea35 = 0
            .TMPArea36 = 0
            .TMPArea37 = 0
            .TMPArea38 = 0
            .TMPArea39 = 0
            .TMPArea40 = 0
            .TMPArea41 = 0
            .TMPArea42 = 0
            .TMPArea43 = 0
            .TMPArea44 = 0
            .TMPArea45 = 0
            .TMPArea46 = 0
            .TMPArea47 = 0

            .LivingRoomArea = 0

            ' Shading is the only building-fabric input here that gets a descriptive text default
            ' instead of Nothing.
            .Shading = "Average/unknown"

            ' TBknown starts True even though the type, reference, y-value and every numbered
            ' entry below are empty or zero.
            .TBknown = True
            .TBtype = Nothing
            .TBReference = Nothing
            .TBYValue = 0
            .TBHeatLoss = 0
            ' The thermal-bridge table runs as three parallel series (source, value and length)
            ' numbered 1 to 23, so entry n is spread across TBsourcen, TBvaluen and TBlengthn. All
            ' three series start at zero.
            .TBsource1 = 0
            .TBsource2 = 0
            .TBsource3 = 0
            .TBsource4 = 0
            .TBsource5 = 0
            .TBsource6 = 0
            .TBsource7 = 0
            .TBsource8 = 0
            .TBsource9 = 0
            .TBsource10 = 0
            .TBsource11 = 0
            .TBsource11 = 0
            .TBsource12 = 0
            .TBsource13 = 0
            .TBsource14 = 0
            .TBsource15 = 0
            .TBsource16 = 0
            .TBsource17 = 0
            .TBsource18 = 0
            .TBsource19 = 0
            .TBsource20 = 0
            .TBsource21 = 0
            .TBsource22 = 0
            .TBsource23 = 0
            .TBvalue1 = 0
            .TBvalue2 = 0
            .TBvalue3 = 0
            .TBvalue4 = 0
            .TBvalue5 = 0
            .TBvalue6 = 0
            .TBvalue7 = 0
            .TBvalue8 = 0
            .TBvalue9 = 0
            .TBvalue10 = 0
            .TBvalue11 = 0
            .TBvalue11 = 0
            .TBvalue12 = 0
            .TBvalue13 = 0
            .TBvalue14 = 0
            .TBvalue15 = 0
            .TBvalue16 = 0
            .TBvalue17 = 0
            .TBvalue18 = 0
            .TBvalue19 = 0
            .TBvalue20 = 0
            .TBvalue21 = 0
            .TBvalue22 = 0
            .TBvalue23 = 0
            .TBlength1 = 0
            .TBlength2 = 0
            .TBlength3 = 0
            .TBlength4 = 0
            .TBlength5 = 0
            .TBlength6 = 0
            .TBlength7 = 0
            .TBlength8 = 0
            .TBlength9 = 0
            .TBlength10 = 0
            .TBlength11 = 0
            .TBlength11 = 0
            .TBlength12 = 0
            .TBlength13 = 0
            .TBlength14 = 0
            .TBlength15 = 0
            .TBlength16 = 0
            .TBlength17 = 0
            .TBlength18 = 0
            .TBlength19 = 0
            .TBlength20 = 0
            .TBlength21 = 0
            .TBlength22 = 0
            .TBlength23 = 0

            ' The airtightness and ventilation inputs start with no test type, zero counts of
            ' chimneys, flues, fans, vents and gas fires, and no ventilation type.
            .PressureTestType = Nothing
            .PressureTestValue = 0
            .WallStructure = Nothing
            .NoOfStoreys = 0
            .FloorType = Nothing
            .DraughtLobbyPresent = False
            .PercentDraughtStripped = 0
            .NoOfChimneysMH = 0
            .NoOfChimneysSH = 0
            .NoOfChimneysOther = 0
            .NoOfFluesMH = 0
            .NoOfFluesSH = 0
            .NoOfFluesOther = 0
            .NoOfFans = 0
            .NoOfVents = 0
            .NoOfGasFires = 0
            .NoOfShelteredSides = 0
            .VentilationType = Nothing
            .VentilationSource = Nothing
            .SFPValue = 0
            .MVHRValue = 0
            .NoOfWetRooms = 0
            .VentilationCode = 0
            .VentilationDuctingType = Nothing
            .VentilationDuctingInsulated = False
            .ApprovedInsulationScheme = False
            .VentilationDescription = Nothing
            ' The kitchen and other fan inputs come as three numbered pairs each: a specific fan
            ' power with its matching number of fans, all starting at zero.
            .KitchenSFP1 = 0
            .KitchenSFP2 = 0
            .KitchenSFP3 = 0
            .KitchenNoOfFans1 = 0
            .KitchenNoOfFans2 = 0
            .KitchenNoOfFans3 = 0
            .OtherSFP1 = 0
            .OtherSFP2 = 0
            .OtherSFP3 = 0
            .OtherNoOfFans1 = 0
            .OtherNoOfFans2 = 0
            .OtherNoOfFans3 = 0

            .SmokelessZone = False

            'Primary Fuel
            .PrimaryHeatingType = Nothing
            ' NoOfHeatingSystems is set to Nothing, not 0. If the member is numeric the two give
            ' the same result.
            .NoOfHeatingSystems = Nothing
            .FuelCodePrimary = 0
            .PrimaryHeatingFuel = Nothing
            .BoilerSelect = Nothing
            .BoilerCode = 0
            .BoilerMainType = Nothing
            .HeatingCodePrimary = 0
            .BoilerType = Nothing
            .BoilerOptions = Nothing
            .BurnerControl = Nothing
            .HetasApproved = False
            .BoilerDescription = Nothing
            .BoilerEfficiency = 0
            .BoilerEfficiencySummer = 0
            .FGHRSCode1 = 0
            .FGHRSPresent1 = False
            .FGHRSCloseCoupledStore1 = False
            .FGHRSPVPresent1 = False
            .FGHRSPVPower1 = 0
            .FGHRSPVOrientation1 = Nothing
            .FGHRSPVAngle1 = Nothing
            .FGHRSPVShading1 = Nothing
            .BoilerECase = 0
            .BoilerEWater = 0
            ' The primary heating group starts at 1, while the matching second-system member is
            ' set to 0 further down. This is one of the few non-zero numeric defaults in the
            ' method.
            .PrimaryHeatingGroup = 1
            .HeatingCodeControls = 0
            .HeatingSystemControlType = Nothing
            .PumpType = Nothing
            .OilPumpType = Nothing
            .FlueType = Nothing
            .FanAssistedPresent = False
            .WarmAirPresent = False
            .EmitterType = Nothing
            .CompensatorType = Nothing
            .ThermalStoreType = Nothing
            .BoilerInterlock = False

            'Primary Fuel 2
            .FuelCodePrimary2 = 0
            ' The second main system starts with its fuel labelled "None", while the first
            ' system's fuel above is Nothing. A check for "None" therefore behaves differently for
            ' the two systems.
            .PrimaryHeatingFuel2 = "None"
            .BoilerSelect2 = Nothing
            .BoilerCode2 = 0
            .BoilerMainType2 = Nothing
            .HeatingCodePrimary2 = 0
            .BoilerType2 = Nothing
            .BoilerOptions2 = Nothing
            .BurnerControl2 = Nothing
            ' CStr(False) turns the Boolean into the text "False", so this member gets that string
            ' rather than a Boolean value.
            .HetasApproved2 = CStr(False)
            .BoilerDescription2 = Nothing
            .BoilerEfficiency2 = 0
            .BoilerEfficiencySummer2 = 0
            ' The second system's fraction starts at zero, and it starts as not hot-water-only.
            .BoilerFraction2 = 0
            .BoilerDHWOnly2 = False
            .FGHRSCode2 = 0
            .FGHRSPresent2 = False
            .FGHRSCloseCoupledStore2 = False
            .FGHRSPVPresent2 = False
            .FGHRSPVPower2 = 0
            .FGHRSPVOrientation2 = Nothing
            .FGHRSPVAngle2 = Nothing
            .FGHRSPVShading2 = Nothing
            .BoilerECase2 = 0
            .BoilerEWater2 = 0
            .PrimaryHeatingGroup2 = 0
            .HeatingCodeControls2 = 0
            .HeatingSystemControlType2 = Nothing
            .PumpType2 = Nothing
            .OilPumpType2 = Nothing
            .FlueType2 = Nothing
            .FanAssistedPresent2 = False
            .WarmAirPresent2 = False
            .EmitterType2 = Nothing
            .CompensatorType2 = Nothing
            .ThermalStoreType2 = Nothing
            .BoilerInterlock2 = False

            ' Community heating has five numbered source slots. Slot 1 starts with its source as
            ' Nothing, slots 2 to 5 start with "None", and all five fuels start as "None".
            ' Efficiencies, fractions and codes start at zero, and only slot 1 has a CHP
            ' electrical efficiency member.
            .CommunityHeatingSource1 = Nothing
            .CommunityHeatingFuel1 = "None"
            .CommunityHeatingEfficiencyKnown1 = False
            .CommunityHeatingEfficiency1 = 0
            .CommunityHeatingFraction1 = 0
            .CHPElectricalEfficiency1 = 0
            .CommunityHeatingCode1 = 0
            .CommunityFuelCode1 = 0

            .CommunityHeatingSource2 = "None"
            .CommunityHeatingFuel2 = "None"
            .CommunityHeatingEfficiencyKnown2 = False
            .CommunityHeatingEfficiency2 = 0
            .CommunityHeatingFraction2 = 0
            .CommunityHeatingCode2 = 0
            .CommunityFuelCode2 = 0

            .CommunityHeatingSource3 = "None"
            .CommunityHeatingFuel3 = "None"
            .CommunityHeatingEfficiencyKnown3 = False
            .CommunityHeatingEfficiency3 = 0
            .CommunityHeatingFraction3 = 0
            .CommunityHeatingCode3 = 0
            .CommunityFuelCode3 = 0

            .CommunityHeatingSource4 = "None"
            .CommunityHeatingFuel4 = "None"
            .CommunityHeatingEfficiencyKnown4 = False
            .CommunityHeatingEfficiency4 = 0
            .CommunityHeatingFraction4 = 0
            .CommunityHeatingCode4 = 0
            .CommunityFuelCode4 = 0

            .CommunityHeatingSource5 = "None"
            .CommunityHeatingFuel5 = "None"
            .CommunityHeatingEfficiencyKnown5 = False
            .CommunityHeatingEfficiency5 = 0
            .CommunityHeatingFraction5 = 0
            .CommunityHeatingCode5 = 0
            .CommunityFuelCode5 = 0

            ' The community control and distribution-loss inputs start empty, with the loss factor
            ' at zero.
            .CommunityHeatingControlType = Nothing
            .CommunityHeatingControlCode = 0
            .MainsDistributionLossFactorSource = Nothing
            .MainsDistributionLossFactor = 0
            .MainsDistributionType = Nothing

            ' Secondary heating starts with no type, zero fuel and heating codes, and no gas fire
            ' selected.
            .FuelCodeSecondary = 0
            .HeatingCodeSecondary = 0
            .SecondaryHeatingType = Nothing
            .GasFireSelect = Nothing
            .GasFireManufacturer = Nothing
            .GasFireModel = Nothing
            .GasFireTestMethod = Nothing
            .SecondaryHeatingSubType = Nothing
            .SecondaryHeatingHetasApproved = False
            ' The gas-fire efficiency is given as the text "0", not a number.
            .GasFireEfficiency = "0"

            ' No fixed air conditioning at first: every AC label is Nothing, and the EER, SEER and
            ' cooled area are zero.
            .FixedAirConditioningPresent = False
            .ACFuel = Nothing
            .ACEERKnown = False
            .ACSystemType = Nothing
            .ACEnergyLabelClass = Nothing
            .ACControlType = Nothing
            .ACEERValue = 0
            .ACSEERValue = 0
            .ACCooledArea = 0

            ' Water heating starts with zero codes and every presence flag False, including
            ' cylinder, thermostat, timer, pipe insulation and immersion. Volumes and insulation
            ' choices are Nothing, and the "other" volume and thickness are zero.
            .HeatingCodeWater = 0
            .FuelCodeWater = 0
            .HotWaterHeatingType = Nothing
            .HotWaterStoragePresent = False
            .ElectricImmersionOffPeak = False
            .WaterHeatingFuel = Nothing
            .CylinderElectricBoiler = False
            .HWOnlyBoilerSelect = Nothing
            .HWOnlyBoilerCode = 0
            .CommunityPlateHeatExchanger = False
            .StorageCombinationBoiler = Nothing
            .KeepHotFacility = Nothing
            .KeepHotElectric = 0
            .CombiTestMethod = Nothing
            .ThermalStoreCPSUairingCupboard = False
            .WinterOperatingTemperature = 0
            .PipeInsulationPresent = False
            .PipeMoreThan15 = False
            .SummerImmersionPresent = False
            .SummerImmersionType = Nothing
            .CylinderPresent = False
            .CylinderStatPresent = False
            .TimerPresent = False
            .HeatExchangerArea = 0
            .HotWaterVolume = Nothing
            .OtherHotWaterVolume = 0
            .HotWaterStorageLossKnown = False
            .HotWaterStorageLossFactor = 0
            .HotWaterInsulationType = Nothing
            .HotWaterInsulationThickness = Nothing
            .OtherHotWaterInsulationThickness = 0
            .WaterUse125Litres = False

            ' Hot-water-only heat sources come as two numbered groups. Only the first has an
            ' electrical efficiency member, and both start empty or zero.
            .DHWonlySource = Nothing
            .DHWonlyFuel = Nothing
            .DHWonlyHeatEfficiencyKnown = False
            .DHWonlyHeatEfficiency = 0
            .DHWonlyFraction = 0
            .DHWonlyElectricalEfficiency = 0
            .DHWonlyHeatingCode = 0
            .DHWonlyFuelCode = 0

            .DHWonlySource2 = Nothing
            .DHWonlyFuel2 = Nothing
            .DHWonlyHeatEfficiencyKnown2 = False
            .DHWonlyHeatEfficiency2 = 0
            .DHWonlyFraction2 = 0
            .DHWonlyHeatingCode2 = 0
            .DHWonlyFuelCode2 = 0

            .DHWOnlyCharging = Nothing

            .DHWonlyMainsDistributionLossFactorKnown = False
            .DHWonlyMainsDistributionLossFactor = 0
            .DHWonlyMainsDistributionType = Nothing

            ' Waste-water heat recovery has two numbered systems, each off with zero code and
            ' shower counts. A single shared room count follows them.
            .WWHRSPresent1 = False
            .WWHRSCode1 = 0
            .WWHRSShowersBath1 = 0
            .WWHRSShowersNoBath1 = 0

            .WWHRSPresent2 = False
            .WWHRSCode2 = 0
            .WWHRSShowersBath2 = 0
            .WWHRSShowersNoBath2 = 0

            .WWHRSRooms = 0

            ' Community and individual solar water heating both start off, with zero areas,
            ' volumes and efficiencies and no orientation, angle or shading.
            .CommunitySolarHeatingPresent = False
            .CommunityTotalFloorArea = 0
            .CommunitySolarHeatingArea = 0
            .CommunitySolarHeatingStorageVolume = 0

            .SolarHeatingPresent = False
            .SolarHeatingCollectorType = Nothing
            .SolarHeatingAreaType = Nothing
            .SolarHeatingArea = 0
            .SolarHeatingZLCEfficiencyKnown = False
            .SolarHeatingZLCEfficiency = 0
            .SolarHeatingCollectorHeatLossKnown = False
            .SolarHeatingCollectorHeatLoss = 0
            .SolarHeatingCollectorOrientation = Nothing
            .SolarHeatingCollectorAngle = Nothing
            .SolarHeatingShading = Nothing
            .SolarHeatingStorageVolumeType = Nothing
            .SolarHeatingStorageVolume = 0
            .SolarHeatingHeatPumpPresent = False

            'PV system 1
            .PVPresent = False
            ' Three photovoltaic systems share one layout of presence, power, orientation, angle
            ' and shading. The first uses unnumbered names, and the second and third add the
            ' suffixes 2 and 3.
            .PVPower = 0
            .PVOrientation = Nothing
            .PVAngle = Nothing
            .PVShading = Nothing

            'PV system 2
            .PVPresent2 = False
            .PVPower2 = 0
            .PVOrientation2 = Nothing
            .PVAngle2 = Nothing
            .PVShading2 = Nothing

            'PV system 3
            .PVPresent3 = False
            .PVPower3 = 0
            .PVOrientation3 = Nothing
            .PVAngle3 = Nothing
            .PVShading3 = Nothing

            'MWT - Small Wind Turbine
            .MWT_Present = False
            ' The wind-turbine count, rotor diameter and height start at zero, with the turbine
            ' marked absent.
            .MWT_NoOfTurbines = 0
            .MWT_RotorDiameter = 0
            .MWT_TurbineHeight = 0

            ' The HE group starts absent with zero energy saved.
            .HEPresent = False
            .HEEnergySaved = 0

            ' Six new-technology entries repeat the same six members: presence, description,
            ' energy saved and used, and the fuel for each. The first uses unnumbered names and
            ' the rest are suffixed 2 to 6. All start absent, with zero energies.
            .NTPresent = False
            .NTDescription = Nothing
            .NTEnergySaved = 0
            .NTFuelSaved = Nothing
            .NTEnergyUsed = 0
            .NTFuelUsed = Nothing

            'New Technology 2
            .NTPresent2 = False
            .NTDescription2 = Nothing
            .NTEnergySaved2 = 0
            .NTFuelSaved2 = Nothing
            .NTEnergyUsed2 = 0
            .NTFuelUsed2 = Nothing

            'New Technology 3
            .NTPresent3 = False
            .NTDescription3 = Nothing
            .NTEnergySaved3 = 0
            .NTFuelSaved3 = Nothing
            .NTEnergyUsed3 = 0
            .NTFuelUsed3 = Nothing

            'New Technology 4
            .NTPresent4 = False
            .NTDescription4 = Nothing
            .NTEnergySaved4 = 0
            .NTFuelSaved4 = Nothing
            .NTEnergyUsed4 = 0
            .NTFuelUsed4 = Nothing

            'New Technology 5
            .NTPresent5 = False
            .NTDescription5 = Nothing
            .NTEnergySaved5 = 0
            .NTFuelSaved5 = Nothing
            .NTEnergyUsed5 = 0
            .NTFuelUsed5 = Nothing

            'New Technology 6
            .NTPresent6 = False
            .NTDescription6 = Nothing
            .NTEnergySaved6 = 0
            .NTFuelSaved6 = Nothing
            .NTEnergyUsed6 = 0
            .NTFuelUsed6 = Nothing

            'Air Conditioning
            .NTACRPresent = False
            ' The NTACR count is Nothing, and its twelve numbered values NTACR1 to NTACR12 all
            ' start at zero.
            .NTACRNumber = Nothing
            .NTACR1 = 0
            .NTACR2 = 0
            .NTACR3 = 0
            .NTACR4 = 0
            .NTACR5 = 0
            .NTACR6 = 0
            .NTACR7 = 0
            .NTACR8 = 0
            .NTACR9 = 0
            .NTACR10 = 0
            .NTACR11 = 0
            .NTACR12 = 0

            'Zero Carbon house
            .ZCpresent = False
            ' ZC electricity starts at zero with ZCpresent False, separate from the ZCpass result
            ' flag set near the top.
            .ZCelectricity = 0

            'Intermittent Cooling
            .ITPresent = False
            ' The IT inputs start off, with no orientation, window openings or curtain choice and
            ' zero air-change value and percentage. The matching ITRegion member near the top is
            ' Nothing as well.
            .ITOrientation = Nothing
            .ITACHKnown = False
            .ITWindowOpening1 = Nothing
            .ITWindowOpening2 = Nothing
            .ITACHValue = 0
            .ITNightVentilation = False
            .ITCurtains = Nothing
            .ITPercentage = 0

            ' The underscore-prefixed members are set through the same With block, so this method
            ' depends on them being reachable from here. Both adjustments start at zero and the
            ' supplementary immersion flag starts False.
            ._ControlEfficiencyAdjustment = 0
            ._ControlEfficiencyAdjustment2 = 0
            ._SupplementaryImmersion = False

        End With

        ' The caller receives the only reference to this new object and owns it from here on.
        Return pData

    End Function

#End Region

End Class
