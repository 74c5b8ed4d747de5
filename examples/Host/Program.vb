Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports RdSAP2009_991

''' <summary>
''' The library's example host: it does the assessor application's part and no more. It writes the
''' registry settings the library reads, then reads one property from the host tables (Project,
''' Energy with its envelopes and openings, or the RdSAP survey in RdSAP1-3) through the library and
''' prints what it read; a SAP dwelling or an RdSAP survey is rated, its results saved to the host
''' tables and its PDF reports (a survey's certificate too) written into the output folder, and for
''' a SAP dwelling its DER, TER, FEE and heat demand are printed, for a survey its energy banding and
''' heat demand.
''' Usage: Host PropertyCode OutputFolder [SQLServer [SQLDatabase]]
''' The set-up jobs take a sample file in place of the property and folder: "Host products
''' pcdf2009.dat" updates the product tables, "Host definitions ExternalDefinitions.xml" imports
''' the External Definitions. The library asks its questions by message box.
''' </summary>
Module Program

    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: Host PropertyCode OutputFolder [SQLServer [SQLDatabase]]")
            Return 2
        End If
        Dim lngPropertyCode As Long = Val(args(0))
        Dim strOutputFolder As String = args(1)

        ' The installer's part: the library finds its server and catalog (ls<SQLDatabase>) here.
        Dim objKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\AldaVia")
        objKey.SetValue("SQLServer", If(args.Length > 2, args(2), "127.0.0.1,1433"))
        objKey.SetValue("SQLDatabase", If(args.Length > 3, args(3), "RdSAP2009"))
        objKey.Close()
        If args(0) = "products" OrElse args(0) = "definitions" Then Return RunSetUpJob(args(0), args(1))
        IO.Directory.CreateDirectory(strOutputFolder)

        ' Connection 1 serves the library's own look-ups, connection 2 the host's readers.
        Dim objCalc As New RdSAP2009Calculations
        Dim dr As SqlDataReader = Nothing
        Dim intResult As Integer = 0
        Dim strWhere As String = "PropertyCode = " & lngPropertyCode
        objCalc.sqlOpenConnection()
        objCalc.sqlOpenConnection2()

        If Not objCalc.sqlOpenDR(dr, "Project", Nothing, strWhere, Nothing, 0, 2) Then
            Console.Error.WriteLine("No property " & lngPropertyCode & " in Project")
            Return 1
        End If
        Dim objProject As SAP2009Calculations.SAP2009Project = objCalc.InitProjectData()
        objCalc.ReadProjectData(dr, objProject)
        objCalc.sqlCloseDR(dr)
        Console.WriteLine("Property {0}: {1}", objProject.PropertyCode, objProject.FullAddress)
        Console.WriteLine("Surveyed {0}", objProject.SurveyDate)

        If objCalc.sqlOpenDR(dr, "Energy", Nothing, strWhere, Nothing, 0, 2) Then
            Dim objEnergy As SAP2009Calculations.SAP2009Data = objCalc.InitEnergyData()
            objCalc.ReadEnergyData(dr, objEnergy)
            objCalc.sqlCloseDR(dr)
            ' The dwelling's key is the host's own; the reader leaves it.
            objEnergy.PropertyCode = lngPropertyCode
            objCalc.ReadEnergyData_Envelopes(lngPropertyCode, objEnergy)
            objCalc.ReadEnergyData_Openings(lngPropertyCode, objEnergy)
            Console.WriteLine("SAP dwelling: {0} {1}, {2}, {3} ({4})", objEnergy.DwellingType2, objEnergy.DwellingType1, objEnergy.YearOfConstruction, objEnergy.Region, objEnergy.ITRegion)
            Console.WriteLine("Main heating: {0}, {1}", objEnergy.PrimaryHeatingFuel, objEnergy.BoilerDescription)
            For Each objEnvelope As SAP2009Calculations.SAP2009Data_Envelopes In objEnergy.Envelopes
                Console.WriteLine("  envelope {0} '{1}' type {2}: {3} m2, U {4}", objEnvelope.EnvelopeCode, objEnvelope.Name, CInt(objEnvelope.EnvelopeTypeCode), objEnvelope.Area, objEnvelope.UValue)
            Next
            For Each objOpening As SAP2009Calculations.SAP2009Data_Openings In objEnergy.Openings
                Console.WriteLine("  opening {0} '{1}' in envelope {2}: {3} m2, U {4}, g {5}", objOpening.OpeningCode, objOpening.Name, objOpening.EnvelopeCode, objOpening.Area, objOpening.UValue, objOpening.GValue)
            Next
            CalculateAndSave(objCalc, objEnergy, strWhere, objProject, strOutputFolder)
        ElseIf objCalc.sqlCount("RdSAP1", strWhere) > 0 Then
            intResult = RateSurvey(objCalc, lngPropertyCode, strWhere, objProject, strOutputFolder)
        End If

        objCalc.sqlCloseConnection2()
        objCalc.sqlCloseConnection()
        Return intResult
    End Function

    ''' <summary>
    ''' Reads the RdSAP survey from RdSAP1, RdSAP2 and RdSAP3 (a reader each, open at once), rates
    ''' it with CalculateRDSAP2009, prints the rating and the main elements, and saves the survey
    ''' (with its results and derived values) and the calculation back with the Format* output.
    ''' It prints the element descriptions, the improvement measures kept and the heat demand,
    ''' which its reports and its lodgement file take as well.
    ''' </summary>
    Function RateSurvey(ByVal objCalc As RdSAP2009Calculations, ByVal lngPropertyCode As Long, ByVal strWhere As String,
                        ByVal objProject As SAP2009Calculations.SAP2009Project, ByVal strFolder As String) As Integer
        Dim objHost As New SAP2009sqlInterface
        Dim dr As SqlDataReader = Nothing
        Dim dr2 As SqlDataReader = Nothing
        Dim dr3 As SqlDataReader = Nothing
        Dim objSurvey As SAP2009Calculations.RdSAP2009Data = objCalc.InitReducedEnergyData()
        Dim objEnergy As SAP2009Calculations.SAP2009Data = Nothing
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults

        objHost.sqlOpenConnection()
        objHost.sqlOpenConnection2()
        objCalc.sqlOpenDR(dr, "RdSAP1", Nothing, strWhere, Nothing, 0, 2)
        objHost.sqlOpenDR(dr2, "RdSAP2", Nothing, strWhere, Nothing, 0, 1)
        objHost.sqlOpenDR(dr3, "RdSAP3", Nothing, strWhere, Nothing, 0, 2)
        objCalc.ReadReducedEnergyData(dr, dr2, dr3, objSurvey)
        objCalc.sqlCloseDR(dr) : objHost.sqlCloseDR(dr2) : objHost.sqlCloseDR(dr3)
        ' The survey's key is the host's own; the reader leaves it.
        objSurvey.PropertyCode = lngPropertyCode
        Console.WriteLine("RdSAP survey: {0} {1}, age band {2}, {3} ({4})", objSurvey.DwellingType2, objSurvey.DwellingType1, objSurvey.AgeBandMain, objSurvey.Region, objSurvey.Region2)
        Console.WriteLine("Main heating: {0}, {1}, {2}", objSurvey.PrimaryHeatingType2, objSurvey.PrimaryHeatingType3, objSurvey.PrimaryHeatingType4)

        If Not objCalc.CalculateRDSAP2009(objSurvey, objEnergy, objResults, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP, False, 0, Nothing, False, True) Then
            Console.Error.WriteLine("Not rated: {0} (survey field {1}, page {2})", objCalc.ErrorMessage, objCalc.ErrorFieldNameRDSAP, objCalc.ErrorPageIndexRDSAP)
            Return 1
        End If
        Console.WriteLine("Total floor area {0:0.00} m2; walls U {1}, roof U {2}, floor U {3}", objResults.dblField4, objSurvey.WallUValueMain, objSurvey.RoofUValueMain, objSurvey.GroundFloorUValue)
        Console.WriteLine("SAP rating {0} ({1}), environmental impact rating {2} ({3}), fuel costs {4:0.00} a year", objEnergy.SAPrating, objEnergy.SAPBand, objEnergy.EIRating, objEnergy.EIBand, objEnergy.EnergyCost)

        For intTable As Integer = 1 To 3
            objHost.sqlUpdate("RdSAP" & intTable, objCalc.FormatReducedEnergyFields(objSurvey, intTable), strWhere)
        Next
        objHost.sqlCloseConnection2()
        objHost.sqlCloseConnection()
        SaveResults(objCalc, objEnergy, objResults, strWhere)

        Dim objBanding As SAP2009Calculations.SAP2009EnergyBanding = Nothing
        Dim objHeatDemand As SAP2009Calculations.SAP2009HeatDemand = Nothing
        Dim objIM As SAP2009Calculations.SAP2009Improvements = Nothing
        Dim objUse As SAP2009Calculations.SAP2009EnergyUse = Nothing
        objCalc.RDCalculateEnergyBanding(objSurvey, objEnergy, objResults, objBanding)
        Console.WriteLine("Walls: {0} ({1}/5); roof: {2} ({3}/5); windows: {4} ({5}/5)", objBanding.RdWallsDescription(0), objBanding.RdWallsCostRating(0),
                          objBanding.RdRoofDescription(0), objBanding.RdRoofCostRating(0), objBanding.WindowsDescription, objBanding.WindowsCostRating)
        Console.WriteLine("Main heating: {0} ({1}/5); hot water: {2} ({3}/5)", objBanding.MHDescription, objBanding.MHCostRating, objBanding.HWDescription, objBanding.HWCostRating)
        RecommendImprovements(objCalc, objSurvey, strWhere, objIM, objUse)
        objCalc.RDCalculateHeatDemand(objSurvey, Nothing, Nothing, New SAP2009Calculations.SAP2009XMLresults, objIM, objHeatDemand)
        Console.WriteLine("Heat demand: space {0:0} kWh, water {1:0} kWh a year; saved by loft {2:0}, cavity {3:0}, solid wall insulation {4:0}", objHeatDemand.RHISpaceHeating,
                          objHeatDemand.RHIWaterHeating, objHeatDemand.RHISpaceHeating_LoftOnly, objHeatDemand.RHISpaceHeating_CavityOnly, objHeatDemand.RHISpaceHeating_SolidOnly)
        SaveReports(strFolder, {("ReducedInputData", SAP2009Outputs.sapOutputType.inputRDSAP), ("ExpandedData", SAP2009Outputs.sapOutputType.InputOnly),
                                ("EnergyRatings", SAP2009Outputs.sapOutputType.EnergyRatingsOnly), ("EPCData", SAP2009Outputs.sapOutputType.EPCData),
                                ("Improvements", SAP2009Outputs.sapOutputType.Improvements2RDSAP)}, objProject, objEnergy, objResults, objIM, objUse, objBanding, objHeatDemand, objSurvey, True)
        ' The lodgement file for the register of the survey's country, with the assessor's and scheme's details.
        Dim objUD As SAP2009General.UserDetails = objCalc.GetUserDetails()
        objCalc.SaveXMLRDSAP(IO.Path.Combine(strFolder, "lodgement.xml"), objProject, objEnergy, objResults, objBanding, objUse, objIM, objHeatDemand, objSurvey,
                             New SAP2009Outputs.SAP2009Recommendations(objIM, objSurvey), objCalc.GetSchemeDetails(objUD.CertificateNumber), objUD, "", New String() {})
        Console.WriteLine("Lodgement file {0}", IO.Path.Combine(strFolder, "lodgement.xml"))
        SaveCertificate(strFolder, objProject, objSurvey, objEnergy, objResults, objIM, objUse, objBanding, objHeatDemand)
        Return 0
    End Function

    ''' <summary>
    ''' Writes the survey's energy performance certificate (SaveEPC) into the output folder as
    ''' Certificate.pdf: with the assessor and scheme details the library holds, the related-party
    ''' disclosure as the rating worded it, the texts of the survey's addenda from the External
    ''' Definitions, and the report reference number of the property and survey date.
    ''' </summary>
    Sub SaveCertificate(ByVal strFolder As String, ByVal objProject As SAP2009Calculations.SAP2009Project, ByVal objSurvey As SAP2009Calculations.RdSAP2009Data,
                        ByVal objEnergy As SAP2009Calculations.SAP2009Data, ByVal objResults As SAP2009Calculations.SAP2009XMLresults,
                        ByVal objIM As SAP2009Calculations.SAP2009Improvements, ByVal objUse As SAP2009Calculations.SAP2009EnergyUse,
                        ByVal objBanding As SAP2009Calculations.SAP2009EnergyBanding, ByVal objHeatDemand As SAP2009Calculations.SAP2009HeatDemand)
        Dim objOutputs As New SAP2009Outputs
        Dim objUD As SAP2009General.UserDetails = objOutputs.GetUserDetails()
        Dim strRRN As String = RdSAP2009EPCHelper.ConstructRRN.Generate(objProject.UPRN, objSurvey.SurveyDate, RdSAP2009EPCHelper.ConstructRRN.ReportTypes.EnergyPerformanceCertificate)
        Dim aAddenda() As Long = {objSurvey.Addenda1, objSurvey.Addenda2, objSurvey.Addenda3, objSurvey.Addenda4, objSurvey.Addenda5,
                                  objSurvey.Addenda6, objSurvey.Addenda7, objSurvey.Addenda8, objSurvey.Addenda9, objSurvey.Addenda10}
        Dim lstAddenda As New List(Of String)
        Dim dr As SqlDataReader = Nothing
        objOutputs.sqlOpenConnection()
        If objOutputs.sqlOpenDR(dr, "991 RdSAP2009-ED_Addenda", Nothing, Nothing, "Code", 0, 1) Then
            Do
                If aAddenda.Contains(CLng(dr("Code"))) Then lstAddenda.Add(CStr(dr(If(objSurvey.WelshEPC, "WelshText", "EnglishText"))))
            Loop While dr.Read()
            objOutputs.sqlCloseDR(dr)
        End If
        objOutputs.sqlCloseConnection()

        Using objCertificate As IO.MemoryStream = objOutputs.SaveEPC(objHeatDemand, objIM, objUse, objBanding, New SAP2009Outputs.SAP2009Recommendations(objIM, objSurvey), objProject,
                                                                     objUD, objOutputs.GetSchemeDetails(objUD.CertificateNumber), objSurvey, objResults, objEnergy, lstAddenda.ToArray(), strRRN, objEnergy.RPD)
            IO.File.WriteAllBytes(IO.Path.Combine(strFolder, "Certificate.pdf"), objCertificate.ToArray())
        End Using
        Console.WriteLine("Certificate {0} in {1}: Certificate.pdf", strRRN, strFolder)
    End Sub

    ''' <summary>
    ''' The improvement measures of the survey (SAP 2009 Appendix T): prints those kept, with their
    ''' SAP gains, and the potential rating, and saves them to RdSAPImprovements.
    ''' </summary>
    Sub RecommendImprovements(ByVal objCalc As RdSAP2009Calculations, ByVal objSurvey As SAP2009Calculations.RdSAP2009Data, ByVal strWhere As String,
                              ByRef objIM As SAP2009Calculations.SAP2009Improvements, ByRef objEnergyUse As SAP2009Calculations.SAP2009EnergyUse)
        Dim objImproved As SAP2009Calculations.RdSAP2009Data = Nothing
        Dim objImprovedEnergy As SAP2009Calculations.SAP2009Data = Nothing
        Dim objImprovedResults As New SAP2009Calculations.SAP2009XMLresults

        If Not objCalc.RDCalculateImprovementMeasures(objSurvey, objImproved, objImprovedEnergy, objImprovedResults, objIM, objEnergyUse) Then Return
        For Each objMeasure As SAP2009Outputs.CalcRecommendations In New SAP2009Outputs.SAP2009Recommendations(objIM, objSurvey).Recommendations
            If objMeasure.Status = SAP2009Calculations.s_R Then
                Console.WriteLine("  {0,-2} improvement {1,2}: SAP +{2:0.00}, saves {3} a year", objMeasure.Letter, objMeasure.RecNumber, objMeasure.SAPchange, objMeasure.CostSaving)
            End If
        Next
        Console.WriteLine("Potential SAP rating {0} ({1}), environmental impact rating {2} ({3})", objIM.Potential_SAPrating, objIM.Potential_SAPband, objIM.Potential_EIrating, objIM.Potential_EIband)
        If Not objCalc.sqlIsConnectionOpen() Then objCalc.sqlOpenConnection()
        objCalc.sqlDelete("RdSAPImprovements", strWhere)
        objCalc.sqlAppend("RdSAPImprovements", objCalc.FormatReducedImprovementFieldNames(), objCalc.FormatReducedImprovementFieldValues(objIM))
    End Sub

    ''' <summary>
    ''' The SAP 2009 worksheet on the dwelling: prints its ratings, CO2 and fuel costs, saves the
    ''' dwelling with its results to the Energy and Calculations* tables, and writes its reports
    ''' with the improvement measures.
    ''' </summary>
    Sub CalculateAndSave(ByVal objCalc As SAP2009Outputs, ByVal objEnergy As SAP2009Calculations.SAP2009Data, ByVal strWhere As String,
                         ByVal objProject As SAP2009Calculations.SAP2009Project, ByVal strFolder As String)
        Dim objResults As New SAP2009Calculations.SAP2009XMLresults
        If Not objCalc.CalculateSAP2009(objEnergy, objResults, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP, True) Then
            Console.WriteLine("SAP calculation failed: {0}", objCalc.ErrorMessage)
            Return
        End If
        Console.WriteLine("SAP rating {0} ({1}), environmental impact rating {2} ({3})", objEnergy.SAPrating, objEnergy.SAPBand, objEnergy.EIRating, objEnergy.EIBand)
        Console.WriteLine("CO2 {0:0} kg a year; fuel costs {1:0.00} a year (heating {2:0.00}, hot water {3:0.00}, lighting {4:0.00})",
                          objEnergy.CO2EmissionsKG, objEnergy.EnergyCost, objResults.dblField240 + objResults.dblField241 + objResults.dblField242 + objResults.dblField340a,
                          objResults.dblField245 + objResults.dblField246 + objResults.dblField247 + objResults.dblField342a, objResults.dblField250 + objResults.dblField350)

        objCalc.sqlUpdate("Energy", objCalc.FormatEnergyFields(objEnergy), strWhere)
        SaveResults(objCalc, objEnergy, objResults, strWhere)
        CalculateCompliance(objCalc, objEnergy, objResults)

        Dim objIM As SAP2009Calculations.SAP2009Improvements = Nothing
        Dim objImproved As SAP2009Calculations.SAP2009Data = objEnergy
        objCalc.CalculateImprovementMeasures(objEnergy, objImproved, New SAP2009Calculations.SAP2009XMLresults, objIM, Nothing, New SAP2009Calculations.SAP2009XMLresults)
        SaveReports(strFolder, {("InputData", SAP2009Outputs.sapOutputType.InputOnly), ("EnergyRatings", SAP2009Outputs.sapOutputType.EnergyRatingsOnly),
                                ("Costs", SAP2009Outputs.sapOutputType.EnergyRatingsSummary), ("Improvements", SAP2009Outputs.sapOutputType.Improvements)},
                    objProject, objEnergy, objResults, objIM)
    End Sub

    ''' <summary>
    ''' Writes reports of the property with SAP2009Outputs.Save into the output folder, one PDF a
    ''' report under the name given, and prints their names. A survey's reports take its RdSAP data.
    ''' </summary>
    Sub SaveReports(ByVal strFolder As String, ByVal aReports() As (strName As String, intType As SAP2009Outputs.sapOutputType),
                    ByVal objProject As SAP2009Calculations.SAP2009Project, ByVal objEnergy As SAP2009Calculations.SAP2009Data,
                    ByVal objResults As SAP2009Calculations.SAP2009XMLresults, ByVal objIM As SAP2009Calculations.SAP2009Improvements,
                    Optional ByVal objUse As SAP2009Calculations.SAP2009EnergyUse = Nothing, Optional ByVal objBanding As SAP2009Calculations.SAP2009EnergyBanding = Nothing,
                    Optional ByVal objHeatDemand As SAP2009Calculations.SAP2009HeatDemand = Nothing, Optional ByVal objSurvey As SAP2009Calculations.RdSAP2009Data = Nothing, Optional ByVal fRdSAP As Boolean = False)
        For Each objReport In aReports
            Call New SAP2009Outputs().Save(IO.Path.Combine(strFolder, objReport.strName & ".pdf"), objReport.intType, objProject, objEnergy, objResults, objResults,
                                           objEnergy, objIM, objUse, objBanding, objHeatDemand, objSurvey, fRdSAP)
        Next
        Console.WriteLine("Reports in {0}: {1}", strFolder, String.Join(", ", aReports.Select(Function(objReport) objReport.strName & ".pdf")))
    End Sub

    ''' <summary>
    ''' The calculation of the property into the host's results tables, replacing any earlier one.
    ''' </summary>
    Sub SaveResults(ByVal objCalc As SAP2009Calculations, ByVal objEnergy As SAP2009Calculations.SAP2009Data,
                    ByVal objResults As SAP2009Calculations.SAP2009XMLresults, ByVal strWhere As String)
        For Each strTable As String In {"CalculationsBoth", "CalculationsIndividual", "CalculationsCommunity", "CalculationsBothMonthly"}
            objCalc.sqlDelete(strTable, strWhere)
        Next
        objCalc.sqlAppend("CalculationsBoth", objCalc.FormatAppend1_CalculationsBoth(), objCalc.FormatAppend2_CalculationsBoth(objResults))
        If objCalc.IsMH_Community(objEnergy.PrimaryHeatingType) Then
            objCalc.sqlAppend("CalculationsCommunity", objCalc.FormatAppend1_CalculationsCommunity(), objCalc.FormatAppend2_CalculationsCommunity(objResults))
        Else
            objCalc.sqlAppend("CalculationsIndividual", objCalc.FormatAppend1_CalculationsIndividual(), objCalc.FormatAppend2_CalculationsIndividual(objResults))
        End If
        For intMonth As Integer = 0 To 11
            objCalc.sqlAppend("CalculationsBothMonthly", objCalc.FormatAppend1_CalculationsBothMonthly(), objCalc.FormatAppend2_CalculationsBothMonthly(objResults, intMonth))
        Next
    End Sub

    ''' <summary>
    ''' The compliance and heat demand variants, each on its own copy of the rated dwelling: the
    ''' TER and FEE start from the SAP results (the reference dwelling and the fans take its floor
    ''' area), the DER then checks the Code level against that TER; prints DER, TER, FEE and the
    ''' RHI heat demand.
    ''' </summary>
    Sub CalculateCompliance(ByVal objCalc As SAP2009Calculations, ByVal objEnergy As SAP2009Calculations.SAP2009Data, ByVal objResults As SAP2009Calculations.SAP2009XMLresults)
        Dim objTER As SAP2009Calculations.SAP2009Data = objEnergy, objDER As SAP2009Calculations.SAP2009Data = objEnergy
        Dim objFEE As SAP2009Calculations.SAP2009Data = objEnergy, objRHI As SAP2009Calculations.SAP2009Data = objEnergy
        Dim resTER As SAP2009Calculations.SAP2009XMLresults = objResults, resFEE As SAP2009Calculations.SAP2009XMLresults = objResults
        Dim resDER As New SAP2009Calculations.SAP2009XMLresults, resRHI As New SAP2009Calculations.SAP2009XMLresults
        If Not (objCalc.CalculateTER2009(objTER, resTER) And objCalc.CalculateFEE2009(objFEE, resFEE) And objCalc.CalculateRHI2009(objRHI, resRHI)) Then
            Console.WriteLine("Compliance calculation failed: {0}", objCalc.ErrorMessage)
            Return
        End If
        objDER.TERValue = objTER.TERValue
        objDER.TERRating = objTER.TERRating
        If Not objCalc.CalculateDER2009(objDER, resDER) Then
            Console.WriteLine("DER calculation failed: {0}", objCalc.ErrorMessage)
            Return
        End If
        Console.WriteLine("DER {0:0.00} kg/m2, TER {1:0.00} kg/m2: {2}; Code level {3}; FEE {4:0.0} kWh/m2",
                          objDER.DERrating, objTER.TERRating, If(objDER.DERrating <= objTER.TERRating, "meets the target", "misses the target"), objDER.CSH, objFEE.FEErating)
        Console.WriteLine("Heat demand (RHI): space heating {0:0} kWh, water heating {1:0} kWh a year", objRHI.RHISpaceHeating, objRHI.RHIWaterHeating)
    End Sub

    ''' <summary>
    ''' Puts the sample file where the library looks for it, runs the job and prints the versions
    ''' the database now holds.
    ''' </summary>
    Function RunSetUpJob(ByVal strJob As String, ByVal strSampleFile As String) As Integer
        Dim objCalc As New SAP2009Calculations
        Dim fOK As Boolean
        If strJob = "products" Then
            IO.File.Copy(strSampleFile, objCalc.GetApplicationPath() & "auto_pcdf2009.dat", True)
            fOK = objCalc.UpdateProductTables()
        Else
            ' Under Mono the library's fixed path c:\RdSAP2009_991\... lies under the working folder.
            IO.Directory.CreateDirectory("c:/RdSAP2009_991/ProductDatabaseAndExternalDefinitions")
            IO.File.Copy(strSampleFile, "c:\RdSAP2009_991\ProductDatabaseAndExternalDefinitions\ExternalDefinitions_3-9c.xml", True)
            fOK = objCalc.ImportExternalDefinitions()
        End If
        objCalc.sqlOpenConnection()
        Console.WriteLine("Product database {0}, External Definitions {1}", objCalc.GetCurrentProductDatabaseVersion(), objCalc.GetCurrentEDVersion())
        objCalc.sqlCloseConnection()
        Return If(fOK, 0, 1)
    End Function

End Module
