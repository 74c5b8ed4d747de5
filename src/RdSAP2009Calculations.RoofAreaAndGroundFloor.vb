' Option Compare Text makes every = string test below case-insensitive. The class adjusts a roof
' area by removing rooflight openings in a given location, and derives a ground floor's type,
' assumed insulation and U-value from survey answers. The roof step reads opening areas through
' twelve window index fields that must be assigned before it is called. The floor step fills three
' ByRef outputs, either from fixed U-values or by handing an insulation flag and thickness to
' CalculateGroundFloorUValue.
Option Compare Text

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

    ''' <summary>
    ''' Positions in Energy.Openings for survey windows 1 to 12, read only by RDAdjustRoofArea; as
    ''' Integer fields they hold 0 until assigned.
    ''' </summary>
    Dim intWindow1Index, _
        intWindow2Index, _
        intWindow3Index, _
        intWindow4Index, _
        intWindow5Index, _
        intWindow6Index, _
        intWindow7Index, _
        intWindow8Index, _
        intWindow9Index, _
        intWindow10Index, _
        intWindow11Index, _
        intWindow12Index As Integer

    ''' <summary>
    ''' Returns dblRoofArea unchanged unless the main window area is marked much less or much
    ''' greater than typical. In that case it subtracts the area of every rooflight whose location
    ''' equals strLocation, e.g. roof 50 with rooflight 3 of area 1.2 in that location gives 48.8.
    ''' The result is not clamped at zero.
    ''' </summary>
    Public Function RDAdjustRoofArea(ByVal Reduced As RdSAP2009Data, ByVal Energy As SAP2009Data, ByVal dblRoofArea As Double, ByVal strLocation As String) As Double

        If Reduced.WindowAreaMain = "Much Less than Typical" Or Reduced.WindowAreaMain = "Much Greater than Typical" Then
            ' The opening is only indexed when both conditions hold, so an unassigned index is
            ' read only for a matching rooflight.
            If Reduced.WindowLocation1 = strLocation And Reduced.Rooflight1 = True Then dblRoofArea -= Energy.Openings(intWindow1Index).Area
            If Reduced.WindowLocation2 = strLocation And Reduced.Rooflight2 = True Then dblRoofArea -= Energy.Openings(intWindow2Index).Area
            If Reduced.WindowLocation3 = strLocation And Reduced.Rooflight3 = True Then dblRoofArea -= Energy.Openings(intWindow3Index).Area
            If Reduced.WindowLocation4 = strLocation And Reduced.Rooflight4 = True Then dblRoofArea -= Energy.Openings(intWindow4Index).Area
            If Reduced.WindowLocation5 = strLocation And Reduced.Rooflight5 = True Then dblRoofArea -= Energy.Openings(intWindow5Index).Area
            If Reduced.WindowLocation6 = strLocation And Reduced.Rooflight6 = True Then dblRoofArea -= Energy.Openings(intWindow6Index).Area
            If Reduced.WindowLocation7 = strLocation And Reduced.Rooflight7 = True Then dblRoofArea -= Energy.Openings(intWindow7Index).Area
            If Reduced.WindowLocation8 = strLocation And Reduced.Rooflight8 = True Then dblRoofArea -= Energy.Openings(intWindow8Index).Area
            If Reduced.WindowLocation9 = strLocation And Reduced.Rooflight9 = True Then dblRoofArea -= Energy.Openings(intWindow9Index).Area
            If Reduced.WindowLocation10 = strLocation And Reduced.Rooflight10 = True Then dblRoofArea -= Energy.Openings(intWindow10Index).Area
            If Reduced.WindowLocation11 = strLocation And Reduced.Rooflight11 = True Then dblRoofArea -= Energy.Openings(intWindow11Index).Area
            If Reduced.WindowLocation12 = strLocation And Reduced.Rooflight12 = True Then dblRoofArea -= Energy.Openings(intWindow12Index).Area
        End If

        RDAdjustRoofArea = dblRoofArea

    End Function

    ''' <summary>
    ''' Sets strFloorType from construction and age band, then picks the U-value by floor type.
    ''' dblGroundFloorUValue and strGroundFloorInsulationThicknessAssumed keep the caller's values
    ''' on any path that does not assign them. strGroundFloorInsulationThickness is ByVal, so
    ''' changes to it reach the caller only through the assumed-thickness output.
    ''' </summary>
    Public Sub RDCalculateGroundFloorValues(ByVal strRegion As String, _
                                            ByVal strAgeBand As String, _
                                            ByVal strGroundFloorTypeRDSAP As String, _
                                            ByVal strGroundFloorConstructionRDSAP As String, _
                                            ByVal strGroundFloorInsulationRDSAP As String, _
                                            ByVal strGroundFloorInsulationThickness As String, _
                                            ByVal dblGroundFloorArea As Double, _
                                            ByVal dblGroundFloorPerimeter As Double, _
                                            ByVal dblGroundFloorWallThickness As Double, _
                                            ByRef dblGroundFloorUValue As Double, _
                                            ByRef strFloorType As String, _
                                            ByRef strGroundFloorInsulationThicknessAssumed As String)

        Dim blnAdditionalInsulation As Boolean = False

        ' Timber floors in the later age-band letters F to K are treated as sealed, and earlier
        ' ones as unsealed.
        If strGroundFloorConstructionRDSAP = "Suspended Timber" Then
            If Contains("FGHIJK", strAgeBand) Then
                strFloorType = "Suspended wooden floor - sealed"
            Else
                strFloorType = "Suspended wooden floor - unsealed"
            End If
        ElseIf strGroundFloorConstructionRDSAP = "Suspended Not Timber" Then
            strFloorType = "Suspended floor"
        Else
            strFloorType = "Other floor type"
        End If

        ' A conservatory floor is always computed without added insulation, whatever thickness was
        ' surveyed.
        If strGroundFloorTypeRDSAP = "Conservatory" Then
            blnAdditionalInsulation = False
            strGroundFloorInsulationThickness = s_NA
            dblGroundFloorUValue = CalculateGroundFloorUValue(blnAdditionalInsulation, strGroundFloorInsulationThickness, dblGroundFloorArea, dblGroundFloorPerimeter, Contains(strFloorType, "Suspended"), dblGroundFloorWallThickness)

        ElseIf strGroundFloorTypeRDSAP = "Above Unheated Space" Or strGroundFloorTypeRDSAP = "Fully Exposed" Then

            ' Fixed U-values apply here, and a retro-fitted floor gets 0.5 only in bands A to I.
            ' An age band outside A to K leaves the U-value as passed in.
            If Contains("ABCDEFG", strAgeBand) Then
                If strGroundFloorInsulationRDSAP = "Retro Fitted" Then
                    dblGroundFloorUValue = 0.5
                Else
                    dblGroundFloorUValue = 1.2
                End If
            ElseIf Contains("HI", strAgeBand) Then
                If strGroundFloorInsulationRDSAP = "Retro Fitted" Then
                    dblGroundFloorUValue = 0.5
                Else
                    dblGroundFloorUValue = 0.51
                End If
            ElseIf strAgeBand = "J" Then
                dblGroundFloorUValue = 0.25
            ElseIf strAgeBand = "K" Then
                dblGroundFloorUValue = 0.22
            End If

        ElseIf strGroundFloorTypeRDSAP = "Another Dwelling Below" Or strGroundFloorTypeRDSAP = "Same Dwelling Below" Then
            ' A dwelling below means no heat loss through this floor.
            dblGroundFloorUValue = 0.0

        ElseIf strGroundFloorTypeRDSAP = "Above Partially Heated Space" Then
            dblGroundFloorUValue = 0.7

        Else

            ' AgeBandAB
            If Contains("AB", strAgeBand) Then
                ' With unknown construction, the first branch left strFloorType as "Other floor
                ' type", so old A/B floors are reclassed as unsealed suspended timber. That makes
                ' the suspended flag passed to CalculateGroundFloorUValue true.
                If strGroundFloorConstructionRDSAP = DistributionLossSource_Unknown And Not Contains(strFloorType, "Suspended wooden floor") Then _
                    strFloorType = "Suspended wooden floor - unsealed"


                ' Retro-fitted floors of unknown thickness default to 50mm in bands A to I, 75mm
                ' in J and 100mm in K. A surveyed thickness is kept as given.
                If strGroundFloorInsulationRDSAP = "Retro Fitted" Then
                    blnAdditionalInsulation = True
                    If strGroundFloorInsulationThickness = DistributionLossSource_Unknown Then strGroundFloorInsulationThickness = "50mm"
                Else
                    strGroundFloorInsulationThickness = s_NA
                End If

            ElseIf Contains("CDEFG", strAgeBand) Then
                If strGroundFloorInsulationRDSAP = "Retro Fitted" Then
                    blnAdditionalInsulation = True
                    If strGroundFloorInsulationThickness = DistributionLossSource_Unknown Then strGroundFloorInsulationThickness = "50mm"
                Else
                    strGroundFloorInsulationThickness = s_NA
                End If

            ElseIf strAgeBand = "H" Then
                If strGroundFloorInsulationRDSAP = "Retro Fitted" Then
                    blnAdditionalInsulation = True
                    If strGroundFloorInsulationThickness = DistributionLossSource_Unknown Then strGroundFloorInsulationThickness = "50mm"
                Else
                    ' Without retrofit, band H assumes no insulation only in England and Wales,
                    ' and 25mm elsewhere.
                    If strRegion = "England and Wales" Then
                        strGroundFloorInsulationThickness = s_NA
                    Else
                        blnAdditionalInsulation = True
                        strGroundFloorInsulationThickness = "25mm"
                    End If
                End If

            ElseIf strAgeBand = "I" Then
                If strGroundFloorInsulationRDSAP = "Retro Fitted" Then
                    blnAdditionalInsulation = True
                    If strGroundFloorInsulationThickness = DistributionLossSource_Unknown Then strGroundFloorInsulationThickness = "50mm"
                Else
                    If strRegion = "England and Wales" Then
                        blnAdditionalInsulation = True
                        strGroundFloorInsulationThickness = "25mm"
                    Else
                        blnAdditionalInsulation = True
                        strGroundFloorInsulationThickness = "50mm"
                    End If
                End If

            ElseIf strAgeBand = "J" Then
                ' From band J on, insulation is always assumed, and the band default overrides any
                ' thickness when no retrofit is recorded.
                blnAdditionalInsulation = True
                If strGroundFloorInsulationRDSAP = "Retro Fitted" Then
                    If strGroundFloorInsulationThickness = DistributionLossSource_Unknown Then strGroundFloorInsulationThickness = "75mm"
                Else
                    strGroundFloorInsulationThickness = "75mm"
                End If
            ElseIf strAgeBand = "K" Then
                blnAdditionalInsulation = True
                If strGroundFloorInsulationRDSAP = "Retro Fitted" Then
                    If strGroundFloorInsulationThickness = DistributionLossSource_Unknown Then strGroundFloorInsulationThickness = "100mm"
                Else
                    strGroundFloorInsulationThickness = "100mm"
                End If
            End If

            ' An age band outside A to K reaches here with the flag false and the thickness still
            ' as passed in.
            dblGroundFloorUValue = CalculateGroundFloorUValue(blnAdditionalInsulation, strGroundFloorInsulationThickness, dblGroundFloorArea, dblGroundFloorPerimeter, Contains(strFloorType, "Suspended"), dblGroundFloorWallThickness)
            strGroundFloorInsulationThicknessAssumed = strGroundFloorInsulationThickness
        End If

    End Sub

End Class
