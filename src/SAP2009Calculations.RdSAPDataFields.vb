' Defines RdSAP2009Data, a serializable Structure nested in SAP2009Calculations. Its fields are
' named for calculated results (ratings, bands, emissions, energy, cost) and for dwelling inputs
' such as walls, windows, floors, roofs, heating, hot water and renewables. It holds data only, so
' a new instance has every String and Object field at Nothing, every number at zero and every
' Boolean False. Repeated elements are flattened into suffixed field families rather than arrays,
' so code that visits them must name each field. Being a value type, assignment and ByVal passing
' copy the whole record. Option Compare Text makes string comparisons in this file
' case-insensitive.
Option Compare Text

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    <Serializable()>
    Partial Public Structure RdSAP2009Data
        ''' <summary>
        ''' The identifier fields are Long (64-bit). Copying one into an Integer variable raises an
        ''' OverflowException under Visual Basic's default integer checks once the value passes
        ''' 2,147,483,647. Zero is also what a fresh instance holds, so a zero code cannot be told
        ''' apart from an unset one.
        ''' </summary>
        Public PropertyCode As Long
        Public EnergyCode As Long
        ''' <summary>
        ''' Results come as value and rating pairs that are set independently. Nothing in the
        ''' structure recalculates a rating when its value changes, so whoever writes one must also
        ''' write the other.
        ''' </summary>
        Public TERValue As Double
        Public TERRating As Double
        Public DERValue As Double
        Public DERrating As Double
        Public EIValue As Double
        ''' <summary>
        ''' EIRating and SAPrating are Integer while their values are Double. An implicit or CInt
        ''' conversion rounds half to even, so 72.5 becomes 72 and 73.5 becomes 74.
        ''' </summary>
        Public EIRating As Integer
        ''' <summary>
        ''' Band strings start as Nothing, so calling a String instance method on an unset band, for
        ''' example EIBand.Trim(), throws a NullReferenceException.
        ''' </summary>
        Public EIBand As String
        Public SAPValue As Double
        Public SAPrating As Integer
        Public SAPBand As String
        ''' <summary>
        ''' Each quantity appears as a total and as a per-area M2 figure, and CO2 also as a KG
        ''' field. None is computed from another here, so a writer that updates one must update its
        ''' companions to keep them consistent.
        ''' </summary>
        Public RHISpaceHeating As Double
        Public RHIWaterHeating As Double
        Public CO2Emissions As Double
        Public CO2EmissionsM2 As Double
        Public CO2EmissionsKG As Double
        Public PrimaryEnergy As Double
        Public PrimaryEnergyM2 As Double
        Public EnergyCost As Double
        Public EnergyCostM2 As Double
        Public SAPversion As String
        Public SAPSystem As String
        ''' <summary>
        ''' SurveyDate is typed Object, so it can hold a Date, DBNull.Value or Nothing. Callers
        ''' should check its type before CDate, which throws InvalidCastException on DBNull.
        ''' Whatever it holds must itself be serializable or serializing the record fails, and
        ''' copying the structure copies only the reference.
        ''' </summary>
        Public SurveyDate As Object
        Public Competency As String
        Public RPD As Integer
        ''' <summary>
        ''' The ten addenda codes are separate Long fields, not an array, so a loop over them needs
        ''' explicit code for each of Addenda1 to Addenda10.
        ''' </summary>
        Public Addenda1 As Long
        Public Addenda2 As Long
        Public Addenda3 As Long
        Public Addenda4 As Long
        Public Addenda5 As Long
        Public Addenda6 As Long
        Public Addenda7 As Long
        Public Addenda8 As Long
        Public Addenda9 As Long
        Public Addenda10 As Long
        Public Region As String
        Public Region2 As String
        Public TransactionType As String
        Public DwellingType1 As String
        Public DwellingType2 As String
        Public DwellingType3 As String
        ''' <summary>
        ''' These are three independent Booleans. Nothing here stops more than one of them being
        ''' True at once, so code that reads them must decide which one wins.
        ''' </summary>
        Public WelshEPC As Boolean
        Public ScotlandCR As Boolean
        Public ScotlandER As Boolean
        ''' <summary>
        ''' Age bands follow the part pattern used throughout the structure: one Main value plus
        ''' four extensions for walls, and a separate set of five for roofs, all held as text.
        ''' </summary>
        Public AgeBandMain As String
        Public AgeBandExtension As String
        Public AgeBandExtension2 As String
        Public AgeBandExtension3 As String
        Public AgeBandExtension4 As String
        Public AgeBandRoof As String
        Public AgeBandRoofExtension As String
        Public AgeBandRoofExtension2 As String
        Public AgeBandRoofExtension3 As String
        Public AgeBandRoofExtension4 As String
        ''' <summary>
        ''' The counts are Integers. LELPercentage is stored beside NoOfLEL and NoOfLights rather
        ''' than computed from them, so the three can disagree unless the writer keeps them in step.
        ''' </summary>
        Public NoOfOpenChimneys As Integer
        Public NoOfRooms As Integer
        Public NoOfHeatedRooms As Integer
        Public ConservatoryType As String
        Public VentilationType As String
        Public TerrainType As String
        ''' <summary>
        ''' Storey counts cover the main part plus four extensions. A zero count is also the default
        ''' for an extension that was never filled in.
        ''' </summary>
        Public NoOfStoreys As Integer
        Public NoOfStoreysExtension As Integer
        Public NoOfStoreysExtension2 As Integer
        Public NoOfStoreysExtension3 As Integer
        Public NoOfStoreysExtension4 As Integer
        Public NoOfLights As Integer
        Public NoOfLEL As Integer
        Public LELPercentage As Integer
        Public FixedAirConditioningPresent As Boolean
        ''' <summary>
        ''' The main wall block has 10 fields: construction and insulation text, a UValueKnown flag
        ''' beside its U-value, a ThicknessKnown flag beside the thickness, evidence strings and a
        ''' dry-lining flag. Each Known flag and its value default to False and 0, which is the
        ''' state of a fresh instance.
        ''' </summary>
        Public WallConstructionMain As String
        Public WallInsulationMain As String
        Public WallUValueKnownMain As Boolean
        Public WallUValueMain As Double
        Public WallUValueEvidenceMain As String
        ''' <summary>
        ''' Insulation thickness is held as text while wall thickness is a Double. Arithmetic on the
        ''' text field needs an explicit conversion, which fails on non-numeric text.
        ''' </summary>
        Public WallInsulationThicknessMain As String
        Public WallInsulationEvidenceMain As String
        Public WallThicknessKnownMain As Boolean
        Public WallThicknessMain As Double
        Public WallDryLiningPresentMain As Boolean
        ''' <summary>
        ''' The Alt block repeats the Main fields and adds WallAreaAlt and WallShelteredAlt, giving
        ''' 12 fields. The main block has no area field of its own.
        ''' </summary>
        Public WallConstructionAlt As String
        Public WallInsulationAlt As String
        Public WallUValueKnownAlt As Boolean
        Public WallUValueAlt As Double
        Public WallUValueEvidenceAlt As String
        Public WallInsulationThicknessAlt As String
        Public WallInsulationEvidenceAlt As String
        Public WallThicknessKnownAlt As Boolean
        Public WallThicknessAlt As Double
        Public WallAreaAlt As Double
        Public WallDryLiningPresentAlt As Boolean
        Public WallShelteredAlt As Boolean
        ''' <summary>
        ''' Each extension has a 10-field block shaped like Main and an 11-field Alt block that adds
        ''' only an area. In these Alt blocks the area is declared after the dry-lining flag rather
        ''' than before it, as WallAreaAlt is; this affects nothing that reads fields by name.
        ''' </summary>
        Public WallConstructionExtension As String
        Public WallInsulationExtension As String
        Public WallUValueKnownExtension As Boolean
        Public WallUValueExtension As Double
        Public WallUValueEvidenceExtension As String
        Public WallInsulationThicknessExtension As String
        Public WallInsulationEvidenceExtension As String
        Public WallThicknessKnownExtension As Boolean
        Public WallThicknessExtension As Double
        Public WallDryLiningPresentExtension As Boolean
        Public WallConstructionExtensionAlt As String
        Public WallInsulationExtensionAlt As String
        Public WallUValueKnownExtensionAlt As Boolean
        Public WallUValueExtensionAlt As Double
        Public WallUValueEvidenceExtensionAlt As String
        Public WallInsulationThicknessExtensionAlt As String
        Public WallInsulationEvidenceExtensionAlt As String
        Public WallThicknessKnownExtensionAlt As Boolean
        Public WallThicknessExtensionAlt As Double
        Public WallDryLiningPresentExtensionAlt As Boolean
        Public WallAreaExtensionAlt As Double
        ''' <summary>
        ''' Extension2 to Extension4 keep the first extension's 21-field layout, so the four
        ''' extensions account for 84 wall fields in all.
        ''' </summary>
        Public WallConstructionExtension2 As String
        Public WallInsulationExtension2 As String
        Public WallUValueKnownExtension2 As Boolean
        Public WallUValueExtension2 As Double
        Public WallUValueEvidenceExtension2 As String
        Public WallInsulationThicknessExtension2 As String
        Public WallInsulationEvidenceExtension2 As String
        Public WallThicknessKnownExtension2 As Boolean
        Public WallThicknessExtension2 As Double
        Public WallDryLiningPresentExtension2 As Boolean
        Public WallConstructionExtension2Alt As String
        Public WallInsulationExtension2Alt As String
        Public WallUValueKnownExtension2Alt As Boolean
        Public WallUValueExtension2Alt As Double
        Public WallUValueEvidenceExtension2Alt As String
        Public WallInsulationThicknessExtension2Alt As String
        Public WallInsulationEvidenceExtension2Alt As String
        Public WallThicknessKnownExtension2Alt As Boolean
        Public WallThicknessExtension2Alt As Double
        Public WallDryLiningPresentExtension2Alt As Boolean
        Public WallAreaExtension2Alt As Double
        Public WallConstructionExtension3 As String
        Public WallInsulationExtension3 As String
        Public WallUValueKnownExtension3 As Boolean
        Public WallUValueExtension3 As Double
        Public WallUValueEvidenceExtension3 As String
        Public WallInsulationThicknessExtension3 As String
        Public WallInsulationEvidenceExtension3 As String
        Public WallThicknessKnownExtension3 As Boolean
        Public WallThicknessExtension3 As Double
        Public WallDryLiningPresentExtension3 As Boolean
        Public WallConstructionExtension3Alt As String
        Public WallInsulationExtension3Alt As String
        Public WallUValueKnownExtension3Alt As Boolean
        Public WallUValueExtension3Alt As Double
        Public WallUValueEvidenceExtension3Alt As String
        Public WallInsulationThicknessExtension3Alt As String
        Public WallInsulationEvidenceExtension3Alt As String
        Public WallThicknessKnownExtension3Alt As Boolean
        Public WallThicknessExtension3Alt As Double
        Public WallDryLiningPresentExtension3Alt As Boolean
        Public WallAreaExtension3Alt As Double
        Public WallConstructionExtension4 As String
        Public WallInsulationExtension4 As String
        Public WallUValueKnownExtension4 As Boolean
        Public WallUValueExtension4 As Double
        Public WallUValueEvidenceExtension4 As String
        Public WallInsulationThicknessExtension4 As String
        Public WallInsulationEvidenceExtension4 As String
        Public WallThicknessKnownExtension4 As Boolean
        Public WallThicknessExtension4 As Double
        Public WallDryLiningPresentExtension4 As Boolean
        Public WallConstructionExtension4Alt As String
        Public WallInsulationExtension4Alt As String
        Public WallUValueKnownExtension4Alt As Boolean
        Public WallUValueExtension4Alt As Double
        Public WallUValueEvidenceExtension4Alt As String
        Public WallInsulationThicknessExtension4Alt As String
        Public WallInsulationEvidenceExtension4Alt As String
        Public WallThicknessKnownExtension4Alt As Boolean
        Public WallThicknessExtension4Alt As Double
        Public WallDryLiningPresentExtension4Alt As Boolean
        Public WallAreaExtension4Alt As Double
        ''' <summary>
        ''' WindowAreaMain is a String, unlike the numbered WindowArea Doubles below, so it cannot
        ''' be summed with them without a conversion.
        ''' </summary>
        Public WindowAreaMain As String
        ''' <summary>
        ''' The unnumbered glazing fields are a percentage as Integer, a ValuesKnown flag with U and
        ''' G values as Doubles, and source, type and installation text. They are separate from the
        ''' numbered per-window copies that follow, and nothing ties the two sets together.
        ''' </summary>
        Public DoubleGlazingMultipleMain As Boolean
        Public DoubleGlazingPercentageMain As Integer
        Public DoubleGlazingValuesKnown As Boolean
        Public DoubleGlazingUValue As Double
        Public DoubleGlazingGValue As Double
        Public DoubleGlazingSource As String
        Public DoubleGlazingTypeMain As String
        Public DoubleGlazingInstalledMain As String
        ''' <summary>
        ''' Twelve numbered window slots are spread over nine parallel families (location,
        ''' orientation, values-known flag, U-value, G-value, source, type, area and rooflight), 108
        ''' fields in all. Fields sharing a number belong together. No field records how many slots
        ''' are used, so an unused slot is simply one left at its defaults.
        ''' </summary>
        Public WindowLocation1 As String
        Public WindowLocation2 As String
        Public WindowLocation3 As String
        Public WindowLocation4 As String
        Public WindowLocation5 As String
        Public WindowLocation6 As String
        Public WindowLocation7 As String
        Public WindowLocation8 As String
        Public WindowLocation9 As String
        Public WindowLocation10 As String
        Public WindowLocation11 As String
        Public WindowLocation12 As String
        Public WindowOrientation1 As String
        Public WindowOrientation2 As String
        Public WindowOrientation3 As String
        Public WindowOrientation4 As String
        Public WindowOrientation5 As String
        Public WindowOrientation6 As String
        Public WindowOrientation7 As String
        Public WindowOrientation8 As String
        Public WindowOrientation9 As String
        Public WindowOrientation10 As String
        Public WindowOrientation11 As String
        Public WindowOrientation12 As String
        ''' <summary>
        ''' The per-window ValuesKnown flags are distinct from the unnumbered
        ''' DoubleGlazingValuesKnown above; setting one leaves the others unchanged.
        ''' </summary>
        Public DoubleGlazingValuesKnown1 As Boolean
        Public DoubleGlazingValuesKnown2 As Boolean
        Public DoubleGlazingValuesKnown3 As Boolean
        Public DoubleGlazingValuesKnown4 As Boolean
        Public DoubleGlazingValuesKnown5 As Boolean
        Public DoubleGlazingValuesKnown6 As Boolean
        Public DoubleGlazingValuesKnown7 As Boolean
        Public DoubleGlazingValuesKnown8 As Boolean
        Public DoubleGlazingValuesKnown9 As Boolean
        Public DoubleGlazingValuesKnown10 As Boolean
        Public DoubleGlazingValuesKnown11 As Boolean
        Public DoubleGlazingValuesKnown12 As Boolean
        ''' <summary>
        ''' Per-window U and G values default to zero. A reader can only trust a zero as real when
        ''' the matching ValuesKnown flag is True.
        ''' </summary>
        Public DoubleGlazingUValue1 As Double
        Public DoubleGlazingUValue2 As Double
        Public DoubleGlazingUValue3 As Double
        Public DoubleGlazingUValue4 As Double
        Public DoubleGlazingUValue5 As Double
        Public DoubleGlazingUValue6 As Double
        Public DoubleGlazingUValue7 As Double
        Public DoubleGlazingUValue8 As Double
        Public DoubleGlazingUValue9 As Double
        Public DoubleGlazingUValue10 As Double
        Public DoubleGlazingUValue11 As Double
        Public DoubleGlazingUValue12 As Double
        Public DoubleGlazingGValue1 As Double
        Public DoubleGlazingGValue2 As Double
        Public DoubleGlazingGValue3 As Double
        Public DoubleGlazingGValue4 As Double
        Public DoubleGlazingGValue5 As Double
        Public DoubleGlazingGValue6 As Double
        Public DoubleGlazingGValue7 As Double
        Public DoubleGlazingGValue8 As Double
        Public DoubleGlazingGValue9 As Double
        Public DoubleGlazingGValue10 As Double
        Public DoubleGlazingGValue11 As Double
        Public DoubleGlazingGValue12 As Double
        Public DoubleGlazingSource1 As String
        Public DoubleGlazingSource2 As String
        Public DoubleGlazingSource3 As String
        Public DoubleGlazingSource4 As String
        Public DoubleGlazingSource5 As String
        Public DoubleGlazingSource6 As String
        Public DoubleGlazingSource7 As String
        Public DoubleGlazingSource8 As String
        Public DoubleGlazingSource9 As String
        Public DoubleGlazingSource10 As String
        Public DoubleGlazingSource11 As String
        Public DoubleGlazingSource12 As String
        Public WindowType1 As String
        Public WindowType2 As String
        Public WindowType3 As String
        Public WindowType4 As String
        Public WindowType5 As String
        Public WindowType6 As String
        Public WindowType7 As String
        Public WindowType8 As String
        Public WindowType9 As String
        Public WindowType10 As String
        Public WindowType11 As String
        Public WindowType12 As String
        ''' <summary>
        ''' Window areas are Doubles that default to zero, so summing all twelve slots counts unused
        ''' ones as nothing. For example, areas 1.5 and 2.0 in slots 1 and 2, with the rest unset,
        ''' sum to 3.5.
        ''' </summary>
        Public WindowArea1 As Double
        Public WindowArea2 As Double
        Public WindowArea3 As Double
        Public WindowArea4 As Double
        Public WindowArea5 As Double
        Public WindowArea6 As Double
        Public WindowArea7 As Double
        Public WindowArea8 As Double
        Public WindowArea9 As Double
        Public WindowArea10 As Double
        Public WindowArea11 As Double
        Public WindowArea12 As Double
        ''' <summary>
        ''' Rooflight flags default to False for every slot, including slots that hold no window.
        ''' </summary>
        Public Rooflight1 As Boolean
        Public Rooflight2 As Boolean
        Public Rooflight3 As Boolean
        Public Rooflight4 As Boolean
        Public Rooflight5 As Boolean
        Public Rooflight6 As Boolean
        Public Rooflight7 As Boolean
        Public Rooflight8 As Boolean
        Public Rooflight9 As Boolean
        Public Rooflight10 As Boolean
        Public Rooflight11 As Boolean
        Public Rooflight12 As Boolean
        ''' <summary>
        ''' Door counts and the draught-stripped percentage are plain Integers. Nothing here stops
        ''' NoOfInsulatedDoors from exceeding NoOfDoors.
        ''' </summary>
        Public PercentDraughtStripped As Integer
        Public NoOfDoors As Integer
        Public NoOfInsulatedDoors As Integer
        Public DoorsUValue As Double
        Public DoorsInsulationEvidence As String
        ''' <summary>
        ''' The main ground-floor group holds type, construction and insulation text, a UValueKnown
        ''' flag with its value, and evidence and insulation-thickness text. The exposed-floor group
        ''' that follows adds an Integer level. Both groups repeat for Extension to Extension4,
        ''' making 15 fields per part.
        ''' </summary>
        Public GroundFloorType As String
        Public GroundFloorConstruction As String
        Public GroundFloorInsulation As String
        Public GroundFloorUValueKnown As Boolean
        Public GroundFloorUValue As Double
        Public GroundFloorUValueEvidence As String
        Public GroundFloorInsulationThickness As String
        Public GroundFloorInsulationEvidence As String
        ''' <summary>
        ''' ExposedFloorLevel defaults to 0, the same value a real level of 0 would hold.
        ''' </summary>
        Public ExposedFloorLevel As Integer
        Public ExposedFloorType As String
        Public ExposedFloorInsulation As String
        Public ExposedFloorInsulationEvidence As String
        Public ExposedFloorUValueKnown As Boolean
        Public ExposedFloorUValue As Double
        Public ExposedFloorUValueEvidence As String
        Public GroundFloorTypeExtension As String
        Public GroundFloorConstructionExtension As String
        Public GroundFloorInsulationExtension As String
        Public GroundFloorUValueKnownExtension As Boolean
        Public GroundFloorUValueExtension As Double
        Public GroundFloorUValueEvidenceExtension As String
        Public GroundFloorInsulationThicknessExtension As String
        Public GroundFloorInsulationEvidenceExtension As String
        Public ExposedFloorLevelExtension As Integer
        Public ExposedFloorTypeExtension As String
        Public ExposedFloorInsulationExtension As String
        Public ExposedFloorInsulationEvidenceExtension As String
        Public ExposedFloorUValueKnownExtension As Boolean
        Public ExposedFloorUValueExtension As Double
        Public ExposedFloorUValueEvidenceExtension As String
        Public GroundFloorTypeExtension2 As String
        Public GroundFloorConstructionExtension2 As String
        Public GroundFloorInsulationExtension2 As String
        Public GroundFloorUValueKnownExtension2 As Boolean
        Public GroundFloorUValueExtension2 As Double
        Public GroundFloorUValueEvidenceExtension2 As String
        Public GroundFloorInsulationThicknessExtension2 As String
        Public GroundFloorInsulationEvidenceExtension2 As String
        Public ExposedFloorLevelExtension2 As Integer
        Public ExposedFloorTypeExtension2 As String
        Public ExposedFloorInsulationExtension2 As String
        Public ExposedFloorInsulationEvidenceExtension2 As String
        Public ExposedFloorUValueKnownExtension2 As Boolean
        Public ExposedFloorUValueExtension2 As Double
        Public ExposedFloorUValueEvidenceExtension2 As String
        Public GroundFloorTypeExtension3 As String
        Public GroundFloorConstructionExtension3 As String
        Public GroundFloorInsulationExtension3 As String
        Public GroundFloorUValueKnownExtension3 As Boolean
        Public GroundFloorUValueExtension3 As Double
        Public GroundFloorUValueEvidenceExtension3 As String
        Public GroundFloorInsulationThicknessExtension3 As String
        Public GroundFloorInsulationEvidenceExtension3 As String
        Public ExposedFloorLevelExtension3 As Integer
        Public ExposedFloorTypeExtension3 As String
        Public ExposedFloorInsulationExtension3 As String
        Public ExposedFloorInsulationEvidenceExtension3 As String
        Public ExposedFloorUValueKnownExtension3 As Boolean
        Public ExposedFloorUValueExtension3 As Double
        Public ExposedFloorUValueEvidenceExtension3 As String
        Public GroundFloorTypeExtension4 As String
        Public GroundFloorConstructionExtension4 As String
        Public GroundFloorInsulationExtension4 As String
        Public GroundFloorUValueKnownExtension4 As Boolean
        Public GroundFloorUValueExtension4 As Double
        Public GroundFloorUValueEvidenceExtension4 As String
        ''' <summary>
        ''' In the Extension4 block the insulation evidence field is declared before the thickness
        ''' field, the reverse of the other blocks; code that uses field names is unaffected.
        ''' </summary>
        Public GroundFloorInsulationEvidenceExtension4 As String
        Public GroundFloorInsulationThicknessExtension4 As String
        Public ExposedFloorLevelExtension4 As Integer
        Public ExposedFloorTypeExtension4 As String
        Public ExposedFloorInsulationExtension4 As String
        Public ExposedFloorInsulationEvidenceExtension4 As String
        Public ExposedFloorUValueKnownExtension4 As Boolean
        Public ExposedFloorUValueExtension4 As Double
        Public ExposedFloorUValueEvidenceExtension4 As String
        ''' <summary>
        ''' Roof blocks have nine fields each, for Main and for Extension to Extension4:
        ''' construction and insulation-type text, an access flag, a UValueKnown flag with its
        ''' value, evidence text, thickness as text and an extra-insulation flag.
        ''' </summary>
        Public RoofConstructionMain As String
        Public RoofAccessMain As Boolean
        Public RoofInsulationTypeMain As String
        Public RoofUValueKnownMain As Boolean
        Public RoofUValueMain As Double
        Public RoofUValueEvidenceMain As String
        Public RoofInsulationThicknessMain As String
        Public RoofInsulationExtraMain As Boolean
        Public RoofInsulationEvidenceMain As String
        Public RoofConstructionExtension As String
        Public RoofAccessExtension As Boolean
        Public RoofInsulationTypeExtension As String
        Public RoofUValueKnownExtension As Boolean
        Public RoofUValueExtension As Double
        Public RoofUValueEvidenceExtension As String
        Public RoofInsulationThicknessExtension As String
        Public RoofInsulationExtraExtension As Boolean
        Public RoofInsulationEvidenceExtension As String
        Public RoofConstructionExtension2 As String
        Public RoofAccessExtension2 As Boolean
        Public RoofInsulationTypeExtension2 As String
        Public RoofUValueKnownExtension2 As Boolean
        Public RoofUValueExtension2 As Double
        Public RoofUValueEvidenceExtension2 As String
        Public RoofInsulationThicknessExtension2 As String
        Public RoofInsulationExtraExtension2 As Boolean
        Public RoofInsulationEvidenceExtension2 As String
        Public RoofConstructionExtension3 As String
        Public RoofAccessExtension3 As Boolean
        Public RoofInsulationTypeExtension3 As String
        Public RoofUValueKnownExtension3 As Boolean
        Public RoofUValueExtension3 As Double
        Public RoofUValueEvidenceExtension3 As String
        Public RoofInsulationThicknessExtension3 As String
        Public RoofInsulationExtraExtension3 As Boolean
        Public RoofInsulationEvidenceExtension3 As String
        Public RoofConstructionExtension4 As String
        Public RoofAccessExtension4 As Boolean
        Public RoofInsulationTypeExtension4 As String
        Public RoofUValueKnownExtension4 As Boolean
        Public RoofUValueExtension4 As Double
        Public RoofUValueEvidenceExtension4 As String
        Public RoofInsulationThicknessExtension4 As String
        Public RoofInsulationExtraExtension4 As Boolean
        Public RoofInsulationEvidenceExtension4 As String
        ''' <summary>
        ''' The rooms-in-roof block has 24 fields per part: insulation text, a floor area, connected
        ''' and known flags, and two numbered areas with matching U-values for each of ceiling,
        ''' slope, stud and gable. The floor area is named RoofFloorArea here but
        ''' RoofFloorAreaExtension in the extension blocks.
        ''' </summary>
        Public RoomsInRoofInsulationTypeMain As String
        Public RoomsInRoofInsulationThicknessMain As String
        Public RoomsInRoofWallInsulationThicknessMain As String
        Public RoomsInRoofInsulationEvidenceMain As String
        Public RoofFloorArea As Double
        Public RoomsInRoofConnectedMain As Boolean
        Public RoomsInRoofKnownMain As Boolean
        Public RoomsInRoofUValueEvidenceMain As String
        ''' <summary>
        ''' Area and U-value fields pair by surface and number, so CeilingArea1 goes with
        ''' CeilingUValue1. All 16 of these Doubles default to zero.
        ''' </summary>
        Public RoomsInRoofCeilingArea1Main As Double
        Public RoomsInRoofCeilingArea2Main As Double
        Public RoomsInRoofSlopeArea1Main As Double
        Public RoomsInRoofSlopeArea2Main As Double
        Public RoomsInRoofStudArea1Main As Double
        Public RoomsInRoofStudArea2Main As Double
        Public RoomsInRoofGableArea1Main As Double
        Public RoomsInRoofGableArea2Main As Double
        Public RoomsInRoofCeilingUValue1Main As Double
        Public RoomsInRoofCeilingUValue2Main As Double
        Public RoomsInRoofSlopeUValue1Main As Double
        Public RoomsInRoofSlopeUValue2Main As Double
        Public RoomsInRoofStudUValue1Main As Double
        Public RoomsInRoofStudUValue2Main As Double
        Public RoomsInRoofGableUValue1Main As Double
        Public RoomsInRoofGableUValue2Main As Double
        ''' <summary>
        ''' Extension to Extension4 repeat the same 24-field rooms-in-roof layout, each with its own
        ''' suffix added.
        ''' </summary>
        Public RoomsInRoofInsulationTypeExtension As String
        Public RoomsInRoofInsulationThicknessExtension As String
        Public RoomsInRoofWallInsulationThicknessExtension As String
        Public RoomsInRoofInsulationEvidenceExtension As String
        Public RoofFloorAreaExtension As Double
        Public RoomsInRoofConnectedExtension As Boolean
        Public RoomsInRoofKnownExtension As Boolean
        Public RoomsInRoofUValueEvidenceExtension As String
        Public RoomsInRoofCeilingArea1Extension As Double
        Public RoomsInRoofCeilingArea2Extension As Double
        Public RoomsInRoofSlopeArea1Extension As Double
        Public RoomsInRoofSlopeArea2Extension As Double
        Public RoomsInRoofStudArea1Extension As Double
        Public RoomsInRoofStudArea2Extension As Double
        Public RoomsInRoofGableArea1Extension As Double
        Public RoomsInRoofGableArea2Extension As Double
        Public RoomsInRoofCeilingUValue1Extension As Double
        Public RoomsInRoofCeilingUValue2Extension As Double
        Public RoomsInRoofSlopeUValue1Extension As Double
        Public RoomsInRoofSlopeUValue2Extension As Double
        Public RoomsInRoofStudUValue1Extension As Double
        Public RoomsInRoofStudUValue2Extension As Double
        Public RoomsInRoofGableUValue1Extension As Double
        Public RoomsInRoofGableUValue2Extension As Double
        Public RoomsInRoofInsulationTypeExtension2 As String
        Public RoomsInRoofInsulationThicknessExtension2 As String
        Public RoomsInRoofWallInsulationThicknessExtension2 As String
        Public RoomsInRoofInsulationEvidenceExtension2 As String
        Public RoofFloorAreaExtension2 As Double
        Public RoomsInRoofConnectedExtension2 As Boolean
        Public RoomsInRoofKnownExtension2 As Boolean
        Public RoomsInRoofUValueEvidenceExtension2 As String
        Public RoomsInRoofCeilingArea1Extension2 As Double
        Public RoomsInRoofCeilingArea2Extension2 As Double
        Public RoomsInRoofSlopeArea1Extension2 As Double
        Public RoomsInRoofSlopeArea2Extension2 As Double
        Public RoomsInRoofStudArea1Extension2 As Double
        Public RoomsInRoofStudArea2Extension2 As Double
        Public RoomsInRoofGableArea1Extension2 As Double
        Public RoomsInRoofGableArea2Extension2 As Double
        Public RoomsInRoofCeilingUValue1Extension2 As Double
        Public RoomsInRoofCeilingUValue2Extension2 As Double
        Public RoomsInRoofSlopeUValue1Extension2 As Double
        Public RoomsInRoofSlopeUValue2Extension2 As Double
        Public RoomsInRoofStudUValue1Extension2 As Double
        Public RoomsInRoofStudUValue2Extension2 As Double
        Public RoomsInRoofGableUValue1Extension2 As Double
        Public RoomsInRoofGableUValue2Extension2 As Double
        Public RoomsInRoofInsulationTypeExtension3 As String
        Public RoomsInRoofInsulationThicknessExtension3 As String
        Public RoomsInRoofWallInsulationThicknessExtension3 As String
        Public RoomsInRoofInsulationEvidenceExtension3 As String
        Public RoofFloorAreaExtension3 As Double
        Public RoomsInRoofConnectedExtension3 As Boolean
        Public RoomsInRoofKnownExtension3 As Boolean
        Public RoomsInRoofUValueEvidenceExtension3 As String
        Public RoomsInRoofCeilingArea1Extension3 As Double
        Public RoomsInRoofCeilingArea2Extension3 As Double
        Public RoomsInRoofSlopeArea1Extension3 As Double
        Public RoomsInRoofSlopeArea2Extension3 As Double
        Public RoomsInRoofStudArea1Extension3 As Double
        Public RoomsInRoofStudArea2Extension3 As Double
        Public RoomsInRoofGableArea1Extension3 As Double
        Public RoomsInRoofGableArea2Extension3 As Double
        Public RoomsInRoofCeilingUValue1Extension3 As Double
        Public RoomsInRoofCeilingUValue2Extension3 As Double
        Public RoomsInRoofSlopeUValue1Extension3 As Double
        Public RoomsInRoofSlopeUValue2Extension3 As Double
        Public RoomsInRoofStudUValue1Extension3 As Double
        Public RoomsInRoofStudUValue2Extension3 As Double
        Public RoomsInRoofGableUValue1Extension3 As Double
        Public RoomsInRoofGableUValue2Extension3 As Double
        Public RoomsInRoofInsulationTypeExtension4 As String
        Public RoomsInRoofInsulationThicknessExtension4 As String
        Public RoomsInRoofWallInsulationThicknessExtension4 As String
        Public RoomsInRoofInsulationEvidenceExtension4 As String
        Public RoofFloorAreaExtension4 As Double
        Public RoomsInRoofConnectedExtension4 As Boolean
        Public RoomsInRoofKnownExtension4 As Boolean
        Public RoomsInRoofUValueEvidenceExtension4 As String
        Public RoomsInRoofCeilingArea1Extension4 As Double
        Public RoomsInRoofCeilingArea2Extension4 As Double
        Public RoomsInRoofSlopeArea1Extension4 As Double
        Public RoomsInRoofSlopeArea2Extension4 As Double
        Public RoomsInRoofStudArea1Extension4 As Double
        Public RoomsInRoofStudArea2Extension4 As Double
        Public RoomsInRoofGableArea1Extension4 As Double
        Public RoomsInRoofGableArea2Extension4 As Double
        Public RoomsInRoofCeilingUValue1Extension4 As Double
        Public RoomsInRoofCeilingUValue2Extension4 As Double
        Public RoomsInRoofSlopeUValue1Extension4 As Double
        Public RoomsInRoofSlopeUValue2Extension4 As Double
        Public RoomsInRoofStudUValue1Extension4 As Double
        Public RoomsInRoofStudUValue2Extension4 As Double
        Public RoomsInRoofGableUValue1Extension4 As Double
        Public RoomsInRoofGableUValue2Extension4 As Double
        ''' <summary>
        ''' DimensionType is text kept beside the numeric dimensions. Nothing here applies it to the
        ''' numbers that follow, so readers must consult it themselves.
        ''' </summary>
        Public DimensionType As String
        ''' <summary>
        ''' Eight levels, ground to seventh, each have area, height and perimeter Doubles, making 24
        ''' fields for the main part. Unused levels stay at zero, so areas can be summed without
        ''' skipping them, but a zero height or perimeter must not be used as a divisor.
        ''' </summary>
        Public GroundFloorArea As Double
        Public GroundFloorHeight As Double
        Public GroundFloorPerimeter As Double
        Public FirstFloorArea As Double
        Public FirstFloorHeight As Double
        Public FirstFloorPerimeter As Double
        Public SecondFloorArea As Double
        Public SecondFloorHeight As Double
        Public SecondFloorPerimeter As Double
        Public ThirdFloorArea As Double
        Public ThirdFloorHeight As Double
        Public ThirdFloorPerimeter As Double
        Public FourthFloorArea As Double
        Public FourthFloorHeight As Double
        Public FourthFloorPerimeter As Double
        Public FifthFloorArea As Double
        Public FifthFloorHeight As Double
        Public FifthFloorPerimeter As Double
        Public SixthFloorArea As Double
        Public SixthFloorHeight As Double
        Public SixthFloorPerimeter As Double
        Public SeventhFloorArea As Double
        Public SeventhFloorHeight As Double
        Public SeventhFloorPerimeter As Double
        ''' <summary>
        ''' The same 24-field level grid repeats for Extension to Extension4, giving 120 dimension
        ''' fields across all five parts.
        ''' </summary>
        Public GroundFloorAreaExtension As Double
        Public GroundFloorHeightExtension As Double
        Public GroundFloorPerimeterExtension As Double
        Public FirstFloorAreaExtension As Double
        Public FirstFloorHeightExtension As Double
        Public FirstFloorPerimeterExtension As Double
        Public SecondFloorAreaExtension As Double
        Public SecondFloorHeightExtension As Double
        Public SecondFloorPerimeterExtension As Double
        Public ThirdFloorAreaExtension As Double
        Public ThirdFloorHeightExtension As Double
        Public ThirdFloorPerimeterExtension As Double
        Public FourthFloorAreaExtension As Double
        Public FourthFloorHeightExtension As Double
        Public FourthFloorPerimeterExtension As Double
        Public FifthFloorAreaExtension As Double
        Public FifthFloorHeightExtension As Double
        Public FifthFloorPerimeterExtension As Double
        Public SixthFloorAreaExtension As Double
        Public SixthFloorHeightExtension As Double
        Public SixthFloorPerimeterExtension As Double
        Public SeventhFloorAreaExtension As Double
        Public SeventhFloorHeightExtension As Double
        Public SeventhFloorPerimeterExtension As Double
        Public GroundFloorAreaExtension2 As Double
        Public GroundFloorHeightExtension2 As Double
        Public GroundFloorPerimeterExtension2 As Double
        Public FirstFloorAreaExtension2 As Double
        Public FirstFloorHeightExtension2 As Double
        Public FirstFloorPerimeterExtension2 As Double
        Public SecondFloorAreaExtension2 As Double
        Public SecondFloorHeightExtension2 As Double
        Public SecondFloorPerimeterExtension2 As Double
        Public ThirdFloorAreaExtension2 As Double
        Public ThirdFloorHeightExtension2 As Double
        Public ThirdFloorPerimeterExtension2 As Double
        Public FourthFloorAreaExtension2 As Double
        Public FourthFloorHeightExtension2 As Double
        Public FourthFloorPerimeterExtension2 As Double
        Public FifthFloorAreaExtension2 As Double
        Public FifthFloorHeightExtension2 As Double
        Public FifthFloorPerimeterExtension2 As Double
        Public SixthFloorAreaExtension2 As Double
        Public SixthFloorHeightExtension2 As Double
        Public SixthFloorPerimeterExtension2 As Double
        Public SeventhFloorAreaExtension2 As Double
        Public SeventhFloorHeightExtension2 As Double
        Public SeventhFloorPerimeterExtension2 As Double
        Public GroundFloorAreaExtension3 As Double
        Public GroundFloorHeightExtension3 As Double
        Public GroundFloorPerimeterExtension3 As Double
        Public FirstFloorAreaExtension3 As Double
        Public FirstFloorHeightExtension3 As Double
        Public FirstFloorPerimeterExtension3 As Double
        Public SecondFloorAreaExtension3 As Double
        Public SecondFloorHeightExtension3 As Double
        Public SecondFloorPerimeterExtension3 As Double
        Public ThirdFloorAreaExtension3 As Double
        Public ThirdFloorHeightExtension3 As Double
        Public ThirdFloorPerimeterExtension3 As Double
        Public FourthFloorAreaExtension3 As Double
        Public FourthFloorHeightExtension3 As Double
        Public FourthFloorPerimeterExtension3 As Double
        Public FifthFloorAreaExtension3 As Double
        Public FifthFloorHeightExtension3 As Double
        Public FifthFloorPerimeterExtension3 As Double
        Public SixthFloorAreaExtension3 As Double
        Public SixthFloorHeightExtension3 As Double
        Public SixthFloorPerimeterExtension3 As Double
        Public SeventhFloorAreaExtension3 As Double
        Public SeventhFloorHeightExtension3 As Double
        Public SeventhFloorPerimeterExtension3 As Double
        Public GroundFloorAreaExtension4 As Double
        Public GroundFloorHeightExtension4 As Double
        Public GroundFloorPerimeterExtension4 As Double
        Public FirstFloorAreaExtension4 As Double
        Public FirstFloorHeightExtension4 As Double
        Public FirstFloorPerimeterExtension4 As Double
        Public SecondFloorAreaExtension4 As Double
        Public SecondFloorHeightExtension4 As Double
        Public SecondFloorPerimeterExtension4 As Double
        Public ThirdFloorAreaExtension4 As Double
        Public ThirdFloorHeightExtension4 As Double
        Public ThirdFloorPerimeterExtension4 As Double
        Public FourthFloorAreaExtension4 As Double
        Public FourthFloorHeightExtension4 As Double
        Public FourthFloorPerimeterExtension4 As Double
        Public FifthFloorAreaExtension4 As Double
        Public FifthFloorHeightExtension4 As Double
        Public FifthFloorPerimeterExtension4 As Double
        Public SixthFloorAreaExtension4 As Double
        Public SixthFloorHeightExtension4 As Double
        Public SixthFloorPerimeterExtension4 As Double
        Public SeventhFloorAreaExtension4 As Double
        Public SeventhFloorHeightExtension4 As Double
        Public SeventhFloorPerimeterExtension4 As Double
        ''' <summary>
        ''' ConservatoryHeight is a String while area and perimeter are Doubles. Any arithmetic with
        ''' the height needs a conversion first, which fails on non-numeric text.
        ''' </summary>
        Public ConservatoryArea As Double
        Public ConservatoryHeight As String
        Public ConservatoryPerimeter As Double
        Public ConservatoryDoubleGlazed As Boolean
        ''' <summary>
        ''' BlockFloorLevel and BlockNoOfStoreys are independent Integers; nothing here keeps the
        ''' level within the storey count.
        ''' </summary>
        Public BlockCorridorType As String
        Public BlockWallLength As Double
        Public BlockFloorLevel As Integer
        Public BlockNoOfStoreys As Integer
        Public BlockFloorType As String
        ''' <summary>
        ''' The first heating system holds type text at four levels, boiler selection and identity
        ''' text, control and emitter text, flue text and a fan flag. MeterType and
        ''' MainsGasAvailable appear only once and have no _2 counterpart.
        ''' </summary>
        Public PrimaryHeatingType1 As String
        Public PrimaryHeatingType2 As String
        Public BoilerSelect As String
        Public BoilerManufacturer As String
        Public BoilerModel As String
        Public BoilerVersion As String
        Public PrimaryHeatingType3 As String
        Public PrimaryHeatingType4 As String
        Public PrimaryHeatingControlType As String
        Public PrimaryHeatingEmitterType As String
        Public MeterType As String
        Public FlueType As String
        Public FanAssistedPresent As Boolean
        Public MainsGasAvailable As Boolean
        ''' <summary>
        ''' The second system mirrors the first with a _2 suffix. It also adds BoilerDHWOnly_2 and
        ''' BoilerFraction_2, which the first system lacks; BoilerFraction_2 defaults to zero.
        ''' </summary>
        Public PrimaryHeatingType1_2 As String
        Public PrimaryHeatingType2_2 As String
        Public BoilerSelect_2 As String
        Public BoilerManufacturer_2 As String
        Public BoilerModel_2 As String
        Public BoilerVersion_2 As String
        Public PrimaryHeatingType3_2 As String
        Public PrimaryHeatingType4_2 As String
        Public PrimaryHeatingControlType_2 As String
        Public PrimaryHeatingEmitterType_2 As String
        Public FlueType_2 As String
        Public FanAssistedPresent_2 As Boolean
        Public BoilerDHWOnly_2 As Boolean
        Public BoilerFraction_2 As Double
        ''' <summary>
        ''' HeatingSeparate is a lone flag, set independently of the second-system fields above it.
        ''' </summary>
        Public HeatingSeparate As Boolean
        ''' <summary>
        ''' CHP fuel is text, while the fraction and the two efficiencies are Doubles that default
        ''' to zero.
        ''' </summary>
        Public CHPFuel As String
        Public CHPfraction As Double
        Public CHPElectricalEfficiency As Double
        Public CHPHeatEfficiency As Double
        Public MainsDistributionType As String
        Public SecondaryHeatingType1 As String
        Public SecondaryHeatingType2 As String
        Public WaterHeatingType As String
        Public ElectricImmersionSeparateCylinder As Boolean
        Public ElectricImmersionOffPeak As Boolean
        ''' <summary>
        ''' CylinderSize is text and OtherCylinderSize is an Integer beside it. Both are stored, and
        ''' nothing here decides which one a reader should use.
        ''' </summary>
        Public CylinderSize As String
        Public OtherCylinderSize As Integer
        Public CylinderInsulationType As String
        Public CylinderInsulationThickness As String
        Public CylinderStatPresent As Boolean
        ''' <summary>
        ''' The hot-water-only group holds source, fuel, charging and distribution text, heat and
        ''' electrical efficiencies and a fraction as Doubles, and heating and fuel codes as Long.
        ''' </summary>
        Public DHWOnlySource As String
        Public DHWOnlyFuel As String
        Public DHWOnlyHeatEfficiency As Double
        Public DHWOnlyFraction As Double
        Public DHWOnlyElectricalEfficiency As Double
        Public DHWOnlyHeatingCode As Long
        Public DHWOnlyFuelCode As Long
        Public DHWOnlyCharging As String
        Public DHWOnlyMainsDistributionType As String
        ''' <summary>
        ''' Three room counts are followed by two WWHRS systems of seven fields each: a present
        ''' flag, a Long code, manufacturer, model and version text, and two shower counts.
        ''' </summary>
        Public WWHRSRooms As Integer
        Public WWHRSRooms2 As Integer
        Public WWHRSRooms3 As Integer
        Public WWHRSPresent1 As Boolean
        Public WWHRSCode1 As Long
        Public WWHRSManufacturer1 As String
        Public WWHRSModel1 As String
        Public WWHRSVersion1 As String
        Public WWHRSShowersBath1 As Integer
        Public WWHRSShowersNoBath1 As Integer
        Public WWHRSPresent2 As Boolean
        Public WWHRSCode2 As Long
        Public WWHRSManufacturer2 As String
        Public WWHRSModel2 As String
        Public WWHRSVersion2 As String
        Public WWHRSShowersBath2 As Integer
        Public WWHRSShowersNoBath2 As Integer
        ''' <summary>
        ''' The solar group holds present and known flags, two evidence strings, collector
        ''' description text, an area and two collector figures as Doubles, and storage flags with a
        ''' Double volume and pump text.
        ''' </summary>
        Public SolarHeatingPresent As Boolean
        Public SolarHeatingKnown As Boolean
        Public SolarHeatingEvidence1 As String
        Public SolarHeatingEvidence2 As String
        Public SolarHeatingCollectorSource As String
        Public SolarHeatingCollectorType As String
        Public SolarHeatingCollectorAngle As String
        Public SolarHeatingCollectorOrientation As String
        Public SolarHeatingShading As String
        Public SolarHeatingArea As Double
        Public SolarHeatingZLCEfficiency As Double
        Public SolarHeatingAreaCollectorHeatLoss As Double
        Public SolarHeatingStorageKnown As Boolean
        Public SolarHeatingStorageCombined As Boolean
        Public SolarHeatingStorageVolume As Double
        Public SolarHeatingPumpType As String
        ''' <summary>
        ''' PV arrays come as three sets of power, orientation, angle and shading: the unsuffixed
        ''' set, then set 2 and set 3. Power is a Double, but orientation and angle are text.
        ''' PVPercentage is an Integer stored alongside and is not derived from the powers.
        ''' </summary>
        Public PVPresent As Boolean
        Public PVKnown As Boolean
        Public PVEvidence As String
        Public PVPercentage As Integer
        Public PVPower As Double
        Public PVOrientation As String
        Public PVAngle As String
        Public PVShading As String
        Public PVPower2 As Double
        Public PVOrientation2 As String
        Public PVAngle2 As String
        Public PVShading2 As String
        Public PVPower3 As Double
        Public PVOrientation3 As String
        Public PVAngle3 As String
        Public PVShading3 As String
        ''' <summary>
        ''' The WT fields are present and known flags, evidence text, an Integer turbine count, and
        ''' rotor diameter and height as Doubles. Nothing ties the count to the dimensions.
        ''' </summary>
        Public WTPresent As Boolean
        Public WTKnown As Boolean
        Public WTEvidence As String
        Public WTNoOfTurbines As Integer
        Public WTRotorDiameter As Double
        Public WTTurbineHeight As Double
        Public CWAccessIssues As Boolean
        Public CWNarrowCavity As Boolean
        Public CWHighExposure As Boolean
        ''' <summary>
        ''' The numeric codes are Long. The _2 set covers primary heating, fuel and controls only,
        ''' with no second secondary or water code.
        ''' </summary>
        Public HeatingCodePrimary As Long
        Public FuelCodePrimary As Long
        Public HeatingCodeControls As Long
        Public HeatingCodeSecondary As Long
        Public FuelCodeSecondary As Long
        Public HeatingCodeWater As Long
        Public FuelCodeWater As Long
        Public WaterHeatingFuel As String
        Public HeatingCodePrimary_2 As Long
        Public FuelCodePrimary_2 As Long
        Public HeatingCodeControls_2 As Long
        ''' <summary>
        ''' BoilerDatabaseDate, like EDDate further down, is an Object, so the same type checks and
        ''' serialization caveats as for SurveyDate apply.
        ''' </summary>
        Public BoilerDatabaseVersion As String
        Public BoilerDatabaseDate As Object
        ''' <summary>
        ''' Boiler code, efficiency, fan flag, warm-air count and condensing flag are repeated with
        ''' _2 for the second system. Codes are Long and efficiencies are Double.
        ''' </summary>
        Public BoilerCode As Long
        Public BoilerEfficiency As Double
        Public AutoFanAssisted As Boolean
        Public NoOfWarmAir As Integer
        Public CondensingBoiler As Boolean
        Public BoilerCode_2 As Long
        Public BoilerEfficiency_2 As Double
        Public AutoFanAssisted_2 As Boolean
        Public NoOfWarmAir_2 As Integer
        Public CondensingBoiler_2 As Boolean
        ''' <summary>
        ''' Fields named with a leading underscore are still Public and are serialized like every
        ''' other field, since none is marked NonSerialized. This group of 13 fields, on store and
        ''' boiler type, repeats with _2 for the second system, and the four _BoilerE Doubles below
        ''' follow the same split.
        ''' </summary>
        Public _StoreType As String
        Public _StoreVolume As Double
        Public _StoreInsulationType As String
        Public _StoreInsulationThickness As Double
        Public _LastYearOfManufacture As String
        Public _MainType As String
        Public _AutoCombi As Boolean
        Public _StorageCombi As Boolean
        Public _Combi As Boolean
        Public _FlueType As String
        Public _FanAssisted As Boolean
        Public _ServiceProvision As String
        Public _HWVessel As String
        Public _StoreType_2 As String
        Public _StoreVolume_2 As Double
        Public _StoreInsulationType_2 As String
        Public _StoreInsulationThickness_2 As Double
        Public _LastYearOfManufacture_2 As String
        Public _MainType_2 As String
        Public _AutoCombi_2 As Boolean
        Public _StorageCombi_2 As Boolean
        Public _Combi_2 As Boolean
        Public _FlueType_2 As String
        Public _FanAssisted_2 As Boolean
        Public _ServiceProvision_2 As String
        Public _HWVessel_2 As String
        Public EDVersion As String
        Public EDDate As Object
        Public _BoilerECase As Double
        Public _BoilerEWater As Double
        Public _BoilerECase_2 As Double
        Public _BoilerEWater_2 As Double
        ''' <summary>
        ''' ApplySecondaryGlazing is a lone flag beside DG and SG percentage and area Doubles, given
        ''' both as totals and per part. Nothing here keeps the per-part areas summing to the
        ''' totals; for example, main 10 and Extension 4 would need _DGArea 14, but only a writer
        ''' can make it so.
        ''' </summary>
        Public ApplySecondaryGlazing As Boolean
        Public _DGPercentage As Double
        Public _SGPercentage As Double
        Public _DGArea As Double
        Public _SGArea As Double
        Public _DGAreaMain As Double
        Public _SGAreaMain As Double
        Public _DGAreaExtension As Double
        Public _SGAreaExtension As Double
        Public _DGAreaExtension2 As Double
        Public _SGAreaExtension2 As Double
        Public _DGAreaExtension3 As Double
        Public _SGAreaExtension3 As Double
        Public _DGAreaExtension4 As Double
        Public _SGAreaExtension4 As Double
        ''' <summary>
        ''' Nothing here computes _AverageWindowUValue from the numbered DoubleGlazingUValue fields,
        ''' so it holds only what was last written to it.
        ''' </summary>
        Public _AverageWindowUValue As Double
        ''' <summary>
        ''' These RDSAP-named text fields exist beside PrimaryHeatingType2 and WaterHeatingType.
        ''' Both versions are kept and can differ.
        ''' </summary>
        Public PrimaryHeatingType2RDSAP As String
        Public WaterHeatingTypeRDSAP As String
        ''' <summary>
        ''' _PVPower is a single Double, separate from PVPower, PVPower2 and PVPower3. No code here
        ''' sums them into it, so with powers 1.5, 1.0 and 0.5 it keeps whatever was written rather
        ''' than becoming 3.0.
        ''' </summary>
        Public _PVPower As Double
        ''' <summary>
        ''' These are three independent glazing flags, and more than one can be True at once.
        ''' </summary>
        Public _TripleGlazed As Boolean
        Public _DoubleGlazed As Boolean
        Public _SecondaryGlazed As Boolean
        ''' <summary>
        ''' Roof and roof-wall areas for each part are Doubles. Those for Extension3 and Extension4
        ''' are declared after _TimerPresent rather than with the others, which has no effect on
        ''' access by name.
        ''' </summary>
        Public _RoofArea As Double
        Public _RoofAreaExtension As Double
        Public _RoofAreaExtension2 As Double
        Public _RoofWallArea As Double
        Public _RoofWallAreaExtension As Double
        Public _RoofWallAreaExtension2 As Double
        Public _TimerPresent As Boolean
        Public _RoofAreaExtension3 As Double
        Public _RoofAreaExtension4 As Double
        Public _RoofWallAreaExtension3 As Double
        Public _RoofWallAreaExtension4 As Double
        ''' <summary>
        ''' These percentages are Doubles, unlike earlier Integer percentages such as
        ''' DoubleGlazingPercentageMain, so a value like 12.5 is kept without rounding.
        ''' </summary>
        Public _ConservatoryPercentage As Double
        Public _DoorPercentage As Double
        Public _DGPercentage_D As Double
        Public _DGPercentage_O As Double
        ''' <summary>
        ''' The _FloorTypeExtension text fields exist for the four extensions only, with no
        ''' main-part counterpart.
        ''' </summary>
        Public _FloorTypeExtension As String
        Public _FloorTypeExtension2 As String
        Public _FloorTypeExtension3 As String
        Public _FloorTypeExtension4 As String
        Public _HeatSource As String
        ''' <summary>
        ''' These are four independent Booleans, two per recovery type and system number, and all
        ''' start False.
        ''' </summary>
        Public _FGHRSIllustrative1 As Boolean
        Public _FGHRSIllustrative2 As Boolean
        Public _WWHRSIllustrative1 As Boolean
        Public _WWHRSIllustrative2 As Boolean
        ''' <summary>
        ''' The assumed ground-floor insulation thickness is held as text, one field per part: main,
        ''' then Extension to Extension4. These fields are separate from the
        ''' GroundFloorInsulationThickness fields and are not filled from them here.
        ''' </summary>
        Public _GroundFloorInsulationThicknessAssumed As String
        Public _GroundFloorInsulationThicknessAssumedExtension As String
        Public _GroundFloorInsulationThicknessAssumedExtension2 As String
        Public _GroundFloorInsulationThicknessAssumedExtension3 As String
        Public _GroundFloorInsulationThicknessAssumedExtension4 As String
    End Structure
End Class
