Imports System.Math

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs


    'Format reduced calculated fields into a string
    Public Function FormatReducedEnergyCalculatedFields(ByVal Energy As SAP2009Calculations.RdSAP2009Data) As String
        ' Starting from Nothing works because & treats Nothing as an empty string.
        Dim s As String = Nothing

        s &= "TERValue = " & Energy.TERValue
        ' Each later field starts with ", " to keep a comma-separated assignment list.
        s &= ", TERRating = " & Energy.TERRating
        s &= ", DERValue = " & Energy.DERValue
        s &= ", DERRating = " & Energy.DERrating
        s &= ", EIValue = " & Energy.EIValue
        s &= ", EIRating = " & Energy.EIRating
        ' Bands are text, so they go through sqlText for SQL quoting; numeric fields are appended
        ' unquoted.
        s &= ", EIBand = " & sqlText(Energy.EIBand)
        s &= ", SAPValue = " & Energy.SAPValue
        s &= ", SAPRating = " & Energy.SAPrating
        s &= ", SAPBand = " & sqlText(Energy.SAPBand)
        s &= ", RHISpaceHeating = " & Energy.RHISpaceHeating
        s &= ", RHIWaterHeating = " & Energy.RHIWaterHeating
        s &= ", CO2emissions = " & Energy.CO2Emissions
        s &= ", CO2emissionsM2 = " & Energy.CO2EmissionsM2
        s &= ", CO2emissionsKG = " & Energy.CO2EmissionsKG
        s &= ", PrimaryEnergy = " & Energy.PrimaryEnergy
        s &= ", PrimaryEnergyM2 = " & Energy.PrimaryEnergyM2
        s &= ", EnergyCost = " & Energy.EnergyCost
        s &= ", EnergyCostM2 = " & Energy.EnergyCostM2

        Return s
    End Function
End Class
