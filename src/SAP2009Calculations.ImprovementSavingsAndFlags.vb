Imports System.Data.SqlClient
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports System.Math
Imports Aspose.Pdf.Kit
Imports Aspose.Pdf


Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface
    Partial Public Structure SAP2009Improvements

        ''' <summary>
        ''' This returns the CO2reduction of the group at SelectedIndex. An index outside 0 to 32
        ''' gives 0, which looks the same as a group whose value was never assigned, because Double
        ''' fields also start at 0.
        ''' </summary>
        Public ReadOnly Property CO2reduction() As Double
            Get
                Dim value As Double = 0
                ' The Select Case below has no Case Else, so this starting value is what the
                ' property returns whenever SelectedIndex matches none of the listed cases.
                ' Keeping it at 0 is what produces the out-of-range result.
                Select Case SelectedIndex
                    ' SelectedIndex is read once, when the Select Case is entered. This case table
                    ' is the only link between an index and a lettered group. The same table is
                    ' repeated in every property of this structure, so one index names the same
                    ' group whichever property is read.
                    Case 0 : value = A_CO2reduction
                    ' Indices 0 to 2 take the A, A2 and A3 fields in that order. For example,
                    ' SelectedIndex 1 returns A2_CO2reduction, not a field for the second letter.
                    Case 1 : value = A2_CO2reduction
                    Case 2 : value = A3_CO2reduction

                    Case 3 : value = B_CO2reduction
                    ' The order is not alphabetical. Index 3 is B, then 4 is Q and 5 is W, and C
                    ' only appears at 6. An index worked out from letter position would therefore
                    ' pick the wrong group.
                    Case 4 : value = Q_CO2reduction
                    Case 5 : value = W_CO2reduction

                    Case 6 : value = C_CO2reduction
                    Case 7 : value = D_CO2reduction

                    Case 8 : value = E_CO2reduction
                    Case 9 : value = F_CO2reduction

                    Case 10 : value = G_CO2reduction
                    Case 11 : value = H_CO2reduction

                    Case 12 : value = J_CO2reduction
                    Case 13 : value = K_CO2reduction
                    Case 14 : value = I_CO2reduction

                    Case 15 : value = R_CO2reduction
                    Case 16 : value = S_CO2reduction
                    Case 17 : value = T_CO2reduction
                    Case 18 : value = T2_CO2reduction

                    ' L, M, N and Y take indices 19 to 22. Y at 22 is not next to X, which sits at
                    ' 25.
                    Case 19 : value = L_CO2reduction
                    Case 20 : value = M_CO2reduction
                    Case 21 : value = N_CO2reduction
                    Case 22 : value = Y_CO2reduction


                    Case 23 : value = O_CO2reduction
                    Case 24 : value = P_CO2reduction

                    Case 25 : value = X_CO2reduction

                    Case 26 : value = U_CO2reduction
                    Case 27 : value = V_CO2reduction

                    ' The suffixed groups Q2 and J2 are at 28 and 29, far from Q at 4 and J at 12.
                    ' The plain and suffixed fields of a letter are therefore not neighbours in
                    ' index order.
                    Case 28 : value = Q2_CO2reduction
                    Case 29 : value = J2_CO2reduction

                    ' Z1 to Z3 fill the last three indices, 30 to 32. A group added after them
                    ' would need index 33 and a matching case in each getter here and in the
                    ' SelectedCIH setter. Any property that lacked the case would return its
                    ' starting value for that index.
                    Case 30 : value = Z1_CO2reduction
                    Case 31 : value = Z2_CO2reduction
                    Case 32 : value = Z3_CO2reduction
                End Select
                ' The Double is returned by value, so a caller changing the result does not change
                ' the stored field.
                Return value
            End Get
        End Property
        ''' <summary>
        ''' The return type is Double although every CostSaving field is Integer, so callers get a
        ''' whole number held in a Double. For example, with SelectedIndex 22 and Y_CostSaving = 85,
        ''' the result is 85.0. An index outside 0 to 32 returns 0.
        ''' </summary>
        Public ReadOnly Property CostSaving() As Double
            Get
                ' As in CO2reduction, there is no Case Else, so this 0 is returned for any index
                ' the table below does not list.
                Dim value As Double = 0
                ' The case list matches CO2reduction index for index. Reading both properties at
                ' one SelectedIndex therefore gives the reduction and the saving of the same
                ' group.
                Select Case SelectedIndex
                    ' Whatever numeric type the stored field has, this assignment converts it into
                    ' the Double local before it is returned.
                    Case 0 : value = A_CostSaving
                    Case 1 : value = A2_CostSaving
                    Case 2 : value = A3_CostSaving
                    Case 3 : value = B_CostSaving
                    Case 4 : value = Q_CostSaving
                    Case 5 : value = W_CostSaving

                    Case 6 : value = C_CostSaving
                    Case 7 : value = D_CostSaving

                    Case 8 : value = E_CostSaving
                    Case 9 : value = F_CostSaving

                    Case 10 : value = G_CostSaving
                    Case 11 : value = H_CostSaving

                    Case 12 : value = J_CostSaving
                    Case 13 : value = K_CostSaving
                    Case 14 : value = I_CostSaving

                    Case 15 : value = R_CostSaving
                    Case 16 : value = S_CostSaving
                    Case 17 : value = T_CostSaving
                    Case 18 : value = T2_CostSaving

                    Case 19 : value = L_CostSaving
                    Case 20 : value = M_CostSaving
                    Case 21 : value = N_CostSaving
                    Case 22 : value = Y_CostSaving

                    Case 23 : value = O_CostSaving
                    Case 24 : value = P_CostSaving

                    Case 25 : value = X_CostSaving

                    Case 26 : value = U_CostSaving
                    Case 27 : value = V_CostSaving

                    Case 28 : value = Q2_CostSaving
                    Case 29 : value = J2_CostSaving

                    ' Z3 at 32 is the highest index this table accepts. Index 33 and above fall
                    ' through to the starting 0.
                    Case 30 : value = Z1_CostSaving
                    Case 31 : value = Z2_CostSaving
                    Case 32 : value = Z3_CostSaving

                End Select
                ' A saving that is really zero and an index that matched nothing both reach this
                ' line with value 0.
                Return value
            End Get
        End Property
        ''' <summary>
        ''' This uses the same index-to-group mapping as CO2reduction. A result of 0 can mean a real
        ''' zero change, an unassigned field or an out-of-range index.
        ''' </summary>
        Public ReadOnly Property SAPchange() As Double
            Get
                ' The starting 0 is the fall-through result, because no Case Else follows.
                Dim value As Double = 0
                Select Case SelectedIndex
                    ' For example, SelectedIndex 0 reads A_SAPchange, and SelectedIndex 3 reads
                    ' B_SAPchange, the same groups that CO2reduction reads at those indices.
                    Case 0 : value = A_SAPchange
                    Case 1 : value = A2_SAPchange
                    Case 2 : value = A3_SAPchange
                    Case 3 : value = B_SAPchange
                    Case 4 : value = Q_SAPchange
                    Case 5 : value = W_SAPchange

                    Case 6 : value = C_SAPchange
                    Case 7 : value = D_SAPchange

                    Case 8 : value = E_SAPchange
                    Case 9 : value = F_SAPchange

                    Case 10 : value = G_SAPchange
                    Case 11 : value = H_SAPchange

                    Case 12 : value = J_SAPchange
                    Case 13 : value = K_SAPchange
                    Case 14 : value = I_SAPchange

                    ' R, S, T and T2 take 15 to 18. Here T2 does sit directly after T, unlike Q2
                    ' and J2, which are placed at the end.
                    Case 15 : value = R_SAPchange
                    Case 16 : value = S_SAPchange
                    Case 17 : value = T_SAPchange
                    Case 18 : value = T2_SAPchange

                    Case 19 : value = L_SAPchange
                    Case 20 : value = M_SAPchange
                    Case 21 : value = N_SAPchange
                    Case 22 : value = Y_SAPchange

                    Case 23 : value = O_SAPchange
                    Case 24 : value = P_SAPchange

                    Case 25 : value = X_SAPchange

                    Case 26 : value = U_SAPchange
                    Case 27 : value = V_SAPchange

                    Case 28 : value = Q2_SAPchange
                    Case 29 : value = J2_SAPchange

                    ' Z1 to Z3 close the table at 30 to 32, matching every other property.
                    Case 30 : value = Z1_SAPchange
                    Case 31 : value = Z2_SAPchange
                    Case 32 : value = Z3_SAPchange
                End Select
                ' The value is copied out, so the caller cannot alter A_SAPchange or any other
                ' field through it.
                Return value
            End Get
        End Property
        ''' <summary>
        ''' This follows the same mapping and the same 0 result for an out-of-range index as
        ''' SAPchange. The two must be kept in step when groups are added or reordered.
        ''' </summary>
        Public ReadOnly Property EIchange() As Double
            Get
                ' The starting 0 is kept when SelectedIndex matches no case, because there is no
                ' Case Else.
                Dim value As Double = 0
                ' The index is read at call time. Reading SAPchange and then EIchange for one
                ' group gives matching values only if SelectedIndex is not changed between the two
                ' reads.
                Select Case SelectedIndex
                    ' For example, SelectedIndex 0 reads A_EIchange, the same group that
                    ' A_SAPchange belongs to in SAPchange.
                    Case 0 : value = A_EIchange
                    Case 1 : value = A2_EIchange
                    Case 2 : value = A3_EIchange
                    Case 3 : value = B_EIchange
                    Case 4 : value = Q_EIchange
                    Case 5 : value = W_EIchange

                    Case 6 : value = C_EIchange
                    Case 7 : value = D_EIchange

                    Case 8 : value = E_EIchange
                    Case 9 : value = F_EIchange

                    Case 10 : value = G_EIchange
                    Case 11 : value = H_EIchange

                    Case 12 : value = J_EIchange
                    Case 13 : value = K_EIchange
                    Case 14 : value = I_EIchange

                    Case 15 : value = R_EIchange
                    Case 16 : value = S_EIchange
                    Case 17 : value = T_EIchange
                    Case 18 : value = T2_EIchange

                    Case 19 : value = L_EIchange
                    Case 20 : value = M_EIchange
                    Case 21 : value = N_EIchange
                    Case 22 : value = Y_EIchange

                    ' O and P take 23 and 24, as in every other property here.
                    Case 23 : value = O_EIchange
                    Case 24 : value = P_EIchange

                    Case 25 : value = X_EIchange

                    Case 26 : value = U_EIchange
                    Case 27 : value = V_EIchange

                    Case 28 : value = Q2_EIchange
                    Case 29 : value = J2_EIchange

                    Case 30 : value = Z1_EIchange
                    Case 31 : value = Z2_EIchange
                    Case 32 : value = Z3_EIchange
                End Select
                ' As with SAPchange, a 0 here can come from a real zero, an unassigned field or an
                ' index the table does not list.
                Return value
            End Get
        End Property
        ''' <summary>
        ''' The text is returned exactly as stored, with no parsing or formatting. It is Nothing for
        ''' an index outside 0 to 32, and also for a group whose field was never assigned, because
        ''' String fields in a structure start as Nothing. Callers that format, compare or print it
        ''' must allow for Nothing.
        ''' </summary>
        Public ReadOnly Property IndicativeCost() As String
            Get
                ' The starting value is Nothing, so when no case matches the caller gets no string
                ' object at all.
                Dim value As String = Nothing
                Select Case SelectedIndex
                    ' Only the string reference is copied here. .NET strings are immutable, so a
                    ' caller cannot change the stored field's text through the returned value.
                    Case 0 : value = A_IndicativeCost
                    Case 1 : value = A2_IndicativeCost
                    Case 2 : value = A3_IndicativeCost
                    Case 3 : value = B_IndicativeCost
                    Case 4 : value = Q_IndicativeCost
                    Case 5 : value = W_IndicativeCost

                    Case 6 : value = C_IndicativeCost
                    Case 7 : value = D_IndicativeCost

                    Case 8 : value = E_IndicativeCost
                    Case 9 : value = F_IndicativeCost

                    Case 10 : value = G_IndicativeCost
                    Case 11 : value = H_IndicativeCost

                    Case 12 : value = J_IndicativeCost
                    Case 13 : value = K_IndicativeCost
                    Case 14 : value = I_IndicativeCost

                    Case 15 : value = R_IndicativeCost
                    Case 16 : value = S_IndicativeCost
                    Case 17 : value = T_IndicativeCost
                    Case 18 : value = T2_IndicativeCost

                    Case 19 : value = L_IndicativeCost
                    Case 20 : value = M_IndicativeCost
                    Case 21 : value = N_IndicativeCost
                    Case 22 : value = Y_IndicativeCost

                    Case 23 : value = O_IndicativeCost
                    Case 24 : value = P_IndicativeCost
                    ' X at 25 follows P at 24 directly in this list, but the index-to-group
                    ' mapping is the same as in the numeric properties.
                    Case 25 : value = X_IndicativeCost

                    Case 26 : value = U_IndicativeCost
                    Case 27 : value = V_IndicativeCost

                    Case 28 : value = Q2_IndicativeCost
                    Case 29 : value = J2_IndicativeCost

                    Case 30 : value = Z1_IndicativeCost
                    Case 31 : value = Z2_IndicativeCost
                    Case 32 : value = Z3_IndicativeCost
                End Select
                ' The returned text has not been trimmed or validated, so callers see exactly what
                ' was assigned to the field.
                Return value
            End Get
        End Property
        ''' <summary>
        ''' This returns the Selected field of the group at SelectedIndex. It does not report
        ''' whether SelectedIndex itself is valid. An out-of-range index gives False, the same as a
        ''' group whose flag was never set.
        ''' </summary>
        Public ReadOnly Property Selected() As Boolean
            Get
                ' False is returned when SelectedIndex matches no case, because no Case Else
                ' follows.
                Dim value As Boolean = False
                Select Case SelectedIndex
                    ' This flag is kept separately from A_SelectedCIH, which SelectedCIH reads.
                    ' The two flags of one group can therefore hold different values at the same
                    ' index.
                    Case 0 : value = A_Selected
                    Case 1 : value = A2_Selected
                    Case 2 : value = A3_Selected
                    Case 3 : value = B_Selected
                    Case 4 : value = Q_Selected
                    Case 5 : value = W_Selected

                    Case 6 : value = C_Selected
                    Case 7 : value = D_Selected

                    Case 8 : value = E_Selected
                    Case 9 : value = F_Selected

                    Case 10 : value = G_Selected
                    Case 11 : value = H_Selected

                    Case 12 : value = J_Selected
                    Case 13 : value = K_Selected
                    Case 14 : value = I_Selected

                    Case 15 : value = R_Selected
                    Case 16 : value = S_Selected
                    Case 17 : value = T_Selected
                    Case 18 : value = T2_Selected

                    Case 19 : value = L_Selected
                    Case 20 : value = M_Selected
                    Case 21 : value = N_Selected
                    ' For example, SelectedIndex 22 reads Y_Selected, not a flag for the
                    ' twenty-third letter.
                    Case 22 : value = Y_Selected

                    Case 23 : value = O_Selected
                    Case 24 : value = P_Selected

                    Case 25 : value = X_Selected

                    Case 26 : value = U_Selected
                    Case 27 : value = V_Selected

                    Case 28 : value = Q2_Selected
                    Case 29 : value = J2_Selected

                    Case 30 : value = Z1_Selected
                    Case 31 : value = Z2_Selected
                    Case 32 : value = Z3_Selected
                End Select
                ' Because this property has no setter, changing a group's flag means assigning its
                ' field directly, such as A_Selected.
                Return value
            End Get
        End Property
        ''' <summary>
        ''' The text is returned as stored. It is Nothing when the index is out of range or the
        ''' field was never assigned, so a Nothing result does not by itself identify the group.
        ''' </summary>
        Public ReadOnly Property Cancelled() As String
            Get
                ' Nothing is the result when SelectedIndex matches no case.
                Dim value As String = Nothing
                Select Case SelectedIndex
                    ' The mapping is the same as in the other properties, so SelectedIndex 0 reads
                    ' A_Cancelled, the group whose A_Selected flag Selected reads.
                    Case 0 : value = A_Cancelled
                    Case 1 : value = A2_Cancelled
                    Case 2 : value = A3_Cancelled
                    Case 3 : value = B_Cancelled
                    Case 4 : value = Q_Cancelled
                    Case 5 : value = W_Cancelled

                    Case 6 : value = C_Cancelled
                    Case 7 : value = D_Cancelled

                    Case 8 : value = E_Cancelled
                    Case 9 : value = F_Cancelled

                    Case 10 : value = G_Cancelled
                    Case 11 : value = H_Cancelled

                    Case 12 : value = J_Cancelled
                    Case 13 : value = K_Cancelled
                    Case 14 : value = I_Cancelled

                    Case 15 : value = R_Cancelled
                    Case 16 : value = S_Cancelled
                    Case 17 : value = T_Cancelled
                    Case 18 : value = T2_Cancelled

                    Case 19 : value = L_Cancelled
                    Case 20 : value = M_Cancelled
                    Case 21 : value = N_Cancelled
                    Case 22 : value = Y_Cancelled

                    Case 23 : value = O_Cancelled
                    Case 24 : value = P_Cancelled

                    Case 25 : value = X_Cancelled

                    Case 26 : value = U_Cancelled
                    Case 27 : value = V_Cancelled

                    Case 28 : value = Q2_Cancelled
                    Case 29 : value = J2_Cancelled

                    Case 30 : value = Z1_Cancelled
                    Case 31 : value = Z2_Cancelled
                    ' Z3 at 32 is again the last listed index. SelectedIndex 33 falls through to
                    ' Nothing.
                    Case 32 : value = Z3_Cancelled
                End Select
                ' The caller receives the stored reference unchanged. An unassigned field and an
                ' out-of-range index both give Nothing here.
                Return value
            End Get
        End Property

        ''' <summary>
        ''' The text is returned as stored. Like Cancelled, it is Nothing for an out-of-range index
        ''' or an unassigned field.
        ''' </summary>
        Public ReadOnly Property GDFinance() As String
            Get
                ' Nothing stays as the result when no case matches.
                Dim value As String = Nothing
                Select Case SelectedIndex
                    ' For example, SelectedIndex 2 reads A3_GDFinance, following the same table as
                    ' Cancelled.
                    Case 0 : value = A_GDFinance
                    Case 1 : value = A2_GDFinance
                    Case 2 : value = A3_GDFinance
                    Case 3 : value = B_GDFinance
                    Case 4 : value = Q_GDFinance
                    Case 5 : value = W_GDFinance

                    Case 6 : value = C_GDFinance
                    Case 7 : value = D_GDFinance

                    Case 8 : value = E_GDFinance
                    Case 9 : value = F_GDFinance

                    Case 10 : value = G_GDFinance
                    Case 11 : value = H_GDFinance

                    Case 12 : value = J_GDFinance
                    Case 13 : value = K_GDFinance
                    Case 14 : value = I_GDFinance

                    Case 15 : value = R_GDFinance
                    Case 16 : value = S_GDFinance
                    Case 17 : value = T_GDFinance
                    Case 18 : value = T2_GDFinance

                    Case 19 : value = L_GDFinance
                    Case 20 : value = M_GDFinance
                    Case 21 : value = N_GDFinance
                    Case 22 : value = Y_GDFinance

                    Case 23 : value = O_GDFinance
                    Case 24 : value = P_GDFinance

                    Case 25 : value = X_GDFinance

                    Case 26 : value = U_GDFinance
                    Case 27 : value = V_GDFinance

                    Case 28 : value = Q2_GDFinance
                    Case 29 : value = J2_GDFinance

                    Case 30 : value = Z1_GDFinance
                    Case 31 : value = Z2_GDFinance
                    Case 32 : value = Z3_GDFinance
                End Select
                ' No conversion is applied, so whatever text the field holds is returned as it is.
                Return value
            End Get
        End Property
        ''' <summary>
        ''' This is the only property here with a setter. The other values can only be changed
        ''' through their public fields. Because this is a Structure, the setter changes only the
        ''' instance it is called on. Setting it on a copy held in another variable leaves the
        ''' original unchanged.
        ''' </summary>
        Public Property SelectedCIH() As Boolean
            Get
                ' The getter returns False when SelectedIndex matches no case, because no Case
                ' Else follows.
                Dim value As Boolean = False
                Select Case SelectedIndex
                    ' This flag is separate from A_Selected. Setting SelectedCIH does not change
                    ' what the Selected property returns for the same index.
                    Case 0 : value = A_SelectedCIH
                    Case 1 : value = A2_SelectedCIH
                    Case 2 : value = A3_SelectedCIH
                    Case 3 : value = B_SelectedCIH
                    Case 4 : value = Q_SelectedCIH
                    Case 5 : value = W_SelectedCIH

                    Case 6 : value = C_SelectedCIH
                    Case 7 : value = D_SelectedCIH

                    Case 8 : value = E_SelectedCIH
                    Case 9 : value = F_SelectedCIH

                    Case 10 : value = G_SelectedCIH
                    Case 11 : value = H_SelectedCIH

                    Case 12 : value = J_SelectedCIH
                    Case 13 : value = K_SelectedCIH
                    Case 14 : value = I_SelectedCIH

                    Case 15 : value = R_SelectedCIH
                    Case 16 : value = S_SelectedCIH
                    Case 17 : value = T_SelectedCIH
                    Case 18 : value = T2_SelectedCIH

                    Case 19 : value = L_SelectedCIH
                    Case 20 : value = M_SelectedCIH
                    Case 21 : value = N_SelectedCIH
                    Case 22 : value = Y_SelectedCIH

                    Case 23 : value = O_SelectedCIH
                    Case 24 : value = P_SelectedCIH

                    Case 25 : value = X_SelectedCIH

                    Case 26 : value = U_SelectedCIH
                    Case 27 : value = V_SelectedCIH

                    Case 28 : value = Q2_SelectedCIH
                    Case 29 : value = J2_SelectedCIH

                    Case 30 : value = Z1_SelectedCIH
                    Case 31 : value = Z2_SelectedCIH
                    Case 32 : value = Z3_SelectedCIH
                End Select
                ' The getter reads the same field the setter writes for each index. So a set
                ' followed by a get, with SelectedIndex unchanged, returns the value just set.
                Return value
            End Get
            Set(ByVal state As Boolean)
                ' Only the group at the current SelectedIndex is written, so SelectedIndex must be
                ' set to the intended group first. If SelectedIndex changes between a set and a
                ' later get, the get reads a different group. With an index outside 0 to 32 the
                ' value is discarded without an error, and a later read returns False.
                Select Case SelectedIndex
                    ' For example, with SelectedIndex 29 and state True, the setter writes
                    ' J2_SelectedCIH, and a later get at 29 returns True.
                    Case 0 : A_SelectedCIH = state
                    Case 1 : A2_SelectedCIH = state
                    Case 2 : A3_SelectedCIH = state
                    Case 3 : B_SelectedCIH = state
                    Case 4 : Q_SelectedCIH = state
                    Case 5 : W_SelectedCIH = state

                    Case 6 : C_SelectedCIH = state
                    Case 7 : D_SelectedCIH = state

                    Case 8 : E_SelectedCIH = state
                    Case 9 : F_SelectedCIH = state

                    Case 10 : G_SelectedCIH = state
                    Case 11 : H_SelectedCIH = state

                    Case 12 : J_SelectedCIH = state
                    Case 13 : K_SelectedCIH = state
                    Case 14 : I_SelectedCIH = state

                    Case 15 : R_SelectedCIH = state
                    Case 16 : S_SelectedCIH = state
                    Case 17 : T_SelectedCIH = state
                    Case 18 : T2_SelectedCIH = state

                    Case 19 : L_SelectedCIH = state
                    Case 20 : M_SelectedCIH = state
                    Case 21 : N_SelectedCIH = state
                    Case 22 : Y_SelectedCIH = state

                    Case 23 : O_SelectedCIH = state
                    Case 24 : P_SelectedCIH = state

                    Case 25 : X_SelectedCIH = state

                    Case 26 : U_SelectedCIH = state
                    Case 27 : V_SelectedCIH = state

                    Case 28 : Q2_SelectedCIH = state
                    Case 29 : J2_SelectedCIH = state

                    Case 30 : Z1_SelectedCIH = state
                    Case 31 : Z2_SelectedCIH = state
                    ' Each setter case here must name the same field as the matching getter case.
                    ' If the two lists differed for an index, the value read back would not be the
                    ' one written.
                    Case 32 : Z3_SelectedCIH = state
                End Select
            End Set
        End Property
    End Structure

End Class
