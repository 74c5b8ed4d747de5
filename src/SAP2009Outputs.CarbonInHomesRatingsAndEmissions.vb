' Gives the results structure one set of per-slot accessors. Each property reads or writes one of
' twenty-two parallel field groups, prefixed A_ through V_, chosen by the current value of
' SelectedIndex. Callers set SelectedIndex once and then use SAPchange, EIvalue, EIrating, EIband,
' EIchange and the CO2 properties without naming a slot. Index n maps to the (n+1)th letter, so 0
' selects the A_ fields and 21 the V_ fields. When SelectedIndex falls outside 0 to 21, every
' getter returns its type's default (0.0, 0 or Nothing) and every setter discards its value.
' PreviousEIvalue is the one read that looks one slot back, falling back to Current_EIvalue at
' slot 0, so the EIvalue of slot n and slot n-1 can both be read under one selection.
Imports System.Math
Imports RdSAP2009_991.Constants
Imports RdSAP2009_991.General

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations
    Partial Public Structure sCarbonInHomes_Results

        ''' <summary>
        ''' SAPchange resolves the slot on every access rather than remembering it, so changing
        ''' SelectedIndex between a write and a read makes the read come from a different field. For
        ''' example, writing 4.5 with SelectedIndex = 2 stores into C_SAPchange, and reading after
        ''' switching to 3 returns D_SAPchange instead.
        ''' </summary>
        Public Property SAPchange As Double
            Get
                ' Starting ret at 0.0 is what yields the zero result for an index with no matching
                ' Case, because this Select Case has no Case Else and simply falls through.
                Dim ret As Double = 0.0
                ' The Case labels run 0 to 21 in order. Adding a slot means adding a Case here, in
                ' this setter and in every other property; otherwise the new index reads as zero
                ' and ignores writes.
                Select Case SelectedIndex
                    Case 0 : ret = A_SAPchange
                    Case 1 : ret = B_SAPchange
                    Case 2 : ret = C_SAPchange
                    Case 3 : ret = D_SAPchange
                    Case 4 : ret = E_SAPchange
                    Case 5 : ret = F_SAPchange
                    Case 6 : ret = G_SAPchange
                    Case 7 : ret = H_SAPchange
                    Case 8 : ret = I_SAPchange
                    Case 9 : ret = J_SAPchange
                    Case 10 : ret = K_SAPchange
                    Case 11 : ret = L_SAPchange
                    Case 12 : ret = M_SAPchange
                    Case 13 : ret = N_SAPchange
                    Case 14 : ret = O_SAPchange
                    Case 15 : ret = P_SAPchange
                    Case 16 : ret = Q_SAPchange
                    Case 17 : ret = R_SAPchange
                    Case 18 : ret = S_SAPchange
                    Case 19 : ret = T_SAPchange
                    Case 20 : ret = U_SAPchange
                    ' Case 21 is the last slot, so an index of 22 matches nothing and leaves ret
                    ' at 0.0.
                    Case 21 : ret = V_SAPchange
                End Select
                Return ret
            End Get
            Set(value As Double)
                ' The setter uses the same index-to-field map as the getter, so a value written
                ' under one SelectedIndex is read back only under that same index. With no Case
                ' Else, an out-of-range index turns the assignment into a silent no-op rather than
                ' an error. Because this is a Structure, the write lands only in the instance the
                ' property is called on.
                Select Case SelectedIndex
                    Case 0 : A_SAPchange = value
                    Case 1 : B_SAPchange = value
                    Case 2 : C_SAPchange = value
                    Case 3 : D_SAPchange = value
                    Case 4 : E_SAPchange = value
                    Case 5 : F_SAPchange = value
                    Case 6 : G_SAPchange = value
                    Case 7 : H_SAPchange = value
                    Case 8 : I_SAPchange = value
                    Case 9 : J_SAPchange = value
                    Case 10 : K_SAPchange = value
                    Case 11 : L_SAPchange = value
                    Case 12 : M_SAPchange = value
                    Case 13 : N_SAPchange = value
                    Case 14 : O_SAPchange = value
                    Case 15 : P_SAPchange = value
                    Case 16 : Q_SAPchange = value
                    Case 17 : R_SAPchange = value
                    Case 18 : S_SAPchange = value
                    Case 19 : T_SAPchange = value
                    Case 20 : U_SAPchange = value
                    Case 21 : V_SAPchange = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' EIvalue follows the same slot map. Its A_ through U_ fields are also the ones
        ''' PreviousEIvalue reads, offset by one, so each value written here doubles as the previous
        ''' value for the slot that follows.
        ''' </summary>
        Public Property EIvalue As Double
            Get
                ' A zero returned here cannot be told apart from a stored zero, so a caller that
                ' needs to know whether the slot was valid has to check SelectedIndex itself.
                Dim ret As Double = 0.0
                Select Case SelectedIndex
                    Case 0 : ret = A_EIvalue
                    Case 1 : ret = B_EIvalue
                    Case 2 : ret = C_EIvalue
                    Case 3 : ret = D_EIvalue
                    Case 4 : ret = E_EIvalue
                    Case 5 : ret = F_EIvalue
                    Case 6 : ret = G_EIvalue
                    Case 7 : ret = H_EIvalue
                    Case 8 : ret = I_EIvalue
                    Case 9 : ret = J_EIvalue
                    Case 10 : ret = K_EIvalue
                    Case 11 : ret = L_EIvalue
                    Case 12 : ret = M_EIvalue
                    Case 13 : ret = N_EIvalue
                    Case 14 : ret = O_EIvalue
                    Case 15 : ret = P_EIvalue
                    Case 16 : ret = Q_EIvalue
                    Case 17 : ret = R_EIvalue
                    Case 18 : ret = S_EIvalue
                    Case 19 : ret = T_EIvalue
                    Case 20 : ret = U_EIvalue
                    Case 21 : ret = V_EIvalue
                End Select
                Return ret
            End Get
            Set(value As Double)
                ' Writing EIvalue for slot n also changes what PreviousEIvalue returns when slot
                ' n+1 is selected. For example, with SelectedIndex = 4 a write goes to E_EIvalue,
                ' which PreviousEIvalue reads once SelectedIndex becomes 5.
                Select Case SelectedIndex
                    Case 0 : A_EIvalue = value
                    Case 1 : B_EIvalue = value
                    Case 2 : C_EIvalue = value
                    Case 3 : D_EIvalue = value
                    Case 4 : E_EIvalue = value
                    Case 5 : F_EIvalue = value
                    Case 6 : G_EIvalue = value
                    Case 7 : H_EIvalue = value
                    Case 8 : I_EIvalue = value
                    Case 9 : J_EIvalue = value
                    Case 10 : K_EIvalue = value
                    Case 11 : L_EIvalue = value
                    Case 12 : M_EIvalue = value
                    Case 13 : N_EIvalue = value
                    Case 14 : O_EIvalue = value
                    Case 15 : P_EIvalue = value
                    Case 16 : Q_EIvalue = value
                    Case 17 : R_EIvalue = value
                    Case 18 : S_EIvalue = value
                    Case 19 : T_EIvalue = value
                    Case 20 : U_EIvalue = value
                    Case 21 : V_EIvalue = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' PreviousEIvalue is read-only and gets its result purely from the selection: it returns
        ''' the EIvalue field one letter before the current slot. With SelectedIndex = 3 it reads
        ''' C_EIvalue while EIvalue reads D_EIvalue. There is no setter; the field it reads is
        ''' written through EIvalue under the preceding index.
        ''' </summary>
        Public ReadOnly Property PreviousEIvalue As Double
            Get
                ' Outside 0 to 21 no Case matches, so the result is 0.0, as with the other
                ' getters.
                Dim ret As Double = 0.0
                Select Case SelectedIndex
                    ' Slot 0 has no earlier lettered slot, so its previous value comes from
                    ' Current_EIvalue, a separate field that none of the properties here write.
                    Case 0 : ret = Current_EIvalue
                    Case 1 : ret = A_EIvalue
                    Case 2 : ret = B_EIvalue
                    Case 3 : ret = C_EIvalue
                    Case 4 : ret = D_EIvalue
                    Case 5 : ret = E_EIvalue
                    Case 6 : ret = F_EIvalue
                    Case 7 : ret = G_EIvalue
                    Case 8 : ret = H_EIvalue
                    Case 9 : ret = I_EIvalue
                    Case 10 : ret = J_EIvalue
                    Case 11 : ret = K_EIvalue
                    Case 12 : ret = L_EIvalue
                    Case 13 : ret = M_EIvalue
                    Case 14 : ret = N_EIvalue
                    Case 15 : ret = O_EIvalue
                    Case 16 : ret = P_EIvalue
                    Case 17 : ret = Q_EIvalue
                    Case 18 : ret = R_EIvalue
                    Case 19 : ret = S_EIvalue
                    Case 20 : ret = T_EIvalue
                    ' The last Case maps 21 to U_EIvalue, so V_EIvalue, the final slot's value, is
                    ' never returned as a previous value.
                    Case 21 : ret = U_EIvalue
                End Select
                Return ret
            End Get
        End Property

        ''' <summary>
        ''' EIrating is the only Integer-typed accessor here, so an out-of-range read returns 0
        ''' rather than 0.0. Assigned values are stored as given, with no range check or rounding in
        ''' either direction.
        ''' </summary>
        Public Property EIrating As Integer
            Get
                Dim ret As Integer = 0
                Select Case SelectedIndex
                    Case 0 : ret = A_EIrating
                    Case 1 : ret = B_EIrating
                    Case 2 : ret = C_EIrating
                    Case 3 : ret = D_EIrating
                    Case 4 : ret = E_EIrating
                    Case 5 : ret = F_EIrating
                    Case 6 : ret = G_EIrating
                    Case 7 : ret = H_EIrating
                    Case 8 : ret = I_EIrating
                    Case 9 : ret = J_EIrating
                    Case 10 : ret = K_EIrating
                    Case 11 : ret = L_EIrating
                    Case 12 : ret = M_EIrating
                    Case 13 : ret = N_EIrating
                    Case 14 : ret = O_EIrating
                    Case 15 : ret = P_EIrating
                    Case 16 : ret = Q_EIrating
                    Case 17 : ret = R_EIrating
                    Case 18 : ret = S_EIrating
                    Case 19 : ret = T_EIrating
                    Case 20 : ret = U_EIrating
                    Case 21 : ret = V_EIrating
                End Select
                Return ret
            End Get
            Set(value As Integer)
                ' An out-of-range write is dropped just as with the Double properties; for
                ' example, setting EIrating to 72 with SelectedIndex = -1 changes no field.
                Select Case SelectedIndex
                    Case 0 : A_EIrating = value
                    Case 1 : B_EIrating = value
                    Case 2 : C_EIrating = value
                    Case 3 : D_EIrating = value
                    Case 4 : E_EIrating = value
                    Case 5 : F_EIrating = value
                    Case 6 : G_EIrating = value
                    Case 7 : H_EIrating = value
                    Case 8 : I_EIrating = value
                    Case 9 : J_EIrating = value
                    Case 10 : K_EIrating = value
                    Case 11 : L_EIrating = value
                    Case 12 : M_EIrating = value
                    Case 13 : N_EIrating = value
                    Case 14 : O_EIrating = value
                    Case 15 : P_EIrating = value
                    Case 16 : Q_EIrating = value
                    Case 17 : R_EIrating = value
                    Case 18 : S_EIrating = value
                    Case 19 : T_EIrating = value
                    Case 20 : U_EIrating = value
                    Case 21 : V_EIrating = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' EIband is the only reference-typed accessor. For an unmatched index, and for a slot
        ''' whose field was never assigned, the value returned is Nothing rather than an empty
        ''' string, so code that formats or compares the band should allow for Nothing.
        ''' </summary>
        Public Property EIband As String
            Get
                ' Nothing here, not an empty string, is the result whenever SelectedIndex matches
                ' no Case.
                Dim ret As String = Nothing
                Select Case SelectedIndex
                    Case 0 : ret = A_EIband
                    Case 1 : ret = B_EIband
                    Case 2 : ret = C_EIband
                    Case 3 : ret = D_EIband
                    Case 4 : ret = E_EIband
                    Case 5 : ret = F_EIband
                    Case 6 : ret = G_EIband
                    Case 7 : ret = H_EIband
                    Case 8 : ret = I_EIband
                    Case 9 : ret = J_EIband
                    Case 10 : ret = K_EIband
                    Case 11 : ret = L_EIband
                    Case 12 : ret = M_EIband
                    Case 13 : ret = N_EIband
                    Case 14 : ret = O_EIband
                    Case 15 : ret = P_EIband
                    Case 16 : ret = Q_EIband
                    Case 17 : ret = R_EIband
                    Case 18 : ret = S_EIband
                    Case 19 : ret = T_EIband
                    Case 20 : ret = U_EIband
                    Case 21 : ret = V_EIband
                End Select
                Return ret
            End Get
            Set(value As String)
                ' The string is stored exactly as given, with no trimming, case change or
                ' validation, so a band written in lower case reads back in lower case.
                Select Case SelectedIndex
                    Case 0 : A_EIband = value
                    Case 1 : B_EIband = value
                    Case 2 : C_EIband = value
                    Case 3 : D_EIband = value
                    Case 4 : E_EIband = value
                    Case 5 : F_EIband = value
                    Case 6 : G_EIband = value
                    Case 7 : H_EIband = value
                    Case 8 : I_EIband = value
                    Case 9 : J_EIband = value
                    Case 10 : K_EIband = value
                    Case 11 : L_EIband = value
                    Case 12 : M_EIband = value
                    Case 13 : N_EIband = value
                    Case 14 : O_EIband = value
                    Case 15 : P_EIband = value
                    Case 16 : Q_EIband = value
                    Case 17 : R_EIband = value
                    Case 18 : S_EIband = value
                    Case 19 : T_EIband = value
                    Case 20 : U_EIband = value
                    Case 21 : V_EIband = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' EIchange is a stored value, not computed from EIvalue and PreviousEIvalue. Whatever is
        ''' assigned under a slot is what is read back, even if it differs from the difference of
        ''' those two reads.
        ''' </summary>
        Public Property EIchange As Double
            Get
                Dim ret As Double = 0.0
                Select Case SelectedIndex
                    Case 0 : ret = A_EIchange
                    Case 1 : ret = B_EIchange
                    Case 2 : ret = C_EIchange
                    Case 3 : ret = D_EIchange
                    Case 4 : ret = E_EIchange
                    Case 5 : ret = F_EIchange
                    Case 6 : ret = G_EIchange
                    Case 7 : ret = H_EIchange
                    Case 8 : ret = I_EIchange
                    Case 9 : ret = J_EIchange
                    Case 10 : ret = K_EIchange
                    Case 11 : ret = L_EIchange
                    Case 12 : ret = M_EIchange
                    Case 13 : ret = N_EIchange
                    Case 14 : ret = O_EIchange
                    Case 15 : ret = P_EIchange
                    Case 16 : ret = Q_EIchange
                    Case 17 : ret = R_EIchange
                    Case 18 : ret = S_EIchange
                    Case 19 : ret = T_EIchange
                    Case 20 : ret = U_EIchange
                    Case 21 : ret = V_EIchange
                End Select
                Return ret
            End Get
            Set(value As Double)
                ' For example, with SelectedIndex = 10 this writes K_EIchange, and a later read
                ' with SelectedIndex = 10 returns it unchanged.
                Select Case SelectedIndex
                    Case 0 : A_EIchange = value
                    Case 1 : B_EIchange = value
                    Case 2 : C_EIchange = value
                    Case 3 : D_EIchange = value
                    Case 4 : E_EIchange = value
                    Case 5 : F_EIchange = value
                    Case 6 : G_EIchange = value
                    Case 7 : H_EIchange = value
                    Case 8 : I_EIchange = value
                    Case 9 : J_EIchange = value
                    Case 10 : K_EIchange = value
                    Case 11 : L_EIchange = value
                    Case 12 : M_EIchange = value
                    Case 13 : N_EIchange = value
                    Case 14 : O_EIchange = value
                    Case 15 : P_EIchange = value
                    Case 16 : Q_EIchange = value
                    Case 17 : R_EIchange = value
                    Case 18 : S_EIchange = value
                    Case 19 : T_EIchange = value
                    Case 20 : U_EIchange = value
                    Case 21 : V_EIchange = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' CO2emissions, CO2emissionsM2 and CO2emissionsD are three independent field families.
        ''' Setting one neither derives nor updates the others, so each must be assigned for the
        ''' slot it belongs to.
        ''' </summary>
        Public Property CO2emissions As Double
            Get
                Dim ret As Double = 0.0
                Select Case SelectedIndex
                    Case 0 : ret = A_CO2emissions
                    Case 1 : ret = B_CO2emissions
                    Case 2 : ret = C_CO2emissions
                    Case 3 : ret = D_CO2emissions
                    Case 4 : ret = E_CO2emissions
                    Case 5 : ret = F_CO2emissions
                    Case 6 : ret = G_CO2emissions
                    Case 7 : ret = H_CO2emissions
                    Case 8 : ret = I_CO2emissions
                    Case 9 : ret = J_CO2emissions
                    Case 10 : ret = K_CO2emissions
                    Case 11 : ret = L_CO2emissions
                    Case 12 : ret = M_CO2emissions
                    Case 13 : ret = N_CO2emissions
                    Case 14 : ret = O_CO2emissions
                    Case 15 : ret = P_CO2emissions
                    Case 16 : ret = Q_CO2emissions
                    Case 17 : ret = R_CO2emissions
                    Case 18 : ret = S_CO2emissions
                    Case 19 : ret = T_CO2emissions
                    Case 20 : ret = U_CO2emissions
                    Case 21 : ret = V_CO2emissions
                End Select
                Return ret
            End Get
            Set(value As Double)
                ' The write follows the slot map exactly, so with SelectedIndex = 7 it lands in
                ' H_CO2emissions. A caller filling several slots must change SelectedIndex before
                ' each write, or every value overwrites the same field.
                Select Case SelectedIndex
                    Case 0 : A_CO2emissions = value
                    Case 1 : B_CO2emissions = value
                    Case 2 : C_CO2emissions = value
                    Case 3 : D_CO2emissions = value
                    Case 4 : E_CO2emissions = value
                    Case 5 : F_CO2emissions = value
                    Case 6 : G_CO2emissions = value
                    Case 7 : H_CO2emissions = value
                    Case 8 : I_CO2emissions = value
                    Case 9 : J_CO2emissions = value
                    Case 10 : K_CO2emissions = value
                    Case 11 : L_CO2emissions = value
                    Case 12 : M_CO2emissions = value
                    Case 13 : N_CO2emissions = value
                    Case 14 : O_CO2emissions = value
                    Case 15 : P_CO2emissions = value
                    Case 16 : Q_CO2emissions = value
                    Case 17 : R_CO2emissions = value
                    Case 18 : S_CO2emissions = value
                    Case 19 : T_CO2emissions = value
                    Case 20 : U_CO2emissions = value
                    Case 21 : V_CO2emissions = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Nothing in this accessor relates CO2emissionsM2 to CO2emissions; it is stored and
        ''' returned as given, per slot.
        ''' </summary>
        Public Property CO2emissionsM2 As Double
            Get
                Dim ret As Double = 0.0
                Select Case SelectedIndex
                    Case 0 : ret = A_CO2emissionsM2
                    Case 1 : ret = B_CO2emissionsM2
                    Case 2 : ret = C_CO2emissionsM2
                    Case 3 : ret = D_CO2emissionsM2
                    Case 4 : ret = E_CO2emissionsM2
                    Case 5 : ret = F_CO2emissionsM2
                    Case 6 : ret = G_CO2emissionsM2
                    Case 7 : ret = H_CO2emissionsM2
                    Case 8 : ret = I_CO2emissionsM2
                    Case 9 : ret = J_CO2emissionsM2
                    Case 10 : ret = K_CO2emissionsM2
                    Case 11 : ret = L_CO2emissionsM2
                    Case 12 : ret = M_CO2emissionsM2
                    Case 13 : ret = N_CO2emissionsM2
                    Case 14 : ret = O_CO2emissionsM2
                    Case 15 : ret = P_CO2emissionsM2
                    Case 16 : ret = Q_CO2emissionsM2
                    Case 17 : ret = R_CO2emissionsM2
                    Case 18 : ret = S_CO2emissionsM2
                    Case 19 : ret = T_CO2emissionsM2
                    Case 20 : ret = U_CO2emissionsM2
                    Case 21 : ret = V_CO2emissionsM2
                End Select
                Return ret
            End Get
            Set(value As Double)
                ' The blank line before End Set carries no behaviour. Like the other setters, this
                ' one drops writes for indexes outside 0 to 21.
                Select Case SelectedIndex
                    Case 0 : A_CO2emissionsM2 = value
                    Case 1 : B_CO2emissionsM2 = value
                    Case 2 : C_CO2emissionsM2 = value
                    Case 3 : D_CO2emissionsM2 = value
                    Case 4 : E_CO2emissionsM2 = value
                    Case 5 : F_CO2emissionsM2 = value
                    Case 6 : G_CO2emissionsM2 = value
                    Case 7 : H_CO2emissionsM2 = value
                    Case 8 : I_CO2emissionsM2 = value
                    Case 9 : J_CO2emissionsM2 = value
                    Case 10 : K_CO2emissionsM2 = value
                    Case 11 : L_CO2emissionsM2 = value
                    Case 12 : M_CO2emissionsM2 = value
                    Case 13 : N_CO2emissionsM2 = value
                    Case 14 : O_CO2emissionsM2 = value
                    Case 15 : P_CO2emissionsM2 = value
                    Case 16 : Q_CO2emissionsM2 = value
                    Case 17 : R_CO2emissionsM2 = value
                    Case 18 : S_CO2emissionsM2 = value
                    Case 19 : T_CO2emissionsM2 = value
                    Case 20 : U_CO2emissionsM2 = value
                    Case 21 : V_CO2emissionsM2 = value
                End Select

            End Set
        End Property

        ''' <summary>
        ''' CO2emissionsD has its own per-slot fields and follows the same A-to-V mapping; for
        ''' example, index 21 reads V_CO2emissionsD and index 0 reads A_CO2emissionsD.
        ''' </summary>
        Public Property CO2emissionsD As Double
            Get
                Dim ret As Double = 0.0
                Select Case SelectedIndex
                    Case 0 : ret = A_CO2emissionsD
                    Case 1 : ret = B_CO2emissionsD
                    Case 2 : ret = C_CO2emissionsD
                    Case 3 : ret = D_CO2emissionsD
                    Case 4 : ret = E_CO2emissionsD
                    Case 5 : ret = F_CO2emissionsD
                    Case 6 : ret = G_CO2emissionsD
                    Case 7 : ret = H_CO2emissionsD
                    Case 8 : ret = I_CO2emissionsD
                    Case 9 : ret = J_CO2emissionsD
                    Case 10 : ret = K_CO2emissionsD
                    Case 11 : ret = L_CO2emissionsD
                    Case 12 : ret = M_CO2emissionsD
                    Case 13 : ret = N_CO2emissionsD
                    Case 14 : ret = O_CO2emissionsD
                    Case 15 : ret = P_CO2emissionsD
                    Case 16 : ret = Q_CO2emissionsD
                    Case 17 : ret = R_CO2emissionsD
                    Case 18 : ret = S_CO2emissionsD
                    Case 19 : ret = T_CO2emissionsD
                    Case 20 : ret = U_CO2emissionsD
                    Case 21 : ret = V_CO2emissionsD
                End Select
                Return ret
            End Get
            Set(value As Double)
                ' Writing here does not touch CO2emissions or CO2emissionsM2 for the same slot,
                ' even though all three share the index.
                Select Case SelectedIndex
                    Case 0 : A_CO2emissionsD = value
                    Case 1 : B_CO2emissionsD = value
                    Case 2 : C_CO2emissionsD = value
                    Case 3 : D_CO2emissionsD = value
                    Case 4 : E_CO2emissionsD = value
                    Case 5 : F_CO2emissionsD = value
                    Case 6 : G_CO2emissionsD = value
                    Case 7 : H_CO2emissionsD = value
                    Case 8 : I_CO2emissionsD = value
                    Case 9 : J_CO2emissionsD = value
                    Case 10 : K_CO2emissionsD = value
                    Case 11 : L_CO2emissionsD = value
                    Case 12 : M_CO2emissionsD = value
                    Case 13 : N_CO2emissionsD = value
                    Case 14 : O_CO2emissionsD = value
                    Case 15 : P_CO2emissionsD = value
                    Case 16 : Q_CO2emissionsD = value
                    Case 17 : R_CO2emissionsD = value
                    Case 18 : S_CO2emissionsD = value
                    Case 19 : T_CO2emissionsD = value
                    Case 20 : U_CO2emissionsD = value
                    Case 21 : V_CO2emissionsD = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' CO2reduction is also stored rather than worked out from the emissions fields. A read for
        ''' slot 5 returns F_CO2reduction whatever F_CO2emissions holds.
        ''' </summary>
        Public Property CO2reduction As Double
            Get
                Dim ret As Double = 0.0
                Select Case SelectedIndex
                    Case 0 : ret = A_CO2reduction
                    Case 1 : ret = B_CO2reduction
                    Case 2 : ret = C_CO2reduction
                    Case 3 : ret = D_CO2reduction
                    Case 4 : ret = E_CO2reduction
                    Case 5 : ret = F_CO2reduction
                    Case 6 : ret = G_CO2reduction
                    Case 7 : ret = H_CO2reduction
                    Case 8 : ret = I_CO2reduction
                    Case 9 : ret = J_CO2reduction
                    Case 10 : ret = K_CO2reduction
                    Case 11 : ret = L_CO2reduction
                    Case 12 : ret = M_CO2reduction
                    Case 13 : ret = N_CO2reduction
                    Case 14 : ret = O_CO2reduction
                    Case 15 : ret = P_CO2reduction
                    Case 16 : ret = Q_CO2reduction
                    Case 17 : ret = R_CO2reduction
                    Case 18 : ret = S_CO2reduction
                    Case 19 : ret = T_CO2reduction
                    Case 20 : ret = U_CO2reduction
                    Case 21 : ret = V_CO2reduction
                End Select
                Return ret
            End Get
            Set(value As Double)
                ' Under SelectedIndex = 0 this writes A_CO2reduction. A value written under an
                ' index outside 0 to 21 is lost, and a later read under that index gives 0.0.
                Select Case SelectedIndex
                    Case 0 : A_CO2reduction = value
                    Case 1 : B_CO2reduction = value
                    Case 2 : C_CO2reduction = value
                    Case 3 : D_CO2reduction = value
                    Case 4 : E_CO2reduction = value
                    Case 5 : F_CO2reduction = value
                    Case 6 : G_CO2reduction = value
                    Case 7 : H_CO2reduction = value
                    Case 8 : I_CO2reduction = value
                    Case 9 : J_CO2reduction = value
                    Case 10 : K_CO2reduction = value
                    Case 11 : L_CO2reduction = value
                    Case 12 : M_CO2reduction = value
                    Case 13 : N_CO2reduction = value
                    Case 14 : O_CO2reduction = value
                    Case 15 : P_CO2reduction = value
                    Case 16 : Q_CO2reduction = value
                    Case 17 : R_CO2reduction = value
                    Case 18 : S_CO2reduction = value
                    Case 19 : T_CO2reduction = value
                    Case 20 : U_CO2reduction = value
                    Case 21 : V_CO2reduction = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' CO2reductionM2 is the last accessor in the structure. Like the rest, it switches on
        ''' SelectedIndex at the time of each call and is independent of CO2reduction.
        ''' </summary>
        Public Property CO2reductionM2 As Double
            Get
                Dim ret As Double = 0.0
                Select Case SelectedIndex
                    Case 0 : ret = A_CO2reductionM2
                    Case 1 : ret = B_CO2reductionM2
                    Case 2 : ret = C_CO2reductionM2
                    Case 3 : ret = D_CO2reductionM2
                    Case 4 : ret = E_CO2reductionM2
                    Case 5 : ret = F_CO2reductionM2
                    Case 6 : ret = G_CO2reductionM2
                    Case 7 : ret = H_CO2reductionM2
                    Case 8 : ret = I_CO2reductionM2
                    Case 9 : ret = J_CO2reductionM2
                    Case 10 : ret = K_CO2reductionM2
                    Case 11 : ret = L_CO2reductionM2
                    Case 12 : ret = M_CO2reductionM2
                    Case 13 : ret = N_CO2reductionM2
                    Case 14 : ret = O_CO2reductionM2
                    Case 15 : ret = P_CO2reductionM2
                    Case 16 : ret = Q_CO2reductionM2
                    Case 17 : ret = R_CO2reductionM2
                    Case 18 : ret = S_CO2reductionM2
                    Case 19 : ret = T_CO2reductionM2
                    Case 20 : ret = U_CO2reductionM2
                    Case 21 : ret = V_CO2reductionM2
                End Select
                Return ret
            End Get
            Set(value As Double)
                ' The mapping matches the getter case for case, so a round trip under one
                ' unchanged SelectedIndex returns the value written; for example, 1.25 written at
                ' index 15 lands in P_CO2reductionM2 and reads back as 1.25.
                Select Case SelectedIndex
                    Case 0 : A_CO2reductionM2 = value
                    Case 1 : B_CO2reductionM2 = value
                    Case 2 : C_CO2reductionM2 = value
                    Case 3 : D_CO2reductionM2 = value
                    Case 4 : E_CO2reductionM2 = value
                    Case 5 : F_CO2reductionM2 = value
                    Case 6 : G_CO2reductionM2 = value
                    Case 7 : H_CO2reductionM2 = value
                    Case 8 : I_CO2reductionM2 = value
                    Case 9 : J_CO2reductionM2 = value
                    Case 10 : K_CO2reductionM2 = value
                    Case 11 : L_CO2reductionM2 = value
                    Case 12 : M_CO2reductionM2 = value
                    Case 13 : N_CO2reductionM2 = value
                    Case 14 : O_CO2reductionM2 = value
                    Case 15 : P_CO2reductionM2 = value
                    Case 16 : Q_CO2reductionM2 = value
                    Case 17 : R_CO2reductionM2 = value
                    Case 18 : S_CO2reductionM2 = value
                    Case 19 : T_CO2reductionM2 = value
                    Case 20 : U_CO2reductionM2 = value
                    Case 21 : V_CO2reductionM2 = value
                End Select
            End Set
        End Property

    End Structure

End Class
