Option Compare Text

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "Public Constants"

#End Region

#Region "Fuel Code Assignments"

    ''' <summary>
    ''' Maps the main heating fuel to the name used later in the calculation. The wood pellet test
    ''' runs before the "Electricity" Contains test, so "Wood pellets" always gets the main heating
    ''' variant. Any fuel that passes the Contains test becomes Fuel_Unspecified, and every other
    ''' fuel is returned as given. Under Option Compare Text the equality test ignores case, so
    ''' "wood pellets" also matches.
    ''' </summary>
    Public Function GetPrimaryFuelType(ByVal strElectricityTariff As String, ByVal strPrimaryHeatingFuel As String) As String
        Dim strResult As String = Nothing

        If strPrimaryHeatingFuel = "Wood pellets" Then
            strResult = "Wood pellets (main heating)"
        ElseIf Me.Contains(strPrimaryHeatingFuel, "Electricity") Then
            strResult = Fuel_Unspecified
        Else
            strResult = strPrimaryHeatingFuel
        End If

        Return strResult
    End Function

    ''' <summary>
    ''' Maps the secondary heating fuel. Wood pellets take the secondary heating variant, which is
    ''' the same name GetCO2Fuel_SH gives them.
    ''' </summary>
    Public Function GetSecondaryFuelType(ByVal strElectricityTariff As String, ByVal strSecondaryHeatingType As String) As String
        Dim strResult As String = Nothing

        ' Unlike the primary heating lookup, only the exact text "Electricity" is mapped; other
        ' electricity fuel names pass through unchanged.
        If strSecondaryHeatingType = "Electricity" Then
            strResult = Fuel_Unspecified
        ElseIf strSecondaryHeatingType = "Wood pellets" Then
            strResult = "Wood pellets (secondary heating)"
        Else
            strResult = strSecondaryHeatingType
        End If

        Return strResult
    End Function

    ''' <summary>
    ''' Chooses the water heating fuel from the hot water type. Types fed by the first main system
    ''' return strPrimaryFuelType, and "(second)" types return strPrimaryFuelType2. Secondary types
    ''' return strSecondaryFuelType, so callers must pass each system's fuel already mapped.
    ''' Electric types take a tariff fuel from strElectricityTariff and, for single or dual
    ''' immersion, from fOffPeak. Branch order matters: exact tests run before the Contains tests.
    ''' That is why "From gas back boiler (secondary)" takes the secondary fuel before the wider gas
    ''' back boiler test can give "Gas".
    ''' </summary>
    Public Function GetWaterFuelType(ByVal strElectricityTariff As String, ByVal strPrimaryFuelType As String, ByVal strPrimaryFuelType2 As String, ByVal strSecondaryFuelType As String, ByVal strHotWaterHeatingType As String, ByVal fOffPeak As Boolean) As String
        Dim strResult As String = Nothing

        ' Community hot water only is checked first and gives Nothing, so no later branch assigns
        ' it a fuel.
        If IsWH_CommunityHotWaterOnly(strHotWaterHeatingType) Then
            strResult = Nothing
        ElseIf strHotWaterHeatingType = "From main heating system" Then
            strResult = strPrimaryFuelType
        ElseIf strHotWaterHeatingType = "From micro-cogeneration" Then
            strResult = strPrimaryFuelType
        ElseIf strHotWaterHeatingType = "From heat pump" Then
            strResult = strPrimaryFuelType
        ElseIf strHotWaterHeatingType = "From combi boiler" Then
            strResult = strPrimaryFuelType
        ElseIf strHotWaterHeatingType = "From storage combi boiler" Then
            strResult = strPrimaryFuelType
        ElseIf strHotWaterHeatingType = "From CPSU" Or strHotWaterHeatingType = "From electric CPSU" Or strHotWaterHeatingType = "From thermal store" Then
            strResult = strPrimaryFuelType
        ElseIf strHotWaterHeatingType = "From main heating system (second)" Then
            strResult = strPrimaryFuelType2
        ElseIf strHotWaterHeatingType = "From micro-cogeneration (second)" Then
            strResult = strPrimaryFuelType2
        ElseIf strHotWaterHeatingType = "From heat pump (second)" Then
            strResult = strPrimaryFuelType2
        ElseIf strHotWaterHeatingType = "From combi boiler (second)" Then
            strResult = strPrimaryFuelType2
        ElseIf strHotWaterHeatingType = "From storage combi boiler (second)" Then
            strResult = strPrimaryFuelType2
        ElseIf strHotWaterHeatingType = "From CPSU (second)" Or strHotWaterHeatingType = "From electric CPSU (second)" Or strHotWaterHeatingType = "From thermal store (second)" Then
            strResult = strPrimaryFuelType2
        ElseIf strHotWaterHeatingType = "From secondary heating system" Then
            strResult = strSecondaryFuelType
        ElseIf strHotWaterHeatingType = "From gas back boiler (secondary)" Then
            strResult = strSecondaryFuelType
        ElseIf strHotWaterHeatingType = "Electric immersion" Then
            ' Only the 24-hour tariff changes the fuel here; 7-hour and 10-hour tariffs still give
            ' the standard tariff.
            If strElectricityTariff = Tariff_24 Then
                strResult = Fuel_24
            Else
                strResult = Fuel_Standard
            End If
        ElseIf strHotWaterHeatingType = "Electric single immersion" Or strHotWaterHeatingType = "Electric dual immersion" Then
            ' Any tariff other than 7-hour, including 24-hour, standard or Nothing, takes the
            ' 10-hour fuels.
            If strElectricityTariff = Tariff_7 Then
                ' For example, Tariff_7 with fOffPeak True gives Fuel_7L, and with fOffPeak False
                ' gives Fuel_7H.
                If fOffPeak Then strResult = Fuel_7L Else strResult = Fuel_7H
            Else
                If fOffPeak Then strResult = Fuel_10L Else strResult = Fuel_10H
            End If
        ElseIf strHotWaterHeatingType = "From community scheme" Then
            ' Community hot water gets the main fuel exactly as passed. GetCO2Fuel_WH_Individual
            ' instead turns it into a community scheme boiler name.
            strResult = strPrimaryFuelType
        ElseIf strHotWaterHeatingType = "Electric instantaneous at point of use" Then
            ' Instantaneous heaters always use the on-peak rate of a 7-hour or 10-hour tariff,
            ' never the off-peak one.
            If strElectricityTariff = Tariff_7 Then
                strResult = Fuel_7H
            ElseIf strElectricityTariff = Tariff_10 Then
                strResult = Fuel_10H
            Else
                strResult = Fuel_Standard
            End If
        ElseIf IsWH_GasInstantaneous(strHotWaterHeatingType) Then
            strResult = "Gas"
        ElseIf Me.Contains(strHotWaterHeatingType, "From gas back boiler") Then
            strResult = "Gas"
        ElseIf Me.Contains(strHotWaterHeatingType, "From circulator built into a gas warm air system") Then
            ' A warm air circulator keeps the gas family of the main fuel, including its LNG and
            ' bottled or special LPG forms. Any other main fuel, such as "Oil", falls back to
            ' "Gas".
            If strPrimaryFuelType = "Gas" Then
                strResult = "Gas"
            ElseIf strPrimaryFuelType = "LPG" Then
                strResult = "LPG"
            ElseIf strPrimaryFuelType = "LNG" Then
                strResult = "LNG"
            ElseIf strPrimaryFuelType = "Bottled LPG" Then
                strResult = "Bottled LPG"
            ElseIf strPrimaryFuelType = "LPG (subject to Special Condition 18)" Then
                strResult = "LPG (subject to Special Condition 18)"
            Else
                strResult = "Gas"
            End If
        ElseIf strHotWaterHeatingType = "Gas boiler/circulator" Then
            strResult = "Gas"
        ElseIf strHotWaterHeatingType = "LPG boiler/circulator" Then
            strResult = "LPG"
        ElseIf strHotWaterHeatingType = "Bottled LPG boiler/circulator" Then
            strResult = "Bottled LPG"
        ElseIf strHotWaterHeatingType = "Oil boiler/circulator" Then
            strResult = "Oil"
        ElseIf strHotWaterHeatingType = "Solid fuel boiler/circulator" Then
            ' Solid fuel boilers are given smokeless fuel whatever the main heating fuel is.
            strResult = "Smokeless fuel"
        ElseIf Me.Contains(strHotWaterHeatingType, "Range cooker, gas") Then
            strResult = "Gas"
        ElseIf Me.Contains(strHotWaterHeatingType, "Range cooker, LPG") Then
            strResult = "LPG"
        ElseIf Me.Contains(strHotWaterHeatingType, "Range cooker, oil") Then
            strResult = "Oil"
        ElseIf Me.Contains(strHotWaterHeatingType, "Range cooker, solid fuel") Then
            ' The capital F differs from the solid fuel boiler branch. Comparisons made in this
            ' file ignore case, so the two spellings compare equal here.
            strResult = "Smokeless Fuel"
        End If

        ' Nothing is returned when no water heating type matches.
        Return strResult
    End Function

    ''' <summary>
    ''' Liquid biofuels become "Oil" and LNG becomes "Gas". A fuel with no case below is returned
    ''' unchanged.
    ''' </summary>
    Public Function ChangeFuelToGasOrLPG(ByVal strFuel As String) As String

        ' Select Case follows Option Compare Text, so cases match without regard to case. For
        ' example, "Rapeseed oil" gives "Oil", "Bottled LPG" gives "LPG", and "Wood pellets" comes
        ' back unchanged.
        Select Case strFuel
            Case "LNG"
                strFuel = "Gas"
            Case "Bottled LPG"
                strFuel = "LPG"
            Case "LPG (subject to Special Condition 18)"
                strFuel = "LPG"

            Case "Biodiesel from any biomass source"
                strFuel = "Oil"
            Case "Biodiesel from used cooking oil"
                strFuel = "Oil"
            Case "Rapeseed oil"
                strFuel = "Oil"
            Case "Mineral oil or liquid biofuel"
                strFuel = "Oil"
            Case "B30K"
                strFuel = "Oil"
            Case "Bioethanol from any biomass source"
                strFuel = "Oil"

        End Select

        Return strFuel
    End Function

    ''' <summary>
    ''' Same as ChangeFuelToGasOrLPG except that "Bottled LPG" is left unchanged for secondary
    ''' heating.
    ''' </summary>
    Public Function ChangeFuelToGasOrLPG_Secondary(ByVal strFuel As String) As String

        ' For example, "Bottled LPG" comes back as "Bottled LPG" here but as "LPG" from
        ' ChangeFuelToGasOrLPG. "LNG" gives "Gas" in both.
        Select Case strFuel
            Case "LNG"
                strFuel = "Gas"
            Case "LPG (subject to Special Condition 18)"
                strFuel = "LPG"

            Case "Biodiesel from any biomass source"
                strFuel = "Oil"
            Case "Biodiesel from used cooking oil"
                strFuel = "Oil"
            Case "Rapeseed oil"
                strFuel = "Oil"
            Case "Mineral oil or liquid biofuel"
                strFuel = "Oil"
            Case "B30K"
                strFuel = "Oil"
            Case "Bioethanol from any biomass source"
                strFuel = "Oil"

        End Select

        Return strFuel

    End Function

    ''' <summary>
    ''' For CO2 every electricity fuel name is reduced to the standard tariff, and wood pellets take
    ''' the main heating variant.
    ''' </summary>
    Public Function GetCO2Fuel_MH_Individual(ByVal strFuel As String) As String

        ' Pellets are tested first, so the Contains test only decides fuels that are not exactly
        ' "Wood pellets". For example, "Electricity" gives Fuel_Standard, "Gas" is unchanged, and
        ' "Wood pellets" gives "Wood pellets (main heating)".
        If strFuel = "Wood pellets" Then
            strFuel = "Wood pellets (main heating)"

        ElseIf Me.Contains(strFuel, "Electricity") Then
            strFuel = Fuel_Standard

        End If

        Return strFuel
    End Function

    ''' <summary>
    ''' Fuels without a case are returned unchanged. "Waste heat from power stations" and
    ''' "Geothermal heat source" have codes in GetFuelCodeCommunity but no scheme name here.
    ''' </summary>
    Public Function GetFuel_MH_Community(ByVal strElectricityTariff As String, ByVal strFuel As String) As String

        ' For example, "Gas" gives "Community scheme - boilers (Gas)", "House coal" gives the
        ' boilers name with "(Coal)", and "Electricity" gives the electric heat pump scheme. Only
        ' the exact text "Electricity" is mapped, because this is a Select Case and not a Contains
        ' test.
        Select Case strFuel

            Case "Gas"
                strFuel = "Community scheme - boilers (Gas)"
            Case "LPG"
                strFuel = "Community scheme - boilers (LPG)"
            Case "Oil"
                strFuel = "Community scheme - boilers (Oil)"
            Case "B30D"
                strFuel = "Community scheme - boilers (B30D)"
            Case "House coal"
                strFuel = "Community scheme - boilers (Coal)"
            Case "Waste combustion"
                strFuel = "Community scheme - boilers (waste combustion)"
            Case "Biomass"
                strFuel = "Community scheme - boilers (Biomass)"
            Case "Biogas (landfill or sewage gas)"
                strFuel = "Community scheme - boilers (Biogas)"
            Case "Electricity"
                strFuel = "Community scheme - electric heat pump"

        End Select

        Return strFuel
    End Function

    ''' <summary>
    ''' Returns 0 for any fuel without a case, so callers must treat 0 as no code.
    ''' </summary>
    Public Function GetFuelCodeCommunity(ByVal strFuelType As String) As Long
        ' The 0 start is what the function returns when no case matches. Each listed fuel has its
        ' own fixed code; for example, "B30D" gives 55 and "Geothermal heat source" gives 46.
        Dim lngFuelCode As Long = 0

        Select Case strFuelType

            Case "Gas"
                lngFuelCode = 51
            Case "LPG"
                lngFuelCode = 52
            Case "Oil"
                lngFuelCode = 53
            Case "B30D"
                lngFuelCode = 55
            Case "House coal"
                lngFuelCode = 54
            Case "Electricity"
                lngFuelCode = 41
            Case "Waste combustion"
                lngFuelCode = 42
            Case "Biomass"
                lngFuelCode = 43
            Case "Biogas (landfill or sewage gas)"
                lngFuelCode = 44
            Case "Waste heat from power stations"
                lngFuelCode = 45
            Case "Geothermal heat source"
                lngFuelCode = 46

        End Select

        Return lngFuelCode
    End Function

    ''' <summary>
    ''' This is the secondary heating counterpart of GetCO2Fuel_MH_Individual. Wood pellets take the
    ''' secondary variant, and any fuel that passes the "Electricity" Contains test collapses to
    ''' Fuel_Standard.
    ''' </summary>
    Public Function GetCO2Fuel_SH(ByVal strFuel As String) As String

        If strFuel = "Wood pellets" Then
            strFuel = "Wood pellets (secondary heating)"
        ElseIf Me.Contains(strFuel, "Electricity") Then
            strFuel = Fuel_Standard
        End If

        Return strFuel
    End Function

    ''' <summary>
    ''' Chooses the fuel name used for water heating CO2. Unlike GetWaterFuelType, the tariff never
    ''' picks an electric fuel here: immersion and instantaneous electric types always give
    ''' Fuel_Standard. Types routed through GetCO2Fuel_MH_Individual have electricity collapsed and
    ''' pellets renamed. Combi, storage combi and micro-cogeneration types return the main fuel as
    ''' passed. Range cookers return strWaterHeatingFuel rather than a fixed fuel name.
    ''' </summary>
    Private Function GetCO2Fuel_WH_Individual(ByVal strElectricityTariff As String, ByVal strPrimaryHeatingFuel As String, ByVal strPrimaryHeatingFuel2 As String, ByVal strSecondaryHeatingType As String, ByVal strHotWaterHeatingType As String, ByVal strWaterHeatingFuel As String) As String
        Dim strResult As String = Nothing

        If strHotWaterHeatingType = "From main heating system" Then
            ' For example, a main fuel of "Wood pellets" gives "Wood pellets (main heating)" here,
            ' but stays "Wood pellets" under "From combi boiler".
            strResult = GetCO2Fuel_MH_Individual(strPrimaryHeatingFuel)
        ElseIf strHotWaterHeatingType = "From combi boiler" Then
            strResult = strPrimaryHeatingFuel
        ElseIf strHotWaterHeatingType = "From storage combi boiler" Then
            strResult = strPrimaryHeatingFuel
        ElseIf strHotWaterHeatingType = "From CPSU" Or strHotWaterHeatingType = "From electric CPSU" Or strHotWaterHeatingType = "From thermal store" Then
            strResult = GetCO2Fuel_MH_Individual(strPrimaryHeatingFuel)
        ElseIf strHotWaterHeatingType = "From micro-cogeneration" Then
            strResult = strPrimaryHeatingFuel
        ElseIf strHotWaterHeatingType = "From heat pump" Then
            strResult = GetCO2Fuel_MH_Individual(strPrimaryHeatingFuel)
        ElseIf strHotWaterHeatingType = "From main heating system (second)" Then
            strResult = GetCO2Fuel_MH_Individual(strPrimaryHeatingFuel2)
        ElseIf strHotWaterHeatingType = "From micro-cogeneration (second)" Then
            strResult = strPrimaryHeatingFuel2
        ElseIf strHotWaterHeatingType = "From heat pump (second)" Then
            strResult = GetCO2Fuel_MH_Individual(strPrimaryHeatingFuel2)
        ElseIf strHotWaterHeatingType = "From combi boiler (second)" Then
            strResult = strPrimaryHeatingFuel2
        ElseIf strHotWaterHeatingType = "From storage combi boiler (second)" Then
            strResult = strPrimaryHeatingFuel2
        ElseIf strHotWaterHeatingType = "From CPSU (second)" Or strHotWaterHeatingType = "From electric CPSU (second)" Or strHotWaterHeatingType = "From thermal store (second)" Then
            strResult = GetCO2Fuel_MH_Individual(strPrimaryHeatingFuel2)
        ElseIf strHotWaterHeatingType = "From community scheme" Then
            ' Community hot water takes the community boiler name of the main fuel. A fuel with no
            ' community case comes back unchanged.
            strResult = Me.GetFuel_MH_Community(strElectricityTariff, strPrimaryHeatingFuel)
        ElseIf strHotWaterHeatingType = "From secondary heating system" Then
            ' The value of strSecondaryHeatingType is passed to GetCO2Fuel_SH as a fuel name, so
            ' "Wood pellets" gives "Wood pellets (secondary heating)".
            strResult = Me.GetCO2Fuel_SH(strSecondaryHeatingType)
        ElseIf strHotWaterHeatingType = "From gas back boiler (secondary)" Then
            strResult = Me.GetCO2Fuel_SH(strSecondaryHeatingType)
        ElseIf Me.IsWH_ElectricImmersion(strHotWaterHeatingType) Then
            ' These IsWH helpers run only after every exact main, second and secondary test above
            ' has failed, so a type those tests catch never reaches them.
            strResult = Fuel_Standard
        ElseIf Me.IsWH_ElectricInstantaneous(strHotWaterHeatingType) Then
            strResult = Fuel_Standard
        ElseIf Me.IsWH_GasInstantaneous(strHotWaterHeatingType) Then
            strResult = "Gas"
        ElseIf Me.IsWH_FromGasBackBoiler(strHotWaterHeatingType) Then
            strResult = "Gas"
        ElseIf Me.IsWH_FromCirculator(strHotWaterHeatingType) Then
            ' The gas family choice matches the circulator branch in GetWaterFuelType. Any other
            ' main fuel falls back to "Gas".
            If strPrimaryHeatingFuel = "Gas" Then
                strResult = "Gas"
            ElseIf strPrimaryHeatingFuel = "LPG" Then
                strResult = "LPG"
            ElseIf strPrimaryHeatingFuel = "LNG" Then
                strResult = "LNG"
            ElseIf strPrimaryHeatingFuel = "Bottled LPG" Then
                strResult = "Bottled LPG"
            ElseIf strPrimaryHeatingFuel = "LPG (subject to Special Condition 18)" Then
                strResult = "LPG (subject to Special Condition 18)"
            Else
                strResult = "Gas"
            End If
        ElseIf strHotWaterHeatingType = "Gas boiler/circulator" Then
            strResult = "Gas"
        ElseIf strHotWaterHeatingType = "LPG boiler/circulator" Then
            strResult = "LPG"
        ElseIf strHotWaterHeatingType = "Bottled LPG boiler/circulator" Then
            strResult = "Bottled LPG"
        ElseIf strHotWaterHeatingType = "Oil boiler/circulator" Then
            strResult = "Oil"
        ElseIf strHotWaterHeatingType = "Solid fuel boiler/circulator" Then
            strResult = "Smokeless fuel"
        ElseIf Me.Contains(strHotWaterHeatingType, "Range cooker, gas") Then
            strResult = strWaterHeatingFuel
        ElseIf Me.Contains(strHotWaterHeatingType, "Range cooker, LPG") Then
            strResult = strWaterHeatingFuel
        ElseIf Me.Contains(strHotWaterHeatingType, "Range cooker, oil") Then
            strResult = strWaterHeatingFuel
        ElseIf Me.Contains(strHotWaterHeatingType, "Range cooker, solid fuel") Then
            ' Wood pellets in a solid fuel range cooker count as main heating pellets.
            If strWaterHeatingFuel = "Wood pellets" Then
                ' Any other solid fuel, for example "House coal", is returned unchanged.
                strResult = "Wood pellets (main heating)"
            Else
                strResult = strWaterHeatingFuel
            End If
        End If

        ' Nothing is returned for any water heating type not matched above.
        Return strResult
    End Function

#End Region

#Region "Module-Level Functions"

    ''' <summary>
    ''' Performs linear interpolation clamped to the end values. It finds the fraction of the way
    ''' from the lower index to dblIndex by inverting the ratio of the index range to the lower
    ''' offset. The branches assume dblLowerIndex is below dblUpperIndex.
    ''' </summary>
    Public Function InterPolate(ByVal dblLowerIndex As Double, ByVal dblUpperIndex As Double, ByVal dblIndex As Double, ByVal dblLowerValue As Double, ByVal dblUpperValue As Double) As Double
        Dim dblRatio As Double
        Dim dblValueRange As Double
        Dim dblPercent As Double
        Dim dblIndexRange As Double
        Dim dblUpperOffset As Double
        Dim dblLowerOffset As Double
        Dim dblResult As Double

        ' Outside the index range the nearest end value is returned, so there is no extrapolation.
        ' Equal indices land in one of these two branches and never reach the division.
        If dblIndex <= dblLowerIndex Then
            dblResult = dblLowerValue
        ElseIf dblIndex >= dblUpperIndex Then
            dblResult = dblUpperValue
        Else
            ' Worked example: indices 10 and 20, index 14, values 100 and 200 give offsets 6 and
            ' 4, ratio 2.5, 40 percent of 100, so the result is 140. The lower offset is above
            ' zero here because index is strictly above the lower index.
            dblIndexRange = dblUpperIndex - dblLowerIndex
            dblUpperOffset = dblUpperIndex - dblIndex
            ' Range minus upper offset equals dblIndex minus dblLowerIndex, the distance already
            ' covered from the lower index.
            dblLowerOffset = dblIndexRange - dblUpperOffset
            dblRatio = dblIndexRange / dblLowerOffset
            ' The percent is the share of the index range covered. Dividing by 100 again on the
            ' result line undoes the scaling, so the result is the lower value plus that fraction
            ' of the value range.
            dblPercent = 100.0# / dblRatio
            ' The value range may be negative. Falling values of 200 and 100 at indices 10 and 20
            ' with index 14 give 200 plus 0.4 times -100, which is 160.
            dblValueRange = dblUpperValue - dblLowerValue
            dblResult = dblPercent * dblValueRange / 100.0#
            dblResult = dblResult + dblLowerValue
        End If

        Return dblResult
    End Function

    ''' <summary>
    ''' Interpolates the reciprocals and inverts the result. Values 2 and 4 halfway between their
    ''' indices give 1/0.375, about 2.667, not 3.
    ''' </summary>
    Public Function InterpolateReciprocal(ByVal dblLowerIndex As Double, ByVal dblUpperIndex As Double, ByVal dblIndex As Double, ByVal dblLowerValue As Double, ByVal dblUpperValue As Double) As Double
        ' Both end values become reciprocals before interpolation, so the clamping in InterPolate
        ' acts on reciprocals. An index outside the range therefore returns Reciprocal applied to
        ' the nearest end's reciprocal.
        Dim dblLowerReciprocal As Double = Reciprocal(dblLowerValue)
        Dim dblInterpolated As Double
        Dim dblUpperReciprocal As Double = Reciprocal(dblUpperValue)

        dblInterpolated = InterPolate(dblLowerIndex, dblUpperIndex, dblIndex, dblLowerReciprocal, dblUpperReciprocal)

        ' The interpolated reciprocal is turned back into a value by the same helper that produced
        ' the end reciprocals.
        Return Reciprocal(dblInterpolated)
    End Function

    ''' <summary>
    ''' No clamping: X outside x0 to x1 extrapolates. With x0 0, x1 10, y0 0, y1 100 and X 15 the
    ''' result is 150. Equal x values return y0.
    ''' </summary>
    Public Function LinearInterpolate(ByVal x0 As Double, ByVal x1 As Double, ByVal X As Double, ByVal y0 As Double, ByVal y1 As Double) As Double
        Dim dblResult As Double

        If x0 <> x1 Then
            ' This is the two-point Lagrange form. At X equal to x0 the second term is zero and
            ' the first gives y0, and at X equal to x1 the result is y1. With x0 0, x1 10, y0 0,
            ' y1 100 and X 5 the result is 100 times 5 over 10, which is 50.
            dblResult = y0 * (X - x1) / (x0 - x1) + y1 * (X - x0) / (x1 - x0)
        Else
            dblResult = y0
        End If

        Return dblResult
    End Function

    ''' <summary>
    ''' Returns condition text comparing Month with intMonth. A negative month gets no leading
    ''' space, so -3 gives "Month = -3".
    ''' </summary>
    Private Function GetMonthSQL(ByVal intMonth As Integer) As String
        ' Str puts a leading space before a non-negative number, so month 3 gives "Month =  3".
        Return "Month = " & Str(intMonth)
    End Function

#End Region

End Class
