' Looks up a dwelling's country and region from its postcode, gives message helpers that report
' only for one calculation type, builds and fills project records, and works out which
' water-heating input fields should be visible. The postcode lookup and the heat-pump branch of
' GetFlagsWH read single rows through the shared sqlOpenDR and sqlCloseDR helpers. Option Compare
' Text makes every string comparison with = or <> in this file case-insensitive. As a result, the
' many hot-water type and boiler-option literals match regardless of how their letters are cased.
Option Compare Text

Imports System.Data.SqlClient

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "legacy modules"

    ''' <summary>
    ''' The country and region are returned through the ByRef arguments, and both stay Nothing if no
    ''' row matches. The first lookup uses the outward code. If that fails, it tries the postcode
    ''' area. For example, "AB12 3CD" tries "AB12" and then "AB", while "M1 1AA" tries "M1" and then
    ''' "M". The method opens and closes its own connection around both lookups.
    ''' </summary>
    Sub FindCountryAndRegion(strPostcode As String, ByRef strCountry As String, ByRef strRegion As String)

        Dim drCurrent As SqlDataReader = Nothing

        ' Split keeps only the text before the first space. A postcode with no space is used
        ' whole. strPostcode is ByVal, so the caller's string is unchanged.
        Dim vArray() As String = strPostcode.Split(" "c)
        strPostcode = vArray(0)

        ' The outputs are cleared first so that a failed lookup never returns values left over
        ' from the caller.
        strCountry = Nothing
        strRegion = Nothing

        Dim strTable As String = "991 RdSAP2009-Product_Postcodes"
        Dim strReturn As String = "Region"
        Dim strFilter As String = "Postcode = " & sqlText(strPostcode)

        Call sqlOpenConnection()

        ' Only the first row the reader returns is used, and Country and Region are read from that
        ' same row.
        If sqlOpenDR(drCurrent, strTable, Nothing, strFilter, Nothing, 0, 1) Then
            strCountry = CType(drCurrent("Country"), String)    'Read region code from db
            strRegion = CType(drCurrent("Region"), String)    'Read region code from db
            Call sqlCloseDR(drCurrent)
        Else
            ' The area is one letter when the second character is a digit and two letters
            ' otherwise. For a one-character postcode, Mid returns an empty string, which is not a
            ' digit, so Left(…, 2) keeps that single character.
            Dim strSecondChar As String = Mid(strPostcode, 2, 1)

            If ContainsPA(strSecondChar, {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}) Then
                strPostcode = Left(strPostcode, 1)  'Shorten to first letter only
            Else
                strPostcode = Left(strPostcode, 2)  'Shorten to first two letters
            End If

            strFilter = "Postcode = " & sqlText(strPostcode)

            ' This is the fallback lookup on the area prefix. If it also finds nothing, strCountry
            ' and strRegion keep the Nothing set above.
            If sqlOpenDR(drCurrent, strTable, Nothing, strFilter, Nothing, 0, 1) Then

                strCountry = CType(drCurrent("Country"), String)    'Read region code from db
                strRegion = CType(drCurrent("Region"), String)    'Read region code from db
                Call sqlCloseDR(drCurrent)

            End If

        End If 'Have data

        ' The connection is closed after either lookup path. The readers are closed only inside
        ' the branches that found a row.
        Call sqlCloseConnection()

    End Sub

    ''' <summary>
    ''' These three helpers forward to InfoMessage only when strCalculationType matches their type.
    ''' Because comparison is text-based, "sap" also matches "SAP".
    ''' </summary>
    Sub SAPMessage(strMessage As String)
        If strCalculationType = "SAP" Then InfoMessage(strMessage)
    End Sub

    Sub DERMessage(strMessage As String)
        If strCalculationType = "DER" Then InfoMessage(strMessage)
    End Sub

    Sub SAPIMessage(strMessage As String)
        If strCalculationType = "SAPi" Then InfoMessage(strMessage)
    End Sub

#End Region 'legacy modules

#Region "5. Project"

    ''' <summary>
    ''' The project starts with zero codes, both dates set to today, flags set to False and text
    ''' fields set to Nothing. ReadProjectData then overwrites some of these values.
    ''' </summary>
    Function InitProjectData() As SAP2009Project
        Dim Project As New SAP2009Project
        Project.UserID = 0
        Project.PropertyCode = 0
        Project.UPRN = "0000000000"
        Project.Address1 = Nothing
        Project.Address2 = Nothing
        Project.Address3 = Nothing
        Project.Town = Nothing
        Project.County = Nothing
        Project.PostCode = Nothing
        Project.SurveyDate = Today
        Project.CertificateDate = Today
        Project.Comments = Nothing
        Project.ReportSent = False
        Project.ReplaceReport = False
        Project.SaveAsUPRN = Nothing
        Project.HAName = Nothing
        Project.HAUPRN = Nothing

        Return Project

    End Function

    ''' <summary>
    ''' Only the listed columns are copied. Address3, CertificateDate, HAName and the other unlisted
    ''' members keep whatever value Project already held. A CType conversion from DBNull raises an
    ''' exception, so the directly cast columns must not be null. County and Comments go through
    ''' NullToZLS instead.
    ''' </summary>
    Sub ReadProjectData(drProject As SqlDataReader, ByRef Project As SAP2009Project)
        Project.PropertyCode = CType(drProject("PropertyCode"), Long)
        Project.UPRN = CType(drProject("UPRN"), String)
        Project.Address1 = CType(drProject("Address1"), String)
        Project.Address2 = CType(drProject("Address2"), String)
        Project.Town = CType(drProject("Town"), String)
        Project.County = NullToZLS(drProject("County"), Nothing)
        Project.PostCode = CType(drProject("PostCode"), String)
        Project.SurveyDate = drProject("SurveyDate")
        Project.Comments = NullToZLS(drProject("Comments"), Nothing)
        ' SaveAsUPRN is cleared on every read, so a value set earlier does not carry over into the
        ' loaded project.
        Project.SaveAsUPRN = Nothing
    End Sub


#End Region 'Project

#Region "Flags for trace and worksheet"

    ''' <summary>
    ''' The method returns one FlagsWH in which True means the field is shown. It starts from
    ''' defaults in which everything is hidden except the water-heating fuel, and then enables
    ''' fields in exactly one branch of an ElseIf chain chosen by HotWaterHeatingType. Because the
    ''' first matching branch wins, the order of the branches decides which rule a type falls under.
    ''' The heat-pump branch is the only one that reads the database.
    ''' </summary>
    Public Function GetFlagsWH(ByVal objData As SAP2009Data) As FlagsWH
        ' This function sets trace flags for those items that might be 'greyed out' on the data input tab.   True is shown, false is hidden 
        Dim Flags As FlagsWH
        Dim drCurrent As SqlDataReader = Nothing

        Dim strConditionBoilerWH As String

        Dim BoilerDBTable As String = Nothing

        Dim WHServiceProvision As String = Nothing
        Dim WHServiceProvision_2 As String = Nothing
        Dim WHHWVessel_1 As String = Nothing
        Dim WHHWVessel_2 As String = Nothing


        ' set default values for Flags.
        Flags.fShowElectricImmersion = False
        ' The fuel field is the only default set to True. It stays visible for any type that no
        ' branch matches, and for instantaneous heaters.
        Flags.fShowWaterHeatingFuel = True
        Flags.fShowHWOnlyBoiler = False
        Flags.fShowCommunityPlateHeatExchanger = False
        Flags.fShowSummerImmersionPresent = False
        Flags.fShowStorageCombinationBoiler = False
        Flags.fShowKeepHotFacility = False
        Flags.fShowCombiTestMethod = False
        Flags.fShowThermalStoreCPSUairingCupboard = False
        Flags.fShowWinterOperatingTemperature = False
        Flags.fShowPipeInsulationPresent = False
        Flags.fShowPipeMoreThan15 = False
        Flags.fShowCylinderPresent = False
        Flags.fShowCylinderStatPresent = False
        Flags.fShowTimerPresent = False
        Flags.fHotWaterStoragePresent = False
        Flags.fShowHeatExchangerArea = False
        Flags.fShowHotWaterVolume = False
        Flags.fShowHotWaterStorageLossFactor = False
        Flags.fShowHotWaterInsulationType = False
        Flags.fShowHotWaterInsulationThickness = False

        ' No Hot water.
        If objData.HotWaterHeatingType = "None" Then
            Flags.fShowWaterHeatingFuel = False
        ElseIf IsWH_FromCommunityScheme(objData.HotWaterHeatingType) _
            Or IsWH_CommunityHotWaterOnly(objData.HotWaterHeatingType) Then
            Flags.fShowWaterHeatingFuel = False


            Flags.fShowCommunityPlateHeatExchanger = True
            Flags.fShowCylinderPresent = True

            ' For community supply, the cylinder question is always shown. The storage details are
            ' shown only when a cylinder has been declared, and the timer and pipe insulation stay
            ' hidden.
            If objData.CylinderPresent Then 'Have cylinder 
                Flags.fHotWaterStoragePresent = True

                Flags.fShowCylinderStatPresent = True
                Flags.fShowHotWaterVolume = True
                Flags.fShowHotWaterStorageLossFactor = True
                Flags.fShowHotWaterInsulationThickness = True
                Flags.fShowHotWaterInsulationType = True
            End If


        ElseIf IsWH_FromMainHeating(objData.HotWaterHeatingType) _
              Or IsWH_FromSecondaryHeating(objData.HotWaterHeatingType) _
              Or objData.HotWaterHeatingType = "From gas back boiler (secondary)" Then
            Flags.fShowCylinderPresent = True
            Flags.fShowCylinderStatPresent = True
            Flags.fShowTimerPresent = True
            Flags.fHotWaterStoragePresent = True
            Flags.fShowHotWaterVolume = True
            Flags.fShowHotWaterStorageLossFactor = True
            Flags.fShowHotWaterInsulationThickness = True
            Flags.fShowHotWaterInsulationType = True

            Flags.fShowPipeInsulationPresent = True

            ' The summer immersion field is shown only for the listed back-boiler and solid-fuel
            ' subtypes. The list is checked against BoilerOptions for the first main system and
            ' against BoilerOptions2 for the second.
            If objData.HotWaterHeatingType = "From main heating system" _
               And (objData.BoilerOptions = "Closed room htr, back boiler, no rads" _
               Or objData.BoilerOptions = "Open fire, back boiler, no rads" _
               Or objData.BoilerOptions = "Open fire, back boiler to rads" _
               Or objData.BoilerOptions = "Stove (pellet fired), boiler to rads" _
               Or objData.BoilerOptions = "Closed fire, back boiler to rads" _
               Or objData.BoilerOptions = "Wood chip/pellet boiler" _
               Or objData.BoilerOptions = "Stove, pellet fired" _
               Or objData.BoilerOptions = "Stove, pellet fired, boiler, no rads") Then
                Flags.fShowSummerImmersionPresent = True
            ElseIf objData.HotWaterHeatingType = "From main heating system (second)" _
               And (objData.BoilerOptions2 = "Closed room htr, back boiler, no rads" _
               Or objData.BoilerOptions2 = "Open fire, back boiler, no rads" _
               Or objData.BoilerOptions2 = "Open fire, back boiler to rads" _
               Or objData.BoilerOptions2 = "Stove (pellet fired), boiler to rads" _
               Or objData.BoilerOptions2 = "Closed fire, back boiler to rads" _
               Or objData.BoilerOptions2 = "Wood chip/pellet boiler" _
               Or objData.BoilerOptions2 = "Stove, pellet fired" _
               Or objData.BoilerOptions2 = "Stove, pellet fired, boiler, no rads") Then
                Flags.fShowSummerImmersionPresent = True
            ElseIf (objData.HotWaterHeatingType = "From secondary heating system" _
               Or objData.HotWaterHeatingType = "From gas back boiler (secondary)") _
               And (objData.SecondaryHeatingSubType = "Closed room htr, back boiler, no rads" _
               Or objData.SecondaryHeatingSubType = "Open fire, back boiler, no rads" _
               Or objData.SecondaryHeatingSubType = "Open fire, back boiler to rads" _
               Or objData.SecondaryHeatingSubType = "Closed fire, back boiler to rads" _
               Or objData.SecondaryHeatingSubType = "Wood chip/pellet boiler" _
               Or objData.SecondaryHeatingSubType = "Stove (pellet fired), boiler to rads" _
                Or objData.SecondaryHeatingSubType = "Stove, pellet fired, boiler, no rads") Then
                Flags.fShowSummerImmersionPresent = True
            ElseIf objData.BoilerMainType = "Closed Room Heater with Boiler" Then
                Flags.fShowSummerImmersionPresent = True
            ElseIf IsBoilerEfficiencySourceDatabase_Cogen(objData.BoilerSelect) Then
                Flags.fShowSummerImmersionPresent = True
            End If

        ElseIf IsWH_FromCogen(objData.HotWaterHeatingType) Then
            Flags.fShowSummerImmersionPresent = True
        ElseIf IsWH_FromHeatPump(objData.HotWaterHeatingType) Then
            ' ServiceProvision and HWVessel are read from the boiler's database row, located by
            ' BoilerCode, only when the boiler comes from the heat-pump database. Otherwise, or
            ' when no row is found, both keep their initial value of Nothing.
            If IsBoilerEfficiencySourceDatabase_HeatPump(objData.BoilerSelect) Then

                BoilerDBTable = GetBoilerDatabaseTableName(objData.BoilerSelect)
                strConditionBoilerWH = "BoilerCode = " & objData.BoilerCode

                If sqlOpenDR(drCurrent, BoilerDBTable, Nothing, strConditionBoilerWH, Nothing, 0, 1) Then

                    WHServiceProvision = CType(drCurrent("ServiceProvision"), String)
                    WHHWVessel_1 = CType(drCurrent("HWVessel"), String)

                    Call sqlCloseDR(drCurrent)

                End If
            End If

            ' A package with a separate vessel shows the full set of cylinder fields plus the heat
            ' exchanger area. An integral vessel shows only the summer immersion field. Failing
            ' both, a heat-pump main system shows the cylinder fields without the heat exchanger
            ' area or summer immersion. VB's Or evaluates both sides, so IsPackageHWPresent is
            ' called for both provisions.
            If (IsPackageHWPresent(WHServiceProvision) And WHHWVessel_1 <> "Integral") _
                Or (IsPackageHWPresent(WHServiceProvision_2) And WHHWVessel_2 <> "Integral") Then
                Flags.fShowCylinderPresent = True
                Flags.fShowCylinderStatPresent = True
                Flags.fShowTimerPresent = True
                Flags.fShowPipeInsulationPresent = True
                Flags.fShowSummerImmersionPresent = True
                Flags.fHotWaterStoragePresent = True
                Flags.fShowHeatExchangerArea = True
                Flags.fShowHotWaterVolume = True
                Flags.fShowHotWaterStorageLossFactor = True
                Flags.fShowHotWaterInsulationThickness = True
                Flags.fShowHotWaterInsulationType = True
            ElseIf (IsPackageHWPresent(WHServiceProvision) And WHHWVessel_1 = "Integral") _
                Or (IsPackageHWPresent(WHServiceProvision_2) And WHHWVessel_2 = "Integral") Then
                Flags.fShowSummerImmersionPresent = True
            ElseIf IsMH_HeatPump(objData.BoilerType) Or IsMH_HeatPump(objData.BoilerType2) Then
                Flags.fShowCylinderPresent = True
                Flags.fShowCylinderStatPresent = True
                Flags.fShowTimerPresent = True
                Flags.fHotWaterStoragePresent = True
                Flags.fShowHotWaterVolume = True
                Flags.fShowHotWaterStorageLossFactor = True
                Flags.fShowHotWaterInsulationThickness = True
                Flags.fShowHotWaterInsulationType = True

                Flags.fShowPipeInsulationPresent = True
            End If

        ElseIf objData.HotWaterHeatingType = "From combi boiler" And objData.FGHRSCloseCoupledStore1 _
            Or objData.HotWaterHeatingType = "From combi boiler (second)" And objData.FGHRSCloseCoupledStore2 Then
            Flags.fShowCylinderPresent = True
            Flags.fShowCylinderStatPresent = True
            Flags.fShowTimerPresent = True
            Flags.fHotWaterStoragePresent = True
            Flags.fShowHotWaterVolume = True
            Flags.fShowHotWaterStorageLossFactor = True
            Flags.fShowHotWaterInsulationThickness = True
            Flags.fShowHotWaterInsulationType = True
            Flags.fShowPipeMoreThan15 = True
            ' The keep-hot field is shown only when the combi serving hot water was not chosen
            ' from the source list. BoilerSelect is checked for the first system and BoilerSelect2
            ' for the second.
            If (objData.BoilerSelect <> BOILER_SOURCE_LIST _
                And objData.HotWaterHeatingType = "From combi boiler") _
                Or (objData.BoilerSelect2 <> BOILER_SOURCE_LIST _
                And objData.HotWaterHeatingType = "From combi boiler (second)") Then Flags.fShowKeepHotFacility = True

            Flags.fShowCombiTestMethod = True
        ElseIf objData.HotWaterHeatingType = "From combi boiler" And (Not (objData.FGHRSCloseCoupledStore1)) _
             Or objData.HotWaterHeatingType = "From combi boiler (second)" And (Not (objData.FGHRSCloseCoupledStore2)) Then
            If (objData.BoilerSelect <> BOILER_SOURCE_LIST _
                And objData.HotWaterHeatingType = "From combi boiler") _
                Or (objData.BoilerSelect2 <> BOILER_SOURCE_LIST _
                And objData.HotWaterHeatingType = "From combi boiler (second)") Then Flags.fShowKeepHotFacility = True

            Flags.fShowCombiTestMethod = True

        ElseIf IsWH_FromStorageCombi(objData.HotWaterHeatingType) Then
            ' For a storage combi, the cylinder question and volume are always shown. The stat,
            ' timer, loss factor, insulation, storage-combination and keep-hot fields are added
            ' only when the boiler did not come from the source list.
            Flags.fShowCylinderPresent = True
            If (objData.BoilerSelect <> BOILER_SOURCE_LIST _
                            And objData.HotWaterHeatingType = "From storage combi boiler") _
                            Or (objData.BoilerSelect2 <> BOILER_SOURCE_LIST _
                            And objData.HotWaterHeatingType = "From storage combi boiler (second)") Then
                Flags.fShowCylinderStatPresent = True
                Flags.fShowTimerPresent = True
            End If
            Flags.fHotWaterStoragePresent = True
            Flags.fShowHotWaterVolume = True
            If (objData.BoilerSelect <> BOILER_SOURCE_LIST _
                            And objData.HotWaterHeatingType = "From storage combi boiler") _
                            Or (objData.BoilerSelect2 <> BOILER_SOURCE_LIST _
                            And objData.HotWaterHeatingType = "From storage combi boiler (second)") Then
                Flags.fShowHotWaterStorageLossFactor = True
                Flags.fShowHotWaterInsulationThickness = True
                Flags.fShowHotWaterInsulationType = True
                Flags.fShowStorageCombinationBoiler = True
                Flags.fShowKeepHotFacility = True
            End If
            Flags.fShowCombiTestMethod = True
        ElseIf IsWH_FromCPSU(objData.HotWaterHeatingType) Then
            ' Unlike the electric CPSU branch below, this branch leaves the cylinder stat hidden
            ' and does not show the winter operating temperature.
            Flags.fShowCylinderPresent = True

            Flags.fShowTimerPresent = True
            Flags.fHotWaterStoragePresent = True
            Flags.fShowHotWaterVolume = True
            Flags.fShowHotWaterStorageLossFactor = True
            Flags.fShowHotWaterInsulationThickness = True
            Flags.fShowHotWaterInsulationType = True

            Flags.fShowThermalStoreCPSUairingCupboard = True
        ElseIf IsWH_FromElectricCPSU(objData.HotWaterHeatingType) Then
            Flags.fShowCylinderPresent = True
            Flags.fShowCylinderStatPresent = True
            Flags.fShowTimerPresent = True
            Flags.fHotWaterStoragePresent = True
            Flags.fShowHotWaterVolume = True
            Flags.fShowHotWaterStorageLossFactor = True
            Flags.fShowHotWaterInsulationThickness = True
            Flags.fShowHotWaterInsulationType = True

            Flags.fShowThermalStoreCPSUairingCupboard = True
            ' The winter operating temperature field is shown only in the electric CPSU branch.
            Flags.fShowWinterOperatingTemperature = True
        ElseIf IsWH_FromThermalStore(objData.HotWaterHeatingType) Then
            Flags.fShowCylinderPresent = True
            Flags.fShowCylinderStatPresent = True
            Flags.fShowTimerPresent = True
            Flags.fHotWaterStoragePresent = True
            Flags.fShowHotWaterVolume = True
            Flags.fShowHotWaterStorageLossFactor = True
            Flags.fShowHotWaterInsulationThickness = True
            Flags.fShowHotWaterInsulationType = True
            Flags.fShowThermalStoreCPSUairingCupboard = True
            Flags.fShowPipeInsulationPresent = True
            ' Thermal stores show both pipe fields as well as the airing cupboard field.
            Flags.fShowPipeMoreThan15 = True
        ElseIf IsWH_ElectricImmersion(objData.HotWaterHeatingType) Then
            Flags.fShowElectricImmersion = True
            Flags.fShowCylinderPresent = True
            Flags.fShowCylinderStatPresent = True
            ' For an electric immersion, the timer is shown only when either main system type is
            ' "Heat Pump". Because comparison is text-based, a difference in case still matches.
            If objData.BoilerType = "Heat Pump" _
                Or objData.BoilerType2 = "Heat Pump" Then Flags.fShowTimerPresent = True

            Flags.fHotWaterStoragePresent = True
            Flags.fShowHotWaterVolume = True
            Flags.fShowHotWaterStorageLossFactor = True
            Flags.fShowHotWaterInsulationThickness = True
            Flags.fShowHotWaterInsulationType = True


        ElseIf IsWH_FromCirculator(objData.HotWaterHeatingType) _
                Or IsWH_BoilerCirculator(objData.HotWaterHeatingType) _
                Or IsWH_RangeCooker(objData.HotWaterHeatingType) _
                Or IsWH_FromGasBackBoiler(objData.HotWaterHeatingType) Then
            ' For this group of heaters, the hot-water-only boiler field is shown only when the
            ' type is a hot-water-only boiler. The cylinder and storage fields are shown for every
            ' type in the group, but the timer is never shown.
            If IsWH_HotWaterOnlyBoiler(objData.HotWaterHeatingType) Then
                Flags.fShowHWOnlyBoiler = True
            End If
            Flags.fShowCylinderPresent = True
            Flags.fShowCylinderStatPresent = True

            Flags.fHotWaterStoragePresent = True
            Flags.fShowHotWaterVolume = True
            Flags.fShowHotWaterStorageLossFactor = True
            Flags.fShowHotWaterInsulationThickness = True
            Flags.fShowHotWaterInsulationType = True


            Flags.fShowPipeInsulationPresent = True
        ElseIf IsWH_Instantaneous(objData.HotWaterHeatingType) Then
            ' do nothing
        End If

        ' Flags are returned without any further cross-checks, so each flag's value comes only
        ' from the defaults and the one branch that ran.
        Return Flags
    End Function

#End Region 'Flags for trace and worksheet

End Class
