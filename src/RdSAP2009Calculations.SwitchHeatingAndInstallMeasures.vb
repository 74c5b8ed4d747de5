' Works out the improved copies of RdSAP assessment data that feed the recommendations: whether a
' replacement main heating system is recommended, swapping a little-used main system with an
' electric secondary one, and overwriting insulation, lighting, draught-stripping and boiler
' fields with their post-improvement values. SwitchHeatingSystemsImprovements sets the class
' fields fSecondaryHeatingAssumed, fHeatingSystemsSwitched, dblBoilerFraction2 and
' strElectricityTariff. InstallBiomassBoiler later reads those fields to undo the assumed
' secondary heating and restore the second system's fraction, so the switch has to run first on
' the same instance. Most Install routines only write values back through ByRef parameters. Option
' Compare Text makes every = and <> string test here case-insensitive, so "Electric Room htrs" and
' "Electric room htrs" compare equal.
Option Compare Text

Imports System.Math
Imports System.Data.SqlClient

Imports NLog

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

#Region " Improvement Measures - Procedures "

    ''' <summary>
    ''' Returns True as soon as one Table 4a case matches and False otherwise. Each case requires
    ''' MainsGasAvailable, so data where it is False, such as the output of InstallBiomassBoiler,
    ''' never qualifies. Every case except the combined primary storage unit and the no-heating case
    ''' also tests the boiler source through IsBoilerEfficiencySourceDatabase or its gas variant.
    ''' </summary>
    Private Function IsMeasureRecommended_T(ByVal RE_Normal As RdSAP2009Data, ByVal Calculations_Normal As SAP2009XMLresults) As Boolean
        'Is Measure Recommended - Table 9
        '* Installation of lowest cost efficient main heating system according to Table 4a. Gas boilers and Oil boilers to comply with the requirement for a minimum SEDBUK rating of 90% or minimum efficiency of 88% if type or model not in SEDBUK database.

        IsMeasureRecommended_T = False

        If RE_Normal.PrimaryHeatingGroup = 1 And IsMH_Fuel_Mineral(RE_Normal.PrimaryHeatingType2) And Not IsBoilerEfficiencySourceDatabase(RE_Normal.BoilerSelect) And RE_Normal.MainsGasAvailable Then 'Table 4a - Group1 ( Mineral and Wood Fuel)
            ' Group 1 boiler on mineral fuel whose efficiency does not come from the boiler
            ' database, for example a list-value boiler.
            IsMeasureRecommended_T = True
        ElseIf RE_Normal.PrimaryHeatingGroup = 1 And RE_Normal.PrimaryHeatingType2 = "LPG" And Not IsBoilerEfficiencySourceDatabase(RE_Normal.BoilerSelect) And Not Calculations_Normal._fCondensing And RE_Normal.MainsGasAvailable Then 'Table 4a - Group 1 (LPG - Condensing)
            ' LPG group 1 boiler that is not from the database and that the normal calculation
            ' reports as non-condensing.
            IsMeasureRecommended_T = True
        ElseIf RE_Normal.PrimaryHeatingGroup = 1 And IsMH_Fuel_Oil(RE_Normal.PrimaryHeatingType2) And (RE_Normal.BoilerSelect = BOILER_SOURCE_LIST Or IsBoilerEfficiencySourceDatabase_Gas(RE_Normal.BoilerSelect) Or RE_Normal.BoilerSelect = BOILER_SOURCE_DATABASE_COOKER) And Not Calculations_Normal._fCondensing And RE_Normal.MainsGasAvailable Then 'Table 4a - Group1 ( Oil - Condensing)
            ' Oil group 1 boiler taken from the list, the gas database or the cooker database
            ' source, and reported as non-condensing by the normal results.
            IsMeasureRecommended_T = True
        ElseIf RE_Normal.PrimaryHeatingGroup = 6 And RE_Normal.PrimaryHeatingType2 = "LPG" And RE_Normal.PrimaryHeatingType3 = "Gas fired room htrs" And Not IsBoilerEfficiencySourceDatabase(RE_Normal.BoilerSelect) And RE_Normal.MainsGasAvailable Then 'Table 4a - Group 6 (LPG - Gas Room Heaters)
            IsMeasureRecommended_T = True
        ElseIf RE_Normal.PrimaryHeatingGroup = 5 And RE_Normal.PrimaryHeatingType2 = "Oil" And RE_Normal.PrimaryHeatingType3 = "Oil fired warm air" And Not IsBoilerEfficiencySourceDatabase(RE_Normal.BoilerSelect) And RE_Normal.MainsGasAvailable Then 'Table 4a - Group 5 (Oil - Warm Air Main Heating)
            IsMeasureRecommended_T = True
        ElseIf RE_Normal.PrimaryHeatingGroup = 6 And IsMH_Fuel_Solid(RE_Normal.PrimaryHeatingType2) And Contains(RE_Normal.PrimaryHeatingType3, "room htrs") And Not IsBoilerEfficiencySourceDatabase(RE_Normal.BoilerSelect) And RE_Normal.MainsGasAvailable Then 'Table 4a - Group 6 ( Solid Fuel - Room Heaters)
            IsMeasureRecommended_T = True
        ElseIf RE_Normal.PrimaryHeatingGroup = 4 And IsMH_Fuel_Electric(RE_Normal.PrimaryHeatingType2) And (RE_Normal.PrimaryHeatingType3 = "Storage htrs 24 hour" Or RE_Normal.PrimaryHeatingType3 = "Storage rads off peak") And Not IsBoilerEfficiencySourceDatabase(RE_Normal.BoilerSelect) And RE_Normal.MainsGasAvailable Then 'Table 4a - Group 4 (Electric -Storage heaters)
            IsMeasureRecommended_T = True
        ElseIf RE_Normal.PrimaryHeatingGroup = 7 And IsMH_Fuel_Electric(RE_Normal.PrimaryHeatingType2) And RE_Normal.PrimaryHeatingType3 = "Electric underfloor htg" And Not IsBoilerEfficiencySourceDatabase(RE_Normal.BoilerSelect) And RE_Normal.MainsGasAvailable Then 'Table 4a - Group 7 (Electric - Under Floor)
            IsMeasureRecommended_T = True
        ElseIf RE_Normal.PrimaryHeatingGroup = 6 And IsMH_Fuel_Electric(RE_Normal.PrimaryHeatingType2) And RE_Normal.PrimaryHeatingType3 = "Electric room htrs" And Not IsBoilerEfficiencySourceDatabase(RE_Normal.BoilerSelect) And RE_Normal.MainsGasAvailable Then 'Table 4a - Group 6 (Electric - Electric Room Heaters)
            IsMeasureRecommended_T = True
        ElseIf RE_Normal.PrimaryHeatingGroup = 7 And IsMH_Fuel_Electric(RE_Normal.PrimaryHeatingType2) And RE_Normal.PrimaryHeatingType3 = "Ceiling htg" And Not IsBoilerEfficiencySourceDatabase(RE_Normal.BoilerSelect) And RE_Normal.MainsGasAvailable Then 'Table 4a - Group 7 (Electric Ceiling Heating)
            IsMeasureRecommended_T = True
        ElseIf RE_Normal.PrimaryHeatingGroup = 1 And RE_Normal.PrimaryHeatingType2 = "LPG" And RE_Normal.PrimaryHeatingType3 = "Combined primary storage unit" And RE_Normal.MainsGasAvailable Then 'Table 4a - Group 1 (LPG - Combined Primary Storage Units)
            ' Unlike the other cases, this one does not look at the boiler source.
            IsMeasureRecommended_T = True
        ElseIf RE_Normal.PrimaryHeatingType1 = "None" And RE_Normal.MainsGasAvailable Then 'Table 4a - Group 7 (No Main Heating System)
            ' No main heating at all. Only the first heating type and gas availability are
            ' checked, not the group.
            IsMeasureRecommended_T = True
        End If

    End Function

    ''' <summary>
    ''' Must run before the improvement summary is applied. It changes pReducedData in place and
    ''' sets class flags that InstallBiomassBoiler reads later. dblField201 and dblField202 are used
    ''' only to set a new fraction for the second main system.
    ''' </summary>
    Public Sub SwitchHeatingSystemsImprovements(ByRef pReducedData As RdSAP2009Data, ByVal pData As SAP2009Data, ByVal dblField201 As Double, ByVal dblField202 As Double)
        'this function should be called immediately prior to applying changes from improvement summary

        Dim strTmpPrimaryHeatingType2 As String
        Dim intTmpHeatingCodePrimary As Long
        Dim intTmpFuelCodePrimary As Long
        Dim strTmpPrimaryHeatingType4 As String

        'Check if Secondary Heating is being assumed
        If IsSecondaryHeatingAssumed(pReducedData.NoOfRooms, pReducedData.NoOfHeatedRooms, pReducedData.PrimaryHeatingType1, pReducedData.PrimaryHeatingType3, pReducedData.PrimaryHeatingType4, pReducedData.SecondaryHeatingType1) Then
            ' Records the assumption so InstallBiomassBoiler can later remove the portable heaters
            ' added here.
            fSecondaryHeatingAssumed = True
            ' The tariff is fetched from the meter type and primary system only when secondary
            ' heating is assumed.
            strElectricityTariff = RDGetElectricityTariff(pReducedData.MeterType, pReducedData.BoilerSelect, pReducedData.PrimaryHeatingType3, pReducedData.PrimaryHeatingType4, Nothing, Nothing, Nothing, Nothing)
            pReducedData.SecondaryHeatingType1 = "Electricity"
            pReducedData.SecondaryHeatingType2 = "Portable electric htrs"
            ' These secondary heating and fuel codes go with the portable electric heater
            ' description set just above. If the swap below happens, they become the primary
            ' codes.
            pReducedData.HeatingCodeSecondary = 693
            pReducedData.FuelCodeSecondary = 30
        Else
            ' Clearing the tariff here means a value left by an earlier call is not reused.
            strElectricityTariff = Nothing
        End If

        ' Because the block above can just have set SecondaryHeatingType1 to "Electricity", a
        ' dwelling with no recorded secondary heating but few heated rooms can qualify in the same
        ' call. The heated-room share from Percentage must be at most 25, the main fuel must not
        ' be electric, and the group must be 6.
        If Percentage(pReducedData.NoOfHeatedRooms, pReducedData.NoOfRooms) <= 25 And Not IsMH_Fuel_Electric(pReducedData.PrimaryHeatingType2) And _
                                pReducedData.PrimaryHeatingGroup = 6 And pReducedData.SecondaryHeatingType1 = "Electricity" Then
            ' Read by InstallBiomassBoiler to decide whether the saved second-system fraction
            ' should be restored.
            fHeatingSystemsSwitched = True
            If (pReducedData.PrimaryHeatingType2 = "Gas" Or pReducedData.PrimaryHeatingType2 = "LPG") And pReducedData.PrimaryHeatingType3 = "Gas fired room htrs" Then
                fImprovementMeasureS = True
            End If
            ' Keeps the original main fuel in a class field, because the primary fuel is
            ' overwritten a few lines below.
            strPrimaryHeatingType2 = pReducedData.PrimaryHeatingType2
            ' The primary values are saved before they are overwritten, so they can be moved into
            ' the secondary slots at the end. Together this makes a swap.
            strTmpPrimaryHeatingType2 = pReducedData.PrimaryHeatingType2
            strTmpPrimaryHeatingType4 = pReducedData.PrimaryHeatingType4
            intTmpHeatingCodePrimary = pReducedData.HeatingCodePrimary
            intTmpFuelCodePrimary = pReducedData.FuelCodePrimary

            ' The former secondary system becomes the main one. It keeps its own description in
            ' PrimaryHeatingType4 (for example "Portable electric htrs" when assumed above) and
            ' its heating and fuel codes.
            pReducedData.PrimaryHeatingType2 = "Electricity"
            pReducedData.PrimaryHeatingType3 = "Electric Room htrs"
            pReducedData.PrimaryHeatingType4 = pReducedData.SecondaryHeatingType2
            ' Electric room heaters get an efficiency of 100, replacing any boiler efficiency.
            pReducedData.BoilerEfficiency = 100
            'Secondary Heating System
            pReducedData.HeatingCodePrimary = pReducedData.HeatingCodeSecondary
            pReducedData.FuelCodePrimary = pReducedData.FuelCodeSecondary
            pReducedData.PrimaryHeatingControlType = "No thermostatic control of room temperature"
            ' This control code goes with the "No thermostatic control" description set on the
            ' line above.
            pReducedData.HeatingCodeControls = 2601
            ' The flue, fan, emitter, warm-air and condensing attributes left over from the old
            ' main system are reset so that none of them carry over to room heaters.
            pReducedData.FlueType = s_NA
            pReducedData.FanAssistedPresent = False
            pReducedData.PrimaryHeatingEmitterType = s_NA
            pReducedData.PrimaryHeatingGroup = 6
            pReducedData.AutoFanAssisted = False
            pReducedData.NoOfWarmAir = 0
            pReducedData.CondensingBoiler = False

            ' Applies only when a second main system exists. Its fraction becomes dblField201 /
            ' dblField202, for example 30 / 120 gives 0.25.
            If pReducedData.PrimaryHeatingType1_2 <> "None" Then
                'Stores Electric System 2 in case fraction is changed
                dblBoilerFraction2 = pReducedData.BoilerFraction_2
                pReducedData.BoilerFraction_2 = dblField201 / dblField202
            End If

            ' The old main system becomes the secondary one, taking its fuel, description and
            ' codes. Its PrimaryHeatingType3 value is not carried over.
            pReducedData.SecondaryHeatingType1 = strTmpPrimaryHeatingType2
            pReducedData.SecondaryHeatingType2 = strTmpPrimaryHeatingType4
            pReducedData.HeatingCodeSecondary = intTmpHeatingCodePrimary
            pReducedData.FuelCodeSecondary = intTmpFuelCodePrimary
        End If
    End Sub

    ''' <summary>
    ''' Does the same assumption and swap as SwitchHeatingSystemsImprovements, but reports what
    ''' happened through the two ByRef flags instead of class fields. It does not touch the tariff
    ''' or the second-system fraction. The flags are only ever set to True, so the caller must reset
    ''' them before calling.
    ''' </summary>
    Public Sub SwitchHeatingSystemsElements(ByRef pReducedData As RdSAP2009Data, ByVal pData As SAP2009Data, ByVal pCalculations As SAP2009XMLresults, ByRef fMainHeatingSwitched As Boolean, ByRef fSecondaryHeatingSwitched As Boolean)
        'this function should be called immediately prior to applying changes from improvement summary

        Dim strTmpPrimaryHeatingType2 As String
        Dim intTmpHeatingCodePrimary As Long
        Dim intTmpFuelCodePrimary As Long
        Dim strTmpPrimaryHeatingType4 As String

        'Check if Secondary Heating is being assumed
        If IsSecondaryHeatingAssumed(pReducedData.NoOfRooms, pReducedData.NoOfHeatedRooms, pReducedData.PrimaryHeatingType1, pReducedData.PrimaryHeatingType3, pReducedData.PrimaryHeatingType4, pReducedData.SecondaryHeatingType1) Then
            ' True means portable electric heaters were filled in as assumed secondary heating.
            fSecondaryHeatingSwitched = True
            pReducedData.SecondaryHeatingType1 = "Electricity"
            pReducedData.SecondaryHeatingType2 = "Portable electric htrs"
            pReducedData.HeatingCodeSecondary = 693
            pReducedData.FuelCodeSecondary = 30
        End If

        If Percentage(pReducedData.NoOfHeatedRooms, pReducedData.NoOfRooms) <= 25 And Not IsMH_Fuel_Electric(pReducedData.PrimaryHeatingType2) And _
                                pReducedData.PrimaryHeatingGroup = 6 And pReducedData.SecondaryHeatingType1 = "Electricity" Then
            ' True means the main and secondary systems were swapped below.
            fMainHeatingSwitched = True
            ' The primary values are saved before being overwritten, then written into the
            ' secondary slots at the end.
            strTmpPrimaryHeatingType2 = pReducedData.PrimaryHeatingType2
            strTmpPrimaryHeatingType4 = pReducedData.PrimaryHeatingType4
            intTmpHeatingCodePrimary = pReducedData.HeatingCodePrimary
            intTmpFuelCodePrimary = pReducedData.FuelCodePrimary

            ' The primary fields take the electric room heater values, matching the swap in
            ' SwitchHeatingSystemsImprovements.
            pReducedData.PrimaryHeatingType2 = "Electricity"
            pReducedData.PrimaryHeatingType3 = "Electric Room htrs"
            pReducedData.PrimaryHeatingType4 = pReducedData.SecondaryHeatingType2
            pReducedData.BoilerEfficiency = 100
            pReducedData.HeatingCodePrimary = pReducedData.HeatingCodeSecondary
            pReducedData.FuelCodePrimary = pReducedData.FuelCodeSecondary
            pReducedData.PrimaryHeatingControlType = "No thermostatic control of room temperature"
            pReducedData.HeatingCodeControls = 2601
            pReducedData.FlueType = s_NA
            pReducedData.FanAssistedPresent = False
            pReducedData.PrimaryHeatingEmitterType = s_NA
            pReducedData.PrimaryHeatingGroup = 6
            pReducedData.AutoFanAssisted = False
            pReducedData.NoOfWarmAir = 0
            pReducedData.CondensingBoiler = False

            ' The original main system ends up as the secondary heating.
            pReducedData.SecondaryHeatingType1 = strTmpPrimaryHeatingType2
            pReducedData.SecondaryHeatingType2 = strTmpPrimaryHeatingType4
            pReducedData.HeatingCodeSecondary = intTmpHeatingCodePrimary
            pReducedData.FuelCodeSecondary = intTmpFuelCodePrimary
        End If
    End Sub

    ''' <summary>
    ''' Assumes secondary heating only when there is a main system and no secondary is recorded, and
    ''' one of three cases holds. Example: 6 rooms with 4 heated gives True. With all rooms heated,
    ''' it is still True for off-peak storage radiators or underfloor heating in a concrete slab.
    ''' </summary>
    Private Function IsSecondaryHeatingAssumed(ByVal intNoOfRooms As Integer, ByVal intNoOfHeatedRooms As Integer, ByVal strPrimaryHeatingType1 As String, ByVal strPrimaryHeatingType3 As String, ByVal strPrimaryHeatingType4 As String, ByVal strSecondaryHeatingType1 As String) As Boolean
        IsSecondaryHeatingAssumed = False

        If strPrimaryHeatingType1 <> "None" And strSecondaryHeatingType1 = "None" Then
            If intNoOfHeatedRooms < intNoOfRooms Then
                IsSecondaryHeatingAssumed = True
            ElseIf strPrimaryHeatingType3 = "Storage rads off peak" Then
                IsSecondaryHeatingAssumed = True
            ElseIf strPrimaryHeatingType3 = "Electric underfloor htg" And strPrimaryHeatingType4 = "In concrete slab" Then
                IsSecondaryHeatingAssumed = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Sets 250mm between joists and clears the known-U-value flag, so the roof is described by its
    ''' thickness.
    ''' </summary>
    Public Sub InstallLoftInsulation(ByRef strRoofInsulationType As String, ByRef fRoofUValueKnown As Boolean, ByRef strRoofInsulationThickness As String)
        ''"Loft Insulation other than flat roof (Table 9 - Recommendations)"

        strRoofInsulationType = "Between Joists"
        fRoofUValueKnown = False
        strRoofInsulationThickness = "250mm"
    End Sub

    ''' <summary>
    ''' Sets a flat roof to a stated U-value of 0.18 and marks it known, so no thickness applies.
    ''' </summary>
    Public Sub InstallFlatRoofInsulation(ByRef strRoofInsulationType As String, ByRef fRoofUValueKnown As Boolean, ByRef strRoofInsulationThickness As String, ByRef dblRoofUValue As Double)
        ''"Loft Insulation of Flat Roof (Table 9 - Recommendations)"

        strRoofInsulationType = "Flat Roof Insulation"
        fRoofUValueKnown = True
        strRoofInsulationThickness = s_NA
        dblRoofUValue = 0.18
    End Sub

    ''' <summary>
    ''' Does nothing when the roof age band is N/A. Otherwise it decides whether room-in-roof
    ''' insulation should change, then lowers any element U-value above 0.5 to 0.25. Elements at 0.5
    ''' or below, including zero values, are left unchanged. Example: a slope of 1.5 becomes 0.25,
    ''' while a stud of 0.4 stays 0.4.
    ''' </summary>
    Public Sub InstallRoofRoomInsulation(ByVal strRoofConstruction As String, ByVal strAgeBandRoof As String, ByVal strRoomsInRoofInsulationType As String, ByVal strRoomsInRoofInsulationThickness As String, ByVal strRoomsInRoofWallInsulationThickness As String, ByRef fRoomsInRoofKnown As Boolean, _
                        ByRef dblRoomsInRoofCeilingUValue1 As Double, ByRef dblRoomsInRoofCeilingUValue2 As Double, _
                        ByRef dblRoomsInRoofSlopeUValue1 As Double, ByRef dblRoomsInRoofSlopeUValue2 As Double, _
                        ByRef dblRoomsInRoofStudUValue1 As Double, ByRef dblRoomsInRoofStudUValue2 As Double, _
                        ByRef dblRoomsInRoofGableUValue1 As Double, ByRef dblRoomsInRoofGableUValue2 As Double)

        Dim fChange As Boolean

        ' Stays False unless one of the cases below applies. When it stays False, none of the
        ' U-values or flags change.
        fChange = False

        If strAgeBandRoof <> s_NA Then
            If Not fRoomsInRoofKnown Then
                ' A thatched roof with no insulation fails this test and also the tests below, so
                ' it is left unchanged.
                If Not IsRoofThatched(strRoofConstruction) And strRoomsInRoofInsulationType = "None" Then
                    fChange = True
                ElseIf strRoomsInRoofInsulationType = "Flat Ceiling Only" And (Contains("12mm,25mm,50mm,75mm", strRoomsInRoofInsulationThickness)) Then
                    ' A flat ceiling whose insulation thickness appears in the listed
                    ' thin-thickness string qualifies.
                    fChange = True
                ElseIf strRoomsInRoofInsulationType = "All Elements" And (Contains("12mm,25mm,50mm,75mm", strRoomsInRoofInsulationThickness) Or _
                                                                                    Contains("Unknown,50mm", strRoomsInRoofWallInsulationThickness)) Then
                    ' With all elements insulated, either a thin roof thickness or a wall
                    ' thickness of Unknown or 50mm is enough.
                    fChange = True
                End If
            ElseIf fRoomsInRoofKnown Then
                ' When the U-values are already known, every one above 0.5 is improved.
                fChange = True
            End If

            If fChange Then
                If dblRoomsInRoofCeilingUValue1 > 0.5 Then
                    dblRoomsInRoofCeilingUValue1 = 0.25
                End If
                If dblRoomsInRoofCeilingUValue2 > 0.5 Then
                    dblRoomsInRoofCeilingUValue2 = 0.25
                End If
                If dblRoomsInRoofSlopeUValue1 > 0.5 Then
                    dblRoomsInRoofSlopeUValue1 = 0.25
                End If
                If dblRoomsInRoofSlopeUValue2 > 0.5 Then
                    dblRoomsInRoofSlopeUValue2 = 0.25
                End If
                If dblRoomsInRoofStudUValue1 > 0.5 Then
                    dblRoomsInRoofStudUValue1 = 0.25
                End If
                If dblRoomsInRoofStudUValue2 > 0.5 Then
                    dblRoomsInRoofStudUValue2 = 0.25
                End If
                If dblRoomsInRoofGableUValue1 > 0.5 Then
                    dblRoomsInRoofGableUValue1 = 0.25
                End If
                If dblRoomsInRoofGableUValue2 > 0.5 Then
                    dblRoomsInRoofGableUValue2 = 0.25
                End If

                'Set Merge Roof Room Data flag if automatic changes results in the same values for Stud as Slope and no Stud 2 and
                ' no gable walls
                If Not fRoomsInRoofKnown And dblRoomsInRoofStudUValue1 = dblRoomsInRoofSlopeUValue1 And _
                                dblRoomsInRoofGableUValue1 = dblRoomsInRoofSlopeUValue1 And _
                                dblRoomsInRoofSlopeUValue2 = 0 And dblRoomsInRoofStudUValue2 = 0 And dblRoomsInRoofGableUValue2 = 0 Then
                    ' Example: first stud, gable and slope all end at 0.25 and every second value
                    ' is 0, so the roof rooms can be merged. This applies only on the path where
                    ' U-values were not known before.
                    fMergeRoofRooms = True
                End If

                ' Marking the values as known means the adjusted U-values are used from here on. A
                ' later call takes the known path.
                fRoomsInRoofKnown = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the wall to a filled cavity, clears the known-U-value flag and sets the thickness to
    ''' N/A.
    ''' </summary>
    Public Sub InstallCavityWallInsulation(ByRef strWallInsulation As String, ByRef fWallUValueKnown As Boolean, ByRef strWallInsulationThickness As String)
        ''"Cavity Wall Insulation (Table 9 - Recommendations)"
        strWallInsulation = "Filled Cavity"
        fWallUValueKnown = False
        strWallInsulationThickness = s_NA
    End Sub

    ''' <summary>
    ''' Sets internal insulation at TARGET_WALL_UVALUE with the value marked known, so the thickness
    ''' is N/A and dry lining is cleared.
    ''' </summary>
    Public Sub InstallSolidWallInsulation(ByRef strWallInsulation As String, ByRef fWallUValueKnown As Boolean, ByRef dblWallUValue As Double, ByRef strWallInsulationThickness As String, ByRef fWallDryLiningPresent As Boolean)
        ''"Solid Wall Insulation (Table 9 - Recommendations)"
        strWallInsulation = "Internal"
        fWallUValueKnown = True
        dblWallUValue = TARGET_WALL_UVALUE
        strWallInsulationThickness = s_NA
        fWallDryLiningPresent = False
    End Sub

    ''' <summary>
    ''' Writes the filled-cavity-plus-external type and TARGET_WALL_UVALUE as a known U-value.
    ''' </summary>
    Public Sub Install_Q2(ByVal strWallConstruction As String, ByRef strWallInsulation As String, ByRef fWallUValueKnown As Boolean, ByRef dblWallUValue As Double)
        ''"Park home external wall insulation and filled cavity. (See Recommendations Table 9)"
        strWallInsulation = "Filled Cavity plus External"
        fWallUValueKnown = True
        dblWallUValue = TARGET_WALL_UVALUE
    End Sub

    ''' <summary>
    ''' Acts only on ground, above-unheated-space and fully exposed floors that are already As Built
    ''' or Retro Fitted. If the caller omits the thickness argument, the thickness assignments have
    ''' no effect outside this routine.
    ''' </summary>
    Private Sub InstallFloorInsulation(ByVal strAgeBand As String, ByVal strFloorType As String, ByRef strFloorInsulation As String, ByRef fFloorUValueKnown As Boolean, ByRef dblFloorUValue As Double, Optional ByRef strFloorInsulationThickness As String = Nothing)
        ''"Floor Insulation - All Floors (Table 9 - Recommendations)"
        If (strFloorType = "Ground Floor" Or strFloorType = "Above Unheated Space" Or strFloorType = "Fully Exposed") And (strFloorInsulation = "As Built" Or strFloorInsulation = "Retro Fitted") Then

            ' Only the first character of the age band is compared. Since strAgeBand is ByVal, the
            ' caller's value is unchanged.
            strAgeBand = Left(strAgeBand, 1)

            ' Example: age band "C" with As Built insulation on a ground floor becomes Retro
            ' Fitted at 150mm. A band letter outside A–J leaves it unchanged.
            If strFloorInsulation = "As Built" And Contains("ABCDEFGHIJ", strAgeBand) Then
                If strFloorType = "Ground Floor" Then
                    strFloorInsulation = "Retro Fitted"
                    strFloorInsulationThickness = "150mm"
                Else
                    strFloorInsulation = "Retro Fitted"
                End If
            ElseIf strFloorType = "Ground Floor" And strFloorInsulation = "Retro Fitted" Then
                ' A ground floor already retro-fitted at 50mm with U above 0.5 is raised to 150mm.
                If Not fFloorUValueKnown And strFloorInsulationThickness = "50mm" And dblFloorUValue > 0.5 Then
                    strFloorInsulationThickness = "150mm"
                ElseIf fFloorUValueKnown And dblFloorUValue > 0.5 Then
                    ' A known U-value above 0.5 is dropped in favour of a 150mm thickness, and the
                    ' flag is cleared so the thickness applies.
                    fFloorUValueKnown = False
                    strFloorInsulationThickness = "150mm"
                End If
            End If
        End If
    End Sub

    Private Sub Install_C(ByRef RE_Enhanced As RdSAP2009Data, ByVal strCylinderInsulationType As String, ByVal strCylinderInsulationThickness As String)
        'Cylinder Insulation
        RE_Enhanced.CylinderInsulationType = strCylinderInsulationType
        RE_Enhanced.CylinderInsulationThickness = strCylinderInsulationThickness
    End Sub

    Private Sub Install_D(ByRef RE_Enhanced As RdSAP2009Data)
        'Draught Stripping
        RE_Enhanced.PercentDraughtStripped = 100
        RE_Enhanced.ApplySecondaryGlazing = False
    End Sub

    Private Sub Install_E(ByRef RE_Normal As RdSAP2009Data, ByRef RE_Enhanced As RdSAP2009Data)
        'Low Energy Lighting
        RE_Enhanced.NoOfLEL = RE_Normal.NoOfLights
        RE_Enhanced.LELPercentage = 100
    End Sub

    Public Function InstallBiomassBoiler(ByRef RE_Enhanced As RdSAP2009Data, ByVal fAlternative As Boolean) As Boolean
        ' Returns True only if the connection opens and a reader opens for the row selected by the
        ' BoilerCode filter. Otherwise RE_Enhanced is left unchanged and the result is False.
        Dim drSQL As SqlDataReader = Nothing
        Dim strTable As String
        Dim strWhere As String


        InstallBiomassBoiler = False

        strTable = "991 RdSAP2009-Product_MH_SolidFuel_I"
        strWhere = "BoilerCode = 691001" 'Biomass Logs

        If sqlOpenConnection() Then
            If sqlOpenDR(drSQL, strTable, Nothing, strWhere, Nothing, 0L, 1) Then
                InstallBiomassBoiler = True
                ' The tariff set by SwitchHeatingSystemsImprovements is cleared, along with the
                ' old system.
                strElectricityTariff = Nothing
                'Automatic changes
                RE_Enhanced.NoOfHeatedRooms = RE_Enhanced.NoOfRooms


                'Set Replacement Boiler
                RE_Enhanced.PrimaryHeatingType1 = "Individual heating system"
                ' After all rooms are made heated above, the main system becomes an individual
                ' wood-log system from the solid-fuel database source.
                RE_Enhanced.PrimaryHeatingType2 = "Wood logs"
                RE_Enhanced.FuelCodePrimary = 20 'Wood logs
                RE_Enhanced.BoilerSelect = BOILER_SOURCE_DATABASE_SOLID_FUEL_I

                ' Manufacturer, model, version, efficiency and code are taken from the database
                ' row rather than fixed values.
                RE_Enhanced.BoilerManufacturer = drSQL("Brand")
                RE_Enhanced.BoilerModel = drSQL("Model")
                RE_Enhanced.BoilerVersion = drSQL("Version")
                RE_Enhanced.BoilerEfficiency = drSQL("Efficiency")
                RE_Enhanced.BoilerCode = drSQL("BoilerCode")
                RE_Enhanced.PrimaryHeatingType3 = s_NA
                RE_Enhanced.PrimaryHeatingType4 = s_NA

                RE_Enhanced.HeatingCodePrimary = 0

                RE_Enhanced.PrimaryHeatingControlType = "Programmer, room thermostat and TRVs"
                RE_Enhanced.HeatingCodeControls = 2106

                RE_Enhanced.FlueType = "Room Sealed"
                ' True only when the FanAssistance column equals "Yes", compared under the file's
                ' text comparison.
                RE_Enhanced.FanAssistedPresent = drSQL("FanAssistance") = "Yes"

                RE_Enhanced.PrimaryHeatingEmitterType = "Radiators"
                ' With this False, IsMeasureRecommended_T returns False for this data.
                RE_Enhanced.MainsGasAvailable = False

                'Attributes from Boiler Database
                RE_Enhanced.PrimaryHeatingGroup = 1

                'Set other fields
                RE_Enhanced.AutoFanAssisted = False
                ' The warm-air, automatic-fan and condensing settings from the previous system are
                ' reset.
                RE_Enhanced.NoOfWarmAir = 0
                RE_Enhanced.CondensingBoiler = False
                RE_Enhanced._MainType = drSQL("MainType")

                'Clear Community System
                RE_Enhanced._StoreType = s_NA

                ' Clears store volume, insulation type and thickness, along with the store type
                ' above.
                RE_Enhanced._StoreVolume = 0
                RE_Enhanced._StoreInsulationType = s_NA
                RE_Enhanced._StoreInsulationThickness = 0

                'If Secondary Heating has been assumed clear Secondary Heating
                If (RE_Enhanced.SecondaryHeatingType2 = "Portable electric htrs" Or fSecondaryHeatingAssumed) Then
                    ' Removes portable heaters, including those assumed in
                    ' SwitchHeatingSystemsImprovements, because the new main system heats every
                    ' room.
                    RE_Enhanced.SecondaryHeatingType1 = "None"
                    RE_Enhanced.SecondaryHeatingType2 = s_NA

                    If fHeatingSystemsSwitched And dblBoilerFraction2 > 0 Then
                        ' Puts back the second-system fraction that
                        ' SwitchHeatingSystemsImprovements saved before it changed the value.
                        RE_Enhanced.BoilerFraction_2 = dblBoilerFraction2
                    End If
                End If

                'Set Hot Water Tank and Timer Settings for when Hot Water is from Main System
                If fAlternative Then
                    ' Must run before WaterHeatingType is overwritten on the next line, because it
                    ' records whether dual immersion was present.
                    fSummerImmersionDual = (RE_Enhanced.WaterHeatingType = "Electric dual immersion")

                    RE_Enhanced.WaterHeatingType = "From main heating system"
                    RE_Enhanced.WaterHeatingFuel = "Wood logs"

                    If RE_Enhanced.CylinderSize = s_NA Then
                        ' A cylinder recorded as N/A gets a medium foam-insulated 50mm cylinder
                        ' with a cylinder thermostat and timer.
                        RE_Enhanced.CylinderSize = "Medium (131-170 litres)"
                        RE_Enhanced.OtherCylinderSize = 0
                        RE_Enhanced.CylinderInsulationType = "Foam"
                        RE_Enhanced.CylinderInsulationThickness = "50mm"

                        RE_Enhanced.CylinderStatPresent = True
                        RE_Enhanced._TimerPresent = True


                    ElseIf RE_Enhanced.CylinderSize = "No Access" Then
                        ' An inaccessible cylinder keeps its size but has no thermostat or timer.
                        ' Other sizes are left as they are.
                        RE_Enhanced.CylinderStatPresent = False
                        RE_Enhanced._TimerPresent = False

                    End If
                End If

                ' The reader is closed only on the success path. The connection is closed whenever
                ' it was opened.
                sqlCloseDR(drSQL)
            End If

            sqlCloseConnection()
        End If

    End Function

#End Region

End Class
