' Builds the two SQL text fragments for one row of SAP calculation results: a list of "Column =
' value" assignments for an update, and a bare comma-separated column list for an insert. Both
' functions name the same 153 columns in the same order, from PropertyCode to TERRating, so the
' column list from FormatAppend1_CalculationsBoth lines up position for position with values given
' in that order. FormatUpdate_CalculationsBoth turns each member of the passed SAP2009XMLresults
' into literal text: Str for most numbers, sqlText for band text, BooleanToInt for the compliance
' flag, and plain concatenation for the remaining members. Adding or removing a column means
' editing both functions in step, at the same position.
Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface


    ' This Partial file contains the sub routines for the SAP calculation Database


    ' Added lighting energy output

    ' Fields updated for cooling energy


    Public Function FormatUpdate_CalculationsBoth(ByVal Calculations As SAP2009Calculations.SAP2009XMLresults) As String
		' The text starts as Nothing, and VB's &= treats Nothing as an empty string, so the first
		' append gives "PropertyCode = ..." with no leading comma; every later append begins with
		' ", ", so the result never ends in a comma. PropertyCode and the int-prefixed members are
		' joined with & and go in unquoted; double members go through Str, which always writes a
		' period as the decimal point whatever the current culture, so 12.5 stays "12.5" and is
		' not split into two SQL tokens as "12,5" would be. Str also puts a leading space before
		' non-negative numbers, which SQL ignores.
		Dim SQL As String = Nothing
		'Field 0
		SQL &= "PropertyCode = " & Calculations.PropertyCode
		' Field 1		
		SQL &= ", SAPValue = " & Str(Calculations.SAPValue)
		' Field 2		
        SQL &= ", SAPRating = " & Calculations.SAPrating
		' Field 3
		SQL &= ", SAPBand = " & sqlText(Calculations.SAPBand)
		' Field 4
		SQL &= ", EIValue = " & Str(Calculations.EIValue)
		' Field 5
		SQL &= ", EIRating = " & Calculations.EIRating
		' Field 6
		SQL &= ", EIBand = " & sqlText(Calculations.EIBand)
		' Field 7		
		SQL &= ", DERValue = " & Str(Calculations.DERValue)
		' Field 8		
		SQL &= ", DERRating = " & Str(Calculations.DERrating)
		' Field 9		
		SQL &= ", FEERating = " & Str(Calculations.FEErating)
		' Field 10
		SQL &= ", EnergyCost = " & Str(Calculations.EnergyCost)
		' Field 11
		SQL &= ", PrimaryEnergy = " & Str(Calculations.PrimaryEnergy)
		' Field 12
		SQL &= ", PrimaryEnergyM2 = " & Str(Calculations.PrimaryEnergyM2)
		' Field 13
		SQL &= ", CO2Emissions = " & Str(Calculations.CO2Emissions)
		'Field 14 
		SQL &= ", ElementalCompliance = " & BooleanToInt(Calculations.ElementalCompliance)
		' Field 15
		SQL &= ", ITRating = " & Str(Calculations.ITRating)
		' Field 16
		SQL &= ", ITBand = " & sqlText(Calculations.ITBand)
		' Field 17
		SQL &= ", Field4 = " & Str(Calculations.dblField4)
		' Field 18
		SQL &= ", Field5 = " & Str(Calculations.dblField5)
		' Field 19
		SQL &= ", Field6a = " & Calculations.intField6a
		' Field 20
		SQL &= ", Field6b = " & Calculations.intField6b
		' Field 21
		SQL &= ", Field7a = " & Calculations.intField7a
		' Field 22
		SQL &= ", Field7b = " & Calculations.intField7b
		' Field 23
		SQL &= ", Field7c = " & Calculations.intField7c
		' Field 24
		SQL &= ", Field8a = " & Str(Calculations.dblField8a)
		' Field 25
		SQL &= ", Field8 = " & Str(Calculations.dblField8)
		' Field 26
		SQL &= ", Field9 = " & Calculations.intField9
		' Field 27
		SQL &= ", Field10 = " & Str(Calculations.dblField10)
		' Field 28
		SQL &= ", Field11 = " & Str(Calculations.dblField11)
		' Field 29
		SQL &= ", Field12 = " & Str(Calculations.dblField12)
		' Field 30
		SQL &= ", Field13 = " & Str(Calculations.dblField13)
		' Field 31
		SQL &= ", Field14 = " & Calculations.intField14
		' Field 32
		SQL &= ", Field15 = " & Str(Calculations.dblField15)
		' Field 33
		SQL &= ", Field16 = " & Str(Calculations.dblField16)
		' Field 34
		SQL &= ", Field17 = " & Str(Calculations.dblField17)
		' Field 35
		SQL &= ", Field18 = " & Str(Calculations.dblField18)
		' Field 36
		SQL &= ", Field19 = " & Str(Calculations.dblField19)
		' Field 37
		SQL &= ", Field20 = " & Str(Calculations.dblField20)
		' Field 38
		SQL &= ", Field21 = " & Str(Calculations.dblField21)
		' Field 39
		SQL &= ", Field22 = " & Str(Calculations.dblField22)
		' Field 40
		SQL &= ", Field22a = " & Str(Calculations.dblField22a)
		'Field 41
        SQL &= ", Field22b = " & Str(Calculations.dblField22b)
		' Field 42
		SQL &= ", Field23a = " & Str(Calculations.dblField23a)
		' Field 43
		SQL &= ", Field23b = " & Str(Calculations.dblField23b)
		' Field 44
		SQL &= ", Field23c = " & Str(Calculations.dblField23c)
		' Field 45
		SQL &= ", DesignHeatLoss = " & Str(Calculations.dblDesignHeatLoss)
		' Field 46
		SQL &= ", MaximumOutput = " & Str(Calculations.dblMaximumOutput)
		' Field 47
		SQL &= ", PSR = " & Str(Calculations.dblPSR)
		' Field 48
		SQL &= ", DwellingAFR = " & Str(Calculations.dblDwellingAFR)
		' Field 49 
		SQL &= ", Hhp = " & Str(Calculations.dblHhp)
		' Field 50
		SQL &= ", Rhp = " & Str(Calculations.dblRhp)
		' Field 51
		SQL &= ", Fmv = " & Str(Calculations.dblFmv)
		' Field 52
		SQL &= ", Field24a = " & Str(Calculations.dblField24a)
		' Field 53
		SQL &= ", Field24b = " & Str(Calculations.dblField24b)
		' Field 54
		SQL &= ", Field24c = " & Str(Calculations.dblField24c)
		' Field 54A
		SQL &= ", Field24d = " & Str(Calculations.dblField24d)
		' Field 55
		SQL &= ", Field25 = " & Str(Calculations.dblField25)
		' Field 56
		SQL &= ", Field31 = " & Str(Calculations.dblField31)
		' Field 57
		SQL &= ", Field33 = " & Str(Calculations.dblField33)
		' Field 58
		SQL &= ", Field34 = " & Str(Calculations.dblField34)
		' Field 59
		SQL &= ", Field35 = " & Str(Calculations.dblField35)
		' Field 60
		SQL &= ", Field36 = " & Str(Calculations.dblField36)
		' Field 61
		SQL &= ", Field37 = " & Str(Calculations.dblField37)
		' Field62
		SQL &= ", Field39 = " & Str(Calculations.dblField39)
		' Field 63
		SQL &= ", Field40 = " & Str(Calculations.dblField40)
		' Field 64
		SQL &= ", Field41 = " & Calculations.intField41
		' Field 65
		SQL &= ", Field42 = " & Str(Calculations.dblField42)
		' Field 66
		SQL &= ", Field43 = " & Str(Calculations.dblField43)
		' Field 67
		SQL &= ", Field44 = " & Str(Calculations.dblField44)
		' Field 68
		SQL &= ", Field45 = " & Str(Calculations.dblField45)
		' Field69
		SQL &= ", Field47 = " & Str(Calculations.dblField47)
		' Field 70
		SQL &= ", Field48 = " & Str(Calculations.dblField48)
		' Field 71
		SQL &= ", Field49 = " & Str(Calculations.dblField49)
		' Field 72
		SQL &= ", Field50 = " & Str(Calculations.dblField50)
		' Field 73
		SQL &= ", Field51 = " & Str(Calculations.dblField51)
		' Field 74
		SQL &= ", Field52 = " & Str(Calculations.dblField52)
		' Field 75
		SQL &= ", Field53 = " & Str(Calculations.dblField53)
		' Field 76
		SQL &= ", Field54 = " & Str(Calculations.dblField54)
		' Field 77
		SQL &= ", Field55 = " & Str(Calculations.dblField55)
		' Field 78
		SQL &= ", Field58 = " & Str(Calculations.dblField58)
		' Field 79
		SQL &= ", Field58Summer = " & Str(Calculations.dblField58Summer)
		' Field 80
		SQL &= ", Field64 = " & Str(Calculations.dblField64)
		' Field 80a
		SQL &= ", Field64Winter = " & Str(Calculations.dblField64Winter)
		'field 80b
		SQL &= ", Field64Summer = " & Str(Calculations.dblField64Summer)
		' Field 81
		SQL &= ", LightingEnergy = " & Str(Calculations.dblLightingEnergy)
		' Field 82
		SQL &= ", G1a = " & Str(Calculations.dblG1a)
		' Field 83
		SQL &= ", G2a = " & Str(Calculations.dblG2a)
		' Field 84
		SQL &= ", G3a = " & Str(Calculations.dblG3a)
		' Field 85
		SQL &= ", G4a = " & Str(Calculations.dblG4a)
		' Field 86
		SQL &= ", G5a = " & Str(Calculations.dblG5a)
		' Field 87
		SQL &= ", G6a = " & Str(Calculations.dblG6a)
		' Field 88
		SQL &= ", G7a = " & Str(Calculations.dblG7a)
		' Field 89
		SQL &= ", G8a = " & Str(Calculations.dblG8a)
		' Field 90
		SQL &= ", G9a = " & Str(Calculations.dblG9a)
		' Field 91
		SQL &= ", G10a = " & Str(Calculations.dblG10a)
		' Field 92
		SQL &= ", G11a = " & Str(Calculations.dblG11a)
		' Field 93
		SQL &= ", G12a = " & Str(Calculations.dblG12a)
		' Field 94
		SQL &= ", G13a = " & Str(Calculations.dblG13a)
		' Field 95
		SQL &= ", G1b = " & Str(Calculations.dblG1b)
		' Field 96
		SQL &= ", G2b = " & Str(Calculations.dblG2b)
		' Field 97
		SQL &= ", G3b = " & Str(Calculations.dblG3b)
		' Field 98
		SQL &= ", G4b = " & Str(Calculations.dblG4b)
		' Field 99
		SQL &= ", G5b = " & Str(Calculations.dblG5b)
		' Field 100
		SQL &= ", G6b = " & Str(Calculations.dblG6b)
		' Field 101
		SQL &= ", G7b = " & Str(Calculations.dblG7b)
		' Field 102
		SQL &= ", G8b = " & Str(Calculations.dblG8b)
		' Field 103
		SQL &= ", G9b = " & Str(Calculations.dblG9b)
		' Field 104
		SQL &= ", G10b = " & Str(Calculations.dblG10b)
		' Field 105
		SQL &= ", G11b = " & Str(Calculations.dblG11b)
		' Field 106 
		SQL &= ", G12b = " & Str(Calculations.dblG12b)
		' Field 107
		SQL &= ", G13b = " & Str(Calculations.dblG13b)
		' Field 108
		SQL &= ", H1 = " & Str(Calculations.dblH1)
		' Field 109
		SQL &= ", H2 = " & Str(Calculations.dblH2)
		' Field 110
		SQL &= ", H3 = " & Str(Calculations.dblH3)
		' Field 111
		SQL &= ", H4 = " & Str(Calculations.dblH4)
		' Field 112
		SQL &= ", H5 = " & Str(Calculations.dblH5)
		' Field 113
		SQL &= ", H6 = " & Str(Calculations.dblH6)
		' Field 114
		SQL &= ", H7 = " & Str(Calculations.dblH7)
		' Field 115
		SQL &= ", H8 = " & Str(Calculations.dblH8)
		' Field 116
		SQL &= ", H9 = " & Str(Calculations.dblH9)
		' Field 117
		SQL &= ", H10 = " & Str(Calculations.dblH10)
		' Field 118
		SQL &= ", H11 = " & Str(Calculations.dblH11)
		' Field 119
		SQL &= ", H12 = " & Str(Calculations.dblH12)
		' Field 120
		SQL &= ", H13 = " & Str(Calculations.dblH13)
		' Field 121
		SQL &= ", H14 = " & Str(Calculations.dblH14)
		' Field 122
		SQL &= ", H15 = " & Str(Calculations.dblH15)
		' Field 123
		SQL &= ", H16 = " & Str(Calculations.dblH16)
		' Field 124
		SQL &= ", H17 = " & Str(Calculations.dblH17)
		' Field 125
		SQL &= ", LightingEB = " & Str(Calculations.dblLightingEB)
		' Field 126
		SQL &= ", LightingC1 = " & Str(Calculations.dblLightingC1)
		' Field 127
		SQL &= ", LightingC2 = " & Str(Calculations.dblLightingC2)
		' Field 128
		SQL &= ", LightingGL = " & Str(Calculations.dblLightingGL)
		' Field 129
		SQL &= ", LightingEL = " & Str(Calculations.dblLightingEL)
		' Field 130
		SQL &= ", Field85 = " & Str(Calculations.dblField85)
		' Field 131
		SQL &= ", Field91 = " & Str(Calculations.dblField91)
		' Field 132
		SQL &= ", Field98 = " & Str(Calculations.dblField98)
		' Field 133
		SQL &= ", Field99 = " & Str(Calculations.dblField99)
		' Field 134
		SQL &= ", ECaseEWater = " & Str(Calculations.dblECaseEWater)
		' Field 135
		SQL &= ", Field104 = " & Str(Calculations.dblField104)
		' Field 136
		SQL &= ", Field105 = " & Str(Calculations.dblField105)
		' Field 137
		SQL &= ", Field106 = " & Str(Calculations.dblField106)
		' Field 138		
		SQL &= ", Field107 = " & Str(Calculations.dblField107)
		' Field 139
		SQL &= ", Field108 = " & Str(Calculations.dblField108)
		' Field 140
		SQL &= ", Field109 = " & Str(Calculations.dblField109)
		' Field 141
		SQL &= ", FuelFactor = " & Str(Calculations.FuelFactor)
		' Field 142
		SQL &= ", EmissionsHeating = " & Str(Calculations.EmissionsHeating)
		' Field 143
		SQL &= ", EmissionsLighting = " & Str(Calculations.EmissionsLighting)
		' Field 144 
        SQL &= ", EmissionsCooling = " & Str(Calculations.dblEmissionsCooling)
		' Field 145
        SQL &= ", PrimaryEnergyCooling = " & Str(Calculations.dblPrimaryEnergyCooling)
		' Field 146
        SQL &= ", EmissionsElectricity = " & Str(Calculations.dblEmissionsElectricity)
		' Field 147
        SQL &= ", PrimaryEnergyElectricity = " & Str(Calculations.dblPrimaryEnergyElectricity)
        ' Field 148
		SQL &= ", TERValue = " & Str(Calculations.TERValue)
        ' Field 149
        SQL &= ", TERRating = " & Str(Calculations.TERRating)

        ' The returned text holds only the assignments, with no table name, SET keyword or WHERE
        ' clause. For example, with SAPValue 72.5 and SAPrating 73 it begins "PropertyCode = ...,
        ' SAPValue =  72.5, SAPRating = 73", with the double space coming from Str. PropertyCode
        ' is among the assignments, so the key column is also written back with its current value.
        Return SQL
	End Function

	''' <summary>
	''' Returns only the column names, comma-separated and with no parentheses, for an insert column
	''' list. The names must stay in the same order as the assignments built by
	''' FormatUpdate_CalculationsBoth, because any value list built in that order is matched to
	''' these columns by position alone.
	''' </summary>
	Public Function FormatAppend1_CalculationsBoth() As String
		Dim SQL As String = Nothing
		' Same Nothing start as the update builder: the first name has no leading comma, and every
		' name after it adds its own.
		SQL &= "PropertyCode"
		SQL &= ", SAPValue"
		SQL &= ", SAPRating"
		SQL &= ", SAPBand"
		SQL &= ", EIValue"
		SQL &= ", EIRating"
		SQL &= ", EIBand"
		SQL &= ", DERValue"
		SQL &= ", DERRating"
		SQL &= ", FEERating"
		SQL &= ", EnergyCost"
		SQL &= ", PrimaryEnergy"
		SQL &= ", PrimaryEnergyM2"
		SQL &= ", CO2Emissions"
		' ElementalCompliance is stored as an integer column; the update builder converts the
		' Boolean with BooleanToInt rather than writing True or False.
		SQL &= ", ElementalCompliance"
		SQL &= ", ITRating"
		SQL &= ", ITBand"
		' The FieldN column names are not contiguous: Field1 to Field3 do not appear, and later
		' numbers skip too, so only the names written here exist in the statement. The "Field N"
		' comments in the update builder number positions in the list, not these column names.
		SQL &= ", Field4"
		SQL &= ", Field5"
		' Field6a, Field6b, Field7a to Field7c, Field9, Field14 and Field41 are filled from
		' int-prefixed members, which the update builder concatenates directly instead of passing
		' them through Str.
		SQL &= ", Field6a"
		SQL &= ", Field6b"
		SQL &= ", Field7a"
		SQL &= ", Field7b"
		SQL &= ", Field7c"
		' Field8a comes before Field8 here, and in the update builder too; the order must stay as
		' it is so positions still match.
		SQL &= ", Field8a"
		SQL &= ", Field8"
		SQL &= ", Field9"
		SQL &= ", Field10"
		SQL &= ", Field11"
		SQL &= ", Field12"
		SQL &= ", Field13"
		SQL &= ", Field14"
		SQL &= ", Field15"
		SQL &= ", Field16"
		SQL &= ", Field17"
		SQL &= ", Field18"
		SQL &= ", Field19"
		SQL &= ", Field20"
		SQL &= ", Field21"
		SQL &= ", Field22"
		SQL &= ", Field22a"
        SQL &= ", Field22b"
		SQL &= ", Field23a"
		SQL &= ", Field23b"
		SQL &= ", Field23c"
		' From DesignHeatLoss to Fmv the columns use their own names rather than FieldN; the
		' update builder reads dbl-prefixed members of the same name for each.
		SQL &= ", DesignHeatLoss"
		SQL &= ", MaximumOutput"
		SQL &= ", PSR"
		SQL &= ", DwellingAFR"
		SQL &= ", Hhp"
		SQL &= ", Rhp"
		SQL &= ", Fmv"
		SQL &= ", Field24a"
		SQL &= ", Field24b"
		SQL &= ", Field24c"
		' Field24d sits between Field24c and Field25, matching the assignment numbered "Field 54A"
		' in the update builder, so the running numbers there are one short of the true position
		' from this point on.
		SQL &= ", Field24d"
		SQL &= ", Field25"
		' The list jumps from Field25 to Field31, from Field37 to Field39 and from Field45 to
		' Field47; these gaps are the same in both builders.
		SQL &= ", Field31"
		SQL &= ", Field33"
		SQL &= ", Field34"
		SQL &= ", Field35"
		SQL &= ", Field36"
		SQL &= ", Field37"
		SQL &= ", Field39"
		SQL &= ", Field40"
		SQL &= ", Field41"
		SQL &= ", Field42"
		SQL &= ", Field43"
		SQL &= ", Field44"
		SQL &= ", Field45"
		SQL &= ", Field47"
		SQL &= ", Field48"
		SQL &= ", Field49"
		SQL &= ", Field50"
		SQL &= ", Field51"
		SQL &= ", Field52"
		SQL &= ", Field53"
		SQL &= ", Field54"
		SQL &= ", Field55"
		SQL &= ", Field58"
        ' Field58Summer follows Field58, and Field64Winter and Field64Summer follow Field64,
        ' matching the positions numbered 80a and 80b in the update builder; these extra entries
        ' also shift the running numbers there.
        SQL &= ", Field58Summer"
		SQL &= ", Field64"
		SQL &= ", Field64Winter"
		SQL &= ", Field64Summer"
		' LightingEnergy follows the Field64 group here; the LightingEB to LightingEL columns come
		' later, after H17, in both builders.
		SQL &= ", LightingEnergy"
		' G1a to G13a come first, then G1b to G13b, then H1 to H17; each run counts up without
		' gaps, and the update builder keeps the same order.
		SQL &= ", G1a"
		SQL &= ", G2a"
		SQL &= ", G3a"
		SQL &= ", G4a"
		SQL &= ", G5a"
		SQL &= ", G6a"
		SQL &= ", G7a"
		SQL &= ", G8a"
		SQL &= ", G9a"
		SQL &= ", G10a"
		SQL &= ", G11a"
		SQL &= ", G12a"
		SQL &= ", G13a"
		SQL &= ", G1b"
		SQL &= ", G2b"
		SQL &= ", G3b"
		SQL &= ", G4b"
		SQL &= ", G5b"
		SQL &= ", G6b"
		SQL &= ", G7b"
		SQL &= ", G8b"
		SQL &= ", G9b"
		SQL &= ", G10b"
		SQL &= ", G11b"
		SQL &= ", G12b"
		SQL &= ", G13b"
		SQL &= ", H1"
		SQL &= ", H2"
		SQL &= ", H3"
		SQL &= ", H4"
		SQL &= ", H5"
		SQL &= ", H6"
		SQL &= ", H7"
		SQL &= ", H8"
		SQL &= ", H9"
		SQL &= ", H10"
		SQL &= ", H11"
		SQL &= ", H12"
		SQL &= ", H13"
		SQL &= ", H14"
		SQL &= ", H15"
		SQL &= ", H16"
		SQL &= ", H17"
		SQL &= ", LightingEB"
		SQL &= ", LightingC1"
		SQL &= ", LightingC2"
		SQL &= ", LightingGL"
		SQL &= ", LightingEL"
		SQL &= ", Field85"
		SQL &= ", Field91"
		SQL &= ", Field98"
		SQL &= ", Field99"
		' ECaseEWater sits between Field99 and Field104; it reads dblECaseEWater in the update
		' builder.
		SQL &= ", ECaseEWater"
		SQL &= ", Field104"
		SQL &= ", Field105"
		SQL &= ", Field106"
		SQL &= ", Field107"
		SQL &= ", Field108"
		SQL &= ", Field109"
		' FuelFactor, EmissionsHeating and EmissionsLighting read members without the dbl prefix,
		' while the four cooling and electricity columns after them read dbl-prefixed members; the
		' column names here do not show this, only the update builder does.
		SQL &= ", FuelFactor"
		SQL &= ", EmissionsHeating"
		SQL &= ", EmissionsLighting"
        SQL &= ", EmissionsCooling"
		SQL &= ", PrimaryEnergyCooling"
        SQL &= ", EmissionsElectricity"
		SQL &= ", PrimaryEnergyElectricity"
        ' TERValue and TERRating are the last two columns in both builders; a new column can go
        ' after them as long as the update builder gets its assignment in the same place.
        SQL &= ", TERValue"
        SQL &= ", TERRating"

		' As in the update builder, the returned text has no trailing comma, so it can be placed
		' directly inside an insert's column parentheses.
		Return SQL
	End Function
End Class
