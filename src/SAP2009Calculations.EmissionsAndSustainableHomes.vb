' Turns a dwelling's yearly fuel and electricity figures into carbon dioxide emissions, primary
' energy, an environmental impact rating and band, zero-carbon figures and a sustainable-homes
' level. CalculateSAP_CO2andPE takes one of two paths, individual main heating or community
' heating, fills the results object and copies the headline figures back onto the data object. It
' also keeps or clears dblField373ZC, which CalculateSAP_ZC later reads to build ZC5, so it has to
' run first. CalculateSAP_CSH then reads DERValue, TERValue and ZCpass from the data object.
' Option Compare Text makes the region test and the "None" source checks case-insensitive.
Option Compare Text

Imports NLog

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "Calculate SAP"

    ''' <summary>
    ''' Maps the percentage cut of DER below TER to a sustainable-homes level (0-6) and a credit
    ''' count (0-15). Only England and Wales is scored; elsewhere all three outputs are written as
    ''' 0. Always returns True.
    ''' </summary>
    Function CalculateSAP_CSH(ByRef Energy As SAP2009Data, ByRef Calculations As SAP2009XMLresults) As Boolean
        Dim Output As Boolean = True
        ' Only the England and Wales branch sets this. Elsewhere it keeps its default of 0, and
        ' that 0 is still written to CO2reduction.
        Dim intDiff As Integer
        Dim intCSH As Integer
        Dim intSHcredits As Integer

        intCSH = 0
        intSHcredits = 0

        If Energy.Region = "England and Wales" Then
            ' If DER or TER is exactly zero, intDiff stays 0, which scores level 0 and no credits.
            ' So a result of 100 or more needs DER/TER to be zero or less with DER not zero.
            If (Energy.DERValue <> 0) And (Energy.TERValue <> 0) Then
                ' Int rounds down toward negative infinity. Example: DER 18 and TER 24 give (1 -
                ' 0.75) * 100 = 25. A DER above TER, such as 26 against 20, gives -30 and falls
                ' into the lowest band.
                intDiff = Int((1 - Energy.DERValue / Energy.TERValue) * 100)
            End If
            ' The level bands are half-open, with lower bounds 10, 18, 25, 44 and 100. At 100 or
            ' more, the zero-carbon pass flag chooses between levels 5 and 6. For example, 25
            ' gives level 3.
            If intDiff < 10 Then
                intCSH = 0
            ElseIf intDiff >= 10 And intDiff < 18 Then
                intCSH = 1
            ElseIf intDiff >= 18 And intDiff < 25 Then
                intCSH = 2
            ElseIf intDiff >= 25 And intDiff < 44 Then
                intCSH = 3
            ElseIf intDiff >= 44 And intDiff < 100 Then
                intCSH = 4
            ElseIf intDiff >= 100 Then
                If Energy.ZCpass = False Then
                    intCSH = 5
                Else
                    intCSH = 6
                End If
            End If
            ' The credit bands are inclusive and their edges differ from the level edges. For
            ' example, 25 earns level 3 but 4 credits (22 to 25), and 44 earns level 4 with 8
            ' credits.
            If intDiff < 10 Then
                intSHcredits = 0
            ElseIf intDiff >= 10 And intDiff <= 13 Then
                intSHcredits = 1
            ElseIf intDiff >= 14 And intDiff <= 17 Then
                intSHcredits = 2
            ElseIf intDiff >= 18 And intDiff <= 21 Then
                intSHcredits = 3
            ElseIf intDiff >= 22 And intDiff <= 25 Then
                intSHcredits = 4
            ElseIf intDiff >= 26 And intDiff <= 30 Then
                intSHcredits = 5
            ElseIf intDiff >= 31 And intDiff <= 36 Then
                intSHcredits = 6
            ElseIf intDiff >= 37 And intDiff <= 43 Then
                intSHcredits = 7
            ElseIf intDiff >= 44 And intDiff <= 51 Then
                intSHcredits = 8
            ElseIf intDiff >= 52 And intDiff <= 59 Then
                intSHcredits = 9
            ElseIf intDiff >= 60 And intDiff <= 68 Then
                intSHcredits = 10
            ElseIf intDiff >= 69 And intDiff <= 78 Then
                intSHcredits = 11
            ElseIf intDiff >= 79 And intDiff <= 88 Then
                intSHcredits = 12
            ElseIf intDiff >= 89 And intDiff <= 99 Then
                intSHcredits = 13
            ElseIf intDiff >= 100 Then
                If Energy.ZCpass = False Then
                    intSHcredits = 14
                Else
                    intSHcredits = 15
                End If
            End If
        End If

        ' The level is stored on the data object as well as on the results, so later steps that
        ' read only the data object can see it.
        Energy.CSH = intCSH

        ' CO2reduction records the rounded-down percentage even when it is 0 because the region
        ' did not match or DER or TER was zero.
        Calculations.CO2reduction = intDiff
        Calculations.CSH = intCSH
        Calculations.SHcredits = intSHcredits
        Return Output
    End Function

    ''' <summary>
    ''' When a zero-carbon assessment is present, builds ZC4 as DER plus appliance and cooking
    ''' emissions, and ZC5 as the kept CHP figure per unit of dblField4. It also builds ZC7 as the
    ''' displaced-grid electricity offset. Otherwise it zeroes every ZC output and clears all pass
    ''' flags. The return value is set to True once and never changed.
    ''' </summary>
    Function CalculateSAP_ZC(ByRef pData As SAP2009Data,
                             ByRef pCalc As SAP2009XMLresults,
                             ByRef pCalcDER As SAP2009XMLresults) As Boolean

        Dim bRead As Boolean
        Dim sSQL As String
        Dim sqlTable As String
        Dim sqlField As String
        Dim FuelType As String
        ' Receives the value that sqlFindField finds. It is converted with CDbl only when the
        ' lookup returns True.
        Dim rs As Object

        rs = Nothing

        CalculateSAP_ZC = True

        If pData.ZCpresent Then
            pCalc.ZC1 = pData.DERValue
            pCalc.ZC2 = pCalc.SHemissionsAppliances
            pCalc.ZC3 = pCalc.SHemissionsCooking
            pCalc.ZC4 = pCalc.ZC1 + pCalc.ZC2 + pCalc.ZC3

            ' dblField373ZC is nonzero only when CalculateSAP_CO2andPE kept a negative biomass CHP
            ' total. When it is zero, ZC5 is set to 0 without dividing by dblField4.
            If pCalc.dblField373ZC <> 0 Then
                pCalc.ZC5 = pCalc.dblField373ZC / pCalc.dblField4
            Else
                pCalc.ZC5 = 0
            End If

            pCalc.ZC6 = pData.ZCelectricity

            ' The factor comes from the fuel price table, in the row whose FuelType matches this
            ' text. If no row is found, the factor is 0, which also makes ZC7 zero.
            FuelType = "Electricity (displaced from grid)"
            sqlTable = "991 RdSAP2009-Product_FuelPrices"
            sqlField = "CO2Emissions"
            sSQL = "FuelType = " & sqlText(FuelType)
            bRead = sqlFindField(sqlTable, sqlField, rs, sSQL, Nothing)
            If bRead Then
                pCalc.ZCfactor = CDbl(rs)
            Else
                pCalc.ZCfactor = 0
            End If

            ' The minus sign turns electricity counted here into an offset. Example: ZC6 = 1000
            ' with a factor of 0.5 gives ZC7 = -500.
            pCalc.ZC7 = -pCalc.ZC6 * pCalc.ZCfactor


        Else
            ' Resetting every figure stops values from an earlier run on the same results object
            ' from carrying over.
            pCalc.ZC1 = 0
            pCalc.ZC2 = 0
            pCalc.ZC3 = 0
            pCalc.ZC4 = 0
            pCalc.ZC5 = 0
            pCalc.ZC6 = 0
            pCalc.ZCfactor = 0
            pCalc.ZC7 = 0
            pCalc.ZC8 = 0
            'pass/fail
            pCalc.ZCpassHLP = False
            pCalc.ZCpassDER = False
            pCalc.ZCpassCO2 = False
            pCalc.ZCpass = False
            ' Clearing the flag on the data object matters because CalculateSAP_CSH reads
            ' pData.ZCpass to choose level 5 or 6 and 14 or 15 credits.
            pData.ZCpass = False
        End If


    End Function

    ''' <summary>
    ''' The caller supplies the CO2 record of emission and primary energy factors, which are
    ''' multiplied into the consumption figures already on pCalc. Totals are rounded for reporting,
    ''' divided by dblField4 to give DER and primary energy per area, and mapped to the
    ''' environmental impact rating and band. In both paths a negative biomass CHP total is moved
    ''' into dblField373ZC instead of reducing DER. That value is kept only under a stricter test at
    ''' the end of the path. Always returns True.
    ''' </summary>
    Private Function CalculateSAP_CO2andPE(ByRef pData As SAP2009Data,
                                           ByRef pCalc As SAP2009XMLresults,
                                           ByRef CO2 As CO2Record) As Boolean
        Dim Output As Boolean = True
        Dim dblExponent As Double
        Dim dblSAP As Double
        Dim bumpedUpSpaceEmissionFactor As Boolean


        ' Individual heating path. Each consumption figure (211, 213, 215, 219) is multiplied by
        ' its matching emission and primary energy factor, and the factor used is stored next to
        ' each result.
        If IsMH_Individual(pData.PrimaryHeatingType) Then
            pCalc.dblField261Factor = CO2.dblEmissionsMain
            pCalc.dblField261 = pCalc.dblField211 * CO2.dblEmissionsMain
            pCalc.dblField261PrimaryFactor = CO2.dblPrimaryEnergyMain
            pCalc.dblField261PrimaryEnergy = pCalc.dblField211 * CO2.dblPrimaryEnergyMain
            pCalc.dblField262Factor = CO2.dblEmissionsMain2
            pCalc.dblField262 = pCalc.dblField213 * CO2.dblEmissionsMain2
            pCalc.dblField262PrimaryFactor = CO2.dblPrimaryEnergyMain2
            pCalc.dblField262PrimaryEnergy = pCalc.dblField213 * CO2.dblPrimaryEnergyMain2
            pCalc.dblField263Factor = CO2.dblEmissionsSecondary
            pCalc.dblField263PrimaryFactor = CO2.dblPrimaryEnergySecondary
            pCalc.dblField263 = pCalc.dblField215 * CO2.dblEmissionsSecondary
            pCalc.dblField263PrimaryEnergy = pCalc.dblField215 * CO2.dblPrimaryEnergySecondary

            ' For community hot water only, water emissions come from the community hot-water
            ' total dblField373_DHW rather than from a fuel factor. The summer term is zero in
            ' this case.
            If IsWH_CommunityHotWaterOnly(pData.HotWaterHeatingType) Then
                bumpedUpSpaceEmissionFactor = pData.DHWonlySource = HeatSource_CHP And
                    IsMH_Fuel_Bio(pData.DHWonlyFuel) And
                    pCalc.dblField373_DHW < 0
                ' A negative biomass CHP hot-water total is moved into dblField373ZC and replaced
                ' with 0. The credit then does not lower this dwelling's emissions but is still
                ' available to the zero-carbon step.
                If bumpedUpSpaceEmissionFactor Then
                    pCalc.dblField373ZC = pCalc.dblField373_DHW
                    pCalc.dblField373_DHW = 0
                End If
                pCalc.dblField264 = pCalc.dblField373_DHW
                pCalc.dblField264PrimaryEnergy = pCalc.dblField373PrimaryEnergy_DHW
                pCalc.dblField264Summer = 0
                pCalc.dblField264SummerPrimaryEnergy = 0
            Else
                pCalc.dblField264Factor = CO2.dblEmissionsWater
                pCalc.dblField264PrimaryFactor = CO2.dblPrimaryEnergyWater
                pCalc.dblField264 = pCalc.dblField219 * CO2.dblEmissionsWater
                pCalc.dblField264PrimaryEnergy = pCalc.dblField219 * CO2.dblPrimaryEnergyWater
                pCalc.dblField264SummerFactor = CO2.dblEmissionsWaterSummer
                pCalc.dblField264SummerPrimaryFactor = CO2.dblPrimaryEnergyWaterSummer
                pCalc.dblField264Summer = pCalc.dblField219Summer * CO2.dblEmissionsWaterSummer
                pCalc.dblField264SummerPrimaryEnergy = pCalc.dblField219Summer * CO2.dblPrimaryEnergyWaterSummer
            End If

            ' Heating subtotal. The summer water term adds nothing on the community hot-water path
            ' because it was set to 0 above.
            pCalc.dblField265 = pCalc.dblField261 +
                                pCalc.dblField262 +
                                pCalc.dblField263 +
                                pCalc.dblField264 +
                                pCalc.dblField264Summer
            pCalc.dblField265PrimaryEnergy = pCalc.dblField261PrimaryEnergy +
                                             pCalc.dblField262PrimaryEnergy +
                                             pCalc.dblField263PrimaryEnergy +
                                             pCalc.dblField264PrimaryEnergy +
                                             pCalc.dblField264SummerPrimaryEnergy

            ' Both electricity consumption figures, 231 and 232, use the general electricity
            ' factors held on pCalc. Cooling has its own factors.
            pCalc.dblField266 = pCalc.dblField221 * pCalc.dblEmissionsCooling
            pCalc.dblField266PrimaryEnergy = pCalc.dblField221 * pCalc.dblPrimaryEnergyCooling
            pCalc.dblField267 = pCalc.dblField231 * pCalc.dblEmissionsElectricity
            pCalc.dblField267PrimaryEnergy = pCalc.dblField231 * pCalc.dblPrimaryEnergyElectricity
            pCalc.dblField268 = pCalc.dblField232 * pCalc.dblEmissionsElectricity
            pCalc.dblField268PrimaryEnergy = pCalc.dblField232 * pCalc.dblPrimaryEnergyElectricity

            ' The grand total adds the 269, 270 and 271 terms exactly as they are already stored
            ' on pCalc. Their signs come from where they are computed.
            pCalc.dblField272 = pCalc.dblField265 +
                                pCalc.dblField266 +
                                pCalc.dblField267 +
                                pCalc.dblField268 +
                                pCalc.dblField269PV +
                                pCalc.dblField269MWT +
                                pCalc.dblField269MC +
                                pCalc.dblField270a +
                                pCalc.dblField270b +
                                pCalc.dblField270c +
                                pCalc.dblField270d +
                                pCalc.dblField270e +
                                pCalc.dblField270f +
                                pCalc.dblField270g +
                                pCalc.dblField271b +
                                pCalc.dblField271c +
                                pCalc.dblField271d +
                                pCalc.dblField271e +
                                pCalc.dblField271f +
                                pCalc.dblField271g

            'CO2 emissions = TONNES/YEAR
            pCalc.CO2Emissions = Math.Round(pCalc.dblField272 / 1000, 1)
            ' Per-area emissions are rounded to 4 places for output. The unrounded per-area value
            ' is kept separately as DER.
            pCalc.CO2EmissionsM2 = Math.Round(pCalc.dblField272 / pCalc.dblField4, 4) 'Kg/m2
            pCalc.CO2EmissionsKG = pCalc.dblField272

            ' DER is left unrounded on DERValue. DERrating is the same value rounded to 2 places,
            ' and that rounded value is what the retain test below compares.
            pCalc.dblField273 = pCalc.dblField272 / pCalc.dblField4
            pCalc.DERValue = pCalc.dblField273
            pCalc.DERrating = Math.Round(pCalc.DERValue, 2)

            ' Emissions are divided by area plus 45. Example: 2000 kg over 55 m² gives 20, below
            ' 28.3, so the linear rule gives 100 - 26.8 = 73.2. With 5000 kg the ratio is 50, so
            ' the log rule gives 200 - 95 * 1.699 = 38.6.
            dblSAP = pCalc.dblField272 / (pCalc.dblField4 + 45.0#)
            If (dblSAP >= 28.3) Then
                dblExponent = 200 - (95.0# * Math.Log10(dblSAP))
            Else
                dblExponent = 100 - (1.34 * dblSAP)
            End If
            ' A NaN result from the inputs becomes 999. That value then goes through the over-100
            ' test below like any other high score.
            If Double.IsNaN(dblExponent) Then dblExponent = 999.0#
            pCalc.dblField274 = dblExponent
            pCalc.EIValue = dblExponent
            ' Ratings are raised to at least 1. Above 100, the rating is capped at MAXIMUM_SAP
            ' only when fields 233 to 236c are all zero; otherwise the rounded score stands and
            ' can exceed 100.
            If dblExponent < 1 Then
                pCalc.EIRating = 1
            ElseIf dblExponent > 100 And
                pCalc.dblField233 = 0 And
                pCalc.dblField234 = 0 And
                pCalc.dblField235 = 0 And
                pCalc.dblField236a = 0 And
                pCalc.dblField236b = 0 And
                pCalc.dblField236c = 0 Then
                pCalc.EIRating = MAXIMUM_SAP
            Else
                ' Math.Round with no mode rounds halves to the even neighbour, so 72.5 becomes 72
                ' and 73.5 becomes 74.
                pCalc.EIRating = Math.Round(dblExponent, 0)
            End If
            pCalc.EIBand = GetSAPBand(pCalc.EIRating)

            ' Primary energy is summed from the same terms as the emissions total, using their
            ' primary energy versions.
            pCalc.PrimaryEnergy = pCalc.dblField265PrimaryEnergy +
                                    pCalc.dblField266PrimaryEnergy +
                                    pCalc.dblField267PrimaryEnergy +
                                    pCalc.dblField268PrimaryEnergy +
                                    pCalc.dblField269PVPrimaryEnergy +
                                    pCalc.dblField269MWTPrimaryEnergy +
                                    pCalc.dblField269MCPrimaryEnergy +
                                    pCalc.dblField270aPrimaryEnergy +
                                    pCalc.dblField270bPrimaryEnergy +
                                    pCalc.dblField270cPrimaryEnergy +
                                    pCalc.dblField270dPrimaryEnergy +
                                    pCalc.dblField270ePrimaryEnergy +
                                    pCalc.dblField270fPrimaryEnergy +
                                    pCalc.dblField270gPrimaryEnergy +
                                    pCalc.dblField271bPrimaryEnergy +
                                    pCalc.dblField271cPrimaryEnergy +
                                    pCalc.dblField271dPrimaryEnergy +
                                    pCalc.dblField271ePrimaryEnergy +
                                    pCalc.dblField271fPrimaryEnergy +
                                    pCalc.dblField271gPrimaryEnergy
            pCalc.PrimaryEnergyM2 = pCalc.PrimaryEnergy / pCalc.dblField4

            ' The kept CHP amount survives only if it is negative, DERrating is 0 or below, and
            ' dblField40 is at most 0.8, in addition to the biomass CHP source test. In every
            ' other case it is zeroed, which makes ZC5 zero later.
            bumpedUpSpaceEmissionFactor = pData.DHWonlySource = HeatSource_CHP And
                                IsMH_Fuel_Bio(pData.DHWonlyFuel) And
                                pCalc.dblField373ZC < 0 And
                                pCalc.DERrating <= 0 And
                                pCalc.dblField40 <= 0.8
            If Not bumpedUpSpaceEmissionFactor Then
                pCalc.dblField373ZC = 0
            End If

        Else
            ' Community path. All 36x and 37x results are zeroed first so that sources left at
            ' "None", and terms belonging only to the CHP or non-CHP case, count as zero in the
            ' totals. The factor fields and dblField367a are not reset here.
            pCalc.dblField361 = 0
            pCalc.dblField362 = 0
            pCalc.dblField363 = 0
            pCalc.dblField363PrimaryEnergy = 0
            pCalc.dblField364 = 0
            pCalc.dblField364PrimaryEnergy = 0
            pCalc.dblField365 = 0
            pCalc.dblField365PrimaryEnergy = 0
            pCalc.dblField366 = 0
            pCalc.dblField366PrimaryEnergy = 0
            pCalc.dblField367b = 0
            pCalc.dblField367c = 0
            pCalc.dblField367d = 0
            pCalc.dblField367e = 0
            pCalc.dblField368 = 0
            pCalc.dblField368PrimaryEnergy = 0
            pCalc.dblField369 = 0
            pCalc.dblField369PrimaryEnergy = 0
            pCalc.dblField370 = 0
            pCalc.dblField370PrimaryEnergy = 0
            pCalc.dblField371 = 0
            pCalc.dblField371PrimaryEnergy = 0
            pCalc.dblField372 = 0
            pCalc.dblField372PrimaryEnergy = 0
            pCalc.dblField373 = 0
            pCalc.dblField373ZC = 0
            pCalc.dblField374 = 0
            pCalc.dblField374PrimaryEnergy = 0
            pCalc.dblField375 = 0
            pCalc.dblField375PrimaryEnergy = 0
            pCalc.dblField376 = 0
            pCalc.dblField376PrimaryEnergy = 0
            pCalc.dblField377 = 0
            pCalc.dblField377PrimaryEnergy = 0
            pCalc.dblField378 = 0
            pCalc.dblField378PrimaryEnergy = 0
            pCalc.dblField379 = 0
            pCalc.dblField379PrimaryEnergy = 0

            ' With CHP as the first source, each of the figures 307a and 310a is multiplied by 100
            ' and divided by the heat efficiency 362 to give fuel use. The electricity credit is
            ' the figure times 361/362, made negative. Example: 307a = 5000, 362 = 50 and 361 = 30
            ' give fuel 10000 and generated electricity -3000, each times its factor.
            If pData.CommunityHeatingSource1 = HeatSource_CHP Then
                pCalc.dblField361 = pData.CHPElectricalEfficiency1
                pCalc.dblField362 = pData.CommunityHeatingEfficiency1

                pCalc.dblField363Factor = CO2.dblEmissionsMH_CHP
                pCalc.dblField363 = pCalc.dblField307a * 100 / pCalc.dblField362 * CO2.dblEmissionsMH_CHP
                pCalc.dblField363PrimaryFactor = CO2.dblPrimaryEnergyMH_CHP
                pCalc.dblField363PrimaryEnergy = pCalc.dblField307a * 100 / pCalc.dblField362 * CO2.dblPrimaryEnergyMH_CHP

                pCalc.dblField364Factor = CO2.dblEmissionsCHPelectricityGenerated
                pCalc.dblField364 = -pCalc.dblField307a * pCalc.dblField361 / pCalc.dblField362 * CO2.dblEmissionsCHPelectricityGenerated
                pCalc.dblField364PrimaryFactor = CO2.dblPrimaryEnergyCHPelectricity
                pCalc.dblField364PrimaryEnergy = -pCalc.dblField307a * pCalc.dblField361 / pCalc.dblField362 * CO2.dblPrimaryEnergyCHPelectricity

                pCalc.dblField365Factor = CO2.dblEmissionsDHW_CHP
                pCalc.dblField365 = pCalc.dblField310a * 100 / pCalc.dblField362 * CO2.dblEmissionsDHW_CHP
                pCalc.dblField365PrimaryFactor = CO2.dblPrimaryEnergyDHW_CHP
                pCalc.dblField365PrimaryEnergy = pCalc.dblField310a * 100 / pCalc.dblField362 * CO2.dblPrimaryEnergyDHW_CHP

                pCalc.dblField366Factor = CO2.dblEmissionsCHPelectricityGenerated
                pCalc.dblField366 = -pCalc.dblField310a * pCalc.dblField361 / pCalc.dblField362 * CO2.dblEmissionsCHPelectricityGenerated
                pCalc.dblField366PrimaryFactor = CO2.dblPrimaryEnergyCHPelectricity
                pCalc.dblField366PrimaryEnergy = -pCalc.dblField310a * pCalc.dblField361 / pCalc.dblField362 * CO2.dblPrimaryEnergyCHPelectricity
            Else
                ' For any source other than CHP, both figures are added and divided by the
                ' efficiency into one fuel amount. The result is stored in dblField366, the field
                ' the CHP path uses for its second electricity credit.
                pCalc.dblField367a = pData.CommunityHeatingEfficiency1

                pCalc.dblField366Factor = CO2.dblEmissions_C1
                pCalc.dblField366 = (pCalc.dblField307a + pCalc.dblField310a) * 100 / pCalc.dblField367a * CO2.dblEmissions_C1
                pCalc.dblField366PrimaryFactor = CO2.dblPrimaryEnergy_C1
                pCalc.dblField366PrimaryEnergy = (pCalc.dblField307a + pCalc.dblField310a) * 100 / pCalc.dblField367a * CO2.dblPrimaryEnergy_C1
            End If

            ' Sources 2 to 5 take part only when they are not "None", compared case-insensitively.
            ' Skipped sources keep the zero efficiency and emissions set by the reset above.
            If Not pData.CommunityHeatingSource2 = "None" Then pCalc.dblField367b = pData.CommunityHeatingEfficiency2
            If Not pData.CommunityHeatingSource3 = "None" Then pCalc.dblField367c = pData.CommunityHeatingEfficiency3
            If Not pData.CommunityHeatingSource4 = "None" Then pCalc.dblField367d = pData.CommunityHeatingEfficiency4
            If Not pData.CommunityHeatingSource5 = "None" Then pCalc.dblField367e = pData.CommunityHeatingEfficiency5

            If Not pData.CommunityHeatingSource2 = "None" Then
                pCalc.dblField368Factor = CO2.dblEmissions_C2
                pCalc.dblField368 = (pCalc.dblField307b + pCalc.dblField310b) * 100 / pCalc.dblField367b * CO2.dblEmissions_C2
                pCalc.dblField368PrimaryFactor = CO2.dblPrimaryEnergy_C2
                pCalc.dblField368PrimaryEnergy = (pCalc.dblField307b + pCalc.dblField310b) * 100 / pCalc.dblField367b * CO2.dblPrimaryEnergy_C2
            End If

            If Not pData.CommunityHeatingSource3 = "None" Then
                pCalc.dblField369Factor = CO2.dblEmissions_C3
                pCalc.dblField369 = (pCalc.dblField307c + pCalc.dblField310c) * 100 / pCalc.dblField367c * CO2.dblEmissions_C3
                pCalc.dblField369PrimaryFactor = CO2.dblPrimaryEnergy_C3
                pCalc.dblField369PrimaryEnergy = (pCalc.dblField307c + pCalc.dblField310c) * 100 / pCalc.dblField367c * CO2.dblPrimaryEnergy_C3
            End If

            If Not pData.CommunityHeatingSource4 = "None" Then
                pCalc.dblField370Factor = CO2.dblEmissions_C4
                pCalc.dblField370 = (pCalc.dblField307d + pCalc.dblField310d) * 100 / pCalc.dblField367d * CO2.dblEmissions_C4
                pCalc.dblField370PrimaryFactor = CO2.dblPrimaryEnergy_C4
                pCalc.dblField370PrimaryEnergy = (pCalc.dblField307d + pCalc.dblField310d) * 100 / pCalc.dblField367d * CO2.dblPrimaryEnergy_C4
            End If

            If Not pData.CommunityHeatingSource5 = "None" Then
                pCalc.dblField371Factor = CO2.dblEmissions_C5
                pCalc.dblField371 = (pCalc.dblField307e + pCalc.dblField310e) * 100 / pCalc.dblField367e * CO2.dblEmissions_C5
                pCalc.dblField371PrimaryFactor = CO2.dblPrimaryEnergy_C5
                pCalc.dblField371PrimaryEnergy = (pCalc.dblField307e + pCalc.dblField310e) * 100 / pCalc.dblField367e * CO2.dblPrimaryEnergy_C5
            End If

            ' The electricity figure 313 uses the CHP distribution emission factor when the first
            ' source is CHP, and the general electricity factors otherwise.
            If pData.CommunityHeatingSource1 = HeatSource_CHP Then
                pCalc.dblField372Factor = CO2.dblEmissionsCHPelectricityDistribution
                pCalc.dblField372 = pCalc.dblField313 * CO2.dblEmissionsCHPelectricityDistribution
                pCalc.dblField372PrimaryFactor = CO2.dblPrimaryEnergyCHPelectricity
                pCalc.dblField372PrimaryEnergy = pCalc.dblField313 * CO2.dblPrimaryEnergyCHPelectricity
            Else
                pCalc.dblField372Factor = pCalc.dblEmissionsElectricity
                pCalc.dblField372 = pCalc.dblField313 * pCalc.dblEmissionsElectricity
                pCalc.dblField372PrimaryFactor = pCalc.dblPrimaryEnergyElectricity
                pCalc.dblField372PrimaryEnergy = pCalc.dblField313 * pCalc.dblPrimaryEnergyElectricity
            End If

            ' The 367 fields hold efficiencies, not emissions, so they are left out of this sum.
            pCalc.dblField373 = pCalc.dblField363 +
                                pCalc.dblField364 +
                                pCalc.dblField365 +
                                pCalc.dblField366 +
                                pCalc.dblField368 +
                                pCalc.dblField369 +
                                pCalc.dblField370 +
                                pCalc.dblField371 +
                                pCalc.dblField372
            pCalc.dblField373PrimaryEnergy = pCalc.dblField363PrimaryEnergy +
                                             pCalc.dblField364PrimaryEnergy +
                                             pCalc.dblField365PrimaryEnergy +
                                             pCalc.dblField366PrimaryEnergy +
                                             pCalc.dblField368PrimaryEnergy +
                                             pCalc.dblField369PrimaryEnergy +
                                             pCalc.dblField370PrimaryEnergy +
                                             pCalc.dblField371PrimaryEnergy +
                                             pCalc.dblField372PrimaryEnergy

            ' For community hot water only, the separately computed hot-water community terms are
            ' added to the community total.
            If IsWH_CommunityHotWaterOnly(pData.HotWaterHeatingType) Then
                pCalc.dblField373 = pCalc.dblField373 +
                                    (pCalc.dblField365_DHW +
                                    pCalc.dblField366_DHW +
                                    pCalc.dblField368_DHW +
                                    pCalc.dblField369_DHW +
                                    pCalc.dblField372_DHW)

                pCalc.dblField373PrimaryEnergy = pCalc.dblField373PrimaryEnergy +
                                                 (pCalc.dblField365PrimaryEnergy_DHW +
                                                 pCalc.dblField366PrimaryEnergy_DHW +
                                                 pCalc.dblField368PrimaryEnergy_DHW +
                                                 pCalc.dblField369PrimaryEnergy_DHW +
                                                 pCalc.dblField372PrimaryEnergy_DHW)
            End If

            ' A negative total from biomass CHP is moved to dblField373ZC and replaced with 0.
            ' Example: -800 becomes 373ZC = -800 and 373 = 0, so the credit does not lower DER.
            If pData.CommunityHeatingSource1 = HeatSource_CHP And IsMH_Fuel_Bio(pData.CommunityHeatingFuel1) And pCalc.dblField373 < 0 Then
                pCalc.dblField373ZC = pCalc.dblField373
                pCalc.dblField373 = 0
            End If

            pCalc.dblField374Factor = CO2.dblEmissionsSecondary
            pCalc.dblField374 = pCalc.dblField309 * CO2.dblEmissionsSecondary
            pCalc.dblField374PrimaryFactor = CO2.dblPrimaryEnergySecondary
            pCalc.dblField374PrimaryEnergy = pCalc.dblField309 * CO2.dblPrimaryEnergySecondary

            ' Fields 375 are filled only for electric immersion or instantaneous water heating.
            ' For any other type they stay at the zero set by the reset.
            If IsWH_ElectricImmersion(pData.HotWaterHeatingType) Or
                IsWH_Instantaneous(pData.HotWaterHeatingType) Then
                pCalc.dblField375 = pCalc.dblField312 * pCalc.dblEmissionsElectricity
                pCalc.dblField375PrimaryEnergy = pCalc.dblField312 * pCalc.dblPrimaryEnergyElectricity

            End If

            pCalc.dblField376 = pCalc.dblField373 +
                                pCalc.dblField374 +
                                pCalc.dblField375
            pCalc.dblField376PrimaryEnergy = pCalc.dblField373PrimaryEnergy +
                                             pCalc.dblField374PrimaryEnergy +
                                             pCalc.dblField375PrimaryEnergy
            pCalc.dblField377 = pCalc.dblField315 * pCalc.dblEmissionsCooling
            pCalc.dblField377PrimaryEnergy = pCalc.dblField315 * pCalc.dblPrimaryEnergyCooling
            pCalc.dblField378 = pCalc.dblField331 * pCalc.dblEmissionsElectricity
            pCalc.dblField378PrimaryEnergy = pCalc.dblField331 * pCalc.dblPrimaryEnergyElectricity
            pCalc.dblField379 = pCalc.dblField332 * pCalc.dblEmissionsElectricity
            pCalc.dblField379PrimaryEnergy = pCalc.dblField332 * pCalc.dblPrimaryEnergyElectricity

            ' The community grand total is built the same way as the individual one, using the
            ' 380, 381 and 382 terms already on pCalc.
            pCalc.dblField383 = pCalc.dblField376 +
                                pCalc.dblField377 +
                                pCalc.dblField378 +
                                pCalc.dblField379 +
                                pCalc.dblField380PV +
                                pCalc.dblField380MWT +
                                pCalc.dblField381a +
                                pCalc.dblField381b +
                                pCalc.dblField381c +
                                pCalc.dblField381d +
                                pCalc.dblField381e +
                                pCalc.dblField381f +
                                pCalc.dblField381g +
                                pCalc.dblField382b +
                                pCalc.dblField382c +
                                pCalc.dblField382d +
                                pCalc.dblField382e +
                                pCalc.dblField382f +
                                pCalc.dblField382g

            'CO2 emissions = TONNES/YEAR
            pCalc.CO2Emissions = Math.Round(pCalc.dblField383 / 1000, 1)
            pCalc.CO2EmissionsM2 = Math.Round(pCalc.dblField383 / pCalc.dblField4, 4)
            pCalc.CO2EmissionsKG = pCalc.dblField383
            pCalc.dblField384 = pCalc.dblField383 / pCalc.dblField4
            pCalc.DERValue = pCalc.dblField384
            pCalc.DERrating = Math.Round(pCalc.DERValue, 2)


            ' This uses the same environmental impact formula and band rules as the individual
            ' path, but the cap test checks fields 333, 334 and 336a to 336c.
            dblSAP = pCalc.dblField383 / (pCalc.dblField4 + 45)
            If (dblSAP >= 28.3) Then
                dblExponent = 200 - (95 * Math.Log10(dblSAP))
            Else
                dblExponent = 100 - (1.34 * dblSAP)
            End If
            pCalc.dblField385 = dblExponent
            pCalc.EIValue = dblExponent
            If dblExponent < 1 Then
                pCalc.EIRating = 1
            ElseIf (dblExponent > 100) And
                (pCalc.dblField333 = 0) And
                (pCalc.dblField334 = 0) And
                (pCalc.dblField336a = 0) And
                (pCalc.dblField336b = 0) And
                (pCalc.dblField336c = 0) Then
                pCalc.EIRating = MAXIMUM_SAP
            Else
                pCalc.EIRating = Math.Round(dblExponent, 0)
            End If
            pCalc.EIBand = GetSAPBand(pCalc.EIRating)

            pCalc.PrimaryEnergy = pCalc.dblField376PrimaryEnergy +
                                    pCalc.dblField377PrimaryEnergy +
                                    pCalc.dblField378PrimaryEnergy +
                                    pCalc.dblField379PrimaryEnergy +
                                    pCalc.dblField380PVPrimaryEnergy +
                                    pCalc.dblField380MWTPrimaryEnergy +
                                    pCalc.dblField381aPrimaryEnergy +
                                    pCalc.dblField381bPrimaryEnergy +
                                    pCalc.dblField381cPrimaryEnergy +
                                    pCalc.dblField381dPrimaryEnergy +
                                    pCalc.dblField381ePrimaryEnergy +
                                    pCalc.dblField381fPrimaryEnergy +
                                    pCalc.dblField381gPrimaryEnergy +
                                    pCalc.dblField382bPrimaryEnergy +
                                    pCalc.dblField382cPrimaryEnergy +
                                    pCalc.dblField382dPrimaryEnergy +
                                    pCalc.dblField382ePrimaryEnergy +
                                    pCalc.dblField382fPrimaryEnergy +
                                    pCalc.dblField382gPrimaryEnergy
            pCalc.PrimaryEnergyM2 = pCalc.PrimaryEnergy / pCalc.dblField4

            ' The same retain test as the individual path, applied to the first community source
            ' and its fuel. If it fails, the kept CHP amount is cleared so CalculateSAP_ZC sets
            ' ZC5 to 0.
            If pData.CommunityHeatingSource1 = HeatSource_CHP And IsMH_Fuel_Bio(pData.CommunityHeatingFuel1) And pCalc.dblField373ZC < 0 And
                pCalc.DERrating <= 0 And
                pCalc.dblField40 <= 0.8 Then
                'retain ZC
            Else
                pCalc.dblField373ZC = 0
            End If

        End If

        ' The headline figures are copied back so later steps that read only the data object can
        ' use them. For example, CalculateSAP_CSH reads DERValue from it.
        pData.CO2Emissions = pCalc.CO2Emissions
        pData.CO2EmissionsM2 = pCalc.CO2EmissionsM2
        pData.DERValue = pCalc.DERValue
        pData.DERrating = pCalc.DERrating
        pData.EIValue = pCalc.EIValue
        pData.EIRating = pCalc.EIRating
        pData.EIBand = pCalc.EIBand
        pData.PrimaryEnergy = pCalc.PrimaryEnergy
        pData.PrimaryEnergyM2 = pCalc.PrimaryEnergyM2

        Return Output
    End Function

#End Region

End Class
