' Turns one month of a calculation result object into text, under the invariant culture so numbers
' print with a period as the decimal separator. FormatUpdate_CalculationsBothMonthly yields "Name
' = value" pairs joined by commas. FormatAppend1_CalculationsBothMonthly yields the bare column
' names, and FormatAppend2_CalculationsBothMonthly yields the matching values for a given month,
' in the same order. A caller pairing the last two relies on both keeping one order, so any column
' added, removed or moved must be changed in all three methods alike. The month argument is a
' zero-based index, and the text written for Month is that index plus one.
Option Compare Text
Imports System.Data.SqlClient
Imports RdSAP2009_991.FormulaLibrary
Imports NLog
Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    ''' <summary>
    ''' Builds one comma-separated "Name = value" list for the month at index intMonth, reading
    ''' every a-prefixed member of Calculations at that same index. For intMonth = 0 the text begins
    ''' "PropertyCode = &lt;code&gt;, Month = 1, Field22 = ...". Each value is appended as its
    ''' string conversion gives it, with no quoting added here.
    ''' </summary>
    Public Function FormatUpdate_CalculationsBothMonthly(ByVal Calculations As SAP2009XMLresults, ByVal intMonth As Integer) As String

        ' Starting from Nothing works because VB concatenation treats Nothing as an empty string,
        ' so the first append gives "PropertyCode = ..." with no leading separator.
        Dim strFormat As String = Nothing
        ' Numbers turned into text by & follow the thread's current culture, so it is saved here
        ' and swapped for the invariant one; otherwise a culture that uses a comma as the decimal
        ' separator would write values such as "1,5" and break the comma-separated list.
        Dim previousCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
        ' The Try exists only so that the Finally block always puts the caller's culture back,
        ' including when an index or member access throws part way through.
        Try
        strFormat += "PropertyCode = " & Calculations.PropertyCode
        ' Converts the zero-based index to a one-based month number: index 0 is written as 1 and
        ' index 11 as 12.
        strFormat += ", Month = " & CStr(intMonth + 1)
        ' From here on each item starts with ", ", so separators fall only between items and none
        ' trails at the end.
        strFormat += ", Field22 = " & Calculations.aField22(intMonth)
        strFormat += ", Field22a = " & Calculations.aField22a(intMonth)
        strFormat += ", Field22b = " & Calculations.aField22b(intMonth)
        strFormat += ", Field24a = " & Calculations.aField24a(intMonth)
        strFormat += ", Field24b = " & Calculations.aField24b(intMonth)
        strFormat += ", Field24c = " & Calculations.aField24c(intMonth)
        strFormat += ", Field24d = " & Calculations.aField24d(intMonth)
        strFormat += ", Field25 = " & Calculations.aField25(intMonth)
        strFormat += ", Field38 = " & Calculations.aField38(intMonth)
        strFormat += ", Field39 = " & Calculations.aField39(intMonth)
        strFormat += ", Field40 = " & Calculations.aField40(intMonth)
        strFormat += ", Field41 = " & Calculations.aField41(intMonth)
        strFormat += ", Field44 = " & Calculations.aField44(intMonth)
        strFormat += ", Field45 = " & Calculations.aField45(intMonth)
        strFormat += ", Field46 = " & Calculations.aField46(intMonth)
        strFormat += ", Field56 = " & Calculations.aField56(intMonth)
        strFormat += ", Field57 = " & Calculations.aField57(intMonth)
        strFormat += ", Field59 = " & Calculations.aField59(intMonth)
        strFormat += ", Field59Summer = " & Calculations.aField59Summer(intMonth)
        strFormat += ", Field61 = " & Calculations.aField61(intMonth)
        strFormat += ", Field62 = " & Calculations.aField62(intMonth)
        strFormat += ", Field63 = " & Calculations.aField63(intMonth)
        strFormat += ", Field63b = " & Calculations.aField63b(intMonth)
        strFormat += ", Field63c = " & Calculations.aField63c(intMonth)
        strFormat += ", Field64 = " & Calculations.aField64(intMonth)
        strFormat += ", Field64Winter = " & Calculations.aField64Winter(intMonth)
        strFormat += ", Field64Summer = " & Calculations.aField64Summer(intMonth)
        ' The text written is "WWHRSSavings", while the member read is aWWHRSsavings; only the
        ' text decides the name in the output.
        strFormat += ", WWHRSSavings = " & Calculations.aWWHRSsavings(intMonth)
        strFormat += ", FGHRSSavings = " & Calculations.aFGHRSsavings(intMonth)
        strFormat += ", Field65 = " & Calculations.aField65(intMonth)
        strFormat += ", Field66 = " & Calculations.aField66(intMonth)
        strFormat += ", Field67 = " & Calculations.aField67(intMonth)
        strFormat += ", Field68 = " & Calculations.aField68(intMonth)
        strFormat += ", Field69 = " & Calculations.aField69(intMonth)
        strFormat += ", Field70 = " & Calculations.aField70(intMonth)
        strFormat += ", Field71 = " & Calculations.aField71(intMonth)
        strFormat += ", Field72 = " & Calculations.aField72(intMonth)
        strFormat += ", Field73 = " & Calculations.aField73(intMonth)
        ' EL and EA close the block of unsuffixed items; the next block repeats Field66 to
        ' Field73, EL and EA with a "c" suffix in the same order.
        strFormat += ", EL = " & Calculations.aEL(intMonth)
        strFormat += ", EA = " & Calculations.aEA(intMonth)
        strFormat += ", Field66c = " & Calculations.aField66c(intMonth)
        strFormat += ", Field67c = " & Calculations.aField67c(intMonth)
        strFormat += ", Field68c = " & Calculations.aField68c(intMonth)
        strFormat += ", Field69c = " & Calculations.aField69c(intMonth)
        strFormat += ", Field70c = " & Calculations.aField70c(intMonth)
        strFormat += ", Field71c = " & Calculations.aField71c(intMonth)
        strFormat += ", Field72c = " & Calculations.aField72c(intMonth)
        strFormat += ", Field73c = " & Calculations.aField73c(intMonth)
        strFormat += ", ELc = " & Calculations.aELc(intMonth)
        strFormat += ", EAc = " & Calculations.aEAc(intMonth)
        ' Field83c sits straight after Field83 here, rather than in the earlier c-suffixed block,
        ' and the other two methods keep it in the same place.
        strFormat += ", Field83 = " & Calculations.aField83(intMonth)
        strFormat += ", Field83c = " & Calculations.aField83c(intMonth)
        strFormat += ", Field84 = " & Calculations.aField84(intMonth)
        strFormat += ", Field86 = " & Calculations.aField86(intMonth)
        strFormat += ", Field87 = " & Calculations.aField87(intMonth)
        strFormat += ", Field88 = " & Calculations.aField88(intMonth)
        strFormat += ", Field89 = " & Calculations.aField89(intMonth)
        strFormat += ", Field90 = " & Calculations.aField90(intMonth)
        strFormat += ", Field92 = " & Calculations.aField92(intMonth)
        strFormat += ", Field93 = " & Calculations.aField93(intMonth)
        strFormat += ", Field94 = " & Calculations.aField94(intMonth)
        strFormat += ", Field95 = " & Calculations.aField95(intMonth)
        strFormat += ", Field96 = " & Calculations.aField96(intMonth)
        strFormat += ", Field97 = " & Calculations.aField97(intMonth)
        strFormat += ", Field98 = " & Calculations.aField98(intMonth)
        strFormat += ", Field100 = " & Calculations.aField100(intMonth)
        strFormat += ", Field101 = " & Calculations.aField101(intMonth)
        strFormat += ", Field102 = " & Calculations.aField102(intMonth)
        strFormat += ", Field103 = " & Calculations.aField103(intMonth)
        strFormat += ", Field104 = " & Calculations.aField104(intMonth)
        strFormat += ", Field106 = " & Calculations.aField106(intMonth)
        strFormat += ", Field107 = " & Calculations.aField107(intMonth)
        strFormat += ", Field211 = " & Calculations.aField211(intMonth)
        strFormat += ", Field213 = " & Calculations.aField213(intMonth)
        strFormat += ", Field215 = " & Calculations.aField215(intMonth)
        strFormat += ", Field217 = " & Calculations.aField217(intMonth)
        strFormat += ", Field219 = " & Calculations.aField219(intMonth)
        strFormat += ", Field221 = " & Calculations.aField221(intMonth)
        ' The returned string is fully built before the Finally block runs, so every value in it
        ' was converted under the invariant culture.
        Return strFormat
        Finally
            ' Restores the caller's culture on both the normal and the exception path, so the
            ' switch never leaks to later code on the same thread.
            System.Threading.Thread.CurrentThread.CurrentCulture = previousCulture
        End Try

    End Function

    ''' <summary>
    ''' Returns the fixed, comma-separated list of column names that matches the values produced by
    ''' FormatAppend2_CalculationsBothMonthly, position by position. Because it joins only literals,
    ''' the result does not depend on culture, and the method needs no culture switch.
    ''' </summary>
    Public Function FormatAppend1_CalculationsBothMonthly() As String

        ' Starting from Nothing gives an empty prefix, so the list begins "PropertyCode, Month,
        ' Field22" with no leading comma.
        Dim strFormat As String = Nothing
        strFormat += "PropertyCode"
        ' Month appears in second place here, and the value list likewise puts intMonth + 1 in
        ' second place.
        strFormat += ", Month"
        strFormat += ", Field22"
        strFormat += ", Field22a"
        strFormat += ", Field22b"
        strFormat += ", Field24a"
        strFormat += ", Field24b"
        strFormat += ", Field24c"
        strFormat += ", Field24d"
        strFormat += ", Field25"
        strFormat += ", Field38"
        strFormat += ", Field39"
        strFormat += ", Field40"
        strFormat += ", Field41"
        strFormat += ", Field44"
        strFormat += ", Field45"
        strFormat += ", Field46"
        strFormat += ", Field56"
        strFormat += ", Field57"
        strFormat += ", Field59"
        strFormat += ", Field59Summer"
        strFormat += ", Field61"
        strFormat += ", Field62"
        strFormat += ", Field63"
        strFormat += ", Field63b"
        strFormat += ", Field63c"
        strFormat += ", Field64"
        strFormat += ", Field64Winter"
        strFormat += ", Field64Summer"
        strFormat += ", WWHRSSavings"
        strFormat += ", FGHRSSavings"
        strFormat += ", Field65"
        strFormat += ", Field66"
        strFormat += ", Field67"
        strFormat += ", Field68"
        strFormat += ", Field69"
        strFormat += ", Field70"
        strFormat += ", Field71"
        strFormat += ", Field72"
        strFormat += ", Field73"
        ' The names from here to the end must keep the exact order used by
        ' FormatAppend2_CalculationsBothMonthly, or values would be paired with the wrong columns.
        strFormat += ", EL"
        strFormat += ", EA"
        strFormat += ", Field66c"
        strFormat += ", Field67c"
        strFormat += ", Field68c"
        strFormat += ", Field69c"
        strFormat += ", Field70c"
        strFormat += ", Field71c"
        strFormat += ", Field72c"
        strFormat += ", Field73c"
        strFormat += ", ELc"
        strFormat += ", EAc"
        strFormat += ", Field83"
        strFormat += ", Field83c"
        strFormat += ", Field84"
        strFormat += ", Field86"
        strFormat += ", Field87"
        strFormat += ", Field88"
        strFormat += ", Field89"
        strFormat += ", Field90"
        strFormat += ", Field92"
        strFormat += ", Field93"
        strFormat += ", Field94"
        strFormat += ", Field95"
        strFormat += ", Field96"
        strFormat += ", Field97"
        strFormat += ", Field98"
        strFormat += ", Field100"
        strFormat += ", Field101"
        strFormat += ", Field102"
        strFormat += ", Field103"
        strFormat += ", Field104"
        strFormat += ", Field106"
        strFormat += ", Field107"
        strFormat += ", Field211"
        strFormat += ", Field213"
        strFormat += ", Field215"
        strFormat += ", Field217"
        strFormat += ", Field219"
        ' The last name carries no trailing comma, which keeps the list the same length and shape
        ' as the value list.
        strFormat += ", Field221"
        Return strFormat

    End Function


    ''' <summary>
    ''' Produces only the values for month index intMonth, in the column order of
    ''' FormatAppend1_CalculationsBothMonthly, with ", " between them. It shares the culture
    ''' handling of FormatUpdate_CalculationsBothMonthly, because each numeric value is again turned
    ''' into text here.
    ''' </summary>
    Public Function FormatAppend2_CalculationsBothMonthly(ByVal Calculations As SAP2009XMLresults, ByVal intMonth As Integer) As String
        ' Nothing acts as an empty string when concatenated, so the first value is written without
        ' a separator in front of it.
        Dim strFormat As String = Nothing
        Dim previousCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        ' Same save-and-switch as in FormatUpdate_CalculationsBothMonthly; the Finally block below
        ' undoes it.
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
        Try
        ' CStr also converts under the current culture, which at this point is the invariant one.
        strFormat += CStr(Calculations.PropertyCode)
        ' Month value, one-based: for intMonth = 3 this appends ", 4".
        strFormat += ", " & CStr(intMonth + 1)
        ' Every later item appends ", " before its value, so with the first value in place the
        ' list never ends in a separator.
        strFormat += ", " & Calculations.aField22(intMonth)
        strFormat += ", " & Calculations.aField22a(intMonth)
        strFormat += ", " & Calculations.aField22b(intMonth)
        strFormat += ", " & Calculations.aField24a(intMonth)
        strFormat += ", " & Calculations.aField24b(intMonth)
        strFormat += ", " & Calculations.aField24c(intMonth)
        strFormat += ", " & Calculations.aField24d(intMonth)
        strFormat += ", " & Calculations.aField25(intMonth)
        strFormat += ", " & Calculations.aField38(intMonth)
        strFormat += ", " & Calculations.aField39(intMonth)
        strFormat += ", " & Calculations.aField40(intMonth)
        strFormat += ", " & Calculations.aField41(intMonth)
        strFormat += ", " & Calculations.aField44(intMonth)
        strFormat += ", " & Calculations.aField45(intMonth)
        strFormat += ", " & Calculations.aField46(intMonth)
        strFormat += ", " & Calculations.aField56(intMonth)
        strFormat += ", " & Calculations.aField57(intMonth)
        strFormat += ", " & Calculations.aField59(intMonth)
        strFormat += ", " & Calculations.aField59Summer(intMonth)
        strFormat += ", " & Calculations.aField61(intMonth)
        strFormat += ", " & Calculations.aField62(intMonth)
        strFormat += ", " & Calculations.aField63(intMonth)
        strFormat += ", " & Calculations.aField63b(intMonth)
        strFormat += ", " & Calculations.aField63c(intMonth)
        strFormat += ", " & Calculations.aField64(intMonth)
        strFormat += ", " & Calculations.aField64Winter(intMonth)
        strFormat += ", " & Calculations.aField64Summer(intMonth)
        ' Both savings values sit between Field64Summer and Field65, matching their places in the
        ' column list.
        strFormat += ", " & Calculations.aWWHRSsavings(intMonth)
        strFormat += ", " & Calculations.aFGHRSsavings(intMonth)
        strFormat += ", " & Calculations.aField65(intMonth)
        strFormat += ", " & Calculations.aField66(intMonth)
        strFormat += ", " & Calculations.aField67(intMonth)
        strFormat += ", " & Calculations.aField68(intMonth)
        strFormat += ", " & Calculations.aField69(intMonth)
        strFormat += ", " & Calculations.aField70(intMonth)
        strFormat += ", " & Calculations.aField71(intMonth)
        strFormat += ", " & Calculations.aField72(intMonth)
        strFormat += ", " & Calculations.aField73(intMonth)
        strFormat += ", " & Calculations.aEL(intMonth)
        strFormat += ", " & Calculations.aEA(intMonth)
        strFormat += ", " & Calculations.aField66c(intMonth)
        strFormat += ", " & Calculations.aField67c(intMonth)
        strFormat += ", " & Calculations.aField68c(intMonth)
        strFormat += ", " & Calculations.aField69c(intMonth)
        strFormat += ", " & Calculations.aField70c(intMonth)
        strFormat += ", " & Calculations.aField71c(intMonth)
        strFormat += ", " & Calculations.aField72c(intMonth)
        strFormat += ", " & Calculations.aField73c(intMonth)
        strFormat += ", " & Calculations.aELc(intMonth)
        strFormat += ", " & Calculations.aEAc(intMonth)
        ' Field83 and Field83c appear together here, at the same place as in the column list.
        strFormat += ", " & Calculations.aField83(intMonth)
        strFormat += ", " & Calculations.aField83c(intMonth)
        strFormat += ", " & Calculations.aField84(intMonth)
        strFormat += ", " & Calculations.aField86(intMonth)
        strFormat += ", " & Calculations.aField87(intMonth)
        strFormat += ", " & Calculations.aField88(intMonth)
        strFormat += ", " & Calculations.aField89(intMonth)
        strFormat += ", " & Calculations.aField90(intMonth)
        strFormat += ", " & Calculations.aField92(intMonth)
        strFormat += ", " & Calculations.aField93(intMonth)
        strFormat += ", " & Calculations.aField94(intMonth)
        strFormat += ", " & Calculations.aField95(intMonth)
        strFormat += ", " & Calculations.aField96(intMonth)
        strFormat += ", " & Calculations.aField97(intMonth)
        strFormat += ", " & Calculations.aField98(intMonth)
        strFormat += ", " & Calculations.aField100(intMonth)
        strFormat += ", " & Calculations.aField101(intMonth)
        strFormat += ", " & Calculations.aField102(intMonth)
        strFormat += ", " & Calculations.aField103(intMonth)
        strFormat += ", " & Calculations.aField104(intMonth)
        strFormat += ", " & Calculations.aField106(intMonth)
        strFormat += ", " & Calculations.aField107(intMonth)
        ' Field211 to Field221 are the last values; any new value added at the end must also go at
        ' the end of the column list.
        strFormat += ", " & Calculations.aField211(intMonth)
        strFormat += ", " & Calculations.aField213(intMonth)
        strFormat += ", " & Calculations.aField215(intMonth)
        strFormat += ", " & Calculations.aField217(intMonth)
        strFormat += ", " & Calculations.aField219(intMonth)
        strFormat += ", " & Calculations.aField221(intMonth)
        ' The value list is complete before the Finally block restores the culture, so every
        ' number in it uses the invariant format.
        Return strFormat
        Finally
            ' Puts back the caller's culture whether the method returns normally or throws part
            ' way through, for example on a bad index.
            System.Threading.Thread.CurrentThread.CurrentCulture = previousCulture
        End Try
    End Function
End Class
