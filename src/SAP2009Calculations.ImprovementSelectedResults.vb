' Exposes the results of whichever improvement option the structure's SelectedIndex points at,
' through fourteen read-only properties that each return one field from one of thirty-three
' prefixed field groups. Every getter runs a Select Case over SelectedIndex in which cases 0 to 32
' map to the prefixes in one fixed, non-alphabetical order (A, A2, A3, B, Q, W, C, ... Z1, Z2,
' Z3), so a single index picks the same option in every property. Nothing is stored or changed
' here: each call re-reads the fields, so the answer follows the current SelectedIndex and the
' current field values. An index outside 0 to 32 gives Nothing from the String properties and 0
' from the numeric ones. Option Compare Text only changes how strings compare, and these getters
' compare no strings, so it has no effect on their results.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Math
Imports NLog
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region " Subs and Functions "

#Region " Improvements "

    Partial Public Structure SAP2009Improvements

        ''' <summary>
        ''' Returns the Status string of the selected option, for example A_Status when
        ''' SelectedIndex is 0 and Z3_Status when it is 32. For any other index it returns Nothing,
        ''' so a caller that calls a member on the result, such as Length, gets a
        ''' NullReferenceException, although VB string concatenation treats the Nothing as empty.
        ''' </summary>
        Public ReadOnly Property Status() As String
            Get
                ' This case list is the key shared by every getter below: A, A2, A3, B, Q, W, C,
                ' D, E, F, G, H, J, K, I, R, S, T, T2, L, M, N, Y, O, P, X, U, V, Q2, J2, Z1, Z2,
                ' Z3 for 0 to 32. A new option needs a case with the same number in all fourteen
                ' getters, or some properties would return the default for it while others return
                ' real values.
                Select Case SelectedIndex
                    Case 0
                        Return A_Status
                    Case 1
                        Return A2_Status
                    Case 2
                        Return A3_Status
                    Case 3
                        ' Index 3 is B, after the three A groups. Variants of one letter are not
                        ' always next to each other: Q is 4 but Q2 is 28, and J is 12 but J2 is
                        ' 29, while T and T2 sit together at 17 and 18.
                        Return B_Status
                    Case 4
                        Return Q_Status
                    Case 5
                        Return W_Status
                    Case 6
                        Return C_Status
                    Case 7
                        Return D_Status
                    Case 8
                        Return E_Status
                    Case 9
                        Return F_Status
                    Case 10
                        Return G_Status
                    Case 11
                        Return H_Status
                    Case 12
                        Return J_Status
                    Case 13
                        Return K_Status
                    Case 14
                        Return I_Status
                    Case 15
                        Return R_Status
                    Case 16
                        Return S_Status
                    Case 17
                        Return T_Status
                    Case 18
                        Return T2_Status
                    Case 19
                        Return L_Status
                    Case 20
                        Return M_Status
                    Case 21
                        Return N_Status
                    Case 22
                        Return Y_Status
                    Case 23
                        Return O_Status
                    Case 24
                        Return P_Status
                    Case 25
                        Return X_Status
                    Case 26
                        Return U_Status
                    Case 27
                        Return V_Status
                    Case 28
                        Return Q2_Status
                    Case 29
                        Return J2_Status
                    Case 30
                        ' Z1, Z2 and Z3 take the last three indexes, 30 to 32, and 32 is the
                        ' highest index that any getter in this structure handles.
                        Return Z1_Status
                    Case 31
                        Return Z2_Status
                    Case 32
                        Return Z3_Status
                End Select
                ' Reached only when no case matched, for example SelectedIndex = -1 or 33. A
                ' Nothing String is a null reference, so a caller can tell this apart from a
                ' matched field that holds an empty string only by testing for Nothing.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Numeric counterpart of Status with the same dispatch. For example, SelectedIndex = 5
        ''' returns W_SAPvalue. The fallback 0 looks the same as an option whose SAPvalue field
        ''' really is 0, so only a check of SelectedIndex tells the two apart.
        ''' </summary>
        Public ReadOnly Property SAPvalue() As Double
            Get
                ' The mapping matches Status case by case. With SelectedIndex = 28 this reads
                ' Q2_SAPvalue, while 4 reads Q_SAPvalue.
                Select Case SelectedIndex
                    Case 0
                        Return A_SAPvalue
                    Case 1
                        Return A2_SAPvalue
                    Case 2
                        Return A3_SAPvalue
                    Case 3
                        Return B_SAPvalue
                    Case 4
                        Return Q_SAPvalue
                    Case 5
                        Return W_SAPvalue
                    Case 6
                        Return C_SAPvalue
                    Case 7
                        Return D_SAPvalue
                    Case 8
                        Return E_SAPvalue
                    Case 9
                        Return F_SAPvalue
                    Case 10
                        Return G_SAPvalue
                    Case 11
                        Return H_SAPvalue
                    Case 12
                        Return J_SAPvalue
                    Case 13
                        Return K_SAPvalue
                    Case 14
                        Return I_SAPvalue
                    Case 15
                        Return R_SAPvalue
                    Case 16
                        Return S_SAPvalue
                    Case 17
                        Return T_SAPvalue
                    Case 18
                        Return T2_SAPvalue
                    Case 19
                        Return L_SAPvalue
                    Case 20
                        Return M_SAPvalue
                    Case 21
                        Return N_SAPvalue
                    Case 22
                        Return Y_SAPvalue
                    Case 23
                        Return O_SAPvalue
                    Case 24
                        Return P_SAPvalue
                    Case 25
                        Return X_SAPvalue
                    Case 26
                        Return U_SAPvalue
                    Case 27
                        Return V_SAPvalue
                    Case 28
                        Return Q2_SAPvalue
                    Case 29
                        Return J2_SAPvalue
                    Case 30
                        Return Z1_SAPvalue
                    Case 31
                        Return Z2_SAPvalue
                    Case 32
                        Return Z3_SAPvalue
                End Select
                ' Default for an index outside 0 to 32. A Double can't be Nothing, so 0 is
                ' returned where the String getters return Nothing.
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Returns the EIvalue field of the selected option, using the same index-to-prefix order
        ''' as SAPvalue, so the two values for one index always come from the same group. For
        ''' example, SelectedIndex = 19 gives L_EIvalue.
        ''' </summary>
        Public ReadOnly Property EIvalue() As Double
            Get
                ' Nothing here derives EIvalue from SAPvalue or any other field. The getter only
                ' picks which stored field to hand back.
                Select Case SelectedIndex
                    Case 0
                        Return A_EIvalue
                    Case 1
                        Return A2_EIvalue
                    Case 2
                        Return A3_EIvalue
                    Case 3
                        Return B_EIvalue
                    Case 4
                        Return Q_EIvalue
                    Case 5
                        Return W_EIvalue
                    Case 6
                        Return C_EIvalue
                    Case 7
                        Return D_EIvalue
                    Case 8
                        Return E_EIvalue
                    Case 9
                        Return F_EIvalue
                    Case 10
                        Return G_EIvalue
                    Case 11
                        Return H_EIvalue
                    Case 12
                        Return J_EIvalue
                    Case 13
                        Return K_EIvalue
                    Case 14
                        Return I_EIvalue
                    Case 15
                        Return R_EIvalue
                    Case 16
                        Return S_EIvalue
                    Case 17
                        Return T_EIvalue
                    Case 18
                        Return T2_EIvalue
                    Case 19
                        Return L_EIvalue
                    Case 20
                        Return M_EIvalue
                    Case 21
                        Return N_EIvalue
                    Case 22
                        Return Y_EIvalue
                    Case 23
                        Return O_EIvalue
                    Case 24
                        Return P_EIvalue
                    Case 25
                        Return X_EIvalue
                    Case 26
                        Return U_EIvalue
                    Case 27
                        Return V_EIvalue
                    Case 28
                        Return Q2_EIvalue
                    Case 29
                        Return J2_EIvalue
                    Case 30
                        Return Z1_EIvalue
                    Case 31
                        Return Z2_EIvalue
                    Case 32
                        Return Z3_EIvalue
                End Select
                ' Fallback for an unmatched index. As with SAPvalue, 0 here can't be told from a
                ' stored 0 without checking SelectedIndex.
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Returns an Integer taken from the separate ..._SAPrating field of the selected option,
        ''' not computed from SAPvalue. If a maintainer changes how ratings relate to values, this
        ''' getter will not reflect it unless the fields themselves are set accordingly.
        ''' </summary>
        Public ReadOnly Property SAPrating() As Integer
            Get
                ' Same order as the other getters. For example, SelectedIndex = 21 returns
                ' N_SAPrating and 22 returns Y_SAPrating.
                Select Case SelectedIndex
                    Case 0
                        Return A_SAPrating
                    Case 1
                        Return A2_SAPrating
                    Case 2
                        Return A3_SAPrating
                    Case 3
                        Return B_SAPrating
                    Case 4
                        Return Q_SAPrating
                    Case 5
                        Return W_SAPrating
                    Case 6
                        Return C_SAPrating
                    Case 7
                        Return D_SAPrating
                    Case 8
                        Return E_SAPrating
                    Case 9
                        Return F_SAPrating
                    Case 10
                        Return G_SAPrating
                    Case 11
                        Return H_SAPrating
                    Case 12
                        Return J_SAPrating
                    Case 13
                        Return K_SAPrating
                    Case 14
                        Return I_SAPrating
                    Case 15
                        Return R_SAPrating
                    Case 16
                        Return S_SAPrating
                    Case 17
                        Return T_SAPrating
                    Case 18
                        Return T2_SAPrating
                    Case 19
                        Return L_SAPrating
                    Case 20
                        Return M_SAPrating
                    Case 21
                        Return N_SAPrating
                    Case 22
                        Return Y_SAPrating
                    Case 23
                        Return O_SAPrating
                    Case 24
                        Return P_SAPrating
                    Case 25
                        Return X_SAPrating
                    Case 26
                        Return U_SAPrating
                    Case 27
                        Return V_SAPrating
                    Case 28
                        Return Q2_SAPrating
                    Case 29
                        Return J2_SAPrating
                    Case 30
                        Return Z1_SAPrating
                    Case 31
                        Return Z2_SAPrating
                    Case 32
                        Return Z3_SAPrating
                End Select
                ' Unmatched index gives the Integer 0. Callers that use the rating for ranking or
                ' display get 0 for an out-of-range selection rather than an error.
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Returns the selected option's ..._EIrating field as an Integer, following the same index
        ''' mapping as SAPrating. For example, SelectedIndex = 22 gives Y_EIrating.
        ''' </summary>
        Public ReadOnly Property EIrating() As Integer
            Get
                ' Cases 0 to 32 correspond one to one with the EIvalue getter, so rating and value
                ' for a given index come from the same prefix group.
                Select Case SelectedIndex
                    Case 0
                        Return A_EIrating
                    Case 1
                        Return A2_EIrating
                    Case 2
                        Return A3_EIrating
                    Case 3
                        Return B_EIrating
                    Case 4
                        Return Q_EIrating
                    Case 5
                        Return W_EIrating
                    Case 6
                        Return C_EIrating
                    Case 7
                        Return D_EIrating
                    Case 8
                        Return E_EIrating
                    Case 9
                        Return F_EIrating
                    Case 10
                        Return G_EIrating
                    Case 11
                        Return H_EIrating
                    Case 12
                        Return J_EIrating
                    Case 13
                        Return K_EIrating
                    Case 14
                        Return I_EIrating
                    Case 15
                        Return R_EIrating
                    Case 16
                        Return S_EIrating
                    Case 17
                        Return T_EIrating
                    Case 18
                        Return T2_EIrating
                    Case 19
                        Return L_EIrating
                    Case 20
                        Return M_EIrating
                    Case 21
                        Return N_EIrating
                    Case 22
                        Return Y_EIrating
                    Case 23
                        Return O_EIrating
                    Case 24
                        Return P_EIrating
                    Case 25
                        Return X_EIrating
                    Case 26
                        Return U_EIrating
                    Case 27
                        Return V_EIrating
                    Case 28
                        Return Q2_EIrating
                    Case 29
                        Return J2_EIrating
                    Case 30
                        Return Z1_EIrating
                    Case 31
                        Return Z2_EIrating
                    Case 32
                        Return Z3_EIrating
                End Select
                ' Integer 0 for any index with no case. No exception is raised for an out-of-range
                ' selection.
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Returns the SAPband string of the selected option. For example, SelectedIndex = 23
        ''' returns O_SAPband. Like Status, it returns Nothing, not an empty string, when the index
        ''' has no case.
        ''' </summary>
        Public ReadOnly Property SAPband() As String
            Get
                ' The band is read from its own field and is not derived from SAPrating or
                ' SAPvalue here. Keeping them consistent depends on whatever sets the fields.
                Select Case SelectedIndex
                    Case 0
                        Return A_SAPband
                    Case 1
                        Return A2_SAPband
                    Case 2
                        Return A3_SAPband
                    Case 3
                        Return B_SAPband
                    Case 4
                        Return Q_SAPband
                    Case 5
                        Return W_SAPband
                    Case 6
                        Return C_SAPband
                    Case 7
                        Return D_SAPband
                    Case 8
                        Return E_SAPband
                    Case 9
                        Return F_SAPband
                    Case 10
                        Return G_SAPband
                    Case 11
                        Return H_SAPband
                    Case 12
                        Return J_SAPband
                    Case 13
                        Return K_SAPband
                    Case 14
                        Return I_SAPband
                    Case 15
                        Return R_SAPband
                    Case 16
                        Return S_SAPband
                    Case 17
                        Return T_SAPband
                    Case 18
                        Return T2_SAPband
                    Case 19
                        Return L_SAPband
                    Case 20
                        Return M_SAPband
                    Case 21
                        Return N_SAPband
                    Case 22
                        Return Y_SAPband
                    Case 23
                        Return O_SAPband
                    Case 24
                        Return P_SAPband
                    Case 25
                        Return X_SAPband
                    Case 26
                        Return U_SAPband
                    Case 27
                        Return V_SAPband
                    Case 28
                        Return Q2_SAPband
                    Case 29
                        Return J2_SAPband
                    Case 30
                        Return Z1_SAPband
                    Case 31
                        Return Z2_SAPband
                    Case 32
                        Return Z3_SAPband
                End Select
                ' Null reference for an out-of-range index. Code that compares the band text must
                ' allow for Nothing before calling string members on it.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Returns the EIband string of the selected option with the same mapping as SAPband. For
        ''' example, SelectedIndex = 24 returns P_EIband.
        ''' </summary>
        Public ReadOnly Property EIband() As String
            Get
                ' Index 24 is P, which follows O at 23. The order here must stay identical to
                ' SAPband so that both bands shown for one selection belong to the same option.
                Select Case SelectedIndex
                    Case 0
                        Return A_EIband
                    Case 1
                        Return A2_EIband
                    Case 2
                        Return A3_EIband
                    Case 3
                        Return B_EIband
                    Case 4
                        Return Q_EIband
                    Case 5
                        Return W_EIband
                    Case 6
                        Return C_EIband
                    Case 7
                        Return D_EIband
                    Case 8
                        Return E_EIband
                    Case 9
                        Return F_EIband
                    Case 10
                        Return G_EIband
                    Case 11
                        Return H_EIband
                    Case 12
                        Return J_EIband
                    Case 13
                        Return K_EIband
                    Case 14
                        Return I_EIband
                    Case 15
                        Return R_EIband
                    Case 16
                        Return S_EIband
                    Case 17
                        Return T_EIband
                    Case 18
                        Return T2_EIband
                    Case 19
                        Return L_EIband
                    Case 20
                        Return M_EIband
                    Case 21
                        Return N_EIband
                    Case 22
                        Return Y_EIband
                    Case 23
                        Return O_EIband
                    Case 24
                        Return P_EIband
                    Case 25
                        Return X_EIband
                    Case 26
                        Return U_EIband
                    Case 27
                        Return V_EIband
                    Case 28
                        Return Q2_EIband
                    Case 29
                        Return J2_EIband
                    Case 30
                        Return Z1_EIband
                    Case 31
                        Return Z2_EIband
                    Case 32
                        Return Z3_EIband
                End Select
                ' Nothing is returned when SelectedIndex falls outside 0 to 32, matching the other
                ' String getters.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Returns the selected option's CO2emissions field. For example, SelectedIndex = 25
        ''' returns X_CO2emissions. CO2emissionsM2 and CO2emissionsKG read their own separate
        ''' fields, and no conversion between the three happens in this structure.
        ''' </summary>
        Public ReadOnly Property CO2emissions() As Double
            Get
                ' The case order repeats the shared key, so X is 25, U is 26 and V is 27, not
                ' their alphabetic positions.
                Select Case SelectedIndex
                    Case 0
                        Return A_CO2emissions
                    Case 1
                        Return A2_CO2emissions
                    Case 2
                        Return A3_CO2emissions
                    Case 3
                        Return B_CO2emissions
                    Case 4
                        Return Q_CO2emissions
                    Case 5
                        Return W_CO2emissions
                    Case 6
                        Return C_CO2emissions
                    Case 7
                        Return D_CO2emissions
                    Case 8
                        Return E_CO2emissions
                    Case 9
                        Return F_CO2emissions
                    Case 10
                        Return G_CO2emissions
                    Case 11
                        Return H_CO2emissions
                    Case 12
                        Return J_CO2emissions
                    Case 13
                        Return K_CO2emissions
                    Case 14
                        Return I_CO2emissions
                    Case 15
                        Return R_CO2emissions
                    Case 16
                        Return S_CO2emissions
                    Case 17
                        Return T_CO2emissions
                    Case 18
                        Return T2_CO2emissions
                    Case 19
                        Return L_CO2emissions
                    Case 20
                        Return M_CO2emissions
                    Case 21
                        Return N_CO2emissions
                    Case 22
                        Return Y_CO2emissions
                    Case 23
                        Return O_CO2emissions
                    Case 24
                        Return P_CO2emissions
                    Case 25
                        Return X_CO2emissions
                    Case 26
                        Return U_CO2emissions
                    Case 27
                        Return V_CO2emissions
                    Case 28
                        Return Q2_CO2emissions
                    Case 29
                        Return J2_CO2emissions
                    Case 30
                        Return Z1_CO2emissions
                    Case 31
                        Return Z2_CO2emissions
                    Case 32
                        Return Z3_CO2emissions
                End Select
                ' 0 for an unmatched index, which can't be told apart from an option whose stored
                ' emissions are 0.
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Returns the selected option's EnergyCost field. For example, SelectedIndex = 26 returns
        ''' U_EnergyCost. The value is read as stored, and EnergyCostM2 is a separate field with its
        ''' own getter.
        ''' </summary>
        Public ReadOnly Property EnergyCost() As Double
            Get
                ' Each case returns a field directly, and the getter has no side effects, so
                ' calling it repeatedly with the same SelectedIndex gives the same result until a
                ' field changes.
                Select Case SelectedIndex
                    Case 0
                        Return A_EnergyCost
                    Case 1
                        Return A2_EnergyCost
                    Case 2
                        Return A3_EnergyCost
                    Case 3
                        Return B_EnergyCost
                    Case 4
                        Return Q_EnergyCost
                    Case 5
                        Return W_EnergyCost
                    Case 6
                        Return C_EnergyCost
                    Case 7
                        Return D_EnergyCost
                    Case 8
                        Return E_EnergyCost
                    Case 9
                        Return F_EnergyCost
                    Case 10
                        Return G_EnergyCost
                    Case 11
                        Return H_EnergyCost
                    Case 12
                        Return J_EnergyCost
                    Case 13
                        Return K_EnergyCost
                    Case 14
                        Return I_EnergyCost
                    Case 15
                        Return R_EnergyCost
                    Case 16
                        Return S_EnergyCost
                    Case 17
                        Return T_EnergyCost
                    Case 18
                        Return T2_EnergyCost
                    Case 19
                        Return L_EnergyCost
                    Case 20
                        Return M_EnergyCost
                    Case 21
                        Return N_EnergyCost
                    Case 22
                        Return Y_EnergyCost
                    Case 23
                        Return O_EnergyCost
                    Case 24
                        Return P_EnergyCost
                    Case 25
                        Return X_EnergyCost
                    Case 26
                        Return U_EnergyCost
                    Case 27
                        Return V_EnergyCost
                    Case 28
                        Return Q2_EnergyCost
                    Case 29
                        Return J2_EnergyCost
                    Case 30
                        Return Z1_EnergyCost
                    Case 31
                        Return Z2_EnergyCost
                    Case 32
                        Return Z3_EnergyCost
                End Select
                ' Fallback 0 for an index with no case.
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Returns the selected option's PrimaryEnergy field. For example, SelectedIndex = 27
        ''' returns V_PrimaryEnergy. PrimaryEnergyM2, further down, reads a distinct field for the
        ''' same index.
        ''' </summary>
        Public ReadOnly Property PrimaryEnergy() As Double
            Get
                ' Same thirty-three cases as every other getter. Skipping or renumbering one here
                ' would make PrimaryEnergy disagree with the other properties for that index.
                Select Case SelectedIndex
                    Case 0
                        Return A_PrimaryEnergy
                    Case 1
                        Return A2_PrimaryEnergy
                    Case 2
                        Return A3_PrimaryEnergy
                    Case 3
                        Return B_PrimaryEnergy
                    Case 4
                        Return Q_PrimaryEnergy
                    Case 5
                        Return W_PrimaryEnergy
                    Case 6
                        Return C_PrimaryEnergy
                    Case 7
                        Return D_PrimaryEnergy
                    Case 8
                        Return E_PrimaryEnergy
                    Case 9
                        Return F_PrimaryEnergy
                    Case 10
                        Return G_PrimaryEnergy
                    Case 11
                        Return H_PrimaryEnergy
                    Case 12
                        Return J_PrimaryEnergy
                    Case 13
                        Return K_PrimaryEnergy
                    Case 14
                        Return I_PrimaryEnergy
                    Case 15
                        Return R_PrimaryEnergy
                    Case 16
                        Return S_PrimaryEnergy
                    Case 17
                        Return T_PrimaryEnergy
                    Case 18
                        Return T2_PrimaryEnergy
                    Case 19
                        Return L_PrimaryEnergy
                    Case 20
                        Return M_PrimaryEnergy
                    Case 21
                        Return N_PrimaryEnergy
                    Case 22
                        Return Y_PrimaryEnergy
                    Case 23
                        Return O_PrimaryEnergy
                    Case 24
                        Return P_PrimaryEnergy
                    Case 25
                        Return X_PrimaryEnergy
                    Case 26
                        Return U_PrimaryEnergy
                    Case 27
                        Return V_PrimaryEnergy
                    Case 28
                        Return Q2_PrimaryEnergy
                    Case 29
                        Return J2_PrimaryEnergy
                    Case 30
                        Return Z1_PrimaryEnergy
                    Case 31
                        Return Z2_PrimaryEnergy
                    Case 32
                        Return Z3_PrimaryEnergy
                End Select
                ' Returns 0 when SelectedIndex is outside 0 to 32.
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Returns the selected option's CO2emissionsM2 field, a separate stored value and not
        ''' CO2emissions divided by anything here. For example, SelectedIndex = 29 returns
        ''' J2_CO2emissionsM2, while 12 returns J_CO2emissionsM2.
        ''' </summary>
        Public ReadOnly Property CO2emissionsM2() As Double
            Get
                ' J2 sits at 29, between Q2 at 28 and Z1 at 30. These late indexes follow the same
                ' order in every getter.
                Select Case SelectedIndex
                    Case 0
                        Return A_CO2emissionsM2
                    Case 1
                        Return A2_CO2emissionsM2
                    Case 2
                        Return A3_CO2emissionsM2
                    Case 3
                        Return B_CO2emissionsM2
                    Case 4
                        Return Q_CO2emissionsM2
                    Case 5
                        Return W_CO2emissionsM2
                    Case 6
                        Return C_CO2emissionsM2
                    Case 7
                        Return D_CO2emissionsM2
                    Case 8
                        Return E_CO2emissionsM2
                    Case 9
                        Return F_CO2emissionsM2
                    Case 10
                        Return G_CO2emissionsM2
                    Case 11
                        Return H_CO2emissionsM2
                    Case 12
                        Return J_CO2emissionsM2
                    Case 13
                        Return K_CO2emissionsM2
                    Case 14
                        Return I_CO2emissionsM2
                    Case 15
                        Return R_CO2emissionsM2
                    Case 16
                        Return S_CO2emissionsM2
                    Case 17
                        Return T_CO2emissionsM2
                    Case 18
                        Return T2_CO2emissionsM2
                    Case 19
                        Return L_CO2emissionsM2
                    Case 20
                        Return M_CO2emissionsM2
                    Case 21
                        Return N_CO2emissionsM2
                    Case 22
                        Return Y_CO2emissionsM2
                    Case 23
                        Return O_CO2emissionsM2
                    Case 24
                        Return P_CO2emissionsM2
                    Case 25
                        Return X_CO2emissionsM2
                    Case 26
                        Return U_CO2emissionsM2
                    Case 27
                        Return V_CO2emissionsM2
                    Case 28
                        Return Q2_CO2emissionsM2
                    Case 29
                        Return J2_CO2emissionsM2
                    Case 30
                        Return Z1_CO2emissionsM2
                    Case 31
                        Return Z2_CO2emissionsM2
                    Case 32
                        Return Z3_CO2emissionsM2
                End Select
                ' 0 for an index that no case covers.
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Returns the selected option's CO2emissionsKG field. For example, SelectedIndex = 30
        ''' returns Z1_CO2emissionsKG. It is independent of CO2emissions and CO2emissionsM2, and the
        ''' three can be read together for one index because they share the mapping.
        ''' </summary>
        Public ReadOnly Property CO2emissionsKG() As Double
            Get
                ' Dispatch identical to the other getters, so Z1 at 30 here is the same option as
                ' Z1_Status at 30.
                Select Case SelectedIndex
                    Case 0
                        Return A_CO2emissionsKG
                    Case 1
                        Return A2_CO2emissionsKG
                    Case 2
                        Return A3_CO2emissionsKG
                    Case 3
                        Return B_CO2emissionsKG
                    Case 4
                        Return Q_CO2emissionsKG
                    Case 5
                        Return W_CO2emissionsKG
                    Case 6
                        Return C_CO2emissionsKG
                    Case 7
                        Return D_CO2emissionsKG
                    Case 8
                        Return E_CO2emissionsKG
                    Case 9
                        Return F_CO2emissionsKG
                    Case 10
                        Return G_CO2emissionsKG
                    Case 11
                        Return H_CO2emissionsKG
                    Case 12
                        Return J_CO2emissionsKG
                    Case 13
                        Return K_CO2emissionsKG
                    Case 14
                        Return I_CO2emissionsKG
                    Case 15
                        Return R_CO2emissionsKG
                    Case 16
                        Return S_CO2emissionsKG
                    Case 17
                        Return T_CO2emissionsKG
                    Case 18
                        Return T2_CO2emissionsKG
                    Case 19
                        Return L_CO2emissionsKG
                    Case 20
                        Return M_CO2emissionsKG
                    Case 21
                        Return N_CO2emissionsKG
                    Case 22
                        Return Y_CO2emissionsKG
                    Case 23
                        Return O_CO2emissionsKG
                    Case 24
                        Return P_CO2emissionsKG
                    Case 25
                        Return X_CO2emissionsKG
                    Case 26
                        Return U_CO2emissionsKG
                    Case 27
                        Return V_CO2emissionsKG
                    Case 28
                        Return Q2_CO2emissionsKG
                    Case 29
                        Return J2_CO2emissionsKG
                    Case 30
                        Return Z1_CO2emissionsKG
                    Case 31
                        Return Z2_CO2emissionsKG
                    Case 32
                        Return Z3_CO2emissionsKG
                End Select
                ' Unmatched index yields 0 rather than an exception.
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Returns the selected option's EnergyCostM2 field, read directly and not computed from
        ''' EnergyCost. For example, SelectedIndex = 31 returns Z2_EnergyCostM2.
        ''' </summary>
        Public ReadOnly Property EnergyCostM2() As Double
            Get
                ' Z2 is the second of the three final groups, at 31, between Z1 at 30 and Z3 at
                ' 32.
                Select Case SelectedIndex
                    Case 0
                        Return A_EnergyCostM2
                    Case 1
                        Return A2_EnergyCostM2
                    Case 2
                        Return A3_EnergyCostM2
                    Case 3
                        Return B_EnergyCostM2
                    Case 4
                        Return Q_EnergyCostM2
                    Case 5
                        Return W_EnergyCostM2
                    Case 6
                        Return C_EnergyCostM2
                    Case 7
                        Return D_EnergyCostM2
                    Case 8
                        Return E_EnergyCostM2
                    Case 9
                        Return F_EnergyCostM2
                    Case 10
                        Return G_EnergyCostM2
                    Case 11
                        Return H_EnergyCostM2
                    Case 12
                        Return J_EnergyCostM2
                    Case 13
                        Return K_EnergyCostM2
                    Case 14
                        Return I_EnergyCostM2
                    Case 15
                        Return R_EnergyCostM2
                    Case 16
                        Return S_EnergyCostM2
                    Case 17
                        Return T_EnergyCostM2
                    Case 18
                        Return T2_EnergyCostM2
                    Case 19
                        Return L_EnergyCostM2
                    Case 20
                        Return M_EnergyCostM2
                    Case 21
                        Return N_EnergyCostM2
                    Case 22
                        Return Y_EnergyCostM2
                    Case 23
                        Return O_EnergyCostM2
                    Case 24
                        Return P_EnergyCostM2
                    Case 25
                        Return X_EnergyCostM2
                    Case 26
                        Return U_EnergyCostM2
                    Case 27
                        Return V_EnergyCostM2
                    Case 28
                        Return Q2_EnergyCostM2
                    Case 29
                        Return J2_EnergyCostM2
                    Case 30
                        Return Z1_EnergyCostM2
                    Case 31
                        Return Z2_EnergyCostM2
                    Case 32
                        Return Z3_EnergyCostM2
                End Select
                ' 0 for any index outside 0 to 32.
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Returns the selected option's PrimaryEnergyM2 field. For example, SelectedIndex = 32
        ''' returns Z3_PrimaryEnergyM2, the highest case. Like every getter in the structure, it
        ''' only reads a field and never writes one.
        ''' </summary>
        Public ReadOnly Property PrimaryEnergyM2() As Double
            Get
                ' Last copy of the shared index order. A new option added after Z3 would need Case
                ' 33 here and in each of the thirteen getters above.
                Select Case SelectedIndex
                    Case 0
                        Return A_PrimaryEnergyM2
                    Case 1
                        Return A2_PrimaryEnergyM2
                    Case 2
                        Return A3_PrimaryEnergyM2
                    Case 3
                        Return B_PrimaryEnergyM2
                    Case 4
                        Return Q_PrimaryEnergyM2
                    Case 5
                        Return W_PrimaryEnergyM2
                    Case 6
                        Return C_PrimaryEnergyM2
                    Case 7
                        Return D_PrimaryEnergyM2
                    Case 8
                        Return E_PrimaryEnergyM2
                    Case 9
                        Return F_PrimaryEnergyM2
                    Case 10
                        Return G_PrimaryEnergyM2
                    Case 11
                        Return H_PrimaryEnergyM2
                    Case 12
                        Return J_PrimaryEnergyM2
                    Case 13
                        Return K_PrimaryEnergyM2
                    Case 14
                        Return I_PrimaryEnergyM2
                    Case 15
                        Return R_PrimaryEnergyM2
                    Case 16
                        Return S_PrimaryEnergyM2
                    Case 17
                        Return T_PrimaryEnergyM2
                    Case 18
                        Return T2_PrimaryEnergyM2
                    Case 19
                        Return L_PrimaryEnergyM2
                    Case 20
                        Return M_PrimaryEnergyM2
                    Case 21
                        Return N_PrimaryEnergyM2
                    Case 22
                        Return Y_PrimaryEnergyM2
                    Case 23
                        Return O_PrimaryEnergyM2
                    Case 24
                        Return P_PrimaryEnergyM2
                    Case 25
                        Return X_PrimaryEnergyM2
                    Case 26
                        Return U_PrimaryEnergyM2
                    Case 27
                        Return V_PrimaryEnergyM2
                    Case 28
                        Return Q2_PrimaryEnergyM2
                    Case 29
                        Return J2_PrimaryEnergyM2
                    Case 30
                        Return Z1_PrimaryEnergyM2
                    Case 31
                        Return Z2_PrimaryEnergyM2
                    Case 32
                        Return Z3_PrimaryEnergyM2
                End Select
                ' 0 when no case matches, for example SelectedIndex = 33.
                Return 0
            End Get
        End Property

    End Structure

#End Region

#End Region

End Class
