' Computes the renewable contributions to the rating: solar water heating as a chain of worksheet
' values H1 to H18, photovoltaic generation, and micro wind turbine generation. Each routine reads
' inputs from the Energy record and writes results into the Calculations record. The solar routine
' reads the monthly values aField45 and aField41 and the daily demand dblField43, which it never
' sets, so they must already be filled. The PV and wind routines likewise read electricity prices
' already held in Calculations. Generated or saved energy is stored as negative values, so the
' emissions and primary energy derived from it are negative too, and Option Compare Text makes
' every string equality test here case-insensitive.
Option Compare Text

Imports System.Data.SqlClient

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "Solar Water Heating"
    ''' <summary>
    ''' Takes one of three paths. With no solar system but WWHRS present it only runs the WWHRS
    ''' calculation and leaves aField63 untouched. With a solar system it works through H1 to H17
    ''' and spreads H17 over the months into aField63. With neither it clears aField63. fRtn is
    ''' never changed, so it returns True on every path.
    ''' </summary>
    Private Function CalculateSAP_Solar(ByRef Energy As SAP2009Data, _
          ByRef Calculations As SAP2009XMLresults) As Boolean

        ' Holds one month's solar input only until it is copied into aField63.
        Dim dblH18 As Double

        Dim atblMonthlyFactor As Object

        Dim fRtn As Boolean

        Dim strAngle As String

        Dim sngValue As Double

        Dim dblValue As Double

        Dim intCounter As Integer

        atblMonthlyFactor = Nothing

        fRtn = True

        ' When solar heating is present, WWHRS is dealt with inside the solar branch at the H8
        ' step instead of here.
        If Not Energy.SolarHeatingPresent And Energy.WWHRSPresent1 Then
            '' No solar water heating, WWHRS present
            CalculateSAP_WWHRS(Energy, Calculations)
        Else

            If Energy.SolarHeatingPresent Then

                '' H1 Aperture area
                Calculations.dblH1 = Energy.SolarHeatingArea

                ' Gross area is converted to aperture area by a per-collector-type multiplier; any
                ' other area type, or an unrecognised collector type, keeps the area as entered.
                ' For example, a 4 m2 gross glazed flat plate gives H1 = 3.6.
                If Energy.SolarHeatingAreaType = "Gross" Then
                    If Energy.SolarHeatingCollectorType = "Evacuated tube" Then
                        ' Evacuated tube gross area is scaled by the REFERENCE_WINDOW_GVALUE
                        ' constant.
                        Calculations.dblH1 = Calculations.dblH1 * REFERENCE_WINDOW_GVALUE

                    ElseIf Energy.SolarHeatingCollectorType = "Flat plate - glazed" Then
                        Calculations.dblH1 = Calculations.dblH1 * 0.9

                    ElseIf Energy.SolarHeatingCollectorType = "Unglazed" Then
                        Calculations.dblH1 = Calculations.dblH1 * 1.0

                    End If
                End If

                '' H2 Zero-loss collector efficiency
                If Energy.SolarHeatingZLCEfficiencyKnown Then
                    ' A known efficiency is used exactly as entered; otherwise the per-type
                    ' default is used.
                    Calculations.dblH2 = Energy.SolarHeatingZLCEfficiency
                Else
                    ' GetDefaultZLCEfficiency returns 0 for an unrecognised collector type.
                    Calculations.dblH2 = GetDefaultZLCEfficiency(Energy.SolarHeatingCollectorType)
                End If

                '' H3 Collector heat loss coefficient
                If Energy.SolarHeatingCollectorHeatLossKnown Then
                    ' A known heat loss coefficient overrides the per-type default below; H4 is
                    ' then H3 divided by H2.
                    Calculations.dblH3 = Energy.SolarHeatingCollectorHeatLoss
                Else
                    Calculations.dblH3 = GetDefaultCollectorHeatLoss(Energy.SolarHeatingCollectorType)
                End If

                '' H4 =H3/H2
                Calculations.dblH4 = Calculations.dblH3 / Calculations.dblH2

                '' H5 Annual solar radiation
                Calculations.dblH5 = GetSolarRadiation(Energy.SolarHeatingCollectorOrientation, Energy.SolarHeatingCollectorAngle)

                ' Only when the latest fuel prices are in use is annual radiation H5 scaled by the
                ' regional factor for ITRegion; otherwise H5 stays the plain table value.
                If UseLatestFuelPrices Then
                    Dim dblH5_RHI_Factor As Double
                    dblH5_RHI_Factor = GetRHI_RegionalFactor(Energy.ITRegion)
                    Calculations.dblH5 = Calculations.dblH5 * dblH5_RHI_Factor
                End If

                '' H6 Overshading factor
                Calculations.dblH6 = GetSolarShading(Energy.SolarHeatingShading)

                '' H7 =H1*H2*H5*H6
                Calculations.dblH7 = Calculations.dblH1 * Calculations.dblH2 * Calculations.dblH5 * Calculations.dblH6

                '' Annual hot water demand
                dblValue = 0
                ' Sums the twelve monthly entries of aField45 (indices 0 to 11) into the annual
                ' demand that divides H7 for H8.
                For intCounter = 1 To 12
                    dblValue = dblValue + Calculations.aField45(intCounter - 1)
                Next

                '' H8 Solar-to-load ratio
                If Energy.WWHRSPresent1 Then
                    ' With WWHRS present, H8 is not assigned in this routine; the WWHRS
                    ' calculation runs instead, and H9 is computed from whatever H8 the
                    ' Calculations record then holds.
                    CalculateSAP_WWHRS(Energy, Calculations)
                Else
                    ' H8 compares collector output with annual demand; for example, H7 = 1500 over
                    ' a demand of 3000 gives 0.5.
                    Calculations.dblH8 = Calculations.dblH7 / dblValue
                End If

                '' H9 =1-EXP(-1/H8)
                If Calculations.dblH8 > 0 Then
                    ' With H8 = 0.5, H9 = 1 - exp(-2), which is about 0.865. An H8 of zero or
                    ' below skips the exponent and sets H9 to 0.
                    Calculations.dblH9 = 1 - Math.Exp(-1 / Calculations.dblH8)

                    '' Reduced utilisation where there is no cylinder thermostat
                    If Not IsBoilerEfficiencySourceDatabase_Cogen(Energy.BoilerSelect) And IsWH_FromMainHeatingSystem(Energy.HotWaterHeatingType) And Not IsWH_FromCPSU(Energy.HotWaterHeatingType) And Not IsWH_FromElectricCPSU(Energy.HotWaterHeatingType) And Not IsWH_FromCombi(Energy.HotWaterHeatingType) And Not IsWH_FromStorageCombi(Energy.HotWaterHeatingType) And Not IsWH_FromCogen(Energy.HotWaterHeatingType) And Not IsWH_FromHeatPump(Energy.HotWaterHeatingType) And Not IsWH_Instantaneous(Energy.HotWaterHeatingType) And Not Energy.CylinderStatPresent Then
                        ' Reached when water comes from the main system, is none of the listed
                        ' excluded heater types, the boiler is not a database cogeneration entry,
                        ' and there is no cylinder thermostat. Only the first matching branch of
                        ' this chain applies, so H9 is cut by 10 percent at most once.
                        Calculations.dblH9 = Calculations.dblH9 * 0.9
                    ElseIf IsWH_RangeCooker(Energy.HotWaterHeatingType) And Not Energy.CylinderStatPresent Then
                        Calculations.dblH9 = Calculations.dblH9 * 0.9
                    ElseIf IsWH_FromGasBackBoiler(Energy.HotWaterHeatingType) And Not Energy.CylinderStatPresent Then
                        Calculations.dblH9 = Calculations.dblH9 * 0.9
                    ElseIf IsWH_FromSecondaryHeating(Energy.HotWaterHeatingType) And Energy.SecondaryHeatingSubType = "Stove, pellet fired, boiler, no rads" And Not Energy.CylinderStatPresent Then
                        Calculations.dblH9 = Calculations.dblH9 * 0.9
                    ElseIf IsWH_BoilerCirculator(Energy.HotWaterHeatingType) And Not Energy.CylinderStatPresent Then
                        Calculations.dblH9 = Calculations.dblH9 * 0.9
                    End If
                Else
                    Calculations.dblH9 = 0
                End If

                '' H10 =IF(H4>=20,0.693-0.0108*H4,0.97-0.0367*H4+0.0006*H4^2)
                If Calculations.dblH4 < 20 Then
                    ' With the flat-plate defaults 6 / 0.75, H4 = 8 and H10 = 0.97 - 0.2936 +
                    ' 0.0384 = 0.7148. From H4 = 20 upwards the linear form 0.693 - 0.0108 * H4 is
                    ' used instead.
                    Calculations.dblH10 = 0.97 - 0.0367 * Calculations.dblH4 + 0.0006 * Calculations.dblH4 ^ 2
                Else
                    Calculations.dblH10 = 0.693 - 0.0108 * Calculations.dblH4
                End If

                '' H11 Dedicated solar storage volume
                Calculations.dblH11 = Energy.SolarHeatingStorageVolume

                ' H13, the effective solar volume, is worked out in one of three ways depending on
                ' the storage type; H12 is the cylinder volume, and it is non-zero only for a
                ' combined cylinder.
                If Energy.SolarHeatingStorageVolumeType = "Combined cylinder" Then
                    ' TB_SOURCE_OTHER means the volume comes from the free-entry
                    ' OtherHotWaterVolume. Otherwise the HotWaterVolume text is converted with
                    ' Val, which yields 0 for text that does not start with a number.
                    If Energy.HotWaterVolume = TB_SOURCE_OTHER Then
                        Calculations.dblH12 = Energy.OtherHotWaterVolume
                    Else
                        Calculations.dblH12 = Val(Energy.HotWaterVolume)
                    End If

                    ' For a combined cylinder, H13 is the dedicated volume plus a
                    ' TARGET_WALL_UVALUE share of the rest of the cylinder (H12 - H11).
                    Calculations.dblH13 = Calculations.dblH11 + TARGET_WALL_UVALUE * (Calculations.dblH12 - Calculations.dblH11)

                Else
                    ' For a direct system, H12 is 0 and H13 is a TARGET_WALL_UVALUE share of the
                    ' whole cylinder volume, ignoring H11.
                    If Energy.SolarHeatingStorageVolumeType = "Direct system" Then
                        Calculations.dblH12 = 0
                        Dim dblTotalHotWaterVolume As Double
                        If Energy.HotWaterVolume = TB_SOURCE_OTHER Then
                            dblTotalHotWaterVolume = Energy.OtherHotWaterVolume
                        Else
                            dblTotalHotWaterVolume = Val(Energy.HotWaterVolume)
                        End If

                        Calculations.dblH13 = TARGET_WALL_UVALUE * dblTotalHotWaterVolume
                    Else
                        ' Any other storage type uses the dedicated volume H11 alone as H13.
                        Calculations.dblH12 = 0
                        Calculations.dblH13 = Calculations.dblH11
                    End If
                End If

                '' H14 Daily hot water demand
                Calculations.dblH14 = Calculations.dblField43

                '' H15 Volume ratio
                If Calculations.dblH13 <> 0 And Calculations.dblH14 <> 0 Then
                    ' H15 is effective volume over daily demand; if either is zero it is set to 0
                    ' rather than dividing.
                    Calculations.dblH15 = Calculations.dblH13 / Calculations.dblH14
                Else
                    Calculations.dblH15 = 0
                End If

                '' H16 Solar storage volume factor
                Calculations.dblH16 = 1 + 0.2 * LN(Calculations.dblH15)
                ' The cap keeps H16 at no more than 1, so volume ratios large enough to push it
                ' past 1 earn no further credit.
                If Calculations.dblH16 > 1 Then
                    Calculations.dblH16 = 1
                End If

                '' H17 Annual solar input
                Calculations.dblH17 = Calculations.dblH7 * Calculations.dblH9 * Calculations.dblH10 * Calculations.dblH16
                ' H17 is held negative, the same sign convention the PV and wind results use for
                ' generated energy.
                Calculations.dblH17 = -Calculations.dblH17

                '' H18 Monthly solar input
                For intCounter = 1 To 12

                    ' Adds one count per month to the shared objSAPCounter.
                    objSAPCounter.SAP_MonthlyValues = objSAPCounter.SAP_MonthlyValues + 1

                    strAngle = Energy.SolarHeatingCollectorAngle

                    ' The monthly weighting depends only on collector angle. An angle outside the
                    ' five listed gives 0, so every month's solar input becomes 0.
                    If strAngle = "Horizontal" Then
                        sngValue = objMonthlyValues.Solar_H3_Horizontal(intCounter)
                    ElseIf strAngle = "30 degrees" Then
                        sngValue = objMonthlyValues.Solar_H3_30(intCounter)
                    ElseIf strAngle = "45 degrees" Then
                        sngValue = objMonthlyValues.Solar_H3_45(intCounter)
                    ElseIf strAngle = "60 degrees" Then
                        sngValue = objMonthlyValues.Solar_H3_60(intCounter)
                    ElseIf strAngle = "Vertical" Then
                        sngValue = objMonthlyValues.Solar_H3_Vertical(intCounter)
                    Else
                        sngValue = 0
                    End If

                    ' Month m gets H17 times the angle table value for m times aField41(m - 1),
                    ' divided by 365. The tables are indexed 1 to 12, while the result arrays are
                    ' 0-based.
                    dblH18 = Calculations.dblH17 * sngValue * Calculations.aField41(intCounter - 1) / 365

                    Calculations.aField63(intCounter - 1) = dblH18
                Next
            Else
                '' No solar water heating present so zero values
                For intCounter = 1 To 12

                    ' Without solar heating the monthly solar inputs are set to 0, so no earlier
                    ' values are left in aField63.
                    Calculations.aField63(intCounter - 1) = 0

                Next
            End If
        End If

        Return fRtn

    End Function

    ''' <summary>
    ''' Gives the default zero-loss efficiency for a collector type. An unrecognised type returns 0
    ''' because dblValue keeps its default value.
    ''' </summary>
    Public Function GetDefaultZLCEfficiency(ByVal strSolarHeatingCollectorType As String) As Double
        Dim dblValue As Double
        If strSolarHeatingCollectorType = "Evacuated tube" Then
            dblValue = 0.6
        ElseIf strSolarHeatingCollectorType = "Flat plate - glazed" Then
            dblValue = 0.75
        ElseIf strSolarHeatingCollectorType = "Unglazed" Then
            dblValue = 0.9
        End If

        Return dblValue
    End Function

    ''' <summary>
    ''' Gives the default heat loss coefficient per collector type: 3, 6 or 20. An unrecognised type
    ''' returns 0, which gives H4 = 0 and so H10 = 0.97 when H2 is non-zero.
    ''' </summary>
    Public Function GetDefaultCollectorHeatLoss(ByVal strSolarHeatingCollectorType As String) As Double
        Dim dblValue As Double
        If strSolarHeatingCollectorType = "Evacuated tube" Then
            dblValue = 3.0
        ElseIf strSolarHeatingCollectorType = "Flat plate - glazed" Then
            dblValue = 6.0
        ElseIf strSolarHeatingCollectorType = "Unglazed" Then
            dblValue = 20.0
        End If

        Return dblValue
    End Function

    ''' <summary>
    ''' Gives the annual radiation on the collector plane for a tilt and compass orientation.
    ''' Mirror-image orientations share a value, horizontal ignores orientation, and unmatched text
    ''' in either argument returns 0. It is shared by the solar water heating and PV routines.
    ''' </summary>
    Private Function GetSolarRadiation(ByVal strOrientation As String, ByVal strAngle As String) As Double
        Dim dblValue As Double


        If strAngle = "Horizontal" Then
            dblValue = 961
        ElseIf strAngle = "30 degrees" Then
            If strOrientation = "South" Then
                dblValue = 1073
            ElseIf strOrientation = "South east" Or strOrientation = "South west" Then
                dblValue = 1027
            ElseIf strOrientation = "East" Or strOrientation = "West" Then
                dblValue = 913
            ElseIf strOrientation = "North east" Or strOrientation = "North west" Then
                dblValue = 785
            ElseIf strOrientation = "North" Then
                dblValue = 730
            End If
        ElseIf strAngle = "45 degrees" Then
            If strOrientation = "South" Then
                dblValue = 1054
            ElseIf strOrientation = "South east" Or strOrientation = "South west" Then
                dblValue = 997
            ElseIf strOrientation = "East" Or strOrientation = "West" Then
                dblValue = 854
            ElseIf strOrientation = "North east" Or strOrientation = "North west" Then
                dblValue = 686
            ElseIf strOrientation = "North" Then
                dblValue = 640
            End If
        ElseIf strAngle = "60 degrees" Then
            If strOrientation = "South" Then
                dblValue = 989
            ElseIf strOrientation = "South east" Or strOrientation = "South west" Then
                dblValue = 927
            ElseIf strOrientation = "East" Or strOrientation = "West" Then
                dblValue = 776
            ElseIf strOrientation = "North east" Or strOrientation = "North west" Then
                dblValue = 597
            ElseIf strOrientation = "North" Then
                dblValue = 500
            End If
        ElseIf strAngle = "Vertical" Then
            If strOrientation = "South" Then
                dblValue = 746
            ElseIf strOrientation = "South east" Or strOrientation = "South west" Then
                dblValue = 705
            ElseIf strOrientation = "East" Or strOrientation = "West" Then
                dblValue = 582
            ElseIf strOrientation = "North east" Or strOrientation = "North west" Then
                dblValue = 440
            ElseIf strOrientation = "North" Then
                dblValue = 371
            End If
        End If

        Return dblValue
    End Function

    ''' <summary>
    ''' Maps the four overshading categories to multipliers from 0.5 to 1.0. Any other text returns
    ''' 0, which zeroes whatever it multiplies.
    ''' </summary>
    Private Function GetSolarShading(ByVal strShading As String) As Double
        Dim dblValue As Double
        If strShading = "Heavy" Then
            dblValue = 0.5
        ElseIf strShading = "Significant" Then
            dblValue = 0.65
        ElseIf strShading = "Modest" Then
            dblValue = 0.8
        ElseIf strShading = "None or very little" Then
            dblValue = 1.0
        End If

        Return dblValue
    End Function
#End Region

#Region "PV"
    ''' <summary>
    ''' Totals up to three PV arrays, each as 0.8 times PVPower times radiation times shading, and
    ''' stores the total as negative generated energy. It then values that energy at a blended home
    ''' and export price and converts it to negative emissions and primary energy. fCommunity
    ''' chooses between the 333/352/380 fields and the 233/252/269 fields. When PV is absent, both
    ''' field sets are cleared.
    ''' </summary>
    Private Sub CalculateSAP_PV(ByRef Energy As SAP2009Data, _
          ByRef Calculations As SAP2009XMLresults, ByRef CO2 As CO2Record _
          , ByVal fCommunity As Boolean)

        Dim dblPVChargePerKWH As Double

        Dim dblPrice As Double

        Dim dblEarnedEmissions As Double
        Dim dblEarnedPrimaryEnergy As Double

        Dim dblIncome As Double

        Dim dblRadiation As Double
        Dim dblRadiationFactor As Double
        Dim dblEnergy As Double
        Dim ShadingFactor As Double

        Dim strFuelType As String
        Dim strWhere As String

        Dim dblKeepElectricityForHomeUse As Double
        Dim dblExportedElectricity As Double

        Dim dr As SqlClient.SqlDataReader = Nothing

        ' The regional factor is read for arrays 2 and 3 only under UseLatestFuelPrices, and under
        ' that same condition the first array has already set it.
        dblRadiationFactor = 0

        If Energy.PVPresent Then

            dblRadiation = GetSolarRadiation(Energy.PVOrientation, Energy.PVAngle)

            If UseLatestFuelPrices Then
                dblRadiationFactor = GetRHI_RegionalFactor(Energy.ITRegion)
                dblRadiation = dblRadiation * dblRadiationFactor
            End If

            ' Example: 2 kWp facing south at 30 degrees with modest shading, and no regional
            ' factor, gives 0.8 * 2 * 1073 * 0.8 = 1373.44, later stored as -1373.44.
            ShadingFactor = GetSolarShading(Energy.PVShading)

            '' Total generation from PV
            dblEnergy = 0.8 * Energy.PVPower * dblRadiation * ShadingFactor

            ' The second and third arrays are added only when their own flags are set. Each uses
            ' its own orientation, angle and shading but the first array's regional factor.
            If Energy.PVPresent2 Then

                dblRadiation = GetSolarRadiation(Energy.PVOrientation2, Energy.PVAngle2)

                If UseLatestFuelPrices Then
                    dblRadiation = dblRadiation * dblRadiationFactor
                End If

                ShadingFactor = GetSolarShading(Energy.PVShading2)

                dblEnergy = dblEnergy + 0.8 * Energy.PVPower2 * dblRadiation * ShadingFactor

            End If

            If Energy.PVPresent3 Then

                dblRadiation = GetSolarRadiation(Energy.PVOrientation3, Energy.PVAngle3)

                If UseLatestFuelPrices Then
                    dblRadiation = dblRadiation * dblRadiationFactor
                End If

                ShadingFactor = GetSolarShading(Energy.PVShading3)

                dblEnergy = dblEnergy + 0.8 * Energy.PVPower3 * dblRadiation * ShadingFactor

            End If

            '' Generated energy is a saving so held as a negative value
            dblEnergy = -dblEnergy

            ' Every branch here sets the home-use price to dblFuelPricePumpsAndFans.
            If fCommunity Then
                If IsWH_ElectricImmersion(Energy.HotWaterHeatingType) Then
                    dblPVChargePerKWH = Calculations.dblFuelPricePumpsAndFans
                Else
                    dblPVChargePerKWH = Calculations.dblFuelPricePumpsAndFans
                End If
            Else
                If Energy.ElectricityTariff = Tariff_7 Then
                    dblPVChargePerKWH = Calculations.dblFuelPricePumpsAndFans
                ElseIf Energy.ElectricityTariff = Tariff_10 Then
                    dblPVChargePerKWH = Calculations.dblFuelPricePumpsAndFans
                ElseIf Energy.ElectricityTariff = Tariff_24 Then
                    dblPVChargePerKWH = Calculations.dblFuelPricePumpsAndFans
                Else
                    dblPVChargePerKWH = Calculations.dblFuelPricePumpsAndFans
                End If
            End If

            '' Only support this fuel - not to be used for other products with electricity mixtures
            strWhere = "FuelType = " & sqlText("Electricity (sold to grid)")

            ' The export unit price comes from the fuel price table, with 11.46 used when no row
            ' matches. The reader is closed afterwards in either case.
            If sqlOpenDR(dr, strTableNameFuelPrices, Nothing, strWhere, Nothing, 0, 1) Then
                dblPrice = CDbl(dr(strFieldNameUnitPrice))
            Else
                dblPrice = 11.46
            End If

            sqlCloseDR(dr)

            '' Share of generated electricity used in the home, the rest is exported
            dblKeepElectricityForHomeUse = 0.5
            ' Half the generation is valued at the home price and half at the export price; for
            ' example, 12 and 11.46 give a produced price of 11.73.
            dblExportedElectricity = 1 - dblKeepElectricityForHomeUse

            Calculations.dblProducedPricePV = dblKeepElectricityForHomeUse * dblPVChargePerKWH + dblExportedElectricity * dblPrice

            ' With -1373.44 kWh at 11.73 this is -1373.44 * 11.73 * 0.01 = -161.10, the same
            ' product written to the 352PV or 252PV field below.
            dblIncome = dblEnergy * Calculations.dblProducedPricePV * 0.01

            If fCommunity Then
                Calculations.dblField333 = dblEnergy
                Calculations.dblField352PV = dblEnergy * Calculations.dblProducedPricePV * 0.01
            Else
                Calculations.dblField233 = dblEnergy
                Calculations.dblField252PV = dblEnergy * Calculations.dblProducedPricePV * 0.01
            End If

            '' Get electricity displaced from grid
            strFuelType = "Electricity (displaced from grid)"
            strWhere = "FuelType = " & sqlText(strFuelType)
            ' Emission and primary energy factors for grid-displaced electricity are read from a
            ' fixed table name. With no row both factors become 0, so the earned values below are
            ' 0.
            If sqlOpenDR(dr, "991 RdSAP2009-Product_FuelPrices", Nothing, _
                  strWhere, Nothing, 0, 1) Then
                '' Fuel emissions
                Calculations.dblSavedEmissionsPV = CDbl(dr("CO2Emissions"))

                Calculations.dblSavedPrimaryEnergyPV = CDbl(dr("PrimaryEnergyFactor"))
            Else
                Calculations.dblSavedEmissionsPV = 0
                Calculations.dblSavedPrimaryEnergyPV = 0
            End If

            sqlCloseDR(dr)

            ' Negative energy times the factors gives negative emissions and primary energy,
            ' recorded as savings.
            dblEarnedEmissions = dblEnergy * Calculations.dblSavedEmissionsPV
            dblEarnedPrimaryEnergy = dblEnergy * Calculations.dblSavedPrimaryEnergyPV

            If fCommunity Then
                Calculations.dblField380PV = dblEarnedEmissions
                Calculations.dblField380PVPrimaryEnergy = dblEarnedPrimaryEnergy
            Else
                Calculations.dblField269PV = dblEarnedEmissions
                Calculations.dblField269PVPrimaryEnergy = dblEarnedPrimaryEnergy
            End If
        Else

            ' With no PV, the community and non-community fields, the price and both factors are
            ' all cleared.
            Calculations.dblField233 = 0
            Calculations.dblProducedPricePV = 0
            Calculations.dblField252PV = 0

            Calculations.dblSavedEmissionsPV = 0
            Calculations.dblSavedPrimaryEnergyPV = 0

            Calculations.dblField269PV = 0
            Calculations.dblField269PVPrimaryEnergy = 0

            Calculations.dblField333 = 0
            Calculations.dblField352PV = 0

            Calculations.dblField380PV = 0
            Calculations.dblField380PVPrimaryEnergy = 0
        End If
    End Sub

#End Region

#Region "Wind Turbines"
    ''' <summary>
    ''' Estimates micro wind output from swept area, an assumed air density and efficiency, and a
    ''' wind speed corrected for terrain and hub height. It then prices that output and converts it
    ''' to emissions and primary energy in the same way as the PV routine. When the hub height is
    ''' under half the rotor diameter, it sets the shared error fields, writes no results and
    ''' returns False. With no turbine it clears all outputs and returns True.
    ''' </summary>
    Private Function CalculateSAP_MWT(ByRef Energy As SAP2009Data, _
          ByRef Calculations As SAP2009XMLresults, ByRef CO2 As CO2Record _
          , ByVal fCommunity As Boolean) As Boolean

        Dim dblPVChargePerKWH As Double

        Dim dblPrice As Double

        Dim dblEarnedEnergy As Double
        Dim dblEarnedEmissions As Double
        Dim dblEarnedPrimaryEnergy As Double

        Dim dblIncome As Double

        Dim dblArea As Double
        Dim dblEfficiency As Double
        Dim dblWindSpeedCorrectionFactor As Double

        Dim fRtn As Boolean

        Dim dr As SqlClient.SqlDataReader = Nothing

        Dim strFuelType As String
        Dim strWhere As String

        Dim dblAirDensity As Double
        Dim dblTotalEnergySavedKWH_PA As Double
        Dim dblHoursPerYear As Double
        Dim dblKeepElectricityForHomeUse As Double
        Dim dblExportedElectricity As Double

        Dim dblWindSpeed As Double

        fRtn = True

        If Energy.MWT_Present Then

            ' Example: a hub 0.8 m above the ridge with a 2 m rotor gives 0.4, which is below 0.5,
            ' so the error is raised.
            If Energy.MWT_TurbineHeight / Energy.MWT_RotorDiameter < 0.5 Then

                strErrorMessage = "Height of Turbine Hub above Ridge of Roof (m) MUST be at least half the Rotor Diameter (m)"
                strErrorFieldName = "MWT_TurbineHeight"
                strErrorValue = "Height of Turbine Hub above Ridge of Roof (m) = " & Str(Energy.MWT_TurbineHeight)
                ' These shared members hold the message, field name, value and page index
                ' describing the failed check.
                lngErrorPageIndex = 18

                fRtn = False
            End If

            If fRtn Then

                dblEfficiency = 0.24

                '' Assume ISA conditions
                '' Kg/m3
                dblAirDensity = 0.6125

                '' Swept area, m2
                dblArea = Math.PI / 4 * Energy.MWT_RotorDiameter ^ 2

                ' Example: a 2 m rotor sweeps 3.1416 m2, which gives 0.4618 here. With a
                ' correction factor of 1 the speed is 5, so one turbine earns 0.4618 * 125 * 1.9 *
                ' 8.766, about 961.5 kWh, stored as -961.5.
                dblTotalEnergySavedKWH_PA = dblArea * dblAirDensity * dblEfficiency

                ' A factor of 0, returned when no row below the hub height exists, makes the wind
                ' speed and the output 0.
                dblWindSpeedCorrectionFactor = GetWindSpeedCorrectionFactor(Energy.MWT_TerrainType, Energy.MWT_TurbineHeight)

                '' Wind speed at 5m, m/s
                dblWindSpeed = 5 * dblWindSpeedCorrectionFactor
                '' Hours per year divided by 1000 (W to kW)
                dblHoursPerYear = 8.766

                '' kWh/y
                dblEarnedEnergy = Energy.MWT_NoOfTurbines * dblTotalEnergySavedKWH_PA * dblWindSpeed ^ 3 * 1.9 * dblHoursPerYear

                '' Generated energy is a saving so held as a negative value
                dblEarnedEnergy = -dblEarnedEnergy

                ' Community schemes use the on-peak price when water is heated by an electric
                ' immersion and the pumps-and-fans price otherwise. Individual dwellings use the
                ' pumps-and-fans price for tariffs 7, 10 and 24 and the on-peak price for any
                ' other tariff.
                If fCommunity Then
                    If IsWH_ElectricImmersion(Energy.HotWaterHeatingType) Then
                        dblPVChargePerKWH = Calculations.dblFuelPriceOnPeak
                    Else
                        dblPVChargePerKWH = Calculations.dblFuelPricePumpsAndFans
                    End If
                Else
                    If Energy.ElectricityTariff = Tariff_7 Then
                        dblPVChargePerKWH = Calculations.dblFuelPricePumpsAndFans
                    ElseIf Energy.ElectricityTariff = Tariff_10 Then
                        dblPVChargePerKWH = Calculations.dblFuelPricePumpsAndFans
                    ElseIf Energy.ElectricityTariff = Tariff_24 Then
                        dblPVChargePerKWH = Calculations.dblFuelPricePumpsAndFans
                    Else
                        dblPVChargePerKWH = Calculations.dblFuelPriceOnPeak
                    End If
                End If

                '' Only support this fuel - not to be used for other products with electricity mixtures
                strWhere = "FuelType = " & sqlText("Electricity (sold to grid)")

                ' The export unit price falls back to 11.46 when no row matches.
                If sqlOpenDR(dr, strTableNameFuelPrices, Nothing, strWhere, Nothing, 0, 1) Then
                    dblPrice = CDbl(dr(strFieldNameUnitPrice))
                Else
                    dblPrice = 11.46
                End If

                sqlCloseDR(dr)

                '' Share of generated electricity used in the home, the rest is exported
                dblKeepElectricityForHomeUse = 0.7
                ' 70 percent is valued at the home price and 30 percent at the export price; for
                ' example, 0.7 * 12 + 0.3 * 11.46 = 11.838.
                dblExportedElectricity = 1 - dblKeepElectricityForHomeUse

                Calculations.dblProducedPriceMWT = dblKeepElectricityForHomeUse * dblPVChargePerKWH + dblExportedElectricity * dblPrice

                dblIncome = dblEarnedEnergy * Calculations.dblProducedPriceMWT * 0.01

                ' The community flag decides whether the energy and income go to the 334/352MWT
                ' fields or the 234/252MWT fields.
                If fCommunity Then
                    Calculations.dblField334 = dblEarnedEnergy
                    Calculations.dblField352MWT = dblIncome
                Else
                    Calculations.dblField234 = dblEarnedEnergy
                    Calculations.dblField252MWT = dblIncome
                End If

                '' Get electricity displaced from grid
                strFuelType = "Electricity (displaced from grid)"
                strWhere = "FuelType = " & sqlText(strFuelType)
                ' With no grid-displaced row, both factors become 0, so the earned emissions and
                ' primary energy are 0.
                If sqlOpenDR(dr, "991 RdSAP2009-Product_FuelPrices", Nothing, _
                      strWhere, Nothing, 0, 1) Then
                    '' Fuel emissions
                    Calculations.dblSavedEmissionsMWT = CDbl(dr("CO2Emissions"))

                    Calculations.dblSavedPrimaryEnergyMWT = CDbl(dr("PrimaryEnergyFactor"))
                Else
                    Calculations.dblSavedEmissionsMWT = 0
                    Calculations.dblSavedPrimaryEnergyMWT = 0
                End If

                sqlCloseDR(dr)

                dblEarnedEmissions = dblEarnedEnergy * Calculations.dblSavedEmissionsMWT
                dblEarnedPrimaryEnergy = dblEarnedEnergy * Calculations.dblSavedPrimaryEnergyMWT

                If fCommunity Then
                    Calculations.dblField380MWT = dblEarnedEmissions
                    Calculations.dblField380MWTPrimaryEnergy = dblEarnedPrimaryEnergy
                Else
                    Calculations.dblField269MWT = dblEarnedEmissions
                    Calculations.dblField269MWTPrimaryEnergy = dblEarnedPrimaryEnergy
                End If

            End If
        Else

            ' With no turbine, both field sets, the price and the factors are cleared.
            Calculations.dblField234 = 0
            Calculations.dblProducedPriceMWT = 0
            Calculations.dblField252MWT = 0

            Calculations.dblSavedEmissionsMWT = 0
            Calculations.dblSavedPrimaryEnergyMWT = 0

            Calculations.dblField269MWT = 0
            Calculations.dblField269MWTPrimaryEnergy = 0

            Calculations.dblField334 = 0
            Calculations.dblField352MWT = 0

            Calculations.dblField380MWT = 0
            Calculations.dblField380MWTPrimaryEnergy = 0
        End If

        Return fRtn

    End Function

    ''' <summary>
    ''' Looks up the wind speed correction factor for a terrain type and hub height in up to three
    ''' queries. An exact height match is returned directly. Otherwise the row below with the
    ''' largest Factor and the row above with the smallest Factor are passed to InterPolate with the
    ''' turbine height. With no row below it returns 0; with a row below but none above it returns
    ''' the lower factor.
    ''' </summary>
    Private Function GetWindSpeedCorrectionFactor(ByVal strTerrainType As String, ByVal dblTurbineHeight As Double) As Double

        Dim fRtn As Boolean
        Dim fFoundLower As Boolean
        Dim dblFactor As Double

        Dim dblHeightLower As Double
        Dim dblHeightHigher As Double
        Dim dblFactorLower As Double
        Dim dblFactorHigher As Double

        Dim dr As SqlClient.SqlDataReader = Nothing

        Dim strSQL As String

        dblFactor = 0
        fFoundLower = False
        fRtn = False

        strSQL = Nothing
        strSQL = strSQL & "SELECT TOP 1 [991 RdSAP2009-SAP_WSCF].* "
        strSQL = strSQL & "FROM [991 RdSAP2009-SAP_WSCF] "
        strSQL = strSQL & "WHERE (TerrainType = " & sqlText(strTerrainType) & " AND Height = " & CStr(dblTurbineHeight) & ")"

        ' An exact match sets fRtn, which skips the lower query. That leaves fFoundLower False, so
        ' the higher query is skipped as well.
        If sqlOpenDR2(dr, strSQL, 1) Then
            fRtn = True
            dblFactor = CDbl(dr("Factor"))
        End If
        sqlCloseDR(dr)

        strSQL = Nothing
        strSQL = strSQL & "SELECT TOP 1 [991 RdSAP2009-SAP_WSCF].* "
        strSQL = strSQL & "FROM [991 RdSAP2009-SAP_WSCF] "
        strSQL = strSQL & "WHERE (TerrainType = " & sqlText(strTerrainType) & " AND Height < " & CStr(dblTurbineHeight) & ") "
        ' Descending Factor order picks the largest factor among lower heights, which is the
        ' nearest lower height only where the factors rise with height.
        strSQL = strSQL & "ORDER BY Factor DESC"

        If Not fRtn Then
            If sqlOpenDR2(dr, strSQL, 1) Then
                fFoundLower = True
                dblHeightLower = CDbl(dr("Height"))
                dblFactorLower = CDbl(dr("Factor"))
            End If
            sqlCloseDR(dr)
        End If

        strSQL = Nothing
        strSQL = strSQL & "SELECT TOP 1 [991 RdSAP2009-SAP_WSCF].* "
        strSQL = strSQL & "FROM [991 RdSAP2009-SAP_WSCF] "
        strSQL = strSQL & "WHERE (TerrainType = " & sqlText(strTerrainType) & " AND Height > " & CStr(dblTurbineHeight) & ") "
        ' Ascending Factor order picks the smallest factor among the higher heights.
        strSQL = strSQL & "ORDER BY Factor"

        ' The higher query runs only after a lower row has been found. If no higher row exists,
        ' the lower factor is used and fFoundLower is cleared so that no interpolation follows.
        If fFoundLower Then
            If sqlOpenDR2(dr, strSQL, 1) Then

                dblHeightHigher = CDbl(dr("Height"))
                dblFactorHigher = CDbl(dr("Factor"))
            Else
                fFoundLower = False
                dblFactor = dblFactorLower
            End If
            sqlCloseDR(dr)
        End If

        If fFoundLower Then
            ' Interpolates between the lower and higher table points at the turbine height.
            dblFactor = InterPolate(dblHeightLower, dblHeightHigher, dblTurbineHeight, dblFactorLower, dblFactorHigher)
        End If

        Return dblFactor

    End Function
#End Region

End Class
