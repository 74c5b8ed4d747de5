' Turns the free-text labels chosen for a dwelling into yes/no answers that the rest of the
' partial class can branch on. The labels cover the boiler data source, fuel, heating system type,
' emitters, controls, hot-water source and ventilation. Every function is stateless and takes one
' label, except the off-peak checks, which also take a tariff or a flag, so the functions can be
' called in any order. Exact tests use =, which Option Compare Text makes case-insensitive, while
' looser tests pass a fragment to the Contains helper. Many lists overlap or are built from one
' another, so a label renamed in one list must be renamed everywhere it appears.
Option Compare Text
Imports System.Data.Odbc
Imports System.Drawing.Image
Imports NLog
Imports System.Data.SqlClient
Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    ' Boiler Source Database Constants
    ' Illustrative Boilers


    '//--------------------------------------------------------------------------------
    '// Boiler Database Checks
    '//--------------------------------------------------------------------------------
    Public Function IsBoilerEfficiencySourceDatabase(ByVal strBoilerSelect As String) As Boolean
        ' True when the selection is any of the nine boiler-source constants: the plain and _I
        ' forms of gas, solid fuel, cogeneration and heat pump, plus the plain cooker constant.
        ' The cooker source has no _I form here and no narrower check of its own below.
        IsBoilerEfficiencySourceDatabase = ((strBoilerSelect = BOILER_SOURCE_DATABASE_GAS) Or _
                                            (strBoilerSelect = BOILER_SOURCE_DATABASE_SOLID_FUEL) Or _
                                            (strBoilerSelect = BOILER_SOURCE_DATABASE_COOKER) Or _
                                            (strBoilerSelect = BOILER_SOURCE_DATABASE_COGEN) Or _
                                            (strBoilerSelect = BOILER_SOURCE_DATABASE_HEAT_PUMP) Or _
                                            (strBoilerSelect = BOILER_SOURCE_DATABASE_GAS_I) Or _
                                            (strBoilerSelect = BOILER_SOURCE_DATABASE_SOLID_FUEL_I) Or _
                                            (strBoilerSelect = BOILER_SOURCE_DATABASE_COGEN_I) Or _
                                            (strBoilerSelect = BOILER_SOURCE_DATABASE_HEAT_PUMP_I))
    End Function

    Public Function IsBoilerEfficiencySourcePackage(ByVal strBoilerSelect As String) As Boolean
        ' A subset of IsBoilerEfficiencySourceDatabase limited to cogeneration and heat pump
        ' sources, plain and _I. Every selection that is true here is also true there, while gas,
        ' solid fuel and cooker selections give False.
        IsBoilerEfficiencySourcePackage = ((strBoilerSelect = BOILER_SOURCE_DATABASE_COGEN) Or _
                                           (strBoilerSelect = BOILER_SOURCE_DATABASE_HEAT_PUMP) Or _
                                           (strBoilerSelect = BOILER_SOURCE_DATABASE_COGEN_I) Or _
                                           (strBoilerSelect = BOILER_SOURCE_DATABASE_HEAT_PUMP_I))
    End Function

    Public Function IsBoilerEfficiencySourceDatabase_Gas(ByVal strBoilerSelect As String) As Boolean
        ' Each of the four per-kind checks below accepts a constant and its _I twin, so callers
        ' need not care which form was stored. Together they cover every constant in
        ' IsBoilerEfficiencySourceDatabase except the cooker one.
        IsBoilerEfficiencySourceDatabase_Gas = ((strBoilerSelect = BOILER_SOURCE_DATABASE_GAS) Or _
                                                (strBoilerSelect = BOILER_SOURCE_DATABASE_GAS_I))
    End Function

    Public Function IsBoilerEfficiencySourceDatabase_SolidFuel(ByVal strBoilerSelect As String) As Boolean
        IsBoilerEfficiencySourceDatabase_SolidFuel = ((strBoilerSelect = BOILER_SOURCE_DATABASE_SOLID_FUEL) Or _
                                                      (strBoilerSelect = BOILER_SOURCE_DATABASE_SOLID_FUEL_I))
    End Function

    Public Function IsBoilerEfficiencySourceDatabase_Cogen(ByVal strBoilerSelect As String) As Boolean
        IsBoilerEfficiencySourceDatabase_Cogen = ((strBoilerSelect = BOILER_SOURCE_DATABASE_COGEN) Or _
                                                  (strBoilerSelect = BOILER_SOURCE_DATABASE_COGEN_I))
    End Function

    Public Function IsBoilerEfficiencySourceDatabase_HeatPump(ByVal strBoilerSelect As String) As Boolean
        IsBoilerEfficiencySourceDatabase_HeatPump = ((strBoilerSelect = BOILER_SOURCE_DATABASE_HEAT_PUMP) Or _
                                                     (strBoilerSelect = BOILER_SOURCE_DATABASE_HEAT_PUMP_I))
    End Function

    Public Function IsBoilerEfficiencySourceManufacturer(ByVal strBoilerSelect As String) As Boolean
        ' Compares against two literal labels rather than constants, so a change to the wording of
        ' either label elsewhere makes this return False. Letter case does not matter under Option
        ' Compare Text.
        IsBoilerEfficiencySourceManufacturer = ((strBoilerSelect = "Manufacturers Data - SEDBUK 2009") Or _
                                                (strBoilerSelect = "Manufacturers Data - SEDBUK 2005"))
    End Function

    Public Function IsCHPFuelInvalid(ByVal strFuel As String) As Boolean
        ' Under VB's = operator, Nothing and an empty string both equal vbNullString, so missing
        ' input counts as invalid. 'None' is also rejected here but not in IsBoilerFuelInvalid, so
        ' 'None' is an invalid CHP fuel yet a valid boiler fuel.
        IsCHPFuelInvalid = ((strFuel = vbNullString) Or (strFuel = "N/A") Or (strFuel = "None"))
    End Function

    Public Function IsCHPFuelValid(ByVal strFuel As String) As Boolean
        ' Defined only as the negation of IsCHPFuelInvalid, so the two can never disagree; new
        ' rejected labels belong in the invalid check.
        IsCHPFuelValid = Not IsCHPFuelInvalid(strFuel)
    End Function

    Public Function IsBoilerFuelInvalid(ByVal strFuel As String) As Boolean
        IsBoilerFuelInvalid = ((strFuel = vbNullString) Or (strFuel = "N/A"))
    End Function

    Public Function IsBoilerFuelValid(ByVal strFuel As String) As Boolean
        ' Mirrors IsCHPFuelValid, but because the invalid list here omits 'None', a fuel of 'None'
        ' returns True.
        IsBoilerFuelValid = Not IsBoilerFuelInvalid(strFuel)
    End Function

    '//--------------------------------------------------------------------------------
    '// Main Heating Helpers (c.f. secondary and community heating with sparse fuel list)
    '//--------------------------------------------------------------------------------
    Public Function IsMH_Fuel_GasOil(ByVal strFuel As String) As Boolean
        ' Exactly the union of the IsMH_Fuel_Gas and IsMH_Fuel_Oil lists, written out in full
        ' rather than calling them. A fuel added to either list must also be added here for the
        ' three checks to stay consistent.
        IsMH_Fuel_GasOil = ((strFuel = "Gas") Or
                           (strFuel = "LPG") Or
                           (strFuel = "Bottled LPG") Or
                           (strFuel = "LNG") Or
                           (strFuel = "LPG (subject to Special Condition 18)") Or
                           (strFuel = "Oil") Or
                           (strFuel = "Biodiesel from any biomass source") Or
                           (strFuel = "Biodiesel from used cooking oil") Or
                           (strFuel = "Rapeseed oil") Or
                           (strFuel = "Mineral oil or liquid biofuel") Or
                           (strFuel = "B30K") Or
                           (strFuel = "Bioethanol from any biomass source"))
    End Function
    Public Function IsMH_Fuel_Gas(ByVal strFuel As String) As Boolean
        ' Covers gaseous fuels, including the three labels that IsMH_Fuel_LPG accepts; 'Gas' and
        ' 'LNG' are true here but False in the LPG check.
        IsMH_Fuel_Gas = ((strFuel = "Gas") Or
                         (strFuel = "LPG") Or
                         (strFuel = "Bottled LPG") Or
                         (strFuel = "LNG") Or
                         (strFuel = "LPG (subject to Special Condition 18)"))
    End Function
    Public Function IsMH_Fuel_LPG(ByVal strFuel As String) As Boolean
        IsMH_Fuel_LPG = ((strFuel = "LPG") Or (strFuel = "Bottled LPG") Or
                         (strFuel = "LPG (subject to Special Condition 18)"))
    End Function
    Public Function IsMH_Fuel_Oil(ByVal strFuel As String) As Boolean
        ' These seven labels split exactly into IsMH_Fuel_OilNonBio ('Oil', 'Mineral oil or liquid
        ' biofuel', 'B30K') and IsMH_Fuel_OilBio (the other four). So for any label, this check
        ' equals NonBio Or Bio.
        IsMH_Fuel_Oil = ((strFuel = "Oil") Or
                           (strFuel = "Biodiesel from any biomass source") Or
                           (strFuel = "Biodiesel from used cooking oil") Or
                           (strFuel = "Rapeseed oil") Or
                           (strFuel = "Mineral oil or liquid biofuel") Or
                           (strFuel = "B30K") Or
                           (strFuel = "Bioethanol from any biomass source"))
    End Function
    Public Function IsMH_Fuel_OilNonBio(ByVal strFuel As String) As Boolean
        IsMH_Fuel_OilNonBio = ((strFuel = "Oil") Or
                               (strFuel = "Mineral oil or liquid biofuel") Or
                               (strFuel = "B30K"))
    End Function
    Public Function IsMH_Fuel_OilBio(ByVal strFuel As String) As Boolean
        ' Uses the same four labels as IsMH_Fuel_BioLiquid, so the two return identical results
        ' for every input.
        IsMH_Fuel_OilBio = ((strFuel = "Biodiesel from any biomass source") Or
                            (strFuel = "Biodiesel from used cooking oil") Or
                            (strFuel = "Rapeseed oil") Or
                            (strFuel = "Bioethanol from any biomass source"))
    End Function
    Public Function IsMH_Fuel_Oil_DatabaseOnly(ByVal strFuel As String) As Boolean
        ' Does not follow the bio/non-bio split. It accepts three bio-liquids plus 'Mineral oil or
        ' liquid biofuel' and leaves out 'Oil', 'B30K' and 'Bioethanol from any biomass source'.
        ' For example, 'B30K' passes IsMH_Fuel_Oil but gives False here.
        IsMH_Fuel_Oil_DatabaseOnly = ((strFuel = "Biodiesel from any biomass source") Or
                           (strFuel = "Biodiesel from used cooking oil") Or
                           (strFuel = "Rapeseed oil") Or
                           (strFuel = "Mineral oil or liquid biofuel"))
    End Function
    Public Function IsMH_Fuel_Solid(ByVal strFuel As String) As Boolean
        ' The eight solid fuels are the four IsMH_Fuel_Mineral labels, the three wood labels and
        ' 'Dual fuel (mineral and wood)'. The dual-fuel label is solid here but matches neither
        ' the mineral list nor the wood tests.
        IsMH_Fuel_Solid = ((strFuel = "Anthracite grains") Or
                         (strFuel = "Anthracite nuts") Or
                         (strFuel = "Smokeless fuel") Or
                         (strFuel = "House coal") Or
                         (strFuel = "Wood logs") Or
                         (strFuel = "Wood chips") Or
                         (strFuel = "Wood pellets") Or
                         (strFuel = "Dual fuel (mineral and wood)"))
    End Function
    Public Function IsMH_Fuel_Mineral(ByVal strFuel As String) As Boolean
        IsMH_Fuel_Mineral = ((strFuel = "Anthracite grains") Or
                             (strFuel = "Anthracite nuts") Or
                             (strFuel = "Smokeless fuel") Or
                             (strFuel = "House coal"))
    End Function
    Public Function IsMH_Fuel_Anthracite(ByVal strFuel As String) As Boolean
        ' Passes the fragment 'Anthracite' to Contains instead of listing exact labels, so both
        ' anthracite labels are meant to qualify. 'Smokeless fuel' and 'House coal' are mineral
        ' fuels but are not anthracite.
        IsMH_Fuel_Anthracite = Contains(strFuel, "Anthracite")
    End Function
    Public Function IsMH_Fuel_Wood(ByVal strFuel As String) As Boolean
        ' Logs and chips need an exact label, while pellets go through Contains with 'Wood
        ' pellets', so a pellet label with extra text around that fragment is still meant to count
        ' as wood.
        IsMH_Fuel_Wood = ((strFuel = "Wood logs") Or
            Contains(strFuel, "Wood pellets") Or
                          (strFuel = "Wood chips"))
    End Function
    Public Function IsMH_Fuel_Bio(ByVal strFuel As String) As Boolean
        ' Broader than the bio-liquid checks: it accepts the four bio-liquid labels plus 'Biomass'
        ' and 'Biogas (landfill or sewage gas)'. So any label true in IsMH_Fuel_Biomass or
        ' IsMH_Fuel_BioLiquid is true here.
        IsMH_Fuel_Bio = ((strFuel = "Biodiesel from any biomass source") Or
                         (strFuel = "Biodiesel from used cooking oil") Or
                         (strFuel = "Rapeseed oil") Or
                         (strFuel = "Bioethanol from any biomass source") Or
                         (strFuel = "Biomass") Or
                         (strFuel = "Biogas (landfill or sewage gas)"))
    End Function
    '20/10/09
    Public Function IsMH_Fuel_Biomass(ByVal strFuel As String) As Boolean
        IsMH_Fuel_Biomass = ((strFuel = "Biomass"))
    End Function
    Public Function IsMH_Fuel_BioLiquid(ByVal strFuel As String) As Boolean
        IsMH_Fuel_BioLiquid = ((strFuel = "Biodiesel from any biomass source") Or
            (strFuel = "Biodiesel from used cooking oil") Or
            (strFuel = "Rapeseed oil") Or
            (strFuel = "Bioethanol from any biomass source"))
    End Function
    Public Function IsMH_Fuel_Electric(ByVal strFuel As String) As Boolean
        ' Passes the fragment 'Electricity' to Contains, so a label containing that word counts
        ' whatever its other text. The tariff is judged only by IsMH_Fuel_ElectricOffPeak.
        IsMH_Fuel_Electric = Contains(strFuel, "Electricity")
    End Function
    Public Function IsMH_Fuel_ElectricOffPeak(ByVal strTariff As String, ByVal strFuel As String) As Boolean
        ' Needs both an off-peak tariff and an electricity fuel. The And operator does not
        ' short-circuit, so both tests run; an off-peak tariff with the fuel 'Gas' still returns
        ' False.
        IsMH_Fuel_ElectricOffPeak = (IsElectricityTariffOffPeak(strTariff) And _
                                     Contains(strFuel, "Electricity"))
    End Function

    Public Function IsElectricityTariffOffPeak(ByVal strTariff As String) As Boolean
        ' Only the Tariff_7 and Tariff_10 constants count as off-peak; any other tariff value
        ' gives False.
        IsElectricityTariffOffPeak = ((strTariff = Tariff_7) Or
                                      (strTariff = Tariff_10))
    End Function

    '//--------------------------------------------------------------------------------
    '// Main Heating Helpers (c.f. secondary and community heating with DIFFERENT fuel list)
    '// (note extract from table 4c)
    '//--------------------------------------------------------------------------------
    Public Function IsMH_HeatPump(ByVal strPrimaryHeatingType3 As String) As Boolean
        ' Passes 'Heat Pump' to Contains on the type-3 label, so it is meant to cover both 'Heat
        ' Pump' and 'Warm Air Heat Pump'. The next two functions separate those two labels by
        ' exact match.
        IsMH_HeatPump = Contains(strPrimaryHeatingType3, "Heat Pump")
    End Function
    Public Function IsMH_HeatPumpWetSystem(ByVal strPrimaryHeatingType3 As String) As Boolean
        ' This is an exact match, so 'Warm Air Heat Pump' gives False here even though it contains
        ' the words 'Heat Pump'.
        IsMH_HeatPumpWetSystem = (strPrimaryHeatingType3 = "Heat Pump")
    End Function
    Public Function IsMH_HeatPumpDrySystem(ByVal strPrimaryHeatingType3 As String) As Boolean
        IsMH_HeatPumpDrySystem = (strPrimaryHeatingType3 = "Warm Air Heat Pump")
    End Function
    ''' <summary>
    ''' Exact match on the type-3 label; the electric variant is detected separately by
    ''' IsMH_ElectricCPSU on the type-4 label.
    ''' </summary>
    Public Function IsMH_CPSU(ByVal strPrimaryHeatingType3 As String) As Boolean
        '15-Feb-2010
        IsMH_CPSU = (strPrimaryHeatingType3 = "Combined primary storage unit")
    End Function
    Public Function IsMH_RangeCooker(ByVal strPrimaryHeatingType3 As String) As Boolean
        IsMH_RangeCooker = Contains(strPrimaryHeatingType3, "range cooker boilers")
    End Function
    ''' <summary>
    ''' Works on the finer type-4 label rather than type 3, so callers must pass the matching field.
    ''' </summary>
    Public Function IsMH_Combi(ByVal strPrimaryHeatingType4 As String) As Boolean
        IsMH_Combi = Contains(strPrimaryHeatingType4, "combi")
    End Function
    Public Function IsMH_ElectricCPSU(ByVal strPrimaryHeatingType4 As String) As Boolean
        IsMH_ElectricCPSU = Contains(strPrimaryHeatingType4, "Electric CPSU")
    End Function
    Public Function IsMH_DirectActingElectricBoiler(ByVal strPrimaryHeatingType4 As String) As Boolean
        IsMH_DirectActingElectricBoiler = (strPrimaryHeatingType4 = "Direct-acting electric boiler")
    End Function
    Public Function IsMH_Boiler(ByVal strPrimaryHeatingType4 As String) As Boolean
        ' The 'boiler' fragment is broad. 'Direct-acting electric boiler', matched exactly by
        ' IsMH_DirectActingElectricBoiler, also contains 'boiler', so a caller that treats the two
        ' differently should test the direct-acting case first.
        IsMH_Boiler = Contains(strPrimaryHeatingType4, "boiler")
    End Function
    Public Function IsMH_ElectricUnderfloor(ByVal strPrimaryHeatingType3 As String) As Boolean
        ' Reads the type-3 label, while IsMH_ElectricCeiling reads type 4, so each must be given
        ' its own field.
        IsMH_ElectricUnderfloor = (strPrimaryHeatingType3 = "Electric underfloor htg") ' table 4b
    End Function
    Public Function IsMH_ElectricCeiling(ByVal strPrimaryHeatingType4 As String) As Boolean
        IsMH_ElectricCeiling = (strPrimaryHeatingType4 = "Electric ceiling htg")
    End Function
    Public Function IsMH_PermanentPilotLight(ByVal strPrimaryHeatingType4 As String) As Boolean
        IsMH_PermanentPilotLight = (Contains(strPrimaryHeatingType4, "permanent pilot light"))
    End Function
    ' =============================================================================
    ' Main Heating System Emitter Types
    ' =============================================================================
    '     Table 4a: http://www.bre.co.uk/filelibrary/SAP/2012/SAP-Appendix-3_TAF.pdf
    ' =============================================================================
    Public Function IsMH_Emitter_Radiators(ByVal strEmitterType As String) As Boolean
        ' first just radiators
        ' then UFH with radiators
        IsMH_Emitter_Radiators = (strEmitterType = "Radiators") Or Contains(strEmitterType, "Underfloor heating and radiators -")
    End Function

    ''' <summary>
    ''' Stricter than IsMH_Emitter_Radiators: it accepts only the exact 'Radiators' label, so
    ''' underfloor-with-radiators systems give False here.
    ''' </summary>
    Public Function IsMH_Emitter_RadiatorsOnly(ByVal strEmitterType As String) As Boolean
        IsMH_Emitter_RadiatorsOnly = (strEmitterType = "Radiators")
    End Function

    ''' <summary>
    ''' Either pump location gives True, and where the pump sits does not change the result; any
    ''' other label, such as an empty value, means no pump.
    ''' </summary>
    Public Function IsMH_PumpPresent(ByVal strPumpType As String) As Boolean
        ' both options same - heating
        IsMH_PumpPresent = (strPumpType = "Heated Space") Or (strPumpType = "Unheated Space")
    End Function
    ''' <summary>
    ''' Uses the same two labels and gives the same results as IsMH_PumpPresent, but is applied to
    ''' the oil pump field.
    ''' </summary>
    Public Function IsMH_OilPumpPresent(ByVal strOilPumpType As String) As Boolean
        ' both options same - heating
        IsMH_OilPumpPresent = (strOilPumpType = "Heated Space") Or (strOilPumpType = "Unheated Space")
    End Function

    Public Function IsMH_Emitter_UnderFloor(ByVal strEmitterType As String) As Boolean
        ' both cases that get computed underfloor
        IsMH_Emitter_UnderFloor = (Contains(strEmitterType, "Underfloor heating"))
    End Function
    Public Function IsMH_Emitter_UnderFloorOnly(ByVal strEmitterType As String) As Boolean
        ' must exclude "Underfloor heating and radiators -"
        IsMH_Emitter_UnderFloorOnly = (Contains(strEmitterType, "Underfloor heating -"))
    End Function
    ''' <summary>
    ''' The text 'Underfloor heating -' is not a substring of 'Underfloor heating and radiators -',
    ''' because 'and radiators' sits between 'heating' and ' -'. That is how the two fragment tests
    ''' separate mixed systems from underfloor-only ones, while IsMH_Emitter_UnderFloor accepts
    ''' both.
    ''' </summary>
    Public Function IsMH_Emitter_UnderFloorAndRadiators(ByVal strEmitterType As String) As Boolean
        IsMH_Emitter_UnderFloorAndRadiators = (Contains(strEmitterType, "Underfloor heating and radiators -"))
    End Function

    Public Function IsMH_Emitter_FanCoil(ByVal strEmitterType As String) As Boolean
        ' Exact label. The fan-coil label and 'Warm air system' are told apart by exact match, so
        ' each of these two checks gives False for the other's label.
        IsMH_Emitter_FanCoil = (strEmitterType = "Warm air via fan coil units")
    End Function

    Public Function IsMH_Emitter_WarmAir(ByVal strEmitterType As String) As Boolean
        IsMH_Emitter_WarmAir = (strEmitterType = "Warm air system")
    End Function

    ' Underfloor OR Radiators
    Public Function IsMH_Emitter_RadiatorsOrUnderFloor(ByVal strEmitterType As String) As Boolean
        ' A fan-coil or warm-air label contains neither fragment, so it gives False here.
        IsMH_Emitter_RadiatorsOrUnderFloor = (Contains(strEmitterType, "Underfloor heating") Or Contains(strEmitterType, "Radiators"))
    End Function

    Public Function IsMH_CompensatorPresent(ByVal strCompensatorType As String) As Boolean
        ' Only the enhanced load compensator and weather compensator labels count; any other
        ' compensator value gives False.
        IsMH_CompensatorPresent = ((strCompensatorType = "Enhanced load compensator") Or
                                     (strCompensatorType = "Weather compensator"))
    End Function

    ' for switch off after 8 hours detection
    Public Function IsMH_ThermalStorePresent(ByVal strThermalStoreType As String) As Boolean
        ' Both the 'Integrated' and 'Hot water only' thermal stores count as present; any other
        ' label gives False.
        IsMH_ThermalStorePresent = ((strThermalStoreType = "Integrated") Or
                                    (strThermalStoreType = "Hot water only"))
    End Function

    ''' <summary>
    ''' Only the two listed control labels count as having no room control; any other control label
    ''' gives False.
    ''' </summary>
    Public Function IsMH_Controls_None(ByVal strControlType As String) As Boolean
        ' table 4e labels
        IsMH_Controls_None = ((strControlType = "No time or thermostatic control of room temperature") Or _
                              (strControlType = "No thermostatic control of room temperature"))
    End Function

    ''' <summary>
    ''' Regardless of the main heating number.
    ''' </summary>
    Public Function IsWH_FromMainHeatingSystem(ByVal strHotWaterHeatingType As String) As Boolean
        ' Uses fragment tests, so a second-system label that carries one of these phrases plus a
        ' suffix such as '(second)' is meant to count too. IsWH_From1stHeatingSystem uses the same
        ' phrases as exact matches to exclude those labels.
        IsWH_FromMainHeatingSystem = Contains(strHotWaterHeatingType, "From main heating system") Or
                                     Contains(strHotWaterHeatingType, "From combi boiler") Or
                                     Contains(strHotWaterHeatingType, "From storage combi boiler") _
        Or Contains(strHotWaterHeatingType, "From CPSU") _
        Or Contains(strHotWaterHeatingType, "From Electric CPSU") _
        Or Contains(strHotWaterHeatingType, "From thermal store") _
        Or Contains(strHotWaterHeatingType, "From micro-cogeneration") _
        Or Contains(strHotWaterHeatingType, "From heat pump")
    End Function

    Public Function IsWH_From1stHeatingSystem(ByVal strHotWaterHeatingType As String) As Boolean
        ' Uses the same eight phrases as IsWH_FromMainHeatingSystem but matches them exactly, so
        ' 'From combi boiler (second)' gives False here.
        IsWH_From1stHeatingSystem = (strHotWaterHeatingType = "From main heating system") Or
                                    (strHotWaterHeatingType = "From combi boiler") Or
                                    (strHotWaterHeatingType = "From storage combi boiler") Or
                                    (strHotWaterHeatingType = "From CPSU") Or
                                    (strHotWaterHeatingType = "From Electric CPSU") Or
                                    (strHotWaterHeatingType = "From thermal store") Or
                                    (strHotWaterHeatingType = "From micro-cogeneration") Or
                                    (strHotWaterHeatingType = "From heat pump")
    End Function

    Public Function IsWH_From2ndHeatingSystem(ByVal strHotWaterHeatingType As String) As Boolean
        ' Looks for the fragment '(second)'. 'From gas back boiler (secondary)' does not contain
        ' it, because ')' must follow 'second' directly, so that label is not treated as a second
        ' system.
        IsWH_From2ndHeatingSystem = Contains(strHotWaterHeatingType, "(second)")
    End Function

    Public Function IsWH_FromMainHeating(ByVal strHotWaterHeatingType As String) As Boolean
        ' A fragment test, so it is meant to accept any label containing the phrase, including a
        ' second-system form. Use IsWH_From1stHeatingSystem for the first system alone.
        IsWH_FromMainHeating = Contains(strHotWaterHeatingType, "From main heating system")
    End Function

    Public Function IsWH_FromSecondaryHeating(ByVal strHotWaterHeatingType As String) As Boolean
        IsWH_FromSecondaryHeating = Contains(strHotWaterHeatingType, "From secondary heating system")
    End Function

    Public Function IsWH_FromGasBackBoilerSecondary(ByVal strHotWaterHeatingType As String) As Boolean
        ' Exact match on the secondary form; the fragment test in IsWH_FromGasBackBoiler is also
        ' meant to accept this label.
        IsWH_FromGasBackBoilerSecondary = (strHotWaterHeatingType = "From gas back boiler (secondary)")
    End Function

    Public Function IsWH_FromCommunityScheme(ByVal strHotWaterHeatingType As String) As Boolean
        ' 'Community scheme - hot water only' lacks the word 'From', so it does not contain this
        ' fragment and is handled by IsWH_CommunityHotWaterOnly.
        IsWH_FromCommunityScheme = Contains(strHotWaterHeatingType, "From community scheme")
    End Function

    Public Function IsWH_FromCombi(ByVal strHotWaterHeatingType As String) As Boolean
        ' 'From combi boiler' is not a substring of 'From storage combi boiler', so storage combis
        ' are left to IsWH_FromStorageCombi.
        IsWH_FromCombi = Contains(strHotWaterHeatingType, "From combi boiler")
    End Function

    Public Function IsWH_FromStorageCombi(ByVal strHotWaterHeatingType As String) As Boolean
        IsWH_FromStorageCombi = Contains(strHotWaterHeatingType, "From storage combi boiler")
    End Function

    Public Function IsWH_FromCombiOrStorageCombi1(ByVal strHotWaterHeatingType As String) As Boolean
        ' Accepts only the exact first-system labels, while the next function takes the '(second)'
        ' forms, so a label is true in at most one of the two.
        IsWH_FromCombiOrStorageCombi1 = (strHotWaterHeatingType = "From combi boiler") Or (strHotWaterHeatingType = "From storage combi boiler")
    End Function

    Public Function IsWH_FromCombiOrStorageCombi2(ByVal strHotWaterHeatingType As String) As Boolean
        IsWH_FromCombiOrStorageCombi2 = (strHotWaterHeatingType = "From combi boiler (second)") Or (strHotWaterHeatingType = "From storage combi boiler (second)")
    End Function

    Public Function IsWH_FromCPSU(ByVal strHotWaterHeatingType As String) As Boolean
        ' 'From CPSU' does not occur inside 'From Electric CPSU', so electric CPSUs are left to
        ' IsWH_FromElectricCPSU.
        IsWH_FromCPSU = Contains(strHotWaterHeatingType, "From CPSU")
    End Function

    Public Function IsWH_FromElectricCPSU(ByVal strHotWaterHeatingType As String) As Boolean
        IsWH_FromElectricCPSU = Contains(strHotWaterHeatingType, "From electric CPSU")
    End Function

    Public Function IsWH_FromThermalStore(ByVal strHotWaterHeatingType As String) As Boolean
        IsWH_FromThermalStore = Contains(strHotWaterHeatingType, "From thermal store")
    End Function

    Public Function IsWH_FromCogen(ByVal strHotWaterHeatingType As String) As Boolean
        IsWH_FromCogen = Contains(strHotWaterHeatingType, "From micro-cogeneration")
    End Function

    Public Function IsWH_FromHeatPump(ByVal strHotWaterHeatingType As String) As Boolean
        IsWH_FromHeatPump = Contains(strHotWaterHeatingType, "From heat pump")
    End Function

    Public Function IsWH_FromCirculator(ByVal strHotWaterHeatingType As String) As Boolean
        IsWH_FromCirculator = Contains(strHotWaterHeatingType, "From circulator built into a gas warm air system")
    End Function

    Public Function IsWH_FromGasBackBoiler(ByVal strHotWaterHeatingType As String) As Boolean
        IsWH_FromGasBackBoiler = Contains(strHotWaterHeatingType, "From gas back boiler")
    End Function

    Public Function IsWH_ElectricImmersion(ByVal strHotWaterHeatingType As String) As Boolean
        ' The fragment 'Immersion' is meant to catch any immersion label, while
        ' IsWH_ElectricImmersionSingleOrDual accepts only the exact single and dual labels.
        IsWH_ElectricImmersion = Contains(strHotWaterHeatingType, "Immersion")
    End Function

    Public Function IsWH_ElectricImmersionSingleOrDual(ByVal strHotWaterHeatingType As String) As Boolean
        IsWH_ElectricImmersionSingleOrDual = ((strHotWaterHeatingType = "Electric single immersion") Or _
                                              (strHotWaterHeatingType = "Electric dual immersion"))
    End Function

    ''' <summary>
    ''' The off-peak flag comes from the caller rather than from a tariff, unlike
    ''' IsMH_Fuel_ElectricOffPeak. A True flag without an immersion label gives False.
    ''' </summary>
    Public Function IsWH_ElectricImmersionOffPeak(ByVal strHotWaterHeatingType As String,
                                                  ByVal fElectricImmersionOffPeak As Boolean) As Boolean
        ' same test as IsWH_ElectricImmersion AND fElectricImmersionOffPeak
        IsWH_ElectricImmersionOffPeak = Contains(strHotWaterHeatingType, "Immersion") And fElectricImmersionOffPeak
    End Function

    Public Function IsWH_ElectricInstantaneous(ByVal strHotWaterHeatingType As String) As Boolean
        IsWH_ElectricInstantaneous = (strHotWaterHeatingType = "Electric instantaneous at point of use")
    End Function

    Public Function IsWH_GasInstantaneous(ByVal strHotWaterHeatingType As String) As Boolean
        ' Covers gas point-of-use heaters only; IsWH_Instantaneous drops 'Gas' from the fragments
        ' and adds the electric instantaneous label.
        IsWH_GasInstantaneous = Contains(strHotWaterHeatingType, "Gas single point") Or
                                    Contains(strHotWaterHeatingType, "Gas multi point")
    End Function
    Public Function IsWH_Instantaneous(ByVal strHotWaterHeatingType As String) As Boolean
        'Return True when water has separate instantaneous heating
        IsWH_Instantaneous = (strHotWaterHeatingType = "Electric instantaneous at point of use") Or
                             Contains(strHotWaterHeatingType, "single point") Or
                             Contains(strHotWaterHeatingType, "multi point")
    End Function

    Public Function IsWH_BoilerCirculator(ByVal strHotWaterHeatingType As String) As Boolean
        ' The fragment includes the slash, so 'From circulator built into a gas warm air system'
        ' does not contain it and gives False.
        IsWH_BoilerCirculator = (Contains(strHotWaterHeatingType, "boiler/circulator"))
    End Function

    Public Function IsWH_RangeCooker(ByVal strHotWaterHeatingType As String) As Boolean
        Return Contains(strHotWaterHeatingType, "Range cooker")
    End Function

    Public Function IsWH_RangeCookerGasOil(ByVal strHotWaterHeatingType As String) As Boolean
        ' The union of IsWH_RangeCookerGas (gas and LPG) and IsWH_RangeCookerOil. Solid-fuel range
        ' cookers are excluded here and tested separately, while IsWH_RangeCooker's shorter
        ' fragment is meant to take all of them.
        Return Contains(strHotWaterHeatingType, "Range cooker, gas") Or
               Contains(strHotWaterHeatingType, "Range cooker, LPG") Or
               Contains(strHotWaterHeatingType, "Range cooker, oil")
    End Function
    Public Function IsWH_RangeCookerGas(ByVal strHotWaterHeatingType As String) As Boolean
        Return Contains(strHotWaterHeatingType, "Range cooker, gas") Or
               Contains(strHotWaterHeatingType, "Range cooker, LPG")
    End Function
    Public Function IsWH_RangeCookerOil(ByVal strHotWaterHeatingType As String) As Boolean
        Return Contains(strHotWaterHeatingType, "Range cooker, oil")
    End Function
    Public Function IsWH_RangeCookerSolidFuel(ByVal strHotWaterHeatingType As String) As Boolean
        Return Contains(strHotWaterHeatingType, "Range cooker, solid fuel")
    End Function
    Public Function IsWH_HotWaterOnlyBoiler(ByVal strHotWaterHeatingType As String) As Boolean
        ' Combines four other checks: a gas back boiler in either form, a boiler/circulator, or a
        ' gas, LPG, oil or solid-fuel range cooker. Changing any of those helpers changes this
        ' result.
        IsWH_HotWaterOnlyBoiler = IsWH_FromGasBackBoiler(strHotWaterHeatingType) Or
                                  IsWH_BoilerCirculator(strHotWaterHeatingType) Or
                                  IsWH_RangeCookerGasOil(strHotWaterHeatingType) Or
                                  IsWH_RangeCookerSolidFuel(strHotWaterHeatingType)
    End Function
    Public Function IsWH_CommunityHotWaterOnly(ByVal strHotWaterHeatingType As String) As Boolean
        IsWH_CommunityHotWaterOnly = (strHotWaterHeatingType = "Community scheme - hot water only")
    End Function

    Public Function IsWH_NoStorage(ByVal strHotWaterHeatingType As String) As Boolean
        ' Uses the same fragments as IsWH_Instantaneous without the exact electric label.
        ' 'Electric instantaneous at point of use' contains neither fragment, so it is
        ' instantaneous but gives False here.
        IsWH_NoStorage = Contains(strHotWaterHeatingType, "single point") Or
                         Contains(strHotWaterHeatingType, "multi point")
    End Function

    Public Function IsMEV(ByVal strVentilationType As String) As Boolean

        ' Accepts four mechanical labels; any other ventilation label gives False here and in
        ' every check below.
        IsMEV = ((strVentilationType = "Balanced mechanical (heat recovery)") Or
                (strVentilationType = "Balanced mechanical (no heat recovery)") Or
                (strVentilationType = "Mechanical extract (centralised)") Or
                (strVentilationType = "Mechanical extract (decentralised)"))

    End Function
    Public Function IsMEVbalanced(ByVal strVentilationType As String) As Boolean

        ' IsMEVbalanced and IsMEVunbalanced split the four IsMEV labels into two disjoint pairs,
        ' so IsMEV equals one Or the other.
        IsMEVbalanced = ((strVentilationType = "Balanced mechanical (heat recovery)") Or
                (strVentilationType = "Balanced mechanical (no heat recovery)"))

    End Function
    Public Function IsMVHR(ByVal strVentilationType As String) As Boolean

        ' IsMVHR and IsMVnoHR each take one of the two balanced labels, so for any label
        ' IsMEVbalanced equals one Or the other.
        IsMVHR = (strVentilationType = "Balanced mechanical (heat recovery)")

    End Function
    Public Function IsMVnoHR(ByVal strVentilationType As String) As Boolean

        IsMVnoHR = (strVentilationType = "Balanced mechanical (no heat recovery)")

    End Function
    Public Function IsMEVunbalanced(ByVal strVentilationType As String) As Boolean

        IsMEVunbalanced = ((strVentilationType = "Mechanical extract (centralised)") Or
                (strVentilationType = "Mechanical extract (decentralised)"))

    End Function

    Public Function IsMEVcentralised(ByVal strVentilationType As String) As Boolean

        ' Centralised here means both balanced labels plus centralised extract, leaving only
        ' decentralised extract to IsMEVdecentralised. Together the two cover the same four labels
        ' as IsMEV.
        IsMEVcentralised = ((strVentilationType = "Balanced mechanical (heat recovery)") Or
                (strVentilationType = "Balanced mechanical (no heat recovery)") Or
                (strVentilationType = "Mechanical extract (centralised)"))

    End Function

    Public Function IsMEVdecentralised(ByVal strVentilationType As String) As Boolean

        IsMEVdecentralised = ((strVentilationType = "Mechanical extract (decentralised)"))

    End Function

End Class
