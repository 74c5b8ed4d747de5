' Builds a comma-and-space separated list of field names for one of three tables, chosen by the
' single optional integer argument of the one function shown. Every list starts with PropertyCode,
' and the chosen table's names are then appended in a fixed order, each carrying its own leading
' ", ", so the result never starts or ends with a separator. Table 1 holds rating results,
' assessment details, dwelling attributes and walls; table 2 holds windows, doors, floors and
' roofs; table 3 holds rooms in roof, floor dimensions, conservatory, block, heating, water and
' renewables. The function uses only a local string and no class state, so repeated calls with the
' same number return identical text.
Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

#Region "Fields"


#End Region


#Region "Table to Hash Methods"

    ''' <summary>
    ''' Record all input fields for the RdSAP specification output
    ''' </summary>
    Public Function FormatReducedEnergyFieldNames(Optional intTableNumber As Integer = 1) As String

        ' The string begins as Nothing; Visual Basic's & operator treats a Nothing string as an
        ' empty one, so the first append yields exactly "PropertyCode" with no separator in front
        ' of it.
        Dim strParam As String = Nothing

        ' PropertyCode is appended before any table test, so every result begins with it whatever
        ' the table number. Every later append starts with ", ", which gives a well-formed list
        ' only because this name is already in front. For example, table 3 begins "PropertyCode,
        ' RoomsInRoofInsulationTypeMain, ...".
        strParam = strParam & "PropertyCode"

        ' The table is picked by exact equality on intTableNumber, which defaults to 1 when
        ' omitted. The three blocks are separate If statements rather than ElseIf, but the
        ' argument never changes inside the function, so at most one block runs. Any other value,
        ' such as 0, 4 or -1, skips all three and returns "PropertyCode" alone.
        If intTableNumber = 1 Then
            strParam = strParam & ", TERValue"
            strParam = strParam & ", TERRating"
            strParam = strParam & ", DERValue"
            strParam = strParam & ", DERRating"
            strParam = strParam & ", EIValue"
            strParam = strParam & ", EIRating"
            strParam = strParam & ", EIBand"
            strParam = strParam & ", SAPValue"
            strParam = strParam & ", SAPRating"
            strParam = strParam & ", SAPBand"
            strParam = strParam & ", RHISpaceHeating"
            strParam = strParam & ", RHIWaterHeating"
            strParam = strParam & ", CO2emissions"
            strParam = strParam & ", CO2emissionsM2"
            strParam = strParam & ", CO2emissionsKG"
            strParam = strParam & ", PrimaryEnergy"
            strParam = strParam & ", PrimaryEnergyM2"
            strParam = strParam & ", EnergyCost"
            strParam = strParam & ", EnergyCostM2"

            ' Five assessment-detail names come directly after the results and ahead of the
            ' addenda.
            strParam = strParam & ", SAPversion"
            strParam = strParam & ", SAPsystem"
            strParam = strParam & ", SurveyDate"
            strParam = strParam & ", Competency"
            strParam = strParam & ", RPD"

            ' Addenda1 to Addenda10 are written out one by one rather than built in a loop like
            ' the window records of table 2. Changing how many there are therefore means editing
            ' these lines directly.
            strParam = strParam & ", Addenda1"
            strParam = strParam & ", Addenda2"
            strParam = strParam & ", Addenda3"
            strParam = strParam & ", Addenda4"
            strParam = strParam & ", Addenda5"
            strParam = strParam & ", Addenda6"
            strParam = strParam & ", Addenda7"
            strParam = strParam & ", Addenda8"
            strParam = strParam & ", Addenda9"
            strParam = strParam & ", Addenda10"

            ' Region and Region2 are two separate names; the second is not produced by any suffix
            ' rule.
            strParam = strParam & ", Region"
            strParam = strParam & ", Region2"

            strParam = strParam & ", TransactionType"

            ' Three dwelling-type names are followed by three single flag-style names: WelshEPC,
            ' ScotlandCR and ScotlandER.
            strParam = strParam & ", DwellingType1"
            strParam = strParam & ", DwellingType2"
            strParam = strParam & ", DwellingType3"
            strParam = strParam & ", WelshEPC"
            strParam = strParam & ", ScotlandCR"
            strParam = strParam & ", ScotlandER"

            ' Main, Extension, Extension2, Extension3 and Extension4 is the suffix scheme used for
            ' building parts throughout the file: a main part plus four numbered extensions, where
            ' the first extension has no digit. The age bands follow it twice, first for walls and
            ' then for roofs, giving ten names.
            strParam = strParam & ", AgeBandMain"
            strParam = strParam & ", AgeBandExtension"
            strParam = strParam & ", AgeBandExtension2"
            strParam = strParam & ", AgeBandExtension3"
            strParam = strParam & ", AgeBandExtension4"
            strParam = strParam & ", AgeBandRoof"
            strParam = strParam & ", AgeBandRoofExtension"
            strParam = strParam & ", AgeBandRoofExtension2"
            strParam = strParam & ", AgeBandRoofExtension3"
            strParam = strParam & ", AgeBandRoofExtension4"

            ' Four room and chimney counts and the conservatory type. The conservatory's
            ' dimensions are emitted in table 3, not here.
            strParam = strParam & ", NoOfOpenChimneys"
            strParam = strParam & ", NoOfRooms"
            strParam = strParam & ", NoOfHeatedRooms"
            strParam = strParam & ", ConservatoryType"

            ' Ventilation and terrain type are single names with no per-extension variants.
            strParam = strParam & ", VentilationType"
            strParam = strParam & ", TerrainType"

            ' Storey counts follow the main-plus-four-extensions scheme, giving five names.
            strParam = strParam & ", NoOfStoreys"
            strParam = strParam & ", NoOfStoreysExtension"
            strParam = strParam & ", NoOfStoreysExtension2"
            strParam = strParam & ", NoOfStoreysExtension3"
            strParam = strParam & ", NoOfStoreysExtension4"

            ' Three lighting names. LELPercentage sits next to NoOfLights and NoOfLEL but is
            ' emitted as its own field.
            strParam = strParam & ", NoOfLights"
            strParam = strParam & ", NoOfLEL"
            strParam = strParam & ", LELPercentage"

            ' A single air-conditioning flag closes the general dwelling section before the wall
            ' blocks begin.
            strParam = strParam & ", FixedAirConditioningPresent"

            ' The main wall block has 10 names. Each later wall block reuses these stems with a
            ' suffix, so a stem added here is not repeated for the extensions unless it is also
            ' added to each of the nine later blocks.
            strParam = strParam & ", WallConstructionMain"
            strParam = strParam & ", WallInsulationMain"
            strParam = strParam & ", WallUValueKnownMain"
            strParam = strParam & ", WallUValueMain"
            strParam = strParam & ", WallUValueEvidenceMain"
            strParam = strParam & ", WallInsulationThicknessMain"
            strParam = strParam & ", WallInsulationEvidenceMain"
            strParam = strParam & ", WallThicknessKnownMain"
            strParam = strParam & ", WallThicknessMain"
            strParam = strParam & ", WallDryLiningPresentMain"

            strParam = strParam & ", WallConstructionAlt"
            strParam = strParam & ", WallInsulationAlt"
            strParam = strParam & ", WallUValueKnownAlt"
            strParam = strParam & ", WallUValueAlt"
            strParam = strParam & ", WallUValueEvidenceAlt"
            strParam = strParam & ", WallInsulationThicknessAlt"
            strParam = strParam & ", WallInsulationEvidenceAlt"
            strParam = strParam & ", WallThicknessKnownAlt"

            ' WallAreaAlt is placed between WallThicknessAlt and WallDryLiningPresentAlt. The
            ' ExtensionAlt blocks keep this same position for their own area names.
            strParam = strParam & ", WallThicknessAlt"
            strParam = strParam & ", WallAreaAlt"

            ' WallShelteredAlt appears only in the main alternative-wall block; none of the
            ' extension blocks has a sheltered name.
            strParam = strParam & ", WallDryLiningPresentAlt"
            strParam = strParam & ", WallShelteredAlt"

            ' The first extension's wall block mirrors the ten main-wall names with the suffix
            ' "Extension", in the same order.
            strParam = strParam & ", WallConstructionExtension"
            strParam = strParam & ", WallInsulationExtension"
            strParam = strParam & ", WallUValueKnownExtension"
            strParam = strParam & ", WallUValueExtension"
            strParam = strParam & ", WallUValueEvidenceExtension"
            strParam = strParam & ", WallInsulationThicknessExtension"
            strParam = strParam & ", WallInsulationEvidenceExtension"
            strParam = strParam & ", WallThicknessKnownExtension"
            strParam = strParam & ", WallThicknessExtension"
            strParam = strParam & ", WallDryLiningPresentExtension"

            ' Each ExtensionAlt block has 11 names: the ten main-wall stems plus an area name, and
            ' no sheltered flag. For example, the first one ends "WallThicknessExtensionAlt,
            ' WallAreaExtensionAlt, WallDryLiningPresentExtensionAlt".
            strParam = strParam & ", WallConstructionExtensionAlt"
            strParam = strParam & ", WallInsulationExtensionAlt"
            strParam = strParam & ", WallUValueKnownExtensionAlt"
            strParam = strParam & ", WallUValueExtensionAlt"
            strParam = strParam & ", WallUValueEvidenceExtensionAlt"
            strParam = strParam & ", WallInsulationThicknessExtensionAlt"
            strParam = strParam & ", WallInsulationEvidenceExtensionAlt"
            strParam = strParam & ", WallThicknessKnownExtensionAlt"
            strParam = strParam & ", WallThicknessExtensionAlt"
            strParam = strParam & ", WallAreaExtensionAlt"
            strParam = strParam & ", WallDryLiningPresentExtensionAlt"

            ' From here the same pair repeats for Extension2, Extension3 and Extension4. A 10-name
            ' wall block is followed by an 11-name Alt block, with the digit placed before "Alt",
            ' as in WallUValueExtension2Alt.
            strParam = strParam & ", WallConstructionExtension2"
            strParam = strParam & ", WallInsulationExtension2"
            strParam = strParam & ", WallUValueKnownExtension2"
            strParam = strParam & ", WallUValueExtension2"
            strParam = strParam & ", WallUValueEvidenceExtension2"
            strParam = strParam & ", WallInsulationThicknessExtension2"
            strParam = strParam & ", WallInsulationEvidenceExtension2"
            strParam = strParam & ", WallThicknessKnownExtension2"
            strParam = strParam & ", WallThicknessExtension2"
            strParam = strParam & ", WallDryLiningPresentExtension2"

            strParam = strParam & ", WallConstructionExtension2Alt"
            strParam = strParam & ", WallInsulationExtension2Alt"
            strParam = strParam & ", WallUValueKnownExtension2Alt"
            strParam = strParam & ", WallUValueExtension2Alt"
            strParam = strParam & ", WallUValueEvidenceExtension2Alt"
            strParam = strParam & ", WallInsulationThicknessExtension2Alt"
            strParam = strParam & ", WallInsulationEvidenceExtension2Alt"
            strParam = strParam & ", WallThicknessKnownExtension2Alt"
            strParam = strParam & ", WallThicknessExtension2Alt"
            strParam = strParam & ", WallAreaExtension2Alt"
            strParam = strParam & ", WallDryLiningPresentExtension2Alt"

            strParam = strParam & ", WallConstructionExtension3"
            strParam = strParam & ", WallInsulationExtension3"
            strParam = strParam & ", WallUValueKnownExtension3"
            strParam = strParam & ", WallUValueExtension3"
            strParam = strParam & ", WallUValueEvidenceExtension3"
            strParam = strParam & ", WallInsulationThicknessExtension3"
            strParam = strParam & ", WallInsulationEvidenceExtension3"
            strParam = strParam & ", WallThicknessKnownExtension3"
            strParam = strParam & ", WallThicknessExtension3"
            strParam = strParam & ", WallDryLiningPresentExtension3"

            strParam = strParam & ", WallConstructionExtension3Alt"
            strParam = strParam & ", WallInsulationExtension3Alt"
            strParam = strParam & ", WallUValueKnownExtension3Alt"
            strParam = strParam & ", WallUValueExtension3Alt"
            strParam = strParam & ", WallUValueEvidenceExtension3Alt"
            strParam = strParam & ", WallInsulationThicknessExtension3Alt"
            strParam = strParam & ", WallInsulationEvidenceExtension3Alt"
            strParam = strParam & ", WallThicknessKnownExtension3Alt"
            strParam = strParam & ", WallThicknessExtension3Alt"
            strParam = strParam & ", WallAreaExtension3Alt"
            strParam = strParam & ", WallDryLiningPresentExtension3Alt"

            ' Extension4's two wall blocks end table 1. Its final name is
            ' WallDryLiningPresentExtension4Alt, and no separator is added after it.
            strParam = strParam & ", WallConstructionExtension4"
            strParam = strParam & ", WallInsulationExtension4"
            strParam = strParam & ", WallUValueKnownExtension4"
            strParam = strParam & ", WallUValueExtension4"
            strParam = strParam & ", WallUValueEvidenceExtension4"
            strParam = strParam & ", WallInsulationThicknessExtension4"
            strParam = strParam & ", WallInsulationEvidenceExtension4"
            strParam = strParam & ", WallThicknessKnownExtension4"
            strParam = strParam & ", WallThicknessExtension4"
            strParam = strParam & ", WallDryLiningPresentExtension4"

            strParam = strParam & ", WallConstructionExtension4Alt"
            strParam = strParam & ", WallInsulationExtension4Alt"
            strParam = strParam & ", WallUValueKnownExtension4Alt"
            strParam = strParam & ", WallUValueExtension4Alt"
            strParam = strParam & ", WallUValueEvidenceExtension4Alt"
            strParam = strParam & ", WallInsulationThicknessExtension4Alt"
            strParam = strParam & ", WallInsulationEvidenceExtension4Alt"
            strParam = strParam & ", WallThicknessKnownExtension4Alt"
            strParam = strParam & ", WallThicknessExtension4Alt"
            strParam = strParam & ", WallAreaExtension4Alt"
            strParam = strParam & ", WallDryLiningPresentExtension4Alt"

        End If

        '---------------------
        ' Table TWO
        '---------------------

        If intTableNumber = 2 Then

            ' Table 2 opens with nine main-window summary names. DoubleGlazingValuesKnown,
            ' DoubleGlazingUValue, DoubleGlazingGValue and DoubleGlazingSource appear here with no
            ' number. These are distinct from the numbered names produced by the loop below, so
            ' the list holds no duplicate names.
            strParam = strParam & ", WindowAreaMain"
            strParam = strParam & ", DoubleGlazingMultipleMain"
            strParam = strParam & ", DoubleGlazingPercentageMain"
            strParam = strParam & ", DoubleGlazingValuesKnown"
            strParam = strParam & ", DoubleGlazingUValue"
            strParam = strParam & ", DoubleGlazingGValue"
            strParam = strParam & ", DoubleGlazingSource"
            strParam = strParam & ", DoubleGlazingTypeMain"
            strParam = strParam & ", DoubleGlazingInstalledMain"

            ' The loop emits 12 window records of nine names each, 108 names in all, with the
            ' integer index appended directly to each stem. Record 3, for example, produces ",
            ' WindowLocation3, WindowOrientation3, DoubleGlazingValuesKnown3,
            ' DoubleGlazingUValue3, DoubleGlazingGValue3, DoubleGlazingSource3, WindowType3,
            ' WindowArea3, Rooflight3". Changing the upper bound of 12 changes how many records
            ' appear and shifts every name after the loop.
            For intRecordIndex = 1 To 12
                strParam = strParam & ", WindowLocation" & intRecordIndex
                strParam = strParam & ", WindowOrientation" & intRecordIndex
                strParam = strParam & ", DoubleGlazingValuesKnown" & intRecordIndex
                strParam = strParam & ", DoubleGlazingUValue" & intRecordIndex
                strParam = strParam & ", DoubleGlazingGValue" & intRecordIndex
                strParam = strParam & ", DoubleGlazingSource" & intRecordIndex
                strParam = strParam & ", WindowType" & intRecordIndex
                strParam = strParam & ", WindowArea" & intRecordIndex
                strParam = strParam & ", Rooflight" & intRecordIndex
            Next

            ' Five draught-stripping and door names follow the last window record, which ends with
            ' Rooflight12.
            strParam = strParam & ", PercentDraughtStripped"
            strParam = strParam & ", NoOfDoors"
            strParam = strParam & ", NoOfInsulatedDoors"
            strParam = strParam & ", DoorsUValue"
            strParam = strParam & ", DoorsInsulationEvidence"

            ' The main ground-floor block has 8 names and is followed by a 7-name exposed-floor
            ' block. The exposed-floor block has no insulation-thickness name and begins with a
            ' level name instead.
            strParam = strParam & ", GroundFloorType"
            strParam = strParam & ", GroundFloorConstruction"
            strParam = strParam & ", GroundFloorInsulation"
            strParam = strParam & ", GroundFloorUValueKnown"
            strParam = strParam & ", GroundFloorUValue"
            strParam = strParam & ", GroundFloorUValueEvidence"
            strParam = strParam & ", GroundFloorInsulationThickness"
            strParam = strParam & ", GroundFloorInsulationEvidence"

            ' In the exposed-floor blocks, the U-value evidence name comes before the
            ' U-value-known flag. The ground-floor blocks use the opposite order, and each floor
            ' block copies its own pattern.
            strParam = strParam & ", ExposedFloorLevel"
            strParam = strParam & ", ExposedFloorType"
            strParam = strParam & ", ExposedFloorInsulation"
            strParam = strParam & ", ExposedFloorUValueEvidence"
            strParam = strParam & ", ExposedFloorUValueKnown"
            strParam = strParam & ", ExposedFloorUValue"
            strParam = strParam & ", ExposedFloorInsulationEvidence"

            ' The ground-floor and exposed-floor pair repeats for Extension through Extension4,
            ' keeping the same stems and order with the suffix appended. That gives 15 names per
            ' building part and 75 across all five parts.
            strParam = strParam & ", GroundFloorTypeExtension"
            strParam = strParam & ", GroundFloorConstructionExtension"
            strParam = strParam & ", GroundFloorInsulationExtension"
            strParam = strParam & ", GroundFloorUValueKnownExtension"
            strParam = strParam & ", GroundFloorUValueExtension"
            strParam = strParam & ", GroundFloorUValueEvidenceExtension"
            strParam = strParam & ", GroundFloorInsulationThicknessExtension"
            strParam = strParam & ", GroundFloorInsulationEvidenceExtension"

            strParam = strParam & ", ExposedFloorLevelExtension"
            strParam = strParam & ", ExposedFloorTypeExtension"
            strParam = strParam & ", ExposedFloorInsulationExtension"
            strParam = strParam & ", ExposedFloorUValueEvidenceExtension"
            strParam = strParam & ", ExposedFloorUValueKnownExtension"
            strParam = strParam & ", ExposedFloorUValueExtension"
            strParam = strParam & ", ExposedFloorInsulationEvidenceExtension"

            strParam = strParam & ", GroundFloorTypeExtension2"
            strParam = strParam & ", GroundFloorConstructionExtension2"
            strParam = strParam & ", GroundFloorInsulationExtension2"
            strParam = strParam & ", GroundFloorUValueKnownExtension2"
            strParam = strParam & ", GroundFloorUValueExtension2"
            strParam = strParam & ", GroundFloorUValueEvidenceExtension2"
            strParam = strParam & ", GroundFloorInsulationThicknessExtension2"
            strParam = strParam & ", GroundFloorInsulationEvidenceExtension2"

            strParam = strParam & ", ExposedFloorLevelExtension2"
            strParam = strParam & ", ExposedFloorTypeExtension2"
            strParam = strParam & ", ExposedFloorInsulationExtension2"
            strParam = strParam & ", ExposedFloorUValueEvidenceExtension2"
            strParam = strParam & ", ExposedFloorUValueKnownExtension2"
            strParam = strParam & ", ExposedFloorUValueExtension2"
            strParam = strParam & ", ExposedFloorInsulationEvidenceExtension2"

            strParam = strParam & ", GroundFloorTypeExtension3"
            strParam = strParam & ", GroundFloorConstructionExtension3"
            strParam = strParam & ", GroundFloorInsulationExtension3"
            strParam = strParam & ", GroundFloorUValueKnownExtension3"
            strParam = strParam & ", GroundFloorUValueExtension3"
            strParam = strParam & ", GroundFloorUValueEvidenceExtension3"
            strParam = strParam & ", GroundFloorInsulationThicknessExtension3"
            strParam = strParam & ", GroundFloorInsulationEvidenceExtension3"

            strParam = strParam & ", ExposedFloorLevelExtension3"
            strParam = strParam & ", ExposedFloorTypeExtension3"
            strParam = strParam & ", ExposedFloorInsulationExtension3"
            strParam = strParam & ", ExposedFloorUValueEvidenceExtension3"
            strParam = strParam & ", ExposedFloorUValueKnownExtension3"
            strParam = strParam & ", ExposedFloorUValueExtension3"
            strParam = strParam & ", ExposedFloorInsulationEvidenceExtension3"

            strParam = strParam & ", GroundFloorTypeExtension4"
            strParam = strParam & ", GroundFloorConstructionExtension4"
            strParam = strParam & ", GroundFloorInsulationExtension4"
            strParam = strParam & ", GroundFloorUValueKnownExtension4"
            strParam = strParam & ", GroundFloorUValueExtension4"
            strParam = strParam & ", GroundFloorUValueEvidenceExtension4"
            strParam = strParam & ", GroundFloorInsulationThicknessExtension4"
            strParam = strParam & ", GroundFloorInsulationEvidenceExtension4"

            strParam = strParam & ", ExposedFloorLevelExtension4"
            strParam = strParam & ", ExposedFloorTypeExtension4"
            strParam = strParam & ", ExposedFloorInsulationExtension4"
            strParam = strParam & ", ExposedFloorUValueEvidenceExtension4"
            strParam = strParam & ", ExposedFloorUValueKnownExtension4"
            strParam = strParam & ", ExposedFloorUValueExtension4"
            strParam = strParam & ", ExposedFloorInsulationEvidenceExtension4"

            ' The main roof block has 9 names, covering construction, access, insulation type,
            ' U-value, evidence and insulation thickness. It also carries an extra-insulation name
            ' that neither the wall nor the floor blocks have.
            strParam = strParam & ", RoofConstructionMain"
            strParam = strParam & ", RoofAccessMain"
            strParam = strParam & ", RoofInsulationTypeMain"
            strParam = strParam & ", RoofUValueKnownMain"
            strParam = strParam & ", RoofUValueMain"
            strParam = strParam & ", RoofUValueEvidenceMain"
            strParam = strParam & ", RoofInsulationThicknessMain"
            strParam = strParam & ", RoofInsulationExtraMain"
            strParam = strParam & ", RoofInsulationEvidenceMain"

            ' Roof blocks for Extension through Extension4 each carry the same nine stems with the
            ' part suffix. Each is written out separately, so every block must be edited on its
            ' own when a stem changes.
            strParam = strParam & ", RoofConstructionExtension"
            strParam = strParam & ", RoofAccessExtension"
            strParam = strParam & ", RoofInsulationTypeExtension"
            strParam = strParam & ", RoofUValueKnownExtension"
            strParam = strParam & ", RoofUValueExtension"
            strParam = strParam & ", RoofUValueEvidenceExtension"
            strParam = strParam & ", RoofInsulationThicknessExtension"
            strParam = strParam & ", RoofInsulationExtraExtension"
            strParam = strParam & ", RoofInsulationEvidenceExtension"

            strParam = strParam & ", RoofAccessExtension2"
            strParam = strParam & ", RoofConstructionExtension2"
            strParam = strParam & ", RoofInsulationTypeExtension2"
            strParam = strParam & ", RoofUValueKnownExtension2"
            strParam = strParam & ", RoofUValueExtension2"
            strParam = strParam & ", RoofUValueEvidenceExtension2"
            strParam = strParam & ", RoofInsulationThicknessExtension2"
            strParam = strParam & ", RoofInsulationExtraExtension2"
            strParam = strParam & ", RoofInsulationEvidenceExtension2"

            strParam = strParam & ", RoofConstructionExtension3"
            strParam = strParam & ", RoofAccessExtension3"
            strParam = strParam & ", RoofInsulationTypeExtension3"
            strParam = strParam & ", RoofUValueKnownExtension3"
            strParam = strParam & ", RoofUValueExtension3"
            strParam = strParam & ", RoofUValueEvidenceExtension3"
            strParam = strParam & ", RoofInsulationThicknessExtension3"
            strParam = strParam & ", RoofInsulationExtraExtension3"
            strParam = strParam & ", RoofInsulationEvidenceExtension3"

            strParam = strParam & ", RoofConstructionExtension4"
            strParam = strParam & ", RoofAccessExtension4"
            strParam = strParam & ", RoofInsulationTypeExtension4"
            strParam = strParam & ", RoofUValueKnownExtension4"
            strParam = strParam & ", RoofUValueExtension4"
            strParam = strParam & ", RoofUValueEvidenceExtension4"
            strParam = strParam & ", RoofInsulationThicknessExtension4"
            strParam = strParam & ", RoofInsulationExtraExtension4"
            strParam = strParam & ", RoofInsulationEvidenceExtension4"

        End If

        '---------------------
        ' Table THREE
        '---------------------


        If intTableNumber = 3 Then

            ' Over-roof insulation fields

            strParam = strParam & ", RoomsInRoofInsulationTypeMain"
            ' Each rooms-in-roof block has 24 names: six insulation and connection names, a known
            ' flag, a U-value evidence name, eight areas and eight U-values. In the main block the
            ' floor-area name is RoofFloorArea with no Main suffix, while the extension blocks use
            ' RoofFloorAreaExtension through RoofFloorAreaExtension4.
            strParam = strParam & ", RoomsInRoofInsulationThicknessMain"
            strParam = strParam & ", RoomsInRoofWallInsulationThicknessMain"
            strParam = strParam & ", RoomsInRoofInsulationEvidenceMain"
            strParam = strParam & ", RoofFloorArea"
            strParam = strParam & ", RoomsInRoofConnectedMain"

            strParam = strParam & ", RoomsInRoofKnownMain"

            strParam = strParam & ", RoomsInRoofUValueEvidenceMain"

            ' Areas come in pairs numbered 1 and 2 for each of four surfaces: ceiling, slope, stud
            ' and gable, giving eight names. The digit sits before the part suffix, as in
            ' RoomsInRoofSlopeArea2Main.
            strParam = strParam & ", RoomsInRoofCeilingArea1Main"
            strParam = strParam & ", RoomsInRoofCeilingArea2Main"
            strParam = strParam & ", RoomsInRoofSlopeArea1Main"
            strParam = strParam & ", RoomsInRoofSlopeArea2Main"
            strParam = strParam & ", RoomsInRoofStudArea1Main"
            strParam = strParam & ", RoomsInRoofStudArea2Main"
            strParam = strParam & ", RoomsInRoofGableArea1Main"
            strParam = strParam & ", RoomsInRoofGableArea2Main"

            ' The eight U-value names use the same surface order and 1/2 numbering as the areas
            ' just above. Position k among the areas therefore lines up with position k among the
            ' U-values.
            strParam = strParam & ", RoomsInRoofCeilingUValue1Main"
            strParam = strParam & ", RoomsInRoofCeilingUValue2Main"
            strParam = strParam & ", RoomsInRoofSlopeUValue1Main"
            strParam = strParam & ", RoomsInRoofSlopeUValue2Main"
            strParam = strParam & ", RoomsInRoofStudUValue1Main"
            strParam = strParam & ", RoomsInRoofStudUValue2Main"
            strParam = strParam & ", RoomsInRoofGableUValue1Main"
            strParam = strParam & ", RoomsInRoofGableUValue2Main"

            ' Over-roof Extension

            strParam = strParam & ", RoomsInRoofInsulationTypeExtension"
            ' Each extension's rooms-in-roof block repeats the 24-name layout of the main block
            ' with its suffix in place of Main.
            strParam = strParam & ", RoomsInRoofInsulationThicknessExtension"
            strParam = strParam & ", RoomsInRoofWallInsulationThicknessExtension"
            strParam = strParam & ", RoomsInRoofInsulationEvidenceExtension"
            strParam = strParam & ", RoofFloorAreaExtension"
            strParam = strParam & ", RoomsInRoofConnectedExtension"

            strParam = strParam & ", RoomsInRoofKnownExtension"

            strParam = strParam & ", RoomsInRoofUValueEvidenceExtension"

            strParam = strParam & ", RoomsInRoofCeilingArea1Extension"
            strParam = strParam & ", RoomsInRoofCeilingArea2Extension"
            strParam = strParam & ", RoomsInRoofSlopeArea1Extension"
            strParam = strParam & ", RoomsInRoofSlopeArea2Extension"
            strParam = strParam & ", RoomsInRoofStudArea1Extension"
            strParam = strParam & ", RoomsInRoofStudArea2Extension"
            strParam = strParam & ", RoomsInRoofGableArea1Extension"
            strParam = strParam & ", RoomsInRoofGableArea2Extension"

            strParam = strParam & ", RoomsInRoofCeilingUValue1Extension"
            strParam = strParam & ", RoomsInRoofCeilingUValue2Extension"
            strParam = strParam & ", RoomsInRoofSlopeUValue1Extension"
            strParam = strParam & ", RoomsInRoofSlopeUValue2Extension"
            strParam = strParam & ", RoomsInRoofStudUValue1Extension"
            strParam = strParam & ", RoomsInRoofStudUValue2Extension"
            strParam = strParam & ", RoomsInRoofGableUValue1Extension"
            strParam = strParam & ", RoomsInRoofGableUValue2Extension"

            ' Over-roof Extension 2

            strParam = strParam & ", RoomsInRoofInsulationTypeExtension2"
            strParam = strParam & ", RoomsInRoofInsulationThicknessExtension2"
            strParam = strParam & ", RoomsInRoofWallInsulationThicknessExtension2"
            strParam = strParam & ", RoomsInRoofInsulationEvidenceExtension2"
            strParam = strParam & ", RoofFloorAreaExtension2"
            strParam = strParam & ", RoomsInRoofConnectedExtension2"

            strParam = strParam & ", RoomsInRoofKnownExtension2"

            strParam = strParam & ", RoomsInRoofUValueEvidenceExtension2"

            strParam = strParam & ", RoomsInRoofCeilingArea1Extension2"
            strParam = strParam & ", RoomsInRoofCeilingArea2Extension2"
            strParam = strParam & ", RoomsInRoofSlopeArea1Extension2"
            strParam = strParam & ", RoomsInRoofSlopeArea2Extension2"
            strParam = strParam & ", RoomsInRoofStudArea1Extension2"
            strParam = strParam & ", RoomsInRoofStudArea2Extension2"
            strParam = strParam & ", RoomsInRoofGableArea1Extension2"
            strParam = strParam & ", RoomsInRoofGableArea2Extension2"

            strParam = strParam & ", RoomsInRoofCeilingUValue1Extension2"
            strParam = strParam & ", RoomsInRoofCeilingUValue2Extension2"
            strParam = strParam & ", RoomsInRoofSlopeUValue1Extension2"
            strParam = strParam & ", RoomsInRoofSlopeUValue2Extension2"
            strParam = strParam & ", RoomsInRoofStudUValue1Extension2"
            strParam = strParam & ", RoomsInRoofStudUValue2Extension2"
            strParam = strParam & ", RoomsInRoofGableUValue1Extension2"
            strParam = strParam & ", RoomsInRoofGableUValue2Extension2"

            ' Over-roof Extension 3

            strParam = strParam & ", RoomsInRoofInsulationTypeExtension3"
            strParam = strParam & ", RoomsInRoofInsulationThicknessExtension3"
            strParam = strParam & ", RoomsInRoofWallInsulationThicknessExtension3"
            strParam = strParam & ", RoomsInRoofInsulationEvidenceExtension3"
            strParam = strParam & ", RoofFloorAreaExtension3"
            strParam = strParam & ", RoomsInRoofConnectedExtension3"

            strParam = strParam & ", RoomsInRoofKnownExtension3"

            strParam = strParam & ", RoomsInRoofUValueEvidenceExtension3"

            strParam = strParam & ", RoomsInRoofCeilingArea1Extension3"
            strParam = strParam & ", RoomsInRoofCeilingArea2Extension3"
            strParam = strParam & ", RoomsInRoofSlopeArea1Extension3"
            strParam = strParam & ", RoomsInRoofSlopeArea2Extension3"
            strParam = strParam & ", RoomsInRoofStudArea1Extension3"
            strParam = strParam & ", RoomsInRoofStudArea2Extension3"
            strParam = strParam & ", RoomsInRoofGableArea1Extension3"
            strParam = strParam & ", RoomsInRoofGableArea2Extension3"

            strParam = strParam & ", RoomsInRoofCeilingUValue1Extension3"
            strParam = strParam & ", RoomsInRoofCeilingUValue2Extension3"
            strParam = strParam & ", RoomsInRoofSlopeUValue1Extension3"
            strParam = strParam & ", RoomsInRoofSlopeUValue2Extension3"
            strParam = strParam & ", RoomsInRoofStudUValue1Extension3"
            strParam = strParam & ", RoomsInRoofStudUValue2Extension3"
            strParam = strParam & ", RoomsInRoofGableUValue1Extension3"
            strParam = strParam & ", RoomsInRoofGableUValue2Extension3"

            ' Over-roof Extension 4

            strParam = strParam & ", RoomsInRoofInsulationTypeExtension4"
            strParam = strParam & ", RoomsInRoofInsulationThicknessExtension4"
            strParam = strParam & ", RoomsInRoofWallInsulationThicknessExtension4"
            strParam = strParam & ", RoomsInRoofInsulationEvidenceExtension4"
            strParam = strParam & ", RoofFloorAreaExtension4"
            strParam = strParam & ", RoomsInRoofConnectedExtension4"

            strParam = strParam & ", RoomsInRoofKnownExtension4"

            strParam = strParam & ", RoomsInRoofUValueEvidenceExtension4"

            strParam = strParam & ", RoomsInRoofCeilingArea1Extension4"
            strParam = strParam & ", RoomsInRoofCeilingArea2Extension4"
            strParam = strParam & ", RoomsInRoofSlopeArea1Extension4"
            strParam = strParam & ", RoomsInRoofSlopeArea2Extension4"
            strParam = strParam & ", RoomsInRoofStudArea1Extension4"
            strParam = strParam & ", RoomsInRoofStudArea2Extension4"
            strParam = strParam & ", RoomsInRoofGableArea1Extension4"
            strParam = strParam & ", RoomsInRoofGableArea2Extension4"

            strParam = strParam & ", RoomsInRoofCeilingUValue1Extension4"
            strParam = strParam & ", RoomsInRoofCeilingUValue2Extension4"
            strParam = strParam & ", RoomsInRoofSlopeUValue1Extension4"
            strParam = strParam & ", RoomsInRoofSlopeUValue2Extension4"
            strParam = strParam & ", RoomsInRoofStudUValue1Extension4"
            strParam = strParam & ", RoomsInRoofStudUValue2Extension4"
            strParam = strParam & ", RoomsInRoofGableUValue1Extension4"
            strParam = strParam & ", RoomsInRoofGableUValue2Extension4"


            ' DimensionType is a single name that comes before all five sets of floor dimensions.
            strParam = strParam & ", DimensionType"

            ' The main dimension set covers eight floor levels, Ground through Seventh, with area,
            ' height and perimeter for each, giving 24 names. The level word leads each name, as
            ' in ThirdFloorPerimeter.
            strParam = strParam & ", GroundFloorArea"
            strParam = strParam & ", GroundFloorHeight"
            strParam = strParam & ", GroundFloorPerimeter"
            strParam = strParam & ", FirstFloorArea"
            strParam = strParam & ", FirstFloorHeight"
            strParam = strParam & ", FirstFloorPerimeter"
            strParam = strParam & ", SecondFloorArea"
            strParam = strParam & ", SecondFloorHeight"
            strParam = strParam & ", SecondFloorPerimeter"
            strParam = strParam & ", ThirdFloorArea"
            strParam = strParam & ", ThirdFloorHeight"
            strParam = strParam & ", ThirdFloorPerimeter"
            strParam = strParam & ", FourthFloorArea"
            strParam = strParam & ", FourthFloorHeight"
            strParam = strParam & ", FourthFloorPerimeter"
            strParam = strParam & ", FifthFloorArea"
            strParam = strParam & ", FifthFloorHeight"
            strParam = strParam & ", FifthFloorPerimeter"
            strParam = strParam & ", SixthFloorArea"
            strParam = strParam & ", SixthFloorHeight"
            strParam = strParam & ", SixthFloorPerimeter"
            strParam = strParam & ", SeventhFloorArea"
            strParam = strParam & ", SeventhFloorHeight"
            strParam = strParam & ", SeventhFloorPerimeter"

            ' Extension 
            strParam = strParam & ", GroundFloorAreaExtension"
            ' Each extension's dimension set repeats the 24 names with the suffix appended. Across
            ' the main part and four extensions this gives 120 dimension names, and only the
            ' extension sets carry a suffix.
            strParam = strParam & ", GroundFloorHeightExtension"
            strParam = strParam & ", GroundFloorPerimeterExtension"
            strParam = strParam & ", FirstFloorAreaExtension"
            strParam = strParam & ", FirstFloorHeightExtension"
            strParam = strParam & ", FirstFloorPerimeterExtension"
            strParam = strParam & ", SecondFloorAreaExtension"
            strParam = strParam & ", SecondFloorHeightExtension"
            strParam = strParam & ", SecondFloorPerimeterExtension"
            strParam = strParam & ", ThirdFloorAreaExtension"
            strParam = strParam & ", ThirdFloorHeightExtension"
            strParam = strParam & ", ThirdFloorPerimeterExtension"
            strParam = strParam & ", FourthFloorAreaExtension"
            strParam = strParam & ", FourthFloorHeightExtension"
            strParam = strParam & ", FourthFloorPerimeterExtension"
            strParam = strParam & ", FifthFloorAreaExtension"
            strParam = strParam & ", FifthFloorHeightExtension"
            strParam = strParam & ", FifthFloorPerimeterExtension"
            strParam = strParam & ", SixthFloorAreaExtension"
            strParam = strParam & ", SixthFloorHeightExtension"
            strParam = strParam & ", SixthFloorPerimeterExtension"
            strParam = strParam & ", SeventhFloorAreaExtension"
            strParam = strParam & ", SeventhFloorHeightExtension"
            strParam = strParam & ", SeventhFloorPerimeterExtension"

            ' Extension 2 
            strParam = strParam & ", GroundFloorAreaExtension2"
            strParam = strParam & ", GroundFloorHeightExtension2"
            strParam = strParam & ", GroundFloorPerimeterExtension2"
            strParam = strParam & ", FirstFloorAreaExtension2"
            strParam = strParam & ", FirstFloorHeightExtension2"
            strParam = strParam & ", FirstFloorPerimeterExtension2"
            strParam = strParam & ", SecondFloorAreaExtension2"
            strParam = strParam & ", SecondFloorHeightExtension2"
            strParam = strParam & ", SecondFloorPerimeterExtension2"
            strParam = strParam & ", ThirdFloorAreaExtension2"
            strParam = strParam & ", ThirdFloorHeightExtension2"
            strParam = strParam & ", ThirdFloorPerimeterExtension2"
            strParam = strParam & ", FourthFloorAreaExtension2"
            strParam = strParam & ", FourthFloorHeightExtension2"
            strParam = strParam & ", FourthFloorPerimeterExtension2"
            strParam = strParam & ", FifthFloorAreaExtension2"
            strParam = strParam & ", FifthFloorHeightExtension2"
            strParam = strParam & ", FifthFloorPerimeterExtension2"
            strParam = strParam & ", SixthFloorAreaExtension2"
            strParam = strParam & ", SixthFloorHeightExtension2"
            strParam = strParam & ", SixthFloorPerimeterExtension2"
            strParam = strParam & ", SeventhFloorAreaExtension2"
            strParam = strParam & ", SeventhFloorHeightExtension2"
            strParam = strParam & ", SeventhFloorPerimeterExtension2"

            ' Extension 3
            strParam = strParam & ", GroundFloorAreaExtension3"
            strParam = strParam & ", GroundFloorHeightExtension3"
            strParam = strParam & ", GroundFloorPerimeterExtension3"
            strParam = strParam & ", FirstFloorAreaExtension3"
            strParam = strParam & ", FirstFloorHeightExtension3"
            strParam = strParam & ", FirstFloorPerimeterExtension3"
            strParam = strParam & ", SecondFloorAreaExtension3"
            strParam = strParam & ", SecondFloorHeightExtension3"
            strParam = strParam & ", SecondFloorPerimeterExtension3"
            strParam = strParam & ", ThirdFloorAreaExtension3"
            strParam = strParam & ", ThirdFloorHeightExtension3"
            strParam = strParam & ", ThirdFloorPerimeterExtension3"
            strParam = strParam & ", FourthFloorAreaExtension3"
            strParam = strParam & ", FourthFloorHeightExtension3"
            strParam = strParam & ", FourthFloorPerimeterExtension3"
            strParam = strParam & ", FifthFloorAreaExtension3"
            strParam = strParam & ", FifthFloorHeightExtension3"
            strParam = strParam & ", FifthFloorPerimeterExtension3"
            strParam = strParam & ", SixthFloorAreaExtension3"
            strParam = strParam & ", SixthFloorHeightExtension3"
            strParam = strParam & ", SixthFloorPerimeterExtension3"
            strParam = strParam & ", SeventhFloorAreaExtension3"
            strParam = strParam & ", SeventhFloorHeightExtension3"
            strParam = strParam & ", SeventhFloorPerimeterExtension3"

            ' Extension 4
            strParam = strParam & ", GroundFloorAreaExtension4"
            strParam = strParam & ", GroundFloorHeightExtension4"
            strParam = strParam & ", GroundFloorPerimeterExtension4"
            strParam = strParam & ", FirstFloorAreaExtension4"
            strParam = strParam & ", FirstFloorHeightExtension4"
            strParam = strParam & ", FirstFloorPerimeterExtension4"
            strParam = strParam & ", SecondFloorAreaExtension4"
            strParam = strParam & ", SecondFloorHeightExtension4"
            strParam = strParam & ", SecondFloorPerimeterExtension4"
            strParam = strParam & ", ThirdFloorAreaExtension4"
            strParam = strParam & ", ThirdFloorHeightExtension4"
            strParam = strParam & ", ThirdFloorPerimeterExtension4"
            strParam = strParam & ", FourthFloorAreaExtension4"
            strParam = strParam & ", FourthFloorHeightExtension4"
            strParam = strParam & ", FourthFloorPerimeterExtension4"
            strParam = strParam & ", FifthFloorAreaExtension4"
            strParam = strParam & ", FifthFloorHeightExtension4"
            strParam = strParam & ", FifthFloorPerimeterExtension4"
            strParam = strParam & ", SixthFloorAreaExtension4"
            strParam = strParam & ", SixthFloorHeightExtension4"
            strParam = strParam & ", SixthFloorPerimeterExtension4"
            strParam = strParam & ", SeventhFloorAreaExtension4"
            strParam = strParam & ", SeventhFloorHeightExtension4"
            strParam = strParam & ", SeventhFloorPerimeterExtension4"


            ' Conservatory
            strParam = strParam & ", ConservatoryArea"
            ' Four conservatory names. The conservatory type itself is emitted in table 1, so a
            ' consumer needing both must read two tables.
            strParam = strParam & ", ConservatoryPerimeter"
            strParam = strParam & ", ConservatoryHeight"
            strParam = strParam & ", ConservatoryDoubleGlazed"


            ' Block Details
            strParam = strParam & ", BlockCorridorType"
            ' Five block names cover corridor, wall length, floor level, storey count and floor
            ' type.
            strParam = strParam & ", BlockWallLength"
            strParam = strParam & ", BlockFloorLevel"
            strParam = strParam & ", BlockNoOfStoreys"
            strParam = strParam & ", BlockFloorType"

            ' Heating Details
            strParam = strParam & ", PrimaryHeatingType1"
            ' First heating system. The four PrimaryHeatingType names are split around the boiler
            ' selection and identity names, with 1 and 2 placed before the boiler names and 3 and
            ' 4 after them.
            strParam = strParam & ", PrimaryHeatingType2"
            strParam = strParam & ", BoilerSelect"
            strParam = strParam & ", BoilerManufacturer"
            strParam = strParam & ", BoilerModel"
            strParam = strParam & ", BoilerVersion"
            strParam = strParam & ", PrimaryHeatingType3"
            strParam = strParam & ", PrimaryHeatingType4"
            strParam = strParam & ", PrimaryHeatingControlType"
            strParam = strParam & ", PrimaryHeatingEmitterType"

            ' MeterType has no _2 counterpart in the second heating set.
            strParam = strParam & ", MeterType"

            ' The flue and fan names here have _2 counterparts in the second set.
            ' MainsGasAvailable does not.
            strParam = strParam & ", FlueType"
            strParam = strParam & ", FanAssistedPresent"
            strParam = strParam & ", MainsGasAvailable"

            ' Flue-Gas Heat Recovery Details
            strParam = strParam & ", FGHRSPresent1"
            strParam = strParam & ", FGHRSCode1"
            strParam = strParam & ", FGHRSManufacturer1"
            strParam = strParam & ", FGHRSModel1"
            strParam = strParam & ", FGHRSVersion1"
            strParam = strParam & ", FGHRSCloseCoupledStore1"
            strParam = strParam & ", FGHRSPVPresent1"
            strParam = strParam & ", FGHRSPVPower1"
            strParam = strParam & ", FGHRSPVAngle1"
            strParam = strParam & ", FGHRSPVOrientation1"
            strParam = strParam & ", FGHRSPVShading1"

            ' 2nd Set Heating Details
            strParam = strParam & ", PrimaryHeatingType1_2"
            ' The second heating set uses an "_2" suffix rather than the Extension numbering used
            ' for building parts. It repeats the first set's ten main names in the same order.
            strParam = strParam & ", PrimaryHeatingType2_2"
            strParam = strParam & ", BoilerSelect_2"
            strParam = strParam & ", BoilerManufacturer_2"
            strParam = strParam & ", BoilerModel_2"
            strParam = strParam & ", BoilerVersion_2"
            strParam = strParam & ", PrimaryHeatingType3_2"
            strParam = strParam & ", PrimaryHeatingType4_2"
            strParam = strParam & ", PrimaryHeatingControlType_2"
            strParam = strParam & ", PrimaryHeatingEmitterType_2"

            ' After the flue and fan names, the second set adds BoilerDHWOnly_2, BoilerFraction_2
            ' and HeatingSeparate, none of which has a first-set counterpart. HeatingSeparate
            ' carries no _2 suffix even though it sits in this group.
            strParam = strParam & ", FlueType_2"
            strParam = strParam & ", FanAssistedPresent_2"
            strParam = strParam & ", BoilerDHWOnly_2"
            strParam = strParam & ", BoilerFraction_2"
            strParam = strParam & ", HeatingSeparate"

            ' Flue-Gas Heat Recovery Details 2 System
            strParam = strParam & ", FGHRSPresent2"
            strParam = strParam & ", FGHRSCode2"
            strParam = strParam & ", FGHRSManufacturer2"
            strParam = strParam & ", FGHRSModel2"
            strParam = strParam & ", FGHRSVersion2"
            strParam = strParam & ", FGHRSCloseCoupledStore2"
            strParam = strParam & ", FGHRSPVPresent2"
            strParam = strParam & ", FGHRSPVPower2"
            strParam = strParam & ", FGHRSPVAngle2"
            strParam = strParam & ", FGHRSPVOrientation2"
            strParam = strParam & ", FGHRSPVShading2"

            ' 2nd Set CHP details
            strParam = strParam & ", CHPFuel"
            ' Four CHP names: fuel, fraction, electrical efficiency and heat efficiency.
            strParam = strParam & ", CHPfraction"
            strParam = strParam & ", CHPElectricalEfficiency"
            strParam = strParam & ", CHPHeatEfficiency"

            ' Secondary heating
            strParam = strParam & ", MainsDistributionType"
            ' MainsDistributionType comes first here, ahead of the two secondary heating type
            ' names.
            strParam = strParam & ", SecondaryHeatingType1"
            strParam = strParam & ", SecondaryHeatingType2"

            ' Water
            strParam = strParam & ", WaterHeatingType"
            ' Hot water has 17 names. The first eight cover immersion heaters and cylinders; the
            ' rest are DHWOnly names describing a separate water-only source by fuel, efficiency,
            ' fraction, codes, charging and distribution.
            strParam = strParam & ", ElectricImmersionSeparateCylinder"
            strParam = strParam & ", ElectricImmersionOffPeak"
            strParam = strParam & ", CylinderSize"
            strParam = strParam & ", OtherCylinderSize"
            strParam = strParam & ", CylinderInsulationType"
            strParam = strParam & ", CylinderInsulationThickness"
            strParam = strParam & ", CylinderStatPresent"
            strParam = strParam & ", DHWOnlySource"
            strParam = strParam & ", DHWOnlyFuel"
            strParam = strParam & ", DHWOnlyHeatEfficiency"
            strParam = strParam & ", DHWOnlyFraction"
            strParam = strParam & ", DHWOnlyElectricalEfficiency"

            strParam = strParam & ", DHWOnlyHeatingCode"
            strParam = strParam & ", DHWOnlyFuelCode"
            strParam = strParam & ", DHWOnlyCharging"
            strParam = strParam & ", DHWOnlyMainsDistributionType"

            ' Water Heat Recycling
            strParam = strParam & ", WWHRSRooms"
            ' Three WWHRS room names are followed by two systems of seven names each. In each
            ' system the digit 1 or 2 comes at the end, as in WWHRSShowersNoBath2.
            strParam = strParam & ", WWHRSRooms2"
            strParam = strParam & ", WWHRSRooms3"
            strParam = strParam & ", WWHRSPresent1"
            strParam = strParam & ", WWHRSCode1"
            strParam = strParam & ", WWHRSManufacturer1"
            strParam = strParam & ", WWHRSModel1"
            strParam = strParam & ", WWHRSVersion1"
            strParam = strParam & ", WWHRSShowersBath1"
            strParam = strParam & ", WWHRSShowersNoBath1"
            strParam = strParam & ", WWHRSPresent2"
            strParam = strParam & ", WWHRSCode2"
            strParam = strParam & ", WWHRSManufacturer2"
            strParam = strParam & ", WWHRSModel2"
            strParam = strParam & ", WWHRSVersion2"
            strParam = strParam & ", WWHRSShowersBath2"
            strParam = strParam & ", WWHRSShowersNoBath2"

            ' Solar Heating
            strParam = strParam & ", SolarHeatingPresent"
            ' Solar water heating has 16 names, running from the present and known flags through
            ' collector, area, efficiency, storage and pump details.
            strParam = strParam & ", SolarHeatingKnown"
            strParam = strParam & ", SolarHeatingEvidence1"
            strParam = strParam & ", SolarHeatingEvidence2"
            strParam = strParam & ", SolarHeatingCollectorSource"
            strParam = strParam & ", SolarHeatingCollectorType"
            strParam = strParam & ", SolarHeatingCollectorAngle"
            strParam = strParam & ", SolarHeatingCollectorOrientation"
            strParam = strParam & ", SolarHeatingShading"
            strParam = strParam & ", SolarHeatingArea"
            strParam = strParam & ", SolarHeatingZLCEfficiency"
            strParam = strParam & ", SolarHeatingAreaCollectorHeatLoss"
            strParam = strParam & ", SolarHeatingStorageKnown"
            strParam = strParam & ", SolarHeatingStorageCombined"
            strParam = strParam & ", SolarHeatingStorageVolume"
            strParam = strParam & ", SolarHeatingPumpType"

            ' PV
            strParam = strParam & ", PVPresent"
            ' PV has eight names for the first array. Arrays 2 and 3 then carry only power,
            ' orientation, angle and shading, so the present, known, evidence and percentage names
            ' occur once.
            strParam = strParam & ", PVKnown"
            strParam = strParam & ", PVEvidence"
            strParam = strParam & ", PVPercentage"
            strParam = strParam & ", PVPower"
            strParam = strParam & ", PVOrientation"
            strParam = strParam & ", PVAngle"
            strParam = strParam & ", PVShading"

            strParam = strParam & ", PVPower2"
            strParam = strParam & ", PVOrientation2"
            strParam = strParam & ", PVAngle2"
            strParam = strParam & ", PVShading2"
            strParam = strParam & ", PVPower3"
            strParam = strParam & ", PVOrientation3"
            strParam = strParam & ", PVAngle3"
            strParam = strParam & ", PVShading3"

            ' Wind turbines
            strParam = strParam & ", WTPresent"
            ' Six wind-turbine names: three present, known and evidence flags followed by count,
            ' rotor diameter and height.
            strParam = strParam & ", WTKnown"
            strParam = strParam & ", WTEvidence"
            strParam = strParam & ", WTNoOfTurbines"
            strParam = strParam & ", WTRotorDiameter"
            strParam = strParam & ", WTTurbineHeight"

            ' Cavity Wall
            strParam = strParam & ", CWAccessIssues"
            ' Three cavity-wall names, each prefixed with CW.
            strParam = strParam & ", CWNarrowCavity"
            strParam = strParam & ", CWHighExposure"

            ' SAP Data
            strParam = strParam & ", HeatingCodePrimary"
            ' Heating and fuel code names. The second-system ones use the "_2" suffix, and the
            ' boiler code, efficiency, group, fan, warm-air and condensing names are likewise
            ' repeated with "_2".
            strParam = strParam & ", FuelCodePrimary"
            strParam = strParam & ", HeatingCodeControls"
            strParam = strParam & ", HeatingCodeSecondary"
            strParam = strParam & ", FuelCodeSecondary"
            strParam = strParam & ", HeatingCodeWater"
            strParam = strParam & ", FuelCodeWater"
            strParam = strParam & ", WaterHeatingFuel"
            strParam = strParam & ", HeatingCodePrimary_2"
            strParam = strParam & ", FuelCodePrimary_2"
            strParam = strParam & ", HeatingCodeControls_2"
            strParam = strParam & ", BoilerDatabaseVersion"
            strParam = strParam & ", BoilerDatabaseDate"
            strParam = strParam & ", BoilerCode"
            strParam = strParam & ", BoilerEfficiency"
            strParam = strParam & ", PrimaryHeatingGroup"
            strParam = strParam & ", AutoFanAssisted"
            strParam = strParam & ", NoOfWarmAir"
            strParam = strParam & ", CondensingBoiler"
            strParam = strParam & ", BoilerCode_2"
            strParam = strParam & ", BoilerEfficiency_2"
            strParam = strParam & ", PrimaryHeatingGroup_2"
            strParam = strParam & ", AutoFanAssisted_2"
            strParam = strParam & ", NoOfWarmAir_2"
            strParam = strParam & ", CondensingBoiler_2"

            ' Water Heating Data
            strParam = strParam & ", _StoreType"
            ' Names with a leading underscore are appended verbatim, so the underscore is part of
            ' the emitted field name. There are two sets of 13, the second ending in "_2".
            strParam = strParam & ", _StoreVolume"
            strParam = strParam & ", _StoreInsulationType"
            strParam = strParam & ", _StoreInsulationThickness"
            strParam = strParam & ", _LastYearOfManufacture"
            strParam = strParam & ", _MainType"
            strParam = strParam & ", _AutoCombi"
            strParam = strParam & ", _StorageCombi"
            strParam = strParam & ", _Combi"
            strParam = strParam & ", _FlueType"
            strParam = strParam & ", _FanAssisted"
            strParam = strParam & ", _ServiceProvision"
            strParam = strParam & ", _HWVessel"
            strParam = strParam & ", _StoreType_2"
            strParam = strParam & ", _StoreVolume_2"
            strParam = strParam & ", _StoreInsulationType_2"
            strParam = strParam & ", _StoreInsulationThickness_2"
            strParam = strParam & ", _LastYearOfManufacture_2"
            strParam = strParam & ", _MainType_2"
            strParam = strParam & ", _AutoCombi_2"
            strParam = strParam & ", _StorageCombi_2"
            strParam = strParam & ", _Combi_2"
            strParam = strParam & ", _FlueType_2"
            strParam = strParam & ", _FanAssisted_2"
            strParam = strParam & ", _ServiceProvision_2"
            strParam = strParam & ", _HWVessel_2"

            ' SAP Database Data Values
            strParam = strParam & ", EDVersion"
            ' Two names cover the version and the date that follow the SAP Database Data Values
            ' comment.
            strParam = strParam & ", EDDate"

            ' The last four names form two pairs, the second pair with an "_2" suffix.
            ' _BoilerEWater_2 is the final name in table 3.
            strParam = strParam & ", _BoilerECase"
            strParam = strParam & ", _BoilerEWater"
            strParam = strParam & ", _BoilerECase_2"
            strParam = strParam & ", _BoilerEWater_2"

        End If

        ' Returns the finished list with no trailing separator, because each name brings its own
        ' leading ", ". For table 2 the result starts "PropertyCode, WindowAreaMain,
        ' DoubleGlazingMultipleMain" and ends "RoofInsulationExtraExtension4,
        ' RoofInsulationEvidenceExtension4". Splitting on ", " recovers the names in emission
        ' order.
        Return strParam

    End Function


#End Region


#Region "Functions"

#End Region


End Class
