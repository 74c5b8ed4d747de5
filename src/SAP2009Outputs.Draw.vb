Option Compare Text

Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations
#Region "Constants"
    ' The community heating calculations (SAP2009Outputs.CalculationsCommunityHeating.vb) name the point size and the row
    ' height that the individual heating calculations write as 8 and 10.
    Private Const conPointSizeA As Double = 8
    Private Const conDataSpace As Integer = 10
#End Region
#Region "Subroutines & Functions"
    ''' <summary>
    ''' PDFsharp cannot read the system fonts under Mono, so the fonts come from the resolver
    ''' below, set once before the first report.
    ''' </summary>
    Shared Sub New()
        GlobalFontSettings.FontResolver = New LiberationSansFontResolver
    End Sub
    ''' <summary>
    ''' Draws one cell of text at (intX, intY), anchored top-left, and leaves intY where it is: a
    ''' row is ended by DrawStringY or by the caller. A style of -1 keeps objFont, so the style
    ''' of the first cell of a row carries across it; any other style sets objFont to that style
    ''' and size. fTopCenter centres the text across the page at intY instead. Nothing draws as an
    ''' empty cell.
    ''' </summary>
    Private Sub DrawStringInColour(ByVal objBrush As XBrush, ByVal strText As String, ByVal intX As Integer, ByVal intFontStyle As XFontStyle, ByVal dblFontSize As Double, ByVal fTopCenter As Boolean)
        If intFontStyle <> CType(-1, XFontStyle) Then objFont = New XFont(strFontName, dblFontSize, intFontStyle)
        If fTopCenter Then
            objXRect = New XRect(0, intY, objPage.Width.Point, dblFontSize)
            objGFX.DrawString(If(strText, ""), objFont, objBrush, objXRect, XStringFormats.TopCenter)
        Else
            objGFX.DrawString(If(strText, ""), objFont, objBrush, intX, intY, XStringFormats.TopLeft)
        End If
        ' The page now holds more than its header, so NewPage will start a new one.
        fNewPage = False
    End Sub
    Private Sub DrawString(ByVal strText As String, ByVal intX As Integer, Optional ByVal intFontStyle As XFontStyle = CType(-1, XFontStyle), Optional ByVal dblFontSize As Double = 8, Optional ByVal fTopCenter As Boolean = False)
        DrawStringInColour(XBrushes.Black, strText, intX, intFontStyle, dblFontSize, fTopCenter)
    End Sub
    Private Sub DrawStringRed(ByVal strText As String, ByVal intX As Integer, Optional ByVal intFontStyle As XFontStyle = CType(-1, XFontStyle), Optional ByVal dblFontSize As Double = 8, Optional ByVal fTopCenter As Boolean = False)
        DrawStringInColour(XBrushes.Red, strText, intX, intFontStyle, dblFontSize, fTopCenter)
    End Sub
    Private Sub DrawStringNavy(ByVal strText As String, ByVal intX As Integer, Optional ByVal intFontStyle As XFontStyle = CType(-1, XFontStyle), Optional ByVal dblFontSize As Double = 8, Optional ByVal fTopCenter As Boolean = False)
        DrawStringInColour(XBrushes.Navy, strText, intX, intFontStyle, dblFontSize, fTopCenter)
    End Sub
    Private Sub DrawStringBlue(ByVal strText As String, ByVal intX As Integer, Optional ByVal intFontStyle As XFontStyle = CType(-1, XFontStyle), Optional ByVal dblFontSize As Double = 8, Optional ByVal fTopCenter As Boolean = False)
        DrawStringInColour(XBrushes.Blue, strText, intX, intFontStyle, dblFontSize, fTopCenter)
    End Sub
    Private Sub DrawStringPurple(ByVal strText As String, ByVal intX As Integer, Optional ByVal intFontStyle As XFontStyle = CType(-1, XFontStyle), Optional ByVal dblFontSize As Double = 8, Optional ByVal fTopCenter As Boolean = False)
        DrawStringInColour(XBrushes.Purple, strText, intX, intFontStyle, dblFontSize, fTopCenter)
    End Sub
    Private Sub DrawStringGreen(ByVal strText As String, ByVal intX As Integer, Optional ByVal intFontStyle As XFontStyle = CType(-1, XFontStyle), Optional ByVal dblFontSize As Double = 8, Optional ByVal fTopCenter As Boolean = False)
        DrawStringInColour(XBrushes.Green, strText, intX, intFontStyle, dblFontSize, fTopCenter)
    End Sub
    ''' <summary>
    ''' A section heading on its own row at the left margin, bold navy at the sub-header size.
    ''' The rows below start under it in regular type.
    ''' </summary>
    Private Sub DrawSectionHeading(ByVal strText As String)
        DrawStringNavy(strText, intX, XFontStyle.Bold, dblSubHeaderFontSize)
        objFont = New XFont(strFontName, dblStandardFontSize, XFontStyle.Regular)
        intY += intSubHeaderSpacing
        PageHandler()
    End Sub
    ''' <summary>
    ''' The first cell of a table's heading row, bold at the sub-header size. intY stays, and so
    ''' does the bold font for the -1 cells that follow on the row.
    ''' </summary>
    Private Sub DrawBigHeading(ByVal strText As String)
        DrawString(strText, aCol(1), XFontStyle.Bold, dblSubHeaderFontSize)
    End Sub
    ''' <summary>
    ''' The web address cell of a row, blue and underlined, with a link to it over the text. It
    ''' ends the row.
    ''' </summary>
    Private Sub DrawWebLink(ByVal strURL As String, ByVal intX As Integer, Optional ByVal dblFontSize As Double = 8)
        DrawStringBlue(strURL, intX, XFontStyle.Underline, dblFontSize)
        objXRect = New XRect(intX, intY, objGFX.MeasureString(strURL, objFont).Width, dblFontSize)
        objPdfRect = New PdfRectangle(objGFX.Transformer.WorldToDefaultPage(objXRect))
        objPage.AddWebLink(objPdfRect, strURL)
        intY += intLineSpacing
        PageHandler()
    End Sub
#End Region ' Subroutines & Functions

    ''' <summary>
    ''' The reports ask only for Arial (strFontName). Every request gets Liberation Sans, which has
    ''' Arial's metrics, in the asked weight and slant, from Debian's fonts-liberation2; only the
    ''' certificate's star ratings, which Liberation Sans lacks, ask for DejaVu Sans
    ''' (fonts-dejavu-core).
    ''' </summary>
    Private Class LiberationSansFontResolver
        Implements IFontResolver
        Private Const strFontFolder As String = "/usr/share/fonts/truetype/"

        Public Function ResolveTypeface(ByVal familyName As String, ByVal isBold As Boolean, ByVal isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            If familyName = "DejaVu Sans" Then Return New FontResolverInfo("dejavu/DejaVuSans")
            Dim strFace As String = If(isBold, "Bold", "") & If(isItalic, "Italic", "")
            Return New FontResolverInfo("liberation2/LiberationSans-" & If(strFace = "", "Regular", strFace))
        End Function
        Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
            Return File.ReadAllBytes(strFontFolder & faceName & ".ttf")
        End Function
    End Class
End Class

''' <summary>
''' The Point form of XGraphics.DrawLine that the GDI+ build of PDFsharp has and this package
''' lacks.
''' </summary>
Friend Module XGraphicsPointExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Sub DrawLine(ByVal objGFX As XGraphics, ByVal objPen As XPen, ByVal pt1 As System.Drawing.Point, ByVal pt2 As System.Drawing.Point)
        objGFX.DrawLine(objPen, pt1.X, pt1.Y, pt2.X, pt2.Y)
    End Sub
End Module
