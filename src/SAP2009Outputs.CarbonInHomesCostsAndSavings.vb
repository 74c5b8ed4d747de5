' Exposes a set of per-slot result figures through single properties whose backing field is chosen
' by SelectedIndex, so a caller sets SelectedIndex and then reads or writes one slot at a time.
' For the read-write properties, indexes 0 to 21 map in order to the A_ through V_ fields, and
' each setter stores into exactly the field its getter reads. The read-only Previous properties
' use the same index but look one slot back: they return the Current_ field at index 0 and the
' field of the preceding slot otherwise. Any index outside 0 to 21 makes getters return 0.0 and
' makes setters discard the value. Because the members live in a structure, a write changes only
' the instance it is made on, not copies of it.
Option Compare Text

Partial Public Class SAP2009Outputs
    Inherits RdSAP2009_991.SAP2009Calculations

   Partial Public Structure sCarbonInHomes_Results
        ''' <summary>
        ''' Read-write accessor for the CO2reductionD figure of the slot picked by SelectedIndex.
        ''' The getter and setter share one index-to-field table, so a value written at index 4
        ''' (E_CO2reductionD) reads back at index 4 and nowhere else. None of the Previous
        ''' properties read these fields, so a change to this table affects only this property.
        ''' </summary>
        Public Property CO2reductionD() As Double
            Get
                ' Starts at 0.0 so that an index with no matching Case, such as -1 or 22, falls
                ' through the Select and returns zero. Callers cannot tell that outcome apart from
                ' a stored zero.
                Dim Result As Double = 0.0
                ' SelectedIndex is read once per call and picks the field. Nothing here checks or
                ' clamps it, so the caller must set it to the wanted slot before each access.
                Select Case SelectedIndex
                    ' Index 0 is the first slot (A_), and each further index moves one letter on,
                    ' so index 3 gives D_ and index 10 gives K_.
                    Case 0
                        Result = A_CO2reductionD
                    Case 1
                        Result = B_CO2reductionD
                    Case 2
                        Result = C_CO2reductionD
                    Case 3
                        Result = D_CO2reductionD
                    Case 4
                        Result = E_CO2reductionD
                    Case 5
                        Result = F_CO2reductionD
                    Case 6
                        Result = G_CO2reductionD
                    Case 7
                        Result = H_CO2reductionD
                    Case 8
                        Result = I_CO2reductionD
                    Case 9
                        Result = J_CO2reductionD
                    Case 10
                        Result = K_CO2reductionD
                    Case 11
                        Result = L_CO2reductionD
                    Case 12
                        Result = M_CO2reductionD
                    Case 13
                        Result = N_CO2reductionD
                    Case 14
                        Result = O_CO2reductionD
                    Case 15
                        Result = P_CO2reductionD
                    Case 16
                        Result = Q_CO2reductionD
                    Case 17
                        Result = R_CO2reductionD
                    Case 18
                        Result = S_CO2reductionD
                    Case 19
                        Result = T_CO2reductionD
                    Case 20
                        Result = U_CO2reductionD
                    Case 21
                        ' Index 21 is the highest index handled and reaches V_, the last slot,
                        ' which gives 22 slots in total.
                        Result = V_CO2reductionD
                End Select
                Return Result
            End Get
            Set(ByVal value As Double)
                ' Uses the same 0-to-21 table as the getter. Keeping the two tables in step is
                ' what makes a write at a given index read back unchanged, so any new slot must be
                ' added to both.
                Select Case SelectedIndex
                    Case 0
                        A_CO2reductionD = value
                    Case 1
                        B_CO2reductionD = value
                    Case 2
                        C_CO2reductionD = value
                    Case 3
                        D_CO2reductionD = value
                    Case 4
                        E_CO2reductionD = value
                    Case 5
                        F_CO2reductionD = value
                    Case 6
                        G_CO2reductionD = value
                    Case 7
                        H_CO2reductionD = value
                    Case 8
                        I_CO2reductionD = value
                    Case 9
                        J_CO2reductionD = value
                    Case 10
                        K_CO2reductionD = value
                    Case 11
                        L_CO2reductionD = value
                    Case 12
                        M_CO2reductionD = value
                    Case 13
                        N_CO2reductionD = value
                    Case 14
                        O_CO2reductionD = value
                    Case 15
                        P_CO2reductionD = value
                    Case 16
                        Q_CO2reductionD = value
                    Case 17
                        R_CO2reductionD = value
                    Case 18
                        S_CO2reductionD = value
                    Case 19
                        T_CO2reductionD = value
                    Case 20
                        U_CO2reductionD = value
                    Case 21
                        ' A negative index or one past 21 matches no Case, so the assignment is
                        ' silently dropped and no exception is raised.
                        V_CO2reductionD = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Returns the CO2emissions figure of the slot before the selected one. Index 0 yields
        ''' Current_CO2emissions, and index n from 1 to 21 yields the field one letter earlier than
        ''' slot n uses, so index 5 reads E_CO2emissions rather than F_. It has no setter, so these
        ''' fields cannot be assigned through this property.
        ''' </summary>
        Public ReadOnly Property PreviousCO2emissions() As Double
            Get
                ' Zero is the fallback for any index outside 0 to 21. V_CO2emissions is never
                ' returned, because the table already stops at U_ for index 21.
                Dim Result As Double = 0.0
                ' Uses the same SelectedIndex as the read-write properties, so after selecting
                ' slot k a caller reads slot k's figures from them and the preceding slot's figure
                ' from here.
                Select Case SelectedIndex
                    Case 0
                        ' Slot 0 has no earlier lettered slot, so the Current_ field is used as
                        ' its predecessor.
                        Result = Current_CO2emissions
                    Case 1
                        Result = A_CO2emissions
                    Case 2
                        Result = B_CO2emissions
                    Case 3
                        Result = C_CO2emissions
                    Case 4
                        Result = D_CO2emissions
                    Case 5
                        Result = E_CO2emissions
                    Case 6
                        Result = F_CO2emissions
                    Case 7
                        Result = G_CO2emissions
                    Case 8
                        Result = H_CO2emissions
                    Case 9
                        Result = I_CO2emissions
                    Case 10
                        Result = J_CO2emissions
                    Case 11
                        Result = K_CO2emissions
                    Case 12
                        Result = L_CO2emissions
                    Case 13
                        Result = M_CO2emissions
                    Case 14
                        Result = N_CO2emissions
                    Case 15
                        Result = O_CO2emissions
                    Case 16
                        Result = P_CO2emissions
                    Case 17
                        Result = Q_CO2emissions
                    Case 18
                        Result = R_CO2emissions
                    Case 19
                        Result = S_CO2emissions
                    Case 20
                        Result = T_CO2emissions
                    Case 21
                        ' Index 21 returns U_, one letter short of the V_ field that the unshifted
                        ' tables use for slot 21. Because of the one-step shift, this Case is the
                        ' last.
                        Result = U_CO2emissions
                End Select
                Return Result
            End Get
        End Property


        ''' <summary>
        ''' Predecessor lookup for the CO2emissionsM2 fields, built on the same shifted table as
        ''' PreviousCO2emissions. Index 0 gives Current_CO2emissionsM2, index 1 gives
        ''' A_CO2emissionsM2, and index 21 gives U_CO2emissionsM2. It is read-only, so these fields
        ''' cannot be changed through this property.
        ''' </summary>
        Public ReadOnly Property PreviousCO2emissionsM2() As Double
            Get
                ' Out-of-range indexes return this 0.0 unchanged.
                Dim Result As Double = 0.0
                ' The index is read fresh on every call, so changing SelectedIndex between two
                ' reads of this property returns figures from different slots.
                Select Case SelectedIndex
                    Case 0
                        Result = Current_CO2emissionsM2
                    Case 1
                        Result = A_CO2emissionsM2
                    Case 2
                        Result = B_CO2emissionsM2
                    Case 3
                        Result = C_CO2emissionsM2
                    Case 4
                        Result = D_CO2emissionsM2
                    Case 5
                        Result = E_CO2emissionsM2
                    Case 6
                        Result = F_CO2emissionsM2
                    Case 7
                        Result = G_CO2emissionsM2
                    Case 8
                        Result = H_CO2emissionsM2
                    Case 9
                        Result = I_CO2emissionsM2
                    Case 10
                        Result = J_CO2emissionsM2
                    Case 11
                        Result = K_CO2emissionsM2
                    Case 12
                        Result = L_CO2emissionsM2
                    Case 13
                        Result = M_CO2emissionsM2
                    Case 14
                        Result = N_CO2emissionsM2
                    Case 15
                        Result = O_CO2emissionsM2
                    Case 16
                        Result = P_CO2emissionsM2
                    Case 17
                        Result = Q_CO2emissionsM2
                    Case 18
                        Result = R_CO2emissionsM2
                    Case 19
                        Result = S_CO2emissionsM2
                    Case 20
                        Result = T_CO2emissionsM2
                    Case 21
                        ' Last handled Case: index 21 maps to U_, matching the one-step shift used
                        ' in every Previous property.
                        Result = U_CO2emissionsM2
                End Select
                Return Result
            End Get
        End Property


        ''' <summary>
        ''' Read-only predecessor lookup for the CO2emissionsD fields. SelectedIndex 10 gives
        ''' J_CO2emissionsD: an unshifted table would select K_ at index 10, and this one steps back
        ''' a letter.
        ''' </summary>
        Public ReadOnly Property PreviousCO2emissionsD() As Double
            Get
                Dim Result As Double = 0.0
                Select Case SelectedIndex
                    Case 0
                        ' Index 0 reads Current_CO2emissionsD, the only field in this table
                        ' without a letter prefix.
                        Result = Current_CO2emissionsD
                    Case 1
                        Result = A_CO2emissionsD
                    Case 2
                        Result = B_CO2emissionsD
                    Case 3
                        Result = C_CO2emissionsD
                    Case 4
                        Result = D_CO2emissionsD
                    Case 5
                        Result = E_CO2emissionsD
                    Case 6
                        Result = F_CO2emissionsD
                    Case 7
                        Result = G_CO2emissionsD
                    Case 8
                        Result = H_CO2emissionsD
                    Case 9
                        Result = I_CO2emissionsD
                    Case 10
                        Result = J_CO2emissionsD
                    Case 11
                        Result = K_CO2emissionsD
                    Case 12
                        Result = L_CO2emissionsD
                    Case 13
                        Result = M_CO2emissionsD
                    Case 14
                        Result = N_CO2emissionsD
                    Case 15
                        Result = O_CO2emissionsD
                    Case 16
                        Result = P_CO2emissionsD
                    Case 17
                        Result = Q_CO2emissionsD
                    Case 18
                        Result = R_CO2emissionsD
                    Case 19
                        Result = S_CO2emissionsD
                    Case 20
                        Result = T_CO2emissionsD
                    Case 21
                        ' Ends at U_, keeping the one-slot lag behind the 22-slot numbering.
                        Result = U_CO2emissionsD
                End Select
                Return Result
            End Get
        End Property

        ''' <summary>
        ''' Read-write EnergyCost for the selected slot, mapping 0 to A_EnergyCost through 21 to
        ''' V_EnergyCost. PreviousEnergyCost reads these same A_ to U_ fields one index later.
        ''' Writing EnergyCost at index k therefore also changes what PreviousEnergyCost returns at
        ''' index k+1, for k up to 20.
        ''' </summary>
        Public Property EnergyCost() As Double
            Get
                ' 0.0 fallback when SelectedIndex has no Case, so a miss reads as a zero cost
                ' rather than raising an error.
                Dim Result As Double = 0.0
                ' This table and the PreviousEnergyCost table differ by exactly one position. For
                ' example, SelectedIndex 2 gives C_EnergyCost here and B_EnergyCost there.
                Select Case SelectedIndex
                    Case 0
                        Result = A_EnergyCost
                    Case 1
                        Result = B_EnergyCost
                    Case 2
                        Result = C_EnergyCost
                    Case 3
                        Result = D_EnergyCost
                    Case 4
                        Result = E_EnergyCost
                    Case 5
                        Result = F_EnergyCost
                    Case 6
                        Result = G_EnergyCost
                    Case 7
                        Result = H_EnergyCost
                    Case 8
                        Result = I_EnergyCost
                    Case 9
                        Result = J_EnergyCost
                    Case 10
                        Result = K_EnergyCost
                    Case 11
                        Result = L_EnergyCost
                    Case 12
                        Result = M_EnergyCost
                    Case 13
                        Result = N_EnergyCost
                    Case 14
                        Result = O_EnergyCost
                    Case 15
                        Result = P_EnergyCost
                    Case 16
                        Result = Q_EnergyCost
                    Case 17
                        Result = R_EnergyCost
                    Case 18
                        Result = S_EnergyCost
                    Case 19
                        Result = T_EnergyCost
                    Case 20
                        Result = U_EnergyCost
                    Case 21
                        ' V_EnergyCost at index 21 is reachable only through this property, never
                        ' through PreviousEnergyCost, whose table ends at U_.
                        Result = V_EnergyCost
                End Select
                Return Result
            End Get
            Set(value As Double)
                ' Writes the value into the same field the getter would read at this index, and
                ' the assignment lands in this structure instance only.
                Select Case SelectedIndex
                    Case 0
                        ' At index 0 this writes A_EnergyCost, which PreviousEnergyCost returns
                        ' when SelectedIndex is 1. This setter never touches Current_EnergyCost.
                        A_EnergyCost = value
                    Case 1
                        B_EnergyCost = value
                    Case 2
                        C_EnergyCost = value
                    Case 3
                        D_EnergyCost = value
                    Case 4
                        E_EnergyCost = value
                    Case 5
                        F_EnergyCost = value
                    Case 6
                        G_EnergyCost = value
                    Case 7
                        H_EnergyCost = value
                    Case 8
                        I_EnergyCost = value
                    Case 9
                        J_EnergyCost = value
                    Case 10
                        K_EnergyCost = value
                    Case 11
                        L_EnergyCost = value
                    Case 12
                        M_EnergyCost = value
                    Case 13
                        N_EnergyCost = value
                    Case 14
                        O_EnergyCost = value
                    Case 15
                        P_EnergyCost = value
                    Case 16
                        Q_EnergyCost = value
                    Case 17
                        R_EnergyCost = value
                    Case 18
                        S_EnergyCost = value
                    Case 19
                        T_EnergyCost = value
                    Case 20
                        U_EnergyCost = value
                    Case 21
                        ' Writing at index 21 changes no Previous value, because no Previous table
                        ' reaches V_.
                        V_EnergyCost = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Read-write EnergyCostM2 for the selected slot, using the same layout as EnergyCost (0 to
        ''' A_ through 21 to V_). PreviousEnergyCostM2 reads these fields shifted by one, so the
        ''' value set at index 6 (G_EnergyCostM2) comes back from PreviousEnergyCostM2 at index 7.
        ''' </summary>
        Public Property EnergyCostM2() As Double
            Get
                ' Returning zero for unmapped indexes means the getter yields a value for every
                ' integer input.
                Dim Result As Double = 0.0
                Select Case SelectedIndex
                    Case 0
                        ' Index 0 maps to A_ here. The Current_EnergyCostM2 field is reached only
                        ' through PreviousEnergyCostM2 at index 0.
                        Result = A_EnergyCostM2
                    Case 1
                        Result = B_EnergyCostM2
                    Case 2
                        Result = C_EnergyCostM2
                    Case 3
                        Result = D_EnergyCostM2
                    Case 4
                        Result = E_EnergyCostM2
                    Case 5
                        Result = F_EnergyCostM2
                    Case 6
                        Result = G_EnergyCostM2
                    Case 7
                        Result = H_EnergyCostM2
                    Case 8
                        Result = I_EnergyCostM2
                    Case 9
                        Result = J_EnergyCostM2
                    Case 10
                        Result = K_EnergyCostM2
                    Case 11
                        Result = L_EnergyCostM2
                    Case 12
                        Result = M_EnergyCostM2
                    Case 13
                        Result = N_EnergyCostM2
                    Case 14
                        Result = O_EnergyCostM2
                    Case 15
                        Result = P_EnergyCostM2
                    Case 16
                        Result = Q_EnergyCostM2
                    Case 17
                        Result = R_EnergyCostM2
                    Case 18
                        Result = S_EnergyCostM2
                    Case 19
                        Result = T_EnergyCostM2
                    Case 20
                        Result = U_EnergyCostM2
                    Case 21
                        Result = V_EnergyCostM2
                End Select
                Return Result
            End Get
            Set(value As Double)
                ' Mirrors the getter's table, and an index with no Case leaves every field
                ' unchanged.
                Select Case SelectedIndex
                    Case 0
                        A_EnergyCostM2 = value
                    Case 1
                        B_EnergyCostM2 = value
                    Case 2
                        C_EnergyCostM2 = value
                    Case 3
                        D_EnergyCostM2 = value
                    Case 4
                        E_EnergyCostM2 = value
                    Case 5
                        F_EnergyCostM2 = value
                    Case 6
                        G_EnergyCostM2 = value
                    Case 7
                        H_EnergyCostM2 = value
                    Case 8
                        I_EnergyCostM2 = value
                    Case 9
                        J_EnergyCostM2 = value
                    Case 10
                        K_EnergyCostM2 = value
                    Case 11
                        L_EnergyCostM2 = value
                    Case 12
                        M_EnergyCostM2 = value
                    Case 13
                        N_EnergyCostM2 = value
                    Case 14
                        O_EnergyCostM2 = value
                    Case 15
                        P_EnergyCostM2 = value
                    Case 16
                        Q_EnergyCostM2 = value
                    Case 17
                        R_EnergyCostM2 = value
                    Case 18
                        S_EnergyCostM2 = value
                    Case 19
                        T_EnergyCostM2 = value
                    Case 20
                        U_EnergyCostM2 = value
                    Case 21
                        V_EnergyCostM2 = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Read-write EnergyCostD for the selected slot, with the same 22-slot layout as
        ''' EnergyCost. Writes here feed PreviousEnergyCostD at the next index. If slots are filled
        ''' in ascending order, PreviousEnergyCostD at slot k sees the value just written for slot
        ''' k-1.
        ''' </summary>
        Public Property EnergyCostD() As Double
            Get
                ' Fallback of 0.0 for indexes outside 0 to 21.
                Dim Result As Double = 0.0
                Select Case SelectedIndex
                    Case 0
                        ' Slot 0 reads A_EnergyCostD, and from here each index moves one letter
                        ' on.
                        Result = A_EnergyCostD
                    Case 1
                        Result = B_EnergyCostD
                    Case 2
                        Result = C_EnergyCostD
                    Case 3
                        Result = D_EnergyCostD
                    Case 4
                        Result = E_EnergyCostD
                    Case 5
                        Result = F_EnergyCostD
                    Case 6
                        Result = G_EnergyCostD
                    Case 7
                        Result = H_EnergyCostD
                    Case 8
                        Result = I_EnergyCostD
                    Case 9
                        Result = J_EnergyCostD
                    Case 10
                        Result = K_EnergyCostD
                    Case 11
                        Result = L_EnergyCostD
                    Case 12
                        Result = M_EnergyCostD
                    Case 13
                        Result = N_EnergyCostD
                    Case 14
                        Result = O_EnergyCostD
                    Case 15
                        Result = P_EnergyCostD
                    Case 16
                        Result = Q_EnergyCostD
                    Case 17
                        Result = R_EnergyCostD
                    Case 18
                        Result = S_EnergyCostD
                    Case 19
                        Result = T_EnergyCostD
                    Case 20
                        Result = U_EnergyCostD
                    Case 21
                        Result = V_EnergyCostD
                End Select
                Return Result
            End Get
            Set(value As Double)
                ' Uses the same mapping as the getter, so setting and then getting at one index
                ' returns the value written.
                Select Case SelectedIndex
                    Case 0
                        A_EnergyCostD = value
                    Case 1
                        B_EnergyCostD = value
                    Case 2
                        C_EnergyCostD = value
                    Case 3
                        D_EnergyCostD = value
                    Case 4
                        E_EnergyCostD = value
                    Case 5
                        F_EnergyCostD = value
                    Case 6
                        G_EnergyCostD = value
                    Case 7
                        H_EnergyCostD = value
                    Case 8
                        I_EnergyCostD = value
                    Case 9
                        J_EnergyCostD = value
                    Case 10
                        K_EnergyCostD = value
                    Case 11
                        L_EnergyCostD = value
                    Case 12
                        M_EnergyCostD = value
                    Case 13
                        N_EnergyCostD = value
                    Case 14
                        O_EnergyCostD = value
                    Case 15
                        P_EnergyCostD = value
                    Case 16
                        Q_EnergyCostD = value
                    Case 17
                        R_EnergyCostD = value
                    Case 18
                        S_EnergyCostD = value
                    Case 19
                        T_EnergyCostD = value
                    Case 20
                        U_EnergyCostD = value
                    Case 21
                        V_EnergyCostD = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Read-write CostSaving for the selected slot, mapping 0 to A_CostSaving through 21 to
        ''' V_CostSaving. No Previous property reads CostSaving fields, and nothing here derives
        ''' them from the EnergyCost figures. The value therefore comes only from what the setter
        ''' was given.
        ''' </summary>
        Public Property CostSaving() As Double
            Get
                ' An unmapped index returns 0.0, which cannot be told apart from a slot whose
                ' saving is zero.
                Dim Result As Double = 0.0
                ' Unlike the Previous properties, this table is not shifted, so index 7 gives
                ' H_CostSaving.
                Select Case SelectedIndex
                    Case 0
                        Result = A_CostSaving
                    Case 1
                        Result = B_CostSaving
                    Case 2
                        Result = C_CostSaving
                    Case 3
                        Result = D_CostSaving
                    Case 4
                        Result = E_CostSaving
                    Case 5
                        Result = F_CostSaving
                    Case 6
                        Result = G_CostSaving
                    Case 7
                        Result = H_CostSaving
                    Case 8
                        Result = I_CostSaving
                    Case 9
                        Result = J_CostSaving
                    Case 10
                        Result = K_CostSaving
                    Case 11
                        Result = L_CostSaving
                    Case 12
                        Result = M_CostSaving
                    Case 13
                        Result = N_CostSaving
                    Case 14
                        Result = O_CostSaving
                    Case 15
                        Result = P_CostSaving
                    Case 16
                        Result = Q_CostSaving
                    Case 17
                        Result = R_CostSaving
                    Case 18
                        Result = S_CostSaving
                    Case 19
                        Result = T_CostSaving
                    Case 20
                        Result = U_CostSaving
                    Case 21
                        Result = V_CostSaving
                End Select
                ' Returns the chosen field's value, or the 0.0 set above if no Case matched.
                Return Result
            End Get
            Set(value As Double)
                ' For an index outside 0 to 21, the written saving is silently dropped.
                Select Case SelectedIndex
                    Case 0
                        A_CostSaving = value
                    Case 1
                        B_CostSaving = value
                    Case 2
                        C_CostSaving = value
                    Case 3
                        D_CostSaving = value
                    Case 4
                        E_CostSaving = value
                    Case 5
                        F_CostSaving = value
                    Case 6
                        G_CostSaving = value
                    Case 7
                        H_CostSaving = value
                    Case 8
                        I_CostSaving = value
                    Case 9
                        J_CostSaving = value
                    Case 10
                        K_CostSaving = value
                    Case 11
                        L_CostSaving = value
                    Case 12
                        M_CostSaving = value
                    Case 13
                        N_CostSaving = value
                    Case 14
                        O_CostSaving = value
                    Case 15
                        P_CostSaving = value
                    Case 16
                        Q_CostSaving = value
                    Case 17
                        R_CostSaving = value
                    Case 18
                        S_CostSaving = value
                    Case 19
                        T_CostSaving = value
                    Case 20
                        U_CostSaving = value
                    Case 21
                        V_CostSaving = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Read-write CostSavingM2 for the selected slot, using the same unshifted 22-slot table as
        ''' CostSaving. For instance, SelectedIndex 12 reads and writes M_CostSavingM2.
        ''' </summary>
        Public Property CostSavingM2() As Double
            Get
                ' 0.0 for any index without a Case.
                Dim Result As Double = 0.0
                Select Case SelectedIndex
                    Case 0
                        Result = A_CostSavingM2
                    Case 1
                        Result = B_CostSavingM2
                    Case 2
                        Result = C_CostSavingM2
                    Case 3
                        Result = D_CostSavingM2
                    Case 4
                        Result = E_CostSavingM2
                    Case 5
                        Result = F_CostSavingM2
                    Case 6
                        Result = G_CostSavingM2
                    Case 7
                        Result = H_CostSavingM2
                    Case 8
                        Result = I_CostSavingM2
                    Case 9
                        Result = J_CostSavingM2
                    Case 10
                        Result = K_CostSavingM2
                    Case 11
                        Result = L_CostSavingM2
                    Case 12
                        Result = M_CostSavingM2
                    Case 13
                        Result = N_CostSavingM2
                    Case 14
                        Result = O_CostSavingM2
                    Case 15
                        Result = P_CostSavingM2
                    Case 16
                        Result = Q_CostSavingM2
                    Case 17
                        Result = R_CostSavingM2
                    Case 18
                        Result = S_CostSavingM2
                    Case 19
                        Result = T_CostSavingM2
                    Case 20
                        Result = U_CostSavingM2
                    Case 21
                        Result = V_CostSavingM2
                End Select
                Return Result
            End Get
            Set(value As Double)
                ' The setter table must list the same letter for each index as the getter,
                ' otherwise a written value would reappear under a different slot.
                Select Case SelectedIndex
                    Case 0
                        A_CostSavingM2 = value
                    Case 1
                        B_CostSavingM2 = value
                    Case 2
                        C_CostSavingM2 = value
                    Case 3
                        D_CostSavingM2 = value
                    Case 4
                        E_CostSavingM2 = value
                    Case 5
                        F_CostSavingM2 = value
                    Case 6
                        G_CostSavingM2 = value
                    Case 7
                        H_CostSavingM2 = value
                    Case 8
                        I_CostSavingM2 = value
                    Case 9
                        J_CostSavingM2 = value
                    Case 10
                        K_CostSavingM2 = value
                    Case 11
                        L_CostSavingM2 = value
                    Case 12
                        M_CostSavingM2 = value
                    Case 13
                        N_CostSavingM2 = value
                    Case 14
                        O_CostSavingM2 = value
                    Case 15
                        P_CostSavingM2 = value
                    Case 16
                        Q_CostSavingM2 = value
                    Case 17
                        R_CostSavingM2 = value
                    Case 18
                        S_CostSavingM2 = value
                    Case 19
                        T_CostSavingM2 = value
                    Case 20
                        U_CostSavingM2 = value
                    Case 21
                        V_CostSavingM2 = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Read-write CostSavingD for the selected slot, where indexes 0 to 21 select A_CostSavingD
        ''' to V_CostSavingD in order.
        ''' </summary>
        Public Property CostSavingD() As Double
            Get
                ' Out-of-range fallback of 0.0.
                Dim Result As Double = 0.0
                Select Case SelectedIndex
                    Case 0
                        Result = A_CostSavingD
                    Case 1
                        Result = B_CostSavingD
                    Case 2
                        Result = C_CostSavingD
                    Case 3
                        Result = D_CostSavingD
                    Case 4
                        Result = E_CostSavingD
                    Case 5
                        Result = F_CostSavingD
                    Case 6
                        Result = G_CostSavingD
                    Case 7
                        Result = H_CostSavingD
                    Case 8
                        Result = I_CostSavingD
                    Case 9
                        Result = J_CostSavingD
                    Case 10
                        Result = K_CostSavingD
                    Case 11
                        Result = L_CostSavingD
                    Case 12
                        Result = M_CostSavingD
                    Case 13
                        Result = N_CostSavingD
                    Case 14
                        Result = O_CostSavingD
                    Case 15
                        Result = P_CostSavingD
                    Case 16
                        Result = Q_CostSavingD
                    Case 17
                        Result = R_CostSavingD
                    Case 18
                        Result = S_CostSavingD
                    Case 19
                        Result = T_CostSavingD
                    Case 20
                        Result = U_CostSavingD
                    Case 21
                        Result = V_CostSavingD
                End Select
                Return Result
            End Get
            Set(value As Double)
                ' Uses the same mapping as the getter, and a write at an unmapped index has no
                ' effect.
                Select Case SelectedIndex
                    Case 0
                        A_CostSavingD = value
                    Case 1
                        B_CostSavingD = value
                    Case 2
                        C_CostSavingD = value
                    Case 3
                        D_CostSavingD = value
                    Case 4
                        E_CostSavingD = value
                    Case 5
                        F_CostSavingD = value
                    Case 6
                        G_CostSavingD = value
                    Case 7
                        H_CostSavingD = value
                    Case 8
                        I_CostSavingD = value
                    Case 9
                        J_CostSavingD = value
                    Case 10
                        K_CostSavingD = value
                    Case 11
                        L_CostSavingD = value
                    Case 12
                        M_CostSavingD = value
                    Case 13
                        N_CostSavingD = value
                    Case 14
                        O_CostSavingD = value
                    Case 15
                        P_CostSavingD = value
                    Case 16
                        Q_CostSavingD = value
                    Case 17
                        R_CostSavingD = value
                    Case 18
                        S_CostSavingD = value
                    Case 19
                        T_CostSavingD = value
                    Case 20
                        U_CostSavingD = value
                    Case 21
                        V_CostSavingD = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Returns the EnergyCost of the slot before the selected one. It reads the same A_ to U_
        ''' fields that EnergyCost writes, plus Current_EnergyCost for index 0. With SelectedIndex
        ''' 4, EnergyCost gives E_EnergyCost and this gives D_EnergyCost, which is the value
        ''' EnergyCost stored when SelectedIndex was 3.
        ''' </summary>
        Public ReadOnly Property PreviousEnergyCost() As Double
            Get
                ' 0.0 when SelectedIndex has no Case.
                Dim Result As Double = 0.0
                ' Read-only, so the predecessor value can be changed only by selecting that slot's
                ' own index and writing EnergyCost.
                Select Case SelectedIndex
                    Case 0
                        ' Index 0 has no earlier lettered slot, so the Current_EnergyCost field
                        ' serves as its predecessor. None of the setters above write that field.
                        Result = Current_EnergyCost
                    Case 1
                        ' From index 1 on, this reads the field that EnergyCost reads at the index
                        ' one lower.
                        Result = A_EnergyCost
                    Case 2
                        Result = B_EnergyCost
                    Case 3
                        Result = C_EnergyCost
                    Case 4
                        Result = D_EnergyCost
                    Case 5
                        Result = E_EnergyCost
                    Case 6
                        Result = F_EnergyCost
                    Case 7
                        Result = G_EnergyCost
                    Case 8
                        Result = H_EnergyCost
                    Case 9
                        Result = I_EnergyCost
                    Case 10
                        Result = J_EnergyCost
                    Case 11
                        Result = K_EnergyCost
                    Case 12
                        Result = L_EnergyCost
                    Case 13
                        Result = M_EnergyCost
                    Case 14
                        Result = N_EnergyCost
                    Case 15
                        Result = O_EnergyCost
                    Case 16
                        Result = P_EnergyCost
                    Case 17
                        Result = Q_EnergyCost
                    Case 18
                        Result = R_EnergyCost
                    Case 19
                        Result = S_EnergyCost
                    Case 20
                        Result = T_EnergyCost
                    Case 21
                        ' The table ends at U_, so V_EnergyCost is never returned as a
                        ' predecessor.
                        Result = U_EnergyCost
                End Select
                Return Result
            End Get
        End Property

        ''' <summary>
        ''' Returns the EnergyCostM2 of the preceding slot, using the same one-step shift.
        ''' SelectedIndex 1 yields A_EnergyCostM2, the field that EnergyCostM2 reads and writes at
        ''' index 0.
        ''' </summary>
        Public ReadOnly Property PreviousEnergyCostM2() As Double
            Get
                ' 0.0 fallback for indexes outside 0 to 21.
                Dim Result As Double = 0.0
                Select Case SelectedIndex
                    Case 0
                        ' Index 0 reads Current_EnergyCostM2, which none of the setters above
                        ' write.
                        Result = Current_EnergyCostM2
                    Case 1
                        Result = A_EnergyCostM2
                    Case 2
                        Result = B_EnergyCostM2
                    Case 3
                        Result = C_EnergyCostM2
                    Case 4
                        Result = D_EnergyCostM2
                    Case 5
                        Result = E_EnergyCostM2
                    Case 6
                        Result = F_EnergyCostM2
                    Case 7
                        Result = G_EnergyCostM2
                    Case 8
                        Result = H_EnergyCostM2
                    Case 9
                        Result = I_EnergyCostM2
                    Case 10
                        Result = J_EnergyCostM2
                    Case 11
                        Result = K_EnergyCostM2
                    Case 12
                        Result = L_EnergyCostM2
                    Case 13
                        Result = M_EnergyCostM2
                    Case 14
                        Result = N_EnergyCostM2
                    Case 15
                        Result = O_EnergyCostM2
                    Case 16
                        Result = P_EnergyCostM2
                    Case 17
                        Result = Q_EnergyCostM2
                    Case 18
                        Result = R_EnergyCostM2
                    Case 19
                        Result = S_EnergyCostM2
                    Case 20
                        Result = T_EnergyCostM2
                    Case 21
                        Result = U_EnergyCostM2
                End Select
                Return Result
            End Get
        End Property

        ''' <summary>
        ''' Returns the EnergyCostD of the preceding slot, trailing the EnergyCostD table by one
        ''' index. At any SelectedIndex k the two properties therefore read neighbouring slots; at
        ''' index 21, for example, this reads U_EnergyCostD and EnergyCostD reads V_EnergyCostD.
        ''' </summary>
        Public ReadOnly Property PreviousEnergyCostD() As Double
            Get
                ' 0.0 when no Case matches.
                Dim Result As Double = 0.0
                Select Case SelectedIndex
                    Case 0
                        ' For slot 0, the Current_EnergyCostD field is used as its predecessor.
                        Result = Current_EnergyCostD
                    Case 1
                        Result = A_EnergyCostD
                    Case 2
                        Result = B_EnergyCostD
                    Case 3
                        Result = C_EnergyCostD
                    Case 4
                        Result = D_EnergyCostD
                    Case 5
                        Result = E_EnergyCostD
                    Case 6
                        Result = F_EnergyCostD
                    Case 7
                        Result = G_EnergyCostD
                    Case 8
                        Result = H_EnergyCostD
                    Case 9
                        Result = I_EnergyCostD
                    Case 10
                        Result = J_EnergyCostD
                    Case 11
                        Result = K_EnergyCostD
                    Case 12
                        Result = L_EnergyCostD
                    Case 13
                        Result = M_EnergyCostD
                    Case 14
                        Result = N_EnergyCostD
                    Case 15
                        Result = O_EnergyCostD
                    Case 16
                        Result = P_EnergyCostD
                    Case 17
                        Result = Q_EnergyCostD
                    Case 18
                        Result = R_EnergyCostD
                    Case 19
                        Result = S_EnergyCostD
                    Case 20
                        Result = T_EnergyCostD
                    Case 21
                        ' Last Case, keeping the one-index lag. Adding a slot to EnergyCostD needs
                        ' a matching Case here, one letter behind.
                        Result = U_EnergyCostD
                End Select
                Return Result
            End Get
        End Property

    End Structure

End Class
