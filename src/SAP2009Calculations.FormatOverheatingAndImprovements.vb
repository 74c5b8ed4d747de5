' Turns SAP 2009 overheating results and improvement figures into fragments of SQL text. Monthly
' and glazing rows each have three builders: an Update routine giving "Column = value" pairs, an
' Append1 routine giving the bare column list, and an Append2 routine giving the values in that
' same order. Improvements follow the same pattern, and the overall overheating row has only a
' value builder. Because Append1 and Append2 are matched by position, they must always be changed
' together. Monthly and glazing builders format one row for the array index they are given, and a
' serialisable project record with an address helper sits alongside.
Option Compare Text

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "SAP Calculation Format Routines"

    ''' <summary>
    ''' Builds a positional value list for one overall overheating row. The values carry no column
    ''' names, so their order must match the column list of the insert that uses them. Text goes
    ''' through sqlText, whole numbers are written bare with CStr and fractional ones with Str; keep
    ''' that split when adding a field.
    ''' </summary>
    Public Function FormatAppend2_CalculationsOverheating(ByVal Calculations As SAP2009XMLresults) As String
        ' S starts as Nothing, and VB concatenation treats Nothing as an empty string, so the
        ' first += yields just the property code with no leading comma; every builder below relies
        ' on this.
        Dim S As String = Nothing

        S += CStr(Calculations.PropertyCode)
        ' Str always writes a period as the decimal point and puts a leading space before
        ' non-negative numbers, so 2.5 becomes " 2.5" and -2.5 becomes "-2.5"; the space simply
        ' lands after the comma separator.
        S += ", " & Str(Calculations.ITRating)
        S += ", " & sqlText(Calculations.ITBand)
        S += ", " & Str(Calculations.dblACH)
        S += ", " & Str(Calculations.dblP1)
        S += ", " & Str(Calculations.dblP2)
        S += ", " & Str(Calculations.dblZ1)
        S += ", " & Str(Calculations.dblZ2)
        S += ", " & Str(Calculations.dblZBlinds)
        S += ", " & Str(Calculations.dblZBlindsR)
        S += ", " & Str(Calculations.dblTMass)

        Return S
    End Function

    ''' <summary>
    ''' Builds the assignment list for one monthly overheating row from slot intMonth of each
    ''' monthly array. The key-like columns PropertyCode and Month appear among the pairs alongside
    ''' the data columns.
    ''' </summary>
    Public Function FormatUpdate_CalculationsOverheatingMonthly(ByVal Calculations As SAP2009XMLresults, ByVal intMonth As Integer) As String

        Dim S As String = Nothing

        S += "PropertyCode = " & CStr(Calculations.PropertyCode)
        ' The array slot is not stored as is but offset by six, so intMonth 0 is written as Month
        ' 6 and intMonth 3 as Month 9. Anything reading these rows back into the arrays must
        ' subtract six.
        S += ", Month = " & CStr(intMonth + 6)
        S += ", ITBand = " & sqlText(Calculations.aITBand(intMonth))
        S += ", P3 = " & Str(Calculations.aP3(intMonth))
        S += ", P4 = " & Str(Calculations.aP4(intMonth))
        S += ", P5 = " & Str(Calculations.aP5(intMonth))
        S += ", P6 = " & Str(Calculations.aP6(intMonth))
        S += ", TESummer = " & Str(Calculations.aTESummer(intMonth))
        S += ", P7 = " & Str(Calculations.aP7(intMonth))

        Return S
    End Function

    ''' <summary>
    ''' Lists the nine monthly columns in the exact order
    ''' FormatAppend2_CalculationsOverheatingMonthly emits its values; adding, removing or
    ''' reordering a column here without doing the same there shifts every later value into the
    ''' wrong column.
    ''' </summary>
    Public Function FormatAppend1_CalculationsOverheatingMonthly() As String

        Dim S As String = Nothing

        S += "PropertyCode"
        S += ", Month"
        S += ", ITBand"
        S += ", P3"
        S += ", P4"
        S += ", P5"
        S += ", P6"
        S += ", TESummer"
        S += ", P7"

        Return S
    End Function

    ''' <summary>
    ''' Positional counterpart of the monthly column list; the same intMonth selects the entry from
    ''' every monthly array, so all of them must have a slot at that index.
    ''' </summary>
    Public Function FormatAppend2_CalculationsOverheatingMonthly(ByVal Calculations As SAP2009XMLresults, ByVal intMonth As Integer) As String

        Dim S As String = Nothing

        S += CStr(Calculations.PropertyCode)
        ' Uses the same plus-six offset as the update builder, so inserts and updates store
        ' identical Month numbers for the same array slot.
        S += ", " & CStr(intMonth + 6)
        S += ", " & sqlText(Calculations.aITBand(intMonth))
        S += ", " & Str(Calculations.aP3(intMonth))
        S += ", " & Str(Calculations.aP4(intMonth))
        S += ", " & Str(Calculations.aP5(intMonth))
        S += ", " & Str(Calculations.aP6(intMonth))
        S += ", " & Str(Calculations.aTESummer(intMonth))
        S += ", " & Str(Calculations.aP7(intMonth))

        Return S
    End Function

    ''' <summary>
    ''' Builds the assignment list for one glazed opening, taking slot intIndex from each
    ''' per-opening array. The opening's name is quoted through sqlText, and the six factors are
    ''' written with Str.
    ''' </summary>
    Public Function FormatUpdate_CalculationsOverheatingGlazing(ByVal Calculations As SAP2009XMLresults, ByVal intIndex As Integer) As String

        Dim S As String = Nothing

        S += "PropertyCode = " & CStr(Calculations.PropertyCode)
        S += ", Name = " & sqlText(Calculations.aOpeningName(intIndex))
        S += ", ZOverhangs = " & Str(Calculations.aZOverhangs(intIndex))
        S += ", ZSummer = " & Str(Calculations.aZSummer(intIndex))
        S += ", GSummerSolar = " & Str(Calculations.aGSummerSolar(intIndex))
        S += ", SF = " & Str(Calculations.aSF(intIndex))
        S += ", G = " & Str(Calculations.aG(intIndex))
        S += ", FF = " & Str(Calculations.aFF(intIndex))

        Return S
    End Function

    ''' <summary>
    ''' Lists the eight glazing columns in the order FormatAppend2_CalculationsOverheatingGlazing
    ''' writes its values; keep the two in step.
    ''' </summary>
    Public Function FormatAppend1_CalculationsOverheatingGlazing() As String

        Dim S As String = Nothing

        S += "PropertyCode"
        S += ", Name"
        S += ", ZOverhangs"
        S += ", ZSummer"
        S += ", GSummerSolar"
        S += ", SF"
        S += ", G"
        S += ", FF"

        Return S
    End Function

    ''' <summary>
    ''' Positional values for one opening, matching the glazing column list entry for entry;
    ''' intIndex must be valid for every per-opening array read here.
    ''' </summary>
    Public Function FormatAppend2_CalculationsOverheatingGlazing(ByVal Calculations As SAP2009XMLresults, ByVal intIndex As Integer) As String

        Dim S As String = Nothing

        S += CStr(Calculations.PropertyCode)
        S += ", " & sqlText(Calculations.aOpeningName(intIndex))
        S += ", " & Str(Calculations.aZOverhangs(intIndex))
        S += ", " & Str(Calculations.aZSummer(intIndex))
        S += ", " & Str(Calculations.aGSummerSolar(intIndex))
        S += ", " & Str(Calculations.aSF(intIndex))
        S += ", " & Str(Calculations.aG(intIndex))
        S += ", " & Str(Calculations.aFF(intIndex))

        Return S
    End Function

#End Region


#Region "Improvement/Upgrade Formatting"
    ''' <summary>
    ''' Marked serialisable so instances can pass through .NET serialisation; every field, including
    ''' the two Object-typed dates, must hold serialisable values for that to succeed.
    ''' </summary>
    <Serializable()> _
    Structure SAP2009Project
        Public UserID As Long
        Public PropertyCode As Long
        Public UPRN As String
        Public Address1 As String
        Public Address2 As String
        Public Address3 As String
        Public Town As String
        Public County As String
        Public PostCode As String
        Public SurveyDate As Object
        Public CertificateDate As Object
        Public Comments As String
        Public ReportSent As Boolean
        Public ReplaceReport As Boolean
        Public SaveAsUPRN As String
        Public HAName As String
        Public HAUPRN As String

        ''' <summary>
        ''' Joins the non-empty address parts with CRLF, skipping Nothing and empty strings so no
        ''' blank lines appear. If every part is empty, the result is an empty string.
        ''' </summary>
        Public ReadOnly Property FullAddress() As String
            Get
                Dim AddressText As String = ""
                If Not String.IsNullOrEmpty(Me.Address1) Then AddressText &= Me.Address1 & vbCrLf
                If Not String.IsNullOrEmpty(Me.Address2) Then AddressText &= Me.Address2 & vbCrLf
                If Not String.IsNullOrEmpty(Me.Address3) Then AddressText &= Me.Address3 & vbCrLf
                ' County is placed before Town here, so a reordering of the printed address must
                ' be done in these lines.
                If Not String.IsNullOrEmpty(Me.County) Then AddressText &= Me.County & vbCrLf
                If Not String.IsNullOrEmpty(Me.Town) Then AddressText &= Me.Town & vbCrLf
                ' PostCode gets no line break after it. If PostCode is empty but an earlier part
                ' is set, the text ends with that part's trailing CRLF; for example, Address1 and
                ' Town alone give two lines followed by a final CRLF.
                If Not String.IsNullOrEmpty(Me.PostCode) Then AddressText &= Me.PostCode
                Return AddressText
            End Get
        End Property

    End Structure

    ''' <summary>
    ''' Builds the assignment list for an improvement row: four lettered blocks (E, N, U, V) of
    ''' twelve fields each, then Current, Potential and Enhanced blocks of six. Unlike the names and
    ''' values pair, it does not include PropertyCode.
    ''' </summary>
    Public Function FormatImprovementFields(ByVal IM As SAP2009Improvements) As String
        Dim S As String = Nothing

        S += "E_RecNumber = " & CStr(IM.E_RecNumber)
        S += ", E_SAPvalue = " & Str(IM.E_SAPvalue)
        S += ", E_EIvalue = " & Str(IM.E_EIvalue)
        S += ", E_SAPrating = " & CStr(IM.E_SAPrating)
        S += ", E_EIrating = " & CStr(IM.E_EIrating)
        S += ", E_SAPband = " & sqlText(IM.E_SAPband)
        S += ", E_EIband = " & sqlText(IM.E_EIband)
        ' IndicativeCost is quoted as text through sqlText, while CostSaving on the next line is
        ' written bare with CStr. CStr follows the current culture, so it suits whole numbers
        ' only; a fractional field belongs with Str.
        S += ", E_IndicativeCost = " & sqlText(IM.E_IndicativeCost)
        S += ", E_CostSaving = " & CStr(IM.E_CostSaving)
        S += ", E_SAPchange = " & Str(IM.E_SAPchange)
        S += ", E_EIchange = " & Str(IM.E_EIchange)
        S += ", E_Status = " & sqlText(IM.E_Status)

        S += ", N_RecNumber = " & CStr(IM.N_RecNumber)
        S += ", N_SAPvalue = " & Str(IM.N_SAPvalue)
        S += ", N_EIvalue = " & Str(IM.N_EIvalue)
        S += ", N_SAPrating = " & CStr(IM.N_SAPrating)
        S += ", N_EIrating = " & CStr(IM.N_EIrating)
        S += ", N_SAPband = " & sqlText(IM.N_SAPband)
        S += ", N_EIband = " & sqlText(IM.N_EIband)
        S += ", N_IndicativeCost = " & sqlText(IM.N_IndicativeCost)
        S += ", N_CostSaving = " & CStr(IM.N_CostSaving)
        S += ", N_SAPchange = " & Str(IM.N_SAPchange)
        S += ", N_EIchange = " & Str(IM.N_EIchange)
        S += ", N_Status = " & sqlText(IM.N_Status)

        S += ", U_RecNumber = " & CStr(IM.U_RecNumber)
        S += ", U_SAPvalue = " & Str(IM.U_SAPvalue)
        S += ", U_EIvalue = " & Str(IM.U_EIvalue)
        S += ", U_SAPrating = " & CStr(IM.U_SAPrating)
        S += ", U_EIrating = " & CStr(IM.U_EIrating)
        S += ", U_SAPband = " & sqlText(IM.U_SAPband)
        S += ", U_EIband = " & sqlText(IM.U_EIband)
        S += ", U_IndicativeCost = " & sqlText(IM.U_IndicativeCost)
        S += ", U_CostSaving = " & CStr(IM.U_CostSaving)
        S += ", U_SAPchange = " & Str(IM.U_SAPchange)
        S += ", U_EIchange = " & Str(IM.U_EIchange)
        S += ", U_Status = " & sqlText(IM.U_Status)

        S += ", V_RecNumber = " & CStr(IM.V_RecNumber)
        S += ", V_SAPvalue = " & Str(IM.V_SAPvalue)
        S += ", V_EIvalue = " & Str(IM.V_EIvalue)
        S += ", V_SAPrating = " & CStr(IM.V_SAPrating)
        S += ", V_EIrating = " & CStr(IM.V_EIrating)
        S += ", V_SAPband = " & sqlText(IM.V_SAPband)
        S += ", V_EIband = " & sqlText(IM.V_EIband)
        S += ", V_IndicativeCost = " & sqlText(IM.V_IndicativeCost)
        S += ", V_CostSaving = " & CStr(IM.V_CostSaving)
        S += ", V_SAPchange = " & Str(IM.V_SAPchange)
        S += ", V_EIchange = " & Str(IM.V_EIchange)
        S += ", V_Status = " & sqlText(IM.V_Status)

        ' In the summary blocks the order is value, rating, band for SAP and then for EI, unlike
        ' the lettered blocks, which group values, then ratings, then bands. The names and values
        ' lists follow this same order.
        S += ", Current_SAPvalue = " & Str(IM.Current_SAPvalue)
        S += ", Current_SAPrating = " & CStr(IM.Current_SAPrating)
        S += ", Current_SAPband = " & sqlText(IM.Current_SAPband)
        S += ", Current_EIvalue = " & Str(IM.Current_EIvalue)
        S += ", Current_EIrating = " & CStr(IM.Current_EIrating)
        S += ", Current_EIband = " & sqlText(IM.Current_EIband)
        S += ", Potential_SAPvalue = " & Str(IM.Potential_SAPvalue)
        S += ", Potential_SAPrating = " & CStr(IM.Potential_SAPrating)
        S += ", Potential_SAPband = " & sqlText(IM.Potential_SAPband)
        S += ", Potential_EIvalue = " & Str(IM.Potential_EIvalue)
        S += ", Potential_EIrating = " & CStr(IM.Potential_EIrating)
        S += ", Potential_EIband = " & sqlText(IM.Potential_EIband)
        S += ", Enhanced_SAPvalue = " & Str(IM.Enhanced_SAPvalue)
        S += ", Enhanced_SAPrating = " & CStr(IM.Enhanced_SAPrating)
        S += ", Enhanced_SAPband = " & sqlText(IM.Enhanced_SAPband)
        S += ", Enhanced_EIvalue = " & Str(IM.Enhanced_EIvalue)
        S += ", Enhanced_EIrating = " & CStr(IM.Enhanced_EIrating)
        S += ", Enhanced_EIband = " & sqlText(IM.Enhanced_EIband)

        Return S
    End Function

    ''' <summary>
    ''' Returns the improvement column list: PropertyCode first, then the four lettered blocks and
    ''' the three summary blocks, 67 names in all. FormatImprovementFieldValues must emit its 67
    ''' values in exactly this order.
    ''' </summary>
    Public Function FormatImprovementFieldNames() As String
        Dim S As String = Nothing

        S += "PropertyCode"
        S += ", E_RecNumber"
        S += ", E_SAPvalue"
        S += ", E_EIvalue"
        S += ", E_SAPrating"
        S += ", E_EIrating"
        S += ", E_SAPband"
        S += ", E_EIband"
        S += ", E_IndicativeCost"
        S += ", E_CostSaving"
        S += ", E_SAPchange"
        S += ", E_EIchange"
        S += ", E_Status"
        S += ", N_RecNumber"
        S += ", N_SAPvalue"
        S += ", N_EIvalue"
        S += ", N_SAPrating"
        S += ", N_EIrating"
        S += ", N_SAPband"
        S += ", N_EIband"
        S += ", N_IndicativeCost"
        S += ", N_CostSaving"
        S += ", N_SAPchange"
        S += ", N_EIchange"
        S += ", N_Status"
        S += ", U_RecNumber"
        S += ", U_SAPvalue"
        S += ", U_EIvalue"
        S += ", U_SAPrating"
        S += ", U_EIrating"
        S += ", U_SAPband"
        S += ", U_EIband"
        S += ", U_IndicativeCost"
        S += ", U_CostSaving"
        S += ", U_SAPchange"
        S += ", U_EIchange"
        S += ", U_Status"
        S += ", V_RecNumber"
        S += ", V_SAPvalue"
        S += ", V_EIvalue"
        S += ", V_SAPrating"
        S += ", V_EIrating"
        S += ", V_SAPband"
        S += ", V_EIband"
        S += ", V_IndicativeCost"
        S += ", V_CostSaving"
        S += ", V_SAPchange"
        S += ", V_EIchange"
        S += ", V_Status"
        S += ", Current_SAPvalue"
        S += ", Current_SAPrating"
        S += ", Current_SAPband"
        S += ", Current_EIvalue"
        S += ", Current_EIrating"
        S += ", Current_EIband"
        S += ", Potential_SAPvalue"
        S += ", Potential_SAPrating"
        S += ", Potential_SAPband"
        S += ", Potential_EIvalue"
        S += ", Potential_EIrating"
        S += ", Potential_EIband"
        S += ", Enhanced_SAPvalue"
        S += ", Enhanced_SAPrating"
        S += ", Enhanced_SAPband"
        S += ", Enhanced_EIvalue"
        S += ", Enhanced_EIrating"
        S += ", Enhanced_EIband"

        Return S
    End Function

    ''' <summary>
    ''' Positional counterpart of FormatImprovementFieldNames; each line lines up with the name at
    ''' the same position, so a field added to one list must be added at the same place in the other
    ''' and in FormatImprovementFields.
    ''' </summary>
    Public Function FormatImprovementFieldValues(ByVal IM As SAP2009Improvements) As String
        Dim S As String = Nothing

        ' PropertyCode leads the value list here, matching the first name in
        ' FormatImprovementFieldNames, although the assignment builder leaves it out.
        S += CStr(IM.PropertyCode)
        S += ", " & CStr(IM.E_RecNumber)
        S += ", " & Str(IM.E_SAPvalue)
        S += ", " & Str(IM.E_EIvalue)
        S += ", " & CStr(IM.E_SAPrating)
        S += ", " & CStr(IM.E_EIrating)
        S += ", " & sqlText(IM.E_SAPband)
        S += ", " & sqlText(IM.E_EIband)
        S += ", " & sqlText(IM.E_IndicativeCost)
        S += ", " & CStr(IM.E_CostSaving)
        S += ", " & Str(IM.E_SAPchange)
        S += ", " & Str(IM.E_EIchange)
        S += ", " & sqlText(IM.E_Status)

        S += ", " & CStr(IM.N_RecNumber)
        S += ", " & Str(IM.N_SAPvalue)
        S += ", " & Str(IM.N_EIvalue)
        S += ", " & CStr(IM.N_SAPrating)
        S += ", " & CStr(IM.N_EIrating)
        S += ", " & sqlText(IM.N_SAPband)
        S += ", " & sqlText(IM.N_EIband)
        S += ", " & sqlText(IM.N_IndicativeCost)
        S += ", " & CStr(IM.N_CostSaving)
        S += ", " & Str(IM.N_SAPchange)
        S += ", " & Str(IM.N_EIchange)
        S += ", " & sqlText(IM.N_Status)

        S += ", " & CStr(IM.U_RecNumber)
        S += ", " & Str(IM.U_SAPvalue)
        S += ", " & Str(IM.U_EIvalue)
        S += ", " & CStr(IM.U_SAPrating)
        S += ", " & CStr(IM.U_EIrating)
        S += ", " & sqlText(IM.U_SAPband)
        S += ", " & sqlText(IM.U_EIband)
        S += ", " & sqlText(IM.U_IndicativeCost)
        S += ", " & CStr(IM.U_CostSaving)
        S += ", " & Str(IM.U_SAPchange)
        S += ", " & Str(IM.U_EIchange)
        S += ", " & sqlText(IM.U_Status)

        S += ", " & CStr(IM.V_RecNumber)
        S += ", " & Str(IM.V_SAPvalue)
        S += ", " & Str(IM.V_EIvalue)
        S += ", " & CStr(IM.V_SAPrating)
        S += ", " & CStr(IM.V_EIrating)
        S += ", " & sqlText(IM.V_SAPband)
        S += ", " & sqlText(IM.V_EIband)
        S += ", " & sqlText(IM.V_IndicativeCost)
        S += ", " & CStr(IM.V_CostSaving)
        S += ", " & Str(IM.V_SAPchange)
        S += ", " & Str(IM.V_EIchange)
        S += ", " & sqlText(IM.V_Status)

        ' The summary values follow the same value, rating, band sequence as the names list, for
        ' SAP first and then EI.
        S += ", " & Str(IM.Current_SAPvalue)
        S += ", " & CStr(IM.Current_SAPrating)
        S += ", " & sqlText(IM.Current_SAPband)
        S += ", " & Str(IM.Current_EIvalue)
        S += ", " & CStr(IM.Current_EIrating)
        S += ", " & sqlText(IM.Current_EIband)

        S += ", " & Str(IM.Potential_SAPvalue)
        S += ", " & CStr(IM.Potential_SAPrating)
        S += ", " & sqlText(IM.Potential_SAPband)
        S += ", " & Str(IM.Potential_EIvalue)
        S += ", " & CStr(IM.Potential_EIrating)
        S += ", " & sqlText(IM.Potential_EIband)

        S += ", " & Str(IM.Enhanced_SAPvalue)
        S += ", " & CStr(IM.Enhanced_SAPrating)
        S += ", " & sqlText(IM.Enhanced_SAPband)
        S += ", " & Str(IM.Enhanced_EIvalue)
        S += ", " & CStr(IM.Enhanced_EIrating)
        S += ", " & sqlText(IM.Enhanced_EIband)

        Return S
    End Function

#End Region

End Class
