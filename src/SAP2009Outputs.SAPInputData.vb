' Renders the input data of a SAP 2009 assessment as the numbered sections 1 to 11e of a PDF
' report, reading values from the project and data objects passed in. Rows are drawn with the
' class's helpers. DrawSectionHeading opens a section, DrawStringC2 prints a caption with its
' value, and DrawString and DrawStringY place table cells at the aCol column positions. DrawLine
' and NewLine separate blocks, and all output shares the vertical position intY. Product names
' come from database tables through sqlOpenDR and sqlFindField using class-level query fields.
' Flag sets from GetFlagsMH and GetFlagsWH decide which heating and hot-water rows appear. Option
' Compare Text makes every string comparison in the file case-insensitive.
Option Compare Text
Option Explicit On

Imports System.Math
Imports System.Data.OleDb
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    ''' <summary>
    ''' Draws the sections strictly in report order, so moving a block moves it in the PDF.
    ''' strTableName, strFieldName, strCriteria, objResult and dr are not declared here, so under
    ''' Option Explicit they are members of the class or its base, and each lookup overwrites the
    ''' values of the previous one. A failed lookup does not stop the report: the product names fall
    ''' back to Nothing and are passed on to the drawing calls as such.
    ''' </summary>
    Private Sub SaveInputData(ByVal objProject As SAP2009Project, ByVal objData As SAP2009Data, ByVal objCalc As SAP2009XMLresults)

        ' Holds the winter efficiency of a hot-water-only boiler, read from its product table in
        ' section 10; it is set to 0 when the lookup finds no row, so 0 is printed then.
        Dim dblValue As Double
        ' X-position of the Heating Fuel column in the community heat-source tables of sections 7
        ' and 10, fixed at 70 units right of aCol(1) rather than at a standard column.
        Dim intX As Integer
        ' Only computed and read inside the individual-heating branch; built first for system 1
        ' and later overwritten with the flags of system 2, so every test after that reassignment
        ' describes the second system.
        Dim negFlagsMH As FlagsMH = Nothing
        ' Built once by GetFlagsWH from the whole data object just before section 10; each fShow
        ' member then gates one hot-water row or block.
        Dim negFlagsWH As FlagsWH = Nothing

        '1. Project Details
        DrawSectionHeading("1. Project Details")

        ' Each DrawStringC2 call prints one captioned row: the fixed caption, then the value from
        ' the data object. The project detail rows print unconditionally, even when a value is
        ' empty.
        DrawStringC2("Assessment Type", objData.SAPSystem)

        DrawStringC2("Country", objData.Region)
        DrawStringC2("Region", objData.ITRegion)
        ' Boolean inputs go through BooleanToYesNo, so the report shows text rather than a raw
        ' True or False; every yes/no row below uses the same helper.
        DrawStringC2("Welsh Language EPC", BooleanToYesNo(objData.WelshEPC))

        DrawStringC2("Assessment Date", objData.SurveyDate)
        DrawStringC2("Certificate Date", objProject.CertificateDate)

        DrawStringC2("Transaction Type", objData.TransactionType)

        DrawStringC2("Related Party Disclosure", objData.RPD)


        'Address
        DrawLine()
        ' A bold DrawStringY call prints a sub-heading in the first column and closes the line, so
        ' the captioned rows start below it.
        DrawStringY("Property Address", aCol(1), XFontStyle.Bold)
        DrawStringC2("UPRN/Plot No/Drawing No", objProject.UPRN)
        ' Left keeps at most the first 90 characters of the first address line; a shorter value
        ' prints whole, and Nothing becomes an empty string instead of raising an error.
        DrawStringC2("Address (1) or Property Description", Microsoft.VisualBasic.Left(objProject.Address1, 90))
        ' Optional address lines print only when non-empty; VB treats a Nothing string as equal to
        ' vbNullString, so a missing line and a blank line are both skipped.
        If objProject.Address2 <> vbNullString Then DrawStringC2("Address (2)", objProject.Address2)
        If objProject.Address3 <> vbNullString Then DrawStringC2("Address (3)", objProject.Address3)
        If objProject.Town <> vbNullString Then DrawStringC2("Town", objProject.Town)
        If objProject.County <> vbNullString Then DrawStringC2("County", objProject.County)
        If objProject.PostCode <> vbNullString Then DrawStringC2("Postcode", objProject.PostCode)


        'Dwelling classification
        Dim strEnvelopeName As String, strOrientationName As String
        Dim strManufacturer As String, strModel As String, strModelQualifier As String
        Dim objEnvelope As SAP2009Data_Envelopes, objOpening As SAP2009Data_Openings

        DrawLine()
        DrawStringY("Classification", aCol(1), XFontStyle.Bold)

        DrawStringC2("Dwelling Type", objData.DwellingType1)

        ' Option Compare Text makes this match case-insensitive, so 'house' also counts. Any other
        ' dwelling type reuses DwellingType2 under the caption Entrance Level instead of
        ' Detachment.
        If objData.DwellingType1 = "House" Or objData.DwellingType1 = "Bungalow" Then
            DrawStringC2("Detachment", objData.DwellingType2)
        Else
            DrawStringC2("Entrance Level", objData.DwellingType2)
        End If

        'Date of Construction
        If objData.SAPSystem = SAP_SYSTEM_NEW_BUILT Then
            ' Printed as Year of Completion for new-built assessments and as Main Property Age for
            ' existing ones; with any other SAPSystem value neither branch runs and the date is
            ' left out.
            DrawStringC2("Year of Completion", objData.YearOfConstruction)
        ElseIf objData.SAPSystem = SAP_SYSTEM_EXISTING Then
            DrawStringC2("Main Property Age", objData.YearOfConstruction)
        End If

        '2. General Details
        NewLine()
        ' Every section after the first is preceded by a NewLine call, which leaves a gap before
        ' its heading.
        DrawSectionHeading("2. General Details")

        DrawStringC2("Electricity Tariff", objData.ElectricityTariff)

        DrawStringC2("Separated and Heated Conservatory Present", BooleanToYesNo(objData.SeparatedConservatoryPresent))

        'Orientation        
        DrawStringC2("Front of Dwelling Orientation", objData.ITOrientation)

        DrawStringC2("Terrain Type", objData.MWT_TerrainType)

        ' Habitable room counts are only reported for existing-dwelling assessments, so new-built
        ' reports omit both rows; the lighting counts below print for either system.
        If objData.SAPSystem = SAP_SYSTEM_EXISTING Then
            DrawStringC2("No of Habitable Rooms", objData.NoOfHabitableRooms)
            DrawStringC2("No of Heated Habitable Rooms", objData.NoOfHeatedHabitableRooms)
        End If
        DrawStringC2("Total Fixed Lighting Outlets", objData.NoOfLights)
        DrawStringC2("No of Fixed Low Energy Lighting Outlets", objData.NoOfLowEnergyLights)

        '3. Walls, Roofs and Floors
        NewLine()
        DrawSectionHeading("3. Walls, Roofs and Floors")

        DrawStringC2("Warmer Living Area (m²)", objData.LivingRoomArea)

        'TMP
        DrawLine()
        DrawStringY("Thermal Mass Parameter", aCol(1), XFontStyle.Bold)
        DrawStringC2("TMP Source", objData.TMPKnown)
        ' The numeric TMP value is shown only when the source differs from the SAP_TMP constant;
        ' when it matches, just the source row appears.
        If objData.TMPKnown <> SAP_TMP Then DrawStringC2("TMP Value", objData.TMPValue)

        'Envelope
        DrawLine()
        DrawStringY("Envelopes", aCol(1), XFontStyle.Bold)
        ' Header row of the envelope table: five captions at aCol(1) to aCol(5), with the last one
        ' drawn through DrawStringY to end the header line.
        DrawString("Name", aCol(1), XFontStyle.Underline)
        DrawString("U-Value", aCol(2))
        DrawString("K-Value", aCol(3))
        DrawString("Area (m²)", aCol(4))
        DrawStringY("Height (m)", aCol(5))

        ' One row per envelope element, in collection order; an empty collection leaves only the
        ' header. U-value, K-value and height print only when greater than zero, so an unset 0
        ' shows as a blank cell, while the area is always printed.
        For Each objEnvelope In objData.Envelopes

            DrawString(objEnvelope.Name, aCol(1), XFontStyle.Regular)
            If objEnvelope.UValue > 0 Then DrawString(objEnvelope.UValue, aCol(2))
            If objEnvelope.KValue > 0 Then DrawString(objEnvelope.KValue, aCol(3))
            DrawString(objEnvelope.Area, aCol(4))
            If objEnvelope.Height > 0 Then DrawString(objEnvelope.Height, aCol(5))

            ' All envelope cells are drawn with DrawString, so the row is ended by hand with a
            ' fixed step of 10 in intY, and PageHandler is called with the new position before the
            ' next row is drawn.
            intY += 10
            PageHandler()

        Next

        '4. Doors, Windows and Rooflights
        NewLine()
        DrawSectionHeading("4. Doors, Windows and Rooflights")

        DrawStringC2("Overshading", objData.Shading)

        'Openings
        DrawLine()
        DrawStringY("Openings", aCol(1), XFontStyle.Bold)
        ' Location starts at aCol(2) and Orientation at aCol(4), leaving aCol(3) and aCol(5) free
        ' for the longer text of those two columns; the data cells below reuse the same positions.
        DrawString("Name", aCol(1), XFontStyle.Underline)
        DrawString("Location", aCol(2))
        DrawString("Orientation", aCol(4))
        DrawString("F. Factor", aCol(6))
        DrawString("U-Value", aCol(7))
        DrawString("g-Value", aCol(8))
        DrawStringY("Area (m²)", aCol(9))

        ' One row per opening. Each row ends through DrawStringY on the area cell, not through the
        ' manual intY step and PageHandler call that the envelope loop uses.
        For Each objOpening In objData.Openings

            'envelope name
            strTableName = "991 RdSAP2009-P_Data-Envelopes"
            ' An opening stores only EnvelopeCode, so the envelope name is fetched from the
            ' envelopes table. The code is joined unquoted into the criterion; for example, code 3
            ' gives the filter EnvelopeCode = 3.
            strFieldName = "Name"
            strCriteria = "EnvelopeCode = " & objOpening.EnvelopeCode
            ' sqlFindField returns True when a matching record is found and leaves the Name in
            ' objResult, which NullToZLS turns into the text to print. When nothing matches, the
            ' name passed to the Location cell is Nothing.
            If sqlFindField(strTableName, strFieldName, objResult, strCriteria) Then
                strEnvelopeName = NullToZLS(objResult)
            Else
                strEnvelopeName = Nothing
            End If

            ' Orientation is stored as a code and translated to its display name through the
            ' Orientation lookup.
            strOrientationName = GetNameFrom_SAPTable("Orientation", objOpening.OrientationCode)

            ' The two north-based orientation names are shortened by writing the degree sign in
            ' place of the word; for example, 'Outside 30 degrees of North' becomes 'Outside 30°
            ' of North'. Every other name prints unchanged.
            If strOrientationName = "Outside 30 degrees of North" Then
                strOrientationName = "Outside 30° of North"
            ElseIf strOrientationName = "Inside 30 degrees of North" Then
                strOrientationName = "Inside 30° of North"
            End If

            DrawString(objOpening.Name, aCol(1), XFontStyle.Regular)
            DrawString(strEnvelopeName, aCol(2))

            DrawString(strOrientationName, aCol(4))
            ' Frame factor and g-value print only when positive, the same rule as the optional
            ' envelope numbers; U-value and area are always printed.
            If objOpening.FrameFactor > 0 Then DrawString(objOpening.FrameFactor, aCol(6))
            DrawString(objOpening.UValue, aCol(7))
            If objOpening.GValue > 0 Then DrawString(objOpening.GValue, aCol(8))

            DrawStringY(objOpening.Area, aCol(9))

        Next


        '5. Thermal Bridging
        NewLine()
        DrawSectionHeading("5. Thermal Bridging")

        ' With known details off, only the single Y-value is reported. With them on, the Y-value
        ' is omitted and the junction table of 23 entries follows instead.
        DrawStringC2("Use Known Details", BooleanToYesNo(objData.TBknown))

        If Not objData.TBknown Then DrawStringC2("Y-Value", objData.TBYValue)

        If objData.TBknown Then
            DrawLine()

            DrawString("Junction Type", aCol(1), XFontStyle.Underline)
            DrawString("Source", aCol(2))
            DrawString("W/mK", aCol(5))
            DrawStringY("Length (m)", aCol(6))

            DrawStringY("Junctions with an External Wall", aCol(1), XFontStyle.Bold)
            ' SaveInputData_TB takes one junction per call: its caption plus the matching numbered
            ' source, W/mK value and length fields. Entries 1 to 18 are the external-wall
            ' junctions, passed in fixed numeric order.
            SaveInputData_TB("Steel lintel with perforated steel base plate", objData.TBsource1, objData.TBvalue1, objData.TBlength1)
            SaveInputData_TB("Other lintels (including other steel lintels)", objData.TBsource2, objData.TBvalue2, objData.TBlength2)
            SaveInputData_TB("Sill", objData.TBsource3, objData.TBvalue3, objData.TBlength3)
            SaveInputData_TB("Jamb", objData.TBsource4, objData.TBvalue4, objData.TBlength4)
            SaveInputData_TB("Ground floor", objData.TBsource5, objData.TBvalue5, objData.TBlength5)
            SaveInputData_TB("Intermediate floor within a dwelling", objData.TBsource6, objData.TBvalue6, objData.TBlength6)
            SaveInputData_TB("Intermediate floor between dwellings (in blocks of flats)", objData.TBsource7, objData.TBvalue7, objData.TBlength7)
            SaveInputData_TB("Balcony within a dwelling", objData.TBsource8, objData.TBvalue8, objData.TBlength8)
            SaveInputData_TB("Balcony between dwellings", objData.TBsource9, objData.TBvalue9, objData.TBlength9)
            SaveInputData_TB("Eaves (insulation at ceiling level)", objData.TBsource10, objData.TBvalue10, objData.TBlength10)
            SaveInputData_TB("Eaves (insulation at rafter level)", objData.TBsource11, objData.TBvalue11, objData.TBlength11)
            SaveInputData_TB("Gable (insulation at ceiling level)", objData.TBsource12, objData.TBvalue12, objData.TBlength12)
            SaveInputData_TB("Gable (insulation at rafter level)", objData.TBsource13, objData.TBvalue13, objData.TBlength13)
            SaveInputData_TB("Flat roof", objData.TBsource14, objData.TBvalue14, objData.TBlength14)
            SaveInputData_TB("Flat roof with parapet", objData.TBsource15, objData.TBvalue15, objData.TBlength15)
            SaveInputData_TB("Corner (normal)", objData.TBsource16, objData.TBvalue16, objData.TBlength16)
            SaveInputData_TB("Corner (inverted)", objData.TBsource17, objData.TBvalue17, objData.TBlength17)
            SaveInputData_TB("Party wall between dwellings", objData.TBsource18, objData.TBvalue18, objData.TBlength18)

            ' The party-wall line and sub-heading print only when at least one of entries 19 to 23
            ' has a non-empty source. The five calls below run either way, and SaveInputData_TB
            ' decides how an entry with no source is treated.
            If objData.TBsource19 <> vbNullString _
             Or objData.TBsource20 <> vbNullString _
             Or objData.TBsource21 <> vbNullString _
             Or objData.TBsource22 <> vbNullString _
             Or objData.TBsource23 <> vbNullString _
             Then

                DrawLine()
                DrawStringY("Junctions with a Party Wall", aCol(1), XFontStyle.Bold)

            End If

            SaveInputData_TB("Ground floor", objData.TBsource19, objData.TBvalue19, objData.TBlength19)
            SaveInputData_TB("Intermediate floor within a dwelling", objData.TBsource20, objData.TBvalue20, objData.TBlength20)
            SaveInputData_TB("Intermediate floor between dwellings (in blocks of flats)", objData.TBsource21, objData.TBvalue21, objData.TBlength21)
            SaveInputData_TB("Roof (insulation at ceiling level)", objData.TBsource22, objData.TBvalue22, objData.TBlength22)
            SaveInputData_TB("Roof (insulation at rafter level)", objData.TBsource23, objData.TBvalue23, objData.TBlength23)

        End If

        '6. Ventilation
        NewLine()
        DrawSectionHeading("6. Ventilation")

        DrawStringY("Pressure Test", aCol(1), XFontStyle.Bold)
        DrawStringC2("Pressure Test Type", objData.PressureTestType)

        'pressure test result
        If objData.PressureTestType <> PRESSURE_TEST_NONE Then
            ' Any pressure test type other than PRESSURE_TEST_NONE prints the q50 result; untested
            ' dwellings get the five structural and draught inputs of the Else branch instead.
            DrawStringC2("Pressure Test Result (q50)", objData.PressureTestValue)

            'not tested - additional parameters
        Else
            DrawLine()
            DrawStringY("Additional Ventilation Parameters (Not Pressure Tested)", aCol(1), XFontStyle.Bold)
            DrawStringC2("Wall Structure", objData.WallStructure)
            DrawStringC2("Floor Type", objData.FloorType)
            DrawStringC2("Percentage of Windows and Doors Draught Stripped", objData.PercentDraughtStripped)
            DrawStringC2("No of Floors", objData.NoOfStoreys)
            DrawStringC2("Draught Lobby Present", BooleanToYesNo(objData.DraughtLobbyPresent))
        End If


        DrawLine()
        DrawStringY("Ventilation Parameters", aCol(1), XFontStyle.Bold)
        ' Chimney and flue counts form a small table, with main heating, secondary heating and
        ' other columns at aCol(2), aCol(4) and aCol(6).
        DrawString("Main Heating", aCol(2), XFontStyle.Underline)
        DrawString("Secondary Heating", aCol(4))
        ' The third column caption is the TB_SOURCE_OTHER constant, the same constant that marks
        ' an 'other' choice for cylinder volume and insulation thickness in section 10.
        DrawStringY(TB_SOURCE_OTHER, aCol(6))
        DrawString("No of Open Chimneys", aCol(1), XFontStyle.Regular)
        DrawString(objData.NoOfChimneysMH, aCol(2))
        DrawString(objData.NoOfChimneysSH, aCol(4))
        DrawStringY(objData.NoOfChimneysOther, aCol(6))
        DrawString("No of Open Flues", aCol(1))
        DrawString(objData.NoOfFluesMH, aCol(2))
        DrawString(objData.NoOfFluesSH, aCol(4))
        DrawStringY(objData.NoOfFluesOther, aCol(6))

        DrawLine()
        DrawStringC2("No of Intermittent Fans", objData.NoOfFans)
        DrawStringC2("No of Passive Vents", objData.NoOfVents)
        DrawStringC2("No of Flueless Gas Fires", objData.NoOfGasFires)

        DrawStringC2("No of Sheltered Sides", objData.NoOfShelteredSides)

        DrawLine()
        DrawStringC2("Ventilation Type", objData.VentilationType)

        ' Mechanical ventilation details are skipped only for the two types named here. Because
        ' this is an And of two <> tests, any other value, an empty one included, enters the
        ' block.
        If objData.VentilationType <> "Natural" And objData.VentilationType <> "Positive input (from loft space)" Then
            DrawStringC2("Source of Mechanical Ventilation Parameters", objData.VentilationSource)

            'If database
            DrawLine()
            DrawStringY("Mechanical Ventilation Parameters", aCol(1), XFontStyle.Bold)
            ' A database source prints brand, model and version from the product table that
            ' matches the ventilation type. A manufacturer source prints the free-text description
            ' instead, and any other source prints no product name.
            If objData.VentilationSource = "Product Database" Then
                ' IsMEVdecentralised chooses between the decentralised and centralised product
                ' tables; the product is then found by ProductCode, joined unquoted as a number.
                strTableName = IIf(IsMEVdecentralised(objData.VentilationType), "991 RdSAP2009-Product_MV_Decentralised", "991 RdSAP2009-Product_MV_Centralised")
                strCriteria = "ProductCode = " & objData.VentilationCode
                ' sqlOpenDR returns True when the product row is found and dr can be read. The
                ' three fields are copied out before sqlCloseDR, which is only called on that
                ' success path.
                If sqlOpenDR(dr, strTableName, , strCriteria) Then
                    strManufacturer = dr("Brand")
                    strModel = dr("Model")
                    strModelQualifier = dr("Version")
                    sqlCloseDR(dr)
                Else
                    strManufacturer = Nothing
                    strModel = Nothing
                    strModelQualifier = Nothing
                End If
                DrawStringC2("Brand Name", strManufacturer)
                DrawStringC2("Model Name", strModel)
                ' The qualifier row is skipped when the version equals the
                ' DistributionLossSource_Unknown constant; the same test guards every Model
                ' Qualifier row in this method.
                If strModelQualifier <> DistributionLossSource_Unknown Then DrawStringC2("Model Qualifier", strModelQualifier)
            ElseIf objData.VentilationSource = VENTILATION_SOURCE_MANUFACTURER Then
                DrawStringC2("Brand Name and Model Name", objData.VentilationDescription)
            End If

            ' List-sourced systems skip the ducting, installation and fan details; every other
            ' source, database and manufacturer included, shows them.
            If objData.VentilationSource <> VENTILATION_SOURCE_LIST Then
                DrawStringC2("Ducting Type", objData.VentilationDuctingType)
                ' Ducting insulation is reported only when IsMVHR accepts the ventilation type.
                If IsMVHR(objData.VentilationType) Then DrawStringC2("Ducting Insulated", BooleanToYesNo(objData.VentilationDuctingInsulated))

                DrawStringC2("Approved Installation Scheme", BooleanToYesNo(objData.ApprovedInsulationScheme))

                'if decentralised MEV, show specific fan power numbers
                If Not IsMEVdecentralised(objData.VentilationType) Then
                    DrawStringC2("No of Wet Rooms (excluding Kitchen)", objData.NoOfWetRooms)
                End If

                If IsMEVdecentralised(objData.VentilationType) Then
                    DrawLine()
                    DrawString("Specific Fan Power for Decentralised MEV", aCol(1), XFontStyle.Bold)
                    DrawString("Fans in Room", aCol(2), XFontStyle.Bold)
                    DrawString("Fans in Duct", aCol(4))
                    DrawStringY("Fans through Wall", aCol(6))

                    ' Second header line: each fan location gets an SFP column and a fan-count
                    ' column, giving six value columns from aCol(2) to aCol(7).
                    DrawString("SFP (W)", aCol(2), XFontStyle.Underline)
                    DrawString("No. Fans", aCol(3))
                    DrawString("SFP (W)", aCol(4))
                    DrawString("No. Fans", aCol(5))
                    DrawString("SFP (W)", aCol(6))
                    DrawStringY("No. Fans", aCol(7))

                    'kitchen
                    DrawString("Kitchen", aCol(1), XFontStyle.Regular)
                    ' Kitchen values fill the row in location order (in room, in duct, through
                    ' wall), each as SFP followed by number of fans; the other wet rooms row below
                    ' uses the same layout.
                    DrawString(objData.KitchenSFP1, aCol(2))
                    DrawString(objData.KitchenNoOfFans1, aCol(3))
                    DrawString(objData.KitchenSFP2, aCol(4))
                    DrawString(objData.KitchenNoOfFans2, aCol(5))
                    DrawString(objData.KitchenSFP3, aCol(6))
                    DrawStringY(objData.KitchenNoOfFans3, aCol(7))

                    'other wet rooms
                    DrawString("Other Wet Rooms", aCol(1))
                    DrawString(objData.OtherSFP1, aCol(2))
                    DrawString(objData.OtherNoOfFans1, aCol(3))
                    DrawString(objData.OtherSFP2, aCol(4))
                    DrawString(objData.OtherNoOfFans2, aCol(5))
                    DrawString(objData.OtherSFP3, aCol(6))
                    DrawStringY(objData.OtherNoOfFans3, aCol(7))

                End If

                DrawLine()
            End If

            ' The SFP row prints for every mechanical system, list source included; the caption
            ' reads Average only for a manufacturer-sourced decentralised MEV.
            If objData.VentilationSource = VENTILATION_SOURCE_MANUFACTURER And IsMEVdecentralised(objData.VentilationType) Then
                DrawStringC2("Average SFP (W)", objData.SFPValue)
            Else
                DrawStringC2("SFP (W)", objData.SFPValue)
            End If

            ' Heat recovery efficiency applies only to MVHR types.
            If IsMVHR(objData.VentilationType) Then DrawStringC2("Heat Recovery Efficiency (%)", objData.MVHRValue)

        End If

        '7. Main Heating System
        NewLine()
        DrawSectionHeading("7. Main Heating System")

        DrawStringC2("Smoke Control Area", BooleanToYesNo(objData.SmokelessZone))

        DrawStringC2("Main Heating System", objData.PrimaryHeatingType)
        ' Individual systems get boiler details, an optional second system and the control blocks;
        ' the Else branch at the end of this section handles community heating instead.
        If IsMH_Individual(objData.PrimaryHeatingType) Then
            ' GetFlagsMH derives the visibility flags from system 1's fuel, efficiency source,
            ' category, options, heating code, boiler code and group.
            negFlagsMH = GetFlagsMH(objData.PrimaryHeatingFuel, objData.BoilerSelect, objData.BoilerType, objData.BoilerOptions, objData.HeatingCodePrimary, objData.BoilerCode, objData.PrimaryHeatingGroup)

            DrawStringC2("No of Heating Systems", objData.NoOfHeatingSystems)

            ' With two systems, each system-1 heading gains a '(1)' suffix and this block opens
            ' with a thick line, matching the '(2)' headings of the second system.
            If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
                DrawThickLine()
                DrawStringY("Main Heating Details (1)", aCol(1), XFontStyle.Bold)
            Else
                DrawLine()
                DrawStringY("Main Heating Details", aCol(1), XFontStyle.Bold)
            End If

            DrawStringC2("Heating Fuel", objData.PrimaryHeatingFuel)
            DrawStringC2("Efficiency Source", objData.BoilerSelect)

            ' Database-sourced efficiencies print the product's brand, model and qualifier. The
            ' product is read by BoilerCode from the table that GetBoilerDatabaseTableName chooses
            ' for this source.
            If IsBoilerEfficiencySourceDatabase(objData.BoilerSelect) Then
                strTableName = GetBoilerDatabaseTableName(objData.BoilerSelect)
                strCriteria = "BoilerCode = " & objData.BoilerCode
                If sqlOpenDR(dr, strTableName, , strCriteria) Then
                    strManufacturer = dr("Brand")
                    strModel = dr("Model")
                    strModelQualifier = dr("Version")
                    sqlCloseDR(dr)
                Else
                    strManufacturer = Nothing
                    strModel = Nothing
                    strModelQualifier = Nothing
                End If
                DrawStringC2("Brand Name", strManufacturer)
                DrawStringC2("Model Name", strModel)
                If strModelQualifier <> DistributionLossSource_Unknown Then DrawStringC2("Model Qualifier", strModelQualifier)
                DrawStringC2("Boiler Type", objData.BoilerMainType)
                ' A package source shows no efficiency at all. Otherwise a positive summer
                ' efficiency splits the figure into winter and summer rows; for example, a summer
                ' value of 0 prints only Heating Efficiency with the BoilerEfficiency value.
                If Not IsBoilerEfficiencySourcePackage(objData.BoilerSelect) Then
                    If objData.BoilerEfficiencySummer > 0 Then
                        DrawStringC2("Winter Efficiency (%)", objData.BoilerEfficiency)
                        DrawStringC2("Summer Efficiency (%)", objData.BoilerEfficiencySummer)
                    Else
                        DrawStringC2("Heating Efficiency (%)", objData.BoilerEfficiency)
                    End If
                End If
            Else
                ' Without a database source, the category and type are printed, then the burner
                ' control and HETAS rows if the system-1 flags ask for them.
                DrawStringC2("Heating Category", objData.BoilerType)
                DrawStringC2("Heating Type", objData.BoilerOptions)
                If negFlagsMH.fShowBurnerControl Then DrawStringC2("Burner Control", objData.BurnerControl)

                If negFlagsMH.fShowHETAS Then DrawStringC2("HETAS Approved", BooleanToYesNo(objData.HetasApproved))

                ' A manufacturer source prints the free-text description and a single efficiency
                ' even when a summer value exists; other non-database sources use the winter and
                ' summer split.
                If IsBoilerEfficiencySourceManufacturer(objData.BoilerSelect) Then
                    DrawStringC2("Brand/Model/Qualifier", objData.BoilerDescription)
                    DrawStringC2("Heating Efficiency (%)", objData.BoilerEfficiency)
                Else
                    If objData.BoilerEfficiencySummer > 0 Then
                        DrawStringC2("Winter Efficiency (%)", objData.BoilerEfficiency)
                        DrawStringC2("Summer Efficiency (%)", objData.BoilerEfficiencySummer)
                    Else
                        DrawStringC2("Heating Efficiency (%)", objData.BoilerEfficiency)
                    End If
                End If

            End If

            'FGHRS
            DrawLine()

            ' This block is driven by the FGHRSPresent1 field, not by the flags, and its product
            ' is read by FGHRSCode1. The line above it is drawn whether or not the block follows.
            If objData.FGHRSPresent1 = True Then
                If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
                    DrawStringY("Flue Gas Heat Recovery System (1)", aCol(1), XFontStyle.Bold)
                Else
                    DrawStringY("Flue Gas Heat Recovery System", aCol(1), XFontStyle.Bold)
                End If

                strTableName = "991 RdSAP2009-Product_FGHRS"
                strCriteria = "ProductCode = " & objData.FGHRSCode1
                If sqlOpenDR(dr, strTableName, , strCriteria) Then
                    strManufacturer = dr("Brand")
                    strModel = dr("Model")
                    strModelQualifier = dr("Version")
                    sqlCloseDR(dr)
                Else
                    strManufacturer = Nothing
                    strModel = Nothing
                    strModelQualifier = Nothing
                End If
                DrawStringC2("Brand Name", strManufacturer)
                DrawStringC2("Model Name", strModel)
                If strModelQualifier <> DistributionLossSource_Unknown Then DrawStringC2("Model Qualifier", strModelQualifier)

                DrawStringC2("Close-Coupled External Store", BooleanToYesNo(objData.FGHRSCloseCoupledStore1))
                DrawStringC2("Directly Powered PV Unit", BooleanToYesNo(objData.FGHRSPVPresent1))

                ' The four PV rows apply only when the recovery unit has its own directly powered
                ' PV unit.
                If objData.FGHRSPVPresent1 = True Then
                    DrawStringC2("PV Unit Power (kWp)", objData.FGHRSPVPower1)
                    DrawStringC2("PV Unit Orientation", objData.FGHRSPVOrientation1)
                    DrawStringC2("PV Unit Angle", objData.FGHRSPVAngle1)
                    DrawStringC2("PV Unit Shading", objData.FGHRSPVShading1)
                End If

                ' Each optional block ends with its own line, so the next heading is always
                ' separated from it.
                DrawLine()
            End If

            'range cooker boiler
            If negFlagsMH.fShowRangeCooker Then
                ' Range cooker case and water outputs appear only when the flags report a range
                ' cooker boiler.
                If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
                    DrawStringY("Range Cooker Boilers (1)", aCol(1), XFontStyle.Bold)
                Else
                    DrawStringY("Range Cooker Boilers", aCol(1), XFontStyle.Bold)
                End If
                DrawStringC2("Case Heat Transmission at Full Load (kW)", objData.BoilerECase)
                DrawStringC2("Heat Transfer to Water at Full Load (kW)", objData.BoilerEWater)

                DrawLine()
            End If

            If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
                DrawStringY("Main Heating Controls (1)", aCol(1), XFontStyle.Bold)
            Else
                DrawStringY("Main Heating Controls", aCol(1), XFontStyle.Bold)
            End If

            DrawStringC2("Control Type", objData.HeatingSystemControlType)

            ' The Pumps and Fans heading is drawn only when at least one of its five rows will
            ' print, so a heading never stands alone; each row then checks its own flag.
            If negFlagsMH.fShowPumpType Or negFlagsMH.fShowOilPumpType Or _
                negFlagsMH.fShowFlueType Or negFlagsMH.fShowFlueFanAssisted Or negFlagsMH.fShowWarmAir Then

                DrawLine()

                If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
                    DrawStringY("Pumps and Fans (1)", aCol(1), XFontStyle.Bold)
                Else
                    DrawStringY("Pumps and Fans", aCol(1), XFontStyle.Bold)
                End If
                If negFlagsMH.fShowPumpType Then DrawStringC2("Central Heating Pump Type", objData.PumpType)
                If negFlagsMH.fShowOilPumpType Then DrawStringC2("Oil Pump Type", objData.OilPumpType)
                If negFlagsMH.fShowFlueType Then DrawStringC2("Flue Type", objData.FlueType)

                If negFlagsMH.fShowFlueFanAssisted Then DrawStringC2("Fan Assisted Flue Present", BooleanToYesNo(objData.FanAssistedPresent))

                If negFlagsMH.fShowWarmAir Then DrawStringC2("Warm Air Heating Fan Present", BooleanToYesNo(objData.WarmAirPresent))

            End If

            ' Same pattern as Pumps and Fans: the heading appears only when at least one of the
            ' four efficiency-adjustment flags is set.
            If negFlagsMH.fShowEmitterType Or negFlagsMH.fShowCompensatorType Or _
                 negFlagsMH.fShowThermalStoreType Or negFlagsMH.fShowBoilerInterlock Then

                DrawLine()
                If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then
                    DrawStringY("Efficiency Adjustments (1)", aCol(1), XFontStyle.Bold)
                Else
                    DrawStringY("Efficiency Adjustments", aCol(1), XFontStyle.Bold)
                End If

                If negFlagsMH.fShowEmitterType Then DrawStringC2("Heat Emitter Type", objData.EmitterType)

                If negFlagsMH.fShowCompensatorType Then DrawStringC2("Weather/Load Compensator", objData.CompensatorType)

                If negFlagsMH.fShowThermalStoreType Then DrawStringC2("Thermal Store Type", objData.ThermalStoreType)

                If negFlagsMH.fShowBoilerInterlock Then DrawStringC2("Boiler Interlock Present", BooleanToYesNo(objData.BoilerInterlock))

            End If

            '*****************************************************************
            '** SECOND BOILER RECORD PROCESSING STARTS HERE

            If IsMH_TwoHeatingSystems(objData.NoOfHeatingSystems) Then

                ' The flags are recomputed from the second system's fields, so every flag test
                ' from here to the end of this If refers to system 2. This call must stay before
                ' the block's first flag test.
                negFlagsMH = GetFlagsMH(objData.PrimaryHeatingFuel2, objData.BoilerSelect2, objData.BoilerType2, objData.BoilerOptions2, objData.HeatingCodePrimary2, objData.BoilerCode2, objData.PrimaryHeatingGroup2)

                ' This block only runs with two systems, so its headings always carry the '(2)'
                ' suffix.
                DrawThickLine()
                DrawStringY("Main Heating Details (2)", aCol(1), XFontStyle.Bold)

                DrawStringC2("Heating Fuel", objData.PrimaryHeatingFuel2)
                DrawStringC2("Efficiency Source", objData.BoilerSelect2)

                ' Same database, package and efficiency logic as system 1, applied to the fields
                ' ending in 2.
                If IsBoilerEfficiencySourceDatabase(objData.BoilerSelect2) Then

                    strTableName = GetBoilerDatabaseTableName(objData.BoilerSelect2)
                    strCriteria = "BoilerCode = " & objData.BoilerCode2
                    If sqlOpenDR(dr, strTableName, , strCriteria) Then
                        strManufacturer = dr("Brand")
                        strModel = dr("Model")
                        strModelQualifier = dr("Version")
                        sqlCloseDR(dr)
                    Else
                        strManufacturer = Nothing
                        strModel = Nothing
                        strModelQualifier = Nothing
                    End If
                    DrawStringC2("Brand Name", strManufacturer)
                    DrawStringC2("Model Name", strModel)
                    If strModelQualifier <> DistributionLossSource_Unknown Then DrawStringC2("Model Qualifier", strModelQualifier)

                    DrawStringC2("Boiler Type", objData.BoilerMainType2)

                    If Not IsBoilerEfficiencySourcePackage(objData.BoilerSelect2) Then
                        If objData.BoilerEfficiencySummer2 > 0 Then
                            DrawStringC2("Winter Efficiency (%)", objData.BoilerEfficiency2)
                            DrawStringC2("Summer Efficiency (%)", objData.BoilerEfficiencySummer2)
                        Else
                            DrawStringC2("Heating Efficiency (%)", objData.BoilerEfficiency2)
                        End If
                    End If

                Else
                    DrawStringC2("Heating Category", objData.BoilerType2)
                    DrawStringC2("Heating Type", objData.BoilerOptions2)
                    If negFlagsMH.fShowBurnerControl Then DrawStringC2("Burner Control", objData.BurnerControl2)

                    If negFlagsMH.fShowHETAS Then DrawStringC2("HETAS Approved", BooleanToYesNo(objData.HetasApproved2))

                    If IsBoilerEfficiencySourceManufacturer(objData.BoilerSelect2) Then
                        DrawStringC2("Brand/Model/Qualifier", objData.BoilerDescription2)
                        DrawStringC2("Heating Efficiency (%)", objData.BoilerEfficiency2)
                    Else
                        If objData.BoilerEfficiencySummer2 > 0 Then
                            DrawStringC2("Winter Efficiency (%)", objData.BoilerEfficiency2)
                            DrawStringC2("Summer Efficiency (%)", objData.BoilerEfficiencySummer2)
                        Else
                            DrawStringC2("Heating Efficiency (%)", objData.BoilerEfficiency2)
                        End If
                    End If
                End If
                ' Fraction of main heat is printed only for the second system; system 1 has no
                ' such row.
                DrawStringC2("Fraction of Main Heat", objData.BoilerFraction2)

                'FGHRS
                DrawLine()

                ' The second FGHRS block is gated by FGHRSPresent2 and read by FGHRSCode2,
                ' independently of whether system 1 had one.
                If objData.FGHRSPresent2 = True Then

                    DrawStringY("Flue Gas Heat Recovery System (2)", aCol(1), XFontStyle.Bold)

                    strTableName = "991 RdSAP2009-Product_FGHRS"
                    strCriteria = "ProductCode = " & objData.FGHRSCode2
                    If sqlOpenDR(dr, strTableName, , strCriteria) Then
                        strManufacturer = dr("Brand")
                        strModel = dr("Model")
                        strModelQualifier = dr("Version")
                        sqlCloseDR(dr)
                    Else
                        strManufacturer = Nothing
                        strModel = Nothing
                        strModelQualifier = Nothing
                    End If
                    DrawStringC2("Brand Name", strManufacturer)
                    DrawStringC2("Model Name", strModel)
                    If strModelQualifier <> DistributionLossSource_Unknown Then DrawStringC2("Model Qualifier", strModelQualifier)

                    DrawStringC2("Close-Coupled External Store", BooleanToYesNo(objData.FGHRSCloseCoupledStore2))
                    DrawStringC2("Directly Powered PV Unit", BooleanToYesNo(objData.FGHRSPVPresent2))

                    If objData.FGHRSPVPresent2 = True Then
                        DrawStringC2("PV Unit Power (kWp)", objData.FGHRSPVPower2)
                        DrawStringC2("PV Unit Orientation", objData.FGHRSPVOrientation2)
                        DrawStringC2("PV Unit Angle", objData.FGHRSPVAngle2)
                        DrawStringC2("PV Unit Shading", objData.FGHRSPVShading2)
                    End If

                    DrawLine()
                End If


                'range cooker boiler
                If negFlagsMH.fShowRangeCooker Then
                    DrawStringY("Range Cooker Boilers (2)", aCol(1), XFontStyle.Bold)
                    DrawStringC2("Case Heat Transmission at Full Load (kW)", objData.BoilerECase2)
                    DrawStringC2("Heat Transfer to Water at Full Load (kW)", objData.BoilerEWater2)
                    DrawLine()
                End If

                DrawStringY("Main Heating Controls (2)", aCol(1), XFontStyle.Bold)
                DrawStringC2("Control Type", objData.HeatingSystemControlType2)

                If negFlagsMH.fShowPumpType Or negFlagsMH.fShowOilPumpType Or _
                    negFlagsMH.fShowFlueType Or negFlagsMH.fShowFlueFanAssisted Or negFlagsMH.fShowWarmAir Then

                    DrawLine()
                    DrawStringY("Pumps and Fans (2)", aCol(1), XFontStyle.Bold)
                    If negFlagsMH.fShowPumpType Then DrawStringC2("Central Heating Pump Type", objData.PumpType2)
                    If negFlagsMH.fShowOilPumpType Then DrawStringC2("Oil Pump Type", objData.OilPumpType2)
                    If negFlagsMH.fShowFlueType Then DrawStringC2("Flue Type", objData.FlueType2)

                    If negFlagsMH.fShowFlueFanAssisted Then DrawStringC2("Fan Assisted Flue Present", BooleanToYesNo(objData.FanAssistedPresent2))

                    If negFlagsMH.fShowWarmAir Then DrawStringC2("Warm Air Heating Fan Present", BooleanToYesNo(objData.WarmAirPresent2))

                End If

                If negFlagsMH.fShowEmitterType Or negFlagsMH.fShowCompensatorType Or _
                     negFlagsMH.fShowThermalStoreType Or negFlagsMH.fShowBoilerInterlock Then

                    DrawLine()
                    DrawStringY("Efficiency Adjustments (2)", aCol(1), XFontStyle.Bold)
                    If negFlagsMH.fShowEmitterType Then DrawStringC2("Heat Emitter Type", objData.EmitterType2)
                    If negFlagsMH.fShowCompensatorType Then DrawStringC2("Weather/Load Compensator", objData.CompensatorType2)
                    If negFlagsMH.fShowThermalStoreType Then DrawStringC2("Thermal Store Type", objData.ThermalStoreType2)
                    If negFlagsMH.fShowBoilerInterlock Then DrawStringC2("Boiler Interlock Present", BooleanToYesNo(objData.BoilerInterlock2))

                End If
            End If

            '** SECOND BOILER RECORD PROCESSING ENDS HERE
            '*****************************************************************

        Else

            'community heating
            DrawLine()
            DrawStringY("Community Heat Sources", aCol(1), XFontStyle.Bold)

            ' Community heating prints up to five heat sources as table rows. intX places the fuel
            ' column for both the header and the rows, so the two stay aligned.
            intX = aCol(1) + 70
            DrawString("Heat Source", aCol(1), XFontStyle.Underline)
            DrawString("Heating Fuel", intX)
            DrawString("Efficiency (%)", aCol(2))
            DrawString("Fraction of Heat", aCol(4))
            ' The CHP electrical efficiency column appears only when the first source is CHP;
            ' sources 2 to 5 never print that value, even if they are CHP.
            If objData.CommunityHeatingSource1 = HeatSource_CHP Then
                DrawString("CHP Electrical Efficiency (%)", aCol(6))
            End If
            ' The header ends with a DrawString call, so intY is advanced by 10 by hand here.
            intY += 10

            ' Each source row prints only when its source is not 'None'. The first row ends with
            ' the manual step and PageHandler; rows 2 to 5 end through DrawStringY on the fraction
            ' cell.
            If objData.CommunityHeatingSource1 <> "None" Then
                DrawString(objData.CommunityHeatingSource1, aCol(1), XFontStyle.Regular)
                DrawString(objData.CommunityHeatingFuel1, intX)
                DrawString(objData.CommunityHeatingEfficiency1, aCol(2))
                DrawString(objData.CommunityHeatingFraction1, aCol(4))
                If objData.CommunityHeatingSource1 = HeatSource_CHP Then
                    DrawString(objData.CHPElectricalEfficiency1, aCol(6))
                End If
                intY += 10
                PageHandler()
            End If

            If objData.CommunityHeatingSource2 <> "None" Then
                DrawString(objData.CommunityHeatingSource2, aCol(1), XFontStyle.Regular)
                DrawString(objData.CommunityHeatingFuel2, intX)
                DrawString(objData.CommunityHeatingEfficiency2, aCol(2))
                DrawStringY(objData.CommunityHeatingFraction2, aCol(4))
            End If

            If objData.CommunityHeatingSource3 <> "None" Then
                DrawString(objData.CommunityHeatingSource3, aCol(1), XFontStyle.Regular)
                DrawString(objData.CommunityHeatingFuel3, intX)
                DrawString(objData.CommunityHeatingEfficiency3, aCol(2))
                DrawStringY(objData.CommunityHeatingFraction3, aCol(4))
            End If

            If objData.CommunityHeatingSource4 <> "None" Then
                DrawString(objData.CommunityHeatingSource4, aCol(1), XFontStyle.Regular)
                DrawString(objData.CommunityHeatingFuel4, intX)
                DrawString(objData.CommunityHeatingEfficiency4, aCol(2))
                DrawStringY(objData.CommunityHeatingFraction4, aCol(4))
            End If

            If objData.CommunityHeatingSource5 <> "None" Then
                DrawString(objData.CommunityHeatingSource5, aCol(1), XFontStyle.Regular)
                DrawString(objData.CommunityHeatingFuel5, intX)
                DrawString(objData.CommunityHeatingEfficiency5, aCol(2))
                DrawStringY(objData.CommunityHeatingFraction5, aCol(4))
            End If

            DrawLine()
            DrawStringY("Community Heating Controls", aCol(1), XFontStyle.Bold)
            DrawStringC2("Control Type", objData.CommunityHeatingControlType)

            DrawLine()

            'distribution
            DrawStringY("Heat Distribution", aCol(1), XFontStyle.Bold)
            ' The heat distribution system is printed only when the loss factor source equals
            ' DistributionLossSource_List; the factor itself is always printed.
            DrawStringC2("Distribution Loss Factor Source", objData.MainsDistributionLossFactorSource)

            If objData.MainsDistributionLossFactorSource = DistributionLossSource_List Then

                DrawStringC2("Heat Distribution System", objData.MainsDistributionType)

            End If

            DrawStringC2("Distribution Loss Factor", objData.MainsDistributionLossFactor)

        End If

        '8. Secondary Heating System
        NewLine()
        DrawSectionHeading("8. Secondary Heating System")

        ' A secondary type of 'None' prints just that word; otherwise SecondaryHeatingType fills
        ' the Heating Fuel row.
        If objData.SecondaryHeatingType = "None" Then
            DrawStringY("None", aCol(1), XFontStyle.Regular)
        Else
            DrawStringC2("Heating Fuel", objData.SecondaryHeatingType)
            DrawStringC2("Heating Source", objData.GasFireSelect)
            ' Brand, model and test method are shown unless the source is the literal 'SAP 2009
            ' Table 4a'.
            If objData.GasFireSelect <> "SAP 2009 Table 4a" Then
                DrawStringC2("Brand Name", objData.GasFireManufacturer)
                DrawStringC2("Model Name", objData.GasFireModel)
                DrawStringC2("Efficiency Test Method", objData.GasFireTestMethod)
            End If

            DrawStringC2("Heating Type", objData.SecondaryHeatingSubType)

            'show HETAS status
            If IsMH_Fuel_Solid((objData.SecondaryHeatingType)) Then
                ' HETAS approval is shown only when IsMH_Fuel_Solid accepts the secondary heating
                ' type.
                DrawStringC2("HETAS Approved", BooleanToYesNo(objData.SecondaryHeatingHetasApproved))
            End If
            DrawStringC2("Heating Efficiency (%)", objData.GasFireEfficiency)

        End If

        '9. Air Conditioning System
        NewLine()
        ' The NewLine just above runs whether or not air conditioning is present. When it is
        ' present, a second NewLine at the end of this block separates it from section 10, which
        ' has no NewLine of its own.
        If objData.FixedAirConditioningPresent Then

            DrawSectionHeading("9. Air Conditioning System")

            DrawStringC2("Cooling Fuel", objData.ACFuel)
            DrawStringC2("System Type", objData.ACSystemType)

            'show EER or EER ratings
            If Not objData.ACEERKnown Then DrawStringC2("Energy Label Class", objData.ACEnergyLabelClass)

            ' The energy label class above prints only when the EER is not known; the EER row
            ' prints in both cases.
            DrawStringC2("Energy Efficiency Ratio (EER)", objData.ACEERValue)

            DrawStringC2("Compressor Control", objData.ACControlType)
            'show SEER ratings
            DrawStringC2("System Energy Efficiency Ratio (SEER)", objData.ACSEERValue)
            DrawStringC2("Cooled Area (m²)", objData.ACCooledArea)

            NewLine()
        End If

        '10. Water Heating System
        negFlagsWH = GetFlagsWH(objData)

        ' negFlagsWH was computed just above, so every fShow test in this section reads flags for
        ' the current data.
        DrawSectionHeading("10. Water Heating System")

        DrawStringY("Water Heating System", aCol(1), XFontStyle.Bold)
        DrawStringC2("Water Heating Type", objData.HotWaterHeatingType)

        ' With water heating type 'None', none of the hot-water details print; only the Water Use
        ' block after this If still appears.
        If objData.HotWaterHeatingType <> "None" Then

            If negFlagsWH.fShowElectricImmersion Then DrawStringC2("Electric Immersion Off-Peak", BooleanToYesNo(objData.ElectricImmersionOffPeak))

            If negFlagsWH.fShowWaterHeatingFuel Then DrawStringC2("Water Heating Fuel", objData.WaterHeatingFuel)

            ' Hot-water-only boiler rows: a line precedes them only for a database source, which
            ' then prints product details found by HWOnlyBoilerCode.
            If negFlagsWH.fShowHWOnlyBoiler Then

                If objData.HWOnlyBoilerSelect = "Product Database" Then
                    DrawLine()

                End If

                DrawStringC2("Hot Water Only Boiler Efficiency Source", objData.HWOnlyBoilerSelect)

                ' The product table follows the water heating type. Gas back boilers use the
                ' gas/oil table. A boiler/circulator uses the solid fuel table only for the exact
                ' 'Solid fuel boiler/circulator' type and the gas/oil table otherwise. Range
                ' cookers use the cooker table.
                If objData.HWOnlyBoilerSelect = "Product Database" Then

                    'Determine table to use
                    If IsWH_FromGasBackBoiler(objData.HotWaterHeatingType) Then
                        strTableName = "991 RdSAP2009-Product_MH_GasOil"
                    ElseIf IsWH_BoilerCirculator(objData.HotWaterHeatingType) Then
                        strTableName = IIf(objData.HotWaterHeatingType = "Solid fuel boiler/circulator", "991 RdSAP2009-Product_MH_SolidFuel", "991 RdSAP2009-Product_MH_GasOil")
                    ElseIf IsWH_RangeCooker(objData.HotWaterHeatingType) Then
                        strTableName = "991 RdSAP2009-Product_MH_Cooker"
                    End If

                    strCriteria = "BoilerCode = " & objData.HWOnlyBoilerCode
                    If sqlOpenDR(dr, strTableName, , strCriteria) Then

                        strManufacturer = dr("Brand")
                        strModel = dr("Model")
                        strModelQualifier = dr("Version")
                        ' Unlike the other product lookups, this one also takes the winter
                        ' efficiency from the row and prints it below; with no matching row the
                        ' value is 0.
                        dblValue = dr("EfficiencyWinter")
                        sqlCloseDR(dr)
                    Else
                        strManufacturer = Nothing
                        strModel = Nothing
                        strModelQualifier = Nothing
                        dblValue = 0
                    End If
                    DrawStringC2("Brand Name", strManufacturer)
                    DrawStringC2("Model Name", strModel)
                    If strModelQualifier <> DistributionLossSource_Unknown Then DrawStringC2("Model Qualifier", strModelQualifier)
                    DrawStringC2("Efficiency (%)", dblValue)

                End If
            End If

            ' Each of the following rows is gated by its own water-heating flag and prints in this
            ' fixed order.
            If negFlagsWH.fShowCommunityPlateHeatExchanger Then DrawStringC2("Community System with Plate Heat Exchanger", BooleanToYesNo(objData.CommunityPlateHeatExchanger))

            If negFlagsWH.fShowSummerImmersionPresent Then DrawStringC2("Summer Immersion Type", objData.SummerImmersionType)

            ' The storage combi row also needs a non-empty value, so an allowed but unset type
            ' prints nothing.
            If negFlagsWH.fShowStorageCombinationBoiler And objData.StorageCombinationBoiler <> vbNullString Then DrawStringC2("Storage Combi Type", objData.StorageCombinationBoiler)

            If negFlagsWH.fShowKeepHotFacility Then DrawStringC2("Combi Keep-Hot Facility", objData.KeepHotFacility)

            If negFlagsWH.fShowCombiTestMethod Then DrawStringC2("Combi Test Method", objData.CombiTestMethod)

            If negFlagsWH.fShowThermalStoreCPSUairingCupboard Then DrawStringC2("CPSU/Thermal Store inside Airing Cupboard", BooleanToYesNo(objData.ThermalStoreCPSUairingCupboard))

            If negFlagsWH.fShowWinterOperatingTemperature Then DrawStringC2("Electric CPSU Winter Operating Temperature (°C)", objData.WinterOperatingTemperature)

            If negFlagsWH.fShowPipeInsulationPresent Then DrawStringC2("Primary Pipework Insulation Present", BooleanToYesNo(objData.PipeInsulationPresent))

            If negFlagsWH.fShowPipeMoreThan15 Then DrawStringC2("Primary Pipework More than 1.5m", BooleanToYesNo(objData.PipeMoreThan15))

            If negFlagsWH.fShowCylinderPresent Then DrawStringC2("Cylinder in Heated Space", BooleanToYesNo(objData.CylinderPresent))

            If negFlagsWH.fShowCylinderStatPresent Then DrawStringC2("Cylinder Thermostat Present", BooleanToYesNo(objData.CylinderStatPresent))

            If negFlagsWH.fShowTimerPresent Then DrawStringC2("Separate Timer Present", BooleanToYesNo(objData.TimerPresent))

            ' The storage heading and block appear only when fHotWaterStoragePresent is set; each
            ' row inside also has its own flag.
            If negFlagsWH.fHotWaterStoragePresent Then

                DrawLine()
                DrawStringY("Hot Water Storage", aCol(1), XFontStyle.Bold)

                If negFlagsWH.fShowHeatExchangerArea Then DrawStringC2("Heat Exchanger Area (m²)", objData.HeatExchangerArea)

                If negFlagsWH.fShowHotWaterVolume Then
                    ' When the volume choice equals TB_SOURCE_OTHER, the entered
                    ' OtherHotWaterVolume is shown under a litres caption; any other choice is
                    ' printed as it stands.
                    If objData.HotWaterVolume = TB_SOURCE_OTHER Then
                        DrawStringC2("Cylinder Volume (litres)", objData.OtherHotWaterVolume)
                    Else
                        DrawStringC2("Cylinder Volume", objData.HotWaterVolume)
                    End If
                End If

                ' The storage loss factor needs both its flag and HotWaterStorageLossKnown.
                If negFlagsWH.fShowHotWaterStorageLossFactor Then
                    If objData.HotWaterStorageLossKnown Then DrawStringC2("Storage Loss Factor (kWh/day)", objData.HotWaterStorageLossFactor)
                End If

                ' The insulation type needs a non-empty value as well as its flag. Thickness is
                ' nested inside, so it never prints without the type, and an 'other' thickness
                ' prints the entered millimetres.
                If negFlagsWH.fShowHotWaterInsulationType And objData.HotWaterInsulationType <> vbNullString Then
                    DrawStringC2("Cylinder Insulation Type", objData.HotWaterInsulationType)
                    If negFlagsWH.fShowHotWaterInsulationThickness Then
                        If objData.HotWaterInsulationThickness = TB_SOURCE_OTHER Then
                            DrawStringC2("Cylinder Insulation Thickness (mm)", objData.OtherHotWaterInsulationThickness)
                        Else
                            DrawStringC2("Cylinder Insulation Thickness", objData.HotWaterInsulationThickness)
                        End If
                    End If
                End If

            End If

            ' Community hot-water-only schemes list up to two sources in the same layout as the
            ' section 7 community table, with the CHP column again tied to the first source only.
            If IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then

                '1 or 2 heat sources
                DrawLine()
                DrawStringY("Community Scheme - Hot Water Only", aCol(1), XFontStyle.Bold)

                intX = aCol(1) + 70
                DrawString("Heat Source", aCol(1), XFontStyle.Underline)
                DrawString("Heating Fuel", intX)
                DrawString("Efficiency (%)", aCol(2))
                DrawString("Fraction of Heat", aCol(4))
                If objData.DHWonlySource = HeatSource_CHP Then
                    DrawString("CHP Electrical Efficiency (%)", aCol(6))
                End If
                intY += 10

                If objData.DHWonlySource <> "None" Then
                    DrawString(objData.DHWonlySource, aCol(1), XFontStyle.Regular)
                    DrawString(objData.DHWonlyFuel, intX)
                    DrawString(objData.DHWonlyHeatEfficiency, aCol(2))
                    DrawString(objData.DHWonlyFraction, aCol(4))
                    If objData.DHWonlySource = HeatSource_CHP Then
                        DrawString(objData.DHWonlyElectricalEfficiency, aCol(6))
                    End If
                    intY += 10
                    PageHandler()
                End If

                If objData.DHWonlySource2 <> "None" Then
                    DrawString(objData.DHWonlySource2, aCol(1), XFontStyle.Regular)
                    DrawString(objData.DHWonlyFuel2, intX)
                    DrawString(objData.DHWonlyHeatEfficiency2, aCol(2))
                    DrawStringY(objData.DHWonlyFraction2, aCol(4))
                End If

                DrawLine()
                DrawStringC2("Charging Method", objData.DHWOnlyCharging)

                ' A known loss factor prints its value; otherwise the heat distribution system is
                ' printed in its place.
                If objData.DHWonlyMainsDistributionLossFactorKnown Then
                    DrawStringC2("Distribution Loss Factor", objData.DHWonlyMainsDistributionLossFactor)
                Else
                    DrawStringC2("Heat Distribution System", objData.DHWonlyMainsDistributionType)
                End If

            End If

            'WWHRS
            If objData.WWHRSPresent1 = True Then

                ' The whole block depends on WWHRSPresent1, and system 2 is only checked inside
                ' it, so a second system without a first is never printed.
                DrawLine()
                DrawStringY("Waste Water Heat Recovery Systems", aCol(1), XFontStyle.Bold)

                strTableName = "Product_WWHRS"
                strCriteria = "ProductCode = " & objData.WWHRSCode1
                If sqlOpenDR(dr, strTableName, , strCriteria) Then
                    strManufacturer = dr("Brand")
                    strModel = dr("Model")
                    strModelQualifier = dr("Version")
                    sqlCloseDR(dr)
                Else
                    strManufacturer = Nothing
                    strModel = Nothing
                    strModelQualifier = Nothing
                End If

                ' The System (1) sub-heading appears only when there are two systems to tell
                ' apart.
                If objData.WWHRSPresent2 = True Then
                    DrawStringY("System (1)", aCol(1), XFontStyle.Underline)

                End If

                DrawStringC2("Brand Name", strManufacturer)
                DrawStringC2("Model Name", strModel)
                If strModelQualifier <> DistributionLossSource_Unknown Then DrawStringC2("Model Qualifier", strModelQualifier)

                DrawStringC2("Number of mixer showers in rooms with bath", objData.WWHRSShowersBath1)
                DrawStringC2("Number of mixer showers in rooms without bath", objData.WWHRSShowersNoBath1)

                If objData.WWHRSPresent2 = True Then

                    strTableName = "Product_WWHRS"
                    strCriteria = "ProductCode = " & objData.WWHRSCode2
                    If sqlOpenDR(dr, strTableName, , strCriteria) Then
                        strManufacturer = dr("Brand")
                        strModel = dr("Model")
                        strModelQualifier = dr("Version")
                        sqlCloseDR(dr)
                    Else
                        strManufacturer = Nothing
                        strModel = Nothing
                        strModelQualifier = Nothing
                    End If

                    DrawLine()
                    DrawStringY("System (2)", aCol(1), XFontStyle.Underline)

                    DrawStringC2("Brand Name", strManufacturer)
                    DrawStringC2("Model Name", strModel)
                    If strModelQualifier <> DistributionLossSource_Unknown Then DrawStringC2("Model Qualifier", strModelQualifier)

                    DrawStringC2("Number of mixer showers in rooms with bath", objData.WWHRSShowersBath2)
                    DrawStringC2("Number of mixer showers in rooms without bath", objData.WWHRSShowersNoBath2)

                End If
                DrawLine()
                ' The room total is printed once, after both systems.
                DrawStringC2("Total number of rooms with bath and/or shower", objData.WWHRSRooms)

            End If
        End If

        ' Water use sits outside the 'None' test, so it prints for every water heating type.
        DrawLine()
        DrawStringY("Water Use", aCol(1), XFontStyle.Bold)

        DrawStringC2("Water Use Not More Than 125 litres/person/day", BooleanToYesNo(objData.WaterUse125Litres))

        '11a. Solar Water Heating
        NewLine()
        ' Sections 11a to 11d each print only when present, and each ends with its own NewLine, so
        ' an absent section leaves no gap.
        If objData.SolarHeatingPresent Then

            DrawSectionHeading("11a. Solar Water Heating")

            DrawStringC2("Solar Collector Type", objData.SolarHeatingCollectorType)

            DrawStringC2("Solar Collector Aperture Area Type", objData.SolarHeatingAreaType)

            DrawStringC2("Solar Collector Aperture Area (m²)", objData.SolarHeatingArea)

            DrawStringC2("Zero-Loss Collector Efficiency", objData.SolarHeatingZLCEfficiency)
            DrawStringC2("Collector Heat Loss Coefficient", objData.SolarHeatingCollectorHeatLoss)

            DrawStringC2("Orientation", objData.SolarHeatingCollectorOrientation)
            DrawStringC2("Angle", objData.SolarHeatingCollectorAngle)

            DrawStringC2("Shading", objData.SolarHeatingShading)

            DrawStringC2("Solar Storage Type", objData.SolarHeatingStorageVolumeType)
            DrawStringC2("Solar Storage Volume (litres)", objData.SolarHeatingStorageVolume)

            DrawStringC2("Solar Water Heating Pump Present", BooleanToYesNo(objData.SolarHeatingHeatPumpPresent))

            NewLine()
        End If

        '11b. Photovoltaic Units
        If objData.PVPresent Then

            DrawSectionHeading("11b. Photovoltaic Units")

            ' The Unit (1) heading appears only when a second PV unit exists; a single unit prints
            ' its four rows without a heading.
            If objData.PVPresent2 = True Then
                DrawStringY("Photovoltaic Unit (1)", aCol(1), XFontStyle.Bold)

            End If
            DrawStringC2("PV Unit Power (kWp)", objData.PVPower)
            DrawStringC2("Orientation", objData.PVOrientation)
            DrawStringC2("Angle", objData.PVAngle)
            DrawStringC2("Shading", objData.PVShading)

            If objData.PVPresent2 = True Then
                DrawLine()
                DrawStringY("Photovoltaic Unit (2)", aCol(1), XFontStyle.Bold)

                DrawStringC2("PV Unit Power (kWp)", objData.PVPower2)
                DrawStringC2("Orientation", objData.PVOrientation2)
                DrawStringC2("Angle", objData.PVAngle2)
                DrawStringC2("Shading", objData.PVShading2)

            End If

            NewLine()
        End If

        '11c. Micro Wind Turbine
        If objData.MWT_Present Then

            DrawSectionHeading("11c. Micro Wind Turbines")

            DrawStringC2("No of Wind Turbines", objData.MWT_NoOfTurbines)
            DrawStringC2("Rotor Diameter", objData.MWT_RotorDiameter)
            DrawStringC2("Height of Turbine Hub above Ridge of Roof (m)", objData.MWT_TurbineHeight)

            NewLine()
        End If

        '11d. Hydro-Electric Generators
        If objData.HEPresent Then

            DrawSectionHeading("11d. Hydro-Electric Generators")

            DrawStringC2("Electricity Generated (kWh/year)", objData.HEEnergySaved)

            NewLine()
        End If

        '11e. Special Features
        If objData.NTPresent Or objData.NTPresent2 Or objData.NTPresent3 Or objData.NTPresent4 Or objData.NTPresent5 Or objData.NTPresent6 Then

            ' Special features are shown when any of the six entries is present. The header prints
            ' once, then one row for each present entry in order 1 to 6.
            DrawSectionHeading("11e. Special Features")

            DrawString("Description", aCol(1), XFontStyle.Underline)
            DrawString("Energy Saved (kWh/yr)", aCol(2))
            DrawString("Fuel Type", aCol(4))
            DrawString("Energy Used (kWh/yr)", aCol(6))
            DrawStringY("Fuel Type", aCol(8))

            If objData.NTPresent Then
                DrawString(objData.NTDescription, aCol(1), XFontStyle.Regular)
                DrawString(objData.NTEnergySaved, aCol(2))
                DrawString(objData.NTFuelSaved, aCol(4))
                DrawString(objData.NTEnergyUsed, aCol(6))
                DrawStringY(objData.NTFuelUsed, aCol(8))
                ' Called right after each entry's row, with the entry number as text and the whole
                ' data object.
                SaveInputData_NTACR("1", objData)
            End If

            If objData.NTPresent2 Then
                DrawString(objData.NTDescription2, aCol(1), XFontStyle.Regular)
                DrawString(objData.NTEnergySaved2, aCol(2))
                DrawString(objData.NTFuelSaved2, aCol(4))
                DrawString(objData.NTEnergyUsed2, aCol(6))
                DrawStringY(objData.NTFuelUsed2, aCol(8))
                SaveInputData_NTACR("2", objData)
            End If

            If objData.NTPresent3 Then
                DrawString(objData.NTDescription3, aCol(1), XFontStyle.Regular)
                DrawString(objData.NTEnergySaved3, aCol(2))
                DrawString(objData.NTFuelSaved3, aCol(4))
                DrawString(objData.NTEnergyUsed3, aCol(6))
                DrawStringY(objData.NTFuelUsed3, aCol(8))
                SaveInputData_NTACR("3", objData)
            End If

            If objData.NTPresent4 Then
                DrawString(objData.NTDescription4, aCol(1), XFontStyle.Regular)
                DrawString(objData.NTEnergySaved4, aCol(2))
                DrawString(objData.NTFuelSaved4, aCol(4))
                DrawString(objData.NTEnergyUsed4, aCol(6))
                DrawStringY(objData.NTFuelUsed4, aCol(8))
                SaveInputData_NTACR("4", objData)
            End If

            If objData.NTPresent5 Then
                DrawString(objData.NTDescription5, aCol(1), XFontStyle.Regular)
                DrawString(objData.NTEnergySaved5, aCol(2))
                DrawString(objData.NTFuelSaved5, aCol(4))
                DrawString(objData.NTEnergyUsed5, aCol(6))
                DrawStringY(objData.NTFuelUsed5, aCol(8))
                SaveInputData_NTACR("5", objData)
            End If

            If objData.NTPresent6 Then
                DrawString(objData.NTDescription6, aCol(1), XFontStyle.Regular)
                DrawString(objData.NTEnergySaved6, aCol(2))
                DrawString(objData.NTFuelSaved6, aCol(4))
                DrawString(objData.NTEnergyUsed6, aCol(6))
                DrawStringY(objData.NTFuelUsed6, aCol(8))
                SaveInputData_NTACR("6", objData)
            End If

        End If


    End Sub


End Class
