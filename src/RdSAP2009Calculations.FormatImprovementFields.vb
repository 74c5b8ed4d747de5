Imports System.Data.SqlClient
Imports NLog

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

#Region "Format Ellavel Data"

#Region "Format Improvement Fields"

    ''' <summary>
    ''' Builds a comma-separated "name = value" assignment list for all 33 improvement codes, then
    ''' the Affects and base-calculation fields. Each per-code name is the code joined to the field
    ''' by an underscore, so x = 3 gives B_SAPvalue. There is no PropertyCode entry, unlike the
    ''' names and values methods below.
    ''' </summary>
    Public Function FormatReducedImprovementFields(ByVal IM As SAP2009Calculations.SAP2009Improvements) As String
        Dim Results As String = Nothing

        ' Code
        Dim ItemCodes() As String = New String() {"A", "A2", "A3", "B", "Q", "W", "C", "D", "E", "F", "G", "H", "J",
                                                  "K", "I", "R", "S", "T", "T2", "L", "M", "N", "Y", "O", "P", "X",
                                                  "U", "V", "Q2", "J2", "Z1", "Z2", "Z3"}

        Dim ItemCode As String
        ' The upper bound 32 is fixed at the length of ItemCodes minus one. Adding or removing a
        ' code means changing the array and this bound together, here and in the two methods
        ' below.
        For x As Integer = 0 To 32

            ItemCode = ItemCodes(x)
            ' Per-code members of IM such as SAPvalue are read after SelectedIndex is set, so they
            ' give the values for the code at position x. This assignment must come before the
            ' reads. After the loop, IM is left with SelectedIndex 32.
            IM.SelectedIndex = x

            ' rec_number
            If x = 0 Then
                ' Only the first pair has no leading ", ", so the list never starts with a
                ' separator.
                Results += ItemCode & "_RecNumber = " & IM.RecNumber
            Else
                Results += ", " & ItemCode & "_RecNumber = " & IM.RecNumber
            End If

            Results += ", " & ItemCode & "_SAPvalue = " & Str(IM.SAPvalue)
            Results += ", " & ItemCode & "_EIvalue = " & Str(IM.EIvalue)
            ' Ratings are concatenated directly rather than through Str, the same way the Current,
            ' Potential and Enhanced ratings are written below.
            Results += ", " & ItemCode & "_SAPrating = " & IM.SAPrating
            Results += ", " & ItemCode & "_EIrating = " & IM.EIrating
            Results += ", " & ItemCode & "_SAPband = " & sqlText(IM.SAPband)
            Results += ", " & ItemCode & "_EIband = " & sqlText(IM.EIband)
            Results += ", " & ItemCode & "_CO2emissions = " & Str(IM.CO2emissions)
            Results += ", " & ItemCode & "_EnergyCost = " & Str(IM.EnergyCost)
            ' Indicative cost goes through sqlText and is written quoted, while the other cost and
            ' saving values around it are written as numbers by Str.
            Results += ", " & ItemCode & "_IndicativeCost = " & sqlText(IM.IndicativeCost)
            Results += ", " & ItemCode & "_CO2reduction = " & Str(IM.CO2reduction)
            Results += ", " & ItemCode & "_CostSaving = " & Str(IM.CostSaving)
            Results += ", " & ItemCode & "_SAPchange = " & Str(IM.SAPchange)
            Results += ", " & ItemCode & "_EIchange = " & Str(IM.EIchange)
            ' Concatenating a Boolean directly would write True or False as words, so BooleanToInt
            ' is used instead.
            Results += ", " & ItemCode & "_Selected = " & BooleanToInt(IM.Selected)
            Results += ", " & ItemCode & "_Status = " & sqlText(IM.Status)
            Results += ", " & ItemCode & "_Cancelled = " & sqlText(IM.Cancelled)
            Results += ", " & ItemCode & "_GDFinance = " & sqlText(IM.GDFinance)

        Next

        ' Affects
        Results += ", A_Affects = " & sqlText(IM.A_Affects)
        ' Only seven codes carry an Affects field. Q2 is written between Q and W, which is not its
        ' position in ItemCodes.
        Results += ", A2_Affects = " & sqlText(IM.A2_Affects)
        Results += ", A3_Affects = " & sqlText(IM.A3_Affects)
        Results += ", B_Affects = " & sqlText(IM.B_Affects)
        Results += ", Q_Affects = " & sqlText(IM.Q_Affects)
        Results += ", Q2_Affects = " & sqlText(IM.Q2_Affects)
        Results += ", W_Affects = " & sqlText(IM.W_Affects)

        ' Base Calculations
        Results += ", Current_SAPvalue = " & Str(IM.Current_SAPvalue)
        ' Current, Potential and Enhanced each write the same nine fields in the same order:
        ' value, rating and band for SAP and EI, then CO2, cost and primary energy.
        Results += ", Current_SAPrating = " & IM.Current_SAPrating
        Results += ", Current_SAPband = " & sqlText(IM.Current_SAPband)
        Results += ", Current_EIvalue = " & Str(IM.Current_EIvalue)
        Results += ", Current_EIrating = " & IM.Current_EIrating
        Results += ", Current_EIband = " & sqlText(IM.Current_EIband)
        Results += ", Current_CO2emissions = " & Str(IM.Current_CO2emissions)
        Results += ", Current_EnergyCost = " & Str(IM.Current_EnergyCost)
        Results += ", Current_PrimaryEnergy = " & Str(IM.Current_PrimaryEnergy)

        ' The Potential block has the same shape as the Current block, so the 27 base fields
        ' always come in three runs of nine.
        Results += ", Potential_SAPvalue = " & Str(IM.Potential_SAPvalue)
        Results += ", Potential_SAPrating = " & IM.Potential_SAPrating
        Results += ", Potential_SAPband = " & sqlText(IM.Potential_SAPband)
        Results += ", Potential_EIvalue = " & Str(IM.Potential_EIvalue)
        Results += ", Potential_EIrating = " & IM.Potential_EIrating
        Results += ", Potential_EIband = " & sqlText(IM.Potential_EIband)
        Results += ", Potential_CO2emissions = " & Str(IM.Potential_CO2emissions)
        Results += ", Potential_EnergyCost = " & Str(IM.Potential_EnergyCost)
        Results += ", Potential_PrimaryEnergy = " & Str(IM.Potential_PrimaryEnergy)

        ' The Enhanced block is the last of the three runs of nine.
        Results += ", Enhanced_SAPvalue = " & Str(IM.Enhanced_SAPvalue)
        Results += ", Enhanced_SAPrating = " & IM.Enhanced_SAPrating
        Results += ", Enhanced_SAPband = " & sqlText(IM.Enhanced_SAPband)
        Results += ", Enhanced_EIvalue = " & Str(IM.Enhanced_EIvalue)
        Results += ", Enhanced_EIrating = " & IM.Enhanced_EIrating
        Results += ", Enhanced_EIband = " & sqlText(IM.Enhanced_EIband)
        Results += ", Enhanced_CO2emissions = " & Str(IM.Enhanced_CO2emissions)
        Results += ", Enhanced_EnergyCost = " & Str(IM.Enhanced_EnergyCost)
        Results += ", Enhanced_PrimaryEnergy = " & Str(IM.Enhanced_PrimaryEnergy)

        ' The string holds every field whatever its value, so its length grows with all 33 codes
        ' even when an improvement is unused.
        Return Results

    End Function

    ''' <summary>
    ''' Returns the column list that matches FormatReducedImprovementFieldValues position by
    ''' position. That gives 1 + 33 × 18 + 7 + 27 = 629 names. Any change to the order here must be
    ''' made in the values method too, or values land in the wrong columns.
    ''' </summary>
    Public Function FormatReducedImprovementFieldNames() As String
        Dim Results As String = Nothing

        ' Code
        Dim ItemCodes() As String = New String() {"A", "A2", "A3", "B", "Q", "W", "C", "D", "E", "F", "G", "H", "J",
                                                  "K", "I", "R", "S", "T", "T2", "L", "M", "N", "Y", "O", "P", "X",
                                                  "U", "V", "Q2", "J2", "Z1", "Z2", "Z3"}

        Dim ItemCode As String

        ' property code
        Results += "PropertyCode"

        ' No SelectedIndex is set in this loop because only names are produced and nothing is read
        ' from IM.
        For x As Integer = 0 To 32

            ItemCode = ItemCodes(x)

            ' Each code contributes 18 names, in the same order as the 18 appends in both other
            ' loops.
            Results += ", " & ItemCode & "_RecNumber"

            Results += ", " & ItemCode & "_SAPvalue"
            Results += ", " & ItemCode & "_EIvalue"
            Results += ", " & ItemCode & "_SAPrating"
            Results += ", " & ItemCode & "_EIrating"
            Results += ", " & ItemCode & "_SAPband"
            Results += ", " & ItemCode & "_EIband"
            Results += ", " & ItemCode & "_CO2emissions"
            Results += ", " & ItemCode & "_EnergyCost"
            Results += ", " & ItemCode & "_IndicativeCost"
            Results += ", " & ItemCode & "_CO2reduction"
            Results += ", " & ItemCode & "_CostSaving"
            Results += ", " & ItemCode & "_SAPchange"
            Results += ", " & ItemCode & "_EIchange"
            Results += ", " & ItemCode & "_Selected"
            Results += ", " & ItemCode & "_Status"
            Results += ", " & ItemCode & "_Cancelled"
            Results += ", " & ItemCode & "_GDFinance"

        Next

        ' Affects
        Results += ", A_Affects"
        Results += ", A2_Affects"
        Results += ", A3_Affects"
        Results += ", B_Affects"
        Results += ", Q_Affects"
        Results += ", Q2_Affects"
        Results += ", W_Affects"

        ' Base Calculations
        Results += ", Current_SAPvalue"
        Results += ", Current_SAPrating"
        Results += ", Current_SAPband"
        Results += ", Current_EIvalue"
        Results += ", Current_EIrating"
        Results += ", Current_EIband"
        Results += ", Current_CO2emissions"
        Results += ", Current_EnergyCost"
        Results += ", Current_PrimaryEnergy"

        Results += ", Potential_SAPvalue"
        Results += ", Potential_SAPrating"
        Results += ", Potential_SAPband"
        Results += ", Potential_EIvalue"
        Results += ", Potential_EIrating"
        Results += ", Potential_EIband"
        Results += ", Potential_CO2emissions"
        Results += ", Potential_EnergyCost"
        Results += ", Potential_PrimaryEnergy"

        Results += ", Enhanced_SAPvalue"
        Results += ", Enhanced_SAPrating"
        Results += ", Enhanced_SAPband"
        Results += ", Enhanced_EIvalue"
        Results += ", Enhanced_EIrating"
        Results += ", Enhanced_EIband"
        Results += ", Enhanced_CO2emissions"
        Results += ", Enhanced_EnergyCost"
        Results += ", Enhanced_PrimaryEnergy"

        ' The list has no trailing separator and no brackets; any wrapping is up to the caller.
        Return Results

    End Function

    ''' <summary>
    ''' Produces the values line that pairs with FormatReducedImprovementFieldNames, with
    ''' PropertyCode first and then the same 629 positions. The formatting of each value matches
    ''' FormatReducedImprovementFields: Str for fractional numbers, sqlText for text and
    ''' BooleanToInt for flags.
    ''' </summary>
    Public Function FormatReducedImprovementFieldValues(ByVal IM As SAP2009Calculations.SAP2009Improvements) As String
        Dim Results As String = Nothing

        ' Code
        Dim ItemCodes() As String = New String() {"A", "A2", "A3", "B", "Q", "W", "C", "D", "E", "F", "G", "H", "J",
                                                  "K", "I", "R", "S", "T", "T2", "L", "M", "N", "Y", "O", "P", "X",
                                                  "U", "V", "Q2", "J2", "Z1", "Z2", "Z3"}

        Dim ItemCode As String

        ' property code
        Results &= IM.PropertyCode

        For x As Integer = 0 To 32

            ItemCode = ItemCodes(x)
            ' SelectedIndex has to be set before the per-code reads, as in
            ' FormatReducedImprovementFields. When the loop ends, IM has SelectedIndex 32.
            IM.SelectedIndex = x

            ' Every value here carries its leading ", ", because the property code already
            ' occupies the first position.
            Results += ", " & IM.RecNumber
            Results += ", " & Str(IM.SAPvalue)
            Results += ", " & Str(IM.EIvalue)
            Results += ", " & IM.SAPrating
            Results += ", " & IM.EIrating
            Results += ", " & sqlText(IM.SAPband)
            Results += ", " & sqlText(IM.EIband)
            Results += ", " & Str(IM.CO2emissions)
            Results += ", " & Str(IM.EnergyCost)
            Results += ", " & sqlText(IM.IndicativeCost)
            Results += ", " & Str(IM.CO2reduction)
            Results += ", " & Str(IM.CostSaving)
            Results += ", " & Str(IM.SAPchange)
            Results += ", " & Str(IM.EIchange)
            ' Flags become numbers through BooleanToInt, matching the _Selected column.
            Results += ", " & BooleanToInt(IM.Selected)
            Results += ", " & sqlText(IM.Status)
            Results += ", " & sqlText(IM.Cancelled)
            Results += ", " & sqlText(IM.GDFinance)

        Next

        ' Affects
        Results += ", " & sqlText(IM.A_Affects)
        Results += ", " & sqlText(IM.A2_Affects)
        Results += ", " & sqlText(IM.A3_Affects)
        Results += ", " & sqlText(IM.B_Affects)
        Results += ", " & sqlText(IM.Q_Affects)
        Results += ", " & sqlText(IM.Q2_Affects)
        Results += ", " & sqlText(IM.W_Affects)

        ' Base Calculations
        Results += ", " & Str(IM.Current_SAPvalue)
        Results += ", " & IM.Current_SAPrating
        Results += ", " & sqlText(IM.Current_SAPband)
        Results += ", " & Str(IM.Current_EIvalue)
        Results += ", " & IM.Current_EIrating
        Results += ", " & sqlText(IM.Current_EIband)
        Results += ", " & Str(IM.Current_CO2emissions)
        Results += ", " & Str(IM.Current_EnergyCost)
        Results += ", " & Str(IM.Current_PrimaryEnergy)

        ' The Potential run repeats the nine-value shape of the Current run.
        Results += ", " & Str(IM.Potential_SAPvalue)
        Results += ", " & IM.Potential_SAPrating
        Results += ", " & sqlText(IM.Potential_SAPband)
        Results += ", " & Str(IM.Potential_EIvalue)
        Results += ", " & IM.Potential_EIrating
        Results += ", " & sqlText(IM.Potential_EIband)
        Results += ", " & Str(IM.Potential_CO2emissions)
        Results += ", " & Str(IM.Potential_EnergyCost)
        Results += ", " & Str(IM.Potential_PrimaryEnergy)

        ' The Enhanced run is the last of the three runs of nine.
        Results += ", " & Str(IM.Enhanced_SAPvalue)
        Results += ", " & IM.Enhanced_SAPrating
        Results += ", " & sqlText(IM.Enhanced_SAPband)
        Results += ", " & Str(IM.Enhanced_EIvalue)
        Results += ", " & IM.Enhanced_EIrating
        Results += ", " & sqlText(IM.Enhanced_EIband)
        Results += ", " & Str(IM.Enhanced_CO2emissions)
        Results += ", " & Str(IM.Enhanced_EnergyCost)
        Results += ", " & Str(IM.Enhanced_PrimaryEnergy)

        ' The result has exactly one value per name returned by
        ' FormatReducedImprovementFieldNames, as long as both methods keep the same order.
        Return Results

    End Function

#End Region

#End Region

End Class
