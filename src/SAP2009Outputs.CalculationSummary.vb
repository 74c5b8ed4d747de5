' Draws a summary section using labelled values from two SAP2009Data objects: the base data and a
' copy with improvements applied. Rows, headings and divider lines are emitted in a fixed order,
' so the order of calls is the layout order. The shared field intY is advanced by 10 between
' groups to leave a gap.
Option Compare Text

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

#Region "Save Summary"
    ''' <summary>
    ''' Both arguments are read without a null check, so both must be non-null.
    ''' </summary>
    Private Sub SaveSummary(ByVal objData As SAP2009Data, ByVal objDataImproved As SAP2009Data)

        intY = intY + 10
        DrawValueC2("Fabric Energy Efficiency", objData.FEErating, Nothing)
        DrawLine()

        ' Headings go in the first column, aCol(1), in bold, unlike the value rows.
        DrawStringY("Renewable Heat Incentive", aCol(1), PdfSharp.Drawing.XFontStyle.Bold, 8, False)
        DrawValueC2("RHI Space Heating Demand (kWh/Year)", objData.RHISpaceHeating, Nothing)
        DrawValueC2("RHI Water Heating Demand (kWh/Year)", objData.RHIWaterHeating, Nothing)
        DrawLine()

        DrawValueC2("Dwelling CO2 Emission Rate (DER)", objData.DERrating, Nothing)
        DrawLine()

        DrawValueC2("Target CO2 Emission Rate (TER)", objData.TERRating, Nothing)
        DrawLine()

        DrawStringY("Energy Ratings", aCol(1), PdfSharp.Drawing.XFontStyle.Bold, 8, False)
        DrawValueC2("SAP Value", objData.SAPValue, Nothing)
        DrawValueC2("SAP Rating", objData.SAPrating, Nothing)
        ' Bands are passed as text through DrawStringC2, while numeric values go through
        ' DrawValueC2.
        DrawStringC2("SAP Band", objData.SAPBand, Nothing)

        intY = intY + 10
        DrawValueC2("EI Vaue", objData.EIValue, Nothing)
        DrawValueC2("EI Rating", objData.EIRating, Nothing)
        DrawStringC2("EI Band", objData.EIBand, Nothing)

        intY = intY + 10
        DrawValueC2("CO2 Emissions (Tonnes/Year)", objData.CO2Emissions, Nothing)
        DrawValueC2("Primary Energy (kWh/Year)", objData.PrimaryEnergy, Nothing)
        DrawValueC2("Primary Energy (kWh/M²/Year)", objData.PrimaryEnergyM2, Nothing)
        DrawValueC2("Energy Cost (£/Year)", objData.EnergyCost, Nothing)
        DrawLine()

        ' Repeats the Energy Ratings block above with the improved data, so the two blocks can be
        ' compared row by row; fabric, RHI, DER and TER rows are not repeated.
        DrawStringY("Energy Ratings (with Improvements Applied)", aCol(1), PdfSharp.Drawing.XFontStyle.Bold, 8, False)
        DrawValueC2("SAP Value", objDataImproved.SAPValue, Nothing)
        DrawValueC2("SAP Rating", objDataImproved.SAPrating, Nothing)
        DrawStringC2("SAP Band", objDataImproved.SAPBand, Nothing)

        intY = intY + 10
        DrawValueC2("EI Vaue", objDataImproved.EIValue, Nothing)
        DrawValueC2("EI Rating", objDataImproved.EIRating, Nothing)
        DrawStringC2("EI Band", objDataImproved.EIBand, Nothing)

        intY = intY + 10
        DrawValueC2("CO2 Emissions (Tonnes/Year)", objDataImproved.CO2Emissions, Nothing)
        DrawValueC2("Primary Energy (kWh/Year)", objDataImproved.PrimaryEnergy, Nothing)
        DrawValueC2("Primary Energy (kWh/M²/Year)", objDataImproved.PrimaryEnergyM2, Nothing)
        ' No DrawLine follows this final group, unlike the earlier groups.
        DrawValueC2("Energy Cost (£/Year)", objDataImproved.EnergyCost, Nothing)

    End Sub
#End Region

End Class
