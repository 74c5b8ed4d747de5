' Routes reads and writes of one RdSAP2009Data instance to per-window or per-heating-system
' fields, chosen by the shared pSelectedIndex value, so callers can work with the current window
' or the current heating system under a single property name. Each window property switches across
' twelve numbered fields, while each heating property picks the unsuffixed field when the index is
' 1 and the _2 field for every other index. Callers set pSelectedIndex first and then read or
' write these properties, and that one value drives both groups at once. Option Compare Text makes
' string comparisons in this file case-insensitive, but the routing itself compares only numbers.
Option Compare Text

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

  Partial Public Structure RdSAP2009Data

    'Windows
    Public Property pWindowLocation() As String
        Get
            ' The local starts as Nothing, so an index outside 1 to 12, for example 0 or 13,
            ' matches no Case and the getter returns Nothing instead of any slot's value.
            Dim locationWindow As String = Nothing
            ' pSelectedIndex acts as a shared cursor. With pSelectedIndex = 4, this reads
            ' WindowLocation4. There is no Case Else, so an out-of-range index raises no error.
            Select Case pSelectedIndex
                Case 1
                    locationWindow = WindowLocation1
                Case 2
                    locationWindow = WindowLocation2
                Case 3
                    locationWindow = WindowLocation3
                Case 4
                    locationWindow = WindowLocation4
                Case 5
                    locationWindow = WindowLocation5
                Case 6
                    locationWindow = WindowLocation6
                Case 7
                    locationWindow = WindowLocation7
                Case 8
                    locationWindow = WindowLocation8
                Case 9
                    locationWindow = WindowLocation9
                Case 10
                    locationWindow = WindowLocation10
                Case 11
                    locationWindow = WindowLocation11
                Case 12
                    locationWindow = WindowLocation12
            End Select
            Return locationWindow
        End Get
        Set(ByVal value As String)
            ' The setter uses the same mapping as the getter. An out-of-range index drops the
            ' value without an error, so a write and a read with pSelectedIndex = 13 give back
            ' Nothing. RdSAP2009Data is a Structure, so the write changes only the instance it is
            ' called on, and a copy keeps its old value.
            Select Case pSelectedIndex
                Case 1
                    WindowLocation1 = value
                Case 2
                    WindowLocation2 = value
                Case 3
                    WindowLocation3 = value
                Case 4
                    WindowLocation4 = value
                Case 5
                    WindowLocation5 = value
                Case 6
                    WindowLocation6 = value
                Case 7
                    WindowLocation7 = value
                Case 8
                    WindowLocation8 = value
                Case 9
                    WindowLocation9 = value
                Case 10
                    WindowLocation10 = value
                Case 11
                    WindowLocation11 = value
                Case 12
                    WindowLocation12 = value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' This uses the same twelve-slot routing as pWindowLocation, over the WindowOrientation
    ''' fields. The getter and setter must list identical cases, or a value written to one slot
    ''' would be read back from another.
    ''' </summary>
    Public Property pWindowOrientation() As String
        Get
            ' This stays Nothing when pSelectedIndex is not 1 to 12, so the caller gets no
            ' orientation rather than a neighbouring slot's value.
            Dim locationOrientation As String = Nothing
            Select Case pSelectedIndex
                Case 1
                    locationOrientation = WindowOrientation1
                Case 2
                    locationOrientation = WindowOrientation2
                Case 3
                    locationOrientation = WindowOrientation3
                Case 4
                    locationOrientation = WindowOrientation4
                Case 5
                    locationOrientation = WindowOrientation5
                Case 6
                    locationOrientation = WindowOrientation6
                Case 7
                    locationOrientation = WindowOrientation7
                Case 8
                    locationOrientation = WindowOrientation8
                Case 9
                    locationOrientation = WindowOrientation9
                Case 10
                    locationOrientation = WindowOrientation10
                Case 11
                    locationOrientation = WindowOrientation11
                Case 12
                    locationOrientation = WindowOrientation12
            End Select
            Return locationOrientation
        End Get
        Set(ByVal value As String)
            ' Example: pSelectedIndex = 9 with an assigned value writes only WindowOrientation9.
            ' The other eleven orientation fields keep their contents.
            Select Case pSelectedIndex
                Case 1
                    WindowOrientation1 = value
                Case 2
                    WindowOrientation2 = value
                Case 3
                    WindowOrientation3 = value
                Case 4
                    WindowOrientation4 = value
                Case 5
                    WindowOrientation5 = value
                Case 6
                    WindowOrientation6 = value
                Case 7
                    WindowOrientation7 = value
                Case 8
                    WindowOrientation8 = value
                Case 9
                    WindowOrientation9 = value
                Case 10
                    WindowOrientation10 = value
                Case 11
                    WindowOrientation11 = value
                Case 12
                    WindowOrientation12 = value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' This holds one Boolean per window slot, chosen by pSelectedIndex in the same way as the
    ''' string properties above.
    ''' </summary>
    Public Property pDoubleGlazingValuesKnown() As Boolean
        Get
            ' Nothing for a Boolean is False, so an out-of-range index reads as False. This cannot
            ' be told apart from a slot that really holds False.
            Dim doubleGlazingValuesKnown As Boolean = Nothing
            Select Case pSelectedIndex
                Case 1
                    doubleGlazingValuesKnown = DoubleGlazingValuesKnown1
                Case 2
                    doubleGlazingValuesKnown = DoubleGlazingValuesKnown2
                Case 3
                    doubleGlazingValuesKnown = DoubleGlazingValuesKnown3
                Case 4
                    doubleGlazingValuesKnown = DoubleGlazingValuesKnown4
                Case 5
                    doubleGlazingValuesKnown = DoubleGlazingValuesKnown5
                Case 6
                    doubleGlazingValuesKnown = DoubleGlazingValuesKnown6
                Case 7
                    doubleGlazingValuesKnown = DoubleGlazingValuesKnown7
                Case 8
                    doubleGlazingValuesKnown = DoubleGlazingValuesKnown8
                Case 9
                    doubleGlazingValuesKnown = DoubleGlazingValuesKnown9
                Case 10
                    doubleGlazingValuesKnown = DoubleGlazingValuesKnown10
                Case 11
                    doubleGlazingValuesKnown = DoubleGlazingValuesKnown11
                Case 12
                    doubleGlazingValuesKnown = DoubleGlazingValuesKnown12
            End Select
            Return doubleGlazingValuesKnown
        End Get
        Set(ByVal value As Boolean)
            ' A write with an index outside 1 to 12 is ignored, so the getter's False for such an
            ' index never reflects a stored value.
            Select Case pSelectedIndex
                Case 1
                    DoubleGlazingValuesKnown1 = value
                Case 2
                    DoubleGlazingValuesKnown2 = value
                Case 3
                    DoubleGlazingValuesKnown3 = value
                Case 4
                    DoubleGlazingValuesKnown4 = value
                Case 5
                    DoubleGlazingValuesKnown5 = value
                Case 6
                    DoubleGlazingValuesKnown6 = value
                Case 7
                    DoubleGlazingValuesKnown7 = value
                Case 8
                    DoubleGlazingValuesKnown8 = value
                Case 9
                    DoubleGlazingValuesKnown9 = value
                Case 10
                    DoubleGlazingValuesKnown10 = value
                Case 11
                    DoubleGlazingValuesKnown11 = value
                Case 12
                    DoubleGlazingValuesKnown12 = value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' This holds one Double per window slot. Nothing for a Double is 0.0, so reading with
    ''' pSelectedIndex = 0 returns 0 rather than failing, and a stored 0 looks the same as an
    ''' unselected slot.
    ''' </summary>
    Public Property pDoubleGlazingUValue() As Double
        Get
            ' This local is the 0.0 result that remains when no Case matches.
            Dim doubleGlazingUValue As Double = Nothing
            Select Case pSelectedIndex
                Case 1
                    doubleGlazingUValue = DoubleGlazingUValue1
                Case 2
                    doubleGlazingUValue = DoubleGlazingUValue2
                Case 3
                    doubleGlazingUValue = DoubleGlazingUValue3
                Case 4
                    doubleGlazingUValue = DoubleGlazingUValue4
                Case 5
                    doubleGlazingUValue = DoubleGlazingUValue5
                Case 6
                    doubleGlazingUValue = DoubleGlazingUValue6
                Case 7
                    doubleGlazingUValue = DoubleGlazingUValue7
                Case 8
                    doubleGlazingUValue = DoubleGlazingUValue8
                Case 9
                    doubleGlazingUValue = DoubleGlazingUValue9
                Case 10
                    doubleGlazingUValue = DoubleGlazingUValue10
                Case 11
                    doubleGlazingUValue = DoubleGlazingUValue11
                Case 12
                    doubleGlazingUValue = DoubleGlazingUValue12
            End Select
            Return doubleGlazingUValue
        End Get
        Set(ByVal value As Double)
            ' Example: pSelectedIndex = 7, then pDoubleGlazingUValue = 2.8, stores 2.8 in
            ' DoubleGlazingUValue7 only. Reading it back needs the index still set to 7.
            Select Case pSelectedIndex
                Case 1
                    DoubleGlazingUValue1 = value
                Case 2
                    DoubleGlazingUValue2 = value
                Case 3
                    DoubleGlazingUValue3 = value
                Case 4
                    DoubleGlazingUValue4 = value
                Case 5
                    DoubleGlazingUValue5 = value
                Case 6
                    DoubleGlazingUValue6 = value
                Case 7
                    DoubleGlazingUValue7 = value
                Case 8
                    DoubleGlazingUValue8 = value
                Case 9
                    DoubleGlazingUValue9 = value
                Case 10
                    DoubleGlazingUValue10 = value
                Case 11
                    DoubleGlazingUValue11 = value
                Case 12
                    DoubleGlazingUValue12 = value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' This is a per-window Double routed exactly like pDoubleGlazingUValue, over the
    ''' DoubleGlazingGValue fields. It reads 0 for an out-of-range index.
    ''' </summary>
    Public Property pDoubleGlazingGValue() As Double
        Get
            ' This starts at 0.0, and that value is returned when pSelectedIndex is not 1 to 12.
            Dim doubleGlazingGValue As Double = Nothing
            Select Case pSelectedIndex
                Case 1
                    doubleGlazingGValue = DoubleGlazingGValue1
                Case 2
                    doubleGlazingGValue = DoubleGlazingGValue2
                Case 3
                    doubleGlazingGValue = DoubleGlazingGValue3
                Case 4
                    doubleGlazingGValue = DoubleGlazingGValue4
                Case 5
                    doubleGlazingGValue = DoubleGlazingGValue5
                Case 6
                    doubleGlazingGValue = DoubleGlazingGValue6
                Case 7
                    doubleGlazingGValue = DoubleGlazingGValue7
                Case 8
                    doubleGlazingGValue = DoubleGlazingGValue8
                Case 9
                    doubleGlazingGValue = DoubleGlazingGValue9
                Case 10
                    doubleGlazingGValue = DoubleGlazingGValue10
                Case 11
                    doubleGlazingGValue = DoubleGlazingGValue11
                Case 12
                    doubleGlazingGValue = DoubleGlazingGValue12
            End Select
            Return doubleGlazingGValue
        End Get
        Set(ByVal value As Double)
            ' With pSelectedIndex = 12, the last Case writes DoubleGlazingGValue12. With 13 or
            ' more, nothing is written.
            Select Case pSelectedIndex
                Case 1
                    DoubleGlazingGValue1 = value
                Case 2
                    DoubleGlazingGValue2 = value
                Case 3
                    DoubleGlazingGValue3 = value
                Case 4
                    DoubleGlazingGValue4 = value
                Case 5
                    DoubleGlazingGValue5 = value
                Case 6
                    DoubleGlazingGValue6 = value
                Case 7
                    DoubleGlazingGValue7 = value
                Case 8
                    DoubleGlazingGValue8 = value
                Case 9
                    DoubleGlazingGValue9 = value
                Case 10
                    DoubleGlazingGValue10 = value
                Case 11
                    DoubleGlazingGValue11 = value
                Case 12
                    DoubleGlazingGValue12 = value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' This is a per-window string over the DoubleGlazingSource fields. It returns Nothing for an
    ''' index outside 1 to 12, and writes at such an index are discarded.
    ''' </summary>
    Public Property pDoubleGlazingSource() As String
        Get
            Dim doubleGlazingSource As String = Nothing
            Select Case pSelectedIndex
                Case 1
                    doubleGlazingSource = DoubleGlazingSource1
                Case 2
                    doubleGlazingSource = DoubleGlazingSource2
                Case 3
                    doubleGlazingSource = DoubleGlazingSource3
                Case 4
                    doubleGlazingSource = DoubleGlazingSource4
                Case 5
                    doubleGlazingSource = DoubleGlazingSource5
                Case 6
                    doubleGlazingSource = DoubleGlazingSource6
                Case 7
                    doubleGlazingSource = DoubleGlazingSource7
                Case 8
                    doubleGlazingSource = DoubleGlazingSource8
                Case 9
                    doubleGlazingSource = DoubleGlazingSource9
                Case 10
                    doubleGlazingSource = DoubleGlazingSource10
                Case 11
                    doubleGlazingSource = DoubleGlazingSource11
                Case 12
                    doubleGlazingSource = DoubleGlazingSource12
            End Select
            Return doubleGlazingSource
        End Get
        Set(ByVal value As String)
            ' The cases must stay in step with the getter above, so that slot n is written and
            ' read through the same field.
            Select Case pSelectedIndex
                Case 1
                    DoubleGlazingSource1 = value
                Case 2
                    DoubleGlazingSource2 = value
                Case 3
                    DoubleGlazingSource3 = value
                Case 4
                    DoubleGlazingSource4 = value
                Case 5
                    DoubleGlazingSource5 = value
                Case 6
                    DoubleGlazingSource6 = value
                Case 7
                    DoubleGlazingSource7 = value
                Case 8
                    DoubleGlazingSource8 = value
                Case 9
                    DoubleGlazingSource9 = value
                Case 10
                    DoubleGlazingSource10 = value
                Case 11
                    DoubleGlazingSource11 = value
                Case 12
                    DoubleGlazingSource12 = value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' This is a per-window string over the WindowType fields. Like the other window properties, it
    ''' depends on pSelectedIndex being set first.
    ''' </summary>
    Public Property pWindowType() As String
        Get
            ' Nothing is returned if the index matches no slot.
            Dim windowType As String = Nothing
            Select Case pSelectedIndex
                Case 1
                    windowType = WindowType1
                Case 2
                    windowType = WindowType2
                Case 3
                    windowType = WindowType3
                Case 4
                    windowType = WindowType4
                Case 5
                    windowType = WindowType5
                Case 6
                    windowType = WindowType6
                Case 7
                    windowType = WindowType7
                Case 8
                    windowType = WindowType8
                Case 9
                    windowType = WindowType9
                Case 10
                    windowType = WindowType10
                Case 11
                    windowType = WindowType11
                Case 12
                    windowType = WindowType12
            End Select
            Return windowType
        End Get
        Set(ByVal value As String)
            ' A write goes to WindowType1 through WindowType12 by index. Any other index leaves
            ' every field unchanged.
            Select Case pSelectedIndex
                Case 1
                    WindowType1 = value
                Case 2
                    WindowType2 = value
                Case 3
                    WindowType3 = value
                Case 4
                    WindowType4 = value
                Case 5
                    WindowType5 = value
                Case 6
                    WindowType6 = value
                Case 7
                    WindowType7 = value
                Case 8
                    WindowType8 = value
                Case 9
                    WindowType9 = value
                Case 10
                    WindowType10 = value
                Case 11
                    WindowType11 = value
                Case 12
                    WindowType12 = value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' This is the per-window area as a Double, read as 0 for an index outside 1 to 12. A loop that
    ''' sets pSelectedIndex from 1 to 12 and reads this property visits each WindowArea field
    ''' exactly once.
    ''' </summary>
    Public Property pWindowArea() As Double
        Get
            ' The 0.0 start means an unmatched index adds nothing if the result is summed.
            Dim windowArea As Double = Nothing
            Select Case pSelectedIndex
                Case 1
                    windowArea = WindowArea1
                Case 2
                    windowArea = WindowArea2
                Case 3
                    windowArea = WindowArea3
                Case 4
                    windowArea = WindowArea4
                Case 5
                    windowArea = WindowArea5
                Case 6
                    windowArea = WindowArea6
                Case 7
                    windowArea = WindowArea7
                Case 8
                    windowArea = WindowArea8
                Case 9
                    windowArea = WindowArea9
                Case 10
                    windowArea = WindowArea10
                Case 11
                    windowArea = WindowArea11
                Case 12
                    windowArea = WindowArea12
            End Select
            Return windowArea
        End Get
        Set(ByVal value As Double)
            ' Example: pSelectedIndex = 2 and pWindowArea = 1.5 set WindowArea2 to 1.5.
            ' pSelectedIndex = 0 with the same assignment changes no field.
            Select Case pSelectedIndex
                Case 1
                    WindowArea1 = value
                Case 2
                    WindowArea2 = value
                Case 3
                    WindowArea3 = value
                Case 4
                    WindowArea4 = value
                Case 5
                    WindowArea5 = value
                Case 6
                    WindowArea6 = value
                Case 7
                    WindowArea7 = value
                Case 8
                    WindowArea8 = value
                Case 9
                    WindowArea9 = value
                Case 10
                    WindowArea10 = value
                Case 11
                    WindowArea11 = value
                Case 12
                    WindowArea12 = value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' This is a per-window Boolean over the Rooflight fields. It reads False for any index outside
    ''' 1 to 12.
    ''' </summary>
    Public Property pRooflight() As Boolean
        Get
            ' Nothing gives False here, the result for an unmatched index.
            Dim rooflight As Boolean = Nothing
            Select Case pSelectedIndex
                Case 1
                    rooflight = Rooflight1
                Case 2
                    rooflight = Rooflight2
                Case 3
                    rooflight = Rooflight3
                Case 4
                    rooflight = Rooflight4
                Case 5
                    rooflight = Rooflight5
                Case 6
                    rooflight = Rooflight6
                Case 7
                    rooflight = Rooflight7
                Case 8
                    rooflight = Rooflight8
                Case 9
                    rooflight = Rooflight9
                Case 10
                    rooflight = Rooflight10
                Case 11
                    rooflight = Rooflight11
                Case 12
                    rooflight = Rooflight12
            End Select
            Return rooflight
        End Get
        Set(ByVal value As Boolean)
            ' The setter mirrors the getter, and writes with an out-of-range index are silently
            ' ignored.
            Select Case pSelectedIndex
                Case 1
                    Rooflight1 = value
                Case 2
                    Rooflight2 = value
                Case 3
                    Rooflight3 = value
                Case 4
                    Rooflight4 = value
                Case 5
                    Rooflight5 = value
                Case 6
                    Rooflight6 = value
                Case 7
                    Rooflight7 = value
                Case 8
                    Rooflight8 = value
                Case 9
                    Rooflight9 = value
                Case 10
                    Rooflight10 = value
                Case 11
                    Rooflight11 = value
                Case 12
                    Rooflight12 = value
            End Select
        End Set
    End Property

    'Heating Systems:
    Public Property pPrimaryHeatingType1() As String
        Get
            ' Heating properties split two ways instead of twelve: index 1 reads the unsuffixed
            ' field, and any other value, including 0, 3 or 12, reads the _2 field. So while
            ' pSelectedIndex is 3 to address window 3, these properties address the second heating
            ' set. IIf evaluates both fields and returns Object, which is converted back to String
            ' on return.
            Return IIf(pSelectedIndex = 1, PrimaryHeatingType1, PrimaryHeatingType1_2)
        End Get
        Set(ByVal value As String)
            ' The setter uses the same test as the getter. A value written with pSelectedIndex = 2
            ' lands in PrimaryHeatingType1_2 and reads back for every index other than 1.
            If pSelectedIndex = 1 Then
                PrimaryHeatingType1 = value
            Else
                PrimaryHeatingType1_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' This pair of fields is separate from the one behind pPrimaryHeatingType1. The digit in the
    ''' name does not follow pSelectedIndex; only the _2 suffix does.
    ''' </summary>
    Public Property pPrimaryHeatingType2() As String
        Get
            Return IIf(pSelectedIndex = 1, PrimaryHeatingType2, PrimaryHeatingType2_2)
        End Get
        Set(ByVal value As String)
            If pSelectedIndex = 1 Then
                PrimaryHeatingType2 = value
            Else
                PrimaryHeatingType2_2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This uses the same index-1-or-else split, over BoilerSelect and BoilerSelect_2.
    ''' </summary>
    Public Property pBoilerSelect() As String
        Get
            Return IIf(pSelectedIndex = 1, BoilerSelect, BoilerSelect_2)
        End Get
        Set(ByVal value As String)
            ' With pSelectedIndex = 1, the value goes to BoilerSelect. With 0, 2 or any other
            ' number, it goes to BoilerSelect_2.
            If pSelectedIndex = 1 Then
                BoilerSelect = value
            Else
                BoilerSelect_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is a string pair chosen by pSelectedIndex like the other heating properties. Both
    ''' fields are read by IIf on every get.
    ''' </summary>
    Public Property pBoilerManufacturer() As String
        Get
            Return IIf(pSelectedIndex = 1, BoilerManufacturer, BoilerManufacturer_2)
        End Get
        Set(ByVal value As String)
            If pSelectedIndex = 1 Then
                BoilerManufacturer = value
            Else
                BoilerManufacturer_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The same two-way routing applies over BoilerModel and BoilerModel_2.
    ''' </summary>
    Public Property pBoilerModel() As String
        Get
            Return IIf(pSelectedIndex = 1, BoilerModel, BoilerModel_2)
        End Get
        Set(ByVal value As String)
            If pSelectedIndex = 1 Then
                BoilerModel = value
            Else
                BoilerModel_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The same two-way routing applies over BoilerVersion and BoilerVersion_2. A write at index 1
    ''' never touches the _2 field.
    ''' </summary>
    Public Property pBoilerVersion() As String
        Get
            Return IIf(pSelectedIndex = 1, BoilerVersion, BoilerVersion_2)
        End Get
        Set(ByVal value As String)
            If pSelectedIndex = 1 Then
                BoilerVersion = value
            Else
                BoilerVersion_2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is another numbered heating-type pair, independent of pPrimaryHeatingType1 and
    ''' pPrimaryHeatingType2.
    ''' </summary>
    Public Property pPrimaryHeatingType3() As String
        Get
            Return IIf(pSelectedIndex = 1, PrimaryHeatingType3, PrimaryHeatingType3_2)
        End Get
        Set(ByVal value As String)
            If pSelectedIndex = 1 Then
                PrimaryHeatingType3 = value
            Else
                PrimaryHeatingType3_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' This has the same pattern over PrimaryHeatingType4 and PrimaryHeatingType4_2.
    ''' </summary>
    Public Property pPrimaryHeatingType4() As String
        Get
            Return IIf(pSelectedIndex = 1, PrimaryHeatingType4, PrimaryHeatingType4_2)
        End Get
        Set(ByVal value As String)
            If pSelectedIndex = 1 Then
                PrimaryHeatingType4 = value
            Else
                PrimaryHeatingType4_2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is a Long pair. IIf returns it boxed as Object, and it converts back to Long on return;
    ''' both branches are already Long, so the value is unchanged.
    ''' </summary>
    Public Property pBoilerCode() As Long
        Get
            Return IIf(pSelectedIndex = 1, BoilerCode, BoilerCode_2)
        End Get
        Set(ByVal value As Long)
            ' Example: pSelectedIndex = 5 and pBoilerCode = 100 store 100 in BoilerCode_2, because
            ' only 1 selects BoilerCode.
            If pSelectedIndex = 1 Then
                BoilerCode = value
            Else
                BoilerCode_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is a Double pair, returned through IIf as Object and converted back to Double. Index 1
    ''' gives BoilerEfficiency, and every other index gives BoilerEfficiency_2.
    ''' </summary>
    Public Property pBoilerEfficiency() As Double
        Get
            Return IIf(pSelectedIndex = 1, BoilerEfficiency, BoilerEfficiency_2)
        End Get
        Set(ByVal value As Double)
            If pSelectedIndex = 1 Then
                BoilerEfficiency = value
            Else
                BoilerEfficiency_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is a Long pair selected by pSelectedIndex. Writing at index 2 and reading at index 1
    ''' returns HeatingCodePrimary, not the value just written.
    ''' </summary>
    Public Property pHeatingCodePrimary() As Long
        Get
            Return IIf(pSelectedIndex = 1, HeatingCodePrimary, HeatingCodePrimary_2)
        End Get
        Set(ByVal value As Long)
            If pSelectedIndex = 1 Then
                HeatingCodePrimary = value
            Else
                HeatingCodePrimary_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is a Long pair for FuelCodePrimary. It uses the same rule, where index 1 is the first
    ''' set and anything else is the second.
    ''' </summary>
    Public Property pFuelCodePrimary() As Long
        Get
            Return IIf(pSelectedIndex = 1, FuelCodePrimary, FuelCodePrimary_2)
        End Get
        Set(ByVal value As Long)
            If pSelectedIndex = 1 Then
                FuelCodePrimary = value
            Else
                FuelCodePrimary_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is a Long pair for HeatingCodeControls, with the same two-way routing.
    ''' </summary>
    Public Property pHeatingCodeControls() As Long
        Get
            Return IIf(pSelectedIndex = 1, HeatingCodeControls, HeatingCodeControls_2)
        End Get
        Set(ByVal value As Long)
            If pSelectedIndex = 1 Then
                HeatingCodeControls = value
            Else
                HeatingCodeControls_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is a string pair kept separately from the numeric HeatingCodeControls fields. Setting
    ''' one does not update the other.
    ''' </summary>
    Public Property pPrimaryHeatingControlType() As String
        Get
            Return IIf(pSelectedIndex = 1, PrimaryHeatingControlType, PrimaryHeatingControlType_2)
        End Get
        Set(ByVal value As String)
            If pSelectedIndex = 1 Then
                PrimaryHeatingControlType = value
            Else
                PrimaryHeatingControlType_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' pFlueType stores into FlueType or FlueType_2, which are separate from the _FlueType fields
    ''' behind p_FlueType below. Writing one property leaves the other unchanged.
    ''' </summary>
    Public Property pFlueType() As String
        Get
            Return IIf(pSelectedIndex = 1, FlueType, FlueType_2)
        End Get
        Set(ByVal value As String)
            If pSelectedIndex = 1 Then
                FlueType = value
            Else
                FlueType_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' FanAssistedPresent here, _FanAssisted behind p_FanAssisted, and AutoFanAssisted behind
    ''' pAutoFanAssisted are three distinct field pairs. Each holds its own value.
    ''' </summary>
    Public Property pFanAssistedPresent() As Boolean
        Get
            Return IIf(pSelectedIndex = 1, FanAssistedPresent, FanAssistedPresent_2)
        End Get
        Set(ByVal value As Boolean)
            If pSelectedIndex = 1 Then
                FanAssistedPresent = value
            Else
                FanAssistedPresent_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is a string pair selected by pSelectedIndex in the usual two-way split.
    ''' </summary>
    Public Property pPrimaryHeatingEmitterType() As String
        Get
            Return IIf(pSelectedIndex = 1, PrimaryHeatingEmitterType, PrimaryHeatingEmitterType_2)
        End Get
        Set(ByVal value As String)
            If pSelectedIndex = 1 Then
                PrimaryHeatingEmitterType = value
            Else
                PrimaryHeatingEmitterType_2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The underscore-named fields follow the same rule: index 1 uses _MainType, and any other
    ''' index uses _MainType_2.
    ''' </summary>
    Public Property p_MainType() As String
        Get
            Return IIf(pSelectedIndex = 1, _MainType, _MainType_2)
        End Get
        Set(ByVal value As String)
            If pSelectedIndex = 1 Then
                _MainType = value
            Else
                _MainType_2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is a string pair for _StoreType, routed on pSelectedIndex = 1 against everything else.
    ''' </summary>
    Public Property p_StoreType() As String
        Get
            Return IIf(pSelectedIndex = 1, _StoreType, _StoreType_2)
        End Get
        Set(ByVal value As String)
            If pSelectedIndex = 1 Then
                _StoreType = value
            Else
                _StoreType_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is a Double pair, converted back from IIf's Object result. Index 1 reads _StoreVolume,
    ''' and others read _StoreVolume_2.
    ''' </summary>
    Public Property p_StoreVolume() As Double
        Get
            Return IIf(pSelectedIndex = 1, _StoreVolume, _StoreVolume_2)
        End Get
        Set(ByVal value As Double)
            If pSelectedIndex = 1 Then
                _StoreVolume = value
            Else
                _StoreVolume_2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is a string pair with the same routing as the other store properties above.
    ''' </summary>
    Public Property p_StoreInsulationType() As String
        Get
            Return IIf(pSelectedIndex = 1, _StoreInsulationType, _StoreInsulationType_2)
        End Get
        Set(ByVal value As String)
            If pSelectedIndex = 1 Then
                _StoreInsulationType = value
            Else
                _StoreInsulationType_2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is a Double pair. Example: pSelectedIndex = 1 and a value of 25 set
    ''' _StoreInsulationThickness, while the _2 field keeps its old value.
    ''' </summary>
    Public Property p_StoreInsulationThickness() As Double
        Get
            Return IIf(pSelectedIndex = 1, _StoreInsulationThickness, _StoreInsulationThickness_2)
        End Get
        Set(ByVal value As Double)
            If pSelectedIndex = 1 Then
                _StoreInsulationThickness = value
            Else
                _StoreInsulationThickness_2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is held as a String pair, not a number, and routed on index 1 against every other
    ''' index.
    ''' </summary>
    Public Property p_LastYearOfManufacture() As String
        Get
            Return IIf(pSelectedIndex = 1, _LastYearOfManufacture, _LastYearOfManufacture_2)
        End Get
        Set(ByVal value As String)
            If pSelectedIndex = 1 Then
                _LastYearOfManufacture = value
            Else
                _LastYearOfManufacture_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is a Boolean pair. IIf returns the chosen field as Object, which converts back to
    ''' Boolean.
    ''' </summary>
    Public Property pCondensingBoiler() As Boolean
        Get
            Return IIf(pSelectedIndex = 1, CondensingBoiler, CondensingBoiler_2)
        End Get
        Set(ByVal value As Boolean)
            If pSelectedIndex = 1 Then
                CondensingBoiler = value
            Else
                CondensingBoiler_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is a Boolean pair separate from pFanAssistedPresent and p_FanAssisted.
    ''' </summary>
    Public Property pAutoFanAssisted() As Boolean
        Get
            Return IIf(pSelectedIndex = 1, AutoFanAssisted, AutoFanAssisted_2)
        End Get
        Set(ByVal value As Boolean)
            If pSelectedIndex = 1 Then
                AutoFanAssisted = value
            Else
                AutoFanAssisted_2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is a Double pair with the usual rule: index 1 gives _BoilerECase, and any other index
    ''' gives _BoilerECase_2.
    ''' </summary>
    Public Property p_BoilerECase() As Double
        Get
            Return IIf(pSelectedIndex = 1, _BoilerECase, _BoilerECase_2)
        End Get
        Set(ByVal value As Double)
            If pSelectedIndex = 1 Then
                _BoilerECase = value
            Else
                _BoilerECase_2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is a Double pair with the same two-way routing as p_BoilerECase.
    ''' </summary>
    Public Property p_BoilerEWater() As Double
        Get
            Return IIf(pSelectedIndex = 1, _BoilerEWater, _BoilerEWater_2)
        End Get
        Set(ByVal value As Double)
            If pSelectedIndex = 1 Then
                _BoilerEWater = value
            Else
                _BoilerEWater_2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is a string pair. A write at an index other than 1 goes to _ServiceProvision_2.
    ''' </summary>
    Public Property p_ServiceProvision() As String
        Get
            Return IIf(pSelectedIndex = 1, _ServiceProvision, _ServiceProvision_2)
        End Get
        Set(ByVal value As String)
            If pSelectedIndex = 1 Then
                _ServiceProvision = value
            Else
                _ServiceProvision_2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is a string pair routed like the other heating properties.
    ''' </summary>
    Public Property p_HWVessel() As String
        Get
            Return IIf(pSelectedIndex = 1, _HWVessel, _HWVessel_2)
        End Get
        Set(ByVal value As String)
            If pSelectedIndex = 1 Then
                _HWVessel = value
            Else
                _HWVessel_2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is a separate pair from pFlueType's fields. Code that reads one flue property does not
    ''' see values written through the other.
    ''' </summary>
    Public Property p_FlueType() As String
        Get
            Return IIf(pSelectedIndex = 1, _FlueType, _FlueType_2)
        End Get
        Set(ByVal value As String)
            If pSelectedIndex = 1 Then
                _FlueType = value
            Else
                _FlueType_2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is an Integer pair, converted back from IIf's Object result, with index 1 against every
    ''' other index.
    ''' </summary>
    Public Property pNoOfWarmAir() As Integer
        Get
            Return IIf(pSelectedIndex = 1, NoOfWarmAir, NoOfWarmAir_2)
        End Get
        Set(ByVal value As Integer)
            If pSelectedIndex = 1 Then
                NoOfWarmAir = value
            Else
                NoOfWarmAir_2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is a Boolean pair that stays independent of the FanAssistedPresent and AutoFanAssisted
    ''' fields.
    ''' </summary>
    Public Property p_FanAssisted() As Boolean
        Get
            Return IIf(pSelectedIndex = 1, _FanAssisted, _FanAssisted_2)
        End Get
        Set(ByVal value As Boolean)
            If pSelectedIndex = 1 Then
                _FanAssisted = value
            Else
                _FanAssisted_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is a Boolean pair. The setter uses the same pSelectedIndex = 1 test as the getter, so
    ''' reads match writes.
    ''' </summary>
    Public Property p_AutoCombi() As Boolean
        Get
            Return IIf(pSelectedIndex = 1, _AutoCombi, _AutoCombi_2)
        End Get
        Set(ByVal value As Boolean)
            If pSelectedIndex = 1 Then
                _AutoCombi = value
            Else
                _AutoCombi_2 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is a Boolean pair, separate from p_AutoCombi and p_StorageCombi, so setting one does
    ''' not change the others.
    ''' </summary>
    Public Property p_Combi() As Boolean
        Get
            Return IIf(pSelectedIndex = 1, _Combi, _Combi_2)
        End Get
        Set(ByVal value As Boolean)
            If pSelectedIndex = 1 Then
                _Combi = value
            Else
                _Combi_2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the last Boolean pair, with the same two-way routing. Index 1 reads _StorageCombi,
    ''' and any other index reads _StorageCombi_2.
    ''' </summary>
    Public Property p_StorageCombi() As Boolean
        Get
            Return IIf(pSelectedIndex = 1, _StorageCombi, _StorageCombi_2)
        End Get
        Set(ByVal value As Boolean)
            If pSelectedIndex = 1 Then
                _StorageCombi = value
            Else
                _StorageCombi_2 = value
            End If
        End Set
    End Property

End Structure

End Class
