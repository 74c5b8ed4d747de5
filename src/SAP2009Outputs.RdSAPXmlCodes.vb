' Translates descriptive survey values, passed as strings, into the numeric or short text codes
' the class outputs, with one private lookup function per field. Each function is a Select Case
' over exact phrases. Under Option Compare Text these matches, and every other string equality in
' the file, ignore letter case. Any value a function does not list raises a plain Exception that
' quotes the rejected input, so bad data stops output instead of producing a default code. Some
' lookups take a second argument that refines the code, and none keep state, so they can be called
' in any order.
Option Compare Text
Option Strict Off
Option Explicit On
Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    ''' <summary>
    ''' Only the first character is checked. It is upper-cased and returned if it is a letter A to
    ''' K, so "c" or "c anything" returns "C" and the rest is ignored. Null or empty input throws
    ''' before Substring could fail on it.
    ''' </summary>
    Private Function ConstructionDateCode(ByVal value As String) As String
        If String.IsNullOrEmpty(value) Then Throw New Exception("Invalid ConstructionDateCode ""NULL""")
        Select Case value.Substring(0, 1).ToUpper
            Case "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K" : Return value.Substring(0, 1).ToUpper
            Case Else : Throw New Exception("Invalid ConstructionDateCode """ & value & """")
        End Select
    End Function

    ''' <summary>
    ''' Unknown maps to 0 and the three construction phrases map to 1-3. Any other text throws.
    ''' </summary>
    Private Function FloorConstructionCode(ByVal value As String) As Integer
        Select Case value
            Case DistributionLossSource_Unknown : Return 0
            Case "Solid" : Return 1
            Case "Suspended Timber" : Return 2
            Case "Suspended Not Timber" : Return 3
            Case Else : Throw New Exception("Invalid FloorConstructionCode """ & value & """")
        End Select
    End Function

    Private Function FloorInsulationCode(ByVal value As String) As Integer
        Select Case value
            Case DistributionLossSource_Unknown : Return 0
            Case "As Built" : Return 1
            Case "Retro Fitted" : Return 2
            Case Else : Throw New Exception("Invalid FloorInsulationCode """ & value & """")
        End Select
    End Function

    ''' <summary>
    ''' Codes 6 and 7 are never produced: "System Build" gives 8 and "Cob" gives 9. There is no
    ''' unknown case, so an unknown construction throws.
    ''' </summary>
    Private Function WallConstructionCode(ByVal value As String) As Integer
        Select Case value
            Case "Stone (Granite or Whin)" : Return 1
            Case "Stone (Sandstone)" : Return 2
            Case "Solid Brick" : Return 3
            Case "Cavity" : Return 4
            Case "Timber Frame" : Return 5
            Case "System Build" : Return 8
            Case "Cob" : Return 9
            Case Else : Throw New Exception("Invalid WallConstructionCode """ & value & """")
        End Select
    End Function
    Private Function WallInsulationCode(ByVal WallInsulation As String, ByVal WallConstruction As String) As Integer
        ' This check runs before the Select. Not-applicable insulation on a timber-frame wall is
        ' coded 4, like "As Built", while the same value on any other construction reaches the
        ' Select and gets 5.
        If WallInsulation = s_NA And WallConstruction = "Timber Frame" Then Return 4
        Select Case WallInsulation
            Case "External" : Return 1
            Case "Filled Cavity" : Return 2
            Case "Internal" : Return 3
            Case "As Built" : Return 4
            ' Unknown and not-applicable share code 5.
            Case DistributionLossSource_Unknown, s_NA : Return 5
            Case "Filled Cavity plus External" : Return 6
            Case "Filled Cavity plus Internal" : Return 7
            Case Else
                Throw New Exception("Invalid WallInsulationCode """ & WallInsulation & """")
        End Select
    End Function
    ''' <summary>
    ''' Listed thicknesses pass through unchanged. Unknown and not-applicable both become "NI", so
    ''' the output cannot tell them apart.
    ''' </summary>
    Private Function WallInsulationThicknessCode(ByVal wallInsulationThickness As String) As String
        Select Case wallInsulationThickness
            Case "100mm" : Return "100mm"
            Case "150mm" : Return "150mm"
            Case "50mm" : Return "50mm"
            Case DistributionLossSource_Unknown : Return "NI"
            Case s_NA : Return "NI"
            Case Else : Throw New Exception("Invalid WallInsulationThickness """ & wallInsulationThickness & """")
        End Select
    End Function
    ''' <summary>
    ''' Follows the same rules as the wall thickness lookup: the three thicknesses pass through and
    ''' unknown or not-applicable become "NI".
    ''' </summary>
    Private Function FloorInsulationThicknessCode(ByVal floorInsulationThickness As String) As String
        Select Case floorInsulationThickness
            Case "50mm" : Return "50mm"
            Case "100mm" : Return "100mm"
            Case "150mm" : Return "150mm"
            Case DistributionLossSource_Unknown : Return "NI"
            Case s_NA : Return "NI"
            Case Else
                Throw New Exception("Invalid FloorInsulationThickness """ & floorInsulationThickness & """")
        End Select
    End Function
    ''' <summary>
    ''' NB Code 2 not valid in RdSAP because "Room in Roof Same as Thick Dimensions"
    ''' is only for SAP worksheet not RdSAP worksheet
    ''' </summary>
    Private Function RoofTypeCode(ByVal roofconstruction As String, ByVal accesstoloft As Boolean) As Integer
        ' No branch returns 2.
        Select Case roofconstruction
            Case "Flat" : Return 1
            Case "Another Dwelling Above" : Return 3
            Case "Pitched (Slates or Tiles)"
                ' Loft access splits slate or tile pitched roofs: with access the code is 4,
                ' without it 5.
                If accesstoloft Then
                    Return 4
                Else
                    Return 5
                End If
            Case "Pitched (Thatched)" : Return 6
            Case "Same Dwelling Above" : Return 7
            Case Else : Throw New Exception("Invalid RoofTypeCode """ & roofconstruction & """")
        End Select
    End Function
    ''' <summary>
    ''' Codes are returned as strings because not-applicable maps to "ND" rather than to a number.
    ''' </summary>
    Private Function RoofInsulationLocationCode(ByVal value As String) As String
        Select Case value
            Case "Between Rafters" : Return "1"
            Case "Between Joists" : Return "2"
            Case "No Access" : Return "3"
            Case DistributionLossSource_Unknown : Return "4"
            Case "None" : Return "5"
            Case "Flat Roof Insulation" : Return "6"
            Case s_NA : Return "ND"
            Case Else : Throw New Exception("RoofInsulationLocationCode invalid """ & value & """")
        End Select
    End Function
    Private Function RoofInsulationThicknessCode(ByVal strInsulationThickness As String, Optional strInsulationType As String = Nothing) As String
        ' The insulation type is tested first and overrides the thickness. Type "None" gives "0"
        ' and an unknown type gives "NI", whatever thickness is passed. "ND" at this level needs
        ' both type and thickness to be not applicable. Only after these checks does the thickness
        ' decide.
        If strInsulationType = "None" Then
            Return "0"
        Else
            If strInsulationType = DistributionLossSource_Unknown Then
                Return "NI"
            Else
                If strInsulationType = s_NA And strInsulationThickness = s_NA Then
                    Return "ND"
                Else
                    Select Case strInsulationThickness
                        Case "None" : Return "0"
                        ' Each of these thicknesses is returned as given, while "300mm" becomes
                        ' the open-ended "300mm+".
                        Case "12mm", "25mm", "50mm", "75mm", "100mm", "150mm", "200mm", "250mm" : Return strInsulationThickness
                        Case "300mm" : Return "300mm+"
                        Case DistributionLossSource_Unknown : Return "NI"
                        ' A not-applicable thickness with a type that is not itself not-applicable
                        ' still yields "ND" here.
                        Case s_NA : Return "ND"
                        Case Else : Throw New Exception("Invalid RoofInsulationThicknessCode """ & strInsulationThickness & """")
                    End Select
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Accepts a narrower set than the pitched-roof lookup and has no not-applicable case, so that
    ''' value throws here.
    ''' </summary>
    Private Function FlatRoofInsulationThicknessCode(ByVal value As String) As String
        Select Case value
            Case "None" : Return "0"
            Case "50mm", "100mm", "150mm" : Return value
            Case DistributionLossSource_Unknown : Return "NI"
            Case Else : Throw New Exception("Invalid FlatRoofInsulationThicknessCode """ & value & """")
        End Select
    End Function
    ''' <summary>
    ''' Tariff_24 is a separate meter code, 4, distinct from dual, single and unknown.
    ''' </summary>
    Private Function ElectricMeterTypeCode(ByVal value As String) As Integer
        Select Case value
            Case "Dual" : Return 1
            Case "Single" : Return 2
            Case DistributionLossSource_Unknown : Return 3
            Case Tariff_24 : Return 4
            Case Else : Throw New Exception("Invalid ElectricMeterType Code """ & value & """")
        End Select
    End Function
    ''' <summary>
    ''' The floor type alone selects the code, and 4 and 5 are never returned.
    ''' </summary>
    Private Function HeatLossFloorCode(ByVal strFloorType As String, ByVal strFloorConstruction As String) As Integer
        Select Case strFloorType
            Case "Fully Exposed" : Return 1
            Case "Above Unheated Space" : Return 2
            Case "Above Partially Heated Space" : Return 3
            Case "Another Dwelling Below" : Return 6
            Case "Ground Floor" : Return 7
            Case "Same Dwelling Below" : Return 8
            Case Else : Throw New Exception("unknown HeatLossFloorCode """ & strFloorType & """")
        End Select
    End Function
    ''' <summary>
    ''' Several fuels split on community versus individual heating. For example, "Gas" gives 20 when
    ''' IsCommunity is True and 26 otherwise.
    ''' </summary>
    Private Function HeatingFuelTypeCode(ByVal value As String, ByVal IsCommunity As Boolean, ByVal IsSecondaryHeating As Boolean) As Integer
        Select Case value
            Case "None", s_NA : Return 0
            Case "Bottled LPG" : Return 3
            Case "Anthracite grains", "Anthracite nuts" : Return 5
            Case "Wood logs" : Return 6
            ' Wood pellets used for secondary heating share code 16 with the explicit
            ' secondary-heating phrase.
            Case "Wood pellets" : If IsSecondaryHeating Then Return 16 Else Return 7
            Case "Wood pellets (secondary heating)" : Return 16
            Case "Wood chips" : Return 8
            Case "Dual fuel (mineral and wood)" : Return 9
            Case "Smokeless fuel" : Return 15
            Case "LPG (subject to Special Condition 18)" : Return 17
            ' "B30K" returns 18 only for non-community heating. For community heating the If does
            ' nothing, control leaves the Select and reaches the Throw after it. "B30D", "Biomass"
            ' and "Biogas" work the other way round and are accepted only for community heating.
            Case "B30K" : If Not IsCommunity Then Return 18
            Case "Bioethanol from any biomass source" : Return 19
            Case "Gas" : If IsCommunity Then Return 20 Else Return 26
            Case "LPG" : If IsCommunity Then Return 21 Else Return 27
            Case "Oil" : If IsCommunity Then Return 22 Else Return 28
            Case "B30D" : If IsCommunity Then Return 23
            Case "House coal" : If IsCommunity Then Return 24 Else Return 33
            ' Every electricity tariff phrase, plus Fuel_Unspecified and Fuel_24, collapses to 25
            ' for community heating and 29 otherwise.
            Case "Electricity", "Electricity (7-hour on-peak)", "Electricity (7-hour off-peak)", "Electricity (10-hour on-peak)", "Electricity (10-hour off-peak)", "Electricity (standard)", "Electricity (standard tariff)", Fuel_Unspecified, Fuel_24 : If IsCommunity Then Return 25 Else Return 29
            Case "Waste combustion" : Return 30
            Case "Biomass" : If IsCommunity Then Return 31
            Case "Biogas (landfill or sewage gas)" : If IsCommunity Then Return 32
            Case "Biodiesel from any biomass source" : Return 34
            Case "Biodiesel from used cooking oil" : Return 35
            Case "Rapeseed oil" : Return 36
            Case "Mineral oil or liquid biofuel" : Return 37
            Case Else : Throw New Exception("HeatingFuelTypeCode """ & value & """")
        End Select
        ' Reached only through the one-sided community Ifs above, when their condition is False.
        Throw New Exception("HeatingFuelTypeCode """ & value & """")
    End Function
    ''' <summary>
    ''' Returns the thickness in millimetres as an integer, limited to the seven listed sizes.
    ''' </summary>
    Private Function CylinderThicknessCode(ByVal value As String) As Integer
        Select Case value
            Case "12mm" : Return 12
            Case "25mm" : Return 25
            Case "38mm" : Return 38
            Case "50mm" : Return 50
            Case "80mm" : Return 80
            Case "120mm" : Return 120
            Case "160mm" : Return 160
            Case Else : Throw New Exception("Invalid CylinderThicknessCode """ & value & """")
        End Select
    End Function
    Private Function CylinderSizeCode(ByVal strCylinderSize As String, ByVal intOtherCylinderSize As Integer) As Integer
        ' For TB_SOURCE_OTHER the litre figure is banded into the same codes as the named sizes.
        ' For example, 150 falls in 131-170 and gives 3, and 171 gives 4. A figure below 90
        ' matches no band and throws, and the message quotes strCylinderSize rather than the litre
        ' value.
        If strCylinderSize = TB_SOURCE_OTHER Then
            If intOtherCylinderSize >= 90 And intOtherCylinderSize <= 130 Then Return 2 'Normal
            If intOtherCylinderSize > 130 And intOtherCylinderSize <= 170 Then Return 3 'Medium
            If intOtherCylinderSize > 170 Then Return 4 'Large
            Throw New Exception("Invalid CylinderSizeCode """ & strCylinderSize & """")
        Else
            Select Case strCylinderSize
                ' "No Access" is 0 and "None" is 1, so these two sit below the size codes 2-4.
                Case "No Access" : Return 0
                Case "None" : Return 1
                Case "Normal (90-130 litres)" : Return 2
                Case "Medium (131-170 litres)" : Return 3
                Case "Large (Greater than 170 litres)" : Return 4
                Case Else : Throw New Exception("Invalid CylinderSizeCode """ & strCylinderSize & """")
            End Select
        End If
    End Function
    ''' <summary>
    ''' Code cannot be higher than 2, because "Foam With Insulated Pipework" is no code for this property
    ''' </summary>
    Private Function CylinderInsulationTypeCode(ByVal value As String) As Integer
        Select Case value
            Case "None" : Return 0
            Case "Foam" : Return 1
            Case "Jacket" : Return 2
            Case Else : Throw New Exception("invalid string CylinderInsulationTypeCode """ & value & """")
        End Select
    End Function
    Private Function ImmersionHeatingTypeCode(ByVal value As String) As Integer
        Select Case value
            ' All single or standard immersion phrases give 2 and both dual phrases give 1, so
            ' single has the higher code.
            Case "Electric single immersion", "Elec standard immersion", "Electric immersion", "Elec single immersion (7-hour off-peak)" : Return 2
            Case "Electric dual immersion", "Elec dual immersion (7-hour off-peak)" : Return 1
            Case Else : Throw New Exception("Invalid ImmersionHeatingTypeCode """ & value & """")
        End Select
    End Function


End Class
