' Converts assessment text and enumeration values into the numeric or string codes written to the
' register, and defines a record of 22 lettered improvement rows. Option Compare Text is in force,
' so the string lookups match regardless of case. Each lookup throws on a value it does not
' recognise instead of falling back to a default. The record holds one Selected, Letter and
' Measure triple for each letter from A to V. SelectedIndex decides which triple the Selected,
' Letter and Measure properties read and write, so callers must set the index before using those
' properties.
Option Compare Text

Imports System.Math

Partial Public Class SAP2009Outputs : Inherits SAP2009Calculations


#Region "Lookup Functions"

    ''' <summary>
    ''' Maps a ventilation description to 0 for natural, 1 for mechanical with heat recovery and 2
    ''' for mechanical. Text comparison lets "natural" or "MECHANICAL" match as well. Empty or
    ''' unrecognised text throws, and the rejected value appears in quotes in the message.
    ''' </summary>
    Private Function VentilationTypeCode(ByVal value As String) As Integer
        Select Case value
            Case "Natural"
                Return 0
            Case "Mechanical with Heat Recovery", "Mechanical with heat recovery"
                Return 1
            Case "Mechanical"
                Return 2
            Case Else
                Throw New System.Exception("Invalid VentilationTypeCode provided """ & value & """")
        End Select
    End Function

    ''' <summary>
    ''' Only two sources have codes here, 2 for manufacturer data and 4 for BFRC, so this never
    ''' returns 1 or 3. Any other source, including an empty one, throws.
    ''' </summary>
    Private Function OpeningDataSourceCode(ByVal value As String) As Integer
        Select Case value
            Case "Manufacturer"
                Return 2
            Case "BFRC"
                Return 4
            Case Else
                Throw New System.Exception("Invalid OpeningDataSourceCode """ & value & """")
        End Select
    End Function

    ''' <summary>
    ''' Returns the transaction code as text from "1" to "5", not as a number. A marketed sale and a
    ''' single survey both give "1". Any other label throws.
    ''' </summary>
    Private Function TransactionType(ByVal value As String) As String
        Select Case value
            Case "Marketed Sale", "Single Survey"
                Return "1"
            Case "Non-Marketed Sale"
                Return "2"
            Case "Rental (Social)"
                Return "3"
            Case "Rental (Private)"
                Return "4"
            Case "Not Sale or Rental"
                Return "5"
            Case Else
                Throw New System.Exception("Invalid transactiontype """ & value & """")
        End Select
    End Function

    ''' <summary>
    ''' The register's categories: 1 cost effective (Normal, and Lower in Northern Ireland), 2 not
    ''' cost effective (Higher), 3 alternative or further measures. Deselected has no code.
    ''' </summary>
    Private Function RecommendationCategoryCode(ByVal value As RecommendationCost) As Integer
        Select Case value
            Case RecommendationCost.Normal, RecommendationCost.Lower
                Return 1
            Case RecommendationCost.Higher
                Return 2
            Case RecommendationCost.Further, RecommendationCost.Alternative
                Return 3
            ' Any enumeration member not listed above reaches here and throws, so recommendations
            ' without a category must be filtered out before this is called.
            Case Else
                Throw New System.Exception("Unknown RecommendationCategoryCode value assigned")
        End Select
    End Function

    ''' <summary>
    ''' Works out the Green Deal code from the answer in value, the recommendation's cost band and
    ''' its type. The checks run in order: an Alternative recommendation gives "NI" whatever the
    ''' answer, a missing answer then gives "1", and only after that is the answer itself matched.
    ''' Example: value "Yes" with cost Normal gives "3", while the same value with cost Alternative
    ''' gives "NI".
    ''' </summary>
    Private Function GreenDealCategoryCode(ByVal value As String, ByVal cost As RecommendationCost, ByVal category As String, ByVal type As String) As String
        If cost = RecommendationCost.Alternative Then Return "NI"
        ' Null and empty are both treated as an unanswered question and mapped to "1" before the
        ' Select runs.
        If String.IsNullOrEmpty(value) Then Return "1"

        ' Not Assessed, Yes or No
        Select Case value
            Case "No"
                Return "2"
            Case "Yes"
                Return "3"
            ' "Not Assessed" and the s_NA marker give "1" only when type is "E", which also
            ' matches "e" under text comparison. Every other type gives "NI". Example: "Not
            ' Assessed" with type "F" gives "NI".
            Case "Not Assessed", s_NA
                If type = "E" Then
                    Return "1"
                Else
                    Return "NI"
                End If
            ' Any other non-empty answer throws, so a new answer option needs its own Case here.
            Case Else
                Throw New System.Exception("Ivalid GreenDealCategory """ & value & """")
        End Select
    End Function

#End Region

    ''' <summary>
    ''' Holds one record: header fields shared by the whole record, plus 22 lettered rows A to V,
    ''' each with Selected, Letter and Measure. As a Structure it is copied on assignment and when
    ''' passed ByVal. Setting SelectedIndex or a row through such a copy therefore leaves the
    ''' original unchanged.
    ''' </summary>
    Public Structure sCarbonInHomes_Def

        Public Const NoOfImprovements As Integer = 21

        ''' <summary>
        ''' Row indices run from A as 0 to V as 21. These are the only SelectedIndex values the
        ''' accessor properties respond to.
        ''' </summary>
        Public Const A_Index As Integer = 0
        Public Const B_Index As Integer = 1
        Public Const C_Index As Integer = 2
        Public Const D_Index As Integer = 3
        Public Const E_Index As Integer = 4
        Public Const F_Index As Integer = 5
        Public Const G_Index As Integer = 6
        Public Const H_Index As Integer = 7
        Public Const I_Index As Integer = 8
        Public Const J_Index As Integer = 9
        Public Const K_Index As Integer = 10
        Public Const L_Index As Integer = 11
        Public Const M_Index As Integer = 12
        Public Const N_Index As Integer = 13
        Public Const O_Index As Integer = 14
        Public Const P_Index As Integer = 15
        Public Const Q_Index As Integer = 16
        Public Const R_Index As Integer = 17
        Public Const S_Index As Integer = 18
        Public Const T_Index As Integer = 19
        Public Const U_Index As Integer = 20
        Public Const V_Index As Integer = 21

        ''' <summary>
        ''' Starts at 0, so a new record routes to row A. Any value outside 0 to 21 makes the
        ''' getters return False or "" and the setters do nothing.
        ''' </summary>
        Public SelectedIndex As Integer 'indicates which row should be treated as current for selected, Letter and Measure

        ''' <summary>
        ''' The header fields from here to DatasetDate are not switched by SelectedIndex, and the
        ''' record holds one set of them.
        ''' </summary>
        Public ProjectCode As Integer
        Public AssessmentName As String
        Public AssessmentDate As Date
        Public AssessmentType As String
        Public SubsetType As String
        Public SubsetName As String
        Public DatasetType As String
        Public DatasetName As String
        Public DatasetDate As Date

        ''' <summary>
        ''' Every letter repeats this same triple of fields. Adding a row needs the three fields, a
        ''' new index constant and a new Case in each of the six getter and setter switches below.
        ''' </summary>
        Public A_Selected As Boolean
        Public A_Letter As String
        Public A_Measure As String

        Public B_Selected As Boolean
        Public B_Letter As String
        Public B_Measure As String

        Public C_Selected As Boolean
        Public C_Letter As String
        Public C_Measure As String

        Public D_Selected As Boolean
        Public D_Letter As String
        Public D_Measure As String

        Public E_Selected As Boolean
        Public E_Letter As String
        Public E_Measure As String

        Public F_Selected As Boolean
        Public F_Letter As String
        Public F_Measure As String

        Public G_Selected As Boolean
        Public G_Letter As String
        Public G_Measure As String

        Public H_Selected As Boolean
        Public H_Letter As String
        Public H_Measure As String

        Public I_Selected As Boolean
        Public I_Letter As String
        Public I_Measure As String

        Public J_Selected As Boolean
        Public J_Letter As String
        Public J_Measure As String

        Public K_Selected As Boolean
        Public K_Letter As String
        Public K_Measure As String

        Public L_Selected As Boolean
        Public L_Letter As String
        Public L_Measure As String

        Public M_Selected As Boolean
        Public M_Letter As String
        Public M_Measure As String

        Public N_Selected As Boolean
        Public N_Letter As String
        Public N_Measure As String

        Public O_Selected As Boolean
        Public O_Letter As String
        Public O_Measure As String

        Public P_Selected As Boolean
        Public P_Letter As String
        Public P_Measure As String

        Public Q_Selected As Boolean
        Public Q_Letter As String
        Public Q_Measure As String

        Public R_Selected As Boolean
        Public R_Letter As String
        Public R_Measure As String

        Public S_Selected As Boolean
        Public S_Letter As String
        Public S_Measure As String

        Public T_Selected As Boolean
        Public T_Letter As String
        Public T_Measure As String

        Public U_Selected As Boolean
        Public U_Letter As String
        Public U_Measure As String

        Public V_Selected As Boolean
        Public V_Letter As String
        Public V_Measure As String

        ''' <summary>
        ''' Reads or writes the Selected flag of the row chosen by SelectedIndex, so the same code
        ''' can walk all rows by changing only the index.
        ''' </summary>
        Public Property Selected As Boolean
            Get
                ' ret is an Integer. CInt(True) is -1 and CInt(False) is 0, and Return converts
                ' the result back to Boolean, with any nonzero value becoming True. Example:
                ' SelectedIndex 2 with C_Selected True gives ret -1, which is returned as True.
                ' Index 30 leaves ret at 0, which is returned as False.
                Dim ret As Integer = 0
                Select Case SelectedIndex
                    Case A_Index : ret = CInt(A_Selected)
                    Case B_Index : ret = CInt(B_Selected)
                    Case C_Index : ret = CInt(C_Selected)
                    Case D_Index : ret = CInt(D_Selected)
                    Case E_Index : ret = CInt(E_Selected)
                    Case F_Index : ret = CInt(F_Selected)
                    Case G_Index : ret = CInt(G_Selected)
                    Case H_Index : ret = CInt(H_Selected)
                    Case I_Index : ret = CInt(I_Selected)
                    Case J_Index : ret = CInt(J_Selected)
                    Case K_Index : ret = CInt(K_Selected)
                    Case L_Index : ret = CInt(L_Selected)
                    Case M_Index : ret = CInt(M_Selected)
                    Case N_Index : ret = CInt(N_Selected)
                    Case O_Index : ret = CInt(O_Selected)
                    Case P_Index : ret = CInt(P_Selected)
                    Case Q_Index : ret = CInt(Q_Selected)
                    Case R_Index : ret = CInt(R_Selected)
                    Case S_Index : ret = CInt(S_Selected)
                    Case T_Index : ret = CInt(T_Selected)
                    Case U_Index : ret = CInt(U_Selected)
                    Case V_Index : ret = CInt(V_Selected)
                End Select
                Return ret
            End Get
            Set(ByVal value As Boolean)
                ' Only the flag of the chosen row changes. An out-of-range index discards the
                ' value without raising an error.
                Select Case SelectedIndex
                    Case A_Index : A_Selected = value
                    Case B_Index : B_Selected = value
                    Case C_Index : C_Selected = value
                    Case D_Index : D_Selected = value
                    Case E_Index : E_Selected = value
                    Case F_Index : F_Selected = value
                    Case G_Index : G_Selected = value
                    Case H_Index : H_Selected = value
                    Case I_Index : I_Selected = value
                    Case J_Index : J_Selected = value
                    Case K_Index : K_Selected = value
                    Case L_Index : L_Selected = value
                    Case M_Index : M_Selected = value
                    Case N_Index : N_Selected = value
                    Case O_Index : O_Selected = value
                    Case P_Index : P_Selected = value
                    Case Q_Index : Q_Selected = value
                    Case R_Index : R_Selected = value
                    Case S_Index : S_Selected = value
                    Case T_Index : T_Selected = value
                    Case U_Index : U_Selected = value
                    Case V_Index : V_Selected = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Gives access to the Letter of the row chosen by SelectedIndex, using the same routing as
        ''' Selected.
        ''' </summary>
        Public Property Letter As String
            Get
                ' An out-of-range index returns "". An in-range row whose letter was never
                ' assigned returns Nothing, because string fields start as Nothing, so callers
                ' testing for "" should allow for both.
                Dim ret As String = ""
                Select Case SelectedIndex
                    Case A_Index : ret = A_Letter
                    Case B_Index : ret = B_Letter
                    Case C_Index : ret = C_Letter
                    Case D_Index : ret = D_Letter
                    Case E_Index : ret = E_Letter
                    Case F_Index : ret = F_Letter
                    Case G_Index : ret = G_Letter
                    Case H_Index : ret = H_Letter
                    Case I_Index : ret = I_Letter
                    Case J_Index : ret = J_Letter
                    Case K_Index : ret = K_Letter
                    Case L_Index : ret = L_Letter
                    Case M_Index : ret = M_Letter
                    Case N_Index : ret = N_Letter
                    Case O_Index : ret = O_Letter
                    Case P_Index : ret = P_Letter
                    Case Q_Index : ret = Q_Letter
                    Case R_Index : ret = R_Letter
                    Case S_Index : ret = S_Letter
                    Case T_Index : ret = T_Letter
                    Case U_Index : ret = U_Letter
                    Case V_Index : ret = V_Letter
                End Select
                Return ret
            End Get
            Set(ByVal value As String)
                ' Writes only the chosen row's letter. Example: SelectedIndex 21 with value "V"
                ' sets V_Letter, while SelectedIndex 22 leaves every row untouched.
                Select Case SelectedIndex
                    Case A_Index : A_Letter = value
                    Case B_Index : B_Letter = value
                    Case C_Index : C_Letter = value
                    Case D_Index : D_Letter = value
                    Case E_Index : E_Letter = value
                    Case F_Index : F_Letter = value
                    Case G_Index : G_Letter = value
                    Case H_Index : H_Letter = value
                    Case I_Index : I_Letter = value
                    Case J_Index : J_Letter = value
                    Case K_Index : K_Letter = value
                    Case L_Index : L_Letter = value
                    Case M_Index : M_Letter = value
                    Case N_Index : N_Letter = value
                    Case O_Index : O_Letter = value
                    Case P_Index : P_Letter = value
                    Case Q_Index : Q_Letter = value
                    Case R_Index : R_Letter = value
                    Case S_Index : S_Letter = value
                    Case T_Index : T_Letter = value
                    Case U_Index : U_Letter = value
                    Case V_Index : V_Letter = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Gives access to the Measure of the row chosen by SelectedIndex, with the same index
        ''' rules as Letter.
        ''' </summary>
        Public Property Measure As String
            Get
                ' As with Letter, "" comes back only for an index outside 0 to 21, while an
                ' unassigned in-range row yields Nothing.
                Dim ret As String = ""
                Select Case SelectedIndex
                    Case A_Index : ret = A_Measure
                    Case B_Index : ret = B_Measure
                    Case C_Index : ret = C_Measure
                    Case D_Index : ret = D_Measure
                    Case E_Index : ret = E_Measure
                    Case F_Index : ret = F_Measure
                    Case G_Index : ret = G_Measure
                    Case H_Index : ret = H_Measure
                    Case I_Index : ret = I_Measure
                    Case J_Index : ret = J_Measure
                    Case K_Index : ret = K_Measure
                    Case L_Index : ret = L_Measure
                    Case M_Index : ret = M_Measure
                    Case N_Index : ret = N_Measure
                    Case O_Index : ret = O_Measure
                    Case P_Index : ret = P_Measure
                    Case Q_Index : ret = Q_Measure
                    Case R_Index : ret = R_Measure
                    Case S_Index : ret = S_Measure
                    Case T_Index : ret = T_Measure
                    Case U_Index : ret = U_Measure
                    Case V_Index : ret = V_Measure
                End Select
                Return ret
            End Get
            Set(ByVal value As String)
                ' Writes only the chosen row's measure text. Example: SelectedIndex 3 stores the
                ' value in D_Measure, and any index outside the range drops it.
                Select Case SelectedIndex
                    Case A_Index : A_Measure = value
                    Case B_Index : B_Measure = value
                    Case C_Index : C_Measure = value
                    Case D_Index : D_Measure = value
                    Case E_Index : E_Measure = value
                    Case F_Index : F_Measure = value
                    Case G_Index : G_Measure = value
                    Case H_Index : H_Measure = value
                    Case I_Index : I_Measure = value
                    Case J_Index : J_Measure = value
                    Case K_Index : K_Measure = value
                    Case L_Index : L_Measure = value
                    Case M_Index : M_Measure = value
                    Case N_Index : N_Measure = value
                    Case O_Index : O_Measure = value
                    Case P_Index : P_Measure = value
                    Case Q_Index : Q_Measure = value
                    Case R_Index : R_Measure = value
                    Case S_Index : S_Measure = value
                    Case T_Index : T_Measure = value
                    Case U_Index : U_Measure = value
                    Case V_Index : V_Measure = value
                End Select
            End Set
        End Property

    End Structure

End Class
