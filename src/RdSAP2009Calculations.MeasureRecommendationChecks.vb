' Decides, from dwelling survey fields, whether each improvement measure should be recommended or
' counts as already installed. It also keeps saved copies of the enhanced calculation state so
' that a trial can be undone. Option Compare Text makes every = and <> string test in this file
' case-insensitive, so "As built" and "As Built" match alike. Each IsMeasureRecommended_ and
' IsMeasureAlreadyInstalled_ pair tests opposite sides of the same limits: for example, a known
' roof U-value of 0.35 is recommended, while 0.34 counts as installed. Some heating checks read a
' heating-systems or boiler table through sqlOpenConnection, sqlFindField and sqlCloseConnection.
' SaveData must run before the enhanced values change, so that RestoreData has something to put
' back.
Option Compare Text
Imports NLog

Partial Public Class RdSAP2009Calculations : Inherits SAP2009Outputs

#Region "Calculation Data/Results Storage"
    ''' <summary>
    ''' Sets the three enhanced data records and the three result sets to Nothing before a fresh
    ''' run. The last two result arguments are optional, and when one is omitted there is no caller
    ''' variable to clear.
    ''' </summary>
    Private Sub InitData(ByRef Energy_Enhanced As SAP2009Calculations.SAP2009Data, ByRef Energy_Enhanced2 As SAP2009Calculations.SAP2009Data, ByRef Energy_EnhancedGD As SAP2009Calculations.SAP2009Data, ByRef Calculations_Enhanced As SAP2009Calculations.SAP2009XMLresults, Optional ByRef Calculations_Enhanced2 As SAP2009Calculations.SAP2009XMLresults = Nothing, Optional ByRef Calculations_EnhancedGD As SAP2009Calculations.SAP2009XMLresults = Nothing)
        Energy_Enhanced = Nothing
        Energy_Enhanced2 = Nothing
        Energy_EnhancedGD = Nothing
        Calculations_Enhanced = Nothing
        Calculations_Enhanced2 = Nothing
        Calculations_EnhancedGD = Nothing
    End Sub
    ''' <summary>
    ''' Copies the current enhanced state into the Save variables so RestoreData can return to it
    ''' after a measure has been tried. Call it before the enhanced values are changed. Arguments
    ''' come as Save/Enhanced pairs for the main set, the second set and the optional GD set.
    ''' </summary>
    Private Sub SaveData(ByRef RE_Save As SAP2009Calculations.RdSAP2009Data, ByRef RE_Enhanced As SAP2009Calculations.RdSAP2009Data, ByRef Energy_Save As SAP2009Calculations.SAP2009Data, ByRef Energy_Enhanced As SAP2009Calculations.SAP2009Data, ByRef Calculations_Save As SAP2009Calculations.SAP2009XMLresults, ByRef Calculations_Enhanced As SAP2009Calculations.SAP2009XMLresults, ByRef RE_Save2 As SAP2009Calculations.RdSAP2009Data, ByRef RE_Enhanced2 As SAP2009Calculations.RdSAP2009Data, ByRef Energy_Save2 As SAP2009Calculations.SAP2009Data, ByRef Energy_Enhanced2 As SAP2009Calculations.SAP2009Data, ByRef Calculations_Save2 As SAP2009Calculations.SAP2009XMLresults, ByRef Calculations_Enhanced2 As SAP2009Calculations.SAP2009XMLresults, Optional ByRef RE_SaveGD As SAP2009Calculations.RdSAP2009Data = Nothing, Optional ByRef RE_EnhancedGD As SAP2009Calculations.RdSAP2009Data = Nothing, Optional ByRef Calculations_SaveGD As SAP2009Calculations.SAP2009XMLresults = Nothing, Optional ByRef Calculations_EnhancedGD As SAP2009Calculations.SAP2009XMLresults = Nothing)
        RE_Save = RE_Enhanced
        Energy_Save = Energy_Enhanced
        Calculations_Save = Calculations_Enhanced
        RE_Save2 = RE_Enhanced2
        Energy_Save2 = Energy_Enhanced2
        Calculations_Save2 = Calculations_Enhanced2
        ' The GD set keeps only its RdSAP data and result set. No GD energy record is a parameter
        ' here or in RestoreData, so that record is neither saved nor restored.
        RE_SaveGD = RE_EnhancedGD
        Calculations_SaveGD = Calculations_EnhancedGD
    End Sub
    ''' <summary>
    ''' Mirrors SaveData: it assigns each Save variable back to its Enhanced partner, using the same
    ''' pairs, and the GD pair is again optional.
    ''' </summary>
    Private Sub RestoreData(ByRef RE_Save As SAP2009Calculations.RdSAP2009Data, ByRef RE_Enhanced As SAP2009Calculations.RdSAP2009Data, ByRef Energy_Save As SAP2009Calculations.SAP2009Data, ByRef Energy_Enhanced As SAP2009Calculations.SAP2009Data, ByRef Calculations_Save As SAP2009Calculations.SAP2009XMLresults, ByRef Calculations_Enhanced As SAP2009Calculations.SAP2009XMLresults, ByRef RE_Save2 As SAP2009Calculations.RdSAP2009Data, ByRef RE_Enhanced2 As SAP2009Calculations.RdSAP2009Data, ByRef Energy_Save2 As SAP2009Calculations.SAP2009Data, ByRef Energy_Enhanced2 As SAP2009Calculations.SAP2009Data, ByRef Calculations_Save2 As SAP2009Calculations.SAP2009XMLresults, ByRef Calculations_Enhanced2 As SAP2009Calculations.SAP2009XMLresults, Optional ByRef RE_SaveGD As SAP2009Calculations.RdSAP2009Data = Nothing, Optional ByRef RE_EnhancedGD As SAP2009Calculations.RdSAP2009Data = Nothing, Optional ByRef Calculations_SaveGD As SAP2009Calculations.SAP2009XMLresults = Nothing, Optional ByRef Calculations_EnhancedGD As SAP2009Calculations.SAP2009XMLresults = Nothing)
        RE_Enhanced = RE_Save
        Energy_Enhanced = Energy_Save
        Calculations_Enhanced = Calculations_Save
        RE_Enhanced2 = RE_Save2
        Energy_Enhanced2 = Energy_Save2
        Calculations_Enhanced2 = Calculations_Save2
        RE_EnhancedGD = RE_SaveGD
        Calculations_EnhancedGD = Calculations_SaveGD
    End Sub
    ''' <summary>
    ''' Puts back only the GD data and results and leaves the main and second sets untouched. Use it
    ''' when only the GD trial must be undone.
    ''' </summary>
    Private Sub RestoreDataGD(ByRef RE_SaveGD As SAP2009Calculations.RdSAP2009Data, ByRef RE_EnhancedGD As SAP2009Calculations.RdSAP2009Data, ByRef Calculations_SaveGD As SAP2009Calculations.SAP2009XMLresults, ByRef Calculations_EnhancedGD As SAP2009Calculations.SAP2009XMLresults)
        RE_EnhancedGD = RE_SaveGD
        Calculations_EnhancedGD = Calculations_SaveGD
    End Sub
#End Region

#Region "Calculate Funcs"

#Region "Overview"
    ''' <summary>
    ''' Builds the bracketed list of building parts that a measure applies to, in a fixed order:
    ''' main property, extensions 1 to 4, then the alternative-wall entries. Optional flags default
    ''' to False. Example: with main and extension 2 set, the text is "Main Property, Extension (2),
    ''' ", which is trimmed and wrapped to "(Main Property, Extension (2))". With no flag set, the
    ''' result stays Nothing.
    ''' </summary>
    Private Function FormatAffects(ByVal fMainProperty As Boolean, ByVal fExtension As Boolean, ByVal fExtension2 As Boolean, ByVal fExtension3 As Boolean, ByVal fExtension4 As Boolean, Optional ByVal fMainAlternate As Boolean = Nothing, Optional ByVal fExtensionAlternate As Boolean = Nothing, Optional ByVal fExtension2Alternate As Boolean = Nothing, Optional ByVal fExtension3Alternate As Boolean = Nothing, Optional ByVal fExtension4Alternate As Boolean = Nothing) As String
        Dim ReturnValue As String = Nothing
        If fMainProperty = True Then ReturnValue &= "Main Property, "
        If fExtension = True Then ReturnValue &= "Extension (1), "
        If fExtension2 = True Then ReturnValue &= "Extension (2), "
        If fExtension3 = True Then ReturnValue &= "Extension (3), "
        If fExtension4 = True Then ReturnValue &= "Extension (4), "
        If fMainAlternate = True Then ReturnValue &= "Main Property (Alternative Wall), "
        If fExtensionAlternate = True Then ReturnValue &= "Extension 1 (Alternative Wall), "
        If fExtension2Alternate = True Then ReturnValue &= "Extension 2 (Alternative Wall), "
        If fExtension3Alternate = True Then ReturnValue &= "Extension 3 (Alternative Wall), "
        ' This last entry has no trailing separator, which is why the trim below first checks the
        ' final two characters.
        If fExtension4Alternate = True Then ReturnValue &= "Extension 4 (Alternative Wall)"
        ' Comparing a string against Nothing treats Nothing as empty, so the trim and the brackets
        ' are skipped only when no part was added.
        If ReturnValue <> Nothing Then
            If Right(ReturnValue, 2) = ", " Then ReturnValue = Left(ReturnValue, Len(ReturnValue) - 2)
            ReturnValue = "(" & ReturnValue & ")"
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Looks for "Pitched" within the construction text, so any pitched variant, slates or
    ''' thatched, counts.
    ''' </summary>
    Public Function IsRoofPitched(ByVal strRoofConstruction As String) As Boolean
        IsRoofPitched = Contains(strRoofConstruction, "Pitched")
    End Function
    Public Function IsRoofSlates(ByVal strRoofConstruction As String) As Boolean
        ' An exact (case-insensitive) match, unlike IsRoofPitched, so only the slates-or-tiles
        ' variant qualifies.
        IsRoofSlates = strRoofConstruction = "Pitched (Slates or Tiles)"
    End Function
    Public Function IsRoofThatched(ByVal strRoofConstruction As String) As Boolean
        IsRoofThatched = strRoofConstruction = "Pitched (Thatched)"
    End Function
    ''' <summary>
    ''' Loft insulation test, which needs a slates-or-tiles roof with access. It recommends when
    ''' there is no insulation, when between-joist insulation of unknown U-value is in the list from
    ''' None to 150mm, or when a known U-value is 0.35 or more. Any other input, such as no access
    ''' or a flat roof, returns False, which is the value of a Boolean set to Nothing.
    ''' </summary>
    Private Function IsMeasureRecommended_A(ByVal strRoofConstruction As String, ByVal fRoofAccess As Boolean, ByVal strRoofInsulationType As String, ByVal fRoofUValueKnown As Boolean, ByVal strRoofInsulationThickness As String, ByVal dblRoofUValue As Double) As Boolean
        Dim ReturnValue As Boolean = Nothing
        If IsRoofSlates(strRoofConstruction) And fRoofAccess = True Then
            If strRoofInsulationType = "None" Then
                ReturnValue = True
            ElseIf strRoofInsulationType = "Between Joists" And fRoofUValueKnown = False And Contains("None,12mm,25mm,50mm,75mm,100mm,150mm", strRoofInsulationThickness) Then
                ReturnValue = True
            ElseIf strRoofInsulationType = "Between Joists" And fRoofUValueKnown = True And dblRoofUValue >= 0.35 Then
                ReturnValue = True
            End If
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Uses the same loft rules as IsMeasureRecommended_A but drops the roof-access requirement. It
    ''' also accepts an insulation type equal to DistributionLossSource_Unknown when
    ''' strUnknownInsulated says "Not Insulated".
    ''' </summary>
    Private Function IsMeasureRecommended_A_RHI(ByVal strRoofConstruction As String, ByVal strRoofInsulationType As String, ByVal fRoofUValueKnown As Boolean, ByVal strRoofInsulationThickness As String, ByVal dblRoofUValue As Double, ByVal strUnknownInsulated As String) As Boolean
        Dim ReturnValue As Boolean = Nothing
        If IsRoofSlates(strRoofConstruction) Then
            If strRoofInsulationType = "None" Then
                ReturnValue = True
            ElseIf strRoofInsulationType = DistributionLossSource_Unknown And strUnknownInsulated = "Not Insulated" Then
                ReturnValue = True
            ElseIf strRoofInsulationType = "Between Joists" And fRoofUValueKnown = False And Contains("None,12mm,25mm,50mm,75mm,100mm,150mm", strRoofInsulationThickness) Then
                ReturnValue = True
            ElseIf strRoofInsulationType = "Between Joists" And fRoofUValueKnown = True And dblRoofUValue >= 0.35 Then
                ReturnValue = True
            End If
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Flat-roof test, applied only to a "Flat" roof already recorded with flat roof insulation; an
    ''' uninsulated flat roof returns False. With the U-value unknown, 50mm qualifies outright.
    ''' Example: a known 0.45 is recommended, while a known 0.40 is not and satisfies
    ''' IsMeasureAlreadyInstalled_A2 instead.
    ''' </summary>
    Private Function IsMeasureRecommended_A2(ByVal strRoofConstruction As String, ByVal strRoofInsulationType As String, ByVal fRoofUValueKnown As Boolean, ByVal strRoofInsulationThickness As String, ByVal dblRoofUValue As Double) As Boolean
        Dim ReturnValue As Boolean = Nothing

        If strRoofConstruction = "Flat" And strRoofInsulationType = "Flat Roof Insulation" Then
            If fRoofUValueKnown = False Then
                If strRoofInsulationThickness = "50mm" Then
                    ReturnValue = True
                ElseIf strRoofInsulationThickness = DistributionLossSource_Unknown And dblRoofUValue > 0.4 Then
                    ReturnValue = True
                End If
            ElseIf fRoofUValueKnown = True And dblRoofUValue > 0.4 Then
                ReturnValue = True
            End If
        End If

        Return ReturnValue
    End Function
    ''' <summary>
    ''' Room-in-roof test, skipped entirely when the roof age band is s_NA. With U-values unknown,
    ''' it works from the insulation type and thickness. With them known, it compares the ceiling,
    ''' slope, stud and gable values of both roof rooms against 0.5.
    ''' </summary>
    Private Function IsMeasureRecommended_A3(ByVal strRoofConstruction As String, ByVal strAgeBandRoof As String, ByVal strRoomsInRoofInsulationType As String, ByVal strRoomsInRoofInsulationThickness As String,
                                             ByVal strRoomsInRoofWallInsulationThickness As String, ByVal fRoomsInRoofKnown As Boolean, ByVal dblRoomsInRoofCeilingUValue1 As Double, ByVal dblRoomsInRoofCeilingUValue2 As Double, ByVal dblRoomsInRoofSlopeUValue1 As Double, ByVal dblRoomsInRoofSlopeUValue2 As Double,
                                             ByVal dblRoomsInRoofStudUValue1 As Double, ByVal dblRoomsInRoofStudUValue2 As Double, ByVal dblRoomsInRoofGableUValue1 As Double, ByVal dblRoomsInRoofGableUValue2 As Double) As Boolean
        Dim ReturnValue As Boolean = Nothing

        If strAgeBandRoof <> s_NA Then
            If fRoomsInRoofKnown = False Then
                ' A thatched roof with no insulation is excluded here. The later branches need a
                ' different insulation type, so it returns False overall.
                If Not (IsRoofThatched(strRoofConstruction)) And strRoomsInRoofInsulationType = "None" Then
                    ReturnValue = True
                ElseIf strRoomsInRoofInsulationType = "Flat Ceiling Only" And Contains("12mm,25mm,50mm,75mm", strRoomsInRoofInsulationThickness) Then
                    ReturnValue = True
                ElseIf strRoomsInRoofInsulationType = "All Elements" And (Contains("12mm,25mm,50mm,75mm", strRoomsInRoofInsulationThickness) Or Contains("Unknown,50mm", strRoomsInRoofWallInsulationThickness)) Then
                    ReturnValue = True
                End If
            ElseIf fRoomsInRoofKnown And (dblRoomsInRoofCeilingUValue1 > 0.5 Or dblRoomsInRoofCeilingUValue2 > 0.5 Or dblRoomsInRoofSlopeUValue1 > 0.5 Or dblRoomsInRoofSlopeUValue2 > 0.5 Or dblRoomsInRoofStudUValue1 > 0.5 Or dblRoomsInRoofStudUValue2 > 0.5 Or dblRoomsInRoofGableUValue1 > 0.5 Or dblRoomsInRoofGableUValue2 > 0.5) Then
                ReturnValue = True
            End If
        End If

        Return ReturnValue
    End Function
    ''' <summary>
    ''' Solid-wall test: the construction must contain "Stone" or equal "Solid brick", insulation
    ''' must be as built, and the U-value must be above 0.6. Exactly 0.6 is not recommended.
    ''' </summary>
    Private Function IsMeasureRecommended_Q(ByVal strWallConstruction As String, ByVal strWallInsulation As String, ByVal dblWallUValue As Double) As Boolean
        Dim ReturnValue As Boolean = Nothing
        If (Contains(strWallConstruction, "Stone") Or strWallConstruction = "Solid brick") And strWallInsulation = "As built" And dblWallUValue > 0.6 Then ReturnValue = True
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Same wall types and 0.6 limit as IsMeasureRecommended_Q, but insulation recorded as
    ''' DistributionLossSource_Unknown also qualifies.
    ''' </summary>
    Private Function IsMeasureRecommended_Q_RHI(ByVal strWallConstruction As String, ByVal strWallInsulation As String, ByVal dblWallUValue As Double) As Boolean
        Dim ReturnValue As Boolean = Nothing
        If (Contains(strWallConstruction, "Stone") Or strWallConstruction = "Solid brick") And strWallInsulation = DistributionLossSource_Unknown And dblWallUValue > 0.6 Then
            ReturnValue = True
        ElseIf (Contains(strWallConstruction, "Stone") Or strWallConstruction = "Solid brick") And strWallInsulation = "As built" And dblWallUValue > 0.6 Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Any cavity wall qualifies unless its insulation is "Filled Cavity plus External".
    ''' IsMeasureAlreadyInstalled_Q2 is the exact opposite for cavity walls, so those two never
    ''' agree on one. A non-cavity wall gives False from both.
    ''' </summary>
    Private Function IsMeasureRecommended_Q2(ByVal strWallConstruction As String, ByVal strWallInsulation As String) As Boolean
        Dim ReturnValue As Boolean = Nothing
        If strWallConstruction = "Cavity" And strWallInsulation <> "Filled Cavity plus External" Then ReturnValue = True
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Floor insulation test for ground, above-unheated or fully exposed floors that are as built
    ''' or retro fitted. As-built floors qualify by age band A to J. Retro-fitted floors qualify
    ''' only on the ground floor, either with a 50mm layer of unknown U-value above 0.5 or with a
    ''' known U-value above 0.5. Retro-fitted floors of the other two types return False.
    ''' </summary>
    Private Function IsMeasureRecommended_W(ByVal strAgeBand As String, ByVal strFloorType As String, ByVal strFloorInsulation As String, ByVal fFloorUValueKnown As Boolean, ByVal dblFloorUValue As Double, Optional ByVal strFloorInsulationThickness As String = Nothing) As Boolean
        Dim ReturnValue As Boolean = Nothing
        If (strFloorType = "Ground Floor" Or strFloorType = "Above Unheated Space" Or strFloorType = "Fully Exposed") And (strFloorInsulation = "As Built" Or strFloorInsulation = "Retro Fitted") Then
            ' Only the band letter is compared, and strAgeBand is passed ByVal, so the truncation
            ' stays local.
            strAgeBand = Left(strAgeBand, 1)
            If strFloorInsulation = "As Built" And Contains("ABCDEFGHIJ", strAgeBand) Then
                ReturnValue = True
            ElseIf strFloorType = "Ground Floor" And strFloorInsulation = "Retro Fitted" Then
                ' The unknown-U branch still tests dblFloorUValue, so callers must pass a value
                ' even when it is not marked as known.
                If fFloorUValueKnown = False And strFloorInsulationThickness = "50mm" And dblFloorUValue > 0.5 Then
                    ReturnValue = True
                ElseIf fFloorUValueKnown = True And dblFloorUValue > 0.5 Then
                    ReturnValue = True
                End If
            End If
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Recommends unless primary heating is community heating, or solid fuel appears in
    ''' RE_Normal.PrimaryHeatingType2 or in the class member strPrimaryHeatingType2. The result
    ''' therefore depends on that member's state as well as on the argument.
    ''' </summary>
    Private Function IsMeasureRecommended_J2(ByVal RE_Normal As RdSAP2009Data) As Boolean
        Dim ReturnValue = False
        If Not RDIsCommunity(RE_Normal.PrimaryHeatingType1) And Not IsMH_Fuel_Solid(RE_Normal.PrimaryHeatingType2) And Not IsMH_Fuel_Solid(strPrimaryHeatingType2) Then ReturnValue = True
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Starts from True and clears it for community heating, heat-pump database entries, a
    ''' heat-pump type, or gas or cooker database boilers feeding underfloor emitters. A system not
    ''' taken from the boiler database that feeds underfloor emitters is looked up by HeatingCode,
    ''' and is recommended only when WetSystem is false. If the lookup finds nothing, the result
    ''' stays True.
    ''' </summary>
    Private Function IsMeasureRecommended_Z1(ByVal RE_Normal As RdSAP2009Data) As Boolean
        Dim ReturnValue As Boolean = True
        If RDIsCommunity(RE_Normal.PrimaryHeatingType1) Then '6a/c
            ReturnValue = False
        ElseIf IsBoilerEfficiencySourceDatabase_HeatPump(RE_Normal.BoilerSelect) Then '6b
            ReturnValue = False
        ElseIf IsMH_HeatPump(RE_Normal.PrimaryHeatingType3) Then '6d
            ReturnValue = False
        ElseIf IsBoilerEfficiencySourceDatabase_Gas(RE_Normal.BoilerSelect) And IsMH_Emitter_UnderFloor(RE_Normal.PrimaryHeatingEmitterType) Then '6e
            ReturnValue = False
        ElseIf RE_Normal.BoilerSelect = BOILER_SOURCE_DATABASE_COOKER And IsMH_Emitter_UnderFloor(RE_Normal.PrimaryHeatingEmitterType) Then '6f
            ReturnValue = False
        ElseIf Not IsBoilerEfficiencySourceDatabase(RE_Normal.BoilerSelect) And IsMH_Emitter_UnderFloor(RE_Normal.PrimaryHeatingEmitterType) Then '6g
            sqlOpenConnection()
            Dim objResult As Object = Nothing
            Dim strWhere As String = ("HeatingCode = " & RE_Normal.HeatingCodePrimary)
            ' The connection is opened before this lookup and closed after it, whether or not a
            ' row is found.
            If sqlFindField("991 RdSAP2009-SAP_HeatingSystems", "WetSystem", objResult, strWhere, Nothing) Then
                ReturnValue = Not NullToBoolean(objResult)
            End If
            sqlCloseConnection()
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Uses the same exclusions as IsMeasureRecommended_Z1 except the gas and cooker underfloor
    ''' cases, which stay True here. For the lookup case it returns WetSystem as stored, the reverse
    ''' of Z1. So when both reach a successful lookup, exactly one of them is True; after a failed
    ''' lookup both are True.
    ''' </summary>
    Private Function IsMeasureRecommended_Z2(ByVal RE_Normal As RdSAP2009Data) As Boolean
        Dim ReturnValue As Boolean = True
        If RDIsCommunity(RE_Normal.PrimaryHeatingType1) Then '6a/c
            ReturnValue = False
        ElseIf IsBoilerEfficiencySourceDatabase_HeatPump(RE_Normal.BoilerSelect) Then '6b
            ReturnValue = False
        ElseIf IsMH_HeatPump(RE_Normal.PrimaryHeatingType3) Then '6d
            ReturnValue = False
        ElseIf Not IsBoilerEfficiencySourceDatabase(RE_Normal.BoilerSelect) And IsMH_Emitter_UnderFloor(RE_Normal.PrimaryHeatingEmitterType) Then '6g
            sqlOpenConnection()
            Dim objResult As Object = Nothing
            Dim strWhere As String = ("HeatingCode = " & RE_Normal.HeatingCodePrimary)
            If sqlFindField("991 RdSAP2009-SAP_HeatingSystems", "WetSystem", objResult, strWhere, Nothing) Then
                ReturnValue = NullToBoolean(objResult)
            End If
            sqlCloseConnection()
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' True unless primary heating is community heating or the boiler comes from the cogeneration
    ''' database. IsMeasureAlreadyInstalled_Z3 tests the second condition alone.
    ''' </summary>
    Private Function IsMeasureRecommended_Z3(ByVal RE_Normal As RdSAP2009Data) As Boolean
        Dim ReturnValue As Boolean = True
        If RDIsCommunity(RE_Normal.PrimaryHeatingType1) Then '8b/c
            ReturnValue = False
        ElseIf IsBoilerEfficiencySourceDatabase_Cogen(RE_Normal.BoilerSelect) Then '8d
            ReturnValue = False
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Counterpart of IsMeasureRecommended_A for between-joist insulation on slates or tiles, with
    ''' no roof-access check. It counts as installed for an unknown-U thickness of 200, 250 or
    ''' 300mm, or for a known U-value below 0.35. A thickness in neither list gives False from both
    ''' functions.
    ''' </summary>
    Private Function IsMeasureAlreadyInstalled_A(ByVal strRoofConstruction As String, ByVal strRoofInsulationType As String, ByVal fRoofUValueKnown As Boolean, ByVal strRoofInsulationThickness As String, ByVal dblRoofUValue As Double) As Boolean
        Dim ReturnValue As Boolean = Nothing
        If IsRoofSlates(strRoofConstruction) And strRoofInsulationType = "Between Joists" Then
            ' EqualsPA receives the value first, followed by the accepted thicknesses.
            If fRoofUValueKnown = False And EqualsPA(strRoofInsulationThickness, "200mm", "250mm", "300mm") Then
                ReturnValue = True
            ElseIf fRoofUValueKnown = True And dblRoofUValue < 0.35 Then
                ReturnValue = True
            End If
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Counterpart of IsMeasureRecommended_A2 with the limits reversed. It counts 100 or 150mm, an
    ''' unknown thickness with a U-value of 0.4 or below, or a known U-value of 0.4 or below.
    ''' </summary>
    Private Function IsMeasureAlreadyInstalled_A2(ByVal strRoofConstruction As String, ByVal strRoofInsulationType As String, ByVal fRoofUValueKnown As Boolean, ByVal strRoofInsulationThickness As String, ByVal dblRoofUValue As Double) As Boolean
        Dim ReturnValue As Boolean = Nothing
        If strRoofConstruction = "Flat" And strRoofInsulationType = "Flat Roof Insulation" Then
            If fRoofUValueKnown = False Then
                If EqualsPA(strRoofInsulationThickness, "100mm", "150mm") Then
                    ReturnValue = True
                ElseIf strRoofInsulationThickness = DistributionLossSource_Unknown And dblRoofUValue <= 0.4 Then
                    ReturnValue = True
                End If
            ElseIf fRoofUValueKnown = True And dblRoofUValue <= 0.4 Then
                ReturnValue = True
            End If
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Counterpart of IsMeasureRecommended_A3, with the same s_NA guard. With U-values unknown,
    ''' flat ceiling only needs 100mm to 300mm, while all elements also needs a wall thickness of
    ''' 100 or 150mm.
    ''' </summary>
    Private Function IsMeasureAlreadyInstalled_A3(ByVal strRoofConstruction As String, ByVal strAgeBandRoof As String, ByVal strRoomsInRoofInsulationType As String, ByVal strRoomsInRoofInsulationThickness As String,
                                                  ByVal strRoomsInRoofWallInsulationThickness As String, ByVal fRoomsInRoofKnown As Boolean, ByVal dblRoomsInRoofCeilingUValue1 As Double, ByVal dblRoomsInRoofCeilingUValue2 As Double, ByVal dblRoomsInRoofSlopeUValue1 As Double, ByVal dblRoomsInRoofSlopeUValue2 As Double,
                                                  ByVal dblRoomsInRoofStudUValue1 As Double, ByVal dblRoomsInRoofStudUValue2 As Double, ByVal dblRoomsInRoofGableUValue1 As Double, ByVal dblRoomsInRoofGableUValue2 As Double) As Boolean
        Dim ReturnValue As Boolean = Nothing
        If strAgeBandRoof <> s_NA Then
            If fRoomsInRoofKnown = False Then
                If strRoomsInRoofInsulationType = "Flat Ceiling Only" And Contains("100mm,150mm,200mm,250mm,300mm", strRoomsInRoofInsulationThickness) Then
                    ReturnValue = True
                ElseIf strRoomsInRoofInsulationType = "All Elements" And Contains("100mm,150mm,200mm,250mm,300mm", strRoomsInRoofInsulationThickness) And Contains("100mm,150mm", strRoomsInRoofWallInsulationThickness) Then
                    ReturnValue = True
                End If
            ElseIf fRoomsInRoofKnown And dblRoomsInRoofCeilingUValue1 <= 0.5 And dblRoomsInRoofCeilingUValue2 <= 0.5 And dblRoomsInRoofSlopeUValue1 <= 0.5 And dblRoomsInRoofSlopeUValue2 <= 0.5 And dblRoomsInRoofStudUValue1 <= 0.5 And dblRoomsInRoofStudUValue2 <= 0.5 And dblRoomsInRoofGableUValue1 <= 0.5 And dblRoomsInRoofGableUValue2 <= 0.5 Then
                ReturnValue = True
            End If
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' True only for a cavity wall recorded as "Filled Cavity plus External".
    ''' </summary>
    Private Function IsMeasureAlreadyInstalled_Q2(ByVal strWallConstruction As String, ByVal strWallInsulation As String) As Boolean
        Dim ReturnValue As Boolean = Nothing
        If strWallConstruction = "Cavity" And strWallInsulation = "Filled Cavity plus External" Then ReturnValue = True
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Counterpart of IsMeasureRecommended_W. As-built floors count only in band K, so a band "J"
    ''' as-built floor is recommended instead. Retro-fitted ground floors count at 100 or 150mm, at
    ''' 50mm with a U-value of 0.5 or below, or with a known U-value of 0.5 or below.
    ''' </summary>
    Private Function IsMeasureAlreadyInstalled_W(ByVal strAgeBand As String, ByVal strFloorType As String, ByVal strFloorInsulation As String, ByVal fFloorUValueKnown As Boolean, ByVal dblFloorUValue As Double, Optional ByVal strFloorInsulationThickness As String = Nothing) As Boolean
        Dim ReturnValue As Boolean = Nothing
        If (strFloorType = "Ground Floor" Or strFloorType = "Above Unheated Space" Or strFloorType = "Fully Exposed") And (strFloorInsulation = "As Built" Or strFloorInsulation = "Retro Fitted") Then
            strAgeBand = Left(strAgeBand, 1)
            If strFloorInsulation = "As Built" And strAgeBand = "K" Then
                ReturnValue = True
            ElseIf strFloorType = "Ground Floor" And strFloorInsulation = "Retro Fitted" Then
                ' These thicker layers count without any U-value test, while 50mm still depends on
                ' the U-value.
                If fFloorUValueKnown = False And Contains("100mm,150mm", strFloorInsulationThickness) Then
                    ReturnValue = True
                ElseIf fFloorUValueKnown = False And strFloorInsulationThickness = "50mm" And dblFloorUValue <= 0.5 Then
                    ReturnValue = True
                ElseIf fFloorUValueKnown = True And dblFloorUValue <= 0.5 Then
                    ReturnValue = True
                End If
            End If
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Installed when the primary heating group is 1 and its fuel counts as wood.
    ''' </summary>
    Private Function IsMeasureAlreadyInstalled_J2(ByVal RE_Normal As RdSAP2009Data) As Boolean
        Dim ReturnValue As Boolean = Nothing
        If RE_Normal.PrimaryHeatingGroup = 1 And IsMH_Fuel_Wood(RE_Normal.PrimaryHeatingType2) Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Air-source heat pump with radiators. A database heat pump is looked up by BoilerCode in the
    ''' table that GetBoilerDatabaseTableName picks for BoilerSelect, and counts only if HeatSource
    ''' reads "Air". A missing row leaves False.
    ''' </summary>
    Private Function IsMeasureAlreadyInstalled_Z1(ByVal RE_Normal As RdSAP2009Data) As Boolean '5a(gd)
        Dim ReturnValue As Boolean = Nothing
        If IsBoilerEfficiencySourceDatabase_HeatPump(RE_Normal.BoilerSelect) And IsMH_Emitter_Radiators(RE_Normal.PrimaryHeatingEmitterType) Then
            sqlOpenConnection()
            Dim objResult As Object = Nothing
            Dim strSource As String = GetBoilerDatabaseTableName(RE_Normal.BoilerSelect)
            Dim strWhere As String = ("BoilerCode = " & RE_Normal.BoilerCode)
            If sqlFindField(strSource, "HeatSource", objResult, strWhere, Nothing) Then ReturnValue = (NullToZLS(objResult, Nothing) = "Air")
            sqlCloseConnection()
        ElseIf RE_Normal.PrimaryHeatingType3 = "Air-to-water heat pump" And IsMH_Emitter_Radiators(RE_Normal.PrimaryHeatingEmitterType) Then '5a(gd)
            ReturnValue = True
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Same as IsMeasureAlreadyInstalled_Z1, but for underfloor emitters instead of radiators.
    ''' </summary>
    Private Function IsMeasureAlreadyInstalled_Z2(ByVal RE_Normal As RdSAP2009Data) As Boolean '5b(gd)
        Dim ReturnValue As Boolean = Nothing
        If IsBoilerEfficiencySourceDatabase_HeatPump(RE_Normal.BoilerSelect) And IsMH_Emitter_UnderFloor(RE_Normal.PrimaryHeatingEmitterType) Then
            sqlOpenConnection()
            Dim objResult As Object = Nothing
            Dim strSource As String = GetBoilerDatabaseTableName(RE_Normal.BoilerSelect)
            Dim strWhere As String = ("BoilerCode = " & RE_Normal.BoilerCode)
            If sqlFindField(strSource, "HeatSource", objResult, strWhere, Nothing) Then ReturnValue = (NullToZLS(objResult, Nothing) = "Air")
            sqlCloseConnection()
        ElseIf RE_Normal.PrimaryHeatingType3 = "Air-to-water heat pump" And IsMH_Emitter_UnderFloor(RE_Normal.PrimaryHeatingEmitterType) Then '5b(gd)
            ReturnValue = True
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' True exactly when the boiler comes from the cogeneration database.
    ''' </summary>
    Private Function IsMeasureAlreadyInstalled_Z3(ByVal RE_Normal As RdSAP2009Data) As Boolean
        Dim ReturnValue As Boolean = False
        If IsBoilerEfficiencySourceDatabase_Cogen(RE_Normal.BoilerSelect) Then ReturnValue = True
        Return ReturnValue
    End Function
    ''' <summary>
    ''' True when any of measures R, S or T applies. VB's Or does not short-circuit, so all three
    ''' checks run every time, including IsMeasureRecommended_T with the calculation results.
    ''' </summary>
    Private Function IsHeatingSuperseded(ByVal RE_Normal As RdSAP2009Data, ByVal Calculations_Normal As SAP2009XMLresults) As Boolean
        Dim ReturnValue As Boolean = False
        If IsMeasureRecommended_R(RE_Normal) Or IsMeasureRecommended_S(RE_Normal) Or IsMeasureRecommended_T(RE_Normal, Calculations_Normal) Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Oil-fired warm air in group 5, only where mains gas is not available.
    ''' </summary>
    Private Function IsMeasureRecommended_R(ByVal RE_Normal As RdSAP2009Data) As Boolean
        Dim ReturnValue As Boolean = False
        If RE_Normal.PrimaryHeatingGroup = 5 And RE_Normal.PrimaryHeatingType2 = "Oil" And RE_Normal.PrimaryHeatingType3 = "Oil fired warm air" And RE_Normal.MainsGasAvailable = False Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Gas or LPG room heaters in group 6; unlike R, mains gas availability is not checked.
    ''' </summary>
    Private Function IsMeasureRecommended_S(ByVal RE_Normal As RdSAP2009Data) As Boolean
        Dim ReturnValue As Boolean = False
        If RE_Normal.PrimaryHeatingGroup = 6 And (RE_Normal.PrimaryHeatingType2 = "Gas" Or RE_Normal.PrimaryHeatingType2 = "LPG") And RE_Normal.PrimaryHeatingType3 = "Gas fired room htrs" Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function
#End Region


#End Region

End Class
