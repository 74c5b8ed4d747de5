' Draws the improvement-measures table onto the PDF page through the shared drawing helpers,
' moving down the page with the class field intY. A two-row column header comes first, then a
' low-cost section with measure E and the potential SAP and EI ratings. A further-cost section
' follows with measures N, U and V, closed by the enhanced ratings. Option Compare Text makes the
' status comparisons below ignore case.
Option Compare Text
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports RdSAP2009_991.SAP2009Calculations
Imports RdSAP2009_991.HelperFunctions
Imports RdSAP2009_991.MathsExtra

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

#Region "Global Variables"
    ''' <summary>
    ''' Vertical drawing position shared by the page-drawing methods; SaveImprovements adds 10
    ''' before each new row, so it must already hold the current position when called.
    ''' </summary>
    Private intY As Integer
#End Region

#Region "Save Improvements"
    Private Sub SaveImprovements(ByVal objData As SAP2009Data, ByVal objCalc As SAP2009XMLresults, ByVal objIM As SAP2009Improvements)
        ' The two header rows stack in the same columns, so the first-row words pair with the
        ' second-row words to give titles such as "Indicative Cost", "Saving (£/year)" and "SAP
        ' Change".
        intY = intY + 10
        DrawString("Measure", aCol(1), XFontStyle.Bold, 8, False)
        DrawString("Status", aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString("Indicative", aCol(5), CType(-1, XFontStyle), 8, False)
        DrawString("Saving", aCol(7), CType(-1, XFontStyle), 8, False)
        DrawString("SAP", aCol(8), CType(-1, XFontStyle), 8, False)
        DrawStringY("EI", aCol(9), CType(-1, XFontStyle), 8, False)
        DrawString("Cost", aCol(5), CType(-1, XFontStyle), 8, False)
        DrawString("(£/year)", aCol(7), CType(-1, XFontStyle), 8, False)
        DrawString("Change", aCol(8), CType(-1, XFontStyle), 8, False)
        DrawStringY("Change", aCol(9), CType(-1, XFontStyle), 8, False)
        DrawSectionHeading("Low Cost Measures")
        DrawString("E. Low energy lighting for all fixed outlets", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.E_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        ' Cost, saving and rating changes are drawn only when the status matches s_R, ignoring
        ' case under Option Compare Text; for any other status only the status text appears and
        ' those columns stay blank.
        If objIM.E_Status = s_R Then
            DrawString(objIM.E_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.E_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.E_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.E_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If
        ' Leaves a 10-unit gap after the last measure row before the rule and the rating summary.
        intY = intY + 10
        DrawLine()
        ' The potential ratings sit between two rules and close the low-cost section, before any
        ' further-cost measure is listed.
        DrawStringC2("Potential SAP Rating", CStr(objIM.Potential_SAPrating), Nothing)
        DrawStringC2("Potential EI Rating", CStr(objIM.Potential_EIrating), Nothing)
        DrawLine()
        intY = intY + 10
        DrawSectionHeading("Further Cost Measures")
        DrawString("N. Solar water heating", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.N_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.N_Status = s_R Then
            DrawString(objIM.N_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.N_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.N_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.N_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If
        ' Each further measure repeats the row pattern: move down 10, draw the label and status,
        ' then the s_R-only value columns.
        intY = intY + 10
        DrawString("U. Solar photovoltaic panels, 2.5 kWp", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.U_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.U_Status = s_R Then
            DrawString(objIM.U_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.U_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.U_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.U_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If
        intY = intY + 10
        DrawString("V. Wind turbine", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objIM.V_Status, aCol(2), CType(-1, XFontStyle), 8, False)
        If objIM.V_Status = s_R Then
            DrawString(objIM.V_IndicativeCost, aCol(5), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.V_CostSaving), aCol(7), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.V_SAPchange), aCol(8), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(objIM.V_EIchange), aCol(9), CType(-1, XFontStyle), 8, False)
        End If
        intY = intY + 10
        DrawLine()
        ' The enhanced ratings close the table after the last further-cost measure, framed by
        ' rules like the potential ratings.
        DrawStringC2("Enhanced SAP Rating", CStr(objIM.Enhanced_SAPrating), Nothing)
        DrawStringC2("Enhanced EI Rating", CStr(objIM.Enhanced_EIrating), Nothing)
        DrawLine()
    End Sub

#End Region

End Class
