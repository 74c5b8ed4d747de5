Option Compare Text
Imports RdSAP2009_991.SAP2009Calculations
Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

    ''' <summary>
    ''' Returns only the comma-separated "Column = value" list for one table. It has no UPDATE, SET,
    ''' table name or WHERE, so the caller supplies those. intTableNumber picks the group and
    ''' defaults to 1. Saving a whole survey takes three calls, with 1, 2 and 3.
    ''' </summary>
    Public Function FormatReducedEnergyFields(ByVal Energy As RdSAP2009Data, Optional ByVal intTableNumber As Integer = 1) As String
        ' Version 2.1 - generates a SQL string for updating all the fields from get Energy as a group
        ' Version 2.2 - new fields added

        Dim strSQL As String = Nothing

        ' strSQL is Nothing here, and the & operator treats Nothing as an empty string, so the
        ' result begins "TERValue = " with no leading comma. Every later line starts with ", ". If
        ' a field is placed first, drop its comma and give the old first line one.
        If intTableNumber = 1 Then
            ' Conversion rule for every line: text goes through sqlText, Boolean flags through
            ' BooleanToInt, dates through sqlTime, fractional numbers through Str, and whole numbers
            ' are appended with & as they stand.
            ' A new field must use the wrapper that matches its column type.
            strSQL = strSQL & "TERValue = " & Str(Energy.TERValue)
            ' Str always writes a period as the decimal separator, whatever the current culture,
            ' and puts one leading space before a value that is not negative. A TERRating of 48.5
            ' adds ", TERRating =  48.5", with two spaces after the equals sign, while -3.2 adds
            ' ", TERRating = -3.2". The extra space sits between the equals sign and the number,
            ' so the pair still reads as one assignment.
            strSQL = strSQL & ", TERRating = " & Str(Energy.TERRating)
            ' DERValue and DERRating follow the same Value then Rating pairing as TER above, and
            ' both halves go through Str. A DERValue of 21.07 is written as " 21.07", so a machine
            ' that uses a decimal comma still produces a period here and the comma-separated list
            ' keeps its shape.
            strSQL = strSQL & ", DERValue = " & Str(Energy.DERValue)
            ' Visual Basic identifiers ignore case, so Energy.DERrating reaches the same member
            ' whether it is spelled DERrating or DERRating. Only the quoted text "DERRating"
            ' reaches the output. To rename the column, change the literal. Changing the casing of
            ' the property reference alters nothing in the result.
            strSQL = strSQL & ", DERRating = " & Str(Energy.DERrating)
            ' EIValue goes through Str like the other Value fields. Its Rating partner on the next
            ' line is joined a different way, so the two columns of one pair can have different
            ' text forms in the output.
            strSQL = strSQL & ", EIValue = " & Str(Energy.EIValue)
            ' EIRating is joined with & rather than Str, so it gets no leading space and its text
            ' comes from Visual Basic's own conversion of the value. A value of 72 gives ",
            ' EIRating = 72". Any field appended this way must produce text without a comma,
            ' because a comma would split the list into an extra, nameless assignment.
            strSQL = strSQL & ", EIRating = " & Energy.EIRating
            ' EIBand is the first text column. This method adds no quote marks of its own, so any
            ' quoting or escaping the column needs comes entirely from sqlText. The same holds for
            ' every sqlText line below.
            strSQL = strSQL & ", EIBand = " & sqlText(Energy.EIBand)
            ' SAPValue goes through Str. With a value of 65.4 the fragment is ", SAPValue =
            ' 65.4". The next line pairs it with a rating joined directly, mirroring the EI pair
            ' above.
            strSQL = strSQL & ", SAPValue = " & Str(Energy.SAPValue)
            ' SAPRating is joined with &, as EIRating is. The member is spelled SAPrating here,
            ' but case does not matter to Visual Basic, so this reads the same property as any
            ' other casing would. A value of 68 gives ", SAPRating = 68".
            strSQL = strSQL & ", SAPRating = " & Energy.SAPrating
            ' SAPBand closes the three rating groups, TER, DER and EI, and SAP. Each group ends in
            ' a text band or a numeric rating, and only EI and SAP carry a band column in this
            ' list.
            strSQL = strSQL & ", SAPBand = " & sqlText(Energy.SAPBand)
            ' The two RHI figures, space heating and water heating, are numeric and go through
            ' Str. A value of 12345.6 is written as " 12345.6", with no thousands separator,
            ' because Str does not group digits.
            strSQL = strSQL & ", RHISpaceHeating = " & Str(Energy.RHISpaceHeating)
            strSQL = strSQL & ", RHIWaterHeating = " & Str(Energy.RHIWaterHeating)
            ' Three CO2 columns follow: the total, the per-square-metre figure and the KG figure.
            ' The column text uses a lower-case e in "emissions" while the property reference uses
            ' CO2Emissions. Only the column text matters to the output.
            strSQL = strSQL & ", CO2emissions = " & Str(Energy.CO2Emissions)
            strSQL = strSQL & ", CO2emissionsM2 = " & Str(Energy.CO2EmissionsM2)
            strSQL = strSQL & ", CO2emissionsKG = " & Str(Energy.CO2EmissionsKG)
            ' PrimaryEnergy and PrimaryEnergyM2 repeat the total and per-square-metre pattern of
            ' the CO2 columns, each through Str, and EnergyCost and EnergyCostM2 below follow it
            ' again.
            strSQL = strSQL & ", PrimaryEnergy = " & Str(Energy.PrimaryEnergy)
            strSQL = strSQL & ", PrimaryEnergyM2 = " & Str(Energy.PrimaryEnergyM2)
            ' EnergyCost goes through Str, so a cost of 812.5 is written as " 812.5". No currency
            ' symbol or grouping is added, so the column receives a plain number.
            strSQL = strSQL & ", EnergyCost = " & Str(Energy.EnergyCost)
            strSQL = strSQL & ", EnergyCostM2 = " & Str(Energy.EnergyCostM2)
            ' SAPversion and SAPsystem are the last two result columns before the survey details,
            ' and both are text. The column literal "SAPsystem" differs in case from the member
            ' SAPSystem. Only the literal reaches the output.
            strSQL = strSQL & ", SAPversion = " & sqlText(Energy.SAPversion)
            strSQL = strSQL & ", SAPsystem = " & sqlText(Energy.SAPSystem)
            ' Dates go through sqlTime, as BoilerDatabaseDate and EDDate do later. Appending a
            ' Date with & would give its culture-formatted text.
            strSQL = strSQL & ", SurveyDate = " & sqlTime(Energy.SurveyDate)
            ' Competency is text, while RPD and the ten Addenda values after it are joined with &
            ' as they stand. Those eleven lines therefore depend on their values converting to
            ' text without a comma.
            strSQL = strSQL & ", Competency = " & sqlText(Energy.Competency)
            ' RPD is appended with & and no wrapper. A value of 3 writes ", RPD = 3". It takes no
            ' leading space, unlike the Str fields.
            strSQL = strSQL & ", RPD = " & Energy.RPD
            ' Addenda1 to Addenda10 are ten separate numbered columns, one line each and all
            ' joined with &. Adding an eleventh means a new property, a new line here and a new
            ' column in the first table, because nothing loops over them.
            strSQL = strSQL & ", Addenda1 = " & Energy.Addenda1
            strSQL = strSQL & ", Addenda2 = " & Energy.Addenda2
            strSQL = strSQL & ", Addenda3 = " & Energy.Addenda3
            strSQL = strSQL & ", Addenda4 = " & Energy.Addenda4
            strSQL = strSQL & ", Addenda5 = " & Energy.Addenda5
            strSQL = strSQL & ", Addenda6 = " & Energy.Addenda6
            strSQL = strSQL & ", Addenda7 = " & Energy.Addenda7
            strSQL = strSQL & ", Addenda8 = " & Energy.Addenda8
            strSQL = strSQL & ", Addenda9 = " & Energy.Addenda9
            strSQL = strSQL & ", Addenda10 = " & Energy.Addenda10
            ' Region and Region2 are both text through sqlText. Region2 is a separate column, not
            ' a continuation of Region, so each must exist in the table.
            strSQL = strSQL & ", Region = " & sqlText(Energy.Region)
            strSQL = strSQL & ", Region2 = " & sqlText(Energy.Region2)
            ' TransactionType and the three DwellingType columns are all text. DwellingType1 to
            ' DwellingType3 are written in order, and each is always written, even when the value
            ' is empty.
            strSQL = strSQL & ", TransactionType = " & sqlText(Energy.TransactionType)
            strSQL = strSQL & ", DwellingType1 = " & sqlText(Energy.DwellingType1)
            strSQL = strSQL & ", DwellingType2 = " & sqlText(Energy.DwellingType2)
            strSQL = strSQL & ", DwellingType3 = " & sqlText(Energy.DwellingType3)
            ' Flags go through BooleanToInt. Appending a Boolean directly with & would produce the
            ' text True or False instead.
            strSQL = strSQL & ", WelshEPC = " & BooleanToInt(Energy.WelshEPC)
            ' ScotlandCR and ScotlandER sit next to WelshEPC, and all three go through
            ' BooleanToInt. The columns therefore receive whatever BooleanToInt returns for each
            ' flag, not the words True or False.
            strSQL = strSQL & ", ScotlandCR = " & BooleanToInt(Energy.ScotlandCR)
            strSQL = strSQL & ", ScotlandER = " & BooleanToInt(Energy.ScotlandER)
            ' There are ten age band columns: main, Extension to Extension4, then the roof and its
            ' four extensions. The unnumbered Extension suffix is the first extension, and
            ' numbering starts at 2. The walls, floors and roofs use the same convention.
            strSQL = strSQL & ", AgeBandMain = " & sqlText(Energy.AgeBandMain)
            strSQL = strSQL & ", AgeBandExtension = " & sqlText(Energy.AgeBandExtension)
            strSQL = strSQL & ", AgeBandExtension2 = " & sqlText(Energy.AgeBandExtension2)
            strSQL = strSQL & ", AgeBandExtension3 = " & sqlText(Energy.AgeBandExtension3)
            strSQL = strSQL & ", AgeBandExtension4 = " & sqlText(Energy.AgeBandExtension4)
            strSQL = strSQL & ", AgeBandRoof = " & sqlText(Energy.AgeBandRoof)
            strSQL = strSQL & ", AgeBandRoofExtension = " & sqlText(Energy.AgeBandRoofExtension)
            strSQL = strSQL & ", AgeBandRoofExtension2 = " & sqlText(Energy.AgeBandRoofExtension2)
            strSQL = strSQL & ", AgeBandRoofExtension3 = " & sqlText(Energy.AgeBandRoofExtension3)
            strSQL = strSQL & ", AgeBandRoofExtension4 = " & sqlText(Energy.AgeBandRoofExtension4)
            ' The three room and chimney counts are joined with &, so a count of 2 writes ",
            ' NoOfOpenChimneys = 2". None of them passes through Str, so none gets a leading
            ' space.
            strSQL = strSQL & ", NoOfOpenChimneys = " & Energy.NoOfOpenChimneys
            strSQL = strSQL & ", NoOfRooms = " & Energy.NoOfRooms
            strSQL = strSQL & ", NoOfHeatedRooms = " & Energy.NoOfHeatedRooms
            ' ConservatoryType is written with the first table, but the conservatory's area,
            ' perimeter, height and glazing are written only when the third table is built. Saving
            ' one conservatory therefore takes both calls.
            strSQL = strSQL & ", ConservatoryType = " & sqlText(Energy.ConservatoryType)
            ' VentilationType and TerrainType are text, written through sqlText like
            ' ConservatoryType above them.
            strSQL = strSQL & ", VentilationType = " & sqlText(Energy.VentilationType)
            strSQL = strSQL & ", TerrainType = " & sqlText(Energy.TerrainType)
            ' NoOfStoreys and the four extension storey counts are joined with &. Their suffixes
            ' run Extension, Extension2, Extension3 and Extension4, matching the age band and wall
            ' sections.
            strSQL = strSQL & ", NoOfStoreys = " & Energy.NoOfStoreys
            strSQL = strSQL & ", NoOfStoreysExtension = " & Energy.NoOfStoreysExtension
            strSQL = strSQL & ", NoOfStoreysExtension2 = " & Energy.NoOfStoreysExtension2
            strSQL = strSQL & ", NoOfStoreysExtension3 = " & Energy.NoOfStoreysExtension3
            strSQL = strSQL & ", NoOfStoreysExtension4 = " & Energy.NoOfStoreysExtension4
            ' The lighting fields NoOfLights, NoOfLEL and LELPercentage are all joined with & and
            ' not Str. A percentage of 40 writes ", LELPercentage = 40", so this line relies on
            ' the value's plain text form.
            strSQL = strSQL & ", NoOfLights = " & Energy.NoOfLights
            strSQL = strSQL & ", NoOfLEL = " & Energy.NoOfLEL
            strSQL = strSQL & ", LELPercentage = " & Energy.LELPercentage
            ' FixedAirConditioningPresent is the last general field before the ten wall sections.
            ' Anything added to the general survey data belongs above this line so that the wall
            ' sections stay together.
            strSQL = strSQL & ", FixedAirConditioningPresent = " & BooleanToInt(Energy.FixedAirConditioningPresent)
            ' The main wall section sets the field pattern that the Alt section and Extension 1 to
            ' 4, each with an Alt, repeat with a suffix. That makes ten wall sections in all, and
            ' a field added to one must be added to every section that should carry it.
            strSQL = strSQL & ", WallConstructionMain = " & sqlText(Energy.WallConstructionMain)
            strSQL = strSQL & ", WallInsulationMain = " & sqlText(Energy.WallInsulationMain)
            ' The known flag and the U-value are both written whatever the flag holds. With
            ' WallUValueKnownMain false, WallUValueMain is still written through Str, as " 0" for
            ' a zero value. Whatever reads the row decides which of the two to trust.
            strSQL = strSQL & ", WallUValueKnownMain = " & BooleanToInt(Energy.WallUValueKnownMain)
            ' WallUValueMain goes through Str. A U-value of 0.35 becomes " .35", because Str drops
            ' the leading zero of a fraction below one. The column still receives the same number.
            strSQL = strSQL & ", WallUValueMain = " & Str(Energy.WallUValueMain)
            strSQL = strSQL & ", WallUValueEvidenceMain = " & sqlText(Energy.WallUValueEvidenceMain)
            ' Insulation thickness goes through sqlText, while WallThicknessMain below is appended
            ' as a number. The same split repeats in every wall section.
            strSQL = strSQL & ", WallInsulationThicknessMain = " & sqlText(Energy.WallInsulationThicknessMain)
            strSQL = strSQL & ", WallInsulationEvidenceMain = " & sqlText(Energy.WallInsulationEvidenceMain)
            ' WallThicknessKnownMain and WallThicknessMain form the same known-flag and value pair
            ' as the U-value fields. A thickness of 300 is written by Str as " 300".
            strSQL = strSQL & ", WallThicknessKnownMain = " & BooleanToInt(Energy.WallThicknessKnownMain)
            strSQL = strSQL & ", WallThicknessMain = " & Str(Energy.WallThicknessMain)
            ' WallDryLiningPresentMain is the last field of the main section. The Alt section that
            ' follows starts again at construction with the suffix Alt.
            strSQL = strSQL & ", WallDryLiningPresentMain = " & BooleanToInt(Energy.WallDryLiningPresentMain)
            ' The main alternative wall section has the same first nine fields as the main wall,
            ' then the area and sheltered columns that only it carries. That gives 12 assignments
            ' against the main section's 10.
            strSQL = strSQL & ", WallConstructionAlt = " & sqlText(Energy.WallConstructionAlt)
            strSQL = strSQL & ", WallInsulationAlt = " & sqlText(Energy.WallInsulationAlt)
            strSQL = strSQL & ", WallUValueKnownAlt = " & BooleanToInt(Energy.WallUValueKnownAlt)
            ' WallUValueAlt through Str. A value of 1.7 writes ", WallUValueAlt =  1.7".
            strSQL = strSQL & ", WallUValueAlt = " & Str(Energy.WallUValueAlt)
            strSQL = strSQL & ", WallUValueEvidenceAlt = " & sqlText(Energy.WallUValueEvidenceAlt)
            strSQL = strSQL & ", WallInsulationThicknessAlt = " & sqlText(Energy.WallInsulationThicknessAlt)
            strSQL = strSQL & ", WallInsulationEvidenceAlt = " & sqlText(Energy.WallInsulationEvidenceAlt)
            strSQL = strSQL & ", WallThicknessKnownAlt = " & BooleanToInt(Energy.WallThicknessKnownAlt)
            strSQL = strSQL & ", WallThicknessAlt = " & Str(Energy.WallThicknessAlt)
            ' Only the Alt sections carry a wall area column. The main and extension sections take
            ' no area here.
            strSQL = strSQL & ", WallAreaAlt = " & Str(Energy.WallAreaAlt)
            strSQL = strSQL & ", WallDryLiningPresentAlt = " & BooleanToInt(Energy.WallDryLiningPresentAlt)
            ' WallShelteredAlt exists only for the main alternative wall. The extension Alt
            ' sections have no sheltered column, so adding this field to one section does not add
            ' it to the others.
            strSQL = strSQL & ", WallShelteredAlt = " & BooleanToInt(Energy.WallShelteredAlt)
            ' Extension 1 wall section. The main-wall fields repeat with the suffix Extension, and
            ' the Alt section after it adds WallAreaExtensionAlt.
            strSQL = strSQL & ", WallConstructionExtension = " & sqlText(Energy.WallConstructionExtension)
            strSQL = strSQL & ", WallInsulationExtension = " & sqlText(Energy.WallInsulationExtension)
            strSQL = strSQL & ", WallUValueKnownExtension = " & BooleanToInt(Energy.WallUValueKnownExtension)
            ' WallUValueExtension goes through Str, and its known flag on the line above through
            ' BooleanToInt, the same split as in the main section.
            strSQL = strSQL & ", WallUValueExtension = " & Str(Energy.WallUValueExtension)
            strSQL = strSQL & ", WallUValueEvidenceExtension = " & sqlText(Energy.WallUValueEvidenceExtension)
            strSQL = strSQL & ", WallInsulationThicknessExtension = " & sqlText(Energy.WallInsulationThicknessExtension)
            strSQL = strSQL & ", WallInsulationEvidenceExtension = " & sqlText(Energy.WallInsulationEvidenceExtension)
            strSQL = strSQL & ", WallThicknessKnownExtension = " & BooleanToInt(Energy.WallThicknessKnownExtension)
            strSQL = strSQL & ", WallThicknessExtension = " & Str(Energy.WallThicknessExtension)
            strSQL = strSQL & ", WallDryLiningPresentExtension = " & BooleanToInt(Energy.WallDryLiningPresentExtension)
            ' The ExtensionAlt suffix puts Alt after the extension number. The same order holds
            ' for Extension2Alt to Extension4Alt, so a column name for extension 3's alternative
            ' wall ends in Extension3Alt.
            strSQL = strSQL & ", WallConstructionExtensionAlt = " & sqlText(Energy.WallConstructionExtensionAlt)
            strSQL = strSQL & ", WallInsulationExtensionAlt = " & sqlText(Energy.WallInsulationExtensionAlt)
            strSQL = strSQL & ", WallUValueKnownExtensionAlt = " & BooleanToInt(Energy.WallUValueKnownExtensionAlt)
            strSQL = strSQL & ", WallUValueExtensionAlt = " & Str(Energy.WallUValueExtensionAlt)
            strSQL = strSQL & ", WallUValueEvidenceExtensionAlt = " & sqlText(Energy.WallUValueEvidenceExtensionAlt)
            strSQL = strSQL & ", WallInsulationThicknessExtensionAlt = " & sqlText(Energy.WallInsulationThicknessExtensionAlt)
            strSQL = strSQL & ", WallInsulationEvidenceExtensionAlt = " & sqlText(Energy.WallInsulationEvidenceExtensionAlt)
            strSQL = strSQL & ", WallThicknessKnownExtensionAlt = " & BooleanToInt(Energy.WallThicknessKnownExtensionAlt)
            strSQL = strSQL & ", WallThicknessExtensionAlt = " & Str(Energy.WallThicknessExtensionAlt)
            ' WallAreaExtensionAlt goes through Str. An area of 12.25 writes ",
            ' WallAreaExtensionAlt =  12.25". The Extension section just above has no area line.
            strSQL = strSQL & ", WallAreaExtensionAlt = " & Str(Energy.WallAreaExtensionAlt)
            strSQL = strSQL & ", WallDryLiningPresentExtensionAlt = " & BooleanToInt(Energy.WallDryLiningPresentExtensionAlt)
            ' Extensions 2, 3 and 4 follow the same pattern, with suffixes Extension2, Extension3
            ' and Extension4, each followed by its Alt section.
            strSQL = strSQL & ", WallConstructionExtension2 = " & sqlText(Energy.WallConstructionExtension2)
            strSQL = strSQL & ", WallInsulationExtension2 = " & sqlText(Energy.WallInsulationExtension2)
            strSQL = strSQL & ", WallUValueKnownExtension2 = " & BooleanToInt(Energy.WallUValueKnownExtension2)
            strSQL = strSQL & ", WallUValueExtension2 = " & Str(Energy.WallUValueExtension2)
            strSQL = strSQL & ", WallUValueEvidenceExtension2 = " & sqlText(Energy.WallUValueEvidenceExtension2)
            strSQL = strSQL & ", WallInsulationThicknessExtension2 = " & sqlText(Energy.WallInsulationThicknessExtension2)
            strSQL = strSQL & ", WallInsulationEvidenceExtension2 = " & sqlText(Energy.WallInsulationEvidenceExtension2)
            strSQL = strSQL & ", WallThicknessKnownExtension2 = " & BooleanToInt(Energy.WallThicknessKnownExtension2)
            strSQL = strSQL & ", WallThicknessExtension2 = " & Str(Energy.WallThicknessExtension2)
            strSQL = strSQL & ", WallDryLiningPresentExtension2 = " & BooleanToInt(Energy.WallDryLiningPresentExtension2)
            ' Extension2Alt repeats the 11 fields of ExtensionAlt in the same order, including
            ' WallAreaExtension2Alt. It has no sheltered column.
            strSQL = strSQL & ", WallConstructionExtension2Alt = " & sqlText(Energy.WallConstructionExtension2Alt)
            strSQL = strSQL & ", WallInsulationExtension2Alt = " & sqlText(Energy.WallInsulationExtension2Alt)
            strSQL = strSQL & ", WallUValueKnownExtension2Alt = " & BooleanToInt(Energy.WallUValueKnownExtension2Alt)
            strSQL = strSQL & ", WallUValueExtension2Alt = " & Str(Energy.WallUValueExtension2Alt)
            strSQL = strSQL & ", WallUValueEvidenceExtension2Alt = " & sqlText(Energy.WallUValueEvidenceExtension2Alt)
            strSQL = strSQL & ", WallInsulationThicknessExtension2Alt = " & sqlText(Energy.WallInsulationThicknessExtension2Alt)
            strSQL = strSQL & ", WallInsulationEvidenceExtension2Alt = " & sqlText(Energy.WallInsulationEvidenceExtension2Alt)
            strSQL = strSQL & ", WallThicknessKnownExtension2Alt = " & BooleanToInt(Energy.WallThicknessKnownExtension2Alt)
            strSQL = strSQL & ", WallThicknessExtension2Alt = " & Str(Energy.WallThicknessExtension2Alt)
            strSQL = strSQL & ", WallAreaExtension2Alt = " & Str(Energy.WallAreaExtension2Alt)
            strSQL = strSQL & ", WallDryLiningPresentExtension2Alt = " & BooleanToInt(Energy.WallDryLiningPresentExtension2Alt)
            ' Extension 3 starts here with the same 10 fields as the main wall, followed by its
            ' 11-field Alt section.
            strSQL = strSQL & ", WallConstructionExtension3 = " & sqlText(Energy.WallConstructionExtension3)
            strSQL = strSQL & ", WallInsulationExtension3 = " & sqlText(Energy.WallInsulationExtension3)
            strSQL = strSQL & ", WallUValueKnownExtension3 = " & BooleanToInt(Energy.WallUValueKnownExtension3)
            strSQL = strSQL & ", WallUValueExtension3 = " & Str(Energy.WallUValueExtension3)
            strSQL = strSQL & ", WallUValueEvidenceExtension3 = " & sqlText(Energy.WallUValueEvidenceExtension3)
            strSQL = strSQL & ", WallInsulationThicknessExtension3 = " & sqlText(Energy.WallInsulationThicknessExtension3)
            strSQL = strSQL & ", WallInsulationEvidenceExtension3 = " & sqlText(Energy.WallInsulationEvidenceExtension3)
            strSQL = strSQL & ", WallThicknessKnownExtension3 = " & BooleanToInt(Energy.WallThicknessKnownExtension3)
            strSQL = strSQL & ", WallThicknessExtension3 = " & Str(Energy.WallThicknessExtension3)
            strSQL = strSQL & ", WallDryLiningPresentExtension3 = " & BooleanToInt(Energy.WallDryLiningPresentExtension3)
            ' The Extension3Alt section, 11 fields ending with area and dry lining.
            strSQL = strSQL & ", WallConstructionExtension3Alt = " & sqlText(Energy.WallConstructionExtension3Alt)
            strSQL = strSQL & ", WallInsulationExtension3Alt = " & sqlText(Energy.WallInsulationExtension3Alt)
            strSQL = strSQL & ", WallUValueKnownExtension3Alt = " & BooleanToInt(Energy.WallUValueKnownExtension3Alt)
            strSQL = strSQL & ", WallUValueExtension3Alt = " & Str(Energy.WallUValueExtension3Alt)
            strSQL = strSQL & ", WallUValueEvidenceExtension3Alt = " & sqlText(Energy.WallUValueEvidenceExtension3Alt)
            strSQL = strSQL & ", WallInsulationThicknessExtension3Alt = " & sqlText(Energy.WallInsulationThicknessExtension3Alt)
            strSQL = strSQL & ", WallInsulationEvidenceExtension3Alt = " & sqlText(Energy.WallInsulationEvidenceExtension3Alt)
            strSQL = strSQL & ", WallThicknessKnownExtension3Alt = " & BooleanToInt(Energy.WallThicknessKnownExtension3Alt)
            strSQL = strSQL & ", WallThicknessExtension3Alt = " & Str(Energy.WallThicknessExtension3Alt)
            strSQL = strSQL & ", WallAreaExtension3Alt = " & Str(Energy.WallAreaExtension3Alt)
            strSQL = strSQL & ", WallDryLiningPresentExtension3Alt = " & BooleanToInt(Energy.WallDryLiningPresentExtension3Alt)
            ' Extension 4 is the last wall section. Its 10 fields and the 11 of Extension4Alt
            ' close the first table's list.
            strSQL = strSQL & ", WallConstructionExtension4 = " & sqlText(Energy.WallConstructionExtension4)
            strSQL = strSQL & ", WallInsulationExtension4 = " & sqlText(Energy.WallInsulationExtension4)
            strSQL = strSQL & ", WallUValueKnownExtension4 = " & BooleanToInt(Energy.WallUValueKnownExtension4)
            strSQL = strSQL & ", WallUValueExtension4 = " & Str(Energy.WallUValueExtension4)
            strSQL = strSQL & ", WallUValueEvidenceExtension4 = " & sqlText(Energy.WallUValueEvidenceExtension4)
            strSQL = strSQL & ", WallInsulationThicknessExtension4 = " & sqlText(Energy.WallInsulationThicknessExtension4)
            strSQL = strSQL & ", WallInsulationEvidenceExtension4 = " & sqlText(Energy.WallInsulationEvidenceExtension4)
            strSQL = strSQL & ", WallThicknessKnownExtension4 = " & BooleanToInt(Energy.WallThicknessKnownExtension4)
            strSQL = strSQL & ", WallThicknessExtension4 = " & Str(Energy.WallThicknessExtension4)
            strSQL = strSQL & ", WallDryLiningPresentExtension4 = " & BooleanToInt(Energy.WallDryLiningPresentExtension4)
            strSQL = strSQL & ", WallConstructionExtension4Alt = " & sqlText(Energy.WallConstructionExtension4Alt)
            strSQL = strSQL & ", WallInsulationExtension4Alt = " & sqlText(Energy.WallInsulationExtension4Alt)
            strSQL = strSQL & ", WallUValueKnownExtension4Alt = " & BooleanToInt(Energy.WallUValueKnownExtension4Alt)
            strSQL = strSQL & ", WallUValueExtension4Alt = " & Str(Energy.WallUValueExtension4Alt)
            strSQL = strSQL & ", WallUValueEvidenceExtension4Alt = " & sqlText(Energy.WallUValueEvidenceExtension4Alt)
            strSQL = strSQL & ", WallInsulationThicknessExtension4Alt = " & sqlText(Energy.WallInsulationThicknessExtension4Alt)
            strSQL = strSQL & ", WallInsulationEvidenceExtension4Alt = " & sqlText(Energy.WallInsulationEvidenceExtension4Alt)
            strSQL = strSQL & ", WallThicknessKnownExtension4Alt = " & BooleanToInt(Energy.WallThicknessKnownExtension4Alt)
            strSQL = strSQL & ", WallThicknessExtension4Alt = " & Str(Energy.WallThicknessExtension4Alt)
            strSQL = strSQL & ", WallAreaExtension4Alt = " & Str(Energy.WallAreaExtension4Alt)
            ' This is the final assignment of the first table. Nothing is appended after it, so
            ' the returned text ends with the value from BooleanToInt and has no trailing comma.
            strSQL = strSQL & ", WallDryLiningPresentExtension4Alt = " & BooleanToInt(Energy.WallDryLiningPresentExtension4Alt)
        End If

        ' Same first-field rule as table 1: this line has no leading comma. The three blocks test
        ' different values, so exactly one runs or none does.
        If intTableNumber = 2 Then
            ' WindowAreaMain goes through sqlText, while the numbered WindowArea1 to WindowArea12
            ' in the loop are appended raw. Keep each wrapper matched to how its own column stores
            ' the value.
            strSQL = strSQL & "WindowAreaMain = " & sqlText(Energy.WindowAreaMain)
            ' The main glazing fields come first: a multiple-glazing flag, then a percentage
            ' joined with &. A percentage of 80 writes ", DoubleGlazingPercentageMain = 80".
            strSQL = strSQL & ", DoubleGlazingMultipleMain = " & BooleanToInt(Energy.DoubleGlazingMultipleMain)
            strSQL = strSQL & ", DoubleGlazingPercentageMain = " & Energy.DoubleGlazingPercentageMain
            ' These unnumbered DoubleGlazing known, U-value, G-value and source columns hold one
            ' set of values for the whole dwelling. The numbered set written inside the loop holds
            ' one per window.
            strSQL = strSQL & ", DoubleGlazingValuesKnown = " & BooleanToInt(Energy.DoubleGlazingValuesKnown)
            ' DoubleGlazingUValue goes through Str. A value of 2.8 is written as " 2.8", and a
            ' G-value of 0.72 on the next line as " .72".
            strSQL = strSQL & ", DoubleGlazingUValue = " & Str(Energy.DoubleGlazingUValue)
            strSQL = strSQL & ", DoubleGlazingGValue = " & Str(Energy.DoubleGlazingGValue)
            strSQL = strSQL & ", DoubleGlazingSource = " & sqlText(Energy.DoubleGlazingSource)
            ' The type and installed columns for the main glazing are both text.
            ' DoubleGlazingInstalledMain goes through sqlText, not sqlTime, so it is stored as
            ' text and not as a date.
            strSQL = strSQL & ", DoubleGlazingTypeMain = " & sqlText(Energy.DoubleGlazingTypeMain)
            strSQL = strSQL & ", DoubleGlazingInstalledMain = " & sqlText(Energy.DoubleGlazingInstalledMain)

            ' Each pass changes the Energy object passed in. pSelectedIndex is set first, and the
            ' p-prefixed properties are read only after it, so keep the assignment at the top of
            ' the loop. The last value assigned is 12, and it stays on Energy after this call
            ' returns.
            Dim Index As Integer = 1
            ' The window count is fixed at 12 whatever Energy holds. Each pass writes 9 columns,
            ' so the loop adds 12 x 9 = 108 assignments, and the table must have all of them, from
            ' WindowLocation1 to Rooflight12.
            For Index = 1 To 12
                ' Each pass sets pSelectedIndex before any p property is read, and all nine reads
                ' in the pass use that one index. With Index 5, every value in the pass comes from
                ' whatever Energy returns while pSelectedIndex is 5, and all nine column names end
                ' in 5.
                Energy.pSelectedIndex = Index
                ' The column name takes its number from Index, not from Energy. On pass 3 this
                ' writes "WindowLocation3 = " followed by the value read while pSelectedIndex is
                ' 3.
                strSQL = strSQL & ", WindowLocation" & Index & " = " & sqlText(Energy.pWindowLocation)
                ' WindowOrientation follows WindowLocation in each pass. The nine per-window
                ' columns are always written in the same order: location, orientation, four
                ' glazing values, type, area and rooflight.
                strSQL = strSQL & ", WindowOrientation" & Index & " = " & sqlText(Energy.pWindowOrientation)
                ' DoubleGlazingValuesKnown1 to DoubleGlazingValuesKnown12 are separate columns
                ' from the unnumbered DoubleGlazingValuesKnown above. Both can appear in one list
                ' without naming a column twice. The same applies to the U-value, G-value and
                ' source columns.
                strSQL = strSQL & ", DoubleGlazingValuesKnown" & Index & " = " & BooleanToInt(Energy.pDoubleGlazingValuesKnown)
                ' The per-window U-value and G-value go through Str, so a window U-value of 1.4 on
                ' pass 2 writes ", DoubleGlazingUValue2 =  1.4".
                strSQL = strSQL & ", DoubleGlazingUValue" & Index & " = " & Str(Energy.pDoubleGlazingUValue)
                strSQL = strSQL & ", DoubleGlazingGValue" & Index & " = " & Str(Energy.pDoubleGlazingGValue)
                strSQL = strSQL & ", DoubleGlazingSource" & Index & " = " & sqlText(Energy.pDoubleGlazingSource)
                ' WindowType is text for each window. Its column name is built from Index like the
                ' others, so on pass 12 it becomes WindowType12.
                strSQL = strSQL & ", WindowType" & Index & " = " & sqlText(Energy.pWindowType)
                ' Each numbered window area passes through Str. An area of 1.75 on pass 1 gives ",
                ' WindowArea1 =  1.75". The main window area above it goes through sqlText.
                strSQL = strSQL & ", WindowArea" & Index & " = " & Str(Energy.pWindowArea)
                ' Rooflight is the last column of each pass. After pass 12 the next fragment
                ' begins with its own ", ", so the loop's output joins cleanly to the door fields.
                strSQL = strSQL & ", Rooflight" & Index & " = " & BooleanToInt(Energy.pRooflight)
            Next

            ' PercentDraughtStripped and the two door counts are joined with &. Twelve doors with
            ' three insulated write ", NoOfDoors = 12, NoOfInsulatedDoors = 3".
            strSQL = strSQL & ", PercentDraughtStripped = " & Energy.PercentDraughtStripped
            strSQL = strSQL & ", NoOfDoors = " & Energy.NoOfDoors
            strSQL = strSQL & ", NoOfInsulatedDoors = " & Energy.NoOfInsulatedDoors
            ' DoorsUValue goes through Str, while DoorsInsulationEvidence on the next line is
            ' text.
            strSQL = strSQL & ", DoorsUValue = " & Str(Energy.DoorsUValue)
            strSQL = strSQL & ", DoorsInsulationEvidence = " & sqlText(Energy.DoorsInsulationEvidence)
            ' The floor fields form five groups: the main dwelling, then Extension 1 to 4. Each
            ' group has the same 15 fields in the same order, ground floor first and exposed floor
            ' second.
            strSQL = strSQL & ", GroundFloorType = " & sqlText(Energy.GroundFloorType)
            ' The ground floor construction and insulation are text, like the floor type above
            ' them. The U-value known flag and U-value that follow use the same flag and Str pair
            ' as the walls.
            strSQL = strSQL & ", GroundFloorConstruction = " & sqlText(Energy.GroundFloorConstruction)
            strSQL = strSQL & ", GroundFloorInsulation = " & sqlText(Energy.GroundFloorInsulation)
            strSQL = strSQL & ", GroundFloorUValueKnown = " & BooleanToInt(Energy.GroundFloorUValueKnown)
            strSQL = strSQL & ", GroundFloorUValue = " & Str(Energy.GroundFloorUValue)
            strSQL = strSQL & ", GroundFloorUValueEvidence = " & sqlText(Energy.GroundFloorUValueEvidence)
            ' GroundFloorInsulationThickness is text through sqlText, as wall and roof insulation
            ' thickness are.
            strSQL = strSQL & ", GroundFloorInsulationThickness = " & sqlText(Energy.GroundFloorInsulationThickness)
            strSQL = strSQL & ", GroundFloorInsulationEvidence = " & sqlText(Energy.GroundFloorInsulationEvidence)
            ' ExposedFloorLevel is appended as a number, while the exposed floor type, insulation
            ' and evidence go through sqlText.
            strSQL = strSQL & ", ExposedFloorLevel = " & Energy.ExposedFloorLevel
            ' The exposed floor type, insulation and evidence are text, while its U-value known
            ' flag and U-value below use BooleanToInt and Str.
            strSQL = strSQL & ", ExposedFloorType = " & sqlText(Energy.ExposedFloorType)
            strSQL = strSQL & ", ExposedFloorInsulation = " & sqlText(Energy.ExposedFloorInsulation)
            strSQL = strSQL & ", ExposedFloorInsulationEvidence = " & sqlText(Energy.ExposedFloorInsulationEvidence)
            strSQL = strSQL & ", ExposedFloorUValueKnown = " & BooleanToInt(Energy.ExposedFloorUValueKnown)
            ' ExposedFloorUValue through Str. With 0.25 the fragment is ", ExposedFloorUValue =
            ' .25", as Str omits the leading zero.
            strSQL = strSQL & ", ExposedFloorUValue = " & Str(Energy.ExposedFloorUValue)
            strSQL = strSQL & ", ExposedFloorUValueEvidence = " & sqlText(Energy.ExposedFloorUValueEvidence)

            ' Extension 1 floor group, the same 15 fields as the main group with the suffix
            ' Extension.
            strSQL = strSQL & ", GroundFloorTypeExtension = " & sqlText(Energy.GroundFloorTypeExtension)
            strSQL = strSQL & ", GroundFloorConstructionExtension = " & sqlText(Energy.GroundFloorConstructionExtension)
            strSQL = strSQL & ", GroundFloorInsulationExtension = " & sqlText(Energy.GroundFloorInsulationExtension)
            strSQL = strSQL & ", GroundFloorUValueKnownExtension = " & BooleanToInt(Energy.GroundFloorUValueKnownExtension)
            strSQL = strSQL & ", GroundFloorUValueExtension = " & Str(Energy.GroundFloorUValueExtension)
            strSQL = strSQL & ", GroundFloorUValueEvidenceExtension = " & sqlText(Energy.GroundFloorUValueEvidenceExtension)
            strSQL = strSQL & ", GroundFloorInsulationThicknessExtension = " & sqlText(Energy.GroundFloorInsulationThicknessExtension)
            strSQL = strSQL & ", GroundFloorInsulationEvidenceExtension = " & sqlText(Energy.GroundFloorInsulationEvidenceExtension)
            ' ExposedFloorLevelExtension is joined with &, like the main ExposedFloorLevel. A
            ' level of 1 writes ", ExposedFloorLevelExtension = 1".
            strSQL = strSQL & ", ExposedFloorLevelExtension = " & Energy.ExposedFloorLevelExtension
            strSQL = strSQL & ", ExposedFloorTypeExtension = " & sqlText(Energy.ExposedFloorTypeExtension)
            strSQL = strSQL & ", ExposedFloorInsulationExtension = " & sqlText(Energy.ExposedFloorInsulationExtension)
            strSQL = strSQL & ", ExposedFloorInsulationEvidenceExtension = " & sqlText(Energy.ExposedFloorInsulationEvidenceExtension)
            strSQL = strSQL & ", ExposedFloorUValueKnownExtension = " & BooleanToInt(Energy.ExposedFloorUValueKnownExtension)
            strSQL = strSQL & ", ExposedFloorUValueExtension = " & Str(Energy.ExposedFloorUValueExtension)
            strSQL = strSQL & ", ExposedFloorUValueEvidenceExtension = " & sqlText(Energy.ExposedFloorUValueEvidenceExtension)

            ' Extensions 2, 3 and 4 floor groups follow, with suffixes Extension2 to Extension4.
            strSQL = strSQL & ", GroundFloorTypeExtension2 = " & sqlText(Energy.GroundFloorTypeExtension2)
            strSQL = strSQL & ", GroundFloorConstructionExtension2 = " & sqlText(Energy.GroundFloorConstructionExtension2)
            strSQL = strSQL & ", GroundFloorInsulationExtension2 = " & sqlText(Energy.GroundFloorInsulationExtension2)
            strSQL = strSQL & ", GroundFloorUValueKnownExtension2 = " & BooleanToInt(Energy.GroundFloorUValueKnownExtension2)
            strSQL = strSQL & ", GroundFloorUValueExtension2 = " & Str(Energy.GroundFloorUValueExtension2)
            strSQL = strSQL & ", GroundFloorUValueEvidenceExtension2 = " & sqlText(Energy.GroundFloorUValueEvidenceExtension2)
            strSQL = strSQL & ", GroundFloorInsulationThicknessExtension2 = " & sqlText(Energy.GroundFloorInsulationThicknessExtension2)
            strSQL = strSQL & ", GroundFloorInsulationEvidenceExtension2 = " & sqlText(Energy.GroundFloorInsulationEvidenceExtension2)
            strSQL = strSQL & ", ExposedFloorLevelExtension2 = " & Energy.ExposedFloorLevelExtension2
            strSQL = strSQL & ", ExposedFloorTypeExtension2 = " & sqlText(Energy.ExposedFloorTypeExtension2)
            strSQL = strSQL & ", ExposedFloorInsulationExtension2 = " & sqlText(Energy.ExposedFloorInsulationExtension2)
            strSQL = strSQL & ", ExposedFloorInsulationEvidenceExtension2 = " & sqlText(Energy.ExposedFloorInsulationEvidenceExtension2)
            strSQL = strSQL & ", ExposedFloorUValueKnownExtension2 = " & BooleanToInt(Energy.ExposedFloorUValueKnownExtension2)
            strSQL = strSQL & ", ExposedFloorUValueExtension2 = " & Str(Energy.ExposedFloorUValueExtension2)
            strSQL = strSQL & ", ExposedFloorUValueEvidenceExtension2 = " & sqlText(Energy.ExposedFloorUValueEvidenceExtension2)

            ' The Extension 3 floor group has the same 15 fields in the same order, ground floor
            ' first.
            strSQL = strSQL & ", GroundFloorTypeExtension3 = " & sqlText(Energy.GroundFloorTypeExtension3)
            strSQL = strSQL & ", GroundFloorConstructionExtension3 = " & sqlText(Energy.GroundFloorConstructionExtension3)
            strSQL = strSQL & ", GroundFloorInsulationExtension3 = " & sqlText(Energy.GroundFloorInsulationExtension3)
            strSQL = strSQL & ", GroundFloorUValueKnownExtension3 = " & BooleanToInt(Energy.GroundFloorUValueKnownExtension3)
            strSQL = strSQL & ", GroundFloorUValueExtension3 = " & Str(Energy.GroundFloorUValueExtension3)
            strSQL = strSQL & ", GroundFloorUValueEvidenceExtension3 = " & sqlText(Energy.GroundFloorUValueEvidenceExtension3)
            strSQL = strSQL & ", GroundFloorInsulationThicknessExtension3 = " & sqlText(Energy.GroundFloorInsulationThicknessExtension3)
            strSQL = strSQL & ", GroundFloorInsulationEvidenceExtension3 = " & sqlText(Energy.GroundFloorInsulationEvidenceExtension3)
            strSQL = strSQL & ", ExposedFloorLevelExtension3 = " & Energy.ExposedFloorLevelExtension3
            strSQL = strSQL & ", ExposedFloorTypeExtension3 = " & sqlText(Energy.ExposedFloorTypeExtension3)
            strSQL = strSQL & ", ExposedFloorInsulationExtension3 = " & sqlText(Energy.ExposedFloorInsulationExtension3)
            strSQL = strSQL & ", ExposedFloorInsulationEvidenceExtension3 = " & sqlText(Energy.ExposedFloorInsulationEvidenceExtension3)
            strSQL = strSQL & ", ExposedFloorUValueKnownExtension3 = " & BooleanToInt(Energy.ExposedFloorUValueKnownExtension3)
            strSQL = strSQL & ", ExposedFloorUValueExtension3 = " & Str(Energy.ExposedFloorUValueExtension3)
            strSQL = strSQL & ", ExposedFloorUValueEvidenceExtension3 = " & sqlText(Energy.ExposedFloorUValueEvidenceExtension3)

            ' The Extension 4 floor group is the last of five. The five groups give 5 x 15 = 75
            ' floor assignments in the second table.
            strSQL = strSQL & ", GroundFloorTypeExtension4 = " & sqlText(Energy.GroundFloorTypeExtension4)
            strSQL = strSQL & ", GroundFloorConstructionExtension4 = " & sqlText(Energy.GroundFloorConstructionExtension4)
            strSQL = strSQL & ", GroundFloorInsulationExtension4 = " & sqlText(Energy.GroundFloorInsulationExtension4)
            strSQL = strSQL & ", GroundFloorUValueKnownExtension4 = " & BooleanToInt(Energy.GroundFloorUValueKnownExtension4)
            strSQL = strSQL & ", GroundFloorUValueExtension4 = " & Str(Energy.GroundFloorUValueExtension4)
            strSQL = strSQL & ", GroundFloorUValueEvidenceExtension4 = " & sqlText(Energy.GroundFloorUValueEvidenceExtension4)
            strSQL = strSQL & ", GroundFloorInsulationThicknessExtension4 = " & sqlText(Energy.GroundFloorInsulationThicknessExtension4)
            strSQL = strSQL & ", GroundFloorInsulationEvidenceExtension4 = " & sqlText(Energy.GroundFloorInsulationEvidenceExtension4)
            strSQL = strSQL & ", ExposedFloorLevelExtension4 = " & Energy.ExposedFloorLevelExtension4
            strSQL = strSQL & ", ExposedFloorTypeExtension4 = " & sqlText(Energy.ExposedFloorTypeExtension4)
            strSQL = strSQL & ", ExposedFloorInsulationExtension4 = " & sqlText(Energy.ExposedFloorInsulationExtension4)
            strSQL = strSQL & ", ExposedFloorInsulationEvidenceExtension4 = " & sqlText(Energy.ExposedFloorInsulationEvidenceExtension4)
            strSQL = strSQL & ", ExposedFloorUValueKnownExtension4 = " & BooleanToInt(Energy.ExposedFloorUValueKnownExtension4)
            strSQL = strSQL & ", ExposedFloorUValueExtension4 = " & Str(Energy.ExposedFloorUValueExtension4)
            ' ExposedFloorUValueEvidenceExtension4 ends the floor fields. The roof groups follow
            ' directly.
            strSQL = strSQL & ", ExposedFloorUValueEvidenceExtension4 = " & sqlText(Energy.ExposedFloorUValueEvidenceExtension4)

            ' The roof fields form five groups: main, then Extension 1 to 4. Each has 9 fields,
            ' with access and extra insulation stored as flags.
            strSQL = strSQL & ", RoofConstructionMain = " & sqlText(Energy.RoofConstructionMain)
            ' RoofAccessMain goes through BooleanToInt, so a roof access answer is stored as a
            ' flag value, not as text.
            strSQL = strSQL & ", RoofAccessMain = " & BooleanToInt(Energy.RoofAccessMain)
            strSQL = strSQL & ", RoofInsulationTypeMain = " & sqlText(Energy.RoofInsulationTypeMain)
            strSQL = strSQL & ", RoofUValueKnownMain = " & BooleanToInt(Energy.RoofUValueKnownMain)
            ' RoofUValueMain through Str. A value of 0.16 writes " .16".
            strSQL = strSQL & ", RoofUValueMain = " & Str(Energy.RoofUValueMain)
            strSQL = strSQL & ", RoofUValueEvidenceMain = " & sqlText(Energy.RoofUValueEvidenceMain)
            ' Roof insulation thickness is text through sqlText here, as it is in every roof
            ' group.
            strSQL = strSQL & ", RoofInsulationThicknessMain = " & sqlText(Energy.RoofInsulationThicknessMain)
            ' RoofInsulationExtraMain is a flag and sits between the thickness and evidence
            ' columns in every roof group.
            strSQL = strSQL & ", RoofInsulationExtraMain = " & BooleanToInt(Energy.RoofInsulationExtraMain)
            strSQL = strSQL & ", RoofInsulationEvidenceMain = " & sqlText(Energy.RoofInsulationEvidenceMain)

            ' The Extension 1 roof group has the same 9 fields in the main group's order.
            strSQL = strSQL & ", RoofConstructionExtension = " & sqlText(Energy.RoofConstructionExtension)
            strSQL = strSQL & ", RoofAccessExtension = " & BooleanToInt(Energy.RoofAccessExtension)
            strSQL = strSQL & ", RoofInsulationTypeExtension = " & sqlText(Energy.RoofInsulationTypeExtension)
            strSQL = strSQL & ", RoofUValueKnownExtension = " & BooleanToInt(Energy.RoofUValueKnownExtension)
            strSQL = strSQL & ", RoofUValueExtension = " & Str(Energy.RoofUValueExtension)
            strSQL = strSQL & ", RoofUValueEvidenceExtension = " & sqlText(Energy.RoofUValueEvidenceExtension)
            strSQL = strSQL & ", RoofInsulationThicknessExtension = " & sqlText(Energy.RoofInsulationThicknessExtension)
            strSQL = strSQL & ", RoofInsulationExtraExtension = " & BooleanToInt(Energy.RoofInsulationExtraExtension)
            strSQL = strSQL & ", RoofInsulationEvidenceExtension = " & sqlText(Energy.RoofInsulationEvidenceExtension)

            ' In this roof group RoofAccessExtension2 comes before RoofConstructionExtension2,
            ' unlike the other roof groups. Each column is named once, so the order of assignments
            ' within the list does not change the stored result.
            strSQL = strSQL & ", RoofAccessExtension2 = " & BooleanToInt(Energy.RoofAccessExtension2)
            strSQL = strSQL & ", RoofConstructionExtension2 = " & sqlText(Energy.RoofConstructionExtension2)
            strSQL = strSQL & ", RoofInsulationTypeExtension2 = " & sqlText(Energy.RoofInsulationTypeExtension2)
            strSQL = strSQL & ", RoofUValueKnownExtension2 = " & BooleanToInt(Energy.RoofUValueKnownExtension2)
            strSQL = strSQL & ", RoofUValueExtension2 = " & Str(Energy.RoofUValueExtension2)
            strSQL = strSQL & ", RoofUValueEvidenceExtension2 = " & sqlText(Energy.RoofUValueEvidenceExtension2)
            strSQL = strSQL & ", RoofInsulationThicknessExtension2 = " & sqlText(Energy.RoofInsulationThicknessExtension2)
            strSQL = strSQL & ", RoofInsulationExtraExtension2 = " & BooleanToInt(Energy.RoofInsulationExtraExtension2)
            strSQL = strSQL & ", RoofInsulationEvidenceExtension2 = " & sqlText(Energy.RoofInsulationEvidenceExtension2)

            ' The Extension 3 roof group returns to the main order, with construction before
            ' access.
            strSQL = strSQL & ", RoofConstructionExtension3 = " & sqlText(Energy.RoofConstructionExtension3)
            strSQL = strSQL & ", RoofAccessExtension3 = " & BooleanToInt(Energy.RoofAccessExtension3)
            strSQL = strSQL & ", RoofInsulationTypeExtension3 = " & sqlText(Energy.RoofInsulationTypeExtension3)
            strSQL = strSQL & ", RoofUValueKnownExtension3 = " & BooleanToInt(Energy.RoofUValueKnownExtension3)
            strSQL = strSQL & ", RoofUValueExtension3 = " & Str(Energy.RoofUValueExtension3)
            strSQL = strSQL & ", RoofUValueEvidenceExtension3 = " & sqlText(Energy.RoofUValueEvidenceExtension3)
            strSQL = strSQL & ", RoofInsulationThicknessExtension3 = " & sqlText(Energy.RoofInsulationThicknessExtension3)
            strSQL = strSQL & ", RoofInsulationExtraExtension3 = " & BooleanToInt(Energy.RoofInsulationExtraExtension3)
            strSQL = strSQL & ", RoofInsulationEvidenceExtension3 = " & sqlText(Energy.RoofInsulationEvidenceExtension3)

            ' The Extension 4 roof group is the last of five. The five roof groups add 5 x 9 = 45
            ' assignments.
            strSQL = strSQL & ", RoofConstructionExtension4 = " & sqlText(Energy.RoofConstructionExtension4)
            strSQL = strSQL & ", RoofAccessExtension4 = " & BooleanToInt(Energy.RoofAccessExtension4)
            strSQL = strSQL & ", RoofInsulationTypeExtension4 = " & sqlText(Energy.RoofInsulationTypeExtension4)
            strSQL = strSQL & ", RoofUValueKnownExtension4 = " & BooleanToInt(Energy.RoofUValueKnownExtension4)
            strSQL = strSQL & ", RoofUValueExtension4 = " & Str(Energy.RoofUValueExtension4)
            strSQL = strSQL & ", RoofUValueEvidenceExtension4 = " & sqlText(Energy.RoofUValueEvidenceExtension4)
            strSQL = strSQL & ", RoofInsulationThicknessExtension4 = " & sqlText(Energy.RoofInsulationThicknessExtension4)
            strSQL = strSQL & ", RoofInsulationExtraExtension4 = " & BooleanToInt(Energy.RoofInsulationExtraExtension4)
            ' This is the last assignment of the second table. Counting 9 glazing fields, 108 from
            ' the loop, 5 draught and door fields, 75 floor and 45 roof, the second table receives
            ' 242 assignments.
            strSQL = strSQL & ", RoofInsulationEvidenceExtension4 = " & sqlText(Energy.RoofInsulationEvidenceExtension4)
        End If

        ' Same first-field rule: no leading comma here. This block covers rooms in roof,
        ' dimensions, conservatory, block data, heating, water heating and renewables, so it is
        ' much the longest list.
        If intTableNumber = 3 Then
            strSQL = strSQL & "RoomsInRoofInsulationTypeMain = " & sqlText(Energy.RoomsInRoofInsulationTypeMain)
            ' The roof insulation thickness and the rooms-in-roof wall insulation thickness are
            ' separate text columns, both through sqlText.
            strSQL = strSQL & ", RoomsInRoofInsulationThicknessMain = " & sqlText(Energy.RoomsInRoofInsulationThicknessMain)
            strSQL = strSQL & ", RoomsInRoofWallInsulationThicknessMain = " & sqlText(Energy.RoomsInRoofWallInsulationThicknessMain)
            strSQL = strSQL & ", RoomsInRoofInsulationEvidenceMain = " & sqlText(Energy.RoomsInRoofInsulationEvidenceMain)

            ' RoofFloorArea has no RoomsInRoof prefix but belongs to this main rooms-in-roof
            ' group. The extension groups use RoofFloorAreaExtension to RoofFloorAreaExtension4.
            strSQL = strSQL & ", RoofFloorArea = " & Str(Energy.RoofFloorArea)
            ' RoomsInRoofConnectedMain and RoomsInRoofKnownMain are flags through BooleanToInt,
            ' and the evidence column after them is text.
            strSQL = strSQL & ", RoomsInRoofConnectedMain = " & BooleanToInt(Energy.RoomsInRoofConnectedMain)
            strSQL = strSQL & ", RoomsInRoofKnownMain = " & BooleanToInt(Energy.RoomsInRoofKnownMain)
            strSQL = strSQL & ", RoomsInRoofUValueEvidenceMain = " & sqlText(Energy.RoomsInRoofUValueEvidenceMain)
            ' Each roof surface (ceiling, slope, stud and gable) has two entries, numbered 1 and
            ' 2, each with its own area here and its own U-value below. That gives 16 numeric
            ' columns per group.
            strSQL = strSQL & ", RoomsInRoofCeilingArea1Main = " & Str(Energy.RoomsInRoofCeilingArea1Main)
            strSQL = strSQL & ", RoomsInRoofCeilingArea2Main = " & Str(Energy.RoomsInRoofCeilingArea2Main)
            strSQL = strSQL & ", RoomsInRoofSlopeArea1Main = " & Str(Energy.RoomsInRoofSlopeArea1Main)
            strSQL = strSQL & ", RoomsInRoofSlopeArea2Main = " & Str(Energy.RoomsInRoofSlopeArea2Main)
            strSQL = strSQL & ", RoomsInRoofStudArea1Main = " & Str(Energy.RoomsInRoofStudArea1Main)
            strSQL = strSQL & ", RoomsInRoofStudArea2Main = " & Str(Energy.RoomsInRoofStudArea2Main)
            strSQL = strSQL & ", RoomsInRoofGableArea1Main = " & Str(Energy.RoomsInRoofGableArea1Main)
            strSQL = strSQL & ", RoomsInRoofGableArea2Main = " & Str(Energy.RoomsInRoofGableArea2Main)
            ' The U-values for the four surfaces follow in the same surface order as the areas
            ' above, ceiling, slope, stud and gable, each with entries 1 and 2 and each through
            ' Str.
            strSQL = strSQL & ", RoomsInRoofCeilingUValue1Main = " & Str(Energy.RoomsInRoofCeilingUValue1Main)
            strSQL = strSQL & ", RoomsInRoofCeilingUValue2Main = " & Str(Energy.RoomsInRoofCeilingUValue2Main)
            strSQL = strSQL & ", RoomsInRoofSlopeUValue1Main = " & Str(Energy.RoomsInRoofSlopeUValue1Main)
            strSQL = strSQL & ", RoomsInRoofSlopeUValue2Main = " & Str(Energy.RoomsInRoofSlopeUValue2Main)
            strSQL = strSQL & ", RoomsInRoofStudUValue1Main = " & Str(Energy.RoomsInRoofStudUValue1Main)
            strSQL = strSQL & ", RoomsInRoofStudUValue2Main = " & Str(Energy.RoomsInRoofStudUValue2Main)
            strSQL = strSQL & ", RoomsInRoofGableUValue1Main = " & Str(Energy.RoomsInRoofGableUValue1Main)
            strSQL = strSQL & ", RoomsInRoofGableUValue2Main = " & Str(Energy.RoomsInRoofGableUValue2Main)

            ' Extension 1 rooms-in-roof group, the same 24 fields as the main group with the
            ' suffix Extension.
            strSQL = strSQL & ", RoomsInRoofInsulationTypeExtension = " & sqlText(Energy.RoomsInRoofInsulationTypeExtension)
            strSQL = strSQL & ", RoomsInRoofInsulationThicknessExtension = " & sqlText(Energy.RoomsInRoofInsulationThicknessExtension)
            strSQL = strSQL & ", RoomsInRoofWallInsulationThicknessExtension = " & sqlText(Energy.RoomsInRoofWallInsulationThicknessExtension)
            strSQL = strSQL & ", RoomsInRoofInsulationEvidenceExtension = " & sqlText(Energy.RoomsInRoofInsulationEvidenceExtension)
            strSQL = strSQL & ", RoofFloorAreaExtension = " & Str(Energy.RoofFloorAreaExtension)
            strSQL = strSQL & ", RoomsInRoofConnectedExtension = " & BooleanToInt(Energy.RoomsInRoofConnectedExtension)
            strSQL = strSQL & ", RoomsInRoofKnownExtension = " & BooleanToInt(Energy.RoomsInRoofKnownExtension)
            strSQL = strSQL & ", RoomsInRoofUValueEvidenceExtension = " & sqlText(Energy.RoomsInRoofUValueEvidenceExtension)
            strSQL = strSQL & ", RoomsInRoofCeilingArea1Extension = " & Str(Energy.RoomsInRoofCeilingArea1Extension)
            strSQL = strSQL & ", RoomsInRoofCeilingArea2Extension = " & Str(Energy.RoomsInRoofCeilingArea2Extension)
            strSQL = strSQL & ", RoomsInRoofSlopeArea1Extension = " & Str(Energy.RoomsInRoofSlopeArea1Extension)
            strSQL = strSQL & ", RoomsInRoofSlopeArea2Extension = " & Str(Energy.RoomsInRoofSlopeArea2Extension)
            strSQL = strSQL & ", RoomsInRoofStudArea1Extension = " & Str(Energy.RoomsInRoofStudArea1Extension)
            strSQL = strSQL & ", RoomsInRoofStudArea2Extension = " & Str(Energy.RoomsInRoofStudArea2Extension)
            strSQL = strSQL & ", RoomsInRoofGableArea1Extension = " & Str(Energy.RoomsInRoofGableArea1Extension)
            strSQL = strSQL & ", RoomsInRoofGableArea2Extension = " & Str(Energy.RoomsInRoofGableArea2Extension)
            strSQL = strSQL & ", RoomsInRoofCeilingUValue1Extension = " & Str(Energy.RoomsInRoofCeilingUValue1Extension)
            strSQL = strSQL & ", RoomsInRoofCeilingUValue2Extension = " & Str(Energy.RoomsInRoofCeilingUValue2Extension)
            strSQL = strSQL & ", RoomsInRoofSlopeUValue1Extension = " & Str(Energy.RoomsInRoofSlopeUValue1Extension)
            strSQL = strSQL & ", RoomsInRoofSlopeUValue2Extension = " & Str(Energy.RoomsInRoofSlopeUValue2Extension)
            strSQL = strSQL & ", RoomsInRoofStudUValue1Extension = " & Str(Energy.RoomsInRoofStudUValue1Extension)
            strSQL = strSQL & ", RoomsInRoofStudUValue2Extension = " & Str(Energy.RoomsInRoofStudUValue2Extension)
            strSQL = strSQL & ", RoomsInRoofGableUValue1Extension = " & Str(Energy.RoomsInRoofGableUValue1Extension)
            strSQL = strSQL & ", RoomsInRoofGableUValue2Extension = " & Str(Energy.RoomsInRoofGableUValue2Extension)

            ' Extensions 2, 3 and 4 rooms-in-roof groups follow, with suffixes Extension2 to
            ' Extension4.
            strSQL = strSQL & ", RoomsInRoofInsulationTypeExtension2 = " & sqlText(Energy.RoomsInRoofInsulationTypeExtension2)
            strSQL = strSQL & ", RoomsInRoofInsulationThicknessExtension2 = " & sqlText(Energy.RoomsInRoofInsulationThicknessExtension2)
            strSQL = strSQL & ", RoomsInRoofWallInsulationThicknessExtension2 = " & sqlText(Energy.RoomsInRoofWallInsulationThicknessExtension2)
            strSQL = strSQL & ", RoomsInRoofInsulationEvidenceExtension2 = " & sqlText(Energy.RoomsInRoofInsulationEvidenceExtension2)
            strSQL = strSQL & ", RoofFloorAreaExtension2 = " & Str(Energy.RoofFloorAreaExtension2)
            strSQL = strSQL & ", RoomsInRoofConnectedExtension2 = " & BooleanToInt(Energy.RoomsInRoofConnectedExtension2)
            strSQL = strSQL & ", RoomsInRoofKnownExtension2 = " & BooleanToInt(Energy.RoomsInRoofKnownExtension2)
            strSQL = strSQL & ", RoomsInRoofUValueEvidenceExtension2 = " & sqlText(Energy.RoomsInRoofUValueEvidenceExtension2)
            strSQL = strSQL & ", RoomsInRoofCeilingArea1Extension2 = " & Str(Energy.RoomsInRoofCeilingArea1Extension2)
            strSQL = strSQL & ", RoomsInRoofCeilingArea2Extension2 = " & Str(Energy.RoomsInRoofCeilingArea2Extension2)
            strSQL = strSQL & ", RoomsInRoofSlopeArea1Extension2 = " & Str(Energy.RoomsInRoofSlopeArea1Extension2)
            strSQL = strSQL & ", RoomsInRoofSlopeArea2Extension2 = " & Str(Energy.RoomsInRoofSlopeArea2Extension2)
            strSQL = strSQL & ", RoomsInRoofStudArea1Extension2 = " & Str(Energy.RoomsInRoofStudArea1Extension2)
            strSQL = strSQL & ", RoomsInRoofStudArea2Extension2 = " & Str(Energy.RoomsInRoofStudArea2Extension2)
            strSQL = strSQL & ", RoomsInRoofGableArea1Extension2 = " & Str(Energy.RoomsInRoofGableArea1Extension2)
            strSQL = strSQL & ", RoomsInRoofGableArea2Extension2 = " & Str(Energy.RoomsInRoofGableArea2Extension2)
            strSQL = strSQL & ", RoomsInRoofCeilingUValue1Extension2 = " & Str(Energy.RoomsInRoofCeilingUValue1Extension2)
            strSQL = strSQL & ", RoomsInRoofCeilingUValue2Extension2 = " & Str(Energy.RoomsInRoofCeilingUValue2Extension2)
            strSQL = strSQL & ", RoomsInRoofSlopeUValue1Extension2 = " & Str(Energy.RoomsInRoofSlopeUValue1Extension2)
            strSQL = strSQL & ", RoomsInRoofSlopeUValue2Extension2 = " & Str(Energy.RoomsInRoofSlopeUValue2Extension2)
            strSQL = strSQL & ", RoomsInRoofStudUValue1Extension2 = " & Str(Energy.RoomsInRoofStudUValue1Extension2)
            strSQL = strSQL & ", RoomsInRoofStudUValue2Extension2 = " & Str(Energy.RoomsInRoofStudUValue2Extension2)
            strSQL = strSQL & ", RoomsInRoofGableUValue1Extension2 = " & Str(Energy.RoomsInRoofGableUValue1Extension2)
            strSQL = strSQL & ", RoomsInRoofGableUValue2Extension2 = " & Str(Energy.RoomsInRoofGableUValue2Extension2)

            ' The Extension 3 rooms-in-roof group has the same 24 fields in the same order.
            strSQL = strSQL & ", RoomsInRoofInsulationTypeExtension3 = " & sqlText(Energy.RoomsInRoofInsulationTypeExtension3)
            strSQL = strSQL & ", RoomsInRoofInsulationThicknessExtension3 = " & sqlText(Energy.RoomsInRoofInsulationThicknessExtension3)
            strSQL = strSQL & ", RoomsInRoofWallInsulationThicknessExtension3 = " & sqlText(Energy.RoomsInRoofWallInsulationThicknessExtension3)
            strSQL = strSQL & ", RoomsInRoofInsulationEvidenceExtension3 = " & sqlText(Energy.RoomsInRoofInsulationEvidenceExtension3)
            strSQL = strSQL & ", RoofFloorAreaExtension3 = " & Str(Energy.RoofFloorAreaExtension3)
            strSQL = strSQL & ", RoomsInRoofConnectedExtension3 = " & BooleanToInt(Energy.RoomsInRoofConnectedExtension3)
            strSQL = strSQL & ", RoomsInRoofKnownExtension3 = " & BooleanToInt(Energy.RoomsInRoofKnownExtension3)
            strSQL = strSQL & ", RoomsInRoofUValueEvidenceExtension3 = " & sqlText(Energy.RoomsInRoofUValueEvidenceExtension3)
            strSQL = strSQL & ", RoomsInRoofCeilingArea1Extension3 = " & Str(Energy.RoomsInRoofCeilingArea1Extension3)
            strSQL = strSQL & ", RoomsInRoofCeilingArea2Extension3 = " & Str(Energy.RoomsInRoofCeilingArea2Extension3)
            strSQL = strSQL & ", RoomsInRoofSlopeArea1Extension3 = " & Str(Energy.RoomsInRoofSlopeArea1Extension3)
            strSQL = strSQL & ", RoomsInRoofSlopeArea2Extension3 = " & Str(Energy.RoomsInRoofSlopeArea2Extension3)
            strSQL = strSQL & ", RoomsInRoofStudArea1Extension3 = " & Str(Energy.RoomsInRoofStudArea1Extension3)
            strSQL = strSQL & ", RoomsInRoofStudArea2Extension3 = " & Str(Energy.RoomsInRoofStudArea2Extension3)
            strSQL = strSQL & ", RoomsInRoofGableArea1Extension3 = " & Str(Energy.RoomsInRoofGableArea1Extension3)
            strSQL = strSQL & ", RoomsInRoofGableArea2Extension3 = " & Str(Energy.RoomsInRoofGableArea2Extension3)
            strSQL = strSQL & ", RoomsInRoofCeilingUValue1Extension3 = " & Str(Energy.RoomsInRoofCeilingUValue1Extension3)
            strSQL = strSQL & ", RoomsInRoofCeilingUValue2Extension3 = " & Str(Energy.RoomsInRoofCeilingUValue2Extension3)
            strSQL = strSQL & ", RoomsInRoofSlopeUValue1Extension3 = " & Str(Energy.RoomsInRoofSlopeUValue1Extension3)
            strSQL = strSQL & ", RoomsInRoofSlopeUValue2Extension3 = " & Str(Energy.RoomsInRoofSlopeUValue2Extension3)
            strSQL = strSQL & ", RoomsInRoofStudUValue1Extension3 = " & Str(Energy.RoomsInRoofStudUValue1Extension3)
            strSQL = strSQL & ", RoomsInRoofStudUValue2Extension3 = " & Str(Energy.RoomsInRoofStudUValue2Extension3)
            strSQL = strSQL & ", RoomsInRoofGableUValue1Extension3 = " & Str(Energy.RoomsInRoofGableUValue1Extension3)
            strSQL = strSQL & ", RoomsInRoofGableUValue2Extension3 = " & Str(Energy.RoomsInRoofGableUValue2Extension3)

            ' The Extension 4 rooms-in-roof group is the last of five. The five groups add 5 x 24
            ' = 120 assignments.
            strSQL = strSQL & ", RoomsInRoofInsulationTypeExtension4 = " & sqlText(Energy.RoomsInRoofInsulationTypeExtension4)
            strSQL = strSQL & ", RoomsInRoofInsulationThicknessExtension4 = " & sqlText(Energy.RoomsInRoofInsulationThicknessExtension4)
            strSQL = strSQL & ", RoomsInRoofWallInsulationThicknessExtension4 = " & sqlText(Energy.RoomsInRoofWallInsulationThicknessExtension4)
            strSQL = strSQL & ", RoomsInRoofInsulationEvidenceExtension4 = " & sqlText(Energy.RoomsInRoofInsulationEvidenceExtension4)
            strSQL = strSQL & ", RoofFloorAreaExtension4 = " & Str(Energy.RoofFloorAreaExtension4)
            strSQL = strSQL & ", RoomsInRoofConnectedExtension4 = " & BooleanToInt(Energy.RoomsInRoofConnectedExtension4)
            strSQL = strSQL & ", RoomsInRoofKnownExtension4 = " & BooleanToInt(Energy.RoomsInRoofKnownExtension4)
            strSQL = strSQL & ", RoomsInRoofUValueEvidenceExtension4 = " & sqlText(Energy.RoomsInRoofUValueEvidenceExtension4)
            strSQL = strSQL & ", RoomsInRoofCeilingArea1Extension4 = " & Str(Energy.RoomsInRoofCeilingArea1Extension4)
            strSQL = strSQL & ", RoomsInRoofCeilingArea2Extension4 = " & Str(Energy.RoomsInRoofCeilingArea2Extension4)
            strSQL = strSQL & ", RoomsInRoofSlopeArea1Extension4 = " & Str(Energy.RoomsInRoofSlopeArea1Extension4)
            strSQL = strSQL & ", RoomsInRoofSlopeArea2Extension4 = " & Str(Energy.RoomsInRoofSlopeArea2Extension4)
            strSQL = strSQL & ", RoomsInRoofStudArea1Extension4 = " & Str(Energy.RoomsInRoofStudArea1Extension4)
            strSQL = strSQL & ", RoomsInRoofStudArea2Extension4 = " & Str(Energy.RoomsInRoofStudArea2Extension4)
            strSQL = strSQL & ", RoomsInRoofGableArea1Extension4 = " & Str(Energy.RoomsInRoofGableArea1Extension4)
            strSQL = strSQL & ", RoomsInRoofGableArea2Extension4 = " & Str(Energy.RoomsInRoofGableArea2Extension4)
            strSQL = strSQL & ", RoomsInRoofCeilingUValue1Extension4 = " & Str(Energy.RoomsInRoofCeilingUValue1Extension4)
            strSQL = strSQL & ", RoomsInRoofCeilingUValue2Extension4 = " & Str(Energy.RoomsInRoofCeilingUValue2Extension4)
            strSQL = strSQL & ", RoomsInRoofSlopeUValue1Extension4 = " & Str(Energy.RoomsInRoofSlopeUValue1Extension4)
            strSQL = strSQL & ", RoomsInRoofSlopeUValue2Extension4 = " & Str(Energy.RoomsInRoofSlopeUValue2Extension4)
            strSQL = strSQL & ", RoomsInRoofStudUValue1Extension4 = " & Str(Energy.RoomsInRoofStudUValue1Extension4)
            strSQL = strSQL & ", RoomsInRoofStudUValue2Extension4 = " & Str(Energy.RoomsInRoofStudUValue2Extension4)
            strSQL = strSQL & ", RoomsInRoofGableUValue1Extension4 = " & Str(Energy.RoomsInRoofGableUValue1Extension4)
            strSQL = strSQL & ", RoomsInRoofGableUValue2Extension4 = " & Str(Energy.RoomsInRoofGableUValue2Extension4)

            ' DimensionType is text. The dimension rows that follow cover storeys Ground to
            ' Seventh, with area, height and perimeter each: 8 x 3 = 24 columns for the main
            ' dwelling and 24 for each of four extensions, 120 in all.
            strSQL = strSQL & ", DimensionType = " & sqlText(Energy.DimensionType)
            ' Each storey writes area, height and perimeter through Str in that order. A ground
            ' floor of 45.5 by 2.4 writes ", GroundFloorArea =  45.5, GroundFloorHeight =  2.4".
            strSQL = strSQL & ", GroundFloorArea = " & Str(Energy.GroundFloorArea)
            strSQL = strSQL & ", GroundFloorHeight = " & Str(Energy.GroundFloorHeight)
            strSQL = strSQL & ", GroundFloorPerimeter = " & Str(Energy.GroundFloorPerimeter)
            strSQL = strSQL & ", FirstFloorArea = " & Str(Energy.FirstFloorArea)
            strSQL = strSQL & ", FirstFloorHeight = " & Str(Energy.FirstFloorHeight)
            strSQL = strSQL & ", FirstFloorPerimeter = " & Str(Energy.FirstFloorPerimeter)
            strSQL = strSQL & ", SecondFloorArea = " & Str(Energy.SecondFloorArea)
            strSQL = strSQL & ", SecondFloorHeight = " & Str(Energy.SecondFloorHeight)
            strSQL = strSQL & ", SecondFloorPerimeter = " & Str(Energy.SecondFloorPerimeter)
            strSQL = strSQL & ", ThirdFloorArea = " & Str(Energy.ThirdFloorArea)
            strSQL = strSQL & ", ThirdFloorHeight = " & Str(Energy.ThirdFloorHeight)
            strSQL = strSQL & ", ThirdFloorPerimeter = " & Str(Energy.ThirdFloorPerimeter)
            strSQL = strSQL & ", FourthFloorArea = " & Str(Energy.FourthFloorArea)
            strSQL = strSQL & ", FourthFloorHeight = " & Str(Energy.FourthFloorHeight)
            strSQL = strSQL & ", FourthFloorPerimeter = " & Str(Energy.FourthFloorPerimeter)
            strSQL = strSQL & ", FifthFloorArea = " & Str(Energy.FifthFloorArea)
            strSQL = strSQL & ", FifthFloorHeight = " & Str(Energy.FifthFloorHeight)
            strSQL = strSQL & ", FifthFloorPerimeter = " & Str(Energy.FifthFloorPerimeter)
            strSQL = strSQL & ", SixthFloorArea = " & Str(Energy.SixthFloorArea)
            strSQL = strSQL & ", SixthFloorHeight = " & Str(Energy.SixthFloorHeight)
            strSQL = strSQL & ", SixthFloorPerimeter = " & Str(Energy.SixthFloorPerimeter)
            ' SeventhFloor is the eighth and highest storey in the main dwelling's rows. A storey
            ' above it has no column in this list.
            strSQL = strSQL & ", SeventhFloorArea = " & Str(Energy.SeventhFloorArea)
            strSQL = strSQL & ", SeventhFloorHeight = " & Str(Energy.SeventhFloorHeight)
            strSQL = strSQL & ", SeventhFloorPerimeter = " & Str(Energy.SeventhFloorPerimeter)

            ' Extension 1 dimensions use the same 24 columns with the suffix Extension. Extensions
            ' 2 to 4 follow below.
            strSQL = strSQL & ", GroundFloorAreaExtension = " & Str(Energy.GroundFloorAreaExtension)
            strSQL = strSQL & ", GroundFloorHeightExtension = " & Str(Energy.GroundFloorHeightExtension)
            strSQL = strSQL & ", GroundFloorPerimeterExtension = " & Str(Energy.GroundFloorPerimeterExtension)
            strSQL = strSQL & ", FirstFloorAreaExtension = " & Str(Energy.FirstFloorAreaExtension)
            strSQL = strSQL & ", FirstFloorHeightExtension = " & Str(Energy.FirstFloorHeightExtension)
            strSQL = strSQL & ", FirstFloorPerimeterExtension = " & Str(Energy.FirstFloorPerimeterExtension)
            strSQL = strSQL & ", SecondFloorAreaExtension = " & Str(Energy.SecondFloorAreaExtension)
            strSQL = strSQL & ", SecondFloorHeightExtension = " & Str(Energy.SecondFloorHeightExtension)
            strSQL = strSQL & ", SecondFloorPerimeterExtension = " & Str(Energy.SecondFloorPerimeterExtension)
            strSQL = strSQL & ", ThirdFloorAreaExtension = " & Str(Energy.ThirdFloorAreaExtension)
            strSQL = strSQL & ", ThirdFloorHeightExtension = " & Str(Energy.ThirdFloorHeightExtension)
            strSQL = strSQL & ", ThirdFloorPerimeterExtension = " & Str(Energy.ThirdFloorPerimeterExtension)
            strSQL = strSQL & ", FourthFloorAreaExtension = " & Str(Energy.FourthFloorAreaExtension)
            strSQL = strSQL & ", FourthFloorHeightExtension = " & Str(Energy.FourthFloorHeightExtension)
            strSQL = strSQL & ", FourthFloorPerimeterExtension = " & Str(Energy.FourthFloorPerimeterExtension)
            strSQL = strSQL & ", FifthFloorAreaExtension = " & Str(Energy.FifthFloorAreaExtension)
            strSQL = strSQL & ", FifthFloorHeightExtension = " & Str(Energy.FifthFloorHeightExtension)
            strSQL = strSQL & ", FifthFloorPerimeterExtension = " & Str(Energy.FifthFloorPerimeterExtension)
            strSQL = strSQL & ", SixthFloorAreaExtension = " & Str(Energy.SixthFloorAreaExtension)
            strSQL = strSQL & ", SixthFloorHeightExtension = " & Str(Energy.SixthFloorHeightExtension)
            strSQL = strSQL & ", SixthFloorPerimeterExtension = " & Str(Energy.SixthFloorPerimeterExtension)
            strSQL = strSQL & ", SeventhFloorAreaExtension = " & Str(Energy.SeventhFloorAreaExtension)
            strSQL = strSQL & ", SeventhFloorHeightExtension = " & Str(Energy.SeventhFloorHeightExtension)
            strSQL = strSQL & ", SeventhFloorPerimeterExtension = " & Str(Energy.SeventhFloorPerimeterExtension)

            ' The Extension 2 dimensions use the same 24 columns as the main dwelling, suffixed
            ' Extension2.
            strSQL = strSQL & ", GroundFloorAreaExtension2 = " & Str(Energy.GroundFloorAreaExtension2)
            strSQL = strSQL & ", GroundFloorHeightExtension2 = " & Str(Energy.GroundFloorHeightExtension2)
            strSQL = strSQL & ", GroundFloorPerimeterExtension2 = " & Str(Energy.GroundFloorPerimeterExtension2)
            strSQL = strSQL & ", FirstFloorAreaExtension2 = " & Str(Energy.FirstFloorAreaExtension2)
            strSQL = strSQL & ", FirstFloorHeightExtension2 = " & Str(Energy.FirstFloorHeightExtension2)
            strSQL = strSQL & ", FirstFloorPerimeterExtension2 = " & Str(Energy.FirstFloorPerimeterExtension2)
            strSQL = strSQL & ", SecondFloorAreaExtension2 = " & Str(Energy.SecondFloorAreaExtension2)
            strSQL = strSQL & ", SecondFloorHeightExtension2 = " & Str(Energy.SecondFloorHeightExtension2)
            strSQL = strSQL & ", SecondFloorPerimeterExtension2 = " & Str(Energy.SecondFloorPerimeterExtension2)
            strSQL = strSQL & ", ThirdFloorAreaExtension2 = " & Str(Energy.ThirdFloorAreaExtension2)
            strSQL = strSQL & ", ThirdFloorHeightExtension2 = " & Str(Energy.ThirdFloorHeightExtension2)
            strSQL = strSQL & ", ThirdFloorPerimeterExtension2 = " & Str(Energy.ThirdFloorPerimeterExtension2)
            strSQL = strSQL & ", FourthFloorAreaExtension2 = " & Str(Energy.FourthFloorAreaExtension2)
            strSQL = strSQL & ", FourthFloorHeightExtension2 = " & Str(Energy.FourthFloorHeightExtension2)
            strSQL = strSQL & ", FourthFloorPerimeterExtension2 = " & Str(Energy.FourthFloorPerimeterExtension2)
            strSQL = strSQL & ", FifthFloorAreaExtension2 = " & Str(Energy.FifthFloorAreaExtension2)
            strSQL = strSQL & ", FifthFloorHeightExtension2 = " & Str(Energy.FifthFloorHeightExtension2)
            strSQL = strSQL & ", FifthFloorPerimeterExtension2 = " & Str(Energy.FifthFloorPerimeterExtension2)
            strSQL = strSQL & ", SixthFloorAreaExtension2 = " & Str(Energy.SixthFloorAreaExtension2)
            strSQL = strSQL & ", SixthFloorHeightExtension2 = " & Str(Energy.SixthFloorHeightExtension2)
            strSQL = strSQL & ", SixthFloorPerimeterExtension2 = " & Str(Energy.SixthFloorPerimeterExtension2)
            strSQL = strSQL & ", SeventhFloorAreaExtension2 = " & Str(Energy.SeventhFloorAreaExtension2)
            strSQL = strSQL & ", SeventhFloorHeightExtension2 = " & Str(Energy.SeventhFloorHeightExtension2)
            strSQL = strSQL & ", SeventhFloorPerimeterExtension2 = " & Str(Energy.SeventhFloorPerimeterExtension2)

            ' The Extension 3 dimensions, 24 columns suffixed Extension3.
            strSQL = strSQL & ", GroundFloorAreaExtension3 = " & Str(Energy.GroundFloorAreaExtension3)
            strSQL = strSQL & ", GroundFloorHeightExtension3 = " & Str(Energy.GroundFloorHeightExtension3)
            strSQL = strSQL & ", GroundFloorPerimeterExtension3 = " & Str(Energy.GroundFloorPerimeterExtension3)
            strSQL = strSQL & ", FirstFloorAreaExtension3 = " & Str(Energy.FirstFloorAreaExtension3)
            strSQL = strSQL & ", FirstFloorHeightExtension3 = " & Str(Energy.FirstFloorHeightExtension3)
            strSQL = strSQL & ", FirstFloorPerimeterExtension3 = " & Str(Energy.FirstFloorPerimeterExtension3)
            strSQL = strSQL & ", SecondFloorAreaExtension3 = " & Str(Energy.SecondFloorAreaExtension3)
            strSQL = strSQL & ", SecondFloorHeightExtension3 = " & Str(Energy.SecondFloorHeightExtension3)
            strSQL = strSQL & ", SecondFloorPerimeterExtension3 = " & Str(Energy.SecondFloorPerimeterExtension3)
            strSQL = strSQL & ", ThirdFloorAreaExtension3 = " & Str(Energy.ThirdFloorAreaExtension3)
            strSQL = strSQL & ", ThirdFloorHeightExtension3 = " & Str(Energy.ThirdFloorHeightExtension3)
            strSQL = strSQL & ", ThirdFloorPerimeterExtension3 = " & Str(Energy.ThirdFloorPerimeterExtension3)
            strSQL = strSQL & ", FourthFloorAreaExtension3 = " & Str(Energy.FourthFloorAreaExtension3)
            strSQL = strSQL & ", FourthFloorHeightExtension3 = " & Str(Energy.FourthFloorHeightExtension3)
            strSQL = strSQL & ", FourthFloorPerimeterExtension3 = " & Str(Energy.FourthFloorPerimeterExtension3)
            strSQL = strSQL & ", FifthFloorAreaExtension3 = " & Str(Energy.FifthFloorAreaExtension3)
            strSQL = strSQL & ", FifthFloorHeightExtension3 = " & Str(Energy.FifthFloorHeightExtension3)
            strSQL = strSQL & ", FifthFloorPerimeterExtension3 = " & Str(Energy.FifthFloorPerimeterExtension3)
            strSQL = strSQL & ", SixthFloorAreaExtension3 = " & Str(Energy.SixthFloorAreaExtension3)
            strSQL = strSQL & ", SixthFloorHeightExtension3 = " & Str(Energy.SixthFloorHeightExtension3)
            strSQL = strSQL & ", SixthFloorPerimeterExtension3 = " & Str(Energy.SixthFloorPerimeterExtension3)
            strSQL = strSQL & ", SeventhFloorAreaExtension3 = " & Str(Energy.SeventhFloorAreaExtension3)
            strSQL = strSQL & ", SeventhFloorHeightExtension3 = " & Str(Energy.SeventhFloorHeightExtension3)
            strSQL = strSQL & ", SeventhFloorPerimeterExtension3 = " & Str(Energy.SeventhFloorPerimeterExtension3)

            ' The Extension 4 dimensions, the last 24 of the 120 dimension columns.
            strSQL = strSQL & ", GroundFloorAreaExtension4 = " & Str(Energy.GroundFloorAreaExtension4)
            strSQL = strSQL & ", GroundFloorHeightExtension4 = " & Str(Energy.GroundFloorHeightExtension4)
            strSQL = strSQL & ", GroundFloorPerimeterExtension4 = " & Str(Energy.GroundFloorPerimeterExtension4)
            strSQL = strSQL & ", FirstFloorAreaExtension4 = " & Str(Energy.FirstFloorAreaExtension4)
            strSQL = strSQL & ", FirstFloorHeightExtension4 = " & Str(Energy.FirstFloorHeightExtension4)
            strSQL = strSQL & ", FirstFloorPerimeterExtension4 = " & Str(Energy.FirstFloorPerimeterExtension4)
            strSQL = strSQL & ", SecondFloorAreaExtension4 = " & Str(Energy.SecondFloorAreaExtension4)
            strSQL = strSQL & ", SecondFloorHeightExtension4 = " & Str(Energy.SecondFloorHeightExtension4)
            strSQL = strSQL & ", SecondFloorPerimeterExtension4 = " & Str(Energy.SecondFloorPerimeterExtension4)
            strSQL = strSQL & ", ThirdFloorAreaExtension4 = " & Str(Energy.ThirdFloorAreaExtension4)
            strSQL = strSQL & ", ThirdFloorHeightExtension4 = " & Str(Energy.ThirdFloorHeightExtension4)
            strSQL = strSQL & ", ThirdFloorPerimeterExtension4 = " & Str(Energy.ThirdFloorPerimeterExtension4)
            strSQL = strSQL & ", FourthFloorAreaExtension4 = " & Str(Energy.FourthFloorAreaExtension4)
            strSQL = strSQL & ", FourthFloorHeightExtension4 = " & Str(Energy.FourthFloorHeightExtension4)
            strSQL = strSQL & ", FourthFloorPerimeterExtension4 = " & Str(Energy.FourthFloorPerimeterExtension4)
            strSQL = strSQL & ", FifthFloorAreaExtension4 = " & Str(Energy.FifthFloorAreaExtension4)
            strSQL = strSQL & ", FifthFloorHeightExtension4 = " & Str(Energy.FifthFloorHeightExtension4)
            strSQL = strSQL & ", FifthFloorPerimeterExtension4 = " & Str(Energy.FifthFloorPerimeterExtension4)
            strSQL = strSQL & ", SixthFloorAreaExtension4 = " & Str(Energy.SixthFloorAreaExtension4)
            strSQL = strSQL & ", SixthFloorHeightExtension4 = " & Str(Energy.SixthFloorHeightExtension4)
            strSQL = strSQL & ", SixthFloorPerimeterExtension4 = " & Str(Energy.SixthFloorPerimeterExtension4)
            strSQL = strSQL & ", SeventhFloorAreaExtension4 = " & Str(Energy.SeventhFloorAreaExtension4)
            strSQL = strSQL & ", SeventhFloorHeightExtension4 = " & Str(Energy.SeventhFloorHeightExtension4)
            strSQL = strSQL & ", SeventhFloorPerimeterExtension4 = " & Str(Energy.SeventhFloorPerimeterExtension4)

            ' ConservatoryArea and ConservatoryPerimeter go through Str, so an area of 9.5 writes
            ' ", ConservatoryArea =  9.5".
            strSQL = strSQL & ", ConservatoryArea = " & Str(Energy.ConservatoryArea)
            strSQL = strSQL & ", ConservatoryPerimeter = " & Str(Energy.ConservatoryPerimeter)
            ' ConservatoryHeight goes through sqlText, while ConservatoryArea and
            ' ConservatoryPerimeter above are appended as numbers.
            strSQL = strSQL & ", ConservatoryHeight = " & sqlText(Energy.ConservatoryHeight)
            ' ConservatoryDoubleGlazed is a flag through BooleanToInt. It is the last conservatory
            ' field before the block fields.
            strSQL = strSQL & ", ConservatoryDoubleGlazed = " & BooleanToInt(Energy.ConservatoryDoubleGlazed)
            ' Of the five block fields, the corridor and floor types are text, the wall length
            ' goes through Str, and the floor level and storey count are joined with &.
            strSQL = strSQL & ", BlockCorridorType = " & sqlText(Energy.BlockCorridorType)
            strSQL = strSQL & ", BlockWallLength = " & Str(Energy.BlockWallLength)
            ' BlockFloorLevel and BlockNoOfStoreys are joined with &, so a third-floor flat in a
            ' five-storey block writes ", BlockFloorLevel = 3, BlockNoOfStoreys = 5".
            strSQL = strSQL & ", BlockFloorLevel = " & Energy.BlockFloorLevel
            strSQL = strSQL & ", BlockNoOfStoreys = " & Energy.BlockNoOfStoreys
            strSQL = strSQL & ", BlockFloorType = " & sqlText(Energy.BlockFloorType)

            ' First heating system. Columns without a suffix, or with the suffix 1 for the FGHRS
            ' fields, belong to it.
            strSQL = strSQL & ", PrimaryHeatingType1 = " & sqlText(Energy.PrimaryHeatingType1)
            ' PrimaryHeatingType1 to PrimaryHeatingType4 are text, with the four boiler identity
            ' fields written between types 2 and 3. The second system repeats that same order.
            strSQL = strSQL & ", PrimaryHeatingType2 = " & sqlText(Energy.PrimaryHeatingType2)
            strSQL = strSQL & ", BoilerSelect = " & sqlText(Energy.BoilerSelect)
            strSQL = strSQL & ", BoilerManufacturer = " & sqlText(Energy.BoilerManufacturer)
            strSQL = strSQL & ", BoilerModel = " & sqlText(Energy.BoilerModel)
            strSQL = strSQL & ", BoilerVersion = " & sqlText(Energy.BoilerVersion)
            strSQL = strSQL & ", PrimaryHeatingType3 = " & sqlText(Energy.PrimaryHeatingType3)
            strSQL = strSQL & ", PrimaryHeatingType4 = " & sqlText(Energy.PrimaryHeatingType4)
            strSQL = strSQL & ", PrimaryHeatingControlType = " & sqlText(Energy.PrimaryHeatingControlType)
            strSQL = strSQL & ", PrimaryHeatingEmitterType = " & sqlText(Energy.PrimaryHeatingEmitterType)
            ' MeterType and FlueType are text, while the fan-assisted and mains gas fields after
            ' them are flags.
            strSQL = strSQL & ", MeterType = " & sqlText(Energy.MeterType)
            strSQL = strSQL & ", FlueType = " & sqlText(Energy.FlueType)
            strSQL = strSQL & ", FanAssistedPresent = " & BooleanToInt(Energy.FanAssistedPresent)
            strSQL = strSQL & ", MainsGasAvailable = " & BooleanToInt(Energy.MainsGasAvailable)
            ' FGHRSPresent1 is a flag. Its code, identity and PV fields are written whether or not
            ' it is set.
            strSQL = strSQL & ", FGHRSPresent1 = " & BooleanToInt(Energy.FGHRSPresent1)
            ' FGHRSCode1 is appended as a number, while the manufacturer, model and version go
            ' through sqlText.
            strSQL = strSQL & ", FGHRSCode1 = " & Energy.FGHRSCode1
            strSQL = strSQL & ", FGHRSManufacturer1 = " & sqlText(Energy.FGHRSManufacturer1)
            strSQL = strSQL & ", FGHRSModel1 = " & sqlText(Energy.FGHRSModel1)
            strSQL = strSQL & ", FGHRSVersion1 = " & sqlText(Energy.FGHRSVersion1)
            ' The close-coupled store and PV presence are flags through BooleanToInt, and
            ' FGHRSPVPower1 goes through Str.
            strSQL = strSQL & ", FGHRSCloseCoupledStore1 = " & BooleanToInt(Energy.FGHRSCloseCoupledStore1)
            strSQL = strSQL & ", FGHRSPVPresent1 = " & BooleanToInt(Energy.FGHRSPVPresent1)
            strSQL = strSQL & ", FGHRSPVPower1 = " & Str(Energy.FGHRSPVPower1)
            ' PV angle, orientation and shading are text columns here, as they are for the second
            ' FGHRS and the PV arrays below.
            strSQL = strSQL & ", FGHRSPVAngle1 = " & sqlText(Energy.FGHRSPVAngle1)
            strSQL = strSQL & ", FGHRSPVOrientation1 = " & sqlText(Energy.FGHRSPVOrientation1)
            strSQL = strSQL & ", FGHRSPVShading1 = " & sqlText(Energy.FGHRSPVShading1)

            ' Second heating system, using the suffix _2 or 2. BoilerDHWOnly_2, BoilerFraction_2
            ' and HeatingSeparate appear only in this group and have no first-system counterpart.
            strSQL = strSQL & ", PrimaryHeatingType1_2 = " & sqlText(Energy.PrimaryHeatingType1_2)
            strSQL = strSQL & ", PrimaryHeatingType2_2 = " & sqlText(Energy.PrimaryHeatingType2_2)
            strSQL = strSQL & ", BoilerSelect_2 = " & sqlText(Energy.BoilerSelect_2)
            strSQL = strSQL & ", BoilerManufacturer_2 = " & sqlText(Energy.BoilerManufacturer_2)
            strSQL = strSQL & ", BoilerModel_2 = " & sqlText(Energy.BoilerModel_2)
            strSQL = strSQL & ", BoilerVersion_2 = " & sqlText(Energy.BoilerVersion_2)
            strSQL = strSQL & ", PrimaryHeatingType3_2 = " & sqlText(Energy.PrimaryHeatingType3_2)
            strSQL = strSQL & ", PrimaryHeatingType4_2 = " & sqlText(Energy.PrimaryHeatingType4_2)
            strSQL = strSQL & ", PrimaryHeatingControlType_2 = " & sqlText(Energy.PrimaryHeatingControlType_2)
            strSQL = strSQL & ", PrimaryHeatingEmitterType_2 = " & sqlText(Energy.PrimaryHeatingEmitterType_2)
            strSQL = strSQL & ", FlueType_2 = " & sqlText(Energy.FlueType_2)
            strSQL = strSQL & ", FanAssistedPresent_2 = " & BooleanToInt(Energy.FanAssistedPresent_2)
            ' BoilerDHWOnly_2 is a flag and BoilerFraction_2 a number through Str. A fraction of
            ' 0.3 writes " .3".
            strSQL = strSQL & ", BoilerDHWOnly_2 = " & BooleanToInt(Energy.BoilerDHWOnly_2)
            strSQL = strSQL & ", BoilerFraction_2 = " & Str(Energy.BoilerFraction_2)
            strSQL = strSQL & ", HeatingSeparate = " & BooleanToInt(Energy.HeatingSeparate)
            ' The second FGHRS repeats the first FGHRS's fields with the suffix 2. FGHRSCode2 is
            ' joined with & like FGHRSCode1.
            strSQL = strSQL & ", FGHRSPresent2 = " & BooleanToInt(Energy.FGHRSPresent2)
            strSQL = strSQL & ", FGHRSCode2 = " & Energy.FGHRSCode2
            strSQL = strSQL & ", FGHRSManufacturer2 = " & sqlText(Energy.FGHRSManufacturer2)
            strSQL = strSQL & ", FGHRSModel2 = " & sqlText(Energy.FGHRSModel2)
            strSQL = strSQL & ", FGHRSVersion2 = " & sqlText(Energy.FGHRSVersion2)
            strSQL = strSQL & ", FGHRSCloseCoupledStore2 = " & BooleanToInt(Energy.FGHRSCloseCoupledStore2)
            strSQL = strSQL & ", FGHRSPVPresent2 = " & BooleanToInt(Energy.FGHRSPVPresent2)
            strSQL = strSQL & ", FGHRSPVPower2 = " & Str(Energy.FGHRSPVPower2)
            strSQL = strSQL & ", FGHRSPVAngle2 = " & sqlText(Energy.FGHRSPVAngle2)
            strSQL = strSQL & ", FGHRSPVOrientation2 = " & sqlText(Energy.FGHRSPVOrientation2)
            strSQL = strSQL & ", FGHRSPVShading2 = " & sqlText(Energy.FGHRSPVShading2)

            ' CHP fuel is text, and the fraction and both efficiencies are appended as numbers.
            strSQL = strSQL & ", CHPFuel = " & sqlText(Energy.CHPFuel)
            strSQL = strSQL & ", CHPfraction = " & Str(Energy.CHPfraction)
            strSQL = strSQL & ", CHPElectricalEfficiency = " & Str(Energy.CHPElectricalEfficiency)
            strSQL = strSQL & ", CHPHeatEfficiency = " & Str(Energy.CHPHeatEfficiency)

            ' MainsDistributionType and both secondary heating types are text through sqlText.
            strSQL = strSQL & ", MainsDistributionType = " & sqlText(Energy.MainsDistributionType)
            strSQL = strSQL & ", SecondaryHeatingType1 = " & sqlText(Energy.SecondaryHeatingType1)
            strSQL = strSQL & ", SecondaryHeatingType2 = " & sqlText(Energy.SecondaryHeatingType2)
            strSQL = strSQL & ", WaterHeatingType = " & sqlText(Energy.WaterHeatingType)
            strSQL = strSQL & ", ElectricImmersionSeparateCylinder = " & BooleanToInt(Energy.ElectricImmersionSeparateCylinder)
            strSQL = strSQL & ", ElectricImmersionOffPeak = " & BooleanToInt(Energy.ElectricImmersionOffPeak)
            ' CylinderSize is text through sqlText, while OtherCylinderSize on the next line is
            ' joined with &. A value of 210 writes ", OtherCylinderSize = 210".
            strSQL = strSQL & ", CylinderSize = " & sqlText(Energy.CylinderSize)
            strSQL = strSQL & ", OtherCylinderSize = " & Energy.OtherCylinderSize
            strSQL = strSQL & ", CylinderInsulationType = " & sqlText(Energy.CylinderInsulationType)
            strSQL = strSQL & ", CylinderInsulationThickness = " & sqlText(Energy.CylinderInsulationThickness)
            strSQL = strSQL & ", CylinderStatPresent = " & BooleanToInt(Energy.CylinderStatPresent)
            ' The DHW-only source and fuel are text, the efficiencies and fraction go through Str,
            ' and the two codes are joined with &.
            strSQL = strSQL & ", DHWOnlySource = " & sqlText(Energy.DHWOnlySource)
            strSQL = strSQL & ", DHWOnlyFuel = " & sqlText(Energy.DHWOnlyFuel)
            strSQL = strSQL & ", DHWOnlyHeatEfficiency = " & Str(Energy.DHWOnlyHeatEfficiency)
            strSQL = strSQL & ", DHWOnlyFraction = " & Str(Energy.DHWOnlyFraction)
            strSQL = strSQL & ", DHWOnlyElectricalEfficiency = " & Str(Energy.DHWOnlyElectricalEfficiency)
            ' DHWOnlyHeatingCode and DHWOnlyFuelCode are joined with & and take no leading space.
            ' The DHW-only charging and distribution columns after them are text.
            strSQL = strSQL & ", DHWOnlyHeatingCode = " & Energy.DHWOnlyHeatingCode
            strSQL = strSQL & ", DHWOnlyFuelCode = " & Energy.DHWOnlyFuelCode
            strSQL = strSQL & ", DHWOnlyCharging = " & sqlText(Energy.DHWOnlyCharging)
            strSQL = strSQL & ", DHWOnlyMainsDistributionType = " & sqlText(Energy.DHWOnlyMainsDistributionType)

            ' The three WWHRS room counts are numbers. The two WWHRS systems that follow use the
            ' suffixes 1 and 2.
            strSQL = strSQL & ", WWHRSRooms = " & Energy.WWHRSRooms
            strSQL = strSQL & ", WWHRSRooms2 = " & Energy.WWHRSRooms2
            strSQL = strSQL & ", WWHRSRooms3 = " & Energy.WWHRSRooms3
            ' Each WWHRS system writes a presence flag, a code joined with &, three identity text
            ' fields and two shower counts joined with &.
            strSQL = strSQL & ", WWHRSPresent1 = " & BooleanToInt(Energy.WWHRSPresent1)
            strSQL = strSQL & ", WWHRSCode1 = " & Energy.WWHRSCode1
            strSQL = strSQL & ", WWHRSManufacturer1 = " & sqlText(Energy.WWHRSManufacturer1)
            strSQL = strSQL & ", WWHRSModel1 = " & sqlText(Energy.WWHRSModel1)
            strSQL = strSQL & ", WWHRSVersion1 = " & sqlText(Energy.WWHRSVersion1)
            ' The shower counts are joined with &. Two showers over baths writes ",
            ' WWHRSShowersBath1 = 2".
            strSQL = strSQL & ", WWHRSShowersBath1 = " & Energy.WWHRSShowersBath1
            strSQL = strSQL & ", WWHRSShowersNoBath1 = " & Energy.WWHRSShowersNoBath1
            strSQL = strSQL & ", WWHRSPresent2 = " & BooleanToInt(Energy.WWHRSPresent2)
            strSQL = strSQL & ", WWHRSCode2 = " & Energy.WWHRSCode2
            strSQL = strSQL & ", WWHRSManufacturer2 = " & sqlText(Energy.WWHRSManufacturer2)
            strSQL = strSQL & ", WWHRSModel2 = " & sqlText(Energy.WWHRSModel2)
            strSQL = strSQL & ", WWHRSVersion2 = " & sqlText(Energy.WWHRSVersion2)
            strSQL = strSQL & ", WWHRSShowersBath2 = " & Energy.WWHRSShowersBath2
            strSQL = strSQL & ", WWHRSShowersNoBath2 = " & Energy.WWHRSShowersNoBath2
            ' The solar water heating angle, orientation and shading are text, and the area,
            ' efficiency, heat loss and storage volume are numbers.
            strSQL = strSQL & ", SolarHeatingPresent = " & BooleanToInt(Energy.SolarHeatingPresent)
            strSQL = strSQL & ", SolarHeatingKnown = " & BooleanToInt(Energy.SolarHeatingKnown)
            strSQL = strSQL & ", SolarHeatingEvidence1 = " & sqlText(Energy.SolarHeatingEvidence1)
            strSQL = strSQL & ", SolarHeatingEvidence2 = " & sqlText(Energy.SolarHeatingEvidence2)
            strSQL = strSQL & ", SolarHeatingCollectorSource = " & sqlText(Energy.SolarHeatingCollectorSource)
            strSQL = strSQL & ", SolarHeatingCollectorType = " & sqlText(Energy.SolarHeatingCollectorType)
            strSQL = strSQL & ", SolarHeatingCollectorAngle = " & sqlText(Energy.SolarHeatingCollectorAngle)
            strSQL = strSQL & ", SolarHeatingCollectorOrientation = " & sqlText(Energy.SolarHeatingCollectorOrientation)
            strSQL = strSQL & ", SolarHeatingShading = " & sqlText(Energy.SolarHeatingShading)
            ' The solar collector area through Str. An area of 3.5 writes ", SolarHeatingArea =
            ' 3.5".
            strSQL = strSQL & ", SolarHeatingArea = " & Str(Energy.SolarHeatingArea)
            strSQL = strSQL & ", SolarHeatingZLCEfficiency = " & Str(Energy.SolarHeatingZLCEfficiency)
            strSQL = strSQL & ", SolarHeatingAreaCollectorHeatLoss = " & Str(Energy.SolarHeatingAreaCollectorHeatLoss)
            ' The storage known and combined flags go through BooleanToInt, the volume through Str
            ' and the pump type through sqlText.
            strSQL = strSQL & ", SolarHeatingStorageKnown = " & BooleanToInt(Energy.SolarHeatingStorageKnown)
            strSQL = strSQL & ", SolarHeatingStorageCombined = " & BooleanToInt(Energy.SolarHeatingStorageCombined)
            strSQL = strSQL & ", SolarHeatingStorageVolume = " & Str(Energy.SolarHeatingStorageVolume)
            strSQL = strSQL & ", SolarHeatingPumpType = " & sqlText(Energy.SolarHeatingPumpType)
            ' Up to three PV arrays. The first has no suffix, and the second and third use the
            ' suffixes 2 and 3.
            strSQL = strSQL & ", PVPresent = " & BooleanToInt(Energy.PVPresent)
            strSQL = strSQL & ", PVKnown = " & BooleanToInt(Energy.PVKnown)
            strSQL = strSQL & ", PVEvidence = " & sqlText(Energy.PVEvidence)
            ' PVPercentage is joined with &, while each PVPower goes through Str. A 40 percent
            ' roof and 2.5 kW write ", PVPercentage = 40, PVPower =  2.5".
            strSQL = strSQL & ", PVPercentage = " & Energy.PVPercentage
            strSQL = strSQL & ", PVPower = " & Str(Energy.PVPower)
            strSQL = strSQL & ", PVOrientation = " & sqlText(Energy.PVOrientation)
            strSQL = strSQL & ", PVAngle = " & sqlText(Energy.PVAngle)
            strSQL = strSQL & ", PVShading = " & sqlText(Energy.PVShading)
            ' The second PV array writes only power, orientation, angle and shading. The presence,
            ' known, evidence and percentage columns exist only once, for the first array.
            strSQL = strSQL & ", PVPower2 = " & Str(Energy.PVPower2)
            strSQL = strSQL & ", PVOrientation2 = " & sqlText(Energy.PVOrientation2)
            strSQL = strSQL & ", PVAngle2 = " & sqlText(Energy.PVAngle2)
            strSQL = strSQL & ", PVShading2 = " & sqlText(Energy.PVShading2)
            strSQL = strSQL & ", PVPower3 = " & Str(Energy.PVPower3)
            strSQL = strSQL & ", PVOrientation3 = " & sqlText(Energy.PVOrientation3)
            strSQL = strSQL & ", PVAngle3 = " & sqlText(Energy.PVAngle3)
            strSQL = strSQL & ", PVShading3 = " & sqlText(Energy.PVShading3)

            ' The wind turbine count, rotor diameter and height are numbers. The CW fields that
            ' follow are flags.
            strSQL = strSQL & ", WTPresent = " & BooleanToInt(Energy.WTPresent)
            strSQL = strSQL & ", WTKnown = " & BooleanToInt(Energy.WTKnown)
            strSQL = strSQL & ", WTEvidence = " & sqlText(Energy.WTEvidence)
            ' WTNoOfTurbines is joined with &, while the rotor diameter and height go through Str.
            strSQL = strSQL & ", WTNoOfTurbines = " & Energy.WTNoOfTurbines
            strSQL = strSQL & ", WTRotorDiameter = " & Str(Energy.WTRotorDiameter)
            strSQL = strSQL & ", WTTurbineHeight = " & Str(Energy.WTTurbineHeight)
            ' The three CW fields, access issues, narrow cavity and high exposure, are flags
            ' through BooleanToInt.
            strSQL = strSQL & ", CWAccessIssues = " & BooleanToInt(Energy.CWAccessIssues)
            strSQL = strSQL & ", CWNarrowCavity = " & BooleanToInt(Energy.CWNarrowCavity)
            strSQL = strSQL & ", CWHighExposure = " & BooleanToInt(Energy.CWHighExposure)

            ' The heating and fuel codes are appended as numbers.
            strSQL = strSQL & ", HeatingCodePrimary = " & Energy.HeatingCodePrimary
            strSQL = strSQL & ", FuelCodePrimary = " & Energy.FuelCodePrimary
            strSQL = strSQL & ", HeatingCodeControls = " & Energy.HeatingCodeControls
            strSQL = strSQL & ", HeatingCodeSecondary = " & Energy.HeatingCodeSecondary
            strSQL = strSQL & ", FuelCodeSecondary = " & Energy.FuelCodeSecondary
            strSQL = strSQL & ", HeatingCodeWater = " & Energy.HeatingCodeWater
            strSQL = strSQL & ", FuelCodeWater = " & Energy.FuelCodeWater

            ' WaterHeatingFuel is text. It sits among the numeric codes, so it still needs
            ' sqlText.
            strSQL = strSQL & ", WaterHeatingFuel = " & sqlText(Energy.WaterHeatingFuel)
            ' The second system's heating, fuel and controls codes are joined with &, matching the
            ' first system's codes above.
            strSQL = strSQL & ", HeatingCodePrimary_2 = " & Energy.HeatingCodePrimary_2
            strSQL = strSQL & ", FuelCodePrimary_2 = " & Energy.FuelCodePrimary_2
            strSQL = strSQL & ", HeatingCodeControls_2 = " & Energy.HeatingCodeControls_2

            ' The boiler database version is text and its date goes through sqlTime.
            strSQL = strSQL & ", BoilerDatabaseVersion = " & sqlText(Energy.BoilerDatabaseVersion)
            strSQL = strSQL & ", BoilerDatabaseDate = " & sqlTime(Energy.BoilerDatabaseDate)

            ' The boiler code, efficiency, group and warm-air count are numbers. The fan-assisted
            ' and condensing fields are flags. The second set uses the suffix _2.
            strSQL = strSQL & ", BoilerCode = " & Energy.BoilerCode
            strSQL = strSQL & ", BoilerEfficiency = " & Str(Energy.BoilerEfficiency)
            strSQL = strSQL & ", PrimaryHeatingGroup = " & Energy.PrimaryHeatingGroup
            strSQL = strSQL & ", AutoFanAssisted = " & BooleanToInt(Energy.AutoFanAssisted)
            strSQL = strSQL & ", NoOfWarmAir = " & Energy.NoOfWarmAir
            strSQL = strSQL & ", CondensingBoiler = " & BooleanToInt(Energy.CondensingBoiler)
            ' BoilerCode_2 and the other _2 boiler fields follow the same text form as the first
            ' set: codes joined with &, efficiency through Str and flags through BooleanToInt.
            strSQL = strSQL & ", BoilerCode_2 = " & Energy.BoilerCode_2
            strSQL = strSQL & ", BoilerEfficiency_2 = " & Str(Energy.BoilerEfficiency_2)
            strSQL = strSQL & ", PrimaryHeatingGroup_2 = " & Energy.PrimaryHeatingGroup_2
            strSQL = strSQL & ", AutoFanAssisted_2 = " & BooleanToInt(Energy.AutoFanAssisted_2)
            strSQL = strSQL & ", NoOfWarmAir_2 = " & Energy.NoOfWarmAir_2
            strSQL = strSQL & ", CondensingBoiler_2 = " & BooleanToInt(Energy.CondensingBoiler_2)

            ' These column names begin with an underscore, exactly as the property names do. The
            ' database columns must carry the same names, because the text before " = " is used
            ' unchanged.
            strSQL = strSQL & ", _StoreType = " & sqlText(Energy._StoreType)
            ' _StoreVolume and _StoreInsulationThickness are appended as numbers, while the store
            ' type and insulation type are text.
            strSQL = strSQL & ", _StoreVolume = " & Str(Energy._StoreVolume)
            strSQL = strSQL & ", _StoreInsulationType = " & sqlText(Energy._StoreInsulationType)
            strSQL = strSQL & ", _StoreInsulationThickness = " & Str(Energy._StoreInsulationThickness)
            ' _LastYearOfManufacture is text through sqlText, so a year is stored as text and not
            ' as a number or date.
            strSQL = strSQL & ", _LastYearOfManufacture = " & sqlText(Energy._LastYearOfManufacture)
            strSQL = strSQL & ", _MainType = " & sqlText(Energy._MainType)
            ' _AutoCombi, _StorageCombi and _Combi are three separate flags, each through
            ' BooleanToInt.
            strSQL = strSQL & ", _AutoCombi = " & BooleanToInt(Energy._AutoCombi)
            strSQL = strSQL & ", _StorageCombi = " & BooleanToInt(Energy._StorageCombi)
            strSQL = strSQL & ", _Combi = " & BooleanToInt(Energy._Combi)
            strSQL = strSQL & ", _FlueType = " & sqlText(Energy._FlueType)
            strSQL = strSQL & ", _FanAssisted = " & BooleanToInt(Energy._FanAssisted)
            strSQL = strSQL & ", _ServiceProvision = " & sqlText(Energy._ServiceProvision)
            ' _HWVessel is the last field of the first set. The second set begins again at store
            ' type.
            strSQL = strSQL & ", _HWVessel = " & sqlText(Energy._HWVessel)

            ' A parallel set for the second system, the same 13 fields with the suffix _2.
            strSQL = strSQL & ", _StoreType_2 = " & sqlText(Energy._StoreType_2)
            strSQL = strSQL & ", _StoreVolume_2 = " & Str(Energy._StoreVolume_2)
            strSQL = strSQL & ", _StoreInsulationType_2 = " & sqlText(Energy._StoreInsulationType_2)
            strSQL = strSQL & ", _StoreInsulationThickness_2 = " & Str(Energy._StoreInsulationThickness_2)
            strSQL = strSQL & ", _LastYearOfManufacture_2 = " & sqlText(Energy._LastYearOfManufacture_2)
            strSQL = strSQL & ", _MainType_2 = " & sqlText(Energy._MainType_2)
            strSQL = strSQL & ", _AutoCombi_2 = " & BooleanToInt(Energy._AutoCombi_2)
            strSQL = strSQL & ", _StorageCombi_2 = " & BooleanToInt(Energy._StorageCombi_2)
            strSQL = strSQL & ", _Combi_2 = " & BooleanToInt(Energy._Combi_2)
            strSQL = strSQL & ", _FlueType_2 = " & sqlText(Energy._FlueType_2)
            strSQL = strSQL & ", _FanAssisted_2 = " & BooleanToInt(Energy._FanAssisted_2)
            strSQL = strSQL & ", _ServiceProvision_2 = " & sqlText(Energy._ServiceProvision_2)
            strSQL = strSQL & ", _HWVessel_2 = " & sqlText(Energy._HWVessel_2)

            ' ED version is text and its date goes through sqlTime.
            strSQL = strSQL & ", EDVersion = " & sqlText(Energy.EDVersion)
            strSQL = strSQL & ", EDDate = " & sqlTime(Energy.EDDate)

            ' These four values are appended as numbers. Each _2 value belongs to the second
            ' system.
            strSQL = strSQL & ", _BoilerECase = " & Str(Energy._BoilerECase)
            strSQL = strSQL & ", _BoilerEWater = " & Str(Energy._BoilerEWater)

            ' _BoilerECase_2 and _BoilerEWater_2 are the last assignments of the third table.
            ' Nothing follows them, so the returned text ends with the Str output and has no
            ' trailing comma.
            strSQL = strSQL & ", _BoilerECase_2 = " & Str(Energy._BoilerECase_2)
            strSQL = strSQL & ", _BoilerEWater_2 = " & Str(Energy._BoilerEWater_2)

        End If
        ' Returns Nothing when intTableNumber is not 1, 2 or 3, because strSQL starts as Nothing
        ' and no block runs. Callers must handle that before wrapping the result in a statement.
        Return strSQL
    End Function

End Class
