Option Compare Text
Option Strict Off
Option Explicit On

Partial Public Class RdSAP2009Calculations
	Inherits SAP2009Outputs

#Region "Initialisation Functions"
    ''' <summary>
    ''' Builds the starting record for a new survey. Every member is assigned by name, so a member
    ''' added to RdSAP2009Data needs its own line here, or a new record keeps whatever value it has
    ''' after the Nothing assignment below.
    ''' </summary>
    Public Function InitReducedEnergyData() As RdSAP2009Data
        ' The members below are set without any New, so after this Nothing each member holds its
        ' type default: zero for numbers, False for flags and Nothing for text. Many lines restate
        ' those defaults. The lines that change the record are the literals and the s_NA values,
        ' which this assignment alone would not supply.
        Dim REInfo As RdSAP2009Data = Nothing
        ' Used only as the counter for the twelve-pass window loop further down. No other line in
        ' the method reads it.
        Dim i As Integer

        ' Four result groups follow: TER, DER, EI and SAP. Each is written as a value and then a
        ' rating. EI and SAP also get a band member, while TER and DER get none in this method.
        REInfo.TERValue = 0.0
        REInfo.TERRating = 0.0
        REInfo.DERValue = 0.0
        REInfo.DERrating = 0.0
        REInfo.EIValue = 0.0
        REInfo.EIRating = 0
        ' Values and ratings start at zero and the band members at Nothing, so a new record
        ' carries no rating result. EIRating and SAPrating take integer zeros, while the other
        ' results take 0.0.
        REInfo.EIBand = Nothing
        REInfo.SAPValue = 0.0
        REInfo.SAPrating = 0
        REInfo.SAPBand = Nothing
        ' The two RHI members, one for space heating and one for water heating, start at 0.0 like
        ' the rating results above.
        REInfo.RHISpaceHeating = 0.0
        REInfo.RHIWaterHeating = 0.0
        ' Emissions come in three members, and primary energy and energy cost in two each. Every
        ' member of these groups starts at 0.0, so on a new record no total disagrees with its M2
        ' counterpart.
        REInfo.CO2Emissions = 0.0
        REInfo.CO2EmissionsM2 = 0.0
        REInfo.CO2EmissionsKG = 0.0
        REInfo.PrimaryEnergy = 0.0
        REInfo.PrimaryEnergyM2 = 0.0
        REInfo.EnergyCost = 0.0
        REInfo.EnergyCostM2 = 0.0
        ' Version and system come from shared constants, so changing a constant changes every
        ' record built here.
        REInfo.SAPversion = SAP_VERSION
        REInfo.SAPSystem = SAP_SYSTEM_EXISTING
        ' Today holds the current local date with the time part at midnight, so a new record never
        ' carries a time of day.
        REInfo.SurveyDate = Today
        ' A plain literal. Because Option Compare Text is on in this file, any comparison against
        ' it here ignores case.
        REInfo.Competency = "Qualified DEA"
        ' RPD and the ten numbered Addenda members, Addenda1 through Addenda10, all take the
        ' integer 0. A new numbered Addenda member would need its own line here.
        REInfo.RPD = 0
        REInfo.Addenda1 = 0
        REInfo.Addenda2 = 0
        REInfo.Addenda3 = 0
        REInfo.Addenda4 = 0
        REInfo.Addenda5 = 0
        REInfo.Addenda6 = 0
        REInfo.Addenda7 = 0
        REInfo.Addenda8 = 0
        REInfo.Addenda9 = 0
        REInfo.Addenda10 = 0
        ' Region starts as England and Wales. The Welsh EPC flag and both Scottish flags below
        ' start False, which is consistent with that region.
        REInfo.Region = "England and Wales"
        ' Region2 starts at Nothing even though Region gets a literal, so a reader of Region2 on a
        ' new record finds no text at all.
        REInfo.Region2 = Nothing
        ' The transaction type and the three dwelling-type members start at Nothing, leaving these
        ' survey answers empty until they are filled.
        REInfo.TransactionType = Nothing
        REInfo.DwellingType1 = Nothing
        REInfo.DwellingType2 = Nothing
        REInfo.DwellingType3 = Nothing
        ' These three flags are set on their own. Nothing in this method ties them to Region, so
        ' changing the Region default does not change them.
        REInfo.WelshEPC = False
        REInfo.ScotlandCR = False
        REInfo.ScotlandER = False
        ' The main age band starts at Nothing. Every extension age band and every roof age band,
        ' including the main roof, starts at s_NA. AgeBandRoof is therefore a main-building member
        ' that takes s_NA rather than Nothing.
        REInfo.AgeBandMain = Nothing
        REInfo.AgeBandExtension = s_NA
        REInfo.AgeBandExtension2 = s_NA
        REInfo.AgeBandExtension3 = s_NA
        REInfo.AgeBandExtension4 = s_NA
        REInfo.AgeBandRoof = s_NA
        REInfo.AgeBandRoofExtension = s_NA
        REInfo.AgeBandRoofExtension2 = s_NA
        REInfo.AgeBandRoofExtension3 = s_NA
        REInfo.AgeBandRoofExtension4 = s_NA
        ' Open chimneys start at the integer 0.
        REInfo.NoOfOpenChimneys = 0
        ' A new record counts one room but no heated rooms, so the heated count starts below the
        ' room count.
        REInfo.NoOfRooms = 1
        REInfo.NoOfHeatedRooms = 0
        REInfo.ConservatoryType = Nothing
        REInfo.VentilationType = Nothing
        REInfo.TerrainType = Nothing
        ' The main building starts with one storey. Each extension starts at 0 storeys, alongside
        ' its s_NA construction fields.
        REInfo.NoOfStoreys = 1
        REInfo.NoOfStoreysExtension = 0
        REInfo.NoOfStoreysExtension2 = 0
        REInfo.NoOfStoreysExtension3 = 0
        REInfo.NoOfStoreysExtension4 = 0
        ' All three lighting members start at 0. A new record therefore has no lights, no
        ' low-energy lights and a 0 percentage, and any ratio of NoOfLEL to NoOfLights taken on it
        ' would have a zero divisor.
        REInfo.NoOfLights = 0
        REInfo.NoOfLEL = 0
        REInfo.LELPercentage = 0
        ' Fixed air conditioning starts as not present.
        REInfo.FixedAirConditioningPresent = False

        ' Main-wall text answers start at Nothing. Each Known flag starts False next to a 0.0
        ' value, for both the U-value and the wall thickness. A flag and its value are set as a
        ' pair, so changing the default for one should be matched in the other.
        REInfo.WallConstructionMain = Nothing
        REInfo.WallInsulationMain = Nothing
        REInfo.WallUValueKnownMain = False
        REInfo.WallUValueMain = 0.0
        REInfo.WallUValueEvidenceMain = Nothing
        REInfo.WallInsulationThicknessMain = Nothing
        REInfo.WallInsulationEvidenceMain = Nothing
        REInfo.WallThicknessKnownMain = False
        REInfo.WallThicknessMain = 0.0
        ' Dry lining starts False for the main wall. Every alternative and extension wall block
        ' below ends with its own dry-lining flag set False in the same way.
        REInfo.WallDryLiningPresentMain = False

        ' The alternative wall and every extension start at s_NA, while the matching main-wall
        ' members start at Nothing. Keep this split when adding members: main-building answers
        ' start empty, and optional building parts start as not applicable.
        REInfo.WallConstructionAlt = s_NA
        REInfo.WallInsulationAlt = s_NA
        REInfo.WallUValueKnownAlt = False
        REInfo.WallUValueAlt = 0.0
        REInfo.WallUValueEvidenceAlt = s_NA
        REInfo.WallInsulationThicknessAlt = s_NA
        REInfo.WallInsulationEvidenceAlt = s_NA
        REInfo.WallThicknessKnownAlt = False
        REInfo.WallThicknessAlt = 0.0
        REInfo.WallDryLiningPresentAlt = False
        ' Only the alternative wall blocks carry a WallArea member, each starting at 0.0. The main
        ' wall and the primary wall of each extension have no area member in this method.
        REInfo.WallAreaAlt = 0.0
        ' WallShelteredAlt is written only for the main building's alternative wall. The extension
        ' alternative blocks below have no sheltered flag here.
        REInfo.WallShelteredAlt = False

        ' Each of the four extensions gets a primary wall block of ten members and an alternative
        ' block of eleven, the extra one being its wall area. That is 21 members per extension and
        ' 84 for all four, each starting at s_NA, False or 0.0.
        REInfo.WallConstructionExtension = s_NA
        REInfo.WallInsulationExtension = s_NA
        REInfo.WallUValueKnownExtension = False
        REInfo.WallUValueExtension = 0.0
        REInfo.WallUValueEvidenceExtension = s_NA
        REInfo.WallInsulationThicknessExtension = s_NA
        REInfo.WallInsulationEvidenceExtension = s_NA
        REInfo.WallThicknessKnownExtension = False
        REInfo.WallThicknessExtension = 0.0
        REInfo.WallDryLiningPresentExtension = False

        ' Matches the primary extension block member for member, then adds WallAreaExtensionAlt at
        ' the end.
        REInfo.WallConstructionExtensionAlt = s_NA
        REInfo.WallInsulationExtensionAlt = s_NA
        REInfo.WallUValueKnownExtensionAlt = False
        REInfo.WallUValueExtensionAlt = 0.0
        REInfo.WallUValueEvidenceExtensionAlt = s_NA
        REInfo.WallInsulationThicknessExtensionAlt = s_NA
        REInfo.WallInsulationEvidenceExtensionAlt = s_NA
        REInfo.WallThicknessKnownExtensionAlt = False
        REInfo.WallThicknessExtensionAlt = 0.0
        REInfo.WallDryLiningPresentExtensionAlt = False
        REInfo.WallAreaExtensionAlt = 0.0

        ' The second extension uses the same ten-member layout as the first, with the suffix
        ' Extension2.
        REInfo.WallConstructionExtension2 = s_NA
        REInfo.WallInsulationExtension2 = s_NA
        REInfo.WallUValueKnownExtension2 = False
        REInfo.WallUValueExtension2 = 0.0
        REInfo.WallUValueEvidenceExtension2 = s_NA
        REInfo.WallInsulationThicknessExtension2 = s_NA
        REInfo.WallInsulationEvidenceExtension2 = s_NA
        REInfo.WallThicknessKnownExtension2 = False
        REInfo.WallThicknessExtension2 = 0.0
        REInfo.WallDryLiningPresentExtension2 = False

        ' The alternative wall of the second extension, eleven members including its area.
        REInfo.WallConstructionExtension2Alt = s_NA
        REInfo.WallInsulationExtension2Alt = s_NA
        REInfo.WallUValueKnownExtension2Alt = False
        REInfo.WallUValueExtension2Alt = 0.0
        REInfo.WallUValueEvidenceExtension2Alt = s_NA
        REInfo.WallInsulationThicknessExtension2Alt = s_NA
        REInfo.WallInsulationEvidenceExtension2Alt = s_NA
        REInfo.WallThicknessKnownExtension2Alt = False
        REInfo.WallThicknessExtension2Alt = 0.0
        REInfo.WallDryLiningPresentExtension2Alt = False
        REInfo.WallAreaExtension2Alt = 0.0

        ' The third extension primary wall, same layout and starting values as the first.
        REInfo.WallConstructionExtension3 = s_NA
        REInfo.WallInsulationExtension3 = s_NA
        REInfo.WallUValueKnownExtension3 = False
        REInfo.WallUValueExtension3 = 0.0
        REInfo.WallUValueEvidenceExtension3 = s_NA
        REInfo.WallInsulationThicknessExtension3 = s_NA
        REInfo.WallInsulationEvidenceExtension3 = s_NA
        REInfo.WallThicknessKnownExtension3 = False
        REInfo.WallThicknessExtension3 = 0.0
        REInfo.WallDryLiningPresentExtension3 = False

        REInfo.WallConstructionExtension3Alt = s_NA
        REInfo.WallInsulationExtension3Alt = s_NA
        REInfo.WallUValueKnownExtension3Alt = False
        REInfo.WallUValueExtension3Alt = 0.0
        REInfo.WallUValueEvidenceExtension3Alt = s_NA
        REInfo.WallInsulationThicknessExtension3Alt = s_NA
        REInfo.WallInsulationEvidenceExtension3Alt = s_NA
        REInfo.WallThicknessKnownExtension3Alt = False
        REInfo.WallThicknessExtension3Alt = 0.0
        REInfo.WallDryLiningPresentExtension3Alt = False
        REInfo.WallAreaExtension3Alt = 0.0

        ' The fourth and last extension wall pair. No fifth extension block exists in this method.
        REInfo.WallConstructionExtension4 = s_NA
        REInfo.WallInsulationExtension4 = s_NA
        REInfo.WallUValueKnownExtension4 = False
        REInfo.WallUValueExtension4 = 0.0
        REInfo.WallUValueEvidenceExtension4 = s_NA
        REInfo.WallInsulationThicknessExtension4 = s_NA
        REInfo.WallInsulationEvidenceExtension4 = s_NA
        REInfo.WallThicknessKnownExtension4 = False
        REInfo.WallThicknessExtension4 = 0.0
        REInfo.WallDryLiningPresentExtension4 = False

        REInfo.WallConstructionExtension4Alt = s_NA
        REInfo.WallInsulationExtension4Alt = s_NA
        REInfo.WallUValueKnownExtension4Alt = False
        REInfo.WallUValueExtension4Alt = 0.0
        REInfo.WallUValueEvidenceExtension4Alt = s_NA
        REInfo.WallInsulationThicknessExtension4Alt = s_NA
        REInfo.WallInsulationEvidenceExtension4Alt = s_NA
        REInfo.WallThicknessKnownExtension4Alt = False
        REInfo.WallThicknessExtension4Alt = 0.0
        REInfo.WallDryLiningPresentExtension4Alt = False
        REInfo.WallAreaExtension4Alt = 0.0

        ' The main window area starts at Nothing, while the double-glazing detail members start at
        ' s_NA or zero.
        REInfo.WindowAreaMain = Nothing
        ' Whether double glazing is mixed starts False, and its percentage takes the integer 0
        ' rather than 0.0.
        REInfo.DoubleGlazingMultipleMain = False
        REInfo.DoubleGlazingPercentageMain = 0
        ' Dwelling-level glazing values start unknown, with U and G at 0.0. The per-window members
        ' in the loop below start the same way.
        REInfo.DoubleGlazingValuesKnown = False
        REInfo.DoubleGlazingUValue = 0.0
        REInfo.DoubleGlazingGValue = 0.0
        REInfo.DoubleGlazingSource = s_NA
        REInfo.DoubleGlazingTypeMain = s_NA
        REInfo.DoubleGlazingInstalledMain = s_NA

        ' Runs for indices 1 through 12. In each pass pSelectedIndex is written before the other
        ' p-prefixed members. If those members act on the selected index, that order must be kept,
        ' or the defaults would land on the wrong entry.
        For i = 1 To 12
            REInfo.pSelectedIndex = i
            ' For the selected entry, location, orientation, glazing source and window type start
            ' at s_NA, area at 0.0 and rooflight False. Counting pSelectedIndex, each pass writes
            ' ten members, so twelve passes make 120 writes.
            REInfo.pWindowLocation = s_NA
            REInfo.pWindowOrientation = s_NA
            ' The per-window Known flag starts False next to U and G values of 0.0. This matches
            ' the dwelling-level trio written just before the loop.
            REInfo.pDoubleGlazingValuesKnown = False
            REInfo.pDoubleGlazingUValue = 0.0
            REInfo.pDoubleGlazingGValue = 0.0
            REInfo.pDoubleGlazingSource = s_NA
            REInfo.pWindowType = s_NA
            REInfo.pWindowArea = 0.0
            ' This is the last write of each pass. After the twelfth pass, pSelectedIndex is left
            ' at 12 in the returned record, because the counter's final step to 13 is never copied
            ' into it.
            REInfo.pRooflight = False
        Next

        ' Draught-stripping percentage, door counts and door U-value all start at zero, and door
        ' insulation evidence starts at s_NA.
        REInfo.PercentDraughtStripped = 0
        ' With the door count and the insulated door count both at 0, the insulated count is never
        ' higher than the door count on a new record.
        REInfo.NoOfDoors = 0
        REInfo.NoOfInsulatedDoors = 0
        REInfo.DoorsUValue = 0.0
        REInfo.DoorsInsulationEvidence = s_NA

        ' Main ground-floor answers start at Nothing. The exposed-floor members start at s_NA and
        ' zero, as they do for each extension floor block below.
        REInfo.GroundFloorType = Nothing
        REInfo.GroundFloorConstruction = Nothing
        REInfo.GroundFloorInsulation = Nothing
        ' As with the main wall, the ground-floor Known flag starts False next to a U-value of
        ' 0.0.
        REInfo.GroundFloorUValueKnown = False
        REInfo.GroundFloorUValue = 0.0
        REInfo.GroundFloorUValueEvidence = Nothing
        REInfo.GroundFloorInsulationThickness = Nothing
        REInfo.GroundFloorInsulationEvidence = Nothing
        ' ExposedFloorLevel takes the integer 0, while the other exposed-floor text members take
        ' s_NA. Every extension floor block below keeps the same split.
        REInfo.ExposedFloorLevel = 0
        REInfo.ExposedFloorType = s_NA
        REInfo.ExposedFloorInsulation = s_NA
        REInfo.ExposedFloorInsulationEvidence = s_NA
        REInfo.ExposedFloorUValueKnown = False
        REInfo.ExposedFloorUValue = 0.0
        REInfo.ExposedFloorUValueEvidence = s_NA

        ' Four extension floor blocks follow, fifteen members each. All start at s_NA, False or
        ' zero, and none starts at Nothing.
        REInfo.GroundFloorTypeExtension = s_NA
        REInfo.GroundFloorConstructionExtension = s_NA
        REInfo.GroundFloorInsulationExtension = s_NA
        REInfo.GroundFloorUValueKnownExtension = False
        REInfo.GroundFloorUValueExtension = 0.0
        REInfo.GroundFloorUValueEvidenceExtension = s_NA
        REInfo.GroundFloorInsulationThicknessExtension = s_NA
        REInfo.GroundFloorInsulationEvidenceExtension = s_NA
        REInfo.ExposedFloorLevelExtension = 0
        REInfo.ExposedFloorTypeExtension = s_NA
        REInfo.ExposedFloorInsulationExtension = s_NA
        REInfo.ExposedFloorInsulationEvidenceExtension = s_NA
        REInfo.ExposedFloorUValueKnownExtension = False
        REInfo.ExposedFloorUValueExtension = 0.0
        REInfo.ExposedFloorUValueEvidenceExtension = s_NA

        ' The second extension floor, same fifteen members with the suffix Extension2.
        REInfo.GroundFloorTypeExtension2 = s_NA
        REInfo.GroundFloorConstructionExtension2 = s_NA
        REInfo.GroundFloorInsulationExtension2 = s_NA
        REInfo.GroundFloorUValueKnownExtension2 = False
        REInfo.GroundFloorUValueExtension2 = 0.0
        REInfo.GroundFloorUValueEvidenceExtension2 = s_NA
        REInfo.GroundFloorInsulationThicknessExtension2 = s_NA
        REInfo.GroundFloorInsulationEvidenceExtension2 = s_NA
        REInfo.ExposedFloorLevelExtension2 = 0
        REInfo.ExposedFloorTypeExtension2 = s_NA
        REInfo.ExposedFloorInsulationExtension2 = s_NA
        REInfo.ExposedFloorInsulationEvidenceExtension2 = s_NA
        REInfo.ExposedFloorUValueKnownExtension2 = False
        REInfo.ExposedFloorUValueExtension2 = 0.0
        REInfo.ExposedFloorUValueEvidenceExtension2 = s_NA

        ' The third extension floor, same layout.
        REInfo.GroundFloorTypeExtension3 = s_NA
        REInfo.GroundFloorConstructionExtension3 = s_NA
        REInfo.GroundFloorInsulationExtension3 = s_NA
        REInfo.GroundFloorUValueKnownExtension3 = False
        REInfo.GroundFloorUValueExtension3 = 0.0
        REInfo.GroundFloorUValueEvidenceExtension3 = s_NA
        REInfo.GroundFloorInsulationThicknessExtension3 = s_NA
        REInfo.GroundFloorInsulationEvidenceExtension3 = s_NA
        REInfo.ExposedFloorLevelExtension3 = 0
        REInfo.ExposedFloorTypeExtension3 = s_NA
        REInfo.ExposedFloorInsulationExtension3 = s_NA
        REInfo.ExposedFloorInsulationEvidenceExtension3 = s_NA
        REInfo.ExposedFloorUValueKnownExtension3 = False
        REInfo.ExposedFloorUValueExtension3 = 0.0
        REInfo.ExposedFloorUValueEvidenceExtension3 = s_NA

        ' The fourth extension floor, the last of the four blocks.
        REInfo.GroundFloorTypeExtension4 = s_NA
        REInfo.GroundFloorConstructionExtension4 = s_NA
        REInfo.GroundFloorInsulationExtension4 = s_NA
        REInfo.GroundFloorUValueKnownExtension4 = False
        REInfo.GroundFloorUValueExtension4 = 0.0
        REInfo.GroundFloorUValueEvidenceExtension4 = s_NA
        REInfo.GroundFloorInsulationThicknessExtension4 = s_NA
        REInfo.GroundFloorInsulationEvidenceExtension4 = s_NA
        REInfo.ExposedFloorLevelExtension4 = 0
        REInfo.ExposedFloorTypeExtension4 = s_NA
        REInfo.ExposedFloorInsulationExtension4 = s_NA
        REInfo.ExposedFloorInsulationEvidenceExtension4 = s_NA
        REInfo.ExposedFloorUValueKnownExtension4 = False
        REInfo.ExposedFloorUValueExtension4 = 0.0
        REInfo.ExposedFloorUValueEvidenceExtension4 = s_NA

        ' Main roof answers start at Nothing, and each extension roof block below starts at s_NA
        ' with its flags False.
        REInfo.RoofConstructionMain = Nothing
        ' RoofAccessMain and RoofInsulationExtraMain are flags and start False, while the other
        ' main roof answers start at Nothing.
        REInfo.RoofAccessMain = False
        REInfo.RoofInsulationTypeMain = Nothing
        REInfo.RoofUValueKnownMain = False
        REInfo.RoofUValueMain = 0.0
        REInfo.RoofUValueEvidenceMain = Nothing
        REInfo.RoofInsulationThicknessMain = Nothing
        REInfo.RoofInsulationExtraMain = False
        REInfo.RoofInsulationEvidenceMain = Nothing

        ' Four extension roof blocks follow, nine members each, 36 in all. Text members start at
        ' s_NA, flags at False and the U-value at 0.0.
        REInfo.RoofConstructionExtension = s_NA
        REInfo.RoofAccessExtension = False
        REInfo.RoofInsulationTypeExtension = s_NA
        REInfo.RoofUValueKnownExtension = False
        REInfo.RoofUValueExtension = 0.0
        REInfo.RoofUValueEvidenceExtension = s_NA
        REInfo.RoofInsulationThicknessExtension = s_NA
        REInfo.RoofInsulationExtraExtension = False
        REInfo.RoofInsulationEvidenceExtension = s_NA

        REInfo.RoofConstructionExtension2 = s_NA
        REInfo.RoofAccessExtension2 = False
        REInfo.RoofInsulationTypeExtension2 = s_NA
        REInfo.RoofUValueKnownExtension2 = False
        REInfo.RoofUValueExtension2 = 0.0
        REInfo.RoofUValueEvidenceExtension2 = s_NA
        REInfo.RoofInsulationThicknessExtension2 = s_NA
        REInfo.RoofInsulationExtraExtension2 = False
        REInfo.RoofInsulationEvidenceExtension2 = s_NA

        REInfo.RoofConstructionExtension3 = s_NA
        REInfo.RoofAccessExtension3 = False
        REInfo.RoofInsulationTypeExtension3 = s_NA
        REInfo.RoofUValueKnownExtension3 = False
        REInfo.RoofUValueExtension3 = 0.0
        REInfo.RoofUValueEvidenceExtension3 = s_NA
        REInfo.RoofInsulationThicknessExtension3 = s_NA
        REInfo.RoofInsulationExtraExtension3 = False
        REInfo.RoofInsulationEvidenceExtension3 = s_NA

        REInfo.RoofConstructionExtension4 = s_NA
        REInfo.RoofAccessExtension4 = False
        REInfo.RoofInsulationTypeExtension4 = s_NA
        REInfo.RoofUValueKnownExtension4 = False
        REInfo.RoofUValueExtension4 = 0.0
        REInfo.RoofUValueEvidenceExtension4 = s_NA
        REInfo.RoofInsulationThicknessExtension4 = s_NA
        REInfo.RoofInsulationExtraExtension4 = False
        REInfo.RoofInsulationEvidenceExtension4 = s_NA

        ' Unlike other extension blocks, rooms-in-roof insulation type, thickness and evidence
        ' start at Nothing for the main building and for every extension. Only the wall insulation
        ' thickness and the U-value evidence use s_NA here.
        REInfo.RoomsInRoofInsulationTypeMain = Nothing
        REInfo.RoomsInRoofInsulationThicknessMain = Nothing
        REInfo.RoomsInRoofWallInsulationThicknessMain = s_NA
        REInfo.RoomsInRoofInsulationEvidenceMain = Nothing
        ' The main rooms-in-roof floor area is named RoofFloorArea with no Main suffix. The
        ' extension areas use RoofFloorAreaExtension plus a number, so search for both forms when
        ' changing these.
        REInfo.RoofFloorArea = 0.0
        REInfo.RoomsInRoofConnectedMain = False
        ' Connected and Known start False for the main building, and the U-value evidence after
        ' them starts at s_NA.
        REInfo.RoomsInRoofKnownMain = False
        REInfo.RoomsInRoofUValueEvidenceMain = s_NA
        ' Each surface type, ceiling, slope, stud and gable, has two areas and two U-values, all
        ' 0.0. That is sixteen numeric members per building part, and eighty across the main
        ' building and four extensions.
        REInfo.RoomsInRoofCeilingArea1Main = 0.0
        REInfo.RoomsInRoofCeilingArea2Main = 0.0
        REInfo.RoomsInRoofSlopeArea1Main = 0.0
        REInfo.RoomsInRoofSlopeArea2Main = 0.0
        REInfo.RoomsInRoofStudArea1Main = 0.0
        REInfo.RoomsInRoofStudArea2Main = 0.0
        REInfo.RoomsInRoofGableArea1Main = 0.0
        REInfo.RoomsInRoofGableArea2Main = 0.0
        ' The U-values are numbered the same way as the areas above, 1 and 2 for each surface
        ' type.
        REInfo.RoomsInRoofCeilingUValue1Main = 0.0
        REInfo.RoomsInRoofCeilingUValue2Main = 0.0
        REInfo.RoomsInRoofSlopeUValue1Main = 0.0
        REInfo.RoomsInRoofSlopeUValue2Main = 0.0
        REInfo.RoomsInRoofStudUValue1Main = 0.0
        REInfo.RoomsInRoofStudUValue2Main = 0.0
        REInfo.RoomsInRoofGableUValue1Main = 0.0
        REInfo.RoomsInRoofGableUValue2Main = 0.0

        ' The first extension follows the main layout with the suffix Extension. Its U-value
        ' evidence is written right after the Known flag, as in the main block.
        REInfo.RoomsInRoofInsulationTypeExtension = Nothing
        REInfo.RoomsInRoofInsulationThicknessExtension = Nothing
        REInfo.RoomsInRoofWallInsulationThicknessExtension = s_NA
        REInfo.RoomsInRoofInsulationEvidenceExtension = Nothing
        REInfo.RoofFloorAreaExtension = 0.0
        REInfo.RoomsInRoofConnectedExtension = False
        REInfo.RoomsInRoofKnownExtension = False
        REInfo.RoomsInRoofUValueEvidenceExtension = s_NA
        REInfo.RoomsInRoofCeilingArea1Extension = 0.0
        REInfo.RoomsInRoofCeilingArea2Extension = 0.0
        REInfo.RoomsInRoofSlopeArea1Extension = 0.0
        REInfo.RoomsInRoofSlopeArea2Extension = 0.0
        REInfo.RoomsInRoofStudArea1Extension = 0.0
        REInfo.RoomsInRoofStudArea2Extension = 0.0
        REInfo.RoomsInRoofGableArea1Extension = 0.0
        REInfo.RoomsInRoofGableArea2Extension = 0.0
        REInfo.RoomsInRoofCeilingUValue1Extension = 0.0
        REInfo.RoomsInRoofCeilingUValue2Extension = 0.0
        REInfo.RoomsInRoofSlopeUValue1Extension = 0.0
        REInfo.RoomsInRoofSlopeUValue2Extension = 0.0
        REInfo.RoomsInRoofStudUValue1Extension = 0.0
        REInfo.RoomsInRoofStudUValue2Extension = 0.0
        REInfo.RoomsInRoofGableUValue1Extension = 0.0
        REInfo.RoomsInRoofGableUValue2Extension = 0.0

        REInfo.RoomsInRoofInsulationTypeExtension2 = Nothing
        REInfo.RoomsInRoofInsulationThicknessExtension2 = Nothing
        REInfo.RoomsInRoofWallInsulationThicknessExtension2 = s_NA
        REInfo.RoomsInRoofInsulationEvidenceExtension2 = Nothing
        REInfo.RoofFloorAreaExtension2 = 0.0
        REInfo.RoomsInRoofConnectedExtension2 = False
        REInfo.RoomsInRoofKnownExtension2 = False
        ' RoomsInRoofUValueEvidenceExtension2 is written here and again at the end of this block,
        ' both times with s_NA. The later write is the one that stands.
        REInfo.RoomsInRoofUValueEvidenceExtension2 = s_NA
        REInfo.RoomsInRoofCeilingArea1Extension2 = 0.0
        REInfo.RoomsInRoofCeilingArea2Extension2 = 0.0
        REInfo.RoomsInRoofSlopeArea1Extension2 = 0.0
        REInfo.RoomsInRoofSlopeArea2Extension2 = 0.0
        REInfo.RoomsInRoofStudArea1Extension2 = 0.0
        REInfo.RoomsInRoofStudArea2Extension2 = 0.0
        REInfo.RoomsInRoofGableArea1Extension2 = 0.0
        REInfo.RoomsInRoofGableArea2Extension2 = 0.0
        REInfo.RoomsInRoofCeilingUValue1Extension2 = 0.0
        REInfo.RoomsInRoofCeilingUValue2Extension2 = 0.0
        REInfo.RoomsInRoofSlopeUValue1Extension2 = 0.0
        REInfo.RoomsInRoofSlopeUValue2Extension2 = 0.0
        REInfo.RoomsInRoofStudUValue1Extension2 = 0.0
        REInfo.RoomsInRoofStudUValue2Extension2 = 0.0
        REInfo.RoomsInRoofGableUValue1Extension2 = 0.0
        REInfo.RoomsInRoofGableUValue2Extension2 = 0.0
        ' This writes again the member already set to s_NA earlier in this block, with the same
        ' value. A changed default must go on both lines, or this later one overrides it.
        REInfo.RoomsInRoofUValueEvidenceExtension2 = s_NA

        REInfo.RoomsInRoofInsulationTypeExtension3 = Nothing
        REInfo.RoomsInRoofInsulationThicknessExtension3 = Nothing
        REInfo.RoomsInRoofWallInsulationThicknessExtension3 = s_NA
        REInfo.RoomsInRoofInsulationEvidenceExtension3 = Nothing
        REInfo.RoofFloorAreaExtension3 = 0.0
        REInfo.RoomsInRoofConnectedExtension3 = False
        REInfo.RoomsInRoofKnownExtension3 = False
        ' In this block the U-value evidence is not set next to the Known flag as in the others.
        ' It is written once, at the end of the block.
        REInfo.RoomsInRoofCeilingArea1Extension3 = 0.0
        REInfo.RoomsInRoofCeilingArea2Extension3 = 0.0
        REInfo.RoomsInRoofSlopeArea1Extension3 = 0.0
        REInfo.RoomsInRoofSlopeArea2Extension3 = 0.0
        REInfo.RoomsInRoofStudArea1Extension3 = 0.0
        REInfo.RoomsInRoofStudArea2Extension3 = 0.0
        REInfo.RoomsInRoofGableArea1Extension3 = 0.0
        REInfo.RoomsInRoofGableArea2Extension3 = 0.0
        REInfo.RoomsInRoofCeilingUValue1Extension3 = 0.0
        REInfo.RoomsInRoofCeilingUValue2Extension3 = 0.0
        REInfo.RoomsInRoofSlopeUValue1Extension3 = 0.0
        REInfo.RoomsInRoofSlopeUValue2Extension3 = 0.0
        REInfo.RoomsInRoofStudUValue1Extension3 = 0.0
        REInfo.RoomsInRoofStudUValue2Extension3 = 0.0
        REInfo.RoomsInRoofGableUValue1Extension3 = 0.0
        REInfo.RoomsInRoofGableUValue2Extension3 = 0.0
        REInfo.RoomsInRoofUValueEvidenceExtension3 = s_NA

        REInfo.RoomsInRoofInsulationTypeExtension4 = Nothing
        REInfo.RoomsInRoofInsulationThicknessExtension4 = Nothing
        REInfo.RoomsInRoofWallInsulationThicknessExtension4 = s_NA
        REInfo.RoomsInRoofInsulationEvidenceExtension4 = Nothing
        REInfo.RoofFloorAreaExtension4 = 0.0
        REInfo.RoomsInRoofConnectedExtension4 = False
        REInfo.RoomsInRoofKnownExtension4 = False
        ' The fourth extension puts its U-value evidence back beside the Known flag, as in the
        ' main block and the first extension.
        REInfo.RoomsInRoofUValueEvidenceExtension4 = s_NA
        REInfo.RoomsInRoofCeilingArea1Extension4 = 0.0
        REInfo.RoomsInRoofCeilingArea2Extension4 = 0.0
        REInfo.RoomsInRoofSlopeArea1Extension4 = 0.0
        REInfo.RoomsInRoofSlopeArea2Extension4 = 0.0
        REInfo.RoomsInRoofStudArea1Extension4 = 0.0
        REInfo.RoomsInRoofStudArea2Extension4 = 0.0
        REInfo.RoomsInRoofGableArea1Extension4 = 0.0
        REInfo.RoomsInRoofGableArea2Extension4 = 0.0
        REInfo.RoomsInRoofCeilingUValue1Extension4 = 0.0
        REInfo.RoomsInRoofCeilingUValue2Extension4 = 0.0
        REInfo.RoomsInRoofSlopeUValue1Extension4 = 0.0
        REInfo.RoomsInRoofSlopeUValue2Extension4 = 0.0
        REInfo.RoomsInRoofStudUValue1Extension4 = 0.0
        REInfo.RoomsInRoofStudUValue2Extension4 = 0.0
        REInfo.RoomsInRoofGableUValue1Extension4 = 0.0
        REInfo.RoomsInRoofGableUValue2Extension4 = 0.0

        ' Every floor area, height and perimeter starts at 0.0, from ground to seventh floor, for
        ' the main building and each of the four extensions. DimensionType starts as the literal
        ' "Internal".
        REInfo.DimensionType = "Internal"
        ' Eight levels, ground through seventh, each with area, height and perimeter, give 24
        ' members per building part. Across the main building and four extensions that is 120
        ' members.
        REInfo.GroundFloorArea = 0.0
        REInfo.GroundFloorHeight = 0.0
        REInfo.GroundFloorPerimeter = 0.0
        REInfo.FirstFloorArea = 0.0
        REInfo.FirstFloorHeight = 0.0
        REInfo.FirstFloorPerimeter = 0.0
        REInfo.SecondFloorArea = 0.0
        REInfo.SecondFloorHeight = 0.0
        REInfo.SecondFloorPerimeter = 0.0
        REInfo.ThirdFloorArea = 0.0
        REInfo.ThirdFloorHeight = 0.0
        REInfo.ThirdFloorPerimeter = 0.0
        REInfo.FourthFloorArea = 0.0
        REInfo.FourthFloorHeight = 0.0
        REInfo.FourthFloorPerimeter = 0.0
        REInfo.FifthFloorArea = 0.0
        REInfo.FifthFloorHeight = 0.0
        REInfo.FifthFloorPerimeter = 0.0
        REInfo.SixthFloorArea = 0.0
        REInfo.SixthFloorHeight = 0.0
        REInfo.SixthFloorPerimeter = 0.0
        REInfo.SeventhFloorArea = 0.0
        REInfo.SeventhFloorHeight = 0.0
        REInfo.SeventhFloorPerimeter = 0.0

        ' The first extension repeats the 24 floor members with the suffix Extension.
        REInfo.GroundFloorAreaExtension = 0.0
        REInfo.GroundFloorHeightExtension = 0.0
        REInfo.GroundFloorPerimeterExtension = 0.0
        REInfo.FirstFloorAreaExtension = 0.0
        REInfo.FirstFloorHeightExtension = 0.0
        REInfo.FirstFloorPerimeterExtension = 0.0
        REInfo.SecondFloorAreaExtension = 0.0
        REInfo.SecondFloorHeightExtension = 0.0
        REInfo.SecondFloorPerimeterExtension = 0.0
        REInfo.ThirdFloorAreaExtension = 0.0
        REInfo.ThirdFloorHeightExtension = 0.0
        REInfo.ThirdFloorPerimeterExtension = 0.0
        REInfo.FourthFloorAreaExtension = 0.0
        REInfo.FourthFloorHeightExtension = 0.0
        REInfo.FourthFloorPerimeterExtension = 0.0
        REInfo.FifthFloorAreaExtension = 0.0
        REInfo.FifthFloorHeightExtension = 0.0
        REInfo.FifthFloorPerimeterExtension = 0.0
        REInfo.SixthFloorAreaExtension = 0.0
        REInfo.SixthFloorHeightExtension = 0.0
        REInfo.SixthFloorPerimeterExtension = 0.0
        REInfo.SeventhFloorAreaExtension = 0.0
        REInfo.SeventhFloorHeightExtension = 0.0
        REInfo.SeventhFloorPerimeterExtension = 0.0

        ' The second extension floor dimensions, same 24 members.
        REInfo.GroundFloorAreaExtension2 = 0.0
        REInfo.GroundFloorHeightExtension2 = 0.0
        REInfo.GroundFloorPerimeterExtension2 = 0.0
        REInfo.FirstFloorAreaExtension2 = 0.0
        REInfo.FirstFloorHeightExtension2 = 0.0
        REInfo.FirstFloorPerimeterExtension2 = 0.0
        REInfo.SecondFloorAreaExtension2 = 0.0
        REInfo.SecondFloorHeightExtension2 = 0.0
        REInfo.SecondFloorPerimeterExtension2 = 0.0
        REInfo.ThirdFloorAreaExtension2 = 0.0
        REInfo.ThirdFloorHeightExtension2 = 0.0
        REInfo.ThirdFloorPerimeterExtension2 = 0.0
        REInfo.FourthFloorAreaExtension2 = 0.0
        REInfo.FourthFloorHeightExtension2 = 0.0
        REInfo.FourthFloorPerimeterExtension2 = 0.0
        REInfo.FifthFloorAreaExtension2 = 0.0
        REInfo.FifthFloorHeightExtension2 = 0.0
        REInfo.FifthFloorPerimeterExtension2 = 0.0
        REInfo.SixthFloorAreaExtension2 = 0.0
        REInfo.SixthFloorHeightExtension2 = 0.0
        REInfo.SixthFloorPerimeterExtension2 = 0.0
        REInfo.SeventhFloorAreaExtension2 = 0.0
        REInfo.SeventhFloorHeightExtension2 = 0.0
        REInfo.SeventhFloorPerimeterExtension2 = 0.0

        ' The third extension floor dimensions, same 24 members.
        REInfo.GroundFloorAreaExtension3 = 0.0
        REInfo.GroundFloorHeightExtension3 = 0.0
        REInfo.GroundFloorPerimeterExtension3 = 0.0
        REInfo.FirstFloorAreaExtension3 = 0.0
        REInfo.FirstFloorHeightExtension3 = 0.0
        REInfo.FirstFloorPerimeterExtension3 = 0.0
        REInfo.SecondFloorAreaExtension3 = 0.0
        REInfo.SecondFloorHeightExtension3 = 0.0
        REInfo.SecondFloorPerimeterExtension3 = 0.0
        REInfo.ThirdFloorAreaExtension3 = 0.0
        REInfo.ThirdFloorHeightExtension3 = 0.0
        REInfo.ThirdFloorPerimeterExtension3 = 0.0
        REInfo.FourthFloorAreaExtension3 = 0.0
        REInfo.FourthFloorHeightExtension3 = 0.0
        REInfo.FourthFloorPerimeterExtension3 = 0.0
        REInfo.FifthFloorAreaExtension3 = 0.0
        REInfo.FifthFloorHeightExtension3 = 0.0
        REInfo.FifthFloorPerimeterExtension3 = 0.0
        REInfo.SixthFloorAreaExtension3 = 0.0
        REInfo.SixthFloorHeightExtension3 = 0.0
        REInfo.SixthFloorPerimeterExtension3 = 0.0
        REInfo.SeventhFloorAreaExtension3 = 0.0
        REInfo.SeventhFloorHeightExtension3 = 0.0
        REInfo.SeventhFloorPerimeterExtension3 = 0.0

        ' The fourth extension floor dimensions. The eighth floor level, seventh, is the last in
        ' every block.
        REInfo.GroundFloorAreaExtension4 = 0.0
        REInfo.GroundFloorHeightExtension4 = 0.0
        REInfo.GroundFloorPerimeterExtension4 = 0.0
        REInfo.FirstFloorAreaExtension4 = 0.0
        REInfo.FirstFloorHeightExtension4 = 0.0
        REInfo.FirstFloorPerimeterExtension4 = 0.0
        REInfo.SecondFloorAreaExtension4 = 0.0
        REInfo.SecondFloorHeightExtension4 = 0.0
        REInfo.SecondFloorPerimeterExtension4 = 0.0
        REInfo.ThirdFloorAreaExtension4 = 0.0
        REInfo.ThirdFloorHeightExtension4 = 0.0
        REInfo.ThirdFloorPerimeterExtension4 = 0.0
        REInfo.FourthFloorAreaExtension4 = 0.0
        REInfo.FourthFloorHeightExtension4 = 0.0
        REInfo.FourthFloorPerimeterExtension4 = 0.0
        REInfo.FifthFloorAreaExtension4 = 0.0
        REInfo.FifthFloorHeightExtension4 = 0.0
        REInfo.FifthFloorPerimeterExtension4 = 0.0
        REInfo.SixthFloorAreaExtension4 = 0.0
        REInfo.SixthFloorHeightExtension4 = 0.0
        REInfo.SixthFloorPerimeterExtension4 = 0.0
        REInfo.SeventhFloorAreaExtension4 = 0.0
        REInfo.SeventhFloorHeightExtension4 = 0.0
        REInfo.SeventhFloorPerimeterExtension4 = 0.0

        ' These conservatory members sit apart from ConservatoryType, which is set to Nothing near
        ' the top of the method.
        REInfo.ConservatoryArea = 0.0
        ' CStr(0) supplies the text "0", whereas conservatory area and perimeter are given the
        ' number 0.0.
        REInfo.ConservatoryHeight = CStr(0)
        REInfo.ConservatoryPerimeter = 0.0
        ' Conservatory double glazing starts False.
        REInfo.ConservatoryDoubleGlazed = False

        ' Block members start at s_NA or zero.
        REInfo.BlockCorridorType = s_NA
        REInfo.BlockWallLength = 0.0
        ' BlockFloorLevel and BlockNoOfStoreys take the integer 0, unlike NoOfStoreys for the main
        ' building, which starts at 1.
        REInfo.BlockFloorLevel = 0
        REInfo.BlockNoOfStoreys = 0
        REInfo.BlockFloorType = s_NA

        ' First main heating system answers start at Nothing, and boiler efficiency starts at 0.0.
        REInfo.PrimaryHeatingType1 = Nothing
        ' The four numbered heating types are split by the boiler members. Types 1 and 2 come
        ' before the boiler fields, and types 3 and 4 come after.
        REInfo.PrimaryHeatingType2 = Nothing
        REInfo.BoilerSelect = Nothing
        REInfo.BoilerManufacturer = Nothing
        REInfo.BoilerModel = Nothing
        REInfo.BoilerVersion = Nothing
        ' BoilerEfficiency is set to 0.0 here and again later among the heating codes. The later
        ' write is what the returned record holds, so both lines must agree.
        REInfo.BoilerEfficiency = 0.0
        REInfo.PrimaryHeatingType3 = Nothing
        REInfo.PrimaryHeatingType4 = Nothing
        REInfo.PrimaryHeatingControlType = Nothing
        REInfo.PrimaryHeatingEmitterType = Nothing
        ' MeterType is written only in this first-system block. The second-system block below has
        ' no meter member.
        REInfo.MeterType = Nothing
        REInfo.FlueType = Nothing
        REInfo.FanAssistedPresent = False

        ' Mains gas availability starts False and stands apart from both heating blocks.
        REInfo.MainsGasAvailable = False

        ' Each flue gas heat recovery block starts not present, with code 0. Its product and PV
        ' text members start at s_NA and its PV power at 0.0. The second block below mirrors this
        ' one.
        REInfo.FGHRSPresent1 = False
        ' The FGHRS code takes the integer 0, while the product name fields take s_NA.
        REInfo.FGHRSCode1 = 0
        REInfo.FGHRSManufacturer1 = s_NA
        REInfo.FGHRSModel1 = s_NA
        REInfo.FGHRSVersion1 = s_NA
        ' The close-coupled store and PV flags both start False.
        REInfo.FGHRSCloseCoupledStore1 = False
        REInfo.FGHRSPVPresent1 = False
        REInfo.FGHRSPVPower1 = 0.0
        REInfo.FGHRSPVAngle1 = s_NA
        REInfo.FGHRSPVOrientation1 = s_NA
        REInfo.FGHRSPVShading1 = s_NA

        ' The second main heating system starts as the literal "None" rather than Nothing. The
        ' first system starts at Nothing, so the two cannot be told apart the same way when read
        ' back.
        REInfo.PrimaryHeatingType1_2 = "None"
        REInfo.PrimaryHeatingType2_2 = Nothing
        REInfo.BoilerSelect_2 = Nothing
        REInfo.BoilerManufacturer_2 = Nothing
        REInfo.BoilerModel_2 = Nothing
        REInfo.BoilerVersion_2 = Nothing
        ' BoilerEfficiency_2 is also written again later among the second-system codes, with the
        ' same 0.0, and that later write stands.
        REInfo.BoilerEfficiency_2 = 0.0
        REInfo.PrimaryHeatingType3_2 = Nothing
        REInfo.PrimaryHeatingType4_2 = Nothing
        REInfo.PrimaryHeatingControlType_2 = Nothing
        REInfo.PrimaryHeatingEmitterType_2 = Nothing
        REInfo.FlueType_2 = Nothing
        REInfo.FanAssistedPresent_2 = False
        ' BoilerDHWOnly_2 and BoilerFraction_2 appear only for the second system. The first-system
        ' block has no such pair.
        REInfo.BoilerDHWOnly_2 = False
        REInfo.BoilerFraction_2 = 0.0

        ' Second flue gas heat recovery block, set up the same way as the first.
        REInfo.HeatingSeparate = False
        ' HeatingSeparate, written just above, is a single flag and not part of this block. The
        ' block itself is eleven members, matching the first FGHRS block.
        REInfo.FGHRSPresent2 = False
        REInfo.FGHRSCode2 = 0
        REInfo.FGHRSManufacturer2 = s_NA
        REInfo.FGHRSModel2 = s_NA
        REInfo.FGHRSVersion2 = s_NA
        REInfo.FGHRSCloseCoupledStore2 = False
        REInfo.FGHRSPVPresent2 = False
        REInfo.FGHRSPVPower2 = 0.0
        REInfo.FGHRSPVAngle2 = s_NA
        REInfo.FGHRSPVOrientation2 = s_NA
        REInfo.FGHRSPVShading2 = s_NA

        ' CHP fraction and efficiencies start at 0.0, and the fuel starts at Nothing.
        REInfo.CHPFuel = Nothing
        REInfo.CHPfraction = 0.0
        REInfo.CHPElectricalEfficiency = 0.0
        REInfo.CHPHeatEfficiency = 0.0
        ' MainsDistributionType starts at s_NA, whereas DHWOnlyMainsDistributionType in the water
        ' block starts at Nothing.
        REInfo.MainsDistributionType = s_NA

        ' Both secondary heating types start at Nothing.
        REInfo.SecondaryHeatingType1 = Nothing
        REInfo.SecondaryHeatingType2 = Nothing

        ' Water heating answers start at Nothing. Flags start False, and numeric members start at
        ' zero.
        REInfo.WaterHeatingType = Nothing
        REInfo.ElectricImmersionSeparateCylinder = False
        REInfo.ElectricImmersionOffPeak = False
        ' CylinderSize starts at Nothing, while OtherCylinderSize takes the integer 0.
        REInfo.CylinderSize = Nothing
        REInfo.OtherCylinderSize = 0
        REInfo.CylinderInsulationType = Nothing
        REInfo.CylinderInsulationThickness = Nothing
        REInfo.CylinderStatPresent = False
        ' The DHW-only source, fuel, charging and distribution members start at Nothing. Its
        ' efficiencies and fraction start at 0.0, and its two codes at 0.
        REInfo.DHWOnlySource = Nothing
        REInfo.DHWOnlyFuel = Nothing
        REInfo.DHWOnlyHeatEfficiency = 0.0
        REInfo.DHWOnlyFraction = 0.0
        REInfo.DHWOnlyElectricalEfficiency = 0.0
        REInfo.DHWOnlyHeatingCode = 0
        REInfo.DHWOnlyFuelCode = 0
        REInfo.DHWOnlyCharging = Nothing
        REInfo.DHWOnlyMainsDistributionType = Nothing

        ' Both waste water heat recovery blocks start not present, with code 0, zero shower counts
        ' and s_NA text members.
        REInfo.WWHRSRooms = 0
        ' These three room counts sit outside the two numbered WWHRS blocks and are shared by
        ' neither block's suffix.
        REInfo.WWHRSRooms2 = 0
        REInfo.WWHRSRooms3 = 0
        REInfo.WWHRSPresent1 = False
        REInfo.WWHRSCode1 = 0
        REInfo.WWHRSManufacturer1 = s_NA
        REInfo.WWHRSModel1 = s_NA
        REInfo.WWHRSVersion1 = s_NA
        REInfo.WWHRSShowersBath1 = 0
        REInfo.WWHRSShowersNoBath1 = 0
        REInfo.WWHRSPresent2 = False
        REInfo.WWHRSCode2 = 0
        REInfo.WWHRSManufacturer2 = s_NA
        REInfo.WWHRSModel2 = s_NA
        REInfo.WWHRSVersion2 = s_NA
        REInfo.WWHRSShowersBath2 = 0
        REInfo.WWHRSShowersNoBath2 = 0

        ' Solar water heating starts absent and unknown, with its text members at s_NA and numeric
        ' members at zero.
        REInfo.SolarHeatingPresent = False
        REInfo.SolarHeatingKnown = False
        REInfo.SolarHeatingEvidence1 = s_NA
        REInfo.SolarHeatingEvidence2 = s_NA
        REInfo.SolarHeatingCollectorSource = s_NA
        REInfo.SolarHeatingCollectorType = s_NA
        REInfo.SolarHeatingCollectorAngle = s_NA
        REInfo.SolarHeatingCollectorOrientation = s_NA
        REInfo.SolarHeatingShading = s_NA
        REInfo.SolarHeatingArea = 0.0
        REInfo.SolarHeatingZLCEfficiency = 0.0
        REInfo.SolarHeatingAreaCollectorHeatLoss = 0.0
        ' The storage Known and Combined flags start False, and the storage volume starts at 0.0.
        REInfo.SolarHeatingStorageKnown = False
        REInfo.SolarHeatingStorageCombined = False
        REInfo.SolarHeatingStorageVolume = 0.0
        REInfo.SolarHeatingPumpType = s_NA
        ' Photovoltaics start absent, and all three arrays start with zero power and s_NA
        ' orientation, angle and shading.
        REInfo.PVPresent = False
        REInfo.PVKnown = False
        REInfo.PVEvidence = s_NA
        ' PVPercentage takes the integer 0, while each array power takes 0.0. The first array has
        ' no suffix, and the others use 2 and 3.
        REInfo.PVPercentage = 0
        REInfo.PVPower = 0.0
        REInfo.PVOrientation = s_NA
        REInfo.PVAngle = s_NA
        REInfo.PVShading = s_NA
        REInfo.PVPower2 = 0.0
        REInfo.PVOrientation2 = s_NA
        REInfo.PVAngle2 = s_NA
        REInfo.PVShading2 = s_NA
        REInfo.PVPower3 = 0.0
        REInfo.PVOrientation3 = s_NA
        REInfo.PVAngle3 = s_NA
        REInfo.PVShading3 = s_NA
        ' Wind turbines start absent, with zero turbines and zero size.
        REInfo.WTPresent = False
        REInfo.WTKnown = False
        REInfo.WTEvidence = s_NA
        REInfo.WTNoOfTurbines = 0
        REInfo.WTRotorDiameter = 0.0
        REInfo.WTTurbineHeight = 0.0
        ' The three CW flags start False, alongside the wind turbine members but under a different
        ' prefix.
        REInfo.CWAccessIssues = False
        REInfo.CWNarrowCavity = False
        REInfo.CWHighExposure = False

        ' All heating and fuel codes start at 0, for both the first and second main systems.
        REInfo.HeatingCodePrimary = 0
        REInfo.FuelCodePrimary = 0
        REInfo.HeatingCodeControls = 0
        REInfo.HeatingCodeSecondary = 0
        REInfo.FuelCodeSecondary = 0
        REInfo.HeatingCodeWater = 0
        REInfo.FuelCodeWater = 0
        ' WaterHeatingFuel starts at Nothing, though it sits among codes that all start at 0.
        REInfo.WaterHeatingFuel = Nothing
        REInfo.HeatingCodePrimary_2 = 0
        REInfo.FuelCodePrimary_2 = 0
        REInfo.HeatingCodeControls_2 = 0
        ' BoilerDatabaseVersion starts at s_NA and BoilerDatabaseDate at Nothing, the same split
        ' used for EDVersion and EDDate near the end.
        REInfo.BoilerDatabaseVersion = s_NA
        REInfo.BoilerDatabaseDate = Nothing
        REInfo.BoilerCode = 0
        ' This is the second write of BoilerEfficiency, again 0.0. It is the value the returned
        ' record keeps.
        REInfo.BoilerEfficiency = 0.0
        REInfo.PrimaryHeatingGroup = 0
        REInfo.AutoFanAssisted = False
        REInfo.NoOfWarmAir = 0
        REInfo.CondensingBoiler = False
        ' The second system gets the same six members as the first: code, efficiency, group, fan
        ' flag, warm-air count and condensing flag.
        REInfo.BoilerCode_2 = 0
        ' This is the second write of BoilerEfficiency_2, and it is the value that stands.
        REInfo.BoilerEfficiency_2 = 0.0
        REInfo.PrimaryHeatingGroup_2 = 0
        REInfo.AutoFanAssisted_2 = False
        REInfo.NoOfWarmAir_2 = 0
        REInfo.CondensingBoiler_2 = False

        ' Underscore-prefixed members for the first system start at s_NA, 0.0 or False. The _2
        ' block below does the same for the second system.
        REInfo._StoreType = s_NA
        ' Store volume and store insulation thickness take 0.0, unlike
        ' CylinderInsulationThickness, which starts at Nothing.
        REInfo._StoreVolume = 0.0
        REInfo._StoreInsulationType = s_NA
        REInfo._StoreInsulationThickness = 0.0
        REInfo._LastYearOfManufacture = s_NA
        REInfo._MainType = s_NA
        ' The three combi flags start False together.
        REInfo._AutoCombi = False
        REInfo._StorageCombi = False
        REInfo._Combi = False
        REInfo._FlueType = s_NA
        REInfo._FanAssisted = False
        REInfo._ServiceProvision = s_NA
        REInfo._HWVessel = s_NA

        ' The second system's set has the same thirteen members as the first, each with the _2
        ' suffix and the same starting value.
        REInfo._StoreType_2 = s_NA
        REInfo._StoreVolume_2 = 0.0
        REInfo._StoreInsulationType_2 = s_NA
        REInfo._StoreInsulationThickness_2 = 0.0
        REInfo._LastYearOfManufacture_2 = s_NA
        REInfo._MainType_2 = s_NA
        REInfo._AutoCombi_2 = False
        REInfo._StorageCombi_2 = False
        REInfo._Combi_2 = False
        REInfo._FlueType_2 = s_NA
        REInfo._FanAssisted_2 = False
        REInfo._ServiceProvision_2 = s_NA
        REInfo._HWVessel_2 = s_NA

        ' EDVersion starts at s_NA and EDDate at Nothing. The boiler energy members start at 0.0,
        ' and the illustrative flags start False.
        REInfo.EDVersion = s_NA
        REInfo.EDDate = Nothing
        ' Case and water boiler members come in one pair per system, all 0.0.
        REInfo._BoilerECase = 0.0
        REInfo._BoilerEWater = 0.0
        REInfo._BoilerECase_2 = 0.0
        REInfo._BoilerEWater_2 = 0.0
        ' The four illustrative flags start False, one for each numbered FGHRS and WWHRS block.
        REInfo._FGHRSIllustrative1 = False
        REInfo._FGHRSIllustrative2 = False
        REInfo._WWHRSIllustrative1 = False
        REInfo._WWHRSIllustrative2 = False

        ' Returns the freshly built record for the caller to fill in.
        Return REInfo
    End Function
#End Region

End Class
