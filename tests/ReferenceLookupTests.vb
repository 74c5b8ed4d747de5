Imports System.Reflection
Imports Xunit

''' <summary>
''' On the loaded database: the monthly values, the SAP table look-ups by code and name,
''' the postcode look-up of country and region, and the window U-value.
''' </summary>
<Collection("Database")>
Public Class ReferenceLookupTests

    Private ReadOnly objCalc As New SAP2009Calculations

    ''' <summary>
    ''' The constructor is empty; taking the fixture is what makes xUnit share the "Database"
    ''' collection's fixture with this class.
    ''' </summary>
    Public Sub New(ByVal objDatabase As DatabaseFixture)
    End Sub

    <Fact>
    Public Sub StaticValuesHoldTheTwelveMonths()
        objCalc.LoadStaticValues()
        ' The monthly values sit in a private field, so they are read by reflection and then
        ' accessed late-bound through Object.
        Dim objMonthly As Object = GetType(SAP2009Calculations).GetField("objMonthlyValues", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objCalc)
        Dim aDays As Integer() = objMonthly.NoOfDays
        Assert.Equal(365, aDays.Sum())
        Assert.Equal(28, aDays(2))
        Dim aTemperature As Double() = objMonthly.ExternalTemperature
        Assert.True(aTemperature(7) > aTemperature(1))
    End Sub

    <Fact>
    Public Sub SapTableCodesAndNamesGoBothWays()
        ' The table look-ups run on a connection that the test opens first and closes at the end.
        objCalc.sqlOpenConnection()
        Dim lngCode As Long = objCalc.GetCodeFrom_SAPTable("Orientation", "South")
        Assert.NotEqual(0L, lngCode)
        Assert.Equal("South", objCalc.GetNameFrom_SAPTable("Orientation", lngCode))
        ' An unknown name gives code 0 rather than an error.
        Assert.Equal(0L, objCalc.GetCodeFrom_SAPTable("Orientation", "Upwards"))
        ' An unknown code gives Nothing rather than an empty name.
        Assert.Null(objCalc.GetNameFrom_SAPTable("Orientation", 999))
        objCalc.sqlCloseConnection()
    End Sub

    <Fact>
    Public Sub PostcodeFindsItsDistrictThenItsArea()
        Dim strFields As String = "Postcode, Region, Country, HeightAboveSeaLevel, WindSpeed, DateUpdated"
        objCalc.sqlOpenConnection()
        ' A district row (LS6) and its area row (LS) carry different regions, so the region
        ' returned shows which row matched.
        Assert.True(objCalc.sqlAppend("991 RdSAP2009-Product_Postcodes", strFields, "'LS6', 'North East England', 'England and Wales', 60, 4.5, NULL"))
        Assert.True(objCalc.sqlAppend("991 RdSAP2009-Product_Postcodes", strFields, "'LS', 'Midlands', 'England and Wales', 60, 4.5, NULL"))
        Assert.True(objCalc.sqlAppend("991 RdSAP2009-Product_Postcodes", strFields, "'EH', 'East Scotland', 'Scotland', 50, 5.1, NULL"))
        objCalc.sqlCloseConnection()
        Dim strCountry As String = Nothing
        Dim strRegion As String = Nothing

        ' "LS6 2AB" matches district LS6, so the region is North East England, not LS's Midlands.
        objCalc.FindCountryAndRegion("LS6 2AB", strCountry, strRegion)
        Assert.Equal("North East England", strRegion)
        ' EH12 has no district row, so the area row EH supplies both values.
        objCalc.FindCountryAndRegion("EH12 1JX", strCountry, strRegion)
        Assert.Equal("Scotland", strCountry)
        Assert.Equal("East Scotland", strRegion)
        ' With no match, both ByRef outputs are set to Nothing, replacing the values from the EH
        ' call.
        objCalc.FindCountryAndRegion("ZZ1 1ZZ", strCountry, strRegion)
        Assert.Null(strCountry)
        Assert.Null(strRegion)
    End Sub

    <Fact>
    Public Sub WindowUValueAddsTheFrameAndOpeningAdjustments()
        ' Code 3: double glazed, air filled, metal frame without thermal break: 3.7 + 0.3, and 0.3
        ' more as a rooflight.
        Assert.Equal(3.1, objCalc.GetWindowUValue("Window", 2), 9)
        Assert.Equal(4.0, objCalc.GetWindowUValue("Window", 3), 9)
        Assert.Equal(3.5, objCalc.GetWindowUValue("Half glazed door", 3), 9)
        Assert.Equal(4.3, objCalc.GetWindowUValue("Rooflight", 3), 9)
        ' An unknown glazing code yields 0 rather than an exception.
        Assert.Equal(0.0, objCalc.GetWindowUValue("Window", 99999))
    End Sub

End Class
