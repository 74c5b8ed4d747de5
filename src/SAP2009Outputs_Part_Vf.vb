' Turns the text labels stored for a dwelling into the numeric or short string codes written to
' the output, with one private lookup function per field: solar water heating, building part,
' conservatory, main heating and emitter, room-in-roof insulation, glazing, windows, and flat
' position. Each function maps its label, plus any other field that changes that label's meaning,
' to a code. Labels it does not recognise raise System.Exception with the offending value quoted,
' so bad data stops output instead of producing a guessed code. Option Compare Text makes every
' Select Case string match in these functions case-insensitive.
Option Compare Text

Partial Public Class SAP2009Outputs
  Inherits SAP2009Calculations

#Region "new code 31/12/2011"

  ''' <summary>
  ''' Maps the collector label to 1–3. Any other text, including an empty string, throws.
  ''' </summary>
  Private Function SolarCollectorTypeCode(ByVal strSolarHeatingCollectorType As String) As Integer
    Select Case strSolarHeatingCollectorType
      Case "Unglazed" : Return 1
      Case "Flat plate" : Return 2
      Case "Evacuated tube" : Return 3
      Case Else : Throw New System.Exception("Invalid SolarCollectorTypeCode """ & strSolarHeatingCollectorType & """")
    End Select
  End Function

  Private Function SolarCollectorDataSourceCode(ByVal strSolarHeatingCollectorSource As String) As Integer
    Select Case strSolarHeatingCollectorSource
      Case "SAP default value" : Return 1
      Case "Declared value" : Return 2
      Case Else : Throw New System.Exception("Invalid SolarCollectorDataSourceCode """ & strSolarHeatingCollectorSource & """")
    End Select
  End Function

  ''' <summary>
  ''' s_NA maps to 9, after the eight compass points 1–8, so a collector with no orientation still
  ''' gets a valid code rather than an exception.
  ''' </summary>
  Private Function SolarCollectorOrientationCode(ByVal strSolarHeatingCollectorOrientation As String) As Integer
    Select Case strSolarHeatingCollectorOrientation
      Case "North" : Return 1
      Case "North East" : Return 2
      Case "East" : Return 3
      Case "South East" : Return 4
      Case "South" : Return 5
      Case "South West" : Return 6
      Case "West" : Return 7
      Case "North West" : Return 8
      Case s_NA : Return 9
      Case Else : Throw New System.Exception("Invalid SolarCollectorOrientationCode """ & strSolarHeatingCollectorOrientation & """")
    End Select
  End Function

  ''' <summary>
  ''' The first case matches only the label spelled exactly as written here. With Option Compare
  ''' Text, case is ignored but spelling is not.
  ''' </summary>
  Private Function SolarCollectorAngleCode(ByVal strSolarHeatingCollectorAngle As String) As Integer
    Select Case strSolarHeatingCollectorAngle
      Case "Horizongal" : Return 1
      Case "30 degrees" : Return 2
      Case "45 degrees" : Return 3
      Case "60 degrees" : Return 4
      Case "Vertical" : Return 5
      Case Else : Throw New System.Exception("Invalid SolarCollectorAngleCode """ & strSolarHeatingCollectorAngle & """")
    End Select
  End Function

  Private Function SolarCollectorOvershadingCode(ByVal strSolarHeatingShading As String) As Integer
    Select Case strSolarHeatingShading
      Case "None or very little" : Return 1
      Case "Modest" : Return 2
      Case "Significant" : Return 3
      Case "Heavy" : Return 4
      Case Else : Throw New System.Exception("Invalid SolarCollectorOvershadingCode """ & strSolarHeatingShading & """")
    End Select
  End Function

  ''' <summary>
  ''' DistributionLossSource_Unknown is a shared constant, matched by its value. It gives 0, while
  ''' the two real pump types give 1 and 2.
  ''' </summary>
  Private Function SolarPumpTypeCode(ByVal strSolarHeatingPumpType As String) As Integer
    Select Case strSolarHeatingPumpType
      Case DistributionLossSource_Unknown : Return 0
      Case "Electrically powered" : Return 1
      Case "PV powered" : Return 2
      Case Else : Throw New System.Exception("Invalid SolarPumpTypeCode """ & strSolarHeatingPumpType & """")
    End Select
  End Function

  ''' <summary>
  ''' The main property is 0, and extensions take the number in their brackets, so "Extension (3)"
  ''' gives 3. A fifth extension throws.
  ''' </summary>
  Private Function BuildingPartCode(ByVal value As String) As Integer
    '<BuildingPart>Main Property</BuildingPart>
    '<BuildingPart>Extension (1)</BuildingPart>
    Select Case value
      Case "Main Property" : Return 0
      Case "Extension (1)" : Return 1
      Case "Extension (2)" : Return 2
      Case "Extension (3)" : Return 3
      Case "Extension (4)" : Return 4
      Case Else : Throw New System.Exception("Invalid BuildingPartCode specified """ & value & """")
    End Select
  End Function

  ''' <summary>
  ''' Returns text, not a number, because half storeys are kept. 0.5 is rounded up to "1", and 3.5
  ''' and 4 storeys are capped at "3". For example, "1.5 storey" gives "1.5" but "3.5 storey" gives
  ''' "3".
  ''' </summary>
  Private Function ConservatoryHeightCode(ByVal value As String) As String
    Select Case value
      Case "0.5 storey", "1 storey" : Return "1"
      Case "1.5 storey" : Return "1.5"
      Case "2 storey" : Return "2"
      Case "2.5 storey" : Return "2.5"
      Case "3 storey", "3.5 storey", "4 storey" : Return "3"
      Case Else : Throw New System.Exception("ConservatoryHeightCode is invalid """ & value & """")
    End Select
  End Function

  Private Function ConservatoryTypeCode(ByVal value As String) As Integer
    Select Case value
      Case "No Conservatory" : Return 1
      Case "Separated, No Fixed Heaters" : Return 2
      Case "Separated, Fixed Heaters" : Return 3
      Case "Not Separated" : Return 4
      Case Else : Throw New System.Exception("Invalid ConservatoryTypeCode """ & value & """")
    End Select
  End Function

  ''' <summary>
  ''' Select Case True takes the first true case, so order matters. Group 1 is tested before the
  ''' heat pump efficiency source, and that source is tested before groups 2–7. HeatingGroup is a
  ''' String compared with Integers, so it is converted to a number for each test. Any path that
  ''' leaves code at 0 throws.
  ''' </summary>
  Private Function MainHeatingCategoryCode(ByVal EfficiencySource As String, ByVal HeatingGroup As String, ByVal HeatingType1 As String, ByVal HeatingType3 As String, ByVal EmitterType As String) As Integer
    Dim code As Integer
    ' With no main heating, the code is 1 whatever the group or efficiency source.
    If HeatingType1 = "None" Then
      code = 1
    Else
      Select Case True
        ' Within group 1, a micro-cogeneration database source gives 3 and any other source gives
        ' 2.
        Case HeatingGroup = 1 : code = IIf(EfficiencySource = BOILER_SOURCE_DATABASE_COGEN, 3, 2)
        ' A heat pump database source outside group 1 gives 5 for warm air emitters and 4
        ' otherwise. Example: group "5" with this source gives 4 or 5 here and never reaches the
        ' group 5 case.
        Case EfficiencySource = BOILER_SOURCE_DATABASE_HEAT_PUMP : code = IIf(EmitterType = "Warm air system", 5, 4)
        Case HeatingGroup = 2 : code = 4
        Case HeatingGroup = 3 : code = 6
        Case HeatingGroup = 4 : code = 7
        Case HeatingGroup = 7 : code = IIf(HeatingType3 = "Electric underfloor htg", 8, 11)
        Case HeatingGroup = 5 : code = IIf(IsMH_HeatPumpDrySystem(HeatingType3), 5, 9)
        Case HeatingGroup = 6 : code = 10
        Case Else : code = 0
      End Select
    End If
    If code > 0 Then
      Return code
    Else
      Throw New System.Exception("Unable to find a match for MainHeatingCategoryCode")
    End If
  End Function

  Private Function BoilerDataSourceCode(ByVal BoilerSelect As String, ByVal HeatingType1 As String) As Integer
    ' These early returns run before the Select. A community scheme with a source starting
    ' "Manufacturers " gives 2, although the list below would give 1 for "Manufacturers Data -
    ' SEDBUK 2009". StartsWith is a .NET method, so Option Compare Text does not make it
    ' case-insensitive.
    If HeatingType1.StartsWith("Community scheme") And BoilerSelect.StartsWith("Manufacturers ") Then Return 2
    If BoilerSelect = s_NA And HeatingType1 = "None" Then Return 2

    ' Every database and manufacturer source gives 1, and BOILER_SOURCE_LIST gives 2.
    Select Case BoilerSelect
      Case "Manufacturers Data - SEDBUK 2009",
           BOILER_SOURCE_DATABASE_GAS,
           BOILER_SOURCE_DATABASE_COOKER,
           BOILER_SOURCE_DATABASE_COGEN,
           "Boiler Efficiency Database (Gas-LPG-Oil)",
           "Boiler Efficiency Database (Micro-Cogeneration)",
           "Manufacturers Declared Value",
           "Boiler Efficiency Database (Cooker Boilers)",
           BOILER_SOURCE_DATABASE_HEAT_PUMP : Return 1
      Case BOILER_SOURCE_LIST : Return 2
      Case Else : Throw New System.Exception("Invalid BoilerDataSourceCode """ & BoilerSelect & """")
    End Select
  End Function

  Private Function BoilerFlueTypeCode(ByVal value As String) As Integer
    '<MainHeatingFlueType>Open</MainHeatingFlueType>
    '<MainHeatingFlueType>Room Sealed</MainHeatingFlueType>
    Select Case value
      Case "Open" : Return 1
      Case "Room Sealed" : Return 2
      Case Else : Throw New System.Exception("Invalid BoilerFlueTypeCode """ & value & """")
    End Select
  End Function


  ''' <summary>
  ''' An electric underfloor main heating type gives 2 before the emitter text is looked at. In that
  ''' case an emitter label that would otherwise throw is never checked.
  ''' </summary>
  Private Function HeatEmitterCode(ByVal strEmitterType As String, ByVal strPrimaryHeatingType3 As String) As Integer
    Select Case True
      Case IsMH_ElectricUnderfloor(strPrimaryHeatingType3) : Return 2
      Case Else
        Select Case strEmitterType
          Case "Radiators" : Return 1
          Case "Underfloor" : Return 2
          Case "Fan coil units" : Return 3 'not offered by RdSAP assessor
          ' Warm air, N/A and DHW-only emitters share 0, meaning there are no wet emitters to
          ' code.
          Case "Warm air system", s_NA, "Not relevant (supplies DHW only)" : Return 0
          Case Else : Throw New System.Exception("Invalid HeatEmitterCode """ & strEmitterType & """")
        End Select
    End Select
  End Function

  ''' <summary>
  ''' The result is text because the codes mix digits with letter codes.
  ''' </summary>
  Private Function RoomInRoofInsulationCode(ByVal RoomsInRoofInsulationType As String, ByVal RoomsInRoofWallInsulationThickness As String, ByVal fRoomsInRoofKnown As Boolean) As String
    '<RoomInRoofInsulationCode>1</RoomInRoofInsulationCode> None
    '<RoomInRoofInsulationCode>2</RoomInRoofInsulationCode> Flat Ceiling Only
    '<RoomInRoofInsulationCode>3</RoomInRoofInsulationCode> Pitched And Flat  50mm
    '<RoomInRoofInsulationCode>4</RoomInRoofInsulationCode> Pitched And Flat  100mm
    '<RoomInRoofInsulationCode>5</RoomInRoofInsulationCode> Pitched And Flat  150mm
    '<RoomInRoofInsulationCode>NK</RoomInRoofInsulationCode> Not known OR not applicable
    '<RoomInRoofInsulationCode>ND</RoomInRoofInsulationCode> No data
    '<RoomInRoofInsulationCode>NI</RoomInRoofInsulationCode> No insulation, see Appendix S for more information.
    Select Case RoomsInRoofInsulationType
      ' For the unknown value, the flag chooses "NI" when the room in roof is known, or "0"
      ' otherwise.
      Case DistributionLossSource_Unknown : Return If(fRoomsInRoofKnown, "NI", "0") 'normal single room in roof
      Case "None", s_NA : Return "1"
      Case "Flat Ceiling Only" : Return "2"
      ' Only "All Elements" depends on the wall thickness. For example, "100mm" gives "4". An
      ' unknown or N/A thickness gives "NI".
      Case "All Elements"
        Select Case RoomsInRoofWallInsulationThickness
          Case "50mm" : Return "3"
          Case "100mm" : Return "4"
          Case "150mm" : Return "5"
          Case DistributionLossSource_Unknown, s_NA : Return "NI"
          Case Else : Throw New System.Exception("Invalid RoomInRoofInsulationCode thickness unknown " & RoomsInRoofWallInsulationThickness)
        End Select
      Case Else : Throw New System.Exception("Invalid RoomInRoofInsulationCode """ & RoomsInRoofInsulationType & """")
    End Select
  End Function

  Private Function GlazingInstalledCode(ByVal value As String, ByVal fUValueKnown As Boolean) As String
    ' Double glazing without a known U-value is coded by install date. Contains is a .NET method,
    ' so it is case-sensitive, unlike the Select Case matches.
    If value.Contains("Double") And fUValueKnown = False Then
      Select Case value
        Case "A] Double, Pre 2002", "A] Double, Pre 2003", "A] Double, Pre 2006" : Return "1"
        Case "B] Double, 2002 or Later", "B] Double, 2003 or Later", "B] Double, 2006 or Later" : Return "2"
        Case "C] Double, Unknown Date" : Return "3"
        Case Else
          Throw New System.Exception("Invalid GlazingInstalledCode")
      End Select
    Else
      ' The remaining glazing is coded by type and by whether the U-value is known. Only the exact
      ' label "A] Double" reaches 7. Triple glazing gives 6 without a known U-value and 8 with
      ' one.
      Select Case True
        Case value = "D] Secondary" : Return "4"
        Case value = "E] Single" : Return "5"
        Case value = "F] Triple" And fUValueKnown = False : Return "6"
        Case value = "A] Double" And fUValueKnown : Return "7"
        Case value = "F] Triple" And fUValueKnown : Return "8"
        Case value = s_NA : Return "ND"
        Case Else : Throw New System.Exception("Invalid GlazingTypeCode """ & value & """")
      End Select
    End If
  End Function

  Private Function WindowTypeCode(ByVal value As String) As Integer
    '#	Window Type
    '1	Not roof-window
    '2	Roof-window

    Select Case value
      ' Both the numeric and the Boolean text forms are accepted. With Option Compare Text, "true"
      ' matches as well as "True".
      Case "0", "False" : Return 1
      Case "1", "True" : Return 2
      Case Else : Throw New System.Exception("Invalid WindowTypeCode """ & value & """")
    End Select
  End Function

  Private Function WindowOrientationCode(ByVal value As String) As Integer
    '#	Orientation
    '0	Unknown
    '1	North
    '2	North East
    '3	East
    '4	South East
    '5	South
    '6	South West
    '7	West
    '8	North West
    '9	Horizontal

    Select Case value
      ' In a VB string comparison Nothing equals "", so a null orientation returns 0 (unknown)
      ' instead of throwing.
      Case "", s_NA, Nothing : Return 0
      Case "North" : Return 1
      Case "North East" : Return 2
      Case "East" : Return 3
      Case "South East" : Return 4
      Case "South" : Return 5
      Case "South West" : Return 6
      Case "West" : Return 7
      Case "North West" : Return 8
      Case "Horizontal" : Return 9
      Case Else : Throw New System.Exception("Invalid WindowOrientationCode """ & value & """")
    End Select
  End Function

  Private Function BlockStoreyCode(ByVal BlockFloorLevel As String, ByVal DwellingType2 As String) As String
    ' Basement dwellings give "-1" whatever floor level is stored.
    If DwellingType2 = "Basement" Then Return "-1"
    Select Case BlockFloorLevel
      ' Floors 0–9 are zero-padded to two characters. For example, "7" gives "07".
      Case "0" : Return "00"
      Case "1" : Return "01"
      Case "2" : Return "02"
      Case "3" : Return "03"
      Case "4" : Return "04"
      Case "5" : Return "05"
      Case "6" : Return "06"
      Case "7" : Return "07"
      Case "8" : Return "08"
      Case "9" : Return "09"
      ' Floors 10–20 are returned unchanged.
      Case "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20" : Return BlockFloorLevel
      ' This case never throws. "21", an empty string and non-numeric text all give "20+".
      Case Else : Return "20+"
    End Select
  End Function

  Private Function HeatLossCorridorCode(ByVal value As String) As Integer
    '#	Heat Loss Corridor
    '0	No Heat Loss Corridor
    '1	Heated Corridor
    '2	Unheated Corridor
    Select Case value
      ' Corridor text maps to 0–2, matching the table above. Any other text throws.
      Case "No Corridor" : Return 0
      Case "Heated Corridor" : Return 1
      Case "Unheated Corridor" : Return 2
      Case Else : Throw New System.Exception("unknown HeatLossCorridorCode """ & value & """")
    End Select
  End Function

  ''' <summary>
  ''' Flat position maps to 0–3, from basement to top floor. Any other text throws.
  ''' </summary>
  Private Function FlatLevelCode(ByVal value As String) As Integer
    '#	Flat Level		
    '0	Basement
    '1	Ground-Floor
    '2	Mid-Floor
    '3	Top-Floor
    Select Case value
      Case "Basement" : Return 0
      Case "Ground-Floor" : Return 1
      Case "Mid-Floor" : Return 2
      Case "Top-Floor" : Return 3
      Case Else : Throw New System.Exception("unknown FlatLevelCode """ & value & """")
    End Select
  End Function

#End Region

End Class
