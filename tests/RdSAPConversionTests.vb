Imports System.Data.SqlClient
Imports Xunit

''' <summary>
''' RdSAP 2009 surveys expanded into SAP data by CalculateRDSAP2009, a house and a flat
''' written to the host's survey tables with the library's Format* output and read back with
''' ReadReducedEnergyData, then the Appendix S rules the conversion rests on. Expected values are
''' worked out by hand from SAP 2009 Appendix S (9.91).
''' </summary>
<Collection("Database")>
Public Class RdSAPConversionTests

    Private ReadOnly objCalc As New RdSAP2009Calculations

    Public Sub New(ByVal objDatabase As DatabaseFixture)
    End Sub

    ''' <summary>
    ''' A 1950s (band D) semi-detached house in England: 45 m² on each of two storeys, 18 m of
    ''' exposed perimeter, unfilled cavity walls, 100 mm loft insulation, a suspended timber floor,
    ''' 80% double glazing of before 2002, two doors and one open chimney; a pre-1998 open-flued gas
    ''' boiler with radiators, programmer, room thermostat and TRVs, and a 110 litre cylinder.
    ''' </summary>
    Friend Function House() As SAP2009Calculations.RdSAP2009Data
        Dim re As SAP2009Calculations.RdSAP2009Data = objCalc.InitReducedEnergyData()
        re.PropertyCode = 1001
        re.Region2 = "Thames"
        re.TransactionType = "Marketed sale"
        re.DwellingType1 = "House" : re.DwellingType2 = "Semi-Detached"
        re.AgeBandMain = "D"
        re.NoOfRooms = 5 : re.NoOfHeatedRooms = 5 : re.NoOfOpenChimneys = 1
        re.NoOfLights = 10 : re.NoOfLEL = 4
        re.NoOfStoreys = 2
        re.GroundFloorArea = 45 : re.GroundFloorHeight = 2.5 : re.GroundFloorPerimeter = 18
        re.FirstFloorArea = 45 : re.FirstFloorHeight = 2.4 : re.FirstFloorPerimeter = 18
        re.WallConstructionMain = "Cavity" : re.WallInsulationMain = "As Built"
        re.RoofConstructionMain = "Pitched (Slates or Tiles)" : re.RoofInsulationTypeMain = "Between Joists" : re.RoofInsulationThicknessMain = "100mm"
        re.GroundFloorType = "Ground Floor" : re.GroundFloorConstruction = "Suspended Timber" : re.GroundFloorInsulation = "As Built"
        re.WindowAreaMain = "Typical" : re.DoubleGlazingPercentageMain = 80
        re.DoubleGlazingTypeMain = "Double" : re.DoubleGlazingInstalledMain = "A] Pre 2002"
        re.PercentDraughtStripped = 50 : re.NoOfDoors = 2
        re.PrimaryHeatingType1 = "Individual heating system" : re.PrimaryHeatingType2 = "Gas"
        re.BoilerSelect = SAP2009Calculations.BOILER_SOURCE_LIST
        re.PrimaryHeatingType3 = "Gas boilers Pre 1998, balanced or open flue" : re.PrimaryHeatingType4 = "Regular, wall mounted"
        re.PrimaryHeatingControlType = "Programmer, room thermostat and TRVs" : re.HeatingCodeControls = 2106
        re.PrimaryHeatingEmitterType = "Radiators" : re.FlueType = "Open"
        re.MeterType = "Single" : re.MainsGasAvailable = True : re.FuelCodePrimary = 1
        re.SecondaryHeatingType1 = "None"
        re.WaterHeatingType = "From main heating system" : re.WaterHeatingFuel = "Gas"
        re.CylinderSize = "Normal (90-130 litres)" : re.CylinderInsulationType = "Foam" : re.CylinderInsulationThickness = "25mm"
        re.CylinderStatPresent = True
        Return re
    End Function

    ''' <summary>
    ''' A 1990s (band H) top-floor flat in England: 60 m² on one storey with 24 m of exposed
    ''' perimeter, another dwelling below and a loft with 100 mm insulation above, off a heated
    ''' corridor on the third floor; slimline storage heaters on a dual meter, panel heaters as
    ''' secondary heating and an off-peak dual immersion in a 160 litre cylinder.
    ''' </summary>
    Friend Function Flat() As SAP2009Calculations.RdSAP2009Data
        Dim re As SAP2009Calculations.RdSAP2009Data = objCalc.InitReducedEnergyData()
        re.PropertyCode = 1002
        re.Region2 = "Midlands"
        re.TransactionType = "Rental (social)"
        re.DwellingType1 = "Flat" : re.DwellingType2 = "Mid-Terrace" : re.DwellingType3 = "Top floor"
        re.AgeBandMain = "H"
        re.NoOfRooms = 3 : re.NoOfHeatedRooms = 3
        re.NoOfLights = 6 : re.NoOfLEL = 6
        re.GroundFloorArea = 60 : re.GroundFloorHeight = 2.4 : re.GroundFloorPerimeter = 24
        re.BlockCorridorType = "Heated Corridor" : re.BlockFloorLevel = 3 : re.BlockNoOfStoreys = 4 : re.BlockFloorType = "Top floor"
        re.WallConstructionMain = "Cavity" : re.WallInsulationMain = "As Built"
        re.RoofConstructionMain = "Pitched (Slates or Tiles)" : re.RoofInsulationTypeMain = "Between Joists" : re.RoofInsulationThicknessMain = "100mm"
        re.GroundFloorType = "Another Dwelling Below"
        re.WindowAreaMain = "Typical" : re.DoubleGlazingPercentageMain = 100
        re.DoubleGlazingTypeMain = "Double" : re.DoubleGlazingInstalledMain = "A] Pre 2002"
        re.PercentDraughtStripped = 100
        re.PrimaryHeatingType1 = "Individual heating system" : re.PrimaryHeatingType2 = "Electricity"
        re.BoilerSelect = SAP2009Calculations.BOILER_SOURCE_LIST
        re.PrimaryHeatingType3 = "Storage rads off peak" : re.PrimaryHeatingType4 = "Slimline storage htrs"
        re.PrimaryHeatingControlType = "Automatic charge control" : re.FlueType = SAP2009Calculations.s_NA
        re.MeterType = "Dual" : re.FuelCodePrimary = 31
        re.SecondaryHeatingType1 = "Electricity" : re.SecondaryHeatingType2 = "Panel, conv or radiant emitters"
        re.WaterHeatingType = "Electric dual immersion" : re.ElectricImmersionOffPeak = True : re.WaterHeatingFuel = "Electricity"
        re.CylinderSize = "Medium (131-170 litres)" : re.CylinderInsulationType = "Foam" : re.CylinderInsulationThickness = "50mm"
        re.CylinderStatPresent = True
        Return re
    End Function

    ''' <summary>
    ''' Writes the survey to RdSAP1, RdSAP2 and RdSAP3 with the library's own field lists, as the
    ''' host saves it, and reads it back with ReadReducedEnergyData through three readers at once.
    ''' </summary>
    Private Function WrittenAndRead(ByVal re As SAP2009Calculations.RdSAP2009Data) As SAP2009Calculations.RdSAP2009Data
        Dim objHost As New SAP2009sqlInterface
        Dim dr As SqlDataReader = Nothing
        Dim dr2 As SqlDataReader = Nothing
        Dim dr3 As SqlDataReader = Nothing
        Dim strWhere As String = "PropertyCode = " & re.PropertyCode
        Dim objRead As SAP2009Calculations.RdSAP2009Data = objCalc.InitReducedEnergyData()

        objHost.sqlOpenConnection()
        For intTable As Integer = 1 To 3
            Assert.True(objHost.sqlAppend("RdSAP" & intTable, objCalc.FormatReducedEnergyFieldNames(intTable), objCalc.FormatReducedEnergyFieldValues(re, intTable)))
        Next
        objHost.sqlOpenConnection2()
        objCalc.sqlOpenConnection2()
        Assert.True(objHost.sqlOpenDR(dr, "RdSAP1", Nothing, strWhere, Nothing, 0, 1))
        Assert.True(objHost.sqlOpenDR(dr2, "RdSAP2", Nothing, strWhere, Nothing, 0, 2))
        Assert.True(objCalc.sqlOpenDR(dr3, "RdSAP3", Nothing, strWhere, Nothing, 0, 2))
        objCalc.ReadReducedEnergyData(dr, dr2, dr3, objRead)
        objHost.sqlCloseDR(dr) : objHost.sqlCloseDR(dr2) : objCalc.sqlCloseDR(dr3)
        objHost.sqlCloseConnection() : objHost.sqlCloseConnection2() : objCalc.sqlCloseConnection2()
        Return objRead
    End Function

    ''' <summary>The survey expanded by ConvertRDSAP2009; no message box may open.</summary>
    Private Function Converted(ByRef re As SAP2009Calculations.RdSAP2009Data) As SAP2009Calculations.SAP2009Data
        Dim objData As SAP2009Calculations.SAP2009Data = Nothing
        Using objAnswerer As New MessageBoxAnswerer
            objCalc.ConvertRDSAP2009(re, objData)
            Assert.Equal(0, objAnswerer.Answered)
        End Using
        Return objData
    End Function

    ''' <summary>
    ''' The survey rated by CalculateRDSAP2009 as the host runs it, a standalone SAP rating; no
    ''' message box may open.
    ''' </summary>
    Private Function Rated(ByRef re As SAP2009Calculations.RdSAP2009Data, ByRef objResults As SAP2009Calculations.SAP2009XMLresults) As SAP2009Calculations.SAP2009Data
        Dim objData As SAP2009Calculations.SAP2009Data = Nothing
        Using objAnswerer As New MessageBoxAnswerer
            Assert.True(objCalc.CalculateRDSAP2009(re, objData, objResults, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP, False, 0, Nothing, False, True))
            Assert.Equal(0, objAnswerer.Answered)
        End Using
        Return objData
    End Function

    Private Shared Function Envelope(ByVal objData As SAP2009Calculations.SAP2009Data, ByVal strName As String) As SAP2009Calculations.SAP2009Data_Envelopes
        Return Array.Find(objData.Envelopes, Function(objEnvelope) objEnvelope.Name = strName)
    End Function

    Private Shared Function Opening(ByVal objData As SAP2009Calculations.SAP2009Data, ByVal strName As String) As SAP2009Calculations.SAP2009Data_Openings
        Return Array.Find(objData.Openings, Function(objOpening) objOpening.Name = strName)
    End Function

    Private Shared Function Sum(ByVal objData As SAP2009Calculations.SAP2009Data, ByVal intType As SAP2009Calculations.sapEnvelopeType) As Double
        Return objData.Envelopes.Where(Function(objEnvelope) objEnvelope.EnvelopeTypeCode = intType).Sum(Function(objEnvelope) objEnvelope.Area)
    End Function

    <Fact>
    Public Sub SemiDetachedHouseWithGasBoilerIsExpandedAndRated()
        Dim re As SAP2009Calculations.RdSAP2009Data = WrittenAndRead(House())
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objData As SAP2009Calculations.SAP2009Data = Rated(re, objResults)

        ' The rating, kept in the survey too, on the total floor area of the two storeys.
        Assert.Equal(90.0, objResults.dblField4, 9)
        Assert.Equal(53, objResults.SAPrating)
        Assert.Equal("E", objResults.SAPBand)
        Assert.Equal(objResults.SAPrating, re.SAPrating)
        Assert.Equal(objResults.SAPBand, re.SAPBand)

        ' Storeys: room height, plus 0.25 m above the lowest storey (S3.6).
        Dim objGround As SAP2009Calculations.SAP2009Data_Envelopes = Envelope(objData, "Ground Floor (Main Property)")
        Dim objFirst As SAP2009Calculations.SAP2009Data_Envelopes = Envelope(objData, "First Floor (Main Property)")
        Assert.Equal(SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_GroundFloor, objGround.EnvelopeTypeCode)
        Assert.Equal(45.0, objGround.Area)
        Assert.Equal(2.5, objGround.Height)
        Assert.Equal(2.65, objFirst.Height, 9)
        Assert.Equal(1, objFirst.Storey)

        ' Suspended timber floor of band D, unsealed: BS EN ISO 13370 with w = 0.25 (Table S3),
        ' B = 2 x 45 / 18 = 5, dg = 0.565: Ug = 0.6195, Ux = 0.3975, U = 1 / (0.54 + 1 / 1.017) = 0.66.
        Assert.Equal(0.66, objGround.UValue)
        Assert.Equal("Suspended wooden floor - unsealed", objData.FloorType)

        ' Windows, Table S4 band D house: 0.1294 x 90 + 5.515 = 17.161 m², 80% double glazed
        ' before 2002 (U 3.1, g 0.76), the rest single (U 4.8, g 0.85), of unknown orientation.
        Dim objDouble As SAP2009Calculations.SAP2009Data_Openings = Opening(objData, "Windows (Main Property)")
        Dim objSingle As SAP2009Calculations.SAP2009Data_Openings = Opening(objData, "Single Glazed Windows (Main Property)")
        Assert.Equal(13.7288, objDouble.Area, 9)
        Assert.Equal(3.1, objDouble.UValue)
        Assert.Equal(0.76, objDouble.GValue)
        Assert.Equal(3.4322, objSingle.Area, 9)
        Assert.Equal(4.8, objSingle.UValue)
        Assert.Equal(0.85, objSingle.GValue)
        Assert.Equal(1L, objDouble.OrientationCode)
        ' Two doors of 1.85 m², U 3.0.
        Assert.Equal(3.7, Opening(objData, "Doors (Main Property)").Area, 9)
        Assert.Equal(3.0, Opening(objData, "Doors (Main Property)").UValue)

        ' Walls: unfilled cavity of band D, U 1.6 (Table S6); gross 18 x 2.5 + 18 x 2.65 = 92.7 m²,
        ' net of windows and doors 92.7 - 17.161 - 3.7 = 71.839 m².
        Dim objWall As SAP2009Calculations.SAP2009Data_Envelopes = Envelope(objData, "Walls (Main Property)")
        Assert.Equal(1.6, objWall.UValue)
        Assert.Equal(92.7, objWall.AreaGross, 9)
        Assert.Equal(71.839, objWall.Area, 9)
        Assert.Equal(objWall.Area, objWall.AreaNet)
        ' Roof: the greatest floor area, 100 mm between joists U 0.4 (Table S9).
        Dim objRoof As SAP2009Calculations.SAP2009Data_Envelopes = Envelope(objData, "Roof (Main Property)")
        Assert.Equal(45.0, objRoof.Area)
        Assert.Equal(0.4, objRoof.UValue)
        ' No slot 0 is left, and the survey keeps the derived values the banding reads.
        Assert.Equal(4, objData.Envelopes.Length)
        Assert.Equal(1.6, re.WallUValueMain)
        Assert.Equal(0.4, re.RoofUValueMain)
        Assert.Equal(45.0, re._RoofArea)

        ' Dwelling: 5 rooms live in 0.21 of 90 m² (Table S16); y = 0.15 for band D (Table S13);
        ' thermal mass 250; one chimney, one open flue, no fans in band D, two sheltered sides.
        Assert.Equal(18.9, objData.LivingRoomArea, 9)
        Assert.Equal(40, objData.PercentLowEnergyLights)
        Assert.Equal(0.15, objData.TBYValue)
        Assert.Equal(250.0, objData.TMPValue)
        Assert.Equal(1, objData.NoOfChimneysOther)
        Assert.Equal(1, objData.NoOfFluesMH)
        Assert.Equal(0, objData.NoOfFans)
        Assert.Equal(2.0, objData.NoOfShelteredSides)
        Assert.False(objData.DraughtLobbyPresent)
        Assert.Equal(SAP2009Calculations.SAP_SYSTEM_EXISTING, objData.SAPSystem)

        ' Heating: the Table 4b row of the boiler, its pump, and interlock from room and cylinder
        ' thermostats; hot water from it into a 110 litre cylinder with 25 mm factory insulation.
        Assert.Equal(114L, objData.HeatingCodePrimary)
        Assert.Equal(1, objData.PrimaryHeatingGroup)
        Assert.Equal("Gas", objData.PrimaryHeatingFuel)
        Assert.Equal("Heated Space", objData.PumpType)
        Assert.True(objData.BoilerInterlock)
        Assert.Equal(SAP2009Calculations.Tariff_Standard, objData.ElectricityTariff)
        Assert.Equal("From main heating system", objData.HotWaterHeatingType)
        Assert.Equal(110.0, objData.OtherHotWaterVolume)
        Assert.Equal("Factory insulated", objData.HotWaterInsulationType)
        Assert.Equal(25.0, objData.OtherHotWaterInsulationThickness)
        Assert.True(objData.CylinderStatPresent)
    End Sub

    <Fact>
    Public Sub TopFloorFlatWithStorageHeatersIsExpandedAndRated()
        Dim re As SAP2009Calculations.RdSAP2009Data = WrittenAndRead(Flat())
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objData As SAP2009Calculations.SAP2009Data = Rated(re, objResults)

        Assert.Equal(60.0, objResults.dblField4, 9)
        Assert.Equal(70, objResults.SAPrating)
        Assert.Equal("C", objResults.SAPBand)

        ' Another dwelling below: a floor with no heat loss; the loft above loses heat.
        Dim objFloor As SAP2009Calculations.SAP2009Data_Envelopes = Envelope(objData, "Ground Floor (Main Property)")
        Assert.Equal(SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_PartyFloor, objFloor.EnvelopeTypeCode)
        Assert.Equal(0.0, objFloor.UValue)
        Assert.Equal(60.0, Envelope(objData, "Roof (Main Property)").Area)
        ' Windows, Table S4 band H flat: 0.0813 x 60 + 3.744 = 8.622 m², all double glazed.
        Assert.Equal(8.622, Opening(objData, "Windows (Main Property)").Area, 9)
        Assert.Null(Opening(objData, "Single Glazed Windows (Main Property)").Name)
        Assert.Null(Opening(objData, "Doors (Main Property)").Name)
        ' Walls: unfilled cavity of band H, U 0.6; 24 x 2.4 = 57.6 m² less the windows.
        Dim objWall As SAP2009Calculations.SAP2009Data_Envelopes = Envelope(objData, "Walls (Main Property)")
        Assert.Equal(0.6, objWall.UValue)
        Assert.Equal(48.978, objWall.Area, 9)

        ' A flat up to the third storey: four sheltered sides and a draught lobby on its corridor;
        ' two extract fans for 3 rooms in band H (Table S5).
        Assert.Equal(4.0, objData.NoOfShelteredSides)
        Assert.True(objData.DraughtLobbyPresent)
        Assert.Equal(2, objData.NoOfFans)
        Assert.Equal(0, objData.NoOfFluesMH)
        Assert.Equal(18.0, objData.LivingRoomArea, 9)

        ' Off-peak storage heaters on the 7-hour tariff, no pump; panel heaters as secondary; the
        ' off-peak dual immersion stays on its tariff.
        Assert.Equal(402L, objData.HeatingCodePrimary)
        Assert.Equal(4, objData.PrimaryHeatingGroup)
        Assert.Equal(SAP2009Calculations.Tariff_7, objData.ElectricityTariff)
        Assert.Null(objData.PumpType)
        Assert.Equal("Electricity", objData.SecondaryHeatingType)
        Assert.Equal(691L, objData.HeatingCodeSecondary)
        Assert.Equal("Electric dual immersion", objData.HotWaterHeatingType)
        Assert.True(objData.ElectricImmersionOffPeak)
        Assert.Equal(160.0, objData.OtherHotWaterVolume)
    End Sub

    <Fact>
    Public Sub WallUValuesFollowConstructionInsulationAndAgeBand()
        ' Filled cavity of band F: 0.4 (Table S6).
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.AgeBandMain = "F" : re.WallInsulationMain = "Filled Cavity"
        Assert.Equal(0.4, Envelope(Converted(re), "Walls (Main Property)").UValue)

        ' Solid brick of band C with 100 mm internal insulation: the stone/solid brick row, 0.35.
        re = House()
        re.AgeBandMain = "C" : re.WallConstructionMain = "Solid Brick" : re.WallInsulationMain = "Internal" : re.WallInsulationThicknessMain = "100mm"
        Assert.Equal(0.35, Envelope(Converted(re), "Walls (Main Property)").UValue)

        ' Granite of band B 600 mm thick and dry lined (S5.1.1): 3.3 - 0.002 x 600 = 2.1, then
        ' 1 / (1 / 2.1 + 0.17) = 1.5475, rounded up to 1.55.
        re = House()
        re.AgeBandMain = "B" : re.WallConstructionMain = "Stone (Granite or Whin)"
        re.WallThicknessKnownMain = True : re.WallThicknessMain = 0.6 : re.WallDryLiningPresentMain = True
        Assert.Equal(1.55, Envelope(Converted(re), "Walls (Main Property)").UValue)
        Assert.Equal(1.55, re.WallUValueMain)

        ' A known U-value stands.
        re = House()
        re.WallUValueKnownMain = True : re.WallUValueMain = 0.27
        Assert.Equal(0.27, Envelope(Converted(re), "Walls (Main Property)").UValue)
    End Sub

    <Fact>
    Public Sub RoofUValuesFollowConstructionAndInsulation()
        ' Slates of unknown insulation take the age band's value: band E 1.5 (Table S10).
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.AgeBandMain = "E" : re.RoofInsulationTypeMain = "Unknown" : re.RoofInsulationThicknessMain = "Unknown"
        Assert.Equal(1.5, Envelope(Converted(re), "Roof (Main Property)").UValue)

        ' Uninsulated slates 2.3, thatch 0.35, an insulated flat roof of band G 0.4.
        re = House()
        re.RoofInsulationTypeMain = "None"
        Assert.Equal(2.3, Envelope(Converted(re), "Roof (Main Property)").UValue)
        re = House()
        re.RoofConstructionMain = "Pitched (Thatched)" : re.RoofInsulationTypeMain = "None"
        Assert.Equal(0.35, Envelope(Converted(re), "Roof (Main Property)").UValue)
        re = House()
        re.AgeBandMain = "G" : re.RoofConstructionMain = "Flat" : re.RoofInsulationTypeMain = "Flat Roof Insulation"
        Assert.Equal(0.4, Envelope(Converted(re), "Roof (Main Property)").UValue)

        ' Another dwelling above: no roof heat loss.
        re = Flat()
        re.RoofConstructionMain = "Another Dwelling Above"
        Dim objData As SAP2009Calculations.SAP2009Data = Converted(re)
        Assert.Equal(0.0, Sum(objData, SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_FlatRoof))
        Assert.Equal(0.0, re.RoofUValueMain)
    End Sub

    <Fact>
    Public Sub FloorsFollowTheirTypeConstructionAndAgeBand()
        ' A solid floor of band J has 75 mm insulation (Table S11): w = 0.3, dt = 0.3 + 1.5 x (0.21
        ' + 0.075 / 0.035) = 3.8293 < B = 5, so U = 3 ln(pi x 5 / 3.8293 + 1) / (pi x 5 + 3.8293) = 0.25.
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.AgeBandMain = "J" : re.GroundFloorConstruction = "Solid"
        Dim objData As SAP2009Calculations.SAP2009Data = Converted(re)
        Assert.Equal(0.25, Envelope(objData, "Ground Floor (Main Property)").UValue)
        Assert.Equal("75mm", re._GroundFloorInsulationThicknessAssumed)
        Assert.Equal("Other floor type", objData.FloorType)

        ' Retro-fitted insulation of unknown thickness counts as 50 mm: the suspended floor of the
        ' house with Rf = 1.4286 gives U = 1 / (1.9686 + 0.9833) = 0.34.
        re = House()
        re.GroundFloorInsulation = "Retro Fitted" : re.GroundFloorInsulationThickness = "Unknown"
        Assert.Equal(0.34, Envelope(Converted(re), "Ground Floor (Main Property)").UValue)

        ' Above unheated space in band D: 1.2 (Table S12), an exposed floor.
        re = House()
        re.GroundFloorType = "Above Unheated Space"
        objData = Converted(re)
        Assert.Equal(1.2, Envelope(objData, "Ground Floor (Main Property)").UValue)
        Assert.Equal(SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_ExposedFloor, Envelope(objData, "Ground Floor (Main Property)").EnvelopeTypeCode)

        ' A first floor 5 m² larger than the ground floor, fully exposed beneath: 5 m² at 1.2.
        re = House()
        re.FirstFloorArea = 50 : re.ExposedFloorLevel = 1 : re.ExposedFloorType = "Fully Exposed" : re.ExposedFloorInsulation = "As Built"
        Dim objExposed As SAP2009Calculations.SAP2009Data_Envelopes = Envelope(Converted(re), "Exposed Floor (Main Property)")
        Assert.Equal(5.0, objExposed.Area, 9)
        Assert.Equal(1.2, objExposed.UValue)
        Assert.Equal(1, objExposed.Storey)
    End Sub

    <Fact>
    Public Sub WindowsFollowAreaGlazingTypeAndFacade()
        ' Less than typical takes 25% off Table S4, greater than typical adds 25%.
        Dim re As SAP2009Calculations.RdSAP2009Data = Flat()
        re.WindowAreaMain = "Less than Typical"
        Assert.Equal(8.622 * 0.75, Opening(Converted(re), "Windows (Main Property)").Area, 9)
        re = House()
        re.WindowAreaMain = "Greater than Typical" : re.DoubleGlazingPercentageMain = 100
        Assert.Equal(17.161 * 1.25, Opening(Converted(re), "Windows (Main Property)").Area, 9)

        ' A flat of band I with 3 m of exposed wall: 0.1148 x 60 + 0.392 = 7.28 m² exceeds 90%
        ' of the 7.2 m² facade, so the windows take 6.48 m².
        re = Flat()
        re.AgeBandMain = "I" : re.GroundFloorPerimeter = 3
        Dim objData As SAP2009Calculations.SAP2009Data = Converted(re)
        Assert.Equal(6.48, Opening(objData, "Windows (Main Property)").Area, 9)
        Assert.Equal(0.72, Envelope(objData, "Walls (Main Property)").Area, 9)

        ' Table S14: double glazing of 2002 or later 2.0 and 0.72, secondary 2.4, triple 1.8 and
        ' 0.68, and known values; no multiple glazing leaves single glazing only, which the
        ' secondary glazing improvement turns into secondary glazing.
        re = Flat()
        re.DoubleGlazingInstalledMain = "B] 2002 or Later"
        Assert.Equal(2.0, Opening(Converted(re), "Windows (Main Property)").UValue)
        Assert.Equal(0.72, Opening(Converted(re), "Windows (Main Property)").GValue)
        re.DoubleGlazingTypeMain = "Secondary"
        Assert.Equal(2.4, Opening(Converted(re), "Windows (Main Property)").UValue)
        re.DoubleGlazingTypeMain = "Triple"
        Assert.Equal(1.8, Opening(Converted(re), "Windows (Main Property)").UValue)
        Assert.Equal(0.68, Opening(Converted(re), "Windows (Main Property)").GValue)
        re.DoubleGlazingValuesKnown = True : re.DoubleGlazingUValue = 1.4 : re.DoubleGlazingGValue = 0.63
        Assert.Equal(1.4, Opening(Converted(re), "Windows (Main Property)").UValue)
        re = Flat()
        re.DoubleGlazingPercentageMain = 0
        Assert.Equal(4.8, Opening(Converted(re), "Windows (Main Property)").UValue)
        re.ApplySecondaryGlazing = True
        Assert.Equal(2.4, Opening(Converted(re), "Windows (Main Property)").UValue)
    End Sub

    <Fact>
    Public Sub ExternalDimensionsBecomeInternal()
        ' Table S2, detached, w = 0.25: P = 40 - 8 x 0.25 = 38, A = 100 - 0.25 x 38 - 4 x 0.0625
        ' = 90.25 on each storey; the walls 38 x (2.5 + 2.65) = 195.7 m² gross.
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.DwellingType2 = "Detached" : re.DimensionType = "External"
        re.GroundFloorArea = 100 : re.GroundFloorPerimeter = 40 : re.FirstFloorArea = 100 : re.FirstFloorPerimeter = 40
        Dim objData As SAP2009Calculations.SAP2009Data = Converted(re)
        Assert.Equal(90.25, Envelope(objData, "Ground Floor (Main Property)").Area, 9)
        Assert.Equal(38.0, Envelope(objData, "First Floor (Main Property)").Perimeter, 9)
        Assert.Equal(195.7, Envelope(objData, "Walls (Main Property)").AreaGross, 9)
        Assert.Equal(90.25, Envelope(objData, "Roof (Main Property)").Area, 9)
    End Sub

    <Fact>
    Public Sub VentilationFollowsAgeBandRoomsAndDwellingType()
        ' Extract fans (Table S5): band F 1; band K with 9 rooms 4.
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.AgeBandMain = "F"
        Assert.Equal(1, Converted(re).NoOfFans)
        re.AgeBandMain = "K" : re.NoOfRooms = 9
        Assert.Equal(4, Converted(re).NoOfFans)

        ' A flat above the third storey has two sheltered sides; without a corridor no lobby.
        re = Flat()
        re.BlockFloorLevel = 5 : re.BlockCorridorType = "No Corridor"
        Dim objData As SAP2009Calculations.SAP2009Data = Converted(re)
        Assert.Equal(2.0, objData.NoOfShelteredSides)
        Assert.False(objData.DraughtLobbyPresent)

        ' An open-flued gas fire as secondary heating is an open flue, a flueless one a flueless
        ' gas fire; a timber frame sets the structure.
        re = House()
        re.SecondaryHeatingType1 = "Gas" : re.SecondaryHeatingType2 = "Gas fire, open flue"
        Assert.Equal(1, Converted(re).NoOfFluesSH)
        re.SecondaryHeatingType2 = "Flueless gas fire" : re.WallConstructionMain = "Timber Frame"
        objData = Converted(re)
        Assert.Equal(1, objData.NoOfGasFires)
        Assert.Equal("Timber frame", objData.WallStructure)
    End Sub

    <Fact>
    Public Sub HeatingAndHotWaterFollowTheSystem()
        ' No main heating: portable electric heaters (Table 4a 693).
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.PrimaryHeatingType1 = "None"
        Dim objData As SAP2009Calculations.SAP2009Data = Converted(re)
        Assert.Equal(693L, objData.HeatingCodePrimary)
        Assert.Equal("Electricity", objData.PrimaryHeatingFuel)
        Assert.Equal(30L, objData.FuelCodePrimary)
        Assert.Equal(6, objData.PrimaryHeatingGroup)

        ' A combi heats the water itself, without a cylinder; a room thermostat is its interlock.
        re = House()
        re.PrimaryHeatingType3 = "Gas boilers 1998 or later" : re.PrimaryHeatingType4 = "Non-condensing combi with automatic ignition"
        re.CylinderSize = SAP2009Calculations.s_NA : re.CylinderStatPresent = False
        objData = Converted(re)
        Assert.Equal("From combi boiler", objData.HotWaterHeatingType)
        Assert.Equal(0.0, objData.OtherHotWaterVolume)
        Assert.True(objData.BoilerInterlock)

        ' TRVs and bypass have no room thermostat, so no interlock; an oil boiler has its pump.
        re = House()
        re.PrimaryHeatingControlType = "Programmer, TRVs and bypass"
        re.PrimaryHeatingType2 = "Oil" : re.PrimaryHeatingType3 = "Oil boilers" : re.PrimaryHeatingType4 = "Standard oil boiler 1985 to 1997"
        objData = Converted(re)
        Assert.False(objData.BoilerInterlock)
        Assert.Equal("Heated Space", objData.OilPumpType)

        ' No water heating: an electric immersion in a 110 litre cylinder, which like one that
        ' could not be inspected has its band's insulation (Table S18: D 12 mm jacket, H 25 mm foam).
        re = House()
        re.WaterHeatingType = "None" : re.CylinderSize = SAP2009Calculations.s_NA
        objData = Converted(re)
        Assert.Equal("Electric immersion", objData.HotWaterHeatingType)
        Assert.Equal(110.0, objData.OtherHotWaterVolume)
        Assert.Equal("Loose jacket", objData.HotWaterInsulationType)
        Assert.Equal(12.0, objData.OtherHotWaterInsulationThickness)
        re = House()
        re.AgeBandMain = "H" : re.CylinderSize = "No Access"
        objData = Converted(re)
        Assert.Equal(110.0, objData.OtherHotWaterVolume)
        Assert.Equal("Factory insulated", objData.HotWaterInsulationType)
        Assert.Equal(25.0, objData.OtherHotWaterInsulationThickness)

        ' An immersion on a single meter runs on the standard tariff.
        re = Flat()
        re.MeterType = "Single"
        Assert.Equal("Electric immersion", Converted(re).HotWaterHeatingType)
    End Sub

    <Fact>
    Public Sub MissingRequiredAnswerStopsTheConversion()
        Dim re As SAP2009Calculations.RdSAP2009Data = House()
        re.WallConstructionMain = Nothing
        Dim objData As SAP2009Calculations.SAP2009Data = Converted(re)
        Assert.Null(objData.Envelopes)
        Assert.Equal("WallConstructionMain", objCalc.ErrorFieldNameRDSAP)
        Assert.Equal(CLng(SAP2009General.lsWallsIndex), objCalc.ErrorPageIndexRDSAP)
    End Sub

End Class
