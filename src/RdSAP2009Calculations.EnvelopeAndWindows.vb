' Turns reduced-data survey inputs into full envelope and opening records, appending them to the
' Envelopes and Openings arrays of the SAP data object passed in. Shared counters intEnvCount and
' intOpeningCount, plus intWindowInstance, track how many items have been added. Each counter is
' incremented before the array is grown, so new records land at index 1 upwards.
' RDConvertToInternalDimensions edits whichever envelope was added last, so it must run straight
' after the matching RDAddInternalFloor call. Wall U-values come from a supplied value, from
' database tables, or from a thickness formula for old stone walls, and Option Compare Text makes
' every string comparison here case-insensitive.
Option Compare Text
Option Explicit On

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

    ''' <summary>
    ''' The shared counter is bumped first and then used both as the new EnvelopeCode and as the
    ''' array slot, so the codes and slots stay equal. ReDim Preserve copies the array on every
    ''' call, growing it by exactly one.
    ''' </summary>
    Private Sub RDAddEnvelope(ByRef objData As SAP2009Calculations.SAP2009Data, ByVal objEnv As SAP2009Calculations.SAP2009Data_Envelopes)
        intEnvCount = intEnvCount + 1
        objEnv.EnvelopeCode = intEnvCount
        ReDim Preserve objData.Envelopes(intEnvCount)
        objData.Envelopes(intEnvCount) = objEnv
    End Sub

    ''' <summary>
    ''' Builds an external wall record and returns its array slot through intWallIndex; storey,
    ''' height, perimeter and k-value are zeroed because only the U-value matters for this record.
    ''' </summary>
    Private Sub RDAddExternalWall(ByRef objData As SAP2009Calculations.SAP2009Data, ByRef intWallIndex As Integer, ByVal strName As String,
                                  ByVal strRegion As String, ByVal strAgeBand As String, ByVal strWallConstruction As String,
                                  ByVal strWallInsulation As String, ByVal fWallUValueKnown As Boolean, ByVal dblWallUValue As Double,
                                  ByVal strWallInsulationThickness As String, ByVal dblWallThickness As Double, ByVal fDryLiningPresent As Boolean)

        Dim objEnv As New SAP2009Calculations.SAP2009Data_Envelopes
        objEnv.EnvelopeTypeCode = SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_ExternalWall
        objEnv.Name = strName
        objEnv.Storey = 0
        objEnv.Height = 0
        objEnv.Perimeter = 0
        objEnv.KValue = 0.0#

        ' A known U-value is taken as given; otherwise it is derived from region, age band and
        ' construction, and dblWallThickness only affects the result for stone walls in age bands
        ' A to E.
        If fWallUValueKnown Then
            objEnv.UValue = dblWallUValue
        Else
            objEnv.UValue = RDCalculateWallUValue(strRegion, strAgeBand, strWallConstruction, strWallInsulation, strWallInsulationThickness, dblWallThickness, fDryLiningPresent)
        End If

        RDAddEnvelope(objData, objEnv)
        ' RDAddEnvelope has just incremented intEnvCount, so it now equals the slot of the wall
        ' added above.
        intWallIndex = intEnvCount

    End Sub

    ''' <summary>
    ''' Every roof added here is typed as a flat roof with the caller's area and U-value, whatever
    ''' its name says.
    ''' </summary>
    Private Sub RdAddRoof(ByRef objData As SAP2009Calculations.SAP2009Data, ByRef intRoofIndex As Integer, ByVal strName As String, ByVal dblArea As Double, ByVal dblUValue As Double)
        Dim objEnv As New SAP2009Calculations.SAP2009Data_Envelopes
        objEnv.EnvelopeTypeCode = SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_FlatRoof
        objEnv.Name = strName
        objEnv.Storey = 0
        objEnv.Area = dblArea
        objEnv.Height = 0
        objEnv.Perimeter = 0.0#
        objEnv.KValue = 0.0#
        objEnv.UValue = dblUValue

        RDAddEnvelope(objData, objEnv)
        intRoofIndex = intEnvCount

    End Sub

    ''' <summary>
    ''' Adds one storey's internal floor only if the dwelling actually has that storey, and leaves
    ''' intFloorIndex untouched when it does not.
    ''' </summary>
    Private Sub RDAddInternalFloor(ByRef objData As SAP2009Calculations.SAP2009Data, ByRef intFloorIndex As Integer, ByVal strName As String, ByVal intStorey As Integer, ByVal intNoOfStoreys As Integer, ByVal dblFloorArea As Double, ByVal dblFloorHeight As Double, ByVal dblFloorPerimeter As Double)
        Dim objEnv As New SAP2009Calculations.SAP2009Data_Envelopes
        Dim intCurrentStorey As Integer

        ' intStorey is zero-based while intNoOfStoreys is a count, so one is added before
        ' comparing. For example, storey 2 of a two-storey dwelling gives 3 > 2 and no floor is
        ' added.
        intCurrentStorey = intStorey + 1

        If intNoOfStoreys >= intCurrentStorey Then
            objEnv.EnvelopeTypeCode = SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_InternalFloor
            objEnv.Name = strName
            objEnv.Storey = intStorey
            objEnv.Area = dblFloorArea
            objEnv.Height = dblFloorHeight
            objEnv.Perimeter = dblFloorPerimeter
            objEnv.UValue = 0.0#
            objEnv.KValue = 0.0#

            RDAddEnvelope(objData, objEnv)
            intFloorIndex = intEnvCount

        End If
    End Sub

    ''' <summary>
    ''' Adds the room-in-roof floor unless the age band is the s_NA sentinel. It sits at storey
    ''' index intNoOfStoreys, one above the top zero-based storey, with a fixed 2.45 height. Its
    ''' area goes straight into the running total floor area without any dimension conversion.
    ''' </summary>
    Private Sub RDAddRoofFloor(ByRef objData As SAP2009Calculations.SAP2009Data, ByRef intRoofFloorIndex As Integer, ByVal strName As String, ByVal strAgeBand As String, ByVal intNoOfStoreys As Integer, ByVal dblFloorArea As Double, ByRef dblTFA As Double)
        Dim objEnv As New SAP2009Calculations.SAP2009Data_Envelopes

        If strAgeBand <> s_NA Then
            objEnv.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_InternalFloor
            objEnv.Name = strName
            objEnv.Storey = intNoOfStoreys
            objEnv.Area = dblFloorArea
            objEnv.Height = 2.45
            objEnv.Perimeter = 0.0#
            objEnv.UValue = 0.0#
            objEnv.KValue = 0.0#

            RDAddEnvelope(objData, objEnv)
            intRoofFloorIndex = intEnvCount
            dblTFA = dblTFA + objEnv.Area
        End If


    End Sub

    ''' <summary>
    ''' Roof walls are stored with the external wall envelope type, so later code cannot tell them
    ''' apart from ordinary walls by type alone.
    ''' </summary>
    Private Sub RdAddRoofWall(ByRef objData As SAP2009Calculations.SAP2009Data, ByRef intRoofWallIndex As Integer, ByVal strName As String, ByVal dblArea As Double, ByVal dblUValue As Double)
        Dim objEnv As New SAP2009Calculations.SAP2009Data_Envelopes
        objEnv.EnvelopeTypeCode = SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_ExternalWall
        objEnv.Name = strName
        objEnv.Storey = 0
        objEnv.Area = dblArea
        objEnv.Height = 0
        objEnv.Perimeter = 0.0#
        objEnv.KValue = 0.0#
        objEnv.UValue = dblUValue

        RDAddEnvelope(objData, objEnv)
        intRoofWallIndex = intEnvCount

    End Sub

    ''' <summary>
    ''' Works on objData.Envelopes(intEnvCount), the most recently added envelope, so it must
    ''' directly follow the RDAddInternalFloor call for the same storey. The ratios are computed
    ''' from the totals passed in rather than from that envelope and are returned ByRef. When
    ''' dimensions are not "External", the ratios keep whatever values the caller passed in.
    ''' </summary>
    Private Sub RDConvertToInternalDimensions(ByRef objData As SAP2009Calculations.SAP2009Data, ByVal objRdData As SAP2009Calculations.RdSAP2009Data, ByVal intStorey As Integer, ByVal intNoOfStoreys As Integer, ByRef dblTFA As Double, ByRef dblPratio As Double, ByRef dblAratio As Double, ByVal dblWallThickness As Double, ByVal dblTotalPerimeter As Double, ByVal dblTotalArea As Double)
        Dim intCurrentStorey As Integer

        intCurrentStorey = intStorey + 1

        ' Only externally measured dimensions are scaled, and only for a storey that exists, using
        ' the same 1-based test as RDAddInternalFloor.
        If objRdData.DimensionType = "External" And intNoOfStoreys >= intCurrentStorey Then
            RDCalculateInternalDimensionsRatio(dblPratio, dblAratio, dblWallThickness, dblTotalPerimeter, dblTotalArea, objRdData.DwellingType2)

            objData.Envelopes(intEnvCount).Area = objData.Envelopes(intEnvCount).Area * dblAratio
            objData.Envelopes(intEnvCount).Perimeter = objData.Envelopes(intEnvCount).Perimeter * dblPratio

        End If

        ' The storey's area, converted or not, is added to the running total floor area.
        If intNoOfStoreys >= intCurrentStorey Then
            dblTFA = dblTFA + objData.Envelopes(intEnvCount).Area
        End If

    End Sub

    ''' <summary>
    ''' Maps the internal s_NA sentinel to the display text "N/A" and passes every other value
    ''' through unchanged.
    ''' </summary>
    Function NotApplicableToNA(ByVal strValue As String) As String
        If strValue = s_NA Then
            NotApplicableToNA = "N/A"
        Else
            NotApplicableToNA = strValue
        End If
    End Function

    ''' <summary>
    ''' Uses substring tests on the window description, so secondary and triple glazing also count
    ''' as double glazed here.
    ''' </summary>
    Function RDIsDoubleGlazed(ByVal strWindowType As String) As Boolean
        RDIsDoubleGlazed = False
        If Contains(strWindowType, "Double") Or Contains(strWindowType, "Secondary") Or Contains(strWindowType, "Triple") Then
            RDIsDoubleGlazed = True
        End If
    End Function

    'Need ratios for main dwelling storey wall thickness 
    Sub RDCalculateInternalDimensionsRatio(ByRef dblPratio As Double, ByRef dblAratio As Double, ByVal dblWallThicknessMain As Double, ByVal dblFloorPerimeter As Double, ByVal dblFloorArea As Double, ByVal strDwellingType2 As String)
        'Rating Methodologies Ocotber 2005 A11.9 - A11.13
        'Based on original Excel spreadsheet S39-41
        Dim dblPdash As Double
        ' Each dwelling type removes wall thickness from the external perimeter P and area A
        ' according to how many sides are exposed. Detached example: P=40, A=100, w=0.3 gives
        ' P'=40-2.4=37.6 and A'=100-0.3*37.6-4*0.09=88.36, so the ratios are 0.94 and 0.8836.
        Dim dblP As Double
        Dim dblA As Double
        Dim dblAdash As Double

        dblP = dblFloorPerimeter
        dblA = dblFloorArea

        If strDwellingType2 = "Detached" Then
            dblPdash = dblP - (8 * dblWallThicknessMain)
            dblAdash = dblA - (dblWallThicknessMain * dblPdash) - (4 * dblWallThicknessMain ^ 2)

        ElseIf strDwellingType2 = "Semi-Detached" Or strDwellingType2 = "End-Terrace" Then
            ' The square root needs P² above 8A. Example: P=30, A=50 gives 900 > 400, so
            ' A2=0.5*(30-√500)≈3.82. With w=0.25 that yields P'=28.75 and
            ' A'≈50-0.25*31.91+0.1875≈42.21. Otherwise the simpler linear form below is used.
            If dblP ^ 2 > (8 * dblA) Then
                dblPdash = dblP - (5 * dblWallThicknessMain)
                Dim dblA2 As Double
                dblA2 = 0.5 * (dblP - Math.Sqrt((dblP ^ 2) - (8 * dblA)))
                dblAdash = dblA - dblWallThicknessMain * (dblP + 0.5 * dblA2) + 3 * dblWallThicknessMain ^ 2
            Else
                dblPdash = dblP - (3 * dblWallThicknessMain)
                dblAdash = dblA - (dblWallThicknessMain * dblP) + (3 * dblWallThicknessMain ^ 2)

            End If

        ElseIf strDwellingType2 = "Mid-Terrace" Then
            ' Mid-terrace also divides by P, so a zero perimeter makes the area result non-finite.
            dblPdash = dblP - 2 * dblWallThicknessMain
            dblAdash = dblA - dblWallThicknessMain * (dblP + 2 * dblA / dblP) + 2 * dblWallThicknessMain ^ 2

        ElseIf strDwellingType2 = "Enclosed End-Terrace" Then
            ' The enclosed terrace types use their own fixed multiples of wall thickness, 3 and
            ' 1.5 here, in place of a square-root term.
            dblPdash = dblP - 3 * dblWallThicknessMain
            dblAdash = dblA - 1.5 * dblWallThicknessMain * dblP + 2.25 * dblWallThicknessMain ^ 2

        ElseIf strDwellingType2 = "Enclosed Mid-Terrace" Then
            dblPdash = dblP - dblWallThicknessMain
            dblAdash = dblA - dblWallThicknessMain * (dblA / dblP + 1.5 * dblP) + 1.5 * dblWallThicknessMain ^ 2

        End If
        ' If the dwelling type matches none of the branches, dblPdash and dblAdash stay 0 and both
        ' ratios come out 0. P and A must be non-zero for the divisions to give finite ratios.
        dblPratio = dblPdash / dblP

        dblAratio = dblAdash / dblA

    End Sub

    Function RDCalculateWallThickness(ByVal strRegion As String, ByVal strAgeBand As String, ByVal strWallConstruction As String, ByVal strWallInsulation As String) As Double
        'Rating Methodologies October 2005 Table S3
        Dim dblThickness As Double = 0
        ' The wall thickness is read from a database table, with one column per age band. The
        ' result is treated as metres, since RDCalculateWallUValue multiplies it by 1000.
        Dim strCriteria As String
        Dim strField As String
        Dim strWhere As String
        Dim objResult As Object = Nothing

        ' Unknown insulation is looked up as the as-built row.
        If strWallInsulation = DistributionLossSource_Unknown Then
            strWallInsulation = "As Built"

        ElseIf strWallInsulation = "Filled Cavity plus Internal" Then
            strWallConstruction = "Cavity"
            strWallInsulation = "Filled Cavity"

        ElseIf strWallInsulation = "Filled Cavity plus External" Then
            strWallConstruction = "Cavity"
            strWallInsulation = "Filled Cavity"

        End If

        strCriteria = "991 RdSAP2009-RdSAP_WallThickness"
        ' The column name comes from the age band, e.g. band "C" reads column "AgeBandC".
        strField = "AgeBand" & strAgeBand
        strWhere = "WallConstruction = " & sqlText(strWallConstruction) & " AND WallInsulation = " & sqlText(strWallInsulation)
        ' If no row matches, the thickness stays 0, and only the Scotland additions below can
        ' change it.
        If sqlFindField(strCriteria, strField, objResult, strWhere, Nothing) Then
            dblThickness = NullToDouble(objResult, 0)
        End If


        ' Scottish walls are thickened after the lookup. Any construction starting with "Stone"
        ' gets 0.2 in bands A or B and 0.1 otherwise. Cavity walls get 0.05 unless they are
        ' internally or externally insulated; the remapped filled-cavity cases do receive it.
        If strRegion = "Scotland" Then
            If Left(strWallConstruction, 5) = "Stone" Then
                If Contains("AB", strAgeBand) Then
                    dblThickness = dblThickness + 0.2
                Else
                    dblThickness = dblThickness + 0.1
                End If
            ElseIf strWallConstruction = "Cavity" And strWallInsulation <> "Internal" And strWallInsulation <> "External" Then
                dblThickness = dblThickness + 0.05

            End If

        End If

        RDCalculateWallThickness = dblThickness

    End Function

    Function RDCalculateWallUValue(ByVal strRegion As String, ByVal strAgeBand As String, ByVal strWallConstruction As String, ByVal strWallInsulation As String, ByVal strWallInsulationThickness As String, ByVal dblWallThickness As Double, ByVal fWallDryLiningPresent As Boolean) As Double
        Dim dblNoSarkingUValue As Double = 0.0#
        Dim dblSarkingUValue As Double = 0.0#
        Dim dblUValue As Double = 0.0#
        Dim blnStoneSolidBrick As Boolean = False
        Dim objResult As Object = Nothing
        Dim strWhere As String
        Dim strField As String
        Dim strCriteria As String

        ' Stone walls in bands A to E get a thickness-based U-value, with thickness in
        ' millimetres. For example, 0.5 m granite gives 3.3-0.002*500=2.3.
        If (strWallConstruction = "Stone (Granite or Whin)" Or strWallConstruction = "Stone (Sandstone)") And Contains("ABCDE", strAgeBand) Then
            If strWallConstruction = "Stone (Granite or Whin)" Then
                dblNoSarkingUValue = 3.3 - (0.002 * (dblWallThickness * 1000))
            Else
                dblNoSarkingUValue = 3.0 - (0.002 * (dblWallThickness * 1000))
            End If

            'Table 4, Dry lining refurbishment
            If fWallDryLiningPresent Then
                ' Dry lining adds 0.17 to the thermal resistance: 1/(1/2.3+0.17)≈1.65 for the
                ' example above.
                dblNoSarkingUValue = 1 / ((1 / dblNoSarkingUValue) + 0.17)
            End If

        End If

        ' Insulation is normalised into a table row key. Because this is an ElseIf chain, unknown
        ' insulation becomes "As Built" and skips every external/internal remapping below.
        If strWallInsulation = DistributionLossSource_Unknown Then
            strWallInsulation = "As Built"

        ElseIf (strWallConstruction = "Stone (Granite or Whin)" Or strWallConstruction = "Stone (Sandstone)" Or strWallConstruction = "Solid Brick") And (strWallInsulation = "External" Or strWallInsulation = "Internal") Then
            ' Stone and solid brick with external or internal insulation share one table row, so
            ' the construction name is replaced. As a result, the stone formula and the dry-lining
            ' step further down no longer match this wall.
            strWallConstruction = "Stone/Solid Brick"
            blnStoneSolidBrick = True

        ElseIf strWallConstruction = "Cob" And (strWallInsulation = "External" Or strWallInsulation = "Internal") Then
            blnStoneSolidBrick = True

        ElseIf strWallConstruction = "Cavity" And (strWallInsulation = "External" Or strWallInsulation = "Internal" Or strWallInsulation = "Filled Cavity plus External" Or strWallInsulation = "Filled Cavity plus Internal") Then
            blnStoneSolidBrick = True

        ElseIf strWallConstruction = "System Build" And (strWallInsulation = "External" Or strWallInsulation = "Internal") Then
            blnStoneSolidBrick = True
        End If


        ' For the flagged cases, the insulation thickness picks the row. A cavity wall with
        ' unknown thickness becomes "Filled Cavity" before the 50mm test can catch it. Any other
        ' unknown thickness is treated as 50mm, and an unlisted thickness leaves the insulation
        ' text unchanged.
        If blnStoneSolidBrick Then
            If strWallConstruction = "Cavity" And strWallInsulationThickness = DistributionLossSource_Unknown Then
                strWallInsulation = "Filled Cavity"

            ElseIf strWallInsulationThickness = "50mm" Or strWallInsulationThickness = DistributionLossSource_Unknown Then
                strWallInsulation = "External/Internal, 50mm"

            ElseIf strWallInsulationThickness = "100mm" Then
                strWallInsulation = "External/Internal, 100mm"

            ElseIf strWallInsulationThickness = "150mm" Then
                strWallInsulation = "External/Internal, 150mm"

            End If

        End If


        ' The row is matched on region, construction and insulation, and the column is chosen by
        ' age band. A failed lookup leaves the table value at 0.
        strCriteria = "991 RdSAP2009-RDSAP_WallUValues"
        strField = "AgeBand" & strAgeBand
        strWhere = "Region = " & sqlText(strRegion) & " AND WallConstruction = " & sqlText(strWallConstruction) & " AND WallInsulation = " & sqlText(strWallInsulation)
        If sqlFindField(strCriteria, strField, objResult, strWhere, Nothing) Then
            dblSarkingUValue = NullToDouble(objResult, 0)
            ' Dry lining is applied to the table value only for the original stone or solid brick
            ' names.
            If strWallConstruction = "Stone (Granite or Whin)" Or strWallConstruction = "Stone (Sandstone)" Or strWallConstruction = "Solid Brick" Then
                'Table 4, Dry lining refurbishment
                If fWallDryLiningPresent Then
                    dblSarkingUValue = 1 / ((1 / dblSarkingUValue) + 0.17)
                End If
            End If
        End If

        ' Stone in bands A to D uses only the formula value, band E takes the lower of the formula
        ' and table values, and everything else uses the table value.
        If (strWallConstruction = "Stone (Granite or Whin)" Or strWallConstruction = "Stone (Sandstone)") And Contains("ABCD", strAgeBand) Then
            dblUValue = dblNoSarkingUValue

        ElseIf (strWallConstruction = "Stone (Granite or Whin)" Or strWallConstruction = "Stone (Sandstone)") And strAgeBand = "E" Then
            dblUValue = Minimum(dblNoSarkingUValue, dblSarkingUValue)

        Else
            dblUValue = dblSarkingUValue

        End If

        ' The chosen value is rounded to two decimal places by RoundUp before being returned.
        RDCalculateWallUValue = RoundUp(dblUValue, 2)

    End Function

    ''' <summary>
    ''' Adds a window or rooflight described by a glazing letter, returns its slot through
    ''' intWindowIndex, and updates the caller's ByRef glazing flags and area totals. dblAU
    ''' accumulates the sum of area times U-value.
    ''' </summary>
    Private Sub RDAddWindowNonTypical(ByRef objData As SAP2009Calculations.SAP2009Data, ByRef intWindowIndex As Integer, ByVal strName As String, ByVal strWindowType As String, ByVal fRooflight As Boolean, ByVal strOrientation As String, ByVal fValuesKnown As Boolean, ByVal dblUValue As Double, ByVal dblGValue As Double, ByVal strSource As String, ByVal dblArea As Double, ByRef fTripleGlazed As Boolean, ByRef fDoubleGlazed As Boolean, ByRef fSecondaryGlazed As Boolean, ByRef dblDGArea As Double, ByRef dblSGArea As Double, ByRef dblAU As Double)
        Dim objOpening As New SAP2009Calculations.SAP2009Data_Openings
        Dim intOpeningTypeCode As Integer
        Dim lngOrientationCode As Long
        Dim objResult As Object = Nothing

        intOpeningTypeCode = 0
        lngOrientationCode = 0

        ' Only the first character of the window type is kept; the branches below treat it as a
        ' code A to F.
        strWindowType = Left(strWindowType, 1)

        ' Horizontal rooflights get the below-70 rooflight type and a fixed orientation code.
        ' Every other opening has its orientation looked up by name, and a failed lookup leaves
        ' the code at 0.
        If fRooflight And strOrientation = "Horizontal" Then
            intOpeningTypeCode = sapOpeningType.sapOpeningType_RooflightLessThan70
            lngOrientationCode = lngOrientationNotNorth
        Else
            intOpeningTypeCode = IIf(fRooflight, sapOpeningType.sapOpeningType_RooflightGreaterThan70, sapOpeningType.sapOpeningType_Window)

            'Get orientation code
            If sqlFindField("991 RdSAP2009-SAP_Orientation", "OrientationCode", objResult, "Orientation = " & sqlText(strOrientation), Nothing) Then
                lngOrientationCode = NullToLong(objResult, 0)
            End If

        End If

        objOpening.EnvelopeCode = 0
        objOpening.OpeningTypeCode = intOpeningTypeCode
        objOpening.Name = strName
        objOpening.OrientationCode = lngOrientationCode
        objOpening.SourceCode = IIf(strSource = "BFRC", lngWindowSourceBFRC, lngWindowSourceManufacturer)
        objOpening.FrameFactorKnown = True
        objOpening.FrameFactor = lngFrameFactorAll
        ' A width of 1 with the height set to the area keeps Width*Height equal to the stated
        ' area.
        objOpening.Width = 1.0#
        objOpening.Height = dblArea
        objOpening.Area = dblArea
        objOpening.OverhangWidthCode = 1
        objOpening.OverhangRatio = "None"
        objOpening.Description = "Conversion from RDSAP 2009 Data"

        ' When the values are not known, each letter gets default U and g values, and a rooflight
        ' gets a higher U than a window. Letter B, for example, gives U 2.2 as a rooflight and 2
        ' as a window.
        If strWindowType = "B" Then
            objOpening.ConstructionCode = lngGlazingCodeDoubleGlazedUPVC
            If fValuesKnown Then
                objOpening.UValue = dblUValue
                objOpening.GValue = dblGValue
            Else
                objOpening.UValue = IIf(fRooflight, 2.2, 2)
                objOpening.GValue = REFERENCE_WINDOW_GVALUE
            End If
            fDoubleGlazed = True
        ElseIf Contains("AC", strWindowType) Then
            objOpening.ConstructionCode = lngGlazingCodeDoubleGlazedUPVC
            If fValuesKnown Then
                objOpening.UValue = dblUValue
                objOpening.GValue = dblGValue
            Else
                objOpening.UValue = IIf(fRooflight, 3.3, 3.1)
                objOpening.GValue = 0.76
            End If
            fDoubleGlazed = True
        ElseIf strWindowType = "D" Then
            objOpening.ConstructionCode = lngGlazingCodeSecondaryGlazedUPVC
            If fValuesKnown Then
                objOpening.UValue = dblUValue
                objOpening.GValue = dblGValue
            Else
                objOpening.UValue = IIf(fRooflight, 2.6, 2.4)
                objOpening.GValue = 0.76
            End If
            fSecondaryGlazed = True
        ElseIf strWindowType = "E" Then
            objOpening.ConstructionCode = lngGlazingCodeSingleGlazedWood
            If fValuesKnown Then
                objOpening.UValue = dblUValue
                objOpening.GValue = dblGValue
            Else
                objOpening.UValue = IIf(fRooflight, 5.1, 4.8)
                objOpening.GValue = 0.85
            End If
        ElseIf strWindowType = "F" Then
            objOpening.ConstructionCode = lngGlazingCodeTripleGlazedUPVC
            If fValuesKnown Then
                objOpening.UValue = dblUValue
                objOpening.GValue = dblGValue
            Else
                objOpening.UValue = IIf(fRooflight, 2, 1.8)
                objOpening.GValue = 0.68
            End If
            fTripleGlazed = True

        End If

        ' Every letter other than E, including an unrecognised one, adds to the double-glazed area
        ' total.
        If strWindowType <> "E" Then
            dblDGArea = dblDGArea + objOpening.Area
        Else
            dblSGArea = dblSGArea + objOpening.Area
        End If

        ' For example, a 1.5 m² letter-B window with default values adds 1.5*2=3.0 to dblAU.
        dblAU = dblAU + objOpening.Area * objOpening.UValue

        ' Openings use the same pre-increment, grow-by-one scheme as envelopes, so slots start at
        ' 1 and intWindowIndex equals the new slot.
        intOpeningCount = intOpeningCount + 1
        ReDim Preserve objData.Openings(intOpeningCount)
        objData.Openings(intOpeningCount) = objOpening

        intWindowIndex = intOpeningCount
        intWindowInstance = intWindowInstance + 1

    End Sub

    ''' <summary>
    ''' Adds a window whose glazing code, U and g values are already known, with orientation
    ''' recorded as unknown.
    ''' </summary>
    Private Sub RDAddWindowTypical(ByRef objData As SAP2009Calculations.SAP2009Data, ByRef intWindowIndex As Integer, ByVal strName As String, ByVal lngGlazingCode As Long, ByVal dblUValue As Double, ByVal dblGValue As Double, ByVal strSource As String, ByVal dblArea As Double)
        Dim objOpening As New SAP2009Calculations.SAP2009Data_Openings

        objOpening.EnvelopeCode = 0
        objOpening.OpeningTypeCode = sapOpeningType.sapOpeningType_Window
        objOpening.Name = strName
        objOpening.OrientationCode = lngOrientationUnknown
        objOpening.ConstructionCode = lngGlazingCode
        ' Any source other than "BFRC" is recorded as a manufacturer source.
        objOpening.SourceCode = IIf(strSource = "BFRC", lngWindowSourceBFRC, lngWindowSourceManufacturer)
        objOpening.UValue = dblUValue
        objOpening.GValue = dblGValue
        objOpening.FrameFactorKnown = True
        objOpening.FrameFactor = lngFrameFactorAll
        objOpening.Width = 1.0#
        objOpening.Height = dblArea
        objOpening.Area = objOpening.Width * objOpening.Height
        objOpening.OverhangWidthCode = 1
        objOpening.OverhangRatio = "None"
        objOpening.Description = "Conversion from RDSAP 2009 Data"

        intOpeningCount = intOpeningCount + 1
        ReDim Preserve objData.Openings(intOpeningCount)
        objData.Openings(intOpeningCount) = objOpening

        intWindowIndex = intOpeningCount
        intWindowInstance = intWindowInstance + 1

    End Sub

    ''' <summary>
    ''' Adds a conservatory opening of the caller's opening type. The orientation is recorded as
    ''' unknown and the source as manufacturer.
    ''' </summary>
    Private Sub RDAddWindowConservatory(ByRef objData As SAP2009Calculations.SAP2009Data, ByRef intWindowIndex As Integer, ByVal intOpeningTypeCode As SAP2009Calculations.sapOpeningType, ByVal strName As String, ByVal lngOrientationCode As Long, ByVal lngGlazingCode As Long, ByVal dblUValue As Double, ByVal dblGValue As Double, ByVal dblArea As Double)
        Dim objOpening As New SAP2009Calculations.SAP2009Data_Openings


        objOpening.EnvelopeCode = 0
        objOpening.OpeningTypeCode = intOpeningTypeCode
        objOpening.Name = strName
        objOpening.OrientationCode = lngOrientationUnknown
        objOpening.ConstructionCode = lngGlazingCode
        objOpening.SourceCode = lngWindowSourceManufacturer
        objOpening.UValue = dblUValue
        objOpening.GValue = dblGValue
        objOpening.FrameFactorKnown = True
        objOpening.FrameFactor = lngFrameFactorAll
        objOpening.Width = 1.0#
        objOpening.Height = dblArea
        objOpening.Area = objOpening.Width * objOpening.Height
        objOpening.OverhangWidthCode = 1
        objOpening.OverhangRatio = "None"
        objOpening.Description = "Conversion from RDSAP 2009 Data"

        intOpeningCount = intOpeningCount + 1
        ReDim Preserve objData.Openings(intOpeningCount)
        objData.Openings(intOpeningCount) = objOpening

        intWindowIndex = intOpeningCount
        ' All three window routines advance intWindowInstance, so it counts every opening added
        ' here.
        intWindowInstance = intWindowInstance + 1

    End Sub

End Class
