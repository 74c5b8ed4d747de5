' Works out the hot-water-only share of a heating calculation, covering heat delivered, emissions
' and primary energy. It also blends off-peak and on-peak electricity prices for main heating,
' derives off-peak fractions for immersion water heating from cylinder volume and occupancy, and
' classifies heating, envelope and opening codes. CalculateSAP_DHWonly reads dblField64,
' dblField372Factor_DHW and dblField372PrimaryFactor_DHW from the Calculations object without
' setting them, so those must be filled before it runs. It writes its results back into that same
' object. Option Compare Text makes every string "=" below case-insensitive, so "none" matches
' "None".
Option Compare Text

Imports System.Data.SqlClient
Imports NLog
Imports System.text

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface


#Region "Supplementary Heating"
    ''' <summary>
    ''' Splits the water heating demand in dblField64 across up to three source shares and scales
    ''' each by the charging and distribution loss factors. It then turns each share into emissions
    ''' and primary energy using the CO2 record. The function returns the result of the distribution
    ''' loss lookup. When that lookup fails, the 303 and 305a fields are still written and the
    ''' 361–373 outputs are zeroed, but the 306, 310 and 313 fields keep whatever they held before.
    ''' </summary>
    Private Function CalculateSAP_DHWonly(ByRef Energy As SAP2009Data,
                                ByRef Calculations As SAP2009XMLresults,
                                ByRef CO2 As CO2Record) As Boolean
        Dim sqlDr As SqlDataReader = Nothing
        Dim blnOK As Boolean
        Dim Result As Object = Nothing
        Dim strSql As String

        ' CHP uses the a and b slots, and every other source uses b and c. For example, fractions
        ' 0.6 and 0.4 give 303a=0.6, 303b=0.4, 303c=0 with CHP, but 303a=0, 303b=0.6, 303c=0.4
        ' otherwise.
        If Energy.DHWonlySource = HeatSource_CHP Then
            'This is a hydronic heat source, so all fractions are allocated to fields 303a, b and c
            Calculations.dblField303a_DHW = Energy.DHWonlyFraction
            Calculations.dblField303b_DHW = Energy.DHWonlyFraction2
            Calculations.dblField303c_DHW = 0
        Else
            'This is not hydronic heat source, so all fractions are allocated to field 303b and c
            Calculations.dblField303a_DHW = 0
            Calculations.dblField303b_DHW = Energy.DHWonlyFraction
            Calculations.dblField303c_DHW = Energy.DHWonlyFraction2
        End If
        'Charging factor (305a)
        'This is always applied, not just where a community heating scheme is present
        If Energy.DHWOnlyCharging = "Flat rate charging" Then
            ' A flat-rate charge raises the delivered heat by 5%, because 305a multiplies every
            ' 310 share below.
            Calculations.dblField305a_DHW = 1.05
        Else
            Calculations.dblField305a_DHW = 1
        End If
        'Distribution loss (306)
        strSql = "MainsDistributionType = " & sqlText(Energy.DHWonlyMainsDistributionType)
        ' Looks up one Factor row by the distribution type, and blnOK gates every heat and
        ' emission calculation that follows.
        blnOK = sqlFindField("SAP_DistributionLossFactors", "Factor", Result, strSql, Nothing)
        If blnOK Then
            ' The same factor is kept both as _MainsDistributionLossFactorHWO and as field 306.
            Calculations._MainsDistributionLossFactorHWO = NullToDouble(Result, 0)
            Calculations.dblField306_DHW = NullToDouble(Result, 0)
            ' Each 310 share is demand × fraction × charging × loss. For example, 3000 × 0.6 ×
            ' 1.05 × 1.5 gives 310a = 2835.
            Calculations.dblField310a_DHW = Calculations.dblField64 * Calculations.dblField303a_DHW * Calculations.dblField305a_DHW * Calculations.dblField306_DHW
            Calculations.dblField310b_DHW = Calculations.dblField64 * Calculations.dblField303b_DHW * Calculations.dblField305a_DHW * Calculations.dblField306_DHW
            Calculations.dblField310c_DHW = Calculations.dblField64 * Calculations.dblField303c_DHW * Calculations.dblField305a_DHW * Calculations.dblField306_DHW

            'Storage loss (313)
            Calculations.dblField313_DHW = 0.01 * (Calculations.dblField310a_DHW + Calculations.dblField310b_DHW + Calculations.dblField310c_DHW)
        End If

        ' The outputs are zeroed first so that a failed lookup, or a branch that skips some
        ' fields, leaves zeros. The totals at the end add every term, so any unassigned term must
        ' already be zero.
        Calculations.dblField361_DHW = 0
        Calculations.dblField362_DHW = 0
        Calculations.dblField365_DHW = 0
        Calculations.dblField366_DHW = 0
        Calculations.dblField367b_DHW = 0
        Calculations.dblField367c_DHW = 0
        Calculations.dblField368_DHW = 0
        Calculations.dblField369_DHW = 0
        Calculations.dblField372_DHW = 0
        Calculations.dblField373_DHW = 0
        Calculations.dblField365PrimaryEnergy_DHW = 0     'Zero the primary energy variables
        Calculations.dblField366PrimaryEnergy_DHW = 0
        Calculations.dblField368PrimaryEnergy_DHW = 0
        Calculations.dblField369PrimaryEnergy_DHW = 0
        Calculations.dblField372PrimaryEnergy_DHW = 0
        Calculations.dblField373PrimaryEnergy_DHW = 0
        If blnOK Then

            ' In the CHP branch, 310a × 100 / 362 converts delivered heat into fuel input, with
            ' 362 being a percentage heat efficiency. For example, 2835 × 100 / 75 = 3780 before
            ' the emission factor is applied. A zero 362 makes this Double division produce
            ' Infinity or NaN rather than raise an error.
            If Energy.DHWonlySource = HeatSource_CHP Then
                'CHP is providing hydronic heating
                Calculations.dblField361_DHW = Energy.DHWonlyElectricalEfficiency
                Calculations.dblField362_DHW = Energy.DHWonlyHeatEfficiency
                Calculations.dblField365_DHW = Calculations.dblField310a_DHW * 100 / Calculations.dblField362_DHW * CO2.dblEmissionsHWO_CHP 'EMISSIONS_HWO_HEAT_COMM
                Calculations.dblField365PrimaryEnergy_DHW = Calculations.dblField310a_DHW * 100 / Calculations.dblField362_DHW * CO2.dblPrimaryEnergyHWO_CHP
                ' This term is negative, a credit for the electricity the CHP generates. It scales
                ' with electrical over heat efficiency, so 2835 × 30 / 75 = 1134 before the
                ' electricity factor is applied.
                Calculations.dblField366_DHW = -Calculations.dblField310a_DHW * Calculations.dblField361_DHW / Calculations.dblField362_DHW * CO2.dblEmissionsCHPelectricityGenerated
                Calculations.dblField366PrimaryEnergy_DHW = -Calculations.dblField310a_DHW * Calculations.dblField361_DHW / Calculations.dblField362_DHW * CO2.dblPrimaryEnergyCHPelectricity

                ' The second source is counted only when DHWonlySource2 is not "None". In this
                ' branch 367c and 369 always stay zero.
                If Energy.DHWonlySource2 <> "None" Then
                    'Secondary heating is present
                    Calculations.dblField367b_DHW = Energy.DHWonlyHeatEfficiency2
                    'EMISSIONS_HWO_HEAT
                    Calculations.dblField368_DHW = Calculations.dblField310b_DHW * 100 / Calculations.dblField367b_DHW * CO2.dblEmissionsHWO_C2
                    Calculations.dblField368PrimaryEnergy_DHW = Calculations.dblField310b_DHW * 100 / Calculations.dblField367b_DHW * CO2.dblPrimaryEnergyHWO_C2
                End If

            Else
                'A main heating boiler is providing hydronic heating
                Calculations.dblField367b_DHW = Energy.DHWonlyHeatEfficiency
                If Energy.DHWonlySource2 <> "None" Then
                    Calculations.dblField367c_DHW = Energy.DHWonlyHeatEfficiency2
                End If

                'EMISSIONS_HWO_HEAT
                Calculations.dblField368_DHW = Calculations.dblField310b_DHW * 100 / Calculations.dblField367b_DHW * CO2.dblEmissionsHWO_C2
                Calculations.dblField368PrimaryEnergy_DHW = Calculations.dblField310b_DHW * 100 / Calculations.dblField367b_DHW * CO2.dblPrimaryEnergyHWO_C2

                ' The c share is converted only when a second source exists. Otherwise 369 stays
                ' at the zero set above, even though 310c was still computed from
                ' DHWonlyFraction2.
                If Energy.DHWonlySource2 <> "None" Then
                    'EMISSIONS_HWO_HEAT used
                    Calculations.dblField369_DHW = Calculations.dblField310c_DHW * 100 / Calculations.dblField367c_DHW * CO2.dblEmissionsHWO_C3
                    Calculations.dblField369PrimaryEnergy_DHW = Calculations.dblField310c_DHW * 100 / Calculations.dblField367c_DHW * CO2.dblPrimaryEnergyHWO_C3
                End If
            End If

            ' Field 313 is scaled by two factors that are read here but never set here, one for
            ' emissions and one for primary energy.
            Calculations.dblField372_DHW = Calculations.dblField313_DHW * Calculations.dblField372Factor_DHW
            Calculations.dblField372PrimaryEnergy_DHW = Calculations.dblField313_DHW * Calculations.dblField372PrimaryFactor_DHW
            ' The total adds the negative CHP electricity credit in 366, so it can fall below the
            ' sum of the heating terms alone.
            Calculations.dblField373_DHW = Calculations.dblField365_DHW + Calculations.dblField366_DHW + Calculations.dblField368_DHW + Calculations.dblField369_DHW + Calculations.dblField372_DHW
            Calculations.dblField373PrimaryEnergy_DHW = Calculations.dblField365PrimaryEnergy_DHW + Calculations.dblField366PrimaryEnergy_DHW + Calculations.dblField368PrimaryEnergy_DHW + Calculations.dblField369PrimaryEnergy_DHW + Calculations.dblField372PrimaryEnergy_DHW
        End If

        Return blnOK
    End Function

#End Region

#Region "Main Heating"

    ''' <summary>
    ''' Overwrites dblFuelPriceMH with an off-peak and on-peak blend, choosing the weights by boiler
    ''' type, boiler options, heat source and tariff. Only the first matching branch applies. If no
    ''' branch matches, or a tariff-dependent branch gets a tariff other than Tariff_7 or Tariff_10,
    ''' the price passed in is left unchanged. Only the CPSU branch uses dblOnPeakFraction.
    ''' </summary>
    Private Sub ApplyOnPeakFraction(ByVal strElectricityTariff As String,
                     ByVal strHeatSource As String,
                     ByVal strBoilerType As String,
                     ByVal strBoilerOptions As String,
                     ByVal dblFuelPriceOffPeak As Double,
                     ByVal dblFuelPriceOnPeak As Double,
                     ByVal dblOnPeakFraction As Double,
                     ByRef dblFuelPriceMH As Double)

        'Amend the price calculation to take account of heating pattern values

        'for the cases which are not yet addressed the cost remains as is
        If ((strBoilerType = "Storage rads off peak" And
            strBoilerOptions = "Integrated storage/direct acting htr") Or
           (strBoilerType = "Electric underfloor htg" And
            (strBoilerOptions = "Integrated")) Or
           strBoilerType = "Electric underfloor htg" And
            (strBoilerOptions = "Integrated with low tariff ctl")) Then    '213 FUEL_PRICES_20
            dblFuelPriceMH = dblFuelPriceOffPeak * 0.8 + dblFuelPriceOnPeak * 0.2
        ElseIf strBoilerOptions = "Direct-acting electric boiler" Then

            ' This branch tests only the boiler options, so a direct-acting electric boiler is
            ' caught here before any heat-source test further down.
            If strElectricityTariff = Tariff_7 Then
                dblFuelPriceMH = dblFuelPriceOffPeak * 0.1 + dblFuelPriceOnPeak * 0.9
            ElseIf strElectricityTariff = Tariff_10 Then
                dblFuelPriceMH = dblFuelPriceOffPeak * 0.5 + dblFuelPriceOnPeak * 0.5
            End If

        ElseIf IsMH_ElectricCPSU(strBoilerOptions) Then   'BOILER_MAIN_SYSTEM1=CPSU (all fuels)
            ' A CPSU uses the caller's on-peak fraction directly. For example, a fraction of 0.25
            ' with prices 5 and 12 gives 5 × 0.75 + 12 × 0.25 = 6.75.
            dblFuelPriceMH = dblFuelPriceOffPeak * (1 - dblOnPeakFraction) + dblFuelPriceOnPeak * dblOnPeakFraction
        ElseIf strBoilerType = "Electric underfloor htg" And strBoilerOptions = "In concrete slab" Then
            ' In-slab underfloor heating is charged entirely at the off-peak price, whatever the
            ' tariff.
            dblFuelPriceMH = dblFuelPriceOffPeak

        ElseIf (strBoilerType = "Electric underfloor htg" And
            (strBoilerOptions = "In thin screed" Or strBoilerOptions = "In timber floor")) Then
            If strElectricityTariff = Tariff_7 Then
                dblFuelPriceMH = dblFuelPriceOffPeak * 0.1 + dblFuelPriceOnPeak * 0.9
            ElseIf strElectricityTariff = Tariff_10 Then
                dblFuelPriceMH = dblFuelPriceOffPeak * 0.5 + dblFuelPriceOnPeak * 0.5
            End If
        ElseIf strBoilerOptions = "Ground-to-water heat pump" Or strBoilerOptions = "Water-to-water heat pump" Or
            strBoilerOptions = "Ground-to-air heat pump" Or strBoilerOptions = "Water-to-air heat pump" Then 'HEATPUMP_FUEL

            ' Ground and water source heat pumps without an auxiliary heater use 30/70 on Tariff_7
            ' and 40/60 on Tariff_10. Air source heat pumps use 10/90 instead.
            If strElectricityTariff = Tariff_7 Then
                dblFuelPriceMH = dblFuelPriceOffPeak * 0.3 + dblFuelPriceOnPeak * 0.7
            ElseIf strElectricityTariff = Tariff_10 Then
                dblFuelPriceMH = dblFuelPriceOffPeak * 0.4 + dblFuelPriceOnPeak * 0.6
            End If
        ElseIf strBoilerOptions = "Air-to-water heat pump" Or strBoilerOptions = "Air-to-air heat pump" Then
            If strElectricityTariff = Tariff_7 Then
                dblFuelPriceMH = dblFuelPriceOffPeak * 0.1 + dblFuelPriceOnPeak * 0.9
            ElseIf strElectricityTariff = Tariff_10 Then
                dblFuelPriceMH = dblFuelPriceOffPeak * 0.4 + dblFuelPriceOnPeak * 0.6
            End If
        ElseIf strBoilerOptions = "Ground-to-water heat pump with aux htr" Or
            strBoilerOptions = "Water-to-water heat pump with aux htr" Or
            strBoilerOptions = "Ground-to-air heat pump with aux htr" Or
            strBoilerOptions = "Water-to-air heat pump with aux htr" Then  'HEATPUMP_FUEL
            ' When an auxiliary heater is present, the Tariff_7 weighting moves to 20/80.
            If strElectricityTariff = Tariff_7 Then
                dblFuelPriceMH = dblFuelPriceOffPeak * 0.2 + dblFuelPriceOnPeak * 0.8
            ElseIf strElectricityTariff = Tariff_10 Then
                dblFuelPriceMH = dblFuelPriceOffPeak * 0.4 + dblFuelPriceOnPeak * 0.6
            End If
        ElseIf strHeatSource = "Ground" Or strHeatSource = "Water" Or strHeatSource = "Air" Or
            IsHeatPumpExhaustAir(strHeatSource) Then     'HEATPUMP_FUEL   '213 FUEL_PRICES_20
            ' The heat source is tested only after all the boiler-option tests, so heat pumps
            ' matched earlier never reach this branch. Both tariffs give the same 20/80 blend
            ' here.
            If strElectricityTariff = Tariff_7 Then
                dblFuelPriceMH = dblFuelPriceOffPeak * 0.2 + dblFuelPriceOnPeak * 0.8
            ElseIf strElectricityTariff = Tariff_10 Then
                dblFuelPriceMH = dblFuelPriceOffPeak * 0.2 + dblFuelPriceOnPeak * 0.8
            End If
        ElseIf strBoilerType = "Electric room htrs" Or strBoilerOptions = "Electric ceiling htg" Then  '213 FUEL_PRICES_20
            If strElectricityTariff = Tariff_7 Then
                ' Room and ceiling heaters on Tariff_7 pay the full on-peak price.
                dblFuelPriceMH = dblFuelPriceOnPeak  'SCOTAIRHEAT_WARMAIR_RAD
            ElseIf strElectricityTariff = Tariff_10 Then
                dblFuelPriceMH = dblFuelPriceOffPeak * 0.5 + dblFuelPriceOnPeak * 0.5
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the fraction of water heating billed at the off-peak rate, clamped to the range 0 to
    ''' 1. It returns 0 when the cylinder volume is 0 or when no fuel or heating-type branch
    ''' matches. strPrimaryHeatingType4 defaults to Nothing when omitted.
    ''' </summary>
    Private Function GetOffPeakFraction(ByVal strHotWaterHeatingType As String,
                                        ByVal strWaterHeatingFuel As String,
                                        ByVal dblCylinderVolume As Double,
                                        ByVal dblOccupancy As Double,
                                        Optional ByVal strPrimaryHeatingType4 As String = Nothing) As Double

        Dim dblOffPeakFraction As Double = 0
        Dim blnOK As Boolean
        'strHotWaterHeatingType values:
        ' 1 "Electric single immersion"
        ' 2 "Electric dual immersion"
        ' 3 "From main system"
        ' 4 "Second main system"
        ' 5 "Community scheme"
        '
        If dblCylinderVolume <> 0 Then
            ' A direct-acting electric boiler heating water from the main system is checked before
            ' the fuel. It uses the 0.036 and 0.105 coefficients whatever the fuel.
            If IsMH_DirectActingElectricBoiler(strPrimaryHeatingType4) And IsWH_FromMainHeating(strHotWaterHeatingType) Then

                'Off peak fraction (365) = (((6.8 – 0.036 × C56) × CS66 + 14 – 0.105 × C56) / 100)
                dblOffPeakFraction = ((6.8 - 0.036 * dblCylinderVolume) * dblOccupancy +
                                       14 - 0.105 * dblCylinderVolume) / 100
            ElseIf strWaterHeatingFuel = Fuel_7L Then
                If strHotWaterHeatingType = "Electric single immersion" Then

                    '215 05-09-2011
                    dblOffPeakFraction = ((14530 - 762 * dblOccupancy) / dblCylinderVolume - 80 + 10 * dblOccupancy) / 100
                ElseIf strHotWaterHeatingType = "Electric dual immersion" Then
                    '215 05-09-2011 corrected formula
                    'Off peak fraction (365) = (((6.8 – 0.024 × C56) × CS66 + 14 – 0.07 × C56) / 100)
                    dblOffPeakFraction = ((6.8 - 0.024 * dblCylinderVolume) * dblOccupancy + 14 - 0.07 * dblCylinderVolume) / 100
                End If
            ElseIf strWaterHeatingFuel = Fuel_10L Then
                'the cell references here are to Table 12A

                If strHotWaterHeatingType = "Electric single immersion" Then

                    ' The 10-hour single-immersion formula divides by 1.5 times the volume. With
                    ' 110 litres and 2.5 occupants: 12625 / 165 = 76.52, then − 80 + 25 = 21.52,
                    ' giving 0.2152.
                    dblOffPeakFraction = ((14530 - 762 * dblOccupancy) / (dblCylinderVolume * 1.5) - 80 + 10 * dblOccupancy) / 100
                ElseIf strHotWaterHeatingType = "Electric dual immersion" Then
                    '215 05-09-2011 corrected formula
                    'Off peak fraction (365) = (((6.8 – 0.036 × C56) × CS66 + 14 – 0.105 × C56) / 100)

                    dblOffPeakFraction = ((6.8 - 0.036 * dblCylinderVolume) * dblOccupancy + 14 - 0.105 * dblCylinderVolume) / 100
                End If
            End If

            ' The formulas can leave the 0 to 1 range. A 20 litre single immersion on the 7-hour
            ' rate gives 5.76, which is clamped to 1. A 300 litre dual immersion on the 10-hour
            ' rate gives −0.275, which is clamped to 0.
            If dblOffPeakFraction < 0 Then
                dblOffPeakFraction = 0
            ElseIf dblOffPeakFraction > 1 Then
                dblOffPeakFraction = 1
            End If
        End If

        Return dblOffPeakFraction

    End Function

    ''' <summary>
    ''' Uses the same four formulas and clamp as GetOffPeakFraction, but selects them by tariff and
    ''' by "Single" or "Dual" instead of by fuel and heating type. It returns 0 for a zero volume or
    ''' any unmatched value.
    ''' </summary>
    Private Function GetOffPeakFractionSummer(ByVal strTariff As String,
                                        ByVal strSummerImmersionType As String,
                                        ByVal dblCylinderVolume As Double,
                                        ByVal dblOccupancy As Double) As Double

        Dim dblOffPeakFraction As Double = 0
        Dim blnOK As Boolean

        'strSummerImmersionType values:
        ' "Single"
        ' "Dual"

        If dblCylinderVolume <> 0 Then
            If strTariff = Tariff_7 Then
                If strSummerImmersionType = "Single" Then
                    dblOffPeakFraction = ((14530 - 762 * dblOccupancy) / dblCylinderVolume - 80 + 10 * dblOccupancy) / 100
                ElseIf strSummerImmersionType = "Dual" Then
                    'Off peak fraction (365) = (((6.8 – 0.024 × C56) × CS66 + 14 – 0.07 × C56) / 100)
                    dblOffPeakFraction = ((6.8 - 0.024 * dblCylinderVolume) * dblOccupancy + 14 - 0.07 * dblCylinderVolume) / 100
                End If
            ElseIf strTariff = Tariff_10 Then
                'the cell references here are to Table 12A
                If strSummerImmersionType = "Single" Then
                    dblOffPeakFraction = ((14530 - 762 * dblOccupancy) / (dblCylinderVolume * 1.5) - 80 + 10 * dblOccupancy) / 100
                ElseIf strSummerImmersionType = "Dual" Then

                    '215 05-09-2011 corrected formula
                    'Off peak fraction (365) = (((6.8 – 0.036 × C56) × B45 + 14 – 0.105 × C56) / 100)
                    dblOffPeakFraction = ((6.8 - 0.036 * dblCylinderVolume) * dblOccupancy + 14 - 0.105 * dblCylinderVolume) / 100
                End If
            End If

            If dblOffPeakFraction < 0 Then
                dblOffPeakFraction = 0
            ElseIf dblOffPeakFraction > 1 Then
                dblOffPeakFraction = 1
            End If
        End If

        Return dblOffPeakFraction

    End Function

#End Region

#Region "HeatingSystem functions"
    ''' <summary>
    ''' Any provision string other than these three returns False.
    ''' </summary>
    Public Function IsPackageHWPresent(ByVal strServiceProvision As String) As Boolean  'PACKAGE_HOT_WATER
        'Returns true if hot water present

        Return (strServiceProvision = "Space and water heating all year") Or
        (strServiceProvision = "Space and water heating during heating season only") Or
        (strServiceProvision = "Water heating only")

    End Function
    Public Function IsHeatPumpExhaustAir(ByVal strHeatSource As String) As Boolean
        Return (strHeatSource = "Exhaust air MEV") Or
               (strHeatSource = "Exhaust air MVHR") Or
               (strHeatSource = "Exhaust air mixed")
    End Function
    Public Function IsProjectTypeExisting(ByVal strSAPSystem As String) As Boolean
        Return (strSAPSystem = "Existing Dwelling")
    End Function
    ''' <summary>
    ''' Counts exposed floors as floors; the not-exposed variant below drops that one type.
    ''' </summary>
    Public Function IsEnvelopeTypeFloor(ByVal intEnvelopeTypeCode As sapEnvelopeType) As Boolean
        Return ((intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_GroundFloor) Or
                (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_ExposedFloor) Or
                (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_InternalFloor) Or
                (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_PartyFloor) Or
                (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_BasementFloor))
    End Function
    Public Function IsEnvelopeTypeFloorNotExposed(ByVal intEnvelopeTypeCode As sapEnvelopeType) As Boolean
        Return ((intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_GroundFloor) Or
                (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_InternalFloor) Or
                (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_PartyFloor) Or
                (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_BasementFloor))
    End Function
    ''' <summary>
    ''' External floors leave out the internal and party floors.
    ''' </summary>
    Public Function IsEnvelopeTypeExternalFloor(ByVal intEnvelopeTypeCode As sapEnvelopeType) As Boolean
        Return ((intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_GroundFloor) Or
                (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_ExposedFloor) Or
                (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_BasementFloor))
    End Function
    Public Function IsEnvelopeTypeCeiling(ByVal intEnvelopeTypeCode As sapEnvelopeType) As Boolean
        Return ((intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_InternalCeiling) Or
                (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_PartyCeiling))
    End Function
    ''' <summary>
    ''' Curtain walling, internal walls and party walls all count as walls here, but only external
    ''' and basement walls count in IsEnvelopeTypeExternalWall.
    ''' </summary>
    Public Function IsEnvelopeTypeWall(ByVal intEnvelopeTypeCode As sapEnvelopeType) As Boolean
        Return ((intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_ExternalWall) Or
                (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_BasementWall) Or
                (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_CurtainWalling) Or
                (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_InternalWall) Or
                (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_PartyWall))
    End Function
    Public Function IsEnvelopeTypeExternalWall(ByVal intEnvelopeTypeCode As sapEnvelopeType) As Boolean
        Return ((intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_ExternalWall) Or
                (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_BasementWall))
    End Function
    Public Function IsEnvelopeTypeCurtainWalling(ByVal intEnvelopeTypeCode As sapEnvelopeType) As Boolean
        Return ((intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_CurtainWalling))
    End Function
    Public Function IsEnvelopeTypeRoof(ByVal intEnvelopeTypeCode As sapEnvelopeType) As Boolean
        Return ((intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_PitchedRoof) Or
                (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_FlatRoof))
    End Function
    ''' <summary>
    ''' The external set includes curtain walling and OtherElement. It leaves out every internal and
    ''' party type and both ceiling types.
    ''' </summary>
    Public Function IsEnvelopeTypeExternal(ByVal intEnvelopeTypeCode As sapEnvelopeType) As Boolean
        Return (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_ExternalWall) Or
               (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_PitchedRoof) Or
               (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_FlatRoof) Or
               (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_GroundFloor) Or
               (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_ExposedFloor) Or
               (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_BasementWall) Or
               (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_BasementFloor) Or
               (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_CurtainWalling) Or
               (intEnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_OtherElement)
    End Function
    ''' <summary>
    ''' Glazing covers windows and both rooflight types, but not glazed doors, which count only in
    ''' IsOpeningTypeDoor.
    ''' </summary>
    Public Function IsOpeningTypeGlazing(ByVal intOpeningTypeCode As sapOpeningType) As Boolean
        Return ((intOpeningTypeCode = sapOpeningType.sapOpeningType_Window) Or
                (intOpeningTypeCode = sapOpeningType.sapOpeningType_RooflightLessThan70) Or
                (intOpeningTypeCode = sapOpeningType.sapOpeningType_RooflightGreaterThan70))
    End Function
    Public Function IsOpeningTypeDoor(ByVal intOpeningTypeCode As sapOpeningType) As Boolean
        Return ((intOpeningTypeCode = sapOpeningType.sapOpeningType_DoorSolidWooden) Or
                (intOpeningTypeCode = sapOpeningType.sapOpeningType_DoorHalfGlazed) Or
                (intOpeningTypeCode = sapOpeningType.sapOpeningType_DoorFullyGlazed))
    End Function
    Public Function IsOpeningTypeWindow(ByVal intOpeningTypeCode As sapOpeningType) As Boolean
        Return ((intOpeningTypeCode = sapOpeningType.sapOpeningType_Window))
    End Function
    Public Function IsOpeningTypeRooflight(ByVal intOpeningTypeCode As sapOpeningType) As Boolean
        Return ((intOpeningTypeCode = sapOpeningType.sapOpeningType_RooflightLessThan70) Or
                (intOpeningTypeCode = sapOpeningType.sapOpeningType_RooflightGreaterThan70))
    End Function
    Public Function IsMH_Individual(ByVal strType As String) As Boolean
        Return (strType = "Individual heating system")
    End Function
    Public Function IsMH_Community(ByVal strType As String) As Boolean
        Return (strType = "Community scheme")
    End Function
    ''' <summary>
    ''' Community heat pumps are grouped with community boilers here.
    ''' </summary>
    Public Function IsMH_CommunityBoilers(ByVal strSource As String) As Boolean
        Return (strSource = HeatSource_Boilers) Or (strSource = HeatSource_HeatPump)
    End Function
    ''' <summary>
    ''' Waste heat and geothermal sources are grouped with CHP.
    ''' </summary>
    Public Function IsMH_CHP(ByVal strSource As String) As Boolean
        Return (strSource = HeatSource_CHP) Or (strSource = HeatSource_WasteHeat) Or (strSource = HeatSource_Geothermal)
    End Function
    ''' <summary>
    ''' Matches every community source tested in this file except the heat pump.
    ''' </summary>
    Public Function IsMH_CommunityNotHeatPump(ByVal strSource As String) As Boolean
        Return (strSource = HeatSource_CHP) Or
               (strSource = HeatSource_Boilers) Or
               (strSource = HeatSource_WasteHeat) Or
               (strSource = HeatSource_Geothermal)
    End Function
    ''' <summary>
    ''' Returns True for either the whole-house or the separate two-system setting.
    ''' </summary>
    Public Function IsMH_TwoHeatingSystems(ByVal strNoOfHeatingSystems As String) As Boolean
        Return ((strNoOfHeatingSystems = HeatingSystem_WholeHouse) Or
                (strNoOfHeatingSystems = HeatingSystem_Separate))
    End Function
#End Region

End Class
