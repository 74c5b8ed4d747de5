' Draws the RdSAP input data of one assessment as a printed report, in numbered sections that run
' from survey details through fabric, heating and water heating to energy generation.
' SaveInputDataRDSAP reads nearly everything from the RdSAP2009Data object and takes only the
' certificate date from the project. It passes each caption and value to the inherited drawing
' helpers, and never gives a vertical position, so the order of the calls is the order on the
' page. Whether an optional block appears depends on comparing string fields with s_NA, "None" or
' literal captions, or on boolean Known and Present flags. Option Compare Text makes all of those
' string comparisons case-insensitive, so "flat" matches "Flat".
Option Compare Text

Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports NLog

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    ''' <summary>
    ''' Draws the whole input-data report in one pass, section after section, with no return value.
    ''' Most rows are a caption and a value passed to DrawStringC2. Table rows are built from
    ''' DrawString calls for the earlier columns and finished with a DrawStringY call. Section
    ''' headings come from DrawSectionHeading, and DrawLine and NewLine separate the blocks. No
    ''' coordinates are passed, so moving a block here also moves it in the printed report.
    ''' </summary>
    Private Sub SaveInputDataRDSAP(ByVal objProject As SAP2009Calculations.SAP2009Project, ByVal objData As SAP2009Calculations.RdSAP2009Data, ByVal objCalc As SAP2009Calculations.SAP2009XMLresults)
        ' Holds two different things in turn: first the related party disclosure text, then the
        ' glazing description of each measured window in section 7.
        Dim strTemp1 As String

        '..SECTION 1. Survey Details......................................
        strTableName = "991 RdSAP2009-ED_RPD"
        ' strTableName, strFieldName, strCriteria and objResult are not declared in this method.
        ' They are class-level members that the sqlFindField call reads and fills.
        strFieldName = "EnglishText"
        ' Builds the lookup condition by concatenation. An RPD value of 3 gives the criteria "Code
        ' = 3" on the table named above.
        strCriteria = "Code = " & objData.RPD
        ' When the lookup succeeds, the result goes through NullToZLS before it is stored. When it
        ' fails, strTemp1 is Nothing, and the "Related Party Disclosure" row below is still drawn
        ' with that Nothing as its value.
        If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then strTemp1 = NullToZLS(objResult, Nothing) Else strTemp1 = Nothing
        ' The lookup runs before the heading so that the disclosure text is ready when its row is
        ' drawn in the middle of the section.
        DrawSectionHeading("1. Survey Details")
        DrawStringC2("Assessment Date", objData.SurveyDate, Nothing)
        DrawStringC2("Certificate Date", objProject.CertificateDate, Nothing)
        DrawStringC2("Evidence of Competency", objData.Competency, Nothing)
        DrawStringC2("Related Party Disclosure", strTemp1, Nothing)
        ' The addenda block appears only when at least one of the ten addenda codes is positive.
        ' Or is used rather than OrElse, so all ten properties are read. Each later line then
        ' prints only its own positive code. For example, Addenda1 = 0 and Addenda2 = 4 give a
        ' single line, the text that GetAddenda returns for 4.
        If objData.Addenda1 > 0 Or objData.Addenda2 > 0 Or objData.Addenda3 > 0 Or objData.Addenda4 > 0 Or objData.Addenda5 > 0 Or objData.Addenda6 > 0 Or objData.Addenda7 > 0 Or objData.Addenda8 > 0 Or objData.Addenda9 > 0 Or objData.Addenda10 > 0 Then
            DrawLine()
            ' A bold 8-point caption in the first column, finished with DrawStringY so that the
            ' addenda lines start below it.
            DrawStringY("Addenda to EPC", aCol(1), XFontStyle.Bold, 8, False)
            If objData.Addenda1 > 0 Then DrawStringY(GetAddenda(objData.Addenda1), aCol(1), XFontStyle.Regular, 8, False)
            If objData.Addenda2 > 0 Then DrawStringY(GetAddenda(objData.Addenda2), aCol(1), XFontStyle.Regular, 8, False)
            If objData.Addenda3 > 0 Then DrawStringY(GetAddenda(objData.Addenda3), aCol(1), XFontStyle.Regular, 8, False)
            If objData.Addenda4 > 0 Then DrawStringY(GetAddenda(objData.Addenda4), aCol(1), XFontStyle.Regular, 8, False)
            If objData.Addenda5 > 0 Then DrawStringY(GetAddenda(objData.Addenda5), aCol(1), XFontStyle.Regular, 8, False)
            If objData.Addenda6 > 0 Then DrawStringY(GetAddenda(objData.Addenda6), aCol(1), XFontStyle.Regular, 8, False)
            If objData.Addenda7 > 0 Then DrawStringY(GetAddenda(objData.Addenda7), aCol(1), XFontStyle.Regular, 8, False)
            If objData.Addenda8 > 0 Then DrawStringY(GetAddenda(objData.Addenda8), aCol(1), XFontStyle.Regular, 8, False)
            If objData.Addenda9 > 0 Then DrawStringY(GetAddenda(objData.Addenda9), aCol(1), XFontStyle.Regular, 8, False)
            If objData.Addenda10 > 0 Then DrawStringY(GetAddenda(objData.Addenda10), aCol(1), XFontStyle.Regular, 8, False)
        End If

        '..SECTION 2. Classification......................................
        NewLine()
        DrawSectionHeading("2. Classification")
        ' The caption "Country" shows objData.Region and the caption "Region" shows
        ' objData.Region2. Keep this pairing if either field is renamed.
        DrawStringC2("Country", objData.Region, Nothing)
        DrawStringC2("Region", objData.Region2, Nothing)
        DrawStringC2("Transaction Type", objData.TransactionType, Nothing)
        DrawStringC2("Dwelling Type", objData.DwellingType1, Nothing)
        DrawStringC2("Detachment/Position", objData.DwellingType2, Nothing)
        ' The boolean flag is turned into text by BooleanToYesNo, as with every yes/no row in the
        ' report.
        DrawStringC2("Welsh Language EPC", BooleanToYesNo(objData.WelshEPC), Nothing)
        DrawLine()
        DrawStringY("Age Band", aCol(1), XFontStyle.Bold, 8, False)
        DrawStringC2("Main Property", objData.AgeBandMain, Nothing)
        ' An extension counts as present exactly when its age band is not s_NA. The same test
        ' controls the extension rows in the floor-count, dimension, wall, floor and roof blocks,
        ' so a new extension field must use this same check to stay consistent across sections.
        If Not objData.AgeBandExtension = s_NA Then DrawStringC2("Extension (1)", objData.AgeBandExtension, Nothing)
        If Not objData.AgeBandExtension2 = s_NA Then DrawStringC2("Extension (2)", objData.AgeBandExtension2, Nothing)
        If Not objData.AgeBandExtension3 = s_NA Then DrawStringC2("Extension (3)", objData.AgeBandExtension3, Nothing)
        If Not objData.AgeBandExtension4 = s_NA Then DrawStringC2("Extension (4)", objData.AgeBandExtension4, Nothing)
        ' The rooms-in-roof subsection is drawn when any of the five roof age bands is set. Each
        ' line inside then repeats its own test, so only the parts that have a roof age band are
        ' listed.
        If Not objData.AgeBandRoof = s_NA Or Not objData.AgeBandRoofExtension = s_NA Or Not objData.AgeBandRoofExtension2 = s_NA Or Not objData.AgeBandRoofExtension3 = s_NA Or Not objData.AgeBandRoofExtension4 = s_NA Then
            DrawLine()
            DrawStringY("Age Band (Rooms-in-Roof)", aCol(1), XFontStyle.Bold, 8, False)
            If Not objData.AgeBandRoof = s_NA Then DrawStringC2("Main Property", objData.AgeBandRoof, Nothing)
            If Not objData.AgeBandRoofExtension = s_NA Then DrawStringC2("Extension (1)", objData.AgeBandRoofExtension, Nothing)
            If Not objData.AgeBandRoofExtension2 = s_NA Then DrawStringC2("Extension (2)", objData.AgeBandRoofExtension2, Nothing)
            If Not objData.AgeBandRoofExtension3 = s_NA Then DrawStringC2("Extension (3)", objData.AgeBandRoofExtension3, Nothing)
            If Not objData.AgeBandRoofExtension4 = s_NA Then DrawStringC2("Extension (4)", objData.AgeBandRoofExtension4, Nothing)
        End If

        '..SECTION 3. General......................................
        NewLine()
        DrawSectionHeading("3. General")
        ' The room counts are printed as stored. Nothing here checks that the heated count is no
        ' larger than the total.
        DrawStringC2("Number of Habitable Rooms", objData.NoOfRooms, Nothing)
        DrawStringC2("Number of Heated Habitable Rooms", objData.NoOfHeatedRooms, Nothing)
        DrawStringC2("Conservatory Type", objData.ConservatoryType, Nothing)
        DrawStringC2("Ventilation Type", objData.VentilationType, Nothing)
        DrawStringC2("Terrain Type", objData.TerrainType, Nothing)
        DrawLine()
        DrawStringY("Number of Floors", aCol(1), XFontStyle.Bold, 8, False)
        DrawStringC2("Main Property", objData.NoOfStoreys, Nothing)
        ' The floor count of an extension is shown when that extension's age band is set, not when
        ' its storey count is. A present extension therefore always has a row here.
        If Not objData.AgeBandExtension = s_NA Then DrawStringC2("Extension (1)", objData.NoOfStoreysExtension, Nothing)
        If Not objData.AgeBandExtension2 = s_NA Then DrawStringC2("Extension (2)", objData.NoOfStoreysExtension2, Nothing)
        If Not objData.AgeBandExtension3 = s_NA Then DrawStringC2("Extension (3)", objData.NoOfStoreysExtension3, Nothing)
        If Not objData.AgeBandExtension4 = s_NA Then DrawStringC2("Extension (4)", objData.NoOfStoreysExtension4, Nothing)
        DrawLine()
        DrawStringY("Lighting", aCol(1), XFontStyle.Bold, 8, False)
        DrawStringC2("Number of Fixed Lighting Outlets", objData.NoOfLights, Nothing)
        DrawStringC2("Number of Fixed Low-Energy Lighting Outlets", objData.NoOfLEL, Nothing)
        ' The low-energy lighting percentage is printed as stored. It is not recomputed here from
        ' NoOfLEL and NoOfLights.
        DrawStringC2("Percentage of Fixed Low-Energy Lighting Outlets", objData.LELPercentage, Nothing)
        DrawLine()
        DrawStringY("Cooling System", aCol(1), XFontStyle.Bold, 8, False)
        DrawStringC2("Cooling System Present", BooleanToYesNo(objData.FixedAirConditioningPresent), Nothing)

        '..SECTION 4. Flats & Maisonettes......................................
        NewLine()
        ' Only dwelling types that equal "Flat" or "Maisonette", ignoring case, get the block
        ' section. Any other value, such as "House", skips the whole section, including its
        ' trailing NewLine.
        If objData.DwellingType1 = "Flat" Or objData.DwellingType1 = "Maisonette" Then
            DrawSectionHeading("4. Flats and Maisonettes")
            DrawStringC2("Heat Loss Corridor Type", objData.BlockCorridorType, Nothing)
            ' The wall length to the corridor is printed only when the corridor type is exactly
            ' "Unheated Corridor". For every other corridor type, the length row is left out.
            If objData.BlockCorridorType = "Unheated Corridor" Then DrawStringC2("Length of Wall Between Flat and Corridor (m)", objData.BlockWallLength, Nothing)
            DrawStringC2("Storey Level", objData.BlockFloorLevel, Nothing)
            DrawStringC2("Number of Storeys in Block", objData.BlockNoOfStoreys, Nothing)
            DrawStringC2("Floor Type", objData.BlockFloorType, Nothing)
            NewLine()
        End If

        '..SECTION 5. Dimensions......................................
        DrawSectionHeading("5. Dimensions")
        DrawStringC2("Dimension Type", objData.DimensionType, Nothing)
        DrawLine()
        ' Header row of the dimensions table, with cells in columns 1, 2, 4 and 6. Only the first
        ' cell names a style (underline); the others pass CType(-1, XFontStyle). The DrawStringY
        ' in column 6 ends the row.
        DrawString("Storey", aCol(1), XFontStyle.Underline, 8, False)
        DrawString("Floor Area (m²)", aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString("Room Height (m)", aCol(4), CType(-1, XFontStyle), 8, False)
        DrawStringY("Perimeter (m)", aCol(6), CType(-1, XFontStyle), 8, False)
        DrawLine()
        DrawStringY("Main Property", aCol(1), XFontStyle.Bold, 8, False)
        ' The ground-floor row of the main property is always drawn, whatever NoOfStoreys holds.
        DrawString("Ground", aCol(1), XFontStyle.Regular, 8, False)
        DrawString(objData.GroundFloorArea, aCol(2), CType(-1, XFontStyle), 8, False)
        DrawString(objData.GroundFloorHeight, aCol(4), CType(-1, XFontStyle), 8, False)
        DrawStringY(objData.GroundFloorPerimeter, aCol(6), CType(-1, XFontStyle), 8, False)
        ' The storey rows use thresholds that add up. NoOfStoreys = 3 gives Ground, First and
        ' Second. Any value of 8 or more gives all eight rows, and 0 or 1 gives Ground only.
        If objData.NoOfStoreys >= 2 Then
            DrawString("First", aCol(1), CType(-1, XFontStyle), 8, False)
            DrawString(objData.FirstFloorArea, aCol(2), CType(-1, XFontStyle), 8, False)
            DrawString(objData.FirstFloorHeight, aCol(4), CType(-1, XFontStyle), 8, False)
            DrawStringY(objData.FirstFloorPerimeter, aCol(6), CType(-1, XFontStyle), 8, False)
        End If
        If objData.NoOfStoreys >= 3 Then
            DrawString("Second", aCol(1), CType(-1, XFontStyle), 8, False)
            DrawString(objData.SecondFloorArea, aCol(2), CType(-1, XFontStyle), 8, False)
            DrawString(objData.SecondFloorHeight, aCol(4), CType(-1, XFontStyle), 8, False)
            DrawStringY(objData.SecondFloorPerimeter, aCol(6), CType(-1, XFontStyle), 8, False)
        End If
        If objData.NoOfStoreys >= 4 Then
            DrawString("Third", aCol(1), CType(-1, XFontStyle), 8, False)
            DrawString(objData.ThirdFloorArea, aCol(2), CType(-1, XFontStyle), 8, False)
            DrawString(objData.ThirdFloorHeight, aCol(4), CType(-1, XFontStyle), 8, False)
            DrawStringY(objData.ThirdFloorPerimeter, aCol(6), CType(-1, XFontStyle), 8, False)
        End If
        If objData.NoOfStoreys >= 5 Then
            DrawString("Fourth", aCol(1), CType(-1, XFontStyle), 8, False)
            DrawString(objData.FourthFloorArea, aCol(2), CType(-1, XFontStyle), 8, False)
            DrawString(objData.FourthFloorHeight, aCol(4), CType(-1, XFontStyle), 8, False)
            DrawStringY(objData.FourthFloorPerimeter, aCol(6), CType(-1, XFontStyle), 8, False)
        End If
        If objData.NoOfStoreys >= 6 Then
            DrawString("Fifth", aCol(1), CType(-1, XFontStyle), 8, False)
            DrawString(objData.FifthFloorArea, aCol(2), CType(-1, XFontStyle), 8, False)
            DrawString(objData.FifthFloorHeight, aCol(4), CType(-1, XFontStyle), 8, False)
            DrawStringY(objData.FifthFloorPerimeter, aCol(6), CType(-1, XFontStyle), 8, False)
        End If
        If objData.NoOfStoreys >= 7 Then
            DrawString("Sixth", aCol(1), CType(-1, XFontStyle), 8, False)
            DrawString(objData.SixthFloorArea, aCol(2), CType(-1, XFontStyle), 8, False)
            DrawString(objData.SixthFloorHeight, aCol(4), CType(-1, XFontStyle), 8, False)
            DrawStringY(objData.SixthFloorPerimeter, aCol(6), CType(-1, XFontStyle), 8, False)
        End If
        If objData.NoOfStoreys >= 8 Then
            ' The eighth row stands for every floor from the seventh upward, with one area, height
            ' and perimeter, so storey counts above 8 add no more rows.
            DrawString("Seventh and Other Floors", aCol(1), CType(-1, XFontStyle), 8, False)
            DrawString(objData.SeventhFloorArea, aCol(2), CType(-1, XFontStyle), 8, False)
            DrawString(objData.SeventhFloorHeight, aCol(4), CType(-1, XFontStyle), 8, False)
            DrawStringY(objData.SeventhFloorPerimeter, aCol(6), CType(-1, XFontStyle), 8, False)
        End If
        ' The rooms-in-roof row has only an area. Its DrawStringY is in column 2, which ends the
        ' row before the height and perimeter columns.
        If Not objData.AgeBandRoof = s_NA Then
            DrawString("Rooms-in-Roof", aCol(1), CType(-1, XFontStyle), 8, False)
            DrawStringY(objData.RoofFloorArea, aCol(2), CType(-1, XFontStyle), 8, False)
        End If
        ' Extension (1) repeats the main-property table under its own bold caption. Its storey
        ' rows follow the same thresholds, but tested against NoOfStoreysExtension.
        If Not objData.AgeBandExtension = s_NA Then
            DrawLine()
            DrawStringY("Extension (1)", aCol(1), XFontStyle.Bold, 8, False)
            DrawString("Ground", aCol(1), XFontStyle.Regular, 8, False)
            DrawString(objData.GroundFloorAreaExtension, aCol(2), CType(-1, XFontStyle), 8, False)
            DrawString(objData.GroundFloorHeightExtension, aCol(4), CType(-1, XFontStyle), 8, False)
            DrawStringY(objData.GroundFloorPerimeterExtension, aCol(6), CType(-1, XFontStyle), 8, False)
            If objData.NoOfStoreysExtension >= 2 Then
                DrawString("First", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FirstFloorAreaExtension, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FirstFloorHeightExtension, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.FirstFloorPerimeterExtension, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension >= 3 Then
                DrawString("Second", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SecondFloorAreaExtension, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SecondFloorHeightExtension, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.SecondFloorPerimeterExtension, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension >= 4 Then
                DrawString("Third", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.ThirdFloorAreaExtension, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.ThirdFloorHeightExtension, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.ThirdFloorPerimeterExtension, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension >= 5 Then
                DrawString("Fourth", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FourthFloorAreaExtension, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FourthFloorHeightExtension, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.FourthFloorPerimeterExtension, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension >= 6 Then
                DrawString("Fifth", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FifthFloorAreaExtension, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FifthFloorHeightExtension, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.FifthFloorPerimeterExtension, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension >= 7 Then
                DrawString("Sixth", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SixthFloorAreaExtension, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SixthFloorHeightExtension, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.SixthFloorPerimeterExtension, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension >= 8 Then
                DrawString("Seventh and Other Floors", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SeventhFloorAreaExtension, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SeventhFloorHeightExtension, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.SeventhFloorPerimeterExtension, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            ' The roof row of an extension is checked inside that extension's block. A roof age
            ' band set for an extension whose own age band is s_NA therefore shows no row here,
            ' although it still affects section 11.
            If Not objData.AgeBandRoofExtension = s_NA Then
                DrawString("Rooms-in-Roof", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.RoofFloorAreaExtension, aCol(2), CType(-1, XFontStyle), 8, False)
            End If
        End If
        ' Extension (2) follows the same layout and thresholds, reading the fields that end in
        ' Extension2 and NoOfStoreysExtension2.
        If Not objData.AgeBandExtension2 = s_NA Then
            DrawLine()
            DrawStringY("Extension (2)", aCol(1), XFontStyle.Bold, 8, False)
            DrawString("Ground", aCol(1), XFontStyle.Regular, 8, False)
            DrawString(objData.GroundFloorAreaExtension2, aCol(2), CType(-1, XFontStyle), 8, False)
            DrawString(objData.GroundFloorHeightExtension2, aCol(4), CType(-1, XFontStyle), 8, False)
            DrawStringY(objData.GroundFloorPerimeterExtension2, aCol(6), CType(-1, XFontStyle), 8, False)
            If objData.NoOfStoreysExtension2 >= 2 Then
                DrawString("First", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FirstFloorAreaExtension2, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FirstFloorHeightExtension2, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.FirstFloorPerimeterExtension2, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension2 >= 3 Then
                DrawString("Second", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SecondFloorAreaExtension2, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SecondFloorHeightExtension2, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.SecondFloorPerimeterExtension2, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension2 >= 4 Then
                DrawString("Third", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.ThirdFloorAreaExtension2, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.ThirdFloorHeightExtension2, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.ThirdFloorPerimeterExtension2, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension2 >= 5 Then
                DrawString("Fourth", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FourthFloorAreaExtension2, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FourthFloorHeightExtension2, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.FourthFloorPerimeterExtension2, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension2 >= 6 Then
                DrawString("Fifth", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FifthFloorAreaExtension2, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FifthFloorHeightExtension2, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.FifthFloorPerimeterExtension2, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension2 >= 7 Then
                DrawString("Sixth", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SixthFloorAreaExtension2, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SixthFloorHeightExtension2, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.SixthFloorPerimeterExtension2, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension2 >= 8 Then
                DrawString("Seventh and Other Floors", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SeventhFloorAreaExtension2, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SeventhFloorHeightExtension2, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.SeventhFloorPerimeterExtension2, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If Not objData.AgeBandRoofExtension2 = s_NA Then
                DrawString("Rooms-in-Roof", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.RoofFloorAreaExtension2, aCol(2), CType(-1, XFontStyle), 8, False)
            End If
        End If
        ' Extension (3) follows the same layout and thresholds, reading the fields that end in
        ' Extension3.
        If Not objData.AgeBandExtension3 = s_NA Then
            DrawLine()
            DrawStringY("Extension (3)", aCol(1), XFontStyle.Bold, 8, False)
            DrawString("Ground", aCol(1), XFontStyle.Regular, 8, False)
            DrawString(objData.GroundFloorAreaExtension3, aCol(2), CType(-1, XFontStyle), 8, False)
            DrawString(objData.GroundFloorHeightExtension3, aCol(4), CType(-1, XFontStyle), 8, False)
            DrawStringY(objData.GroundFloorPerimeterExtension3, aCol(6), CType(-1, XFontStyle), 8, False)
            If objData.NoOfStoreysExtension3 >= 2 Then
                DrawString("First", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FirstFloorAreaExtension3, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FirstFloorHeightExtension3, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.FirstFloorPerimeterExtension3, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension3 >= 3 Then
                DrawString("Second", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SecondFloorAreaExtension3, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SecondFloorHeightExtension3, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.SecondFloorPerimeterExtension3, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension3 >= 4 Then
                DrawString("Third", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.ThirdFloorAreaExtension3, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.ThirdFloorHeightExtension3, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.ThirdFloorPerimeterExtension3, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension3 >= 5 Then
                DrawString("Fourth", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FourthFloorAreaExtension3, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FourthFloorHeightExtension3, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.FourthFloorPerimeterExtension3, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension3 >= 6 Then
                DrawString("Fifth", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FifthFloorAreaExtension3, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FifthFloorHeightExtension3, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.FifthFloorPerimeterExtension3, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension3 >= 7 Then
                DrawString("Sixth", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SixthFloorAreaExtension3, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SixthFloorHeightExtension3, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.SixthFloorPerimeterExtension3, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension3 >= 8 Then
                DrawString("Seventh and Other Floors", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SeventhFloorAreaExtension3, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SeventhFloorHeightExtension3, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.SeventhFloorPerimeterExtension3, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If Not objData.AgeBandRoofExtension3 = s_NA Then
                DrawString("Rooms-in-Roof", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.RoofFloorAreaExtension3, aCol(2), CType(-1, XFontStyle), 8, False)
            End If
        End If
        ' Extension (4) follows the same layout and thresholds, reading the fields that end in
        ' Extension4.
        If Not objData.AgeBandExtension4 = s_NA Then
            DrawLine()
            DrawStringY("Extension (4)", aCol(1), XFontStyle.Bold, 8, False)
            DrawString("Ground", aCol(1), XFontStyle.Regular, 8, False)
            DrawString(objData.GroundFloorAreaExtension4, aCol(2), CType(-1, XFontStyle), 8, False)
            DrawString(objData.GroundFloorHeightExtension4, aCol(4), CType(-1, XFontStyle), 8, False)
            DrawStringY(objData.GroundFloorPerimeterExtension4, aCol(6), CType(-1, XFontStyle), 8, False)
            If objData.NoOfStoreysExtension4 >= 2 Then
                DrawString("First", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FirstFloorAreaExtension4, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FirstFloorHeightExtension4, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.FirstFloorPerimeterExtension4, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension4 >= 3 Then
                DrawString("Second", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SecondFloorAreaExtension4, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SecondFloorHeightExtension4, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.SecondFloorPerimeterExtension4, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension4 >= 4 Then
                DrawString("Third", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.ThirdFloorAreaExtension4, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.ThirdFloorHeightExtension4, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.ThirdFloorPerimeterExtension4, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension4 >= 5 Then
                DrawString("Fourth", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FourthFloorAreaExtension4, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FourthFloorHeightExtension4, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.FourthFloorPerimeterExtension4, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension4 >= 6 Then
                DrawString("Fifth", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FifthFloorAreaExtension4, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.FifthFloorHeightExtension4, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.FifthFloorPerimeterExtension4, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension4 >= 7 Then
                DrawString("Sixth", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SixthFloorAreaExtension4, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SixthFloorHeightExtension4, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.SixthFloorPerimeterExtension4, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If objData.NoOfStoreysExtension4 >= 8 Then
                DrawString("Seventh and Other Floors", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SeventhFloorAreaExtension4, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawString(objData.SeventhFloorHeightExtension4, aCol(4), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.SeventhFloorPerimeterExtension4, aCol(6), CType(-1, XFontStyle), 8, False)
            End If
            If Not objData.AgeBandRoofExtension4 = s_NA Then
                DrawString("Rooms-in-Roof", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.RoofFloorAreaExtension4, aCol(2), CType(-1, XFontStyle), 8, False)
            End If
        End If


        '..SECTION 6. Walls......................................
        NewLine()
        ' Each wall block shows construction and insulation first. It then shows either a U-value
        ' or an insulation thickness, then the optional thickness and dry-lining rows, and then an
        ' optional alternative wall.
        DrawSectionHeading("6. Walls")
        DrawStringY("Main Property", aCol(1), XFontStyle.Bold, 8, False)
        DrawStringC2("Construction Type", objData.WallConstructionMain, Nothing)
        DrawStringC2("Insulation Type", objData.WallInsulationMain, Nothing)
        ' The U-value and the insulation thickness never appear together. A known U-value hides
        ' the thickness. Without one, the thickness is printed only when it is not s_NA.
        If objData.WallUValueKnownMain Then
            DrawStringC2("U-Value", objData.WallUValueMain, Nothing)
        Else
            If Not objData.WallInsulationThicknessMain = s_NA Then DrawStringC2("Insulation Thickness", objData.WallInsulationThicknessMain, Nothing)
        End If
        ' The wall thickness row appears only when the thickness is flagged as known. Otherwise
        ' nothing is printed for it.
        If objData.WallThicknessKnownMain Then
            DrawStringC2("Wall Thickness (m)", objData.WallThicknessMain, Nothing)
        End If
        ' The dry-lining row is drawn only when the flag is True. The row therefore never appears
        ' with a "no" answer, and its absence means none is present.
        If objData.WallDryLiningPresentMain Then
            DrawStringC2("Dry Lining Present", BooleanToYesNo(objData.WallDryLiningPresentMain), Nothing)
        End If
        ' The main property has an alternative wall only when WallConstructionAlt is not s_NA.
        ' Unlike the main wall, the alternative wall also prints its area.
        If Not objData.WallConstructionAlt = s_NA Then
            ' s_Alt is drawn as an underlined sub-caption that marks the start of the alternative
            ' wall rows.
            DrawStringY(s_Alt, aCol(1), XFontStyle.Underline, 8, False)
            DrawStringC2("Construction Type", objData.WallConstructionAlt, Nothing)
            DrawStringC2("Insulation Type", objData.WallInsulationAlt, Nothing)
            DrawStringC2("Area (m²)", objData.WallAreaAlt, Nothing)
            If objData.WallUValueKnownAlt Then
                DrawStringC2("U-Value", objData.WallUValueAlt, Nothing)
            Else
                If Not objData.WallInsulationThicknessAlt = s_NA Then DrawStringC2("Insulation Thickness", objData.WallInsulationThicknessAlt, Nothing)
            End If
            If objData.WallThicknessKnownAlt Then
                DrawStringC2("Wall Thickness (m)", objData.WallThicknessAlt, Nothing)
            End If
            If objData.WallDryLiningPresentAlt Then
                DrawStringC2("Dry Lining Present", BooleanToYesNo(objData.WallDryLiningPresentAlt), Nothing)
            End If
        End If
        ' The walls of extension (1) appear only when the extension is present. Its alternative
        ' wall is tested inside this block, so an alternative wall of an absent extension is never
        ' printed.
        If Not objData.AgeBandExtension = s_NA Then
            DrawLine()
            DrawStringY("Extension (1)", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Construction Type", objData.WallConstructionExtension, Nothing)
            DrawStringC2("Insulation Type", objData.WallInsulationExtension, Nothing)
            If objData.WallUValueKnownExtension Then
                DrawStringC2("U-Value", objData.WallUValueExtension, Nothing)
            Else
                If Not objData.WallInsulationThicknessExtension = s_NA Then DrawStringC2("Insulation Thickness", objData.WallInsulationThicknessExtension, Nothing)
            End If
            If objData.WallThicknessKnownExtension Then
                DrawStringC2("Wall Thickness (m)", objData.WallThicknessExtension, Nothing)
            End If
            If objData.WallDryLiningPresentExtension Then
                DrawStringC2("Dry Lining Present", BooleanToYesNo(objData.WallDryLiningPresentExtension), Nothing)
            End If
            ' The alternative wall of extension (1) uses the same rules as the main alternative
            ' wall, including its area row.
            If Not objData.WallConstructionExtensionAlt = s_NA Then
                DrawStringY(s_Alt, aCol(1), XFontStyle.Underline, 8, False)
                DrawStringC2("Construction Type", objData.WallConstructionExtensionAlt, Nothing)
                DrawStringC2("Insulation Type", objData.WallInsulationExtensionAlt, Nothing)
                DrawStringC2("Area (m²)", objData.WallAreaExtensionAlt, Nothing)
                If objData.WallUValueKnownExtensionAlt Then
                    DrawStringC2("U-Value", objData.WallUValueExtensionAlt, Nothing)
                Else
                    If Not objData.WallInsulationThicknessExtensionAlt = s_NA Then DrawStringC2("Insulation Thickness", objData.WallInsulationThicknessExtensionAlt, Nothing)
                End If
                If objData.WallThicknessKnownExtensionAlt Then
                    DrawStringC2("Wall Thickness (m)", objData.WallThicknessExtensionAlt, Nothing)
                End If
                If objData.WallDryLiningPresentExtensionAlt Then
                    DrawStringC2("Dry Lining Present", BooleanToYesNo(objData.WallDryLiningPresentExtensionAlt), Nothing)
                End If
            End If
        End If

        ' Extension (2) walls follow the same pattern, reading the fields that end in Extension2
        ' and Extension2Alt.
        If Not objData.AgeBandExtension2 = s_NA Then
            DrawLine()
            DrawStringY("Extension (2)", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Construction Type", objData.WallConstructionExtension2, Nothing)
            DrawStringC2("Insulation Type", objData.WallInsulationExtension2, Nothing)
            If objData.WallUValueKnownExtension2 Then
                DrawStringC2("U-Value", objData.WallUValueExtension2, Nothing)
            Else
                If Not objData.WallInsulationThicknessExtension2 = s_NA Then DrawStringC2("Insulation Thickness", objData.WallInsulationThicknessExtension2, Nothing)
            End If
            If objData.WallThicknessKnownExtension2 Then
                DrawStringC2("Wall Thickness (m)", objData.WallThicknessExtension2, Nothing)
            End If
            If objData.WallDryLiningPresentExtension2 Then
                DrawStringC2("Dry Lining Present", BooleanToYesNo(objData.WallDryLiningPresentExtension2), Nothing)
            End If
            If Not objData.WallConstructionExtension2Alt = s_NA Then
                DrawStringY(s_Alt, aCol(1), XFontStyle.Underline, 8, False)
                DrawStringC2("Construction Type", objData.WallConstructionExtension2Alt, Nothing)
                DrawStringC2("Insulation Type", objData.WallInsulationExtension2Alt, Nothing)
                DrawStringC2("Area (m²)", objData.WallAreaExtension2Alt, Nothing)
                If objData.WallUValueKnownExtension2Alt Then
                    DrawStringC2("U-Value", objData.WallUValueExtension2Alt, Nothing)
                Else
                    If Not objData.WallInsulationThicknessExtension2Alt = s_NA Then DrawStringC2("Insulation Thickness", objData.WallInsulationThicknessExtension2Alt, Nothing)
                End If
                If objData.WallThicknessKnownExtension2Alt Then
                    DrawStringC2("Wall Thickness (m)", objData.WallThicknessExtension2Alt, Nothing)
                End If
                If objData.WallDryLiningPresentExtension2Alt Then
                    DrawStringC2("Dry Lining Present", BooleanToYesNo(objData.WallDryLiningPresentExtension2Alt), Nothing)
                End If
            End If
        End If

        ' Extension (3) walls follow the same pattern, reading the fields that end in Extension3
        ' and Extension3Alt.
        If Not objData.AgeBandExtension3 = s_NA Then
            DrawLine()
            DrawStringY("Extension (3)", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Construction Type", objData.WallConstructionExtension3, Nothing)
            DrawStringC2("Insulation Type", objData.WallInsulationExtension3, Nothing)
            If objData.WallUValueKnownExtension3 Then
                DrawStringC2("U-Value", objData.WallUValueExtension3, Nothing)
            Else
                If Not objData.WallInsulationThicknessExtension3 = s_NA Then DrawStringC2("Insulation Thickness", objData.WallInsulationThicknessExtension3, Nothing)
            End If
            If objData.WallThicknessKnownExtension3 Then
                DrawStringC2("Wall Thickness (m)", objData.WallThicknessExtension3, Nothing)
            End If
            If objData.WallDryLiningPresentExtension3 Then
                DrawStringC2("Dry Lining Present", BooleanToYesNo(objData.WallDryLiningPresentExtension3), Nothing)
            End If
            If Not objData.WallConstructionExtension3Alt = s_NA Then
                DrawStringY(s_Alt, aCol(1), XFontStyle.Underline, 8, False)
                DrawStringC2("Construction Type", objData.WallConstructionExtension3Alt, Nothing)
                DrawStringC2("Insulation Type", objData.WallInsulationExtension3Alt, Nothing)
                DrawStringC2("Area (m²)", objData.WallAreaExtension3Alt, Nothing)
                If objData.WallUValueKnownExtension3Alt Then
                    DrawStringC2("U-Value", objData.WallUValueExtension3Alt, Nothing)
                Else
                    If Not objData.WallInsulationThicknessExtension3Alt = s_NA Then DrawStringC2("Insulation Thickness", objData.WallInsulationThicknessExtension3Alt, Nothing)
                End If
                If objData.WallThicknessKnownExtension3Alt Then
                    DrawStringC2("Wall Thickness (m)", objData.WallThicknessExtension3Alt, Nothing)
                End If
                If objData.WallDryLiningPresentExtension3Alt Then
                    DrawStringC2("Dry Lining Present", BooleanToYesNo(objData.WallDryLiningPresentExtension3Alt), Nothing)
                End If
            End If
        End If

        ' Extension (4) walls follow the same pattern, reading the fields that end in Extension4
        ' and Extension4Alt.
        If Not objData.AgeBandExtension4 = s_NA Then
            DrawLine()
            DrawStringY("Extension (4)", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Construction Type", objData.WallConstructionExtension4, Nothing)
            DrawStringC2("Insulation Type", objData.WallInsulationExtension4, Nothing)
            If objData.WallUValueKnownExtension4 Then
                DrawStringC2("U-Value", objData.WallUValueExtension4, Nothing)
            Else
                If Not objData.WallInsulationThicknessExtension4 = s_NA Then DrawStringC2("Insulation Thickness", objData.WallInsulationThicknessExtension4, Nothing)
            End If
            If objData.WallThicknessKnownExtension4 Then
                DrawStringC2("Wall Thickness (m)", objData.WallThicknessExtension4, Nothing)
            End If
            If objData.WallDryLiningPresentExtension4 Then
                DrawStringC2("Dry Lining Present", BooleanToYesNo(objData.WallDryLiningPresentExtension4), Nothing)
            End If
            If Not objData.WallConstructionExtension4Alt = s_NA Then
                DrawStringY(s_Alt, aCol(1), XFontStyle.Underline, 8, False)
                DrawStringC2("Construction Type", objData.WallConstructionExtension4Alt, Nothing)
                DrawStringC2("Insulation Type", objData.WallInsulationExtension4Alt, Nothing)
                DrawStringC2("Area (m²)", objData.WallAreaExtension4Alt, Nothing)
                If objData.WallUValueKnownExtension4Alt Then
                    DrawStringC2("U-Value", objData.WallUValueExtension4Alt, Nothing)
                Else
                    If Not objData.WallInsulationThicknessExtension4Alt = s_NA Then DrawStringC2("Insulation Thickness", objData.WallInsulationThicknessExtension4Alt, Nothing)
                End If
                If objData.WallThicknessKnownExtension4Alt Then
                    DrawStringC2("Wall Thickness (m)", objData.WallThicknessExtension4Alt, Nothing)
                End If
                If objData.WallDryLiningPresentExtension4Alt Then
                    DrawStringC2("Dry Lining Present", BooleanToYesNo(objData.WallDryLiningPresentExtension4Alt), Nothing)
                End If
            End If
        End If

        '..SECTION 7. Windows......................................
        NewLine()
        DrawSectionHeading("7. Windows")
        DrawStringC2("Area Type", objData.WindowAreaMain, Nothing)
        ' The measured-windows table is chosen when the area type is one of the two "Much ... than
        ' Typical" captions or when more than one type of multiple glazing is installed. For
        ' example, "Typical" with DoubleGlazingMultipleMain False takes the summary branch below
        ' instead.
        If objData.WindowAreaMain = "Much Less than Typical" Or objData.WindowAreaMain = "Much Greater than Typical" Or objData.DoubleGlazingMultipleMain Then
            ' The multiple-glazing flag is printed in both branches. Only its position before the
            ' table differs.
            DrawStringC2("More than One Type of Multiple Glazing Installed", BooleanToYesNo(objData.DoubleGlazingMultipleMain), Nothing)
            DrawLine()
            DrawStringY("Measured Windows", aCol(1), XFontStyle.Bold, 8, False)
            DrawString("Location", aCol(1), XFontStyle.Underline, 8, False)
            DrawString("Orientation", aCol(2), CType(-1, XFontStyle), 8, False)
            DrawString("Area (m²)", aCol(4), CType(-1, XFontStyle), 8, False)
            DrawStringY("Glazing", aCol(6), CType(-1, XFontStyle), 8, False)
            ' There are twelve fixed window slots. Each pass sets pSelectedIndex first, and the
            ' p-prefixed properties are read only after that, so their values belong to slot i. A
            ' slot whose location is s_NA is skipped, so slots 1 and 3 in use with slot 2 empty
            ' print two rows. After the loop, the last value written to pSelectedIndex is 12.
            For i = 1 To 12
                objData.pSelectedIndex = i
                If Not objData.pWindowLocation = s_NA Then
                    ' The glazing cell starts as the window type alone.
                    strTemp1 = objData.pWindowType
                    ' When the glazing values are known, the cell adds ", U=", the U-value, ",
                    ' g=", the g-value, then ", " and the source, all in one text. Without known
                    ' values it stays the bare type.
                    If objData.pDoubleGlazingValuesKnown Then strTemp1 = strTemp1 & ", U=" & objData.pDoubleGlazingUValue & ", g=" & objData.pDoubleGlazingGValue & ", " & objData.pDoubleGlazingSource
                    ' The first cell combines "Rooflight" or "Window" with the location, for
                    ' example "Rooflight, " followed by the location text. Both IIf choices are
                    ' literals, so evaluating both has no side effect.
                    DrawString(IIf(objData.pRooflight, "Rooflight", "Window") & ", " & objData.pWindowLocation, aCol(1), XFontStyle.Regular, 8, False)
                    DrawString(objData.pWindowOrientation, aCol(2), CType(-1, XFontStyle), 8, False)
                    ' The area is passed through RoundUp to two decimal places before it is drawn.
                    DrawString(RoundUp(objData.pWindowArea, 2), aCol(4), CType(-1, XFontStyle), 8, False)
                    DrawStringY(strTemp1, aCol(6), CType(-1, XFontStyle), 8, False)
                End If
            Next
        Else
            DrawStringC2("More than One Type of Multiple Glazing Installed", BooleanToYesNo(objData.DoubleGlazingMultipleMain), Nothing)
            DrawStringC2("Percent Multiple Glazed", objData.DoubleGlazingPercentageMain, Nothing)
            ' The glazing type and its details appear only when the multiple-glazed percentage is
            ' above zero. A value of 0 leaves only the percentage row.
            If objData.DoubleGlazingPercentageMain > 0 Then
                DrawStringC2("Multiple Glazing Type", objData.DoubleGlazingTypeMain, Nothing)
                ' Known glazing values show the U-value, g-value and source. Otherwise the
                ' installed value is shown, but only when it is not s_NA.
                If objData.DoubleGlazingValuesKnown Then
                    DrawStringC2("U-Value", objData.DoubleGlazingUValue, Nothing)
                    DrawStringC2("g-Value", objData.DoubleGlazingGValue, Nothing)
                    DrawStringC2("Source", objData.DoubleGlazingSource, Nothing)
                Else
                    If Not objData.DoubleGlazingInstalledMain = s_NA Then DrawStringC2("Multiple Glazing Installed", objData.DoubleGlazingInstalledMain, Nothing)
                End If
            End If
        End If

        '..SECTION 8. Doors and Draught Proofing......................................
        NewLine()
        DrawSectionHeading("8. Doors and Draught Proofing")
        DrawStringC2("Percent Draught Proofed", objData.PercentDraughtStripped, Nothing)
        DrawLine()
        DrawStringY("External Doors", aCol(1), XFontStyle.Bold, 8, False)
        DrawStringC2("Number of External Doors", objData.NoOfDoors, Nothing)
        ' The insulated-door count and the door U-value are both hidden when the count is zero.
        ' They are drawn as a pair when it is positive.
        If objData.NoOfInsulatedDoors > 0 Then
            DrawStringC2("Number of Insulated External Doors", objData.NoOfInsulatedDoors, Nothing)
            DrawStringC2("U-Value", objData.DoorsUValue, Nothing)
        End If

        '..SECTION 9. Floors......................................
        NewLine()
        DrawSectionHeading("9. Floors")
        DrawStringY("Main Property", aCol(1), XFontStyle.Bold, 8, False)
        DrawStringC2("Floor Type", objData.GroundFloorType, Nothing)
        ' Construction, insulation and U-value or thickness are shown only when the floor type
        ' equals "Ground Floor". Any other floor type prints just its type.
        If objData.GroundFloorType = "Ground Floor" Then
            DrawStringC2("Construction Type", objData.GroundFloorConstruction, Nothing)
            DrawStringC2("Insulation Type", objData.GroundFloorInsulation, Nothing)
            If objData.GroundFloorUValueKnown Then
                DrawStringC2("U-Value", objData.GroundFloorUValue, Nothing)
            Else
                ' This uses the same either/or rule as walls: a known U-value, otherwise the
                ' thickness when it is not s_NA.
                If Not objData.GroundFloorInsulationThickness = s_NA Then DrawStringC2("Insulation Thickness", objData.GroundFloorInsulationThickness, Nothing)
            End If
        End If
        ' Extension floors appear only when the extension's age band is set. Each follows the
        ' main-property rules with its own Extension, Extension2, Extension3 or Extension4 fields.
        If Not objData.AgeBandExtension = s_NA Then
            DrawLine()
            DrawStringY("Extension (1)", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Floor Type", objData.GroundFloorTypeExtension, Nothing)
            If objData.GroundFloorTypeExtension = "Ground Floor" Then
                DrawStringC2("Construction Type", objData.GroundFloorConstructionExtension, Nothing)
                DrawStringC2("Insulation Type", objData.GroundFloorInsulationExtension, Nothing)
                If objData.GroundFloorUValueKnownExtension Then
                    DrawStringC2("U-Value", objData.GroundFloorUValueExtension, Nothing)
                Else
                    If Not objData.GroundFloorInsulationThicknessExtension = s_NA Then DrawStringC2("Insulation Thickness", objData.GroundFloorInsulationThicknessExtension, Nothing)
                End If
            End If
        End If
        If Not objData.AgeBandExtension2 = s_NA Then
            DrawLine()
            DrawStringY("Extension (2)", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Floor Type", objData.GroundFloorTypeExtension2, Nothing)
            If objData.GroundFloorTypeExtension2 = "Ground Floor" Then
                DrawStringC2("Construction Type", objData.GroundFloorConstructionExtension2, Nothing)
                DrawStringC2("Insulation Type", objData.GroundFloorInsulationExtension2, Nothing)
                If objData.GroundFloorUValueKnownExtension2 Then
                    DrawStringC2("U-Value", objData.GroundFloorUValueExtension2, Nothing)
                Else
                    If Not objData.GroundFloorInsulationThicknessExtension2 = s_NA Then DrawStringC2("Insulation Thickness", objData.GroundFloorInsulationThicknessExtension2, Nothing)
                End If
            End If
        End If
        If Not objData.AgeBandExtension3 = s_NA Then
            DrawLine()
            DrawStringY("Extension (3)", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Floor Type", objData.GroundFloorTypeExtension3, Nothing)
            If objData.GroundFloorTypeExtension3 = "Ground Floor" Then
                DrawStringC2("Construction Type", objData.GroundFloorConstructionExtension3, Nothing)
                DrawStringC2("Insulation Type", objData.GroundFloorInsulationExtension3, Nothing)
                If objData.GroundFloorUValueKnownExtension3 Then
                    DrawStringC2("U-Value", objData.GroundFloorUValueExtension3, Nothing)
                Else
                    If Not objData.GroundFloorInsulationThicknessExtension3 = s_NA Then DrawStringC2("Insulation Thickness", objData.GroundFloorInsulationThicknessExtension3, Nothing)
                End If
            End If
        End If
        If Not objData.AgeBandExtension4 = s_NA Then
            DrawLine()
            DrawStringY("Extension (4)", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Floor Type", objData.GroundFloorTypeExtension4, Nothing)
            If objData.GroundFloorTypeExtension4 = "Ground Floor" Then
                DrawStringC2("Construction Type", objData.GroundFloorConstructionExtension4, Nothing)
                DrawStringC2("Insulation Type", objData.GroundFloorInsulationExtension4, Nothing)
                If objData.GroundFloorUValueKnownExtension4 Then
                    DrawStringC2("U-Value", objData.GroundFloorUValueExtension4, Nothing)
                Else
                    If Not objData.GroundFloorInsulationThicknessExtension4 = s_NA Then DrawStringC2("Insulation Thickness", objData.GroundFloorInsulationThicknessExtension4, Nothing)
                End If
            End If
        End If

        '..SECTION 10. Roofs......................................
        NewLine()
        DrawSectionHeading("10. Roofs")
        DrawStringY("Main Property", aCol(1), XFontStyle.Bold, 8, False)
        DrawStringC2("Construction Type", objData.RoofConstructionMain, Nothing)
        ' When another dwelling or the same dwelling is above, only the construction type is
        ' printed. Access and insulation rows are skipped because no roof is exposed.
        If Not objData.RoofConstructionMain = "Another Dwelling Above" And Not objData.RoofConstructionMain = "Same Dwelling Above" Then
            ' Loft access is asked only for "Pitched (Slates or Tiles)". Other constructions go
            ' straight to the insulation type.
            If objData.RoofConstructionMain = "Pitched (Slates or Tiles)" Then DrawStringC2("Access to Loft", BooleanToYesNo(objData.RoofAccessMain), Nothing)
            DrawStringC2("Insulation Type", objData.RoofInsulationTypeMain, Nothing)
            ' The U-value or thickness rows are skipped when the insulation type is "None" or
            ' equals DistributionLossSource_Unknown. That constant is the same one used for
            ' unknown values elsewhere.
            If Not objData.RoofInsulationTypeMain = "None" And Not objData.RoofInsulationTypeMain = DistributionLossSource_Unknown Then
                ' A known U-value replaces the thickness and additional-insulation pair. The two
                ' options are never shown together.
                If objData.RoofUValueKnownMain Then
                    DrawStringC2("U-Vaue", objData.RoofUValueMain, Nothing)
                Else
                    DrawStringC2("Insulation Thickness", objData.RoofInsulationThicknessMain, Nothing)
                    DrawStringC2("Additional Insulation", BooleanToYesNo(objData.RoofInsulationExtraMain), Nothing)
                End If
            End If
        End If
        ' Extension roofs follow the main-property rules exactly, each inside its extension's
        ' presence check.
        If Not objData.AgeBandExtension = s_NA Then
            DrawLine()
            DrawStringY("Extension (1)", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Construction Type", objData.RoofConstructionExtension, Nothing)
            If Not objData.RoofConstructionExtension = "Another Dwelling Above" And Not objData.RoofConstructionExtension = "Same Dwelling Above" Then
                If objData.RoofConstructionExtension = "Pitched (Slates or Tiles)" Then DrawStringC2("Access to Loft", BooleanToYesNo(objData.RoofAccessExtension), Nothing)
                DrawStringC2("Insulation Type", objData.RoofInsulationTypeExtension, Nothing)
                If Not objData.RoofInsulationTypeExtension = "None" And Not objData.RoofInsulationTypeExtension = DistributionLossSource_Unknown Then
                    If objData.RoofUValueKnownExtension Then
                        DrawStringC2("U-Vaue", objData.RoofUValueExtension, Nothing)
                    Else
                        DrawStringC2("Insulation Thickness", objData.RoofInsulationThicknessExtension, Nothing)
                        DrawStringC2("Additional Insulation", BooleanToYesNo(objData.RoofInsulationExtraExtension), Nothing)
                    End If
                End If
            End If
        End If
        If Not objData.AgeBandExtension2 = s_NA Then
            DrawLine()
            DrawStringY("Extension (2)", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Construction Type", objData.RoofConstructionExtension2, Nothing)
            If Not objData.RoofConstructionExtension2 = "Another Dwelling Above" And Not objData.RoofConstructionExtension2 = "Same Dwelling Above" Then
                If objData.RoofConstructionExtension2 = "Pitched (Slates or Tiles)" Then DrawStringC2("Access to Loft", BooleanToYesNo(objData.RoofAccessExtension2), Nothing)
                DrawStringC2("Insulation Type", objData.RoofInsulationTypeExtension2, Nothing)
                If Not objData.RoofInsulationTypeExtension2 = "None" And Not objData.RoofInsulationTypeExtension2 = DistributionLossSource_Unknown Then
                    If objData.RoofUValueKnownExtension2 Then
                        DrawStringC2("U-Vaue", objData.RoofUValueExtension2, Nothing)
                    Else
                        DrawStringC2("Insulation Thickness", objData.RoofInsulationThicknessExtension2, Nothing)
                        DrawStringC2("Additional Insulation", BooleanToYesNo(objData.RoofInsulationExtraExtension2), Nothing)
                    End If
                End If
            End If
        End If
        If Not objData.AgeBandExtension3 = s_NA Then
            DrawLine()
            DrawStringY("Extension (3)", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Construction Type", objData.RoofConstructionExtension3, Nothing)
            If Not objData.RoofConstructionExtension3 = "Another Dwelling Above" And Not objData.RoofConstructionExtension3 = "Same Dwelling Above" Then
                If objData.RoofConstructionExtension3 = "Pitched (Slates or Tiles)" Then DrawStringC2("Access to Loft", BooleanToYesNo(objData.RoofAccessExtension3), Nothing)
                DrawStringC2("Insulation Type", objData.RoofInsulationTypeExtension3, Nothing)
                If Not objData.RoofInsulationTypeExtension3 = "None" And Not objData.RoofInsulationTypeExtension3 = DistributionLossSource_Unknown Then
                    If objData.RoofUValueKnownExtension3 Then
                        DrawStringC2("U-Vaue", objData.RoofUValueExtension3, Nothing)
                    Else
                        DrawStringC2("Insulation Thickness", objData.RoofInsulationThicknessExtension3, Nothing)
                        DrawStringC2("Additional Insulation", BooleanToYesNo(objData.RoofInsulationExtraExtension3), Nothing)
                    End If
                End If
            End If
        End If
        If Not objData.AgeBandExtension4 = s_NA Then
            DrawLine()
            DrawStringY("Extension (4)", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Construction Type", objData.RoofConstructionExtension4, Nothing)
            If Not objData.RoofConstructionExtension4 = "Another Dwelling Above" And Not objData.RoofConstructionExtension4 = "Same Dwelling Above" Then
                If objData.RoofConstructionExtension4 = "Pitched (Slates or Tiles)" Then DrawStringC2("Access to Loft", BooleanToYesNo(objData.RoofAccessExtension4), Nothing)
                DrawStringC2("Insulation Type", objData.RoofInsulationTypeExtension4, Nothing)
                If Not objData.RoofInsulationTypeExtension4 = "None" And Not objData.RoofInsulationTypeExtension4 = DistributionLossSource_Unknown Then
                    If objData.RoofUValueKnownExtension4 Then
                        DrawStringC2("U-Vaue", objData.RoofUValueExtension4, Nothing)
                    Else
                        DrawStringC2("Insulation Thickness", objData.RoofInsulationThicknessExtension4, Nothing)
                        DrawStringC2("Additional Insulation", BooleanToYesNo(objData.RoofInsulationExtraExtension4), Nothing)
                    End If
                End If
            End If
        End If

        '..SECTION 11. Roof Rooms......................................
        NewLine()
        ' The heading is drawn if any of the five roof age bands is set. The blocks below test
        ' each band again, so the heading and its content use the same conditions.
        If Not objData.AgeBandRoof = s_NA _
        Or Not objData.AgeBandRoofExtension = s_NA _
        Or Not objData.AgeBandRoofExtension2 = s_NA _
        Or Not objData.AgeBandRoofExtension3 = s_NA _
        Or Not objData.AgeBandRoofExtension4 = s_NA _
        Then DrawSectionHeading("11. Roof Rooms")

        If Not objData.AgeBandRoof = s_NA Then
            DrawStringY("Main Property", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Insulation Type", objData.RoomsInRoofInsulationTypeMain, Nothing)
            ' When the roof room details are known, a table is drawn with ceiling, sloping roof,
            ' stud wall and gable wall elements. The first row of each element is always drawn.
            ' The second appears only when its area is above zero, so RoomsInRoofSlopeArea2Main =
            ' 0 hides "Sloping Roof (2)".
            If objData.RoomsInRoofKnownMain Then
                DrawStringC2("Roof Room Connected", BooleanToYesNo(objData.RoomsInRoofConnectedMain), Nothing)
                DrawLine()
                ' The element table header has three cells, in columns 1, 2 and 4, ending with
                ' DrawStringY in column 4.
                DrawString("Element Name", aCol(1), XFontStyle.Underline, 8, False)
                DrawString("Area (m²)", aCol(2), CType(-1, XFontStyle), 8, False)
                DrawStringY("U-value", aCol(4), CType(-1, XFontStyle), 8, False)
                DrawString("Flat Ceiling (1)", aCol(1), XFontStyle.Regular, 8, False)
                DrawString(objData.RoomsInRoofCeilingArea1Main, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.RoomsInRoofCeilingUValue1Main, aCol(4), CType(-1, XFontStyle), 8, False)
                If objData.RoomsInRoofCeilingArea2Main > 0 Then
                    DrawString("Flat Ceiling (2)", aCol(1), CType(-1, XFontStyle), 8, False)
                    DrawString(objData.RoomsInRoofCeilingArea2Main, aCol(2), CType(-1, XFontStyle), 8, False)
                    DrawStringY(objData.RoomsInRoofCeilingUValue2Main, aCol(4), CType(-1, XFontStyle), 8, False)
                End If
                DrawString("Sloping Roof (1)", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.RoomsInRoofSlopeArea1Main, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.RoomsInRoofSlopeUValue1Main, aCol(4), CType(-1, XFontStyle), 8, False)
                If objData.RoomsInRoofSlopeArea2Main > 0 Then
                    DrawString("Sloping Roof (2)", aCol(1), CType(-1, XFontStyle), 8, False)
                    DrawString(objData.RoomsInRoofSlopeArea2Main, aCol(2), CType(-1, XFontStyle), 8, False)
                    DrawStringY(objData.RoomsInRoofSlopeUValue2Main, aCol(4), CType(-1, XFontStyle), 8, False)
                End If
                DrawString("Stud Wall (1)", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.RoomsInRoofStudArea1Main, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.RoomsInRoofStudUValue1Main, aCol(4), CType(-1, XFontStyle), 8, False)
                If objData.RoomsInRoofStudArea2Main > 0 Then
                    DrawString("Stud Wall (2)", aCol(1), CType(-1, XFontStyle), 8, False)
                    DrawString(objData.RoomsInRoofStudArea2Main, aCol(2), CType(-1, XFontStyle), 8, False)
                    DrawStringY(objData.RoomsInRoofStudUValue2Main, aCol(4), CType(-1, XFontStyle), 8, False)
                End If
                DrawString("Gable Wall (1)", aCol(1), CType(-1, XFontStyle), 8, False)
                DrawString(objData.RoomsInRoofGableArea1Main, aCol(2), CType(-1, XFontStyle), 8, False)
                DrawStringY(objData.RoomsInRoofGableUValue1Main, aCol(4), CType(-1, XFontStyle), 8, False)
                If objData.RoomsInRoofGableArea2Main > 0 Then
                    DrawString("Gable Wall (2)", aCol(1), CType(-1, XFontStyle), 8, False)
                    DrawString(objData.RoomsInRoofGableArea2Main, aCol(2), CType(-1, XFontStyle), 8, False)
                    DrawStringY(objData.RoomsInRoofGableUValue2Main, aCol(4), CType(-1, XFontStyle), 8, False)
                End If
            Else
                ' Without known details, the thicknesses and the connected flag appear only when
                ' the insulation type is neither "None" nor the unknown constant. In the known
                ' branch above, the connected row is always printed.
                If Not objData.RoomsInRoofInsulationTypeMain = "None" And Not objData.RoomsInRoofInsulationTypeMain = DistributionLossSource_Unknown Then
                    DrawStringC2("Ceiling Insulation Thickness", objData.RoomsInRoofInsulationThicknessMain, Nothing)
                    ' The wall and sloping-part thickness is added only when the insulation type
                    ' is "All Elements".
                    If objData.RoomsInRoofInsulationTypeMain = "All Elements" Then DrawStringC2("Walls and Sloping Part Insulation Thickness", objData.RoomsInRoofWallInsulationThicknessMain, Nothing)
                    DrawStringC2("Roof Room Connected", BooleanToYesNo(objData.RoomsInRoofConnectedMain), Nothing)
                End If
            End If
        End If
        ' Extension roof rooms print only the insulation type and thicknesses. They have no
        ' element table and no connected row, unlike the main property.
        If Not objData.AgeBandRoofExtension = s_NA Then
            DrawLine()
            DrawStringY("Extension (1)", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Insulation Type", objData.RoomsInRoofInsulationTypeExtension, Nothing)
            If Not objData.RoomsInRoofInsulationTypeExtension = "None" And Not objData.RoomsInRoofInsulationTypeExtension = DistributionLossSource_Unknown Then
                DrawStringC2("Ceiling Insulation Thickness", objData.RoomsInRoofInsulationThicknessExtension, Nothing)
                If objData.RoomsInRoofInsulationTypeExtension = "All Elements" Then DrawStringC2("Walls and Sloping Part Insulation Thickness", objData.RoomsInRoofWallInsulationThicknessExtension, Nothing)
            End If
        End If
        If Not objData.AgeBandRoofExtension2 = s_NA Then
            DrawLine()
            DrawStringY("Extension (2)", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Insulation Type", objData.RoomsInRoofInsulationTypeExtension2, Nothing)
            If Not objData.RoomsInRoofInsulationTypeExtension2 = "None" And Not objData.RoomsInRoofInsulationTypeExtension2 = DistributionLossSource_Unknown Then
                DrawStringC2("Ceiling Insulation Thickness", objData.RoomsInRoofInsulationThicknessExtension2, Nothing)
                If objData.RoomsInRoofInsulationTypeExtension2 = "All Elements" Then DrawStringC2("Walls and Sloping Part Insulation Thickness", objData.RoomsInRoofWallInsulationThicknessExtension2, Nothing)
            End If
        End If
        If Not objData.AgeBandRoofExtension3 = s_NA Then
            DrawLine()
            DrawStringY("Extension (3)", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Insulation Type", objData.RoomsInRoofInsulationTypeExtension3, Nothing)
            If Not objData.RoomsInRoofInsulationTypeExtension3 = "None" And Not objData.RoomsInRoofInsulationTypeExtension3 = DistributionLossSource_Unknown Then
                DrawStringC2("Ceiling Insulation Thickness", objData.RoomsInRoofInsulationThicknessExtension3, Nothing)
                If objData.RoomsInRoofInsulationTypeExtension3 = "All Elements" Then DrawStringC2("Walls and Sloping Part Insulation Thickness", objData.RoomsInRoofWallInsulationThicknessExtension3, Nothing)
            End If
        End If
        If Not objData.AgeBandRoofExtension4 = s_NA Then
            DrawLine()
            DrawStringY("Extension (4)", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Insulation Type", objData.RoomsInRoofInsulationTypeExtension4, Nothing)
            If Not objData.RoomsInRoofInsulationTypeExtension4 = "None" And Not objData.RoomsInRoofInsulationTypeExtension4 = DistributionLossSource_Unknown Then
                DrawStringC2("Ceiling Insulation Thickness", objData.RoomsInRoofInsulationThicknessExtension4, Nothing)
                If objData.RoomsInRoofInsulationTypeExtension4 = "All Elements" Then DrawStringC2("Walls and Sloping Part Insulation Thickness", objData.RoomsInRoofWallInsulationThicknessExtension4, Nothing)
            End If
        End If

        '..SECTION 12. Non-Separated Conservatory......................................
        NewLine()
        ' A non-separated conservatory section appears only for the exact type "Not Separated".
        ' Its own trailing NewLine keeps the gap before section 13 the same in both cases.
        If objData.ConservatoryType = "Not Separated" Then
            DrawSectionHeading("12. Non-Separated Conservatory")
            DrawStringC2("Area (m²)", objData.ConservatoryArea, Nothing)
            DrawStringC2("Perimeter (m)", objData.ConservatoryPerimeter, Nothing)
            DrawStringC2("Height (number of half storeys of main dwelling)", objData.ConservatoryHeight, Nothing)
            DrawStringC2("Double Glazed", BooleanToYesNo(objData.ConservatoryDoubleGlazed), Nothing)
            NewLine()
        End If

        '..SECTION 13 Main Heating System(s)......................................
        DrawSectionHeading("13. Main Heating System (1)")
        ' The heading and the heating source of system 1 are always printed. Everything else in
        ' the block is skipped when the source is "None".
        DrawStringC2("Heating Source", objData.PrimaryHeatingType1, Nothing)
        If Not objData.PrimaryHeatingType1 = "None" Then
            DrawStringC2("Heating Fuel", objData.PrimaryHeatingType2, Nothing)
            DrawStringC2("Efficiency Source", objData.BoilerSelect, Nothing)

            DrawLine()
            ' IsBoilerEfficiencySourceDatabase decides the sub-block. A database source lists
            ' brand, model and qualifier. Any other source lists the type and description under
            ' BOILER_SOURCE_LIST.
            If IsBoilerEfficiencySourceDatabase(objData.BoilerSelect) Then
                ' The revision number and date come from GetCurrentProductDatabaseVersion and
                ' GetCurrentProductDatabaseDate when the report is drawn, not from data stored
                ' with the assessment.
                DrawStringY("Product Database - V4 (Revision No " & GetCurrentProductDatabaseVersion() & ", Revised on " & GetCurrentProductDatabaseDate() & ")", aCol(1), XFontStyle.Bold, 8, False)
                DrawStringC2("Brand Name", objData.BoilerManufacturer, Nothing)
                DrawStringC2("Model Name", objData.BoilerModel, Nothing)
                DrawStringC2("Model Qualifier", objData.BoilerVersion, Nothing)
            Else
                DrawStringY(BOILER_SOURCE_LIST, aCol(1), XFontStyle.Bold, 8, False)
                DrawStringC2("Heating Type", objData.PrimaryHeatingType3, Nothing)
                DrawStringC2("Heating Description", objData.PrimaryHeatingType4, Nothing)
            End If
            ' The efficiency is printed after either sub-block, so it appears for database and
            ' non-database sources alike.
            DrawStringC2("Heating Efficiency (%)", objData.BoilerEfficiency, Nothing)

            DrawLine()
            DrawStringY("Main Heating System Controls", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Control Type", objData.PrimaryHeatingControlType, Nothing)

            DrawLine()
            DrawStringY(TB_SOURCE_OTHER, aCol(1), XFontStyle.Bold, 8, False)
            ' The flue type and fan-assisted rows appear together, only when the flue type is not
            ' s_NA.
            If Not objData.FlueType = s_NA Then
                DrawStringC2("Flue Type", objData.FlueType, Nothing)
                DrawStringC2("Fan Assisted Flue", BooleanToYesNo(objData.FanAssistedPresent), Nothing)
            End If
            If Not objData.PrimaryHeatingEmitterType = s_NA Then
                DrawStringC2("Heat Emitter Type", objData.PrimaryHeatingEmitterType, Nothing)
            End If
            ' The meter, mains gas and open fireplace rows are inside the system 1 "None" check.
            ' When the main system is "None", none of these three rows is printed anywhere in the
            ' report.
            DrawStringC2("Electricity Meter Type", objData.MeterType, Nothing)
            DrawStringC2("Mains Gas Available", BooleanToYesNo(objData.MainsGasAvailable), Nothing)
            DrawStringC2("Number of Open Fireplaces", objData.NoOfOpenChimneys, Nothing)

            ' The flue gas heat recovery rows are nested three levels deep. The unit details need
            ' FGHRSPresent1, the store row needs the close-coupled flag, and the PV rows need
            ' FGHRSPVPresent1 as well.
            If objData.FGHRSPresent1 Then
                DrawLine()
                DrawStringY("Flue Gas Heat Recovery System", aCol(1), XFontStyle.Bold, 8, False)
                DrawStringC2("Brand Name", objData.FGHRSManufacturer1, Nothing)
                DrawStringC2("Model Name", objData.FGHRSModel1, Nothing)
                DrawStringC2("Model Qualifier", objData.FGHRSVersion1, Nothing)
                If objData.FGHRSCloseCoupledStore1 Then
                    DrawStringC2("Close-Coupled External Store Present", objData.FGHRSCloseCoupledStore1, Nothing)
                    If objData.FGHRSPVPresent1 Then
                        DrawStringY("PV Unit", aCol(1), XFontStyle.Underline, 8, False)
                        DrawStringC2("PV Unit Power (kWp)", objData.FGHRSPVPower1, Nothing)
                        DrawStringC2("Angle", objData.FGHRSPVAngle1, Nothing)
                        DrawStringC2("Orientation", objData.FGHRSPVOrientation1, Nothing)
                        DrawStringC2("Shading", objData.FGHRSPVShading1, Nothing)
                    End If
                End If
            End If
        End If

        '..SECTION 13 Main Heating System(s)......................................
        NewLine()
        ' The second main system is drawn only when its source is not "None". Its heading repeats
        ' the number 13, and its trailing NewLine sits inside this If.
        If Not objData.PrimaryHeatingType1_2 = "None" Then
            DrawSectionHeading("13. Main Heating System (2)")
            DrawStringC2("Heating Source", objData.PrimaryHeatingType1_2, Nothing)
            DrawStringC2("Heating Fuel", objData.PrimaryHeatingType2_2, Nothing)
            DrawStringC2("Efficiency Source", objData.BoilerSelect_2, Nothing)

            DrawLine()
            If IsBoilerEfficiencySourceDatabase(objData.BoilerSelect_2) Then
                DrawStringY("Product Database - V4 (Revision No " & GetCurrentProductDatabaseVersion() & ", Revised on " & GetCurrentProductDatabaseDate() & ")", aCol(1), XFontStyle.Bold, 8, False)
                DrawStringC2("Brand Name", objData.BoilerManufacturer_2, Nothing)
                DrawStringC2("Model Name", objData.BoilerModel_2, Nothing)
                DrawStringC2("Model Qualifier", objData.BoilerVersion_2, Nothing)
            Else
                DrawStringY(BOILER_SOURCE_LIST, aCol(1), XFontStyle.Bold, 8, False)
                DrawStringC2("Heating Type", objData.PrimaryHeatingType3_2, Nothing)
                DrawStringC2("Heating Description", objData.PrimaryHeatingType4_2, Nothing)
            End If
            DrawStringC2("Heating Efficiency (%)", objData.BoilerEfficiency_2, Nothing)
            ' The DHW-only flag is always printed for system 2. The fraction of floor area it
            ' serves follows only when that flag is False.
            DrawStringC2("2nd System Supplies DHW Only", BooleanToYesNo(objData.BoilerDHWOnly_2), Nothing)
            If Not objData.BoilerDHWOnly_2 Then DrawStringC2("Fraction of Heated Floor Area Served by 2nd System", objData.BoilerFraction_2, Nothing)

            DrawLine()
            DrawStringY("Main Heating System Controls", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Control Type", objData.PrimaryHeatingControlType_2, Nothing)

            DrawLine()
            DrawStringY(TB_SOURCE_OTHER, aCol(1), XFontStyle.Bold, 8, False)
            If Not objData.FlueType_2 = s_NA Then
                DrawStringC2("Flue Type", objData.FlueType_2, Nothing)
                DrawStringC2("Fan Assisted Flue", BooleanToYesNo(objData.FanAssistedPresent_2), Nothing)
            End If
            If Not objData.PrimaryHeatingEmitterType_2 = s_NA Then
                DrawStringC2("Heat Emitter Type", objData.PrimaryHeatingEmitterType_2, Nothing)
            End If

            ' System 2 heat recovery follows the same three-level nesting as system 1, reading the
            ' fields that end in 2.
            If objData.FGHRSPresent2 Then
                DrawLine()
                DrawStringY("Flue Gas Heat Recovery System", aCol(1), XFontStyle.Bold, 8, False)
                DrawStringC2("Brand Name", objData.FGHRSManufacturer2, Nothing)
                DrawStringC2("Model Name", objData.FGHRSModel2, Nothing)
                DrawStringC2("Model Qualifier", objData.FGHRSVersion2, Nothing)
                If objData.FGHRSCloseCoupledStore2 Then
                    DrawStringC2("Close-Coupled External Store Present", objData.FGHRSCloseCoupledStore2, Nothing)
                    If objData.FGHRSPVPresent2 Then
                        DrawStringY("PV Unit", aCol(1), XFontStyle.Underline, 8, False)
                        DrawStringC2("PV Unit Power (kWp)", objData.FGHRSPVPower2, Nothing)
                        DrawStringC2("Angle", objData.FGHRSPVAngle2, Nothing)
                        DrawStringC2("Orientation", objData.FGHRSPVOrientation2, Nothing)
                        DrawStringC2("Shading", objData.FGHRSPVShading2, Nothing)
                    End If
                End If
            End If
            NewLine()
        End If

        '..SECTION 14 Community Heating......................................
        If Not IsMH_Individual(objData.PrimaryHeatingType1) Then
            DrawSectionHeading("14. Community Heating System")
            ' The CHP sub-block needs the exact source text "Community scheme - CHP", ignoring
            ' case. It ends with a DrawLine before the part shared by all schemes.
            If objData.PrimaryHeatingType1 = "Community scheme - CHP" Then
                DrawStringY("Community Schemes - CHP", aCol(1), XFontStyle.Bold, 8, False)
                DrawStringC2("CHP Fuel", objData.CHPFuel, Nothing)
                DrawStringC2("Heat Efficiency of CHP Unit", objData.CHPHeatEfficiency, Nothing)
                DrawStringC2("Electrical Efficiency of CHP Unit", objData.CHPElectricalEfficiency, Nothing)
                DrawStringC2("Fraction of Heat from CHP Unit", objData.CHPfraction, Nothing)
                DrawLine()
            End If
            ' The distribution system row is printed for every community scheme, CHP or not.
            DrawStringY("Community Schemes - All", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Heat Distribution System", objData.MainsDistributionType, Nothing)
            NewLine()
        End If

        '..SECTION 15 Secondary Heating......................................
        DrawSectionHeading("15. Secondary Heating System")
        DrawStringC2("Heating Fuel", objData.SecondaryHeatingType1, Nothing)
        ' The secondary heating type is shown only when the fuel is not "None".
        If Not objData.SecondaryHeatingType1 = "None" Then DrawStringC2("Heating Type", objData.SecondaryHeatingType2, Nothing)
        NewLine()

        '..SECTION 16 Water Heating......................................
        DrawSectionHeading("16. Water Heating System")
        DrawStringY("Water Heating System", aCol(1), XFontStyle.Bold, 8, False)
        DrawStringC2("Heating Type", objData.WaterHeatingType, Nothing)
        ' There are three cases for water heating. A community hot-water-only system lists its
        ' scheme details, any other value except "None" lists fuel and cylinder, and "None" lists
        ' just the type.
        If IsWH_CommunityHotWaterOnly(objData.WaterHeatingType) Then
            DrawLine()
            DrawStringY("Community Scheme - Hot Water Only", aCol(1), XFontStyle.Bold, 8, False)
            DrawStringC2("Heating Source", objData.DHWOnlySource, Nothing)
            DrawStringC2("Heating Fuel", objData.DHWOnlyFuel, Nothing)
            DrawStringC2("Efficiency (%)", objData.DHWOnlyHeatEfficiency, Nothing)
            DrawStringC2("Fraction of Heat", objData.DHWOnlyFraction, Nothing)
            ' The CHP electrical efficiency row appears only when the hot-water-only source equals
            ' HeatSource_CHP.
            If objData.DHWOnlySource = HeatSource_CHP Then DrawStringC2("CHP Electrical Efficiency (%)", objData.DHWOnlyElectricalEfficiency, Nothing)
            DrawStringC2("Charging Method", objData.DHWOnlyCharging, Nothing)
            DrawStringC2("Heat Distribution System", objData.DHWOnlyMainsDistributionType, Nothing)

        ElseIf Not objData.WaterHeatingType = "None" Then
            ' The off-peak question appears only for the single and dual electric immersion types.
            If objData.WaterHeatingType = "Electric Single Immersion" Or objData.WaterHeatingType = "Electric Dual Immersion" Then DrawStringC2("Electric Immersion Off-Peak", BooleanToYesNo(objData.ElectricImmersionOffPeak), Nothing)
            DrawStringC2("Fuel Type", objData.WaterHeatingFuel, Nothing)
            DrawLine()
            ' The cylinder block is drawn when CylinderSize is not s_NA. A size of "No Access"
            ' prints only the volume and skips the insulation and thermostat rows.
            If Not objData.CylinderSize = s_NA Then
                DrawStringY("Hot Water Cylinder", aCol(1), XFontStyle.Bold, 8, False)
                DrawStringC2("Volume", objData.CylinderSize, Nothing)
                If Not objData.CylinderSize = "No Access" Then
                    DrawStringC2("Insulation Type", objData.CylinderInsulationType, Nothing)
                    DrawStringC2("Insulation Thickness", objData.CylinderInsulationThickness, Nothing)
                    DrawStringC2("Thermostat", BooleanToYesNo(objData.CylinderStatPresent), Nothing)
                End If
            End If
        End If
        ' The shower and bath counts are printed for every water heating type, including "None".
        DrawLine()
        DrawStringY("Showers and Baths", aCol(1), XFontStyle.Bold, 8, False)
        DrawStringC2("Number of Rooms with Bath and/or Shower", objData.WWHRSRooms, Nothing)
        DrawStringC2("Number of Rooms with Mixer Shower and No Bath", objData.WWHRSRooms2, Nothing)
        DrawStringC2("Number of Rooms with Mixer Shower and Bath", objData.WWHRSRooms3, Nothing)
        ' The recovery system block appears only when the first system is present. The second
        ' system is nested inside it, so a second system alone is never printed.
        If objData.WWHRSPresent1 Then
            DrawLine()
            DrawStringY("Waste Water Heat Recovery Systems", aCol(1), XFontStyle.Bold, 8, False)
            If objData.WWHRSPresent1 Then
                DrawStringC2("Brand Name", objData.WWHRSManufacturer1, Nothing)
                DrawStringC2("Model Name", objData.WWHRSModel1, Nothing)
                DrawStringC2("Model Qualifier", objData.WWHRSVersion1, Nothing)
                DrawStringC2("Mixer Showers with WWHRS in Rooms with Bath", objData.WWHRSShowersBath1, Nothing)
                DrawStringC2("Mixer Showers with WWHRS in Rooms without Bath", objData.WWHRSShowersNoBath1, Nothing)
                If objData.WWHRSPresent2 Then
                    DrawLine()
                    DrawStringC2("Brand Name", objData.WWHRSManufacturer2, Nothing)
                    DrawStringC2("Model Name", objData.WWHRSModel2, Nothing)
                    DrawStringC2("Model Qualifier", objData.WWHRSVersion2, Nothing)
                    DrawStringC2("Mixer Showers with WWHRS in Rooms with Bath", objData.WWHRSShowersBath2, Nothing)
                    DrawStringC2("Mixer Showers with WWHRS in Rooms without Bath", objData.WWHRSShowersNoBath2, Nothing)
                End If
            End If
        End If

        '..SECTION 18 Energy Saving and Generation......................................
        NewLine()
        ' Section numbers are literal text in each heading and are not computed, so adding or
        ' reordering a section means editing those strings by hand.
        DrawSectionHeading("18. Energy Saving and Generation")

        DrawStringY("Solar Water Heating", aCol(1), XFontStyle.Bold, 8, False)
        DrawStringC2("Solar Water Heating Panel", BooleanToYesNo(objData.SolarHeatingPresent), Nothing)
        ' The collector details depend only on SolarHeatingKnown. The "Solar Water Heating Panel"
        ' row above is printed in every case, whatever the known flag is.
        If objData.SolarHeatingKnown Then
            DrawStringC2("Collector Data Source", objData.SolarHeatingCollectorSource, Nothing)
            DrawStringC2("Collector Angle", objData.SolarHeatingCollectorAngle, Nothing)
            DrawStringC2("Collector Orientation", objData.SolarHeatingCollectorOrientation, Nothing)
            DrawStringC2("Shading", objData.SolarHeatingShading, Nothing)
            DrawStringC2("Collector Type", objData.SolarHeatingCollectorType, Nothing)
            DrawStringC2("Aperture Area of Panel (m²)", objData.SolarHeatingArea, Nothing)
            DrawStringC2("Zero-Loss Collector Efficiency", objData.SolarHeatingZLCEfficiency, Nothing)
            DrawStringC2("Heat Loss Coefficient", objData.SolarHeatingAreaCollectorHeatLoss, Nothing)
            ' The storage rows need SolarHeatingStorageKnown as well as SolarHeatingKnown. The
            ' pump type is still printed whenever the collector details are.
            If objData.SolarHeatingStorageKnown Then
                DrawLine()
                DrawStringY("Solar Storage Details", aCol(1), XFontStyle.Bold, 8, False)
                DrawStringC2("Solar Store is Combined", objData.SolarHeatingStorageCombined, Nothing)
                DrawStringC2("Dedicated Solar Volume (litres)", objData.SolarHeatingStorageVolume, Nothing)
            End If
            DrawStringC2("Solar Pump Type", objData.SolarHeatingPumpType, Nothing)
        End If

        '.. Photovoltaic Unit ......................................
        DrawLine()
        DrawStringY("Photovoltaic Unit", aCol(1), XFontStyle.Bold, 8, False)
        DrawStringC2("PV Unit Present", BooleanToYesNo(objData.PVPresent), Nothing)
        ' The PV details need PVPresent. Within that, PVKnown picks between the measured power,
        ' angle, orientation and shading rows and a single percentage-of-roof row.
        If objData.PVPresent Then
            If objData.PVKnown Then
                DrawStringC2("PV Unit Power (kWp)", objData.PVPower, Nothing)
                DrawStringC2("Angle", objData.PVAngle, Nothing)
                DrawStringC2("Orientation", objData.PVOrientation, Nothing)
                DrawStringC2("Shading", objData.PVShading, Nothing)
            Else
                DrawStringC2("Percentage of External Roof Area with PVs", objData.PVPercentage, Nothing)
            End If
        End If

        '.. Wind Turbines ......................................
        DrawLine()
        DrawStringY("Wind Turbines", aCol(1), XFontStyle.Bold, 8, False)
        DrawStringC2("Wind Turbine Present", BooleanToYesNo(objData.WTPresent), Nothing)
        ' The turbine count, rotor diameter and hub height depend only on WTKnown. WTPresent
        ' controls just the yes/no row above.
        If objData.WTKnown Then
            DrawStringC2("Number of Wind Turbines", objData.WTNoOfTurbines, Nothing)
            DrawStringC2("Rotor Diameter (m)", objData.WTRotorDiameter, Nothing)
            DrawStringC2("Height of Turbine Hub above Ridge of Roof (m)", objData.WTTurbineHeight, Nothing)
        End If


    End Sub

End Class
