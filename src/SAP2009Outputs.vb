' Builds one PDF report for a SAP 2009 assessment. Save maps the requested output type to a report
' title and an orientation flag, joins the address into one line, sets the document's encryption
' and permissions, and lays out the column grid. It then hands the work to exactly one section
' writer, chosen by the same output type, before writing the file. All drawing and report state
' lives in class fields, so other members of this partial class see the document, header text and
' column positions set here. Option Compare Text makes string comparisons in this file
' case-insensitive, including the Replace call.
Option Compare Text

Imports NLog
Imports System
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Drawing.Drawing2D

Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.Security
Imports PdfSharp.Drawing
Imports PdfSharp.Drawing.Layout

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations
    'UPRN_880 - added reference to Aspose.Pdf.Kit

    Const dblSubHeaderFontSize = 10.0#
    ''' <summary>
    ''' Layout constants in PDF points: margins, line spacings and pen width, plus the width of the
    ''' wide first column that anchors the column grid.
    ''' </summary>
    Const dblStandardFontSize = 8.0#
    Const intTopMargin = 20
    Const intLeftMargin = 20
    Const intHeaderSpacing = 20
    Const intSubHeaderSpacing = 17
    Const intLineSpacing = 10
    Const dblLineWidth = 0.5
    Const intFirstColWidth = 200
    Const intDigits = 4

    Const fShowCoolingGains = True

    ''' <summary>
    ''' Class-level drawing and report state. It persists between calls on the same instance, so a
    ''' second Save starts from whatever the previous one left.
    ''' </summary>
    Dim objGeneral As New SAP2009General
    Dim objDoc As PdfDocument
    Dim objPage As PdfPage
    Dim objGFX As XGraphics = Nothing
    Dim objForm As XForm
    Dim objFormGFX As XGraphics
    Dim objFont As XFont
    Dim objXRect As XRect
    Dim objXPen As XPen
    Dim objRect As System.Drawing.Rectangle
    Dim objPdfRect As PdfRectangle
    Dim objBitmap As Bitmap
    ''' <summary>
    ''' Holds 0 or 1, as set by Save; only the value 0 triggers the 90-character address cut.
    ''' </summary>
    Dim intOrientation As Integer
    Dim intX As Integer
    Dim intX2 As Integer
    Dim intWidth As Integer
    Dim intHeight As Integer
    Dim intBottom As Integer
    Dim intType As sapOutputType
    Dim strSAPVersion As String = Nothing
    Dim strLifespanVersion As String = Nothing
    Dim strReportType As String = Nothing
    Dim strSAPSystem As String
    Dim strAddress As String
    Dim objSurveyDate As Object
    Dim fNewPage As Boolean = True
    Dim intPageNumber As Integer = 0
    ''' <summary>
    ''' Holds 16 elements, but Save fills only indices 1 to 15 and leaves index 0 at zero.
    ''' </summary>
    Dim aCol(15) As Integer

    Dim intMonth As Integer
    Dim strMonth As String
    Dim strOrientation As String
    Dim strHeatingDuration As String


    ''' <summary>
    ''' Shared database scratch fields, reachable by every member of the class rather than local to
    ''' one method.
    ''' </summary>
    Dim dr As SqlDataReader = Nothing
    Dim strTableName As String
    Dim strFieldName As String
    Dim strCriteria As String
    Dim objResult As Object = Nothing
    Dim strOverhangWidth As String
    Dim dblZBlinds As Double
    Dim intIndex, i As Integer

    ''' <summary>
    ''' Produces the whole report in one pass. Steps run in this order: header fields are set,
    ''' PageHandler is called, the connection is opened, one section writer runs, the connection is
    ''' closed, and the document is saved. If a writer throws, the connection still closes, but the
    ''' exception escapes before objDoc.Save, so no file is written.
    ''' </summary>
    Public Sub Save(ByVal strFileName As String, ByVal intOutputType As sapOutputType, ByVal objProject As SAP2009Project, ByVal objData As SAP2009Data, ByRef objCalc As SAP2009Calculations.SAP2009XMLresults, ByRef objCalcDER As SAP2009Calculations.SAP2009XMLresults, ByVal objDataImproved As SAP2009Data, ByVal objIM As SAP2009Improvements, ByVal objEnergyUse As SAP2009EnergyUse, ByVal objBanding As SAP2009EnergyBanding, ByVal objHeatDemand As SAP2009HeatDemand, ByVal objRdData As RdSAP2009Data, Optional ByVal fRdSAP As Boolean = False)
        intType = intOutputType

        'Determine documemt name, i.e. SAP report type
        If fRdSAP Then
            ' Both branches use the same SAP version string. They differ only in the lifespan
            ' version, which for RdSAP is derived from SAP_VERSION.
            strSAPVersion = SAP_VERSION
            ' With Option Compare Text in force, this replacement matches "SAP 2009" in any letter
            ' case.
            strLifespanVersion = Replace(SAP_VERSION, "SAP 2009", "RDSAP 2009")
        Else
            strSAPVersion = SAP_VERSION
            strLifespanVersion = LIFESPAN_VERSION
        End If

        ' The Select has no Case Else. An unlisted output type leaves strReportType and
        ' intOrientation as an earlier call left them, or at Nothing and 0 on a fresh instance.
        Select Case intOutputType
            Case sapOutputType.InputOnly
                ' IIf evaluates both branches and returns Object, and the & below turns that
                ' result into a string.
                strReportType = IIf(fRdSAP, "SAP2009 Expanded Data", "SAP 2009 Input Data")
                intOrientation = 0
            Case sapOutputType.InputImprove
                strReportType = IIf(fRdSAP, "SAP2009 Expanded Data", "SAP 2009 Input Data") & " with Improvements Applied"
                intOrientation = 0
            Case sapOutputType.HeatDemandOnly
                strReportType = "Calculation of Heat Demand"
                intOrientation = 1
            Case sapOutputType.FEEOnly
                strReportType = "Calculation of Fabric Energy Efficiency"
                intOrientation = 1
            Case sapOutputType.EnergyRatingsOnly
                strReportType = "Calculation of Energy Ratings"
                intOrientation = 1
            Case sapOutputType.DEREmissionsOnly
                strReportType = "Calculation of Dwelling Emissions"
                intOrientation = 1
            Case sapOutputType.TERCalculations
                strReportType = "Calculation of Target Emissions"
                intOrientation = 1
            Case sapOutputType.CalcPlusImprove
                strReportType = "Calculation of Energy Ratings with Improvements Applied"
                intOrientation = 1
            Case sapOutputType.EnergyRatingsSummary
                strReportType = "Calculation of Costs, Emissions and Primary Energy"
                intOrientation = 1
            Case sapOutputType.EnergyRatingsPlusImprove
                strReportType = "Calculation of Costs, Emissions and Primary Energy with Improvements Applied"
                intOrientation = 1
            Case sapOutputType.Summary
                strReportType = "Calculation Summary"
                intOrientation = 0
            Case sapOutputType.BRegCheckList
                strReportType = "Regulations Compliance"
                intOrientation = 0
            Case sapOutputType.Overheating
                strReportType = "Summer Overheating Assessment"
                intOrientation = 0
            Case sapOutputType.ZCHCertificate
                strReportType = "Zero Carbon Home Certificate"
                intOrientation = 0
            Case sapOutputType.Improvements
                strReportType = "Improvement Measures"
                intOrientation = 0
            Case sapOutputType.EPCData
                strReportType = "EPC Data"
                intOrientation = 0
            Case sapOutputType.inputRDSAP
                strReportType = "Reduced Input Data"
                intOrientation = 0
            Case sapOutputType.inputRDSAPApplied
                strReportType = "Reduced Input Data with Improvements Applied"
                intOrientation = 0
            Case sapOutputType.Improvements2RDSAP
                strReportType = "Improvement Measures"
                intOrientation = 0
            Case sapOutputType.Improvements2RDSAPNI
                strReportType = "Improvement Measures"
                intOrientation = 0
            Case sapOutputType.BoilerDetailsRDSAP
                strReportType = "Product Details"
                intOrientation = 0
            Case sapOutputType.FGHRSDetailsRDSAP
                strReportType = "Product Details"
                intOrientation = 0
            Case sapOutputType.WWHRSDetailsRDSAP
                strReportType = "Product Details"
                intOrientation = 0
        End Select

        'Get Report details
        strSAPSystem = objData.SAPSystem

        ' Address parts are appended with ", " only when present. In VB, comparing a string with
        ' Nothing treats "" as equal, so both empty and Nothing parts are skipped. For orientation
        ' 0 the joined text is then cut to its first 90 characters; shorter text is left
        ' unchanged.
        strAddress = objProject.Address1
        If objProject.Address2 <> Nothing Then
            strAddress = strAddress & ", " & objProject.Address2
        End If
        If objProject.Address3 <> Nothing Then
            strAddress = strAddress & ", " & objProject.Address3
        End If
        If objProject.Town <> Nothing Then
            strAddress = strAddress & ", " & objProject.Town
        End If
        If objProject.PostCode <> Nothing Then
            strAddress = strAddress & ", " & objProject.PostCode
        End If
        'Maximum 90 chars for headers
        If intOrientation = 0 Then strAddress = Left(strAddress, 90)

        objSurveyDate = objProject.SurveyDate

        'Create PDF document
        objDoc = New PdfDocument

        ' The owner password with these flags allows printing, including full-quality printing,
        ' and form filling. It blocks modification, annotation, page assembly and content
        ' extraction. Encryption is 128-bit.
        With objDoc.SecuritySettings
            .OwnerPassword = "OWNER_PASSWORD_PLACEHOLDER"
            .PermitPrint = True
            .PermitFullQualityPrint = True
            .PermitModifyDocument = False
            .PermitAnnotations = False
            .PermitFormsFill = True
            .PermitAssembleDocument = False
            .PermitExtractContent = False
            .PermitAccessibilityExtractContent = False
            .DocumentSecurityLevel = PdfDocumentSecurityLevel.Encrypted128Bit
        End With


        ' Builds cumulative x positions for the columns. For example, column 1 starts at 20 and
        ' column 2 at 220, past the 200-point first column. Each later column adds intColWidth, so
        ' aCol(3) is 220 + intColWidth and aCol(15) is 220 + 13 * intColWidth.
        aCol(1) = intLeftMargin
        aCol(2) = aCol(1) + ((1) * intFirstColWidth)
        aCol(3) = aCol(2) + intColWidth
        aCol(4) = aCol(3) + intColWidth
        aCol(5) = aCol(4) + intColWidth
        aCol(6) = aCol(5) + intColWidth
        aCol(7) = aCol(6) + intColWidth
        aCol(8) = aCol(7) + intColWidth
        aCol(9) = aCol(8) + intColWidth
        aCol(10) = aCol(9) + intColWidth
        aCol(11) = aCol(10) + intColWidth
        aCol(12) = aCol(11) + intColWidth
        aCol(13) = aCol(12) + intColWidth
        aCol(14) = aCol(13) + intColWidth
        aCol(15) = aCol(14) + intColWidth

        ' Runs after the header fields and columns are ready and before any section writer, so it
        ' can use them.
        PageHandler()

        ' The connection is opened before the Try, so the Finally only runs once the open has
        ' succeeded.
        sqlOpenConnection()
        Try

        ' Related output types share one writer. SaveCalculations receives intOutputType to tell
        ' its eight cases apart, while the input pair and the RdSAP input pair each rely on the
        ' cases above.
        Select Case intOutputType
            Case sapOutputType.InputOnly, sapOutputType.InputImprove
                SaveInputData(objProject, objData, objCalc)
            Case sapOutputType.HeatDemandOnly, sapOutputType.FEEOnly, sapOutputType.EnergyRatingsOnly, sapOutputType.DEREmissionsOnly, sapOutputType.TERCalculations, sapOutputType.CalcPlusImprove, sapOutputType.EnergyRatingsSummary, sapOutputType.EnergyRatingsPlusImprove
                SaveCalculations(intOutputType, objData, objCalc)
            Case sapOutputType.Summary
                SaveSummary(objData, objDataImproved)
            Case sapOutputType.BRegCheckList
                SaveBRegs(objData, objCalc, objCalcDER)
            Case sapOutputType.Overheating
                SaveOverheating(objData, objCalc)
            Case sapOutputType.ZCHCertificate
                SaveZCHCertificate(objData, objCalc)
            Case sapOutputType.Improvements
                SaveImprovements(objData, objCalc, objIM)
            Case sapOutputType.EPCData
                SaveEPCDataRDSAP(objData, objCalc, objEnergyUse, objBanding, objIM, objHeatDemand)
            Case sapOutputType.inputRDSAP, sapOutputType.inputRDSAPApplied
                SaveInputDataRDSAP(objProject, objRdData, objCalc)
            Case sapOutputType.Improvements2RDSAP
                SaveImprovementsRDSAP(objData, objCalc, objIM)
            Case sapOutputType.Improvements2RDSAPNI
                SaveImprovementsRDSAPNI(objData, objCalc, objIM)
            Case sapOutputType.BoilerDetailsRDSAP
                SaveBoilerDetails(objData)
            Case sapOutputType.FGHRSDetailsRDSAP
                SaveFGHRSDetails(objData)
            Case sapOutputType.WWHRSDetailsRDSAP
                SaveWWHRSDetails(objData)
        End Select

        Finally
            ' Runs whether or not the section writer throws, so the connection never outlives this
            ' call.
            sqlCloseConnection()
        End Try

        ' Reached only when the section writer finished without an exception; the file is written
        ' with the security settings applied above.
        objDoc.Save(strFileName)
    End Sub

End Class
