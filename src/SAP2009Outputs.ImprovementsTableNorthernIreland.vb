' Draws the energy-improvement measures table onto the PDF output as rows of text placed at column
' positions from aCol, moving down the page through the shared vertical cursor intY. It reads
' every value from one SAP2009Improvements object and computes nothing itself. Measures fall into
' three headed groups: eight low-cost (A to H), ten higher-cost (A3 to M) and nine further-cost (N
' to V). Current, potential and enhanced SAP/EI ratings appear before the first group, after the
' second and after the third. The vertical layout depends on the order of the calls, because intY
' is stepped explicitly between rows and also relies on how DrawStringY leaves it. Option Compare
' Text makes every string comparison in the file, including the status checks, ignore case.
Option Compare Text

Imports NLog
Imports System
Imports System.Math
Imports System.Xml.Schema
Imports System.Xml.XPath
Imports PdfSharp.Drawing


Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

#Region "Save Improvements"


    ''' <summary>
    ''' Draws the whole table in one pass, starting from the current intY. The aCol array must hold
    ''' positions up to index 9, since the columns used are 1 (measure), 2 (status), 5 (cost), 7
    ''' (saving), 8 (SAP change) and 9 (EI change). Nothing here checks the remaining page space, so
    ''' the caller must make sure the table fits.
    ''' </summary>
    Private Sub SaveImprovementsRDSAPNI(ByVal objData As SAP2009Data, ByVal objCalc As SAP2009XMLresults, _
                                               ByVal objIM As SAP2009Improvements)

        ' Leaves a 10-unit gap above the two-line column header.
        intY += 10
        DrawString("Measure", aCol(1), XFontStyle.Bold, 8, False)
        DrawString("Status", aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString("Indicative", aCol(5), CType(-1, XFontStyle), 8, False)
        DrawString("Saving", aCol(7), CType(-1, XFontStyle), 8, False)
        DrawString("SAP", aCol(8), CType(-1, XFontStyle), 8, False)
        ' Only the last cell of each header line uses DrawStringY. The second header line is drawn
        ' with no explicit intY step, so its move to a new line depends on what DrawStringY does
        ' with intY.
        DrawStringY("EI", aCol(9), CType(-1, XFontStyle), 8, False)
        ' The second header line reuses columns 5, 7, 8 and 9, so the labels stack in pairs:
        ' "Indicative" over "Cost", "Saving" over "(£/year)", "SAP" over "Change" and "EI" over
        ' "Change".
        DrawString("Cost", aCol(5), CType(-1, XFontStyle), 8, False)
        DrawString("(£/year)", aCol(7), CType(-1, XFontStyle), 8, False)
        DrawString("Change", aCol(8), CType(-1, XFontStyle), 8, False)
        DrawStringY("Change", aCol(9), CType(-1, XFontStyle), 8, False)
        DrawLine()
        ' Ratings are converted with CStr, which formats numbers using the current culture. The
        ' same numbers can therefore render differently on machines with different regional
        ' settings.
        DrawStringC2("Current SAP Rating", CStr(objIM.Current_SAPrating), Nothing)
        DrawStringC2("Current EI Rating", CStr(objIM.Current_EIrating), Nothing)
        DrawLine()
        intY += 10
        DrawSectionHeading("Low Cost Measures")

        'A
        DrawString("A. Increase Loft Insulation to 270mm", aCol(1), XFontStyle.Regular, 8, False)
        ' The status text is drawn for every measure in the table, whether or not the figures that
        ' follow are shown.
        DrawString(objIM.A_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        ' Under Option Compare Text this equality ignores case. Any status that is not equal to
        ' s_R, including an empty one, leaves the cost, saving and change columns blank for that
        ' row.
        If objIM.A_Status = s_R Then
            DrawString(objIM.A_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            ' The saving and both change values pass through CStr, while IndicativeCost is handed
            ' to DrawString as it stands.
            DrawString(CStr(objIM.A_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.A_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.A_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If
        ' Steps down one 10-unit line after the A row, to the position where its optional affects
        ' note is drawn.
        intY += 10
        ' In VB, comparing a String with Nothing using <> treats Nothing as an empty string. Both
        ' Nothing and "" therefore skip the note. The five leading spaces indent the note under
        ' the measure name.
        If objIM.A_Affects <> Nothing Then
            DrawStringY("     " & objIM.A_Affects, aCol(1), XFontStyle.Regular, 8, False)
        End If

        'B
        DrawString("B. Install Cavity Wall Insulation", aCol(1), XFontStyle.Regular, 8, False)
        ' The B label above has no intY step of its own. When A_Affects is empty, B lands one step
        ' below A. Otherwise it lands wherever DrawStringY left intY after the note.
        DrawString(objIM.B_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.B_Status = s_R Then
            DrawString(objIM.B_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.B_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.B_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.B_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If
        intY += 10
        ' B is the second and last low-cost measure that can carry an affects line. The same
        ' check-and-indent pattern is used only for A, B, A3, W and Q.
        If objIM.B_Affects <> Nothing Then
            DrawStringY("     " & objIM.B_Affects, aCol(1), XFontStyle.Regular, 8, False)
        End If

        'C
        DrawString("C. Install/Increase Hot Water Cylinder Insulation", aCol(1), XFontStyle.Regular, 8, False)
        ' C has no affects line and no trailing step, so the step at the start of D is what
        ' separates the two rows.
        DrawString(objIM.C_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.C_Status = s_R Then
            DrawString(objIM.C_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.C_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.C_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.C_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        'D
        intY += 10
        ' From D to H, each row is a single line preceded by its own 10-unit step. Reordering
        ' these blocks without moving their steps would make rows overlap.
        DrawString("D. Draughtproof Single Glazed Windows", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.D_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.D_Status = s_R Then
            DrawString(objIM.D_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.D_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.D_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.D_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        'E
        intY += 10
        DrawString("E. Low energy lighting for all fixed outlets", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.E_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.E_Status = s_R Then
            DrawString(objIM.E_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.E_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.E_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.E_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        'F
        intY += 10
        DrawString("F. Install Hot Water Cylinder Thermostat", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.F_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.F_Status = s_R Then
            DrawString(objIM.F_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.F_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.F_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.F_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        'G
        intY += 10
        ' G and H read separate fields on objIM. Both rows are always drawn, and each shows
        ' figures only when its own status matches.
        DrawString("G. Upgrade Heating Controls (For Wet System)", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.G_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.G_Status = s_R Then
            DrawString(objIM.G_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.G_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.G_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.G_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        'H
        intY += 10
        DrawString("H. Upgrade Heating Controls (For Warm Air System)", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.H_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.H_Status = s_R Then
            DrawString(objIM.H_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.H_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.H_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.H_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If
        ' This step ends the H row. The next step adds a blank line, so the "Higher Cost Measures"
        ' heading sits 20 units below H.
        intY += 10

        intY += 10
        DrawSectionHeading("Higher Cost Measures")

        'A3
        DrawString("A3. Roof Room Insulation", aCol(1), XFontStyle.Regular, 8, False)
        ' Like B, the A3 row is drawn without a preceding step, directly on the line the previous
        ' block left.
        DrawString(objIM.A3_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.A3_Status = s_R Then
            DrawString(objIM.A3_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.A3_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.A3_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.A3_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If
        intY += 10
        ' A3's optional note follows the same Nothing-or-empty rule as A and B.
        If objIM.A3_Affects <> Nothing Then
            DrawStringY("     " & objIM.A3_Affects, aCol(1), XFontStyle.Regular, 8, False)
        End If

        ' W has no marker comment, unlike its neighbours, but it follows the same pattern and
        ' starts right after A3's affects block.
        DrawString("W. Floor Insulation", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.W_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.W_Status = s_R Then
            DrawString(objIM.W_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.W_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.W_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.W_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If
        intY += 10
        ' If W_Affects is empty, X will sit one step below W. If it is not, X's position depends
        ' on DrawStringY.
        If objIM.W_Affects <> Nothing Then
            DrawStringY("     " & objIM.W_Affects, aCol(1), XFontStyle.Regular, 8, False)
        End If

        'X
        DrawString("X. High Performance External Doors", aCol(1), XFontStyle.Regular, 8, False)
        ' X is drawn on the line left after W's affects handling, with no extra step.
        DrawString(objIM.X_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.X_Status = s_R Then
            DrawString(objIM.X_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.X_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.X_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.X_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        'Y
        intY += 10
        DrawString("Y. Waste Water Heat Recovery", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.Y_Status, aCol(2), CType(-1, XFontStyle), 8, False)

        If objIM.Y_Status = s_R Then
            DrawString(objIM.Y_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.Y_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.Y_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.Y_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        'I
        intY += 10
        DrawString("I. Replace Boiler with Band A Condensing Boiler", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.I_Status, aCol(2), CType(-1, XFontStyle), 8, False)

        If objIM.I_Status = s_R Then
            DrawString(objIM.I_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.I_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.I_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.I_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        'T2
        intY += 10
        DrawString("T2. Flue Gas Heat Recovery", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.T2_Status, aCol(2), CType(-1, XFontStyle), 8, False)

        ' T2 is a separate measure from T in the further-cost group. Each reads its own T2_ or T_
        ' fields.
        If objIM.T2_Status = s_R Then
            DrawString(objIM.T2_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.T2_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.T2_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.T2_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        'J
        intY += 10
        DrawString("J. Replace Solid Fuel Boiler with Biomass Boiler", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.J_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        ' J's figures follow the same status gate as every other measure.
        If objIM.J_Status = s_R Then
            DrawString(objIM.J_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.J_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.J_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.J_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        'K
        intY += 10
        DrawString("K. Replace Solid Fuel Heating with Biomass Stove", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.K_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        ' K's figures are gated by K_Status, but the continuation text below is not.
        If objIM.K_Status = s_R Then
            DrawString(objIM.K_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.K_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.K_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.K_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If
        intY += 10
        ' "with Boiler" is fixed text completing K's label on a second line. It is drawn even when
        ' K_Status does not match and no figures appear.
        DrawStringY("     with Boiler", aCol(1), XFontStyle.Regular, 8, False)


        'L
        DrawString("L. Replacement Fan Assisted Storage Heaters", aCol(1), XFontStyle.Regular, 8, False)
        ' L starts without an intY step, relying on where DrawStringY left the cursor after K's
        ' continuation line.
        DrawString(objIM.L_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.L_Status = s_R Then
            DrawString(objIM.L_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.L_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.L_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.L_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        'M
        intY += 10
        ' M is the last higher-cost measure before the potential ratings.
        DrawString("M. Replacement Warm Air Unit", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.M_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.M_Status = s_R Then
            DrawString(objIM.M_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.M_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.M_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.M_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If
        ' This step closes the M row before the rule line. The potential ratings are read straight
        ' from objIM and are not summed from the rows above.
        intY += 10
        DrawLine()
        ' Placing these ratings between the higher-cost and further-cost groups is what visually
        ' ties them to the measures above.
        DrawStringC2("Potential SAP Rating", CStr(objIM.Potential_SAPrating), Nothing)
        DrawStringC2("Potential EI Rating", CStr(objIM.Potential_EIrating), Nothing)
        DrawLine()
        intY += 10
        ' Opens the third group. The heading is drawn 10 units below the rule that closes the
        ' potential-rating block.
        DrawSectionHeading("Further Cost Measures")

        'N
        DrawString("N. Solar water heating", aCol(1), XFontStyle.Regular, 8, False)
        ' N is drawn immediately under the heading with no step of its own.
        DrawString(objIM.N_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.N_Status = s_R Then
            DrawString(objIM.N_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.N_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.N_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.N_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        'O
        intY += 10
        ' O's label is split across two lines. The first half is drawn here, and the rest follows
        ' as fixed text after the figures.
        DrawString("O. Replace Single Glazed Windows with", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.O_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.O_Status = s_R Then
            DrawString(objIM.O_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.O_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.O_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.O_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If
        intY += 10
        ' This fixed continuation line is drawn whatever O_Status is, with the same five-space
        ' indent used for affects notes.
        DrawStringY("     Low-E Double Glazing", aCol(1), XFontStyle.Regular, 8, False)

        'P
        DrawString("P. Secondary Glazing to Single Glazed Windows", aCol(1), XFontStyle.Regular, 8, False)
        ' P follows O's continuation line without its own step.
        DrawString(objIM.P_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.P_Status = s_R Then
            DrawString(objIM.P_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.P_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.P_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.P_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        'Q
        intY += 10
        DrawString("Q. Add 50mm Internal or External Wall Insulation", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.Q_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        ' Q is the only further-cost measure whose figures are followed by an optional affects
        ' note.
        If objIM.Q_Status = s_R Then
            DrawString(objIM.Q_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.Q_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.Q_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.Q_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        intY += 10
        ' The same <> Nothing check as the earlier notes applies here, so an empty Q_Affects adds
        ' no line.
        If objIM.Q_Affects <> Nothing Then
            DrawStringY("     " & objIM.Q_Affects, aCol(1), XFontStyle.Regular, 8, False)
        End If

        'R
        DrawString("R. Replace Oil Warm Air Unit with", aCol(1), XFontStyle.Regular, 8, False)
        ' R is drawn directly after Q's affects handling. Its label, like O's, continues on a
        ' fixed second line.
        DrawString(objIM.R_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.R_Status = s_R Then
            DrawString(objIM.R_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.R_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.R_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.R_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If
        intY += 10
        ' This is the second half of R's label. It is drawn regardless of R_Status.
        DrawStringY("     Band A Oil Condensing Boiler", aCol(1), XFontStyle.Regular, 8, False)

        'S
        DrawString("S. Replace Gas Room Heaters with", aCol(1), XFontStyle.Regular, 8, False)
        ' S follows the same two-line label pattern as O and R.
        DrawString(objIM.S_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.S_Status = s_R Then
            DrawString(objIM.S_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.S_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.S_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.S_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If
        intY += 10
        ' The second half of S's label is unconditional, like those of K, O and R.
        DrawStringY("     Band A Gas Condensing Boiler", aCol(1), XFontStyle.Regular, 8, False)

        'T
        DrawString("T. Replace Heating with Band A Condensing Boiler", aCol(1), XFontStyle.Regular, 8, False)
        ' T is a single-line row that starts right after S's continuation line.
        DrawString(objIM.T_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.T_Status = s_R Then
            DrawString(objIM.T_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.T_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.T_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.T_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        'U
        intY += 10
        DrawString("U. Solar photovoltaic panels, 2.5 kWp", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.U_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        ' U's figures are shown only when U_Status matches s_R.
        If objIM.U_Status = s_R Then
            DrawString(objIM.U_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.U_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.U_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.U_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        'V
        intY += 10
        DrawString("V. Wind turbine", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.V_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        ' V is the last measure. Its figures follow the same gate as all the others.
        If objIM.V_Status = s_R Then
            DrawString(objIM.V_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.V_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.V_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.V_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        ' Closes the V row before the final rule and the enhanced ratings.
        intY += 10
        DrawLine()
        ' The enhanced ratings come from objIM like the current and potential ones. CStr applies
        ' the same culture-dependent formatting as elsewhere.
        DrawStringC2("Enhanced SAP Rating", CStr(objIM.Enhanced_SAPrating), Nothing)
        DrawStringC2("Enhanced EI Rating", CStr(objIM.Enhanced_EIrating), Nothing)
        ' The method ends on this rule line and leaves intY wherever the last drawing calls placed
        ' it, so any caller drawing further content continues from that position.
        DrawLine()

    End Sub

#End Region

End Class
