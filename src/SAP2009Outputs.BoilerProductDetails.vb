' Builds the manufacturer and product-details pages of a PDF report for the selected main heating
' system. The product record is read by code from a table chosen according to the selection type.
' Its manufacturer is then looked up in one of two manufacturer tables. The manufacturer block is
' drawn first, then common product fields, then a set of fields specific to gas, solid fuel,
' cooker, co-generation or heat pump sources. All output goes through the class's shared drawing
' helpers, the column positions in aCol and the shared vertical position intY. Option Compare Text
' makes every string = and <> comparison here case-insensitive, including the checks against
' "None" and the service-provision texts.
Option Compare Text

#Region " Imports "

Imports System.Data.SqlClient
Imports System.Math

'NLog
Imports NLog
Imports NLog.Config
Imports NLog.Targets

Imports PdfSharp.Drawing

#End Region

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    ''' <summary>
    ''' Reads nothing back into objData; it only draws. If the product record cannot be opened,
    ''' nothing is drawn. If the manufacturer record cannot be opened, nothing is drawn either,
    ''' because the whole product section sits inside the manufacturer branch.
    ''' </summary>
    Private Sub SaveBoilerDetails(ByVal objData As SAP2009Data)
        Dim rsBoiler As SqlDataReader = Nothing, rsMaker As SqlDataReader = Nothing
        Dim strTableName As String, strWhere As String

        ' intFlowRates is how many air-flow-rate passes the heat pump table gets: 3 for
        ' exhaust-air heat sources, otherwise 1, so the flow-rate loop still runs once.
        Dim intFlowRate, intFlowRates As Integer
        ' Holds the plant size ratio letter ("A", "B", ...) used to build column names in the
        ' co-generation and heat pump loops.
        Dim strPLS As String

        Dim strManufacturerTable As String = Nothing

        strTableName = Nothing

        ' The second connection is released in the Finally block, so it is closed even when a
        ' reader or a drawing call throws part-way through the report.
        Call sqlOpenConnection2()
        Try

        ' The selection type decides which product table is read; every later field lookup assumes
        ' that table's columns.
        strTableName = GetBoilerDatabaseTableName(objData.BoilerSelect)

        ' The code is appended without quotes, so BoilerCode is compared as a number.
        strWhere = "BoilerCode = " & objData.BoilerCode
        ' When no product row is found, control skips straight to the Finally block and the page
        ' gets no manufacturer or product section.
        If sqlOpenDR(rsBoiler, strTableName, Nothing, strWhere, Nothing, 0, 2) Then

            'Get the manufacturer's details from the manufacturers table
            strManufacturerTable = "991 RdSAP2009-Product_Manufacturer1"
            ' Manufacturer1 is tried first for this code.
            strWhere = "ManufacturerCode = " & rsBoiler("ManufacturerCode")
            ' Manufacturer2 is the fallback when Manufacturer1 has no row for this code. If
            ' neither table has the code, the open below fails and nothing is drawn.
            If Not sqlHasRecords(strManufacturerTable, strWhere) Then strManufacturerTable = "991 RdSAP2009-Product_Manufacturer2"
            If sqlOpenDR(rsMaker, strManufacturerTable, Nothing, strWhere, Nothing, 0, 1) Then

                Call DrawSectionHeading("Manufacturer Details")
                ' Left-pads the code with zeros to six characters. For example, code 42 gives Str
                ' = " 42", Trim = "42", length 2, StrDup(4, "0") = "0000", so the result is
                ' "000042". A six-digit code gets no padding. The code must have at most six
                ' digits, because a longer one gives StrDup a negative count.
                Call DrawStringC2("Manufacturer Index Number", StrDup(6 - Len(Trim(Str(rsMaker("ManufacturerCode")))), "0") & rsMaker("ManufacturerCode"), Nothing)
                Call DrawStringC2("Date Record Last Updated", rsMaker("DateUpdated"), Nothing)
                Call DrawLine()

                Call DrawStringC2("Manufacturer", rsMaker("Manufacturer"), Nothing)

                ' The label is drawn in the first column and each non-blank address part is
                ' written in the second column, so blank parts leave no empty rows.
                Call DrawString("Address", aCol(1), CType(-1, XFontStyle), 8, False)
                If rsMaker("Address1") <> Nothing Then Call DrawStringY(rsMaker("Address1"), aCol(2), CType(-1, XFontStyle), 8, False)
                If rsMaker("Address2") <> Nothing Then Call DrawStringY(rsMaker("Address2"), aCol(2), CType(-1, XFontStyle), 8, False)
                If rsMaker("Address3") <> Nothing Then Call DrawStringY(rsMaker("Address3"), aCol(2), CType(-1, XFontStyle), 8, False)
                If rsMaker("Address4") <> Nothing Then Call DrawStringY(rsMaker("Address4"), aCol(2), CType(-1, XFontStyle), 8, False)
                If rsMaker("Town") <> Nothing Then Call DrawStringY(rsMaker("Town"), aCol(2), CType(-1, XFontStyle), 8, False)
                If rsMaker("County") <> Nothing Then Call DrawStringY(rsMaker("County"), aCol(2), CType(-1, XFontStyle), 8, False)
                If rsMaker("Postcode") <> Nothing Then Call DrawStringY(rsMaker("Postcode"), aCol(2), CType(-1, XFontStyle), 8, False)

                Call DrawStringC2("Country", rsMaker("Country"), Nothing)
                Call DrawStringC2("Telephone", rsMaker("Telephone"), Nothing)

                Call DrawString("Internet", aCol(1), CType(-1, XFontStyle), 8, False)
                ' The internet address is drawn as a link rather than plain text, in the same
                ' second column at size 8.
                Call DrawWebLink(rsMaker("Internet"), aCol(2), 8)

                ' Adds a fixed 10-unit gap on the shared vertical position before the product
                ' section starts.
                intY += 10

                '=======================================================================================
                Call DrawSectionHeading("Main Heating System Details")
                ' Uses the same six-character zero padding as the manufacturer index number above.
                Call DrawStringC2("Product Index Number", StrDup(6 - Len(Trim(Str(rsBoiler("BoilerCode")))), "0") & rsBoiler("BoilerCode"), Nothing)

                ' APM version is shown only for package sources, while the boiler identifier below
                ' is shown only for the others, so exactly one of the two appears.
                If IsBoilerEfficiencySourcePackage(objData.BoilerSelect) Then Call DrawStringC2("APM Version Number", rsBoiler("APMVersionNumber"), Nothing)

                Call DrawStringC2("Date Record Last Updated", rsBoiler("DateUpdated"), Nothing)

                Call DrawLine()
                Call DrawStringC2("Brand Name", rsBoiler("Brand"), Nothing)
                Call DrawStringC2("Model Name", rsBoiler("Model"), Nothing)
                Call DrawStringC2("Model Qualifier", rsBoiler("Version"), Nothing)
                If Not IsBoilerEfficiencySourcePackage(objData.BoilerSelect) Then Call DrawStringC2("Boiler Identifier", rsBoiler("ID"), Nothing)

                Call DrawLine()

                Call DrawStringC2("First Year of Manufacture", rsBoiler("FirstYearOfManufacture"), Nothing)
                Call DrawStringC2("Last Year of Manufacture", rsBoiler("LastYearOfManufacture"), Nothing)

                ' Data quality is a heat-pump-only column and is read only when the selection is a
                ' heat pump source.
                If IsBoilerEfficiencySourceDatabase_HeatPump(objData.BoilerSelect) Then Call DrawStringC2("Data Quality", rsBoiler("DataQuality"), Nothing)

                Call DrawStringC2("Fuel Type", rsBoiler("Fuel"), Nothing)

                ' Each source type and its _I variant share one branch and one set of columns; the
                ' cooker source has a single value. Any other selection draws only the common
                ' fields above.
                Select Case objData.BoilerSelect
                    Case BOILER_SOURCE_DATABASE_GAS, BOILER_SOURCE_DATABASE_GAS_I
                        'GAS BOILERS
                        Call DrawStringC2("Mounting Position", rsBoiler("MountingPosition"), Nothing)
                        Call DrawStringC2("Exposure Rating", rsBoiler("ExposureRating"), Nothing)
                        Call DrawStringC2("Boiler Type", rsBoiler("MainType"), Nothing)
                        Call DrawStringC2("Condensing", rsBoiler("Condensing"), Nothing)
                        Call DrawStringC2("Flue Type", rsBoiler("FlueType"), Nothing)
                        Call DrawStringC2("Fan Assistance", rsBoiler("FanAssistance"), Nothing)

                        Call DrawStringC2("Output Power - Bottom of Range (kW)", rsBoiler("BoilerPowerBottomOfRange"), Nothing)
                        Call DrawStringC2("Output Power - Top of Range (kW)", rsBoiler("BoilerPowerTopOfRange"), Nothing)

                        Call DrawStringC2("Annual Seasonal Efficiency (%)", rsBoiler("Efficiency"), Nothing)

                        Call DrawStringC2("SAP 2009 Winter Seasonal Efficiency (%)", rsBoiler("EfficiencyWinter"), Nothing)
                        Call DrawStringC2("SAP 2009 Summer Seasonal Efficiency (%)", rsBoiler("EfficiencySummer"), Nothing)
                        ' Optional numeric fields are hidden when zero or negative; the same > 0
                        ' test is used for the electrical powers, solar volume, heat loss and
                        ' keep-hot heater below.
                        If rsBoiler("EfficiencyHotWater") > 0 Then Call DrawStringC2("Hot Water Efficiency (%)", rsBoiler("EfficiencyHotWater"), Nothing)

                        Call DrawStringC2("SAP 2005 Annual Seasonal Efficiency (%)", rsBoiler("EfficiencySAP2005"), Nothing)

                        Call DrawStringC2("Efficiency Category", rsBoiler("EfficiencyCategory"), Nothing)

                        Call DrawStringC2("Test Gas for LPG", rsBoiler("TestGasForLPG"), Nothing)

                        ' The LPG correction row is left out when the field holds the s_NA marker.
                        If rsBoiler("TestCorrectionForLPG") <> s_NA Then Call DrawStringC2("Test Correction for LPG", rsBoiler("TestCorrectionForLPG"), Nothing)

                        Call DrawStringC2("SAP Equation Used for Calculating Boiler Efficiency", rsBoiler("SAPequationUsed"), Nothing)

                        Call DrawStringC2("Permanent Pilot Light", rsBoiler("Ignition"), Nothing)
                        Call DrawStringC2("Burner Control", rsBoiler("BurnerControl"), Nothing)

                        If rsBoiler("ElectricalPowerBoilerFiring") > 0 Then Call DrawStringC2("Electrical Power while Boiler is Firing (W)", rsBoiler("ElectricalPowerBoilerFiring"), Nothing)
                        If rsBoiler("ElectricalPowerBoilerNotFiring") > 0 Then Call DrawStringC2("Electrical Power while Boiler is Not Firing (W)", rsBoiler("ElectricalPowerBoilerNotFiring"), Nothing)

                        ' The storage block is drawn only when the store type differs from
                        ' DistributionLossSource_Unknown, which serves here as the "no store"
                        ' value.
                        If rsBoiler("StoreType") <> DistributionLossSource_Unknown Then
                            Call DrawLine()
                            Call DrawStringY("Hot Water Storage (for Storage Combi Boilers and CPSUs)", aCol(1), XFontStyle.Bold, 8, False)
                            Call DrawStringC2("Store Type", rsBoiler("StoreType"), Nothing)
                            Call DrawStringC2("Store Loss in Test", rsBoiler("StoreLoss"), Nothing)
                            Call DrawStringC2("Separate Store", rsBoiler("SeparateStore"), Nothing)
                            Call DrawStringC2("Store Volume (litres)", rsBoiler("StoreVolume"), Nothing)
                            If rsBoiler("StoreSolarVolume") > 0 Then Call DrawStringC2("Solar Store Volume (litres)", rsBoiler("StoreSolarVolume"), Nothing)
                            Call DrawStringC2("Store Insulation Thickness (mm)", rsBoiler("StoreInsulationThickness"), Nothing)
                            Call DrawStringC2("Store Insulation Type", rsBoiler("StoreInsulationType"), Nothing)
                            Call DrawStringC2("Store Temperature (°C)", rsBoiler("StoreTemperature"), Nothing)
                            If rsBoiler("StoreHeatLoss") > 0 Then Call DrawStringC2("Store Heat Loss Rate (W)", rsBoiler("StoreHeatLoss"), Nothing)
                        End If

                        ' Hot water test results appear only when SeparateDHWTests is not "None".
                        ' The match ignores case because of Option Compare Text.
                        If rsBoiler("SeparateDHWTests") <> "None" Then
                            Call DrawLine()
                            Call DrawStringY("Hot Water Tests (for Combi Boilers)", aCol(1), XFontStyle.Bold, 8, False)
                            Call DrawStringC2("Separate DHW Tests", rsBoiler("SeparateDHWTests"), Nothing)
                            Call DrawStringC2("Fuel Input Energy for HW Test 1 (kWh/day)", rsBoiler("FuelEnergyHW_Test1"), Nothing)
                            Call DrawStringC2("Electrical Input Energy for HW Test 1 (kWh/day)", rsBoiler("ElectricalEnergyHW_Test1"), Nothing)
                            Call DrawStringC2("Rejected Energy for HW Test 1 (kWh/day)", rsBoiler("RejectedEnergyHW_Test1"), Nothing)
                            Call DrawStringC2("Storage Loss Factor F1 (kWh/day)", rsBoiler("StorageLossFactor_F1"), Nothing)
                            Call DrawStringC2("Fuel Input Energy for HW Test 2 (kWh/day)", rsBoiler("FuelEnergyHW_Test2"), Nothing)
                            Call DrawStringC2("Electrical Input Energy for HW Test 2 (kWh/day)", rsBoiler("ElectricalEnergyHW_Test2"), Nothing)
                            Call DrawStringC2("Rejected Energy for HW Test 2 (kWh/day)", rsBoiler("RejectedEnergyHW_Test2"), Nothing)
                            Call DrawStringC2("Storage Loss Factor F2 (kWh/day)", rsBoiler("StorageLossFactor_F2"), Nothing)
                            Call DrawStringC2("Rejected Factor F3 (lites)", rsBoiler("StorageLossFactor_F3"), Nothing)
                        End If

                        ' The keep-hot block uses the same unknown-value test as the storage
                        ' block.
                        If rsBoiler("KeepHotFacility") <> DistributionLossSource_Unknown Then
                            Call DrawLine()
                            Call DrawStringY("Keep-Hot Facility (for Combi Boilers)", aCol(1), XFontStyle.Bold, 8, False)
                            Call DrawStringC2("Keep-Hot Facility", rsBoiler("KeepHotFacility"), Nothing)
                            Call DrawStringC2("Keep-Hot Timer", rsBoiler("KeepHotTimer"), Nothing)
                            If rsBoiler("KeepHotElectric") > 0 Then Call DrawStringC2("Keep-Hot Electric Heater Power Rating (W)", rsBoiler("KeepHotElectric"), Nothing)
                        End If

                    ' Solid fuel boilers report measured fuel input and heat split between water
                    ' and room at nominal and part output, instead of the gas winter/summer
                    ' efficiencies.
                    Case BOILER_SOURCE_DATABASE_SOLID_FUEL, BOILER_SOURCE_DATABASE_SOLID_FUEL_I
                        Call DrawStringC2("Boiler Type", rsBoiler("MainType"), Nothing)
                        Call DrawStringC2("Flue Type", rsBoiler("FlueType"), Nothing)
                        Call DrawStringC2("Fan Assistance", rsBoiler("FanAssistance"), Nothing)
                        Call DrawStringC2("Fuel Feed", rsBoiler("FuelFeed"), Nothing)

                        Call DrawStringC2("Output Power - Bottom of Range (kW)", rsBoiler("BoilerPowerBottomOfRange"), Nothing)
                        Call DrawStringC2("Output Power - Top of Range (kW)", rsBoiler("BoilerPowerTopOfRange"), Nothing)
                        Call DrawStringC2("Output Power - At Minimum Burn Rate (kW)", rsBoiler("BoilerPowerMinimumBurnRate"), Nothing)

                        Call DrawStringC2("SAP 2009 Seasonal Efficiency (%)", rsBoiler("Efficiency"), Nothing)

                        Call DrawStringC2("Efficiency Category", rsBoiler("EfficiencyCategory"), Nothing)

                        Call DrawStringC2("Measured Fuel Input at Nominal Output Power (kW)", rsBoiler("FuelInputFull"), Nothing)
                        Call DrawStringC2("Measured Heat to Water at Nominal Output Power (kW)", rsBoiler("HeatOutputWaterFull"), Nothing)
                        Call DrawStringC2("Measured Heat to Room at Nominal Output Power (kW)", rsBoiler("HeatOutputRoomFull"), Nothing)

                        Call DrawStringC2("Measured Fuel Input at Part Output Power (kW)", rsBoiler("FuelInputPartial"), Nothing)
                        Call DrawStringC2("Measured Heat to Water at Part Output Power (kW)", rsBoiler("HeatOutputWaterPartial"), Nothing)
                        Call DrawStringC2("Measured Heat to Room at Part Output Power (kW)", rsBoiler("HeatOutputRoomPartial"), Nothing)

                        Call DrawStringC2("Part-Load Efficiency Test Method", rsBoiler("PLEtestMethod"), Nothing)

                        Call DrawStringC2("Burner Control", rsBoiler("BurnerControl"), Nothing)

                        If rsBoiler("ElectricalPowerBoilerFiring") > 0 Then Call DrawStringC2("Electrical Power while Boiler is Firing (W)", rsBoiler("ElectricalPowerBoilerFiring"), Nothing)
                        If rsBoiler("ElectricalPowerBoilerNotFiring") > 0 Then Call DrawStringC2("Electrical Power while Boiler is Not Firing (W)", rsBoiler("ElectricalPowerBoilerNotFiring"), Nothing)

                        Call DrawStringC2("Additional Ventilation Rate (m³/h)", rsBoiler("VentilationRate"), Nothing)

                    ' Cooker combis print their type under "Product Type" and add case loss and
                    ' full output power to the gas-style efficiency fields.
                    Case BOILER_SOURCE_DATABASE_COOKER
                        'COOKER COMBI
                        Call DrawStringC2("Product Type", rsBoiler("MainType"), Nothing)
                        Call DrawStringC2("Condensing", rsBoiler("Condensing"), Nothing)
                        Call DrawStringC2("Flue Type", rsBoiler("FlueType"), Nothing)
                        Call DrawStringC2("Fan Assistance", rsBoiler("FanAssistance"), Nothing)
                        Call DrawStringC2("Output Power - Bottom of Range (kW)", rsBoiler("BoilerPowerBottomOfRange"), Nothing)
                        Call DrawStringC2("Output Power - Top of Range (kW)", rsBoiler("BoilerPowerTopOfRange"), Nothing)
                        Call DrawStringC2("Case Loss at Full Output (kW)", rsBoiler("CaseLoss"), Nothing)
                        Call DrawStringC2("Full Output Power (kW)", rsBoiler("OutputPower"), Nothing)
                        Call DrawStringC2("Annual Seasonal Efficiency (%)", rsBoiler("Efficiency"), Nothing)
                        Call DrawStringC2("SAP 2009 Winter Seasonal Efficiency (%)", rsBoiler("EfficiencyWinter"), Nothing)
                        Call DrawStringC2("SAP 2009 Summer Seasonal Efficiency (%)", rsBoiler("EfficiencySummer"), Nothing)
                        If rsBoiler("EfficiencyHotWater") > 0 Then Call DrawStringC2("Hot Water Efficiency (%)", rsBoiler("EfficiencyHotWater"), Nothing)
                        Call DrawStringC2("SAP 2005 Annual Seasonal Efficiency (%)", rsBoiler("EfficiencySAP2005"), Nothing)
                        Call DrawStringC2("Efficiency Category", rsBoiler("EfficiencyCategory"), Nothing)
                        Call DrawStringC2("Test Gas for LPG", rsBoiler("TestGasForLPG"), Nothing)
                        Call DrawStringC2("SAP Equation Used for Calculating Boiler Efficiency", rsBoiler("SAPequationUsed"), Nothing)
                        Call DrawStringC2("Permanent Pilot Light", rsBoiler("Ignition"), Nothing)
                        Call DrawStringC2("Burner Control", rsBoiler("BurnerControl"), Nothing)
                        If rsBoiler("ElectricalPowerBoilerFiring") > 0 Then Call DrawStringC2("Electrical Power while Boiler is Firing (W)", rsBoiler("ElectricalPowerBoilerFiring"), Nothing)
                        If rsBoiler("ElectricalPowerBoilerNotFiring") > 0 Then Call DrawStringC2("Electrical Power while Boiler is Not Firing (W)", rsBoiler("ElectricalPowerBoilerNotFiring"), Nothing)

                    ' Co-generation rows depend on ServiceProvision. Water heating results are
                    ' skipped only for "Space heating only", and space heating results are skipped
                    ' only for "Water heating only". Any other value shows both.
                    Case BOILER_SOURCE_DATABASE_COGEN, BOILER_SOURCE_DATABASE_COGEN_I
                        'CO-GENERATION
                        Call DrawStringC2("Condensing", rsBoiler("Condensing"), Nothing)
                        Call DrawStringC2("Flue Type", rsBoiler("FlueType"), Nothing)
                        Call DrawStringC2("Service Provision", rsBoiler("ServiceProvision"), Nothing)
                        Call DrawStringC2("Hot Water Storage Vessel", rsBoiler("HWVessel"), Nothing)

                        If rsBoiler("ServiceProvision") <> "Space heating only" Then
                            Call DrawStringC2("Water Heating Efficiency (Test Schedule 2)", rsBoiler("EfficiencyWaterHeating_2"), Nothing)
                            Call DrawStringC2("Specific Electricity Consumed (Test Schedule 2)", rsBoiler("ElectricityUsed_2"), Nothing)
                            Call DrawStringC2("Water Heating Efficiency (Test Schedule 3)", rsBoiler("EfficiencyWaterHeating_3"), Nothing)
                            Call DrawStringC2("Specific Electricity Consumed (Test Schedule 3)", rsBoiler("ElectricityUsed_3"), Nothing)
                        End If

                        If rsBoiler("ServiceProvision") <> "Water heating only" Then

                            Call DrawStringC2("Output Power - Bottom of Range (kW)", rsBoiler("CogenPowerBottomOfRange"), Nothing)
                            Call DrawStringC2("Output Power - Top of Range (kW)", rsBoiler("CogenPowerTopOfRange"), Nothing)

                            Call DrawStringC2("Heating Duration", rsBoiler("HeatingDuration"), Nothing)
                            Call DrawStringC2("Separate Circulator", rsBoiler("SeparateCirculator"), Nothing)
                            Call DrawStringC2("Number of Plant Size Ratios", rsBoiler("TotalPlantSizeRatios"), Nothing)

                            ' Runs once per plant size ratio, and does not run when the total is
                            ' 0. Each index becomes a letter via Chr(65 + n - 1): 1 gives "A" and
                            ' 3 gives "C". The columns read are then PlantSizeRatio_A,
                            ' Efficiency_A, Electricity_A and so on.
                            For intBoiler As Object = 1 To rsBoiler("TotalPlantSizeRatios")
                                strPLS = Chr(65 + intBoiler - 1)
                                Call DrawLine()
                                Call DrawString("Plant Size Ratio " & strPLS, aCol(1), XFontStyle.Underline, 8, False)
                                Call DrawStringY(rsBoiler("PlantSizeRatio_" & strPLS), aCol(2), XFontStyle.Regular, 8, False)
                                Call DrawStringC2("Space Heating Thermal Efficiency (%)", rsBoiler("Efficiency_" & strPLS), Nothing)
                                Call DrawStringC2("Specific Electricity Consumed", rsBoiler("Electricity_" & strPLS), Nothing)
                            Next intBoiler
                        End If


                    ' Heat pumps share the co-generation service-provision rules but add vessel,
                    ' cooling and, for exhaust-air sources, per-flow-rate results.
                    Case BOILER_SOURCE_DATABASE_HEAT_PUMP, BOILER_SOURCE_DATABASE_HEAT_PUMP_I
                        Call DrawStringC2("Space Heating Emitter Type", rsBoiler("EmitterType"), Nothing)
                        Call DrawStringC2("Flue Type", rsBoiler("FlueType"), Nothing)
                        Call DrawStringC2("Heat Source", rsBoiler("HeatSource"), Nothing)
                        Call DrawStringC2("Service Provision", rsBoiler("ServiceProvision"), Nothing)
                        Call DrawStringC2("Hot Water Storage Vessel", rsBoiler("HWVessel"), Nothing)
                        ' Vessel volume, heat loss and heat exchanger area are shown only for a
                        ' specified vessel, that is neither "Separate, unspecified" nor "None".
                        If rsBoiler("HWVessel") <> "Separate, unspecified" And rsBoiler("HWVessel") <> "None" Then
                            Call DrawStringC2("Hot Water Storage Vessel Volume (litres)", rsBoiler("VesselVolume"), Nothing)
                            Call DrawStringC2("Declared Vessel Heat Loss", rsBoiler("VesselHeatLoss"), Nothing)
                            Call DrawStringC2("Minimum Vessel Heat Exchanger Area (m²)", rsBoiler("VesselHeatExchangerArea"), Nothing)
                        End If

                        If rsBoiler("ServiceProvision") <> "Space heating only" Then
                            Call DrawStringC2("Water Heating Efficiency (Test Schedule 2)", rsBoiler("EfficiencyWaterHeating_2"), Nothing)
                            Call DrawStringC2("Specific Electricity Consumed (Test Schedule 2)", rsBoiler("ElectricityUsed_2"), Nothing)
                            Call DrawStringC2("Water Heating Efficiency (Test Schedule 3)", rsBoiler("EfficiencyWaterHeating_3"), Nothing)
                            Call DrawStringC2("Specific Electricity Consumed (Test Schedule 3)", rsBoiler("ElectricityUsed_3"), Nothing)
                        End If

                        If rsBoiler("ServiceProvision") <> "Water heating only" Then

                            Call DrawStringC2("Reversible", rsBoiler("Reversible"), Nothing)
                            If rsBoiler("EER") > 0 Then Call DrawStringC2("Energy Efficiency Ratio in Cooling Mode", rsBoiler("EER"), Nothing)
                            Call DrawStringC2("Maximum Output (kW)", rsBoiler("MaximumOutput"), Nothing)
                            Call DrawStringC2("Heating Duration", rsBoiler("HeatingDuration"), Nothing)
                            Call DrawStringC2("Weather/Enhanced Load Compensator Inc. in Results", rsBoiler("CompensatorEffect"), Nothing)
                            Call DrawStringC2("Separate Circulator", rsBoiler("SeparateCirculator"), Nothing)

                            ' Exhaust-air heat sources are tested at three air flow rates, so they
                            ' get three result tables and a flow rate count. Other sources get one
                            ' table.
                            If Contains(rsBoiler("HeatSource"), "Exhaust air") Then
                                intFlowRates = 3
                                Call DrawStringC2("Number of Air Flow Rates", rsBoiler("TotalAirFlowRates"), Nothing)
                            Else
                                intFlowRates = 1
                            End If

                            Call DrawStringC2("Number of Plant Size Ratios", rsBoiler("TotalPlantSizeRatios"), Nothing)

                            ' The outer loop walks flow rates and the inner loop walks plant size
                            ' ratios, so an exhaust-air unit with two ratios prints 3 × 2 = 6
                            ' ratio blocks.
                            For intFlowRate = 1 To intFlowRates
                                If Contains(rsBoiler("HeatSource"), "Exhaust air") Then
                                    ' A thick line and bold heading separate each flow rate group.
                                    ' They are drawn only for exhaust-air sources, so single-table
                                    ' heat pumps have no flow rate heading.
                                    Call DrawThickLine()
                                    Call DrawString("Air Flow Rate " & intFlowRate, aCol(1), XFontStyle.Bold, 8, False)
                                    Call DrawStringY(rsBoiler("AirFlowRate_" & intFlowRate), aCol(2), XFontStyle.Regular, 8, False)
                                End If

                                For intBoiler As Object = 1 To rsBoiler("TotalPlantSizeRatios")
                                    strPLS = Chr(65 + intBoiler - 1)
                                    Call DrawLine()
                                    Call DrawString("Plant Size Ratio " & strPLS, aCol(1), XFontStyle.Underline, 8, False)
                                    ' Heat pump columns carry both the ratio letter and the flow
                                    ' rate number. Ratio B at flow rate 2 reads PlantSizeRatio_B2,
                                    ' and a non-exhaust unit reads only suffix 1, such as
                                    ' Efficiency_A1. The co-generation columns above have no
                                    ' number.
                                    Call DrawStringY(rsBoiler("PlantSizeRatio_" & strPLS & intFlowRate), aCol(2), XFontStyle.Regular, 8, False)
                                    Call DrawStringC2("Space Heating Thermal Efficiency (%)", rsBoiler("Efficiency_" & strPLS & intFlowRate), Nothing)
                                    ' Specific electricity is shown for any non-zero value, unlike
                                    ' the > 0 tests used elsewhere.
                                    If rsBoiler("Electricity_" & strPLS & intFlowRate) <> 0 Then Call DrawStringC2("Specific Electricity Consumed", rsBoiler("Electricity_" & strPLS & intFlowRate), Nothing)
                                    If Contains(rsBoiler("HeatSource"), "Exhaust air") Then
                                        ' Running hours exist only in the exhaust-air result sets.
                                        Call DrawStringC2("Running Hours per Year", rsBoiler("Hours_" & strPLS & intFlowRate), Nothing)
                                    End If
                                Next intBoiler
                            Next intFlowRate
                        End If
                End Select

                ' The manufacturer reader is closed only on the branch where it was opened, before
                ' the product reader is closed below.
                Call sqlCloseDR(rsMaker)
            End If

            ' Both readers are closed before the connection is released in Finally.
            Call sqlCloseDR(rsBoiler)
        End If

        Finally
            ' Runs on every path, including when no product row was found or a drawing call
            ' failed.
            Call sqlCloseConnection2()
        End Try

    End Sub

End Class
