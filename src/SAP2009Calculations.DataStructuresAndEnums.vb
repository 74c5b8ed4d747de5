Option Compare Text
Imports System.Drawing.Imaging
Imports NLog

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "Enumerations"
#Region "Envelope Type & Openings"

    ''' <summary>
    ''' The values are explicit and start at 1, so a field of this type left at its default of 0
    ''' names no member. Keep the numbers fixed, because the same member converted to Integer before
    ''' and after a renumbering gives different results.
    ''' </summary>
    Public Enum sapCalculationType As Integer
        sapCalculationType_FEE = 1
        sapCalculationType_RHI = 2
        sapCalculationType_SAP = 3
        sapCalculationType_DER = 4
        sapCalculationType_TER = 5
    End Enum

    Public Enum sapEnvelopeType As Integer
        sapEnvelopeType_ExternalWall = 1
        sapEnvelopeType_PitchedRoof = 2
        sapEnvelopeType_FlatRoof = 3
        sapEnvelopeType_GroundFloor = 4
        sapEnvelopeType_ExposedFloor = 5
        sapEnvelopeType_InternalWall = 6
        sapEnvelopeType_InternalFloor = 7
        sapEnvelopeType_InternalCeiling = 8
        sapEnvelopeType_PartyWall = 9
        sapEnvelopeType_PartyFloor = 10
        sapEnvelopeType_PartyCeiling = 11
        sapEnvelopeType_BasementWall = 12
        sapEnvelopeType_BasementFloor = 13
        sapEnvelopeType_CurtainWalling = 14
        sapEnvelopeType_OtherElement = 15

    End Enum

    ''' <summary>
    ''' The two rooflight members are separate values, so a check against one of them never matches
    ''' the other.
    ''' </summary>
    Public Enum sapOpeningType As Integer
        sapOpeningType_DoorSolidWooden = 1
        sapOpeningType_DoorHalfGlazed = 2
        sapOpeningType_DoorFullyGlazed = 3
        sapOpeningType_Window = 4
        sapOpeningType_RooflightLessThan70 = 5
        sapOpeningType_RooflightGreaterThan70 = 6
    End Enum
    ''' <summary>
    ''' As with the other public enums, the values start at 1, so 0 is not a soil type.
    ''' </summary>
    Public Enum sapSoilType As Integer
        sapSoilTypeClayOrSilt = 1
        sapSoilTypeSandOrGravel = 2
        sapSoilTypeRock = 3
    End Enum
#End Region

#Region "MethodsLabels"

    ''' <summary>
    ''' This enum is Private, so it can only be used inside SAP2009Calculations, including its other
    ''' partial files. Members 5 to 7 repeat the zones of 1 to 3 with a _Cooling suffix. Member 4
    ''' has no cooling counterpart.
    ''' </summary>
    Private Enum sapTi As Integer
        sapTi_LivingArea = 1
        sapTi_RestOfDwelling = 2
        sapTi_WholeDwelling = 3
        sapTi_RestOfDwelling_MH2 = 4
        sapTi_LivingArea_Cooling = 5
        sapTi_RestOfDwelling_Cooling = 6
        sapTi_WholeDwelling_Cooling = 7
    End Enum

#End Region

#Region "General and Heating"

    ''' <summary>
    ''' The values start at 1, so a field of this type left at its default of 0 is not a floor type.
    ''' </summary>
    Public Enum sapFloorType As Integer
        sapFloorTypeSlabOnGroundFloor = 1
        sapFloorTypeSuspendedFloor = 2
        sapFloorTypeHeatedBasementFloor = 3
    End Enum
    ''' <summary>
    ''' With no As clause the underlying type is Integer by default. Unlike the other enums here, 0
    ''' is a named member, so an unset field of this type reads as sapHeatPumpTypeNone.
    ''' </summary>
    Private Enum sapHeatPumpType
        sapHeatPumpTypeNone = 0
        sapHeatPumpTypeGround = 1
        sapHeatPumpTypeAir = 2
    End Enum
#End Region

#End Region

#Region "Constants Definitions & Structures"

    ''' <summary>
    ''' Every member is an array declared without a size, so each one is Nothing until ReDim is
    ''' called. Indexing it before that throws NullReferenceException. The declaration fixes no
    ''' element count, so the code that sizes each array sets its length.
    ''' </summary>
    Private Structure SAP_MonthlyValues
        Dim NoOfDays() As Integer
        Dim HotWaterUse() As Double

        Dim TemperatureRise() As Double
        Dim SolarRadiation() As Double
        Dim SolarDeclination() As Double
        Dim WindSpeed() As Double
        Dim ExternalTemperature() As Double
        Dim WWHRS_G2() As Double
        Dim Solar_H3_Horizontal() As Double
        Dim Solar_H3_30() As Double
        Dim Solar_H3_45() As Double
        Dim Solar_H3_60() As Double
        Dim Solar_H3_Vertical() As Double
        Dim Solar_H5() As Double
        Dim WeekEndDays() As Integer
        Dim WeekDays() As Integer
    End Structure

    ''' <summary>
    ''' The SAP_MonthlyValues member is an Integer that happens to share the name of the structure
    ''' above; it is not an instance of that structure. All three fields start at 0.
    ''' </summary>
    Structure SAPCounter
        Dim SAP_MonthlyValues As Integer
        Dim SAP_Windows As Integer
        Dim SAP_Unknown As Integer
    End Structure

#End Region

#Region "SAP2009 DATA Structures"
    'The SAP2009Data structure is repeated for each SAP calculation 
    'it defines the dwelling characteristics for each "Scenario i.e.
    'Energy improvement in the corresponding SAP record
    <Serializable()> _
    Public Structure SAP2009Data
        ''' <summary>
        ''' SAP2009Data is a value type, so assigning it copies every scalar field. Envelopes and
        ''' Openings are arrays, though, so a copied scenario shares those two arrays with its
        ''' source until one side assigns a new array. Changing an element through one copy changes
        ''' it for both.
        ''' </summary>
        Dim PropertyCode As Long
        Dim EnergyCode As Long
        'PAGE1
        'Certificate Details
        Dim SAPversion As String
        Dim ProductDatabaseVersion As String
        ''' <summary>
        ''' This field is typed Object, so it carries no compile-time date type. Any date conversion
        ''' happens where the value is read, and it fails at run time if the field holds something
        ''' that is not a date.
        ''' </summary>
        Dim ProductDatabaseDate As Object
        Dim EDVersion As String
        Dim EDDate As Object

        Dim TERValue As Double
        Dim TERRating As Double
        Dim DERValue As Double
        Dim DERrating As Double
        Dim EIValue As Double
        Dim EIRating As Double
        Dim EIBand As String
        Dim SAPValue As Double
        Dim SAPrating As Double
        Dim SAPBand As String
        'RH Incentive Payment
        Dim RHISpaceHeating As Double
        Dim RHIWaterHeating As Double
        Dim FEErating As Double
        Dim CSH As Integer
        Dim ZCpass As Boolean


        Dim CO2Emissions As Double                              '28/09/10 Change to double
        Dim CO2EmissionsM2 As Double
        Dim CO2EmissionsKG As Double
        Dim PrimaryEnergy As Double
        Dim PrimaryEnergyM2 As Double
        Dim EnergyCost As Double
        Dim EnergyCostM2 As Double


        Dim ElementalCompliance As Boolean

        Dim SAPSystem As String
        Dim Region As String
        Dim WelshEPC As Boolean
        Dim PEA As Boolean
        Dim ITRegion As String                              '07/02/13 Pulled from IT phase
        'Survey Details
        Dim SurveyDate As Object
        ''' <summary>
        ''' String fields in these structures start as Nothing. Option Compare Text applies to this
        ''' whole file, so = and Like comparisons between strings written here ignore case.
        ''' </summary>
        Dim TransactionType As String
        Dim RPD As String
        Dim DwellingType1 As String
        Dim DwellingType2 As String
        Dim YearOfConstruction As String

        Dim ElectricityTariff As String
        Dim NoOfLights As Integer
        Dim NoOfLowEnergyLights As Integer
        ''' <summary>
        ''' As an Integer, this field cannot hold a fractional percentage. For example, 4 low energy
        ''' lights out of 7 gives 57.14, which has to lose its fraction before it can be assigned.
        ''' </summary>
        Dim PercentLowEnergyLights As Integer
        Dim SeparatedConservatoryPresent As Boolean

        Dim MWT_TerrainType As String                       'Everything after here was "tacked on" for RdSAP changes
        'PAGE2
        'Room Information (Will be replaced by winmetdll call)
        Dim NoOfHabitableRooms As Integer
        Dim NoOfHeatedHabitableRooms As Integer
        Dim TMPKnown As String                              '01/09/09 Changed to "string" for 4pt thermal
        Dim ThermalMass As String
        Dim TMPValue As Double

        ''' <summary>
        ''' Only suffixes 44 to 47 have a description and a K-value field. TMPArea1 to TMPArea43
        ''' have no matching description or K-value in this structure.
        ''' </summary>
        Dim TMPDescription44 As String                      'New 4 point values for Thermal Mass calculations
        Dim TMPDescription45 As String                      'New 4 point values for Thermal Mass calculations
        Dim TMPDescription46 As String                      'New 4 point values for Thermal Mass calculations
        Dim TMPDescription47 As String                      'New 4 point values for Thermal Mass calculations
        ''' <summary>
        ''' These fields are Integer, so any fractional K-value must be rounded or truncated before
        ''' it is stored here.
        ''' </summary>
        Dim TMPKValue44 As Integer                          'New 4 point values for Thermal Mass calculations
        Dim TMPKValue45 As Integer                          'New 4 point values for Thermal Mass calculations
        Dim TMPKValue46 As Integer                          'New 4 point values for Thermal Mass calculations
        Dim TMPKValue47 As Integer                          'New 4 point values for Thermal Mass calculations
        ''' <summary>
        ''' These are 47 separately named fields, not an array, so code cannot loop over them by
        ''' index. Each one is read and written by its own name.
        ''' </summary>
        Dim TMPArea1 As Double
        Dim TMPArea2 As Double
        Dim TMPArea3 As Double
        Dim TMPArea4 As Double
        Dim TMPArea5 As Double
        Dim TMPArea6 As Double
        Dim TMPArea7 As Double
        Dim TMPArea8 As Double
        Dim TMPArea9 As Double
        Dim TMPArea10 As Double
        Dim TMPArea11 As Double
        Dim TMPArea12 As Double
        Dim TMPArea13 As Double
        Dim TMPArea14 As Double
        Dim TMPArea15 As Double
        Dim TMPArea16 As Double
        Dim TMPArea17 As Double
        Dim TMPArea18 As Double
        Dim TMPArea19 As Double
        Dim TMPArea20 As Double
        Dim TMPArea21 As Double
        Dim TMPArea22 As Double
        Dim TMPArea23 As Double
        Dim TMPArea24 As Double
        Dim TMPArea25 As Double
        Dim TMPArea26 As Double
        Dim TMPArea27 As Double
        Dim TMPArea28 As Double
        Dim TMPArea29 As Double
        Dim TMPArea30 As Double
        Dim TMPArea31 As Double
        Dim TMPArea32 As Double
        Dim TMPArea33 As Double
        Dim TMPArea34 As Double
        Dim TMPArea35 As Double
        Dim TMPArea36 As Double
        Dim TMPArea37 As Double
        Dim TMPArea38 As Double
        Dim TMPArea39 As Double
        Dim TMPArea40 As Double
        Dim TMPArea41 As Double
        Dim TMPArea42 As Double
        Dim TMPArea43 As Double
        Dim TMPArea44 As Double
        Dim TMPArea45 As Double
        Dim TMPArea46 As Double
        Dim TMPArea47 As Double
        Dim LivingRoomArea As Double

        'Envelopes (Areas and U/K Values)
        Dim Envelopes() As SAP2009Data_Envelopes            'Calculated every time from the envelope and the objects

        Dim Shading As String

        'Openings
        Dim Openings() As SAP2009Data_Openings

        'Calculated from the Heat demand table (includes Physical parameters)
        'PAGE 3
        'Thermal Bridges
        Dim TBknown As Boolean
        Dim TBtype As String
        'Reference   ( = foreign key from the bridge codes table)
        Dim TBReference As String
        Dim TBYValue As Double
        Dim TBHeatLoss As Double
        ''' <summary>
        ''' The 23 TBsource slots match the existing note: P1 to P22 gives 22 codes, and KNOWN adds
        ''' a 23rd.
        ''' </summary>
        Dim TBsource1 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN) 
        Dim TBsource2 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN) 
        Dim TBsource3 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)  
        Dim TBsource4 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)  
        Dim TBsource5 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)  
        Dim TBsource6 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)  
        Dim TBsource7 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)  
        Dim TBsource8 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)  
        Dim TBsource9 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)  
        Dim TBsource10 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN) 
        Dim TBsource11 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)  
        Dim TBsource12 As String    'it represents a TBsourceCode item (P1 to P22 + KNOWN)  
        Dim TBsource13 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN) 
        Dim TBsource14 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)   
        Dim TBsource15 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)   
        Dim TBsource16 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)    
        Dim TBsource17 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)    
        Dim TBsource18 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)    
        Dim TBsource19 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)    
        Dim TBsource20 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)    
        Dim TBsource21 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)    
        Dim TBsource22 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)    
        Dim TBsource23 As String     'it represents a TBsourceCode item (P1 to P22 + KNOWN)    

        ''' <summary>
        ''' TBvalue1 to 23 and TBlength1 to 23 use the same suffixes as TBsource1 to 23. Each suffix
        ''' n forms one group of source, value and length. Adding a slot means adding a field to all
        ''' three series.
        ''' </summary>
        Dim TBvalue1 As Double
        Dim TBvalue2 As Double
        Dim TBvalue3 As Double
        Dim TBvalue4 As Double
        Dim TBvalue5 As Double
        Dim TBvalue6 As Double
        Dim TBvalue7 As Double
        Dim TBvalue8 As Double
        Dim TBvalue9 As Double
        Dim TBvalue10 As Double
        Dim TBvalue11 As Double
        Dim TBvalue12 As Double
        Dim TBvalue13 As Double
        Dim TBvalue14 As Double
        Dim TBvalue15 As Double
        Dim TBvalue16 As Double
        Dim TBvalue17 As Double
        Dim TBvalue18 As Double
        Dim TBvalue19 As Double
        Dim TBvalue20 As Double
        Dim TBvalue21 As Double
        Dim TBvalue22 As Double
        Dim TBvalue23 As Double

        Dim TBlength1 As Double
        Dim TBlength2 As Double
        Dim TBlength3 As Double
        Dim TBlength4 As Double
        Dim TBlength5 As Double
        Dim TBlength6 As Double
        Dim TBlength7 As Double
        Dim TBlength8 As Double
        Dim TBlength9 As Double
        Dim TBlength10 As Double
        Dim TBlength11 As Double
        Dim TBlength12 As Double
        Dim TBlength13 As Double
        Dim TBlength14 As Double
        Dim TBlength15 As Double
        Dim TBlength16 As Double
        Dim TBlength17 As Double
        Dim TBlength18 As Double
        Dim TBlength19 As Double
        Dim TBlength20 As Double
        Dim TBlength21 As Double
        Dim TBlength22 As Double
        Dim TBlength23 As Double

        Dim PressureTestType As String
        Dim PressureTestValue As Double


        Dim WallStructure As String
        Dim FloorType As String
        Dim PercentDraughtStripped As Integer
        Dim NoOfStoreys As Integer
        Dim DraughtLobbyPresent As Boolean
        Dim NoOfChimneysMH As Integer
        Dim NoOfChimneysSH As Integer
        Dim NoOfChimneysOther As Integer
        Dim NoOfFluesMH As Integer
        Dim NoOfFluesSH As Integer
        Dim NoOfFluesOther As Integer
        Dim NoOfFans As Integer
        Dim NoOfVents As Integer
        Dim NoOfGasFires As Integer
        Dim NoOfShelteredSides As Double
        'PAGE 4
        'System Ventilation (Only Energy code needed = PrimaryHeatingSystem)
        Dim VentilationType As String
        Dim VentilationSource As String
        Dim SFPValue As Double
        Dim MVHRValue As Double
        Dim NoOfWetRooms As Integer
        Dim VentilationCode As Long                                     '07/02/13 Added for IT Phase
        Dim VentilationDuctingType As String
        Dim VentilationDuctingInsulated As Boolean
        'System Ventilation (Extract ventilation displayed in report)
        Dim ApprovedInsulationScheme As Boolean
        Dim VentilationDescription As String
        ''' <summary>
        ''' There are three fixed kitchen fan slots and three other fan slots. Each SFP field pairs
        ''' with the fan count that has the same suffix.
        ''' </summary>
        Dim KitchenSFP1 As Double
        Dim KitchenSFP2 As Double
        Dim KitchenSFP3 As Double
        Dim KitchenNoOfFans1 As Integer
        Dim KitchenNoOfFans2 As Integer
        Dim KitchenNoOfFans3 As Integer
        Dim OtherSFP1 As Double
        Dim OtherSFP2 As Double
        Dim OtherSFP3 As Double
        Dim OtherNoOfFans1 As Integer
        Dim OtherNoOfFans2 As Integer
        Dim OtherNoOfFans3 As Integer

        'Space Heating System
        'Primary system
        'PAGE5                                                  'SMOKELESS ZONE and REPORT ONLY (NOT SAMPLED)
        Dim SmokelessZone As Boolean
        Dim PrimaryHeatingType As String                        'Code default = H for CH if REqHeatingSystems = Y
        Dim NoOfHeatingSystems As String
        Dim FuelCodePrimary As Long
        Dim PrimaryHeatingFuel As String
        Dim BoilerSelect As String
        Dim BoilerCode As Long
        Dim BoilerMainType As String

        Dim HeatingCodePrimary As Long                          'Not displayed - Technical Model number
        Dim BoilerType As String
        Dim BoilerOptions As String
        Dim BurnerControl As String
        Dim HetasApproved As Boolean
        Dim BoilerDescription As String

        Dim BoilerEfficiency As Double
        Dim BoilerEfficiencySummer As Double
        ''' <summary>
        ''' The FGHRS fields with suffix 1 sit with the primary boiler fields. The fields with
        ''' suffix 2 sit with the secondary boiler fields further down.
        ''' </summary>
        Dim FGHRSCode1 As Long                                      '07/02/13 Added for IT Phase
        Dim FGHRSPresent1 As Boolean
        Dim FGHRSCloseCoupledStore1 As Boolean
        Dim FGHRSPVPresent1 As Boolean
        Dim FGHRSPVPower1 As Double
        Dim FGHRSPVOrientation1 As String
        Dim FGHRSPVAngle1 As String
        Dim FGHRSPVShading1 As String

        Dim BoilerECase As Double                                   'Not displayed
        Dim BoilerEWater As Double                                  'Not displayed
        Dim PrimaryHeatingGroup As Integer                          'Not displayed
        Dim HeatingCodeControls As Long
        'Code default = 2301 if REqHeatingSystems = N & PrimaryHeat = Y
        '   else 1 if REqHeatingSystems = N & PrimaryHeat = N
        'Sample                                                 ' 1 for on/off 201 for Programmer and room thermostat
        'Options based on sampled value of primaryHeatingsystem
        Dim HeatingSystemControlType As String
        Dim PumpType As String
        Dim OilPumpType As String
        Dim FlueType As String
        Dim FanAssistedPresent As Boolean
        Dim WarmAirPresent As Boolean
        Dim EmitterType As String
        Dim CompensatorType As String                           'moved from RETcodeControls
        Dim ThermalStoreType As String                          '18/06/11 Added for SAP2012
        Dim BoilerInterlock As Boolean
        'Secondary system (note that secondary boiler efficiency, fghrs and BS group required)
        Dim FuelCodePrimary2 As Long                            ' reqheatting = "Y"
        Dim PrimaryHeatingFuel2 As String                       ' say "Secondary boiler" if fuel code present
        Dim BoilerSelect2 As String                             ' "Open SAP DB" if fuel code present
        Dim BoilerCode2 As Long
        Dim BoilerMainType2 As String

        Dim HeatingCodePrimary2 As Long
        Dim BoilerType2 As String
        Dim BoilerOptions2 As String
        Dim BurnerControl2 As String
        Dim HetasApproved2 As String
        Dim BoilerDescription2 As String

        Dim BoilerEfficiency2 As Double                              'Prompt for manufacturer
        Dim BoilerEfficiencySummer2 As Double
        Dim BoilerFraction2 As Double
        Dim BoilerDHWOnly2 As Boolean
        Dim FGHRSCode2 As Long                                      '07/02/13 Added for IT Phase
        Dim FGHRSPresent2 As Boolean
        Dim FGHRSCloseCoupledStore2 As Boolean
        Dim FGHRSPVPresent2 As Boolean
        Dim FGHRSPVPower2 As Double
        Dim FGHRSPVOrientation2 As String
        Dim FGHRSPVAngle2 As String
        Dim FGHRSPVShading2 As String

        Dim BoilerECase2 As Double                                   'Not displayed
        Dim BoilerEWater2 As Double                                  'Not displayed
        Dim PrimaryHeatingGroup2 As Long

        Dim HeatingCodeControls2 As Long                            ' 1 for on/off, 2201 for Prog + RS 
        Dim HeatingSystemControlType2 As String

        Dim PumpType2 As String
        Dim OilPumpType2 As String

        Dim FlueType2 As String
        Dim FanAssistedPresent2 As Boolean
        Dim WarmAirPresent2 As Boolean
        Dim EmitterType2 As String
        Dim CompensatorType2 As String
        Dim ThermalStoreType2 As String                         '18/06/11 Added for SAP2012
        Dim BoilerInterlock2 As Boolean                         '11/04/12 change from "String" to "Boolean"
        'Community heating System
        Dim CommunityHeatingSource1 As String
        Dim CommunityHeatingFuel1 As String
        Dim CommunityHeatingEfficiencyKnown1 As Boolean
        Dim CommunityHeatingEfficiency1 As Double
        Dim CommunityHeatingFraction1 As Double
        Dim CHPElectricalEfficiency1 As Double              '22/05/12 Added for SAP2012
        Dim CommunityHeatingCode1 As Long
        Dim CommunityFuelCode1 As Long
        Dim CommunityHeatingSource2 As String
        Dim CommunityHeatingFuel2 As String
        Dim CommunityHeatingEfficiencyKnown2 As Boolean
        Dim CommunityHeatingEfficiency2 As Double
        Dim CommunityHeatingFraction2 As Double
        Dim CommunityHeatingCode2 As Long
        Dim CommunityFuelCode2 As Long
        Dim CommunityHeatingSource3 As String
        Dim CommunityHeatingFuel3 As String
        Dim CommunityHeatingEfficiencyKnown3 As Boolean
        Dim CommunityHeatingEfficiency3 As Double
        Dim CommunityHeatingFraction3 As Double
        Dim CommunityHeatingCode3 As Long
        Dim CommunityFuelCode3 As Long
        Dim CommunityHeatingSource4 As String
        Dim CommunityHeatingFuel4 As String
        Dim CommunityHeatingEfficiencyKnown4 As Boolean
        Dim CommunityHeatingEfficiency4 As Double
        Dim CommunityHeatingFraction4 As Double
        Dim CommunityHeatingCode4 As Long
        Dim CommunityFuelCode4 As Long
        Dim CommunityHeatingSource5 As String
        Dim CommunityHeatingFuel5 As String
        Dim CommunityHeatingEfficiencyKnown5 As Boolean
        Dim CommunityHeatingEfficiency5 As Double
        Dim CommunityHeatingFraction5 As Double
        Dim CommunityHeatingCode5 As Long
        Dim CommunityFuelCode5 As Long

        Dim CommunityHeatingControlType As String
        Dim CommunityHeatingControlCode As Long                  '07/02/13 Added for IT Phase

        Dim MainsDistributionLossFactorSource As String          '07/02/13 Added for IT Phase
        Dim MainsDistributionLossFactor As Double
        Dim MainsDistributionType As String
        'Secondary Fixed Heating system
        Dim FuelCodeSecondary As Long
        Dim HeatingCodeSecondary As Long
        Dim SecondaryHeatingType As String
        Dim GasFireSelect As String                 'Added 04/02/13 for IT Phase 
        Dim GasFireManufacturer As String           'Added 04/02/13 for IT Phase
        Dim GasFireModel As String                  'Added 04/02/13 for IT Phase
        Dim GasFireTestMethod As String             'Added 04/02/13 for IT Phase
        Dim SecondaryHeatingSubType As String
        Dim SecondaryHeatingHetasApproved As Boolean            'Added 04/02/13 for IT Phase
        Dim GasFireEfficiency As Double                         'Converted to double 04/02/13 for IT Phase

        Dim FixedAirConditioningPresent As Boolean              '08/07/10 Added for Version 9.72
        Dim ACFuel As String                                    '08/07/10 Added for Version 9.72
        Dim ACEERKnown As Boolean                               '08/07/10 Added for Version 9.72
        Dim ACSystemType As String                              '08/07/10 Added for Version 9.72
        Dim ACEnergyLabelClass As String                        '08/07/10 Added for Version 9.72
        Dim ACEERValue As Double                                '08/07/10 Added for Version 9.76
        Dim ACControlType As String                             '08/07/10 Added for Version 9.72
        Dim ACSEERValue As Double                               '08/07/10 Added for Version 9.72
        Dim ACCooledArea As Double                              '08/07/10 Added for Version 9.72

        'Water Heating
        Dim HeatingCodeWater As Long       'added 050807
        Dim FuelCodeWater As Long           'added 050807
        Dim HotWaterHeatingType As String
        Dim HotWaterStoragePresent As Boolean
        Dim ElectricImmersionOffPeak As Boolean
        Dim WaterHeatingFuel As String                          'Renamed WhtBoilerFuel to Water Heating Fuel 19/07/09 
        Dim CylinderElectricBoiler As Boolean
        Dim HWOnlyBoilerSelect As String
        Dim HWOnlyBoilerCode As Long                            'Added 28/09/09
        Dim CommunityPlateHeatExchanger As Boolean
        Dim StorageCombinationBoiler As String
        Dim KeepHotFacility As String
        Dim KeepHotElectric As Long                                  'Changed to long 30/07/07  -  renamed KeepHotTime to KeepHotElectric 28/09/09
        Dim CombiTestMethod As String
        Dim ThermalStoreCPSUairingCupboard As Boolean
        Dim WinterOperatingTemperature As Integer
        Dim PipeInsulationPresent As Boolean
        Dim PipeMoreThan15 As Boolean
        Dim SummerImmersionPresent As Boolean
        Dim SummerImmersionType As String
        Dim CylinderPresent As Boolean
        Dim CylinderStatPresent As Boolean
        Dim TimerPresent As Boolean
        Dim HeatExchangerArea As Double
        Dim HotWaterVolume As String
        Dim OtherHotWaterVolume As Double                          '16/02/12 Added value other than standard to hot water volume
        Dim HotWaterStorageLossKnown As Boolean
        Dim HotWaterStorageLossFactor As Double
        Dim HotWaterInsulationType As String
        Dim HotWaterInsulationThickness As String
        Dim OtherHotWaterInsulationThickness As Double

        Dim WaterUse125Litres As Boolean
        'Water Heating(DHW only source)
        Dim DHWonlySource As String
        Dim DHWonlyFuel As String
        Dim DHWonlyHeatEfficiencyKnown As Boolean
        Dim DHWonlyHeatEfficiency As Double
        Dim DHWonlyFraction As Double
        Dim DHWonlyElectricalEfficiency As Double
        Dim DHWonlyHeatingCode As Long
        Dim DHWonlyFuelCode As Long
        'Water Heating(DHW only source 2)
        Dim DHWonlySource2 As String
        Dim DHWonlyFuel2 As String
        Dim DHWonlyHeatEfficiencyKnown2 As Boolean
        Dim DHWonlyHeatEfficiency2 As Double
        Dim DHWonlyFraction2 As Double
        Dim DHWonlyHeatingCode2 As Long
        Dim DHWonlyFuelCode2 As Long
        Dim DHWOnlyCharging As String
        Dim DHWonlyMainsDistributionLossFactorKnown As Boolean
        Dim DHWonlyMainsDistributionLossFactor As Double
        Dim DHWonlyMainsDistributionType As String
        'Waste Water Heat Recovery System
        Dim WWHRSCode1 As Long                                      '16/11/11 Added WWHRSCODE for SAP2012
        Dim WWHRSPresent1 As Boolean
        Dim WWHRSShowersBath1 As Integer                            '16/11/11 Changed to number of showers with bath
        Dim WWHRSShowersNoBath1 As Integer                          '16/11/11 Added number of showers with no bath
        'Waste Water Heat Recovery System 2
        Dim WWHRSCode2 As Long                                      '16/11/11 Added WWHRSCODE for SAP2012
        Dim WWHRSPresent2 As Boolean
        Dim WWHRSShowersBath2 As Integer                                    '16/11/11 Changed to number of showers with bath
        Dim WWHRSShowersNoBath2 As Integer                                  '16/11/11 Added number of showers with no bath
        ''' <summary>
        ''' This count is a single field for the whole structure, not one per WWHRS system.
        ''' </summary>
        Dim WWHRSRooms As Integer                                   '03/02/12 Added No of showers served by local storage

        'Water Heating(Solar Water Heating)
        'PAGE6
        Dim CommunitySolarHeatingPresent As Boolean
        Dim CommunityTotalFloorArea As Double
        Dim CommunitySolarHeatingArea As Double
        Dim CommunitySolarHeatingStorageVolume As Double

        Dim SolarHeatingPresent As Boolean
        Dim SolarHeatingCollectorType As String
        Dim SolarHeatingAreaType As String
        Dim SolarHeatingArea As Double
        Dim SolarHeatingZLCEfficiencyKnown As Boolean
        Dim SolarHeatingZLCEfficiency As Double
        Dim SolarHeatingCollectorHeatLossKnown As Boolean                       '02/09/10 added for Version 9.74
        Dim SolarHeatingCollectorHeatLoss As Double
        Dim SolarHeatingCollectorOrientation As String
        Dim SolarHeatingCollectorAngle As String
        Dim SolarHeatingShading As String
        Dim SolarHeatingStorageVolumeType As String                             '02/09/10 added for version 9.74
        Dim SolarHeatingStorageVolume As Double
        Dim SolarHeatingHeatPumpPresent As Boolean

        ''' <summary>
        ''' Of the three PV arrays, the first has no suffix and the other two use suffixes 2 and 3.
        ''' Code that handles all three must name each set explicitly.
        ''' </summary>
        Dim PVPresent As Boolean
        Dim PVPower As Double
        Dim PVOrientation As String
        Dim PVAngle As String
        Dim PVShading As String
        Dim PVPresent2 As Boolean                           'Amended for SAP9.92
        Dim PVPower2 As Double
        Dim PVOrientation2 As String
        Dim PVAngle2 As String
        Dim PVShading2 As String
        Dim PVPresent3 As Boolean
        Dim PVPower3 As Double
        Dim PVOrientation3 As String
        Dim PVAngle3 As String
        Dim PVShading3 As String

        ''' <summary>
        ''' MWT_TerrainType belongs with these turbine fields by name, but it is declared earlier
        ''' among the survey details, not in this group.
        ''' </summary>
        Dim MWT_Present As Boolean                          '28/09/10 added for Version 9.78
        Dim MWT_NoOfTurbines As Integer
        Dim MWT_RotorDiameter As Double
        Dim MWT_TurbineHeight As Double

        ''' <summary>
        ''' The first NT set has no suffix, and the others run from 2 to 6. That gives six fixed
        ''' slots, each with its own group of six fields.
        ''' </summary>
        Dim HEPresent As Boolean
        Dim HEEnergySaved As Double
        Dim NTPresent As Boolean
        Dim NTDescription As String
        Dim NTEnergySaved As Double
        Dim NTFuelSaved As String
        Dim NTEnergyUsed As Double
        Dim NTFuelUsed As String
        Dim NTPresent2 As Boolean
        Dim NTDescription2 As String
        Dim NTEnergySaved2 As Double
        Dim NTFuelSaved2 As String
        Dim NTEnergyUsed2 As Double
        Dim NTFuelUsed2 As String
        Dim NTPresent3 As Boolean
        Dim NTDescription3 As String
        Dim NTEnergySaved3 As Double
        Dim NTFuelSaved3 As String
        Dim NTEnergyUsed3 As Double
        Dim NTFuelUsed3 As String
        Dim NTPresent4 As Boolean
        Dim NTDescription4 As String
        Dim NTEnergySaved4 As Double
        Dim NTFuelSaved4 As String
        Dim NTEnergyUsed4 As Double
        Dim NTFuelUsed4 As String
        Dim NTPresent5 As Boolean
        Dim NTDescription5 As String
        Dim NTEnergySaved5 As Double
        Dim NTFuelSaved5 As String
        Dim NTEnergyUsed5 As Double
        Dim NTFuelUsed5 As String
        Dim NTPresent6 As Boolean
        Dim NTDescription6 As String
        Dim NTEnergySaved6 As Double
        Dim NTFuelSaved6 As String
        Dim NTEnergyUsed6 As Double
        Dim NTFuelUsed6 As String

        'PAGE7
        'ACR
        Dim NTACRPresent As Boolean                         '07/02/11 Added for version 9.82
        Dim NTACRNumber As String                           '07/02/11 Added for version 9.82
        ''' <summary>
        ''' NTACR1 to NTACR12 are twelve separately named Double fields, not an array, so they
        ''' cannot be indexed.
        ''' </summary>
        Dim NTACR1 As Double
        Dim NTACR2 As Double
        Dim NTACR3 As Double
        Dim NTACR4 As Double
        Dim NTACR5 As Double
        Dim NTACR6 As Double
        Dim NTACR7 As Double
        Dim NTACR8 As Double
        Dim NTACR9 As Double
        Dim NTACR10 As Double
        Dim NTACR11 As Double
        Dim NTACR12 As Double
        'FEE report
        'Zero Carbon
        Dim ZCpresent As Boolean
        Dim ZCelectricity As Double
        'Impact of Internal Temperature
        Dim ITPresent As Boolean                                            '07/02/13
        Dim ITOrientation As String
        Dim ITACHKnown As Boolean                                           '13/01/09 Added known/calculated parameter
        Dim ITWindowOpening1 As String                                      '02/08/08 Added target ACH
        Dim ITWindowOpening2 As String
        Dim ITACHValue As Double                                            'EFFACHTARGET FROM TABLE
        Dim ITNightVentilation As Boolean                       'NOTE: THIS DETERMINES closureCode but non -sampled
        Dim ITCurtains As String                                'NOTE: THIS DETERMINES closureCode but non -sampled
        Dim ITPercentage As Integer
        Dim ITBand As String

        'Internal Variables to be used when system used as entered

        Dim _ControlEfficiencyAdjustment As Double
        Dim _ControlEfficiencyAdjustment2 As Double
        Dim _SupplementaryImmersion As Boolean                                  'Added 13/06/09
        Dim _FGHRSIllustrative1 As Boolean                                      'Added 28/09/10 for SAP9.78 (to drive future default scenarios)
        Dim _FGHRSIllustrative2 As Boolean                                      'Added 28/09/10 for SAP9.78 (to drive future default scenarios)
        Dim _WWHRSIllustrative1 As Boolean                                      'Added 10/08/11 for SAP9.92 (to drive future default scenarios)
        Dim _WWHRSIllustrative2 As Boolean                                      'Added 10/08/11 for SAP9.92 (to drive future default scenarios)
    End Structure
    'These are the structs for the different tables
    ''' <summary>
    ''' Struct to hold one row from the envelopes table
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Structure SAP2009Data_Envelopes
        ''' <summary>
        ''' SAP2009Data_Openings has a field with the same name and type. That shared code is the
        ''' only link in these structures between an opening and an envelope row.
        ''' </summary>
        Dim EnvelopeCode As Long
        ''' <summary>
        ''' A new row holds 0 here, which is none of the sapEnvelopeType members because they start
        ''' at 1. A row that never had its type set matches no Select Case branch or comparison
        ''' against a named member.
        ''' </summary>
        Dim EnvelopeTypeCode As sapEnvelopeType
        Dim Name As String
        Dim Storey As Integer
        Dim UValue As Double
        Dim KValue As Double
        Dim Perimeter As Double
        ''' <summary>
        ''' Area, AreaGross and AreaNet are three independent fields. Nothing in this structure
        ''' derives one from another, so updating one leaves the other two unchanged.
        ''' </summary>
        Dim Area As Double
        Dim Height As Double
        Dim AreaGross As Double
        Dim AreaNet As Double
    End Structure

    ''' <summary>
    ''' Struct to hold one row from the openings table
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Structure SAP2009Data_Openings
        Dim EnvelopeCode As Long
        Dim OpeningCode As Long
        ''' <summary>
        ''' This defaults to 0, and sapOpeningType has no member 0, so an opening whose type was
        ''' never assigned fails every comparison against a named type.
        ''' </summary>
        Dim OpeningTypeCode As sapOpeningType
        Dim Name As String
        Dim OrientationCode As Long
        Dim ConstructionCode As Long
        Dim SourceCode As Long
        Dim UValue As Double
        Dim GValue As Double
        ''' <summary>
        ''' FrameFactorKnown is a separate flag, so FrameFactor holds its default of 0 whenever
        ''' nothing has been assigned to it, regardless of the flag.
        ''' </summary>
        Dim FrameFactorKnown As Boolean
        Dim FrameFactor As Double
        ''' <summary>
        ''' Area is stored separately and is not computed from Width and Height here. For example,
        ''' setting Width to 1.2 and Height to 1.0 does not set Area to 1.2.
        ''' </summary>
        Dim Width As Double
        Dim Height As Double
        Dim Area As Double
        Dim Description As String
        Dim OverhangWidthCode As Long
        Dim OverhangRatio As String
    End Structure

#End Region

#Region "Supporting Data structures"
    <Serializable()> _
    Public Structure SAP2009EnergyBanding
        'Window Space Water Elements
        Dim WallsElement As String
        Dim WallsDescription As String
        Dim WallsUValue As Double
        Dim WallsCostRating As Integer
        Dim WallsCO2Rating As Integer
        Dim RoofElement As String
        Dim RoofDescription As String
        Dim RoofUValue As Double
        Dim RoofCostRating As Integer
        Dim RoofCO2Rating As Integer
        Dim FloorElement As String
        Dim FloorDescription As String
        Dim FloorUValue As Double
        Dim FloorCostRating As Integer
        Dim FloorCO2Rating As Integer
        'Wall, roof and floors are now array (up to 5) to take account of differnt construction elements
        Dim RdWallsElement() As String
        Dim RdWallsDescription() As String
        Dim RdWallsUValue() As Double
        Dim RdWallsCostRating() As Integer
        Dim RdWallsCO2Rating() As Integer
        Dim RdWallsArea() As Double
        Dim _RdWallsName() As String                            '06/07/10 added for version 9.72
        ''' <summary>
        ''' _RdWallsInfo and _RdTotalWallsArea are plain fields and are not recalculated here when
        ''' the RdWalls arrays change. The same applies to the matching Roof and Floor fields.
        ''' </summary>
        Dim _RdWallsInfo As String
        Dim _RdTotalWallsArea As Double
        Dim RdRoofElement() As String
        Dim RdRoofDescription() As String
        Dim RdRoofUValue() As Double
        Dim RdRoofCostRating() As Integer
        Dim RdRoofCO2Rating() As Integer
        Dim RdRoofArea() As Double
        Dim _RdRoofName() As String                             '06/07/10 added for version 9.72
        Dim _RdRoofInfo As String
        Dim _RdTotalRoofArea As Double
        Dim RdFloorElement() As String
        Dim RdFloorDescription() As String
        Dim RdFloorUValue() As Double
        Dim RdFloorCostRating() As Integer
        Dim RdFloorCO2Rating() As Integer
        Dim RdFloorArea() As Double
        Dim _RdFloorName() As String                            '06/07/10 added for version 9.72
        Dim _RdFloorInfo As String
        Dim _RdTotalFloorArea As Double            '06/07/10 added for version 9.72

        'structures for other components
        Dim WindowsElement As String
        Dim WindowsDescription As String
        Dim WindowsUValue As Double
        Dim WindowsCostRating As Integer
        Dim WindowsCO2Rating As Integer
        Dim MHElement As String
        Dim MHDescription As String
        Dim MHCostRating As Integer
        Dim MHCO2Rating As Integer
        Dim MHElement2 As String
        Dim MHDescription2 As String
        Dim MHCostRating2 As Integer
        Dim MHCO2Rating2 As Integer
        Dim MHControlsElement As String
        Dim MHControlsDescription As String
        Dim MHControlsCostRating As Integer
        Dim MHControlsCO2Rating As Integer
        Dim MHControlsElement2 As String
        Dim MHControlsDescription2 As String
        Dim MHControlsCostRating2 As Integer
        Dim MHControlsCO2Rating2 As Integer
        Dim SHElement As String
        Dim SHDescription As String
        Dim SHCostRating As Integer
        Dim SHCO2Rating As Integer
        Dim HWElement As String
        Dim HWDescription As String
        Dim HWCostRating As Integer
        Dim HWCO2Rating As Integer
        Dim LightingElement As String
        Dim LightingDescription As String
        Dim LightingCostRating As Integer
        Dim LightingCO2Rating As Integer
        Dim ATElement As String
        Dim ATDescription As String
        Dim ATCostRating As Integer
        Dim ATCO2Rating As Integer
    End Structure

    <Serializable()> _
    Public Structure SAP2009EnergyUse
        ''' <summary>
        ''' Current, Potential and Enhanced each have the same six measures, and each measure
        ''' appears once per case.
        ''' </summary>
        Dim Current_EnergyUse As Double
        Dim Current_CO2Emissions As Double
        Dim Current_LightingCost As Double
        Dim Current_HeatingCost As Double
        Dim Current_HWCost As Double
        Dim Current_CO2EmissionsKG As Double            '13/06/09
        'Added new variables for potential case 22/05/09
        Dim Potential_EnergyUse As Double
        Dim Potential_CO2Emissions As Double
        Dim Potential_LightingCost As Double
        Dim Potential_HeatingCost As Double
        Dim Potential_HWCost As Double
        Dim Potential_CO2EmissionsKG As Double          '13/06/09
        Dim Enhanced_EnergyUse As Double
        Dim Enhanced_CO2Emissions As Double
        Dim Enhanced_LightingCost As Double
        Dim Enhanced_HeatingCost As Double
        Dim Enhanced_HWCost As Double
        Dim Enhanced_CO2EmissionsKG As Double           '13/06/09

        ''' <summary>
        ''' GDCostSavingTotal is a stored field, so assigning the electricity, gas and other savings
        ''' does not update it.
        ''' </summary>
        Dim GDCostSavingElectricity As Double
        Dim GDCostSavingGas As Double
        Dim GDCostSavingOther As Double              'added 30/07/07
        Dim GDCostSavingTotal As Double
    End Structure

    ''' <summary>
    ''' RHISpaceHeating and RHIWaterHeating also appear in SAP2009Data. The three _Only fields exist
    ''' only here.
    ''' </summary>
    <Serializable()> _
    Public Structure SAP2009HeatDemand
        Dim RHISpaceHeating As Double
        Dim RHIWaterHeating As Double
        Dim RHISpaceHeating_LoftOnly As Double
        Dim RHISpaceHeating_CavityOnly As Double
        Dim RHISpaceHeating_SolidOnly As Double
    End Structure

    ''' <summary>
    ''' This structure has no &lt;Serializable()&gt; attribute, unlike the SAP2009 data structures.
    ''' Binary serialization of an instance therefore throws SerializationException, and it cannot
    ''' be added as a member of a serializable structure that is serialized that way.
    ''' </summary>
    Structure WWHRSRecord

        Dim ProductCode As Long
        Dim ManufacturerCode As Long
        Dim ProductType As String
        ''' <summary>
        ''' DateUpdated is typed Object, so it is converted to a date only where it is read, as with
        ''' the date fields in SAP2009Data.
        ''' </summary>
        Dim DateUpdated As Object
        Dim OriginalManufacturer As String
        Dim Brand As String
        Dim Model As String
        Dim Version As String
        Dim FirstYearOfManufacture As String
        Dim LastYearOfManufacture As String

        Dim Efficiency As Double
        Dim Factor As Double
    End Structure

    'A structure containing the records from the sqlMaterial table that the algorythm uses to search for the correct Uvalue
    Structure WallMaterialRecord
        ''' <summary>
        ''' The wall material record has five material and thickness pairs with a fixed number of
        ''' slots. Thickness is an Integer, so it holds whole values only.
        ''' </summary>
        Dim Material1 As String
        Dim Thickness1 As Integer
        Dim Material2 As String
        Dim Thickness2 As Integer
        Dim Material3 As String
        Dim Thickness3 As Integer
        Dim Material4 As String
        Dim Thickness4 As Integer
        Dim Material5 As String
        Dim Thickness5 As Integer
        Dim Airspace As Boolean
        Dim UValue As Double
    End Structure

    'Structure containing the solid fuel boiler records from the sapRecord table
    Structure SolidFuelBoilerRecord
        Dim BoilerCode As Long
        Dim ManufacturerCode As Long
        Dim ProductType As String
        Dim DateUpdated As Object
        Dim OriginalManufacturer As String
        Dim Brand As String
        Dim Model As String
        Dim Version As String
        Dim ID As String
        Dim FirstYearOfManufacture As String
        Dim LastYearOfManufacture As String
        Dim Fuel As String
        Dim MainType As String

        Dim FlueType As String
        Dim FanAssistance As String
        Dim FuelFeed As String
        ''' <summary>
        ''' The bottom and top of the power range are two separate Double fields. Nothing here
        ''' checks that the bottom value is not greater than the top.
        ''' </summary>
        Dim BoilerPowerBottomOfRange As Double
        Dim BoilerPowerTopOfRange As Double
        Dim BoilerPowerMinimumBurnRate As Double

        Dim EfficiencyClass As String
        Dim Efficiency As Double
        Dim EfficiencyCategory As String
        ''' <summary>
        ''' The Full and Partial groups each hold a fuel input and two heat outputs, one to water
        ''' and one to the room.
        ''' </summary>
        Dim FuelInputFull As Double
        Dim HeatOutputWaterFull As Double
        Dim HeatOutputRoomFull As Double
        Dim FuelInputPartial As Double
        Dim HeatOutputWaterPartial As Double
        Dim HeatOutputRoomPartial As Double

        Dim PLETestMethod As String
        Dim BurnerControl As String
        Dim ElectricalPowerBoilerFiring As Double
        Dim ElectricalPowerBoilerNotFiring As Double
        Dim VentilationRate As Double           'Changed to double 25/08/07
    End Structure

#End Region
End Class
