' Lays out a report page as rows of text, section by section: ratings, energy use and costs,
' recommended improvement measures, the home's energy-related features, and heat demand for the
' Renewable Heat Incentive. Values are read from the improvements, energy-use, banding and
' heat-demand objects passed in, and placed with the class-level column table aCol and vertical
' position intY that the drawing helpers share. Within a row, every cell but the last is written
' with DrawString and the last with DrawStringY. A local flag records whether the measures table
' already has column headings, so that later measure groups either draw their own headings or only
' a sub-heading. Option Compare Text makes every = and <> string comparison in this file ignore
' case.
Option Compare Text

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    ''' <summary>
    ''' Draws the sections in a fixed top-to-bottom order, so the order of the blocks here is their
    ''' order on the page; between sections intY only moves forward, in gaps of 10. Ratings and
    ''' measures come from objIM, energy and cost figures from objEnergyUse, feature rows from
    ''' objBanding, and RHI figures from objHeatDemand.
    ''' </summary>
    Private Sub SaveEPCDataRDSAP _
    (ByVal objData As SAP2009Data _
    , ByVal objCalc As SAP2009XMLresults _
    , ByVal objEnergyUse As SAP2009EnergyUse _
    , ByVal objBanding As SAP2009EnergyBanding _
    , ByVal objIM As SAP2009Improvements _
    , ByVal objHeatDemand As SAP2009HeatDemand)
        ' B11 becomes True as soon as any measures group has drawn the column headings, so that
        ' each later group knows whether it must draw them itself.
        Dim B11 As Boolean
        ' Holds the split note lines for walls, then roofs, then floors; each split replaces the
        ' previous contents.
        Dim strLeftMost() As String

        B11 = False

        ' The x position of the first column, read once at entry and used for element names and
        ' for the green and red note lines beneath them.
        Dim intCol1 As Integer = aCol(1)
        Dim dblStrLength As Double

        ' [Rating]
        DrawSectionHeading("Ratings")
        ' In the header row, columns 2 and 4 line up with the current and potential values of both
        ' rating rows below.
        DrawString("Current", aCol(2), Drawing.FontStyle.Bold, 8)
        DrawStringY("Potential", aCol(4), , 8)

        DrawString("Energy Efficiency Rating", aCol(1), FontStyle.Regular, 8)
        DrawString(objIM.Current_SAPrating, aCol(2), , 8)
        DrawStringY(objIM.Potential_SAPrating, aCol(4), , 8)

        DrawString("Environmental Impact (CO2) Rating", aCol(1), FontStyle.Regular, 8)
        DrawString(objIM.Current_EIrating, aCol(2), , 8)
        DrawStringY(objIM.Potential_EIrating, aCol(4), , 8)


        ' Energy use
        intY += 10
        ' Uses the same layout as the ratings block: the label in column 1, the current value in
        ' column 2 and the potential value in column 4.
        DrawSectionHeading("Estimated energy use, carbon dioxide (CO2) emissions and fuel costs of this home")

        DrawString("Current", aCol(2), Drawing.FontStyle.Bold, 8)
        DrawStringY("Potential", aCol(4), , 8)

        DrawString("Energy use", aCol(1), FontStyle.Regular, 8)
        DrawString(objEnergyUse.Current_EnergyUse, aCol(2), , 8)
        DrawStringY(objEnergyUse.Potential_EnergyUse, aCol(4), , 8)

        DrawString("Carbon dioxide emissions", aCol(1), , 8)
        DrawString(objEnergyUse.Current_CO2Emissions, aCol(2), , 8)
        DrawStringY(objEnergyUse.Potential_CO2Emissions, aCol(4), , 8)

        DrawString("Lighting", aCol(1), , 8)
        DrawString(objEnergyUse.Current_LightingCost, aCol(2), , 8)
        DrawStringY(objEnergyUse.Potential_LightingCost, aCol(4), , 8)

        DrawString("Heating", aCol(1), , 8)
        DrawString(objEnergyUse.Current_HeatingCost, aCol(2), , 8)
        DrawStringY(objEnergyUse.Potential_HeatingCost, aCol(4), , 8)

        DrawString("Hot water", aCol(1), , 8)
        DrawString(objEnergyUse.Current_HWCost, aCol(2), , 8)
        DrawStringY(objEnergyUse.Potential_HWCost, aCol(4), , 8)


        ' Adds the CostSaving of measures A to M whatever their Status, so a measure that is not
        ' listed below still counts, and the further measures N to V never do.
        dblStrLength = objIM.A_CostSaving + objIM.B_CostSaving + objIM.C_CostSaving + objIM.D_CostSaving + _
           objIM.E_CostSaving + objIM.F_CostSaving + objIM.G_CostSaving + objIM.H_CostSaving + _
           objIM.I_CostSaving + objIM.J_CostSaving + objIM.K_CostSaving + objIM.L_CostSaving + _
           objIM.M_CostSaving
        ' The rule and the total are drawn only for a total above zero; a zero or negative total
        ' leaves no trace on the page.
        If dblStrLength > 0 Then
            DrawLine()
            DrawStringY("Annual Cost Saving = " & CStr(dblStrLength), aCol(1), , 8)
        End If


        'Recommendations
        intY += 10
        DrawSectionHeading("Recommendations")

        ' "None" depends only on the two ratings being equal. The status checks below run
        ' regardless, so any measure marked s_R is still listed after it.
        If objIM.Potential_SAPrating = objIM.Current_SAPrating Then
            DrawString("None", aCol(1), FontStyle.Regular, 8)
            intY += 10
        End If

        'A
        If objIM.A_Status = s_R Or objIM.B_Status = s_R Or objIM.C_Status = s_R Or objIM.D_Status = s_R Or _
            objIM.E_Status = s_R Or objIM.F_Status = s_R Or objIM.G_Status = s_R Or objIM.H_Status = s_R Then
            B11 = True
            DrawString("Lower cost Measures", aCol(1), Drawing.FontStyle.Bold, 8)
            DrawString("Indicative", aCol(2), , 8)
            DrawString("Saving", aCol(4), , 8)
            DrawString("SAP", aCol(5), , 8)
            DrawStringY("EI", aCol(6), , 8)
            DrawString("Cost", aCol(2), , 8)
            DrawString("(£/year)", aCol(4), , 8)
            DrawString("Rating", aCol(5), , 8)
            DrawStringY("Rating", aCol(6), , 8)
            DrawLine()
            ' Each measure row puts the description in column 1, the cost in column 2, the saving
            ' in column 4, the SAP rating in column 5 and the EI rating in column 6, matching the
            ' heading columns.
            If objIM.A_Status = s_R Then
                DrawString(objIM.A_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.A_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.A_CostSaving, aCol(4), , 8)
                DrawString(objIM.A_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.A_EIrating, aCol(6), , 8)
            End If

            If objIM.B_Status = s_R Then
                DrawString(objIM.B_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.B_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.B_CostSaving, aCol(4), , 8)
                DrawString(objIM.B_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.B_EIrating, aCol(6), , 8)
            End If
            If objIM.C_Status = s_R Then
                DrawString(objIM.C_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.C_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.C_CostSaving, aCol(4), , 8)
                DrawString(objIM.C_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.C_EIrating, aCol(6), , 8)
            End If

            If objIM.D_Status = s_R Then
                DrawString(objIM.D_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.D_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.D_CostSaving, aCol(4), , 8)
                DrawString(objIM.D_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.D_EIrating, aCol(6), , 8)
            End If
            If objIM.E_Status = s_R Then
                DrawString(objIM.E_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.E_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.E_CostSaving, aCol(4), , 8)
                DrawString(objIM.E_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.E_EIrating, aCol(6), , 8)
            End If
            If objIM.F_Status = s_R Then
                DrawString(objIM.F_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.F_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.F_CostSaving, aCol(4), , 8)
                DrawString(objIM.F_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.F_EIrating, aCol(6), , 8)
            End If
            If objIM.G_Status = s_R Then
                DrawString(objIM.G_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.G_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.G_CostSaving, aCol(4), , 8)
                DrawString(objIM.G_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.G_EIrating, aCol(6), , 8)
            End If
            If objIM.H_Status = s_R Then
                DrawString(objIM.H_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.H_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.H_CostSaving, aCol(4), , 8)
                DrawString(objIM.H_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.H_EIrating, aCol(6), , 8)
            End If
        End If

        'I to M
        If objIM.I_Status = s_R Or objIM.J_Status = s_R Or objIM.K_Status = s_R Or objIM.L_Status = s_R Or objIM.M_Status = s_R Then
            ' When A to H drew nothing, this group supplies the full column headings under the
            ' label "Higher cost Measures". Otherwise it adds only that label, between two rules,
            ' beneath the headings already drawn.
            If Not B11 Then
                B11 = True
                DrawString("Higher cost Measures", aCol(1), Drawing.FontStyle.Bold, 8)
                DrawString("Indicative", aCol(2), , 8)
                DrawString("Saving", aCol(4), , 8)
                DrawString("SAP", aCol(5), , 8)
                DrawStringY("EI", aCol(6), , 8)
                DrawString("Cost", aCol(2), , 8)
                DrawString("(£/year)", aCol(4), , 8)
                DrawString("Rating", aCol(5), , 8)
                DrawStringY("Rating", aCol(6), , 8)
                DrawLine()
            Else
                DrawLine()
                DrawStringY("Higher cost Measures", aCol(1), Drawing.FontStyle.Bold, 8)
                DrawLine()
            End If
            ' The higher-cost rows use the same five columns as the lower-cost rows, so both
            ' groups share one set of headings.
            If objIM.I_Status = s_R Then
                DrawString(objIM.I_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.I_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.I_CostSaving, aCol(4), , 8)
                DrawString(objIM.I_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.I_EIrating, aCol(6), , 8)
            End If

            If objIM.J_Status = s_R Then
                DrawString(objIM.J_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.J_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.J_CostSaving, aCol(4), , 8)
                DrawString(objIM.J_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.J_EIrating, aCol(6), , 8)
            End If
            If objIM.K_Status = s_R Then
                DrawString(objIM.K_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.K_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.K_CostSaving, aCol(4), , 8)
                DrawString(objIM.K_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.K_EIrating, aCol(6), , 8)
            End If

            If objIM.L_Status = s_R Then
                DrawString(objIM.L_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.L_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.L_CostSaving, aCol(4), , 8)
                DrawString(objIM.L_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.L_EIrating, aCol(6), , 8)
            End If
            If objIM.M_Status = s_R Then
                DrawString(objIM.M_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.M_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.M_CostSaving, aCol(4), , 8)
                DrawString(objIM.M_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.M_EIrating, aCol(6), , 8)
            End If

        End If
        ' The potential ratings summary appears only when the potential rating is greater than the
        ' current one. Its values sit in columns 5 and 6, under the SAP and EI rating headings of
        ' the measures table.
        If objIM.Potential_SAPrating > objIM.Current_SAPrating Then
            DrawLine()
            DrawString("Potential SAP Rating", aCol(1), , 8)
            DrawStringY(objIM.Potential_SAPrating, aCol(5), , 8)
            DrawString("Potential EI Rating", aCol(1), , 8)
            DrawStringY(objIM.Potential_EIrating, aCol(6), , 8)
        End If

        'Further measures
        If objIM.Enhanced_SAPrating > objIM.Potential_SAPrating Then
            NewLine()
            DrawSectionHeading("Further measures to achieve even higher standards")
            ' Column headings are drawn here only if neither earlier group drew them; otherwise
            ' rows N to V reuse the headings above, now placed under a new section heading.
            If Not B11 Then
                B11 = True
                DrawString("Further cost Measures", aCol(1), Drawing.FontStyle.Bold, 8)
                DrawString("Indicative", aCol(2), , 8)
                DrawString("Saving", aCol(4), , 8)
                DrawString("SAP", aCol(5), , 8)
                DrawStringY("EI", aCol(6), , 8)
                DrawString("Cost", aCol(2), , 8)
                DrawString("(£/year)", aCol(4), , 8)
                DrawString("Rating", aCol(5), , 8)
                DrawStringY("Rating", aCol(6), , 8)
                DrawLine()

            End If
            ' Each of N to V is tested on its own. If none has status s_R, the section still shows
            ' its heading, the rules and the enhanced ratings, with no measure rows.
            If objIM.N_Status = s_R Then
                DrawString(objIM.N_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.N_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.N_CostSaving, aCol(4), , 8)
                DrawString(objIM.N_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.N_EIrating, aCol(6), , 8)
            End If

            If objIM.O_Status = s_R Then
                DrawString(objIM.O_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.O_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.O_CostSaving, aCol(4), , 8)
                DrawString(objIM.O_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.O_EIrating, aCol(6), , 8)
            End If
            If objIM.P_Status = s_R Then
                DrawString(objIM.P_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.P_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.P_CostSaving, aCol(4), , 8)
                DrawString(objIM.P_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.P_EIrating, aCol(6), , 8)
            End If
            If objIM.Q_Status = s_R Then
                DrawString(objIM.Q_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.Q_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.Q_CostSaving, aCol(4), , 8)
                DrawString(objIM.Q_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.Q_EIrating, aCol(6), , 8)
            End If
            If objIM.R_Status = s_R Then
                DrawString(objIM.R_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.R_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.R_CostSaving, aCol(4), , 8)
                DrawString(objIM.R_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.R_EIrating, aCol(6), , 8)
            End If
            If objIM.S_Status = s_R Then
                DrawString(objIM.S_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.S_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.S_CostSaving, aCol(4), , 8)
                DrawString(objIM.S_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.S_EIrating, aCol(6), , 8)
            End If
            If objIM.T_Status = s_R Then
                DrawString(objIM.T_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.T_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.T_CostSaving, aCol(4), , 8)
                DrawString(objIM.T_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.T_EIrating, aCol(6), , 8)
            End If
            If objIM.U_Status = s_R Then
                DrawString(objIM.U_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.U_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.U_CostSaving, aCol(4), , 8)
                DrawString(objIM.U_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.U_EIrating, aCol(6), , 8)
            End If
            If objIM.V_Status = s_R Then
                DrawString(objIM.V_Measure, aCol(1), FontStyle.Regular, 8)
                DrawString(objIM.V_IndicativeCost, aCol(2), , 8)
                DrawString(objIM.V_CostSaving, aCol(4), , 8)
                DrawString(objIM.V_SAPrating, aCol(5), , 8)
                DrawStringY(objIM.V_EIrating, aCol(6), , 8)
            End If
            ' The enhanced values go in columns 5 and 6, the same places the potential ratings use
            ' above.
            DrawLine()
            DrawString("Enhanced SAP Rating", aCol(1), , 8)
            DrawStringY(objIM.Enhanced_SAPrating, aCol(5), , 8)
            DrawString("Enhanced EI Rating", aCol(1), , 8)
            DrawStringY(objIM.Enhanced_EIrating, aCol(6), , 8)
        End If
        ' Energy Performance

        intY += 10
        ' In the features table, the element goes in column 1, the description in column 2, the
        ' energy rating in column 8 and the environmental rating in column 9.
        DrawSectionHeading("Summary of this home's energy performance related features")

        DrawString("Element", aCol(1), Drawing.FontStyle.Bold, 8)
        DrawString("Description", aCol(2), , 8)
        DrawString("Energy", aCol(8), , 8)
        DrawStringY("Environmental", aCol(9), , 8)
        DrawLine()

        ' The underlined heading is taken from element 0 alone, so RdWallsElement must hold at
        ' least one entry. Its length sets the loop count, so the name, description and both
        ' rating arrays must be at least as long.
        DrawStringY(objBanding.RdWallsElement(0), aCol(1), FontStyle.Underline, 8)
        For i As Integer = 0 To objBanding.RdWallsElement.Length - 1
            DrawStringNavy(objBanding._RdWallsName(i), intCol1, FontStyle.Regular, 8)
            DrawString(objBanding.RdWallsDescription(i), aCol(2), , 8)
            ' A cost rating of zero or less replaces both ratings with dashes; the CO2 rating is
            ' never tested on its own.
            If objBanding.RdWallsCostRating(i) > 0 Then
                DrawString(CStr(objBanding.RdWallsCostRating(i)), aCol(8), , 8)
                DrawStringY(CStr(objBanding.RdWallsCO2Rating(i)), aCol(9), , 8)
            Else
                DrawString("-", aCol(8), , 8)
                DrawStringY("-", aCol(9), , 8)
            End If
        Next i
        ' The green total-area line is added only when the wall notes contain "Area Too Small".
        If Contains(objBanding._RdWallsInfo, "Area Too Small") Then
            DrawStringYGreen("Total Wall Area = " & CStr(objBanding._RdTotalWallsArea) & "m²", intCol1, , 8)
        End If
        ' When a String is compared with Nothing, Nothing counts as "", so this skips both a
        ' missing and an empty note. Left drops the last character, which assumes the notes end in
        ' a separator: "a|b|" becomes "a|b" and prints two red lines, "a" and "b". The trimmed
        ' text is written back to objBanding, so drawing the same object twice cuts one more
        ' character.
        If objBanding._RdWallsInfo <> Nothing Then
            objBanding._RdWallsInfo = Left(objBanding._RdWallsInfo, Len(objBanding._RdWallsInfo) - 1)
            strLeftMost = objBanding._RdWallsInfo.Split(Chr(124)) 'pipe 
            For Each S2 As String In strLeftMost
                DrawStringYRed(S2, intCol1, , 8)
            Next
        End If

        ' This rule closes the walls block.
        DrawLine()

        'roofs

        DrawStringY(objBanding.RdRoofElement(0), aCol(1), FontStyle.Underline, 8)
        For i As Integer = 0 To objBanding.RdRoofElement.Length - 1
            DrawStringNavy(objBanding._RdRoofName(i), intCol1, FontStyle.Regular, 8)
            DrawString(objBanding.RdRoofDescription(i), aCol(2), , 8)
            If objBanding.RdRoofCostRating(i) > 0 Then
                DrawString(CStr(objBanding.RdRoofCostRating(i)), aCol(8), , 8)
                DrawStringY(CStr(objBanding.RdRoofCO2Rating(i)), aCol(9), , 8)
            Else
                DrawString("-", aCol(8), , 8)
                DrawStringY("-", aCol(9), , 8)
            End If
        Next i
        If Contains(objBanding._RdRoofInfo, "Area Too Small") Then
            DrawStringYGreen("Total Roof Area = " & CStr(objBanding._RdTotalRoofArea) & "m²", intCol1, , 8)
        End If

        ' Uses the same trim and split as the wall notes, and likewise writes the shortened text
        ' back into objBanding._RdRoofInfo.
        If objBanding._RdRoofInfo <> Nothing Then
            objBanding._RdRoofInfo = Left(objBanding._RdRoofInfo, Len(objBanding._RdRoofInfo) - 1)
            strLeftMost = objBanding._RdRoofInfo.Split(Chr(124)) 'pipe
            For Each S3 As String In strLeftMost
                DrawStringYRed(S3, intCol1, , 8)
            Next
        End If

        DrawLine()

        'floors
        If Not IsNull(objBanding.RdFloorDescription) Then
            DrawStringY(objBanding.RdFloorElement(0), aCol(1), FontStyle.Underline, 8)
            For i As Integer = 0 To objBanding.RdFloorElement.Length - 1
                DrawStringNavy(objBanding._RdFloorName(i), intCol1, FontStyle.Regular, 8)
                DrawString(objBanding.RdFloorDescription(i), aCol(2), , 8)
                If objBanding.RdFloorCostRating(i) > 0 Then
                    DrawString(CStr(objBanding.RdFloorCostRating(i)), aCol(8), , 8)
                    DrawStringY(CStr(objBanding.RdFloorCO2Rating(i)), aCol(9), , 8)
                Else
                    DrawString("-", aCol(8), , 8)
                    DrawStringY("-", aCol(9), , 8)
                End If
            Next i

            If Contains(objBanding._RdFloorInfo, "Area Too Small") Then
                DrawStringYGreen("Total Floor Area = " & CStr(objBanding._RdTotalFloorArea) & "m²", intCol1, , 8)
            End If

            ' Trims, splits and writes back the floor notes in the same way as the wall and roof
            ' notes.
            If objBanding._RdFloorInfo <> Nothing Then
                objBanding._RdFloorInfo = Left(objBanding._RdFloorInfo, Len(objBanding._RdFloorInfo) - 1)
                strLeftMost = objBanding._RdFloorInfo.Split(Chr(124)) 'pipe
                For Each S4 As String In strLeftMost
                    DrawStringYRed(S4, intCol1, , 8)
                Next
            End If
            DrawLine()
        End If

        'Windows
        DrawString(objBanding.WindowsElement, aCol(1), , 8)
        DrawString(objBanding.WindowsDescription, aCol(2), , 8)
        DrawString(objBanding.WindowsCostRating, aCol(8), , 8)
        DrawStringY(objBanding.WindowsCO2Rating, aCol(9), , 8)
        DrawLine()

        'MainHeating
        DrawString(objBanding.MHElement, aCol(1), , 8)
        DrawString(objBanding.MHDescription, aCol(2), , 8)
        DrawString(objBanding.MHCostRating, aCol(8), , 8)
        DrawStringY(objBanding.MHCO2Rating, aCol(9), , 8)

        ' A second heating system gets its own row only when MHElement2 is neither Nothing nor
        ' empty. That row leaves column 1 blank, so it reads as part of the main heating element.
        If objBanding.MHElement2 <> Nothing Then
            DrawString(objBanding.MHDescription2, aCol(2), , 8)
            DrawString(objBanding.MHCostRating2, aCol(8), , 8)
            DrawStringY(objBanding.MHCO2Rating2, aCol(9), , 8)
        End If

        DrawLine()

        'MainHeatingControls
        DrawString(objBanding.MHControlsElement, aCol(1), , 8)
        DrawString(objBanding.MHControlsDescription, aCol(2), , 8)

        ' Uses the same rule as the wall rows: a cost rating of zero or less shows dashes for both
        ' ratings.
        If objBanding.MHControlsCostRating > 0 Then
            DrawString(objBanding.MHControlsCostRating, aCol(8), , 8)
            DrawStringY(objBanding.MHControlsCO2Rating, aCol(9), , 8)
        Else
            DrawString("-", aCol(8), , 8)
            DrawStringY("-", aCol(9), , 8)
        End If

        ' The second controls row needs all three conditions: a non-empty second element, a
        ' description other than the hot-water-only text, and a description that differs from the
        ' first one. Option Compare Text makes both text tests ignore case, so "NOT RELEVANT
        ' (SUPPLIES DHW ONLY)" also suppresses the row.
        If objBanding.MHControlsElement2 <> Nothing And _
        objBanding.MHControlsDescription2 <> "Not relevant (supplies DHW only)" And _
        objBanding.MHControlsDescription2 <> objBanding.MHControlsDescription Then
            DrawString(objBanding.MHControlsDescription2, aCol(2), , 8)
            If objBanding.MHControlsCostRating2 > 0 Then
                DrawString(objBanding.MHControlsCostRating2, aCol(8), , 8)
                DrawStringY(objBanding.MHControlsCO2Rating2, aCol(9), , 8)
            Else
                DrawString("-", aCol(8), , 8)
                DrawStringY("-", aCol(9), , 8)
            End If
        End If
        DrawLine()


        'SecondaryHeating
        DrawString(objBanding.SHElement, aCol(1), , 8)
        DrawString(objBanding.SHDescription, aCol(2), , 8)
        DrawString("-", aCol(8), , 8)
        DrawStringY("-", aCol(9), , 8)
        DrawLine()

        'HotWater
        DrawString(objBanding.HWElement, aCol(1), , 8)
        DrawString(objBanding.HWDescription, aCol(2), , 8)
        DrawString(objBanding.HWCostRating, aCol(8), , 8)
        DrawStringY(objBanding.HWCO2Rating, aCol(9), , 8)
        DrawLine()

        'Lighting
        DrawString(objBanding.LightingElement, aCol(1), , 8)
        DrawString(objBanding.LightingDescription, aCol(2), , 8)
        DrawString(objBanding.LightingCostRating, aCol(8), , 8)
        DrawStringY(objBanding.LightingCO2Rating, aCol(9), , 8)


        DrawLine()

        ' The current ratings are placed in columns 8 and 9, under the Energy and Environmental
        ' headings, not in columns 5 and 6 where the potential and enhanced ratings go.
        DrawString("Current SAP Rating", aCol(1), , 8)
        DrawStringY(objIM.Current_SAPrating, aCol(8), , 8)

        DrawString("Current EI Rating", aCol(1), , 8)
        DrawStringY(objIM.Current_EIrating, aCol(9), , 8)

        'RHI
        intY = intY + 10
        DrawSectionHeading("Renewable Heat Incentive")

        ' In this heading row, column 2 takes its label from SAP_SYSTEM_EXISTING. Columns 4, 6 and
        ' 8 hold two-line headings, completed on the next row.
        DrawString("Heat demand for RHI", aCol(1), Drawing.FontStyle.Bold, 8)
        DrawString(SAP_SYSTEM_EXISTING, aCol(2), , 8)
        DrawString("Impact of Loft", aCol(4), , 8)
        DrawString("Impact of Cavity", aCol(6), , 8)
        DrawStringY("Impact of Solid", aCol(8), , 8)

        DrawString("Insulation", aCol(4), , 8)
        DrawString("Wall Insulation", aCol(6), , 8)
        DrawStringY("Wall Insulation", aCol(8), , 8)

        DrawLine()

        DrawString("Space heating (kWh per year)", aCol(1), FontStyle.Regular, 8)

        ' The space heating row gives the current demand in column 2 and the loft-only,
        ' cavity-only and solid-wall-only figures in columns 4, 6 and 8, under their insulation
        ' headings.
        DrawString(objHeatDemand.RHISpaceHeating, aCol(2), , 8)

        DrawString(objHeatDemand.RHISpaceHeating_LoftOnly, aCol(4), , 8)
        DrawString(objHeatDemand.RHISpaceHeating_CavityOnly, aCol(6), , 8)
        DrawStringY(objHeatDemand.RHISpaceHeating_SolidOnly, aCol(8), , 8)

        ' Water heating has a value only in column 2, and its DrawStringY ends the last row of the
        ' report.
        DrawString("Water heating (kWh per year)", aCol(1), , 8)
        DrawStringY(objHeatDemand.RHIWaterHeating, aCol(2), , 8)

    End Sub

End Class
