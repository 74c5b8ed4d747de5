Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

''' <summary>
''' The page writing of the certificate (GenerateReport): A4 pages of rows of wrapped text
''' cells, headings, the rating boxes and the charts.
''' </summary>
Partial Public Class RdSAP2009EPC

    Private objDoc As PdfDocument
    Private objGFX As XGraphics
    Private dblY As Double
    Private Const conLeft As Double = 40
    Private Const conWidth As Double = 515
    Private Const conBottom As Double = 800

    ''' <summary>
    ''' Starts a new page and writes from its top margin.
    ''' </summary>
    Private Sub NewPage()
        If objGFX IsNot Nothing Then objGFX.Dispose()
        objGFX = XGraphics.FromPdfPage(objDoc.AddPage())
        dblY = 40
    End Sub

    ''' <summary>
    ''' A heading in the charts' blue, on a new page when little of this one is left.
    ''' </summary>
    Private Sub DrawHeading(ByVal strText As String)
        If dblY > conBottom - 80 Then NewPage()
        dblY += 8
        DrawRow({strText}, {conWidth}, 11, XFontStyle.Bold, New XSolidBrush(XColor.FromArgb(0, 115, 187)))
        dblY += 2
    End Sub

    ''' <summary>
    ''' One row of cells from the left margin, each cell as wide as its width and wrapped to it
    ''' (vbLf starts a new line); the row starts a new page when it does not fit on this one.
    ''' </summary>
    Private Sub DrawRow(ByVal astrCells() As String, ByVal adblWidths() As Double, Optional ByVal dblSize As Double = 9,
                        Optional ByVal intStyle As XFontStyle = XFontStyle.Regular, Optional ByVal objBrush As XBrush = Nothing)
        Dim aLines(astrCells.Length - 1) As List(Of String)
        Dim intLines As Integer = 1
        Dim dblX As Double = conLeft

        For n = 0 To astrCells.Length - 1
            aLines(n) = WrapText(astrCells(n), CellFont(astrCells(n), dblSize, intStyle), adblWidths(n) - 6)
            intLines = Math.Max(intLines, aLines(n).Count)
        Next
        If dblY + intLines * dblSize * 1.25 > conBottom Then NewPage()
        For n = 0 To astrCells.Length - 1
            For intLine = 0 To aLines(n).Count - 1
                objGFX.DrawString(aLines(n)(intLine), CellFont(astrCells(n), dblSize, intStyle), If(objBrush, XBrushes.Black), dblX, dblY + intLine * dblSize * 1.25, XStringFormats.TopLeft)
            Next
            dblX += adblWidths(n)
        Next
        dblY += intLines * dblSize * 1.25 + 3
    End Sub

    ''' <summary>
    ''' Arial, but DejaVu Sans for the star ratings (★ ☆), which Liberation Sans, serving Arial
    ''' here, lacks.
    ''' </summary>
    Private Function CellFont(ByVal strText As String, ByVal dblSize As Double, ByVal intStyle As XFontStyle) As XFont
        Return New XFont(If(If(strText, "").IndexOfAny({ChrW(&H2605), ChrW(&H2606)}) >= 0, "DejaVu Sans", "Arial"), dblSize, intStyle)
    End Function

    ''' <summary>
    ''' The lines of the text, broken between words to fit the width.
    ''' </summary>
    Private Function WrapText(ByVal strText As String, ByVal objFont As XFont, ByVal dblWidth As Double) As List(Of String)
        Dim lstLines As New List(Of String)
        For Each strLine As String In If(strText, "").Split({vbCrLf, vbLf}, StringSplitOptions.None)
            Dim strRow As String = ""
            For Each strWord As String In strLine.Split(" "c)
                If strRow <> "" AndAlso objGFX.MeasureString(strRow & " " & strWord, objFont).Width > dblWidth Then
                    lstLines.Add(strRow)
                    strRow = strWord
                Else
                    strRow = If(strRow = "", strWord, strRow & " " & strWord)
                End If
            Next
            lstLines.Add(strRow)
        Next
        Return lstLines
    End Function

    ''' <summary>
    ''' A rating line: its label, then the current and the potential rating, each in a box of its
    ''' band's colour.
    ''' </summary>
    Private Sub DrawRatings(ByVal strLabel As String, ByVal isenergy As Boolean, ByVal intCurrent As Integer, ByVal strCurrentBand As String, ByVal intPotential As Integer, ByVal strPotentialBand As String)
        If dblY + 24 > conBottom Then NewPage()
        objGFX.DrawString(strLabel, New XFont("Arial", 10, XFontStyle.Bold), XBrushes.Black, conLeft, dblY + 3, XStringFormats.TopLeft)
        DrawRatingBox(conLeft + 255, "Current", isenergy, intCurrent, strCurrentBand)
        DrawRatingBox(conLeft + 390, "Potential", isenergy, intPotential, strPotentialBand)
        dblY += 24
    End Sub
    Private Sub DrawRatingBox(ByVal dblX As Double, ByVal strText As String, ByVal isenergy As Boolean, ByVal intRating As Integer, ByVal strBand As String)
        objGFX.DrawRectangle(New XSolidBrush(XColor.FromArgb(ColourBox(isenergy, intRating).ToArgb)), dblX, dblY, 125, 18)
        objGFX.DrawString(strText & " " & intRating & " " & strBand, New XFont("Arial", 10, XFontStyle.Bold), New XSolidBrush(XColor.FromArgb(TextColour(isenergy, strBand).ToArgb)), dblX + 6, dblY + 3, XStringFormats.TopLeft)
    End Sub

    ''' <summary>
    ''' Runs a chart routine into a PNG file in the temporary folder and draws the chart at the
    ''' current line, on a new page when it does not fit on this one; the file goes once read. The
    ''' caller moves on past it.
    ''' </summary>
    Private Sub DrawChart(ByVal objChart As Action(Of String), ByVal dblX As Double, ByVal dblWidth As Double, ByVal dblHeight As Double)
        Dim strFile As String = Path.Combine(writeablepath, "EPC" & Guid.NewGuid.ToString("N") & ".png")
        objChart(strFile)
        Dim objImage As XImage = XImage.FromStream(New MemoryStream(File.ReadAllBytes(strFile)))
        File.Delete(strFile)
        If dblY + dblHeight > conBottom Then NewPage()
        objGFX.DrawImage(objImage, dblX, dblY, dblWidth, dblHeight)
    End Sub

    ''' <summary>
    ''' The lines given that are not empty, joined.
    ''' </summary>
    Private Shared Function JoinLines(ByVal strSeparator As String, ParamArray ByVal astrLines() As String) As String
        Return String.Join(strSeparator, astrLines.Where(Function(strLine) Not String.IsNullOrEmpty(strLine)))
    End Function

End Class
