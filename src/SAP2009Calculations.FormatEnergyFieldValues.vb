' Flattens one SAP2009Data record into a single comma-separated string of value literals, in a
' fixed order that runs from property and version identifiers through ratings, dwelling details,
' thermal bridging, air tightness, ventilation, heating, water heating, renewables and overheating
' inputs. Each value is first turned into text in one of five ways: through the helpers sqlText,
' sqlTime or BooleanToInt, through the built-in Str, or by bare concatenation. No append in the
' method is conditional, so every record yields the same number of values whatever it holds. The
' string carries no field names, so each value's meaning rests only on its position, and adding,
' removing or reordering one append shifts every value after it.
Option Compare Text
Option Explicit On

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    ''' <summary>
    ''' Returns the value list for the record in Energy and only reads from it. Energy must not be
    ''' Nothing, because the first append reads Energy.PropertyCode and would throw before anything
    ''' is built. Each call builds a fresh local string, so nothing is kept on the instance between
    ''' calls.
    ''' </summary>
    Public Function FormatEnergyFieldValues(ByVal Energy As SAP2009Data) As String
        Dim sqlString As String

        ' Starting from Nothing works because the & operator treats a Nothing string as empty.
        ' After the first append the string is exactly PropertyCode, with no leading separator.
        sqlString = Nothing

        ' PropertyCode is the only value appended without a leading comma and without any
        ' formatter, so it opens the list. Every later append puts the comma before its value,
        ' which keeps exactly one comma between neighbours.
        sqlString &= Energy.PropertyCode
        ' The version texts go through sqlText and the two dates through sqlTime, and each
        ' helper's returned string is appended unchanged.
        sqlString &= ", " & sqlText(Energy.SAPVersion)
        sqlString &= ", " & sqlText(Energy.ProductDatabaseVersion)
        sqlString &= ", " & sqlTime(Energy.ProductDatabaseDate)
        sqlString &= ", " & sqlText(Energy.EDVersion)
        sqlString &= ", " & sqlTime(Energy.EDDate)

        ' Main EPC results
        sqlString &= ", " & Str(Energy.TERValue)
        ' Str is the Visual Basic conversion that always writes a period as the decimal separator
        ' whatever the culture, and it reserves a leading space for the sign of a non-negative
        ' number. A TERRating of 84 becomes " 84", so the append adds ",  84", while -2.5 becomes
        ' "-2.5". The extra space sits after the comma, so positions are unaffected.
        sqlString &= ", " & Str(Energy.TERRating)
        sqlString &= ", " & Str(Energy.DERValue)
        sqlString &= ", " & Str(Energy.DERrating)
        sqlString &= ", " & Str(Energy.EIValue)
        sqlString &= ", " & Str(Energy.EIRating)
        ' Bands go through sqlText while the figures beside them go through Str. TER and DER each
        ' take two positions, value then rating, while EI and SAP each take three: value, rating,
        ' band.
        sqlString &= ", " & sqlText(Energy.EIBand)
        sqlString &= ", " & Str(Energy.SAPValue)
        sqlString &= ", " & Str(Energy.SAPrating)
        sqlString &= ", " & sqlText(Energy.SAPBand)
        sqlString &= ", " & Str(Energy.FEErating)

        ' Environmental impact results
        sqlString &= ", " & Str(Energy.RHIWaterHeating)
        sqlString &= ", " & Str(Energy.RHISpaceHeating)
        ' CSH is concatenated with no formatter, so it appears exactly as the & operator converts
        ' it, without the sign space that Str would add.
        sqlString &= ", " & Energy.CSH
        ' Flags go through BooleanToInt rather than straight into the string, so the list holds
        ' that helper's output instead of the words True or False that & would produce for a
        ' Boolean.
        sqlString &= ", " & BooleanToInt(Energy.ZCpass)
        ' CO2 and primary energy are each written as a total followed at once by a per square
        ' metre figure, so each pair fills two adjacent positions.
        sqlString &= ", " & Str(Energy.CO2Emissions)
        sqlString &= ", " & Str(Energy.CO2EmissionsM2)
        sqlString &= ", " & Str(Energy.PrimaryEnergy)
        sqlString &= ", " & Str(Energy.PrimaryEnergyM2)
        sqlString &= ", " & Str(Energy.EnergyCost)
        sqlString &= ", " & BooleanToInt(Energy.ElementalCompliance)

        ' System and location results
        sqlString &= ", " & sqlText(Energy.SAPSystem)
        sqlString &= ", " & sqlText(Energy.Region)
        sqlString &= ", " & BooleanToInt(Energy.WelshEPC)
        sqlString &= ", " & BooleanToInt(Energy.PEA)
        sqlString &= ", " & sqlText(Energy.ITRegion)
        ' SurveyDate is the third date in the list and, like the source dates near the start, goes
        ' through sqlTime.
        sqlString &= ", " & sqlTime(Energy.SurveyDate)

        sqlString &= ", " & sqlText(Energy.TransactionType)
        sqlString &= ", " & sqlText(Energy.RPD)

        ' Dwelling details
        sqlString &= ", " & sqlText(Energy.DwellingType1)
        ' The dwelling block picks a formatter field by field. NoOfLights, NoOfLowEnergyLights,
        ' PercentLowEnergyLights and the two room counts are appended bare, so they carry no sign
        ' space.
        sqlString &= ", " & sqlText(Energy.DwellingType2)
        sqlString &= ", " & sqlText(Energy.YearOfConstruction)
        sqlString &= ", " & sqlText(Energy.ElectricityTariff)
        sqlString &= ", " & Energy.NoOfLights
        sqlString &= ", " & Energy.NoOfLowEnergyLights
        sqlString &= ", " & Energy.PercentLowEnergyLights
        sqlString &= ", " & BooleanToInt(Energy.SeparatedConservatoryPresent)
        sqlString &= ", " & sqlText(Energy.MWT_TerrainType)
        sqlString &= ", " & Energy.NoOfHabitableRooms
        sqlString &= ", " & Energy.NoOfHeatedHabitableRooms
        ' Thermal mass is written as a known value kept as text, a thermal mass text, a Str value,
        ' four descriptions and four k values tagged 44 to 47, then the area slots. The tags 44 to
        ' 47 are the same numbers as the last four area slots.
        sqlString &= ", " & sqlText(Energy.TMPKnown)
        sqlString &= ", " & sqlText(Energy.ThermalMass)
        sqlString &= ", " & Str(Energy.TMPValue)
        sqlString &= ", " & sqlText(Energy.TMPDescription44)
        sqlString &= ", " & sqlText(Energy.TMPDescription45)
        sqlString &= ", " & sqlText(Energy.TMPDescription46)
        sqlString &= ", " & sqlText(Energy.TMPDescription47)
        ' The four k values are appended bare, while every area after them goes through Str.
        sqlString &= ", " & Energy.TMPKValue44
        sqlString &= ", " & Energy.TMPKValue45
        sqlString &= ", " & Energy.TMPKValue46
        sqlString &= ", " & Energy.TMPKValue47
        ' TMPArea1 to TMPArea47 follow in ascending order, forty-seven positions in a row. An area
        ' of zero still takes its slot, because Str(0) gives " 0", so the number of values does
        ' not depend on how many areas are filled in.
        sqlString &= ", " & Str(Energy.TMPArea1)
        sqlString &= ", " & Str(Energy.TMPArea2)
        sqlString &= ", " & Str(Energy.TMPArea3)
        sqlString &= ", " & Str(Energy.TMPArea4)
        sqlString &= ", " & Str(Energy.TMPArea5)
        sqlString &= ", " & Str(Energy.TMPArea6)
        sqlString &= ", " & Str(Energy.TMPArea7)
        sqlString &= ", " & Str(Energy.TMPArea8)
        sqlString &= ", " & Str(Energy.TMPArea9)
        sqlString &= ", " & Str(Energy.TMPArea10)
        sqlString &= ", " & Str(Energy.TMPArea11)
        sqlString &= ", " & Str(Energy.TMPArea12)
        sqlString &= ", " & Str(Energy.TMPArea13)
        sqlString &= ", " & Str(Energy.TMPArea14)
        sqlString &= ", " & Str(Energy.TMPArea15)
        sqlString &= ", " & Str(Energy.TMPArea16)
        sqlString &= ", " & Str(Energy.TMPArea17)
        sqlString &= ", " & Str(Energy.TMPArea18)
        sqlString &= ", " & Str(Energy.TMPArea19)
        sqlString &= ", " & Str(Energy.TMPArea20)
        sqlString &= ", " & Str(Energy.TMPArea21)
        sqlString &= ", " & Str(Energy.TMPArea22)
        sqlString &= ", " & Str(Energy.TMPArea23)
        sqlString &= ", " & Str(Energy.TMPArea24)
        sqlString &= ", " & Str(Energy.TMPArea25)
        sqlString &= ", " & Str(Energy.TMPArea26)
        sqlString &= ", " & Str(Energy.TMPArea27)
        sqlString &= ", " & Str(Energy.TMPArea28)
        sqlString &= ", " & Str(Energy.TMPArea29)
        sqlString &= ", " & Str(Energy.TMPArea30)
        sqlString &= ", " & Str(Energy.TMPArea31)
        sqlString &= ", " & Str(Energy.TMPArea32)
        sqlString &= ", " & Str(Energy.TMPArea33)
        sqlString &= ", " & Str(Energy.TMPArea34)
        sqlString &= ", " & Str(Energy.TMPArea35)
        sqlString &= ", " & Str(Energy.TMPArea36)
        sqlString &= ", " & Str(Energy.TMPArea37)
        sqlString &= ", " & Str(Energy.TMPArea38)
        sqlString &= ", " & Str(Energy.TMPArea39)
        sqlString &= ", " & Str(Energy.TMPArea40)
        sqlString &= ", " & Str(Energy.TMPArea41)
        sqlString &= ", " & Str(Energy.TMPArea42)
        sqlString &= ", " & Str(Energy.TMPArea43)
        sqlString &= ", " & Str(Energy.TMPArea44)
        sqlString &= ", " & Str(Energy.TMPArea45)
        sqlString &= ", " & Str(Energy.TMPArea46)
        sqlString &= ", " & Str(Energy.TMPArea47)
        ' LivingRoomArea and Shading close the dwelling block directly after the last area slot.
        sqlString &= ", " & Str(Energy.LivingRoomArea)
        sqlString &= ", " & sqlText(Energy.Shading)

        ' Thermal bridging details
        sqlString &= ", " & BooleanToInt(Energy.TBknown)
        ' The 23 junction slots are written column by column rather than junction by junction: all
        ' 23 sources, then all 23 values, then all 23 lengths. Junction n's three fields therefore
        ' sit 23 positions apart. For example TBsource5, TBvalue5 and TBlength5 are the 5th, 28th
        ' and 51st values of that run.
        sqlString &= ", " & sqlText(Energy.TBtype)
        sqlString &= ", " & sqlText(Energy.TBReference)
        sqlString &= ", " & Str(Energy.TBYValue)
        sqlString &= ", " & Str(Energy.TBHeatLoss)
        sqlString &= ", " & sqlText(Energy.TBsource1)
        sqlString &= ", " & sqlText(Energy.TBsource2)
        sqlString &= ", " & sqlText(Energy.TBsource3)
        sqlString &= ", " & sqlText(Energy.TBsource4)
        sqlString &= ", " & sqlText(Energy.TBsource5)
        sqlString &= ", " & sqlText(Energy.TBsource6)
        sqlString &= ", " & sqlText(Energy.TBsource7)
        sqlString &= ", " & sqlText(Energy.TBsource8)
        sqlString &= ", " & sqlText(Energy.TBsource9)
        sqlString &= ", " & sqlText(Energy.TBsource10)
        sqlString &= ", " & sqlText(Energy.TBsource11)
        sqlString &= ", " & sqlText(Energy.TBsource12)
        sqlString &= ", " & sqlText(Energy.TBsource13)
        sqlString &= ", " & sqlText(Energy.TBsource14)
        sqlString &= ", " & sqlText(Energy.TBsource15)
        sqlString &= ", " & sqlText(Energy.TBsource16)
        sqlString &= ", " & sqlText(Energy.TBsource17)
        sqlString &= ", " & sqlText(Energy.TBsource18)
        sqlString &= ", " & sqlText(Energy.TBsource19)
        sqlString &= ", " & sqlText(Energy.TBsource20)
        sqlString &= ", " & sqlText(Energy.TBsource21)
        sqlString &= ", " & sqlText(Energy.TBsource22)
        sqlString &= ", " & sqlText(Energy.TBsource23)
        ' The values run straight on from TBsource23 with no marker between the columns, so the
        ' boundary between columns rests only on the count of 23.
        sqlString &= ", " & Str(Energy.TBvalue1)
        sqlString &= ", " & Str(Energy.TBvalue2)
        sqlString &= ", " & Str(Energy.TBvalue3)
        sqlString &= ", " & Str(Energy.TBvalue4)
        sqlString &= ", " & Str(Energy.TBvalue5)
        sqlString &= ", " & Str(Energy.TBvalue6)
        sqlString &= ", " & Str(Energy.TBvalue7)
        sqlString &= ", " & Str(Energy.TBvalue8)
        sqlString &= ", " & Str(Energy.TBvalue9)
        sqlString &= ", " & Str(Energy.TBvalue10)
        sqlString &= ", " & Str(Energy.TBvalue11)
        sqlString &= ", " & Str(Energy.TBvalue12)
        sqlString &= ", " & Str(Energy.TBvalue13)
        sqlString &= ", " & Str(Energy.TBvalue14)
        sqlString &= ", " & Str(Energy.TBvalue15)
        sqlString &= ", " & Str(Energy.TBvalue16)
        sqlString &= ", " & Str(Energy.TBvalue17)
        sqlString &= ", " & Str(Energy.TBvalue18)
        sqlString &= ", " & Str(Energy.TBvalue19)
        sqlString &= ", " & Str(Energy.TBvalue20)
        sqlString &= ", " & Str(Energy.TBvalue21)
        sqlString &= ", " & Str(Energy.TBvalue22)
        sqlString &= ", " & Str(Energy.TBvalue23)
        ' Lengths go through Str like the values, so a length of 12.75 is appended as ",  12.75".
        sqlString &= ", " & Str(Energy.TBlength1)
        sqlString &= ", " & Str(Energy.TBlength2)
        sqlString &= ", " & Str(Energy.TBlength3)
        sqlString &= ", " & Str(Energy.TBlength4)
        sqlString &= ", " & Str(Energy.TBlength5)
        sqlString &= ", " & Str(Energy.TBlength6)
        sqlString &= ", " & Str(Energy.TBlength7)
        sqlString &= ", " & Str(Energy.TBlength8)
        sqlString &= ", " & Str(Energy.TBlength9)
        sqlString &= ", " & Str(Energy.TBlength10)
        sqlString &= ", " & Str(Energy.TBlength11)
        sqlString &= ", " & Str(Energy.TBlength12)
        sqlString &= ", " & Str(Energy.TBlength13)
        sqlString &= ", " & Str(Energy.TBlength14)
        sqlString &= ", " & Str(Energy.TBlength15)
        sqlString &= ", " & Str(Energy.TBlength16)
        sqlString &= ", " & Str(Energy.TBlength17)
        sqlString &= ", " & Str(Energy.TBlength18)
        sqlString &= ", " & Str(Energy.TBlength19)
        sqlString &= ", " & Str(Energy.TBlength20)
        sqlString &= ", " & Str(Energy.TBlength21)
        sqlString &= ", " & Str(Energy.TBlength22)
        sqlString &= ", " & Str(Energy.TBlength23)

        ' Air tightness details
        sqlString &= ", " & sqlText(Energy.PressureTestType)
        ' In the air tightness block only PressureTestValue and NoOfShelteredSides go through Str.
        ' The percentage, the storey count and the chimney, flue, fan, vent and gas fire counts
        ' are appended bare.
        sqlString &= ", " & Str(Energy.PressureTestValue)
        sqlString &= ", " & sqlText(Energy.WallStructure)
        sqlString &= ", " & sqlText(Energy.FloorType)
        sqlString &= ", " & Energy.PercentDraughtStripped
        sqlString &= ", " & Energy.NoOfStoreys
        sqlString &= ", " & BooleanToInt(Energy.DraughtLobbyPresent)
        ' Chimneys and flues are each split three ways by the MH, SH and Other suffixes, giving
        ' six consecutive counts in that order.
        sqlString &= ", " & Energy.NoOfChimneysMH
        sqlString &= ", " & Energy.NoOfChimneysSH
        sqlString &= ", " & Energy.NoOfChimneysOther
        sqlString &= ", " & Energy.NoOfFluesMH
        sqlString &= ", " & Energy.NoOfFluesSH
        sqlString &= ", " & Energy.NoOfFluesOther
        sqlString &= ", " & Energy.NoOfFans
        sqlString &= ", " & Energy.NoOfVents
        sqlString &= ", " & Energy.NoOfGasFires
        sqlString &= ", " & Str(Energy.NoOfShelteredSides)

        ' Ventilation
        sqlString &= ", " & sqlText(Energy.VentilationType)
        sqlString &= ", " & sqlText(Energy.VentilationSource)
        ' The SFP and MVHR figures go through Str, while NoOfWetRooms and VentilationCode are
        ' appended bare.
        sqlString &= ", " & Str(Energy.SFPValue)
        sqlString &= ", " & Str(Energy.MVHRValue)
        sqlString &= ", " & Energy.NoOfWetRooms
        sqlString &= ", " & Energy.VentilationCode
        sqlString &= ", " & sqlText(Energy.VentilationDuctingType)
        sqlString &= ", " & BooleanToInt(Energy.VentilationDuctingInsulated)
        sqlString &= ", " & BooleanToInt(Energy.ApprovedInsulationScheme)
        sqlString &= ", " & sqlText(Energy.VentilationDescription)
        ' Kitchen fans have three numbered slots, written as three SFP values followed by three
        ' fan counts. KitchenSFP2 and KitchenNoOfFans2 are therefore three positions apart, and
        ' the Other fans repeat the same layout.
        sqlString &= ", " & Str(Energy.KitchenSFP1)
        sqlString &= ", " & Str(Energy.KitchenSFP2)
        sqlString &= ", " & Str(Energy.KitchenSFP3)
        sqlString &= ", " & Energy.KitchenNoOfFans1
        sqlString &= ", " & Energy.KitchenNoOfFans2
        sqlString &= ", " & Energy.KitchenNoOfFans3
        sqlString &= ", " & Str(Energy.OtherSFP1)
        sqlString &= ", " & Str(Energy.OtherSFP2)
        sqlString &= ", " & Str(Energy.OtherSFP3)
        sqlString &= ", " & Energy.OtherNoOfFans1
        sqlString &= ", " & Energy.OtherNoOfFans2
        sqlString &= ", " & Energy.OtherNoOfFans3
        sqlString &= ", " & BooleanToInt(Energy.SmokelessZone)


        ' Primary heating details
        sqlString &= ", " & sqlText(Energy.PrimaryHeatingType)
        ' NoOfHeatingSystems goes through sqlText rather than being appended bare like the other
        ' counts, so it enters the list as that helper's output.
        sqlString &= ", " & sqlText(Energy.NoOfHeatingSystems)
        ' The main heating block interleaves the bare code fields FuelCodePrimary, BoilerCode and
        ' HeatingCodePrimary with sqlText descriptions.
        sqlString &= ", " & Energy.FuelCodePrimary
        sqlString &= ", " & sqlText(Energy.PrimaryHeatingFuel)
        sqlString &= ", " & sqlText(Energy.BoilerSelect)
        sqlString &= ", " & Energy.BoilerCode
        sqlString &= ", " & sqlText(Energy.BoilerMainType)
        sqlString &= ", " & Energy.HeatingCodePrimary
        sqlString &= ", " & sqlText(Energy.BoilerType)
        sqlString &= ", " & sqlText(Energy.BoilerOptions)
        sqlString &= ", " & sqlText(Energy.BurnerControl)
        ' This separator is a comma followed by two spaces. Only the comma divides values, so the
        ' extra space does not move any position.
        sqlString &= ",  " & BooleanToInt(Energy.HetasApproved)
        sqlString &= ", " & sqlText(Energy.BoilerDescription)
        ' The efficiency and summer efficiency go through Str, so both keep a period as the
        ' decimal separator.
        sqlString &= ", " & Str(Energy.BoilerEfficiency)
        sqlString &= ", " & Str(Energy.BoilerEfficiencySummer)

        ' The first flue gas heat recovery group has eight values: a bare code, three flags, a Str
        ' power and three sqlText PV fields. The second boiler repeats the same eight in the same
        ' order.
        sqlString &= ", " & Energy.FGHRSCode1
        sqlString &= ", " & BooleanToInt(Energy.FGHRSPresent1)
        sqlString &= ", " & BooleanToInt(Energy.FGHRSCloseCoupledStore1)
        sqlString &= ", " & BooleanToInt(Energy.FGHRSPVPresent1)
        sqlString &= ", " & Str(Energy.FGHRSPVPower1)
        sqlString &= ", " & sqlText(Energy.FGHRSPVOrientation1)
        sqlString &= ", " & sqlText(Energy.FGHRSPVAngle1)
        sqlString &= ", " & sqlText(Energy.FGHRSPVShading1)

        sqlString &= ", " & Str(Energy.BoilerECase)
        sqlString &= ", " & Str(Energy.BoilerEWater)
        ' PrimaryHeatingGroup and HeatingCodeControls are appended bare between the Str boiler
        ' figures and the sqlText control descriptions.
        sqlString &= ", " & Energy.PrimaryHeatingGroup
        sqlString &= ", " & Energy.HeatingCodeControls
        sqlString &= ", " & sqlText(Energy.HeatingSystemControlType)
        sqlString &= ", " & sqlText(Energy.PumpType)
        sqlString &= ", " & sqlText(Energy.OilPumpType)
        sqlString &= ", " & sqlText(Energy.FlueType)
        sqlString &= ", " & BooleanToInt(Energy.FanAssistedPresent)
        sqlString &= ", " & BooleanToInt(Energy.WarmAirPresent)
        sqlString &= ", " & sqlText(Energy.EmitterType)
        sqlString &= ", " & sqlText(Energy.CompensatorType)
        sqlString &= ", " & sqlText(Energy.ThermalStoreType)
        sqlString &= ", " & BooleanToInt(Energy.BoilerInterlock)

        ' Secondary boiler heating details
        sqlString &= ", " & Energy.FuelCodePrimary2
        sqlString &= ", " & sqlText(Energy.PrimaryHeatingFuel2)
        sqlString &= ", " & sqlText(Energy.BoilerSelect2)
        sqlString &= ", " & Energy.BoilerCode2
        sqlString &= ", " & sqlText(Energy.BoilerMainType2)
        sqlString &= ", " & Energy.HeatingCodePrimary2
        sqlString &= ", " & sqlText(Energy.BoilerType2)
        sqlString &= ", " & sqlText(Energy.BoilerOptions2)
        sqlString &= ", " & sqlText(Energy.BurnerControl2)
        sqlString &= ", " & BooleanToInt(Energy.HetasApproved2)
        sqlString &= ", " & sqlText(Energy.BoilerDescription2)
        sqlString &= ", " & Str(Energy.BoilerEfficiency2)
        sqlString &= ", " & Str(Energy.BoilerEfficiencySummer2)
        sqlString &= ", " & Str(Energy.BoilerFraction2)

        sqlString &= ", " & Energy.FGHRSCode2
        sqlString &= ", " & BooleanToInt(Energy.FGHRSPresent2)
        sqlString &= ", " & BooleanToInt(Energy.FGHRSCloseCoupledStore2)
        sqlString &= ", " & BooleanToInt(Energy.FGHRSPVPresent2)
        sqlString &= ", " & Str(Energy.FGHRSPVPower2)
        sqlString &= ", " & sqlText(Energy.FGHRSPVOrientation2)
        sqlString &= ", " & sqlText(Energy.FGHRSPVAngle2)
        sqlString &= ", " & sqlText(Energy.FGHRSPVShading2)

        sqlString &= ", " & Str(Energy.BoilerECase2)
        sqlString &= ", " & Str(Energy.BoilerEWater2)
        sqlString &= ", " & Energy.PrimaryHeatingGroup2
        sqlString &= ", " & Energy.HeatingCodeControls2
        sqlString &= ", " & sqlText(Energy.HeatingSystemControlType2)

        ' The pump, flue, emitter, compensator and store fields and the interlock flag repeat the
        ' first boiler's order exactly, so matching fields of the two boilers differ in position
        ' by a fixed offset from here on.
        sqlString &= ", " & sqlText(Energy.PumpType2)
        sqlString &= ", " & sqlText(Energy.OilPumpType2)
        sqlString &= ", " & sqlText(Energy.FlueType2)
        sqlString &= ", " & BooleanToInt(Energy.FanAssistedPresent2)
        sqlString &= ", " & BooleanToInt(Energy.WarmAirPresent2)
        sqlString &= ", " & sqlText(Energy.EmitterType2)
        sqlString &= ", " & sqlText(Energy.CompensatorType2)
        sqlString &= ", " & sqlText(Energy.ThermalStoreType2)
        sqlString &= ", " & BooleanToInt(Energy.BoilerInterlock2)

        ' Heat networks and community heating schemes
        sqlString &= ", " & sqlText(Energy.CommunityHeatingSource1)
        ' Five community heating source slots follow. Slot 1 carries CHPElectricalEfficiency1
        ' after its fraction and takes eight positions, while slots 2 to 5 lack that field and
        ' take seven each. The five slots together fill 36 positions.
        sqlString &= ", " & sqlText(Energy.CommunityHeatingFuel1)
        sqlString &= ", " & BooleanToInt(Energy.CommunityHeatingEfficiencyKnown1)
        sqlString &= ", " & Str(Energy.CommunityHeatingEfficiency1)
        sqlString &= ", " & Str(Energy.CommunityHeatingFraction1)
        sqlString &= ", " & Str(Energy.CHPElectricalEfficiency1)
        ' Each slot ends with its heating code and fuel code, both appended bare after the Str
        ' figures.
        sqlString &= ", " & Energy.CommunityHeatingCode1
        sqlString &= ", " & Energy.CommunityFuelCode1

        sqlString &= ", " & sqlText(Energy.CommunityHeatingSource2)
        sqlString &= ", " & sqlText(Energy.CommunityHeatingFuel2)
        sqlString &= ", " & BooleanToInt(Energy.CommunityHeatingEfficiencyKnown2)
        sqlString &= ", " & Str(Energy.CommunityHeatingEfficiency2)
        sqlString &= ", " & Str(Energy.CommunityHeatingFraction2)
        sqlString &= ", " & Energy.CommunityHeatingCode2
        sqlString &= ", " & Energy.CommunityFuelCode2

        sqlString &= ", " & sqlText(Energy.CommunityHeatingSource3)
        sqlString &= ", " & sqlText(Energy.CommunityHeatingFuel3)
        sqlString &= ", " & BooleanToInt(Energy.CommunityHeatingEfficiencyKnown3)
        sqlString &= ", " & Str(Energy.CommunityHeatingEfficiency3)
        sqlString &= ", " & Str(Energy.CommunityHeatingFraction3)
        sqlString &= ", " & Energy.CommunityHeatingCode3
        sqlString &= ", " & Energy.CommunityFuelCode3

        sqlString &= ", " & sqlText(Energy.CommunityHeatingSource4)
        sqlString &= ", " & sqlText(Energy.CommunityHeatingFuel4)
        sqlString &= ", " & BooleanToInt(Energy.CommunityHeatingEfficiencyKnown4)
        sqlString &= ", " & Str(Energy.CommunityHeatingEfficiency4)
        sqlString &= ", " & Str(Energy.CommunityHeatingFraction4)
        sqlString &= ", " & Energy.CommunityHeatingCode4
        sqlString &= ", " & Energy.CommunityFuelCode4

        sqlString &= ", " & sqlText(Energy.CommunityHeatingSource5)
        sqlString &= ", " & sqlText(Energy.CommunityHeatingFuel5)
        sqlString &= ", " & BooleanToInt(Energy.CommunityHeatingEfficiencyKnown5)
        sqlString &= ", " & Str(Energy.CommunityHeatingEfficiency5)
        sqlString &= ", " & Str(Energy.CommunityHeatingFraction5)
        sqlString &= ", " & Energy.CommunityHeatingCode5
        sqlString &= ", " & Energy.CommunityFuelCode5

        ' One control type and its bare code cover the community scheme as a whole and are written
        ' once, after all five slots.
        sqlString &= ", " & sqlText(Energy.CommunityHeatingControlType)
        sqlString &= ", " & Energy.CommunityHeatingControlCode

        ' District heating loss factor
        sqlString &= ", " & sqlText(Energy.MainsDistributionLossFactorSource)
        ' The loss factor goes through Str and sits between its source text and its distribution
        ' type text.
        sqlString &= ", " & Str(Energy.MainsDistributionLossFactor)
        sqlString &= ", " & sqlText(Energy.MainsDistributionType)

        ' Secondary heating (inc. Heating codes)
        sqlString &= ", " & Energy.HeatingCodeSecondary
        ' Secondary heating starts with two bare codes and its type. The gas fire selection,
        ' maker, model, test method and sub type follow as text, and the Str efficiency and
        ' approval flag come last.
        sqlString &= ", " & Energy.FuelCodeSecondary
        sqlString &= ", " & sqlText(Energy.SecondaryHeatingType)

        sqlString &= ", " & sqlText(Energy.GasFireSelect)
        sqlString &= ", " & sqlText(Energy.GasFireManufacturer)
        sqlString &= ", " & sqlText(Energy.GasFireModel)
        sqlString &= ", " & sqlText(Energy.GasFireTestMethod)
        sqlString &= ", " & sqlText(Energy.SecondaryHeatingSubType)


        sqlString &= ", " & Str(Energy.GasFireEfficiency)
        sqlString &= ", " & BooleanToInt(Energy.SecondaryHeatingHetasApproved)

        ' Air conditioning
        sqlString &= ", " & BooleanToInt(Energy.FixedAirConditioningPresent)
        ' Air conditioning writes both the EER and SEER figures through Str, with the EER known
        ' flag as BooleanToInt just before the type and label fields. ACCooledArea closes the
        ' group.
        sqlString &= ", " & sqlText(Energy.ACFuel)
        sqlString &= ", " & BooleanToInt(Energy.ACEERKnown)
        sqlString &= ", " & sqlText(Energy.ACSystemType)
        sqlString &= ", " & sqlText(Energy.ACEnergyLabelClass)
        sqlString &= ", " & Str(Energy.ACEERValue)
        sqlString &= ", " & sqlText(Energy.ACControlType)
        sqlString &= ", " & Str(Energy.ACSEERValue)
        sqlString &= ", " & Str(Energy.ACCooledArea)

        ' Water heating
        sqlString &= ", " & Energy.HeatingCodeWater
        ' Water heating opens with bare heating and fuel codes, like the other systems.
        ' HWOnlyBoilerCode, also bare, ends the boiler selection fields.
        sqlString &= ", " & Energy.FuelCodeWater
        sqlString &= ", " & sqlText(Energy.HotWaterHeatingType)
        sqlString &= ", " & BooleanToInt(Energy.HotWaterStoragePresent)
        sqlString &= ", " & BooleanToInt(Energy.ElectricImmersionOffPeak)
        sqlString &= ", " & sqlText(Energy.WaterHeatingFuel)
        sqlString &= ", " & BooleanToInt(Energy.CylinderElectricBoiler)
        sqlString &= ", " & sqlText(Energy.HWOnlyBoilerSelect)
        sqlString &= ", " & Energy.HWOnlyBoilerCode

        sqlString &= ", " & BooleanToInt(Energy.CommunityPlateHeatExchanger)

        sqlString &= ", " & sqlText(Energy.StorageCombinationBoiler)
        sqlString &= ", " & sqlText(Energy.KeepHotFacility)
        ' KeepHotElectric is appended bare between two sqlText fields.
        sqlString &= ", " & Energy.KeepHotElectric
        sqlString &= ", " & sqlText(Energy.CombiTestMethod)
        sqlString &= ", " & BooleanToInt(Energy.ThermalStoreCPSUairingCupboard)

        sqlString &= ", " & sqlText(Energy.WinterOperatingTemperature)

        ' Cylinder insulation and volume information
        sqlString &= ", " & BooleanToInt(Energy.PipeInsulationPresent)
        sqlString &= ", " & BooleanToInt(Energy.PipeMoreThan15)
        sqlString &= ", " & BooleanToInt(Energy.SummerImmersionPresent)
        sqlString &= ", " & sqlText(Energy.SummerImmersionType)
        sqlString &= ", " & BooleanToInt(Energy.CylinderPresent)
        sqlString &= ", " & BooleanToInt(Energy.CylinderStatPresent)
        sqlString &= ", " & BooleanToInt(Energy.TimerPresent)
        sqlString &= ", " & Str(Energy.HeatExchangerArea)

        ' HotWaterVolume and HotWaterInsulationThickness go through sqlText, while the Other
        ' volume and Other thickness just after them go through Str. Each of these quantities
        ' therefore takes two positions, one text and one number.
        sqlString &= ", " & sqlText(Energy.HotWaterVolume)
        sqlString &= ", " & Str(Energy.OtherHotWaterVolume)
        sqlString &= ", " & BooleanToInt(Energy.HotWaterStorageLossKnown)
        sqlString &= ", " & Str(Energy.HotWaterStorageLossFactor)
        sqlString &= ", " & sqlText(Energy.HotWaterInsulationType)
        sqlString &= ", " & sqlText(Energy.HotWaterInsulationThickness)
        sqlString &= ", " & Str(Energy.OtherHotWaterInsulationThickness)

        sqlString &= ", " & BooleanToInt(Energy.WaterUse125Litres)

        ' Water heating efficiency and fuels and distribution loss factor
        sqlString &= ", " & sqlText(Energy.DHWonlySource)
        ' The two water-only source slots follow the community pattern. Slot 1 includes
        ' DHWonlyElectricalEfficiency and takes eight positions, and slot 2 lacks it and takes
        ' seven.
        sqlString &= ", " & sqlText(Energy.DHWonlyFuel)
        sqlString &= ", " & BooleanToInt(Energy.DHWonlyHeatEfficiencyKnown)
        sqlString &= ", " & Str(Energy.DHWonlyHeatEfficiency)
        sqlString &= ", " & Str(Energy.DHWonlyFraction)
        sqlString &= ", " & Str(Energy.DHWonlyElectricalEfficiency)
        sqlString &= ", " & Energy.DHWonlyHeatingCode
        sqlString &= ", " & Energy.DHWonlyFuelCode

        sqlString &= ", " & sqlText(Energy.DHWonlySource2)
        sqlString &= ", " & sqlText(Energy.DHWonlyFuel2)
        sqlString &= ", " & BooleanToInt(Energy.DHWonlyHeatEfficiencyKnown2)
        sqlString &= ", " & Str(Energy.DHWonlyHeatEfficiency2)
        sqlString &= ", " & Str(Energy.DHWonlyFraction2)
        sqlString &= ", " & Energy.DHWonlyHeatingCode2
        sqlString &= ", " & Energy.DHWonlyFuelCode2

        ' Community heating scheme water charging
        sqlString &= ", " & sqlText(Energy.DHWOnlyCharging)

        ' The water-only distribution loss is written as a known flag, a Str factor and the
        ' distribution type text.
        sqlString &= ", " & BooleanToInt(Energy.DHWonlyMainsDistributionLossFactorKnown)
        sqlString &= ", " & Str(Energy.DHWonlyMainsDistributionLossFactor)
        sqlString &= ", " & sqlText(Energy.DHWonlyMainsDistributionType)

        ' Waste water heat recovery system
        sqlString &= ", " & Energy.WWHRSCode1
        ' There are two waste water heat recovery slots, each made of a bare code, a presence flag
        ' and two bare shower counts. One shared WWHRSRooms count follows them.
        sqlString &= ", " & BooleanToInt(Energy.WWHRSPresent1)
        sqlString &= ", " & Energy.WWHRSShowersBath1
        sqlString &= ", " & Energy.WWHRSShowersNoBath1
        sqlString &= ", " & Energy.WWHRSCode2
        sqlString &= ", " & BooleanToInt(Energy.WWHRSPresent2)
        sqlString &= ", " & Energy.WWHRSShowersBath2
        sqlString &= ", " & Energy.WWHRSShowersNoBath2
        sqlString &= ", " & Energy.WWHRSRooms

        ' Community heating solar collector information
        sqlString &= ", " & BooleanToInt(Energy.CommunitySolarHeatingPresent)
        ' After the community solar flag come three Str figures: floor area, collector area and
        ' storage volume.
        sqlString &= ", " & Str(Energy.CommunityTotalFloorArea)
        sqlString &= ", " & Str(Energy.CommunitySolarHeatingArea)
        sqlString &= ", " & Str(Energy.CommunitySolarHeatingStorageVolume)

        ' Solar Water heating source information (collector specific)
        sqlString &= ", " & BooleanToInt(Energy.SolarHeatingPresent)
        ' In the collector block, the ZLC efficiency and the collector heat loss each come just
        ' after their own known flag. Both figures are written whatever the flag holds.
        sqlString &= ", " & sqlText(Energy.SolarHeatingCollectorType)
        sqlString &= ", " & sqlText(Energy.SolarHeatingAreaType)
        sqlString &= ", " & Str(Energy.SolarHeatingArea)
        sqlString &= ", " & BooleanToInt(Energy.SolarHeatingZLCEfficiencyKnown)
        sqlString &= ", " & Str(Energy.SolarHeatingZLCEfficiency)
        sqlString &= ", " & BooleanToInt(Energy.SolarHeatingCollectorHeatLossKnown)
        sqlString &= ", " & Str(Energy.SolarHeatingCollectorHeatLoss)
        sqlString &= ", " & sqlText(Energy.SolarHeatingCollectorOrientation)
        sqlString &= ", " & sqlText(Energy.SolarHeatingCollectorAngle)
        sqlString &= ", " & sqlText(Energy.SolarHeatingShading)

        ' The storage volume type text comes before its Str volume, and the heat pump flag ends
        ' the solar group.
        sqlString &= ", " & sqlText(Energy.SolarHeatingStorageVolumeType)
        sqlString &= ", " & Str(Energy.SolarHeatingStorageVolume)
        sqlString &= ", " & BooleanToInt(Energy.SolarHeatingHeatPumpPresent)

        ' Photovoltaic information
        sqlString &= ", " & BooleanToInt(Energy.PVPresent)
        ' Two PV arrays share one five-value layout: flag, Str power, then orientation, angle and
        ' shading as text.
        sqlString &= ", " & Str(Energy.PVPower)
        sqlString &= ", " & sqlText(Energy.PVOrientation)
        sqlString &= ", " & sqlText(Energy.PVAngle)
        sqlString &= ", " & sqlText(Energy.PVShading)

        sqlString &= ", " & BooleanToInt(Energy.PVPresent2)
        sqlString &= ", " & Str(Energy.PVPower2)
        sqlString &= ", " & sqlText(Energy.PVOrientation2)
        sqlString &= ", " & sqlText(Energy.PVAngle2)
        sqlString &= ", " & sqlText(Energy.PVShading2)

        ' Wind turbine information
        sqlString &= ", " & BooleanToInt(Energy.MWT_Present)
        ' The turbine count is appended bare, while rotor diameter and height go through Str.
        sqlString &= ", " & Energy.MWT_NoOfTurbines
        sqlString &= ", " & Str(Energy.MWT_RotorDiameter)
        sqlString &= ", " & Str(Energy.MWT_TurbineHeight)

        sqlString &= ", " & BooleanToInt(Energy.HEPresent)
        sqlString &= ", " & Str(Energy.HEEnergySaved)

        ' Six NT slots follow, each with six values in the same order: flag, description, energy
        ' saved, fuel saved, energy used, fuel used. Energies go through Str and fuels through
        ' sqlText. Slot n starts 6 × (n − 1) positions after slot 1, so NTPresent4 is the 19th
        ' value of the run.
        sqlString &= ", " & BooleanToInt(Energy.NTPresent)
        sqlString &= ", " & sqlText(Energy.NTDescription)
        sqlString &= ", " & Str(Energy.NTEnergySaved)
        sqlString &= ", " & sqlText(Energy.NTFuelSaved)
        sqlString &= ", " & Str(Energy.NTEnergyUsed)
        sqlString &= ", " & sqlText(Energy.NTFuelUsed)

        sqlString &= ", " & BooleanToInt(Energy.NTPresent2)
        sqlString &= ", " & sqlText(Energy.NTDescription2)
        sqlString &= ", " & Str(Energy.NTEnergySaved2)
        sqlString &= ", " & sqlText(Energy.NTFuelSaved2)
        sqlString &= ", " & Str(Energy.NTEnergyUsed2)
        sqlString &= ", " & sqlText(Energy.NTFuelUsed2)

        sqlString &= ", " & BooleanToInt(Energy.NTPresent3)
        sqlString &= ", " & sqlText(Energy.NTDescription3)
        sqlString &= ", " & Str(Energy.NTEnergySaved3)
        sqlString &= ", " & sqlText(Energy.NTFuelSaved3)
        sqlString &= ", " & Str(Energy.NTEnergyUsed3)
        sqlString &= ", " & sqlText(Energy.NTFuelUsed3)

        sqlString &= ", " & BooleanToInt(Energy.NTPresent4)
        sqlString &= ", " & sqlText(Energy.NTDescription4)
        sqlString &= ", " & Str(Energy.NTEnergySaved4)
        sqlString &= ", " & sqlText(Energy.NTFuelSaved4)
        sqlString &= ", " & Str(Energy.NTEnergyUsed4)
        sqlString &= ", " & sqlText(Energy.NTFuelUsed4)

        sqlString &= ", " & BooleanToInt(Energy.NTPresent5)
        sqlString &= ", " & sqlText(Energy.NTDescription5)
        sqlString &= ", " & Str(Energy.NTEnergySaved5)
        sqlString &= ", " & sqlText(Energy.NTFuelSaved5)
        sqlString &= ", " & Str(Energy.NTEnergyUsed5)
        sqlString &= ", " & sqlText(Energy.NTFuelUsed5)

        sqlString &= ", " & BooleanToInt(Energy.NTPresent6)
        sqlString &= ", " & sqlText(Energy.NTDescription6)
        sqlString &= ", " & Str(Energy.NTEnergySaved6)
        sqlString &= ", " & sqlText(Energy.NTFuelSaved6)
        sqlString &= ", " & Str(Energy.NTEnergyUsed6)
        sqlString &= ", " & sqlText(Energy.NTFuelUsed6)

        ' The NTACR flag and number come before twelve text slots, NTACR1 to NTACR12, each passed
        ' through sqlText.
        sqlString &= ", " & BooleanToInt(Energy.NTACRPresent)
        sqlString &= ", " & sqlText(Energy.NTACRNumber)

        sqlString &= ", " & sqlText(Energy.NTACR1)
        sqlString &= ", " & sqlText(Energy.NTACR2)
        sqlString &= ", " & sqlText(Energy.NTACR3)
        sqlString &= ", " & sqlText(Energy.NTACR4)
        sqlString &= ", " & sqlText(Energy.NTACR5)
        sqlString &= ", " & sqlText(Energy.NTACR6)
        sqlString &= ", " & sqlText(Energy.NTACR7)
        sqlString &= ", " & sqlText(Energy.NTACR8)
        sqlString &= ", " & sqlText(Energy.NTACR9)
        sqlString &= ", " & sqlText(Energy.NTACR10)
        sqlString &= ", " & sqlText(Energy.NTACR11)
        sqlString &= ", " & sqlText(Energy.NTACR12)

        sqlString &= ", " & BooleanToInt(Energy.ZCpresent)
        ' ZCelectricity goes through Str after its presence flag.
        sqlString &= ", " & Str(Energy.ZCelectricity)

        ' The final group ends the list. ITPercentage is appended bare, and ITBand is the last
        ' value, so no comma follows it.
        sqlString &= ", " & BooleanToInt(Energy.ITPresent)
        sqlString &= ", " & sqlText(Energy.ITOrientation)
        sqlString &= ", " & BooleanToInt(Energy.ITACHKnown)
        sqlString &= ", " & sqlText(Energy.ITWindowOpening1)
        sqlString &= ", " & sqlText(Energy.ITWindowOpening2)
        sqlString &= ", " & Str(Energy.ITACHValue)
        sqlString &= ", " & BooleanToInt(Energy.ITNightVentilation)
        sqlString &= ", " & sqlText(Energy.ITCurtains)
        sqlString &= ", " & Energy.ITPercentage
        sqlString &= ", " & sqlText(Energy.ITBand)


        ' The string holds only the values joined by commas, with no parentheses or column names
        ' around them.
        Return sqlString

    End Function

End Class
