Option Compare Text

Imports System.IO

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    ' FUEL TARIFF constants
    Public Const Tariff_Standard As String = "Standard"
    ''' <summary>
    ''' Because this file sets Option Compare Text, any = or &lt;&gt; test on these strings written
    ''' in this file ignores letter case; other partial files of the class follow their own Option
    ''' Compare setting.
    ''' </summary>
    Public Const Tariff_7 As String = "7-hour"
    Public Const Tariff_10 As String = "10-hour"
    Public Const Tariff_24 As String = "24-hour"
    ''' <summary>
    ''' The 7-hour and 10-hour tariffs each have a pair of fuel names, an off-peak (L) and an
    ''' on-peak (H) one, while the standard and 24-hour tariffs have one fuel name each.
    ''' </summary>
    Public Const Fuel_Standard As String = "Electricity (Standard Tariff)"
    Public Const Fuel_7L As String = "Electricity (7-Hour Off-Peak)"
    Public Const Fuel_7H As String = "Electricity (7-Hour On-Peak)"
    Public Const Fuel_10L As String = "Electricity (10-Hour Off-Peak)"
    Public Const Fuel_10H As String = "Electricity (10-Hour On-Peak)"
    Public Const Fuel_24 As String = "Electricity (24 Hour Heating Tariff)"
    Public Const Fuel_Unspecified As String = "Electricity (unspecified tariff)"

    ' HEATING SYSTEM objects
    Public Const HeatingSystem_Single As String = "One heating system"
    ''' <summary>
    ''' The three heating-system labels are compared as whole strings, so the long descriptive
    ''' wording must match exactly, apart from case where the comparison is made in this file.
    ''' </summary>
    Public Const HeatingSystem_WholeHouse As String = "Two heating systems (both systems heat the whole dwelling)"
    Public Const HeatingSystem_Separate As String = "Two heating systems (each system heats different parts of the dwelling)"

    'HEAT SOURCE constants
    Public Const HeatSource_None As String = "None"
    ''' <summary>
    ''' HeatSource_None has the same value "None" as GASFIRE_SOURCE_NONE, so a stored "None" cannot
    ''' show by itself which of the two lists it came from.
    ''' </summary>
    Public Const HeatSource_CHP As String = "CHP"
    Public Const HeatSource_Boilers As String = "Boilers"
    Public Const HeatSource_WasteHeat As String = "Waste heat"
    Public Const HeatSource_HeatPump As String = "Heat pump"
    Public Const HeatSource_Geothermal As String = "Geothermal"

    ' DISTRIBUTION LOSS constants
    Public Const DistributionLossSource_Calculated As String = "Calculated Value"
    ''' <summary>
    ''' Three choices for where a distribution loss figure comes from: worked out by the program,
    ''' read from a table, or unknown.
    ''' </summary>
    Public Const DistributionLossSource_List As String = "SAP 2009 Table 12c"
    Public Const DistributionLossSource_Unknown As String = "Unknown"

    ' BOILER constants
    Public Const BOILER_SOURCE_LIST As String = "SAP 2009 Table 4b"
    ''' <summary>
    ''' Every database source except cooker boilers has an Illustrative twin, and the same pairing
    ''' appears in the Type and Format codes below, for example TypeGasOilBoiler/TypeGasOilBoilerI
    ''' and FormatGasOilBoiler/FormatGasOilBoilerI.
    ''' </summary>
    Public Const BOILER_SOURCE_DATABASE_GAS As String = "Product Database (Gas-LPG-Oil)"
    Public Const BOILER_SOURCE_DATABASE_SOLID_FUEL As String = "Product Database (Solid Fuel)"
    Public Const BOILER_SOURCE_DATABASE_COOKER As String = "Product Database (Cooker Boilers)"
    Public Const BOILER_SOURCE_DATABASE_COGEN As String = "Product Database (Micro-Cogeneration)"
    Public Const BOILER_SOURCE_DATABASE_HEAT_PUMP As String = "Product Database (Heat Pumps)"
    Public Const BOILER_SOURCE_DATABASE_GAS_I As String = "Product Database (Gas-LPG-Oil) Illustrative"
    Public Const BOILER_SOURCE_DATABASE_SOLID_FUEL_I As String = "Product Database (Solid Fuel) Illustrative"
    Public Const BOILER_SOURCE_DATABASE_COGEN_I As String = "Product Database (Micro-Cogeneration) Illustrative"
    Public Const BOILER_SOURCE_DATABASE_HEAT_PUMP_I As String = "Product Database (Heat Pumps) Illustrative"
    ''' <summary>
    ''' These two strings are identical to GASFIRE_SOURCE_MANUFACTURER and
    ''' GASFIRE_SOURCE_MANUFACTURER_2005, so a stored value alone does not show whether it belongs
    ''' to a boiler or a gas fire.
    ''' </summary>
    Public Const BOILER_SOURCE_MANUFACTURER As String = "Manufacturers Data - SEDBUK 2009"
    Public Const BOILER_SOURCE_MANUFACTURER_2005 As String = "Manufacturers Data - SEDBUK 2005"

    ' GAS FIRE constants
    Public Const GASFIRE_SOURCE_NONE As String = "None"
    ''' <summary>
    ''' GASFIRE_SOURCE_LIST and HWONLYBOILER_SOURCE_LIST share the text "SAP 2009 Table 4a".
    ''' </summary>
    Public Const GASFIRE_SOURCE_LIST As String = "SAP 2009 Table 4a"
    Public Const GASFIRE_SOURCE_MANUFACTURER As String = "Manufacturers Data - SEDBUK 2009"
    Public Const GASFIRE_SOURCE_MANUFACTURER_2005 As String = "Manufacturers Data - SEDBUK 2005"

    ' HOT WATER ONLY BOILER constants
    Public Const HWONLYBOILER_SOURCE_DATABASE As String = "Product Database"
    Public Const HWONLYBOILER_SOURCE_LIST As String = "SAP 2009 Table 4a"

    ' WINDOW constants
    Public Const WINDOW_SOURCE_LIST As String = "SAP 2009 Tables 6b/6c/6e"
    Public Const WINDOW_SOURCE_BFRC As String = "BFRC Declared Values"
    Public Const WINDOW_SOURCE_MANUFACTURER As String = "Manufacturers Declared Values"

    ' WINDOW constants - must be in same order as menu
    Public Const lngWindowSourceList As Long = 1
    Public Const lngWindowSourceBFRC As Long = 2
    Public Const lngWindowSourceManufacturer As Long = 3

    'TB source of data
    Public Const TB_SOURCE_ACCREDITED As String = "SAP 2009 Table K1 - Accredited"
    Public Const TB_SOURCE_NONACCREDITED As String = "SAP 2009 Table K1 - Default"
    Public Const TB_SOURCE_APPROVED As String = "Approved source"
    Public Const TB_SOURCE_NONAPPROVED As String = "Non-approved source"
    Public Const TB_SOURCE_OTHER As String = "Other"

    'Pressure Testing Types
    Public Const PRESSURE_TEST_PREDICTED As String = "Design stage - predicted"
    Public Const PRESSURE_TEST_COMPLETED As String = "Pressure test completed"
    Public Const PRESSURE_TEST_ASSUMED As String = "Design stage - assumed"
    Public Const PRESSURE_TEST_AVERAGE As String = "Design stage - average"
    Public Const PRESSURE_TEST_SMALL As String = "Small development"
    Public Const PRESSURE_TEST_NONE As String = "Not pressure tested"

    'VENTILATION constants
    Public Const VENTILATION_SOURCE_LIST As String = "SAP 2009 Table 4g"
    ''' <summary>
    ''' This value matches HWONLYBOILER_SOURCE_DATABASE ("Product Database"), so the two can only be
    ''' told apart by which field holds them.
    ''' </summary>
    Public Const VENTILATION_SOURCE_DATABASE As String = "Product Database"
    Public Const VENTILATION_SOURCE_MANUFACTURER As String = "Data Sheet"

    ' MGCC constants
    Public Const ControlTypeBoiler = 1
    Public Const ControlTypeHeatPump = 2
    Public Const ControlTypeCommunity = 3
    Public Const ControlTypeElectricStorage = 4
    Public Const ControlTypeWarmAir = 5
    Public Const ControlTypeRoomHeater = 6
    Public Const ControlTypeOther = 7

    'LINE CONTROL CHARACTERS
    Public Const CharControl As String = "$"
    Public Const CharComment As String = "#"

    'LINE TYPES
    Public Const LineRevisionInformation As String = "001"
    Public Const LineEOF As String = "999"
    ''' <summary>
    ''' There are two end-of-table markers, and a line that matches either one ends a table; the
    ''' comment on LineEOTalt ties the second to the manufacturer tables.
    ''' </summary>
    Public Const LineEOT As String = "end of Table"
    Public Const LineEOTalt As String = "end Table"     'alternative EOT flag for Manufacturer tables

    'FORMAT TYPES
    Public Const TypeIndicativeCosts As String = "181"
    Public Const TypePostcodes As String = "171"
    Public Const TypeFuelPrices As String = "191"
    Public Const TypeManufacturer1 As String = "102"            'Boiler mandatory format
    Public Const TypeGasOilBoiler As String = "104"
    Public Const TypeGasOilBoilerI As String = "105"
    Public Const TypeSolidFuelBoiler As String = "121"
    Public Const TypeSolidFuelBoilerI As String = "122"
    Public Const TypeCookerBoiler As String = "131"
    Public Const TypeCogen As String = "142"
    Public Const TypeCogenI As String = "143"
    Public Const TypeManufacturer2 As String = "301"            'Window mandatory format
    Public Const TypeFGHRS As String = "312"
    Public Const TypeFGHRSI As String = "313"
    Public Const TypeMVC As String = "321"
    Public Const TypeMVD As String = "322"
    Public Const TypeMVF As String = "329"
    Public Const TypeWWHRS As String = "351"
    Public Const TypeWWHRSI As String = "352"
    Public Const TypeHeatPump As String = "361"
    Public Const TypeHeatPumpI As String = "362"

    'LINE LAYOUT FORMATS
    Public Const FormatIndicativeCosts As String = "282"
    Public Const FormatPostcodes As String = "271"
    Public Const FormatFuelPrices As String = "292"
    Public Const FormatManufacturer1 As String = "207"
    Public Const FormatGasOilBoiler As String = "208"
    Public Const FormatGasOilBoilerI As String = "209"
    Public Const FormatSolidFuelBoiler As String = "223"
    Public Const FormatSolidFuelBoilerI As String = "224"
    Public Const FormatCookerBoiler As String = "232"
    Public Const FormatCogen As String = "242"
    Public Const FormatCogenI As String = "243"
    Public Const FormatManufacturer2 As String = "207"          'window format
    Public Const FormatFGHRS As String = "412"
    Public Const FormatFGHRSI As String = "413"
    ''' <summary>
    ''' FormatMVC "425" is higher than FormatMVD "424" even though TypeMVC "321" is lower than
    ''' TypeMVD "322", so the order of one set cannot be taken from the other.
    ''' </summary>
    Public Const FormatMVC As String = "425"
    Public Const FormatMVD As String = "424"
    Public Const FormatMVF As String = "430"
    Public Const FormatWWHRS As String = "451"
    Public Const FormatWWHRSI As String = "452"
    Public Const FormatHeatPump As String = "462"
    Public Const FormatHeatPumpI As String = "463"

    Public Const LIFESPAN_VERSION As String = "Lifespan RdSAP 2009 (v9.91)"
    Public Const SAP_VERSION As String = "RdSAP 2009 (Worksheet 9.91)"

    ''' <summary>
    ''' The three system labels tell a new dwelling at design stage, a new dwelling as built, and an
    ''' existing dwelling apart.
    ''' </summary>
    Public Const SAP_SYSTEM_NEW_DESIGNED As String = "New Dwelling - As Designed"
    Public Const SAP_SYSTEM_NEW_BUILT As String = "New Dwelling - As Built"
    Public Const SAP_SYSTEM_EXISTING As String = "Existing Dwelling"

    ' Values
    Public Const MINIMUM_SAP = 1
    Public Const MAXIMUM_FLOOR_AREA As Double = 450
    ''' <summary>
    ''' For each element the TARGET value is no higher than the MAXIMUM: walls go from 0.7 to 0.3,
    ''' roofs from 0.35 to 0.2, windows from 3.3 to 2.0, and party walls stay at 0.2 for both.
    ''' </summary>
    Public Const MAXIMUM_WALL_UVALUE As Double = 0.7
    Public Const MAXIMUM_CURTAIN_WALL_UVALUE As Double = 3.3
    Public Const MAXIMUM_PARTY_WALL_UVALUE As Double = 0.2
    Public Const MAXIMUM_FLOOR_UVALUE As Double = 0.7
    Public Const MAXIMUM_ROOF_UVALUE As Double = 0.35
    Public Const MAXIMUM_WINDOW_UVALUE As Double = 3.3
    Public Const TARGET_WALL_UVALUE As Double = 0.3
    Public Const TARGET_CURTAIN_WALL_UVALUE As Double = 2.0
    Public Const TARGET_PARTY_WALL_UVALUE As Double = 0.2
    Public Const TARGET_FLOOR_UVALUE As Double = 0.25
    Public Const TARGET_ROOF_UVALUE As Double = 0.2
    Public Const TARGET_WINDOW_UVALUE As Double = 2.0
    ''' <summary>
    ''' REFERENCE values are a separate set and do not sit between target and maximum in every case:
    ''' the wall reference 0.35 lies between 0.3 and 0.7, but the roof reference 0.16 is below the
    ''' roof target 0.2.
    ''' </summary>
    Public Const REFERENCE_WALL_UVALUE As Double = 0.35
    Public Const REFERENCE_ROOF_UVALUE As Double = 0.16
    Public Const REFERENCE_FLOOR_UVALUE As Double = 0.25
    Public Const REFERENCE_WINDOW_UVALUE As Double = 2.0
    Public Const REFERENCE_WINDOW_GVALUE As Double = 0.72
    Public Const REFERENCE_WINDOW_FF As Double = 0.7
    ''' <summary>
    ''' Boiler efficiencies in this file are whole numbers on the scale of 78 or 90, never fractions
    ''' such as 0.78, so any value compared with them has to use the same scale.
    ''' </summary>
    Public Const REFERENCE_BOILER_EFFICIENCY As Double = 78
    Public Const TARGET_PRESSURE_TEST_LEAKAGE_RATE As Double = 10.0
    Public Const REFERENCE_ORIENTATION_CODE As Long = 8
    Public Const REFERENCE_WINDOW_CODE As Long = 89

    'Targets for boilers when upgrading to a gas condensing
    'Gas range cooker boilers
    Public Const TARGET_BOILER_EFFICIENCY_GAS_RANGE_COOKER As Double = 75
    'Gas condensing boilers
    Public Const TARGET_BOILER_EFFICIENCY_GAS_CONDENSING_2005 As Double = 90
    ''' <summary>
    ''' The 2005 and 2009 figures differ by two points in every pair (90 against 88), so using the
    ''' wrong member of a pair moves the target by 2.
    ''' </summary>
    Public Const TARGET_BOILER_EFFICIENCY_GAS_CONDENSING_2009 As Double = 88
    'Gas regular boilers
    Public Const TARGET_BOILER_EFFICIENCY_GAS_REGULAR_2005 As Double = 90
    Public Const TARGET_BOILER_EFFICIENCY_GAS_REGULAR_2009 As Double = 88
    'Gas room heater boilers
    Public Const TARGET_BOILER_EFFICIENCY_GAS_ROOM_HEATER As Double = 58

    'Targets for boilers when upgrading to an oil condensing
    'Oil range cooker boilers
    Public Const TARGET_BOILER_EFFICIENCY_OIL_RANGE_COOKER As Double = 80
    'Oil regular boilers
    Public Const TARGET_BOILER_EFFICIENCY_OIL_REGULAR_2005 As Double = 90
    ''' <summary>
    ''' The oil regular boilers follow the same 90/88 split between 2005 and 2009 as the gas regular
    ''' and condensing boilers.
    ''' </summary>
    Public Const TARGET_BOILER_EFFICIENCY_OIL_REGULAR_2009 As Double = 88
    'Oil combi boilers
    Public Const TARGET_BOILER_EFFICIENCY_OIL_COMBI As Double = 86
    'Oil room heater boilers
    Public Const TARGET_BOILER_EFFICIENCY_OIL_ROOM_HEATER As Double = 60

    'Targets for warm air system when upgrading a boiler
    'Gas warm air
    Public Const TARGET_BOILER_EFFICIENCY_GAS_WARM_AIR As Double = 76
    'Other
    Public Const TARGET_BOILER_EFFICIENCY_OTHER As Double = 0

    ' Colors
    Public Const SAP_COLOR_BAD As Long = &HFF
    ''' <summary>
    ''' Colours are held as Long values; 32768 is the same number as &amp;H8000.
    ''' </summary>
    Public Const SAP_COLOR_GOOD As Long = 32768
    Public Const SAP_COLOR_NORMAL As Long = &HFF0000

    ' enumerations
    Public Const SAP_NEW As Integer = 1
    Public Const SAP_EDIT As Integer = 2
    Public Const SAP_VIEW As Integer = 3
    Public Const SAP_PROPERTYDETAILS_NEW As Integer = 4
    Public Const SAP_PROPERTYDETAILS_EDIT As Integer = 5
    Public Const SAP_PROPERTYDETAILS_VIEW As Integer = 6
    Public Const SAP_IMPROVEMENTS As Integer = 1
    Public Const SAP_PROPERTYDETAILS_IMPROVEMENTS As Integer = 2
    Public Const SAP_REPORTS As Integer = 1
    Public Const SAP_PROPERTYDETAILS_REPORTS As Integer = 2

    ''' <summary>
    ''' These two numbers size aImprovements. VB array bounds are inclusive upper bounds, so the
    ''' array holds 22 rows (0 to 21) by 9 columns (0 to 8).
    ''' </summary>
    Public Const SAP_NO_OF_IMPROVEMENT_ROWS As Integer = 21
    Public Const SAP_NO_OF_IMPROVEMENT_COLUMNS As Integer = 8
    Public Const SAP_DOORAREA As Double = 1.75 ' All doors are assumed to have one glazed panel

    ''' <summary>
    ''' CALCULATE_ACH and CALCULATE_TMP share the text "Known Value", so a stored value does not
    ''' show which of the two settings it came from.
    ''' </summary>
    Public Const SELECT_ACH = "SAP 2009 Table P1"
    Public Const CALCULATE_ACH = "Known Value"
    Public Const SAP_TMP = "SAP Calculated Value"
    Public Const CALCULATE_TMP = "Known Value"
    Public Const SELECT_k = "User Calculated Value"

    ''' <summary>
    ''' Floor heights are bounded from 1.8 to 5.0; neither constant has an As clause.
    ''' </summary>
    Public Const SAP_MINIMUM_FLOOR_HEIGHT = 1.8
    Public Const SAP_MAXIMUM_FLOOR_HEIGHT = 5.0
    Public Const dblUValueSolidWoodenDoor As Double = 3.0 ' RdSAP 09 Table S8

    ' Date constants (as strings)
    Public Const lsYearEW = "2002"
    Public Const lsYearScotland = "2003"
    Public Const lsYearNI = "2006"

    ' Date Constant (as ints)
    Public Const intMonthsInYear = 12         ' Jan to Dec
    ''' <summary>
    ''' The three summer months are June, July and August, months 6 to 8 (intMonthJun to
    ''' intMonthAug).
    ''' </summary>
    Public Const intMonthsInSummer = 3        ' Jun to Aug

    ' Days in each month
    Public Const intDaysInYear = 365
    ''' <summary>
    ''' There is no February constant; the eleven months given add up to 337 days, which leaves 28
    ''' of intDaysInYear's 365 for February.
    ''' </summary>
    Public Const intDaysInJan = 31       ' Jan
    Public Const intDaysInMar = 31       ' Mar
    Public Const intDaysInApr = 30       ' Apr
    Public Const intDaysInMay = 31       ' May
    Public Const intDaysInJun = 30       ' Jun
    Public Const intDaysInJul = 31       ' Jul
    Public Const intDaysInAug = 31       ' Aug
    Public Const intDaysInSep = 30       ' Sep
    Public Const intDaysInOct = 31       ' Oct
    Public Const intDaysInNov = 30       ' Nov
    Public Const intDaysInDec = 31       ' Dec


    ' Latitude

    ' Our months are: 1 = Jan, 2 = Feb, etc
    Public Const intMonthJan = 1
    Public Const intMonthFeb = 2
    Public Const intMonthMar = 3
    Public Const intMonthApr = 4
    Public Const intMonthMay = 5
    Public Const intMonthJun = 6
    Public Const intMonthJul = 7
    Public Const intMonthAug = 8
    Public Const intMonthSep = 9
    Public Const intMonthOct = 10
    Public Const intMonthNov = 11
    Public Const intMonthDec = 12

    ' FIXED constants

    ' Conversions
    Public Const dblEnergyCostDeflator = 0.47

    ' Improvement recommendations
    Public Const s_NC = "Not Considered"
    Public Const s_NA = "Not Applicable"
    Public Const s_EU = "Existing Unknown"
    Public Const s_AI = "Already Installed"
    Public Const s_EAI = "Equivalent Already Installed"
    Public Const s_Err = "Error"
    Public Const s_R = "Recommended"
    Public Const s_Alt = "Alternative"
    Public Const s_S = "Superseded"
    Public Const s_SITS = "SAP Improvement Too Small"
    Public Const s_CSTS = "Cost Saving Too Small"
    Public Const s_RC = "Recommendation Cancelled"

    ' Variables used to store the thermal properties of walls/roofs/etc
    Private WallMaterial As WallMaterialRecord
    Private RoofMaterial As RoofMaterialRecord

    'private variables
    Private strTableNameFuelPrices As String
    Private strFieldNameUnitPrice As String
    Private strFieldNameAdditionalPrice As String
    Private strFieldNameCO2Emissions As String
    ''' <summary>
    ''' This property reads and writes fUseLatestFuelPrices with no checks, so it is False until
    ''' something sets it.
    ''' </summary>
    Public Property UseLatestFuelPrices() As Boolean
        Get
            Return fUseLatestFuelPrices
        End Get
        Set(ByVal value As Boolean)
            fUseLatestFuelPrices = value
        End Set
    End Property
    ''' <summary>
    ''' A plain wrapper over strImprovementMeasureRDSAP, which is Nothing until it is set.
    ''' </summary>
    Public Property ImprovementMeasureRDSAP() As String
        Get
            Return strImprovementMeasureRDSAP
        End Get
        Set(ByVal value As String)
            strImprovementMeasureRDSAP = value
        End Set
    End Property
    ''' <summary>
    ''' A plain wrapper over fFirstImprovementsCalculationRDSAP, which starts as False.
    ''' </summary>
    Public Property FirstImprovementsCalculationRDSAP() As Boolean
        Get
            Return fFirstImprovementsCalculationRDSAP
        End Get
        Set(ByVal value As Boolean)
            fFirstImprovementsCalculationRDSAP = value
        End Set
    End Property

    ' Error message support
    Private strErrorMessage As String = Nothing
    Private strErrorPageName As String = Nothing
    Private strErrorFieldName As String = Nothing
    Private strErrorValue As String = Nothing
    Private lngErrorPageIndex As Long = 0
    ''' <summary>
    ''' fOkToContinue is False until it is assigned.
    ''' </summary>
    Private fOkToContinue As Boolean

    Public Property ErrorMessage() As String
        Get
            Return strErrorMessage
        End Get
        Set(ByVal value As String)
            strErrorMessage = value
        End Set
    End Property
    Public Property ErrorPageName() As String
        Get
            Return strErrorPageName
        End Get
        Set(ByVal value As String)
            strErrorPageName = value
        End Set
    End Property
    Public Property ErrorFieldName() As String
        Get
            Return strErrorFieldName
        End Get
        Set(ByVal value As String)
            strErrorFieldName = value
        End Set
    End Property
    Public Property ErrorValue() As String
        Get
            Return strErrorValue
        End Get
        Set(ByVal value As String)
            strErrorValue = value
        End Set
    End Property
    Public Property ErrorPageIndex() As Long
        Get
            Return lngErrorPageIndex
        End Get
        Set(ByVal value As Long)
            lngErrorPageIndex = value
        End Set
    End Property

    'Function to update product table from Microsoft NET version (as opposed to VB6 version UpdateProductTables)
    Public Function UpdateProductTables() As Boolean
        Dim xstrPCDFDatFilePath As String
        Dim xstrAutoDownloadPCDFDatFilePath As String
        Dim xstrSedbukURL As String

        ' xObjectEnd stays Nothing and is passed to DateToString, so the archive file name depends
        ' on how that helper formats Nothing.
        Dim xObjectEnd As Object = Nothing
        ' The download address is fixed in code and is only used when the local file is not
        ' chosen.
        xstrSedbukURL = "http://www.sedbuk.com/data1/pcdf2009.dat"

        logger.Info("Started logging")

        ' Download most recent product table
        xstrAutoDownloadPCDFDatFilePath = GetApplicationPath() & "auto_pcdf2009.dat"
        xstrPCDFDatFilePath = GetApplicationPath() & "pcdf2009.dat"
        logger.Info("Boiler .dat file found at location " & xstrPCDFDatFilePath)

        ' AndAlso means the Yes/No prompt only appears when the auto-downloaded file exists;
        ' answering No, or having no such file, leads to a fresh download.
        Dim xblnUseLocalFile As Boolean = File.Exists(xstrAutoDownloadPCDFDatFilePath) AndAlso MsgBox("A product database file was found locally, do you wish to use this instead of downloading the most recent version?" & System.Environment.NewLine & System.Environment.NewLine & "Select No to re-download the file, Yes to use the local file.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes
        If xblnUseLocalFile Then
            logger.Info("Boiler .dat file found at location " & xstrAutoDownloadPCDFDatFilePath)
            logger.Info("Local Boiler .dat file is being used.")
            ' Choosing the local file counts as a successful first step without any download.
            UpdateProductTables = True

            ' The working path is switched so the check, import and archive steps below all act on
            ' the local file instead of pcdf2009.dat.
            xstrPCDFDatFilePath = xstrAutoDownloadPCDFDatFilePath
        Else
            ' The download target is pcdf2009.dat, and DownloadTextFile's Boolean becomes the
            ' success flag for the rest of the chain.
            UpdateProductTables = DownloadTextFile(xstrSedbukURL, xstrPCDFDatFilePath)
        End If


        ' Check file
        If UpdateProductTables Then UpdateProductTables = CheckInternetProductTableFormat(xstrPCDFDatFilePath)

        ' Import file

        If UpdateProductTables Then UpdateProductTables = ImportProductTables(xstrPCDFDatFilePath)

        ' Archive file
        If UpdateProductTables Then

            Dim xstrProductTableFilePath As String
            ' The archive name is "sedbuk-" plus the DateToString result plus ".txt", in the
            ' application folder.
            xstrProductTableFilePath = GetApplicationPath() & "sedbuk-" & DateToString(xObjectEnd) & ".txt"

            ' An older archive with the same name is deleted first, so the rename below does not
            ' run into an existing file.
            If IsFile(xstrProductTableFilePath) Then DeleteFile(xstrProductTableFilePath)
            RenameFile(xstrPCDFDatFilePath, xstrProductTableFilePath)

            ' The success message goes both to the log and to the user.
            logger.Info("The Product Characteristics Data File has been Imported.")
            InfoMessage("The Product Characteristics Data File has been Imported.")
        End If

        ' Any failing step ends up here, and the message does not say which step failed.
        If Not UpdateProductTables Then
            logger.Info("Could not import the Product Characteristics Data File.")
            InfoMessage("Could not import the Product Characteristics Data File.")
        End If

        ' The function name was used as the running result, so this returns the final state of the
        ' chain.
        Return UpdateProductTables


    End Function

    ''' <summary>
    ''' This returns Nothing when sqlFindField finds nothing, and otherwise the NullToZLS of the
    ''' value, so a caller may get either Nothing or the converted value.
    ''' </summary>
    Public Function GetCurrentProductDatabaseVersion() As String
        Dim v_Version As Object
        GetCurrentProductDatabaseVersion = Nothing
        v_Version = Nothing
        If sqlFindField("Product_DatabaseVersion", "ProductDatabaseVersion", v_Version, Nothing, Nothing) Then GetCurrentProductDatabaseVersion = NullToZLS(v_Version, Nothing)
    End Function

    ''' <summary>
    ''' If sqlFindField returns False, the return value is never assigned and the Object result is
    ''' Nothing.
    ''' </summary>
    Public Function GetCurrentProductDatabaseDate() As Object
        Dim vDate As Object = Nothing
        If sqlFindField("Product_DatabaseVersion", "ProductDatabaseDate", vDate, Nothing, Nothing) Then GetCurrentProductDatabaseDate = vDate
    End Function

    ''' <summary>
    ''' Same pattern as GetCurrentProductDatabaseVersion, but for the ED_DatabaseVersion table.
    ''' </summary>
    Public Function GetCurrentEDVersion() As String
        Dim v_Version As Object
        GetCurrentEDVersion = Nothing
        v_Version = Nothing
        If sqlFindField("ED_DatabaseVersion", "EDVersion", v_Version, Nothing, Nothing) Then GetCurrentEDVersion = NullToZLS(v_Version, Nothing)
    End Function

    ''' <summary>
    ''' Same as GetCurrentProductDatabaseDate, reading EDDate; it is Nothing when the field is not
    ''' found.
    ''' </summary>
    Public Function GetCurrentEDDate() As Object
        Dim vDate As Object = Nothing
        If sqlFindField("ED_DatabaseVersion", "EDDate", vDate, Nothing, Nothing) Then GetCurrentEDDate = vDate
    End Function

    ''' <summary>
    ''' Each Set method writes to the same table and column that its Get counterpart reads; text
    ''' values go through sqlText and dates through sqlTime before they are put into the update.
    ''' </summary>
    Public Sub SetCurrentEDVersion(ByVal strVersion As String)
        sqlUpdate("ED_DatabaseVersion", "EDVersion = " & sqlText(strVersion), Nothing, Nothing)
    End Sub

    Public Sub SetCurrentEDDate(ByVal objDate As Object)
        sqlUpdate("ED_DatabaseVersion", "EDDate = " & sqlTime(objDate), Nothing, Nothing)
    End Sub

    Public Sub SetCurrentProductDatabaseVersion(ByVal strVersion As String)
        sqlUpdate("Product_DatabaseVersion", "ProductDatabaseVersion = " & sqlText(strVersion), Nothing, Nothing)
    End Sub

    Public Sub SetCurrentProductDatabaseDate(ByVal objDate As Object)
        sqlUpdate("Product_DatabaseVersion", "ProductDatabaseDate = " & sqlTime(objDate), Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Fixed-size grid of improvement rows and columns, sized by SAP_NO_OF_IMPROVEMENT_ROWS and
    ''' SAP_NO_OF_IMPROVEMENT_COLUMNS, with elements of type Object.
    ''' </summary>
    Private aImprovements(SAP_NO_OF_IMPROVEMENT_ROWS, SAP_NO_OF_IMPROVEMENT_COLUMNS) As Object
    Private intNoOfImprovements As Integer
    Private dblImprovementFactor As Double
    Private dblImprovementFactorDER As Double
    Private dblImprovementCost As Double
    Private dblTargetEmissionRate As Double
    Private fUseLatestFuelPrices As Boolean
    Private strImprovementMeasureRDSAP As String
    Private fFirstImprovementsCalculationRDSAP As Boolean
    ''' <summary>
    ''' The logger is Shared, so every instance of the class writes through the same one.
    ''' </summary>
    Private Shared logger As NLog.Logger = NLog.LogManager.GetCurrentClassLogger()
    ''' <summary>
    ''' fDebug starts as True, and the counter below starts at 0.
    ''' </summary>
    Private fDebug As Boolean = True
    Private intCalculationCounter As Integer = 0
    Private fWelshEPC As Boolean = False

    ' The name of the Calculation Type  (SAP, RdSAP or SpreadSheet Import)
    Public strCalculationType As String = "SAP"

    ''' <summary>
    ''' LoadStaticValues sizes and fills this structure's arrays, so code that reads the monthly
    ''' values relies on it having run first.
    ''' </summary>
    Private objMonthlyValues As SAP_MonthlyValues
    Public objSAPCounter As SAPCounter

    ''' <summary>
    ''' Loads one database row per month into objMonthlyValues. It opens one connection, runs twelve
    ''' filtered queries built by GetMonthSQL, and copies each column into index 1 to 12 of the
    ''' matching array.
    ''' </summary>
    Public Sub LoadStaticValues()
        Dim rsData As SqlClient.SqlDataReader = Nothing
        Dim iMonth As Integer
        Dim SQL As String

        ' ReDim(12) makes 13 elements (0 to 12), and because Preserve is not used it wipes earlier
        ' values, so calling the method again reloads everything from scratch.
        ReDim objMonthlyValues.NoOfDays(12)
        ReDim objMonthlyValues.HotWaterUse(12)
        ReDim objMonthlyValues.TemperatureRise(12)
        ReDim objMonthlyValues.SolarRadiation(12)
        ReDim objMonthlyValues.SolarDeclination(12)
        ReDim objMonthlyValues.WindSpeed(12)
        ReDim objMonthlyValues.ExternalTemperature(12)
        ReDim objMonthlyValues.WWHRS_G2(12)
        ReDim objMonthlyValues.Solar_H3_Horizontal(12)
        ReDim objMonthlyValues.Solar_H3_30(12)
        ReDim objMonthlyValues.Solar_H3_45(12)
        ReDim objMonthlyValues.Solar_H3_60(12)
        ReDim objMonthlyValues.Solar_H3_Vertical(12)
        ReDim objMonthlyValues.Solar_H5(12)
        ReDim objMonthlyValues.WeekEndDays(12)
        ReDim objMonthlyValues.WeekDays(12)

        ' All twelve monthly queries share this one connection, which is closed only after the
        ' loop.
        sqlOpenConnection()
        For iMonth = 1 To 12
            SQL = GetMonthSQL(iMonth)
            ' If no row is opened for a month, every array keeps its default value from the ReDim
            ' for that month, and the loop moves on without reporting it.
            If sqlOpenDR(rsData, "991 RdSAP2009-SAP_MonthlyValues", Nothing, SQL, Nothing, 0, 1) Then
                ' CInt and CDbl raise an exception on DBNull, so every one of these columns must
                ' hold a value for each month.
                objMonthlyValues.NoOfDays(iMonth) = CInt(rsData.Item("NoOfDays"))
                objMonthlyValues.HotWaterUse(iMonth) = CDbl(rsData.Item("HotWaterUse"))
                objMonthlyValues.TemperatureRise(iMonth) = CDbl(rsData.Item("TemperatureRise"))
                objMonthlyValues.SolarRadiation(iMonth) = CDbl(rsData.Item("SolarRadiation"))
                objMonthlyValues.SolarDeclination(iMonth) = CDbl(rsData.Item("SolarDeclination"))
                objMonthlyValues.WindSpeed(iMonth) = CDbl(rsData.Item("WindSpeed"))
                objMonthlyValues.ExternalTemperature(iMonth) = CDbl(rsData.Item("ExternalTemperature"))
                objMonthlyValues.WWHRS_G2(iMonth) = CDbl(rsData.Item("WWHRS_G2"))
                objMonthlyValues.Solar_H3_Horizontal(iMonth) = CDbl(rsData.Item("Solar_H3_Horizontal"))
                objMonthlyValues.Solar_H3_30(iMonth) = CDbl(rsData.Item("Solar_H3_30"))
                objMonthlyValues.Solar_H3_45(iMonth) = CDbl(rsData.Item("Solar_H3_45"))
                objMonthlyValues.Solar_H3_60(iMonth) = CDbl(rsData.Item("Solar_H3_60"))
                objMonthlyValues.Solar_H3_Vertical(iMonth) = CDbl(rsData.Item("Solar_H3_Vertical"))
                objMonthlyValues.Solar_H5(iMonth) = CDbl(rsData.Item("Solar_H5"))
                objMonthlyValues.WeekEndDays(iMonth) = CInt(rsData.Item("WeekEndDays"))
                objMonthlyValues.WeekDays(iMonth) = CInt(rsData.Item("WeekDays"))
                ' The reader is closed only inside the success branch, before the next month opens
                ' its own reader.
                sqlCloseDR(rsData)
            End If
        Next
        sqlCloseConnection()
    End Sub

End Class
