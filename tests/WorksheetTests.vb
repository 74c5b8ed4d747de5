Imports Xunit

''' <summary>
''' CalculateSAP2009, the SAP 2009 worksheet, on dwellings built here, against values worked out
''' by hand from the SAP 2009 (9.90) equations and tables, then the branches the worksheet rests
''' on; CalculateImprovementMeasures and the results written with the library's Format* output. A correct run shows no message box.
''' </summary>
<Collection("Database")>
Public Class WorksheetTests

    Private ReadOnly objCalc As New SAP2009Calculations

    Public Sub New(ByVal objDatabase As DatabaseFixture)
        objCalc.sqlOpenConnection()
    End Sub

    Friend Shared Function Envelope(ByVal lngCode As Long, ByVal intType As SAP2009Calculations.sapEnvelopeType, ByVal strName As String, ByVal intStorey As Integer,
                                     ByVal dblU As Double, ByVal dblK As Double, ByVal dblArea As Double, ByVal dblHeight As Double) As SAP2009Calculations.SAP2009Data_Envelopes
        Return New SAP2009Calculations.SAP2009Data_Envelopes With {.EnvelopeCode = lngCode, .EnvelopeTypeCode = intType, .Name = strName, .Storey = intStorey,
                                                                   .UValue = dblU, .KValue = dblK, .Area = dblArea, .Height = dblHeight}
    End Function

    Friend Shared Function Window(ByVal lngCode As Long, ByVal strName As String, ByVal lngOrientation As Long, ByVal dblU As Double, ByVal dblArea As Double) As SAP2009Calculations.SAP2009Data_Openings
        Return New SAP2009Calculations.SAP2009Data_Openings With {.OpeningCode = lngCode, .EnvelopeCode = 3, .OpeningTypeCode = SAP2009Calculations.sapOpeningType.sapOpeningType_Window,
                                                                  .Name = strName, .OrientationCode = lngOrientation, .SourceCode = 3, .ConstructionCode = 26, .UValue = dblU,
                                                                  .GValue = 0.63, .FrameFactor = 0.7, .FrameFactorKnown = True, .Area = dblArea, .OverhangWidthCode = 1, .OverhangRatio = "0"}
    End Function

    ''' <summary>
    ''' A detached house: two storeys of 50 m2 and 2.5 m, 150 m2 of walls (U 0.3), a roof of 50 m2
    ''' (U 0.16), a ground floor of 50 m2 (U 0.2), 10 m2 of windows south and 8 m2 north (U 1.6, g
    ''' 0.63, frame 0.7), a 2 m2 door (U 3); pressure tested at 5 m3/h.m2, 3 fans, one side
    ''' sheltered; a gas condensing boiler (SEDBUK 2009 88 %) with programmer, room thermostat and
    ''' TRVs, and a 150 litre cylinder (50 mm foam, thermostat, timer, insulated pipes).
    ''' </summary>
    Friend Shared Function House(ByVal objCalc As SAP2009Calculations) As SAP2009Calculations.SAP2009Data
        Dim objData As SAP2009Calculations.SAP2009Data = objCalc.InitEnergyData()
        With objData
            .PropertyCode = 9901 : .ElectricityTariff = "Standard" : .ITRegion = "East Pennines"
            .PercentLowEnergyLights = 50 : .NoOfLights = 10 : .NoOfLowEnergyLights = 5
            .TMPKnown = "Indicative Value" : .TMPValue = 250 : .LivingRoomArea = 20 : .Shading = "Average/unknown"
            .PressureTestType = "Pressure test completed" : .PressureTestValue = 5
            .NoOfStoreys = 2 : .NoOfFans = 3 : .NoOfShelteredSides = 1 : .VentilationType = "Natural"
            .TBknown = False : .TBYValue = 0.08
            .Envelopes = {Envelope(1, SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_GroundFloor, "Ground floor", 0, 0.2, 110, 50, 2.5),
                          Envelope(2, SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_InternalFloor, "First floor", 1, 0, 18, 50, 2.5),
                          Envelope(3, SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_ExternalWall, "Walls", 0, 0.3, 60, 150, 0),
                          Envelope(4, SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_PitchedRoof, "Roof", 1, 0.16, 9, 50, 0)}
            .Openings = {Window(11, "Front", 6, 1.6, 10), Window(12, "Rear", 2, 1.6, 8),
                         New SAP2009Calculations.SAP2009Data_Openings With {.OpeningCode = 13, .EnvelopeCode = 3, .OpeningTypeCode = SAP2009Calculations.sapOpeningType.sapOpeningType_DoorSolidWooden,
                                                                            .Name = "Door", .OrientationCode = 2, .SourceCode = 3, .UValue = 3, .Area = 2}}
            .PrimaryHeatingType = "Individual heating system" : .NoOfHeatingSystems = "One heating system" : .PrimaryHeatingFuel = "Gas"
            .BoilerSelect = "Manufacturers Data - SEDBUK 2009" : .BoilerEfficiency = 88
            .BoilerType = "Gas boilers 1998 or later" : .BoilerOptions = "Regular condensing with automatic ignition" : .HeatingCodePrimary = 102 : .PrimaryHeatingGroup = 1
            .HeatingSystemControlType = "Programmer, room thermostat and TRVs" : .PumpType = "Heated space" : .EmitterType = "Radiators" : .BoilerInterlock = True
            .SecondaryHeatingType = "None"
            .HotWaterHeatingType = "From main heating system" : .CylinderPresent = True : .CylinderStatPresent = True : .TimerPresent = True
            .HotWaterVolume = "Other" : .OtherHotWaterVolume = 150 : .PipeInsulationPresent = True
            .HotWaterInsulationType = "Factory insulated" : .HotWaterInsulationThickness = "Other" : .OtherHotWaterInsulationThickness = 50
        End With
        Return objData
    End Function

    ''' <summary>
    ''' A flat of 60 m2 and 2.6 m between a party floor and a party ceiling: 45 m2 of walls (U 0.28)
    ''' with 9 m2 of windows south east and 3 m2 north west (U 1.4), a 30 m2 party wall (U 0.2), not
    ''' pressure tested, masonry, fully draught stripped; slimline storage heaters with automatic
    ''' charge control and panel heaters as secondary, a dual immersion 110 litre cylinder (25 mm
    ''' foam) on the 7-hour tariff.
    ''' </summary>
    Friend Shared Function Flat(ByVal objCalc As SAP2009Calculations) As SAP2009Calculations.SAP2009Data
        Dim objData As SAP2009Calculations.SAP2009Data = objCalc.InitEnergyData()
        With objData
            .PropertyCode = 9902 : .ElectricityTariff = "7-hour" : .ITRegion = "East Pennines" : .PercentLowEnergyLights = 60
            .TMPKnown = "SAP Calculated Value" : .LivingRoomArea = 18 : .Shading = "More than average"
            .PressureTestType = "Not pressure tested" : .WallStructure = "Masonry" : .FloorType = "Not suspended timber"
            .PercentDraughtStripped = 100 : .DraughtLobbyPresent = False
            .NoOfStoreys = 1 : .NoOfFans = 2 : .NoOfShelteredSides = 2 : .VentilationType = "Natural"
            .TBknown = False : .TBYValue = 0.11
            .Envelopes = {Envelope(1, SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_PartyFloor, "Floor", 0, 0, 40, 60, 2.6),
                          Envelope(2, SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_PartyCeiling, "Ceiling", 0, 0, 30, 60, 0),
                          Envelope(3, SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_ExternalWall, "Walls", 0, 0.28, 60, 45, 0),
                          Envelope(4, SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_PartyWall, "Party wall", 0, 0.2, 70, 30, 0),
                          Envelope(5, SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_InternalWall, "Partitions", 0, 0, 9, 80, 0)}
            .Openings = {Window(11, "Front", 5, 1.4, 9), Window(12, "Back", 9, 1.4, 3)}
            .PrimaryHeatingType = "Individual heating system" : .NoOfHeatingSystems = "One heating system" : .PrimaryHeatingFuel = "Electricity"
            .BoilerSelect = "SAP 2009 Table 4b" : .BoilerType = "Storage rads off peak" : .BoilerOptions = "Slimline storage htrs"
            .HeatingCodePrimary = 402 : .PrimaryHeatingGroup = 4 : .HeatingSystemControlType = "Automatic charge control"
            .SecondaryHeatingType = "Electricity" : .HeatingCodeSecondary = 693
            .HotWaterHeatingType = "Electric dual immersion" : .ElectricImmersionOffPeak = True : .CylinderPresent = True : .CylinderStatPresent = True
            .HotWaterVolume = "Other" : .OtherHotWaterVolume = 110
            .HotWaterInsulationType = "Factory insulated" : .HotWaterInsulationThickness = "Other" : .OtherHotWaterInsulationThickness = 25
        End With
        Return objData
    End Function

    ''' <summary>Runs the worksheet as the host does and checks that it ran cleanly.</summary>
    Private Function Calculate(ByRef objData As SAP2009Calculations.SAP2009Data,
                               Optional ByVal intType As SAP2009Calculations.sapCalculationType = SAP2009Calculations.sapCalculationType.sapCalculationType_SAP) As SAP2009Calculations.SAP2009XMLresults
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Using objAnswerer As New MessageBoxAnswerer
            Assert.True(objCalc.CalculateSAP2009(objData, objResults, intType, True))
            Assert.Equal(0, objAnswerer.Answered)
        End Using
        Return objResults
    End Function

    <Fact>
    Public Sub HouseWithGasBoilerRatesAsWorkedByHand()
        Dim objData As SAP2009Calculations.SAP2009Data = House(objCalc)
        Dim objResults As SAP2009Calculations.SAP2009XMLresults = Calculate(objData)
        With objResults
            ' (4) 50 + 50 = 100 m2, (5) 2 x 50 x 2.5 = 250 m3
            Assert.Equal(100.0, .dblField4, 6)
            Assert.Equal(250.0, .dblField5, 6)
            ' (8) 3 fans x 10 / 250 = 0.12; (18) = 5 / 20 + 0.12 = 0.37; (21) = 0.37 x (1 - 0.075)
            ' = 0.34225; natural ventilation (25)m = 0.5 + 0.5 (22b)m^2, January (22b) = 0.34225 x
            ' 5.4 / 4 = 0.462 gives 0.6067, the year 0.57558.
            Assert.Equal(0.37, .dblField18, 6)
            Assert.Equal(0.6067, .aField25(0), 4)
            Assert.Equal(0.57558, .dblField25, 5)
            ' (33) windows 18 x 1 / (1 / 1.6 + 0.04) = 27.068, door 2 x 3 = 6, walls (150 - 20) x 0.3
            ' = 39, roof 8, floor 10: 90.068; (36) 0.08 x 250 = 20; (39) = 110.068 + 0.33 x 0.57558
            ' x 250 = 157.553 on average.
            Assert.Equal(90.068, .dblField33, 3)
            Assert.Equal(157.553, .dblField39, 3)
            ' N = 1 + 1.76 (1 - e^(-0.000349 x 86.1^2)) + 0.0013 x 86.1 = 2.7395, (43) 25 N + 36 =
            ' 104.488 l/day, (45) = sum 4.19 Vd,m nm dTm / 3600 = 1647.94; storage 150 x (0.005 +
            ' 0.55 / 54) x (120 / 150)^(1/3) x 0.6 x 0.9 = 1.14183 kWh/day; primary loss 360 (Table
            ' 3, insulated, thermostat): (64) = 1647.94 + 416.77 + 360 = 2424.71.
            Assert.Equal(1647.938, .dblField45, 3)
            Assert.Equal(1.14183, .dblField55, 5)
            Assert.Equal(2424.707, .dblField64, 3)
            ' Tables 9a-9c: control type 2, responsiveness 1, fLA 0.2, TMP 250: (93) January 18.531,
            ' the year 19.287; (98) = sum over October to May of 0.024 [(39)m ((93)m - Te) - (94)m
            ' (84)m] nm = 5258.88 kWh, (99) = (109) = 52.589 kWh/m2.
            Assert.Equal(18.531, .aField93(0), 3)
            Assert.Equal(19.287, .aField93.Average(), 3)
            Assert.Equal(5258.877, .dblField98, 2)
            Assert.Equal(52.589, .dblField99, 3)
            Assert.Equal(52.589, .dblField109, 3)
            ' Appendix D: SEDBUK 2009 88 gives 88.9 in winter, 78.8 in summer; (211) = 5258.88 /
            ' 0.889 = 5915.50; (219) = sum (64)m / (217)m with (217)m = ((64)m + (98)m) / ((64)m /
            ' 78.8 + (98)m / 88.9) = 2896.50; pump 130; lighting (Appendix L, C1 0.75) 618.28.
            Assert.Equal(88.9, .dblField206, 6)
            Assert.Equal(5915.50, .dblField211, 2)
            Assert.Equal(2896.50, .dblField219, 2)
            Assert.Equal(130.0, .dblField231, 6)
            Assert.Equal(618.28, .dblField232, 2)
            ' (255) gas 3.10 p x 8812.0 + electricity 11.46 p x 748.28 + gas standing charge 106 =
            ' 464.93; ECF = 0.47 x 464.93 / 145 = 1.5070; SAP = 100 - 13.95 x 1.5070 = 78.98: 79 C.
            Assert.Equal(464.93, .dblField255, 2)
            Assert.Equal(78.977, .dblField258, 3)
            ' CO2: 8812.0 x 0.198 + 748.28 x 0.517 = 2131.64 kg; EI = 100 - 1.34 x 2131.64 / 145 =
            ' 80.30: 80 C.
            Assert.Equal(2131.64, .dblField272, 2)
            Assert.Equal(80.301, .dblField274, 3)
        End With
        ' Written back to the dwelling as the output writers read them.
        Assert.Equal(79, objData.SAPrating)
        Assert.Equal("C", objData.SAPBand)
        Assert.Equal(80, objData.EIRating)
        Assert.Equal(464.93, objData.EnergyCost, 2)
        Assert.Equal(2131.64, objData.CO2EmissionsKG, 2)
    End Sub

    <Fact>
    Public Sub FlatWithStorageHeatersOnSevenHourRatesAsWorkedByHand()
        Dim objData As SAP2009Calculations.SAP2009Data = Flat(objCalc)
        Dim objResults As SAP2009Calculations.SAP2009XMLresults = Calculate(objData)
        With objResults
            Assert.Equal(60.0, .dblField4, 6)
            Assert.Equal(156.0, .dblField5, 6)
            ' No pressure test: (8) 20 / 156 = 0.128205, (11) masonry 0.35, (13) no lobby 0.05,
            ' (15) 0.25 - 0.2 = 0.05: (16) = 0.578205; (21) = 0.578205 x (1 - 0.15) = 0.491474;
            ' (25) 0.655854 on average.
            Assert.Equal(0.578205, .dblField16, 6)
            Assert.Equal(0.655854, .dblField25, 6)
            ' The party wall counts in (32) but not in the exposed area: (31) 45, (33) walls 33 x
            ' 0.28 = 9.24, windows 12 x 1 / (1 / 1.4 + 0.04) = 15.909, party wall 6: 31.149; (36)
            ' 0.11 x 45 = 4.95; (35) = (60 x 40 + 60 x 30 + 33 x 60 + 30 x 70 + 80 x 9) / 60 = 150;
            ' (39) = 36.099 + 0.33 x 0.655854 x 156 = 69.862 on average.
            Assert.Equal(45.0, .dblField31, 6)
            Assert.Equal(31.149, .dblField33, 3)
            Assert.Equal(150.0, .dblField35, 6)
            Assert.Equal(69.862, .dblField39, 3)
            ' N 1.98163, (45) 1349.11; storage 110 x (0.005 + 0.55 / 29) x (120 / 110)^(1/3) x 0.6
            ' x 365 = 594.30, no primary loss: (64) 1943.43.
            Assert.Equal(1349.11, .dblField45, 2)
            Assert.Equal(1943.43, .dblField64, 2)
            ' Control type 3 with +0.4 K (Table 4e), responsiveness 0.2 (Table 4a), fLA 0.3: (93)
            ' 20.181 on average; (98) 2058.01 kWh, (99) 34.300 kWh/m2.
            Assert.Equal(20.181, .aField93.Average(), 3)
            Assert.Equal(2058.01, .dblField98, 2)
            Assert.Equal(34.3, .dblField99, 3)
            ' Table 11: storage heaters 0.15 secondary; (211) 2058.01 x 0.85 = 1749.31, (215)
            ' 308.70 at 100 %; Table 13: high-rate fraction of the dual immersion ((6.8 - 0.024 x
            ' 110) x 1.98163 + 14 - 0.07 x 110) / 100 = 0.145436.
            Assert.Equal(0.15, .dblField201, 6)
            Assert.Equal(1749.31, .dblField211, 2)
            Assert.Equal(308.7, .dblField215, 2)
            Assert.Equal(0.145436, .dblField243, 6)
            ' (255) space 1749.31 x 4.70 p + secondary 308.70 x 13.81 p + water 1943.43 x (0.145436
            ' x 13.81 + 0.854564 x 4.70) p + lighting 397.01 x (0.9 x 13.81 + 0.1 x 4.70) p + 24
            ' standing = 317.15; ECF 0.47 x 317.15 / 105 = 1.41962: SAP 80.196, 80 C.
            Assert.Equal(317.15, .dblField255, 2)
            Assert.Equal(80.196, .dblField258, 3)
            ' CO2 (1749.31 + 308.70 + 1943.43 + 397.01) x 0.517 = 2274.00; EI 100 - 1.34 x 21.657
            ' = 70.98: 71.
            Assert.Equal(2274.0, .dblField272, 2)
        End With
        Assert.Equal(80, objData.SAPrating)
        Assert.Equal("C", objData.SAPBand)
        Assert.Equal(71, objData.EIRating)
    End Sub

    <Fact>
    Public Sub VentilationFollowsTheAirTestAndTheSystem()
        ' Untested dwellings of a development take their average of tests plus 2, of a small
        ' development the assumed 15: (18) = 15 / 20 + 0.12 = 0.87.
        Dim objData As SAP2009Calculations.SAP2009Data = House(objCalc)
        objData.PressureTestType = SAP2009Calculations.PRESSURE_TEST_AVERAGE : objData.PressureTestValue = 3
        Assert.Equal(0.37, Calculate(objData).dblField18, 6)
        objData = House(objCalc)
        objData.PressureTestType = SAP2009Calculations.PRESSURE_TEST_SMALL
        Assert.Equal(0.87, Calculate(objData).dblField18, 6)

        objCalc.sqlExecuteCommand("DELETE FROM [991 RdSAP2009-Product_MV_Factors] WHERE MainType IN ('Balanced mechanical', 'Mechanical extract (centralised)')")
        objCalc.sqlAppend("991 RdSAP2009-Product_MV_Factors", "MainType, SFP_Rigid_1, MVHR_Insulated_1", "'Balanced mechanical', 1.4, 0.85")
        objCalc.sqlAppend("991 RdSAP2009-Product_MV_Factors", "MainType, SFP_Rigid_1", "'Mechanical extract (centralised)', 1.3")

        ' MVHR 88 % with in-use factor 0.85: (23c) 74.8; (25)m = (22b)m + 0.5 x (1 - 0.748), the
        ' house's (22b) 0.385744 on average gives 0.511744; (230a) = 0.8 x 1.4 x 1.22 x 250 = 341.6.
        objData = House(objCalc)
        objData.VentilationType = "Balanced mechanical (heat recovery)" : objData.VentilationSource = "Product Database"
        objData.SFPValue = 0.8 : objData.MVHRValue = 88 : objData.VentilationDuctingType = "Rigid" : objData.VentilationDuctingInsulated = True
        Dim objResults As SAP2009Calculations.SAP2009XMLresults = Calculate(objData)
        Assert.Equal(0.5, objResults.dblField23b, 6)
        Assert.Equal(74.8, objResults.dblField23c, 6)
        Assert.Equal(0.511744, objResults.dblField25, 6)
        Assert.Equal(341.6, objResults.dblField230a, 6)

        ' Centralised extract: (22b)m is above 0.5 x (23b) all year, so (25)m = (22b)m + 0.25,
        ' 0.635744 on average; (230a) = 0.6 x 1.3 x 1.22 x 250 = 237.9.
        objData = House(objCalc)
        objData.VentilationType = "Mechanical extract (centralised)" : objData.VentilationSource = "Product Database"
        objData.SFPValue = 0.6 : objData.VentilationDuctingType = "Rigid"
        objResults = Calculate(objData)
        Assert.Equal(0.635744, objResults.dblField25, 6)
        Assert.Equal(237.9, objResults.dblField230a, 6)
    End Sub

    <Fact>
    Public Sub WaterHeatingFollowsTheHeater()
        ' Appendix H, 3 m2 evacuated tube (0.6, 3) facing south at 30 degrees, 60 litres of the 150
        ' in the cylinder: (H7) 3 x 0.6 x 1073 = 1931.4, (H8) 1931.4 / 1647.94 = 1.17201, (H9) 1 -
        ' e^(-1 / 1.17201) = 0.573966, (H10) 0.97 - 0.0367 x 5 + 0.0006 x 25 = 0.8015, (H16) 1 +
        ' 0.2 ln(87 / 104.488) = 0.963367: (H17) = -855.96; July (63) = -855.96 x 1.62 (Table H3)
        ' x 31 / 365 = -117.77. The primary loss (59) takes the Table H5 factors (March 0.94), and
        ' stops from June to September, when the summer immersion heats the water.
        Dim objData As SAP2009Calculations.SAP2009Data = House(objCalc)
        objData.SolarHeatingPresent = True : objData.SolarHeatingCollectorType = "Evacuated tube" : objData.SolarHeatingAreaType = "Aperture"
        objData.SolarHeatingArea = 3 : objData.SolarHeatingCollectorOrientation = "South" : objData.SolarHeatingCollectorAngle = "30 degrees"
        objData.SolarHeatingShading = "None or very little" : objData.SolarHeatingStorageVolumeType = "Combined cylinder" : objData.SolarHeatingStorageVolume = 60
        objData.SummerImmersionPresent = True : objData.SummerImmersionType = "Single"
        Dim objResults As SAP2009Calculations.SAP2009XMLresults = Calculate(objData)
        Assert.Equal(1.17201, objResults.dblH8, 5)
        Assert.Equal(-855.96, objResults.dblH17, 2)
        Assert.Equal(-117.77, objResults.aField63(6), 2)
        Assert.Equal(360 * 31 / 365 * 0.94, objResults.aField59(2), 6)
        Assert.Equal(0.0, objResults.aField59(6), 6)

        ' A glazed flat plate collector of 3 m2 gross has 0.9 of it as aperture.
        objData.SolarHeatingCollectorType = "Flat plate - glazed" : objData.SolarHeatingAreaType = "Gross"
        Assert.Equal(2.7, Calculate(objData).dblH1, 6)

        ' A combi with an electrically heated keep-hot facility on a time clock: Table 3a loss 600
        ' a year in (61), the keep-hot's 600 kWh electricity in (230f), and (219) heats only the
        ' demand, July (45) 103.147 / 0.795 = 129.745.
        objData = House(objCalc)
        objData.HotWaterHeatingType = "From combi boiler" : objData.BoilerOptions = "Condensing combi with automatic ignition" : objData.HeatingCodePrimary = 104
        objData.KeepHotFacility = "Electricity, controlled by time clock" : objData.CylinderPresent = False
        objResults = Calculate(objData)
        Assert.Equal(600.0, objResults.aField61.Sum(), 6)
        Assert.Equal(objResults.dblField45 + 600, objResults.dblField64, 6)
        Assert.Equal(600.0, objResults.dblField230f, 6)
        Assert.Equal(129.745, objResults.aField219(6), 3)

        ' Without boiler interlock (Table 4c(1)) the space heating loses 5 points; the combi's hot
        ' water, with no cylinder thermostat to interlock, does not.
        Dim dblWinter As Double = objResults.dblField206
        objData.BoilerInterlock = False
        objResults = Calculate(objData)
        Assert.Equal(dblWinter - 5, objResults.dblField206, 6)
        Assert.Equal(129.745, objResults.aField219(6), 3)
    End Sub

    <Fact>
    Public Sub RangeCookerBoilersHeatWaterAtTheirTable4aEfficiency()
        ' A range cooker with a boiler for water heating only (Table 4a 921-931) heats the cylinder
        ' at its own efficiency by its water heating code: (216) and (217), and (219) = (64) x 100
        ' / (217), gas twin burner 1998 or later with automatic ignition 70, oil single burner 60,
        ' solid fuel integral oven and boiler 45.
        For Each objCase As Tuple(Of String, Long, Double) In {Tuple.Create("Range cooker, gas", 926L, 70.0), Tuple.Create("Range cooker, oil", 927L, 60.0),
                                                               Tuple.Create("Range cooker, solid fuel", 930L, 45.0)}
            Dim objData As SAP2009Calculations.SAP2009Data = House(objCalc)
            objData.HotWaterHeatingType = objCase.Item1 : objData.HeatingCodeWater = objCase.Item2
            Dim objResults As SAP2009Calculations.SAP2009XMLresults = Calculate(objData)
            Assert.Equal(objCase.Item3, objResults.dblField216, 6)
            Assert.Equal(objCase.Item3, objResults.aField217(0), 6)
            Assert.Equal(objResults.aField64Winter(0) * 100 / objCase.Item3, objResults.aField219(0), 6)
        Next
    End Sub

    <Fact>
    Public Sub CoolingAddsToTheFabricEnergyEfficiency()
        ' Air conditioning of class B (EER 3.0) with a variable speed compressor (SEER 3.0 x 1.35 =
        ' 4.05) on 40 m2: (108) = (107) / (4), (109) = (99) + (108), the cooling electricity (221)
        ' = (107) / 4.05, June to August only.
        Dim objData As SAP2009Calculations.SAP2009Data = House(objCalc)
        objData.FixedAirConditioningPresent = True : objData.ACCooledArea = 40 : objData.ACEnergyLabelClass = "B" : objData.ACControlType = "Variable speed compressor"
        Dim objResults As SAP2009Calculations.SAP2009XMLresults = Calculate(objData)
        With objResults
            Assert.True(.dblField107 > 0)
            Assert.Equal(.dblField107, .aField107(5) + .aField107(6) + .aField107(7), 6)
            Assert.Equal(.dblField107 / 100, .dblField108, 6)
            Assert.Equal(.dblField99 + .dblField108, .dblField109, 6)
            Assert.Equal(.dblField107 / 4.05, .dblField221, 6)
            ' The summer pass leaves the year's lighting (232) as the house without cooling has it.
            Assert.Equal(618.28, .dblField232, 2)
        End With
    End Sub

    <Fact>
    Public Sub SecondMainSystemAndSecondaryHeatingShareTheDemand()
        ' Table 11: a gas boiler leaves 0.1 to the gas fire (63 %); the electric room heaters take
        ' 0.2 of the rest: (204) 0.72, (205) 0.18. (211) = 5258.88 x 0.72 / 0.889 = 4259.16,
        ' (213) 5258.88 x 0.18 = 946.60, (215) 5258.88 x 0.1 / 0.63 = 834.74.
        Dim objData As SAP2009Calculations.SAP2009Data = House(objCalc)
        objData.NoOfHeatingSystems = "Two heating systems (both systems heat the whole dwelling)"
        objData.PrimaryHeatingFuel2 = "Electricity" : objData.BoilerSelect2 = "SAP 2009 Table 4b" : objData.BoilerType2 = "Electric room htrs"
        objData.BoilerOptions2 = "Panel, conv or radiant emitters" : objData.HeatingCodePrimary2 = 691 : objData.PrimaryHeatingGroup2 = 6
        objData.HeatingSystemControlType2 = "Programmer and appliance thermostats" : objData.BoilerFraction2 = 0.2
        objData.SecondaryHeatingType = "Gas" : objData.HeatingCodeSecondary = 603
        Dim objResults As SAP2009Calculations.SAP2009XMLresults = Calculate(objData)
        With objResults
            Assert.Equal(0.1, .dblField201, 6)
            Assert.Equal(0.72, .dblField204, 6)
            Assert.Equal(0.18, .dblField205, 6)
            Assert.Equal(4259.16, .dblField211, 2)
            Assert.Equal(946.6, .dblField213, 2)
            Assert.Equal(834.74, .dblField215, 2)
        End With
    End Sub

    <Fact>
    Public Sub CommunityHeatingWithChpLeavesTheInputAlone()
        ' 40 % CHP and 60 % boilers, flat-rate charging (Table 4c(3): 1.05), distribution loss
        ' factor 1.2: (307a) = (98) x 0.4 x 1.05 x 1.2, (310b) = (64) x 0.6 x 1.05 x 1.2; (313) 1 %
        ' of the heat for the electricity to pump it.
        Dim objData As SAP2009Calculations.SAP2009Data = Flat(objCalc)
        With objData
            .PrimaryHeatingType = "Community scheme" : .PrimaryHeatingFuel = Nothing : .BoilerSelect = Nothing : .BoilerType = Nothing : .BoilerOptions = Nothing
            .HeatingCodePrimary = 0 : .PrimaryHeatingGroup = 3 : .EmitterType = "Radiators" : .SecondaryHeatingType = "None" : .ElectricityTariff = "Standard"
            .CommunityHeatingSource1 = "CHP" : .CommunityHeatingFuel1 = "Gas" : .CommunityHeatingFraction1 = 0.4 : .CommunityHeatingEfficiency1 = 50 : .CHPElectricalEfficiency1 = 30
            .CommunityHeatingSource2 = "Boilers" : .CommunityHeatingFuel2 = "Gas" : .CommunityHeatingFraction2 = 0.6 : .CommunityHeatingEfficiency2 = 85
            .CommunityHeatingControlType = "Flat rate charging, programmer and TRVs" : .MainsDistributionType = "Unknown"
            .HotWaterHeatingType = "From community scheme" : .CommunityHeatingSource3 = Nothing
        End With
        Dim objResults As SAP2009Calculations.SAP2009XMLresults = Calculate(objData)
        With objResults
            Assert.Equal(1.05, .dblField305, 6)
            Assert.Equal(1.2, .dblField306, 6)
            Assert.Equal(.dblField98 * 0.4 * 1.05 * 1.2, .dblField307a, 6)
            Assert.Equal(.dblField64 * 0.6 * 1.05 * 1.2, .dblField310b, 6)
            Assert.Equal(0.01 * (.dblField307a + .dblField307b + .dblField310a + .dblField310b), .dblField313, 6)
            Assert.True(.dblField355 > 0)
        End With
        ' The unused sources stay as the caller left them.
        Assert.Null(objData.CommunityHeatingSource3)
        Assert.True(objData.SAPrating > 0)
    End Sub

    <Fact>
    Public Sub HeatPumpFromTheProductDatabaseUsesAppendixN()
        objCalc.sqlExecuteCommand("DELETE FROM [991 RdSAP2009-Product_MH_HeatPump] WHERE BoilerCode = 990001")
        objCalc.sqlAppend("991 RdSAP2009-Product_MH_HeatPump", "BoilerCode, Fuel, EmitterType, HeatSource, ServiceProvision, HWVessel, VesselVolume, VesselHeatLoss, EfficiencyWaterHeating_2, MaximumOutput, HeatingDuration, TotalPlantSizeRatios, PlantSizeRatio_A1, Efficiency_A1, Hours_A1, PlantSizeRatio_B1, Efficiency_B1, Hours_B1",
                          "990001, 'Electricity', 'Radiators', 'Air', 'Space and water heating all year', 'Separate, specified', 150, 2.5, 170, 2, '24', 2, 0.5, 300, 3000, 1.0, 250, 2000")
        ' Design heat loss 157.553 x 24.2 = 3812.8 W, PSR 2 kW / 3.8128 = 0.5246; 1/efficiency
        ' interpolated between PSR 0.5 (300 %) and 1.0 (250 %): 297.08 %, in use x 0.95 =
        ' 282.23 %; the 150 litre cylinder losing 150 x 0.015185 x 0.928318 = 2.115 kWh/day meets
        ' the specified vessel (150 litres, 2.5 kWh/day): water heating 170 % x 0.95 = 161.5 %,
        ' (219) = 2424.71 / 1.615 = 1501.37.
        Dim objData As SAP2009Calculations.SAP2009Data = House(objCalc)
        objData.PrimaryHeatingFuel = "Electricity" : objData.BoilerSelect = "Product Database (Heat Pumps)" : objData.BoilerCode = 990001
        objData.HeatingCodePrimary = 0 : objData.PrimaryHeatingGroup = 2 : objData.BoilerType = Nothing : objData.BoilerOptions = Nothing
        objData.HotWaterHeatingType = "From heat pump"
        Dim objResults As SAP2009Calculations.SAP2009XMLresults = Calculate(objData)
        Assert.Equal(0.5246, objResults.dblPSR, 4)
        Assert.Equal(282.23, objResults.dblField206, 2)
        Assert.Equal(1501.37, objResults.dblField219, 2)

        ' A cylinder too small for the specified vessel takes the in-use factor 0.6: 102 %.
        objData.OtherHotWaterVolume = 120
        Assert.Equal(102.0, Calculate(objData).dblField216, 6)

        ' An exhaust air heat pump tested at 20 l/s (300 %) and 40 l/s (200 %): at the dwelling's
        ' 0.5 x 250 / 3.6 = 34.722 l/s the results weigh 0.736 of the second: 226.39 % x 0.95 =
        ' 215.07 %.
        objCalc.sqlExecuteCommand("DELETE FROM [991 RdSAP2009-Product_MH_HeatPump] WHERE BoilerCode = 990002")
        objCalc.sqlAppend("991 RdSAP2009-Product_MH_HeatPump", "BoilerCode, Fuel, HeatSource, HWVessel, MaximumOutput, HeatingDuration, TotalAirFlowRates, AirFlowRate_1, AirFlowRate_2, PlantSizeRatio_A1, Efficiency_A1, PlantSizeRatio_A2, Efficiency_A2",
                          "990002, 'Electricity', 'Exhaust air MEV', 'Integral', 2, '24', 2, 20, 40, 0.5, 300, 0.5, 200")
        objData = House(objCalc)
        objData.PrimaryHeatingFuel = "Electricity" : objData.BoilerSelect = "Product Database (Heat Pumps)" : objData.BoilerCode = 990002
        objData.HeatingCodePrimary = 0 : objData.PrimaryHeatingGroup = 2 : objData.BoilerType = Nothing : objData.BoilerOptions = Nothing
        Assert.Equal(215.07, Calculate(objData).dblField206, 2)

        ' Micro-CHP (90 % at its one test, 0.15 kWh of electricity a kWh of space heat) with hot
        ' water tests on schedules 2 and 3 (80 and 84 %, 0.10 and 0.12 kWh/kWh): at (43) 104.488
        ' litres a day 0.043052 of the way, 80.172 % and 0.100861; July heats water only at 80.172
        ' %; (235) = -(0.15 (98) (204) + 0.100861 (64)).
        objCalc.sqlExecuteCommand("DELETE FROM [991 RdSAP2009-Product_MH_Cogen] WHERE BoilerCode = 990003")
        objCalc.sqlAppend("991 RdSAP2009-Product_MH_Cogen", "BoilerCode, Fuel, HWVessel, EfficiencyWaterHeating_2, ElectricityUsed_2, EfficiencyWaterHeating_3, ElectricityUsed_3, CogenPowerTopOfRange, HeatingDuration, PlantSizeRatio_A, Efficiency_A, Electricity_A",
                          "990003, 'Gas', 'None', 80, 0.1, 84, 0.12, 6, '24', 1.0, 90, 0.15")
        objData = House(objCalc)
        objData.BoilerSelect = "Product Database (Micro-Cogeneration)" : objData.BoilerCode = 990003 : objData.HeatingCodePrimary = 0
        objResults = Calculate(objData)
        With objResults
            Assert.Equal(90.0, .dblField206, 6)
            Assert.Equal(80.1722, .aField217(6), 4)
            Assert.Equal(-(0.15 * .dblField98 * .dblField204 + 0.100861 * .dblField64Winter), .dblField235, 2)
        End With
    End Sub

    <Fact>
    Public Sub ElectricSystemsFollowTables4cAnd11AndAppendixF()
        ' Storage heaters with no secondary system given: portable electric heaters take the
        ' Table 11 share 0.15 at 100 %.
        Dim objData As SAP2009Calculations.SAP2009Data = Flat(objCalc)
        objData.SecondaryHeatingType = "None" : objData.HeatingCodeSecondary = 0
        Dim objResults As SAP2009Calculations.SAP2009XMLresults = Calculate(objData)
        Assert.Equal(0.15, objResults.dblField201, 6)
        Assert.Equal(objResults.dblField98 * 0.15, objResults.dblField215, 6)

        ' An air-to-water heat pump of Table 4a (250 %) with radiators: space heating x 0.7 =
        ' 175 %, water heating x 0.7 = 175 % in every month.
        objData = House(objCalc)
        objData.PrimaryHeatingFuel = "Electricity" : objData.BoilerSelect = "SAP 2009 Table 4b" : objData.BoilerEfficiency = 0
        objData.BoilerType = "Heat Pump" : objData.BoilerOptions = "Air-to-water heat pump" : objData.HeatingCodePrimary = 214 : objData.PrimaryHeatingGroup = 2
        objResults = Calculate(objData)
        Assert.Equal(175.0, objResults.dblField206, 6)
        Assert.Equal(175.0, objResults.aField217(0), 6)
        Assert.Equal(175.0, objResults.aField217(6), 6)

        ' Appendix F, an electric CPSU of 210 litres at 85 degrees on the 10-hour tariff: Cmax =
        ' 0.1456 x 210 x 37 = 1131.31 W; January Tmin = [(39) (93) - Cmax + 1000 (45) / 744 -
        ' (95)] / (39), high-rate energy 0.024 (39) 31 (Tmin - Te) / (1 - e^(Te - Tmin)) over
        ' (45) + (98); none from June to September; the space heating units split by month.
        objData = House(objCalc)
        objData.ElectricityTariff = "10-hour" : objData.PrimaryHeatingFuel = "Electricity" : objData.BoilerSelect = "SAP 2009 Table 4b"
        objData.BoilerEfficiency = 0 : objData.BoilerType = "Boiler" : objData.BoilerOptions = "Electric CPSU" : objData.HeatingCodePrimary = 192
        objData.HotWaterHeatingType = "From electric CPSU" : objData.OtherHotWaterVolume = 210 : objData.WinterOperatingTemperature = 85
        objResults = Calculate(objData)
        With objResults
            Assert.Equal(1131.312, .dblCmax, 6)
            Dim dblTmin As Double = (.aField39(0) * .aField93(0) - 1131.312 + 1000 * .aField45(0) / 744 - .aField95(0)) / .aField39(0)
            Assert.Equal(dblTmin, .aTmin(0), 6)
            Dim dblHighRate As Double = 0.024 * .aField39(0) * 31 * (dblTmin - .aField96(0)) / (1 - Math.Exp(.aField96(0) - dblTmin))
            Assert.Equal(dblHighRate / (.aField45(0) + .aField98(0)), .aOnPeakFraction(0), 6)
            Assert.Equal(0.0, .aOnPeakFraction(6), 6)
            Assert.Equal(.aField211(0) * .aOnPeakFraction(0), .aField211OnPeak(0), 6)
            Assert.Equal(.dblField211OnPeak * .dblFuelPriceOnPeak / 100 + .dblField211OffPeak * .dblFuelPriceOffPeak / 100, .dblField240, 6)
        End With
    End Sub

    <Fact>
    Public Sub LowEnergyLightingIsRecommendedOnlyWhereMissing()
        Dim objImprovements As SAP2009Calculations.SAP2009Improvements = Nothing
        Dim objUse As SAP2009Calculations.SAP2009EnergyUse = Nothing
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objResults2 As New SAP2009Calculations.SAP2009XMLresults
        Dim objNormal As SAP2009Calculations.SAP2009Data = House(objCalc)
        Dim objEnhanced As SAP2009Calculations.SAP2009Data = House(objCalc)
        Dim objOutputs As New SAP2009Outputs
        Using objAnswerer As New MessageBoxAnswerer
            objOutputs.CalculateImprovementMeasures(objNormal, objEnhanced, objResults, objImprovements, objUse, objResults2)
            Assert.Equal(0, objAnswerer.Answered)
        End Using
        Assert.Equal(SAP2009Calculations.s_R, objImprovements.E_Status)
        Assert.True(objImprovements.E_SAPchange >= 0.45)
        Assert.True(objImprovements.E_CostSaving > 0)

        objNormal = House(objCalc) : objNormal.PercentLowEnergyLights = 100
        objEnhanced = objNormal
        objImprovements = Nothing
        objOutputs.CalculateImprovementMeasures(objNormal, objEnhanced, objResults, objImprovements, objUse, objResults2)
        Assert.Equal(SAP2009Calculations.s_AI, objImprovements.E_Status)
        Assert.Equal(0.0, objImprovements.E_SAPchange)
    End Sub

    <Fact>
    Public Sub ResultsAreSavedToTheHostTables()
        Dim objData As SAP2009Calculations.SAP2009Data = House(objCalc)
        objData.PropertyCode = 9903
        Dim objResults As SAP2009Calculations.SAP2009XMLresults = Calculate(objData)
        Dim objValue As Object = Nothing
        objCalc.sqlDelete("CalculationsBoth", "PropertyCode = 9903")
        objCalc.sqlDelete("CalculationsIndividual", "PropertyCode = 9903")
        objCalc.sqlDelete("CalculationsBothMonthly", "PropertyCode = 9903")

        Assert.True(objCalc.sqlAppend("CalculationsBoth", objCalc.FormatAppend1_CalculationsBoth(), objCalc.FormatAppend2_CalculationsBoth(objResults)))
        Assert.True(objCalc.sqlAppend("CalculationsIndividual", objCalc.FormatAppend1_CalculationsIndividual(), objCalc.FormatAppend2_CalculationsIndividual(objResults)))
        For intMonth As Integer = 0 To 11
            Assert.True(objCalc.sqlAppend("CalculationsBothMonthly", objCalc.FormatAppend1_CalculationsBothMonthly(), objCalc.FormatAppend2_CalculationsBothMonthly(objResults, intMonth)))
        Next
        Assert.True(objCalc.sqlFindField("CalculationsBoth", "SAPRating", objValue, "PropertyCode = 9903"))
        Assert.Equal(79.0, CDbl(objValue))
        Assert.True(objCalc.sqlFindField("CalculationsIndividual", "Field211", objValue, "PropertyCode = 9903"))
        Assert.Equal(objResults.dblField211, CDbl(objValue), 6)
        Assert.True(objCalc.sqlFindField("CalculationsBothMonthly", "Field98", objValue, "PropertyCode = 9903 AND Month = 1"))
        Assert.Equal(objResults.aField98(0), CDbl(objValue), 6)

        ' A second run on the flat updates the same row.
        objData = Flat(objCalc)
        objData.PropertyCode = 9903
        objResults = Calculate(objData)
        Assert.True(objCalc.sqlUpdate("CalculationsBoth", objCalc.FormatUpdate_CalculationsBoth(objResults), "PropertyCode = 9903"))
        Assert.True(objCalc.sqlFindField("CalculationsBoth", "SAPBand", objValue, "PropertyCode = 9903"))
        Assert.Equal("C", objValue)
        Assert.True(objCalc.sqlFindField("CalculationsBoth", "CO2Emissions", objValue, "PropertyCode = 9903"))
        Assert.Equal(objResults.CO2Emissions, CDbl(objValue), 6)
    End Sub

End Class
