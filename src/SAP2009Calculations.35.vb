Option Compare Text

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    ''' <summary>
    ''' Builds the value list for one calculations row, as comma-separated text. Each value's
    ''' position is its column, so a field added, removed or moved here must move to the same
    ''' position in the column list used with it, or values land in the wrong columns.
    ''' </summary>
    Public Function FormatAppend2_CalculationsBoth(ByVal Calculations As SAP2009XMLresults) As String
        ' Starting from Nothing is harmless: VB's & treats Nothing as an empty string, so the
        ' first append yields just the property code with no leading comma.
        Dim strReturn As String = Nothing
        strReturn &= Calculations.PropertyCode
        strReturn &= ", " & Calculations.SAPValue
        strReturn &= ", " & Calculations.SAPrating
        ' Text values such as bands go through sqlText, while numeric values are appended as they
        ' are. A new text field needs the same wrapping to match the other text fields.
        strReturn &= ", " & sqlText(Calculations.SAPBand)
        strReturn &= ", " & Calculations.EIValue
        strReturn &= ", " & Calculations.EIRating
        strReturn &= ", " & sqlText(Calculations.EIBand)
        strReturn &= ", " & Calculations.DERValue
        strReturn &= ", " & Calculations.DERrating
        strReturn &= ", " & Calculations.FEErating
        strReturn &= ", " & Calculations.EnergyCost
        strReturn &= ", " & Calculations.PrimaryEnergy
        strReturn &= ", " & Calculations.PrimaryEnergyM2
        strReturn &= ", " & Calculations.CO2Emissions
        ' The Boolean is stored as a number via BooleanToInt rather than appended directly, which
        ' would give the words True or False.
        strReturn &= ", " & BooleanToInt(Calculations.ElementalCompliance)
        strReturn &= ", " & Calculations.ITRating
        strReturn &= ", " & sqlText(Calculations.ITBand)
        strReturn &= ", " & Calculations.dblField4
        strReturn &= ", " & Calculations.dblField5
        strReturn &= ", " & Calculations.intField6a
        strReturn &= ", " & Calculations.intField6b
        strReturn &= ", " & Calculations.intField7a
        strReturn &= ", " & Calculations.intField7b
        strReturn &= ", " & Calculations.intField7c
        strReturn &= ", " & Calculations.dblField8a
        strReturn &= ", " & Calculations.dblField8
        strReturn &= ", " & Calculations.intField9
        strReturn &= ", " & Calculations.dblField10
        strReturn &= ", " & Calculations.dblField11
        strReturn &= ", " & Calculations.dblField12
        strReturn &= ", " & Calculations.dblField13
        strReturn &= ", " & Calculations.intField14
        strReturn &= ", " & Calculations.dblField15
        strReturn &= ", " & Calculations.dblField16
        strReturn &= ", " & Calculations.dblField17
        strReturn &= ", " & Calculations.dblField18
        strReturn &= ", " & Calculations.dblField19
        strReturn &= ", " & Calculations.dblField20
        strReturn &= ", " & Calculations.dblField21
        strReturn &= ", " & Calculations.dblField22
        strReturn &= ", " & Calculations.dblField22a
        strReturn &= ", " & Calculations.dblField22b
        strReturn &= ", " & Calculations.dblField23a
        strReturn &= ", " & Calculations.dblField23b
        strReturn &= ", " & Calculations.dblField23c
        strReturn &= ", " & Calculations.dblDesignHeatLoss
        strReturn &= ", " & Calculations.dblMaximumOutput
        strReturn &= ", " & Calculations.dblPSR
        strReturn &= ", " & Calculations.dblDwellingAFR
        strReturn &= ", " & Calculations.dblHhp
        strReturn &= ", " & Calculations.dblRhp
        strReturn &= ", " & Calculations.dblFmv
        strReturn &= ", " & Calculations.dblField24a
        strReturn &= ", " & Calculations.dblField24b
        strReturn &= ", " & Calculations.dblField24c
        strReturn &= ", " & Calculations.dblField24d
        strReturn &= ", " & Calculations.dblField25
        strReturn &= ", " & Calculations.dblField31
        strReturn &= ", " & Calculations.dblField33
        strReturn &= ", " & Calculations.dblField34
        strReturn &= ", " & Calculations.dblField35
        strReturn &= ", " & Calculations.dblField36
        strReturn &= ", " & Calculations.dblField37
        strReturn &= ", " & Calculations.dblField39
        strReturn &= ", " & Calculations.dblField40
        strReturn &= ", " & Calculations.intField41
        strReturn &= ", " & Calculations.dblField42
        strReturn &= ", " & Calculations.dblField43
        strReturn &= ", " & Calculations.dblField44
        strReturn &= ", " & Calculations.dblField45
        strReturn &= ", " & Calculations.dblField47
        strReturn &= ", " & Calculations.dblField48
        strReturn &= ", " & Calculations.dblField49
        strReturn &= ", " & Calculations.dblField50
        strReturn &= ", " & Calculations.dblField51
        strReturn &= ", " & Calculations.dblField52
        strReturn &= ", " & Calculations.dblField53
        strReturn &= ", " & Calculations.dblField54
        strReturn &= ", " & Calculations.dblField55
        strReturn &= ", " & Calculations.dblField58
        strReturn &= ", " & Calculations.dblField58Summer
        strReturn &= ", " & Calculations.dblField64
        strReturn &= ", " & Calculations.dblField64Winter
        strReturn &= ", " & Calculations.dblField64Summer
        strReturn &= ", " & Calculations.dblLightingEnergy
        strReturn &= ", " & Calculations.dblG1a
        strReturn &= ", " & Calculations.dblG2a
        strReturn &= ", " & Calculations.dblG3a
        strReturn &= ", " & Calculations.dblG4a
        strReturn &= ", " & Calculations.dblG5a
        strReturn &= ", " & Calculations.dblG6a
        strReturn &= ", " & Calculations.dblG7a
        strReturn &= ", " & Calculations.dblG8a
        strReturn &= ", " & Calculations.dblG9a
        strReturn &= ", " & Calculations.dblG10a
        strReturn &= ", " & Calculations.dblG11a
        strReturn &= ", " & Calculations.dblG12a
        strReturn &= ", " & Calculations.dblG13a
        strReturn &= ", " & Calculations.dblG1b
        strReturn &= ", " & Calculations.dblG2b
        strReturn &= ", " & Calculations.dblG3b
        strReturn &= ", " & Calculations.dblG4b
        strReturn &= ", " & Calculations.dblG5b
        strReturn &= ", " & Calculations.dblG6b
        strReturn &= ", " & Calculations.dblG7b
        strReturn &= ", " & Calculations.dblG8b
        strReturn &= ", " & Calculations.dblG9b
        strReturn &= ", " & Calculations.dblG10b
        strReturn &= ", " & Calculations.dblG11b
        strReturn &= ", " & Calculations.dblG12b
        strReturn &= ", " & Calculations.dblG13b
        strReturn &= ", " & Calculations.dblH1
        strReturn &= ", " & Calculations.dblH2
        strReturn &= ", " & Calculations.dblH3
        strReturn &= ", " & Calculations.dblH4
        strReturn &= ", " & Calculations.dblH5
        strReturn &= ", " & Calculations.dblH6
        strReturn &= ", " & Calculations.dblH7
        strReturn &= ", " & Calculations.dblH8
        strReturn &= ", " & Calculations.dblH9
        strReturn &= ", " & Calculations.dblH10
        strReturn &= ", " & Calculations.dblH11
        strReturn &= ", " & Calculations.dblH12
        strReturn &= ", " & Calculations.dblH13
        strReturn &= ", " & Calculations.dblH14
        strReturn &= ", " & Calculations.dblH15
        strReturn &= ", " & Calculations.dblH16
        strReturn &= ", " & Calculations.dblH17
        strReturn &= ", " & Calculations.dblLightingEB
        strReturn &= ", " & Calculations.dblLightingC1
        strReturn &= ", " & Calculations.dblLightingC2
        strReturn &= ", " & Calculations.dblLightingGL
        strReturn &= ", " & Calculations.dblLightingEL
        strReturn &= ", " & Calculations.dblField85
        strReturn &= ", " & Calculations.dblField91
        strReturn &= ", " & Calculations.dblField98
        strReturn &= ", " & Calculations.dblField99
        strReturn &= ", " & Calculations.dblECaseEWater
        strReturn &= ", " & Calculations.dblField104
        strReturn &= ", " & Calculations.dblField105
        strReturn &= ", " & Calculations.dblField106
        strReturn &= ", " & Calculations.dblField107
        strReturn &= ", " & Calculations.dblField108
        strReturn &= ", " & Calculations.dblField109
        strReturn &= ", " & Calculations.FuelFactor
        strReturn &= ", " & Calculations.EmissionsHeating
        strReturn &= ", " & Calculations.EmissionsLighting
        strReturn &= ", " & Calculations.dblEmissionsCooling
        strReturn &= ", " & Calculations.dblPrimaryEnergyCooling
        strReturn &= ", " & Calculations.dblEmissionsElectricity
        strReturn &= ", " & Calculations.dblPrimaryEnergyElectricity
        strReturn &= ", " & Calculations.TERValue
        strReturn &= ", " & Calculations.TERRating
        Return strReturn
    End Function

    ''' <summary>
    ''' Builds the "column = value" pairs for one floor row. intIndex selects the floor in each
    ''' per-floor array, and an index past the end of any of them throws rather than producing a
    ''' partial string.
    ''' </summary>
    Public Function FormatUpdate_CalculationsBothSection1(ByVal Calculations As SAP2009XMLresults, ByVal intIndex As Integer) As String
        Dim strReturn As String = Nothing
        strReturn &= "PropertyCode = " & Calculations.PropertyCode
        strReturn &= ", FloorName = " & sqlText(Calculations.aFieldFloorName(intIndex))
        strReturn &= ", Field1 = " & Calculations.aField1(intIndex)
        strReturn &= ", Field2 = " & Calculations.aField2(intIndex)
        strReturn &= ", Field3 = " & Calculations.aField3(intIndex)
        Return strReturn
    End Function
    ''' <summary>
    ''' Column names for the floor row. They must match, position for position, the values from
    ''' FormatAppend2_CalculationsBothSection1 and the names used in
    ''' FormatUpdate_CalculationsBothSection1.
    ''' </summary>
    Public Function FormatAppend1_CalculationsBothSection1() As String
        Dim strReturn As String = Nothing
        strReturn &= "PropertyCode"
        strReturn &= ", FloorName"
        strReturn &= ", Field1"
        strReturn &= ", Field2"
        strReturn &= ", Field3"
        Return strReturn
    End Function
    ''' <summary>
    ''' Values for one floor row, in the same order as FormatAppend1_CalculationsBothSection1.
    ''' PropertyCode is repeated on every floor row so each row can be tied back to its property.
    ''' </summary>
    Public Function FormatAppend2_CalculationsBothSection1(ByVal Calculations As SAP2009XMLresults, ByVal intIndex As Integer) As String
        Dim strReturn As String = Nothing
        strReturn &= Calculations.PropertyCode
        strReturn &= ", " & sqlText(Calculations.aFieldFloorName(intIndex))
        strReturn &= ", " & Calculations.aField1(intIndex)
        strReturn &= ", " & Calculations.aField2(intIndex)
        strReturn &= ", " & Calculations.aField3(intIndex)
        Return strReturn
    End Function

    ''' <summary>
    ''' Builds the "column = value" pairs for one building element row. All the aField26 arrays are
    ''' read at the same intIndex, so they must have been filled in step with one another.
    ''' </summary>
    Public Function FormatUpdate_CalculationsBothSection3(ByVal Calculations As SAP2009XMLresults, ByVal intIndex As Integer) As String
        Dim strReturn As String = Nothing
        strReturn &= "PropertyCode = " & Calculations.PropertyCode
        strReturn &= ", SAPFieldNumber = " & sqlText(Calculations.aField26SAPFieldNumber(intIndex))
        strReturn &= ", ElementName = " & sqlText(Calculations.aField26ElementName(intIndex))
        strReturn &= ", AreaGross = " & Calculations.aField26AreaGross(intIndex)
        strReturn &= ", AreaOpenings = " & Calculations.aField26AreaOpenings(intIndex)
        strReturn &= ", AreaNet = " & Calculations.aField26AreaNet(intIndex)
        strReturn &= ", UValue = " & Calculations.aField26UValue(intIndex)
        strReturn &= ", AU = " & Calculations.aField26AU(intIndex)
        strReturn &= ", KValue = " & Calculations.aField26KValue(intIndex)
        strReturn &= ", AK = " & Calculations.aField26AK(intIndex)
        Return strReturn
    End Function
    ''' <summary>
    ''' Column names for the element row. They must line up with
    ''' FormatAppend2_CalculationsBothSection3 and with the names in
    ''' FormatUpdate_CalculationsBothSection3.
    ''' </summary>
    Public Function FormatAppend1_CalculationsBothSection3() As String
        Dim strReturn As String = Nothing
        strReturn &= "PropertyCode"
        strReturn &= ", SAPFieldNumber"
        strReturn &= ", ElementName"
        strReturn &= ", AreaGross"
        strReturn &= ", AreaOpenings"
        strReturn &= ", AreaNet"
        strReturn &= ", UValue"
        strReturn &= ", AU"
        strReturn &= ", KValue"
        strReturn &= ", AK"
        Return strReturn
    End Function
    ''' <summary>
    ''' Values for one element row, in the same order as FormatAppend1_CalculationsBothSection3.
    ''' SAPFieldNumber is wrapped by sqlText like ElementName, so it is treated as text, not as a
    ''' number.
    ''' </summary>
    Public Function FormatAppend2_CalculationsBothSection3(ByVal Calculations As SAP2009XMLresults, ByVal intIndex As Integer) As String
        Dim strReturn As String = Nothing
        strReturn &= Calculations.PropertyCode
        strReturn &= ", " & sqlText(Calculations.aField26SAPFieldNumber(intIndex))
        strReturn &= ", " & sqlText(Calculations.aField26ElementName(intIndex))
        strReturn &= ", " & Calculations.aField26AreaGross(intIndex)
        strReturn &= ", " & Calculations.aField26AreaOpenings(intIndex)
        strReturn &= ", " & Calculations.aField26AreaNet(intIndex)
        strReturn &= ", " & Calculations.aField26UValue(intIndex)
        strReturn &= ", " & Calculations.aField26AU(intIndex)
        strReturn &= ", " & Calculations.aField26KValue(intIndex)
        strReturn &= ", " & Calculations.aField26AK(intIndex)
        Return strReturn
    End Function

    ''' <summary>
    ''' Builds the "column = value" pairs for one solar gain row: one element (intIndex) in one
    ''' month (intMonth). Name, orientation, factor, area, G and FF are per element only, so the
    ''' same values repeat on every month row of that element. Flux, Field74, cFlux and Field74c
    ''' come from two-dimensional arrays and change by month.
    ''' </summary>
    Public Function FormatUpdate_CalculationsBothSection6(ByVal Calculations As SAP2009XMLresults, ByVal intIndex As Integer, ByVal intMonth As Integer) As String
        Dim strReturn As String = Nothing
        strReturn &= "PropertyCode = " & Calculations.PropertyCode
        strReturn &= ", Field74Name = " & sqlText(Calculations.aField74Name(intIndex))
        ' intMonth is zero-based for the arrays, but the stored month is one-based: intMonth 0 is
        ' written as Month 1, and intMonth 5 as Month 6.
        strReturn &= ", Month = " & (intMonth + 1)
        strReturn &= ", Field74OrientationCode = " & Calculations.aField74OrientationCode(intIndex)
        strReturn &= ", Field74Factor = " & Calculations.aField74Factor(intIndex)
        strReturn &= ", Field74Area = " & Calculations.aField74Area(intIndex)
        strReturn &= ", Field74Flux = " & Calculations.aField74Flux(intIndex, intMonth)
        strReturn &= ", Field74G = " & Calculations.aField74G(intIndex)
        strReturn &= ", Field74FF = " & Calculations.aField74FF(intIndex)
        strReturn &= ", Field74 = " & Calculations.aField74(intIndex, intMonth)
        strReturn &= ", Field74cFlux = " & Calculations.aField74cFlux(intIndex, intMonth)
        strReturn &= ", Field74c = " & Calculations.aField74c(intIndex, intMonth)
        Return strReturn
    End Function
    ''' <summary>
    ''' Column names for the solar gain row. They must match, position for position, the values from
    ''' FormatAppend2_CalculationsBothSection6.
    ''' </summary>
    Public Function FormatAppend1_CalculationsBothSection6() As String
        Dim strReturn As String = Nothing
        strReturn &= "PropertyCode"
        strReturn &= ", Field74Name"
        strReturn &= ", Month"
        strReturn &= ", Field74OrientationCode"
        strReturn &= ", Field74Factor"
        strReturn &= ", Field74Area"
        strReturn &= ", Field74Flux"
        strReturn &= ", Field74G"
        strReturn &= ", Field74FF"
        strReturn &= ", Field74"
        strReturn &= ", Field74cFlux"
        strReturn &= ", Field74c"
        Return strReturn
    End Function
    ''' <summary>
    ''' Values for one solar gain row, in the same order as FormatAppend1_CalculationsBothSection6.
    ''' Writing every month of an element takes one call per month with the same intIndex. For
    ''' example, three elements over months 0 to 11 make 36 rows.
    ''' </summary>
    Public Function FormatAppend2_CalculationsBothSection6(ByVal Calculations As SAP2009XMLresults, ByVal intIndex As Integer, ByVal intMonth As Integer) As String
        Dim strReturn As String = Nothing
        strReturn &= Calculations.PropertyCode
        strReturn &= ", " & sqlText(Calculations.aField74Name(intIndex))
        ' Must use the same +1 shift as FormatUpdate_CalculationsBothSection6, so that inserted
        ' and updated rows agree on month numbering.
        strReturn &= ", " & (intMonth + 1)
        strReturn &= ", " & Calculations.aField74OrientationCode(intIndex)
        strReturn &= ", " & Calculations.aField74Factor(intIndex)
        strReturn &= ", " & Calculations.aField74Area(intIndex)
        strReturn &= ", " & Calculations.aField74Flux(intIndex, intMonth)
        strReturn &= ", " & Calculations.aField74G(intIndex)
        strReturn &= ", " & Calculations.aField74FF(intIndex)
        strReturn &= ", " & Calculations.aField74(intIndex, intMonth)
        strReturn &= ", " & Calculations.aField74cFlux(intIndex, intMonth)
        strReturn &= ", " & Calculations.aField74c(intIndex, intMonth)
        Return strReturn
    End Function
End Class
