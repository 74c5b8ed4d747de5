' Builds one comma-separated list of "Name = value" pairs from a reduced RdSAP 2009 result, in a
' fixed field order, ready to be embedded in other text.
Imports System.Math

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs


    'Format reduced calculated fields into a string
    Public Function FormatReducedEnergyCalculatedFields(ByVal Energy As SAP2009Calculations.RdSAP2009Data) As String
        Dim s As String = Nothing

        ' Str always writes a period as the decimal separator and puts a leading space before
        ' non-negative numbers, so Str(52.5) gives " 52.5".
        s &= "TERValue = " & Str(Energy.TERValue)
        ' Each later pair starts with ", ", so the result never ends with a separator.
        s &= ", TERRating = " & Str(Energy.TERRating)
        s &= ", DERValue = " & Str(Energy.DERValue)
        s &= ", DERRating = " & Str(Energy.DERrating)
        s &= ", EIValue = " & Str(Energy.EIValue)
        ' The rating is joined through the & operator's own conversion, not Str, so it gets no
        ' leading space.
        s &= ", EIRating = " & Energy.EIRating
        ' Band text goes through sqlText rather than Str.
        s &= ", EIBand = " & sqlText(Energy.EIBand)
        s &= ", SAPValue = " & Str(Energy.SAPValue)
        s &= ", SAPRating = " & Energy.SAPrating
        s &= ", SAPBand = " & sqlText(Energy.SAPBand)
        s &= ", RHISpaceHeating = " & Str(Energy.RHISpaceHeating)
        s &= ", RHIWaterHeating = " & Str(Energy.RHIWaterHeating)
        s &= ", CO2emissions = " & Str(Energy.CO2Emissions)
        s &= ", CO2emissionsM2 = " & Str(Energy.CO2EmissionsM2)
        s &= ", CO2emissionsKG = " & Str(Energy.CO2EmissionsKG)
        s &= ", PrimaryEnergy = " & Str(Energy.PrimaryEnergy)
        s &= ", PrimaryEnergyM2 = " & Str(Energy.PrimaryEnergyM2)
        s &= ", EnergyCost = " & Str(Energy.EnergyCost)
        s &= ", EnergyCostM2 = " & Str(Energy.EnergyCostM2)

        Return s
    End Function
End Class
