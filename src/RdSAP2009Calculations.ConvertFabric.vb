Option Compare Text

Imports System.Reflection

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

    ''' <summary>
    ''' What the conversion works out for one building part (0 the main property, 1 to 4 the
    ''' extensions) before its walls, windows, roof and floors are added.
    ''' </summary>
    Private Structure RDBuildingPart
        Dim fPresent As Boolean
        Dim intStoreys As Integer
        Dim intLevel As Integer
        Dim dblWallThickness As Double
        Dim aintFloor() As Integer
        Dim intWall As Integer
        Dim dblFloorArea As Double
        Dim dblGreatestArea As Double
        Dim dblGrossWallArea As Double
        Dim dblAltWallArea As Double
        Dim dblWindowArea As Double
        Dim dblRooflightArea As Double
    End Structure

    Private Shared ReadOnly astrRDPartName() As String = {"Main Property", "Extension 1", "Extension 2", "Extension 3", "Extension 4"}
    Private Shared ReadOnly astrRDPartLocation() As String = {"Main Property", "Extension (1)", "Extension (2)", "Extension (3)", "Extension (4)"}
    Private Shared ReadOnly astrRDStorey() As String = {"Ground", "First", "Second", "Third", "Fourth", "Fifth", "Sixth", "Seventh"}

    ''' <summary>
    ''' The survey field of building part intPart: in strName "#" stands for its suffix Main,
    ''' Extension, Extension2 ... and "%" for its suffix none, Extension, Extension2 ..., as the
    ''' survey names them (e.g. "WallConstruction#", "GroundFloorArea%", "WallConstruction%Alt").
    ''' </summary>
    Private Function RDPartField(ByVal strName As String, ByVal intPart As Integer) As FieldInfo
        Dim strSuffix As String = If(intPart = 0, "", "Extension" & If(intPart > 1, CStr(intPart), ""))
        Return GetType(RdSAP2009Data).GetField(strName.Replace("#", If(intPart = 0, "Main", strSuffix)).Replace("%", strSuffix))
    End Function

    Private Function RDPartValue(ByVal objSurvey As ValueType, ByVal strName As String, ByVal intPart As Integer) As Object
        Return RDPartField(strName, intPart).GetValue(objSurvey)
    End Function

    Private Sub RDSetPartValue(ByVal objSurvey As ValueType, ByVal strName As String, ByVal intPart As Integer, ByVal objValue As Object)
        RDPartField(strName, intPart).SetValue(objSurvey, objValue)
    End Sub

    ''' <summary>
    ''' Sets the envelope or opening index field of building part intPart ("%" in strName as in
    ''' RDPartField, e.g. "intWall1%Index").
    ''' </summary>
    Private Sub RDSetIndex(ByVal strName As String, ByVal intPart As Integer, ByVal intIndex As Integer)
        Dim strSuffix As String = If(intPart = 0, "", "Extension" & If(intPart > 1, CStr(intPart), ""))
        GetType(RdSAP2009Calculations).GetField(strName.Replace("%", strSuffix), BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Me, intIndex)
    End Sub

    ''' <summary>
    ''' The building parts, main property and extensions 1 to 4, each with its own age band,
    ''' storeys, walls, roof and floors: S3.4 storey levels (an extension of a house whose lowest
    ''' floor is not on the ground starts one storey up), S3.5 internal dimensions storey by storey
    ''' for the whole dwelling with the main wall thickness, S3.6 storey heights (0.25 m added above
    ''' the lowest storey of each part, and to that too over the same dwelling), rooms in the roof
    ''' (S3.9), walls with alternative and sheltered walls, windows (Table S4 for the whole dwelling
    ''' shared out by floor area, or measured), doors in the main property, roofs (S3.8: the
    ''' greatest floor area, less rooms in the roof and rooflights), lowest and exposed floors, then
    ''' the conservatory and the living area (Table S16). The derived U-values and areas the energy
    ''' banding and heat demand read go back into the survey.
    ''' </summary>
    Private Sub RDConvertBuildingParts(ByRef objRdData As RdSAP2009Data, ByRef objData As SAP2009Data)
        Dim adblLivingAreaFraction() As Double = {0.75, 0.5, 0.3, 0.25, 0.21, 0.18, 0.16, 0.14, 0.13, 0.12, 0.11, 0.1, 0.1, 0.09, 0.09}
        Dim aPart(4) As RDBuildingPart
        Dim adblLevelArea(8) As Double
        Dim adblLevelPerimeter(8) As Double
        Dim objSurvey As ValueType = objRdData
        Dim fHouse As Boolean = objRdData.DwellingType1 = "House" Or objRdData.DwellingType1 = "Bungalow"
        Dim fMeasuredWindows As Boolean = objRdData.WindowAreaMain = "Much Less than Typical" Or objRdData.WindowAreaMain = "Much Greater than Typical"
        Dim dblTFA As Double = 0
        Dim dblPratio As Double
        Dim dblAratio As Double
        Dim dblWindowArea As Double = 0
        Dim dblDoorArea As Double = objRdData.NoOfDoors * 1.85
        Dim dblCorridorWallArea As Double = 0
        Dim strType As String
        Dim intIndex As Integer
        Dim p, i As Integer

        ' The parts present, their storeys and levels, wall thickness (Table S3 unless measured),
        ' and the dwelling's area and perimeter on each level for the internal dimensions.
        For p = 0 To 4
            strType = RDPartValue(objSurvey, "AgeBand#", p)
            aPart(p).fPresent = p = 0 Or (strType <> Nothing And strType <> s_NA)
            If Not aPart(p).fPresent Then Continue For
            aPart(p).intStoreys = Math.Min(CInt(RDPartValue(objSurvey, "NoOfStoreys%", p)), 8)
            strType = RDPartValue(objSurvey, "GroundFloorType%", p)
            aPart(p).intLevel = If(p > 0 And fHouse And strType <> Nothing And strType <> "Ground Floor", 1, 0)
            If RDPartValue(objSurvey, "WallThicknessKnown#", p) Then
                aPart(p).dblWallThickness = RDPartValue(objSurvey, "WallThickness#", p)
            Else
                aPart(p).dblWallThickness = RDCalculateWallThickness(objRdData.Region, RDPartValue(objSurvey, "AgeBand#", p), RDPartValue(objSurvey, "WallConstruction#", p),
                                                                     RDPartValue(objSurvey, "WallInsulation#", p))
            End If
            ReDim aPart(p).aintFloor(7)
            For i = 0 To aPart(p).intStoreys - 1
                adblLevelArea(aPart(p).intLevel + i) += RDPartValue(objSurvey, astrRDStorey(i) & "FloorArea%", p)
                adblLevelPerimeter(aPart(p).intLevel + i) += RDPartValue(objSurvey, astrRDStorey(i) & "FloorPerimeter%", p)
            Next
        Next

        ' The storeys: gross wall area (internal perimeter times storey height) and greatest floor
        ' area of each part; then its room in the roof, measured internally.
        For p = 0 To 4
            If Not aPart(p).fPresent Then Continue For
            strType = RDPartValue(objSurvey, "GroundFloorType%", p)
            For i = 0 To aPart(p).intStoreys - 1
                intIndex = 0
                RDAddInternalFloor(objData, intIndex, astrRDStorey(i) & " Floor (" & astrRDPartName(p) & ")", aPart(p).intLevel + i, aPart(p).intLevel + aPart(p).intStoreys,
                                   RDPartValue(objSurvey, astrRDStorey(i) & "FloorArea%", p),
                                   RDPartValue(objSurvey, astrRDStorey(i) & "FloorHeight%", p) + If(i > 0 Or strType = "Same Dwelling Below", 0.25, 0),
                                   RDPartValue(objSurvey, astrRDStorey(i) & "FloorPerimeter%", p))
                RDConvertToInternalDimensions(objData, objRdData, aPart(p).intLevel + i, aPart(p).intLevel + aPart(p).intStoreys, dblTFA, dblPratio, dblAratio,
                                              aPart(0).dblWallThickness, adblLevelPerimeter(aPart(p).intLevel + i), adblLevelArea(aPart(p).intLevel + i))
                aPart(p).aintFloor(i) = intIndex
                RDSetIndex("int" & astrRDStorey(i) & "Floor%Index", p, intIndex)
                With objData.Envelopes(intIndex)
                    aPart(p).dblGrossWallArea += .Perimeter * .Height
                    aPart(p).dblGreatestArea = Math.Max(aPart(p).dblGreatestArea, .Area)
                    aPart(p).dblFloorArea += .Area
                End With
            Next
            If RDPartValue(objSurvey, "AgeBandRoof%", p) <> s_NA Then
                intIndex = 0
                RDAddRoofFloor(objData, intIndex, "Roof Room (" & astrRDPartName(p) & ")", RDPartValue(objSurvey, "AgeBandRoof%", p), aPart(p).intLevel + aPart(p).intStoreys,
                               RDPartValue(objSurvey, "RoofFloorArea%", p), dblTFA)
                RDSetIndex("intRoofFloor%Index", p, intIndex)
                aPart(p).dblFloorArea += objData.Envelopes(intIndex).Area
            End If
        Next

        ' Walls: each part's own, its alternative wall (given net of openings) and, for a flat on
        ' an unheated corridor, the sheltered wall to it in the main property.
        For p = 0 To 4
            If aPart(p).fPresent Then RDConvertWalls(objSurvey, objData, p, aPart(p), dblCorridorWallArea)
        Next

        ' Windows: Table S4 for the whole dwelling (its main age band and floor area without the
        ' conservatory), 25% less or more than typical, shared out by floor area; or measured.
        If fMeasuredWindows Then
            RDConvertMeasuredWindows(objRdData, objData, aPart)
        ElseIf objRdData.WindowAreaMain = "Typical" Or objRdData.WindowAreaMain = "Less than Typical" Or objRdData.WindowAreaMain = "Greater than Typical" Then
            dblWindowArea = RDCalculateWindowArea(objRdData.DwellingType1, objRdData.AgeBandMain, dblTFA)
            If objRdData.WindowAreaMain = "Less than Typical" Then dblWindowArea *= 0.75
            If objRdData.WindowAreaMain = "Greater than Typical" Then dblWindowArea *= 1.25
            For p = 0 To 4
                If aPart(p).fPresent Then
                    RDConvertTypicalWindows(objRdData, objData, p, dblWindowArea * aPart(p).dblFloorArea / dblTFA,
                                            aPart(p).dblGrossWallArea - aPart(p).dblAltWallArea - If(p = 0, dblDoorArea + dblCorridorWallArea, 0), aPart(p).dblWindowArea)
                End If
            Next
        End If

        ' S3.7: doors of 1.85 m² in the main property; Table S15: uninsulated doors 3.0 (2.0 in
        ' age band K), insulated doors as given.
        If objRdData.NoOfDoors > objRdData.NoOfInsulatedDoors Then
            RDAddWindowConservatory(objData, intDoorIndex, sapOpeningType.sapOpeningType_DoorSolidWooden, "Doors (Main Property)", lngOrientationUnknown, lngGlazingCodeWoodenDoor,
                                    CDbl(IIf(objRdData.AgeBandMain = "K", 2.0, 3.0)), 0, (objRdData.NoOfDoors - objRdData.NoOfInsulatedDoors) * 1.85)
        End If
        If objRdData.NoOfInsulatedDoors > 0 Then
            RDAddWindowConservatory(objData, intInsulatedDoorIndex, sapOpeningType.sapOpeningType_DoorSolidWooden, "Insulated Doors (Main Property)", lngOrientationUnknown, lngGlazingCodeWoodenDoor,
                                    objRdData.DoorsUValue, 0, objRdData.NoOfInsulatedDoors * 1.85)
        End If

        ' Openings are not attached to an envelope, so each wall carries its net area itself.
        For p = 0 To 4
            If Not aPart(p).fPresent Then Continue For
            With objData.Envelopes(aPart(p).intWall)
                .AreaGross = aPart(p).dblGrossWallArea - aPart(p).dblAltWallArea - If(p = 0, dblCorridorWallArea, 0)
                .AreaNet = .AreaGross - aPart(p).dblWindowArea - If(p = 0, dblDoorArea, 0)
                .Area = .AreaNet
            End With
            RDConvertRoofs(objSurvey, objData, p, aPart(p))
            RDConvertFloors(objSurvey, objData, p, aPart(p))
        Next
        objRdData = CType(objSurvey, RdSAP2009Data)

        RDConvertConservatory(objRdData, objData)

        ' The whole dwelling: its storeys (rooms in the roof count as one), floor area and the
        ' living area of Table S16.
        dblTFA = 0
        Dim lstLevels As New List(Of Integer)
        For Each objEnvelope As SAP2009Data_Envelopes In objData.Envelopes
            If IsEnvelopeTypeFloor(objEnvelope.EnvelopeTypeCode) Then
                dblTFA += objEnvelope.Area
                If Not lstLevels.Contains(objEnvelope.Storey) Then lstLevels.Add(objEnvelope.Storey)
            End If
        Next
        objData.NoOfStoreys = lstLevels.Count
        objData.LivingRoomArea = dblTFA * adblLivingAreaFraction(Math.Min(Math.Max(objRdData.NoOfRooms, 1), 15) - 1)
    End Sub

    ''' <summary>
    ''' The walls of part intPart: its main wall (Tables S6 to S8, or known), its alternative wall
    ''' and in the main property of a flat or maisonette off an unheated corridor the sheltered wall
    ''' to it, of the corridor wall length times the room height, with the U-value of the main
    ''' wall (or of a sheltered alternative wall) behind the corridor's 0.4 m²K/W. Their gross
    ''' areas come off the part's walls.
    ''' </summary>
    Private Sub RDConvertWalls(ByVal objSurvey As ValueType, ByRef objData As SAP2009Data, ByVal p As Integer, ByRef objPart As RDBuildingPart, ByRef dblCorridorWallArea As Double)
        Dim objRdData As RdSAP2009Data = CType(objSurvey, RdSAP2009Data)
        Dim strAgeBand As String = RDPartValue(objSurvey, "AgeBand#", p)
        Dim strConstruction As String = RDPartValue(objSurvey, "WallConstruction%Alt", p)
        Dim fSheltered As Boolean = p = 0 And objRdData.WallShelteredAlt
        Dim dblThickness As Double
        Dim intIndex As Integer = 0
        Dim intAltIndex As Integer = 0
        Dim dblU As Double

        RDAddExternalWall(objData, intIndex, "Walls (" & astrRDPartName(p) & ")", objRdData.Region, strAgeBand, RDPartValue(objSurvey, "WallConstruction#", p),
                          RDPartValue(objSurvey, "WallInsulation#", p), RDPartValue(objSurvey, "WallUValueKnown#", p), RDPartValue(objSurvey, "WallUValue#", p),
                          RDPartValue(objSurvey, "WallInsulationThickness#", p), objPart.dblWallThickness, RDPartValue(objSurvey, "WallDryLiningPresent#", p))
        RDSetIndex("intWall1%Index", p, intIndex)
        objPart.intWall = intIndex
        RDSetPartValue(objSurvey, "WallUValue#", p, objData.Envelopes(intIndex).UValue)
        dblU = objData.Envelopes(intIndex).UValue

        If strConstruction <> Nothing And strConstruction <> s_NA Then
            If RDPartValue(objSurvey, "WallThicknessKnown%Alt", p) Then
                dblThickness = RDPartValue(objSurvey, "WallThickness%Alt", p)
            Else
                dblThickness = RDCalculateWallThickness(objRdData.Region, strAgeBand, strConstruction, RDPartValue(objSurvey, "WallInsulation%Alt", p))
            End If
            RDAddExternalWall(objData, intAltIndex, "Alternative Walls (" & astrRDPartName(p) & ")", objRdData.Region, strAgeBand, strConstruction,
                              RDPartValue(objSurvey, "WallInsulation%Alt", p), RDPartValue(objSurvey, "WallUValueKnown%Alt", p), RDPartValue(objSurvey, "WallUValue%Alt", p),
                              RDPartValue(objSurvey, "WallInsulationThickness%Alt", p), dblThickness, RDPartValue(objSurvey, "WallDryLiningPresent%Alt", p))
            RDSetIndex("intWall1%AltIndex", p, intAltIndex)
            RDSetPartValue(objSurvey, "WallUValue%Alt", p, objData.Envelopes(intAltIndex).UValue)
            With objData.Envelopes(intAltIndex)
                .Area = RDPartValue(objSurvey, "WallArea%Alt", p)
                If fSheltered Then
                    dblU = .UValue
                    .UValue = Math.Round(1 / (1 / .UValue + 0.4), 2)
                End If
                objPart.dblAltWallArea = .Area
            End With
        End If

        If p = 0 And (objRdData.DwellingType1 = "Flat" Or objRdData.DwellingType1 = "Maisonette") And objRdData.BlockCorridorType = "Unheated Corridor" Then
            ' A sheltered alternative wall is this wall: its area goes here.
            If fSheltered And intAltIndex > 0 Then
                objData.Envelopes(intAltIndex).Area = 0
                objPart.dblAltWallArea = 0
            End If
            dblCorridorWallArea = objRdData.BlockWallLength * objRdData.GroundFloorHeight
            RdAddRoofWall(objData, intCorridorWallIndex, "Sheltered Walls (Main Property)", dblCorridorWallArea, Math.Round(1 / (1 / dblU + 0.4), 2))
        End If
    End Sub

    ''' <summary>
    ''' Typical windows of part intPart: its share of the dwelling's window area, limited to 90%
    ''' of its facade, split by the multiple glazed percentage into multiple and single glazing.
    ''' </summary>
    Private Sub RDConvertTypicalWindows(ByVal objRdData As RdSAP2009Data, ByRef objData As SAP2009Data, ByVal p As Integer, ByVal dblWindowArea As Double,
                                        ByVal dblFacadeArea As Double, ByRef dblPartWindowArea As Double)
        Dim dblWindowArea1 As Double = dblWindowArea * CDbl(IIf(objRdData.DoubleGlazingPercentageMain > 0, objRdData.DoubleGlazingPercentageMain, 100)) / 100
        Dim dblWindowArea2 As Double = dblWindowArea - dblWindowArea1
        Dim intIndex As Integer = 0

        RDAdjustWindowArea(dblWindowArea, dblFacadeArea, objRdData.DoubleGlazingPercentageMain, dblWindowArea1, dblWindowArea2)
        RDAddTypicalWindow(objData, intIndex, "Windows (" & astrRDPartName(p) & ")",
                           If(objRdData.DoubleGlazingPercentageMain > 0, RDGetMultipleGlazingType(objRdData), RDGetSingleGlazingType(objRdData)), objRdData, dblWindowArea1)
        RDSetIndex("intWindow1%Index", p, intIndex)
        If dblWindowArea2 > 0 Then
            RDAddTypicalWindow(objData, intIndex, "Single Glazed Windows (" & astrRDPartName(p) & ")", RDGetSingleGlazingType(objRdData), objRdData, dblWindowArea2)
            RDSetIndex("intWindow2%Index", p, intIndex)
        End If
        dblPartWindowArea = dblWindowArea1 + dblWindowArea2
    End Sub

    ''' <summary>
    ''' S3.7: windows and rooflights measured one by one (up to 12) where the window area is much
    ''' less or much greater than typical, each in the building part it was recorded in; single
    ''' glazed windows (not rooflights) secondary glazed where the improvement applies it.
    ''' </summary>
    Private Sub RDConvertMeasuredWindows(ByVal objRdData As RdSAP2009Data, ByRef objData As SAP2009Data, ByRef aPart() As RDBuildingPart)
        Dim fTriple, fDouble, fSecondary As Boolean
        Dim dblDGArea, dblSGArea, dblAU As Double
        Dim strType As String
        Dim intIndex As Integer
        Dim p As Integer

        For w As Integer = 1 To intNoOfWindows
            objRdData.pSelectedIndex = w
            p = Array.IndexOf(astrRDPartLocation, objRdData.pWindowLocation)
            If p < 0 OrElse objRdData.pWindowArea <= 0 Then Continue For
            strType = objRdData.pWindowType
            If objRdData.ApplySecondaryGlazing And Not objRdData.pRooflight And Left(strType, 1) = "E" Then strType = "D"
            intIndex = 0
            RDAddWindowNonTypical(objData, intIndex, CStr(IIf(objRdData.pRooflight, "Rooflight ", "Window ")) & w & " (" & astrRDPartName(p) & ")", strType, objRdData.pRooflight,
                                  objRdData.pWindowOrientation, objRdData.pDoubleGlazingValuesKnown, objRdData.pDoubleGlazingUValue, objRdData.pDoubleGlazingGValue,
                                  objRdData.pDoubleGlazingSource, objRdData.pWindowArea, fTriple, fDouble, fSecondary, dblDGArea, dblSGArea, dblAU)
            GetType(RdSAP2009Calculations).GetField("intWindow" & w & "Index", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Me, intIndex)
            If Not objRdData.pRooflight Then aPart(p).dblWindowArea += objRdData.pWindowArea
        Next
    End Sub

    ''' <summary>
    ''' The roof of part intPart over its greatest floor area less its room in the roof and its
    ''' rooflights (Tables S9 and S10, or known), none under another dwelling or the same dwelling;
    ''' and its room in the roof (S3.9): by default a flat ceiling over its floor area and roof
    ''' walls of 11 √(floor area / 1.5) m² (8.25 √ where connected to another part), of the
    ''' room-in-roof U-values of their insulation (walls with a stated insulation thickness as
    ''' added insulation); measured, its ceilings, slopes, stud and gable walls as given. The
    ''' U-values go back to the survey, the slopes, studs and gables taking the wall's by default.
    ''' </summary>
    Private Sub RDConvertRoofs(ByVal objSurvey As ValueType, ByRef objData As SAP2009Data, ByVal p As Integer, ByRef objPart As RDBuildingPart)
        Dim objRdData As RdSAP2009Data = CType(objSurvey, RdSAP2009Data)
        Dim astrElement() As String = {"Ceiling", "Slope", "Stud", "Gable"}
        Dim astrElementName() As String = {"Ceiling", "Slope", "Stud Wall", "Gable Wall"}
        Dim astrIndex() As String = {"intRoofCeiling", "intRoofWall", "intRoofStudWall", "intRoofGableWall"}
        Dim strConstruction As String = RDPartValue(objSurvey, "RoofConstruction#", p)
        Dim strRoofRoomConstruction As String = If(IsRoofThatched(strConstruction), strConstruction, "Pitched (Slates or Tiles)")
        Dim strAgeBandRoof As String = RDPartValue(objSurvey, "AgeBandRoof%", p)
        Dim dblRoomArea As Double = If(strAgeBandRoof <> s_NA, CDbl(RDPartValue(objSurvey, "RoofFloorArea%", p)), 0)
        Dim dblRoofArea As Double = Math.Max(objPart.dblGreatestArea - dblRoomArea, 0)
        Dim strInsulationType, strWallThickness As String
        Dim dblCeilingU, dblWallU, dblWallArea, dblArea As Double
        Dim fMeasured As Boolean
        Dim intIndex As Integer = 0

        ' The roof U-value is kept in the survey for the energy banding, also with a dwelling above.
        If Not RDPartValue(objSurvey, "RoofUValueKnown#", p) Then
            RDSetPartValue(objSurvey, "RoofUValue#", p, RDCalculateRoofUValue(False, Nothing, strConstruction, RDPartValue(objSurvey, "RoofInsulationType#", p),
                                                                                RDPartValue(objSurvey, "RoofInsulationThickness#", p), RDPartValue(objSurvey, "AgeBand#", p),
                                                                                objRdData.Region, RDPartValue(objSurvey, "RoofInsulationExtra#", p)))
        End If
        dblRoofArea = Math.Max(RDAdjustRoofArea(objRdData, objData, dblRoofArea, astrRDPartLocation(p)), 0)
        RDSetPartValue(objSurvey, "_RoofArea%", p, dblRoofArea)
        If RDIsRoofExposed(strConstruction) Then
            RdAddRoof(objData, intIndex, "Roof (" & astrRDPartName(p) & ")", dblRoofArea, RDPartValue(objSurvey, "RoofUValue#", p))
            RDSetIndex("intRoof1%Index", p, intIndex)
        End If
        If strAgeBandRoof = s_NA Then Exit Sub

        ' A room in the roof whose U-values an improvement set as known without its areas keeps the
        ' default geometry, its walls merged into one element.
        For Each strElement As String In astrElement
            dblArea += RDPartValue(objSurvey, "RoomsInRoof" & strElement & "Area1#", p) + RDPartValue(objSurvey, "RoomsInRoof" & strElement & "Area2#", p)
        Next
        fMeasured = RDPartValue(objSurvey, "RoomsInRoofKnown#", p) And Not (fMergeRoofRooms And dblArea = 0)
        If fMeasured Then
            dblWallArea = 0
            For e As Integer = 0 To 3
                For n As Integer = 1 To 2
                    dblArea = RDPartValue(objSurvey, "RoomsInRoof" & astrElement(e) & "Area" & n & "#", p)
                    If dblArea <= 0 Then Continue For
                    intIndex = 0
                    If e < 2 Then
                        RdAddRoof(objData, intIndex, "Roof Room " & astrElementName(e) & " " & n & " (" & astrRDPartName(p) & ")", dblArea,
                                  RDPartValue(objSurvey, "RoomsInRoof" & astrElement(e) & "UValue" & n & "#", p))
                    Else
                        RdAddRoofWall(objData, intIndex, "Roof Room " & astrElementName(e) & " " & n & " (" & astrRDPartName(p) & ")", dblArea,
                                      RDPartValue(objSurvey, "RoomsInRoof" & astrElement(e) & "UValue" & n & "#", p))
                    End If
                    RDSetIndex(astrIndex(e) & If(n = 2, "2", "") & "%Index", p, intIndex)
                    If e > 0 Then dblWallArea += dblArea
                Next
            Next
        Else
            dblArea = RDPartValue(objSurvey, "RoofFloorArea%", p)
            dblWallArea = CDbl(IIf(RDPartValue(objSurvey, "RoomsInRoofConnected#", p), 8.25, 11)) * Math.Sqrt(dblArea / 1.5)
            If RDPartValue(objSurvey, "RoomsInRoofKnown#", p) Then
                dblCeilingU = RDPartValue(objSurvey, "RoomsInRoofCeilingUValue1#", p)
                dblWallU = RDPartValue(objSurvey, "RoomsInRoofSlopeUValue1#", p)
            Else
                strInsulationType = RDPartValue(objSurvey, "RoomsInRoofInsulationType#", p)
                strWallThickness = RDPartValue(objSurvey, "RoomsInRoofWallInsulationThickness#", p)
                dblCeilingU = RDCalculateRoofUValue(True, "Ceiling", strRoofRoomConstruction, strInsulationType, RDPartValue(objSurvey, "RoomsInRoofInsulationThickness#", p),
                                                    strAgeBandRoof, objRdData.Region, False)
                dblWallU = RDCalculateRoofUValue(True, "Wall", strRoofRoomConstruction, strInsulationType, If(strInsulationType = "All Elements", strWallThickness, RDPartValue(objSurvey, "RoomsInRoofInsulationThickness#", p)),
                                                 strAgeBandRoof, objRdData.Region, strInsulationType = "All Elements" And Val(strWallThickness) > 0)
                RDSetPartValue(objSurvey, "RoomsInRoofCeilingUValue1#", p, dblCeilingU)
                For Each strElement As String In {"Slope", "Stud", "Gable"}
                    RDSetPartValue(objSurvey, "RoomsInRoof" & strElement & "UValue1#", p, dblWallU)
                Next
            End If
            RdAddRoof(objData, intIndex, "Roof Room Ceiling (" & astrRDPartName(p) & ")", dblArea, dblCeilingU)
            RDSetIndex("intRoofCeiling%Index", p, intIndex)
            RdAddRoofWall(objData, intIndex, "Roof Room Walls (" & astrRDPartName(p) & ")", dblWallArea, dblWallU)
            RDSetIndex("intRoofWall%Index", p, intIndex)
        End If
        RDSetPartValue(objSurvey, "_RoofWallArea%", p, dblWallArea)
    End Sub

    ''' <summary>
    ''' The lowest floor of part intPart: its U-value (BS EN ISO 13370 on the part's internal area,
    ''' perimeter and wall thickness, or Table S12), floor type and envelope type; and an exposed
    ''' upper floor (S3.11), the part of a storey larger than the one below, which the storey's
    ''' own floor gives up.
    ''' </summary>
    Private Sub RDConvertFloors(ByVal objSurvey As ValueType, ByRef objData As SAP2009Data, ByVal p As Integer, ByRef objPart As RDBuildingPart)
        Dim objRdData As RdSAP2009Data = CType(objSurvey, RdSAP2009Data)
        Dim strAgeBand As String = RDPartValue(objSurvey, "AgeBand#", p)
        Dim strFloorType As String = Nothing
        Dim strThicknessAssumed As String = RDPartValue(objSurvey, "_GroundFloorInsulationThicknessAssumed%", p)
        Dim intLevel As Integer = RDPartValue(objSurvey, "ExposedFloorLevel%", p)
        Dim strType As String = RDPartValue(objSurvey, "ExposedFloorType%", p)
        Dim dblU As Double
        Dim intIndex As Integer = objPart.aintFloor(0)

        RDSetIndex("intGroundFloor%Index", p, intIndex)
        With objData.Envelopes(intIndex)
            RDCalculateGroundFloorValues(objRdData.Region, strAgeBand, RDPartValue(objSurvey, "GroundFloorType%", p), RDPartValue(objSurvey, "GroundFloorConstruction%", p),
                                         RDPartValue(objSurvey, "GroundFloorInsulation%", p), RDPartValue(objSurvey, "GroundFloorInsulationThickness%", p), .Area, .Perimeter,
                                         objPart.dblWallThickness, dblU, strFloorType, strThicknessAssumed)
            If RDPartValue(objSurvey, "GroundFloorUValueKnown%", p) Then dblU = RDPartValue(objSurvey, "GroundFloorUValue%", p)
            RDSetPartValue(objSurvey, "GroundFloorUValue%", p, dblU)
            RDSetPartValue(objSurvey, "_GroundFloorInsulationThicknessAssumed%", p, strThicknessAssumed)
            If p = 0 Then objData.FloorType = strFloorType Else RDSetPartValue(objSurvey, "_FloorType%", p, strFloorType)
            .UValue = dblU
            .EnvelopeTypeCode = RDGetFloorEnvelopeType(RDPartValue(objSurvey, "GroundFloorType%", p))
        End With

        If intLevel >= 1 And intLevel < objPart.intStoreys And strType <> Nothing And strType <> s_NA Then
            Dim objEnv As New SAP2009Data_Envelopes
            objEnv.Area = objData.Envelopes(objPart.aintFloor(intLevel)).Area - objData.Envelopes(objPart.aintFloor(intLevel - 1)).Area
            If objEnv.Area > 0 Then
                RDCalculateGroundFloorValues(objRdData.Region, strAgeBand, strType, Nothing, RDPartValue(objSurvey, "ExposedFloorInsulation%", p), Nothing, objEnv.Area, 0,
                                             objPart.dblWallThickness, dblU, Nothing, Nothing)
                If Not RDPartValue(objSurvey, "ExposedFloorUValueKnown%", p) Then RDSetPartValue(objSurvey, "ExposedFloorUValue%", p, dblU)
                objEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_ExposedFloor
                objEnv.Name = "Exposed Floor (" & astrRDPartName(p) & ")"
                objEnv.Storey = objPart.intLevel + intLevel
                objEnv.Height = objData.Envelopes(objPart.aintFloor(intLevel)).Height
                objEnv.UValue = RDPartValue(objSurvey, "ExposedFloorUValue%", p)
                objData.Envelopes(objPart.aintFloor(intLevel)).Area -= objEnv.Area
                RDAddEnvelope(objData, objEnv)
                RDSetIndex("intExposedFloor%Index", p, intEnvCount)
            End If
        End If
    End Sub

    ''' <summary>
    ''' S3.10: a conservatory that is not separated from the dwelling: its floor (a solid ground
    ''' floor on its area and glazed perimeter) and volume join the dwelling, its walls (perimeter
    ''' times height) and roof (its floor area) are glazing, double (3.1, roof 3.3) or single (4.8,
    ''' roof 5.1). Its height in storeys of the main property: each storey's room height, 0.25 m
    ''' between storeys, and half of the next for half a storey.
    ''' </summary>
    Private Sub RDConvertConservatory(ByVal objRdData As RdSAP2009Data, ByRef objData As SAP2009Data)
        Dim adblHeight() As Double = {objRdData.GroundFloorHeight, objRdData.FirstFloorHeight, objRdData.SecondFloorHeight, objRdData.ThirdFloorHeight}
        Dim dblStoreys As Double = Val(objRdData.ConservatoryHeight)
        Dim objEnv As New SAP2009Data_Envelopes
        Dim strFloorType As String = Nothing
        Dim dblU As Double

        objData.SeparatedConservatoryPresent = Left(objRdData.ConservatoryType, 9) = "Separated"
        If objRdData.ConservatoryType <> "Not Separated" Or objRdData.ConservatoryArea <= 0 Then Exit Sub

        For k As Integer = 0 To CInt(Math.Ceiling(dblStoreys)) - 1
            objEnv.Height += If(k > 0, 0.25, 0) + Math.Min(dblStoreys - k, 1) * adblHeight(Math.Min(k, 3))
        Next
        RDCalculateGroundFloorValues(objRdData.Region, objRdData.AgeBandMain, "Conservatory", Nothing, Nothing, Nothing, objRdData.ConservatoryArea, objRdData.ConservatoryPerimeter, 0,
                                     dblU, strFloorType, Nothing)
        objEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_GroundFloor
        objEnv.Name = "Conservatory Floor"
        objEnv.Area = objRdData.ConservatoryArea
        objEnv.Perimeter = objRdData.ConservatoryPerimeter
        objEnv.UValue = dblU
        RDAddEnvelope(objData, objEnv)
        intConservatoryFloorIndex = intEnvCount

        If objRdData.ConservatoryDoubleGlazed Then
            RDAddWindowConservatory(objData, intConservatoryWallIndex, sapOpeningType.sapOpeningType_Window, "Conservatory Walls", lngOrientationUnknown, lngGlazingCodeDoubleGlazedUPVC,
                                    3.1, 0.76, objRdData.ConservatoryPerimeter * objEnv.Height)
            RDAddWindowConservatory(objData, intConservatoryRoofIndex, sapOpeningType.sapOpeningType_RooflightLessThan70, "Conservatory Roof", lngOrientationUnknown,
                                    lngGlazingCodeDoubleGlazedUPVC, 3.3, 0.76, objRdData.ConservatoryArea)
        Else
            RDAddWindowConservatory(objData, intConservatoryWallIndex, sapOpeningType.sapOpeningType_Window, "Conservatory Walls", lngOrientationUnknown, lngGlazingCodeSingleGlazedWood,
                                    4.8, 0.85, objRdData.ConservatoryPerimeter * objEnv.Height)
            RDAddWindowConservatory(objData, intConservatoryRoofIndex, sapOpeningType.sapOpeningType_RooflightLessThan70, "Conservatory Roof", lngOrientationUnknown,
                                    lngGlazingCodeSingleGlazedWood, 5.1, 0.85, objRdData.ConservatoryArea)
        End If
    End Sub

    ''' <summary>
    ''' The envelope type of the lowest floor of a building part by its RdSAP floor type.
    ''' </summary>
    Private Function RDGetFloorEnvelopeType(ByVal strGroundFloorType As String) As sapEnvelopeType
        Select Case strGroundFloorType
            Case "Ground Floor" : Return sapEnvelopeType.sapEnvelopeType_GroundFloor
            Case "Another Dwelling Below" : Return sapEnvelopeType.sapEnvelopeType_PartyFloor
            Case "Same Dwelling Below" : Return sapEnvelopeType.sapEnvelopeType_InternalFloor
            Case Else : Return sapEnvelopeType.sapEnvelopeType_ExposedFloor
        End Select
    End Function

    ''' <summary>
    ''' The window type letter (as RDAddWindowNonTypical reads them) of the multiple glazing: the
    ''' installation date band of double glazing, D for secondary and F for triple glazing.
    ''' </summary>
    Private Function RDGetMultipleGlazingType(ByVal objRdData As RdSAP2009Data) As String
        Select Case objRdData.DoubleGlazingTypeMain
            Case "Secondary" : Return "D"
            Case "Triple" : Return "F"
            Case Else : Return Left(objRdData.DoubleGlazingInstalledMain, 1)
        End Select
    End Function

    ''' <summary>
    ''' Single glazing, or secondary glazing where the improvement applies it.
    ''' </summary>
    Private Function RDGetSingleGlazingType(ByVal objRdData As RdSAP2009Data) As String
        Return CStr(IIf(objRdData.ApplySecondaryGlazing, "D", "E"))
    End Function

    ''' <summary>
    ''' A typical window with the Table S14 U- and g-values of its type letter, or the known values
    ''' of the multiple glazing.
    ''' </summary>
    Private Sub RDAddTypicalWindow(ByRef objData As SAP2009Data, ByRef intWindowIndex As Integer, ByVal strName As String, ByVal strWindowType As String,
                                   ByVal objRdData As RdSAP2009Data, ByVal dblArea As Double)
        Dim lngGlazingCode As Long = lngGlazingCodeDoubleGlazedUPVC
        Dim dblUValue As Double = 3.1
        Dim dblGValue As Double = 0.76

        Select Case strWindowType
            Case "B" : dblUValue = 2.0 : dblGValue = REFERENCE_WINDOW_GVALUE
            Case "D" : lngGlazingCode = lngGlazingCodeSecondaryGlazedUPVC : dblUValue = 2.4
            Case "E" : lngGlazingCode = lngGlazingCodeSingleGlazedWood : dblUValue = 4.8 : dblGValue = 0.85
            Case "F" : lngGlazingCode = lngGlazingCodeTripleGlazedUPVC : dblUValue = 1.8 : dblGValue = 0.68
        End Select
        If objRdData.DoubleGlazingValuesKnown And strWindowType = RDGetMultipleGlazingType(objRdData) And objRdData.DoubleGlazingPercentageMain > 0 Then
            dblUValue = objRdData.DoubleGlazingUValue
            dblGValue = objRdData.DoubleGlazingGValue
        End If
        RDAddWindowTypical(objData, intWindowIndex, strName, lngGlazingCode, dblUValue, dblGValue, objRdData.DoubleGlazingSource, dblArea)
    End Sub

End Class
