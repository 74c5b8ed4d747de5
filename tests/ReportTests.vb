Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The PDF reports of SAP2009Outputs.Save, one test a writer, on the results of real
''' calculations: of the worksheet tests' house for the SAP reports, of the conversion tests' survey
''' for the RdSAP ones. Each report is read back with pdftotext (poppler-utils): it opens, every
''' page holds more than its header, and it shows the figures the calculation produced. A correct
''' run shows no message box.
''' </summary>
<Collection("Database")>
Public Class ReportTests

    Private ReadOnly objConversion As RdSAPConversionTests
    Private ReadOnly objCalc As New SAP2009Calculations
    Private ReadOnly objProject As New SAP2009Calculations.SAP2009Project With {.Address1 = "1 Test Street", .Town = "Leeds", .PostCode = "LS1 1AA", .SurveyDate = "15/03/2012"}

    Public Sub New(ByVal objDatabase As DatabaseFixture)
        objCalc.sqlOpenConnection()
        objConversion = New RdSAPConversionTests(objDatabase)
    End Sub

    ''' <summary>
    ''' The house as a new dwelling in England, with the overheating and zero carbon inputs of a
    ''' DER run: south facing, 4 air changes in summer, net curtains, 40 kWh/m² of additional
    ''' electricity.
    ''' </summary>
    Private Function House() As SAP2009Calculations.SAP2009Data
        Dim objData As SAP2009Calculations.SAP2009Data = WorksheetTests.House(objCalc)
        objData.Region = "England and Wales"
        objData.ITPresent = True : objData.ITOrientation = "South" : objData.ITACHKnown = True : objData.ITACHValue = 4
        objData.ITCurtains = "Net curtain (covering whole window)" : objData.ITPercentage = 100
        objData.ZCpresent = True : objData.ZCelectricity = 40
        Return objData
    End Function

    ' The rated survey and what its reports take besides.
    Private objSurvey As SAP2009Calculations.RdSAP2009Data
    Private objSurveyData As SAP2009Calculations.SAP2009Data
    Private objSurveyResults As New SAP2009Calculations.SAP2009XMLresults
    Private objBanding As SAP2009Calculations.SAP2009EnergyBanding
    Private objHeatDemand As SAP2009Calculations.SAP2009HeatDemand
    Private objSurveyIM As SAP2009Calculations.SAP2009Improvements
    Private objEnergyUse As SAP2009Calculations.SAP2009EnergyUse

    ''' <summary>
    ''' Rates an RdSAP survey as the host does for its certificate: expanded and rated by
    ''' CalculateRDSAP2009, then its element descriptions (RDCalculateEnergyBanding), heat demand
    ''' (RDCalculateHeatDemand) and improvement measures with the energy use
    ''' (CalculateImprovementMeasures).
    ''' </summary>
    Private Sub RateSurvey(ByVal objRdData As SAP2009Calculations.RdSAP2009Data)
        Dim objRdCalc As New RdSAP2009Calculations
        objSurvey = objRdData
        Using objAnswerer As New MessageBoxAnswerer
            Assert.True(objRdCalc.CalculateRDSAP2009(objSurvey, objSurveyData, objSurveyResults, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP, False, 0, Nothing, False, True))
            objRdCalc.RDCalculateEnergyBanding(objSurvey, objSurveyData, objSurveyResults, objBanding)
            Assert.True(objRdCalc.RDCalculateHeatDemand(objSurvey, Nothing, Nothing, New SAP2009Calculations.SAP2009XMLresults, objSurveyIM, objHeatDemand))
            Dim objImproved As SAP2009Calculations.SAP2009Data = objSurveyData
            objRdCalc.CalculateImprovementMeasures(objSurveyData, objImproved, New SAP2009Calculations.SAP2009XMLresults, objSurveyIM, objEnergyUse, New SAP2009Calculations.SAP2009XMLresults)
            Assert.Equal(0, objAnswerer.Answered)
        End Using
    End Sub

    ''' <summary>
    ''' The sample product characteristics file in the product tables, through UpdateProductTables,
    ''' which asks whether to use the local file and reports the import.
    ''' </summary>
    Private Shared Sub ImportProducts()
        Dim objProducts As New SAP2009Calculations
        IO.File.Copy("data/pcdf2009.dat", objProducts.GetApplicationPath() & "auto_pcdf2009.dat", True)
        Using objAnswerer As New MessageBoxAnswerer
            Assert.True(objProducts.UpdateProductTables())
            Assert.Equal(2, objAnswerer.Answered)
        End Using
    End Sub

    ''' <summary>
    ''' One run of the worksheet through the given library call, after the SAP rating that the TER
    ''' and FEE runs start from, as the host's do; no message box may open.
    ''' </summary>
    Private Function Calculated(ByRef objData As SAP2009Calculations.SAP2009Data, ByVal intType As SAP2009Calculations.sapCalculationType) As SAP2009Calculations.SAP2009XMLresults
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objRated As SAP2009Calculations.SAP2009Data = objData
        Using objAnswerer As New MessageBoxAnswerer
            Assert.True(objCalc.CalculateSAP2009(objRated, objResults, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP, True))
            Select Case intType
                Case SAP2009Calculations.sapCalculationType.sapCalculationType_DER : Assert.True(objCalc.CalculateDER2009(objData, objResults))
                Case SAP2009Calculations.sapCalculationType.sapCalculationType_TER : Assert.True(objCalc.CalculateTER2009(objData, objResults))
                Case SAP2009Calculations.sapCalculationType.sapCalculationType_FEE : Assert.True(objCalc.CalculateFEE2009(objData, objResults))
                Case SAP2009Calculations.sapCalculationType.sapCalculationType_RHI : Assert.True(objCalc.CalculateRHI2009(objData, objResults))
                Case Else : objData = objRated
            End Select
            Assert.Equal(0, objAnswerer.Answered)
        End Using
        Return objResults
    End Function

    ''' <summary>
    ''' Saves one report through Save, as the host does, with the rated survey's energy use,
    ''' element descriptions and heat demand, and returns its text as pdftotext lays it out; every
    ''' page must hold more than the page header.
    ''' </summary>
    Private Function Report(ByVal intType As SAP2009Outputs.sapOutputType, ByVal objData As SAP2009Calculations.SAP2009Data, ByVal objResults As SAP2009Calculations.SAP2009XMLresults,
                            Optional ByVal objResultsDER As SAP2009Calculations.SAP2009XMLresults = Nothing, Optional ByVal objDataImproved As SAP2009Calculations.SAP2009Data = Nothing,
                            Optional ByVal objIM As SAP2009Calculations.SAP2009Improvements = Nothing, Optional ByVal objRdData As SAP2009Calculations.RdSAP2009Data = Nothing,
                            Optional ByVal fRdSAP As Boolean = False) As String
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "RdSAP2009991-report" & CInt(intType) & ".pdf")
        Using objAnswerer As New MessageBoxAnswerer
            Call New SAP2009Outputs().Save(strFile, intType, objProject, objData, objResults, objResultsDER, objDataImproved, objIM, objEnergyUse, objBanding, objHeatDemand, objRdData, fRdSAP)
            Assert.Equal(0, objAnswerer.Answered)
        End Using

        Dim objInfo As New ProcessStartInfo("pdftotext", "-layout """ & strFile & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        Dim strText As String
        Using objProcess As Process = Process.Start(objInfo)
            strText = objProcess.StandardOutput.ReadToEnd()
            objProcess.WaitForExit()
            Assert.Equal(0, objProcess.ExitCode)
        End Using
        Dim astrPages() As String = strText.Split(ControlChars.FormFeed)
        ' pdftotext ends every page with a form feed.
        Assert.True(astrPages.Length > 1)
        For Each strPage As String In astrPages.Take(astrPages.Length - 1)
            Assert.Matches("Assessment Date: 15/03/2012\s*\n[\s\S]*\S", strPage)
        Next
        IO.File.Delete(strFile)
        Return strText
    End Function

    ''' <summary>A figure as the reports show it: rounded half away from zero, four places unless told.</summary>
    Private Shared Function Shown(ByVal dblValue As Double, Optional ByVal intDigits As Integer = 4) As String
        Return CStr(Math.Round(dblValue, intDigits, MidpointRounding.AwayFromZero))
    End Function

    ''' <summary>Asserts a row: its label, then its cells, in that order, each after some space.</summary>
    Private Shared Sub AssertRow(ByVal strText As String, ByVal strLabel As String, ParamArray ByVal astrCells() As String)
        Assert.Matches(Regex.Escape(strLabel) & String.Concat(astrCells.Select(Function(strCell) "\s+" & Regex.Escape(strCell))), strText)
    End Sub

    <Fact>
    Public Sub InputDataReportsShowTheDwellingAsEntered()
        Dim objData As SAP2009Calculations.SAP2009Data = House()
        Calculated(objData, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP)
        For Each intType As SAP2009Outputs.sapOutputType In {SAP2009Outputs.sapOutputType.InputOnly, SAP2009Outputs.sapOutputType.InputImprove}
            Dim strText As String = Report(intType, objData, Nothing)
            Assert.Contains("SAP 2009 Input Data" & If(intType = SAP2009Outputs.sapOutputType.InputImprove, " with Improvements Applied", ""), strText)
            AssertRow(strText, "Walls", "0.3", "60", "150")
            AssertRow(strText, "Front", "South", "0.7", "1.6", "0.63", "10")
            AssertRow(strText, "Heating Efficiency (%)", "88")
            AssertRow(strText, "Cylinder Volume (litres)", "150")
        Next

        ' A boiler no longer in the product tables leaves its details blank; the report goes on.
        objData.BoilerSelect = SAP2009Calculations.BOILER_SOURCE_DATABASE_GAS : objData.BoilerCode = 999999
        AssertRow(Report(SAP2009Outputs.sapOutputType.InputOnly, objData, Nothing), "Efficiency Source", objData.BoilerSelect, "Brand Name", "Model Name")
    End Sub

    <Fact>
    Public Sub CalculationReportsFollowTheWorksheet()
        Dim objData As SAP2009Calculations.SAP2009Data = House()
        Dim objSAP As SAP2009Calculations.SAP2009XMLresults = Calculated(objData, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP)
        Dim strText As String = Report(SAP2009Outputs.sapOutputType.EnergyRatingsOnly, objData, objSAP)
        AssertRow(strText, "Total Floor Area (TFA)", "100", "(4)")
        AssertRow(strText, "Space Heating Requirement (kWh/m²/year)", Shown(objSAP.dblField99), "(99)")
        AssertRow(strText, "Space Heating Fuel (Main System 1)", Shown(objSAP.dblField211), "(211)")
        AssertRow(strText, "SAP Rating", "79", "(258)")
        AssertRow(strText, "EI Rating", "80", "(274)")
        Assert.DoesNotContain("13a. Primary Energy", strText)

        strText = Report(SAP2009Outputs.sapOutputType.EnergyRatingsSummary, objData, objSAP)
        AssertRow(strText, "Total Energy Cost", Shown(objSAP.dblField255), "(255)")
        AssertRow(strText, "Total CO2 kg/Year", Shown(objSAP.dblField272), "(272)")
        Assert.Contains("13a. Primary Energy", strText)
        Assert.DoesNotContain("(258)", strText)

        Dim objDER As SAP2009Calculations.SAP2009XMLresults = Calculated(House(), SAP2009Calculations.sapCalculationType.sapCalculationType_DER)
        AssertRow(Report(SAP2009Outputs.sapOutputType.DEREmissionsOnly, objData, objDER), "Dwelling CO2 Emission Rate (DER)", Shown(objDER.dblField273, 2), "(273)")
        Dim objTER As SAP2009Calculations.SAP2009XMLresults = Calculated(House(), SAP2009Calculations.sapCalculationType.sapCalculationType_TER)
        Assert.True(objTER.TERRating > 0)
        AssertRow(Report(SAP2009Outputs.sapOutputType.TERCalculations, objData, objTER), "Target CO2 Emission Rate (TER)", Shown(objTER.TERRating, 2), "(273)")

        ' The fabric energy efficiency and the heat demand end the worksheet at section 8.
        Dim objFEE As SAP2009Calculations.SAP2009XMLresults = Calculated(House(), SAP2009Calculations.sapCalculationType.sapCalculationType_FEE)
        strText = Report(SAP2009Outputs.sapOutputType.FEEOnly, objData, objFEE)
        AssertRow(strText, "Fabric Energy Efficiency", Shown(objFEE.dblField109), "(109)")
        Assert.DoesNotContain("9a. Energy Requirements", strText)
        Dim objRHI As SAP2009Calculations.SAP2009XMLresults = Calculated(House(), SAP2009Calculations.sapCalculationType.sapCalculationType_RHI)
        strText = Report(SAP2009Outputs.sapOutputType.HeatDemandOnly, objData, objRHI)
        AssertRow(strText, "Space Heating Demand", Shown(objRHI.dblField98, 0), "(98)")
        AssertRow(strText, "Water Heating Demand", Shown(objRHI.dblField64, 0), "(64)")
        Assert.DoesNotContain("9a. Energy Requirements", strText)

        ' With the improvements applied: the house with all its lights low energy.
        Dim objImproved As SAP2009Calculations.SAP2009Data = House()
        Dim objIM As SAP2009Calculations.SAP2009Improvements = Nothing
        Dim objImprovedResults As New SAP2009Calculations.SAP2009XMLresults
        Call New SAP2009Outputs().CalculateImprovementMeasures(House(), objImproved, objImprovedResults, objIM, Nothing, New SAP2009Calculations.SAP2009XMLresults)
        AssertRow(Report(SAP2009Outputs.sapOutputType.CalcPlusImprove, objImproved, objImprovedResults), "SAP Rating", CStr(objIM.Potential_SAPrating), "(258)")
        AssertRow(Report(SAP2009Outputs.sapOutputType.EnergyRatingsPlusImprove, objImproved, objImprovedResults), "Total Energy Cost", Shown(objImprovedResults.dblField255), "(255)")
    End Sub

    <Fact>
    Public Sub CommunityHeatingReportShowsTheScheme()
        ' The worksheet tests' flat on a community scheme of CHP (35 %, heat 55 %, electricity 25 %)
        ' and gas boilers (90 %), charged by the heat used, with hot water from the scheme.
        Dim objData As SAP2009Calculations.SAP2009Data = WorksheetTests.Flat(objCalc)
        With objData
            .PrimaryHeatingType = "Community scheme" : .PrimaryHeatingGroup = 3 : .HeatingCodePrimary = 0 : .SecondaryHeatingType = "None"
            .CommunityHeatingSource1 = "CHP" : .CommunityHeatingFuel1 = "Gas" : .CommunityHeatingFraction1 = 0.35 : .CommunityHeatingEfficiency1 = 55 : .CHPElectricalEfficiency1 = 25
            .CommunityHeatingSource2 = "Boilers" : .CommunityHeatingFuel2 = "Gas" : .CommunityHeatingFraction2 = 0.65 : .CommunityHeatingEfficiency2 = 90
            .CommunityHeatingSource3 = "None" : .CommunityHeatingControlType = "Charging system linked to use of community heating, programmer and TRVs"
            .MainsDistributionType = "Unknown" : .HotWaterHeatingType = "From community scheme" : .ElectricityTariff = "Standard"
        End With
        Dim objResults As SAP2009Calculations.SAP2009XMLresults = Calculated(objData, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP)
        Dim strText As String = Report(SAP2009Outputs.sapOutputType.EnergyRatingsSummary, objData, objResults)
        AssertRow(strText, "Space Heat from CHP", Shown(objResults.dblField307a), "(307a)")
        AssertRow(strText, "Total Energy Cost", Shown(objResults.dblField355), "(355)")
        AssertRow(strText, "Total CO2 Associated with Community Systems", Shown(objResults.dblField373), "(373)")
        AssertRow(strText, "Total CO2 kg/Year", Shown(objResults.dblField383), "(383)")
    End Sub

    <Fact>
    Public Sub SummaryComparesTheDwellingWithItsImprovements()
        Dim objData As SAP2009Calculations.SAP2009Data = House()
        Calculated(objData, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP)
        Dim objRun As SAP2009Calculations.SAP2009Data = House()
        objData.FEErating = Calculated(objRun, SAP2009Calculations.sapCalculationType.sapCalculationType_FEE).dblField109
        objRun = House()
        Calculated(objRun, SAP2009Calculations.sapCalculationType.sapCalculationType_DER)
        objData.DERrating = objRun.DERrating
        Dim objImproved As SAP2009Calculations.SAP2009Data = House()
        objImproved.PercentLowEnergyLights = 100
        Calculated(objImproved, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP)

        Dim strText As String = Report(SAP2009Outputs.sapOutputType.Summary, objData, Nothing, objDataImproved:=objImproved)
        AssertRow(strText, "Fabric Energy Efficiency", Shown(objData.FEErating))
        AssertRow(strText, "Dwelling CO2 Emission Rate (DER)", CStr(objData.DERrating))
        AssertRow(strText, "Energy Ratings" & vbLf & "SAP Value", Shown(objData.SAPValue), "SAP Rating", "79", "SAP Band", "C")
        AssertRow(strText, "Energy Ratings (with Improvements Applied)" & vbLf & "SAP Value", Shown(objImproved.SAPValue), "SAP Rating", CStr(objImproved.SAPrating))
        Assert.True(objImproved.SAPValue > objData.SAPValue)
    End Sub

    <Fact>
    Public Sub RegulationsCheckListTestsTheDesign()
        Dim objData As SAP2009Calculations.SAP2009Data = House()
        ' A tested air permeability at the maximum of 10 complies.
        objData.PressureTestValue = 10
        Dim objDER As SAP2009Calculations.SAP2009XMLresults = Calculated(objData, SAP2009Calculations.sapCalculationType.sapCalculationType_DER)
        Dim objRun As SAP2009Calculations.SAP2009Data = House()
        objData.TERRating = Calculated(objRun, SAP2009Calculations.sapCalculationType.sapCalculationType_TER).TERRating

        Dim strText As String = Report(SAP2009Outputs.sapOutputType.BRegCheckList, objData, objDER, objDER)
        AssertRow(strText, "Target Carbon Dioxide Emission Rate (TER)", objData.TERRating & " kg/m²")
        AssertRow(strText, "Dwelling Carbon Dioxide Emission Rate (DER)", objData.DERrating & " kg/m²", If(objData.DERrating <= objData.TERRating, "Yes", "No"))
        AssertRow(strText, "External Walls", "0.3 (max 0.3)", "0.3 (max 0.7)", "Yes")
        AssertRow(strText, "Percentage of Fixed Lights with Low Energy Fittings", "50%")
        AssertRow(strText, "Overheating Risk (East Pennines)", objData.ITBand, "Yes")
        AssertRow(strText, "Maximum Permitted", "10", "Yes")
    End Sub

    <Fact>
    Public Sub OverheatingAssessmentShowsTheSummerGains()
        Dim objData As SAP2009Calculations.SAP2009Data = House()
        Dim objDER As SAP2009Calculations.SAP2009XMLresults = Calculated(objData, SAP2009Calculations.sapCalculationType.sapCalculationType_DER)
        Dim strText As String = Report(SAP2009Outputs.sapOutputType.Overheating, objData, objDER)
        ' (P1) 0.33 x 4 x 250 = 330; the July gains of the south window 0.9 x 10 x 104 x 0.63 x 0.7 x 0.72.
        AssertRow(strText, "Summer Ventilation Heat Loss", "330", "(P1)")
        AssertRow(strText, "South", "0.9", "10", "104", "0.63", "0.7", "0.72", Shown(objDER.aGSummerSolar(0), 0), "(P3)")
        AssertRow(strText, "Solar Gains (W)", Shown(objDER.aP3(0), 0), Shown(objDER.aP3(1), 0), Shown(objDER.aP3(2), 0), "(P3)")
        AssertRow(strText, "Overall Likelihood of High Internal Temperature", objDER.ITBand)
    End Sub

    <Fact>
    Public Sub ZeroCarbonHomeCertificateShowsTheNetEmissions()
        Dim objData As SAP2009Calculations.SAP2009Data = House()
        Dim objDER As SAP2009Calculations.SAP2009XMLresults = Calculated(objData, SAP2009Calculations.sapCalculationType.sapCalculationType_DER)
        Dim strText As String = Report(SAP2009Outputs.sapOutputType.ZCHCertificate, objData, objDER)
        AssertRow(strText, "Dwelling CO2 Emission Rate (DER)", Shown(objDER.DERValue), "(ZC1)")
        AssertRow(strText, "Additional Electricity Generation (kWh/m²)", "40", "(ZC6)")
        AssertRow(strText, "Net CO2 Emissions", Shown(objDER.ZC8), "(ZC8)")
        ' The house's heat loss parameter is above 0.8 and its DER above zero.
        AssertRow(strText, "Heat Loss Parameter (HLP)", Shown(objDER.dblField40), "0.8", "No")
        AssertRow(strText, "Zero Carbon Home", "No")

        objData = House()
        objData.ZCpresent = False
        objDER = Calculated(objData, SAP2009Calculations.sapCalculationType.sapCalculationType_DER)
        AssertRow(Report(SAP2009Outputs.sapOutputType.ZCHCertificate, objData, objDER), "Zero Carbon Home", "Not Assessed")
    End Sub

    <Fact>
    Public Sub ImprovementMeasuresListTheRecommendations()
        Dim objImproved As SAP2009Calculations.SAP2009Data = House()
        Dim objIM As SAP2009Calculations.SAP2009Improvements = Nothing
        Call New SAP2009Outputs().CalculateImprovementMeasures(House(), objImproved, New SAP2009Calculations.SAP2009XMLresults, objIM, Nothing, New SAP2009Calculations.SAP2009XMLresults)
        Dim strText As String = Report(SAP2009Outputs.sapOutputType.Improvements, House(), Nothing, objIM:=objIM)
        AssertRow(strText, "E. Low energy lighting for all fixed outlets", "Recommended", If(objIM.E_IndicativeCost, ""), CStr(objIM.E_CostSaving), CStr(objIM.E_SAPchange), CStr(objIM.E_EIchange))
        AssertRow(strText, "Potential SAP Rating", CStr(objIM.Potential_SAPrating))
        AssertRow(strText, "Enhanced EI Rating", CStr(objIM.Enhanced_EIrating))
    End Sub

    <Fact>
    Public Sub ReducedInputDataReportsShowTheSurvey()
        RateSurvey(objConversion.House())
        For Each intType As SAP2009Outputs.sapOutputType In {SAP2009Outputs.sapOutputType.inputRDSAP, SAP2009Outputs.sapOutputType.inputRDSAPApplied}
            Dim strText As String = Report(intType, objSurveyData, objSurveyResults, objRdData:=objSurvey, fRdSAP:=True)
            Assert.Contains("Reduced Input Data" & If(intType = SAP2009Outputs.sapOutputType.inputRDSAPApplied, " with Improvements Applied", ""), strText)
            AssertRow(strText, "Region", "Thames")
            AssertRow(strText, "Ground", "45", "2.5", "18")
            AssertRow(strText, "Construction Type", "Pitched (Slates or Tiles)")
            AssertRow(strText, "Insulation Thickness", "100mm")
            AssertRow(strText, "Heating Type", "Gas boilers Pre 1998, balanced or open flue")
        Next
    End Sub

    <Fact>
    Public Sub EPCDataReportShowsTheCertificateFigures()
        RateSurvey(objConversion.House())
        Dim strText As String = Report(SAP2009Outputs.sapOutputType.EPCData, objSurveyData, objSurveyResults, objIM:=objSurveyIM, objRdData:=objSurvey, fRdSAP:=True)
        AssertRow(strText, "Energy Efficiency Rating", CStr(objSurveyIM.Current_SAPrating), CStr(objSurveyIM.Potential_SAPrating))
        Assert.Equal(objSurvey.SAPrating, objSurveyIM.Current_SAPrating)
        AssertRow(strText, "Energy use", CStr(objEnergyUse.Current_EnergyUse), CStr(objEnergyUse.Potential_EnergyUse))
        AssertRow(strText, "Walls" & vbLf & objBanding._RdWallsName(0), objBanding.RdWallsDescription(0), CStr(objBanding.RdWallsCostRating(0)), CStr(objBanding.RdWallsCO2Rating(0)))
        AssertRow(strText, "Space heating (kWh per year)", CStr(objHeatDemand.RHISpaceHeating), CStr(objHeatDemand.RHISpaceHeating_LoftOnly), CStr(objHeatDemand.RHISpaceHeating_CavityOnly))
    End Sub

    <Fact>
    Public Sub ImprovementMeasuresReportsOfASurveyListTheirMeasures()
        ' Two writers, one with the measures of England, Wales and Scotland, one with those of
        ' Northern Ireland in its own groups.
        RateSurvey(objConversion.House())
        For Each intType As SAP2009Outputs.sapOutputType In {SAP2009Outputs.sapOutputType.Improvements2RDSAP, SAP2009Outputs.sapOutputType.Improvements2RDSAPNI}
            Dim strText As String = Report(intType, objSurveyData, objSurveyResults, objIM:=objSurveyIM, objRdData:=objSurvey, fRdSAP:=True)
            AssertRow(strText, "Current SAP Rating", CStr(objSurvey.SAPrating))
            AssertRow(strText, "E. Low energy lighting for all fixed outlets", "Recommended", If(objSurveyIM.E_IndicativeCost, ""), CStr(objSurveyIM.E_CostSaving), CStr(objSurveyIM.E_SAPchange))
            AssertRow(strText, "Potential SAP Rating", CStr(objSurveyIM.Potential_SAPrating))
            Assert.Contains(If(intType = SAP2009Outputs.sapOutputType.Improvements2RDSAP, "Z3. Replace Heating with Micro CHP", "Higher Cost Measures"), strText)
        Next
    End Sub

    <Fact>
    Public Sub BoilerDetailsReportShowsTheSurveyedBoiler()
        ImportProducts()
        Dim objRdData As SAP2009Calculations.RdSAP2009Data = objConversion.House()
        objRdData.BoilerSelect = SAP2009Calculations.BOILER_SOURCE_DATABASE_GAS : objRdData.BoilerCode = 10001
        RateSurvey(objRdData)
        ' The worksheet took the boiler's SAP 2009 winter efficiency from the product tables.
        Assert.Equal(89.9, objSurveyResults.dblField206, 6)
        Dim strText As String = Report(SAP2009Outputs.sapOutputType.BoilerDetailsRDSAP, objSurveyData, objSurveyResults, objRdData:=objSurvey, fRdSAP:=True)
        AssertRow(strText, "Manufacturer", "Acme Heating Ltd")
        AssertRow(strText, "Internet", "www.acme-heating.example")
        AssertRow(strText, "Product Index Number", "010001")
        AssertRow(strText, "Model Name", "Condens 24c")
        AssertRow(strText, "SAP 2009 Winter Seasonal Efficiency (%)", "89.9")
    End Sub

    <Fact>
    Public Sub HeatRecoveryReportsShowTheProducts()
        ' The worksheet tests' house with the sample combi boiler, its flue gas heat recovery and a
        ' waste water heat recovery system on the shower over the bath.
        ImportProducts()
        Dim objData As SAP2009Calculations.SAP2009Data = House()
        objData.BoilerSelect = SAP2009Calculations.BOILER_SOURCE_DATABASE_GAS : objData.BoilerCode = 10001
        objData.FGHRSPresent1 = True : objData.FGHRSCode1 = 80001
        objData.WWHRSPresent1 = True : objData.WWHRSCode1 = 70001 : objData.WWHRSShowersBath1 = 1 : objData.WWHRSRooms = 1
        Dim objResults As SAP2009Calculations.SAP2009XMLresults = Calculated(objData, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP)
        Assert.True(objResults.aWWHRSsavings.Sum() < 0)
        ' Appendix G, the FGHRS with its heat store: in July, with no space heating, the equation of
        ' 0 kWh saves 0.9 ln Q + 0.08 Q - 4 at the hot water demand Q = (45) less the WWHRS saving;
        ' in April (98) x (204) = 461.7 kWh lies between the equations of 400 and 600 kWh, whose
        ' constants -6 and -7 give -4 - 461.7 / 200.
        Dim dblQ As Double = objResults.aField45(6) + objResults.aWWHRSsavings(6)
        Assert.Equal(-(0.9 * Math.Log(dblQ) + 0.08 * dblQ - 4), objResults.aFGHRSsavings(6), 6)
        dblQ = objResults.aField45(3) + objResults.aWWHRSsavings(3)
        Assert.Equal(-(0.9 * Math.Log(dblQ) + 0.08 * dblQ - 4 - objResults.aField98(3) * objResults.dblField204 / 200), objResults.aFGHRSsavings(3), 4)

        Dim strText As String = Report(SAP2009Outputs.sapOutputType.FGHRSDetailsRDSAP, objData, objResults)
        AssertRow(strText, "Manufacturer", "Acme Heating Ltd")
        AssertRow(strText, "Model Name", "Recoup 1")
        AssertRow(strText, "Coefficient A (Instantaneous Combi Boiler)", "1.2")
        strText = Report(SAP2009Outputs.sapOutputType.WWHRSDetailsRDSAP, objData, objResults)
        AssertRow(strText, "Manufacturer", "Drain Heat Ltd")
        AssertRow(strText, "Model Name", "Showersave 1")
        AssertRow(strText, "Mixer Shower Efficiency (%)", "58.2")

        ' The generic FGHRS that the improvement measures install saves hot water energy too.
        objData.FGHRSCode1 = 694001 : objData._FGHRSIllustrative1 = True
        Assert.True(Calculated(objData, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP).aFGHRSsavings.Sum() < 0)
    End Sub

End Class
