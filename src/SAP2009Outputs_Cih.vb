Option Compare Text

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    Partial Public Structure sCarbonInHomes_Results
        ''' <summary>
        ''' Resets every result to its empty value: 0.0 for the numeric results, "" for bands and
        ''' code lists, Nothing for counts and ratings, and today's date for DatasetDate. When
        ''' fUseTotalDwellingsSelected is True, the affected and selected counts and property codes
        ''' of all 22 steps are kept, and only the computed results are cleared. This is a
        ''' structure, so calling Init on a copy (such as one read back from a property or a
        ''' collection) clears only that copy.
        ''' </summary>
        Public Sub Init(ByVal fUseTotalDwellingsSelected As Boolean)
            ' Nothing assigns the default value of each field's declared type. ProjectCode,
            ' TotalCount and ErrorCount therefore end up at zero if they are numeric, or null if
            ' they are a reference type, whichever way they are declared.
            ProjectCode = Nothing
            ' DatasetType and DatasetName get "" rather than Nothing, so after Init their Length
            ' is 0 and string operations on them do not meet a null reference.
            DatasetType = ""
            DatasetName = ""
            ' Today holds the local date with the time set to midnight.
            DatasetDate = Today
            ' Each count is cleared next to its code list: TotalCount with TotalPropertyCodes, and
            ' ErrorCount with ErrorPropertyCodes. After Init, no list from an earlier run can sit
            ' beside a cleared count.
            TotalCount = Nothing
            TotalPropertyCodes = ""
            ErrorCount = Nothing
            ErrorPropertyCodes = ""

            ' These twelve lines form a grid of three measures (CO2emissions, EnergyCost,
            ' PrimaryEnergy) by four end uses (Heating, Water, Cooling, Lighting), in that order
            ' within each measure. Adding an end use means one new line per measure here and in
            ' the D and M2 blocks below.
            CO2emissionsHeating = 0.0
            CO2emissionsWater = 0.0
            CO2emissionsCooling = 0.0
            CO2emissionsLighting = 0.0
            EnergyCostHeating = 0.0
            EnergyCostWater = 0.0
            EnergyCostCooling = 0.0
            EnergyCostLighting = 0.0
            PrimaryEnergyHeating = 0.0
            PrimaryEnergyWater = 0.0
            PrimaryEnergyCooling = 0.0
            PrimaryEnergyLighting = 0.0

            ' The D block repeats the twelve names above with a D suffix, in the same order, so
            ' the two blocks can be compared line by line to spot a field left out.
            CO2emissionsHeatingD = 0.0
            CO2emissionsWaterD = 0.0
            CO2emissionsCoolingD = 0.0
            CO2emissionsLightingD = 0.0
            EnergyCostHeatingD = 0.0
            EnergyCostWaterD = 0.0
            EnergyCostCoolingD = 0.0
            EnergyCostLightingD = 0.0
            PrimaryEnergyHeatingD = 0.0
            PrimaryEnergyWaterD = 0.0
            PrimaryEnergyCoolingD = 0.0
            PrimaryEnergyLightingD = 0.0

            ' The M2 block follows the same order again. Across the three blocks, Init clears 36
            ' end-use fields, all to 0.0.
            CO2emissionsHeatingM2 = 0.0
            CO2emissionsWaterM2 = 0.0
            CO2emissionsCoolingM2 = 0.0
            CO2emissionsLightingM2 = 0.0
            EnergyCostHeatingM2 = 0.0
            EnergyCostWaterM2 = 0.0
            EnergyCostCoolingM2 = 0.0
            EnergyCostLightingM2 = 0.0
            PrimaryEnergyHeatingM2 = 0.0
            PrimaryEnergyWaterM2 = 0.0
            PrimaryEnergyCoolingM2 = 0.0
            PrimaryEnergyLightingM2 = 0.0

            ' Current_SAPvalue is what PreviousSAPvalue returns at SelectedIndex 0, so this line
            ' also resets the baseline of the first step. For example, with Current_SAPvalue 55.0
            ' and A_SAPvalue 58.5, SelectedIndex 0 gives SAPvalue 58.5 and PreviousSAPvalue 55.0,
            ' a difference of 3.5. After Init both read 0.0.
            Current_SAPvalue = 0.0
            ' Ratings get Nothing while values get 0.0. If Current_SAPrating is an Integer, like
            ' the per-step SAPrating, Nothing stores 0, and the two ways of clearing give the same
            ' result.
            Current_SAPrating = Nothing
            ' The band is cleared to "", the same empty value the loop below stores in every
            ' per-step SAPband, so a cleared band looks the same at the whole-set level and at
            ' each step.
            Current_SAPband = ""
            Current_EIvalue = 0.0
            Current_EIrating = Nothing
            Current_EIband = ""
            ' The Current block has nine plain fields and three each with M2 and D. Unlike
            ' Potential and Enhanced, it has no reduction, change or saving fields.
            Current_CO2emissions = 0.0
            Current_EnergyCost = 0.0
            Current_PrimaryEnergy = 0.0

            Current_CO2emissionsM2 = 0.0
            Current_EnergyCostM2 = 0.0
            Current_PrimaryEnergyM2 = 0.0

            Current_CO2emissionsD = 0.0
            Current_EnergyCostD = 0.0
            Current_PrimaryEnergyD = 0.0

            ' Potential and Enhanced each clear 26 fields in the same layout: 14 plain, then 6
            ' with M2, then 6 with D. Keeping the two blocks alike line for line makes a field
            ' missing from one easy to see.
            Potential_SAPvalue = 0.0
            Potential_SAPrating = Nothing
            Potential_SAPband = ""
            Potential_EIvalue = 0.0
            Potential_EIrating = Nothing
            Potential_EIband = ""
            Potential_CO2emissions = 0.0
            ' Potential_CO2reduction, Potential_SAPchange, Potential_EIchange,
            ' Potential_CostSaving and Potential_PEreduction are the five plain fields that
            ' Current lacks. Zeroing them means a value from an earlier run cannot carry over into
            ' the next one.
            Potential_CO2reduction = 0.0
            Potential_SAPchange = 0.0
            Potential_EIchange = 0.0
            Potential_EnergyCost = 0.0
            Potential_CostSaving = 0.0
            Potential_PrimaryEnergy = 0.0
            Potential_PEreduction = 0.0

            ' This group adds CO2reductionM2, CostSavingM2 and PEreductionM2 to the three M2
            ' fields that Current also has. The order is the same as the per-step M2 fields
            ' cleared in the loop.
            Potential_CO2emissionsM2 = 0.0
            Potential_EnergyCostM2 = 0.0
            Potential_PrimaryEnergyM2 = 0.0
            Potential_CO2reductionM2 = 0.0
            Potential_CostSavingM2 = 0.0
            Potential_PEreductionM2 = 0.0

            ' The D group matches the M2 group above name for name. Both also match the per-step D
            ' and M2 groups in the loop, in the same order.
            Potential_CO2emissionsD = 0.0
            Potential_EnergyCostD = 0.0
            Potential_PrimaryEnergyD = 0.0
            Potential_CO2reductionD = 0.0
            Potential_CostSavingD = 0.0
            Potential_PEreductionD = 0.0

            ' The Enhanced block repeats the Potential block with the Enhanced_ prefix. A field
            ' added to one block and not the other would keep its old value across Init.
            Enhanced_SAPvalue = 0.0
            Enhanced_SAPrating = Nothing
            Enhanced_SAPband = ""
            Enhanced_EIvalue = 0.0
            Enhanced_EIrating = Nothing
            Enhanced_EIband = ""
            Enhanced_CO2emissions = 0.0
            Enhanced_CO2reduction = 0.0
            Enhanced_SAPchange = 0.0
            Enhanced_EIchange = 0.0
            Enhanced_EnergyCost = 0.0
            Enhanced_CostSaving = 0.0
            Enhanced_PrimaryEnergy = 0.0
            Enhanced_PEreduction = 0.0

            Enhanced_CO2emissionsM2 = 0.0
            Enhanced_EnergyCostM2 = 0.0
            Enhanced_PrimaryEnergyM2 = 0.0
            Enhanced_CO2reductionM2 = 0.0
            Enhanced_CostSavingM2 = 0.0
            Enhanced_PEreductionM2 = 0.0

            ' After these lines every whole-set Double result is 0.0. The loop that follows
            ' handles only the fields reached through SelectedIndex.
            Enhanced_CO2emissionsD = 0.0
            Enhanced_EnergyCostD = 0.0
            Enhanced_PrimaryEnergyD = 0.0
            Enhanced_CO2reductionD = 0.0
            Enhanced_CostSavingD = 0.0
            Enhanced_PEreductionD = 0.0

            ' The loop walks the structure's own SelectedIndex through 0 to 21, because the
            ' per-step properties below only reach the step that SelectedIndex names. When the
            ' loop ends, SelectedIndex is left at 22, which matches no Case. Until the caller
            ' selects a step again, every per-step getter returns Nothing or 0.0 and every
            ' per-step setter is ignored.
            For SelectedIndex = 0 To 21
                ' Skipping this block when fUseTotalDwellingsSelected is True keeps the counts and
                ' codes already chosen. The flag does not change inside the loop, so the same
                ' choice applies to all 22 steps.
                If (fUseTotalDwellingsSelected = False) Then
                    ' On each pass this writes through the AffectedCount setter, so pass 0 reaches
                    ' A_AffectedCount and pass 21 reaches V_AffectedCount. The field touched
                    ' depends only on the value SelectedIndex holds at that moment.
                    AffectedCount = Nothing
                    ' Codes get "" rather than Nothing. With the flag False, a reader who selects
                    ' a step after Init gets an empty string, not the null returned when no step
                    ' is selected.
                    AffectedPropertyCodes = ""
                    ' SelectedCount = Nothing goes through an Integer setter, so the value stored
                    ' is 0.
                    SelectedCount = Nothing
                    SelectedPropertyCodes = ""
                End If

                ' These clear the results of the step that SelectedIndex names on this pass. This
                ' includes the SAPvalue of the step, which the next step uses as its
                ' PreviousSAPvalue.
                CO2emissions = 0.0
                ' Counting CO2emissions above, the 26 result assignments in each pass run on all
                ' 22 passes, which makes 572 writes. When the flag is False, the counts and codes
                ' add 88 more.
                CO2reduction = 0.0
                EnergyCost = 0.0
                CostSaving = 0.0
                ' Current_SAPvalue was zeroed before the loop, and each step's SAPvalue is zeroed
                ' here. As a result, PreviousSAPvalue reads 0.0 for every step from 0 to 21 after
                ' Init.
                SAPvalue = 0.0
                ' SAPrating = Nothing passes 0 to the Integer setter, the same 0 its getter
                ' returns when SelectedIndex is out of range.
                SAPrating = Nothing
                SAPband = ""
                EIvalue = 0.0
                EIrating = Nothing
                EIband = ""
                ' IndicativeCost and Payback have no whole-set counterpart in the blocks above, so
                ' Init clears them only per step.
                IndicativeCost = 0.0
                Payback = 0.0
                PrimaryEnergy = 0.0
                PEreduction = 0.0

                CO2emissionsM2 = 0.0
                EnergyCostM2 = 0.0
                PrimaryEnergyM2 = 0.0
                CO2reductionM2 = 0.0
                CostSavingM2 = 0.0
                PEreductionM2 = 0.0

                CO2emissionsD = 0.0
                EnergyCostD = 0.0
                PrimaryEnergyD = 0.0
                CO2reductionD = 0.0
                CostSavingD = 0.0
                ' This is the last write of a pass. Next moves SelectedIndex on only after it, so
                ' every assignment in one pass reaches the same step.
                PEreductionD = 0.0
            Next SelectedIndex
        End Sub

        ''' <summary>
        ''' Each per-step property maps SelectedIndex 0 to 21 onto the fields prefixed A_ to V_,
        ''' with 0 going to A_ and 21 to V_. To add a step, add a Case to every getter and setter,
        ''' add one to PreviousSAPvalue, and raise the bound of the loop in Init. When SelectedIndex
        ''' is out of range the getter returns Nothing, which is 0 for an Integer.
        ''' </summary>
        Public Property AffectedCount() As Integer
            Get
                ' Each Case matches one exact value, so any SelectedIndex below 0 or above 21
                ' reaches Case Else. For example, SelectedIndex 7 matches Case 7 and returns
                ' H_AffectedCount.
                Select Case (SelectedIndex)
                    ' Case k reads the field whose letter is k places after A: Case 0 gives A_,
                    ' Case 10 gives K_, and Case 21 gives V_.
                    Case 0
                        Return A_AffectedCount
                    Case 1
                        Return B_AffectedCount
                    Case 2
                        Return C_AffectedCount
                    Case 3
                        Return D_AffectedCount
                    Case 4
                        Return E_AffectedCount
                    Case 5
                        Return F_AffectedCount
                    Case 6
                        Return G_AffectedCount
                    Case 7
                        Return H_AffectedCount
                    Case 8
                        Return I_AffectedCount
                    Case 9
                        Return J_AffectedCount
                    Case 10
                        Return K_AffectedCount
                    Case 11
                        Return L_AffectedCount
                    Case 12
                        Return M_AffectedCount
                    Case 13
                        Return N_AffectedCount
                    Case 14
                        Return O_AffectedCount
                    Case 15
                        Return P_AffectedCount
                    Case 16
                        Return Q_AffectedCount
                    Case 17
                        Return R_AffectedCount
                    Case 18
                        Return S_AffectedCount
                    Case 19
                        Return T_AffectedCount
                    Case 20
                        Return U_AffectedCount
                    Case 21
                        Return V_AffectedCount
                    ' Right after Init, SelectedIndex is 22. Even with fUseTotalDwellingsSelected
                    ' True, when the counts were kept, this getter reads 0 until the caller sets
                    ' SelectedIndex back into 0 to 21.
                    Case Else
                        Return Nothing
                End Select
            End Get
            Set(ByVal Value As Integer)
                ' When SelectedIndex is out of range, nothing is written and no error is raised. A
                ' value set straight after Init, before a step is selected, is therefore lost.
                Select Case (SelectedIndex)
                    ' Case 0 writes A_AffectedCount. Each setter Case writes exactly the field
                    ' that the matching getter Case reads, so a value set and read back at one
                    ' index comes back unchanged.
                    Case 0
                        A_AffectedCount = Value
                    Case 1
                        B_AffectedCount = Value
                    Case 2
                        C_AffectedCount = Value
                    Case 3
                        D_AffectedCount = Value
                    Case 4
                        E_AffectedCount = Value
                    Case 5
                        F_AffectedCount = Value
                    Case 6
                        G_AffectedCount = Value
                    Case 7
                        H_AffectedCount = Value
                    Case 8
                        I_AffectedCount = Value
                    Case 9
                        J_AffectedCount = Value
                    Case 10
                        K_AffectedCount = Value
                    Case 11
                        L_AffectedCount = Value
                    Case 12
                        M_AffectedCount = Value
                    Case 13
                        N_AffectedCount = Value
                    Case 14
                        O_AffectedCount = Value
                    Case 15
                        P_AffectedCount = Value
                    Case 16
                        Q_AffectedCount = Value
                    Case 17
                        R_AffectedCount = Value
                    Case 18
                        S_AffectedCount = Value
                    Case 19
                        T_AffectedCount = Value
                    Case 20
                        U_AffectedCount = Value
                    Case 21
                        V_AffectedCount = Value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Out of range, the getter returns Nothing, which is a null String, not the "" that Init
        ''' stores. A caller reading with no step selected must allow for Nothing.
        ''' </summary>
        Public Property AffectedPropertyCodes() As String
            Get
                ' For a given SelectedIndex this reads the same step as AffectedCount. With
                ' SelectedIndex 2, a caller reads C_AffectedCount and C_AffectedPropertyCodes as a
                ' pair.
                Select Case (SelectedIndex)
                    Case 0
                        Return A_AffectedPropertyCodes
                    Case 1
                        Return B_AffectedPropertyCodes
                    Case 2
                        Return C_AffectedPropertyCodes
                    Case 3
                        Return D_AffectedPropertyCodes
                    Case 4
                        Return E_AffectedPropertyCodes
                    Case 5
                        Return F_AffectedPropertyCodes
                    Case 6
                        Return G_AffectedPropertyCodes
                    Case 7
                        Return H_AffectedPropertyCodes
                    Case 8
                        Return I_AffectedPropertyCodes
                    Case 9
                        Return J_AffectedPropertyCodes
                    Case 10
                        Return K_AffectedPropertyCodes
                    Case 11
                        Return L_AffectedPropertyCodes
                    Case 12
                        Return M_AffectedPropertyCodes
                    Case 13
                        Return N_AffectedPropertyCodes
                    Case 14
                        Return O_AffectedPropertyCodes
                    Case 15
                        Return P_AffectedPropertyCodes
                    Case 16
                        Return Q_AffectedPropertyCodes
                    Case 17
                        Return R_AffectedPropertyCodes
                    Case 18
                        Return S_AffectedPropertyCodes
                    Case 19
                        Return T_AffectedPropertyCodes
                    Case 20
                        Return U_AffectedPropertyCodes
                    Case 21
                        Return V_AffectedPropertyCodes
                    Case Else
                        ' Nothing for a String is a null reference. The Visual Basic = operator
                        ' treats it as equal to "", but calling a member such as Length on it
                        ' fails.
                        Return Nothing
                End Select
            End Get
            Set(ByVal Value As String)
                ' Out of range, the value is dropped without an error, as in the other per-step
                ' setters.
                Select Case (SelectedIndex)
                    ' Any String is stored as given, including Nothing. An in-range step that was
                    ' given Nothing also reads back Nothing, so a null means no selection only
                    ' when callers store "" for an empty list.
                    Case 0
                        A_AffectedPropertyCodes = Value
                    Case 1
                        B_AffectedPropertyCodes = Value
                    Case 2
                        C_AffectedPropertyCodes = Value
                    Case 3
                        D_AffectedPropertyCodes = Value
                    Case 4
                        E_AffectedPropertyCodes = Value
                    Case 5
                        F_AffectedPropertyCodes = Value
                    Case 6
                        G_AffectedPropertyCodes = Value
                    Case 7
                        H_AffectedPropertyCodes = Value
                    Case 8
                        I_AffectedPropertyCodes = Value
                    Case 9
                        J_AffectedPropertyCodes = Value
                    Case 10
                        K_AffectedPropertyCodes = Value
                    Case 11
                        L_AffectedPropertyCodes = Value
                    Case 12
                        M_AffectedPropertyCodes = Value
                    Case 13
                        N_AffectedPropertyCodes = Value
                    Case 14
                        O_AffectedPropertyCodes = Value
                    Case 15
                        P_AffectedPropertyCodes = Value
                    Case 16
                        Q_AffectedPropertyCodes = Value
                    Case 17
                        R_AffectedPropertyCodes = Value
                    Case 18
                        S_AffectedPropertyCodes = Value
                    Case 19
                        T_AffectedPropertyCodes = Value
                    Case 20
                        U_AffectedPropertyCodes = Value
                    Case 21
                        V_AffectedPropertyCodes = Value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Same mapping as AffectedCount, with the same rule for an out-of-range SelectedIndex: the
        ''' getter returns 0 and the setter writes nothing. Init leaves this value alone when
        ''' fUseTotalDwellingsSelected is True.
        ''' </summary>
        Public Property SelectedCount() As Integer
            Get
                ' With SelectedIndex 4 this reads E_SelectedCount, and AffectedCount at the same
                ' index reads E_AffectedCount. The two counts of one step always come from the
                ' same letter.
                Select Case (SelectedIndex)
                    Case 0
                        Return A_SelectedCount
                    Case 1
                        Return B_SelectedCount
                    Case 2
                        Return C_SelectedCount
                    Case 3
                        Return D_SelectedCount
                    Case 4
                        Return E_SelectedCount
                    Case 5
                        Return F_SelectedCount
                    Case 6
                        Return G_SelectedCount
                    Case 7
                        Return H_SelectedCount
                    Case 8
                        Return I_SelectedCount
                    Case 9
                        Return J_SelectedCount
                    Case 10
                        Return K_SelectedCount
                    Case 11
                        Return L_SelectedCount
                    Case 12
                        Return M_SelectedCount
                    Case 13
                        Return N_SelectedCount
                    Case 14
                        Return O_SelectedCount
                    Case 15
                        Return P_SelectedCount
                    Case 16
                        Return Q_SelectedCount
                    Case 17
                        Return R_SelectedCount
                    Case 18
                        Return S_SelectedCount
                    Case 19
                        Return T_SelectedCount
                    Case 20
                        Return U_SelectedCount
                    Case 21
                        Return V_SelectedCount
                    Case Else
                        Return Nothing
                End Select
            End Get
            Set(ByVal Value As Integer)
                ' Out of range, the value is dropped without an error.
                Select Case (SelectedIndex)
                    ' The setter Cases mirror the getter: Case 4 writes E_SelectedCount, the field
                    ' that Case 4 of the getter reads.
                    Case 0
                        A_SelectedCount = Value
                    Case 1
                        B_SelectedCount = Value
                    Case 2
                        C_SelectedCount = Value
                    Case 3
                        D_SelectedCount = Value
                    Case 4
                        E_SelectedCount = Value
                    Case 5
                        F_SelectedCount = Value
                    Case 6
                        G_SelectedCount = Value
                    Case 7
                        H_SelectedCount = Value
                    Case 8
                        I_SelectedCount = Value
                    Case 9
                        J_SelectedCount = Value
                    Case 10
                        K_SelectedCount = Value
                    Case 11
                        L_SelectedCount = Value
                    Case 12
                        M_SelectedCount = Value
                    Case 13
                        N_SelectedCount = Value
                    Case 14
                        O_SelectedCount = Value
                    Case 15
                        P_SelectedCount = Value
                    Case 16
                        Q_SelectedCount = Value
                    Case 17
                        R_SelectedCount = Value
                    Case 18
                        S_SelectedCount = Value
                    Case 19
                        T_SelectedCount = Value
                    Case 20
                        U_SelectedCount = Value
                    Case 21
                        V_SelectedCount = Value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Out of range, the getter returns a null String rather than "". Init keeps this value
        ''' when fUseTotalDwellingsSelected is True.
        ''' </summary>
        Public Property SelectedPropertyCodes() As String
            Get
                ' Read at the same SelectedIndex as SelectedCount, this gives the code list for
                ' that step. At index 21, both come from the V_ fields.
                Select Case (SelectedIndex)
                    Case 0
                        Return A_SelectedPropertyCodes
                    Case 1
                        Return B_SelectedPropertyCodes
                    Case 2
                        Return C_SelectedPropertyCodes
                    Case 3
                        Return D_SelectedPropertyCodes
                    Case 4
                        Return E_SelectedPropertyCodes
                    Case 5
                        Return F_SelectedPropertyCodes
                    Case 6
                        Return G_SelectedPropertyCodes
                    Case 7
                        Return H_SelectedPropertyCodes
                    Case 8
                        Return I_SelectedPropertyCodes
                    Case 9
                        Return J_SelectedPropertyCodes
                    Case 10
                        Return K_SelectedPropertyCodes
                    Case 11
                        Return L_SelectedPropertyCodes
                    Case 12
                        Return M_SelectedPropertyCodes
                    Case 13
                        Return N_SelectedPropertyCodes
                    Case 14
                        Return O_SelectedPropertyCodes
                    Case 15
                        Return P_SelectedPropertyCodes
                    Case 16
                        Return Q_SelectedPropertyCodes
                    Case 17
                        Return R_SelectedPropertyCodes
                    Case 18
                        Return S_SelectedPropertyCodes
                    Case 19
                        Return T_SelectedPropertyCodes
                    Case 20
                        Return U_SelectedPropertyCodes
                    Case 21
                        Return V_SelectedPropertyCodes
                    Case Else
                        ' Because Nothing compares equal to "" with =, a test written as
                        ' SelectedPropertyCodes = "" is True both for a cleared step and for no
                        ' selection.
                        Return Nothing
                End Select
            End Get
            Set(ByVal Value As String)
                ' Out of range, the value is dropped without an error.
                Select Case (SelectedIndex)
                    Case 0
                        A_SelectedPropertyCodes = Value
                    Case 1
                        B_SelectedPropertyCodes = Value
                    Case 2
                        C_SelectedPropertyCodes = Value
                    Case 3
                        D_SelectedPropertyCodes = Value
                    Case 4
                        E_SelectedPropertyCodes = Value
                    Case 5
                        F_SelectedPropertyCodes = Value
                    Case 6
                        G_SelectedPropertyCodes = Value
                    Case 7
                        H_SelectedPropertyCodes = Value
                    Case 8
                        I_SelectedPropertyCodes = Value
                    Case 9
                        J_SelectedPropertyCodes = Value
                    Case 10
                        K_SelectedPropertyCodes = Value
                    Case 11
                        L_SelectedPropertyCodes = Value
                    Case 12
                        M_SelectedPropertyCodes = Value
                    Case 13
                        N_SelectedPropertyCodes = Value
                    Case 14
                        O_SelectedPropertyCodes = Value
                    Case 15
                        P_SelectedPropertyCodes = Value
                    Case 16
                        Q_SelectedPropertyCodes = Value
                    Case 17
                        R_SelectedPropertyCodes = Value
                    Case 18
                        S_SelectedPropertyCodes = Value
                    Case 19
                        T_SelectedPropertyCodes = Value
                    Case 20
                        U_SelectedPropertyCodes = Value
                    Case 21
                        V_SelectedPropertyCodes = Value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Out of range, the getter returns Nothing, which is 0.0 for a Double. PreviousSAPvalue of
        ''' the next step reads the field written here, so changing one step's value also changes
        ''' what the following step is compared with.
        ''' </summary>
        Public Property SAPvalue() As Double
            Get
                ' SelectedIndex 2 returns C_SAPvalue, the same field PreviousSAPvalue returns at
                ' SelectedIndex 3, so the two properties overlap by one step.
                Select Case (SelectedIndex)
                    Case 0
                        Return A_SAPvalue
                    Case 1
                        Return B_SAPvalue
                    Case 2
                        Return C_SAPvalue
                    Case 3
                        Return D_SAPvalue
                    Case 4
                        Return E_SAPvalue
                    Case 5
                        Return F_SAPvalue
                    Case 6
                        Return G_SAPvalue
                    Case 7
                        Return H_SAPvalue
                    Case 8
                        Return I_SAPvalue
                    Case 9
                        Return J_SAPvalue
                    Case 10
                        Return K_SAPvalue
                    Case 11
                        Return L_SAPvalue
                    Case 12
                        Return M_SAPvalue
                    Case 13
                        Return N_SAPvalue
                    Case 14
                        Return O_SAPvalue
                    Case 15
                        Return P_SAPvalue
                    Case 16
                        Return Q_SAPvalue
                    Case 17
                        Return R_SAPvalue
                    Case 18
                        Return S_SAPvalue
                    Case 19
                        Return T_SAPvalue
                    Case 20
                        Return U_SAPvalue
                    Case 21
                        Return V_SAPvalue
                    Case Else
                        Return Nothing
                End Select
            End Get
            Set(ByVal Value As Double)
                ' Out of range, the value is dropped without an error. Setting SAPvalue for step n
                ' also sets what PreviousSAPvalue returns for step n+1.
                Select Case (SelectedIndex)
                    ' Case 0 writes A_SAPvalue, the baseline that PreviousSAPvalue reads for step
                    ' 1. Nothing here updates other fields, so a result for step 1 worked out
                    ' before this write still reflects the old baseline.
                    Case 0
                        A_SAPvalue = Value
                    Case 1
                        B_SAPvalue = Value
                    Case 2
                        C_SAPvalue = Value
                    Case 3
                        D_SAPvalue = Value
                    Case 4
                        E_SAPvalue = Value
                    Case 5
                        F_SAPvalue = Value
                    Case 6
                        G_SAPvalue = Value
                    Case 7
                        H_SAPvalue = Value
                    Case 8
                        I_SAPvalue = Value
                    Case 9
                        J_SAPvalue = Value
                    Case 10
                        K_SAPvalue = Value
                    Case 11
                        L_SAPvalue = Value
                    Case 12
                        M_SAPvalue = Value
                    Case 13
                        N_SAPvalue = Value
                    Case 14
                        O_SAPvalue = Value
                    Case 15
                        P_SAPvalue = Value
                    Case 16
                        Q_SAPvalue = Value
                    Case 17
                        R_SAPvalue = Value
                    Case 18
                        S_SAPvalue = Value
                    Case 19
                        T_SAPvalue = Value
                    Case 20
                        U_SAPvalue = Value
                    Case 21
                        V_SAPvalue = Value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Compares each step with the one before it, so the steps form a chain in index order.
        ''' SelectedIndex 0 returns the current state, and step n returns the SAPvalue of step n-1.
        ''' For example, SelectedIndex 3 returns C_SAPvalue, the value after step 2. V_SAPvalue is
        ''' never returned here. When SelectedIndex is outside 0 to 21 this returns 0.0, as SAPvalue
        ''' does then, so a change worked out from the two is 0.
        ''' </summary>
        Public ReadOnly Property PreviousSAPvalue() As Double
            Get
                ' Each Case returns the letter one before its own index. Case 12 returns
                ' L_SAPvalue, so with SelectedIndex 12, SAPvalue minus PreviousSAPvalue gives
                ' M_SAPvalue minus L_SAPvalue.
                Select Case (SelectedIndex)
                    Case 0
                        ' Case 0 is the only Case that reads a whole-set field, Current_SAPvalue,
                        ' instead of a lettered one. Current_SAPvalue must therefore be set before
                        ' step 0 is compared.
                        Return Current_SAPvalue
                    Case 1
                        Return A_SAPvalue
                    Case 2
                        Return B_SAPvalue
                    Case 3
                        Return C_SAPvalue
                    Case 4
                        Return D_SAPvalue
                    Case 5
                        Return E_SAPvalue
                    Case 6
                        Return F_SAPvalue
                    Case 7
                        Return G_SAPvalue
                    Case 8
                        Return H_SAPvalue
                    Case 9
                        Return I_SAPvalue
                    Case 10
                        Return J_SAPvalue
                    Case 11
                        Return K_SAPvalue
                    Case 12
                        Return L_SAPvalue
                    Case 13
                        Return M_SAPvalue
                    Case 14
                        Return N_SAPvalue
                    Case 15
                        Return O_SAPvalue
                    Case 16
                        Return P_SAPvalue
                    Case 17
                        Return Q_SAPvalue
                    Case 18
                        Return R_SAPvalue
                    Case 19
                        Return S_SAPvalue
                    Case 20
                        Return T_SAPvalue
                    Case 21
                        Return U_SAPvalue
                    Case Else
                        ' The literal 0.0 here is the same value as the Nothing the other Double
                        ' getters return, because a Double has no separate empty state.
                        Return 0.0
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Out of range, the getter returns 0, the same value Init stores. A cleared rating and an
        ''' unselected step therefore read the same.
        ''' </summary>
        Public Property SAPrating() As Integer
            Get
                ' With SelectedIndex 0 this reads A_SAPrating, written by the setter at the same
                ' index. No rating is derived here from SAPvalue, so the two can disagree if only
                ' one of them is written.
                Select Case (SelectedIndex)
                    Case 0
                        Return A_SAPrating
                    Case 1
                        Return B_SAPrating
                    Case 2
                        Return C_SAPrating
                    Case 3
                        Return D_SAPrating
                    Case 4
                        Return E_SAPrating
                    Case 5
                        Return F_SAPrating
                    Case 6
                        Return G_SAPrating
                    Case 7
                        Return H_SAPrating
                    Case 8
                        Return I_SAPrating
                    Case 9
                        Return J_SAPrating
                    Case 10
                        Return K_SAPrating
                    Case 11
                        Return L_SAPrating
                    Case 12
                        Return M_SAPrating
                    Case 13
                        Return N_SAPrating
                    Case 14
                        Return O_SAPrating
                    Case 15
                        Return P_SAPrating
                    Case 16
                        Return Q_SAPrating
                    Case 17
                        Return R_SAPrating
                    Case 18
                        Return S_SAPrating
                    Case 19
                        Return T_SAPrating
                    Case 20
                        Return U_SAPrating
                    Case 21
                        Return V_SAPrating
                    Case Else
                        Return Nothing
                End Select
            End Get
            Set(ByVal Value As Integer)
                ' Out of range, the value is dropped without an error.
                Select Case (SelectedIndex)
                    ' Any Integer is stored as given, with no range check on the rating.
                    Case 0
                        A_SAPrating = Value
                    Case 1
                        B_SAPrating = Value
                    Case 2
                        C_SAPrating = Value
                    Case 3
                        D_SAPrating = Value
                    Case 4
                        E_SAPrating = Value
                    Case 5
                        F_SAPrating = Value
                    Case 6
                        G_SAPrating = Value
                    Case 7
                        H_SAPrating = Value
                    Case 8
                        I_SAPrating = Value
                    Case 9
                        J_SAPrating = Value
                    Case 10
                        K_SAPrating = Value
                    Case 11
                        L_SAPrating = Value
                    Case 12
                        M_SAPrating = Value
                    Case 13
                        N_SAPrating = Value
                    Case 14
                        O_SAPrating = Value
                    Case 15
                        P_SAPrating = Value
                    Case 16
                        Q_SAPrating = Value
                    Case 17
                        R_SAPrating = Value
                    Case 18
                        S_SAPrating = Value
                    Case 19
                        T_SAPrating = Value
                    Case 20
                        U_SAPrating = Value
                    Case 21
                        V_SAPrating = Value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Out of range, the getter returns a null String, while Init stores "". A null band means
        ''' no step is selected, and an empty band means the step has been cleared.
        ''' </summary>
        Public Property SAPband() As String
            Get
                ' For a given SelectedIndex this reads the same letter as SAPrating and SAPvalue,
                ' so one selection yields the value, rating and band of one step together.
                Select Case (SelectedIndex)
                    Case 0
                        Return A_SAPband
                    Case 1
                        Return B_SAPband
                    Case 2
                        Return C_SAPband
                    Case 3
                        Return D_SAPband
                    Case 4
                        Return E_SAPband
                    Case 5
                        Return F_SAPband
                    Case 6
                        Return G_SAPband
                    Case 7
                        Return H_SAPband
                    Case 8
                        Return I_SAPband
                    Case 9
                        Return J_SAPband
                    Case 10
                        Return K_SAPband
                    Case 11
                        Return L_SAPband
                    Case 12
                        Return M_SAPband
                    Case 13
                        Return N_SAPband
                    Case 14
                        Return O_SAPband
                    Case 15
                        Return P_SAPband
                    Case 16
                        Return Q_SAPband
                    Case 17
                        Return R_SAPband
                    Case 18
                        Return S_SAPband
                    Case 19
                        Return T_SAPband
                    Case 20
                        Return U_SAPband
                    Case 21
                        Return V_SAPband
                    Case Else
                        ' Nothing here and the "" from Init are equal under the = operator. Code
                        ' that needs to tell them apart must test with Is Nothing.
                        Return Nothing
                End Select
            End Get
            Set(ByVal Value As String)
                ' Out of range, the value is dropped without an error.
                Select Case (SelectedIndex)
                    ' As in the other setters, the band text is stored exactly as passed, and
                    ' nothing checks it against SAPvalue or SAPrating.
                    Case 0
                        A_SAPband = Value
                    Case 1
                        B_SAPband = Value
                    Case 2
                        C_SAPband = Value
                    Case 3
                        D_SAPband = Value
                    Case 4
                        E_SAPband = Value
                    Case 5
                        F_SAPband = Value
                    Case 6
                        G_SAPband = Value
                    Case 7
                        H_SAPband = Value
                    Case 8
                        I_SAPband = Value
                    Case 9
                        J_SAPband = Value
                    Case 10
                        K_SAPband = Value
                    Case 11
                        L_SAPband = Value
                    Case 12
                        M_SAPband = Value
                    Case 13
                        N_SAPband = Value
                    Case 14
                        O_SAPband = Value
                    Case 15
                        P_SAPband = Value
                    Case 16
                        Q_SAPband = Value
                    Case 17
                        R_SAPband = Value
                    Case 18
                        S_SAPband = Value
                    Case 19
                        T_SAPband = Value
                    Case 20
                        U_SAPband = Value
                    Case 21
                        V_SAPband = Value
                End Select
            End Set
        End Property

    End Structure

End Class
