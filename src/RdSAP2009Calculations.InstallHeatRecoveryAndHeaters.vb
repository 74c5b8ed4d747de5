' Rewrites the heating fields of an RdSAP2009Data record in place so that it describes an
' illustrative upgraded system: a condensing combi boiler, a flue-gas or waste-water heat recovery
' product, a gas warm air unit, or off-peak storage heaters. Each database-backed method opens a
' connection, reads a single row from a fixed table, copies its columns into the record and
' returns True only when that row was found. Several methods clear the shared strElectricityTariff
' field before changing the main system. CopyMainHeatingSystem1 reads the first main system's
' fields, so it only gives a useful second system after those fields are final. Option Compare
' Text makes every string comparison below case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

    ''' <summary>
    ''' Picks one fixed boiler by fuel: product 690003 with storage combi water heating when the
    ''' primary fuel is "Gas", otherwise 690005 with plain combi water heating. The fields set
    ''' before the query stay changed even when no row is found and False is returned.
    ''' </summary>
    Public Function InstallCondensingCPSU(ByRef RE_Enhanced As RdSAP2009Data, _
                                          ByVal Energy_Normal As SAP2009Data, _
                                          Optional ByVal fChangeFuelToGas As Boolean = False) As Boolean

        Dim SQLR As SqlDataReader = Nothing
        Dim fIllustrativeProcessed As Boolean = False

        Dim strTable As String
        Dim WaterHeating As String
        Dim strWhere As String

        strElectricityTariff = Nothing
        ' Every room is counted as heated once the new central system is in place.
        RE_Enhanced.NoOfHeatedRooms = RE_Enhanced.NoOfRooms
        RE_Enhanced.PrimaryHeatingType1 = "Individual heating system"
        If fChangeFuelToGas Then
            RE_Enhanced.PrimaryHeatingType2 = "Gas"
            RE_Enhanced.FuelCodePrimary = 1
        End If
        RE_Enhanced.BoilerSelect = BOILER_SOURCE_DATABASE_GAS_I
        strTable = "991 RdSAP2009-Product_MH_GasOil_I"
        ' The test runs after the optional fuel switch, so fChangeFuelToGas = True always takes
        ' the gas branch; with it False, a record on "Oil" gets product 690005.
        If (RE_Enhanced.PrimaryHeatingType2 = "Gas") Then
            WaterHeating = "From storage combi boiler"
            strWhere = "BoilerCode = 690003"
        Else
            WaterHeating = "From combi boiler"
            strWhere = "BoilerCode = 690005"
        End If

        If sqlOpenConnection() Then
            If sqlOpenDR(SQLR, strTable, , strWhere, , , 1) Then
                fIllustrativeProcessed = True

                RE_Enhanced.BoilerManufacturer = SQLR("Brand")
                RE_Enhanced.BoilerModel = SQLR("Model")
                RE_Enhanced.BoilerVersion = SQLR("Version")
                RE_Enhanced.BoilerEfficiency = SQLR("EfficiencyWinter")
                RE_Enhanced.BoilerCode = SQLR("BoilerCode")
                RE_Enhanced.PrimaryHeatingType3 = s_NA
                RE_Enhanced.PrimaryHeatingType4 = s_NA
                RE_Enhanced.HeatingCodePrimary = 0
                RE_Enhanced.PrimaryHeatingControlType = "Programmer, room thermostat and TRVs"
                RE_Enhanced.HeatingCodeControls = 2106
                RE_Enhanced.FlueType = "Room Sealed"
                ' Fan assistance is True only when the column holds "Yes"; any other value gives
                ' False.
                RE_Enhanced.FanAssistedPresent = (SQLR("FanAssistance") = "Yes")
                RE_Enhanced.PrimaryHeatingEmitterType = "Radiators"
                ' Tied to the flag, so a record that already had mains gas is set to False unless
                ' the fuel was switched here.
                RE_Enhanced.MainsGasAvailable = fChangeFuelToGas
                RE_Enhanced.PrimaryHeatingGroup = 1
                RE_Enhanced.AutoFanAssisted = (SQLR("FanAssistance") = "Yes")
                RE_Enhanced.NoOfWarmAir = 0
                RE_Enhanced.CondensingBoiler = (SQLR("Condensing") = "Condensing")

                ' Water heating follows the new boiler: its fuel is the primary fuel and the store
                ' details come from the product row. The separate cylinder fields become s_NA,
                ' with no cylinder thermostat and no timer.
                RE_Enhanced._MainType = SQLR("MainType")
                RE_Enhanced._StoreType = SQLR("StoreType")
                RE_Enhanced._StoreVolume = SQLR("StoreVolume")
                RE_Enhanced._StoreInsulationType = SQLR("StoreInsulationType")
                RE_Enhanced._StoreInsulationThickness = SQLR("StoreInsulationThickness")
                RE_Enhanced.WaterHeatingType = WaterHeating
                RE_Enhanced.WaterHeatingFuel = RE_Enhanced.PrimaryHeatingType2
                RE_Enhanced.CylinderSize = s_NA
                RE_Enhanced.OtherCylinderSize = 0
                RE_Enhanced.CylinderInsulationType = s_NA
                RE_Enhanced.CylinderInsulationThickness = s_NA
                RE_Enhanced.CylinderStatPresent = False
                RE_Enhanced._TimerPresent = False

                sqlCloseDR(SQLR)
            End If
            sqlCloseConnection()
        End If
        Return fIllustrativeProcessed
    End Function

    ''' <summary>
    ''' Fills the first FGHRS slot from product 694001 when the primary fuel is "Gas", otherwise
    ''' from 694002. The record is changed only when the row is found, and that is also the only
    ''' case that returns True.
    ''' </summary>
    Public Function InstallFGHRS(ByRef RE_Enhanced As RdSAP2009Data) As Boolean
        Dim SQLR As SqlDataReader = Nothing
        Dim strWhere As String
        Dim strTable As String
        Dim fIllustrativeProcessed As Boolean = False

        strTable = "991 RdSAP2009-Product_FGHRS_I"
        If (RE_Enhanced.PrimaryHeatingType2 = "Gas") Then
            strWhere = "ProductCode = 694001"
        Else
            strWhere = "ProductCode = 694002"
        End If

        If sqlOpenConnection() Then
            If sqlOpenDR(SQLR, strTable, , strWhere, , , 1) Then
                fIllustrativeProcessed = True

                RE_Enhanced._FGHRSIllustrative1 = True
                RE_Enhanced.FGHRSPresent1 = True
                RE_Enhanced.FGHRSCode1 = SQLR("ProductCode")
                RE_Enhanced.FGHRSManufacturer1 = SQLR("Brand")
                RE_Enhanced.FGHRSModel1 = SQLR("Model")
                RE_Enhanced.FGHRSVersion1 = SQLR("Version")
                ' True only for the exact close-coupled store text; every other HeatStore value
                ' gives False.
                RE_Enhanced.FGHRSCloseCoupledStore1 = (SQLR("HeatStore") = "Close-coupled external store")
                RE_Enhanced.FGHRSPVPresent1 = (SQLR("Photovoltaic") = "Yes")
                ' The PV details are zeroed or set to s_NA even when the product row reports a
                ' photovoltaic panel.
                RE_Enhanced.FGHRSPVPower1 = 0.0#
                RE_Enhanced.FGHRSPVAngle1 = s_NA
                RE_Enhanced.FGHRSPVOrientation1 = s_NA
                RE_Enhanced.FGHRSPVShading1 = s_NA

                sqlCloseDR(SQLR)
            End If
            sqlCloseConnection()
        End If
        Return fIllustrativeProcessed
    End Function

    ''' <summary>
    ''' Fills the first WWHRS slot from the single product 695001, whatever the heating fuel.
    ''' </summary>
    Public Function InstallWWHRS(ByRef RE_Enhanced As RdSAP2009Data) As Boolean
        Dim SQLR As SqlDataReader = Nothing
        Dim strWhere As String
        Dim strTable As String
        Dim fIllustrativeProcessed As Boolean = False

        strTable = "991 RdSAP2009-Product_WWHRS_I"
        strWhere = "ProductCode = 695001"

        If sqlOpenConnection() Then
            If sqlOpenDR(SQLR, strTable, , strWhere, , , 1) Then
                fIllustrativeProcessed = True

                RE_Enhanced._WWHRSIllustrative1 = True
                RE_Enhanced.WWHRSPresent1 = True
                RE_Enhanced.WWHRSCode1 = SQLR("ProductCode")
                RE_Enhanced.WWHRSManufacturer1 = SQLR("Brand")
                RE_Enhanced.WWHRSModel1 = SQLR("Model")
                RE_Enhanced.WWHRSVersion1 = SQLR("Version")
                ' The shower counts come from fields already on the record, Rooms3 for showers
                ' over a bath and Rooms2 for showers without one, so those must be set before this
                ' call.
                RE_Enhanced.WWHRSShowersBath1 = RE_Enhanced.WWHRSRooms3
                RE_Enhanced.WWHRSShowersNoBath1 = RE_Enhanced.WWHRSRooms2

                sqlCloseDR(SQLR)
            End If
            sqlCloseConnection()
        End If

        Return fIllustrativeProcessed
    End Function

    ''' <summary>
    ''' Sets a list-based gas warm air unit with a fixed 76% efficiency, group 5 and one warm air
    ''' unit, without any database lookup. PrimaryHeatingType1, the fuel and the controls are left
    ''' as they were.
    ''' </summary>
    Public Sub InstallWarmAirUnit(ByRef RE_Enhanced As RdSAP2009Data)

        strElectricityTariff = Nothing
        RE_Enhanced.BoilerSelect = BOILER_SOURCE_LIST
        RE_Enhanced.BoilerManufacturer = s_NA
        RE_Enhanced.BoilerModel = s_NA
        RE_Enhanced.BoilerVersion = s_NA
        RE_Enhanced.PrimaryHeatingType3 = "Gas fired warm air, bal or open flue"
        RE_Enhanced.PrimaryHeatingType4 = "Ducted on/off control, post-1998"
        RE_Enhanced.BoilerEfficiency = 76.0#
        RE_Enhanced.HeatingCodePrimary = 0
        RE_Enhanced.FlueType = "Room sealed"
        RE_Enhanced.FanAssistedPresent = True
        RE_Enhanced.PrimaryHeatingEmitterType = s_NA
        RE_Enhanced.PrimaryHeatingGroup = 5
        RE_Enhanced.AutoFanAssisted = False
        RE_Enhanced.NoOfWarmAir = 1
        RE_Enhanced.CondensingBoiler = False

        ' Only the pre-1998 circulator is moved to its post-1998 form; every other water heating
        ' type is kept.
        If RE_Enhanced.WaterHeatingType = "From circulator built into a gas warm air system, pre 1998" Then
            RE_Enhanced.WaterHeatingType = "From circulator built into a gas warm air system, post 1998"
        End If

    End Sub

    ''' <summary>
    ''' Sets list-based fan storage heaters with automatic charge control at 100% efficiency,
    ''' switching to Electricity on a Dual meter by default. The heating group, fan, warm air and
    ''' condensing flags come from the heating systems table. The return value only says whether
    ''' that lookup found a row, because the record is changed either way.
    ''' </summary>
    Public Function InstallStorageHeaters(ByRef RE_Enhanced As RdSAP2009Data, ByRef Energy_Normal As SAP2009Data, _
                                          Optional ByVal fChangeFuelToOffPeak As Boolean = True, _
                                          Optional ByVal fChangeImmersion As Boolean = True _
                                          ) As Boolean
        Dim SQLR As SqlDataReader = Nothing
        Dim strWhere As String
        Dim strTable As String
        Dim ElectricityTariff As String
        Dim fIllustrativeProcessed As Boolean = False

        strElectricityTariff = Nothing
        RE_Enhanced.PrimaryHeatingType1 = "Individual heating system"
        If (fChangeFuelToOffPeak) Then
            RE_Enhanced.PrimaryHeatingType2 = "Electricity"
            RE_Enhanced.MeterType = "Dual"
        End If
        RE_Enhanced.BoilerSelect = BOILER_SOURCE_LIST
        RE_Enhanced.BoilerManufacturer = s_NA
        RE_Enhanced.BoilerModel = s_NA
        RE_Enhanced.BoilerVersion = s_NA
        RE_Enhanced.PrimaryHeatingType3 = "Storage rads off peak"
        RE_Enhanced.PrimaryHeatingType4 = "Fan storage htrs"
        RE_Enhanced.PrimaryHeatingControlType = "Automatic charge control"
        RE_Enhanced.BoilerEfficiency = 100.0#
        RE_Enhanced.FlueType = s_NA
        RE_Enhanced.FanAssistedPresent = False
        RE_Enhanced.PrimaryHeatingEmitterType = s_NA
        RE_Enhanced.MainsGasAvailable = False

        RE_Enhanced.BoilerCode = 0
        RE_Enhanced.HeatingCodePrimary = 0
        strWhere = Nothing
        ' strWhere starts as Nothing, which VB's & treats as an empty string. Each type value
        ' passes through sqlText before being joined into the filter.
        strWhere = strWhere & "PrimaryHeatingType = " & sqlText(RE_Enhanced.PrimaryHeatingType1) & " AND "
        strWhere = strWhere & "PrimaryHeatingFuel = " & sqlText(RE_Enhanced.PrimaryHeatingType2) & " AND "
        strWhere = strWhere & "BoilerType = " & sqlText(RE_Enhanced.PrimaryHeatingType3) & " AND "
        strWhere = strWhere & "BoilerOptions = " & sqlText(RE_Enhanced.PrimaryHeatingType4) & " AND "
        ' Rows flagged as excluded from RdSAP are never matched.
        strWhere &= "ExcludeRDSAP = 0" ' RDSAP Table Selection

        strTable = "991 RdSAP2009-SAP_HeatingSystems"
        If sqlOpenConnection() Then
            If sqlOpenDR(SQLR, strTable, , strWhere, , , 1) Then
                fIllustrativeProcessed = True
                RE_Enhanced.PrimaryHeatingGroup = SQLR("Group")
                RE_Enhanced.AutoFanAssisted = SQLR("AutoFanAssisted")
                ' The WarmAir column is used directly as a Boolean and turned into a count of 0 or
                ' 1.
                If (SQLR("WarmAir")) Then
                    RE_Enhanced.NoOfWarmAir = 1
                Else
                    RE_Enhanced.NoOfWarmAir = 0
                End If
                RE_Enhanced.CondensingBoiler = SQLR("Condensing")
            End If
            sqlCloseDR(SQLR)
            sqlCloseConnection()
        End If

        ' Fallback when no row matched: group 4, no fan, no warm air and not condensing, so the
        ' record is still complete.
        If (Not fIllustrativeProcessed) Then
            RE_Enhanced.PrimaryHeatingGroup = 4
            RE_Enhanced.AutoFanAssisted = False
            RE_Enhanced.NoOfWarmAir = 0
            RE_Enhanced.CondensingBoiler = False
        End If

        ' Electric panel heaters are added as secondary heating only when there was none; an
        ' existing secondary system is kept.
        If RE_Enhanced.SecondaryHeatingType1 = "None" Then
            RE_Enhanced.SecondaryHeatingType1 = "Electricity"
            RE_Enhanced.SecondaryHeatingType2 = "Panel, conv or radiant emitters"
        End If

        ' The off-peak immersion flag is only set when the fuel was switched here; otherwise it
        ' keeps its previous value.
        If fChangeImmersion Then
            RE_Enhanced.WaterHeatingType = "Electric dual immersion"
            If fChangeFuelToOffPeak Then RE_Enhanced.ElectricImmersionOffPeak = True
            ' The tariff comes from the meter and the new system types and decides the water fuel.
            ' For example, Tariff_7 gives Fuel_7L with an off-peak immersion and Fuel_7H without
            ' one, Tariff_24 has a single fuel, and any other tariff gives Fuel_Standard.
            ElectricityTariff = RDGetElectricityTariff(RE_Enhanced.MeterType, _
                                                        RE_Enhanced.BoilerSelect, _
                                                        RE_Enhanced.PrimaryHeatingType3, RE_Enhanced.PrimaryHeatingType4)
            If (ElectricityTariff = Tariff_7) Then
                RE_Enhanced.WaterHeatingFuel = IIf(RE_Enhanced.ElectricImmersionOffPeak, Fuel_7L, Fuel_7H)
            ElseIf (ElectricityTariff = Tariff_10) Then
                RE_Enhanced.WaterHeatingFuel = IIf(RE_Enhanced.ElectricImmersionOffPeak, Fuel_10L, Fuel_10H)
            ElseIf (ElectricityTariff = Tariff_24) Then
                RE_Enhanced.WaterHeatingFuel = Fuel_24
            Else
                RE_Enhanced.WaterHeatingFuel = Fuel_Standard
            End If
            ' The water fuel code stays 39 whichever tariff branch was taken. The cylinder is then
            ' set to large, with 50mm foam and a thermostat.
            RE_Enhanced.FuelCodeWater = 39
            RE_Enhanced.CylinderSize = "Large (Greater than 170 litres)"
            RE_Enhanced.OtherCylinderSize = 0
            RE_Enhanced.CylinderInsulationType = "Foam"
            RE_Enhanced.CylinderInsulationThickness = "50mm"
            RE_Enhanced.CylinderStatPresent = True
        End If

        Return fIllustrativeProcessed

    End Function

    ''' <summary>
    ''' Copies the first main system into the "_2" fields, with PrimaryHeatingType1_2 always set to
    ''' an individual system. Fuel code, mains gas and water heating fields are not copied.
    ''' </summary>
    Public Sub CopyMainHeatingSystem1(ByRef RE_Enhanced As RdSAP2009Data)

        RE_Enhanced.PrimaryHeatingType1_2 = "Individual heating system"
        RE_Enhanced.PrimaryHeatingType2_2 = RE_Enhanced.PrimaryHeatingType2
        RE_Enhanced.BoilerSelect_2 = RE_Enhanced.BoilerSelect
        RE_Enhanced.BoilerManufacturer_2 = RE_Enhanced.BoilerManufacturer
        RE_Enhanced.BoilerModel_2 = RE_Enhanced.BoilerModel
        RE_Enhanced.BoilerVersion_2 = RE_Enhanced.BoilerVersion
        RE_Enhanced.BoilerCode_2 = RE_Enhanced.BoilerCode
        RE_Enhanced.PrimaryHeatingType3_2 = RE_Enhanced.PrimaryHeatingType3
        RE_Enhanced.PrimaryHeatingType4_2 = RE_Enhanced.PrimaryHeatingType4
        RE_Enhanced.HeatingCodePrimary_2 = RE_Enhanced.HeatingCodePrimary
        RE_Enhanced.BoilerEfficiency_2 = RE_Enhanced.BoilerEfficiency
        RE_Enhanced.PrimaryHeatingControlType_2 = RE_Enhanced.PrimaryHeatingControlType
        RE_Enhanced.HeatingCodeControls_2 = RE_Enhanced.HeatingCodeControls
        ' Controls are kept only for time and temperature zone control. Any other control, such as
        ' "Automatic charge control", becomes programmer, room thermostat and TRVs with code 2106.
        If (RE_Enhanced.PrimaryHeatingControlType_2 <> "Time and temperature zone control") Then
            RE_Enhanced.PrimaryHeatingControlType_2 = "Programmer, room thermostat and TRVs"
            RE_Enhanced.HeatingCodeControls_2 = 2106
        End If

        RE_Enhanced.FlueType_2 = RE_Enhanced.FlueType
        RE_Enhanced.FanAssistedPresent_2 = RE_Enhanced.FanAssistedPresent
        RE_Enhanced.PrimaryHeatingEmitterType_2 = RE_Enhanced.PrimaryHeatingEmitterType
        RE_Enhanced.PrimaryHeatingGroup_2 = RE_Enhanced.PrimaryHeatingGroup
        RE_Enhanced.AutoFanAssisted_2 = RE_Enhanced.AutoFanAssisted
        RE_Enhanced.NoOfWarmAir_2 = RE_Enhanced.NoOfWarmAir
        RE_Enhanced.CondensingBoiler_2 = RE_Enhanced.CondensingBoiler
    End Sub


End Class
