' Lays out a table of improvement measures in the PDF report. It draws a two-row column header,
' the current SAP and EI ratings, 28 fixed rows under "Recommended Measures", the potential
' ratings, and 5 fixed rows under "Alternative Measures". Each row prints a hard-coded label and
' the Status property with the matching letter prefix from the improvements object. It adds the
' indicative cost, yearly saving, SAP change and EI change only when that status equals the marker
' for its section: s_R above, s_Alt below. No call passes a y coordinate, so placement depends on
' the order of calls and on the intY field this method advances between them. Option Compare Text
' makes the status tests in this file ignore letter case.
Option Compare Text

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations
#Region " Declarations "
#Region " Output SAP Report Improvements "

    ''' <summary>
    ''' Every measure follows the same shape: a label call, a status call, a guarded group of four
    ''' figure calls, an intY += 10 step, and sometimes an indented extra line. Only columns 1, 2,
    ''' 5, 7, 8 and 9 of aCol are used here. Columns 3, 4 and 6 are never referenced, so changing
    ''' their positions does not move anything in this table.
    ''' </summary>
    Private Sub SaveImprovementsRDSAP(ByVal objData As SAP2009Calculations.SAP2009Data, ByVal objCalc As SAP2009Calculations.SAP2009XMLresults, ByVal objIM As SAP2009Calculations.SAP2009Improvements)

        ' Opens a gap above the header. The header is built from two groups of label calls, each
        ' group ending with a DrawStringY call.
        intY += 10
        ' Labels pair up by column: "Indicative" and "Cost" at aCol(5), "Saving" and "(£/year)" at
        ' aCol(7), "SAP" and "Change" at aCol(8), and "EI" and "Change" at aCol(9). "Measure" and
        ' the measure names pass a named style. Every other cell in this method passes -1 cast to
        ' XFontStyle, and the handling of that value is left to DrawString.
        Me.DrawString("Measure", aCol(1), PdfSharp.Drawing.XFontStyle.Bold, 8, False)
        Me.DrawString("Status", aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        Me.DrawString("Indicative", aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        Me.DrawString("Saving", aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        Me.DrawString("SAP", aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        ' DrawStringY ends the first group of six header calls, and the second group of four below
        ' ends the same way. Every indented continuation or Affects line in the method is drawn
        ' with DrawStringY too.
        Me.DrawStringY("EI", aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        Me.DrawString("Cost", aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        Me.DrawString("(£/year)", aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        Me.DrawString("Change", aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        Me.DrawStringY("Change", aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        ' The rule separates the header labels from the rating lines that follow.
        Me.DrawLine()

        ' DrawStringC2 receives a caption and a text value. The ratings are turned into text with
        ' CStr, and all four rating lines in this method pass Nothing as the third argument.
        Me.DrawStringC2("Current SAP Rating", CStr(objIM.Current_SAPrating), Nothing)
        Me.DrawStringC2("Current EI Rating", CStr(objIM.Current_EIrating), Nothing)
        Me.DrawLine()

        intY += 10
        ' In this section the figures appear only when a row's status equals s_R. Any other status
        ' value is still printed in the Status column, and the four figure cells are left empty.
        Me.DrawSectionHeading("Recommended Measures")

        ' Example: if A_Status equals s_R, the row shows the label, the status, A_IndicativeCost,
        ' and CStr of the saving, SAP change and EI change. A_IndicativeCost is passed as it is,
        ' without CStr. For any other status, only the label and status are drawn, but the row
        ' still takes the same vertical step.
        Me.DrawString("A. Increase Loft Insulation to 270mm", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.A_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.A_Status = s_R Then
            Me.DrawString(objIM.A_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.A_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.A_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.A_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        ' This step runs whether or not the figures were drawn, so every measure keeps a row of
        ' fixed height. The optional Affects line is then drawn on the next row.
        intY += 10
        ' If A_Affects is a string, VB compares Nothing as an empty string, so both a null and an
        ' empty value skip the extra line. A non-empty value is drawn indented by five spaces
        ' below the measure row, regardless of the status.
        If objIM.A_Affects <> Nothing Then
            Me.DrawStringY("     " & objIM.A_Affects, aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        End If

        ' A2 repeats A's pattern, including the optional Affects line. In this method only the six
        ' fabric rows A, A2, A3, B, Q and W are followed by an Affects check.
        Me.DrawString("A2. Flat Roof Insulation", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.A2_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.A2_Status = s_R Then
            Me.DrawString(objIM.A2_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.A2_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.A2_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.A2_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        If objIM.A2_Affects <> Nothing Then
            Me.DrawStringY("     " & objIM.A2_Affects, aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        End If

        ' Each block reads six properties named with its own prefix: Status, IndicativeCost,
        ' CostSaving, SAPchange, EIchange and Affects. Copying a block for another measure means
        ' renaming every one of them, including the Status used in the If test.
        Me.DrawString("A3. Roof Room Insulation", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.A3_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.A3_Status = s_R Then
            Me.DrawString(objIM.A3_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.A3_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.A3_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.A3_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        If objIM.A3_Affects <> Nothing Then
            Me.DrawStringY("     " & objIM.A3_Affects, aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        End If

        ' The status is drawn before it is tested, so a status that matches neither marker is
        ' still shown as given, next to blank figure cells.
        Me.DrawString("B. Install Cavity Wall Insulation", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.B_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.B_Status = s_R Then
            Me.DrawString(objIM.B_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.B_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.B_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.B_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        If objIM.B_Affects <> Nothing Then
            Me.DrawStringY("     " & objIM.B_Affects, aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        End If

        ' This Q row is independent of Q2 in the alternatives section. Q is gated by s_R, while Q2
        ' is gated by s_Alt.
        Me.DrawString("Q. Add 50mm Internal or External Wall Insulation", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.Q_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.Q_Status = s_R Then
            Me.DrawString(objIM.Q_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Q_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Q_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Q_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        If objIM.Q_Affects <> Nothing Then
            Me.DrawStringY("     " & objIM.Q_Affects, aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        End If

        ' W is the last row with an Affects check. From C onward, each measure is a single row,
        ' plus an indented second label line for some of them.
        Me.DrawString("W. Floor Insulation", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.W_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.W_Status = s_R Then
            Me.DrawString(objIM.W_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.W_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.W_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.W_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        If objIM.W_Affects <> Nothing Then
            Me.DrawStringY("     " & objIM.W_Affects, aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        End If

        ' With no Affects check after this row, the intY += 10 step below is the only vertical
        ' step between C and D.
        Me.DrawString("C. Install/Increase Hot Water Cylinder Insulation", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.C_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.C_Status = s_R Then
            Me.DrawString(objIM.C_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.C_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.C_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.C_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        Me.DrawString("D. Draughtproof Single Glazed Windows", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.D_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.D_Status = s_R Then
            Me.DrawString(objIM.D_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.D_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.D_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.D_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        ' E's label text covers all fixed outlets, but the printed figures are whatever the E
        ' properties hold; nothing here computes them.
        Me.DrawString("E. Low energy lighting for all fixed outlets", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.E_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.E_Status = s_R Then
            Me.DrawString(objIM.E_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.E_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.E_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.E_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        Me.DrawString("F. Install Hot Water Cylinder Thermostat", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.F_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.F_Status = s_R Then
            Me.DrawString(objIM.F_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.F_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.F_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.F_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        ' G and H are tested on separate status properties, so both can show figures if both equal
        ' s_R.
        Me.DrawString("G. Upgrade Heating Controls (For Wet System)", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.G_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.G_Status = s_R Then
            Me.DrawString(objIM.G_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.G_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.G_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.G_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        Me.DrawString("H. Upgrade Heating Controls (For Warm Air System)", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.H_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.H_Status = s_R Then
            Me.DrawString(objIM.H_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.H_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.H_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.H_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        ' The order printed is J, K, I, R, S and T, fixed by the order of calls here rather than
        ' by the letters. Reordering means moving whole blocks together with any continuation line
        ' that follows them.
        Me.DrawString("J. Replace Solid Fuel Boiler with Biomass Boiler", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.J_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.J_Status = s_R Then
            Me.DrawString(objIM.J_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.J_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.J_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.J_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        ' K's label is finished by the indented " with Boiler" line drawn after K's row step, not
        ' by anything inside this block.
        Me.DrawString("K. Replace Solid Fuel Heating with Biomass Stove", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.K_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.K_Status = s_R Then
            Me.DrawString(objIM.K_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.K_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.K_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.K_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        Me.DrawStringY("     with Boiler", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString("I. Replace Boiler with Band A Condensing Boiler", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.I_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.I_Status = s_R Then
            Me.DrawString(objIM.I_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.I_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.I_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.I_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        ' The R label is split: the first part is drawn here, and the indented remainder is drawn
        ' after R's row step, below the figures.
        Me.DrawString("R. Replace Oil Warm Air Unit with", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.R_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.R_Status = s_R Then
            Me.DrawString(objIM.R_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.R_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.R_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.R_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        ' Second line of the R label. The S block starts right after it, so S's row sits below
        ' this continuation.
        Me.DrawStringY("     Band A Oil Condensing Boiler", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString("S. Replace Gas Room Heaters with", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.S_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.S_Status = s_R Then
            Me.DrawString(objIM.S_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.S_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.S_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.S_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        ' Completes the S label. The leading spaces push the text right of the aCol(1) position so
        ' it reads as part of the row above.
        Me.DrawStringY("     Band A Gas Condensing Boiler", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString("T. Replace Heating with Band A Condensing Boiler", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.T_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.T_Status = s_R Then
            Me.DrawString(objIM.T_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.T_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.T_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.T_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        ' T2 has its own status and figures, and nothing here combines them with T's. Both rows
        ' can show values at the same time.
        Me.DrawString("T2. Flue Gas Heat Recovery", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.T2_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.T2_Status = s_R Then
            Me.DrawString(objIM.T2_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.T2_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.T2_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.T2_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        ' L and M each print their own status, so each row reports whether its measure is
        ' recommended independently of the heating rows above.
        Me.DrawString("L. Replacement Fan Assisted Storage Heaters", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.L_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.L_Status = s_R Then
            Me.DrawString(objIM.L_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.L_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.L_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.L_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        Me.DrawString("M. Replacement Warm Air Unit", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.M_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.M_Status = s_R Then
            Me.DrawString(objIM.M_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.M_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.M_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.M_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        Me.DrawString("N. Solar water heating", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.N_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.N_Status = s_R Then
            Me.DrawString(objIM.N_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.N_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.N_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.N_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        ' Y follows N with the same guard. Neither row has a continuation line, so each takes
        ' exactly one intY step.
        Me.DrawString("Y. Waste Water Heat Recovery", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.Y_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.Y_Status = s_R Then
            Me.DrawString(objIM.Y_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Y_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Y_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Y_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        Me.DrawString("O. Replace Single Glazed Windows with", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.O_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.O_Status = s_R Then
            Me.DrawString(objIM.O_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.O_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.O_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.O_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        ' Completes the O label. P starts on the row after it, so P's figures are aligned with P's
        ' own label line.
        Me.DrawStringY("     Low-E Double Glazing", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString("P. Secondary Glazing to Single Glazed Windows", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.P_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.P_Status = s_R Then
            Me.DrawString(objIM.P_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.P_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.P_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.P_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        Me.DrawString("X. High Performance External Doors", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.X_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.X_Status = s_R Then
            Me.DrawString(objIM.X_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.X_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.X_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.X_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        ' The panel size appears only in the label text. The figures printed come from the U
        ' properties whatever size they were worked out for.
        Me.DrawString("U. Solar photovoltaic panels, 2.5 kWp", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.U_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.U_Status = s_R Then
            Me.DrawString(objIM.U_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.U_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.U_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.U_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        ' V is the last recommended row. After its row step, a rule closes the section before the
        ' potential ratings.
        Me.DrawString("V. Wind turbine", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.V_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.V_Status = s_R Then
            Me.DrawString(objIM.V_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.V_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.V_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.V_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        Me.DrawLine()

        ' The potential ratings come from objIM, like the current ones. They are placed between
        ' the two sections, so no alternative row is drawn above them.
        Me.DrawStringC2("Potential SAP Rating", CStr(objIM.Potential_SAPrating), Nothing)
        Me.DrawStringC2("Potential EI Rating", CStr(objIM.Potential_EIrating), Nothing)
        Me.DrawLine()

        intY += 10
        ' Rows in this section are gated by s_Alt instead of s_R. A row here whose status equals
        ' s_R prints that status but none of its figures.
        Me.DrawSectionHeading("Alternative Measures")

        ' Example: if Q2_Status equals s_Alt, Q2's cost, saving, SAP change and EI change fill
        ' columns 5, 7, 8 and 9. Otherwise, only the label and the status text appear on the row.
        Me.DrawString("Q2. External Insulation with Cavity Wall Insulation", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.Q2_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.Q2_Status = s_Alt Then
            Me.DrawString(objIM.Q2_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Q2_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Q2_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Q2_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        Me.DrawString("J2. Replace Heating with Biomass Boiler", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.J2_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.J2_Status = s_Alt Then
            Me.DrawString(objIM.J2_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.J2_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.J2_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.J2_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        ' Z1 and Z2 share the same first label line. Only their continuation lines tell the two
        ' rows apart on the page.
        Me.DrawString("Z1. Replace Heating with Air or Ground Source", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.Z1_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.Z1_Status = s_Alt Then
            Me.DrawString(objIM.Z1_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Z1_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Z1_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Z1_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        ' Continuation of the Z1 label. It is drawn after Z1's row step and before Z2's label.
        Me.DrawStringY("      Heat Pump (with Radiators)", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString("Z2. Replace Heating with Air or Ground Source", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.Z2_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.Z2_Status = s_Alt Then
            Me.DrawString(objIM.Z2_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Z2_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Z2_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Z2_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        intY += 10
        ' Continuation of the Z2 label. Without it, the Z1 and Z2 rows would read identically.
        Me.DrawStringY("      Heat Pump (with Underfloor Heating)", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        ' Z3 has no continuation line, and its row is the last one in the table.
        Me.DrawString("Z3. Replace Heating with Micro CHP", aCol(1), PdfSharp.Drawing.XFontStyle.Regular, 8, False)
        Me.DrawString(objIM.Z3_Status, aCol(2), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        If objIM.Z3_Status = s_Alt Then
            Me.DrawString(objIM.Z3_IndicativeCost, aCol(5), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Z3_CostSaving), aCol(7), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Z3_SAPchange), aCol(8), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
            Me.DrawString(CStr(objIM.Z3_EIchange), aCol(9), CType(-1, PdfSharp.Drawing.XFontStyle), 8, False)
        End If
        ' The method's own 36 steps of 10 add 360 to intY, on top of whatever the DrawStringY,
        ' DrawStringC2, DrawLine and DrawSectionHeading calls add. Drawing after this method
        ' starts from the resulting intY.
        intY += 10
    End Sub
#End Region
#End Region
End Class
