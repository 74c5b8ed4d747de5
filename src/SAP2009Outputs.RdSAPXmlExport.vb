' Turns one assessment into a region-specific XML lodgement file for an RdSAP energy performance
' certificate. SaveXMLRDSAP works in two phases. In the first, a database connection is open; the
' inputs in objData, objRdData and objCalc become numeric and text codes through table lookups and
' fixed mappings, and the connection is closed in a Finally. In the second, an XmlWriter writes
' the document. It opens with a root and namespace set chosen by region, then identification and
' configuration, the report header, and an energy assessment built from the banding, energy-use,
' improvement, recommendation, heat-demand and addenda objects. SAP-Data, insurance details and
' revision numbers follow, and the writer is closed in a Finally. Option Compare Text makes every
' = comparison of strings in this file case-insensitive.
Option Compare Text

Imports System.Xml
Imports System.Text
Imports System.IO
Imports RdSAP2009_991.RdSAP2009EPCHelper

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

#Region "Save Files"

    ''' <summary>
    ''' RD-SAP XML File
    ''' </summary>
    Public Sub SaveXMLRDSAP(ByVal strFileName As String, ByVal objProject As SAP2009Project, ByVal objData As SAP2009Data, ByVal objCalc As SAP2009XMLresults, ByVal objBanding As SAP2009EnergyBanding,
                            ByVal objEnergyUse As SAP2009EnergyUse, ByVal objIM As SAP2009Improvements, ByVal objRHI As SAP2009HeatDemand, ByVal objRdData As RdSAP2009Data, ByVal objRec As SAP2009Recommendations, ByVal objSD As SchemeDetails, ByVal objUD As UserDetails, ByVal RPDText As String, ByVal AddendaItems() As String)

        ' Currency code placed as the currency attribute on every cost element written later. Each
        ' regional branch of the root element sets it again to the same value, so it does not vary
        ' within one export.
        Dim strCurrency As String = "GBP"

        ' The report reference number is generated once, before any database work, from the
        ' project UPRN and objRdData.SurveyDate with the certificate report type. It is written
        ' later as the RRN in the report header.
        Dim rrn As String = ConstructRRN.Generate(objProject.UPRN, objRdData.SurveyDate, ConstructRRN.ReportTypes.EnergyPerformanceCertificate)

        Dim intPropertyTypeCode As Integer
        Dim intLanguageCode As Integer
        ' Region, country and related-party codes keep these defaults (0 or Nothing) when their
        ' lookup or mapping finds no match, and the defaults are what the report header then
        ' receives.
        Dim intRegionCode As Integer = 0
        Dim strCountryCode As String = Nothing
        Dim intRPDcode As Integer = 0
        ' Despite its prefix, this is an Integer array of LZC energy source codes. It grows one
        ' slot at a time in step with intNoofMeasurements, which always holds the index of the
        ' last filled slot, or -1 when the array is still empty.
        Dim astrMeasurements() As Integer = Nothing
        Dim intNoofMeasurements As Integer
        Dim IsCommunity As Boolean

        ' Heat pump source flags. They are set from either the product database heat source or the
        ' boiler option text, and become LZC codes 7, 8, 9 and 16 further down.
        Dim fGroundSourceHeating As Boolean = False
        Dim fWaterSourceHeating As Boolean = False
        Dim fAirSourceHeating As Boolean = False
        Dim fExhaustAirSourceHeating As Boolean = False

        Dim strDwelType As String = Nothing
        Dim dblArea As Double = 0
        Dim intSAPCode As Integer = 0
        Dim intBuiltFormCode As Integer = 0
        Dim intSolarOrientationCode As Integer = 0
        Dim intShadingCode As Integer = 0
        Dim intDecimals As Integer = 0
        Dim dblPressureTest As Double = 0
        Dim intMeasuredCode As Integer = 0
        Dim intMechanicalVentilationDuctingTypeCode As Integer = 0
        Dim intDuctInsulationCode As Integer = 0
        Dim intTBCode As Integer = 0

        ' Variables ending in 2 mirror their unsuffixed partners for the second main heating
        ' system. They are filled only when the main heating is individual and two heating systems
        ' are recorded; otherwise they keep these zero or Nothing defaults.
        Dim intMainGroupCode As Integer = 0
        Dim intMainGroupCode2 As Integer = 0
        Dim intEfficiencySourceCode As Integer = 0
        Dim intEfficiencySourceCode2 As Integer = 0
        Dim sBoilerCode As String = Nothing
        Dim sBoiler2Code As String = Nothing
        Dim intDefaultSedbukCode As Integer = 0
        Dim intDefaultSedbukCode2 As Integer = 0
        Dim intBoilerTypeCode As Integer = 0
        Dim intBoilerTypeCode2 As Integer = 0
        Dim fBoilerCombiPresent As Boolean = False
        Dim fBoilerCombiPresent2 As Boolean = False
        Dim intCombiKeepHotFacilityCode As Integer = 0
        Dim intCombiKeepHotFacilityCode2 As Integer = 0
        Dim strBurnerLevel As String
        Dim intBurnerCodeCode As Integer = 0
        Dim intBurnerCodeCode2 As Integer = 0
        Dim intEmitterCode As Integer = 0
        Dim intEmitter2Code As Integer = 0
        Dim intUnderfloorCode As Integer = 0
        Dim intUnderfloorCode2 As Integer = 0
        Dim strFlueType As String = Nothing
        Dim intBoilerFlueCode As Integer = 0
        Dim intBoilerFlueCode2 As Integer = 0

        Dim fPumpHeatedSpace As Boolean = False
        Dim fPumpHeatedSpace2 As Boolean = False
        Dim fOilPumpHeatedSpace As Boolean = False
        Dim fOilPumpHeatedSpace2 As Boolean = False
        Dim fDelayedStart As Boolean = False
        Dim fDelayedStart2 As Boolean = False
        Dim intCompensatorCode As Integer = 0
        Dim intCompensator2Code As Integer = 0
        Dim intNumberOfSystemsCode As Integer = 0
        Dim intSecondaryHeatingCode As Integer = 0
        Dim intGasFireTypeCode As Integer = 0
        Dim intSecondaryHeatingFuelCode As Integer = 0
        Dim strSecondaryFlueType As String = Nothing
        Dim intSecondaryFlueCode As Integer = 0
        Dim strSecondaryFuel As String = Nothing

        Dim intWaterHeatingFuelCode As Integer = 0
        Dim fCylinderPresent As Boolean = False
        Dim intThermalStoreTypeCode As Integer = 0
        Dim intImmersionTypeCode As Integer = 0
        Dim dblHotWaterVolume As Double = 0
        Dim intHWStorageLossSourceCode As Integer = 0
        Dim intHWInsulationCode As Integer = 0
        Dim dblHWInsulationThickness As Double = 0
        Dim strHWVessel As String = Nothing

        Dim intCollectorTypeCode As Integer = 0
        Dim intCollectorDataSourceCode As Integer = 0
        Dim strCollectorOrientation As String = Nothing
        Dim intCollectorAngleCode As Integer = 0
        Dim intCollectorShadingCode As Integer = 0
        Dim fSolarPumpMains As Boolean = False
        Dim fSolarCombinedCylinder As Boolean = False

        ' The community and DHW-only cylinder flags start True and are overwritten only when the
        ' main heating is community or the hot water is community hot-water only. With neither
        ' case, both stay True.
        Dim intCommunityHeatingCode As Integer = 0
        Dim intMainsDistributionCode As Integer = 0
        Dim fCommunityHeatingCylinder As Boolean = True
        Dim fCommunityChargingLinked As Boolean = False
        Dim intCommunityWaterHeatingCode As Integer = 0
        Dim intDHWMainsDistributionCode As Integer = 0
        Dim fDHWOnlyCylinder As Boolean = True
        Dim fDHWChargingLinked As Boolean = False

        Dim intCoolingDataSourceCode As Integer = 0
        Dim intCoolingSystemTypeCode As Integer = 0
        Dim strCoolingClass As String = Nothing
        Dim intCoolingControlCode As Integer = 0

        Dim strPVOrientation As String = Nothing
        Dim strPVOrientation2 As String = Nothing
        Dim strPVOrientation3 As String = Nothing
        Dim intPVAngleCode As Integer = 0
        Dim intPVAngleCode2 As Integer = 0
        Dim intPVAngleCode3 As Integer = 0
        Dim intPVShadingCode As Integer = 0
        Dim intPVShadingCode2 As Integer = 0
        Dim intPVShadingCode3 As Integer = 0
        Dim intTerrainTypeCode As Integer = 0
        Dim intTariffCode As Integer = 0
        Dim intFGHRSPVOrientationCode1 As Integer = 0
        Dim intFGHRSPVShadingCode1 As Integer = 0
        Dim intFGHRSPVAngleCode1 As Integer = 0
        Dim dblCO2PerFA As Double

        Dim intRecommendationCounter As Integer = 1

        ' Per-system characteristic flags start at the values assumed when no heating row is
        ' found. The main heating details block near the end of the mapping region overwrites them
        ' from the product or heating-system tables.
        Dim fHETAS As Boolean = False
        Dim fHETAS2 As Boolean = False
        Dim fEmitter As Boolean = True
        Dim fEmitter2 As Boolean = True
        Dim fCondensing2 As Boolean = False
        Dim fCondensing As Boolean = False
        Dim fBoilerGroup As Boolean = False
        Dim fBoilerGroup2 As Boolean = False
        Dim fFlue As Boolean = True
        Dim fFlue2 As Boolean = True
        Dim fFanAssisted As Boolean = True
        Dim fFanAssisted2 As Boolean = True
        Dim fDelayedStartAvailable As Boolean = True
        Dim fDelayedStartAvailable2 As Boolean = True
        Dim fGasOilBoiler As Boolean = True
        Dim fGasOilBoiler2 As Boolean = True
        Dim fElectricBoiler As Boolean = False
        Dim fElectricBoiler2 As Boolean = False

        ' The settings are filled in after the database phase and must be complete before
        ' XmlWriter.Create, because the writer takes its encoding, declaration and indent
        ' behaviour from them at creation.
        Dim objXmlWriterSettings As New XmlWriterSettings
        Dim objXmlWriter As XmlWriter

        ' Set while the wall summaries are written whenever a wall description contains System
        ' Build. It is read afterwards by ShowWallAddenda and WriteWallAddenda to decide on the
        ' wall addendum.
        Dim fHasSystemBuild As Boolean = False

#Region "Open XML File"

        ' The target file is removed first, so a failure in the database phase leaves no earlier
        ' export under this name.
        DeleteFile(strFileName)

        ' The timestamp is captured once at the start, so the TransactionDetails timestamp
        ' reflects when the export began rather than when that element is written.
        Dim FormattedDate As String = FormatCurrentTimeXML()

        Dim CurrentProductVersion As String = Nothing
        Dim CurrentED_Version As String = Nothing
        ' This connection serves every sqlFindField, sqlOpenDR and sqlHasRecords call in the
        ' mapping region. The matching Finally closes it before any XML is written, so a lookup
        ' added in the writing phase would run without this connection.
        sqlOpenConnection()
        Try

        ' Both revision numbers are read while the connection is open. They are written much later
        ' as BEDF-Revision-Number and ExternalDefinitions-Revision-Number.
        CurrentProductVersion = GetCurrentProductDatabaseVersion()
        CurrentED_Version = GetCurrentEDVersion()

#End Region

#Region "Map Main Variables to XML Variables"

        ' The Welsh flag on objRdData selects language code 2; every other certificate is written
        ' with code 1.
        If objRdData.WelshEPC Then
            intLanguageCode = 2
        Else
            intLanguageCode = 1
        End If

        ' This Select Case has no Case Else, so a DwellingType1 outside these four leaves
        ' intPropertyTypeCode at its Integer default of 0, the same value as House. The code is
        ' written twice, in the report header and in SAP-Property-Details.
        Select Case objRdData.DwellingType1
            Case "House"
                intPropertyTypeCode = 0
            Case "Bungalow"
                intPropertyTypeCode = 1
            Case "Flat"
                intPropertyTypeCode = 2
            Case "Maisonette"
                intPropertyTypeCode = 3
        End Select

        ' strTableName, strFieldName, strCriteria and objResult are declared outside this method
        ' and are overwritten by each lookup in turn, so every lookup sets all three inputs before
        ' calling sqlFindField. Text values pass through sqlText before being joined into the
        ' criteria.
        strTableName = "991 RdSAP2009-SAP_MET"
        strFieldName = "RdRegionCode"
        strCriteria = "Region = " & sqlText(objData.ITRegion)

        ' sqlFindField returns False when no row matches, which leaves intRegionCode at 0. On a
        ' match, the found value arrives in objResult and is converted with NullToInt.
        If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
            intRegionCode = NullToInt(objResult, 0)
        End If

        ' Only these three region names produce a country code; any other region text leaves
        ' strCountryCode as Nothing for the Country-Code element.
        If objRdData.Region = "England and Wales" Then
            strCountryCode = "EAW"
        ElseIf objRdData.Region = "Scotland" Then
            strCountryCode = "SCT"
        ElseIf objRdData.Region = "Northern Ireland" Then
            strCountryCode = "NIR"
        End If

        ' The related party disclosure is matched by its English text, so the stored RPD wording
        ' must equal the table text, apart from letter case, for a code other than 0.
        strTableName = "991 RdSAP2009-ED_RPD"
        strFieldName = "Code"
        strCriteria = "EnglishText = " & sqlText(objData.RPD)

        If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
            intRPDcode = NullToInt(objResult, 0)
        End If

        ' Insert Measurements
        intNoofMeasurements = -1

        ' Each test below appends one code, so LZC-Energy-Source elements appear in the order of
        ' these tests, not in numeric order. Example: individual heating burning wood plus solar
        ' water heating gives the array {1, 10} with intNoofMeasurements = 1.
        If IsMH_Individual(objData.PrimaryHeatingType) Then
            If IsMH_Fuel_Bio(objData.PrimaryHeatingFuel) Or IsMH_Fuel_Bio(objData.PrimaryHeatingFuel2) Or IsMH_Fuel_Wood(objData.PrimaryHeatingFuel) Or IsMH_Fuel_Wood(objData.PrimaryHeatingFuel2) Then
                intNoofMeasurements = intNoofMeasurements + 1
                ReDim Preserve astrMeasurements(intNoofMeasurements)
                astrMeasurements(intNoofMeasurements) = 1
            End If
        End If

        ' For community heating, IsCommunity stays True only when the first fuel is bio and every
        ' later source that is not None also burns bio fuel. The ElseIf chain stops at the first
        ' source that breaks this.
        If IsMH_Community(objData.PrimaryHeatingType) Then
            IsCommunity = True

            If Not IsMH_Fuel_Bio(objData.CommunityHeatingFuel1) Then
                IsCommunity = False
            ElseIf objData.CommunityHeatingSource2 <> "None" And Not IsMH_Fuel_Bio(objData.CommunityHeatingFuel2) Then
                IsCommunity = False
            ElseIf objData.CommunityHeatingSource3 <> "None" And Not IsMH_Fuel_Bio(objData.CommunityHeatingFuel3) Then
                IsCommunity = False
            ElseIf objData.CommunityHeatingSource4 <> "None" And Not IsMH_Fuel_Bio(objData.CommunityHeatingFuel4) Then
                IsCommunity = False
            ElseIf objData.CommunityHeatingSource5 <> "None" And Not IsMH_Fuel_Bio(objData.CommunityHeatingFuel5) Then
                IsCommunity = False
            End If

            ' Code 2 marks an all-bio community scheme.
            If IsCommunity Then
                intNoofMeasurements = intNoofMeasurements + 1
                ReDim Preserve astrMeasurements(intNoofMeasurements)
                astrMeasurements(intNoofMeasurements) = 2
            End If

            ' Code 3 is added when any of the five community fuels is bio, so a scheme whose fuels
            ' are all bio gets both code 2 and code 3.
            If IsMH_Fuel_Bio(objData.CommunityHeatingFuel1) Or IsMH_Fuel_Bio(objData.CommunityHeatingFuel2) Or
                IsMH_Fuel_Bio(objData.CommunityHeatingFuel3) Or
                IsMH_Fuel_Bio(objData.CommunityHeatingFuel4) Or
                IsMH_Fuel_Bio(objData.CommunityHeatingFuel5) Then
                intNoofMeasurements = intNoofMeasurements + 1
                ReDim Preserve astrMeasurements(intNoofMeasurements)
                astrMeasurements(intNoofMeasurements) = 3
            End If

        End If

        ' VB evaluates And before Or, so this reads as (bio secondary fuel other than bioethanol)
        ' Or wood secondary. A wood secondary heater therefore always adds code 4.
        If IsMH_Fuel_Bio(objData.SecondaryHeatingType) And Not objData.SecondaryHeatingType = "Bioethanol from any biomass source" Or IsMH_Fuel_Wood(objData.SecondaryHeatingType) Then
            intNoofMeasurements = intNoofMeasurements + 1
            ReDim Preserve astrMeasurements(intNoofMeasurements)
            astrMeasurements(intNoofMeasurements) = 4
        End If

        ' geothermal can be community heating or dhw only
        If (objData.CommunityHeatingSource1 = HeatSource_Geothermal Or
            objData.CommunityHeatingSource2 = HeatSource_Geothermal Or
            objData.CommunityHeatingSource3 = HeatSource_Geothermal Or
            objData.CommunityHeatingSource4 = HeatSource_Geothermal Or
            objData.CommunityHeatingSource5 = HeatSource_Geothermal Or
            objData.DHWonlySource = HeatSource_Geothermal Or
            objData.DHWonlySource2 = HeatSource_Geothermal) Then
            intNoofMeasurements = intNoofMeasurements + 1
            ReDim Preserve astrMeasurements(intNoofMeasurements)
            astrMeasurements(intNoofMeasurements) = 5
        End If

        ' CHP is counted only as the first community heat source or the first DHW-only source;
        ' later community sources are not checked here, unlike geothermal above.
        If (objData.CommunityHeatingSource1 = HeatSource_CHP Or objData.DHWonlySource = HeatSource_CHP) Then
            intNoofMeasurements = intNoofMeasurements + 1
            ReDim Preserve astrMeasurements(intNoofMeasurements)
            astrMeasurements(intNoofMeasurements) = 6
        End If

        ' With the heat pump product database, the source type comes from objCalc._strHeatSource,
        ' and exhaust air MEV is recognised only on this path. Non-database selections infer the
        ' source from the BoilerOptions text. Other database selections leave all four flags
        ' False.
        If objData.BoilerSelect = BOILER_SOURCE_DATABASE_HEAT_PUMP Then

            If objCalc._strHeatSource = "Ground" Then
                fGroundSourceHeating = True
            ElseIf objCalc._strHeatSource = "Water" Then
                fWaterSourceHeating = True
            ElseIf objCalc._strHeatSource = "Air" Then
                fAirSourceHeating = True
            ElseIf objCalc._strHeatSource = "Exhaust air MEV" Then
                fExhaustAirSourceHeating = True
            End If

        ElseIf Not IsBoilerEfficiencySourceDatabase(objData.BoilerSelect) Then
            ' Ground-source heat pump options match by Contains, while the water and air options
            ' need an exact, case-insensitive match of the whole BoilerOptions text.
            If objData.BoilerOptions = "Gas fired, ground source" Or Contains(objData.BoilerOptions, "Ground-to-water heat pump") Or Contains(objData.BoilerOptions, "Ground-to-air heat pump") Then
                fGroundSourceHeating = True
            ElseIf objData.BoilerOptions = "Gas fired, water source" Or objData.BoilerOptions = "Water-to-water heat pump" Or objData.BoilerOptions = "Water-to-air heat pump" Then
                fWaterSourceHeating = True
            ElseIf objData.BoilerOptions = "Gas fired, air source" Or objData.BoilerOptions = "Air-to-water heat pump" Or objData.BoilerOptions = "Air-to-air heat pump" Then
                fAirSourceHeating = True
            End If
        End If

        ' The four heat pump flags add codes 7, 8, 9 and 16 at separate points, so exhaust air
        ' (16) is appended after solar, PV, wind, hydro and the other sources.
        If fGroundSourceHeating Then
            intNoofMeasurements = intNoofMeasurements + 1
            ReDim Preserve astrMeasurements(intNoofMeasurements)
            astrMeasurements(intNoofMeasurements) = 7
        End If

        If fWaterSourceHeating Then
            intNoofMeasurements = intNoofMeasurements + 1
            ReDim Preserve astrMeasurements(intNoofMeasurements)
            astrMeasurements(intNoofMeasurements) = 8
        End If

        If fAirSourceHeating Then
            intNoofMeasurements = intNoofMeasurements + 1
            ReDim Preserve astrMeasurements(intNoofMeasurements)
            astrMeasurements(intNoofMeasurements) = 9
        End If

        ' Solar water heating adds code 10.
        If objData.SolarHeatingPresent Then
            intNoofMeasurements = intNoofMeasurements + 1
            ReDim Preserve astrMeasurements(intNoofMeasurements)
            astrMeasurements(intNoofMeasurements) = 10
        End If

        ' Code 11 is added once when either of the first two PV flags on objData is set, however
        ' many arrays exist.
        If objData.PVPresent Or objData.PVPresent2 Then
            intNoofMeasurements = intNoofMeasurements + 1
            ReDim Preserve astrMeasurements(intNoofMeasurements)
            astrMeasurements(intNoofMeasurements) = 11
        End If

        ' Wind turbines add code 12.
        If objData.MWT_Present Then
            intNoofMeasurements = intNoofMeasurements + 1
            ReDim Preserve astrMeasurements(intNoofMeasurements)
            astrMeasurements(intNoofMeasurements) = 12
        End If

        ' A heat pump anywhere among the five community sources or the two DHW-only sources adds
        ' code 13.
        If (objData.CommunityHeatingSource1 = HeatSource_HeatPump Or objData.CommunityHeatingSource2 = HeatSource_HeatPump Or
            objData.CommunityHeatingSource3 = HeatSource_HeatPump Or objData.CommunityHeatingSource4 = HeatSource_HeatPump Or
            objData.CommunityHeatingSource5 = HeatSource_HeatPump Or
            objData.DHWonlySource = HeatSource_HeatPump Or objData.DHWonlySource2 = HeatSource_HeatPump) Then
            intNoofMeasurements = intNoofMeasurements + 1
            ReDim Preserve astrMeasurements(intNoofMeasurements)
            astrMeasurements(intNoofMeasurements) = 13
        End If

        ' Hydro-electric generation adds code 14.
        If objData.HEPresent Then
            intNoofMeasurements = intNoofMeasurements + 1
            ReDim Preserve astrMeasurements(intNoofMeasurements)
            astrMeasurements(intNoofMeasurements) = 14
        End If

        ' A cogeneration product from the database adds code 15.
        If objData.BoilerSelect = BOILER_SOURCE_DATABASE_COGEN Then
            intNoofMeasurements = intNoofMeasurements + 1
            ReDim Preserve astrMeasurements(intNoofMeasurements)
            astrMeasurements(intNoofMeasurements) = 15
        End If

        If fExhaustAirSourceHeating Then
            intNoofMeasurements = intNoofMeasurements + 1
            ReDim Preserve astrMeasurements(intNoofMeasurements)
            astrMeasurements(intNoofMeasurements) = 16
        End If

        ' Houses and bungalows are described by built form (DwellingType2), flats and maisonettes
        ' by level (DwellingType3). Example: "Semi-Detached" and "House" give "Semi-Detached
        ' House" before ProperCase and TranslateText are applied.
        If (objData.DwellingType1 = "House" Or objData.DwellingType1 = "Bungalow") Then
            strDwelType = objData.DwellingType2 & " " & objData.DwellingType1
        Else
            strDwelType = objRdData.DwellingType3 & " " & objData.DwellingType1
        End If

        strDwelType = ProperCase(strDwelType)
        ' TranslateText receives objData.WelshEPC, the "Dwelling Type" category and the text. Its
        ' result is what Property-Summary later writes as Dwelling-Type.
        strDwelType = TranslateText(objData.WelshEPC, "Dwelling Type", strDwelType)

        ' Total floor area comes from objCalc.dblField4. It feeds both the Total-Floor-Area
        ' element and the divisor of the CO2-per-area figure, so it needs to be non-zero for that
        ' figure to be finite.
        dblArea = objCalc.dblField4

        ' Designed and built new dwellings get 1 and 2; every other SAPSystem value, including
        ' existing dwellings, gets 5.
        If objData.SAPSystem = SAP_SYSTEM_NEW_DESIGNED Then
            intSAPCode = 1
        ElseIf objData.SAPSystem = SAP_SYSTEM_NEW_BUILT Then
            intSAPCode = 2
        Else
            intSAPCode = 5
        End If

        ' Six built forms map to 1 to 6; with no Case Else, an unlisted DwellingType2 leaves 0,
        ' and that 0 is written as Built-Form.
        Select Case objData.DwellingType2
            Case "Detached"
                intBuiltFormCode = 1
            Case "Semi-Detached"
                intBuiltFormCode = 2
            Case "End-Terrace"
                intBuiltFormCode = 3
            Case "Mid-Terrace"
                intBuiltFormCode = 4
            Case "Enclosed End-Terrace"
                intBuiltFormCode = 5
            Case "Enclosed Mid-Terrace"
                intBuiltFormCode = 6
        End Select

        ' The table's OrientationCode is shifted down by one; for example a stored code of 3 gives
        ' 2. When no row matches, the default 0 stays.
        strTableName = "991 RdSAP2009-SAP_Orientation"
        strFieldName = "OrientationCode"
        strCriteria = "Orientation = " & sqlText(objData.ITOrientation)

        If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
            intSolarOrientationCode = NullToInt(objResult, 0) - 1
        End If

        ' Shading is matched by its exact text in the solar access factor table; no match leaves
        ' code 0.
        strTableName = "991 RdSAP2009-SAP_SolarAccessFactors"
        strFieldName = "ShadingCode"
        strCriteria = "Shading = " & sqlText(objData.Shading)

        If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
            intShadingCode = NullToInt(objResult, 0)
        End If

        intDecimals = 2

        ' RoundUp is given two decimals for values under 1 and one decimal otherwise, so 0.734 is
        ' rounded to two places and 5.43 to one.
        If objData.PressureTestValue < 1 Then
            dblPressureTest = RoundUp(objData.PressureTestValue, 2)
        Else
            dblPressureTest = RoundUp(objData.PressureTestValue, 1)
        End If

        ' The ventilation data source maps to 1 for the product database, 2 for manufacturer data,
        ' and 3 for anything else, including blank.
        If objData.VentilationSource = "Product Database" Then
            intMeasuredCode = 1
        ElseIf objData.VentilationSource = VENTILATION_SOURCE_MANUFACTURER Then
            intMeasuredCode = 2
        Else
            intMeasuredCode = 3
        End If

        ' Ducting other than Flexible or Rigid leaves code 0.
        If objData.VentilationDuctingType = "Flexible" Then
            intMechanicalVentilationDuctingTypeCode = 1
        ElseIf objData.VentilationDuctingType = "Rigid" Then
            intMechanicalVentilationDuctingTypeCode = 2
        End If

        ' Insulated ducts are 2 and uninsulated ducts 1, so this code is never 0.
        If objData.VentilationDuctingInsulated Then
            intDuctInsulationCode = 2
        Else
            intDuctInsulationCode = 1
        End If

        ' A known thermal bridging value takes precedence over the type text. An unlisted type
        ' with no known value leaves intTBCode at 0.
        If objData.TBknown Then
            intTBCode = 5
        ElseIf objData.TBtype = "Default Value" Then
            intTBCode = 1
        ElseIf objData.TBtype = "New dwelling (Accredited Construction Details)" Then
            intTBCode = 3
        ElseIf objData.TBtype = DistributionLossSource_Calculated Then
            intTBCode = 4
        End If

        ' Main Group
        If IsMH_Community(objData.PrimaryHeatingType) Then
            ' Community heating overrides the group number with 6. Otherwise PrimaryHeatingGroup
            ' maps as follows: 1 gives 2, or 3 for the cogeneration database; 2 gives 4; 5 gives 5
            ' or 9; 4 gives 7; 7 gives 8 or 11; 6 gives 10. Any other group leaves 0. Example:
            ' group 7 with electric underfloor gives 8.
            intMainGroupCode = 6
        ElseIf objData.PrimaryHeatingGroup = 1 Then
            If objData.BoilerSelect = BOILER_SOURCE_DATABASE_COGEN Then
                intMainGroupCode = 3
            Else
                intMainGroupCode = 2
            End If
        ElseIf objData.PrimaryHeatingGroup = 2 Then
            intMainGroupCode = 4
        ElseIf objData.PrimaryHeatingGroup = 5 Then
            If objData.BoilerSelect = BOILER_SOURCE_DATABASE_HEAT_PUMP Or IsMH_HeatPumpDrySystem(objData.BoilerType) Then
                intMainGroupCode = 5
            Else
                intMainGroupCode = 9
            End If
        ElseIf objData.PrimaryHeatingGroup = 4 Then
            intMainGroupCode = 7
        ElseIf objData.PrimaryHeatingGroup = 7 Then
            If IsMH_ElectricUnderfloor(objData.BoilerType) Then
                intMainGroupCode = 8
            Else
                intMainGroupCode = 11
            End If
        ElseIf objData.PrimaryHeatingGroup = 6 Then
            intMainGroupCode = 10
        End If

        ' The second system repeats this mapping with one difference. The heat pump database
        ' selection in BoilerSelect2 is tested alongside group 5, and the choice between 5 and 9
        ' then depends only on whether BoilerType2 is a dry system.
        If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            If objData.PrimaryHeatingGroup2 = 1 Then
                If objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_COGEN Then
                    intMainGroupCode2 = 3
                Else
                    intMainGroupCode2 = 2
                End If
            ElseIf objData.PrimaryHeatingGroup2 = 2 Then
                intMainGroupCode2 = 4
            ElseIf objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_HEAT_PUMP Or objData.PrimaryHeatingGroup2 = 5 Then
                If IsMH_HeatPumpDrySystem(objData.BoilerType2) Then
                    intMainGroupCode2 = 5
                Else
                    intMainGroupCode2 = 9
                End If
            ElseIf objData.PrimaryHeatingGroup2 = 4 Then
                intMainGroupCode2 = 7
            ElseIf objData.PrimaryHeatingGroup2 = 7 Then
                If IsMH_ElectricUnderfloor(objData.BoilerType2) Then
                    intMainGroupCode2 = 8
                Else
                    intMainGroupCode2 = 11
                End If
            ElseIf objData.PrimaryHeatingGroup2 = 6 Then
                intMainGroupCode2 = 10
            End If
        End If

        ' Efficiency source
        If IsMH_Individual(objData.PrimaryHeatingType) Then
            ' For individual systems the code follows where the efficiency came from: product
            ' database 1, manufacturer 2, anything else 3.
            If IsBoilerEfficiencySourceDatabase(objData.BoilerSelect) Then
                intEfficiencySourceCode = 1
            ElseIf IsBoilerEfficiencySourceManufacturer(objData.BoilerSelect) Then
                intEfficiencySourceCode = 2
            Else
                intEfficiencySourceCode = 3
            End If
        Else
            ' Community heating reports 2 when any of the five heat sources has a known
            ' efficiency, otherwise 3.
            If objData.CommunityHeatingEfficiencyKnown1 Or objData.CommunityHeatingEfficiencyKnown2 Or objData.CommunityHeatingEfficiencyKnown3 Or objData.CommunityHeatingEfficiencyKnown4 Or objData.CommunityHeatingEfficiencyKnown5 Then
                intEfficiencySourceCode = 2
            Else
                intEfficiencySourceCode = 3
            End If
        End If

        ' The second system's efficiency source is set only for individual main heating with two
        ' systems, and otherwise stays 0.
        If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            If IsBoilerEfficiencySourceDatabase(objData.BoilerSelect2) Then
                intEfficiencySourceCode2 = 1
            ElseIf IsBoilerEfficiencySourceManufacturer(objData.BoilerSelect2) Then
                intEfficiencySourceCode2 = 2
            Else
                intEfficiencySourceCode2 = 3
            End If
        End If

        ' Boiler code
        If IsBoilerEfficiencySourceDatabase(objData.BoilerSelect) Then
            ' Str puts a leading space before a positive number, which Trim removes; StrDup then
            ' left-pads with zeros to six characters. Example: BoilerCode 4521 becomes "4521" and
            ' then "004521". A code longer than six digits would give StrDup a negative count, so
            ' codes are expected to fit in six digits.
            sBoilerCode = Trim(Str(objData.BoilerCode))
            sBoilerCode = StrDup(6 - Len(sBoilerCode), "0") & sBoilerCode
        End If

        If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            If IsBoilerEfficiencySourceDatabase(objData.BoilerSelect2) Then
                ' The second boiler code gets the same six-character zero padding, and only when
                ' that system's efficiency comes from the database.
                sBoiler2Code = Trim(Str(objData.BoilerCode2))
                sBoiler2Code = StrDup(6 - Len(sBoiler2Code), "0") & sBoiler2Code
            End If
        End If

        ' The SEDBUK code groups the efficiency sources: solid fuel, cogeneration and heat pump
        ' database 1; SEDBUK 2005 manufacturer data 2; SEDBUK 2009 manufacturer data 3; gas and
        ' range cooker database 4. Any other selection leaves 0.
        If objData.BoilerSelect = BOILER_SOURCE_DATABASE_SOLID_FUEL _
            Or objData.BoilerSelect = BOILER_SOURCE_DATABASE_COGEN _
            Or objData.BoilerSelect = BOILER_SOURCE_DATABASE_HEAT_PUMP Then
            intDefaultSedbukCode = 1
        ElseIf objData.BoilerSelect = "Manufacturers Data - SEDBUK 2005" Then
            intDefaultSedbukCode = 2
        ElseIf objData.BoilerSelect = "Manufacturers Data - SEDBUK 2009" Then
            intDefaultSedbukCode = 3
        ElseIf objData.BoilerSelect = BOILER_SOURCE_DATABASE_GAS _
            Or objData.BoilerSelect = BOILER_SOURCE_DATABASE_COOKER Then
            intDefaultSedbukCode = 4
        End If

        If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            If objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_SOLID_FUEL _
                Or objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_COGEN _
                Or objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_HEAT_PUMP Then
                intDefaultSedbukCode2 = 1
            ElseIf objData.BoilerSelect2 = "Manufacturers Data - SEDBUK 2005" Then
                intDefaultSedbukCode2 = 2
            ElseIf objData.BoilerSelect2 = "Manufacturers Data - SEDBUK 2009" Then
                intDefaultSedbukCode2 = 3
            ElseIf objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_GAS _
                Or objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_COOKER Then
                intDefaultSedbukCode2 = 4
            End If
        End If

        ' The boiler type is derived only when the calculation marks the main system as a gas or
        ' oil boiler. Otherwise intBoilerTypeCode stays 0 and no combi is recorded, which also
        ' suppresses the keep-hot mapping below.
        If objCalc._fGasOilBoiler Then
            If IsBoilerEfficiencySourceDatabase(objData.BoilerSelect) Then
                If objData.BoilerSelect = BOILER_SOURCE_DATABASE_COOKER Then
                    intBoilerTypeCode = 4
                ElseIf objData.BoilerMainType = "Regular" Then
                    intBoilerTypeCode = 1
                ElseIf objData.BoilerMainType = "Combi" Then
                    ' This flag is what enables the keep-hot mapping further down; a combi
                    ' identified here is the only way intCombiKeepHotFacilityCode becomes
                    ' non-zero.
                    fBoilerCombiPresent = True
                    intBoilerTypeCode = 2
                ElseIf objData.BoilerMainType = "CPSU" Then
                    intBoilerTypeCode = 3
                End If
            Else
                ' Without database data the helpers are tried in a fixed order: CPSU, then range
                ' cooker, then combi from BoilerOptions. Anything else counts as a regular boiler
                ' (1), so this branch never leaves 0.
                If IsMH_CPSU(objData.BoilerType) Then
                    intBoilerTypeCode = 3
                ElseIf IsMH_RangeCooker(objData.BoilerType) Then
                    intBoilerTypeCode = 4
                ElseIf IsMH_Combi(objData.BoilerOptions) Then
                    fBoilerCombiPresent = True
                    intBoilerTypeCode = 2
                Else
                    intBoilerTypeCode = 1
                End If
            End If
        End If

        If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            If objCalc._fGasOilBoiler2 Then
                If IsBoilerEfficiencySourceDatabase(objData.BoilerSelect2) Then
                    If objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_COOKER Then
                        intBoilerTypeCode2 = 4
                    ElseIf objData.BoilerMainType2 = "Regular" Then
                        intBoilerTypeCode2 = 1
                    ElseIf objData.BoilerMainType2 = "Combi" Then
                        fBoilerCombiPresent2 = True
                        intBoilerTypeCode2 = 2
                    ElseIf objData.BoilerMainType2 = "CPSU" Then
                        intBoilerTypeCode2 = 3
                    End If
                Else
                    If IsMH_CPSU(objData.BoilerType2) Then
                        intBoilerTypeCode2 = 3
                    ElseIf IsMH_RangeCooker(objData.BoilerType2) Then
                        intBoilerTypeCode2 = 4
                    ElseIf IsMH_Combi(objData.BoilerOptions2) Then
                        fBoilerCombiPresent2 = True
                        intBoilerTypeCode2 = 2
                    Else
                        intBoilerTypeCode2 = 1
                    End If
                End If
            End If
        End If

        ' Keep-hot codes apply only after a combi was found. The hot water type picks the branch:
        ' combi-fed water uses the keep-hot facility text (1 and 5 to 8), CPSU water gives 4, and
        ' storage combi water uses the store arrangement (2 to 4).
        If fBoilerCombiPresent Then
            If IsWH_FromCombi(objData.HotWaterHeatingType) Then
                If objData.KeepHotFacility = "None" Then
                    intCombiKeepHotFacilityCode = 1
                ElseIf objData.KeepHotFacility = "No time switch control, gas" Then
                    intCombiKeepHotFacilityCode = 5
                ElseIf objData.KeepHotFacility = "Time switch control, gas" Then
                    intCombiKeepHotFacilityCode = 6
                ElseIf objData.KeepHotFacility = "No time switch control, electricity" Then
                    intCombiKeepHotFacilityCode = 7
                ElseIf objData.KeepHotFacility = "Time switch control, electricity" Then
                    intCombiKeepHotFacilityCode = 8
                End If
            ElseIf IsWH_FromCPSU(objData.HotWaterHeatingType) Then
                intCombiKeepHotFacilityCode = 4
            ElseIf IsWH_FromStorageCombi(objData.HotWaterHeatingType) Then
                If objData.StorageCombinationBoiler = "Primary store" Then
                    intCombiKeepHotFacilityCode = 2
                ElseIf objData.StorageCombinationBoiler = "Secondary store" Then
                    intCombiKeepHotFacilityCode = 3
                ElseIf objData.StorageCombinationBoiler = "Direct from store" Then
                    intCombiKeepHotFacilityCode = 4
                End If
            End If
        End If

        ' The second combi reads the same HotWaterHeatingType, KeepHotFacility and
        ' StorageCombinationBoiler fields as the first, so with both systems as combis the two
        ' codes come out equal.
        If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            If fBoilerCombiPresent2 Then
                If IsWH_FromCombi(objData.HotWaterHeatingType) Then
                    If objData.KeepHotFacility = "None" Then
                        intCombiKeepHotFacilityCode2 = 1
                    ElseIf objData.KeepHotFacility = "No time switch control, gas" Then
                        intCombiKeepHotFacilityCode2 = 5
                    ElseIf objData.KeepHotFacility = "Time switch control, gas" Then
                        intCombiKeepHotFacilityCode2 = 6
                    ElseIf objData.KeepHotFacility = "No time switch control, electricity" Then
                        intCombiKeepHotFacilityCode2 = 7
                    ElseIf objData.KeepHotFacility = "Time switch control, electricity" Then
                        intCombiKeepHotFacilityCode2 = 8
                    End If
                ElseIf IsWH_FromCPSU(objData.HotWaterHeatingType) Then
                    intCombiKeepHotFacilityCode2 = 4
                ElseIf IsWH_FromStorageCombi(objData.HotWaterHeatingType) Then
                    If objData.StorageCombinationBoiler = "Primary store" Then
                        intCombiKeepHotFacilityCode2 = 2
                    ElseIf objData.StorageCombinationBoiler = "Secondary store" Then
                        intCombiKeepHotFacilityCode2 = 3
                    ElseIf objData.StorageCombinationBoiler = "Direct from store" Then
                        intCombiKeepHotFacilityCode2 = 4
                    End If
                End If
            End If
        End If

        ' Burner level
        If IsBoilerEfficiencySourceDatabase(objData.BoilerSelect) Then

            ' For database boilers the burner control is read from the product table of that
            ' source. Cogeneration and heat pump selections have no table here, so strTableName
            ' becomes Nothing, the lookup is skipped and the code stays 0.
            If objData.BoilerSelect = BOILER_SOURCE_DATABASE_GAS Then
                strTableName = "991 RdSAP2009-Product_MH_GasOil"
            ElseIf objData.BoilerSelect = BOILER_SOURCE_DATABASE_COOKER Then
                strTableName = "991 RdSAP2009-Product_MH_Cooker"
            ElseIf objData.BoilerSelect = BOILER_SOURCE_DATABASE_SOLID_FUEL Then
                strTableName = "991 RdSAP2009-Product_MH_SolidFuel"
            Else
                strTableName = Nothing
            End If

            strFieldName = "BurnerControl"
            ' BoilerCode is numeric and is joined to the criteria directly rather than through
            ' sqlText.
            strCriteria = "BoilerCode = " & objData.BoilerCode

            If Not strTableName = Nothing Then
                If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                    strBurnerLevel = NullToZLS(objResult, Nothing)

                    ' The database text uses "On/Off" and "Variable (Stepped or Modulating)",
                    ' while the manual path below uses "On/off" and "Modulating". Option Compare
                    ' Text removes the case difference, but each wording must still match its own
                    ' source.
                    If strBurnerLevel = DistributionLossSource_Unknown Then
                        intBurnerCodeCode = 1
                    ElseIf strBurnerLevel = "On/Off" Then
                        intBurnerCodeCode = 2
                    ElseIf strBurnerLevel = "Variable (Stepped or Modulating)" Then
                        intBurnerCodeCode = 3
                    End If
                End If
            End If

        Else

            ' Manually entered systems take the burner control straight from
            ' objData.BurnerControl; unmatched text leaves 0.
            If objData.BurnerControl = DistributionLossSource_Unknown Then
                intBurnerCodeCode = 1
            ElseIf objData.BurnerControl = "On/off" Then
                intBurnerCodeCode = 2
            ElseIf objData.BurnerControl = "Modulating" Then
                intBurnerCodeCode = 3
            End If
        End If

        ' The second system follows the same two paths, using BoilerSelect2, BoilerCode2 and
        ' BurnerControl2.
        If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            If IsBoilerEfficiencySourceDatabase(objData.BoilerSelect2) Then
                If objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_GAS Then
                    strTableName = "991 RdSAP2009-Product_MH_GasOil"
                ElseIf objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_COOKER Then
                    strTableName = "991 RdSAP2009-Product_MH_Cooker"
                ElseIf objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_SOLID_FUEL Then
                    strTableName = "991 RdSAP2009-Product_MH_SolidFuel"
                Else
                    strTableName = Nothing
                End If

                strFieldName = "BurnerControl"
                strCriteria = "BoilerCode = " & objData.BoilerCode2

                If Not strTableName = Nothing Then
                    If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                        strBurnerLevel = NullToZLS(objResult, Nothing)

                        If strBurnerLevel = DistributionLossSource_Unknown Then
                            intBurnerCodeCode2 = 1
                        ElseIf strBurnerLevel = "On/Off" Then
                            intBurnerCodeCode2 = 2
                        ElseIf strBurnerLevel = "Variable (Stepped or Modulating)" Then
                            intBurnerCodeCode2 = 3
                        End If
                    End If
                End If
            Else
                If objData.BurnerControl2 = DistributionLossSource_Unknown Then
                    intBurnerCodeCode2 = 1
                ElseIf objData.BurnerControl2 = "On/off" Then
                    intBurnerCodeCode2 = 2
                ElseIf objData.BurnerControl2 = "Modulating" Then
                    intBurnerCodeCode2 = 3
                End If
            End If
        End If

        ' The first emitter helper that matches wins: radiators 1, underfloor only 2, underfloor
        ' with radiators 3, fan coil 4. Anything else leaves 0.
        If IsMH_Emitter_RadiatorsOnly(objData.EmitterType) Then
            intEmitterCode = 1
        ElseIf IsMH_Emitter_UnderFloorOnly(objData.EmitterType) Then
            intEmitterCode = 2
        ElseIf IsMH_Emitter_UnderFloorAndRadiators(objData.EmitterType) Then
            intEmitterCode = 3
        ElseIf IsMH_Emitter_FanCoil(objData.EmitterType) Then
            intEmitterCode = 4
        End If

        ' The second system's emitter code uses the same helpers on EmitterType2, only when two
        ' individual systems exist.
        If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            If IsMH_Emitter_RadiatorsOnly(objData.EmitterType2) Then
                intEmitter2Code = 1
            ElseIf IsMH_Emitter_UnderFloorOnly(objData.EmitterType2) Then
                intEmitter2Code = 2
            ElseIf IsMH_Emitter_UnderFloorAndRadiators(objData.EmitterType2) Then
                intEmitter2Code = 3
            ElseIf IsMH_Emitter_FanCoil(objData.EmitterType2) Then
                intEmitter2Code = 4
            End If
        End If

        ' The underfloor construction comes from a phrase inside the emitter text. A type without
        ' any of the three phrases, such as radiators only, leaves 0.
        If Contains(objData.EmitterType, "pipes in concrete slab") Then
            intUnderfloorCode = 1
        ElseIf Contains(objData.EmitterType, "pipes in screed above insulation") Then
            intUnderfloorCode = 2
        ElseIf Contains(objData.EmitterType, "pipes in insulated timber floor") Then
            intUnderfloorCode = 3
        End If

        If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            If Contains(objData.EmitterType2, "pipes in concrete slab") Then
                intUnderfloorCode2 = 1
            ElseIf Contains(objData.EmitterType2, "pipes in screed above insulation") Then
                intUnderfloorCode2 = 2
            ElseIf Contains(objData.EmitterType2, "pipes in insulated timber floor") Then
                intUnderfloorCode2 = 3
            End If
        End If

        ' When no flue type was entered for a non-database system, the default flue type is read
        ' from the heating systems table by primary heating code into strFlueType. Otherwise
        ' strFlueType copies the entered value.
        If objData.FlueType = Nothing And Not IsBoilerEfficiencySourceDatabase(objData.BoilerSelect) Then

            strTableName = "991 RdSAP2009-SAP_HeatingSystems"
            strFieldName = "FlueType"
            strCriteria = "HeatingCode = " & objData.HeatingCodePrimary

            If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                strFlueType = NullToZLS(objResult, Nothing)
            End If
        Else
            strFlueType = objData.FlueType
        End If

        ' The flue code is chosen from objData.FlueType, and strFlueType is consulted only in the
        ' last test. Every value not listed, including unknown, ends at 5. "Room sealed" and
        ' "Balanced" share code 2, while "None" and s_NA share 4.
        If objData.FlueType = "Open" Then
            intBoilerFlueCode = 1
        ElseIf objData.FlueType = "Room sealed" Or objData.FlueType = "Balanced" Then
            intBoilerFlueCode = 2
        ElseIf objData.FlueType = "Chimney" Then
            intBoilerFlueCode = 3
        ElseIf objData.FlueType = "None" Or objData.FlueType = s_NA Then
            intBoilerFlueCode = 4
        ElseIf objData.FlueType = DistributionLossSource_Unknown Or strFlueType = Nothing Then
            intBoilerFlueCode = 5
        Else
            intBoilerFlueCode = 5
        End If

        ' The second system repeats the flue lookup with FlueType2 and HeatingCodePrimary2,
        ' reusing strFlueType, so the first system's value is overwritten at this point.
        If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            If objData.FlueType2 = Nothing And Not IsBoilerEfficiencySourceDatabase(objData.BoilerSelect2) Then

                strTableName = "991 RdSAP2009-SAP_HeatingSystems"
                strFieldName = "FlueType"
                strCriteria = "HeatingCode = " & objData.HeatingCodePrimary2

                If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                    strFlueType = NullToZLS(objResult, Nothing)
                End If
            Else
                strFlueType = objData.FlueType2
            End If
            ' The second flue code follows the same mapping, applied to FlueType2.
            If objData.FlueType2 = "Open" Then
                intBoilerFlueCode2 = 1
            ElseIf objData.FlueType2 = "Room sealed" Or objData.FlueType2 = "Balanced" Then
                intBoilerFlueCode2 = 2
            ElseIf objData.FlueType2 = "Chimney" Then
                intBoilerFlueCode2 = 3
            ElseIf objData.FlueType2 = "None" Or objData.FlueType2 = s_NA Then
                intBoilerFlueCode2 = 4
            ElseIf objData.FlueType2 = DistributionLossSource_Unknown Or strFlueType = Nothing Then
                intBoilerFlueCode2 = 5
            Else
                intBoilerFlueCode2 = 5
            End If
        End If

        ' Pumps in heated space
        If objData.PrimaryHeatingGroup = 2 Then
            ' Group 2 systems always count the pump as inside the heated space; other groups
            ' depend on the PumpType text.
            fPumpHeatedSpace = True
        Else
            fPumpHeatedSpace = objData.PumpType = "Heated Space"
        End If
        ' The oil pump location and delayed start come straight from text. Delayed start is
        ' detected by the "(delayed start)" suffix on the control type name.
        fOilPumpHeatedSpace = objData.OilPumpType = "Heated Space"
        fDelayedStart = Contains(objData.HeatingSystemControlType, "(delayed start)")

        ' The second system's pump and delayed-start flags are set only for two individual
        ' systems; otherwise they stay False.
        If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            If objData.PrimaryHeatingGroup2 = 2 Then
                fPumpHeatedSpace2 = True
            Else
                fPumpHeatedSpace2 = objData.PumpType2 = "Heated Space"
            End If
            fOilPumpHeatedSpace2 = objData.OilPumpType2 = "Heated Space"
            fDelayedStart2 = Contains(objData.HeatingSystemControlType2, "(delayed start)")
        End If

        ' Compensator
        If objData.CompensatorType = "Load compensator" Then
            ' Compensator types map to 1 to 3, and anything else, including no compensator, to 0.
            ' The explicit Else keeps this true regardless of the initial value.
            intCompensatorCode = 1
        ElseIf objData.CompensatorType = "Weather compensator" Then
            intCompensatorCode = 2
        ElseIf objData.CompensatorType = "Enhanced load compensator" Then
            intCompensatorCode = 3
        Else
            intCompensatorCode = 0
        End If

        If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            If objData.CompensatorType2 = "Load compensator" Then
                intCompensator2Code = 1
            ElseIf objData.CompensatorType2 = "Weather compensator" Then
                intCompensator2Code = 2
            ElseIf objData.CompensatorType2 = "Enhanced load compensator" Then
                intCompensator2Code = 3
            Else
                intCompensator2Code = 0
            End If
        End If

        ' Only two individual systems get a number-of-systems code: 1 when the second covers the
        ' whole house, 2 otherwise. A single system leaves 0.
        If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            If objData.NoOfHeatingSystems = HeatingSystem_WholeHouse Then
                intNumberOfSystemsCode = 1
            Else
                intNumberOfSystemsCode = 2
            End If
        End If

        ' Secondary heating
        If objData.SecondaryHeatingType = "None" Then
            ' Any secondary heating other than None is coded 10, whatever its type.
            intSecondaryHeatingCode = 1
        Else
            intSecondaryHeatingCode = 10
        End If

        ' Secondary gas fires taken from SAP 2009 Table 4a are 3. All other selections, including
        ' no gas fire, are 2.
        If objData.GasFireSelect = "SAP 2009 Table 4a" Then
            intGasFireTypeCode = 3
        Else
            intGasFireTypeCode = 2
        End If

        ' Electricity as secondary heating is coded 39 directly. Other types use the fuel code
        ' already held in FuelCodeSecondary, converted with CInt.
        If objData.SecondaryHeatingType = "Electricity" Then
            intSecondaryHeatingFuelCode = 39
        Else
            intSecondaryHeatingFuelCode = CInt(objData.FuelCodeSecondary)
        End If

        ' The secondary flue is looked up by both the heating type, as mapped by
        ' ChangeFuelToGasOrLPG_Secondary, and the sub type. With no match the code stays 0, while
        ' a matched but unlisted flue text gives 5.
        If Not objData.SecondaryHeatingType = "None" Then
            strSecondaryFuel = ChangeFuelToGasOrLPG_Secondary(objData.SecondaryHeatingType)
            strTableName = "991 RdSAP2009-SAP_SecondaryHeating"
            strFieldName = "FlueType"
            strCriteria = "HeatingType1 = " & sqlText(strSecondaryFuel) & " AND HeatingType2 = " & sqlText(objData.SecondaryHeatingSubType)

            If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                strSecondaryFlueType = NullToZLS(objResult, Nothing)

                If strSecondaryFlueType = "Open" Then
                    intSecondaryFlueCode = 1
                ElseIf strSecondaryFlueType = "Balanced" Then
                    intSecondaryFlueCode = 2
                ElseIf strSecondaryFlueType = "Chimney" Then
                    intSecondaryFlueCode = 3
                ElseIf strSecondaryFlueType = "None" Or strSecondaryFlueType = s_NA Then
                    intSecondaryFlueCode = 4
                Else
                    intSecondaryFlueCode = 5
                End If
            End If
        End If

        ' Hot water
        If Contains(objData.WaterHeatingFuel, "Electricity") Then
            ' Any water heating fuel whose text contains Electricity is coded 39; other fuels use
            ' the stored FuelCodeWater.
            intWaterHeatingFuelCode = 39
        Else
            intWaterHeatingFuelCode = CInt(objData.FuelCodeWater)
        End If

        ' CPSU, electric CPSU, thermal store, combi and storage combi water never count as having
        ' a cylinder. Community water uses the entered CylinderPresent, and everything else uses
        ' the calculation's storage flag.
        If IsWH_FromCPSU(objData.HotWaterHeatingType) Or IsWH_FromElectricCPSU(objData.HotWaterHeatingType) Or IsMH_ThermalStorePresent(objData.ThermalStoreType) Or IsWH_FromCombi(objData.HotWaterHeatingType) Then
            fCylinderPresent = False
        ElseIf IsWH_FromStorageCombi(objData.HotWaterHeatingType) Then
            fCylinderPresent = False
        ElseIf IsWH_FromCommunityScheme(objData.HotWaterHeatingType) Then
            fCylinderPresent = objData.CylinderPresent
        Else
            fCylinderPresent = objCalc._fStoragePresent
        End If

        ' Hot-water-only stores are 2, integrated stores 3, and everything else, including no
        ' thermal store, 1.
        If objData.ThermalStoreType = "Hot water only" Then
            intThermalStoreTypeCode = 2
        ElseIf objData.ThermalStoreType = "Integrated" Then
            intThermalStoreTypeCode = 3
        Else
            intThermalStoreTypeCode = 1
        End If

        ' With a summer immersion, its own type decides dual (1) or single (2). Without one, only
        ' an electric dual immersion water heater counts as dual.
        If objData.SummerImmersionPresent Then
            If objData.SummerImmersionType = "Dual" Then
                intImmersionTypeCode = 1
            Else
                intImmersionTypeCode = 2
            End If
        Else
            If objData.HotWaterHeatingType = "Electric dual immersion" Then
                intImmersionTypeCode = 1
            Else
                intImmersionTypeCode = 2
            End If
        End If

        ' TB_SOURCE_OTHER marks a volume typed by the user. Otherwise the listed text is read with
        ' Val, which takes leading digits, so "110" gives 110 and text without leading digits
        ' gives 0.
        If objData.HotWaterVolume = TB_SOURCE_OTHER Then
            dblHotWaterVolume = objData.OtherHotWaterVolume
        Else
            dblHotWaterVolume = Val(objData.HotWaterVolume)
        End If

        ' A known storage loss is data source 2 and an unknown one 3.
        If objData.HotWaterStorageLossKnown Then
            intHWStorageLossSourceCode = 2
        Else
            intHWStorageLossSourceCode = 3
        End If

        ' Insulation type and thickness are derived only when the storage loss is unknown. With a
        ' known loss, both stay 0.
        If Not objData.HotWaterStorageLossKnown Then
            If objData.HotWaterInsulationType = "Factory insulated" Then
                intHWInsulationCode = 1
            ElseIf objData.HotWaterInsulationType = "Loose jacket" Then
                intHWInsulationCode = 2
            End If

            If objData.HotWaterInsulationThickness = TB_SOURCE_OTHER Then
                dblHWInsulationThickness = objData.OtherHotWaterInsulationThickness
            Else
                dblHWInsulationThickness = Val(objData.HotWaterInsulationThickness)
            End If
        End If

        ' Solar water heating
        If objData.SolarHeatingPresent Then
            ' Solar collector details are mapped only when solar water heating is present;
            ' otherwise every collector code stays at its default.
            If objData.SolarHeatingCollectorType = "Unglazed" Then
                intCollectorTypeCode = 1
            ElseIf objData.SolarHeatingCollectorType = "Flat plate - glazed" Then
                intCollectorTypeCode = 2
            ElseIf objData.SolarHeatingCollectorType = "Evacuated tube" Then
                intCollectorTypeCode = 3
            End If

            ' Either a known zero-loss efficiency or a known heat loss coefficient makes the
            ' collector data source 2; with neither it is 1.
            If objData.SolarHeatingZLCEfficiencyKnown Or objData.SolarHeatingCollectorHeatLossKnown Then
                intCollectorDataSourceCode = 2
            Else
                intCollectorDataSourceCode = 1
            End If

            ' Horizontal collectors have no orientation and are written as "ND". Otherwise the
            ' table code less one is kept as text, so a stored 5 becomes "4", and a failed lookup
            ' leaves Nothing.
            If objData.SolarHeatingCollectorAngle = "Horizontal" Then
                strCollectorOrientation = "ND"
            Else
                strTableName = "991 RdSAP2009-SAP_Orientation"
                strFieldName = "OrientationCode"
                strCriteria = "Orientation = " & sqlText(objData.SolarHeatingCollectorOrientation)

                If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                    strCollectorOrientation = Trim(Str(NullToInt(objResult, 0) - 1))
                End If
            End If

            ' Pitch text maps to 1 to 5, from horizontal to vertical; unlisted text leaves 0.
            If objData.SolarHeatingCollectorAngle = "Horizontal" Then
                intCollectorAngleCode = 1
            ElseIf objData.SolarHeatingCollectorAngle = "30 degrees" Then
                intCollectorAngleCode = 2
            ElseIf objData.SolarHeatingCollectorAngle = "45 degrees" Then
                intCollectorAngleCode = 3
            ElseIf objData.SolarHeatingCollectorAngle = "60 degrees" Then
                intCollectorAngleCode = 4
            ElseIf objData.SolarHeatingCollectorAngle = "Vertical" Then
                intCollectorAngleCode = 5
            End If

            ' Overshading maps to 1 to 4, from none to heavy. The same four labels are used for
            ' the PV arrays below.
            If objData.SolarHeatingShading = "None or very little" Then
                intCollectorShadingCode = 1
            ElseIf objData.SolarHeatingShading = "Modest" Then
                intCollectorShadingCode = 2
            ElseIf objData.SolarHeatingShading = "Significant" Then
                intCollectorShadingCode = 3
            ElseIf objData.SolarHeatingShading = "Heavy" Then
                intCollectorShadingCode = 4
            End If

            ' The mains-pump flag is the inverse of SolarHeatingHeatPumpPresent, and the combined
            ' cylinder flag is true only for the "Combined cylinder" storage type.
            fSolarPumpMains = Not objData.SolarHeatingHeatPumpPresent
            fSolarCombinedCylinder = objData.SolarHeatingStorageVolumeType = "Combined cylinder"
        End If

        ' Air conditioning control maps to 1 or 2, and an unlisted control type leaves 0.
        If objData.ACControlType = "On/off control" Then
            intCoolingControlCode = 1
        ElseIf objData.ACControlType = "Variable speed compressor" Then
            intCoolingControlCode = 2
        End If

        ' Community heating
        If IsMH_Community(objData.PrimaryHeatingType) Then
            ' Community main heating gets 3 when its hot water also comes from the community
            ' scheme, and 1 otherwise. Individual main heating leaves 0.
            If IsWH_FromCommunityScheme(objData.HotWaterHeatingType) Then
                intCommunityHeatingCode = 3
            Else
                intCommunityHeatingCode = 1
            End If
        End If

        ' A community hot-water-only supply is coded 2; otherwise the code stays 0.
        If IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then intCommunityWaterHeatingCode = 2

        If IsMH_Community(objData.PrimaryHeatingType) Then
            ' Calculated and unknown loss factors give 5 and 6. A factor picked from the list maps
            ' each of the four full descriptions to 1 to 4, so any wording change in the list text
            ' breaks the match.
            If objData.MainsDistributionLossFactorSource = DistributionLossSource_Calculated Then
                intMainsDistributionCode = 5
            ElseIf objData.MainsDistributionLossFactorSource = DistributionLossSource_Unknown Then
                intMainsDistributionCode = 6
            ElseIf objData.MainsDistributionLossFactorSource = DistributionLossSource_List Then
                If objData.MainsDistributionType = "Mains piping system installed in 1990 or earlier, not pre-insulated medium or high temperature distribution (120-140C), full flow system" Then
                    intMainsDistributionCode = 1
                ElseIf objData.MainsDistributionType = "Pre-insulated mains piping system installed in 1990 or earlier, low temperature distribution (100C or below), full flow system" Then
                    intMainsDistributionCode = 2
                ElseIf objData.MainsDistributionType = "Modern higher temperature system (up to 120C), using pre-insulated mains installed in 1991 or later, variable flow system" Then
                    intMainsDistributionCode = 3
                ElseIf objData.MainsDistributionType = "Modern pre-insulated piping system operating at 100C or below, full control system installed in 1991 or later, variable flow system" Then
                    intMainsDistributionCode = 4
                End If
            End If
        End If

        If IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then
            ' For DHW-only schemes a known loss factor takes precedence (5); otherwise the same
            ' four descriptions map to 1 to 4.
            If objData.DHWonlyMainsDistributionLossFactorKnown Then
                intDHWMainsDistributionCode = 5
            ElseIf objData.DHWonlyMainsDistributionType = "Mains piping system installed in 1990 or earlier, not pre-insulated medium or high temperature distribution (120-140C), full flow system" Then
                intDHWMainsDistributionCode = 1
            ElseIf objData.DHWonlyMainsDistributionType = "Pre-insulated mains piping system installed in 1990 or earlier, low temperature distribution (100C or below), full flow system" Then
                intDHWMainsDistributionCode = 2
            ElseIf objData.DHWonlyMainsDistributionType = "Modern higher temperature system (up to 120C), using pre-insulated mains installed in 1991 or later, variable flow system" Then
                intDHWMainsDistributionCode = 3
            ElseIf objData.DHWonlyMainsDistributionType = "Modern pre-insulated piping system operating at 100C or below, full control system installed in 1991 or later, variable flow system" Then
                intDHWMainsDistributionCode = 4
            End If
        End If

        ' Exactly one of the two cylinder flags follows CylinderPresent, depending on whether the
        ' community supply is hot-water only or full heating. The hot-water-only case is tested
        ' first.
        If IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then
            fCommunityHeatingCylinder = False
            fDHWOnlyCylinder = objData.CylinderPresent
        ElseIf IsMH_Community(objData.PrimaryHeatingType) Then
            fCommunityHeatingCylinder = objData.CylinderPresent
            fDHWOnlyCylinder = False
        End If

        ' Charging counts as linked when the community control text contains the linked-charging
        ' phrase.
        If IsMH_Community(objData.PrimaryHeatingType) Then fCommunityChargingLinked = Contains(objData.CommunityHeatingControlType, "Charging system linked to use of community heating")

        ' For DHW-only schemes, charging counts as linked when DHWOnlyCharging equals "Charging
        ' linked to use"; otherwise the flag stays False.
        If IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then fDHWChargingLinked = objData.DHWOnlyCharging = "Charging linked to use"

        ' Cooling
        If objData.ACEERKnown Then
            ' A known EER makes the cooling data source 2; otherwise it is 3. The same flag later
            ' chooses between writing the EER and writing the energy class.
            intCoolingDataSourceCode = 2
        Else
            intCoolingDataSourceCode = 3
        End If

        ' An unknown energy label class is written as "ND"; any other class passes through
        ' unchanged.
        If objData.ACEnergyLabelClass = DistributionLossSource_Unknown Then
            strCoolingClass = "ND"
        Else
            strCoolingClass = objData.ACEnergyLabelClass
        End If

        ' Split and multi-split systems share code 1, packaged systems are 2, and anything else is
        ' 0.
        If objData.ACSystemType = "Split system" Or objData.ACSystemType = "Multi-split system" Then
            intCoolingSystemTypeCode = 1
        ElseIf objData.ACSystemType = "Packaged system" Then
            intCoolingSystemTypeCode = 2
        End If

        ' Photovoltaics
        If objRdData.PVPresent Then
            ' Each PV array gets its own orientation text: "ND" for horizontal, or the table code
            ' less one, so a stored 7 becomes "6". All three blocks here are gated by
            ' objRdData.PVPresent.
            If objRdData.PVAngle = "Horizontal" Then
                strPVOrientation = "ND"
            Else
                strTableName = "991 RdSAP2009-SAP_Orientation"
                strFieldName = "OrientationCode"
                strCriteria = "Orientation = " & sqlText(objRdData.PVOrientation)

                If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                    strPVOrientation = Trim(Str(NullToInt(objResult, 0) - 1))
                End If
            End If
        End If

        ' The second and third arrays repeat the lookup with their own angle and orientation
        ' fields, reusing the shared lookup variables.
        If objRdData.PVPresent Then
            If objRdData.PVAngle2 = "Horizontal" Then
                strPVOrientation2 = "ND"
            Else
                strTableName = "991 RdSAP2009-SAP_Orientation"
                strFieldName = "OrientationCode"
                strCriteria = "Orientation = " & sqlText(objRdData.PVOrientation2)

                If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                    strPVOrientation2 = Trim(Str(NullToInt(objResult, 0) - 1))
                End If
            End If
        End If

        If objRdData.PVPresent Then
            If objRdData.PVAngle3 = "Horizontal" Then
                strPVOrientation3 = "ND"
            Else
                strTableName = "991 RdSAP2009-SAP_Orientation"
                strFieldName = "OrientationCode"
                strCriteria = "Orientation = " & sqlText(objRdData.PVOrientation3)

                If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                    strPVOrientation3 = Trim(Str(NullToInt(objResult, 0) - 1))
                End If
            End If
        End If

        ' The PV panel tied to flue gas heat recovery keeps its orientation as an integer, shifted
        ' down by one like the others.
        If objData.FGHRSPVPresent1 Then
            strTableName = "991 RdSAP2009-SAP_Orientation"
            strFieldName = "OrientationCode"
            strCriteria = "Orientation = " & sqlText(objData.FGHRSPVOrientation1)

            If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                intFGHRSPVOrientationCode1 = NullToInt(objResult, 0) - 1
            End If
        End If

        ' The PV pitch codes use the same five labels as the solar collector. The first array is
        ' gated by objRdData.PVPresent, and the second and third by the matching flags on objData.
        If objRdData.PVPresent Then
            If objRdData.PVAngle = "Horizontal" Then
                intPVAngleCode = 1
            ElseIf objRdData.PVAngle = "30 degrees" Then
                intPVAngleCode = 2
            ElseIf objRdData.PVAngle = "45 degrees" Then
                intPVAngleCode = 3
            ElseIf objRdData.PVAngle = "60 degrees" Then
                intPVAngleCode = 4
            ElseIf objRdData.PVAngle = "Vertical" Then
                intPVAngleCode = 5
            End If
        End If

        ' Pitch for the second array, mapped only when objData.PVPresent2 is set.
        If objData.PVPresent2 Then
            If objData.PVAngle2 = "Horizontal" Then
                intPVAngleCode2 = 1
            ElseIf objData.PVAngle2 = "30 degrees" Then
                intPVAngleCode2 = 2
            ElseIf objData.PVAngle2 = "45 degrees" Then
                intPVAngleCode2 = 3
            ElseIf objData.PVAngle2 = "60 degrees" Then
                intPVAngleCode2 = 4
            ElseIf objData.PVAngle2 = "Vertical" Then
                intPVAngleCode2 = 5
            End If
        End If

        If objData.PVPresent3 Then
            If objData.PVAngle3 = "Horizontal" Then
                intPVAngleCode3 = 1
            ElseIf objData.PVAngle3 = "30 degrees" Then
                intPVAngleCode3 = 2
            ElseIf objData.PVAngle3 = "45 degrees" Then
                intPVAngleCode3 = 3
            ElseIf objData.PVAngle3 = "60 degrees" Then
                intPVAngleCode3 = 4
            ElseIf objData.PVAngle3 = "Vertical" Then
                intPVAngleCode3 = 5
            End If
        End If

        If objData.FGHRSPVPresent1 Then
            If objData.FGHRSPVAngle1 = "Horizontal" Then
                intFGHRSPVAngleCode1 = 1
            ElseIf objData.FGHRSPVAngle1 = "30 degrees" Then
                intFGHRSPVAngleCode1 = 2
            ElseIf objData.FGHRSPVAngle1 = "45 degrees" Then
                intFGHRSPVAngleCode1 = 3
            ElseIf objData.FGHRSPVAngle1 = "60 degrees" Then
                intFGHRSPVAngleCode1 = 4
            ElseIf objData.FGHRSPVAngle1 = "Vertical" Then
                intFGHRSPVAngleCode1 = 5
            End If
        End If

        ' The PV overshading codes map the four shading labels to 1 to 4 for each array; unmatched
        ' text leaves 0.
        If objRdData.PVPresent Then
            If objRdData.PVShading = "None or very little" Then
                intPVShadingCode = 1
            ElseIf objRdData.PVShading = "Modest" Then
                intPVShadingCode = 2
            ElseIf objRdData.PVShading = "Significant" Then
                intPVShadingCode = 3
            ElseIf objRdData.PVShading = "Heavy" Then
                intPVShadingCode = 4
            End If
        End If

        If objRdData.PVPresent Then
            If objRdData.PVShading2 = "None or very little" Then
                intPVShadingCode2 = 1
            ElseIf objRdData.PVShading2 = "Modest" Then
                intPVShadingCode2 = 2
            ElseIf objRdData.PVShading2 = "Significant" Then
                intPVShadingCode2 = 3
            ElseIf objRdData.PVShading2 = "Heavy" Then
                intPVShadingCode2 = 4
            End If
        End If

        If objRdData.PVPresent Then
            If objRdData.PVShading3 = "None or very little" Then
                intPVShadingCode3 = 1
            ElseIf objRdData.PVShading3 = "Modest" Then
                intPVShadingCode3 = 2
            ElseIf objRdData.PVShading3 = "Significant" Then
                intPVShadingCode3 = 3
            ElseIf objRdData.PVShading3 = "Heavy" Then
                intPVShadingCode3 = 4
            End If
        End If

        If objData.FGHRSPVPresent1 Then
            If objData.FGHRSPVShading1 = "None or very little" Then
                intFGHRSPVShadingCode1 = 1
            ElseIf objData.FGHRSPVShading1 = "Modest" Then
                intFGHRSPVShadingCode1 = 2
            ElseIf objData.FGHRSPVShading1 = "Significant" Then
                intFGHRSPVShadingCode1 = 3
            ElseIf objData.FGHRSPVShading1 = "Heavy" Then
                intFGHRSPVShadingCode1 = 4
            End If
        End If

        ' Wind turbine terrain
        If objData.MWT_TerrainType = "Dense Urban" Then
            ' Wind turbine terrain maps to 1 to 3; unmatched text leaves 0, and that value is
            ' still written as Wind-Turbines-Terrain-Type.
            intTerrainTypeCode = 1
        ElseIf objData.MWT_TerrainType = "Low Rise Urban/Suburban" Then
            intTerrainTypeCode = 2
        ElseIf objData.MWT_TerrainType = "Rural" Then
            intTerrainTypeCode = 3
        End If

        ' Electricity tariff
        If objData.ElectricityTariff = Tariff_Standard Then
            ' Standard, 7-hour, 10-hour and 24-hour tariffs map to 1 to 4; any other tariff leaves
            ' 0.
            intTariffCode = 1
        ElseIf objData.ElectricityTariff = "7-Hour" Then
            intTariffCode = 2
        ElseIf objData.ElectricityTariff = "10-Hour" Then
            intTariffCode = 3
        ElseIf objData.ElectricityTariff = "24-Hour" Then
            intTariffCode = 4
        End If

        ' Current emissions in kilograms are divided by the floor area and passed to RoundUp with
        ' zero decimals. Example: 3120 kg over 78 m² gives 40 before rounding.
        dblCO2PerFA = RoundUp(objEnergyUse.Current_CO2EmissionsKG / dblArea, 0)

        ' Main heating system details
        If IsBoilerEfficiencySourceDatabase(objData.BoilerSelect) Then
            ' For database boilers GetBoilerDatabaseTableName picks the product table, and a
            ' matching row must exist before any flag is set. The flags then depend only on the
            ' kind of source; the only value read from the row is HWVessel, for heat pumps.
            strTableName = GetBoilerDatabaseTableName(objData.BoilerSelect)
            strCriteria = "BoilerCode = " & objData.BoilerCode

            ' dr is declared outside this method. sqlCloseDR runs only inside the success branch,
            ' so the reader is released before the later lookups reuse dr.
            If sqlOpenDR(dr, strTableName, Nothing, strCriteria, Nothing, 0, 1) Then
                If objData.BoilerSelect = BOILER_SOURCE_DATABASE_GAS Then
                    fGasOilBoiler = True
                    fCondensing = True
                ElseIf objData.BoilerSelect = BOILER_SOURCE_DATABASE_COOKER Then
                    fGasOilBoiler = True
                    fCondensing = True
                ElseIf objData.BoilerSelect = BOILER_SOURCE_DATABASE_SOLID_FUEL Then
                    fGasOilBoiler = False
                    fCondensing = True
                ElseIf objData.BoilerSelect = BOILER_SOURCE_DATABASE_COGEN Then
                    fGasOilBoiler = False
                    fCondensing = True
                ElseIf objData.BoilerSelect = BOILER_SOURCE_DATABASE_HEAT_PUMP Then
                    fGasOilBoiler = False
                    fCondensing = False
                    fFlue = False
                    fFanAssisted = False
                    ' Heat pumps take the hot water vessel from the product row, and count as
                    ' having an emitter unless the emitter type is a warm air system.
                    strHWVessel = CStr(dr("HWVessel"))
                    fEmitter = Not objData.EmitterType = "Warm air system"
                End If
                sqlCloseDR(dr)
            End If
        Else
            strTableName = "991 RdSAP2009-SAP_HeatingSystems"
            strCriteria = "HeatingCode = " & objData.HeatingCodePrimary

            If sqlOpenDR(dr, strTableName, Nothing, strCriteria, Nothing, 0, 1) Then
                ' Non-database systems read their flags from the heating systems row. A
                ' HETASEfficiency above zero sets fHETAS, and the system is treated as condensing
                ' when the row is condensing, an electric boiler, a solid fuel boiler or a range
                ' cooker.
                fElectricBoiler = CBool(dr("ElectricBoiler"))
                fHETAS = dr("HETASEfficiency") > 0
                fEmitter = CBool(dr("EmitterType"))
                fCondensing = CBool(dr("Condensing") Or dr("ElectricBoiler") Or dr("SolidFuelBoiler") Or IsMH_RangeCooker(CStr(dr("BoilerType"))))
                fFlue = CBool(dr("Flue"))
                fFanAssisted = CBool(dr("AutoFanAssisted") Or dr("FanAssisted"))
                fGasOilBoiler = CBool(dr("GasOilBoiler"))
                sqlCloseDR(dr)
            End If

            ' Group 2 systems are always treated as condensing, even when the heating row says
            ' otherwise or no row was found.
            If Not fCondensing And objData.PrimaryHeatingGroup = 2 Then fCondensing = True
        End If

        ' Only heating groups 1 and 2 count as boiler groups.
        fBoilerGroup = objData.PrimaryHeatingGroup = 1 Or objData.PrimaryHeatingGroup = 2

        ' A control that already includes delayed start makes delayed start available. Otherwise
        ' the controls table is asked whether the same control with the " (delayed start)" suffix
        ' exists in this heating group; for example "Programmer and room thermostat" in group 1 is
        ' looked up as "Programmer and room thermostat (delayed start)".
        If Contains(objData.HeatingSystemControlType, "(delayed start)") Then
            fDelayedStartAvailable = True
        Else
            strTableName = "991 RdSAP2009-SAP_HeatingSystemControls"
            ' Group is bracketed because it is an SQL keyword; the group number is joined as a
            ' plain number.
            strCriteria = "ControlType = " & sqlText(objData.HeatingSystemControlType & " (delayed start)") & " AND [Group] = " & objData.PrimaryHeatingGroup
            fDelayedStartAvailable = sqlHasRecords(strTableName, strCriteria)
        End If

        ' Characteristics of the second system are gathered only for two individual systems.
        If IsMH_Individual(objData.PrimaryHeatingType) And IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            ' Unlike the burner lookup, this table choice also covers the cogeneration and heat
            ' pump product tables.
            If IsBoilerEfficiencySourceDatabase(objData.BoilerSelect2) Then
                If objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_GAS Then
                    strTableName = "991 RdSAP2009-Product_MH_GasOil"
                ElseIf objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_SOLID_FUEL Then
                    strTableName = "991 RdSAP2009-Product_MH_SolidFuel"
                ElseIf objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_COOKER Then
                    strTableName = "991 RdSAP2009-Product_MH_Cooker"
                ElseIf objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_COGEN Then
                    strTableName = "991 RdSAP2009-Product_MH_Cogen"
                ElseIf objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_HEAT_PUMP Then
                    strTableName = "991 RdSAP2009-Product_MH_HeatPump"
                End If

                strCriteria = "BoilerCode = " & objData.BoilerCode2

                ' As for the first system, the flags depend on BoilerSelect2 once a matching row
                ' exists. Heat pumps also clear the flue and fan-assisted flags, but read no row
                ' fields here.
                If sqlOpenDR(dr, strTableName, Nothing, strCriteria, Nothing, 0, 1) Then
                    If objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_GAS Then
                        fGasOilBoiler2 = True
                        fCondensing2 = True
                    ElseIf objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_COOKER Then
                        fGasOilBoiler2 = True
                        fCondensing2 = True
                    ElseIf objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_SOLID_FUEL Then
                        fGasOilBoiler2 = False
                        fCondensing2 = True
                    ElseIf objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_COGEN Then
                        fGasOilBoiler2 = False
                        fCondensing2 = True
                    ElseIf objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_HEAT_PUMP Then
                        fGasOilBoiler2 = False
                        fCondensing2 = False
                        fFlue2 = False
                        fFanAssisted2 = False
                    End If
                    sqlCloseDR(dr)
                End If
            Else
                strTableName = "991 RdSAP2009-SAP_HeatingSystems"
                strCriteria = "HeatingCode = " & objData.HeatingCodePrimary2

                If sqlOpenDR(dr, strTableName, Nothing, strCriteria, Nothing, 0, 1) Then
                    fElectricBoiler2 = CBool(dr("ElectricBoiler"))
                    fHETAS2 = dr("HETASEfficiency") > 0
                    fEmitter2 = CBool(dr("EmitterType"))
                    fCondensing2 = CBool(dr("Condensing") Or dr("ElectricBoiler") Or dr("SolidFuelBoiler") Or IsMH_RangeCooker(CStr(dr("BoilerType"))))
                    fFlue2 = CBool(dr("Flue"))
                    fFanAssisted2 = CBool(dr("AutoFanAssisted") Or dr("FanAssisted"))
                    fGasOilBoiler2 = CBool(dr("GasOilBoiler"))
                    sqlCloseDR(dr)
                End If

                If Not fCondensing2 And objData.PrimaryHeatingGroup2 = 2 Then fCondensing2 = True
            End If

            ' The second system's boiler group and delayed-start availability follow the same
            ' rules as the first, using PrimaryHeatingGroup2 and HeatingSystemControlType2.
            fBoilerGroup2 = objData.PrimaryHeatingGroup2 = 1 Or objData.PrimaryHeatingGroup2 = 2

            ' A control that already carries the delayed-start suffix needs no table check;
            ' otherwise the controls table is queried as for the first system.
            If Contains(objData.HeatingSystemControlType2, "(delayed start)") Then
                fDelayedStartAvailable2 = True
            Else
                strTableName = "991 RdSAP2009-SAP_HeatingSystemControls"
                strCriteria = "ControlType = " & sqlText(objData.HeatingSystemControlType2 & " (delayed start)") & " AND [Group] = " & objData.PrimaryHeatingGroup2
                fDelayedStartAvailable2 = sqlHasRecords(strTableName, strCriteria)
            End If
        End If

        Finally
            ' Runs whether or not a lookup threw, so the connection is always released before the
            ' writing phase begins.
            sqlCloseConnection()
        End Try

#End Region

#Region "XML Declaration"

        ' Set xml file encoding information
        objXmlWriterSettings.Encoding = Encoding.UTF8
        ' The output is UTF-8 with an XML declaration and indented elements.
        objXmlWriterSettings.OmitXmlDeclaration = False
        objXmlWriterSettings.Indent = True

#End Region

#Region "Create Output File"

        ' Create comes before the Try, so the Finally that closes the writer runs only once a
        ' writer actually exists.
        objXmlWriter = XmlWriter.Create(strFileName, objXmlWriterSettings)
        Try

        ' xml comment added at start of document
        objXmlWriter.WriteComment(objProject.UPRN)

        ' strCSPrefix and strCSNameSpace are reused for several namespaces in turn. Each time
        ' strCSNameSpace changes, it is followed by LookupPrefix, so the prefix matches the
        ' namespace being written.
        Dim strCSPrefix As String, strCSNameSpace As String

        ' open main schema section
        If objData.Region = "England and Wales" Then
            ' The root element puts the regional namespace in place as the default namespace, and
            ' the xmlns attributes bind the prefixes used below. LookupPrefix later relies on
            ' exactly these bindings, so a namespace used below but not bound here would get no
            ' prefix.
            objXmlWriter.WriteStartElement(Nothing, "ConditionReportCreateRequest_1", "http://www.epcregister.com")
            objXmlWriter.WriteAttributeString("xmlns", "xsi", Nothing, "http://www.w3.org/2001/XMLSchema-instance")
            objXmlWriter.WriteAttributeString("xsi", "schemaLocation", Nothing, "http://www.epcregister.com https://www.epcregister.com/RequestServices/xsd/Messages/ConditionReportCreateRequest_1.xsd")
            objXmlWriter.WriteAttributeString("xmlns", "HIP", Nothing, "DCLG-HIP")
            objXmlWriter.WriteAttributeString("xmlns", "SAP", Nothing, "DCLG-SAP")
            objXmlWriter.WriteAttributeString("xmlns", "SAP09", Nothing, "DCLG-SAP09")
            objXmlWriter.WriteAttributeString("xmlns", "CS", Nothing, "DCLG-HIP/CommonStructures")

            strCurrency = "GBP"

            strCSNameSpace = "http://www.epcregister.com"
            objXmlWriter.WriteStartElement("Identification", strCSNameSpace)

        ElseIf objData.Region = "Scotland" Then
            ' Scotland binds a different set of prefixes. Its SAP05 namespace takes the place that
            ' DCLG-SAP has in the other regions, and no SAP09 binding is declared.
            objXmlWriter.WriteStartElement(Nothing, "ConditionReportCreateRequest_1", "http://www.est.org.uk/epc/lodgement")
            objXmlWriter.WriteAttributeString("xmlns", "xsi", Nothing, "http://www.w3.org/2001/XMLSchema-instance")
            objXmlWriter.WriteAttributeString("xsi", "schemaLocation", Nothing, "http://www.est.org.uk/epc/lodgement http://epcuat.est.org.uk:8081/epc/schemas/ScotlandEPC/v15/Messages/ConditionReportCreateRequest_1.xsd")
            objXmlWriter.WriteAttributeString("xmlns", "HIP", Nothing, "http://www.est.org.uk/epc/lodgement/estV20/DCLG-HIP")
            objXmlWriter.WriteAttributeString("xmlns", "pfdt", Nothing, "http://www.est.org.uk/epc/lodgement/estV20/DCLG-HIP/BaseDataTypes")
            objXmlWriter.WriteAttributeString("xmlns", "CS", Nothing, "http://www.est.org.uk/epc/lodgement/estV20/DCLG-HIP/CommonStructures")
            objXmlWriter.WriteAttributeString("xmlns", "ERR", Nothing, "http://www.est.org.uk/epc/lodgement/estV20/DCLG-HIP/Exceptions")
            objXmlWriter.WriteAttributeString("xmlns", "SAP05", Nothing, "http://www.est.org.uk/epc/lodgement/estV20/DCLG-SAP05")
            objXmlWriter.WriteAttributeString("xmlns", "bdt", Nothing, "http://www.est.org.uk/epc/lodgement/estV20/DCLG-SAP05/BaseDataTypes")

            strCurrency = "GBP"

            strCSNameSpace = "http://www.est.org.uk/epc/lodgement"
            objXmlWriter.WriteStartElement("Identification", strCSNameSpace)

        ElseIf objData.Region = "Northern Ireland" Then
            ' Northern Ireland declares the same prefixes as England and Wales, under its own
            ' register namespace.
            objXmlWriter.WriteStartElement(Nothing, "ConditionReportCreateRequest_1", "http://www.epbniregister.com")
            objXmlWriter.WriteAttributeString("xmlns", "xsi", Nothing, "http://www.w3.org/2001/XMLSchema-instance")
            objXmlWriter.WriteAttributeString("xsi", "schemaLocation", Nothing, "http://www.epbniregister.com https://www.epbniregister.com/RequestServices/xsd/Messages/ConditionReportCreateRequest_1.xsd")
            objXmlWriter.WriteAttributeString("xmlns", "HIP", Nothing, "DCLG-HIP")
            objXmlWriter.WriteAttributeString("xmlns", "SAP", Nothing, "DCLG-SAP")
            objXmlWriter.WriteAttributeString("xmlns", "SAP09", Nothing, "DCLG-SAP09")
            objXmlWriter.WriteAttributeString("xmlns", "CS", Nothing, "DCLG-HIP/CommonStructures")

            strCurrency = "GBP"

            strCSNameSpace = "http://www.epbniregister.com"
            objXmlWriter.WriteStartElement("Identification", strCSNameSpace)

        End If

        ' The children of Identification belong to the CommonStructures namespace, which the root
        ' bound to the CS prefix; Scotland uses its own CommonStructures URI.
        If objData.Region = "Scotland" Then
            strCSNameSpace = "http://www.est.org.uk/epc/lodgement/estV20/DCLG-HIP/CommonStructures"
        Else
            strCSNameSpace = "DCLG-HIP/CommonStructures"
        End If

        ' The CS prefix is resolved from the root's bindings so that WriteStartElementString can
        ' qualify each child.
        strCSPrefix = objXmlWriter.LookupPrefix(strCSNameSpace)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "ServiceName", "CreateReport")
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Operation", "Create")

        ' TransactionDetails is opened with only a namespace. The writer supplies the bound prefix
        ' itself, and the matching WriteEndElement closes it after the four identifiers.
        objXmlWriter.WriteStartElement("TransactionDetails", strCSNameSpace)
        ' The originator and recipient identifiers are fixed literals, and TransactionID carries
        ' the literal text "string".
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "OriginatingID", "JalroVel Ltd")
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "RecipientID", "Landmark")
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Timestamp", FormattedDate)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "TransactionID", "string")
        objXmlWriter.WriteEndElement()
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "TermsAndConditions", "Y")
        objXmlWriter.WriteEndElement() ' close identification

        ' Configuration is opened with no namespace argument; its two children are then qualified
        ' with the CommonStructures prefix again.
        strCSNameSpace = Nothing
        objXmlWriter.WriteStartElement("Configuration", strCSNameSpace)

        If objData.Region = "Scotland" Then
            strCSNameSpace = "http://www.est.org.uk/epc/lodgement/estV20/DCLG-HIP/CommonStructures"
        Else
            strCSNameSpace = "DCLG-HIP/CommonStructures"
        End If

        ' The prefix is looked up again because strCSNameSpace was cleared for the Configuration
        ' element just above.
        strCSPrefix = objXmlWriter.LookupPrefix(strCSNameSpace)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "StopOnFirstError", "No")
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "ReasonForChange", "N/A")

        objXmlWriter.WriteEndElement() ' close configuration

        ' sets xml namespace based on region
        If objData.Region = "Scotland" Then
            strCSNameSpace = "http://www.est.org.uk/epc/lodgement"
        ElseIf objData.Region = "Northern Ireland" Then
            strCSNameSpace = "http://www.epbniregister.com"
        Else
            strCSNameSpace = "http://www.epcregister.com"
        End If

        ' Content and EPC-Data share the regional default namespace chosen here.
        objXmlWriter.WriteStartElement("Content", strCSNameSpace)

        ' open report section
        objXmlWriter.WriteStartElement("EPC-Data", strCSNameSpace)

#End Region

#Region "Populate XML File with Data"

        ' Report-level elements use the SAP namespace, which is the SAP05 namespace in Scotland,
        ' together with its bound prefix.
        Dim strSAPNameSpace As String
        If objData.Region = "Scotland" Then
            strSAPNameSpace = "http://www.est.org.uk/epc/lodgement/estV20/DCLG-SAP05"
        Else
            strSAPNameSpace = "DCLG-SAP"
        End If
        Dim strSAPprefix As String = objXmlWriter.LookupPrefix(strSAPNameSpace)

        If objData.Region = "Scotland" Then
            strCSNameSpace = "http://www.est.org.uk/epc/lodgement/estV20/DCLG-HIP"
        Else
            strCSNameSpace = "DCLG-HIP"
        End If

        ' From here on, strCSNameSpace and strCSPrefix refer to the HIP namespace, which is used
        ' for addresses, summaries and all of SAP-Data.
        strCSPrefix = objXmlWriter.LookupPrefix(strCSNameSpace)

        ' SAP-Version and Calculation-Software-Version are fixed literals; BEDF-Revision-Number is
        ' the product database version read at the start.
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "SAP-Version", "9.91")
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "BEDF-Revision-Number", CurrentProductVersion)
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Calculation-Software-Name", "Lifespan RdSAP 2009")
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Calculation-Software-Version", "9.91")

        objXmlWriter.WriteStartElement(strSAPprefix, "Report-Header", strSAPNameSpace)

        ' All three report dates are written from objData.SurveyDate, whereas the RRN was
        ' generated from objRdData.SurveyDate.
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "RRN", rrn)
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Inspection-Date", FormatDateXML(objData.SurveyDate))
        ' Report-Type is always 2 in this export.
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Report-Type", 2)
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Completion-Date", FormatDateXML(objData.SurveyDate))
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Registration-Date", FormatDateXML(objData.SurveyDate))
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Status", "entered")
        ' The language code chosen at the start is written here: 2 for Welsh, 1 otherwise.
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Language-Code", intLanguageCode)

        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Restricted-Access", "0")
        ' TransactionType converts the stored transaction type into the value written to the
        ' register.
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Transaction-Type", TransactionType(objRdData.TransactionType))

        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Seller-Commission-Report", "Y")

        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Property-Type", intPropertyTypeCode)

        ' The scheme details come from objSD and the inspector's own details from objUD.
        objXmlWriter.WriteStartElement(strSAPprefix, "Home-Inspector", strSAPNameSpace)
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Scheme-Name", objSD.SchemeName)
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Scheme-Web-Site", objSD.Website)
        objXmlWriter.WriteStartElement(strSAPprefix, "Identification-Number", strSAPNameSpace)
        ' Scotland identifies the inspector by a membership number taken from a separate field.
        ' The other regions use a certificate number.
        If objData.Region = "Scotland" Then
            WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Membership-Number", objUD.CertificateNumberScotland)
        Else
            WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Certificate-Number", objUD.CertificateNumber)
        End If
        objXmlWriter.WriteEndElement() ' Close Identification-Number
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Name", String.Format("{0} {1}", objUD.FirstName, objUD.LastName))
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Notify-Lodgement", "Y")
        ' The contact address lines are qualified with the HIP prefix, although their parent
        ' Contact-Address is in the SAP namespace.
        objXmlWriter.WriteStartElement(strSAPprefix, "Contact-Address", strSAPNameSpace)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Address-Line-1", objUD.Address1)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Address-Line-2", objUD.Address2)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Post-Town", objUD.Town)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Postcode", objUD.Postcode)
        objXmlWriter.WriteEndElement() ' Close contact-address

        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Web-Site", objUD.Website)
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "E-Mail", objUD.Email)
        ' Fax is the only optional inspector field. Web-Site, E-Mail, Telephone and Company-Name
        ' are written even when empty.
        If Not String.IsNullOrEmpty(objUD.Fax) Then WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Fax", objUD.Fax)
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Telephone", objUD.Telephone)
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Company-Name", objUD.CompanyName)

        objXmlWriter.WriteEndElement() ' Close Home-Inspector

        ' The property Address element takes its prefix from the HIP namespace binding.
        objXmlWriter.WriteStartElement(strSAPprefix, "Property", strSAPNameSpace)
        objXmlWriter.WriteStartElement("Address", strCSNameSpace)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Address-Line-1", objProject.Address1)
        ' Address-Line-2 and Address-Line-3 are optional. The project's Town fills Address-Line-3,
        ' and County is written as Post-Town.
        If Not String.IsNullOrEmpty(objProject.Address2) Then WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Address-Line-2", objProject.Address2)
        If Not String.IsNullOrEmpty(objProject.Town) Then WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Address-Line-3", objProject.Town)
        ' County is written as Post-Town for every property.
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Post-Town", objProject.County)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Postcode", objProject.PostCode)
        objXmlWriter.WriteEndElement() ' Close Address
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "UPRN", objProject.UPRN)
        objXmlWriter.WriteEndElement() ' Close Property

        ' Region and country codes from the mapping phase go here; a failed mapping writes 0 or an
        ' empty value.
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Region-Code", intRegionCode)
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Country-Code", strCountryCode)

        ' The related party disclosure code found by text lookup is written here, or 0 when no
        ' match was found.
        objXmlWriter.WriteStartElement(strSAPprefix, "Related-Party-Disclosure", strSAPNameSpace)
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Related-Party-Disclosure-Number", intRPDcode)
        objXmlWriter.WriteEndElement() ' Close Related-Party-Disclosure

        objXmlWriter.WriteEndElement() ' Close Report-Header
        objXmlWriter.WriteStartElement(strSAPprefix, "Energy-Assessment", strSAPNameSpace)

        ' Property-Summary lists each building element with its description and two ratings, taken
        ' from objBanding.
        objXmlWriter.WriteStartElement("Property-Summary", strCSNameSpace)

        ' any wall element that contains system build in the description then a category A must be printed at the end of the report.
        For i As Integer = 0 To objBanding.RdWallsDescription.Length - 1
            ' Walls are written one element per index, and RdWallsCostRating and RdWallsCO2Rating
            ' are read at the same index, so both need at least as many entries as the
            ' descriptions. The System Build flag set here is used by the addenda test further
            ' down.
            If Contains(objBanding.RdWallsDescription(i), "System Build") Then fHasSystemBuild = True
            objXmlWriter.WriteStartElement("Wall", strCSNameSpace)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Description", objBanding.RdWallsDescription(i))
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Energy-Efficiency-Rating", objBanding.RdWallsCostRating(i))
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Environmental-Efficiency-Rating", objBanding.RdWallsCO2Rating(i))
            objXmlWriter.WriteEndElement() ' Close Wall
        Next

        ' Roofs follow the same parallel-array rule as walls. Unlike floors, roofs and walls are
        ' not checked for a missing array.
        For i As Integer = 0 To objBanding.RdRoofDescription.Length - 1
            objXmlWriter.WriteStartElement("Roof", strCSNameSpace)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Description", objBanding.RdRoofDescription(i))
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Energy-Efficiency-Rating", objBanding.RdRoofCostRating(i))
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Environmental-Efficiency-Rating", objBanding.RdRoofCO2Rating(i))
            objXmlWriter.WriteEndElement() ' Close Roof
        Next

        ' Floors may be absent, so the floor array is checked with IsNull before the loop.
        If Not IsNull(objBanding.RdFloorDescription) Then
            For i As Integer = 0 To objBanding.RdFloorDescription.Length - 1
                objXmlWriter.WriteStartElement("Floor", strCSNameSpace)
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Description", objBanding.RdFloorDescription(i))
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Energy-Efficiency-Rating", objBanding.RdFloorCostRating(i))
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Environmental-Efficiency-Rating", objBanding.RdFloorCO2Rating(i))
                objXmlWriter.WriteEndElement() ' Close Floor
            Next
        End If

        ' Windows, main heating, hot water, lighting and secondary heating are single elements,
        ' written only when their description is present.
        If Not objBanding.WindowsDescription = Nothing Then
            objXmlWriter.WriteStartElement("Window", strCSNameSpace)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Description", objBanding.WindowsDescription)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Energy-Efficiency-Rating", objBanding.WindowsCostRating)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Environmental-Efficiency-Rating", objBanding.WindowsCO2Rating)
            objXmlWriter.WriteEndElement() ' Close Window
        End If

        ' The first main heating summary is written when its description is present.
        If Not objBanding.MHDescription = Nothing Then
            objXmlWriter.WriteStartElement("Main-Heating", strCSNameSpace)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Description", objBanding.MHDescription)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Energy-Efficiency-Rating", objBanding.MHCostRating)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Environmental-Efficiency-Rating", objBanding.MHCO2Rating)
            objXmlWriter.WriteEndElement() ' Close Main-Heating
        End If

        ' A second Main-Heating element appears only when the banding produced a description for
        ' the second system.
        If Not objBanding.MHDescription2 = Nothing Then
            objXmlWriter.WriteStartElement("Main-Heating", strCSNameSpace)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Description", objBanding.MHDescription2)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Energy-Efficiency-Rating", objBanding.MHCostRating2)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Environmental-Efficiency-Rating", objBanding.MHCO2Rating2)
            objXmlWriter.WriteEndElement() ' Close Main-Heating
        End If

        ' Control descriptions are skipped when empty, when they say the system supplies hot water
        ' only, or when they are the "**Welsh Text**" marker.
        If Not objBanding.MHControlsDescription = Nothing And Not objBanding.MHControlsDescription = "Not relevant (supplies DHW only)" And Not objBanding.MHControlsDescription = "**Welsh Text**" Then
            objXmlWriter.WriteStartElement("Main-Heating-Controls", strCSNameSpace)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Description", objBanding.MHControlsDescription)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Energy-Efficiency-Rating", objBanding.MHControlsCostRating)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Environmental-Efficiency-Rating", objBanding.MHControlsCO2Rating)
            objXmlWriter.WriteEndElement() ' Close Main-Heating-Controls
        End If

        ' The second controls element follows the same skips and is also dropped when its text
        ' equals the first, so identical controls are not listed twice.
        If Not objBanding.MHControlsDescription2 = Nothing And Not objBanding.MHControlsDescription2 = "Not relevant (supplies DHW only)" And Not objBanding.MHControlsDescription2 = objBanding.MHControlsDescription And Not objBanding.MHControlsDescription2 = "**Welsh Text**" Then
            objXmlWriter.WriteStartElement("Main-Heating-Controls", strCSNameSpace)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Description", objBanding.MHControlsDescription2)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Energy-Efficiency-Rating", objBanding.MHControlsCostRating2)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Environmental-Efficiency-Rating", objBanding.MHControlsCO2Rating2)
            objXmlWriter.WriteEndElement() ' Close Main-Heating-Controls
        End If

        If Not objBanding.HWDescription = Nothing Then
            objXmlWriter.WriteStartElement("Hot-Water", strCSNameSpace)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Description", objBanding.HWDescription)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Energy-Efficiency-Rating", objBanding.HWCostRating)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Environmental-Efficiency-Rating", objBanding.HWCO2Rating)
            objXmlWriter.WriteEndElement() ' Close Hot-Water
        End If

        If Not objBanding.LightingDescription = Nothing Then
            objXmlWriter.WriteStartElement("Lighting", strCSNameSpace)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Description", objBanding.LightingDescription)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Energy-Efficiency-Rating", objBanding.LightingCostRating)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Environmental-Efficiency-Rating", objBanding.LightingCO2Rating)
            objXmlWriter.WriteEndElement() ' Close Lighting
        End If

        If Not objBanding.SHDescription = Nothing Then
            objXmlWriter.WriteStartElement("Secondary-Heating", strCSNameSpace)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Description", objBanding.SHDescription)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Energy-Efficiency-Rating", objBanding.SHCostRating)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Environmental-Efficiency-Rating", objBanding.SHCO2Rating)
            objXmlWriter.WriteEndElement() ' Close Secondary-Heating
        End If

        ' The cylinder flag is true unless the cylinder size is not applicable or the water
        ' heating type is None.
        If Not objRdData.CylinderSize = s_NA And Not objRdData.WaterHeatingType = "None" Then
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Has-Hot-Water-Cylinder", BooleanToTrueFalse(True))
        Else
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Has-Hot-Water-Cylinder", BooleanToTrueFalse(False))
        End If
        ' Only a separated conservatory with fixed heaters counts as heated.
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Has-Heated-Separate-Conservatory", BooleanToTrueFalse(objRdData.ConservatoryType = "Separated, Fixed Heaters"))
        ' Dwelling-Type is the ProperCase and translated text built in the mapping phase.
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Dwelling-Type", strDwelType)
        ' Convert.ToInt32 rounds halves to the even integer, so 72.5 gives 72, 73.5 gives 74 and
        ' 72.6 gives 73.
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Total-Floor-Area", Convert.ToInt32(dblArea))
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Has-Fixed-Air-Conditioning", BooleanToTrueFalse(objRdData.FixedAirConditioningPresent))

        objXmlWriter.WriteEndElement() ' Close Property-Summary

        objXmlWriter.WriteStartElement("Energy-Use", strCSNameSpace)

        ' The average rating depends only on the region; the current and potential values come
        ' from objIM and objEnergyUse.
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Energy-Rating-Average", GetAverageSapRating(objRdData.Region))
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Energy-Rating-Current", objIM.Current_SAPrating)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Energy-Rating-Potential", objIM.Potential_SAPrating)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Environmental-Impact-Current", objIM.Current_EIrating)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Environmental-Impact-Potential", objIM.Potential_EIrating)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Energy-Consumption-Current", objEnergyUse.Current_EnergyUse)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Energy-Consumption-Potential", objEnergyUse.Potential_EnergyUse)

        ' Values below 1 keep the leading zero and one decimal (0.43 gives "0.4"), and values from
        ' 1 to under 10 show one decimal (5.27 gives "5.3"). From 10 upward one decimal appears
        ' only when there is any fraction: 12.34 gives "12.3" and 12 gives "12", but 12.04 still
        ' gives "12.0".
        Dim strCurrentEI As String
        If objEnergyUse.Current_CO2Emissions < 1 Then
            strCurrentEI = objEnergyUse.Current_CO2Emissions.ToString("0.0")
        ElseIf objEnergyUse.Current_CO2Emissions < 10 Then
            strCurrentEI = objEnergyUse.Current_CO2Emissions.ToString("#.0")
        Else
            If objEnergyUse.Current_CO2Emissions - Int(objEnergyUse.Current_CO2Emissions) > 0 Then
                strCurrentEI = objEnergyUse.Current_CO2Emissions.ToString("#.0")
            Else
                strCurrentEI = objEnergyUse.Current_CO2Emissions.ToString("#")
            End If
        End If
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "CO2-Emissions-Current", strCurrentEI)

        ' Potential emissions use the same three formatting bands as current emissions.
        Dim strPotentialEI As String
        If objEnergyUse.Potential_CO2Emissions < 1 Then
            strPotentialEI = objEnergyUse.Potential_CO2Emissions.ToString("0.0")
        ElseIf objEnergyUse.Potential_CO2Emissions < 10 Then
            strPotentialEI = objEnergyUse.Potential_CO2Emissions.ToString("#.0")
        Else
            If objEnergyUse.Potential_CO2Emissions - Int(objEnergyUse.Potential_CO2Emissions) > 0 Then
                strPotentialEI = objEnergyUse.Potential_CO2Emissions.ToString("#.0")
            Else
                strPotentialEI = objEnergyUse.Potential_CO2Emissions.ToString("#")
            End If
        End If
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "CO2-Emissions-Potential", strPotentialEI)
        ' The per-floor-area figure computed in the mapping phase is written unformatted.
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "CO2-Emissions-Current-Per-Floor-Area", dblCO2PerFA)
        ' Each of the six cost elements carries the currency attribute set for the region.
        WriteStartElementWithAttributeString(objXmlWriter, strCSPrefix, strCSNameSpace, "Lighting-Cost-Current", objEnergyUse.Current_LightingCost, "currency", strCurrency)
        WriteStartElementWithAttributeString(objXmlWriter, strCSPrefix, strCSNameSpace, "Lighting-Cost-Potential", objEnergyUse.Potential_LightingCost, "currency", strCurrency)
        WriteStartElementWithAttributeString(objXmlWriter, strCSPrefix, strCSNameSpace, "Heating-Cost-Current", objEnergyUse.Current_HeatingCost, "currency", strCurrency)
        WriteStartElementWithAttributeString(objXmlWriter, strCSPrefix, strCSNameSpace, "Heating-Cost-Potential", objEnergyUse.Potential_HeatingCost, "currency", strCurrency)
        WriteStartElementWithAttributeString(objXmlWriter, strCSPrefix, strCSNameSpace, "Hot-Water-Cost-Current", objEnergyUse.Current_HWCost, "currency", strCurrency)
        WriteStartElementWithAttributeString(objXmlWriter, strCSPrefix, strCSNameSpace, "Hot-Water-Cost-Potential", objEnergyUse.Potential_HWCost, "currency", strCurrency)

        objXmlWriter.WriteEndElement() ' Close Energy-Use

        ' gdRec collects the suggested improvements marked for Green Deal finance, and nonGDRec
        ' collects the alternative improvements. Both are filled in the single pass over
        ' objRec.Recommendations.
        Dim gdRec As New List(Of CalcRecommendations)
        Dim nonGDRec As New List(Of CalcRecommendations)

        ' Suggested-Improvements
        If objRec.StatusCount(s_R) > 0 Then
            ' Northern Ireland reports are written without Green Deal codes on each measure.
            Dim fIncludeGDCode As Boolean = Not objRdData.Region = "Northern Ireland"
            objXmlWriter.WriteStartElement("Suggested-Improvements", strCSNameSpace)
            ' The counter restarts at 1 before each list, so suggested and alternative
            ' improvements are numbered independently.
            intRecommendationCounter = 1

            For Each objRecItem As CalcRecommendations In objRec.Recommendations

                ' Only status s_R items that are not alternative-cost items are written. Those
                ' with GDFinance "Yes" are also queued for the Green Deal package, in the same
                ' order.
                If objRecItem.Status = s_R And Not objRecItem.CostLevel = RecommendationCost.Alternative Then
                    WriteImprovementMeasure(objXmlWriter, strCSPrefix, strCSNameSpace, objRecItem.Status, intRecommendationCounter, objRecItem.CostLevel, objRecItem.Letter, objRecItem.RecNumber, objRecItem.CostSaving, objRecItem.IndicativeCost, objRecItem.SAPrating, objRecItem.EIrating, strCurrency, objRecItem.GDFinance, objRecItem.GDCategory, fIncludeGDCode)
                    If objRecItem.GDFinance = "Yes" Then gdRec.Add(objRecItem)
                End If

                ' Alternatives are gathered during the same loop. That loop only runs when
                ' StatusCount(s_R) is above zero, so alternatives alone produce no
                ' Alternative-Improvements element.
                If objRecItem.Status = s_Alt And objRecItem.CostLevel = RecommendationCost.Alternative Then nonGDRec.Add(objRecItem)

            Next
            objXmlWriter.WriteEndElement()

            ' Alternative-Improvements
            If nonGDRec.Count > 0 Then
                ' Alternatives are written in the order they were collected, numbered from 1
                ' again.
                objXmlWriter.WriteStartElement("Alternative-Improvements", strCSNameSpace)
                intRecommendationCounter = 1
                For Each objAltItem As CalcRecommendations In nonGDRec
                    WriteImprovementMeasure(objXmlWriter, strCSPrefix, strCSNameSpace, objAltItem.Status, intRecommendationCounter, objAltItem.CostLevel, objAltItem.Letter, objAltItem.RecNumber, objAltItem.CostSaving, objAltItem.IndicativeCost, objAltItem.SAPrating, objAltItem.EIrating, strCurrency, objAltItem.GDFinance, objAltItem.GDCategory, fIncludeGDCode)
                Next
                objXmlWriter.WriteEndElement()
            End If

            ' The Green Deal package is left out for Northern Ireland and when no suggested
            ' improvement is Green Deal financed.
            If Not objRdData.Region = "Northern Ireland" Then
                ' Green-Deal-Package
                If gdRec.Count > 0 Then
                    objXmlWriter.WriteStartElement("Green-Deal-Package", strCSNameSpace)
                    For Each objGDItem As CalcRecommendations In gdRec
                        objXmlWriter.WriteStartElement(strCSPrefix, "Green-Deal-Improvement", strCSNameSpace)
                        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Improvement-Type", objGDItem.Letter)
                        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Improvement-Number", objGDItem.RecNumber)
                        objXmlWriter.WriteEndElement()
                    Next
                    ' The package's savings totals come from objEnergyUse and are not summed from
                    ' the listed improvements.
                    WriteStartElementWithAttributeString(objXmlWriter, strCSPrefix, strCSNameSpace, "Electricity-Saving", objEnergyUse.GDCostSavingElectricity, "currency", strCurrency)
                    WriteStartElementWithAttributeString(objXmlWriter, strCSPrefix, strCSNameSpace, "Gas-Saving", objEnergyUse.GDCostSavingGas, "currency", strCurrency)
                    WriteStartElementWithAttributeString(objXmlWriter, strCSPrefix, strCSNameSpace, "Other-Fuel-Saving", objEnergyUse.GDCostSavingOther, "currency", strCurrency)
                    objXmlWriter.WriteEndElement()
                End If
            End If

        End If

        ' An index of 0 or more means at least one LZC code was appended; with -1,
        ' astrMeasurements is still Nothing and the element is omitted.
        If intNoofMeasurements >= 0 Then
            objXmlWriter.WriteStartElement("LZC-Energy-Sources", strCSNameSpace)
            ' The array is walked in append order, which follows the order of the tests in the
            ' mapping phase.
            For Each intSource As Integer In astrMeasurements
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "LZC-Energy-Source", intSource)
            Next
            objXmlWriter.WriteEndElement()
        End If

        ' The Renewable Heat Incentive block is written for every region except Northern Ireland.
        If Not objRdData.Region = "Northern Ireland" Then
            objXmlWriter.WriteStartElement("Renewable-Heat-Incentive", strCSNameSpace)

            ' Only projects whose SAPSystem is not SAP_SYSTEM_EXISTING get the extra
            ' RHI-New-Dwelling wrapper. The same test below closes it, so the two tests must stay
            ' in step.
            If objData.SAPSystem = SAP_SYSTEM_EXISTING Then
            Else
                objXmlWriter.WriteStartElement("RHI-New-Dwelling", strCSNameSpace)
            End If

            ' The existing-dwelling branch uses IsProjectTypeExisting. Its insulation impacts are
            ' written negated, and only when non-zero, so a loft-only figure of 350 appears as
            ' -350.
            If IsProjectTypeExisting(objData.SAPSystem) Then
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Space-Heating-Existing-Dwelling", objRHI.RHISpaceHeating)
                If Not objRHI.RHISpaceHeating_LoftOnly = 0 Then
                    WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Impact-Of-Loft-Insulation", objRHI.RHISpaceHeating_LoftOnly * -1)
                End If
                If Not objRHI.RHISpaceHeating_CavityOnly = 0 Then
                    WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Impact-Of-Cavity-Insulation", objRHI.RHISpaceHeating_CavityOnly * -1)
                End If
                If Not objRHI.RHISpaceHeating_SolidOnly = 0 Then
                    WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Impact-Of-Solid-Wall-Insulation", objRHI.RHISpaceHeating_SolidOnly * -1)
                End If
            Else
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Space-Heating", objRHI.RHISpaceHeating)
            End If
            ' Water heating demand is written in both branches.
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Water-Heating", objRHI.RHIWaterHeating)

            ' This closes RHI-New-Dwelling under exactly the condition that opened it; the
            ' following WriteEndElement closes Renewable-Heat-Incentive.
            If objData.SAPSystem = SAP_SYSTEM_EXISTING Then
            Else
                objXmlWriter.WriteEndElement()
            End If

            objXmlWriter.WriteEndElement()
        End If

        ' The Addendum block appears when GetLastAddenda is positive or the wall addendum applies.
        ' Inside, each of the ten numbered slots above zero is written in slot order, followed by
        ' the wall addendum when ShowWallAddenda holds. That test uses fHasSystemBuild from the
        ' wall loop.
        If GetLastAddenda(objRdData) > 0 Or ShowWallAddenda(objRdData, objRec, fHasSystemBuild) Then
            objXmlWriter.WriteStartElement("Addendum", strCSNameSpace)

            If objRdData.Addenda1 > 0 Then
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Addendum-Number", objRdData.Addenda1)
            End If
            If objRdData.Addenda2 > 0 Then
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Addendum-Number", objRdData.Addenda2)
            End If
            If objRdData.Addenda3 > 0 Then
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Addendum-Number", objRdData.Addenda3)
            End If
            If objRdData.Addenda4 > 0 Then
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Addendum-Number", objRdData.Addenda4)
            End If
            If objRdData.Addenda5 > 0 Then
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Addendum-Number", objRdData.Addenda5)
            End If
            If objRdData.Addenda6 > 0 Then
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Addendum-Number", objRdData.Addenda6)
            End If
            If objRdData.Addenda7 > 0 Then
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Addendum-Number", objRdData.Addenda7)
            End If
            If objRdData.Addenda8 > 0 Then
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Addendum-Number", objRdData.Addenda8)
            End If
            If objRdData.Addenda9 > 0 Then
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Addendum-Number", objRdData.Addenda9)
            End If
            If objRdData.Addenda10 > 0 Then
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Addendum-Number", objRdData.Addenda10)
            End If
            ' The same ShowWallAddenda test that helped open the block decides whether
            ' WriteWallAddenda adds the wall entries.
            If ShowWallAddenda(objRdData, objRec, fHasSystemBuild) Then WriteWallAddenda(objXmlWriter, strCSPrefix, strCSNameSpace, objRdData, objRec, fHasSystemBuild)
            objXmlWriter.WriteEndElement()
        End If

        objXmlWriter.WriteEndElement() ' Close Energy-Assessment

        ' SAP-Data
        objXmlWriter.WriteStartElement(strSAPprefix, "SAP-Data", strSAPNameSpace)

        ' The SAP-Data schema version is a fixed literal, written with the HIP prefix.
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Schema-Version", "LIG-16.0")

        ' SAP-Property-Details repeats the property type code from the report header and adds the
        ' built form code.
        objXmlWriter.WriteStartElement("SAP-Property-Details", strCSNameSpace)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Property-Type", intPropertyTypeCode)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Built-Form", intBuiltFormCode)

        ' Each of the four extension age bands that is not s_NA counts as one extension; two
        ' filled bands give an Extensions-Count of 2.
        Dim extensionCount As Integer = 0
        If Not objRdData.AgeBandExtension = s_NA Then
            extensionCount = extensionCount + 1
        End If
        If Not objRdData.AgeBandExtension2 = s_NA Then
            extensionCount = extensionCount + 1
        End If
        If Not objRdData.AgeBandExtension3 = s_NA Then
            extensionCount = extensionCount + 1
        End If
        If Not objRdData.AgeBandExtension4 = s_NA Then
            extensionCount = extensionCount + 1
        End If

        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Extensions-Count", extensionCount)

        ' The glazing type code is computed once and reused both for the element and for the test
        ' that decides whether window U-values are written.
        Dim gc As String = GlazingTypeCode(objRdData)
        ' The glazed proportion is written only when the window area is given as typical, less
        ' than typical or greater than typical.
        If objRdData.WindowAreaMain = "Typical" Or objRdData.WindowAreaMain = "Less than Typical" Or objRdData.WindowAreaMain = "Greater than Typical" Then WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Multiple-Glazed-Proportion", objRdData.DoubleGlazingPercentageMain)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Multiple-Glazing-Type", gc)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Glazed-Area", GlazedAreaCode(objRdData.WindowAreaMain))
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Door-Count", objRdData.NoOfDoors)

        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Insulated-Door-Count", objRdData.NoOfInsulatedDoors)
        ' A door U-value is written only when at least one insulated door is counted.
        If objRdData.NoOfInsulatedDoors > 0 Then WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Insulated-Door-U-Value", objRdData.DoorsUValue)

        ' Glazing codes are compared as strings, and only "7" or "8" bring the window U-value, the
        ' solar transmittance and, when known, the data source.
        If gc = "7" Or gc = "8" Then
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Windows-U-Value", objRdData.DoubleGlazingUValue)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Solar-Transmittance", FormatUValue(objRdData.DoubleGlazingGValue))
            ' The window data source is written only when its text is present.
            If Not String.IsNullOrEmpty(objRdData.DoubleGlazingSource) Then WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Windows-Data-Source", OpeningDataSourceCode(objRdData.DoubleGlazingSource))
        End If

        ' The room, lighting and ventilation counts come from objRdData. The number of low-energy
        ' outlets is the one exception, taken from objData.
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Percent-Draughtproofed", objRdData.PercentDraughtStripped)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Habitable-Room-Count", objRdData.NoOfRooms)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Heated-Room-Count", objRdData.NoOfHeatedRooms)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Fixed-Lighting-Outlets-Count", objRdData.NoOfLights)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Low-Energy-Fixed-Lighting-Outlets-Count", objData.NoOfLowEnergyLights)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Low-Energy-Lighting", objRdData.LELPercentage)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Measurement-Type", MeasurementTypeCode(objRdData.DimensionType))
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Mechanical-Ventilation", VentilationTypeCode(objRdData.VentilationType))
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Open-Fireplaces-Count", objRdData.NoOfOpenChimneys)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Solar-Water-Heating", BooleanToYN(objRdData.SolarHeatingPresent))
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Conservatory-Type", ConservatoryTypeCode(objRdData.ConservatoryType))

        ' The special features wrapper opens when any of the six features is present. WriteNT is
        ' then called for all six, each with its own presence flag.
        If objData.NTPresent Or objData.NTPresent2 Or objData.NTPresent3 Or
            objData.NTPresent4 Or objData.NTPresent5 Or objData.NTPresent6 Then
            objXmlWriter.WriteStartElement("SAP-Special-Features", strCSNameSpace)
            WriteNT(objXmlWriter, strCSPrefix, strCSNameSpace, objData.NTPresent, objData.NTDescription, objData.NTEnergySaved, objData.NTFuelSaved, objData.NTEnergyUsed, objData.NTFuelUsed, "1", objData)
            WriteNT(objXmlWriter, strCSPrefix, strCSNameSpace, objData.NTPresent2, objData.NTDescription2, objData.NTEnergySaved2, objData.NTFuelSaved2, objData.NTEnergyUsed2, objData.NTFuelUsed2, "2", objData)
            WriteNT(objXmlWriter, strCSPrefix, strCSNameSpace, objData.NTPresent3, objData.NTDescription3, objData.NTEnergySaved3, objData.NTFuelSaved3, objData.NTEnergyUsed3, objData.NTFuelUsed3, "3", objData)
            WriteNT(objXmlWriter, strCSPrefix, strCSNameSpace, objData.NTPresent4, objData.NTDescription4, objData.NTEnergySaved4, objData.NTFuelSaved4, objData.NTEnergyUsed4, objData.NTFuelUsed4, "4", objData)
            WriteNT(objXmlWriter, strCSPrefix, strCSNameSpace, objData.NTPresent5, objData.NTDescription5, objData.NTEnergySaved5, objData.NTFuelSaved5, objData.NTEnergyUsed5, objData.NTFuelUsed5, "5", objData)
            WriteNT(objXmlWriter, strCSPrefix, strCSNameSpace, objData.NTPresent6, objData.NTDescription6, objData.NTEnergySaved6, objData.NTFuelSaved6, objData.NTEnergyUsed6, objData.NTFuelUsed6, "6", objData)

            objXmlWriter.WriteEndElement()
        End If

        ' Design-Water-Use appears only when the 125-litre water use option is set, always with
        ' the value "1".
        If objData.WaterUse125Litres Then WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Design-Water-Use", "1")

        ' Flat details are written only for flats and maisonettes, with level, location, top
        ' storey and corridor data.
        If objData.DwellingType1 = "Flat" Or objData.DwellingType1 = "Maisonette" Then
            objXmlWriter.WriteStartElement("SAP-Flat-Details", strCSNameSpace)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Level", FlatLevelCode(objRdData.DwellingType3))
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Flat-Location", BlockStoreyCode(objRdData.BlockFloorLevel, objRdData.DwellingType2))
            ' Top-Storey is Y only when the level text is exactly "Top-Floor", ignoring case.
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Top-Storey", BooleanToYN(objRdData.DwellingType3 = "Top-Floor"))
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Heat-Loss-Corridor", HeatLossCorridorCode(objRdData.BlockCorridorType))
            ' The corridor length is written only for an unheated corridor.
            If objRdData.BlockCorridorType = "Unheated Corridor" Then WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Unheated-Corridor-Length", objRdData.BlockWallLength)
            objXmlWriter.WriteEndElement() ' Close SAP-Flat-Details
        End If

        objXmlWriter.WriteStartElement("SAP-Building-Parts", strCSNameSpace)
        ' The building parts are written by PopulateBuildingParts into the SAP-Building-Parts
        ' element opened here, using the HIP prefix and namespace.
        PopulateBuildingParts(objRdData, objXmlWriter, strCSPrefix, strCSNameSpace)
        objXmlWriter.WriteEndElement() ' Close SAP-Building-Parts

        ' Windows are written by PopulateSAPWindows directly under SAP-Property-Details, with no
        ' wrapper opened here.
        PopulateSAPWindows(objRdData, objXmlWriter, strCSPrefix, strCSNameSpace)

        objXmlWriter.WriteStartElement("SAP-Heating", strCSNameSpace)
        ' The heating section is written by PopulateSAPHeating, which receives objData, objCalc
        ' and objRdData rather than the codes mapped above.
        PopulateSAPHeating(objData, objCalc, objRdData, objXmlWriter, strCSPrefix, strCSNameSpace)
        objXmlWriter.WriteEndElement() ' Close SAP-Heating

        ' The cooling codes from the mapping phase are written only when fixed air conditioning is
        ' present.
        If objData.FixedAirConditioningPresent Then
            objXmlWriter.WriteStartElement("SAP-Cooling", strCSNameSpace)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Cooled-Area", objData.ACCooledArea)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Cooling-System-Data-Source", intCoolingDataSourceCode)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Cooling-System-Type", intCoolingSystemTypeCode)
            ' A known EER is written as a value; otherwise the energy class, or "ND", is written
            ' instead.
            If objData.ACEERKnown Then
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Cooling-System-EER", objData.ACEERValue)
            Else
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Cooling-System-Class", strCoolingClass)
            End If
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Cooling-System-Control", intCoolingControlCode)
            objXmlWriter.WriteEndElement() ' Close SAP-Cooling
        End If

        objXmlWriter.WriteStartElement("SAP-Energy-Source", strCSNameSpace)
        ' The meter type and mains gas availability come from objRdData, and the turbine count and
        ' terrain from objData.
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Meter-Type", ElectricMeterTypeCode(objRdData.MeterType))
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Main-Gas", BooleanToYN(objRdData.MainsGasAvailable))
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Wind-Turbines-Count", objData.MWT_NoOfTurbines)
        WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Wind-Turbines-Terrain-Type", intTerrainTypeCode)

        ' Turbine dimensions are written only when a turbine is present and its details are known.
        If objData.MWT_Present And objRdData.WTKnown Then
            objXmlWriter.WriteStartElement("Wind-Turbine-Details", strCSNameSpace)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Rotor-Diameter", objData.MWT_RotorDiameter)
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Hub-Height", objData.MWT_TurbineHeight)
            objXmlWriter.WriteEndElement() ' Close Wind-Turbine-Details
        End If

        ' Hydro-electric generation is written only when present, as the energy it saves.
        If objData.HEPresent Then WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Hydro-Electric-Generation", objData.HEEnergySaved)

        objXmlWriter.WriteStartElement("Photovoltaic-Supply", strCSNameSpace)
        ' With known PV details, each array that is present gets its own PV-Arrays wrapper holding
        ' one PV-Array, using the orientation, pitch and shading codes from the mapping phase.
        ' With unknown details, only the roof area percentage is written.
        If objRdData.PVKnown Then
            If objData.PVPresent Then
                objXmlWriter.WriteStartElement("PV-Arrays", strCSNameSpace)
                objXmlWriter.WriteStartElement("PV-Array", strCSNameSpace)
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Peak-Power", objRdData.PVPower)
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Orientation", strPVOrientation)
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Pitch", intPVAngleCode)
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Overshading", intPVShadingCode)
                objXmlWriter.WriteEndElement()
                objXmlWriter.WriteEndElement()
            End If
            ' The second and third arrays are each wrapped in their own PV-Arrays element and
            ' written only when their objData flag is set.
            If objData.PVPresent2 Then
                objXmlWriter.WriteStartElement("PV-Arrays", strCSNameSpace)
                objXmlWriter.WriteStartElement("PV-Array", strCSNameSpace)
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Peak-Power", objRdData.PVPower2)
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Orientation", strPVOrientation2)
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Pitch", intPVAngleCode2)
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Overshading", intPVShadingCode2)
                objXmlWriter.WriteEndElement()
                objXmlWriter.WriteEndElement()
            End If
            If objData.PVPresent3 Then
                objXmlWriter.WriteStartElement("PV-Arrays", strCSNameSpace)
                objXmlWriter.WriteStartElement("PV-Array", strCSNameSpace)
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Peak-Power", objRdData.PVPower3)
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Orientation", strPVOrientation3)
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Pitch", intPVAngleCode3)
                WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Overshading", intPVShadingCode3)
                objXmlWriter.WriteEndElement()
                objXmlWriter.WriteEndElement()
            End If
        Else
            ' When PV details are unknown, the percentage of roof area covered is the only PV data
            ' written.
            WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Percent-Roof-Area", objRdData.PVPercentage)
        End If
        objXmlWriter.WriteEndElement() ' Close Photovoltaic-Supply
        objXmlWriter.WriteEndElement() ' Close SAP-Energy-Source

        ' Recommendations with status s_RC are listed by letter as deselected improvements, and
        ' only when at least one exists.
        If objRec.StatusCount(s_RC) > 0 Then
            objXmlWriter.WriteStartElement("SAP-Deselected-Improvements", strCSNameSpace)
            For Each objDeselectedItem As CalcRecommendations In objRec.Recommendations
                If objDeselectedItem.Status = s_RC Then WriteStartElementString(objXmlWriter, strCSPrefix, strCSNameSpace, "Deselected-Improvement-Measure", objDeselectedItem.Letter)
            Next
            objXmlWriter.WriteEndElement() ' Close SAP-Deselected-Improvements
        End If

        objXmlWriter.WriteEndElement() ' Close SAP-Property-Details
        objXmlWriter.WriteEndElement() ' Close SAP-Data

        ' The insurance details come from objUD, with both dates formatted by FormatDateXML.
        objXmlWriter.WriteStartElement(strSAPprefix, "Insurance-Details", strSAPNameSpace)
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Insurer", objUD.Insurer)
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Policy-No", objUD.PolicyNo)
        ' The effective and expiry dates use the same date formatting as the report dates.
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Effective-Date", FormatDateXML(objUD.EffectiveDate))
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "Expiry-Date", FormatDateXML(objUD.ExpiryDate))
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "PI-Limit", objUD.Limit)
        objXmlWriter.WriteEndElement() ' Close Insurance-Details

        ' The external definitions revision read during the database phase closes EPC-Data.
        WriteStartElementString(objXmlWriter, strSAPprefix, strSAPNameSpace, "ExternalDefinitions-Revision-Number", CurrentED_Version)

        objXmlWriter.WriteEndElement() ' Close EPC-Data

        ' The regional namespace and its prefix are recomputed before the final closes.
        ' WriteEndElement takes no namespace, so the closing tags come from the writer's own
        ' element stack.
        If objRdData.Region = "Scotland" Then
            strCSNameSpace = "http://www.est.org.uk/epc/lodgement"
        ElseIf objData.Region = "Northern Ireland" Then
            strCSNameSpace = "http://www.epbniregister.com"
        Else
            strCSNameSpace = "http://www.epcregister.com"
        End If

        strCSPrefix = objXmlWriter.LookupPrefix(strCSNameSpace)

        objXmlWriter.WriteEndElement() ' Close Content
        objXmlWriter.WriteEndElement() ' Close ConditionReportCreateRequest_1

        ' Flush pushes any buffered output to the file before the Finally closes the writer.
        objXmlWriter.Flush()
        Finally
            ' Close runs even when writing throws, releasing the file handle.
            objXmlWriter.Close()
        End Try

#End Region

    End Sub

#End Region

End Class
