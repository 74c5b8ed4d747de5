' Produces an energy certificate as a PDF held in memory, from calculation, survey, assessor and
' scheme objects that the constructor only stores. GenerateReport lays the document out as
' headings and rows on pages started with NewPage. For each rating chart it passes a drawing
' routine to DrawChart, which gives that routine a file path to fill with a PNG drawn through
' System.Drawing. Region chooses the chart routine: Northern Ireland gets two charts drawn without
' a template, other regions get the combined chart on EPCTemplate.png, and Scotland adds a
' separate CO2 chart. ScaleHeight and NorthernIreland_ScaleHeight turn a rating into the arrow's
' vertical position, and EnergyColour gives its band colour, all with band edges at 92, 81, 69,
' 55, 39 and 21.
Imports RdSAP2009_991.SAP2009Calculations
Imports RdSAP2009_991.SAP2009Outputs
Imports RdSAP2009_991.SAP2009General
Imports Aspose.Pdf
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

''' <summary>
''' Draws certificate rating charts into PNG images and formats the element list, dwelling type and
''' date text, switching to Welsh when WelshEPC is set.
''' </summary>
Public Class RdSAP2009EPC

    ''' <summary>
    ''' Path of the system temporary folder, taken from System.IO.Path.GetTempPath when the instance
    ''' is created.
    ''' </summary>
    Dim writeablepath As String = System.IO.Path.GetTempPath
    ''' <summary>
    ''' Space and water heating figures for the heat demand table, which is printed for every region
    ''' except Northern Ireland.
    ''' </summary>
    Dim HeatDemand As SAP2009HeatDemand
    ''' <summary>
    ''' Supplies the current and potential ratings and band letters that every chart and both rating
    ''' rows read.
    ''' </summary>
    Dim objIM As SAP2009Improvements
    ''' <summary>
    ''' Current and potential energy use, emissions and costs shown in the first table.
    ''' </summary>
    Dim EstimatesData As SAP2009EnergyUse
    ''' <summary>
    ''' Element descriptions with their cost and CO2 ratings, read only by GetPropertyElements.
    ''' </summary>
    Dim objBanding As SAP2009EnergyBanding
    ''' <summary>
    ''' Recommendation list that GenerateReport queries by status and by cost level.
    ''' </summary>
    Dim SAP2009Recommendations As SAP2009Recommendations
    Dim EnergyPerformanceCertificateData As SAP2009Project
    Dim SurveyorDetailsData As UserDetails
    Dim AccrediticationScheme As SchemeDetails
    ''' <summary>
    ''' Source of Region, WelshEPC and the three dwelling-type parts; nearly every method below
    ''' reads it, so it has to be set before any drawing or formatting runs.
    ''' </summary>
    Dim SAP2005DataReducedData As RdSAP2009Data
    Dim SAP2005CalculationsData As SAP2009XMLresults
    Dim SAP2005SurveyData As SAP2009Data
    ''' <summary>
    ''' May be Nothing; GenerateReport tests for that before printing the addendum.
    ''' </summary>
    Dim AddendaItemText() As String
    ''' <summary>
    ''' Report reference number, printed both in the header block and in the assessor details table.
    ''' </summary>
    Dim RRN As String
    Dim RPDText As String


#Region "Constructors"
    ''' <summary>
    ''' Stores every argument in the field of the same name and does nothing else. No argument is
    ''' checked here, so a Nothing that GenerateReport later dereferences, such as
    ''' SAP2005DataReducedData or objIM, fails only when the report is generated.
    ''' </summary>
    Public Sub New(ByVal HeatDemand As SAP2009HeatDemand, ByVal objIM As SAP2009Improvements, ByVal EstimatesData As SAP2009EnergyUse, ByVal objBanding As SAP2009EnergyBanding, ByVal SAP2009Recommendations As SAP2009Recommendations, ByVal EnergyPerformanceCertificateData As SAP2009Project, ByVal SurveyorDetailsData As UserDetails, ByVal AccrediticationScheme As SchemeDetails, ByVal SAP2005DataReducedData As RdSAP2009Data, ByVal SAP2005CalculationsData As SAP2009XMLresults, ByVal SAP2005SurveyData As SAP2009Data, ByVal AddendaItemText() As String, ByVal RRN As String, ByVal RPDText As String)
        Me.HeatDemand = HeatDemand
        Me.objIM = objIM
        Me.EstimatesData = EstimatesData
        Me.objBanding = objBanding
        Me.SAP2009Recommendations = SAP2009Recommendations
        Me.EnergyPerformanceCertificateData = EnergyPerformanceCertificateData
        Me.SurveyorDetailsData = SurveyorDetailsData
        Me.AccrediticationScheme = AccrediticationScheme
        Me.SAP2005DataReducedData = SAP2005DataReducedData
        Me.SAP2005CalculationsData = SAP2005CalculationsData
        Me.SAP2005SurveyData = SAP2005SurveyData
        Me.AddendaItemText = AddendaItemText
        Me.RRN = RRN
        Me.RPDText = RPDText
    End Sub
#End Region

    ''' <summary>
    ''' The certificate as a PDF: the dwelling and certificate details, the estimated energy use
    ''' and costs, the rating charts of the dwelling's country (in Welsh when WelshEPC is set) on
    ''' their templates EPCTemplate.png and EPCTemplateScotland.png beside the library, the property
    ''' elements with their star ratings, the heat demand, the recommended measures, the assessor,
    ''' scheme and certificate details, the addenda and the related-party disclosure. The stream
    ''' is returned at its start.
    ''' </summary>
    Public Function GenerateReport() As System.IO.MemoryStream
        ' Templates are looked up in the folder of the assembly file itself, not the working
        ' directory, so EPCTemplate.png and EPCTemplateScotland.png have to be deployed beside it;
        ' Image.FromFile throws FileNotFoundException when one is absent.
        Dim strFolder As String = Path.GetDirectoryName(GetType(RdSAP2009EPC).Assembly.Location)
        ' Region is compared by exact, case-sensitive equality against "Northern Ireland" and
        ' "Scotland"; any other value, including an empty one, takes the general chart path.
        Dim strRegion As String = SAP2005DataReducedData.Region
        ' Not disposed here: the stream is returned and belongs to the caller.
        Dim objReport As New MemoryStream
        Dim aWidths() As Double

        ' Each call starts a fresh PdfDocument in objDoc, so calling GenerateReport twice gives
        ' two separate documents rather than appending pages to one.
        objDoc = New PdfDocument
        NewPage()
        DrawRow({"Energy Performance Certificate"}, {conWidth}, 16, XFontStyle.Bold)
        With EnergyPerformanceCertificateData
            ' Two columns of 240 and 275 points; every width set in this method sums to 515. A
            ' date is printed only when IsDate accepts the stored text, otherwise its label is
            ' followed by nothing. The floor area is rounded to whole square metres, so 83.6 shows
            ' as 84.
            DrawRow({JoinLines(vbLf, .Address1, .Address2, .Address3, .Town, .County, .PostCode),
                     "Dwelling type: " & FormatDwellingType(SAP2005DataReducedData.DwellingType1, SAP2005DataReducedData.DwellingType2, SAP2005DataReducedData.DwellingType3) & vbLf &
                     "Date of assessment: " & If(IsDate(.SurveyDate), FormatDate(CDate(.SurveyDate)), "") & vbLf &
                     "Date of certificate: " & If(IsDate(.CertificateDate), FormatDate(CDate(.CertificateDate)), "") & vbLf &
                     "Reference number: " & RRN & vbLf & "Type of assessment: RdSAP, existing dwelling" & vbLf &
                     "Total floor area: " & Format(SAP2005CalculationsData.dblField4, "0") & " m²"}, {240, 275}, 10)
        End With

        DrawHeading("Estimated energy use, carbon dioxide (CO2) emissions and fuel costs of this home")
        ' A label column plus current and potential columns; the same three widths serve the five
        ' data rows below.
        aWidths = {215, 150, 150}
        DrawRow({"", "Current", "Potential"}, aWidths, 9, XFontStyle.Bold)
        With EstimatesData
            ' Format with "0" rounds to a whole number, so 187.6 prints as 188; the emissions row
            ' keeps one decimal.
            DrawRow({"Energy use", Format(.Current_EnergyUse, "0") & " kWh/m² per year", Format(.Potential_EnergyUse, "0") & " kWh/m² per year"}, aWidths)
            DrawRow({"Carbon dioxide emissions", Format(.Current_CO2Emissions, "0.0") & " tonnes per year", Format(.Potential_CO2Emissions, "0.0") & " tonnes per year"}, aWidths)
            ' FormatCurrency with zero digits uses the current culture's currency symbol and drops
            ' the fractional part, so 84.49 prints as the symbol followed by 84.
            DrawRow({"Lighting", FormatCurrency(.Current_LightingCost, 0) & " per year", FormatCurrency(.Potential_LightingCost, 0) & " per year"}, aWidths)
            DrawRow({"Heating", FormatCurrency(.Current_HeatingCost, 0) & " per year", FormatCurrency(.Potential_HeatingCost, 0) & " per year"}, aWidths)
            DrawRow({"Hot water", FormatCurrency(.Current_HWCost, 0) & " per year", FormatCurrency(.Potential_HWCost, 0) & " per year"}, aWidths)
        End With

        DrawHeading("Energy Efficiency Rating and Environmental Impact (CO2) Rating")
        ' Northern Ireland is tested before WelshEPC, so a Northern Ireland record gets the two
        ' separate English charts whatever WelshEPC holds.
        If strRegion = "Northern Ireland" Then
            ' Each lambda receives the file path DrawChart hands it and writes a 511x492 PNG
            ' there. Placing both at 250x241 keeps roughly the bitmap's proportions (250/511 and
            ' 241/492 are both about 0.49), with the second chart 265 points to the right.
            DrawChart(Sub(strFile) NorthernIreland_DrawEPC(False, objIM.Current_SAPrating, objIM.Potential_SAPrating, strFile), conLeft, 250, 241)
            DrawChart(Sub(strFile) NorthernIreland_DrawEPC(True, objIM.Current_EIrating, objIM.Potential_EIrating, strFile), conLeft + 265, 250, 241)
            ' Moves the page cursor past the charts: 241 points of chart height plus a 5-point
            ' gap, so the rating rows that follow start below them.
            dblY += 246
        ElseIf SAP2005DataReducedData.WelshEPC Then
            ' Welsh labels are painted over the same template used for English certificates. The
            ' height conWidth*340/776 keeps the bitmap's 776x340 proportions; a width of 515 gives
            ' about 225.6.
            DrawChart(Sub(strFile) Welsh_DrawEPC(Path.Combine(strFolder, "EPCTemplate.png"), objIM.Current_SAPrating, objIM.Potential_SAPrating, objIM.Current_EIrating, objIM.Potential_EIrating, strFile), conLeft, conWidth, conWidth * 340 / 776)
            dblY += conWidth * 340 / 776 + 5
        Else
            DrawChart(Sub(strFile) DrawEPC(Path.Combine(strFolder, "EPCTemplate.png"), objIM.Current_SAPrating, objIM.Potential_SAPrating, objIM.Current_EIrating, objIM.Potential_EIrating, strFile), conLeft, conWidth, conWidth * 340 / 776)
            dblY += conWidth * 340 / 776 + 5
        End If
        ' Printed after every chart variant; True marks the energy-efficiency pair and False the
        ' CO2 pair, with the band letters taken from objIM.
        DrawRatings("Energy Efficiency Rating", True, objIM.Current_SAPrating, objIM.Current_SAPband, objIM.Potential_SAPrating, objIM.Potential_SAPband)
        DrawRatings("Environmental Impact (CO2) Rating", False, objIM.Current_EIrating, objIM.Current_EIband, objIM.Potential_EIrating, objIM.Potential_EIband)

        ' Starts a new page, so the element summary begins on a page of its own.
        NewPage()
        DrawHeading("Summary of this home's energy performance related features")
        aWidths = {90, 265, 80, 80}
        DrawRow({"Element", "Description", "Energy efficiency", "Environmental"}, aWidths, 9, XFontStyle.Bold)
        ' The array is flat, four strings per element: label, description, energy-efficiency
        ' rating text and environmental rating text, matching the four headings above.
        Dim astrElements() As String = GetPropertyElements()
        ' Steps through the array four at a time and hands each slice of four to DrawRow as one
        ' table row; GetPropertyElements adds entries only in fours, so no row comes out short.
        ' Twelve strings give rows starting at 0, 4 and 8.
        For n = 0 To astrElements.Length - 1 Step 4
            DrawRow(astrElements.Skip(n).Take(4).ToArray, aWidths)
        Next

        ' The register takes no heat demand in Northern Ireland.
        If strRegion <> "Northern Ireland" Then
            DrawHeading("Heat demand")
            ' A label column of 155 and four value columns of 90, again 515 in total.
            aWidths = {155, 90, 90, 90, 90}
            DrawRow({"", "Existing dwelling", "Impact of loft insulation", "Impact of cavity wall insulation", "Impact of solid wall insulation"}, aWidths, 9, XFontStyle.Bold)
            With HeatDemand
                ' "#,##0" rounds to whole kWh with thousands separators, so 12345.6 prints as
                ' 12,346.
                DrawRow({"Space heating (kWh per year)", Format(.RHISpaceHeating, "#,##0"), Format(.RHISpaceHeating_LoftOnly, "#,##0"), Format(.RHISpaceHeating_CavityOnly, "#,##0"), Format(.RHISpaceHeating_SolidOnly, "#,##0")}, aWidths)
                ' Only the existing-dwelling column is filled for water heating; the row has two
                ' cells, so the three insulation columns stay blank.
                DrawRow({"Water heating (kWh per year)", Format(.RHIWaterHeating, "#,##0")}, aWidths)
            End With
        End If

        DrawHeading("Recommendations")
        ' Six columns for the measure rows: number, action, cost, saving, then the energy and
        ' environmental ratings.
        aWidths = {25, 230, 85, 75, 50, 50}
        ' The notice is printed only when no recommendation has status s_R; the cost-level loop
        ' below still runs and prints any level that has measures.
        If SAP2009Recommendations.StatusCount(s_R) = 0 Then DrawRow({"No measures are recommended for this home."}, {conWidth})
        ' Levels are printed in this fixed order; each tuple pairs the level passed to
        ' GetCostMeasures with its section heading.
        For Each objLevel In {(RecommendationCost.Normal, "Recommended measures"), (RecommendationCost.Lower, "Lower cost measures"),
                              (RecommendationCost.Higher, "Higher cost measures"), (RecommendationCost.Further, "Further measures")}
            Dim aMeasures() As CalcRecommendations = SAP2009Recommendations.GetCostMeasures(objLevel.Item1)
            ' A level without measures prints nothing at all, not even its heading row.
            If aMeasures.Length = 0 Then Continue For
            ' The heading has five cells: its last width of 100 spans the two 50-point rating
            ' columns of the measure rows, so one heading sits over both ratings.
            DrawRow({"", objLevel.Item2, "Indicative cost", "Typical savings per year", "Rating after improvement"}, {25, 230, 85, 75, 100}, 9, XFontStyle.Bold)
            For Each objRec As CalcRecommendations In aMeasures
                ' Each rating cell joins band letter and number, so band C with rating 72 prints
                ' as "C 72".
                DrawRow({CStr(objRec.Counter), objRec.RecAction, objRec.IndicativeCost, FormatCurrency(objRec.CostSaving, 0), objRec.SAPband & " " & objRec.SAPrating, objRec.EIband & " " & objRec.EIrating}, aWidths)
            Next
            ' The level's total from FigureOutTotalCost goes in the fourth cell, under the savings
            ' heading, formatted like the individual savings.
            DrawRow({"", "Total", "", FormatCurrency(SAP2009Recommendations.FigureOutTotalCost(objLevel.Item1), 0)}, aWidths, 9, XFontStyle.Bold)
        Next
        ' Walks all recommendations, whatever their level, to print the explanatory text.
        For Each objRec As CalcRecommendations In SAP2009Recommendations.Recommendations
            ' The heading is triggered by the measure numbered 1 and is tested before the status
            ' filter, so it appears when that measure exists even if its own status is not s_R;
            ' without a measure numbered 1 it is never printed.
            If objRec.Counter = 1 Then DrawHeading("About the recommended measures")
            ' Only measures with status s_R get a title and text block.
            If objRec.Status <> s_R Then Continue For
            DrawRow({objRec.Counter & " " & objRec.RecTitle}, {conWidth}, 9, XFontStyle.Bold)
            DrawRow({objRec.RecText}, {conWidth})
        Next

        ' Scotland certificates get this extra CO2-only chart as well as the combined chart on the
        ' first page.
        If strRegion = "Scotland" Then
            DrawHeading("Environmental Impact (CO2) Rating")
            ' The 371x340 bitmap placed at 255x234 keeps its proportions (both ratios are about
            ' 0.688); the cursor then moves 234 plus a 5-point gap.
            DrawChart(Sub(strFile) Scotland_DrawEPC(Path.Combine(strFolder, "EPCTemplateScotland.png"), objIM.Current_EIrating, objIM.Potential_EIrating, strFile), conLeft, 255, 234)
            dblY += 239
        End If

        DrawHeading("Assessor, scheme and certificate details")
        aWidths = {170, 345}
        With SurveyorDetailsData
            DrawRow({"Assessor's name", .FirstName & " " & .LastName}, aWidths)
            ' Scotland uses the assessor's separate Scottish accreditation number; every other
            ' region uses CertificateNumber.
            DrawRow({"Assessor's accreditation number", If(strRegion = "Scotland", .CertificateNumberScotland, .CertificateNumber)}, aWidths)
            DrawRow({"Company", .CompanyName}, aWidths)
            ' Address parts are joined on one line with comma separators, without a county part.
            DrawRow({"Address", JoinLines(", ", .Address1, .Address2, .Address3, .Town, .Postcode)}, aWidths)
            DrawRow({"Phone number", .Telephone}, aWidths)
            DrawRow({"Email address", .Email}, aWidths)
        End With
        With AccrediticationScheme
            DrawRow({"Accreditation scheme", .SchemeName}, aWidths)
            DrawRow({"Scheme website", .Website}, aWidths)
            DrawRow({"Scheme phone number", .Telephone}, aWidths)
        End With
        DrawRow({"Reference number", RRN}, aWidths)
        ' RPDText is printed exactly as passed to the constructor.
        DrawRow({"Related party disclosure", RPDText}, aWidths)

        ' The addendum is printed only when the array exists and its items joined with no
        ' separator give non-empty text, so an array of empty strings prints nothing.
        If AddendaItemText IsNot Nothing AndAlso JoinLines("", AddendaItemText) <> "" Then
            DrawHeading("Addendum")
            DrawRow({JoinLines(vbLf, AddendaItemText)}, {conWidth})
        End If

        ' The graphics object for the last page is disposed before the document is written out.
        objGFX.Dispose()
        ' False leaves the MemoryStream open after saving, which it has to be because it is
        ' returned.
        objDoc.Save(objReport, False)
        ' Rewinds the stream so the caller reads the PDF from its first byte without seeking.
        objReport.Position = 0
        Return objReport
    End Function
    ''' <summary>
    ''' Picks the text colour for a band's coloured background: white for energy bands A and B and
    ''' for environmental bands F and G, black for the rest. (True, "A") gives white and (False,
    ''' "A") black. Letters are compared exactly, so a lowercase letter gives black.
    ''' </summary>
    Private Function TextColour(ByVal isenergy As Boolean, ByVal band As String) As System.Drawing.Color

        If isenergy And (band = "A" Or band = "B") Then Return Color.White
        If Not isenergy And (band = "F" Or band = "G") Then Return Color.White

        Return Color.Black

    End Function
    ''' <summary>
    ''' Band box colour for a numeric rating; the flag is inverted because EnergyColour takes
    ''' isCarbon, so isenergy True selects the energy palette.
    ''' </summary>
    Private Function ColourBox(ByVal isenergy As Boolean, ByVal grade As Integer) As Color

        Return EnergyColour(grade, Not isenergy)

    End Function
    ''' <summary>
    ''' Maps a rating to the top y coordinate of its arrow on the 776x340 and 371x340 charts: higher
    ''' ratings give smaller y and so sit nearer the top. Steps are even inside each band, with a
    ''' larger jump at each band edge that moves the arrow into the next row. Values of 100 or more
    ''' clamp to 59, and values of 1 or less, zero and negatives included, clamp to 262.
    ''' </summary>
    Private Function ScaleHeight(ByVal value As Integer) As Single
        ' Band 92-100 runs from 59 at 100 to 84 at 92, 3.125 per point.
        If value >= 100 Then Return 59.0F
        If value = 99 Then Return 62.125F
        If value = 98 Then Return 65.25F
        If value = 97 Then Return 68.375F
        If value = 96 Then Return 71.5F
        If value = 95 Then Return 74.625F
        If value = 94 Then Return 77.75F
        If value = 93 Then Return 80.875F
        If value = 92 Then Return 84.0F
        ' Band 81-91 runs from 89 at 91 to 114 at 81, 2.5 per point; the jump from 84 to 89
        ' between 92 and 91 crosses the band edge.
        If value = 91 Then Return 89.0F
        If value = 90 Then Return 91.5F
        If value = 89 Then Return 94.0F
        If value = 88 Then Return 96.5F
        If value = 87 Then Return 99.0F
        If value = 86 Then Return 101.5F
        If value = 85 Then Return 104.0F
        If value = 84 Then Return 106.5F
        If value = 83 Then Return 109.0F
        If value = 82 Then Return 111.5F
        If value = 81 Then Return 114.0F
        ' Band 69-80 starts 5 below the value for 81, at 119, and steps 2.5 per point.
        If value = 80 Then Return 119.0F
        If value = 79 Then Return 121.5F
        If value = 78 Then Return 124.0F
        If value = 77 Then Return 126.5F
        If value = 76 Then Return 129.0F
        If value = 75 Then Return 131.5F
        If value = 74 Then Return 134.0F
        If value = 73 Then Return 136.5F
        If value = 72 Then Return 139.0F
        If value = 71 Then Return 141.5F
        If value = 70 Then Return 141.5F
        If value = 69 Then Return 144.0F
        ' Band 55-68 runs from 148 at 68 to 174 at 55, 2 per point.
        If value = 68 Then Return 148.0F
        If value = 67 Then Return 150.0F
        If value = 66 Then Return 152.0F
        If value = 65 Then Return 154.0F
        If value = 64 Then Return 156.0F
        If value = 63 Then Return 158.0F
        If value = 62 Then Return 160.0F
        If value = 61 Then Return 162.0F
        If value = 60 Then Return 164.0F
        If value = 59 Then Return 166.0F
        If value = 58 Then Return 168.0F
        If value = 57 Then Return 170.0F
        If value = 56 Then Return 172.0F
        If value = 55 Then Return 174.0F
        ' Band 39-54 runs from 177 at 54 to 203 at 39, 26/15 or about 1.7333 per point, so 45
        ' gives 177 + 9 x 1.7333 = 192.6.
        If value = 54 Then Return 177.0F
        If value = 53 Then Return 178.7333
        If value = 52 Then Return 180.4667
        If value = 51 Then Return 182.2
        If value = 50 Then Return 183.9333
        If value = 49 Then Return 185.6667
        If value = 48 Then Return 187.4
        If value = 47 Then Return 189.1333
        If value = 46 Then Return 190.8667
        If value = 45 Then Return 192.6
        If value = 44 Then Return 194.3333
        If value = 43 Then Return 196.0667
        If value = 42 Then Return 197.8
        If value = 41 Then Return 199.5333
        If value = 40 Then Return 201.2667
        If value = 39 Then Return 203.0
        ' Band 21-38 runs from 208 at 38 to 232 at 21, 24/17 or about 1.4118 per point.
        If value = 38 Then Return 208.0
        If value = 37 Then Return 209.4118
        If value = 36 Then Return 210.8235
        If value = 35 Then Return 212.2353
        If value = 34 Then Return 213.6471
        If value = 33 Then Return 215.0588
        If value = 32 Then Return 216.4706
        If value = 31 Then Return 217.8824
        If value = 30 Then Return 219.2941
        If value = 29 Then Return 220.7059
        If value = 28 Then Return 222.1176
        If value = 27 Then Return 223.5294
        If value = 26 Then Return 224.9412
        If value = 25 Then Return 226.3529
        If value = 24 Then Return 227.7647
        If value = 23 Then Return 229.1765
        If value = 22 Then Return 230.5882
        If value = 21 Then Return 232.0
        ' Band 1-20 runs from 238 at 20 to 262 at 1, 24/19 or about 1.2632 per point.
        If value = 20 Then Return 238.0
        If value = 19 Then Return 239.2632
        If value = 18 Then Return 240.5263
        If value = 17 Then Return 241.7895
        If value = 16 Then Return 243.0526
        If value = 15 Then Return 244.3158
        If value = 14 Then Return 245.5789
        If value = 13 Then Return 246.8421
        If value = 12 Then Return 248.1053
        If value = 11 Then Return 249.3684
        If value = 10 Then Return 250.6316
        If value = 9 Then Return 251.8947
        If value = 8 Then Return 253.1579
        If value = 7 Then Return 254.4211
        If value = 6 Then Return 255.6842
        If value = 5 Then Return 256.9474
        If value = 4 Then Return 258.2105
        If value = 3 Then Return 259.4737
        If value = 2 Then Return 260.7368
        ' Anything at 1 or below lands at the bottom position, so a rating of 0 still draws an
        ' arrow in the lowest row; the chart methods then add the void banner for it.
        If value <= 1 Then Return 262.0

        Return 0

    End Function
    ''' <summary>
    ''' Returns the band colour for a rating, with thresholds at 92, 81, 69, 55, 39 and 21 that
    ''' match band labels such as "(81-91)". isCarbon selects the environmental palette; 75 gives
    ''' the third colour of either palette. Anything below 21, including 0 and negatives, gets the
    ''' last colour, and anything above 100 the first.
    ''' </summary>
    Private Function EnergyColour(ByVal value As Integer, ByVal isCarbon As Boolean) As System.Drawing.Color
        If isCarbon Then
            ' Environmental palette: blue shades from the lightest at 92 and above down to 55,
            ' then three greys, the darkest for 20 and below.
            If value >= 92 Then Return Color.FromArgb(205, 226, 245)
            If value >= 81 Then Return Color.FromArgb(151, 192, 239)
            If value >= 69 Then Return Color.FromArgb(115, 162, 214)
            If value >= 55 Then Return Color.FromArgb(78, 132, 196)
            If value >= 39 Then Return Color.FromArgb(168, 168, 168)
            If value >= 21 Then Return Color.FromArgb(134, 134, 134)
            Return Color.FromArgb(104, 104, 104)
        Else
            'these are the codes as presented in the specifications
            If value >= 92 Then Return Color.FromArgb(0, 127, 61)
            If value >= 81 Then Return Color.FromArgb(44, 159, 41)
            If value >= 69 Then Return Color.FromArgb(157, 203, 60)
            If value >= 55 Then Return Color.FromArgb(255, 242, 0)
            If value >= 39 Then Return Color.FromArgb(247, 175, 29)
            If value >= 21 Then Return Color.FromArgb(237, 104, 35)
            Return Color.FromArgb(227, 29, 35)
        End If
    End Function
    ''' <summary>
    ''' Outlines the band letters A to G twice, once for the energy column from x 65 and once for
    ''' the environmental column 405 points to the right, each letter 30 lower than the one before.
    ''' All fourteen letters go into one path, so a single white fill and one black outline draw
    ''' them all.
    ''' </summary>
    Private Sub DrawLetters(ByVal g As Graphics)

        Dim gp As New Drawing2D.GraphicsPath
        Dim fo As New Font("Arial", 22.5, FontStyle.Bold)

        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        ' Style 1 is the bold FontStyle value; the font's 22.5 is used as the em size in path
        ' units.
        gp.AddString("A", fo.FontFamily, 1, fo.Size, New PointF(65, 72), StringFormat.GenericTypographic)
        gp.AddString("A", fo.FontFamily, 1, fo.Size, New PointF(470, 72), StringFormat.GenericTypographic)
        gp.AddString("B", fo.FontFamily, 1, fo.Size, New PointF(95, 102), StringFormat.GenericTypographic)
        gp.AddString("B", fo.FontFamily, 1, fo.Size, New PointF(500, 102), StringFormat.GenericTypographic)
        gp.AddString("C", fo.FontFamily, 1, fo.Size, New PointF(120, 132), StringFormat.GenericTypographic)
        gp.AddString("C", fo.FontFamily, 1, fo.Size, New PointF(525, 132), StringFormat.GenericTypographic)
        gp.AddString("D", fo.FontFamily, 1, fo.Size, New PointF(145, 162), StringFormat.GenericTypographic)
        gp.AddString("D", fo.FontFamily, 1, fo.Size, New PointF(550, 162), StringFormat.GenericTypographic)
        gp.AddString("E", fo.FontFamily, 1, fo.Size, New PointF(170, 192), StringFormat.GenericTypographic)
        gp.AddString("E", fo.FontFamily, 1, fo.Size, New PointF(575, 192), StringFormat.GenericTypographic)
        gp.AddString("F", fo.FontFamily, 1, fo.Size, New PointF(200, 222), StringFormat.GenericTypographic)
        gp.AddString("F", fo.FontFamily, 1, fo.Size, New PointF(605, 222), StringFormat.GenericTypographic)
        gp.AddString("G", fo.FontFamily, 1, fo.Size, New PointF(225, 252), StringFormat.GenericTypographic)
        gp.AddString("G", fo.FontFamily, 1, fo.Size, New PointF(630, 252), StringFormat.GenericTypographic)
        ' The font is needed only for its family and size, so it is released before the path is
        ' painted.
        fo.Dispose()

        ' Fill before outline, so the black edge stays visible on top of the white interior.
        g.FillPath(Brushes.White, gp)
        g.DrawPath(Pens.Black, gp)

    End Sub
    ''' <summary>
    ''' Draws the combined energy and environmental chart for any region other than Northern Ireland
    ''' when WelshEPC is off: template, captions, the four rating arrows, the band letters and last
    ''' a void banner if any rating is out of range.
    ''' </summary>
    Private Sub DrawEPC(ByVal template_epc As String, ByVal sap_current As Integer, ByVal sap_potential As Integer, ByVal carbon_current As Integer, ByVal carbon_potential As Integer, ByVal SaveAs As String)

        ' The chart is drawn into a bitmap of the template's size (libgdiplus writes GDI+
        ' metafiles empty) and saved at SaveAs as a PNG image once complete.
        Dim m As New Bitmap(776, 340)
        Dim g As Graphics = Graphics.FromImage(m)
        g.Clear(Color.White)
        Dim img As Image = Image.FromFile(template_epc)
        g.DrawImage(img, 0, 0, 776, 340)
        img.Dispose()

        ' Captions go over the template at fixed positions; the CO2 captions leave spaces after CO
        ' where the smaller subscript 2 is drawn next.
        g.DrawString("Not energy efficient - higher running costs", New Font("Arial", 7, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(7, 280), StringFormat.GenericTypographic)
        g.DrawString("Very energy efficient - lower running costs", New Font("Arial", 7, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(7, 58), StringFormat.GenericTypographic)
        g.DrawString("Very environmentally friendly - lower CO   emissions", New Font("Arial", 7, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(417, 58), StringFormat.GenericTypographic)
        g.DrawString("Not environmentally friendly - higher CO   emissions", New Font("Arial", 7, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(417, 280), StringFormat.GenericTypographic)
        ' The subscript 2s at (583, 283) and (584, 62) fill the gaps left after CO in the two
        ' environmental captions.
        g.DrawString("2", New Font("Arial", 6, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(583, 283), StringFormat.GenericTypographic)
        g.DrawString("2", New Font("Arial", 6, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(584, 62), StringFormat.GenericTypographic)

        'Draw the Energy bar

        Dim benergy(3) As Integer

        ' Index order fixes the column: 0 current energy, 1 potential energy, 2 current
        ' environmental, 3 potential environmental.
        benergy(0) = sap_current
        benergy(1) = sap_potential
        benergy(2) = carbon_current
        benergy(3) = carbon_potential
        ' One pass per arrow; x, y and colour are reset at the start of every pass, so only the
        ' offsets below tell the four columns apart.
        For a = 0 To 3
            Dim h As Single = 25
            Dim w As Single = 43
            ' x is the left tip of the arrow. The offsets below put the four arrows at 251.1, 309,
            ' 659.2 and 717.2; the y of 315 is replaced by ScaleHeight before use.
            Dim x As Single = 251.1
            Dim y As Single = 315
            Dim c As Color = Color.Black
            If a = 0 Then c = EnergyColour(benergy(a), False)

            If a = 1 Then
                x += 57.9
                c = EnergyColour(benergy(a), False)
            ElseIf a = 2 Then
                ' Columns 2 and 3 use the environmental palette, columns 0 and 1 the energy one.
                x += 408.1
                c = EnergyColour(benergy(a), True)
            ElseIf a = 3 Then
                x += 466.1
                c = EnergyColour(benergy(a), True)
            End If

            ' The arrow's top edge comes from the rating: 87 gives 99, so the arrow spans y 99 to
            ' 124.
            y = ScaleHeight(benergy(a))
            Dim b As New SolidBrush(c)

            Dim arrowpoint As New Drawing2D.GraphicsPath
            ' A diamond 25 wide and h high: left tip at mid-height, top and bottom points 12.5
            ' across, right point at 25. The rectangle below starts at x+13, inside the diamond,
            ' so the two fill as one pointed arrow.
            arrowpoint.AddPolygon(New PointF() {New PointF(x, y + h / Convert.ToSingle(2)), _
                 New PointF(x + Convert.ToSingle(25) / Convert.ToSingle(2), y), _
                 New PointF(x + Convert.ToSingle(25), y + h / Convert.ToSingle(2)), _
                 New PointF(x + Convert.ToSingle(25) / Convert.ToSingle(2), y + h)})

            g.FillPath(b, arrowpoint)
            g.DrawPath(New Pen(c, 1), arrowpoint)

            Dim rect As New Drawing2D.GraphicsPath
            ' The body runs from x+13 to x+56 and is 0.4 taller than the diamond, 0.2 above and
            ' below, covering the seam between them. For x 251.1 it spans 264.1 to 307.1, just
            ' left of the potential arrow at 309.
            rect.AddRectangle(New RectangleF(x + Convert.ToSingle(13), y - Convert.ToSingle(0.2), w, h + Convert.ToSingle(0.4)))
            g.FillPath(b, rect)
            g.DrawPath(New Pen(c, 1), rect)

            Dim eval As New Drawing2D.GraphicsPath
            ' These fills and the two "(92 plus)" labels don't depend on the pass and sit at x 5
            ' and 412, clear of the arrow columns, so each pass paints the same pixels.
            eval.AddRectangle(New RectangleF(5, 75, 50, 20))
            g.FillPath(New SolidBrush(EnergyColour(100, False)), eval)

            Dim cval As New Drawing2D.GraphicsPath
            cval.AddRectangle(New RectangleF(412, 75, 50, 20))
            g.FillPath(New SolidBrush(EnergyColour(100, True)), cval)

            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            ' White text goes on the energy A box and black text on the lighter environmental A
            ' box.
            g.DrawString("(92 plus)", New Font("arial", 7.5, FontStyle.Bold), New SolidBrush(Color.White), New PointF(5, 80))
            g.DrawString("(92 plus)", New Font("arial", 7.5, FontStyle.Bold), New SolidBrush(Color.Black), New PointF(412, 80))

            ' For Scotland the bottom strip under each half is blanked with white and given a bold
            ' Scotland caption.
            If SAP2005DataReducedData.Region = "Scotland" Then
                Dim eval1 As New Drawing2D.GraphicsPath
                eval1.AddRectangle(New RectangleF(5, 300, 200, 25))
                g.FillPath(New SolidBrush(Color.White), eval1)

                Dim cval1 As New Drawing2D.GraphicsPath
                cval1.AddRectangle(New RectangleF(412, 300, 200, 25))
                g.FillPath(New SolidBrush(Color.White), cval1)

                g.DrawString("Scotland", New Font("arial", 14, FontStyle.Bold), New SolidBrush(Color.Black), New PointF(5, 300))
                g.DrawString("Scotland", New Font("arial", 14, FontStyle.Bold), New SolidBrush(Color.Black), New PointF(412, 300))
            End If


            Dim gp As New Drawing2D.GraphicsPath
            Dim fo As New Font("arial", 16, FontStyle.Bold)

            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' The number is added as a path at 20 units with style 1 (bold), 14 right and 2 down
            ' from the truncated arrow corner, then filled white and outlined black; the 16-point
            ' Font supplies only the family. Rating 87 at x 251.1 and y 99 places the text at
            ' (265, 101).
            gp.AddString(benergy(a).ToString, fo.FontFamily, 1, 20, New PointF(CInt(Math.Truncate(x)) + 13 + 1, CInt(Math.Truncate(y)) + 2), StringFormat.GenericTypographic)
            fo.Dispose()
            g.FillPath(Brushes.White, gp)
            g.DrawPath(Pens.Black, gp)

        Next
        ' Letters are drawn after the arrows, so they sit above everything except the void banner.
        DrawLetters(g)

        ' Any rating above 100 or at or below 0 marks the certificate void. The arrows have
        ' already been drawn at clamped positions, and the banner is painted last so it covers the
        ' middle of the chart.
        If benergy(0) > 100 Or benergy(0) <= 0 Or
            benergy(1) > 100 Or benergy(1) <= 0 Or
            benergy(2) > 100 Or benergy(2) <= 0 Or
            benergy(3) > 100 Or benergy(3) <= 0 Then
            ''make the report useless - design graphical message

            Dim ErrorMessage_path As New Drawing2D.GraphicsPath
            ErrorMessage_path.AddRectangle(New Rectangle(40, 150, 700, 35))
            g.FillPath(New SolidBrush(Color.Yellow), ErrorMessage_path)
            ' The banner text is drawn after the yellow box, so it shows on top of it.
            g.DrawString("REPORT VOID - Missing inputs please regenerate.", New Font("arial", 20, FontStyle.Bold), New SolidBrush(Color.Red), New PointF(50, 150))

        End If

        g.Dispose()
        ' The PNG is written to SaveAs only after the Graphics is disposed, so every drawing
        ' operation has reached the bitmap.
        m.Save(SaveAs, Imaging.ImageFormat.Png)
        m.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the element summary as a flat string array, four entries per element: the label, in
    ''' Welsh when WelshEPC is set, the description, the cost rating and the CO2 rating, each rating
    ''' converted by RdSAP2009EPCHelper.StarRatings. Elements come in a fixed order and absent ones
    ''' are left out, so the row count varies. Walls, roof and floor may have several parts, stacked
    ''' in one cell with line feeds.
    ''' </summary>
    Private Function GetPropertyElements() As String()
        Dim RdSAPelements As New ArrayList
        Dim desc As String = ""
        Dim cost As String = ""
        Dim energy As String = ""

        ' Length is read directly, so RdWallsDescription must not be Nothing; an empty array skips
        ' the walls row. The cost and CO2 arrays are indexed in step with it, so they need at
        ' least as many items as the descriptions.
        If Me.objBanding.RdWallsDescription.Length > 0 Then
            For a As Integer = 0 To Me.objBanding.RdWallsDescription.Length - 1
                ' Each part adds a line to all three columns at once, keeping descriptions and
                ' ratings aligned line for line.
                desc &= Me.objBanding.RdWallsDescription(a) & vbLf
                cost &= RdSAP2009EPCHelper.StarRatings(Me.objBanding.RdWallsCostRating(a)) & vbLf
                energy &= RdSAP2009EPCHelper.StarRatings(Me.objBanding.RdWallsCO2Rating(a)) & vbLf
            Next
            If Me.SAP2005DataReducedData.WelshEPC Then
                RdSAPelements.Add("Waliau")
            Else
                RdSAPelements.Add("Walls")
            End If

            ' Trim drops the trailing line feed left by the loop: walls "A" and "B" give "A" &
            ' vbLf & "B" & vbLf, which trims to two lines.
            RdSAPelements.Add(desc.Trim)
            RdSAPelements.Add(cost.Trim)
            RdSAPelements.Add(energy.Trim)
        End If

        If Me.objBanding.RdRoofDescription.Length > 0 Then
            ' The accumulators are reset because they still hold the walls text.
            desc = ""
            cost = ""
            energy = ""
            For a As Integer = 0 To Me.objBanding.RdRoofDescription.Length - 1
                desc &= Me.objBanding.RdRoofDescription(a) & vbLf
                cost &= RdSAP2009EPCHelper.StarRatings(Me.objBanding.RdRoofCostRating(a)) & vbLf
                energy &= RdSAP2009EPCHelper.StarRatings(Me.objBanding.RdRoofCO2Rating(a)) & vbLf
            Next

            If Me.SAP2005DataReducedData.WelshEPC Then
                RdSAPelements.Add("To")
            Else
                RdSAPelements.Add("Roof")
            End If

            RdSAPelements.Add(desc.Trim)
            RdSAPelements.Add(cost.Trim)
            RdSAPelements.Add(energy.Trim)
        End If

        ' The floor is tested for Nothing rather than for a positive length.
        If Not IsNothing(Me.objBanding.RdFloorDescription) Then
            desc = ""
            cost = ""
            energy = ""
            For a As Integer = 0 To Me.objBanding.RdFloorDescription.Length - 1
                desc &= Me.objBanding.RdFloorDescription(a) & vbLf
                cost &= RdSAP2009EPCHelper.StarRatings(Me.objBanding.RdFloorCostRating(a)) & vbLf
                energy &= RdSAP2009EPCHelper.StarRatings(Me.objBanding.RdFloorCO2Rating(a)) & vbLf
            Next

            If Me.SAP2005DataReducedData.WelshEPC Then
                RdSAPelements.Add("Llawr")
            Else
                RdSAPelements.Add("Floor")
            End If

            RdSAPelements.Add(desc.Trim)
            RdSAPelements.Add(cost.Trim)
            RdSAPelements.Add(energy.Trim)
        End If

        ' Visual Basic treats a String compared with Nothing as compared with an empty string, so
        ' an empty description also leaves the row out.
        If Me.objBanding.WindowsDescription <> Nothing Then
            If Me.SAP2005DataReducedData.WelshEPC Then
                RdSAPelements.Add("Ffenestri")
            Else
                RdSAPelements.Add("Windows")
            End If

            RdSAPelements.Add(Me.objBanding.WindowsDescription)
            RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.WindowsCostRating))
            RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.WindowsCO2Rating))
        End If

        ' Main heating has at most two systems; the second appears only when its description is
        ' non-empty.
        If Me.objBanding.MHDescription <> Nothing Then

            If Me.SAP2005DataReducedData.WelshEPC Then
                RdSAPelements.Add("Prif ddull o wresogi")
            Else
                RdSAPelements.Add("Main heating")
            End If

            If Me.objBanding.MHDescription2 <> Nothing Then
                ' Both systems share one row, each description on its own line with its ratings on
                ' the matching line.
                RdSAPelements.Add(Me.objBanding.MHDescription & vbLf & Me.objBanding.MHDescription2)
                RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.MHCostRating) & vbLf & RdSAP2009EPCHelper.StarRatings(Me.objBanding.MHCostRating2))
                RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.MHCO2Rating) & vbLf & RdSAP2009EPCHelper.StarRatings(Me.objBanding.MHCO2Rating2))
            Else
                RdSAPelements.Add(Me.objBanding.MHDescription)
                RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.MHCostRating))
                RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.MHCO2Rating))
            End If
        End If

        ' The controls row is added when the first description is usable: non-empty and neither of
        ' the two excluded texts. And evaluates every comparison, with no short-circuit; all of
        ' them are string tests.
        If Me.objBanding.MHControlsDescription <> Nothing And Me.objBanding.MHControlsDescription <> "Not relevant (supplies DHW only)" And Me.objBanding.MHControlsDescription <> "**Welsh Text**" Then

            If Me.SAP2005DataReducedData.WelshEPC Then
                RdSAPelements.Add("Prif offer rheoli gwres")
            Else
                RdSAPelements.Add("Main heating controls")
            End If

            ' The second controls text is joined only when it is usable and differs from the
            ' first, so two systems with identical controls print one line.
            If Me.objBanding.MHControlsDescription2 <> Nothing And Me.objBanding.MHControlsDescription2 <> "Not relevant (supplies DHW only)" And Me.objBanding.MHControlsDescription2 <> "**Welsh Text**" And Me.objBanding.MHControlsDescription <> Me.objBanding.MHControlsDescription2 Then
                RdSAPelements.Add(Me.objBanding.MHControlsDescription & vbLf & Me.objBanding.MHControlsDescription2)
                RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.MHControlsCostRating) & vbLf & RdSAP2009EPCHelper.StarRatings(Me.objBanding.MHControlsCostRating2))
                RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.MHControlsCO2Rating) & vbLf & RdSAP2009EPCHelper.StarRatings(Me.objBanding.MHControlsCO2Rating2))
            Else
                RdSAPelements.Add(Me.objBanding.MHControlsDescription)
                RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.MHControlsCostRating))
                RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.MHControlsCO2Rating))
            End If
        ElseIf Me.objBanding.MHControlsDescription2 <> Nothing And Me.objBanding.MHControlsDescription2 <> "Not relevant (supplies DHW only)" And Me.objBanding.MHControlsDescription2 <> Me.objBanding.MHControlsDescription And Me.objBanding.MHControlsDescription2 <> "**Welsh Text**" Then

            ' Reached when the first controls description is empty or excluded but the second is
            ' usable: the row then shows only the second system's controls and ratings. A first
            ' description of "Not relevant (supplies DHW only)" with a second of "Programmer"
            ' prints just Programmer.
            If Me.SAP2005DataReducedData.WelshEPC Then
                RdSAPelements.Add("Prif offer rheoli gwres")
            Else
                RdSAPelements.Add("Main heating controls")
            End If

            RdSAPelements.Add(Me.objBanding.MHControlsDescription2)
            RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.MHControlsCostRating2))
            RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.MHControlsCO2Rating2))
        End If

        ' Secondary heating, hot water and lighting each add one row when their description is
        ' non-empty.
        If Me.objBanding.SHDescription <> Nothing Then
            If Me.SAP2005DataReducedData.WelshEPC Then
                RdSAPelements.Add("Gwres eilaidd")
            Else
                RdSAPelements.Add("Secondary heating")
            End If

            RdSAPelements.Add(Me.objBanding.SHDescription)
            RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.SHCostRating))
            RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.SHCO2Rating))
        End If
        If Me.objBanding.HWDescription <> Nothing Then
            If Me.SAP2005DataReducedData.WelshEPC Then
                RdSAPelements.Add("Dŵr poeth")
            Else
                RdSAPelements.Add("Hot water")
            End If

            RdSAPelements.Add(Me.objBanding.HWDescription)
            RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.HWCostRating))
            RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.HWCO2Rating))
        End If
        If Me.objBanding.LightingDescription <> Nothing Then
            If Me.SAP2005DataReducedData.WelshEPC Then
                RdSAPelements.Add("Goleuo")
            Else
                RdSAPelements.Add("Lighting")
            End If

            RdSAPelements.Add(Me.objBanding.LightingDescription)
            RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.LightingCostRating))
            RdSAPelements.Add(RdSAP2009EPCHelper.StarRatings(Me.objBanding.LightingCO2Rating))
        End If

        ' ReDim to Count - 1 gives an array of exactly Count items; with nothing added it is
        ' empty, and the report then prints no element rows.
        Dim desc2() As String
        ReDim desc2(RdSAPelements.Count - 1)

        For a = 0 To desc2.Length - 1
            ' Copies each ArrayList item, all of them strings, into the typed array that
            ' GenerateReport slices.
            desc2(a) = RdSAPelements(a)
        Next

        Return desc2

    End Function
    ''' <summary>
    ''' Builds the dwelling type phrase from its three parts: the position part, from DwellingType2
    ''' for houses and bungalows or DwellingType3 for anything else, then a space and the lower-case
    ''' building form. Unrecognised values pass through unchanged. When WelshEPC is set the English
    ''' phrase is replaced by an exact table lookup.
    ''' </summary>
    Private Function FormatDwellingType(ByVal DwellingType1 As String, ByVal DwellingType2 As String, ByVal DwellingType3 As String) As String
        Dim Type As String

        ' Only House and Bungalow use the built-form part; flats, maisonettes and any other or
        ' empty DwellingType1 take the floor-position part from DwellingType3.
        If DwellingType1 = "House" Or DwellingType1 = "Bungalow" Then
            Select Case DwellingType2
                Case "Detached"
                    Type = "Detached"
                Case "Semi-Detached"
                    Type = "Semi-detached"
                Case "Mid-Terrace"
                    Type = "Mid-terrace"
                Case "End-Terrace"
                    Type = "End-terrace"
                Case "Enclosed Mid-Terrace"
                    Type = "Enclosed mid-terrace"
                Case "Enclosed End-Terrace"
                    Type = "Enclosed end-terrace"
                Case Else
                    ' Unlisted forms are kept as given, capitalisation included.
                    Type = DwellingType2
            End Select
        Else
            Select Case DwellingType3
                Case "Basement"
                    Type = "Basement"
                Case "Ground-Floor"
                    Type = "Ground-floor"
                Case "Mid-Floor"
                    Type = "Mid-floor"
                Case "Top-Floor"
                    Type = "Top-floor"
                Case Else
                    Type = DwellingType3
            End Select
        End If
        ' The space is always added, so an empty position part still gives a leading space, as in
        ' " flat".
        Type &= " "
        ' House with Semi-Detached gives "Semi-detached house"; Flat with Mid-Floor gives
        ' "Mid-floor flat".
        Select Case DwellingType1
            Case "Bungalow"
                Type &= "bungalow"
            Case "Flat"
                Type &= "flat"
            Case "House"
                Type &= "house"
            Case "Maisonette"
                Type &= "maisonette"
            Case Else
                Type &= DwellingType1
        End Select

        ' The lookup is on the full English phrase, so only a phrase matching one of the listed
        ' cases exactly, letter for letter, can be translated.
        If Me.SAP2005DataReducedData.WelshEPC Then
            Select Case Type
                Case "Detached house"
                    Type = "Tŷ ar wahân"
                Case "Semi-detached house"
                    Type = "Tŷ pâr"
                Case "Mid-terrace house"
                    Type = "Tŷ canol teras"
                Case "End-terrace house"
                    Type = "Tŷ pen teras"
                ' Enclosed terrace types share the Welsh wording of the plain terrace types.
                Case "Enclosed mid-terrace house"
                    Type = "Tŷ canol teras"
                Case "Enclosed end-terrace house"
                    Type = "Tŷ pen teras"
                Case "Detached bungalow"
                    Type = "Byngalo ar wahân"
                Case "Semi-detached bungalow"
                    Type = "Byngalo pâr"
                Case "Mid-terrace bungalow"
                    Type = "Byngalo canol teras"
                Case "End-terrace bungalow"
                    Type = "Byngalo pen teras"
                Case "Enclosed mid-terrace bungalow"
                    Type = "Byngalo canol teras"
                Case "Enclosed end-terrace bungalow"
                    Type = "Byngalo pen teras"
                Case "Basement flat"
                    Type = "Fflat islawr"
                Case "Top-floor flat"
                    Type = "Fflat llawr uchaf"
                Case "Mid-floor flat"
                    Type = "Fflat llawr canol"
                Case "Ground-floor flat"
                    Type = "Fflat llawr isaf"
                Case "Basement maisonette"
                    Type = "Fflat deulawr islawr"
                Case "Top-floor maisonette"
                    Type = "Fflat deulawr llawr uchaf"
                Case "Mid-floor maisonette"
                    Type = "Fflat deulawr llawr canol"
                Case "Ground-floor maisonette"
                    Type = "Fflat deulawr llawr isaf"
                Case Else
                    ' Throws instead of falling back to English, so a Welsh certificate for an
                    ' unlisted dwelling type stops GenerateReport while the header block is built.
                    Throw New Exception("no welsh translation found for """ & Type & """")

            End Select
        End If

        Return Type

    End Function
    ''' <summary>
    ''' Draws the CO2-only chart for Scotland on a 371x340 bitmap: template, captions, the current
    ''' and potential arrows, then band boxes, letters, range labels and title bar from
    ''' Scotland_DrawLetters, and last the void banner for out-of-range ratings. The result is saved
    ''' at SaveAs as a PNG.
    ''' </summary>
    Private Sub Scotland_DrawEPC(ByVal template_epc As String, ByVal carbon_current As Integer, ByVal carbon_potential As Integer, ByVal SaveAs As String)

        ' Half the combined chart's width; GenerateReport scales it to 255x234, the same
        ' proportions.
        Dim m As New Bitmap(371, 340)
        Dim g As Graphics = Graphics.FromImage(m)
        g.Clear(Color.White)
        Dim img As Image = Image.FromFile(template_epc)
        g.DrawImage(img, 0, 0, 371, 340)
        img.Dispose()


        g.DrawString("Very environmentally friendly - lower CO   emissions", New Font("Arial", 7, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(7, 58), StringFormat.GenericTypographic)
        g.DrawString("Not environmentally friendly - higher CO   emissions", New Font("Arial", 7, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(7, 280), StringFormat.GenericTypographic)
        g.DrawString("2", New Font("Arial", 6, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(173, 283), StringFormat.GenericTypographic)
        g.DrawString("2", New Font("Arial", 6, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(174, 62), StringFormat.GenericTypographic)

        'Draw the Energy bar

        Dim benergy(1) As Integer

        benergy(0) = carbon_current
        benergy(1) = carbon_potential
        ' Same arrow geometry as DrawEPC with two columns only: current at x 251.1 and potential
        ' at 309, both in the environmental palette.
        For a = 0 To 1
            Dim h As Single = 25
            Dim w As Single = 43
            Dim x As Single = 251.1
            Dim y As Single = 315
            Dim c As Color = Color.Black
            If a = 0 Then c = EnergyColour(benergy(a), True)

            If a = 1 Then
                x += 57.9
                c = EnergyColour(benergy(a), True)
            End If

            y = ScaleHeight(benergy(a))
            Dim b As New SolidBrush(c)

            Dim arrowpoint As New Drawing2D.GraphicsPath
            arrowpoint.AddPolygon(New PointF() {New PointF(x, y + h / Convert.ToSingle(2)), _
                 New PointF(x + Convert.ToSingle(25) / Convert.ToSingle(2), y), _
                 New PointF(x + Convert.ToSingle(25), y + h / Convert.ToSingle(2)), _
                 New PointF(x + Convert.ToSingle(25) / Convert.ToSingle(2), y + h)})

            g.FillPath(b, arrowpoint)
            g.DrawPath(New Pen(c, 1), arrowpoint)

            Dim rect As New Drawing2D.GraphicsPath
            rect.AddRectangle(New RectangleF(x + Convert.ToSingle(13), y - Convert.ToSingle(0.2), w, h + Convert.ToSingle(0.4)))
            g.FillPath(b, rect)
            g.DrawPath(New Pen(c, 1), rect)

            Dim eval As New Drawing2D.GraphicsPath
            eval.AddRectangle(New RectangleF(5, 75, 50, 20))
            ' This box takes the energy palette's A colour and a white "(92 plus)";
            ' Scotland_DrawLetters later paints the environmental A box, at x 3 to 87 and y 71 to
            ' 97.5, over the whole of it.
            g.FillPath(New SolidBrush(EnergyColour(100, False)), eval)

            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            g.DrawString("(92 plus)", New Font("arial", 7.5, FontStyle.Bold), New SolidBrush(Color.White), New PointF(5, 80))

            Dim evalscot As New Drawing2D.GraphicsPath
            ' Blanks the template's bottom-left strip before the Scotland caption is written; it
            ' is repainted on each pass and lies left of the arrows.
            evalscot.AddRectangle(New RectangleF(4, 300, 200, 27))
            g.FillPath(New SolidBrush(Color.White), evalscot)

            g.DrawString("Scotland", New Font("arial", 14, FontStyle.Bold), New SolidBrush(Color.Black), New PointF(5, 300))

            Dim gp As New Drawing2D.GraphicsPath
            Dim fo As New Font("arial", 16, FontStyle.Bold)

            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            gp.AddString(benergy(a).ToString, fo.FontFamily, 1, 20, New PointF(CInt(Math.Truncate(x)) + 13 + 1, CInt(Math.Truncate(y)) + 2), StringFormat.GenericTypographic)
            fo.Dispose()
            g.FillPath(Brushes.White, gp)
            g.DrawPath(Pens.Black, gp)

        Next
        ' Called after the arrows. Its boxes end at x 246 and the arrows start at 251.1, so the
        ' two layers don't overlap.
        Scotland_DrawLetters(g)

        ' Only the two environmental ratings are checked; either one above 100 or at or below 0
        ' adds the void banner.
        If benergy(0) > 100 Or benergy(0) <= 0 Or benergy(1) > 100 Or benergy(1) <= 0 Then
            ''make the report useless - design graphical message

            Dim ErrorMessage_path As New Drawing2D.GraphicsPath
            ErrorMessage_path.AddRectangle(New Rectangle(40, 150, 700, 35))
            g.FillPath(New SolidBrush(Color.Yellow), ErrorMessage_path)
            g.DrawString("REPORT VOID - Missing inputs please regenerate.", New Font("arial", 20, FontStyle.Bold), New SolidBrush(Color.Red), New PointF(50, 150))


        End If


        g.Dispose()
        m.Save(SaveAs, Imaging.ImageFormat.Png)
        m.Dispose()

    End Sub
    ''' <summary>
    ''' Paints the Scotland chart's band scale: seven boxes A to G whose widths grow from 84 to 243
    ''' going down, coloured by EnergyColour with a sample rating from each band (100, 91, 80, 68,
    ''' 54, 38, 20), then range labels, the title bar and the letters.
    ''' </summary>
    Private Sub Scotland_DrawLetters(ByVal g As Graphics)
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        'Carbon
        Dim CarbonA_path As New Drawing2D.GraphicsPath
        ' Rows are about 30 apart and each 26.5 high, all starting at x 3.
        CarbonA_path.AddRectangle(New RectangleF(3, 71, 84, 26.5))
        g.FillPath(New SolidBrush(EnergyColour(100, True)), CarbonA_path)

        Dim CarbonB_path As New Drawing2D.GraphicsPath
        CarbonB_path.AddRectangle(New RectangleF(3, 101, 111, 26.5))
        g.FillPath(New SolidBrush(EnergyColour(91, True)), CarbonB_path)

        Dim CarbonC_path As New Drawing2D.GraphicsPath
        CarbonC_path.AddRectangle(New RectangleF(3, 130.5, 137, 26.5))
        g.FillPath(New SolidBrush(EnergyColour(80, True)), CarbonC_path)

        Dim CarbonD_path As New Drawing2D.GraphicsPath
        CarbonD_path.AddRectangle(New RectangleF(3, 160, 163, 26.5))
        g.FillPath(New SolidBrush(EnergyColour(68, True)), CarbonD_path)

        Dim CarbonE_path As New Drawing2D.GraphicsPath
        CarbonE_path.AddRectangle(New RectangleF(3, 190.5, 189.5, 26.5))
        g.FillPath(New SolidBrush(EnergyColour(54, True)), CarbonE_path)

        Dim CarbonF_path As New Drawing2D.GraphicsPath
        CarbonF_path.AddRectangle(New RectangleF(3, 220, 216, 26.5))
        g.FillPath(New SolidBrush(EnergyColour(38, True)), CarbonF_path)

        Dim CarbonG_path As New Drawing2D.GraphicsPath
        CarbonG_path.AddRectangle(New RectangleF(3, 250, 243, 26.5))
        g.FillPath(New SolidBrush(EnergyColour(20, True)), CarbonG_path)


        ' Each letter sits near the right end of its box, about 27 in from the edge; the letter
        ' path is built here but painted only at the end.
        Dim CarbonLetter_path As New Drawing2D.GraphicsPath
        Dim CarbonLetterFont As New Font("Arial", 23, FontStyle.Bold)
        CarbonLetter_path.AddString("A", CarbonLetterFont.FontFamily, 1, CarbonLetterFont.Size, New PointF(60, 71), StringFormat.GenericTypographic)
        CarbonLetter_path.AddString("B", CarbonLetterFont.FontFamily, 1, CarbonLetterFont.Size, New PointF(89, 101), StringFormat.GenericTypographic)
        CarbonLetter_path.AddString("C", CarbonLetterFont.FontFamily, 1, CarbonLetterFont.Size, New PointF(114, 130), StringFormat.GenericTypographic)
        CarbonLetter_path.AddString("D", CarbonLetterFont.FontFamily, 1, CarbonLetterFont.Size, New PointF(140, 159), StringFormat.GenericTypographic)
        CarbonLetter_path.AddString("E", CarbonLetterFont.FontFamily, 1, CarbonLetterFont.Size, New PointF(166, 189), StringFormat.GenericTypographic)
        CarbonLetter_path.AddString("F", CarbonLetterFont.FontFamily, 1, CarbonLetterFont.Size, New PointF(192, 220), StringFormat.GenericTypographic)
        CarbonLetter_path.AddString("G", CarbonLetterFont.FontFamily, 1, CarbonLetterFont.Size, New PointF(219, 249), StringFormat.GenericTypographic)

        Dim sCarbonLetterFont As New Font("Arial", 10, FontStyle.Bold)
        Dim fSpacing As Single = 9

        Dim CTextX As New Drawing2D.GraphicsPath

        ' The first five range labels go into one path, filled black at x 9.
        CTextX.AddString("(92 plus)", sCarbonLetterFont.FontFamily, 1, sCarbonLetterFont.Size, New PointF(fSpacing, 78), StringFormat.GenericTypographic)
        CTextX.AddString("(81-91)", sCarbonLetterFont.FontFamily, 1, sCarbonLetterFont.Size, New PointF(fSpacing, 108), StringFormat.GenericTypographic)
        CTextX.AddString("(69-80)", sCarbonLetterFont.FontFamily, 1, sCarbonLetterFont.Size, New PointF(fSpacing, 137), StringFormat.GenericTypographic)
        CTextX.AddString("(55-68)", sCarbonLetterFont.FontFamily, 1, sCarbonLetterFont.Size, New PointF(fSpacing, 166), StringFormat.GenericTypographic)
        CTextX.AddString("(39-54)", sCarbonLetterFont.FontFamily, 1, sCarbonLetterFont.Size, New PointF(fSpacing, 196), StringFormat.GenericTypographic)
        g.FillPath(Brushes.Black, CTextX)
        ' The F and G labels are drawn directly as white 8-point text over the two darkest greys.
        g.DrawString("(21-38)", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.White), New PointF(fSpacing, 227), StringFormat.GenericTypographic)
        g.DrawString("(1-20)", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.White), New PointF(fSpacing, 256), StringFormat.GenericTypographic)

        Dim barRe As New Drawing2D.GraphicsPath
        ' Title bar across the top, 363 wide; the caption leaves a gap after CO for the separately
        ' drawn subscript 2 at (234, 12).
        barRe.AddRectangle(New Rectangle(3, 3, 363, 27))
        g.FillPath(New SolidBrush(Color.FromArgb(0, 115, 187)), barRe)
        g.DrawString("Environmental Impact (CO ) Rating", New Font("Arial", 13, FontStyle.Bold), New SolidBrush(Color.White), New PointF(10, 6))
        g.DrawString("2", New Font("Arial", 10, FontStyle.Bold), New SolidBrush(Color.White), New PointF(234, 12))

        sCarbonLetterFont.Dispose()
        ' The letters are filled and outlined last, after the boxes and the title bar, so nothing
        ' covers them.
        g.FillPath(Brushes.White, CarbonLetter_path)
        g.DrawPath(Pens.Black, CarbonLetter_path)
    End Sub
    ''' <summary>
    ''' Draws one complete chart without a template, at 511x492; isCarbon chooses energy or
    ''' environmental, into a bitmap saved at SaveAs as a PNG image. No
    ''' range check is made here; NorthernIreland_ScaleHeight clamps out-of-range ratings to the
    ''' chart ends.
    ''' </summary>
    Private Sub NorthernIreland_DrawEPC(ByVal isCarbon As Boolean, ByVal Current As Integer, ByVal Potential As Integer, ByVal SaveAs As String)

        ' Nothing is loaded from a template: the frame, band boxes, letters, range labels and
        ' arrows are all drawn here on a white 511x492 bitmap.
        Dim small As New Bitmap(511, 492)

        Dim eval1path As Drawing2D.GraphicsPath
        Dim eval2path As Drawing2D.GraphicsPath
        Dim eval3path As Drawing2D.GraphicsPath
        Dim eval4path As Drawing2D.GraphicsPath
        Dim eval5path As Drawing2D.GraphicsPath
        Dim eval6path As Drawing2D.GraphicsPath
        Dim eval7path As Drawing2D.GraphicsPath
        Dim FontLetter As Font
        Dim g As Graphics = Graphics.FromImage(small)
        Dim path1 As Drawing2D.GraphicsPath
        Dim path2 As Drawing2D.GraphicsPath
        Dim path3 As Drawing2D.GraphicsPath
        Dim path4 As Drawing2D.GraphicsPath
        Dim path5 As Drawing2D.GraphicsPath
        Dim path6 As Drawing2D.GraphicsPath
        Dim path7 As Drawing2D.GraphicsPath

        g.Clear(Color.White)


        ' Frame: a 28-high header row, the body below, and a column from x 348 to 429 for the
        ' current arrow; the potential arrow uses the remaining 429 to 510.
        g.DrawRectangle(Pens.Black, New Rectangle(0, 0, 510, 28))
        g.DrawRectangle(Pens.Black, New Rectangle(0, 28, 510, 463))
        g.DrawRectangle(Pens.Black, New Rectangle(348, 0, 81, 491))
        g.DrawString("Current", New Font("Arial", 10, FontStyle.Bold), New SolidBrush(Color.Black), New PointF(365.4, 7), StringFormat.GenericTypographic)
        g.DrawString("Potential", New Font("Arial", 10, FontStyle.Bold), New SolidBrush(Color.Black), New PointF(440, 7), StringFormat.GenericTypographic)

        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias


        'box 1
        eval1path = New Drawing2D.GraphicsPath
        ' Seven band boxes, each 48 high and about 59 apart, widening by about 31 per row from 138
        ' to 327; colours come from EnergyColour with one sample rating per band, isCarbon
        ' choosing the palette.
        eval1path.AddRectangle(New Rectangle(6, 58, 138, 48))
        g.FillPath(New SolidBrush(EnergyColour(100, isCarbon)), eval1path)

        'box 2
        eval2path = New Drawing2D.GraphicsPath
        eval2path.AddRectangle(New Rectangle(6, 117, 169, 48))
        g.FillPath(New SolidBrush(EnergyColour(91, isCarbon)), eval2path)

        'box 3
        eval3path = New Drawing2D.GraphicsPath
        eval3path.AddRectangle(New Rectangle(6, 176, 201, 48))
        g.FillPath(New SolidBrush(EnergyColour(80, isCarbon)), eval3path)

        'box 4
        eval4path = New Drawing2D.GraphicsPath
        eval4path.AddRectangle(New Rectangle(6, 234, 233, 48))
        g.FillPath(New SolidBrush(EnergyColour(68, isCarbon)), eval4path)

        'box 5
        eval5path = New Drawing2D.GraphicsPath
        eval5path.AddRectangle(New Rectangle(6, 293, 265, 48))
        g.FillPath(New SolidBrush(EnergyColour(54, isCarbon)), eval5path)

        'box 6
        eval6path = New Drawing2D.GraphicsPath
        eval6path.AddRectangle(New Rectangle(6, 351, 296, 48))
        g.FillPath(New SolidBrush(EnergyColour(38, isCarbon)), eval6path)

        'box 7
        eval7path = New Drawing2D.GraphicsPath
        eval7path.AddRectangle(New Rectangle(6, 410, 327, 48))
        g.FillPath(New SolidBrush(EnergyColour(20, isCarbon)), eval7path)

        ' Band letters at 43 points, each filled white and outlined black, at x 15 in the top-left
        ' of their boxes.
        FontLetter = New Font("arial", 43, FontStyle.Bold)
        path1 = New Drawing2D.GraphicsPath
        path1.AddString("A", FontLetter.FontFamily, 1, FontLetter.Size, New PointF(15, 58), StringFormat.GenericTypographic)
        g.FillPath(Brushes.White, path1)
        g.DrawPath(Pens.Black, path1)
        path2 = New Drawing2D.GraphicsPath
        path2.AddString("B", FontLetter.FontFamily, 1, FontLetter.Size, New PointF(15, 117), StringFormat.GenericTypographic)
        g.FillPath(Brushes.White, path2)
        g.DrawPath(Pens.Black, path2)
        path3 = New Drawing2D.GraphicsPath
        path3.AddString("C", FontLetter.FontFamily, 1, FontLetter.Size, New PointF(15, 176), StringFormat.GenericTypographic)
        g.FillPath(Brushes.White, path3)
        g.DrawPath(Pens.Black, path3)
        path4 = New Drawing2D.GraphicsPath
        path4.AddString("D", FontLetter.FontFamily, 1, FontLetter.Size, New PointF(15, 234), StringFormat.GenericTypographic)
        g.FillPath(Brushes.White, path4)
        g.DrawPath(Pens.Black, path4)
        path5 = New Drawing2D.GraphicsPath
        path5.AddString("E", FontLetter.FontFamily, 1, FontLetter.Size, New PointF(15, 293), StringFormat.GenericTypographic)
        g.FillPath(Brushes.White, path5)
        g.DrawPath(Pens.Black, path5)
        path6 = New Drawing2D.GraphicsPath
        path6.AddString("F", FontLetter.FontFamily, 1, FontLetter.Size, New PointF(15, 351), StringFormat.GenericTypographic)
        g.FillPath(Brushes.White, path6)
        g.DrawPath(Pens.Black, path6)
        path7 = New Drawing2D.GraphicsPath
        path7.AddString("G", FontLetter.FontFamily, 1, FontLetter.Size, New PointF(15, 410), StringFormat.GenericTypographic)
        g.FillPath(Brushes.White, path7)
        g.DrawPath(Pens.Black, path7)
        FontLetter.Dispose()

        ' The same variable now holds a 26-point font for the range labels, placed 15 below the
        ' top of each box at x 50.
        FontLetter = New Font("arial", 26, FontStyle.Bold)

        'insert A text
        eval1path = New Drawing2D.GraphicsPath
        eval1path.AddString("92 plus", FontLetter.FontFamily, 1, FontLetter.Size, New PointF(50, 73), StringFormat.GenericTypographic)
        g.FillPath(Brushes.White, eval1path)
        g.DrawPath(Pens.Black, eval1path)
        'insert B text
        eval2path = New Drawing2D.GraphicsPath
        eval2path.AddString("81-91", FontLetter.FontFamily, 1, FontLetter.Size, New PointF(50, 132), StringFormat.GenericTypographic)
        g.FillPath(Brushes.White, eval2path)
        g.DrawPath(Pens.Black, eval2path)
        'insert C text
        eval3path = New Drawing2D.GraphicsPath
        eval3path.AddString("69-80", FontLetter.FontFamily, 1, FontLetter.Size, New PointF(50, 191), StringFormat.GenericTypographic)
        g.FillPath(Brushes.White, eval3path)
        g.DrawPath(Pens.Black, eval3path)
        'insert D text
        eval4path = New Drawing2D.GraphicsPath
        eval4path.AddString("55-68", FontLetter.FontFamily, 1, FontLetter.Size, New PointF(50, 249), StringFormat.GenericTypographic)
        g.FillPath(Brushes.White, eval4path)
        g.DrawPath(Pens.Black, eval4path)
        'insert E text
        eval5path = New Drawing2D.GraphicsPath
        eval5path.AddString("39-54", FontLetter.FontFamily, 1, FontLetter.Size, New PointF(50, 308), StringFormat.GenericTypographic)
        g.FillPath(Brushes.White, eval5path)
        g.DrawPath(Pens.Black, eval5path)
        'insert F text
        eval6path = New Drawing2D.GraphicsPath
        eval6path.AddString("21-38", FontLetter.FontFamily, 1, FontLetter.Size, New PointF(50, 366), StringFormat.GenericTypographic)
        g.FillPath(Brushes.White, eval6path)
        g.DrawPath(Pens.Black, eval6path)
        'insert G text
        eval7path = New Drawing2D.GraphicsPath
        eval7path.AddString("1-20", FontLetter.FontFamily, 1, FontLetter.Size, New PointF(50, 425), StringFormat.GenericTypographic)
        g.FillPath(Brushes.White, eval7path)
        g.DrawPath(Pens.Black, eval7path)

        FontLetter.Dispose()

        Dim benergy(1) As Integer

        benergy(0) = Current
        benergy(1) = Potential

        ' The two branches differ only in caption wording; both draw the same two arrows, coloured
        ' by EnergyColour with isCarbon.
        If Not isCarbon Then


            g.DrawString("Very energy efficient - lower running costs", New Font("Arial", 10, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(7, 35), StringFormat.GenericTypographic)
            g.DrawString("Not energy efficient - higher running costs", New Font("Arial", 10, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(7, 465), StringFormat.GenericTypographic)

            'Draw the Energy bar
            For a = 0 To 1
                ' A bigger arrow than on the other charts: 32 high with a 49-wide body.
                Dim h As Single = 32
                Dim w As Single = 49
                Dim x As Single = 361.1
                Dim y As Single = 442
                ' y comes from NorthernIreland_ScaleHeight: 75 gives 182.3636, so the arrow spans
                ' about 182 to 214.
                y = NorthernIreland_ScaleHeight(benergy(a))
                Dim c As Color = EnergyColour(benergy(a), isCarbon)
                If a = 1 Then
                    ' Current at 361.1 puts the body at 374.1 to 423.1, inside the 348-429 column;
                    ' potential at 441.1 puts it at 454.1 to 503.1, inside 429-510.
                    x = 441.1
                End If
                Dim b As New SolidBrush(c)

                Dim arrowpoint As New Drawing2D.GraphicsPath
                arrowpoint.AddPolygon(New PointF() {New PointF(x, y + h / Convert.ToSingle(2)), _
                    New PointF(x + Convert.ToSingle(25) / Convert.ToSingle(2), y), _
                    New PointF(x + Convert.ToSingle(25), y + h / Convert.ToSingle(2)), _
                    New PointF(x + Convert.ToSingle(25) / Convert.ToSingle(2), y + h)})

                g.FillPath(b, arrowpoint)
                g.DrawPath(New Pen(c, 1), arrowpoint)

                Dim rect As New Drawing2D.GraphicsPath
                rect.AddRectangle(New RectangleF(x + Convert.ToSingle(13), y - Convert.ToSingle(0.2), w, h + Convert.ToSingle(0.4)))
                g.FillPath(b, rect)
                g.DrawPath(New Pen(c, 1), rect)

                Dim gp As New Drawing2D.GraphicsPath
                Dim fo As New Font("arial", 26, FontStyle.Bold)

                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                ' The rating text uses the font's 26 units, 16 right of the truncated x and 2
                ' below y.
                gp.AddString(benergy(a).ToString, fo.FontFamily, 1, fo.Size, New PointF(CInt(Math.Truncate(x)) + 15 + 1, CInt(Math.Truncate(y)) + 2), StringFormat.GenericTypographic)
                fo.Dispose()
                g.FillPath(Brushes.White, gp)
                g.DrawPath(Pens.Black, gp)

            Next

        Else

            ' CO2 is written in full in these captions, with no separate subscript.
            g.DrawString("Very environmentally friendly - lower CO2 emissions", New Font("Arial", 10, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(7, 35), StringFormat.GenericTypographic)
            g.DrawString("Not environmentally friendly - higher CO2 emissions", New Font("Arial", 10, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(7, 465), StringFormat.GenericTypographic)
            For a = 0 To 1
                Dim h As Single = 32
                Dim w As Single = 49
                Dim x As Single = 361.1
                Dim y As Single = 442
                y = NorthernIreland_ScaleHeight(benergy(a))
                Dim c As Color = EnergyColour(benergy(a), isCarbon)
                If a = 1 Then
                    x = 441.1
                End If
                Dim b As New SolidBrush(c)

                Dim arrowpoint As New Drawing2D.GraphicsPath
                arrowpoint.AddPolygon(New PointF() {New PointF(x, y + h / Convert.ToSingle(2)), _
                    New PointF(x + Convert.ToSingle(25) / Convert.ToSingle(2), y), _
                    New PointF(x + Convert.ToSingle(25), y + h / Convert.ToSingle(2)), _
                    New PointF(x + Convert.ToSingle(25) / Convert.ToSingle(2), y + h)})

                g.FillPath(b, arrowpoint)
                g.DrawPath(New Pen(c, 1), arrowpoint)

                Dim rect As New Drawing2D.GraphicsPath
                rect.AddRectangle(New RectangleF(x + Convert.ToSingle(13), y - Convert.ToSingle(0.2), w, h + Convert.ToSingle(0.4)))
                g.FillPath(b, rect)
                g.DrawPath(New Pen(c, 1), rect)

                Dim gp As New Drawing2D.GraphicsPath
                Dim fo As New Font("arial", 26, FontStyle.Bold)

                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                gp.AddString(benergy(a).ToString, fo.FontFamily, 1, fo.Size, New PointF(CInt(Math.Truncate(x)) + 15 + 1, CInt(Math.Truncate(y)) + 2), StringFormat.GenericTypographic)
                fo.Dispose()
                g.FillPath(Brushes.White, gp)
                g.DrawPath(Pens.Black, gp)

            Next

        End If

        ' Disposes the Graphics first so all drawing has reached the bitmap, then writes the PNG
        ' to SaveAs.
        g.Dispose()
        small.Save(SaveAs, Imaging.ImageFormat.Png)
        small.Dispose()

    End Sub
    ''' <summary>
    ''' Northern Ireland counterpart of ScaleHeight for the 511x492 chart: a higher rating gives a
    ''' smaller y. Ratings of 1 or less clamp to 442 and ratings of 100 or more to 43; steps are
    ''' even inside each band, with a larger jump at each band edge.
    ''' </summary>
    Private Function NorthernIreland_ScaleHeight(ByVal value As Integer) As Single
        ' Band 1-20 runs from 442 down to 394, 48/19 or about 2.5263 per point.
        If value <= 1 Then Return 442
        If value = 2 Then Return 439.4737
        If value = 3 Then Return 436.9474
        If value = 4 Then Return 434.4211
        If value = 5 Then Return 431.8947
        If value = 6 Then Return 429.3684
        If value = 7 Then Return 426.8421
        If value = 8 Then Return 424.3158
        If value = 9 Then Return 421.7895
        If value = 10 Then Return 419.2632
        If value = 11 Then Return 416.7368
        If value = 12 Then Return 414.2105
        If value = 13 Then Return 411.6842
        If value = 14 Then Return 409.1579
        If value = 15 Then Return 406.6316
        If value = 16 Then Return 404.1053
        If value = 17 Then Return 401.5789
        If value = 18 Then Return 399.0526
        If value = 19 Then Return 396.5263
        If value = 20 Then Return 394.0
        ' Crossing from 20 to 21 jumps 11, from 394 to 383; band 21-38 then steps 49/17 or about
        ' 2.8824 per point down to 334.
        If value = 21 Then Return 383.0
        If value = 22 Then Return 380.1176
        If value = 23 Then Return 377.2353
        If value = 24 Then Return 374.3529
        If value = 25 Then Return 371.4706
        If value = 26 Then Return 368.5882
        If value = 27 Then Return 365.7059
        If value = 28 Then Return 362.8235
        If value = 29 Then Return 359.9412
        If value = 30 Then Return 357.0588
        If value = 31 Then Return 354.1765
        If value = 32 Then Return 351.2941
        If value = 33 Then Return 348.4118
        If value = 34 Then Return 345.5294
        If value = 35 Then Return 342.6471
        If value = 36 Then Return 339.7647
        If value = 37 Then Return 336.8824
        If value = 38 Then Return 334.0
        ' Band 39-54 runs from 325 to 277, 3.2 per point, so 45 gives 325 - 6 x 3.2 = 305.8.
        If value = 39 Then Return 325.0
        If value = 40 Then Return 321.8
        If value = 41 Then Return 318.6
        If value = 42 Then Return 315.4
        If value = 43 Then Return 312.2
        If value = 44 Then Return 309.0
        If value = 45 Then Return 305.8
        If value = 46 Then Return 302.6
        If value = 47 Then Return 299.4
        If value = 48 Then Return 296.2
        If value = 49 Then Return 293.0
        If value = 50 Then Return 289.8
        If value = 51 Then Return 286.6
        If value = 52 Then Return 283.4
        If value = 53 Then Return 280.2
        If value = 54 Then Return 277.0
        ' Band 55-68 runs from 266 to 219, 47/13 or about 3.6154 per point.
        If value = 55 Then Return 266
        If value = 56 Then Return 262.3846
        If value = 57 Then Return 258.7692
        If value = 58 Then Return 255.1538
        If value = 59 Then Return 251.5385
        If value = 60 Then Return 247.9231
        If value = 61 Then Return 244.3077
        If value = 62 Then Return 240.6923
        If value = 63 Then Return 237.0769
        If value = 64 Then Return 233.4615
        If value = 65 Then Return 229.8462
        If value = 66 Then Return 226.2308
        If value = 67 Then Return 222.6154
        If value = 68 Then Return 219.0
        ' Band 69-80 runs from 208 to 161, 47/11 or about 4.2727 per point.
        If value = 69 Then Return 208.0
        If value = 70 Then Return 203.7273
        If value = 71 Then Return 199.4545
        If value = 72 Then Return 195.1818
        If value = 73 Then Return 190.9091
        If value = 74 Then Return 186.6364
        If value = 75 Then Return 182.3636
        If value = 76 Then Return 178.0909
        If value = 77 Then Return 173.8182
        If value = 78 Then Return 169.5455
        If value = 79 Then Return 165.2727
        If value = 80 Then Return 161.0
        ' Band 81-91 runs from 150 to 102, 4.8 per point.
        If value = 81 Then Return 150.0
        If value = 82 Then Return 145.2
        If value = 83 Then Return 140.4
        If value = 84 Then Return 135.6
        If value = 85 Then Return 130.8
        If value = 86 Then Return 126.0
        If value = 87 Then Return 121.2
        If value = 88 Then Return 116.4
        If value = 89 Then Return 111.6
        If value = 90 Then Return 106.8
        If value = 91 Then Return 102.0
        ' Band 92-100 runs from 92 to 43, 6.125 per point.
        If value = 92 Then Return 92.0
        If value = 93 Then Return 85.875
        If value = 94 Then Return 79.75
        If value = 95 Then Return 73.625
        If value = 96 Then Return 67.5
        If value = 97 Then Return 61.375
        If value = 98 Then Return 55.25
        If value = 99 Then Return 49.125
        If value >= 100 Then Return 43.0
        Return 0.0
    End Function
    ''' <summary>
    ''' Formats a date for the header block. In Welsh it is the day as two digits, a space, a Welsh
    ''' month name picked by Month - 1 from the twelve-entry array, a space and the year as a
    ''' number: day 5 of month 3 gives "05" and the third name. Otherwise the current culture's long
    ''' date pattern is used.
    ''' </summary>
    Private Function FormatDate(ByVal value As Date) As String
        If Me.SAP2005DataReducedData.WelshEPC Then
            Dim months() As String = {"Ionawr", "Chwefror", "Mawrth" _
                     , "Ebrill", "Mai", "Mehefin" _
                     , "Gorffennaf", "Awst", "Medi" _
                     , "Hydref", "Tachwedd", "Rhagfyr"}

            ' Format "0#" pads to two digits, so day 5 prints as 05 and day 12 as 12.
            Dim out() As String = {value.Day.ToString("0#"), _
                " ", _
                months(value.Month - 1), _
                " ", _
                System.Convert.ToString(value.Year)}

            Return String.Concat(out)
        Else
            ' The English form follows the current thread culture, so its wording and order change
            ' with the machine's regional settings.
            Return value.ToLongDateString
        End If

    End Function

    ''' <summary>
    ''' Welsh version of DrawEPC on the same template: blue title bars, column headings, captions
    ''' and bottom strips are painted over the template in Welsh, then the four arrows, the letters
    ''' from DrawLetters and the void banner are drawn as in DrawEPC. It has no Scotland overlay.
    ''' </summary>
    Private Sub Welsh_DrawEPC(ByVal template_epc As String, ByVal sap_current As Integer, ByVal sap_potential As Integer, ByVal carbon_current As Integer, ByVal carbon_potential As Integer, ByVal SaveAs As String)

        Dim m As New Bitmap(776, 340)
        Dim g As Graphics = Graphics.FromImage(m)
        g.Clear(Color.White)
        Dim img As Image = Image.FromFile(template_epc)
        g.DrawImage(img, 0, 0, 776, 340)
        img.Dispose()

        ' Each title bar covers the template's heading across one half, 363 wide, at x 3 and 410.
        Dim barBe As New Drawing2D.GraphicsPath
        barBe.AddRectangle(New Rectangle(3, 3, 363, 27))
        g.FillPath(New SolidBrush(Color.FromArgb(0, 115, 187)), barBe)
        g.DrawString("Cyfraddiad Effeithlonrwydd Ynni", New Font("arial", 13, FontStyle.Bold), New SolidBrush(Color.White), New PointF(10, 6))

        Dim barRe As New Drawing2D.GraphicsPath
        barRe.AddRectangle(New Rectangle(410, 3, 363, 27))
        g.FillPath(New SolidBrush(Color.FromArgb(0, 115, 187)), barRe)
        g.DrawString("Cyfraddiad Effaith Amgylcheddol (CO )", New Font("arial", 13, FontStyle.Bold), New SolidBrush(Color.White), New PointF(415, 6))

        ' Subscript 2 placed in the gap after CO in the environmental title.
        g.DrawString("2", New Font("arial", 11, FontStyle.Bold), New SolidBrush(Color.White), New PointF(725, 12))


        ' White patches over the template's column headings, at the x of the arrows below: 253 and
        ' 308 for energy, 660 and 715 for environmental.
        Dim LabelCurrRating As New Drawing2D.GraphicsPath
        LabelCurrRating.AddRectangle(New Rectangle(253, 39, 53, 15))
        g.FillPath(New SolidBrush(Color.White), LabelCurrRating)
        g.DrawString("Cyfredol", New Font("arial", 9, FontStyle.Bold), New SolidBrush(Color.Black), New PointF(253, 39))

        Dim LabelPotRating As New Drawing2D.GraphicsPath
        LabelPotRating.AddRectangle(New Rectangle(310, 39, 54, 15))
        g.FillPath(New SolidBrush(Color.White), LabelPotRating)
        g.DrawString("Potensial", New Font("arial", 9, FontStyle.Bold), New SolidBrush(Color.Black), New PointF(308, 39))

        Dim LabelCarbonCurrRating As New Drawing2D.GraphicsPath
        LabelCarbonCurrRating.AddRectangle(New Rectangle(660, 39, 53, 15))
        g.FillPath(New SolidBrush(Color.White), LabelCarbonCurrRating)
        g.DrawString("Cyfredol", New Font("arial", 9, FontStyle.Bold), New SolidBrush(Color.Black), New PointF(660, 39))

        Dim LabelCarbonPotRating As New Drawing2D.GraphicsPath
        LabelCarbonPotRating.AddRectangle(New Rectangle(716, 39, 56, 15))
        g.FillPath(New SolidBrush(Color.White), LabelCarbonPotRating)
        g.DrawString("Potensial", New Font("arial", 9, FontStyle.Bold), New SolidBrush(Color.Black), New PointF(715, 39))

        ' Welsh captions at the same positions as DrawEPC's English ones; their subscript 2s sit
        ' at other x values because the Welsh wording is longer.
        g.DrawString("Ddim yn effeithlon o ran ynni - costau rhedeg uwch", New Font("Arial", 7, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(7, 280), StringFormat.GenericTypographic)
        g.DrawString("Effeithlon iawn o ran ynni - costau rhedeg is", New Font("Arial", 7, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(7, 58), StringFormat.GenericTypographic)
        g.DrawString("Amgylcheddol gyfeillgar iawn - allyriadau CO  is", New Font("Arial", 7, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(417, 58), StringFormat.GenericTypographic)
        g.DrawString("Ddim yn amgylcheddol gyfeillgar - allyriadau CO  uwch", New Font("Arial", 7, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(417, 280), StringFormat.GenericTypographic)
        g.DrawString("2", New Font("Arial", 6, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(602, 60), StringFormat.GenericTypographic)
        g.DrawString("2", New Font("Arial", 6, FontStyle.Italic), New SolidBrush(Color.Black), New PointF(617, 283), StringFormat.GenericTypographic)
        ' Each bottom strip is blanked, 310 and 305 wide, then given two lines of small text on
        ' the right and a bold caption at the left.
        Dim eval1path As New Drawing2D.GraphicsPath
        eval1path.AddRectangle(New RectangleF(5, 300, 310, 25))
        g.FillPath(New SolidBrush(Color.White), eval1path)
        g.DrawString("Cyfarwyddeb 2002/91/EC", New Font("arial", 9, FontStyle.Regular), New SolidBrush(Color.Black), New PointF(170, 300))
        g.DrawString("yr Undeb Ewropeaidd", New Font("arial", 9, FontStyle.Regular), New SolidBrush(Color.Black), New PointF(190, 313))
        g.DrawString("Cymru a Lloegr", New Font("arial", 14, FontStyle.Bold), New SolidBrush(Color.Black), New PointF(5, 300))

        Dim eval2path As New Drawing2D.GraphicsPath
        eval2path.AddRectangle(New RectangleF(412, 300, 305, 25))
        g.FillPath(New SolidBrush(Color.White), eval2path)
        g.DrawString("Cyfarwyddeb 2002/91/EC", New Font("arial", 9, FontStyle.Regular), New SolidBrush(Color.Black), New PointF(575, 300))
        g.DrawString("yr Undeb Ewropeaidd", New Font("arial", 9, FontStyle.Regular), New SolidBrush(Color.Black), New PointF(595, 313))
        g.DrawString("Cymru a Lloegr", New Font("arial", 14, FontStyle.Bold), New SolidBrush(Color.Black), New PointF(412, 300))


        Dim benergy(3) As Integer

        benergy(0) = sap_current
        benergy(1) = sap_potential
        benergy(2) = carbon_current
        benergy(3) = carbon_potential
        ' The same arrow loop as in DrawEPC: columns at 251.1, 309, 659.2 and 717.2, the energy
        ' palette for the first two and the environmental palette for the last two.
        For a = 0 To 3
            Dim h As Single = 25
            Dim w As Single = 43
            Dim x As Single = 251.1
            Dim y As Single = 315
            Dim c As Color = Color.Black
            If a = 0 Then c = EnergyColour(benergy(a), False)

            If a = 1 Then
                x += 57.9
                c = EnergyColour(benergy(a), False)
            ElseIf a = 2 Then
                x += 408.1
                c = EnergyColour(benergy(a), True)
            ElseIf a = 3 Then
                x += 466.1
                c = EnergyColour(benergy(a), True)
            End If

            y = ScaleHeight(benergy(a))
            Dim b As New SolidBrush(c)

            Dim arrowpoint As New Drawing2D.GraphicsPath
            arrowpoint.AddPolygon(New PointF() {New PointF(x, y + h / Convert.ToSingle(2)), _
                 New PointF(x + Convert.ToSingle(25) / Convert.ToSingle(2), y), _
                 New PointF(x + Convert.ToSingle(25), y + h / Convert.ToSingle(2)), _
                 New PointF(x + Convert.ToSingle(25) / Convert.ToSingle(2), y + h)})

            g.FillPath(b, arrowpoint)
            g.DrawPath(New Pen(c, 1), arrowpoint)

            Dim rect As New Drawing2D.GraphicsPath
            rect.AddRectangle(New RectangleF(x + Convert.ToSingle(13), y - Convert.ToSingle(0.2), w, h + Convert.ToSingle(0.4)))
            g.FillPath(b, rect)
            g.DrawPath(New Pen(c, 1), rect)

            Dim eval As New Drawing2D.GraphicsPath
            eval.AddRectangle(New RectangleF(5, 75, 50, 20))
            g.FillPath(New SolidBrush(EnergyColour(100, False)), eval)

            Dim cval As New Drawing2D.GraphicsPath
            cval.AddRectangle(New RectangleF(412, 75, 50, 20))
            g.FillPath(New SolidBrush(EnergyColour(100, True)), cval)

            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            g.DrawString("(92 plus)", New Font("arial", 7.5, FontStyle.Bold), New SolidBrush(Color.White), New PointF(5, 80))
            g.DrawString("(92 plus)", New Font("arial", 7.5, FontStyle.Bold), New SolidBrush(Color.Black), New PointF(412, 80))


            Dim gp As New Drawing2D.GraphicsPath
            Dim fo As New Font("arial", 16, FontStyle.Bold)

            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            gp.AddString(benergy(a).ToString, fo.FontFamily, 1, 20, New PointF(CInt(Math.Truncate(x)) + 13 + 1, CInt(Math.Truncate(y)) + 2), StringFormat.GenericTypographic)
            fo.Dispose()
            g.FillPath(Brushes.White, gp)
            g.DrawPath(Pens.Black, gp)

        Next
        ' The same letter layer as the English chart, drawn after the arrows.
        DrawLetters(g)

        ' The same range check as DrawEPC: any of the four ratings above 100 or at or below 0 adds
        ' the void banner.
        If benergy(0) > 100 Or benergy(0) <= 0 Or
            benergy(1) > 100 Or benergy(1) <= 0 Or
            benergy(2) > 100 Or benergy(2) <= 0 Or
            benergy(3) > 100 Or benergy(3) <= 0 Then
            ''make the report useless - design graphical message

            Dim ErrorMessage_path As New Drawing2D.GraphicsPath
            ErrorMessage_path.AddRectangle(New Rectangle(40, 150, 700, 35))
            g.FillPath(New SolidBrush(Color.Yellow), ErrorMessage_path)
            g.DrawString("REPORT VOID - Missing inputs please regenerate.", New Font("arial", 20, FontStyle.Bold), New SolidBrush(Color.Red), New PointF(50, 150))

        End If

        g.Dispose()
        ' Saved only after g.Dispose, as in the other chart methods.
        m.Save(SaveAs, Imaging.ImageFormat.Png)
        m.Dispose()
    End Sub

End Class
