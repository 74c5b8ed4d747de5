Option Compare Text

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

#Region " Declarations "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Maps a wall U-value to a 1-5 rating, where a lower U-value gives a higher rating. Band
    ''' edges: below TARGET_WALL_UVALUE is 5, up to 0.6 is 4, up to 1.0 is 3, up to 1.6 is 2, and
    ''' anything else is 1. For example, 0.6 rates 4 and 0.61 rates 3. Band 4 exists only while
    ''' TARGET_WALL_UVALUE is no more than 0.6.
    ''' </summary>
    Private Function GetWallEnergyRating(ByVal dblUValue As Double) As Int32

        ' The branches are tested in order and the first true one wins, so each lower bound
        ' repeats what the earlier branches already excluded. For example, 1.6 fails the first
        ' three tests and rates 2, while 1.61 falls through to 1.
        If dblUValue < TARGET_WALL_UVALUE Then
            Return 5
        ElseIf (dblUValue >= TARGET_WALL_UVALUE) And (dblUValue <= 0.6) Then
            Return 4
        ElseIf (dblUValue > 0.6) And (dblUValue <= 1.0) Then
            ' For example, 1.0 rates 3 and 1.01 rates 2, because the upper bound of each band is
            ' inclusive.
            Return 3
        ElseIf (dblUValue > 1.0) And (dblUValue <= 1.6) Then
            Return 2
        Else
            ' Also reached for NaN, because every comparison above is False for it.
            Return 1
        End If

    End Function

    ''' <summary>
    ''' Any other age band is returned unchanged.
    ''' </summary>
    Private Function GetRoofUValueBand(ByVal strAgeBand As String) As String

        ' When Contains reports the band inside "ABCD", it collapses to "A", so those bands share
        ' one roof lookup.
        If Contains("ABCD", strAgeBand) Then strAgeBand = "A"

        ' The result is either "A" or the band exactly as it came in, so callers that look up roof
        ' values by band find bands B, C and D under the same key as A.
        Return strAgeBand

    End Function

    ''' <summary>
    ''' Builds the roof text as a construction word plus an insulation phrase. U-value thresholds:
    ''' above 1.5 is no insulation, above 0.5 up to 1.5 is limited, and 0.5 or less is insulated.
    ''' "(Assumed)" marks text inferred from the U-value rather than from a recorded insulation
    ''' type.
    ''' </summary>
    Private Function GetRoofDescription(
    ByVal strConstruction As String,
    ByVal strInsulationType As String,
    ByVal strInsulationThickness As String,
    ByVal fUValueKnown As Boolean,
    ByVal dblUValue As Double,
    Optional ByVal strRoofConstructionForRoofRooms As String = Nothing,
    Optional ByVal dblHighestUValue As Double = Nothing
    ) As String

        ' Each construction branch first assigns a base word, then appends ", " plus a phrase with
        ' &=. A branch that appends nothing leaves only the base word.
        Dim strDescription As String = Nothing

        ' This must run before the next line. Once "mm" has been spaced out, the text "300mm" no
        ' longer exists to match. For example, "100mm" becomes "100 mm".
        strInsulationThickness = Replace(strInsulationThickness, "300mm", "300+mm")
        ' Traced together with the line before, "300mm" becomes "300+mm" and then "300+ mm".
        strInsulationThickness = Replace(strInsulationThickness, "mm", " mm")

        ' An unrecognised construction leaves strDescription as Nothing when it reaches
        ' ProperCase.
        If strConstruction = "Pitched (Slates or Tiles)" Then

            ' fWelshEPC chooses between Welsh and English for this base word and for every phrase
            ' appended after it. RDCalculateEnergyBanding sets it from the entered data before any
            ' description is built.
            If fWelshEPC Then
                strDescription = "Ar oleddf"
            Else
                strDescription = "Pitched"
            End If
            ' "Between Rafters" is tested before fUValueKnown, so rafter insulation is described
            ' as such even when a U-value is known.
            If strInsulationType = "Between Rafters" Then
                If fWelshEPC Then
                    strDescription &= ", wedi’i inswleiddio wrth y trawstiau"
                Else
                    strDescription &= ", Insulated at Rafters"
                End If
            ElseIf fUValueKnown Then
                ' A known U-value above 1.5 appends nothing, so for example U = 2.0 leaves the
                ' text as the pitched base word alone.
                If (dblUValue > 0.5) And (dblUValue <= 1.5) Then
                    If fWelshEPC Then
                        strDescription &= ", inswleiddio cyfyngedig"
                    Else
                        strDescription &= ", Limited Insulation"
                    End If
                ElseIf dblUValue <= 0.5 Then
                    If fWelshEPC Then
                        strDescription &= ", wedi’i inswleiddio"
                    Else
                        strDescription &= ", Insulated"
                    End If
                End If
            ElseIf strInsulationType = "None" Then
                ' Reached only when the type is not "Between Rafters" and the U-value is not
                ' known.
                If fWelshEPC Then
                    strDescription &= ", dim inswleiddio"
                Else
                    strDescription &= ", No Insulation"
                End If
            ElseIf strInsulationType = "Between Joists" Then
                ' The comparison uses the thickness after the spacing rewrite above.
                If strInsulationThickness = DistributionLossSource_Unknown Then
                    ' With the thickness unknown, the text falls back to the U-value bands.
                    ' Exactly 1.5 counts as limited, not as no insulation, and exactly 0.5 counts
                    ' as insulated.
                    If dblUValue > 1.5 Then
                        If fWelshEPC Then
                            strDescription &= ", dim inswleiddio (rhagdybiaeth)"
                        Else
                            strDescription &= ", No Insulation (Assumed)"
                        End If
                    ElseIf (dblUValue > 0.5) And (dblUValue <= 1.5) Then
                        If fWelshEPC Then
                            strDescription &= ", inswleiddio cyfyngedig (rhagdybiaeth)"
                        Else
                            strDescription &= ", Limited Insulation (Assumed)"
                        End If
                    ElseIf dblUValue <= 0.5 Then
                        If fWelshEPC Then
                            strDescription &= ", wedi’i inswleiddio (rhagdybiaeth)"
                        Else
                            strDescription &= ", Insulated (Assumed)"
                        End If
                    End If
                Else
                    If fWelshEPC Then
                        ' The recorded thickness is inserted as spaced above. For example, "150mm"
                        ' gives ", 150 mm Loft Insulation" before ProperCase runs.
                        strDescription &= ", " & strInsulationThickness & " o inswleiddio yn y llofft"
                    Else
                        strDescription &= ", " & strInsulationThickness & " Loft Insulation"
                    End If
                End If
            ElseIf strInsulationType = DistributionLossSource_Unknown Then
                ' Same three U-value bands as the unknown-thickness case, used here when the
                ' insulation type itself is unknown. A type matching none of the branches above
                ' adds no phrase.
                If dblUValue > 1.5 Then
                    If fWelshEPC Then
                        strDescription &= ", dim inswleiddio (rhagdybiaeth)"
                    Else
                        strDescription &= ", No Insulation (Assumed)"
                    End If
                ElseIf (dblUValue > 0.5) And (dblUValue <= 1.5) Then
                    If fWelshEPC Then
                        strDescription &= ", inswleiddio cyfyngedig (rhagdybiaeth)"
                    Else
                        strDescription &= ", Limited Insulation (Assumed)"
                    End If
                ElseIf dblUValue <= 0.5 Then
                    If fWelshEPC Then
                        strDescription &= ", wedi’i inswleiddio (rhagdybiaeth)"
                    Else
                        strDescription &= ", Insulated (Assumed)"
                    End If
                End If
            End If
        ElseIf strConstruction = "Pitched (Thatched)" Then
            If fWelshEPC Then
                strDescription = "To gwellt"
            Else
                strDescription = "Thatched"
            End If
            ' Only "Between Joists" adds a phrase. Any other type leaves the thatched base word
            ' alone, and the U-value is not read for thatched roofs.
            If strInsulationType = "Between Joists" Then
                If fWelshEPC Then
                    strDescription &= ", gydag inswleiddio ychwanegol"
                Else
                    strDescription &= ", with Additional Insulation"
                End If
            End If
        ElseIf strConstruction = "Flat" Then
            If fWelshEPC Then
                strDescription = "Yn wastad"
            Else
                strDescription = "Flat"
            End If
            ' fUValueKnown is never read for flat roofs. The insulation type alone decides between
            ' fixed wording and the Assumed U-value wording.
            If strInsulationType = "None" Then
                If fWelshEPC Then
                    strDescription &= ", dim inswleiddio"
                Else
                    strDescription &= ", No Insulation"
                End If
            ElseIf strInsulationType = "Flat Roof Insulation" Then
                ' With "Flat Roof Insulation", a U-value above 1.5 appends nothing. The fallback
                ' branches below would say No Insulation (Assumed) for the same value.
                If (dblUValue > 0.5) And (dblUValue <= 1.5) Then
                    If fWelshEPC Then
                        strDescription &= ", inswleiddio cyfyngedig"
                    Else
                        strDescription &= ", Limited Insulation"
                    End If
                ElseIf dblUValue <= 0.5 Then
                    If fWelshEPC Then
                        strDescription &= ", wedi’i inswleiddio"
                    Else
                        strDescription &= ", Insulated"
                    End If
                End If
            ElseIf dblUValue > 1.5 Then
                ' Any type other than "None" or "Flat Roof Insulation", including an unknown one,
                ' is described from the U-value alone and marked Assumed.
                If fWelshEPC Then
                    strDescription &= ", dim inswleiddio (rhagdybiaeth)"
                Else
                    strDescription &= ", No Insulation (Assumed)"
                End If
            ElseIf (dblUValue > 0.5) And (dblUValue <= 1.5) Then
                If fWelshEPC Then
                    strDescription &= ", inswleiddio cyfyngedig (rhagdybiaeth)"
                Else
                    strDescription &= ", Limited Insulation (Assumed)"
                End If
            ElseIf dblUValue <= 0.5 Then
                If fWelshEPC Then
                    strDescription &= ", wedi’i inswleiddio (rhagdybiaeth)"
                Else
                    strDescription &= ", Insulated (Assumed)"
                End If
            End If
        ElseIf strConstruction = "Roof" Then
            If fWelshEPC Then
                strDescription = "Ystafell(oedd) to"
            Else
                strDescription = "Roof room(s)"
            End If
            ' The caller passes the rooms-in-roof known flag here, and dblHighestUValue is the
            ' highest entered part U-value, or 0 on the estimated path. For example, highest 0.8
            ' with mean 0.4 gives Limited Insulation, highest 1.8 with mean 0.4 gives Insulated,
            ' and highest 1.8 with mean 0.7 appends nothing.
            If fUValueKnown Then
                ' The limited test reads dblHighestUValue, but the insulated test below reads
                ' dblUValue.
                If (dblHighestUValue > 0.5) And (dblHighestUValue <= 1.5) Then
                    If fWelshEPC Then
                        strDescription &= ", inswleiddio cyfyngedig"
                    Else
                        strDescription &= ", Limited Insulation"
                    End If
                ElseIf dblUValue <= 0.5 Then
                    If fWelshEPC Then
                        strDescription &= ", wedi’i inswleiddio"
                    Else
                        strDescription &= ", Insulated"
                    End If
                End If
            ElseIf strRoofConstructionForRoofRooms = "Pitched (Thatched)" Then
                ' A thatched main roof is checked before the insulation types below, so "None" or
                ' "All Elements" under thatch still read only as thatched. "Flat Ceiling Only" is
                ' the one type that adds the additional-insulation wording here.
                If strInsulationType = "Flat Ceiling Only" Then
                    If fWelshEPC Then
                        strDescription &= ", gwellt gydag inswleiddio ychwanegol"
                    Else
                        strDescription &= ", Thatched with Additional Insulation"
                    End If
                Else
                    If fWelshEPC Then
                        strDescription &= ", gwellt"
                    Else
                        strDescription &= ", Thatched"
                    End If
                End If
            ElseIf strInsulationType = "None" Then
                If fWelshEPC Then
                    strDescription &= ", dim inswleiddio"
                Else
                    strDescription &= ", No Insulation"
                End If
            ElseIf strInsulationType = "Flat Ceiling Only" Then
                If fWelshEPC Then
                    strDescription &= ", nenfwd wedi’i inswleiddio"
                Else
                    strDescription &= ", Ceiling Insulated"
                End If
            ElseIf strInsulationType = "All Elements" Then
                If fWelshEPC Then
                    strDescription &= ", wedi’i hinswleiddio"
                Else
                    strDescription &= ", Insulated"
                End If
            ElseIf dblUValue > 1.5 Then
                ' Any insulation type other than the three named ones falls back to the U-value
                ' bands marked Assumed. A value matching no band, such as NaN, adds no phrase.
                If fWelshEPC Then
                    strDescription &= ", dim inswleiddio (rhagdybiaeth)"
                Else
                    strDescription &= ", No Insulation (Assumed)"
                End If
            ElseIf (dblUValue > 0.5) And (dblUValue <= 1.5) Then
                If fWelshEPC Then
                    strDescription &= ", inswleiddio cyfyngedig (rhagdybiaeth)"
                Else
                    strDescription &= ", Limited Insulation (Assumed)"
                End If
            ElseIf dblUValue <= 0.5 Then
                If fWelshEPC Then
                    strDescription &= ", wedi’i hinswleiddio (rhagdybiaeth)"
                Else
                    strDescription &= ", Insulated (Assumed)"
                End If
            End If
        End If

        ' ProperCase runs once, on the whole assembled text after every append. It also receives
        ' Nothing when the construction matched none of the four values.
        strDescription = ProperCase(strDescription)

        Return strDescription

    End Function

    ''' <summary>
    ''' A "Roof" construction (roof rooms) is rated on wider bands than other roofs. For example,
    ''' 0.3 rates 4 for "Roof" but 3 for other roofs when TARGET_WALL_UVALUE is below 0.3.
    ''' </summary>
    Private Function GetRoofEnergyRating(ByVal strConstruction As String, ByVal dblUValue As Double) As Int32

        ' The caller passes "Roof" for every rooms-in-roof entry, so those entries are rated on
        ' these bands. For example, 0.5 rates 4, 1.5 rates 2 and 1.51 rates 1.
        If strConstruction = "Roof" Then
            If dblUValue < 0.2 Then
                Return 5
            ElseIf (dblUValue >= 0.2) And (dblUValue <= 0.5) Then
                Return 4
            ElseIf (dblUValue > 0.5) And (dblUValue <= 1.0) Then
                Return 3
            ElseIf (dblUValue > 1.0) And (dblUValue <= 1.5) Then
                Return 2
            Else
                Return 1
            End If
        Else
            ' These bands need TARGET_WALL_UVALUE to lie between 0.15 and 0.5. Outside that range,
            ' band 4 or band 3 can never be returned.
            If dblUValue < 0.15 Then
                ' For example, 0.5 rates 3 and 0.51 rates 2, while anything above 1.0, or NaN,
                ' rates 1.
                Return 5
            ElseIf (dblUValue >= 0.15) And (dblUValue <= TARGET_WALL_UVALUE) Then
                Return 4
            ElseIf (dblUValue > TARGET_WALL_UVALUE) And (dblUValue <= 0.5) Then
                Return 3
            ElseIf (dblUValue > 0.5) And (dblUValue <= 1.0) Then
                Return 2
            Else
                Return 1
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns Nothing when the floor type matches none of the listed values.
    ''' </summary>
    Private Function GetFloorDescription(
    ByVal strDwellingType1 As String,
    ByVal strFloorType As String,
    ByVal strFloorConstruction As String,
    ByVal strInsulationType As String,
    ByVal strInsulationThickness As String,
    ByVal dblUValue As Double
    ) As String

        ' The floor-type text and the insulation text are built separately. They are joined with
        ' ", " only in the ground-floor and exposed-floor branches.
        Dim strDescription As String = Nothing
        Dim strDescriptionFloorType As String = Nothing
        Dim strDescriptionInsulation As String = Nothing

        If strFloorType = "Ground Floor" Then
            ' Suspended is chosen when Contains reports "Suspended" in the construction text. Any
            ' other construction is described as solid.
            If Contains(strFloorConstruction, "Suspended") Then
                If fWelshEPC Then
                    strDescriptionFloorType = "Crog"
                Else
                    strDescriptionFloorType = "Suspended"
                End If
            Else
                If fWelshEPC Then
                    strDescriptionFloorType = "Solet"
                Else
                    strDescriptionFloorType = "Solid"
                End If
            End If
            ' "Retro Fitted" and "None" are tested first, so the thickness is read only for other
            ' types. The comparisons use the unspaced form: for example, "25mm" gives limited,
            ' "50mm" to "100mm" give insulated, and any other thickness, such as "150mm", gives No
            ' Insulation (assumed).
            If strInsulationType = "Retro Fitted" Then
                If fWelshEPC Then
                    strDescriptionInsulation = "Wedi’i inswleiddio"
                Else
                    strDescriptionInsulation = "Insulated"
                End If
            ElseIf strInsulationType = "None" Then
                If fWelshEPC Then
                    strDescriptionInsulation = "Dim inswleiddio (rhagdybiaeth)"
                Else
                    strDescriptionInsulation = "No Insulation (assumed)"
                End If
            ElseIf strInsulationThickness = "25mm" Then
                If fWelshEPC Then
                    strDescriptionInsulation = "Inswleiddio cyfyngedig (rhagdybiaeth)"
                Else
                    strDescriptionInsulation = "Limited Insulation (assumed)"
                End If
            ElseIf (strInsulationThickness = "50mm") Or (strInsulationThickness = "75mm") Or (strInsulationThickness = "100mm") Then
                If fWelshEPC Then
                    strDescriptionInsulation = "Wedi’i inswleiddio (rhagdybiaeth)"
                Else
                    strDescriptionInsulation = "Insulated (assumed)"
                End If
            Else
                If fWelshEPC Then
                    strDescriptionInsulation = "Dim inswleiddio (rhagdybiaeth)"
                Else
                    strDescriptionInsulation = "No Insulation (assumed)"
                End If
            End If
            ' The caller passes the assumed-thickness field here, while the ", I=" part of its
            ' entry name comes from the entered thickness.
            strDescription = strDescriptionFloorType & ", " & strDescriptionInsulation
        ElseIf (strFloorType = "Above Unheated Space") Or (strFloorType = "Fully Exposed") Then
            ' Only the floor-type wording differs between these two types. The insulation wording
            ' below is shared.
            If strFloorType = "Above Unheated Space" Then
                If fWelshEPC Then
                    strDescriptionFloorType = "I ofod heb ei wresogi"
                Else
                    strDescriptionFloorType = "To Unheated Space"
                End If
            Else
                If fWelshEPC Then
                    strDescriptionFloorType = "I’r awyr y tu allan"
                Else
                    strDescriptionFloorType = "To External Air"
                End If
            End If
            ' These bands place the edges differently from the roof bands: exactly 1.0 is no
            ' insulation, exactly 0.5 is insulated, and 0.75 is limited.
            If strInsulationType = "Retro Fitted" Then
                If fWelshEPC Then
                    strDescriptionInsulation = "wedi’i inswleiddio"
                Else
                    strDescriptionInsulation = "Insulated"
                End If
            ElseIf dblUValue >= 1.0 Then
                If fWelshEPC Then
                    strDescriptionInsulation = "dim inswleiddio (rhagdybiaeth)"
                Else
                    strDescriptionInsulation = "No Insulation (assumed)"
                End If
            ElseIf (dblUValue > 0.5) And (dblUValue < 1.0) Then
                If fWelshEPC Then
                    strDescriptionInsulation = "inswleiddio cyfyngedig (rhagdybiaeth)"
                Else
                    strDescriptionInsulation = "Limited Insulation (assumed)"
                End If
            ElseIf dblUValue <= 0.5 Then
                ' NaN matches none of these branches and leaves the insulation text Nothing.
                If fWelshEPC Then
                    strDescriptionInsulation = "wedi’i inswleiddio (rhagdybiaeth)"
                Else
                    strDescriptionInsulation = "Insulated (assumed)"
                End If
            End If
            ' The & operator treats a Nothing insulation text as empty, so an unmatched U-value
            ' still yields the floor-type text followed by ", ".
            strDescription = strDescriptionFloorType & ", " & strDescriptionInsulation
        ElseIf (strFloorType = "Another Dwelling Below") Or (strFloorType = "Same Dwelling Below") Or (strFloorType = "Above Partially Heated Space") Then
            ' These three types ignore insulation and U-value and share one text. The caller
            ' separately decides whether a banding entry is added, and adds none for "Same
            ' Dwelling Below".
            If fWelshEPC Then
                strDescription = "(eiddo arall islaw)"
            Else
                strDescription = "(Other Premises Below)"
            End If
        End If

        strDescription = ProperCase(strDescription)

        Return strDescription

    End Function

    ''' <summary>
    ''' Only the three listed "above" cases count as not exposed. Empty or unrecognised text is
    ''' treated as exposed.
    ''' </summary>
    Private Function RDIsRoofExposed(ByVal strRoofConstruction As String) As Boolean

        ' Under Option Compare Text these comparisons ignore case, so "another dwelling above" in
        ' any casing also counts as not exposed. And evaluates all three comparisons.
        Return (strRoofConstruction <> "Below Partially Heated Space") And
               (strRoofConstruction <> "Another Dwelling Above") And
               (strRoofConstruction <> "Same Dwelling Above")

    End Function

    ''' <summary>
    ''' Only the four listed types return True. Empty or any other text returns False.
    ''' </summary>
    Private Function RDIsGroundFloorExposed(ByVal strGroundFloorType As String) As Boolean

        ' "Above Partially Heated Space" counts as exposed here, although GetFloorDescription
        ' gives it the other-premises-below text. The caller tests this together with the
        ' extension age band before adding a floor area.
        Return (strGroundFloorType = "Ground Floor") Or
               (strGroundFloorType = "Above Partially Heated Space") Or
               (strGroundFloorType = "Above Unheated Space") Or
               (strGroundFloorType = "Fully Exposed")

    End Function

    ''' <summary>
    ''' Converts the stored 1-based element positions to 0-based ones.
    ''' </summary>
    Private Sub RDAdjustIndexes()

        ' The guard stops a second call from shifting every index down again. Positions of 0 or
        ' less are left alone. For example, a stored wall position of 3 becomes 2, and 0 stays 0.
        If fIndexesAdjusted = False Then

            ' Set first, so the conversion is marked as done before any index changes.
            fIndexesAdjusted = True

            ' RDCalculateEnergyBanding calls this method and then indexes Envelopes with these
            ' positions, so each one must be 0-based by the time this method returns. Every
            ' position is shifted on its own, so the order of these blocks does not matter.
            If intWall1Index > 0 Then
                intWall1Index -= 1
            End If
            If intWall1ExtensionIndex > 0 Then
                intWall1ExtensionIndex -= 1
            End If
            If intWall1Extension2Index > 0 Then
                intWall1Extension2Index -= 1
            End If
            If intWall1Extension3Index > 0 Then
                intWall1Extension3Index -= 1
            End If
            If intWall1Extension4Index > 0 Then
                intWall1Extension4Index -= 1
            End If
            ' The alternative-wall and corridor positions follow the same rule as the main and
            ' extension walls above.
            If intWall1AltIndex > 0 Then
                intWall1AltIndex -= 1
            End If
            If intWall1ExtensionAltIndex > 0 Then
                intWall1ExtensionAltIndex -= 1
            End If
            If intWall1Extension2AltIndex > 0 Then
                intWall1Extension2AltIndex -= 1
            End If
            If intWall1Extension3AltIndex > 0 Then
                intWall1Extension3AltIndex -= 1
            End If
            If intWall1Extension4AltIndex > 0 Then
                intWall1Extension4AltIndex -= 1
            End If
            If intCorridorWallIndex > 0 Then
                intCorridorWallIndex -= 1
            End If
            ' Ground floor positions get no flag, unlike the exposed floor positions. A ground
            ' floor stored at position 1 and an absent one therefore both read 0 afterwards.
            If intGroundFloorIndex > 0 Then
                intGroundFloorIndex -= 1
            End If
            ' After the shift, a floor at position 1 and a missing floor both read 0. The flag is
            ' the only way to tell them apart. For example, 1 becomes 0 with fExposedFloorMain
            ' True, while 0 stays 0 with the flag unchanged.
            If intExposedFloorIndex > 0 Then
                intExposedFloorIndex -= 1
                fExposedFloorMain = True
            End If
            If intGroundFloorExtensionIndex > 0 Then
                intGroundFloorExtensionIndex -= 1
            End If
            If intExposedFloorExtensionIndex > 0 Then
                intExposedFloorExtensionIndex -= 1
                ' Same rule as for the main exposed floor. The caller adds this floor's area to
                ' the floor total only when this flag is True.
                fExposedFloorExtension1 = True
            End If
            If intGroundFloorExtension2Index > 0 Then
                intGroundFloorExtension2Index -= 1
            End If
            If intExposedFloorExtension2Index > 0 Then
                intExposedFloorExtension2Index -= 1
                ' This method only sets these flags and never clears them. Whatever value a flag
                ' held before the call stays in place when its position is 0 or less.
                fExposedFloorExtension2 = True
            End If
            If intGroundFloorExtension3Index > 0 Then
                intGroundFloorExtension3Index -= 1
            End If
            If intExposedFloorExtension3Index > 0 Then
                intExposedFloorExtension3Index -= 1
                ' Same pairing of shift and flag as for the first and second extensions.
                fExposedFloorExtension3 = True
            End If
            If intGroundFloorExtension4Index > 0 Then
                intGroundFloorExtension4Index -= 1
            End If
            If intExposedFloorExtension4Index > 0 Then
                intExposedFloorExtension4Index -= 1
                ' After the last shift, fIndexesAdjusted stays True, so any later call leaves
                ' every position and flag as it is now.
                fExposedFloorExtension4 = True
            End If

        End If

    End Sub

#End Region

End Class
