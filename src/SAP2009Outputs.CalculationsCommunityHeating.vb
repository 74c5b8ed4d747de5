' Writes the community-heating part of the SAP 2009 worksheet into the PDF. It reads the
' dwelling's choices from the SAP2009Data object and the already computed worksheet values from
' the SAP2009XMLresults object. One method draws four blocks in a fixed order: energy
' requirements, fuel costs with the SAP rating, CO2 emissions, then primary energy. The output
' type decides which blocks appear. All drawing goes through class state shared with the helper
' methods (objDoc, objPage, objGFX, objXPen, intX, intX2, intY and the aCol column positions), so
' the order of calls is the order on the page. Option Compare Text makes every string test below
' case-insensitive, such as a comparison with "None" or HeatSource_CHP.
Option Compare Text

Imports System.Drawing.Drawing2D
Imports PdfSharp.Drawing

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

#Region "Save Calculations Community Heating Scheme"

    ''' <summary>
    ''' Draws the whole community-heating report in one pass from top to bottom. Every output type
    ''' gets the energy block and the CO2 block. SAP, SAPI, Costs, CostsI and RHI also get the cost
    ''' block. Only SAP and SAPI get the SAP rating and EI rating lines. Costs, CostsI and RHI also
    ''' get primary energy. DER and TER each get their own closing line in the CO2 block. Worksheet
    ''' results are read from objCalc. The only values worked out here are a few display-only kWh
    ''' cells, computed inline from efficiencies and fractions.
    ''' </summary>
    Private Sub SaveCalculationsCommunity(ByVal intOutputType As sapOutputType, ByVal objData As SAP2009Data, ByVal objCalc As SAP2009XMLresults)

        'Output for the part of the program that calculates the Community Heating Scheme
        DrawSectionHeading("9b. Energy Requirements - Community Heating Scheme")

        ' objPage is read at this moment, so the bookmark points at the page that is current once
        ' the heading has been drawn. The True argument adds the entry opened. The later bookmarks
        ' in this method also pass a bold outline style.
        objDoc.Outlines.Add("9b. Energy Requirements - Community Heating Scheme", objPage, True)

        ' "None" marks an absent choice throughout this method, and Option Compare Text matches it
        ' in any letter case. The secondary-system fraction is drawn only when a secondary heater
        ' is chosen. Its label column gets TypeManufacturer2 rather than a quoted field number.
        If objData.SecondaryHeatingType <> "None" Then
            DrawValueC2("Fraction of Space Heat from Secondary System", objCalc.dblField301, TypeManufacturer2)
        End If
        ' Fractions 302 and 303a have no guard. The code treats the first community source as
        ' always present, while sources 2 to 5 are drawn only when their name is not "None".
        DrawValueC2("Fraction of Space Heat from Community System", objCalc.dblField302, "302")
        ' The source name is appended straight to the label, so the row reads with the source as
        ' entered in objData. Letters a to e belong to sources 1 to 5 in fixed order. If source 2
        ' is "None" but source 3 is set, row 303c appears and 303b is skipped, leaving a gap in
        ' the lettering instead of shifting later rows up.
        DrawValueC2("Fraction of Community Heat from " & objData.CommunityHeatingSource1, objCalc.dblField303a, "303a")

        If objData.CommunityHeatingSource2 <> "None" Then
            ' Each optional source has its own independent test, so any mix of present and absent
            ' slots among 2 to 5 is drawn without extra cases.
            DrawValueC2("Fraction of Community Heat from " & objData.CommunityHeatingSource2, objCalc.dblField303b, "303b")
        End If

        If objData.CommunityHeatingSource3 <> "None" Then
            DrawValueC2("Fraction of Community Heat from " & objData.CommunityHeatingSource3, objCalc.dblField303c, "303c")
        End If

        If objData.CommunityHeatingSource4 <> "None" Then
            DrawValueC2("Fraction of Community Heat from " & objData.CommunityHeatingSource4, objCalc.dblField303d, "303d")
        End If

        If objData.CommunityHeatingSource5 <> "None" Then
            DrawValueC2("Fraction of Community Heat from " & objData.CommunityHeatingSource5, objCalc.dblField303e, "303e")
        End If


        ' The 304 rows repeat the five-slot pattern of 303 with identical "None" guards, so both
        ' groups list the same set of sources with matching letters.
        DrawValueC2("Fraction of Total Space Heat from " & objData.CommunityHeatingSource1, objCalc.dblField304a, "304a")
        If objData.CommunityHeatingSource2 <> "None" Then
            DrawValueC2("Fraction of Total Space Heat from " & objData.CommunityHeatingSource2, objCalc.dblField304b, "304b")
        End If
        If objData.CommunityHeatingSource3 <> "None" Then
            DrawValueC2("Fraction of Total Space Heat from " & objData.CommunityHeatingSource3, objCalc.dblField304c, "304c")
        End If
        If objData.CommunityHeatingSource4 <> "None" Then
            DrawValueC2("Fraction of Total Space Heat from " & objData.CommunityHeatingSource4, objCalc.dblField304d, "304d")
        End If
        If objData.CommunityHeatingSource5 <> "None" Then
            DrawValueC2("Fraction of Total Space Heat from " & objData.CommunityHeatingSource5, objCalc.dblField304e, "304e")
        End If

        ' The control-and-charging factor (305) and distribution loss factor (306) are drawn once
        ' for the scheme, whatever the number of sources listed above.
        DrawValueC2("Factor for Control and Charging (Space Heating)", objCalc.dblField305, "305")
        DrawValueC2("Distribution Loss Factor", objCalc.dblField306, "306")

        ' NewLine leaves a blank row before the bold sub-heading. Sub-headings in this method
        ' start at intX, the same left edge where the separator rules start, while table cells
        ' start at aCol(1).
        NewLine()
        DrawStringY("Space Heating", intX, XFontStyle.Bold, conPointSizeA)

        ' The space-heating group shows the total requirement (98) ahead of the per-source heat
        ' values 307a to 307e. Those values use the same source-to-letter mapping as 303 and 304.
        DrawValueC2("Annual Space Heating Requirement", objCalc.dblField98, "98")

        ' Source 1's space heat has no guard, matching the treatment of 303a and 304a. The guarded
        ' rows for sources 2 to 5 follow.
        DrawValueC2("Space Heat from " & objData.CommunityHeatingSource1, objCalc.dblField307a, "307a")

        If objData.CommunityHeatingSource2 <> "None" Then
            DrawValueC2("Space Heat from " & objData.CommunityHeatingSource2, objCalc.dblField307b, "307b")
        End If
        If objData.CommunityHeatingSource3 <> "None" Then
            DrawValueC2("Space Heat from " & objData.CommunityHeatingSource3, objCalc.dblField307c, "307c")
        End If
        If objData.CommunityHeatingSource4 <> "None" Then
            DrawValueC2("Space Heat from " & objData.CommunityHeatingSource4, objCalc.dblField307d, "307d")
        End If
        If objData.CommunityHeatingSource5 <> "None" Then
            DrawValueC2("Space Heat from " & objData.CommunityHeatingSource5, objCalc.dblField307e, "307e")
        End If

        ' Secondary efficiency (308) depends on a secondary heater being chosen. The secondary
        ' fuel row (309) on the next line is drawn whether or not a secondary heater exists.
        If objData.SecondaryHeatingType <> "None" Then
            DrawValueC2("Efficiency of Secondary Heating System (%)", objCalc.dblField308, "308")
        End If
        DrawValueC2("Space Heating Fuel for Secondary Heating System", objCalc.dblField309, "309")

        NewLine()

        ' The water-heating group follows the same blank-line-then-bold-heading layout as the
        ' space-heating group.
        DrawStringY("Water Heating", intX, XFontStyle.Bold, conPointSizeA)

        ' Field 64 is drawn in every case. How the hot water is supplied decides the detail rows
        ' that follow. The ElseIf chain is tested top to bottom, so a hot-water type that passes
        ' more than one test gets only the first matching block.
        DrawValueC2("Annual Water Heating Requirement", objCalc.dblField64, "64")

        ' Hot water from the main community scheme reuses the five space-heating sources. Rows
        ' 310a to 310e use the same letter-per-slot mapping and the same "None" guards as 307.
        If IsWH_FromCommunityScheme(objData.HotWaterHeatingType) Then

            DrawValueC2("Water Heat from " & objData.CommunityHeatingSource1, objCalc.dblField310a, "310a")

            If objData.CommunityHeatingSource2 <> "None" Then
                DrawValueC2("Water Heat from " & objData.CommunityHeatingSource2, objCalc.dblField310b, "310b")
            End If
            If objData.CommunityHeatingSource3 <> "None" Then
                DrawValueC2("Water Heat from " & objData.CommunityHeatingSource3, objCalc.dblField310c, "310c")
            End If
            If objData.CommunityHeatingSource4 <> "None" Then
                DrawValueC2("Water Heat from " & objData.CommunityHeatingSource4, objCalc.dblField310d, "310d")
            End If
            If objData.CommunityHeatingSource5 <> "None" Then
                DrawValueC2("Water Heat from " & objData.CommunityHeatingSource5, objCalc.dblField310e, "310e")
            End If

        ElseIf IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then

            ' The underlined sub-heading marks the separate hot-water-only scheme. Its rows are
            ' indented by leading spaces inside the label text, not by moving to another column.
            ' Its sources are DHWonlySource and DHWonlySource2 and its values come from the _DHW
            ' fields, not from the space-heating sources.
            DrawStringY("Community Water Heating", intX, XFontStyle.Underline, conPointSizeA)

            ' Slot rule for the hot-water-only scheme: a CHP source takes slot a. When the first
            ' source is CHP, it reads the a fields and the second source reads b. Otherwise the
            ' first source reads b and the second reads c. A boiler as first source therefore
            ' shows 303b_DHW and 310b_DHW and never touches the a fields. The cost, CO2 and
            ' primary-energy blocks repeat this rule, so a change here has to be repeated in all
            ' four places.
            If objData.DHWonlySource = HeatSource_CHP Then
                DrawValueC2("   Fraction of Community Heat from " & objData.DHWonlySource, objCalc.dblField303a_DHW, "303a")
                If objData.DHWonlySource2 <> "None" Then
                    DrawValueC2("   Fraction of Community Heat from " & objData.DHWonlySource2, objCalc.dblField303b_DHW, "303b")
                End If
            Else
                ' Non-CHP branch of the slot rule: the first source is shown under tag 303b and
                ' the second under 303c, because slot a is kept for CHP.
                DrawValueC2("   Fraction of Community Heat from " & objData.DHWonlySource, objCalc.dblField303b_DHW, "303b")
                If objData.DHWonlySource2 <> "None" Then
                    DrawValueC2("   Fraction of Community Heat from " & objData.DHWonlySource2, objCalc.dblField303c_DHW, "303c")
                End If
            End If
            ' These two factors describe the hot-water-only scheme. They are drawn once, whatever
            ' its sources, and are separate from the space-heating 305 and 306 shown earlier.
            DrawValueC2("   Factor for Control and Charging Method", objCalc.dblField305a_DHW, "305a")
            DrawValueC2("   Distribution Loss Factor", objCalc.dblField306_DHW, "306")

            ' The same a/b versus b/c choice as for the fractions, applied to the water heat each
            ' source delivers (310).
            If objData.DHWonlySource = HeatSource_CHP Then
                DrawValueC2("   Water Heat from " & objData.DHWonlySource, objCalc.dblField310a_DHW, "310a")
                If objData.DHWonlySource2 <> "None" Then
                    DrawValueC2("   Water Heat from " & objData.DHWonlySource2, objCalc.dblField310b_DHW, "310b")
                End If
            Else
                ' When the first source is not CHP, its water heat is read from 310b_DHW. The
                ' matching cost row later uses 342b_DHW and the CO2 row uses 367b_DHW with the 368
                ' fields, keeping slot b aligned across blocks.
                DrawValueC2("   Water Heat from " & objData.DHWonlySource, objCalc.dblField310b_DHW, "310b")
                If objData.DHWonlySource2 <> "None" Then
                    DrawValueC2("   Water Heat from " & objData.DHWonlySource2, objCalc.dblField310c_DHW, "310c")
                End If
            End If

            ' Distribution electricity for water (313_DHW) is drawn only inside the hot-water-only
            ' branch. The label column gets TypeFGHRSI as it stands. The matching space-heating
            ' figure is drawn under Other Energy with a "(Space)" label.
            DrawValueC2("   Electricity Used for Heat Distribution (Water)", objCalc.dblField313_DHW, TypeFGHRSI)


        ElseIf IsWH_ElectricImmersion(objData.HotWaterHeatingType) Or IsWH_Instantaneous(objData.HotWaterHeatingType) Then

            ' Immersion and instantaneous heaters share one pair of rows here (311 and 312). The
            ' cost block later separates them: immersion is split into on-peak and off-peak
            ' shares, and instantaneous has a single price.
            DrawValueC2("Efficiency of Immersion or Instantaneous Water Heater (%)", objCalc.dblField311, "311")
            ' The label column for 312 gets TypeFGHRS rather than a quoted field number. The cost
            ' and CO2 blocks read the same 312 field as their kWh cell for these heaters.
            DrawValueC2("Water Heated by Immersion or Instantaneous Heater", objCalc.dblField312, TypeFGHRS)
        End If

        NewLine()

        ' The Other Energy group carries the electrical loads that the cost, CO2 and
        ' primary-energy blocks price or weight later: distribution (313), cooling (315), pumps
        ' and fans (331) and lighting (332).
        DrawStringY("Other Energy", intX, XFontStyle.Bold, conPointSizeA)

        ' The label gains "(Space)" only when a hot-water-only scheme exists, because then the
        ' water share has already been drawn as 313_DHW. In every other case the same field 313 is
        ' drawn with the plain label.
        If IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then
            DrawValueC2("Electricity Used for Heat Distribution (Space)", objCalc.dblField313, TypeFGHRSI)
        Else
            DrawValueC2("Electricity Used for Heat Distribution", objCalc.dblField313, TypeFGHRSI)
        End If

        ' Cooling efficiency ratio and cooling energy depend on fixed air conditioning. The cost,
        ' CO2 and primary-energy blocks test the same flag, so field 315 appears either in every
        ' block or in none.
        If objData.FixedAirConditioningPresent Then
            DrawValueC2("Cooling System Energy Efficiency Ratio", objCalc.dblField314, "314")
            DrawValueC2("Space Cooling", objCalc.dblField315, "315")
        End If

        ' The pumps-and-fans group appears when any of its three component fields is positive.
        ' Each component row is drawn only if its own value is positive, and total 331 closes the
        ' group. With 330a = 0, 330b = 120 and 330g = 0, only the warm-air fan row and the total
        ' are drawn. When all three are zero, 331 is not drawn here, though the cost, CO2 and
        ' primary-energy blocks still show it.
        If objCalc.dblField330a > 0 Or objCalc.dblField330b > 0 Or objCalc.dblField330g > 0 Then
            ' This sub-heading starts at aCol(1) rather than intX, so it lines up with the
            ' indented rows beneath it.
            DrawStringY("Electricity for Pumps and Fans", aCol(1), XFontStyle.Underline, conPointSizeA)
            If objCalc.dblField330a > 0 Then DrawValueC2("   Mechanical Ventilation Fans", objCalc.dblField330a, "330a")
            If objCalc.dblField330b > 0 Then DrawValueC2("   Warm Air Heating System Fans", objCalc.dblField330b, "330b")
            If objCalc.dblField330g > 0 Then DrawValueC2("   Solar Water Heating Pump", objCalc.dblField330g, "330g")
            DrawValueC2("Total Electricity for the Above", objCalc.dblField331, "331")
        End If
        ' Lighting electricity (332) has no guard and is drawn for every dwelling.
        DrawValueC2("Electricity for Lighting", objCalc.dblField332, "332")

        ' Two NewLine calls leave a double gap before the generation and special-feature groups.
        NewLine()
        NewLine()

        ' Either PV flag turns on the single PV row, which shows the one field 333 in both cases.
        ' Wind output (334) has its own flag. The group heading and its trailing blank line appear
        ' only when at least one of the three flags is set.
        If objData.PVPresent Or objData.PVPresent2 Or objData.MWT_Present Then
            DrawStringY("Energy Saving/Generation Technologies", intX, XFontStyle.Bold, conPointSizeA)
            If objData.PVPresent Or objData.PVPresent2 Then DrawValueC2("Electricity Generated by PVs", objCalc.dblField333, "333")
            If objData.MWT_Present Then DrawValueC2("Electricity Generated by Wind Turbine", objCalc.dblField334, "334")
            NewLine()
        End If


        ' Special features cover one hydro-electric entry and six numbered technologies. Each is
        ' guarded by its own flag, and the heading is drawn if any of the seven flags is set. In
        ' this energy table, column 2 holds the price under the "Fuel" heading and column 3 the
        ' kWh value with its field tag appended as text. The cost, CO2 and primary tables later
        ' put kWh in column 2 instead.
        If objData.HEPresent Or objData.NTPresent Or objData.NTPresent2 Or objData.NTPresent3 Or objData.NTPresent4 Or objData.NTPresent5 Or objData.NTPresent6 Then
            ' Three header cells share one row: the first two use DrawString and the last uses
            ' DrawStringY. Every table row in this method follows this pattern, with the
            ' Y-suffixed call placed last on the row.
            DrawString("Special Features", aCol(1), XFontStyle.Bold, conPointSizeA)
            DrawString("Fuel", aCol(2), XFontStyle.Underline, conPointSizeA)
            DrawStringY("kWh/Year", aCol(3), , conPointSizeA)

            If objData.HEPresent Then
                DrawString("Electricity Generated by Hydro-Electric Generators", aCol(1), XFontStyle.Regular, conPointSizeA)
                ' The hydro-electric price (dblProducedPriceHE) sits in column 2 and output 336a
                ' in column 3. The tag is built into the text with two spaces rather than drawn as
                ' a separate blue cell.
                DrawString(RoundSAP(objCalc.dblProducedPriceHE), aCol(2), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField336a) & "  (336a)", aCol(3), , conPointSizeA)
            End If
            ' Each numbered technology takes three lines: its free-text description from objData
            ' on a line of its own, then the energy saved or generated (336b to 336g), then the
            ' energy used (337b to 337g). Technologies 1 to 6 take letters b to g, since letter a
            ' belongs to hydro-electric.
            If objData.NTPresent Then
                DrawStringY(objData.NTDescription, aCol(1), , conPointSizeA)
                ' Sub-rows are indented by leading spaces in the label. The saved price and used
                ' price are separate objCalc fields, so one technology can carry different prices
                ' for its output and its use.
                DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblSavedPriceNT), aCol(2), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField336b) & "  (336b)", aCol(3), , conPointSizeA)
                DrawString("   Energy Used", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblUsedPriceNT), aCol(2), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField337b) & "  (337b)", aCol(3), , conPointSizeA)
            End If
            ' Technologies 2 to 6 repeat the same three-line layout with the next letter and the
            ' next numbered description and price fields. Their flags are independent, so any
            ' subset can appear.
            If objData.NTPresent2 Then
                DrawStringY(objData.NTDescription2, aCol(1), , conPointSizeA)
                DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblSavedPriceNT2), aCol(2), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField336c) & "  (336c)", aCol(3), , conPointSizeA)
                DrawString("   Energy Used", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblUsedPriceNT2), aCol(2), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField337c) & "  (337c)", aCol(3), , conPointSizeA)
            End If
            If objData.NTPresent3 Then
                DrawStringY(objData.NTDescription3, aCol(1), , conPointSizeA)
                DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblSavedPriceNT3), aCol(2), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField336d) & "  (336d)", aCol(3), , conPointSizeA)
                DrawString("   Energy Used", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblUsedPriceNT3), aCol(2), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField337d) & "  (337d)", aCol(3), , conPointSizeA)
            End If
            If objData.NTPresent4 Then
                DrawStringY(objData.NTDescription4, aCol(1), , conPointSizeA)
                DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblSavedPriceNT4), aCol(2), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField336e) & "  (336e)", aCol(3), , conPointSizeA)
                DrawString("   Energy Used", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblUsedPriceNT4), aCol(2), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField337e) & "  (337e)", aCol(3), , conPointSizeA)
            End If
            If objData.NTPresent5 Then
                DrawStringY(objData.NTDescription5, aCol(1), , conPointSizeA)
                DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblSavedPriceNT5), aCol(2), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField336f) & "  (336f)", aCol(3), , conPointSizeA)
                DrawString("   Energy Used", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblUsedPriceNT5), aCol(2), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField337f) & "  (337f)", aCol(3), , conPointSizeA)
            End If
            If objData.NTPresent6 Then
                DrawStringY(objData.NTDescription6, aCol(1), , conPointSizeA)
                DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblSavedPriceNT6), aCol(2), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField336g) & "  (336g)", aCol(3), , conPointSizeA)
                DrawString("   Energy Used", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblUsedPriceNT6), aCol(2), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField337g) & "  (337g)", aCol(3), , conPointSizeA)
            End If
            NewLine()
        End If


        ' Fuel costs are drawn only for these five output types. DER and TER, which are tested by
        ' name near the end, are not in this list, so those reports go straight from the energy
        ' block to the CO2 block.
        If intOutputType = sapOutputType.sapOutputType_SAP Or intOutputType = sapOutputType.sapOutputType_SAPI Or intOutputType = sapOutputType.sapOutputType_Costs Or intOutputType = sapOutputType.sapOutputType_CostsI Or intOutputType = sapOutputType.sapOutputType_RHI Then


            DrawSectionHeading("10b. Fuel Costs - Community Heating Scheme")

            ' This bookmark and those that follow pass PdfOutlineStyle.Bold, unlike the first one
            ' for the energy block.
            objDoc.Outlines.Add("10b. Fuel Costs - Community Heating Scheme", objPage, True, PdfSharp.Pdf.PdfOutlineStyle.Bold)

            ' Two header rows label four numeric columns: kWh in column 2, price in column 3, cost
            ' in column 4, and the field tag in column 5. Every cost row below fills them in that
            ' order and ends with DrawStringYBlue for the tag.
            DrawString("Fuel", aCol(2), XFontStyle.Bold, conPointSizeA)
            DrawString("Fuel", aCol(3), , conPointSizeA)
            DrawStringY("Fuel Cost", aCol(4), , conPointSizeA)
            DrawString("(kWh/Year)", aCol(2), , conPointSizeA)
            DrawString("Price", aCol(3), , conPointSizeA)
            DrawStringY("(£/Year)", aCol(4), , conPointSizeA)

            ' Source 1 is priced with dblFuelPriceMH_CHP and sources 2 to 5 with dblFuelPriceMH_C2
            ' to MH_C5. The price field follows the slot number, not the kind of source named in
            ' the label. The kWh cell repeats 307, and the cost 340a to 340e is read from objCalc
            ' rather than multiplied here.
            DrawString("Space Heating from " & objData.CommunityHeatingSource1, aCol(1), XFontStyle.Regular, conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField307a), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblFuelPriceMH_CHP), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField340a), aCol(4), , conPointSizeA)
            DrawStringYBlue("(340a)", aCol(5), , conPointSizeA)

            ' These guards match those in the energy block, so each source shown there gets a cost
            ' row here with the same letter.
            If objData.CommunityHeatingSource2 <> "None" Then
                DrawString("Space Heating from " & objData.CommunityHeatingSource2, aCol(1), XFontStyle.Regular, conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField307b), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblFuelPriceMH_C2), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField340b), aCol(4), , conPointSizeA)
                DrawStringYBlue("(340b)", aCol(5), , conPointSizeA)
            End If

            If objData.CommunityHeatingSource3 <> "None" Then
                DrawString("Space Heating from " & objData.CommunityHeatingSource3, aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField307c), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblFuelPriceMH_C3), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField340c), aCol(4), , conPointSizeA)
                DrawStringYBlue("(340c)", aCol(5), , conPointSizeA)
            End If

            If objData.CommunityHeatingSource4 <> "None" Then
                DrawString("Space Heating from " & objData.CommunityHeatingSource4, aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField307d), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblFuelPriceMH_C4), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField340d), aCol(4), , conPointSizeA)
                DrawStringYBlue("(340d)", aCol(5), , conPointSizeA)
            End If

            If objData.CommunityHeatingSource5 <> "None" Then
                DrawString("Space Heating from " & objData.CommunityHeatingSource5, aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField307e), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblFuelPriceMH_C5), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField340e), aCol(4), , conPointSizeA)
                DrawStringYBlue("(340e)", aCol(5), , conPointSizeA)
            End If

            ' The secondary cost row is guarded by the secondary heater type, unlike the unguarded
            ' 309 row in the energy block. It shows 309 kWh, dblFuelPriceSH and cost 341.
            If objData.SecondaryHeatingType <> "None" Then
                DrawString("Space Heating (Secondary)", aCol(1), XFontStyle.Regular, conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField309), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblFuelPriceSH), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField341), aCol(4), , conPointSizeA)
                DrawStringYBlue("(341)", aCol(5), , conPointSizeA)
            End If

            ' Water from the main scheme uses the same per-slot prices as space heating, so source
            ' 2 uses dblFuelPriceMH_C2 for both 340b and 342b. Only the kWh field (310) and the
            ' cost field (342) change.
            If IsWH_FromCommunityScheme(objData.HotWaterHeatingType) Then
                DrawString("Water Heating from " & objData.CommunityHeatingSource1, aCol(1), XFontStyle.Regular, conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField310a), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblFuelPriceMH_CHP), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField342a), aCol(4), , conPointSizeA)
                DrawStringYBlue("(342a)", aCol(5), , conPointSizeA)

                If objData.CommunityHeatingSource2 <> "None" Then
                    DrawString("Water Heating from " & objData.CommunityHeatingSource2, aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField310b), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblFuelPriceMH_C2), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField342b), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(342b)", aCol(5), , conPointSizeA)
                End If

                If objData.CommunityHeatingSource3 <> "None" Then
                    DrawString("Water Heating from " & objData.CommunityHeatingSource3, aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField310c), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblFuelPriceMH_C3), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField342c), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(342c)", aCol(5), , conPointSizeA)
                End If

                If objData.CommunityHeatingSource4 <> "None" Then
                    DrawString("Water Heating from " & objData.CommunityHeatingSource4, aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField310d), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblFuelPriceMH_C4), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField342d), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(342d)", aCol(5), , conPointSizeA)
                End If

                If objData.CommunityHeatingSource5 <> "None" Then
                    DrawString("Water Heating from " & objData.CommunityHeatingSource5, aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField310e), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblFuelPriceMH_C5), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField342e), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(342e)", aCol(5), , conPointSizeA)
                End If


            ElseIf IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then

                ' In the hot-water-only costs, the slot rule decides both the kWh field and the
                ' price. CHP uses dblFuelPriceHWO_CHP, and a non-CHP first source uses
                ' dblFuelPriceHWO_C2, the slot-b price. A second source after CHP therefore takes
                ' the slot-b price, and a second source after a non-CHP first source takes the
                ' slot-c price HWO_C3.
                If objData.DHWonlySource = HeatSource_CHP Then
                    DrawString("Water Heating from " & objData.DHWonlySource, aCol(1), XFontStyle.Regular, conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField310a_DHW), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblFuelPriceHWO_CHP), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField342a_DHW), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(342a)", aCol(5), , conPointSizeA)
                    If objData.DHWonlySource2 <> "None" Then
                        DrawString("Water Heating from " & objData.DHWonlySource2, aCol(1), , conPointSizeA)
                        DrawString(RoundSAP(objCalc.dblField310b_DHW), aCol(2), , conPointSizeA)
                        DrawString(RoundSAP(objCalc.dblFuelPriceHWO_C2), aCol(3), , conPointSizeA)
                        DrawString(RoundSAP(objCalc.dblField342b_DHW), aCol(4), , conPointSizeA)
                        DrawStringYBlue("(342b)", aCol(5), , conPointSizeA)
                    End If
                Else
                    ' Non-CHP first source: kWh 310b_DHW, price HWO_C2 and cost 342b_DHW, all
                    ' taken from slot b.
                    DrawString("Water Heating from " & objData.DHWonlySource, aCol(1), XFontStyle.Regular, conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField310b_DHW), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblFuelPriceHWO_C2), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField342b_DHW), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(342b)", aCol(5), , conPointSizeA)
                    If objData.DHWonlySource2 <> "None" Then
                        DrawString("Water Heating from " & objData.DHWonlySource2, aCol(1), , conPointSizeA)
                        DrawString(RoundSAP(objCalc.dblField310c_DHW), aCol(2), , conPointSizeA)
                        DrawString(RoundSAP(objCalc.dblFuelPriceHWO_C3), aCol(3), , conPointSizeA)
                        DrawString(RoundSAP(objCalc.dblField342c_DHW), aCol(4), , conPointSizeA)
                        DrawStringYBlue("(342c)", aCol(5), , conPointSizeA)
                    End If
                End If

            ElseIf IsWH_ElectricImmersion(objData.HotWaterHeatingType) Then

                ' Immersion water is shown as a high-rate share and a low-rate share. The two
                ' fraction rows leave price and cost empty and put their tag in column 3. The two
                ' cost rows that follow fill all four columns, using dblFuelPriceOnPeak and
                ' dblFuelPriceOffPeak beside the costs 345 and 346 read from objCalc.
                DrawStringY("Water Heating (Electric Off-Peak)", aCol(1), XFontStyle.Underline, conPointSizeA)
                DrawString("   High Rate Fraction", aCol(1), XFontStyle.Regular, conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField343), aCol(2), , conPointSizeA)
                DrawStringYBlue("(343)", aCol(3), , conPointSizeA)
                DrawString("   Low Rate Fraction", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField344), aCol(2), , conPointSizeA)
                DrawStringYBlue("(344)", aCol(3), , conPointSizeA)
                DrawString("   High Rate Cost", aCol(1), , conPointSizeA)
                ' The kWh in the high-rate row is worked out here as 312 × 343 rather than read
                ' from a field, and the low-rate row uses 312 × 344. For 2,000 kWh with fractions
                ' 0.3 and 0.7, the rows show 600 and 1,400 kWh. The costs beside them still come
                ' from objCalc.
                DrawString(RoundSAP(objCalc.dblField312 * objCalc.dblField343), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblFuelPriceOnPeak), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField345), aCol(4), , conPointSizeA)
                DrawStringYBlue("(345)", aCol(5), , conPointSizeA)
                DrawString("   Low Rate Cost", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField312 * objCalc.dblField344), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblFuelPriceOffPeak), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField346), aCol(4), , conPointSizeA)
                DrawStringYBlue("(346)", aCol(5), , conPointSizeA)

            ElseIf IsWH_Instantaneous(objData.HotWaterHeatingType) Then

                ' Instantaneous heating gets one row with 312 kWh, dblFuelPriceDHW and cost 347.
                ' It is reached only when the immersion test above has failed.
                DrawString("Water Heating", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField312), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblFuelPriceDHW), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField347), aCol(4), , conPointSizeA)
                DrawStringYBlue("(347)", aCol(5), , conPointSizeA)

            End If


            ' The cooling cost row follows the same fixed-air-conditioning flag as the cooling
            ' rows in the energy block.
            If objData.FixedAirConditioningPresent Then
                DrawString("Space Cooling", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField315), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblFuelPriceCooling), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField348), aCol(4), , conPointSizeA)
                DrawStringYBlue("(348)", aCol(5), , conPointSizeA)
            End If
            ' Mechanical ventilation fans get their own cost row only when their cost 349MV is
            ' positive. The row reuses the tag (349), which the pumps-and-fans row below also
            ' carries.
            If objCalc.dblField349MV > 0 Then
                DrawString("Mechanical Ventilation Fans", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField330a), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblFuelPriceMV), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField349MV), aCol(4), , conPointSizeA)
                DrawStringYBlue("(349)", aCol(5), , conPointSizeA)
            End If
            DrawString("Pumps and Fans", aCol(1), , conPointSizeA)
            ' The pumps-and-fans kWh is worked out as total 331 minus the ventilation fans 330a,
            ' so fans priced on the row above are not counted again in this cell. With 331 = 250
            ' and 330a = 130, the cell shows 120. The subtraction runs whether or not the
            ' ventilation row was drawn.
            DrawString(RoundSAP(objCalc.dblField331 - objCalc.dblField330a), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblFuelPricePumpsAndFans), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField349), aCol(4), , conPointSizeA)
            DrawStringYBlue("(349)", aCol(5), , conPointSizeA)
            ' Lighting is priced with dblFuelPricePumpsAndFans, the same price field used on the
            ' pumps-and-fans row.
            DrawString("Lighting", aCol(1), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField332), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblFuelPricePumpsAndFans), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField350), aCol(4), , conPointSizeA)
            DrawStringYBlue("(350)", aCol(5), , conPointSizeA)

            ' Standing charges have a cost (351) and a tag but no kWh or price, so columns 2 and 3
            ' stay blank on this row.
            DrawString("Additional Standing Charges", aCol(1), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField351), aCol(4), , conPointSizeA)
            DrawStringYBlue("(351)", aCol(5), , conPointSizeA)

            NewLine()

            ' The generation rows use the same flags as the energy block. They show the output
            ' kWh, a produced price and the income fields 352PV and 352MWT, tagged 352a and 352b.
            If objData.PVPresent Or objData.PVPresent2 Or objData.MWT_Present Then
                DrawStringY("Energy Saving/Generation Technologies", intX, XFontStyle.Bold, conPointSizeA)
                If objData.PVPresent Or objData.PVPresent2 Then
                    DrawString("PVs", aCol(1), XFontStyle.Regular, conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField333), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblProducedPricePV), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField352PV), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(352a)", aCol(5), , conPointSizeA)
                End If
                If objData.MWT_Present Then
                    DrawString("Wind Turbines", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField334), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblProducedPriceMWT), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField352MWT), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(352b)", aCol(5), , conPointSizeA)
                End If
                NewLine()
            End If


            ' In the cost table, special-feature rows put kWh with its tag text in column 2, the
            ' price in column 3, and the cost with its tag text in column 4, so column 5 stays
            ' empty. The technology description still takes a line of its own above its two rows.
            If objData.HEPresent Or objData.NTPresent Or objData.NTPresent2 Or objData.NTPresent3 Or objData.NTPresent4 Or objData.NTPresent5 Or objData.NTPresent6 Then
                DrawStringY("Special Features", aCol(1), XFontStyle.Bold, conPointSizeA)
                If objData.HEPresent Then
                    ' The hydro-electric row follows the standard four-column cost layout with its
                    ' tag in column 5, unlike the technology rows below, which embed their tags in
                    ' the cell text.
                    DrawString("Hydro-Electric Generators", aCol(1), XFontStyle.Regular, conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField336a), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblProducedPriceHE), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField353a), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(353a)", aCol(5), , conPointSizeA)
                End If
                If objData.NTPresent Then
                    DrawStringY(objData.NTDescription, aCol(1), , conPointSizeA)
                    DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField336b) & "  (336b)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblSavedPriceNT), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField353b) & "  (353b)", aCol(4), , conPointSizeA)
                    DrawString("   Energy Used", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField337b) & "  (337b)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblUsedPriceNT), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField354b) & "  (354b)", aCol(4), , conPointSizeA)
                End If
                If objData.NTPresent2 Then
                    DrawStringY(objData.NTDescription2, aCol(1), , conPointSizeA)
                    DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField336c) & "  (336c)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblSavedPriceNT2), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField353c) & "  (353c)", aCol(4), , conPointSizeA)
                    DrawString("   Energy Used", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField337c) & "  (337c)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblUsedPriceNT2), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField354c) & "  (354c)", aCol(4), , conPointSizeA)
                End If
                If objData.NTPresent3 Then
                    DrawStringY(objData.NTDescription3, aCol(1), , conPointSizeA)
                    DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField336d) & "  (336d)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblSavedPriceNT3), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField353d) & "  (353d)", aCol(4), , conPointSizeA)
                    DrawString("   Energy Used", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField337d) & "  (337d)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblUsedPriceNT3), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField354d) & "  (354d)", aCol(4), , conPointSizeA)
                End If
                If objData.NTPresent4 Then
                    DrawStringY(objData.NTDescription4, aCol(1), , conPointSizeA)
                    DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField336e) & "  (336e)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblSavedPriceNT4), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField353e) & "  (353e)", aCol(4), , conPointSizeA)
                    DrawString("   Energy Used", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField337e) & "  (337e)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblUsedPriceNT4), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField354e) & "  (354e)", aCol(4), , conPointSizeA)
                End If
                If objData.NTPresent5 Then
                    DrawStringY(objData.NTDescription5, aCol(1), , conPointSizeA)
                    DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField336f) & "  (336f)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblSavedPriceNT5), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField353f) & "  (353f)", aCol(4), , conPointSizeA)
                    DrawString("   Energy Used", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField337f) & "  (337f)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblUsedPriceNT5), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField354f) & "  (354f)", aCol(4), , conPointSizeA)
                End If
                If objData.NTPresent6 Then
                    DrawStringY(objData.NTDescription6, aCol(1), , conPointSizeA)
                    DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField336g) & "  (336g)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblSavedPriceNT6), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField353g) & "  (353g)", aCol(4), , conPointSizeA)
                    DrawString("   Energy Used", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField337g) & "  (337g)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblUsedPriceNT6), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField354g) & "  (354g)", aCol(4), , conPointSizeA)
                End If
                NewLine()
            End If

            ' A thin Gainsboro rule is drawn at the current intY from intX to intX2, across the
            ' table width. A new pen object is assigned to objXPen each time a rule is drawn.
            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New System.Drawing.Point(intX, intY), New System.Drawing.Point(intX2, intY))

            ' Moving intY down by a third of conDataSpace leaves a small gap, so the total row is
            ' not drawn on top of the rule.
            intY = intY + (conDataSpace / 3)


            ' The total cost 355 is read from objCalc. It is not summed from the rows above, so
            ' rows hidden by their guards do not change the figure.
            DrawString("Total Energy Cost", aCol(1), , conPointSizeA)

            ' Total energy cost
            DrawString(RoundSAP(objCalc.dblField355), aCol(4), , conPointSizeA)
            DrawStringYBlue("(355)", aCol(5), , conPointSizeA)
            NewLine()


            ' Inside the cost block this test leaves only SAP and SAPI. RHI and the two cost-only
            ' reports therefore never show the SAP rating.
            If intOutputType <> sapOutputType.sapOutputType_RHI And intOutputType <> sapOutputType.sapOutputType_Costs And intOutputType <> sapOutputType.sapOutputType_CostsI Then

                DrawSectionHeading("11b. SAP Rating - Community Heating Scheme")

                objDoc.Outlines.Add("11b. SAP Rating - Community Heating Scheme", objPage, True, PdfSharp.Pdf.PdfOutlineStyle.Bold)

                ' The rating lines show the deflator (356), energy cost factor (357) and SAP value
                ' (358) through the two-column helper. DrawValueC2 is called without a tag
                ' argument for 358. The rating and band are drawn in red, with the blue tag (358)
                ' placed beside the rating.
                DrawValueC2("Energy Cost Deflator", objCalc.dblField356, "356")
                DrawValueC2("Energy Cost Factor", objCalc.dblField357, "357")
                DrawValueC2("SAP Value", objCalc.dblField358)
                DrawStringRed("SAP Rating", aCol(1), XFontStyle.Bold, conPointSizeA)
                DrawStringRed(objCalc.SAPrating, aCol(2), , conPointSizeA)
                DrawStringYBlue("(358)", aCol(3), , conPointSizeA)
                DrawStringRed("SAP Band", aCol(1), , conPointSizeA)
                DrawStringYRed(objCalc.SAPBand, aCol(2), , conPointSizeA)

            End If

            ' NewPage closes the cost block, so for the five types that reach it the CO2 block
            ' begins on a fresh page. DER and TER skip this block, so no page break is forced for
            ' them here.
            NewPage()

        End If


        ' The CO2 block is drawn for every output type. Its columns are energy kWh, emission
        ' factor, emissions, and tag. Factors and emissions come from objCalc, while several kWh
        ' cells are worked out inline from efficiencies.
        DrawSectionHeading("12b. CO2 Emissions - Community Heating Scheme")

        objDoc.Outlines.Add("12b. CO2 Emissions - Community Heating Scheme", objPage, True, PdfSharp.Pdf.PdfOutlineStyle.Bold)

        DrawString("Energy", aCol(2), XFontStyle.Bold, conPointSizeA)
        DrawString("Emission", aCol(3), , conPointSizeA)
        DrawStringY("Emissions", aCol(4), , conPointSizeA)
        DrawString("(kWh/Year)", aCol(2), , conPointSizeA)
        DrawString("Factor", aCol(3), , conPointSizeA)
        DrawStringY("(kg CO2/Year)", aCol(4), , conPointSizeA)

        ' CHP is recognised only in source slot 1. When source 1 is CHP, its fuel and electricity
        ' credit are shown here through the electrical efficiency 361 and heat efficiency 362, and
        ' the efficiency row for source 1 below is skipped. Sources 2 to 5 are always handled as
        ' ordinary sources.
        If objData.CommunityHeatingSource1 = HeatSource_CHP Then
            DrawStringY("CO2 from CHP (Space and Water Heating)", aCol(1), XFontStyle.Underline, conPointSizeA)
            ' The label column gets TypeHeatPump and TypeHeatPumpI as they stand, not quoted field
            ' numbers.
            DrawValueC2("   Electrical Efficiency of CHP Unit", objCalc.dblField361, TypeHeatPump)
            DrawValueC2("   Heat Efficiency of CHP Unit", objCalc.dblField362, TypeHeatPumpI)
            DrawString("   Space Heating from CHP", aCol(1), XFontStyle.Regular, conPointSizeA)
            ' CHP fuel for space heating is heat out divided by heat efficiency, with 362 held as
            ' a percentage. For example, 6,000 kWh of heat at 50 % gives 6,000 × 100 / 50 = 12,000
            ' kWh. The factor and the emissions 363 beside it are read from objCalc, not worked
            ' out from this cell.
            DrawString(RoundSAP((objCalc.dblField307a * 100) / objCalc.dblField362), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField363Factor), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField363), aCol(4), , conPointSizeA)
            DrawStringYBlue("(363)", aCol(5), , conPointSizeA)
            DrawString("       Less Credit Emissions for Electricity", aCol(1), , conPointSizeA)
            ' The electricity credit is heat × electrical efficiency / heat efficiency, negated so
            ' it reads as a deduction. With 307a = 6,000, 361 = 30 and 362 = 50, it is 6,000 × 30
            ' / 50 = 3,600, shown as −3,600 kWh. It uses the same 307a and 362 as the fuel row
            ' above.
            DrawString(RoundSAP(-((objCalc.dblField307a * objCalc.dblField361) / objCalc.dblField362)), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField364Factor), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField364), aCol(4), , conPointSizeA)
            DrawStringYBlue("(364)", aCol(5), , conPointSizeA)
            ' The CHP water rows appear only when hot water comes from the main scheme. They apply
            ' the same two formulas to 310a and pair them with the 365 and 366 fields.
            If IsWH_FromCommunityScheme(objData.HotWaterHeatingType) Then
                DrawString("   Water Heated by CHP", aCol(1), , conPointSizeA)
                DrawString(RoundSAP((objCalc.dblField310a * 100) / objCalc.dblField362), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField365Factor), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField365), aCol(4), , conPointSizeA)
                DrawStringYBlue("(365)", aCol(5), , conPointSizeA)
                DrawString("       Less Credit Emissions for Electricity", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(-((objCalc.dblField310a * objCalc.dblField361) / objCalc.dblField362)), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField366Factor), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField366), aCol(4), , conPointSizeA)
                DrawStringYBlue("(366)", aCol(5), , conPointSizeA)
            End If
            NewLine()
        End If

        DrawStringY("CO2 from Other Sources of Space and Water Heating", aCol(1), XFontStyle.Underline, conPointSizeA)

        ' Source 1's efficiency is listed only when source 1 is not CHP, because a CHP source 1
        ' has its efficiencies in the block above. Sources 2 to 5 are listed whenever their name
        ' is not "None".
        If objData.CommunityHeatingSource1 <> HeatSource_CHP Then
            DrawValueC2("   Efficiency of " & objData.CommunityHeatingSource1, objCalc.dblField367a, "367a")
        End If
        If objData.CommunityHeatingSource2 <> "None" Then
            DrawValueC2("   Efficiency of " & objData.CommunityHeatingSource2, objCalc.dblField367b, "367b")
        End If
        If objData.CommunityHeatingSource3 <> "None" Then
            DrawValueC2("   Efficiency of " & objData.CommunityHeatingSource3, objCalc.dblField367c, "367c")
        End If
        If objData.CommunityHeatingSource4 <> "None" Then
            DrawValueC2("   Efficiency of " & objData.CommunityHeatingSource4, objCalc.dblField367d, "367d")
        End If
        If objData.CommunityHeatingSource5 <> "None" Then
            DrawValueC2("   Efficiency of " & objData.CommunityHeatingSource5, objCalc.dblField367e, "367e")
        End If

        ' For an ordinary source, the fuel kWh adds space and water heat before dividing by
        ' efficiency. With 307a = 6,000, 310a = 2,000 and 367a = 80, it shows 8,000 × 100 / 80 =
        ' 10,000 kWh. This row reads the 366 factor and emissions fields, the same fields as the
        ' CHP water credit above. The two rows never appear together: one needs source 1 to be CHP
        ' and the other needs it not to be.
        If objData.CommunityHeatingSource1 <> HeatSource_CHP Then
            DrawString("   CO2 from " & objData.CommunityHeatingSource1, aCol(1), XFontStyle.Regular, conPointSizeA)
            DrawString(RoundSAP(((objCalc.dblField307a + objCalc.dblField310a) * 100) / objCalc.dblField367a), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField366Factor), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField366), aCol(4), , conPointSizeA)
            DrawStringYBlue("(366)", aCol(5), , conPointSizeA)
        End If

        ' Sources 2 to 5 follow the same add-then-divide pattern, each with its own efficiency
        ' 367b to 367e and its own factor and emissions pair, 368 to 371.
        If objData.CommunityHeatingSource2 <> "None" Then
            DrawString("   CO2 from " & objData.CommunityHeatingSource2, aCol(1), XFontStyle.Regular, conPointSizeA)
            DrawString(RoundSAP(((objCalc.dblField307b + objCalc.dblField310b) * 100) / objCalc.dblField367b), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField368Factor), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField368), aCol(4), , conPointSizeA)
            DrawStringYBlue("(368)", aCol(5), , conPointSizeA)
        End If
        If objData.CommunityHeatingSource3 <> "None" Then
            DrawString("   CO2 from " & objData.CommunityHeatingSource3, aCol(1), XFontStyle.Regular, conPointSizeA)
            DrawString(RoundSAP(((objCalc.dblField307c + objCalc.dblField310c) * 100) / objCalc.dblField367c), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField369Factor), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField369), aCol(4), , conPointSizeA)
            DrawStringYBlue("(369)", aCol(5), , conPointSizeA)
        End If
        If objData.CommunityHeatingSource4 <> "None" Then
            DrawString("   CO2 from " & objData.CommunityHeatingSource4, aCol(1), XFontStyle.Regular, conPointSizeA)
            DrawString(RoundSAP(((objCalc.dblField307d + objCalc.dblField310d) * 100) / objCalc.dblField367d), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField370Factor), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField370), aCol(4), , conPointSizeA)
            DrawStringYBlue("(370)", aCol(5), , conPointSizeA)
        End If
        If objData.CommunityHeatingSource5 <> "None" Then
            DrawString("   CO2 from " & objData.CommunityHeatingSource5, aCol(1), XFontStyle.Regular, conPointSizeA)
            DrawString(RoundSAP(((objCalc.dblField307e + objCalc.dblField310e) * 100) / objCalc.dblField367e), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField371Factor), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField371), aCol(4), , conPointSizeA)
            DrawStringYBlue("(371)", aCol(5), , conPointSizeA)
        End If


        ' The hot-water-only scheme gets its own CO2 group. It follows the same slot rule as
        ' before: a CHP first source uses the a fields with the CHP formulas, and an ordinary
        ' first source uses slot b.
        If IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then
            NewLine()
            DrawStringY("Community Water Heating", aCol(1), XFontStyle.Underline, conPointSizeA)

            If objData.DHWonlySource = HeatSource_CHP Then

                DrawValueC2("    Electrical Efficiency of CHP Unit", objCalc.dblField361_DHW, TypeHeatPump)
                DrawValueC2("    Heat Efficiency of CHP Unit", objCalc.dblField362_DHW, TypeHeatPumpI)
                DrawString("    Water Heated by CHP", aCol(1), , conPointSizeA)
                ' This row has the same form as the main-scheme CHP row, using the _DHW
                ' efficiencies. For example, 3,000 kWh of water heat at 60 % heat efficiency shows
                ' 5,000 kWh of fuel.
                DrawString(RoundSAP((objCalc.dblField310a_DHW * 100) / objCalc.dblField362_DHW), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField365Factor_DHW), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField365_DHW), aCol(4), , conPointSizeA)
                DrawStringYBlue("(365)", aCol(5), , conPointSizeA)
                DrawString("        Less Credit Emissions for Electricity", aCol(1), , conPointSizeA)
                ' The electricity credit for the hot-water-only CHP is 310a_DHW × 361_DHW /
                ' 362_DHW, shown negated. With 3,000 kWh, 25 % and 60 %, it shows −1,250 kWh.
                DrawString(RoundSAP(-((objCalc.dblField310a_DHW * objCalc.dblField361_DHW) / objCalc.dblField362_DHW)), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField366Factor_DHW), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField366_DHW), aCol(4), , conPointSizeA)
                DrawStringYBlue("(366)", aCol(5), , conPointSizeA)
                If objData.DHWonlySource2 <> "None" Then
                    DrawValueC2("    Efficiency of " & objData.DHWonlySource2, objCalc.dblField367b_DHW, "367b")
                    DrawString("    CO2 Associated with " & objData.DHWonlySource2, aCol(1), , conPointSizeA)
                    DrawString(RoundSAP((objCalc.dblField310b_DHW * 100) / objCalc.dblField367b_DHW), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField368Factor_DHW), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField368_DHW), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(368)", aCol(5), , conPointSizeA)
                End If
            Else
                ' Ordinary first source: fuel kWh is water heat × 100 / efficiency. For example,
                ' 310b_DHW = 3,000 at 367b_DHW = 90 gives about 3,333 kWh before rounding by
                ' RoundSAP. The second source then uses slot c and the 369 fields.
                DrawValueC2("    Efficiency of " & objData.DHWonlySource, objCalc.dblField367b_DHW, "367b")
                DrawString("    CO2 Associated with " & objData.DHWonlySource, aCol(1), , conPointSizeA)
                DrawString(RoundSAP((objCalc.dblField310b_DHW * 100) / objCalc.dblField367b_DHW), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField368Factor_DHW), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField368_DHW), aCol(4), , conPointSizeA)
                DrawStringYBlue("(368)", aCol(5), , conPointSizeA)
                If objData.DHWonlySource2 <> "None" Then
                    DrawValueC2("    Efficiency of " & objData.DHWonlySource2, objCalc.dblField367c_DHW, "367c")
                    DrawString("    CO2 Associated " & objData.DHWonlySource2, aCol(1), , conPointSizeA)
                    DrawString(RoundSAP((objCalc.dblField310c_DHW * 100) / objCalc.dblField367c_DHW), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField369Factor_DHW), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField369_DHW), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(369)", aCol(5), , conPointSizeA)
                End If
            End If

            ' Distribution electricity for water has its own 372_DHW factor and emissions. Its tag
            ' (372) is the same as the space-distribution row drawn after this group.
            DrawString("    Electrical Energy for Heat Distribution (Water)", aCol(1), XFontStyle.Regular, conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField313_DHW), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField372Factor_DHW), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField372_DHW), aCol(4), , conPointSizeA)
            DrawStringYBlue("(372)", aCol(5), , conPointSizeA)

        End If

        ' As in the energy block, the "(Space)" label is used only alongside a hot-water-only
        ' scheme, and field 313 is drawn under either label.
        NewLine()
        If IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then
            DrawString("Electrical Energy for Heat Distribution (Space)", aCol(1), XFontStyle.Regular, conPointSizeA)
        Else
            DrawString("Electrical Energy for Heat Distribution", aCol(1), XFontStyle.Regular, conPointSizeA)
        End If
        DrawString(RoundSAP(objCalc.dblField313), aCol(2), , conPointSizeA)
        DrawString(RoundSAP(objCalc.dblField372Factor), aCol(3), , conPointSizeA)
        DrawString(RoundSAP(objCalc.dblField372), aCol(4), , conPointSizeA)
        DrawStringYBlue("(372)", aCol(5), , conPointSizeA)

        ' The community subtotal 373 is read from objCalc and drawn with DrawValueC4, a different
        ' helper from the input rows. It does not add up the rows drawn above.
        DrawValueC4("Total CO2 Associated with Community Systems", objCalc.dblField373, "373")

        ' Secondary emissions use 309 kWh with the 374 factor and emissions, under the same
        ' secondary-type guard as in the cost block.
        If objData.SecondaryHeatingType <> "None" Then
            DrawString("Space Heating (Secondary)", aCol(1), XFontStyle.Regular, conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField309), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField374Factor), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField374), aCol(4), , conPointSizeA)
            DrawStringYBlue("(374)", aCol(5), , conPointSizeA)
        End If

        ' Immersion and instantaneous heaters share one emissions row. They use
        ' dblEmissionsElectricity, the same factor field as the pumps and lighting rows below.
        If IsWH_ElectricImmersion(objData.HotWaterHeatingType) Or IsWH_Instantaneous(objData.HotWaterHeatingType) Then
            DrawString("Water Heating By Immersion or Instantaneous Heater", aCol(1), XFontStyle.Regular, conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField312), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblEmissionsElectricity), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField375), aCol(4), , conPointSizeA)
            DrawStringYBlue("(375)", aCol(5), , conPointSizeA)
        End If


        ' Subtotal 376 is read from objCalc like 373. It follows the immersion row and comes
        ' before cooling, pumps and lighting.
        DrawValueC4("Total CO2 Associated with Space and Water Heating", objCalc.dblField376, "376")

        If objData.FixedAirConditioningPresent Then
            DrawString("Space Cooling", aCol(1), XFontStyle.Regular, conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField315), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblEmissionsCooling), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField377), aCol(4), , conPointSizeA)
            DrawStringYBlue("(377)", aCol(5), , conPointSizeA)
        End If

        ' Here the full 331 is shown with no separate ventilation-fan row. This differs from the
        ' cost table, which subtracted 330a.
        DrawString("Electricity for Pumps and Fans", aCol(1), XFontStyle.Regular, conPointSizeA)
        DrawString(RoundSAP(objCalc.dblField331), aCol(2), , conPointSizeA)
        DrawString(RoundSAP(objCalc.dblEmissionsElectricity), aCol(3), , conPointSizeA)
        DrawString(RoundSAP(objCalc.dblField378), aCol(4), , conPointSizeA)
        DrawStringYBlue("(378)", aCol(5), , conPointSizeA)

        DrawString("Electricity for Lighting", aCol(1), XFontStyle.Regular, conPointSizeA)
        DrawString(RoundSAP(objCalc.dblField332), aCol(2), , conPointSizeA)
        DrawString(RoundSAP(objCalc.dblEmissionsElectricity), aCol(3), , conPointSizeA)
        DrawString(RoundSAP(objCalc.dblField379), aCol(4), , conPointSizeA)
        DrawStringYBlue("(379)", aCol(5), , conPointSizeA)

        NewLine()

        ' Generation rows repeat the energy-block flags and kWh fields. They pair them with
        ' saved-emission factors and the 380PV and 380MWT results, tagged 380a and 380b.
        If objData.PVPresent Or objData.PVPresent2 Or objData.MWT_Present Then
            DrawStringY("Energy Saving/Generation Technologies", intX, XFontStyle.Bold, conPointSizeA)
            If objData.PVPresent Or objData.PVPresent2 Then
                DrawString("PVs", aCol(1), XFontStyle.Regular, conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField333), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsPV), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField380PV), aCol(4), , conPointSizeA)
                DrawStringYBlue("(380a)", aCol(5), , conPointSizeA)
            End If
            If objData.MWT_Present Then
                DrawString("Wind Turbines", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField334), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsMWT), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField380MWT), aCol(4), , conPointSizeA)
                DrawStringYBlue("(380b)", aCol(5), , conPointSizeA)
            End If
            NewLine()
        End If

        ' Special features follow the cost-table layout, using emission factors and the saved 381
        ' and used 382 fields. The letters match the 336 and 337 energy fields of the same
        ' feature.
        If objData.HEPresent Or objData.NTPresent Or objData.NTPresent2 Or objData.NTPresent3 Or objData.NTPresent4 Or objData.NTPresent5 Or objData.NTPresent6 Then
            DrawStringY("Special Features", aCol(1), XFontStyle.Bold, conPointSizeA)
            If objData.HEPresent Then
                DrawString("Hydro-Electric Generators", aCol(1), XFontStyle.Regular, conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField336a), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsHE), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField381a), aCol(4), , conPointSizeA)
                DrawStringYBlue("(381a)", aCol(5), , conPointSizeA)
            End If
            If objData.NTPresent Then
                DrawStringY(objData.NTDescription, aCol(1), , conPointSizeA)
                DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField336b) & "  (336b)", aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsNT), aCol(3), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField381b) & "  (381b)", aCol(4), , conPointSizeA)
                DrawString("   Energy Used", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField337b) & "  (337b)", aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblUsedEmissionsNT), aCol(3), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField382b) & "  (382b)", aCol(4), , conPointSizeA)

            End If

            If objData.NTPresent2 Then
                DrawStringY(objData.NTDescription2, aCol(1), , conPointSizeA)
                DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField336c) & "  (336c)", aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsNT2), aCol(3), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField381c) & "  (381c)", aCol(4), , conPointSizeA)
                DrawString("   Energy Used", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField337c) & "  (337c)", aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblUsedEmissionsNT2), aCol(3), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField382c) & "  (382c)", aCol(4), , conPointSizeA)

            End If
            If objData.NTPresent3 Then
                DrawStringY(objData.NTDescription3, aCol(1), , conPointSizeA)
                DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField336d) & "  (336d)", aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsNT3), aCol(3), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField381d) & "  (381d)", aCol(4), , conPointSizeA)
                DrawString("   Energy Used", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField337d) & "  (337d)", aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblUsedEmissionsNT3), aCol(3), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField382d) & "  (382d)", aCol(4), , conPointSizeA)

            End If
            If objData.NTPresent4 Then
                DrawStringY(objData.NTDescription4, aCol(1), , conPointSizeA)
                DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField336e) & "  (336e)", aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsNT4), aCol(3), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField381e) & "  (381e)", aCol(4), , conPointSizeA)
                DrawString("   Energy Used", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField337e) & "  (337e)", aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblUsedEmissionsNT4), aCol(3), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField382e) & "  (382e)", aCol(4), , conPointSizeA)

            End If
            If objData.NTPresent5 Then
                DrawStringY(objData.NTDescription5, aCol(1), , conPointSizeA)
                DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField336f) & "  (336f)", aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsNT5), aCol(3), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField381f) & "  (381f)", aCol(4), , conPointSizeA)
                DrawString("   Energy Used", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField337f) & "  (337f)", aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblUsedEmissionsNT5), aCol(3), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField382f) & "  (382f)", aCol(4), , conPointSizeA)

            End If
            If objData.NTPresent6 Then
                DrawStringY(objData.NTDescription6, aCol(1), , conPointSizeA)
                DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField336g) & "  (336g)", aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblSavedEmissionsNT6), aCol(3), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField381g) & "  (381g)", aCol(4), , conPointSizeA)
                DrawString("   Energy Used", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField337g) & "  (337g)", aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblUsedEmissionsNT6), aCol(3), , conPointSizeA)
                DrawStringY(RoundSAP(objCalc.dblField382g) & "  (382g)", aCol(4), , conPointSizeA)

            End If

            NewLine()
        End If


        ' This is the same separator and small downward step as before the cost total, here placed
        ' before the CO2 total.
        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        objGFX.DrawLine(objXPen, New System.Drawing.Point(intX, intY), New System.Drawing.Point(intX2, intY))

        intY = intY + (conDataSpace / 3)

        ' The CO2 total 383 is read from objCalc, so it is not affected by which rows the guards
        ' above hid.
        DrawString("Total CO2 kg/Year", aCol(1), , conPointSizeA)

        DrawString(RoundSAP(objCalc.dblField383), aCol(4), , conPointSizeA)
        DrawStringYBlue("(383)", aCol(5), , conPointSizeA)
        NewLine()

        ' The closing lines depend on the output type. SAP and SAPI show CO2 per m², the EI value,
        ' and the EI rating with its band. RHI shows only the per-m² figure. DER shows the same
        ' field 384 under the DER label and adds a bookmark. TER shows heating and lighting per m²
        ' and then the TER. Costs and CostsI draw nothing here and go on to primary energy.
        If intOutputType = sapOutputType.sapOutputType_SAP Or intOutputType = sapOutputType.sapOutputType_SAPI Then

            DrawStringRed("CO2 Emissions per M²", aCol(1), XFontStyle.Bold, conPointSizeA)
            DrawStringRed(RoundSAP(objCalc.dblField384), aCol(2), , conPointSizeA)
            DrawStringYBlue("(384)", aCol(3), , conPointSizeA)

            ' The EI value is drawn in black with no tag, between the red per-m² line and the red
            ' EI rating.
            DrawString("EI Value", aCol(1), XFontStyle.Regular, conPointSizeA)
            DrawStringY(RoundSAP(objCalc.dblField385), aCol(2), , conPointSizeA)

            DrawStringRed("EI Rating", aCol(1), XFontStyle.Bold, conPointSizeA)
            DrawStringRed(objCalc.EIRating, aCol(2), , conPointSizeA)
            DrawStringYBlue("(385)", aCol(3), , conPointSizeA)
            DrawStringRed("EI Band", aCol(1), , conPointSizeA)
            DrawStringYRed(objCalc.EIBand, aCol(2), , conPointSizeA)

        ElseIf intOutputType = sapOutputType.sapOutputType_RHI Then

            DrawStringRed("CO2 Emissions per M²", aCol(1), XFontStyle.Bold, conPointSizeA)
            DrawStringRed(RoundSAP(objCalc.dblField384), aCol(2), , conPointSizeA)
            DrawStringYBlue("(384)", aCol(3), , conPointSizeA)

        ElseIf intOutputType = sapOutputType.sapOutputType_DER Then

            ' DER relabels field 384 as the dwelling emission rate. The bookmark is added after
            ' the row is drawn, so it targets the page where the DER value appears.
            DrawStringRed("Dwelling CO2 Emission Rate (DER)", aCol(1), XFontStyle.Bold, conPointSizeA)
            DrawStringRed(RoundSAP(objCalc.dblField384), aCol(2), , conPointSizeA)
            DrawStringYBlue("(384)", aCol(3), , conPointSizeA)

            objDoc.Outlines.Add("Dwelling CO2 Emission Rate (DER)", objPage, True, PdfSharp.Pdf.PdfOutlineStyle.Bold)

        ElseIf intOutputType = sapOutputType.sapOutputType_TER Then

            ' For TER, the heating and lighting figures come from the objCalc properties
            ' EmissionsHeating and EmissionsLighting rather than numbered fields. Their tags 383a
            ' and 383b are written as text, and TERRating is tagged (384).
            DrawStringRed("Emissions per m² for Space and Water Heating", aCol(1), XFontStyle.Bold, conPointSizeA)
            DrawString(RoundSAP(objCalc.EmissionsHeating), aCol(2), , conPointSizeA)
            DrawStringYBlue("(383a)", aCol(3), , conPointSizeA)
            DrawStringRed("Emissions per m² for Lighting", aCol(1), , conPointSizeA)
            DrawString(RoundSAP(objCalc.EmissionsLighting), aCol(2), , conPointSizeA)
            DrawStringY("(383b)", aCol(3), , conPointSizeA)
            DrawStringRed("Target CO2 Emission Rate (TER)", aCol(1), , conPointSizeA)
            DrawString(RoundSAP(objCalc.TERRating), aCol(2), , conPointSizeA)
            DrawStringYBlue("(384)", aCol(3), , conPointSizeA)

            objDoc.Outlines.Add("Target CO2 Emission Rate (TER)", objPage, True, PdfSharp.Pdf.PdfOutlineStyle.Bold)

        End If

        NewLine()

        ' Primary Energy
        If intOutputType = sapOutputType.sapOutputType_Costs Or intOutputType = sapOutputType.sapOutputType_CostsI Or intOutputType = sapOutputType.sapOutputType_RHI Then

            ' Primary energy is drawn only for Costs, CostsI and RHI. Its layout mirrors the CO2
            ' block line for line, swapping emission factors for primary-energy factors. The
            ' inline kWh formulas are identical in both blocks, so a change to the slot rules or a
            ' formula in one block usually needs the same change in the other.
            DrawSectionHeading("13b. Primary Energy - Community Heating Scheme")

            objDoc.Outlines.Add("13b. Primary Energy - Community Heating Scheme", objPage, True, PdfSharp.Pdf.PdfOutlineStyle.Bold)

            DrawString("Energy", aCol(2), XFontStyle.Bold, conPointSizeA)
            DrawString("Primary", aCol(3), , conPointSizeA)
            DrawStringY("Primary Energy", aCol(4), , conPointSizeA)
            DrawString("(kWh/Year)", aCol(2), , conPointSizeA)
            DrawString("Factor", aCol(3), , conPointSizeA)
            DrawStringY("(kWh/Year)", aCol(4), , conPointSizeA)

            ' The CHP rows repeat the CO2 formulas. With 307a = 6,000, 361 = 30 and 362 = 50, they
            ' show 12,000 and −3,600 kWh, beside the primary factors and primary energy for 363
            ' and 364 read from objCalc.
            If objData.CommunityHeatingSource1 = HeatSource_CHP Then
                DrawStringY("Primary Energy for CHP (Space and Water Heating)", aCol(1), XFontStyle.Underline, conPointSizeA)
                DrawValueC2("   Electrical Efficiency of CHP Unit", objCalc.dblField361, TypeHeatPump)
                DrawValueC2("   Heat Efficiency of CHP Unit", objCalc.dblField362, TypeHeatPumpI)
                DrawString("   Space Heating from CHP", aCol(1), XFontStyle.Regular, conPointSizeA)
                DrawString(RoundSAP((objCalc.dblField307a * 100) / objCalc.dblField362), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField363PrimaryFactor), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField363PrimaryEnergy), aCol(4), , conPointSizeA)
                DrawStringYBlue("(363)", aCol(5), , conPointSizeA)
                DrawString("       Less Credit Emissions for Electricity", aCol(1), , conPointSizeA)
                DrawString(RoundSAP(-((objCalc.dblField307a * objCalc.dblField361) / objCalc.dblField362)), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField364PrimaryFactor), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField364PrimaryEnergy), aCol(4), , conPointSizeA)
                DrawStringYBlue("(364)", aCol(5), , conPointSizeA)
                ' The CHP water rows appear under the same hot-water test as in the CO2 block.
                ' They pair 310a with the 365 and 366 primary fields.
                If IsWH_FromCommunityScheme(objData.HotWaterHeatingType) Then
                    DrawString("   Water Heated by CHP", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP((objCalc.dblField310a * 100) / objCalc.dblField362), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField365PrimaryFactor), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField365PrimaryEnergy), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(365)", aCol(5), , conPointSizeA)
                    DrawString("       Less Credit Emissions for Electricity", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(-((objCalc.dblField310a * objCalc.dblField361) / objCalc.dblField362)), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField366PrimaryFactor), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField366PrimaryEnergy), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(366)", aCol(5), , conPointSizeA)
                End If
                NewLine()
            End If

            DrawStringY("Primary Energy for Other Space and Water Heating", aCol(1), XFontStyle.Underline, conPointSizeA)

            ' Source 1's efficiency is again skipped when it is CHP. Sources 2 to 5 are listed
            ' whenever present.
            If objData.CommunityHeatingSource1 <> HeatSource_CHP Then
                DrawValueC2("   Efficiency of " & objData.CommunityHeatingSource1, objCalc.dblField367a, "367a")
            End If
            If objData.CommunityHeatingSource2 <> "None" Then
                DrawValueC2("   Efficiency of " & objData.CommunityHeatingSource2, objCalc.dblField367b, "367b")
            End If
            If objData.CommunityHeatingSource3 <> "None" Then
                DrawValueC2("   Efficiency of " & objData.CommunityHeatingSource3, objCalc.dblField367c, "367c")
            End If
            If objData.CommunityHeatingSource4 <> "None" Then
                DrawValueC2("   Efficiency of " & objData.CommunityHeatingSource4, objCalc.dblField367d, "367d")
            End If
            If objData.CommunityHeatingSource5 <> "None" Then
                DrawValueC2("   Efficiency of " & objData.CommunityHeatingSource5, objCalc.dblField367e, "367e")
            End If

            ' An ordinary source 1 adds space and water heat before dividing by 367a, as in the
            ' CO2 block, and reads the 366 primary fields. Those fields are also used by the CHP
            ' water credit, but the two rows never appear together.
            If objData.CommunityHeatingSource1 <> HeatSource_CHP Then
                DrawString("   Primary Energy for " & objData.CommunityHeatingSource1, aCol(1), XFontStyle.Regular, conPointSizeA)
                DrawString(RoundSAP(((objCalc.dblField307a + objCalc.dblField310a) * 100) / objCalc.dblField367a), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField366PrimaryFactor), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField366PrimaryEnergy), aCol(4), , conPointSizeA)
                DrawStringYBlue("(366)", aCol(5), , conPointSizeA)
            End If

            If objData.CommunityHeatingSource2 <> "None" Then
                DrawString("   Primary Energy for " & objData.CommunityHeatingSource2, aCol(1), XFontStyle.Regular, conPointSizeA)
                DrawString(RoundSAP(((objCalc.dblField307b + objCalc.dblField310b) * 100) / objCalc.dblField367b), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField368PrimaryFactor), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField368PrimaryEnergy), aCol(4), , conPointSizeA)
                DrawStringYBlue("(368)", aCol(5), , conPointSizeA)
            End If
            If objData.CommunityHeatingSource3 <> "None" Then
                DrawString("   Primary Energy for " & objData.CommunityHeatingSource3, aCol(1), XFontStyle.Regular, conPointSizeA)
                DrawString(RoundSAP(((objCalc.dblField307c + objCalc.dblField310c) * 100) / objCalc.dblField367c), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField369PrimaryFactor), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField369PrimaryEnergy), aCol(4), , conPointSizeA)
                DrawStringYBlue("(369)", aCol(5), , conPointSizeA)
            End If
            If objData.CommunityHeatingSource4 <> "None" Then
                DrawString("   Primary Energy for " & objData.CommunityHeatingSource4, aCol(1), XFontStyle.Regular, conPointSizeA)
                DrawString(RoundSAP(((objCalc.dblField307d + objCalc.dblField310d) * 100) / objCalc.dblField367d), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField370PrimaryFactor), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField370PrimaryEnergy), aCol(4), , conPointSizeA)
                DrawStringYBlue("(370)", aCol(5), , conPointSizeA)
            End If
            If objData.CommunityHeatingSource5 <> "None" Then
                DrawString("   Primary Energy for " & objData.CommunityHeatingSource5, aCol(1), XFontStyle.Regular, conPointSizeA)
                DrawString(RoundSAP(((objCalc.dblField307e + objCalc.dblField310e) * 100) / objCalc.dblField367e), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField371PrimaryFactor), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField371PrimaryEnergy), aCol(4), , conPointSizeA)
                DrawStringYBlue("(371)", aCol(5), , conPointSizeA)
            End If


            ' The hot-water-only primary-energy group follows the same CHP-takes-slot-a rule as
            ' its cost and CO2 counterparts. A CHP first source uses the a fields and the 365 and
            ' 366 primary fields, while an ordinary first source uses slot b and the 368 fields.
            If IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then
                NewLine()
                DrawStringY("Community Water Heating", aCol(1), XFontStyle.Underline, conPointSizeA)

                If objData.DHWonlySource = HeatSource_CHP Then

                    DrawValueC2("    Electrical Efficiency of CHP Unit", objCalc.dblField361_DHW, TypeHeatPump)
                    DrawValueC2("    Heat Efficiency of CHP Unit", objCalc.dblField362_DHW, TypeHeatPumpI)
                    DrawString("    Water Heated by CHP", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP((objCalc.dblField310a_DHW * 100) / objCalc.dblField362_DHW), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField365PrimaryFactor_DHW), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField365PrimaryEnergy_DHW), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(365)", aCol(5), , conPointSizeA)
                    DrawString("        Less Credit Emissions for Electricity", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(-((objCalc.dblField310a_DHW * objCalc.dblField361_DHW) / objCalc.dblField362_DHW)), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField366PrimaryFactor_DHW), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField366PrimaryEnergy_DHW), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(366)", aCol(5), , conPointSizeA)
                    If objData.DHWonlySource2 <> "None" Then
                        DrawValueC2("    Efficiency of " & objData.DHWonlySource2, objCalc.dblField367b_DHW, "367b")
                        DrawString("    Primary Energy for " & objData.DHWonlySource2, aCol(1), , conPointSizeA)
                        DrawString(RoundSAP((objCalc.dblField310b_DHW * 100) / objCalc.dblField367b_DHW), aCol(2), , conPointSizeA)
                        DrawString(RoundSAP(objCalc.dblField368PrimaryFactor_DHW), aCol(3), , conPointSizeA)
                        DrawString(RoundSAP(objCalc.dblField368PrimaryEnergy_DHW), aCol(4), , conPointSizeA)
                        DrawStringYBlue("(368)", aCol(5), , conPointSizeA)
                    End If
                Else
                    DrawValueC2("    Efficiency of " & objData.DHWonlySource, objCalc.dblField367b_DHW, "367b")
                    DrawString("    Primary Energy for " & objData.DHWonlySource, aCol(1), , conPointSizeA)
                    DrawString(RoundSAP((objCalc.dblField310b_DHW * 100) / objCalc.dblField367b_DHW), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField368PrimaryFactor_DHW), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField368PrimaryEnergy_DHW), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(368)", aCol(5), , conPointSizeA)
                    If objData.DHWonlySource2 <> "None" Then
                        DrawValueC2("    Efficiency of " & objData.DHWonlySource2, objCalc.dblField367c_DHW, "367c")
                        DrawString("    Primary Energy for " & objData.DHWonlySource2, aCol(1), , conPointSizeA)
                        DrawString(RoundSAP((objCalc.dblField310c_DHW * 100) / objCalc.dblField367c_DHW), aCol(2), , conPointSizeA)
                        DrawString(RoundSAP(objCalc.dblField369PrimaryFactor_DHW), aCol(3), , conPointSizeA)
                        DrawString(RoundSAP(objCalc.dblField369PrimaryEnergy_DHW), aCol(4), , conPointSizeA)
                        DrawStringYBlue("(369)", aCol(5), , conPointSizeA)
                    End If
                End If

                ' Water distribution electricity takes its primary factor and energy from the 372
                ' _DHW fields, tagged (372) like the space row below.
                DrawString("    Electrical Energy for Heat Distribution (Water)", aCol(1), XFontStyle.Regular, conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField313_DHW), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField372PrimaryFactor_DHW), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField372PrimaryEnergy_DHW), aCol(4), , conPointSizeA)
                DrawStringYBlue("(372)", aCol(5), , conPointSizeA)

            End If

            ' The space-distribution row uses the same conditional label as the energy and CO2
            ' blocks, with field 313 under both labels.
            NewLine()
            If IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then
                DrawString("Electrical Energy for Heat Distribution (Space)", aCol(1), XFontStyle.Regular, conPointSizeA)
            Else
                DrawString("Electrical Energy for Heat Distribution", aCol(1), XFontStyle.Regular, conPointSizeA)
            End If
            DrawString(RoundSAP(objCalc.dblField313), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField372PrimaryFactor), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField372PrimaryEnergy), aCol(4), , conPointSizeA)
            DrawStringYBlue("(372)", aCol(5), , conPointSizeA)

            ' The community subtotal uses 373PrimaryEnergy from objCalc and the same helper as the
            ' CO2 subtotal.
            DrawValueC4("Total Primary Energy for Community Systems", objCalc.dblField373PrimaryEnergy, "373")

            If objData.SecondaryHeatingType <> "None" Then
                DrawString("Space Heating (Secondary)", aCol(1), XFontStyle.Regular, conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField309), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField374PrimaryFactor), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField374PrimaryEnergy), aCol(4), , conPointSizeA)
                DrawStringYBlue("(374)", aCol(5), , conPointSizeA)
            End If

            ' Immersion and instantaneous water share dblPrimaryEnergyElectricity, which the pumps
            ' and lighting rows below also use.
            If IsWH_ElectricImmersion(objData.HotWaterHeatingType) Or IsWH_Instantaneous(objData.HotWaterHeatingType) Then
                DrawString("Water Heating By Immersion or Instantaneous Heater", aCol(1), XFontStyle.Regular, conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField312), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblPrimaryEnergyElectricity), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField375PrimaryEnergy), aCol(4), , conPointSizeA)
                DrawStringYBlue("(375)", aCol(5), , conPointSizeA)
            End If


            DrawValueC4("Total Primary Energy for Space and Water Heating", objCalc.dblField376PrimaryEnergy, "376")

            If objData.FixedAirConditioningPresent Then
                DrawString("Space Cooling", aCol(1), XFontStyle.Regular, conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField315), aCol(2), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblPrimaryEnergyCooling), aCol(3), , conPointSizeA)
                DrawString(RoundSAP(objCalc.dblField377PrimaryEnergy), aCol(4), , conPointSizeA)
                DrawStringYBlue("(377)", aCol(5), , conPointSizeA)
            End If

            ' As in the CO2 block, the full 331 is shown here with no ventilation-fan row split
            ' out.
            DrawString("Electricity for Pumps and Fans", aCol(1), XFontStyle.Regular, conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField331), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblPrimaryEnergyElectricity), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField378PrimaryEnergy), aCol(4), , conPointSizeA)
            DrawStringYBlue("(378)", aCol(5), , conPointSizeA)

            DrawString("Electricity for Lighting", aCol(1), XFontStyle.Regular, conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField332), aCol(2), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblPrimaryEnergyElectricity), aCol(3), , conPointSizeA)
            DrawString(RoundSAP(objCalc.dblField379PrimaryEnergy), aCol(4), , conPointSizeA)
            DrawStringYBlue("(379)", aCol(5), , conPointSizeA)

            NewLine()

            ' Generation rows use saved primary-energy factors and the 380 primary fields, with
            ' the same flags and kWh fields as the earlier blocks.
            If objData.PVPresent Or objData.PVPresent2 Or objData.MWT_Present Then
                DrawStringY("Energy Saving/Generation Technologies", intX, XFontStyle.Bold, conPointSizeA)
                If objData.PVPresent Or objData.PVPresent2 Then
                    DrawString("PVs", aCol(1), XFontStyle.Regular, conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField333), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyPV), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField380PVPrimaryEnergy), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(380a)", aCol(5), , conPointSizeA)
                End If
                If objData.MWT_Present Then
                    DrawString("Wind Turbines", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField334), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyMWT), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField380MWTPrimaryEnergy), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(380b)", aCol(5), , conPointSizeA)
                End If
                NewLine()
            End If


            ' Special features use saved and used primary-energy factors with the 381 and 382
            ' primary fields, keeping the letters b to g for technologies 1 to 6.
            If objData.HEPresent Or objData.NTPresent Or objData.NTPresent2 Or objData.NTPresent3 Or objData.NTPresent4 Or objData.NTPresent5 Or objData.NTPresent6 Then
                DrawStringY("Special Features", aCol(1), XFontStyle.Bold, conPointSizeA)
                If objData.HEPresent Then
                    DrawString("Hydro-Electric Generators", aCol(1), XFontStyle.Regular, conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField336a), aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyHE), aCol(3), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField381aPrimaryEnergy), aCol(4), , conPointSizeA)
                    DrawStringYBlue("(381a)", aCol(5), , conPointSizeA)
                End If
                If objData.NTPresent Then
                    DrawStringY(objData.NTDescription, aCol(1), , conPointSizeA)
                    DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField336b) & "  (336b)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyNT), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField381bPrimaryEnergy) & "  (381b)", aCol(4), , conPointSizeA)
                    DrawString("   Energy Used", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField337b) & "  (337b)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblUsedPrimaryEnergyNT), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField382bPrimaryEnergy) & "  (382b)", aCol(4), , conPointSizeA)
                End If
                If objData.NTPresent2 Then
                    DrawStringY(objData.NTDescription2, aCol(1), , conPointSizeA)
                    DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField336c) & "  (336c)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyNT2), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField381cPrimaryEnergy) & "  (381c)", aCol(4), , conPointSizeA)
                    DrawString("   Energy Used", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField337c) & "  (337c)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblUsedPrimaryEnergyNT2), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField382cPrimaryEnergy) & "  (382c)", aCol(4), , conPointSizeA)
                End If
                If objData.NTPresent3 Then
                    DrawStringY(objData.NTDescription3, aCol(1), , conPointSizeA)
                    DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField336d) & "  (336d)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyNT3), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField381dPrimaryEnergy) & "  (381d)", aCol(4), , conPointSizeA)
                    DrawString("   Energy Used", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField337d) & "  (337d)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblUsedPrimaryEnergyNT3), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField382dPrimaryEnergy) & "  (382d)", aCol(4), , conPointSizeA)
                End If
                If objData.NTPresent4 Then
                    DrawStringY(objData.NTDescription4, aCol(1), , conPointSizeA)
                    DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField336e) & "  (336e)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyNT4), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField381ePrimaryEnergy) & "  (381e)", aCol(4), , conPointSizeA)
                    DrawString("   Energy Used", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField337e) & "  (337e)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblUsedPrimaryEnergyNT4), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField382ePrimaryEnergy) & "  (382e)", aCol(4), , conPointSizeA)
                End If
                If objData.NTPresent5 Then
                    DrawStringY(objData.NTDescription5, aCol(1), , conPointSizeA)
                    DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField336f) & "  (336f)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyNT5), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField381fPrimaryEnergy) & "  (381f)", aCol(4), , conPointSizeA)
                    DrawString("   Energy Used", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField337f) & "  (337f)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblUsedPrimaryEnergyNT5), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField382fPrimaryEnergy) & "  (382f)", aCol(4), , conPointSizeA)
                End If
                If objData.NTPresent6 Then
                    DrawStringY(objData.NTDescription6, aCol(1), , conPointSizeA)
                    DrawString("   Energy Saved or Generated", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField336g) & "  (336g)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblSavedPrimaryEnergyNT6), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField381gPrimaryEnergy) & "  (381g)", aCol(4), , conPointSizeA)
                    DrawString("   Energy Used", aCol(1), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblField337g) & "  (337g)", aCol(2), , conPointSizeA)
                    DrawString(RoundSAP(objCalc.dblUsedPrimaryEnergyNT6), aCol(3), , conPointSizeA)
                    DrawStringY(RoundSAP(objCalc.dblField382gPrimaryEnergy) & "  (382g)", aCol(4), , conPointSizeA)
                End If
                NewLine()
            End If

            ' The closing totals PrimaryEnergy and PrimaryEnergyM2 are objCalc properties. They
            ' reuse the tags (383) and (384), the same tags as the CO2 total and CO2 per m² in the
            ' previous block.
            DrawStringRed("Primary Energy kWh/Year", aCol(1), XFontStyle.Bold, conPointSizeA)
            DrawStringRed(RoundSAP(objCalc.PrimaryEnergy), aCol(2), , conPointSizeA)
            DrawStringYBlue("(383)", aCol(3), , conPointSizeA)

            DrawStringRed("Primary Energy kWh/m²/Year", aCol(1), , conPointSizeA)
            DrawStringRed(RoundSAP(objCalc.PrimaryEnergyM2), aCol(2), , conPointSizeA)
            DrawStringYBlue("(384)", aCol(3), , conPointSizeA)

        End If


    End Sub

#End Region

End Class
