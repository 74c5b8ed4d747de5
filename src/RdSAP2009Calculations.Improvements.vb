Option Compare Text

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

    ''' <summary>
    ''' The measures in the order of the certificate (SAP 2009 Appendix T), which is also the order
    ''' of their indexes in SAP2009Improvements; the last five are the alternative measures.
    ''' Northern Ireland takes its lower and higher cost measures first, then the further ones (N on).
    ''' </summary>
    Private ReadOnly astrImprovementLetters() As String = {"A", "A2", "A3", "B", "Q", "W", "C", "D", "E", "F", "G", "H", "J", "K", "I", "R", "S", "T", "T2",
                                                           "L", "M", "N", "Y", "O", "P", "X", "U", "V", "Q2", "J2", "Z1", "Z2", "Z3"}
    ''' <summary>
    ''' Holds the same letters as astrImprovementLetters except Q2, J2, Z1, Z2 and Z3, so in
    ''' Northern Ireland no alternative measure is ever tried. Every letter here is also in
    ''' astrImprovementLetters. Positions in that main list, not these, give a measure's index for
    ''' the rating and for the alternative test. Positions here only decide the order of trying and,
    ''' from N on, which measures stay out of the potential rating.
    ''' </summary>
    Private ReadOnly astrImprovementLettersNI() As String = {"A", "B", "C", "D", "E", "F", "G", "H", "A2", "A3", "W", "X", "Y", "I", "T2", "J", "K", "L", "M",
                                                             "N", "O", "P", "Q", "R", "S", "T", "U", "V"}

    ''' <summary>
    ''' The RdSAP improvement measures of SAP 2009 Appendix T. Each measure that applies is tried on
    ''' the survey as improved by the measures kept before it, and kept (Recommended) when it raises
    ''' the SAP value by at least its minimum in Product_IndicativeCosts; otherwise the survey goes
    ''' back (SAP Improvement Too Small). A try rates the survey with the SAP 2009 fuel prices and
    ''' costs it with the latest ones. A kept measure the Green Deal can finance also joins the Green
    ''' Deal package, whose savings add up in EnergyUse. The alternative measures are each tried on
    ''' their own on the improved survey. The potential rating follows every kept measure, in
    ''' Northern Ireland every one but the further measures, which the enhanced rating adds. A
    ''' measure the user cancelled (Recommendation Cancelled) stays cancelled and is not tried.
    ''' RE_Enhanced, Energy_Enhanced and Calculations_Enhanced end as the survey with every kept
    ''' measure. Returns False when the survey itself cannot be rated.
    ''' </summary>
    Public Function RDCalculateImprovementMeasures(ByVal RE_Normal As SAP2009Calculations.RdSAP2009Data, ByRef RE_Enhanced As SAP2009Calculations.RdSAP2009Data, ByRef Energy_Enhanced As SAP2009Calculations.SAP2009Data,
                                                   ByRef Calculations_Enhanced As SAP2009Calculations.SAP2009XMLresults, ByRef IM As SAP2009Calculations.SAP2009Improvements, ByRef EnergyUse As SAP2009Calculations.SAP2009EnergyUse) As Boolean
        ' RE_Normal2 is the survey to be costed at the latest fuel prices and RE_Normal the one
        ' rated at the SAP 2009 prices. The Current figures take their ratings from RE_Normal's
        ' results and their costs from RE_Normal2's.
        Dim RE_Normal2 As SAP2009Calculations.RdSAP2009Data = RE_Normal
        ' Results of the two plain ratings of the survey. Energy_Normal and Calculations_Normal
        ' are what the heating switch and every measure test read as the surveyed state.
        Dim Energy_Normal As New SAP2009Calculations.SAP2009Data
        Dim Energy_Normal2 As New SAP2009Calculations.SAP2009Data
        Dim Calculations_Normal As New SAP2009Calculations.SAP2009XMLresults
        Dim Calculations_Normal2 As New SAP2009Calculations.SAP2009XMLresults
        ' Enhanced is rated with the SAP 2009 prices, Enhanced2 costed with the latest prices and
        ' EnhancedGD, the Green Deal package, costed too; Save holds each before a measure.
        Dim RE_Enhanced2, RE_EnhancedGD, RE_Save, RE_Save2, RE_SaveGD As SAP2009Calculations.RdSAP2009Data
        Dim Energy_Enhanced2, Energy_EnhancedGD, Energy_Save, Energy_Save2 As SAP2009Calculations.SAP2009Data
        Dim Calculations_Enhanced2, Calculations_EnhancedGD, Calculations_Save, Calculations_Save2, Calculations_SaveGD As SAP2009Calculations.SAP2009XMLresults
        ' IM gets a new value below, so IM_Cancelled keeps the statuses the caller passed in. Only
        ' its <letter>_Status fields are read, to find the measures the user cancelled.
        Dim IM_Cancelled As SAP2009Calculations.SAP2009Improvements = IM
        ' Option Compare Text makes this and every other string = and Select Case in the file
        ' ignore case. The region, status and letter tests therefore match whatever the case of
        ' the text.
        Dim fNorthernIreland As Boolean = RE_Normal.Region = "Northern Ireland"
        ' Filled by RDInstallImprovement and then narrowed by the ratings to Error, SAP
        ' Improvement Too Small or Alternative.
        Dim strStatus As String
        Dim strAffects As String = Nothing
        Dim intRecNumber As Integer
        ' Set for each kept or alternative measure. It is read only by the Green Deal step, which
        ' runs only for a kept measure, so there it always holds this letter's answer.
        Dim strGDFinance As String = Nothing
        ' Copies of class-level settings, taken before each measure and put back when it is not
        ' kept. A rejected measure thus leaves strElectricityTariff, fMergeRoofRooms and
        ' fSummerImmersionDual as they were.
        Dim strTariff As String
        Dim fMerge As Boolean
        Dim fSummerImmersion As Boolean

        CalculateRDSAP2009_Initialise2()
        ' The whole run rates with strCalculationType set to SAPi. Both exits, the early failure
        ' and the normal end, set it back to SAP.
        strCalculationType = "SAPi"
        ' Both plain ratings must succeed, or nothing in IM or EnergyUse is written. AndAlso skips
        ' the SAP 2009 rating when the costing has already failed.
        If Not (RDCalculateImprovement(RE_Normal2, Energy_Normal2, Calculations_Normal2, Nothing, True) AndAlso RDCalculateImprovement(RE_Normal, Energy_Normal, Calculations_Normal, Nothing, False)) Then
            strCalculationType = "SAP"
            Return False
        End If

        ' From here IM holds only what this run sets. The current figures come first, then every
        ' letter's status and figures through RDSetImprovement, and the potential and enhanced
        ' figures through RDSetPotential.
        IM = New SAP2009Calculations.SAP2009Improvements
        With IM
            .PropertyCode = RE_Normal.PropertyCode
            .EnergyCode = RE_Normal.EnergyCode
            .Current_SAPvalue = Energy_Normal.SAPValue
            .Current_SAPrating = CInt(Energy_Normal.SAPrating)
            .Current_SAPband = Energy_Normal.SAPBand
            .Current_EIvalue = Energy_Normal.EIValue
            .Current_EIrating = CInt(Energy_Normal.EIRating)
            .Current_EIband = Energy_Normal.EIBand
            .Current_CO2emissions = Energy_Normal.CO2Emissions
            .Current_CO2emissionsM2 = Energy_Normal.CO2EmissionsM2
            .Current_CO2emissionsKG = Energy_Normal.CO2EmissionsKG
            .Current_PrimaryEnergy = Energy_Normal.PrimaryEnergy
            .Current_PrimaryEnergyM2 = Energy_Normal.PrimaryEnergyM2
            ' Costs come from the survey costed at the latest prices; every other current figure
            ' is from the rating at SAP 2009 prices.
            .Current_EnergyCost = Energy_Normal2.EnergyCost
            .Current_EnergyCostM2 = Energy_Normal2.EnergyCostM2
        End With
        ' Fills the current energy use, CO2, and lighting, heating and hot water costs of
        ' EnergyUse from the costed survey's results.
        CalculateEnergyUse(Energy_Normal2, Calculations_Normal2, EnergyUse.Current_EnergyUse, EnergyUse.Current_CO2Emissions, EnergyUse.Current_LightingCost, EnergyUse.Current_HeatingCost, EnergyUse.Current_HWCost, EnergyUse.Current_CO2EmissionsKG)
        ' With fPotential True, the potential and the enhanced figures both start equal to the
        ' current ones. A survey for which no measure is kept therefore ends with potential equal
        ' to current.
        RDSetPotential(IM, EnergyUse, Energy_Normal, Energy_Normal2, Calculations_Normal2, True)
        ' The Green Deal savings start at zero because CalculateGDCostSavings adds each financed
        ' measure's saving to them as the loop goes.
        EnergyUse.GDCostSavingElectricity = 0
        EnergyUse.GDCostSavingGas = 0
        EnergyUse.GDCostSavingOther = 0
        EnergyUse.GDCostSavingTotal = 0

        ' The measures start from the survey with an assumed secondary heating, or a switch of main
        ' and secondary heating, made explicit.
        RE_Enhanced = RE_Normal
        ' Only RE_Enhanced is changed. RE_Normal stays as surveyed and remains what the heating
        ' measures replace and what the tests of I, J, K, L, M, R, S, T, J2 and Z1 to Z3 read.
        SwitchHeatingSystemsImprovements(RE_Enhanced, Energy_Normal, Calculations_Normal.dblField201, Calculations_Normal.dblField202)
        ' RE_Enhanced2 takes the switched survey before either is rated, so the costed and the
        ' rated surveys start the same. The two ratings then give the starting figures the first
        ' measure is compared with.
        RE_Enhanced2 = RE_Enhanced
        RDCalculateImprovement(RE_Enhanced2, Energy_Enhanced2, Calculations_Enhanced2, Nothing, True)
        RDCalculateImprovement(RE_Enhanced, Energy_Enhanced, Calculations_Enhanced, Nothing, False)
        ' The Green Deal package starts from the costed, switched survey and grows only by kept
        ' measures the Green Deal finances.
        RE_EnhancedGD = RE_Enhanced2
        Calculations_EnhancedGD = Calculations_Enhanced2

        ' Order matters: each measure is tested and rated on the survey left by those kept before
        ' it. For example, P sees the glazing O has put in, and in the main list T2 comes after I,
        ' R, S and T and so sees any condensing boiler they installed.
        For Each strLetter As String In If(fNorthernIreland, astrImprovementLettersNI, astrImprovementLetters)
            ' Reads the field named by the letter plus _Status, so SAP2009Improvements needs a
            ' public field of that name for every letter in both lists. GetField returns Nothing
            ' for a missing one, and GetValue would then throw. A cancelled measure keeps its
            ' status in the new IM and leaves all three surveys untouched.
            If CStr(GetType(SAP2009Calculations.SAP2009Improvements).GetField(strLetter & "_Status").GetValue(IM_Cancelled)) = s_RC Then
                RDSetImprovement(IM, strLetter, s_RC, Nothing)
                Continue For
            End If

            ' Snapshots the rated, costed and Green Deal surveys with their results before the
            ' measure, for RestoreData and RestoreDataGD to put back. Energy_Save and Energy_Save2
            ' are also the "before" figures from which the SAP gain, the cost saving and the Green
            ' Deal saving are measured.
            SaveData(RE_Save, RE_Enhanced, Energy_Save, Energy_Enhanced, Calculations_Save, Calculations_Enhanced, RE_Save2, RE_Enhanced2, Energy_Save2, Energy_Enhanced2, Calculations_Save2, Calculations_Enhanced2,
                     RE_SaveGD, RE_EnhancedGD, Calculations_SaveGD, Calculations_EnhancedGD)
            ' Copied on every pass, so each measure is undone back to the settings left by the
            ' measures kept before it.
            strTariff = strElectricityTariff
            fMerge = fMergeRoofRooms
            fSummerImmersion = fSummerImmersionDual
            ' Runs after SaveData, so the saved copies hold the results of the survey before this
            ' measure, whatever InitData does to these variables.
            InitData(Energy_Enhanced, Energy_Enhanced2, Energy_EnhancedGD, Calculations_Enhanced, Calculations_Enhanced2, Calculations_EnhancedGD)

            ' Installs the measure on RE_Enhanced alone. Calculations_Save.dblField39 comes from
            ' the survey improved so far and reaches the heat pumps Z1 and Z2. strAffects and
            ' intRecNumber are filled here for RDSetImprovement.
            strStatus = RDInstallImprovement(strLetter, RE_Enhanced, RE_Normal, Energy_Normal, Calculations_Normal, Calculations_Save.dblField39, strAffects, intRecNumber)
            If strStatus = s_R Then
                ' The costed survey receives the change only now, after the install, so both
                ' surveys carry the measure when they are rated.
                RE_Enhanced2 = RE_Enhanced
                ' A failed rating of either survey turns the status into an error, which records
                ' the status alone and restores the surveys.
                If Not (RDCalculateImprovement(RE_Enhanced2, Energy_Enhanced2, Calculations_Enhanced2, strLetter, True) AndAlso RDCalculateImprovement(RE_Enhanced, Energy_Enhanced, Calculations_Enhanced, strLetter, False)) Then
                    strStatus = s_Err
                ElseIf Energy_Enhanced.SAPValue - Energy_Save.SAPValue <= 0 Or Energy_Enhanced.SAPValue - Energy_Save.SAPValue < GetMinSAPIncrease(strLetter) Then
                    strStatus = s_SITS
                ElseIf Array.IndexOf(astrImprovementLetters, strLetter) >= SAP2009Calculations.SAP2009Improvements.Q2_Index Then
                    strStatus = s_Alt
                End If
            End If

            ' Recommended and alternative measures both get a Green Deal answer and full figures;
            ' only Recommended goes on to be kept.
            If strStatus = s_R Or strStatus = s_Alt Then
                ' The Green Deal finance answer depends on the region, the letter and the cost
                ' saving. That saving is taken from the latest-price cost before the measure and
                ' after it.
                strGDFinance = GetGDFinance(RE_Normal.Region, strLetter, GetGDCostSaving(strLetter, Energy_Save2.EnergyCost, Energy_Enhanced2.EnergyCost))
                ' The indicative cost is worked from the survey's counts of lights, low energy
                ' lights, rooms, doors and insulated doors. The measure text comes from the
                ' region, the Welsh flag and the improvement number.
                RDSetImprovement(IM, strLetter, strStatus, strAffects, intRecNumber, GetMeasure(RE_Normal.Region, RE_Normal.WelshEPC, intRecNumber),
                                 GetIndicativeCost(strLetter, RE_Normal.NoOfLights, RE_Normal.NoOfLEL, RE_Normal.NoOfRooms, RE_Normal.NoOfDoors, RE_Normal.NoOfInsulatedDoors),
                                 Energy_Save, Energy_Enhanced, Energy_Save2, Energy_Enhanced2, strGDFinance)
            Else
                ' Every other status is recorded without figures, since no improvement number is
                ' passed.
                RDSetImprovement(IM, strLetter, strStatus, Nothing)
            End If

            ' Only a kept measure stays in the surveys, joins the Green Deal package and moves the
            ' enhanced and potential figures.
            If strStatus = s_R Then
                ' The Green Deal package takes the measure on its own survey, which lacks the kept
                ' measures the Green Deal does not finance.
                If strGDFinance = "Yes" AndAlso RDInstallImprovement(strLetter, RE_EnhancedGD, RE_Normal, Energy_Normal, Calculations_Normal, Calculations_Save.dblField39, Nothing, 0) = s_R AndAlso
                   RDCalculateImprovement(RE_EnhancedGD, Energy_EnhancedGD, Calculations_EnhancedGD, strLetter, True) Then
                    ' Adds the saving between the Green Deal survey before and after this measure
                    ' to the Green Deal savings of EnergyUse.
                    CalculateGDCostSavings(strLetter, RE_SaveGD, RE_EnhancedGD, Calculations_SaveGD, Calculations_EnhancedGD, EnergyUse)
                Else
                    ' When the measure is not financed, or does not apply or cannot be rated on
                    ' the package's survey, the package goes back to its state before this
                    ' measure.
                    RestoreDataGD(RE_SaveGD, RE_EnhancedGD, Calculations_SaveGD, Calculations_EnhancedGD)
                End If
                RDSetPotential(IM, EnergyUse, Energy_Enhanced, Energy_Enhanced2, Calculations_Enhanced2,
                               Not (fNorthernIreland And Array.IndexOf(astrImprovementLettersNI, strLetter) >= Array.IndexOf(astrImprovementLettersNI, "N")))
            Else
                ' A measure not kept, and every alternative, leaves the surveys as they were.
                RestoreData(RE_Save, RE_Enhanced, Energy_Save, Energy_Enhanced, Calculations_Save, Calculations_Enhanced, RE_Save2, RE_Enhanced2, Energy_Save2, Energy_Enhanced2, Calculations_Save2, Calculations_Enhanced2,
                            RE_SaveGD, RE_EnhancedGD, Calculations_SaveGD, Calculations_EnhancedGD)
                ' Class-level settings go back with the surveys, since the install or the ratings
                ' of a rejected measure may have changed them.
                strElectricityTariff = strTariff
                fMergeRoofRooms = fMerge
                fSummerImmersionDual = fSummerImmersion
            End If
        Next

        ' Restored here as on the early exit, so later calculations of the class run as plain SAP.
        strCalculationType = "SAP"
        Return True
    End Function

    ''' <summary>
    ''' Rates the survey with the SAP 2009 fuel prices, or costs it with the latest ones; strLetter
    ''' names the measure being tried, Nothing the survey itself.
    ''' </summary>
    Private Function RDCalculateImprovement(ByRef RE As SAP2009Calculations.RdSAP2009Data, ByRef Energy As SAP2009Calculations.SAP2009Data, ByRef Calculations As SAP2009Calculations.SAP2009XMLresults,
                                            ByVal strLetter As String, ByVal fLatestFuelPrices As Boolean) As Boolean
        ' UseLatestFuelPrices is set only around this one call and cleared after it. Any rating
        ' not made through here therefore runs with it False.
        UseLatestFuelPrices = fLatestFuelPrices
        ' For the survey itself strLetter is Nothing, which makes the improvement flag False and
        ' Array.IndexOf return -1. For a measure, the index is its position in
        ' astrImprovementLetters, the main list, even in Northern Ireland.
        RDCalculateImprovement = CalculateRDSAP2009(RE, Energy, Calculations, sapCalculationType.sapCalculationType_SAP, strLetter <> Nothing, Array.IndexOf(astrImprovementLetters, strLetter), strLetter, False, False)
        UseLatestFuelPrices = False
    End Function

    ''' <summary>
    ''' The enhanced and, with fPotential, the potential figures of IM and EnergyUse from the survey
    ''' rated (Energy) and costed (Energy2, Calculations2) as it now stands.
    ''' </summary>
    Private Sub RDSetPotential(ByRef IM As SAP2009Calculations.SAP2009Improvements, ByRef EnergyUse As SAP2009Calculations.SAP2009EnergyUse, ByVal Energy As SAP2009Calculations.SAP2009Data,
                               ByVal Energy2 As SAP2009Calculations.SAP2009Data, ByVal Calculations2 As SAP2009Calculations.SAP2009XMLresults, ByVal fPotential As Boolean)
        ' SAP2009Improvements is a structure, so it is boxed once here and FieldInfo.SetValue
        ' writes into that box. Passing IM itself to SetValue would box a fresh copy each time,
        ' and the change would be lost. The box is copied back into IM at the end.
        Dim objIM As ValueType = IM
        ' Potential is set before Enhanced. The enhanced set is written on every call, the
        ' potential set only when fPotential is True.
        For Each strSet As String In {"Potential", "Enhanced"}
            If strSet = "Enhanced" Or fPotential Then
                ' Each name is joined to Potential_ or Enhanced_ to find the field, so both
                ' prefixes need a field for each of these thirteen names. Ratings, bands, CO2 and
                ' primary energy come from the rated Energy, the two costs from the costed
                ' Energy2.
                For Each objValue As Tuple(Of String, Object) In {Tuple.Create("SAPvalue", CObj(Energy.SAPValue)), Tuple.Create("SAPrating", CObj(CInt(Energy.SAPrating))), Tuple.Create("SAPband", CObj(Energy.SAPBand)),
                                                                   Tuple.Create("EIvalue", CObj(Energy.EIValue)), Tuple.Create("EIrating", CObj(CInt(Energy.EIRating))), Tuple.Create("EIband", CObj(Energy.EIBand)),
                                                                   Tuple.Create("CO2emissions", CObj(Energy.CO2Emissions)), Tuple.Create("CO2emissionsM2", CObj(Energy.CO2EmissionsM2)),
                                                                   Tuple.Create("CO2emissionsKG", CObj(Energy.CO2EmissionsKG)), Tuple.Create("PrimaryEnergy", CObj(Energy.PrimaryEnergy)),
                                                                   Tuple.Create("PrimaryEnergyM2", CObj(Energy.PrimaryEnergyM2)), Tuple.Create("EnergyCost", CObj(Energy2.EnergyCost)),
                                                                   Tuple.Create("EnergyCostM2", CObj(Energy2.EnergyCostM2))}
                    GetType(SAP2009Calculations.SAP2009Improvements).GetField(strSet & "_" & objValue.Item1).SetValue(objIM, objValue.Item2)
                Next
                If strSet = "Potential" Then
                    ' Energy use and its costs always come from the costed results. They are
                    ' written to the Potential or Enhanced members of EnergyUse, to match the set.
                    CalculateEnergyUse(Energy2, Calculations2, EnergyUse.Potential_EnergyUse, EnergyUse.Potential_CO2Emissions, EnergyUse.Potential_LightingCost, EnergyUse.Potential_HeatingCost, EnergyUse.Potential_HWCost, EnergyUse.Potential_CO2EmissionsKG)
                Else
                    CalculateEnergyUse(Energy2, Calculations2, EnergyUse.Enhanced_EnergyUse, EnergyUse.Enhanced_CO2Emissions, EnergyUse.Enhanced_LightingCost, EnergyUse.Enhanced_HeatingCost, EnergyUse.Enhanced_HWCost, EnergyUse.Enhanced_CO2EmissionsKG)
                End If
            End If
        Next
        ' Copying the box back is the only point where the caller's IM changes.
        IM = CType(objIM, SAP2009Calculations.SAP2009Improvements)
    End Sub

    ''' <summary>
    ''' Sets the status of a measure of IM by its letter, as SAP2009Recommendations reads it, and
    ''' for a measure kept or an alternative its figures: the rating after it (Energy) and the gains
    ''' over the survey before it (Energy_Save), with the costs at the latest prices (Energy2,
    ''' Energy_Save2).
    ''' </summary>
    Private Sub RDSetImprovement(ByRef IM As SAP2009Calculations.SAP2009Improvements, ByVal strLetter As String, ByVal strStatus As String, ByVal strAffects As String,
                                 Optional ByVal intRecNumber As Integer = 0, Optional ByVal strMeasure As String = Nothing, Optional ByVal strIndicativeCost As String = Nothing,
                                 Optional ByVal Energy_Save As SAP2009Calculations.SAP2009Data = Nothing, Optional ByVal Energy As SAP2009Calculations.SAP2009Data = Nothing,
                                 Optional ByVal Energy_Save2 As SAP2009Calculations.SAP2009Data = Nothing, Optional ByVal Energy2 As SAP2009Calculations.SAP2009Data = Nothing,
                                 Optional ByVal strGDFinance As String = Nothing)
        ' Boxed for the same reason as in RDSetPotential: reflection must write into one box,
        ' which is copied back to IM at the end.
        Dim objIM As ValueType = IM
        Dim objType As Type = GetType(SAP2009Calculations.SAP2009Improvements)

        ' Every call writes the status. A letter without a <letter>_Status field makes GetField
        ' return Nothing, and the call then throws.
        objType.GetField(strLetter & "_Status").SetValue(objIM, strStatus)
        ' Only the fabric measures name the building parts they affect.
        If objType.GetField(strLetter & "_Affects") IsNot Nothing Then objType.GetField(strLetter & "_Affects").SetValue(objIM, strAffects)
        ' Figures are written only when an improvement number is given, which the caller does just
        ' for Recommended and alternative measures. A status-only call leaves the letter's other
        ' fields as they are in the new IM. With intRecNumber above zero, Energy, Energy2,
        ' Energy_Save and Energy_Save2 must all be passed.
        If intRecNumber > 0 Then
            ' The letter is joined to each of these 21 names, so every letter that gets figures
            ' needs all 21 fields. Savings and reductions are before minus after, positive when
            ' the measure lowers cost or CO2; the changes are after minus before, positive when
            ' the rating rises. Example: costs of 812.60 before and 745.30 after give a CostSaving
            ' of 67 after CInt; SAP values of 58.40 and 61.23 give 2.83 before RoundUp to two
            ' places.
            For Each objValue As Tuple(Of String, Object) In {Tuple.Create("RecNumber", CObj(intRecNumber)), Tuple.Create("Measure", CObj(strMeasure)), Tuple.Create("IndicativeCost", CObj(strIndicativeCost)),
                                                               Tuple.Create("GDFinance", CObj(strGDFinance)), Tuple.Create("SAPvalue", CObj(Energy.SAPValue)), Tuple.Create("SAPrating", CObj(CInt(Energy.SAPrating))),
                                                               Tuple.Create("SAPband", CObj(Energy.SAPBand)), Tuple.Create("EIvalue", CObj(Energy.EIValue)), Tuple.Create("EIrating", CObj(CInt(Energy.EIRating))),
                                                               Tuple.Create("EIband", CObj(Energy.EIBand)), Tuple.Create("CO2emissions", CObj(Energy.CO2Emissions)),
                                                               Tuple.Create("CO2emissionsM2", CObj(Energy.CO2EmissionsM2)), Tuple.Create("CO2emissionsKG", CObj(Energy.CO2EmissionsKG)),
                                                               Tuple.Create("PrimaryEnergy", CObj(Energy.PrimaryEnergy)), Tuple.Create("PrimaryEnergyM2", CObj(Energy.PrimaryEnergyM2)),
                                                               Tuple.Create("EnergyCost", CObj(Energy2.EnergyCost)), Tuple.Create("EnergyCostM2", CObj(Energy2.EnergyCostM2)),
                                                               Tuple.Create("CostSaving", CObj(CInt(Energy_Save2.EnergyCost - Energy2.EnergyCost))),
                                                               Tuple.Create("CO2reduction", CObj(Energy_Save.CO2Emissions - Energy.CO2Emissions)),
                                                               Tuple.Create("SAPchange", CObj(RoundUp(Energy.SAPValue - Energy_Save.SAPValue, 2))),
                                                               Tuple.Create("EIchange", CObj(RoundUp(Energy.EIValue - Energy_Save.EIValue, 2)))}
                objType.GetField(strLetter & "_" & objValue.Item1).SetValue(objIM, objValue.Item2)
            Next
        End If
        IM = CType(objIM, SAP2009Calculations.SAP2009Improvements)
    End Sub

    ''' <summary>
    ''' Appendix T's test of one measure: applies it to RE, the survey as improved so far, and
    ''' returns Recommended when it applies, or why not (Already Installed, Equivalent Already
    ''' Installed, Existing Unknown, Superseded by a new heating system or glazing, Not Applicable,
    ''' or Not Considered when its illustrative product is missing). A new heating system replaces
    ''' the one surveyed (RE_Normal); the other measures look at RE. strAffects names the building
    ''' parts a fabric measure treats; intRecNumber is its improvement number in the External
    ''' Definitions.
    ''' </summary>
    Private Function RDInstallImprovement(ByVal strLetter As String, ByRef RE As SAP2009Calculations.RdSAP2009Data, ByVal RE_Normal As SAP2009Calculations.RdSAP2009Data,
                                          ByVal Energy_Normal As SAP2009Calculations.SAP2009Data, ByVal Calculations_Normal As SAP2009Calculations.SAP2009XMLresults,
                                          ByVal dblField39 As Double, ByRef strAffects As String, ByRef intRecNumber As Integer) As String
        ' Not Applicable is what any letter returns when none of its tests match, including a
        ' letter with no Case here.
        Dim strStatus As String = s_NA
        ' One flag per building part for the fabric measures: the main part and four extensions
        ' and, for walls only, the alternative wall of each. A flag is True when the measure was
        ' installed on that part.
        Dim f(9) As Boolean
        ' Only houses and bungalows can get solar water heating (N), photovoltaics (U) and a wind
        ' turbine (V). For any other dwelling type those stay Not Applicable.
        Dim fHouse As Boolean = RE.DwellingType1 = "House" Or RE.DwellingType1 = "Bungalow"
        ' A cylinder is present when its size is given and is not Not Applicable. A cylinder with
        ' No Access still counts here, and C and F test for that separately.
        Dim fCylinder As Boolean = RE.CylinderSize <> s_NA And RE.CylinderSize <> Nothing

        ' Members inside this block read and change RE, the survey as improved so far. RE_Normal
        ' is read where a test must see the heating as surveyed.
        With RE
            Select Case strLetter
                Case "A"
                    intRecNumber = 5
                    ' Each part's roof fields go ByRef into the helper, so an install writes
                    ' straight into RE. strStatus is shared by all five calls, and RDPartStatus
                    ' lets a part that needs the measure outrank one already done.
                    f(0) = RDLoftInsulation(strStatus, .RoofConstructionMain, .RoofAccessMain, .RoofInsulationTypeMain, .RoofUValueKnownMain, .RoofInsulationThicknessMain, .RoofUValueMain)
                    f(1) = RDLoftInsulation(strStatus, .RoofConstructionExtension, .RoofAccessExtension, .RoofInsulationTypeExtension, .RoofUValueKnownExtension, .RoofInsulationThicknessExtension, .RoofUValueExtension)
                    f(2) = RDLoftInsulation(strStatus, .RoofConstructionExtension2, .RoofAccessExtension2, .RoofInsulationTypeExtension2, .RoofUValueKnownExtension2, .RoofInsulationThicknessExtension2, .RoofUValueExtension2)
                    f(3) = RDLoftInsulation(strStatus, .RoofConstructionExtension3, .RoofAccessExtension3, .RoofInsulationTypeExtension3, .RoofUValueKnownExtension3, .RoofInsulationThicknessExtension3, .RoofUValueExtension3)
                    f(4) = RDLoftInsulation(strStatus, .RoofConstructionExtension4, .RoofAccessExtension4, .RoofInsulationTypeExtension4, .RoofUValueKnownExtension4, .RoofInsulationThicknessExtension4, .RoofUValueExtension4)
                Case "A2"
                    intRecNumber = 45
                    f(0) = RDFlatRoofInsulation(strStatus, .RoofConstructionMain, .RoofInsulationTypeMain, .RoofUValueKnownMain, .RoofInsulationThicknessMain, .RoofUValueMain)
                    f(1) = RDFlatRoofInsulation(strStatus, .RoofConstructionExtension, .RoofInsulationTypeExtension, .RoofUValueKnownExtension, .RoofInsulationThicknessExtension, .RoofUValueExtension)
                    f(2) = RDFlatRoofInsulation(strStatus, .RoofConstructionExtension2, .RoofInsulationTypeExtension2, .RoofUValueKnownExtension2, .RoofInsulationThicknessExtension2, .RoofUValueExtension2)
                    f(3) = RDFlatRoofInsulation(strStatus, .RoofConstructionExtension3, .RoofInsulationTypeExtension3, .RoofUValueKnownExtension3, .RoofInsulationThicknessExtension3, .RoofUValueExtension3)
                    f(4) = RDFlatRoofInsulation(strStatus, .RoofConstructionExtension4, .RoofInsulationTypeExtension4, .RoofUValueKnownExtension4, .RoofInsulationThicknessExtension4, .RoofUValueExtension4)
                Case "A3"
                    intRecNumber = 46
                    f(0) = RDRoofRoomInsulation(strStatus, .RoofConstructionMain, .AgeBandRoof, .RoomsInRoofInsulationTypeMain, .RoomsInRoofInsulationThicknessMain, .RoomsInRoofWallInsulationThicknessMain, .RoomsInRoofKnownMain,
                                                .RoomsInRoofCeilingUValue1Main, .RoomsInRoofCeilingUValue2Main, .RoomsInRoofSlopeUValue1Main, .RoomsInRoofSlopeUValue2Main,
                                                .RoomsInRoofStudUValue1Main, .RoomsInRoofStudUValue2Main, .RoomsInRoofGableUValue1Main, .RoomsInRoofGableUValue2Main)
                    f(1) = RDRoofRoomInsulation(strStatus, .RoofConstructionExtension, .AgeBandRoofExtension, .RoomsInRoofInsulationTypeExtension, .RoomsInRoofInsulationThicknessExtension, .RoomsInRoofWallInsulationThicknessExtension, .RoomsInRoofKnownExtension,
                                                .RoomsInRoofCeilingUValue1Extension, .RoomsInRoofCeilingUValue2Extension, .RoomsInRoofSlopeUValue1Extension, .RoomsInRoofSlopeUValue2Extension,
                                                .RoomsInRoofStudUValue1Extension, .RoomsInRoofStudUValue2Extension, .RoomsInRoofGableUValue1Extension, .RoomsInRoofGableUValue2Extension)
                    f(2) = RDRoofRoomInsulation(strStatus, .RoofConstructionExtension2, .AgeBandRoofExtension2, .RoomsInRoofInsulationTypeExtension2, .RoomsInRoofInsulationThicknessExtension2, .RoomsInRoofWallInsulationThicknessExtension2, .RoomsInRoofKnownExtension2,
                                                .RoomsInRoofCeilingUValue1Extension2, .RoomsInRoofCeilingUValue2Extension2, .RoomsInRoofSlopeUValue1Extension2, .RoomsInRoofSlopeUValue2Extension2,
                                                .RoomsInRoofStudUValue1Extension2, .RoomsInRoofStudUValue2Extension2, .RoomsInRoofGableUValue1Extension2, .RoomsInRoofGableUValue2Extension2)
                    f(3) = RDRoofRoomInsulation(strStatus, .RoofConstructionExtension3, .AgeBandRoofExtension3, .RoomsInRoofInsulationTypeExtension3, .RoomsInRoofInsulationThicknessExtension3, .RoomsInRoofWallInsulationThicknessExtension3, .RoomsInRoofKnownExtension3,
                                                .RoomsInRoofCeilingUValue1Extension3, .RoomsInRoofCeilingUValue2Extension3, .RoomsInRoofSlopeUValue1Extension3, .RoomsInRoofSlopeUValue2Extension3,
                                                .RoomsInRoofStudUValue1Extension3, .RoomsInRoofStudUValue2Extension3, .RoomsInRoofGableUValue1Extension3, .RoomsInRoofGableUValue2Extension3)
                    f(4) = RDRoofRoomInsulation(strStatus, .RoofConstructionExtension4, .AgeBandRoofExtension4, .RoomsInRoofInsulationTypeExtension4, .RoomsInRoofInsulationThicknessExtension4, .RoomsInRoofWallInsulationThicknessExtension4, .RoomsInRoofKnownExtension4,
                                                .RoomsInRoofCeilingUValue1Extension4, .RoomsInRoofCeilingUValue2Extension4, .RoomsInRoofSlopeUValue1Extension4, .RoomsInRoofSlopeUValue2Extension4,
                                                .RoomsInRoofStudUValue1Extension4, .RoomsInRoofStudUValue2Extension4, .RoomsInRoofGableUValue1Extension4, .RoomsInRoofGableUValue2Extension4)
                Case "B", "Q", "Q2"
                    intRecNumber = CInt(IIf(strLetter = "B", 6, IIf(strLetter = "Q", 7, 55)))
                    ' Ten walls are tested: the main wall and four extensions, then the
                    ' alternative wall of each, through one helper that switches on the letter.
                    f(0) = RDWallInsulation(strLetter, strStatus, .WallConstructionMain, .WallInsulationMain, .WallUValueKnownMain, .WallUValueMain, .WallInsulationThicknessMain, .WallDryLiningPresentMain)
                    f(1) = RDWallInsulation(strLetter, strStatus, .WallConstructionExtension, .WallInsulationExtension, .WallUValueKnownExtension, .WallUValueExtension, .WallInsulationThicknessExtension, .WallDryLiningPresentExtension)
                    f(2) = RDWallInsulation(strLetter, strStatus, .WallConstructionExtension2, .WallInsulationExtension2, .WallUValueKnownExtension2, .WallUValueExtension2, .WallInsulationThicknessExtension2, .WallDryLiningPresentExtension2)
                    f(3) = RDWallInsulation(strLetter, strStatus, .WallConstructionExtension3, .WallInsulationExtension3, .WallUValueKnownExtension3, .WallUValueExtension3, .WallInsulationThicknessExtension3, .WallDryLiningPresentExtension3)
                    f(4) = RDWallInsulation(strLetter, strStatus, .WallConstructionExtension4, .WallInsulationExtension4, .WallUValueKnownExtension4, .WallUValueExtension4, .WallInsulationThicknessExtension4, .WallDryLiningPresentExtension4)
                    f(5) = RDWallInsulation(strLetter, strStatus, .WallConstructionAlt, .WallInsulationAlt, .WallUValueKnownAlt, .WallUValueAlt, .WallInsulationThicknessAlt, .WallDryLiningPresentAlt)
                    f(6) = RDWallInsulation(strLetter, strStatus, .WallConstructionExtensionAlt, .WallInsulationExtensionAlt, .WallUValueKnownExtensionAlt, .WallUValueExtensionAlt, .WallInsulationThicknessExtensionAlt, .WallDryLiningPresentExtensionAlt)
                    f(7) = RDWallInsulation(strLetter, strStatus, .WallConstructionExtension2Alt, .WallInsulationExtension2Alt, .WallUValueKnownExtension2Alt, .WallUValueExtension2Alt, .WallInsulationThicknessExtension2Alt, .WallDryLiningPresentExtension2Alt)
                    f(8) = RDWallInsulation(strLetter, strStatus, .WallConstructionExtension3Alt, .WallInsulationExtension3Alt, .WallUValueKnownExtension3Alt, .WallUValueExtension3Alt, .WallInsulationThicknessExtension3Alt, .WallDryLiningPresentExtension3Alt)
                    f(9) = RDWallInsulation(strLetter, strStatus, .WallConstructionExtension4Alt, .WallInsulationExtension4Alt, .WallUValueKnownExtension4Alt, .WallUValueExtension4Alt, .WallInsulationThicknessExtension4Alt, .WallDryLiningPresentExtension4Alt)
                Case "W"
                    intRecNumber = 47
                    f(0) = RDFloorInsulation(strStatus, .AgeBandMain, .GroundFloorType, .GroundFloorInsulation, .GroundFloorUValueKnown, .GroundFloorUValue, .GroundFloorInsulationThickness)
                    f(1) = RDFloorInsulation(strStatus, .AgeBandExtension, .GroundFloorTypeExtension, .GroundFloorInsulationExtension, .GroundFloorUValueKnownExtension, .GroundFloorUValueExtension, .GroundFloorInsulationThicknessExtension)
                    f(2) = RDFloorInsulation(strStatus, .AgeBandExtension2, .GroundFloorTypeExtension2, .GroundFloorInsulationExtension2, .GroundFloorUValueKnownExtension2, .GroundFloorUValueExtension2, .GroundFloorInsulationThicknessExtension2)
                    f(3) = RDFloorInsulation(strStatus, .AgeBandExtension3, .GroundFloorTypeExtension3, .GroundFloorInsulationExtension3, .GroundFloorUValueKnownExtension3, .GroundFloorUValueExtension3, .GroundFloorInsulationThicknessExtension3)
                    f(4) = RDFloorInsulation(strStatus, .AgeBandExtension4, .GroundFloorTypeExtension4, .GroundFloorInsulationExtension4, .GroundFloorUValueKnownExtension4, .GroundFloorUValueExtension4, .GroundFloorInsulationThicknessExtension4)
                Case "C"
                    ' An 80 mm jacket on a bare cylinder, or in place of a thinner one.
                    intRecNumber = CInt(IIf(.CylinderInsulationType = "None", 1, 2))
                    ' A cylinder that could not be inspected is Existing Unknown before any other
                    ' test. With no cylinder at all, the status stays Not Applicable.
                    If .CylinderSize = "No Access" Then
                        strStatus = s_EU
                    ElseIf fCylinder And (.CylinderInsulationType = "None" Or (.CylinderInsulationType = "Jacket" And Val(.CylinderInsulationThickness) < 80)) Then
                        Install_C(RE, "Jacket", "80mm")
                        strStatus = s_R
                    ElseIf fCylinder Then
                        strStatus = s_AI
                    End If
                Case "D"
                    intRecNumber = 10
                    strStatus = s_AI
                    ' Any share below full draught stripping, for example 75 percent, makes the
                    ' measure Recommended.
                    If .PercentDraughtStripped < 100 Then
                        Install_D(RE)
                        strStatus = s_R
                    End If
                Case "E"
                    intRecNumber = 35
                    strStatus = s_AI
                    ' The share of low energy lights is taken from the rated survey Energy_Normal,
                    ' not from RE. Install_E is given both the surveyed and the improved survey.
                    If Energy_Normal.PercentLowEnergyLights < 100 Then
                        Install_E(RE_Normal, RE)
                        strStatus = s_R
                    End If
                Case "F"
                    ' A cylinder the main heating system heats.
                    intRecNumber = 4
                    ' Both the cylinder tests and IsWH_FromMainHeating must hold, else the status
                    ' is Not Applicable. Setting the flag when it is already present changes
                    ' nothing, so both outcomes share the assignment.
                    If fCylinder And .CylinderSize <> "No Access" And IsWH_FromMainHeating(Energy_Normal.HotWaterHeatingType) Then
                        strStatus = CStr(IIf(.CylinderStatPresent, s_AI, s_R))
                        .CylinderStatPresent = True
                    End If
                Case "G", "H"
                    ' A boiler gets programmer, room thermostat and TRVs; warm air a programmer and
                    ' room thermostat, unless its controls already meet them.
                    intRecNumber = CInt(IIf(strLetter = "G", 13, 15))
                    If .PrimaryHeatingGroup = CInt(IIf(strLetter = "G", 1, 5)) Then
                        ' Zone control or at least two room thermostats count as met for both
                        ' letters; a flow switch or boiler energy manager counts only for G.
                        If Contains(.PrimaryHeatingControlType, "zone control") Or Contains(.PrimaryHeatingControlType, "at least two room thermostats") Or
                           Contains(.PrimaryHeatingControlType, IIf(strLetter = "G", "room thermostat and TRVs", "Programmer and room thermostat")) Or
                           (strLetter = "G" And (Contains(.PrimaryHeatingControlType, "flow switch") Or Contains(.PrimaryHeatingControlType, "boiler energy manager"))) Then
                            strStatus = s_AI
                        Else
                            .PrimaryHeatingControlType = CStr(IIf(strLetter = "G", "Programmer, room thermostat and TRVs", "Programmer and room thermostat"))
                            ' The control description and HeatingCodeControls are changed
                            ' together, with the code chosen by the letter.
                            .HeatingCodeControls = CInt(IIf(strLetter = "G", 2106, 2504))
                            strStatus = s_R
                        End If
                    End If
                Case "I"
                    ' A gas or oil boiler replaced by a condensing one of the same fuel.
                    intRecNumber = 20
                    ' All tests read RE_Normal and Calculations_Normal, so the surveyed boiler
                    ' decides; the install then writes the new boiler into RE. A boiler already
                    ' condensing is Already Installed. Otherwise an oil, a CPSU, or a gas or LPG
                    ' condensing product is looked for, in that order.
                    If RE_Normal.PrimaryHeatingGroup = 1 And IsMH_Fuel_GasOil(RE_Normal.PrimaryHeatingType2) And Not RDIsCommunity(RE_Normal.PrimaryHeatingType1) Then
                        If Calculations_Normal._fCondensing Then
                            strStatus = s_AI
                        ElseIf IsMH_Fuel_Oil(RE_Normal.PrimaryHeatingType2) Then
                            ' The install functions return whether their illustrative product was
                            ' found; without one the measure is Not Considered.
                            strStatus = RDIllustrativeStatus(InstallOilCondensingBoiler(RE, Energy_Normal))
                        ElseIf IsMH_CPSU(RE_Normal.PrimaryHeatingType3) Then
                            strStatus = RDIllustrativeStatus(InstallCondensingCPSU(RE, Energy_Normal))
                        Else
                            strStatus = RDIllustrativeStatus(InstallGasLPGCondensingBoiler(RE, Energy_Normal))
                        End If
                    End If
                Case "J", "K"
                    ' A solid fuel boiler replaced by a biomass boiler, solid fuel room heaters by a
                    ' pellet stove with boiler; wood burns already.
                    intRecNumber = CInt(IIf(strLetter = "J", 21, 22))
                    ' J needs heating group 1 and K group 6, each on solid fuel and not community
                    ' heating; any other case stays Not Applicable.
                    If RE_Normal.PrimaryHeatingGroup = CInt(IIf(strLetter = "J", 1, 6)) And IsMH_Fuel_Solid(RE_Normal.PrimaryHeatingType2) And Not RDIsCommunity(RE_Normal.PrimaryHeatingType1) Then
                        If IsMH_Fuel_Wood(RE_Normal.PrimaryHeatingType2) Then
                            strStatus = s_AI
                        ElseIf strLetter = "J" Then
                            strStatus = RDIllustrativeStatus(InstallBiomassBoiler(RE, False))
                        Else
                            strStatus = RDIllustrativeStatus(InstallWoodPelletStove(RE, Energy_Normal))
                        End If
                    End If
                Case "L"
                    ' Electric room or storage heaters off the gas network become fan storage
                    ' heaters with a dual immersion.
                    intRecNumber = 27
                    ' Needs electric main heating with no mains gas, and either group 4 or group 6
                    ' with electric room heaters. Fan storage heaters or Celect-type controls
                    ' already in place make it Already Installed.
                    If IsMH_Fuel_Electric(RE_Normal.PrimaryHeatingType2) And Not RE_Normal.MainsGasAvailable And
                       (RE_Normal.PrimaryHeatingGroup = 4 Or (RE_Normal.PrimaryHeatingGroup = 6 And RE_Normal.PrimaryHeatingType3 = "Electric room htrs")) Then
                        If RE_Normal.PrimaryHeatingType4 = "Fan storage htrs" Or RE_Normal.PrimaryHeatingControlType = "Celect-type controls" Then
                            strStatus = s_AI
                        Else
                            InstallStorageHeaters(RE, Energy_Normal)
                            strStatus = s_R
                        End If
                    End If
                Case "M"
                    ' A gas warm air unit from before 1998, or stub ducted, replaced.
                    intRecNumber = 26
                    If RE_Normal.PrimaryHeatingGroup = 5 And IsMH_Fuel_Gas(RE_Normal.PrimaryHeatingType2) Then
                        ' Any other gas warm air unit is Already Installed.
                        If Contains(RE_Normal.PrimaryHeatingType4, "pre-1998") Or RE_Normal.PrimaryHeatingType4 = "Stub ducted" Then
                            InstallWarmAirUnit(RE)
                            strStatus = s_R
                        Else
                            strStatus = s_AI
                        End If
                    End If
                Case "R"
                    intRecNumber = 25
                    ' When IsMeasureRecommended_R is False, the status stays Not Applicable.
                    If IsMeasureRecommended_R(RE_Normal) Then strStatus = RDIllustrativeStatus(InstallOilCondensingBoiler(RE, Energy_Normal))
                Case "S"
                    intRecNumber = 23
                    ' The class-level fImprovementMeasureS lets S through even when
                    ' IsMeasureRecommended_S is False.
                    If IsMeasureRecommended_S(RE_Normal) Or fImprovementMeasureS Then
                        ' The room heaters' own fuel, also where the switch of heating systems
                        ' made them the secondary heating.
                        .PrimaryHeatingType2 = RE_Normal.PrimaryHeatingType2
                        .FuelCodePrimary = RE_Normal.FuelCodePrimary
                        strStatus = RDIllustrativeStatus(InstallGasLPGCondensingBoiler(RE, Energy_Normal))
                    End If
                Case "T"
                    ' To mains gas; an electric system leaves its off-peak meter.
                    intRecNumber = 24
                    If IsMeasureRecommended_T(RE_Normal, Calculations_Normal) Then
                        ' The last argument tells the install whether the surveyed main fuel is
                        ' electric.
                        strStatus = RDIllustrativeStatus(InstallGasLPGCondensingBoiler(RE, Energy_Normal, True, True, False, IsMH_Fuel_Electric(RE_Normal.PrimaryHeatingType2)))
                    End If
                Case "T2"
                    ' Flue gas heat recovery on a condensing gas or oil boiler, the new one included.
                    intRecNumber = 50
                    ' Tests RE, so a condensing gas boiler from a measure kept earlier qualifies.
                    ' A boiler already fitted with flue gas heat recovery is Already Installed;
                    ' without a condensing database gas boiler the status stays Not Applicable.
                    If IsBoilerEfficiencySourceDatabase_Gas(.BoilerSelect) And .CondensingBoiler And .FGHRSPresent1 Then
                        strStatus = s_AI
                    ElseIf IsBoilerEfficiencySourceDatabase_Gas(.BoilerSelect) And .CondensingBoiler Then
                        strStatus = RDIllustrativeStatus(InstallFGHRS(RE))
                    End If
                Case "N"
                    ' Solar water heating of the Appendix S defaults.
                    intRecNumber = 19
                    ' A house or bungalow that already has solar water heating is Already
                    ' Installed; other dwellings stay Not Applicable.
                    If fHouse And .SolarHeatingPresent Then
                        strStatus = s_AI
                    ElseIf fHouse Then
                        .SolarHeatingPresent = True
                        .SolarHeatingKnown = False
                        .SolarHeatingCollectorSource = "SAP default value"
                        .SolarHeatingCollectorType = "Flat plate"
                        .SolarHeatingCollectorAngle = "30 degrees"
                        .SolarHeatingCollectorOrientation = "South"
                        .SolarHeatingShading = "Modest"
                        ' The collector figures are fixed, so this measure's gain does not depend
                        ' on any surveyed solar data.
                        .SolarHeatingArea = 3
                        .SolarHeatingZLCEfficiency = 0.8
                        .SolarHeatingAreaCollectorHeatLoss = 4
                        .SolarHeatingPumpType = "Electrically powered"
                        strStatus = s_R
                    End If
                Case "Y"
                    intRecNumber = 49
                    ' Existing waste water heat recovery makes the measure Already Installed. With
                    ' no rooms counted in WWHRSRooms2 or WWHRSRooms3, it stays Not Applicable.
                    If .WWHRSPresent1 Then
                        strStatus = s_AI
                    ElseIf .WWHRSRooms2 + .WWHRSRooms3 > 0 Then
                        strStatus = RDIllustrativeStatus(InstallWWHRS(RE))
                    End If
                Case "O", "P"
                    ' Single glazing replaced by double glazing, else given secondary glazing.
                    intRecNumber = CInt(IIf(strLetter = "O", 8, 9))
                    ' Both O and P need main glazing below full double glazing and no secondary
                    ' glazing yet. O makes it full double glazing, installed 2002 or later, with
                    ' values not known; P adds secondary glazing.
                    If .DoubleGlazingPercentageMain < 100 And Not .ApplySecondaryGlazing Then
                        If strLetter = "O" Then
                            .DoubleGlazingPercentageMain = 100
                            .DoubleGlazingTypeMain = "Double"
                            .DoubleGlazingInstalledMain = "B] 2002 or Later"
                            .DoubleGlazingValuesKnown = False
                        Else
                            .ApplySecondaryGlazing = True
                        End If
                        strStatus = s_R
                    ElseIf strLetter = "P" And RE_Normal.DoubleGlazingPercentageMain < 100 Then
                        strStatus = s_S
                    Else
                        ' Otherwise O is Already Installed and P is Equivalent Already Installed.
                        strStatus = CStr(IIf(strLetter = "O", s_AI, s_EAI))
                    End If
                Case "X"
                    intRecNumber = 48
                    ' Every door becomes insulated at a U-value of 1.8. A dwelling with all doors
                    ' insulated is Already Installed, and one with no doors stays Not Applicable.
                    If .NoOfDoors > .NoOfInsulatedDoors Then
                        .NoOfInsulatedDoors = .NoOfDoors
                        .DoorsUValue = 1.8
                        strStatus = s_R
                    ElseIf .NoOfDoors > 0 Then
                        strStatus = s_AI
                    End If
                Case "U"
                    ' Photovoltaics of 2.5 kWp facing south at 30 degrees, modestly shaded.
                    intRecNumber = 34
                    If fHouse And .PVPresent Then
                        strStatus = s_AI
                    ElseIf fHouse Then
                        .PVPresent = True
                        .PVKnown = True
                        .PVPower = 2.5
                        .PVOrientation = "South"
                        .PVAngle = "30 degrees"
                        .PVShading = "Modest"
                        strStatus = s_R
                    End If
                Case "V"
                    ' One wind turbine of 2 m rotor diameter, 2 m above the ridge.
                    intRecNumber = 44
                    If fHouse And .WTPresent Then
                        strStatus = s_AI
                    ElseIf fHouse Then
                        .WTPresent = True
                        .WTKnown = False
                        .WTNoOfTurbines = 1
                        .WTRotorDiameter = 2
                        .WTTurbineHeight = 2
                        strStatus = s_R
                    End If
                Case "J2"
                    intRecNumber = 51
                    ' Already installed is tested before recommended, both on the surveyed state.
                    If IsMeasureAlreadyInstalled_J2(RE_Normal) Then
                        strStatus = s_AI
                    ElseIf IsMeasureRecommended_J2(RE_Normal) Then
                        strStatus = RDIllustrativeStatus(InstallBiomassBoiler(RE, True))
                    End If
                Case "Z1", "Z2"
                    ' An air source heat pump sized on the improved dwelling's heat loss, with
                    ' radiators or underfloor heating.
                    intRecNumber = CInt(IIf(strLetter = "Z1", 52, 53))
                    ' IIf calls both IsMeasureAlreadyInstalled_Z1 and IsMeasureAlreadyInstalled_Z2
                    ' every time and returns the one for the letter as Object, which If converts
                    ' to Boolean. The same holds for the two recommended tests below.
                    If IIf(strLetter = "Z1", IsMeasureAlreadyInstalled_Z1(RE_Normal), IsMeasureAlreadyInstalled_Z2(RE_Normal)) Then
                        strStatus = s_AI
                    ElseIf IIf(strLetter = "Z1", IsMeasureRecommended_Z1(RE_Normal), IsMeasureRecommended_Z2(RE_Normal)) Then
                        ' dblField39 is the value the caller takes from the results of the survey
                        ' improved so far.
                        strStatus = RDIllustrativeStatus(InstallAirSourceHeatPump(RE, dblField39, strLetter = "Z1"))
                    End If
                Case "Z3"
                    intRecNumber = 54
                    If IsMeasureAlreadyInstalled_Z3(RE_Normal) Then
                        strStatus = s_AI
                    ElseIf IsMeasureRecommended_Z3(RE_Normal) Then
                        strStatus = RDIllustrativeStatus(InstallMicroCHP(RE))
                    End If
            End Select
        End With

        ' A new main heating system (R, S or T) supersedes the controls and boilers before it.
        If strStatus = s_R And EqualsPA(strLetter, "G", "H", "I", "J", "K", "L", "M") AndAlso IsHeatingSuperseded(RE_Normal, Calculations_Normal) Then strStatus = s_S
        ' Built for every letter; for measures that do not go by building part, all ten flags are
        ' False.
        strAffects = FormatAffects(f(0), f(1), f(2), f(3), f(4), f(5), f(6), f(7), f(8), f(9))
        Return strStatus
    End Function

    ''' <summary>
    ''' Recommended when the measure's illustrative product was found, else Not Considered.
    ''' </summary>
    Private Function RDIllustrativeStatus(ByVal fFound As Boolean) As String
        ' Shared by every measure whose install looks up a product.
        Return CStr(IIf(fFound, s_R, s_NC))
    End Function

    ''' <summary>
    ''' One building part's share of a fabric measure: a part to treat makes the measure
    ''' Recommended, else a part already treated makes it Already Installed.
    ''' </summary>
    Private Function RDPartStatus(ByRef strStatus As String, ByVal fRecommended As Boolean, ByVal fInstalled As Boolean) As Boolean
        ' Over a measure's parts, the final status is Recommended if any part needs the measure,
        ' else Already Installed if any part has it, else unchanged, whatever the order of the
        ' parts. Example: a main roof already insulated gives Already Installed; an extension that
        ' needs it then gives Recommended, which a later insulated part cannot undo.
        If fRecommended Then
            strStatus = s_R
        ElseIf fInstalled And strStatus <> s_R Then
            strStatus = s_AI
        End If
        ' Only a part that needs the measure returns True, which makes the caller install on that
        ' part and mark its flag.
        Return fRecommended
    End Function

    ''' <summary>
    ''' Loft insulation (A) of one building part's roof, to 250 mm between joists.
    ''' </summary>
    Private Function RDLoftInsulation(ByRef strStatus As String, ByVal strConstruction As String, ByVal fAccess As Boolean, ByRef strType As String, ByRef fUValueKnown As Boolean,
                                      ByRef strThickness As String, ByVal dblUValue As Double) As Boolean
        ' Both tests run on the part's unchanged fields before RDPartStatus decides. Only the
        ' install writes type, known flag and thickness back into RE, through the ByRef
        ' parameters.
        If RDPartStatus(strStatus, IsMeasureRecommended_A(strConstruction, fAccess, strType, fUValueKnown, strThickness, dblUValue),
                        IsMeasureAlreadyInstalled_A(strConstruction, strType, fUValueKnown, strThickness, dblUValue)) Then
            InstallLoftInsulation(strType, fUValueKnown, strThickness)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Flat roof insulation (A2) of one building part's roof.
    ''' </summary>
    Private Function RDFlatRoofInsulation(ByRef strStatus As String, ByVal strConstruction As String, ByRef strType As String, ByRef fUValueKnown As Boolean,
                                          ByRef strThickness As String, ByRef dblUValue As Double) As Boolean
        ' Unlike the loft, the U-value is passed ByRef here, so the install can change it in RE
        ' too.
        If RDPartStatus(strStatus, IsMeasureRecommended_A2(strConstruction, strType, fUValueKnown, strThickness, dblUValue),
                        IsMeasureAlreadyInstalled_A2(strConstruction, strType, fUValueKnown, strThickness, dblUValue)) Then
            InstallFlatRoofInsulation(strType, fUValueKnown, strThickness, dblUValue)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Room-in-roof insulation (A3) of one building part's rooms in the roof.
    ''' </summary>
    Private Function RDRoofRoomInsulation(ByRef strStatus As String, ByVal strConstruction As String, ByVal strAgeBandRoof As String, ByVal strType As String, ByVal strThickness As String,
                                          ByVal strWallThickness As String, ByRef fKnown As Boolean, ByRef dblCeiling1 As Double, ByRef dblCeiling2 As Double, ByRef dblSlope1 As Double,
                                          ByRef dblSlope2 As Double, ByRef dblStud1 As Double, ByRef dblStud2 As Double, ByRef dblGable1 As Double, ByRef dblGable2 As Double) As Boolean
        ' Type, thickness and wall thickness are ByVal here, so the install cannot change them in
        ' RE. The known flag and the eight U-values are ByRef and do reach RE.
        If RDPartStatus(strStatus, IsMeasureRecommended_A3(strConstruction, strAgeBandRoof, strType, strThickness, strWallThickness, fKnown, dblCeiling1, dblCeiling2, dblSlope1, dblSlope2, dblStud1, dblStud2, dblGable1, dblGable2),
                        IsMeasureAlreadyInstalled_A3(strConstruction, strAgeBandRoof, strType, strThickness, strWallThickness, fKnown, dblCeiling1, dblCeiling2, dblSlope1, dblSlope2, dblStud1, dblStud2, dblGable1, dblGable2)) Then
            InstallRoofRoomInsulation(strConstruction, strAgeBandRoof, strType, strThickness, strWallThickness, fKnown, dblCeiling1, dblCeiling2, dblSlope1, dblSlope2, dblStud1, dblStud2, dblGable1, dblGable2)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' One wall's share of cavity wall insulation (B: an unfilled cavity above 0.6, as the heat
    ''' demand takes them), solid wall insulation (Q) or external insulation with a filled cavity
    ''' (Q2).
    ''' </summary>
    Private Function RDWallInsulation(ByVal strLetter As String, ByRef strStatus As String, ByVal strConstruction As String, ByRef strInsulation As String, ByRef fUValueKnown As Boolean,
                                      ByRef dblUValue As Double, ByRef strThickness As String, ByRef fDryLining As Boolean) As Boolean
        Select Case strLetter
            Case "B"
                ' Recommended for an as-built cavity with a U-value above 0.6; any other cavity
                ' counts as installed. Example: an as-built cavity at 1.5 is Recommended, one at
                ' 0.5 Already Installed, and a solid wall neither.
                If RDPartStatus(strStatus, strConstruction = "Cavity" And strInsulation = "As Built" And dblUValue > 0.6, strConstruction = "Cavity") Then
                    InstallCavityWallInsulation(strInsulation, fUValueKnown, strThickness)
                    Return True
                End If
            Case "Q"
                ' Already Installed needs a stone or solid brick wall with internal or external
                ' insulation.
                If RDPartStatus(strStatus, IsMeasureRecommended_Q(strConstruction, strInsulation, dblUValue),
                                (Contains(strConstruction, "Stone") Or strConstruction = "Solid brick") And EqualsPA(strInsulation, "Internal", "External")) Then
                    InstallSolidWallInsulation(strInsulation, fUValueKnown, dblUValue, strThickness, fDryLining)
                    Return True
                End If
            Case "Q2"
                ' Install_Q2 receives the construction, insulation, known flag and U-value ByRef,
                ' so any of them can change in RE.
                If RDPartStatus(strStatus, IsMeasureRecommended_Q2(strConstruction, strInsulation), IsMeasureAlreadyInstalled_Q2(strConstruction, strInsulation)) Then
                    Install_Q2(strConstruction, strInsulation, fUValueKnown, dblUValue)
                    Return True
                End If
        End Select
        ' Reached when nothing was installed, or for a letter other than B, Q or Q2, and marks the
        ' wall as untreated.
        Return False
    End Function

    ''' <summary>
    ''' Floor insulation (W) of one building part's lowest floor.
    ''' </summary>
    Private Function RDFloorInsulation(ByRef strStatus As String, ByVal strAgeBand As String, ByVal strFloorType As String, ByRef strInsulation As String, ByRef fUValueKnown As Boolean,
                                       ByRef dblUValue As Double, ByRef strThickness As String) As Boolean
        ' Age band and floor type are ByVal, so only the insulation, known flag, U-value and
        ' thickness can change in RE.
        If RDPartStatus(strStatus, IsMeasureRecommended_W(strAgeBand, strFloorType, strInsulation, fUValueKnown, dblUValue, strThickness),
                        IsMeasureAlreadyInstalled_W(strAgeBand, strFloorType, strInsulation, fUValueKnown, dblUValue, strThickness)) Then
            InstallFloorInsulation(strAgeBand, strFloorType, strInsulation, fUValueKnown, dblUValue, strThickness)
            Return True
        End If
        Return False
    End Function

End Class
