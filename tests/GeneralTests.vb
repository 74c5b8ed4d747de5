Imports Xunit

''' <summary>
''' The scheme and assessor details and the general helpers of SAP2009General.
''' </summary>
Public Class GeneralTests

    ''' <summary>
    ''' xUnit builds a new instance of the test class for each test, so every test gets its own
    ''' SAP2009General.
    ''' </summary>
    Private ReadOnly objGeneral As New SAP2009General

    <Fact>
    Public Sub SchemeDetailsFollowTheCertificatePrefix()
        ' The scheme is chosen by the first four letters of the certificate number.
        Assert.Equal("Quidos", objGeneral.GetSchemeDetails("QUID200001").SchemeName)
        Assert.Equal("RICS", objGeneral.GetSchemeDetails("RICS000001").SchemeName)
        Assert.Equal("Stroma", objGeneral.GetSchemeDetails("STRO000123").SchemeName)
    End Sub

    <Fact>
    Public Sub SchemeDetailsRefuseAnUnknownOrLowerCasePrefix()
        ' Assert.Throws(Of Exception) needs exactly System.Exception, not a subclass, for both an
        ' unknown prefix and a lower-case one.
        Assert.Throws(Of Exception)(Function() objGeneral.GetSchemeDetails("ABCD000001"))
        Assert.Throws(Of Exception)(Function() objGeneral.GetSchemeDetails("quid000001"))
    End Sub

    <Fact>
    Public Sub UserDetailsGiveTheAssessorAndEmployerAddress()
        Dim objUD As SAP2009General.UserDetails = objGeneral.GetUserDetails()
        Assert.Equal("RICS000001", objUD.CertificateNumber)
        ' The empty third address line is left out of the employer address.
        Assert.Equal("27 High Street" & vbLf & "Central District, Fallowham, ND14 3YY", objUD.EmployerAddress)
        Assert.Equal("RICS", objGeneral.GetSchemeDetails(objUD.CertificateNumber).SchemeName)
    End Sub

    <Fact>
    Public Sub PropertyReferenceKeepsDigitsCapitalsAndThePostcode()
        ' "12 High St" keeps the digits 1 and 2 and the capitals H and S, giving "12HS"; the
        ' postcode loses its space to give "AB12CD", and a hyphen joins the two.
        Assert.Equal("12HS-AB12CD", objGeneral.CreateUPRNfromAddress("12 High St", "AB1 2CD"))
        ' An empty address gives an empty reference even when a postcode is given.
        Assert.Equal("", objGeneral.CreateUPRNfromAddress("", "AB1 2CD"))
    End Sub

    <Fact>
    Public Sub NullConversionsGiveTheDefault()
        Assert.Equal(7, objGeneral.NullToInt(Nothing, 7))
        Assert.Equal(2.5, objGeneral.NullToDouble(Nothing, 2.5))
        Assert.Equal(42L, objGeneral.NullToLong("42"))
        Assert.Equal("x", objGeneral.NullToZLS(DBNull.Value, "x"))
        Assert.False(objGeneral.NullToBoolean(DBNull.Value))
    End Sub

    <Fact>
    Public Sub RoundingAndExtremesFollowTheirRules()
        ' Halves round away from zero, so 2.5 gives 3 and -2.5 gives -3.
        Assert.Equal(3.0, objGeneral.RoundUp(2.5))
        Assert.Equal(-3.0, objGeneral.RoundUp(-2.5))
        ' The fraction is measured up from the floor: -1.25 minus -2 gives 0.75.
        Assert.Equal(0.75, objGeneral.DecimalPart(-1.25))
        Assert.Equal(1.0, objGeneral.Minimum(4, 1, 3))
        Assert.Equal(4.0, objGeneral.Maximum(4, 1, 3))
        ' The zero is skipped, so the least of 5 and 3 is 3.
        Assert.Equal(3.0, objGeneral.MinimumExcludeZero(5, 0, 3))
        Assert.True(objGeneral.Between(5, 5, 6))
    End Sub

    <Fact>
    Public Sub ValidationRejectsBadDatesAndLongStrings()
        ' Dates are day/month/year, and 2012 is a leap year.
        Assert.True(objGeneral.IsValidDate("29/02/2012"))
        Assert.False(objGeneral.IsValidDate("29/02/2011"))
        ' Century years are leap years only when divisible by 400, so 2000 is one and 1900 is not.
        Assert.True(objGeneral.IsLeapYear(2000))
        Assert.False(objGeneral.IsLeapYear(1900))
        Assert.False(objGeneral.IsValidString("abcdef", 5))
    End Sub

End Class
