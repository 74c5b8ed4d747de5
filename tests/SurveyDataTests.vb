Imports System.Data.SqlClient
Imports System.Reflection
Imports Xunit

''' <summary>
''' A project and a SAP dwelling written to the host tables with the library's own Format*
''' output, and read back with ReadProjectData, ReadEnergyData, ReadEnergyData_Envelopes/_Openings
''' and ReadEnergyImprovementMeasures.
''' </summary>
<Collection("Database")>
Public Class SurveyDataTests

    ''' <summary>
    ''' SAP2009Calculations offers the same sql* methods as the SQL interface. xUnit builds a new
    ''' instance for each test, so each test gets its own object and connections.
    ''' </summary>
    Private ReadOnly objCalc As New SAP2009Calculations
    ''' <summary>
    ''' A single reader field is reused by every read and closed after each one.
    ''' </summary>
    Private dr As SqlDataReader = Nothing

    ''' <summary>
    ''' The fixture is unused in the body. Asking for it makes xUnit create it, writing the
    ''' connection settings, before both connections open.
    ''' </summary>
    Public Sub New(ByVal objDatabase As DatabaseFixture)
        objCalc.sqlOpenConnection()
        objCalc.sqlOpenConnection2()
    End Sub

    ''' <summary>Gives every plain field of a structure its own value, from intSeed on.</summary>
    Private Shared Function Filled(Of T As Structure)(ByVal objValue As T, ByVal intSeed As Integer) As T
        ' A ValueType variable holds the one boxed copy that SetValue changes.
        Dim objBoxed As ValueType = objValue
        ' intValue rises before each field is set, so seed 0 gives the first field 1, the second
        ' 2, and so on. Booleans alternate by parity. Fields of other types keep their incoming
        ' values.
        Dim intValue As Integer = intSeed
        For Each objField As FieldInfo In GetType(T).GetFields(BindingFlags.Public Or BindingFlags.Instance)
            intValue += 1
            Select Case objField.FieldType
                Case GetType(Double), GetType(Integer), GetType(Long)
                    ' SetValue needs the field's exact type, so the Integer is converted first;
                    ' for example 3 becomes 3.0 for a Double.
                    objField.SetValue(objBoxed, Convert.ChangeType(intValue, objField.FieldType))
                Case GetType(Boolean)
                    objField.SetValue(objBoxed, intValue Mod 2 = 0)
                Case GetType(String)
                    objField.SetValue(objBoxed, CStr(intValue))
            End Select
        Next
        ' Unboxes the changed copy. The caller's objValue, passed ByVal, is untouched.
        Return DirectCast(objBoxed, T)
    End Function

    ''' <summary>
    ''' Starts from InitEnergyData defaults, so any field the reader does not set keeps its default.
    ''' </summary>
    Private Function ReadEnergy(ByVal lngPropertyCode As Long) As SAP2009Calculations.SAP2009Data
        Dim objEnergy As SAP2009Calculations.SAP2009Data = objCalc.InitEnergyData()
        ' The assertion fails the test if no Energy row exists for the code.
        Assert.True(objCalc.sqlOpenDR(dr, "Energy", Nothing, "PropertyCode = " & lngPropertyCode, Nothing, 0, 2))
        objCalc.ReadEnergyData(dr, objEnergy)
        objCalc.sqlCloseDR(dr)
        ' ReadEnergyData does not fill PropertyCode, so it is set here to let the read-back match
        ' what was written.
        objEnergy.PropertyCode = lngPropertyCode
        Return objEnergy
    End Function

    <Fact>
    Public Sub ProjectComesBackAsWritten()
        Assert.True(objCalc.sqlAppend("Project", "PropertyCode, UPRN, Address1, Address2, Town, PostCode, SurveyDate",
                                      "901, '0000000901', '3 O''Neill Way', '', 'York', 'YO1 7HH', " & objCalc.sqlTime(#3/5/2011#)))
        Dim objProject As SAP2009Calculations.SAP2009Project = objCalc.InitProjectData()
        Assert.True(objCalc.sqlOpenDR(dr, "Project", Nothing, "PropertyCode = 901", Nothing, 0, 2))
        objCalc.ReadProjectData(dr, objProject)
        objCalc.sqlCloseDR(dr)
        Assert.Equal(901L, objProject.PropertyCode)
        Assert.Equal("3 O'Neill Way", objProject.Address1)
        ' County was not written, and reads back as an empty string.
        Assert.Equal("", objProject.County)
        ' CDate is used because the comparison goes through whatever type SurveyDate holds.
        Assert.Equal(#3/5/2011#, CDate(objProject.SurveyDate))
    End Sub

    ''' <summary>
    ''' A dwelling whose every field holds its own value, so a value written under another field's
    ''' name shows; ReadEnergyData stamps the current versions and leaves PropertyCode and ITBand.
    ''' </summary>
    Private Function FilledEnergy(ByVal intSeed As Integer, ByVal datSurvey As Date) As SAP2009Calculations.SAP2009Data
        ' The fresh copy keeps the version fields, which Filled would overwrite with numbers, so
        ' they can be put back.
        Dim objFresh As SAP2009Calculations.SAP2009Data = objCalc.InitEnergyData()
        Dim objEnergy As SAP2009Calculations.SAP2009Data = Filled(objFresh, intSeed)
        objEnergy.SAPversion = objFresh.SAPversion
        objEnergy.ProductDatabaseVersion = objFresh.ProductDatabaseVersion
        objEnergy.EDVersion = objFresh.EDVersion
        objEnergy.PropertyCode = 902
        ' ITBand is cleared because the reader does not fill it.
        objEnergy.ITBand = Nothing
        ' Filled does not give SurveyDate a real date, so one is set here.
        objEnergy.SurveyDate = datSurvey
        Return objEnergy
    End Function

    <Fact>
    Public Sub DwellingComesBackAsWrittenByInsertAndUpdate()
        Dim objEnergy As SAP2009Calculations.SAP2009Data = FilledEnergy(0, #3/5/2011#)
        Assert.True(objCalc.sqlAppend("Energy", objCalc.FormatEnergyFieldNames(), objCalc.FormatEnergyFieldValues(objEnergy)))
        ' Comparing the formatted value strings makes any field that the writer and reader map to
        ' different columns show as a changed value.
        Assert.Equal(objCalc.FormatEnergyFieldValues(objEnergy), objCalc.FormatEnergyFieldValues(ReadEnergy(902)))

        ' Seed 1000 and a new date make every updated value differ from the inserted one. A field
        ' the UPDATE skipped would still hold its seed-0 value.
        objEnergy = FilledEnergy(1000, #4/6/2011#)
        ' FormatEnergyFields supplies the SET list, so the update path is checked separately from
        ' the insert path.
        Assert.True(objCalc.sqlUpdate("Energy", objCalc.FormatEnergyFields(objEnergy), "PropertyCode = 902"))
        Assert.Equal(objCalc.FormatEnergyFields(objEnergy), objCalc.FormatEnergyFields(ReadEnergy(902)))
    End Sub

    <Fact>
    Public Sub ImprovementMeasuresComeBackAsWritten()
        ' There is no init call for improvements, so a bare structure is filled. PropertyCode is
        ' then overwritten so the row can be found.
        Dim objIM As SAP2009Calculations.SAP2009Improvements = Filled(New SAP2009Calculations.SAP2009Improvements, 0)
        objIM.PropertyCode = 903
        Assert.True(objCalc.sqlAppend("Improvements", objCalc.FormatImprovementFieldNames(), objCalc.FormatImprovementFieldValues(objIM)))
        Dim objRead As New SAP2009Calculations.SAP2009Improvements
        Assert.True(objCalc.sqlOpenDR(dr, "Improvements", Nothing, "PropertyCode = 903", Nothing, 0, 2))
        objCalc.ReadEnergyImprovementMeasures(dr, objRead)
        objCalc.sqlCloseDR(dr)
        ' Comparing through FormatImprovementFields checks every field the writer emits in one
        ' assertion.
        Assert.Equal(objCalc.FormatImprovementFields(objIM), objCalc.FormatImprovementFields(objRead))
    End Sub

    <Fact>
    Public Sub EnvelopesComeInReportOrderWithTheirOpenings()
        Dim strEnvelopeFields As String = "EnvelopeCode, PropertyCode, EnvelopeTypeCode, Name, Storey, UValue, KValue, Perimeter, Area, Height"
        Assert.True(objCalc.sqlAppend("991 RdSAP2009-P_Data-Envelopes", strEnvelopeFields, "9041, 904, 2, 'Roof', 1, 0.13, 9, 0, 40, 0"))
        Assert.True(objCalc.sqlAppend("991 RdSAP2009-P_Data-Envelopes", strEnvelopeFields, "9042, 904, 1, 'Walls', 0, 0.28, 60, 0, 75.5, 0"))
        ' A surface of no known type is left out.
        Assert.True(objCalc.sqlAppend("991 RdSAP2009-P_Data-Envelopes", strEnvelopeFields, "9044, 904, 0, 'Unknown', 0, 0, 0, 0, 0, 0"))
        ' The opening row has no PropertyCode and is tied to property 904 only through envelope
        ' 9042. Its OverhangRatio is stored as text.
        Assert.True(objCalc.sqlAppend("991 RdSAP2009-P_Data-Openings",
                                      "OpeningCode, EnvelopeCode, OpeningTypeCode, Name, OrientationCode, ConstructionCode, SourceCode, UValue, GValue, FrameFactorKnown, FrameFactor, Width, Height, Area, Description, OverhangWidthCode, OverhangRatio",
                                      "9043, 9042, 4, 'Front', 1, 0, 1, 1.6, 0.63, 1, 0.7, 2.4, 1.2, 2.88, 'PVC-U', 0, '0.5'"))
        Dim objEnergy As SAP2009Calculations.SAP2009Data = objCalc.InitEnergyData()
        objCalc.ReadEnergyData_Envelopes(904, objEnergy)
        ' Openings are found for 904 although their rows carry only an envelope code.
        objCalc.ReadEnergyData_Openings(904, objEnergy)

        Assert.Equal(2, objEnergy.Envelopes.Length)
        ' Walls come first though they were inserted after Roof, so the order comes from the
        ' reader, not from insertion.
        Assert.Equal(9042L, objEnergy.Envelopes(0).EnvelopeCode)
        Assert.Equal(SAP2009Calculations.sapEnvelopeType.sapEnvelopeType_ExternalWall, objEnergy.Envelopes(0).EnvelopeTypeCode)
        Assert.Equal(75.5, objEnergy.Envelopes(0).Area)
        Assert.Equal("Roof", objEnergy.Envelopes(1).Name)
        Assert.Single(objEnergy.Openings)
        Assert.Equal(9042L, objEnergy.Openings(0).EnvelopeCode)
        Assert.Equal(SAP2009Calculations.sapOpeningType.sapOpeningType_Window, objEnergy.Openings(0).OpeningTypeCode)
        ' The stored 1 reads back as True.
        Assert.True(objEnergy.Openings(0).FrameFactorKnown)
        Assert.Equal(0.63, objEnergy.Openings(0).GValue)
        Assert.Equal("0.5", objEnergy.Openings(0).OverhangRatio)
    End Sub

End Class
