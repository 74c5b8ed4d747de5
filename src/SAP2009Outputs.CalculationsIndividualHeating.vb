' Draws the individual-heating part of the SAP2009Outputs PDF report with PdfSharp. It runs from
' energy requirements through fuel costs, rating, CO2 emissions and primary energy. A single
' method reads the user's inputs from SAP2009Data to decide which rows exist, and takes every
' printed number from an already computed SAP2009XMLresults. Layout state lives on the class
' rather than in this file: the document and page (objDoc, objPage), the graphics surface
' (objGFX), the pen and font, the cursor (intX, intY, intX2) and the column table aCol. Each
' drawing call therefore depends on where the previous call left intY. The sapOutputType argument
' picks which sections appear, so one pass can serve several report flavours. Option Compare Text
' makes every string test below, such as the checks against "None" and HeatSource_CHP,
' case-insensitive.
Option Compare Text
Option Explicit On

Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports System
Imports System.Math

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    ''' <summary>
    ''' Writes sections 9a, 10a, 11a, 12a and 13a in that order onto the current page and cursor,
    ''' and returns nothing. Section 9a and section 12a are always drawn. Section 10a appears for
    ''' SAP, SAPI, Costs, CostsI and RHI. Inside it, 11a appears only for SAP and SAPI. Section 13a
    ''' appears for Costs, CostsI and RHI. For example, a DER call skips 10a, 11a and 13a and prints
    ''' only the energy and CO2 pages. objCalc must already hold the results for objData, because
    ''' nothing is computed here beyond a few displayed ratios.
    ''' </summary>
    Private Sub SaveCalculationsIndividual(ByVal intOutputType As sapOutputType, ByVal objData As SAP2009Data, ByVal objCalc As SAP2009XMLresults)
        DrawSectionHeading("9a. Energy Requirements - Individual Heating Systems")
        ' Adds a PdfSharp outline (bookmark) pointing at objPage, the page being drawn at that
        ' moment. The True argument opens the entry in the bookmark tree. Unlike the later
        ' headings, this first bookmark is given no bold style.
        objDoc.Outlines.Add("9a. Energy Requirements - Individual Heating Systems", objPage, True)

        'Space Heating - Individual Systems
        DrawStringY("Space Heating", intX, FontStyle.Bold, 8, False)


        ' Secondary-heating rows are shown when a secondary system is named or when
        ' IsBoilerEfficiencySourcePackage accepts the main boiler selection. Because of Option
        ' Compare Text, a value of "none" in any case counts as no secondary system. The same
        ' two-part test is repeated for fuel, cost, CO2 and primary energy, so change all of them
        ' together.
        If (objData.SecondaryHeatingType <> "None") Or IsBoilerEfficiencySourcePackage(objData.BoilerSelect) Then
            DrawValueC2("Fraction of Space Heat from Secondary System", objCalc.dblField201, "201")
        End If

        ' The main-system fraction is printed unconditionally, while the fraction from main system
        ' 2 and the per-system splits that follow appear only when IsMH_TwoHeatingSystems is true
        ' for NoOfHeatingSystems.
        DrawValueC2("Fraction of Space Heat from Main System(s)", objCalc.dblField202, "202")

        ' Every system-2 row in this method (203, 205, 207, 213, 241, 262) is guarded by this same
        ' test. A dwelling with one main system therefore never shows any system-2 line.
        If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            DrawValueC2("Fraction of Main Heating from Main System 2", objCalc.dblField203, "203")
        End If

        ' Unlike the other fractions, the main system 1 share of total space heat is printed even
        ' for a single system.
        DrawValueC2("Fraction of Total Space Heat from Main System  1", objCalc.dblField204, "204")

        If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            DrawValueC2("Fraction of Total Space Heat from Main System  2", objCalc.dblField205, "205")
        End If

        DrawValueC2("Efficiency of Main Heating System 1 (%)", objCalc.dblField206, "206")

        If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            DrawValueC2("Efficiency of Main Heating System 2 (%)", objCalc.dblField207, "207")
        End If

        ' Unlike the secondary fraction above, the secondary efficiency needs an actual secondary
        ' system. The package-boiler case alone prints the fraction but no efficiency. The value
        ' comes from an integer field, intField208, not a Double.
        If objData.SecondaryHeatingType <> "None" Then
            DrawValueC2("Efficiency of Secondary Heating System (%)", objCalc.intField208, FormatGasOilBoiler)
        End If

        ' FixedAirConditioningPresent gates all cooling output: this ratio, the monthly 221 row,
        ' the cooling cost (248), emissions (266) and primary energy (266).
        If objData.FixedAirConditioningPresent Then
            DrawValueC2("Cooling System Energy Efficiency Ratio", objCalc.dblField209, FormatGasOilBoilerI)
        End If

        ' The monthly column headings are drawn before any monthly row so that the twelve values
        ' and the Total column line up under them.
        DrawMonthlyHeadings(True, "Total")

        ' Each DrawMonthlyValues call takes a monthly array, a reference tag and an annual figure.
        ' Here the annual value comes from the matching dblField, not from summing the array in
        ' this code.
        DrawMonthlyValues("Space Heating Requirement (kWh/month)", objCalc.aField98, "98", objCalc.dblField98)

        '(211) Space Heating Fuel (Main 1).
        DrawMonthlyValues("Space Heating Fuel (Main System 1)", objCalc.aField211, "211", objCalc.dblField211)
        '(211) Space Heating Fuel (Main 1) ELECTRIC CPSU
        If IsWH_FromElectricCPSU(objData.HotWaterHeatingType) Then
            ' For an electric CPSU, the main system 1 space-heating fuel is broken into high- and
            ' low-rate parts. The breakdown is framed above and below by thin Gainsboro rules
            ' drawn across the full width from intX to intX2 at the current intY.
            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New System.Drawing.Point(intX, intY), New System.Drawing.Point(intX2, intY))
            ' The rule is drawn at the current intY and only then is the cursor moved down by a
            ' fixed gap. Reversing the order would put the line through the next row of text.
            intY = intY + 1.33333333333333 * 2.5
            DrawStringY("Electric CPSU Space Heating", intX, FontStyle.Underline, 8, False)
            ' Passing Nothing as the tag prints the CPSU low-rate heat value without a bracketed
            ' reference number.
            DrawValueC2("Low Rate Heat Available (Cmax)", objCalc.dblCmax, Nothing)
            ' Tmin and the high-rate fraction have no annual field in objCalc. The literal
            ' -9999999 is passed in that position instead of a total.
            DrawMonthlyValues("Tmin", objCalc.aTmin, Nothing, -9999999)
            DrawMonthlyValues("High Rate Fraction", objCalc.aOnPeakFraction, Nothing, -9999999)
            ' The high- and low-rate units are both tagged 211, because together they split the
            ' (211) fuel shown above. Their annual totals, dblField211OnPeak and
            ' dblField211OffPeak, are reused as the kWh column of the CPSU cost rows in section
            ' 10a.
            DrawMonthlyValues("High Rate Units", objCalc.aField211OnPeak, "211", objCalc.dblField211OnPeak)
            DrawMonthlyValues("Low Rate Units", objCalc.aField211OffPeak, "211", objCalc.dblField211OffPeak)
            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New System.Drawing.Point(intX, intY), New System.Drawing.Point(intX2, intY))
            intY = intY + 1.33333333333333 * 2.5
        End If
        'segment 213
        If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            ' Main system 2 fuel (213) is listed directly after system 1, or after the CPSU
            ' breakdown when one is present.
            DrawMonthlyValues("Space Heating Fuel (Main System 2)", objCalc.aField213, "213", objCalc.dblField213)
        End If
        'segment 215
        If (objData.SecondaryHeatingType <> "None") Or IsBoilerEfficiencySourcePackage(objData.BoilerSelect) Then
            ' The secondary fuel row uses the same visibility test as the secondary fraction at
            ' the top. A fraction row therefore never appears without its fuel row.
            DrawMonthlyValues("Space Heating Fuel (Secondary)", objCalc.aField215, "215", objCalc.dblField215)
        End If
        ' A blank line separates the space-heating block from the water-heating block.
        NewLine()

        'Water Heating - Individual Systems
        If Not IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then
            ' Individual water heating prints monthly rows under fresh headings. Community-only
            ' hot water instead prints a single-value summary in the Else branch.
            DrawString("Water Heating", intX, FontStyle.Bold, 8, False)
            DrawMonthlyHeadings(True, "Total")
            ' With a summer immersion heater, the water load is shown as two complete sets: winter
            ' (aField64Winter, 216, 217, 219) and summer (the Summer fields). Both fuel rows pass
            ' -9999999 rather than an annual field. In this layout the yearly fuel figures appear
            ' only in the annual totals further down.
            If objData.SummerImmersionPresent Then
                DrawMonthlyValues("Water Heating Requirement", objCalc.aField64Winter, "64", -9999999)
                DrawValueC2("Efficiency of Water Heater (%)", objCalc.dblField216, "216")
                DrawMonthlyValues("Efficiency of Water Heater (%)", objCalc.aField217, "217", -9999999)
                DrawMonthlyValues("Water Heating Fuel (kWh/Month)", objCalc.aField219, "219", -9999999)

                ' A grey rule separates the winter set from the summer-immersion set, so that
                ' readers don't take the two 64/216/217/219 groups as one.
                objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
                objGFX.DrawLine(objXPen, New System.Drawing.Point(intX, intY), New System.Drawing.Point(intX2, intY))
                intY = intY + 1.33333333333333 * 2.5

                ' The summer rows reuse the tags 64, 216, 217 and 219. Only the label text tells
                ' them apart from the winter rows.
                DrawMonthlyValues("Water Heating Requirement (Summer Immersion)", objCalc.aField64Summer, "64", -9999999)
                DrawValueC2("Efficiency of Water Heater (Summer Immersion)", objCalc.dblField216Summer, "216")
                DrawMonthlyValues("Efficiency of Water Heater (Summer Immersion)", objCalc.aField217Summer, "217", -9999999)
                DrawMonthlyValues("Water Heating Fuel (Summer Immersion)", objCalc.aField219Summer, "219", -9999999)
            Else
                ' Without a summer immersion, the standard water rows are drawn, and only the fuel
                ' row (219) carries its annual total, dblField219.
                DrawMonthlyValues("Water Heating Requirement", objCalc.aField64, "64", -9999999)
                DrawValueC2("Efficiency of Water Heater (%)", objCalc.dblField216, "216")
                DrawMonthlyValues("Efficiency of Water Heater (%)", objCalc.aField217, "217", -9999999)
                DrawMonthlyValues("Water Heating Fuel (kWh/Month)", objCalc.aField219, "219", objCalc.dblField219)
            End If
        Else
            ' water from community
            DrawStringY("Community Water Heating", intX, FontStyle.Bold, 8, False)
            ' The community-only hot-water path prints just the annual requirement (64) and the
            ' community heat chain, with no monthly table.
            DrawValueC2("Annual Water Heating Requirement", objCalc.dblField64, "64")
            ' Field letters act as slots. When the first DHW source is CHP, it uses the 'a' fields
            ' (303a, 310a, 342a) and a second source uses 'b'. Otherwise the first source uses 'b'
            ' and the second uses 'c'. For example, with a non-CHP source and DHWonlySource2 =
            ' "None", only 303b and 310b are printed.
            If objData.DHWonlySource = HeatSource_CHP Then
                DrawValueC2("Fraction of Community Heat from " & objData.DHWonlySource, objCalc.dblField303a_DHW, "303a")
                If objData.DHWonlySource2 <> "None" Then
                    DrawValueC2("Fraction of Community Heat from " & objData.DHWonlySource2, objCalc.dblField303b_DHW, "303b")
                End If

            Else
                ' This is the non-CHP case: the first source moves to the 'b' slot and an optional
                ' second source to 'c'. The same mapping is kept in the cost, CO2 and
                ' primary-energy sections.
                DrawValueC2("Fraction of Community Heat from " & objData.DHWonlySource, objCalc.dblField303b_DHW, "303b")
                If objData.DHWonlySource2 <> "None" Then
                    DrawValueC2("Fraction of Community Heat from " & objData.DHWonlySource2, objCalc.dblField303c_DHW, "303c")
                End If
            End If
            ' The control factor (305a) and distribution loss factor (306) are printed once for
            ' the whole community DHW scheme, whichever sources supply it.
            DrawValueC2("Factor for Control and Charging Method", objCalc.dblField305a_DHW, "305a")
            DrawValueC2("Distribution Loss Factor", objCalc.dblField306_DHW, "306")
            If objData.DHWonlySource = HeatSource_CHP Then
                ' Heat delivered per source (310a/b/c) follows the same slot mapping as the
                ' fractions. These values are later divided by efficiencies to get fuel input in
                ' the CO2 and primary-energy sections.
                DrawValueC2("Water Heat from " & objData.DHWonlySource, objCalc.dblField310a_DHW, "310a")
                If objData.DHWonlySource2 <> "None" Then
                    DrawValueC2("Water Heat from " & objData.DHWonlySource2, objCalc.dblField310b_DHW, "310b")
                End If

            Else
                DrawValueC2("Water Heat from " & objData.DHWonlySource, objCalc.dblField310b_DHW, "310b")
                If objData.DHWonlySource2 <> "None" Then
                    DrawValueC2("Water Heat from " & objData.DHWonlySource2, objCalc.dblField310c_DHW, "310c")
                End If
            End If
            ' Distribution electricity (313) is the last community line. Its value is reused as
            ' the kWh column of the CO2 and primary-energy "Heat Distribution" rows.
            DrawValueC2("Electricity Used for Heat Distribution", objCalc.dblField313_DHW, TypeFGHRSI)

        End If
        'segment (219) Water Heating Fuel.
        'If ElectricCPSU

        If IsWH_FromElectricCPSU(objData.HotWaterHeatingType) Then
            ' This CPSU test sits outside the community Else branch, so it depends only on
            ' HotWaterHeatingType. The on/off-peak water breakdown follows whichever water layout
            ' was drawn above.
            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New System.Drawing.Point(intX, intY), New System.Drawing.Point(intX2, intY))
            intY = intY + 1.33333333333333 * 2.5
            ' The underlined subheading marks the CPSU breakdown inside its pair of grey rules.
            DrawStringY("Electric CPSU Water Heating", intX, FontStyle.Underline, 8, False)

            ' objFont is class-level state that other draw calls share. It is set back to regular
            ' 8-point here before the monthly rows.
            objFont = New XFont(strFontName, 8, FontStyle.Regular)

            ' dblField219OnPeak and dblField219OffPeak, the totals of these two rows, become the
            ' kWh figures of the high- and low-rate water cost rows in section 10a.
            DrawMonthlyValues("High Rate Units", objCalc.aField219OnPeak, "219", objCalc.dblField219OnPeak)
            DrawMonthlyValues("Low Rate Units", objCalc.aField219OffPeak, "219", objCalc.dblField219OffPeak)

            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New System.Drawing.Point(intX, intY), New System.Drawing.Point(intX2, intY))
            intY = intY + 1.33333333333333 * 2.5

        End If

        ' NewLine closes the water section whichever branch ran.
        NewLine()
        'segment(221) Space Cooling Fuel - Individual Systems
        If objData.FixedAirConditioningPresent Then
            ' The cooling block gets its own bold heading and a font reset, then a single monthly
            ' fuel row (221).
            DrawStringY("Space Cooling", intX, FontStyle.Bold, 8, False)
            objFont = New XFont(strFontName, 8, FontStyle.Regular)
            DrawMonthlyValues("Space Cooling Fuel (kWh/Month)", objCalc.aField221, "221", objCalc.dblField221)

            NewLine()
        End If

        'Summary Total Space Heating Requirements - Individual Systems
        DrawString("Annual Totals", aCol(1), FontStyle.Bold, 8, False)
        ' The heading row ends with the "kWh/year" label in column 2. The annual DrawValueC2
        ' values that follow fall under it.
        DrawStringY("kWh/year", aCol(2), -1, 8, False)

        'Space Heating Fuel Main Systems 1 and 2  - Individual Systems

        DrawValueC2("Space Heating Fuel (Main System 1)", objCalc.dblField211, "211")
        ' The annual summary repeats the visibility tests used for the monthly rows. Each annual
        ' figure therefore appears only when its monthly counterpart did.
        If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            DrawValueC2("Space Heating Fuel (Main System 2)", objCalc.dblField213, "213")
        End If


        'Space Heating Fuel for Secondary System and Main Gas Boiler with Flue Gas HR - Individual Systems


        If (objData.SecondaryHeatingType <> "None") Or IsBoilerEfficiencySourcePackage(objData.BoilerSelect) Then
            ' The secondary annual fuel (215) uses the same condition as its monthly row at the
            ' top of the section.
            DrawValueC2("Space Heating Fuel (Secondary)", objCalc.dblField215, "215")
        End If
        'Water Heating Fuel - Individual Systems
        If objData.SummerImmersionPresent Then
            ' With summer immersion, two separate annual rows both tagged 219 are printed. Without
            ' it, there is only the single dblField219 row.
            DrawValueC2("Water Heating Fuel", objCalc.dblField219, "219")
            DrawValueC2("Water Heating Fuel (Summer Immersion)", objCalc.dblField219Summer, "219")
        Else
            DrawValueC2("Water Heating Fuel", objCalc.dblField219, "219")
        End If


        'Space Cooling Fuel - Individual Systems
        If objData.FixedAirConditioningPresent Then
            ' Cooling fuel (221) is printed only with fixed air conditioning, matching the monthly
            ' block above.
            DrawValueC2("Space Cooling Fuel", objCalc.dblField221, "221")
        End If

        'Electricity for Pumps, Fans and Electric Keep-hot
        If (objCalc.dblField230a > 0) Or (objCalc.dblField230b > 0) Or (objCalc.dblField230c > 0) Or (objCalc.dblField230d > 0) _
            Or (objCalc.dblField230e > 0) Or (objCalc.dblField230f > 0) Or (objCalc.dblField230g > 0) Or (objCalc.dblField230h > 0) Then

            ' The underlined subheading, and the total 231 below it, appear only if at least one
            ' of 230a to 230h is positive. When all eight are zero or negative, the whole group,
            ' total included, is left out.
            DrawStringY("Electricity for Pumps, Fans and Electric Keep-Hot", aCol(1), FontStyle.Underline, 8, False)

            ' Each component row checks its own value, so only positive entries are listed. For
            ' example, 230c = 130 and every other value 0 gives just "Central Heating Pump"
            ' followed by the total.
            If objCalc.dblField230a > 0 Then
                DrawValueC2("   Mechanical Ventilation Fans", objCalc.dblField230a, "230a")
            End If
            If objCalc.dblField230b > 0 Then
                DrawValueC2("   Warm Air Heating System Fans", objCalc.dblField230b, "230b")
            End If
            If objCalc.dblField230c > 0 Then
                DrawValueC2("   Central Heating Pump", objCalc.dblField230c, "230c")
            End If
            If objCalc.dblField230d > 0 Then
                DrawValueC2("   Oil Boiler Pump", objCalc.dblField230d, "230d")
            End If
            If objCalc.dblField230e > 0 Then
                DrawValueC2("   Boiler Flue Fan", objCalc.dblField230e, "230e")
            End If
            If objCalc.dblField230f > 0 Then
                DrawValueC2("   Maintaining Electric Keep-Hot for Gas Combi Boiler", objCalc.dblField230f, "230f")
            End If
            If objCalc.dblField230g > 0 Then
                DrawValueC2("   Solar Water Heating Pump", objCalc.dblField230g, "230g")
            End If
            If objCalc.dblField230h > 0 Then
                DrawValueC2("   Electricity for FGHRS", objCalc.dblField230h, "230h")
            End If


            ' The total (231) is taken from objCalc as calculated, not summed from the rows
            ' printed above.
            DrawValueC2("Total Electricity for the Above", objCalc.dblField231, "231")

        End If
        'Electricity for Lighting
        DrawValueC2("Electricity for Lighting", objCalc.dblField232, FormatCookerBoiler)

        ' A blank line precedes the optional generation block.
        NewLine()
        'Energy Saving/Generation Technologies
        If objData.PVPresent Or objData.PVPresent2 Or objData.MWT_Present Or IsBoilerEfficiencySourceDatabase_Cogen(objData.BoilerSelect) Then
            ' This block appears if any PV array (PVPresent or PVPresent2), a wind turbine, or a
            ' micro-cogeneration boiler (as judged by IsBoilerEfficiencySourceDatabase_Cogen) is
            ' present. The same four-way test opens the matching blocks in the cost, CO2 and
            ' primary-energy sections.
            DrawStringY("Energy Saving/Generation Technologies", intX, FontStyle.Bold, 8, False)

            'Electricity Generated by PVs
            If objData.PVPresent Or objData.PVPresent2 Then
                ' Either PV flag shows a single combined PV row (233). There is no separate row
                ' for the second array.
                DrawValueC2("Electricity Generated by PVs", objCalc.dblField233, "233")
            End If
            'Electricity Generated by Wind Turbines
            If objData.MWT_Present Then
                DrawValueC2("Electricity Generated by Wind Turbine", objCalc.dblField234, "234")
            End If

            'Electricity Generated by Micro-Cogen
            If IsBoilerEfficiencySourceDatabase_Cogen(objData.BoilerSelect) Then
                ' Micro-cogeneration has one row (235) labelled as used or generated. Its sign
                ' comes from the calculation, not from anything chosen here.
                DrawValueC2("Electricity Used or Generated by Micro-Cogeneration", objCalc.dblField235, "235")
            End If

            ' The NewLine sits inside the If, so no blank line is added when the block is absent.
            NewLine()
        End If


        If objData.HEPresent Or objData.NTPresent Or objData.NTPresent2 Or objData.NTPresent3 Or objData.NTPresent4 Or objData.NTPresent5 Or objData.NTPresent6 Then
            ' In this energy section, the special-features table puts the price in column 2 and
            ' kWh in column 3. The cost section reverses that and has kWh in column 2 and price in
            ' column 3.
            DrawString("Special Features", aCol(1), FontStyle.Bold, 8, False)
            DrawString("Fuel", aCol(2), FontStyle.Underline, 8, False)
            DrawStringY("kWh/Year", aCol(3), -1, 8, False)
            'Heat Produced by Hydro Electric Generators-Fuel

            If objData.HEPresent Then
                ' The hydro-electric row always uses the 'a' slot: 236a here, then 253a, 270a and
                ' 270aPrimaryEnergy later.
                DrawString("Electricity Generated by Hydro-Electric Generators", aCol(1), FontStyle.Regular, 8, False)
                DrawString(RoundSAP(objCalc.dblProducedPriceHE), aCol(2), -1, 8, False)

                ' Each table row is built from several DrawString calls at aCol positions. The row
                ' ends with a DrawStringY or DrawStringYBlue call, as every row here does. Keep
                ' that final call when adding columns.
                DrawString(RoundSAP(objCalc.dblField236a), aCol(3), -1, 8, False)
                DrawStringYBlue("(236a)", aCol(4), -1, 8, False)


            End If

            If objData.NTPresent Then
                ' Each special feature prints its free-text description on its own line, then a
                ' saved-or-generated row and a used row. Both rows take their values from the
                ' matching feature fields.
                DrawStringY(objData.NTDescription, aCol(1), FontStyle.Regular, 8, False)
                DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblSavedPriceNT), aCol(2), -1, 8, False)

                ' For the first feature, generated or saved energy is 236b and energy used is
                ' 237b.
                DrawString(RoundSAP(objCalc.dblField236b), aCol(3), -1, 8, False)
                DrawStringYBlue("(236b)", aCol(4), -1, 8, False)

                ' The "Energy Used" row repeats the price-then-kWh column order of the row above
                ' it, with the used price.
                DrawString("   Energy Used", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblUsedPriceNT), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblField237b), aCol(3), -1, 8, False)
                DrawStringYBlue("(237b)", aCol(4), -1, 8, False)
            End If

            ' Features 2 to 6 follow the same pattern with letters shifted: NTPresent2 uses 'c',
            ' NTPresent3 'd', and so on up to NTPresent6 with 'g'. For example, feature 3 reads
            ' 236d and 237d here, 253d and 254d for cost, and 270d and 271d for CO2.
            If objData.NTPresent2 Then
                DrawStringY(objData.NTDescription2, aCol(1), FontStyle.Regular, 8, False)
                DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblSavedPriceNT2), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblField236c), aCol(3), -1, 8, False)
                DrawStringYBlue("(236c)", aCol(4), -1, 8, False)

                DrawString("   Energy Used", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblUsedPriceNT2), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblField237c), aCol(3), -1, 8, False)
                DrawStringYBlue("(237c)", aCol(4), -1, 8, False)
            End If

            If objData.NTPresent3 Then
                DrawStringY(objData.NTDescription3, aCol(1), FontStyle.Regular, 8, False)
                DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblSavedPriceNT3), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblField236d), aCol(3), -1, 8, False)
                DrawStringYBlue("(236d)", aCol(4), -1, 8, False)

                DrawString("   Energy Used", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblUsedPriceNT3), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblField237d), aCol(3), -1, 8, False)
                DrawStringYBlue("(237d)", aCol(4), -1, 8, False)
            End If

            If objData.NTPresent4 Then
                DrawStringY(objData.NTDescription4, aCol(1), FontStyle.Regular, 8, False)
                DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblSavedPriceNT4), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblField236e), aCol(3), -1, 8, False)
                DrawStringYBlue("(236e)", aCol(4), -1, 8, False)

                DrawString("   Energy Used", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblUsedPriceNT4), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblField237e), aCol(3), -1, 8, False)
                DrawStringYBlue("(237e)", aCol(4), -1, 8, False)
            End If

            If objData.NTPresent5 Then
                DrawStringY(objData.NTDescription5, aCol(1), FontStyle.Regular, 8, False)
                DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblSavedPriceNT5), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblField236f), aCol(3), -1, 8, False)
                DrawStringYBlue("(236f)", aCol(4), -1, 8, False)

                DrawString("   Energy Used", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblUsedPriceNT5), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblField237f), aCol(3), -1, 8, False)
                DrawStringYBlue("(237f)", aCol(4), -1, 8, False)
            End If

            If objData.NTPresent6 Then
                DrawStringY(objData.NTDescription6, aCol(1), FontStyle.Regular, 8, False)
                DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblSavedPriceNT6), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblField236g), aCol(3), -1, 8, False)
                DrawStringYBlue("(236g)", aCol(4), -1, 8, False)

                DrawString("   Energy Used", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblUsedPriceNT6), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblField237g), aCol(3), -1, 8, False)
                DrawStringYBlue("(237g)", aCol(4), -1, 8, False)
            End If

            ' A trailing blank line is added only when the special-features table was drawn.
            NewLine()
        End If

        '==================================================================================================================================

        If intOutputType = sapOutputType.sapOutputType_SAP Or intOutputType = sapOutputType.sapOutputType_SAPI Or _
            intOutputType = sapOutputType.sapOutputType_Costs Or intOutputType = sapOutputType.sapOutputType_CostsI Or _
            intOutputType = sapOutputType.sapOutputType_RHI Then

            ' Fuel costs are drawn for SAP, SAPI, Costs, CostsI and RHI output, but not for DER or
            ' TER. Those two types go straight from energy requirements to CO2 emissions.
            DrawSectionHeading("10a. Fuel Costs - Individual Heating Systems")
            objDoc.Outlines.Add("10a. Fuel Costs - Individual Heating Systems", objPage, True, PdfOutlineStyle.Bold)

            ' The column headings span two lines: "Fuel / Fuel / Fuel Cost" on the first and
            ' "(kWh/Year) / Price / (£/Year)" on the second. Column 2 is the kWh quantity, column
            ' 3 the price and column 4 the annual cost.
            DrawString("Fuel", aCol(2), FontStyle.Bold, 8, False)
            DrawString("Fuel", aCol(3), -1, 8, False)
            DrawStringY("Fuel Cost", aCol(4), -1, 8, False)


            ' The second heading line completes the column captions, and its final DrawStringY
            ' call moves down to the first cost row.
            DrawString("(kWh/Year)", aCol(2), -1, 8, False)
            DrawString("Price", aCol(3), -1, 8, False)
            DrawStringY("(£/Year)", aCol(4), -1, 8, False)

            ' For an electric CPSU, main system 1 space heating is costed in two rows, high and
            ' low rate, both tagged (240). Their kWh come from the on/off-peak totals printed
            ' under the CPSU space-heating block.
            If IsWH_FromElectricCPSU(objData.HotWaterHeatingType) Then
                DrawStringY("Space Heating (Main System 1)", aCol(1), FontStyle.Regular, 8, False)

                DrawString("   High Rate Cost", aCol(1), -1, 8, False)
                ' The high-rate row pairs dblField211OnPeak with dblFuelPriceOnPeak. The low-rate
                ' row below pairs the OffPeak fields the same way.
                DrawString(RoundSAP(objCalc.dblField211OnPeak), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblFuelPriceOnPeak), aCol(3), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblField240OnPeak), aCol(4), -1, 8, False)
                DrawStringYBlue("(240)", aCol(5), -1, 8, False)

                DrawString("   Low Rate Cost", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField211OffPeak), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblFuelPriceOffPeak), aCol(3), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblField240OffPeak), aCol(4), -1, 8, False)
                DrawStringYBlue("(240)", aCol(5), -1, 8, False)
            Else
                ' Otherwise a single row shows the whole of 211 at the main heating price, giving
                ' cost 240.
                DrawString("Space Heating (Main System 1)", aCol(1), FontStyle.Regular, 8, False)
                DrawString(RoundSAP(objCalc.dblField211), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblFuelPriceMH), aCol(3), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblField240), aCol(4), -1, 8, False)
                DrawStringYBlue("(240)", aCol(5), -1, 8, False)
            End If

            If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
                DrawString("Space Heating (Main System 2)", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField213), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblFuelPriceMH2), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField241), aCol(4), -1, 8, False)
                DrawStringYBlue("(241)", aCol(5), -1, 8, False)
            End If


            ' Secondary cost (242) appears under the same condition as the secondary energy rows.
            If (objData.SecondaryHeatingType <> "None") Or IsBoilerEfficiencySourcePackage(objData.BoilerSelect) Then
                DrawString("Space Heating (Secondary)", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField215), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblFuelPriceSH), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField242), aCol(4), -1, 8, False)
                DrawStringYBlue("(242)", aCol(5), -1, 8, False)
            End If

            ' If there is electric water heating there are two different layouts
            If Not IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then
                ' The off-peak water layout applies whenever either off-peak water cost (245 or
                ' 246) is positive. In that case, the summer-immersion and single-rate water rows
                ' in the Else branch are not drawn.
                If objCalc.dblField245 > 0 Or objCalc.dblField246 > 0 Then
                    DrawStringY("Water Heating (Electric Off-Peak)", aCol(1), FontStyle.Underline, 8, False)

                    ' This is for all WH except electric CPSU!
                    If Not IsWH_FromElectricCPSU(objData.HotWaterHeatingType) Then
                        DrawString("   High Rate Fraction", aCol(1), FontStyle.Regular, 8, False)
                        DrawString(RoundSAP(objCalc.dblField243), aCol(2), -1, 8, False)
                        DrawStringYBlue("(243)", aCol(3), -1, 8, False)

                        DrawString("   Low Rate Fraction", aCol(1), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblField244), aCol(2), -1, 8, False)
                        DrawStringYBlue("(244)", aCol(3), -1, 8, False)
                    End If


                    ' Both rate rows take their kWh from the on/off-peak split of 219. They use
                    ' the same on/off-peak prices as CPSU space heating and give costs 245 and
                    ' 246.
                    DrawString("   High Rate Cost", aCol(1), FontStyle.Regular, 8, False)
                    DrawString(RoundSAP(objCalc.dblField219OnPeak), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblFuelPriceOnPeak), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField245), aCol(4), -1, 8, False)
                    DrawStringYBlue("(245)", aCol(5), -1, 8, False)

                    DrawString("   Low Rate Cost", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField219OffPeak), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblFuelPriceOffPeak), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField246), aCol(4), -1, 8, False)
                    DrawStringYBlue("(246)", aCol(5), -1, 8, False)

                Else
                    ' Summer immersion with no off-peak cost gives a normal water row (247), then
                    ' a summer section. Its layout depends on whether the summer immersion itself
                    ' has off-peak costs.
                    If objData.SummerImmersionPresent Then
                        DrawString("Water Heating", aCol(1), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblField219), aCol(2), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblFuelPriceDHW), aCol(3), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblField247), aCol(4), -1, 8, False)
                        DrawStringYBlue("(247)", aCol(5), -1, 8, False)

                        ' If either summer off-peak cost is positive, the summer immersion is
                        ' shown with its own fractions (except for CPSU) and high- and low-rate
                        ' rows. These use the Summer variants of 219, 243, 244, 245 and 246, and
                        ' are tagged like the winter ones.
                        If objCalc.dblField245Summer > 0 Or objCalc.dblField246Summer > 0 Then
                            DrawStringY("Water Heating (Summer Immersion)", aCol(1), FontStyle.Underline, 8, False)
                            If Not IsWH_FromElectricCPSU(objData.HotWaterHeatingType) Then
                                DrawString("   High Rate Fraction", aCol(1), FontStyle.Regular, 8, False)
                                DrawString(RoundSAP(objCalc.dblField243Summer), aCol(2), -1, 8, False)
                                DrawStringYBlue("(243)", aCol(3), -1, 8, False)
                                DrawString("   Low Rate Fraction", aCol(1), -1, 8, False)
                                DrawString(RoundSAP(objCalc.dblField244Summer), aCol(2), -1, 8, False)
                                DrawStringYBlue("(244)", aCol(3), -1, 8, False)
                            End If
                            DrawString("   High Rate Cost", aCol(1), FontStyle.Regular, 8, False)
                            DrawString(RoundSAP(objCalc.dblField219OnPeakSummer), aCol(2), -1, 8, False)
                            DrawString(RoundSAP(objCalc.dblFuelPriceOnPeak), aCol(3), -1, 8, False)
                            DrawString(RoundSAP(objCalc.dblField245Summer), aCol(4), -1, 8, False)
                            DrawStringYBlue("(245)", aCol(5), -1, 8, False)

                            DrawString("   Low Rate Cost", aCol(1), -1, 8, False)
                            DrawString(RoundSAP(objCalc.dblField219OffPeakSummer), aCol(2), -1, 8, False)
                            DrawString(RoundSAP(objCalc.dblFuelPriceOffPeak), aCol(3), -1, 8, False)
                            DrawString(RoundSAP(objCalc.dblField246Summer), aCol(4), -1, 8, False)
                            DrawStringYBlue("(246)", aCol(5), -1, 8, False)
                        Else
                            ' Otherwise the summer immersion is costed as one row at
                            ' dblFuelPriceDHWSummer, reusing tag 247.
                            DrawString("Water Heating (Summer Immersion)", aCol(1), -1, 8, False)
                            DrawString(RoundSAP(objCalc.dblField219Summer), aCol(2), -1, 8, False)
                            DrawString(RoundSAP(objCalc.dblFuelPriceDHWSummer), aCol(3), -1, 8, False)
                            DrawString(RoundSAP(objCalc.dblField247Summer), aCol(4), -1, 8, False)
                            DrawStringYBlue("(247)", aCol(5), -1, 8, False)
                        End If
                    Else
                        ' This is the plain case: one water-heating row at dblFuelPriceDHW giving
                        ' cost 247.
                        DrawString("Water Heating", aCol(1), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblField219), aCol(2), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblFuelPriceDHW), aCol(3), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblField247), aCol(4), -1, 8, False)
                        DrawStringYBlue("(247)", aCol(5), -1, 8, False)
                    End If
                End If
            Else

                ' Community-only hot water is costed per source with the same slot letters as
                ' section 9a. CHP uses 310a with its own CHP price, and the result is 342a.
                If objData.DHWonlySource = HeatSource_CHP Then
                    DrawString("Water Heating from " & objData.DHWonlySource, aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField310a_DHW), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblFuelPriceDHW_CHP), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField342a_DHW), aCol(4), -1, 8, False)
                    DrawStringYBlue("(342a)", aCol(5), -1, 8, False)
                    If objData.DHWonlySource2 <> "None" Then
                        DrawString("Water Heating from " & objData.DHWonlySource2, aCol(1), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblField310b_DHW), aCol(2), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblFuelPriceDHW_C2), aCol(3), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblField342b_DHW), aCol(4), -1, 8, False)
                        DrawStringYBlue("(342b)", aCol(5), -1, 8, False)
                    End If
                Else
                    ' A non-CHP first source uses 310b at price DHW_C2 (giving 342b). An optional
                    ' second source uses 310c at price DHW_C3 (giving 342c).
                    DrawString("Water Heating from " & objData.DHWonlySource, aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField310b_DHW), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblFuelPriceDHW_C2), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField342b_DHW), aCol(4), -1, 8, False)
                    DrawStringYBlue("(342b)", aCol(5), -1, 8, False)
                    If objData.DHWonlySource2 <> "None" Then
                        DrawString("Water Heating from " & objData.DHWonlySource2, aCol(1), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblField310c_DHW), aCol(2), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblFuelPriceDHW_C3), aCol(3), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblField342c_DHW), aCol(4), -1, 8, False)
                        DrawStringYBlue("(342c)", aCol(5), -1, 8, False)
                    End If
                End If

            End If


            'Space Cooling FUel - Individual Systems
            If objData.FixedAirConditioningPresent Then
                ' The cooling cost row (248) appears only with fixed air conditioning.
                DrawString("Space Cooling", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField221), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblFuelPriceCooling), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField248), aCol(4), -1, 8, False)
                DrawStringYBlue("(248)", aCol(5), -1, 8, False)
            End If

            DrawString("Pumps, Fans and Electric Keep-Hot", aCol(1), -1, 8, False)
            ' The pumps and fans row excludes mechanical ventilation fans. The kWh shown is 231
            ' minus 230a, because 230a has its own priced row below. For example, 231 = 250 and
            ' 230a = 100 print 150 kWh here.
            DrawString(RoundSAP(objCalc.dblField231 - objCalc.dblField230a), aCol(2), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblFuelPricePumpsAndFans), aCol(3), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField249), aCol(4), -1, 8, False)
            DrawStringYBlue("(249)", aCol(5), -1, 8, False)

            ' The mechanical ventilation row is drawn only when its cost, dblField249MV, is
            ' positive. It reuses tag (249) with its own price, dblFuelPriceMV.
            If objCalc.dblField249MV > 0 Then
                DrawString("Mechanical Ventilation Fans", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField230a), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblFuelPriceMV), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField249MV), aCol(4), -1, 8, False)
                DrawStringYBlue("(249)", aCol(5), -1, 8, False)

            End If

            DrawString("Lighting", aCol(1), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField232), aCol(2), -1, 8, False)
            ' Lighting (232) is priced with the same dblFuelPricePumpsAndFans value used for the
            ' pumps and fans row, and gives cost 250.
            DrawString(RoundSAP(objCalc.dblFuelPricePumpsAndFans), aCol(3), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField250), aCol(4), -1, 8, False)
            DrawStringYBlue("(250)", aCol(5), -1, 8, False)

            DrawString("Additional Standing Charges", aCol(1), -1, 8, False)
            ' Standing charges (251) fill only the cost column, with no kWh or price entries.
            DrawString(RoundSAP(objCalc.dblField251), aCol(4), -1, 8, False)
            DrawStringYBlue("(251)", aCol(5), -1, 8, False)

            NewLine()

            'energy saving,generation technologies
            If objData.PVPresent Or objData.PVPresent2 Or objData.MWT_Present Or IsBoilerEfficiencySourceDatabase_Cogen(objData.BoilerSelect) Then
                ' The generation cost block uses the same presence test as in section 9a. The rows
                ' are tagged 252a (PV), 252b (wind) and 252c (micro-cogeneration).
                DrawStringY("Energy Saving/Generation Technologies", intX, FontStyle.Bold, 8, False)

                'Energy Saving/Generation Technologies-Fuel
                If objData.PVPresent Or objData.PVPresent2 Then
                    DrawString("Photovoltaics", aCol(1), FontStyle.Regular, 8, False)
                    DrawString(RoundSAP(objCalc.dblField233), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblProducedPricePV), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField252PV), aCol(4), -1, 8, False)
                    DrawStringYBlue("(252a)", aCol(5), -1, 8, False)
                End If

                ' The wind turbine cost pairs 234 with the produced price for wind, giving 252MWT.
                If objData.MWT_Present Then
                    DrawString("Wind Turbines", aCol(1), FontStyle.Regular, 8, False)
                    DrawString(RoundSAP(objCalc.dblField234), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblProducedPriceMWT), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField252MWT), aCol(4), -1, 8, False)
                    DrawStringYBlue("(252b)", aCol(5), -1, 8, False)
                End If

                ' Micro-cogeneration is costed at its own produced price, dblProducedPriceMC,
                ' giving 252MC.
                If IsBoilerEfficiencySourceDatabase_Cogen(objData.BoilerSelect) Then
                    DrawString("Micro-Cogeneration", aCol(1), FontStyle.Regular, 8, False)
                    DrawString(RoundSAP(objCalc.dblField235), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblProducedPriceMC), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField252MC), aCol(4), -1, 8, False)
                    DrawStringYBlue("(252c)", aCol(5), -1, 8, False)
                End If

                NewLine()
            End If

            ' The special-features cost table keeps the column order of this section: kWh in
            ' column 2, price in column 3, cost in column 4. Saved and used costs are tagged 253x
            ' and 254x with the feature letters a to g.
            If objData.HEPresent Or objData.NTPresent Or objData.NTPresent2 Or objData.NTPresent3 Or objData.NTPresent4 Or objData.NTPresent5 Or objData.NTPresent6 Then
                DrawStringY("Special Features", aCol(1), FontStyle.Bold, 8, False)

                'Heat Produced by Hydro Electric Generators-Fuel

                If objData.HEPresent Then
                    ' Hydro-electric cost uses slot 'a': 236a at the produced price gives 253a.
                    DrawString("Hydro-Electric Generators", aCol(1), FontStyle.Regular, 8, False)
                    DrawString(RoundSAP(objCalc.dblField236a), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblProducedPriceHE), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField253a), aCol(4), -1, 8, False)
                    DrawStringYBlue("(253a)", aCol(5), -1, 8, False)
                End If

                If objData.NTPresent Then
                    DrawStringY(objData.NTDescription, aCol(1), FontStyle.Regular, 8, False)
                    DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                    ' The first feature's generated or saved kWh (236b) times its saved price
                    ' appears as 253b. The used row pairs 237b with the used price as 254b.
                    DrawString(RoundSAP(objCalc.dblField236b), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblSavedPriceNT), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField253b), aCol(4), -1, 8, False)
                    DrawStringYBlue("(253b)", aCol(5), -1, 8, False)

                    DrawString("   Energy Used", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField237b), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblUsedPriceNT), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField254b), aCol(4), -1, 8, False)
                    DrawStringYBlue("(254b)", aCol(5), -1, 8, False)
                End If

                If objData.NTPresent2 Then
                    DrawStringY(objData.NTDescription2, aCol(1), FontStyle.Regular, 8, False)
                    DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField236c), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblSavedPriceNT2), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField253c), aCol(4), -1, 8, False)
                    DrawStringYBlue("(253c)", aCol(5), -1, 8, False)

                    DrawString("   Energy Used", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField237c), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblUsedPriceNT2), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField254c), aCol(4), -1, 8, False)
                    DrawStringYBlue("(254c)", aCol(5), -1, 8, False)
                End If

                If objData.NTPresent3 Then
                    DrawStringY(objData.NTDescription3, aCol(1), FontStyle.Regular, 8, False)
                    DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField236d), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblSavedPriceNT3), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField253d), aCol(4), -1, 8, False)
                    DrawStringYBlue("(253d)", aCol(5), -1, 8, False)

                    DrawString("   Energy Used", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField237d), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblUsedPriceNT3), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField254d), aCol(4), -1, 8, False)
                    DrawStringYBlue("(254d)", aCol(5), -1, 8, False)
                End If

                If objData.NTPresent4 Then
                    DrawStringY(objData.NTDescription4, aCol(1), FontStyle.Regular, 8, False)
                    DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField236e), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblSavedPriceNT4), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField253e), aCol(4), -1, 8, False)
                    DrawStringYBlue("(253e)", aCol(5), -1, 8, False)

                    DrawString("   Energy Used", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField237e), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblUsedPriceNT4), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField254e), aCol(4), -1, 8, False)
                    DrawStringYBlue("(254e)", aCol(5), -1, 8, False)
                End If

                If objData.NTPresent5 Then
                    DrawStringY(objData.NTDescription5, aCol(1), FontStyle.Regular, 8, False)
                    DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField236f), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblSavedPriceNT5), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField253f), aCol(4), -1, 8, False)
                    DrawStringYBlue("(253f)", aCol(5), -1, 8, False)

                    DrawString("   Energy Used", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField237f), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblUsedPriceNT5), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField254f), aCol(4), -1, 8, False)
                    DrawStringYBlue("(254f)", aCol(5), -1, 8, False)
                End If

                If objData.NTPresent6 Then
                    DrawStringY(objData.NTDescription6, aCol(1), FontStyle.Regular, 8, False)
                    DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField236g), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblSavedPriceNT6), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField253g), aCol(4), -1, 8, False)
                    DrawStringYBlue("(253g)", aCol(5), -1, 8, False)

                    DrawString("   Energy Used", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField237g), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblUsedPriceNT6), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField254g), aCol(4), -1, 8, False)
                    DrawStringYBlue("(254g)", aCol(5), -1, 8, False)
                End If


                NewLine()
            End If

            ' A grey rule is drawn, then the cursor advances, so the total sits below a separating
            ' line.
            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New System.Drawing.Point(intX, intY), New System.Drawing.Point(intX2, intY))
            intY = intY + 1.33333333333333 * 2.5

            DrawString("Total Energy Cost", aCol(1), -1, 8, False)
            ' The total energy cost (255) is read from objCalc. It is not the sum of the rows
            ' shown, so hidden rows can't change it.
            DrawString(RoundSAP(objCalc.dblField255), aCol(4), -1, 8, False)
            DrawStringYBlue("(255)", aCol(5), -1, 8, False)

            NewLine()

            ' In VB, "=" binds tighter than Not, and Not tighter than And, so this reads as "not
            ' RHI and not Costs and not CostsI". Inside the cost section only SAP and SAPI reach
            ' the rating block.
            If Not intOutputType = sapOutputType.sapOutputType_RHI _
                And Not intOutputType = sapOutputType.sapOutputType_Costs _
                And Not intOutputType = sapOutputType.sapOutputType_CostsI Then
                DrawSectionHeading("11a. SAP Rating - Individual Heating Systems")

                objDoc.Outlines.Add("11a. SAP Rating - Individual Heating Systems", objPage, True, PdfOutlineStyle.Bold)

                ' The deflator (256) and energy cost factor (257) come before the unrounded SAP
                ' value (258). That value is printed without a reference tag.
                DrawValueC2("Energy Cost Deflator", objCalc.dblField256, "256")
                DrawValueC2("Energy Cost Factor", objCalc.dblField257, "257")
                ' Passing Nothing as the tag leaves the SAP value without a bracketed reference.
                ' The red rating below carries (258) instead.
                DrawValueC2("SAP Value", objCalc.dblField258, Nothing)

                ' The rating and band are drawn in red as the headline result. The rating row ends
                ' with the blue (258) tag, and the band row ends with DrawStringYRed.
                DrawStringRed("SAP Rating", aCol(1), FontStyle.Bold, 8, False)
                DrawStringRed(objCalc.SAPrating, aCol(2), -1, 8, False)
                DrawStringYBlue("(258)", aCol(3), -1, 8, False)
                DrawStringRed("SAP Band", aCol(1), -1, 8, False)
                DrawStringYRed(objCalc.SAPBand, aCol(2), -1, 8, False)
            End If


            ' A new page is forced only after the cost section, so the CO2 section starts on a
            ' fresh page for the five output types that drew costs. For DER and TER it simply
            ' continues the current page.
            NewPage()
        End If
        '==========================================================================================================================================
        DrawSectionHeading("12a. CO2 Emissions - Individual Heating Systems")
        ' The CO2 section is drawn for every output type, including DER and TER.
        objDoc.Outlines.Add("12a. CO2 Emissions - Individual Heating Systems", objPage, True, PdfOutlineStyle.Bold)

        'CO2- Individual
        DrawString("Energy", aCol(2), FontStyle.Bold, 8, False)
        ' Column 3 here is the emission factor and column 4 the emissions in kg CO2 per year.
        ' Column 2 still holds the kWh.
        DrawString("Emission", aCol(3), -1, 8, False)
        DrawStringY("Emissions", aCol(4), -1, 8, False)

        DrawString("(kWh/Year)", aCol(2), -1, 8, False)
        DrawString("Factor", aCol(3), -1, 8, False)
        DrawStringY("(kg CO2/Year)", aCol(4), -1, 8, False)


        'Main Heating System 1 - Individual

        DrawString("Space Heating (Main System 1)", aCol(1), FontStyle.Regular, 8, False)
        ' Main system 1 emissions (261) are printed even for an electric CPSU. The kWh shown is
        ' the whole of 211, not the on/off-peak split used for costs.
        DrawString(RoundSAP(objCalc.dblField211), aCol(2), -1, 8, False)
        ' Each fuel line shows the factor stored beside its result (for example 261Factor next to
        ' 261), so the printed factor matches the one the calculation used.
        DrawString(RoundSAP(objCalc.dblField261Factor), aCol(3), -1, 8, False)
        DrawString(RoundSAP(objCalc.dblField261), aCol(4), -1, 8, False)
        DrawStringYBlue("(261)", aCol(5), -1, 8, False)

        'Main Heating System 2 - Individual

        If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            DrawString("Space Heating (Main System 2)", aCol(1), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField213), aCol(2), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField262Factor), aCol(3), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField262), aCol(4), -1, 8, False)
            DrawStringYBlue("(262)", aCol(5), -1, 8, False)
        End If

        'Secondary Heating System or Gas/Oil Boiler Flue Gas Heat Recovery - Individual
        If (objData.SecondaryHeatingType <> "None") Or IsBoilerEfficiencySourcePackage(objData.BoilerSelect) Then
            DrawString("Space Heating (Secondary)", aCol(1), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField215), aCol(2), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField263Factor), aCol(3), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField263), aCol(4), -1, 8, False)
            DrawStringYBlue("(263)", aCol(5), -1, 8, False)
        End If

        ' Individual water heating lists 219 against factor 264. Community-only hot water gets the
        ' detailed CHP and boiler breakdown in the Else branch.
        If Not IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then
            'Water Heating - Individual
            DrawString("Water Heating", aCol(1), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField219), aCol(2), -1, 8, False)

            DrawString(RoundSAP(objCalc.dblField264Factor), aCol(3), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField264), aCol(4), -1, 8, False)
            DrawStringYBlue("(264)", aCol(5), -1, 8, False)

            ' The summer immersion has its own factor and emissions, but reuses tag (264).
            If objData.SummerImmersionPresent Then
                DrawString("Water Heating (Summer Immersion)", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField219Summer), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField264SummerFactor), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField264Summer), aCol(4), -1, 8, False)
                DrawStringYBlue("(264)", aCol(5), -1, 8, False)
            End If

        Else
            ' community water heating
            DrawStringY("Community Water Heating", aCol(1), FontStyle.Underline, 8, False)
            ' A CHP first source shows its electrical efficiency (361) and heat efficiency (362),
            ' then a fuel-input row and an electricity-credit row. The credit row reduces the
            ' total.
            If objData.DHWonlySource = HeatSource_CHP Then
                ' Both efficiency lines use DrawValueC2 like the other single-value rows. The
                ' third argument differs from the numeric tags used elsewhere.
                DrawValueC2("    Electrical Efficiency of CHP Unit", objCalc.dblField361_DHW, TypeHeatPump)
                DrawValueC2("    Heat Efficiency of CHP Unit", objCalc.dblField362_DHW, TypeHeatPumpI)
                DrawString("    Water Heated by CHP", aCol(1), -1, 8, False)
                ' Fuel burned by the CHP is heat delivered divided by the heat efficiency
                ' percentage. For example, 310a = 3000 kWh and 362 = 50 give 3000 × 100 / 50 =
                ' 6000 kWh. This requires dblField362_DHW to be non-zero.
                DrawString(RoundSAP(objCalc.dblField310a_DHW * 100 / objCalc.dblField362_DHW), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField365Factor_DHW), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField365_DHW), aCol(4), -1, 8, False)
                DrawStringYBlue("(365)", aCol(5), -1, 8, False)

                DrawString("        Less Credit Emissions for Electricity", aCol(1), -1, 8, False)
                ' The electricity credit is fuel input times electrical efficiency, with the sign
                ' flipped. For example, 3000 × 30 / 50 gives −1800 kWh, the same as 6000 kWh ×
                ' 30%. It is printed against the 366 factor.
                DrawString(RoundSAP(-objCalc.dblField310a_DHW * objCalc.dblField361_DHW / objCalc.dblField362_DHW), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField366Factor_DHW), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField366_DHW), aCol(4), -1, 8, False)
                DrawStringYBlue("(366)", aCol(5), -1, 8, False)


                If objData.DHWonlySource2 <> "None" Then
                    DrawValueC2("    Efficiency of " & objData.DHWonlySource2, objCalc.dblField367b_DHW, "367b")
                    DrawString("    CO2 Associated with " & objData.DHWonlySource2, aCol(1), -1, 8, False)
                    ' A second source behind CHP sits in slot 'b': fuel = 310b × 100 / 367b. For
                    ' example, 2000 kWh at 80% gives 2500 kWh, and its emissions are 368.
                    DrawString(RoundSAP(objCalc.dblField310b_DHW * 100 / objCalc.dblField367b_DHW), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField368Factor_DHW), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField368_DHW), aCol(4), -1, 8, False)
                    DrawStringYBlue("(368)", aCol(5), -1, 8, False)
                End If
            Else
                ' A non-CHP first source takes slot 'b' (367b, 368), and an optional second takes
                ' slot 'c' (367c, 369).
                DrawValueC2("    Efficiency of " & objData.DHWonlySource, objCalc.dblField367b_DHW, "367b")
                DrawString("    CO2 Associated with " & objData.DHWonlySource, aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField310b_DHW * 100 / objCalc.dblField367b_DHW), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField368Factor_DHW), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField368_DHW), aCol(4), -1, 8, False)
                DrawStringYBlue("(368)", aCol(5), -1, 8, False)

                If objData.DHWonlySource2 <> "None" Then
                    DrawValueC2("    Efficiency of " & objData.DHWonlySource2, objCalc.dblField367c_DHW, "367c")
                    DrawString("    CO2 Associated with " & objData.DHWonlySource2, aCol(1), -1, 8, False)
                    ' The second source's fuel input is 310c × 100 / 367c, so 367c must be
                    ' non-zero whenever DHWonlySource2 is set.
                    DrawString(RoundSAP(objCalc.dblField310c_DHW * 100 / objCalc.dblField367c_DHW), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField369Factor_DHW), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField369_DHW), aCol(4), -1, 8, False)
                    DrawStringYBlue("(369)", aCol(5), -1, 8, False)
                End If
            End If

            ' Distribution electricity (313) is listed against factor 372 for every community DHW
            ' case.
            DrawString("    CO2 from Heat Distribution", aCol(1), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField313_DHW), aCol(2), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField372Factor_DHW), aCol(3), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField372_DHW), aCol(4), -1, 8, False)
            DrawStringYBlue("(372)", aCol(5), -1, 8, False)

            ' The community DHW total (373) is drawn with DrawValueC4, where the other single
            ' values use DrawValueC2.
            DrawValueC4("    Total CO2 Associated with Community DHW", objCalc.dblField373_DHW, "373")
        End If

        'Total - Space and Water Heating - Individual Systems-Emissions
        DrawString("Space and Water Heating", aCol(1), -1, 8, False)
        ' The space and water heating total (265) fills only the emissions column. It is read from
        ' objCalc, not added up from the lines above.
        DrawString(RoundSAP(objCalc.dblField265), aCol(4), -1, 8, False)
        DrawStringYBlue("(265)", aCol(5), -1, 8, False)

        'Space Cooling - Individual Syatem-Emissions
        If objData.FixedAirConditioningPresent Then
            ' Cooling emissions use dblEmissionsCooling as the factor and give 266.
            DrawString("Space Cooling", aCol(1), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField221), aCol(2), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblEmissionsCooling), aCol(3), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField266), aCol(4), -1, 8, False)
            DrawStringYBlue("(266)", aCol(5), -1, 8, False)
        End If

        'Electricity for Pumps and Fans - Individual Systems
        DrawString("Electricity for Pumps, Fans and Electric Keep-Hot", aCol(1), -1, 8, False)
        ' Pumps and fans here use the whole of 231, mechanical ventilation included, unlike the
        ' cost section, which subtracts 230a. Lighting below uses the same dblEmissionsElectricity
        ' factor.
        DrawString(RoundSAP(objCalc.dblField231), aCol(2), -1, 8, False)
        DrawString(RoundSAP(objCalc.dblEmissionsElectricity), aCol(3), -1, 8, False)
        DrawString(RoundSAP(objCalc.dblField267), aCol(4), -1, 8, False)
        DrawStringYBlue("(267)", aCol(5), -1, 8, False)

        'Electricity for Lighting - Individual Systems
        DrawString("Electricity for Lighting", aCol(1), -1, 8, False)
        DrawString(RoundSAP(objCalc.dblField232), aCol(2), -1, 8, False)
        DrawString(RoundSAP(objCalc.dblEmissionsElectricity), aCol(3), -1, 8, False)
        DrawString(RoundSAP(objCalc.dblField268), aCol(4), -1, 8, False)
        DrawStringYBlue("(268)", aCol(5), -1, 8, False)

        ' A blank line precedes the generation and special-features CO2 blocks.
        NewLine()

        'Emissions Saving/Generation Technologies
        'Emissions from Electricity- Generated by PVs - fuel used in (233) "PVs" above
        If objData.PVPresent Or objData.PVPresent2 Or objData.MWT_Present Or IsBoilerEfficiencySourceDatabase_Cogen(objData.BoilerSelect) Then
            ' Generation emissions are tagged 269a (PV), 269b (wind) and 269c
            ' (micro-cogeneration), each with its own saved-emissions factor.
            DrawStringY("Energy Saving/Generation Technologies", intX, FontStyle.Bold, 8, False)

            'Energy Saving/Generation Technologies-CO2 Emissions
            If objData.PVPresent Or objData.PVPresent2 Then
                DrawString("Photovoltaics", aCol(1), FontStyle.Regular, 8, False)
                DrawString(RoundSAP(objCalc.dblField233), aCol(2), -1, 8, False)
                ' The PV factor, dblSavedEmissionsPV, is a separate field from the electricity
                ' factor used for consumption rows.
                DrawString(RoundSAP(objCalc.dblSavedEmissionsPV), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField269PV), aCol(4), -1, 8, False)
                DrawStringYBlue("(269a)", aCol(5), -1, 8, False)
            End If


            If objData.MWT_Present Then
                DrawString("Wind Turbines", aCol(1), FontStyle.Regular, 8, False)
                DrawString(RoundSAP(objCalc.dblField234), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsMWT), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField269MWT), aCol(4), -1, 8, False)
                DrawStringYBlue("(269b)", aCol(5), -1, 8, False)
            End If

            If IsBoilerEfficiencySourceDatabase_Cogen(objData.BoilerSelect) Then
                DrawString("Micro-Cogeneration", aCol(1), FontStyle.Regular, 8, False)
                DrawString(RoundSAP(objCalc.dblField235), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsMC), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField269MC), aCol(4), -1, 8, False)
                DrawStringYBlue("(269c)", aCol(5), -1, 8, False)
            End If

            NewLine()
        End If

        ' Special-feature emissions use 270x for saved or generated and 271x for used, with hydro
        ' fixed at 270a and features 1 to 6 mapped to letters b to g.
        If objData.HEPresent Or objData.NTPresent Or objData.NTPresent2 Or objData.NTPresent3 Or objData.NTPresent4 Or objData.NTPresent5 Or objData.NTPresent6 Then
            DrawStringY("Special Features", aCol(1), FontStyle.Bold, 8, False)

            If objData.HEPresent Then
                DrawString("Hydro-Electric Generators", aCol(1), FontStyle.Regular, 8, False)
                DrawString(RoundSAP(objCalc.dblField236a), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsHE), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField270a), aCol(4), -1, 8, False)
                DrawStringYBlue("(270a)", aCol(5), -1, 8, False)
            End If

            ' Each feature row pairs its kWh (236x or 237x) with the feature's own saved or used
            ' emission factor.
            If objData.NTPresent Then
                DrawStringY(objData.NTDescription, aCol(1), FontStyle.Regular, 8, False)

                DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField236b), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsNT), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField270b), aCol(4), -1, 8, False)
                DrawStringYBlue("(270b)", aCol(5), -1, 8, False)

                DrawString("   Energy Used", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField237b), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblUsedEmissionsNT), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField271b), aCol(4), -1, 8, False)
                DrawStringYBlue("(271b)", aCol(5), -1, 8, False)
            End If

            If objData.NTPresent2 Then
                DrawStringY(objData.NTDescription2, aCol(1), FontStyle.Regular, 8, False)
                DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField236c), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsNT2), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField270c), aCol(4), -1, 8, False)
                DrawStringYBlue("(270c)", aCol(5), -1, 8, False)

                DrawString("   Energy Used", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField237c), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblUsedEmissionsNT2), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField271c), aCol(4), -1, 8, False)
                DrawStringYBlue("(271c)", aCol(5), -1, 8, False)
            End If

            If objData.NTPresent3 Then
                DrawStringY(objData.NTDescription3, aCol(1), FontStyle.Regular, 8, False)
                DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField236d), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsNT3), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField270d), aCol(4), -1, 8, False)
                DrawStringYBlue("(270d)", aCol(5), -1, 8, False)

                DrawString("   Energy Used", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField237d), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblUsedEmissionsNT3), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField271d), aCol(4), -1, 8, False)
                DrawStringYBlue("(271d)", aCol(5), -1, 8, False)
            End If

            If objData.NTPresent4 Then
                DrawStringY(objData.NTDescription4, aCol(1), FontStyle.Regular, 8, False)
                DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField236e), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsNT4), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField270e), aCol(4), -1, 8, False)
                DrawStringYBlue("(270e)", aCol(5), -1, 8, False)

                DrawString("   Energy Used", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField237e), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblUsedEmissionsNT4), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField271e), aCol(4), -1, 8, False)
                DrawStringYBlue("(271e)", aCol(5), -1, 8, False)
            End If

            If objData.NTPresent5 Then
                DrawStringY(objData.NTDescription5, aCol(1), FontStyle.Regular, 8, False)
                DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField236f), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsNT5), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField270f), aCol(4), -1, 8, False)
                DrawStringYBlue("(270f)", aCol(5), -1, 8, False)

                DrawString("   Energy Used", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField237f), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblUsedEmissionsNT5), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField271f), aCol(4), -1, 8, False)
                DrawStringYBlue("(271f)", aCol(5), -1, 8, False)
            End If

            If objData.NTPresent6 Then
                DrawStringY(objData.NTDescription6, aCol(1), FontStyle.Regular, 8, False)
                DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField236g), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsNT6), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField270g), aCol(4), -1, 8, False)
                DrawStringYBlue("(270g)", aCol(5), -1, 8, False)

                DrawString("   Energy Used", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField237g), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblUsedEmissionsNT6), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField271g), aCol(4), -1, 8, False)
                DrawStringYBlue("(271g)", aCol(5), -1, 8, False)
            End If

            NewLine()
        End If



        ' A grey rule separates the itemised emissions from the overall total.
        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        objGFX.DrawLine(objXPen, New System.Drawing.Point(intX, intY), New System.Drawing.Point(intX2, intY))
        intY = intY + 1.33333333333333 * 2.5

        'Overall CO2 Emissions - kg/yr

        DrawString("Total CO2 kg/Year", aCol(1), -1, 8, False)
        ' The overall CO2 total (272) is read from objCalc, like the other totals.
        DrawString(RoundSAP(objCalc.dblField272), aCol(4), -1, 8, False)
        DrawStringYBlue("(272)", aCol(5), -1, 8, False)

        ' A blank line comes before the rating lines chosen by output type.
        NewLine()

        'EI Rating and Band
        If intOutputType = sapOutputType.sapOutputType_SAP Or intOutputType = sapOutputType.sapOutputType_SAPI Then
            ' SAP and SAPI show emissions per square metre (273), the EI value (274), and the EI
            ' rating and band in red. RHI shows only the per-m² figure. Costs and CostsI match no
            ' branch and print no rating lines.
            DrawStringRed("CO2 Emissions per M²", aCol(1), FontStyle.Bold, 8, False)
            DrawStringRed(RoundSAP(objCalc.dblField273), aCol(2), -1, 8, False)
            DrawStringYBlue("(273)", aCol(3), -1, 8, False)

            ' The EI value is printed without a reference tag, ending its row with DrawStringY.
            DrawString("EI Value", aCol(1), FontStyle.Regular, 8, False)
            DrawStringY(RoundSAP(objCalc.dblField274), aCol(2), -1, 8, False)

            DrawStringRed("EI Rating", aCol(1), FontStyle.Bold, 8, False)
            DrawStringRed(objCalc.EIRating, aCol(2), -1, 8, False)
            DrawStringYBlue("(274)", aCol(3), -1, 8, False)

            DrawStringRed("EI Band", aCol(1), -1, 8, False)
            DrawStringYRed(objCalc.EIBand, aCol(2), -1, 8, False)

        ElseIf intOutputType = sapOutputType.sapOutputType_RHI Then
            ' RHI output repeats only the per-m² line from the SAP branch.
            DrawStringRed("CO2 Emissions per M²", aCol(1), FontStyle.Bold, 8, False)
            DrawStringRed(RoundSAP(objCalc.dblField273), aCol(2), -1, 8, False)
            DrawStringYBlue("(273)", aCol(3), -1, 8, False)
        ElseIf intOutputType = sapOutputType.sapOutputType_DER Then
            ' DER output labels 273 as the dwelling emission rate. It uses RoundUp with 2, not
            ' RoundSAP, and adds its own bold bookmark.
            DrawStringRed("Dwelling CO2 Emission Rate (DER)", aCol(1), FontStyle.Bold, 8, False)
            DrawStringRed(RoundUp(objCalc.dblField273, 2), aCol(2), -1, 8, False)
            DrawStringYBlue("(273)", aCol(3), -1, 8, False)
            ' This bookmark lets the DER figure be reached directly from the PDF outline.
            objDoc.Outlines.Add("Dwelling CO2 Emission Rate (DER)", objPage, True, PdfOutlineStyle.Bold)
        ElseIf intOutputType = sapOutputType.sapOutputType_TER Then
            ' TER output shows heating and lighting emissions per m² (272a, 272b), then the target
            ' rate from TERRating, tagged (273) like DER and also rounded with RoundUp(…, 2).
            DrawStringRed("Emissions per m² for Space and Water Heating", aCol(1), FontStyle.Bold, 8, False)
            DrawStringRed(RoundSAP(objCalc.EmissionsHeating), aCol(2), -1, 8, False)
            DrawStringYBlue("(272a)", aCol(3), -1, 8, False)
            DrawStringRed("Emissions per m² for Lighting", aCol(1), -1, 8, False)
            DrawStringRed(RoundSAP(objCalc.EmissionsLighting), aCol(2), -1, 8, False)
            DrawStringYBlue("(272b)", aCol(3), -1, 8, False)
            DrawStringRed("Target CO2 Emission Rate (TER)", aCol(1), -1, 8, False)
            ' The TER value comes from TERRating rather than dblField273, and gets its own
            ' bookmark just after.
            DrawStringRed(RoundUp(objCalc.TERRating, 2), aCol(2), -1, 8, False)
            DrawStringYBlue("(273)", aCol(3), -1, 8, False)
            objDoc.Outlines.Add("Target CO2 Emission Rate (TER)", objPage, True, PdfOutlineStyle.Bold)
        End If

        ' A blank line separates the CO2 section from the optional primary energy section.
        NewLine()

        ' Primary energy is drawn for Costs, CostsI and RHI only, never for SAP, SAPI, DER or TER.
        If intOutputType = sapOutputType.sapOutputType_Costs Or intOutputType = sapOutputType.sapOutputType_CostsI Or _
          intOutputType = sapOutputType.sapOutputType_RHI Then

            'Primary Energy - Individual systems
            DrawSectionHeading("13a. Primary Energy - Individual Heating Systems")
            ' The primary energy rows reuse the CO2 layout and tags (261 to 273) with the
            ' PrimaryFactor and PrimaryEnergy fields.
            objDoc.Outlines.Add("13a. Primary Energy - Individual Heating Systems", objPage, True, PdfOutlineStyle.Bold)

            DrawString("Energy", aCol(2), FontStyle.Bold, 8, False)
            DrawString("Primary", aCol(3), -1, 8, False)
            DrawStringY("Primary Energy", aCol(4), -1, 8, False)

            DrawString("(kWh/Year)", aCol(2), -1, 8, False)
            DrawString("Factor", aCol(3), -1, 8, False)
            DrawStringY("(kWh/Year)", aCol(4), -1, 8, False)

            'Main Heating System 1 - Primary eenrgy -Individual systems
            DrawString("Space Heating (Main System 1)", aCol(1), FontStyle.Regular, 8, False)
            DrawString(RoundSAP(objCalc.dblField211), aCol(2), -1, 8, False)
            ' Column 3 is the primary energy factor and column 4 the primary energy in kWh per
            ' year.
            DrawString(RoundSAP(objCalc.dblField261PrimaryFactor), aCol(3), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField261PrimaryEnergy), aCol(4), -1, 8, False)
            DrawStringYBlue("(261)", aCol(5), -1, 8, False)

            'Main Heating System 2 - Primary Energy -Individual Systems
            If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
                DrawString("Space Heating (Main System 2)", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField213), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField262PrimaryFactor), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField262PrimaryEnergy), aCol(4), -1, 8, False)
                DrawStringYBlue("(262)", aCol(5), -1, 8, False)
            End If

            'Secondary Heating System or Gas/Oil Boiler Flue Gas Heat REcovery - Primary Energy -Individual Systems
            If (objData.SecondaryHeatingType <> "None") Or IsBoilerEfficiencySourcePackage(objData.BoilerSelect) Then
                DrawString("Space Heating (Secondary)", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField215), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField263PrimaryFactor), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField263PrimaryEnergy), aCol(4), -1, 8, False)
                DrawStringYBlue("(263)", aCol(5), -1, 8, False)
            End If

            'Water Heating - Primary Energy -Individual Systems
            If Not IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then
                'Water Heating - Primary Energy -Individual Systems
                DrawString("Water Heating", aCol(1), -1, 8, False)
                ' Water heating uses 219 with the 264 primary factor, and a summer immersion adds
                ' its own row with Summer fields.
                DrawString(RoundSAP(objCalc.dblField219), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField264PrimaryFactor), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField264PrimaryEnergy), aCol(4), -1, 8, False)
                DrawStringYBlue("(264)", aCol(5), -1, 8, False)
                If objData.SummerImmersionPresent Then
                    DrawString("Water Heating (Summer Immersion)", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField219Summer), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField264SummerPrimaryFactor), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField264SummerPrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(264)", aCol(5), -1, 8, False)
                End If
            Else
                ' Community-only hot water is broken down exactly as in the CO2 section: the same
                ' slot letters and the same fuel-input formulas, but with primary factors.
                DrawStringY("Community Water Heating", aCol(1), FontStyle.Underline, 8, False)
                If objData.DHWonlySource = HeatSource_CHP Then
                    DrawValueC2("    Electrical Efficiency of CHP Unit", objCalc.dblField361_DHW, TypeHeatPump)
                    DrawValueC2("    Heat Efficiency of CHP Unit", objCalc.dblField362_DHW, TypeHeatPumpI)
                    DrawString("    Water Heated by CHP", aCol(1), -1, 8, False)
                    ' The same division as in the CO2 section turns delivered heat into CHP fuel
                    ' input. For example, 3000 kWh at 50% gives 6000 kWh, so dblField362_DHW must
                    ' be non-zero here too.
                    DrawString(RoundSAP(objCalc.dblField310a_DHW * 100 / objCalc.dblField362_DHW), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField365PrimaryFactor_DHW), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField365PrimaryEnergy_DHW), aCol(4), -1, 8, False)
                    DrawStringYBlue("(365)", aCol(5), -1, 8, False)

                    DrawString("        Less Credit Emissions for Electricity", aCol(1), -1, 8, False)
                    ' The credit row has the same value and label as in the CO2 section, but is
                    ' printed against the 366 primary factor.
                    DrawString(RoundSAP(-objCalc.dblField310a_DHW * objCalc.dblField361_DHW / objCalc.dblField362_DHW), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField366PrimaryFactor_DHW), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField366PrimaryEnergy_DHW), aCol(4), -1, 8, False)
                    DrawStringYBlue("(366)", aCol(5), -1, 8, False)
                    If objData.DHWonlySource2 <> "None" Then
                        DrawValueC2("    Efficiency of " & objData.DHWonlySource2, objCalc.dblField367b_DHW, "367b")
                        DrawString("    Primary Energy for " & objData.DHWonlySource2, aCol(1), -1, 8, False)
                        ' The second source in slot 'b' behind CHP uses 310b × 100 / 367b, just as
                        ' in the CO2 section.
                        DrawString(RoundSAP(objCalc.dblField310b_DHW * 100 / objCalc.dblField367b_DHW), aCol(2), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblField368PrimaryFactor_DHW), aCol(3), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblField368PrimaryEnergy_DHW), aCol(4), -1, 8, False)
                        DrawStringYBlue("(368)", aCol(5), -1, 8, False)
                    End If
                Else
                    DrawValueC2("    Efficiency of " & objData.DHWonlySource, objCalc.dblField367b_DHW, "367b")
                    DrawString("    Primary Energy for " & objData.DHWonlySource, aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField310b_DHW * 100 / objCalc.dblField367b_DHW), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField368PrimaryFactor_DHW), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField368PrimaryEnergy_DHW), aCol(4), -1, 8, False)
                    DrawStringYBlue("(368)", aCol(5), -1, 8, False)
                    If objData.DHWonlySource2 <> "None" Then
                        DrawValueC2("    Efficiency of " & objData.DHWonlySource2, objCalc.dblField367c_DHW, "367c")
                        DrawString("    Primary Energy for " & objData.DHWonlySource2, aCol(1), -1, 8, False)
                        ' The second source in slot 'c' uses 310c × 100 / 367c against the 369
                        ' primary factor.
                        DrawString(RoundSAP(objCalc.dblField310c_DHW * 100 / objCalc.dblField367c_DHW), aCol(2), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblField369PrimaryFactor_DHW), aCol(3), -1, 8, False)
                        DrawString(RoundSAP(objCalc.dblField369PrimaryEnergy_DHW), aCol(4), -1, 8, False)
                        DrawStringYBlue("(369)", aCol(5), -1, 8, False)
                    End If
                End If

                ' Distribution electricity (313) is listed with the 372 primary factor, and the
                ' community total follows as 373.
                DrawString("    Primary Energy for Heat Distribution", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField313_DHW), aCol(2), -1, 8, False)

                DrawString(RoundSAP(objCalc.dblField372PrimaryFactor_DHW), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField372PrimaryEnergy_DHW), aCol(4), -1, 8, False)
                DrawStringYBlue("(372)", aCol(5), -1, 8, False)

                ' The community total shown is 373PrimaryEnergy_DHW, the primary-energy
                ' counterpart of the CO2 total.
                DrawValueC4("    Total Primary Energy Community DHW", objCalc.dblField373PrimaryEnergy_DHW, "373")

            End If

            'Total - Space and Water Heating - Individual Systems - Primary Energy
            DrawString("Space and Water Heating", aCol(1), -1, 8, False)
            ' The heating total (265PrimaryEnergy) is read from objCalc, not summed from the rows
            ' printed above.
            DrawString(RoundSAP(objCalc.dblField265PrimaryEnergy), aCol(4), -1, 8, False)
            DrawStringYBlue("(265)", aCol(5), -1, 8, False)

            'Space Cooling - Individual Systems - Primary Energy
            If objData.FixedAirConditioningPresent Then
                DrawString("Space Cooling", aCol(1), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField221), aCol(2), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblPrimaryEnergyCooling), aCol(3), -1, 8, False)
                DrawString(RoundSAP(objCalc.dblField266PrimaryEnergy), aCol(4), -1, 8, False)
                DrawStringYBlue("(266)", aCol(5), -1, 8, False)
            End If

            'Electricity for Pumps Fans and Electric Keep-hot - Individual Systems - Primary Energy
            DrawString("Electricity for Pumps, Fans and Electric Keep-Hot", aCol(1), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField231), aCol(2), -1, 8, False)
            ' Pumps and fans (231) and lighting (232) share dblPrimaryEnergyElectricity as their
            ' factor, as in the CO2 section.
            DrawString(RoundSAP(objCalc.dblPrimaryEnergyElectricity), aCol(3), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField267PrimaryEnergy), aCol(4), -1, 8, False)
            DrawStringYBlue("(267)", aCol(5), -1, 8, False)

            'Electricity for Lighting - Individual Systems - Primary Energy
            DrawString("Electricity for Lighting", aCol(1), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField232), aCol(2), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblPrimaryEnergyElectricity), aCol(3), -1, 8, False)
            DrawString(RoundSAP(objCalc.dblField268PrimaryEnergy), aCol(4), -1, 8, False)
            DrawStringYBlue("(268)", aCol(5), -1, 8, False)

            NewLine()

            'Primary Energy Saving/Generation Technologies
            If objData.PVPresent Or objData.PVPresent2 Or objData.MWT_Present Or IsBoilerEfficiencySourceDatabase_Cogen(objData.BoilerSelect) Then
                ' Generation primary energy uses the same presence test and 269a, 269b and 269c
                ' tags as the CO2 block.
                DrawStringY("Energy Saving/Generation Technologies", intX, FontStyle.Bold, 8, False)

                'Energy Saving/Generation Technologies-Primary Energy
                If objData.PVPresent Or objData.PVPresent2 Then
                    DrawString("Photovoltaics", aCol(1), FontStyle.Regular, 8, False)
                    DrawString(RoundSAP(objCalc.dblField233), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyPV), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField269PVPrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(269a)", aCol(5), -1, 8, False)
                End If

                If objData.MWT_Present Then
                    DrawString("Wind Turbines", aCol(1), FontStyle.Regular, 8, False)
                    DrawString(RoundSAP(objCalc.dblField234), aCol(2), -1, 8, False)

                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyMWT), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField269MWTPrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(269b)", aCol(5), -1, 8, False)
                End If

                If IsBoilerEfficiencySourceDatabase_Cogen(objData.BoilerSelect) Then
                    DrawString("Micro-Cogeneration", aCol(1), FontStyle.Regular, 8, False)
                    DrawString(RoundSAP(objCalc.dblField235), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyMC), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField269MCPrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(269c)", aCol(5), -1, 8, False)
                End If

                NewLine()
            End If

            ' Special-feature primary energy follows the hydro 'a' slot and the b to g feature
            ' letters, with 270x for saved and 271x for used.
            If objData.HEPresent Or objData.NTPresent Or objData.NTPresent2 Or objData.NTPresent3 Or objData.NTPresent4 Or objData.NTPresent5 Or objData.NTPresent6 Then
                DrawStringY("Special Features", aCol(1), FontStyle.Bold, 8, False)

                If objData.HEPresent Then
                    DrawString("Hydro-Electric Generators", aCol(1), FontStyle.Regular, 8, False)
                    DrawString(RoundSAP(objCalc.dblField236a), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyHE), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField270aPrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(270a)", aCol(5), -1, 8, False)
                End If

                ' Each feature prints its description, then saved and used rows paired with its
                ' own primary factors.
                If objData.NTPresent Then
                    DrawStringY(objData.NTDescription, aCol(1), FontStyle.Regular, 8, False)

                    DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField236b), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyNT), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField270bPrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(270b)", aCol(5), -1, 8, False)

                    DrawString("   Energy Used", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField237b), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblUsedPrimaryEnergyNT), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField271bPrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(271b)", aCol(5), -1, 8, False)
                End If

                If objData.NTPresent2 Then
                    DrawStringY(objData.NTDescription2, aCol(1), FontStyle.Regular, 8, False)
                    DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField236c), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyNT2), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField270cPrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(270c)", aCol(5), -1, 8, False)

                    DrawString("   Energy Used", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField237c), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblUsedPrimaryEnergyNT2), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField271cPrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(271c)", aCol(5), -1, 8, False)
                End If

                If objData.NTPresent3 Then
                    DrawStringY(objData.NTDescription3, aCol(1), FontStyle.Regular, 8, False)
                    DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField236d), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyNT3), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField270dPrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(270d)", aCol(5), -1, 8, False)

                    DrawString("   Energy Used", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField237d), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblUsedPrimaryEnergyNT3), aCol(3), -1, 8, False)

                    DrawString(RoundSAP(objCalc.dblField271dPrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(271d)", aCol(5), -1, 8, False)
                End If

                If objData.NTPresent4 Then
                    DrawStringY(objData.NTDescription4, aCol(1), FontStyle.Regular, 8, False)
                    DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField236e), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyNT4), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField270ePrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(270e)", aCol(5), -1, 8, False)

                    DrawString("   Energy Used", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField237e), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblUsedPrimaryEnergyNT4), aCol(3), -1, 8, False)

                    DrawString(RoundSAP(objCalc.dblField271ePrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(271e)", aCol(5), -1, 8, False)
                End If

                If objData.NTPresent5 Then
                    DrawStringY(objData.NTDescription5, aCol(1), FontStyle.Regular, 8, False)
                    DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField236f), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyNT5), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField270fPrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(270f)", aCol(5), -1, 8, False)

                    DrawString("   Energy Used", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField237f), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblUsedPrimaryEnergyNT5), aCol(3), -1, 8, False)

                    DrawString(RoundSAP(objCalc.dblField271fPrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(271f)", aCol(5), -1, 8, False)
                End If

                If objData.NTPresent6 Then
                    DrawStringY(objData.NTDescription6, aCol(1), FontStyle.Regular, 8, False)
                    DrawString("   Energy Saved or Generated", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField236g), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyNT6), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField270gPrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(270g)", aCol(5), -1, 8, False)

                    DrawString("   Energy Used", aCol(1), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField237g), aCol(2), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblUsedPrimaryEnergyNT6), aCol(3), -1, 8, False)
                    DrawString(RoundSAP(objCalc.dblField271gPrimaryEnergy), aCol(4), -1, 8, False)
                    DrawStringYBlue("(271g)", aCol(5), -1, 8, False)
                End If


                NewLine()
            End If

            ' The red totals reuse tags (272) and (273). They hold whole-dwelling primary energy
            ' and primary energy per floor area, read from PrimaryEnergy and PrimaryEnergyM2.
            DrawStringRed("Primary Energy kWh/Year", aCol(1), FontStyle.Bold, 8, False)
            'Primary Energy - kWh/yr
            DrawStringRed(RoundSAP(objCalc.PrimaryEnergy), aCol(2), -1, 8, False)
            DrawStringYBlue("(272)", aCol(3), -1, 8, False)

            DrawStringRed("Primary Energy kWh/m²/Year", aCol(1), -1, 8, False)
            'Primary Energy Per Floor Area - kWh/m2/yr
            DrawStringRed(RoundSAP(objCalc.PrimaryEnergyM2), aCol(2), -1, 8, False)
            ' The per-m² primary energy line is the last row this method draws. It leaves intY
            ' below it for whatever the caller draws next.
            DrawStringYBlue("(273)", aCol(3), -1, 8, False)
        End If
    End Sub

End Class
