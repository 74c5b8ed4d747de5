Option Compare Text

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    ''' <summary>
    ''' Assumed air permeability at 50 Pa, m3/(h.m2), of a dwelling that was not pressure tested:
    ''' worksheet (17) for a small development (CalculateSAP_Ventilation) and the test value given to the DER
    ''' dwelling when the original had no pressure test (CalculateDER2009).
    ''' </summary>
    Public Const ASSUMED_PRESSURE_TEST_LEAKAGE_RATE As Double = 15

    Private Sub CalculateSAP_UFC(ByRef pCalc As SAP2009XMLresults, ByVal strRegion As String)

        Dim i As Integer
        Dim intMonthIndex As Integer
        Dim strCoolingField As String
        Dim dblGains As Double
        Dim dblTMP As Double
        Dim dblExternalTemperature As Double
        Dim dblHTC As Double
        Dim dblHLP As Double
        Dim dblTimeConstant As Double
        Dim dblUtilisationParameter As Double
        Dim dblTheta As Double
        Dim dblPOFiR As Double
        Dim blnSummer As Boolean
        Dim dblInternalTemperature As Double

        For i = 1 To 12
            ' IsSummerMonth and GetCoolingFieldNameMET take the 1-based month, while the pCalc
            ' arrays use the 0-based index.
            intMonthIndex = i - 1
            blnSummer = IsSummerMonth(i)
            If blnSummer = True Then
                dblTMP = pCalc.dblField35
                dblHLP = pCalc.aField40(intMonthIndex)
                dblHTC = pCalc.aField39(intMonthIndex)
                dblGains = pCalc.aField103(intMonthIndex)
                dblInternalTemperature = dblSummerTemperature
                strCoolingField = GetCoolingFieldNameMET(i)
                dblExternalTemperature = GetCoolingValue(strCoolingField, strRegion)
                'Calculate the time constant
                dblTimeConstant = dblTMP / (3.6 * dblHLP)
                ' Example: dblField35 = 162 and aField40 = 1 give a time constant of 162 / 3.6 =
                ' 45 and a = 1 + 45 / 15 = 4.
                dblUtilisationParameter = 1 + dblTimeConstant / 15
                'Calculate the heat loss rate
                dblPOFiR = dblHTC * (dblInternalTemperature - dblExternalTemperature)
                'Calculate the gain/loss ratio
                dblTheta = dblGains / dblPOFiR

                'Calculate the utilisation factor for losses
                If dblTheta <= 0 Then
                    pCalc.aField101(intMonthIndex) = 1
                ElseIf dblTheta = 1 Then
                    ' Limit of the general formula as theta tends to 1, e.g. a = 4 gives 4 / 5 =
                    ' 0.8. Only exact equality takes this branch; values very close to 1 use the
                    ' general form.
                    pCalc.aField101(intMonthIndex) = dblUtilisationParameter / (dblUtilisationParameter + 1)
                Else
                    ' The general form is 0/0 at theta = 1, hence the separate branch above.
                    ' Example with a = 4 and theta = 2: (1 - 2^-4) / (1 - 2^-5) = 0.9375 / 0.96875
                    ' = 0.968.
                    pCalc.aField101(intMonthIndex) = (1 - dblTheta ^ (-dblUtilisationParameter)) / (1 - dblTheta ^ (-(dblUtilisationParameter + 1)))
                End If
            Else
                ' Every month is written, so the whole of aField101 is set on each call.
                pCalc.aField101(intMonthIndex) = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Looks up the secondary fraction for a PSR in the column "HeatingDuration" plus
    ''' strHeatingDuration. An exact PSR row is used as stored. Otherwise the nearest rows below and
    ''' above are interpolated and the result is rounded to 3 decimals. Below the lowest PSR a fixed
    ''' value per duration is returned; above the highest PSR the result is 0.
    ''' </summary>
    Private Function GetSecondaryFraction(ByVal dblPSR As Double, ByVal strHeatingDuration As String) As Double
        Dim dblAbove_FHL As Double
        Dim dblAbove_FT As Double
        Dim dblBelow_FHL As Double
        Dim dblBelow_FT As Double
        Dim blnFound As Boolean
        Dim vntValue As Object
        Dim astrFields(1) As String
        Dim vntValues(1) As Object
        Dim strTable As String
        Dim strWhere As String
        Dim strOrderBy As String

        'Initialise variables
        GetSecondaryFraction = 0
        dblAbove_FHL = 0
        dblAbove_FT = 0
        dblBelow_FHL = 0
        dblBelow_FT = 0

        blnFound = False

        'Find Corresponding value
        vntValue = Nothing
        strTable = "991 RdSAP2009-SAP_SecondaryFraction"
        astrFields(0) = "PSR"
        ' Index 0 is the PSR column and index 1 the fraction column, so vntValues from
        ' sqlFindFields come back in that order.
        astrFields(1) = "HeatingDuration" & strHeatingDuration
        ' An exact match needs the stored PSR to equal dblPSR exactly; any other value falls
        ' through to the search below and above.
        strWhere = "PSR = " & dblPSR
        If sqlFindField(strTable, astrFields(1), vntValue, strWhere, Nothing) = True Then
            blnFound = True
            dblAbove_FHL = NullToDouble(vntValue, 0)
        End If
        'If not found get values above and below
        If blnFound = False Then
            strWhere = "PSR < " & dblPSR
            ' Descending order makes the first row the nearest PSR below.
            strOrderBy = "PSR DESC"
            If sqlFindFields(strTable, astrFields, vntValues, strWhere, strOrderBy) = True Then
                ' Here dblBelow_FHL holds the lower PSR and dblBelow_FT its fraction.
                dblBelow_FHL = NullToDouble(vntValues(0), 0)
                dblBelow_FT = NullToDouble(vntValues(1), 0)
            Else
                ' No row below means PSR is under the table's range. A fixed fraction per duration
                ' is used and the search above is skipped. Durations other than these four give 0.
                blnFound = True
                ' Option Compare Text applies, so "v" matches "V".
                Select Case strHeatingDuration
                    Case "24" : dblAbove_FHL = 0.4
                    Case "16" : dblAbove_FHL = 0.53
                    Case "11" : dblAbove_FHL = 0.64
                    Case "V" : dblAbove_FHL = 0.41
                    Case Else : dblAbove_FHL = 0
                End Select
            End If
        End If

        If blnFound = False Then
            strWhere = "PSR > " & dblPSR
            ' Ascending order makes the first row the nearest PSR above.
            strOrderBy = "PSR"
            If sqlFindFields(strTable, astrFields, vntValues, strWhere, strOrderBy) = True Then
                ' Here dblAbove_FT holds the upper PSR and dblAbove_FHL its fraction.
                dblAbove_FT = NullToDouble(vntValues(0), 0)
                dblAbove_FHL = NullToDouble(vntValues(1), 0)
            Else
                ' No row above means PSR is beyond the table's range, and the result is 0 even
                ' though a row below was found.
                blnFound = True
                dblAbove_FHL = 0
            End If
        End If

        If blnFound = False Then
            'Interpolate values
            dblAbove_FHL = InterPolate(dblBelow_FHL, dblAbove_FT, dblPSR, dblBelow_FT, dblAbove_FHL)
            dblAbove_FHL = System.Math.Round(dblAbove_FHL, 3)
        End If
        GetSecondaryFraction = dblAbove_FHL
    End Function

#Region "Convert Heating Efficiency"

#Region "A2WS"

    ''' <summary>
    ''' Converts an annual efficiency to winter and summer efficiencies. Returns False, with both
    ''' outputs 0, if either the heating-system row or the conversion coefficients row is not found.
    ''' </summary>
    Protected Function ConvertSEDBUK2005_A2WS(ByVal strPrimaryHeatingType As String, ByVal strPrimaryHeatingFuel As String, ByVal strBoilerType As String, ByVal strBoilerOptions As String, ByVal strBurnerControl As String, ByVal strWaterHeatingType As String, ByVal dblAnnualEfficiency As Double, ByRef dblWinterEfficiency As Double, ByRef dblSummerEfficiency As Double) As Boolean
        'Used to convert a SEDBUK 2005 annual efficiency to winter and summer efficiencies
        'Outputs: Winter and summer efficiency

        Dim dblCorrelationFactor As Double
        Dim dblLowWaterTempCorrection As Double
        Dim dblHighWaterTempCorrection As Double
        Dim dblFixedCondensingCorrection As Double
        Dim dblCondensingThreshold As Double
        Dim dblAdditionalSEDBUKThreshold As Double
        Dim dblTarget As Double
        Dim dblHigherTestSEDBUK2005 As Double
        Dim dblGrossHigherTestSEDBUK2005 As Double
        Dim dblAdjustedHigherTestSEDBUK2005 As Double
        Dim dblLowerTestSEDBUK2005 As Double
        Dim dblGrossLowerTestSEDBUK2005 As Double
        Dim dblAdjustedLowerTestSEDBUK2005 As Double
        Dim dblHigherSummerCorrection As Double
        Dim dblHigherWinterCorrection As Double

        'Declare variables
        Dim dbrReadTheDetails As System.Data.SqlClient.SqlDataReader = Nothing
        Dim blnCombi As Boolean
        Dim blnCondensing As Boolean
        Dim blnModulatingControl As Boolean
        Dim blnOK As Boolean
        Dim blnStorageCombi As Boolean
        Dim vntCondensing As Object = Nothing
        Dim strWhere As String
        Dim strFuel As String = Nothing
        Dim strConversionBoilerType As String = Nothing

        'Main Fuel (use "Gas" if Mains Gas or Flats gas or if fuel is on the list of gases or Oil if fuel is on the list of Oils)
        dblWinterEfficiency = 0
        dblSummerEfficiency = 0
        'SEDBUK 2005A(%)
        'Characteristics of Heat Generator
        strFuel = ChangeFuelToGasOrLPG(strPrimaryHeatingFuel)

        strWhere = "PrimaryHeatingType = " & sqlText(strPrimaryHeatingType) &
                   " AND PrimaryHeatingFuel = " & sqlText(strFuel) &
                   " AND BoilerType = " & sqlText(strBoilerType) &
                   " AND BoilerOptions = " & sqlText(strBoilerOptions)
        blnOK = sqlFindField("991 RdSAP2009-SAP_HeatingSystems", "Condensing", vntCondensing, strWhere, Nothing)
        If blnOK = True Then
            'Set flags
            blnModulatingControl = (strBurnerControl = "Modulating")
            ' Storage combi is tested first, so a water heating type that passes both tests is
            ' treated as a storage combi.
            If IsWH_FromStorageCombi(strWaterHeatingType) = True Then
                blnStorageCombi = True
                blnCombi = False
            ElseIf IsWH_FromCombi(strWaterHeatingType) = True Then
                blnStorageCombi = False
                blnCombi = True
            Else
                blnStorageCombi = False
                blnCombi = False
            End If

            blnCondensing = NullToBoolean(vntCondensing)
            'SAP2005 Table 4c(3) Efficiency defaults
            If IsMH_Fuel_Gas(strPrimaryHeatingFuel) = True Then
                ' Only the fuel named exactly "Gas" (case-insensitive under Option Compare Text)
                ' counts as Gas. Every other gas fuel becomes LPG and every non-gas fuel becomes
                ' Oil.
                If strPrimaryHeatingFuel = "Gas" Then
                    strFuel = "Gas"
                Else
                    strFuel = "LPG"
                End If
            Else
                strFuel = "Oil"
            End If
            'For Gas and LPG boilers
            If strFuel = "Gas" Or strFuel = "LPG" Then
                ' A gas or LPG CPSU takes D7.7 whatever the water heating type or burner control.
                ' For oil, CPSU is not tested.
                If IsMH_CPSU(strBoilerType) = True Then
                    strConversionBoilerType = "D7.7"
                ElseIf blnStorageCombi = True Then
                    strConversionBoilerType = IIf(blnModulatingControl = True, "D7.6", "D7.5")
                ElseIf blnCombi = True Then
                    strConversionBoilerType = IIf(blnModulatingControl = True, "D7.4", "D7.3")
                Else
                    strConversionBoilerType = IIf(blnModulatingControl = True, "D7.2", "D7.1")
                End If
            Else
                'For OIL Boilers
                If blnStorageCombi = True Then
                    strConversionBoilerType = "D7.10"
                ElseIf blnCombi = True Then
                    strConversionBoilerType = "D7.9"
                Else
                    strConversionBoilerType = "D7.8"
                End If
            End If

            'Distinguish between condensing and non condensing boilers
            strConversionBoilerType = strConversionBoilerType & IIf(blnCondensing = True, "c", "n")

            strWhere = "BoilerType = " & sqlText(strConversionBoilerType)
            blnOK = sqlOpenDR(dbrReadTheDetails, "SAP_BoilerConversionCoefficients", Nothing, strWhere, Nothing, 0, 1)
        End If

        'Higher Water temperature
        'Variabled for Higher Water Temp
        If blnOK = True Then
            dblLowWaterTempCorrection = dbrReadTheDetails("K1")
            dblHighWaterTempCorrection = dbrReadTheDetails("K2")
            dblFixedCondensingCorrection = dbrReadTheDetails("K3")
            ' The reader is closed as soon as K1 to K3 are read; nothing below uses it.
            sqlCloseDR(dbrReadTheDetails)
            'Correlation Factor M
            Select Case strFuel
                Case "Gas" : dblCorrelationFactor = 0.901
                Case "LPG" : dblCorrelationFactor = 0.921
                Case Else : dblCorrelationFactor = 0.937
            End Select

            'SEDBUK 200 at higher water temp
            dblHigherTestSEDBUK2005 = (dblAnnualEfficiency - dblLowWaterTempCorrection) / dblCorrelationFactor + dblHighWaterTempCorrection
            'SEDBUK 200 at lower water temp
            dblLowerTestSEDBUK2005 = (dblAnnualEfficiency - dblLowWaterTempCorrection) / dblCorrelationFactor - dblHighWaterTempCorrection

            dblGrossHigherTestSEDBUK2005 = dblHigherTestSEDBUK2005
            dblGrossLowerTestSEDBUK2005 = dblLowerTestSEDBUK2005

            'Enter upper thresholds on SEDBUK bands
            If dblHigherTestSEDBUK2005 > 95.5 Then dblHigherTestSEDBUK2005 = dblHigherTestSEDBUK2005 - 0.673 * (dblHigherTestSEDBUK2005 - 95.5)
            If dblLowerTestSEDBUK2005 > 96.6 Then dblLowerTestSEDBUK2005 = dblLowerTestSEDBUK2005 - 0.213 * (dblLowerTestSEDBUK2005 - 96.6)

            dblAdjustedHigherTestSEDBUK2005 = dblHigherTestSEDBUK2005
            dblAdjustedLowerTestSEDBUK2005 = dblLowerTestSEDBUK2005

            'Enter upper thresholds on SEDBUK bands
            If blnCondensing = True Then
                dblCondensingThreshold = 98
                Select Case strFuel
                    Case "Gas" : dblAdditionalSEDBUKThreshold = 108
                    Case "LPG" : dblAdditionalSEDBUKThreshold = 106
                    Case Else : dblAdditionalSEDBUKThreshold = 104
                End Select
            Else
                dblCondensingThreshold = 92
                dblAdditionalSEDBUKThreshold = IIf(strFuel = "Gas" Or strFuel = "LPG", 91, 93)
            End If
            ' The hard caps apply after the soft ones, to the already reduced values. Condensing:
            ' 98, and 108/106/104 for Gas/LPG/Oil. Non-condensing: 92, and 91 for Gas or LPG or 93
            ' for Oil.
            If dblHigherTestSEDBUK2005 > dblCondensingThreshold Then dblHigherTestSEDBUK2005 = dblCondensingThreshold
            If dblLowerTestSEDBUK2005 > dblAdditionalSEDBUKThreshold Then dblLowerTestSEDBUK2005 = dblAdditionalSEDBUKThreshold

            'SAP 2005 Efficiency at Default Table 4c(3) a
            dblTarget = 0.5 * (dblHigherTestSEDBUK2005 + dblLowerTestSEDBUK2005) * dblCorrelationFactor + dblFixedCondensingCorrection
            dblTarget = System.Math.Round(dblTarget, 1)

            ' The branch order (CPSU, storage combi, combi, other) matches the code selection
            ' above. The same correction values appear in ConvertSEDBUK2009_A2WS and, for winter,
            ' in ConvertSEDBUK2009_W2A.
            If strFuel = "Gas" Or strFuel = "LPG" Then
                If IsMH_CPSU(strBoilerType) = True Then
                    'SAP2005 Table 4c(3) Factors d65 and d82 for Gas and LPG CPSU
                    dblHigherWinterCorrection = 0.22
                    dblHigherSummerCorrection = -1.64
                ElseIf blnStorageCombi = True Then
                    'SAP2005 Table 4c(3) Factors d65 and d82 for Gas and LPG storage combination
                    dblHigherWinterCorrection = IIf(blnModulatingControl = True, 0.8, 0.7)
                    dblHigherSummerCorrection = IIf(blnModulatingControl = True, -8.3, -7.2)
                ElseIf blnCombi = True Then
                    'SAP2005 Table 4c(3) Factors d65 and d82 for Gas and LPG combi
                    dblHigherWinterCorrection = IIf(blnModulatingControl = True, 0.9, 0.8)
                    dblHigherSummerCorrection = IIf(blnModulatingControl = True, -9.2, -8.5)
                Else
                    'SAP2005 Table 4c(3) Factors d65 and d82 for Gas and LPG Back boiler 
                    dblHigherWinterCorrection = IIf(blnModulatingControl = True, 1, 0.9)
                    dblHigherSummerCorrection = IIf(blnModulatingControl = True, -9.7, -9.2)
                End If
            Else
                'SAP2005 Table 4c(3) Factors d65 and d82 for Oil
                If blnStorageCombi = True Then
                    dblHigherWinterCorrection = 0.9
                    dblHigherSummerCorrection = -7.2
                ElseIf blnCombi = True Then
                    dblHigherWinterCorrection = 1
                    dblHigherSummerCorrection = -8.5
                Else
                    dblHigherWinterCorrection = 1.1
                    dblHigherSummerCorrection = -10.6
                End If
            End If

            'Winter - d65 - table 4e Winter dependent efficiency
            dblWinterEfficiency = dblTarget + dblHigherWinterCorrection
            dblWinterEfficiency = System.Math.Round(dblWinterEfficiency, 1)

            'Summer d82 - table 4e Winter dependent efficiency
            dblSummerEfficiency = dblTarget + dblHigherSummerCorrection
            dblSummerEfficiency = System.Math.Round(dblSummerEfficiency, 1)
        End If
        ConvertSEDBUK2005_A2WS = blnOK

    End Function

    ''' <summary>
    ''' Unlike the 2005 form, the annual figure is used directly with no coefficient lookup, and
    ''' results are rounded to 2 decimals. The heating-systems row must still exist; otherwise False
    ''' is returned and both outputs stay 0.
    ''' </summary>
    Protected Function ConvertSEDBUK2009_A2WS(ByVal strPrimaryHeatingType As String, ByVal strPrimaryHeatingFuel As String, ByVal strBoilerType As String, ByVal strBoilerOptions As String, ByVal strBurnerControl As String, ByVal strWaterHeatingType As String, ByVal dblAnnualEfficiency As Double, ByRef dblWinterEfficiency As Double, ByRef dblSummerEfficiency As Double) As Boolean
        'Used to convert a SEDBUK 2009 annual efficiency to winter and summer efficiencies
        'Outputs: Winter and summer efficiency

        Dim dblHigherSummerCorrection As Double
        Dim dblHigherWinterCorrection As Double

        'Declare variables
        Dim blnCombi As Boolean
        Dim blnCondensing As Boolean
        Dim blnModulatingControl As Boolean
        Dim blnOK As Boolean
        Dim blnStorageCombi As Boolean
        Dim vntCondensing As Object = Nothing
        Dim strWhere As String
        Dim strFuel As String = Nothing

        'Main Fuel (use "Gas" if Mains Gas or Flats gas or if fuel is on the list of gases or Oil if fuel is on the list of Oils)
        dblWinterEfficiency = 0
        dblSummerEfficiency = 0

        'SEDBUK 2005A(%)
        'Characteristics of Heat Generator
        strFuel = ChangeFuelToGasOrLPG(strPrimaryHeatingFuel)
        strWhere = "PrimaryHeatingType = " & sqlText(strPrimaryHeatingType) &
                   " AND PrimaryHeatingFuel = " & sqlText(strFuel) &
                   " AND BoilerType = " & sqlText(strBoilerType) &
                   " AND BoilerOptions = " & sqlText(strBoilerOptions)
        blnOK = sqlFindField("991 RdSAP2009-SAP_HeatingSystems", "Condensing", vntCondensing, strWhere, Nothing)
        If blnOK = True Then
            blnCondensing = NullToBoolean(vntCondensing)
            blnModulatingControl = (strBurnerControl = "Modulating")
            If IsWH_FromStorageCombi(strWaterHeatingType) = True Then
                blnStorageCombi = True
                blnCombi = False
            ElseIf IsWH_FromCombi(strWaterHeatingType) = True Then
                blnStorageCombi = False
                blnCombi = True
            Else
                blnStorageCombi = False
                blnCombi = False
            End If
            'SAP2005 Table 4c(3) Efficiency defaults
            If IsMH_Fuel_Gas(strPrimaryHeatingFuel) = True Then
                If strPrimaryHeatingFuel = "Gas" Then
                    strFuel = "Gas"
                Else
                    strFuel = "LPG"
                End If
            Else
                strFuel = "Oil"
            End If
            'For Gas and LPG boilers
            If strFuel = "Gas" Or strFuel = "LPG" Then
                If IsMH_CPSU(strBoilerType) = True Then
                    'SAP2005 Table 4c(3) Factors d65 and d82 for Gas and LPG CPSU
                    dblHigherWinterCorrection = 0.22
                    dblHigherSummerCorrection = -1.64
                ElseIf blnStorageCombi = True Then
                    'SAP2005 Table 4c(3) Factors d65 and d82 for Gas and LPG storage combination
                    dblHigherWinterCorrection = IIf(blnModulatingControl = True, 0.8, 0.7)
                    dblHigherSummerCorrection = IIf(blnModulatingControl = True, -8.3, -7.2)
                ElseIf blnCombi = True Then
                    'SAP2005 Table 4c(3) Factors d65 and d82 for Gas and LPG combi
                    dblHigherWinterCorrection = IIf(blnModulatingControl = True, 0.9, 0.8)
                    dblHigherSummerCorrection = IIf(blnModulatingControl = True, -9.2, -8.5)
                Else
                    'SAP2005 Table 4c(3) Factors d65 and d82 for Gas and LPG Back boiler 
                    dblHigherWinterCorrection = IIf(blnModulatingControl = True, 1, 0.9)
                    dblHigherSummerCorrection = IIf(blnModulatingControl = True, -9.7, -9.2)
                End If
            Else
                'SAP2005 Table 4c(3) Factors d65 and d82 for Oil
                If blnStorageCombi = True Then
                    dblHigherWinterCorrection = 0.9
                    dblHigherSummerCorrection = -7.2
                ElseIf blnCombi = True Then
                    dblHigherWinterCorrection = 1
                    dblHigherSummerCorrection = -8.5
                Else
                    dblHigherWinterCorrection = 1.1
                    dblHigherSummerCorrection = -10.6
                End If
            End If

            'Winter - d65 - table 4e Winter dependent efficiency
            dblWinterEfficiency = dblAnnualEfficiency + dblHigherWinterCorrection
            dblWinterEfficiency = System.Math.Round(dblWinterEfficiency, 2)

            'Summer d82 - table 4e Winter dependent efficiency
            dblSummerEfficiency = dblAnnualEfficiency + dblHigherSummerCorrection
            dblSummerEfficiency = System.Math.Round(dblSummerEfficiency, 2)

        End If

        ConvertSEDBUK2009_A2WS = blnOK

    End Function

    ''' <summary>
    ''' Reverses the winter step of ConvertSEDBUK2009_A2WS: annual = winter minus the winter
    ''' correction. If the boiler record is not found, the winter efficiency is returned unchanged.
    ''' </summary>
    Protected Function ConvertSEDBUK2009_W2A(ByVal strPrimaryHeatingFuel As String, ByVal strBoilerSource As String, ByVal lngBoilerCode As Long, ByVal strWaterHeatingType As String, ByVal dblWinterEfficiency As Double) As Double
        Dim dblHigherWinterCorrection As Double

        Dim dbrBoilerRecord As System.Data.SqlClient.SqlDataReader = Nothing
        Dim blnCombi As Boolean
        Dim blnCondensing As Boolean
        Dim blnModulatingControl As Boolean
        Dim blnStorageCombi As Boolean
        Dim blnOK As Boolean
        Dim strWhere As String
        Dim strFuel As String = Nothing
        Dim strMainType As String
        Dim strTableName As String

        'Initialise variables
        ConvertSEDBUK2009_W2A = 0

        'Main Fuel (use "Gas" if Mains Gas or Flats gas or if fuel is on the list of gases or Oil if fuel is on the list of Oils)
        'SEDBUK 2005A(%)
        'Characteristics of Heat Generator
        strFuel = ChangeFuelToGasOrLPG(strPrimaryHeatingFuel)
        strTableName = GetBoilerDatabaseTableName(strBoilerSource)

        strWhere = "BoilerCode = " & lngBoilerCode
        blnOK = sqlOpenDR(dbrBoilerRecord, strTableName, Nothing, strWhere, Nothing, 0, 1)
        If blnOK = True Then
            strMainType = dbrBoilerRecord("MainType")
            ' These flags come from the boiler record's text, not from the caller. Modulating is
            ' set only for the exact BurnerControl text below, compared case-insensitively.
            blnCondensing = dbrBoilerRecord("Condensing") = "Condensing"
            blnModulatingControl = (dbrBoilerRecord("BurnerControl") = "Variable (Stepped or Modulating)")

            If IsWH_FromStorageCombi(strWaterHeatingType) = True Then
                blnStorageCombi = True
                blnCombi = False
            ElseIf IsWH_FromCombi(strWaterHeatingType) = True Then
                blnStorageCombi = False
                blnCombi = True
            Else
                blnStorageCombi = False
                blnCombi = False
            End If

            'SAP2005 Table 4c(3) Efficiency defaults
            If IsMH_Fuel_Gas(strPrimaryHeatingFuel) = True Then
                If strPrimaryHeatingFuel = "Gas" Then
                    strFuel = "Gas"
                Else
                    strFuel = "LPG"
                End If
            Else
                strFuel = "Oil"
            End If
            'For Gas and LPG boilers
            If strFuel = "Gas" Or strFuel = "LPG" Then
                ' CPSU here means MainType = "CPSU", not IsMH_CPSU as in the other conversions.
                If strMainType = "CPSU" Then
                    'SAP2005 Table 4c(3) Factors d65 and d82 for Gas and LPG CPSU
                    dblHigherWinterCorrection = 0.22
                ElseIf blnStorageCombi = True Then
                    'SAP2005 Table 4c(3) Factors d65 and d82 for Gas and LPG storage combination
                    dblHigherWinterCorrection = IIf(blnModulatingControl = True, 0.8, 0.7)
                ElseIf blnCombi = True Then
                    'SAP2005 Table 4c(3) Factors d65 and d82 for Gas and LPG combi
                    dblHigherWinterCorrection = IIf(blnModulatingControl = True, 0.9, 0.8)
                Else
                    'SAP2005 Table 4c(3) Factors d65 and d82 for Gas and LPG Back boiler 
                    dblHigherWinterCorrection = IIf(blnModulatingControl = True, 1, 0.9)
                End If
            Else
                'SAP2005 Table 4c(3) Factors d65 and d82 for Oil
                If blnStorageCombi = True Then
                    dblHigherWinterCorrection = 0.9
                ElseIf blnCombi = True Then
                    dblHigherWinterCorrection = 1
                Else
                    dblHigherWinterCorrection = 1.1
                End If
            End If

            'Winter - d65 - table 4e Winter dependent efficiency
            ConvertSEDBUK2009_W2A = RoundUp(dblWinterEfficiency - dblHigherWinterCorrection, 2)
            sqlCloseDR(dbrBoilerRecord)
        Else
            ConvertSEDBUK2009_W2A = dblWinterEfficiency
        End If

    End Function

    ''' <summary>
    ''' Same steps as ConvertSEDBUK2005_A2WS, but the condensing, storage combi and combi flags are
    ''' read from the heating-systems row. There is no burner-control input, so each boiler kind
    ''' gets a single code and a single set of corrections.
    ''' </summary>
    Protected Function ConvertSEDBUK2005_OLD(ByVal strPrimaryHeatingType As String, ByVal strPrimaryHeatingFuel As String, ByVal strBoilerType As String, ByVal strBoilerOptions As String, ByVal fHotWaterStorageLossKnown As Boolean, ByVal strHotWaterVolume As String, ByVal dblOtherHotWaterVolume As Double, ByVal strHotWaterInsulationThickness As String, ByVal dblOtherHotWaterInsulationThickness As Double, ByVal dblSAP2005 As Double, ByRef dblWinter As Double, ByRef dblSummer As Double) As Boolean
        'Used to convert a SAP 2005 efficiency to winter and summer efficiencies
        'Outputs: Winter and summer efficiency
        Dim dblCorrelationFactor As Double
        Dim dblLowWaterTempCorrection As Double
        Dim dblHighWaterTempCorrection As Double
        Dim dblFixedCondensingCorrection As Double
        Dim dblCondensingThreshold As Double
        Dim dblAdditionalSEDBUKThreshold As Double
        Dim dblTarget As Double
        Dim dblHigherTestSEDBUK2005 As Double
        Dim dblLowerTestSEDBUK2005 As Double
        Dim dblHigherSummerCorrection As Double
        Dim dblHigherWinterCorrection As Double

        'Declare variables
        Dim dbrReadTheDetails As System.Data.SqlClient.SqlDataReader = Nothing
        Dim blnCombi As Boolean
        Dim blnCondensing As Boolean
        Dim blnOK As Boolean
        Dim blnStorageCombi As Boolean
        Dim strWhere As String
        Dim strFuel As String = Nothing
        Dim strConversionBoilerType As String = Nothing

        'Main Fuel (use "Gas" if Mains Gas or Flats gas or if fuel is on the list of gases or Oil if fuel is on the list of Oils)
        dblWinter = 0
        dblSummer = 0
        'SEDBUK 2005A(%)
        'Characteristics of Heat Generator
        strFuel = ChangeFuelToGasOrLPG(strPrimaryHeatingFuel)

        strWhere = "PrimaryHeatingType = " & sqlText(strPrimaryHeatingType) &
                   " AND PrimaryHeatingFuel = " & sqlText(strFuel) &
                   " AND BoilerType = " & sqlText(strBoilerType) &
                   " AND BoilerOptions = " & sqlText(strBoilerOptions)
        blnOK = sqlOpenDR(dbrReadTheDetails, "991 RdSAP2009-SAP_HeatingSystems", Nothing, strWhere, Nothing, 0, 1)
        If blnOK = True Then
            'Set flags
            blnCondensing = dbrReadTheDetails("Condensing")
            blnStorageCombi = dbrReadTheDetails("StorageCombi")
            blnCombi = dbrReadTheDetails("Combi")
            ' Closed before the same variable is reopened for the coefficients query below.
            sqlCloseDR(dbrReadTheDetails)

            'SAP2005 Table 4c(3) Efficiency defaults
            If IsMH_Fuel_Gas(strPrimaryHeatingFuel) = True Then
                If strPrimaryHeatingFuel = "Gas" Then
                    strFuel = "Gas"
                Else
                    strFuel = "LPG"
                End If
            Else
                strFuel = "Oil"
            End If
            'For Gas and LPG boilers
            If strFuel = "Gas" Or strFuel = "LPG" Then
                If IsMH_CPSU(strBoilerType) = True Then
                    strConversionBoilerType = "D7.7"
                ElseIf blnStorageCombi = True Then
                    strConversionBoilerType = "D7.5"
                ElseIf blnCombi = True Then
                    strConversionBoilerType = "D7.3"
                Else
                    strConversionBoilerType = "D7.1"
                End If
            Else
                'For OIL Boilers
                If blnStorageCombi = True Then
                    strConversionBoilerType = "D7.10"
                ElseIf blnCombi = True Then
                    strConversionBoilerType = "D7.9"
                Else
                    strConversionBoilerType = "D7.8"
                End If
            End If

            'Distinguish between condensing and non condensing boilers
            strConversionBoilerType = strConversionBoilerType & IIf(blnCondensing = True, "c", "n")

            strWhere = "BoilerType = " & sqlText(strConversionBoilerType)
            blnOK = sqlOpenDR(dbrReadTheDetails, "SAP_BoilerConversionCoefficients", Nothing, strWhere, Nothing, 0, 1)
        End If

        'Higher Water temperature
        'Variabled for Higher Water Temp
        If blnOK = True Then
            dblLowWaterTempCorrection = dbrReadTheDetails("K1")
            dblHighWaterTempCorrection = dbrReadTheDetails("K2")
            dblFixedCondensingCorrection = dbrReadTheDetails("K3")
            sqlCloseDR(dbrReadTheDetails)
            'Correlation Factor M
            Select Case strFuel
                Case "Gas" : dblCorrelationFactor = 0.901
                Case "LPG" : dblCorrelationFactor = 0.921
                Case Else : dblCorrelationFactor = 0.937
            End Select

            'SEDBUK 200 at higher water temp
            dblHigherTestSEDBUK2005 = (dblSAP2005 - dblLowWaterTempCorrection) / dblCorrelationFactor + dblHighWaterTempCorrection
            'SEDBUK 200 at lower water temp
            dblLowerTestSEDBUK2005 = (dblSAP2005 - dblLowWaterTempCorrection) / dblCorrelationFactor - dblHighWaterTempCorrection

            'Enter upper thresholds on SEDBUK bands
            If dblHigherTestSEDBUK2005 > 95.5 Then dblHigherTestSEDBUK2005 = dblHigherTestSEDBUK2005 - 0.673 * (dblHigherTestSEDBUK2005 - 95.5)
            If dblLowerTestSEDBUK2005 > 96.6 Then dblLowerTestSEDBUK2005 = dblLowerTestSEDBUK2005 - 0.213 * (dblLowerTestSEDBUK2005 - 96.6)

            'Enter upper thresholds on SEDBUK bands
            If blnCondensing = True Then
                dblCondensingThreshold = 98
                Select Case strFuel
                    Case "Gas" : dblAdditionalSEDBUKThreshold = 108
                    Case "LPG" : dblAdditionalSEDBUKThreshold = 106
                    Case Else : dblAdditionalSEDBUKThreshold = 104
                End Select
            Else
                dblCondensingThreshold = 92
                dblAdditionalSEDBUKThreshold = IIf(strFuel = "Gas" Or strFuel = "LPG", 91, 93)
            End If
            If dblHigherTestSEDBUK2005 > dblCondensingThreshold Then dblHigherTestSEDBUK2005 = dblCondensingThreshold
            If dblLowerTestSEDBUK2005 > dblAdditionalSEDBUKThreshold Then dblLowerTestSEDBUK2005 = dblAdditionalSEDBUKThreshold

            'SAP 2005 Efficiency at Default Table 4c(3) a
            dblTarget = 0.5 * (dblHigherTestSEDBUK2005 + dblLowerTestSEDBUK2005) * dblCorrelationFactor + dblFixedCondensingCorrection

            dblTarget = System.Math.Round(dblTarget, 1)
        End If
        ' Runs only when both lookups succeeded; otherwise both outputs stay 0 and False is
        ' returned.
        If blnOK = True Then
            If strFuel = "Gas" Or strFuel = "LPG" Then
                If IsMH_CPSU(strBoilerType) = True Then
                    'SAP2005 Table 4c(3) Factors d65 and d82 for Gas and LPG CPSU
                    dblHigherWinterCorrection = 0.22
                    dblHigherSummerCorrection = -1.64
                ElseIf blnStorageCombi = True Then
                    'SAP2005 Table 4c(3) Factors d65 and d82 for Gas and LPG storage combination
                    dblHigherWinterCorrection = 0.7
                    dblHigherSummerCorrection = -7.2
                ElseIf blnCombi = True Then
                    'SAP2005 Table 4c(3) Factors d65 and d82 for Gas and LPG combi
                    dblHigherWinterCorrection = 0.8
                    dblHigherSummerCorrection = -8.5
                Else
                    'SAP2005 Table 4c(3) Factors d65 and d82 for Gas and LPG Back boiler 
                    dblHigherWinterCorrection = 0.9
                    dblHigherSummerCorrection = -9.2
                End If
            Else
                'SAP2005 Table 4c(3) Factors d65 and d82 for Oil
                If blnStorageCombi = True Then
                    dblHigherWinterCorrection = 0.9
                    dblHigherSummerCorrection = -7.2
                ElseIf blnCombi = True Then
                    dblHigherWinterCorrection = 1
                    dblHigherSummerCorrection = -8.5
                Else
                    dblHigherWinterCorrection = 1.1
                    dblHigherSummerCorrection = -10.6
                End If
            End If

            'Winter - d65 - table 4e Winter dependent efficiency
            dblWinter = dblTarget + dblHigherWinterCorrection
            dblWinter = System.Math.Round(dblWinter, 1)

            'Summer d82 - table 4e Winter dependent efficiency
            dblSummer = dblTarget + dblHigherSummerCorrection
            dblSummer = System.Math.Round(dblSummer, 1)
            dblTarget = System.Math.Round(dblTarget, 1)

        End If
        ConvertSEDBUK2005_OLD = blnOK

    End Function

#End Region

#End Region

End Class
