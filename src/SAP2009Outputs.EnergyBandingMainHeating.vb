' Builds the energy-banding text and 1–5 ratings for a dwelling's main heating system and its
' controls, with optional translation into Welsh. CalculateEnergyBanding_MH turns a heating group
' code and its boiler, emitter and fuel details into a description, then bands two numeric inputs
' into cost and CO2 ratings. It calls CalculateEnergyBanding_MHFuel to shorten fuel names.
' CalculateEnergyBanding_MHControls looks the control type up in a database table to get a rating,
' which both ratings then share. Every description passes through TranslateText, which queries a
' Welsh text table only when a Welsh certificate is requested. Option Compare Text makes all the
' literal string comparisons below case-insensitive.
Option Compare Text
Option Explicit On
Option Infer Off
Imports System.Math

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    ''' <summary>
    ''' Rounds the value up to two places and pads it to exactly two decimal digits for display.
    ''' </summary>
    Private Function FormatUValue(ByVal dblUValue As Double) As String

        Dim strUValue As String = RoundUp(dblUValue, 2)
        ' Str gives a positive fraction a leading space and no leading zero, so a one-digit
        ' fraction such as 0.3 becomes " .3" (length 3) and gets one "0". A whole number such as 1
        ' has fraction 0 and becomes "1.00", while 0.35 gives " .35" (length 4) and is left as it
        ' is.
        Dim dblDecimals As Double = DecimalPart(RoundUp(dblUValue, 2))
        ' The fraction is taken from the rounded value, so padding follows the rounded string.
        If dblDecimals = 0 Then
            'add decimal places
            strUValue = strUValue & ".00"
        ElseIf Len(Str(dblDecimals)) = 3 Then
            'add single decimal place
            strUValue = strUValue & "0"
        End If

        Return strUValue

    End Function

    ''' <summary>
    ''' Converts a length in metres to whole millimetres.
    ''' </summary>
    Private Function ConvertToMillimeters(ByVal value As Double) As Integer

        Dim dblMillimeters As Double
        ' With Option Strict off, assigning the Double here rounds to the nearest integer with
        ' ties to even, so 0.0125 m gives 12.5 and then 12. A value beyond the Integer range
        ' raises an overflow error.
        Dim intMillimeters As Integer

        'calculate value in millimeters
        dblMillimeters = value * 1000

        'round value to whole millimeter
        intMillimeters = dblMillimeters

        Return intMillimeters

    End Function

    ''' <summary>
    ''' Returns the Welsh text stored for a category and English phrase, or the English phrase
    ''' itself when no lookup is made or no row is found.
    ''' </summary>
    Public Function TranslateText(ByVal fWelshEPC As Boolean, ByVal strCategory As String, ByVal strEnglishText As String) As String

        Dim strTranslation As String = Nothing

        ' A Nothing string compares equal to an empty string, so an empty category or text skips
        ' the lookup and returns the English input unchanged.
        If fWelshEPC And (strCategory <> Nothing) And (strEnglishText <> Nothing) Then

            'get translation
            Dim objTranslation As Object = Nothing
            Dim strTable As String
            Dim strField As String
            Dim strCriteria As String
            strTable = "991 RdSAP2009-SAP_WelshText"
            strField = "WelshText"
            ' Both values pass through sqlText before they are put into the criteria, and the
            ' match needs both the category and the exact English wording.
            strCriteria = "Category = " & sqlText(strCategory) & " AND EnglishText = " & sqlText(strEnglishText)
            ' If no row matches, the English text is returned.
            If sqlFindField(strTable, strField, objTranslation, strCriteria, Nothing) Then
                ' A found row with a null WelshText goes through NullToZLS, so the result can be
                ' blank rather than the English text.
                strTranslation = NullToZLS(objTranslation, Nothing)
                strTranslation = Trim$(strTranslation)
            Else
                strTranslation = strEnglishText
            End If

        Else
            strTranslation = strEnglishText
        End If

        Return strTranslation

    End Function

#Region "Energy Banding"

    ''' <summary>
    ''' Fills strDescription with the heating system and fuel, intCostRating from n1 and
    ''' intCO2Rating from n2, each from 5 (best) to 1. A group code not handled below leaves the
    ''' heating text as Nothing.
    ''' </summary>
    Private Sub CalculateEnergyBanding_MH(ByVal fWelshEPC As Boolean,
                                          ByVal strPrimaryHeatingType As String, ByVal strPrimaryHeatingFuel As String,
                                          ByVal strBoilerSource As String, ByVal strBoilerType As String, ByVal strBoilerOptions As String, ByVal intGroup As Integer, ByVal strEmitterType As String, ByVal strHeatSource As String,
                                          ByVal n1 As Double, ByVal n2 As Double,
                                          ByRef strDescription As String, ByRef intCostRating As Integer, ByRef intCO2Rating As Integer,
                                          Optional ByVal fMainHeatingSwitched As Boolean = False, Optional ByVal fMainHeatingAssumed As Boolean = False)

        'main heating
        Dim strMainHeating As String = Nothing
        Dim strMainHeatingFuel As String = Nothing
        ' A community scheme is named before the group is checked, so it never gets a fuel and its
        ' description is just "Community scheme".
        If IsMH_Community(strPrimaryHeatingType) Then
            strMainHeating = "Community scheme"
        Else
            ' Each group picks the wording. Groups 1, 2, 5 and 6 also set a fuel, and groups 4 and
            ' 7 leave it as Nothing.
            Select Case intGroup
                Case 1
                    If IsBoilerEfficiencySourceDatabase_Cogen(strBoilerSource) Then
                        strMainHeating = "Micro-cogeneration"
                    ElseIf IsMH_Emitter_UnderFloor(strEmitterType) Or IsMH_Emitter_FanCoil(strEmitterType) Then
                        strMainHeating = "Boiler and underfloor heating"
                    Else
                        strMainHeating = "Boiler and radiators"
                    End If
                    ' For example, group 1 with radiators and fuel "Gas" gives "Boiler and
                    ' radiators" and "mains gas".
                    strMainHeatingFuel = CalculateEnergyBanding_MHFuel(strPrimaryHeatingFuel)
                Case 2
                    If IsBoilerEfficiencySourceDatabase_HeatPump(strBoilerSource) Then
                        ' Database heat pumps are named from the heat source. "Exhaust air MEV"
                        ' counts as air source.
                        If strHeatSource = "Ground" Then
                            strMainHeating = "Ground source heat pump"
                        ElseIf strHeatSource = "Water" Then
                            strMainHeating = "Water source heat pump"
                        ElseIf strHeatSource = "Air" Or strHeatSource = "Exhaust air MEV" Then
                            strMainHeating = "Air source heat pump"
                        End If
                    Else
                        ' Heat pumps not from the database are named from the boiler options text.
                        ' Only the ground-to-water case is a substring match, and the others must
                        ' match exactly.
                        If (strBoilerOptions = "Gas fired, ground source") Or Contains(strBoilerOptions, "Ground-to-water heat pump") Then
                            strMainHeating = "Ground source heat pump"
                        ElseIf (strBoilerOptions = "Gas fired, water source") Or (strBoilerOptions = "Water-to-water heat pump") Then
                            strMainHeating = "Water source heat pump"
                        ElseIf (strBoilerOptions = "Gas fired, air source") Or (strBoilerOptions = "Air-to-water heat pump") Then
                            strMainHeating = "Air source heat pump"
                        End If
                    End If
                    ' The emitter suffix is always added for group 2, with radiators as the
                    ' fallback, e.g. "Air source heat pump, underfloor".
                    If IsMH_Emitter_UnderFloor(strEmitterType) Then
                        strMainHeating = strMainHeating & ", underfloor"
                    ElseIf IsMH_Emitter_WarmAir(strEmitterType) Then
                        strMainHeating = strMainHeating & ", warm air"
                    ElseIf IsMH_Emitter_FanCoil(strEmitterType) Then
                        strMainHeating = strMainHeating & ", fan coil units"
                    Else
                        strMainHeating = strMainHeating & ", radiators"
                    End If
                    strMainHeatingFuel = CalculateEnergyBanding_MHFuel(strPrimaryHeatingFuel)
                Case 5
                    If IsBoilerEfficiencySourceDatabase_HeatPump(strBoilerSource) Then
                        If strHeatSource = "Ground" Then
                            strMainHeating = "Ground source heat pump"
                        ElseIf strHeatSource = "Water" Then
                            strMainHeating = "Water source heat pump"
                        ElseIf strHeatSource = "Air" Or strHeatSource = "Exhaust air MEV" Then
                            strMainHeating = "Air source heat pump"
                        End If
                        strMainHeating = strMainHeating & ", warm air"
                    ElseIf IsMH_HeatPumpDrySystem(strBoilerType) Then
                        If (strBoilerOptions = "Gas fired, ground source") Or Contains(strBoilerOptions, "Ground-to-air heat pump") Then
                            strMainHeating = "Ground source heat pump"
                        ElseIf (strBoilerOptions = "Gas fired, water source") Or (strBoilerOptions = "Water-to-air heat pump") Then
                            strMainHeating = "Water source heat pump"
                        ElseIf (strBoilerOptions = "Gas fired, air source") Or (strBoilerOptions = "Air-to-air heat pump") Then
                            strMainHeating = "Air source heat pump"
                        End If
                        strMainHeating = strMainHeating & ", warm air"
                    Else
                        strMainHeating = "Warm air"
                    End If
                    ' An Electricaire system overrides the mapped fuel with its own label.
                    If strBoilerOptions = "Electricaire system" Then
                        strMainHeatingFuel = "Electricaire"
                    Else
                        strMainHeatingFuel = CalculateEnergyBanding_MHFuel(strPrimaryHeatingFuel)
                    End If
                Case 4 'storage heaters fuel is electricity
                    strMainHeating = "Electric storage heaters"
                ' Electric underfloor or ceiling heating carries no fuel text, so the description
                ' is the heating wording alone.
                Case 7
                    If IsMH_ElectricUnderfloor(strBoilerType) Then
                        strMainHeating = "Electric underfloor heating"
                    Else
                        strMainHeating = "Electric ceiling heating"
                    End If
                Case 6
                    strMainHeating = "Room heaters"
                    strMainHeatingFuel = CalculateEnergyBanding_MHFuel(strPrimaryHeatingFuel)
            End Select
        End If

        'translate text
        strMainHeating = TranslateText(fWelshEPC, "Main heating", strMainHeating)
        ' Both parts are translated separately before they are joined, so the comma and order stay
        ' the same in either language.
        strMainHeatingFuel = TranslateText(fWelshEPC, "Main heating fuel", strMainHeatingFuel)

        'assemble description
        If strMainHeatingFuel <> Nothing Then
            ' The switched and assumed flags matter only when a fuel is set. Groups 4 and 7 and
            ' community schemes ignore them. Switched wins when both are set.
            If fMainHeatingSwitched Then
                'description of heating in most rooms
                strDescription = "Portable electric heaters assumed for most rooms"
                'translate text
                strDescription = TranslateText(fWelshEPC, "Main heating", strDescription)
            ElseIf fMainHeatingAssumed Then
                'description of heating system
                strDescription = "No system present: electric heaters assumed"
                'translate text
                strDescription = TranslateText(fWelshEPC, "Main heating", strDescription)
            Else
                'description of heating system
                strDescription = strMainHeating & ", " & strMainHeatingFuel
            End If
        Else
            'description of heating system
            strDescription = strMainHeating
        End If

        'determine cost rating
        If n1 <= 3.4 Then
            ' Cost bands have upper bounds 3.4, 4.7, 6.6 and 9.5. For example, n1 = 5.0 falls in
            ' the third band and gives 3, and anything above 9.5 gives 1.
            intCostRating = 5
        ElseIf n1 > 3.4 And n1 <= 4.7 Then
            intCostRating = 4
        ElseIf n1 > 4.7 And n1 <= 6.6 Then
            intCostRating = 3
        ElseIf n1 > 6.6 And n1 <= 9.5 Then
            intCostRating = 2
        Else
            intCostRating = 1
        End If

        'determine CO2 rating
        If n2 <= 0.2 Then
            ' CO2 bands use 0.2, TARGET_WALL_UVALUE, 0.4 and 0.5 as upper bounds. For example, n2
            ' = 0.45 gives 2.
            intCO2Rating = 5
        ElseIf n2 > 0.2 And n2 <= TARGET_WALL_UVALUE Then
            intCO2Rating = 4
        ElseIf n2 > TARGET_WALL_UVALUE And n2 <= 0.4 Then
            intCO2Rating = 3
        ElseIf n2 > 0.4 And n2 <= 0.5 Then
            intCO2Rating = 2
        Else
            intCO2Rating = 1
        End If

    End Sub

    ''' <summary>
    ''' Maps a fuel name to the short lower-case wording used in the description. The tests run in
    ''' order, and the first one that matches wins.
    ''' </summary>
    Private Function CalculateEnergyBanding_MHFuel(ByVal strFuel As String) As String

        If strFuel = "Gas" Or strFuel = "LNG" Then
            'gas
            strFuel = "mains gas"
        ElseIf IsMH_Fuel_LPG(strFuel) Then
            'LPG
            strFuel = "LPG"
        ElseIf strFuel = "Oil" Or strFuel = "Mineral oil or liquid biofuel" Then
            'oil
            strFuel = "oil"
        ElseIf strFuel = "B30K" Then
            ' B30K and bioethanol are tested before the general biofuel test, so those exact names
            ' keep their own labels.
            strFuel = "B30K"
        ElseIf strFuel = "Bioethanol from any biomass source" Then
            strFuel = "bioethanol"
        ElseIf IsMH_Fuel_Bio(strFuel) Then
            'bio
            strFuel = "liquid biofuel"
        ElseIf strFuel = "House coal" Then
            'coal
            strFuel = "coal"
        ElseIf IsMH_Fuel_Anthracite(strFuel) Then
            strFuel = "anthracite"
        ElseIf strFuel = "Electricity" Then
            'electric
            strFuel = "electric"
        Else
            'do not set to empty string
            strFuel = LCase$(strFuel)
        End If

        ' An unmatched fuel is lower-cased, not blanked, so "Wood logs" returns "wood logs". An
        ' empty input stays empty, so the caller adds no fuel.
        Return strFuel

    End Function

    ''' <summary>
    ''' Sets the controls description and one rating, from 0 to 5, used for both cost and CO2. It
    ''' may raise that rating by one and report this through fControlsIncreased.
    ''' </summary>
    Private Sub CalculateEnergyBanding_MHControls(ByVal fWelshEPC As Boolean, ByVal strPrimaryHeatingType As String, ByVal strBoilerSource As String, ByVal intPrimaryHeatingGroup As Integer, ByVal strEmitterType As String, ByVal strCompensatorType As String, ByVal fCondensing As Boolean, ByVal strIndividualControlType As String, ByVal strCommunityControlType As String, ByVal dblControlEfficiencyAdjustment As Double, ByRef strDescription As String, ByRef intCostRating As Integer, ByRef intCO2Rating As Integer, ByRef fControlsIncreased As Boolean, Optional ByVal fMainHeatingAssumed As Boolean = False)

        'determine description
        Dim strType As String
        Dim intGroup As Integer
        Dim intRating As Integer

        ' When the main heating is assumed, the lookup is skipped and the description is "None"
        ' with rating 1.
        If fMainHeatingAssumed Then
            strDescription = "None"
            intRating = 1
        Else

            If IsMH_Individual(strPrimaryHeatingType) Then
                strType = strIndividualControlType
                ' Individual systems look up the control under their own heating group. Other
                ' systems use the community control type under group 3.
                intGroup = intPrimaryHeatingGroup
            Else
                strType = strCommunityControlType
                intGroup = 3
            End If

            'get corresponding energy rating
            strTableName = "991 RdSAP2009-SAP_HeatingSystemControls"
            strFieldName = "EnergyRating"
            ' The lookup reuses the fields strTableName, strFieldName, strCriteria and objResult
            ' rather than locals, so any earlier values in them are overwritten.
            strCriteria = "ControlType = " & sqlText(strType) & " AND [Group] = " & intGroup
            If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
                intRating = NullToInt(objResult, 0)
                ' The increase needs a positive efficiency adjustment, radiators or underfloor
                ' emitters, a compensator, and a rating below 5, so the result never passes 5.
                ' Group 1 also needs a condensing boiler. Group 2 needs a boiler source that is
                ' not from the database.
                If dblControlEfficiencyAdjustment > 0 Then
                    If intGroup = 1 And IsMH_Emitter_RadiatorsOrUnderFloor(strEmitterType) And IsMH_CompensatorPresent(strCompensatorType) And fCondensing And intRating < 5 Then
                        'increase control rating by one
                        intRating = intRating + 1
                        ' This flag is only ever set to True here, never cleared, so the caller
                        ' must reset it before each call.
                        fControlsIncreased = True
                    ElseIf intGroup = 2 And IsMH_Emitter_RadiatorsOrUnderFloor(strEmitterType) And Not IsBoilerEfficiencySourceDatabase(strBoilerSource) And IsMH_CompensatorPresent(strCompensatorType) And intRating < 5 Then
                        'increase control rating by 1
                        intRating = intRating + 1
                        fControlsIncreased = True
                    End If
                End If
            Else
                'ensure control rating of zero if it cannot be located
                intRating = 0
            End If

            'adjust description for use as energy banding text
            strDescription = Replace(strType, " (delayed start)", Nothing)

        End If

        'translate text
        strDescription = TranslateText(fWelshEPC, "Main heating controls", strDescription)

        'return result
        intCostRating = intRating
        ' Cost and CO2 get the same value. A control type that is not found gives 0 for both,
        ' still with the control text as the description.
        intCO2Rating = intRating

    End Sub

#End Region

End Class
