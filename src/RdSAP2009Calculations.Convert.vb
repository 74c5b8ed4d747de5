Option Compare Text

Imports System.Data.SqlClient

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

    ''' <summary>
    ''' Expands the RdSAP 2009 (9.91) survey objRdData into the full SAP data objData by the rules
    ''' of SAP 2009 Appendix S, then rates it with CalculateSAP2009 into objCalc unless
    ''' fConvertOnly. The envelope and window index fields are left 1-based for RDAdjustIndexes, and
    ''' the derived U-values and areas are written back to objRdData, with the results of a SAP
    ''' rating that FormatReducedEnergyCalculatedFields saves. A missing required answer
    ''' stops the run with ErrorFieldNameRDSAP and ErrorPageIndexRDSAP set. fStandalone goes to
    ''' CalculateSAP2009, which shows its error message only then.
    ''' </summary>
    Public Function CalculateRDSAP2009(ByRef objRdData As RdSAP2009Data, ByRef objData As SAP2009Data, ByRef objCalc As SAP2009XMLresults,
                                       ByVal intCalculationType As sapCalculationType, ByVal fCalculateImprovements As Boolean,
                                       ByVal intImprovementIndex As Integer, ByVal strImprovementMeasure As String,
                                       ByVal fConvertOnly As Boolean, ByVal fStandalone As Boolean) As Boolean
        Dim fOpen As Boolean
        Dim fOK As Boolean

        CalculateRDSAP2009_Initialise()
        intRDSAPcounter += 1
        Me.fCalculateImprovements = fCalculateImprovements
        If fCalculateImprovements Then Me.strImprovementMeasure = strImprovementMeasure
        fWelshEPC = objRdData.WelshEPC

        fOpen = sqlIsConnectionOpen()
        If Not fOpen Then sqlOpenConnection()

        fOK = Not RDIsSurveyIncomplete(objRdData)
        If fOK Then
            objData = InitEnergyData()
            RDConvertGeneral(objRdData, objData)
            RDConvertMainProperty(objRdData, objData)
            RDConvertMainHeating(objRdData, objData)
            RDConvertWaterHeating(objRdData, objData)
            RDConvertVentilation(objRdData, objData)
            ' Slot 0 was never filled. The index fields keep counting from 1 until RDAdjustIndexes.
            RDDeleteEnvelope(objData, 0)
        End If

        If Not fOpen Then sqlCloseConnection()

        If fOK And Not fConvertOnly Then
            fOK = CalculateSAP2009(objData, objCalc, intCalculationType, fStandalone)
            If fOK And intCalculationType = sapCalculationType.sapCalculationType_SAP Then
                objRdData.SAPValue = objData.SAPValue
                objRdData.SAPrating = CInt(objData.SAPrating)
                objRdData.SAPBand = objData.SAPBand
                objRdData.EIValue = objData.EIValue
                objRdData.EIRating = CInt(objData.EIRating)
                objRdData.EIBand = objData.EIBand
                objRdData.RHISpaceHeating = objData.RHISpaceHeating
                objRdData.RHIWaterHeating = objData.RHIWaterHeating
                objRdData.CO2Emissions = objData.CO2Emissions
                objRdData.CO2EmissionsM2 = objData.CO2EmissionsM2
                objRdData.CO2EmissionsKG = objData.CO2EmissionsKG
                objRdData.PrimaryEnergy = objData.PrimaryEnergy
                objRdData.PrimaryEnergyM2 = objData.PrimaryEnergyM2
                objRdData.EnergyCost = objData.EnergyCost
                objRdData.EnergyCostM2 = objData.EnergyCostM2
            End If
            If Not fOK Then
                strErrorFieldNameRDSAP = ErrorFieldName
                lngErrorPageIndexRDSAP = ErrorPageIndex
            End If
        End If

        Return fOK
    End Function

    ''' <summary>
    ''' True when an answer the conversion cannot do without is empty; the first one found is
    ''' reported through the RdSAP error fields, with the input page that holds it.
    ''' </summary>
    Private Function RDIsSurveyIncomplete(ByVal objRdData As RdSAP2009Data) As Boolean
        With objRdData
            ' Or evaluates every test, and only the first missing answer is recorded.
            Return RDIsAnswerMissing(.DwellingType1, "DwellingType1", lsClassificationIndex) Or
                   RDIsAnswerMissing(.DwellingType2, "DwellingType2", lsClassificationIndex) Or
                   RDIsAnswerMissing(.AgeBandMain, "AgeBandMain", lsClassificationIndex) Or
                   RDIsAnswerMissing(CStr(IIf(.GroundFloorArea > 0, .GroundFloorArea, Nothing)), "GroundFloorArea", lsDimensionsIndex) Or
                   RDIsAnswerMissing(.WallConstructionMain, "WallConstructionMain", lsWallsIndex) Or
                   RDIsAnswerMissing(.WallInsulationMain, "WallInsulationMain", lsWallsIndex) Or
                   RDIsAnswerMissing(.WindowAreaMain, "WindowAreaMain", lsWindowsIndex) Or
                   RDIsAnswerMissing(.GroundFloorType, "GroundFloorType", lsFloorsIndex) Or
                   RDIsAnswerMissing(.RoofConstructionMain, "RoofConstructionMain", lsRoofsIndex) Or
                   RDIsAnswerMissing(.PrimaryHeatingType1, "PrimaryHeatingType1", lsMainHeatingIndex) Or
                   RDIsAnswerMissing(.WaterHeatingType, "WaterHeatingType", lsWaterHeatingIndex)
        End With
    End Function

    Private Function RDIsAnswerMissing(ByVal strValue As String, ByVal strFieldName As String, ByVal lngPageIndex As Long) As Boolean
        ' Nothing and an empty string compare equal.
        If strValue <> Nothing Then Return False
        If strErrorFieldNameRDSAP = Nothing Then
            strErrorFieldNameRDSAP = strFieldName
            lngErrorPageIndexRDSAP = lngPageIndex
        End If
        Return True
    End Function

    ''' <summary>
    ''' The dwelling as a whole: classification, climate region, rooms, lighting, and the Appendix S
    ''' defaults for thermal mass (250) and thermal bridging (y by age band, Table S13).
    ''' </summary>
    Private Sub RDConvertGeneral(ByVal objRdData As RdSAP2009Data, ByRef objData As SAP2009Data)
        Dim objValue As Object = Nothing

        With objData
            .PropertyCode = objRdData.PropertyCode
            .EnergyCode = objRdData.EnergyCode
            .SAPSystem = SAP_SYSTEM_EXISTING
            .Region = objRdData.Region
            .ITRegion = objRdData.Region2
            .WelshEPC = objRdData.WelshEPC
            .SurveyDate = objRdData.SurveyDate
            .TransactionType = objRdData.TransactionType
            If sqlFindField("991 RdSAP2009-ED_RPD", "EnglishText", objValue, "Code = " & objRdData.RPD, Nothing) Then .RPD = NullToZLS(objValue, .RPD)
            .DwellingType1 = objRdData.DwellingType1
            .DwellingType2 = objRdData.DwellingType2
            .YearOfConstruction = objRdData.AgeBandMain
            .MWT_TerrainType = objRdData.TerrainType
            .NoOfHabitableRooms = objRdData.NoOfRooms
            .NoOfHeatedHabitableRooms = objRdData.NoOfHeatedRooms
            .NoOfStoreys = objRdData.NoOfStoreys
            .PercentDraughtStripped = objRdData.PercentDraughtStripped

            ' The share of fixed outlets with low energy lamps, from the counts when there are any.
            .NoOfLights = objRdData.NoOfLights
            .NoOfLowEnergyLights = objRdData.NoOfLEL
            .PercentLowEnergyLights = CInt(IIf(objRdData.NoOfLights > 0, Math.Round(100 * objRdData.NoOfLEL / Math.Max(objRdData.NoOfLights, 1)), objRdData.LELPercentage))

            .TMPKnown = SELECT_TMP
            .ThermalMass = "Medium"
            .TMPValue = 250
            .TBknown = False
            Select Case objRdData.AgeBandMain
                Case "J" : .TBYValue = 0.11
                Case "K" : .TBYValue = 0.08
                Case Else : .TBYValue = 0.15
            End Select
        End With
    End Sub

    ''' <summary>
    ''' The main building part: its storeys (converted to internal dimensions if measured
    ''' externally), walls, roof, ground and exposed floors, typical windows and the doors, with the
    ''' living area from the room count (Table S16).
    ''' </summary>
    Private Sub RDConvertMainProperty(ByRef objRdData As RdSAP2009Data, ByRef objData As SAP2009Data)
        Dim astrStorey() As String = {"Ground Floor", "First Floor", "Second Floor", "Third Floor", "Fourth Floor", "Fifth Floor", "Sixth Floor", "Seventh Floor"}
        Dim aintFloorIndex(7) As Integer
        Dim adblLivingAreaFraction() As Double = {0.75, 0.5, 0.3, 0.25, 0.21, 0.18, 0.16, 0.14, 0.13, 0.12, 0.11, 0.1, 0.1, 0.09, 0.09}
        Dim dblTFA As Double = 0
        Dim dblPratio As Double
        Dim dblAratio As Double
        Dim dblWallThickness As Double
        Dim dblGrossWallArea As Double = 0
        Dim dblRoofArea As Double = 0
        Dim dblWindowArea As Double
        Dim dblWindowArea1 As Double
        Dim dblWindowArea2 As Double
        Dim dblDoorArea As Double
        Dim dblU As Double
        Dim strFloorType As String = Nothing
        Dim i As Integer

        With objRdData
            Dim adblArea() As Double = {.GroundFloorArea, .FirstFloorArea, .SecondFloorArea, .ThirdFloorArea, .FourthFloorArea, .FifthFloorArea, .SixthFloorArea, .SeventhFloorArea}
            Dim adblHeight() As Double = {.GroundFloorHeight, .FirstFloorHeight, .SecondFloorHeight, .ThirdFloorHeight, .FourthFloorHeight, .FifthFloorHeight, .SixthFloorHeight, .SeventhFloorHeight}
            Dim adblPerimeter() As Double = {.GroundFloorPerimeter, .FirstFloorPerimeter, .SecondFloorPerimeter, .ThirdFloorPerimeter, .FourthFloorPerimeter, .FifthFloorPerimeter, .SixthFloorPerimeter, .SeventhFloorPerimeter}

            ' Table S3 when the thickness was not measured.
            dblWallThickness = CDbl(IIf(.WallThicknessKnownMain, .WallThicknessMain, RDCalculateWallThickness(.Region, .AgeBandMain, .WallConstructionMain, .WallInsulationMain)))

            ' S3.6: the storey height is the room height, plus 0.25 m above the lowest storey. The
            ' gross wall area is the internal heat loss perimeter times the storey height.
            For i = 0 To 7
                RDAddInternalFloor(objData, aintFloorIndex(i), astrStorey(i) & " (Main Property)", i, .NoOfStoreys, adblArea(i), adblHeight(i) + CDbl(IIf(i = 0, 0, 0.25)), adblPerimeter(i))
                RDConvertToInternalDimensions(objData, objRdData, i, .NoOfStoreys, dblTFA, dblPratio, dblAratio, dblWallThickness, adblPerimeter(i), adblArea(i))
                If aintFloorIndex(i) > 0 Then
                    dblGrossWallArea += objData.Envelopes(aintFloorIndex(i)).Perimeter * objData.Envelopes(aintFloorIndex(i)).Height
                    ' S3.8: the roof area is the greatest of the floor areas.
                    dblRoofArea = Math.Max(dblRoofArea, objData.Envelopes(aintFloorIndex(i)).Area)
                End If
            Next
        End With
        intGroundFloorIndex = aintFloorIndex(0)
        intFirstFloorIndex = aintFloorIndex(1)
        intSecondFloorIndex = aintFloorIndex(2)
        intThirdFloorIndex = aintFloorIndex(3)
        intFourthFloorIndex = aintFloorIndex(4)
        intFifthFloorIndex = aintFloorIndex(5)
        intSixthFloorIndex = aintFloorIndex(6)
        intSeventhFloorIndex = aintFloorIndex(7)

        ' The lowest floor: its U-value (BS EN ISO 13370 on the internal area and perimeter, or
        ' Table S12), the suspended floor type the infiltration reads, and its envelope type.
        With objData.Envelopes(intGroundFloorIndex)
            RDCalculateGroundFloorValues(objRdData.Region, objRdData.AgeBandMain, objRdData.GroundFloorType, objRdData.GroundFloorConstruction, objRdData.GroundFloorInsulation,
                                         objRdData.GroundFloorInsulationThickness, .Area, .Perimeter, dblWallThickness, dblU, strFloorType, objRdData._GroundFloorInsulationThicknessAssumed)
            If objRdData.GroundFloorUValueKnown Then dblU = objRdData.GroundFloorUValue
            objRdData.GroundFloorUValue = dblU
            objData.FloorType = strFloorType
            .UValue = dblU
            .EnvelopeTypeCode = RDGetFloorEnvelopeType(objRdData.GroundFloorType)
        End With

        ' S3.11: an upper storey larger than the one below has the difference as exposed floor.
        If objRdData.ExposedFloorLevel >= 1 And objRdData.ExposedFloorLevel <= 7 And objRdData.ExposedFloorType <> s_NA Then
            Dim objEnv As New SAP2009Data_Envelopes
            objEnv.Area = objData.Envelopes(aintFloorIndex(objRdData.ExposedFloorLevel)).Area - objData.Envelopes(aintFloorIndex(objRdData.ExposedFloorLevel - 1)).Area
            If objEnv.Area > 0 Then
                RDCalculateGroundFloorValues(objRdData.Region, objRdData.AgeBandMain, objRdData.ExposedFloorType, Nothing, objRdData.ExposedFloorInsulation, Nothing, objEnv.Area, 0, dblWallThickness, dblU, Nothing, Nothing)
                If Not objRdData.ExposedFloorUValueKnown Then objRdData.ExposedFloorUValue = dblU
                objEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_ExposedFloor
                objEnv.Name = "Exposed Floor (Main Property)"
                objEnv.Storey = objRdData.ExposedFloorLevel
                objEnv.UValue = objRdData.ExposedFloorUValue
                RDAddEnvelope(objData, objEnv)
                intExposedFloorIndex = intEnvCount
            End If
        End If

        RDAddExternalWall(objData, intWall1Index, "Walls (Main Property)", objRdData.Region, objRdData.AgeBandMain, objRdData.WallConstructionMain, objRdData.WallInsulationMain,
                          objRdData.WallUValueKnownMain, objRdData.WallUValueMain, objRdData.WallInsulationThicknessMain, dblWallThickness, objRdData.WallDryLiningPresentMain)
        objRdData.WallUValueMain = objData.Envelopes(intWall1Index).UValue

        ' The roof U-value is kept in the survey for the energy banding, also with a dwelling above.
        objRdData._RoofArea = dblRoofArea
        If Not objRdData.RoofUValueKnownMain Then
            objRdData.RoofUValueMain = RDCalculateRoofUValue(False, Nothing, objRdData.RoofConstructionMain, objRdData.RoofInsulationTypeMain, objRdData.RoofInsulationThicknessMain,
                                                             objRdData.AgeBandMain, objRdData.Region, objRdData.RoofInsulationExtraMain)
        End If
        If RDIsRoofExposed(objRdData.RoofConstructionMain) Then RdAddRoof(objData, intRoof1Index, "Roof (Main Property)", dblRoofArea, objRdData.RoofUValueMain)

        ' S3.7: doors of 1.85 m² in the main part; windows from Table S4 (25% less or more than
        ' typical), split by the multiple glazed percentage and limited to 90% of the facade.
        dblDoorArea = objRdData.NoOfDoors * 1.85
        If objRdData.WindowAreaMain = "Typical" Or objRdData.WindowAreaMain = "Less than Typical" Or objRdData.WindowAreaMain = "Greater than Typical" Then
            dblWindowArea = RDCalculateWindowArea(objRdData.DwellingType1, objRdData.AgeBandMain, dblTFA)
            If objRdData.WindowAreaMain = "Less than Typical" Then dblWindowArea *= 0.75
            If objRdData.WindowAreaMain = "Greater than Typical" Then dblWindowArea *= 1.25
            dblWindowArea1 = dblWindowArea * CDbl(IIf(objRdData.DoubleGlazingPercentageMain > 0, objRdData.DoubleGlazingPercentageMain, 100)) / 100
            dblWindowArea2 = dblWindowArea - dblWindowArea1
            RDAdjustWindowArea(dblWindowArea, dblGrossWallArea - dblDoorArea, objRdData.DoubleGlazingPercentageMain, dblWindowArea1, dblWindowArea2)

            If objRdData.DoubleGlazingPercentageMain > 0 Then
                RDAddTypicalWindow(objData, intWindow1Index, "Windows (Main Property)", RDGetMultipleGlazingType(objRdData), objRdData, dblWindowArea1)
            Else
                RDAddTypicalWindow(objData, intWindow1Index, "Windows (Main Property)", RDGetSingleGlazingType(objRdData), objRdData, dblWindowArea1)
            End If
            If dblWindowArea2 > 0 Then RDAddTypicalWindow(objData, intWindow2Index, "Single Glazed Windows (Main Property)", RDGetSingleGlazingType(objRdData), objRdData, dblWindowArea2)
        End If

        ' Table S15: uninsulated doors 3.0 (2.0 in age band K), insulated doors as given.
        If objRdData.NoOfDoors > objRdData.NoOfInsulatedDoors Then
            RDAddWindowConservatory(objData, intDoorIndex, sapOpeningType.sapOpeningType_DoorSolidWooden, "Doors (Main Property)", lngOrientationUnknown, lngGlazingCodeWoodenDoor,
                                    CDbl(IIf(objRdData.AgeBandMain = "K", 2.0, 3.0)), 0, (objRdData.NoOfDoors - objRdData.NoOfInsulatedDoors) * 1.85)
        End If
        If objRdData.NoOfInsulatedDoors > 0 Then
            RDAddWindowConservatory(objData, intInsulatedDoorIndex, sapOpeningType.sapOpeningType_DoorSolidWooden, "Insulated Doors (Main Property)", lngOrientationUnknown, lngGlazingCodeWoodenDoor,
                                    objRdData.DoorsUValue, 0, objRdData.NoOfInsulatedDoors * 1.85)
        End If

        ' Openings are not attached to an envelope, so the wall carries its net area itself.
        With objData.Envelopes(intWall1Index)
            .AreaGross = dblGrossWallArea
            .AreaNet = dblGrossWallArea - dblWindowArea1 - dblWindowArea2 - dblDoorArea
            .Area = .AreaNet
        End With

        objData.LivingRoomArea = dblTFA * adblLivingAreaFraction(Math.Min(Math.Max(objRdData.NoOfRooms, 1), 15) - 1)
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

    ''' <summary>
    ''' Main heating system 1 from the Table 4a/4b system the survey names (its row gives the group,
    ''' wet system and oil pump) or a product database boiler, with its controls, pump and boiler
    ''' interlock, and the electricity tariff. No main heating is taken as portable electric heaters.
    ''' </summary>
    Private Sub RDConvertMainHeating(ByVal objRdData As RdSAP2009Data, ByRef objData As SAP2009Data)
        Dim dr As SqlDataReader = Nothing
        Dim objValue As Object = Nothing
        Dim strWhere As String
        Dim fWetSystem As Boolean = False
        Dim fOilPump As Boolean = False

        With objData
            .NoOfHeatingSystems = HeatingSystem_Single
            .PrimaryHeatingType = objRdData.PrimaryHeatingType1
            .PrimaryHeatingFuel = objRdData.PrimaryHeatingType2
            .FuelCodePrimary = objRdData.FuelCodePrimary
            .BoilerSelect = objRdData.BoilerSelect
            .BoilerCode = objRdData.BoilerCode
            .BoilerMainType = objRdData._MainType
            .BoilerType = objRdData.PrimaryHeatingType3
            .BoilerOptions = objRdData.PrimaryHeatingType4
            .HeatingCodePrimary = objRdData.HeatingCodePrimary
            .BoilerEfficiency = objRdData.BoilerEfficiency
            .BoilerECase = objRdData._BoilerECase
            .BoilerEWater = objRdData._BoilerEWater
            .PrimaryHeatingGroup = objRdData.PrimaryHeatingGroup
            .HeatingSystemControlType = objRdData.PrimaryHeatingControlType
            .HeatingCodeControls = objRdData.HeatingCodeControls
            .EmitterType = objRdData.PrimaryHeatingEmitterType
            .FlueType = objRdData.FlueType
            .FanAssistedPresent = objRdData.FanAssistedPresent Or objRdData.AutoFanAssisted
            .WarmAirPresent = objRdData.NoOfWarmAir > 0

            If objRdData.PrimaryHeatingType1 = "None" Then
                ' No main heating: portable electric heaters without thermostatic control.
                .PrimaryHeatingType = "Individual heating system"
                .PrimaryHeatingFuel = "Electricity"
                .FuelCodePrimary = 30
                .BoilerSelect = BOILER_SOURCE_LIST
                .BoilerType = "Electric room htrs"
                .BoilerOptions = "Portable electric htrs"
                .HeatingCodePrimary = 693
                .BoilerEfficiency = 100
                .PrimaryHeatingGroup = 6
                .HeatingSystemControlType = "No thermostatic control of room temperature"
                .HeatingCodeControls = 2601
            End If

            If IsBoilerEfficiencySourceDatabase(.BoilerSelect) Then
                ' A product database boiler heats water through radiators; an oil one has its pump.
                fWetSystem = True
                fOilPump = IsMH_Fuel_Oil(.PrimaryHeatingFuel)
                If IsBoilerEfficiencySourceDatabase_Gas(.BoilerSelect) AndAlso
                   sqlFindField(GetBoilerDatabaseTableName(.BoilerSelect), "EfficiencySummer", objValue, "BoilerCode = " & .BoilerCode, Nothing) Then
                    .BoilerEfficiencySummer = NullToDouble(objValue, 0)
                End If
            Else
                If .HeatingCodePrimary > 0 Then
                    strWhere = "HeatingCode = " & .HeatingCodePrimary
                Else
                    strWhere = "PrimaryHeatingType = " & sqlText(.PrimaryHeatingType) & " AND PrimaryHeatingFuel = " & sqlText(.PrimaryHeatingFuel) &
                               " AND BoilerType = " & sqlText(.BoilerType) & " AND BoilerOptions = " & sqlText(.BoilerOptions) & " AND ExcludeRDSAP = 0"
                End If
                If sqlOpenDR(dr, "991 RdSAP2009-SAP_HeatingSystems", Nothing, strWhere, Nothing, 0, 1) Then
                    .HeatingCodePrimary = NullToLong(dr("HeatingCode"), 0)
                    .PrimaryHeatingGroup = NullToInt(dr("Group"), .PrimaryHeatingGroup)
                    fWetSystem = CBool(dr("WetSystem"))
                    fOilPump = CBool(dr("OilPump"))
                End If
                sqlCloseDR(dr)
            End If

            ' Table 5a/4f: the central heating pump (and an oil boiler's pump) in heated space.
            If fWetSystem Then .PumpType = "Heated Space"
            If fOilPump Then .OilPumpType = "Heated Space"

            ' Improvement runs may set the tariff themselves.
            If strElectricityTariff <> Nothing Then
                .ElectricityTariff = strElectricityTariff
            Else
                .ElectricityTariff = RDGetElectricityTariff(objRdData.MeterType, objRdData.BoilerSelect, objRdData.PrimaryHeatingType3, objRdData.PrimaryHeatingType4,
                                                           objRdData.BoilerSelect_2, objRdData.PrimaryHeatingType3_2, objRdData.PrimaryHeatingType4_2, objRdData._HeatSource)
            End If
            If .FuelCodePrimary = 0 Then .FuelCodePrimary = RDGetFuelCodePrimary(objRdData.MeterType, .PrimaryHeatingFuel)

            ' The secondary system as recorded; its efficiency comes from Table 4a by its code.
            .SecondaryHeatingType = objRdData.SecondaryHeatingType1
            .SecondaryHeatingSubType = objRdData.SecondaryHeatingType2
            .HeatingCodeSecondary = objRdData.HeatingCodeSecondary
            .FuelCodeSecondary = objRdData.FuelCodeSecondary
            .GasFireSelect = "SAP 2009 Table 4a"
            If .HeatingCodeSecondary = 0 And .SecondaryHeatingType <> Nothing And .SecondaryHeatingType <> "None" AndAlso
               sqlFindField("991 RdSAP2009-SAP_HeatingSystems", "HeatingCode", objValue, "PrimaryHeatingFuel = " & sqlText(.SecondaryHeatingType) &
                            " AND BoilerOptions = " & sqlText(.SecondaryHeatingSubType) & " AND [Group] = 6", Nothing) Then
                .HeatingCodeSecondary = NullToLong(objValue, 0)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Water heating as surveyed: from the main system (a combi, storage combi or CPSU by its
    ''' type), an immersion (standard tariff unless the meter is off-peak) or none, which is taken
    ''' as an electric immersion. The cylinder takes its Table S17 size and the surveyed insulation,
    ''' or the Table S18 defaults when it could not be inspected. Then the boiler interlock.
    ''' </summary>
    Private Sub RDConvertWaterHeating(ByVal objRdData As RdSAP2009Data, ByRef objData As SAP2009Data)
        Dim strType As String = objRdData.WaterHeatingType
        Dim strInsulationType As String = objRdData.CylinderInsulationType
        Dim strInsulationThickness As String = objRdData.CylinderInsulationThickness
        Dim dblVolume As Double
        Dim fRoomThermostat As Boolean

        With objData
            If strType = "From main heating system" Then
                If IsMH_Combi(.BoilerOptions) Or objRdData._Combi Then strType = "From combi boiler"
                If objRdData._StorageCombi Then strType = "From storage combi boiler"
                If IsMH_CPSU(.BoilerType) Then strType = "From CPSU"
                If IsMH_ElectricCPSU(.BoilerOptions) Then strType = "From electric CPSU"
                ' Electric systems without a boiler heat the water with an immersion.
                If .PumpType = Nothing And IsMH_Fuel_Electric(.PrimaryHeatingFuel) And Not IsMH_ElectricCPSU(.BoilerOptions) Then strType = "Electric immersion"
            ElseIf strType = "None" Then
                strType = "Electric immersion"
            End If
            If IsWH_ElectricImmersion(strType) And Not IsElectricityTariffOffPeak(.ElectricityTariff) Then strType = "Electric immersion"
            .HotWaterHeatingType = strType
            .ElectricImmersionOffPeak = objRdData.ElectricImmersionOffPeak
            .WaterHeatingFuel = objRdData.WaterHeatingFuel
            .HeatingCodeWater = objRdData.HeatingCodeWater
            .FuelCodeWater = objRdData.FuelCodeWater

            Select Case objRdData.CylinderSize
                Case "Normal (90-130 litres)" : dblVolume = 110
                Case "Medium (131-170 litres)" : dblVolume = 160
                Case "Large (Greater than 170 litres)" : dblVolume = 210
                Case "No Access"
                    If objRdData.WaterHeatingType = "Electric dual immersion" And objRdData.ElectricImmersionOffPeak Then
                        dblVolume = 210
                    ElseIf IsMH_Fuel_Solid(.PrimaryHeatingFuel) And IsWH_FromMainHeatingSystem(strType) Then
                        dblVolume = 160
                    Else
                        dblVolume = 110
                    End If
                Case s_NA, Nothing : dblVolume = CDbl(IIf(objRdData.WaterHeatingType = "None", 110, 0))
                Case Else : dblVolume = objRdData.OtherCylinderSize
            End Select
            If objRdData.CylinderSize = "No Access" Or objRdData.WaterHeatingType = "None" Then
                Select Case objRdData.AgeBandMain
                    Case "G", "H" : strInsulationType = "Foam" : strInsulationThickness = "25mm"
                    Case "I", "J", "K" : strInsulationType = "Foam" : strInsulationThickness = "38mm"
                    Case Else : strInsulationType = "Jacket" : strInsulationThickness = "12mm"
                End Select
            End If
            ' Volume and thickness go in as "Other" values. Foam is SAP's factory insulation, and a
            ' jacket (or none, of no thickness) a loose jacket.
            .HotWaterVolume = TB_SOURCE_OTHER
            .OtherHotWaterVolume = dblVolume
            .CylinderPresent = dblVolume > 0
            .HotWaterStoragePresent = dblVolume > 0
            .HotWaterInsulationType = CStr(IIf(strInsulationType = "Foam", "Factory insulated", "Loose jacket"))
            .HotWaterInsulationThickness = TB_SOURCE_OTHER
            .OtherHotWaterInsulationThickness = Val(strInsulationThickness)
            .CylinderStatPresent = objRdData.CylinderStatPresent
            .TimerPresent = objRdData._TimerPresent
            ' Table S18: primary pipework insulated in age band K only.
            .PipeInsulationPresent = objRdData.AgeBandMain = "K"

            ' Interlock: a room thermostat, and a cylinder thermostat where the boiler heats a
            ' cylinder.
            fRoomThermostat = (Contains(.HeatingSystemControlType, "room thermostat") And Not Contains(.HeatingSystemControlType, "no room thermostat")) Or
                              Contains(.HeatingSystemControlType, "zone control") Or Contains(.HeatingSystemControlType, "flow switch") Or
                              Contains(.HeatingSystemControlType, "boiler energy manager")
            .BoilerInterlock = fRoomThermostat And (.CylinderStatPresent Or Not (IsWH_FromMainHeating(strType) And .CylinderPresent))
        End With
    End Sub

    ''' <summary>
    ''' Table S5: open chimneys and flues of the heating appliances, flueless gas fires, extract
    ''' fans by age band and room count, sheltered sides, draught lobby and the wall structure.
    ''' </summary>
    Private Sub RDConvertVentilation(ByVal objRdData As RdSAP2009Data, ByRef objData As SAP2009Data)
        Dim objValue As Object = Nothing
        Dim fFlat As Boolean = objRdData.DwellingType1 = "Flat" Or objRdData.DwellingType1 = "Maisonette"

        With objData
            .VentilationType = CStr(IIf(objRdData.VentilationType <> Nothing, objRdData.VentilationType, "Natural"))
            .NoOfChimneysOther = objRdData.NoOfOpenChimneys
            If objRdData.FlueType = "Open" Then .NoOfFluesMH = 1
            If sqlFindField("991 RdSAP2009-SAP_SecondaryHeating", "FlueType", objValue, "HeatingType1 = " & sqlText(.SecondaryHeatingType) &
                            " AND HeatingType2 = " & sqlText(.SecondaryHeatingSubType), Nothing) AndAlso NullToZLS(objValue, Nothing) = "Open" Then
                .NoOfFluesSH = 1
            End If
            If .BoilerOptions = "Flueless gas fire" Then .NoOfGasFires += 1
            If .SecondaryHeatingSubType = "Flueless gas fire" Then .NoOfGasFires += 1

            Select Case objRdData.AgeBandMain
                Case "A", "B", "C", "D", "E" : .NoOfFans = 0
                Case "F", "G" : .NoOfFans = 1
                Case Else
                    .NoOfFans = CInt(IIf(objRdData.NoOfRooms <= 2, 1, IIf(objRdData.NoOfRooms <= 5, 2, IIf(objRdData.NoOfRooms <= 8, 3, 4))))
            End Select
            .NoOfVents = 0

            ' Flats and maisonettes up to the third storey above ground have 4 sheltered sides.
            .NoOfShelteredSides = CDbl(IIf(fFlat And objRdData.BlockFloorLevel <= 3, 4, 2))
            .DraughtLobbyPresent = fFlat And (objRdData.BlockCorridorType = "Heated Corridor" Or objRdData.BlockCorridorType = "Unheated Corridor")
            .WallStructure = CStr(IIf(objRdData.WallConstructionMain = "Timber Frame", "Timber frame", "Masonry"))
        End With
    End Sub

End Class
