' Declares plain record and flag structures nested in SAP2009Calculations, with public fields only
' and no methods, constructors or checks. The product records (boiler, cogen, cooker boiler,
' FGHRS, heat pump, MVC, MVD) mix numeric codes, descriptive strings and a DateUpdated held as
' Object, followed by fixed runs of numbered or lettered field groups instead of arrays. CO2Record
' pairs emissions with primary energy figures, and FlagsMH and FlagsWH hold Boolean switches. Each
' copy of these value types carries its own fields, and an unset field keeps its default: 0 for
' numbers, False for Booleans, Nothing for String and Object.
Imports System.Math

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    ''' <summary>
    ''' Nearly every dblEmissions field has a dblPrimaryEnergy partner with the same suffix (Main,
    ''' Main2, Secondary, Water, Water2, WaterSummer, MH_CHP, DHW_CHP, C1 to C5, HWO_CHP, HWO_C2,
    ''' HWO_C3). A new source needs both fields to keep that pairing.
    ''' </summary>
    Public Structure CO2Record
        Public dblEmissionsMain As Double
        Public dblEmissionsMain2 As Double
        Public dblPrimaryEnergyMain As Double
        Public dblPrimaryEnergyMain2 As Double
        Public dblEmissionsSecondary As Double
        Public dblPrimaryEnergySecondary As Double
        Public dblEmissionsWater As Double
        Public dblEmissionsWater2 As Double
        Public dblPrimaryEnergyWater As Double
        Public dblPrimaryEnergyWater2 As Double
        Public dblEmissionsWaterSummer As Double
        Public dblPrimaryEnergyWaterSummer As Double
        Public dblLightingEnergy As Double
        ''' <summary>
        ''' dblLightingEnergy above stands alone, with no emissions or primary energy partner in
        ''' this record. dblEfficiency starts a group of four efficiencies covering the main and
        ''' second figures, each with a Summer variant declared further down.
        ''' </summary>
        Public dblEfficiency As Double
        ''' <summary>
        ''' CHP electricity has two emissions fields, generated and distribution, but only one
        ''' primary energy field, dblPrimaryEnergyCHPelectricity.
        ''' </summary>
        Public dblEmissionsCHPelectricityGenerated As Double
        Public dblEmissionsCHPelectricityDistribution As Double
        Public dblPrimaryEnergyCHPelectricity As Double
        Public dblEfficiencySummer As Double
        Public dblEfficiency2 As Double
        Public dblEfficiency2Summer As Double
        Public dblEmissionsMH_CHP As Double
        Public dblEmissionsDHW_CHP As Double
        Public dblEmissions_C1 As Double
        Public dblEmissions_C2 As Double
        Public dblEmissions_C3 As Double
        Public dblEmissions_C4 As Double
        Public dblEmissions_C5 As Double
        ''' <summary>
        ''' The HWO group carries CHP, C2 and C3 only, while the unprefixed group runs from C1 to
        ''' C5, so there are no HWO fields for C1, C4 or C5.
        ''' </summary>
        Public dblEmissionsHWO_CHP As Double
        Public dblEmissionsHWO_C2 As Double
        Public dblEmissionsHWO_C3 As Double
        Public dblPrimaryEnergyMH_CHP As Double
        Public dblPrimaryEnergyDHW_CHP As Double
        Public dblPrimaryEnergy_C1 As Double
        Public dblPrimaryEnergy_C2 As Double
        Public dblPrimaryEnergy_C3 As Double
        Public dblPrimaryEnergy_C4 As Double
        Public dblPrimaryEnergy_C5 As Double
        Public dblPrimaryEnergyHWO_CHP As Double
        Public dblPrimaryEnergyHWO_C2 As Double
        Public dblPrimaryEnergyHWO_C3 As Double
    End Structure

    ''' <summary>
    ''' Many attributes that read like categories or yes/no values, such as Condensing, FlueType and
    ''' SeparateStore, are held as String, so tests on them are string comparisons and an unset one
    ''' is Nothing. Numeric fields default to 0, so a zero efficiency or power cannot be told apart
    ''' from a value that was never filled.
    ''' </summary>
    Public Structure BoilerRecord
        Public BoilerCode As Long
        Public ManufacturerCode As Long
        Public ProductType As String
        ''' <summary>
        ''' DateUpdated is Object and can hold a value of any type. Reading it as a date needs a
        ''' conversion or a type check, and it is Nothing when never set; this holds in every record
        ''' below that has the field.
        ''' </summary>
        Public DateUpdated As Object
        Public OriginalManufacturer As String
        Public Brand As String
        Public Model As String
        Public Version As String
        Public ID As String
        Public FirstYearOfManufacture As String
        Public LastYearOfManufacture As String
        Public Fuel As String
        Public MountingPosition As String
        Public ExposureRating As String
        Public MainType As String
        Public SubType As String
        ''' <summary>
        ''' SubTypeTable and SubTypeIndex are Integer companions to the SubType text, and nothing
        ''' here keeps the three consistent.
        ''' </summary>
        Public SubTypeTable As Integer
        Public SubTypeIndex As Integer
        Public Condensing As String
        Public FlueType As String
        Public FanAssistance As String
        ''' <summary>
        ''' The range is stored as two independent Doubles, and nothing here requires bottom to be
        ''' at or below top.
        ''' </summary>
        Public BoilerPowerBottomOfRange As Double
        Public BoilerPowerTopOfRange As Double
        Public EfficiencyClass As String
        ''' <summary>
        ''' Five separate efficiency figures (plain, winter, summer, hot water, SAP2005) sit side by
        ''' side, and callers decide which one applies.
        ''' </summary>
        Public Efficiency As Double
        Public EfficiencyWinter As Double
        Public EfficiencySummer As Double
        Public EfficiencyHotWater As Double
        Public EfficiencySAP2005 As Double
        Public EfficiencyCategory As String
        Public TestGasForLPG As String
        Public TestCorrectionForLPG As String
        Public SAPequationUsed As String
        Public Ignition As String
        Public BurnerControl As String
        Public ElectricalPowerBoilerFiring As Double
        Public ElectricalPowerBoilerNotFiring As Double
        Public StoreType As String
        Public StoreLoss As String
        Public SeparateStore As String
        Public StoreVolume As Double
        Public StoreSolarVolume As Double
        ''' <summary>
        ''' StoreInsulationThickness, StoreTemperature and StoreHeatLoss are Integer while
        ''' StoreVolume is Double. A fractional value converted into one of them rounds to the
        ''' nearest integer with ties to even, so 2.5 becomes 2 and 3.5 becomes 4.
        ''' </summary>
        Public StoreInsulationThickness As Integer
        Public StoreInsulationType As String
        Public StoreTemperature As Integer
        Public StoreHeatLoss As Integer
        Public SeparateDHWTests As String
        ''' <summary>
        ''' Two test groups follow, suffixed _Test1 and _Test2, each with fuel, electrical and
        ''' rejected energy plus a storage loss factor. StorageLossFactor_F3 has no test group of
        ''' its own.
        ''' </summary>
        Public FuelEnergyHW_Test1 As Double
        Public ElectricalEnergyHW_Test1 As Double
        Public RejectedEnergyHW_Test1 As Double
        Public StorageLossFactor_F1 As Double
        Public FuelEnergyHW_Test2 As Double
        Public ElectricalEnergyHW_Test2 As Double
        Public RejectedEnergyHW_Test2 As Double
        Public StorageLossFactor_F2 As Double
        Public StorageLossFactor_F3 As Double
        Public KeepHotFacility As String
        Public KeepHotTimer As String
        Public KeepHotElectric As Double
        Public ControlType As String
    End Structure

    Public Structure CogenRecord
        Public BoilerCode As Long
        Public ManufacturerCode As Long
        Public ProductType As String
        Public DateUpdated As Object
        ''' <summary>
        ''' APMVersionNumber is Double here but String in HeatPumpRecord, so copying it between the
        ''' two records needs a conversion.
        ''' </summary>
        Public APMVersionNumber As Double
        Public OriginalManufacturer As String
        Public Brand As String
        Public Model As String
        Public Version As String
        Public FirstYearOfManufacture As String
        Public LastYearOfManufacture As String
        Public Fuel As String
        Public Condensing As String
        Public FlueType As String
        Public ServiceProvision As String
        Public HWVessel As String
        Public EfficiencyClass As String
        ''' <summary>
        ''' Water heating efficiency and electricity used come in pairs suffixed _2 and _3; there is
        ''' no _1 pair.
        ''' </summary>
        Public EfficiencyWaterHeating_2 As Double
        Public ElectricityUsed_2 As Double
        Public EfficiencyWaterHeating_3 As Double
        Public ElectricityUsed_3 As Double
        Public CogenPowerBottomOfRange As Double
        Public CogenPowerTopOfRange As Double
        Public HeatingDuration As String
        Public SeparateCirculator As String
        ''' <summary>
        ''' The seven lettered groups A to G each hold a plant size ratio, an efficiency and an
        ''' electricity figure. TotalPlantSizeRatios is a separate Integer, and nothing here ties it
        ''' to how many groups are filled.
        ''' </summary>
        Public TotalPlantSizeRatios As Integer
        Public PlantSizeRatio_A As Double
        Public Efficiency_A As Double
        Public Electricity_A As Double
        Public PlantSizeRatio_B As Double
        Public Efficiency_B As Double
        Public Electricity_B As Double
        Public PlantSizeRatio_C As Double
        Public Efficiency_C As Double
        Public Electricity_C As Double
        Public PlantSizeRatio_D As Double
        Public Efficiency_D As Double
        Public Electricity_D As Double
        Public PlantSizeRatio_E As Double
        Public Efficiency_E As Double
        Public Electricity_E As Double
        Public PlantSizeRatio_F As Double
        Public Efficiency_F As Double
        Public Electricity_F As Double
        Public PlantSizeRatio_G As Double
        Public Efficiency_G As Double
        Public Electricity_G As Double
    End Structure

    ''' <summary>
    ''' Shares many field names and types with BoilerRecord but is a separate type. It has no
    ''' storage, hot water test or keep-hot fields and adds CaseLoss and OutputPower, so data moves
    ''' between the two field by field.
    ''' </summary>
    Public Structure CookerBoilerRecord
        Public BoilerCode As Long
        Public ManufacturerCode As Long
        Public DateUpdated As Object
        Public OriginalManufacturer As String
        Public Brand As String
        Public Model As String
        Public Version As String
        Public ID As String
        Public FirstYearOfManufacture As String
        Public LastYearOfManufacture As String
        Public Fuel As String
        Public MainType As String
        Public Condensing As String
        Public FlueType As String
        Public FanAssistance As String
        Public BoilerPowerBottomOfRange As Double
        Public BoilerPowerTopOfRange As Double
        Public CaseLoss As Double
        Public OutputPower As Double
        Public EfficiencyClass As String
        Public Efficiency As Double
        Public EfficiencyWinter As Double
        Public EfficiencySummer As Double
        Public EfficiencyHotWater As Double
        Public EfficiencySAP2005 As Double
        Public EfficiencyCategory As String
        Public TestGasForLPG As String
        Public SAPequationUsed As String
        Public Ignition As String
        Public BurnerControl As String
        Public ElectricalPowerBoilerFiring As Double
        Public ElectricalPowerBoilerNotFiring As Double
    End Structure

    ''' <summary>
    ''' The leading code field is ProductCode rather than BoilerCode, and its Long type matches
    ''' FGHRSCode1 and FGHRSCode2 in RdSAP2009Data. Six equation groups follow the heat store and
    ''' power fields, and TotalEquations is an Integer that nothing here ties to them.
    ''' </summary>
    Public Structure FGHRSRecord
        Public ProductCode As Long
        Public ManufacturerCode As Long
        Public ProductType As String
        Public DateUpdated As Object
        Public OriginalManufacturer As String
        Public Brand As String
        Public Model As String
        Public Version As String
        Public FirstYearOfManufacture As String
        Public LastYearOfManufacture As String
        Public FuelApplicable As String
        Public FuelTest As String
        Public BoilerTypes As String
        Public IntegralOnly As String
        Public HeatStore As String
        Public HeatStoreTotalVolume As Double
        Public HeatStoreRecapturedVolume As Double
        Public HeatStoreLossRate As Double
        ''' <summary>
        ''' HeatRecoveredTotal and HeatRecoveredUseful are two independent Doubles, and nothing here
        ''' requires useful to stay at or below total.
        ''' </summary>
        Public HeatRecoveredTotal As Double
        Public HeatRecoveredUseful As Double
        Public Power As Double
        Public Photovoltaic As String
        Public CableLoss As Double
        Public TotalEquations As Integer
        ''' <summary>
        ''' In group n, for example n = 3, SpaceHeating_3 goes with CoefficientACombi_3 through
        ''' CoefficientCOther_3: A, B and C for Combi and A, B and C for Other. There is no array to
        ''' index, so a reader picks fields by suffix.
        ''' </summary>
        Public SpaceHeating_1 As Double
        Public CoefficientACombi_1 As Double
        Public CoefficientBCombi_1 As Double
        Public CoefficientCCombi_1 As Double
        Public CoefficientAOther_1 As Double
        Public CoefficientBOther_1 As Double
        Public CoefficientCOther_1 As Double
        Public SpaceHeating_2 As Double
        Public CoefficientACombi_2 As Double
        Public CoefficientBCombi_2 As Double
        Public CoefficientCCombi_2 As Double
        Public CoefficientAOther_2 As Double
        Public CoefficientBOther_2 As Double
        Public CoefficientCOther_2 As Double
        Public SpaceHeating_3 As Double
        Public CoefficientACombi_3 As Double
        Public CoefficientBCombi_3 As Double
        Public CoefficientCCombi_3 As Double
        Public CoefficientAOther_3 As Double
        Public CoefficientBOther_3 As Double
        Public CoefficientCOther_3 As Double
        Public SpaceHeating_4 As Double
        Public CoefficientACombi_4 As Double
        Public CoefficientBCombi_4 As Double
        Public CoefficientCCombi_4 As Double
        Public CoefficientAOther_4 As Double
        Public CoefficientBOther_4 As Double
        Public CoefficientCOther_4 As Double
        Public SpaceHeating_5 As Double
        Public CoefficientACombi_5 As Double
        Public CoefficientBCombi_5 As Double
        Public CoefficientCCombi_5 As Double
        Public CoefficientAOther_5 As Double
        Public CoefficientBOther_5 As Double
        Public CoefficientCOther_5 As Double
        Public SpaceHeating_6 As Double
        Public CoefficientACombi_6 As Double
        Public CoefficientBCombi_6 As Double
        Public CoefficientCCombi_6 As Double
        Public CoefficientAOther_6 As Double
        Public CoefficientBOther_6 As Double
        Public CoefficientCOther_6 As Double
    End Structure

    ''' <summary>
    ''' Thirteen Boolean switches, all False in a new instance, so each one stays False until it is
    ''' set explicitly.
    ''' </summary>
    Public Structure FlagsMH
        Public fShowBurnerControl As Boolean
        Public fShowHETAS As Boolean
        Public fShowFGHRS As Boolean
        Public fShowRangeCooker As Boolean
        Public fShowPumpType As Boolean
        Public fShowOilPumpType As Boolean
        Public fShowFlueType As Boolean
        Public fShowFlueFanAssisted As Boolean
        Public fShowWarmAir As Boolean
        Public fShowEmitterType As Boolean
        Public fShowCompensatorType As Boolean
        Public fShowThermalStoreType As Boolean
        Public fShowBoilerInterlock As Boolean
    End Structure

    ''' <summary>
    ''' Twenty-one Boolean switches, all False in a new instance. fHotWaterStoragePresent is the
    ''' only member not named with the fShow prefix.
    ''' </summary>
    Public Structure FlagsWH
        Public fShowElectricImmersion As Boolean
        Public fShowWaterHeatingFuel As Boolean
        Public fShowHWOnlyBoiler As Boolean
        Public fShowCommunityPlateHeatExchanger As Boolean
        Public fShowSummerImmersionPresent As Boolean
        Public fShowStorageCombinationBoiler As Boolean
        Public fShowKeepHotFacility As Boolean
        Public fShowCombiTestMethod As Boolean
        Public fShowThermalStoreCPSUairingCupboard As Boolean
        Public fShowWinterOperatingTemperature As Boolean
        Public fShowPipeInsulationPresent As Boolean
        Public fShowPipeMoreThan15 As Boolean
        Public fShowCylinderPresent As Boolean
        Public fShowCylinderStatPresent As Boolean
        Public fShowTimerPresent As Boolean
        Public fHotWaterStoragePresent As Boolean
        Public fShowHeatExchangerArea As Boolean
        Public fShowHotWaterVolume As Boolean
        Public fShowHotWaterStorageLossFactor As Boolean
        Public fShowHotWaterInsulationType As Boolean
        Public fShowHotWaterInsulationThickness As Boolean
    End Structure

    ''' <summary>
    ''' FuelCategory and FuelType are strings placed before two Double prices. Unlike the product
    ''' records, this record has no numeric code field.
    ''' </summary>
    Public Structure FuelPricesRecord
        Public FuelCategory As String
        Public FuelType As String
        Public AdditionalPrice As Double
        Public UnitPrice As Double
        Public DateUpdated As Object
    End Structure

    ''' <summary>
    ''' Holds three numbered sets (suffix 1, 2, 3) of seven lettered groups A to G, and each group
    ''' has a plant size ratio, efficiency, electricity and an Integer hour count, giving 84 fields
    ''' addressed by name. TotalPlantSizeRatios is one Integer for all three sets, and the three air
    ''' flow rates have their own count, TotalAirFlowRates.
    ''' </summary>
    Public Structure HeatPumpRecord
        Public BoilerCode As Long
        Public ManufacturerCode As Long
        Public ProductType As String
        Public DateUpdated As Object
        Public APMVersionNumber As String
        Public OriginalManufacturer As String
        Public Brand As String
        Public Model As String
        Public Version As String
        Public VersionRDSAP As String
        Public FirstYearOfManufacture As String
        Public LastYearOfManufacture As String
        Public DataQuality As String
        Public Fuel As String
        Public EmitterType As String
        Public FlueType As String
        Public HeatSource As String
        Public ServiceProvision As String
        Public HWVessel As String
        Public VesselVolume As Double
        Public VesselHeatLoss As Double
        Public VesselHeatExchangerArea As Double
        Public EfficiencyClass As String
        Public EfficiencyWaterHeating_2 As Double
        Public ElectricityUsed_2 As Double
        Public EfficiencyWaterHeating_3 As Double
        Public ElectricityUsed_3 As Double
        Public Reversible As String
        ''' <summary>
        ''' EER and MaximumOutput are Doubles, and VentilationCode is a Long, the same type as the
        ''' other code fields.
        ''' </summary>
        Public EER As Double
        Public MaximumOutput As Double
        Public HeatingDuration As String
        Public VentilationCode As Long
        Public CompensatorEffect As String
        Public SeparateCirculator As String
        Public TotalAirFlowRates As Integer
        Public AirFlowRate_1 As Double
        Public AirFlowRate_2 As Double
        Public AirFlowRate_3 As Double
        Public TotalPlantSizeRatios As Integer
        Public PlantSizeRatio_A1 As Double
        Public Efficiency_A1 As Double
        Public Electricity_A1 As Double
        ''' <summary>
        ''' Hours fields are Integer while the other figures in their group are Double, so a
        ''' fractional hour count rounds with ties to even when assigned; 7.5 becomes 8 and 6.5
        ''' becomes 6.
        ''' </summary>
        Public Hours_A1 As Integer
        Public PlantSizeRatio_B1 As Double
        Public Efficiency_B1 As Double
        Public Electricity_B1 As Double
        Public Hours_B1 As Integer
        Public PlantSizeRatio_C1 As Double
        Public Efficiency_C1 As Double
        Public Electricity_C1 As Double
        Public Hours_C1 As Integer
        Public PlantSizeRatio_D1 As Double
        Public Efficiency_D1 As Double
        Public Electricity_D1 As Double
        Public Hours_D1 As Integer
        Public PlantSizeRatio_E1 As Double
        Public Efficiency_E1 As Double
        Public Electricity_E1 As Double
        Public Hours_E1 As Integer
        Public PlantSizeRatio_F1 As Double
        Public Efficiency_F1 As Double
        Public Electricity_F1 As Double
        Public Hours_F1 As Integer
        Public PlantSizeRatio_G1 As Double
        Public Efficiency_G1 As Double
        Public Electricity_G1 As Double
        Public Hours_G1 As Integer
        Public PlantSizeRatio_A2 As Double
        Public Efficiency_A2 As Double
        Public Electricity_A2 As Double
        Public Hours_A2 As Integer
        Public PlantSizeRatio_B2 As Double
        Public Efficiency_B2 As Double
        Public Electricity_B2 As Double
        Public Hours_B2 As Integer
        Public PlantSizeRatio_C2 As Double
        Public Efficiency_C2 As Double
        Public Electricity_C2 As Double
        Public Hours_C2 As Integer
        Public PlantSizeRatio_D2 As Double
        Public Efficiency_D2 As Double
        Public Electricity_D2 As Double
        Public Hours_D2 As Integer
        Public PlantSizeRatio_E2 As Double
        Public Efficiency_E2 As Double
        Public Electricity_E2 As Double
        Public Hours_E2 As Integer
        Public PlantSizeRatio_F2 As Double
        Public Efficiency_F2 As Double
        Public Electricity_F2 As Double
        Public Hours_F2 As Integer
        Public PlantSizeRatio_G2 As Double
        Public Efficiency_G2 As Double
        Public Electricity_G2 As Double
        Public Hours_G2 As Integer
        Public PlantSizeRatio_A3 As Double
        Public Efficiency_A3 As Double
        Public Electricity_A3 As Double
        Public Hours_A3 As Integer
        Public PlantSizeRatio_B3 As Double
        Public Efficiency_B3 As Double
        Public Electricity_B3 As Double
        Public Hours_B3 As Integer
        Public PlantSizeRatio_C3 As Double
        Public Efficiency_C3 As Double
        Public Electricity_C3 As Double
        Public Hours_C3 As Integer
        Public PlantSizeRatio_D3 As Double
        Public Efficiency_D3 As Double
        Public Electricity_D3 As Double
        Public Hours_D3 As Integer
        Public PlantSizeRatio_E3 As Double
        Public Efficiency_E3 As Double
        Public Electricity_E3 As Double
        Public Hours_E3 As Integer
        Public PlantSizeRatio_F3 As Double
        Public Efficiency_F3 As Double
        Public Electricity_F3 As Double
        Public Hours_F3 As Integer
        Public PlantSizeRatio_G3 As Double
        Public Efficiency_G3 As Double
        Public Electricity_G3 As Double
        Public Hours_G3 As Integer
    End Structure

    ''' <summary>
    ''' RecType and RecNumber head each record. Costs come as A and B, each with a bottom and top of
    ''' range, beside the free-text CostRange and CostType. GDLifetime is Integer, while GDCost,
    ''' GDInUseFactor and MinSAPIncrease are Double.
    ''' </summary>
    Public Structure IndicativeCostsRecord
        Public RecType As String
        Public RecNumber As Integer
        Public CostRange As String
        Public CostType As String
        Public CostA_BottomOfRange As Double
        Public CostB_BottomOfRange As Double
        Public CostA_TopOfRange As Double
        Public CostB_TopOfRange As Double
        Public GDLifetime As Integer
        Public GDCost As Double
        Public GDEligible As String
        Public GDInUseFactor As Double
        Public MinSAPIncrease As Double
        Public DateUpdated As Object
    End Structure

    ''' <summary>
    ''' Up to ten tests are stored by attribute: test n is spread across NoOfWetRooms_n,
    ''' TestFlowRate_n, FanSpeedSetting_n, SFP_n and HeatExchangerEfficiency_n. For n = 4 a reader
    ''' needs all five _4 fields. NoOfTests is a separate Integer that nothing here ties to how many
    ''' slots are filled.
    ''' </summary>
    Public Structure MVCRecord
        Public ProductCode As Long
        Public ManufacturerCode As Long
        Public DateUpdated As Object
        Public OriginalManufacturer As String
        Public Brand As String
        Public Model As String
        Public Version As String
        Public FirstYearOfManufacture As String
        Public LastYearOfManufacture As String
        Public MainType As String
        Public IntegralOnly As String
        Public DuctingType As String
        Public DuctSize As String
        Public SummerBypass As String
        Public NoOfTests As Integer
        Public NoOfWetRooms_1 As Integer
        Public NoOfWetRooms_2 As Integer
        Public NoOfWetRooms_3 As Integer
        Public NoOfWetRooms_4 As Integer
        Public NoOfWetRooms_5 As Integer
        Public NoOfWetRooms_6 As Integer
        Public NoOfWetRooms_7 As Integer
        Public NoOfWetRooms_8 As Integer
        Public NoOfWetRooms_9 As Integer
        Public NoOfWetRooms_10 As Integer
        Public TestFlowRate_1 As Double
        Public TestFlowRate_2 As Double
        Public TestFlowRate_3 As Double
        Public TestFlowRate_4 As Double
        Public TestFlowRate_5 As Double
        Public TestFlowRate_6 As Double
        Public TestFlowRate_7 As Double
        Public TestFlowRate_8 As Double
        Public TestFlowRate_9 As Double
        Public TestFlowRate_10 As Double
        Public FanSpeedSetting_1 As String
        Public FanSpeedSetting_2 As String
        Public FanSpeedSetting_3 As String
        Public FanSpeedSetting_4 As String
        Public FanSpeedSetting_5 As String
        Public FanSpeedSetting_6 As String
        Public FanSpeedSetting_7 As String
        Public FanSpeedSetting_8 As String
        Public FanSpeedSetting_9 As String
        Public FanSpeedSetting_10 As String
        Public SFP_1 As Double
        Public SFP_2 As Double
        Public SFP_3 As Double
        Public SFP_4 As Double
        Public SFP_5 As Double
        Public SFP_6 As Double
        Public SFP_7 As Double
        Public SFP_8 As Double
        Public SFP_9 As Double
        Public SFP_10 As Double
        Public HeatExchangerEfficiency_1 As Double
        Public HeatExchangerEfficiency_2 As Double
        Public HeatExchangerEfficiency_3 As Double
        Public HeatExchangerEfficiency_4 As Double
        Public HeatExchangerEfficiency_5 As Double
        Public HeatExchangerEfficiency_6 As Double
        Public HeatExchangerEfficiency_7 As Double
        Public HeatExchangerEfficiency_8 As Double
        Public HeatExchangerEfficiency_9 As Double
        Public HeatExchangerEfficiency_10 As Double
    End Structure

    ''' <summary>
    ''' Uses the same ten-slot layout as MVCRecord, but with Configuration_n text instead of wet
    ''' room counts. It also lacks the heat exchanger efficiency, IntegralOnly, DuctSize and
    ''' SummerBypass fields, so code that reads slots must handle these differences to serve both
    ''' records.
    ''' </summary>
    Public Structure MVDRecord
        Public ProductCode As Long
        Public ManufacturerCode As Long
        Public DateUpdated As Object
        Public OriginalManufacturer As String
        Public Brand As String
        Public Model As String
        Public Version As String
        Public FirstYearOfManufacture As String
        Public LastYearOfManufacture As String
        Public MainType As String
        Public DuctingType As String
        Public NoOfTests As Integer
        Public Configuration_1 As String
        Public Configuration_2 As String
        Public Configuration_3 As String
        Public Configuration_4 As String
        Public Configuration_5 As String
        Public Configuration_6 As String
        Public Configuration_7 As String
        Public Configuration_8 As String
        Public Configuration_9 As String
        Public Configuration_10 As String
        Public TestFlowRate_1 As Double
        Public TestFlowRate_2 As Double
        Public TestFlowRate_3 As Double
        Public TestFlowRate_4 As Double
        Public TestFlowRate_5 As Double
        Public TestFlowRate_6 As Double
        Public TestFlowRate_7 As Double
        Public TestFlowRate_8 As Double
        Public TestFlowRate_9 As Double
        Public TestFlowRate_10 As Double
        Public FanSpeedSetting_1 As String
        Public FanSpeedSetting_2 As String
        Public FanSpeedSetting_3 As String
        Public FanSpeedSetting_4 As String
        Public FanSpeedSetting_5 As String
        Public FanSpeedSetting_6 As String
        Public FanSpeedSetting_7 As String
        Public FanSpeedSetting_8 As String
        Public FanSpeedSetting_9 As String
        Public FanSpeedSetting_10 As String
        Public SFP_1 As Double
        Public SFP_2 As Double
        Public SFP_3 As Double
        Public SFP_4 As Double
        Public SFP_5 As Double
        Public SFP_6 As Double
        Public SFP_7 As Double
        Public SFP_8 As Double
        Public SFP_9 As Double
        Public SFP_10 As Double
    End Structure

    ''' <summary>
    ''' Holds two numbered sets of five Doubles: three SFP figures (Flexible, Rigid, None) and two
    ''' MVHR figures (Insulated, Uninsulated). A reader chooses the set by the suffix 1 or 2.
    ''' </summary>
    Public Structure MVFRecord
        Public Code As Long
        Public MainType As String
        Public SFP_Flexible_1 As Double
        Public SFP_Rigid_1 As Double
        Public SFP_None_1 As Double
        Public MVHR_Insulated_1 As Double
        Public MVHR_Uninsulated_1 As Double
        Public SFP_Flexible_2 As Double
        Public SFP_Rigid_2 As Double
        Public SFP_None_2 As Double
        Public MVHR_Insulated_2 As Double
        Public MVHR_Uninsulated_2 As Double
        Public DateUpdated As Object
    End Structure

    ''' <summary>
    ''' ManufacturerCode is Long, the same type as the ManufacturerCode field in the product records
    ''' above; the other fields are text, apart from DateUpdated, which is Object.
    ''' </summary>
    Public Structure ManufacturerRecord
        Public ManufacturerCode As Long
        Public Manufacturer As String
        Public Address1 As String
        Public Address2 As String
        Public Address3 As String
        Public Address4 As String
        Public Town As String
        Public County As String
        Public Postcode As String
        Public Country As String
        Public Telephone As String
        Public Internet As String
        Public DateUpdated As Object
    End Structure

    ''' <summary>
    ''' RegionCode is an Integer kept beside the Region text, and HeightAboveSeaLevel and WindSpeed
    ''' are Doubles that read 0 when unset.
    ''' </summary>
    Public Structure PostcodeRecord
        Public Postcode As String
        Public Area As String
        Public District As String
        Public RegionCode As Integer
        Public Region As String
        Public Country As String
        Public HeightAboveSeaLevel As Double
        Public WindSpeed As Double
        Public DateUpdated As Object
    End Structure

    ''' <summary>
    ''' Holds five ordered material and thickness pairs, with thicknesses as Integer, so an unused
    ''' layer reads as Nothing and 0. Airspace is a Boolean and UValue a Double.
    ''' </summary>
    Public Structure RoofMaterialRecord
        Public Type As String
        Public Material1 As String
        Public Thickness1 As Integer
        Public Material2 As String
        Public Thickness2 As Integer
        Public Material3 As String
        Public Thickness3 As Integer
        Public Material4 As String
        Public Thickness4 As Integer
        Public Material5 As String
        Public Thickness5 As Integer
        Public Airspace As Boolean
        Public UValue As Double
    End Structure

End Class
