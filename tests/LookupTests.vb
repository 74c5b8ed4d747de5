Imports Xunit

''' <summary>
''' The SAP classification and fuel look-ups that need no database.
''' </summary>
Public Class LookupTests

    Private ReadOnly objCalc As New SAP2009Calculations

    <Fact>
    Public Sub FuelsAreClassedAndMappedForTheWorksheet()
        ' LPG counts as a gas fuel, but gas does not count as LPG.
        Assert.True(objCalc.IsMH_Fuel_Gas("LPG"))
        Assert.False(objCalc.IsMH_Fuel_LPG("Gas"))
        Assert.True(objCalc.IsMH_Fuel_ElectricOffPeak(SAP2009Calculations.Tariff_7, "Electricity"))
        Assert.False(objCalc.IsMH_Fuel_ElectricOffPeak(SAP2009Calculations.Tariff_24, "Electricity"))
        ' Electricity on the 7-hour tariff maps to the unspecified fuel, while wood pellets gain
        ' the main heating label.
        Assert.Equal(SAP2009Calculations.Fuel_Unspecified, objCalc.GetPrimaryFuelType(SAP2009Calculations.Tariff_7, "Electricity (7-hour tariff)"))
        Assert.Equal("Wood pellets (main heating)", objCalc.GetPrimaryFuelType(Nothing, "Wood pellets"))
    End Sub

    <Fact>
    Public Sub WaterHeatingFuelFollowsTheHeatSourceAndTariff()
        ' Water from the second main heating system takes the second fuel passed, Oil, not the
        ' first.
        Assert.Equal("Oil", objCalc.GetWaterFuelType(Nothing, "Gas", "Oil", "Coal", "From main heating system (second)", False))
        ' A dual immersion gets Fuel_7L on the 7-hour tariff with the flag set, and Fuel_10H on
        ' the 24-hour tariff without it.
        Assert.Equal(SAP2009Calculations.Fuel_7L, objCalc.GetWaterFuelType(SAP2009Calculations.Tariff_7, "Gas", Nothing, Nothing, "Electric dual immersion", True))
        Assert.Equal(SAP2009Calculations.Fuel_10H, objCalc.GetWaterFuelType(SAP2009Calculations.Tariff_24, "Gas", Nothing, Nothing, "Electric dual immersion", False))
        Assert.Equal(SAP2009Calculations.Fuel_7H, objCalc.GetWaterFuelType(SAP2009Calculations.Tariff_7, "Gas", Nothing, Nothing, "Electric instantaneous at point of use", True))
    End Sub

    <Fact>
    Public Sub InterpolationClampsButLinearInterpolationExtrapolates()
        ' 14 lies 0.4 of the way from 10 to 20, so 100 + 0.4 x 100 = 140, while 25, past the
        ' range, clamps to 200.
        Assert.Equal(140.0, objCalc.InterPolate(10, 20, 14, 100, 200), 9)
        Assert.Equal(200.0, objCalc.InterPolate(10, 20, 25, 100, 200))
        ' LinearInterpolate extends the line instead, so 15 gives 150; the reciprocal form
        ' averages 1/2 and 1/4 to 0.375, then inverts it.
        Assert.Equal(150.0, objCalc.LinearInterpolate(0, 10, 15, 0, 100), 9)
        Assert.Equal(1 / 0.375, objCalc.InterpolateReciprocal(0, 10, 5, 2, 4), 9)
    End Sub

End Class
