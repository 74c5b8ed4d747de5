' Builds the recommendation list for an assessment and declares the supporting types. The
' constructor of SAP2009Recommendations reads the per-letter fields of an SAP2009Improvements
' object by reflection and keeps every letter whose status is not "Not Applicable". For
' recommended letters it looks up the title, text and action from a table, choosing the language
' columns by the Welsh flag and region. GetCostMeasures, FigureOutTotalCost and StatusCount then
' work only on that stored list, so the constructor must finish first. Option Compare Text makes
' every "=" and "<>" string test here case-insensitive, including the region, letter and status
' checks.
Option Compare Text

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    ''' <summary>
    ''' Values 1 to 23 identify output kinds. The alias names further down reuse the same numbers,
    ''' so the enum holds two names per value. Which name ToString returns for a duplicated value is
    ''' not defined by .NET, so code should compare values, not names.
    ''' </summary>
    Public Enum sapOutputType As Integer
        sapOutputType_InputData = 1
        sapOutputType_InputDataI = 2
        sapOutputType_RHI = 3
        sapOutputType_FEE = 4
        sapOutputType_SAP = 5
        sapOutputType_DER = 6
        sapOutputType_TER = 7
        sapOutputType_SAPI = 8
        sapOutputType_Costs = 9
        sapOutputType_CostsI = 10
        sapOutputType_Summary = 11
        sapOutputType_BRegs = 12
        sapOutputType_Overheating = 13
        sapOutputType_ZCHCertificate = 14
        sapOutputType_Improvements = 15
        sapOutputType_EPCDataRDSAP = 16
        sapOutputType_InputDataRDSAP = 17
        sapOutputType_InputDataIRDSAP = 18
        sapOutputType_ImprovementsRDSAP = 19
        sapOutputType_ImprovementsRDSAPNI = 20

        ''' <summary>
        ''' These three values follow the others without a gap, so the numbering stays continuous at
        ''' 21, 22 and 23.
        ''' </summary>
        sapOutputType_BoilerDetails = 21
        sapOutputType_FGHRSDetails = 22
        sapOutputType_WWHRSDetails = 23

        ' The names Save dispatches on, one for each member above, with the same values.
        InputOnly = sapOutputType_InputData
        InputImprove = sapOutputType_InputDataI
        HeatDemandOnly = sapOutputType_RHI
        FEEOnly = sapOutputType_FEE
        EnergyRatingsOnly = sapOutputType_SAP
        DEREmissionsOnly = sapOutputType_DER
        TERCalculations = sapOutputType_TER
        CalcPlusImprove = sapOutputType_SAPI
        EnergyRatingsSummary = sapOutputType_Costs
        EnergyRatingsPlusImprove = sapOutputType_CostsI
        Summary = sapOutputType_Summary
        BRegCheckList = sapOutputType_BRegs
        Overheating = sapOutputType_Overheating
        ZCHCertificate = sapOutputType_ZCHCertificate
        Improvements = sapOutputType_Improvements
        EPCData = sapOutputType_EPCDataRDSAP
        inputRDSAP = sapOutputType_InputDataRDSAP
        inputRDSAPApplied = sapOutputType_InputDataIRDSAP
        Improvements2RDSAP = sapOutputType_ImprovementsRDSAP
        Improvements2RDSAPNI = sapOutputType_ImprovementsRDSAPNI
        BoilerDetailsRDSAP = sapOutputType_BoilerDetails
        FGHRSDetailsRDSAP = sapOutputType_FGHRSDetails
        WWHRSDetailsRDSAP = sapOutputType_WWHRSDetails
    End Enum


    ''' <summary>
    ''' Holds 22 cost/unit pairs, A to V. One pair at a time is exposed through IndicativeCost and
    ''' UOM, chosen by SelectedIndex. Because this is a structure, assigning it copies every field.
    ''' Changing SelectedIndex or a cost on a copy leaves the original unchanged.
    ''' </summary>
    Structure sCarbonInHomes_IndicativeCosts
        Public Const NoOfImprovements = 21
        ''' <summary>
        ''' Each *_Index constant is the SelectedIndex value that routes IndicativeCost and UOM to
        ''' that letter's pair. They run from A = 0 to V = 21.
        ''' </summary>
        Public Const A_Index = 0
        Public Const B_Index = 1
        Public Const C_Index = 2
        Public Const D_Index = 3
        Public Const E_Index = 4
        Public Const F_Index = 5
        Public Const G_Index = 6
        Public Const H_Index = 7
        Public Const I_Index = 8
        Public Const J_Index = 9
        Public Const K_Index = 10
        Public Const L_Index = 11
        Public Const M_Index = 12
        Public Const N_Index = 13
        Public Const O_Index = 14
        Public Const P_Index = 15
        Public Const Q_Index = 16
        Public Const R_Index = 17
        Public Const S_Index = 18
        Public Const T_Index = 19
        Public Const U_Index = 20
        Public Const V_Index = 21

        ''' <summary>
        ''' Selects which letter pair the IndicativeCost and UOM properties read and write. For
        ''' example, 3 maps to D_IndicativeCost and D_UOM. Values outside 0 to 21 match no case.
        ''' </summary>
        Public SelectedIndex As Integer
        ''' <summary>
        ''' CostCode and DateUpdated are not touched by Init or by the indexed properties, so they
        ''' keep whatever the caller last set.
        ''' </summary>
        Public CostCode As Integer
        Public DateUpdated As DateTime

        Public A_IndicativeCost As Double
        Public A_UOM As String
        Public B_IndicativeCost As Double
        Public B_UOM As String
        Public C_IndicativeCost As Double
        Public C_UOM As String
        Public D_IndicativeCost As Double
        Public D_UOM As String
        Public E_IndicativeCost As Double
        Public E_UOM As String
        Public F_IndicativeCost As Double
        Public F_UOM As String
        Public G_IndicativeCost As Double
        Public G_UOM As String
        Public H_IndicativeCost As Double
        Public H_UOM As String
        Public I_IndicativeCost As Double
        Public I_UOM As String
        Public J_IndicativeCost As Double
        Public J_UOM As String
        Public K_IndicativeCost As Double
        Public K_UOM As String
        Public L_IndicativeCost As Double
        Public L_UOM As String
        Public M_IndicativeCost As Double
        Public M_UOM As String
        Public N_IndicativeCost As Double
        Public N_UOM As String
        Public O_IndicativeCost As Double
        Public O_UOM As String
        Public P_IndicativeCost As Double
        Public P_UOM As String
        Public Q_IndicativeCost As Double
        Public Q_UOM As String
        Public R_IndicativeCost As Double
        Public R_UOM As String
        Public S_IndicativeCost As Double
        Public S_UOM As String
        Public T_IndicativeCost As Double
        Public T_UOM As String
        Public U_IndicativeCost As Double
        Public U_UOM As String
        Public V_IndicativeCost As Double
        Public V_UOM As String


        ''' <summary>
        ''' Resets SelectedIndex to 0 (the A pair) and clears every cost to 0 and every unit to an
        ''' empty string. CostCode and DateUpdated are left as they were.
        ''' </summary>
        Public Sub Init()
            SelectedIndex = 0
            A_IndicativeCost = 0
            A_UOM = ""
            B_IndicativeCost = 0
            B_UOM = ""
            C_IndicativeCost = 0
            C_UOM = ""
            D_IndicativeCost = 0
            D_UOM = ""
            E_IndicativeCost = 0
            E_UOM = ""
            F_IndicativeCost = 0
            F_UOM = ""
            G_IndicativeCost = 0
            G_UOM = ""
            H_IndicativeCost = 0
            H_UOM = ""
            I_IndicativeCost = 0
            I_UOM = ""
            J_IndicativeCost = 0
            J_UOM = ""
            K_IndicativeCost = 0
            K_UOM = ""
            L_IndicativeCost = 0
            L_UOM = ""
            M_IndicativeCost = 0
            M_UOM = ""
            N_IndicativeCost = 0
            N_UOM = ""
            O_IndicativeCost = 0
            O_UOM = ""
            P_IndicativeCost = 0
            P_UOM = ""
            Q_IndicativeCost = 0
            Q_UOM = ""
            R_IndicativeCost = 0
            R_UOM = ""
            S_IndicativeCost = 0
            S_UOM = ""
            T_IndicativeCost = 0
            T_UOM = ""
            U_IndicativeCost = 0
            U_UOM = ""
            V_IndicativeCost = 0
            V_UOM = ""
        End Sub

        ''' <summary>
        ''' Reads or writes the cost of the pair chosen by SelectedIndex. With SelectedIndex = 21 it
        ''' returns V_IndicativeCost. With an index outside 0 to 21, Get returns 0 and Set silently
        ''' stores nothing.
        ''' </summary>
        Public Property IndicativeCost() As Double
            Get
                Dim dblReturnVal As Double = 0
                Select Case SelectedIndex
                    Case 0
                        dblReturnVal = A_IndicativeCost
                    Case 1
                        dblReturnVal = B_IndicativeCost
                    Case 2
                        dblReturnVal = C_IndicativeCost
                    Case 3
                        dblReturnVal = D_IndicativeCost
                    Case 4
                        dblReturnVal = E_IndicativeCost
                    Case 5
                        dblReturnVal = F_IndicativeCost
                    Case 6
                        dblReturnVal = G_IndicativeCost
                    Case 7
                        dblReturnVal = H_IndicativeCost
                    Case 8
                        dblReturnVal = I_IndicativeCost
                    Case 9
                        dblReturnVal = J_IndicativeCost
                    Case 10
                        dblReturnVal = K_IndicativeCost
                    Case 11
                        dblReturnVal = L_IndicativeCost
                    Case 12
                        dblReturnVal = M_IndicativeCost
                    Case 13
                        dblReturnVal = N_IndicativeCost
                    Case 14
                        dblReturnVal = O_IndicativeCost
                    Case 15
                        dblReturnVal = P_IndicativeCost
                    Case 16
                        dblReturnVal = Q_IndicativeCost
                    Case 17
                        dblReturnVal = R_IndicativeCost
                    Case 18
                        dblReturnVal = S_IndicativeCost
                    Case 19
                        dblReturnVal = T_IndicativeCost
                    Case 20
                        dblReturnVal = U_IndicativeCost
                    Case 21
                        dblReturnVal = V_IndicativeCost
                End Select
                Return (dblReturnVal)
            End Get
            Set(ByVal value As Double)
                Select Case SelectedIndex
                    Case 0
                        A_IndicativeCost = value
                    Case 1
                        B_IndicativeCost = value
                    Case 2
                        C_IndicativeCost = value
                    Case 3
                        D_IndicativeCost = value
                    Case 4
                        E_IndicativeCost = value
                    Case 5
                        F_IndicativeCost = value
                    Case 6
                        G_IndicativeCost = value
                    Case 7
                        H_IndicativeCost = value
                    Case 8
                        I_IndicativeCost = value
                    Case 9
                        J_IndicativeCost = value
                    Case 10
                        K_IndicativeCost = value
                    Case 11
                        L_IndicativeCost = value
                    Case 12
                        M_IndicativeCost = value
                    Case 13
                        N_IndicativeCost = value
                    Case 14
                        O_IndicativeCost = value
                    Case 15
                        P_IndicativeCost = value
                    Case 16
                        Q_IndicativeCost = value
                    Case 17
                        R_IndicativeCost = value
                    Case 18
                        S_IndicativeCost = value
                    Case 19
                        T_IndicativeCost = value
                    Case 20
                        U_IndicativeCost = value
                    Case 21
                        V_IndicativeCost = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Same routing as IndicativeCost, but for the unit strings. An out-of-range SelectedIndex
        ''' makes Get return an empty string and Set do nothing.
        ''' </summary>
        Public Property UOM() As String
            Get
                Dim strReturnVal As String = ""
                Select Case SelectedIndex
                    Case 0
                        strReturnVal = A_UOM
                    Case 1
                        strReturnVal = B_UOM
                    Case 2
                        strReturnVal = C_UOM
                    Case 3
                        strReturnVal = D_UOM
                    Case 4
                        strReturnVal = E_UOM
                    Case 5
                        strReturnVal = F_UOM
                    Case 6
                        strReturnVal = G_UOM
                    Case 7
                        strReturnVal = H_UOM
                    Case 8
                        strReturnVal = I_UOM
                    Case 9
                        strReturnVal = J_UOM
                    Case 10
                        strReturnVal = K_UOM
                    Case 11
                        strReturnVal = L_UOM
                    Case 12
                        strReturnVal = M_UOM
                    Case 13
                        strReturnVal = N_UOM
                    Case 14
                        strReturnVal = O_UOM
                    Case 15
                        strReturnVal = P_UOM
                    Case 16
                        strReturnVal = Q_UOM
                    Case 17
                        strReturnVal = R_UOM
                    Case 18
                        strReturnVal = S_UOM
                    Case 19
                        strReturnVal = T_UOM
                    Case 20
                        strReturnVal = U_UOM
                    Case 21
                        strReturnVal = V_UOM
                End Select
                Return (strReturnVal)
            End Get
            Set(ByVal value As String)
                Select Case SelectedIndex
                    Case 0
                        A_UOM = value
                    Case 1
                        B_UOM = value
                    Case 2
                        C_UOM = value
                    Case 3
                        D_UOM = value
                    Case 4
                        E_UOM = value
                    Case 5
                        F_UOM = value
                    Case 6
                        G_UOM = value
                    Case 7
                        H_UOM = value
                    Case 8
                        I_UOM = value
                    Case 9
                        J_UOM = value
                    Case 10
                        K_UOM = value
                    Case 11
                        L_UOM = value
                    Case 12
                        M_UOM = value
                    Case 13
                        N_UOM = value
                    Case 14
                        O_UOM = value
                    Case 15
                        P_UOM = value
                    Case 16
                        Q_UOM = value
                    Case 17
                        R_UOM = value
                    Case 18
                        S_UOM = value
                    Case 19
                        T_UOM = value
                    Case 20
                        U_UOM = value
                    Case 21
                        V_UOM = value
                End Select
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' The constructor below assigns Lower, Further or Higher to Northern Ireland letters and
    ''' Normal or Alternative to all other regions. GetCostMeasures filters by these values.
    ''' </summary>
    Public Enum RecommendationCost
        Higher = 0
        Lower = 1
        Further = 2
        Deselected = 3
        Normal = 4
        Alternative = 5
    End Enum

    ''' <summary>
    ''' Holds the recommendation list for one assessment. The list is filled once in the constructor
    ''' and then queried by cost level or status.
    ''' </summary>
    Public Class SAP2009Recommendations

        ''' <summary>
        ''' Starts as an empty array rather than Nothing, so the For Each loops in the query methods
        ''' work even if no letter is kept.
        ''' </summary>
        Public Recommendations() As CalcRecommendations = New CalcRecommendations() {}

        ''' <summary>
        ''' The Welsh flag is checked before the region, so a Welsh EPC uses the Welsh columns
        ''' whatever its region. Any region other than the three named ones throws before a database
        ''' connection is opened.
        ''' </summary>
        Public Sub New(ByVal objIM As SAP2009Improvements, ByVal objRdData As RdSAP2009Data)

            Dim strFields() As String
            Dim objResults(2) As Object

            If objRdData.WelshEPC Then
                strFields = {"RecTitle_Welsh", "RecText_Welsh", "RecAction_Welsh"}
            Else
                If objRdData.Region = "England and Wales" Then
                    strFields = {"RecTitle", "RecText", "RecAction"}
                ElseIf objRdData.Region = "Scotland" Then
                    strFields = {"RecTitle_Scotland", "RecText_Scotland", "RecAction_Scotland"}
                ElseIf objRdData.Region = "Northern Ireland" Then
                    strFields = {"RecTitle_NI", "RecText_NI", "RecAction_NI"}
                Else
                    ' Reached only when WelshEPC is false and the region matches none of the three
                    ' names. The comparison ignores case, so "scotland" still matches.
                    Throw New Exception("Could not determine recommendation language to use for '" & objRdData.Region & "'")
                End If
            End If

            Dim intNoOfFields As Integer = 0
            Dim strLetters() As String = Nothing
            ' The order of this array fixes the order of Recommendations and the sequence of
            ' Counter numbers. Northern Ireland uses a different, shorter letter list.
            If objRdData.Region <> "Northern Ireland" Then
                strLetters = {"A", "A2", "A3", "B", "Q", "W", "C", "D", "E", "F", "G", "H", "J", _
                              "K", "I", "R", "S", "T", "T2", "L", "M", "N", "Y", "O", _
                              "P", "X", "U", "V", "Q2", "J2", "Z1", "Z2", "Z3"}
            Else
                strLetters = {"A", "B", "C", "D", "E", "F", "G", "H", "A2", "A3", "W", "X", "Y", "I", "T2", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V"}
            End If
            ' The connection is opened before the Try block. A failure inside the loop still
            ' reaches the Finally and closes it, but a failure in sqlOpenConnection itself is not
            ' covered.
            Dim objSql As New SAP2009sqlInterface()
            objSql.sqlOpenConnection()
            Try

            ' Numbers only the recommended entries, starting at 1, in the order of strLetters.
            Dim lngRecCounter As Integer = 1
            For Each strLetter As String In strLetters
                'Get the data for this section from improvements object
                Dim objCalcRecommendation As New CalcRecommendations
                objCalcRecommendation.Letter = strLetter

                ' Outside Northern Ireland only Q2, J2, Z1, Z2 and Z3 are Alternative, and every
                ' other letter is Normal.
                If objRdData.Region <> "Northern Ireland" Then
                    If strLetter = "Q2" Or strLetter = "J2" Or strLetter = "Z1" Or
                        strLetter = "Z2" Or strLetter = "Z3" Then
                        objCalcRecommendation.CostLevel = RecommendationCost.Alternative
                    Else
                        objCalcRecommendation.CostLevel = RecommendationCost.Normal
                    End If
                Else
                    ' In Northern Ireland, A to H are Lower and N to V are Further. All remaining
                    ' letters (A2, A3, W, X, Y, I, T2, J, K, L, M) fall through to Higher.
                    If strLetter = "A" Or strLetter = "B" Or strLetter = "C" Or
                        strLetter = "D" Or strLetter = "E" Or strLetter = "F" Or
                        strLetter = "G" Or strLetter = "H" Then
                        objCalcRecommendation.CostLevel = RecommendationCost.Lower
                    ElseIf strLetter = "N" Or strLetter = "O" Or strLetter = "P" Or
                            strLetter = "Q" Or strLetter = "R" Or strLetter = "S" Or
                            strLetter = "T" Or strLetter = "U" Or strLetter = "V" Then
                        objCalcRecommendation.CostLevel = RecommendationCost.Further
                    Else
                        objCalcRecommendation.CostLevel = RecommendationCost.Higher
                    End If
                End If

                ' Each value comes from a field of objIM named after the letter plus a suffix,
                ' such as "A2_SAPvalue". GetField returns Nothing when no public field has that
                ' name, and GetValue on Nothing then throws. Every letter in strLetters therefore
                ' needs all fifteen fields.
                objCalcRecommendation.RecNumber = objIM.GetType.GetField(strLetter & "_RecNumber").GetValue(objIM)
                objCalcRecommendation.SAPvalue = objIM.GetType.GetField(strLetter & "_SAPvalue").GetValue(objIM)
                objCalcRecommendation.EIvalue = objIM.GetType.GetField(strLetter & "_EIvalue").GetValue(objIM)
                objCalcRecommendation.SAPrating = objIM.GetType.GetField(strLetter & "_SAPrating").GetValue(objIM)
                objCalcRecommendation.EIrating = objIM.GetType.GetField(strLetter & "_EIrating").GetValue(objIM)
                objCalcRecommendation.SAPband = objIM.GetType.GetField(strLetter & "_SAPband").GetValue(objIM)
                objCalcRecommendation.EIband = objIM.GetType.GetField(strLetter & "_EIband").GetValue(objIM)
                objCalcRecommendation.IndicativeCost = objIM.GetType.GetField(strLetter & "_IndicativeCost").GetValue(objIM)
                objCalcRecommendation.CostSaving = objIM.GetType.GetField(strLetter & "_CostSaving").GetValue(objIM)
                objCalcRecommendation.SAPchange = objIM.GetType.GetField(strLetter & "_SAPchange").GetValue(objIM)
                objCalcRecommendation.EIchange = objIM.GetType.GetField(strLetter & "_EIchange").GetValue(objIM)
                objCalcRecommendation.Selected = objIM.GetType.GetField(strLetter & "_Selected").GetValue(objIM)
                objCalcRecommendation.Status = objIM.GetType.GetField(strLetter & "_Status").GetValue(objIM)
                objCalcRecommendation.Cancelled = objIM.GetType.GetField(strLetter & "_Cancelled").GetValue(objIM)
                objCalcRecommendation.GDFinance = objIM.GetType.GetField(strLetter & "_GDFinance").GetValue(objIM)
                ' Computed from the letter and its finance flag just read. It is stored even for
                ' entries that are not recommended.
                objCalcRecommendation.GDCategory = CalcGreenDealCategory(strLetter, objCalcRecommendation.GDFinance)

                'Only add recommendation if it's status is not 'Not Applicable' (i.e. if something is mutually exclusive, only add the first one)
                If objCalcRecommendation.Status <> "Not Applicable" Then


                    ' intNoOfFields is both the count of kept entries and the next free index.
                    ' ReDim Preserve grows the array by exactly one slot for each entry kept.
                    ReDim Preserve Recommendations(intNoOfFields)
                    If objCalcRecommendation.Status = "Recommended" Then
                        'Read the recommendation title(s), text and action
                        Dim strCriteria As String = "RecNumber = " & objSql.sqlText(objCalcRecommendation.RecNumber)
                        ' objResults must have exactly three slots, matching the three column
                        ' names in strFields. It is reused on every iteration, so each successful
                        ' lookup overwrites the previous values. A RecNumber with no matching row
                        ' stops construction with an exception.
                        If Not (objSql.sqlFindFields("991 RdSAP2009-ED_ImprovementMeasures", strFields, objResults, strCriteria, Nothing)) Then
                            Throw New Exception("Could not find RecNumber " & objCalcRecommendation.RecNumber & " for recommendation " & strLetter)
                        End If

                        ' The title, text and action are filled only for "Recommended" entries.
                        ' Entries kept with any other status leave them unset.
                        objCalcRecommendation.RecTitle = objResults(0)
                        objCalcRecommendation.RecText = objResults(1)
                        objCalcRecommendation.RecAction = objResults(2)

                        ' Counter stays 0 for entries that are kept but not recommended. For
                        ' example, if A and A3 are recommended and A2 is not, they get Counter 1,
                        ' 0 and 2.
                        objCalcRecommendation.Counter = lngRecCounter
                        lngRecCounter += 1

                    End If
                    Recommendations(intNoOfFields) = objCalcRecommendation
                    intNoOfFields += 1
                End If
            Next
            Finally
            ' Runs whether the loop finishes or throws, so the connection is closed on both paths.
            objSql.sqlCloseConnection()
            End Try

        End Sub

        'The cost has been banded into categories of 1, 2 or 3
        Private Function CalcGreenDealCategory(ByVal letter As String, ByVal finance As String) As String
            ' Matching is by whole letter, so "A2" does not match "A" and falls to the finance
            ' test. For example, letter "B" always gives "3", and letter "E" always gives "1".
            ' Letter "A2" with finance "yes" gives "2" (case is ignored), and with any other value
            ' gives "1".
            If letter = "A" Or letter = "B" Or letter = "C" Or letter = "D" Or _
               letter = "F" Or letter = "G" Or letter = "L" Or letter = "Q" Or _
               letter = "S" Or letter = "W" Then

                Return "3"
            ElseIf letter = "E" Then
                Return "1"
            Else
                If finance = "Yes" Then
                    Return "2"
                Else
                    Return "1"
                End If
            End If
        End Function


        ''' <summary>
        ''' Returns, in list order, the entries whose CostLevel matches and whose status is
        ''' "Recommended". When none match, the result is an empty array rather than Nothing.
        ''' </summary>
        Function GetCostMeasures(ByVal CostLevel As RecommendationCost) As CalcRecommendations()

            Dim intNoOfFields As Integer = 0
            Dim myReturnRec() As CalcRecommendations = New CalcRecommendations() {}

            ' Entries kept with any status other than "Recommended" are skipped here even when
            ' their cost level matches.
            For Each objRec As CalcRecommendations In Recommendations
                If objRec.CostLevel = CostLevel Then
                    If objRec.Status = "Recommended" Then
                        ReDim Preserve myReturnRec(intNoOfFields)
                        myReturnRec(intNoOfFields) = objRec
                        intNoOfFields += 1
                    End If
                End If
            Next

            Return myReturnRec
        End Function

        ''' <summary>
        ''' Despite its name, this adds up CostSaving, not IndicativeCost, over the recommended
        ''' entries at that cost level. For example, savings of 120 and 35 give 155. No matches give
        ''' 0.
        ''' </summary>
        Function FigureOutTotalCost(ByVal CostLevel As RecommendationCost) As Double

            Dim dblCostSavingTotal As Double = 0

            Dim myIMs As CalcRecommendations() = GetCostMeasures(CostLevel)
            For Each objRec As CalcRecommendations In myIMs
                dblCostSavingTotal += objRec.CostSaving
            Next

            Return dblCostSavingTotal

        End Function

        ''' <summary>
        ''' Counts stored entries whose status equals the argument, ignoring case. "Not Applicable"
        ''' always counts 0, because the constructor never stores those entries.
        ''' </summary>
        Public Function StatusCount(ByVal Status As String) As Integer

            Dim intNoOfFields As Integer = 0
            For Each objRec As CalcRecommendations In Recommendations
                If objRec.Status = Status Then
                    intNoOfFields += 1
                End If
            Next
            Return intNoOfFields

        End Function

    End Class

    ''' <summary>
    ''' One row of the recommendation list. It is filled from the improvements object's per-letter
    ''' fields, plus the table lookup for recommended rows.
    ''' </summary>
    Structure CalcRecommendations
        Public Letter As String
        Public CostLevel As RecommendationCost
        Public RecNumber As Integer
        Public SAPvalue As Double
        Public EIvalue As Double
        Public SAPrating As Integer
        Public EIrating As Integer
        Public SAPband As String
        Public EIband As String
        ''' <summary>
        ''' Held as a string, unlike the numeric IndicativeCost of sCarbonInHomes_IndicativeCosts.
        ''' CostSaving is an Integer, so FigureOutTotalCost sums whole values.
        ''' </summary>
        Public IndicativeCost As String
        Public CostSaving As Integer
        Public SAPchange As Double
        Public EIchange As Double
        Public Selected As Boolean
        ''' <summary>
        ''' The constructor compares this against "Not Applicable" and "Recommended".
        ''' GetCostMeasures and StatusCount filter on it as well.
        ''' </summary>
        Public Status As String
        Public Cancelled As String
        Public GDFinance As String
        ''' <summary>
        ''' A 1-based position among the recommended rows only, and 0 for every other kept row.
        ''' </summary>
        Public Counter As Integer
        Public RecAction As String
        Public RecText As String
        Public RecTitle As String
        Public GDCategory As String
    End Structure

End Class
