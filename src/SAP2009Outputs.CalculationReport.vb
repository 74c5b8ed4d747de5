' Draws the calculation worksheet for a dwelling into a PDF with PdfSharp, reading results that
' the SAP2009Calculations side has already worked out and writing them one row at a time under
' numbered section headings. SaveCalculations reads an input record (SAP2009Data) for labels and
' for the choice of branch, and a results record (SAP2009XMLresults) for every figure. It draws
' through drawing state kept on the class (objGFX, objDoc, objPage, objFont, objXPen, intX, intX2,
' intY, aCol, strFontName), so each call continues from where the previous one left the cursor.
' The output type decides how the report ends: RHI stops after a heat demand summary, FEE stops
' after fabric energy efficiency, and any other type starts a new page and passes control to the
' individual or community continuation. Option Compare Text makes every string comparison here
' case-insensitive, including the Select Case on heating duration and the orientation name checks.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports PdfSharp.Drawing
Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    ''' <summary>
    ''' Writes sections 1 to 8 in a fixed order, and each block moves the shared cursor on for the
    ''' next one, so reordering blocks reorders the page. objCalc is passed ByRef, but this method
    ''' only reads from it before handing it on. A table row is built from DrawString calls at aCol
    ''' positions and is closed by a DrawStringY call in its last column. Labels such as "(6a)" are
    ''' drawn with DrawStringYBlue in the reference column.
    ''' </summary>
    Private Sub SaveCalculations(ByVal intOutputType As sapOutputType, ByVal objData As SAP2009Calculations.SAP2009Data, ByRef objCalc As SAP2009Calculations.SAP2009XMLresults)
        ' intItem indexes floors, fabric elements and openings in the per-item tables. intC1
        ' indexes months in the solar gains table.
        Dim intItem As Integer
        Dim intC1 As Integer

        DrawSectionHeading("1. Overall Dwelling Dimensions")
        ' Each section's bookmark is added right after its heading is drawn, so it points at
        ' objPage as it stands at that moment.
        objDoc.Outlines.Add("1. Overall Dwelling Dimensions", objPage, True)
        ' Only the first heading cell passes XFontStyle.Bold. objFont is reset to 8pt Regular
        ' below, before any data rows are drawn.
        DrawString("Floor Name", aCol(1), XFontStyle.Bold, 8, False)
        DrawString("Area (m²)", aCol(2), , 8, False)
        DrawString("Height (m)", aCol(3), , 8, False)
        DrawStringY("Volume (m³)", aCol(4), , 8, False)
        objFont = New XFont(strFontName, 8, XFontStyle.Regular)
        ' The loop runs over aField1's length, so aFieldFloorName, aField2 and aField3 must have
        ' at least as many entries. When aField1 is empty, no floor rows are drawn and only the
        ' totals (4) and (5) follow.
        For intItem = 0 To objCalc.aField1.Length - 1
            DrawString(objCalc.aFieldFloorName(intItem), aCol(1), , 8, False)
            DrawString(objCalc.aField1(intItem), aCol(2), , 8, False)
            DrawString(objCalc.aField2(intItem), aCol(3), , 8, False)
            DrawStringY(CStr(objCalc.aField3(intItem)), aCol(4), , 8, False)
        Next
        ' The totals come straight from the results record. They are not summed from the rows
        ' drawn above.
        DrawValueC2("Total Floor Area (TFA)", objCalc.dblField4, "4")
        DrawValueC4("Dwelling Volume", objCalc.dblField5, "5")
        NewLine()

        DrawSectionHeading("2. Ventilation Rate")
        objDoc.Outlines.Add("2. Ventilation Rate", objPage, True)
        DrawString("Main", aCol(2), XFontStyle.Bold, 8, False)
        DrawString("Secondary", aCol(3), , 8, False)
        DrawString(TB_SOURCE_OTHER, aCol(4), , 8, False)
        DrawString("Total", aCol(5), , 8, False)
        DrawStringY("m³ per hour", aCol(6), , 8, False)

        ' This is a second heading line under "Main" and "Secondary", so those columns read "Main
        ' Heating" and "Secondary Heating".
        DrawString("Heating", aCol(2), XFontStyle.Bold, 8, False)
        DrawStringY("Heating", aCol(3), , 8, False)
        DrawString("Number of Chimneys", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objData.NoOfChimneysMH, aCol(2), , 8, False)
        DrawString(objData.NoOfChimneysSH, aCol(3), , 8, False)
        DrawString(objData.NoOfChimneysOther, aCol(4), , 8, False)
        ' Adds the three input counts inline for the Total column. The m³ per hour value beside it
        ' comes from the results (6a) and is not worked out here.
        DrawString(objData.NoOfChimneysMH + objData.NoOfChimneysSH + objData.NoOfChimneysOther, aCol(5), , 8, False)
        DrawString(objCalc.intField6a, aCol(6), , 8, False)
        DrawStringYBlue("(6a)", aCol(7), , 8, False)
        DrawString("Number of Open Flues", aCol(1), , 8, False)
        DrawString(objData.NoOfFluesMH, aCol(2), , 8, False)
        DrawString(objData.NoOfFluesSH, aCol(3), , 8, False)
        DrawString(objData.NoOfFluesOther, aCol(4), , 8, False)
        DrawString(objData.NoOfFluesMH + objData.NoOfFluesSH + objData.NoOfFluesOther, aCol(5), , 8, False)
        DrawString(objCalc.intField6b, aCol(6), , 8, False)
        DrawStringYBlue("(6b)", aCol(7), , 8, False)
        DrawString("Number of Intermittent Fans", aCol(1), , 8, False)
        ' Fans, vents and flueless fires have no main, secondary or other split, so only the Total
        ' and m³ per hour columns are filled.
        DrawString(objData.NoOfFans, aCol(5), , 8, False)
        DrawString(objCalc.intField7a, aCol(6), , 8, False)
        DrawStringYBlue("(7a)", aCol(7), , 8, False)
        DrawString("Number of Passive Vents", aCol(1), , 8, False)
        DrawString(objData.NoOfVents, aCol(5), , 8, False)
        DrawString(objCalc.intField7b, aCol(6), , 8, False)
        DrawStringYBlue("(7b)", aCol(7), , 8, False)
        DrawString("Number of Flueless Gas Fires", aCol(1), , 8, False)
        DrawString(objData.NoOfGasFires, aCol(5), , 8, False)
        DrawString(objCalc.intField7c, aCol(6), , 8, False)
        DrawStringYBlue("(7c)", aCol(7), , 8, False)
        DrawString("Infiltration Due to Chimneys, Flues, Fans, PSVs (ach)", aCol(1), , 8, False)
        DrawString(RoundSAP(objCalc.dblField8), aCol(6), , 8, False)
        DrawStringYBlue("(8)", aCol(7), , 8, False)
        DrawString("Pressure Test Type", aCol(1), , 8, False)
        DrawStringY(objData.PressureTestType, aCol(2), , 8, False)
        ' The two branches show different figures. With a pressure test, only the measured q50
        ' value (17) is shown. Without one, the component-based estimate rows (9) to (16) are
        ' shown instead. Row (18) follows in either case.
        If objData.PressureTestType <> PRESSURE_TEST_NONE Then
            DrawString("Pressure Test Value (q50)", aCol(1), , 8, False)
            DrawString(objCalc.dblField17, aCol(6), , 8, False)
            DrawStringYBlue("(17)", aCol(7), , 8, False)
        Else
            DrawValueC2("Number of Storeys", objCalc.intField9, "9")
            DrawValueC2("Additional Infiltration", objCalc.dblField10, "10")
            DrawValueC2("Structural Infiltration", objCalc.dblField11, "11")
            DrawValueC2("Suspended Wooden Floor", objCalc.dblField12, "12")
            DrawValueC2("Draught Lobby", objCalc.dblField13, "13")
            DrawValueC2("Percent Draught Stripped", objCalc.intField14, "14")
            DrawValueC2("Window Infiltration", objCalc.dblField15, "15")
            DrawValueC2("Infiltration Rate", objCalc.dblField16, "16")
        End If
        DrawValueC6("Infiltration Rate", RoundSAP(objCalc.dblField18), "18")
        DrawValueC2("Number of Sheltered Sides", objCalc.dblField19, "19")
        DrawValueC2("Shelter Factor", objCalc.dblField20, "20")
        DrawValueC6("Infiltration Rate Incorporating Shelter Factor", objCalc.dblField21, "21")
        ' The first monthly heading of this section. The "Total" column is filled only for rows
        ' that pass an annual value as the fourth argument, here (22), (22a) and (22b).
        DrawMonthlyHeadings(True, "Total")
        DrawMonthlyValues("Wind Speed", objCalc.aField22, "22", objCalc.dblField22)
        DrawMonthlyValues("Wind Factor", objCalc.aField22a, "22a", objCalc.dblField22a)
        DrawMonthlyValues("Adjusted Infiltration Rate", objCalc.aField22b, "22b", objCalc.dblField22b)
        DrawString("Ventilation Type", aCol(1), , 8, False)
        DrawStringY(objData.VentilationType, aCol(2), , 8, False)
        ' The system air change rate (23b) appears only when the ventilation type passes IsMEV.
        ' The heat recovery efficiency (23c) appears only when it passes IsMVHR. A type can pass
        ' both checks and show both rows.
        If IsMEV(objData.VentilationType) Then
            DrawValueC6("Air Change Rate Through System", objCalc.dblField23b, "23b")
        End If
        If IsMVHR(objData.VentilationType) Then
            DrawValueC6("MVHR Efficiency (%)", objCalc.dblField23c, "23c")
        End If
        ' No annual value is passed, so the Total column stays empty for the effective air change
        ' rate (25).
        DrawMonthlyValues("Effective Air Change Rate", objCalc.aField25, "25")
        NewLine()

        DrawSectionHeading("3. Heat Losses and Heat Loss Parameter")
        objDoc.Outlines.Add("3. Heat Losses and Heat Loss Parameter", objPage, True)
        ' The fabric table uses a two-line heading, with names on the first line and units on the
        ' second, across nine columns. Column 9 holds each element's reference number.
        DrawString("Element Name", aCol(1), XFontStyle.Bold, 8, False)
        DrawString("Gross", aCol(2), , 8, False)
        DrawString("Openings", aCol(3), , 8, False)
        DrawString("Net", aCol(4), , 8, False)
        DrawString("U-Value", aCol(5), , 8, False)
        DrawString("A x U", aCol(6), , 8, False)
        DrawString("k-Value", aCol(7), , 8, False)
        DrawStringY("A x K", aCol(8), , 8, False)
        DrawString("Area (m²)", aCol(2), , 8, False)
        DrawString("(m²)", aCol(3), , 8, False)
        DrawString("Area (m²)", aCol(4), , 8, False)
        DrawString("(W/m²K)", aCol(5), , 8, False)
        DrawString("(W/K)", aCol(6), , 8, False)
        DrawString("(kJ/m²K)", aCol(7), , 8, False)
        DrawStringY("(kJ/K)", aCol(8), , 8, False)
        objFont = New XFont(strFontName, 8, XFontStyle.Regular)
        ' aField26ElementName sets the row count, so every parallel aField26 array must be at
        ' least that long.
        For intItem = 0 To objCalc.aField26ElementName.Length - 1
            DrawString(objCalc.aField26ElementName(intItem), aCol(1), , 8, False)
            ' Gross area, openings, U-value, A x U, k-value and A x K are left blank when zero or
            ' negative. Net area is printed on every row, rounded with RoundUp to 4 places.
            If objCalc.aField26AreaGross(intItem) > 0 Then
                DrawString(objCalc.aField26AreaGross(intItem), aCol(2), , 8, False)
            End If
            If objCalc.aField26AreaOpenings(intItem) > 0 Then
                DrawString(objCalc.aField26AreaOpenings(intItem), aCol(3), , 8, False)
            End If
            DrawString(RoundUp(objCalc.aField26AreaNet(intItem), 4), aCol(4), , 8, False)
            If objCalc.aField26UValue(intItem) > 0 Then
                DrawString(RoundSAP(objCalc.aField26UValue(intItem)), aCol(5), , 8, False)
            End If
            If objCalc.aField26AU(intItem) > 0 Then
                DrawString(RoundSAP(objCalc.aField26AU(intItem)), aCol(6), , 8, False)
            End If
            If objCalc.aField26KValue(intItem) > 0 Then
                DrawString(RoundSAP(objCalc.aField26KValue(intItem)), aCol(7), , 8, False)
            End If
            If objCalc.aField26AK(intItem) > 0 Then
                DrawString(RoundSAP(objCalc.aField26AK(intItem)), aCol(8), , 8, False)
            End If
            ' The reference label comes per element from aField26SAPFieldNumber, so different
            ' elements can carry different worksheet numbers.
            DrawStringYBlue("(" & objCalc.aField26SAPFieldNumber(intItem) & ")", aCol(9), , 8, False)
        Next
        DrawValueC2("Total Area of External Elements (m²)", objCalc.dblField31, "31")
        'Calculation 3.1 - Internal heat losses - not applicable in SAP 12/2009.
        DrawValueC2("Fabric Heat Loss (W/K)", objCalc.dblField33, "33")
        DrawValueC2("Heat Capacity (Cm)", objCalc.dblField34, "34")
        DrawValueC2("Thermal Mass Parameter (TMP)", objCalc.dblField35, "35")
        DrawValueC2("Thermal Bridges", objCalc.dblField36, "36")
        DrawValueC2("Total Fabric Heat Loss", objCalc.dblField37, "37")
        ' "Average" heads the last column here. The annual figures passed for (39) and (40) fill
        ' that column, while (38) and (41) leave it empty.
        DrawMonthlyHeadings(True, "Average")
        DrawMonthlyValues("Ventilation Heat Loss", objCalc.aField38, "38")
        DrawMonthlyValues("Heat Transfer Coefficient (W/K)", objCalc.aField39, "39", objCalc.dblField39)
        DrawMonthlyValues("Heat Loss Parameter (HLP)", objCalc.aField40, "40", objCalc.dblField40)
        ' Day counts are drawn with the integer variant, so they are not shown as decimals.
        DrawMonthlyValuesInt("Number of Days in Month", objCalc.aField41, "41")
        NewLine()

        ' This block is drawn only when intType is not FEE and the boiler efficiency source is a
        ' package. It shows plant sizing details before section 4.
        If intType <> sapOutputType.sapOutputType_FEE And IsBoilerEfficiencySourcePackage(objData.BoilerSelect) Then
            ' Turns the duration code into text. "11" means 9 hours on weekdays and 24 hours at
            ' weekends. Any other code leaves strHeatingDuration with the value it already had,
            ' because it is a class field and not a local.
            Select Case objCalc.strHeatingDuration
                Case "24"
                    strHeatingDuration = "24 hours per day"
                Case "16"
                    strHeatingDuration = "16 hours per day"
                Case "11"
                    strHeatingDuration = "9 hours during week days, 24 hours during weekend days"
                Case "V"
                    strHeatingDuration = "Variable"
            End Select
            ' The sub-heading is "Heat Pump" for a heat pump database source, and
            ' "Micro-Cogeneration" for any other package source.
            If IsBoilerEfficiencySourceDatabase_HeatPump(objData.BoilerSelect) Then
                DrawStringY("Heat Pump", aCol(1), XFontStyle.Bold, 8, False)
            Else
                DrawStringY("Micro-Cogeneration", aCol(1), XFontStyle.Bold, 8, False)
            End If
            DrawValueC2("Design Heat Loss (W)", objCalc.dblDesignHeatLoss)
            DrawValueC2("Plant Size Ratio", objCalc.dblPSR)
            DrawStringC2("Service Provision", objCalc.strServiceProvision)
            DrawStringC2("DHW Vessel", objCalc.strHWVessel)
            DrawStringC2("Heating Duration", strHeatingDuration)
            ' Running hours are shown only for heat pumps with a positive value. Math.Round with 0
            ' digits rounds halves to even, so 1234.5 prints as 1234 and 1235.5 prints as 1236.
            If IsBoilerEfficiencySourceDatabase_HeatPump(objData.BoilerSelect) And objCalc.dblHhp > 0 Then
                DrawValueC2("Running Hours per Year", Math.Round(objCalc.dblHhp, 0))
            End If
            DrawValueC2("Space Heating Efficiency", objCalc.dblField206)
            NewLine()
        End If

        DrawSectionHeading("4. Water Heating Energy Requirement")
        objDoc.Outlines.Add("4. Water Heating Energy Requirement", objPage, True)
        DrawValueC2("Assumed Occupancy", objCalc.dblField42, "42")
        DrawValueC2("Average Hot Water Usage (litres/day)", objCalc.dblField43, "43")
        DrawMonthlyHeadings(True, "Total")
        DrawMonthlyValues("Hot Water Usage (Monthly)", objCalc.aField44, "44", objCalc.dblField44)
        DrawMonthlyValues("Energy Content (Monthly)", objCalc.aField45, "45", objCalc.dblField45)
        ' Distribution loss (46) is skipped when aSum of its monthly values is not positive. The
        ' same test guards rows (59), (61) and the primary loss factor further down.
        If aSum(objCalc.aField46) > 0 Then DrawMonthlyValues("Distribution Loss (Monthly)", objCalc.aField46, "46")
        ' The storage loss block appears only when the annual storage loss (55) is positive, so a
        ' dwelling without stored hot water skips rows (47) to (57).
        If objCalc.dblField55 > 0 Then '(55) Not zero
            ' The manufacturer's declared loss route, (47) to (49), is used when the loss is
            ' flagged as known or (47) is positive. Otherwise the cylinder volume route, (50) to
            ' (54), is shown.
            If objData.HotWaterStorageLossKnown Or objCalc.dblField47 > 0 Then '(47)
                DrawValueC2("Hot Water Storage Loss Factor", objCalc.dblField47, "47")
                DrawValueC2("Temperature Factor", objCalc.dblField48, "48")
                DrawValueC2("Energy Lost from Water Storage (kWh/day)", objCalc.dblField49, "49")
            Else
                DrawValueC2("Cylinder Volume (litres)", objCalc.dblField50, "50")
                DrawValueC2("Hot Water Storage Loss Factor", objCalc.dblField51, "51")
                DrawValueC2("Volume Factor", objCalc.dblField52, "52")
                DrawValueC2("Temperature Factor", objCalc.dblField53, "53")
                DrawValueC2("Energy Lost from Water Storage (kWh/day)", objCalc.dblField54, "54")
            End If
            DrawValueC2("Hot Water Storage Loss (Annual)", objCalc.dblField55, "55")
            ' A second monthly heading is needed here because the scalar storage rows above it
            ' break the monthly table.
            DrawMonthlyHeadings(False, "Total")
            DrawMonthlyValues("Hot Water Storage Loss (Monthly)", objCalc.aField57, "57")
        End If
        'Calculation 4.1 -Combi loss - calculated later
        If objData.SummerImmersionPresent Then
            If objCalc.dblField58 > 0 Then
                DrawValueC2("Primary Circuit Loss (Winter) - Annual Equivalent", objCalc.dblField58, "58")
            End If
            DrawValueC2("Primary Circuit Loss (Summer) - Annual Equivalent", objCalc.dblField58Summer, "58")
        ElseIf objCalc.dblField58 > 0 Then
            DrawValueC2("Primary Circuit Loss (Annual)", objCalc.dblField58, "58")
        End If

        If aSum(objCalc.aPrimaryCircuitLossFactor) > 0 Then DrawMonthlyValues("Primary Circuit Loss Factor (Monthly)", objCalc.aPrimaryCircuitLossFactor)
        If aSum(objCalc.aField59) > 0 Then DrawMonthlyValues("Primary Circuit Loss (Monthly)", objCalc.aField59, "59")
        If aSum(objCalc.aField61) > 0 Then DrawMonthlyValues("Combi Loss (Monthly)", objCalc.aField61, "61")
        DrawMonthlyValues("Total Heat Required (Monthly)", objCalc.aField62, "62")
        ' Waste water heat recovery savings are labelled G10. The FGHRS solar block further down
        ' uses G10 for daily hot water demand.
        If objData.WWHRSPresent1 Then
            DrawMonthlyValues("Waste Water Heat Recovery (Monthly)", objCalc.aWWHRSsavings, "G10")
        End If
        ' The solar water heating inputs H1 to H17 are framed by thin grey rules, each 0.5 wide
        ' and drawn across from intX to intX2. After each rule intY moves down by 10/3 so the next
        ' row clears it.
        If objData.SolarHeatingPresent Then
            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
            intY = intY + (10 / 3)

            ' The block title is drawn underlined with intX as its position. objFont is then set
            ' back to Regular so the indented rows below are not underlined.
            DrawStringY("Solar DHW Input", intX, XFontStyle.Underline, 8, False)
            objFont = New XFont(strFontName, 8, XFontStyle.Regular)
            DrawValueC2("   Solar Collector Aperture Area (m²)", objCalc.dblH1, "H1")
            DrawValueC2("   Zero-Loss Collector Efficiency", objCalc.dblH2, "H2")
            DrawValueC2("   Collector Heat Loss Coefficient", objCalc.dblH3, "H3")
            DrawValueC2("   Collector Performance Ratio", objCalc.dblH4, "H4")
            DrawValueC2("   Annual Solar Radiation per m²", objCalc.dblH5, "H5")
            DrawValueC2("   Overshading Factor", objCalc.dblH6, "H6")
            DrawValueC2("   Solar Energy Available", objCalc.dblH7, "H7")
            DrawValueC2("   Solar-to-Load Ratio", objCalc.dblH8, "H8")
            DrawValueC2("   Solar Utilisation Factor", objCalc.dblH9, "H9")
            DrawValueC2("   Collector Performance Factor", objCalc.dblH10, "H10")
            DrawValueC2("   Dedicated Solar Storage Volume (litres)", objCalc.dblH11, "H11")
            DrawValueC2("   Total Volume of Cylinder (litres)", objCalc.dblH12, "H12")
            DrawValueC2("   Effective Solar Volume", objCalc.dblH13, "H13")
            DrawValueC2("   Daily Hot Water Demand", objCalc.dblH14, "H14")
            DrawValueC2("   Volume Ratio", objCalc.dblH15, "H15")
            DrawValueC2("   Solar Storage Volume Factor", objCalc.dblH16, "H16")
            DrawValueC2("   Solar DHW Input (Annual)", objCalc.dblH17, "H17")
            DrawMonthlyValues("Solar DHW Input (Monthly)", objCalc.aField63, "63")

            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
            intY = intY + (10 / 3)
        End If
        ' FGHRS savings (G6) are shown if either of the two FGHRS flags is set.
        If objData.FGHRSPresent1 Or objData.FGHRSPresent2 Then
            DrawMonthlyValues("Flue Gas Heat Recovery (Monthly)", objCalc.aFGHRSsavings, "G6")
        End If
        ' The full FGHRS photovoltaic input block, G1 to G13 plus monthly (63b), is drawn only for
        ' the first FGHRS. The second FGHRS shows just a monthly row, and it reads the same
        ' aField63b array.
        If objData.FGHRSPVPresent1 Then
            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
            intY = intY + (10 / 3)

            DrawStringY("FGHRS Solar Input", intX, XFontStyle.Underline, 8, False)
            objFont = New XFont(strFontName, 8, XFontStyle.Regular)

            DrawValueC2("   Peak Power of PV Array", objCalc.dblG1a, "G1")
            DrawValueC2("   Annual Solar Radiation per m²", objCalc.dblG2a, "G2")
            DrawValueC2("   Overshading Factor", objCalc.dblG3a, "G3")
            DrawValueC2("   Cable Loss", objCalc.dblG4a, "G4")
            DrawValueC2("   Solar Energy Available", objCalc.dblG5a, "G5")
            DrawValueC2("   Solar-to-Load Ratio", objCalc.dblG6a, "G6")
            DrawValueC2("   Solar Utilisation Factor", objCalc.dblG7a, "G7")
            DrawValueC2("   Volume of Store (litres)", objCalc.dblG8a, "G8")
            DrawValueC2("   Effective Solar Volume", objCalc.dblG9a, "G9")
            DrawValueC2("   Daily Hot Water Demand", objCalc.dblG10a, "G10")
            DrawValueC2("   Volume Ratio", objCalc.dblG11a, "G11")
            DrawValueC2("   Solar Storage Volume Factor", objCalc.dblG12a, "G12")
            DrawValueC2("   Solar Input (Annual)", objCalc.dblG13a, "G13")
            DrawMonthlyValues("FGHRS Solar Input (Monthly)", objCalc.aField63b, "63b")

            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
            intY = intY + (10 / 3)
        End If
        If objData.FGHRSPVPresent2 Then
            DrawMonthlyValues("FGHRS Solar DHW Input (Monthly)", objCalc.aField63b, "63b")
        End If
        ' With a summer immersion heater, water heater output (64) is split into winter and summer
        ' rows, both labelled (64) and with no annual total. Otherwise a single row carries the
        ' annual total dblField64.
        If objData.SummerImmersionPresent Then
            DrawMonthlyValues("Output from Water Heater (Monthly)", objCalc.aField64Winter, "64")
            DrawMonthlyValues("Output from Immersion Heater (Monthly)", objCalc.aField64Summer, "64")
        Else
            DrawMonthlyValues("Output from Water Heater (Monthly)", objCalc.aField64, "64", objCalc.dblField64)
        End If

        DrawMonthlyValues("Heat Gains from Water Heating (Monthly)", objCalc.aField65, "65")
        NewLine()

        DrawSectionHeading("5. Internal Gains (Watts)")
        objDoc.Outlines.Add("5. Internal Gains (Watts)", objPage, True)
        ' Only the monthly columns are filled in section 5, because none of its rows pass an
        ' annual value.
        DrawMonthlyHeadings(False, "Total")
        DrawMonthlyValues("Metabolic", objCalc.aField66, "66")
        DrawMonthlyValues("Lighting", objCalc.aField67, "67")
        DrawMonthlyValues("Appliances", objCalc.aField68, "68")
        DrawMonthlyValues("Cooking", objCalc.aField69, "69")
        DrawMonthlyValues("Pumps and Fans", objCalc.aField70, "70")
        DrawMonthlyValues("Losses", objCalc.aField71, "71")
        DrawMonthlyValues("Water Heating", objCalc.aField72, "72")
        DrawMonthlyValues("Total Internal Gains", objCalc.aField73, "73")
        ' A rule separates the gains summary from the lighting detail below it.
        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
        intY = intY + (10 / 3)

        DrawStringY("Lighting Gains", intX, XFontStyle.Underline, 8, False)
        objFont = New XFont(strFontName, 8, XFontStyle.Regular)
        ' The lighting rows are labelled L1 to L7 and keyed to the codes EB, C1, C2, GL and EL. EL
        ' is used for both the annual value and the monthly row.
        DrawValueC2("L1", objCalc.dblLightingEB, "EB")
        DrawValueC2("L2", objCalc.dblLightingC1, "C1")
        DrawValueC2("L3/L4", objCalc.dblLightingC2, "C2")
        DrawValueC2("L5", objCalc.dblLightingGL, "GL")
        DrawValueC2("L6", objCalc.dblLightingEL, "EL")
        DrawMonthlyValues("L7", objCalc.aEL, "EL")
        NewLine()

        DrawSectionHeading("6. Solar Gains")
        objDoc.Outlines.Add("6. Solar Gains", objPage, True)
        ' The solar gains table has a two-line heading. The second line fills only columns 4, 6
        ' and 8, giving "Access Factor", "Solar Flux" and "Frame Factor".
        DrawString("Opening Name", aCol(1), XFontStyle.Bold, 8, False)
        DrawString("Orientation", aCol(2), , 8, False)
        DrawString("Month", aCol(3), , 8, False)
        DrawString("Access", aCol(4), , 8, False)
        DrawString("Area (m²)", aCol(5), , 8, False)
        DrawString("Solar", aCol(6), , 8, False)
        DrawString("g-Value", aCol(7), , 8, False)
        DrawString("Frame", aCol(8), , 8, False)
        DrawStringY("Gains (W)", aCol(9), , 8, False)
        DrawString("Factor", aCol(4), , 8, False)
        DrawString("Flux", aCol(6), , 8, False)
        DrawStringY("Factor", aCol(8), , 8, False)
        objFont = New XFont(strFontName, 8, XFontStyle.Regular)
        ' Each opening becomes a group of month rows, one more than the upper bound of aField74's
        ' second dimension. A grey rule separates consecutive openings, but none is drawn before
        ' the first.
        For intItem = 0 To objCalc.aField74Name.Length - 1
            If intItem > 0 Then
                objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
                objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
                intY = intY + (10 / 3)
            End If

            ' The orientation name is looked up from the code. The two north-relative names are
            ' shortened to "North" and "Not North" to fit the column, and any other name is
            ' printed as returned.
            strOrientation = GetNameFrom_SAPTable("Orientation", objCalc.aField74OrientationCode(intItem))
            If strOrientation = "Inside 30 Degrees of North" Then
                strOrientation = "North"
            ElseIf strOrientation = "Outside 30 Degrees of North" Then
                strOrientation = "Not North"
            End If
            DrawString(objCalc.aField74Name(intItem), aCol(1), , 8, False)
            DrawString(strOrientation, aCol(2), , 8, False)

            ' Each opening gets one row per month. MonthName(intC1 + 1, True) gives the short
            ' name, so intC1 = 0 prints "Jan". Flux and gain change every month. Access factor,
            ' area, g-value and frame factor are printed only on the first month's row, so each
            ' appears once per opening.
            For intC1 = 0 To objCalc.aField74.GetUpperBound(1)
                DrawString(MonthName(intC1 + 1, True), aCol(3), , 8, False)
                If intC1 = 0 Then
                    DrawString(RoundSAP(objCalc.aField74Factor(intItem)), aCol(4), , 8, False)
                    DrawString(RoundSAP(objCalc.aField74Area(intItem)), aCol(5), , 8, False)
                End If
                DrawString(RoundSAP(objCalc.aField74Flux(intItem, intC1)), aCol(6), , 8, False)
                If intC1 = 0 Then
                    DrawString(RoundSAP(objCalc.aField74G(intItem)), aCol(7), , 8, False)
                    DrawString(RoundSAP(objCalc.aField74FF(intItem)), aCol(8), , 8, False)
                End If
                ' DrawStringY in column 9 ends each month's row, so the next month starts on a new
                ' line.
                DrawStringY(CStr(RoundSAP(objCalc.aField74(intItem, intC1))), aCol(9), , 8, False)
            Next
        Next
        DrawMonthlyHeadings(False, "Total")
        DrawMonthlyValues("Solar Gains (Monthly)", objCalc.aField83, "83")
        DrawMonthlyValues("Total Gains (Monthly)", objCalc.aField84, "84")
        NewLine()

        DrawSectionHeading("7. Mean Internal Temperature (Heating Season)")
        objDoc.Outlines.Add("7. Mean Internal Temperature (Heating Season)", objPage, True)
        DrawValueC2("Temperature During Heating Periods (Living Area)", objCalc.dblField85, "85")
        DrawMonthlyHeadings(False, "Total")
        DrawMonthlyValues("Utilisation Factor (Living Area)", objCalc.aField86, "86")
        DrawMonthlyValues("U1 weekday", objCalc.aU1weekDay1)
        DrawMonthlyValues("U2 weekday", objCalc.aU2weekDay1)
        DrawMonthlyValues("Tweekday", objCalc.aTweekDay1)
        DrawMonthlyValues("U1 weekend", objCalc.aU1weekEnd1)
        DrawMonthlyValues("U2 weekend", objCalc.aU2weekEnd1)
        DrawMonthlyValues("Tweekend", objCalc.aTweekEnd1)
        ' The three comparison rows (24 hours instead of 16, 24 hours instead of 9, 16 hours
        ' instead of 9) appear only for package efficiency sources, matching the plant block in
        ' section 3.
        If IsBoilerEfficiencySourcePackage(objData.BoilerSelect) Then
            DrawMonthlyValues("24 hours instead of 16", objCalc.a24_16)
            DrawMonthlyValues("24 hours instead of 9", objCalc.a24_9)
            DrawMonthlyValues("16 hours instead of 9", objCalc.a16_9)
        End If
        DrawMonthlyValues("Mean Internal Temperature (Living Area)", objCalc.aField87, "87")
        ' The two-system layout is used only when the dwelling has separate heating systems and at
        ' least one of aField90a(0) or aField90b(0) is not zero. For example, Separate with
        ' aField90a(0) = 0 and aField90b(0) = 18.2 takes the Else branch. Or and And do not
        ' short-circuit, so both arrays must exist and hold at least one element even for a single
        ' system.
        If objData.NoOfHeatingSystems <> HeatingSystem_Separate Or (objData.NoOfHeatingSystems = HeatingSystem_Separate And objCalc.aField90a(0) = 0 And objCalc.aField90b(0) = 0) Then
            'One heating system
            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
            intY = intY + (10 / 3)

            DrawMonthlyValues("Temp During Heating Periods (Rest of Dwelling)", objCalc.aField88, "88")
            DrawMonthlyValues("Utilisation Factor (Rest of Dwelling)", objCalc.aField89, "89")
        Else
            'Two separate systems
            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
            intY = intY + (10 / 3)

            ' For two systems, rows (88a) and (89a) reuse the aField88 and aField89 arrays from
            ' the single-system layout. The second system has its own arrays, (88b) and (89b).
            DrawMonthlyValues("Temp During Heating Periods (Rest of Dwelling MH1)", objCalc.aField88, "88a")
            DrawMonthlyValues("Utilisation Factor (Rest of Dwelling MH1)", objCalc.aField89, "89a")
            DrawMonthlyValues("U1 weekday", objCalc.aU1weekDay1R1)
            DrawMonthlyValues("U2 weekday", objCalc.aU2weekDay1R1)
            DrawMonthlyValues("Tweekday", objCalc.aTweekDay1R1)
            DrawMonthlyValues("U1 weekend", objCalc.aU1weekEnd1R1)
            DrawMonthlyValues("U2 weekend", objCalc.aU2weekEnd1R1)
            DrawMonthlyValues("Tweekend", objCalc.aTweekEnd1R1)
            DrawMonthlyValues("Mean Internal Temperature (Rest of Dwelling MH1)", objCalc.aField90a, "90a")

            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
            intY = intY + (10 / 3)

            DrawMonthlyValues("Temp During Heating Periods (Rest of Dwelling MH2)", objCalc.aField88b, "88b")
            DrawMonthlyValues("Utilisation Factor (Rest of Dwelling MH2)", objCalc.aField89b, "89b")
            DrawMonthlyValues("U1 weekday", objCalc.aU1weekDay1R2)
            DrawMonthlyValues("U2 weekday", objCalc.aU2weekDay1R2)
            DrawMonthlyValues("Tweekday", objCalc.aTweekDay1R2)
            DrawMonthlyValues("U1 weekend", objCalc.aU1weekEnd1R2)
            DrawMonthlyValues("U2 weekend", objCalc.aU2weekEnd1R2)
            DrawMonthlyValues("Tweekend", objCalc.aTweekEnd1R2)
            DrawMonthlyValues("Mean Internal Temperature (Rest of Dwelling MH2)", objCalc.aField90b, "90b")
            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
            intY = intY + (10 / 3)
        End If

        ' The rest-of-dwelling comparison temperatures for package sources come after the system
        ' blocks and before the combined rest-of-dwelling value (90).
        If IsBoilerEfficiencySourcePackage(objData.BoilerSelect) Then
            DrawMonthlyValues("Tweekday", objCalc.aTweekDay2)
            DrawMonthlyValues("Tweekend", objCalc.aTweekEnd2)
        End If
        DrawMonthlyValues("Mean Internal Temperature (Rest of Dwelling)", objCalc.aField90, "90")
        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
        intY = intY + (10 / 3)

        ' The living area fraction (91) sets how living-area and rest-of-dwelling temperatures
        ' feed the whole-dwelling mean (92). Row (93) is the adjusted figure taken from the
        ' results.
        DrawValueC2("Living Area Fraction", objCalc.dblField91, "91")
        DrawMonthlyValues("Mean Internal Temperature (Whole Dwelling)", objCalc.aField92, "92")
        DrawMonthlyValues("Adjusted Mean Internal Temperature (Whole Dwelling)", objCalc.aField93, "93")
        NewLine()

        DrawSectionHeading("8. Space Heating Requirement")
        objDoc.Outlines.Add("8. Space Heating Requirement", objPage, True)
        ' The annual total is passed only for the space heating requirement (98), so it is the
        ' only row in this section whose Total column is filled.
        DrawMonthlyHeadings(True, "Total")
        DrawMonthlyValues("Utilisation Factor for Gains", objCalc.aField94, "94")
        DrawMonthlyValues("Useful Gains", objCalc.aField95, "95")
        DrawMonthlyValues("Monthly Average External Temperature", objCalc.aField96, "96")
        DrawMonthlyValues("Heat Loss Rate for MIT", objCalc.aField97, "97")
        DrawMonthlyValues("Space Heating Requirement (kWh/month)", objCalc.aField98, "98", objCalc.dblField98)
        ' RHI output ends here. It shows water and space heating demand rounded with RoundUp to 0
        ' places, and adds a bold bookmark after the figures. Rows (99), cooling, fabric energy
        ' efficiency and the later pages are not produced for it.
        If intOutputType = sapOutputType.sapOutputType_RHI Then
            NewLine()
            DrawThickLine()
            DrawStringY("Heat Demand", intX, XFontStyle.Bold Or XFontStyle.Underline, 8, False)

            DrawValueC2("Water Heating Demand", RoundUp(objCalc.dblField64, 0), "64")
            DrawValueC2("Space Heating Demand", RoundUp(objCalc.dblField98, 0), "98")

            objDoc.Outlines.Add("Heat Demand", objPage, True, PdfSharp.Pdf.PdfOutlineStyle.Bold)
        Else
            DrawValueC2("Space Heating Requirement (kWh/m²/year)", objCalc.dblField99, "99")
            NewLine()

            ' The cooling section (100) to (108) appears only when fixed air conditioning is
            ' present. It repeats the internal gains using the cooling-season arrays suffixed with
            ' c.
            If objData.FixedAirConditioningPresent Then
                DrawSectionHeading("8c. Space Cooling Requirement")
                objDoc.Outlines.Add("8c. Space Cooling Requirement", objPage, True)
                DrawMonthlyHeadings(True, "Total")
                DrawMonthlyValues("Heat Loss Rate", objCalc.aField100, "100")
                DrawMonthlyValues("Utilisation Factor for Loss", objCalc.aField101, "101")
                DrawMonthlyValues("Useful Loss", objCalc.aField102, TypeManufacturer1)
                If True Then
                    objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
                    objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
                    intY = intY + (10 / 3)

                    DrawStringY("Internal Gains (Watts)", intX, XFontStyle.Bold, 8, False)
                    objFont = New XFont(strFontName, 8, XFontStyle.Regular)
                    DrawMonthlyValues("Metabolic", objCalc.aField66c, "66c")
                    DrawMonthlyValues("Lighting", objCalc.aField67c, "67c")
                    DrawMonthlyValues("Appliances", objCalc.aField68c, "68c")
                    DrawMonthlyValues("Cooking", objCalc.aField69c, "69c")
                    DrawMonthlyValues("Pumps and Fans", objCalc.aField70c, "70c")
                    DrawMonthlyValues("Losses", objCalc.aField71c, "71c")
                    DrawMonthlyValues("Water Heating", objCalc.aField72c, "72c")
                    DrawMonthlyValues("Total Internal Gains", objCalc.aField73c, "73c")
                    objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
                    objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
                    intY = intY + (10 / 3)
                    DrawMonthlyValues("Solar Gains", objCalc.aField83c, "83c")
                End If
                ' Total gains (103) follow the solar gains row, which was drawn after its own
                ' separator.
                DrawMonthlyValues("Total Gains", objCalc.aField103, "103")
                If True Then
                    objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
                    objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
                    intY = intY + (10 / 3)
                End If
                DrawMonthlyValues("Space Cooling Requirement (Whole Dwelling)", objCalc.aField104, TypeGasOilBoiler, objCalc.dblField104)
                DrawValueC2("Cooled Fraction", objCalc.dblField105, TypeGasOilBoilerI)
                ' The intermittency factor (106) and the space cooling requirement (107) each pass
                ' an annual value, so their Total columns are filled.
                DrawMonthlyValues("Intermittency Factor", objCalc.aField106, "106", objCalc.dblField106)
                DrawMonthlyValues("Space Cooling Requirement", objCalc.aField107, "107", objCalc.dblField107)
                DrawValueC2("Space Cooling Requirement (kWh/m²/year)", objCalc.dblField108, "108")
                NewLine()
            End If

            ' FEE output ends after the fabric energy efficiency value (109) and its bold
            ' bookmark. No new page is started for it.
            If intOutputType = sapOutputType.sapOutputType_FEE Then
                DrawThickLine()
                DrawStringY("8f. Fabric Energy Efficiency", intX, XFontStyle.Bold Or XFontStyle.Underline, 8, False)
                DrawValueC2("Fabric Energy Efficiency", objCalc.dblField109, "109")
                objDoc.Outlines.Add("8f. Fabric Energy Efficiency", objPage, True, PdfSharp.Pdf.PdfOutlineStyle.Bold)

            Else
                ' Every other output type continues on a fresh page. The next method is chosen by
                ' whether the primary heating type passes IsMH_Individual, and it receives the
                ' same output type, inputs and results.
                NewPage()

                If IsMH_Individual(objData.PrimaryHeatingType) Then
                    'MH is individual - this is the primary heating system
                    SaveCalculationsIndividual(intOutputType, objData, objCalc)
                Else 'Community - no the primary heating system
                    ' Non-individual primary heating is handled by the community continuation. It
                    ' gets objCalc ByRef, just as the individual path does.
                    SaveCalculationsCommunity(intOutputType, objData, objCalc)
                End If
            End If
        End If
    End Sub

End Class
