' Reads monthly reference values, classifies months, and looks up codes, names and boiler product
' tables in the SAP database, then works out which main-heating input fields to show. GetFlagsMH
' is the main consumer. It starts from default flags, then overrides them from one of two rows: a
' boiler product row, whose table comes from GetBoilerDatabaseTableName, or the heating-systems
' row for the primary heating code. GetMonthlyValue and the two SAP-table lookups each bump a
' counter on objSAPCounter. Option Compare Text makes every string comparison here
' case-insensitive, including the Select Case labels and the source-constant tests.
Option Compare Text

Imports System.Data.SqlClient

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    '-----------------------------------------------------------------------------------------------------------------------------------
    '   Constants
    '-----------------------------------------------------------------------------------------------------------------------------------


    '-----------------------------------------------------------------------------------------------------------------------------------
    '   Global declarations
    '-----------------------------------------------------------------------------------------------------------------------------------

    '-----------------------------------------------------------------------------------------------------------------------------------
    '   Accessor
    '-----------------------------------------------------------------------------------------------------------------------------------

    Private Function GetMonthlyValue(ByVal strFieldName As String, ByVal intMonth As Integer) As Double
        GetMonthlyValue = 0
        ' Counted before dispatch, so calls with an unrecognised field name are counted too.
        objSAPCounter.SAP_MonthlyValues += 1
        ' Labels match case-insensitively, so "windspeed" selects WindSpeed. intMonth is passed
        ' unchanged to the member, so its valid range is whatever that member accepts.
        Select Case strFieldName
            Case "NoOfDays"
                GetMonthlyValue = objMonthlyValues.NoOfDays(intMonth)
            Case "HotWaterUse"
                GetMonthlyValue = objMonthlyValues.HotWaterUse(intMonth)
            Case "TemperatureRise"
                GetMonthlyValue = objMonthlyValues.TemperatureRise(intMonth)
            Case "SolarRadiation"
                GetMonthlyValue = objMonthlyValues.SolarRadiation(intMonth)
            Case "SolarDeclination"
                GetMonthlyValue = objMonthlyValues.SolarDeclination(intMonth)
            Case "WindSpeed"
                GetMonthlyValue = objMonthlyValues.WindSpeed(intMonth)
            Case "ExternalTemperature"
                GetMonthlyValue = objMonthlyValues.ExternalTemperature(intMonth)
            Case "WWHRS_G2"
                GetMonthlyValue = objMonthlyValues.WWHRS_G2(intMonth)
            Case "Solar_H3_Horizontal"
                GetMonthlyValue = objMonthlyValues.Solar_H3_Horizontal(intMonth)
            Case "Solar_H3_30"
                GetMonthlyValue = objMonthlyValues.Solar_H3_30(intMonth)
            Case "Solar_H3_45"
                GetMonthlyValue = objMonthlyValues.Solar_H3_45(intMonth)
            Case "Solar_H3_60"
                GetMonthlyValue = objMonthlyValues.Solar_H3_60(intMonth)
            Case "Solar_H3_Vertical"
                GetMonthlyValue = objMonthlyValues.Solar_H3_Vertical(intMonth)
            Case "Solar_H5"
                GetMonthlyValue = objMonthlyValues.Solar_H5(intMonth)
            Case "WeekEndDays"
                GetMonthlyValue = objMonthlyValues.WeekEndDays(intMonth)
            Case "WeekDays"
                GetMonthlyValue = objMonthlyValues.WeekDays(intMonth)
            ' A misspelt or unsupported field name yields 0 without error, so a typo in a caller
            ' shows up only as a zero value.
            Case Else
                GetMonthlyValue = 0
        End Select
    End Function

    ''' <summary>
    ''' Treats months as numbered 1 to 12, and only 6, 7 and 8 count as summer.
    ''' </summary>
    Private Function IsSummerMonth(ByVal intMonth As Integer) As Boolean
        IsSummerMonth = (intMonth = 6 Or intMonth = 7 Or intMonth = 8)
    End Function

    ''' <summary>
    ''' Months 1 to 5 and 10 to 12 are heating months. September (9) is therefore neither summer nor
    ''' heating, and out-of-range values such as 0 or 13 are neither.
    ''' </summary>
    Private Function IsHeatingMonth(ByVal intMonth As Integer) As Boolean
        IsHeatingMonth = (intMonth >= 1 And intMonth <= 5) Or (intMonth >= 10 And intMonth <= 12)
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------------
    '   SAP table functions
    '-----------------------------------------------------------------------------------------------------------------------------------

    Public Function GetCodeFrom_SAPTable(ByVal strName As String _
                                       , ByVal strValue As String _
                                        ) As Long
        Dim varValue As Object = Nothing
        Dim lngCode As Long = 0
        ' Incremented on every call, whether or not a row is found.
        objSAPCounter.SAP_Unknown += 1
        ' The table is the fixed prefix plus strName, and the column read is strName & "Code",
        ' filtered where column strName equals the quoted value. For strName "Fuel" that reads
        ' FuelCode where Fuel matches strValue. With no match, lngCode stays 0; a found value goes
        ' through NullToLong with default 0.
        If sqlFindField("991 RdSAP2009-SAP_" & strName,
                        strName & "Code",
                        varValue,
                        strName & " = " & sqlText(strValue),
                        Nothing) Then lngCode = NullToLong(varValue, 0)
        Return lngCode
    End Function

    Public Function GetNameFrom_SAPTable(ByVal strName As String _
                                       , ByVal lngCode As Long _
                                        ) As String
        Dim varValue As Object = Nothing
        Dim strName1 As String = Nothing
        objSAPCounter.SAP_Unknown += 1
        ' The reverse of GetCodeFrom_SAPTable: filters on strName & "Code" equal to the unquoted
        ' numeric code and reads column strName. It returns Nothing when no row matches.
        If sqlFindField("991 RdSAP2009-SAP_" & strName,
                        strName,
                        varValue,
                        strName & "Code = " & lngCode,
                        Nothing) Then strName1 = NullToZLS(varValue, Nothing)
        Return strName1
    End Function

    Public Function GetBoilerDatabaseTableName(ByVal strBoilerSource As String) As String
        ' Stays Nothing for any source that is not one of the nine database constants, for example
        ' a manufacturer or list source.
        GetBoilerDatabaseTableName = Nothing
        If strBoilerSource = BOILER_SOURCE_DATABASE_GAS Then
            GetBoilerDatabaseTableName = "991 RdSAP2009-Product_MH_GasOil"
        ElseIf strBoilerSource = BOILER_SOURCE_DATABASE_SOLID_FUEL Then
            GetBoilerDatabaseTableName = "991 RdSAP2009-Product_MH_SolidFuel"
        ElseIf strBoilerSource = BOILER_SOURCE_DATABASE_COOKER Then
            GetBoilerDatabaseTableName = "991 RdSAP2009-Product_MH_Cooker"
        ElseIf strBoilerSource = BOILER_SOURCE_DATABASE_COGEN Then
            GetBoilerDatabaseTableName = "991 RdSAP2009-Product_MH_Cogen"
        ElseIf strBoilerSource = BOILER_SOURCE_DATABASE_HEAT_PUMP Then
            GetBoilerDatabaseTableName = "991 RdSAP2009-Product_MH_HeatPump"
        ElseIf strBoilerSource = BOILER_SOURCE_DATABASE_GAS_I Then
            ' The _I sources map to parallel tables with an _I suffix. There is no _I cooker
            ' mapping, so a cooker source has only the one table.
            GetBoilerDatabaseTableName = "991 RdSAP2009-Product_MH_GasOil_I"
        ElseIf strBoilerSource = BOILER_SOURCE_DATABASE_SOLID_FUEL_I Then
            GetBoilerDatabaseTableName = "991 RdSAP2009-Product_MH_SolidFuel_I"
        ElseIf strBoilerSource = BOILER_SOURCE_DATABASE_COGEN_I Then
            GetBoilerDatabaseTableName = "991 RdSAP2009-Product_MH_Cogen_I"
        ElseIf strBoilerSource = BOILER_SOURCE_DATABASE_HEAT_PUMP_I Then
            GetBoilerDatabaseTableName = "991 RdSAP2009-Product_MH_HeatPump_I"
        End If
    End Function

    ''' <summary>
    ''' Database sources read the product row keyed by lngBoilerCode, and every other source reads
    ''' the heating-systems row keyed by lngHeatingCodePrimary. If that row is missing, the defaults
    ''' below stand, apart from the oil-pump rule for database sources and the group rules applied
    ''' afterwards.
    ''' </summary>
    Public Function GetFlagsMH(ByVal strPrimaryHeatingFuel As String _
                             , ByVal strBoilerSelect As String _
                             , ByVal strBoilerType As String _
                             , ByVal strBoilerOptions As String _
                             , ByVal lngHeatingCodePrimary As Long _
                             , ByVal lngBoilerCode As Long _
                             , ByVal lngPrimaryHeatingGroup As Long _
                              ) As FlagsMH
        Dim dtr As SqlDataReader = Nothing
        Dim fMH As New FlagsMH
        Dim strMainType As String = Nothing
        Dim strCondensingLookup As String = Nothing
        Dim strFanAssistance As String = Nothing

        ' Defaults when no row is found: burner control, flue type, emitter type, thermal store
        ' and interlock are shown, and the rest are hidden.
        fMH.fShowBurnerControl = True
        fMH.fShowHETAS = False
        fMH.fShowFGHRS = False
        fMH.fShowRangeCooker = False
        fMH.fShowPumpType = False
        fMH.fShowOilPumpType = False
        fMH.fShowFlueType = True
        fMH.fShowFlueFanAssisted = False
        fMH.fShowWarmAir = False
        fMH.fShowEmitterType = True
        fMH.fShowCompensatorType = False
        fMH.fShowThermalStoreType = True
        fMH.fShowBoilerInterlock = True

        ' Set before either branch and never cleared by them, so a range cooker shows for the
        ' cooker database source or for a manufacturer-source boiler whose type is a range cooker.
        If strBoilerSelect = BOILER_SOURCE_DATABASE_COOKER Or
           (IsBoilerEfficiencySourceManufacturer(strBoilerSelect) And IsMH_RangeCooker(strBoilerType)) Then
            fMH.fShowRangeCooker = True
        End If

        If IsBoilerEfficiencySourceDatabase(strBoilerSelect) Then
            ' If the product row is found, the branch below picks which columns to read by source.
            ' If no branch matches, the three strings stay Nothing and the FGHRS and fan-assisted
            ' flags stay off.
            If sqlOpenDR(dtr,
                         GetBoilerDatabaseTableName(strBoilerSelect),
                         Nothing,
                         "BoilerCode = " & lngBoilerCode,
                         Nothing,
                         0,
                         1) Then

                If IsBoilerEfficiencySourceDatabase_Gas(strBoilerSelect) Then
                    fMH.fShowBoilerInterlock = True
                    fMH.fShowCompensatorType = True
                    strMainType = CStr(dtr("MainType"))
                    strCondensingLookup = CStr(dtr("Condensing"))
                    strFanAssistance = CStr(dtr("FanAssistance"))
                ElseIf IsBoilerEfficiencySourceDatabase_SolidFuel(strBoilerSelect) Then
                    fMH.fShowBoilerInterlock = False
                    fMH.fShowCompensatorType = True
                    strMainType = CStr(dtr("MainType"))
                    ' Condensing is not read for solid fuel, so "N/A" keeps FGHRS hidden.
                    strCondensingLookup = "N/A"
                    strFanAssistance = CStr(dtr("FanAssistance"))
                ElseIf strBoilerSelect = BOILER_SOURCE_DATABASE_COOKER Then
                    fMH.fShowBoilerInterlock = True
                    fMH.fShowCompensatorType = True
                    strMainType = CStr(dtr("MainType"))
                    strCondensingLookup = CStr(dtr("Condensing"))
                    strFanAssistance = CStr(dtr("FanAssistance"))
                ElseIf IsBoilerEfficiencySourceDatabase_Cogen(strBoilerSelect) Then
                    fMH.fShowBoilerInterlock = False
                    fMH.fShowCompensatorType = True
                    strMainType = "Micro-Cogeneration"
                    strCondensingLookup = CStr(dtr("Condensing"))
                    strFanAssistance = "N/A"
                ElseIf IsBoilerEfficiencySourceDatabase_HeatPump(strBoilerSelect) Then
                    ' Heat pumps hide the interlock, compensator and both flue flags. Their "N/A"
                    ' values mean the checks after the reader leave FGHRS and fan-assisted off.
                    fMH.fShowBoilerInterlock = False
                    fMH.fShowCompensatorType = False
                    fMH.fShowFlueType = False
                    fMH.fShowFlueFanAssisted = False
                    strMainType = "Heat Pump"
                    strCondensingLookup = "N/A"
                    strFanAssistance = "N/A"
                End If
                ' Closed before the flag checks, which use only the strings already copied out of
                ' the row.
                sqlCloseDR(dtr)

                ' FGHRS shows only for condensing products whose main type is not "Cooker Boiler".
                ' A condensing row of any other main type sets it, while a condensing cooker
                ' boiler does not.
                If strCondensingLookup = "Condensing" And (strMainType <> "Cooker Boiler") Then
                    fMH.fShowFGHRS = True
                End If

                ' Fan assistance "Yes" (any case) turns the fan-assisted flue flag on.
                ' Cogeneration and heat pumps use "N/A", so they never reach it.
                If strFanAssistance = "Yes" Then
                    fMH.fShowFlueFanAssisted = True
                End If
            End If

            ' Show oil pump type?
            fMH.fShowOilPumpType = IsMH_Fuel_Oil(strPrimaryHeatingFuel)

        Else
            ' Unlike the database branch, where the oil-pump flag follows the fuel even without a
            ' product row, here every flag comes from the heating-systems row, and a missing row
            ' leaves the defaults.
            If sqlOpenDR(dtr,
                         "991 RdSAP2009-SAP_HeatingSystems",
                         Nothing,
                         "HeatingCode = " & lngHeatingCodePrimary,
                         Nothing,
                         0,
                         1) Then

                fMH.fShowBurnerControl = CBool(dtr("GasOilBoiler"))
                ' HETAS shows only for the list source with a positive HETASEfficiency. An
                ' efficiency of 0 hides it even for the list source.
                fMH.fShowHETAS = CBool(strBoilerSelect = BOILER_SOURCE_LIST And (dtr("HETASEfficiency") > 0))
                fMH.fShowFGHRS = CBool(dtr("FGHRS"))
                fMH.fShowOilPumpType = CBool(dtr("OilPump"))
                fMH.fShowFlueType = CBool(dtr("Flue"))
                ' Shown when either AutoFanAssisted or FanAssisted is true.
                fMH.fShowFlueFanAssisted = CBool(dtr("AutoFanAssisted") Or dtr("FanAssisted"))
                fMH.fShowWarmAir = CBool(dtr("WarmAir"))
                fMH.fShowEmitterType = CBool(dtr("EmitterType"))
                ' Shown for condensing, electric or solid fuel boilers, or when the row's
                ' BoilerType is a range cooker. The group check after the reader can still turn it
                ' on.
                fMH.fShowCompensatorType = CBool(dtr("Condensing") Or dtr("ElectricBoiler") Or dtr("SolidFuelBoiler") Or IsMH_RangeCooker(CStr(dtr("BoilerType"))))
                ' The thermal store stays shown only when the row has SystemTypeThermalStore set
                ' and the input is not a manufacturer-source range cooker, the same range-cooker
                ' test used for fShowRangeCooker.
                If Not dtr("SystemTypeThermalStore") Or (IsBoilerEfficiencySourceManufacturer(strBoilerSelect) And IsMH_RangeCooker(strBoilerType)) Then fMH.fShowThermalStoreType = False
                fMH.fShowBoilerInterlock = CBool(dtr("GasOilBoiler"))
                sqlCloseDR(dtr)
            End If
            ' Group 2 forces the compensator on when the row did not, including when no row was
            ' found and the default False stands.
            If Not fMH.fShowCompensatorType And (lngPrimaryHeatingGroup = 2) Then
                fMH.fShowCompensatorType = True
            End If
        End If

        ' Depends only on the group and applies after both branches: group 1 shows the pump type,
        ' and any other group, including 0, hides it.
        fMH.fShowPumpType = (lngPrimaryHeatingGroup = 1)

        Return fMH
    End Function

End Class
