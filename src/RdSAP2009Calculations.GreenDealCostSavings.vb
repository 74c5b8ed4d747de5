Option Compare Text
Option Explicit On
Imports System.Data.SqlClient
Imports PdfSharp.Drawing
Imports RdSAP2009_991.Constants
Imports PdfSharp
Imports PdfSharp.Fonts


Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

#Region "GD SAP Code Improvements"
    ''' <summary>
    ''' Savings are added to EnergyUse, never assigned, so calling this once per measure sums the
    ''' measures. The fuel buckets get component differences, while GDCostSavingTotal gets the
    ''' separate total-line difference. RE_Normal supplies the fuel names that pick a bucket.
    ''' RE_Enhanced is read only to detect a fuel change in main heating or water heating. A
    ''' positive difference means the enhanced result costs less.
    ''' </summary>
    Private Sub CalculateGDCostSavings(ByVal strRecType As String, ByRef RE_Normal As SAP2009Calculations.RdSAP2009Data, ByRef RE_Enhanced As SAP2009Calculations.RdSAP2009Data, ByRef Calculations_Save As SAP2009Calculations.SAP2009XMLresults, ByRef Calculations_Enhanced As SAP2009Calculations.SAP2009XMLresults, ByRef EnergyUse As SAP2009Calculations.SAP2009EnergyUse)

        Dim strFuelSaved As String
        Dim strFuelEnhanced As String
        Dim dblCostSavingsFuel As Double
        Dim dblEnergyCost As Double
        Dim strSaveGDNotes As String

        Dim dblGDInUseFactor As Double
        ' Every difference below is multiplied by this factor. For example, a baseline 240 of 600,
        ' an enhanced 240 of 400 and a factor of 0.75 give a saving of (600 - 400) * 0.75 = 150.
        dblGDInUseFactor = GetGDInUseFactor(strRecType)
        ' strSaveGDNotes builds a readable trace with one line per non-zero saving and its fuel.
        ' Only the individual-heating branch appends lines to it.
        strSaveGDNotes = "GD IMPROVEMENT MEASURE " & strRecType & vbCrLf & vbCrLf
        strSaveGDNotes &= "GD In-Use Factor = " & dblGDInUseFactor & vbCrLf & vbCrLf
        ' Individual systems and dwellings with no main heating take this branch. Every other main
        ' heating type goes to the community-scheme Else branch, which reads the 34x result lines
        ' instead.
        If IsMH_Individual(RE_Normal.PrimaryHeatingType1) Or RE_Normal.PrimaryHeatingType1 = "None" Then

            'Main Heating 1 (240)
            strFuelSaved = RE_Normal.PrimaryHeatingType2
            ' These hold the main heating fuel before and after the measure, and they are compared
            ' below to detect a fuel switch.
            strFuelEnhanced = RE_Enhanced.PrimaryHeatingType2
            dblCostSavingsFuel = (Calculations_Save.dblField240 - Calculations_Enhanced.dblField240) * dblGDInUseFactor
            If dblCostSavingsFuel <> 0 Then
                ' With no main heating, the cost is booked as electricity. strFuelSaved is
                ' overwritten to "Electricity", which also changes the outcome of the fuel-switch
                ' test that follows.
                If RE_Normal.PrimaryHeatingType1 = "None" Then
                    strFuelSaved = "Electricity"
                    EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                Else
                    If strFuelSaved = "Electricity" Then
                        EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                    ElseIf IsMH_Fuel_Gas_GD(strFuelSaved) Then
                        EnergyUse.GDCostSavingGas += dblCostSavingsFuel
                    Else
                        EnergyUse.GDCostSavingOther += dblCostSavingsFuel
                    End If
                End If
                strSaveGDNotes &= "(240) Main Heating (1) (" & strFuelSaved & ") = " & dblCostSavingsFuel & vbCrLf
            End If
            ' Handles a change of main heating fuel. The whole saving was booked above to the old
            ' fuel, so the enhanced cost is added back to the old fuel and taken from the new one.
            ' Example with factor 1, Gas 500 before and Electricity 300 after: gas gets +200
            ' above, then +300 here, and electricity gets -300. That leaves gas +500 and
            ' electricity -300, which still nets to 200.
            If strFuelEnhanced <> strFuelSaved Then
                dblCostSavingsFuel = Calculations_Enhanced.dblField240 * dblGDInUseFactor
                If RE_Normal.PrimaryHeatingType1 = "None" Then
                    strFuelSaved = "Electricity"
                    EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                Else
                    If strFuelSaved = "Electricity" Then
                        EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                    ElseIf IsMH_Fuel_Gas_GD(strFuelSaved) Then
                        EnergyUse.GDCostSavingGas += dblCostSavingsFuel
                    Else
                        EnergyUse.GDCostSavingOther += dblCostSavingsFuel
                    End If
                End If
                ' The subtraction uses the same scaled enhanced cost as the addition, so the net
                ' across buckets stays equal to baseline minus enhanced.
                If strFuelEnhanced = "Electricity" Then
                    EnergyUse.GDCostSavingElectricity -= dblCostSavingsFuel
                ElseIf IsMH_Fuel_Gas_GD(strFuelEnhanced) Then
                    EnergyUse.GDCostSavingGas -= dblCostSavingsFuel
                Else
                    EnergyUse.GDCostSavingOther -= dblCostSavingsFuel
                End If
            End If

            'Main Heating 2 (241)
            If RE_Normal.PrimaryHeatingType1_2 <> "None" Then
                ' The second main system is counted only when one exists, and its bucket comes
                ' from PrimaryHeatingType2_2. No fuel-switch correction is made for it.
                dblCostSavingsFuel = (Calculations_Save.dblField241 - Calculations_Enhanced.dblField241) * dblGDInUseFactor
                If dblCostSavingsFuel <> 0 Then
                    If RE_Normal.PrimaryHeatingType2_2 = "Electricity" Then
                        EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                    ElseIf IsMH_Fuel_Gas_GD(RE_Normal.PrimaryHeatingType2_2) Then
                        EnergyUse.GDCostSavingGas += dblCostSavingsFuel
                    Else
                        EnergyUse.GDCostSavingOther += dblCostSavingsFuel
                    End If
                    strSaveGDNotes &= "(241) Main Heating (2) (" & RE_Normal.PrimaryHeatingType2_2 & ") = " & dblCostSavingsFuel & vbCrLf
                End If
            End If

            '2ndary Heating (242)
            dblCostSavingsFuel = (Calculations_Save.dblField242 - Calculations_Enhanced.dblField242) * dblGDInUseFactor
            If dblCostSavingsFuel <> 0 Then
                ' A secondary type of "None" is booked as electricity and is labelled that way in
                ' the notes.
                strFuelSaved = RE_Normal.SecondaryHeatingType1
                If RE_Normal.SecondaryHeatingType1 = "None" Then
                    strFuelSaved = "Electricity"
                    EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                Else
                    If RE_Normal.SecondaryHeatingType1 = "Electricity" Then
                        EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                    ElseIf IsMH_Fuel_Gas_GD(RE_Normal.SecondaryHeatingType1) Then
                        EnergyUse.GDCostSavingGas += dblCostSavingsFuel
                    Else
                        EnergyUse.GDCostSavingOther += dblCostSavingsFuel
                    End If
                End If
                strSaveGDNotes &= "(242) Secondary Heating (" & strFuelSaved & ") = " & dblCostSavingsFuel & vbCrLf
            End If

            'Water Heating On-Peak (245)
            dblCostSavingsFuel = (Calculations_Save.dblField245 - Calculations_Enhanced.dblField245) * dblGDInUseFactor
            If dblCostSavingsFuel <> 0 Then
                ' The on-peak and off-peak water heating lines, including their summer parts, are
                ' always booked to electricity whatever the water heating fuel is.
                EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                strSaveGDNotes &= "(245) Water Heating (Electricity On-Peak) = " & dblCostSavingsFuel & vbCrLf
            End If

            'Water Heating On-Peak Summer (245)
            dblCostSavingsFuel = (Calculations_Save.dblField245Summer - Calculations_Enhanced.dblField245Summer) * dblGDInUseFactor
            If dblCostSavingsFuel <> 0 Then
                EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                strSaveGDNotes &= "(245) Water Heating Summer (Electricity On-Peak) = " & dblCostSavingsFuel & vbCrLf
            End If

            'Water Heating Off-Peak (246)
            dblCostSavingsFuel = (Calculations_Save.dblField246 - Calculations_Enhanced.dblField246) * dblGDInUseFactor
            If dblCostSavingsFuel <> 0 Then
                EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                strSaveGDNotes &= "(246) Water Heating (Electricity Off-Peak) = " & dblCostSavingsFuel & vbCrLf
            End If

            'Water Heating Off-Peak Summer (246)
            dblCostSavingsFuel = (Calculations_Save.dblField246Summer - Calculations_Enhanced.dblField246Summer) * dblGDInUseFactor
            If dblCostSavingsFuel <> 0 Then
                EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                strSaveGDNotes &= "(246) Water Heating Summer (Electricity Off-Peak) = " & dblCostSavingsFuel & vbCrLf
            End If

            'Water Heating (247)
            strFuelSaved = RE_Normal.WaterHeatingFuel
            strFuelEnhanced = RE_Enhanced.WaterHeatingFuel
            ' strFuelSaved and strFuelEnhanced are reloaded with the water heating fuels,
            ' replacing the main heating fuels used above.
            dblCostSavingsFuel = (Calculations_Save.dblField247 - Calculations_Enhanced.dblField247) * dblGDInUseFactor
            If dblCostSavingsFuel <> 0 Then
                ' Electricity is forced only when both main heating and water heating are "None".
                ' Otherwise the bucket follows WaterHeatingFuel.
                If RE_Normal.PrimaryHeatingType1 = "None" And RE_Normal.WaterHeatingType = "None" Then
                    strFuelSaved = "Electricity"
                    EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                Else
                    ' This uses the Contains helper rather than the exact match used for main
                    ' heating, so electricity is detected differently for water heating.
                    If Contains(strFuelSaved, "Electricity") Then
                        EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                    ElseIf IsMH_Fuel_Gas_GD(strFuelSaved) Then
                        EnergyUse.GDCostSavingGas += dblCostSavingsFuel
                    Else
                        EnergyUse.GDCostSavingOther += dblCostSavingsFuel
                    End If
                End If
                strSaveGDNotes &= "(247) Water Heating (" & strFuelSaved & ") = " & dblCostSavingsFuel & vbCrLf
            End If

            'Water Heating Summer (247)
            dblCostSavingsFuel = (Calculations_Save.dblField247Summer - Calculations_Enhanced.dblField247Summer) * dblGDInUseFactor
            If dblCostSavingsFuel <> 0 Then
                EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                strSaveGDNotes &= "(247) Water Heating Summer (Electricity) = " & dblCostSavingsFuel & vbCrLf
            End If

            If strFuelEnhanced <> strFuelSaved Then
                dblCostSavingsFuel = Calculations_Enhanced.dblField247 * dblGDInUseFactor
                If RE_Normal.PrimaryHeatingType1 = "None" And RE_Normal.WaterHeatingType = "None" Then
                    strFuelSaved = "Electricity"
                    EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                Else
                    If Contains(strFuelSaved, "Electricity") Then
                        EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                    ElseIf IsMH_Fuel_Gas_GD(strFuelSaved) Then
                        EnergyUse.GDCostSavingGas += dblCostSavingsFuel
                    Else
                        EnergyUse.GDCostSavingOther += dblCostSavingsFuel
                    End If
                End If
                If Contains(strFuelEnhanced, "Electricity") Then
                    EnergyUse.GDCostSavingElectricity -= dblCostSavingsFuel
                ElseIf IsMH_Fuel_Gas_GD(strFuelEnhanced) Then
                    EnergyUse.GDCostSavingGas -= dblCostSavingsFuel
                Else
                    EnergyUse.GDCostSavingOther -= dblCostSavingsFuel
                End If
            End If

            'Water Heating DHW (342a)
            If IsWH_CommunityHotWaterOnly(RE_Normal.WaterHeatingType) Then
                ' Applies only to community hot-water-only systems within an individually heated
                ' dwelling, and the bucket comes from DHWOnlyFuel.
                dblCostSavingsFuel = (Calculations_Save.dblField342a_DHW - Calculations_Enhanced.dblField342a_DHW) * dblGDInUseFactor
                If dblCostSavingsFuel <> 0 Then
                    If Contains(RE_Normal.DHWOnlyFuel, "Electricity") Then
                        EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                    ElseIf IsMH_Fuel_Gas_GD(RE_Normal.DHWOnlyFuel) Then
                        EnergyUse.GDCostSavingGas += dblCostSavingsFuel
                    Else
                        EnergyUse.GDCostSavingOther += dblCostSavingsFuel
                    End If
                    strSaveGDNotes &= "(342) Community Scheme - Hot Water Only (" & RE_Normal.DHWOnlyFuel & ") = " & dblCostSavingsFuel & vbCrLf
                End If
            End If

            'Fixed Air Conditioning (248)
            If RE_Normal.FixedAirConditioningPresent Then
                dblCostSavingsFuel = (Calculations_Save.dblField248 - Calculations_Enhanced.dblField248) * dblGDInUseFactor
                If dblCostSavingsFuel <> 0 Then
                    EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                    strSaveGDNotes &= "(248) Space Cooling (Electricity) = " & dblCostSavingsFuel & vbCrLf
                End If
            End If

            'Pumps and Fans (249)
            dblCostSavingsFuel = (Calculations_Save.dblField249 - Calculations_Enhanced.dblField249) * dblGDInUseFactor
            If dblCostSavingsFuel <> 0 Then
                EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                strSaveGDNotes &= "(249) Pumps and Fans (Electricity) = " & dblCostSavingsFuel & vbCrLf
            End If

            'Pumps and Fans MV (249)
            dblCostSavingsFuel = (Calculations_Save.dblField249MV - Calculations_Enhanced.dblField249MV) * dblGDInUseFactor
            If dblCostSavingsFuel <> 0 Then
                EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                strSaveGDNotes &= "(249) Pumps and Fans -MV (Electricity) = " & dblCostSavingsFuel & vbCrLf
            End If

            'Lighting (250)
            dblCostSavingsFuel = (Calculations_Save.dblField250 - Calculations_Enhanced.dblField250) * dblGDInUseFactor
            If dblCostSavingsFuel <> 0 Then
                EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                strSaveGDNotes &= "(250) Lighting (Electricity) = " & dblCostSavingsFuel & vbCrLf
            End If

            '(251)Additional Standing Charges
            strFuelSaved = RE_Normal.PrimaryHeatingType2
            ' These are reset to the main heating fuels because the water-heating blocks above
            ' overwrote both variables.
            strFuelEnhanced = RE_Enhanced.PrimaryHeatingType2
            dblCostSavingsFuel = (Calculations_Save.dblField251 - Calculations_Enhanced.dblField251) * dblGDInUseFactor
            If dblCostSavingsFuel <> 0 Then
                strFuelSaved = RE_Normal.PrimaryHeatingType2
                If RE_Normal.PrimaryHeatingType1 = "None" Then
                    strFuelSaved = "Electricity"
                    EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                Else
                    If RE_Normal.PrimaryHeatingType2 = "Electricity" Then
                        EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                    ElseIf IsMH_Fuel_Gas_GD(RE_Normal.PrimaryHeatingType2) Then
                        EnergyUse.GDCostSavingGas += dblCostSavingsFuel
                    Else
                        EnergyUse.GDCostSavingOther += dblCostSavingsFuel
                    End If
                End If
                strSaveGDNotes &= "(251) Additional Standing Charges (" & strFuelSaved & ") = " & dblCostSavingsFuel & vbCrLf
            End If

            ' The switch correction runs only when the enhanced standing charge is positive. Its
            ' electricity override needs both main and water heating to be "None", which is
            ' stricter than the single test used a few lines above.
            If strFuelEnhanced <> strFuelSaved And Calculations_Enhanced.dblField251 > 0 Then
                dblCostSavingsFuel = Calculations_Enhanced.dblField251 * dblGDInUseFactor
                If RE_Normal.PrimaryHeatingType1 = "None" And RE_Normal.WaterHeatingType = "None" Then
                    strFuelSaved = "Electricity"
                    EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                Else
                    If Contains(strFuelSaved, "Electricity") Then
                        EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                    ElseIf IsMH_Fuel_Gas_GD(strFuelSaved) Then
                        EnergyUse.GDCostSavingGas += dblCostSavingsFuel
                    Else
                        EnergyUse.GDCostSavingOther += dblCostSavingsFuel
                    End If
                End If
                If Contains(strFuelEnhanced, "Electricity") Then
                    EnergyUse.GDCostSavingElectricity -= dblCostSavingsFuel
                ElseIf IsMH_Fuel_Gas_GD(strFuelEnhanced) Then
                    EnergyUse.GDCostSavingGas -= dblCostSavingsFuel
                Else
                    EnergyUse.GDCostSavingOther -= dblCostSavingsFuel
                End If
            End If

            'Photovoltaics (252PV)
            dblCostSavingsFuel = (Calculations_Save.dblField252PV - Calculations_Enhanced.dblField252PV) * dblGDInUseFactor
            ' The generation lines (PV, wind and micro-cogeneration) are all booked to
            ' electricity. The micro-cogeneration note still shows the main heating fuel in its
            ' label.
            If dblCostSavingsFuel <> 0 Then
                EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                strSaveGDNotes &= "(252) Photovoltaics (Electricity) = " & dblCostSavingsFuel & vbCrLf
            End If

            'Wind Turbine (252MWT)
            dblCostSavingsFuel = (Calculations_Save.dblField252MWT - Calculations_Enhanced.dblField252MWT) * dblGDInUseFactor
            If dblCostSavingsFuel <> 0 Then
                EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                strSaveGDNotes &= "(252) Wind Turbines (Electricity) = " & dblCostSavingsFuel & vbCrLf
            End If

            'Micro-Cogeneration (252MC)
            dblCostSavingsFuel = (Calculations_Save.dblField252MC - Calculations_Enhanced.dblField252MC) * dblGDInUseFactor
            If dblCostSavingsFuel <> 0 Then
                EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                strSaveGDNotes &= "(252) Micro-Cogeneration (" & RE_Normal.PrimaryHeatingType2 & ") = " & dblCostSavingsFuel & vbCrLf
            End If

            '(255)Total Cost
            dblEnergyCost = (Calculations_Save.dblField255 - Calculations_Enhanced.dblField255) * dblGDInUseFactor
            EnergyUse.GDCostSavingTotal = EnergyUse.GDCostSavingTotal + dblEnergyCost
            strSaveGDNotes &= vbCrLf
            strSaveGDNotes &= "TOTAL COST SAVINGS = " & dblEnergyCost & vbCrLf
            ' The notes record the enhanced total cost unscaled by the in-use factor, unlike the
            ' savings figures.
            strSaveGDNotes &= "TOTAL ENERGY COST = " & Calculations_Enhanced.dblField255 & vbCrLf
        Else
            'Community Schemes
            If RE_Normal.PrimaryHeatingType1 = "Community scheme - CHP" Then
                'CHP (340a)
                dblCostSavingsFuel = (Calculations_Save.dblField340a - Calculations_Enhanced.dblField340a) * dblGDInUseFactor
                If IsMH_Fuel_Gas_GD(RE_Normal.CHPFuel) Then
                    EnergyUse.GDCostSavingGas += dblCostSavingsFuel
                Else
                    EnergyUse.GDCostSavingOther += dblCostSavingsFuel
                End If
                'Boiler (340b)
                dblCostSavingsFuel = (Calculations_Save.dblField340b - Calculations_Enhanced.dblField340b) * dblGDInUseFactor
                If IsMH_Fuel_Gas_GD(RE_Normal.PrimaryHeatingType2) Then
                    EnergyUse.GDCostSavingGas += dblCostSavingsFuel
                Else
                    EnergyUse.GDCostSavingOther += dblCostSavingsFuel
                End If
                'CHP (342a)
                dblCostSavingsFuel = (Calculations_Save.dblField342a - Calculations_Enhanced.dblField342a) * dblGDInUseFactor
                If IsMH_Fuel_Gas_GD(RE_Normal.CHPFuel) Then
                    EnergyUse.GDCostSavingGas += dblCostSavingsFuel
                Else
                    EnergyUse.GDCostSavingOther += dblCostSavingsFuel
                End If
                'Boiler (342b)
                dblCostSavingsFuel = (Calculations_Save.dblField342b - Calculations_Enhanced.dblField342b) * dblGDInUseFactor
                If IsMH_Fuel_Gas_GD(RE_Normal.PrimaryHeatingType2) Then
                    EnergyUse.GDCostSavingGas += dblCostSavingsFuel
                Else
                    EnergyUse.GDCostSavingOther += dblCostSavingsFuel
                End If
            Else
                'Main Heating 1 (340a)
                dblCostSavingsFuel = (Calculations_Save.dblField340a - Calculations_Enhanced.dblField340a) * dblGDInUseFactor
                If RE_Normal.PrimaryHeatingType2 = "Electricity" Then
                    EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                ElseIf IsMH_Fuel_Gas_GD(RE_Normal.PrimaryHeatingType2) Then
                    EnergyUse.GDCostSavingGas += dblCostSavingsFuel
                Else
                    EnergyUse.GDCostSavingOther += dblCostSavingsFuel
                End If
                'Main Heating 1 (342a)
                dblCostSavingsFuel = (Calculations_Save.dblField342a - Calculations_Enhanced.dblField342a) * dblGDInUseFactor
                If IsMH_Fuel_Gas_GD(RE_Normal.CHPFuel) Then
                    EnergyUse.GDCostSavingGas += dblCostSavingsFuel
                Else
                    EnergyUse.GDCostSavingOther += dblCostSavingsFuel
                End If
            End If

            'Water Heating DHW (342a)
            If IsWH_CommunityHotWaterOnly(RE_Normal.WaterHeatingType) Then
                ' This mirrors the hot-water-only handling in the individual branch, but it has no
                ' zero check.
                dblCostSavingsFuel = (Calculations_Save.dblField342a_DHW - Calculations_Enhanced.dblField342a_DHW) * dblGDInUseFactor
                If Contains(RE_Normal.DHWOnlyFuel, "Electricity") Then
                    EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
                ElseIf IsMH_Fuel_Gas_GD(RE_Normal.DHWOnlyFuel) Then
                    EnergyUse.GDCostSavingGas += dblCostSavingsFuel
                Else
                    EnergyUse.GDCostSavingOther += dblCostSavingsFuel
                End If
            End If

            ' Main Heating 2 (341)
            dblCostSavingsFuel = (Calculations_Save.dblField341 - Calculations_Enhanced.dblField341) * dblGDInUseFactor
            If RE_Normal.SecondaryHeatingType1 = "Electricity" Then
                EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
            ElseIf IsMH_Fuel_Gas_GD(RE_Normal.SecondaryHeatingType1) Then
                EnergyUse.GDCostSavingGas += dblCostSavingsFuel
            Else
                EnergyUse.GDCostSavingOther += dblCostSavingsFuel
            End If

            'Water Heating (345)
            EnergyUse.GDCostSavingElectricity += (Calculations_Save.dblField345 - Calculations_Enhanced.dblField345) * dblGDInUseFactor
            EnergyUse.GDCostSavingElectricity += (Calculations_Save.dblField346 - Calculations_Enhanced.dblField346) * dblGDInUseFactor
            dblCostSavingsFuel = (Calculations_Save.dblField347 - Calculations_Enhanced.dblField347) * dblGDInUseFactor
            If Contains(RE_Normal.WaterHeatingFuel, "Electricity") Then
                EnergyUse.GDCostSavingElectricity += dblCostSavingsFuel
            ElseIf IsMH_Fuel_Gas_GD(RE_Normal.WaterHeatingFuel) Then
                EnergyUse.GDCostSavingGas += dblCostSavingsFuel
            Else
                EnergyUse.GDCostSavingOther += dblCostSavingsFuel
            End If

            'Fixed Air Con (248)
            If RE_Normal.FixedAirConditioningPresent Then EnergyUse.GDCostSavingElectricity += (Calculations_Save.dblField348 - Calculations_Enhanced.dblField348) * dblGDInUseFactor
            'Pump & Fans (249)
            EnergyUse.GDCostSavingElectricity += (Calculations_Save.dblField349 - Calculations_Enhanced.dblField349) * dblGDInUseFactor
            ' Cooling (only when air conditioning is present), pumps and fans, the MV part,
            ' lighting, PV and wind are all added to electricity without zero checks.
            EnergyUse.GDCostSavingElectricity += (Calculations_Save.dblField349MV - Calculations_Enhanced.dblField349MV) * dblGDInUseFactor 'mv
            'Lighting (250)
            EnergyUse.GDCostSavingElectricity += (Calculations_Save.dblField350 - Calculations_Enhanced.dblField350) * dblGDInUseFactor
            'PVs (252PV)
            EnergyUse.GDCostSavingElectricity += (Calculations_Save.dblField352PV - Calculations_Enhanced.dblField352PV) * dblGDInUseFactor
            'Wind Turbines (252MWT)
            EnergyUse.GDCostSavingElectricity += (Calculations_Save.dblField352MWT - Calculations_Enhanced.dblField352MWT) * dblGDInUseFactor

        End If

    End Sub

    ''' <summary>
    ''' Returns True only for the three listed names, matched exactly but case-insensitively under
    ''' Option Compare Text. Any other value, including an empty string, returns False and so falls
    ''' into the Other bucket at every call site. Or evaluates all three comparisons, which is
    ''' harmless for plain string tests.
    ''' </summary>
    Private Function IsMH_Fuel_Gas_GD(ByVal strFuel As String) As Boolean
        Return strFuel = "Gas" Or strFuel = "LNG" Or strFuel = "LPG (subject to Special Condition 18)"
    End Function

#End Region

End Class
