' Each function replaces the dwelling's main heating on the RdSAP2009Data record passed ByRef with
' one fixed kind of system: an air-source heat pump, micro-cogeneration, a wood pellet stove, or a
' gas, LPG or oil condensing boiler. Each builds a fixed BoilerCode criterion, opens a connection,
' and asks sqlOpenDR for one row of a product table. Only when that succeeds does it copy the
' product's brand, model and version, along with fixed fuel, control, emitter and hot water
' settings, onto the record. Every function returns whether the row was found. They also read or
' write class-level state: strElectricityTariff, fSecondaryHeatingAssumed, fHeatingSystemsSwitched
' and dblBoilerFraction2. Option Compare Text makes every "=" and "<>" string test below
' case-insensitive.
Option Compare Text

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

#Region " Install Microgeneration Systems "


    ''' <summary>
    ''' Picks a heat pump product by a size band and by emitter type, then rewrites the main heating
    ''' and hot water as supplied by the heat pump. fRadiators selects both the code table and the
    ''' emitter text that is written.
    ''' </summary>
    Function InstallAirSourceHeatPump( _
        ByRef RE_Enhanced As RdSAP2009Data, _
        ByVal dblField39 As Double, _
        ByVal fRadiators As Boolean) As Boolean

        ''' <summary>
        ''' Requires RdSAP2009Data
        ''' </summary>

        Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
        Dim fFound As Boolean = False
        Dim strTable As String
        Dim A As Double
        Dim szCriteria As String

        ' A is dblField39 scaled by 24.2/1000, and the bands below test it. With dblField39 = 150,
        ' A = 3.63: radiators select 693011 (3 to 8) and underfloor selects 693016 (under 4). With
        ' dblField39 = 200, A = 4.84: both emitter types fall into the middle band.
        A = dblField39 * 24.2 / 1000

        If fRadiators Then

            ' The boundaries are inclusive in the middle band. A = 3 exactly gives 693011, and A =
            ' 8 exactly still gives 693011. Only A above 8 reaches 693012.
            If A < 3 Then
                szCriteria = "BoilerCode = 693010"      'Up to 3kW
            ElseIf A >= 3 And A <= 8 Then
                szCriteria = "BoilerCode = 693011"      '3 - 8 kW
            Else
                szCriteria = "BoilerCode = 693012"      'Over 8 kW
            End If

        Else

            ' The underfloor bands start at 4 rather than 3. A = 3.5 is therefore the middle band
            ' with radiators but the lowest band without them.
            If A < 4 Then
                szCriteria = "BoilerCode = 693016"      'Up to 4kW
            ElseIf A >= 4 And A <= 8 Then
                szCriteria = "BoilerCode = 693017"      '4 - 8 kW
            Else
                szCriteria = "BoilerCode = 693018"      'Over 8 kW
            End If

        End If

        strTable = "991 RdSAP2009-Product_MH_HeatPump_I"

        '=========================================================================================================

        If sqlOpenConnection() Then
            ' Nothing on the record changes unless sqlOpenDR returns True. Otherwise fFound stays
            ' False and the caller receives False with RE_Enhanced untouched.
            If sqlOpenDR(dr, strTable, Nothing, szCriteria, Nothing, 0, 1) Then

                fFound = True

                ' Clears the class-level tariff field, so later code in this class sees it as
                ' Nothing after a successful install.
                strElectricityTariff = Nothing

                ' Every room is counted as heated by the new system.
                RE_Enhanced.NoOfHeatedRooms = RE_Enhanced.NoOfRooms

                RE_Enhanced.PrimaryHeatingType1 = "Individual heating system"
                RE_Enhanced.PrimaryHeatingType2 = "Electricity"
                RE_Enhanced.FuelCodePrimary = 39                    'Electricity

                RE_Enhanced.BoilerSelect = BOILER_SOURCE_DATABASE_HEAT_PUMP_I
                RE_Enhanced.BoilerManufacturer = dr.Item("Brand")
                RE_Enhanced.BoilerModel = dr.Item("Model")
                RE_Enhanced.BoilerVersion = dr.Item("Version")
                ' The efficiency is written as 0 rather than read from the row. The stove reads
                ' "Efficiency" and the boilers read "EfficiencyWinter".
                RE_Enhanced.BoilerEfficiency = 0
                RE_Enhanced.BoilerCode = dr.Item("BoilerCode")

                RE_Enhanced.PrimaryHeatingType3 = s_NA
                RE_Enhanced.PrimaryHeatingType4 = s_NA
                RE_Enhanced.HeatingCodePrimary = 0                          'Not primary system
                RE_Enhanced.PrimaryHeatingControlType = "Programmer and room thermostat"
                RE_Enhanced.HeatingCodeControls = 2204                      'Programmer + Room thermostat
                RE_Enhanced.FlueType = "None"
                RE_Enhanced.FanAssistedPresent = False

                If fRadiators Then
                    RE_Enhanced.PrimaryHeatingEmitterType = "Radiators"     'Radiators
                Else
                    RE_Enhanced.PrimaryHeatingEmitterType = "Underfloor"    'Underfloor heating, pipes in screed/timber
                End If

                RE_Enhanced.PrimaryHeatingGroup = 2                         'Hot water central heating dry water-based 
                RE_Enhanced.AutoFanAssisted = False
                RE_Enhanced.NoOfWarmAir = 0                                 'Not warm air

                RE_Enhanced.CondensingBoiler = False                        'Not condensing
                RE_Enhanced._MainType = "Heat Pump"
                RE_Enhanced._StoreType = s_NA
                RE_Enhanced._StoreVolume = 0
                RE_Enhanced._StoreInsulationType = s_NA
                RE_Enhanced._StoreInsulationThickness = 0

                RE_Enhanced._ServiceProvision = dr.Item("ServiceProvision")
                RE_Enhanced._HWVessel = dr.Item("HWVessel")

                ' Secondary heating is removed when it is portable electric heaters or when the
                ' class flag marks it as assumed. BoilerFraction_2 is restored from
                ' dblBoilerFraction2 only when systems were switched and that stored fraction is
                ' positive; a zero fraction leaves the record's value as it was. VB "And"/"Or"
                ' evaluate both sides.
                If RE_Enhanced.SecondaryHeatingType2 = "Portable electric htrs" Or fSecondaryHeatingAssumed Then

                    RE_Enhanced.SecondaryHeatingType1 = "None"
                    RE_Enhanced.SecondaryHeatingType2 = s_NA
                    If fHeatingSystemsSwitched And dblBoilerFraction2 > 0 Then
                        RE_Enhanced.BoilerFraction_2 = dblBoilerFraction2
                    End If

                End If

                ' Hot water comes from the heat pump itself, so every cylinder field is cleared to
                ' s_NA, 0 or False. This holds even if the dwelling had a cylinder before.
                RE_Enhanced.WaterHeatingType = "From heat pump"
                RE_Enhanced.WaterHeatingFuel = Fuel_Unspecified
                RE_Enhanced.CylinderSize = s_NA
                RE_Enhanced.OtherCylinderSize = 0
                RE_Enhanced.CylinderInsulationType = s_NA
                RE_Enhanced.CylinderInsulationThickness = s_NA
                RE_Enhanced.CylinderStatPresent = False
                RE_Enhanced._TimerPresent = False

                ' Solar storage is only marked as not combined when solar heating is already
                ' present. Records without solar are left alone.
                If RE_Enhanced.SolarHeatingPresent Then
                    RE_Enhanced.SolarHeatingStorageCombined = False
                End If

                ' The reader is closed only when it was opened. The connection close below runs
                ' whenever the connection opened, whether or not a row was found.
                sqlCloseDR(dr)
            End If

            sqlCloseConnection()
        End If

        Return fFound

    End Function

    ''' <summary>
    ''' Installs the single micro-cogeneration product 692001 as a gas system with radiators. Hot
    ''' water is routed either straight from the unit or via a cylinder, depending on the row's
    ''' service and vessel columns.
    ''' </summary>
    Function InstallMicroCHP( _
        ByRef RE_Enhanced As RdSAP2009Data) As Boolean

        ''' <summary>
        ''' Requires RdSAP2009Data
        ''' </summary>

        Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
        Dim fFound As Boolean = False
        Dim strTable As String
        Dim szCriteria As String

        '=========================================================================================================

        strTable = "991 RdSAP2009-Product_MH_Cogen_I"
        szCriteria = "BoilerCode = 692001"

        '=========================================================================================================

        If sqlOpenConnection() Then
            ' As in the other installers, every record change below depends on this lookup
            ' succeeding.
            If sqlOpenDR(dr, strTable, Nothing, szCriteria, Nothing, 0, 1) Then

                fFound = True

                strElectricityTariff = Nothing

                RE_Enhanced.NoOfHeatedRooms = RE_Enhanced.NoOfRooms

                RE_Enhanced.PrimaryHeatingType1 = "Individual heating system"
                RE_Enhanced.PrimaryHeatingType2 = "Gas"
                RE_Enhanced.FuelCodePrimary = 1 'Gas fuel code

                RE_Enhanced.BoilerSelect = BOILER_SOURCE_DATABASE_COGEN_I
                RE_Enhanced.BoilerManufacturer = dr.Item("Brand")
                RE_Enhanced.BoilerModel = dr.Item("Model")
                RE_Enhanced.BoilerVersion = dr.Item("Version")
                RE_Enhanced.BoilerEfficiency = 0
                RE_Enhanced.BoilerCode = dr.Item("BoilerCode")

                RE_Enhanced.PrimaryHeatingType3 = s_NA
                RE_Enhanced.PrimaryHeatingType4 = s_NA
                RE_Enhanced.HeatingCodePrimary = 0 'Not primary system
                RE_Enhanced.PrimaryHeatingControlType = "Programmer, room thermostat and TRVs"
                RE_Enhanced.HeatingCodeControls = 2106
                RE_Enhanced.FlueType = "Room Sealed"
                RE_Enhanced.FanAssistedPresent = False

                RE_Enhanced.PrimaryHeatingEmitterType = "Radiators"
                ' Mains gas is set as available because the fuel is written as gas above.
                RE_Enhanced.MainsGasAvailable = True
                RE_Enhanced.PrimaryHeatingGroup = 1
                RE_Enhanced.AutoFanAssisted = False
                RE_Enhanced.NoOfWarmAir = 0
                ' The condensing flag comes from the row. Any "Condensing" column text other than
                ' "Condensing" (case-insensitive) gives False.
                RE_Enhanced.CondensingBoiler = (dr.Item("Condensing") = "Condensing")
                RE_Enhanced._MainType = "Micro-Cogeneration"
                RE_Enhanced._StoreType = s_NA
                RE_Enhanced._StoreVolume = 0
                RE_Enhanced._StoreInsulationType = s_NA
                RE_Enhanced._StoreInsulationThickness = 0

                RE_Enhanced._ServiceProvision = dr.Item("ServiceProvision")
                RE_Enhanced._HWVessel = dr.Item("HWVessel")

                ' The same secondary heating clean-up as the heat pump. Portable heaters or an
                ' assumed secondary system are removed, and the stored fraction is restored only
                ' after a switch with a positive value.
                If RE_Enhanced.SecondaryHeatingType2 = "Portable electric htrs" Or fSecondaryHeatingAssumed Then

                    RE_Enhanced.SecondaryHeatingType1 = "None"
                    RE_Enhanced.SecondaryHeatingType2 = s_NA
                    If fHeatingSystemsSwitched And dblBoilerFraction2 > 0 Then
                        RE_Enhanced.BoilerFraction_2 = dblBoilerFraction2
                    End If

                End If

                ' When IsPackageHWPresent accepts the service provision and the vessel is
                ' "Integral", the unit supplies hot water itself and all cylinder data is cleared.
                ' Any other combination keeps or adds a cylinder heated by the main system.
                If IsPackageHWPresent(RE_Enhanced._ServiceProvision) And RE_Enhanced._HWVessel = "Integral" Then

                    RE_Enhanced.WaterHeatingType = "From micro-cogeneration"
                    RE_Enhanced.WaterHeatingFuel = "Gas"    'Primary heating fuel = main water fuel
                    RE_Enhanced.CylinderSize = s_NA
                    RE_Enhanced.OtherCylinderSize = 0                               'No cylinder
                    RE_Enhanced.CylinderInsulationType = s_NA
                    RE_Enhanced.CylinderInsulationThickness = s_NA
                    RE_Enhanced.CylinderStatPresent = False
                    RE_Enhanced._TimerPresent = False

                Else

                    RE_Enhanced.WaterHeatingType = "From main heating system"
                    RE_Enhanced.WaterHeatingFuel = "Gas"    'Primary heating fuel = main water fuel

                    ' A cylinder is added with standard defaults only when none is recorded
                    ' (s_NA). With "No Access", the stat and timer are turned off and the size is
                    ' kept. Any other recorded size keeps all of its existing cylinder settings.
                    If RE_Enhanced.CylinderSize = s_NA Then
                        RE_Enhanced.CylinderSize = "Normal (90-130 litres)"         'Add a cylinder
                        RE_Enhanced.OtherCylinderSize = 0
                        RE_Enhanced.CylinderInsulationType = "Foam"
                        RE_Enhanced.CylinderInsulationThickness = "50mm"
                        RE_Enhanced.CylinderStatPresent = True
                        RE_Enhanced._TimerPresent = True
                    ElseIf RE_Enhanced.CylinderSize = "No Access" Then
                        RE_Enhanced.CylinderStatPresent = False
                        RE_Enhanced._TimerPresent = False
                    End If

                End If

                sqlCloseDR(dr)
            End If

            sqlCloseConnection()
        End If

        Return fFound

    End Function

    ''' <summary>
    ''' Installs solid-fuel product 691002 as a wood pellet system with radiators. A cylinder is
    ''' added when the dwelling had no hot water or no hot water volume in the original SAP data.
    ''' </summary>
    Function InstallWoodPelletStove( _
        ByRef RE_Enhanced As RdSAP2009Data, _
        ByVal Energy_Normal As SAP2009Data) As Boolean

        ''' <summary>
        ''' Requires RdSAP2009Data
        ''' </summary>

        Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
        Dim fFound As Boolean = False
        Dim strTable As String
        Dim szCriteria As String
        Dim fAddCylinder As Boolean = False

        ' Decided before the lookup, from the record's current water heating and from
        ' Energy_Normal. WaterHeatingType "None" always adds a cylinder; otherwise a zero
        ' OtherHotWaterVolume does.
        If RE_Enhanced.WaterHeatingType = "None" Then
            fAddCylinder = True
        Else
            fAddCylinder = (Energy_Normal.OtherHotWaterVolume = 0) 'Add a cylinder if none in original SAP
        End If

        '=========================================================================================================

        'Pellets Stove
        '*************

        strTable = "991 RdSAP2009-Product_MH_SolidFuel_I"
        szCriteria = "BoilerCode = 691002" 'Boiler w/o insulated pipework

        '=========================================================================================================

        If sqlOpenConnection() Then
            If sqlOpenDR(dr, strTable, Nothing, szCriteria, Nothing, 0, 1) Then

                fFound = True

                strElectricityTariff = Nothing

                RE_Enhanced.NoOfHeatedRooms = RE_Enhanced.NoOfRooms

                RE_Enhanced.PrimaryHeatingType1 = "Individual heating system"
                RE_Enhanced.PrimaryHeatingType2 = "Wood pellets"
                RE_Enhanced.FuelCodePrimary = 23 'Wood pellets (main heating)

                RE_Enhanced.BoilerSelect = BOILER_SOURCE_DATABASE_SOLID_FUEL_I
                RE_Enhanced.BoilerManufacturer = dr.Item("Brand")
                RE_Enhanced.BoilerModel = dr.Item("Model")
                RE_Enhanced.BoilerVersion = dr.Item("Version")
                RE_Enhanced.BoilerEfficiency = dr.Item("Efficiency")
                RE_Enhanced.BoilerCode = dr.Item("BoilerCode")

                RE_Enhanced.PrimaryHeatingType3 = s_NA
                RE_Enhanced.PrimaryHeatingType4 = s_NA
                RE_Enhanced.HeatingCodePrimary = 0 'Not primary system
                RE_Enhanced.PrimaryHeatingControlType = "Programmer, room thermostat and TRVs"
                RE_Enhanced.HeatingCodeControls = 2106
                RE_Enhanced.FlueType = "Room Sealed"
                ' Fan assistance follows the row's FanAssistance column, read as True only for
                ' "Yes".
                RE_Enhanced.FanAssistedPresent = (dr.Item("FanAssistance") = "Yes")

                RE_Enhanced.PrimaryHeatingEmitterType = "Radiators"
                RE_Enhanced.MainsGasAvailable = False
                ' The main type comes from the product row, not a fixed text as in the heat pump
                ' and cogeneration installers.
                RE_Enhanced._MainType = dr.Item("MainType")
                RE_Enhanced._StoreType = s_NA
                RE_Enhanced._StoreVolume = 0
                RE_Enhanced._StoreInsulationType = s_NA
                RE_Enhanced._StoreInsulationThickness = 0

                RE_Enhanced.PrimaryHeatingGroup = 1 'Hot water central heating wet water-based
                RE_Enhanced.AutoFanAssisted = False
                RE_Enhanced.NoOfWarmAir = 0 'Not warm air

                RE_Enhanced.CondensingBoiler = False 'Not condensing

                RE_Enhanced.WaterHeatingType = "From main heating system"
                ' Hot water fuel is copied from PrimaryHeatingType2, which is "Wood pellets" at
                ' this point.
                RE_Enhanced.WaterHeatingFuel = RE_Enhanced.PrimaryHeatingType2 'Primary heating fuel = main water fuel

                ' With no cylinder, a normal-size foam-insulated one is added with stat and timer.
                ' Otherwise the existing size and insulation are kept, but the stat and timer are
                ' switched off.
                If fAddCylinder Then 'Add a cylinder if none in original SAP

                    RE_Enhanced.CylinderSize = "Normal (90-130 litres)"
                    RE_Enhanced.OtherCylinderSize = 0
                    RE_Enhanced.CylinderInsulationType = "Foam"
                    RE_Enhanced.CylinderInsulationThickness = "50mm"
                    RE_Enhanced.CylinderStatPresent = True
                    RE_Enhanced._TimerPresent = True

                Else

                    RE_Enhanced.CylinderStatPresent = False
                    RE_Enhanced._TimerPresent = False

                End If

                sqlCloseDR(dr)
            End If

            sqlCloseConnection()
        End If

        Return fFound

    End Function

    ''' <summary>
    ''' Installs a gas or LPG condensing boiler. It chooses between a combi code and a system code
    ''' depending on whether the dwelling has (or had) a cylinder. The optional flags let a caller
    ''' force gas, keep the existing cylinder, add a cylinder stat, set a single meter, or drop zone
    ''' control.
    ''' </summary>
    Function InstallGasLPGCondensingBoiler( _
        ByRef RE_Enhanced As RdSAP2009Data, _
        ByVal Energy_Normal As SAP2009Data, _
        Optional ByVal fChangeFuelToGas As Boolean = False, _
        Optional ByVal fChangeCylinder As Boolean = True, _
        Optional ByVal fInstallCylinderStat As Boolean = False, _
        Optional ByVal fChangeMeterType As Boolean = False, _
        Optional ByVal fKeepZoneControl As Boolean = True) As Boolean

        ''' <summary>
        ''' Requires RdSAP2009Data
        ''' </summary>

        Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
        Dim fFound As Boolean = False
        Dim fAddCylinder, fChangeCylindertoStorageCombi As Boolean
        Dim strTable, szCriteria As String

        ' Unlike the first three installers, the tariff is cleared before the lookup, so it is
        ' reset even when no product row is found.
        strElectricityTariff = Nothing

        'Cylinder
        'Add a cylinder if none in oroginal SAP 'OR if changed from combi'
        If RE_Enhanced.WaterHeatingType = "None" Then
            ' With no hot water at all, a combi is chosen and fChangeCylinder is forced True,
            ' which overrides the caller's argument.
            fAddCylinder = True
            fChangeCylindertoStorageCombi = False
            fChangeCylinder = True
        Else
            ' A zero OtherHotWaterVolume in the original SAP data means no cylinder existed. A
            ' storage combi is handled like that case and also forces fChangeCylinder True, so the
            ' caller cannot keep it.
            fAddCylinder = (Energy_Normal.OtherHotWaterVolume = 0) 'Add a cylinder if none in original SAP
            fChangeCylindertoStorageCombi = (RE_Enhanced.WaterHeatingType = "From storage combi boiler")
            If fChangeCylindertoStorageCombi Then
                fChangeCylinder = True 'If original behaviour is to change to storage cylinder - change the behaviour even if the cylinder is kept from the original
            End If
        End If

        'BOILER
        '******
        RE_Enhanced.NoOfHeatedRooms = RE_Enhanced.NoOfRooms
        ' These record changes, the optional fuel switch and BoilerSelect happen before the
        ' lookup, so they persist even when the function returns False.
        RE_Enhanced.PrimaryHeatingType1 = "Individual heating system"

        ' The fuel becomes gas only on request. Otherwise the record's existing
        ' PrimaryHeatingType2 decides between the gas and LPG codes below.
        If fChangeFuelToGas Then
            RE_Enhanced.PrimaryHeatingType2 = "Gas"
            RE_Enhanced.FuelCodePrimary = 1
        End If

        RE_Enhanced.BoilerSelect = BOILER_SOURCE_DATABASE_GAS_I
        'NB if change to storage cylinder need to change the boiler type to Gas/oil system without storage (combi)
        strTable = "991 RdSAP2009-Product_MH_GasOil_I"

        ' Any PrimaryHeatingType2 other than "Gas" selects the LPG codes. For example, gas with
        ' WaterHeatingType "From storage combi boiler" gives 690002. Gas with a cylinder in the
        ' original data gives 690001.
        If RE_Enhanced.PrimaryHeatingType2 = "Gas" Then
            If (fAddCylinder Or fChangeCylindertoStorageCombi) Then
                szCriteria = "BoilerCode = 690002" 'Combi Condensing
            Else
                szCriteria = "BoilerCode = 690001" 'System Condensing
            End If
        Else
            If (fAddCylinder Or fChangeCylindertoStorageCombi) Then
                szCriteria = "BoilerCode = 690005" 'LPG Combi Condensing
            Else
                szCriteria = "BoilerCode = 690004" 'LPG System Condensing
            End If
        End If

        If sqlOpenConnection() Then
            If sqlOpenDR(dr, strTable, Nothing, szCriteria, Nothing, 0, 1) Then

                fFound = True

                RE_Enhanced.BoilerManufacturer = dr.Item("Brand")
                RE_Enhanced.BoilerModel = dr.Item("Model")
                RE_Enhanced.BoilerVersion = dr.Item("Version")
                ' The boiler efficiency is the row's winter efficiency column.
                RE_Enhanced.BoilerEfficiency = dr.Item("EfficiencyWinter")
                RE_Enhanced.BoilerCode = dr.Item("BoilerCode")

                RE_Enhanced.PrimaryHeatingType3 = s_NA
                RE_Enhanced.PrimaryHeatingType4 = s_NA
                RE_Enhanced.HeatingCodePrimary = 0 'Not primary system

                ' The existing control setting survives only when it is "Time and temperature zone
                ' control" and fKeepZoneControl is True. In that case HeatingCodeControls is also
                ' left as it was. Every other case gets the standard controls 2106.
                If RE_Enhanced.PrimaryHeatingControlType <> "Time and temperature zone control" Or Not fKeepZoneControl Then
                    RE_Enhanced.PrimaryHeatingControlType = "Programmer, room thermostat and TRVs"
                    RE_Enhanced.HeatingCodeControls = 2106
                End If

                RE_Enhanced.FlueType = "Room Sealed"
                RE_Enhanced.FanAssistedPresent = (dr.Item("FanAssistance") = "Yes")

                RE_Enhanced.PrimaryHeatingEmitterType = "Radiators"
                RE_Enhanced.PrimaryHeatingGroup = 1 'Hot water central heating wet water-based
                ' Both fan flags read the same FanAssistance column, so they always agree after
                ' this install.
                RE_Enhanced.AutoFanAssisted = (dr.Item("FanAssistance") = "Yes")
                RE_Enhanced.NoOfWarmAir = 0 'Not warm air

                RE_Enhanced.CondensingBoiler = (dr.Item("Condensing") = "Condensing")
                RE_Enhanced._MainType = dr.Item("MainType")
                ' The store fields are taken from the product row rather than set to s_NA and 0 as
                ' in the other fuel installers.
                RE_Enhanced._StoreType = dr.Item("StoreType")
                RE_Enhanced._StoreVolume = dr.Item("StoreVolume")
                RE_Enhanced._StoreInsulationType = dr.Item("StoreInsulationType")
                RE_Enhanced._StoreInsulationThickness = dr.Item("StoreInsulationThickness")

                If RE_Enhanced.SecondaryHeatingType2 = "Portable electric htrs" Or fSecondaryHeatingAssumed Then
                    RE_Enhanced.SecondaryHeatingType1 = "None"
                    RE_Enhanced.SecondaryHeatingType2 = s_NA
                    If fHeatingSystemsSwitched And dblBoilerFraction2 > 0 Then RE_Enhanced.BoilerFraction_2 = dblBoilerFraction2
                End If

                ' The meter is changed only when asked. Otherwise MeterType is left as recorded.
                If fChangeMeterType Then RE_Enhanced.MeterType = "Single"

                'CYLINDER
                'add cylinder if none in original SAP
                If fChangeCylinder Then

                    ' On the combi route the water heating becomes "From combi boiler" and every
                    ' cylinder field is cleared, even for a former storage combi.
                    If fAddCylinder Or fChangeCylindertoStorageCombi Then

                        RE_Enhanced.WaterHeatingType = "From combi boiler"
                        RE_Enhanced.WaterHeatingFuel = RE_Enhanced.PrimaryHeatingType2
                        RE_Enhanced.CylinderSize = s_NA
                        RE_Enhanced.OtherCylinderSize = 0
                        RE_Enhanced.CylinderInsulationType = s_NA
                        RE_Enhanced.CylinderInsulationThickness = s_NA
                        RE_Enhanced.CylinderStatPresent = False
                        RE_Enhanced._TimerPresent = False
                    Else
                        RE_Enhanced.WaterHeatingType = "From main heating system"
                        RE_Enhanced.WaterHeatingFuel = RE_Enhanced.PrimaryHeatingType2 'Primary heating fuel = main
                        ' With solar heating present, the new cylinder is medium size instead of
                        ' normal. The rest of the cylinder defaults are the same either way.
                        If RE_Enhanced.SolarHeatingPresent Then
                            RE_Enhanced.CylinderSize = "Medium (131-170 litres)"
                        Else
                            RE_Enhanced.CylinderSize = "Normal (90-130 litres)"
                        End If
                        RE_Enhanced.OtherCylinderSize = 0
                        RE_Enhanced.CylinderInsulationType = "Foam"
                        RE_Enhanced.CylinderInsulationThickness = "50mm"
                        RE_Enhanced.CylinderStatPresent = True
                        RE_Enhanced._TimerPresent = True
                    End If

                Else

                    ' Reached only when fChangeCylinder is False, which requires existing water
                    ' heating that is not a storage combi. The stat is added to the existing
                    ' cylinder. The timer stays off when the original data showed no cylinder
                    ' volume.
                    If Not fChangeCylinder And fInstallCylinderStat Then
                        RE_Enhanced.CylinderStatPresent = True   'Add a cylinder stat to EXISTING cylinder in any case
                        If fAddCylinder Then
                            RE_Enhanced._TimerPresent = False 'No a cylinder to activate therefore no timer
                        Else
                            RE_Enhanced._TimerPresent = True
                        End If
                    End If

                End If

                sqlCloseDR(dr)
            End If
            ' Closed whenever the connection opened, whether or not the reader did.
            sqlCloseConnection()
        End If

        Return fFound

    End Function

    ''' <summary>
    ''' Installs an oil condensing boiler, choosing combi 690007 or system 690006 by the same
    ''' cylinder rules as the gas installer. Controls are always reset to 2106, mains gas is marked
    ''' unavailable, and secondary heating and the meter are not touched.
    ''' </summary>
    Function InstallOilCondensingBoiler( _
        ByRef RE_Enhanced As RdSAP2009Data, _
        ByVal Energy_Normal As SAP2009Data, _
        Optional ByVal fChangeCylinder As Boolean = True, _
        Optional ByVal fInstallCylinderStat As Boolean = False) As Boolean

        ''' <summary>
        ''' Requires RdSAP2009Data
        ''' </summary>

        Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
        Dim fFound As Boolean = False
        Dim fAddCylinder, fChangeCylindertoStorageCombi As Boolean
        Dim strTable, szCriteria As String

        ' Cleared before the lookup, so the tariff is reset even when no product is found.
        strElectricityTariff = Nothing

        'Add a cylinder if none in oroginal SAP 'OR if changed from combi'
        If RE_Enhanced.WaterHeatingType = "None" Then
            fAddCylinder = True
            fChangeCylindertoStorageCombi = False
            ' No hot water forces the cylinder branch regardless of the caller's fChangeCylinder.
            fChangeCylinder = True
        Else
            fAddCylinder = (Energy_Normal.OtherHotWaterVolume = 0) 'Add a cylinder if none in original SAP
            fChangeCylindertoStorageCombi = (RE_Enhanced.WaterHeatingType = "From storage combi boiler")
            If fChangeCylindertoStorageCombi Then fChangeCylinder = True 'If original behaviour is to change to storage cylinder - change the behaviour even if the cylinder is kept from the original
        End If

        '=========================================================================================================

        'OIL
        '***
        RE_Enhanced.PrimaryHeatingType1 = "Individual heating system"
        RE_Enhanced.NoOfHeatedRooms = RE_Enhanced.NoOfRooms

        ' The same BoilerSelect constant and table as the gas installer are used; only the
        ' BoilerCode differs.
        RE_Enhanced.BoilerSelect = BOILER_SOURCE_DATABASE_GAS_I
        'NB if change to storage cylinder need to change the boiler type to Gas/oil system without storage (combi)
        strTable = "991 RdSAP2009-Product_MH_GasOil_I"

        If (fAddCylinder Or fChangeCylindertoStorageCombi) Then
            szCriteria = "BoilerCode = 690007" 'Combi Condensing
        Else
            szCriteria = "BoilerCode = 690006" 'System Condensing
        End If

        If sqlOpenConnection() Then
            If sqlOpenDR(dr, strTable, Nothing, szCriteria, Nothing, 0, 1) Then

                fFound = True

                RE_Enhanced.BoilerManufacturer = dr.Item("Brand")
                RE_Enhanced.BoilerModel = dr.Item("Model")
                RE_Enhanced.BoilerVersion = dr.Item("Version")
                RE_Enhanced.BoilerEfficiency = dr.Item("EfficiencyWinter")
                RE_Enhanced.BoilerCode = dr.Item("BoilerCode")

                RE_Enhanced.PrimaryHeatingType3 = s_NA
                RE_Enhanced.PrimaryHeatingType4 = s_NA
                RE_Enhanced.HeatingCodePrimary = 0 'Not primary system
                RE_Enhanced.PrimaryHeatingControlType = "Programmer, room thermostat and TRVs"
                RE_Enhanced.HeatingCodeControls = 2106
                RE_Enhanced.FlueType = "Room Sealed"
                RE_Enhanced.FanAssistedPresent = (dr.Item("FanAssistance") = "Yes")

                RE_Enhanced.PrimaryHeatingEmitterType = "Radiators"

                RE_Enhanced.MainsGasAvailable = False
                RE_Enhanced.PrimaryHeatingGroup = 1 'Hot water central heating wet water-based
                RE_Enhanced.AutoFanAssisted = (dr.Item("FanAssistance") = "Yes")
                RE_Enhanced.NoOfWarmAir = 0 'Not warm air

                RE_Enhanced.CondensingBoiler = (dr.Item("Condensing") = "Condensing")
                RE_Enhanced._MainType = dr.Item("MainType")
                RE_Enhanced._StoreType = dr.Item("StoreType")
                RE_Enhanced._StoreVolume = dr.Item("StoreVolume")
                RE_Enhanced._StoreInsulationType = dr.Item("StoreInsulationType")
                RE_Enhanced._StoreInsulationThickness = dr.Item("StoreInsulationThickness")

                '*********

                'add cylinder if none in original SAP
                If fChangeCylinder Then

                    If fAddCylinder Or fChangeCylindertoStorageCombi Then

                        ' The oil combi route writes "From storage combi boiler", whereas the gas
                        ' installer writes "From combi boiler" on the same route.
                        RE_Enhanced.WaterHeatingType = "From storage combi boiler"
                        RE_Enhanced.WaterHeatingFuel = "Oil"
                        RE_Enhanced.CylinderSize = s_NA
                        RE_Enhanced.OtherCylinderSize = 0
                        RE_Enhanced.CylinderInsulationType = s_NA
                        RE_Enhanced.CylinderInsulationThickness = s_NA
                        RE_Enhanced.CylinderStatPresent = False
                        RE_Enhanced._TimerPresent = False

                    Else

                        RE_Enhanced.WaterHeatingType = "From main heating system"
                        ' The hot water fuel is fixed as "Oil" here rather than copied from
                        ' PrimaryHeatingType2, which this function never sets.
                        RE_Enhanced.WaterHeatingFuel = "Oil"
                        If RE_Enhanced.SolarHeatingPresent Then
                            RE_Enhanced.CylinderSize = "Medium (131-170 litres)"
                        Else
                            RE_Enhanced.CylinderSize = "Normal (90-130 litres)"
                        End If

                        RE_Enhanced.OtherCylinderSize = 0
                        RE_Enhanced.CylinderInsulationType = "Foam"
                        RE_Enhanced.CylinderInsulationThickness = "50mm"
                        RE_Enhanced.CylinderStatPresent = True
                        RE_Enhanced._TimerPresent = True

                    End If

                Else

                    ' As in the gas installer, this applies only when the existing cylinder is
                    ' kept. The stat is always added, and the timer depends on whether the
                    ' original data had a hot water volume.
                    If Not fChangeCylinder And fInstallCylinderStat Then
                        RE_Enhanced.CylinderStatPresent = True   'Add a cylinder stat to EXISTING cylinder in any case
                        If fAddCylinder Then
                            RE_Enhanced._TimerPresent = False 'No a cylinder to activate therefore no timer
                        Else
                            RE_Enhanced._TimerPresent = True
                        End If
                    End If

                End If

                sqlCloseDR(dr)

            End If

            ' Runs whenever the connection opened. When no row was read, the control, fan and
            ' cylinder fields stay as they were, but the tariff, room count, heating type and
            ' BoilerSelect have already been changed.
            sqlCloseConnection()

        End If

        Return fFound

    End Function

#End Region

End Class
