' Works out a roof U-value for an RdSAP 2009 calculation from the roof construction, insulation
' type and thickness, age band, region, whether there are rooms in the roof, and an
' extra-insulation flag. RDCalculateRoofUValue works in two passes. A first ElseIf chain sorts the
' inputs into at most one case flag, and a second chain turns that flag into a number. The number
' comes from a thickness table for known joist insulation and from an age-band table otherwise.
' Option Compare Text makes every =, <> and Select Case string test here ignore case, so "100MM"
' or "scotland" match the same rows as "100mm" and "Scotland".
Option Compare Text

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

    ''' <summary>
    ''' Calculate the u value of a pitched roof.
    ''' It has alot of If statements because it wasn't understood on first writing
    ''' </summary>
    ''' <param name="fRoomsInRoof"></param>
    ''' <param name="strCalculationType"></param>
    ''' <param name="strRoofConstruction"></param>
    ''' <param name="strRoofInsulationType"></param>
    ''' <param name="strRoofInsulationThickness"></param>
    ''' <param name="strAgeBand"></param>
    ''' <param name="strRegion"></param>
    ''' <param name="fExtraInsulation"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RDCalculateRoofUValue(ByVal fRoomsInRoof As Boolean, ByVal strCalculationType As String _
                                        , ByVal strRoofConstruction As String, ByVal strRoofInsulationType As String _
                                        , ByVal strRoofInsulationThickness As String _
                                        , ByVal strAgeBand As String _
                                        , ByVal strRegion As String, ByVal fExtraInsulation As Boolean) As Double

        ' Case flags, one per roof situation. Each branch of the first chain sets at most one of
        ' them, and the second chain tests them in its own fixed order, so the flag that is set
        ' decides which table gives the result.
        Dim fPitchedSlateorTiles_NoRoomsinRoof_None As Boolean = False
        Dim fPitchedThatched_NoRoomsinRoof_None As Boolean = False
        Dim fFlat_None As Boolean = False
        Dim fPitchedThatched_RoomsinRoof_None As Boolean = False

        Dim fPitchedSlateorTiles_NoRoomsinRoof_BJ As Boolean = False
        Dim fPitchedThatched_NoRoomsinRoof_BJ As Boolean = False
        Dim fPitchedSlateorTiles_NoRoomsinRoof_BuiltIn As Boolean = False
        Dim fPitchedSlateorTiles_NoRoomsinRoof_Bet_Rafters As Boolean = False
        Dim fFlatWithIns As Boolean = False
        Dim fPitchedSlateorTiles_RoomsinRoof_WithIns_Mid As Boolean = False
        Dim fPitchedThatched_NoRoomsinRoof_Bet_Rafters As Boolean = False
        Dim fPitchedThatched_RoomsinRoof_WithIns_Mid As Boolean = False
        Dim fExtraInsulationpost2003 As Boolean = False
        ' These two locals are only Select Case subjects; the thatched joist table reads its
        ' thickness through WallInsulationThickness even though it is a roof thickness.
        Dim RoofInsulationThickness As String
        Dim WallInsulationThickness As String
        ' Stays 0 in three cases: the construction has something above it, no case flag gets set,
        ' or the chosen table has no row for the given thickness or age band. The caller receives
        ' that 0 unchanged.
        Dim UValue As Double = 0.0
        Dim UValuewall As Double = 0.0
        ' U value for pitched with between joist insulation
        'ceiling and midlayer should be the same.
        If (strRoofConstruction = "Pitched (Slates or Tiles)" And strRoofInsulationType = "None") Then
            fPitchedSlateorTiles_NoRoomsinRoof_None = True
        ElseIf (Not fRoomsInRoof And strRoofConstruction = "Pitched (Thatched)" And strRoofInsulationType = "None") Then
            fPitchedThatched_NoRoomsinRoof_None = True
        ElseIf (Not fRoomsInRoof And strRoofConstruction = "Flat" And strRoofInsulationType = "None") Then
            fFlat_None = True

        ElseIf (fRoomsInRoof And strRoofConstruction = "Pitched (Thatched)" And strRoofInsulationType = "None") Then
            fPitchedThatched_RoomsinRoof_None = True
        ElseIf (fRoomsInRoof And strRoofConstruction = "Pitched (Slates or Tiles)" And (strRoofInsulationType = "Flat Ceiling Only" Or strRoofInsulationType = "All Elements") _
                                    And strRoofInsulationThickness <> DistributionLossSource_Unknown) Then
            ' Only the "Ceiling" calculation type uses the between-joists thickness table, except
            ' for All Elements with thickness s_NA. Any other calculation type uses the age-band
            ' table. Example: rooms in roof, Flat Ceiling Only, "150mm" and "Ceiling" give 0.29,
            ' while the same inputs with another calculation type give the band value. An unknown
            ' thickness skips this branch and reaches the rooms-in-roof unknown branch further
            ' down.
            If strCalculationType = "Ceiling" Then
                If strRoofInsulationType = "All Elements" And strRoofInsulationThickness = s_NA Then
                    fPitchedSlateorTiles_RoomsinRoof_WithIns_Mid = True
                Else

                    fPitchedSlateorTiles_NoRoomsinRoof_BJ = True
                End If
            Else
                fPitchedSlateorTiles_RoomsinRoof_WithIns_Mid = True
            End If
        ElseIf (Not fRoomsInRoof And strRoofConstruction = "Pitched (Slates or Tiles)" And strRoofInsulationType = "Between Joists" And strRoofInsulationThickness <> DistributionLossSource_Unknown) Then
            fPitchedSlateorTiles_NoRoomsinRoof_BJ = True
        ElseIf (fRoomsInRoof And strRoofConstruction = "Pitched (Thatched)" And (strRoofInsulationType = "Flat Ceiling Only" Or strRoofInsulationType = "All Elements") _
                        And strRoofInsulationThickness <> DistributionLossSource_Unknown) Then
            ' Same split as the slate rooms-in-roof branch, but the ceiling uses the thatched
            ' joist table, whose values are lower row for row.
            If strCalculationType = "Ceiling" Then
                If strRoofInsulationType = "All Elements" And strRoofInsulationThickness = s_NA Then
                    ' If slope insulation and lofts insulation thickness are an undefined value, behave exactly like insulation type unknown
                    fPitchedThatched_RoomsinRoof_WithIns_Mid = True
                Else
                    fPitchedThatched_NoRoomsinRoof_BJ = True
                End If
            Else
                fPitchedThatched_RoomsinRoof_WithIns_Mid = True
            End If
        ElseIf (Not fRoomsInRoof And strRoofConstruction = "Pitched (Thatched)" And strRoofInsulationType = "Between Joists" And strRoofInsulationThickness <> DistributionLossSource_Unknown) Then
            fPitchedThatched_NoRoomsinRoof_BJ = True
        ElseIf (Not fRoomsInRoof And strRoofConstruction = "Pitched (Slates or Tiles)" And strRoofInsulationType = "Between Joists" And strRoofInsulationThickness = DistributionLossSource_Unknown) Then
            'T146
            fPitchedSlateorTiles_NoRoomsinRoof_BuiltIn = True
        ElseIf (Not fRoomsInRoof And strRoofConstruction = "Pitched (Slates or Tiles)" And strRoofInsulationType = DistributionLossSource_Unknown) Then
            'T145
            fPitchedSlateorTiles_NoRoomsinRoof_BuiltIn = True
        ElseIf (Not fRoomsInRoof And strRoofConstruction = "Pitched (Slates or Tiles)" And strRoofInsulationType = "Between Rafters") Then
            'T146
            fPitchedSlateorTiles_NoRoomsinRoof_Bet_Rafters = True
        ElseIf (Not fRoomsInRoof And strRoofConstruction = "Flat" And strRoofInsulationType <> "None") Then
            ' Any flat roof insulation type other than None lands here, unknown included; the
            ' thickness only counts through the extra-insulation rows.
            fFlatWithIns = True
        ElseIf (fRoomsInRoof And strRoofConstruction = "Pitched (Slates or Tiles)" And (strRoofInsulationType = DistributionLossSource_Unknown Or strRoofInsulationThickness = DistributionLossSource_Unknown)) Then
            ' R50%: need to set a flag so that code below is achieved
            fPitchedSlateorTiles_RoomsinRoof_WithIns_Mid = True
        ElseIf (Not fRoomsInRoof And strRoofConstruction = "Pitched (Thatched)" And strRoofInsulationType = "Between Joists" And strRoofInsulationThickness = DistributionLossSource_Unknown) Then
            ' For thatch without rooms in the roof, unknown joist thickness, unknown type and
            ' Between Rafters all set this same flag, so they share one age-band table.
            fPitchedThatched_NoRoomsinRoof_Bet_Rafters = True
        ElseIf (Not fRoomsInRoof And strRoofConstruction = "Pitched (Thatched)" And strRoofInsulationType = DistributionLossSource_Unknown) Then
            fPitchedThatched_NoRoomsinRoof_Bet_Rafters = True
        ElseIf (Not fRoomsInRoof And strRoofConstruction = "Pitched (Thatched)" And strRoofInsulationType = "Between Rafters") Then
            fPitchedThatched_NoRoomsinRoof_Bet_Rafters = True
        ElseIf (fRoomsInRoof And strRoofConstruction = "Pitched (Thatched)" And (strRoofInsulationType = DistributionLossSource_Unknown Or strRoofInsulationThickness = DistributionLossSource_Unknown)) Then
            'T170 Thatched rooms in roof with unknown insultaion is the same as all elements
            fPitchedThatched_RoomsinRoof_WithIns_Mid = True
        End If
        fExtraInsulationpost2003 = fExtraInsulation
        ' These constructions are tested first, so they give 0 even when a case flag was set
        ' earlier. A combination the first chain did not match, such as rooms in the roof with
        ' known-thickness Between Joists slates, also ends with 0.
        If (strRoofConstruction = "Below Partially Heated Space" Or strRoofConstruction = "Another Dwelling Above" Or strRoofConstruction = "Same Dwelling Above") Then
            UValue = 0
        ElseIf (fPitchedSlateorTiles_NoRoomsinRoof_None = True) Then
            UValue = 2.3
        ElseIf (fPitchedThatched_NoRoomsinRoof_None = True) Then
            UValue = 0.35
        ElseIf (fFlat_None = True) Then
            UValue = 2.3
        ElseIf (fPitchedThatched_RoomsinRoof_None = True) Then
            ' IIf evaluates both values and returns Object, hence the CDbl. "Ceiling" gets 0.35
            ' and any other calculation type gets 0.25.
            UValue = CDbl(IIf(strCalculationType = "Ceiling", 0.35, 0.25))
        ElseIf (fPitchedSlateorTiles_NoRoomsinRoof_BJ = True) Then
            RoofInsulationThickness = strRoofInsulationThickness
            ' The thickness text must match a row exactly apart from case; a value such as "270mm"
            ' or "0mm" matches nothing and leaves 0. Example: "100mm" gives 0.4.
            Select Case RoofInsulationThickness
                Case "12mm" : UValue = 1.5
                Case "25mm" : UValue = 1
                Case "50mm" : UValue = 0.68
                Case "75mm" : UValue = 0.5
                Case "100mm" : UValue = 0.4
                Case "150mm" : UValue = 0.29
                Case "200mm" : UValue = 0.2
                ' The 250mm row uses REFERENCE_ROOF_UVALUE, so changing that constant also changes
                ' this row.
                Case "250mm" : UValue = REFERENCE_ROOF_UVALUE
                Case "300mm" : UValue = 0.13
            End Select
        ElseIf (fPitchedThatched_NoRoomsinRoof_BJ = True) Then
            WallInsulationThickness = strRoofInsulationThickness
            ' Thatched joist table, reached for thatch without rooms in the roof and for a
            ' thatched rooms-in-roof ceiling. The 25mm and 150mm rows reuse TARGET_WALL_UVALUE and
            ' REFERENCE_ROOF_UVALUE, so those constants drive these rows too.
            Select Case WallInsulationThickness
                Case "12mm" : UValue = 0.32
                Case "25mm" : UValue = TARGET_WALL_UVALUE
                Case "50mm" : UValue = 0.25
                Case "75mm" : UValue = 0.22
                Case "100mm" : UValue = 0.2
                Case "150mm" : UValue = REFERENCE_ROOF_UVALUE
                Case "200mm" : UValue = 0.13
                Case "250mm" : UValue = 0.11
                Case "300mm" : UValue = 0.1
            End Select
        ElseIf (fPitchedSlateorTiles_NoRoomsinRoof_BuiltIn = True) Then
            ' Bands accepted by the Contains test against "ABCD" share the highest value. Bands E
            ' to K each have their own row, and any other band text leaves 0.
            If Contains("ABCD", strAgeBand) Then
                UValue = 2.3
            ElseIf (strAgeBand = "E") Then
                UValue = 1.5
            ElseIf (strAgeBand = "F") Then
                UValue = 0.68
            ElseIf (strAgeBand = "G") Then
                UValue = 0.4
            ElseIf (strAgeBand = "H") Then
                UValue = 0.29
            ElseIf (strAgeBand = "I") Then
                UValue = 0.26
            ElseIf (strAgeBand = "J") Then
                UValue = REFERENCE_ROOF_UVALUE
            ElseIf (strAgeBand = "K") Then
                UValue = REFERENCE_ROOF_UVALUE
            End If
        ElseIf fPitchedSlateorTiles_NoRoomsinRoof_Bet_Rafters = True Then
            If Contains("ABCD", strAgeBand) Then
                If fExtraInsulation = True And strRoofInsulationThickness = "150mm" Then
                    UValue = TARGET_WALL_UVALUE
                ElseIf fExtraInsulation = True And strRoofInsulationThickness = "100mm" Then
                    UValue = 0.4
                ElseIf fExtraInsulation = True And strRoofInsulationThickness = "50mm" Then
                    UValue = 0.68
                Else
                    UValue = 2.3
                End If
            ElseIf strAgeBand = "E" Then
                If fExtraInsulation = True And strRoofInsulationThickness = "150mm" Then
                    UValue = TARGET_WALL_UVALUE
                ElseIf fExtraInsulation = True And strRoofInsulationThickness = "100mm" Then
                    UValue = 0.4
                ElseIf fExtraInsulation = True And strRoofInsulationThickness = "50mm" Then
                    UValue = 0.68
                Else
                    UValue = 1.5
                End If
            ElseIf strAgeBand = "F" Then
                If fExtraInsulation = True And strRoofInsulationThickness = "150mm" Then
                    UValue = TARGET_WALL_UVALUE
                ElseIf fExtraInsulation = True And strRoofInsulationThickness = "100mm" Then
                    UValue = 0.4
                Else
                    UValue = 0.68
                End If
            ElseIf strAgeBand = "G" Then
                If fExtraInsulation = True And strRoofInsulationThickness = "150mm" Then
                    UValue = TARGET_WALL_UVALUE
                Else
                    UValue = 0.4
                End If
            ElseIf strAgeBand = "H" Then
                If fExtraInsulation = True And strRoofInsulationThickness = "150mm" Then
                    UValue = TARGET_WALL_UVALUE
                Else
                    UValue = 0.35
                End If
            ElseIf strAgeBand = "I" Then
                UValue = 0.35
            ElseIf strAgeBand = "J" Then
                UValue = 0.2
            ElseIf strAgeBand = "K" Then
                UValue = 0.2
            End If
        ElseIf fFlatWithIns = True Then
            ' Same extra-insulation rules as the rafters table; from band J on it differs: J gives
            ' 0.25 and K depends on strRegion.
            If Contains("ABCD", strAgeBand) Then
                If fExtraInsulation = True And strRoofInsulationThickness = "150mm" Then
                    UValue = TARGET_WALL_UVALUE
                ElseIf fExtraInsulation = True And strRoofInsulationThickness = "100mm" Then
                    UValue = 0.4
                ElseIf fExtraInsulation = True And strRoofInsulationThickness = "50mm" Then
                    UValue = 0.68
                Else
                    UValue = 2.3
                End If
            ElseIf strAgeBand = "E" Then
                If fExtraInsulation = True And strRoofInsulationThickness = "150mm" Then
                    UValue = TARGET_WALL_UVALUE
                ElseIf fExtraInsulation = True And strRoofInsulationThickness = "100mm" Then
                    UValue = 0.4
                ElseIf fExtraInsulation = True And strRoofInsulationThickness = "50mm" Then
                    UValue = 0.68
                Else
                    UValue = 1.5
                End If
            ElseIf strAgeBand = "F" Then
                If fExtraInsulation = True And strRoofInsulationThickness = "150mm" Then
                    UValue = TARGET_WALL_UVALUE
                ElseIf fExtraInsulation = True And strRoofInsulationThickness = "100mm" Then
                    UValue = 0.4
                Else
                    UValue = 0.68
                End If
            ElseIf strAgeBand = "G" Then
                If fExtraInsulation = True And strRoofInsulationThickness = "150mm" Then
                    UValue = TARGET_WALL_UVALUE
                Else
                    UValue = 0.4
                End If
            ElseIf strAgeBand = "H" Then
                If fExtraInsulation = True And strRoofInsulationThickness = "150mm" Then
                    UValue = TARGET_WALL_UVALUE
                Else
                    UValue = 0.35
                End If
            ElseIf strAgeBand = "I" Then
                UValue = 0.35
            ElseIf strAgeBand = "J" Then
                UValue = 0.25
            ElseIf strAgeBand = "K" Then
                ' Region text is compared ignoring case, so "Scotland" in any casing gets the
                ' lower 0.2 and every other region text gets 0.25.
                If strRegion = "Scotland" Then
                    UValue = 0.2
                Else
                    UValue = 0.25
                End If
            End If
        ElseIf fPitchedSlateorTiles_RoomsinRoof_WithIns_Mid = True Then
            ' Matches the flat table up to band E, then differs: F gives 0.8, G 0.5 and J
            ' TARGET_WALL_UVALUE. Example: rooms in roof, All Elements, "150mm", a calculation
            ' type other than "Ceiling", band F and no extra insulation give 0.8; with extra
            ' insulation the same inputs give TARGET_WALL_UVALUE.
            If Contains("ABCD", strAgeBand) Then
                If fExtraInsulation = True And strRoofInsulationThickness = "150mm" Then
                    UValue = TARGET_WALL_UVALUE
                ElseIf fExtraInsulation = True And strRoofInsulationThickness = "100mm" Then
                    UValue = 0.4
                ElseIf fExtraInsulation = True And strRoofInsulationThickness = "50mm" Then
                    UValue = 0.68
                Else
                    UValue = 2.3
                End If
            ElseIf strAgeBand = "E" Then
                If fExtraInsulation = True And strRoofInsulationThickness = "150mm" Then
                    UValue = TARGET_WALL_UVALUE
                ElseIf fExtraInsulation = True And strRoofInsulationThickness = "100mm" Then
                    UValue = 0.4
                ElseIf fExtraInsulation = True And strRoofInsulationThickness = "50mm" Then
                    UValue = 0.68
                Else
                    UValue = 1.5
                End If
            ElseIf strAgeBand = "F" Then
                If fExtraInsulation = True And strRoofInsulationThickness = "150mm" Then
                    UValue = TARGET_WALL_UVALUE
                ElseIf fExtraInsulation = True And strRoofInsulationThickness = "100mm" Then
                    UValue = 0.4
                Else
                    UValue = 0.8
                End If
            ElseIf strAgeBand = "G" Then
                If fExtraInsulation = True And strRoofInsulationThickness = "150mm" Then
                    UValue = TARGET_WALL_UVALUE
                Else
                    UValue = 0.5
                End If
            ElseIf strAgeBand = "H" Then
                If fExtraInsulation = True And strRoofInsulationThickness = "150mm" Then
                    UValue = TARGET_WALL_UVALUE
                Else
                    UValue = 0.35
                End If
            ElseIf strAgeBand = "I" Then
                UValue = 0.35
            ElseIf strAgeBand = "J" Then
                UValue = TARGET_WALL_UVALUE
            ElseIf strAgeBand = "K" Then
                If strRegion = "Scotland" Then
                    UValue = 0.2
                Else
                    UValue = 0.25
                End If
            End If
        ElseIf fPitchedThatched_NoRoomsinRoof_Bet_Rafters = True Then
            If Contains("ABCD", strAgeBand) Then
                UValue = 0.35
            ElseIf (strAgeBand = "E") Then
                UValue = 0.35
            ElseIf strAgeBand = "F" Then
                UValue = 0.35
            ElseIf strAgeBand = "G" Then
                UValue = 0.35
            ElseIf strAgeBand = "H" Then
                UValue = 0.35
            ElseIf strAgeBand = "I" Then
                UValue = 0.35
            ElseIf strAgeBand = "J" Then
                UValue = TARGET_WALL_UVALUE
            ElseIf strAgeBand = "K" Then
                If strRegion = "Scotland" Then
                    UValue = 0.2
                Else
                    UValue = 0.25
                End If
            End If
        ElseIf fPitchedThatched_RoomsinRoof_WithIns_Mid = True Then
            ' Thatched rooms in the roof likewise ignore thickness and extra insulation. Every
            ' listed band gives 0.25, except K in Scotland, which gives 0.2.
            If Contains("ABCD", strAgeBand) Then
                UValue = 0.25
            ElseIf (strAgeBand = "E") Then
                UValue = 0.25

            ElseIf strAgeBand = "F" Then
                UValue = 0.25

            ElseIf strAgeBand = "G" Then
                UValue = 0.25

            ElseIf strAgeBand = "H" Then
                UValue = 0.25

            ElseIf strAgeBand = "I" Then
                UValue = 0.25

            ElseIf strAgeBand = "J" Then
                UValue = 0.25
            ElseIf strAgeBand = "K" Then
                If strRegion = "Scotland" Then
                    UValue = 0.2
                Else
                    UValue = 0.25
                End If
            End If
        End If

        ' Returns the value chosen above, or the initial 0 when no construction, flag, thickness
        ' row or band row matched.
        Return UValue
    End Function


End Class
