Imports System.Data.SqlClient
Imports System.IO
Imports Xunit

''' <summary>
''' The improvement measures of SAP 2009 Appendix T tried on RdSAP
''' surveys by RDCalculateImprovementMeasures, with the illustrative products and indicative costs
''' of the sample product file, then the recommendation list, the Green Deal package and the
''' rules the measures rest on. A correct run shows no message box.
''' </summary>
<Collection("Database")>
Public Class ImprovementTests

    Private ReadOnly objCalc As New RdSAP2009Calculations

    ''' <summary>The product tables from the sample file, as the host's set-up job fills them.</summary>
    Public Sub New(ByVal objDatabase As DatabaseFixture)
        File.WriteAllLines(objCalc.GetApplicationPath() & "auto_pcdf2009.dat", File.ReadAllLines("data/pcdf2009.dat"))
        Using objAnswerer As New MessageBoxAnswerer
            Assert.True(objCalc.UpdateProductTables())
        End Using
    End Sub

    ''' <summary>
    ''' A 1930s (band C) semi-detached house in England: 45 m² on each of two storeys, uninsulated
    ''' solid brick walls and loft (with access), a suspended timber floor, double glazing, a
    ''' pre-1998 open-flued gas boiler with programmer, room thermostat and TRVs heating a 110
    ''' litre cylinder, and no low energy lights.
    ''' </summary>
    Friend Function OldHouse() As SAP2009Calculations.RdSAP2009Data
        Dim re As SAP2009Calculations.RdSAP2009Data = objCalc.InitReducedEnergyData()
        re.PropertyCode = 1201
        re.Region = "England and Wales" : re.Region2 = "Thames"
        re.DwellingType1 = "House" : re.DwellingType2 = "Semi-Detached"
        re.AgeBandMain = "C"
        re.NoOfRooms = 5 : re.NoOfHeatedRooms = 5
        re.NoOfLights = 10 : re.NoOfLEL = 0
        re.NoOfStoreys = 2
        re.GroundFloorArea = 45 : re.GroundFloorHeight = 2.5 : re.GroundFloorPerimeter = 18
        re.FirstFloorArea = 45 : re.FirstFloorHeight = 2.4 : re.FirstFloorPerimeter = 18
        re.WallConstructionMain = "Solid Brick" : re.WallInsulationMain = "As Built"
        re.RoofConstructionMain = "Pitched (Slates or Tiles)" : re.RoofAccessMain = True : re.RoofInsulationTypeMain = "None" : re.RoofInsulationThicknessMain = "None"
        re.GroundFloorType = "Ground Floor" : re.GroundFloorConstruction = "Suspended Timber" : re.GroundFloorInsulation = "As Built"
        re.WindowAreaMain = "Typical" : re.DoubleGlazingPercentageMain = 100
        re.DoubleGlazingTypeMain = "Double" : re.DoubleGlazingInstalledMain = "A] Pre 2002"
        re.PercentDraughtStripped = 100 : re.NoOfDoors = 2
        re.PrimaryHeatingType1 = "Individual heating system" : re.PrimaryHeatingType2 = "Gas" : re.PrimaryHeatingGroup = 1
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
    ''' The same house built after 2007 (band K): filled cavity walls, 250 mm in the loft, an
    ''' insulated floor, a condensing combi boiler and low energy lights throughout.
    ''' </summary>
    Private Function RecentHouse() As SAP2009Calculations.RdSAP2009Data
        Dim re As SAP2009Calculations.RdSAP2009Data = OldHouse()
        re.PropertyCode = 1202
        re.AgeBandMain = "K" : re.NoOfLEL = 10
        re.WallConstructionMain = "Cavity" : re.WallInsulationMain = "Filled Cavity"
        re.RoofInsulationTypeMain = "Between Joists" : re.RoofInsulationThicknessMain = "250mm"
        re.GroundFloorConstruction = "Solid"
        re.DoubleGlazingInstalledMain = "B] 2002 or Later"
        re.PrimaryHeatingType3 = "Gas boilers 1998 or later" : re.PrimaryHeatingType4 = "Condensing combi with automatic ignition" : re.FlueType = "Balanced"
        re.WaterHeatingType = "From main heating system"
        re.CylinderSize = SAP2009Calculations.s_NA : re.CylinderStatPresent = False
        Return re
    End Function

    ''' <summary>The measures of the survey as the host runs them; no message box may open.</summary>
    Private Function Improved(ByVal re As SAP2009Calculations.RdSAP2009Data, Optional ByRef objEnergyUse As SAP2009Calculations.SAP2009EnergyUse = Nothing,
                              Optional ByVal IM As SAP2009Calculations.SAP2009Improvements = Nothing, Optional ByRef objImproved As SAP2009Calculations.RdSAP2009Data = Nothing) As SAP2009Calculations.SAP2009Improvements
        Dim objData As SAP2009Calculations.SAP2009Data = Nothing
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Using objAnswerer As New MessageBoxAnswerer
            Assert.True(objCalc.RDCalculateImprovementMeasures(re, objImproved, objData, objResults, IM, objEnergyUse))
            Assert.Equal(0, objAnswerer.Answered)
        End Using
        ' The survey as improved is rated at the enhanced rating.
        Assert.Equal(IM.Enhanced_SAPrating, CInt(objData.SAPrating))
        Return IM
    End Function

    ''' <summary>The External Definitions texts of the sample file, as the host's set-up job imports them.</summary>
    Friend Sub ImportExternalDefinitions()
        Directory.CreateDirectory("c:/RdSAP2009_991/ProductDatabaseAndExternalDefinitions")
        File.Copy("data/ExternalDefinitions.xml", "c:\RdSAP2009_991\ProductDatabaseAndExternalDefinitions\ExternalDefinitions_3-9c.xml", True)
        Using objAnswerer As New MessageBoxAnswerer
            Assert.True(objCalc.ImportExternalDefinitions())
        End Using
    End Sub

    Private Shared Function Letters(ByVal aRecommendations As IEnumerable(Of SAP2009Outputs.CalcRecommendations)) As String
        Return String.Join(" ", aRecommendations.Select(Function(objRec) objRec.Letter))
    End Function

    <Fact>
    Public Sub OldHouseGetsLoftWallBoilerAndLightingRecommended()
        Dim objImproved As SAP2009Calculations.RdSAP2009Data = Nothing
        Dim IM As SAP2009Calculations.SAP2009Improvements = Improved(OldHouse(), Nothing, Nothing, objImproved)

        Assert.Equal(44, IM.Current_SAPrating)
        Assert.Equal("E", IM.Current_SAPband)
        ' Each kept measure raises the rating left by those before it, in the certificate's order.
        Dim dblSAP As Double = IM.Current_SAPvalue
        For Each strLetter As String In {"A", "Q", "W", "E", "I"}
            IM.SelectedIndex = CInt(GetType(SAP2009Calculations.SAP2009Improvements).GetField(strLetter & "_Index").GetValue(Nothing))
            Assert.Equal(SAP2009Calculations.s_R, IM.Status)
            Assert.True(IM.SAPchange >= 0.95, strLetter)
            Assert.Equal(dblSAP + IM.SAPchange, IM.SAPvalue, 1)
            Assert.True(IM.CostSaving > 0, strLetter)
            dblSAP = IM.SAPvalue
        Next
        ' The loft of the main part, to 250 mm between joists, priced from the product file.
        Assert.Equal(5, IM.A_RecNumber)
        Assert.Equal("(Main Property)", IM.A_Affects)
        Assert.Equal("£100 - £350", IM.A_IndicativeCost)
        Assert.Equal("£50", IM.E_IndicativeCost)
        Assert.Equal(20, IM.I_RecNumber)
        ' Solar water heating and photovoltaics follow; the potential rating is the rating after
        ' the last kept measure, above the current one.
        Assert.Equal(SAP2009Calculations.s_R, IM.N_Status)
        Assert.Equal(SAP2009Calculations.s_R, IM.U_Status)
        Assert.Equal(IM.U_SAPrating, IM.Potential_SAPrating)
        Assert.Equal("B", IM.Potential_SAPband)
        Assert.True(IM.Potential_SAPrating > IM.Current_SAPrating)
        Assert.Equal(IM.Potential_SAPrating, IM.Enhanced_SAPrating)
        ' Measures in place already, and those that gain too little, are kept out.
        Assert.Equal(SAP2009Calculations.s_AI, IM.C_Status)
        Assert.Equal(SAP2009Calculations.s_AI, IM.G_Status)
        Assert.Equal(SAP2009Calculations.s_SITS, IM.X_Status)
        Assert.Equal(SAP2009Calculations.s_NA, IM.B_Status)
        ' Flue gas heat recovery on the new condensing boiler is rated with the product it installs,
        ' which saves, if too little to be kept.
        Assert.Equal(SAP2009Calculations.s_SITS, IM.T2_Status)
        Dim objData As SAP2009Calculations.SAP2009Data = Nothing
        Assert.True(objCalc.InstallFGHRS(objImproved))
        Assert.True(objCalc.CalculateRDSAP2009(objImproved, objData, New SAP2009Calculations.SAP2009XMLresults, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP, False, 0, Nothing, False, False))
        Assert.True(objData.SAPValue > IM.Enhanced_SAPvalue)
        ' The micro-CHP alternative is tried on the improved house on its own.
        Assert.Equal(SAP2009Calculations.s_Alt, IM.Z3_Status)
        Assert.True(IM.Z3_SAPrating > IM.Potential_SAPrating)
    End Sub

    <Fact>
    Public Sub RecentHouseGetsNoneOfThese()
        Dim IM As SAP2009Calculations.SAP2009Improvements = Improved(RecentHouse())

        Assert.Equal(SAP2009Calculations.s_AI, IM.A_Status)
        Assert.Equal(SAP2009Calculations.s_NA, IM.Q_Status)
        Assert.Equal(SAP2009Calculations.s_AI, IM.B_Status)
        Assert.Equal(SAP2009Calculations.s_AI, IM.I_Status)
        Assert.Equal(SAP2009Calculations.s_AI, IM.E_Status)
        ' Only photovoltaics are recommended.
        Assert.Equal("U", Letters(New SAP2009Outputs.SAP2009Recommendations(IM, RecentHouse()).GetCostMeasures(SAP2009Outputs.RecommendationCost.Normal)))
    End Sub

    <Fact>
    Public Sub ImprovementsAreSavedAndReadBack()
        Dim IM As SAP2009Calculations.SAP2009Improvements = Improved(OldHouse())
        Dim objRead As New SAP2009Calculations.SAP2009Improvements
        Dim dr As SqlDataReader = Nothing

        objCalc.sqlOpenConnection()
        objCalc.sqlDelete("RdSAPImprovements", "PropertyCode = 1201")
        Assert.True(objCalc.sqlAppend("RdSAPImprovements", "PropertyCode", "1201"))
        Assert.True(objCalc.sqlUpdate("RdSAPImprovements", objCalc.FormatReducedImprovementFields(IM), "PropertyCode = 1201"))
        Assert.True(objCalc.sqlOpenDR(dr, "RdSAPImprovements", Nothing, "PropertyCode = 1201", Nothing, 0, 1))
        objCalc.ReadReducedEnergyImprovementMeasures(dr, objRead)
        objCalc.sqlCloseDR(dr)
        objCalc.sqlCloseConnection()

        Assert.Equal(SAP2009Calculations.s_R, objRead.Q_Status)
        Assert.Equal(IM.Q_SAPchange, objRead.Q_SAPchange)
        Assert.Equal(IM.Q_CostSaving, objRead.Q_CostSaving)
        Assert.Equal(IM.A_IndicativeCost, objRead.A_IndicativeCost)
        Assert.Equal(IM.A_Affects, objRead.A_Affects)
        Assert.Equal("Yes", objRead.A_GDFinance)
        Assert.Equal(SAP2009Calculations.s_Alt, objRead.Z3_Status)
        Assert.Equal(IM.Potential_SAPrating, objRead.Potential_SAPrating)
        Assert.Equal(IM.Current_EnergyCost, objRead.Current_EnergyCost, 6)
    End Sub

    <Fact>
    Public Sub RecommendationListForEnglandAndWales()
        ImportExternalDefinitions()
        Dim re As SAP2009Calculations.RdSAP2009Data = OldHouse()
        Dim IM As SAP2009Calculations.SAP2009Improvements = Improved(re)
        Dim objList As New SAP2009Outputs.SAP2009Recommendations(IM, re)

        ' One list in the certificate's order, numbered; the alternatives after it.
        Dim aRecommended() As SAP2009Outputs.CalcRecommendations = objList.GetCostMeasures(SAP2009Outputs.RecommendationCost.Normal)
        Assert.Equal("A Q W E I N U", Letters(aRecommended))
        Assert.Equal({1, 2, 3, 4, 5, 6, 7}, aRecommended.Select(Function(objRec) objRec.Counter))
        Assert.Equal("Loft insulation", aRecommended(0).RecTitle)
        Assert.Equal("Increase loft insulation to 270 mm", aRecommended(0).RecAction)
        Assert.Equal("Increase loft insulation to 270 mm", IM.A_Measure)
        Assert.Equal("Condensing boiler", aRecommended(4).RecTitle)
        Assert.Equal(7, objList.StatusCount(SAP2009Calculations.s_R))
        Assert.Equal(IM.A_CostSaving + IM.Q_CostSaving + IM.W_CostSaving + IM.E_CostSaving + IM.I_CostSaving + IM.N_CostSaving + IM.U_CostSaving,
                     objList.FigureOutTotalCost(SAP2009Outputs.RecommendationCost.Normal))
        Dim objAlternative As SAP2009Outputs.CalcRecommendations = objList.Recommendations.Last()
        Assert.Equal("Z3", objAlternative.Letter)
        Assert.Equal(SAP2009Outputs.RecommendationCost.Alternative, objAlternative.CostLevel)
        Assert.Equal(SAP2009Calculations.s_Alt, objAlternative.Status)
        Assert.Empty(objList.GetCostMeasures(SAP2009Outputs.RecommendationCost.Lower))
    End Sub

    <Fact>
    Public Sub RecommendationListForNorthernIreland()
        ImportExternalDefinitions()
        Dim re As SAP2009Calculations.RdSAP2009Data = OldHouse()
        re.Region = "Northern Ireland" : re.Region2 = "Northern Ireland"
        Dim IM As SAP2009Calculations.SAP2009Improvements = Improved(re)
        Dim objList As New SAP2009Outputs.SAP2009Recommendations(IM, re)

        ' Northern Ireland takes the lower cost measures first, then the higher and the further
        ' ones, and has no alternatives and no Green Deal.
        Assert.Equal("A E", Letters(objList.GetCostMeasures(SAP2009Outputs.RecommendationCost.Lower)))
        Assert.Equal("W I", Letters(objList.GetCostMeasures(SAP2009Outputs.RecommendationCost.Higher)))
        Assert.Equal("N Q U", Letters(objList.GetCostMeasures(SAP2009Outputs.RecommendationCost.Further)))
        Assert.Equal({1, 2, 3, 4, 5, 6, 7}, objList.Recommendations.Where(Function(objRec) objRec.Status = SAP2009Calculations.s_R).Select(Function(objRec) objRec.Counter))
        Assert.Equal(IM.A_CostSaving + IM.E_CostSaving, objList.FigureOutTotalCost(SAP2009Outputs.RecommendationCost.Lower))
        Assert.Equal("Loft insulation (Northern Ireland)", objList.GetCostMeasures(SAP2009Outputs.RecommendationCost.Lower)(0).RecTitle)
        Assert.DoesNotContain(objList.Recommendations, Function(objRec) objRec.Letter = "Z3")
        Assert.Null(IM.Z3_Status)
        Assert.Equal(SAP2009Calculations.s_NA, IM.A_GDFinance)
        ' The potential rating leaves out the further measures, which the enhanced rating adds.
        Assert.Equal(IM.I_SAPrating, IM.Potential_SAPrating)
        Assert.Equal(IM.U_SAPrating, IM.Enhanced_SAPrating)
        Assert.True(IM.Enhanced_SAPrating > IM.Potential_SAPrating)
    End Sub

    <Fact>
    Public Sub GreenDealPackageTakesTheMeasuresItFinances()
        ' The recent house without loft insulation and with 7 of its 10 lights low energy.
        Dim re As SAP2009Calculations.RdSAP2009Data = RecentHouse()
        re.RoofInsulationTypeMain = "None" : re.RoofInsulationThicknessMain = "None" : re.NoOfLEL = 7
        Dim objEnergyUse As New SAP2009Calculations.SAP2009EnergyUse
        Dim IM As SAP2009Calculations.SAP2009Improvements = Improved(re, objEnergyUse)

        ' The loft saves more a year, at its in-use factor 0.75, than the repayment of its Green
        ' Deal cost (£225 over 40 years at 7.5%, £17.87 a year).
        Assert.Equal(SAP2009Calculations.s_R, IM.A_Status)
        Assert.Equal("Yes", IM.A_GDFinance)
        Assert.Equal(IM.A_CostSaving * 0.75, objCalc.GetGDCostSaving("A", IM.Current_EnergyCost, IM.A_EnergyCost), 0)
        Assert.Equal("No", objCalc.GetGDFinance("England and Wales", "A", 17.8))
        Assert.Equal("Yes", objCalc.GetGDFinance("England and Wales", "A", 17.9))
        ' The package: the loft and the lights at their in-use factors, split by fuel.
        Assert.Equal("Yes", IM.E_GDFinance)
        Assert.Equal(IM.A_CostSaving * 0.75 + IM.E_CostSaving * 0.9, objEnergyUse.GDCostSavingTotal, 0)
        Assert.Equal(objEnergyUse.GDCostSavingTotal, objEnergyUse.GDCostSavingGas + objEnergyUse.GDCostSavingElectricity + objEnergyUse.GDCostSavingOther, 6)
        Assert.True(objEnergyUse.GDCostSavingGas > 0)
        Assert.True(objEnergyUse.GDCostSavingElectricity > 0)
        Assert.Equal(0.0, objEnergyUse.GDCostSavingOther)
    End Sub

    <Fact>
    Public Sub ThresholdsAndCancellationDecideWhatIsKept()
        ' Lighting is kept for a gain of 0.45, the other measures need 0.95: three more low energy
        ' lights are kept, the last tenth of draught stripping is not.
        Dim re As SAP2009Calculations.RdSAP2009Data = RecentHouse()
        re.NoOfLEL = 7 : re.PercentDraughtStripped = 90
        Dim IM As SAP2009Calculations.SAP2009Improvements = Improved(re)
        Assert.Equal(SAP2009Calculations.s_R, IM.E_Status)
        Assert.InRange(IM.E_SAPchange, 0.45, 0.95)
        Assert.Equal(SAP2009Calculations.s_SITS, IM.D_Status)
        Assert.Equal(0, IM.D_CostSaving)
        re.NoOfLEL = 9
        Assert.Equal(SAP2009Calculations.s_SITS, Improved(re).E_Status)

        ' A measure the user cancelled stays cancelled and is not installed.
        Dim IM_Cancelled As New SAP2009Calculations.SAP2009Improvements With {.A_Status = SAP2009Calculations.s_RC}
        IM = Improved(OldHouse(), Nothing, IM_Cancelled)
        Assert.Equal(SAP2009Calculations.s_RC, IM.A_Status)
        Assert.Equal(0.0, IM.A_SAPchange)
        Assert.Equal(SAP2009Calculations.s_R, IM.Q_Status)
        Assert.True(IM.Potential_SAPrating < Improved(OldHouse()).Potential_SAPrating)
    End Sub

    <Fact>
    Public Sub MeasuresInPlaceOrSupersededAreNotTried()
        ' An 80 mm jacket is in place; a cylinder that could not be seen is not judged.
        Dim re As SAP2009Calculations.RdSAP2009Data = OldHouse()
        re.CylinderInsulationType = "Jacket" : re.CylinderInsulationThickness = "80mm"
        Assert.Equal(SAP2009Calculations.s_AI, Improved(re).C_Status)
        re.CylinderSize = "No Access"
        Assert.Equal(SAP2009Calculations.s_EU, Improved(re).C_Status)

        ' Single glazing: double glazing is kept, and then supersedes secondary glazing.
        re = OldHouse()
        re.DoubleGlazingPercentageMain = 0
        Dim IM As SAP2009Calculations.SAP2009Improvements = Improved(re)
        Assert.Equal(SAP2009Calculations.s_R, IM.O_Status)
        Assert.Equal(SAP2009Calculations.s_S, IM.P_Status)

        ' An old LPG boiler with mains gas at hand: the change to a gas condensing boiler (T)
        ' supersedes a condensing LPG boiler (I) and new controls (G).
        re = OldHouse()
        re.PrimaryHeatingType2 = "LPG" : re.PrimaryHeatingType3 = "Gas boilers 1998 or later" : re.PrimaryHeatingType4 = "Regular non-condensing with automatic ignition"
        re.PrimaryHeatingControlType = "Programmer and room thermostat"
        IM = Improved(re)
        Assert.Equal(SAP2009Calculations.s_R, IM.T_Status)
        Assert.Equal(24, IM.T_RecNumber)
        Assert.Equal(SAP2009Calculations.s_S, IM.I_Status)
        Assert.Equal(SAP2009Calculations.s_S, IM.G_Status)
        re.MainsGasAvailable = False
        IM = Improved(re)
        Assert.Equal(SAP2009Calculations.s_NA, IM.T_Status)
        Assert.Equal(SAP2009Calculations.s_R, IM.I_Status)
        Assert.Equal(SAP2009Calculations.s_R, IM.G_Status)

        ' Oil warm air with mains gas at hand: a gas condensing boiler (T) is tried.
        re = OldHouse()
        re.PrimaryHeatingGroup = 5 : re.PrimaryHeatingType2 = "Oil" : re.PrimaryHeatingType3 = "Oil fired warm air" : re.PrimaryHeatingType4 = "Ducted output, on/off control"
        re.PrimaryHeatingControlType = "Programmer and room thermostat" : re.PrimaryHeatingEmitterType = SAP2009Calculations.s_NA
        Assert.Equal(SAP2009Calculations.s_R, Improved(re).T_Status)

        ' Gas fires heating one room of five, with panel heaters: the panel heaters count as the
        ' main heating, and a condensing gas boiler replaces the gas fires (S).
        re = OldHouse()
        re.PrimaryHeatingGroup = 6 : re.PrimaryHeatingType3 = "Gas fired room htrs" : re.PrimaryHeatingType4 = "Gas fire, open flue"
        re.PrimaryHeatingControlType = "No thermostatic control of room temperature" : re.PrimaryHeatingEmitterType = SAP2009Calculations.s_NA
        re.NoOfHeatedRooms = 1 : re.SecondaryHeatingType1 = "Electricity" : re.SecondaryHeatingType2 = "Panel, conv or radiant emitters"
        re.WaterHeatingType = "Electric immersion" : re.WaterHeatingFuel = "Electricity"
        IM = Improved(re)
        Assert.Equal(SAP2009Calculations.s_R, IM.S_Status)
        Assert.True(IM.S_SAPchange > 10)

        ' Coal off the gas network: room heaters give way to a pellet stove (K), a boiler to a log
        ' boiler (J); the improved survey names the new fuel and its code alike.
        Dim objImproved As SAP2009Calculations.RdSAP2009Data = Nothing
        re = OldHouse()
        re.MainsGasAvailable = False : re.PrimaryHeatingType2 = "House coal" : re.FuelCodePrimary = 11 : re.FlueType = "Chimney"
        re.PrimaryHeatingGroup = 6 : re.PrimaryHeatingType3 = "Solid fuel room htrs" : re.PrimaryHeatingType4 = "Open fire in grate"
        Assert.Equal(SAP2009Calculations.s_R, Improved(re, Nothing, Nothing, objImproved).K_Status)
        Assert.Equal("Wood pellets", objImproved.PrimaryHeatingType2)
        Assert.Equal(23L, objImproved.FuelCodePrimary)
        re.PrimaryHeatingGroup = 1 : re.PrimaryHeatingType3 = "Solid fuel boilers" : re.PrimaryHeatingType4 = "Open fire, back boiler to rads"
        Assert.Equal(SAP2009Calculations.s_R, Improved(re, Nothing, Nothing, objImproved).J_Status)
        Assert.Equal("Wood logs", objImproved.PrimaryHeatingType2)
        Assert.Equal(20L, objImproved.FuelCodePrimary)
    End Sub

End Class
