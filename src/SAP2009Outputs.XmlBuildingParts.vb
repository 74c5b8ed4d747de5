' Writes the building-fabric section of an XML energy-assessment record for one dwelling,
' streaming elements through an XmlWriter into whatever element the caller already has open.
' PopulateBuildingParts reads survey answers from an RdSAP2009Data object and turns the text
' choices into output codes through lookup methods on this class for age band, wall, roof, floor
' and room-in-roof. It writes an optional integral conservatory, then a SAP-Building-Part for the
' main dwelling, then one for each of up to four extensions whose age band is not s_NA. Two local
' counters carry state between sections: the part number keeps running across the parts actually
' written, while the floor number restarts at zero inside each part. Option Compare Text makes
' each string equality test below case-insensitive, so "between rafters" picks the same branch as
' "Between Rafters".
Option Compare Text
Imports System.Xml

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    ''' <summary>
    ''' Returns nothing. Its whole result is the run of elements appended to objWriter, so the
    ''' caller must open the parent element before the call and close it afterwards. Leaf values go
    ''' through WriteStartElementString with the prefix, namespace, element name and text, and no
    ''' end call follows them. Only containers opened with WriteStartElement(name, strNS) need a
    ''' matching WriteEndElement, and each section below balances its own. Nothing here catches
    ''' exceptions: if a lookup such as ConstructionDateCode throws part way through, the writer is
    ''' left with the current building part and any inner container still open.
    ''' </summary>
    Private Sub PopulateBuildingParts(ByVal objRdData As RdSAP2009Data, _
                                      ByVal objWriter As XmlWriter, _
                                      ByVal strPrefix As String, ByVal strNS As String)

        ' Building-Part-Number for the next part to be written. It starts at 1 for the main
        ' dwelling and advances only after a part is written, so numbers stay consecutive over the
        ' parts that are present. Example: a main dwelling plus only the second extension gives
        ' numbers 1 and 2, not 1 and 3.
        Dim lngCount As Integer
        ' Value written in each Floor element. Within a part it counts up from 0 for the ground
        ' floor. It is reset to 0 after every part closes, so each part numbers its own storeys
        ' from 0, whatever the other parts contain.
        Dim lngFloorNumber As Integer

        ' Option Compare Text lets this match "not separated" in any letter case. Any other
        ' ConservatoryType, including s_NA, writes no conservatory element. This runs before any
        ' building part is opened, so the conservatory becomes a sibling that comes before the
        ' first SAP-Building-Part in the caller's parent element. It is not a child of the main
        ' dwelling.
        If objRdData.ConservatoryType = "Not Separated" Then

            ' conservatory is intermediate
            objWriter.WriteStartElement("SAP-Integral-Conservatory", strNS)
            ' Booleans become whatever BooleanToYN returns. Numbers go through CStr, which formats
            ' with the current thread culture, so the decimal separator in the area and perimeter
            ' follows that culture.
            WriteStartElementString(objWriter, strPrefix, strNS, "Double-Glazed", Me.BooleanToYN(objRdData.ConservatoryDoubleGlazed))
            WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Area", CStr(objRdData.ConservatoryArea))
            WriteStartElementString(objWriter, strPrefix, strNS, "Glazed-Perimeter", CStr(objRdData.ConservatoryPerimeter))
            ' Room height is not written as a number like the area and perimeter. It is mapped to
            ' a code through ConservatoryHeightCode.
            WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", Me.ConservatoryHeightCode(objRdData.ConservatoryHeight))
            ' Closes SAP-Integral-Conservatory around the four values above. Without this call,
            ' the main building part opened next would nest inside the conservatory.
            objWriter.WriteEndElement()

        End If

        ' first building part - main dwelling
        lngCount = 1
        ' The main dwelling's ground floor is Floor 0. Each storey block below raises the value by
        ' one after it writes its storey.
        lngFloorNumber = 0

        ' Written with no condition, unlike the extensions, so the output always contains at least
        ' one SAP-Building-Part. That part is numbered 1 and identified as "Main Dwelling" even
        ' when every main-dwelling field still holds a default.
        objWriter.WriteStartElement("SAP-Building-Part", strNS)

        WriteStartElementString(objWriter, strPrefix, strNS, "Building-Part-Number", CStr(lngCount))
        WriteStartElementString(objWriter, strPrefix, strNS, "Identifier", "Main Dwelling")
        ' The age band is coded through ConstructionDateCode, the same lookup used later for each
        ' room-in-roof age band, so both fields draw on one code list.
        WriteStartElementString(objWriter, strPrefix, strNS, "Construction-Age-Band", Me.ConstructionDateCode(objRdData.AgeBandMain))
        ' Wall-Thickness-Measured is always written as a Y/N flag. The Wall-Thickness value
        ' follows only when that flag is true, so the flag tells a reader whether to expect it.
        ' The stored thickness passes through ConvertToMillimeters before CStr, so the element
        ' carries the converted figure rather than the raw field.
        WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness-Measured", Me.BooleanToYN(objRdData.WallThicknessKnownMain))
        If objRdData.WallThicknessKnownMain Then
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness", CStr(ConvertToMillimeters(objRdData.WallThicknessMain)))
        End If
        WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Dry-Lined", Me.BooleanToYN(objRdData.WallDryLiningPresentMain))
        WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Construction", CStr(Me.WallConstructionCode(objRdData.WallConstructionMain)))
        ' WallInsulationCode receives the wall construction as well as the insulation choice, so
        ' one insulation answer can map to different codes on different wall types. A change to
        ' the construction field can therefore change this element too.
        WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Type", CStr(Me.WallInsulationCode(objRdData.WallInsulationMain, objRdData.WallConstructionMain)))
        ' The wall U-value is written with plain CStr. The floor U-value further down goes through
        ' FormatUValue instead, so the two can print the same number differently.
        If objRdData.WallUValueKnownMain Then
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-U-Value", CStr(objRdData.WallUValueMain))
        End If
        ' Not binds more loosely than =, so this reads Not (thickness = s_NA). The insulation
        ' thickness element is left out only when the field matches s_NA, ignoring case. Any other
        ' text is passed to WallInsulationThicknessCode.
        If Not objRdData.WallInsulationThicknessMain = s_NA Then
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Thickness", Me.WallInsulationThicknessCode(objRdData.WallInsulationThicknessMain))
        End If
        ' Roof-Construction combines two survey answers, the roof construction and the roof
        ' access, through RoofTypeCode. The location element that follows depends only on the
        ' insulation type.
        WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Construction", CStr(Me.RoofTypeCode(objRdData.RoofConstructionMain, objRdData.RoofAccessMain)))
        WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Location", Me.RoofInsulationLocationCode(objRdData.RoofInsulationTypeMain))
        ' Four cases, tested in this order, decide the roof thickness elements. A known roof
        ' U-value overrides the rest and writes the literal "ND" as the thickness. Otherwise
        ' "Between Rafters" and "Flat Roof Insulation" each write a placeholder thickness plus
        ' their own thickness element. Any other type writes one thickness coded from both
        ' thickness and type. Example: a known U-value with type "Between Rafters" takes only the
        ' first branch, so no Rafter-Insulation-Thickness is written.
        If objRdData.RoofUValueKnownMain Then
            WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", "ND")
        ElseIf objRdData.RoofInsulationTypeMain = "Between Rafters" Then
            ' In the rafter case the general Roof-Insulation-Thickness element still appears. It
            ' gets the code RoofInsulationThicknessCode returns for
            ' DistributionLossSource_Unknown. The surveyed thickness is written as
            ' Rafter-Insulation-Thickness through the one-argument lookup.
            WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(DistributionLossSource_Unknown))
            WriteStartElementString(objWriter, strPrefix, strNS, "Rafter-Insulation-Thickness", Me.RoofInsulationThicknessCode(objRdData.RoofInsulationThicknessMain))
        ElseIf objRdData.RoofInsulationTypeMain = "Flat Roof Insulation" Then
            ' Follows the rafter pattern, except the surveyed value is coded by
            ' FlatRoofInsulationThicknessCode, a separate lookup from the one used for other roof
            ' thicknesses, and written as Flat-Roof-Insulation-Thickness.
            WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(DistributionLossSource_Unknown))
            WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Roof-Insulation-Thickness", Me.FlatRoofInsulationThicknessCode(objRdData.RoofInsulationThicknessMain))
        Else
            ' The two-argument overload receives the insulation type alongside the thickness, so
            ' one thickness value can get different codes for different insulation locations.
            WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(objRdData.RoofInsulationThicknessMain, objRdData.RoofInsulationTypeMain))
        End If
        ' Tests the same flag as the "ND" branch, so a Roof-U-Value element appears exactly when
        ' the thickness was written as "ND". It comes after the thickness elements in the output.
        If objRdData.RoofUValueKnownMain Then
            WriteStartElementString(objWriter, strPrefix, strNS, "Roof-U-Value", CStr(objRdData.RoofUValueMain))
        End If
        ' Opened before any storey test, so a NoOfStoreys of 0 or less still produces an empty
        ' SAP-Floor-Dimensions element.
        objWriter.WriteStartElement("SAP-Floor-Dimensions", strNS)

        ' The storey blocks are a cascade of separate greater-than tests, not a loop: NoOfStoreys
        ' = n writes the first n levels in order, starting with the ground floor. Example: 3
        ' writes the ground, first and second floors with Floor values 0, 1 and 2. Only eight
        ' levels exist, so any count above 8 writes the same eight levels as 8.
        If objRdData.NoOfStoreys > 0 Then
            objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
            WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
            ' Only the ground-floor dimension carries Floor-Construction and Floor-Insulation, and
            ' each is skipped when its field matches s_NA. Upper floors never carry either.
            If Not objRdData.GroundFloorConstruction = s_NA Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Construction", CStr(Me.FloorConstructionCode(objRdData.GroundFloorConstruction)))
            End If
            If Not objRdData.GroundFloorInsulation = s_NA Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Insulation", CStr(Me.FloorInsulationCode(objRdData.GroundFloorInsulation)))
            End If
            ' Perimeter, area and height are written through CStr with no unit conversion, unlike
            ' the wall thickness, so they leave in whatever units the data object holds.
            WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.GroundFloorPerimeter))
            WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.GroundFloorArea))
            WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.GroundFloorHeight))
            objWriter.WriteEndElement()
            ' Advancing after each written storey keeps the Floor values contiguous, because the
            ' next block reads the counter before it writes.
            lngFloorNumber += 1
        End If

        ' Runs only with two or more storeys, and then the ground-floor block has already run, so
        ' the counter is 1 and the first floor is written as Floor 1.
        If objRdData.NoOfStoreys > 1 Then
            objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
            WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
            WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.FirstFloorPerimeter))
            WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.FirstFloorArea))
            WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.FirstFloorHeight))
            objWriter.WriteEndElement()
            lngFloorNumber += 1
        End If
        ' Second floor, reached with three or more storeys, when the counter stands at 2.
        If objRdData.NoOfStoreys > 2 Then
            objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
            WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
            WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.SecondFloorPerimeter))
            WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.SecondFloorArea))
            WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.SecondFloorHeight))
            objWriter.WriteEndElement()
            lngFloorNumber += 1
        End If
        ' Third floor, reached with four or more storeys. It writes Floor 3 and leaves the counter
        ' at 4.
        If objRdData.NoOfStoreys > 3 Then
            objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
            WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
            WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.ThirdFloorPerimeter))
            WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.ThirdFloorArea))
            WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.ThirdFloorHeight))
            objWriter.WriteEndElement()
            lngFloorNumber += 1
        End If
        ' Fourth floor, reached with five or more storeys, written as Floor 4.
        If objRdData.NoOfStoreys > 4 Then
            objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
            WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
            WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.FourthFloorPerimeter))
            WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.FourthFloorArea))
            WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.FourthFloorHeight))
            objWriter.WriteEndElement()
            lngFloorNumber += 1
        End If

        ' Fifth floor. The counter is 5 here and 6 afterwards, the value the next two blocks clamp
        ' to.
        If objRdData.NoOfStoreys > 5 Then
            objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
            WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
            WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.FifthFloorPerimeter))
            WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.FifthFloorArea))
            WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.FifthFloorHeight))
            objWriter.WriteEndElement()
            lngFloorNumber += 1
        End If
        ' Six earlier blocks have each added one before this point, so the counter can only be 6
        ' on entry. The clamp leaves it unchanged and the sixth floor is written as Floor 6.
        If objRdData.NoOfStoreys > 6 Then
            If lngFloorNumber > 6 Then lngFloorNumber = 6

            objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
            WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
            WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.SixthFloorPerimeter))
            WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.SixthFloorArea))
            WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.SixthFloorHeight))
            objWriter.WriteEndElement()
            lngFloorNumber += 1
        End If
        ' With eight or more storeys the counter arrives here as 7 and is clamped back to 6, so
        ' the seventh floor gets the same Floor value as the sixth. Example: NoOfStoreys = 8 gives
        ' Floor values 0, 1, 2, 3, 4, 5, 6, 6.
        If objRdData.NoOfStoreys > 7 Then
            If lngFloorNumber > 6 Then lngFloorNumber = 6

            objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
            WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
            WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.SeventhFloorPerimeter))
            WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.SeventhFloorArea))
            WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.SeventhFloorHeight))
            objWriter.WriteEndElement()
            ' This leaves the counter at 7. It is reset to 0 once the main part closes, so the 7
            ' never reaches an extension.
            lngFloorNumber += 1
        End If

        ' Closes SAP-Floor-Dimensions. The floor heat-loss, floor insulation thickness and floor
        ' U-value elements that follow sit beside the dimension list inside the building part, not
        ' within it.
        objWriter.WriteEndElement() ' floor dimensions

        ' Floor-Heat-Loss is written even when no storey dimension was written. Its code comes
        ' from both the ground floor type and its construction.
        WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Heat-Loss", CStr(Me.HeatLossFloorCode(objRdData.GroundFloorType, objRdData.GroundFloorConstruction)))
        ' Comparison binds tighter than Not, and Not binds tighter than And, so this reads
        ' (thickness is not s_NA) And (U-value not known). The two floor elements below therefore
        ' never appear together: a known U-value suppresses the thickness even when a thickness
        ' was entered.
        If Not objRdData.GroundFloorInsulationThickness = s_NA And Not objRdData.GroundFloorUValueKnown Then
            WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Insulation-Thickness", Me.FloorInsulationThicknessCode(objRdData.GroundFloorInsulationThickness))
        End If
        If objRdData.GroundFloorUValueKnown Then
            ' Only the floor U-value is formatted through FormatUValue. Wall and roof U-values use
            ' CStr, so the same number may print differently in the two places.
            WriteStartElementString(objWriter, strPrefix, strNS, "Floor-U-Value", Me.FormatUValue(objRdData.GroundFloorUValue))
        End If

        ' A room in roof is written only when its own age band is set. AgeBandRoof matching s_NA
        ' skips the whole SAP-Room-In-Roof element, with its detailed areas, even when
        ' RoomsInRoofKnownMain is true.
        If Not objRdData.AgeBandRoof = s_NA Then
            objWriter.WriteStartElement("SAP-Room-In-Roof", strNS)
            WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Area", CStr(objRdData.RoofFloorArea))
            WriteStartElementString(objWriter, strPrefix, strNS, "Construction-Age-Band", Me.ConstructionDateCode(objRdData.AgeBandRoof))
            ' RoomInRoofInsulationCode combines the insulation type, the wall insulation thickness
            ' and the known-details flag into one code. Toggling the known flag can change this
            ' element as well as decide whether the details block appears.
            WriteStartElementString(objWriter, strPrefix, strNS, "Insulation", Me.RoomInRoofInsulationCode(objRdData.RoomsInRoofInsulationTypeMain, objRdData.RoomsInRoofWallInsulationThicknessMain, objRdData.RoomsInRoofKnownMain))
            ' The main dwelling writes a roof insulation thickness for "Flat Ceiling Only", for
            ' "All Elements", or when the type equals DistributionLossSource_Unknown while
            ' detailed measurements are known. The extension blocks test only the first two types.
            ' VB's Or does not short-circuit, so all three comparisons are evaluated every time.
            If objRdData.RoomsInRoofInsulationTypeMain = "Flat Ceiling Only" Or _
               objRdData.RoomsInRoofInsulationTypeMain = "All Elements" Or _
               (objRdData.RoomsInRoofInsulationTypeMain = DistributionLossSource_Unknown And objRdData.RoomsInRoofKnownMain) Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", RoofInsulationThicknessCode(objRdData.RoomsInRoofInsulationThicknessMain))
            End If
            ' The connection flag is always written, after the optional thickness and before the
            ' optional details.
            WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Room-Connected", Me.BooleanToYN(objRdData.RoomsInRoofConnectedMain))
            ' Detailed surfaces are written only when measurements are known. The order inside is
            ' fixed: flat ceiling, stud wall, slope, gable. Each kind gives area 1 and U-value 1,
            ' then an optional area 2 and U-value 2.
            If objRdData.RoomsInRoofKnownMain Then
                objWriter.WriteStartElement("Room-In-Roof-Details", strNS)
                ' The first surface of each kind is written even when its values are zero. The
                ' second area and the second U-value are each tested on their own against zero, so
                ' either can appear without the other. Example: a ceiling area 2 of 4.5 with a
                ' U-value 2 of 0 writes Flat-Ceiling-Area-2 only.
                WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-Area-1", CStr(objRdData.RoomsInRoofCeilingArea1Main))
                WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-U-Value-1", CStr(objRdData.RoomsInRoofCeilingUValue1Main))
                If Not objRdData.RoomsInRoofCeilingArea2Main = 0 Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-Area-2", CStr(objRdData.RoomsInRoofCeilingArea2Main))
                End If
                If Not objRdData.RoomsInRoofCeilingUValue2Main = 0 Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-U-Value-2", CStr(objRdData.RoomsInRoofCeilingUValue2Main))
                End If
                ' Stud walls follow the flat-ceiling rule: the first pair is always written, and
                ' each second value only when it is non-zero.
                WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-Area-1", CStr(objRdData.RoomsInRoofStudArea1Main))
                WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-U-Value-1", CStr(objRdData.RoomsInRoofStudUValue1Main))
                If Not objRdData.RoomsInRoofStudArea2Main = 0 Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-Area-2", CStr(objRdData.RoomsInRoofStudArea2Main))
                End If
                If Not objRdData.RoomsInRoofStudUValue2Main = 0 Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-U-Value-2", CStr(objRdData.RoomsInRoofStudUValue2Main))
                End If
                ' Sloping surfaces come third, under the same one-always, second-if-non-zero rule.
                WriteStartElementString(objWriter, strPrefix, strNS, "Slope-Area-1", CStr(objRdData.RoomsInRoofSlopeArea1Main))
                WriteStartElementString(objWriter, strPrefix, strNS, "Slope-U-Value-1", CStr(objRdData.RoomsInRoofSlopeUValue1Main))
                If Not objRdData.RoomsInRoofSlopeArea2Main = 0 Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Slope-Area-2", CStr(objRdData.RoomsInRoofSlopeArea2Main))
                End If
                If Not objRdData.RoomsInRoofSlopeUValue2Main = 0 Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Slope-U-Value-2", CStr(objRdData.RoomsInRoofSlopeUValue2Main))
                End If
                ' Gable walls end the list. Their second area and U-value are also dropped when
                ' zero.
                WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-Area-1", CStr(objRdData.RoomsInRoofGableArea1Main))
                WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-U-Value-1", CStr(objRdData.RoomsInRoofGableUValue1Main))
                If Not objRdData.RoomsInRoofGableArea2Main = 0 Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-Area-2", CStr(objRdData.RoomsInRoofGableArea2Main))
                End If
                If Not objRdData.RoomsInRoofGableUValue2Main = 0 Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-U-Value-2", CStr(objRdData.RoomsInRoofGableUValue2Main))
                End If

                ' Closes Room-In-Roof-Details before the outer room-in-roof element, because the
                ' details sit inside it.
                objWriter.WriteEndElement() ' room in roof details
            End If
            ' Closes SAP-Room-In-Roof. Opening and closing both happen inside the age-band test,
            ' so a skipped room in roof leaves no empty element.
            objWriter.WriteEndElement() ' room in roof
        End If

        ' The alternative wall depends on its construction field alone: any value other than s_NA
        ' writes the element, even when the other alternative-wall fields were never filled.
        If Not objRdData.WallConstructionAlt = s_NA Then
            objWriter.WriteStartElement("SAP-Alternative-Wall", strNS)

            ' The child order differs from the main wall fields above: construction, insulation
            ' type, optional U-value, area, thickness flag and value, optional insulation
            ' thickness, dry-lining, then the sheltered flag. The writer emits elements in call
            ' order, so moving a call changes the output sequence.
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Construction", CStr(Me.WallConstructionCode(objRdData.WallConstructionAlt)))
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Type", CStr(Me.WallInsulationCode(objRdData.WallInsulationAlt, objRdData.WallConstructionAlt)))
            If objRdData.WallUValueKnownAlt Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-U-Value", CStr(objRdData.WallUValueAlt))
            End If
            ' Wall-Area is written only for alternative walls. The main wall fields above write no
            ' area.
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Area", CStr(objRdData.WallAreaAlt))
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness-Measured", Me.BooleanToYN(objRdData.WallThicknessKnownAlt))
            If objRdData.WallThicknessKnownAlt Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness", CStr(ConvertToMillimeters(objRdData.WallThicknessAlt)))
            End If
            If Not objRdData.WallInsulationThicknessAlt = s_NA Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Thickness", Me.WallInsulationThicknessCode(objRdData.WallInsulationThicknessAlt))
            End If
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Dry-Lined", Me.BooleanToYN(objRdData.WallDryLiningPresentAlt))
            ' Sheltered-Wall is written only for the main dwelling's alternative wall, and only
            ' when DwellingType1 is "Flat" or "Maisonette" in any letter case. The extension
            ' alternative walls below never write it.
            If objRdData.DwellingType1 = "Flat" Or objRdData.DwellingType1 = "Maisonette" Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Sheltered-Wall", Me.BooleanToYN(objRdData.WallShelteredAlt))
            End If
            ' Closes SAP-Alternative-Wall. The building part's own end call comes after this, so
            ' the alternative wall sits inside the main dwelling.
            objWriter.WriteEndElement() ' first building part alt wall
        End If

        ' Closes the main SAP-Building-Part. Everything from Building-Part-Number through the
        ' alternative wall lies inside it.
        objWriter.WriteEndElement() ' first building part
        ' Resets the counter so the next part that writes storeys starts again at Floor 0.
        lngFloorNumber = 0


        ' second building part - first extension
        lngCount += 1

        ' The first extension exists only when AgeBandExtension is not s_NA. Its part number here
        ' is always 2, because the counter was raised from 1 just above whether or not this part
        ' is written.
        If Not objRdData.AgeBandExtension = s_NA Then
            objWriter.WriteStartElement("SAP-Building-Part", strNS)
            WriteStartElementString(objWriter, strPrefix, strNS, "Building-Part-Number", CStr(lngCount))
            ' The identifier depends on whether a second extension exists: "Extension 1" when
            ' AgeBandExtension2 is set, plain "Extension" otherwise. Only the second extension's
            ' age band is tested, so with a third extension and no second, this part is still
            ' called "Extension".
            If Not objRdData.AgeBandExtension2 = s_NA Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Identifier", "Extension 1")
            Else
                WriteStartElementString(objWriter, strPrefix, strNS, "Identifier", "Extension")
            End If
            ' From here the first extension repeats the main dwelling's wall and roof fields, in
            ' the same order, using the Extension-suffixed properties. A change to the main
            ' sequence has to be copied into all four extension blocks for the parts to stay
            ' alike.
            WriteStartElementString(objWriter, strPrefix, strNS, "Construction-Age-Band", Me.ConstructionDateCode(objRdData.AgeBandExtension))
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness-Measured", Me.BooleanToYN(objRdData.WallThicknessKnownExtension))
            If objRdData.WallThicknessKnownExtension Then
                ' The extension's thickness gets the same millimetre conversion as the main wall,
                ' and only when it was measured.
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness", CStr(ConvertToMillimeters(objRdData.WallThicknessExtension)))
            End If
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Dry-Lined", Me.BooleanToYN(objRdData.WallDryLiningPresentExtension))
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Construction", CStr(Me.WallConstructionCode(objRdData.WallConstructionExtension)))
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Type", CStr(Me.WallInsulationCode(objRdData.WallInsulationExtension, objRdData.WallConstructionExtension)))
            If objRdData.WallUValueKnownExtension Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-U-Value", CStr(objRdData.WallUValueExtension))
            End If
            ' The extension's wall insulation thickness is omitted when it matches s_NA, like the
            ' main wall's.
            If Not objRdData.WallInsulationThicknessExtension = s_NA Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Thickness", Me.WallInsulationThicknessCode(objRdData.WallInsulationThicknessExtension))
            End If
            ' The extension roof is coded from its own construction and access answers, not the
            ' main dwelling's.
            WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Construction", CStr(Me.RoofTypeCode(objRdData.RoofConstructionExtension, objRdData.RoofAccessExtension)))
            WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Location", Me.RoofInsulationLocationCode(objRdData.RoofInsulationTypeExtension))
            ' Same four-way roof thickness choice as the main dwelling, in the same order. A known
            ' extension roof U-value writes "ND" and skips both dedicated thickness elements.
            If objRdData.RoofUValueKnownExtension Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", "ND")
            ElseIf objRdData.RoofInsulationTypeExtension = "Between Rafters" Then
                ' Rafter insulation in the extension: the placeholder code goes in the general
                ' thickness and the surveyed thickness goes in Rafter-Insulation-Thickness.
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(DistributionLossSource_Unknown))
                WriteStartElementString(objWriter, strPrefix, strNS, "Rafter-Insulation-Thickness", Me.RoofInsulationThicknessCode(objRdData.RoofInsulationThicknessExtension))
            ElseIf objRdData.RoofInsulationTypeExtension = "Flat Roof Insulation" Then
                ' Flat-roof insulation in the extension uses the flat-roof lookup for the surveyed
                ' value.
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(DistributionLossSource_Unknown))
                WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Roof-Insulation-Thickness", Me.FlatRoofInsulationThicknessCode(objRdData.RoofInsulationThicknessExtension))
            Else
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(objRdData.RoofInsulationThicknessExtension, objRdData.RoofInsulationTypeExtension))
            End If
            If objRdData.RoofUValueKnownExtension Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-U-Value", CStr(objRdData.RoofUValueExtension))
            End If
            ' The extension's floors start at Floor 0 because the counter was reset after the main
            ' part closed. With NoOfStoreysExtension = 2 the values written are 0 and 1, however
            ' many storeys the main dwelling has.
            objWriter.WriteStartElement("SAP-Floor-Dimensions", strNS)

            ' Only the extension's ground floor carries construction and insulation elements, each
            ' omitted on s_NA, matching the main dwelling.
            If objRdData.NoOfStoreysExtension > 0 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                If Not objRdData.GroundFloorConstructionExtension = s_NA Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Construction", CStr(Me.FloorConstructionCode(objRdData.GroundFloorConstructionExtension)))
                End If
                If Not objRdData.GroundFloorInsulationExtension = s_NA Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Insulation", CStr(Me.FloorInsulationCode(objRdData.GroundFloorInsulationExtension)))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.GroundFloorPerimeterExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.GroundFloorAreaExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.GroundFloorHeightExtension))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            ' Upper extension floors carry only perimeter, area and height, each numbered from the
            ' running counter.
            If objRdData.NoOfStoreysExtension > 1 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.FirstFloorPerimeterExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.FirstFloorAreaExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.FirstFloorHeightExtension))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension > 2 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.SecondFloorPerimeterExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.SecondFloorAreaExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.SecondFloorHeightExtension))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension > 3 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.ThirdFloorPerimeterExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.ThirdFloorAreaExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.ThirdFloorHeightExtension))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension > 4 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.FourthFloorPerimeterExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.FourthFloorAreaExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.FourthFloorHeightExtension))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension > 5 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.FifthFloorPerimeterExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.FifthFloorAreaExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.FifthFloorHeightExtension))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            ' Same clamp as in the main part: an extension with eight storeys writes Floor values
            ' 0 to 6 and then 6 again.
            If objRdData.NoOfStoreysExtension > 6 Then
                If lngFloorNumber > 6 Then lngFloorNumber = 6
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.SixthFloorPerimeterExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.SixthFloorAreaExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.SixthFloorHeightExtension))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension > 7 Then
                If lngFloorNumber > 6 Then lngFloorNumber = 6
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.SeventhFloorPerimeterExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.SeventhFloorAreaExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.SeventhFloorHeightExtension))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If

            ' Closes the extension's floor list. The heat-loss and floor U-value elements below
            ' belong directly to the extension's building part.
            objWriter.WriteEndElement() ' floor dimensions

            ' The extension's floor heat loss comes from its own floor type and construction, and
            ' is written even when NoOfStoreysExtension is 0.
            WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Heat-Loss", CStr(Me.HeatLossFloorCode(objRdData.GroundFloorTypeExtension, objRdData.GroundFloorConstructionExtension)))
            ' As in the main dwelling, a known extension floor U-value suppresses
            ' Floor-Insulation-Thickness, so at most one of the two floor elements appears.
            If Not objRdData.GroundFloorInsulationThicknessExtension = s_NA And Not objRdData.GroundFloorUValueKnownExtension Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Insulation-Thickness", Me.FloorInsulationThicknessCode(objRdData.GroundFloorInsulationThicknessExtension))
            End If
            If objRdData.GroundFloorUValueKnownExtension Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor-U-Value", Me.FormatUValue(objRdData.GroundFloorUValueExtension))
            End If

            ' The extension's room in roof depends on its own roof age band, independent of
            ' whether the main dwelling has one.
            If Not objRdData.AgeBandRoofExtension = s_NA Then
                objWriter.WriteStartElement("SAP-Room-In-Roof", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Area", CStr(objRdData.RoofFloorAreaExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Construction-Age-Band", Me.ConstructionDateCode(objRdData.AgeBandRoofExtension))
                WriteStartElementString(objWriter, strPrefix, strNS, "Insulation", Me.RoomInRoofInsulationCode(objRdData.RoomsInRoofInsulationTypeExtension, objRdData.RoomsInRoofWallInsulationThicknessExtension, objRdData.RoomsInRoofKnownExtension))
                ' Unlike the main dwelling, only "Flat Ceiling Only" and "All Elements" trigger a
                ' roof insulation thickness here. An extension with the unknown type and known
                ' details writes none.
                If (objRdData.RoomsInRoofInsulationTypeExtension = "Flat Ceiling Only" Or objRdData.RoomsInRoofInsulationTypeExtension = "All Elements") Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(objRdData.RoomsInRoofInsulationThicknessExtension))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Room-Connected", Me.BooleanToYN(objRdData.RoomsInRoofConnectedExtension))
                ' Details are written only when the extension's measurements are known, in the
                ' ceiling, stud, slope, gable order used for the main dwelling.
                If objRdData.RoomsInRoofKnownExtension Then
                    objWriter.WriteStartElement("Room-In-Roof-Details", strNS)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-Area-1", CStr(objRdData.RoomsInRoofCeilingArea1Extension))
                    WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-U-Value-1", CStr(objRdData.RoomsInRoofCeilingUValue1Extension))
                    ' Each second area or U-value is left out when zero, checked separately for
                    ' every surface kind.
                    If Not objRdData.RoomsInRoofCeilingArea2Extension = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-Area-2", CStr(objRdData.RoomsInRoofCeilingArea2Extension))
                    End If
                    If Not objRdData.RoomsInRoofCeilingUValue2Extension = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-U-Value-2", CStr(objRdData.RoomsInRoofCeilingUValue2Extension))
                    End If
                    WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-Area-1", CStr(objRdData.RoomsInRoofStudArea1Extension))
                    WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-U-Value-1", CStr(objRdData.RoomsInRoofStudUValue1Extension))
                    If Not objRdData.RoomsInRoofStudArea2Extension = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-Area-2", CStr(objRdData.RoomsInRoofStudArea2Extension))
                    End If
                    If Not objRdData.RoomsInRoofStudUValue2Extension = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-U-Value-2", CStr(objRdData.RoomsInRoofStudUValue2Extension))
                    End If
                    WriteStartElementString(objWriter, strPrefix, strNS, "Slope-Area-1", CStr(objRdData.RoomsInRoofSlopeArea1Extension))
                    WriteStartElementString(objWriter, strPrefix, strNS, "Slope-U-Value-1", CStr(objRdData.RoomsInRoofSlopeUValue1Extension))
                    If Not objRdData.RoomsInRoofSlopeArea2Extension = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Slope-Area-2", CStr(objRdData.RoomsInRoofSlopeArea2Extension))
                    End If
                    If Not objRdData.RoomsInRoofSlopeUValue2Extension = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Slope-U-Value-2", CStr(objRdData.RoomsInRoofSlopeUValue2Extension))
                    End If
                    WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-Area-1", CStr(objRdData.RoomsInRoofGableArea1Extension))
                    WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-U-Value-1", CStr(objRdData.RoomsInRoofGableUValue1Extension))
                    If Not objRdData.RoomsInRoofGableArea2Extension = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-Area-2", CStr(objRdData.RoomsInRoofGableArea2Extension))
                    End If
                    If Not objRdData.RoomsInRoofGableUValue2Extension = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-U-Value-2", CStr(objRdData.RoomsInRoofGableUValue2Extension))
                    End If

                    objWriter.WriteEndElement() ' room in roof details
                End If
                ' Closes the extension's SAP-Room-In-Roof, after its details element if one was
                ' written.
                objWriter.WriteEndElement() ' room in roof
            End If

            ' The extension alternative wall writes the same children as the main one except
            ' Sheltered-Wall, which is not written here whatever the dwelling type.
            If Not objRdData.WallConstructionExtensionAlt = s_NA Then
                objWriter.WriteStartElement("SAP-Alternative-Wall", strNS)

                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Construction", CStr(Me.WallConstructionCode(objRdData.WallConstructionExtensionAlt)))
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Type", CStr(Me.WallInsulationCode(objRdData.WallInsulationExtensionAlt, objRdData.WallConstructionExtensionAlt)))
                If objRdData.WallUValueKnownExtensionAlt Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Wall-U-Value", CStr(objRdData.WallUValueExtensionAlt))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Area", CStr(objRdData.WallAreaExtensionAlt))
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness-Measured", Me.BooleanToYN(objRdData.WallThicknessKnownExtensionAlt))
                If objRdData.WallThicknessKnownExtensionAlt Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness", CStr(ConvertToMillimeters(objRdData.WallThicknessExtensionAlt)))
                End If
                If Not objRdData.WallInsulationThicknessExtensionAlt = s_NA Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Thickness", Me.WallInsulationThicknessCode(objRdData.WallInsulationThicknessExtensionAlt))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Dry-Lined", Me.BooleanToYN(objRdData.WallDryLiningPresentExtensionAlt))

                objWriter.WriteEndElement() ' extension 1 alt wall
            End If

            ' Closes the first extension's building part.
            objWriter.WriteEndElement() ' extension 1
            ' Resetting and advancing only inside this If means a missing first extension neither
            ' uses up a part number nor disturbs the floor counter. Example: with only the main
            ' dwelling and the third extension, the third extension is numbered 2.
            lngFloorNumber = 0
            lngCount += 1
        End If

        ' next building part - second extension
        If Not objRdData.AgeBandExtension2 = s_NA Then
            ' The second extension depends on AgeBandExtension2. It is numbered 3 when the first
            ' extension was written and 2 when it was not.
            objWriter.WriteStartElement("SAP-Building-Part", strNS)
            WriteStartElementString(objWriter, strPrefix, strNS, "Building-Part-Number", CStr(lngCount))
            ' The identifier is always "Extension 2", whatever the part number, so a part called
            ' "Extension 2" can carry number 2 when no first extension exists.
            WriteStartElementString(objWriter, strPrefix, strNS, "Identifier", "Extension 2")
            ' The wall fields follow the main dwelling's order, taken from the Extension2
            ' properties.
            WriteStartElementString(objWriter, strPrefix, strNS, "Construction-Age-Band", Me.ConstructionDateCode(objRdData.AgeBandExtension2))
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness-Measured", Me.BooleanToYN(objRdData.WallThicknessKnownExtension2))
            If objRdData.WallThicknessKnownExtension2 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness", CStr(ConvertToMillimeters(objRdData.WallThicknessExtension2)))
            End If
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Dry-Lined", Me.BooleanToYN(objRdData.WallDryLiningPresentExtension2))
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Construction", CStr(Me.WallConstructionCode(objRdData.WallConstructionExtension2)))
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Type", CStr(Me.WallInsulationCode(objRdData.WallInsulationExtension2, objRdData.WallConstructionExtension2)))
            If objRdData.WallUValueKnownExtension2 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-U-Value", CStr(objRdData.WallUValueExtension2))
            End If
            If Not objRdData.WallInsulationThicknessExtension2 = s_NA Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Thickness", Me.WallInsulationThicknessCode(objRdData.WallInsulationThicknessExtension2))
            End If
            WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Construction", CStr(Me.RoofTypeCode(objRdData.RoofConstructionExtension2, objRdData.RoofAccessExtension2)))
            WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Location", Me.RoofInsulationLocationCode(objRdData.RoofInsulationTypeExtension2))
            ' The second extension's roof takes the same four-way choice: "ND" when its U-value is
            ' known, then the rafter and flat-roof cases, then the general two-argument code.
            If objRdData.RoofUValueKnownExtension2 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", "ND")
            ElseIf objRdData.RoofInsulationTypeExtension2 = "Between Rafters" Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(DistributionLossSource_Unknown))
                WriteStartElementString(objWriter, strPrefix, strNS, "Rafter-Insulation-Thickness", Me.RoofInsulationThicknessCode(objRdData.RoofInsulationThicknessExtension2))
            ElseIf objRdData.RoofInsulationTypeExtension2 = "Flat Roof Insulation" Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(DistributionLossSource_Unknown))
                WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Roof-Insulation-Thickness", Me.FlatRoofInsulationThicknessCode(objRdData.RoofInsulationThicknessExtension2))
            Else
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(objRdData.RoofInsulationThicknessExtension2, objRdData.RoofInsulationTypeExtension2))
            End If
            If objRdData.RoofUValueKnownExtension2 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-U-Value", CStr(objRdData.RoofUValueExtension2))
            End If
            ' The floor counter is 0 here whether or not the first extension was written, because
            ' it is reset both after the main part and after the first extension.
            objWriter.WriteStartElement("SAP-Floor-Dimensions", strNS)

            ' The ground floor of the second extension carries construction and insulation codes
            ' when they are not s_NA. Its upper floors do not.
            If objRdData.NoOfStoreysExtension2 > 0 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                If Not objRdData.GroundFloorConstructionExtension2 = s_NA Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Construction", CStr(Me.FloorConstructionCode(objRdData.GroundFloorConstructionExtension2)))
                End If
                If Not objRdData.GroundFloorInsulationExtension2 = s_NA Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Insulation", CStr(Me.FloorInsulationCode(objRdData.GroundFloorInsulationExtension2)))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.GroundFloorPerimeterExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.GroundFloorAreaExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.GroundFloorHeightExtension2))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension2 > 1 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.FirstFloorPerimeterExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.FirstFloorAreaExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.FirstFloorHeightExtension2))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension2 > 2 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.SecondFloorPerimeterExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.SecondFloorAreaExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.SecondFloorHeightExtension2))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension2 > 3 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.ThirdFloorPerimeterExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.ThirdFloorAreaExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.ThirdFloorHeightExtension2))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension2 > 4 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.FourthFloorPerimeterExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.FourthFloorAreaExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.FourthFloorHeightExtension2))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension2 > 5 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.FifthFloorPerimeterExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.FifthFloorAreaExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.FifthFloorHeightExtension2))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            ' Storey counts of seven and eight clamp here as in the other parts, so eight storeys
            ' end with two Floor 6 entries.
            If objRdData.NoOfStoreysExtension2 > 6 Then
                If lngFloorNumber > 6 Then lngFloorNumber = 6
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.SixthFloorPerimeterExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.SixthFloorAreaExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.SixthFloorHeightExtension2))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension2 > 7 Then
                If lngFloorNumber > 6 Then lngFloorNumber = 6
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.SeventhFloorPerimeterExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.SeventhFloorAreaExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.SeventhFloorHeightExtension2))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If

            ' Closes the second extension's floor list before its floor-level summary elements.
            objWriter.WriteEndElement() ' floor dimensions
            ' The heat-loss code for the second extension comes from its own floor type and
            ' construction.
            WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Heat-Loss", CStr(Me.HeatLossFloorCode(objRdData.GroundFloorTypeExtension2, objRdData.GroundFloorConstructionExtension2)))
            ' The thickness is written only when it is set and the second extension's floor
            ' U-value is unknown; a known U-value writes Floor-U-Value instead.
            If Not objRdData.GroundFloorInsulationThicknessExtension2 = s_NA And Not objRdData.GroundFloorUValueKnownExtension2 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Insulation-Thickness", Me.FloorInsulationThicknessCode(objRdData.GroundFloorInsulationThicknessExtension2))
            End If
            If objRdData.GroundFloorUValueKnownExtension2 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor-U-Value", Me.FormatUValue(objRdData.GroundFloorUValueExtension2))
            End If

            ' The second extension's room in roof depends on AgeBandRoofExtension2.
            If Not objRdData.AgeBandRoofExtension2 = s_NA Then
                objWriter.WriteStartElement("SAP-Room-In-Roof", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Area", CStr(objRdData.RoofFloorAreaExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Construction-Age-Band", Me.ConstructionDateCode(objRdData.AgeBandRoofExtension2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Insulation", Me.RoomInRoofInsulationCode(objRdData.RoomsInRoofInsulationTypeExtension2, objRdData.RoomsInRoofWallInsulationThicknessExtension2, objRdData.RoomsInRoofKnownExtension2))
                ' Same two-type test as the first extension. The unknown type with known details
                ' is not included here.
                If (objRdData.RoomsInRoofInsulationTypeExtension2 = "Flat Ceiling Only" Or objRdData.RoomsInRoofInsulationTypeExtension2 = "All Elements") Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(objRdData.RoomsInRoofInsulationThicknessExtension2))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Room-Connected", Me.BooleanToYN(objRdData.RoomsInRoofConnectedExtension2))
                ' The detailed surface block for the second extension follows the same layout and
                ' zero-skipping rules.
                If objRdData.RoomsInRoofKnownExtension2 Then
                    objWriter.WriteStartElement("Room-In-Roof-Details", strNS)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-Area-1", CStr(objRdData.RoomsInRoofCeilingArea1Extension2))
                    WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-U-Value-1", CStr(objRdData.RoomsInRoofCeilingUValue1Extension2))
                    If Not objRdData.RoomsInRoofCeilingArea2Extension2 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-Area-2", CStr(objRdData.RoomsInRoofCeilingArea2Extension2))
                    End If
                    If Not objRdData.RoomsInRoofCeilingUValue2Extension2 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-U-Value-2", CStr(objRdData.RoomsInRoofCeilingUValue2Extension2))
                    End If
                    WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-Area-1", CStr(objRdData.RoomsInRoofStudArea1Extension2))
                    WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-U-Value-1", CStr(objRdData.RoomsInRoofStudUValue1Extension2))
                    If Not objRdData.RoomsInRoofStudArea2Extension2 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-Area-2", CStr(objRdData.RoomsInRoofStudArea2Extension2))
                    End If
                    If Not objRdData.RoomsInRoofStudUValue2Extension2 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-U-Value-2", CStr(objRdData.RoomsInRoofStudUValue2Extension2))
                    End If
                    WriteStartElementString(objWriter, strPrefix, strNS, "Slope-Area-1", CStr(objRdData.RoomsInRoofSlopeArea1Extension2))
                    WriteStartElementString(objWriter, strPrefix, strNS, "Slope-U-Value-1", CStr(objRdData.RoomsInRoofSlopeUValue1Extension2))
                    If Not objRdData.RoomsInRoofSlopeArea2Extension2 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Slope-Area-2", CStr(objRdData.RoomsInRoofSlopeArea2Extension2))
                    End If
                    If Not objRdData.RoomsInRoofSlopeUValue2Extension2 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Slope-U-Value-2", CStr(objRdData.RoomsInRoofSlopeUValue2Extension2))
                    End If
                    WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-Area-1", CStr(objRdData.RoomsInRoofGableArea1Extension2))
                    WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-U-Value-1", CStr(objRdData.RoomsInRoofGableUValue1Extension2))
                    If Not objRdData.RoomsInRoofGableArea2Extension2 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-Area-2", CStr(objRdData.RoomsInRoofGableArea2Extension2))
                    End If
                    If Not objRdData.RoomsInRoofGableUValue2Extension2 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-U-Value-2", CStr(objRdData.RoomsInRoofGableUValue2Extension2))
                    End If

                    objWriter.WriteEndElement() ' room in roof details
                End If
                objWriter.WriteEndElement() ' room in roof
            End If

            ' The second extension's alternative wall is written whenever its construction is not
            ' s_NA, and without a sheltered flag.
            If Not objRdData.WallConstructionExtension2Alt = s_NA Then
                objWriter.WriteStartElement("SAP-Alternative-Wall", strNS)

                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Construction", CStr(Me.WallConstructionCode(objRdData.WallConstructionExtension2Alt)))
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Type", CStr(Me.WallInsulationCode(objRdData.WallInsulationExtension2Alt, objRdData.WallConstructionExtension2Alt)))
                If objRdData.WallUValueKnownExtension2Alt Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Wall-U-Value", CStr(objRdData.WallUValueExtension2Alt))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Area", CStr(objRdData.WallAreaExtension2Alt))
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness-Measured", Me.BooleanToYN(objRdData.WallThicknessKnownExtension2Alt))
                If objRdData.WallThicknessKnownExtension2Alt Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness", CStr(ConvertToMillimeters(objRdData.WallThicknessExtension2Alt)))
                End If
                If Not objRdData.WallInsulationThicknessExtension2Alt = s_NA Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Thickness", Me.WallInsulationThicknessCode(objRdData.WallInsulationThicknessExtension2Alt))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Dry-Lined", Me.BooleanToYN(objRdData.WallDryLiningPresentExtension2Alt))

                objWriter.WriteEndElement() ' extension 2 alt wall
            End If

            ' Closes the second extension's building part.
            objWriter.WriteEndElement() ' extension 2
            ' The reset and part-number step happen only when the second extension was written, so
            ' a later part's number counts only the parts present.
            lngFloorNumber = 0
            lngCount += 1
        End If

        ' next building part - third extension
        If Not objRdData.AgeBandExtension3 = s_NA Then
            ' The third extension is numbered 2, 3 or 4 depending on which earlier extensions were
            ' written. Example: main, first and third present gives the third extension number 3.
            objWriter.WriteStartElement("SAP-Building-Part", strNS)
            WriteStartElementString(objWriter, strPrefix, strNS, "Building-Part-Number", CStr(lngCount))
            ' The identifier "Extension 3" is fixed, independent of the part number.
            WriteStartElementString(objWriter, strPrefix, strNS, "Identifier", "Extension 3")
            ' Wall fields for the third extension, in the main dwelling's order.
            WriteStartElementString(objWriter, strPrefix, strNS, "Construction-Age-Band", Me.ConstructionDateCode(objRdData.AgeBandExtension3))
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness-Measured", Me.BooleanToYN(objRdData.WallThicknessKnownExtension3))
            If objRdData.WallThicknessKnownExtension3 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness", CStr(ConvertToMillimeters(objRdData.WallThicknessExtension3)))
            End If
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Dry-Lined", Me.BooleanToYN(objRdData.WallDryLiningPresentExtension3))
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Construction", CStr(Me.WallConstructionCode(objRdData.WallConstructionExtension3)))
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Type", CStr(Me.WallInsulationCode(objRdData.WallInsulationExtension3, objRdData.WallConstructionExtension3)))
            If objRdData.WallUValueKnownExtension3 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-U-Value", CStr(objRdData.WallUValueExtension3))
            End If
            If Not objRdData.WallInsulationThicknessExtension3 = s_NA Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Thickness", Me.WallInsulationThicknessCode(objRdData.WallInsulationThicknessExtension3))
            End If
            WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Construction", CStr(Me.RoofTypeCode(objRdData.RoofConstructionExtension3, objRdData.RoofAccessExtension3)))
            WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Location", Me.RoofInsulationLocationCode(objRdData.RoofInsulationTypeExtension3))
            ' Roof thickness for the third extension: "ND" with a known U-value, otherwise the
            ' rafter, flat-roof or general coding.
            If objRdData.RoofUValueKnownExtension3 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", "ND")
            ElseIf objRdData.RoofInsulationTypeExtension3 = "Between Rafters" Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(DistributionLossSource_Unknown))
                WriteStartElementString(objWriter, strPrefix, strNS, "Rafter-Insulation-Thickness", Me.RoofInsulationThicknessCode(objRdData.RoofInsulationThicknessExtension3))
            ElseIf objRdData.RoofInsulationTypeExtension3 = "Flat Roof Insulation" Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(DistributionLossSource_Unknown))
                WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Roof-Insulation-Thickness", Me.FlatRoofInsulationThicknessCode(objRdData.RoofInsulationThicknessExtension3))
            Else
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(objRdData.RoofInsulationThicknessExtension3, objRdData.RoofInsulationTypeExtension3))
            End If
            If objRdData.RoofUValueKnownExtension3 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-U-Value", CStr(objRdData.RoofUValueExtension3))
            End If
            ' Floor numbering for the third extension starts from the reset value 0.
            objWriter.WriteStartElement("SAP-Floor-Dimensions", strNS)

            If objRdData.NoOfStoreysExtension3 > 0 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                If Not objRdData.GroundFloorConstructionExtension3 = s_NA Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Construction", CStr(Me.FloorConstructionCode(objRdData.GroundFloorConstructionExtension3)))
                End If
                If Not objRdData.GroundFloorInsulationExtension3 = s_NA Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Insulation", CStr(Me.FloorInsulationCode(objRdData.GroundFloorInsulationExtension3)))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.GroundFloorPerimeterExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.GroundFloorAreaExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.GroundFloorHeightExtension3))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension3 > 1 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.FirstFloorPerimeterExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.FirstFloorAreaExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.FirstFloorHeightExtension3))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension3 > 2 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.SecondFloorPerimeterExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.SecondFloorAreaExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.SecondFloorHeightExtension3))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension3 > 3 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.ThirdFloorPerimeterExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.ThirdFloorAreaExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.ThirdFloorHeightExtension3))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension3 > 4 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.FourthFloorPerimeterExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.FourthFloorAreaExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.FourthFloorHeightExtension3))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension3 > 5 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.FifthFloorPerimeterExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.FifthFloorAreaExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.FifthFloorHeightExtension3))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            ' The seventh and eighth storeys of the third extension both land on Floor 6 through
            ' this clamp.
            If objRdData.NoOfStoreysExtension3 > 6 Then
                If lngFloorNumber > 6 Then lngFloorNumber = 6
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.SixthFloorPerimeterExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.SixthFloorAreaExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.SixthFloorHeightExtension3))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension3 > 7 Then
                If lngFloorNumber > 6 Then lngFloorNumber = 6
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.SeventhFloorPerimeterExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.SeventhFloorAreaExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.SeventhFloorHeightExtension3))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If

            objWriter.WriteEndElement() ' floor dimensions
            ' The third extension's floor heat loss is always written once this part exists.
            WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Heat-Loss", CStr(Me.HeatLossFloorCode(objRdData.GroundFloorTypeExtension3, objRdData.GroundFloorConstructionExtension3)))
            ' A known third-extension floor U-value suppresses its insulation thickness.
            If Not objRdData.GroundFloorInsulationThicknessExtension3 = s_NA And Not objRdData.GroundFloorUValueKnownExtension3 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Insulation-Thickness", Me.FloorInsulationThicknessCode(objRdData.GroundFloorInsulationThicknessExtension3))
            End If
            If objRdData.GroundFloorUValueKnownExtension3 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor-U-Value", Me.FormatUValue(objRdData.GroundFloorUValueExtension3))
            End If

            ' The third extension's room in roof depends on AgeBandRoofExtension3.
            If Not objRdData.AgeBandRoofExtension3 = s_NA Then
                objWriter.WriteStartElement("SAP-Room-In-Roof", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Area", CStr(objRdData.RoofFloorAreaExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Construction-Age-Band", Me.ConstructionDateCode(objRdData.AgeBandRoofExtension3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Insulation", Me.RoomInRoofInsulationCode(objRdData.RoomsInRoofInsulationTypeExtension3, objRdData.RoomsInRoofWallInsulationThicknessExtension3, objRdData.RoomsInRoofKnownExtension3))
                ' Only the two named insulation types write a thickness for the third extension's
                ' room in roof.
                If (objRdData.RoomsInRoofInsulationTypeExtension3 = "Flat Ceiling Only" Or objRdData.RoomsInRoofInsulationTypeExtension3 = "All Elements") Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(objRdData.RoomsInRoofInsulationThicknessExtension3))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Room-Connected", Me.BooleanToYN(objRdData.RoomsInRoofConnectedExtension3))
                ' Detailed surfaces appear only when the third extension's room-in-roof
                ' measurements are known.
                If objRdData.RoomsInRoofKnownExtension3 Then
                    objWriter.WriteStartElement("Room-In-Roof-Details", strNS)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-Area-1", CStr(objRdData.RoomsInRoofCeilingArea1Extension3))
                    WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-U-Value-1", CStr(objRdData.RoomsInRoofCeilingUValue1Extension3))
                    If Not objRdData.RoomsInRoofCeilingArea2Extension3 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-Area-2", CStr(objRdData.RoomsInRoofCeilingArea2Extension3))
                    End If
                    If Not objRdData.RoomsInRoofCeilingUValue2Extension3 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-U-Value-2", CStr(objRdData.RoomsInRoofCeilingUValue2Extension3))
                    End If
                    WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-Area-1", CStr(objRdData.RoomsInRoofStudArea1Extension3))
                    WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-U-Value-1", CStr(objRdData.RoomsInRoofStudUValue1Extension3))
                    If Not objRdData.RoomsInRoofStudArea2Extension3 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-Area-2", CStr(objRdData.RoomsInRoofStudArea2Extension3))
                    End If
                    If Not objRdData.RoomsInRoofStudUValue2Extension3 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-U-Value-2", CStr(objRdData.RoomsInRoofStudUValue2Extension3))
                    End If
                    WriteStartElementString(objWriter, strPrefix, strNS, "Slope-Area-1", CStr(objRdData.RoomsInRoofSlopeArea1Extension3))
                    WriteStartElementString(objWriter, strPrefix, strNS, "Slope-U-Value-1", CStr(objRdData.RoomsInRoofSlopeUValue1Extension3))
                    If Not objRdData.RoomsInRoofSlopeArea2Extension3 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Slope-Area-2", CStr(objRdData.RoomsInRoofSlopeArea2Extension3))
                    End If
                    If Not objRdData.RoomsInRoofSlopeUValue2Extension3 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Slope-U-Value-2", CStr(objRdData.RoomsInRoofSlopeUValue2Extension3))
                    End If
                    WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-Area-1", CStr(objRdData.RoomsInRoofGableArea1Extension3))
                    WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-U-Value-1", CStr(objRdData.RoomsInRoofGableUValue1Extension3))
                    If Not objRdData.RoomsInRoofGableArea2Extension3 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-Area-2", CStr(objRdData.RoomsInRoofGableArea2Extension3))
                    End If
                    If Not objRdData.RoomsInRoofGableUValue2Extension3 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-U-Value-2", CStr(objRdData.RoomsInRoofGableUValue2Extension3))
                    End If

                    objWriter.WriteEndElement() ' room in roof details
                End If
                objWriter.WriteEndElement() ' room in roof
            End If

            ' The third extension's alternative wall depends only on its construction field and
            ' carries no sheltered flag.
            If Not objRdData.WallConstructionExtension3Alt = s_NA Then
                objWriter.WriteStartElement("SAP-Alternative-Wall", strNS)

                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Construction", CStr(Me.WallConstructionCode(objRdData.WallConstructionExtension3Alt)))
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Type", CStr(Me.WallInsulationCode(objRdData.WallInsulationExtension3Alt, objRdData.WallConstructionExtension3Alt)))
                If objRdData.WallUValueKnownExtension3Alt Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Wall-U-Value", CStr(objRdData.WallUValueExtension3Alt))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Area", CStr(objRdData.WallAreaExtension3Alt))
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness-Measured", Me.BooleanToYN(objRdData.WallThicknessKnownExtension3Alt))
                If objRdData.WallThicknessKnownExtension3Alt Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness", CStr(ConvertToMillimeters(objRdData.WallThicknessExtension3Alt)))
                End If
                If Not objRdData.WallInsulationThicknessExtension3Alt = s_NA Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Thickness", Me.WallInsulationThicknessCode(objRdData.WallInsulationThicknessExtension3Alt))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Dry-Lined", Me.BooleanToYN(objRdData.WallDryLiningPresentExtension3Alt))

                objWriter.WriteEndElement() ' extension 3 alt wall
            End If


            ' Closes the third extension's building part.
            objWriter.WriteEndElement() ' extension 3
            ' Advances only when the third extension was written, so the fourth extension's number
            ' depends on how many earlier extensions exist.
            lngFloorNumber = 0
            lngCount += 1
        End If
        ' next building part - fourth extension
        If Not objRdData.AgeBandExtension4 = s_NA Then
            ' The fourth extension is the last part. Its number runs from 2 to 5. Example: all
            ' four extensions present gives it number 5; only this extension present gives it 2.
            objWriter.WriteStartElement("SAP-Building-Part", strNS)
            WriteStartElementString(objWriter, strPrefix, strNS, "Building-Part-Number", CStr(lngCount))
            ' The identifier is fixed at "Extension 4".
            WriteStartElementString(objWriter, strPrefix, strNS, "Identifier", "Extension 4")
            ' The wall fields come from the Extension4 properties, in the same order as every
            ' other part.
            WriteStartElementString(objWriter, strPrefix, strNS, "Construction-Age-Band", Me.ConstructionDateCode(objRdData.AgeBandExtension4))
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness-Measured", Me.BooleanToYN(objRdData.WallThicknessKnownExtension4))
            If objRdData.WallThicknessKnownExtension4 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness", CStr(ConvertToMillimeters(objRdData.WallThicknessExtension4)))
            End If
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Dry-Lined", Me.BooleanToYN(objRdData.WallDryLiningPresentExtension4))
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Construction", CStr(Me.WallConstructionCode(objRdData.WallConstructionExtension4)))
            WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Type", CStr(Me.WallInsulationCode(objRdData.WallInsulationExtension4, objRdData.WallConstructionExtension4)))
            If objRdData.WallUValueKnownExtension4 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-U-Value", CStr(objRdData.WallUValueExtension4))
            End If
            If Not objRdData.WallInsulationThicknessExtension4 = s_NA Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Thickness", Me.WallInsulationThicknessCode(objRdData.WallInsulationThicknessExtension4))
            End If
            WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Construction", CStr(Me.RoofTypeCode(objRdData.RoofConstructionExtension4, objRdData.RoofAccessExtension4)))
            WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Location", Me.RoofInsulationLocationCode(objRdData.RoofInsulationTypeExtension4))
            ' Roof thickness for the fourth extension follows the same four cases. A known U-value
            ' writes "ND" and then Roof-U-Value.
            If objRdData.RoofUValueKnownExtension4 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", "ND")
            ElseIf objRdData.RoofInsulationTypeExtension4 = "Between Rafters" Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(DistributionLossSource_Unknown))
                WriteStartElementString(objWriter, strPrefix, strNS, "Rafter-Insulation-Thickness", Me.RoofInsulationThicknessCode(objRdData.RoofInsulationThicknessExtension4))
            ElseIf objRdData.RoofInsulationTypeExtension4 = "Flat Roof Insulation" Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(DistributionLossSource_Unknown))
                WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Roof-Insulation-Thickness", Me.FlatRoofInsulationThicknessCode(objRdData.RoofInsulationThicknessExtension4))
            Else
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(objRdData.RoofInsulationThicknessExtension4, objRdData.RoofInsulationTypeExtension4))
            End If
            If objRdData.RoofUValueKnownExtension4 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-U-Value", CStr(objRdData.RoofUValueExtension4))
            End If
            ' The fourth extension's floors are numbered from 0.
            objWriter.WriteStartElement("SAP-Floor-Dimensions", strNS)

            ' Only the fourth extension's ground floor gets construction and insulation codes,
            ' each skipped on s_NA.
            If objRdData.NoOfStoreysExtension4 > 0 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                If Not objRdData.GroundFloorConstructionExtension4 = s_NA Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Construction", CStr(Me.FloorConstructionCode(objRdData.GroundFloorConstructionExtension4)))
                End If
                If Not objRdData.GroundFloorInsulationExtension4 = s_NA Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Insulation", CStr(Me.FloorInsulationCode(objRdData.GroundFloorInsulationExtension4)))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.GroundFloorPerimeterExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.GroundFloorAreaExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.GroundFloorHeightExtension4))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension4 > 1 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.FirstFloorPerimeterExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.FirstFloorAreaExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.FirstFloorHeightExtension4))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension4 > 2 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.SecondFloorPerimeterExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.SecondFloorAreaExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.SecondFloorHeightExtension4))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension4 > 3 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.ThirdFloorPerimeterExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.ThirdFloorAreaExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.ThirdFloorHeightExtension4))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension4 > 4 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.FourthFloorPerimeterExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.FourthFloorAreaExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.FourthFloorHeightExtension4))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension4 > 5 Then
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.FifthFloorPerimeterExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.FifthFloorAreaExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.FifthFloorHeightExtension4))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            ' The storey clamp applies here too, capping Floor at 6 for the seventh and eighth
            ' storeys.
            If objRdData.NoOfStoreysExtension4 > 6 Then
                If lngFloorNumber > 6 Then lngFloorNumber = 6
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.SixthFloorPerimeterExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.SixthFloorAreaExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.SixthFloorHeightExtension4))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If
            If objRdData.NoOfStoreysExtension4 > 7 Then
                If lngFloorNumber > 6 Then lngFloorNumber = 6
                objWriter.WriteStartElement("SAP-Floor-Dimension", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor", CStr(lngFloorNumber))
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Loss-Perimeter", CStr(objRdData.SeventhFloorPerimeterExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Total-Floor-Area", CStr(objRdData.SeventhFloorAreaExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Room-Height", CStr(objRdData.SeventhFloorHeightExtension4))
                objWriter.WriteEndElement()
                lngFloorNumber += 1
            End If

            objWriter.WriteEndElement() ' floor dimensions

            ' The fourth extension's floor heat loss is coded from its own ground floor type and
            ' construction.
            WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Heat-Loss", CStr(Me.HeatLossFloorCode(objRdData.GroundFloorTypeExtension4, objRdData.GroundFloorConstructionExtension4)))
            ' At most one of insulation thickness and floor U-value is written for the fourth
            ' extension.
            If Not objRdData.GroundFloorInsulationThicknessExtension4 = s_NA And Not objRdData.GroundFloorUValueKnownExtension4 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Insulation-Thickness", Me.FloorInsulationThicknessCode(objRdData.GroundFloorInsulationThicknessExtension4))
            End If
            If objRdData.GroundFloorUValueKnownExtension4 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor-U-Value", Me.FormatUValue(objRdData.GroundFloorUValueExtension4))
            End If

            ' The fourth extension's room in roof depends on its own roof age band.
            If Not objRdData.AgeBandRoofExtension4 = s_NA Then
                objWriter.WriteStartElement("SAP-Room-In-Roof", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Floor-Area", CStr(objRdData.RoofFloorAreaExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Construction-Age-Band", Me.ConstructionDateCode(objRdData.AgeBandRoofExtension4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Insulation", Me.RoomInRoofInsulationCode(objRdData.RoomsInRoofInsulationTypeExtension4, objRdData.RoomsInRoofWallInsulationThicknessExtension4, objRdData.RoomsInRoofKnownExtension4))
                ' As in the other extensions, only "Flat Ceiling Only" and "All Elements" write a
                ' thickness.
                If (objRdData.RoomsInRoofInsulationTypeExtension4 = "Flat Ceiling Only" Or objRdData.RoomsInRoofInsulationTypeExtension4 = "All Elements") Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Insulation-Thickness", Me.RoofInsulationThicknessCode(objRdData.RoomsInRoofInsulationThicknessExtension4))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Roof-Room-Connected", Me.BooleanToYN(objRdData.RoomsInRoofConnectedExtension4))
                ' The detailed room-in-roof surfaces for the fourth extension follow the shared
                ' layout and drop second values that are zero.
                If objRdData.RoomsInRoofKnownExtension4 Then
                    objWriter.WriteStartElement("Room-In-Roof-Details", strNS)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-Area-1", CStr(objRdData.RoomsInRoofCeilingArea1Extension4))
                    WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-U-Value-1", CStr(objRdData.RoomsInRoofCeilingUValue1Extension4))
                    If Not objRdData.RoomsInRoofCeilingArea2Extension4 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-Area-2", CStr(objRdData.RoomsInRoofCeilingArea2Extension4))
                    End If
                    If Not objRdData.RoomsInRoofCeilingUValue2Extension4 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Flat-Ceiling-U-Value-2", CStr(objRdData.RoomsInRoofCeilingUValue2Extension4))
                    End If
                    WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-Area-1", CStr(objRdData.RoomsInRoofStudArea1Extension4))
                    WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-U-Value-1", CStr(objRdData.RoomsInRoofStudUValue1Extension4))
                    If Not objRdData.RoomsInRoofStudArea2Extension4 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-Area-2", CStr(objRdData.RoomsInRoofStudArea2Extension4))
                    End If
                    If Not objRdData.RoomsInRoofStudUValue2Extension4 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Stud-Wall-U-Value-2", CStr(objRdData.RoomsInRoofStudUValue2Extension4))
                    End If
                    WriteStartElementString(objWriter, strPrefix, strNS, "Slope-Area-1", CStr(objRdData.RoomsInRoofSlopeArea1Extension4))
                    WriteStartElementString(objWriter, strPrefix, strNS, "Slope-U-Value-1", CStr(objRdData.RoomsInRoofSlopeUValue1Extension4))
                    If Not objRdData.RoomsInRoofSlopeArea2Extension4 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Slope-Area-2", CStr(objRdData.RoomsInRoofSlopeArea2Extension4))
                    End If
                    If Not objRdData.RoomsInRoofSlopeUValue2Extension4 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Slope-U-Value-2", CStr(objRdData.RoomsInRoofSlopeUValue2Extension4))
                    End If
                    WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-Area-1", CStr(objRdData.RoomsInRoofGableArea1Extension4))
                    WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-U-Value-1", CStr(objRdData.RoomsInRoofGableUValue1Extension4))
                    If Not objRdData.RoomsInRoofGableArea2Extension4 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-Area-2", CStr(objRdData.RoomsInRoofGableArea2Extension4))
                    End If
                    If Not objRdData.RoomsInRoofGableUValue2Extension4 = 0 Then
                        WriteStartElementString(objWriter, strPrefix, strNS, "Gable-Wall-U-Value-2", CStr(objRdData.RoomsInRoofGableUValue2Extension4))
                    End If

                    objWriter.WriteEndElement() ' room in roof details
                End If
                objWriter.WriteEndElement() ' room in roof
            End If

            ' The fourth extension's alternative wall is written whenever its construction is not
            ' s_NA, again without a sheltered flag.
            If Not objRdData.WallConstructionExtension4Alt = s_NA Then
                objWriter.WriteStartElement("SAP-Alternative-Wall", strNS)

                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Construction", CStr(Me.WallConstructionCode(objRdData.WallConstructionExtension4Alt)))
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Type", CStr(Me.WallInsulationCode(objRdData.WallInsulationExtension4Alt, objRdData.WallConstructionExtension4Alt)))
                If objRdData.WallUValueKnownExtension4Alt Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Wall-U-Value", CStr(objRdData.WallUValueExtension4Alt))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Area", CStr(objRdData.WallAreaExtension4Alt))
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness-Measured", Me.BooleanToYN(objRdData.WallThicknessKnownExtension4Alt))
                If objRdData.WallThicknessKnownExtension4Alt Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Thickness", CStr(ConvertToMillimeters(objRdData.WallThicknessExtension4Alt)))
                End If
                If Not objRdData.WallInsulationThicknessExtension4Alt = s_NA Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Insulation-Thickness", Me.WallInsulationThicknessCode(objRdData.WallInsulationThicknessExtension4Alt))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Wall-Dry-Lined", Me.BooleanToYN(objRdData.WallDryLiningPresentExtension4Alt))

                objWriter.WriteEndElement() ' extension 4 alt wall
            End If


            ' Closes the fourth extension's part, the last element this method writes. The
            ' caller's open element is then the writer's current element again.
            objWriter.WriteEndElement() ' extension 4

            lngFloorNumber = 0
            lngCount += 1
        End If

    End Sub
End Class
