Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface


    ' This Partial file contains the sub routines for the SAP calculation Database


    ' Added lighting energy output

    ' Fields updated for cooling energy


    Public Function FormatUpdate_CalculationsBoth(ByVal Calculations As SAP2009Calculations.SAP2009XMLresults) As String
		' Builds the assignment list for updating a saved calculation as "Column = value" pairs
		' separated by ", ". It has no UPDATE keyword and no WHERE clause, so the caller must add
		' them. Starting from Nothing works because &= treats Nothing as an empty string. The
		' first pair therefore has no separator, and every later pair starts with ", ".
		Dim SQL As String = Nothing
		'Field 0
		SQL &= "PropertyCode = " & Calculations.PropertyCode
		' Field 1		
		SQL &= ", SAPValue = " & Calculations.SAPValue
		' Field 2		
        SQL &= ", SAPRating = " & Calculations.SAPrating
		' Field 3
		SQL &= ", SAPBand = " & sqlText(Calculations.SAPBand)
		' Field 4
		SQL &= ", EIValue = " & Calculations.EIValue
		' Field 5
		SQL &= ", EIRating = " & Calculations.EIRating
		' Field 6
		SQL &= ", EIBand = " & sqlText(Calculations.EIBand)
		' Field 7		
		SQL &= ", DERValue = " & Calculations.DERValue
		' Field 8		
		SQL &= ", DERRating = " & Calculations.DERrating
		' Field 9		
		SQL &= ", FEERating = " & Calculations.FEErating
		' Field 10
		SQL &= ", EnergyCost = " & Calculations.EnergyCost
		' Field 11
		SQL &= ", PrimaryEnergy = " & Calculations.PrimaryEnergy
		' Field 12
		SQL &= ", PrimaryEnergyM2 = " & Calculations.PrimaryEnergyM2
		' Field 13
		SQL &= ", CO2Emissions = " & Calculations.CO2Emissions
		'Field 14 
		SQL &= ", ElementalCompliance = " & BooleanToInt(Calculations.ElementalCompliance)
		' Field 15
		SQL &= ", ITRating = " & Calculations.ITRating
		' Field 16
		SQL &= ", ITBand = " & sqlText(Calculations.ITBand)
		' Field 17
		SQL &= ", Field4 = " & Calculations.dblField4
		' Field 18
		SQL &= ", Field5 = " & Calculations.dblField5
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
		SQL &= ", Field8a = " & Calculations.dblField8a
		' Field 25
		SQL &= ", Field8 = " & Calculations.dblField8
		' Field 26
		SQL &= ", Field9 = " & Calculations.intField9
		' Field 27
		SQL &= ", Field10 = " & Calculations.dblField10
		' Field 28
		SQL &= ", Field11 = " & Calculations.dblField11
		' Field 29
		SQL &= ", Field12 = " & Calculations.dblField12
		' Field 30
		SQL &= ", Field13 = " & Calculations.dblField13
		' Field 31
		SQL &= ", Field14 = " & Calculations.intField14
		' Field 32
		SQL &= ", Field15 = " & Calculations.dblField15
		' Field 33
		SQL &= ", Field16 = " & (Calculations.dblField16)
		' Field 34
		SQL &= ", Field17 = " & Calculations.dblField17
		' Field 35
		SQL &= ", Field18 = " & Calculations.dblField18
		' Field 36
		SQL &= ", Field19 = " & Calculations.dblField19
		' Field 37
		SQL &= ", Field20 = " & Calculations.dblField20
		' Field 38
		SQL &= ", Field21 = " & Calculations.dblField21
		' Field 39
		SQL &= ", Field22 = " & Calculations.dblField22
		' Field 40
		SQL &= ", Field22a = " & Calculations.dblField22a
		'Field 41
        SQL &= ", Field22b = " & Calculations.dblField22b
		' Field 42
		SQL &= ", Field23a = " & Calculations.dblField23a
		' Field 43
		SQL &= ", Field23b = " & Calculations.dblField23b
		' Field 44
		SQL &= ", Field23c = " & Calculations.dblField23c
		' Field 45
		SQL &= ", DesignHeatLoss = " & Calculations.dblDesignHeatLoss
		' Field 46
		SQL &= ", MaximumOutput = " & Calculations.dblMaximumOutput
		' Field 47
		SQL &= ", PSR = " & Calculations.dblPSR
		' Field 48
		SQL &= ", DwellingAFR = " & Calculations.dblDwellingAFR
		' Field 49 
		SQL &= ", Hhp = " & Calculations.dblHhp
		' Field 50
		SQL &= ", Rhp = " & Calculations.dblRhp
		' Field 51
		SQL &= ", Fmv = " & Calculations.dblFmv
		' Field 52
		SQL &= ", Field24a = " & Calculations.dblField24a
		' Field 53
		SQL &= ", Field24b = " & Calculations.dblField24b
		' Field 54
		SQL &= ", Field24c = " & Calculations.dblField24c
		' Field 54A
		SQL &= ", Field24d = " & Calculations.dblField24d
		' Field 55
		SQL &= ", Field25 = " & Calculations.dblField25
		' Field 56
		SQL &= ", Field31 = " & Calculations.dblField31
		' Field 57
		SQL &= ", Field33 = " & Calculations.dblField33
		' Field 58
		SQL &= ", Field34 = " & Calculations.dblField34
		' Field 59
		SQL &= ", Field35 = " & Calculations.dblField35
		' Field 60
		SQL &= ", Field36 = " & Calculations.dblField36
		' Field 61
		SQL &= ", Field37 = " & Calculations.dblField37
		' Field62
		SQL &= ", Field39 = " & Calculations.dblField39
		' Field 63
		SQL &= ", Field40 = " & Calculations.dblField40
		' Field 64
		SQL &= ", Field41 = " & Calculations.intField41
		' Field 65
		SQL &= ", Field42 = " & Calculations.dblField42
		' Field 66
		SQL &= ", Field43 = " & Calculations.dblField43
		' Field 67
		SQL &= ", Field44 = " & Calculations.dblField44
		' Field 68
		SQL &= ", Field45 = " & Calculations.dblField45
		' Field69
		SQL &= ", Field47 = " & Calculations.dblField47
		' Field 70
		SQL &= ", Field48 = " & Calculations.dblField48
		' Field 71
		SQL &= ", Field49 = " & Calculations.dblField49
		' Field 72
		SQL &= ", Field50 = " & Calculations.dblField50
		' Field 73
		SQL &= ", Field51 = " & Calculations.dblField51
		' Field 74
		SQL &= ", Field52 = " & Calculations.dblField52
		' Field 75
		SQL &= ", Field53 = " & Calculations.dblField53
		' Field 76
		SQL &= ", Field54 = " & Calculations.dblField54
		' Field 77
		SQL &= ", Field55 = " & Calculations.dblField55
		' Field 78
		SQL &= ", Field58 = " & Calculations.dblField58
		' Field 79
		SQL &= ", Field58Summer = " & Calculations.dblField58Summer
		' Field 80
		SQL &= ", Field64 = " & Calculations.dblField64
		' Field 80a
		SQL &= ", Field64Winter = " & Calculations.dblField64Winter
		'field 80b
		SQL &= ", Field64Summer = " & Calculations.dblField64Summer
		' Field 81
		SQL &= ", LightingEnergy = " & Calculations.dblLightingEnergy
		' Field 82
		SQL &= ", G1a = " & Calculations.dblG1a
		' Field 83
		SQL &= ", G2a = " & Calculations.dblG2a
		' Field 84
		SQL &= ", G3a = " & Calculations.dblG3a
		' Field 85
		SQL &= ", G4a = " & Calculations.dblG4a
		' Field 86
		SQL &= ", G5a = " & Calculations.dblG5a
		' Field 87
		SQL &= ", G6a = " & Calculations.dblG6a
		' Field 88
		SQL &= ", G7a = " & Calculations.dblG7a
		' Field 89
		SQL &= ", G8a = " & Calculations.dblG8a
		' Field 90
		SQL &= ", G9a = " & Calculations.dblG9a
		' Field 91
		SQL &= ", G10a = " & Calculations.dblG10a
		' Field 92
		SQL &= ", G11a = " & Calculations.dblG11a
		' Field 93
		SQL &= ", G12a = " & Calculations.dblG12a
		' Field 94
		SQL &= ", G13a = " & Calculations.dblG13a
		' Field 95
		SQL &= ", G1b = " & Calculations.dblG1b
		' Field 96
		SQL &= ", G2b = " & Calculations.dblG2b
		' Field 97
		SQL &= ", G3b = " & Calculations.dblG3b
		' Field 98
		SQL &= ", G4b = " & Calculations.dblG4b
		' Field 99
		SQL &= ", G5b = " & Calculations.dblG5b
		' Field 100
		SQL &= ", G6b = " & Calculations.dblG6b
		' Field 101
		SQL &= ", G7b = " & Calculations.dblG7b
		' Field 102
		SQL &= ", G8b = " & Calculations.dblG8b
		' Field 103
		SQL &= ", G9b = " & Calculations.dblG9b
		' Field 104
		SQL &= ", G10b = " & Calculations.dblG10b
		' Field 105
		SQL &= ", G11b = " & Calculations.dblG11b
		' Field 106 
		SQL &= ", G12b = " & Calculations.dblG12b
		' Field 107
		SQL &= ", G13b = " & Calculations.dblG13b
		' Field 108
		SQL &= ", H1 = " & Calculations.dblH1
		' Field 109
		SQL &= ", H2 = " & Calculations.dblH2
		' Field 110
		SQL &= ", H3 = " & Calculations.dblH3
		' Field 111
		SQL &= ", H4 = " & Calculations.dblH4
		' Field 112
		SQL &= ", H5 = " & Calculations.dblH5
		' Field 113
		SQL &= ", H6 = " & Calculations.dblH6
		' Field 114
		SQL &= ", H7 = " & Calculations.dblH7
		' Field 115
		SQL &= ", H8 = " & Calculations.dblH8
		' Field 116
		SQL &= ", H9 = " & Calculations.dblH9
		' Field 117
		SQL &= ", H10 = " & Calculations.dblH10
		' Field 118
		SQL &= ", H11 = " & Calculations.dblH11
		' Field 119
		SQL &= ", H12 = " & Calculations.dblH12
		' Field 120
		SQL &= ", H13 = " & Calculations.dblH13
		' Field 121
		SQL &= ", H14 = " & Calculations.dblH14
		' Field 122
		SQL &= ", H15 = " & Calculations.dblH15
		' Field 123
		SQL &= ", H16 = " & Calculations.dblH16
		' Field 124
		SQL &= ", H17 = " & Calculations.dblH17
		' Field 125
		SQL &= ", LightingEB = " & Calculations.dblLightingEB
		' Field 126
		SQL &= ", LightingC1 = " & Calculations.dblLightingC1
		' Field 127
		SQL &= ", LightingC2 = " & Calculations.dblLightingC2
		' Field 128
		SQL &= ", LightingGL = " & Calculations.dblLightingGL
		' Field 129
		SQL &= ", LightingEL = " & Calculations.dblLightingEL
		' Field 130
		SQL &= ", Field85 = " & Calculations.dblField85
		' Field 131
		SQL &= ", Field91 = " & Calculations.dblField91
		' Field 132
		SQL &= ", Field98 = " & Calculations.dblField98
		' Field 133
		SQL &= ", Field99 = " & Calculations.dblField99
		' Field 134
		SQL &= ", ECaseEWater = " & Calculations.dblECaseEWater
		' Field 135
		SQL &= ", Field104 = " & Calculations.dblField104
		' Field 136
		SQL &= ", Field105 = " & Calculations.dblField105
		' Field 137
		SQL &= ", Field106 = " & Calculations.dblField106
		' Field 138		
		SQL &= ", Field107 = " & Calculations.dblField107
		' Field 139
		SQL &= ", Field108 = " & Calculations.dblField108
		' Field 140
		SQL &= ", Field109 = " & Calculations.dblField109
		' Field 141
		SQL &= ", FuelFactor = " & Calculations.FuelFactor
		' Field 142
		SQL &= ", EmissionsHeating = " & Calculations.EmissionsHeating
		' Field 143
		SQL &= ", EmissionsLighting = " & Calculations.EmissionsLighting
		' Field 144 
        SQL &= ", EmissionsCooling = " & Calculations.dblEmissionsCooling
		' Field 145
        SQL &= ", PrimaryEnergyCooling = " & Calculations.dblPrimaryEnergyCooling
		' Field 146
        SQL &= ", EmissionsElectricity = " & Calculations.dblEmissionsElectricity
		' Field 147
        SQL &= ", PrimaryEnergyElectricity = " & Calculations.dblPrimaryEnergyElectricity
        ' Field 148
		SQL &= ", TERValue = " & Calculations.TERValue
        ' Field 149
        SQL &= ", TERRating = " & Calculations.TERRating

        ' The Field numbers in the comments above count positions in this list, not the digits in
        ' the column names. For example, Field 17 is the column Field4. Entries inserted later
        ' carry letters (54A, 80a, 80b), so the 150 numbered positions plus these three give 153
        ' pairs, the same count as the insert list.
        Return SQL
	End Function

	''' <summary>
	''' Lists the same 153 column names as FormatUpdate_CalculationsBoth, in the same order, for
	''' inserting a new record. A column added, removed or moved in one routine has to change at the
	''' same position in the other, or the two lists stop describing the same record.
	''' </summary>
	Public Function FormatAppend1_CalculationsBoth() As String
		Dim SQL As String = Nothing
		' PropertyCode is first in both lists and is the only name without a leading ", ".
		' Anything placed before it would need its own separator handling.
		SQL &= "PropertyCode"
		SQL &= ", SAPValue"
		SQL &= ", SAPRating"
		' In the update list only SAPBand, EIBand and ITBand are passed through sqlText. Every
		' other value is joined straight in as Visual Basic converts it to text. A new text column
		' belongs with the bands, not with the numeric columns.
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
		' In the update list this column is written with the result of BooleanToInt, not with the
		' Boolean itself, so the column holds a number.
		SQL &= ", ElementalCompliance"
		SQL &= ", ITRating"
		SQL &= ", ITBand"
		' The Field names follow their own numbering, which skips values. For example, Field25 is
		' followed by Field31, and Field37 by Field39. Only the names listed here are written, not
		' a continuous range.
		SQL &= ", Field4"
		SQL &= ", Field5"
		SQL &= ", Field6a"
		SQL &= ", Field6b"
		SQL &= ", Field7a"
		SQL &= ", Field7b"
		SQL &= ", Field7c"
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
		' Field24d sits between Field24c and Field25, matching the update entry numbered 54A.
		SQL &= ", Field24d"
		SQL &= ", Field25"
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
        SQL &= ", Field58Summer"
		SQL &= ", Field64"
		' Field64Winter and Field64Summer sit between Field64 and LightingEnergy in both lists.
		' They match the update entries numbered 80a and 80b.
		SQL &= ", Field64Winter"
		SQL &= ", Field64Summer"
		SQL &= ", LightingEnergy"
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
		SQL &= ", ECaseEWater"
		SQL &= ", Field104"
		SQL &= ", Field105"
		SQL &= ", Field106"
		SQL &= ", Field107"
		SQL &= ", Field108"
		SQL &= ", Field109"
		SQL &= ", FuelFactor"
		SQL &= ", EmissionsHeating"
		SQL &= ", EmissionsLighting"
        SQL &= ", EmissionsCooling"
		SQL &= ", PrimaryEnergyCooling"
        SQL &= ", EmissionsElectricity"
		SQL &= ", PrimaryEnergyElectricity"
        ' TERValue and TERRating close both lists. A new column added after them needs the same ",
        ' " prefix as every other entry after the first.
        SQL &= ", TERValue"
        SQL &= ", TERRating"

		' Returned without surrounding brackets and without the INSERT keyword, so the caller has
		' to add both around this list.
		Return SQL
	End Function
End Class
