Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface


    ''' <summary>
    ''' Builds only the comma-separated "Column = value" list of an update. The statement keyword,
    ''' table name and row filter are not included and must be added around the result. Pairs are
    ''' appended in a fixed sequence, and nothing here touches the database. A column name that does
    ''' not exist in the table only fails later, when the assembled statement runs.
    ''' </summary>
    Public Function FormatEnergyFields(ByVal Energy As SAP2009Data) As String
        ' Starting from Nothing works because VB's & treats Nothing as an empty string. The first
        ' append therefore yields exactly "SAPversion = ..." with nothing before it.
        Dim sql As String = Nothing

        ' This is the only pair without a leading ", ". Every later line begins with ", " so the
        ' list joins up. If this line is removed or moved down, the new first line must drop its
        ' comma, or the result will start with a stray separator.
        sql &= "SAPversion = " & sqlText(Energy.SAPversion)
        ' ProductDatabaseVersion sits between SAPversion and its own date. Every value in this
        ' list is a literal, not a column reference, so the order of pairs does not change what
        ' the update stores. It only decides where each column appears in the text, which means a
        ' new pair can go anywhere after the first line.
        sql &= ", ProductDatabaseVersion = " & sqlText(Energy.ProductDatabaseVersion)
        ' Dates go through sqlTime rather than being appended directly. This keeps one formatting
        ' path for ProductDatabaseDate, EDDate and SurveyDate.
        sql &= ", ProductDatabaseDate = " & sqlTime(Energy.ProductDatabaseDate)
        ' EDVersion and EDDate form a version/date pair shaped like ProductDatabaseVersion and
        ' ProductDatabaseDate. The version goes through sqlText and the date through sqlTime.
        sql &= ", EDVersion = " & sqlText(Energy.EDVersion)
        sql &= ", EDDate = " & sqlTime(Energy.EDDate)
        ' Numbers are written unquoted with Str, so the decimal point is always a full stop,
        ' whatever the culture: 21.5 gives ", TERValue =  21.5" (Str adds a leading space).
        sql &= ", TERValue = " & Str(Energy.TERValue)
        ' For a negative number, Str puts the minus sign where the leading space would be. So -3
        ' gives ", TERRating = -3" while 3 gives ", TERRating =  3". Both are still plain numeric
        ' literals.
        sql &= ", TERRating = " & Str(Energy.TERRating)
        ' DERValue and DERRating repeat the TER value/rating pair. TER and DER have no band
        ' column, while the EI and SAP groups below each add a third, text-valued band field.
        sql &= ", DERValue = " & Str(Energy.DERValue)
        ' VB member lookup ignores case, so Energy.DERrating resolves whatever casing is used.
        ' Only the quoted column name reaches the database, and that spelling is the one that must
        ' match the table.
        sql &= ", DERRating = " & Str(Energy.DERrating)
        ' EIValue and EIRating are numbers through Str. EIBand, two lines down, goes through
        ' sqlText, so the band travels in a different form from its numeric value.
        sql &= ", EIValue = " & Str(Energy.EIValue)
        sql &= ", EIRating = " & Str(Energy.EIRating)
        sql &= ", EIBand = " & sqlText(Energy.EIBand)
        ' SAPValue, SAPRating and SAPBand mirror the EI triple: two numbers via Str, then a band
        ' via sqlText. Neither band is worked out here from its value. Each is copied from the
        ' Energy object as it stands.
        sql &= ", SAPValue = " & Str(Energy.SAPValue)
        sql &= ", SAPRating = " & Str(Energy.SAPrating)
        sql &= ", SAPBand = " & sqlText(Energy.SAPBand)
        ' FEERating stands alone with no matching value column. The two RHI figures after it are
        ' separate Str numbers, and nothing here adds or compares them.
        sql &= ", FEERating = " & Str(Energy.FEErating)
        sql &= ", RHIWaterHeating = " & Str(Energy.RHIWaterHeating)
        sql &= ", RHISpaceHeating = " & Str(Energy.RHISpaceHeating)
        ' CSH is appended with & alone, without Str or sqlText. & uses VB's default string
        ' conversion, which writes no leading space. An Integer 3 gives ", CSH = 3", where Str(3)
        ' would give " 3". A fractional value would take the current culture's decimal separator,
        ' unlike the Str fields.
        sql &= ", CSH = " & Energy.CSH
        ' Flags go through BooleanToInt, so the text written is that function's result. A Boolean
        ' appended directly with & would instead give "True" or "False".
        sql &= ", ZCpass = " & BooleanToInt(Energy.ZCpass)
        ' Emissions and primary energy each come as a total and a per-square-metre figure, four
        ' separate Str values. The per-m2 figures are not derived here from the totals, so any
        ' relation between them is whatever the object already holds.
        sql &= ", CO2emissions = " & Str(Energy.CO2Emissions)
        sql &= ", CO2emissionsM2 = " & Str(Energy.CO2EmissionsM2)
        sql &= ", PrimaryEnergy = " & Str(Energy.PrimaryEnergy)
        sql &= ", PrimaryEnergyM2 = " & Str(Energy.PrimaryEnergyM2)
        ' EnergyCost is another bare Str number. Str adds no currency symbol and no grouping
        ' separators.
        sql &= ", EnergyCost = " & Str(Energy.EnergyCost)
        ' Every flag in this list shares BooleanToInt, so a change to that function alters all the
        ' flag columns in this statement together.
        sql &= ", ElementalCompliance = " & BooleanToInt(Energy.ElementalCompliance)
        ' SAPsystem and Region are text pairs, and the flags WelshEPC and PEA sit among them.
        ' Mixing kinds is fine because each pair is independent of its neighbours.
        sql &= ", SAPsystem = " & sqlText(Energy.SAPSystem)
        sql &= ", Region = " & sqlText(Energy.Region)
        sql &= ", WelshEPC = " & BooleanToInt(Energy.WelshEPC)
        sql &= ", PEA = " & BooleanToInt(Energy.PEA)
        sql &= ", ITRegion = " & sqlText(Energy.ITRegion)
        sql &= ", SurveyDate = " & sqlTime(Energy.SurveyDate)
        sql &= ", TransactionType = " & sqlText(Energy.TransactionType)
        sql &= ", RPD = " & sqlText(Energy.RPD)
        sql &= ", DwellingType1 = " & sqlText(Energy.DwellingType1)
        sql &= ", DwellingType2 = " & sqlText(Energy.DwellingType2)
        ' YearOfConstruction goes through sqlText rather than Str. It therefore takes sqlText's
        ' form like the dwelling types around it, not Str's bare numeric form.
        sql &= ", YearOfConstruction = " & sqlText(Energy.YearOfConstruction)
        sql &= ", ElectricityTariff = " & sqlText(Energy.ElectricityTariff)
        ' The three lighting fields are appended with & and no helper. PercentLowEnergyLights is
        ' copied from the object, not computed from the two counts. If NoOfLights is 10 and
        ' NoOfLowEnergyLights is 4, the value 40 appears only if the object already holds 40.
        sql &= ", NoOfLights = " & Energy.NoOfLights
        sql &= ", NoOfLowEnergyLights = " & Energy.NoOfLowEnergyLights
        sql &= ", PercentLowEnergyLights = " & Energy.PercentLowEnergyLights
        sql &= ", SeparatedConservatoryPresent = " & BooleanToInt(Energy.SeparatedConservatoryPresent)
        ' MWT_TerrainType is written here among the dwelling details, while the other MWT_ fields
        ' come much later with the renewables. Since all values are literals, the split does not
        ' affect the stored row.
        sql &= ", MWT_TerrainType = " & sqlText(Energy.MWT_TerrainType)
        ' The habitable and heated habitable room counts go in bare with &. Nothing checks that
        ' the heated count is no larger than the total; both are copied as held.
        sql &= ", NoOfHabitableRooms = " & Energy.NoOfHabitableRooms
        sql &= ", NoOfHeatedHabitableRooms = " & Energy.NoOfHeatedHabitableRooms
        ' TMPKnown is written as text, while TBknown further down is a flag passed through
        ' BooleanToInt. The two columns therefore take differently shaped values.
        sql &= ", TMPKnown = " & sqlText(Energy.TMPKnown)
        ' ThermalMass goes through sqlText and TMPValue through Str, so the category and the
        ' figure are stored in different forms.
        sql &= ", ThermalMass = " & sqlText(Energy.ThermalMass)
        sql &= ", TMPValue = " & Str(Energy.TMPValue)
        sql &= ", TMPDescription44 = " & sqlText(Energy.TMPDescription44)
        sql &= ", TMPDescription45 = " & sqlText(Energy.TMPDescription45)
        sql &= ", TMPDescription46 = " & sqlText(Energy.TMPDescription46)
        sql &= ", TMPDescription47 = " & sqlText(Energy.TMPDescription47)
        ' The K-values use indices 44 to 47, the same as TMPDescription44 to 47 above, while the
        ' TMPArea series runs 1 to 47. Any new index needs a matching column in the table.
        sql &= ", TMPKValue44 = " & Energy.TMPKValue44
        sql &= ", TMPKValue45 = " & Energy.TMPKValue45
        sql &= ", TMPKValue46 = " & Energy.TMPKValue46
        sql &= ", TMPKValue47 = " & Energy.TMPKValue47
        ' The areas are written one per line with Str. Unlike the K-values, which are appended
        ' bare, they take Str's leading space and full stop. An area of 12.5 gives ", TMPArea1 =
        ' 12.5".
        sql &= ", TMPArea1 = " & Str(Energy.TMPArea1)
        sql &= ", TMPArea2 = " & Str(Energy.TMPArea2)
        sql &= ", TMPArea3 = " & Str(Energy.TMPArea3)
        sql &= ", TMPArea4 = " & Str(Energy.TMPArea4)
        sql &= ", TMPArea5 = " & Str(Energy.TMPArea5)
        sql &= ", TMPArea6 = " & Str(Energy.TMPArea6)
        sql &= ", TMPArea7 = " & Str(Energy.TMPArea7)
        sql &= ", TMPArea8 = " & Str(Energy.TMPArea8)
        sql &= ", TMPArea9 = " & Str(Energy.TMPArea9)
        sql &= ", TMPArea10 = " & Str(Energy.TMPArea10)
        sql &= ", TMPArea11 = " & Str(Energy.TMPArea11)
        sql &= ", TMPArea12 = " & Str(Energy.TMPArea12)
        sql &= ", TMPArea13 = " & Str(Energy.TMPArea13)
        sql &= ", TMPArea14 = " & Str(Energy.TMPArea14)
        sql &= ", TMPArea15 = " & Str(Energy.TMPArea15)
        sql &= ", TMPArea16 = " & Str(Energy.TMPArea16)
        sql &= ", TMPArea17 = " & Str(Energy.TMPArea17)
        sql &= ", TMPArea18 = " & Str(Energy.TMPArea18)
        sql &= ", TMPArea19 = " & Str(Energy.TMPArea19)
        sql &= ", TMPArea20 = " & Str(Energy.TMPArea20)
        sql &= ", TMPArea21 = " & Str(Energy.TMPArea21)
        sql &= ", TMPArea22 = " & Str(Energy.TMPArea22)
        sql &= ", TMPArea23 = " & Str(Energy.TMPArea23)
        sql &= ", TMPArea24 = " & Str(Energy.TMPArea24)
        sql &= ", TMPArea25 = " & Str(Energy.TMPArea25)
        sql &= ", TMPArea26 = " & Str(Energy.TMPArea26)
        sql &= ", TMPArea27 = " & Str(Energy.TMPArea27)
        sql &= ", TMPArea28 = " & Str(Energy.TMPArea28)
        sql &= ", TMPArea29 = " & Str(Energy.TMPArea29)
        sql &= ", TMPArea30 = " & Str(Energy.TMPArea30)
        sql &= ", TMPArea31 = " & Str(Energy.TMPArea31)
        sql &= ", TMPArea32 = " & Str(Energy.TMPArea32)
        sql &= ", TMPArea33 = " & Str(Energy.TMPArea33)
        sql &= ", TMPArea34 = " & Str(Energy.TMPArea34)
        sql &= ", TMPArea35 = " & Str(Energy.TMPArea35)
        sql &= ", TMPArea36 = " & Str(Energy.TMPArea36)
        sql &= ", TMPArea37 = " & Str(Energy.TMPArea37)
        sql &= ", TMPArea38 = " & Str(Energy.TMPArea38)
        sql &= ", TMPArea39 = " & Str(Energy.TMPArea39)
        sql &= ", TMPArea40 = " & Str(Energy.TMPArea40)
        sql &= ", TMPArea41 = " & Str(Energy.TMPArea41)
        sql &= ", TMPArea42 = " & Str(Energy.TMPArea42)
        sql &= ", TMPArea43 = " & Str(Energy.TMPArea43)
        sql &= ", TMPArea44 = " & Str(Energy.TMPArea44)
        sql &= ", TMPArea45 = " & Str(Energy.TMPArea45)
        sql &= ", TMPArea46 = " & Str(Energy.TMPArea46)
        sql &= ", TMPArea47 = " & Str(Energy.TMPArea47)
        ' LivingRoomArea uses Str like the TMP areas. It is a single value with no index.
        sql &= ", LivingRoomArea = " & Str(Energy.LivingRoomArea)
        sql &= ", Shading = " & sqlText(Energy.Shading)
        sql &= ", TBknown = " & BooleanToInt(Energy.TBknown)
        ' TBtype and TBReference are text, while TBYValue and TBHeatLoss are Str numbers.
        ' TBHeatLoss is not recomputed here from the value and length pairs below; it is copied as
        ' the object holds it.
        sql &= ", TBtype = " & sqlText(Energy.TBtype)
        sql &= ", TBReference = " & sqlText(Energy.TBReference)
        sql &= ", TBYValue = " & Str(Energy.TBYValue)
        sql &= ", TBHeatLoss = " & Str(Energy.TBHeatLoss)
        ' TBsource, TBvalue and TBlength are three parallel series, each running 1 to 23 over the
        ' same index. Extending one series means adding the same indices to the other two, plus
        ' their columns.
        sql &= ", TBsource1 = " & sqlText(Energy.TBsource1)

        sql &= ", TBsource2 = " & sqlText(Energy.TBsource2)
        sql &= ", TBsource3 = " & sqlText(Energy.TBsource3)
        sql &= ", TBsource4 = " & sqlText(Energy.TBsource4)
        sql &= ", TBsource5 = " & sqlText(Energy.TBsource5)
        sql &= ", TBsource6 = " & sqlText(Energy.TBsource6)
        sql &= ", TBsource7 = " & sqlText(Energy.TBsource7)
        sql &= ", TBsource8 = " & sqlText(Energy.TBsource8)
        sql &= ", TBsource9 = " & sqlText(Energy.TBsource9)
        sql &= ", TBsource10 = " & sqlText(Energy.TBsource10)
        sql &= ", TBsource11 = " & sqlText(Energy.TBsource11)
        sql &= ", TBsource12 = " & sqlText(Energy.TBsource12)
        sql &= ", TBsource13 = " & sqlText(Energy.TBsource13)
        sql &= ", TBsource14 = " & sqlText(Energy.TBsource14)
        sql &= ", TBsource15 = " & sqlText(Energy.TBsource15)
        sql &= ", TBsource16 = " & sqlText(Energy.TBsource16)
        sql &= ", TBsource17 = " & sqlText(Energy.TBsource17)
        sql &= ", TBsource18 = " & sqlText(Energy.TBsource18)
        sql &= ", TBsource19 = " & sqlText(Energy.TBsource19)
        sql &= ", TBsource20 = " & sqlText(Energy.TBsource20)
        sql &= ", TBsource21 = " & sqlText(Energy.TBsource21)
        sql &= ", TBsource22 = " & sqlText(Energy.TBsource22)
        sql &= ", TBsource23 = " & sqlText(Energy.TBsource23)
        ' TBvalue1 to TBvalue23 come after all 23 sources, so the three fields of one index are
        ' not adjacent. For example, TBsource5, TBvalue5 and TBlength5 each sit 23 lines after the
        ' previous one.
        sql &= ", TBvalue1 = " & Str(Energy.TBvalue1)
        sql &= ", TBvalue2 = " & Str(Energy.TBvalue2)
        sql &= ", TBvalue3 = " & Str(Energy.TBvalue3)
        sql &= ", TBvalue4 = " & Str(Energy.TBvalue4)
        sql &= ", TBvalue5 = " & Str(Energy.TBvalue5)
        sql &= ", TBvalue6 = " & Str(Energy.TBvalue6)
        sql &= ", TBvalue7 = " & Str(Energy.TBvalue7)
        sql &= ", TBvalue8 = " & Str(Energy.TBvalue8)
        sql &= ", TBvalue9 = " & Str(Energy.TBvalue9)
        sql &= ", TBvalue10 = " & Str(Energy.TBvalue10)
        sql &= ", TBvalue11 = " & Str(Energy.TBvalue11)
        sql &= ", TBvalue12 = " & Str(Energy.TBvalue12)
        sql &= ", TBvalue13 = " & Str(Energy.TBvalue13)
        sql &= ", TBvalue14 = " & Str(Energy.TBvalue14)
        sql &= ", TBvalue15 = " & Str(Energy.TBvalue15)
        sql &= ", TBvalue16 = " & Str(Energy.TBvalue16)
        sql &= ", TBvalue17 = " & Str(Energy.TBvalue17)
        sql &= ", TBvalue18 = " & Str(Energy.TBvalue18)
        sql &= ", TBvalue19 = " & Str(Energy.TBvalue19)
        sql &= ", TBvalue20 = " & Str(Energy.TBvalue20)
        sql &= ", TBvalue21 = " & Str(Energy.TBvalue21)
        sql &= ", TBvalue22 = " & Str(Energy.TBvalue22)
        sql &= ", TBvalue23 = " & Str(Energy.TBvalue23)
        ' TBlength values use Str like TBvalue. A length of 0 gives " 0", so an unused index still
        ' writes a numeric literal rather than leaving the column out.
        sql &= ", TBlength1 = " & Str(Energy.TBlength1)
        sql &= ", TBlength2 = " & Str(Energy.TBlength2)
        sql &= ", TBlength3 = " & Str(Energy.TBlength3)
        sql &= ", TBlength4 = " & Str(Energy.TBlength4)
        sql &= ", TBlength5 = " & Str(Energy.TBlength5)
        sql &= ", TBlength6 = " & Str(Energy.TBlength6)
        sql &= ", TBlength7 = " & Str(Energy.TBlength7)
        sql &= ", TBlength8 = " & Str(Energy.TBlength8)
        sql &= ", TBlength9 = " & Str(Energy.TBlength9)
        sql &= ", TBlength10 = " & Str(Energy.TBlength10)
        sql &= ", TBlength11 = " & Str(Energy.TBlength11)
        sql &= ", TBlength12 = " & Str(Energy.TBlength12)
        sql &= ", TBlength13 = " & Str(Energy.TBlength13)
        sql &= ", TBlength14 = " & Str(Energy.TBlength14)
        sql &= ", TBlength15 = " & Str(Energy.TBlength15)
        sql &= ", TBlength16 = " & Str(Energy.TBlength16)
        sql &= ", TBlength17 = " & Str(Energy.TBlength17)
        sql &= ", TBlength18 = " & Str(Energy.TBlength18)
        sql &= ", TBlength19 = " & Str(Energy.TBlength19)
        sql &= ", TBlength20 = " & Str(Energy.TBlength20)
        sql &= ", TBlength21 = " & Str(Energy.TBlength21)
        sql &= ", TBlength22 = " & Str(Energy.TBlength22)
        sql &= ", TBlength23 = " & Str(Energy.TBlength23)
        ' PressureTestType is text and PressureTestValue is a Str number. Both are written
        ' whatever the test type, because the method has no branches.
        sql &= ", PressureTestType = " & sqlText(Energy.PressureTestType)
        sql &= ", PressureTestValue = " & Str(Energy.PressureTestValue)
        ' WallStructure and FloorType are text. PercentDraughtStripped and NoOfStoreys after them
        ' are appended bare with &, so they carry no leading space.
        sql &= ", WallStructure = " & sqlText(Energy.WallStructure)
        sql &= ", FloorType = " & sqlText(Energy.FloorType)
        sql &= ", PercentDraughtStripped = " & Energy.PercentDraughtStripped
        sql &= ", NoOfStoreys = " & Energy.NoOfStoreys
        sql &= ", DraughtLobbyPresent = " & BooleanToInt(Energy.DraughtLobbyPresent)
        ' Chimneys and flues are each split into MH, SH and Other counts. That gives six bare
        ' values in a fixed order, and no total column is written.
        sql &= ", NoOfChimneysMH = " & Energy.NoOfChimneysMH
        sql &= ", NoOfChimneysSH = " & Energy.NoOfChimneysSH
        sql &= ", NoOfChimneysOther = " & Energy.NoOfChimneysOther
        sql &= ", NoOfFluesMH = " & Energy.NoOfFluesMH
        sql &= ", NoOfFluesSH = " & Energy.NoOfFluesSH
        sql &= ", NoOfFluesOther = " & Energy.NoOfFluesOther
        ' Fans, vents and gas fires are bare counts like the chimneys and flues above.
        sql &= ", NoOfFans = " & Energy.NoOfFans
        sql &= ", NoOfVents = " & Energy.NoOfVents
        sql &= ", NoOfGasFires = " & Energy.NoOfGasFires
        ' NoOfShelteredSides uses Str although its neighbours are bare. So 2 is written as " 2"
        ' with a leading space, while a NoOfGasFires of 2 is written as "2".
        sql &= ", NoOfShelteredSides = " & Str(Energy.NoOfShelteredSides)
        ' VentilationType and VentilationSource are text; the SFP and MVHR figures after them are
        ' Str numbers.
        sql &= ", VentilationType = " & sqlText(Energy.VentilationType)
        sql &= ", VentilationSource = " & sqlText(Energy.VentilationSource)
        sql &= ", SFPValue = " & Str(Energy.SFPValue)
        sql &= ", MVHRValue = " & Str(Energy.MVHRValue)
        ' NoOfWetRooms and VentilationCode are appended bare. VentilationType went through
        ' sqlText, so the code and the type are stored in different forms.
        sql &= ", NoOfWetRooms = " & Energy.NoOfWetRooms
        sql &= ", VentilationCode = " & Energy.VentilationCode
        sql &= ", VentilationDuctingType = " & sqlText(Energy.VentilationDuctingType)
        sql &= ", VentilationDuctingInsulated = " & BooleanToInt(Energy.VentilationDuctingInsulated)
        ' ApprovedInsulationScheme is a flag placed among the ventilation fields and is written
        ' through BooleanToInt, like the ducting flag just above.
        sql &= ", ApprovedInsulationScheme = " & BooleanToInt(Energy.ApprovedInsulationScheme)
        sql &= ", VentilationDescription = " & sqlText(Energy.VentilationDescription)
        ' Kitchen fans come as three SFP values and three counts. Index n of KitchenSFP pairs with
        ' index n of KitchenNoOfFans; the SFPs go through Str and the counts are bare. The Other
        ' fans below repeat this layout.
        sql &= ", KitchenSFP1 = " & Str(Energy.KitchenSFP1)
        sql &= ", KitchenSFP2 = " & Str(Energy.KitchenSFP2)
        sql &= ", KitchenSFP3 = " & Str(Energy.KitchenSFP3)
        sql &= ", KitchenNoOfFans1 = " & Energy.KitchenNoOfFans1
        sql &= ", KitchenNoOfFans2 = " & Energy.KitchenNoOfFans2
        sql &= ", KitchenNoOfFans3 = " & Energy.KitchenNoOfFans3
        sql &= ", OtherSFP1 = " & Str(Energy.OtherSFP1)
        sql &= ", OtherSFP2 = " & Str(Energy.OtherSFP2)
        sql &= ", OtherSFP3 = " & Str(Energy.OtherSFP3)
        sql &= ", OtherNoOfFans1 = " & Energy.OtherNoOfFans1
        sql &= ", OtherNoOfFans2 = " & Energy.OtherNoOfFans2
        sql &= ", OtherNoOfFans3 = " & Energy.OtherNoOfFans3
        ' SmokelessZone and PrimaryHeatingType close the general section, just before
        ' NoOfHeatingSystems and the heating system blocks.
        sql &= ", SmokelessZone = " & BooleanToInt(Energy.SmokelessZone)
        sql &= ", PrimaryHeatingType = " & sqlText(Energy.PrimaryHeatingType)
        ' NoOfHeatingSystems goes through sqlText and is written like a text field. Other counts,
        ' such as NoOfStoreys and NoOfFans, are appended as bare numbers.
        sql &= ", NoOfHeatingSystems = " & sqlText(Energy.NoOfHeatingSystems)
        ' This starts the first main heating system. The fields from here through BoilerInterlock
        ' are repeated below with a "2" suffix.
        sql &= ", FuelCodePrimary = " & Energy.FuelCodePrimary
        sql &= ", PrimaryHeatingFuel = " & sqlText(Energy.PrimaryHeatingFuel)
        ' BoilerSelect is text and BoilerCode is appended bare, so a selection and its code are
        ' stored side by side in different forms. Nothing here checks that they agree.
        sql &= ", BoilerSelect = " & sqlText(Energy.BoilerSelect)
        sql &= ", BoilerCode = " & Energy.BoilerCode
        sql &= ", BoilerMainType = " & sqlText(Energy.BoilerMainType)
        sql &= ", HeatingCodePrimary = " & Energy.HeatingCodePrimary
        sql &= ", BoilerType = " & sqlText(Energy.BoilerType)
        sql &= ", BoilerOptions = " & sqlText(Energy.BoilerOptions)
        sql &= ", BurnerControl = " & sqlText(Energy.BurnerControl)
        sql &= ", HetasApproved = " & BooleanToInt(Energy.HetasApproved)
        sql &= ", BoilerDescription = " & sqlText(Energy.BoilerDescription)
        ' Winter and summer boiler efficiencies are separate Str numbers, and neither is derived
        ' from the other here.
        sql &= ", BoilerEfficiency = " & Str(Energy.BoilerEfficiency)
        sql &= ", BoilerEfficiencySummer = " & Str(Energy.BoilerEfficiencySummer)
        ' The FGHRS fields carry the suffix 1 even though the rest of this first system has none.
        ' FGHRS fields ending in 1 go with this block and those ending in 2 with the second, so
        ' the suffix is the system number.
        sql &= ", FGHRSCode1 = " & Energy.FGHRSCode1
        sql &= ", FGHRSPresent1 = " & BooleanToInt(Energy.FGHRSPresent1)
        sql &= ", FGHRSCloseCoupledStore1 = " & BooleanToInt(Energy.FGHRSCloseCoupledStore1)
        sql &= ", FGHRSPVPresent1 = " & BooleanToInt(Energy.FGHRSPVPresent1)
        ' FGHRSPVPower1 is a Str number, while orientation, angle and shading are text. This
        ' matches the layout of the PV fields further down.
        sql &= ", FGHRSPVPower1 = " & Str(Energy.FGHRSPVPower1)
        sql &= ", FGHRSPVOrientation1 = " & sqlText(Energy.FGHRSPVOrientation1)
        sql &= ", FGHRSPVAngle1 = " & sqlText(Energy.FGHRSPVAngle1)
        sql &= ", FGHRSPVShading1 = " & sqlText(Energy.FGHRSPVShading1)
        ' BoilerECase and BoilerEWater are Str numbers, written whatever the boiler type since
        ' nothing here branches on it.
        sql &= ", BoilerECase = " & Str(Energy.BoilerECase)
        sql &= ", BoilerEWater = " & Str(Energy.BoilerEWater)
        ' PrimaryHeatingGroup and HeatingCodeControls are appended bare, like the fuel and heating
        ' codes at the top of this block.
        sql &= ", PrimaryHeatingGroup = " & Energy.PrimaryHeatingGroup
        sql &= ", HeatingCodeControls = " & Energy.HeatingCodeControls
        sql &= ", HeatingSystemControlType = " & sqlText(Energy.HeatingSystemControlType)
        sql &= ", PumpType = " & sqlText(Energy.PumpType)
        sql &= ", OilPumpType = " & sqlText(Energy.OilPumpType)
        sql &= ", FlueType = " & sqlText(Energy.FlueType)
        sql &= ", FanAssistedPresent = " & BooleanToInt(Energy.FanAssistedPresent)
        sql &= ", WarmAirPresent = " & BooleanToInt(Energy.WarmAirPresent)
        sql &= ", EmitterType = " & sqlText(Energy.EmitterType)
        sql &= ", CompensatorType = " & sqlText(Energy.CompensatorType)
        sql &= ", ThermalStoreType = " & sqlText(Energy.ThermalStoreType)
        sql &= ", BoilerInterlock = " & BooleanToInt(Energy.BoilerInterlock)

        ' The second system mirrors the block above field for field. The one exception is
        ' BoilerFraction2, which has no counterpart without a suffix.
        sql &= ", FuelCodePrimary2 = " & Energy.FuelCodePrimary2
        ' Every second-system column is written on each call. No line here reads
        ' NoOfHeatingSystems to decide whether to include them, so unused second-system members
        ' are stored as they stand.
        sql &= ", PrimaryHeatingFuel2 = " & sqlText(Energy.PrimaryHeatingFuel2)
        sql &= ", BoilerSelect2 = " & sqlText(Energy.BoilerSelect2)
        sql &= ", BoilerCode2 = " & Energy.BoilerCode2
        sql &= ", BoilerMainType2 = " & sqlText(Energy.BoilerMainType2)
        sql &= ", HeatingCodePrimary2 = " & Energy.HeatingCodePrimary2
        sql &= ", BoilerType2 = " & sqlText(Energy.BoilerType2)
        sql &= ", BoilerOptions2 = " & sqlText(Energy.BoilerOptions2)
        sql &= ", BurnerControl2 = " & sqlText(Energy.BurnerControl2)
        ' Unlike HetasApproved above, this value is passed through CBool before BooleanToInt.
        ' CBool accepts a Boolean, a number, or the text "True" or "False". Any other string
        ' raises InvalidCastException, which ends the whole build rather than spoiling just this
        ' one field.
        sql &= ", HetasApproved2 = " & BooleanToInt(CBool(Energy.HetasApproved2))
        sql &= ", BoilerDescription2 = " & sqlText(Energy.BoilerDescription2)
        sql &= ", BoilerEfficiency2 = " & Str(Energy.BoilerEfficiency2)
        sql &= ", BoilerEfficiencySummer2 = " & Str(Energy.BoilerEfficiencySummer2)
        sql &= ", BoilerFraction2 = " & Str(Energy.BoilerFraction2)
        sql &= ", FGHRSCode2 = " & Energy.FGHRSCode2
        sql &= ", FGHRSPresent2 = " & BooleanToInt(Energy.FGHRSPresent2)
        sql &= ", FGHRSCloseCoupledStore2 = " & BooleanToInt(Energy.FGHRSCloseCoupledStore2)
        sql &= ", FGHRSPVPresent2 = " & BooleanToInt(Energy.FGHRSPVPresent2)
        sql &= ", FGHRSPVPower2 = " & Str(Energy.FGHRSPVPower2)
        sql &= ", FGHRSPVOrientation2 = " & sqlText(Energy.FGHRSPVOrientation2)
        sql &= ", FGHRSPVAngle2 = " & sqlText(Energy.FGHRSPVAngle2)
        sql &= ", FGHRSPVShading2 = " & sqlText(Energy.FGHRSPVShading2)
        sql &= ", BoilerECase2 = " & Str(Energy.BoilerECase2)
        sql &= ", BoilerEWater2 = " & Str(Energy.BoilerEWater2)
        sql &= ", PrimaryHeatingGroup2 = " & Energy.PrimaryHeatingGroup2
        sql &= ", HeatingCodeControls2 = " & Energy.HeatingCodeControls2
        sql &= ", HeatingSystemControlType2 = " & sqlText(Energy.HeatingSystemControlType2)
        sql &= ", PumpType2 = " & sqlText(Energy.PumpType2)
        sql &= ", OilPumpType2 = " & sqlText(Energy.OilPumpType2)
        sql &= ", FlueType2 = " & sqlText(Energy.FlueType2)
        sql &= ", FanAssistedPresent2 = " & BooleanToInt(Energy.FanAssistedPresent2)
        sql &= ", WarmAirPresent2 = " & BooleanToInt(Energy.WarmAirPresent2)
        sql &= ", EmitterType2 = " & sqlText(Energy.EmitterType2)
        sql &= ", CompensatorType2 = " & sqlText(Energy.CompensatorType2)
        sql &= ", ThermalStoreType2 = " & sqlText(Energy.ThermalStoreType2)
        sql &= ", BoilerInterlock2 = " & BooleanToInt(Energy.BoilerInterlock2)

        ' Community heating sources 1 to 5 share one layout. Only source 1 carries
        ' CHPElectricalEfficiency; sources 2 to 5 go straight from fraction to heating code.
        sql &= ", CommunityHeatingSource1 = " & sqlText(Energy.CommunityHeatingSource1)
        sql &= ", CommunityHeatingFuel1 = " & sqlText(Energy.CommunityHeatingFuel1)
        ' Each community source writes its efficiency right after its EfficiencyKnown flag. The
        ' efficiency is written whether or not the flag is set. The same holds for every Known
        ' flag in this list, since nothing here skips or blanks a value.
        sql &= ", CommunityHeatingEfficiencyKnown1 = " & BooleanToInt(Energy.CommunityHeatingEfficiencyKnown1)
        sql &= ", CommunityHeatingEfficiency1 = " & Str(Energy.CommunityHeatingEfficiency1)
        ' The fractions for sources 1 to 5 are written as held. This method does not check that
        ' they add up to a whole.
        sql &= ", CommunityHeatingFraction1 = " & Str(Energy.CommunityHeatingFraction1)
        sql &= ", CHPElectricalEfficiency1 = " & Str(Energy.CHPElectricalEfficiency1)
        ' The heating and fuel codes of each source are appended bare, while the source and fuel
        ' names went through sqlText. As with the boiler, name and code are stored separately.
        sql &= ", CommunityHeatingCode1 = " & Energy.CommunityHeatingCode1
        sql &= ", CommunityFuelCode1 = " & Energy.CommunityFuelCode1

        sql &= ", CommunityHeatingSource2 = " & sqlText(Energy.CommunityHeatingSource2)
        sql &= ", CommunityHeatingFuel2 = " & sqlText(Energy.CommunityHeatingFuel2)
        sql &= ", CommunityHeatingEfficiencyKnown2 = " & BooleanToInt(Energy.CommunityHeatingEfficiencyKnown2)
        sql &= ", CommunityHeatingEfficiency2 = " & Str(Energy.CommunityHeatingEfficiency2)
        sql &= ", CommunityHeatingFraction2 = " & Str(Energy.CommunityHeatingFraction2)
        sql &= ", CommunityHeatingCode2 = " & Energy.CommunityHeatingCode2
        sql &= ", CommunityFuelCode2 = " & Energy.CommunityFuelCode2
        sql &= ", CommunityHeatingSource3 = " & sqlText(Energy.CommunityHeatingSource3)
        sql &= ", CommunityHeatingFuel3 = " & sqlText(Energy.CommunityHeatingFuel3)
        sql &= ", CommunityHeatingEfficiencyKnown3 = " & BooleanToInt(Energy.CommunityHeatingEfficiencyKnown3)
        sql &= ", CommunityHeatingEfficiency3 = " & Str(Energy.CommunityHeatingEfficiency3)
        sql &= ", CommunityHeatingFraction3 = " & Str(Energy.CommunityHeatingFraction3)
        sql &= ", CommunityHeatingCode3 = " & Energy.CommunityHeatingCode3
        sql &= ", CommunityFuelCode3 = " & Energy.CommunityFuelCode3
        sql &= ", CommunityHeatingSource4 = " & sqlText(Energy.CommunityHeatingSource4)
        sql &= ", CommunityHeatingFuel4 = " & sqlText(Energy.CommunityHeatingFuel4)
        sql &= ", CommunityHeatingEfficiencyKnown4 = " & BooleanToInt(Energy.CommunityHeatingEfficiencyKnown4)
        sql &= ", CommunityHeatingEfficiency4 = " & Str(Energy.CommunityHeatingEfficiency4)
        sql &= ", CommunityHeatingFraction4 = " & Str(Energy.CommunityHeatingFraction4)
        sql &= ", CommunityHeatingCode4 = " & Energy.CommunityHeatingCode4
        sql &= ", CommunityFuelCode4 = " & Energy.CommunityFuelCode4
        sql &= ", CommunityHeatingSource5 = " & sqlText(Energy.CommunityHeatingSource5)
        sql &= ", CommunityHeatingFuel5 = " & sqlText(Energy.CommunityHeatingFuel5)
        sql &= ", CommunityHeatingEfficiencyKnown5 = " & BooleanToInt(Energy.CommunityHeatingEfficiencyKnown5)
        sql &= ", CommunityHeatingEfficiency5 = " & Str(Energy.CommunityHeatingEfficiency5)
        sql &= ", CommunityHeatingFraction5 = " & Str(Energy.CommunityHeatingFraction5)
        sql &= ", CommunityHeatingCode5 = " & Energy.CommunityHeatingCode5
        sql &= ", CommunityFuelCode5 = " & Energy.CommunityFuelCode5
        ' These control and distribution fields have no source index. They are written once, after
        ' all five sources.
        sql &= ", CommunityHeatingControlType = " & sqlText(Energy.CommunityHeatingControlType)
        ' CommunityHeatingControlCode is bare, next to its sqlText control type. This is the same
        ' name/code split as the sources above.
        sql &= ", CommunityHeatingControlCode = " & Energy.CommunityHeatingControlCode
        ' The mains distribution fields are a text source, a Str factor and a text type. The
        ' DHWonly block later repeats them with a DHWonly prefix, with a Known flag in place of
        ' the source.
        sql &= ", MainsDistributionLossFactorSource = " & sqlText(Energy.MainsDistributionLossFactorSource)
        sql &= ", MainsDistributionLossFactor = " & Str(Energy.MainsDistributionLossFactor)
        sql &= ", MainsDistributionType = " & sqlText(Energy.MainsDistributionType)
        sql &= ", HeatingCodeSecondary = " & Energy.HeatingCodeSecondary
        sql &= ", FuelCodeSecondary = " & Energy.FuelCodeSecondary
        sql &= ", SecondaryHeatingType = " & sqlText(Energy.SecondaryHeatingType)
        ' GasFireSelect, manufacturer, model and test method are all text. GasFireEfficiency, a
        ' little below, is the only Str number in the gas fire fields.
        sql &= ", GasFireSelect = " & sqlText(Energy.GasFireSelect)
        sql &= ", GasFireManufacturer = " & sqlText(Energy.GasFireManufacturer)
        sql &= ", GasFireModel = " & sqlText(Energy.GasFireModel)
        sql &= ", GasFireTestMethod = " & sqlText(Energy.GasFireTestMethod)
        sql &= ", SecondaryHeatingSubType = " & sqlText(Energy.SecondaryHeatingSubType)
        sql &= ", GasFireEfficiency = " & Str(Energy.GasFireEfficiency)
        sql &= ", SecondaryHeatingHetasApproved = " & BooleanToInt(Energy.SecondaryHeatingHetasApproved)
        ' The air conditioning fields are written regardless of FixedAirConditioningPresent.
        ' ACEERValue, ACSEERValue and ACCooledArea are separate Str numbers.
        sql &= ", FixedAirConditioningPresent = " & BooleanToInt(Energy.FixedAirConditioningPresent)
        sql &= ", ACFuel = " & sqlText(Energy.ACFuel)
        sql &= ", ACEERKnown = " & BooleanToInt(Energy.ACEERKnown)
        sql &= ", ACSystemType = " & sqlText(Energy.ACSystemType)
        sql &= ", ACEnergyLabelClass = " & sqlText(Energy.ACEnergyLabelClass)
        sql &= ", ACEERValue = " & Str(Energy.ACEERValue)
        sql &= ", ACControlType = " & sqlText(Energy.ACControlType)
        sql &= ", ACSEERValue = " & Str(Energy.ACSEERValue)
        sql &= ", ACCooledArea = " & Str(Energy.ACCooledArea)
        ' HeatingCodeWater and FuelCodeWater are bare codes. The water fields after them mix
        ' sqlText, Str and BooleanToInt field by field.
        sql &= ", HeatingCodeWater = " & Energy.HeatingCodeWater
        sql &= ", FuelCodeWater = " & Energy.FuelCodeWater
        sql &= ", HotWaterHeatingType = " & sqlText(Energy.HotWaterHeatingType)
        sql &= ", HotWaterStoragePresent = " & BooleanToInt(Energy.HotWaterStoragePresent)
        sql &= ", ElectricImmersionOffPeak = " & BooleanToInt(Energy.ElectricImmersionOffPeak)
        sql &= ", WaterHeatingFuel = " & sqlText(Energy.WaterHeatingFuel)
        sql &= ", CylinderElectricBoiler = " & BooleanToInt(Energy.CylinderElectricBoiler)
        ' HWOnlyBoilerSelect and HWOnlyBoilerCode repeat the BoilerSelect/BoilerCode split: a text
        ' selection and a bare code.
        sql &= ", HWOnlyBoilerSelect = " & sqlText(Energy.HWOnlyBoilerSelect)
        sql &= ", HWOnlyBoilerCode = " & Energy.HWOnlyBoilerCode
        sql &= ", CommunityPlateHeatExchanger = " & BooleanToInt(Energy.CommunityPlateHeatExchanger)
        sql &= ", StorageCombinationBoiler = " & sqlText(Energy.StorageCombinationBoiler)
        sql &= ", KeepHotFacility = " & sqlText(Energy.KeepHotFacility)
        ' KeepHotElectric is appended with & alone, so its text is VB's default conversion of the
        ' member's type. If that type is Boolean, it arrives as "True" or "False", unlike
        ' KeepHotFacility's sqlText form and the BooleanToInt flags.
        sql &= ", KeepHotElectric = " & Energy.KeepHotElectric
        sql &= ", CombiTestMethod = " & sqlText(Energy.CombiTestMethod)
        sql &= ", ThermalStoreCPSUairingCupboard = " & BooleanToInt(Energy.ThermalStoreCPSUairingCupboard)
        ' WinterOperatingTemperature is turned into a string with CStr before sqlText, so it is
        ' stored as text. CStr follows the current culture, so a fractional value takes that
        ' culture's decimal separator.
        sql &= ", WinterOperatingTemperature = " & sqlText(CStr(Energy.WinterOperatingTemperature))
        ' PipeInsulationPresent and PipeMoreThan15 are separate flags, and the second is written
        ' even when the first is False.
        sql &= ", PipeInsulationPresent = " & BooleanToInt(Energy.PipeInsulationPresent)
        sql &= ", PipeMoreThan15 = " & BooleanToInt(Energy.PipeMoreThan15)
        sql &= ", SummerImmersionPresent = " & BooleanToInt(Energy.SummerImmersionPresent)
        sql &= ", SummerImmersionType = " & sqlText(Energy.SummerImmersionType)
        sql &= ", CylinderPresent = " & BooleanToInt(Energy.CylinderPresent)
        sql &= ", CylinderStatPresent = " & BooleanToInt(Energy.CylinderStatPresent)
        sql &= ", TimerPresent = " & BooleanToInt(Energy.TimerPresent)
        sql &= ", HeatExchangerArea = " & Str(Energy.HeatExchangerArea)
        ' HotWaterVolume is written as text, while OtherHotWaterVolume below is appended as a bare
        ' number. HotWaterInsulationThickness and OtherHotWaterInsulationThickness are split the
        ' same way.
        sql &= ", HotWaterVolume = " & sqlText(Energy.HotWaterVolume)
        sql &= ", OtherHotWaterVolume = " & Str(Energy.OtherHotWaterVolume)
        sql &= ", HotWaterStorageLossKnown = " & BooleanToInt(Energy.HotWaterStorageLossKnown)
        sql &= ", HotWaterStorageLossFactor = " & Str(Energy.HotWaterStorageLossFactor)
        sql &= ", HotWaterInsulationType = " & sqlText(Energy.HotWaterInsulationType)
        sql &= ", HotWaterInsulationThickness = " & sqlText(Energy.HotWaterInsulationThickness)
        sql &= ", OtherHotWaterInsulationThickness = " & Str(Energy.OtherHotWaterInsulationThickness)
        sql &= ", WaterUse125Litres = " & BooleanToInt(Energy.WaterUse125Litres)
        sql &= ", DHWonlySource = " & sqlText(Energy.DHWonlySource)
        sql &= ", DHWonlyFuel = " & sqlText(Energy.DHWonlyFuel)
        ' DHWonlyHeatEfficiency comes before its Known flag here, the reverse of the community
        ' sources, where the flag comes first. This changes only the position in the text.
        sql &= ", DHWonlyHeatEfficiency = " & Str(Energy.DHWonlyHeatEfficiency)
        sql &= ", DHWonlyHeatEfficiencyKnown = " & BooleanToInt(Energy.DHWonlyHeatEfficiencyKnown)
        sql &= ", DHWonlyFraction = " & Str(Energy.DHWonlyFraction)
        sql &= ", DHWonlyElectricalEfficiency = " & Str(Energy.DHWonlyElectricalEfficiency)
        sql &= ", DHWonlyHeatingCode = " & Energy.DHWonlyHeatingCode
        sql &= ", DHWonlyFuelCode = " & Energy.DHWonlyFuelCode
        ' The second hot-water-only source has no DHWonlyElectricalEfficiency field, unlike the
        ' first.
        sql &= ", DHWonlySource2 = " & sqlText(Energy.DHWonlySource2)
        sql &= ", DHWonlyFuel2 = " & sqlText(Energy.DHWonlyFuel2)
        sql &= ", DHWonlyHeatEfficiency2 = " & Str(Energy.DHWonlyHeatEfficiency2)
        sql &= ", DHWonlyHeatEfficiencyKnown2 = " & BooleanToInt(Energy.DHWonlyHeatEfficiencyKnown2)
        sql &= ", DHWonlyFraction2 = " & Str(Energy.DHWonlyFraction2)
        sql &= ", DHWonlyHeatingCode2 = " & Energy.DHWonlyHeatingCode2
        sql &= ", DHWonlyFuelCode2 = " & Energy.DHWonlyFuelCode2
        ' DHWOnlyCharging is spelled with a capital O, unlike the DHWonly columns around it. The
        ' quoted spelling is what is sent, so it must be kept exactly.
        sql &= ", DHWOnlyCharging = " & sqlText(Energy.DHWOnlyCharging)
        sql &= ", DHWonlyMainsDistributionLossFactorKnown = " & BooleanToInt(Energy.DHWonlyMainsDistributionLossFactorKnown)
        sql &= ", DHWonlyMainsDistributionLossFactor = " & Str(Energy.DHWonlyMainsDistributionLossFactor)
        sql &= ", DHWonlyMainsDistributionType = " & sqlText(Energy.DHWonlyMainsDistributionType)
        ' WWHRS entries 1 and 2 share one layout. WWHRSRooms after them carries no suffix and is
        ' written once.
        sql &= ", WWHRSCode1 = " & Energy.WWHRSCode1
        sql &= ", WWHRSPresent1 = " & BooleanToInt(Energy.WWHRSPresent1)
        ' The shower counts with and without a bath are appended bare for each WWHRS entry, as are
        ' the WWHRS codes.
        sql &= ", WWHRSShowersBath1 = " & Energy.WWHRSShowersBath1
        sql &= ", WWHRSShowersNoBath1 = " & Energy.WWHRSShowersNoBath1
        sql &= ", WWHRSCode2 = " & Energy.WWHRSCode2
        sql &= ", WWHRSPresent2 = " & BooleanToInt(Energy.WWHRSPresent2)
        sql &= ", WWHRSShowersBath2 = " & Energy.WWHRSShowersBath2
        sql &= ", WWHRSShowersNoBath2 = " & Energy.WWHRSShowersNoBath2
        sql &= ", WWHRSRooms = " & Energy.WWHRSRooms
        ' Community solar writes its flag followed by the total floor area, collector area and
        ' storage volume, and all three sizes are Str numbers.
        sql &= ", CommunitySolarHeatingPresent = " & BooleanToInt(Energy.CommunitySolarHeatingPresent)
        sql &= ", CommunityTotalFloorArea = " & Str(Energy.CommunityTotalFloorArea)
        sql &= ", CommunitySolarHeatingArea = " & Str(Energy.CommunitySolarHeatingArea)
        sql &= ", CommunitySolarHeatingStorageVolume = " & Str(Energy.CommunitySolarHeatingStorageVolume)
        sql &= ", SolarHeatingPresent = " & BooleanToInt(Energy.SolarHeatingPresent)
        ' The dwelling solar fields use text for collector type, area type, orientation, angle and
        ' shading, and Str for area, efficiency, heat loss and volume. Angle and orientation are
        ' text here, as in the PV and FGHRS PV fields.
        sql &= ", SolarHeatingCollectorType = " & sqlText(Energy.SolarHeatingCollectorType)
        sql &= ", SolarHeatingAreaType = " & sqlText(Energy.SolarHeatingAreaType)
        sql &= ", SolarHeatingArea = " & Str(Energy.SolarHeatingArea)
        sql &= ", SolarHeatingZLCEfficiencyKnown = " & BooleanToInt(Energy.SolarHeatingZLCEfficiencyKnown)
        sql &= ", SolarHeatingZLCEfficiency = " & Str(Energy.SolarHeatingZLCEfficiency)
        sql &= ", SolarHeatingCollectorHeatLossKnown = " & BooleanToInt(Energy.SolarHeatingCollectorHeatLossKnown)
        sql &= ", SolarHeatingCollectorHeatLoss = " & Str(Energy.SolarHeatingCollectorHeatLoss)
        sql &= ", SolarHeatingCollectorOrientation = " & sqlText(Energy.SolarHeatingCollectorOrientation)
        sql &= ", SolarHeatingCollectorAngle = " & sqlText(Energy.SolarHeatingCollectorAngle)
        sql &= ", SolarHeatingShading = " & sqlText(Energy.SolarHeatingShading)
        sql &= ", SolarHeatingStorageVolumeType = " & sqlText(Energy.SolarHeatingStorageVolumeType)
        sql &= ", SolarHeatingStorageVolume = " & Str(Energy.SolarHeatingStorageVolume)
        sql &= ", SolarHeatingHeatPumpPresent = " & BooleanToInt(Energy.SolarHeatingHeatPumpPresent)
        ' The first PV set has no suffix and the second uses "2". The first set's columns are
        ' therefore PVPresent, PVPower, PVOrientation, PVAngle and PVShading.
        sql &= ", PVPresent = " & BooleanToInt(Energy.PVPresent)
        sql &= ", PVPower = " & Str(Energy.PVPower)
        sql &= ", PVOrientation = " & sqlText(Energy.PVOrientation)
        sql &= ", PVAngle = " & sqlText(Energy.PVAngle)
        sql &= ", PVShading = " & sqlText(Energy.PVShading)
        ' The second PV set is written in full on every call, even when PVPresent2 is False,
        ' because the method has no condition. The stored row then holds whatever PVPower2 and the
        ' other members contain.
        sql &= ", PVPresent2 = " & BooleanToInt(Energy.PVPresent2)
        sql &= ", PVPower2 = " & Str(Energy.PVPower2)
        sql &= ", PVOrientation2 = " & sqlText(Energy.PVOrientation2)
        sql &= ", PVAngle2 = " & sqlText(Energy.PVAngle2)
        sql &= ", PVShading2 = " & sqlText(Energy.PVShading2)
        ' MWT_NoOfTurbines is a bare count, while rotor diameter and turbine height are Str
        ' numbers.
        sql &= ", MWT_Present = " & BooleanToInt(Energy.MWT_Present)
        sql &= ", MWT_NoOfTurbines = " & Energy.MWT_NoOfTurbines
        sql &= ", MWT_RotorDiameter = " & Str(Energy.MWT_RotorDiameter)
        sql &= ", MWT_TurbineHeight = " & Str(Energy.MWT_TurbineHeight)
        ' HE has only a flag and one saved-energy figure, unlike the six-field NT sets that
        ' follow.
        sql &= ", HEPresent = " & BooleanToInt(Energy.HEPresent)
        sql &= ", HEEnergySaved = " & Str(Energy.HEEnergySaved)
        ' In each NT set, energy saved and energy used are Str numbers, while the matching fuel
        ' fields are text.
        sql &= ", NTPresent = " & BooleanToInt(Energy.NTPresent)
        sql &= ", NTDescription = " & sqlText(Energy.NTDescription)
        sql &= ", NTEnergySaved = " & Str(Energy.NTEnergySaved)
        sql &= ", NTFuelSaved = " & sqlText(Energy.NTFuelSaved)
        sql &= ", NTEnergyUsed = " & Str(Energy.NTEnergyUsed)
        sql &= ", NTFuelUsed = " & sqlText(Energy.NTFuelUsed)
        ' NT entries follow one six-field pattern repeated six times. The first set, above,
        ' carries no suffix.
        sql &= ", NTPresent2 = " & BooleanToInt(Energy.NTPresent2)
        sql &= ", NTDescription2 = " & sqlText(Energy.NTDescription2)
        sql &= ", NTEnergySaved2 = " & Str(Energy.NTEnergySaved2)
        sql &= ", NTFuelSaved2 = " & sqlText(Energy.NTFuelSaved2)
        sql &= ", NTEnergyUsed2 = " & Str(Energy.NTEnergyUsed2)
        sql &= ", NTFuelUsed2 = " & sqlText(Energy.NTFuelUsed2)
        sql &= ", NTPresent3 = " & BooleanToInt(Energy.NTPresent3)
        sql &= ", NTDescription3 = " & sqlText(Energy.NTDescription3)
        sql &= ", NTEnergySaved3 = " & Str(Energy.NTEnergySaved3)
        sql &= ", NTFuelSaved3 = " & sqlText(Energy.NTFuelSaved3)
        sql &= ", NTEnergyUsed3 = " & Str(Energy.NTEnergyUsed3)
        sql &= ", NTFuelUsed3 = " & sqlText(Energy.NTFuelUsed3)
        sql &= ", NTPresent4 = " & BooleanToInt(Energy.NTPresent4)
        sql &= ", NTDescription4 = " & sqlText(Energy.NTDescription4)
        sql &= ", NTEnergySaved4 = " & Str(Energy.NTEnergySaved4)
        sql &= ", NTFuelSaved4 = " & sqlText(Energy.NTFuelSaved4)
        sql &= ", NTEnergyUsed4 = " & Str(Energy.NTEnergyUsed4)
        sql &= ", NTFuelUsed4 = " & sqlText(Energy.NTFuelUsed4)
        sql &= ", NTPresent5 = " & BooleanToInt(Energy.NTPresent5)
        sql &= ", NTDescription5 = " & sqlText(Energy.NTDescription5)
        sql &= ", NTEnergySaved5 = " & Str(Energy.NTEnergySaved5)
        sql &= ", NTFuelSaved5 = " & sqlText(Energy.NTFuelSaved5)
        sql &= ", NTEnergyUsed5 = " & Str(Energy.NTEnergyUsed5)
        sql &= ", NTFuelUsed5 = " & sqlText(Energy.NTFuelUsed5)
        sql &= ", NTPresent6 = " & BooleanToInt(Energy.NTPresent6)
        sql &= ", NTDescription6 = " & sqlText(Energy.NTDescription6)
        sql &= ", NTEnergySaved6 = " & Str(Energy.NTEnergySaved6)
        sql &= ", NTFuelSaved6 = " & sqlText(Energy.NTFuelSaved6)
        sql &= ", NTEnergyUsed6 = " & Str(Energy.NTEnergyUsed6)
        sql &= ", NTFuelUsed6 = " & sqlText(Energy.NTFuelUsed6)
        ' NTACRNumber is text, and the twelve NTACR entries that follow are text as well.
        sql &= ", NTACRPresent = " & BooleanToInt(Energy.NTACRPresent)
        sql &= ", NTACRNumber = " & sqlText(Energy.NTACRNumber)
        ' NTACR1 to NTACR12 are converted with CStr before sqlText and stored as text. Whatever
        ' their type, they arrive in string form. A Boolean, for instance, would become "True" or
        ' "False" rather than a number.
        sql &= ", NTACR1 = " & sqlText(CStr(Energy.NTACR1))
        sql &= ", NTACR2 = " & sqlText(CStr(Energy.NTACR2))
        sql &= ", NTACR3 = " & sqlText(CStr(Energy.NTACR3))
        sql &= ", NTACR4 = " & sqlText(CStr(Energy.NTACR4))
        sql &= ", NTACR5 = " & sqlText(CStr(Energy.NTACR5))
        sql &= ", NTACR6 = " & sqlText(CStr(Energy.NTACR6))
        sql &= ", NTACR7 = " & sqlText(CStr(Energy.NTACR7))
        sql &= ", NTACR8 = " & sqlText(CStr(Energy.NTACR8))
        sql &= ", NTACR9 = " & sqlText(CStr(Energy.NTACR9))
        sql &= ", NTACR10 = " & sqlText(CStr(Energy.NTACR10))
        sql &= ", NTACR11 = " & sqlText(CStr(Energy.NTACR11))
        sql &= ", NTACR12 = " & sqlText(CStr(Energy.NTACR12))
        ' ZCpresent and ZCelectricity are separate from ZCpass, which was written near the top of
        ' the list as its own flag.
        sql &= ", ZCpresent = " & BooleanToInt(Energy.ZCpresent)
        sql &= ", ZCelectricity = " & Str(Energy.ZCelectricity)
        ' The IT fields mix a flag, a text orientation and two window-opening texts, then
        ' ITACHValue through Str. ITACHValue is written even when ITACHKnown is False.
        sql &= ", ITPresent = " & BooleanToInt(Energy.ITPresent)
        sql &= ", ITOrientation = " & sqlText(Energy.ITOrientation)
        sql &= ", ITACHKnown = " & BooleanToInt(Energy.ITACHKnown)
        sql &= ", ITWindowOpening1 = " & sqlText(Energy.ITWindowOpening1)
        sql &= ", ITWindowOpening2 = " & sqlText(Energy.ITWindowOpening2)
        sql &= ", ITACHValue = " & Str(Energy.ITACHValue)
        sql &= ", ITNightVentilation = " & BooleanToInt(Energy.ITNightVentilation)
        sql &= ", ITCurtains = " & sqlText(Energy.ITCurtains)
        ' ITPercentage is appended bare with &, while ITBand uses sqlText, so the percentage and
        ' the band are stored in different forms.
        sql &= ", ITPercentage = " & Energy.ITPercentage
        ' The list ends here with no trailing comma. To add a field, append another ", Name =
        ' value" line after this one rather than a separator here.
        sql &= ", ITBand = " & sqlText(Energy.ITBand)

        ' The result always starts with the SAPversion pair, so it is never empty.
        Return sql
    End Function


End Class
