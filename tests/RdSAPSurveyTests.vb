Imports System.Data.SqlClient
Imports Xunit

''' <summary>
''' Whole surveys: the rest of the RdSAP 2009 survey
''' expanded by CalculateRDSAP2009 (extensions, rooms in the roof, conservatory, community and
''' product database heating, hot water options, renewables), the energy banding, the RHI heat
''' demand and a survey in the older column layout; then the Appendix S (9.91) rules they rest on,
''' grouped by area. Expected values are worked out by hand from Appendix S.
''' </summary>
Partial Public Class RdSAPConversionTests

    ''' <summary>
    ''' The semi-detached house detached, with a band D room in the roof of 24 m² (100 mm at the
    ''' ceiling, 50 mm in the walls), a band F single storey extension of 12 m² (filled cavity, a
    ''' flat roof of unknown insulation, a solid floor), a band I one of 8 m² (cavity as built, 200
    ''' mm in the loft, a suspended floor) and a double glazed conservatory of 10 m², not separated.
    ''' </summary>
    Private Function ExtendedHouse() As SAP2009Calculations.RdSAP2009Data
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.PropertyCode = 1101
        re.DwellingType2 = "Detached"
        re.AgeBandRoof = "D" : re.RoofFloorArea = 24
        re.RoomsInRoofInsulationTypeMain = "All Elements" : re.RoomsInRoofInsulationThicknessMain = "100mm" : re.RoomsInRoofWallInsulationThicknessMain = "50mm"
        re.AgeBandExtension = "F" : re.NoOfStoreysExtension = 1
        re.GroundFloorAreaExtension = 12 : re.GroundFloorHeightExtension = 2.4 : re.GroundFloorPerimeterExtension = 10
        re.WallConstructionExtension = "Cavity" : re.WallInsulationExtension = "Filled Cavity"
        re.RoofConstructionExtension = "Flat" : re.RoofInsulationTypeExtension = "Flat Roof Insulation" : re.RoofInsulationThicknessExtension = "Unknown"
        re.GroundFloorTypeExtension = "Ground Floor" : re.GroundFloorConstructionExtension = "Solid" : re.GroundFloorInsulationExtension = "As Built"
        re.AgeBandExtension2 = "I" : re.NoOfStoreysExtension2 = 1
        re.GroundFloorAreaExtension2 = 8 : re.GroundFloorHeightExtension2 = 2.3 : re.GroundFloorPerimeterExtension2 = 8
        re.WallConstructionExtension2 = "Cavity" : re.WallInsulationExtension2 = "As Built"
        re.RoofConstructionExtension2 = "Pitched (Slates or Tiles)" : re.RoofInsulationTypeExtension2 = "Between Joists" : re.RoofInsulationThicknessExtension2 = "200mm"
        re.GroundFloorTypeExtension2 = "Ground Floor" : re.GroundFloorConstructionExtension2 = "Suspended Timber" : re.GroundFloorInsulationExtension2 = "As Built"
        re.ConservatoryType = "Not Separated" : re.ConservatoryArea = 10 : re.ConservatoryPerimeter = 9 : re.ConservatoryHeight = "1 storey" : re.ConservatoryDoubleGlazed = True
        Return re
    End Function

    ''' <summary>
    ''' The top floor flat on a community scheme with gas boilers, charged by use, off an unheated
    ''' corridor with 6 m of wall to it; hot water from the scheme into its 110 litre cylinder.
    ''' </summary>
    Private Function CommunityFlat() As SAP2009Calculations.RdSAP2009Data
        Dim re As SAP2009Calculations.RdSAP2009Data = Flat()
        re.PropertyCode = 1102
        re.BlockCorridorType = "Unheated Corridor" : re.BlockWallLength = 6
        re.PrimaryHeatingType1 = "Community scheme - boilers" : re.PrimaryHeatingType2 = "Gas"
        re.PrimaryHeatingType3 = SAP2009Calculations.s_NA : re.PrimaryHeatingType4 = SAP2009Calculations.s_NA
        re.PrimaryHeatingControlType = "Charging system linked to use of community heating, programmer and TRVs" : re.HeatingCodeControls = 2306
        re.PrimaryHeatingEmitterType = "Radiators"
        re.MeterType = "Single" : re.FuelCodePrimary = 51
        re.SecondaryHeatingType1 = "None" : re.SecondaryHeatingType2 = SAP2009Calculations.s_NA
        re.WaterHeatingType = "From main heating system" : re.WaterHeatingFuel = "Gas" : re.ElectricImmersionOffPeak = False
        re.CylinderSize = "Normal (90-130 litres)" : re.CylinderInsulationThickness = "25mm"
        Return re
    End Function

    ''' <summary>
    ''' The semi-detached house on an air-to-water heat pump (Table 4a) with a dual meter, a 160
    ''' litre cylinder, and photovoltaics of unknown details on 40% of the roof.
    ''' </summary>
    Private Function HeatPumpHouse() As SAP2009Calculations.RdSAP2009Data
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.PropertyCode = 1103
        re.PrimaryHeatingType2 = "Electricity" : re.PrimaryHeatingType3 = "Heat Pump" : re.PrimaryHeatingType4 = "Air-to-water heat pump"
        re.FlueType = SAP2009Calculations.s_NA : re.MeterType = "Dual" : re.FuelCodePrimary = 30 : re.MainsGasAvailable = False
        re.WaterHeatingFuel = "Electricity"
        re.CylinderSize = "Medium (131-170 litres)" : re.CylinderInsulationThickness = "50mm"
        re.PVPresent = True : re.PVKnown = False : re.PVPercentage = 40
        Return re
    End Function

    ''' <summary>The energy banding of a rated survey; no message box may open.</summary>
    Private Function Banding(ByVal re As SAP2009Calculations.RdSAP2009Data, ByVal objData As SAP2009Calculations.SAP2009Data,
                             ByVal objResults As SAP2009Calculations.SAP2009XMLresults) As SAP2009Calculations.SAP2009EnergyBanding
        Dim objBanding As New SAP2009Calculations.SAP2009EnergyBanding
        Using objAnswerer As New MessageBoxAnswerer
            objCalc.RDCalculateEnergyBanding(re, objData, objResults, objBanding)
            Assert.Equal(0, objAnswerer.Answered)
        End Using
        Return objBanding
    End Function

    <Fact>
    Public Sub DetachedHouseWithExtensionsRoomInRoofAndConservatoryIsRatedAndBanded()
        Dim re As SAP2009Calculations.RdSAP2009Data = WrittenAndRead(ExtendedHouse())
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objData As SAP2009Calculations.SAP2009Data = Rated(re, objResults)

        ' 45 + 45 m², the room in the roof 24, the extensions 12 and 8 and the conservatory 10.
        Assert.Equal(144.0, objResults.dblField4, 9)
        Assert.Equal(51, objResults.SAPrating)
        Assert.Equal("E", objResults.SAPBand)
        Assert.Equal(144 * 0.21, objData.LivingRoomArea, 9)
        Assert.Equal(3, objData.NoOfStoreys)
        Assert.Equal(2, Envelope(objData, "Roof Room (Main Property)").Storey)

        ' Table S4 on the 134 m² without the conservatory, 0.1294 x 134 + 5.515 = 22.8546 m², shared
        ' by floor area: the main part 114/134, the extensions 12/134 and 8/134, each 80% double
        ' glazed. Each part's walls are its perimeter times its storey heights.
        Assert.Equal(22.8546 * 114 / 134 * 0.8, Opening(objData, "Windows (Main Property)").Area, 9)
        Assert.Equal(22.8546 * 12 / 134 * 0.8, Opening(objData, "Windows (Extension 1)").Area, 9)
        Assert.Equal(22.8546 * 12 / 134 * 0.2, Opening(objData, "Single Glazed Windows (Extension 1)").Area, 9)
        Assert.Equal(22.8546 * 8 / 134 * 0.8, Opening(objData, "Windows (Extension 2)").Area, 9)
        Assert.Equal(92.7 - 22.8546 * 114 / 134 - 3.7, Envelope(objData, "Walls (Main Property)").Area, 9)
        ' Extension 1: band F filled cavity 0.4 (Table S6), 10 x 2.4 m of wall; its solid floor
        ' (w = 0.26): B = 2.4, dt = 0.575, U = 3 ln(pi x 2.4 / 0.575 + 1) / (pi x 2.4 + 0.575) = 0.98;
        ' its flat roof of unknown insulation 0.68 (Table S10).
        Dim objWall As SAP2009Calculations.SAP2009Data_Envelopes = Envelope(objData, "Walls (Extension 1)")
        Assert.Equal(0.4, objWall.UValue)
        Assert.Equal(24.0, objWall.AreaGross, 9)
        Assert.Equal(24 - 22.8546 * 12 / 134, objWall.Area, 9)
        Assert.Equal(0.98, Envelope(objData, "Ground Floor (Extension 1)").UValue)
        Assert.Equal(SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_GroundFloor, Envelope(objData, "Ground Floor (Extension 1)").EnvelopeTypeCode)
        Assert.Equal(0.68, Envelope(objData, "Roof (Extension 1)").UValue)
        Assert.Equal(12.0, Envelope(objData, "Roof (Extension 1)").Area)
        ' Extension 2: band I cavity as built 0.45, 200 mm in the loft 0.2 (Table S9).
        Assert.Equal(0.45, Envelope(objData, "Walls (Extension 2)").UValue)
        Assert.Equal(18.4, Envelope(objData, "Walls (Extension 2)").AreaGross, 9)
        Assert.Equal(0.2, Envelope(objData, "Roof (Extension 2)").UValue)

        ' The room in the roof: a flat ceiling of its 24 m² at 100 mm (0.4) and walls of
        ' 11 x sqrt(24 / 1.5) = 44 m² at 50 mm (0.68); the loft above the rest, 45 - 24 = 21 m².
        Assert.Equal(24.0, Envelope(objData, "Roof Room Ceiling (Main Property)").Area)
        Assert.Equal(0.4, Envelope(objData, "Roof Room Ceiling (Main Property)").UValue)
        Assert.Equal(44.0, Envelope(objData, "Roof Room Walls (Main Property)").Area, 9)
        Assert.Equal(0.68, Envelope(objData, "Roof Room Walls (Main Property)").UValue)
        Assert.Equal(21.0, Envelope(objData, "Roof (Main Property)").Area)

        ' The conservatory: its floor, walls of 9 m x 2.5 m and roof of 10 m² double glazed.
        Assert.Equal(10.0, Envelope(objData, "Conservatory Floor").Area)
        Assert.Equal(22.5, Opening(objData, "Conservatory Walls").Area, 9)
        Assert.Equal(3.1, Opening(objData, "Conservatory Walls").UValue)
        Assert.Equal(3.3, Opening(objData, "Conservatory Roof").UValue)
        Assert.False(objData.SeparatedConservatoryPresent)

        ' The banding lists each part's walls, roofs and floors: walls up to 1.6 rate 2, up to 0.6
        ' rate 4; the room in the roof at its area-weighted U-value (24 x 0.4 + 44 x 0.68) / 68 =
        ' 0.58 rates 3; the 8 m² roof of extension 2 is too small to list.
        Dim objBanding As SAP2009Calculations.SAP2009EnergyBanding = Banding(re, objData, objResults)
        Assert.Equal({"Cavity wall, as built, no insulation (assumed)", "Cavity wall, filled cavity", "Cavity wall, as built, insulated (assumed)"}, objBanding.RdWallsDescription)
        Assert.Equal({1.6, 0.4, 0.45}, objBanding.RdWallsUValue)
        Assert.Equal({2, 4, 4}, objBanding.RdWallsCostRating)
        Assert.Equal({"Pitched, 100 mm loft insulation", "Roof room(s), insulated", "Flat, limited insulation"}, objBanding.RdRoofDescription)
        Assert.Equal((24 * 0.4 + 44 * 0.68) / 68, objBanding.RdRoofUValue(1), 9)
        Assert.Equal({3, 3, 2}, objBanding.RdRoofCostRating)
        Assert.Equal({"Suspended, no insulation (assumed)", "Solid, no insulation (assumed)", "Suspended, limited insulation (assumed)"}, objBanding.RdFloorDescription)
    End Sub

    <Fact>
    Public Sub FlatOnCommunityHeatingIsRatedAndBanded()
        Dim re As SAP2009Calculations.RdSAP2009Data = WrittenAndRead(CommunityFlat())
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objData As SAP2009Calculations.SAP2009Data = Rated(re, objResults)

        Assert.Equal(60.0, objResults.dblField4, 9)
        Assert.Equal(70, objResults.SAPrating)
        Assert.Equal("C", objResults.SAPBand)

        ' Community boilers of the scheme's fuel at 80% (Table 4a), the whole heat from them;
        ' hot water from the scheme too; distribution losses unknown.
        Assert.Equal(301L, objData.HeatingCodePrimary)
        Assert.Equal("Boilers", objData.CommunityHeatingSource1)
        Assert.Equal("Gas", objData.CommunityHeatingFuel1)
        Assert.Equal(80.0, objData.CommunityHeatingEfficiency1)
        Assert.Equal(1.0, objData.CommunityHeatingFraction1)
        Assert.Equal("Charging system linked to use of community heating, programmer and TRVs", objData.CommunityHeatingControlType)
        Assert.Equal(SAP2009Calculations.DistributionLossSource_Unknown, objData.MainsDistributionType)
        Assert.Equal("From community scheme", objData.HotWaterHeatingType)

        ' The wall to the unheated corridor, 6 m x 2.4 m, is sheltered: band H cavity 0.6 behind
        ' the corridor's 0.4 m²K/W, 1 / (1 / 0.6 + 0.4) = 0.48; it comes off the exposed walls,
        ' 24 x 2.4 - 14.4 = 43.2 m² gross, less the windows 0.0813 x 60 + 3.744 = 8.622 m².
        Dim objCorridor As SAP2009Calculations.SAP2009Data_Envelopes = Envelope(objData, "Sheltered Walls (Main Property)")
        Assert.Equal(14.4, objCorridor.Area, 9)
        Assert.Equal(0.48, objCorridor.UValue)
        Assert.Equal(43.2, Envelope(objData, "Walls (Main Property)").AreaGross, 9)
        Assert.Equal(43.2 - 8.622, Envelope(objData, "Walls (Main Property)").Area, 9)

        Dim objBanding As SAP2009Calculations.SAP2009EnergyBanding = Banding(re, objData, objResults)
        Assert.Equal("Community scheme", objBanding.MHDescription)
        Assert.Equal(5, objBanding.MHCostRating)
        Assert.Equal("Charging system linked to use of community heating, programmer and TRVs", objBanding.MHControlsDescription)
        Assert.Equal("Community scheme", objBanding.HWDescription)
        Assert.Equal("None", objBanding.SHDescription)
    End Sub

    <Fact>
    Public Sub HouseWithHeatPumpAndPhotovoltaicsIsRatedAndBanded()
        Dim re As SAP2009Calculations.RdSAP2009Data = WrittenAndRead(HeatPumpHouse())
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objData As SAP2009Calculations.SAP2009Data = Rated(re, objResults)

        Assert.Equal(90.0, objResults.dblField4, 9)
        Assert.Equal(59, objResults.SAPrating)
        Assert.Equal("D", objResults.SAPBand)

        ' Table 4a air-to-water heat pump, 250%, on the 10-hour tariff of a dual meter (S12); its
        ' hot water through the 160 litre cylinder.
        Assert.Equal(214L, objData.HeatingCodePrimary)
        Assert.Equal(250.0, objData.BoilerEfficiency)
        Assert.Equal(SAP2009Calculations.Tariff_10, objData.ElectricityTariff)
        Assert.Equal("From main heating system", objData.HotWaterHeatingType)
        Assert.Equal(160.0, objData.OtherHotWaterVolume)
        ' PV of unknown details (S11): 0.12 kWp a m² of 40% of the 45 m² roof, 2.16 kWp facing
        ' south at 30° with modest overshading; the peak power kept in the survey.
        Assert.True(objData.PVPresent)
        Assert.Equal(0.12 * 45 * 0.4, objData.PVPower, 9)
        Assert.Equal("South", objData.PVOrientation)
        Assert.Equal("30 degrees", objData.PVAngle)
        Assert.Equal("Modest", objData.PVShading)
        Assert.Equal(objData.PVPower, re._PVPower)

        Dim objBanding As SAP2009Calculations.SAP2009EnergyBanding = Banding(re, objData, objResults)
        Assert.Equal("Air source heat pump, radiators, electric", objBanding.MHDescription)
        Assert.Equal(3, objBanding.MHCostRating)
        Assert.Equal("From main system", objBanding.HWDescription)
    End Sub

    <Fact>
    Public Sub EnergyBandingDescribesTheElementsInEnglishAndWelsh()
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objData As SAP2009Calculations.SAP2009Data = Rated(re, objResults)
        Dim objBanding As SAP2009Calculations.SAP2009EnergyBanding = Banding(re, objData, objResults)

        ' Each element with its description and rating: walls U 1.6 rate 2, a roof of 0.4 rates 3
        ' (over 0.35, up to 0.5); floors are not rated.
        Assert.Equal("Walls", objBanding.RdWallsElement(0))
        Assert.Equal("Cavity wall, as built, no insulation (assumed)", objBanding.RdWallsDescription(0))
        Assert.Equal(2, objBanding.RdWallsCostRating(0))
        Assert.Equal("Pitched, 100 mm loft insulation", objBanding.RdRoofDescription(0))
        Assert.Equal(3, objBanding.RdRoofCostRating(0))
        Assert.Equal("Suspended, no insulation (assumed)", objBanding.RdFloorDescription(0))
        Assert.Equal(0, objBanding.RdFloorCostRating(0))
        Assert.Equal("Mostly double glazing", objBanding.WindowsDescription)
        Assert.Equal("Boiler and radiators, mains gas", objBanding.MHDescription)
        Assert.Equal("Programmer, room thermostat and TRVs", objBanding.MHControlsDescription)
        Assert.Equal("From main system", objBanding.HWDescription)
        Assert.Equal("Low energy lighting in 40% of fixed outlets", objBanding.LightingDescription)

        ' A Welsh EPC: the same elements in Welsh (SAP_WelshText), rated alike.
        re = House()
        re.WelshEPC = True
        objData = Rated(re, objResults)
        objBanding = Banding(re, objData, objResults)
        Assert.Equal("Waliau", objBanding.RdWallsElement(0))
        Assert.Equal("Waliau ceudod, fel y’u hadeiladwyd, dim inswleiddio (rhagdybiaeth)", objBanding.RdWallsDescription(0))
        Assert.Equal(2, objBanding.RdWallsCostRating(0))
        Assert.Equal("Ar oleddf, 100 mm o inswleiddio yn y llofft", objBanding.RdRoofDescription(0))
        Assert.Equal("Crog, dim inswleiddio (rhagdybiaeth)", objBanding.RdFloorDescription(0))
        Assert.Equal("Gwydr dwbl gan mwyaf", objBanding.WindowsDescription)
        Assert.Equal("Bwyler a rheiddiaduron, nwy prif gyflenwad", objBanding.MHDescription)
        Assert.Equal("O'r brif system", objBanding.HWDescription)
    End Sub

    <Fact>
    Public Sub HeatDemandRunsLoftCavityAndSolidWallInsulationInTurn()
        ' The house with 100 mm in the loft and unfilled cavities, and a band D solid brick
        ' extension of 10 m² with 200 mm in its loft.
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.AgeBandExtension = "D" : re.NoOfStoreysExtension = 1
        re.GroundFloorAreaExtension = 10 : re.GroundFloorHeightExtension = 2.5 : re.GroundFloorPerimeterExtension = 9
        re.WallConstructionExtension = "Solid Brick" : re.WallInsulationExtension = "As Built"
        re.RoofConstructionExtension = "Pitched (Slates or Tiles)" : re.RoofInsulationTypeExtension = "Between Joists" : re.RoofInsulationThicknessExtension = "200mm"
        re.GroundFloorTypeExtension = "Ground Floor" : re.GroundFloorConstructionExtension = "Solid" : re.GroundFloorInsulationExtension = "As Built"
        Dim reEnhanced As SAP2009Calculations.RdSAP2009Data = Nothing
        Dim objEnhanced As SAP2009Calculations.SAP2009Data = Nothing
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objDemand As New SAP2009Calculations.SAP2009HeatDemand
        Using objAnswerer As New MessageBoxAnswerer
            Assert.True(objCalc.RDCalculateHeatDemand(re, reEnhanced, objEnhanced, objResults, New SAP2009Calculations.SAP2009Improvements, objDemand))
            Assert.Equal(0, objAnswerer.Answered)
        End Using

        ' Each measure lowers the space heating demand, the savings counted one after the other:
        ' the loft, then the cavities filled, then the solid wall insulated.
        Assert.Equal(14925.79, objDemand.RHISpaceHeating, 2)
        Assert.Equal(2852.26, objDemand.RHIWaterHeating, 2)
        Assert.Equal(390.0, objDemand.RHISpaceHeating_LoftOnly)
        Assert.Equal(2963.0, objDemand.RHISpaceHeating_CavityOnly)
        Assert.Equal(1479.0, objDemand.RHISpaceHeating_SolidOnly)
        Assert.InRange(objDemand.RHISpaceHeating_LoftOnly + objDemand.RHISpaceHeating_CavityOnly + objDemand.RHISpaceHeating_SolidOnly, 1, objDemand.RHISpaceHeating)
        ' The measures stand in the enhanced survey: 250 mm in the main loft (the extension's 200
        ' mm stays), the cavity filled, the solid extension wall insulated internally.
        Assert.Equal("250mm", reEnhanced.RoofInsulationThicknessMain)
        Assert.Equal("200mm", reEnhanced.RoofInsulationThicknessExtension)
        Assert.Equal("Filled Cavity", reEnhanced.WallInsulationMain)
        Assert.Equal("Internal", reEnhanced.WallInsulationExtension)
    End Sub

    <Fact>
    Public Sub OlderLayoutRowIsConvertedTo991AndRated()
        ' The semi-detached house as the host kept it before 9.91, in [RD Survey 9.90]: no doors,
        ' draught stripping, U-values or wall thickness recorded.
        Dim objHost As New SAP2009sqlInterface
        Dim dr As SqlDataReader = Nothing
        Dim reOld As SAP2009Calculations.RdSAP2009Data = Nothing
        objHost.sqlOpenConnection()
        Assert.True(objHost.sqlAppend("RD Survey 9.90",
            "PropertyCode, SurveyDate, Region, Region2, TransactionType, DwellingType1, DwellingType2, AgeBandMain, AgeBandExtension, AgeBandExtension2, AgeBandExtension3, AgeBandExtension4, " &
            "AgeBandRoof, AgeBandRoofExtension, AgeBandRoofExtension2, AgeBandRoofExtension3, AgeBandRoofExtension4, NoOfRooms, NoOfHeatedRooms, NoOfOpenChimneys, NoOfLights, NoOfLEL, NoOfStoreys, " &
            "GroundFloorArea, GroundFloorHeight, GroundFloorPerimeter, FirstFloorArea, FirstFloorHeight, FirstFloorPerimeter, FirstFloorType, WallConstructionMain, WallInsulationMain, " &
            "RoofConstructionMain, RoofInsulationTypeMain, RoofInsulationThicknessMain, GroundFloorType, GroundFloorConstruction, GroundFloorInsulation, WindowAreaMain, " &
            "DoubleGlazingPercentageMain, DoubleGlazingTypeMain, DoubleGlazingInstalledMain, PrimaryHeatingType1, PrimaryHeatingType2, BoilerSelect, PrimaryHeatingType3, PrimaryHeatingType4, " &
            "PrimaryHeatingControlType, HeatingCodeControls, PrimaryHeatingEmitterType, FlueType, MeterType, MainsGasAvailable, FuelCodePrimary, PrimaryHeatingType1_2, SecondaryHeatingType1, " &
            "WaterHeatingType, WaterHeatingFuel, CylinderSize, CylinderInsulationType, CylinderInsulationThickness, CylinderStatPresent",
            "1106, '2010-06-01', 'England and Wales', 'Thames', 'Marketed sale', 'House', 'Semi-Detached', 'D', 'Not Applicable', 'Not Applicable', 'Not Applicable', 'Not Applicable', 'Not Applicable', 'Not Applicable', 'Not Applicable', 'Not Applicable', 'Not Applicable', 5, 5, 1, 10, 4, 2, " &
            "45, 2.5, 18, 45, 2.4, 18, 'Not Applicable', 'Cavity', 'As Built', 'Pitched (Slates or Tiles)', 'Between Joists', '100mm', 'Ground Floor', 'Suspended Timber', 'As Built', 'Typical', " &
            "80, 'Double', 'A] Pre 2002', 'Individual heating system', 'Gas', " & objHost.sqlText(SAP2009Calculations.BOILER_SOURCE_LIST) & ", 'Gas boilers Pre 1998, balanced or open flue', 'Regular, wall mounted', " &
            "'Programmer, room thermostat and TRVs', 2106, 'Radiators', 'Open', 'Single', 1, 1, 'None', 'None', 'From main heating system', 'Gas', 'Normal (90-130 litres)', 'Foam', '25mm', 1"))
        objHost.sqlCloseConnection()
        objCalc.sqlOpenConnection()
        objCalc.sqlOpenConnection2()
        Assert.True(objCalc.sqlOpenDR(dr, "RD Survey 9.90", Nothing, "PropertyCode = 1106", Nothing, 0, 2))
        Assert.True(objCalc.ConvertRDSAP2009ToVersion991(dr, reOld, objCalc.GetCurrentProductDatabaseVersion(), objCalc.GetCurrentProductDatabaseDate(),
                                                         objCalc.GetCurrentEDVersion(), objCalc.GetCurrentEDDate()))
        objCalc.sqlCloseDR(dr)
        objCalc.sqlCloseConnection2()
        objCalc.sqlCloseConnection()

        ' A 9.91 survey: its version, no rating yet, the answers 9.90 had no field for at their
        ' defaults (no known U-values, no doors).
        Assert.Equal(SAP2009Calculations.SAP_VERSION, reOld.SAPversion)
        Assert.Equal(0, reOld.SAPrating)
        Assert.Equal("Cavity", reOld.WallConstructionMain)
        Assert.False(reOld.WallUValueKnownMain)
        Assert.Equal(SAP2009Calculations.s_NA, reOld.WallInsulationThicknessMain)
        Assert.Equal(0, reOld.NoOfDoors)

        ' Rated as the same survey answered in 9.91 would be: the house without doors or draught
        ' stripping.
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objData As SAP2009Calculations.SAP2009Data = Rated(reOld, objResults)
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.NoOfDoors = 0 : re.PercentDraughtStripped = 0
        Dim objExpected As New SAP2009Calculations.SAP2009XMLresults
        Rated(re, objExpected)
        Assert.Equal(53, objResults.SAPrating)
        Assert.Equal(objExpected.SAPrating, objResults.SAPrating)
        Assert.Equal(objExpected.SAPValue, objResults.SAPValue, 9)
        Assert.Equal(92.7 - 17.161, Envelope(objData, "Walls (Main Property)").Area, 9)
    End Sub

    <Fact>
    Public Sub ExtensionsStandOnTheirOwnLevelsWithTheirOwnStoreys()
        ' A band H extension of two storeys (10 m² and 8 m of wall each) over a garage: its lowest
        ' storey is a level up (S3.4), an exposed floor of Table S12 (band H 0.51) at its room
        ' height 2.4; its first floor a level higher at 2.4 + 0.25 (S3.6). The dwelling has three
        ' levels, and the extension 8 x 2.4 + 8 x 2.65 = 40.4 m² of walls, cavity band H 0.6.
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.AgeBandExtension = "H" : re.NoOfStoreysExtension = 2
        re.GroundFloorAreaExtension = 10 : re.GroundFloorHeightExtension = 2.4 : re.GroundFloorPerimeterExtension = 8
        re.FirstFloorAreaExtension = 10 : re.FirstFloorHeightExtension = 2.4 : re.FirstFloorPerimeterExtension = 8
        re.WallConstructionExtension = "Cavity" : re.WallInsulationExtension = "As Built"
        re.RoofConstructionExtension = "Pitched (Slates or Tiles)" : re.RoofInsulationTypeExtension = "Between Joists" : re.RoofInsulationThicknessExtension = "150mm"
        re.GroundFloorTypeExtension = "Above Unheated Space" : re.GroundFloorInsulationExtension = "As Built"
        Dim objData As SAP2009Calculations.SAP2009Data = Converted(re)
        Dim objFloor As SAP2009Calculations.SAP2009Data_Envelopes = Envelope(objData, "Ground Floor (Extension 1)")
        Assert.Equal(1, objFloor.Storey)
        Assert.Equal(2.4, objFloor.Height)
        Assert.Equal(SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_ExposedFloor, objFloor.EnvelopeTypeCode)
        Assert.Equal(0.51, objFloor.UValue)
        Assert.Equal(2, Envelope(objData, "First Floor (Extension 1)").Storey)
        Assert.Equal(2.65, Envelope(objData, "First Floor (Extension 1)").Height, 9)
        Assert.Equal(3, objData.NoOfStoreys)
        Assert.Equal(40.4, Envelope(objData, "Walls (Extension 1)").AreaGross, 9)
        Assert.Equal(0.6, Envelope(objData, "Walls (Extension 1)").UValue)
        ' Its roof over its greatest floor, 150 mm: 0.29; the survey keeps the derived values.
        Assert.Equal(10.0, Envelope(objData, "Roof (Extension 1)").Area)
        Assert.Equal(0.29, re.RoofUValueExtension)
        Assert.Equal(0.6, re.WallUValueExtension)
        Assert.Equal(10.0, re._RoofAreaExtension)

        ' The windows of Table S4 on the 110 m² (0.1294 x 110 + 5.515 = 19.749 m²) are shared
        ' 90 : 20, each part's own limited to 90% of its facade: with 1 m of wall the extension
        ' takes 0.9 x (2.4 + 2.65) = 4.545 m² of its 19.749 x 20 / 110 = 3.59 m² in full, but with
        ' 0.5 m only 0.9 x 2.525 = 2.2725 m².
        re.GroundFloorPerimeterExtension = 0.5 : re.FirstFloorPerimeterExtension = 0.5
        objData = Converted(re)
        Assert.Equal(2.2725, Opening(objData, "Windows (Extension 1)").Area + Opening(objData, "Single Glazed Windows (Extension 1)").Area, 9)
        Assert.Equal(19.749 * 90 / 110 * 0.8, Opening(objData, "Windows (Main Property)").Area, 9)
    End Sub

    <Fact>
    Public Sub AlternativeAndShelteredWallsComeOffTheMainWall()
        ' 10 m² of solid brick (band D 2.1, Table S6) in the main walls: 92.7 - 10 = 82.7 m² gross.
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.WallConstructionAlt = "Solid Brick" : re.WallInsulationAlt = "As Built" : re.WallAreaAlt = 10
        Dim objData As SAP2009Calculations.SAP2009Data = Converted(re)
        Dim objAlt As SAP2009Calculations.SAP2009Data_Envelopes = Envelope(objData, "Alternative Walls (Main Property)")
        Assert.Equal(10.0, objAlt.Area)
        Assert.Equal(2.1, objAlt.UValue)
        Assert.Equal(2.1, re.WallUValueAlt)
        Assert.Equal(82.7, Envelope(objData, "Walls (Main Property)").AreaGross, 9)
        Assert.Equal(82.7 - 17.161 - 3.7, Envelope(objData, "Walls (Main Property)").Area, 9)

        ' Sheltered, it has the 0.4 m²K/W of the unheated space beyond: 1 / (1 / 2.1 + 0.4) = 1.14.
        re = House()
        re.WallConstructionAlt = "Solid Brick" : re.WallInsulationAlt = "As Built" : re.WallAreaAlt = 10 : re.WallShelteredAlt = True
        Assert.Equal(1.14, Envelope(Converted(re), "Alternative Walls (Main Property)").UValue)

        ' A flat's sheltered alternative wall is its wall to the unheated corridor, 6 m x 2.4 m: a
        ' filled cavity of band H (0.35) behind the corridor, 1 / (1 / 0.35 + 0.4) = 0.31.
        re = Flat()
        re.BlockCorridorType = "Unheated Corridor" : re.BlockWallLength = 6
        re.WallConstructionAlt = "Cavity" : re.WallInsulationAlt = "Filled Cavity" : re.WallAreaAlt = 12 : re.WallShelteredAlt = True
        objData = Converted(re)
        Assert.Equal(14.4, Envelope(objData, "Sheltered Walls (Main Property)").Area, 9)
        Assert.Equal(0.31, Envelope(objData, "Sheltered Walls (Main Property)").UValue)
        Assert.Equal(0.0, Envelope(objData, "Alternative Walls (Main Property)").Area)
        Assert.Equal(24 * 2.4 - 14.4, Envelope(objData, "Walls (Main Property)").AreaGross, 9)
    End Sub

    <Fact>
    Public Sub RoomsInTheRoofTakeDefaultGeometryOrTheirMeasuredElements()
        ' Connected to another part: walls of 8.25 x sqrt(24 / 1.5) = 33 m²; uninsulated band D:
        ' ceiling and walls 2.3 (Table S10), kept in the survey for slopes, studs and gables.
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.AgeBandRoof = "D" : re.RoofFloorArea = 24 : re.RoomsInRoofConnectedMain = True : re.RoomsInRoofInsulationTypeMain = "None"
        Dim objData As SAP2009Calculations.SAP2009Data = Converted(re)
        Assert.Equal(33.0, Envelope(objData, "Roof Room Walls (Main Property)").Area, 9)
        Assert.Equal(2.3, Envelope(objData, "Roof Room Walls (Main Property)").UValue)
        Assert.Equal(2.3, re.RoomsInRoofCeilingUValue1Main)
        Assert.Equal(2.3, re.RoomsInRoofGableUValue1Main)
        Assert.Equal(33.0, re._RoofWallArea, 9)

        ' The insulation improvement caps them at 0.25 as known U-values without areas, so the room
        ' keeps its default geometry as one ceiling and one wall.
        objCalc.InstallRoofRoomInsulation(re.RoofConstructionMain, re.AgeBandRoof, re.RoomsInRoofInsulationTypeMain, re.RoomsInRoofInsulationThicknessMain,
                                          re.RoomsInRoofWallInsulationThicknessMain, re.RoomsInRoofKnownMain, re.RoomsInRoofCeilingUValue1Main, re.RoomsInRoofCeilingUValue2Main,
                                          re.RoomsInRoofSlopeUValue1Main, re.RoomsInRoofSlopeUValue2Main, re.RoomsInRoofStudUValue1Main, re.RoomsInRoofStudUValue2Main,
                                          re.RoomsInRoofGableUValue1Main, re.RoomsInRoofGableUValue2Main)
        Assert.True(re.RoomsInRoofKnownMain)
        objData = Converted(re)
        Assert.Equal(0.25, Envelope(objData, "Roof Room Ceiling (Main Property)").UValue)
        Assert.Equal(33.0, Envelope(objData, "Roof Room Walls (Main Property)").Area, 9)
        Assert.Equal(0.25, Envelope(objData, "Roof Room Walls (Main Property)").UValue)

        ' Measured: each element as surveyed, ceilings and slopes as roofs, studs and gables as
        ' walls; the loft over the rest of the greatest floor, 45 - 24 = 21 m².
        re = House()
        re.AgeBandRoof = "D" : re.RoofFloorArea = 24 : re.RoomsInRoofKnownMain = True
        re.RoomsInRoofCeilingArea1Main = 10 : re.RoomsInRoofCeilingUValue1Main = 0.3
        re.RoomsInRoofSlopeArea1Main = 20 : re.RoomsInRoofSlopeUValue1Main = 0.35
        re.RoomsInRoofStudArea1Main = 8 : re.RoomsInRoofStudUValue1Main = 0.4
        re.RoomsInRoofGableArea1Main = 12 : re.RoomsInRoofGableUValue1Main = 1.5 : re.RoomsInRoofGableArea2Main = 6 : re.RoomsInRoofGableUValue2Main = 0.6
        objData = Converted(re)
        Assert.Equal(SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_FlatRoof, Envelope(objData, "Roof Room Slope 1 (Main Property)").EnvelopeTypeCode)
        Assert.Equal(0.35, Envelope(objData, "Roof Room Slope 1 (Main Property)").UValue)
        Assert.Equal(10.0, Envelope(objData, "Roof Room Ceiling 1 (Main Property)").Area)
        Assert.Equal(SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_ExternalWall, Envelope(objData, "Roof Room Stud Wall 1 (Main Property)").EnvelopeTypeCode)
        Assert.Equal(0.6, Envelope(objData, "Roof Room Gable Wall 2 (Main Property)").UValue)
        Assert.Equal(21.0, Envelope(objData, "Roof (Main Property)").Area)
        Assert.Equal(20 + 8 + 12 + 6.0, re._RoofWallArea)
    End Sub

    <Fact>
    Public Sub MeasuredWindowsAndRooflightsGoToTheirBuildingParts()
        ' Much greater than typical: each window as measured (Table S14 by its type), in its part;
        ' a rooflight comes off the roof, the windows off their part's walls.
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.AgeBandExtension = "H" : re.NoOfStoreysExtension = 1
        re.GroundFloorAreaExtension = 10 : re.GroundFloorHeightExtension = 2.4 : re.GroundFloorPerimeterExtension = 8
        re.WallConstructionExtension = "Cavity" : re.WallInsulationExtension = "As Built"
        re.RoofConstructionExtension = "Flat" : re.RoofInsulationTypeExtension = "Flat Roof Insulation" : re.RoofInsulationThicknessExtension = "Unknown"
        re.GroundFloorTypeExtension = "Ground Floor" : re.GroundFloorConstructionExtension = "Solid" : re.GroundFloorInsulationExtension = "As Built"
        re.WindowAreaMain = "Much Greater than Typical"
        re.WindowLocation1 = "Main Property" : re.WindowOrientation1 = "South" : re.WindowType1 = "B] Double, 2002 or Later" : re.WindowArea1 = 20
        re.WindowLocation2 = "Main Property" : re.WindowOrientation2 = "Horizontal" : re.WindowType2 = "E] Single" : re.WindowArea2 = 2 : re.Rooflight2 = True
        re.WindowLocation3 = "Extension (1)" : re.WindowOrientation3 = "North" : re.WindowType3 = "F] Triple" : re.WindowArea3 = 4
        re.WindowLocation4 = "Main Property" : re.WindowOrientation4 = "East" : re.WindowType4 = "E] Single" : re.WindowArea4 = 3
        Dim objData As SAP2009Calculations.SAP2009Data = Converted(re)
        Dim objWindow As SAP2009Calculations.SAP2009Data_Openings = Opening(objData, "Window 1 (Main Property)")
        Assert.Equal(20.0, objWindow.Area)
        Assert.Equal(2.0, objWindow.UValue)
        Assert.Equal(0.72, objWindow.GValue)
        Assert.Equal(6L, objWindow.OrientationCode)
        ' A horizontal single glazed rooflight 5.1 (Table S14 for roof windows), a triple glazed
        ' window 1.8 and g 0.68.
        Dim objRooflight As SAP2009Calculations.SAP2009Data_Openings = Opening(objData, "Rooflight 2 (Main Property)")
        Assert.Equal(SAP2009Calculations.sapOpeningType.sapOpeningType_RooflightLessThan70, objRooflight.OpeningTypeCode)
        Assert.Equal(5.1, objRooflight.UValue)
        Assert.Equal(1.8, Opening(objData, "Window 3 (Extension 1)").UValue)
        Assert.Equal(0.68, Opening(objData, "Window 3 (Extension 1)").GValue)
        Assert.Equal(4.8, Opening(objData, "Window 4 (Main Property)").UValue)
        Assert.Null(Opening(objData, "Windows (Main Property)").Name)
        Assert.Equal(92.7 - 20 - 3 - 3.7, Envelope(objData, "Walls (Main Property)").Area, 9)
        Assert.Equal(19.2 - 4, Envelope(objData, "Walls (Extension 1)").Area, 9)
        Assert.Equal(45.0 - 2, Envelope(objData, "Roof (Main Property)").Area, 9)

        ' Secondary glazing applied by the improvement turns single glazed windows, not
        ' rooflights, into secondary glazing (2.4).
        re.ApplySecondaryGlazing = True
        objData = Converted(re)
        Assert.Equal(2.4, Opening(objData, "Window 4 (Main Property)").UValue)
        Assert.Equal(5.1, Opening(objData, "Rooflight 2 (Main Property)").UValue)
    End Sub

    <Fact>
    Public Sub ConservatoryJoinsTheDwellingUnlessSeparated()
        ' Single glazed, one and a half storeys high: 2.5 + 0.25 + 2.4 / 2 = 3.95 m, its walls
        ' 9 x 3.95 = 35.55 m² at 4.8 and g 0.85, its roof 10 m² at 5.1 (S3.10).
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.ConservatoryType = "Not Separated" : re.ConservatoryArea = 10 : re.ConservatoryPerimeter = 9 : re.ConservatoryHeight = "1.5 storeys" : re.ConservatoryDoubleGlazed = False
        Dim objData As SAP2009Calculations.SAP2009Data = Converted(re)
        Assert.Equal(3.95, Envelope(objData, "Conservatory Floor").Height, 9)
        Assert.Equal(35.55, Opening(objData, "Conservatory Walls").Area, 9)
        Assert.Equal(4.8, Opening(objData, "Conservatory Walls").UValue)
        Assert.Equal(0.85, Opening(objData, "Conservatory Walls").GValue)
        Assert.Equal(5.1, Opening(objData, "Conservatory Roof").UValue)
        ' It takes no share of the typical windows, and adds to the living area's floor area.
        Assert.Equal(17.161 * 0.8, Opening(objData, "Windows (Main Property)").Area, 9)
        Assert.Equal(100 * 0.21, objData.LivingRoomArea, 9)

        ' A separated conservatory stays out of the dwelling.
        re.ConservatoryType = "Separated"
        objData = Converted(re)
        Assert.True(objData.SeparatedConservatoryPresent)
        Assert.Null(Envelope(objData, "Conservatory Floor").Name)
        Assert.Null(Opening(objData, "Conservatory Walls").Name)
        Assert.Equal(90 * 0.21, objData.LivingRoomArea, 9)
    End Sub

    <Fact>
    Public Sub SecondMainSystemAndAssumedSecondaryHeating()
        ' Panel heaters as a second main system in a separate 20% of the house: the Table 4a row
        ' 691, no room thermostat so no interlock; a single meter keeps the standard tariff.
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.PrimaryHeatingType1_2 = "Individual heating system" : re.PrimaryHeatingType2_2 = "Electricity" : re.BoilerSelect_2 = SAP2009Calculations.BOILER_SOURCE_LIST
        re.PrimaryHeatingType3_2 = "Electric room htrs" : re.PrimaryHeatingType4_2 = "Panel, conv or radiant emitters"
        re.PrimaryHeatingControlType_2 = "Appliance thermostats" : re.HeatingCodeControls_2 = 2603 : re.FuelCodePrimary_2 = 30
        re.BoilerFraction_2 = 0.2 : re.HeatingSeparate = True
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objData As SAP2009Calculations.SAP2009Data = Rated(re, objResults)
        Assert.Equal(SAP2009Calculations.HeatingSystem_Separate, objData.NoOfHeatingSystems)
        Assert.Equal(0.2, objData.BoilerFraction2)
        Assert.Equal(691L, objData.HeatingCodePrimary2)
        Assert.Equal("Electricity", objData.PrimaryHeatingFuel2)
        Assert.False(objData.BoilerInterlock2)
        Assert.True(objData.BoilerInterlock)
        Assert.Equal(SAP2009Calculations.Tariff_Standard, objData.ElectricityTariff)
        Assert.Equal(0.2, objResults.dblField203)
        ' Heating the whole house with the first, storage heaters on a dual meter: 7-hour (S12).
        re.HeatingSeparate = False : re.MeterType = "Dual"
        re.PrimaryHeatingType3_2 = "Storage rads off peak" : re.PrimaryHeatingType4_2 = "Slimline storage htrs"
        objData = Converted(re)
        Assert.Equal(SAP2009Calculations.HeatingSystem_WholeHouse, objData.NoOfHeatingSystems)
        Assert.Equal(SAP2009Calculations.Tariff_7, objData.ElectricityTariff)

        ' A combi as the second system for hot water only: no share of the space heating.
        re = House()
        re.PrimaryHeatingType1_2 = "Individual heating system" : re.PrimaryHeatingType2_2 = "Gas" : re.BoilerSelect_2 = SAP2009Calculations.BOILER_SOURCE_LIST
        re.PrimaryHeatingType3_2 = "Gas boilers 1998 or later" : re.PrimaryHeatingType4_2 = "Non-condensing combi with automatic ignition"
        re.PrimaryHeatingControlType_2 = "Programmer, room thermostat and TRVs" : re.HeatingCodeControls_2 = 2106 : re.FuelCodePrimary_2 = 1
        re.BoilerDHWOnly_2 = True : re.BoilerFraction_2 = 0.3
        objData = Converted(re)
        Assert.Equal(0.0, objData.BoilerFraction2)
        Assert.True(objData.BoilerDHWOnly2)
        Assert.Equal("From combi boiler (second)", objData.HotWaterHeatingType)

        ' Habitable rooms left unheated: portable electric heaters are assumed (Table 4a 693).
        re = House()
        re.NoOfHeatedRooms = 4
        objData = Converted(re)
        Assert.Equal("Portable electric htrs", objData.SecondaryHeatingSubType)
        Assert.Equal(693L, objData.HeatingCodeSecondary)
        ' An open flue of the second system adds to the first's.
        re = House()
        re.PrimaryHeatingType1_2 = "Individual heating system" : re.PrimaryHeatingType2_2 = "Gas" : re.BoilerSelect_2 = SAP2009Calculations.BOILER_SOURCE_LIST
        re.PrimaryHeatingType3_2 = "Gas fired room htrs" : re.PrimaryHeatingType4_2 = "Gas fire, open flue"
        re.FlueType_2 = "Open" : re.BoilerFraction_2 = 0.2 : re.HeatingSeparate = True
        Assert.Equal(2, Converted(re).NoOfFluesMH)
    End Sub

    <Fact>
    Public Sub CommunitySchemesTakeTheirHeatSources()
        ' CHP of unknown details: 35% of the heat at 50% heat and 25% electrical efficiency, the
        ' rest from boilers of the scheme's fuel at 80% (Table 4a, Appendix C).
        Dim re As SAP2009Calculations.RdSAP2009Data = CommunityFlat()
        re.PrimaryHeatingType1 = "Community scheme - CHP" : re.CHPFuel = "Gas"
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objData As SAP2009Calculations.SAP2009Data = Rated(re, objResults)
        Assert.Equal(302L, objData.HeatingCodePrimary)
        Assert.Equal(SAP2009Calculations.HeatSource_CHP, objData.CommunityHeatingSource1)
        Assert.Equal(0.35, objData.CommunityHeatingFraction1)
        Assert.Equal(50.0, objData.CommunityHeatingEfficiency1)
        Assert.Equal(25.0, objData.CHPElectricalEfficiency1)
        Assert.Equal(SAP2009Calculations.HeatSource_Boilers, objData.CommunityHeatingSource2)
        Assert.Equal(0.65, objData.CommunityHeatingFraction2, 9)
        Assert.Equal(80.0, objData.CommunityHeatingEfficiency2)
        Assert.True(objResults.dblField364 < 0)
        ' As surveyed where known.
        re.CHPfraction = 0.4 : re.CHPHeatEfficiency = 45 : re.CHPElectricalEfficiency = 30
        objData = Converted(re)
        Assert.Equal(0.4, objData.CommunityHeatingFraction1)
        Assert.Equal(45.0, objData.CommunityHeatingEfficiency1)
        Assert.Equal(30.0, objData.CHPElectricalEfficiency1)
        Assert.Equal(0.6, objData.CommunityHeatingFraction2, 9)

        ' A heat pump at 300% on electricity; waste heat and geothermal heat at 100%.
        re = CommunityFlat()
        re.PrimaryHeatingType1 = "Community scheme - heat pump" : re.PrimaryHeatingType2 = "Electricity"
        objData = Converted(re)
        Assert.Equal(303L, objData.HeatingCodePrimary)
        Assert.Equal(SAP2009Calculations.HeatSource_HeatPump, objData.CommunityHeatingSource1)
        Assert.Equal("Electricity", objData.CommunityHeatingFuel1)
        Assert.Equal(300.0, objData.CommunityHeatingEfficiency1)
        re.PrimaryHeatingType1 = "Community scheme - waste heat"
        objData = Converted(re)
        Assert.Equal(SAP2009Calculations.HeatSource_WasteHeat, objData.CommunityHeatingSource1)
        Assert.Equal("Waste heat from power stations", objData.CommunityHeatingFuel1)
        re.PrimaryHeatingType1 = "Community scheme - geothermal"
        objData = Converted(re)
        Assert.Equal(SAP2009Calculations.HeatSource_Geothermal, objData.CommunityHeatingSource1)
        Assert.Equal(100.0, objData.CommunityHeatingEfficiency1)

        ' Hot water only from a scheme, for a flat heated by panel heaters.
        re = Flat()
        re.PrimaryHeatingType3 = "Electric room htrs" : re.PrimaryHeatingType4 = "Panel, conv or radiant emitters"
        re.PrimaryHeatingControlType = "Appliance thermostats" : re.HeatingCodeControls = 2603 : re.MeterType = "Single" : re.FuelCodePrimary = 30
        re.WaterHeatingType = "Community scheme - hot water only" : re.DHWOnlySource = "Boilers" : re.DHWOnlyFuel = "Gas" : re.DHWOnlyHeatEfficiency = 80
        re.DHWOnlyCharging = "Charging linked to use" : re.DHWOnlyMainsDistributionType = SAP2009Calculations.s_NA
        objData = Rated(re, objResults)
        Assert.Equal("Community scheme - hot water only", objData.HotWaterHeatingType)
        Assert.Equal("Boilers", objData.DHWonlySource)
        Assert.True(objData.DHWonlyHeatEfficiencyKnown)
        Assert.Equal(1.0, objData.DHWonlyFraction)
        Assert.Equal(SAP2009Calculations.DistributionLossSource_Unknown, objData.DHWonlyMainsDistributionType)
        ' The certificate's hot water cost is the scheme's.
        Dim dblHWCost, dblOther As Double
        objCalc.CalculateEnergyUse(objData, objResults, dblOther, dblOther, dblOther, dblOther, dblHWCost, dblOther)
        With objResults
            Assert.True(.dblField342b_DHW > 0)
            Assert.Equal(Math.Round(.dblField342a_DHW + .dblField342b_DHW + .dblField342c_DHW), dblHWCost)
        End With
    End Sub

    <Fact>
    Public Sub HeatPumpsAndMicroCHPFromTheProductDatabase()
        objCalc.sqlOpenConnection()
        objCalc.sqlExecuteCommand("DELETE FROM [991 RdSAP2009-Product_MH_HeatPump] WHERE BoilerCode IN (991101, 991102)")
        objCalc.sqlAppend("991 RdSAP2009-Product_MH_HeatPump", "BoilerCode, Fuel, EmitterType, HeatSource, ServiceProvision, HWVessel, EfficiencyWaterHeating_2, MaximumOutput, HeatingDuration, TotalPlantSizeRatios, PlantSizeRatio_A1, Efficiency_A1, Hours_A1, PlantSizeRatio_B1, Efficiency_B1, Hours_B1",
                          "991101, 'Electricity', 'Radiators', 'Ground', 'Space and water heating all year', 'None', 170, 6, '24', 2, 0.5, 350, 3000, 1.0, 300, 2000")
        objCalc.sqlAppend("991 RdSAP2009-Product_MH_HeatPump", "BoilerCode, Fuel, EmitterType, HeatSource, ServiceProvision, HWVessel, EfficiencyWaterHeating_2, MaximumOutput, HeatingDuration, TotalPlantSizeRatios, PlantSizeRatio_A1, Efficiency_A1, Hours_A1, PlantSizeRatio_B1, Efficiency_B1, Hours_B1",
                          "991102, 'Electricity', 'Radiators', 'Air', 'Space and water heating all year', 'None', 170, 6, '24', 2, 0.5, 300, 3000, 1.0, 250, 2000")
        objCalc.sqlExecuteCommand("DELETE FROM [991 RdSAP2009-Product_MH_Cogen] WHERE BoilerCode = 991103")
        objCalc.sqlAppend("991 RdSAP2009-Product_MH_Cogen", "BoilerCode, Fuel, HWVessel, EfficiencyWaterHeating_2, ElectricityUsed_2, EfficiencyWaterHeating_3, ElectricityUsed_3, CogenPowerTopOfRange, HeatingDuration, PlantSizeRatio_A, Efficiency_A, Electricity_A",
                          "991103, 'Gas', 'None', 80, 0.1, 84, 0.12, 6, '24', 1.0, 90, 0.15")
        objCalc.sqlCloseConnection()

        ' A ground source heat pump on an unknown meter takes the 10-hour tariff (S12), an air
        ' source one the standard tariff; either heats the water when the main system does.
        Dim re As SAP2009Calculations.RdSAP2009Data = HeatPumpHouse()
        re.PVPresent = False : re.MeterType = "Unknown"
        re.BoilerSelect = SAP2009Calculations.BOILER_SOURCE_DATABASE_HEAT_PUMP : re.BoilerCode = 991101 : re.PrimaryHeatingGroup = 2
        re.PrimaryHeatingType3 = SAP2009Calculations.s_NA : re.PrimaryHeatingType4 = SAP2009Calculations.s_NA
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objData As SAP2009Calculations.SAP2009Data = Rated(re, objResults)
        Assert.Equal(SAP2009Calculations.Tariff_10, objData.ElectricityTariff)
        Assert.Equal("From heat pump", objData.HotWaterHeatingType)
        Assert.True(objResults.dblField206 > 250)
        re.BoilerCode = 991102
        Assert.Equal(SAP2009Calculations.Tariff_Standard, Converted(re).ElectricityTariff)

        ' Micro-CHP heats the water as micro-cogeneration.
        re = House()
        re.BoilerSelect = SAP2009Calculations.BOILER_SOURCE_DATABASE_COGEN : re.BoilerCode = 991103
        re.PrimaryHeatingType3 = SAP2009Calculations.s_NA : re.PrimaryHeatingType4 = SAP2009Calculations.s_NA
        objData = Rated(re, objResults)
        Assert.Equal("From micro-cogeneration", objData.HotWaterHeatingType)
        Assert.Equal(90.0, objResults.dblField206, 6)
    End Sub

    <Fact>
    Public Sub HotWaterFollowsEverySurveyOption()
        ' A multi-point gas heater (Table 4a 908, 65%) needs no cylinder.
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.WaterHeatingType = "Gas multi point" : re.HeatingCodeWater = 908 : re.CylinderSize = SAP2009Calculations.s_NA
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objData As SAP2009Calculations.SAP2009Data = Rated(re, objResults)
        Assert.Equal("Gas multi point", objData.HotWaterHeatingType)
        Assert.False(objData.CylinderPresent)
        Assert.Equal(65.0, objResults.dblField216)

        ' An electric CPSU heats the water and takes the 10-hour tariff of a dual meter.
        re = House()
        re.PrimaryHeatingType2 = "Electricity" : re.PrimaryHeatingType3 = "Boiler" : re.PrimaryHeatingType4 = "Electric CPSU"
        re.FlueType = SAP2009Calculations.s_NA : re.MeterType = "Dual" : re.FuelCodePrimary = 30 : re.WaterHeatingFuel = "Electricity"
        re.CylinderSize = SAP2009Calculations.s_NA
        objData = Rated(re, objResults)
        Assert.Equal("From electric CPSU", objData.HotWaterHeatingType)
        Assert.Equal(SAP2009Calculations.Tariff_10, objData.ElectricityTariff)

        ' Solar water heating of unknown details: a 3 m² glazed flat plate facing south at 30°,
        ' modest overshading, 75 litres of solar storage in the cylinder (Appendix H defaults).
        re = House()
        re.SolarHeatingPresent = True
        objData = Rated(re, objResults)
        Assert.Equal("Flat plate - glazed", objData.SolarHeatingCollectorType)
        Assert.Equal(3.0, objData.SolarHeatingArea)
        Assert.Equal("South", objData.SolarHeatingCollectorOrientation)
        Assert.Equal("Combined cylinder", objData.SolarHeatingStorageVolumeType)
        Assert.Equal(75.0, objData.SolarHeatingStorageVolume)
        Assert.True(objResults.aField63.Sum() < 0)
        ' As surveyed where known, with a separate solar cylinder and a PV powered pump.
        re.SolarHeatingKnown = True : re.SolarHeatingCollectorType = "Evacuated tube" : re.SolarHeatingArea = 4
        re.SolarHeatingCollectorOrientation = "South west" : re.SolarHeatingCollectorAngle = "45 degrees" : re.SolarHeatingShading = "None or very little"
        re.SolarHeatingStorageKnown = True : re.SolarHeatingStorageCombined = False : re.SolarHeatingStorageVolume = 100 : re.SolarHeatingPumpType = "PV powered"
        objData = Converted(re)
        Assert.Equal("Evacuated tube", objData.SolarHeatingCollectorType)
        Assert.Equal(4.0, objData.SolarHeatingArea)
        Assert.Equal("Separate solar cylinder", objData.SolarHeatingStorageVolumeType)
        Assert.Equal(100.0, objData.SolarHeatingStorageVolume)
        Assert.True(objData.SolarHeatingHeatPumpPresent)

        ' A log boiler put in by the improvements in place of storage heaters and a dual immersion
        ' heats the water in winter; the dual immersion stays for the summer.
        objCalc.sqlOpenConnection()
        objCalc.sqlExecuteCommand("DELETE FROM [991 RdSAP2009-Product_MH_SolidFuel_I] WHERE BoilerCode = 691001")
        objCalc.sqlAppend("991 RdSAP2009-Product_MH_SolidFuel_I", "BoilerCode, Brand, Model, Version, Efficiency, FanAssistance, MainType", "691001, 'Log', 'Boiler', '1', 65, 'No', 'Regular'")
        objCalc.sqlCloseConnection()
        re = Flat()
        Assert.True(objCalc.InstallBiomassBoiler(re, True))
        objData = Converted(re)
        Assert.Equal("From main heating system", objData.HotWaterHeatingType)
        Assert.True(objData.SummerImmersionPresent)
        Assert.Equal("Dual", objData.SummerImmersionType)

        ' Waste water heat recovery with the rooms that have a mixer shower; flue gas heat recovery
        ' of the main boiler.
        re = House()
        re.WWHRSRooms = 3 : re.WWHRSRooms2 = 1 : re.WWHRSRooms3 = 1 : re.WWHRSPresent1 = True : re.WWHRSCode1 = 123 : re.WWHRSShowersBath1 = 1
        re.FGHRSPresent1 = True : re.FGHRSCode1 = 456
        objData = Converted(re)
        Assert.Equal(2, objData.WWHRSRooms)
        Assert.True(objData.WWHRSPresent1)
        Assert.Equal(1, objData.WWHRSShowersBath1)
        Assert.True(objData.FGHRSPresent1)
        Assert.Equal(456L, objData.FGHRSCode1)
    End Sub

    <Fact>
    Public Sub RenewablesVentilationAndCoolingFollowTheSurvey()
        ' Two known PV arrays; a wind turbine of unknown details: one of 2 m rotor diameter 2 m
        ' above the ridge (S11); fixed air conditioning cooling the whole dwelling.
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.PVPresent = True : re.PVKnown = True
        re.PVPower = 1.5 : re.PVOrientation = "South" : re.PVAngle = "30 degrees" : re.PVShading = "Modest"
        re.PVPower2 = 1.0 : re.PVOrientation2 = "East" : re.PVAngle2 = "45 degrees" : re.PVShading2 = "None or very little"
        re.WTPresent = True
        re.FixedAirConditioningPresent = True
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objData As SAP2009Calculations.SAP2009Data = Rated(re, objResults)
        Assert.Equal(1.5, objData.PVPower)
        Assert.True(objData.PVPresent2)
        Assert.Equal("East", objData.PVOrientation2)
        Assert.False(objData.PVPresent3)
        Assert.Equal(2.5, re._PVPower, 9)
        Assert.True(objData.MWT_Present)
        Assert.Equal(1, objData.MWT_NoOfTurbines)
        Assert.Equal(2.0, objData.MWT_RotorDiameter)
        Assert.Equal(90.0, objData.ACCooledArea)
        Assert.True(objResults.dblField233 < 0)

        ' Mechanical extract at the Table 4g default of 0.8 W/(l/s); balanced with heat recovery
        ' at 2.0 W/(l/s) and 66%.
        re = House()
        re.VentilationType = "Mechanical"
        objData = Rated(re, objResults)
        Assert.Equal("Mechanical extract (centralised)", objData.VentilationType)
        Assert.Equal(0.8, objData.SFPValue)
        re.VentilationType = "Mechanical with Heat Recovery"
        objData = Rated(re, objResults)
        Assert.Equal("Balanced mechanical (heat recovery)", objData.VentilationType)
        Assert.Equal(2.0, objData.SFPValue)
        Assert.Equal(66.0, objData.MVHRValue)
    End Sub

End Class
