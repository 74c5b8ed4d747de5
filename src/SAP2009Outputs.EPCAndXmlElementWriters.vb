' Writes the XML elements of an RdSAP energy performance certificate and starts building the
' report. SaveEPC passes every calculation object to RdSAP2009EPC and returns the MemoryStream
' that its GenerateReport produces. The private routines each write one repeating block onto an
' XmlWriter passed in with a prefix and namespace: an improvement, a thermal bridge, a special
' feature with monthly air change rates, a community heat source, or the wall addenda flags.
' WriteImprovementMeasure advances a sequence counter shared by reference with its caller, and
' WriteNT looks up fuel codes through connection, table and result fields declared outside the
' method. ShowWallAddenda and WriteWallAddenda test the same wall conditions, one to decide and
' one to write. Option Compare Text makes every string = and Select Case comparison in this file
' case-insensitive.
Option Compare Text

Imports System.Xml

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    ''' <summary>
    ''' Builds the certificate from the calculation, recommendation, project, user, scheme and RdSAP
    ''' input objects, plus the addenda texts, the report reference and the RPD text, and returns
    ''' the finished report as an in-memory stream.
    ''' </summary>
    Public Function SaveEPC(ByVal objRHI As SAP2009Calculations.SAP2009HeatDemand, ByVal objIM As SAP2009Calculations.SAP2009Improvements, ByVal objEnergyUse As SAP2009Calculations.SAP2009EnergyUse,
            ByVal objBanding As SAP2009Calculations.SAP2009EnergyBanding, ByVal objRec As SAP2009Outputs.SAP2009Recommendations,
            ByVal objProject As SAP2009Calculations.SAP2009Project, ByVal objUD As SAP2009General.UserDetails, ByVal objSD As SAP2009General.SchemeDetails,
            ByVal objRdData As SAP2009Calculations.RdSAP2009Data, ByVal objCalc As SAP2009Calculations.SAP2009XMLresults,
            ByVal objData As SAP2009Calculations.SAP2009Data,
            ByVal AddendaItemText As String(), ByVal strRRN As String,
            ByVal strRPDText As String) As System.IO.MemoryStream
        ' All inputs are handed over at construction, so GenerateReport needs no further
        ' arguments.
        Dim xmlEPC As New RdSAP2009EPC(objRHI, objIM, objEnergyUse, objBanding, objRec, objProject, objUD, objSD, objRdData, objCalc, objData, AddendaItemText, strRRN, strRPDText)
        Dim objReport As System.IO.MemoryStream

        '************************
        'GENERATE REPORT
        '************************
        objReport = xmlEPC.GenerateReport()
        ' The function result is set by assigning to the function name, which has the same effect
        ' as Return.
        SaveEPC = objReport


    End Function

    ''' <summary>
    ''' Writes one Improvement element, holding sequence, category codes, type, an
    ''' Improvement-Details block with the recommendation number, typical saving with its currency
    ''' attribute, an optional cost and the two ratings after the measure.
    ''' </summary>
    Private Sub WriteImprovementMeasure(ByRef objWriter As XmlWriter, ByVal strPrefix As String, ByVal strNameSpace As String, ByVal strStatus As String,
        ByRef intSequence As Integer, ByVal strRecCategory As RecommendationCost, ByVal strRecType As String, ByVal intRecNumber As Integer,
        ByVal dblCostSaving As Double, ByVal strIndicativeCost As String, ByVal intSAPrating As Integer, ByVal intEIrating As Integer,
        ByVal strCurrency As String, ByVal strFinance As String, ByVal strGDCategory As String, ByVal blnIncludeGreenDeal As Boolean)

        objWriter.WriteStartElement("Improvement", strNameSpace)
        WriteStartElementString(objWriter, strPrefix, strNameSpace, "Sequence", CStr(intSequence))
        '20/04/2010 Change to A, B, C is a re-phrasing: Now: 1. Cost effective...    
        '20/04/2010 Change to A, B, C is a re-phrasing: Now: 2. Apparently not cost effective...    
        '21/02/2011 Change to A, B, C, D is a re-phrasing: Now: 3. Alternative measures...   
        WriteStartElementString(objWriter, strPrefix, strNameSpace, "Improvement-Category", CStr(RecommendationCategoryCode(strRecCategory)))
        ' The Green-Deal-Category element is always written. When Green Deal is not included its
        ' value is the literal "NI", and otherwise it comes from GreenDealCategoryCode using the
        ' finance, category, Green Deal category and type.
        If blnIncludeGreenDeal Then WriteStartElementString(objWriter, strPrefix, strNameSpace, "Green-Deal-Category", GreenDealCategoryCode(strFinance, strRecCategory, strGDCategory, strRecType)) Else WriteStartElementString(objWriter, strPrefix, strNameSpace, "Green-Deal-Category", "NI")
        WriteStartElementString(objWriter, strPrefix, strNameSpace, "Improvement-Type", strRecType)
        ' Improvement-Details is opened and closed around a single child, so the following
        ' elements sit directly under Improvement again.
        objWriter.WriteStartElement("Improvement-Details", strNameSpace)
        WriteStartElementString(objWriter, strPrefix, strNameSpace, "Improvement-Number", CStr(intRecNumber))
        objWriter.WriteEndElement()
        WriteStartElementWithAttributeString(objWriter, strPrefix, strNameSpace, "Typical-Saving", CStr(dblCostSaving), "currency", strCurrency)
        ' The Indicative-Cost element is left out entirely when the cost text is Nothing or empty,
        ' rather than written as an empty element.
        If Not String.IsNullOrEmpty(strIndicativeCost) Then WriteStartElementString(objWriter, strPrefix, strNameSpace, "Indicative-Cost", strIndicativeCost)
        WriteStartElementString(objWriter, strPrefix, strNameSpace, "Energy-Performance-Rating", CStr(intSAPrating))
        WriteStartElementString(objWriter, strPrefix, strNameSpace, "Environmental-Impact-Rating", CStr(intEIrating))
        ' Closes the Improvement element opened at the start; the nested Improvement-Details was
        ' already closed above.
        objWriter.WriteEndElement()
        ' intSequence is passed ByRef, so the caller's counter moves on: a measure written with
        ' Sequence 3 leaves the counter at 4 for the next call.
        intSequence = intSequence + 1

    End Sub

    ''' <summary>
    ''' Writes one SAP-Thermal-Bridge element with its type, length, psi value and a numeric code
    ''' for the psi value's source.
    ''' </summary>
    Private Sub WriteThermalBridge(ByRef objWriter As XmlWriter, ByVal strPrefix As String, ByVal strNameSpace As String, ByVal strTBsource As String, ByVal dblTBlength As Double, ByVal dblTBvalue As Double, ByVal intTBtype As Integer)

        ' In VB, Nothing compared as a string equals the empty string, so a source that is either
        ' Nothing or empty writes nothing at all.
        If Not strTBsource = Nothing Then
            objWriter.WriteStartElement("SAP-Thermal-Bridge", strNameSpace)
            WriteStartElementString(objWriter, strPrefix, strNameSpace, "Thermal-Bridge-Type", CStr(intTBtype))
            WriteStartElementString(objWriter, strPrefix, strNameSpace, "Length", CStr(dblTBlength))
            WriteStartElementString(objWriter, strPrefix, strNameSpace, "Psi-Value", CStr(dblTBvalue))
            WriteStartElementString(objWriter, strPrefix, strNameSpace, "Psi-Value-Source", CStr(GetPsiValueSourceCode(strTBsource)))
            objWriter.WriteEndElement()
        End If

    End Sub

    ''' <summary>
    ''' Writes a SAP-Special-Feature element when fNTPresent is set, with energy saved or generated,
    ''' energy used and their fuel codes. Monthly air change rates are added only for the instance
    ''' named in objData.
    ''' </summary>
    Private Sub WriteNT(ByRef objWriter As XmlWriter, ByVal strPrefix As String, ByVal strNameSpace As String,
               ByVal fNTPresent As Boolean, ByVal strNTDescription As String, ByVal dblNTEnergySaved As Double, ByVal strNTFuelSaved As String,
               ByVal dblNTEnergyUsed As Double, ByVal strNTFuelUsed As String, ByVal strInstance As String, ByVal objData As SAP2009Calculations.SAP2009Data)

        ' Fuel codes start at 0 and stay 0 when the lookup finds no matching row, so 0 is what
        ' gets written for an unknown fuel.
        Dim intNTFuelCodeSaved As Integer = 0
        Dim intNTFuelCodeUsed As Integer = 0

        If fNTPresent Then

            '20/07/2010 - Disregard use of Electricity
            If strNTFuelSaved = "Electricity" Then strNTFuelSaved = Fuel_Unspecified
            ' Electricity is swapped for Fuel_Unspecified before the lookup, for both fuels and in
            ' any letter case, so the code written is whatever the table holds for the unspecified
            ' fuel.
            If strNTFuelUsed = "Electricity" Then strNTFuelUsed = Fuel_Unspecified
            'Look up the fuel codes for the saved and used fuels
            sqlOpenConnection()
            ' strTableName, strFieldName, strCriteria and objResult are not declared here; they
            ' are fields reused by the sql helpers, and the connection opened just above is closed
            ' once both lookups are done.
            strTableName = "991 RdSAP2009-Product_FuelPrices"
            strFieldName = "FuelCode"
            strCriteria = "FuelType = " & sqlText(strNTFuelSaved)
            ' sqlFindField reports whether a row was found. Only then is objResult converted, with
            ' NullToInt turning a null field into 0.
            If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then intNTFuelCodeSaved = NullToInt(objResult, 0)
            strCriteria = "FuelType = " & sqlText(strNTFuelUsed)
            If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then intNTFuelCodeUsed = NullToInt(objResult, 0)
            sqlCloseConnection()


            objWriter.WriteStartElement("SAP-Special-Feature", strNameSpace)
            WriteStartElementString(objWriter, strPrefix, strNameSpace, "Description", strNTDescription)
            WriteStartElementString(objWriter, strPrefix, strNameSpace, "Energy-Saved-Or-Generated", CStr(dblNTEnergySaved))
            WriteStartElementString(objWriter, strPrefix, strNameSpace, "Saved-Or-Generated-Fuel", CStr(intNTFuelCodeSaved))
            WriteStartElementString(objWriter, strPrefix, strNameSpace, "Energy-Used", CStr(dblNTEnergyUsed))
            ' Energy-Used is always written, but its fuel code follows only when the energy used
            ' is above zero, so a value of 0 has no fuel element.
            If dblNTEnergyUsed > 0 Then WriteStartElementString(objWriter, strPrefix, strNameSpace, "Energy-Used-Fuel", CStr(intNTFuelCodeUsed))
            ' Air change rates belong to only one special feature: the one whose instance text
            ' matches objData.NTACRNumber while NTACRPresent is set.
            If objData.NTACRPresent And objData.NTACRNumber = strInstance Then
                '*** March 2014 - this is a list of numeric values - the feed schema is improved here to be consistent with the rest of the schema ***
                objWriter.WriteStartElement("Air-Change-Rates", strNameSpace)
                ' Twelve calls pass month numbers 1 to 12 with the matching NTACR1 to NTACR12
                ' values, giving twelve Air-Change-Rate children in calendar order.
                WriteNTACR(objWriter, strPrefix, strNameSpace, 1, objData.NTACR1)
                WriteNTACR(objWriter, strPrefix, strNameSpace, 2, objData.NTACR2)
                WriteNTACR(objWriter, strPrefix, strNameSpace, 3, objData.NTACR3)
                WriteNTACR(objWriter, strPrefix, strNameSpace, 4, objData.NTACR4)
                WriteNTACR(objWriter, strPrefix, strNameSpace, 5, objData.NTACR5)
                WriteNTACR(objWriter, strPrefix, strNameSpace, 6, objData.NTACR6)
                WriteNTACR(objWriter, strPrefix, strNameSpace, 7, objData.NTACR7)
                WriteNTACR(objWriter, strPrefix, strNameSpace, 8, objData.NTACR8)
                WriteNTACR(objWriter, strPrefix, strNameSpace, 9, objData.NTACR9)
                WriteNTACR(objWriter, strPrefix, strNameSpace, 10, objData.NTACR10)
                WriteNTACR(objWriter, strPrefix, strNameSpace, 11, objData.NTACR11)
                WriteNTACR(objWriter, strPrefix, strNameSpace, 12, objData.NTACR12)
                objWriter.WriteEndElement()
            End If
            ' Closes SAP-Special-Feature. This sits inside the fNTPresent block, so a call with no
            ' feature writes no elements.
            objWriter.WriteEndElement()

        End If

    End Sub

    ''' <summary>
    ''' Writes one Air-Change-Rate element pairing a month with its rate. MonthName with True gives
    ''' the abbreviated month name in the current culture, such as Jan for 1, so intMonth must lie
    ''' between 1 and 12.
    ''' </summary>
    Private Sub WriteNTACR(ByRef objWriter As XmlWriter, ByVal strPrefix As String, ByVal strNameSpace As String, ByVal intMonth As Integer, ByVal dblACR As Double)

        objWriter.WriteStartElement("Air-Change-Rate", strNameSpace)
        WriteStartElementString(objWriter, strPrefix, strNameSpace, "Air-Change-Rate-Month", MonthName(intMonth, True))
        WriteStartElementString(objWriter, strPrefix, strNameSpace, "Air-Change-Rate-Value", CStr(dblACR))
        objWriter.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Writes a Community-Heat-Source element unless the source is "None", empty or Nothing. The
    ''' optional CHP electrical efficiency is used only for CHP sources.
    ''' </summary>
    Private Sub WriteCommunityHeatSource(ByRef objWriter As XmlWriter, ByVal strPrefix As String, ByVal strNameSpace As String, ByVal strHeatSource As String,
    ByVal lngFuelCode As Long, ByVal dblFraction As Double, ByVal dblEfficiency As Double, Optional ByVal dblCHPElectricalEfficiency As Double = 0)

        ' The source text is mapped to a type code from 1 to 5 as listed below. A source matching
        ' none of the constants still gets an element, with type 0.
        Dim intHeatSourceType As Integer = 0
        '1=CHP 
        '2=Community boilers
        '3=Community heat pump
        '4=Waste heat
        '5=Geothermal
        If (Not strHeatSource = "None") And (Not strHeatSource = Nothing) Then
            If strHeatSource = HeatSource_CHP Then
                intHeatSourceType = 1
            ElseIf strHeatSource = HeatSource_Boilers Then
                intHeatSourceType = 2
            ElseIf strHeatSource = HeatSource_HeatPump Then
                intHeatSourceType = 3
            ElseIf strHeatSource = HeatSource_WasteHeat Then
                intHeatSourceType = 4
            ElseIf strHeatSource = HeatSource_Geothermal Then
                intHeatSourceType = 5
            End If

            objWriter.WriteStartElement("Community-Heat-Source", strNameSpace)
            WriteStartElementString(objWriter, strPrefix, strNameSpace, "Heat-Source-Type", CStr(intHeatSourceType))
            ' Description is always passed Nothing here, whatever the source.
            WriteStartElementString(objWriter, strPrefix, strNameSpace, "Description", Nothing)
            WriteStartElementString(objWriter, strPrefix, strNameSpace, "Fuel-Type", CStr(lngFuelCode))
            WriteStartElementString(objWriter, strPrefix, strNameSpace, "Heat-Fraction", CStr(dblFraction))
            ' The efficiency written is the sum of the heat and electrical efficiencies. For a CHP
            ' with 0.5 heat and 0.3 electrical it is 0.8; for other sources the optional argument
            ' defaults to 0, so the heat efficiency alone is written.
            WriteStartElementString(objWriter, strPrefix, strNameSpace, "Efficiency", CStr(dblEfficiency + dblCHPElectricalEfficiency))
            ' For CHP, the heat-to-power ratio is heat efficiency over electrical efficiency. With
            ' 0.5 and 0.3 the quotient is about 1.667, which goes through RoundUp with 2 decimal
            ' places.
            If strHeatSource = HeatSource_CHP Then WriteStartElementString(objWriter, strPrefix, strNameSpace, "CHP-Heat-To-Power-Ratio", CStr(RoundUp(dblEfficiency / dblCHPElectricalEfficiency, 2)))
            objWriter.WriteEndElement()
        End If

    End Sub

    ''' <summary>
    ''' Returns the highest addenda number from 1 to 10 whose field is positive, checking from
    ''' Addenda10 downwards. If Addenda3 and Addenda7 are both positive the result is 7, and with
    ''' none positive it is 0.
    ''' </summary>
    Private Function GetLastAddenda(ByRef objRdData As SAP2009Calculations.RdSAP2009Data) As Integer

        If objRdData.Addenda10 > 0 Then
            Return 10
        ElseIf objRdData.Addenda9 > 0 Then
            Return 9
        ElseIf objRdData.Addenda8 > 0 Then
            Return 8
        ElseIf objRdData.Addenda7 > 0 Then
            Return 7
        ElseIf objRdData.Addenda6 > 0 Then
            Return 6
        ElseIf objRdData.Addenda5 > 0 Then
            Return 5
        ElseIf objRdData.Addenda4 > 0 Then
            Return 4
        ElseIf objRdData.Addenda3 > 0 Then
            Return 3
        ElseIf objRdData.Addenda2 > 0 Then
            Return 2
        ElseIf objRdData.Addenda1 > 0 Then
            Return 1
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Returns True when any wall addendum applies: a recommendation with letter B and status s_R,
    ''' a stone wall whose insulation matches "As Built,Unknown", or any wall part built as System
    ''' Build. These tests repeat those in WriteWallAddenda, so a change to one must be made in
    ''' both.
    ''' </summary>
    Private Function ShowWallAddenda(ByRef objRdData As SAP2009Calculations.RdSAP2009Data, ByRef objRec As SAP2009Outputs.SAP2009Recommendations, fSystemBuildFound As Boolean) As Boolean

        Dim fWallAddendaB3 As Boolean = False
        Dim fWallAddenda6 As Boolean = False
        Dim fWallAddenda64 As Boolean = False
        Dim fWallAddenda = False

        Dim intNumRecB As Integer = 0
        ' Only whether a matching recommendation exists matters, so the loop stops at the first
        ' one and the count never goes above 1.
        For Each objItem As SAP2009Outputs.CalcRecommendations In objRec.Recommendations
            If objItem.Letter = "B" And objItem.Status = s_R Then
                intNumRecB = intNumRecB + 1
                Exit For
            End If
        Next

        fWallAddendaB3 = intNumRecB > 0

        ' The ElseIf chain checks the main wall, extensions 1 to 4, then the alternative walls in
        ' the same order, and stops at the first part that has stone construction together with
        ' insulation matching "As Built,Unknown".
        If objGeneral.Contains(objRdData.WallConstructionMain, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationMain) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionExtension, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationExtension) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionExtension2, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationExtension2) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionExtension3, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationExtension3) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionExtension4, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationExtension4) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionAlt, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationAlt) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionExtensionAlt, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationExtensionAlt) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionExtension2Alt, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationExtension2Alt) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionExtension3Alt, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationExtension3Alt) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionExtension4Alt, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationExtension4Alt) Then
            fWallAddenda6 = True
        End If

        ' All ten construction fields are compared with Or, which does not short-circuit, so every
        ' one of them is evaluated.
        If objRdData.WallConstructionMain = "System Build" Or
            objRdData.WallConstructionAlt = "System Build" Or
            objRdData.WallConstructionExtension = "System Build" Or
            objRdData.WallConstructionExtensionAlt = "System Build" Or
            objRdData.WallConstructionExtension2 = "System Build" Or
            objRdData.WallConstructionExtension2Alt = "System Build" Or
            objRdData.WallConstructionExtension3 = "System Build" Or
            objRdData.WallConstructionExtension3Alt = "System Build" Or
            objRdData.WallConstructionExtension4 = "System Build" Or
            objRdData.WallConstructionExtension4Alt = "System Build" Then
            fWallAddenda64 = True
        End If

        fWallAddenda = fWallAddendaB3 Or fWallAddenda6 Or fWallAddenda64
        Return fWallAddenda


    End Function

    ''' <summary>
    ''' Writes up to six wall addenda flags as elements with a true value. Each flag is written only
    ''' when its condition holds, so a flag that does not apply leaves no element rather than a
    ''' false one.
    ''' </summary>
    Private Sub WriteWallAddenda(ByRef objWriter As XmlWriter, ByVal strPrefix As String, ByVal strNameSpace As String,
                 ByRef objRdData As SAP2009Calculations.RdSAP2009Data, ByRef objRec As SAP2009Outputs.SAP2009Recommendations, fSystemBuildFound As Boolean)

        Dim fWallAddendaB3 As Boolean = False
        Dim fWallAddenda6 As Boolean = False
        Dim fWallAddenda64 As Boolean = False
        Dim intNumRecB As Integer = 0

        ' Unlike ShowWallAddenda, this loop counts every matching B recommendation, but only
        ' whether the count is above zero is used.
        For Each objItem As SAP2009Outputs.CalcRecommendations In objRec.Recommendations
            If objItem.Letter = "B" And objItem.Status = s_R Then
                intNumRecB = intNumRecB + 1
            End If
        Next

        fWallAddendaB3 = intNumRecB > 0


        If objGeneral.Contains(objRdData.WallConstructionMain, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationMain) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionExtension, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationExtension) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionExtension2, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationExtension2) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionExtension3, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationExtension3) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionExtension4, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationExtension4) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionAlt, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationAlt) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionExtensionAlt, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationExtensionAlt) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionExtension2Alt, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationExtension2Alt) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionExtension3Alt, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationExtension3Alt) Then
            fWallAddenda6 = True
        ElseIf objGeneral.Contains(objRdData.WallConstructionExtension4Alt, "Stone") And objGeneral.Contains("As Built,Unknown", objRdData.WallInsulationExtension4Alt) Then
            fWallAddenda6 = True
        End If

        If objRdData.WallConstructionMain = "System Build" Or objRdData.WallConstructionAlt = "System Build" Or
            objRdData.WallConstructionExtension = "System Build" Or objRdData.WallConstructionExtensionAlt = "System Build" Or
            objRdData.WallConstructionExtension2 = "System Build" Or objRdData.WallConstructionExtension2Alt = "System Build" Or
            objRdData.WallConstructionExtension3 = "System Build" Or objRdData.WallConstructionExtension3Alt = "System Build" Or
            objRdData.WallConstructionExtension4 = "System Build" Or objRdData.WallConstructionExtension4Alt = "System Build" Then
            fWallAddenda64 = True
        End If

        If fWallAddendaB3 Then WriteStartElementString(objWriter, strPrefix, strNameSpace, "Cavity-Fill-Recommended", BooleanToTrueFalse(True))
        If fWallAddenda6 Then WriteStartElementString(objWriter, strPrefix, strNameSpace, "Stone-Walls", BooleanToTrueFalse(True))
        If fWallAddenda64 Then WriteStartElementString(objWriter, strPrefix, strNameSpace, "System-Build", BooleanToTrueFalse(True))
        ' Access-Issues and High-Exposure are written only when cavity fill is recommended or
        ' stone walls were found, so the survey flags alone write nothing.
        If objRdData.CWAccessIssues And (fWallAddendaB3 Or fWallAddenda6) Then WriteStartElementString(objWriter, strPrefix, strNameSpace, "Access-Issues", BooleanToTrueFalse(True))
        If objRdData.CWHighExposure And (fWallAddendaB3 Or fWallAddenda6) Then WriteStartElementString(objWriter, strPrefix, strNameSpace, "High-Exposure", BooleanToTrueFalse(True))
        ' Narrow-Cavities depends only on the cavity-fill condition, not on stone walls.
        If objRdData.CWNarrowCavity And fWallAddendaB3 Then WriteStartElementString(objWriter, strPrefix, strNameSpace, "Narrow-Cavities", BooleanToTrueFalse(True))

    End Sub

    ''' <summary>
    ''' Maps a thermal bridge source to a psi value source code: approved or accredited gives 2,
    ''' non-approved or other gives 3, non-accredited gives 4. Any other text falls through the
    ''' Select Case and keeps the initial 0.
    ''' </summary>
    Private Function GetPsiValueSourceCode(ByVal strTBSource As String) As Integer

        GetPsiValueSourceCode = 0
        Select Case strTBSource
            Case TB_SOURCE_APPROVED, TB_SOURCE_ACCREDITED
                GetPsiValueSourceCode = 2
            Case TB_SOURCE_NONAPPROVED, TB_SOURCE_OTHER
                GetPsiValueSourceCode = 3
            Case TB_SOURCE_NONACCREDITED
                GetPsiValueSourceCode = 4
        End Select

    End Function

End Class
