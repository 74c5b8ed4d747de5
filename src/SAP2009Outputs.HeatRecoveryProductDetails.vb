' Prints the database record for a flue gas heat recovery product and for a waste water heat
' recovery product into the report, each after its manufacturer's details. Each routine opens the
' secondary connection, reads the product row by the code held in SAP2009Data, then uses that
' row's ManufacturerCode to read the manufacturer row. It then draws both through the shared
' drawing helpers, which lay out text in the aCol columns and advance the intY cursor. The
' manufacturer reader is closed before the product reader, and the connection is closed in Finally
' even when drawing throws.
Option Compare Text

Partial Public Class SAP2009Outputs
    Inherits SAP2009Calculations

    ''' <summary>
    ''' Reads the product row for objData.FGHRSCode1 and draws manufacturer details, product details
    ''' and one block per performance equation. Nothing is drawn unless both the product row and its
    ''' manufacturer row are found.
    ''' </summary>
    Private Sub SaveFGHRSDetails(ByVal objData As SAP2009Data)

        Dim objDRMan As SqlClient.SqlDataReader = Nothing
        Dim objDR As SqlClient.SqlDataReader = Nothing

        Dim strWhere As String
        Dim strEquation As String

        Dim strTableMan As String = Nothing
        Dim strTable2 As String = Nothing

        ' The connection is opened before Try, so if opening fails the Finally does not run and no
        ' close is attempted.
        sqlOpenConnection2()
        Try

        strTable2 = "991 RdSAP2009-Product_FGHRS"

        strWhere = "ProductCode = " & objData.FGHRSCode1

        If sqlOpenDR(objDR, strTable2, , strWhere, , , 2) = True Then

            strTableMan = "991 RdSAP2009-Product_Manufacturer1"

            ' The manufacturer key comes from the product row, so the product reader must stay
            ' open until this clause is built. The same clause is reused for whichever
            ' manufacturer table is chosen below.
            strWhere = "ManufacturerCode = " & objDR("ManufacturerCode")

            ' Manufacturer1 is searched first; only when it has no matching record is
            ' Manufacturer2 used instead.
            If sqlHasRecords(strTableMan, strWhere) = False Then

                strTableMan = "991 RdSAP2009-Product_Manufacturer2"

            End If

            If sqlOpenDR(objDRMan, strTableMan, , strWhere, , , 1) = True Then

                DrawSectionHeading("Manufacturer Details")

                ' Pads the code with leading zeros to six characters: Str(42) gives " 42", Trim
                ' leaves "42", so four zeros make "000042". A code of more than six digits gives
                ' StrDup a negative count, which raises an ArgumentException.
                DrawStringC2("Manufacturer Index Number", StrDup(6 - Len(Trim(Str(objDRMan("ManufacturerCode")))), "0") & objDRMan("ManufacturerCode"))
                DrawStringC2("Date Record Last Updated", objDRMan("DateUpdated"))

                DrawLine()

                DrawStringC2("Manufacturer", objDRMan("Manufacturer"))
                DrawString("Address", aCol(1))

                ' Each address part is drawn on its own line in the second column only when it is
                ' not empty, so blank parts leave no gap.
                If objDRMan("Address1") <> Nothing Then DrawStringY(objDRMan("Address1"), aCol(2))
                If objDRMan("Address2") <> Nothing Then DrawStringY(objDRMan("Address2"), aCol(2))
                If objDRMan("Address3") <> Nothing Then DrawStringY(objDRMan("Address3"), aCol(2))
                If objDRMan("Address4") <> Nothing Then DrawStringY(objDRMan("Address4"), aCol(2))
                If objDRMan("Town") <> Nothing Then DrawStringY(objDRMan("Town"), aCol(2))
                If objDRMan("County") <> Nothing Then DrawStringY(objDRMan("County"), aCol(2))
                If objDRMan("Postcode") <> Nothing Then DrawStringY(objDRMan("Postcode"), aCol(2))

                DrawStringC2("Country", objDRMan("Country"))
                DrawStringC2("Telephone", objDRMan("Telephone"))

                DrawString("Internet", aCol(1))
                DrawWebLink(objDRMan("Internet"), aCol(2))

                ' Adds vertical space between the manufacturer section and the product section.
                intY += 10

                DrawSectionHeading("Flue Gas Heat Recovery System Details")

                DrawStringC2("Product Index Number", StrDup(6 - Len(Trim(Str(objDR("ProductCode")))), "0") & objDR("ProductCode"))
                DrawStringC2("Date Record Last Updated", objDR("DateUpdated"))

                DrawLine()

                DrawStringC2("Brand Name", objDR("Brand"))
                DrawStringC2("Model Name", objDR("Model"))
                DrawStringC2("Model Qualifier", objDR("Version"))

                DrawLine()

                DrawStringC2("First Year of Manufacture", objDR("FirstYearOfManufacture"))
                DrawStringC2("Last Year of Manufacture", objDR("LastYearOfManufacture"))

                DrawStringC2("Applicable Fuel", objDR("FuelApplicable"))
                DrawStringC2("Test Fuel", objDR("FuelTest"))

                DrawStringC2("Applicable Boiler Types", objDR("BoilerTypes"))

                DrawStringC2("Integral Only", objDR("IntegralOnly"))

                DrawStringC2("Heat Store", objDR("HeatStore"))

                ' These numeric fields are drawn only when positive, so a zero value leaves its
                ' row out of the report entirely.
                If objDR("HeatStoreTotalVolume") > 0 Then

                    DrawStringC2("Heat Store Total Volume (litres)", objDR("HeatStoreTotalVolume"))

                End If

                If objDR("HeatStoreRecapturedVolume") > 0 Then

                    DrawStringC2("Heat Store Recaptured Volume (litres)", objDR("HeatStoreRecapturedVolume"))

                End If

                If objDR("HeatStoreLossRate") > 0 Then

                    DrawStringC2("Heat Store Loss Rate (kWh/day)", objDR("HeatStoreLossRate"))

                End If

                If objDR("HeatRecoveredTotal") > 0 Then

                    DrawStringC2("Direct Total Heat Recovered", objDR("HeatRecoveredTotal"))

                End If

                If objDR("HeatRecoveredUseful") > 0 Then

                    DrawStringC2("Direct Useful Heat Recovered", objDR("HeatRecoveredUseful"))

                End If

                If objDR("Power") > 0 Then

                    DrawStringC2("Power Consumption (kWh/year)", objDR("Power"))

                End If

                DrawStringC2("PV Unit (for Heating Close-Coupled External Store)", objDR("Photovoltaic"))

                If objDR("CableLoss") > 0 Then

                    DrawStringC2("Cable Loss (from Connecting PV to Immersion Heater)", objDR("CableLoss"))

                End If

                DrawStringC2("Number of Equations", objDR("TotalEquations"))

                ' TotalEquations sets how many numbered column groups are read, from "_1" up to
                ' "_n"; a total of zero draws no equation blocks.
                For Y = 1 To objDR("TotalEquations")

                    ' Turns the equation number into a letter: 1 gives "A" (Chr(65)), 2 gives "B",
                    ' and so on.
                    strEquation = Chr(65 + Y - 1)

                    DrawLine()

                    DrawString("Equation " & strEquation, aCol(1), PdfSharp.Drawing.XFontStyle.Underline)

                    intY += 10

                    ' Called once per equation, after the heading and before its seven rows of
                    ' values.
                    PageHandler()

                    ' Y picks the column suffix, so equation 2 reads SpaceHeating_2,
                    ' CoefficientACombi_2 and so on.
                    DrawStringC2("Space Heating Requirement from Boiler System (kWh)", objDR.Item("SpaceHeating_" & Y))

                    DrawStringC2("Coefficient A (Instantaneous Combi Boiler)", objDR.Item("CoefficientACombi_" & Y))
                    DrawStringC2("Coefficient B (Instantaneous Combi Boiler)", objDR.Item("CoefficientBCombi_" & Y))
                    DrawStringC2("Coefficient C (Instantaneous Combi Boiler)", objDR.Item("CoefficientCCombi_" & Y))

                    DrawStringC2("Coefficient A (Other Boilers)", objDR.Item("CoefficientAOther_" & Y))
                    DrawStringC2("Coefficient B (Other Boilers)", objDR.Item("CoefficientBOther_" & Y))
                    DrawStringC2("Coefficient C (Other Boilers)", objDR.Item("CoefficientCOther_" & Y))

                Next

                ' Closed only inside this branch because the manufacturer reader is opened only
                ' here; the product reader is closed after it.
                sqlCloseDR(objDRMan)

            End If

            sqlCloseDR(objDR)

        End If

        Finally
            ' Runs on every exit from the Try block, including exceptions raised while drawing.
            sqlCloseConnection2()
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same steps as SaveFGHRSDetails for objData.WWHRSCode1, reading the product from
    ''' the Product_WWHRS table. After the shared manufacturer block it draws only identity, year
    ''' and shower efficiency fields, with no equations.
    ''' </summary>
    Private Sub SaveWWHRSDetails(ByVal objData As SAP2009Data)

        Dim objDRMan As SqlClient.SqlDataReader = Nothing
        Dim objDR As SqlClient.SqlDataReader = Nothing

        Dim strWhere As String

        Dim strTableMan As String = Nothing
        Dim strTable2 As String = Nothing

        sqlOpenConnection2()
        Try

        strTable2 = "Product_WWHRS"

        strWhere = "ProductCode = " & objData.WWHRSCode1

        If sqlOpenDR(objDR, strTable2, , strWhere, , , 2) = True Then

            strTableMan = "991 RdSAP2009-Product_Manufacturer1"

            strWhere = "ManufacturerCode = " & objDR("ManufacturerCode")

            ' Uses the same fallback from Manufacturer1 to Manufacturer2 as the flue gas routine.
            If sqlHasRecords(strTableMan, strWhere) = False Then

                strTableMan = "991 RdSAP2009-Product_Manufacturer2"

            End If

            If sqlOpenDR(objDRMan, strTableMan, , strWhere, , , 1) = True Then

                DrawSectionHeading("Manufacturer Details")

                DrawStringC2("Manufacturer Index Number", StrDup(6 - Len(Trim(Str(objDRMan("ManufacturerCode")))), "0") & objDRMan("ManufacturerCode"))
                DrawStringC2("Date Record Last Updated", objDRMan("DateUpdated"))

                DrawLine()

                DrawStringC2("Manufacturer", objDRMan("Manufacturer"))
                DrawString("Address", aCol(1))

                If objDRMan("Address1") <> Nothing Then DrawStringY(objDRMan("Address1"), aCol(2))
                If objDRMan("Address2") <> Nothing Then DrawStringY(objDRMan("Address2"), aCol(2))
                If objDRMan("Address3") <> Nothing Then DrawStringY(objDRMan("Address3"), aCol(2))
                If objDRMan("Address4") <> Nothing Then DrawStringY(objDRMan("Address4"), aCol(2))
                If objDRMan("Town") <> Nothing Then DrawStringY(objDRMan("Town"), aCol(2))
                If objDRMan("County") <> Nothing Then DrawStringY(objDRMan("County"), aCol(2))
                If objDRMan("Postcode") <> Nothing Then DrawStringY(objDRMan("Postcode"), aCol(2))

                DrawStringC2("Country", objDRMan("Country"))
                DrawStringC2("Telephone", objDRMan("Telephone"))

                DrawString("Internet", aCol(1))
                DrawWebLink(objDRMan("Internet"), aCol(2))

                intY += 10

                DrawSectionHeading("Waste Water Heat Recovery System Details")

                ' Applies the same six-digit zero padding as the manufacturer index number.
                DrawStringC2("Product Index Number", StrDup(6 - Len(Trim(Str(objDR("ProductCode")))), "0") & objDR("ProductCode"))
                DrawStringC2("Date Record Last Updated", objDR("DateUpdated"))

                DrawLine()

                DrawStringC2("Brand Name", objDR("Brand"))
                DrawStringC2("Model Name", objDR("Model"))
                DrawStringC2("Model Qualifier", objDR("Version"))

                DrawLine()

                DrawStringC2("First Year of Manufacture", objDR("FirstYearOfManufacture"))
                DrawStringC2("Last Year of Manufacture", objDR("LastYearOfManufacture"))

                ' Efficiency and Factor are drawn unconditionally, unlike the flue gas fields that
                ' are hidden when zero.
                DrawStringC2("Mixer Shower Efficiency (%)", objDR("Efficiency"))
                DrawStringC2("Mixer Shower Utilisation Factor", objDR("Factor"))

                sqlCloseDR(objDRMan)

            End If

            ' The product reader is closed only when it was opened successfully.
            sqlCloseDR(objDR)

        End If

        Finally
            sqlCloseConnection2()
        End Try

    End Sub

End Class
