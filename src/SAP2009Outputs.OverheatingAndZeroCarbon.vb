' Renders the overheating assessment and zero carbon home sections of the SAP 2009 PDF output as a
' sequence of PdfSharp drawing calls. These calls share class-level drawing state: the current
' vertical position intY, the rule end points intX and intX2, the column positions aCol, the
' graphics object objGFX and the pen objXPen. Both routines only print. Every derived figure is
' read ready-made from SAP2009XMLresults, and inputs come from SAP2009Data, apart from overhang
' widths, which are looked up by code in a database table. Each call draws at the current intY, so
' statement order is layout order. Option Compare Text makes string comparisons case-insensitive,
' and Option Strict Off permits implicit narrowing conversions and late binding.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.String
Imports System.Math
Imports System.Drawing.Color
Imports System.Drawing.SystemColors
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Imports RdSAP2009_991.SAP2009Calculations.sapMainHeatingFuel
Imports RdSAP2009_991.SAP2009Calculations

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

#Region "Save Overheating Certificate"

    ''' <summary>
    ''' Prints part 1, the inputs, then part 2, the calculation: two per-opening tables of glazing
    ''' shading and gains, followed by monthly rows for June, July and August, and finally the
    ''' overall band in red. Loops and monthly rows that advance intY by hand call PageHandler
    ''' afterwards, so long opening lists can run onto a new page.
    ''' </summary>
    Private Sub SaveOverheating(ByVal objData As SAP2009Data, ByVal objCalc As SAP2009XMLresults)
        DrawSectionHeading("1. Overheating Assessment Data")

        DrawStringC2("Region", objData.ITRegion, Nothing)
        DrawStringC2("Overshading", objData.Shading, Nothing)
        NewLine()

        ' A thin light-grey rule from intX to intX2 at the current intY, placed between two
        ' NewLine calls so it sits in its own gap; the same three-step pattern separates every
        ' block below.
        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
        NewLine()

        ' With Option Strict Off, + concatenates when both operands are strings and adds when both
        ' are numeric, so the printed value depends on the types of ITOrientation and
        ' WorstCaseOrientation.
        DrawStringC2("Front of Dwelling Orientation", objData.ITOrientation + objCalc.WorstCaseOrientation, Nothing)
        DrawStringC2("Night Ventilation", BooleanToYesNo(objData.ITNightVentilation), Nothing)
        NewLine()

        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
        NewLine()

        ' Effective Air Change Rate
        DrawStringY("Effective Air Change Rate", aCol(1), XFontStyle.Bold, 8, False)
        DrawStringC2("Effective Air Change Rate Known", BooleanToYesNo(objData.ITACHKnown), Nothing)
        ' The dwelling type and window opening rows appear only when the rate is not known; the
        ' air change value itself is printed in both cases.
        If Not objData.ITACHKnown Then
            DrawStringC2("Dwelling Type", objData.ITWindowOpening1, Nothing)
            DrawStringC2("Window Opening", objData.ITWindowOpening2, Nothing)
        End If
        DrawValueC2("Effective Air Change Rate (ach)", objData.ITACHValue, Nothing)
        NewLine()

        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
        NewLine()

        ' Curtains and Blinds
        DrawStringY("Curtains and Blinds", aCol(1), XFontStyle.Bold, 8, False)
        DrawStringC2("Curtains and Blinds", objData.ITCurtains, Nothing)
        DrawStringC2("Percent of Daylight Hours Curtains and Blinds Closed", objData.ITPercentage, Nothing)
        NewLine()

        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
        NewLine()

        ' Thermal Mass Parameter
        DrawStringC2("Thermal Mass Parameter (kJ/m²K)", RoundUp(objCalc.dblField35, 1), Nothing)
        NewLine()

        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
        ' Advances intY by a third of the 10 units a table row uses, leaving a smaller gap than
        ' NewLine before the overhang table.
        intY += 3.3333333333333335


        ' ******************************************************
        ' Table 1 Orientation
        ' ******************************************************
        Dim objOpeningSummer As SAP2009Data_Openings ' Table 1 Orientation
        Dim objOpeningSolar As SAP2009Data_Openings  ' Table 2 Solar Gains
        Dim objOpening As SAP2009Data_Openings

        ' Overhangs
        ' *********

        ' Table 1 Header
        DrawStringY("Overhangs", aCol(1), XFontStyle.Bold, 8, False)
        ' Header row for the overhang table; its last cell is drawn with DrawStringY, the same
        ' call the data rows below end with.
        DrawString("Orientation", aCol(1), XFontStyle.Underline, 8, False)
        DrawString("Overhang Type", aCol(2), CType(-1, XFontStyle), 8, False)
        DrawStringY("Overhang Ratio", aCol(6), CType(-1, XFontStyle), 8, False)

        ' intIndex counts glazing openings only, not positions in Openings. It indexes the objCalc
        ' per-opening arrays such as aOrientation.
        intIndex = 0
        ' Openings that are not glazing are skipped entirely and consume no index. For example,
        ' with Openings = [door, window A, window B], A reads array entry 0 and B reads entry 1.
        For Each objOpeningSummer In objData.Openings
            ' Is the Table 1 entry a Glazing Type
            If IsOpeningTypeGlazing(objOpeningSummer.OpeningTypeCode) Then

                ' **********************************************************
                ' Table 1 Data
                ' **********************************************************

                ' Get Table 1 - Orientation
                strTableName = "991 RdSAP2009-SAP_Orientation"
                strFieldName = "Orientation"
                ' The code is concatenated straight into the criteria text, so the lookup matches
                ' on that number's string form.
                strCriteria = "OrientationCode = " & CStr(objOpeningSummer.OrientationCode)
                ' if found then 
                If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                    ' Assign the found value
                    strOrientation = CStr(objResult)
                Else
                    ' otherwise set output to a null
                    strOrientation = vbNullString
                End If

                ' Get Table 1 - Overhang Width
                strTableName = "991 RdSAP2009-SAP_OverhangWidth"
                ' The width description is found by OverhangWidthCode; when sqlFindField finds no
                ' row, vbNullString is drawn, leaving the cell blank rather than stopping the
                ' report.
                strFieldName = "OverhangWidth"
                strCriteria = "OverhangWidthCode = " & CStr(objOpeningSummer.OverhangWidthCode)
                ' if found then 
                If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                    ' Assign the found value
                    strOverhangWidth = CStr(objResult)
                Else
                    ' otherwise set output to a null
                    strOverhangWidth = vbNullString
                End If


                ' Table 1 Orientation
                DrawString(objCalc.aOrientation(intIndex), aCol(1), XFontStyle.Regular, 8, False)
                ' Table 1 Overhang Width
                DrawString(strOverhangWidth, aCol(2), CType(-1, XFontStyle), 8, False)
                ' Table 1 Overhang Ratio
                DrawStringY(objOpeningSummer.OverhangRatio, aCol(6), CType(-1, XFontStyle), 8, False)

                ' Incremented only inside the glazing branch. This keeps intIndex in step with the
                ' arrays; moving it outside the If would shift every later row onto the wrong
                ' opening's figures.
                intIndex += 1
            End If
        Next objOpeningSummer

        NewLine()

        ' Solar Gains
        ' ***********

        DrawSectionHeading("2. Overheating Assessment Calculation")
        ' Worksheet references P1, 37 and P2 go in the third argument and print beside the values,
        ' which are rounded to two decimals for display.
        DrawStringC2("Summer Ventilation Heat Loss", RoundUp(objCalc.dblP1, 2), "P1")
        DrawStringC2("Transmission Heat Loss Coefficient", RoundUp(objCalc.dblField37, 2), "37")
        DrawStringC2("Summer Heat Loss Coefficient", RoundUp(objCalc.dblP2, 2), "P2")
        NewLine()


        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
        NewLine()

        ' Table 2 Header
        ' *************
        DrawStringY("Solar Shading", aCol(1), XFontStyle.Bold, 8, False)
        DrawString("Orientation", aCol(1), XFontStyle.Underline, 8, False)
        DrawString("Zblinds", aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString("Solar Access", aCol(3), CType(-1, XFontStyle), 8, False)
        DrawString("Zoverhangs", aCol(5), CType(-1, XFontStyle), 8, False)
        DrawStringY("Zsummer", aCol(7), CType(-1, XFontStyle), 8, False)

        ' Reset so the shading table starts again at array entry 0. Its rows therefore line up
        ' one-for-one with the overhang table's rows for the same glazing openings.
        intIndex = 0
        For Each objOpeningSolar In objData.Openings
            ' Is the Table 2 entry a Glazing Type
            If IsOpeningTypeGlazing(objOpeningSolar.OpeningTypeCode) Then

                ' **********************************************************
                ' TABLE 2 DATA
                ' **********************************************************

                ' Get Table 2 - Orientation
                strTableName = "991 RdSAP2009-SAP_Orientation"
                strFieldName = "Orientation"
                strCriteria = "OrientationCode = " & CStr(objOpeningSolar.OrientationCode)
                ' if found then 
                If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                    ' Assign the found value
                    strOrientation = CStr(objResult)
                Else
                    ' otherwise set output to a null
                    strOrientation = vbNullString
                End If

                ' Get Table 2 - Zblinds
                If objOpeningSolar.OpeningTypeCode = sapOpeningType.sapOpeningType_Window Then
                    ' Window openings take the dwelling-wide dblZBlinds, and every other glazing
                    ' type takes dblZBlindsR. The blinds factor therefore varies only by opening
                    ' type, not per opening.
                    dblZBlinds = objCalc.dblZBlinds
                Else
                    dblZBlinds = objCalc.dblZBlindsR
                End If

                ' ---------------------------------
                ' Row 1 - Table 2
                ' ---------------------------------

                ' Table 2 Orientation
                DrawString(objCalc.aOrientation(intIndex), aCol(1), XFontStyle.Regular, 8, False)
                ' Table 2 Zblinds
                DrawString(dblZBlinds, aCol(2), CType(-1, XFontStyle), 8, False)
                ' Table 2 Solar Access
                DrawString(objCalc.aZ(intIndex), aCol(3), CType(-1, XFontStyle), 8, False)
                ' Table 2 Zoverhangs
                DrawString(objCalc.aZOverhangs(intIndex), aCol(5), CType(-1, XFontStyle), 8, False)
                ' Table 2 Zsummer
                DrawString(RoundUp(objCalc.aZSummer(intIndex), 3), aCol(7), CType(-1, XFontStyle), 8, False)
                ' The blue P8 reference ends the row. intY is then moved by a fixed 10 and
                ' PageHandler is called, because this row does not end with DrawStringY.
                DrawStringBlue("(P8)", aCol(8), CType(-1, XFontStyle), 8, False)
                intY += 10
                PageHandler()

                intIndex += 1
            End If
        Next objOpeningSolar

        NewLine()
        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
        NewLine()

        ' ***********************
        ' Solar gains calculation
        ' ***********************

        ' Table 3 Header
        ' ************
        DrawStringY("Solar Gains (Calculation for July)", aCol(1), XFontStyle.Bold, 8, False)
        DrawString("Orientation", aCol(1), XFontStyle.Underline, 8, False)
        DrawString("Multiplier", aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString("Area (m²)", aCol(3), CType(-1, XFontStyle), 8, False)
        DrawString("Flux", aCol(4), CType(-1, XFontStyle), 8, False)
        DrawString("g", aCol(5), CType(-1, XFontStyle), 8, False)
        DrawString("FF", aCol(6), CType(-1, XFontStyle), 8, False)
        DrawString("Shading", aCol(7), CType(-1, XFontStyle), 8, False)
        DrawStringY("Gains (W)", aCol(8), CType(-1, XFontStyle), 8, False)

        ' ---------------------------------
        ' Row Data - Table 3
        ' ---------------------------------
        intIndex = 0
        ' Uses the same glazing filter and counting as the shading table, so row n here describes
        ' the same opening as row n there and reuses its aZSummer entry as the Shading column.
        For Each objOpening In objData.Openings
            ' Is the Table 3 entry a Glazing Type
            If IsOpeningTypeGlazing(objOpening.OpeningTypeCode) Then

                ' **********************************************************
                ' TABLE 3 DATA
                ' **********************************************************

                ' Get Table 3 - Orientation
                strTableName = "991 RdSAP2009-SAP_Orientation"
                strFieldName = "Orientation"
                strCriteria = "OrientationCode = " & CStr(objOpening.OrientationCode)
                ' if found then 
                If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                    ' Assign the found value
                    strOrientation = CStr(objResult)
                Else
                    ' otherwise set output to a null
                    strOrientation = vbNullString
                End If

                ' Get Table 3 - Zblinds
                If objOpening.OpeningTypeCode = sapOpeningType.sapOpeningType_Window Then
                    dblZBlinds = objCalc.dblZBlinds
                Else
                    dblZBlinds = objCalc.dblZBlindsR
                End If

                ' ---------------------------------
                ' Row 1 - Table 3
                ' ---------------------------------

                ' Table 3 Orientation
                DrawString(objCalc.aOrientation(intIndex), aCol(1), XFontStyle.Regular, 8, False)
                ' Table 3 Multiplier
                DrawString(objCalc.aMultiplier(intIndex), aCol(2), CType(-1, XFontStyle), 8, False)
                ' Table 3 Area
                DrawString(objOpening.Area, aCol(3), CType(-1, XFontStyle), 8, False)
                ' Table 3 Solar Flux
                DrawString(RoundUp(objCalc.aSF(intIndex), 0), aCol(4), CType(-1, XFontStyle), 8, False)
                ' Table 3 G
                DrawString(RoundSAP(objCalc.aG(intIndex)), aCol(5), CType(-1, XFontStyle), 8, False)
                ' Table 3 FF
                DrawString(objCalc.aFF(intIndex), aCol(6), CType(-1, XFontStyle), 8, False)
                ' Table 3 Zsummer
                DrawString(RoundUp(objCalc.aZSummer(intIndex), 3), aCol(7), CType(-1, XFontStyle), 8, False)
                ' Table 3 GsummerSolar
                DrawString(RoundUp(objCalc.aGSummerSolar(intIndex), 0), aCol(8), CType(-1, XFontStyle), 8, False)
                ' Per-opening July gains, rounded to whole watts and tagged P3. The monthly totals
                ' below come from aP3, not from summing these rounded cells.
                DrawStringBlue("(P3)", aCol(9), CType(-1, XFontStyle), 8, False)
                intY += 10
                PageHandler()

                intIndex += 1
            End If
        Next objOpening

        NewLine()
        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
        NewLine()

        ' Monthly Gains 
        ' *************
        DrawString("Jun", aCol(2), XFontStyle.Underline, 8, False)
        DrawString("Jul", aCol(3), CType(-1, XFontStyle), 8, False)
        DrawStringY("Aug", aCol(4), CType(-1, XFontStyle), 8, False)

        ' Solar Gains
        DrawString("Solar Gains (W)", aCol(1), XFontStyle.Regular, 8, False)
        ' Solar gains for each month are rounded to whole watts; only rows ending in
        ' DrawStringBlue move intY themselves and then call PageHandler.
        DrawString(RoundUp(objCalc.aP3(0), 0), aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString(RoundUp(objCalc.aP3(1), 0), aCol(3), CType(-1, XFontStyle), 8, False)
        DrawString(RoundUp(objCalc.aP3(2), 0), aCol(4), CType(-1, XFontStyle), 8, False)
        DrawStringBlue("(P3)", aCol(5), CType(-1, XFontStyle), 8, False)
        intY += 10

        PageHandler()

        ' Internal Gains
        DrawString("Internal Gains (W)", aCol(1), CType(-1, XFontStyle), 8, False)
        DrawString(RoundUp(objCalc.aInternalGains(0), 0), aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString(RoundUp(objCalc.aInternalGains(1), 0), aCol(3), CType(-1, XFontStyle), 8, False)
        DrawStringY(CStr(RoundUp(objCalc.aInternalGains(2), 0)), aCol(4), CType(-1, XFontStyle), 8, False)

        ' Total Summer Gains
        DrawString("Total Summer Gains (W)", aCol(1), CType(-1, XFontStyle), 8, False)
        ' Total gains P5 per month. Each total is rounded separately, so a printed total can
        ' differ by one from the sum of the printed solar and internal cells.
        DrawString(RoundUp(objCalc.aP5(0), 0), aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString(RoundUp(objCalc.aP5(1), 0), aCol(3), CType(-1, XFontStyle), 8, False)
        DrawString(RoundUp(objCalc.aP5(2), 0), aCol(4), CType(-1, XFontStyle), 8, False)
        DrawStringBlue("(P5)", aCol(5), CType(-1, XFontStyle), 8, False)
        intY += 10

        PageHandler()

        ' Summer Gain Loss Ratio
        ' ====================
        DrawString("Summer Gain/Loss Ratio", aCol(1), CType(-1, XFontStyle), 8, False)
        ' The gain-to-loss ratio is shown to two decimals per month.
        DrawString(RoundUp(objCalc.aP6(0), 2), aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString(RoundUp(objCalc.aP6(1), 2), aCol(3), CType(-1, XFontStyle), 8, False)
        DrawString(RoundUp(objCalc.aP6(2), 2), aCol(4), CType(-1, XFontStyle), 8, False)
        DrawStringBlue("(P6)", aCol(5), CType(-1, XFontStyle), 8, False)
        intY += 10

        PageHandler()

        ' Summer External Temperature
        ' ===========================
        DrawString("Mean Summer External Temperature (°C)", aCol(1), CType(-1, XFontStyle), 8, False)
        DrawString(RoundSAP(objCalc.aTESummer(0)), aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString(RoundSAP(objCalc.aTESummer(1)), aCol(3), CType(-1, XFontStyle), 8, False)
        DrawStringY(RoundSAP(objCalc.aTESummer(2)), aCol(4), CType(-1, XFontStyle), 8, False)

        ' Thermal Mass Parameter Temperature Increment
        ' ============================================
        DrawString("Thermal Mass Temperature Increment (°C)", aCol(1), CType(-1, XFontStyle), 8, False)
        ' A single dblTMass value is repeated in all three month columns; it has no monthly array.
        DrawString(RoundUp(objCalc.dblTMass, 2), aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString(RoundUp(objCalc.dblTMass, 2), aCol(3), CType(-1, XFontStyle), 8, False)
        DrawStringY(RoundUp(objCalc.dblTMass, 2), aCol(4), CType(-1, XFontStyle), 8, False)

        ' Threshold Temperature
        ' =====================
        DrawString("Threshold Temperature (°C)", aCol(1), CType(-1, XFontStyle), 8, False)
        ' Threshold temperature P7 for each month, to two decimals.
        DrawString(RoundUp(objCalc.aP7(0), 2), aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString(RoundUp(objCalc.aP7(1), 2), aCol(3), CType(-1, XFontStyle), 8, False)
        DrawString(RoundUp(objCalc.aP7(2), 2), aCol(4), CType(-1, XFontStyle), 8, False)
        DrawStringBlue("(P7)", aCol(5), CType(-1, XFontStyle), 8, False)
        intY += 10

        PageHandler()

        ' High Internal Temperature Level
        ' ===============================
        DrawString("Likelihood of High Internal Temperature", aCol(1), CType(-1, XFontStyle), 8, False)
        ' Shortens "Not Significant" to "Not Sig." in the month columns. Any other band text is
        ' printed unchanged, and the overall band at the end is printed in full.
        DrawString(Strings.Replace(objCalc.aITBand(0), "Not Significant", "Not Sig."), aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString(Strings.Replace(objCalc.aITBand(1), "Not Significant", "Not Sig."), aCol(3), CType(-1, XFontStyle), 8, False)
        DrawStringY(Strings.Replace(objCalc.aITBand(2), "Not Significant", "Not Sig."), aCol(4), CType(-1, XFontStyle), 8, False)

        NewLine()
        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
        NewLine()

        ' Overall High Internal Temperature Level
        ' =======================================
        DrawStringRed("Overall Likelihood of High Internal Temperature", aCol(1), XFontStyle.Bold, 8, False)
        ' ITBand is read from objCalc as is. The three monthly bands above are displayed but are
        ' not combined here.
        DrawStringRed(objCalc.ITBand, aCol(2), CType(-1, XFontStyle), 8, False)
    End Sub

#End Region

#Region "Save Existing Heat Cost Certificate"

    ''' <summary>
    ''' Writes the zero carbon home worksheet from the DER results in objCalc: the net CO2
    ''' emissions (ZC1 to ZC8) and the three tests the calculation made on them, the heat loss
    ''' parameter, the DER and the net emissions, then the overall result. A dwelling entered
    ''' without the zero carbon assessment gets a single row saying so.
    ''' </summary>
    Private Sub SaveZCHCertificate(ByVal objData As SAP2009Data, ByVal objCalc As SAP2009XMLresults)
        DrawSectionHeading("1. Net CO2 Emissions (kg/m²/year)")
        ' Without the zero carbon data only the heading and one "Not Assessed" row are drawn; the
        ' tests section is skipped.
        If Not objData.ZCpresent Then
            DrawStringC2("Zero Carbon Home", "Not Assessed", Nothing)
            Exit Sub
        End If

        DrawValueC2("Dwelling CO2 Emission Rate (DER)", objCalc.ZC1, "ZC1")
        DrawValueC2("CO2 Emissions from Appliances", objCalc.ZC2, "ZC2")
        DrawValueC2("CO2 Emissions from Cooking", objCalc.ZC3, "ZC3")
        DrawValueC2("Total CO2 Emissions", objCalc.ZC4, "ZC4")
        DrawValueC2("Offset from Biofuel CHP", objCalc.ZC5, "ZC5")
        DrawValueC2("Additional Electricity Generation (kWh/m²)", objCalc.ZC6, "ZC6")
        ' The displaced-electricity factor is printed without a ZC reference, since it is a factor
        ' applied rather than a numbered worksheet line.
        DrawValueC2("Emission Factor of Displaced Electricity", objCalc.ZCfactor, Nothing)
        DrawValueC2("Offset from Additional Generation", objCalc.ZC7, "ZC7")
        DrawValueC2("Net CO2 Emissions", objCalc.ZC8, "ZC8")
        NewLine()

        DrawSectionHeading("2. Zero Carbon Home Tests")
        DrawString("Test", aCol(1), XFontStyle.Underline, 8, False)
        DrawString("Value", aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString("Maximum", aCol(4), CType(-1, XFontStyle), 8, False)
        DrawStringY("Passed", aCol(6), CType(-1, XFontStyle), 8, False)

        ' Each test row shows value, maximum and result. The pass flags are read from objCalc
        ' rather than worked out here, so the printed maxima are display text only.
        DrawString("Heat Loss Parameter (HLP)", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(RoundSAP(objCalc.dblField40), aCol(2), CType(-1, XFontStyle), 8, False)
        ' This literal maximum is not used in any comparison; changing it alters only the printed
        ' text, not ZCpassHLP.
        DrawString("0.8", aCol(4), CType(-1, XFontStyle), 8, False)
        DrawStringY(BooleanToYesNo(objCalc.ZCpassHLP), aCol(6), CType(-1, XFontStyle), 8, False)

        DrawString("Dwelling CO2 Emission Rate (DER)", aCol(1), CType(-1, XFontStyle), 8, False)
        ' This row prints DERValue through RoundSAP, while the ZC1 row above prints objCalc.ZC1
        ' through DrawValueC2. The two DER figures come from separate fields.
        DrawString(RoundSAP(objCalc.DERValue), aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString("0", aCol(4), CType(-1, XFontStyle), 8, False)
        DrawStringY(BooleanToYesNo(objCalc.ZCpassDER), aCol(6), CType(-1, XFontStyle), 8, False)

        DrawString("Net CO2 Emissions", aCol(1), CType(-1, XFontStyle), 8, False)
        ' The net emissions test shows ZC8 again, here through RoundSAP, against a printed maximum
        ' of 0.
        DrawString(RoundSAP(objCalc.ZC8), aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString("0", aCol(4), CType(-1, XFontStyle), 8, False)
        DrawStringY(BooleanToYesNo(objCalc.ZCpassCO2), aCol(6), CType(-1, XFontStyle), 8, False)

        NewLine()
        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
        NewLine()

        DrawStringRed("Zero Carbon Home", aCol(1), XFontStyle.Bold, 8, False)
        ' The overall result prints ZCpass from objCalc in red. It is read directly rather than
        ' combined from the three test flags above.
        DrawStringRed(BooleanToYesNo(objCalc.ZCpass), aCol(2), CType(-1, XFontStyle), 8, False)
    End Sub

#End Region

End Class
