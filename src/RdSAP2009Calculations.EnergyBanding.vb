' Builds the wall, roof and floor energy-banding lists from the RdSAP input, then passes heating
' and hot-water flags to the shared banding calculation. Each element group works the same way: it
' sums a total area, adds one entry for each part of the dwelling that is present, then merges and
' prunes the group against that total. A part can be the main part, up to four extensions,
' alternative walls or rooms in roofs, and each entry carries a description, U-value, rating, area
' and a diagnostic label. Wall and floor figures come from the SAP data's envelope list through
' class index fields set by RDAdjustIndexes, while roof figures come straight from the RdSAP
' input. Option Compare Text makes every string test below ignore case, such as the "Another
' Dwelling Below", "Unheated Corridor" and "None" checks.
Option Compare Text
Imports System.Math
Imports System.Data.SqlClient
Imports RdSAP2009_991.CommonFunctions
Imports RdSAP2009_991.CommonCalcs
Imports RdSAP2009_991.SAP2009Calculations
Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

    ''' <summary>
    ''' Fills objBanding in place from objRdData. objData supplies the envelopes, and objCalc is
    ''' passed on to the heating steps. The order matters: the index adjustment must run before any
    ''' envelope is read, each group's entries must be added before that group is merged and pruned,
    ''' and all three groups must be done before CalculateEnergyBanding. The SQL connection is
    ''' opened at the start and closed only after the last call, so everything in between runs while
    ''' it is open.
    ''' </summary>
    Public Sub RDCalculateEnergyBanding(ByVal objRdData As RdSAP2009Data, ByRef objData As SAP2009Data, ByRef objCalc As SAP2009Calculations.SAP2009XMLresults, ByRef objBanding As SAP2009EnergyBanding)
        Dim dblEnv As Double
        Dim dblArea1 As Double
        Dim dblU As Double
        Dim dblU1 As Double
        ' This flag only controls whether the roof group is pruned. It becomes True when any roof
        ' or room-in-roof entry is added, except the "(another dwelling above)" case, and
        ' otherwise it stays False.
        Dim fNoEnergyBanding As Boolean = False
        Dim fNewFloors As Boolean
        Dim blnExposedRoof, blnNewRoof, blnFloorSeparateHeatingSystem As Boolean
        Dim intE As Integer 'Energy rating
        Dim dblLG, dblLRC, dblAreaSum As Double
        Dim strDescription As String
        Dim strName As String
        Dim strInsulationThickness As String
        ' Only the main ground-floor branch can set this flag, and only the floor pruning call
        ' reads it.
        blnFloorSeparateHeatingSystem = False
        ' fWelshEPC is class state copied from the input. It selects the Welsh or English element
        ' type label for each group and is passed to TranslateText for the "(another dwelling
        ' above)" text.
        fWelshEPC = objRdData.WelshEPC

        'ANSWERS SECTION
        'Clear previous calculations
        objBanding._RdWallsInfo = Nothing
        ' The three entry lists and the three totals are reset before anything is added, so
        ' entries left from an earlier run on the same banding object cannot reach this run's
        ' merge and prune steps.
        objBanding._RdRoofInfo = Nothing
        objBanding._RdFloorInfo = Nothing

        'Reset total areas
        objBanding._RdTotalWallsArea = 0
        objBanding._RdTotalRoofArea = 0
        objBanding._RdTotalFloorArea = 0

        'Open Connection
        sqlOpenConnection()

        'ENERGY BANDING - WALLS
        Dim intCount As Integer
        ' The counter is reset to -1 before the roof group and again before the floor group, so
        ' each group counts its entries from its own start.
        intCount = -1   'If the first item added to array is the first row then intCount will return 0 and thus corresponds to Index 0 of the array.
        'Adjust array indexes to exclude those elements which are not applicable (such as extensions which have not been entered by assessor)
        RDAdjustIndexes()

        'Total area of walls
        Dim strType As String
        ' With fWelshEPC set, the type text stored with each entry is "Waliau", "To" or "Llawr"
        ' instead of "Walls", "Roof" or "Floor". The group key passed to AddEnvelope,
        ' MergeEnvelopes and DeleteExcessEnvelopes stays English ("Wall", "Roof", "Floor") in both
        ' languages.
        If fWelshEPC Then
            strType = "Waliau"
        Else
            strType = "Walls"
        End If

        ' The wall total starts from the main wall's net area and adds each extension or
        ' alternative wall whose age band or construction is not s_NA. These are mostly the same
        ' tests that later decide whether a part gets its own entry. Example: a main wall of 80.5
        ' plus extension 1 at 20.0, with everything else s_NA, gives 100.5. This unrounded sum is
        ' what the wall pruning call receives.
        dblEnv = objData.Envelopes(intWall1Index).AreaNet 'Main part of dwelling

        'All the other parts of the dwelling
        If objRdData.AgeBandExtension <> s_NA Then
            dblEnv = dblEnv + objData.Envelopes(intWall1ExtensionIndex).AreaNet
        End If
        If objRdData.AgeBandExtension2 <> s_NA Then
            dblEnv = dblEnv + objData.Envelopes(intWall1Extension2Index).AreaNet
        End If
        If objRdData.AgeBandExtension3 <> s_NA Then
            dblEnv = dblEnv + objData.Envelopes(intWall1Extension3Index).AreaNet
        End If
        If objRdData.AgeBandExtension4 <> s_NA Then
            dblEnv = dblEnv + objData.Envelopes(intWall1Extension4Index).AreaNet
        End If
        ' An alternative wall counts toward the total only when it is not sheltered. A sheltered
        ' alternative wall still gets an entry below, but with the corridor wall's area.
        If objRdData.WallConstructionAlt <> s_NA And Not objRdData.WallShelteredAlt Then dblEnv = dblEnv + objData.Envelopes(intWall1AltIndex).AreaNet
        If objRdData.WallConstructionExtensionAlt <> s_NA Then dblEnv = dblEnv + objData.Envelopes(intWall1ExtensionAltIndex).AreaNet
        If objRdData.WallConstructionExtension2Alt <> s_NA Then dblEnv = dblEnv + objData.Envelopes(intWall1Extension2AltIndex).AreaNet
        If objRdData.WallConstructionExtension3Alt <> s_NA Then dblEnv = dblEnv + objData.Envelopes(intWall1Extension3AltIndex).AreaNet
        If objRdData.WallConstructionExtension4Alt <> s_NA Then dblEnv = dblEnv + objData.Envelopes(intWall1Extension4AltIndex).AreaNet

        ' The corridor wall joins the total when BlockCorridorType is "Unheated Corridor". No
        ' entry of its own is added for it; its area only appears in an entry through the
        ' sheltered alternative wall case.
        If objRdData.BlockCorridorType = "Unheated Corridor" Then dblEnv = dblEnv + objData.Envelopes(intCorridorWallIndex).AreaNet

        ' Only the stored copy is rounded. dblEnv keeps its full value for the pruning step at the
        ' end of the wall group.
        objBanding._RdTotalWallsArea = RoundUp(dblEnv, 2)

        'MAIN PART OF THE DWELLING
        dblArea1 = objData.Envelopes(intWall1Index).AreaNet
        ' Every wall entry is built the same way. The description comes from construction,
        ' insulation and U-value. The rating comes from GetWallEnergyRating on the U-value. The
        ' label is the envelope name plus ", U=" with the U-value through RoundUp to 2 places,
        ' then ", A=" with the unrounded net area. Example: name X, U 0.45 and area 62.3 give "X,
        ' U=0.45, A=62.3". CStr formats the numbers with the current culture.
        strDescription = GetWallDescription(objRdData.WallConstructionMain, objRdData.WallInsulationMain, objData.Envelopes(intWall1Index).UValue)
        ' strUValue and strName are shared by every later block, so each block must assign both
        ' before its AddEnvelope call or it would repeat the previous part's figures.
        Dim strUValue As String = ", U=" + CStr(RoundUp(objData.Envelopes(intWall1Index).UValue, 2))
        strName = ", A=" + CStr(dblArea1)
        intE = GetWallEnergyRating(objData.Envelopes(intWall1Index).UValue)
        RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Wall", strType, strDescription, objData.Envelopes(intWall1Index).UValue, intE, dblArea1, objData.Envelopes(intWall1Index).Name + strUValue + strName)

        'EXTENSION 1
        If objRdData.AgeBandExtension <> s_NA Then
            ' An extension wall gets an entry only when that extension's age band is not s_NA,
            ' which is the same test used for the total. Extensions 2 to 4 repeat this block with
            ' their own construction, insulation and envelope index.
            dblArea1 = objData.Envelopes(intWall1ExtensionIndex).AreaNet
            strDescription = GetWallDescription(objRdData.WallConstructionExtension, objRdData.WallInsulationExtension, objData.Envelopes(intWall1ExtensionIndex).UValue)
            strUValue = ", U=" + CStr(RoundUp(objData.Envelopes(intWall1ExtensionIndex).UValue, 2))
            strName = ", A=" + CStr(dblArea1)
            intE = GetWallEnergyRating(objData.Envelopes(intWall1ExtensionIndex).UValue)
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Wall", strType, strDescription, objData.Envelopes(intWall1ExtensionIndex).UValue, intE, dblArea1, objData.Envelopes(intWall1ExtensionIndex).Name + strUValue + strName)
        End If

        'EXTENSION 2
        If objRdData.AgeBandExtension2 <> s_NA Then
            dblArea1 = objData.Envelopes(intWall1Extension2Index).AreaNet
            strDescription = GetWallDescription(objRdData.WallConstructionExtension2, objRdData.WallInsulationExtension2, objData.Envelopes(intWall1Extension2Index).UValue)
            strUValue = ", U=" + CStr(RoundUp(objData.Envelopes(intWall1Extension2Index).UValue, 2))
            strName = ", A=" + CStr(dblArea1)
            intE = GetWallEnergyRating(objData.Envelopes(intWall1Extension2Index).UValue)
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Wall", strType, strDescription, objData.Envelopes(intWall1Extension2Index).UValue, intE, dblArea1, objData.Envelopes(intWall1Extension2Index).Name + strUValue + strName)
        End If

        'EXTENSION 3
        If objRdData.AgeBandExtension3 <> s_NA Then
            dblArea1 = objData.Envelopes(intWall1Extension3Index).AreaNet
            strDescription = GetWallDescription(objRdData.WallConstructionExtension3, objRdData.WallInsulationExtension3, objData.Envelopes(intWall1Extension3Index).UValue)
            strUValue = ", U=" + CStr(RoundUp(objData.Envelopes(intWall1Extension3Index).UValue, 2))
            strName = ", A=" + CStr(dblArea1)
            intE = GetWallEnergyRating(objData.Envelopes(intWall1Extension3Index).UValue)
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Wall", strType, strDescription, objData.Envelopes(intWall1Extension3Index).UValue, intE, dblArea1, objData.Envelopes(intWall1Extension3Index).Name + strUValue + strName)
        End If

        'EXTENSION 4
        If objRdData.AgeBandExtension4 <> s_NA Then
            dblArea1 = objData.Envelopes(intWall1Extension4Index).AreaNet
            strDescription = GetWallDescription(objRdData.WallConstructionExtension4, objRdData.WallInsulationExtension4, objData.Envelopes(intWall1Extension4Index).UValue)
            strUValue = ", U=" + CStr(RoundUp(objData.Envelopes(intWall1Extension4Index).UValue, 2))
            strName = ", A=" + CStr(dblArea1)
            intE = GetWallEnergyRating(objData.Envelopes(intWall1Extension4Index).UValue)
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Wall", strType, strDescription, objData.Envelopes(intWall1Extension4Index).UValue, intE, dblArea1, objData.Envelopes(intWall1Extension4Index).Name + strUValue + strName)
        End If


        'Alt walls
        If objRdData.WallConstructionAlt <> s_NA Then
            ' For a sheltered alternative wall, the entry takes its area from the corridor wall
            ' envelope and its U-value and rating from the main wall. Its description and label
            ' name still come from the alternative wall envelope. Otherwise the area and U-value
            ' are the alternative wall's own.
            If objRdData.WallShelteredAlt Then
                dblArea1 = objData.Envelopes(intCorridorWallIndex).AreaNet
                dblU = objData.Envelopes(intWall1Index).UValue
            Else
                dblArea1 = objData.Envelopes(intWall1AltIndex).AreaNet
                dblU = objData.Envelopes(intWall1AltIndex).UValue
            End If

            strDescription = GetWallDescription(objRdData.WallConstructionAlt, objRdData.WallInsulationAlt, objData.Envelopes(intWall1AltIndex).UValue)
            strUValue = ", U=" + CStr(RoundUp(dblU, 2))
            strName = ", A=" + CStr(dblArea1)
            intE = GetWallEnergyRating(dblU)
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Wall", strType, strDescription, dblU, intE, dblArea1, objData.Envelopes(intWall1AltIndex).Name + strUValue + strName)
        End If

        ' Extension alternative walls have no sheltered case. Area, U-value, description and
        ' rating all come from that alternative wall's own envelope, and each entry is gated on
        ' its construction not being s_NA.
        If objRdData.WallConstructionExtensionAlt <> s_NA Then
            dblArea1 = objData.Envelopes(intWall1ExtensionAltIndex).AreaNet
            dblU = objData.Envelopes(intWall1ExtensionAltIndex).UValue
            strDescription = GetWallDescription(objRdData.WallConstructionExtensionAlt, objRdData.WallInsulationExtensionAlt, objData.Envelopes(intWall1ExtensionAltIndex).UValue)
            strUValue = ", U=" + CStr(RoundUp(dblU, 2))
            strName = ", A=" + CStr(dblArea1)
            intE = GetWallEnergyRating(objData.Envelopes(intWall1ExtensionAltIndex).UValue)
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Wall", strType, strDescription, dblU, intE, dblArea1, objData.Envelopes(intWall1ExtensionAltIndex).Name + strUValue + strName)
        End If

        If objRdData.WallConstructionExtension2Alt <> s_NA Then
            dblArea1 = objData.Envelopes(intWall1Extension2AltIndex).AreaNet
            dblU = objData.Envelopes(intWall1Extension2AltIndex).UValue
            strDescription = GetWallDescription(objRdData.WallConstructionExtension2Alt, objRdData.WallInsulationExtension2Alt, objData.Envelopes(intWall1Extension2AltIndex).UValue)
            strUValue = ", U=" + CStr(RoundUp(dblU, 2))
            strName = ", A=" + CStr(dblArea1)
            intE = GetWallEnergyRating(objData.Envelopes(intWall1Extension2AltIndex).UValue)
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Wall", strType, strDescription, dblU, intE, dblArea1, objData.Envelopes(intWall1Extension2AltIndex).Name + strUValue + strName)
        End If

        If objRdData.WallConstructionExtension3Alt <> s_NA Then
            dblArea1 = objData.Envelopes(intWall1Extension3AltIndex).AreaNet
            dblU = objData.Envelopes(intWall1Extension3AltIndex).UValue
            strDescription = GetWallDescription(objRdData.WallConstructionExtension3Alt, objRdData.WallInsulationExtension3Alt, objData.Envelopes(intWall1Extension3AltIndex).UValue)
            strUValue = ", U=" + CStr(RoundUp(dblU, 2))
            strName = ", A=" + CStr(dblArea1)
            intE = GetWallEnergyRating(objData.Envelopes(intWall1Extension3AltIndex).UValue)
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Wall", strType, strDescription, dblU, intE, dblArea1, objData.Envelopes(intWall1Extension3AltIndex).Name + strUValue + strName)
        End If

        If objRdData.WallConstructionExtension4Alt <> s_NA Then
            dblArea1 = objData.Envelopes(intWall1Extension4AltIndex).AreaNet
            dblU = objData.Envelopes(intWall1Extension4AltIndex).UValue
            strDescription = GetWallDescription(objRdData.WallConstructionExtension4Alt, objRdData.WallInsulationExtension4Alt, objData.Envelopes(intWall1Extension4AltIndex).UValue)
            strUValue = ", U=" + CStr(RoundUp(dblU, 2))
            strName = ", A=" + CStr(dblArea1)
            intE = GetWallEnergyRating(objData.Envelopes(intWall1Extension4AltIndex).UValue)
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Wall", strType, strDescription, dblU, intE, dblArea1, objData.Envelopes(intWall1Extension4AltIndex).Name + strUValue + strName)
        End If

        ' Once all wall entries exist, the "Wall" group is merged and then pruned. Pruning
        ' receives the unrounded wall total and False as the last argument, the same value the
        ' roof group passes.
        RDCalculateEnergyBanding_MergeEnvelopes(objBanding, "Wall")
        RDCalculateEnergyBanding_DeleteExcessEnvelopes(objBanding, "Wall", dblEnv, False)

        'ENERGY BANDING - ROOFS
        intCount = -1 'Count of 'New' roofs == that is roofs with different U-values (as roofs with same U-values are merged together)
        If fWelshEPC Then
            strType = "To"
        Else
            strType = "Roof"
        End If

        'Total area of roofs
        dblEnv = objRdData._RoofArea + objRdData._RoofAreaExtension + objRdData._RoofAreaExtension2 + objRdData._RoofAreaExtension3 + objRdData._RoofAreaExtension4 _
               + objRdData.RoofFloorArea + objRdData.RoofFloorAreaExtension + objRdData.RoofFloorAreaExtension2 + objRdData.RoofFloorAreaExtension3 + objRdData.RoofFloorAreaExtension4 _
               + objRdData._RoofWallArea + objRdData._RoofWallAreaExtension + objRdData._RoofWallAreaExtension2 + objRdData._RoofWallAreaExtension3 + objRdData._RoofWallAreaExtension4
        ' The roof total sums fifteen input fields: plain roof area, room-in-roof floor area and
        ' room-in-roof wall area for the main part and each of four extensions. Example: a main
        ' roof of 50 with rooms in roof of floor 20 and wall 12, and nothing else, gives 82.
        ' Extension roof areas are counted whether or not an entry is added for them below.
        objBanding._RdTotalRoofArea = RoundUp(dblEnv, 2)

        'MAIN PART OF THE DWELLING
        dblArea1 = objRdData._RoofArea
        dblU1 = objRdData.RoofUValueMain
        ' The main roof always produces exactly one entry. When RDIsRoofExposed returns True for
        ' its construction, the entry gets a description and rating from the roof helpers using
        ' the input U-value, and fNoEnergyBanding is set. When it returns False, the else branch
        ' gives the entry the translated "(another dwelling above)" text and rating 0.
        blnExposedRoof = Not RDIsRoofExposed(objRdData.RoofConstructionMain)

        If blnExposedRoof Then
            blnNewRoof = False
        Else
            blnNewRoof = True
        End If

        If blnNewRoof Then
            fNoEnergyBanding = True
            strDescription = GetRoofDescription(objRdData.RoofConstructionMain, objRdData.RoofInsulationTypeMain, objRdData.RoofInsulationThicknessMain, objRdData.RoofUValueKnownMain, dblU1)
            intE = GetRoofEnergyRating(objRdData.RoofConstructionMain, dblU1)
        Else
            ' This path leaves fNoEnergyBanding untouched, so a dwelling whose only roof entry is
            ' this one skips roof pruning. The entry still carries the main roof area and the
            ' input U-value in its label.
            If Not RDIsRoofExposed(objRdData.RoofConstructionMain) Then
                blnNewRoof = True
                strDescription = "(another dwelling above)"
                strDescription = TranslateText(fWelshEPC, "Roofs", strDescription)
                intE = 0
            End If
        End If

        'Energy banding
        If blnNewRoof Then RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Roof", strType, strDescription, dblU1, intE, dblArea1, "Roof (Main Property), U=" + CStr(RoundUp(dblU1, 2)))

        'ROOMS-IN-ROOF
        dblArea1 = objRdData.RoofFloorArea + objRdData._RoofWallArea
        ' Main rooms-in-roof are present when AgeBandRoof is not s_NA, regardless of the main
        ' roof's construction. Their entry area is the room-in-roof floor area plus wall area.
        blnNewRoof = (objRdData.AgeBandRoof <> s_NA)
        If blnNewRoof Then
            fNoEnergyBanding = True
            If objRdData.RoomsInRoofKnownMain Then
                'U-value of whole Room in Roof
                dblLRC = objRdData.RoomsInRoofCeilingArea1Main * objRdData.RoomsInRoofCeilingUValue1Main + objRdData.RoomsInRoofCeilingArea2Main * objRdData.RoomsInRoofCeilingUValue2Main _
                    + objRdData.RoomsInRoofSlopeArea1Main * objRdData.RoomsInRoofSlopeUValue1Main + objRdData.RoomsInRoofSlopeArea2Main * objRdData.RoomsInRoofSlopeUValue2Main _
                    + objRdData.RoomsInRoofStudArea1Main * objRdData.RoomsInRoofStudUValue1Main + objRdData.RoomsInRoofStudArea2Main * objRdData.RoomsInRoofStudUValue2Main _
                    + objRdData.RoomsInRoofGableArea1Main * objRdData.RoomsInRoofGableUValue1Main + objRdData.RoomsInRoofGableArea2Main * objRdData.RoomsInRoofGableUValue2Main

                dblAreaSum = objRdData.RoomsInRoofCeilingArea1Main + objRdData.RoomsInRoofCeilingArea2Main + objRdData.RoomsInRoofSlopeArea1Main + objRdData.RoomsInRoofSlopeArea2Main _
                           + objRdData.RoomsInRoofStudArea1Main + objRdData.RoomsInRoofStudArea2Main + objRdData.RoomsInRoofGableArea1Main + objRdData.RoomsInRoofGableArea2Main

                ' The whole-room U-value is an area-weighted mean over eight surfaces: two each of
                ' ceiling, slope, stud and gable. Example: ceiling 15 at 0.2, slope 10 at 0.4 and
                ' gable 5 at 1.0, with the rest 0, give (3+4+5)/30 = 0.4. If all eight areas are
                ' zero, the Double division gives NaN rather than raising an error.
                dblU1 = dblLRC / dblAreaSum

                ' dblLG is the largest of the eight surface U-values (1.0 in the example above)
                ' and goes to GetRoofDescription as its last argument. When surface detail is not
                ' known it is 0.
                dblLG = Maximum(objRdData.RoomsInRoofCeilingUValue1Main, _
                                objRdData.RoomsInRoofCeilingUValue2Main, _
                                objRdData.RoomsInRoofSlopeUValue1Main, _
                                objRdData.RoomsInRoofSlopeUValue2Main, _
                                objRdData.RoomsInRoofStudUValue1Main, _
                                objRdData.RoomsInRoofStudUValue2Main, _
                                objRdData.RoomsInRoofGableUValue1Main, _
                                objRdData.RoomsInRoofGableUValue2Main)
            Else
                ' Without surface detail, only the first ceiling and first gable U-values are
                ' used. If the two are exactly equal as Doubles, that value is taken directly.
                ' Otherwise the ceiling value is weighted by room-in-roof floor area and the gable
                ' value by room-in-roof wall area. Example: wall 20 at 0.6 and floor 30 at 0.3
                ' give (12+9)/50 = 0.42.
                If objRdData.RoomsInRoofCeilingUValue1Main = objRdData.RoomsInRoofGableUValue1Main Then
                    'U-value of whole Room in Roof is the same as U-value of Ceiling and Gable
                    dblU1 = objRdData.RoomsInRoofCeilingUValue1Main
                Else
                    'Average U-value
                    dblLRC = objRdData._RoofWallArea * objRdData.RoomsInRoofGableUValue1Main + objRdData.RoofFloorArea * objRdData.RoomsInRoofCeilingUValue1Main
                    dblAreaSum = objRdData._RoofWallArea + objRdData.RoofFloorArea
                    dblU1 = dblLRC / dblAreaSum
                End If

                dblLG = 0
            End If

            ' Description and rating are requested with the construction text "Roof", not the main
            ' roof construction. The main roof construction is passed separately as an extra
            ' argument, together with dblLG.
            strDescription = GetRoofDescription("Roof", objRdData.RoomsInRoofInsulationTypeMain, objRdData.RoomsInRoofInsulationThicknessMain, objRdData.RoomsInRoofKnownMain, dblU1, objRdData.RoofConstructionMain, dblLG)
            intE = GetRoofEnergyRating("Roof", dblU1)

            'Energy banding
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Roof", strType, strDescription, dblU1, intE, dblArea1, "Rooms-in-Roof (Main Property), U=" + CStr(RoundUp(dblU1, 2)))
        End If

        'EXTENSION 1
        If objRdData.AgeBandExtension <> s_NA And RDIsRoofExposed(objRdData.RoofConstructionExtension) Then
            ' Extension roof values are gathered only when the extension exists and
            ' RDIsRoofExposed returns True. The add below tests the same condition, so it never
            ' uses a dblU1 or description left from an earlier part. Unlike the main roof, an
            ' extension roof that is not exposed gets no entry at all.
            dblArea1 = objRdData._RoofAreaExtension
            dblU1 = objRdData.RoofUValueExtension
            strDescription = GetRoofDescription(objRdData.RoofConstructionExtension, objRdData.RoofInsulationTypeExtension, objRdData.RoofInsulationThicknessExtension, objRdData.RoofUValueKnownExtension, dblU1)
        End If
        ' This is the gathering test rewritten with Not and Or. Or and And do not short-circuit in
        ' VB, so RDIsRoofExposed runs for the extension's construction even when its age band is
        ' s_NA.
        blnNewRoof = Not (objRdData.AgeBandExtension = s_NA Or Not RDIsRoofExposed(objRdData.RoofConstructionExtension))
        If blnNewRoof Then
            fNoEnergyBanding = True
            intE = GetRoofEnergyRating(objRdData.RoofConstructionExtension, dblU1)
            'Energy banding
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Roof", strType, strDescription, dblU1, intE, dblArea1, "Roof (Extension 1), U=" + CStr(RoundUp(dblU1, 2)))
        End If

        ' Extension 1 rooms-in-roof repeat the main calculation with the extension's fields. They
        ' are gated on AgeBandRoofExtension, not on the extension's own age band. The add that
        ' follows uses the same test, so the U-value and description computed here are the ones
        ' entered.
        If objRdData.AgeBandRoofExtension <> s_NA Then
            'ROOMS-IN-ROOF EXTENSION 1
            dblArea1 = objRdData.RoofFloorAreaExtension + objRdData._RoofWallAreaExtension
            If objRdData.RoomsInRoofKnownExtension Then
                'U-value of whole Room in Roof
                dblLRC = objRdData.RoomsInRoofCeilingArea1Extension * objRdData.RoomsInRoofCeilingUValue1Extension + objRdData.RoomsInRoofCeilingArea2Extension * objRdData.RoomsInRoofCeilingUValue2Extension _
                    + objRdData.RoomsInRoofSlopeArea1Extension * objRdData.RoomsInRoofSlopeUValue1Extension + objRdData.RoomsInRoofSlopeArea2Extension * objRdData.RoomsInRoofSlopeUValue2Extension _
                    + objRdData.RoomsInRoofStudArea1Extension * objRdData.RoomsInRoofStudUValue1Extension + objRdData.RoomsInRoofStudArea2Extension * objRdData.RoomsInRoofStudUValue2Extension _
                    + objRdData.RoomsInRoofGableArea1Extension * objRdData.RoomsInRoofGableUValue1Extension + objRdData.RoomsInRoofGableArea2Extension * objRdData.RoomsInRoofGableUValue2Extension

                dblAreaSum = objRdData.RoomsInRoofCeilingArea1Extension + objRdData.RoomsInRoofCeilingArea2Extension + objRdData.RoomsInRoofSlopeArea1Extension + objRdData.RoomsInRoofSlopeArea2Extension _
                           + objRdData.RoomsInRoofStudArea1Extension + objRdData.RoomsInRoofStudArea2Extension + objRdData.RoomsInRoofGableArea1Extension + objRdData.RoomsInRoofGableArea2Extension

                ' The same weighted mean as the main part, with the same NaN result when all eight
                ' extension surface areas are zero.
                dblU1 = dblLRC / dblAreaSum
                dblLG = Maximum(objRdData.RoomsInRoofCeilingUValue1Extension, _
                                objRdData.RoomsInRoofCeilingUValue2Extension, _
                                objRdData.RoomsInRoofSlopeUValue1Extension, _
                                objRdData.RoomsInRoofSlopeUValue2Extension, _
                                objRdData.RoomsInRoofStudUValue1Extension, _
                                objRdData.RoomsInRoofStudUValue2Extension, _
                                objRdData.RoomsInRoofGableUValue1Extension, _
                                objRdData.RoomsInRoofGableUValue2Extension)
            Else
                ' The fallback is the same as the main part: equal first ceiling and gable
                ' U-values are used directly, otherwise they are weighted by the extension's
                ' room-in-roof floor and wall areas.
                If objRdData.RoomsInRoofCeilingUValue1Extension = objRdData.RoomsInRoofGableUValue1Extension Then
                    'U-value of whole Room in Roof is the same as U-value of Ceiling and Gable
                    dblU1 = objRdData.RoomsInRoofCeilingUValue1Extension
                Else
                    'Average U-value
                    dblLRC = objRdData.RoomsInRoofGableUValue1Extension * objRdData._RoofWallAreaExtension + objRdData.RoomsInRoofCeilingUValue1Extension * objRdData.RoofFloorAreaExtension
                    dblAreaSum = objRdData._RoofWallAreaExtension + objRdData.RoofFloorAreaExtension
                    dblU1 = dblLRC / dblAreaSum
                End If
                dblLG = 0
            End If
            strDescription = GetRoofDescription("Roof", objRdData.RoomsInRoofInsulationTypeExtension, objRdData.RoomsInRoofInsulationThicknessExtension, objRdData.RoomsInRoofKnownExtension, dblU1, objRdData.RoofConstructionExtension, dblLG)
        End If

        ' The rating uses the construction text "Roof" with the averaged U-value, as for the main
        ' rooms-in-roof, and adding this entry sets fNoEnergyBanding.
        blnNewRoof = (objRdData.AgeBandRoofExtension <> s_NA)
        If blnNewRoof Then
            fNoEnergyBanding = True
            intE = GetRoofEnergyRating("Roof", dblU1)
            'Energy banding
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Roof", strType, strDescription, dblU1, intE, dblArea1, "Rooms-in-Roof (Extension 1), U=" + CStr(RoundUp(dblU1, 2)))
        End If

        'EXTENSION 2
        If objRdData.AgeBandExtension2 <> s_NA And RDIsRoofExposed(objRdData.RoofConstructionExtension2) Then
            ' Extension 2 repeats extension 1's roof handling: values are gathered and an entry
            ' added only if the extension exists and its roof construction counts as exposed.
            dblArea1 = objRdData._RoofAreaExtension2
            dblU1 = objRdData.RoofUValueExtension2
            strDescription = GetRoofDescription(objRdData.RoofConstructionExtension2, objRdData.RoofInsulationTypeExtension2, objRdData.RoofInsulationThicknessExtension2, objRdData.RoofUValueKnownExtension2, dblU1)
        End If
        blnNewRoof = Not (objRdData.AgeBandExtension2 = s_NA Or Not RDIsRoofExposed(objRdData.RoofConstructionExtension2))
        If blnNewRoof Then
            fNoEnergyBanding = True
            intE = GetRoofEnergyRating(objRdData.RoofConstructionExtension2, dblU1)
            'Energy banding
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Roof", strType, strDescription, dblU1, intE, dblArea1, "Roof (Extension 2), U=" + CStr(RoundUp(dblU1, 2)))
        End If

        ' Extension 2 rooms-in-roof are gated on AgeBandRoofExtension2 and computed exactly as for
        ' extension 1, with extension 2 fields.
        If objRdData.AgeBandRoofExtension2 <> s_NA Then
            'ROOMS-IN-ROOF EXTENSION 2
            dblArea1 = objRdData.RoofFloorAreaExtension2 + objRdData._RoofWallAreaExtension2
            If objRdData.RoomsInRoofKnownExtension2 Then
                'U-value of whole Room in Roof
                dblLRC = objRdData.RoomsInRoofCeilingArea1Extension2 * objRdData.RoomsInRoofCeilingUValue1Extension2 + objRdData.RoomsInRoofCeilingArea2Extension2 * objRdData.RoomsInRoofCeilingUValue2Extension2 _
                    + objRdData.RoomsInRoofSlopeArea1Extension2 * objRdData.RoomsInRoofSlopeUValue1Extension2 + objRdData.RoomsInRoofSlopeArea2Extension2 * objRdData.RoomsInRoofSlopeUValue2Extension2 _
                    + objRdData.RoomsInRoofStudArea1Extension2 * objRdData.RoomsInRoofStudUValue1Extension2 + objRdData.RoomsInRoofStudArea2Extension2 * objRdData.RoomsInRoofStudUValue2Extension2 _
                    + objRdData.RoomsInRoofGableArea1Extension2 * objRdData.RoomsInRoofGableUValue1Extension2 + objRdData.RoomsInRoofGableArea2Extension2 * objRdData.RoomsInRoofGableUValue2Extension2

                dblAreaSum = objRdData.RoomsInRoofCeilingArea1Extension2 + objRdData.RoomsInRoofCeilingArea2Extension2 + objRdData.RoomsInRoofSlopeArea1Extension2 + objRdData.RoomsInRoofSlopeArea2Extension2 _
                           + objRdData.RoomsInRoofStudArea1Extension2 + objRdData.RoomsInRoofStudArea2Extension2 + objRdData.RoomsInRoofGableArea1Extension2 + objRdData.RoomsInRoofGableArea2Extension2

                dblU1 = dblLRC / dblAreaSum
                dblLG = Maximum(objRdData.RoomsInRoofCeilingUValue1Extension2, _
                                objRdData.RoomsInRoofCeilingUValue2Extension2, _
                                objRdData.RoomsInRoofSlopeUValue1Extension2, _
                                objRdData.RoomsInRoofSlopeUValue2Extension2, _
                                objRdData.RoomsInRoofStudUValue1Extension2, _
                                objRdData.RoomsInRoofStudUValue2Extension2, _
                                objRdData.RoomsInRoofGableUValue1Extension2, _
                                objRdData.RoomsInRoofGableUValue2Extension2)
            Else
                If objRdData.RoomsInRoofCeilingUValue1Extension2 = objRdData.RoomsInRoofGableUValue1Extension2 Then
                    'U-value of whole Room in Roof is the same as U-value of Ceiling and Gable
                    dblU1 = objRdData.RoomsInRoofCeilingUValue1Extension2
                Else
                    'Average U-value
                    dblLRC = objRdData.RoomsInRoofGableUValue1Extension2 * objRdData._RoofWallAreaExtension2 + objRdData.RoomsInRoofCeilingUValue1Extension2 * objRdData.RoofFloorAreaExtension2
                    dblAreaSum = objRdData._RoofWallAreaExtension2 + objRdData.RoofFloorAreaExtension2
                    dblU1 = dblLRC / dblAreaSum
                End If
                dblLG = 0
            End If
            strDescription = GetRoofDescription("Roof", objRdData.RoomsInRoofInsulationTypeExtension2, objRdData.RoomsInRoofInsulationThicknessExtension2, objRdData.RoomsInRoofKnownExtension2, dblU1, objRdData.RoofConstructionExtension2, dblLG)
        End If

        blnNewRoof = (objRdData.AgeBandRoofExtension2 <> s_NA)
        If blnNewRoof Then
            fNoEnergyBanding = True
            intE = GetRoofEnergyRating("Roof", dblU1)
            'Energy banding
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Roof", strType, strDescription, dblU1, intE, dblArea1, "Rooms-in-Roof (Extension 2), U=" + CStr(RoundUp(dblU1, 2)))
        End If

        'EXTENSION 3
        If objRdData.AgeBandExtension3 <> s_NA And RDIsRoofExposed(objRdData.RoofConstructionExtension3) Then
            ' Extension 3 roof handling matches the earlier extensions, including the
            ' non-short-circuit evaluation of RDIsRoofExposed.
            dblArea1 = objRdData._RoofAreaExtension3
            dblU1 = objRdData.RoofUValueExtension3
            strDescription = GetRoofDescription(objRdData.RoofConstructionExtension3, objRdData.RoofInsulationTypeExtension3, objRdData.RoofInsulationThicknessExtension3, objRdData.RoofUValueKnownExtension3, dblU1)
        End If
        blnNewRoof = Not (objRdData.AgeBandExtension3 = s_NA Or Not RDIsRoofExposed(objRdData.RoofConstructionExtension3))
        If blnNewRoof Then
            fNoEnergyBanding = True
            intE = GetRoofEnergyRating(objRdData.RoofConstructionExtension3, dblU1)
            'Energy banding
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Roof", strType, strDescription, dblU1, intE, dblArea1, "Roof (Extension 3), U=" + CStr(RoundUp(dblU1, 2)))
        End If

        ' Extension 3 rooms-in-roof are gated on AgeBandRoofExtension3, using the same
        ' area-weighted mean or fallback.
        If objRdData.AgeBandRoofExtension3 <> s_NA Then
            'ROOMS-IN-ROOF EXTENSION 3
            dblArea1 = objRdData.RoofFloorAreaExtension3 + objRdData._RoofWallAreaExtension3
            If objRdData.RoomsInRoofKnownExtension3 Then
                'U-value of whole Room in Roof
                dblLRC = objRdData.RoomsInRoofCeilingArea1Extension3 * objRdData.RoomsInRoofCeilingUValue1Extension3 + objRdData.RoomsInRoofCeilingArea2Extension3 * objRdData.RoomsInRoofCeilingUValue2Extension3 _
                    + objRdData.RoomsInRoofSlopeArea1Extension3 * objRdData.RoomsInRoofSlopeUValue1Extension3 + objRdData.RoomsInRoofSlopeArea2Extension3 * objRdData.RoomsInRoofSlopeUValue2Extension3 _
                    + objRdData.RoomsInRoofStudArea1Extension3 * objRdData.RoomsInRoofStudUValue1Extension3 + objRdData.RoomsInRoofStudArea2Extension3 * objRdData.RoomsInRoofStudUValue2Extension3 _
                    + objRdData.RoomsInRoofGableArea1Extension3 * objRdData.RoomsInRoofGableUValue1Extension3 + objRdData.RoomsInRoofGableArea2Extension3 * objRdData.RoomsInRoofGableUValue2Extension3

                dblAreaSum = objRdData.RoomsInRoofCeilingArea1Extension3 + objRdData.RoomsInRoofCeilingArea2Extension3 + objRdData.RoomsInRoofSlopeArea1Extension3 + objRdData.RoomsInRoofSlopeArea2Extension3 _
                           + objRdData.RoomsInRoofStudArea1Extension3 + objRdData.RoomsInRoofStudArea2Extension3 + objRdData.RoomsInRoofGableArea1Extension3 + objRdData.RoomsInRoofGableArea2Extension3

                dblU1 = dblLRC / dblAreaSum
                dblLG = Maximum(objRdData.RoomsInRoofCeilingUValue1Extension3, _
                                objRdData.RoomsInRoofCeilingUValue2Extension3, _
                                objRdData.RoomsInRoofSlopeUValue1Extension3, _
                                objRdData.RoomsInRoofSlopeUValue2Extension3, _
                                objRdData.RoomsInRoofStudUValue1Extension3, _
                                objRdData.RoomsInRoofStudUValue2Extension3, _
                                objRdData.RoomsInRoofGableUValue1Extension3, _
                                objRdData.RoomsInRoofGableUValue2Extension3)

            Else
                If objRdData.RoomsInRoofCeilingUValue1Extension3 = objRdData.RoomsInRoofGableUValue1Extension3 Then
                    'U-value of whole Room in Roof is the same as U-value of Ceiling and Gable
                    dblU1 = objRdData.RoomsInRoofCeilingUValue1Extension3
                Else
                    'Average U-value
                    dblLRC = objRdData.RoomsInRoofGableUValue1Extension3 * objRdData._RoofWallAreaExtension3 + objRdData.RoomsInRoofCeilingUValue1Extension3 * objRdData.RoofFloorAreaExtension3
                    dblAreaSum = objRdData._RoofWallAreaExtension3 + objRdData.RoofFloorAreaExtension3
                    dblU1 = dblLRC / dblAreaSum
                End If

                dblLG = 0
            End If
            strDescription = GetRoofDescription("Roof", objRdData.RoomsInRoofInsulationTypeExtension3, objRdData.RoomsInRoofInsulationThicknessExtension3, objRdData.RoomsInRoofKnownExtension3, dblU1, objRdData.RoofConstructionExtension3, dblLG)
        End If

        blnNewRoof = (objRdData.AgeBandRoofExtension3 <> s_NA)
        If blnNewRoof Then
            fNoEnergyBanding = True
            intE = GetRoofEnergyRating("Roof", dblU1)

            'Energy banding
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Roof", strType, strDescription, dblU1, intE, dblArea1, "Rooms-in-Roof (Extension 3), U=" + CStr(RoundUp(dblU1, 2)))
        End If

        'EXTENSION 4
        If objRdData.AgeBandExtension4 <> s_NA And RDIsRoofExposed(objRdData.RoofConstructionExtension4) Then
            ' Extension 4 roof values are gathered under the same exposed-and-present test as the
            ' add that follows.
            dblArea1 = objRdData._RoofAreaExtension4
            dblU1 = objRdData.RoofUValueExtension4
            strDescription = GetRoofDescription(objRdData.RoofConstructionExtension4, objRdData.RoofInsulationTypeExtension4, objRdData.RoofInsulationThicknessExtension4, objRdData.RoofUValueKnownExtension4, dblU1)
        End If
        blnNewRoof = Not (objRdData.AgeBandExtension4 = s_NA Or Not RDIsRoofExposed(objRdData.RoofConstructionExtension4))
        If blnNewRoof Then
            fNoEnergyBanding = True
            intE = GetRoofEnergyRating(objRdData.RoofConstructionExtension4, dblU1)
            'Energy banding
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Roof", strType, strDescription, dblU1, intE, dblArea1, "Roof (Extension 4), U=" + CStr(RoundUp(dblU1, 2)))
        End If

        ' Extension 4 rooms-in-roof complete the roof group. Every roof or room-in-roof part has
        ' now had its chance to add an entry before merging.
        If objRdData.AgeBandRoofExtension4 <> s_NA Then
            'ROOMS-IN-ROOF EXTENSION 4
            dblArea1 = objRdData.RoofFloorAreaExtension4 + objRdData._RoofWallAreaExtension4
            If objRdData.RoomsInRoofKnownExtension4 Then
                'U-value of whole Room in Roof
                dblLRC = objRdData.RoomsInRoofCeilingArea1Extension4 * objRdData.RoomsInRoofCeilingUValue1Extension4 + objRdData.RoomsInRoofCeilingArea2Extension4 * objRdData.RoomsInRoofCeilingUValue2Extension4 _
                    + objRdData.RoomsInRoofSlopeArea1Extension4 * objRdData.RoomsInRoofSlopeUValue1Extension4 + objRdData.RoomsInRoofSlopeArea2Extension4 * objRdData.RoomsInRoofSlopeUValue2Extension4 _
                    + objRdData.RoomsInRoofStudArea1Extension4 * objRdData.RoomsInRoofStudUValue1Extension4 + objRdData.RoomsInRoofStudArea2Extension4 * objRdData.RoomsInRoofStudUValue2Extension4 _
                    + objRdData.RoomsInRoofGableArea1Extension4 * objRdData.RoomsInRoofGableUValue1Extension4 + objRdData.RoomsInRoofGableArea2Extension4 * objRdData.RoomsInRoofGableUValue2Extension4

                dblAreaSum = objRdData.RoomsInRoofCeilingArea1Extension4 + objRdData.RoomsInRoofCeilingArea2Extension4 + objRdData.RoomsInRoofSlopeArea1Extension4 + objRdData.RoomsInRoofSlopeArea2Extension4 _
                           + objRdData.RoomsInRoofStudArea1Extension4 + objRdData.RoomsInRoofStudArea2Extension4 + objRdData.RoomsInRoofGableArea1Extension4 + objRdData.RoomsInRoofGableArea2Extension4

                dblU1 = dblLRC / dblAreaSum
                dblLG = Maximum(objRdData.RoomsInRoofCeilingUValue1Extension4, _
                                objRdData.RoomsInRoofCeilingUValue2Extension4, _
                                objRdData.RoomsInRoofSlopeUValue1Extension4, _
                                objRdData.RoomsInRoofSlopeUValue2Extension4, _
                                objRdData.RoomsInRoofStudUValue1Extension4, _
                                objRdData.RoomsInRoofStudUValue2Extension4, _
                                objRdData.RoomsInRoofGableUValue1Extension4, _
                                objRdData.RoomsInRoofGableUValue2Extension4)
            Else
                If objRdData.RoomsInRoofCeilingUValue1Extension4 = objRdData.RoomsInRoofGableUValue1Extension4 Then
                    'U-value of whole Room in Roof is the same as U-value of Ceiling and Gable
                    dblU1 = objRdData.RoomsInRoofCeilingUValue1Extension4
                Else
                    'Average U-value
                    dblLRC = objRdData.RoomsInRoofGableUValue1Extension4 * objRdData._RoofWallAreaExtension4 + objRdData.RoomsInRoofCeilingUValue1Extension4 * objRdData.RoofFloorAreaExtension4
                    dblAreaSum = objRdData._RoofWallAreaExtension4 + objRdData.RoofFloorAreaExtension4
                    dblU1 = dblLRC / dblAreaSum
                End If
                dblLG = 0
            End If

            strDescription = GetRoofDescription("Roof", objRdData.RoomsInRoofInsulationTypeExtension4, objRdData.RoomsInRoofInsulationThicknessExtension4, objRdData.RoomsInRoofKnownExtension4, dblU1, objRdData.RoofConstructionExtension4, dblLG)
        End If

        blnNewRoof = (objRdData.AgeBandRoofExtension4 <> s_NA)
        If blnNewRoof Then
            fNoEnergyBanding = True
            intE = GetRoofEnergyRating("Roof", dblU1)

            'Energy banding
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Roof", strType, strDescription, dblU1, intE, dblArea1, "Rooms-in-Roof (Extension 4), U=" + CStr(RoundUp(dblU1, 2)))
        End If

        RDCalculateEnergyBanding_MergeEnvelopes(objBanding, "Roof")
        ' Merging always runs. Pruning against the unrounded roof total runs only when
        ' fNoEnergyBanding is True, so a group holding only the main "(another dwelling above)"
        ' entry is merged but not pruned.
        If fNoEnergyBanding Then RDCalculateEnergyBanding_DeleteExcessEnvelopes(objBanding, "Roof", dblEnv, False)

        'ENERGY BANDING - FLOORS
        intCount = -1
        If fWelshEPC Then
            strType = "Llawr"
        Else
            strType = "Floor"
        End If

        ' The floor total uses each envelope's gross Area, whereas walls use AreaNet. The main
        ' ground floor always counts. An extension ground floor counts only when the extension
        ' exists and RDIsGroundFloorExposed returns True for its floor type.
        dblEnv = 0
        'Areas of floors
        dblEnv = dblEnv + objData.Envelopes(intGroundFloorIndex).Area
        ' Exposed floors add to the total when the matching class flag (fExposedFloorMain or
        ' fExposedFloorExtension1 to 4) is set; this method reads those flags but never sets them.
        ' No entry is added for any exposed floor envelope, so their area only reaches the pruning
        ' step.
        If fExposedFloorMain Then dblEnv = dblEnv + objData.Envelopes(intExposedFloorIndex).Area
        If objRdData.AgeBandExtension <> s_NA And RDIsGroundFloorExposed(objRdData.GroundFloorTypeExtension) Then
            dblEnv = dblEnv + objData.Envelopes(intGroundFloorExtensionIndex).Area
        End If
        If fExposedFloorExtension1 Then dblEnv = dblEnv + objData.Envelopes(intExposedFloorExtensionIndex).Area

        If objRdData.AgeBandExtension2 <> s_NA And RDIsGroundFloorExposed(objRdData.GroundFloorTypeExtension2) Then
            dblEnv = dblEnv + objData.Envelopes(intGroundFloorExtension2Index).Area
        End If
        If fExposedFloorExtension2 Then dblEnv = dblEnv + objData.Envelopes(intExposedFloorExtension2Index).Area

        If objRdData.AgeBandExtension3 <> s_NA And RDIsGroundFloorExposed(objRdData.GroundFloorTypeExtension3) Then
            dblEnv = dblEnv + objData.Envelopes(intGroundFloorExtension3Index).Area
        End If
        If fExposedFloorExtension3 Then dblEnv = dblEnv + objData.Envelopes(intExposedFloorExtension3Index).Area

        If objRdData.AgeBandExtension4 <> s_NA And RDIsGroundFloorExposed(objRdData.GroundFloorTypeExtension4) Then
            dblEnv = dblEnv + objData.Envelopes(intGroundFloorExtension4Index).Area
        End If
        If fExposedFloorExtension4 Then dblEnv = dblEnv + objData.Envelopes(intExposedFloorExtension4Index).Area
        objBanding._RdTotalFloorArea = RoundUp(dblEnv, 2)

        'MAIN PART OF THE DWELLING - Ground Floor
        dblArea1 = objData.Envelopes(intGroundFloorIndex).Area
        strDescription = GetFloorDescription(objRdData.DwellingType1, objRdData.GroundFloorType, objData.FloorType, objRdData.GroundFloorInsulation, objRdData._GroundFloorInsulationThicknessAssumed, objData.Envelopes(intGroundFloorIndex).UValue)
        ' The floor type decides whether there is an entry. "Another Dwelling Below" still gets
        ' one, "Same Dwelling Below" gets none, and any other type gets one. The flag for a
        ' separate heating system is set only in that last case: it is True for a Flat or
        ' Maisonette whose floor type is "Ground Floor".
        If objRdData.GroundFloorType = "Another Dwelling Below" Then
            fNewFloors = True
        ElseIf objRdData.GroundFloorType = "Same Dwelling Below" Then
            'Same as previous Floor
            fNewFloors = False
        Else
            fNewFloors = True
            'Set flag if Ground Floor is separate from the rest of Floors
            blnFloorSeparateHeatingSystem = (objRdData.DwellingType1 = "Flat" Or objRdData.DwellingType1 = "Maisonette") And objRdData.GroundFloorType = "Ground Floor"
        End If
        ' Every floor entry has rating 0. Its U-value and area come straight from the ground-floor
        ' envelope, and its label adds an insulation thickness part between the U-value and the
        ' area.
        If fNewFloors Then
            intE = 0
            strName = ", A=" + CStr(objData.Envelopes(intGroundFloorIndex).Area)
            strUValue = ", U=" + CStr(RoundUp(objData.Envelopes(intGroundFloorIndex).UValue, 2))
            ' IIf evaluates both branches, so the ", I=" text is built even when the thickness is
            ' s_NA. In that case Nothing is chosen and the label gets no insulation part. Example:
            ' thickness "50" with U 0.25 and area 45 gives "<name>, U=0.25, I=50, A=45".
            strInsulationThickness = CStr(IIf(objRdData.GroundFloorInsulationThickness = s_NA, Nothing, ", I=" + objRdData.GroundFloorInsulationThickness))
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Floor", strType, strDescription, objData.Envelopes(intGroundFloorIndex).UValue, intE, objData.Envelopes(intGroundFloorIndex).Area, objData.Envelopes(intGroundFloorIndex).Name + strUValue + strInsulationThickness + strName)
        End If

        'EXTENSION 1
        If objRdData.AgeBandExtension <> s_NA Then
            dblArea1 = objData.Envelopes(intGroundFloorExtensionIndex).Area
            ' An extension's floor description is built only when the extension exists, and only
            ' the extension's own floor-type field and derived floor type are passed.
            strDescription = GetFloorDescription(objRdData.DwellingType1, objRdData.GroundFloorTypeExtension, objRdData._FloorTypeExtension, objRdData.GroundFloorInsulationExtension, objRdData._GroundFloorInsulationThicknessAssumedExtension, objData.Envelopes(intGroundFloorExtensionIndex).UValue)
        End If
        ' For extensions, "Another Dwelling Below" is tested first. After that, an s_NA age band
        ' or "Same Dwelling Below" suppresses the entry, and any other type adds one. Extensions
        ' never touch the separate-heating flag.
        If objRdData.GroundFloorTypeExtension = "Another Dwelling Below" Then
            fNewFloors = True
        ElseIf objRdData.AgeBandExtension = s_NA Or objRdData.GroundFloorTypeExtension = "Same Dwelling Below" Then
            'Same as previous Floor
            fNewFloors = False
        Else
            fNewFloors = True
        End If
        If fNewFloors Then
            intE = 0
            strName = ", A=" + CStr(objData.Envelopes(intGroundFloorExtensionIndex).Area)
            strUValue = ", U=" + CStr(RoundUp(objData.Envelopes(intGroundFloorExtensionIndex).UValue, 2))
            strInsulationThickness = CStr(IIf(objRdData.GroundFloorInsulationThicknessExtension = s_NA, Nothing, ", I=" + objRdData.GroundFloorInsulationThicknessExtension))
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Floor", strType, strDescription, objData.Envelopes(intGroundFloorExtensionIndex).UValue, intE, objData.Envelopes(intGroundFloorExtensionIndex).Area, objData.Envelopes(intGroundFloorExtensionIndex).Name + strUValue + strInsulationThickness + strName)
        End If

        'EXTENSION 2
        If objRdData.AgeBandExtension2 <> s_NA Then
            dblArea1 = objData.Envelopes(intGroundFloorExtension2Index).Area
            strDescription = GetFloorDescription(objRdData.DwellingType1, objRdData.GroundFloorTypeExtension2, objRdData._FloorTypeExtension2, objRdData.GroundFloorInsulationExtension2, objRdData._GroundFloorInsulationThicknessAssumedExtension2, objData.Envelopes(intGroundFloorExtension2Index).UValue)
        End If
        ' Extension 2 follows the same three-way floor decision, using its own floor type and age
        ' band.
        If objRdData.GroundFloorTypeExtension2 = "Another Dwelling Below" Then
            fNewFloors = True
        ElseIf objRdData.AgeBandExtension2 = s_NA Or objRdData.GroundFloorTypeExtension2 = "Same Dwelling Below" Then
            'Same as previous Floor
            fNewFloors = False
        Else
            fNewFloors = True
        End If
        If fNewFloors Then
            intE = 0
            strName = ", A=" + CStr(objData.Envelopes(intGroundFloorExtension2Index).Area)
            strUValue = ", U=" + CStr(RoundUp(objData.Envelopes(intGroundFloorExtension2Index).UValue, 2))
            strInsulationThickness = CStr(IIf(objRdData.GroundFloorInsulationThicknessExtension2 = s_NA, Nothing, ", I=" + objRdData.GroundFloorInsulationThicknessExtension2))
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Floor", strType, strDescription, objData.Envelopes(intGroundFloorExtension2Index).UValue, intE, objData.Envelopes(intGroundFloorExtension2Index).Area, objData.Envelopes(intGroundFloorExtension2Index).Name + strUValue + strInsulationThickness + strName)
        End If

        'EXTENSION 3
        If objRdData.AgeBandExtension3 <> s_NA Then
            dblArea1 = objData.Envelopes(intGroundFloorExtension3Index).Area
            strDescription = GetFloorDescription(objRdData.DwellingType1, objRdData.GroundFloorTypeExtension3, objRdData._FloorTypeExtension3, objRdData.GroundFloorInsulationExtension3, objRdData._GroundFloorInsulationThicknessAssumedExtension3, objData.Envelopes(intGroundFloorExtension3Index).UValue)
        End If
        ' Extension 3 follows the same three-way floor decision, using its own fields and envelope
        ' index.
        If objRdData.GroundFloorTypeExtension3 = "Another Dwelling Below" Then
            fNewFloors = True
        ElseIf objRdData.AgeBandExtension3 = s_NA Or objRdData.GroundFloorTypeExtension3 = "Same Dwelling Below" Then
            'Same as previous Floor
            fNewFloors = False
        Else
            fNewFloors = True
        End If
        If fNewFloors Then
            intE = 0
            strName = ", A=" + CStr(objData.Envelopes(intGroundFloorExtension3Index).Area)
            strUValue = ", U=" + CStr(RoundUp(objData.Envelopes(intGroundFloorExtension3Index).UValue, 2))
            strInsulationThickness = CStr(IIf(objRdData.GroundFloorInsulationThicknessExtension3 = s_NA, Nothing, ", I=" + objRdData.GroundFloorInsulationThicknessExtension3))
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Floor", strType, strDescription, objData.Envelopes(intGroundFloorExtension3Index).UValue, intE, objData.Envelopes(intGroundFloorExtension3Index).Area, objData.Envelopes(intGroundFloorExtension3Index).Name + strUValue + strInsulationThickness + strName)
        End If

        'EXTENSION 4
        If objRdData.AgeBandExtension4 <> s_NA Then
            dblArea1 = objData.Envelopes(intGroundFloorExtension4Index).Area
            strDescription = GetFloorDescription(objRdData.DwellingType1, objRdData.GroundFloorTypeExtension4, objRdData._FloorTypeExtension4, objRdData.GroundFloorInsulationExtension4, objRdData._GroundFloorInsulationThicknessAssumedExtension4, objData.Envelopes(intGroundFloorExtension4Index).UValue)
        End If
        ' Extension 4 is the last floor part added before the group is merged and pruned.
        If objRdData.GroundFloorTypeExtension4 = "Another Dwelling Below" Then
            fNewFloors = True
        ElseIf objRdData.AgeBandExtension4 = s_NA Or objRdData.GroundFloorTypeExtension4 = "Same Dwelling Below" Then
            'Same as previous Floor
            fNewFloors = False
        Else
            fNewFloors = True
        End If
        If fNewFloors Then
            intE = 0
            strName = ", A=" + CStr(objData.Envelopes(intGroundFloorExtension4Index).Area)
            strUValue = ", U=" + CStr(RoundUp(objData.Envelopes(intGroundFloorExtension4Index).UValue, 2))
            strInsulationThickness = CStr(IIf(objRdData.GroundFloorInsulationThicknessExtension4 = s_NA, Nothing, ", I=" + objRdData.GroundFloorInsulationThicknessExtension4))
            RDCalculateEnergyBanding_AddEnvelope(objBanding, intCount, "Floor", strType, strDescription, objData.Envelopes(intGroundFloorExtension4Index).UValue, intE, objData.Envelopes(intGroundFloorExtension4Index).Area, objData.Envelopes(intGroundFloorExtension4Index).Name + strUValue + strInsulationThickness + strName)
        End If

        RDCalculateEnergyBanding_MergeEnvelopes(objBanding, "Floor")
        ' Floors are merged and then pruned against the unrounded floor total. The floor group is
        ' the only one whose pruning call can pass True as the fourth argument, through the
        ' separate-heating flag.
        RDCalculateEnergyBanding_DeleteExcessEnvelopes(objBanding, "Floor", dblEnv, blnFloorSeparateHeatingSystem)

        'Determine if Space and Water heating is from ESH or OH systems
        Dim blnNoH As Boolean = objRdData.PrimaryHeatingType1 = "None"
        'Space heating
        Dim fESH As Boolean
        Dim fOHS As Boolean
        ' fESH and fOHS start False and are passed, with the input, SAP data and results, to
        ' SwitchHeatingSystemsElements before CalculateEnergyBanding reads them. blnNoH, computed
        ' above, is True only when PrimaryHeatingType1 is "None".
        SwitchHeatingSystemsElements(objRdData, objData, objCalc, fESH, fOHS)

        'HW heating
        Dim fNoWaterHeating As Boolean
        Dim fWaterHeatingFromSH As Boolean
        Dim fWaterHeatingFromElectricImmersionFromSH As Boolean
        ' Water heating of "None" sets the no-water-heating flag. The immersion flag needs both
        ' water heating "From main heating system" and IsWH_ElectricImmersion returning True for
        ' the SAP data's hot-water type. A main-system supply with a non-immersion type therefore
        ' gives False.
        fNoWaterHeating = objRdData.WaterHeatingType = "None"
        fWaterHeatingFromSH = objRdData.WaterHeatingType = "From main heating system"
        fWaterHeatingFromElectricImmersionFromSH = (fWaterHeatingFromSH And IsWH_ElectricImmersion(objData.HotWaterHeatingType))

        ' CalculateEnergyBanding receives the three element groups through objBanding, together
        ' with the heating flags and the input's ElectricImmersionSeparateCylinder. The
        ' from-main-system flag on its own is not passed, only its combination with the immersion
        ' test.
        CalculateEnergyBanding(objData, objCalc, objBanding, fESH, blnNoH, fOHS, fNoWaterHeating, fWaterHeatingFromElectricImmersionFromSH, objRdData.ElectricImmersionSeparateCylinder)

        'Close Connection
        sqlCloseConnection()
    End Sub

End Class
