Option Compare Text

Imports System.Data.OleDb
Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Printing

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface


#Region "Structures"
    <Serializable()> _
    Partial Public Structure SAP2009Improvements
        ''' <summary>
        ''' Constants are shared values, not instance data, so they never go into the serialized
        ''' form of this structure. The index constants below run from 0 to 32, which is 33 slots.
        ''' Z3_Index equals NoOfImprovements, so a loop over every improvement has to run 0 To
        ''' NoOfImprovements. A loop to NoOfImprovements - 1 stops before Z3.
        ''' </summary>
        Public Const NoOfImprovements As Integer = 32
        Public Const A_Index As Integer = 0
        Public Const A2_Index As Integer = 1
        Public Const A3_Index As Integer = 2
        Public Const B_Index As Integer = 3
        Public Const Q_Index As Integer = 4
        Public Const W_Index As Integer = 5
        Public Const C_Index As Integer = 6
        Public Const D_Index As Integer = 7
        Public Const E_Index As Integer = 8
        Public Const F_Index As Integer = 9
        Public Const G_Index As Integer = 10
        Public Const H_Index As Integer = 11
        Public Const J_Index As Integer = 12
        Public Const K_Index As Integer = 13
        Public Const I_Index As Integer = 14
        Public Const R_Index As Integer = 15
        Public Const S_Index As Integer = 16
        Public Const T_Index As Integer = 17
        Public Const T2_Index As Integer = 18
        Public Const L_Index As Integer = 19
        Public Const M_Index As Integer = 20
        Public Const N_Index As Integer = 21
        Public Const Y_Index As Integer = 22
        Public Const O_Index As Integer = 23
        Public Const P_Index As Integer = 24
        Public Const X_Index As Integer = 25
        Public Const U_Index As Integer = 26
        Public Const V_Index As Integer = 27
        Public Const Q2_Index As Integer = 28
        Public Const J2_Index As Integer = 29
        Public Const Z1_Index As Integer = 30
        Public Const Z2_Index As Integer = 31
        Public Const Z3_Index As Integer = 32
        ''' <summary>
        ''' Structure fields start at zero, and zero is A_Index. A new value therefore already
        ''' points at the A group and is not an empty choice. A SelectedIndex outside 0 to 32 makes
        ''' RecNumber return 0.
        ''' </summary>
        Public SelectedIndex As Integer
        Public PropertyCode As Long
        Public EnergyCode As Long
        '--------------------------------------------------------------------------------------- A
        Public A_RecNumber As Integer
        ''' <summary>
        ''' Fields for the improvement at A_Index, which is 0. RecNumber returns A_RecNumber when
        ''' SelectedIndex is 0. This group also has A_Affects and A_Area further down.
        ''' </summary>
        Public A_Measure As String
        Public A_SAPvalue As Double
        Public A_EIvalue As Double
        Public A_SAPrating As Integer
        Public A_EIrating As Integer
        Public A_SAPband As String
        Public A_EIband As String
        ''' <summary>
        ''' Held as text, so it can carry any wording. It has to be parsed before any arithmetic can
        ''' use it.
        ''' </summary>
        Public A_IndicativeCost As String
        Public A_CO2emissions As Double
        Public A_EnergyCost As Double
        Public A_PrimaryEnergy As Double
        Public A_CO2emissionsM2 As Double
        Public A_CO2emissionsKG As Double
        Public A_PrimaryEnergyM2 As Double
        Public A_EnergyCostM2 As Double
        ''' <summary>
        ''' An Integer, unlike the Double cost and emission fields, so only whole amounts are kept.
        ''' A Double passed through CInt is rounded to the nearest whole number, with halves going
        ''' to the even one: 12.5 becomes 12 and 13.5 becomes 14.
        ''' </summary>
        Public A_CostSaving As Integer
        Public A_CO2reduction As Double
        Public A_SAPchange As Double
        Public A_EIchange As Double
        Public A_Selected As Boolean  'saved improvement
        Public A_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public A_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public A_GDFinance As String  'not used
        Public A_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        '-----------------------------------------------------------------------------------A2
        Public A2_RecNumber As Integer
        ''' <summary>
        ''' Fields for the improvement at A2_Index, which is 1. RecNumber returns A2_RecNumber when
        ''' SelectedIndex is 1. This group also has A2_Affects and A2_Area.
        ''' </summary>
        Public A2_Measure As String
        Public A2_SAPvalue As Double
        Public A2_EIvalue As Double
        Public A2_SAPrating As Integer
        Public A2_EIrating As Integer
        Public A2_SAPband As String
        Public A2_EIband As String
        Public A2_IndicativeCost As String
        Public A2_CO2emissions As Double
        Public A2_EnergyCost As Double
        Public A2_PrimaryEnergy As Double
        Public A2_CO2emissionsM2 As Double
        Public A2_CO2emissionsKG As Double
        Public A2_PrimaryEnergyM2 As Double
        Public A2_EnergyCostM2 As Double
        Public A2_CostSaving As Integer
        Public A2_CO2reduction As Double
        Public A2_SAPchange As Double
        Public A2_EIchange As Double
        Public A2_Selected As Boolean  'saved improvement
        Public A2_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public A2_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public A2_GDFinance As String  'not used
        Public A2_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        '-------------------------------------------------------------------------------- A3
        Public A3_RecNumber As Integer
        ''' <summary>
        ''' Fields for the improvement at A3_Index, which is 2. RecNumber returns A3_RecNumber when
        ''' SelectedIndex is 2. This group also has A3_Affects and A3_Area.
        ''' </summary>
        Public A3_Measure As String
        Public A3_SAPvalue As Double
        Public A3_EIvalue As Double
        Public A3_SAPrating As Integer
        Public A3_EIrating As Integer
        Public A3_SAPband As String
        Public A3_EIband As String
        Public A3_IndicativeCost As String
        Public A3_CO2emissions As Double
        Public A3_EnergyCost As Double
        Public A3_PrimaryEnergy As Double
        Public A3_CO2emissionsM2 As Double
        Public A3_CO2emissionsKG As Double
        Public A3_PrimaryEnergyM2 As Double
        Public A3_EnergyCostM2 As Double
        Public A3_CostSaving As Integer
        Public A3_CO2reduction As Double
        Public A3_SAPchange As Double
        Public A3_EIchange As Double
        Public A3_Selected As Boolean  'saved improvement
        Public A3_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public A3_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public A3_GDFinance As String  'not used
        Public A3_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at B_Index, which is 3. RecNumber returns B_RecNumber when
        ''' SelectedIndex is 3. From this group on, IndicativeCost is declared after EnergyCostM2
        ''' rather than before CO2emissions, but the set of fields is the same.
        ''' </summary>
        Public B_RecNumber As Integer
        Public B_Measure As String
        Public B_SAPvalue As Double
        Public B_EIvalue As Double
        Public B_SAPrating As Integer
        Public B_EIrating As Integer
        Public B_SAPband As String
        Public B_EIband As String
        Public B_CO2emissions As Double
        Public B_EnergyCost As Double
        Public B_PrimaryEnergy As Double
        Public B_CO2emissionsM2 As Double
        Public B_CO2emissionsKG As Double
        Public B_PrimaryEnergyM2 As Double
        Public B_EnergyCostM2 As Double
        Public B_IndicativeCost As String
        Public B_CostSaving As Integer
        Public B_CO2reduction As Double
        Public B_SAPchange As Double
        Public B_EIchange As Double
        Public B_Selected As Boolean  'saved improvement
        Public B_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public B_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public B_GDFinance As String  'not used
        Public B_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at Q_Index, which is 4, even though Q follows B here.
        ''' RecNumber returns Q_RecNumber when SelectedIndex is 4. This group also has Q_Affects and
        ''' Q_Area.
        ''' </summary>
        Public Q_RecNumber As Integer
        Public Q_Measure As String
        Public Q_SAPvalue As Double
        Public Q_EIvalue As Double
        Public Q_SAPrating As Integer
        Public Q_EIrating As Integer
        Public Q_SAPband As String
        Public Q_EIband As String
        Public Q_CO2emissions As Double
        Public Q_EnergyCost As Double
        Public Q_PrimaryEnergy As Double
        Public Q_CO2emissionsM2 As Double
        Public Q_CO2emissionsKG As Double
        Public Q_PrimaryEnergyM2 As Double
        Public Q_EnergyCostM2 As Double
        Public Q_IndicativeCost As String
        Public Q_CostSaving As Integer
        Public Q_CO2reduction As Double
        Public Q_SAPchange As Double
        Public Q_EIchange As Double
        Public Q_Selected As Boolean  'saved improvement
        Public Q_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public Q_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public Q_GDFinance As String  'not used
        Public Q_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at W_Index, which is 5. RecNumber returns W_RecNumber when
        ''' SelectedIndex is 5. This group also has W_Affects and W_Area.
        ''' </summary>
        Public W_RecNumber As Integer
        Public W_Measure As String
        Public W_SAPvalue As Double
        Public W_EIvalue As Double
        Public W_SAPrating As Integer
        Public W_EIrating As Integer
        Public W_SAPband As String
        Public W_EIband As String
        Public W_CO2emissions As Double
        Public W_EnergyCost As Double
        Public W_PrimaryEnergy As Double
        Public W_CO2emissionsM2 As Double
        Public W_CO2emissionsKG As Double
        Public W_PrimaryEnergyM2 As Double
        Public W_EnergyCostM2 As Double
        Public W_IndicativeCost As String
        Public W_CostSaving As Integer
        Public W_CO2reduction As Double
        Public W_SAPchange As Double
        Public W_EIchange As Double
        Public W_Selected As Boolean  'saved improvement
        Public W_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public W_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public W_GDFinance As String  'not used
        Public W_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at C_Index, which is 6. RecNumber returns C_RecNumber when
        ''' SelectedIndex is 6.
        ''' </summary>
        Public C_RecNumber As Integer
        Public C_Measure As String
        Public C_SAPvalue As Double
        Public C_EIvalue As Double
        Public C_SAPrating As Integer
        Public C_EIrating As Integer
        Public C_SAPband As String
        Public C_EIband As String
        Public C_CO2emissions As Double
        Public C_EnergyCost As Double
        Public C_PrimaryEnergy As Double
        Public C_CO2emissionsM2 As Double
        Public C_CO2emissionsKG As Double
        Public C_PrimaryEnergyM2 As Double
        Public C_EnergyCostM2 As Double
        Public C_IndicativeCost As String
        Public C_CostSaving As Integer
        Public C_CO2reduction As Double
        Public C_SAPchange As Double
        Public C_EIchange As Double
        Public C_Selected As Boolean  'saved improvement
        Public C_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public C_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public C_GDFinance As String  'not used
        Public C_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at D_Index, which is 7. RecNumber returns D_RecNumber when
        ''' SelectedIndex is 7. This group also has D_Area but no Affects field.
        ''' </summary>
        Public D_RecNumber As Integer
        Public D_Measure As String
        Public D_SAPvalue As Double
        Public D_EIvalue As Double
        Public D_SAPrating As Integer
        Public D_EIrating As Integer
        Public D_SAPband As String
        Public D_EIband As String
        Public D_CO2emissions As Double
        Public D_EnergyCost As Double
        Public D_PrimaryEnergy As Double
        Public D_CO2emissionsM2 As Double
        Public D_CO2emissionsKG As Double
        Public D_PrimaryEnergyM2 As Double
        Public D_EnergyCostM2 As Double
        Public D_IndicativeCost As String
        Public D_CostSaving As Integer
        Public D_CO2reduction As Double
        Public D_SAPchange As Double
        Public D_EIchange As Double
        Public D_Selected As Boolean  'saved improvement
        Public D_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public D_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public D_GDFinance As String  'not used
        Public D_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at E_Index, which is 8. RecNumber returns E_RecNumber when
        ''' SelectedIndex is 8.
        ''' </summary>
        Public E_RecNumber As Integer
        Public E_Measure As String
        Public E_SAPvalue As Double
        Public E_EIvalue As Double
        Public E_SAPrating As Integer
        Public E_EIrating As Integer
        Public E_SAPband As String
        Public E_EIband As String
        Public E_CO2emissions As Double
        Public E_EnergyCost As Double
        Public E_PrimaryEnergy As Double
        Public E_CO2emissionsM2 As Double
        Public E_CO2emissionsKG As Double
        Public E_PrimaryEnergyM2 As Double
        Public E_EnergyCostM2 As Double
        Public E_IndicativeCost As String
        Public E_CostSaving As Integer
        Public E_CO2reduction As Double
        Public E_SAPchange As Double
        Public E_EIchange As Double
        Public E_Selected As Boolean  'saved improvement
        Public E_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public E_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public E_GDFinance As String  'not used
        Public E_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at F_Index, which is 9. RecNumber returns F_RecNumber when
        ''' SelectedIndex is 9.
        ''' </summary>
        Public F_RecNumber As Integer
        Public F_Measure As String
        Public F_SAPvalue As Double
        Public F_EIvalue As Double
        Public F_SAPrating As Integer
        Public F_EIrating As Integer
        Public F_SAPband As String
        Public F_EIband As String
        Public F_CO2emissions As Double
        Public F_EnergyCost As Double
        Public F_PrimaryEnergy As Double
        Public F_CO2emissionsM2 As Double
        Public F_CO2emissionsKG As Double
        Public F_PrimaryEnergyM2 As Double
        Public F_EnergyCostM2 As Double
        Public F_IndicativeCost As String
        Public F_CostSaving As Integer
        Public F_CO2reduction As Double
        Public F_SAPchange As Double
        Public F_EIchange As Double
        Public F_Selected As Boolean  'saved improvement
        Public F_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public F_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public F_GDFinance As String  'not used
        Public F_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at G_Index, which is 10. RecNumber returns G_RecNumber when
        ''' SelectedIndex is 10.
        ''' </summary>
        Public G_RecNumber As Integer
        Public G_Measure As String
        Public G_SAPvalue As Double
        Public G_EIvalue As Double
        Public G_SAPrating As Integer
        Public G_EIrating As Integer
        Public G_SAPband As String
        Public G_EIband As String
        Public G_CO2emissions As Double
        Public G_EnergyCost As Double
        Public G_PrimaryEnergy As Double
        Public G_CO2emissionsM2 As Double
        Public G_CO2emissionsKG As Double
        Public G_PrimaryEnergyM2 As Double
        Public G_EnergyCostM2 As Double
        Public G_IndicativeCost As String
        Public G_CostSaving As Integer
        Public G_CO2reduction As Double
        Public G_SAPchange As Double
        Public G_EIchange As Double
        Public G_Selected As Boolean  'saved improvement
        Public G_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public G_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public G_GDFinance As String  'not used
        Public G_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at H_Index, which is 11. RecNumber returns H_RecNumber when
        ''' SelectedIndex is 11.
        ''' </summary>
        Public H_RecNumber As Integer
        Public H_Measure As String
        Public H_SAPvalue As Double
        Public H_EIvalue As Double
        Public H_SAPrating As Integer
        Public H_EIrating As Integer
        Public H_SAPband As String
        Public H_EIband As String
        Public H_CO2emissions As Double
        Public H_EnergyCost As Double
        Public H_PrimaryEnergy As Double
        Public H_CO2emissionsM2 As Double
        Public H_CO2emissionsKG As Double
        Public H_PrimaryEnergyM2 As Double
        Public H_EnergyCostM2 As Double
        Public H_IndicativeCost As String
        Public H_CostSaving As Integer
        Public H_CO2reduction As Double
        Public H_SAPchange As Double
        Public H_EIchange As Double
        Public H_Selected As Boolean  'saved improvement
        Public H_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public H_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public H_GDFinance As String  'not used
        Public H_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at J_Index, which is 12. RecNumber returns J_RecNumber when
        ''' SelectedIndex is 12.
        ''' </summary>
        Public J_RecNumber As Integer
        Public J_Measure As String
        Public J_SAPvalue As Double
        Public J_EIvalue As Double
        Public J_SAPrating As Integer
        Public J_EIrating As Integer
        Public J_SAPband As String
        Public J_EIband As String
        Public J_CO2emissions As Double
        Public J_EnergyCost As Double
        Public J_PrimaryEnergy As Double
        Public J_CO2emissionsM2 As Double
        Public J_CO2emissionsKG As Double
        Public J_PrimaryEnergyM2 As Double
        Public J_EnergyCostM2 As Double
        Public J_IndicativeCost As String
        Public J_CostSaving As Integer
        Public J_CO2reduction As Double
        Public J_SAPchange As Double
        Public J_EIchange As Double
        Public J_Selected As Boolean  'saved improvement
        Public J_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public J_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public J_GDFinance As String  'not used
        Public J_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at K_Index, which is 13. RecNumber returns K_RecNumber when
        ''' SelectedIndex is 13.
        ''' </summary>
        Public K_RecNumber As Integer
        Public K_Measure As String
        Public K_SAPvalue As Double
        Public K_EIvalue As Double
        Public K_SAPrating As Integer
        Public K_EIrating As Integer
        Public K_SAPband As String
        Public K_EIband As String
        Public K_CO2emissions As Double
        Public K_EnergyCost As Double
        Public K_PrimaryEnergy As Double
        Public K_CO2emissionsM2 As Double
        Public K_CO2emissionsKG As Double
        Public K_PrimaryEnergyM2 As Double
        Public K_EnergyCostM2 As Double
        Public K_IndicativeCost As String
        Public K_CostSaving As Integer
        Public K_CO2reduction As Double
        Public K_SAPchange As Double
        Public K_EIchange As Double
        Public K_Selected As Boolean  'saved improvement
        Public K_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public K_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public K_GDFinance As String  'not used
        Public K_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at I_Index, which is 14, after K and not after H. RecNumber
        ''' returns I_RecNumber when SelectedIndex is 14.
        ''' </summary>
        Public I_RecNumber As Integer
        Public I_Measure As String
        Public I_SAPvalue As Double
        Public I_EIvalue As Double
        Public I_SAPrating As Integer
        Public I_EIrating As Integer
        Public I_SAPband As String
        Public I_EIband As String
        Public I_CO2emissions As Double
        Public I_EnergyCost As Double
        Public I_PrimaryEnergy As Double
        Public I_CO2emissionsM2 As Double
        Public I_CO2emissionsKG As Double
        Public I_PrimaryEnergyM2 As Double
        Public I_EnergyCostM2 As Double
        Public I_IndicativeCost As String
        Public I_CostSaving As Integer
        Public I_CO2reduction As Double
        Public I_SAPchange As Double
        Public I_EIchange As Double
        Public I_Selected As Boolean  'saved improvement
        Public I_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public I_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public I_GDFinance As String  'not used
        Public I_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at R_Index, which is 15. RecNumber returns R_RecNumber when
        ''' SelectedIndex is 15.
        ''' </summary>
        Public R_RecNumber As Integer
        Public R_Measure As String
        Public R_SAPvalue As Double
        Public R_EIvalue As Double
        Public R_SAPrating As Integer
        Public R_EIrating As Integer
        Public R_SAPband As String
        Public R_EIband As String
        Public R_CO2emissions As Double
        Public R_EnergyCost As Double
        Public R_PrimaryEnergy As Double
        Public R_CO2emissionsM2 As Double
        Public R_CO2emissionsKG As Double
        Public R_PrimaryEnergyM2 As Double
        Public R_EnergyCostM2 As Double
        Public R_IndicativeCost As String
        Public R_CostSaving As Integer
        Public R_CO2reduction As Double
        Public R_SAPchange As Double
        Public R_EIchange As Double
        Public R_Selected As Boolean  'saved improvement
        Public R_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public R_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public R_GDFinance As String  'not used
        Public R_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at S_Index, which is 16. RecNumber returns S_RecNumber when
        ''' SelectedIndex is 16.
        ''' </summary>
        Public S_RecNumber As Integer
        Public S_Measure As String
        Public S_SAPvalue As Double
        Public S_EIvalue As Double
        Public S_SAPrating As Integer
        Public S_EIrating As Integer
        Public S_SAPband As String
        Public S_EIband As String
        Public S_CO2emissions As Double
        Public S_EnergyCost As Double
        Public S_PrimaryEnergy As Double
        Public S_CO2emissionsM2 As Double
        Public S_CO2emissionsKG As Double
        Public S_PrimaryEnergyM2 As Double
        Public S_EnergyCostM2 As Double
        Public S_IndicativeCost As String
        Public S_CostSaving As Integer
        Public S_CO2reduction As Double
        Public S_SAPchange As Double
        Public S_EIchange As Double
        Public S_Selected As Boolean  'saved improvement
        Public S_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public S_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public S_GDFinance As String  'not used
        Public S_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at T_Index, which is 17. RecNumber returns T_RecNumber when
        ''' SelectedIndex is 17.
        ''' </summary>
        Public T_RecNumber As Integer
        Public T_Measure As String
        Public T_SAPvalue As Double
        Public T_EIvalue As Double
        Public T_SAPrating As Integer
        Public T_EIrating As Integer
        Public T_SAPband As String
        Public T_EIband As String
        Public T_CO2emissions As Double
        Public T_EnergyCost As Double
        Public T_PrimaryEnergy As Double
        Public T_CO2emissionsM2 As Double
        Public T_CO2emissionsKG As Double
        Public T_PrimaryEnergyM2 As Double
        Public T_EnergyCostM2 As Double
        Public T_IndicativeCost As String
        Public T_CostSaving As Integer
        Public T_CO2reduction As Double
        Public T_SAPchange As Double
        Public T_EIchange As Double
        Public T_Selected As Boolean  'saved improvement
        Public T_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public T_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public T_GDFinance As String  'not used
        Public T_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at T2_Index, which is 18. RecNumber returns T2_RecNumber when
        ''' SelectedIndex is 18.
        ''' </summary>
        Public T2_RecNumber As Integer
        Public T2_Measure As String
        Public T2_SAPvalue As Double
        Public T2_EIvalue As Double
        Public T2_SAPrating As Integer
        Public T2_EIrating As Integer
        Public T2_SAPband As String
        Public T2_EIband As String
        Public T2_CO2emissions As Double
        Public T2_EnergyCost As Double
        Public T2_PrimaryEnergy As Double
        Public T2_CO2emissionsM2 As Double
        Public T2_CO2emissionsKG As Double
        Public T2_PrimaryEnergyM2 As Double
        Public T2_EnergyCostM2 As Double
        Public T2_IndicativeCost As String
        Public T2_CostSaving As Integer
        Public T2_CO2reduction As Double
        Public T2_SAPchange As Double
        Public T2_EIchange As Double
        Public T2_Selected As Boolean  'saved improvement
        Public T2_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public T2_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public T2_GDFinance As String  'not used
        Public T2_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at L_Index, which is 19. RecNumber returns L_RecNumber when
        ''' SelectedIndex is 19.
        ''' </summary>
        Public L_RecNumber As Integer
        Public L_Measure As String
        Public L_SAPvalue As Double
        Public L_EIvalue As Double
        Public L_SAPrating As Integer
        Public L_EIrating As Integer
        Public L_SAPband As String
        Public L_EIband As String
        Public L_CO2emissions As Double
        Public L_EnergyCost As Double
        Public L_PrimaryEnergy As Double
        Public L_CO2emissionsM2 As Double
        Public L_CO2emissionsKG As Double
        Public L_PrimaryEnergyM2 As Double
        Public L_EnergyCostM2 As Double
        Public L_IndicativeCost As String
        Public L_CostSaving As Integer
        Public L_CO2reduction As Double
        Public L_SAPchange As Double
        Public L_EIchange As Double
        Public L_Selected As Boolean  'saved improvement
        Public L_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public L_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public L_GDFinance As String  'not used
        Public L_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at M_Index, which is 20. RecNumber returns M_RecNumber when
        ''' SelectedIndex is 20.
        ''' </summary>
        Public M_RecNumber As Integer
        Public M_Measure As String
        Public M_SAPvalue As Double
        Public M_EIvalue As Double
        Public M_SAPrating As Integer
        Public M_EIrating As Integer
        Public M_SAPband As String
        Public M_EIband As String
        Public M_CO2emissions As Double
        Public M_EnergyCost As Double
        Public M_PrimaryEnergy As Double
        Public M_CO2emissionsM2 As Double
        Public M_CO2emissionsKG As Double
        Public M_PrimaryEnergyM2 As Double
        Public M_EnergyCostM2 As Double
        Public M_IndicativeCost As String
        Public M_CostSaving As Integer
        Public M_CO2reduction As Double
        Public M_SAPchange As Double
        Public M_EIchange As Double
        Public M_Selected As Boolean  'saved improvement
        Public M_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public M_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public M_GDFinance As String  'not used
        Public M_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at N_Index, which is 21. RecNumber returns N_RecNumber when
        ''' SelectedIndex is 21.
        ''' </summary>
        Public N_RecNumber As Integer
        Public N_Measure As String
        Public N_SAPvalue As Double
        Public N_EIvalue As Double
        Public N_SAPrating As Integer
        Public N_EIrating As Integer
        Public N_SAPband As String
        Public N_EIband As String
        Public N_CO2emissions As Double
        Public N_EnergyCost As Double
        Public N_PrimaryEnergy As Double
        Public N_CO2emissionsM2 As Double
        Public N_CO2emissionsKG As Double
        Public N_PrimaryEnergyM2 As Double
        Public N_EnergyCostM2 As Double
        Public N_IndicativeCost As String
        Public N_CostSaving As Integer
        Public N_CO2reduction As Double
        Public N_SAPchange As Double
        Public N_EIchange As Double
        Public N_Selected As Boolean  'saved improvement
        Public N_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public N_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public N_GDFinance As String  'not used
        Public N_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at Y_Index, which is 22, placed between N and O. RecNumber
        ''' returns Y_RecNumber when SelectedIndex is 22.
        ''' </summary>
        Public Y_RecNumber As Integer
        Public Y_Measure As String
        Public Y_SAPvalue As Double
        Public Y_EIvalue As Double
        Public Y_SAPrating As Integer
        Public Y_EIrating As Integer
        Public Y_SAPband As String
        Public Y_EIband As String
        Public Y_CO2emissions As Double
        Public Y_EnergyCost As Double
        Public Y_PrimaryEnergy As Double
        Public Y_CO2emissionsM2 As Double
        Public Y_CO2emissionsKG As Double
        Public Y_PrimaryEnergyM2 As Double
        Public Y_EnergyCostM2 As Double
        Public Y_IndicativeCost As String
        Public Y_CostSaving As Integer
        Public Y_CO2reduction As Double
        Public Y_SAPchange As Double
        Public Y_EIchange As Double
        Public Y_Selected As Boolean  'saved improvement
        Public Y_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public Y_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public Y_GDFinance As String  'not used
        Public Y_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at O_Index, which is 23. RecNumber returns O_RecNumber when
        ''' SelectedIndex is 23. This group also has O_Area but no Affects field.
        ''' </summary>
        Public O_RecNumber As Integer
        Public O_Measure As String
        Public O_SAPvalue As Double
        Public O_EIvalue As Double
        Public O_SAPrating As Integer
        Public O_EIrating As Integer
        Public O_SAPband As String
        Public O_EIband As String
        Public O_CO2emissions As Double
        Public O_EnergyCost As Double
        Public O_PrimaryEnergy As Double
        Public O_CO2emissionsM2 As Double
        Public O_CO2emissionsKG As Double
        Public O_PrimaryEnergyM2 As Double
        Public O_EnergyCostM2 As Double
        Public O_IndicativeCost As String
        Public O_CostSaving As Integer
        Public O_CO2reduction As Double
        Public O_SAPchange As Double
        Public O_EIchange As Double
        Public O_Selected As Boolean  'saved improvement
        Public O_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public O_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public O_GDFinance As String  'not used
        Public O_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at P_Index, which is 24. RecNumber returns P_RecNumber when
        ''' SelectedIndex is 24. This group also has P_Area but no Affects field.
        ''' </summary>
        Public P_RecNumber As Integer
        Public P_Measure As String
        Public P_SAPvalue As Double
        Public P_EIvalue As Double
        Public P_SAPrating As Integer
        Public P_EIrating As Integer
        Public P_SAPband As String
        Public P_EIband As String
        Public P_CO2emissions As Double
        Public P_EnergyCost As Double
        Public P_PrimaryEnergy As Double
        Public P_CO2emissionsM2 As Double
        Public P_CO2emissionsKG As Double
        Public P_PrimaryEnergyM2 As Double
        Public P_EnergyCostM2 As Double
        Public P_IndicativeCost As String
        Public P_CostSaving As Integer
        Public P_CO2reduction As Double
        Public P_SAPchange As Double
        Public P_EIchange As Double
        Public P_Selected As Boolean  'saved improvement
        Public P_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public P_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public P_GDFinance As String  'not used
        Public P_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at X_Index, which is 25. RecNumber returns X_RecNumber when
        ''' SelectedIndex is 25.
        ''' </summary>
        Public X_RecNumber As Integer
        Public X_Measure As String
        Public X_SAPvalue As Double
        Public X_EIvalue As Double
        Public X_SAPrating As Integer
        Public X_EIrating As Integer
        Public X_SAPband As String
        Public X_EIband As String
        Public X_CO2emissions As Double
        Public X_EnergyCost As Double
        Public X_PrimaryEnergy As Double
        Public X_CO2emissionsM2 As Double
        Public X_CO2emissionsKG As Double
        Public X_PrimaryEnergyM2 As Double
        Public X_EnergyCostM2 As Double
        Public X_IndicativeCost As String
        Public X_CostSaving As Integer
        Public X_CO2reduction As Double
        Public X_SAPchange As Double
        Public X_EIchange As Double
        Public X_Selected As Boolean  'saved improvement
        Public X_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public X_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public X_GDFinance As String  'not used
        Public X_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at U_Index, which is 26. RecNumber returns U_RecNumber when
        ''' SelectedIndex is 26.
        ''' </summary>
        Public U_RecNumber As Integer
        Public U_Measure As String
        Public U_SAPvalue As Double
        Public U_EIvalue As Double
        Public U_SAPrating As Integer
        Public U_EIrating As Integer
        Public U_SAPband As String
        Public U_EIband As String
        Public U_CO2emissions As Double
        Public U_EnergyCost As Double
        Public U_PrimaryEnergy As Double
        Public U_CO2emissionsM2 As Double
        Public U_CO2emissionsKG As Double
        Public U_PrimaryEnergyM2 As Double
        Public U_EnergyCostM2 As Double
        Public U_IndicativeCost As String
        Public U_CostSaving As Integer
        Public U_CO2reduction As Double
        Public U_SAPchange As Double
        Public U_EIchange As Double
        Public U_Selected As Boolean  'saved improvement
        Public U_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public U_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public U_GDFinance As String  'not used
        Public U_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at V_Index, which is 27. RecNumber returns V_RecNumber when
        ''' SelectedIndex is 27.
        ''' </summary>
        Public V_RecNumber As Integer
        Public V_Measure As String
        Public V_SAPvalue As Double
        Public V_EIvalue As Double
        Public V_SAPrating As Integer
        Public V_EIrating As Integer
        Public V_SAPband As String
        Public V_EIband As String
        Public V_CO2emissions As Double
        Public V_EnergyCost As Double
        Public V_PrimaryEnergy As Double
        Public V_CO2emissionsM2 As Double
        Public V_CO2emissionsKG As Double
        Public V_PrimaryEnergyM2 As Double
        Public V_EnergyCostM2 As Double
        Public V_IndicativeCost As String
        Public V_CostSaving As Integer
        Public V_CO2reduction As Double
        Public V_SAPchange As Double
        Public V_EIchange As Double
        Public V_Selected As Boolean  'saved improvement
        Public V_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public V_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public V_GDFinance As String  'not used
        Public V_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at Q2_Index, which is 28, well apart from Q at 4. RecNumber
        ''' returns Q2_RecNumber when SelectedIndex is 28. This group also has Q2_Affects and
        ''' Q2_Area.
        ''' </summary>
        Public Q2_RecNumber As Integer
        Public Q2_Measure As String
        Public Q2_SAPvalue As Double
        Public Q2_EIvalue As Double
        Public Q2_SAPrating As Integer
        Public Q2_EIrating As Integer
        Public Q2_SAPband As String
        Public Q2_EIband As String
        Public Q2_CO2emissions As Double
        Public Q2_EnergyCost As Double
        Public Q2_PrimaryEnergy As Double
        Public Q2_CO2emissionsM2 As Double
        Public Q2_CO2emissionsKG As Double
        Public Q2_PrimaryEnergyM2 As Double
        Public Q2_EnergyCostM2 As Double
        Public Q2_IndicativeCost As String
        Public Q2_CostSaving As Integer
        Public Q2_CO2reduction As Double
        Public Q2_SAPchange As Double
        Public Q2_EIchange As Double
        Public Q2_Selected As Boolean  'saved improvement
        Public Q2_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public Q2_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public Q2_GDFinance As String  'not used
        Public Q2_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at J2_Index, which is 29, well apart from J at 12. RecNumber
        ''' returns J2_RecNumber when SelectedIndex is 29.
        ''' </summary>
        Public J2_RecNumber As Integer
        Public J2_Measure As String
        Public J2_SAPvalue As Double
        Public J2_EIvalue As Double
        Public J2_SAPrating As Integer
        Public J2_EIrating As Integer
        Public J2_SAPband As String
        Public J2_EIband As String
        Public J2_CO2emissions As Double
        Public J2_EnergyCost As Double
        Public J2_PrimaryEnergy As Double
        Public J2_CO2emissionsM2 As Double
        Public J2_CO2emissionsKG As Double
        Public J2_PrimaryEnergyM2 As Double
        Public J2_EnergyCostM2 As Double
        Public J2_IndicativeCost As String
        Public J2_CostSaving As Integer
        Public J2_CO2reduction As Double
        Public J2_SAPchange As Double
        Public J2_EIchange As Double
        Public J2_Selected As Boolean  'saved improvement
        Public J2_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public J2_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public J2_GDFinance As String  'not used
        Public J2_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at Z1_Index, which is 30. RecNumber returns Z1_RecNumber when
        ''' SelectedIndex is 30.
        ''' </summary>
        Public Z1_RecNumber As Integer
        Public Z1_Measure As String
        Public Z1_SAPvalue As Double
        Public Z1_EIvalue As Double
        Public Z1_SAPrating As Integer
        Public Z1_EIrating As Integer
        Public Z1_SAPband As String
        Public Z1_EIband As String
        Public Z1_CO2emissions As Double
        Public Z1_EnergyCost As Double
        Public Z1_PrimaryEnergy As Double
        Public Z1_CO2emissionsM2 As Double
        Public Z1_CO2emissionsKG As Double
        Public Z1_PrimaryEnergyM2 As Double
        Public Z1_EnergyCostM2 As Double
        Public Z1_IndicativeCost As String
        Public Z1_CostSaving As Integer
        Public Z1_CO2reduction As Double
        Public Z1_SAPchange As Double
        Public Z1_EIchange As Double
        Public Z1_Selected As Boolean  'saved improvement
        Public Z1_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public Z1_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public Z1_GDFinance As String  'not used
        Public Z1_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at Z2_Index, which is 31. RecNumber returns Z2_RecNumber when
        ''' SelectedIndex is 31.
        ''' </summary>
        Public Z2_RecNumber As Integer
        Public Z2_Measure As String
        Public Z2_SAPvalue As Double
        Public Z2_EIvalue As Double
        Public Z2_SAPrating As Integer
        Public Z2_EIrating As Integer
        Public Z2_SAPband As String
        Public Z2_EIband As String
        Public Z2_CO2emissions As Double
        Public Z2_EnergyCost As Double
        Public Z2_PrimaryEnergy As Double
        Public Z2_CO2emissionsM2 As Double
        Public Z2_CO2emissionsKG As Double
        Public Z2_PrimaryEnergyM2 As Double
        Public Z2_EnergyCostM2 As Double
        Public Z2_IndicativeCost As String
        Public Z2_CostSaving As Integer
        Public Z2_CO2reduction As Double
        Public Z2_SAPchange As Double
        Public Z2_EIchange As Double
        Public Z2_Selected As Boolean  'saved improvement
        Public Z2_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public Z2_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public Z2_GDFinance As String  'not used
        Public Z2_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        ''' <summary>
        ''' Fields for the improvement at Z3_Index, which is 32, the highest index and equal to
        ''' NoOfImprovements. RecNumber returns Z3_RecNumber when SelectedIndex is 32.
        ''' </summary>
        Public Z3_RecNumber As Integer
        Public Z3_Measure As String
        Public Z3_SAPvalue As Double
        Public Z3_EIvalue As Double
        Public Z3_SAPrating As Integer
        Public Z3_EIrating As Integer
        Public Z3_SAPband As String
        Public Z3_EIband As String
        Public Z3_CO2emissions As Double
        Public Z3_EnergyCost As Double
        Public Z3_PrimaryEnergy As Double
        Public Z3_CO2emissionsM2 As Double
        Public Z3_CO2emissionsKG As Double
        Public Z3_PrimaryEnergyM2 As Double
        Public Z3_EnergyCostM2 As Double
        Public Z3_IndicativeCost As String
        Public Z3_CostSaving As Integer
        Public Z3_CO2reduction As Double
        Public Z3_SAPchange As Double
        Public Z3_EIchange As Double
        Public Z3_Selected As Boolean  'saved improvement
        Public Z3_Status As String  '"U" Un selectable,"S" Selectable,"B" Can't be selected due to "That or",
        ' "Partial overlap with **",overlap with """ & selectedImprovements(0).Measure & """
        Public Z3_Cancelled As String   ' Done this half way through the screen processing, when an improvement
        ' cannot be cancelled from the screen as it is a further improvement not necessary to
        ' repeat on the 2 screens.
        Public Z3_GDFinance As String  'not used
        Public Z3_SelectedCIH As Boolean   'not used but saved to op_f_proposed_improv

        '-------------------------------------------------------------------------------------

        Public A_Affects As String
        ''' <summary>
        ''' Including A_Affects above, only seven groups carry an Affects string: A, A2, A3, B, Q,
        ''' Q2 and W. Code that goes through every index cannot read an Affects value for the other
        ''' groups.
        ''' </summary>
        Public A2_Affects As String
        Public A3_Affects As String
        Public B_Affects As String
        Public Q_Affects As String
        Public Q2_Affects As String
        Public W_Affects As String

        ''' <summary>
        ''' Only ten groups carry an area: A, A2, A3, B, D, O, P, Q, Q2 and W. An area that is never
        ''' set stays at 0.0, so a Double divided by it gives Infinity or NaN rather than an
        ''' exception.
        ''' </summary>
        Public A_Area As Double
        Public A2_Area As Double
        Public A3_Area As Double
        Public B_Area As Double
        Public D_Area As Double
        Public O_Area As Double
        Public P_Area As Double
        Public Q_Area As Double
        Public Q2_Area As Double
        Public W_Area As Double

        ''' <summary>
        ''' The current figures have no RecNumber, Measure or Status, and no index, so SelectedIndex
        ''' can never point at them. They also have no Area or Affects fields.
        ''' </summary>
        Public Current_SAPvalue As Double
        Public Current_SAPrating As Integer
        Public Current_SAPband As String
        Public Current_EIvalue As Double
        Public Current_EIrating As Integer
        Public Current_EIband As String
        Public Current_CO2emissions As Double
        Public Current_EnergyCost As Double
        Public Current_PrimaryEnergy As Double
        Public Current_CO2emissionsM2 As Double
        Public Current_CO2emissionsKG As Double
        Public Current_EnergyCostM2 As Double
        Public Current_PrimaryEnergyM2 As Double

        'potential
        Public Potential_SAPvalue As Double
        Public Potential_SAPrating As Integer
        Public Potential_SAPband As String
        Public Potential_EIvalue As Double
        Public Potential_EIrating As Integer
        Public Potential_EIband As String
        Public Potential_CO2emissions As Double
        Public Potential_EnergyCost As Double
        Public Potential_PrimaryEnergy As Double
        Public Potential_CO2emissionsM2 As Double
        Public Potential_CO2emissionsKG As Double
        Public Potential_EnergyCostM2 As Double
        Public Potential_PrimaryEnergyM2 As Double

        'Enhanced Rating
        Public Enhanced_SAPvalue As Double
        Public Enhanced_SAPrating As Integer
        Public Enhanced_SAPband As String
        Public Enhanced_EIvalue As Double
        Public Enhanced_EIrating As Integer
        Public Enhanced_EIband As String
        Public Enhanced_CO2emissions As Double
        Public Enhanced_EnergyCost As Double
        Public Enhanced_PrimaryEnergy As Double
        Public Enhanced_CO2emissionsM2 As Double
        Public Enhanced_CO2emissionsKG As Double
        Public Enhanced_EnergyCostM2 As Double
        Public Enhanced_PrimaryEnergyM2 As Double
        '------------------------------------------------WORK OUT RECNUMBER-----------------------------
        ReadOnly Property RecNumber() As Integer
            Get
                ' RecNumber maps SelectedIndex to the record number of that improvement. It starts
                ' at 0, and that 0 is returned when no Case matches, for example when
                ' SelectedIndex is -1 or 33. That result looks the same as a group whose RecNumber
                ' was never set.
                Dim RecNum As Integer = 0
                ' Each Case names exactly one index constant, so at most one arm runs. A new
                ' improvement needs both an index constant and an arm here, or its record number
                ' always comes back as 0.
                Select Case SelectedIndex
                    Case A_Index
                        RecNum = A_RecNumber
                    Case A2_Index
                        RecNum = A2_RecNumber
                    Case A3_Index
                        RecNum = A3_RecNumber
                    Case B_Index
                        RecNum = B_RecNumber
                    Case Q_Index
                        RecNum = Q_RecNumber
                    Case W_Index
                        RecNum = W_RecNumber
                    Case C_Index
                        RecNum = C_RecNumber
                    Case D_Index
                        RecNum = D_RecNumber
                    Case E_Index
                        RecNum = E_RecNumber
                    Case F_Index
                        RecNum = F_RecNumber
                    Case G_Index
                        RecNum = G_RecNumber
                    Case H_Index
                        RecNum = H_RecNumber
                    Case J_Index
                        RecNum = J_RecNumber
                    Case K_Index
                        RecNum = K_RecNumber
                    Case I_Index
                        RecNum = I_RecNumber
                    Case R_Index
                        RecNum = R_RecNumber
                    Case S_Index
                        RecNum = S_RecNumber
                    Case T_Index
                        RecNum = T_RecNumber
                    Case T2_Index
                        RecNum = T2_RecNumber
                    Case L_Index
                        RecNum = L_RecNumber
                    Case M_Index
                        RecNum = M_RecNumber
                    Case N_Index
                        RecNum = N_RecNumber
                    Case Y_Index
                        RecNum = Y_RecNumber
                    Case O_Index
                        RecNum = O_RecNumber
                    Case P_Index
                        RecNum = P_RecNumber
                    Case X_Index
                        RecNum = X_RecNumber
                    Case U_Index
                        RecNum = U_RecNumber
                    Case V_Index
                        RecNum = V_RecNumber
                    Case Q2_Index
                        RecNum = Q2_RecNumber
                    Case J2_Index
                        RecNum = J2_RecNumber
                    Case Z1_Index
                        RecNum = Z1_RecNumber
                    Case Z2_Index
                        RecNum = Z2_RecNumber
                    Case Z3_Index
                        RecNum = Z3_RecNumber
                End Select
                ' The property only reads fields and changes nothing. Reading it on a copy of the
                ' structure gives the same result as reading it on the original.
                Return RecNum
            End Get
        End Property

    End Structure
#End Region


End Class
