' Holds the working state of an RdSAP 2009 conversion, along with the helpers it uses: a
' ground-floor U-value formula, rules that pick an electricity tariff and a meter region, a
' fuel-code lookup in a prices table, and removal of one envelope from a SAP2009Data object. Many
' integer fields record where floors, walls, roofs, doors and windows sit, for the main building
' and for up to four extensions. These fields, together with the improvement, heating and
' exposed-floor flags, are shared by every run on the same instance.
' CalculateRDSAP2009_Initialise2 resets the counter, the improvement flags and the heating flags.
' CalculateRDSAP2009_Initialise resets the error location, the counters and every element index,
' so a stale index from an earlier dwelling stays in effect until it runs. Option Compare Text
' makes every string "=" below case-insensitive.
Option Compare Text

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

    ''' <summary>
    ''' Public count of window slots; it matches the twelve window index fields that
    ''' CalculateRDSAP2009_Initialise resets.
    ''' </summary>
    Public Const intNoOfWindows As Integer = 12
    Const lngFrameFactorAll As Double = 0.7

    ''' <summary>
    ''' Backing field of RDSAPcounter. CalculateRDSAP2009_Initialise2 sets it back to 0, but
    ''' CalculateRDSAP2009_Initialise does not.
    ''' </summary>
    Dim intRDSAPcounter As Integer

    Dim lngOrientationUnknown As Long = 1
    Dim lngOrientationNotNorth As Long = 11
    Dim lngOrientationNA As Long = 12

    Dim lngGlazingCodeWoodenDoor As Long = 228
    Dim lngGlazingCodeSingleGlazedWood As Long = 506
    Dim lngGlazingCodeDoubleGlazedUPVC As Long = 511
    Dim lngGlazingCodeTripleGlazedUPVC As Long = 513
    Dim lngGlazingCodeSecondaryGlazedUPVC As Long = 501


    ''' <summary>
    ''' Field name and page index of the last validation error, exposed through ErrorFieldNameRDSAP
    ''' and ErrorPageIndexRDSAP. CalculateRDSAP2009_Initialise clears both.
    ''' </summary>
    Dim strErrorFieldNameRDSAP As String = Nothing
    ''' <summary>
    ''' Assigning Nothing to a Long gives its default value, so this starts at 0, the same value
    ''' Initialise resets it to.
    ''' </summary>
    Dim lngErrorPageIndexRDSAP As Long = Nothing

    ''' <summary>
    ''' Starts at s_NA and is restored to s_NA by CalculateRDSAP2009_Initialise2. It is readable and
    ''' writable from outside through ErrorImprovementMeasureRDSAP.
    ''' </summary>
    Dim strImprovementMeasure As String = s_NA
    ''' <summary>
    ''' The heating and improvement flags, the boiler fraction and the tariff all return to these
    ''' declared defaults in CalculateRDSAP2009_Initialise2.
    ''' </summary>
    Dim fSecondaryHeatingAssumed As Boolean = False
    Dim fHeatingSystemsSwitched As Boolean = False
    Dim dblBoilerFraction2 As Double = 0
    Dim strElectricityTariff As String = Nothing
    Dim fCalculateImprovements As Boolean = False
    Dim fImprovementMeasureS As Boolean = False

    Dim fMergeRoofRooms As Boolean = False

    Dim fSummerImmersionDual As Boolean = False

    Dim strPrimaryHeatingType2 As String = Nothing


    ''' <summary>
    ''' Running counts of envelope elements, openings and window instances. Only
    ''' CalculateRDSAP2009_Initialise zeroes them.
    ''' </summary>
    Dim intEnvCount As Integer = 0
    Dim intOpeningCount As Integer = 0
    Dim intWindowInstance As Integer = 0

    ''' <summary>
    ''' Both reset routines clear this flag and the five exposed-floor flags below, so either
    ''' routine alone gives a fresh start for them.
    ''' </summary>
    Dim fIndexesAdjusted As Boolean = False


    Dim fExposedFloorMain As Boolean = False
    Dim fExposedFloorExtension1 As Boolean = False
    Dim fExposedFloorExtension2 As Boolean = False
    Dim fExposedFloorExtension3 As Boolean = False
    Dim fExposedFloorExtension4 As Boolean = False


    ''' <summary>
    ''' Index fields for the main building's floors. Every index starts at 0 and is set back to 0 by
    ''' CalculateRDSAP2009_Initialise, so 0 is the value an index holds before it has been assigned.
    ''' </summary>
    Dim intGroundFloorIndex As Integer = 0
    Dim intExposedFloorIndex As Integer = 0
    Dim intFirstFloorIndex As Integer = 0
    Dim intSecondFloorIndex As Integer = 0
    Dim intThirdFloorIndex As Integer = 0
    Dim intFourthFloorIndex As Integer = 0
    Dim intFifthFloorIndex As Integer = 0
    Dim intSixthFloorIndex As Integer = 0
    Dim intSeventhFloorIndex As Integer = 0

    ''' <summary>
    ''' The same floor index set is repeated for extensions 1 to 4, with the extension number in the
    ''' field name.
    ''' </summary>
    Dim intGroundFloorExtensionIndex As Integer = 0
    Dim intExposedFloorExtensionIndex As Integer = 0
    Dim intFirstFloorExtensionIndex As Integer = 0
    Dim intSecondFloorExtensionIndex As Integer = 0
    Dim intThirdFloorExtensionIndex As Integer = 0
    Dim intFourthFloorExtensionIndex As Integer = 0
    Dim intFifthFloorExtensionIndex As Integer = 0
    Dim intSixthFloorExtensionIndex As Integer = 0
    Dim intSeventhFloorExtensionIndex As Integer = 0

    Dim intGroundFloorExtension2Index As Integer = 0
    Dim intExposedFloorExtension2Index As Integer = 0
    Dim intFirstFloorExtension2Index As Integer = 0
    Dim intSecondFloorExtension2Index As Integer = 0
    Dim intThirdFloorExtension2Index As Integer = 0
    Dim intFourthFloorExtension2Index As Integer = 0
    Dim intFifthFloorExtension2Index As Integer = 0
    Dim intSixthFloorExtension2Index As Integer = 0
    Dim intSeventhFloorExtension2Index As Integer = 0

    Dim intGroundFloorExtension3Index As Integer = 0
    Dim intExposedFloorExtension3Index As Integer = 0
    Dim intFirstFloorExtension3Index As Integer = 0
    Dim intSecondFloorExtension3Index As Integer = 0
    Dim intThirdFloorExtension3Index As Integer = 0
    Dim intFourthFloorExtension3Index As Integer = 0
    Dim intFifthFloorExtension3Index As Integer = 0
    Dim intSixthFloorExtension3Index As Integer = 0
    Dim intSeventhFloorExtension3Index As Integer = 0

    Dim intGroundFloorExtension4Index As Integer = 0
    Dim intExposedFloorExtension4Index As Integer = 0
    Dim intFirstFloorExtension4Index As Integer = 0
    Dim intSecondFloorExtension4Index As Integer = 0
    Dim intThirdFloorExtension4Index As Integer = 0
    Dim intFourthFloorExtension4Index As Integer = 0
    Dim intFifthFloorExtension4Index As Integer = 0
    Dim intSixthFloorExtension4Index As Integer = 0
    Dim intSeventhFloorExtension4Index As Integer = 0

    ''' <summary>
    ''' Room-in-roof element indexes (floor, walls, stud walls, gable walls, ceilings) for the main
    ''' building. Parallel sets follow for each extension.
    ''' </summary>
    Dim intRoofFloorIndex As Integer = 0
    Dim intRoofWallIndex As Integer = 0
    Dim intRoofWall2Index As Integer = 0
    Dim intRoofStudWallIndex As Integer = 0
    Dim intRoofStudWall2Index As Integer = 0
    Dim intRoofGableWallIndex As Integer = 0
    Dim intRoofGableWall2Index As Integer = 0
    Dim intRoofCeilingIndex As Integer = 0
    Dim intRoofCeiling2Index As Integer = 0

    Dim intRoofFloorExtensionIndex As Integer = 0
    Dim intRoofWallExtensionIndex As Integer = 0
    Dim intRoofWall2ExtensionIndex As Integer = 0
    Dim intRoofStudWallExtensionIndex As Integer = 0
    Dim intRoofStudWall2ExtensionIndex As Integer = 0
    Dim intRoofGableWallExtensionIndex As Integer = 0
    Dim intRoofGableWall2ExtensionIndex As Integer = 0
    Dim intRoofCeilingExtensionIndex As Integer = 0
    Dim intRoofCeiling2ExtensionIndex As Integer = 0

    Dim intRoofFloorExtension2Index As Integer = 0
    Dim intRoofWallExtension2Index As Integer = 0
    Dim intRoofWall2Extension2Index As Integer = 0
    Dim intRoofStudWallExtension2Index As Integer = 0
    Dim intRoofStudWall2Extension2Index As Integer = 0
    Dim intRoofGableWallExtension2Index As Integer = 0
    Dim intRoofGableWall2Extension2Index As Integer = 0
    Dim intRoofCeilingExtension2Index As Integer = 0
    Dim intRoofCeiling2Extension2Index As Integer = 0

    Dim intRoofFloorExtension3Index As Integer = 0
    Dim intRoofWallExtension3Index As Integer = 0
    Dim intRoofWall2Extension3Index As Integer = 0
    Dim intRoofStudWallExtension3Index As Integer = 0
    Dim intRoofStudWall2Extension3Index As Integer = 0
    Dim intRoofGableWallExtension3Index As Integer = 0
    Dim intRoofGableWall2Extension3Index As Integer = 0
    Dim intRoofCeilingExtension3Index As Integer = 0
    Dim intRoofCeiling2Extension3Index As Integer = 0

    Dim intRoofFloorExtension4Index As Integer = 0
    Dim intRoofWall2Extension4Index As Integer = 0
    Dim intRoofStudWallExtension4Index As Integer = 0
    Dim intRoofStudWall2Extension4Index As Integer = 0
    Dim intRoofGableWallExtension4Index As Integer = 0
    Dim intRoofGableWall2Extension4Index As Integer = 0
    Dim intRoofWallExtension4Index As Integer = 0
    Dim intRoofCeilingExtension4Index As Integer = 0
    Dim intRoofCeiling2Extension4Index As Integer = 0


    ''' <summary>
    ''' Indexes for corridor wall and conservatory elements. These have no per-extension copies.
    ''' </summary>
    Dim intCorridorWallIndex As Integer = 0
    Dim intConservatoryFloorIndex As Integer = 0
    Dim intConservatoryWallIndex As Integer = 0
    Dim intConservatoryRoofIndex As Integer = 0

    ''' <summary>
    ''' Main wall index per building part, with an Alt set below holding a second wall index for
    ''' each part.
    ''' </summary>
    Dim intWall1Index As Integer = 0
    Dim intWall1ExtensionIndex As Integer = 0
    Dim intWall1Extension2Index As Integer = 0
    Dim intWall1Extension3Index As Integer = 0
    Dim intWall1Extension4Index As Integer = 0

    Dim intWall1AltIndex As Integer = 0
    Dim intWall1ExtensionAltIndex As Integer = 0
    Dim intWall1Extension2AltIndex As Integer = 0
    Dim intWall1Extension3AltIndex As Integer = 0
    Dim intWall1Extension4AltIndex As Integer = 0

    Dim intRoof1Index As Integer = 0 ' room-in-roof + flat ceilings
    Dim intRoof1ExtensionIndex As Integer = 0 ' room-in-roof + flat ceilings
    Dim intRoof1Extension2Index As Integer = 0 ' room-in-roof + flat ceilings
    Dim intRoof1Extension3Index As Integer = 0 ' room-in-roof + flat ceilings
    Dim intRoof1Extension4Index As Integer = 0 ' room-in-roof + flat ceilings

    ''' <summary>
    ''' Door indexes. The window indexes for the main building are reset alongside these in
    ''' CalculateRDSAP2009_Initialise, while extensions keep only two window indexes each.
    ''' </summary>
    Dim intDoorIndex As Integer = 0
    Dim intInsulatedDoorIndex As Integer = 0

    Dim intWindow1ExtensionIndex As Integer = 0
    Dim intWindow2ExtensionIndex As Integer = 0

    Dim intWindow1Extension2Index As Integer = 0
    Dim intWindow2Extension2Index As Integer = 0

    Dim intWindow1Extension3Index As Integer = 0
    Dim intWindow2Extension3Index As Integer = 0

    Dim intWindow1Extension4Index As Integer = 0
    Dim intWindow2Extension4Index As Integer = 0

    ''' <summary>
    ''' Only CalculateRDSAP2009_Initialise resets this to False, so CalculateRDSAP2009_Initialise2
    ''' leaves it unchanged.
    ''' </summary>
    Dim fWelshEPC As Boolean = False

    Public Property RDSAPcounter() As Integer
        Get
            Return intRDSAPcounter
        End Get
        Set(ByVal value As Integer)
            intRDSAPcounter = value
        End Set
    End Property

    Public Property ErrorFieldNameRDSAP() As String
        Get
            Return strErrorFieldNameRDSAP
        End Get
        Set(ByVal value As String)
            strErrorFieldNameRDSAP = value
        End Set
    End Property

    Public Property ErrorPageIndexRDSAP() As Long
        Get
            Return lngErrorPageIndexRDSAP
        End Get
        Set(ByVal value As Long)
            lngErrorPageIndexRDSAP = value
        End Set
    End Property

    Public Property ErrorImprovementMeasureRDSAP() As String
        Get
            Return strImprovementMeasure
        End Get
        Set(ByVal value As String)
            strImprovementMeasure = value
        End Set
    End Property

    ''' <summary>
    ''' Exact match against five community-scheme heating names. It is case-insensitive because of
    ''' Option Compare Text, and it returns False for Nothing or for any other text, e.g. "Community
    ''' scheme - biomass".
    ''' </summary>
    Public Function RDIsCommunity(ByVal strType As String) As Boolean
        Return strType = "Community scheme - boilers" Or strType = "Community scheme - heat pump" Or strType = "Community scheme - CHP" Or strType = "Community scheme - waste heat" Or strType = "Community scheme - geothermal"
    End Function

    ''' <summary>
    ''' Returns a floor U-value rounded to two decimals; dblPerimeter must be positive, since zero
    ''' makes B infinite in Double arithmetic. CBool(fInsulated) throws InvalidCastException for
    ''' text that is not a Boolean. IIf evaluates both branches, so Val runs even for uninsulated
    ''' floors and yields 0 for non-numeric text. Insulation resistance is thickness in mm divided
    ''' by 1000 and by 0.035, so "100" gives Rins of about 2.857.
    ''' </summary>
    Private Function CalculateGroundFloorUValue(ByVal fInsulated As String, ByVal strInsulationThickness As String, ByVal dblArea As Double, ByVal dblPerimeter As Double, ByVal fSuspendedFloorPresent As Boolean, ByVal dblWallThickness As Double) As Double
        Dim dblB As Double
        Dim dblRins As Double = CDbl(IIf(CBool(fInsulated), 0.001 * Val(strInsulationThickness) / 0.035, 0))
        Dim dblUValue, dblDt, dblDg, dblUg, dblUx As Double

        ' A wall thickness of 0 means not supplied, and 0.225 is used instead.
        If dblWallThickness = 0 Then dblWallThickness = 0.225

        ' Solid floor. Example: area 50, perimeter 30, 100 mm insulation and default wall give B =
        ' 3.333 and dt = 0.225 + 1.5 × (0.21 + 2.857) = 4.825. Since dt >= B, the result is 1.5 /
        ' (0.457 × 3.333 + 4.825) = 0.236, rounded to 0.24.
        If Not fSuspendedFloorPresent Then
            dblDt = dblWallThickness + 1.5 * (0.17 + dblRins + 0.04)
            dblB = 2 * (dblArea / dblPerimeter)
            ' Thin floors relative to B take the first formula, and thicker or well-insulated
            ' floors take the second. Uninsulated with a default wall gives dt = 0.54, which is
            ' below B for any B above 0.54.
            If dblDt < dblB Then
                dblUValue = 3 * LN(Math.PI * dblB / dblDt + 1) / (Math.PI * dblB + dblDt)
            Else
                dblUValue = 1.5 / (0.457 * dblB + dblDt)
            End If
        Else
            dblDg = dblWallThickness + 0.31500000000000006
            dblB = 2 * (dblArea / dblPerimeter)
            dblUg = 3 * LN(Math.PI * dblB / dblDg + 1) / (Math.PI * dblB + dblDg)
            ' Both constant terms are divided by B, so this equals 1.9875 / B. For B = 3.333 that
            ' is about 0.596.
            dblUx = 0.8999999999999999 / dblB + 1.0875000000000001 / dblB
            ' Insulation and the fixed surface resistances are added in series to the inverse of
            ' the combined Ug + Ux conductance.
            dblUValue = 1 / (0.34 + dblRins + 0.2 + 1 / (dblUg + dblUx))
        End If

        ' Math.Round with no mode uses banker's rounding, so an exact midpoint goes to the even
        ' second decimal.
        dblUValue = Math.Round(dblUValue, 2)
        Return dblUValue
    End Function

    ''' <summary>
    ''' Resets the counter and the run-level improvement and heating state. It does not touch
    ''' element indexes, envelope counters, error fields or fWelshEPC, which belong to
    ''' CalculateRDSAP2009_Initialise.
    ''' </summary>
    Public Sub CalculateRDSAP2009_Initialise2()
        intRDSAPcounter = 0
        strImprovementMeasure = s_NA
        fSecondaryHeatingAssumed = False
        fHeatingSystemsSwitched = False
        fImprovementMeasureS = False
        dblBoilerFraction2 = 0
        strElectricityTariff = Nothing
        fCalculateImprovements = False
        fMergeRoofRooms = False
        fSummerImmersionDual = False
        strPrimaryHeatingType2 = Nothing
        fIndexesAdjusted = False
        fExposedFloorMain = False
        fExposedFloorExtension1 = False
        fExposedFloorExtension2 = False
        fExposedFloorExtension3 = False
        fExposedFloorExtension4 = False
    End Sub

    ''' <summary>
    ''' Resets error location, envelope and opening counters, and every element index for the main
    ''' building, the extensions, the conservatory and the windows. It does not reset
    ''' strImprovementMeasure or the heating flags, which CalculateRDSAP2009_Initialise2 handles.
    ''' </summary>
    Public Sub CalculateRDSAP2009_Initialise()
        strErrorFieldNameRDSAP = Nothing
        lngErrorPageIndexRDSAP = 0
        intEnvCount = 0
        intOpeningCount = 0
        intWindowInstance = 0
        fIndexesAdjusted = False
        fExposedFloorMain = False
        fExposedFloorExtension1 = False
        fExposedFloorExtension2 = False
        fExposedFloorExtension3 = False
        fExposedFloorExtension4 = False

        intGroundFloorIndex = 0
        intExposedFloorIndex = 0
        intFirstFloorIndex = 0
        intSecondFloorIndex = 0
        intThirdFloorIndex = 0
        intFourthFloorIndex = 0
        intFifthFloorIndex = 0
        intSixthFloorIndex = 0
        intSeventhFloorIndex = 0

        intGroundFloorExtensionIndex = 0
        intExposedFloorExtensionIndex = 0
        intFirstFloorExtensionIndex = 0
        intSecondFloorExtensionIndex = 0
        intThirdFloorExtensionIndex = 0
        intFourthFloorExtensionIndex = 0
        intFifthFloorExtensionIndex = 0
        intSixthFloorExtensionIndex = 0
        intSeventhFloorExtensionIndex = 0

        intGroundFloorExtension2Index = 0
        intExposedFloorExtension2Index = 0
        intFirstFloorExtension2Index = 0
        intSecondFloorExtension2Index = 0
        intThirdFloorExtension2Index = 0
        intFourthFloorExtension2Index = 0
        intFifthFloorExtension2Index = 0
        intSixthFloorExtension2Index = 0
        intSeventhFloorExtension2Index = 0

        intGroundFloorExtension3Index = 0
        intExposedFloorExtension3Index = 0
        intFirstFloorExtension3Index = 0
        intSecondFloorExtension3Index = 0
        intThirdFloorExtension3Index = 0
        intFourthFloorExtension3Index = 0
        intFifthFloorExtension3Index = 0
        intSixthFloorExtension3Index = 0
        intSeventhFloorExtension3Index = 0

        intGroundFloorExtension4Index = 0
        intExposedFloorExtension4Index = 0
        intFirstFloorExtension4Index = 0
        intSecondFloorExtension4Index = 0
        intThirdFloorExtension4Index = 0
        intFourthFloorExtension4Index = 0
        intFifthFloorExtension4Index = 0
        intSixthFloorExtension4Index = 0
        intSeventhFloorExtension4Index = 0

        intRoofFloorIndex = 0
        intRoofWallIndex = 0
        intRoofWall2Index = 0
        intRoofStudWallIndex = 0
        intRoofStudWall2Index = 0
        intRoofGableWallIndex = 0
        intRoofGableWall2Index = 0
        intRoofCeilingIndex = 0
        intRoofCeiling2Index = 0

        intRoofFloorExtensionIndex = 0
        intRoofWallExtensionIndex = 0
        intRoofWall2ExtensionIndex = 0
        intRoofStudWallExtensionIndex = 0
        intRoofStudWall2ExtensionIndex = 0
        intRoofGableWallExtensionIndex = 0
        intRoofGableWall2ExtensionIndex = 0
        intRoofCeilingExtensionIndex = 0
        intRoofCeiling2ExtensionIndex = 0

        intRoofFloorExtension2Index = 0
        intRoofWallExtension2Index = 0
        intRoofWall2Extension2Index = 0
        intRoofStudWallExtension2Index = 0
        intRoofStudWall2Extension2Index = 0
        intRoofGableWallExtension2Index = 0
        intRoofGableWall2Extension2Index = 0
        intRoofCeilingExtension2Index = 0
        intRoofCeiling2Extension2Index = 0

        intRoofFloorExtension3Index = 0
        intRoofWallExtension3Index = 0
        intRoofWall2Extension3Index = 0
        intRoofStudWallExtension3Index = 0
        intRoofStudWall2Extension3Index = 0
        intRoofGableWallExtension3Index = 0
        intRoofGableWall2Extension3Index = 0
        intRoofCeilingExtension3Index = 0
        intRoofCeiling2Extension3Index = 0

        intRoofFloorExtension4Index = 0
        intRoofWallExtension4Index = 0
        intRoofWall2Extension4Index = 0
        intRoofStudWallExtension4Index = 0
        intRoofStudWall2Extension4Index = 0
        intRoofGableWallExtension4Index = 0
        intRoofGableWall2Extension4Index = 0
        intRoofCeilingExtension4Index = 0
        intRoofCeiling2Extension4Index = 0

        intCorridorWallIndex = 0
        intConservatoryFloorIndex = 0
        intConservatoryWallIndex = 0
        intConservatoryRoofIndex = 0

        intWall1Index = 0
        intWall1ExtensionIndex = 0
        intWall1Extension2Index = 0
        intWall1Extension3Index = 0
        intWall1Extension4Index = 0

        intWall1AltIndex = 0
        intWall1ExtensionAltIndex = 0
        intWall1Extension2AltIndex = 0
        intWall1Extension3AltIndex = 0
        intWall1Extension4AltIndex = 0

        intRoof1Index = 0
        intRoof1ExtensionIndex = 0
        intRoof1Extension2Index = 0
        intRoof1Extension3Index = 0
        intRoof1Extension4Index = 0

        intDoorIndex = 0
        intInsulatedDoorIndex = 0
        intWindow1Index = 0
        intWindow2Index = 0
        intWindow3Index = 0
        intWindow4Index = 0
        intWindow5Index = 0
        intWindow6Index = 0
        intWindow7Index = 0
        intWindow8Index = 0
        intWindow9Index = 0
        intWindow10Index = 0
        intWindow11Index = 0
        intWindow12Index = 0

        intWindow1ExtensionIndex = 0
        intWindow2ExtensionIndex = 0

        intWindow1Extension2Index = 0
        intWindow2Extension2Index = 0

        intWindow1Extension3Index = 0
        intWindow2Extension3Index = 0

        intWindow1Extension4Index = 0
        intWindow2Extension4Index = 0

        fWelshEPC = False
    End Sub

    ''' <summary>
    ''' Converts RdSAP input into full SAP data by running CalculateRDSAP2009 as a SAP-type
    ''' calculation. The results object is local and discarded, so only objData reaches the caller.
    ''' </summary>
    Public Sub ConvertRDSAP2009(ByRef objRdData As SAP2009Calculations.RdSAP2009Data, ByRef objData As SAP2009Calculations.SAP2009Data)
        Dim objResults As SAP2009Calculations.SAP2009XMLresults = Nothing
        ' Clearing objData first means the caller's variable holds Nothing unless the calculation
        ' assigns a new object.
        objData = Nothing
        CalculateRDSAP2009(objRdData, objData, objResults, SAP2009Calculations.sapCalculationType.sapCalculationType_SAP, False, 0, Nothing, True, False)
    End Sub

    ''' <summary>
    ''' Chooses a tariff name from the meter type and the heating descriptions of up to two systems.
    ''' The first matching branch wins, and each test checks both systems through "Or", which
    ''' evaluates every call. Example: meter "Dual" with "Electric room htrs" gives Tariff_10, while
    ''' meter "Dual" with no matching heating gives Tariff_7.
    ''' </summary>
    Public Function RDGetElectricityTariff(ByVal strMeterType As String, Optional ByVal strBoilerSelect As String = Nothing, Optional ByVal strPrimaryHeatingType3 As String = Nothing, Optional ByVal strPrimaryHeatingType4 As String = Nothing, Optional ByVal strBoilerSelect_2 As String = Nothing, Optional ByVal strPrimaryHeatingType3_2 As String = Nothing, Optional ByVal strPrimaryHeatingType4_2 As String = Nothing, Optional ByVal strHeatSource As String = Nothing) As String
        Dim strTariff As String = Nothing

        ' Dual meters and unknown meters share the heating-based rules. Any other meter type only
        ' selects between Tariff_24 and standard.
        If strMeterType = "Dual" Or strMeterType = DistributionLossSource_Unknown Then
            ' CPSU types are tested before storage heaters, so a CPSU wins Tariff_10 even when the
            ' other system has off-peak storage radiators.
            If IsMH_ElectricCPSU(strPrimaryHeatingType4) Or IsMH_ElectricCPSU(strPrimaryHeatingType4_2) Then
                strTariff = Tariff_10
            ElseIf strPrimaryHeatingType3 = "Storage rads off peak" Or strPrimaryHeatingType3_2 = "Storage rads off peak" Then
                strTariff = Tariff_7
            ElseIf (strPrimaryHeatingType3 = "Boiler" And (strPrimaryHeatingType4 = "Dry core boiler, heated space" Or strPrimaryHeatingType4 = "Water storage boiler, heated space")) Or (strPrimaryHeatingType3_2 = "Boiler" And (strPrimaryHeatingType4_2 = "Dry core boiler, heated space" Or strPrimaryHeatingType4_2 = "Water storage boiler, heated space")) Then
                strTariff = Tariff_7
            ElseIf (strPrimaryHeatingType3 = "Electric underfloor htg" And (strPrimaryHeatingType4 = "In concrete slab" Or strPrimaryHeatingType4 = "Integrated")) Or (strPrimaryHeatingType3_2 = "Electric underfloor htg" And (strPrimaryHeatingType4_2 = "In concrete slab" Or strPrimaryHeatingType4_2 = "Integrated")) Then
                strTariff = Tariff_7
            ElseIf IsMH_DirectActingElectricBoiler(strPrimaryHeatingType4) Or IsMH_DirectActingElectricBoiler(strPrimaryHeatingType4_2) Then
                strTariff = Tariff_10
            ElseIf IsMH_HeatPump(strPrimaryHeatingType3) Or IsMH_HeatPump(strPrimaryHeatingType3_2) Then
                strTariff = Tariff_10
            ElseIf IsBoilerEfficiencySourceDatabase_HeatPump(strBoilerSelect) Or IsBoilerEfficiencySourceDatabase_HeatPump(strBoilerSelect_2) Then
                If strMeterType = "Dual" Then
                    strTariff = Tariff_10
                ElseIf strHeatSource = "Ground" Or strHeatSource = "Water" Then
                    strTariff = Tariff_10
                Else
                    strTariff = Tariff_Standard
                End If
            Else
                ' Fallback: room heaters get Tariff_10 on either meter. Otherwise a dual meter
                ' defaults to Tariff_7 and an unknown meter to the standard tariff.
                If strPrimaryHeatingType3 = "Electric room htrs" Or strPrimaryHeatingType3_2 = "Electric room htrs" Then
                    strTariff = Tariff_10
                ElseIf strMeterType = "Dual" Then
                    strTariff = Tariff_7
                Else
                    strTariff = Tariff_Standard
                End If
            End If
        Else
            ' Any meter text other than Tariff_24, including Nothing, falls to the standard
            ' tariff.
            If strMeterType = Tariff_24 Then
                strTariff = Tariff_24
            Else
                strTariff = Tariff_Standard
            End If
        End If

        Return strTariff
    End Function

    ''' <summary>
    ''' True for Scotland, or for England and Wales when the second region is Borders. Both checks
    ''' are case-insensitive under Option Compare Text.
    ''' </summary>
    Public Function RDMeterType24Hour(ByVal strRegion As String, ByVal strRegion2 As String) As Boolean
        Return strRegion = "Scotland" Or (strRegion = "England and Wales" And strRegion2 = "Borders")
    End Function

    ''' <summary>
    ''' Looks up the fuel code for the main heating from the meter type alone. The parameter
    ''' strPrimaryHeatingType2 hides the field of the same name, so only the argument value is used
    ''' here.
    ''' </summary>
    Private Function RDGetFuelCodePrimary(ByVal strMeterType As String, ByVal strPrimaryHeatingType2 As String) As Long
        Dim lngFuelCode As Long
        Dim objValue As Object = Nothing
        lngFuelCode = 0
        Dim strWhere, strField, strFuelType, strTable As String
        ' Only the meter type is supplied, so no heating-specific details take part in choosing
        ' the tariff.
        Dim strTariff As String = RDGetElectricityTariff(strMeterType, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        strFuelType = GetPrimaryFuelType(strTariff, strPrimaryHeatingType2)

        ' Three fuel names are rewritten to their community-scheme labels before lookup, e.g.
        ' "Biomass" becomes "Community scheme - biomass". Other names are looked up unchanged.
        If strFuelType = "Household waste" Then
            strFuelType = "Community scheme - waste combustion"
        ElseIf strFuelType = "Biomass" Then
            strFuelType = "Community scheme - biomass"
        ElseIf strFuelType = "Biogas (landfill)" Then
            strFuelType = "Community scheme - biogas"
        End If

        strTable = "991 RdSAP2009-Product_FuelPrices"
        strField = "FuelCode"
        strWhere = "FuelType = " & sqlText(strFuelType)
        ' If no row matches, lngFuelCode keeps its initial value of 0, and the caller receives 0.
        If sqlFindField(strTable, strField, objValue, strWhere, Nothing) Then lngFuelCode = CLng(objValue)

        ' Logs the final fuel type after remapping at Info level through NLog.
        NLog.LogManager.GetCurrentClassLogger.Info("FuelType = " & strFuelType)
        Return lngFuelCode
    End Function

    ''' <summary>
    ''' Removes the envelope at a zero-based position by copying every other element into a new
    ''' array. Later envelopes shift down by one, so any stored envelope positions after
    ''' intDeleteIndex point one place too far afterwards. An index outside the array removes
    ''' nothing.
    ''' </summary>
    Private Sub RDDeleteEnvelope(ByRef objData As SAP2009Calculations.SAP2009Data, ByVal intDeleteIndex As Integer)
        Dim arrEnvelopes() As SAP2009Calculations.SAP2009Data_Envelopes = Nothing
        Dim intIndex As Integer = 0
        Dim intCount As Integer = 0

        ' For Each over a Nothing Envelopes array throws NullReferenceException, so the caller
        ' needs an existing array.
        For Each objEnvelope As SAP2009Calculations.SAP2009Data_Envelopes In objData.Envelopes
            If Not intIndex = intDeleteIndex Then
                ' The array grows by one slot for each kept element, which keeps the original
                ' order.
                ReDim Preserve arrEnvelopes(intCount)
                arrEnvelopes(intCount) = objEnvelope
                intCount += 1
            End If
            intIndex += 1
        Next

        ' When the only envelope is deleted, arrEnvelopes is still Nothing, so Envelopes becomes
        ' Nothing rather than an empty array.
        objData.Envelopes = arrEnvelopes
    End Sub
End Class
