Imports System.IO
Imports System.Xml
Imports Xunit

''' <summary>
''' The lodgement file of an RdSAP assessment written by SaveXMLRDSAP for the register of
''' each country, from the survey rated by CalculateRDSAP2009, its banding, improvements (with
''' their energy use), heat demand and recommendation list, and the assessor's and scheme's
''' details; then the error paths the writer checks. A correct run shows no message box.
''' </summary>
<Collection("Database")>
Public Class LodgementTests

    Private ReadOnly objCalc As New RdSAP2009Calculations
    Private ReadOnly objImprovementTests As ImprovementTests

    ''' <summary>The product tables from the sample file, as the improvement tests fill them.</summary>
    Public Sub New(ByVal objDatabase As DatabaseFixture)
        objImprovementTests = New ImprovementTests(objDatabase)
    End Sub

    ''' <summary>
    ''' The improvement tests' 1930s house in the region, surveyed on 15/03/2012 for a marketed
    ''' sale, with the answers the lodgement file codes: natural ventilation, no conservatory,
    ''' internal dimensions, and no insulation thickness for its as built walls and floor.
    ''' </summary>
    Private Function House(ByVal strRegion As String, ByVal strClimateRegion As String) As SAP2009Calculations.RdSAP2009Data
        Dim re As SAP2009Calculations.RdSAP2009Data = objImprovementTests.OldHouse()
        re.Region = strRegion : re.Region2 = strClimateRegion
        re.SurveyDate = "15/03/2012" : re.TransactionType = "Marketed Sale"
        re.VentilationType = "Natural" : re.ConservatoryType = "No Conservatory" : re.DimensionType = "Internal"
        re.WallInsulationThicknessMain = SAP2009Calculations.s_NA : re.GroundFloorInsulationThickness = SAP2009Calculations.s_NA
        Return re
    End Function

    Private Function Project() As SAP2009Calculations.SAP2009Project
        Dim objProject As SAP2009Calculations.SAP2009Project = objCalc.InitProjectData()
        objProject.UPRN = "100023336956"
        objProject.Address1 = "12 Acacia Avenue" : objProject.Town = "Fallowham" : objProject.County = "Northshire" : objProject.PostCode = "ND14 2AB"
        Return objProject
    End Function

    ''' <summary>
    ''' Rates the survey, bands it, tries its improvements and its heat demand, lists its
    ''' recommendations and writes its lodgement file, as the host does, and reads the file back.
    ''' strRegion, when given, is the region the writer is then handed in place of the survey's.
    ''' </summary>
    Private Function Lodged(ByVal re As SAP2009Calculations.RdSAP2009Data, ByRef objResults As SAP2009Calculations.SAP2009XMLresults,
                            Optional ByVal strRegion As String = Nothing) As XmlDocument
        Dim objData As SAP2009Calculations.SAP2009Data = Nothing
        Dim objBanding As New SAP2009Calculations.SAP2009EnergyBanding
        Dim objIM As New SAP2009Calculations.SAP2009Improvements
        Dim objEnergyUse As New SAP2009Calculations.SAP2009EnergyUse
        Dim objDemand As New SAP2009Calculations.SAP2009HeatDemand
        Dim objUD As SAP2009General.UserDetails = objCalc.GetUserDetails()
        Dim strFileName As String = Path.Combine(Path.GetTempPath(), "lodgement" & re.PropertyCode & ".xml")
        Dim objDocument As New XmlDocument
        Using objAnswerer As New MessageBoxAnswerer
            Assert.True(objCalc.CalculateRDSAP2009(re, objData, objResults, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP, False, 0, Nothing, False, True))
            objCalc.RDCalculateEnergyBanding(re, objData, objResults, objBanding)
            Assert.True(objCalc.RDCalculateImprovementMeasures(re, Nothing, Nothing, Nothing, objIM, objEnergyUse))
            Assert.True(objCalc.RDCalculateHeatDemand(re, Nothing, Nothing, Nothing, New SAP2009Calculations.SAP2009Improvements, objDemand))
            Dim objRec As New SAP2009Outputs.SAP2009Recommendations(objIM, re)
            If strRegion IsNot Nothing Then re.Region = strRegion : objData.Region = strRegion
            objCalc.SaveXMLRDSAP(strFileName, Project(), objData, objResults, objBanding, objEnergyUse, objIM, objDemand, re,
                                 objRec, objCalc.GetSchemeDetails(objUD.CertificateNumber), objUD, "", New String() {})
            Assert.Equal(0, objAnswerer.Answered)
        End Using
        objDocument.Load(strFileName)
        Return objDocument
    End Function

    ''' <summary>The text of the first element on that path of local names, whatever its namespace.</summary>
    Private Shared Function Value(ByVal objDocument As XmlDocument, ByVal ParamArray astrNames() As String) As String
        Return objDocument.SelectSingleNode("//" & String.Join("/", astrNames.Select(Function(strName) "*[local-name()='" & strName & "']"))).InnerText
    End Function

    ''' <summary>
    ''' The file of a survey in the region: the register's root and namespace, the country code,
    ''' the address, the rating of the calculation, the report reference number of the survey and
    ''' the improvement of that letter with its category.
    ''' </summary>
    Private Sub AssertLodged(ByVal strRegion As String, ByVal strClimateRegion As String, ByVal strNamespace As String, ByVal strCountryCode As String,
                             ByVal strLetter As String, ByVal strCategory As String)
        Dim re As SAP2009Calculations.RdSAP2009Data = House(strRegion, strClimateRegion)
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objDocument As XmlDocument = Lodged(re, objResults)

        Assert.Equal("ConditionReportCreateRequest_1", objDocument.DocumentElement.LocalName)
        Assert.Equal(strNamespace, objDocument.DocumentElement.NamespaceURI)
        Assert.Equal(strCountryCode, Value(objDocument, "Country-Code"))
        Assert.Equal("12 Acacia Avenue", Value(objDocument, "Property", "Address", "Address-Line-1"))
        Assert.Equal("ND14 2AB", Value(objDocument, "Property", "Address", "Postcode"))
        Assert.Equal("100023336956", Value(objDocument, "Property", "UPRN"))
        Assert.Equal(CStr(objResults.SAPrating), Value(objDocument, "Energy-Rating-Current"))
        Assert.Equal(RdSAP2009EPCHelper.ConstructRRN.Generate("100023336956", "15/03/2012", RdSAP2009EPCHelper.ConstructRRN.ReportTypes.EnergyPerformanceCertificate),
                     Value(objDocument, "RRN"))
        Assert.Equal("2012-03-15", Value(objDocument, "Inspection-Date"))
        Assert.Equal(strCategory, objDocument.SelectSingleNode("//*[local-name()='Improvement'][*[local-name()='Improvement-Type']='" & strLetter & "']/*[local-name()='Improvement-Category']").InnerText)
    End Sub

    <Fact>
    Public Sub EnglandAndWales()
        ' The micro-CHP alternative is lodged among the alternative improvements, category 3.
        AssertLodged("England and Wales", "Thames", "http://www.epcregister.com", "EAW", "Z3", "3")

        ' An alternative wall of known U-value lodges it once.
        Dim re As SAP2009Calculations.RdSAP2009Data = House("England and Wales", "Thames")
        re.WallConstructionAlt = "Solid Brick" : re.WallInsulationAlt = "As Built" : re.WallAreaAlt = 10 : re.WallUValueKnownAlt = True : re.WallUValueAlt = 1.5
        Assert.Equal(1, Lodged(re, New SAP2009Calculations.SAP2009XMLresults).SelectNodes("//*[local-name()='SAP-Alternative-Wall']/*[local-name()='Wall-U-Value']").Count)
    End Sub

    <Fact>
    Public Sub Scotland()
        AssertLodged("Scotland", "East Scotland", "http://www.est.org.uk/epc/lodgement", "SCT", "A", "1")
    End Sub

    <Fact>
    Public Sub NorthernIreland()
        ' Northern Ireland's higher cost measures are not cost effective, category 2.
        AssertLodged("Northern Ireland", "Northern Ireland", "http://www.epbniregister.com", "NIR", "W", "2")
    End Sub

    <Fact>
    Public Sub UnknownRegionOrTransactionIsRefused()
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        ' The recommendation list has no texts for a region outside the three registers.
        Assert.Equal("Could not determine recommendation language to use for 'Isle of Man'",
                     Assert.Throws(Of Exception)(Sub() Lodged(House("Isle of Man", "Thames"), objResults)).Message)
        ' The writer opens no register's root for it, and the first element after it fails.
        Assert.Throws(Of InvalidOperationException)(Sub() Lodged(House("England and Wales", "Thames"), objResults, "Isle of Man"))
        ' A transaction type the register does not know.
        Dim re As SAP2009Calculations.RdSAP2009Data = House("England and Wales", "Thames")
        re.TransactionType = "Auction"
        Assert.Equal("Invalid transactiontype ""Auction""", Assert.Throws(Of Exception)(Sub() Lodged(re, objResults)).Message)
    End Sub

End Class
