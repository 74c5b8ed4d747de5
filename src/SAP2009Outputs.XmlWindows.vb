' Writes an XML SAP-Windows block from up to twelve numbered window slots held on an RdSAP2009Data
' object. Slots whose WindowLocation equals s_NA are skipped. Each slot that is kept has its raw
' values passed through the converters BuildingPartCode, GlazingInstalledCode, WindowTypeCode,
' OpeningDataSourceCode and WindowOrientationCode. WriteStartElementString then emits those values
' as child elements under the shared prefix and namespace. Every element the method opens, it also
' closes, so the writer's nesting is the same on return as on entry. Option Compare Text makes
' string = and <> comparisons case-insensitive, which covers the s_NA checks when the compared
' values are strings.
Option Compare Text

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    ''' <summary>
    ''' Expects objWriter to be positioned where a child element may start, such as inside an
    ''' already open parent element. The container and per-window elements are started with only the
    ''' namespace, so XmlWriter uses whatever prefix is already bound to strNS in scope. The leaf
    ''' elements go through WriteStartElementString with strPrefix and strNS. Nothing is returned;
    ''' the XML written to objWriter is the whole result.
    ''' </summary>
    Private Sub PopulateSAPWindows(ByVal objRdData As RdSAP2009Data, ByVal objWriter As System.Xml.XmlWriter, ByVal strPrefix As String, ByVal strNS As String)

        'If there is no window data then no need to add the SAP-Windows element
        If objRdData.WindowLocation1 = s_NA _
        And objRdData.WindowLocation2 = s_NA _
        And objRdData.WindowLocation3 = s_NA _
        And objRdData.WindowLocation4 = s_NA _
        And objRdData.WindowLocation5 = s_NA _
        And objRdData.WindowLocation6 = s_NA _
        And objRdData.WindowLocation7 = s_NA _
        And objRdData.WindowLocation8 = s_NA _
        And objRdData.WindowLocation9 = s_NA _
        And objRdData.WindowLocation10 = s_NA _
        And objRdData.WindowLocation11 = s_NA _
        And objRdData.WindowLocation12 = s_NA Then
        Else
            ' Reached only when at least one of the twelve locations differs from s_NA. Because
            ' the Then branch above is empty, a data object with every slot at s_NA produces no
            ' SAP-Windows element at all, rather than an empty one. If only slot 7 is set, this
            ' container holds exactly one SAP-Window.
            objWriter.WriteStartElement("SAP-Windows", strNS)
            ' Slots are tested independently, so gaps are allowed: with slots 1 and 3 set and slot
            ' 2 at s_NA, two SAP-Window elements are written, for slot 1 then slot 3. Output order
            ' always follows slot number. The child-element order is identical in every slot
            ' block, so editing one block without the others would make windows from different
            ' slots come out in different shapes.
            If objRdData.WindowLocation1 <> s_NA Then
                objWriter.WriteStartElement("SAP-Window", strNS)
                ' The skip test above uses the raw WindowLocation1 value, while the element
                ' carries the value after BuildingPartCode has converted it.
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Location", BuildingPartCode(objRdData.WindowLocation1))
                ' The area is handed over unconverted, so its text form is whatever
                ' WriteStartElementString produces for the value it receives.
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Area", objRdData.WindowArea1)
                ' The glazing code depends on two inputs, the window type and the
                ' DoubleGlazingValuesKnown1 flag. The same flag also decides, just below, whether
                ' the three measured-value elements appear, so that flag changes both this code
                ' and the element count.
                WriteStartElementString(objWriter, strPrefix, strNS, "Glazing-Type", GlazingInstalledCode(objRdData.WindowType1, objRdData.DoubleGlazingValuesKnown1))
                ' The Window-Type element is derived from the Rooflight1 value alone, not from
                ' WindowType1.
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Type", WindowTypeCode(objRdData.Rooflight1))
                ' When this flag is not True, U-Value, Solar-Transmittance and Data-Source are
                ' left out entirely rather than written empty. In that case DoubleGlazingUValue1,
                ' DoubleGlazingGValue1 and DoubleGlazingSource1 are never read.
                If objRdData.DoubleGlazingValuesKnown1 = True Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "U-Value", objRdData.DoubleGlazingUValue1)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Transmittance", objRdData.DoubleGlazingGValue1)
                    ' The source is converted through OpeningDataSourceCode, unlike the U-value
                    ' and solar value, which are written as given.
                    WriteStartElementString(objWriter, strPrefix, strNS, "Data-Source", OpeningDataSourceCode(objRdData.DoubleGlazingSource1))
                End If
                ' Orientation is written after the optional group in both branches, so it is
                ' always the last child of a SAP-Window.
                WriteStartElementString(objWriter, strPrefix, strNS, "Orientation", WindowOrientationCode(objRdData.WindowOrientation1))
                ' Each SAP-Window start must be closed inside its own If block. If this line were
                ' missing, the next slot's SAP-Window would be nested inside this one, and the
                ' final WriteEndElement would close the wrong element.
                objWriter.WriteEndElement() 'SAP window
            End If

            ' Slot 2 repeats slot 1 field for field, reading only the properties with suffix 2.
            ' Any change to the element set or its order has to be copied into all twelve blocks.
            If objRdData.WindowLocation2 <> s_NA Then
                objWriter.WriteStartElement("SAP-Window", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Location", BuildingPartCode(objRdData.WindowLocation2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Area", objRdData.WindowArea2)
                WriteStartElementString(objWriter, strPrefix, strNS, "Glazing-Type", GlazingInstalledCode(objRdData.WindowType2, objRdData.DoubleGlazingValuesKnown2))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Type", WindowTypeCode(objRdData.Rooflight2))
                If objRdData.DoubleGlazingValuesKnown2 = True Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "U-Value", objRdData.DoubleGlazingUValue2)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Transmittance", objRdData.DoubleGlazingGValue2)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Data-Source", OpeningDataSourceCode(objRdData.DoubleGlazingSource2))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Orientation", WindowOrientationCode(objRdData.WindowOrientation2))
                objWriter.WriteEndElement() 'SAP window
            End If
            ' Slot 3 follows the same pattern. Mixing a suffix here, such as WindowArea2, would
            ' silently pair another slot's data with this location.
            If objRdData.WindowLocation3 <> s_NA Then
                objWriter.WriteStartElement("SAP-Window", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Location", BuildingPartCode(objRdData.WindowLocation3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Area", objRdData.WindowArea3)
                WriteStartElementString(objWriter, strPrefix, strNS, "Glazing-Type", GlazingInstalledCode(objRdData.WindowType3, objRdData.DoubleGlazingValuesKnown3))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Type", WindowTypeCode(objRdData.Rooflight3))
                If objRdData.DoubleGlazingValuesKnown3 = True Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "U-Value", objRdData.DoubleGlazingUValue3)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Transmittance", objRdData.DoubleGlazingGValue3)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Data-Source", OpeningDataSourceCode(objRdData.DoubleGlazingSource3))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Orientation", WindowOrientationCode(objRdData.WindowOrientation3))
                objWriter.WriteEndElement() 'SAP window
            End If
            If objRdData.WindowLocation4 <> s_NA Then
                objWriter.WriteStartElement("SAP-Window", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Location", BuildingPartCode(objRdData.WindowLocation4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Area", objRdData.WindowArea4)
                WriteStartElementString(objWriter, strPrefix, strNS, "Glazing-Type", GlazingInstalledCode(objRdData.WindowType4, objRdData.DoubleGlazingValuesKnown4))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Type", WindowTypeCode(objRdData.Rooflight4))
                If objRdData.DoubleGlazingValuesKnown4 = True Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "U-Value", objRdData.DoubleGlazingUValue4)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Transmittance", objRdData.DoubleGlazingGValue4)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Data-Source", OpeningDataSourceCode(objRdData.DoubleGlazingSource4))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Orientation", WindowOrientationCode(objRdData.WindowOrientation4))
                objWriter.WriteEndElement() 'SAP window
            End If
            ' As a worked count for slot 5: with DoubleGlazingValuesKnown5 False the SAP-Window
            ' gets five children (location, area, glazing type, window type and orientation). With
            ' it True the element gets eight, because U-Value, Solar-Transmittance and Data-Source
            ' sit between window type and orientation.
            If objRdData.WindowLocation5 <> s_NA Then
                objWriter.WriteStartElement("SAP-Window", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Location", BuildingPartCode(objRdData.WindowLocation5))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Area", objRdData.WindowArea5)
                WriteStartElementString(objWriter, strPrefix, strNS, "Glazing-Type", GlazingInstalledCode(objRdData.WindowType5, objRdData.DoubleGlazingValuesKnown5))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Type", WindowTypeCode(objRdData.Rooflight5))
                If objRdData.DoubleGlazingValuesKnown5 = True Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "U-Value", objRdData.DoubleGlazingUValue5)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Transmittance", objRdData.DoubleGlazingGValue5)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Data-Source", OpeningDataSourceCode(objRdData.DoubleGlazingSource5))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Orientation", WindowOrientationCode(objRdData.WindowOrientation5))
                objWriter.WriteEndElement() 'SAP window
            End If
            If objRdData.WindowLocation6 <> s_NA Then
                objWriter.WriteStartElement("SAP-Window", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Location", BuildingPartCode(objRdData.WindowLocation6))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Area", objRdData.WindowArea6)
                WriteStartElementString(objWriter, strPrefix, strNS, "Glazing-Type", GlazingInstalledCode(objRdData.WindowType6, objRdData.DoubleGlazingValuesKnown6))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Type", WindowTypeCode(objRdData.Rooflight6))
                If objRdData.DoubleGlazingValuesKnown6 = True Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "U-Value", objRdData.DoubleGlazingUValue6)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Transmittance", objRdData.DoubleGlazingGValue6)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Data-Source", OpeningDataSourceCode(objRdData.DoubleGlazingSource6))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Orientation", WindowOrientationCode(objRdData.WindowOrientation6))
                objWriter.WriteEndElement() 'SAP window
            End If
            If objRdData.WindowLocation7 <> s_NA Then
                objWriter.WriteStartElement("SAP-Window", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Location", BuildingPartCode(objRdData.WindowLocation7))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Area", objRdData.WindowArea7)
                WriteStartElementString(objWriter, strPrefix, strNS, "Glazing-Type", GlazingInstalledCode(objRdData.WindowType7, objRdData.DoubleGlazingValuesKnown7))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Type", WindowTypeCode(objRdData.Rooflight7))
                If objRdData.DoubleGlazingValuesKnown7 = True Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "U-Value", objRdData.DoubleGlazingUValue7)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Transmittance", objRdData.DoubleGlazingGValue7)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Data-Source", OpeningDataSourceCode(objRdData.DoubleGlazingSource7))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Orientation", WindowOrientationCode(objRdData.WindowOrientation7))
                objWriter.WriteEndElement() 'SAP window
            End If
            ' Slot 8 follows the same pattern, and its output is emitted only after slots 1 to 7
            ' have been handled.
            If objRdData.WindowLocation8 <> s_NA Then
                objWriter.WriteStartElement("SAP-Window", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Location", BuildingPartCode(objRdData.WindowLocation8))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Area", objRdData.WindowArea8)
                WriteStartElementString(objWriter, strPrefix, strNS, "Glazing-Type", GlazingInstalledCode(objRdData.WindowType8, objRdData.DoubleGlazingValuesKnown8))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Type", WindowTypeCode(objRdData.Rooflight8))
                If objRdData.DoubleGlazingValuesKnown8 = True Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "U-Value", objRdData.DoubleGlazingUValue8)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Transmittance", objRdData.DoubleGlazingGValue8)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Data-Source", OpeningDataSourceCode(objRdData.DoubleGlazingSource8))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Orientation", WindowOrientationCode(objRdData.WindowOrientation8))
                objWriter.WriteEndElement() 'SAP window
            End If
            If objRdData.WindowLocation9 <> s_NA Then
                objWriter.WriteStartElement("SAP-Window", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Location", BuildingPartCode(objRdData.WindowLocation9))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Area", objRdData.WindowArea9)
                WriteStartElementString(objWriter, strPrefix, strNS, "Glazing-Type", GlazingInstalledCode(objRdData.WindowType9, objRdData.DoubleGlazingValuesKnown9))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Type", WindowTypeCode(objRdData.Rooflight9))
                If objRdData.DoubleGlazingValuesKnown9 = True Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "U-Value", objRdData.DoubleGlazingUValue9)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Transmittance", objRdData.DoubleGlazingGValue9)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Data-Source", OpeningDataSourceCode(objRdData.DoubleGlazingSource9))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Orientation", WindowOrientationCode(objRdData.WindowOrientation9))
                objWriter.WriteEndElement() 'SAP window
            End If
            If objRdData.WindowLocation10 <> s_NA Then
                objWriter.WriteStartElement("SAP-Window", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Location", BuildingPartCode(objRdData.WindowLocation10))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Area", objRdData.WindowArea10)
                WriteStartElementString(objWriter, strPrefix, strNS, "Glazing-Type", GlazingInstalledCode(objRdData.WindowType10, objRdData.DoubleGlazingValuesKnown10))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Type", WindowTypeCode(objRdData.Rooflight10))
                If objRdData.DoubleGlazingValuesKnown10 = True Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "U-Value", objRdData.DoubleGlazingUValue10)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Transmittance", objRdData.DoubleGlazingGValue10)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Data-Source", OpeningDataSourceCode(objRdData.DoubleGlazingSource10))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Orientation", WindowOrientationCode(objRdData.WindowOrientation10))
                objWriter.WriteEndElement() 'SAP window
            End If
            ' Slot 11 follows the same pattern, with the same optional group of three
            ' measured-value elements.
            If objRdData.WindowLocation11 <> s_NA Then
                objWriter.WriteStartElement("SAP-Window", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Location", BuildingPartCode(objRdData.WindowLocation11))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Area", objRdData.WindowArea11)
                WriteStartElementString(objWriter, strPrefix, strNS, "Glazing-Type", GlazingInstalledCode(objRdData.WindowType11, objRdData.DoubleGlazingValuesKnown11))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Type", WindowTypeCode(objRdData.Rooflight11))
                If objRdData.DoubleGlazingValuesKnown11 = True Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "U-Value", objRdData.DoubleGlazingUValue11)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Transmittance", objRdData.DoubleGlazingGValue11)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Data-Source", OpeningDataSourceCode(objRdData.DoubleGlazingSource11))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Orientation", WindowOrientationCode(objRdData.WindowOrientation11))
                objWriter.WriteEndElement() 'SAP window
            End If
            ' Slot 12 is the last one checked. No window data beyond twelve slots is read, so the
            ' container holds between one and twelve SAP-Window elements.
            If objRdData.WindowLocation12 <> s_NA Then
                objWriter.WriteStartElement("SAP-Window", strNS)
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Location", BuildingPartCode(objRdData.WindowLocation12))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Area", objRdData.WindowArea12)
                WriteStartElementString(objWriter, strPrefix, strNS, "Glazing-Type", GlazingInstalledCode(objRdData.WindowType12, objRdData.DoubleGlazingValuesKnown12))
                WriteStartElementString(objWriter, strPrefix, strNS, "Window-Type", WindowTypeCode(objRdData.Rooflight12))
                If objRdData.DoubleGlazingValuesKnown12 = True Then
                    WriteStartElementString(objWriter, strPrefix, strNS, "U-Value", objRdData.DoubleGlazingUValue12)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Solar-Transmittance", objRdData.DoubleGlazingGValue12)
                    WriteStartElementString(objWriter, strPrefix, strNS, "Data-Source", OpeningDataSourceCode(objRdData.DoubleGlazingSource12))
                End If
                WriteStartElementString(objWriter, strPrefix, strNS, "Orientation", WindowOrientationCode(objRdData.WindowOrientation12))
                objWriter.WriteEndElement() 'SAP window
            End If

            ' Closes the SAP-Windows container opened at the start of this Else branch. It runs
            ' only on that branch, so the start and end calls stay paired whichever slots were
            ' written.
            objWriter.WriteEndElement() 'SAP windows
        End If
    End Sub

End Class
