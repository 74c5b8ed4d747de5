' Works out cost, CO2 and primary-energy figures for a hydro system and for up to six non-standard
' systems, and writes them into the results object passed in. CalculateSAP_HE handles the hydro
' case: it picks an electricity price, blends it with an export price, looks up emission factors,
' and fills either the community or the individual field set. CalculateSAP_NT sends each of six
' non-standard slots through CalculateSAP_NT2, which prices and factors a saved fuel and a used
' fuel. Each lookup opens the shared reader with sqlOpenDR and closes it with sqlCloseDR before
' the next one. Option Compare Text makes string tests such as strFuelSaved = "Electricity"
' case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Public Class SAP2009Calculations
	Inherits SAP2009sqlInterface

    ''' <summary>
    ''' Produces hydro figures only when Energy.HEPresent is set. Otherwise it zeroes both the
    ''' community and the individual hydro fields and the derived price and factors. fCommunity
    ''' decides which field set receives results. Energy is negated, so produced energy, cost,
    ''' emissions and primary energy are all stored as negative values.
    ''' </summary>
    Private Sub CalculateSAP_HE(ByRef Energy As SAP2009Data, ByRef Calculations As SAP2009XMLresults, ByRef CO2 As CO2Record, ByVal fCommunity As Boolean)
        Dim fFound As Boolean
        Dim dblExportPrice As Double
        Dim dblPumpPrice As Double
        Dim dblFraction As Double
        Dim dblEmissions As Double
        Dim dblPrimaryEnergy As Double
        Dim dblCost As Double
        Dim dblEnergy As Double
        Dim strSQL As String
        ' One reader serves both lookups below and must be closed between them.
        Dim rd As SqlDataReader = Nothing

        'rem deal with HE & Pumps
        If Energy.HEPresent Then
            ' Community case: an electric immersion hot-water type takes the on-peak price; every
            ' other type takes the pumps-and-fans price.
            If fCommunity Then
                fFound = IsWH_ElectricImmersion(Energy.HotWaterHeatingType)
                If fFound Then
                    dblPumpPrice = Calculations.dblFuelPriceOnPeak
                Else
                    dblPumpPrice = Calculations.dblFuelPricePumpsAndFans
                End If
            Else
                ' Individual case: tariffs Tariff_7, Tariff_10 and Tariff_24 take the
                ' pumps-and-fans price, and any other tariff falls through to the on-peak price.
                fFound = Energy.ElectricityTariff = Tariff_7
                If fFound Then
                    dblPumpPrice = Calculations.dblFuelPricePumpsAndFans
                Else
                    fFound = Energy.ElectricityTariff = Tariff_10
                    If fFound Then
                        dblPumpPrice = Calculations.dblFuelPricePumpsAndFans
                    Else
                        fFound = Energy.ElectricityTariff = Tariff_24
                        If fFound Then
                            dblPumpPrice = Calculations.dblFuelPricePumpsAndFans
                        Else
                            dblPumpPrice = Calculations.dblFuelPriceOnPeak
                        End If
                    End If
                End If
            End If
            ' Reads the unit price of the "Electricity (sold to grid)" row; when no row is found
            ' the export price falls back to the fixed 11.46.
            strSQL = "FuelType = " + sqlText("Electricity (sold to grid)")
            fFound = sqlOpenDR(rd, strTableNameFuelPrices, Nothing, strSQL, Nothing, 0L, 1)
            If fFound Then
                dblExportPrice = rd.Item(strFieldNameUnitPrice)
            Else
                dblExportPrice = 11.46
            End If
            ' rd is reused for the factor lookup further down, so it is closed here first.
            Call sqlCloseDR(rd)
            ' The produced price weights 40% at the pump price and 60% at the export price; e.g.
            ' pump 12 and export 11.46 give 0.4*12 + 0.6*11.46 = 4.8 + 6.876 = 11.676.
            dblFraction = 0.4
            Calculations.dblProducedPriceHE = dblFraction * dblPumpPrice + (1 - dblFraction) * dblExportPrice

            ' The sign is flipped so the energy counts as produced. For example, HEEnergySaved of
            ' 500 becomes -500, and the cost below is -500 * 11.676 * 0.01 = -58.38.
            dblEnergy = -Energy.HEEnergySaved

            dblCost = dblEnergy * Calculations.dblProducedPriceHE * 0.01

            ' Only the set chosen by fCommunity is written here; the fields of the other set keep
            ' whatever they held before this call.
            If fCommunity Then
                Calculations.dblField336a = dblEnergy    'Energy produced by hydro system                               O1
                Calculations.dblField353a = dblCost    'Cost produced.  Add up all values for TOTALS
                Calculations.dblField354a = 0   'rem Cost Used O62 never used.  Cost Produced copied in. Q755
            Else
                Calculations.dblField236a = dblEnergy    'Energy produced by hydro system                              E1
                Calculations.dblField253a = dblCost    'Cost produced.  Add up all values for TOTALS
                Calculations.dblField254a = 0   'rem Cost Used O62 never used.  Cost Produced copied in. Q27
            End If

            ' Fuel factors
            strSQL = "FuelType = " + sqlText("Electricity (displaced from grid)")
            ' Emission and primary-energy factors come from a separately named table using the
            ' "Electricity (displaced from grid)" row. If the row is missing both factors become
            ' 0, so the emissions below also come out as 0 rather than raising an error.
            fFound = sqlOpenDR(rd, "991 RdSAP2009-Product_FuelPrices", Nothing, strSQL, Nothing, 0L, 1)
            If fFound Then
                Calculations.dblSavedEmissionsHE = rd.Item("CO2Emissions")
                Calculations.dblSavedPrimaryEnergyHE = rd.Item("PrimaryEnergyFactor")
            Else
                Calculations.dblSavedEmissionsHE = 0
                Calculations.dblSavedPrimaryEnergyHE = 0
            End If
            Call sqlCloseDR(rd)

            ' CO2 for HE & pump
            dblEmissions = dblEnergy * Calculations.dblSavedEmissionsHE
            ' Each result is the negative produced energy times its factor; with -500 and a factor
            ' of 0.5 the stored emissions are -250.
            dblPrimaryEnergy = dblEnergy * Calculations.dblSavedPrimaryEnergyHE
            If fCommunity Then 'Q755
                Calculations.dblField381a = dblEmissions
                Calculations.dblField381aPrimaryEnergy = dblPrimaryEnergy
                ' Hydro has only a produced side, so the paired used-side emission and
                ' primary-energy fields are set to 0.
                Calculations.dblField382a = 0
                Calculations.dblField382aPrimaryEnergy = 0
            Else 'Q27
                Calculations.dblField270a = dblEmissions
                Calculations.dblField270aPrimaryEnergy = dblPrimaryEnergy
                Calculations.dblField271a = 0
                Calculations.dblField271aPrimaryEnergy = 0
            End If
        Else
            ' With no hydro present, every hydro output in both field sets is cleared, so nothing
            ' from an earlier run on the same results object survives.
            Calculations.dblField236a = 0
            Calculations.dblProducedPriceHE = 0
            Calculations.dblField253a = 0
            Calculations.dblField254a = 0
            Calculations.dblSavedEmissionsHE = 0
            Calculations.dblSavedPrimaryEnergyHE = 0
            Calculations.dblField270a = 0
            Calculations.dblField270aPrimaryEnergy = 0
            Calculations.dblField336a = 0
            Calculations.dblField353a = 0
            Calculations.dblField354a = 0
            Calculations.dblField381a = 0
            Calculations.dblField381aPrimaryEnergy = 0
            Calculations.dblField382a = 0
            Calculations.dblField382aPrimaryEnergy = 0
        End If
    End Sub

    ''' <summary>
    ''' Maps each of the six non-standard slots (inputs suffixed none, 2 to 6) to the result fields
    ''' lettered b to g. Community results go to the 336/337/353/354/381/382 fields and individual
    ''' results to the 236/237/253/254/270/271 fields. Every call passes the pumps-and-fans price as
    ''' the price for electricity. Each call writes its own distinct fields, so the order of the
    ''' calls does not change the results.
    ''' </summary>
    Private Sub CalculateSAP_NT(ByRef Energy As SAP2009Data, ByRef Calculations As SAP2009XMLresults, ByVal fCommunity As Boolean)

        If fCommunity Then
            Call CalculateSAP_NT2(Calculations.dblFuelPricePumpsAndFans, Energy.NTPresent, Energy.NTEnergySaved, Energy.NTFuelSaved, Energy.NTEnergyUsed, Energy.NTFuelUsed, Calculations.dblField336b, Calculations.dblSavedPriceNT, Calculations.dblField353b, Calculations.dblField337b, Calculations.dblUsedPriceNT, Calculations.dblField354b, Calculations.dblSavedEmissionsNT, Calculations.dblField381b, Calculations.dblUsedEmissionsNT, Calculations.dblField382b, Calculations.dblSavedPrimaryEnergyNT, Calculations.dblField381bPrimaryEnergy, Calculations.dblUsedPrimaryEnergyNT, Calculations.dblField382bPrimaryEnergy)
            Call CalculateSAP_NT2(Calculations.dblFuelPricePumpsAndFans, Energy.NTPresent2, Energy.NTEnergySaved2, Energy.NTFuelSaved2, Energy.NTEnergyUsed2, Energy.NTFuelUsed2, Calculations.dblField336c, Calculations.dblSavedPriceNT2, Calculations.dblField353c, Calculations.dblField337c, Calculations.dblUsedPriceNT2, Calculations.dblField354c, Calculations.dblSavedEmissionsNT2, Calculations.dblField381c, Calculations.dblUsedEmissionsNT2, Calculations.dblField382c, Calculations.dblSavedPrimaryEnergyNT2, Calculations.dblField381cPrimaryEnergy, Calculations.dblUsedPrimaryEnergyNT2, Calculations.dblField382cPrimaryEnergy)
            Call CalculateSAP_NT2(Calculations.dblFuelPricePumpsAndFans, Energy.NTPresent3, Energy.NTEnergySaved3, Energy.NTFuelSaved3, Energy.NTEnergyUsed3, Energy.NTFuelUsed3, Calculations.dblField336d, Calculations.dblSavedPriceNT3, Calculations.dblField353d, Calculations.dblField337d, Calculations.dblUsedPriceNT3, Calculations.dblField354d, Calculations.dblSavedEmissionsNT3, Calculations.dblField381d, Calculations.dblUsedEmissionsNT3, Calculations.dblField382d, Calculations.dblSavedPrimaryEnergyNT3, Calculations.dblField381dPrimaryEnergy, Calculations.dblUsedPrimaryEnergyNT3, Calculations.dblField382dPrimaryEnergy)
            Call CalculateSAP_NT2(Calculations.dblFuelPricePumpsAndFans, Energy.NTPresent4, Energy.NTEnergySaved4, Energy.NTFuelSaved4, Energy.NTEnergyUsed4, Energy.NTFuelUsed4, Calculations.dblField336e, Calculations.dblSavedPriceNT4, Calculations.dblField353e, Calculations.dblField337e, Calculations.dblUsedPriceNT4, Calculations.dblField354e, Calculations.dblSavedEmissionsNT4, Calculations.dblField381e, Calculations.dblUsedEmissionsNT4, Calculations.dblField382e, Calculations.dblSavedPrimaryEnergyNT4, Calculations.dblField381ePrimaryEnergy, Calculations.dblUsedPrimaryEnergyNT4, Calculations.dblField382ePrimaryEnergy)
            Call CalculateSAP_NT2(Calculations.dblFuelPricePumpsAndFans, Energy.NTPresent5, Energy.NTEnergySaved5, Energy.NTFuelSaved5, Energy.NTEnergyUsed5, Energy.NTFuelUsed5, Calculations.dblField336f, Calculations.dblSavedPriceNT5, Calculations.dblField353f, Calculations.dblField337f, Calculations.dblUsedPriceNT5, Calculations.dblField354f, Calculations.dblSavedEmissionsNT5, Calculations.dblField381f, Calculations.dblUsedEmissionsNT5, Calculations.dblField382f, Calculations.dblSavedPrimaryEnergyNT5, Calculations.dblField381fPrimaryEnergy, Calculations.dblUsedPrimaryEnergyNT5, Calculations.dblField382fPrimaryEnergy)
            Call CalculateSAP_NT2(Calculations.dblFuelPricePumpsAndFans, Energy.NTPresent6, Energy.NTEnergySaved6, Energy.NTFuelSaved6, Energy.NTEnergyUsed6, Energy.NTFuelUsed6, Calculations.dblField336g, Calculations.dblSavedPriceNT6, Calculations.dblField353g, Calculations.dblField337g, Calculations.dblUsedPriceNT6, Calculations.dblField354g, Calculations.dblSavedEmissionsNT6, Calculations.dblField381g, Calculations.dblUsedEmissionsNT6, Calculations.dblField382g, Calculations.dblSavedPrimaryEnergyNT6, Calculations.dblField381gPrimaryEnergy, Calculations.dblUsedPrimaryEnergyNT6, Calculations.dblField382gPrimaryEnergy)
        Else
            Call CalculateSAP_NT2(Calculations.dblFuelPricePumpsAndFans, Energy.NTPresent, Energy.NTEnergySaved, Energy.NTFuelSaved, Energy.NTEnergyUsed, Energy.NTFuelUsed, Calculations.dblField236b, Calculations.dblSavedPriceNT, Calculations.dblField253b, Calculations.dblField237b, Calculations.dblUsedPriceNT, Calculations.dblField254b, Calculations.dblSavedEmissionsNT, Calculations.dblField270b, Calculations.dblUsedEmissionsNT, Calculations.dblField271b, Calculations.dblSavedPrimaryEnergyNT, Calculations.dblField270bPrimaryEnergy, Calculations.dblUsedPrimaryEnergyNT, Calculations.dblField271bPrimaryEnergy)
            Call CalculateSAP_NT2(Calculations.dblFuelPricePumpsAndFans, Energy.NTPresent2, Energy.NTEnergySaved2, Energy.NTFuelSaved2, Energy.NTEnergyUsed2, Energy.NTFuelUsed2, Calculations.dblField236c, Calculations.dblSavedPriceNT2, Calculations.dblField253c, Calculations.dblField237c, Calculations.dblUsedPriceNT2, Calculations.dblField254c, Calculations.dblSavedEmissionsNT2, Calculations.dblField270c, Calculations.dblUsedEmissionsNT2, Calculations.dblField271c, Calculations.dblSavedPrimaryEnergyNT2, Calculations.dblField270cPrimaryEnergy, Calculations.dblUsedPrimaryEnergyNT2, Calculations.dblField271cPrimaryEnergy)
            Call CalculateSAP_NT2(Calculations.dblFuelPricePumpsAndFans, Energy.NTPresent3, Energy.NTEnergySaved3, Energy.NTFuelSaved3, Energy.NTEnergyUsed3, Energy.NTFuelUsed3, Calculations.dblField236d, Calculations.dblSavedPriceNT3, Calculations.dblField253d, Calculations.dblField237d, Calculations.dblUsedPriceNT3, Calculations.dblField254d, Calculations.dblSavedEmissionsNT3, Calculations.dblField270d, Calculations.dblUsedEmissionsNT3, Calculations.dblField271d, Calculations.dblSavedPrimaryEnergyNT3, Calculations.dblField270dPrimaryEnergy, Calculations.dblUsedPrimaryEnergyNT3, Calculations.dblField271dPrimaryEnergy)
            Call CalculateSAP_NT2(Calculations.dblFuelPricePumpsAndFans, Energy.NTPresent4, Energy.NTEnergySaved4, Energy.NTFuelSaved4, Energy.NTEnergyUsed4, Energy.NTFuelUsed4, Calculations.dblField236e, Calculations.dblSavedPriceNT4, Calculations.dblField253e, Calculations.dblField237e, Calculations.dblUsedPriceNT4, Calculations.dblField254e, Calculations.dblSavedEmissionsNT4, Calculations.dblField270e, Calculations.dblUsedEmissionsNT4, Calculations.dblField271e, Calculations.dblSavedPrimaryEnergyNT4, Calculations.dblField270ePrimaryEnergy, Calculations.dblUsedPrimaryEnergyNT4, Calculations.dblField271ePrimaryEnergy)
            Call CalculateSAP_NT2(Calculations.dblFuelPricePumpsAndFans, Energy.NTPresent5, Energy.NTEnergySaved5, Energy.NTFuelSaved5, Energy.NTEnergyUsed5, Energy.NTFuelUsed5, Calculations.dblField236f, Calculations.dblSavedPriceNT5, Calculations.dblField253f, Calculations.dblField237f, Calculations.dblUsedPriceNT5, Calculations.dblField254f, Calculations.dblSavedEmissionsNT5, Calculations.dblField270f, Calculations.dblUsedEmissionsNT5, Calculations.dblField271f, Calculations.dblSavedPrimaryEnergyNT5, Calculations.dblField270fPrimaryEnergy, Calculations.dblUsedPrimaryEnergyNT5, Calculations.dblField271fPrimaryEnergy)
            Call CalculateSAP_NT2(Calculations.dblFuelPricePumpsAndFans, Energy.NTPresent6, Energy.NTEnergySaved6, Energy.NTFuelSaved6, Energy.NTEnergyUsed6, Energy.NTFuelUsed6, Calculations.dblField236g, Calculations.dblSavedPriceNT6, Calculations.dblField253g, Calculations.dblField237g, Calculations.dblUsedPriceNT6, Calculations.dblField254g, Calculations.dblSavedEmissionsNT6, Calculations.dblField270g, Calculations.dblUsedEmissionsNT6, Calculations.dblField271g, Calculations.dblSavedPrimaryEnergyNT6, Calculations.dblField270gPrimaryEnergy, Calculations.dblUsedPrimaryEnergyNT6, Calculations.dblField271gPrimaryEnergy)
        End If
    End Sub

    ''' <summary>
    ''' The first six parameters are inputs and every ByRef parameter is an output. For a present
    ''' system it prices the saved and used fuels and computes costs. It then looks up CO2 and
    ''' primary-energy factors for each fuel and multiplies them by the energies. Saved results come
    ''' out negative and used results positive.
    ''' </summary>
    Private Sub CalculateSAP_NT2(ByVal dblFuelPricePumpsAndFans As Double, ByVal fNTPresent As Boolean, ByVal dblEnergySaved1 As Double, ByVal strFuelSaved As String, ByVal dblEnergyUsed1 As Double, ByVal strFuelUsed As String, ByRef dblEnergySaved As Double, ByRef dblSavedPrice As Double, ByRef dblCostSaved As Double, ByRef dblEnergyUsed As Double, ByRef dblUsedPrice As Double, ByRef dblCostUsed As Double, ByRef dblSavedEmissionsFactor As Double, ByRef dblEmissionsSaved As Double, ByRef dblUsedEmissionsFactor As Double, ByRef dblEmissionsUsed As Double, ByRef dblSavedPrimaryEnergyFactor As Double, ByRef dblPrimaryEnergySaved As Double, ByRef dblUsedPrimaryEnergyFactor As Double, ByRef dblPrimaryEnergyUsed As Double)

        Dim strNew As String
        Dim strSQL As String
        Dim fFound As Boolean
        ' This one reader is shared by up to four lookups, and each lookup closes it before the
        ' next opens.
        Dim rd As SqlDataReader = Nothing

        fFound = fNTPresent
        If fFound Then
            ' Saved energy is negated and used energy kept as given. Saved 1000 and used 200
            ' therefore become -1000 and 200, and the costs below follow these signs.
            dblEnergySaved = -dblEnergySaved1
            dblEnergyUsed = dblEnergyUsed1
            ' Saved electricity is priced from the passed pumps-and-fans value without a database
            ' lookup; the test ignores case because of Option Compare Text.
            fFound = strFuelSaved = "Electricity"
            If fFound Then
                dblSavedPrice = dblFuelPricePumpsAndFans
            Else
                strSQL = "FuelType = " + sqlText(strFuelSaved)
                fFound = sqlOpenDR(rd, strTableNameFuelPrices, Nothing, strSQL, Nothing, 0L, 1)
                ' When no price row matches, dblSavedPrice is not assigned and keeps the value the
                ' ByRef field held on entry.
                If fFound Then
                    dblSavedPrice = rd.Item(strFieldNameUnitPrice)
                End If
                Call sqlCloseDR(rd)
            End If

            ' The used fuel follows the same rule as the saved fuel: electricity takes the passed
            ' price and any other fuel is looked up by name.
            fFound = strFuelUsed = "Electricity"
            If fFound Then
                dblUsedPrice = dblFuelPricePumpsAndFans
            Else
                strSQL = "FuelType = " + sqlText(strFuelUsed)
                fFound = sqlOpenDR(rd, strTableNameFuelPrices, Nothing, strSQL, Nothing, 0L, 1)
                ' As on the saved side, a missing row leaves dblUsedPrice at its incoming value.
                If fFound Then
                    dblUsedPrice = rd.Item(strFieldNameUnitPrice)
                End If
                Call sqlCloseDR(rd)
            End If

            ' With price 3.5 and saved energy -1000, the saved cost is -1000 * 3.5 * 0.01 = -35.
            dblCostSaved = dblEnergySaved * dblSavedPrice * 0.01

            ' With price 12 and used energy 200, the used cost is 200 * 12 * 0.01 = 24.
            dblCostUsed = dblEnergyUsed * dblUsedPrice * 0.01

            ' CO2 factors and primary energy factors
            strNew = CStr(IIf(strFuelSaved = "Electricity", Fuel_Standard, strFuelSaved))
            ' For factor lookup, "Electricity" is swapped for the Fuel_Standard fuel name, while
            ' other fuels are used as given. A missing row sets both factors to 0.
            strSQL = "FuelType = " + sqlText(strNew)
            fFound = sqlOpenDR(rd, "991 RdSAP2009-Product_FuelPrices", Nothing, strSQL, Nothing, 0L, 1)
            If fFound Then
                dblSavedEmissionsFactor = rd.Item("CO2Emissions")
                dblSavedPrimaryEnergyFactor = rd.Item("PrimaryEnergyFactor")
            Else
                dblSavedEmissionsFactor = 0
                dblSavedPrimaryEnergyFactor = 0
            End If
            Call sqlCloseDR(rd)
            ' The used fuel gets the same Fuel_Standard substitution and zero fallback as the
            ' saved fuel.
            strNew = CStr(IIf(strFuelUsed = "Electricity", Fuel_Standard, strFuelUsed))
            strSQL = "FuelType = " + sqlText(strNew)
            fFound = sqlOpenDR(rd, "991 RdSAP2009-Product_FuelPrices", Nothing, strSQL, Nothing, 0L, 1)
            If fFound Then
                dblUsedEmissionsFactor = rd.Item("CO2Emissions")
                dblUsedPrimaryEnergyFactor = rd.Item("PrimaryEnergyFactor")
            Else
                dblUsedEmissionsFactor = 0
                dblUsedPrimaryEnergyFactor = 0
            End If
            Call sqlCloseDR(rd)

            ' Emissions and primary energy take the sign of their energy, so the saved side is
            ' negative and the used side positive.
            dblEmissionsSaved = dblEnergySaved * dblSavedEmissionsFactor

            dblPrimaryEnergySaved = dblEnergySaved * dblSavedPrimaryEnergyFactor
            dblEmissionsUsed = dblEnergyUsed * dblUsedEmissionsFactor

            dblPrimaryEnergyUsed = dblEnergyUsed * dblUsedPrimaryEnergyFactor
        Else
            ' An absent system has its prices, costs, factors and results set to 0, and no
            ' database lookups are made.
            dblSavedPrice = 0
            dblCostSaved = 0
            dblUsedPrice = 0
            dblCostUsed = 0

            dblSavedEmissionsFactor = 0
            dblEmissionsSaved = 0
            dblUsedEmissionsFactor = 0
            dblEmissionsUsed = 0

            dblSavedPrimaryEnergyFactor = 0
            dblPrimaryEnergySaved = 0
            dblUsedPrimaryEnergyFactor = 0
            dblPrimaryEnergyUsed = 0
        End If
    End Sub
End Class
