' Works out how much of a dwelling's space heating demand each of three insulation measures
' removes, for the RHI figures returned in HeatDemand. Solar water heating is first stripped from
' the data and a baseline RdSAP calculation is run. Loft, cavity wall and solid wall insulation
' are then applied in that order to the one RE_Enhanced record, and the calculation is rerun after
' each, so every stage includes the measures before it. Each saving is the drop in WHRHSH that its
' own stage adds, found by subtracting the baseline and the earlier savings. Option Compare Text
' makes every string test here ignore case.
Option Compare Text

Imports NLog

Imports System.Math

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

    ''' <summary>
    ''' All ByRef outputs are overwritten. HeatDemand is created afresh, and RE_Enhanced,
    ''' Energy_Enhanced and Calculations_Enhanced end as the state of the last stage that ran, or as
    ''' the baseline if no stage ran. The Boolean returned comes from the last CalculateRDSAP2009
    ''' call made for a measure. The baseline call's result is discarded, so the function returns
    ''' True when no stage runs.
    ''' </summary>
    Public Function RDCalculateHeatDemand(ByVal RE_Normal As SAP2009Calculations.RdSAP2009Data, ByRef RE_Enhanced As SAP2009Calculations.RdSAP2009Data, ByRef Energy_Enhanced As SAP2009Calculations.SAP2009Data, ByRef Calculations_Enhanced As SAP2009Calculations.SAP2009XMLresults, ByRef IM As SAP2009Calculations.SAP2009Improvements, ByRef HeatDemand As SAP2009Calculations.SAP2009HeatDemand) As Boolean

        ' The baseline outputs stay local. The caller only sees them through the Enhanced
        ' parameters when no measure stage replaces them.
        Dim Energy_Normal As New SAP2009Calculations.SAP2009Data
        Dim Calculations_Normal As New SAP2009Calculations.SAP2009XMLresults

        ' Starts True and is overwritten by each measure recalculation, so it holds only the
        ' latest run's outcome.
        Dim RunningCalc As Boolean

        ' Each of these five texts pairs with one roof part (main and extensions 1 to 4) and is
        ' passed to IsMeasureRecommended_A_RHI. It stays s_NA unless that part is slates with an
        ' unknown insulation type.
        Dim LoftText As String = s_NA
        Dim LoftTextExt As String = s_NA
        Dim LoftTextExt2 As String = s_NA
        Dim LoftTextExt3 As String = s_NA
        Dim LoftTextExt4 As String = s_NA

        ' This value is what gets returned if none of the three stages performs a recalculation.
        RunningCalc = True

        'SH, once reached HR2, is not recommended again so census HR1 calcs with SH removed
        If RE_Normal.SolarHeatingPresent Then
            ' Every solar heating field is reset, not only the present flag, including collector,
            ' storage and pump details. The baseline and all enhanced runs therefore see no
            ' collector at all.
            RE_Normal.SolarHeatingPresent = False
            RE_Normal.SolarHeatingKnown = False
            RE_Normal.SolarHeatingEvidence1 = s_NA
            RE_Normal.SolarHeatingEvidence2 = s_NA
            RE_Normal.SolarHeatingCollectorSource = s_NA
            RE_Normal.SolarHeatingCollectorType = s_NA
            RE_Normal.SolarHeatingCollectorAngle = s_NA
            RE_Normal.SolarHeatingCollectorOrientation = s_NA
            RE_Normal.SolarHeatingShading = s_NA
            RE_Normal.SolarHeatingArea = 0
            RE_Normal.SolarHeatingZLCEfficiency = 0
            RE_Normal.SolarHeatingAreaCollectorHeatLoss = 0
            RE_Normal.SolarHeatingStorageKnown = False
            RE_Normal.SolarHeatingStorageCombined = False
            RE_Normal.SolarHeatingStorageVolume = 0
            RE_Normal.SolarHeatingPumpType = s_NA
        End If

        ' Called once, before the first calculation. The later recalculations in this method do
        ' not call it again.
        CalculateRDSAP2009_Initialise2()

        ' The baseline uses the RHI calculation type, the same as every recalculation below, so
        ' the subtracted figures are comparable.
        CalculateRDSAP2009(RE_Normal, Energy_Normal, Calculations_Normal, sapCalculationType.sapCalculationType_RHI, False, 0, Nothing, False, False)

        'Set the Enhanced RD energy & calculations variables
        RE_Enhanced = RE_Normal
        ' The Enhanced outputs start as the baseline. If no stage runs, the caller gets these
        ' results back, and the water heating figure stored at the end comes from the baseline.
        Energy_Enhanced = Energy_Normal
        Calculations_Enhanced = Calculations_Normal

        'Initialise the HeatDemand Data Structure
        HeatDemand = New SAP2009Calculations.SAP2009HeatDemand

        'Store the current space heating figure
        HeatDemand.RHISpaceHeating = Energy_Normal.RHISpaceHeating

        'Set all other heat value variables to 0
        HeatDemand.RHISpaceHeating_LoftOnly = 0
        ' Stages that are skipped or find nothing eligible leave their saving at 0 in the returned
        ' structure.
        HeatDemand.RHISpaceHeating_CavityOnly = 0
        HeatDemand.RHISpaceHeating_SolidOnly = 0

        'Store the teh Total RHI space heating as a variable
        Dim REHSysNormal As Double
        Dim RCavitySpaceHeat As Double
        Dim RSolidSpaceHeat As Double
        Dim RenhLoftSpaceHeat As Double
        ' The baseline WHRHSH is the reference for all three savings. The three stage variables
        ' start at 0 so the later subtractions still hold when an earlier stage is skipped. For
        ' example, with the loft stage skipped, the cavity saving is the baseline minus 0 minus
        ' the new result.
        REHSysNormal = Calculations_Normal.WHRHSH
        RCavitySpaceHeat = 0
        RSolidSpaceHeat = 0
        RenhLoftSpaceHeat = 0

        ' Reused by the loft and solid wall stages. The cavity stage tests its condition inline
        ' instead.
        Dim IsEligible As Boolean

        'LOFT INSULATION:
        'This is as referred to in the PDF.
        'Do not calculate if user selects 'Not Recommended'
        If IM.A_Status <> s_RC Then
            'For roof slates of unknown insulation type the insulation status follows the age band
            If IsRoofSlates(RE_Normal.RoofConstructionMain) And RE_Normal.RoofInsulationTypeMain = DistributionLossSource_Unknown Then
                ' Only the first character of the age band is tested. Bands starting J or K count
                ' as already insulated, and every other band, including an empty one, counts as
                ' not insulated.
                If ContainsPA(Left(RE_Normal.AgeBandMain, 1), "J", "K") Then
                    LoftText = "Insulated"
                Else
                    LoftText = "Not Insulated"
                End If
            End If
            ' Each extension follows the same slate and unknown-type rule as the main roof, using
            ' its own age band.
            If IsRoofSlates(RE_Normal.RoofConstructionExtension) And RE_Normal.RoofInsulationTypeExtension = DistributionLossSource_Unknown Then
                If ContainsPA(Left(RE_Normal.AgeBandExtension, 1), "J", "K") Then
                    LoftTextExt = "Insulated"
                Else
                    LoftTextExt = "Not Insulated"
                End If
            End If
            If IsRoofSlates(RE_Normal.RoofConstructionExtension2) And RE_Normal.RoofInsulationTypeExtension2 = DistributionLossSource_Unknown Then
                If ContainsPA(Left(RE_Normal.AgeBandExtension2, 1), "J", "K") Then
                    LoftTextExt2 = "Insulated"
                Else
                    LoftTextExt2 = "Not Insulated"
                End If
            End If
            If IsRoofSlates(RE_Normal.RoofConstructionExtension3) And RE_Normal.RoofInsulationTypeExtension3 = DistributionLossSource_Unknown Then
                If ContainsPA(Left(RE_Normal.AgeBandExtension3, 1), "J", "K") Then
                    LoftTextExt3 = "Insulated"
                Else
                    LoftTextExt3 = "Not Insulated"
                End If
            End If
            If IsRoofSlates(RE_Normal.RoofConstructionExtension4) And RE_Normal.RoofInsulationTypeExtension4 = DistributionLossSource_Unknown Then
                If ContainsPA(Left(RE_Normal.AgeBandExtension4, 1), "J", "K") Then
                    LoftTextExt4 = "Insulated"
                Else
                    LoftTextExt4 = "Not Insulated"
                End If
            End If

            ' Or is not short-circuiting, so all five checks run even after one returns True.
            ' Eligibility is always read from RE_Normal, never from the enhanced record.
            IsEligible = IsMeasureRecommended_A_RHI(RE_Normal.RoofConstructionMain, RE_Normal.RoofInsulationTypeMain, RE_Normal.RoofUValueKnownMain, RE_Normal.RoofInsulationThicknessMain, RE_Normal.RoofUValueMain, LoftText) _
                Or IsMeasureRecommended_A_RHI(RE_Normal.RoofConstructionExtension, RE_Normal.RoofInsulationTypeExtension, RE_Normal.RoofUValueKnownExtension, RE_Normal.RoofInsulationThicknessExtension, RE_Normal.RoofUValueExtension, LoftTextExt) _
                Or IsMeasureRecommended_A_RHI(RE_Normal.RoofConstructionExtension2, RE_Normal.RoofInsulationTypeExtension2, RE_Normal.RoofUValueKnownExtension2, RE_Normal.RoofInsulationThicknessExtension2, RE_Normal.RoofUValueExtension2, LoftTextExt2) _
                Or IsMeasureRecommended_A_RHI(RE_Normal.RoofConstructionExtension3, RE_Normal.RoofInsulationTypeExtension3, RE_Normal.RoofUValueKnownExtension3, RE_Normal.RoofInsulationThicknessExtension3, RE_Normal.RoofUValueExtension3, LoftTextExt3) _
                Or IsMeasureRecommended_A_RHI(RE_Normal.RoofConstructionExtension4, RE_Normal.RoofInsulationTypeExtension4, RE_Normal.RoofUValueKnownExtension4, RE_Normal.RoofInsulationThicknessExtension4, RE_Normal.RoofUValueExtension4, LoftTextExt4)

            ' If any roof part qualifies, the stage reruns the calculation and records the
            ' baseline WHRHSH minus the new WHRHSH. For example, 12000 before and 10800 after
            ' gives a loft saving of 1200, which is also kept unrounded for the later stages.
            If IsEligible Then
                '' Clear the Energy & Calculations varibles as loft Recommended
                Energy_Enhanced = New SAP2009Calculations.SAP2009Data
                ' Fresh result objects stop figures from the baseline run carrying into the rerun.
                ' RE_Enhanced is not reset, so improvements build up across stages.
                Calculations_Enhanced = New SAP2009Calculations.SAP2009XMLresults

                'Set the Enhanced RD against the insulation requirements

                If IsMeasureRecommended_A_RHI(RE_Normal.RoofConstructionMain, RE_Normal.RoofInsulationTypeMain, RE_Normal.RoofUValueKnownMain, RE_Normal.RoofInsulationThicknessMain, RE_Normal.RoofUValueMain, LoftText) Then
                    ' The test reads RE_Normal, but the insulation is written onto the matching
                    ' RE_Enhanced roof fields, so only parts that qualify change.
                    InstallLoftInsulation(RE_Enhanced.RoofInsulationTypeMain, RE_Enhanced.RoofUValueKnownMain, RE_Enhanced.RoofInsulationThicknessMain)
                End If

                ' The per-part test is repeated rather than cached, so it must stay identical to
                ' the matching operand in the eligibility expression above.
                If IsMeasureRecommended_A_RHI(RE_Normal.RoofConstructionExtension, RE_Normal.RoofInsulationTypeExtension, RE_Normal.RoofUValueKnownExtension, RE_Normal.RoofInsulationThicknessExtension, RE_Normal.RoofUValueExtension, LoftTextExt) Then
                    InstallLoftInsulation(RE_Enhanced.RoofInsulationTypeExtension, RE_Enhanced.RoofUValueKnownExtension, RE_Enhanced.RoofInsulationThicknessExtension)
                End If

                If IsMeasureRecommended_A_RHI(RE_Normal.RoofConstructionExtension2, RE_Normal.RoofInsulationTypeExtension2, RE_Normal.RoofUValueKnownExtension2, RE_Normal.RoofInsulationThicknessExtension2, RE_Normal.RoofUValueExtension2, LoftTextExt2) Then
                    InstallLoftInsulation(RE_Enhanced.RoofInsulationTypeExtension2, RE_Enhanced.RoofUValueKnownExtension2, RE_Enhanced.RoofInsulationThicknessExtension2)
                End If

                If IsMeasureRecommended_A_RHI(RE_Normal.RoofConstructionExtension3, RE_Normal.RoofInsulationTypeExtension3, RE_Normal.RoofUValueKnownExtension3, RE_Normal.RoofInsulationThicknessExtension3, RE_Normal.RoofUValueExtension3, LoftTextExt3) Then
                    InstallLoftInsulation(RE_Enhanced.RoofInsulationTypeExtension3, RE_Enhanced.RoofUValueKnownExtension3, RE_Enhanced.RoofInsulationThicknessExtension3)
                End If

                If IsMeasureRecommended_A_RHI(RE_Normal.RoofConstructionExtension4, RE_Normal.RoofInsulationTypeExtension4, RE_Normal.RoofUValueKnownExtension4, RE_Normal.RoofInsulationThicknessExtension4, RE_Normal.RoofUValueExtension4, LoftTextExt4) Then
                    InstallLoftInsulation(RE_Enhanced.RoofInsulationTypeExtension4, RE_Enhanced.RoofUValueKnownExtension4, RE_Enhanced.RoofInsulationThicknessExtension4)
                End If

                'Recalculate the RDSAP data
                RunningCalc = CalculateRDSAP2009(RE_Enhanced, Energy_Enhanced, Calculations_Enhanced, sapCalculationType.sapCalculationType_RHI, False, 0, Nothing, False, False)

                'Determine the heat section of heat demand produced by the loft insulation
                RenhLoftSpaceHeat = REHSysNormal - Calculations_Enhanced.WHRHSH

                'Save the variable into the Data Structure
                HeatDemand.RHISpaceHeating_LoftOnly = RoundUp(RenhLoftSpaceHeat, 0)

            End If
        End If

        'CAVITY WALL MEASURES:
        'This is as referred to in the PDF.
        'Do not calculate if user selects 'Not Recommended'
        If IM.B_Status <> s_RC Then


            'Trigger the cavity wall measures where unfilled cavities are present
            If (((RE_Normal.WallConstructionMain = "Cavity" And RE_Normal.WallInsulationMain = "As Built" And RE_Normal.WallUValueMain > 0.6)) Or (RE_Normal.WallConstructionExtension = "Cavity" And RE_Normal.WallInsulationExtension = "As Built" And RE_Normal.WallUValueExtension > 0.6) Or (RE_Normal.WallConstructionExtension2 = "Cavity" And RE_Normal.WallInsulationExtension2 = "As Built" And RE_Normal.WallUValueExtension2 > 0.6) Or (RE_Normal.WallConstructionExtension3 = "Cavity" And RE_Normal.WallInsulationExtension3 = "As Built" And RE_Normal.WallUValueExtension3 > 0.6) Or (RE_Normal.WallConstructionExtension4 = "Cavity" And RE_Normal.WallInsulationExtension4 = "As Built" And RE_Normal.WallUValueExtension4 > 0.6) Or (RE_Normal.WallConstructionAlt = "Cavity" And RE_Normal.WallInsulationAlt = "As Built" And RE_Normal.WallUValueAlt > 0.6) Or (RE_Normal.WallConstructionExtensionAlt = "Cavity" And RE_Normal.WallInsulationExtensionAlt = "As Built" And RE_Normal.WallUValueExtensionAlt > 0.6) Or (RE_Normal.WallConstructionExtension2Alt = "Cavity" And RE_Normal.WallInsulationExtension2Alt = "As Built" And RE_Normal.WallUValueExtension2Alt > 0.6) Or (RE_Normal.WallConstructionExtension3Alt = "Cavity" And RE_Normal.WallInsulationExtension3Alt = "As Built" And RE_Normal.WallUValueExtension3Alt > 0.6) Or (RE_Normal.WallConstructionExtension4Alt = "Cavity" And RE_Normal.WallInsulationExtension4Alt = "As Built" And RE_Normal.WallUValueExtension4Alt > 0.6)) Then
                '' Clear Energy & Calculations as insulation gaps present
                Energy_Enhanced = New SAP2009Calculations.SAP2009Data
                ' Results are cleared before the cavity rerun, as in the loft stage. RE_Enhanced
                ' still carries any loft insulation added earlier.
                Calculations_Enhanced = New SAP2009Calculations.SAP2009XMLresults


                ' A part qualifies when it is a cavity wall, as built, with a U-value strictly
                ' above 0.6, so 0.6 itself does not qualify. Only the insulation text is changed
                ' to Filled Cavity, and the U-value fields are left as they were.
                If (RE_Normal.WallConstructionMain = "Cavity" And RE_Normal.WallInsulationMain = "As Built" And RE_Normal.WallUValueMain > 0.6) Then RE_Enhanced.WallInsulationMain = "Filled Cavity"
                If (RE_Normal.WallConstructionExtension = "Cavity" And RE_Normal.WallInsulationExtension = "As Built" And RE_Normal.WallUValueExtension > 0.6) Then RE_Enhanced.WallInsulationExtension = "Filled Cavity"
                If (RE_Normal.WallConstructionExtension2 = "Cavity" And RE_Normal.WallInsulationExtension2 = "As Built" And RE_Normal.WallUValueExtension2 > 0.6) Then RE_Enhanced.WallInsulationExtension2 = "Filled Cavity"
                If (RE_Normal.WallConstructionExtension3 = "Cavity" And RE_Normal.WallInsulationExtension3 = "As Built" And RE_Normal.WallUValueExtension3 > 0.6) Then RE_Enhanced.WallInsulationExtension3 = "Filled Cavity"
                If (RE_Normal.WallConstructionExtension4 = "Cavity" And RE_Normal.WallInsulationExtension4 = "As Built" And RE_Normal.WallUValueExtension4 > 0.6) Then RE_Enhanced.WallInsulationExtension4 = "Filled Cavity"

                ' The Alt fields are the second wall type of each building part, tested and filled
                ' in the same way as the first.
                If (RE_Normal.WallConstructionAlt = "Cavity" And RE_Normal.WallInsulationAlt = "As Built" And RE_Normal.WallUValueAlt > 0.6) Then RE_Enhanced.WallInsulationAlt = "Filled Cavity"
                If (RE_Normal.WallConstructionExtensionAlt = "Cavity" And RE_Normal.WallInsulationExtensionAlt = "As Built" And RE_Normal.WallUValueExtensionAlt > 0.6) Then RE_Enhanced.WallInsulationExtensionAlt = "Filled Cavity"
                If (RE_Normal.WallConstructionExtension2Alt = "Cavity" And RE_Normal.WallInsulationExtension2Alt = "As Built" And RE_Normal.WallUValueExtension2Alt > 0.6) Then RE_Enhanced.WallInsulationExtension2Alt = "Filled Cavity"
                If (RE_Normal.WallConstructionExtension3Alt = "Cavity" And RE_Normal.WallInsulationExtension3Alt = "As Built" And RE_Normal.WallUValueExtension3Alt > 0.6) Then RE_Enhanced.WallInsulationExtension3Alt = "Filled Cavity"
                If (RE_Normal.WallConstructionExtension4Alt = "Cavity" And RE_Normal.WallInsulationExtension4Alt = "As Built" And RE_Normal.WallUValueExtension4Alt > 0.6) Then RE_Enhanced.WallInsulationExtension4Alt = "Filled Cavity"


                ' This rerun includes the loft measure, so the cavity saving is the baseline minus
                ' the loft saving minus the new result. For example, 12000 − 1200 − 9900 = 900,
                ' which equals the drop from the loft-only result.
                RunningCalc = CalculateRDSAP2009(RE_Enhanced, Energy_Enhanced, Calculations_Enhanced, sapCalculationType.sapCalculationType_RHI, False, 0, Nothing, False, False)

                'Determine the heat section of heat demand produced by the cavity wall insulation
                RCavitySpaceHeat = REHSysNormal - RenhLoftSpaceHeat - Calculations_Enhanced.WHRHSH

                'Save the variable into the Data Structure
                HeatDemand.RHISpaceHeating_CavityOnly = RoundUp(RCavitySpaceHeat, 0)

            End If

        End If

        'SOLID WALL MEASURES:
        'This is as referred to in the PDF.
        'Do not calculate if user selects 'Not Recommended'
        If IM.Q_Status <> s_RC Then

            ' The same ten wall slots as the cavity stage are checked, again against RE_Normal, so
            ' a wall just filled on RE_Enhanced is still judged by its original data.
            IsEligible = IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionMain, RE_Normal.WallInsulationMain, RE_Normal.WallUValueMain) _
              Or IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionExtension, RE_Normal.WallInsulationExtension, RE_Normal.WallUValueExtension) _
              Or IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionExtension2, RE_Normal.WallInsulationExtension2, RE_Normal.WallUValueExtension2) _
              Or IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionExtension3, RE_Normal.WallInsulationExtension3, RE_Normal.WallUValueExtension3) _
              Or IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionExtension4, RE_Normal.WallInsulationExtension4, RE_Normal.WallUValueExtension4) _
              Or IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionAlt, RE_Normal.WallInsulationAlt, RE_Normal.WallUValueAlt) _
              Or IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionExtensionAlt, RE_Normal.WallInsulationExtensionAlt, RE_Normal.WallUValueExtensionAlt) _
              Or IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionExtension2Alt, RE_Normal.WallInsulationExtension2Alt, RE_Normal.WallUValueExtension2Alt) _
              Or IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionExtension3Alt, RE_Normal.WallInsulationExtension3Alt, RE_Normal.WallUValueExtension3Alt) _
              Or IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionExtension4Alt, RE_Normal.WallInsulationExtension4Alt, RE_Normal.WallUValueExtension4Alt)


            If IsEligible Then
                'Clear the Energy & Calculations varibles as solid wall insulation Recommended
                Energy_Enhanced = New SAP2009Calculations.SAP2009Data
                ' Results are cleared once more. RE_Enhanced now carries every loft and cavity
                ' change made above, so this run measures all three measures together.
                Calculations_Enhanced = New SAP2009Calculations.SAP2009XMLresults

                'Set the Enhanced RD against the insulation requirements

                If IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionMain, RE_Normal.WallInsulationMain, RE_Normal.WallUValueMain) Then
                    ' Five fields of the enhanced part are passed for the solid wall change:
                    ' insulation, U-value known, U-value, thickness and dry lining.
                    InstallSolidWallInsulation(RE_Enhanced.WallInsulationMain, RE_Enhanced.WallUValueKnownMain, RE_Enhanced.WallUValueMain, RE_Enhanced.WallInsulationThicknessMain, RE_Enhanced.WallDryLiningPresentMain)
                End If

                If IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionExtension, RE_Normal.WallInsulationExtension, RE_Normal.WallUValueExtension) Then
                    InstallSolidWallInsulation(RE_Enhanced.WallInsulationExtension, RE_Enhanced.WallUValueKnownExtension, RE_Enhanced.WallUValueExtension, RE_Enhanced.WallInsulationThicknessExtension, RE_Enhanced.WallDryLiningPresentExtension)
                End If

                If IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionExtension2, RE_Normal.WallInsulationExtension2, RE_Normal.WallUValueExtension2) Then
                    InstallSolidWallInsulation(RE_Enhanced.WallInsulationExtension2, RE_Enhanced.WallUValueKnownExtension2, RE_Enhanced.WallUValueExtension2, RE_Enhanced.WallInsulationThicknessExtension2, RE_Enhanced.WallDryLiningPresentExtension2)
                End If

                If IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionExtension3, RE_Normal.WallInsulationExtension3, RE_Normal.WallUValueExtension3) Then
                    InstallSolidWallInsulation(RE_Enhanced.WallInsulationExtension3, RE_Enhanced.WallUValueKnownExtension3, RE_Enhanced.WallUValueExtension3, RE_Enhanced.WallInsulationThicknessExtension3, RE_Enhanced.WallDryLiningPresentExtension3)
                End If

                If IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionExtension4, RE_Normal.WallInsulationExtension4, RE_Normal.WallUValueExtension4) Then
                    InstallSolidWallInsulation(RE_Enhanced.WallInsulationExtension4, RE_Enhanced.WallUValueKnownExtension4, RE_Enhanced.WallUValueExtension4, RE_Enhanced.WallInsulationThicknessExtension4, RE_Enhanced.WallDryLiningPresentExtension4)
                End If

                If IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionAlt, RE_Normal.WallInsulationAlt, RE_Normal.WallUValueAlt) Then
                    InstallSolidWallInsulation(RE_Enhanced.WallInsulationAlt, RE_Enhanced.WallUValueKnownAlt, RE_Enhanced.WallUValueAlt, RE_Enhanced.WallInsulationThicknessAlt, RE_Enhanced.WallDryLiningPresentAlt)
                End If

                If IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionExtensionAlt, RE_Normal.WallInsulationExtensionAlt, RE_Normal.WallUValueExtensionAlt) Then
                    InstallSolidWallInsulation(RE_Enhanced.WallInsulationExtensionAlt, RE_Enhanced.WallUValueKnownExtensionAlt, RE_Enhanced.WallUValueExtensionAlt, RE_Enhanced.WallInsulationThicknessExtensionAlt, RE_Enhanced.WallDryLiningPresentExtensionAlt)
                End If

                If IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionExtension2Alt, RE_Normal.WallInsulationExtension2Alt, RE_Normal.WallUValueExtension2Alt) Then
                    InstallSolidWallInsulation(RE_Enhanced.WallInsulationExtension2Alt, RE_Enhanced.WallUValueKnownExtension2Alt, RE_Enhanced.WallUValueExtension2Alt, RE_Enhanced.WallInsulationThicknessExtension2Alt, RE_Enhanced.WallDryLiningPresentExtension2Alt)
                End If

                If IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionExtension3Alt, RE_Normal.WallInsulationExtension3Alt, RE_Normal.WallUValueExtension3Alt) Then
                    InstallSolidWallInsulation(RE_Enhanced.WallInsulationExtension3Alt, RE_Enhanced.WallUValueKnownExtension3Alt, RE_Enhanced.WallUValueExtension3Alt, RE_Enhanced.WallInsulationThicknessExtension3Alt, RE_Enhanced.WallDryLiningPresentExtension3Alt)
                End If

                If IsMeasureRecommended_Q_RHI(RE_Normal.WallConstructionExtension4Alt, RE_Normal.WallInsulationExtension4Alt, RE_Normal.WallUValueExtension4Alt) Then
                    InstallSolidWallInsulation(RE_Enhanced.WallInsulationExtension4Alt, RE_Enhanced.WallUValueKnownExtension4Alt, RE_Enhanced.WallUValueExtension4Alt, RE_Enhanced.WallInsulationThicknessExtension4Alt, RE_Enhanced.WallDryLiningPresentExtension4Alt)
                End If

                ' The solid wall saving subtracts both earlier savings from the baseline. For
                ' example, a result of 9000 after 12000, 1200 and 900 gives 12000 − 1200 − 900 −
                ' 9000 = 900.
                RunningCalc = CalculateRDSAP2009(RE_Enhanced, Energy_Enhanced, Calculations_Enhanced, sapCalculationType.sapCalculationType_RHI, False, 0, Nothing, False, False)

                'Determine the heat section of heat demand produced by the solid wall insulation
                RSolidSpaceHeat = REHSysNormal - RenhLoftSpaceHeat - RCavitySpaceHeat - Calculations_Enhanced.WHRHSH

                'Save the variable into the Data Structure
                HeatDemand.RHISpaceHeating_SolidOnly = RoundUp(RSolidSpaceHeat, 0)

            End If

        End If
        'Store the Water Heating details for RHI calculations.
        'There are no improvement options so any calcs on the Enhanced RD returns same results
        HeatDemand.RHIWaterHeating = Energy_Enhanced.RHIWaterHeating

        ' The subtractions use unrounded savings, while the stored fields are RoundUp to 0
        ' decimals, so the stored parts may not sum exactly to the total reduction. Water heating
        ' is taken from whichever Energy_Enhanced object is current when the function ends.
        Return RunningCalc
    End Function

End Class
