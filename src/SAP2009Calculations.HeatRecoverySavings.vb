' Works out monthly heat recovery savings for a dwelling: flue gas heat recovery (FGHRS), PV
' panels attached to an FGHRS, and waste water heat recovery (WWHRS), plus a cylinder storage loss
' factor. Each saving is stored as a negative kWh figure and added into the shared monthly array
' pCalc.aField64, and the FGHRS and FGHRS PV savings also go into the annual pCalc.dblField64.
' CalculateSAP_FGHRS reads pCalc.aWWHRSsavings when the first WWHRS is present, so
' CalculateSAP_WWHRS must have sized and filled that array before it. Option Compare Text makes
' every string "=" test here ignore case.
Option Compare Text

#Region "Imports Statements"

Imports System.Data.SqlClient

#End Region

#Region "Namespace"

#End Region

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "Constants"

    'Database Tables

    'Appendix C



#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Handles up to two FGHRS units, each looked up by product code, and turns the product's
    ''' coefficient table into one saving per month. Returns False if a present unit's product row
    ''' cannot be opened, but still goes on to the other unit.
    ''' </summary>
    Private Function CalculateSAP_FGHRS(ByRef pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults) As Boolean
        '-----------------------------------------------------------------------------------------------------------------------
        'PURPOSE: Calculate FGHRS.
        'PRECON:
        'POSTCON:
        '-----------------------------------------------------------------------------------------------------------------------
        Dim objDR As SqlDataReader = Nothing
        Dim blnOK As Boolean

        ' Space heating quantities and coefficients of the product record
        Dim dblSpaceHeating1, dblSpaceHeating2, dblSpaceHeating3, dblSpaceHeating4, dblSpaceHeating5, dblSpaceHeating6 As Double
        ' Six A, B and C coefficient triples, one per SpaceHeating_n breakpoint of the product
        ' row; the columns are read from either the Combi set or the other set.
        Dim dblCoefA1, dblCoefA2, dblCoefA3, dblCoefA4, dblCoefA5, dblCoefA6 As Double
        Dim dblCoefB1, dblCoefB2, dblCoefB3, dblCoefB4, dblCoefB5, dblCoefB6 As Double
        Dim dblCoefC1, dblCoefC2, dblCoefC3, dblCoefC4, dblCoefC5, dblCoefC6 As Double
        Dim G11 As Double

        ' Interpolated coefficients CA, CB and CC
        Dim dblCA, dblCB, dblCC As Double

        ' A factor taken from the stored hot water volume: 1 at 15 or less, falling to 0 at 144
        ' and above.
        Dim dblCombustionEfficiency As Double

        ' "top" holds the coefficients at the lower breakpoint (dblResult) and "bottom" those at
        ' the upper breakpoint (dblResult2) bracketing the month's space heating quantity.
        Dim dblG11_topA, dblG11_topB, dblG11_topC As Double
        Dim dblG11_bottomA, dblG11_bottomB, dblG11_bottomC As Double
        Dim dblTemp As Double

        Dim StringA As String
        Dim strWhere As String

        Dim objResult As Object = Nothing
        ' dblResult and dblResult2 are the two space heating breakpoints that bracket d2 and serve
        ' as the interpolation ends.
        Dim dblResult As Double
        Dim dblResult2 As Double

        Dim lngProductCode As Long

        Dim strHeatStore As String
        Dim strStoreType As String
        Dim strProductTable As String

        ' Holds the product row's HeatRecoveredUseful value, a multiplier used only when the
        ' product has no heat store.
        Dim dblWWHRSCylinderVolume As Double
        ' Holds the product row's HeatRecoveredTotal value, halved and applied to the extra demand
        ' terms in the heat store cases.
        Dim dblCombustionUnitHotWaterDemand As Double
        ' Taken from the close-coupled store flag; when True, neither the Combi coefficient set
        ' nor the plain d1 = d5 case is used.
        Dim blnRenewableHotWaterOutlets As Boolean
        Dim blnFGHRSInstalled As Boolean

        Dim i As Integer ' FGHRS counter
        Dim j As Integer ' monthly counter (Jan to Dec)
        Dim k As Integer ' Temp counter

        ' One twelfth of the annual keep-hot figure in dblField230f, taken off the month's
        ' keep-hot value.
        Dim dblFGHRSkwhyr_savingsMonth As Double ' Savings per FGHRS per month

        ' d1 ends as the month's saving before the sign flip; d2 first holds the space heating
        ' quantity and is then reused for a sum of water heating fields; d3 is the clamped demand;
        ' d5 is the coefficient equation result; d6 is the keep-hot value.
        Dim d1 As Double
        Dim d2 As Double
        Dim d3 As Double
        Dim d5 As Double
        Dim d6 As Double


        ' Only a failed product lookup changes this result to False.
        CalculateSAP_FGHRS = True

        ' The 12 months (indices 0 to 11) start at zero, so an absent unit 1 adds nothing to unit
        ' 2's demand.
        ReDim pCalc.aFGHRSsavings(11)
        For j = 1 To 12
            pCalc.aFGHRSsavings(j - 1) = 0
        Next j

        ' i = 1 and i = 2 select the first and second FGHRS fields of pData; unit 2 is processed
        ' after unit 1 so it can use unit 1's savings.
        For i = 1 To 2
            ' relates to the two potential FGHRSs

            If i = 1 Then
                blnFGHRSInstalled = pData.FGHRSPresent1
                lngProductCode = pData.FGHRSCode1
                blnRenewableHotWaterOutlets = pData.FGHRSCloseCoupledStore1
            Else
                blnFGHRSInstalled = pData.FGHRSPresent2
                lngProductCode = pData.FGHRSCode2
                blnRenewableHotWaterOutlets = pData.FGHRSCloseCoupledStore2
            End If

            ' A unit that is not installed is skipped entirely, and its product code and flags are
            ' never read.
            If blnFGHRSInstalled Then

                If i = 1 Then
                    ' The illustrative flag chooses the _I product table instead of the standard
                    ' one.
                    strProductTable = If(pData._FGHRSIllustrative1, "991 RdSAP2009-Product_FGHRS_I", "991 RdSAP2009-Product_FGHRS")
                Else
                    strProductTable = If(pData._FGHRSIllustrative2, "991 RdSAP2009-Product_FGHRS_I", "991 RdSAP2009-Product_FGHRS")
                End If
                strWhere = "ProductCode = " & lngProductCode

                ' The reader is opened on the first matching product row; all its values are
                ' copied out and the reader is closed before any further query runs.
                If sqlOpenDR(objDR, strProductTable, Nothing, strWhere, Nothing, 0, 1) Then

                    ' The HeatStore text decides, for every month, whether the no-heat-store
                    ' formula or the coefficient formula is used.
                    strHeatStore = CStr(objDR("HeatStore"))

                    dblWWHRSCylinderVolume = CDbl(objDR("HeatRecoveredUseful"))
                    dblCombustionUnitHotWaterDemand = CDbl(objDR("HeatRecoveredTotal"))

                    ' The Combi coefficient set applies only to combi hot water with no keep-hot
                    ' facility and no close-coupled store; the same test chooses the d1 = d5 case
                    ' further down.
                    If IsWH_FromCombi(pData.HotWaterHeatingType) And pData.KeepHotFacility = "None" And Not _
                        blnRenewableHotWaterOutlets Then
                        StringA = "Combi"
                    Else
                        StringA = TB_SOURCE_OTHER
                    End If
                    ' Column names are built from the set name and the breakpoint index, so with
                    ' StringA "Combi" and index 3 the code reads CoefficientACombi_3.
                    dblSpaceHeating1 = CDbl(objDR("SpaceHeating_1"))
                    dblCoefA1 = CDbl(objDR("CoefficientA" & StringA & "_1"))
                    dblCoefB1 = CDbl(objDR("CoefficientB" & StringA & "_1"))
                    dblCoefC1 = CDbl(objDR("CoefficientC" & StringA & "_1"))

                    dblSpaceHeating2 = CDbl(objDR("SpaceHeating_2"))
                    dblCoefA2 = CDbl(objDR("CoefficientA" & StringA & "_2"))
                    dblCoefB2 = CDbl(objDR("CoefficientB" & StringA & "_2"))
                    dblCoefC2 = CDbl(objDR("CoefficientC" & StringA & "_2"))

                    dblSpaceHeating3 = CDbl(objDR("SpaceHeating_3"))
                    dblCoefA3 = CDbl(objDR("CoefficientA" & StringA & "_3"))
                    dblCoefB3 = CDbl(objDR("CoefficientB" & StringA & "_3"))
                    dblCoefC3 = CDbl(objDR("CoefficientC" & StringA & "_3"))

                    dblSpaceHeating4 = CDbl(objDR("SpaceHeating_4"))
                    dblCoefA4 = CDbl(objDR("CoefficientA" & StringA & "_4"))
                    dblCoefB4 = CDbl(objDR("CoefficientB" & StringA & "_4"))
                    dblCoefC4 = CDbl(objDR("CoefficientC" & StringA & "_4"))

                    dblSpaceHeating5 = CDbl(objDR("SpaceHeating_5"))
                    dblCoefA5 = CDbl(objDR("CoefficientA" & StringA & "_5"))
                    dblCoefB5 = CDbl(objDR("CoefficientB" & StringA & "_5"))
                    dblCoefC5 = CDbl(objDR("CoefficientC" & StringA & "_5"))

                    dblSpaceHeating6 = CDbl(objDR("SpaceHeating_6"))
                    dblCoefA6 = CDbl(objDR("CoefficientA" & StringA & "_6"))
                    dblCoefB6 = CDbl(objDR("CoefficientB" & StringA & "_6"))
                    dblCoefC6 = CDbl(objDR("CoefficientC" & StringA & "_6"))

                    ' Each installed unit's Power is added to dblField230h, so two units give the
                    ' sum of both; nothing here resets it first.
                    pCalc.dblField230h = pCalc.dblField230h + objDR("Power")

                    sqlCloseDR(objDR)

                    'Calculate hot water vessel appendix C
                    If pData.HotWaterVolume = TB_SOURCE_OTHER Then
                        ' Val reads the leading number of the volume text and gives 0 for text
                        ' with no leading digits.
                        dblTemp = pData.OtherHotWaterVolume
                    Else
                        dblTemp = Val(pData.HotWaterVolume)
                    End If

                    ' Storage combi volumes under 15 become 0, giving a factor of 1 below; at 15
                    ' or more a boiler from the database whose StoreType is the primary storage
                    ' combination has its volume scaled by 1.3, so 60 becomes 78.
                    If IsWH_FromStorageCombi(pData.HotWaterHeatingType) Then
                        If dblTemp < 15 Then
                            dblTemp = 0
                        Else
                            If IsBoilerEfficiencySourceDatabase(pData.BoilerSelect) Then

                                strProductTable = GetBoilerDatabaseTableName(pData.BoilerSelect)
                                strWhere = "BoilerCode = " & pData.BoilerCode
                                ' If the StoreType lookup fails, the volume is left unscaled.
                                blnOK = sqlFindField(strProductTable, "StoreType", objResult, strWhere, Nothing)
                                If blnOK Then
                                    strStoreType = NullToZLS(objResult, Nothing)
                                    If strStoreType = "Storage Combination Boiler (Primary)" Then
                                        dblTemp = dblTemp * 1.3
                                    End If
                                End If

                            End If
                        End If

                    ElseIf IsWH_FromCPSU(pData.HotWaterHeatingType) Then
                        ' CPSU volumes are scaled by 1.3 without any store type lookup, so 100
                        ' becomes 130.
                        dblTemp = dblTemp * 1.3
                    End If

                    ' Worked values: 15 gives 1, and 45 gives 1.1925 - 0.77 × 45 / 60 = 0.615.
                    ' 75 gives 0.23 from both pieces, and 144 gives 0. The pieces join, so the
                    ' factor falls steadily from 1 to 0.
                    If dblTemp <= 15 Then
                        dblCombustionEfficiency = 1
                    ElseIf dblTemp > 15 And dblTemp < 75 Then
                        ' 15 to 75
                        dblCombustionEfficiency = 1.1925 - (0.77 * dblTemp) / 60
                    ElseIf dblTemp >= 75 And dblTemp < 144.0 Then
                        ' 75 to 144
                        dblCombustionEfficiency = 0.48 - (dblTemp / 300.0)
                    Else
                        ' Volumes of 144 or more give a factor of 0, which removes the demand term
                        ' in the no-heat-store formula and makes the full G11 count in the last
                        ' heat store case.
                        dblCombustionEfficiency = 0
                    End If

                    ' A keep-hot loss is set only for a gas main or second system with combi or
                    ' storage combi hot water and a keep-hot facility whose text contains
                    ' "Electricity"; otherwise it is 0. Both units compute the same value.
                    If ((IsMH_Fuel_Gas(pData.PrimaryHeatingFuel) And IsWH_FromCombiOrStorageCombi1(pData.HotWaterHeatingType)) Or _
                        (IsMH_Fuel_Gas(pData.PrimaryHeatingFuel2) And IsWH_FromCombiOrStorageCombi2(pData.HotWaterHeatingType))) And _
                        Contains(pData.KeepHotFacility, "Electricity") Then

                        ' sqlText quotes the facility text for the WHERE clause.
                        strWhere = "KeepHotFacility = " & sqlText(pData.KeepHotFacility)

                        If sqlOpenDR(objDR, "991 RdSAP2009-SAP_KeepHotLosses", Nothing, strWhere, Nothing, 0, 1) Then

                            ' Added support for 'CalculateKeepHotLoss'
                            If ((IsBoilerEfficiencySourceDatabase_Gas(pData.BoilerSelect) And IsWH_FromCombiOrStorageCombi1(pData.HotWaterHeatingType)) Or
                                (IsBoilerEfficiencySourceDatabase_Gas(pData.BoilerSelect2) And IsWH_FromCombiOrStorageCombi2(pData.HotWaterHeatingType))) And
                                    objDR("CalculateKeepHotLoss") Then
                                ' For a gas database boiler whose facility row sets
                                ' CalculateKeepHotLoss, the loss is 8.76 times the keep-hot
                                ' electric figure, so 50 gives 438.
                                pCalc.dblField230f = 8.76 * pData.KeepHotElectric
                            Else
                                ' Otherwise the facility row's fixed KeepHotLoss is used; if the
                                ' row cannot be opened, dblField230f keeps whatever value it
                                ' already had.
                                pCalc.dblField230f = CDbl(objDR("KeepHotLoss"))
                            End If
                            sqlCloseDR(objDR)
                        End If
                    Else
                        pCalc.dblField230f = 0
                    End If

                    ' j runs 1 to 12 and k = j - 1 indexes the zero-based monthly arrays.
                    For j = 1 To 12

                        k = j - 1

                        ' G11 - monthly demand for use or storage in cylinder for hot water/kWh/month
                        G11 = pCalc.aField45(k)

                        ' WWHRS savings are stored as negatives, so adding them lowers the month's
                        ' demand by what that system already recovers.
                        If pData.WWHRSPresent1 Then
                            G11 = G11 + pCalc.aWWHRSsavings(k)
                        End If

                        If pData.SolarHeatingPresent Then
                            G11 = G11 + pCalc.aField63(k)
                        End If

                        ' For unit 2 this slot still holds unit 1's negative saving for the month
                        ' (or 0 if unit 1 is absent), so unit 2 works on the demand left over;
                        ' unit 2's own saving then overwrites it.
                        If i = 2 Then
                            G11 = G11 + pCalc.aFGHRSsavings(k)
                        End If

                        ' With no heat store the saving is useful recovery × volume factor ×
                        ' demand, so 0.5 × 0.615 × 200 gives 61.5.
                        If strHeatStore = "No heat store" Then

                            'Q8
                            d1 = dblWWHRSCylinderVolume * dblCombustionEfficiency * G11
                        Else
                            ' A negative remaining demand gives no saving for the month.
                            If G11 < 0 Then
                                d1 = 0
                            Else

                                ' The space heating quantity is the month's aField98 scaled by
                                ' dblField204 for unit 1 or dblField205 for unit 2.
                                If i = 1 Then
                                    ' G13Q11 - space heating quantity
                                    d2 = pCalc.aField98(k) * pCalc.dblField204
                                Else
                                    d2 = pCalc.aField98(k) * pCalc.dblField205
                                End If

                                ' The breakpoints are searched in order, which assumes
                                ' SpaceHeating_1 to _6 ascend. A d2 between breakpoints 2 and 3
                                ' interpolates between coefficient sets 2 and 3; below the first
                                ' or above the sixth, both ends are the same set.
                                If d2 <= dblSpaceHeating1 Then
                                    dblResult = dblSpaceHeating1
                                    dblG11_topA = dblCoefA1
                                    dblG11_topB = dblCoefB1
                                    dblG11_topC = dblCoefC1
                                    dblResult2 = dblSpaceHeating1
                                    dblG11_bottomA = dblCoefA1
                                    dblG11_bottomB = dblCoefB1
                                    dblG11_bottomC = dblCoefC1
                                ElseIf d2 <= dblSpaceHeating2 Then
                                    dblResult = dblSpaceHeating1
                                    dblG11_topA = dblCoefA1
                                    dblG11_topB = dblCoefB1
                                    dblG11_topC = dblCoefC1
                                    dblResult2 = dblSpaceHeating2
                                    dblG11_bottomA = dblCoefA2
                                    dblG11_bottomB = dblCoefB2
                                    dblG11_bottomC = dblCoefC2
                                ElseIf d2 <= dblSpaceHeating3 Then
                                    dblResult = dblSpaceHeating2
                                    dblG11_topA = dblCoefA2
                                    dblG11_topB = dblCoefB2
                                    dblG11_topC = dblCoefC2
                                    dblResult2 = dblSpaceHeating3
                                    dblG11_bottomA = dblCoefA3
                                    dblG11_bottomB = dblCoefB3
                                    dblG11_bottomC = dblCoefC3
                                ElseIf d2 <= dblSpaceHeating4 Then
                                    dblResult = dblSpaceHeating3
                                    dblG11_topA = dblCoefA3
                                    dblG11_topB = dblCoefB3
                                    dblG11_topC = dblCoefC3
                                    dblResult2 = dblSpaceHeating4
                                    dblG11_bottomA = dblCoefA4
                                    dblG11_bottomB = dblCoefB4
                                    dblG11_bottomC = dblCoefC4
                                ElseIf d2 <= dblSpaceHeating5 Then
                                    dblResult = dblSpaceHeating4
                                    dblG11_topA = dblCoefA4
                                    dblG11_topB = dblCoefB4
                                    dblG11_topC = dblCoefC4
                                    dblResult2 = dblSpaceHeating5
                                    dblG11_bottomA = dblCoefA5
                                    dblG11_bottomB = dblCoefB5
                                    dblG11_bottomC = dblCoefC5
                                ElseIf d2 <= dblSpaceHeating6 Then
                                    dblResult = dblSpaceHeating5
                                    dblG11_topA = dblCoefA5
                                    dblG11_topB = dblCoefB5
                                    dblG11_topC = dblCoefC5
                                    dblResult2 = dblSpaceHeating6
                                    dblG11_bottomA = dblCoefA6
                                    dblG11_bottomB = dblCoefB6
                                    dblG11_bottomC = dblCoefC6
                                Else
                                    dblResult = dblSpaceHeating6
                                    dblG11_topA = dblCoefA6
                                    dblG11_topB = dblCoefB6
                                    dblG11_topC = dblCoefC6
                                    dblResult2 = dblSpaceHeating6
                                    dblG11_bottomA = dblCoefA6
                                    dblG11_bottomB = dblCoefB6
                                    dblG11_bottomC = dblCoefC6
                                End If

                                ' coefficients CA, CB and CC, depend on space heating quantity
                                dblCA = InterPolate(dblResult, dblResult2, d2, dblG11_topA, dblG11_bottomA)
                                dblCB = InterPolate(dblResult, dblResult2, d2, dblG11_topB, dblG11_bottomB)
                                dblCC = InterPolate(dblResult, dblResult2, d2, dblG11_topC, dblG11_bottomC)

                                'Q7
                                If G11 < 80 Then
                                    ' Demand is clamped to the 80 to 309 range of the equation.
                                    ' Below 80 the value at 80 is scaled linearly, so G11 = 40
                                    ' gives half the value at 80; above 309 the value at 309 is
                                    ' used unscaled.
                                    d3 = 80
                                    d5 = (dblCA * LN(d3)) + (dblCB * d3) + dblCC
                                    d5 = d5 * (G11 / 80)
                                ElseIf G11 >= 80 And G11 <= 309 Then
                                    d5 = (dblCA * LN(G11)) + (dblCB * G11) + dblCC
                                Else
                                    d3 = 309
                                    d5 = (dblCA * LN(d3)) + (dblCB * d3) + dblCC
                                End If

                                ' A negative equation result is floored at zero before any extra
                                ' terms are added.
                                If d5 < 0 Then
                                    d5 = 0
                                End If

                                ' Three cases: a combi with no keep-hot and no close-coupled store
                                ' takes the equation value alone; a combi with a keep-hot facility
                                ' adds half the total recovery times the keep-hot remainder; every
                                ' other case adds half the total recovery times the water heating
                                ' sum less the part of demand the volume factor does not cover.
                                If IsWH_FromCombi(pData.HotWaterHeatingType) And pData.KeepHotFacility = "None" And Not _
                                    blnRenewableHotWaterOutlets Then
                                    d1 = d5
                                ElseIf IsWH_FromCombi(pData.HotWaterHeatingType) And Not pData.KeepHotFacility = "None" Then
                                    d6 = pCalc.aField61(k) '  Keep hot M11d
                                    If Not pCalc.dblField230f = 0 Then
                                        ' An annual keep-hot loss of 438 gives 36.5 per month to
                                        ' subtract from the month's aField61.
                                        dblFGHRSkwhyr_savingsMonth = pCalc.dblField230f / 12
                                    Else
                                        dblFGHRSkwhyr_savingsMonth = 0
                                    End If
                                    d1 = d5 + (0.5 * dblCombustionUnitHotWaterDemand * (d6 - dblFGHRSkwhyr_savingsMonth))
                                Else
                                    ' d2 is reused here, so the space heating quantity is no
                                    ' longer available after this line.
                                    d2 = pCalc.aField57(k) + pCalc.aField59(k) + pCalc.aField61(k)
                                    d1 = d5 + 0.5 * dblCombustionUnitHotWaterDemand * (d2 - ((1 - dblCombustionEfficiency) * G11))
                                End If


                            End If

                        End If
                        ' Savings are stored negative: aFGHRSsavings holds the latest unit's
                        ' month, while aField64 and dblField64 take both units.
                        d1 = -d1
                        pCalc.aFGHRSsavings(k) = d1
                        pCalc.aField64(k) = pCalc.aField64(k) + d1
                        pCalc.dblField64 = pCalc.dblField64 + d1

                    Next j

                Else
                    ' A missing product row marks the whole result False, but the other unit is
                    ' still processed.
                    CalculateSAP_FGHRS = False
                End If

            End If
        Next i

    End Function

    ''' <summary>
    ''' For each FGHRS with PV, works out an annual useful yield (the G1 to G13 chain) and spreads
    ''' it over the months by solar radiation and aField41. Results are stored negated in aField63b
    ''' or aField63c and added to aField64 and dblField64, and an absent unit's array is zeroed. The
    ''' function returns True in every path.
    ''' </summary>
    Private Function CalculateSAP_FGHRSSolar(ByRef pData As SAP2009Data, _
        ByRef pCalc As SAP2009XMLresults) As Boolean
        '-----------------------------------------------------------------------------------------------------------------------
        'PURPOSE: Calculate solar kWh saved in space & DHW taking into account use of List 12 table or database
        'PRECON: electricity generated
        'POSTCON: kWhyr generated by electricity
        '-----------------------------------------------------------------------------------------------------------------------
        Dim objDR As SqlDataReader = Nothing

        'PV installation steps
        Dim dblITRegionalFactor As Double 'IT's regional factor
        ' Holds the month's aField41 value, used as a multiplier in the monthly share.
        Dim dblCapacityFactor As Double
        ' The annual sum of aField45, used to divide the PV output.
        Dim dblG9_SumAnnualAveSolarGain As Double
        Dim objResult As Object = Nothing
        Dim dblSolarSpaceSavingMonth As Double
        Dim dblSolarRadiation As Double
        Dim strAngle As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        Dim strProductTable As String
        Dim strWhere As String


        CalculateSAP_FGHRSSolar = True

        '-------------
        ' FGHRS 1
        '-------------
        If pData.FGHRSPVPresent1 Then


            ' Unit 1's results go into the G...a fields of pCalc.
            pCalc.dblG1a = pData.FGHRSPVPower1

            'Calculate G2a - Average solar radiation
            pCalc.dblG2a = GetSolarRadiation(pData.FGHRSPVOrientation1, pData.FGHRSPVAngle1)
            ' When UseLatestFuelPrices is set, the radiation is scaled by the regional factor for
            ' pData.ITRegion.
            If UseLatestFuelPrices Then
                dblITRegionalFactor = Me.GetRHI_RegionalFactor(pData.ITRegion)
                pCalc.dblG2a = pCalc.dblG2a * dblITRegionalFactor
            End If

            pCalc.dblG3a = GetSolarShading(pData.FGHRSPVShading1)

            strProductTable = If(pData._FGHRSIllustrative1, "991 RdSAP2009-Product_FGHRS_I", "991 RdSAP2009-Product_FGHRS")
            strWhere = "ProductCode = " & pData.FGHRSCode1

            ' A missing product row or a null CableLoss both give a loss of 0.
            If sqlFindField(strProductTable, "CableLoss", objResult, strWhere, Nothing) Then
                pCalc.dblG4a = NullToDouble(objResult, 0)
            Else
                'Table 2a
                pCalc.dblG4a = 0
            End If

            ' For example power 2, radiation 1000, shading 1 and loss 0.1 give 0.84 × 2 × 1000 ×
            ' 0.9 = 1512.
            pCalc.dblG5a = 0.84 * pCalc.dblG1a * pCalc.dblG2a * pCalc.dblG3a * (1 - pCalc.dblG4a)

            dblG9_SumAnnualAveSolarGain = 0
            For i = 1 To 12
                dblG9_SumAnnualAveSolarGain = dblG9_SumAnnualAveSolarGain + pCalc.aField45(i - 1)
            Next i

            pCalc.dblG6a = pCalc.dblG5a / dblG9_SumAnnualAveSolarGain

            ' G7a = 1 − e^(−1/G6a), so G6a = 0.5 gives about 0.865; a ratio of zero or less gives
            ' 0.
            If pCalc.dblG6a > 0 Then
                pCalc.dblG7a = 1 - (Math.Exp(-1 / pCalc.dblG6a))
            Else
                pCalc.dblG7a = 0
            End If

            ' The table is chosen again for the second lookup, now for the heat store volume.
            strProductTable = If(pData._FGHRSIllustrative1, "991 RdSAP2009-Product_FGHRS_I", "991 RdSAP2009-Product_FGHRS")
            strWhere = "ProductCode = " & pData.FGHRSCode1

            If sqlFindField(strProductTable, "HeatStoreTotalVolume", objResult, strWhere, Nothing) Then
                pCalc.dblG8a = NullToDouble(objResult, 0)
            Else
                pCalc.dblG8a = 0
            End If

            ' G9a is 0.76 of the heat store volume, compared with dblField43 through the ratio
            ' G11a, which is 0 when either side is 0.
            pCalc.dblG9a = 0.76 * pCalc.dblG8a
            pCalc.dblG10a = pCalc.dblField43

            If pCalc.dblG9a <> 0 And pCalc.dblG10a <> 0 Then
                pCalc.dblG11a = pCalc.dblG9a / pCalc.dblG10a
            Else
                pCalc.dblG11a = 0
            End If

            ' G12a = 1 + 0.2 ln(G11a), capped at 1, so a ratio of 0.5 gives about 0.861 and any
            ' ratio above 1 gives 1.
            pCalc.dblG12a = 1 + (0.2 * LN(pCalc.dblG11a))
            If pCalc.dblG12a > 1 Then
                pCalc.dblG12a = 1
            End If

            ' G13a is the annual useful yield that the monthly loop spreads out.
            pCalc.dblG13a = pCalc.dblG5a * pCalc.dblG7a * pCalc.dblG12a

            For j = 1 To 12
                ' The shared counter goes up once per month computed.
                objSAPCounter.SAP_MonthlyValues = objSAPCounter.SAP_MonthlyValues + 1
                k = j - 1

                'FGHRS 1
                strAngle = pData.FGHRSPVAngle1
                ' The angle text picks the monthly radiation series, which is indexed 1 to 12 by
                ' j; an angle matching none of the five texts gives 0, so that month saves
                ' nothing.
                If strAngle = "Horizontal" Then
                    dblSolarRadiation = objMonthlyValues.Solar_H3_Horizontal(j)
                ElseIf strAngle = "30 degrees" Then
                    dblSolarRadiation = objMonthlyValues.Solar_H3_30(j)
                ElseIf strAngle = "45 degrees" Then
                    dblSolarRadiation = objMonthlyValues.Solar_H3_45(j)
                ElseIf strAngle = "60 degrees" Then
                    dblSolarRadiation = objMonthlyValues.Solar_H3_60(j)
                ElseIf strAngle = "Vertical" Then
                    dblSolarRadiation = objMonthlyValues.Solar_H3_Vertical(j)
                Else 'M9, Q9
                    dblSolarRadiation = 0#
                End If

                'H11 - solar radiation hours per day
                dblCapacityFactor = pCalc.aField41(k)

                '1.1 - G11
                dblSolarSpaceSavingMonth = pCalc.dblG13a * dblSolarRadiation * dblCapacityFactor / 365
                ' Stored negative, as with the other heat recovery savings.
                dblSolarSpaceSavingMonth = -dblSolarSpaceSavingMonth
                pCalc.aField63b(k) = dblSolarSpaceSavingMonth

                pCalc.aField64(k) = pCalc.aField64(k) + dblSolarSpaceSavingMonth
                pCalc.dblField64 = pCalc.dblField64 + dblSolarSpaceSavingMonth

            Next j
        Else
            ' With no PV on unit 1, its monthly array is zeroed so later sums see no saving.
            For j = 1 To 12
                pCalc.aField63b(j - 1) = 0
            Next j
        End If


        'FGHRS 2

        If pData.FGHRSPVPresent2 Then

            ' Unit 2 follows the same steps as unit 1, using the second unit's fields and writing
            ' the G...b fields and aField63c.
            pCalc.dblG1b = pData.FGHRSPVPower2

            'Calculate G2b - Average solar radiation
            pCalc.dblG2b = GetSolarRadiation(pData.FGHRSPVOrientation2, pData.FGHRSPVAngle2)
            If UseLatestFuelPrices Then
                dblITRegionalFactor = Me.GetRHI_RegionalFactor(pData.ITRegion)
                pCalc.dblG2b = pCalc.dblG2b * dblITRegionalFactor
            End If

            pCalc.dblG3b = GetSolarShading(pData.FGHRSPVShading2)

            strProductTable = If(pData._FGHRSIllustrative2, "991 RdSAP2009-Product_FGHRS_I", "991 RdSAP2009-Product_FGHRS")
            strWhere = "ProductCode = " & pData.FGHRSCode2

            If sqlFindField(strProductTable, "CableLoss", objResult, strWhere, Nothing) Then
                pCalc.dblG4b = NullToDouble(objResult, 0)
            Else
                'Table 2b
                pCalc.dblG4b = 0
            End If

            pCalc.dblG5b = 0.84 * pCalc.dblG1b * pCalc.dblG2b * pCalc.dblG3b * (1 - pCalc.dblG4b)

            dblG9_SumAnnualAveSolarGain = 0
            For i = 1 To 12
                dblG9_SumAnnualAveSolarGain = dblG9_SumAnnualAveSolarGain + pCalc.aField45(i - 1)
            Next i

            pCalc.dblG6b = pCalc.dblG5b / dblG9_SumAnnualAveSolarGain

            If pCalc.dblG6b > 0 Then
                pCalc.dblG7b = 1 - (Math.Exp(-1 / pCalc.dblG6b))
            Else
                pCalc.dblG7b = 0
            End If


            strProductTable = If(pData._FGHRSIllustrative2, "991 RdSAP2009-Product_FGHRS_I", "991 RdSAP2009-Product_FGHRS")
            strWhere = "ProductCode = " & pData.FGHRSCode2

            If sqlFindField(strProductTable, "HeatStoreTotalVolume", objResult, strWhere, Nothing) Then
                pCalc.dblG8b = NullToDouble(objResult, 0)
            Else
                pCalc.dblG8b = 0
            End If

            pCalc.dblG9b = 0.76 * pCalc.dblG8b
            pCalc.dblG10b = pCalc.dblField43

            If pCalc.dblG9b <> 0 And pCalc.dblG10b <> 0 Then
                pCalc.dblG11b = pCalc.dblG9b / pCalc.dblG10b
            Else
                pCalc.dblG11b = 0
            End If

            pCalc.dblG12b = 1 + (0.2 * LN(pCalc.dblG11b))
            If pCalc.dblG12b > 1 Then
                pCalc.dblG12b = 1
            End If

            pCalc.dblG13b = pCalc.dblG5b * pCalc.dblG7b * pCalc.dblG12b

            For j = 1 To 12
                objSAPCounter.SAP_MonthlyValues = objSAPCounter.SAP_MonthlyValues + 1
                k = j - 1

                'FGHRS 2
                strAngle = pData.FGHRSPVAngle2
                If strAngle = "Horizontal" Then
                    dblSolarRadiation = objMonthlyValues.Solar_H3_Horizontal(j)
                ElseIf strAngle = "30 degrees" Then
                    dblSolarRadiation = objMonthlyValues.Solar_H3_30(j)
                ElseIf strAngle = "45 degrees" Then
                    dblSolarRadiation = objMonthlyValues.Solar_H3_45(j)
                ElseIf strAngle = "60 degrees" Then
                    dblSolarRadiation = objMonthlyValues.Solar_H3_60(j)
                ElseIf strAngle = "Vertical" Then
                    dblSolarRadiation = objMonthlyValues.Solar_H3_Vertical(j)
                Else 'M9, Q9
                    dblSolarRadiation = 0#
                End If

                'H11 - solar radiation hours per day
                dblCapacityFactor = pCalc.aField41(k)

                '1.1 - G11
                dblSolarSpaceSavingMonth = pCalc.dblG13b * dblSolarRadiation * dblCapacityFactor / 365
                dblSolarSpaceSavingMonth = -dblSolarSpaceSavingMonth
                ' aField63c holds unit 2's monthly PV saving, kept apart from unit 1's aField63b.
                pCalc.aField63c(k) = dblSolarSpaceSavingMonth

                pCalc.aField64(k) = pCalc.aField64(k) + dblSolarSpaceSavingMonth
                pCalc.dblField64 = pCalc.dblField64 + dblSolarSpaceSavingMonth

            Next j
        Else
            For j = 1 To 12
                pCalc.aField63c(j - 1) = 0
            Next j
        End If

    End Function

    ''' <summary>
    ''' Works out monthly WWHRS savings from one or two products, weighted by the kinds of shower,
    ''' and stores them negative in aWWHRSsavings and aField64. When solar heating is present it
    ''' also sets dblH8 from the demand left after these savings. The function returns True in every
    ''' path.
    ''' </summary>
    Private Function CalculateSAP_WWHRS(ByRef pData As SAP2009Data, ByRef pCalc As SAP2009XMLresults) As Boolean
        '-----------------------------------------------------------------------------------------------------------------------
        'PURPOSE:
        'PRECON:
        'POSTCON:
        '-----------------------------------------------------------------------------------------------------------------------
        Dim DM_G2 As Double

        Dim G11 As Double
        Dim dbl291, dbl293 As Double

        Dim objDR As SqlDataReader = Nothing

        Dim strWhere As String

        Dim strProductTable As String

        Dim j As Integer

        Dim dblcylinderVolume As Double
        Dim dblEnergyInSupply_Month As Double
        Dim Calc1, Calc2 As Double
        Dim result As Double

        ' result gathers the weighted efficiency of the installed systems before it is averaged
        ' per room.
        result = 0
        CalculateSAP_WWHRS = True

        'set up dynamic memory
        ReDim pCalc.aWWHRSsavings(11)
        For j = 1 To 12
            pCalc.aWWHRSsavings(j - 1) = 0
        Next j
        ' dblH8 stays 0 unless the WWHRS and solar path below sets it.
        pCalc.dblH8 = 0
        ' Nothing is computed unless the first WWHRS is present; the second is looked at only
        ' inside this branch.
        If pData.WWHRSPresent1 Then

            strProductTable = If(pData._WWHRSIllustrative1, "991 RdSAP2009-Product_WWHRS_I", "991 RdSAP2009-Product_WWHRS")

            strWhere = "ProductCode = " & pData.WWHRSCode1

            ' If the product row cannot be opened, that system adds nothing to result.
            If sqlOpenDR(objDR, strProductTable, Nothing, strWhere, Nothing, 0, 1) Then
                ' Showers with a bath are weighted by 0.635; for example one of each kind with
                ' efficiency 0.5 and factor 0.9 gives 0.635 × 0.45 + 0.45 = 0.73575.
                result = result + ((pData.WWHRSShowersBath1 * 0.635 * objDR("Efficiency") * objDR("Factor")) + _
                    (pData.WWHRSShowersNoBath1 * objDR("Efficiency") * objDR("Factor")))
                sqlCloseDR(objDR)
            End If


            If pData.WWHRSPresent2 Then
                strProductTable = If(pData._WWHRSIllustrative2, "991 RdSAP2009-Product_WWHRS_I", "991 RdSAP2009-Product_WWHRS")


                strWhere = "ProductCode = " & pData.WWHRSCode2
                If sqlOpenDR(objDR, strProductTable, Nothing, strWhere, Nothing, 0, 1) Then
                    result = result + ((pData.WWHRSShowersBath2 * 0.635 * objDR("Efficiency") * objDR("Factor")) + _
                        (pData.WWHRSShowersNoBath2 * objDR("Efficiency") * objDR("Factor")))
                    sqlCloseDR(objDR)
                End If

            End If
            ' The weighted total is divided by WWHRSRooms, so 0.73575 over 2 gives about 0.368.
            result = result / pData.WWHRSRooms

            For j = 1 To 12

                ' The shared counter goes up once per month computed.
                objSAPCounter.SAP_MonthlyValues = objSAPCounter.SAP_MonthlyValues + 1

                'Calculate T1a c/w 2005 appendix G.
                DM_G2 = objMonthlyValues.WWHRS_G2(j)
                dbl291 = objMonthlyValues.NoOfDays(j)
                G11 = objMonthlyValues.HotWaterUse(j)
                dbl293 = objMonthlyValues.TemperatureRise(j)

                ' The same cylinder figure, dblField42, is used for every month.
                dblcylinderVolume = pCalc.dblField42

                'section appendix G c/w 2005 documentation.
                Calc1 = ((8.25 * dbl293) / (41.0 - DM_G2)) + 26.1
                ' Both terms share the 41 − DM_G2 denominator; a rise of 30 with DM_G2 = 11 gives
                ' Calc1 = 8.25 + 26.1 = 34.35 and Calc2 = 11.88.
                Calc2 = ((11.88 * dbl293) / (41.0 - DM_G2))

                ' Energy is (volume × Calc1 + Calc2) × weighted efficiency × (35 − DM_G2) × 4.18 ×
                ' days × hot water use, divided by 3600 here and by 100 on the next step.
                dblEnergyInSupply_Month = ((dblcylinderVolume * Calc1) + Calc2) * result * (35.0 - DM_G2) * 4.18 * dbl291 * G11 / 3600.0

                dblEnergyInSupply_Month = dblEnergyInSupply_Month / 100

                ' Stored negative so that adding it to aField64 lowers the month's total; it is
                ' not added to dblField64.
                dblEnergyInSupply_Month = -dblEnergyInSupply_Month
                pCalc.aWWHRSsavings(j - 1) = dblEnergyInSupply_Month
                pCalc.aField64(j - 1) = pCalc.aField64(j - 1) + dblEnergyInSupply_Month

            Next j

            ' temp_prev totals the negated savings, so it is positive; with annual demand 2000 and
            ' savings 300, dblH8 becomes dblH7 / 1700.
            If pData.SolarHeatingPresent Then

                Dim DM_Totes, temp_prev As Double
                DM_Totes = 0
                temp_prev = 0
                For j = 1 To 12
                    DM_Totes = DM_Totes + pCalc.aField45(j - 1)
                    temp_prev = temp_prev - pCalc.aWWHRSsavings(j - 1)
                Next j

                pCalc.dblH8 = pCalc.dblH7 / (DM_Totes - temp_prev)

            End If

        End If

    End Function

    ''' <summary>
    ''' Gives the loss factor per unit volume for a cylinder from its insulation type and thickness.
    ''' Factory insulation of 25 gives 0.005 + 0.55 / 29 ≈ 0.024. A loose jacket of 80 gives 0.005 +
    ''' 1.76 / 92.8 ≈ 0.024. Zero thickness gives 0.1425 for both types. Any other insulation text
    ''' never assigns the result, so Visual Basic returns the default 0.
    ''' </summary>
    Private Function GetHotWaterStorageLossFactor(ByVal strInsulationType As String, _
        ByVal dblThickness As Double) As Double
        '-----------------------------------------------------------------------------------------------------------------------
        'PURPOSE: Hot Water storage loss factor c/w 2005 Table 2 and App L & Table 2b
        'PRECON: c/w 2005
        'POSTCON:
        '-----------------------------------------------------------------------------------------------------------------------
        If strInsulationType = "Factory insulated" Then
            If dblThickness = 0.0 Then
                GetHotWaterStorageLossFactor = 0.1425
            Else
                GetHotWaterStorageLossFactor = 0.005 + (0.55 / (dblThickness + 4))
            End If
        ElseIf strInsulationType = "Loose jacket" Then
            If dblThickness = 0.0 Then
                GetHotWaterStorageLossFactor = 0.1425
            Else
                GetHotWaterStorageLossFactor = 0.005 + (1.76 / (dblThickness + 12.8))
            End If
        End If

    End Function

#End Region

End Class

#Region "End Namespace"

#End Region
