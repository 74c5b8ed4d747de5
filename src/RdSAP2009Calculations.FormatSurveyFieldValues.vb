' Flattens one RdSAP2009Data record into a single string of field values separated by a comma and
' a space, covering one of three column groups chosen by intTableNumber. Table 1 holds the
' results, survey details, dwelling description and all wall parts. Table 2 holds glazing, the
' twelve window slots, doors, floors and roofs. Table 3 holds rooms in roof, dimensions,
' conservatory, block and building-services fields. Every string starts with PropertyCode, and
' each value's column is fixed only by the order of the appends, so any reader of these strings
' must follow the same order.
Option Compare Text

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

#Region "CSV Files"
    ''' <summary>
    ''' Builds one row for the group picked by intTableNumber, which defaults to 1. The three If
    ''' blocks test separate values, so at most one runs per call. Any number other than 1, 2 or 3
    ''' matches none of them and returns PropertyCode alone. A full record therefore needs three
    ''' calls, one per table number, each giving its own row that begins with the same PropertyCode.
    ''' </summary>
    Public Function FormatReducedEnergyFieldValues(ByVal Energy As SAP2009Calculations.RdSAP2009Data, Optional ByVal intTableNumber As Integer = 1) As String
        ' Left unassigned, so it starts as Nothing. The & operator treats Nothing as an empty
        ' string, so the first append below yields PropertyCode by itself with no leading
        ' separator.
        Dim strFields As String

        ' PropertyCode is appended directly, not through sqlText, and with no separator in front.
        ' Every later field adds ", " before its value, so a row never ends with a separator. For
        ' example, if PropertyCode converts to P1 and the group has one field, the row reads "P1,
        ' " followed by that value.
        strFields = strFields & Energy.PropertyCode

        ' Table 1 holds the rating results first, then survey, location and dwelling details, then
        ' ten wall blocks. Adding, removing or moving any line here shifts the column of every
        ' field after it.
        If intTableNumber = 1 Then
            ' Numbers are appended unquoted. Fractional ones go through Str, whose decimal point is
            ' a full stop whatever the culture, so 1.5 is never written 1,5 and read as two values.
            strFields = strFields & ", " & Str(Energy.TERValue)
            ' Str also puts a leading space before a non-negative number and a minus sign before a
            ' negative one. So a TERRating of 21.5 is written as ",  21.5", with two spaces, and
            ' -3 is written as ", -3". A reader splitting on commas has to trim the values.
            strFields = strFields & ", " & Str(Energy.TERRating)
            strFields = strFields & ", " & Str(Energy.DERValue)
            strFields = strFields & ", " & Str(Energy.DERrating)
            strFields = strFields & ", " & Str(Energy.EIValue)
            ' EIRating is appended with & and not Str, so it gets the runtime's default
            ' conversion. For whole numbers the result is the same in every culture. A fractional
            ' value here would follow the current culture's decimal separator, unlike the Str
            ' columns around it.
            strFields = strFields & ", " & Energy.EIRating
            ' Text fields such as the band go through sqlText, and whatever it returns is inserted
            ' between the separators as it stands. The band columns sit right after their numeric
            ' value and rating columns.
            strFields = strFields & ", " & sqlText(Energy.EIBand)
            ' The SAP result follows the same value, rating, band pattern as the EI columns above:
            ' a Str value, a rating appended directly, and a band through sqlText.
            strFields = strFields & ", " & Str(Energy.SAPValue)
            strFields = strFields & ", " & Energy.SAPrating
            strFields = strFields & ", " & sqlText(Energy.SAPBand)
            ' Heating demand, emissions, primary energy and cost figures all go through Str, so
            ' each one has the culture-independent decimal point and a leading space when it is
            ' not negative.
            strFields = strFields & ", " & Str(Energy.RHISpaceHeating)
            strFields = strFields & ", " & Str(Energy.RHIWaterHeating)
            strFields = strFields & ", " & Str(Energy.CO2Emissions)
            strFields = strFields & ", " & Str(Energy.CO2EmissionsM2)
            strFields = strFields & ", " & Str(Energy.CO2EmissionsKG)
            strFields = strFields & ", " & Str(Energy.PrimaryEnergy)
            strFields = strFields & ", " & Str(Energy.PrimaryEnergyM2)
            strFields = strFields & ", " & Str(Energy.EnergyCost)
            strFields = strFields & ", " & Str(Energy.EnergyCostM2)
            ' SAPversion and SAPSystem are written as text through sqlText, not as numbers, even
            ' though they come right after the numeric cost columns.
            strFields = strFields & ", " & sqlText(Energy.SAPversion)
            strFields = strFields & ", " & sqlText(Energy.SAPSystem)
            ' SurveyDate is the first of three date fields in this method. All three go through
            ' sqlTime instead of being appended directly.
            strFields = strFields & ", " & sqlTime(Energy.SurveyDate)
            strFields = strFields & ", " & sqlText(Energy.Competency)
            ' RPD and the ten Addenda values are appended directly, with no sqlText or Str. They
            ' take eleven consecutive columns, in the order RPD, Addenda1 through Addenda10.
            strFields = strFields & ", " & Energy.RPD
            strFields = strFields & ", " & Energy.Addenda1
            strFields = strFields & ", " & Energy.Addenda2
            strFields = strFields & ", " & Energy.Addenda3
            strFields = strFields & ", " & Energy.Addenda4
            strFields = strFields & ", " & Energy.Addenda5
            strFields = strFields & ", " & Energy.Addenda6
            strFields = strFields & ", " & Energy.Addenda7
            strFields = strFields & ", " & Energy.Addenda8
            strFields = strFields & ", " & Energy.Addenda9
            strFields = strFields & ", " & Energy.Addenda10
            ' The location, transaction and dwelling-type fields are six text columns, each passed
            ' through sqlText.
            strFields = strFields & ", " & sqlText(Energy.Region)
            strFields = strFields & ", " & sqlText(Energy.Region2)
            strFields = strFields & ", " & sqlText(Energy.TransactionType)
            strFields = strFields & ", " & sqlText(Energy.DwellingType1)
            strFields = strFields & ", " & sqlText(Energy.DwellingType2)
            strFields = strFields & ", " & sqlText(Energy.DwellingType3)
            ' Flags go through BooleanToInt instead of being appended with &. Appending a Boolean
            ' directly would write the words True or False into the row. The same rule holds for
            ' every Boolean-named field in all three tables.
            strFields = strFields & ", " & BooleanToInt(Energy.WelshEPC)
            strFields = strFields & ", " & BooleanToInt(Energy.ScotlandCR)
            strFields = strFields & ", " & BooleanToInt(Energy.ScotlandER)
            ' The age bands take ten text columns: the main part and four extensions for the
            ' walls, then the same five for the roof.
            strFields = strFields & ", " & sqlText(Energy.AgeBandMain)
            strFields = strFields & ", " & sqlText(Energy.AgeBandExtension)
            strFields = strFields & ", " & sqlText(Energy.AgeBandExtension2)
            strFields = strFields & ", " & sqlText(Energy.AgeBandExtension3)
            strFields = strFields & ", " & sqlText(Energy.AgeBandExtension4)
            strFields = strFields & ", " & sqlText(Energy.AgeBandRoof)
            strFields = strFields & ", " & sqlText(Energy.AgeBandRoofExtension)
            strFields = strFields & ", " & sqlText(Energy.AgeBandRoofExtension2)
            strFields = strFields & ", " & sqlText(Energy.AgeBandRoofExtension3)
            strFields = strFields & ", " & sqlText(Energy.AgeBandRoofExtension4)
            ' Chimney, room and heated-room counts are appended directly. Like the storey and
            ' light counts below, they rely on & conversion.
            strFields = strFields & ", " & Energy.NoOfOpenChimneys
            strFields = strFields & ", " & Energy.NoOfRooms
            strFields = strFields & ", " & Energy.NoOfHeatedRooms
            strFields = strFields & ", " & sqlText(Energy.ConservatoryType)
            strFields = strFields & ", " & sqlText(Energy.VentilationType)
            strFields = strFields & ", " & sqlText(Energy.TerrainType)
            ' The storey counts cover the main part and four extensions, in the same 1 to 4 order
            ' the wall, floor and roof blocks use later.
            strFields = strFields & ", " & Energy.NoOfStoreys
            strFields = strFields & ", " & Energy.NoOfStoreysExtension
            strFields = strFields & ", " & Energy.NoOfStoreysExtension2
            strFields = strFields & ", " & Energy.NoOfStoreysExtension3
            strFields = strFields & ", " & Energy.NoOfStoreysExtension4
            strFields = strFields & ", " & Energy.NoOfLights
            strFields = strFields & ", " & Energy.NoOfLEL
            ' LELPercentage is appended directly, not through Str, so it does not get the leading
            ' space that the Str columns have.
            strFields = strFields & ", " & Energy.LELPercentage
            strFields = strFields & ", " & BooleanToInt(Energy.FixedAirConditioningPresent)

            ' The main wall block has ten fields: construction, insulation, U-value known,
            ' U-value, U-value evidence, insulation thickness, insulation evidence, thickness
            ' known, thickness and dry lining. The main part and each of the four extensions
            ' repeat these ten in this order.
            strFields = strFields & ", " & sqlText(Energy.WallConstructionMain)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationMain)
            strFields = strFields & ", " & BooleanToInt(Energy.WallUValueKnownMain)
            strFields = strFields & ", " & Str(Energy.WallUValueMain)
            strFields = strFields & ", " & sqlText(Energy.WallUValueEvidenceMain)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationThicknessMain)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationEvidenceMain)
            strFields = strFields & ", " & BooleanToInt(Energy.WallThicknessKnownMain)
            strFields = strFields & ", " & Str(Energy.WallThicknessMain)
            strFields = strFields & ", " & BooleanToInt(Energy.WallDryLiningPresentMain)

            ' The main alternative wall block has twelve fields. It adds WallAreaAlt after the
            ' thickness and, only here, the WallShelteredAlt flag at the end.
            strFields = strFields & ", " & sqlText(Energy.WallConstructionAlt)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationAlt)
            strFields = strFields & ", " & BooleanToInt(Energy.WallUValueKnownAlt)
            strFields = strFields & ", " & Str(Energy.WallUValueAlt)
            strFields = strFields & ", " & sqlText(Energy.WallUValueEvidenceAlt)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationThicknessAlt)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationEvidenceAlt)
            strFields = strFields & ", " & BooleanToInt(Energy.WallThicknessKnownAlt)
            strFields = strFields & ", " & Str(Energy.WallThicknessAlt)
            ' The alternative wall area goes between thickness and dry lining. Primary walls have
            ' no area column, so the alternative blocks are one column longer than their primary
            ' blocks at this point.
            strFields = strFields & ", " & Str(Energy.WallAreaAlt)
            strFields = strFields & ", " & BooleanToInt(Energy.WallDryLiningPresentAlt)
            ' No other wall block has a sheltered flag. This is the only place the main
            ' alternative block differs from the extension alternative blocks.
            strFields = strFields & ", " & BooleanToInt(Energy.WallShelteredAlt)

            ' The first extension's primary wall block has the same ten fields in the same order
            ' as the main block, with the Extension suffix.
            strFields = strFields & ", " & sqlText(Energy.WallConstructionExtension)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationExtension)
            strFields = strFields & ", " & BooleanToInt(Energy.WallUValueKnownExtension)
            strFields = strFields & ", " & Str(Energy.WallUValueExtension)
            strFields = strFields & ", " & sqlText(Energy.WallUValueEvidenceExtension)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationThicknessExtension)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationEvidenceExtension)
            strFields = strFields & ", " & BooleanToInt(Energy.WallThicknessKnownExtension)
            strFields = strFields & ", " & Str(Energy.WallThicknessExtension)
            strFields = strFields & ", " & BooleanToInt(Energy.WallDryLiningPresentExtension)

            ' The extension alternative blocks have eleven fields each. They keep the area column,
            ' but unlike the main alternative block they have no sheltered flag.
            strFields = strFields & ", " & sqlText(Energy.WallConstructionExtensionAlt)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationExtensionAlt)
            strFields = strFields & ", " & BooleanToInt(Energy.WallUValueKnownExtensionAlt)
            strFields = strFields & ", " & Str(Energy.WallUValueExtensionAlt)
            strFields = strFields & ", " & sqlText(Energy.WallUValueEvidenceExtensionAlt)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationThicknessExtensionAlt)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationEvidenceExtensionAlt)
            strFields = strFields & ", " & BooleanToInt(Energy.WallThicknessKnownExtensionAlt)
            strFields = strFields & ", " & Str(Energy.WallThicknessExtensionAlt)
            strFields = strFields & ", " & Str(Energy.WallAreaExtensionAlt)
            strFields = strFields & ", " & BooleanToInt(Energy.WallDryLiningPresentExtensionAlt)

            ' The second extension repeats the ten-field primary and eleven-field alternative
            ' pattern. The third and fourth extensions below do the same.
            strFields = strFields & ", " & sqlText(Energy.WallConstructionExtension2)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationExtension2)
            strFields = strFields & ", " & BooleanToInt(Energy.WallUValueKnownExtension2)
            strFields = strFields & ", " & Str(Energy.WallUValueExtension2)
            strFields = strFields & ", " & sqlText(Energy.WallUValueEvidenceExtension2)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationThicknessExtension2)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationEvidenceExtension2)
            strFields = strFields & ", " & BooleanToInt(Energy.WallThicknessKnownExtension2)
            strFields = strFields & ", " & Str(Energy.WallThicknessExtension2)
            strFields = strFields & ", " & BooleanToInt(Energy.WallDryLiningPresentExtension2)

            ' The Extension2Alt block lists the same eleven fields as ExtensionAlt, ending with
            ' area and then dry lining.
            strFields = strFields & ", " & sqlText(Energy.WallConstructionExtension2Alt)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationExtension2Alt)
            strFields = strFields & ", " & BooleanToInt(Energy.WallUValueKnownExtension2Alt)
            strFields = strFields & ", " & Str(Energy.WallUValueExtension2Alt)
            strFields = strFields & ", " & sqlText(Energy.WallUValueEvidenceExtension2Alt)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationThicknessExtension2Alt)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationEvidenceExtension2Alt)
            strFields = strFields & ", " & BooleanToInt(Energy.WallThicknessKnownExtension2Alt)
            strFields = strFields & ", " & Str(Energy.WallThicknessExtension2Alt)
            strFields = strFields & ", " & Str(Energy.WallAreaExtension2Alt)
            strFields = strFields & ", " & BooleanToInt(Energy.WallDryLiningPresentExtension2Alt)

            ' The third extension's primary block has ten fields, matching the main block's order.
            strFields = strFields & ", " & sqlText(Energy.WallConstructionExtension3)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationExtension3)
            strFields = strFields & ", " & BooleanToInt(Energy.WallUValueKnownExtension3)
            strFields = strFields & ", " & Str(Energy.WallUValueExtension3)
            strFields = strFields & ", " & sqlText(Energy.WallUValueEvidenceExtension3)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationThicknessExtension3)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationEvidenceExtension3)
            strFields = strFields & ", " & BooleanToInt(Energy.WallThicknessKnownExtension3)
            strFields = strFields & ", " & Str(Energy.WallThicknessExtension3)
            strFields = strFields & ", " & BooleanToInt(Energy.WallDryLiningPresentExtension3)

            ' The third extension's alternative block has eleven fields, with area before dry
            ' lining.
            strFields = strFields & ", " & sqlText(Energy.WallConstructionExtension3Alt)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationExtension3Alt)
            strFields = strFields & ", " & BooleanToInt(Energy.WallUValueKnownExtension3Alt)
            strFields = strFields & ", " & Str(Energy.WallUValueExtension3Alt)
            strFields = strFields & ", " & sqlText(Energy.WallUValueEvidenceExtension3Alt)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationThicknessExtension3Alt)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationEvidenceExtension3Alt)
            strFields = strFields & ", " & BooleanToInt(Energy.WallThicknessKnownExtension3Alt)
            strFields = strFields & ", " & Str(Energy.WallThicknessExtension3Alt)
            strFields = strFields & ", " & Str(Energy.WallAreaExtension3Alt)
            strFields = strFields & ", " & BooleanToInt(Energy.WallDryLiningPresentExtension3Alt)

            ' The fourth extension is the last primary wall block. The wall blocks together add
            ' 106 columns after the 68 results and dwelling columns that follow PropertyCode.
            strFields = strFields & ", " & sqlText(Energy.WallConstructionExtension4)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationExtension4)
            strFields = strFields & ", " & BooleanToInt(Energy.WallUValueKnownExtension4)
            strFields = strFields & ", " & Str(Energy.WallUValueExtension4)
            strFields = strFields & ", " & sqlText(Energy.WallUValueEvidenceExtension4)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationThicknessExtension4)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationEvidenceExtension4)
            strFields = strFields & ", " & BooleanToInt(Energy.WallThicknessKnownExtension4)
            strFields = strFields & ", " & Str(Energy.WallThicknessExtension4)
            strFields = strFields & ", " & BooleanToInt(Energy.WallDryLiningPresentExtension4)

            strFields = strFields & ", " & sqlText(Energy.WallConstructionExtension4Alt)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationExtension4Alt)
            strFields = strFields & ", " & BooleanToInt(Energy.WallUValueKnownExtension4Alt)
            strFields = strFields & ", " & Str(Energy.WallUValueExtension4Alt)
            strFields = strFields & ", " & sqlText(Energy.WallUValueEvidenceExtension4Alt)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationThicknessExtension4Alt)
            strFields = strFields & ", " & sqlText(Energy.WallInsulationEvidenceExtension4Alt)
            strFields = strFields & ", " & BooleanToInt(Energy.WallThicknessKnownExtension4Alt)
            strFields = strFields & ", " & Str(Energy.WallThicknessExtension4Alt)
            strFields = strFields & ", " & Str(Energy.WallAreaExtension4Alt)
            ' This is the last column of table 1. The row ends here with no trailing separator.
            ' Counting PropertyCode, a table 1 row has 175 values.
            strFields = strFields & ", " & BooleanToInt(Energy.WallDryLiningPresentExtension4Alt)

        End If

        ' Table 2 starts with the main glazing summary, then twelve window slots, doors, ground
        ' and exposed floors for five parts, and five roof blocks.
        If intTableNumber = 2 Then
            ' WindowAreaMain is formatted as text through sqlText. The per-window pWindowArea in
            ' the loop goes through Str instead, so the two area columns are formatted
            ' differently.
            strFields = strFields & ", " & sqlText(Energy.WindowAreaMain)
            strFields = strFields & ", " & BooleanToInt(Energy.DoubleGlazingMultipleMain)
            ' The glazing percentage is appended directly. It sits between two flags that go
            ' through BooleanToInt.
            strFields = strFields & ", " & Energy.DoubleGlazingPercentageMain
            strFields = strFields & ", " & BooleanToInt(Energy.DoubleGlazingValuesKnown)
            strFields = strFields & ", " & Str(Energy.DoubleGlazingUValue)
            strFields = strFields & ", " & Str(Energy.DoubleGlazingGValue)
            strFields = strFields & ", " & sqlText(Energy.DoubleGlazingSource)
            strFields = strFields & ", " & sqlText(Energy.DoubleGlazingTypeMain)
            strFields = strFields & ", " & sqlText(Energy.DoubleGlazingInstalledMain)

            Dim intItem As Integer
            ' The loop always runs twelve times, however many windows were entered, and writes
            ' nine columns each time. That gives 108 window columns, and every later table 2
            ' column is offset by them. For example, the third window's orientation is column 2 of
            ' slot 3, which is 18 + 2 = 20 columns into the window section.
            For intItem = 1 To 12 Step 1
                ' The nine p-prefixed properties are read right after this assignment, and intItem
                ' is the only thing that changes between passes. So the assignment must come
                ' before the reads for each slot's values to come from the index it sets. When the
                ' loop ends, the last index set is 12.
                Energy.pSelectedIndex = intItem
                strFields = strFields & ", " & sqlText(Energy.pWindowLocation)
                strFields = strFields & ", " & sqlText(Energy.pWindowOrientation)
                ' Each slot's U-value known flag goes through BooleanToInt, like the main
                ' DoubleGlazingValuesKnown flag above.
                strFields = strFields & ", " & BooleanToInt(Energy.pDoubleGlazingValuesKnown)
                strFields = strFields & ", " & Str(Energy.pDoubleGlazingUValue)
                strFields = strFields & ", " & Str(Energy.pDoubleGlazingGValue)
                strFields = strFields & ", " & sqlText(Energy.pDoubleGlazingSource)
                strFields = strFields & ", " & sqlText(Energy.pWindowType)
                ' Each slot writes its area through Str, and then its rooflight flag, which is the
                ' ninth and last column of the slot.
                strFields = strFields & ", " & Str(Energy.pWindowArea)
                strFields = strFields & ", " & BooleanToInt(Energy.pRooflight)
            Next

            ' The door section has five columns: the draught-stripped percentage, the door and
            ' insulated-door counts (appended directly), the door U-value through Str, and the
            ' insulation evidence as text.
            strFields = strFields & ", " & Energy.PercentDraughtStripped
            strFields = strFields & ", " & Energy.NoOfDoors
            strFields = strFields & ", " & Energy.NoOfInsulatedDoors
            strFields = strFields & ", " & Str(Energy.DoorsUValue)
            strFields = strFields & ", " & sqlText(Energy.DoorsInsulationEvidence)

            ' A ground floor block has eight fields, with U-value known and U-value coming before
            ' the U-value evidence and the insulation thickness and evidence.
            strFields = strFields & ", " & sqlText(Energy.GroundFloorType)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorConstruction)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorInsulation)
            strFields = strFields & ", " & BooleanToInt(Energy.GroundFloorUValueKnown)
            strFields = strFields & ", " & Str(Energy.GroundFloorUValue)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorUValueEvidence)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorInsulationThickness)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorInsulationEvidence)

            ' An exposed floor block has seven fields. The level is appended directly, and here
            ' the insulation evidence comes before the U-value known flag, which is a different
            ' order from the ground floor block above.
            strFields = strFields & ", " & Energy.ExposedFloorLevel
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorType)
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorInsulation)
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorInsulationEvidence)
            strFields = strFields & ", " & BooleanToInt(Energy.ExposedFloorUValueKnown)
            strFields = strFields & ", " & Str(Energy.ExposedFloorUValue)
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorUValueEvidence)

            ' Each extension repeats the ground floor block of eight and then the exposed floor
            ' block of seven. That is fifteen columns per extension and sixty for the four.
            strFields = strFields & ", " & sqlText(Energy.GroundFloorTypeExtension)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorConstructionExtension)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorInsulationExtension)
            strFields = strFields & ", " & BooleanToInt(Energy.GroundFloorUValueKnownExtension)
            strFields = strFields & ", " & Str(Energy.GroundFloorUValueExtension)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorUValueEvidenceExtension)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorInsulationThicknessExtension)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorInsulationEvidenceExtension)

            strFields = strFields & ", " & Energy.ExposedFloorLevelExtension
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorTypeExtension)
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorInsulationExtension)
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorInsulationEvidenceExtension)
            strFields = strFields & ", " & BooleanToInt(Energy.ExposedFloorUValueKnownExtension)
            strFields = strFields & ", " & Str(Energy.ExposedFloorUValueExtension)
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorUValueEvidenceExtension)

            ' The second extension's floors follow the same fifteen-column order as the first
            ' extension's floors.
            strFields = strFields & ", " & sqlText(Energy.GroundFloorTypeExtension2)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorConstructionExtension2)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorInsulationExtension2)
            strFields = strFields & ", " & BooleanToInt(Energy.GroundFloorUValueKnownExtension2)
            strFields = strFields & ", " & Str(Energy.GroundFloorUValueExtension2)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorUValueEvidenceExtension2)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorInsulationThicknessExtension2)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorInsulationEvidenceExtension2)

            strFields = strFields & ", " & Energy.ExposedFloorLevelExtension2
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorTypeExtension2)
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorInsulationExtension2)
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorInsulationEvidenceExtension2)
            strFields = strFields & ", " & BooleanToInt(Energy.ExposedFloorUValueKnownExtension2)
            strFields = strFields & ", " & Str(Energy.ExposedFloorUValueExtension2)
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorUValueEvidenceExtension2)

            ' The third extension's floors have eight ground floor fields, then seven exposed
            ' floor fields.
            strFields = strFields & ", " & sqlText(Energy.GroundFloorTypeExtension3)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorConstructionExtension3)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorInsulationExtension3)
            strFields = strFields & ", " & BooleanToInt(Energy.GroundFloorUValueKnownExtension3)
            strFields = strFields & ", " & Str(Energy.GroundFloorUValueExtension3)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorUValueEvidenceExtension3)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorInsulationThicknessExtension3)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorInsulationEvidenceExtension3)

            strFields = strFields & ", " & Energy.ExposedFloorLevelExtension3
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorTypeExtension3)
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorInsulationExtension3)
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorInsulationEvidenceExtension3)
            strFields = strFields & ", " & BooleanToInt(Energy.ExposedFloorUValueKnownExtension3)
            strFields = strFields & ", " & Str(Energy.ExposedFloorUValueExtension3)
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorUValueEvidenceExtension3)

            ' The fourth extension's floors come last among the floor columns, just before the
            ' roof blocks.
            strFields = strFields & ", " & sqlText(Energy.GroundFloorTypeExtension4)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorConstructionExtension4)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorInsulationExtension4)
            strFields = strFields & ", " & BooleanToInt(Energy.GroundFloorUValueKnownExtension4)
            strFields = strFields & ", " & Str(Energy.GroundFloorUValueExtension4)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorUValueEvidenceExtension4)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorInsulationThicknessExtension4)
            strFields = strFields & ", " & sqlText(Energy.GroundFloorInsulationEvidenceExtension4)

            strFields = strFields & ", " & Energy.ExposedFloorLevelExtension4
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorTypeExtension4)
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorInsulationExtension4)
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorInsulationEvidenceExtension4)
            strFields = strFields & ", " & BooleanToInt(Energy.ExposedFloorUValueKnownExtension4)
            strFields = strFields & ", " & Str(Energy.ExposedFloorUValueExtension4)
            strFields = strFields & ", " & sqlText(Energy.ExposedFloorUValueEvidenceExtension4)

            ' A roof block has nine fields: construction, access flag, insulation type, U-value
            ' known, U-value, U-value evidence, insulation thickness, extra insulation flag and
            ' insulation evidence.
            strFields = strFields & ", " & sqlText(Energy.RoofConstructionMain)
            strFields = strFields & ", " & BooleanToInt(Energy.RoofAccessMain)
            strFields = strFields & ", " & sqlText(Energy.RoofInsulationTypeMain)
            strFields = strFields & ", " & BooleanToInt(Energy.RoofUValueKnownMain)
            strFields = strFields & ", " & Str(Energy.RoofUValueMain)
            strFields = strFields & ", " & sqlText(Energy.RoofUValueEvidenceMain)
            strFields = strFields & ", " & sqlText(Energy.RoofInsulationThicknessMain)
            strFields = strFields & ", " & BooleanToInt(Energy.RoofInsulationExtraMain)
            strFields = strFields & ", " & sqlText(Energy.RoofInsulationEvidenceMain)

            ' The first extension's roof block keeps the main block's order, with construction
            ' before the access flag.
            strFields = strFields & ", " & sqlText(Energy.RoofConstructionExtension)
            strFields = strFields & ", " & BooleanToInt(Energy.RoofAccessExtension)
            strFields = strFields & ", " & sqlText(Energy.RoofInsulationTypeExtension)
            strFields = strFields & ", " & BooleanToInt(Energy.RoofUValueKnownExtension)
            strFields = strFields & ", " & Str(Energy.RoofUValueExtension)
            strFields = strFields & ", " & sqlText(Energy.RoofUValueEvidenceExtension)
            strFields = strFields & ", " & sqlText(Energy.RoofInsulationThicknessExtension)
            strFields = strFields & ", " & BooleanToInt(Energy.RoofInsulationExtraExtension)
            strFields = strFields & ", " & sqlText(Energy.RoofInsulationEvidenceExtension)

            ' In this block the access flag comes before construction, so its first two columns
            ' are the other way round from the other four roof blocks. A reader that maps roof
            ' columns by position has to use this order for the second extension.
            strFields = strFields & ", " & BooleanToInt(Energy.RoofAccessExtension2)
            strFields = strFields & ", " & sqlText(Energy.RoofConstructionExtension2)
            strFields = strFields & ", " & sqlText(Energy.RoofInsulationTypeExtension2)
            strFields = strFields & ", " & BooleanToInt(Energy.RoofUValueKnownExtension2)
            strFields = strFields & ", " & Str(Energy.RoofUValueExtension2)
            strFields = strFields & ", " & sqlText(Energy.RoofUValueEvidenceExtension2)
            strFields = strFields & ", " & sqlText(Energy.RoofInsulationThicknessExtension2)
            strFields = strFields & ", " & BooleanToInt(Energy.RoofInsulationExtraExtension2)
            strFields = strFields & ", " & sqlText(Energy.RoofInsulationEvidenceExtension2)

            ' The third and fourth extension roof blocks go back to construction first, then
            ' access.
            strFields = strFields & ", " & sqlText(Energy.RoofConstructionExtension3)
            strFields = strFields & ", " & BooleanToInt(Energy.RoofAccessExtension3)
            strFields = strFields & ", " & sqlText(Energy.RoofInsulationTypeExtension3)
            strFields = strFields & ", " & BooleanToInt(Energy.RoofUValueKnownExtension3)
            strFields = strFields & ", " & Str(Energy.RoofUValueExtension3)
            strFields = strFields & ", " & sqlText(Energy.RoofUValueEvidenceExtension3)
            strFields = strFields & ", " & sqlText(Energy.RoofInsulationThicknessExtension3)
            strFields = strFields & ", " & BooleanToInt(Energy.RoofInsulationExtraExtension3)
            strFields = strFields & ", " & sqlText(Energy.RoofInsulationEvidenceExtension3)

            strFields = strFields & ", " & sqlText(Energy.RoofConstructionExtension4)
            strFields = strFields & ", " & BooleanToInt(Energy.RoofAccessExtension4)
            strFields = strFields & ", " & sqlText(Energy.RoofInsulationTypeExtension4)
            strFields = strFields & ", " & BooleanToInt(Energy.RoofUValueKnownExtension4)
            strFields = strFields & ", " & Str(Energy.RoofUValueExtension4)
            strFields = strFields & ", " & sqlText(Energy.RoofUValueEvidenceExtension4)
            strFields = strFields & ", " & sqlText(Energy.RoofInsulationThicknessExtension4)
            strFields = strFields & ", " & BooleanToInt(Energy.RoofInsulationExtraExtension4)
            ' This is the last column of table 2. The row ends with the fourth extension's roof
            ' insulation evidence.
            strFields = strFields & ", " & sqlText(Energy.RoofInsulationEvidenceExtension4)

        End If

        ' Table 3 starts with five rooms-in-roof blocks, then dimensions, conservatory and block
        ' data, then the building-services columns through to the database-derived boiler figures.
        If intTableNumber = 3 Then

            ' Each rooms-in-roof block starts with four text fields: insulation type, insulation
            ' thickness, wall insulation thickness and insulation evidence.
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofInsulationTypeMain)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofInsulationThicknessMain)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofWallInsulationThicknessMain)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofInsulationEvidenceMain)

            ' Next come twenty fields: the roof floor area, the connected and known flags, the
            ' U-value evidence, then eight areas and eight U-values. Each block is 24 columns, so
            ' the five blocks take 120.
            strFields = strFields & ", " & Str(Energy.RoofFloorArea)
            strFields = strFields & ", " & BooleanToInt(Energy.RoomsInRoofConnectedMain)
            strFields = strFields & ", " & BooleanToInt(Energy.RoomsInRoofKnownMain)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofUValueEvidenceMain)
            ' The areas go in pairs, 1 then 2, for ceiling, slope, stud and gable. The U-values
            ' follow in the same pair order, so area column k and U-value column k refer to the
            ' same surface and index.
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingArea1Main)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingArea2Main)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeArea1Main)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeArea2Main)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudArea1Main)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudArea2Main)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableArea1Main)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableArea2Main)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingUValue1Main)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingUValue2Main)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeUValue1Main)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeUValue2Main)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudUValue1Main)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudUValue2Main)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableUValue1Main)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableUValue2Main)

            ' The first extension's rooms-in-roof block repeats the main block's 24-column order.
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofInsulationTypeExtension)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofInsulationThicknessExtension)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofWallInsulationThicknessExtension)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofInsulationEvidenceExtension)

            strFields = strFields & ", " & Str(Energy.RoofFloorAreaExtension)
            strFields = strFields & ", " & BooleanToInt(Energy.RoomsInRoofConnectedExtension)
            strFields = strFields & ", " & BooleanToInt(Energy.RoomsInRoofKnownExtension)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofUValueEvidenceExtension)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingArea1Extension)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingArea2Extension)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeArea1Extension)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeArea2Extension)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudArea1Extension)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudArea2Extension)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableArea1Extension)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableArea2Extension)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingUValue1Extension)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingUValue2Extension)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeUValue1Extension)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeUValue2Extension)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudUValue1Extension)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudUValue2Extension)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableUValue1Extension)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableUValue2Extension)

            ' The second extension's rooms-in-roof block has four text fields, then twenty numeric
            ' and flag fields in the main order.
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofInsulationTypeExtension2)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofInsulationThicknessExtension2)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofWallInsulationThicknessExtension2)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofInsulationEvidenceExtension2)

            strFields = strFields & ", " & Str(Energy.RoofFloorAreaExtension2)
            strFields = strFields & ", " & BooleanToInt(Energy.RoomsInRoofConnectedExtension2)
            strFields = strFields & ", " & BooleanToInt(Energy.RoomsInRoofKnownExtension2)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofUValueEvidenceExtension2)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingArea1Extension2)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingArea2Extension2)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeArea1Extension2)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeArea2Extension2)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudArea1Extension2)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudArea2Extension2)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableArea1Extension2)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableArea2Extension2)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingUValue1Extension2)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingUValue2Extension2)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeUValue1Extension2)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeUValue2Extension2)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudUValue1Extension2)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudUValue2Extension2)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableUValue1Extension2)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableUValue2Extension2)

            ' The third extension's rooms-in-roof block follows the same 24-column layout.
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofInsulationTypeExtension3)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofInsulationThicknessExtension3)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofWallInsulationThicknessExtension3)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofInsulationEvidenceExtension3)

            strFields = strFields & ", " & Str(Energy.RoofFloorAreaExtension3)
            strFields = strFields & ", " & BooleanToInt(Energy.RoomsInRoofConnectedExtension3)
            strFields = strFields & ", " & BooleanToInt(Energy.RoomsInRoofKnownExtension3)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofUValueEvidenceExtension3)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingArea1Extension3)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingArea2Extension3)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeArea1Extension3)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeArea2Extension3)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudArea1Extension3)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudArea2Extension3)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableArea1Extension3)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableArea2Extension3)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingUValue1Extension3)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingUValue2Extension3)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeUValue1Extension3)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeUValue2Extension3)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudUValue1Extension3)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudUValue2Extension3)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableUValue1Extension3)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableUValue2Extension3)

            ' The fourth extension's rooms-in-roof block is the last of the five.
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofInsulationTypeExtension4)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofInsulationThicknessExtension4)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofWallInsulationThicknessExtension4)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofInsulationEvidenceExtension4)

            strFields = strFields & ", " & Str(Energy.RoofFloorAreaExtension4)
            strFields = strFields & ", " & BooleanToInt(Energy.RoomsInRoofConnectedExtension4)
            strFields = strFields & ", " & BooleanToInt(Energy.RoomsInRoofKnownExtension4)
            strFields = strFields & ", " & sqlText(Energy.RoomsInRoofUValueEvidenceExtension4)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingArea1Extension4)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingArea2Extension4)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeArea1Extension4)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeArea2Extension4)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudArea1Extension4)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudArea2Extension4)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableArea1Extension4)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableArea2Extension4)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingUValue1Extension4)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofCeilingUValue2Extension4)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeUValue1Extension4)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofSlopeUValue2Extension4)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudUValue1Extension4)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofStudUValue2Extension4)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableUValue1Extension4)
            strFields = strFields & ", " & Str(Energy.RoomsInRoofGableUValue2Extension4)

            ' DimensionType is a single text column that comes before all 120 floor dimension
            ' columns.
            strFields = strFields & ", " & sqlText(Energy.DimensionType)

            ' For each part, the floors run ground through seventh, with area, height and
            ' perimeter for each. That is 24 columns per part. For example, the first floor's
            ' height is the fifth column of its part's group.
            strFields = strFields & ", " & Str(Energy.GroundFloorArea)
            strFields = strFields & ", " & Str(Energy.GroundFloorHeight)
            strFields = strFields & ", " & Str(Energy.GroundFloorPerimeter)
            strFields = strFields & ", " & Str(Energy.FirstFloorArea)
            strFields = strFields & ", " & Str(Energy.FirstFloorHeight)
            strFields = strFields & ", " & Str(Energy.FirstFloorPerimeter)
            strFields = strFields & ", " & Str(Energy.SecondFloorArea)
            strFields = strFields & ", " & Str(Energy.SecondFloorHeight)
            strFields = strFields & ", " & Str(Energy.SecondFloorPerimeter)
            strFields = strFields & ", " & Str(Energy.ThirdFloorArea)
            strFields = strFields & ", " & Str(Energy.ThirdFloorHeight)
            strFields = strFields & ", " & Str(Energy.ThirdFloorPerimeter)
            strFields = strFields & ", " & Str(Energy.FourthFloorArea)
            strFields = strFields & ", " & Str(Energy.FourthFloorHeight)
            strFields = strFields & ", " & Str(Energy.FourthFloorPerimeter)
            strFields = strFields & ", " & Str(Energy.FifthFloorArea)
            strFields = strFields & ", " & Str(Energy.FifthFloorHeight)
            strFields = strFields & ", " & Str(Energy.FifthFloorPerimeter)
            strFields = strFields & ", " & Str(Energy.SixthFloorArea)
            strFields = strFields & ", " & Str(Energy.SixthFloorHeight)
            strFields = strFields & ", " & Str(Energy.SixthFloorPerimeter)
            strFields = strFields & ", " & Str(Energy.SeventhFloorArea)
            strFields = strFields & ", " & Str(Energy.SeventhFloorHeight)
            strFields = strFields & ", " & Str(Energy.SeventhFloorPerimeter)

            ' The first extension repeats the eight floors times three values order, all through
            ' Str.
            strFields = strFields & ", " & Str(Energy.GroundFloorAreaExtension)
            strFields = strFields & ", " & Str(Energy.GroundFloorHeightExtension)
            strFields = strFields & ", " & Str(Energy.GroundFloorPerimeterExtension)
            strFields = strFields & ", " & Str(Energy.FirstFloorAreaExtension)
            strFields = strFields & ", " & Str(Energy.FirstFloorHeightExtension)
            strFields = strFields & ", " & Str(Energy.FirstFloorPerimeterExtension)
            strFields = strFields & ", " & Str(Energy.SecondFloorAreaExtension)
            strFields = strFields & ", " & Str(Energy.SecondFloorHeightExtension)
            strFields = strFields & ", " & Str(Energy.SecondFloorPerimeterExtension)
            strFields = strFields & ", " & Str(Energy.ThirdFloorAreaExtension)
            strFields = strFields & ", " & Str(Energy.ThirdFloorHeightExtension)
            strFields = strFields & ", " & Str(Energy.ThirdFloorPerimeterExtension)
            strFields = strFields & ", " & Str(Energy.FourthFloorAreaExtension)
            strFields = strFields & ", " & Str(Energy.FourthFloorHeightExtension)
            strFields = strFields & ", " & Str(Energy.FourthFloorPerimeterExtension)
            strFields = strFields & ", " & Str(Energy.FifthFloorAreaExtension)
            strFields = strFields & ", " & Str(Energy.FifthFloorHeightExtension)
            strFields = strFields & ", " & Str(Energy.FifthFloorPerimeterExtension)
            strFields = strFields & ", " & Str(Energy.SixthFloorAreaExtension)
            strFields = strFields & ", " & Str(Energy.SixthFloorHeightExtension)
            strFields = strFields & ", " & Str(Energy.SixthFloorPerimeterExtension)
            strFields = strFields & ", " & Str(Energy.SeventhFloorAreaExtension)
            strFields = strFields & ", " & Str(Energy.SeventhFloorHeightExtension)
            strFields = strFields & ", " & Str(Energy.SeventhFloorPerimeterExtension)

            ' The second extension has 24 Str columns in the same floor order.
            strFields = strFields & ", " & Str(Energy.GroundFloorAreaExtension2)
            strFields = strFields & ", " & Str(Energy.GroundFloorHeightExtension2)
            strFields = strFields & ", " & Str(Energy.GroundFloorPerimeterExtension2)
            strFields = strFields & ", " & Str(Energy.FirstFloorAreaExtension2)
            strFields = strFields & ", " & Str(Energy.FirstFloorHeightExtension2)
            strFields = strFields & ", " & Str(Energy.FirstFloorPerimeterExtension2)
            strFields = strFields & ", " & Str(Energy.SecondFloorAreaExtension2)
            strFields = strFields & ", " & Str(Energy.SecondFloorHeightExtension2)
            strFields = strFields & ", " & Str(Energy.SecondFloorPerimeterExtension2)
            strFields = strFields & ", " & Str(Energy.ThirdFloorAreaExtension2)
            strFields = strFields & ", " & Str(Energy.ThirdFloorHeightExtension2)
            strFields = strFields & ", " & Str(Energy.ThirdFloorPerimeterExtension2)
            strFields = strFields & ", " & Str(Energy.FourthFloorAreaExtension2)
            strFields = strFields & ", " & Str(Energy.FourthFloorHeightExtension2)
            strFields = strFields & ", " & Str(Energy.FourthFloorPerimeterExtension2)
            strFields = strFields & ", " & Str(Energy.FifthFloorAreaExtension2)
            strFields = strFields & ", " & Str(Energy.FifthFloorHeightExtension2)
            strFields = strFields & ", " & Str(Energy.FifthFloorPerimeterExtension2)
            strFields = strFields & ", " & Str(Energy.SixthFloorAreaExtension2)
            strFields = strFields & ", " & Str(Energy.SixthFloorHeightExtension2)
            strFields = strFields & ", " & Str(Energy.SixthFloorPerimeterExtension2)
            strFields = strFields & ", " & Str(Energy.SeventhFloorAreaExtension2)
            strFields = strFields & ", " & Str(Energy.SeventhFloorHeightExtension2)
            strFields = strFields & ", " & Str(Energy.SeventhFloorPerimeterExtension2)

            ' The third extension's dimension columns follow the same order.
            strFields = strFields & ", " & Str(Energy.GroundFloorAreaExtension3)
            strFields = strFields & ", " & Str(Energy.GroundFloorHeightExtension3)
            strFields = strFields & ", " & Str(Energy.GroundFloorPerimeterExtension3)
            strFields = strFields & ", " & Str(Energy.FirstFloorAreaExtension3)
            strFields = strFields & ", " & Str(Energy.FirstFloorHeightExtension3)
            strFields = strFields & ", " & Str(Energy.FirstFloorPerimeterExtension3)
            strFields = strFields & ", " & Str(Energy.SecondFloorAreaExtension3)
            strFields = strFields & ", " & Str(Energy.SecondFloorHeightExtension3)
            strFields = strFields & ", " & Str(Energy.SecondFloorPerimeterExtension3)
            strFields = strFields & ", " & Str(Energy.ThirdFloorAreaExtension3)
            strFields = strFields & ", " & Str(Energy.ThirdFloorHeightExtension3)
            strFields = strFields & ", " & Str(Energy.ThirdFloorPerimeterExtension3)
            strFields = strFields & ", " & Str(Energy.FourthFloorAreaExtension3)
            strFields = strFields & ", " & Str(Energy.FourthFloorHeightExtension3)
            strFields = strFields & ", " & Str(Energy.FourthFloorPerimeterExtension3)
            strFields = strFields & ", " & Str(Energy.FifthFloorAreaExtension3)
            strFields = strFields & ", " & Str(Energy.FifthFloorHeightExtension3)
            strFields = strFields & ", " & Str(Energy.FifthFloorPerimeterExtension3)
            strFields = strFields & ", " & Str(Energy.SixthFloorAreaExtension3)
            strFields = strFields & ", " & Str(Energy.SixthFloorHeightExtension3)
            strFields = strFields & ", " & Str(Energy.SixthFloorPerimeterExtension3)
            strFields = strFields & ", " & Str(Energy.SeventhFloorAreaExtension3)
            strFields = strFields & ", " & Str(Energy.SeventhFloorHeightExtension3)
            strFields = strFields & ", " & Str(Energy.SeventhFloorPerimeterExtension3)

            ' The fourth extension's dimensions end the five-part dimension section.
            strFields = strFields & ", " & Str(Energy.GroundFloorAreaExtension4)
            strFields = strFields & ", " & Str(Energy.GroundFloorHeightExtension4)
            strFields = strFields & ", " & Str(Energy.GroundFloorPerimeterExtension4)
            strFields = strFields & ", " & Str(Energy.FirstFloorAreaExtension4)
            strFields = strFields & ", " & Str(Energy.FirstFloorHeightExtension4)
            strFields = strFields & ", " & Str(Energy.FirstFloorPerimeterExtension4)
            strFields = strFields & ", " & Str(Energy.SecondFloorAreaExtension4)
            strFields = strFields & ", " & Str(Energy.SecondFloorHeightExtension4)
            strFields = strFields & ", " & Str(Energy.SecondFloorPerimeterExtension4)
            strFields = strFields & ", " & Str(Energy.ThirdFloorAreaExtension4)
            strFields = strFields & ", " & Str(Energy.ThirdFloorHeightExtension4)
            strFields = strFields & ", " & Str(Energy.ThirdFloorPerimeterExtension4)
            strFields = strFields & ", " & Str(Energy.FourthFloorAreaExtension4)
            strFields = strFields & ", " & Str(Energy.FourthFloorHeightExtension4)
            strFields = strFields & ", " & Str(Energy.FourthFloorPerimeterExtension4)
            strFields = strFields & ", " & Str(Energy.FifthFloorAreaExtension4)
            strFields = strFields & ", " & Str(Energy.FifthFloorHeightExtension4)
            strFields = strFields & ", " & Str(Energy.FifthFloorPerimeterExtension4)
            strFields = strFields & ", " & Str(Energy.SixthFloorAreaExtension4)
            strFields = strFields & ", " & Str(Energy.SixthFloorHeightExtension4)
            strFields = strFields & ", " & Str(Energy.SixthFloorPerimeterExtension4)
            strFields = strFields & ", " & Str(Energy.SeventhFloorAreaExtension4)
            strFields = strFields & ", " & Str(Energy.SeventhFloorHeightExtension4)
            strFields = strFields & ", " & Str(Energy.SeventhFloorPerimeterExtension4)

            ' The conservatory height goes through sqlText, while its area and perimeter go
            ' through Str, and the glazing flag through BooleanToInt.
            strFields = strFields & ", " & Str(Energy.ConservatoryArea)
            strFields = strFields & ", " & Str(Energy.ConservatoryPerimeter)
            strFields = strFields & ", " & sqlText(Energy.ConservatoryHeight)
            strFields = strFields & ", " & BooleanToInt(Energy.ConservatoryDoubleGlazed)

            ' The block section has five columns. The corridor type and floor type are text, the
            ' wall length goes through Str, and the floor level and storey count are appended
            ' directly.
            strFields = strFields & ", " & sqlText(Energy.BlockCorridorType)
            strFields = strFields & ", " & Str(Energy.BlockWallLength)
            strFields = strFields & ", " & Energy.BlockFloorLevel
            strFields = strFields & ", " & Energy.BlockNoOfStoreys
            strFields = strFields & ", " & sqlText(Energy.BlockFloorType)

            'Building Services
            strFields = strFields & ", " & sqlText(Energy.PrimaryHeatingType1)
            ' The first heating system's type, boiler selection and boiler identity, controls,
            ' emitter, meter and flue are all text columns, followed by two flags.
            strFields = strFields & ", " & sqlText(Energy.PrimaryHeatingType2)
            strFields = strFields & ", " & sqlText(Energy.BoilerSelect)
            strFields = strFields & ", " & sqlText(Energy.BoilerManufacturer) 'Primary Boiler
            strFields = strFields & ", " & sqlText(Energy.BoilerModel)
            strFields = strFields & ", " & sqlText(Energy.BoilerVersion)
            strFields = strFields & ", " & sqlText(Energy.PrimaryHeatingType3)
            strFields = strFields & ", " & sqlText(Energy.PrimaryHeatingType4)
            strFields = strFields & ", " & sqlText(Energy.PrimaryHeatingControlType)
            strFields = strFields & ", " & sqlText(Energy.PrimaryHeatingEmitterType)
            strFields = strFields & ", " & sqlText(Energy.MeterType)
            strFields = strFields & ", " & sqlText(Energy.FlueType)
            strFields = strFields & ", " & BooleanToInt(Energy.FanAssistedPresent)
            strFields = strFields & ", " & BooleanToInt(Energy.MainsGasAvailable)

            ' The first flue gas heat recovery group has a presence flag, a code appended
            ' directly, three identity text fields and a store flag. Its PV sub-group follows with
            ' a flag, a Str power and three text fields.
            strFields = strFields & ", " & BooleanToInt(Energy.FGHRSPresent1)
            strFields = strFields & ", " & Energy.FGHRSCode1 'Heating System 1
            strFields = strFields & ", " & sqlText(Energy.FGHRSManufacturer1)
            strFields = strFields & ", " & sqlText(Energy.FGHRSModel1)
            strFields = strFields & ", " & sqlText(Energy.FGHRSVersion1)
            strFields = strFields & ", " & BooleanToInt(Energy.FGHRSCloseCoupledStore1)

            strFields = strFields & ", " & BooleanToInt(Energy.FGHRSPVPresent1)
            ' The PV power goes through Str. Its angle, orientation and shading are written as
            ' text, not numbers.
            strFields = strFields & ", " & Str(Energy.FGHRSPVPower1)
            strFields = strFields & ", " & sqlText(Energy.FGHRSPVAngle1)
            strFields = strFields & ", " & sqlText(Energy.FGHRSPVOrientation1)
            strFields = strFields & ", " & sqlText(Energy.FGHRSPVShading1)

            ' The second heating system repeats most of the first system's fields with the _2
            ' suffix. It has no meter or mains gas columns, and adds a DHW-only flag, a fraction
            ' through Str and the HeatingSeparate flag.
            strFields = strFields & ", " & sqlText(Energy.PrimaryHeatingType1_2)
            strFields = strFields & ", " & sqlText(Energy.PrimaryHeatingType2_2)
            strFields = strFields & ", " & sqlText(Energy.BoilerSelect_2)
            strFields = strFields & ", " & sqlText(Energy.BoilerManufacturer_2)
            strFields = strFields & ", " & sqlText(Energy.BoilerModel_2)
            strFields = strFields & ", " & sqlText(Energy.BoilerVersion_2)
            strFields = strFields & ", " & sqlText(Energy.PrimaryHeatingType3_2)
            strFields = strFields & ", " & sqlText(Energy.PrimaryHeatingType4_2)
            strFields = strFields & ", " & sqlText(Energy.PrimaryHeatingControlType_2)
            strFields = strFields & ", " & sqlText(Energy.PrimaryHeatingEmitterType_2)
            strFields = strFields & ", " & sqlText(Energy.FlueType_2)
            strFields = strFields & ", " & BooleanToInt(Energy.FanAssistedPresent_2)
            strFields = strFields & ", " & BooleanToInt(Energy.BoilerDHWOnly_2)
            strFields = strFields & ", " & Str(Energy.BoilerFraction_2)
            strFields = strFields & ", " & BooleanToInt(Energy.HeatingSeparate)

            ' The second flue gas heat recovery group repeats the first group's eleven-column
            ' layout with the 2 suffix.
            strFields = strFields & ", " & BooleanToInt(Energy.FGHRSPresent2)
            strFields = strFields & ", " & Energy.FGHRSCode2 'Heating System 2
            strFields = strFields & ", " & sqlText(Energy.FGHRSManufacturer2)
            strFields = strFields & ", " & sqlText(Energy.FGHRSModel2)
            strFields = strFields & ", " & sqlText(Energy.FGHRSVersion2)
            strFields = strFields & ", " & BooleanToInt(Energy.FGHRSCloseCoupledStore2)

            strFields = strFields & ", " & BooleanToInt(Energy.FGHRSPVPresent2)
            strFields = strFields & ", " & Str(Energy.FGHRSPVPower2)
            strFields = strFields & ", " & sqlText(Energy.FGHRSPVAngle2)
            strFields = strFields & ", " & sqlText(Energy.FGHRSPVOrientation2)
            strFields = strFields & ", " & sqlText(Energy.FGHRSPVShading2)

            strFields = strFields & ", " & sqlText(Energy.CHPFuel) 'CHP
            ' The CHP fraction and its electrical and heat efficiencies go through Str, after the
            ' CHP fuel text.
            strFields = strFields & ", " & Str(Energy.CHPfraction)
            strFields = strFields & ", " & Str(Energy.CHPElectricalEfficiency)
            strFields = strFields & ", " & Str(Energy.CHPHeatEfficiency)
            strFields = strFields & ", " & sqlText(Energy.MainsDistributionType) 'Cylinder/Combi entry
            strFields = strFields & ", " & sqlText(Energy.SecondaryHeatingType1)
            strFields = strFields & ",  " & sqlText(Energy.SecondaryHeatingType2)
            strFields = strFields & ", " & sqlText(Energy.WaterHeatingType)
            strFields = strFields & ", " & BooleanToInt(Energy.ElectricImmersionSeparateCylinder)
            strFields = strFields & ", " & BooleanToInt(Energy.ElectricImmersionOffPeak)
            strFields = strFields & ", " & sqlText(Energy.CylinderSize)
            ' CylinderSize is written as text through sqlText, but OtherCylinderSize is appended
            ' directly, so the two cylinder size columns are formatted differently.
            strFields = strFields & ", " & Energy.OtherCylinderSize
            strFields = strFields & ", " & sqlText(Energy.CylinderInsulationType)
            strFields = strFields & ", " & sqlText(Energy.CylinderInsulationThickness)
            strFields = strFields & ", " & BooleanToInt(Energy.CylinderStatPresent)
            ' The DHW-only block has the source and fuel as text, three Str figures, two codes
            ' appended directly, then the charging and distribution text fields.
            strFields = strFields & ", " & sqlText(Energy.DHWOnlySource) 'DHW Only
            strFields = strFields & ", " & sqlText(Energy.DHWOnlyFuel)
            strFields = strFields & ", " & Str(Energy.DHWOnlyHeatEfficiency)
            strFields = strFields & ", " & Str(Energy.DHWOnlyFraction)
            strFields = strFields & ", " & Str(Energy.DHWOnlyElectricalEfficiency)
            strFields = strFields & ", " & Energy.DHWOnlyHeatingCode
            strFields = strFields & ", " & Energy.DHWOnlyFuelCode
            strFields = strFields & ", " & sqlText(Energy.DHWOnlyCharging) 'Storage for DHW
            strFields = strFields & ", " & sqlText(Energy.DHWOnlyMainsDistributionType)
            ' The three WWHRS room values are appended directly, before the two seven-field WWHRS
            ' groups.
            strFields = strFields & ", " & Energy.WWHRSRooms
            strFields = strFields & ", " & Energy.WWHRSRooms2
            strFields = strFields & ", " & Energy.WWHRSRooms3

            ' Each WWHRS group has a flag, a code appended directly, three identity text fields,
            ' and two shower counts appended directly.
            strFields = strFields & ", " & BooleanToInt(Energy.WWHRSPresent1) 'WWHRS Instantaneous
            strFields = strFields & ", " & Energy.WWHRSCode1
            strFields = strFields & ", " & sqlText(Energy.WWHRSManufacturer1)
            strFields = strFields & ", " & sqlText(Energy.WWHRSModel1)
            strFields = strFields & ", " & sqlText(Energy.WWHRSVersion1)
            strFields = strFields & ", " & Energy.WWHRSShowersBath1
            strFields = strFields & ", " & Energy.WWHRSShowersNoBath1

            strFields = strFields & ", " & BooleanToInt(Energy.WWHRSPresent2) 'WWHRS Further Instantaneous
            strFields = strFields & ", " & Energy.WWHRSCode2
            strFields = strFields & ", " & sqlText(Energy.WWHRSManufacturer2)
            strFields = strFields & ", " & sqlText(Energy.WWHRSModel2)
            strFields = strFields & ", " & sqlText(Energy.WWHRSVersion2)
            strFields = strFields & ", " & Energy.WWHRSShowersBath2
            strFields = strFields & ", " & Energy.WWHRSShowersNoBath2

            ' The solar water heating block has sixteen columns. Its collector angle, orientation
            ' and shading are text, while area, efficiency, heat loss and storage volume go
            ' through Str.
            strFields = strFields & ", " & BooleanToInt(Energy.SolarHeatingPresent) 'Solar Water Heating
            strFields = strFields & ", " & BooleanToInt(Energy.SolarHeatingKnown)
            strFields = strFields & ", " & sqlText(Energy.SolarHeatingEvidence1)
            strFields = strFields & ", " & sqlText(Energy.SolarHeatingEvidence2)
            strFields = strFields & ", " & sqlText(Energy.SolarHeatingCollectorSource)
            strFields = strFields & ", " & sqlText(Energy.SolarHeatingCollectorType)
            strFields = strFields & ", " & sqlText(Energy.SolarHeatingCollectorAngle)
            strFields = strFields & ", " & sqlText(Energy.SolarHeatingCollectorOrientation)
            strFields = strFields & ", " & sqlText(Energy.SolarHeatingShading)
            strFields = strFields & ", " & Str(Energy.SolarHeatingArea)
            strFields = strFields & ", " & Str(Energy.SolarHeatingZLCEfficiency)
            strFields = strFields & ", " & Str(Energy.SolarHeatingAreaCollectorHeatLoss)
            strFields = strFields & ", " & BooleanToInt(Energy.SolarHeatingStorageKnown)
            strFields = strFields & ", " & BooleanToInt(Energy.SolarHeatingStorageCombined)
            strFields = strFields & ", " & Str(Energy.SolarHeatingStorageVolume)
            strFields = strFields & ", " & sqlText(Energy.SolarHeatingPumpType)

            ' The first PV group has eight columns, including the flags, the evidence text and a
            ' percentage appended directly.
            strFields = strFields & ", " & BooleanToInt(Energy.PVPresent) 'PV
            strFields = strFields & ", " & BooleanToInt(Energy.PVKnown)
            strFields = strFields & ", " & sqlText(Energy.PVEvidence)
            strFields = strFields & ", " & Energy.PVPercentage
            strFields = strFields & ", " & Str(Energy.PVPower)
            strFields = strFields & ", " & sqlText(Energy.PVOrientation)
            strFields = strFields & ", " & sqlText(Energy.PVAngle)
            strFields = strFields & ", " & sqlText(Energy.PVShading)

            ' The second and third PV arrays have only four columns each: power through Str, then
            ' orientation, angle and shading as text.
            strFields = strFields & ", " & Str(Energy.PVPower2)
            strFields = strFields & ", " & sqlText(Energy.PVOrientation2)
            strFields = strFields & ", " & sqlText(Energy.PVAngle2)
            strFields = strFields & ", " & sqlText(Energy.PVShading2)

            strFields = strFields & ", " & Str(Energy.PVPower3)
            strFields = strFields & ", " & sqlText(Energy.PVOrientation3)
            strFields = strFields & ", " & sqlText(Energy.PVAngle3)
            strFields = strFields & ", " & sqlText(Energy.PVShading3)

            ' The wind turbine block has two flags, the evidence text, a turbine count appended
            ' directly, and the rotor diameter and height through Str.
            strFields = strFields & ", " & BooleanToInt(Energy.WTPresent) 'Wind Turbines
            strFields = strFields & ", " & BooleanToInt(Energy.WTKnown)
            strFields = strFields & ", " & sqlText(Energy.WTEvidence)
            strFields = strFields & ", " & Energy.WTNoOfTurbines
            strFields = strFields & ", " & Str(Energy.WTRotorDiameter)
            strFields = strFields & ", " & Str(Energy.WTTurbineHeight)

            strFields = strFields & ", " & BooleanToInt(Energy.CWAccessIssues) 'Measurments
            strFields = strFields & ", " & BooleanToInt(Energy.CWNarrowCavity)
            strFields = strFields & ", " & BooleanToInt(Energy.CWHighExposure)

            ' The derived heating and fuel codes are appended directly. WaterHeatingFuel, at the
            ' end of this run, is the only one passed through sqlText.
            strFields = strFields & ", " & Energy.HeatingCodePrimary 'Derived Heating Fields
            strFields = strFields & ", " & Energy.FuelCodePrimary
            strFields = strFields & ", " & Energy.HeatingCodeControls
            strFields = strFields & ", " & Energy.HeatingCodeSecondary
            strFields = strFields & ", " & Energy.FuelCodeSecondary
            strFields = strFields & ", " & Energy.HeatingCodeWater
            strFields = strFields & ", " & Energy.FuelCodeWater
            strFields = strFields & ", " & sqlText(Energy.WaterHeatingFuel)

            ' The second system's derived group has just three codes. It has no secondary or water
            ' codes.
            strFields = strFields & ", " & Energy.HeatingCodePrimary_2 'Derived Heating Fields 2 (separate directly heated system)
            strFields = strFields & ", " & Energy.FuelCodePrimary_2
            strFields = strFields & ", " & Energy.HeatingCodeControls_2

            ' The boiler database version is text and its date goes through sqlTime. These are
            ' followed by the code, efficiency and group for the first boiler.
            strFields = strFields & ", " & sqlText(Energy.BoilerDatabaseVersion) 'Auto Determined Fields
            strFields = strFields & ", " & sqlTime(Energy.BoilerDatabaseDate)
            strFields = strFields & ", " & Energy.BoilerCode
            strFields = strFields & ", " & Str(Energy.BoilerEfficiency)
            strFields = strFields & ", " & Energy.PrimaryHeatingGroup
            strFields = strFields & ", " & BooleanToInt(Energy.AutoFanAssisted)
            strFields = strFields & ", " & Energy.NoOfWarmAir
            strFields = strFields & ", " & BooleanToInt(Energy.CondensingBoiler)

            ' The second boiler's fields mirror the first, with six columns. There are no database
            ' version or date columns for it.
            strFields = strFields & ", " & Energy.BoilerCode_2
            strFields = strFields & ", " & Str(Energy.BoilerEfficiency_2)
            strFields = strFields & ", " & Energy.PrimaryHeatingGroup_2
            strFields = strFields & ", " & BooleanToInt(Energy.AutoFanAssisted_2)
            strFields = strFields & ", " & Energy.NoOfWarmAir_2
            strFields = strFields & ", " & BooleanToInt(Energy.CondensingBoiler_2)

            ' The underscore-prefixed fields use the same formatting rule: text through sqlText,
            ' numbers through Str and flags through BooleanToInt. There are thirteen columns for
            ' the first system.
            strFields = strFields & ", " & sqlText(Energy._StoreType) 'From Entry
            strFields = strFields & ", " & Str(Energy._StoreVolume)
            strFields = strFields & ", " & sqlText(Energy._StoreInsulationType)
            strFields = strFields & ", " & Str(Energy._StoreInsulationThickness)
            strFields = strFields & ", " & sqlText(Energy._LastYearOfManufacture)
            strFields = strFields & ", " & sqlText(Energy._MainType)
            strFields = strFields & ", " & BooleanToInt(Energy._AutoCombi)
            strFields = strFields & ", " & BooleanToInt(Energy._StorageCombi)
            strFields = strFields & ", " & BooleanToInt(Energy._Combi)
            strFields = strFields & ", " & sqlText(Energy._FlueType)
            strFields = strFields & ", " & BooleanToInt(Energy._FanAssisted)
            strFields = strFields & ", " & sqlText(Energy._ServiceProvision)
            strFields = strFields & ", " & sqlText(Energy._HWVessel)

            ' The second system's set of thirteen underscore-prefixed fields follows in the same
            ' order.
            strFields = strFields & ", " & sqlText(Energy._StoreType_2) 'From Entry
            strFields = strFields & ", " & Str(Energy._StoreVolume_2)
            strFields = strFields & ", " & sqlText(Energy._StoreInsulationType_2)
            strFields = strFields & ", " & Str(Energy._StoreInsulationThickness_2)
            strFields = strFields & ", " & sqlText(Energy._LastYearOfManufacture_2)
            strFields = strFields & ", " & sqlText(Energy._MainType_2)
            strFields = strFields & ", " & BooleanToInt(Energy._AutoCombi_2)
            strFields = strFields & ", " & BooleanToInt(Energy._StorageCombi_2)
            strFields = strFields & ", " & BooleanToInt(Energy._Combi_2)
            strFields = strFields & ", " & sqlText(Energy._FlueType_2)
            strFields = strFields & ", " & BooleanToInt(Energy._FanAssisted_2)
            strFields = strFields & ", " & sqlText(Energy._ServiceProvision_2)
            strFields = strFields & ", " & sqlText(Energy._HWVessel_2)

            ' EDVersion and EDDate take two more columns, before the case and water figures for
            ' each boiler, which go through Str.
            strFields = strFields & ", " & sqlText(Energy.EDVersion) 'From database
            strFields = strFields & ", " & sqlTime(Energy.EDDate)
            strFields = strFields & ", " & Str(Energy._BoilerECase)
            strFields = strFields & ", " & Str(Energy._BoilerEWater)

            ' These are the last two columns of table 3.
            strFields = strFields & ", " & Str(Energy._BoilerECase_2)
            strFields = strFields & ", " & Str(Energy._BoilerEWater_2)

        End If

        ' The returned row has no trailing separator and no line ending. When intTableNumber is
        ' outside 1 to 3, it holds PropertyCode alone.
        Return strFields
    End Function



#End Region
End Class
