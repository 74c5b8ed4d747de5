' Writes the heating part of an XML output record through a caller-supplied XmlWriter, converting
' the RdSAP input values into code values with helper functions. The output is, in order: a
' Main-Heating-Details block with one or two Main-Heating entries, then the water heating code and
' fuel, secondary heating, immersion type, cylinder details, air conditioning, an optional solar
' water heating block and a WWHRS block. Option Compare Text makes every = and <> string test in
' the file case-insensitive, so "None" also matches "NONE". The XML element order follows the
' order of the write calls, so moving a call moves its element.
Option Compare Text

Imports NLog
Imports System.Xml

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

#Region " Private Methods - Not Accessible Outside Of Class "

#Region " XML Formatting "

    ''' <summary>
    ''' Expects the writer to be positioned inside an open parent element. The method adds sibling
    ''' elements after it in a fixed sequence and closes every element it opens, so the caller's
    ''' element depth is unchanged when it returns.
    ''' </summary>
    Private Sub PopulateSAPHeating( _
      ByVal objData As SAP2009Data, _
      ByVal objCalc As SAP2009XMLresults, _
      ByVal objRdData As RdSAP2009Data, _
      ByVal objWriter As XmlWriter, _
      ByVal strPrefix As String, _
      ByVal strNS As String)

        objWriter.WriteStartElement("Main-Heating-Details", strNS)
        ' The two fractions divide the heating between the first and second main systems. They are
        ' split only for an individual system with two heating systems. For example,
        ' BoilerFraction_2 = 0.35 gives a primary fraction of 0.65 and a secondary fraction of
        ' 0.35.
        Dim dblPrimaryFraction As Double
        Dim dblSecondaryFraction As Double
        If IsMH_Individual(objData.PrimaryHeatingType) Then
            If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
                dblPrimaryFraction = 1 - objRdData.BoilerFraction_2
                dblSecondaryFraction = objRdData.BoilerFraction_2
            Else
                dblPrimaryFraction = 1
                dblSecondaryFraction = 0
            End If
        Else
            dblPrimaryFraction = 1
            dblSecondaryFraction = 0
        End If

        objWriter.WriteStartElement("Main-Heating", strNS)
        WriteStartElementString(objWriter, strPrefix, strNS, "Main-Heating-Number", 1)
        WriteStartElementString(objWriter, strPrefix, strNS, "Main-Heating-Category", MainHeatingCategoryCode(objRdData.BoilerSelect, objRdData.PrimaryHeatingGroup, objRdData.PrimaryHeatingType1, objRdData.PrimaryHeatingType3, objData.EmitterType))
        ' AwayFromZero rounding sends midpoints upward in magnitude. For example, 0.125 becomes
        ' 0.13 rather than the banker's-rounding result of 0.12.
        WriteStartElementString(objWriter, strPrefix, strNS, "Main-Heating-Fraction", Math.Round(dblPrimaryFraction, 2, MidpointRounding.AwayFromZero))
        WriteStartElementString(objWriter, strPrefix, strNS, "Main-Heating-Data-Source", BoilerDataSourceCode(objRdData.BoilerSelect, objRdData.PrimaryHeatingType1))
        ' Data source code 1 identifies the boiler by its index number, zero-padded to six digits,
        ' so 1234 is written as "001234". Any other code writes the SAP heating code instead. The
        ' second system follows the same rule.
        If BoilerDataSourceCode(objRdData.BoilerSelect, objRdData.PrimaryHeatingType1) = 1 Then
            WriteStartElementString(objWriter, strPrefix, strNS, "Boiler-Index-Number", objRdData.BoilerCode.ToString("000000"))
        Else
            WriteStartElementString(objWriter, strPrefix, strNS, "SAP-Main-Heating-Code", objRdData.HeatingCodePrimary)
        End If
        ' The community flag for the fuel code comes from the primary heating type. System 2
        ' always passes False for this flag.
        WriteStartElementString(objWriter, strPrefix, strNS, "Main-Fuel-Type", HeatingFuelTypeCode(objRdData.PrimaryHeatingType2, IsMH_Community(objData.PrimaryHeatingType), False))
        WriteStartElementString(objWriter, strPrefix, strNS, "Main-Heating-Control", objRdData.HeatingCodeControls)
        ' Flue details are written only when a real flue type is recorded. The fan-flue element
        ' also needs one of the two fan-assisted flags to be set.
        If objRdData.FlueType <> s_NA And objRdData.FlueType <> "None" Then
            WriteStartElementString(objWriter, strPrefix, strNS, "Boiler-Flue-Type", BoilerFlueTypeCode(objRdData.FlueType))
            If objRdData._FanAssisted Or objRdData.AutoFanAssisted Then WriteStartElementString(objWriter, strPrefix, strNS, "Fan-Flue-Present", BooleanToYN(objRdData.FanAssistedPresent))
        End If
        WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Emitter-Type", HeatEmitterCode(objRdData.PrimaryHeatingEmitterType, objRdData.PrimaryHeatingType3))
        WriteStartElementString(objWriter, strPrefix, strNS, "Has-FGHRS", BooleanToYN(objRdData.FGHRSPresent1))
        If objRdData.FGHRSPresent1 Then WriteStartElementString(objWriter, strPrefix, strNS, "FGHRS-Index-Number", objRdData.FGHRSCode1)
        objWriter.WriteEndElement()
        ' A second Main-Heating entry is written only when system 2 has a type other than "None".
        ' It has the same child elements as system 1, in the same order.
        If objRdData.PrimaryHeatingType1_2 <> "None" Then
            objWriter.WriteStartElement("Main-Heating", strNS)
            WriteStartElementString(objWriter, strPrefix, strNS, "Main-Heating-Number", 2)
            WriteStartElementString(objWriter, strPrefix, strNS, "Main-Heating-Category", MainHeatingCategoryCode(objRdData.BoilerSelect_2, objRdData.PrimaryHeatingGroup_2, objRdData.PrimaryHeatingType1_2, objRdData.PrimaryHeatingType3_2, objData.EmitterType2))
            WriteStartElementString(objWriter, strPrefix, strNS, "Main-Heating-Fraction", Math.Round(dblSecondaryFraction, 2, MidpointRounding.AwayFromZero))
            WriteStartElementString(objWriter, strPrefix, strNS, "Main-Heating-Data-Source", BoilerDataSourceCode(objRdData.BoilerSelect_2, objRdData.PrimaryHeatingType1_2))
            If BoilerDataSourceCode(objRdData.BoilerSelect_2, objRdData.PrimaryHeatingType1_2) = 1 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Boiler-Index-Number", objRdData.BoilerCode_2.ToString("000000"))
            Else
                WriteStartElementString(objWriter, strPrefix, strNS, "SAP-Main-Heating-Code", objRdData.HeatingCodePrimary_2)
            End If
            WriteStartElementString(objWriter, strPrefix, strNS, "Main-Fuel-Type", HeatingFuelTypeCode(objRdData.PrimaryHeatingType2_2, False, False))
            WriteStartElementString(objWriter, strPrefix, strNS, "Main-Heating-Control", objRdData.HeatingCodeControls_2)
            ' Unlike system 1, this test checks only for s_NA, not "None". A boiler that only
            ' heats hot water omits its flue type but can still report a fan flue.
            If objRdData.FlueType_2 <> s_NA Then
                If Not objRdData.BoilerDHWOnly_2 Then WriteStartElementString(objWriter, strPrefix, strNS, "Boiler-Flue-Type", BoilerFlueTypeCode(objRdData.FlueType_2))
                If objRdData._FanAssisted_2 Or objRdData.AutoFanAssisted_2 Then WriteStartElementString(objWriter, strPrefix, strNS, "Fan-Flue-Present", BooleanToYN(objRdData.FanAssistedPresent_2))
            End If
            ' A boiler that only heats hot water has no emitters, so code "0" is written in place
            ' of a looked-up emitter code.
            If objRdData.BoilerDHWOnly_2 Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Emitter-Type", "0")
            Else
                WriteStartElementString(objWriter, strPrefix, strNS, "Heat-Emitter-Type", HeatEmitterCode(objRdData.PrimaryHeatingEmitterType_2, objRdData.PrimaryHeatingType3_2))
            End If
            WriteStartElementString(objWriter, strPrefix, strNS, "Has-FGHRS", BooleanToYN(objRdData.FGHRSPresent2))
            If objRdData.FGHRSPresent2 Then WriteStartElementString(objWriter, strPrefix, strNS, "FGHRS-Index-Number", objRdData.FGHRSCode2)
            objWriter.WriteEndElement()
        End If
        ' This closes Main-Heating-Details. The elements that follow are its siblings under the
        ' caller's parent element.
        objWriter.WriteEndElement()

        ' For community hot water only, the code and fuel come from the DHW-only fields and the
        ' fuel is always treated as community. Otherwise the community flag depends on whether the
        ' water heating comes from a community scheme.
        If IsWH_CommunityHotWaterOnly(objRdData.WaterHeatingType) Then
            WriteStartElementString(objWriter, strPrefix, strNS, "Water-Heating-Code", objData.DHWonlyHeatingCode)
            WriteStartElementString(objWriter, strPrefix, strNS, "Water-Heating-Fuel", HeatingFuelTypeCode(objRdData.DHWOnlyFuel, True, False))
        Else
            WriteStartElementString(objWriter, strPrefix, strNS, "Water-Heating-Code", objData.HeatingCodeWater)
            WriteStartElementString(objWriter, strPrefix, strNS, "Water-Heating-Fuel", HeatingFuelTypeCode(objRdData.WaterHeatingFuel, IsWH_FromCommunityScheme(objRdData.WaterHeatingType), False))
        End If

        ' Secondary heating is written only when a type was chosen. The third argument True
        ' selects the secondary form of the fuel code.
        If objRdData.SecondaryHeatingType1 <> "(Not Selected)" And objRdData.SecondaryHeatingType1 <> "None" Then
            WriteStartElementString(objWriter, strPrefix, strNS, "Secondary-Heating-Type", objRdData.HeatingCodeSecondary)
            WriteStartElementString(objWriter, strPrefix, strNS, "Secondary-Fuel-Type", HeatingFuelTypeCode(objRdData.SecondaryHeatingType1, False, True))
        End If

        ' String.Contains is an ordinal .NET method and is not affected by Option Compare Text.
        ' Only the lowercase text "immersion" matches here.
        If objRdData.WaterHeatingType.Contains("immersion") Then
            WriteStartElementString(objWriter, strPrefix, strNS, "Immersion-Heating-Type", ImmersionHeatingTypeCode(objRdData.WaterHeatingType))
        End If

        ' Cylinder details are written only when a cylinder size is recorded. Each following
        ' element is skipped when its own value is unavailable. The else branch still writes a
        ' Cylinder-Size element, using the "None" code with a zero size.
        If objRdData.CylinderSize <> s_NA Then
            WriteStartElementString(objWriter, strPrefix, strNS, "Cylinder-Size", CylinderSizeCode(objRdData.CylinderSize, objRdData.OtherCylinderSize))
            If objRdData.CylinderInsulationType <> "No Access" Then WriteStartElementString(objWriter, strPrefix, strNS, "Cylinder-Insulation-Type", CylinderInsulationTypeCode(objRdData.CylinderInsulationType))
            If objRdData.CylinderInsulationThickness <> s_NA Then WriteStartElementString(objWriter, strPrefix, strNS, "Cylinder-Insulation-Thickness", CylinderThicknessCode(objRdData.CylinderInsulationThickness))
            ' The thermostat flag is written only for non-community, non-electric-immersion water
            ' heating. Both the cylinder size and the insulation type must also have been seen,
            ' meaning neither is "No Access".
            If Not IsWH_FromCommunityScheme(objRdData.WaterHeatingType) And Not IsWH_ElectricImmersion(objRdData.WaterHeatingType) And _
                objRdData.CylinderSize <> "No Access" And objRdData.CylinderInsulationType <> "No Access" Then WriteStartElementString(objWriter, strPrefix, strNS, "Cylinder-Thermostat", BooleanToYN(objRdData.CylinderStatPresent))
        Else
            WriteStartElementString(objWriter, strPrefix, strNS, "Cylinder-Size", CylinderSizeCode("None", 0))
        End If

        ' This flag uses True/False text, while the other yes/no elements in this method use
        ' BooleanToYN.
        WriteStartElementString(objWriter, strPrefix, strNS, "Has-Fixed-Air-Conditioning", BooleanToTrueFalse(objRdData.FixedAirConditioningPresent))

        ' The solar block needs both flags to be set. A solar system that is present but whose
        ' details are unknown produces no solar element at all.
        If objRdData.SolarHeatingPresent And objRdData.SolarHeatingKnown Then
            objWriter.WriteStartElement("Solar-Water-Heating-Details", strNS)
            WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Panel-Aperture-Area", objRdData.SolarHeatingArea)
            WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Panel-Collector-Type", SolarCollectorTypeCode(objRdData.SolarHeatingCollectorType))
            WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Panel-Collector-Data-Source", SolarCollectorDataSourceCode(objRdData.SolarHeatingCollectorSource))
            ' The stored efficiency is a fraction and is written as a percentage, so 0.75 is
            ' written as 75.
            WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Panel-Collector-Zero-Loss-Efficiency", objRdData.SolarHeatingZLCEfficiency * 100)
            WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Panel-Collector-Heat-Loss-Rate", objRdData.SolarHeatingAreaCollectorHeatLoss)
            WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Panel-Collector-Orientation", SolarCollectorOrientationCode(objRdData.SolarHeatingCollectorOrientation))
            WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Panel-Collector-Pitch", SolarCollectorAngleCode(objRdData.SolarHeatingCollectorAngle))
            WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Panel-Collector-Overshading", SolarCollectorOvershadingCode(objRdData.SolarHeatingShading))
            WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Water-Pump", SolarPumpTypeCode(objRdData.SolarHeatingPumpType))
            WriteStartElementString(objWriter, strPrefix, strNS, "Store-Volume-Details-Known", BooleanToYN(objRdData.SolarHeatingStorageKnown))
            If objRdData.SolarHeatingStorageKnown Then
                WriteStartElementString(objWriter, strPrefix, strNS, "Dedicated-Solar-Volume", objRdData.SolarHeatingStorageVolume)
                ' A total store volume is added only when the cylinder size was entered as the
                ' TB_SOURCE_OTHER choice, and it reuses that entered size.
                If objRdData.CylinderSize = TB_SOURCE_OTHER Then WriteStartElementString(objWriter, strPrefix, strNS, "Total-Store-Volume", objRdData.OtherCylinderSize)
                WriteStartElementString(objWriter, strPrefix, strNS, "Combined-Cylinder", BooleanToYN(objRdData.SolarHeatingStorageCombined))
            End If
            objWriter.WriteEndElement()
        End If

        ' The WWHRS element is always written with its three room counts. The index number and
        ' shower counts for each system are added only when that system is present.
        objWriter.WriteStartElement("WWHRS", strNS)
        WriteStartElementString(objWriter, strPrefix, strNS, "Rooms-With-Bath-And-Or-Shower", objRdData.WWHRSRooms)
        WriteStartElementString(objWriter, strPrefix, strNS, "Rooms-With-Mixer-Shower-No-Bath", objRdData.WWHRSRooms2)
        WriteStartElementString(objWriter, strPrefix, strNS, "Rooms-With-Bath-And-Mixer-Shower", objRdData.WWHRSRooms3)
        If objRdData.WWHRSPresent1 Then
            WriteStartElementString(objWriter, strPrefix, strNS, "WWHRS-Index-Number1", objRdData.WWHRSCode1)
            WriteStartElementString(objWriter, strPrefix, strNS, "Mixer-Showers-With-System1-With-Bath", objRdData.WWHRSShowersBath1)
            WriteStartElementString(objWriter, strPrefix, strNS, "Mixer-Showers-With-System1-Without-Bath", objRdData.WWHRSShowersNoBath1)
        End If
        If objRdData.WWHRSPresent2 Then
            WriteStartElementString(objWriter, strPrefix, strNS, "WWHRS-Index-Number2", objRdData.WWHRSCode2)
            WriteStartElementString(objWriter, strPrefix, strNS, "Mixer-Showers-With-System2-With-Bath", objRdData.WWHRSShowersBath2)
            WriteStartElementString(objWriter, strPrefix, strNS, "Mixer-Showers-With-System2-Without-Bath", objRdData.WWHRSShowersNoBath2)
        End If
        objWriter.WriteEndElement()

    End Sub

#End Region

#End Region

End Class
