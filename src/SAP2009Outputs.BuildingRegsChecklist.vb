' Draws the building-regulations checklist page of the SAP 2009 report onto the current PDF page,
' in ten sections from TER/DER through to key features. It uses the page cursor and drawing state
' that the partial class shares with its other parts (intX, intX2, intY, objGFX, objXPen, aCol).
' Each row puts a label at aCol(1), evidence at aCol(2) and a Yes/No verdict at aCol(9); plain
' DrawString draws cells that share a line, and DrawStringY draws the last cell of each line.
' Inputs come from objData and from calculated fields of objCalc. objCalc._fStoragePresent is
' written in section 5 and read again by the hot-water controls in section 6, so those sections
' must stay in that order. Option Compare Text makes every string = and <> below case-insensitive,
' which matters for the many literal matches on fuel, subtype and ventilation names.
Option Compare Text

Imports PdfSharp.Drawing

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    ''' <summary>
    ''' objData supplies the dwelling's inputs, and objCalc supplies calculated fields and also
    ''' receives _fStoragePresent. objCalcDER is only handed on to SaveBREGS_MainHeating. Drawing
    ''' starts at the current intY, which the sub edits directly before the first row.
    ''' </summary>
    Private Sub SaveBRegs(ByVal objData As SAP2009Data, ByRef objCalc As SAP2009XMLresults, ByVal objCalcDER As SAP2009XMLresults)
        ' The arrays are dimensioned (5), giving indices 0 to 5. Only 1 to 5 are used, one per
        ' element group: walls, party walls, floors, roofs, and curtain walls with openings. Index
        ' 0 marks envelope types that are skipped. The Double arrays start at zero, so the sums
        ' and the Math.Max running highest need no seeding.
        Dim strElement(5) As String
        Dim dblTotalArea(5) As Double, dblTotalUA(5) As Double, dblAvgU(5) As Double
        Dim dblLimitU(5) As Double, dblLimitHighestU(5) As Double, dblHighestU(5) As Double
        Dim dblSFPLimit As Double
        Dim fPass As Boolean, fPassElement As Boolean
        Dim dblDHUmin As Double
        Dim strMH_Dom_Ind As String, strMH_Dom_Min As String
        Dim intColNumber As Integer
        Dim strMCSText As String
        Dim dblMainEff As Double, dblMainHPER As Double, dblMainMaxHPER As Double

        Dim strBoilerTextUsed As String

        Dim fCommunityChp As Boolean
        Dim strSFPText As String
        Dim fBoilerIntCompliant As Boolean, fBoilerIntCompliant2 As Boolean
        Dim dblSHWarea As Double
        Dim objEnvelope As SAP2009Data_Envelopes, objOpenElement As SAP2009Data_Openings
        Dim dblCurtainWallU As Double

        Dim fMVHRCompliant As Boolean
        Dim objEnvelopeDER As SAP2009Data_Envelopes, objOpeningsDER As SAP2009Data_Openings

        Dim strMainControlType As String, fMainControlsCompliant As Boolean
        Dim dblStorageVolumeLitres As Double
        Dim dblDWHRfactor As Double, dblSHWwkLoss As Double

        dblDHUmin = 0
        dblMainEff = 0
        dblMainMaxHPER = 0
        dblMainHPER = 0

        dblDWHRfactor = 0
        dblSHWwkLoss = 0

        ' Strings start as Nothing, so the "<> Nothing" tests and the += appends in the SFP list
        ' treat them as empty until a helper call or a branch fills them.
        strMH_Dom_Ind = Nothing
        strMH_Dom_Min = Nothing
        strMCSText = Nothing
        strBoilerTextUsed = Nothing
        strSFPText = Nothing
        strMainControlType = Nothing

        fPassElement = False
        fCommunityChp = False
        fBoilerIntCompliant = False
        fBoilerIntCompliant2 = False
        fMainControlsCompliant = False
        fMVHRCompliant = False

        dblSFPLimit = 0

        ' A curtain-wall U of 0 means none has been seen, and the openings loop checks it to
        ' decide whether openings displace curtain-wall area. When several curtain-wall envelopes
        ' exist, only the last one's U-value is kept.
        dblCurtainWallU = 0
        dblStorageVolumeLitres = 0



        ' The page cursor is moved up 5 units before the red note and down 2 after it; these
        ' direct intY edits do not go through NewLine.
        intY -= 5

        DrawStringYRed("NOTE: This report covers items included within the SAP calculation.  It is not a complete report of regulations compliance.", aCol(1), XFontStyle.Bold, 8, False)
        intY += 2

        ' HEADINGS
        '**********************************************************************************
        DrawBigHeading("Check")
        ' The column headings fix the layout used by every row: evidence at aCol(2), the highest
        ' U-value at aCol(4) and the Yes/No verdict at aCol(9).
        DrawString("Evidence", aCol(2), CType(-1, XFontStyle), 8, False)
        DrawStringY("Compliant", aCol(9), CType(-1, XFontStyle), 8, False)
        '**********************************************************************************
        '**********************************************************************************
        ' 1. TER and DER
        '**********************************************************************************
        DrawSectionHeading("1. TER and DER")
        ' Carbon emission rate
        '**********************************************************************************
        DrawString("Target Carbon Dioxide Emission Rate (TER)", aCol(1), XFontStyle.Regular, 8, False)
        DrawStringY(CStr(objData.TERRating) & " kg/m²", aCol(2), CType(-1, XFontStyle), 8, False)

        DrawString("Dwelling Carbon Dioxide Emission Rate (DER)", aCol(1), CType(-1, XFontStyle), 8, False)
        DrawString(CStr(objData.DERrating) & " kg/m²", aCol(2), CType(-1, XFontStyle), 8, False)
        ' DER passes when it is no greater than TER, so an equal pair such as 20.5 and 20.5 prints
        ' Yes.
        DrawStringY(BooleanToYesNo(objData.DERrating <= objData.TERRating), aCol(9), CType(-1, XFontStyle), 8, False)

        NewLine()

        ' Fabric U-values
        '**********************************************************************************
        DrawSectionHeading("2. Fabric U-Values")
        DrawString("Element", aCol(1), XFontStyle.Underline, 8, False)
        DrawString("Average", aCol(2), CType(-1, XFontStyle), 8, False)
        DrawStringY("Highest", aCol(4), CType(-1, XFontStyle), 8, False)
        strElement(5) = Nothing

        ' U-value SAP outputs
        '**********************************************************************************
        For Each objEnvelope In objData.Envelopes
            ' strElement is used for recording walls, doors and windows
            Select Case objEnvelope.EnvelopeTypeCode

                ' Each recognised envelope type picks its column and sets that column's average
                ' and highest-U limits. Both limits are reassigned, with the same constants, for
                ' every matching envelope. External walls take their average limit from
                ' TARGET_WALL_UVALUE.
                Case sapEnvelopeType.sapEnvelopeType_ExternalWall
                    intColNumber = 1
                    strElement(intColNumber) = "External Walls"
                    dblLimitU(intColNumber) = TARGET_WALL_UVALUE
                    dblLimitHighestU(1) = 0.7

                Case sapEnvelopeType.sapEnvelopeType_PartyWall
                    intColNumber = 2
                    strElement(intColNumber) = "Party Walls"
                    dblLimitU(intColNumber) = 0.2
                    dblLimitHighestU(intColNumber) = 0.2

                Case sapEnvelopeType.sapEnvelopeType_ExposedFloor, sapEnvelopeType.sapEnvelopeType_GroundFloor
                    intColNumber = 3
                    strElement(intColNumber) = "Floors"
                    dblLimitU(intColNumber) = 0.25
                    dblLimitHighestU(intColNumber) = 0.7

                Case sapEnvelopeType.sapEnvelopeType_FlatRoof, sapEnvelopeType.sapEnvelopeType_PitchedRoof
                    intColNumber = 4
                    strElement(intColNumber) = "Roofs"
                    dblLimitU(intColNumber) = 0.2
                    dblLimitHighestU(intColNumber) = 0.35

                ' Curtain walling shares column 5 with the openings, and the openings loop sets
                ' the same 2 and 3.3 limits.
                Case sapEnvelopeType.sapEnvelopeType_CurtainWalling
                    intColNumber = 5
                    strElement(intColNumber) = "Curtain Walls"
                    dblLimitU(intColNumber) = 2
                    dblLimitHighestU(intColNumber) = 3.3
                    dblCurtainWallU = objEnvelope.UValue

                ' Any other envelope type gets column 0 and is left out of every sum below.
                Case Else
                    intColNumber = 0

            End Select

            ' These area-weighted sums feed the average below. For example, walls of 50 m² at 0.30
            ' and 30 m² at 0.25 give UA 15 + 7.5 = 22.5 over 80 m². That is an average of 0.28125
            ' and a highest U of 0.30.
            If intColNumber > 0 Then
                ' section sums
                dblTotalArea(intColNumber) += objEnvelope.Area
                dblTotalUA(intColNumber) += objEnvelope.UValue * objEnvelope.Area
                dblHighestU(intColNumber) = Math.Max(dblHighestU(intColNumber), objEnvelope.UValue)
            End If

        Next    ' end of U-values

        ' Every opening, door or window, is pooled into column 5, and its label and limits are
        ' reassigned on each pass.
        For Each objOpenElement In objData.Openings
            ' element is used for recording walls, doors and windows
            intColNumber = 5

            If dblCurtainWallU > 0 Then
                strElement(intColNumber) = "Openings and Curtain Walls"
            Else
                strElement(intColNumber) = "Openings"
            End If

            dblLimitU(intColNumber) = 2
            dblLimitHighestU(intColNumber) = 3.3

            ' section sums
            If dblCurtainWallU > 0 Then
                ' When curtain walling exists, each opening's area is first removed at the
                ' curtain-wall U and then added back at its own U, so openings replace that much
                ' curtain wall. A 40 m² curtain wall at 1.8 (UA 72) with a 10 m² window at 1.4
                ' gives area 40 - 10 + 10 = 40 and UA 72 - 18 + 14 = 68. The average is then 1.7.
                dblTotalArea(intColNumber) -= (objOpenElement.Area)
                dblTotalUA(intColNumber) -= (dblCurtainWallU * objOpenElement.Area)
            End If
            dblTotalArea(intColNumber) += (objOpenElement.Area)
            dblTotalUA(intColNumber) += (objOpenElement.UValue * objOpenElement.Area)
            ' The highest U covers curtain walling and openings together, so a single opening
            ' above 3.3 fails the whole column.
            dblHighestU(intColNumber) = Math.Max(dblHighestU(intColNumber), objOpenElement.UValue)

        Next    ' end of U-values


        ' U-value SAP outputs
        '**********************************************************************************
        For intColNumber = 1 To 5
            ' Columns with no area are neither printed nor tested, which also keeps the division
            ' below away from zero.
            If dblTotalArea(intColNumber) > 0 Then

                dblAvgU(intColNumber) = dblTotalUA(intColNumber) / dblTotalArea(intColNumber)
                ' Both conditions must hold: the area-weighted average within dblLimitU, and the
                ' worst single element within dblLimitHighestU. The test uses the unrounded
                ' figures; the RoundUp calls below only shape the printed text.
                fPass = (dblAvgU(intColNumber) <= dblLimitU(intColNumber) And dblHighestU(intColNumber) <= dblLimitHighestU(intColNumber))

                DrawString(strElement(intColNumber), aCol(1), XFontStyle.Regular, 8, False)
                ' Each evidence cell shows the figure through RoundUp to 2 places, followed by its
                ' limit in brackets, for example "(max 0.25)" for floors.
                DrawString(CStr(RoundUp(dblAvgU(intColNumber), 2)) & " (max " & CStr(dblLimitU(intColNumber)) & ")", aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(CStr(RoundUp(dblHighestU(intColNumber), 2)) & " (max " & CStr(dblLimitHighestU(intColNumber)) & ")", aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(BooleanToYesNo(fPass), aCol(9), CType(-1, XFontStyle), 8, False)

            End If

        Next

        NewLine()

        ' Air permeability
        '**********************************************************************************
        DrawSectionHeading("3. Design Air Permeability")

        ' An assumed permeability is always reported compliant. Otherwise the printed figure is
        ' dblField17, but the limit applies to PressureTestValue, and exactly 10 passes.
        If objData.PressureTestType = PRESSURE_TEST_ASSUMED Then
            ' An assumed test shows dblField17 tagged "(Assumed)" and draws no maximum row.
            DrawString("Design Air Permeability at 50 Pascals", aCol(1), XFontStyle.Regular, 8, False)
            DrawString(CStr(objCalc.dblField17) & " (Assumed)", aCol(2), CType(-1, XFontStyle), 8, False)
            DrawStringY("Yes", aCol(9), CType(-1, XFontStyle), 8, False)
        Else
            DrawString("Design Air Permeability at 50 Pascals", aCol(1), XFontStyle.Regular, 8, False)
            DrawStringY(CStr(objCalc.dblField17), aCol(2), CType(-1, XFontStyle), 8, False)

            DrawString("Maximum Permitted", aCol(1), CType(-1, XFontStyle), 8, False)
            DrawString(CStr(10.0), aCol(2), CType(-1, XFontStyle), 8, False)
            DrawStringY(BooleanToYesNo(objData.PressureTestValue <= 10), aCol(9), CType(-1, XFontStyle), 8, False)
        End If


        NewLine()

        ' Heating system efficiency
        ' minimum in Appendix N
        '**********************************************************************************

        SaveBREGS_MainHeating(objCalcDER, objData.PrimaryHeatingType, objData.PrimaryHeatingFuel, objData.BoilerSelect, objData.BoilerType, objData.BoilerOptions, _
                              objData.HetasApproved, objData.BoilerDescription, objData.PrimaryHeatingGroup, objData.BoilerCode, objData.HeatingCodePrimary, _
                              strMCSText, strBoilerTextUsed, strMH_Dom_Ind, dblDHUmin, strMH_Dom_Min, fBoilerIntCompliant, dblMainMaxHPER, dblMainHPER)

        ' The heading is drawn after SaveBREGS_MainHeating because the values printed here come
        ' from the variables handed to that call: strMCSText, strBoilerTextUsed, strMH_Dom_Ind,
        ' strMH_Dom_Min, dblDHUmin, fBoilerIntCompliant and the two HPER figures. dblDHUmin
        ' doubles as a selector. The values -2 and -1 pick special layouts below, and any other
        ' value is the minimum efficiency percentage.
        DrawSectionHeading("4. Heating Efficiency")

        ' The "(1)" numbering appears only when a second main system is reported further down.
        If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            DrawString("Main Heating System (1)", aCol(1), XFontStyle.Regular, 8, False)
        Else
            DrawString("Main Heating System", aCol(1), XFontStyle.Regular, 8, False)
        End If

        'output to report heating fuel, type and efficiency
        If IsMH_Community(objData.PrimaryHeatingType) Then
            ' community
            ' main1
            DrawString(strMH_Dom_Ind, aCol(2), CType(-1, XFontStyle), 8, False)
            ' Community main heating prints only strMH_Dom_Ind and a blank verdict cell, and makes
            ' no efficiency test.
            DrawStringY(" ", aCol(9), CType(-1, XFontStyle), 8, False)
        Else    ' other main heating types (not community)

            ' With dblDHUmin = -2, the fuel and descriptions are listed, and nothing is drawn in
            ' the verdict column for this system.
            If dblDHUmin = -2 Then
                ' main1
                DrawStringY("Fuel = " & objData.PrimaryHeatingFuel, aCol(2), CType(-1, XFontStyle), 8, False)
                ' VB string comparison treats Nothing and an empty string as equal, so either one
                ' skips this line.
                If strBoilerTextUsed <> Nothing Then
                    DrawStringY(strBoilerTextUsed, aCol(2), CType(-1, XFontStyle), 8, False)
                End If
                DrawStringY(strMH_Dom_Ind, aCol(2), CType(-1, XFontStyle), 8, False)
                If strMH_Dom_Min <> Nothing Then
                    DrawStringY(strMH_Dom_Min, aCol(2), CType(-1, XFontStyle), 8, False)
                End If
            Else
                ' With dblDHUmin = -1, the verdict is always No, drawn on the same line as
                ' strMH_Dom_Ind. In this branch strBoilerTextUsed is printed without the emptiness
                ' check the other branches use.
                If dblDHUmin = -1 Then
                    ' main1
                    DrawStringY("Fuel = " & objData.PrimaryHeatingFuel, aCol(2), CType(-1, XFontStyle), 8, False)
                    DrawStringY(strBoilerTextUsed, aCol(2), CType(-1, XFontStyle), 8, False)
                    DrawString(strMH_Dom_Ind, aCol(2), CType(-1, XFontStyle), 8, False)
                    DrawStringY("No", aCol(9), CType(-1, XFontStyle), 8, False)
                    If strMH_Dom_Min <> Nothing Then
                        DrawStringY(strMH_Dom_Min, aCol(2), CType(-1, XFontStyle), 8, False)
                    End If

                Else
                    ' main 1
                    DrawStringY("Fuel = " & objData.PrimaryHeatingFuel, aCol(2), CType(-1, XFontStyle), 8, False)
                    If strBoilerTextUsed <> Nothing Then
                        DrawStringY(strBoilerTextUsed, aCol(2), CType(-1, XFontStyle), 8, False)
                    End If
                    DrawStringY(strMH_Dom_Ind, aCol(2), CType(-1, XFontStyle), 8, False)
                    If strMH_Dom_Min <> Nothing Then
                        DrawStringY(strMH_Dom_Min, aCol(2), CType(-1, XFontStyle), 8, False)
                    End If

                    ' main 1 HPER for cogen types
                    If IsBoilerEfficiencySourceDatabase_Cogen(objData.BoilerSelect) Then
                        ' Micro-cogeneration is judged on HPER rather than efficiency. It passes
                        ' when dblMainHPER does not exceed dblMainMaxHPER, so equal values print
                        ' Yes.
                        DrawStringY("HPER = " & CStr(dblMainHPER), aCol(2), CType(-1, XFontStyle), 8, False)
                        DrawString("Maximum Permitted = " & CStr(dblMainMaxHPER), aCol(2), CType(-1, XFontStyle), 8, False)
                        DrawStringY(BooleanToYesNo(dblMainHPER <= dblMainMaxHPER), aCol(9), CType(-1, XFontStyle), 8, False)
                    Else    ' main 1 not cogen
                        ' The efficiency starts as the entered BoilerEfficiency. Only gas database
                        ' boilers and the cooker database source pass it through
                        ' ConvertSEDBUK2009_W2A before display and test; that call also receives
                        ' the hot-water type.
                        dblMainEff = objData.BoilerEfficiency   ' "Efficiency" 
                        If IsBoilerEfficiencySourceDatabase_Gas(objData.BoilerSelect) Or objData.BoilerSelect = BOILER_SOURCE_DATABASE_COOKER Then
                            dblMainEff = ConvertSEDBUK2009_W2A(objData.PrimaryHeatingFuel, objData.BoilerSelect, objData.BoilerCode,
                                                                objData.HotWaterHeatingType,
                                                                objData.BoilerEfficiency)
                        End If
                        DrawStringY("Efficiency = " & CStr(dblMainEff) & "%" & strMCSText, aCol(2), CType(-1, XFontStyle), 8, False)
                        DrawString("Minimum Permitted = " & CStr(dblDHUmin) & "%", aCol(2), CType(-1, XFontStyle), 8, False)
                        ' Efficiency passes at or above the minimum, so 88 against a minimum of 88
                        ' prints Yes and 87.9 prints No. strMCSText is appended after the percent
                        ' sign on the evidence line.
                        DrawStringY(BooleanToYesNo(dblMainEff >= dblDHUmin), aCol(9), CType(-1, XFontStyle), 8, False)
                    End If

                End If    ' end of main 1 but not full electric
            End If

        End If    ' not community main 1

        NewLine()

        ' solid line
        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        ' A thin Gainsboro rule spans intX to intX2 at the current intY; each rule drawn in this
        ' sub builds a new pen.
        objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))

        NewLine()

        ' --------------------------------------
        ' if two main heating systems
        ' --------------------------------------


        If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then

            ' The second system reuses the same output variables, so system 1's values must
            ' already be drawn before this call overwrites them. The call passes the "2" fields
            ' but shares PrimaryHeatingType. Literal zeros take the place of the HPER variables.
            SaveBREGS_MainHeating(objCalcDER, objData.PrimaryHeatingType, objData.PrimaryHeatingFuel2, objData.BoilerSelect2, objData.BoilerType2, objData.BoilerOptions2, _
                                  objData.HetasApproved2, objData.BoilerDescription2, objData.PrimaryHeatingGroup2, objData.BoilerCode2, objData.HeatingCodePrimary2, _
                                  strMCSText, strBoilerTextUsed, strMH_Dom_Ind, dblDHUmin, strMH_Dom_Min, fBoilerIntCompliant2, 0, 0)

            ' System 2 always gets its own numbered row, and, unlike system 1, it has no community
            ' branch.
            DrawString("Main Heating System (2)", aCol(1), XFontStyle.Regular, 8, False)

            ' fraction elec
            If dblDHUmin = -2 Then
                ' main2
                DrawStringY("Fuel = " & objData.PrimaryHeatingFuel2, aCol(2), CType(-1, XFontStyle), 8, False)
                If strBoilerTextUsed <> Nothing Then
                    DrawStringY(strBoilerTextUsed, aCol(2), CType(-1, XFontStyle), 8, False)
                End If
                DrawStringY(strMH_Dom_Ind, aCol(2), CType(-1, XFontStyle), 8, False)
                If strMH_Dom_Min <> Nothing Then
                    DrawStringY(strMH_Dom_Min, aCol(2), CType(-1, XFontStyle), 8, False)
                End If
                ' Unlike the same case for system 1, the -2 case here writes a blank verdict cell.
                DrawStringY(" ", aCol(9), CType(-1, XFontStyle), 8, False)

            Else    ' not fraction elec main 2
                If dblDHUmin = -1 Then
                    ' main2
                    DrawStringY("Fuel = " & objData.PrimaryHeatingFuel2, aCol(2), CType(-1, XFontStyle), 8, False)
                    DrawStringY(strBoilerTextUsed, aCol(2), CType(-1, XFontStyle), 8, False)
                    DrawString(strMH_Dom_Ind, aCol(2), CType(-1, XFontStyle), 8, False)
                    DrawStringY("No", aCol(9), CType(-1, XFontStyle), 8, False)
                    If strMH_Dom_Min <> Nothing Then
                        DrawStringY(strMH_Dom_Min, aCol(2), CType(-1, XFontStyle), 8, False)
                    End If
                Else

                    ' main2
                    DrawStringY("Fuel = " & objData.PrimaryHeatingFuel2, aCol(2), CType(-1, XFontStyle), 8, False)
                    If strBoilerTextUsed <> Nothing Then
                        DrawStringY(strBoilerTextUsed, aCol(2), CType(-1, XFontStyle), 8, False)
                    End If
                    DrawStringY(strMH_Dom_Ind, aCol(2), CType(-1, XFontStyle), 8, False)
                    If strMH_Dom_Min <> Nothing Then
                        DrawStringY(strMH_Dom_Min, aCol(2), CType(-1, XFontStyle), 8, False)
                    End If

                    ' System 2 has no cogeneration branch. Its efficiency follows the same
                    ' conversion rule as system 1, using the "2" fields and the shared
                    ' HotWaterHeatingType.
                    dblMainEff = objData.BoilerEfficiency2   ' "Efficiency"
                    If IsBoilerEfficiencySourceDatabase_Gas(objData.BoilerSelect2) Or objData.BoilerSelect2 = BOILER_SOURCE_DATABASE_COOKER Then
                        dblMainEff = ConvertSEDBUK2009_W2A(objData.PrimaryHeatingFuel2, objData.BoilerSelect2, objData.BoilerCode2, objData.HotWaterHeatingType, objData.BoilerEfficiency2)
                    End If
                    DrawStringY("Efficiency = " & CStr(dblMainEff) & "%" & strMCSText, aCol(2), CType(-1, XFontStyle), 8, False)
                    DrawString("Minimum Permitted = " & CStr(dblDHUmin) & "%", aCol(2), CType(-1, XFontStyle), 8, False)
                    DrawStringY(BooleanToYesNo(dblMainEff >= dblDHUmin), aCol(9), CType(-1, XFontStyle), 8, False)
                End If
            End If    ' end of main 2 fraction electric

            NewLine()

            ' solid line
            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))

            NewLine()

        End If   ' end of main 2


        ' end of Main heating system efficiency reporting
        '**********************************************************************************

        ' Secondary system reporting
        '**********************************************************************************
        DrawString("Secondary Heating System", aCol(1), XFontStyle.Regular, 8, False)
        ' Option Compare Text makes this match "None" in any letter case; any other value,
        ' including an empty one, takes the Else path.
        If objData.SecondaryHeatingType = "None" Then
            DrawString("None", aCol(2), CType(-1, XFontStyle), 8, False)
            DrawStringY(" ", aCol(9), CType(-1, XFontStyle), 8, False)
        Else
            DrawStringY("Fuel = " & objData.SecondaryHeatingType, aCol(2), CType(-1, XFontStyle), 8, False)

            ' -2 is the default no-minimum marker. Electric secondary heating keeps it, so no
            ' efficiency test is made.
            dblDHUmin = -2
            If IsMH_Fuel_Electric(objData.SecondaryHeatingType) Then
                dblDHUmin = -2
            Else    ' other fuels
                If IsMH_Fuel_Gas(objData.SecondaryHeatingType) Then
                    ' A sealed live-effect fire is matched through Contains on the subtype, while
                    ' the decor and flueless cases need the whole subtype to match. A test method
                    ' of "*BS 7977-1" also sets the 45% minimum, whatever the subtype.
                    If Contains(objData.SecondaryHeatingSubType, "Live effect gas fire (sealed to chimney)") Or objData.GasFireTestMethod = "*BS 7977-1" Then
                        dblDHUmin = 45
                    Else    ' other gas types
                        If objData.SecondaryHeatingSubType = "Decor effect gas fire (open to chimney)" Or objData.SecondaryHeatingSubType = "Gas fire (flueless)" Then
                            dblDHUmin = -2
                        Else
                            ' Every other gas subtype gets a 63% minimum.
                            dblDHUmin = 63
                        End If    ' end of special cases
                    End If    ' end of gases
                Else
                    If IsMH_Fuel_Oil(objData.SecondaryHeatingType) Then
                        ' Oil secondary heating has a flat 60% minimum, whatever its subtype.
                        dblDHUmin = 60
                    Else    ' fuel in solid section
                        ' Two cases never assign dblDHUmin here: a solid-fuel subtype not listed,
                        ' and a fuel that is not electric, gas, oil or solid. dblDHUmin then keeps
                        ' the -2 marker set above, so no minimum is shown or tested below.
                        If IsMH_Fuel_Solid(objData.SecondaryHeatingType) Then
                            ' Solid-fuel minimums follow the exact subtype text. An open grate
                            ' gets 37 and an open fire with back boiler and no radiators gets 50.
                            ' A closed room heater gets 65. A closed heater with back boiler gets
                            ' 75 for wood pellets and 67 otherwise. Pellet stoves, with or without
                            ' boiler, get 65.
                            If objData.SecondaryHeatingSubType = "Open fire, grate" Then
                                dblDHUmin = 37
                            Else
                                If objData.SecondaryHeatingSubType = "Open fire, back boiler, no rads" Then
                                    dblDHUmin = 50
                                Else    ' solid fuel types
                                    If objData.SecondaryHeatingSubType = "Closed room htr" Then
                                        dblDHUmin = 65
                                    Else    ' solid fuel types not open or closed fires
                                        If objData.SecondaryHeatingSubType = "Closed room htr, back boiler, no rads" Then
                                            If objData.SecondaryHeatingType = "Wood pellets" Then
                                                dblDHUmin = 75
                                            Else
                                                dblDHUmin = 67
                                            End If
                                        Else    ' remaining stoves
                                            If objData.SecondaryHeatingSubType = "Stove, pellet fired" Then
                                                dblDHUmin = 65
                                            Else
                                                If objData.SecondaryHeatingSubType = "Stove, pellet fired, boiler, no rads" Then
                                                    dblDHUmin = 65
                                                End If
                                            End If    ' end of stoves
                                        End If    ' end closed fires
                                    End If    ' end open and closed rooms fires
                                End If
                            End If    ' end of solid fuel types
                        End If    ' end solid fuels
                    End If    ' end of oil
                End If    ' end of other gases
            End If    ' end of electric fire

            ' With no minimum, the subtype is shown and the verdict cell is left blank.
            If dblDHUmin = -2 Then
                DrawString(objData.SecondaryHeatingSubType, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawStringY(" ", aCol(9), CType(-1, XFontStyle), 8, False)
            Else
                'output manufacturers details
                If IsBoilerEfficiencySourceManufacturer(objData.GasFireSelect) Then
                    ' Any manufacturer source other than the SEDBUK 2005 text is labelled as
                    ' SEDBUK 2009 data.
                    If objData.GasFireSelect = "Manufacturers Data - SEDBUK 2005" Then
                        strBoilerTextUsed = "Data from Manufacturer (SEDBUK 2005)"
                    Else
                        strBoilerTextUsed = "Data from Manufacturer (SEDBUK 2009)"
                    End If

                    ' Manufacturer entries show make and model; otherwise the subtype text is
                    ' shown in that position.
                    strMH_Dom_Ind = objData.GasFireManufacturer & ", " & objData.GasFireModel
                Else    ' not manufacturer
                    ' strBoilerTextUsed still holds the main heating system's text at this point,
                    ' so it is cleared to keep that text off the secondary row.
                    strBoilerTextUsed = Nothing
                    strMH_Dom_Ind = objData.SecondaryHeatingSubType
                End If    ' end of manufacturer

                If strBoilerTextUsed <> Nothing Then
                    DrawStringY(strBoilerTextUsed, aCol(2), CType(-1, XFontStyle), 8, False)
                End If
                DrawStringY(strMH_Dom_Ind, aCol(2), CType(-1, XFontStyle), 8, False)
                ' The test-method line appears only when a method is recorded.
                If objData.GasFireTestMethod <> Nothing Then
                    DrawStringY("Tested to " & objData.GasFireTestMethod, aCol(2), CType(-1, XFontStyle), 8, False)
                End If
                DrawStringY("Efficiency = " & CStr(objData.GasFireEfficiency) & "%", aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString("Minimum Permitted = " & CStr(dblDHUmin) & "%", aCol(2), CType(-1, XFontStyle), 8, False)
                ' GasFireEfficiency is the value compared for every fuel that has a minimum, oil
                ' and solid fuel included. A 63% appliance against a 63% minimum prints Yes.
                DrawStringY(BooleanToYesNo(objData.GasFireEfficiency >= dblDHUmin), aCol(9), CType(-1, XFontStyle), 8, False)
            End If

        End If    ' end of not none secondary
        NewLine()

        ' 5. Cylinder insulation
        '**********************************************************************************
        DrawSectionHeading("5. Cylinder Insulation")
        DrawString("Hot Water Storage", aCol(1), XFontStyle.Regular, 8, False)

        'output storage data
        If IsWH_FromCombi(objData.HotWaterHeatingType) Or IsWH_FromStorageCombi(objData.HotWaterHeatingType) Then
            ' Combi and storage-combi hot water never count as a cylinder, whatever volume was
            ' entered.
            objCalc._fStoragePresent = False
        Else
            If objData.HotWaterStorageLossKnown Then
                ' With a known loss, storage counts as present whatever the volume.
                objCalc._fStoragePresent = True
                ' manufacturer keyed loss
                If objData.HotWaterVolume = TB_SOURCE_OTHER Then
                    ' TB_SOURCE_OTHER selects the free-typed volume. Otherwise Val reads the
                    ' leading number of the chosen volume text, giving 0 when the text has none.
                    dblStorageVolumeLitres = objData.OtherHotWaterVolume
                Else
                    dblStorageVolumeLitres = Val(objData.HotWaterVolume)
                End If

                ' dblDWHRfactor holds the declared cylinder loss in kWh/day; this section prints
                ' and tests it as "Cylinder Loss".
                dblDWHRfactor = objData.HotWaterStorageLossFactor

            Else    'not manufacturer keyed loss
                If objData.HotWaterVolume <> Nothing Then

                    objCalc._fStoragePresent = True
                    'recalculate and round up for report
                    dblStorageVolumeLitres = objCalc.dblField50
                    dblDWHRfactor = objCalc.dblField51 * objCalc.dblField50 * objCalc.dblField52
                    If IsWH_FromCPSU(objData.HotWaterHeatingType) Or IsWH_FromElectricCPSU(objData.HotWaterHeatingType) _
                                                       Or IsWH_FromThermalStore(objData.HotWaterHeatingType) Then
                        dblDWHRfactor = dblDWHRfactor * 1.22
                    End If
                    dblDWHRfactor = RoundUp(dblDWHRfactor, 2)
                    ' A computed loss of 0 or less means no cylinder, even though a volume was
                    ' entered.
                    objCalc._fStoragePresent = dblDWHRfactor > 0
                Else
                    objCalc._fStoragePresent = False
                End If    ' end of no stored volume

            End If    ' end of known or unknown loss

        End If    ' end of Combis

        ' _fStoragePresent is written on objCalc, a ByRef argument, so the caller sees it too, and
        ' the hot-water controls in section 6 read it again.
        If objCalc._fStoragePresent = False Then
            DrawString("No Cylinder", aCol(2), CType(-1, XFontStyle), 8, False)
            DrawStringY(" ", aCol(9), CType(-1, XFontStyle), 8, False)
        Else
            If IsWH_FromCPSU(objData.HotWaterHeatingType) _
                                         Or IsWH_FromElectricCPSU(objData.HotWaterHeatingType) _
                                         Or IsWH_FromThermalStore(objData.HotWaterHeatingType) Then
                ' The permitted loss is k × (0.2 + 0.051 × V^(2/3)), with V the volume in litres.
                ' k is 1.6 for CPSUs, electric CPSUs, thermal stores and solid or wood
                ' water-heating fuel, and 1.15 otherwise. For 125 litres, 125^(2/3) = 25 and 0.2 +
                ' 1.275 = 1.475. That gives 1.69625 with 1.15, or 2.36 with 1.6.
                dblSHWwkLoss = 1.6 * (0.2 + 0.051 * (dblStorageVolumeLitres ^ (2 / 3)))
            Else
                If IsMH_Fuel_Solid(objData.WaterHeatingFuel) Or IsMH_Fuel_Wood(objData.WaterHeatingFuel) Then
                    dblSHWwkLoss = 1.6 * (0.2 + 0.051 * (dblStorageVolumeLitres ^ (2 / 3)))
                Else
                    dblSHWwkLoss = 1.15 * (0.2 + 0.051 * (dblStorageVolumeLitres ^ (2 / 3)))
                End If
            End If

            ' The limit, and on the computed path the loss too, are rounded before the comparison.
            ' A declared loss is compared as entered, and equal values pass.
            dblSHWwkLoss = RoundUp(dblSHWwkLoss, 2)

            DrawStringY("Cylinder Loss = " & CStr(dblDWHRfactor) & " kWh/day", aCol(2), CType(-1, XFontStyle), 8, False)
            DrawString("Maximum Permitted = " & CStr(dblSHWwkLoss) & " kWh/day", aCol(2), CType(-1, XFontStyle), 8, False)
            DrawStringY(BooleanToYesNo(dblDWHRfactor <= dblSHWwkLoss), aCol(9), CType(-1, XFontStyle), 8, False)

            NewLine()

            ' solid line
            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))

            NewLine()

            ' pipework insulated regs
            DrawString("Primary Pipework Insulated", aCol(1), CType(-1, XFontStyle), 8, False)

            ' For these water-heating sources, the pipe-insulation flag serves as both the
            ' evidence and the verdict.
            If IsWH_FromMainHeating(objData.HotWaterHeatingType) Or _
                                                IsWH_FromSecondaryHeating(objData.HotWaterHeatingType) Or _
                                                IsWH_FromHeatPump(objData.HotWaterHeatingType) Or IsWH_FromThermalStore(objData.HotWaterHeatingType) _
                                                 Or IsWH_FromCirculator(objData.HotWaterHeatingType) Or IsWH_BoilerCirculator(objData.HotWaterHeatingType) _
                                                 Or IsWH_RangeCooker(objData.HotWaterHeatingType) Or IsWH_FromGasBackBoiler(objData.HotWaterHeatingType) Then
                DrawString(BooleanToYesNo(objData.PipeInsulationPresent), aCol(2), CType(-1, XFontStyle), 8, False)
                DrawStringY(BooleanToYesNo(objData.PipeInsulationPresent), aCol(9), CType(-1, XFontStyle), 8, False)

            Else
                ' Community hot water is assumed insulated and always passes.
                If IsWH_FromCommunityScheme(objData.HotWaterHeatingType) Or IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then
                    DrawString("Yes (Assumed)", aCol(2), CType(-1, XFontStyle), 8, False)
                    DrawStringY("Yes", aCol(9), CType(-1, XFontStyle), 8, False)
                Else
                    ' Any other source prints "No Primary Pipework" and draws no verdict cell.
                    DrawStringY("No Primary Pipework", aCol(2), CType(-1, XFontStyle), 8, False)
                End If
            End If
        End If    ' End of storage present

        NewLine()

        If objData.SolarHeatingPresent Then
            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))

            NewLine()

            ' The solar minimum is 0.8 × dblField43, rounded to whole litres. For example,
            ' dblField43 = 180 gives 144, and a dedicated volume of exactly 144 passes.
            dblSHWarea = RoundUp(0.8 * objCalc.dblField43, 0)

            DrawString("Solar Hot Water Cylinder", aCol(1), XFontStyle.Regular, 8, False)
            ' The dedicated volume comes from objData, while the minimum comes from the
            ' calculation result.
            DrawStringY("Dedicated Solar Volume = " & CStr(objData.SolarHeatingStorageVolume) & " Litres", aCol(2), CType(-1, XFontStyle), 8, False)
            DrawString("Minimum Allowed = " & CStr(dblSHWarea) & " Litres", aCol(2), CType(-1, XFontStyle), 8, False)
            DrawStringY(BooleanToYesNo(objData.SolarHeatingStorageVolume >= dblSHWarea), aCol(9), CType(-1, XFontStyle), 8, False)

            NewLine()
        End If

        ' 6. Controls
        '**********************************************************************************
        '**********************************************************************************
        ' Space heating controls
        '**********************************************************************************

        SaveBREGS_MainHeatingControls(objCalc, objData.DwellingType1, objData.PrimaryHeatingType, objData.PrimaryHeatingFuel, objData.BoilerOptions, objData.PrimaryHeatingGroup, _
                                      objData.HeatingSystemControlType, objData.CommunityHeatingControlType, _
                                      strMainControlType, fMainControlsCompliant)

        ' The controls row draws strMainControlType and fMainControlsCompliant as left by
        ' SaveBREGS_MainHeatingControls, which runs before this heading.
        DrawSectionHeading("6. Controls")

        If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            DrawString("Space Heating Controls (1)", aCol(1), XFontStyle.Regular, 8, False)
        Else
            DrawString("Space Heating Controls", aCol(1), XFontStyle.Regular, 8, False)
        End If
        DrawString(strMainControlType, aCol(2), CType(-1, XFontStyle), 8, False)
        DrawStringY(BooleanToYesNo(fMainControlsCompliant), aCol(9), CType(-1, XFontStyle), 8, False)

        NewLine()

        objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
        objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))

        NewLine()

        If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
            ' The second call overwrites the same two variables, so system 1's row must be drawn
            ' first. It uses the "2" fuel, options, group and control type, but shares the
            ' dwelling type, heating type and community control type.
            SaveBREGS_MainHeatingControls(objCalc, objData.DwellingType1, objData.PrimaryHeatingType, objData.PrimaryHeatingFuel2, objData.BoilerOptions2, objData.PrimaryHeatingGroup2, _
                                      objData.HeatingSystemControlType2, objData.CommunityHeatingControlType, _
                                      strMainControlType, fMainControlsCompliant)
            DrawString("Space Heating Controls (2)", aCol(1), XFontStyle.Regular, 8, False)
            DrawString(strMainControlType, aCol(2), CType(-1, XFontStyle), 8, False)
            DrawStringY(BooleanToYesNo(fMainControlsCompliant), aCol(9), CType(-1, XFontStyle), 8, False)

            NewLine()

            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))

            NewLine()

        End If

        '**********************************************************************************
        ' Hot water controls
        '**********************************************************************************

        DrawString("Hot Water Controls", aCol(1), XFontStyle.Regular, 8, False)

        ' This test depends on section 5 having set objCalc._fStoragePresent, so the two sections
        ' must keep this order.
        If objCalc._fStoragePresent = False Then
            DrawString("No Cylinder", aCol(2), CType(-1, XFontStyle), 8, False)
            DrawStringY(" ", aCol(9), CType(-1, XFontStyle), 8, False)
        Else
            ' CPSUs always report a cylinderstat and pass, without reading CylinderStatPresent.
            If IsWH_FromCPSU(objData.HotWaterHeatingType) _
                                         Or IsWH_FromElectricCPSU(objData.HotWaterHeatingType) Then
                DrawString("Cylinderstat", aCol(2), CType(-1, XFontStyle), 8, False)
                DrawStringY("Yes", aCol(9), CType(-1, XFontStyle), 8, False)
            Else
                ' For other cylinders, the recorded CylinderStatPresent flag serves as both
                ' evidence and verdict.
                DrawString(IIf(objData.CylinderStatPresent, "Cylinderstat", "No Cylinderstat"), aCol(2), CType(-1, XFontStyle), 8, False)
                DrawStringY(BooleanToYesNo(objData.CylinderStatPresent), aCol(9), CType(-1, XFontStyle), 8, False)
            End If

            ' VB's And binds tighter than Or, so the main-heating clause forms one group (from
            ' main heating, group not 6, not cogen), and each Or term qualifies on its own. Combis
            ' count only with their matching FGHRS close-coupled store flag, and heat pumps only
            ' when they are not a dry system. When no term matches, no timer row is drawn.
            If IsWH_FromMainHeating(objData.HotWaterHeatingType) And _
                objData.PrimaryHeatingGroup <> 6 And Not IsBoilerEfficiencySourceDatabase_Cogen(objData.BoilerSelect) _
                                       Or IsWH_FromSecondaryHeating(objData.HotWaterHeatingType) _
                                       Or (objData.HotWaterHeatingType = "From combi boiler" And objData.FGHRSCloseCoupledStore1) _
                                       Or (objData.HotWaterHeatingType = "From combi boiler (second)" And objData.FGHRSCloseCoupledStore2) _
                                       Or IsWH_FromStorageCombi(objData.HotWaterHeatingType) _
                                       Or IsWH_FromCPSU(objData.HotWaterHeatingType) _
                                       Or IsWH_FromElectricCPSU(objData.HotWaterHeatingType) _
                                       Or (IsWH_FromHeatPump(objData.HotWaterHeatingType) And Not IsMH_HeatPumpDrySystem(objData.BoilerType)) _
                                       Or IsWH_FromThermalStore(objData.HotWaterHeatingType) _
                                       Then

                DrawString(IIf(objData.TimerPresent, "Independent Timer for DHW", "No Independent Timer for DHW"), aCol(2), CType(-1, XFontStyle), 8, False)
                DrawStringY(BooleanToYesNo(objData.TimerPresent), aCol(9), CType(-1, XFontStyle), 8, False)
            End If

        End If    ' cylinder thermostat and timer

        NewLine()

        ' The interlock row appears only when SaveBREGS_MainHeating set the first system's flag,
        ' and BoilerInterlock serves as both evidence and verdict.
        If fBoilerIntCompliant Then

            objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
            objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))

            NewLine()

            DrawString("Boiler Interlock", aCol(1), XFontStyle.Regular, 8, False)
            DrawString(BooleanToYesNo(objData.BoilerInterlock), aCol(2), CType(-1, XFontStyle), 8, False)
            DrawStringY(BooleanToYesNo(objData.BoilerInterlock), aCol(9), CType(-1, XFontStyle), 8, False)

            NewLine()

        End If    ' end of boiler interlock

        ' 7. Low energy lights
        '**********************************************************************************
        DrawSectionHeading("7. Low Energy Lights")

        DrawString("Percentage of Fixed Lights with Low Energy Fittings", aCol(1), XFontStyle.Regular, 8, False)
        DrawStringY(CStr(objData.PercentLowEnergyLights) & "%", aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString("Minimum Permitted", aCol(1), CType(-1, XFontStyle), 8, False)
        DrawString(CStr(75) & "%", aCol(2), CType(-1, XFontStyle), 8, False)
        ' Exactly 75% passes; the printed minimum and the test use the same literal.
        DrawStringY(BooleanToYesNo(objData.PercentLowEnergyLights >= 75), aCol(9), CType(-1, XFontStyle), 8, False)

        NewLine()

        ' 8. Mechanical ventilation
        '**********************************************************************************

        ' Specific fan power
        If objData.VentilationType = "Mechanical extract (centralised)" Then
            ' Centralised extract, positive input and MVHR each report the single SFPValue against
            ' their own limit (0.7, 0.5 and 1.5). MVHR also sets the heat-recovery efficiency
            ' flag.
            dblSFPLimit = 0.7
            strSFPText = CStr(objData.SFPValue)
            fPassElement = objData.SFPValue <= dblSFPLimit

        ElseIf IsMEVdecentralised(objData.VentilationType) Then
            ' decentralised mech vents
            dblSFPLimit = 0.7
            ' Decentralised fans start as passing, and each fan with a positive SFP is appended to
            ' a comma list. The first kitchen fan sets the flag directly; later fans are tested
            ' only while it is still true, so one failure sticks. Fans at 0 are skipped, so with
            ' all six at 0 the text stays empty and the row passes. Kitchen 0.5 and other 0.8 give
            ' "0.5, 0.8" and No.
            fPassElement = True

            If objData.KitchenSFP1 > 0 Then
                strSFPText += CStr(objData.KitchenSFP1)
                fPassElement = objData.KitchenSFP1 <= dblSFPLimit
            End If
            If objData.KitchenSFP2 > 0 Then
                If strSFPText <> Nothing Then
                    strSFPText += ", "
                End If
                strSFPText += CStr(objData.KitchenSFP2)
                If fPassElement Then fPassElement = objData.KitchenSFP2 <= dblSFPLimit
            End If
            If objData.KitchenSFP3 > 0 Then
                If strSFPText <> Nothing Then
                    strSFPText += ", "
                End If
                strSFPText += CStr(objData.KitchenSFP3)
                If fPassElement Then fPassElement = objData.KitchenSFP3 <= dblSFPLimit
            End If

            If objData.OtherSFP1 > 0 Then
                If strSFPText <> Nothing Then
                    strSFPText += ", "
                End If
                strSFPText += CStr(objData.OtherSFP1)
                If fPassElement Then fPassElement = objData.OtherSFP1 <= dblSFPLimit
            End If
            If objData.OtherSFP2 > 0 Then
                If strSFPText <> Nothing Then
                    strSFPText += ", "
                End If
                strSFPText += CStr(objData.OtherSFP2)
                If fPassElement Then fPassElement = objData.OtherSFP2 <= dblSFPLimit
            End If
            If objData.OtherSFP3 > 0 Then
                If strSFPText <> Nothing Then
                    strSFPText += ", "
                End If
                strSFPText += CStr(objData.OtherSFP3)
                If fPassElement Then fPassElement = objData.OtherSFP3 <= dblSFPLimit
            End If

        Else
            If objData.VentilationType = "Positive input (from outside)" Then
                dblSFPLimit = 0.5
                strSFPText = CStr(objData.SFPValue)
                fPassElement = objData.SFPValue <= dblSFPLimit

            Else    ' everything else
                If IsMVHR(objData.VentilationType) Then

                    dblSFPLimit = 1.5
                    strSFPText = CStr(objData.SFPValue)

                    fPassElement = objData.SFPValue <= dblSFPLimit

                    ' MVHR efficiency passes at 70% or more, separately from the SFP result, and
                    ' each result gets its own verdict row.
                    fMVHRCompliant = objData.MVHRValue >= 70
                End If

            End If   ' not centralised output
        End If    ' not decentralised mech vents

        DrawSectionHeading("8. Mechanical Ventilation")

        ' non applicable for intermittent extract fans or passive stack or natural vent

        If IsMVnoHR(objData.VentilationType) Then
            ' IsMVnoHR is tested before dblSFPLimit, so these types always print "No", even when a
            ' limit was set above.
            DrawString(objData.VentilationType, aCol(1), XFontStyle.Regular, 8, False)
            DrawStringY("No", aCol(9), CType(-1, XFontStyle), 8, False)
        Else
            ' dblSFPLimit stays 0 when no branch above recognised the ventilation type, and the
            ' section then prints "None".
            If dblSFPLimit = 0 Then
                DrawString("None", aCol(1), XFontStyle.Regular, 8, False)
                DrawStringY(" ", aCol(9), CType(-1, XFontStyle), 8, False)
            Else
                'fans SFP
                DrawString(objData.VentilationType, aCol(1), XFontStyle.Regular, 8, False)
                ' For decentralised systems strSFPText lists every fan, and the single limit shown
                ' applies to each value.
                DrawStringY("Specific Fan Power = " & strSFPText, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString("Maximum Permitted = " & CStr(dblSFPLimit), aCol(2), CType(-1, XFontStyle), 8, False)
                DrawStringY(BooleanToYesNo(fPassElement), aCol(9), CType(-1, XFontStyle), 8, False)
                ' MVHR
                If IsMVHR(objData.VentilationType) Then

                    NewLine()

                    objXPen = New XPen(XColor.FromKnownColor(XKnownColor.Gainsboro), 0.5)
                    objGFX.DrawLine(objXPen, New Point(intX, intY), New Point(intX2, intY))

                    NewLine()

                    ' The printed 70 matches the threshold used to set fMVHRCompliant.
                    DrawStringY("MVHR Efficiency = " & CStr(objData.MVHRValue) & "%", aCol(2), CType(-1, XFontStyle), 8, False)
                    DrawString("Minimum Permitted = " & CStr(70.0) & "%", aCol(2), CType(-1, XFontStyle), 8, False)
                    DrawStringY(BooleanToYesNo(fMVHRCompliant), aCol(9), CType(-1, XFontStyle), 8, False)

                End If    ' not MVHR
            End If    ' not zero specification
        End If    ' end of no mech or passive vent or natural vent

        NewLine()

        ' 9. Summertime temperature
        '**********************************************************************************
        ' overheating risk band
        DrawSectionHeading("9. Summertime Temperature")

        DrawString("Overheating Risk (" & objData.ITRegion & ")", aCol(1), XFontStyle.Regular, 8, False)
        ' A dwelling without the overheating check shows "Not Assessed" and a blank verdict.
        If Not objData.ITPresent Then
            DrawString("Not Assessed", aCol(2), CType(-1, XFontStyle), 8, False)
            DrawStringY(" ", aCol(9), CType(-1, XFontStyle), 8, False)
        Else
            DrawString(objData.ITBand, aCol(2), CType(-1, XFontStyle), 8, False)
            ' Only a band equal to "High", in any letter case, fails; every other text, including
            ' an empty band, passes.
            DrawStringY(BooleanToYesNo(IIf(objData.ITBand = "High", False, True)), aCol(9), CType(-1, XFontStyle), 8, False)
        End If

        NewLine()

        ' 10. Key features
        '**********************************************************************************
        DrawSectionHeading("10. Key Features")

        ' Each qualifying element gets its own row, so two external walls under 0.2 are listed
        ' twice. The comparisons are strict, so exactly 0.2, or 0.13 for roofs, is not listed.
        ' Curtain walling is never listed here.
        For Each objEnvelopeDER In objData.Envelopes
            If objEnvelopeDER.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_ExternalWall And objEnvelopeDER.UValue < 0.2 Then
                DrawString("External Wall U-Value", aCol(1), XFontStyle.Regular, 8, False)
                DrawStringY(CStr(objEnvelopeDER.UValue) & " W/m²K", aCol(2), CType(-1, XFontStyle), 8, False)
            ElseIf objEnvelopeDER.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_GroundFloor And objEnvelopeDER.UValue < 0.2 Then
                DrawString("Floor U-Value", aCol(1), XFontStyle.Regular, 8, False)
                DrawStringY(CStr(objEnvelopeDER.UValue) & " W/m²K", aCol(2), CType(-1, XFontStyle), 8, False)
            ElseIf objEnvelopeDER.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_ExposedFloor And objEnvelopeDER.UValue < 0.2 Then
                DrawString("Exposed Floor U-Value", aCol(1), XFontStyle.Regular, 8, False)
                DrawStringY(CStr(objEnvelopeDER.UValue) & " W/m²K", aCol(2), CType(-1, XFontStyle), 8, False)
            ElseIf IsEnvelopeTypeRoof(objEnvelopeDER.EnvelopeTypeCode) And objEnvelopeDER.UValue < 0.13 Then
                DrawString("Roof U-Value", aCol(1), XFontStyle.Regular, 8, False)
                DrawStringY(CStr(objEnvelopeDER.UValue) & " W/m²K", aCol(2), CType(-1, XFontStyle), 8, False)
            ElseIf objEnvelopeDER.EnvelopeTypeCode = sapEnvelopeType.sapEnvelopeType_PartyWall And objEnvelopeDER.UValue < 0.2 Then
                DrawString("Party Wall U-Value", aCol(1), XFontStyle.Regular, 8, False)
                DrawStringY(CStr(objEnvelopeDER.UValue) & " W/m²K", aCol(2), CType(-1, XFontStyle), 8, False)
            End If

        Next    ' end of U-values

        ' Openings under 1.5 are listed, and any type that IsOpeningTypeDoor does not accept is
        ' labelled as a window.
        For Each objOpeningsDER In objData.Openings

            If objOpeningsDER.UValue < 1.5 Then
                If IsOpeningTypeDoor(objOpeningsDER.OpeningTypeCode) Then
                    DrawString("Door U-Value", aCol(1), XFontStyle.Regular, 8, False)
                Else
                    DrawString("Window U-Value", aCol(1), XFontStyle.Regular, 8, False)
                End If
                DrawStringY(CStr(objOpeningsDER.UValue) & " W/m²K", aCol(2), CType(-1, XFontStyle), 8, False)
            End If

        Next    ' end of U-values

        ' The Y-value is listed only when strictly between 0 and 0.04, so 0 and 0.04 both stay off
        ' the list.
        If objData.TBYValue > 0 And objData.TBYValue < 0.04 Then
            DrawString("Thermal Bridging Y-Value", aCol(1), XFontStyle.Regular, 8, False)
            DrawStringY(CStr(objData.TBYValue) & " W/m²K", aCol(2), CType(-1, XFontStyle), 8, False)
        End If

        ' This uses the calculated permeability dblField17 and lists it only when strictly between
        ' 0 and 5.
        If objCalc.dblField17 > 0 And objCalc.dblField17 < 5 Then
            DrawString("Design Air Permeability", aCol(1), XFontStyle.Regular, 8, False)
            DrawStringY(CStr(objCalc.dblField17) & " m³/m²h", aCol(2), CType(-1, XFontStyle), 8, False)
        End If

        ' Any secondary system other than "None" is listed as a key feature, whatever its
        ' efficiency.
        If objData.SecondaryHeatingType <> "None" Then
            DrawStringY("Secondary Heating (" & objData.SecondaryHeatingType & ")", aCol(1), XFontStyle.Regular, 8, False)
        End If
        If objData.FixedAirConditioningPresent Then
            DrawStringY("Fixed Cooling System", aCol(1), XFontStyle.Regular, 8, False)
        End If

        ' MCS heat sources Main DHW
        If IsMH_Community(objData.PrimaryHeatingType) Then
            ' A community source is listed only when its fuel matches one of the five strings
            ' exactly, letter case aside. fCommunityChp is still False when first tested here. It
            ' is set only when source 1 is listed and is CHP; sources 2 to 5 never set it.
            If Not fCommunityChp And objData.CommunityHeatingSource1 <> "None" _
                                 And (objData.CommunityHeatingFuel1 = "Waste combustion" _
                                 Or objData.CommunityHeatingFuel1 = "Biomass" _
                                 Or objData.CommunityHeatingFuel1 = "Biogass (landfill or sewage gas)" _
                                 Or objData.CommunityHeatingFuel1 = "Wast heat from power stations" _
                                 Or objData.CommunityHeatingFuel1 = "Geothermal heat source") Then
                If objData.CommunityHeatingSource1 = HeatSource_CHP Then
                    fCommunityChp = True
                End If
                DrawStringY("Community " & objData.CommunityHeatingSource1 & ", " & objData.CommunityHeatingFuel1, aCol(1), XFontStyle.Regular, 8, False)
            End If
            If objData.CommunityHeatingSource2 <> "None" _
                                 And (objData.CommunityHeatingFuel2 = "Waste combustion" _
                                 Or objData.CommunityHeatingFuel2 = "Biomass" _
                                 Or objData.CommunityHeatingFuel2 = "Biogass (landfill or sewage gas)" _
                                 Or objData.CommunityHeatingFuel2 = "Wast heat from power stations" _
                                 Or objData.CommunityHeatingFuel2 = "Geothermal heat source") Then
                DrawStringY("Community " & objData.CommunityHeatingSource2 & ", " & objData.CommunityHeatingFuel2, aCol(1), XFontStyle.Regular, 8, False)
            End If
            If objData.CommunityHeatingSource3 <> "None" _
                                 And (objData.CommunityHeatingFuel3 = "Waste combustion" _
                                 Or objData.CommunityHeatingFuel3 = "Biomass" _
                                 Or objData.CommunityHeatingFuel3 = "Biogass (landfill or sewage gas)" _
                                 Or objData.CommunityHeatingFuel3 = "Wast heat from power stations" _
                                 Or objData.CommunityHeatingFuel3 = "Geothermal heat source") Then
                DrawStringY("Community " & objData.CommunityHeatingSource3 & ", " & objData.CommunityHeatingFuel3, aCol(1), XFontStyle.Regular, 8, False)
            End If
            If objData.CommunityHeatingSource4 <> "None" _
                                 And (objData.CommunityHeatingFuel4 = "Waste combustion" _
                                 Or objData.CommunityHeatingFuel4 = "Biomass" _
                                 Or objData.CommunityHeatingFuel4 = "Biogass (landfill or sewage gas)" _
                                 Or objData.CommunityHeatingFuel4 = "Wast heat from power stations" _
                                 Or objData.CommunityHeatingFuel4 = "Geothermal heat source") Then
                DrawStringY("Community " & objData.CommunityHeatingSource4 & ", " & objData.CommunityHeatingFuel4, aCol(1), XFontStyle.Regular, 8, False)
            End If
            If objData.CommunityHeatingSource5 <> "None" _
                                  And (objData.CommunityHeatingFuel5 = "Waste combustion" _
                                  Or objData.CommunityHeatingFuel5 = "Biomass" _
                                  Or objData.CommunityHeatingFuel5 = "Biogass (landfill or sewage gas)" _
                                  Or objData.CommunityHeatingFuel5 = "Wast heat from power stations" _
                                  Or objData.CommunityHeatingFuel5 = "Geothermal heat source") Then
                DrawStringY("Community " & objData.CommunityHeatingSource5 & ", " & objData.CommunityHeatingFuel5, aCol(1), XFontStyle.Regular, 8, False)
            End If
        ElseIf IsMH_Fuel_Wood(objData.PrimaryHeatingFuel) Or
                objData.PrimaryHeatingFuel = "Biodiesel from any biomass source" Or objData.PrimaryHeatingFuel = "Biodiesel from used cooking oil" _
                Or objData.PrimaryHeatingFuel = "Rapeseed oil" Or objData.PrimaryHeatingFuel = "Bioethanol from any biomass source" Then
            ' Outside community heating, wood fuels and four named liquid biofuels are listed as
            ' the main heating fuel.
            DrawStringY("Main Heating Fuel (" & objData.PrimaryHeatingFuel & ")", aCol(1), XFontStyle.Regular, 8, False)
        End If

        ' community CHP not yet listed
        If IsMH_Community(objData.PrimaryHeatingType) Then
            ' A CHP source 1 whose fuel is outside the list is listed here instead, and
            ' fCommunityChp stops it from appearing twice.
            If Not fCommunityChp And objData.CommunityHeatingSource1 = HeatSource_CHP Then
                DrawStringY("Community " & objData.CommunityHeatingSource1 & ", " & objData.CommunityHeatingFuel1, aCol(1), XFontStyle.Regular, 8, False)
            End If
        End If

        ' community hot water only
        If IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then
            ' Community hot-water-only schemes are listed only when their source is CHP.
            If objData.DHWonlySource = HeatSource_CHP Then
                DrawStringY("Community " & objData.DHWonlySource & ", " & objData.DHWonlyFuel, aCol(1), XFontStyle.Regular, 8, False)
            End If
        End If

        ' End MCS heat sources
        If IsBoilerEfficiencySourceDatabase_Cogen(objData.BoilerSelect) Then
            ' Cogeneration is detected from system 1's BoilerSelect only.
            DrawStringY("Main Heating by Micro-Cogeneration", aCol(1), XFontStyle.Regular, 8, False)
        End If
        If objData.SolarHeatingPresent Then
            DrawStringY("Solar Water Heating", aCol(1), XFontStyle.Regular, 8, False)
        End If
        ' Either PV flag produces a single row.
        If objData.PVPresent Or objData.PVPresent2 Then
            DrawStringY("Photovoltaic Array", aCol(1), XFontStyle.Regular, 8, False)
        End If
        If objData.MWT_Present Then
            DrawStringY("Wind Turbine", aCol(1), XFontStyle.Regular, 8, False)
        End If
        If objData.HEPresent Then
            DrawStringY("Small Scale Hydro-Electric Generation", aCol(1), XFontStyle.Regular, 8, False)
        End If
        If objData.NTPresent Then
            ' Six Appendix Q slots are checked independently, and each one lists its own
            ' description.
            DrawStringY("Appendix Q: " & objData.NTDescription, aCol(1), XFontStyle.Regular, 8, False)
        End If
        If objData.NTPresent2 Then
            DrawStringY("Appendix Q: " & objData.NTDescription2, aCol(1), XFontStyle.Regular, 8, False)
        End If
        If objData.NTPresent3 Then
            DrawStringY("Appendix Q: " & objData.NTDescription3, aCol(1), XFontStyle.Regular, 8, False)
        End If
        If objData.NTPresent4 Then
            DrawStringY("Appendix Q: " & objData.NTDescription4, aCol(1), XFontStyle.Regular, 8, False)
        End If
        If objData.NTPresent5 Then
            DrawStringY("Appendix Q: " & objData.NTDescription5, aCol(1), XFontStyle.Regular, 8, False)
        End If
        If objData.NTPresent6 Then
            DrawStringY("Appendix Q: " & objData.NTDescription6, aCol(1), XFontStyle.Regular, 8, False)
        End If

    End Sub


End Class
