' Keeps a set of per-slot result values and routes every read and write to one of 22
' letter-prefixed backing members, A_ through V_, picked by the structure's SelectedIndex. A
' caller sets SelectedIndex first and then reads or assigns PrimaryEnergy, PrimaryEnergyM2,
' PrimaryEnergyD, PEreduction, PEreductionM2, PEreductionD, IndicativeCost or Payback, and each
' one resolves to that slot's own member. The three read-only Previous properties resolve to the
' slot one step earlier, with the Current_ members standing before slot 0. Indexes outside 0 to 21
' make every getter return 0 and every setter do nothing, so the cursor must be in range before
' any access.
Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    Partial Public Structure sCarbonInHomes_Results
        ''' <summary>
        ''' SelectedIndex works as a shared cursor for every property in the structure. For example,
        ''' with SelectedIndex = 4 both the getter and the setter act on E_PrimaryEnergy, and
        ''' changing it to 5 moves them to F_PrimaryEnergy without copying any value. Because all
        ''' properties read the same cursor, at any moment they all refer to the same slot.
        ''' </summary>
        Public Property PrimaryEnergy() As Double
            Get
                ' The result is preset to 0 so that an index with no matching Case, such as -1 or
                ' 22, returns 0. A caller cannot tell that result apart from a slot that really
                ' holds 0.
                PrimaryEnergy = 0
                ' The mapping is positional: case n uses the letter at alphabet position n + 1, so
                ' 0 is A_, 3 is D_ and 21 is V_. A new slot would need a matching case here, in
                ' this setter and in every other property's getter and setter.
                Select Case Me.SelectedIndex
                    Case 0 : PrimaryEnergy = Me.A_PrimaryEnergy
                    Case 1 : PrimaryEnergy = Me.B_PrimaryEnergy
                    Case 2 : PrimaryEnergy = Me.C_PrimaryEnergy
                    Case 3 : PrimaryEnergy = Me.D_PrimaryEnergy
                    Case 4 : PrimaryEnergy = Me.E_PrimaryEnergy
                    Case 5 : PrimaryEnergy = Me.F_PrimaryEnergy
                    Case 6 : PrimaryEnergy = Me.G_PrimaryEnergy
                    Case 7 : PrimaryEnergy = Me.H_PrimaryEnergy
                    Case 8 : PrimaryEnergy = Me.I_PrimaryEnergy
                    Case 9 : PrimaryEnergy = Me.J_PrimaryEnergy
                    Case 10 : PrimaryEnergy = Me.K_PrimaryEnergy
                    Case 11 : PrimaryEnergy = Me.L_PrimaryEnergy
                    Case 12 : PrimaryEnergy = Me.M_PrimaryEnergy
                    Case 13 : PrimaryEnergy = Me.N_PrimaryEnergy
                    Case 14 : PrimaryEnergy = Me.O_PrimaryEnergy
                    Case 15 : PrimaryEnergy = Me.P_PrimaryEnergy
                    Case 16 : PrimaryEnergy = Me.Q_PrimaryEnergy
                    Case 17 : PrimaryEnergy = Me.R_PrimaryEnergy
                    Case 18 : PrimaryEnergy = Me.S_PrimaryEnergy
                    Case 19 : PrimaryEnergy = Me.T_PrimaryEnergy
                    Case 20 : PrimaryEnergy = Me.U_PrimaryEnergy
                    ' Index 21 is the highest slot. Any larger index falls through to the preset
                    ' 0.
                    Case 21 : PrimaryEnergy = Me.V_PrimaryEnergy
                End Select
            End Get
            Set(ByVal Value As Double)
                ' There is no Case Else, so an out-of-range SelectedIndex silently drops Value.
                ' Writing 50 at index 22 and then reading at index 22 gives 0. Since this is a
                ' Structure, the assignment changes only the instance the setter runs on.
                Select Case Me.SelectedIndex
                    ' The setter's cases mirror the getter's one for one. If one side were changed
                    ' without the other, a value written at some index would be read back from a
                    ' different member.
                    Case 0 : Me.A_PrimaryEnergy = Value
                    Case 1 : Me.B_PrimaryEnergy = Value
                    Case 2 : Me.C_PrimaryEnergy = Value
                    Case 3 : Me.D_PrimaryEnergy = Value
                    Case 4 : Me.E_PrimaryEnergy = Value
                    Case 5 : Me.F_PrimaryEnergy = Value
                    Case 6 : Me.G_PrimaryEnergy = Value
                    Case 7 : Me.H_PrimaryEnergy = Value
                    Case 8 : Me.I_PrimaryEnergy = Value
                    Case 9 : Me.J_PrimaryEnergy = Value
                    Case 10 : Me.K_PrimaryEnergy = Value
                    Case 11 : Me.L_PrimaryEnergy = Value
                    Case 12 : Me.M_PrimaryEnergy = Value
                    Case 13 : Me.N_PrimaryEnergy = Value
                    Case 14 : Me.O_PrimaryEnergy = Value
                    Case 15 : Me.P_PrimaryEnergy = Value
                    Case 16 : Me.Q_PrimaryEnergy = Value
                    Case 17 : Me.R_PrimaryEnergy = Value
                    Case 18 : Me.S_PrimaryEnergy = Value
                    Case 19 : Me.T_PrimaryEnergy = Value
                    Case 20 : Me.U_PrimaryEnergy = Value
                    ' V_PrimaryEnergy is reachable only at index 21. PreviousPrimaryEnergy never
                    ' returns it, because its cases stop at U_PrimaryEnergy.
                    Case 21 : Me.V_PrimaryEnergy = Value
                End Select
            End Set
        End Property
        ''' <summary>
        ''' Uses the same 22-way mapping as PrimaryEnergy but over its own _PrimaryEnergyM2 members.
        ''' The two properties hold independent values per slot: assigning PrimaryEnergy at index 2
        ''' leaves C_PrimaryEnergyM2 unchanged, and nothing here derives one from the other.
        ''' </summary>
        Public Property PrimaryEnergyM2() As Double
            Get
                ' Preset to 0 for the same reason as in PrimaryEnergy. An out-of-range index reads
                ' as 0 rather than raising an error.
                PrimaryEnergyM2 = 0
                ' The slot is chosen at call time, so reading this property before and after
                ' SelectedIndex changes can give two different values from one instance.
                Select Case Me.SelectedIndex
                    Case 0 : PrimaryEnergyM2 = Me.A_PrimaryEnergyM2
                    Case 1 : PrimaryEnergyM2 = Me.B_PrimaryEnergyM2
                    Case 2 : PrimaryEnergyM2 = Me.C_PrimaryEnergyM2
                    Case 3 : PrimaryEnergyM2 = Me.D_PrimaryEnergyM2
                    Case 4 : PrimaryEnergyM2 = Me.E_PrimaryEnergyM2
                    Case 5 : PrimaryEnergyM2 = Me.F_PrimaryEnergyM2
                    Case 6 : PrimaryEnergyM2 = Me.G_PrimaryEnergyM2
                    Case 7 : PrimaryEnergyM2 = Me.H_PrimaryEnergyM2
                    Case 8 : PrimaryEnergyM2 = Me.I_PrimaryEnergyM2
                    Case 9 : PrimaryEnergyM2 = Me.J_PrimaryEnergyM2
                    Case 10 : PrimaryEnergyM2 = Me.K_PrimaryEnergyM2
                    Case 11 : PrimaryEnergyM2 = Me.L_PrimaryEnergyM2
                    Case 12 : PrimaryEnergyM2 = Me.M_PrimaryEnergyM2
                    Case 13 : PrimaryEnergyM2 = Me.N_PrimaryEnergyM2
                    Case 14 : PrimaryEnergyM2 = Me.O_PrimaryEnergyM2
                    Case 15 : PrimaryEnergyM2 = Me.P_PrimaryEnergyM2
                    Case 16 : PrimaryEnergyM2 = Me.Q_PrimaryEnergyM2
                    Case 17 : PrimaryEnergyM2 = Me.R_PrimaryEnergyM2
                    Case 18 : PrimaryEnergyM2 = Me.S_PrimaryEnergyM2
                    Case 19 : PrimaryEnergyM2 = Me.T_PrimaryEnergyM2
                    Case 20 : PrimaryEnergyM2 = Me.U_PrimaryEnergyM2
                    Case 21 : PrimaryEnergyM2 = Me.V_PrimaryEnergyM2
                End Select
            End Get
            Set(ByVal Value As Double)
                ' Writes land in the member for the current index only. Setting PrimaryEnergyM2
                ' with SelectedIndex = 7 fills H_PrimaryEnergyM2 and leaves the other 21 slots as
                ' they were.
                Select Case Me.SelectedIndex
                    Case 0 : Me.A_PrimaryEnergyM2 = Value
                    Case 1 : Me.B_PrimaryEnergyM2 = Value
                    Case 2 : Me.C_PrimaryEnergyM2 = Value
                    Case 3 : Me.D_PrimaryEnergyM2 = Value
                    Case 4 : Me.E_PrimaryEnergyM2 = Value
                    Case 5 : Me.F_PrimaryEnergyM2 = Value
                    Case 6 : Me.G_PrimaryEnergyM2 = Value
                    Case 7 : Me.H_PrimaryEnergyM2 = Value
                    Case 8 : Me.I_PrimaryEnergyM2 = Value
                    Case 9 : Me.J_PrimaryEnergyM2 = Value
                    Case 10 : Me.K_PrimaryEnergyM2 = Value
                    Case 11 : Me.L_PrimaryEnergyM2 = Value
                    Case 12 : Me.M_PrimaryEnergyM2 = Value
                    Case 13 : Me.N_PrimaryEnergyM2 = Value
                    Case 14 : Me.O_PrimaryEnergyM2 = Value
                    Case 15 : Me.P_PrimaryEnergyM2 = Value
                    Case 16 : Me.Q_PrimaryEnergyM2 = Value
                    Case 17 : Me.R_PrimaryEnergyM2 = Value
                    Case 18 : Me.S_PrimaryEnergyM2 = Value
                    Case 19 : Me.T_PrimaryEnergyM2 = Value
                    Case 20 : Me.U_PrimaryEnergyM2 = Value
                    ' Index 21 writes V_PrimaryEnergyM2, which PreviousPrimaryEnergyM2 never
                    ' returns.
                    Case 21 : Me.V_PrimaryEnergyM2 = Value
                End Select
            End Set
        End Property
        ''' <summary>
        ''' A third parallel set of 22 members, _PrimaryEnergyD, uses the same index-to-letter rule.
        ''' Each slot's value is independent of the PrimaryEnergy and PrimaryEnergyM2 values in that
        ''' slot.
        ''' </summary>
        Public Property PrimaryEnergyD() As Double
            Get
                ' Defaults to 0 so an unselected or out-of-range cursor yields a number instead of
                ' an exception.
                PrimaryEnergyD = 0
                Select Case Me.SelectedIndex
                    Case 0 : PrimaryEnergyD = Me.A_PrimaryEnergyD
                    Case 1 : PrimaryEnergyD = Me.B_PrimaryEnergyD
                    Case 2 : PrimaryEnergyD = Me.C_PrimaryEnergyD
                    Case 3 : PrimaryEnergyD = Me.D_PrimaryEnergyD
                    Case 4 : PrimaryEnergyD = Me.E_PrimaryEnergyD
                    Case 5 : PrimaryEnergyD = Me.F_PrimaryEnergyD
                    Case 6 : PrimaryEnergyD = Me.G_PrimaryEnergyD
                    Case 7 : PrimaryEnergyD = Me.H_PrimaryEnergyD
                    Case 8 : PrimaryEnergyD = Me.I_PrimaryEnergyD
                    Case 9 : PrimaryEnergyD = Me.J_PrimaryEnergyD
                    Case 10 : PrimaryEnergyD = Me.K_PrimaryEnergyD
                    Case 11 : PrimaryEnergyD = Me.L_PrimaryEnergyD
                    Case 12 : PrimaryEnergyD = Me.M_PrimaryEnergyD
                    Case 13 : PrimaryEnergyD = Me.N_PrimaryEnergyD
                    Case 14 : PrimaryEnergyD = Me.O_PrimaryEnergyD
                    Case 15 : PrimaryEnergyD = Me.P_PrimaryEnergyD
                    Case 16 : PrimaryEnergyD = Me.Q_PrimaryEnergyD
                    Case 17 : PrimaryEnergyD = Me.R_PrimaryEnergyD
                    Case 18 : PrimaryEnergyD = Me.S_PrimaryEnergyD
                    Case 19 : PrimaryEnergyD = Me.T_PrimaryEnergyD
                    Case 20 : PrimaryEnergyD = Me.U_PrimaryEnergyD
                    Case 21 : PrimaryEnergyD = Me.V_PrimaryEnergyD
                End Select
            End Get
            Set(ByVal Value As Double)
                ' Like the other setters, this one ignores an out-of-range index. A value must be
                ' assigned while SelectedIndex is in the range 0 to 21, or it is lost.
                Select Case Me.SelectedIndex
                    Case 0 : Me.A_PrimaryEnergyD = Value
                    Case 1 : Me.B_PrimaryEnergyD = Value
                    Case 2 : Me.C_PrimaryEnergyD = Value
                    Case 3 : Me.D_PrimaryEnergyD = Value
                    Case 4 : Me.E_PrimaryEnergyD = Value
                    Case 5 : Me.F_PrimaryEnergyD = Value
                    Case 6 : Me.G_PrimaryEnergyD = Value
                    Case 7 : Me.H_PrimaryEnergyD = Value
                    Case 8 : Me.I_PrimaryEnergyD = Value
                    Case 9 : Me.J_PrimaryEnergyD = Value
                    Case 10 : Me.K_PrimaryEnergyD = Value
                    Case 11 : Me.L_PrimaryEnergyD = Value
                    Case 12 : Me.M_PrimaryEnergyD = Value
                    Case 13 : Me.N_PrimaryEnergyD = Value
                    Case 14 : Me.O_PrimaryEnergyD = Value
                    Case 15 : Me.P_PrimaryEnergyD = Value
                    Case 16 : Me.Q_PrimaryEnergyD = Value
                    Case 17 : Me.R_PrimaryEnergyD = Value
                    Case 18 : Me.S_PrimaryEnergyD = Value
                    Case 19 : Me.T_PrimaryEnergyD = Value
                    Case 20 : Me.U_PrimaryEnergyD = Value
                    Case 21 : Me.V_PrimaryEnergyD = Value
                End Select
            End Set
        End Property
        ''' <summary>
        ''' Read-only and shifted back by one slot. With SelectedIndex = 3 it returns
        ''' C_PrimaryEnergy while PrimaryEnergy returns D_PrimaryEnergy. It has no setter, so the
        ''' earlier slot's value changes only when that slot is selected and PrimaryEnergy is
        ''' assigned.
        ''' </summary>
        Public ReadOnly Property PreviousPrimaryEnergy() As Double
            Get
                ' Out-of-range indexes return 0, the same as in the non-Previous getters.
                PreviousPrimaryEnergy = 0
                Select Case Me.SelectedIndex
                    ' Slot 0 has no earlier lettered slot, so Current_PrimaryEnergy supplies its
                    ' preceding value. None of the properties here writes Current_PrimaryEnergy.
                    Case 0 : PreviousPrimaryEnergy = Me.Current_PrimaryEnergy
                    ' From index 1 onward the case uses the letter before the one PrimaryEnergy
                    ' uses. Index 1 gives A_ and index 2 gives B_.
                    Case 1 : PreviousPrimaryEnergy = Me.A_PrimaryEnergy
                    Case 2 : PreviousPrimaryEnergy = Me.B_PrimaryEnergy
                    Case 3 : PreviousPrimaryEnergy = Me.C_PrimaryEnergy
                    Case 4 : PreviousPrimaryEnergy = Me.D_PrimaryEnergy
                    Case 5 : PreviousPrimaryEnergy = Me.E_PrimaryEnergy
                    Case 6 : PreviousPrimaryEnergy = Me.F_PrimaryEnergy
                    Case 7 : PreviousPrimaryEnergy = Me.G_PrimaryEnergy
                    Case 8 : PreviousPrimaryEnergy = Me.H_PrimaryEnergy
                    Case 9 : PreviousPrimaryEnergy = Me.I_PrimaryEnergy
                    Case 10 : PreviousPrimaryEnergy = Me.J_PrimaryEnergy
                    Case 11 : PreviousPrimaryEnergy = Me.K_PrimaryEnergy
                    Case 12 : PreviousPrimaryEnergy = Me.L_PrimaryEnergy
                    Case 13 : PreviousPrimaryEnergy = Me.M_PrimaryEnergy
                    Case 14 : PreviousPrimaryEnergy = Me.N_PrimaryEnergy
                    Case 15 : PreviousPrimaryEnergy = Me.O_PrimaryEnergy
                    Case 16 : PreviousPrimaryEnergy = Me.P_PrimaryEnergy
                    Case 17 : PreviousPrimaryEnergy = Me.Q_PrimaryEnergy
                    Case 18 : PreviousPrimaryEnergy = Me.R_PrimaryEnergy
                    Case 19 : PreviousPrimaryEnergy = Me.S_PrimaryEnergy
                    Case 20 : PreviousPrimaryEnergy = Me.T_PrimaryEnergy
                    ' The last case returns U_PrimaryEnergy. An index of 22 returns 0, not
                    ' V_PrimaryEnergy, so the final slot never acts as a previous value.
                    Case 21 : PreviousPrimaryEnergy = Me.U_PrimaryEnergy
                End Select
            End Get
        End Property
        ''' <summary>
        ''' The same one-back shift applies to the _PrimaryEnergyM2 members. SelectedIndex 0 returns
        ''' Current_PrimaryEnergyM2, 1 returns A_PrimaryEnergyM2 and 21 returns U_PrimaryEnergyM2.
        ''' </summary>
        Public ReadOnly Property PreviousPrimaryEnergyM2() As Double
            Get
                PreviousPrimaryEnergyM2 = 0
                Select Case Me.SelectedIndex
                    ' Current_PrimaryEnergyM2 is read here, and none of the writable properties in
                    ' this structure sets it.
                    Case 0 : PreviousPrimaryEnergyM2 = Me.Current_PrimaryEnergyM2
                    Case 1 : PreviousPrimaryEnergyM2 = Me.A_PrimaryEnergyM2
                    Case 2 : PreviousPrimaryEnergyM2 = Me.B_PrimaryEnergyM2
                    Case 3 : PreviousPrimaryEnergyM2 = Me.C_PrimaryEnergyM2
                    Case 4 : PreviousPrimaryEnergyM2 = Me.D_PrimaryEnergyM2
                    Case 5 : PreviousPrimaryEnergyM2 = Me.E_PrimaryEnergyM2
                    Case 6 : PreviousPrimaryEnergyM2 = Me.F_PrimaryEnergyM2
                    Case 7 : PreviousPrimaryEnergyM2 = Me.G_PrimaryEnergyM2
                    Case 8 : PreviousPrimaryEnergyM2 = Me.H_PrimaryEnergyM2
                    Case 9 : PreviousPrimaryEnergyM2 = Me.I_PrimaryEnergyM2
                    Case 10 : PreviousPrimaryEnergyM2 = Me.J_PrimaryEnergyM2
                    Case 11 : PreviousPrimaryEnergyM2 = Me.K_PrimaryEnergyM2
                    Case 12 : PreviousPrimaryEnergyM2 = Me.L_PrimaryEnergyM2
                    Case 13 : PreviousPrimaryEnergyM2 = Me.M_PrimaryEnergyM2
                    Case 14 : PreviousPrimaryEnergyM2 = Me.N_PrimaryEnergyM2
                    Case 15 : PreviousPrimaryEnergyM2 = Me.O_PrimaryEnergyM2
                    Case 16 : PreviousPrimaryEnergyM2 = Me.P_PrimaryEnergyM2
                    Case 17 : PreviousPrimaryEnergyM2 = Me.Q_PrimaryEnergyM2
                    Case 18 : PreviousPrimaryEnergyM2 = Me.R_PrimaryEnergyM2
                    Case 19 : PreviousPrimaryEnergyM2 = Me.S_PrimaryEnergyM2
                    Case 20 : PreviousPrimaryEnergyM2 = Me.T_PrimaryEnergyM2
                    Case 21 : PreviousPrimaryEnergyM2 = Me.U_PrimaryEnergyM2
                End Select
            End Get
        End Property
        ''' <summary>
        ''' With Current_PrimaryEnergyD = 120 and A_PrimaryEnergyD = 100, index 0 gives
        ''' PreviousPrimaryEnergyD 120 and PrimaryEnergyD 100. At index 1, PreviousPrimaryEnergyD
        ''' gives 100, the value PrimaryEnergyD showed at index 0.
        ''' </summary>
        Public ReadOnly Property PreviousPrimaryEnergyD() As Double
            Get
                PreviousPrimaryEnergyD = 0
                Select Case Me.SelectedIndex
                    ' Index 0 reads Current_PrimaryEnergyD rather than any lettered slot.
                    Case 0 : PreviousPrimaryEnergyD = Me.Current_PrimaryEnergyD
                    Case 1 : PreviousPrimaryEnergyD = Me.A_PrimaryEnergyD
                    Case 2 : PreviousPrimaryEnergyD = Me.B_PrimaryEnergyD
                    Case 3 : PreviousPrimaryEnergyD = Me.C_PrimaryEnergyD
                    Case 4 : PreviousPrimaryEnergyD = Me.D_PrimaryEnergyD
                    Case 5 : PreviousPrimaryEnergyD = Me.E_PrimaryEnergyD
                    Case 6 : PreviousPrimaryEnergyD = Me.F_PrimaryEnergyD
                    Case 7 : PreviousPrimaryEnergyD = Me.G_PrimaryEnergyD
                    Case 8 : PreviousPrimaryEnergyD = Me.H_PrimaryEnergyD
                    Case 9 : PreviousPrimaryEnergyD = Me.I_PrimaryEnergyD
                    Case 10 : PreviousPrimaryEnergyD = Me.J_PrimaryEnergyD
                    Case 11 : PreviousPrimaryEnergyD = Me.K_PrimaryEnergyD
                    Case 12 : PreviousPrimaryEnergyD = Me.L_PrimaryEnergyD
                    Case 13 : PreviousPrimaryEnergyD = Me.M_PrimaryEnergyD
                    Case 14 : PreviousPrimaryEnergyD = Me.N_PrimaryEnergyD
                    Case 15 : PreviousPrimaryEnergyD = Me.O_PrimaryEnergyD
                    Case 16 : PreviousPrimaryEnergyD = Me.P_PrimaryEnergyD
                    Case 17 : PreviousPrimaryEnergyD = Me.Q_PrimaryEnergyD
                    Case 18 : PreviousPrimaryEnergyD = Me.R_PrimaryEnergyD
                    Case 19 : PreviousPrimaryEnergyD = Me.S_PrimaryEnergyD
                    Case 20 : PreviousPrimaryEnergyD = Me.T_PrimaryEnergyD
                    ' Index 21 returns U_PrimaryEnergyD. Anything above 21 falls through to the
                    ' preset 0.
                    Case 21 : PreviousPrimaryEnergyD = Me.U_PrimaryEnergyD
                End Select
            End Get
        End Property
        ''' <summary>
        ''' PEreduction has no Previous counterpart. Nothing here computes it from PrimaryEnergy or
        ''' PreviousPrimaryEnergy; each slot simply holds whatever was last assigned while that slot
        ''' was selected.
        ''' </summary>
        Public Property PEreduction() As Double
            Get
                ' The 0 default also covers a cursor that was never set to a valid slot.
                PEreduction = 0
                Select Case Me.SelectedIndex
                    Case 0 : PEreduction = Me.A_PEreduction
                    Case 1 : PEreduction = Me.B_PEreduction
                    Case 2 : PEreduction = Me.C_PEreduction
                    Case 3 : PEreduction = Me.D_PEreduction
                    Case 4 : PEreduction = Me.E_PEreduction
                    Case 5 : PEreduction = Me.F_PEreduction
                    Case 6 : PEreduction = Me.G_PEreduction
                    Case 7 : PEreduction = Me.H_PEreduction
                    Case 8 : PEreduction = Me.I_PEreduction
                    Case 9 : PEreduction = Me.J_PEreduction
                    Case 10 : PEreduction = Me.K_PEreduction
                    Case 11 : PEreduction = Me.L_PEreduction
                    Case 12 : PEreduction = Me.M_PEreduction
                    Case 13 : PEreduction = Me.N_PEreduction
                    Case 14 : PEreduction = Me.O_PEreduction
                    Case 15 : PEreduction = Me.P_PEreduction
                    Case 16 : PEreduction = Me.Q_PEreduction
                    Case 17 : PEreduction = Me.R_PEreduction
                    Case 18 : PEreduction = Me.S_PEreduction
                    Case 19 : PEreduction = Me.T_PEreduction
                    Case 20 : PEreduction = Me.U_PEreduction
                    Case 21 : PEreduction = Me.V_PEreduction
                End Select
            End Get
            Set(ByVal Value As Double)
                ' Assigning at index 0 stores into A_PEreduction. Current_ has no PEreduction
                ' member in this mapping, so no index reaches one.
                Select Case Me.SelectedIndex
                    Case 0 : Me.A_PEreduction = Value
                    Case 1 : Me.B_PEreduction = Value
                    Case 2 : Me.C_PEreduction = Value
                    Case 3 : Me.D_PEreduction = Value
                    Case 4 : Me.E_PEreduction = Value
                    Case 5 : Me.F_PEreduction = Value
                    Case 6 : Me.G_PEreduction = Value
                    Case 7 : Me.H_PEreduction = Value
                    Case 8 : Me.I_PEreduction = Value
                    Case 9 : Me.J_PEreduction = Value
                    Case 10 : Me.K_PEreduction = Value
                    Case 11 : Me.L_PEreduction = Value
                    Case 12 : Me.M_PEreduction = Value
                    Case 13 : Me.N_PEreduction = Value
                    Case 14 : Me.O_PEreduction = Value
                    Case 15 : Me.P_PEreduction = Value
                    Case 16 : Me.Q_PEreduction = Value
                    Case 17 : Me.R_PEreduction = Value
                    Case 18 : Me.S_PEreduction = Value
                    Case 19 : Me.T_PEreduction = Value
                    Case 20 : Me.U_PEreduction = Value
                    Case 21 : Me.V_PEreduction = Value
                End Select
            End Set
        End Property
        ''' <summary>
        ''' Its own 22 _PEreductionM2 members, indexed exactly like PEreduction, so one
        ''' SelectedIndex selects matching slots in both.
        ''' </summary>
        Public Property PEreductionM2() As Double
            Get
                ' Returns 0 for any index outside 0 to 21.
                PEreductionM2 = 0
                Select Case Me.SelectedIndex
                    Case 0 : PEreductionM2 = Me.A_PEreductionM2
                    Case 1 : PEreductionM2 = Me.B_PEreductionM2
                    Case 2 : PEreductionM2 = Me.C_PEreductionM2
                    Case 3 : PEreductionM2 = Me.D_PEreductionM2
                    Case 4 : PEreductionM2 = Me.E_PEreductionM2
                    Case 5 : PEreductionM2 = Me.F_PEreductionM2
                    Case 6 : PEreductionM2 = Me.G_PEreductionM2
                    Case 7 : PEreductionM2 = Me.H_PEreductionM2
                    Case 8 : PEreductionM2 = Me.I_PEreductionM2
                    Case 9 : PEreductionM2 = Me.J_PEreductionM2
                    Case 10 : PEreductionM2 = Me.K_PEreductionM2
                    Case 11 : PEreductionM2 = Me.L_PEreductionM2
                    Case 12 : PEreductionM2 = Me.M_PEreductionM2
                    Case 13 : PEreductionM2 = Me.N_PEreductionM2
                    Case 14 : PEreductionM2 = Me.O_PEreductionM2
                    Case 15 : PEreductionM2 = Me.P_PEreductionM2
                    Case 16 : PEreductionM2 = Me.Q_PEreductionM2
                    Case 17 : PEreductionM2 = Me.R_PEreductionM2
                    Case 18 : PEreductionM2 = Me.S_PEreductionM2
                    Case 19 : PEreductionM2 = Me.T_PEreductionM2
                    Case 20 : PEreductionM2 = Me.U_PEreductionM2
                    Case 21 : PEreductionM2 = Me.V_PEreductionM2
                End Select
            End Get
            Set(ByVal Value As Double)
                ' A write with an out-of-range cursor is discarded without error. Writing 5 at
                ' index -1 leaves all 22 members unchanged.
                Select Case Me.SelectedIndex
                    Case 0 : Me.A_PEreductionM2 = Value
                    Case 1 : Me.B_PEreductionM2 = Value
                    Case 2 : Me.C_PEreductionM2 = Value
                    Case 3 : Me.D_PEreductionM2 = Value
                    Case 4 : Me.E_PEreductionM2 = Value
                    Case 5 : Me.F_PEreductionM2 = Value
                    Case 6 : Me.G_PEreductionM2 = Value
                    Case 7 : Me.H_PEreductionM2 = Value
                    Case 8 : Me.I_PEreductionM2 = Value
                    Case 9 : Me.J_PEreductionM2 = Value
                    Case 10 : Me.K_PEreductionM2 = Value
                    Case 11 : Me.L_PEreductionM2 = Value
                    Case 12 : Me.M_PEreductionM2 = Value
                    Case 13 : Me.N_PEreductionM2 = Value
                    Case 14 : Me.O_PEreductionM2 = Value
                    Case 15 : Me.P_PEreductionM2 = Value
                    Case 16 : Me.Q_PEreductionM2 = Value
                    Case 17 : Me.R_PEreductionM2 = Value
                    Case 18 : Me.S_PEreductionM2 = Value
                    Case 19 : Me.T_PEreductionM2 = Value
                    Case 20 : Me.U_PEreductionM2 = Value
                    Case 21 : Me.V_PEreductionM2 = Value
                End Select
            End Set
        End Property
        ''' <summary>
        ''' The third reduction set, over the _PEreductionD members. As with the other reduction
        ''' properties, there is no matching Previous accessor.
        ''' </summary>
        Public Property PEreductionD() As Double
            Get
                ' Preset to 0 so the getter always returns a defined value.
                PEreductionD = 0
                Select Case Me.SelectedIndex
                    Case 0 : PEreductionD = Me.A_PEreductionD
                    Case 1 : PEreductionD = Me.B_PEreductionD
                    Case 2 : PEreductionD = Me.C_PEreductionD
                    Case 3 : PEreductionD = Me.D_PEreductionD
                    Case 4 : PEreductionD = Me.E_PEreductionD
                    Case 5 : PEreductionD = Me.F_PEreductionD
                    Case 6 : PEreductionD = Me.G_PEreductionD
                    Case 7 : PEreductionD = Me.H_PEreductionD
                    Case 8 : PEreductionD = Me.I_PEreductionD
                    Case 9 : PEreductionD = Me.J_PEreductionD
                    Case 10 : PEreductionD = Me.K_PEreductionD
                    Case 11 : PEreductionD = Me.L_PEreductionD
                    Case 12 : PEreductionD = Me.M_PEreductionD
                    Case 13 : PEreductionD = Me.N_PEreductionD
                    Case 14 : PEreductionD = Me.O_PEreductionD
                    Case 15 : PEreductionD = Me.P_PEreductionD
                    Case 16 : PEreductionD = Me.Q_PEreductionD
                    Case 17 : PEreductionD = Me.R_PEreductionD
                    Case 18 : PEreductionD = Me.S_PEreductionD
                    Case 19 : PEreductionD = Me.T_PEreductionD
                    Case 20 : PEreductionD = Me.U_PEreductionD
                    Case 21 : PEreductionD = Me.V_PEreductionD
                End Select
            End Get
            Set(ByVal Value As Double)
                ' Stores only into the member for the current slot. SelectedIndex = 10 writes
                ' K_PEreductionD.
                Select Case Me.SelectedIndex
                    Case 0 : Me.A_PEreductionD = Value
                    Case 1 : Me.B_PEreductionD = Value
                    Case 2 : Me.C_PEreductionD = Value
                    Case 3 : Me.D_PEreductionD = Value
                    Case 4 : Me.E_PEreductionD = Value
                    Case 5 : Me.F_PEreductionD = Value
                    Case 6 : Me.G_PEreductionD = Value
                    Case 7 : Me.H_PEreductionD = Value
                    Case 8 : Me.I_PEreductionD = Value
                    Case 9 : Me.J_PEreductionD = Value
                    Case 10 : Me.K_PEreductionD = Value
                    Case 11 : Me.L_PEreductionD = Value
                    Case 12 : Me.M_PEreductionD = Value
                    Case 13 : Me.N_PEreductionD = Value
                    Case 14 : Me.O_PEreductionD = Value
                    Case 15 : Me.P_PEreductionD = Value
                    Case 16 : Me.Q_PEreductionD = Value
                    Case 17 : Me.R_PEreductionD = Value
                    Case 18 : Me.S_PEreductionD = Value
                    Case 19 : Me.T_PEreductionD = Value
                    Case 20 : Me.U_PEreductionD = Value
                    Case 21 : Me.V_PEreductionD = Value
                End Select
            End Set
        End Property
        ''' <summary>
        ''' Holds one Double per slot in the _IndicativeCost members, selected by the same cursor.
        ''' It is independent of every energy and reduction value.
        ''' </summary>
        Public Property IndicativeCost() As Double
            Get
                ' Out-of-range indexes read as 0, so a zero result does not prove a cost was ever
                ' stored.
                IndicativeCost = 0
                Select Case Me.SelectedIndex
                    Case 0 : IndicativeCost = Me.A_IndicativeCost
                    Case 1 : IndicativeCost = Me.B_IndicativeCost
                    Case 2 : IndicativeCost = Me.C_IndicativeCost
                    Case 3 : IndicativeCost = Me.D_IndicativeCost
                    Case 4 : IndicativeCost = Me.E_IndicativeCost
                    Case 5 : IndicativeCost = Me.F_IndicativeCost
                    Case 6 : IndicativeCost = Me.G_IndicativeCost
                    Case 7 : IndicativeCost = Me.H_IndicativeCost
                    Case 8 : IndicativeCost = Me.I_IndicativeCost
                    Case 9 : IndicativeCost = Me.J_IndicativeCost
                    Case 10 : IndicativeCost = Me.K_IndicativeCost
                    Case 11 : IndicativeCost = Me.L_IndicativeCost
                    Case 12 : IndicativeCost = Me.M_IndicativeCost
                    Case 13 : IndicativeCost = Me.N_IndicativeCost
                    Case 14 : IndicativeCost = Me.O_IndicativeCost
                    Case 15 : IndicativeCost = Me.P_IndicativeCost
                    Case 16 : IndicativeCost = Me.Q_IndicativeCost
                    Case 17 : IndicativeCost = Me.R_IndicativeCost
                    Case 18 : IndicativeCost = Me.S_IndicativeCost
                    Case 19 : IndicativeCost = Me.T_IndicativeCost
                    Case 20 : IndicativeCost = Me.U_IndicativeCost
                    Case 21 : IndicativeCost = Me.V_IndicativeCost
                End Select
            End Get
            Set(ByVal Value As Double)
                ' With SelectedIndex = 21 the value goes to V_IndicativeCost. With 22 it is
                ' dropped.
                Select Case Me.SelectedIndex
                    Case 0 : Me.A_IndicativeCost = Value
                    Case 1 : Me.B_IndicativeCost = Value
                    Case 2 : Me.C_IndicativeCost = Value
                    Case 3 : Me.D_IndicativeCost = Value
                    Case 4 : Me.E_IndicativeCost = Value
                    Case 5 : Me.F_IndicativeCost = Value
                    Case 6 : Me.G_IndicativeCost = Value
                    Case 7 : Me.H_IndicativeCost = Value
                    Case 8 : Me.I_IndicativeCost = Value
                    Case 9 : Me.J_IndicativeCost = Value
                    Case 10 : Me.K_IndicativeCost = Value
                    Case 11 : Me.L_IndicativeCost = Value
                    Case 12 : Me.M_IndicativeCost = Value
                    Case 13 : Me.N_IndicativeCost = Value
                    Case 14 : Me.O_IndicativeCost = Value
                    Case 15 : Me.P_IndicativeCost = Value
                    Case 16 : Me.Q_IndicativeCost = Value
                    Case 17 : Me.R_IndicativeCost = Value
                    Case 18 : Me.S_IndicativeCost = Value
                    Case 19 : Me.T_IndicativeCost = Value
                    Case 20 : Me.U_IndicativeCost = Value
                    Case 21 : Me.V_IndicativeCost = Value
                End Select
            End Set
        End Property
        ''' <summary>
        ''' Per-slot Payback values in the _Payback members, using the same 0-to-21 letter mapping
        ''' as every other property. Nothing here calculates them from IndicativeCost or the
        ''' reduction values.
        ''' </summary>
        Public Property Payback() As Double
            Get
                ' The 0 default applies when SelectedIndex matches no case.
                Payback = 0
                Select Case Me.SelectedIndex
                    Case 0 : Payback = Me.A_Payback
                    Case 1 : Payback = Me.B_Payback
                    Case 2 : Payback = Me.C_Payback
                    Case 3 : Payback = Me.D_Payback
                    Case 4 : Payback = Me.E_Payback
                    Case 5 : Payback = Me.F_Payback
                    Case 6 : Payback = Me.G_Payback
                    Case 7 : Payback = Me.H_Payback
                    Case 8 : Payback = Me.I_Payback
                    Case 9 : Payback = Me.J_Payback
                    Case 10 : Payback = Me.K_Payback
                    Case 11 : Payback = Me.L_Payback
                    Case 12 : Payback = Me.M_Payback
                    Case 13 : Payback = Me.N_Payback
                    Case 14 : Payback = Me.O_Payback
                    Case 15 : Payback = Me.P_Payback
                    Case 16 : Payback = Me.Q_Payback
                    Case 17 : Payback = Me.R_Payback
                    Case 18 : Payback = Me.S_Payback
                    Case 19 : Payback = Me.T_Payback
                    Case 20 : Payback = Me.U_Payback
                    Case 21 : Payback = Me.V_Payback
                End Select
            End Get
            Set(ByVal Value As Double)
                ' The last setter follows the shared rule: an in-range index writes exactly one
                ' member and an out-of-range index writes nothing.
                Select Case Me.SelectedIndex
                    Case 0 : Me.A_Payback = Value
                    Case 1 : Me.B_Payback = Value
                    Case 2 : Me.C_Payback = Value
                    Case 3 : Me.D_Payback = Value
                    Case 4 : Me.E_Payback = Value
                    Case 5 : Me.F_Payback = Value
                    Case 6 : Me.G_Payback = Value
                    Case 7 : Me.H_Payback = Value
                    Case 8 : Me.I_Payback = Value
                    Case 9 : Me.J_Payback = Value
                    Case 10 : Me.K_Payback = Value
                    Case 11 : Me.L_Payback = Value
                    Case 12 : Me.M_Payback = Value
                    Case 13 : Me.N_Payback = Value
                    Case 14 : Me.O_Payback = Value
                    Case 15 : Me.P_Payback = Value
                    Case 16 : Me.Q_Payback = Value
                    Case 17 : Me.R_Payback = Value
                    Case 18 : Me.S_Payback = Value
                    Case 19 : Me.T_Payback = Value
                    Case 20 : Me.U_Payback = Value
                    ' Index 21, V_Payback, is the final slot. No property here reads or writes
                    ' past V_.
                    Case 21 : Me.V_Payback = Value
                End Select
            End Set
        End Property
    End Structure

End Class
