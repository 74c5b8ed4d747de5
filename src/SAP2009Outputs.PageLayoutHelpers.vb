Option Compare Text

Imports System
Imports System.IO
Imports System.Reflection
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports NLog

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations
#Region "Constants"
    ''' <summary>
    ''' Font family that DrawMonthlyHeadings uses when it swaps objFont between bold and regular
    ''' 8-point faces.
    ''' </summary>
    Private Const strFontName As String = "Arial"
    ''' <summary>
    ''' Point size of the report title that PageHandler draws at the top of each new page.
    ''' </summary>
    Private Const dblHeaderFontSize As Double = 12
    ''' <summary>
    ''' Pen width of the gray vertical divider that PageHandler draws down each page beside the
    ''' value column.
    ''' </summary>
    Private Const dblBoxLineWidth As Double = 1.5
#End Region
#Region "Member Variables"
#End Region ' Member Variables
#Region "Subroutines & Functions"
    ''' <summary>
    ''' Starts a new page only when intY has reached intBottom, and otherwise does nothing, so every
    ''' row-ending helper can call it after advancing intY. On a break it resets the cursor to the
    ''' top-left margin and draws the header block: logo, title, system line, software and page
    ''' number, address and date between rules, and the divider. It leaves intY just below that
    ''' block.
    ''' </summary>
    Private Sub PageHandler()
        'Is Y at the bottom of the page?
        If intY >= intBottom Then
            'Increment page number
            intPageNumber += 1
            'Yes - need a new page
            objPage = objDoc.AddPage
            ' Every position below is measured from the page's Width and Height, which are read
            ' after the orientation has been set.
            objPage.Orientation = intOrientation
            ' All the drawing helpers go through objGFX, so replacing it here sends their output
            ' to the new page.
            objGFX = XGraphics.FromPdfPage(objPage)
            ' Margins are 20 points on each side. For a page 600 wide and 800 high this gives
            ' intWidth 560, intHeight 760, intX 20 and intX2 580. intBottom is 770, which is 10
            ' points above the bottom margin.
            intWidth = objPage.Width.Value - 40
            intHeight = objPage.Height.Value - 40
            intY = 20
            intX = 20
            intX2 = objPage.Width.Value - 20
            intBottom = objPage.Height.Value - 20 - 10      ' Leave a bit of a margin at the bottom
            ' Display Lifespan logo
            objBitmap = Bitmap.FromStream(GetManifestResourceStream("LifespanFdSAP.png"))
            ' The logo resource is opened twice. The bitmap stream above only supplies the image's
            ' pixel size, which becomes the form's size in points. The second stream is the one
            ' actually drawn into the form.
            objForm = New XForm(objDoc, XUnit.FromPoint(objBitmap.Width), XUnit.FromPoint(objBitmap.Height))
            'Get a graphics context for the form
            objFormGFX = XGraphics.FromForm(objForm)
            'Draw the image
            objFormGFX.DrawImage(XImage.FromStream(GetManifestResourceStream("LifespanFdSAP.png")), 0, 0)
            'Free the form
            objFormGFX.Dispose()
            'Draw the form at location
            objGFX.DrawImage(objForm, objPage.Width.Value - 20 - 100, 20)
            'Display title
            If intType = sapOutputType.sapOutputType_FEE Then
                DrawStringNavy(strSAPVersion & " - " & strReportType, intX, XFontStyle.Bold, dblHeaderFontSize, False)
            ElseIf intType = sapOutputType.sapOutputType_SAP Or intType = sapOutputType.sapOutputType_Costs Then
                DrawStringPurple(strSAPVersion & " - " & strReportType, intX, XFontStyle.Bold, dblHeaderFontSize, False)
            ElseIf intType = sapOutputType.sapOutputType_DER Then
                DrawStringGreen(strSAPVersion & " - " & strReportType, intX, XFontStyle.Bold, dblHeaderFontSize, False)
            ElseIf intType = sapOutputType.sapOutputType_TER Then
                DrawStringBlue(strSAPVersion & " - " & strReportType, intX, XFontStyle.Bold, dblHeaderFontSize, False)
            ElseIf intType = sapOutputType.sapOutputType_RHI Then
                DrawStringNavy(strSAPVersion & " - " & strReportType, intX, XFontStyle.Bold, dblHeaderFontSize, False)
            ElseIf intType = sapOutputType.sapOutputType_Summary Then
                DrawStringNavy(strSAPVersion & " - " & strReportType, intX, XFontStyle.Bold, dblHeaderFontSize, False)
            ElseIf intType = sapOutputType.sapOutputType_SAPI Or intType = sapOutputType.sapOutputType_CostsI Then
                DrawStringPurple(strSAPVersion & " - " & strReportType, intX, XFontStyle.Bold, dblHeaderFontSize, False)
            ElseIf intType = sapOutputType.sapOutputType_Overheating _
             Or intType = sapOutputType.sapOutputType_ZCHCertificate _
             Or intType = sapOutputType.sapOutputType_BRegs _
             Or intType = sapOutputType.sapOutputType_InputData _
             Or intType = sapOutputType.sapOutputType_InputDataI _
             Or intType = sapOutputType.sapOutputType_Improvements _
             Or intType = sapOutputType.sapOutputType_EPCDataRDSAP _
             Or intType = sapOutputType.sapOutputType_InputDataRDSAP _
             Or intType = sapOutputType.sapOutputType_InputDataIRDSAP _
             Or intType = sapOutputType.sapOutputType_ImprovementsRDSAP _
             Or intType = sapOutputType.sapOutputType_ImprovementsRDSAPNI _
             Then
                DrawStringNavy(strSAPVersion & " - " & strReportType, intX, XFontStyle.Bold, dblHeaderFontSize, False)
            ElseIf intType = sapOutputType.sapOutputType_BoilerDetails Then
                DrawStringNavy(strSAPVersion & " - " & strReportType, intX, XFontStyle.Bold, dblHeaderFontSize, False)
            ElseIf intType = sapOutputType.sapOutputType_FGHRSDetails Then
                DrawStringNavy(strSAPVersion & " - " & strReportType, intX, XFontStyle.Bold, dblHeaderFontSize, False)
            ElseIf intType = sapOutputType.sapOutputType_WWHRSDetails Then
                DrawStringNavy(strSAPVersion & " - " & strReportType, intX, XFontStyle.Bold, dblHeaderFontSize, False)
            End If
            ' Drops 17 points below the 12-point title before drawing the system line.
            intY += 17
            DrawStringRed(strSAPSystem, 0, XFontStyle.Bold Or XFontStyle.Italic, 10, True)
            intY += 10
            DrawStringNavy("Software: " & strLifespanVersion, intX, XFontStyle.Bold, 8, False)
            ' The page number shares the software row and starts 30 points left of the right rule.
            DrawStringNavy("Page: " & intPageNumber, intX2 - 30, CType(-1, XFontStyle), 8, False)
            intY += 10
            ' Draw line
            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Black), 0.5)
            objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
            ' Advances a third of the 10-point row, the same step NewLine uses, so the address
            ' sits just under the rule.
            intY += 10 / 3
            DrawString("Property Address: " & strAddress, intX, XFontStyle.Regular, 8, False)
            ' The assessment date is placed 108 points left of the right rule, on the same row as
            ' the address.
            DrawString("Assessment Date: " & objSurveyDate, intX2 - 108, CType(-1, XFontStyle), 8, False)
            intY += 10
            ' Draw line
            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Black), 0.5)
            objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
            intY += 5
            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gray), dblBoxLineWidth)
            ' The divider sits 3 points left of aCol(2), the value column of the C2 helpers. It
            ' runs from 10 points below the current intY to 5 points past intBottom, spanning the
            ' body rows drawn later on this page.
            objGFX.DrawLine(objXPen, New Point(aCol(2) - 3, intY + 10), New Point(aCol(2) - 3, intBottom + 5))
            'NewLine

            NewLine()
            ' The NewLine just above re-enters PageHandler, but intY is now near the top, so it
            ' returns at once. While fNewPage is True, NewPage does nothing, so a NewPage call
            ' right after an automatic break adds no blank page.
            fNewPage = True
        End If
    End Sub
    ''' <summary>
    ''' Search the embedded manifest resources
    ''' </summary>
    ''' <param name="strNameEndsWith">The end of the name of the required resource (the full name is dependent upon the namespace at the time it was embedded)</param>
    ''' <returns>Extracted resource</returns>
    Private Function GetManifestResourceStream(ByVal strNameEndsWith As String) As Stream
        ' GetCallingAssembly gives the assembly of the method that called this function, which
        ' here is a member of this same class.
        Dim objAssemblyThatCalledThis As Assembly = [Assembly].GetCallingAssembly
        Dim astrResourceNames() As String = objAssemblyThatCalledThis.GetManifestResourceNames
        Dim strResourceName As String
        Dim objStream As Stream = Nothing

        ' The loop never exits early, so when several names end with the suffix, the last one in
        ' the list wins. String.EndsWith is case-sensitive here because Option Compare Text does
        ' not apply to it.
        For Each strResourceName In astrResourceNames
            If strResourceName.EndsWith(strNameEndsWith) Then
                objStream = objAssemblyThatCalledThis.GetManifestResourceStream(strResourceName)
            End If
        Next

        ' When no name matches, the message goes through InfoMessage and Nothing is returned.
        If IsNull(objStream) Then InfoMessage("Could not locate Embedded Resource ending with '" & strNameEndsWith & "'")

        Return objStream
    End Function
    ''' <summary>
    ''' Draws a thin gainsboro rule across the text width with a third-row gap above and below it.
    ''' Either NewLine may start a new page, so the rule lands wherever the cursor is after the
    ''' first gap.
    ''' </summary>
    Private Sub DrawLine()
        NewLine()
        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
        NewLine()
    End Sub
    ''' <summary>
    ''' Same layout as DrawLine, but the rule is gray and 2.5 points wide.
    ''' </summary>
    Private Sub DrawThickLine()
        NewLine()
        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gray), 2.5)
        objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))
        NewLine()
    End Sub
    Private Sub DrawMonthlyHeadings(Optional ByVal fShowSummary As Boolean = False, Optional ByVal strSummaryTitle As String = "Total")
        ' The headings are drawn while objFont is bold 8-point. The reset to regular afterwards
        ' means later rows print in the regular face.
        objFont = New XFont(strFontName, 8, XFontStyle.Bold)
        For n = 1 To 12
            ' MonthName(n, True) gives the abbreviated name. Month n goes to aCol(n+1), so January
            ' sits in column 2, December in column 13, and the total in column 14.
            strMonth = MonthName(n, True)
            DrawString(strMonth, aCol(n + 1), CType(-1, XFontStyle), 8, False)
        Next
        ' Add total
        If fShowSummary Then DrawString(strSummaryTitle, aCol(14), CType(-1, XFontStyle), 8, False)
        objFont = New XFont(strFontName, 8, XFontStyle.Regular)
        ' Moves down one row without calling PageHandler, so the page check happens on the next
        ' row-ending call.
        intY += 10
    End Sub
    ''' <summary>
    ''' aMonthlyValues is zero-based and needs at least 12 entries. Element 0 goes to aCol(2) and
    ''' element 11 to aCol(13), each rounded by RoundSAP. Every call ends exactly one row: through
    ''' DrawStringYBlue when a field number is given, otherwise through the explicit step and
    ''' PageHandler call.
    ''' </summary>
    Private Sub DrawMonthlyValues(ByVal strLabel As String, ByVal aMonthlyValues() As Double, Optional ByVal strSAPFieldNumber As String = Nothing, Optional ByVal dblAnnualTotal As Double = -9999999)
        DrawString(strLabel, aCol(1), CType(-1, XFontStyle), 8, False)
        For n = 1 To 12
            DrawString(RoundSAP(aMonthlyValues(n - 1)), aCol(n + 1), CType(-1, XFontStyle), 8, False)
        Next
        ' With a field number, the total goes in column 14 and the bracketed number in column 15.
        ' The default -9999999 means no total was passed, so a total of exactly that value is not
        ' drawn either.
        If Not strSAPFieldNumber = Nothing Then
            ' Add total
            If Not dblAnnualTotal = -9999999 Then
                DrawString(RoundSAP(dblAnnualTotal), aCol(14), CType(-1, XFontStyle), 8, False)
            End If
            DrawStringYBlue("(" & strSAPFieldNumber & ")", aCol(15), CType(-1, XFontStyle), 8, False)
        Else
            intY += 10
            PageHandler()
        End If
    End Sub
    ''' <summary>
    ''' Integer version of DrawMonthlyValues; the values are printed without RoundSAP.
    ''' intAnnualTotal defaults to Nothing, which is 0 for an Integer, so a total of 0 counts as
    ''' absent and is not drawn.
    ''' </summary>
    Private Sub DrawMonthlyValuesInt(ByVal strLabel As String, ByVal aMonthlyValues() As Integer, Optional ByVal strSAPFieldNumber As String = Nothing, Optional ByVal intAnnualTotal As Integer = Nothing)
        DrawString(strLabel, aCol(1), CType(-1, XFontStyle), 8, False)
        For n = 1 To 12
            DrawString(aMonthlyValues(n - 1), aCol(n + 1), CType(-1, XFontStyle), 8, False)
        Next
        If Not strSAPFieldNumber = Nothing Then
            ' Add total
            If Not intAnnualTotal = Nothing Then
                DrawString(intAnnualTotal, aCol(14), CType(-1, XFontStyle), 8, False)
            End If
            DrawStringYBlue("(" & strSAPFieldNumber & ")", aCol(15), CType(-1, XFontStyle), 8, False)
        Else
            intY += 10
            PageHandler()
        End If
    End Sub
    ''' <summary>
    ''' The label goes in column 1 and the value in column 2, with a field number in brackets in
    ''' column 3. Either branch draws its last cell through a Y helper, so each call advances one
    ''' row and checks for a page break. The C4, C6, C14 and C15 variants put the value in that
    ''' column and the field number in the next.
    ''' </summary>
    Private Sub DrawValueC2(ByVal strLabel As String, ByVal dblValue As Double, Optional ByVal strSAPFieldNumber As String = Nothing)
        DrawString(strLabel, aCol(1), XFontStyle.Regular, 8, False)
        If Not strSAPFieldNumber = Nothing Then
            DrawString(RoundSAP(dblValue), aCol(2), CType(-1, XFontStyle), 8, False)
            DrawStringYBlue("(" & strSAPFieldNumber & ")", aCol(3), CType(-1, XFontStyle), 8, False)
        Else
            DrawStringY(RoundSAP(dblValue), aCol(2), CType(-1, XFontStyle), 8, False)
        End If
    End Sub
    ''' <summary>
    ''' String version of DrawValueC2; the value prints as given, without RoundSAP.
    ''' </summary>
    Private Sub DrawStringC2(ByVal strLabel As String, ByVal strValue As String, Optional ByVal strSAPFieldNumber As String = Nothing)
        DrawString(strLabel, aCol(1), XFontStyle.Regular, 8, False)
        If Not strSAPFieldNumber = Nothing Then
            DrawString(strValue, aCol(2), CType(-1, XFontStyle), 8, False)
            DrawStringYBlue("(" & strSAPFieldNumber & ")", aCol(3), CType(-1, XFontStyle), 8, False)
        Else
            DrawStringY(strValue, aCol(2), CType(-1, XFontStyle), 8, False)
        End If
    End Sub
    Private Sub DrawValueC4(ByVal strLabel As String, ByVal dblValue As Double, Optional ByVal strSAPFieldNumber As String = Nothing)
        DrawString(strLabel, aCol(1), XFontStyle.Regular, 8, False)
        If Not strSAPFieldNumber = Nothing Then
            DrawString(RoundSAP(dblValue), aCol(4), CType(-1, XFontStyle), 8, False)
            DrawStringYBlue("(" & strSAPFieldNumber & ")", aCol(5), CType(-1, XFontStyle), 8, False)
        Else
            DrawStringY(RoundSAP(dblValue), aCol(4), CType(-1, XFontStyle), 8, False)
        End If
    End Sub
    Private Sub DrawValueC6(ByVal strLabel As String, ByVal dblValue As Double, Optional ByVal strSAPFieldNumber As String = Nothing)
        DrawString(strLabel, aCol(1), XFontStyle.Regular, 8, False)
        If Not strSAPFieldNumber = Nothing Then
            DrawString(RoundSAP(dblValue), aCol(6), CType(-1, XFontStyle), 8, False)
            DrawStringYBlue("(" & strSAPFieldNumber & ")", aCol(7), CType(-1, XFontStyle), 8, False)
        Else
            DrawStringY(RoundSAP(dblValue), aCol(6), CType(-1, XFontStyle), 8, False)
        End If
    End Sub
    ''' <summary>
    ''' Columns 14 and 15 match the total and field-number columns of DrawMonthlyValues, so a single
    ''' annual figure lines up with a monthly table's totals.
    ''' </summary>
    Private Sub DrawValueC14(ByVal strLabel As String, ByVal dblValue As Double, Optional ByVal strSAPFieldNumber As String = Nothing)
        DrawString(strLabel, aCol(1), XFontStyle.Regular, 8, False)
        If Not strSAPFieldNumber = Nothing Then
            DrawString(RoundSAP(dblValue), aCol(14), CType(-1, XFontStyle), 8, False)
            DrawStringYBlue("(" & strSAPFieldNumber & ")", aCol(15), CType(-1, XFontStyle), 8, False)
        Else
            DrawStringY(RoundSAP(dblValue), aCol(14), CType(-1, XFontStyle), 8, False)
        End If
    End Sub
    ''' <summary>
    ''' Shifted one column further right: the value goes in column 15 and the field number in column
    ''' 16.
    ''' </summary>
    Private Sub DrawValueC15(ByVal strLabel As String, ByVal dblValue As Double, Optional ByVal strSAPFieldNumber As String = Nothing)
        DrawString(strLabel, aCol(1), XFontStyle.Regular, 8, False)
        If Not strSAPFieldNumber = Nothing Then
            DrawString(RoundSAP(dblValue), aCol(15), CType(-1, XFontStyle), 8, False)
            DrawStringYBlue("(" & strSAPFieldNumber & ")", aCol(16), CType(-1, XFontStyle), 8, False)
        Else
            DrawStringY(RoundSAP(dblValue), aCol(15), CType(-1, XFontStyle), 8, False)
        End If
    End Sub
    ''' <summary>
    ''' Draws one cell and ends the row: intY moves down 10 points, then PageHandler starts a new
    ''' page if intY has reached intBottom. The coloured variants below differ only in the drawing
    ''' call.
    ''' </summary>
    Private Sub DrawStringY(ByVal strText As String, ByVal intX As Integer, Optional ByVal intFontStyle As XFontStyle = CType(-1, XFontStyle), Optional ByVal dblFontSize As Double = 8, Optional ByVal fTopCenter As Boolean = False)
        DrawString(strText, intX, intFontStyle, dblFontSize, fTopCenter)
        intY += 10
        PageHandler()
    End Sub
    Private Sub DrawStringYNavy(ByVal strText As String, ByVal intX As Integer, Optional ByVal intFontStyle As XFontStyle = CType(-1, XFontStyle), Optional ByVal dblFontSize As Double = 8, Optional ByVal fTopCenter As Boolean = False)
        DrawStringNavy(strText, intX, intFontStyle, dblFontSize, fTopCenter)
        intY += 10
        PageHandler()
    End Sub
    Private Sub DrawStringYGreen(ByVal strText As String, ByVal intX As Integer, Optional ByVal intFontStyle As XFontStyle = CType(-1, XFontStyle), Optional ByVal dblFontSize As Double = 8, Optional ByVal fTopCenter As Boolean = False)
        DrawStringGreen(strText, intX, intFontStyle, dblFontSize, fTopCenter)
        intY += 10
        PageHandler()
    End Sub
    Private Sub DrawStringYBlue(ByVal strText As String, ByVal intX As Integer, Optional ByVal intFontStyle As XFontStyle = CType(-1, XFontStyle), Optional ByVal dblFontSize As Double = 8, Optional ByVal fTopCenter As Boolean = False)
        DrawStringBlue(strText, intX, intFontStyle, dblFontSize, fTopCenter)
        intY += 10
        PageHandler()
    End Sub
    Private Sub DrawStringYRed(ByVal strText As String, ByVal intX As Integer, Optional ByVal intFontStyle As XFontStyle = CType(-1, XFontStyle), Optional ByVal dblFontSize As Double = 8, Optional ByVal fTopCenter As Boolean = False)
        DrawStringRed(strText, intX, intFontStyle, dblFontSize, fTopCenter)
        intY += 10
        PageHandler()
    End Sub
    Private Sub NewLine()
        intY += 10 / 3
        PageHandler()
    End Sub
    ''' <summary>
    ''' Forces a break by moving intY to intBottom so that PageHandler's test passes. It is skipped
    ''' while fNewPage is True, the state PageHandler leaves after an automatic break.
    ''' </summary>
    Private Sub NewPage()
        If fNewPage = False Then
            intY = intBottom
            PageHandler()
        End If
    End Sub
    ''' <summary>
    ''' Rounds to 4 decimal places, with halfway cases going away from zero rather than to the even
    ''' digit; for example, 1.23456 becomes 1.2346. Every Double printed by the monthly and column
    ''' helpers passes through here.
    ''' </summary>
    Private Function RoundSAP(ByVal dblValue As Double) As Double
        Return Math.Round(dblValue, 4, MidpointRounding.AwayFromZero)
    End Function
#End Region ' Subroutines & Functions
End Class
