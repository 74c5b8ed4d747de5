Option Compare Text

Imports System.Data.SqlClient
Imports System.Math

Imports RdSAP2009_991.Sap2009Calculations

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    ' ----------------------------------------- 
    ' DECLARATIONS
    Const intColWidth As Integer = 45

    ' GLOBAL DATABASE VARIABLES

#Region "Building Regs Main Heating"
    ' ===========================================================================================================================
    ' BUILDING REGS : MAIN HEATING
    ' ===========================================================================================================================
    Private Sub SaveBREGS_MainHeating(ByVal objCalcDER As SAP2009Calculations.SAP2009XMLresults, ByVal strPrimaryHeatingType As String, ByVal strPrimaryHeatingFuel As String, ByVal strBoilerSelect As String, ByVal strBoilerType As String, ByVal strBoilerOptions As String, ByVal fHetasApproved As Boolean, ByVal strBoilerDescription As String, ByVal intPrimaryHeatingGroup As Integer, ByVal lngBoilerCode As Long, ByVal lngHeatingCodePrimary As Long, ByRef strEfficiencySource As String, ByRef strMHSource As String, ByRef strMHDescription As String, ByRef dblEfficiencyMin As Double, ByRef strMainType As String, ByRef fBoilerInterlock As Boolean, Optional ByRef dblHPERMax As Double = 0, Optional ByRef dblHPER As Double = 0)
        ' Stays 0 unless the SAP heating-systems row is read; it is used both as the zero fallback
        ' and as the heat pump value for electric or oil.
        Dim dblEfficiencySapDefault As Double = 0
        Dim dblFieldCOMBG As Double
        Dim fCommercial As Boolean, fCondensing As Boolean
        Dim strCO2Fuel As String, strBoilerServiceProvision As String

        ' INITIALISATION
        fCondensing = False
        fCommercial = False
        ' Every ByRef output is reset first, so a caller never sees values left from an earlier
        ' call, even on paths that set nothing.
        strEfficiencySource = Nothing
        strMHSource = Nothing
        strMHDescription = Nothing

        dblEfficiencyMin = 0
        ' The optional HPER outputs are set only on the micro-cogeneration path; everywhere else
        ' they return 0.
        dblHPERMax = 0
        dblHPER = 0

        strMainType = Nothing
        fBoilerInterlock = False

        ' Community systems get only a description and the -2 marker; both source strings and the
        ' main type stay Nothing.
        If IsMH_Community(strPrimaryHeatingType) Then
            ' MAIN HEATING DESCRIPTION
            strMHDescription = "Community Heating System"

            ' MAIN HEATING EFFICIENCY
            dblEfficiencyMin = -2

        Else    ' MAIN HEATING DESCRIPTION & EFFICIENCY

            ' MAIN HEATING SOURCE & EFFICIENCY SOURCE 
            If IsBoilerEfficiencySourceDatabase(strBoilerSelect) Then   ' Data from SEDBUK Database
                ' MAIN HEATING SOURCE
                strMHSource = "Data from Product Characteristics Data File"

                ' FIND TABLE NAME & EFFICIENCY SOURCE
                If IsBoilerEfficiencySourceDatabase_Gas(strBoilerSelect) Then
                    strEfficiencySource = " (SEDBUK 2009)"
                    strMHSource = strMHSource & " (Boiler)"
                    ' TABLE NAME - FIXED
                    strTableName = GetBoilerDatabaseTableName(strBoilerSelect)

                    ' FIXED FOR GAS BOILERS
                    fBoilerInterlock = True

                ElseIf IsBoilerEfficiencySourceDatabase_SolidFuel(strBoilerSelect) Then
                    strMHSource = strMHSource & " (Boiler)"
                    ' TABLE NAME - FIXED
                    strTableName = GetBoilerDatabaseTableName(strBoilerSelect)

                    ' NORMALLY = FALSE BUT CAN BE CHANGED
                    ' BELOW OR ON BREGS OUTPUT TAB 
                    fBoilerInterlock = False

                ElseIf strBoilerSelect = BOILER_SOURCE_DATABASE_COOKER Then
                    strMHSource = strMHSource & " (Range Cooker Boiler)"
                    ' TABLE NAME - FIXED
                    strTableName = "991 RdSAP2009-Product_MH_Cooker"

                    ' FIXED
                    fBoilerInterlock = True

                ElseIf IsBoilerEfficiencySourceDatabase_Cogen(strBoilerSelect) Then
                    strMHSource = strMHSource & " (Micro-Cogeneration)"
                    ' TABLE NAME - FIXED
                    strTableName = GetBoilerDatabaseTableName(strBoilerSelect)

                    ' MAKE THIS FIXED
                    fBoilerInterlock = False

                ElseIf IsBoilerEfficiencySourceDatabase_HeatPump(strBoilerSelect) Then
                    strMHSource = strMHSource & " (Heat Pump)"
                    ' TABLE NAME - FIXED
                    strTableName = GetBoilerDatabaseTableName(strBoilerSelect)

                    ' NORMALLY = FALSE BUT CAN BE CHANGED
                    ' BELOW OR ON BREGS OUTPUT TAB 
                    fBoilerInterlock = False
                End If

                ' SQL TO RETRIEVE VALUES
                strCriteria = "BoilerCode = " & lngBoilerCode
                ' The numeric boiler code is concatenated without quotes. If no row is found the
                ' description and main type stay Nothing and the condensing and combi flags stay
                ' False, which sends oil boilers to the non-combi minimum.
                If sqlOpenDR(dr, strTableName, Nothing, strCriteria, Nothing, 0L, 1) Then
                    ' =====================================================================
                    ' BOILER DB : COMMON RESULTS ...BEGIN !
                    ' =====================================================================
                    ' MAIN HEATING DESCRIPTION
                    strMHDescription = "(" & dr("Brand") & ", " & dr("Model") & IIf(dr("Version") = DistributionLossSource_Unknown, Nothing, ", " & dr("Version")) & ")"

                    ' SEPARATE TREATMENT FOR DIFFERENT BOILER TYPES
                    ' ======================================================================
                    ' BOILER DB : GAS BOILERS , INITIALISE MAIN TYPE
                    ' ======================================================================
                    If IsBoilerEfficiencySourceDatabase_Gas(strBoilerSelect) Then
                        ' Database MainType gets " boiler" appended, matching the "Combi boiler"
                        ' and "Regular boiler" texts the manufacturer path builds.
                        strMainType = dr("MainType") & " boiler"
                        fCondensing = (dr("Condensing") = "Condensing")
                        ' fCommercial is true for combi boilers; the oil branches later use it to
                        ' pick the 86 minimum.
                        fCommercial = (dr("MainType") = "Combi")

                    ElseIf IsBoilerEfficiencySourceDatabase_SolidFuel(strBoilerSelect) Then
                        ' ======================================================================
                        ' BOILER DB : SOLID FUEL BOILERS
                        ' ======================================================================
                        strMainType = dr("MainType")

                    ElseIf strBoilerSelect = BOILER_SOURCE_DATABASE_COOKER Then
                        ' ======================================================================
                        ' BOILER DB : COOKER BOILERS
                        ' ======================================================================
                        strMainType = "Range Cooker Boiler"

                    ElseIf IsBoilerEfficiencySourceDatabase_Cogen(strBoilerSelect) Then
                        ' ======================================================================
                        ' BOILER DB : COGEN
                        ' ======================================================================
                        strMainType = "Micro-Cogeneration"

                    ElseIf IsBoilerEfficiencySourceDatabase_HeatPump(strBoilerSelect) Then
                        ' ======================================================================
                        ' BOILER DB : HEAT PUMPS
                        ' ======================================================================
                        strMainType = "Heat Pump"

                    End If ' ===================================================================================

                    ' =====================================================================
                    ' BOILER DB : COMMON RESULTS ...END !
                    ' =====================================================================

                    ' ----------------------------------------------------------------------
                    sqlCloseDR(dr)
                End If

            ElseIf IsBoilerEfficiencySourceManufacturer(strBoilerSelect) Then   ' Data from Manufacturer

                ' EFFICIENCY SOURCE & MAIN HEATING SOURCE 
                If strBoilerSelect = "Manufacturers Data - SEDBUK 2005" Then
                    strEfficiencySource = " (SEDBUK 2005)"
                    strMHSource = "Data from Manufacturer"
                Else
                    strEfficiencySource = " (SEDBUK 2009)"
                    strMHSource = "Data from Manufacturer"
                End If

                ' MAIN HEATING DESCRIPTION 
                strMHDescription = "(" & strBoilerDescription & ")"

            Else    ' SAP Table 4b
                ' ========================================================================
                ' TABLE 4b : READ FROM TABLE 4b (ALL NOT DATABASE EFFICINCY , WE DO NOT KNOW !)
                ' ========================================================================

                ' EFFICIENCY SOURCE 
                strEfficiencySource = " (SEDBUK 2009)"

                ' MAIN HEATING DESCRIPTION 
                strMHDescription = "(" & strBoilerType & ", " & strBoilerOptions & ")"

            End If

            ' --------------- COMMON TREATMENT FOR BOILER & DEFAULT EFFICIENCY  ------------------
            ' ===============================================================================================
            ' NOTE : WINTER EFFICINCY NOT REQUIRED FOR BOILERS : DEFAULT, DATABASE OR MANUFACTURER
            ' MAIN HEATING EFFICIENCY
            ' ===============================================================================================
            If IsBoilerEfficiencySourceDatabase(strBoilerSelect) Then
                ' ===============================================================================================
                ' MAIN HEATING EFFICIENCY
                ' 4a. EFFICIENCY : DATABASE
                ' ===============================================================================================
                If IsBoilerEfficiencySourceDatabase_Gas(strBoilerSelect) Then
                    ' MAIN HEATING EFFICIENCY : GAS BOILERS
                    ' =============================================================================
                    If IsMH_Fuel_Gas(strPrimaryHeatingFuel) Then
                        ' GAS
                        If fCondensing Then
                            ' CONDENSING GAS BOILER
                            dblEfficiencyMin = IIf(strBoilerSelect = "Manufacturers Data - SEDBUK 2005", 90, 88)
                        Else
                            ' NON CONDENSING GAS BOILER
                            dblEfficiencyMin = IIf(strBoilerSelect = "Manufacturers Data - SEDBUK 2005", 90, 88)
                        End If

                    ElseIf IsMH_Fuel_Oil(strPrimaryHeatingFuel) Then
                        ' OIL
                        If IsMH_Fuel_OilBio(strPrimaryHeatingFuel) Then
                            ' OIL : BIO FUEL
                            ' -2

                            ' SEPARATE CALL (WE NEED NO ZERO DEFAULT VALUE)
                            dblEfficiencyMin = -2

                        ElseIf fCommercial Then
                            ' COMMERCIAL OIL BOILER
                            dblEfficiencyMin = 86

                        Else
                            ' NON COMMERCIAL OIL BOILER
                            dblEfficiencyMin = IIf(strBoilerSelect = "Manufacturers Data - SEDBUK 2005", 90, 88)
                        End If
                    End If

                ElseIf IsBoilerEfficiencySourceDatabase_SolidFuel(strBoilerSelect) Then
                    ' MAIN HEATING EFFICIENCY : SOLID FUEL BOILERS
                    ' =============================================================================
                    If strMainType = "Independent Boiler" Then
                        ' INDEPENDENT BOILER
                        If Contains(strPrimaryHeatingFuel, "Anthracite") Then
                            ' Anthracite = 70
                            dblEfficiencyMin = 70
                        Else
                            ' Anthracite is tested first, so an anthracite fuel never reaches the
                            ' wood check.
                            If IsMH_Fuel_Wood(strPrimaryHeatingFuel) Then
                                ' wood = 75
                                dblEfficiencyMin = 75
                            Else
                                ' other fuel = 65
                                dblEfficiencyMin = 65
                            End If
                        End If
                    ElseIf strMainType = "Closed Room Heater with Boiler" Then
                        ' CLOSED ROOM HEATER WITH BOILER
                        If strPrimaryHeatingFuel = "Wood pellets" Then
                            ' wood pellets = 75
                            dblEfficiencyMin = 75
                        Else
                            ' other fuel = 67
                            dblEfficiencyMin = 67
                        End If
                    ElseIf strMainType = "Open Fire with Boiler" Then
                        ' OPEN FIRE WITH BOILER = 63
                        dblEfficiencyMin = 63
                    End If

                ElseIf strBoilerSelect = BOILER_SOURCE_DATABASE_COOKER Then
                    ' MAIN HEATING EFFICIENCY : RANGE COOKER BOILERS
                    ' =============================================================================
                    If IsMH_Fuel_Gas(strPrimaryHeatingFuel) Then
                        ' GAS
                        dblEfficiencyMin = 75
                    ElseIf IsMH_Fuel_Oil(strPrimaryHeatingFuel) Then
                        ' OIL
                        dblEfficiencyMin = 80
                    End If

                ElseIf IsBoilerEfficiencySourceDatabase_Cogen(strBoilerSelect) Then
                    ' MAIN HEATING EFFICIENCY : CO-GEN
                    ' =============================================================================
                    ' HPER = Econ / Ffuel 

                    ' FUEL TYPE (FROM FUEL)
                    strCO2Fuel = GetCO2Fuel_MH_Individual(strPrimaryHeatingFuel)
                    strTableName = "991 RdSAP2009-Product_FuelPrices"
                    strFieldName = "CO2Emissions"
                    strCriteria = "FuelType = " & sqlText(strCO2Fuel)
                    If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                        ' A null CO2 figure becomes 0, which makes dblHPERMax 0.
                        dblFieldCOMBG = NullToDouble(objResult, 0)

                        ' HPER Max = Econ / Ffuel / 0.88
                        dblHPERMax = dblFieldCOMBG / 0.88
                        ' Two decimals are kept; for example a factor of 0.198 gives 0.198 / 0.88
                        ' = 0.225 before rounding.
                        dblHPERMax = RoundUp(dblHPERMax, 2)

                        ' HPER CALCULATION
                        ' Service Provision
                        strTableName = GetBoilerDatabaseTableName(strBoilerSelect)
                        ' The shared table name and criteria are overwritten here; the fuel lookup
                        ' values are no longer needed.
                        strCriteria = "BoilerCode = " & lngBoilerCode
                        strFieldName = "ServiceProvision"
                        If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                            ' A null service provision reads as an empty string and falls to the
                            ' -2 branch.
                            strBoilerServiceProvision = NullToZLS(objResult, Nothing)

                            If strBoilerServiceProvision = "Space and water heating all year" Or strBoilerServiceProvision = "Space and water heating during heating season only" Then
                                ' Space and water heating: the numerator sums the electricity
                                ' terms, including both hot-water terms, over space plus water
                                ' heat demand. For example (10 + 2 + 3 + 1 + 4) / (80 + 20) = 0.2.
                                ' A zero denominator gives Infinity or NaN on Double division, not
                                ' an exception.
                                dblHPER = (objCalcDER.dblField261 + objCalcDER.dblField263 + objCalcDER.dblField264 + objCalcDER.dblField264Summer + objCalcDER.dblField269MC) / (objCalcDER.dblField98 + objCalcDER.dblField64)

                            ElseIf strBoilerServiceProvision = "Space heating only" Then
                                ' Space heating only: the hot-water terms 264 and 264Summer are
                                ' left out of the numerator, and the denominator is field 98
                                ' alone.
                                dblHPER = (objCalcDER.dblField261 + objCalcDER.dblField263 + objCalcDER.dblField269MC) / objCalcDER.dblField98

                            Else
                                ' An unrecognised or empty service provision leaves dblHPER at 0
                                ' and marks the efficiency with -2.
                                dblEfficiencyMin = -2
                            End If

                            ' Rounding runs whichever branch was taken, so the -2 case reports an
                            ' HPER of 0.
                            dblHPER = RoundUp(dblHPER, 2)
                        End If
                    End If

                ElseIf IsBoilerEfficiencySourceDatabase_HeatPump(strBoilerSelect) Then
                    ' MAIN HEATING EFFICIENCY : HEAT PUMP
                    ' =============================================================================
                    ' WE NEED NO ZERO DEFAULT VALUE
                    dblEfficiencyMin = -2
                End If

            ElseIf (IsBoilerEfficiencySourceManufacturer(strBoilerSelect) Or (strBoilerSelect = BOILER_SOURCE_LIST)) Then
                ' ===============================================================================================
                ' MAIN HEATING EFFICIENCY & MAIN TYPE
                ' 4a. EFFICIENCY : SAP TABLE 4b
                ' ===============================================================================================
                ' COMMON TREATMENT : SAP TABLE 4b (WINTER & HETAS APPROVED EFFICIENCIES, CONDENSING, GAS OR OIL BOILER)
                ' ------------------------------------------------------------------------------------------------
                strTableName = "991 RdSAP2009-SAP_HeatingSystems"
                ' The primary heating code selects the SAP table row. It supplies the default
                ' efficiency and the condensing, combi and gas/oil flags; with no row they keep
                ' their reset values.
                strCriteria = "HeatingCode = " & lngHeatingCodePrimary
                If sqlOpenDR(dr, strTableName, Nothing, strCriteria, Nothing, 0L, 1) Then
                    ' EFFICIENCY
                    If fHetasApproved Then
                        ' A HETAS approved appliance takes the HETAS efficiency in place of the
                        ' winter efficiency.
                        dblEfficiencySapDefault = dr("HetasEfficiency")
                    Else
                        dblEfficiencySapDefault = dr("EfficiencyWinter")
                    End If

                    ' condensing, combi and gas/oil boiler
                    fCondensing = dr("Condensing")
                    ' The combi column drives fCommercial, which selects the 86 minimum for oil
                    ' boilers below.
                    fCommercial = dr("Combi")
                    ' The interlock flag comes from the gas/oil boiler column on this path instead
                    ' of being fixed per source.
                    fBoilerInterlock = dr("GasOilBoiler")

                    ' Only manufacturer data sets a main type here; SAP default-data systems leave
                    ' it Nothing.
                    If IsBoilerEfficiencySourceManufacturer(strBoilerSelect) Then
                        ' ----------------------------------------------------------------------------------------
                        ' BOILER : MAIN TYPE  :  MANUFACTURER DATA, BOILER TYPE (table 4a)
                        ' ----------------------------------------------------------------------------------------
                        If dr("Combi") Then    ' Combi Boiler
                            ' Order matters: a row that is both combi and gas/oil reports Combi,
                            ' and CPSU is tested before regular boiler. If none match, the main
                            ' type stays Nothing.
                            strMainType = "Combi boiler"

                        ElseIf IsMH_CPSU(strBoilerType) Then  ' CPSU
                            strMainType = "CPSU"

                        ElseIf dr("GasOilBoiler") Then    ' Regular Boiler
                            strMainType = "Regular boiler"

                        End If
                    End If
                    ' --------------------------------------------------------------------
                    sqlCloseDR(dr)
                End If
                ' ------------------------------------------------------------------------------------------------

                ' MAIN HEATING EFFICIENCY (Main Fuel)
                If intPrimaryHeatingGroup = 1 Then  ' BOILERS 
                    If IsMH_Fuel_Gas(strPrimaryHeatingFuel) Then    ' GAS FUEL TYPE 
                        ' SAP default-data systems get -1 rather than a minimum. Both -1 and -2
                        ' are nonzero, so the zero fallback at the end leaves them untouched.
                        If (strBoilerSelect = BOILER_SOURCE_LIST) Then
                            ' SAP DEFAULT-DATA
                            strMHSource = "SAP Default Data"

                            ' HARD CODED ; DO NOT DISPLAY ;  CONTROLS ARE ACCUARTE
                            dblEfficiencyMin = -1

                        Else
                            ' ------------------------------------------------------------------------------
                            ' MANUFACTURER & OTHERS
                            ' ------------------------------------------------------------------------------
                            If Contains(strBoilerType, "range cooker boilers") And Contains(strBoilerOptions, "Twin burner") Then
                                ' Specific to cooker boilers 
                                ' Range cooker boilers = 75
                                dblEfficiencyMin = 75
                            Else
                                ' BOILERS (condensing or not)
                                If fCondensing Then
                                    ' CONDENSING GAS BOILER
                                    dblEfficiencyMin = IIf(strBoilerSelect = "Manufacturers Data - SEDBUK 2005", 90, 88)
                                ElseIf Not fCondensing Then
                                    ' NON CONDENSING GAS BOILER
                                    dblEfficiencyMin = IIf(strBoilerSelect = "Manufacturers Data - SEDBUK 2005", 90, 88)
                                End If
                            End If
                        End If

                    ElseIf IsMH_Fuel_Oil(strPrimaryHeatingFuel) Then  ' OIL FUEL TYPE 
                        ' Bio-fuels are tested before the default-data and cooker checks, so a
                        ' bio-oil always gets -2.
                        If IsMH_Fuel_OilBio(strPrimaryHeatingFuel) Then ' BIO-FUELS
                            ' BIO-FUELS 
                            ' -2

                            ' NEEDS NO DEFAULT ZERO VALUE
                            dblEfficiencyMin = -2

                        Else
                            ' OTHER OILS
                            If (strBoilerSelect = BOILER_SOURCE_LIST) Then ' SAP DEFAULT-DATA
                                strMHSource = "SAP Default Data"

                                ' HARD CODED ; DO NOT DISPLAY ; CONTROLS ARE ACCUARTE
                                dblEfficiencyMin = -1

                            Else
                                ' Range cooker oil boilers are tested before the combi flag, so a
                                ' cooker never gets the 86 or 88/90 minimum.
                                If (Contains(strBoilerType, "range cooker boilers")) Then ' Range cooker oil boilers 
                                    dblEfficiencyMin = 80
                                Else
                                    If fCommercial Then
                                        ' COMMERCIAL OIL BOILER
                                        dblEfficiencyMin = 86
                                    Else
                                        ' NON COMMERCIAL OIL BOILERS
                                        dblEfficiencyMin = IIf(strBoilerSelect = "Manufacturers Data - SEDBUK 2005", 90, 88)
                                    End If
                                End If
                            End If
                        End If

                    ElseIf IsMH_Fuel_Solid(strPrimaryHeatingFuel) Then    ' SOLID FUEL TYPE 
                        ' SOLIDS FUEL BOILER 
                        If (Contains(strBoilerOptions, "Manual feed,") Or Contains(strBoilerOptions, "Auto feed,") Or strBoilerOptions = "Wood chip/pellet boiler") Then
                            ' Independent boiler 
                            If Contains(strPrimaryHeatingFuel, "Anthracite") Then
                                ' Anthracite = 70
                                dblEfficiencyMin = 70
                            Else
                                ' Anthracite is checked before wood, as on the database path.
                                If IsMH_Fuel_Wood(strPrimaryHeatingFuel) Then ' wood = 75
                                    dblEfficiencyMin = 75
                                Else
                                    ' other fuel = 65
                                    dblEfficiencyMin = 65
                                End If
                            End If

                        Else    ' range cooker boiler, stove (pellet fired) 
                            ' Range cooker boilers burning wood get 60, a different value from the
                            ' 75 wood minimum for independent boilers.
                            If (Contains(strBoilerType, "range cooker boilers")) Then
                                If (IsMH_Fuel_Wood(strPrimaryHeatingFuel)) Then
                                    ' wood = 60
                                    dblEfficiencyMin = 60
                                Else
                                    ' other fuel = 65
                                    dblEfficiencyMin = 65
                                End If

                            Else    ' room heater or open fire boiler
                                ' With Option Compare Text these equality tests ignore case. An
                                ' option matching none of them leaves the efficiency at 0, so the
                                ' SAP default is used.
                                If (strBoilerOptions = "Closed fire, back boiler to rads" Or strBoilerOptions = "Stove (pellet fired), boiler to rads") Then
                                    ' Closed fire room heater, closed fire boiler to rads
                                    If strPrimaryHeatingFuel = "Wood pellets" Then
                                        ' wood pellets = 75
                                        dblEfficiencyMin = 75
                                    Else
                                        ' other fuels = 67
                                        dblEfficiencyMin = 67
                                    End If
                                ElseIf strBoilerOptions = "Open fire, back boiler to rads" Then
                                    ' Open fire, back boiler to rads = 63
                                    dblEfficiencyMin = 63
                                End If
                            End If
                        End If

                    ElseIf IsMH_Fuel_Electric(strPrimaryHeatingFuel) Then ' ELECTRIC 
                        ' WE NEED NO DEFAULT ZERO VALUE
                        dblEfficiencyMin = -2

                    End If
                    ' ------------------------------------------------------------------------------------------------------------
                ElseIf intPrimaryHeatingGroup = 6 Then ' B. Closed fire system
                    ' ========================================================================
                    ' 4. BOILERS
                    ' ======================================================================== 
                    If IsMH_Fuel_Gas(strPrimaryHeatingFuel) Then ' GAS
                        ' intColWidth is 45, so the non-LPG live effect gas fire minimum is read
                        ' from that constant; changing intColWidth changes this efficiency too.
                        If (strBoilerOptions = "Live effect gas fire (sealed to chimney), back boiler") Then
                            ' Live effect gas fire: LPG 46; other gas 45
                            dblEfficiencyMin = IIf(IsMH_Fuel_LPG(strPrimaryHeatingFuel), 46, intColWidth)

                        ElseIf strBoilerOptions = "Gas fire, open flue, back boiler" Then
                            ' Not LPG 63; LPG 64
                            dblEfficiencyMin = IIf(IsMH_Fuel_LPG(strPrimaryHeatingFuel), 64, 63)

                        Else
                            ' Open fire, any Fuel = 63
                            dblEfficiencyMin = 63
                        End If

                    ElseIf IsMH_Fuel_Oil(strPrimaryHeatingFuel) Then ' OIL
                        ' OIL = 60
                        dblEfficiencyMin = 60

                    ElseIf IsMH_Fuel_Electric(strPrimaryHeatingFuel) Then ' ELECTRIC 
                        ' WE NEED A NO ZERO DEFAULT VALUE
                        dblEfficiencyMin = -2

                    End If
                    ' ------------------------------------------------------------------------------------------------------------
                ElseIf (intPrimaryHeatingGroup = 5) Then ' Warm Air (HASP)
                    ' =======================================================================================================
                    ' HEAT PUMPS 
                    ' =======================================================================================================
                    If IsMH_HeatPumpDrySystem(strBoilerType) Then ' HEAT PUMP : Dry (Warm Air) System
                        ' N/A
                        dblEfficiencyMin = -2

                    Else    ' A HEAT PUMP: Water Based (Ground Source/ Water Source / Exhaust Airt Source / Other)
                        ' Gas-fired heat pumps always get 76, whatever the SAP row holds.
                        If (IsMH_Fuel_Gas(strPrimaryHeatingFuel)) Then
                            ' Default is 76 (from Table 4E)
                            dblEfficiencyMin = 76
                        ElseIf strBoilerType = "Warm air system" Then
                            ' No data, no adjustments
                            dblEfficiencyMin = -2
                        Else    ' ELECTRIC, OIL etc.
                            ' Electric, oil and other heat pumps take the SAP table efficiency
                            ' directly, and that is 0 if no row was read.
                            dblEfficiencyMin = dblEfficiencySapDefault
                        End If

                    End If
                    ' =======================================================================================================
                    ' IMMERSION HEATING
                    ' =======================================================================================================
                ElseIf intPrimaryHeatingGroup = 2 Then
                    ' Group 2 systems are given the -2 marker.
                    dblEfficiencyMin = -2
                    ' ------------------------------------------------------------------------------------------------------------
                ElseIf intPrimaryHeatingGroup = 4 Then
                    ' =======================================================================================================
                    ' 4A. COMMUNITY HEATING
                    ' =======================================================================================================
                    ' SEPARATE CALL (WE WON'T NEED A ZERO DEFAULT VALUE)
                    dblEfficiencyMin = -2
                    ' ------------------------------------------------------------------------------------------------------------
                ElseIf (intPrimaryHeatingGroup = 7) Then ' 8. Secondary heating
                    ' SEPARATE CALL (WE WON'T NEED A ZERO DEFAULT VALUE)
                    dblEfficiencyMin = -2
                    ' ------------------------------------------------------------------------------------------------------------
                End If

                ' =============================================================================
                ' MAIN HEATING EFFICIENCY = 0
                ' ============================================================================= 
                If dblEfficiencyMin = 0 Then
                    ' Only an exact zero falls back to the SAP default; the -1 and -2 markers are
                    ' kept. If no heating-systems row was found the default is still 0, so the
                    ' result stays 0.
                    dblEfficiencyMin = dblEfficiencySapDefault
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works out which heating control type applies and whether it complies, from the controls
    ''' table plus extra checks on dwelling type, hot-water fraction and floor area.
    ''' </summary>
    Private Sub SaveBREGS_MainHeatingControls(ByVal objCalc As SAP2009Calculations.SAP2009XMLresults, ByVal strDwellingType1 As String, ByVal strPrimaryHeatingType As String, ByVal strPrimaryHeatingFuel As String, ByVal strBoilerOptions As String, ByVal intPrimaryHeatingGroup As Integer, ByVal strHeatingSystemControlType As String, ByVal strCommunityHeatingControlType As String, ByRef strControlType As String, ByRef fControlsCompliant As Boolean)
        ' ------------------------------------------------------------------------------------------------------------
        ' BREGS STRUCTURE

        ' Table 4e: REQ 1 to 3: Boilers
        ' Boiler Controls 1 to 11 : SAP
        ' ----------------------------------------------------------------------
        ' 1.1 Boiler with fan assisted flue
        ' 1.2 Boiler with basic automatic ignition
        ' 1.3 Boiler with no pilot light
        ' 1.4 Condensing boiler (no frost thermostat)
        ' 1.5 Condensing boiler with frost thermostat
        ' 1.6 Condensing boiler with delayed start
        ' 1.7 Electric storage <=6hrs/day and no ECO7 tariff
        ' 1.8 Gas fire heats all the time
        ' 1.9 Gas fire no thermostat
        ' 1.10 Community heating
        ' 1.11 Pellet fired stove

        ' ------------------------------------------------------------------------------------------------------------

        ' 1.INITIALISATION
        strControlType = Nothing
        ' Starts non-compliant, so a control type with no matching table row is reported as not
        ' compliant.
        fControlsCompliant = False

        Dim dblCompareValue As Double
        ' Holds the group used for the controls lookup and for the extra checks, which can differ
        ' from the primary heating group.
        Dim intTempGroup As Integer

        ' 2.INDIVIDUAL VS COMMUNITY CONTROL
        If IsMH_Individual(strPrimaryHeatingType) Then
            ' A. Individual Control
            intTempGroup = intPrimaryHeatingGroup
            strControlType = strHeatingSystemControlType
        Else
            ' B. Community Control
            intTempGroup = 3
            ' Community heating always looks up group 3, whatever primary heating group was passed
            ' in.
            strControlType = strCommunityHeatingControlType
        End If

        ' 3.INPUT TABLE "SAP_HeatingSystemControls" 
        '       Note: (for group 6 - HASP) - electric uses its own compliance column
        strTableName = "991 RdSAP2009-SAP_HeatingSystemControls"
        ' The control type is quoted with sqlText and Group is bracketed in the criteria.
        strCriteria = "[Group] = " & intTempGroup & " AND ControlType = " & sqlText(strControlType)
        If sqlOpenDR(dr, strTableName, Nothing, strCriteria, Nothing, 0L, 1) Then

            ' Group 6 is reached only for individual systems; electric systems there read their
            ' own compliance column.
            If (intTempGroup = 6 And IsMH_Fuel_Electric(strPrimaryHeatingFuel)) Then
                fControlsCompliant = dr("CompliantElectric")
            Else
                fControlsCompliant = dr("Compliant")
            End If
            ' --------------------------------------------------------------------
            sqlCloseDR(dr)
        End If

        ' 4.CALCULATION FURHTER EVALUATION (DWELLING TYPE, HOT WATER FRACTION, FLOOR AREA) 
        If fControlsCompliant = True Then
            ' ------------------------------------------------------------------------------------------------------------
            If intTempGroup = 1 Then ' 1. Boilers
                ' -----------------------------------------------------------------------------------------------------
                ' 1.7 Boilers: Delayed start thermostat
                ' -----------------------------------------------------------------------------------------------------
                If Contains(strControlType, "Programmer and room thermostat") Then ' 1.6 Boiler: delayed start thermostat 
                    ' -----------------------------------------------------------------------------------------------------
                    ' House and hot-water fraction >= 0.7
                    fControlsCompliant = (strDwellingType1 = "House" And objCalc.dblField91 >= 0.7)
                ElseIf Contains(strControlType, "Programmer and at least two room thermostats") Or Contains(strControlType, "Programmer, room thermostat and TRVs") Or Contains(strControlType, "Programmer, TRVs and flow switch") Or Contains(strControlType, "Programmer, TRVs and boiler energy manager") Then
                    ' -----------------------------------------------------------------------------------------------------
                    ' One check: Total floor area > 150 m2 => not compliant, otherwise compliant
                    dblCompareValue = objCalc.dblField4
                    ' Exactly 150 m2 still complies; anything larger does not. The house and
                    ' hot-water fraction test above needs both conditions, so any dwelling type
                    ' other than "House" fails it.
                    fControlsCompliant = (dblCompareValue <= 150)
                End If

            ElseIf intTempGroup = 6 Then ' 6. Closed Fire System (HASP)
                ' -----------------------------------------------------------------------------------------------------
                ' Housing Association
                ' -----------------------------------------------------------------------------------------------------
                If strControlType = "No thermostatic control of room temperature" Then
                    ' Solid Fuels, Open fire 
                    fControlsCompliant = (IsMH_Fuel_Solid(strPrimaryHeatingFuel) And Contains(strBoilerOptions, "Open fire"))
                End If
            End If
        End If
    End Sub
#End Region

End Class
