Imports Xunit

''' <summary>
''' The SAP side of DER, TER, FEE, heat demand (RHI), zero carbon and the Code for
''' Sustainable Homes, and the Appendix P overheating check, each through its public call on
''' dwellings built here (the worksheet tests' house), with values worked out by hand from the
''' SAP 2009 worksheet and the Part L 2010 target formula; then the rules they rest on. A correct
''' run shows no message box.
''' </summary>
<Collection("Database")>
Public Class ComplianceTests

    Private ReadOnly objCalc As New SAP2009Calculations

    Public Sub New(ByVal objDatabase As DatabaseFixture)
        objCalc.sqlOpenConnection()
    End Sub

    ''' <summary>Runs a job as the host does and checks that it ran cleanly.</summary>
    Private Shared Sub RunQuietly(ByVal fnJob As Func(Of Boolean))
        Using objAnswerer As New MessageBoxAnswerer
            Assert.True(fnJob())
            Assert.Equal(0, objAnswerer.Answered)
        End Using
    End Sub

    ''' <summary>The SAP rating of the dwelling, whose results the TER and FEE runs start from.</summary>
    Private Function Rate(ByVal objData As SAP2009Calculations.SAP2009Data) As SAP2009Calculations.SAP2009XMLresults
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        RunQuietly(Function() objCalc.CalculateSAP2009(objData, objResults, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP, False))
        Return objResults
    End Function

    ''' <summary>The TER of the dwelling (a copy is rebuilt as the reference dwelling), in kg/m².</summary>
    Private Function Target(ByVal objData As SAP2009Calculations.SAP2009Data, ByRef objResults As SAP2009Calculations.SAP2009XMLresults) As Double
        Dim objReference As SAP2009Calculations.SAP2009Data = objData
        Dim objTER As SAP2009Calculations.SAP2009XMLresults = Rate(objData)
        RunQuietly(Function() objCalc.CalculateTER2009(objReference, objTER))
        objResults = objTER
        Return objReference.TERValue
    End Function

    <Fact>
    Public Sub DwellingMeetsItsTargetOnlyWithBetterInsulation()
        ' The house of the worksheet tests: (272) 2131.64 kg, DER 21.316 kg/m2.
        Dim objData As SAP2009Calculations.SAP2009Data = WorksheetTests.House(objCalc)
        Dim objDER As New SAP2009Calculations.SAP2009XMLresults
        Dim objTER As SAP2009Calculations.SAP2009XMLresults = Nothing
        Dim dblTER As Double = Target(objData, objTER)
        RunQuietly(Function() objCalc.CalculateDER2009(objData, objDER))
        Assert.Equal(21.3164, objData.DERValue, 4)
        Assert.Equal(21.32, objData.DERrating, 6)

        ' The reference dwelling of the same size: glazing 25 % of 100 m2, a 1.85 m2 door (U 2)
        ' and 23.15 m2 of windows (U 2, 1.85185 with curtains) in 150 m2 of walls (U 0.35), roof
        ' 0.16, floor 0.25: (31) 250, (33) 42.870 + 3.7 + 43.75 + 8 + 12.5 = 110.820, (36) 0.11 x
        ' 250 = 27.5; air test 10 and 3 fans: (18) 10 / 20 + 30 / 250 = 0.62, two sheltered sides:
        ' (21) 0.527; a 78 % gas boiler, 10 % electric secondary, 30 % low-energy lights (GL
        ' 0.0968, C2 0.96): (232) 842.00 x 0.85 x 0.96 x 0.99854 = 686.07.
        With objTER
            Assert.Equal(250.0, .dblField31, 6)
            Assert.Equal(110.8204, .dblField33, 4)
            Assert.Equal(27.5, .dblField36, 6)
            Assert.Equal(0.62, .dblField18, 6)
            Assert.Equal(0.527, .dblField21, 6)
            Assert.Equal(78.9, .dblField206, 6)
            Assert.Equal(0.1, .dblField201, 6)
            Assert.Equal(686.07, .dblField232, 2)
            ' TER = ((265 + 267) / TFA x FF 1 x EFA 1.021 + (268) / TFA x 1.225) x (1 - 0.2) x (1 -
            ' 0.25); here (2617.42 + 90.48) / 100 and 354.70 / 100: 19.196.
            Assert.Equal(((.dblField265 + .dblField267) / 100 * 1.021 + .dblField268 / 100 * 1.225) * 0.6, dblTER, 6)
        End With
        Assert.Equal(19.1956, dblTER, 4)
        Assert.True(objData.DERrating > Math.Round(dblTER, 2))

        ' Walls 0.2, roof 0.1, floor 0.12, windows 1.2, air test 3 and y 0.04: the same target,
        ' now met.
        objData = BetterInsulated()
        Assert.Equal(dblTER, Target(objData, objTER), 6)
        objDER = New SAP2009Calculations.SAP2009XMLresults
        RunQuietly(Function() objCalc.CalculateDER2009(objData, objDER))
        Assert.Equal(objDER.dblField272 / 100, objData.DERValue, 6)
        Assert.True(objData.DERrating <= Math.Round(dblTER, 2))
    End Sub

    Private Function BetterInsulated() As SAP2009Calculations.SAP2009Data
        Dim objData As SAP2009Calculations.SAP2009Data = WorksheetTests.House(objCalc)
        objData.Envelopes(0).UValue = 0.12 : objData.Envelopes(2).UValue = 0.2 : objData.Envelopes(3).UValue = 0.1
        objData.Openings(0).UValue = 1.2 : objData.Openings(1).UValue = 1.2
        objData.PressureTestValue = 3 : objData.TBYValue = 0.04
        Return objData
    End Function

    <Fact>
    Public Sub FabricEnergyEfficiencyTakesItsFixedAssumptions()
        ' From the SAP run of the house (TFA 100 m2): 3 fans and natural ventilation, (8) 30 /
        ' 250 = 0.12; reduced gains, N 2.73953: metabolic 50 N = 136.976 W, cooking 23 + 5 N =
        ' 36.698 W, no pumps or fans; instantaneous hot water with no losses: (64) 0.85 x
        ' 1647.9385 = 1400.748; cooling of the whole floor with the intermittency factor 0.25.
        Dim objData As SAP2009Calculations.SAP2009Data = WorksheetTests.House(objCalc)
        objData.VentilationType = "Balanced mechanical (heat recovery)" : objData.NoOfFans = 0
        Dim objResults As SAP2009Calculations.SAP2009XMLresults = Rate(objData)
        RunQuietly(Function() objCalc.CalculateFEE2009(objData, objResults))
        With objResults
            Assert.Equal(0.12, .dblField8, 6)
            Assert.Equal(0.0, .dblField23b, 6)
            Assert.Equal(136.9763, .aField66(0), 4)
            Assert.Equal(36.6976, .aField69(0), 4)
            Assert.Equal(0.0, .aField70(0), 6)
            Assert.Equal(1400.748, .dblField64, 3)
            Assert.Equal(1.0, .dblField105, 6)
            Assert.Equal(0.25, .dblField106, 6)
            Assert.True(.dblField108 > 0)
            Assert.Equal(.dblField99 + .dblField108, objData.FEErating, 6)
        End With
        Assert.Equal(100.0, objData.PercentLowEnergyLights, 6)
    End Sub

    <Fact>
    Public Sub HeatDemandUsesTheRegionsWeatherWithoutSolarWaterHeating()
        ' East Pennines: (96) January 4.3 and July 16.6 degrees (Table U1) in place of the UK
        ' average; the solar panel comes off, so the hot water is the house's (64) 1647.94 +
        ' 416.77 + 360 = 2424.71.
        Dim objData As SAP2009Calculations.SAP2009Data = WorksheetTests.House(objCalc)
        objData.SolarHeatingPresent = True : objData.SolarHeatingCollectorType = "Evacuated tube" : objData.SolarHeatingArea = 3
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        RunQuietly(Function() objCalc.CalculateRHI2009(objData, objResults))
        Assert.False(objData.SolarHeatingPresent)
        Assert.Equal(4.3, objResults.aField96(0), 6)
        Assert.Equal(16.6, objResults.aField96(6), 6)
        Assert.Equal(2424.707, objData.RHIWaterHeating, 3)
        Assert.Equal(objResults.dblField98, objData.RHISpaceHeating, 6)
        Assert.Equal(objResults.dblField98, objResults.WHRHSH, 6)

        ' The demand follows the region: colder Highland above East Pennines above Thames.
        Dim dblEastPennines As Double = objData.RHISpaceHeating
        For Each strRegion As String In {"Highland", "Thames"}
            objData = WorksheetTests.House(objCalc)
            objData.ITRegion = strRegion
            objResults = New SAP2009Calculations.SAP2009XMLresults
            RunQuietly(Function() objCalc.CalculateRHI2009(objData, objResults))
            Assert.True(If(strRegion = "Highland", objData.RHISpaceHeating > dblEastPennines, objData.RHISpaceHeating < dblEastPennines))
        Next
    End Sub

    <Fact>
    Public Sub ZeroCarbonFiguresAndCodeLevelComeWithTheDer()
        ' 5 kWp of PV facing south at 30 degrees: 0.8 x 5 x 1073 = 4292 kWh at 0.529 kg/kWh takes
        ' 2270.47 kg off the house's 2131.64: DER -1.388. Zero carbon: appliances 2926.68 kWh x
        ' 0.517 / 100 = 15.131, cooking (119 + 24 N) / 100 = 1.847, 40 kWh/m2 of further
        ' generation -40 x 0.529 = -21.16: (ZC8) -5.57; the heat loss parameter 1.576 is above 0.8,
        ' so not zero carbon. The DER is 100 % below the TER: Code level 5, 14 credits.
        Dim objData As SAP2009Calculations.SAP2009Data = WorksheetTests.House(objCalc)
        objData.PVPresent = True : objData.PVPower = 5 : objData.PVOrientation = "South" : objData.PVAngle = "30 degrees" : objData.PVShading = "None or very little"
        objData.ZCpresent = True : objData.ZCelectricity = 40
        Dim objTER As SAP2009Calculations.SAP2009XMLresults = Nothing
        objData.TERValue = Target(objData, objTER)
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        RunQuietly(Function() objCalc.CalculateDER2009(objData, objResults))
        With objResults
            Assert.Equal(-1.3883, objData.DERValue, 4)
            Assert.Equal(objData.DERValue, .ZC1, 6)
            Assert.Equal(15.1309, .ZC2, 4)
            Assert.Equal(1.8475, .ZC3, 4)
            Assert.Equal(.ZC1 + .ZC2 + .ZC3, .ZC4, 6)
            Assert.Equal(0.0, .ZC5, 6)
            Assert.Equal(-21.16, .ZC7, 6)
            Assert.Equal(-5.5699, .ZC8, 4)
            Assert.True(.ZCpassDER And .ZCpassCO2)
            Assert.False(.ZCpassHLP Or .ZCpass)
            Assert.Equal(5, .CSH)
            Assert.Equal(14, .SHcredits)
        End With
        Assert.Equal(5, objData.CSH)
        Assert.False(objData.ZCpass)
    End Sub

    <Fact>
    Public Sub CodeLevelFollowsTheCutOfDerBelowTer()
        ' Level and credits by the whole per cent of the cut: 9.5 scores nothing, 10.5 is level 1
        ' with a credit, 25 level 3 (credits 22 to 25: 4), 44.5 level 4 with 8; 100 % is level 5
        ' with 14, or 6 with 15 for a zero carbon home; only England and Wales is scored.
        For Each aCase As Object() In {New Object() {18.1, 20.0, False, "England and Wales", 0, 0},
                                       New Object() {17.9, 20.0, False, "England and Wales", 1, 1},
                                       New Object() {15.0, 20.0, False, "England and Wales", 3, 4},
                                       New Object() {11.1, 20.0, False, "England and Wales", 4, 8},
                                       New Object() {-0.5, 20.0, False, "England and Wales", 5, 14},
                                       New Object() {-0.5, 20.0, True, "England and Wales", 6, 15},
                                       New Object() {15.0, 20.0, False, "Scotland", 0, 0}}
            Dim objData As SAP2009Calculations.SAP2009Data = objCalc.InitEnergyData()
            Dim objResults As New SAP2009Calculations.SAP2009XMLresults
            objData.DERValue = CDbl(aCase(0)) : objData.TERValue = CDbl(aCase(1)) : objData.ZCpass = CBool(aCase(2)) : objData.Region = CStr(aCase(3))
            Assert.True(objCalc.CalculateSAP_CSH(objData, objResults))
            Assert.Equal(CInt(aCase(4)), objData.CSH)
            Assert.Equal(CInt(aCase(5)), objResults.SHcredits)
        Next
    End Sub

    <Fact>
    Public Sub TargetTakesTheActualFuelAndStoreysAndLeavesTheConnectionOpen()
        ' An oil boiler: fuel factor 1.17 and EFA 1.034 in the target formula; a first floor 2.4 m
        ' high: (5) 50 x 2.5 + 50 x 2.4 = 245 m3 in the reference dwelling too; the caller's open
        ' connection stays open for its next call.
        Dim objData As SAP2009Calculations.SAP2009Data = WorksheetTests.House(objCalc)
        objData.PrimaryHeatingFuel = "Oil" : objData.Envelopes(1).Height = 2.4
        Dim objTER As SAP2009Calculations.SAP2009XMLresults = Nothing
        Dim dblTER As Double = Target(objData, objTER)
        Assert.Equal(245.0, objTER.dblField5, 6)
        Assert.Equal(1.17, objTER.FuelFactor, 6)
        Assert.Equal(((objTER.dblField265 + objTER.dblField267) / 100 * 1.17 * 1.034 + objTER.dblField268 / 100 * 1.225) * 0.6, dblTER, 6)
        Assert.True(objCalc.sqlIsConnectionOpen())
        Dim objValue As Object = Nothing
        Assert.True(objCalc.sqlFindField("991 RdSAP2009-Product_FuelPrices", "FuelFactor", objValue, "FuelType = 'Gas'"))

        ' Community heating from biomass boilers: the factors of that fuel (1 and 1), the
        ' reference dwelling itself heated by gas.
        objData = WorksheetTests.House(objCalc)
        objData.PrimaryHeatingType = "Community scheme" : objData.CommunityHeatingSource1 = "Boilers" : objData.CommunityHeatingFuel1 = "Biomass"
        objData.CommunityHeatingFraction1 = 1 : objData.CommunityHeatingEfficiency1 = 80 : objData.CommunityHeatingControlType = "Flat rate charging, programmer and TRVs"
        objData.MainsDistributionType = "Unknown" : objData.HotWaterHeatingType = "From community scheme"
        dblTER = Target(objData, objTER)
        Assert.Equal(1.0, objTER.FuelFactor, 6)
        Assert.Equal(((objTER.dblField265 + objTER.dblField267) / 100 + objTER.dblField268 / 100 * 1.225) * 0.6, dblTER, 6)
    End Sub

    ''' <summary>
    ''' The house facing south with 25 m2 of windows there and 4 m2 north, in Thames, one air
    ''' change an hour in summer.
    ''' </summary>
    Private Function SunnyHouse() As SAP2009Calculations.SAP2009Data
        Dim objData As SAP2009Calculations.SAP2009Data = WorksheetTests.House(objCalc)
        objData.ITPresent = True : objData.ITCurtains = "None" : objData.ITACHValue = 1 : objData.ITRegion = "Thames" : objData.ITOrientation = "South"
        objData.Openings(0).Area = 25 : objData.Openings(1).Area = 4
        Return objData
    End Function

    <Fact>
    Public Sub SouthFacingHouseWithLargeWindowsRisksOverheating()
        ' July in Thames (17.9 degrees, 203 W/m2 at latitude 51.5, declination 21.2): the south
        ' windows see 0.54178 x 203 = 109.98 W/m2, the north 84.93; gains 0.9 x 0.63 x 0.7 x 0.9
        ' (summer access) x (25 x 109.98 + 4 x 84.93) = 1103.51 W. Heat loss (37) = 29 x 1.50376 +
        ' 119 x 0.3 + 6 + 8 + 10 + 0.08 x 250 = 123.309, + 0.33 x 1 x 250 = 205.809 W/K. Thermal
        ' mass 2 - 0.007 x 250 = 0.25: (P7) = 17.9 + (1103.51 + internal gains) / 205.809 + 0.25,
        ' above 23.5: high.
        Dim objData As SAP2009Calculations.SAP2009Data = SunnyHouse()
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        RunQuietly(Function() objCalc.CalculateDER2009(objData, objResults))
        With objResults
            Assert.Equal(109.9815, .aSF(0), 4)
            Assert.Equal(1103.5078, .aP3(1), 4)
            Assert.Equal(205.809, .dblP2, 3)
            Assert.Equal(0.25, .dblTMass, 6)
            Assert.Equal(.aField73(6) - .aField70(6), .aInternalGains(1), 6)
            Assert.Equal(17.9 + (1103.5078 + .aInternalGains(1)) / 205.809 + 0.25, .aP7(1), 3)
            Assert.True(.aP7(1) >= 23.5)
            Assert.Equal("High", .ITBand)
            Assert.Equal(4, .ITRating)
        End With
        Assert.Equal("High", objData.ITBand)
    End Sub

    <Fact>
    Public Sub OverheatingFallsWithShadingAndIsNotAssessedForExistingDwellings()
        ' Light-coloured blinds (Table P3: 0.6) cut every window's gain to 0.6 of it; with also
        ' more air (6 air changes) the risk drops below high.
        Dim objData As SAP2009Calculations.SAP2009Data = SunnyHouse()
        objData.ITCurtains = "Light-coloured curtain or roller blind" : objData.ITACHValue = 6
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        RunQuietly(Function() objCalc.CalculateDER2009(objData, objResults))
        Assert.Equal(1103.5078 * 0.6, objResults.aP3(1), 4)
        Assert.NotEqual("High", objData.ITBand)

        ' A wide overhang over the south window (ratio 0.4, Table P4 0.66) lowers its summer factor
        ' to 0.9 + 0.66 - 1 = 0.56; a north window from the Table 6b list without a g of its own
        ' takes the list's, 0.72 for low-E double glazing with a hard coating.
        objData = SunnyHouse()
        objData.Openings(0).OverhangWidthCode = 3 : objData.Openings(0).OverhangRatio = "0.4"
        objData.Openings(1).SourceCode = 1 : objData.Openings(1).GValue = 0
        objResults = New SAP2009Calculations.SAP2009XMLresults
        RunQuietly(Function() objCalc.CalculateDER2009(objData, objResults))
        Assert.Equal(0.56, objResults.aZSummer(0), 6)
        Assert.Equal(0.72, objResults.aG(1), 6)

        ' A north window of no listed construction keeps its own frame factor, not the south one's.
        objData = SunnyHouse()
        objData.Openings(1).ConstructionCode = 0 : objData.Openings(1).FrameFactor = 0.8
        objResults = New SAP2009Calculations.SAP2009XMLresults
        RunQuietly(Function() objCalc.CalculateDER2009(objData, objResults))
        Assert.Equal(0.8, objResults.aFF(1), 6)

        objData = SunnyHouse()
        objData.SAPSystem = SAP2009Calculations.SAP_SYSTEM_EXISTING
        objResults = New SAP2009Calculations.SAP2009XMLresults
        RunQuietly(Function() objCalc.CalculateDER2009(objData, objResults))
        Assert.Null(objData.ITBand)
        Assert.Equal(0.0, objResults.aP7(1), 6)
    End Sub

End Class
