' Builds SQL text fragments for storing the calculation results held in a SAP2009XMLresults
' object: column-name lists, comma-separated value lists, and "Column = value" assignment lists.
' Each FormatAppend1 function gives the column names for a section, and the matching FormatAppend2
' function gives one row of values in that same order, so a caller pairs them. Each FormatUpdate
' function puts names and values together in one assignment list. The main results give one row
' per object, sections 1 and 3 one row per array index, and section 6 one row per index and month;
' no function keeps state between calls.
Option Compare Text

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    ''' <summary>
    ''' Returns only values, with no column names, in a fixed order. A statement that uses it has to
    ''' list its columns in exactly this order, and adding, removing or moving a field here shifts
    ''' every later value into the wrong column unless the column list changes the same way.
    ''' </summary>
    Public Function FormatAppend2_CalculationsBoth(ByVal Calculations As SAP2009XMLresults) As String
        ' strReturn starts as Nothing; the & operator treats Nothing as an empty string, so the
        ' first append yields just the property code.
        Dim strReturn As String = Nothing
        ' PropertyCode goes in with neither sqlText nor Str, so its default string form is used as
        ' is, and every row built from one object carries the same code as its first value.
        strReturn &= Calculations.PropertyCode
        ' Str always writes a period as the decimal mark and a leading space for non-negative
        ' numbers: SAPValue 81.5 gives " 81.5", so the fragment reads "code,  81.5" with two
        ' spaces. Under a culture whose decimal mark is a comma, plain & would give "81,5", which
        ' this comma-separated list would read as two values.
        strReturn &= ", " & Str(Calculations.SAPValue)
        strReturn &= ", " & Calculations.SAPrating
        ' Text values such as bands go through sqlText, fractional numbers through Str, and whole
        ' numbers are appended as they are. A new field needs the wrapping of its kind.
        strReturn &= ", " & sqlText(Calculations.SAPBand)
        strReturn &= ", " & Str(Calculations.EIValue)
        strReturn &= ", " & Calculations.EIRating
        strReturn &= ", " & sqlText(Calculations.EIBand)
        strReturn &= ", " & Str(Calculations.DERValue)
        ' DERrating goes through Str while SAPrating and EIRating are appended directly, so its
        ' text takes the fractional-number form with the leading space.
        strReturn &= ", " & Str(Calculations.DERrating)
        strReturn &= ", " & Str(Calculations.FEErating)
        strReturn &= ", " & Str(Calculations.EnergyCost)
        strReturn &= ", " & Str(Calculations.PrimaryEnergy)
        strReturn &= ", " & Str(Calculations.PrimaryEnergyM2)
        strReturn &= ", " & Str(Calculations.CO2Emissions)
        ' ElementalCompliance is a Boolean and is converted by BooleanToInt; plain & would write
        ' the word True or False into the list.
        strReturn &= ", " & BooleanToInt(Calculations.ElementalCompliance)
        strReturn &= ", " & Str(Calculations.ITRating)
        strReturn &= ", " & sqlText(Calculations.ITBand)
        strReturn &= ", " & Str(Calculations.dblField4)
        strReturn &= ", " & Str(Calculations.dblField5)
        ' The intField values are appended with & and no Str, so they carry no leading space, and
        ' a whole number has no decimal mark that the culture could change.
        strReturn &= ", " & Calculations.intField6a
        strReturn &= ", " & Calculations.intField6b
        strReturn &= ", " & Calculations.intField7a
        strReturn &= ", " & Calculations.intField7b
        strReturn &= ", " & Calculations.intField7c
        strReturn &= ", " & Str(Calculations.dblField8a)
        strReturn &= ", " & Str(Calculations.dblField8)
        strReturn &= ", " & Calculations.intField9
        strReturn &= ", " & Str(Calculations.dblField10)
        strReturn &= ", " & Str(Calculations.dblField11)
        strReturn &= ", " & Str(Calculations.dblField12)
        strReturn &= ", " & Str(Calculations.dblField13)
        strReturn &= ", " & Calculations.intField14
        strReturn &= ", " & Str(Calculations.dblField15)
        strReturn &= ", " & Str(Calculations.dblField16)
        strReturn &= ", " & Str(Calculations.dblField17)
        strReturn &= ", " & Str(Calculations.dblField18)
        strReturn &= ", " & Str(Calculations.dblField19)
        strReturn &= ", " & Str(Calculations.dblField20)
        strReturn &= ", " & Str(Calculations.dblField21)
        strReturn &= ", " & Str(Calculations.dblField22)
        strReturn &= ", " & Str(Calculations.dblField22a)
        strReturn &= ", " & Str(Calculations.dblField22b)
        strReturn &= ", " & Str(Calculations.dblField23a)
        strReturn &= ", " & Str(Calculations.dblField23b)
        strReturn &= ", " & Str(Calculations.dblField23c)
        strReturn &= ", " & Str(Calculations.dblDesignHeatLoss)
        strReturn &= ", " & Str(Calculations.dblMaximumOutput)
        strReturn &= ", " & Str(Calculations.dblPSR)
        strReturn &= ", " & Str(Calculations.dblDwellingAFR)
        strReturn &= ", " & Str(Calculations.dblHhp)
        strReturn &= ", " & Str(Calculations.dblRhp)
        strReturn &= ", " & Str(Calculations.dblFmv)
        strReturn &= ", " & Str(Calculations.dblField24a)
        strReturn &= ", " & Str(Calculations.dblField24b)
        strReturn &= ", " & Str(Calculations.dblField24c)
        strReturn &= ", " & Str(Calculations.dblField24d)
        strReturn &= ", " & Str(Calculations.dblField25)
        strReturn &= ", " & Str(Calculations.dblField31)
        strReturn &= ", " & Str(Calculations.dblField33)
        strReturn &= ", " & Str(Calculations.dblField34)
        strReturn &= ", " & Str(Calculations.dblField35)
        strReturn &= ", " & Str(Calculations.dblField36)
        strReturn &= ", " & Str(Calculations.dblField37)
        strReturn &= ", " & Str(Calculations.dblField39)
        strReturn &= ", " & Str(Calculations.dblField40)
        strReturn &= ", " & Calculations.intField41
        strReturn &= ", " & Str(Calculations.dblField42)
        strReturn &= ", " & Str(Calculations.dblField43)
        strReturn &= ", " & Str(Calculations.dblField44)
        strReturn &= ", " & Str(Calculations.dblField45)
        strReturn &= ", " & Str(Calculations.dblField47)
        strReturn &= ", " & Str(Calculations.dblField48)
        strReturn &= ", " & Str(Calculations.dblField49)
        strReturn &= ", " & Str(Calculations.dblField50)
        strReturn &= ", " & Str(Calculations.dblField51)
        strReturn &= ", " & Str(Calculations.dblField52)
        strReturn &= ", " & Str(Calculations.dblField53)
        strReturn &= ", " & Str(Calculations.dblField54)
        strReturn &= ", " & Str(Calculations.dblField55)
        strReturn &= ", " & Str(Calculations.dblField58)
        strReturn &= ", " & Str(Calculations.dblField58Summer)
        strReturn &= ", " & Str(Calculations.dblField64)
        strReturn &= ", " & Str(Calculations.dblField64Winter)
        strReturn &= ", " & Str(Calculations.dblField64Summer)
        strReturn &= ", " & Str(Calculations.dblLightingEnergy)
        strReturn &= ", " & Str(Calculations.dblG1a)
        strReturn &= ", " & Str(Calculations.dblG2a)
        strReturn &= ", " & Str(Calculations.dblG3a)
        strReturn &= ", " & Str(Calculations.dblG4a)
        strReturn &= ", " & Str(Calculations.dblG5a)
        strReturn &= ", " & Str(Calculations.dblG6a)
        strReturn &= ", " & Str(Calculations.dblG7a)
        strReturn &= ", " & Str(Calculations.dblG8a)
        strReturn &= ", " & Str(Calculations.dblG9a)
        strReturn &= ", " & Str(Calculations.dblG10a)
        strReturn &= ", " & Str(Calculations.dblG11a)
        strReturn &= ", " & Str(Calculations.dblG12a)
        strReturn &= ", " & Str(Calculations.dblG13a)
        strReturn &= ", " & Str(Calculations.dblG1b)
        strReturn &= ", " & Str(Calculations.dblG2b)
        strReturn &= ", " & Str(Calculations.dblG3b)
        strReturn &= ", " & Str(Calculations.dblG4b)
        strReturn &= ", " & Str(Calculations.dblG5b)
        strReturn &= ", " & Str(Calculations.dblG6b)
        strReturn &= ", " & Str(Calculations.dblG7b)
        strReturn &= ", " & Str(Calculations.dblG8b)
        strReturn &= ", " & Str(Calculations.dblG9b)
        strReturn &= ", " & Str(Calculations.dblG10b)
        strReturn &= ", " & Str(Calculations.dblG11b)
        strReturn &= ", " & Str(Calculations.dblG12b)
        strReturn &= ", " & Str(Calculations.dblG13b)
        strReturn &= ", " & Str(Calculations.dblH1)
        strReturn &= ", " & Str(Calculations.dblH2)
        strReturn &= ", " & Str(Calculations.dblH3)
        strReturn &= ", " & Str(Calculations.dblH4)
        strReturn &= ", " & Str(Calculations.dblH5)
        strReturn &= ", " & Str(Calculations.dblH6)
        strReturn &= ", " & Str(Calculations.dblH7)
        strReturn &= ", " & Str(Calculations.dblH8)
        strReturn &= ", " & Str(Calculations.dblH9)
        strReturn &= ", " & Str(Calculations.dblH10)
        strReturn &= ", " & Str(Calculations.dblH11)
        strReturn &= ", " & Str(Calculations.dblH12)
        strReturn &= ", " & Str(Calculations.dblH13)
        strReturn &= ", " & Str(Calculations.dblH14)
        strReturn &= ", " & Str(Calculations.dblH15)
        strReturn &= ", " & Str(Calculations.dblH16)
        strReturn &= ", " & Str(Calculations.dblH17)
        strReturn &= ", " & Str(Calculations.dblLightingEB)
        strReturn &= ", " & Str(Calculations.dblLightingC1)
        strReturn &= ", " & Str(Calculations.dblLightingC2)
        strReturn &= ", " & Str(Calculations.dblLightingGL)
        strReturn &= ", " & Str(Calculations.dblLightingEL)
        strReturn &= ", " & Str(Calculations.dblField85)
        strReturn &= ", " & Str(Calculations.dblField91)
        strReturn &= ", " & Str(Calculations.dblField98)
        strReturn &= ", " & Str(Calculations.dblField99)
        strReturn &= ", " & Str(Calculations.dblECaseEWater)
        strReturn &= ", " & Str(Calculations.dblField104)
        strReturn &= ", " & Str(Calculations.dblField105)
        strReturn &= ", " & Str(Calculations.dblField106)
        strReturn &= ", " & Str(Calculations.dblField107)
        strReturn &= ", " & Str(Calculations.dblField108)
        strReturn &= ", " & Str(Calculations.dblField109)
        ' From here on, the values are fuel factor, emissions and primary energy figures, each
        ' passed through Str like the other fractional numbers.
        strReturn &= ", " & Str(Calculations.FuelFactor)
        strReturn &= ", " & Str(Calculations.EmissionsHeating)
        strReturn &= ", " & Str(Calculations.EmissionsLighting)
        strReturn &= ", " & Str(Calculations.dblEmissionsCooling)
        strReturn &= ", " & Str(Calculations.dblPrimaryEnergyCooling)
        strReturn &= ", " & Str(Calculations.dblEmissionsElectricity)
        strReturn &= ", " & Str(Calculations.dblPrimaryEnergyElectricity)
        strReturn &= ", " & Str(Calculations.TERValue)
        strReturn &= ", " & Str(Calculations.TERRating)
        ' The string has no leading or trailing comma, because each field after PropertyCode adds
        ' its own ", " prefix.
        Return strReturn
    End Function

    ''' <summary>
    ''' Builds the assignment list for one section-1 row, the entry at intIndex of aFieldFloorName,
    ''' aField1, aField2 and aField3. intIndex has to be a valid index into every one of those
    ''' arrays, or the array access throws. The string includes PropertyCode as an ordinary
    ''' assignment and has no WHERE part, so choosing which row to change is left to the caller.
    ''' </summary>
    Public Function FormatUpdate_CalculationsBothSection1(ByVal Calculations As SAP2009XMLresults, ByVal intIndex As Integer) As String
        Dim strReturn As String = Nothing
        strReturn &= "PropertyCode = " & Calculations.PropertyCode
        strReturn &= ", FloorName = " & sqlText(Calculations.aFieldFloorName(intIndex))
        strReturn &= ", Field1 = " & Str(Calculations.aField1(intIndex))
        strReturn &= ", Field2 = " & Str(Calculations.aField2(intIndex))
        strReturn &= ", Field3 = " & Str(Calculations.aField3(intIndex))
        Return strReturn
    End Function
    ''' <summary>
    ''' Column names for section 1 in the same order as the values from
    ''' FormatAppend2_CalculationsBothSection1; the two must change together, field by field.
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
    ''' Values for the section-1 row at intIndex: the same fields and wrapping as the update form,
    ''' without names. It is called once per index, so each index of the arrays becomes its own row.
    ''' </summary>
    Public Function FormatAppend2_CalculationsBothSection1(ByVal Calculations As SAP2009XMLresults, ByVal intIndex As Integer) As String
        Dim strReturn As String = Nothing
        strReturn &= Calculations.PropertyCode
        strReturn &= ", " & sqlText(Calculations.aFieldFloorName(intIndex))
        strReturn &= ", " & Str(Calculations.aField1(intIndex))
        strReturn &= ", " & Str(Calculations.aField2(intIndex))
        strReturn &= ", " & Str(Calculations.aField3(intIndex))
        Return strReturn
    End Function

    ''' <summary>
    ''' Same pattern as section 1 for the aField26 arrays, one row per intIndex. SAPFieldNumber and
    ''' ElementName are treated as text through sqlText, and the areas and the U and K values go
    ''' through Str. intIndex must be within the bounds of all nine arrays.
    ''' </summary>
    Public Function FormatUpdate_CalculationsBothSection3(ByVal Calculations As SAP2009XMLresults, ByVal intIndex As Integer) As String
        Dim strReturn As String = Nothing
        strReturn &= "PropertyCode = " & Calculations.PropertyCode
        ' SAPFieldNumber goes through sqlText, so it is handled as text like ElementName rather
        ' than as a number.
        strReturn &= ", SAPFieldNumber = " & sqlText(Calculations.aField26SAPFieldNumber(intIndex))
        strReturn &= ", ElementName = " & sqlText(Calculations.aField26ElementName(intIndex))
        strReturn &= ", AreaGross = " & Str(Calculations.aField26AreaGross(intIndex))
        strReturn &= ", AreaOpenings = " & Str(Calculations.aField26AreaOpenings(intIndex))
        strReturn &= ", AreaNet = " & Str(Calculations.aField26AreaNet(intIndex))
        strReturn &= ", UValue = " & Str(Calculations.aField26UValue(intIndex))
        strReturn &= ", AU = " & Str(Calculations.aField26AU(intIndex))
        strReturn &= ", KValue = " & Str(Calculations.aField26KValue(intIndex))
        strReturn &= ", AK = " & Str(Calculations.aField26AK(intIndex))
        Return strReturn
    End Function
    ''' <summary>
    ''' Column names for section 3, matching FormatAppend2_CalculationsBothSection3 position by
    ''' position; AK is last in both.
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
    ''' Values for the section-3 row at intIndex, in the column order given by
    ''' FormatAppend1_CalculationsBothSection3.
    ''' </summary>
    Public Function FormatAppend2_CalculationsBothSection3(ByVal Calculations As SAP2009XMLresults, ByVal intIndex As Integer) As String
        Dim strReturn As String = Nothing
        strReturn &= Calculations.PropertyCode
        strReturn &= ", " & sqlText(Calculations.aField26SAPFieldNumber(intIndex))
        strReturn &= ", " & sqlText(Calculations.aField26ElementName(intIndex))
        strReturn &= ", " & Str(Calculations.aField26AreaGross(intIndex))
        strReturn &= ", " & Str(Calculations.aField26AreaOpenings(intIndex))
        strReturn &= ", " & Str(Calculations.aField26AreaNet(intIndex))
        strReturn &= ", " & Str(Calculations.aField26UValue(intIndex))
        strReturn &= ", " & Str(Calculations.aField26AU(intIndex))
        strReturn &= ", " & Str(Calculations.aField26KValue(intIndex))
        strReturn &= ", " & Str(Calculations.aField26AK(intIndex))
        Return strReturn
    End Function

    ''' <summary>
    ''' Section 6 takes two indexes: intIndex picks the entry and intMonth the second dimension of
    ''' the two-dimensional arrays. Name, OrientationCode, Factor, Area, G and FF are indexed by
    ''' intIndex only, so every month row of one entry repeats them. Flux, Field74, cFlux and c come
    ''' from (intIndex, intMonth) and so differ from row to row.
    ''' </summary>
    Public Function FormatUpdate_CalculationsBothSection6(ByVal Calculations As SAP2009XMLresults, ByVal intIndex As Integer, ByVal intMonth As Integer) As String
        Dim strReturn As String = Nothing
        strReturn &= "PropertyCode = " & Calculations.PropertyCode
        strReturn &= ", Field74Name = " & sqlText(Calculations.aField74Name(intIndex))
        ' intMonth is the zero-based second array index, while the stored Month is one-based:
        ' intMonth 0 writes "Month = 1" and intMonth 5 writes "Month = 6". The sum is appended
        ' without Str, so it has no leading space.
        strReturn &= ", Month = " & (intMonth + 1)
        ' OrientationCode is appended directly like the whole-number fields, without Str or
        ' sqlText.
        strReturn &= ", Field74OrientationCode = " & Calculations.aField74OrientationCode(intIndex)
        strReturn &= ", Field74Factor = " & Str(Calculations.aField74Factor(intIndex))
        strReturn &= ", Field74Area = " & Str(Calculations.aField74Area(intIndex))
        ' Flux is read at (intIndex, intMonth), so intMonth must be within the second dimension of
        ' this array and of Field74, cFlux and c.
        strReturn &= ", Field74Flux = " & Str(Calculations.aField74Flux(intIndex, intMonth))
        strReturn &= ", Field74G = " & Str(Calculations.aField74G(intIndex))
        strReturn &= ", Field74FF = " & Str(Calculations.aField74FF(intIndex))
        strReturn &= ", Field74 = " & Str(Calculations.aField74(intIndex, intMonth))
        strReturn &= ", Field74cFlux = " & Str(Calculations.aField74cFlux(intIndex, intMonth))
        strReturn &= ", Field74c = " & Str(Calculations.aField74c(intIndex, intMonth))
        Return strReturn
    End Function
    ''' <summary>
    ''' Column names for section 6, with Month third, matching
    ''' FormatAppend2_CalculationsBothSection6 position by position.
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
    ''' Values for one section-6 row, the same fields and order as the update form without names. A
    ''' caller gets one row per entry and month by calling it for each pair of intIndex and
    ''' intMonth.
    ''' </summary>
    Public Function FormatAppend2_CalculationsBothSection6(ByVal Calculations As SAP2009XMLresults, ByVal intIndex As Integer, ByVal intMonth As Integer) As String
        Dim strReturn As String = Nothing
        strReturn &= Calculations.PropertyCode
        strReturn &= ", " & sqlText(Calculations.aField74Name(intIndex))
        ' This uses the same one-based conversion as the update form, so an inserted row and a
        ' later update for the same intMonth store the same Month number.
        strReturn &= ", " & (intMonth + 1)
        strReturn &= ", " & Calculations.aField74OrientationCode(intIndex)
        strReturn &= ", " & Str(Calculations.aField74Factor(intIndex))
        strReturn &= ", " & Str(Calculations.aField74Area(intIndex))
        strReturn &= ", " & Str(Calculations.aField74Flux(intIndex, intMonth))
        strReturn &= ", " & Str(Calculations.aField74G(intIndex))
        strReturn &= ", " & Str(Calculations.aField74FF(intIndex))
        strReturn &= ", " & Str(Calculations.aField74(intIndex, intMonth))
        strReturn &= ", " & Str(Calculations.aField74cFlux(intIndex, intMonth))
        strReturn &= ", " & Str(Calculations.aField74c(intIndex, intMonth))
        Return strReturn
    End Function
End Class
