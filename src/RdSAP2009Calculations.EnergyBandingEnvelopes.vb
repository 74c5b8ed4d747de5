' Builds and trims the lists of wall, roof and floor elements held on an SAP2009EnergyBanding, and
' produces display text for wall constructions. Each type is stored as seven parallel arrays
' (element, description, U-value, cost rating, CO2 rating, area, name) plus an info string.
' AddEnvelope appends to these arrays. MergeEnvelopes folds elements with equal descriptions into
' one area-weighted entry, and DeleteExcessEnvelopes drops small elements and caps the count at
' three. Both of these use DeleteElement to remove one index from all seven arrays together, and
' they append a reason for each change to the info string. GetWallDescription builds English or
' Welsh text, switched by fWelshEPC, and with Option Compare Text set, every string test here
' ignores case, including the type names and the description matching.
Option Compare Text

Imports System.Math

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

    ''' <summary>
    ''' Appends one element to the parallel arrays of the chosen type. intIndex is ByRef and is
    ''' advanced before use, so it always holds the last used index. A caller starting it at -1 gets
    ''' the first element at 0, and each call grows all seven arrays with ReDim Preserve to intIndex
    ''' + 1 entries. The CO2 rating array is filled from intCostRating, so both rating arrays hold
    ''' the same number.
    ''' </summary>
    Private Sub RDCalculateEnergyBanding_AddEnvelope(ByRef EnergyBanding As SAP2009EnergyBanding, ByRef intIndex As Integer, _
                                                     ByVal strType As String, ByVal strElement As String, ByVal strDescription As String, ByVal dblUValue As Double, _
                                                     ByVal intCostRating As Integer, ByVal dblArea As Double, ByVal strName As String)
        ' Add Element to Array
        intIndex += 1
        ' Only "Wall", "Roof" and "Floor" store anything, matched without regard to case.
        If strType = "Wall" Then
            ReDim Preserve EnergyBanding.RdWallsElement(intIndex), EnergyBanding.RdWallsDescription(intIndex), EnergyBanding.RdWallsUValue(intIndex)
            ReDim Preserve EnergyBanding.RdWallsCostRating(intIndex), EnergyBanding.RdWallsCO2Rating(intIndex), EnergyBanding.RdWallsArea(intIndex), EnergyBanding._RdWallsName(intIndex)
            EnergyBanding.RdWallsElement(intIndex) = strElement
            EnergyBanding.RdWallsDescription(intIndex) = strDescription
            EnergyBanding.RdWallsUValue(intIndex) = dblUValue
            EnergyBanding.RdWallsCostRating(intIndex) = intCostRating
            EnergyBanding.RdWallsCO2Rating(intIndex) = intCostRating
            EnergyBanding.RdWallsArea(intIndex) = dblArea
            EnergyBanding._RdWallsName(intIndex) = strName
        ElseIf strType = "Roof" Then
            ReDim Preserve EnergyBanding.RdRoofElement(intIndex), EnergyBanding.RdRoofDescription(intIndex), EnergyBanding.RdRoofUValue(intIndex)
            ReDim Preserve EnergyBanding.RdRoofCostRating(intIndex), EnergyBanding.RdRoofCO2Rating(intIndex), EnergyBanding.RdRoofArea(intIndex), EnergyBanding._RdRoofName(intIndex)
            EnergyBanding.RdRoofElement(intIndex) = strElement
            EnergyBanding.RdRoofDescription(intIndex) = strDescription
            EnergyBanding.RdRoofUValue(intIndex) = dblUValue
            EnergyBanding.RdRoofCostRating(intIndex) = intCostRating
            EnergyBanding.RdRoofCO2Rating(intIndex) = intCostRating
            EnergyBanding.RdRoofArea(intIndex) = dblArea
            EnergyBanding._RdRoofName(intIndex) = strName
        ElseIf strType = "Floor" Then
            ReDim Preserve EnergyBanding.RdFloorElement(intIndex), EnergyBanding.RdFloorDescription(intIndex), EnergyBanding.RdFloorUValue(intIndex)
            ReDim Preserve EnergyBanding.RdFloorCostRating(intIndex), EnergyBanding.RdFloorCO2Rating(intIndex), EnergyBanding.RdFloorArea(intIndex), EnergyBanding._RdFloorName(intIndex)
            EnergyBanding.RdFloorElement(intIndex) = strElement
            EnergyBanding.RdFloorDescription(intIndex) = strDescription
            EnergyBanding.RdFloorUValue(intIndex) = dblUValue
            EnergyBanding.RdFloorCostRating(intIndex) = intCostRating
            EnergyBanding.RdFloorCO2Rating(intIndex) = intCostRating
            EnergyBanding.RdFloorArea(intIndex) = dblArea
            EnergyBanding._RdFloorName(intIndex) = strName
        End If

    End Sub

    ''' <summary>
    ''' Combines the elements of one type whose descriptions are equal into the first of them,
    ''' summing their areas and area-weighting their U-values. A reason is logged for each merge,
    ''' and the emptied entries are then removed. Any strType other than Wall or Roof is handled as
    ''' Floor, both when reading and when writing back.
    ''' </summary>
    Private Sub RDCalculateEnergyBanding_MergeEnvelopes(ByRef EnergyBanding As SAP2009EnergyBanding, ByVal strType As String)
        Dim strElements(), strDescriptions(), strName(), strInfo As String, dblUValues(), dblAreas(), dblAreaTmp, dblUCalcTmp As Double
        Dim intCostRatings(), intCO2Ratings() As Integer, I, j, cntProperty, x, y As Integer
        Dim sz As String = Nothing
        If strType = "Wall" Then
            ' Array variables copy references, so clearing entries below changes the arrays on
            ' EnergyBanding directly until DeleteElement swaps in new arrays. The write-back at
            ' the end stores whichever arrays are current.
            strElements = EnergyBanding.RdWallsElement : strDescriptions = EnergyBanding.RdWallsDescription : dblUValues = EnergyBanding.RdWallsUValue
            intCostRatings = EnergyBanding.RdWallsCostRating : intCO2Ratings = EnergyBanding.RdWallsCO2Rating : dblAreas = EnergyBanding.RdWallsArea
            strName = EnergyBanding._RdWallsName : strInfo = EnergyBanding._RdWallsInfo
        ElseIf strType = "Roof" Then
            strElements = EnergyBanding.RdRoofElement : strDescriptions = EnergyBanding.RdRoofDescription : dblUValues = EnergyBanding.RdRoofUValue
            intCostRatings = EnergyBanding.RdRoofCostRating : intCO2Ratings = EnergyBanding.RdRoofCO2Rating : dblAreas = EnergyBanding.RdRoofArea
            strName = EnergyBanding._RdRoofName : strInfo = EnergyBanding._RdRoofInfo
        Else
            strElements = EnergyBanding.RdFloorElement : strDescriptions = EnergyBanding.RdFloorDescription : dblUValues = EnergyBanding.RdFloorUValue
            intCostRatings = EnergyBanding.RdFloorCostRating : intCO2Ratings = EnergyBanding.RdFloorCO2Rating : dblAreas = EnergyBanding.RdFloorArea
            strName = EnergyBanding._RdFloorName : strInfo = EnergyBanding._RdFloorInfo
        End If

        If Not IsNull(strDescriptions) Then
            If strDescriptions.Length >= 2 Then
                ' Each outer pass takes index x = I - 1 as the survivor and scans every later
                ' index j. The last index is never a survivor, since nothing follows it. Example:
                ' two walls both described "Cavity wall", with U 1.5 over 40 m² and U 0.5 over 60
                ' m², give area 100 and U (60 + 30) / 100 = 0.9 at x.
                For I = 1 To (strDescriptions.Length - 1)
                    x = I - 1
                    dblAreaTmp = dblAreas(x)
                    dblUCalcTmp = dblUValues(x) * dblAreas(x)
                    For j = I To (strDescriptions.Length - 1)
                        ' In VB string comparison, Nothing equals an empty string, so blank
                        ' descriptions and entries cleared by an earlier pass never merge. x = j
                        ' cannot occur, because j starts at x + 1.
                        If (strDescriptions(x) = strDescriptions(j)) And (strDescriptions(x) <> Nothing) And (strDescriptions(j) <> Nothing) And (Not x = j) Then
                            dblAreaTmp += dblAreas(j)
                            dblUCalcTmp += (dblUValues(j) * dblAreas(j))
                            strInfo = strInfo & strName(j) & " - MERGED WITH: " & strName(x) & "|"
                            ' Clearing the description marks j for removal and stops it matching
                            ' again. The survivor keeps its own element, ratings and name.
                            strDescriptions(j) = Nothing : dblUValues(j) = Nothing : dblAreas(j) = Nothing : strName(j) = Nothing
                        End If
                    Next
                    ' A survivor with no match gets its own U-value back unchanged. An entry
                    ' already cleared has area 0, so the division gives NaN, but that entry is
                    ' removed by the loop below.
                    dblAreas(x) = dblAreaTmp
                    dblUValues(x) = dblUCalcTmp / dblAreaTmp
                Next

                ' Delete null values from array
                cntProperty = 0
                ' The index advances only when an entry is kept. A deletion shifts the later
                ' entries down one place, so the same index is checked again and the upper bound y
                ' shrinks by one.
                y = strDescriptions.Length - 1
                Do While cntProperty <= y
                    If strDescriptions(cntProperty) = Nothing Then
                        RDCalculateEnergyBanding_DeleteElement(strElements, strDescriptions, dblUValues, intCostRatings, intCO2Ratings, dblAreas, strName, cntProperty)
                        y = y - 1
                    Else
                        cntProperty += 1
                    End If
                Loop
            End If

            ' The arrays are written back even when there were fewer than two entries, which
            ' leaves them unchanged.
            If strType = "Wall" Then
                EnergyBanding.RdWallsElement = strElements : EnergyBanding.RdWallsDescription = strDescriptions : EnergyBanding.RdWallsUValue = dblUValues
                EnergyBanding.RdWallsCostRating = intCostRatings : EnergyBanding.RdWallsCO2Rating = intCO2Ratings : EnergyBanding.RdWallsArea = dblAreas
                EnergyBanding._RdWallsName = strName : EnergyBanding._RdWallsInfo = strInfo
            ElseIf strType = "Roof" Then
                EnergyBanding.RdRoofElement = strElements : EnergyBanding.RdRoofDescription = strDescriptions : EnergyBanding.RdRoofUValue = dblUValues
                EnergyBanding.RdRoofCostRating = intCostRatings : EnergyBanding.RdRoofCO2Rating = intCO2Ratings : EnergyBanding.RdRoofArea = dblAreas
                EnergyBanding._RdRoofName = strName : EnergyBanding._RdRoofInfo = strInfo
            Else
                EnergyBanding.RdFloorElement = strElements : EnergyBanding.RdFloorDescription = strDescriptions : EnergyBanding.RdFloorUValue = dblUValues
                EnergyBanding.RdFloorCostRating = intCostRatings : EnergyBanding.RdFloorCO2Rating = intCO2Ratings : EnergyBanding.RdFloorArea = dblAreas
                EnergyBanding._RdFloorName = strName : EnergyBanding._RdFloorInfo = strInfo
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies two rules to one type's arrays. First it drops each element whose Percentage of
    ''' dblTotalArea is under 10. Then, while more than three remain, it removes the one with the
    ''' area aMinimum returns. Each removal is logged to the info string with its reason. With fewer
    ''' than two elements nothing is changed or written back.
    ''' </summary>
    Private Sub RDCalculateEnergyBanding_DeleteExcessEnvelopes(ByRef EnergyBanding As SAP2009EnergyBanding, ByVal strType As String, _
                                                               ByVal dblTotalArea As Double, Optional ByVal fKeepFlatGroundFloor As Boolean = False)
        ' Delete any small building elements and then if there are more than max number allowed then delete the smallest
        Dim strElements(), strDescriptions(), strName(), strInfo As String, dblUValues(), dblAreas() As Double, I As Integer
        Dim intCostRatings(), intCO2Ratings() As Integer, dblSmallestArea As Double, fNotPrincipalFlatGroundFloor As Boolean
        If strType = "Wall" Then
            strElements = EnergyBanding.RdWallsElement : strDescriptions = EnergyBanding.RdWallsDescription : dblUValues = EnergyBanding.RdWallsUValue
            intCostRatings = EnergyBanding.RdWallsCostRating : intCO2Ratings = EnergyBanding.RdWallsCO2Rating : dblAreas = EnergyBanding.RdWallsArea
            strName = EnergyBanding._RdWallsName : strInfo = EnergyBanding._RdWallsInfo
        ElseIf strType = "Roof" Then
            strElements = EnergyBanding.RdRoofElement : strDescriptions = EnergyBanding.RdRoofDescription : dblUValues = EnergyBanding.RdRoofUValue
            intCostRatings = EnergyBanding.RdRoofCostRating : intCO2Ratings = EnergyBanding.RdRoofCO2Rating : dblAreas = EnergyBanding.RdRoofArea
            strName = EnergyBanding._RdRoofName : strInfo = EnergyBanding._RdRoofInfo
        Else
            strElements = EnergyBanding.RdFloorElement : strDescriptions = EnergyBanding.RdFloorDescription : dblUValues = EnergyBanding.RdFloorUValue
            intCostRatings = EnergyBanding.RdFloorCostRating : intCO2Ratings = EnergyBanding.RdFloorCO2Rating : dblAreas = EnergyBanding.RdFloorArea
            strName = EnergyBanding._RdFloorName : strInfo = EnergyBanding._RdFloorInfo
        End If

        If Not IsNull(strDescriptions) Then
            If strDescriptions.Length > 1 Then
                ' Walking from the end means a deletion only shifts entries that have already been
                ' visited.
                For I = dblAreas.Length - 1 To 0 Step -1
                    ' Comparison binds tighter than And, so this is true only when
                    ' fKeepFlatGroundFloor is set, the type is Floor and the name is exactly the
                    ' main-property ground floor text. When it is true, that element is exempt
                    ' from the size test.
                    fNotPrincipalFlatGroundFloor = fKeepFlatGroundFloor = True And strType = "Floor" And strName(I) = "Ground Floor (Main Property)"
                    If fNotPrincipalFlatGroundFloor = False And Percentage(dblAreas(I), dblTotalArea) < 10 Then
                        strInfo = strInfo & strName(I) & " - DELETED: Area Too Small " & RoundUp(dblAreas(I), 2) & "m²|"
                        RDCalculateEnergyBanding_DeleteElement(strElements, strDescriptions, dblUValues, intCostRatings, intCO2Ratings, dblAreas, strName, I)
                    End If
                Next
                ' Each pass deletes just one entry, the highest index holding the area aMinimum
                ' returned, and then rechecks the count. Example: if aMinimum returns 40 for areas
                ' 50, 40, 40, 70, the 40 at index 2 is removed, leaving 50, 40, 70.
                Do While dblAreas.Length > 3
                    dblSmallestArea = aMinimum(dblAreas)
                    For I = dblAreas.Length - 1 To 0 Step -1
                        If dblAreas(I) = dblSmallestArea Then
                            ' The reason text adds "s" to strType, giving for example "More Than 3
                            ' Walls".
                            strInfo = strInfo & strName(I) & " - DELETED: More Than 3 " & strType & "s|"
                            RDCalculateEnergyBanding_DeleteElement(strElements, strDescriptions, dblUValues, intCostRatings, intCO2Ratings, dblAreas, strName, I)
                            Exit For
                        End If
                    Next
                Loop

                If strType = "Wall" Then
                    EnergyBanding.RdWallsElement = strElements : EnergyBanding.RdWallsDescription = strDescriptions : EnergyBanding.RdWallsUValue = dblUValues
                    EnergyBanding.RdWallsCostRating = intCostRatings : EnergyBanding.RdWallsCO2Rating = intCO2Ratings : EnergyBanding.RdWallsArea = dblAreas
                    EnergyBanding._RdWallsName = strName : EnergyBanding._RdWallsInfo = strInfo
                ElseIf strType = "Roof" Then
                    EnergyBanding.RdRoofElement = strElements : EnergyBanding.RdRoofDescription = strDescriptions : EnergyBanding.RdRoofUValue = dblUValues
                    EnergyBanding.RdRoofCostRating = intCostRatings : EnergyBanding.RdRoofCO2Rating = intCO2Ratings : EnergyBanding.RdRoofArea = dblAreas
                    EnergyBanding._RdRoofName = strName : EnergyBanding._RdRoofInfo = strInfo
                Else
                    EnergyBanding.RdFloorElement = strElements : EnergyBanding.RdFloorDescription = strDescriptions : EnergyBanding.RdFloorUValue = dblUValues
                    EnergyBanding.RdFloorCostRating = intCostRatings : EnergyBanding.RdFloorCO2Rating = intCO2Ratings : EnergyBanding.RdFloorArea = dblAreas
                    EnergyBanding._RdFloorName = strName : EnergyBanding._RdFloorInfo = strInfo
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes one index from all seven parallel arrays by copying every other entry, in order,
    ''' into new arrays grown one slot at a time. It then replaces the caller's arrays through
    ''' ByRef. The loop runs over the length of aElement, so the other six arrays must be at least
    ''' that long. An index outside the range removes nothing. Deleting the last remaining entry
    ''' leaves all seven arrays as Nothing rather than empty.
    ''' </summary>
    Private Sub RDCalculateEnergyBanding_DeleteElement(ByRef aElement() As String, ByRef aDescription() As String, ByRef aUValue() As Double, ByRef aCostRating() As Integer, _
                                         ByRef aCO2Rating() As Integer, ByRef aArea() As Double, ByRef aName() As String, ByVal intDeleteIndex As Integer)
        Dim TmpaElement() As String = Nothing, TmpaDescription() As String = Nothing, TmpaUValue() As Double = Nothing, TmpaCostRating() As Integer = Nothing
        Dim TmpaCO2Rating() As Integer = Nothing, TmpaArea() As Double = Nothing, TmpaName() As String = Nothing, Ncnt, I As Integer
        Ncnt = 0

        For I = 0 To aElement.Length - 1
            If Not I = intDeleteIndex Then
                ReDim Preserve TmpaElement(Ncnt), TmpaDescription(Ncnt), TmpaUValue(Ncnt), TmpaCostRating(Ncnt), TmpaCO2Rating(Ncnt), TmpaArea(Ncnt), TmpaName(Ncnt)
                TmpaElement(Ncnt) = aElement(I)
                TmpaDescription(Ncnt) = aDescription(I)
                TmpaUValue(Ncnt) = aUValue(I)
                TmpaCostRating(Ncnt) = aCostRating(I)
                TmpaCO2Rating(Ncnt) = aCO2Rating(I)
                TmpaArea(Ncnt) = aArea(I)
                TmpaName(Ncnt) = aName(I)
                Ncnt += 1
            End If
        Next

        ' Copy back to original
        aElement = TmpaElement : aDescription = TmpaDescription : aUValue = TmpaUValue : aCostRating = TmpaCostRating : aCO2Rating = TmpaCO2Rating : aArea = TmpaArea : aName = TmpaName
    End Sub

    ''' <summary>
    ''' Builds the text for a wall in two stages: a base name for the construction, then a suffix
    ''' chosen by the insulation and, for some constructions, by the U-value. fWelshEPC selects
    ''' Welsh instead of English throughout. A construction not matched below is returned as given,
    ''' with no suffix.
    ''' </summary>
    Private Function GetWallDescription(ByVal strWallConstruction As String, ByVal strWallInsulation As String, ByVal dblUValue As Double) As String
        Dim Description As String
        ' ---------------------------------------------------------------------------------------------------------
        ' Procedure : GetWallDescription
        ' Purpose   : Descriptions for SAP ratings
        ' ---------------------------------------------------------------------------------------------------------

        If strWallConstruction = "Stone (Granite or Whin)" Then
            If fWelshEPC Then Description = "Gwenithfaen neu risgraig" Else Description = "Granite or Whinstone"
        ElseIf strWallConstruction = "Stone (Sandstone)" Then
            If fWelshEPC Then Description = "Tywodfaen" Else Description = "Sandstone"
        ElseIf strWallConstruction = "Cavity" Then
            If fWelshEPC Then Description = "Waliau ceudod" Else Description = "Cavity wall"
        ElseIf strWallConstruction = "System Build" Then
            If fWelshEPC Then Description = "Wedi’u hadeiladu yn ôl system" Else Description = "System built"
        ElseIf (strWallConstruction = "Solid Brick") And fWelshEPC Then
            Description = "Briciau solet"
        ElseIf (strWallConstruction = "Cob") And fWelshEPC Then
            Description = "Cob"
        ElseIf (strWallConstruction = "Timber Frame") And fWelshEPC Then
            Description = "Ffrâm bren"
        Else
            Description = strWallConstruction
        End If

        If strWallConstruction = "Cavity" Then
            ' Unknown insulation gets the same U-value band as As Built, but on a cavity wall it
            ' adds no "As Built" text.
            If (strWallInsulation = "As Built") Or (strWallInsulation = DistributionLossSource_Unknown) Then
                If strWallInsulation = "As Built" Then
                    If fWelshEPC Then Description &= ", fel y’u hadeiladwyd" Else Description &= ", As Built"
                End If
                ' The U-value bands used in the branches below are: above 1 is no insulation,
                ' above 0.6 up to 1 is partial, and 0.6 or less is insulated. Example: U 0.8 gives
                ' ", Partial Insulation (assumed)".
                If dblUValue > 1 Then
                    If fWelshEPC Then Description &= ", dim inswleiddio (rhagdybiaeth)" Else Description &= ", No Insulation (assumed)"
                ElseIf (dblUValue > 0.6) And (dblUValue <= 1) Then
                    If fWelshEPC Then Description &= ", inswleiddio rhannol (rhagdybiaeth)" Else Description &= ", Partial Insulation (assumed)"
                ElseIf dblUValue <= 0.6 Then
                    If fWelshEPC Then Description &= ", wedi’u hinswleiddio (rhagdybiaeth)" Else Description &= ", Insulated (assumed)"
                End If
            ElseIf strWallInsulation = "Filled Cavity" Then
                If fWelshEPC Then Description &= ", ceudod wedi’i lenwi" Else Description &= ", Filled Cavity"
            ElseIf strWallInsulation = "External" Then
                If fWelshEPC Then Description &= ", gydag inswleiddio allanol" Else Description &= ", with External Insulation"
            ElseIf strWallInsulation = "Internal" Then
                If fWelshEPC Then Description &= ", gydag inswleiddio mewnol" Else Description &= ", with Internal Insulation"
            ElseIf strWallInsulation = "Filled Cavity plus Internal" Then
                If fWelshEPC Then Description &= ", ynysydd mewnol a llenwi ceudod" Else Description &= ", filled cavity and internal insulation"
            ElseIf strWallInsulation = "Filled Cavity plus External" Then
                If fWelshEPC Then Description &= ", ynysydd allanol a llenwi ceudod" Else Description &= ", filled cavity and external insulation"
            End If
        ElseIf (strWallConstruction = "Stone (Granite or Whin)") Or (strWallConstruction = "Stone (Sandstone)") Or (strWallConstruction = "Solid Brick") Or (strWallConstruction = "System Build") Then
            If strWallInsulation = "External" Then
                If fWelshEPC Then Description &= ", gydag inswleiddio allanol" Else Description &= ", with External Insulation"
            ElseIf strWallInsulation = "Internal" Then
                If fWelshEPC Then Description &= ", gydag inswleiddio mewnol" Else Description &= ", with Internal Insulation"
            ElseIf (strWallInsulation = "As Built") Or (strWallInsulation = DistributionLossSource_Unknown) Then
                If fWelshEPC Then Description &= ", fel y’u hadeiladwyd" Else Description &= ", As Built"
                If dblUValue > 1 Then
                    If fWelshEPC Then Description &= ", dim inswleiddio (rhagdybiaeth)" Else Description &= ", No Insulation (assumed)"
                ElseIf (dblUValue > 0.6) And (dblUValue <= 1) Then
                    If fWelshEPC Then Description &= ", inswleiddio rhannol (rhagdybiaeth)" Else Description &= ", Partial Insulation (assumed)"
                ElseIf dblUValue <= 0.6 Then
                    If fWelshEPC Then Description &= ", wedi’u hinswleiddio (rhagdybiaeth)" Else Description &= ", Insulated (assumed)"
                End If
            End If
        ElseIf strWallConstruction = "Timber Frame" Then
            ' Timber frame gets "As Built" and a U-value band for every insulation value except
            ' Internal, which reads instead as additional insulation.
            If strWallInsulation <> "Internal" Then
                If fWelshEPC Then Description &= ", fel y’u hadeiladwyd" Else Description &= ", As Built"
            End If
            If strWallInsulation = "Internal" Then
                If fWelshEPC Then Description &= ", gydag inswleiddio ychwanegol" Else Description &= ", with Additional Insulation"
            ElseIf dblUValue > 1 Then
                If fWelshEPC Then Description &= ", dim inswleiddio (rhagdybiaeth)" Else Description &= ", No Insulation (assumed)"
            ElseIf (dblUValue > 0.6) And (dblUValue <= 1) Then
                If fWelshEPC Then Description &= ", inswleiddio rhannol (rhagdybiaeth)" Else Description &= ", Partial Insulation (assumed)"
            ElseIf dblUValue <= 0.6 Then
                If fWelshEPC Then Description &= ", wedi’u hinswleiddio (rhagdybiaeth)" Else Description &= ", Insulated (assumed)"
            End If
        ElseIf strWallConstruction = "Cob" Then
            ' Cob takes no U-value band, and insulation values other than these three leave the
            ' base name alone.
            If (strWallInsulation = "As Built") Or (strWallInsulation = DistributionLossSource_Unknown) Then
                If fWelshEPC Then Description &= ", fel y’u hadeiladwyd" Else Description &= ", As Built"
            ElseIf strWallInsulation = "External" Then
                If fWelshEPC Then Description &= ", gydag inswleiddio allanol" Else Description &= ", with External Insulation"
            ElseIf strWallInsulation = "Internal" Then
                If fWelshEPC Then Description &= ", gydag inswleiddio mewnol" Else Description &= ", with Internal Insulation"
            End If
        End If

        ' The whole text, suffixes included, passes through ProperCase once before it is returned.
        GetWallDescription = ProperCase(Description)

    End Function

End Class
