' Writes input-data rows into the report: a thermal-bridge row with junction type, source, value
' and length in fixed columns, and a line of twelve monthly air change rates when the data's
' instance matches. Option Compare Text makes the string tests below case-insensitive.
Option Compare Text

Imports System.Math, System.IO
Imports PdfSharp.Drawing

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

#Region "Save Input Data"

#Region "SAP DATA INPUT ROUTINES"

    Private Sub SaveInputData_TB(ByVal strJunctionType As String, ByVal strTBsource As String, ByVal dblTBvalue As Double, ByVal dblTBlength As Double)

        ' In VB string comparison Nothing equals an empty string, so an empty or missing source
        ' skips the whole row.
        If Not strTBsource = Nothing Then

            DrawString(strJunctionType, aCol(1), 0, 8, False)
            DrawString(strTBsource, aCol(2), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(dblTBvalue), aCol(5), CType(-1, XFontStyle), 8, False)

            DrawStringY(CStr(dblTBlength), aCol(6), CType(-1, XFontStyle), 8, False)

        End If

    End Sub

    Private Sub SaveInputData_NTACR(ByVal strInstance As String, ByVal objData As SAP2009Calculations.SAP2009Data)

        ' And does not short-circuit, so the instance match is evaluated even when NTACRPresent is
        ' false; the match ignores case.
        If (objData.NTACRPresent And objData.NTACRNumber = strInstance) Then

            ' The twelve values are joined January to December with a comma and two spaces, for
            ' example "0.5,  0.6,  0.7".
            DrawStringC2("Monthly Effective Air Change Rates (Jan to Dec)", CStr(objData.NTACR1) & ",  " & CStr(objData.NTACR2) & ",  " & CStr(objData.NTACR3) & ",  " & CStr(objData.NTACR4) & ",  " & CStr(objData.NTACR5) & ",  " & CStr(objData.NTACR6) & ",  " & CStr(objData.NTACR7) & ",  " & CStr(objData.NTACR8) & ",  " & CStr(objData.NTACR9) & ",  " & CStr(objData.NTACR10) & ",  " & CStr(objData.NTACR11) & ",  " & CStr(objData.NTACR12), Nothing)

        End If

    End Sub

#End Region

#End Region

End Class
