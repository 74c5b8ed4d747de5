' Estimates a dwelling's window area from its type, age band and total floor area with linear
' formulas. A separate step caps a window area at 90% of the facade and splits it between two
' outputs by a percentage. Option Compare Text makes the = tests on dwelling type and age band
' case-insensitive.
Option Compare Text
Option Strict Off
Imports System
Imports System.Data.Sql
Imports System.Data.SqlClient

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

    'Calculation Window area 
    Public Function RDCalculateWindowArea(ByVal strDwellingType1 As String, ByVal strAgeBand As String, ByVal dblTFA As Double) As Double
        ' Stays 0 when the dwelling type or age band matches no branch, so the function then
        ' returns 0 rather than failing.
        Dim dblWindowArea As Double
        If (strDwellingType1 = "House" Or strDwellingType1 = "Bungalow") Then
            If (Contains("ABC", strAgeBand)) Then
                dblWindowArea = 0.122 * dblTFA + 6.875
            ElseIf (strAgeBand = "D") Then
                ' Example: a House in band D with TFA 100 gives 0.1294 × 100 + 5.515 = 18.455.
                dblWindowArea = 0.1294 * dblTFA + 5.515
            ElseIf (strAgeBand = "E") Then
                dblWindowArea = 0.1239 * dblTFA + 7.332
            ElseIf (strAgeBand = "F") Then
                dblWindowArea = 0.1252 * dblTFA + 5.52
            ElseIf (strAgeBand = "G") Then
                dblWindowArea = 0.1356 * dblTFA + 5.242
            ElseIf (strAgeBand = "H") Then
                dblWindowArea = 0.0948 * dblTFA + 6.534
            ElseIf (strAgeBand = "I") Then
                dblWindowArea = 0.1382 * dblTFA - 0.027
            ElseIf (Contains("JK", strAgeBand)) Then
                dblWindowArea = 0.1435 * dblTFA - 0.403
            End If
        ElseIf (strDwellingType1 = "Flat" Or strDwellingType1 = "Maisonette") Then
            If (Contains("ABC", strAgeBand)) Then
                dblWindowArea = 0.0801 * dblTFA + 5.58
            ElseIf (strAgeBand = "D") Then
                dblWindowArea = 0.0341 * dblTFA + 8.562
            ElseIf (strAgeBand = "E") Then
                dblWindowArea = 0.0717 * dblTFA + 6.56
            ElseIf (strAgeBand = "F") Then
                dblWindowArea = 0.1199 * dblTFA + 1.975
            ElseIf (strAgeBand = "G") Then
                dblWindowArea = 0.051 * dblTFA + 4.554
            ElseIf (strAgeBand = "H") Then
                dblWindowArea = 0.0813 * dblTFA + 3.744
            ElseIf (strAgeBand = "I") Then
                dblWindowArea = 0.1148 * dblTFA + 0.392
            ElseIf (Contains("JK", strAgeBand)) Then
                dblWindowArea = 0.1148 * dblTFA + 0.392
            End If
        End If

        Return dblWindowArea

    End Function

    Public Sub RDAdjustWindowArea(ByVal dblWindowArea As Double, ByVal dblFacadeArea As Double, ByVal dblDGPercentage As Double,
                                  ByRef dblWindowArea1 As Double, Optional ByRef dblWindowArea2 As Double = 0)
        Dim dblWinFascadePercent As Double
        ' The outputs are assigned only when this figure exceeds 90; otherwise both ByRef values
        ' keep whatever the caller passed in.
        dblWinFascadePercent = Percentage(dblWindowArea, dblFacadeArea)
        If dblWinFascadePercent > 90 Then
            ' dblWindowArea is ByVal, so the capped value reaches the caller only through the
            ' outputs. Example: a facade of 50 caps the area at 45, and 60% then splits it into 27
            ' and 18.
            dblWindowArea = dblFacadeArea * 0.9
            If dblDGPercentage = 100 Then
                dblWindowArea1 = dblWindowArea

            ElseIf (dblDGPercentage > 0 And dblDGPercentage < 100) Then
                dblWindowArea1 = dblWindowArea * dblDGPercentage / 100
                dblWindowArea2 = dblWindowArea * (100 - dblDGPercentage) / 100
            ElseIf dblDGPercentage = 0 Then
                dblWindowArea1 = dblWindowArea
            End If
        End If

    End Sub

End Class
