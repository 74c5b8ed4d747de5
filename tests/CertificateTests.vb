Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' The energy performance certificate of SaveEPC, made as the host makes it from an RdSAP
''' survey rated by CalculateRDSAP2009, with its element descriptions, improvement measures
''' (RDCalculateImprovementMeasures), heat demand and recommendations, the sample product file and
''' External Definitions loaded. The PDF is read back with pdftotext, and its chart taken out with
''' pdfimages (poppler-utils). A correct run shows no message box.
''' </summary>
<Collection("Database")>
Public Class CertificateTests

    Private ReadOnly objImprovements As ImprovementTests
    Private ReadOnly objCalc As New RdSAP2009Calculations
    Private ReadOnly strFile As String = Path.Combine(Path.GetTempPath(), "RdSAP2009991-certificate.pdf")

    Public Sub New(ByVal objDatabase As DatabaseFixture)
        objImprovements = New ImprovementTests(objDatabase)
        objImprovements.ImportExternalDefinitions()
    End Sub

    ''' <summary>
    ''' The certificate of the survey through SaveEPC, written to strFile; returns its text as
    ''' pdftotext lays it out, with the measures and their recommendations.
    ''' </summary>
    Private Function Certificate(ByVal re As SAP2009Calculations.RdSAP2009Data, ByRef IM As SAP2009Calculations.SAP2009Improvements,
                                 ByRef objRec As SAP2009Outputs.SAP2009Recommendations) As String
        Dim objData As SAP2009Calculations.SAP2009Data = Nothing
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        Dim objBanding As SAP2009Calculations.SAP2009EnergyBanding = Nothing
        Dim objHeatDemand As SAP2009Calculations.SAP2009HeatDemand = Nothing
        Dim objEnergyUse As New SAP2009Calculations.SAP2009EnergyUse
        Dim objOutputs As New SAP2009Outputs
        Dim objUD As SAP2009General.UserDetails = objOutputs.GetUserDetails()
        Dim objProject As New SAP2009Calculations.SAP2009Project With {.UPRN = "000000001201", .Address1 = "12 Acacia Avenue", .Town = "Reading", .PostCode = "RG1 2AB",
                                                                         .SurveyDate = "15/03/2012", .CertificateDate = "16/03/2012"}
        Using objAnswerer As New MessageBoxAnswerer
            Assert.True(objCalc.CalculateRDSAP2009(re, objData, objResults, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP, False, 0, Nothing, False, True))
            objCalc.RDCalculateEnergyBanding(re, objData, objResults, objBanding)
            Assert.True(objCalc.RDCalculateImprovementMeasures(re, Nothing, Nothing, New SAP2009Calculations.SAP2009XMLresults, IM, objEnergyUse))
            Assert.True(objCalc.RDCalculateHeatDemand(re, Nothing, Nothing, New SAP2009Calculations.SAP2009XMLresults, IM, objHeatDemand))
            objRec = New SAP2009Outputs.SAP2009Recommendations(IM, re)
            Using objStream As MemoryStream = objOutputs.SaveEPC(objHeatDemand, IM, objEnergyUse, objBanding, objRec, objProject, objUD, objOutputs.GetSchemeDetails(objUD.CertificateNumber),
                                                                 re, objResults, objData, {"The dwelling has a listed facade."}, "1201-0315-2012-0000-0001", "No related party")
                File.WriteAllBytes(strFile, objStream.ToArray())
            End Using
            Assert.Equal(0, objAnswerer.Answered)
        End Using
        Return Run("pdftotext", "-layout """ & strFile & """ -")
    End Function

    Private Shared Function Run(ByVal strProgram As String, ByVal strArguments As String) As String
        Dim objInfo As New ProcessStartInfo(strProgram, strArguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = System.Text.Encoding.UTF8}
        Using objProcess As Process = Process.Start(objInfo)
            Dim strOutput As String = objProcess.StandardOutput.ReadToEnd()
            objProcess.WaitForExit()
            Assert.Equal(0, objProcess.ExitCode)
            Return strOutput
        End Using
    End Function

    ''' <summary>
    ''' The certificate shows the address, the current and potential ratings, and each measure
    ''' recommended, numbered, with its title.
    ''' </summary>
    Private Shared Sub AssertCertificate(ByVal strText As String, ByVal IM As SAP2009Calculations.SAP2009Improvements, ByVal objRec As SAP2009Outputs.SAP2009Recommendations)
        Assert.Contains("12 Acacia Avenue", strText)
        Assert.Contains("RG1 2AB", strText)
        Assert.Contains("Current " & IM.Current_SAPrating & " " & IM.Current_SAPband, strText)
        Assert.Contains("Potential " & IM.Potential_SAPrating & " " & IM.Potential_SAPband, strText)
        Assert.Contains("Current " & IM.Current_EIrating & " " & IM.Current_EIband, strText)
        Assert.Contains("Potential " & IM.Potential_EIrating & " " & IM.Potential_EIband, strText)
        Dim aMeasures() As SAP2009Outputs.CalcRecommendations = objRec.GetCostMeasures(SAP2009Outputs.RecommendationCost.Normal)
        Assert.NotEmpty(aMeasures)
        For Each objMeasure As SAP2009Outputs.CalcRecommendations In aMeasures
            Assert.Contains(objMeasure.Counter & " " & objMeasure.RecTitle, strText)
        Next
        Assert.Contains("The dwelling has a listed facade.", strText)
    End Sub

    ''' <summary>
    ''' The certificate's chart, as pdfimages takes it out, has each rating's arrow at the height
    ''' that the chart routines' ScaleHeight gives it: the top of the arrow's column, below the
    ''' column headings, is its first pixel that is not white.
    ''' </summary>
    Private Sub AssertArrows(ByVal IM As SAP2009Calculations.SAP2009Improvements)
        Dim strImages As String = Path.Combine(Path.GetTempPath(), "RdSAP2009991-certificate")
        Run("pdfimages", "-png """ & strFile & """ """ & strImages & """")
        Dim objEPC As New RdSAP2009EPC(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Dim objScaleHeight As MethodInfo = GetType(RdSAP2009EPC).GetMethod("ScaleHeight", BindingFlags.NonPublic Or BindingFlags.Instance)
        Using objChart As New Bitmap(strImages & "-000.png")
            Assert.Equal(New Size(776, 340), objChart.Size)
            ' The current and potential energy efficiency arrows, then the environmental ones.
            Dim aArrows = {(251, IM.Current_SAPrating), (309, IM.Potential_SAPrating), (659, IM.Current_EIrating), (717, IM.Potential_EIrating)}
            For Each objArrow In aArrows
                Dim intY As Integer = 56
                Do While objChart.GetPixel(objArrow.Item1 + 50, intY).ToArgb() = Color.White.ToArgb()
                    intY += 1
                Loop
                Dim sngTop As Single = CSng(objScaleHeight.Invoke(objEPC, {objArrow.Item2}))
                Assert.InRange(intY, sngTop - 2, sngTop + 1)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub CertificateOfAHouseInEngland()
        Dim IM As SAP2009Calculations.SAP2009Improvements = Nothing
        Dim objRec As SAP2009Outputs.SAP2009Recommendations = Nothing
        Dim strText As String = Certificate(objImprovements.OldHouse(), IM, objRec)
        AssertCertificate(strText, IM, objRec)
        Assert.Contains("Semi-detached house", strText)
        Assert.Contains("Walls", strText)
        AssertArrows(IM)
    End Sub

    <Fact>
    Public Sub WelshCertificateOfAHouseInWales()
        Dim re As SAP2009Calculations.RdSAP2009Data = objImprovements.OldHouse()
        re.Region2 = "Wales" : re.WelshEPC = True
        Dim IM As SAP2009Calculations.SAP2009Improvements = Nothing
        Dim objRec As SAP2009Outputs.SAP2009Recommendations = Nothing
        Dim strText As String = Certificate(re, IM, objRec)
        AssertCertificate(strText, IM, objRec)
        Assert.Contains("Tŷ pâr", strText)
        Assert.Contains("Waliau", strText)
        AssertArrows(IM)
    End Sub

End Class
