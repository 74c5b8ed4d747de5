' Builds a new RdSAP2009Data record from the current row of a SqlDataReader, copying most inputs
' from reader columns named after the target properties. Inputs the source rows do not carry get
' fixed defaults: U-values unknown and zero, areas zero, flags False and text s_NA. The single
' alternative-wall column set is routed into whichever of the five wall slots WallLocationAlt
' names, and twelve numbered window column groups are written through the pSelectedIndex-driven
' p-properties. Option Compare Text makes every string comparison here case-insensitive, including
' tests against "External", "Retro Fitted" and "Main Property". The function returns True whenever
' it runs to the end; a bad column or value surfaces as an exception rather than as False.
Option Compare Text

Imports System.Data
Imports System.Data.SqlClient

Partial Public Class RdSAP2009Calculations
    Inherits SAP2009Outputs

    '
    '   GENERIC RDSAP DATA TRANSLATION ROUTINES
    '
#Region "RdSAP 9.91 data translation routine"
    ''' <summary>
    ''' Fills objRdData from drSource in one pass with no error handling, so the caller must have
    ''' called Read and left the reader on the wanted row. The indexer throws if no row is current
    ''' or a named column is absent. strPDVersion, objPDDate, strEDVersion and objEDDate are not
    ''' checked or parsed; they are stored near the end as the boiler and ED database version and
    ''' date. drSource is ByRef but is never reassigned, and it stays open and unadvanced for the
    ''' caller.
    ''' </summary>
    Public Function ConvertRDSAP2009ToVersion991(ByRef drSource As SqlDataReader, ByRef objRdData As SAP2009Calculations.RdSAP2009Data, ByVal strPDVersion As String, ByVal objPDDate As Object, ByVal strEDVersion As String, ByVal objEDDate As Object) As Boolean
        Dim intLoop As Integer
        ' The result is set to True here and never changed, so the function only ever returns
        ' True. A failed column read or conversion raises an exception instead, which the caller
        ' must catch if it needs to treat one row as bad.
        ConvertRDSAP2009ToVersion991 = True

        ' The caller's variable is replaced with a fresh instance rather than updated in place.
        ' Any object the caller passed in is left untouched, and any property this routine does
        ' not assign keeps whatever the RdSAP2009Data constructor gives it.
        objRdData = New SAP2009Calculations.RdSAP2009Data

        '   Initialise outputs
        objRdData.TERValue = 0.0
        objRdData.TERRating = 0.0
        objRdData.DERValue = 0.0
        objRdData.DERrating = 0.0
        objRdData.EIValue = 0.0
        ' Ratings are set to integer 0 and values to 0.0, while EIBand and SAPBand are set to
        ' Nothing. This blanks all result fields on the new record, so nothing read below is
        ' mistaken for a computed result.
        objRdData.EIRating = 0
        objRdData.EIBand = Nothing
        objRdData.SAPValue = 0.0
        objRdData.SAPrating = 0
        objRdData.SAPBand = Nothing
        objRdData.RHISpaceHeating = 0.0
        objRdData.RHIWaterHeating = 0.0
        objRdData.CO2Emissions = 0.0
        objRdData.CO2EmissionsM2 = 0.0
        objRdData.CO2EmissionsKG = 0.0
        objRdData.PrimaryEnergy = 0.0
        objRdData.PrimaryEnergyM2 = 0.0
        objRdData.EnergyCost = 0.0
        objRdData.EnergyCostM2 = 0.0

        '   Copy SAP version
        objRdData.SAPversion = SAP_VERSION
        ' Both values come from class-level constants rather than the reader. Every record built
        ' by this routine is therefore stamped with the same SAP_VERSION and SAP_SYSTEM_EXISTING,
        ' whatever the source row holds.
        objRdData.SAPSystem = SAP_SYSTEM_EXISTING

        ' Each drSource("Name") call reads the column by name and assigns it under the file's
        ' late-bound conversion rules. A misspelt or missing column name throws
        ' IndexOutOfRangeException at that line. Renaming a target property therefore also means
        ' renaming the matching source column, because the two names are kept identical
        ' throughout.
        objRdData.SurveyDate = drSource("SurveyDate")
        objRdData.Competency = drSource("Competency")
        objRdData.RPD = drSource("RPD")

        ' The ten Addenda columns are copied one to one with no checks, so their meaning is
        ' whatever the source row stores.
        objRdData.Addenda1 = drSource("Addenda1")
        objRdData.Addenda2 = drSource("Addenda2")
        objRdData.Addenda3 = drSource("Addenda3")
        objRdData.Addenda4 = drSource("Addenda4")
        objRdData.Addenda5 = drSource("Addenda5")
        objRdData.Addenda6 = drSource("Addenda6")
        objRdData.Addenda7 = drSource("Addenda7")
        objRdData.Addenda8 = drSource("Addenda8")
        objRdData.Addenda9 = drSource("Addenda9")
        objRdData.Addenda10 = drSource("Addenda10")

        ' These location and dwelling-type values are copied unchanged. They are not compared
        ' against anything in this routine.
        objRdData.Region = drSource("Region")
        objRdData.Region2 = drSource("Region2")
        objRdData.TransactionType = drSource("TransactionType")
        objRdData.DwellingType1 = drSource("DwellingType1")
        objRdData.DwellingType2 = drSource("DwellingType2")
        objRdData.DwellingType3 = drSource("DwellingType3")
        objRdData.WelshEPC = drSource("WelshEPC")
        objRdData.ScotlandCR = drSource("ScotlandCR")
        objRdData.ScotlandER = drSource("ScotlandER")

        ' Age bands for the main part and extensions 1 to 4 follow the column pattern
        ' AgeBandExtension, AgeBandExtension2 and so on. The unnumbered name is extension 1, and
        ' the same naming convention holds for every per-extension block below.
        objRdData.AgeBandMain = drSource("AgeBandMain")

        objRdData.AgeBandExtension = drSource("AgeBandExtension")
        objRdData.AgeBandExtension2 = drSource("AgeBandExtension2")
        objRdData.AgeBandExtension3 = drSource("AgeBandExtension3")
        objRdData.AgeBandExtension4 = drSource("AgeBandExtension4")

        ' The roof age bands are kept separate from the wall age bands above, one for the main
        ' roof and one for each of the four extensions.
        objRdData.AgeBandRoof = drSource("AgeBandRoof")
        objRdData.AgeBandRoofExtension = drSource("AgeBandRoofExtension")
        objRdData.AgeBandRoofExtension2 = drSource("AgeBandRoofExtension2")
        objRdData.AgeBandRoofExtension3 = drSource("AgeBandRoofExtension3")
        objRdData.AgeBandRoofExtension4 = drSource("AgeBandRoofExtension4")

        ' These room, chimney and storey counts and the ventilation and terrain types are copied
        ' as stored, with no range check. A zero or negative count passes straight through to the
        ' record.
        objRdData.NoOfOpenChimneys = drSource("NoOfOpenChimneys")
        objRdData.NoOfRooms = drSource("NoOfRooms")
        objRdData.NoOfHeatedRooms = drSource("NoOfHeatedRooms")
        objRdData.ConservatoryType = drSource("ConservatoryType")
        objRdData.VentilationType = drSource("VentilationType")
        objRdData.TerrainType = drSource("TerrainType")
        objRdData.NoOfStoreys = drSource("NoOfStoreys")

        objRdData.NoOfStoreysExtension = drSource("NoOfStoreysExtension")
        objRdData.NoOfStoreysExtension2 = drSource("NoOfStoreysExtension2")
        objRdData.NoOfStoreysExtension3 = drSource("NoOfStoreysExtension3")
        objRdData.NoOfStoreysExtension4 = drSource("NoOfStoreysExtension4")

        ' NoOfLights, NoOfLEL and LELPercentage are each read from their own column. This routine
        ' does not reconcile them, so a percentage that disagrees with the two counts is kept as
        ' given.
        objRdData.NoOfLights = drSource("NoOfLights")
        objRdData.NoOfLEL = drSource("NoOfLEL")
        objRdData.LELPercentage = drSource("LELPercentage")

        objRdData.FixedAirConditioningPresent = drSource("FixedAirConditioningPresent")

        '   Initialise outputs
        objRdData.WallInsulationMain = s_NA
        ' The five alternative-wall construction fields start at s_NA. Only one of them can be
        ' overwritten below, the one named by WallLocationAlt, so the other four keep s_NA; if
        ' WallLocationAlt names none of the five, all five stay s_NA.
        objRdData.WallConstructionAlt = s_NA
        objRdData.WallConstructionExtensionAlt = s_NA
        objRdData.WallConstructionExtension2Alt = s_NA
        objRdData.WallConstructionExtension3Alt = s_NA
        objRdData.WallConstructionExtension4Alt = s_NA

        ' The main wall sets the pattern repeated for every wall block. Construction, insulation
        ' and insulation evidence come from the row. U-value and wall thickness are marked unknown
        ' and zeroed, evidence is s_NA and dry lining is False.
        objRdData.WallConstructionMain = drSource("WallConstructionMain")
        objRdData.WallInsulationMain = drSource("WallInsulationMain")
        objRdData.WallUValueKnownMain = False                               ' Source dataset does not assume known U-values
        objRdData.WallUValueMain = 0
        objRdData.WallUValueEvidenceMain = s_NA
        ' Insulation thickness depends on the insulation type just read. "External" or "Internal",
        ' matched in any letter case, gives DistributionLossSource_Unknown and every other value
        ' gives s_NA. For example, "external" yields DistributionLossSource_Unknown, while "Filled
        ' Cavity" yields s_NA.
        If objRdData.WallInsulationMain = "External" Or objRdData.WallInsulationMain = "Internal" Then
            objRdData.WallInsulationThicknessMain = DistributionLossSource_Unknown
        Else
            objRdData.WallInsulationThicknessMain = s_NA
        End If
        ' Insulation evidence is copied even when the thickness was set to s_NA above. Its value
        ' is not tied to the insulation type in this routine.
        objRdData.WallInsulationEvidenceMain = drSource("WallInsulationEvidenceMain")
        objRdData.WallThicknessKnownMain = False                            ' Source dataset does not assume known wall thickness
        objRdData.WallThicknessMain = 0
        objRdData.WallDryLiningPresentMain = False

        ' Check whether Alt Wall data correspond to the Main Wall data
        If drSource("WallLocationAlt") = "Main Property" Then
            ' Reached only when WallLocationAlt is "Main Property". The shared Alt columns
            ' (WallConstructionAlt, WallInsulationAlt, WallInsulationEvidenceAlt and WallAreaAlt)
            ' then fill the main-property Alt slot, with the same unknown-U-value defaults as the
            ' main wall.
            objRdData.WallConstructionAlt = drSource("WallConstructionAlt")
            objRdData.WallInsulationAlt = drSource("WallInsulationAlt")
            objRdData.WallUValueKnownAlt = False                                ' Source dataset does not assume known U-values
            objRdData.WallUValueAlt = 0
            objRdData.WallUValueEvidenceAlt = s_NA
            If objRdData.WallInsulationAlt = "External" Or objRdData.WallInsulationAlt = "Internal" Then
                objRdData.WallInsulationThicknessAlt = DistributionLossSource_Unknown
            Else
                objRdData.WallInsulationThicknessAlt = s_NA
            End If
            objRdData.WallInsulationEvidenceAlt = drSource("WallInsulationEvidenceAlt")
            objRdData.WallThicknessKnownAlt = False                             ' Source dataset does not assume known wall thickness
            objRdData.WallThicknessAlt = 0
            objRdData.WallDryLiningPresentAlt = False
            ' WallAreaAlt is taken straight from the row. WallShelteredAlt is assigned False only
            ' in this main-property branch; the four extension Alt branches below set no sheltered
            ' flag.
            objRdData.WallAreaAlt = drSource("WallAreaAlt")
            objRdData.WallShelteredAlt = False
        End If

        ' Extension 1 walls repeat the main-wall pattern using the columns suffixed Extension. The
        ' thickness rule for External or Internal insulation is applied to the value just read.
        objRdData.WallConstructionExtension = drSource("WallConstructionExtension")
        objRdData.WallInsulationExtension = drSource("WallInsulationExtension")
        objRdData.WallUValueKnownExtension = False                              ' Source dataset does not assume known U-values
        objRdData.WallUValueExtension = 0
        objRdData.WallUValueEvidenceExtension = s_NA
        If objRdData.WallInsulationExtension = "External" Or objRdData.WallInsulationExtension = "Internal" Then
            objRdData.WallInsulationThicknessExtension = DistributionLossSource_Unknown
        Else
            objRdData.WallInsulationThicknessExtension = s_NA
        End If
        objRdData.WallInsulationEvidenceExtension = drSource("WallInsulationEvidenceExtension")
        objRdData.WallThicknessKnownExtension = False                           ' Source dataset does not assume known wall thickness
        objRdData.WallThicknessExtension = 0
        objRdData.WallDryLiningPresentExtension = False

        ' Check whether Alt Wall data correspond to the Extension Wall data
        If drSource("WallLocationAlt") = "Extension (1)" Then
            ' "Extension (1)" routes the same shared Alt columns into the ExtensionAlt slot
            ' instead. Because WallLocationAlt holds one value, at most one of the five Alt
            ' branches runs for a row. For example, "Extension (1)" leaves WallConstructionAlt at
            ' the s_NA set earlier.
            objRdData.WallConstructionExtensionAlt = drSource("WallConstructionAlt")
            objRdData.WallInsulationExtensionAlt = drSource("WallInsulationAlt")
            objRdData.WallUValueKnownExtensionAlt = False                                   ' Source dataset does not assume known U-values
            objRdData.WallUValueExtensionAlt = 0
            objRdData.WallUValueEvidenceExtensionAlt = s_NA
            If objRdData.WallInsulationExtensionAlt = "External" Or objRdData.WallInsulationExtensionAlt = "Internal" Then
                objRdData.WallInsulationThicknessExtensionAlt = DistributionLossSource_Unknown
            Else
                objRdData.WallInsulationThicknessExtensionAlt = s_NA
            End If
            objRdData.WallInsulationEvidenceExtensionAlt = drSource("WallInsulationEvidenceAlt")
            objRdData.WallThicknessKnownExtensionAlt = False                                ' Source dataset does not assume known wall thickness
            objRdData.WallThicknessExtensionAlt = 0
            objRdData.WallDryLiningPresentExtensionAlt = False
            ' The Alt wall area is copied for this branch exactly as in the main-property branch.
            ' That gives one area per row, which is placed in whichever slot WallLocationAlt
            ' selects.
            objRdData.WallAreaExtensionAlt = drSource("WallAreaAlt")
        End If

        ' Extension 2 walls follow the same pattern using columns suffixed Extension2.
        objRdData.WallConstructionExtension2 = drSource("WallConstructionExtension2")
        objRdData.WallInsulationExtension2 = drSource("WallInsulationExtension2")
        objRdData.WallUValueKnownExtension2 = False                                         ' Source dataset does not assume known U-values
        objRdData.WallUValueExtension2 = 0
        objRdData.WallUValueEvidenceExtension2 = s_NA
        If objRdData.WallInsulationExtension2 = "External" Or objRdData.WallInsulationExtension2 = "Internal" Then
            objRdData.WallInsulationThicknessExtension2 = DistributionLossSource_Unknown
        Else
            objRdData.WallInsulationThicknessExtension2 = s_NA
        End If
        objRdData.WallInsulationEvidenceExtension2 = drSource("WallInsulationEvidenceExtension2")
        objRdData.WallThicknessKnownExtension2 = False                                      ' Source dataset does not assume known wall thickness
        objRdData.WallThicknessExtension2 = 0
        objRdData.WallDryLiningPresentExtension2 = False

        ' Check whether Alt Wall data correspond to the Extension 2 Wall data
        If drSource("WallLocationAlt") = "Extension (2)" Then
            ' "Extension (2)" routes the shared Alt columns into the Extension2Alt fields. For a
            ' row with WallLocationAlt "extension (2)", matched case-insensitively, only these
            ' fields receive the Alt construction, insulation and area.
            objRdData.WallConstructionExtension2Alt = drSource("WallConstructionAlt")
            objRdData.WallInsulationExtension2Alt = drSource("WallInsulationAlt")
            objRdData.WallUValueKnownExtension2Alt = False                                          ' Source dataset does not assume known U-values
            objRdData.WallUValueExtension2Alt = 0
            objRdData.WallUValueEvidenceExtension2Alt = s_NA
            If objRdData.WallInsulationExtension2Alt = "External" Or objRdData.WallInsulationExtension2Alt = "Internal" Then
                objRdData.WallInsulationThicknessExtension2Alt = DistributionLossSource_Unknown
            Else
                objRdData.WallInsulationThicknessExtension2Alt = s_NA
            End If
            objRdData.WallInsulationEvidenceExtension2Alt = drSource("WallInsulationEvidenceAlt")
            objRdData.WallThicknessKnownExtension2Alt = False                                       ' Source dataset does not assume known wall thickness
            objRdData.WallThicknessExtension2Alt = 0
            objRdData.WallDryLiningPresentExtension2Alt = False
            objRdData.WallAreaExtension2Alt = drSource("WallAreaAlt")
        End If

        ' Extension 3 walls follow the same pattern using columns suffixed Extension3.
        objRdData.WallConstructionExtension3 = drSource("WallConstructionExtension3")
        objRdData.WallInsulationExtension3 = drSource("WallInsulationExtension3")
        objRdData.WallUValueKnownExtension3 = False                                         ' Source dataset does not assume known U-values
        objRdData.WallUValueExtension3 = 0
        objRdData.WallUValueEvidenceExtension3 = s_NA
        If objRdData.WallInsulationExtension3 = "External" Or objRdData.WallInsulationExtension3 = "Internal" Then
            objRdData.WallInsulationThicknessExtension3 = DistributionLossSource_Unknown
        Else
            objRdData.WallInsulationThicknessExtension3 = s_NA
        End If
        objRdData.WallInsulationEvidenceExtension3 = drSource("WallInsulationEvidenceExtension3")
        objRdData.WallThicknessKnownExtension3 = False                                      ' Source dataset does not assume known wall thickness
        objRdData.WallThicknessExtension3 = 0
        objRdData.WallDryLiningPresentExtension3 = False

        ' Check whether Alt Wall data correspond to the Extension 3 Wall data
        If drSource("WallLocationAlt") = "Extension (3)" Then
            ' "Extension (3)" routes the shared Alt columns into the Extension3Alt fields. The
            ' insulation-thickness rule is applied to the copied WallInsulationAlt value.
            objRdData.WallConstructionExtension3Alt = drSource("WallConstructionAlt")
            objRdData.WallInsulationExtension3Alt = drSource("WallInsulationAlt")
            objRdData.WallUValueKnownExtension3Alt = False                                          ' Source dataset does not assume known U-values
            objRdData.WallUValueExtension3Alt = 0
            objRdData.WallUValueEvidenceExtension3Alt = s_NA
            If objRdData.WallInsulationExtension3Alt = "External" Or objRdData.WallInsulationExtension3Alt = "Internal" Then
                objRdData.WallInsulationThicknessExtension3Alt = DistributionLossSource_Unknown
            Else
                objRdData.WallInsulationThicknessExtension3Alt = s_NA
            End If
            objRdData.WallInsulationEvidenceExtension3Alt = drSource("WallInsulationEvidenceAlt")
            objRdData.WallThicknessKnownExtension3Alt = False                                       ' Source dataset does not assume known wall thickness
            objRdData.WallThicknessExtension3Alt = 0
            objRdData.WallDryLiningPresentExtension3Alt = False
            objRdData.WallAreaExtension3Alt = drSource("WallAreaAlt")
        End If

        ' Extension 4 walls follow the same pattern using columns suffixed Extension4, the last
        ' extension the source columns provide.
        objRdData.WallConstructionExtension4 = drSource("WallConstructionExtension4")
        objRdData.WallInsulationExtension4 = drSource("WallInsulationExtension4")
        objRdData.WallUValueKnownExtension4 = False                                         ' Source dataset does not assume known U-values
        objRdData.WallUValueExtension4 = 0
        objRdData.WallUValueEvidenceExtension4 = s_NA
        If objRdData.WallInsulationExtension4 = "External" Or objRdData.WallInsulationExtension4 = "Internal" Then
            objRdData.WallInsulationThicknessExtension4 = DistributionLossSource_Unknown
        Else
            objRdData.WallInsulationThicknessExtension4 = s_NA
        End If
        objRdData.WallInsulationEvidenceExtension4 = drSource("WallInsulationEvidenceExtension4")
        objRdData.WallThicknessKnownExtension4 = False                                      ' Source dataset does not assume known wall thickness
        objRdData.WallThicknessExtension4 = 0
        objRdData.WallDryLiningPresentExtension4 = False

        ' Check whether Alt Wall data correspond to the Extension 4 Wall data
        If drSource("WallLocationAlt") = "Extension (4)" Then
            ' "Extension (4)" is the last routing case. If WallLocationAlt matches none of the
            ' five strings, the Alt columns are read only by the comparisons and no Alt wall data
            ' is stored.
            objRdData.WallConstructionExtension4Alt = drSource("WallConstructionAlt")
            objRdData.WallInsulationExtension4Alt = drSource("WallInsulationAlt")
            objRdData.WallUValueKnownExtension4Alt = False                                          ' Source dataset does not assume known U-values
            objRdData.WallUValueExtension4Alt = 0
            objRdData.WallUValueEvidenceExtension4Alt = s_NA
            If objRdData.WallInsulationExtension4Alt = "External" Or objRdData.WallInsulationExtension4Alt = "Internal" Then
                objRdData.WallInsulationThicknessExtension4Alt = DistributionLossSource_Unknown
            Else
                objRdData.WallInsulationThicknessExtension4Alt = s_NA
            End If
            objRdData.WallInsulationEvidenceExtension4Alt = drSource("WallInsulationEvidenceAlt")
            objRdData.WallThicknessKnownExtension4Alt = False                                       ' Source dataset does not assume known wall thickness
            objRdData.WallThicknessExtension4Alt = 0
            objRdData.WallDryLiningPresentExtension4Alt = False
            objRdData.WallAreaExtension4Alt = drSource("WallAreaAlt")
        End If

        '   Double-glazing:
        objRdData.WindowAreaMain = drSource("WindowAreaMain")
        ' DoubleGlazingMultipleMain is read here and used as a Boolean in the window loop. It must
        ' be assigned before the loop runs, because it helps decide each window's orientation.
        objRdData.DoubleGlazingMultipleMain = drSource("DoubleGlazingMultipleMain")
        objRdData.DoubleGlazingPercentageMain = drSource("DoubleGlazingPercentageMain")
        objRdData.DoubleGlazingValuesKnown = False                              ' Source dataset does not assume known U-values
        objRdData.DoubleGlazingUValue = 0
        objRdData.DoubleGlazingGValue = 0
        objRdData.DoubleGlazingSource = s_NA
        objRdData.DoubleGlazingTypeMain = drSource("DoubleGlazingTypeMain")
        ' If the row leaves DoubleGlazingTypeMain as Nothing, it is replaced with s_NA. Code
        ' reading the record then sees the same marker used for the other unset text fields.
        If objRdData.DoubleGlazingTypeMain = Nothing Then
            objRdData.DoubleGlazingTypeMain = s_NA
        End If
        ' The installation value is copied unchanged, and it is not compared against the glazing
        ' type in this routine.
        objRdData.DoubleGlazingInstalledMain = drSource("DoubleGlazingInstalledMain")

        ' Windows Details
        For intLoop = 1 To 12
            ' This loop handles windows 1 to 12. In each pass pSelectedIndex is set first, then
            ' every p-prefixed window property for that pass. That order must be kept if the loop
            ' body is changed.
            objRdData.pSelectedIndex = intLoop
            ' The column name is built by appending the loop number, so columns WindowLocation1
            ' through WindowLocation12 must all exist. The same holds for WindowType, WindowArea
            ' and Rooflight.
            objRdData.pWindowLocation = drSource("WindowLocation" & CStr(intLoop))
            ' Or evaluates every operand, and the Boolean multiple-glazing flag is combined with
            ' two case-insensitive string tests. For example, WindowAreaMain "Typical" with the
            ' flag False gives s_NA for all twelve windows. "much greater than typical", or the
            ' flag True, gives "West" for all twelve.
            If objRdData.WindowAreaMain = "Much Less than Typical" Or objRdData.WindowAreaMain = "Much Greater than Typical" Or _
               objRdData.DoubleGlazingMultipleMain Then
                objRdData.pWindowOrientation = "West"
            Else
                objRdData.pWindowOrientation = s_NA
            End If
            ' Each window is marked as having no known glazing U-value or g-value, and the source
            ' is set to s_NA. This matches the whole-dwelling glazing defaults set above.
            objRdData.pDoubleGlazingValuesKnown = False                 ' Source dataset does not assume known U-values
            objRdData.pDoubleGlazingUValue = 0
            objRdData.pDoubleGlazingGValue = 0
            objRdData.pDoubleGlazingSource = s_NA
            ' Type, area and rooflight are copied per window without checks. A window slot the
            ' source leaves empty is still read and assigned.
            objRdData.pWindowType = drSource("WindowType" & CStr(intLoop))
            objRdData.pWindowArea = drSource("WindowArea" & CStr(intLoop))
            objRdData.pRooflight = drSource("Rooflight" & CStr(intLoop))
        Next

        ' Draught stripping and all door fields are set to zero or s_NA rather than read. This
        ' routine gives every record zero doors and zero insulated doors.
        objRdData.PercentDraughtStripped = 0
        objRdData.NoOfDoors = 0
        objRdData.NoOfInsulatedDoors = 0
        objRdData.DoorsUValue = 0
        objRdData.DoorsInsulationEvidence = s_NA

        ' The main ground floor reads type, construction and insulation from the row, with the
        ' U-value unknown and zero and its evidence s_NA.
        objRdData.GroundFloorType = drSource("GroundFloorType")
        objRdData.GroundFloorConstruction = drSource("GroundFloorConstruction")
        objRdData.GroundFloorInsulation = drSource("GroundFloorInsulation")
        objRdData.GroundFloorUValueKnown = False                            ' Source dataset does not assume known U-values
        objRdData.GroundFloorUValue = 0
        objRdData.GroundFloorUValueEvidence = s_NA
        ' "Retro Fitted", matched in any letter case, sets the thickness to
        ' DistributionLossSource_Unknown and every other insulation value gives s_NA. The same
        ' rule is repeated for each extension floor below.
        If objRdData.GroundFloorInsulation = "Retro Fitted" Then
            objRdData.GroundFloorInsulationThickness = DistributionLossSource_Unknown
        Else
            objRdData.GroundFloorInsulationThickness = s_NA
        End If

        ' Insulation evidence is copied separately from the thickness decision. It is stored even
        ' when the thickness was set to s_NA.
        objRdData.GroundFloorInsulationEvidence = drSource("GroundFloorInsulationEvidence")

        ' An exposed floor is recorded only when FirstFloorType is not s_NA and FirstFloorArea is
        ' strictly greater than GroundFloorArea. And evaluates both sides, so both area columns
        ' are always read. For example, ground 48 and first 62.5 gives ExposedFloorLevel 1; equal
        ' areas skip the block.
        If drSource("FirstFloorType") <> s_NA And drSource("FirstFloorArea") > drSource("GroundFloorArea") Then
            objRdData.ExposedFloorLevel = 1
            objRdData.ExposedFloorType = drSource("FirstFloorType")
            ' "Above Unheated Space" or "Fully Exposed" sets ExposedFloorInsulation to
            ' DistributionLossSource_Unknown, and any other first-floor type gives s_NA. When the
            ' block is skipped, no exposed-floor field is assigned here.
            If objRdData.ExposedFloorType = "Above Unheated Space" Or objRdData.ExposedFloorType = "Fully Exposed" Then
                objRdData.ExposedFloorInsulation = DistributionLossSource_Unknown
            Else
                objRdData.ExposedFloorInsulation = s_NA
            End If
            objRdData.ExposedFloorInsulationEvidence = s_NA
            objRdData.ExposedFloorUValueKnown = False           ' Source dataset does not assume known U-values
            objRdData.ExposedFloorUValue = 0
            objRdData.ExposedFloorUValueEvidence = s_NA
        End If

        ' Extension 1 ground floor repeats the main ground-floor pattern using columns suffixed
        ' Extension.
        objRdData.GroundFloorTypeExtension = drSource("GroundFloorTypeExtension")
        objRdData.GroundFloorConstructionExtension = drSource("GroundFloorConstructionExtension")
        objRdData.GroundFloorInsulationExtension = drSource("GroundFloorInsulationExtension")
        objRdData.GroundFloorUValueKnownExtension = False               ' Source dataset does not assume known U-values
        objRdData.GroundFloorUValueExtension = 0
        objRdData.GroundFloorUValueEvidenceExtension = s_NA
        If objRdData.GroundFloorInsulationExtension = "Retro Fitted" Then
            objRdData.GroundFloorInsulationThicknessExtension = DistributionLossSource_Unknown
        Else
            objRdData.GroundFloorInsulationThicknessExtension = s_NA
        End If

        objRdData.GroundFloorInsulationEvidenceExtension = drSource("GroundFloorInsulationEvidenceExtension")

        '   Extension 2
        objRdData.GroundFloorTypeExtension2 = drSource("GroundFloorTypeExtension2")
        ' Extension 2 ground floor uses the same pattern. There is no per-line note here about
        ' unknown U-values, but the same False and zero defaults apply.
        objRdData.GroundFloorConstructionExtension2 = drSource("GroundFloorConstructionExtension2")
        objRdData.GroundFloorInsulationExtension2 = drSource("GroundFloorInsulationExtension2")
        objRdData.GroundFloorUValueKnownExtension2 = False
        objRdData.GroundFloorUValueExtension2 = 0
        objRdData.GroundFloorUValueEvidenceExtension2 = s_NA
        If objRdData.GroundFloorInsulationExtension2 = "Retro Fitted" Then
            objRdData.GroundFloorInsulationThicknessExtension2 = DistributionLossSource_Unknown
        Else
            objRdData.GroundFloorInsulationThicknessExtension2 = s_NA
        End If

        objRdData.GroundFloorInsulationEvidenceExtension2 = drSource("GroundFloorInsulationEvidenceExtension2")

        '   Extension 3
        objRdData.GroundFloorTypeExtension3 = drSource("GroundFloorTypeExtension3")
        ' Extension 3 ground floor uses the same pattern with columns suffixed Extension3.
        objRdData.GroundFloorConstructionExtension3 = drSource("GroundFloorConstructionExtension3")
        objRdData.GroundFloorInsulationExtension3 = drSource("GroundFloorInsulationExtension3")
        objRdData.GroundFloorUValueKnownExtension3 = False
        objRdData.GroundFloorUValueExtension3 = 0
        objRdData.GroundFloorUValueEvidenceExtension3 = s_NA
        If objRdData.GroundFloorInsulationExtension3 = "Retro Fitted" Then
            objRdData.GroundFloorInsulationThicknessExtension3 = DistributionLossSource_Unknown
        Else
            objRdData.GroundFloorInsulationThicknessExtension3 = s_NA
        End If

        objRdData.GroundFloorInsulationEvidenceExtension3 = drSource("GroundFloorInsulationEvidenceExtension3")

        '   Extension 4
        objRdData.GroundFloorTypeExtension4 = drSource("GroundFloorTypeExtension4")
        ' Extension 4 ground floor uses the same pattern with columns suffixed Extension4.
        objRdData.GroundFloorConstructionExtension4 = drSource("GroundFloorConstructionExtension4")
        objRdData.GroundFloorInsulationExtension4 = drSource("GroundFloorInsulationExtension4")
        objRdData.GroundFloorUValueKnownExtension4 = False
        objRdData.GroundFloorUValueExtension4 = 0
        objRdData.GroundFloorUValueEvidenceExtension4 = s_NA
        If objRdData.GroundFloorInsulationExtension4 = "Retro Fitted" Then
            objRdData.GroundFloorInsulationThicknessExtension4 = DistributionLossSource_Unknown
        Else
            objRdData.GroundFloorInsulationThicknessExtension4 = s_NA
        End If

        objRdData.GroundFloorInsulationEvidenceExtension4 = drSource("GroundFloorInsulationEvidenceExtension4")

        '   Roof details
        objRdData.RoofConstructionMain = drSource("RoofConstructionMain")
        ' Roof access and insulation type are copied, while the roof U-value is marked unknown and
        ' zeroed with s_NA evidence.
        objRdData.RoofAccessMain = drSource("RoofAccessMain")
        objRdData.RoofInsulationTypeMain = drSource("RoofInsulationTypeMain")
        objRdData.RoofUValueKnownMain = False               ' Source dataset does not assume known U-values
        objRdData.RoofUValueMain = 0
        objRdData.RoofUValueEvidenceMain = s_NA
        ' Unlike walls and floors, roof insulation thickness is copied straight from the row
        ' rather than derived from the insulation type. Extra insulation and evidence are copied
        ' the same way.
        objRdData.RoofInsulationThicknessMain = drSource("RoofInsulationThicknessMain")
        objRdData.RoofInsulationExtraMain = drSource("RoofInsulationExtraMain")
        objRdData.RoofInsulationEvidenceMain = drSource("RoofInsulationEvidenceMain")

        ' Extension 1 roof follows the main-roof pattern. Thickness comes directly from
        ' RoofInsulationThicknessExtension.
        objRdData.RoofConstructionExtension = drSource("RoofConstructionExtension")
        objRdData.RoofAccessExtension = drSource("RoofAccessExtension")
        objRdData.RoofInsulationTypeExtension = drSource("RoofInsulationTypeExtension")
        objRdData.RoofUValueKnownExtension = False           ' Source dataset does not assume known U-values
        objRdData.RoofUValueExtension = 0
        objRdData.RoofUValueEvidenceExtension = s_NA
        objRdData.RoofInsulationThicknessExtension = drSource("RoofInsulationThicknessExtension")
        objRdData.RoofInsulationExtraExtension = drSource("RoofInsulationExtraExtension")
        objRdData.RoofInsulationEvidenceExtension = drSource("RoofInsulationEvidenceExtension")

        '   Extension 2
        objRdData.RoofConstructionExtension2 = drSource("RoofConstructionExtension2")
        ' Extension 2 roof uses the same column pattern with suffix Extension2.
        objRdData.RoofAccessExtension2 = drSource("RoofAccessExtension2")
        objRdData.RoofInsulationTypeExtension2 = drSource("RoofInsulationTypeExtension2")
        objRdData.RoofUValueKnownExtension2 = False           ' Source dataset does not assume known U-values
        objRdData.RoofUValueExtension2 = 0
        objRdData.RoofUValueEvidenceExtension2 = s_NA
        objRdData.RoofInsulationThicknessExtension2 = drSource("RoofInsulationThicknessExtension2")
        objRdData.RoofInsulationExtraExtension2 = drSource("RoofInsulationExtraExtension2")
        objRdData.RoofInsulationEvidenceExtension2 = drSource("RoofInsulationEvidenceExtension2")

        '   Extension 3
        objRdData.RoofConstructionExtension3 = drSource("RoofConstructionExtension3")
        ' Extension 3 roof uses the same column pattern with suffix Extension3.
        objRdData.RoofAccessExtension3 = drSource("RoofAccessExtension3")
        objRdData.RoofInsulationTypeExtension3 = drSource("RoofInsulationTypeExtension3")
        objRdData.RoofUValueKnownExtension3 = False           ' Source dataset does not assume known U-values
        objRdData.RoofUValueExtension3 = 0
        objRdData.RoofUValueEvidenceExtension3 = s_NA
        objRdData.RoofInsulationThicknessExtension3 = drSource("RoofInsulationThicknessExtension3")
        objRdData.RoofInsulationExtraExtension3 = drSource("RoofInsulationExtraExtension3")
        objRdData.RoofInsulationEvidenceExtension3 = drSource("RoofInsulationEvidenceExtension3")

        '   Extension 4
        objRdData.RoofConstructionExtension4 = drSource("RoofConstructionExtension4")
        ' Extension 4 roof uses the same column pattern with suffix Extension4.
        objRdData.RoofAccessExtension4 = drSource("RoofAccessExtension4")
        objRdData.RoofInsulationTypeExtension4 = drSource("RoofInsulationTypeExtension4")
        objRdData.RoofUValueKnownExtension4 = False           ' Source dataset does not assume known U-values
        objRdData.RoofUValueExtension4 = 0
        objRdData.RoofUValueEvidenceExtension4 = s_NA
        objRdData.RoofInsulationThicknessExtension4 = drSource("RoofInsulationThicknessExtension4")
        objRdData.RoofInsulationExtraExtension4 = drSource("RoofInsulationExtraExtension4")
        objRdData.RoofInsulationEvidenceExtension4 = drSource("RoofInsulationEvidenceExtension4")

        '   Old-style Rooms-in-Roof
        objRdData.RoomsInRoofInsulationTypeMain = drSource("RoomsInRoofInsulationTypeMain")
        ' The old-style rooms-in-roof values are copied, namely insulation type, roof and wall
        ' insulation thickness, evidence and RoofFloorArea. The detailed element fields below are
        ' not in the row.
        objRdData.RoomsInRoofInsulationThicknessMain = drSource("RoomsInRoofInsulationThicknessMain")
        objRdData.RoomsInRoofWallInsulationThicknessMain = drSource("RoomsInRoofWallInsulationThicknessMain")
        objRdData.RoomsInRoofInsulationEvidenceMain = drSource("RoomsInRoofInsulationEvidenceMain")
        objRdData.RoofFloorArea = drSource("RoofFloorArea")

        ' Rooms in roof are marked not connected and not known. All eight area fields and all
        ' eight U-value fields (two each of ceiling, slope, stud and gable) are then set to zero.
        objRdData.RoomsInRoofConnectedMain = False              ' Source dataset does not assume connected
        objRdData.RoomsInRoofKnownMain = False                  ' Source dataset does not assume known
        objRdData.RoomsInRoofUValueEvidenceMain = s_NA
        objRdData.RoomsInRoofCeilingArea1Main = 0
        objRdData.RoomsInRoofCeilingArea2Main = 0
        objRdData.RoomsInRoofSlopeArea1Main = 0
        objRdData.RoomsInRoofSlopeArea2Main = 0
        objRdData.RoomsInRoofStudArea1Main = 0
        objRdData.RoomsInRoofStudArea2Main = 0
        objRdData.RoomsInRoofGableArea1Main = 0
        objRdData.RoomsInRoofGableArea2Main = 0
        objRdData.RoomsInRoofCeilingUValue1Main = 0
        objRdData.RoomsInRoofCeilingUValue2Main = 0
        objRdData.RoomsInRoofSlopeUValue1Main = 0
        objRdData.RoomsInRoofSlopeUValue2Main = 0
        objRdData.RoomsInRoofStudUValue1Main = 0
        objRdData.RoomsInRoofStudUValue2Main = 0
        objRdData.RoomsInRoofGableUValue1Main = 0
        objRdData.RoomsInRoofGableUValue2Main = 0

        '   Extension 1
        objRdData.RoomsInRoofInsulationTypeExtension = drSource("RoomsInRoofInsulationTypeExtension")
        ' Extension 1 rooms in roof copy the same five source columns, each suffixed Extension.
        objRdData.RoomsInRoofInsulationThicknessExtension = drSource("RoomsInRoofInsulationThicknessExtension")
        objRdData.RoomsInRoofWallInsulationThicknessExtension = drSource("RoomsInRoofWallInsulationThicknessExtension")
        objRdData.RoomsInRoofInsulationEvidenceExtension = drSource("RoomsInRoofInsulationEvidenceExtension")
        objRdData.RoofFloorAreaExtension = drSource("RoofFloorAreaExtension")

        ' The same not-connected, not-known and all-zero defaults are applied to the extension 1
        ' element areas and U-values.
        objRdData.RoomsInRoofConnectedExtension = False         ' Source dataset does not assume connected
        objRdData.RoomsInRoofKnownExtension = False             ' Source dataset does not assume known
        objRdData.RoomsInRoofUValueEvidenceExtension = s_NA
        objRdData.RoomsInRoofCeilingArea1Extension = 0
        objRdData.RoomsInRoofCeilingArea2Extension = 0
        objRdData.RoomsInRoofSlopeArea1Extension = 0
        objRdData.RoomsInRoofSlopeArea2Extension = 0
        objRdData.RoomsInRoofStudArea1Extension = 0
        objRdData.RoomsInRoofStudArea2Extension = 0
        objRdData.RoomsInRoofGableArea1Extension = 0
        objRdData.RoomsInRoofGableArea2Extension = 0
        objRdData.RoomsInRoofCeilingUValue1Extension = 0
        objRdData.RoomsInRoofCeilingUValue2Extension = 0
        objRdData.RoomsInRoofSlopeUValue1Extension = 0
        objRdData.RoomsInRoofSlopeUValue2Extension = 0
        objRdData.RoomsInRoofStudUValue1Extension = 0
        objRdData.RoomsInRoofStudUValue2Extension = 0
        objRdData.RoomsInRoofGableUValue1Extension = 0
        objRdData.RoomsInRoofGableUValue2Extension = 0

        '   Extension 2
        objRdData.RoomsInRoofInsulationTypeExtension2 = drSource("RoomsInRoofInsulationTypeExtension2")
        ' Extension 2 rooms in roof copy five columns and then take the same zero defaults.
        objRdData.RoomsInRoofInsulationThicknessExtension2 = drSource("RoomsInRoofInsulationThicknessExtension2")
        objRdData.RoomsInRoofWallInsulationThicknessExtension2 = drSource("RoomsInRoofWallInsulationThicknessExtension2")
        objRdData.RoomsInRoofInsulationEvidenceExtension2 = drSource("RoomsInRoofInsulationEvidenceExtension2")
        objRdData.RoofFloorAreaExtension2 = drSource("RoofFloorAreaExtension2")

        objRdData.RoomsInRoofConnectedExtension2 = False             ' Source dataset does not assume connected
        objRdData.RoomsInRoofKnownExtension2 = False                 ' Source dataset does not assume known
        objRdData.RoomsInRoofUValueEvidenceExtension2 = s_NA
        objRdData.RoomsInRoofCeilingArea1Extension2 = 0
        objRdData.RoomsInRoofCeilingArea2Extension2 = 0
        objRdData.RoomsInRoofSlopeArea1Extension2 = 0
        objRdData.RoomsInRoofSlopeArea2Extension2 = 0
        objRdData.RoomsInRoofStudArea1Extension2 = 0
        objRdData.RoomsInRoofStudArea2Extension2 = 0
        objRdData.RoomsInRoofGableArea1Extension2 = 0
        objRdData.RoomsInRoofGableArea2Extension2 = 0
        objRdData.RoomsInRoofCeilingUValue1Extension2 = 0
        objRdData.RoomsInRoofCeilingUValue2Extension2 = 0
        objRdData.RoomsInRoofSlopeUValue1Extension2 = 0
        objRdData.RoomsInRoofSlopeUValue2Extension2 = 0
        objRdData.RoomsInRoofStudUValue1Extension2 = 0
        objRdData.RoomsInRoofStudUValue2Extension2 = 0
        objRdData.RoomsInRoofGableUValue1Extension2 = 0
        objRdData.RoomsInRoofGableUValue2Extension2 = 0

        '   Extension 3
        objRdData.RoomsInRoofInsulationTypeExtension3 = drSource("RoomsInRoofInsulationTypeExtension3")
        ' Extension 3 rooms in roof copy five columns and then take the same zero defaults.
        objRdData.RoomsInRoofInsulationThicknessExtension3 = drSource("RoomsInRoofInsulationThicknessExtension3")
        objRdData.RoomsInRoofWallInsulationThicknessExtension3 = drSource("RoomsInRoofWallInsulationThicknessExtension3")
        objRdData.RoomsInRoofInsulationEvidenceExtension3 = drSource("RoomsInRoofInsulationEvidenceExtension3")
        objRdData.RoofFloorAreaExtension3 = drSource("RoofFloorAreaExtension3")

        objRdData.RoomsInRoofConnectedExtension3 = False            ' Source dataset does not assume connected
        objRdData.RoomsInRoofKnownExtension3 = False                ' Source dataset does not assume known
        objRdData.RoomsInRoofUValueEvidenceExtension3 = s_NA
        objRdData.RoomsInRoofCeilingArea1Extension3 = 0
        objRdData.RoomsInRoofCeilingArea2Extension3 = 0
        objRdData.RoomsInRoofSlopeArea1Extension3 = 0
        objRdData.RoomsInRoofSlopeArea2Extension3 = 0
        objRdData.RoomsInRoofStudArea1Extension3 = 0
        objRdData.RoomsInRoofStudArea2Extension3 = 0
        objRdData.RoomsInRoofGableArea1Extension3 = 0
        objRdData.RoomsInRoofGableArea2Extension3 = 0
        objRdData.RoomsInRoofCeilingUValue1Extension3 = 0
        objRdData.RoomsInRoofCeilingUValue2Extension3 = 0
        objRdData.RoomsInRoofSlopeUValue1Extension3 = 0
        objRdData.RoomsInRoofSlopeUValue2Extension3 = 0
        objRdData.RoomsInRoofStudUValue1Extension3 = 0
        objRdData.RoomsInRoofStudUValue2Extension3 = 0
        objRdData.RoomsInRoofGableUValue1Extension3 = 0
        objRdData.RoomsInRoofGableUValue2Extension3 = 0

        '   Extension 4
        objRdData.RoomsInRoofInsulationTypeExtension4 = drSource("RoomsInRoofInsulationTypeExtension4")
        ' Extension 4 rooms in roof copy five columns and then take the same zero defaults.
        objRdData.RoomsInRoofInsulationThicknessExtension4 = drSource("RoomsInRoofInsulationThicknessExtension4")
        objRdData.RoomsInRoofWallInsulationThicknessExtension4 = drSource("RoomsInRoofWallInsulationThicknessExtension4")
        objRdData.RoomsInRoofInsulationEvidenceExtension4 = drSource("RoomsInRoofInsulationEvidenceExtension4")
        objRdData.RoofFloorAreaExtension4 = drSource("RoofFloorAreaExtension4")

        objRdData.RoomsInRoofConnectedExtension4 = False            ' Source dataset does not assume connected
        objRdData.RoomsInRoofKnownExtension4 = False                ' Source dataset does not assume known
        objRdData.RoomsInRoofUValueEvidenceExtension4 = s_NA
        objRdData.RoomsInRoofCeilingArea1Extension4 = 0
        objRdData.RoomsInRoofCeilingArea2Extension4 = 0
        objRdData.RoomsInRoofSlopeArea1Extension4 = 0
        objRdData.RoomsInRoofSlopeArea2Extension4 = 0
        objRdData.RoomsInRoofStudArea1Extension4 = 0
        objRdData.RoomsInRoofStudArea2Extension4 = 0
        objRdData.RoomsInRoofGableArea1Extension4 = 0
        objRdData.RoomsInRoofGableArea2Extension4 = 0
        objRdData.RoomsInRoofCeilingUValue1Extension4 = 0
        objRdData.RoomsInRoofCeilingUValue2Extension4 = 0
        objRdData.RoomsInRoofSlopeUValue1Extension4 = 0
        objRdData.RoomsInRoofSlopeUValue2Extension4 = 0
        objRdData.RoomsInRoofStudUValue1Extension4 = 0
        objRdData.RoomsInRoofStudUValue2Extension4 = 0
        objRdData.RoomsInRoofGableUValue1Extension4 = 0
        objRdData.RoomsInRoofGableUValue2Extension4 = 0

        ' DimensionType is copied as stored and is not used to convert any of the dimensions that
        ' follow.
        objRdData.DimensionType = drSource("DimensionType")

        ' Area, height and perimeter are read for eight levels, ground through seventh, for the
        ' main part. All twenty-four columns must exist even when the dwelling has fewer storeys.
        objRdData.GroundFloorArea = drSource("GroundFloorArea")
        objRdData.GroundFloorHeight = drSource("GroundFloorHeight")
        objRdData.GroundFloorPerimeter = drSource("GroundFloorPerimeter")

        objRdData.FirstFloorArea = drSource("FirstFloorArea")
        objRdData.FirstFloorHeight = drSource("FirstFloorHeight")
        objRdData.FirstFloorPerimeter = drSource("FirstFloorPerimeter")

        objRdData.SecondFloorArea = drSource("SecondFloorArea")
        objRdData.SecondFloorHeight = drSource("SecondFloorHeight")
        objRdData.SecondFloorPerimeter = drSource("SecondFloorPerimeter")

        objRdData.ThirdFloorArea = drSource("ThirdFloorArea")
        objRdData.ThirdFloorHeight = drSource("ThirdFloorHeight")
        objRdData.ThirdFloorPerimeter = drSource("ThirdFloorPerimeter")

        objRdData.FourthFloorArea = drSource("FourthFloorArea")
        objRdData.FourthFloorHeight = drSource("FourthFloorHeight")
        objRdData.FourthFloorPerimeter = drSource("FourthFloorPerimeter")

        objRdData.FifthFloorArea = drSource("FifthFloorArea")
        objRdData.FifthFloorHeight = drSource("FifthFloorHeight")
        objRdData.FifthFloorPerimeter = drSource("FifthFloorPerimeter")

        objRdData.SixthFloorArea = drSource("SixthFloorArea")
        objRdData.SixthFloorHeight = drSource("SixthFloorHeight")
        objRdData.SixthFloorPerimeter = drSource("SixthFloorPerimeter")

        objRdData.SeventhFloorArea = drSource("SeventhFloorArea")
        objRdData.SeventhFloorHeight = drSource("SeventhFloorHeight")
        objRdData.SeventhFloorPerimeter = drSource("SeventhFloorPerimeter")

        '   Extension 1
        objRdData.GroundFloorAreaExtension = drSource("GroundFloorAreaExtension")
        ' Extension 1 dimensions follow the same eight-level pattern using columns suffixed
        ' Extension. The same holds for extensions 2 to 4 below, which makes ninety-six dimension
        ' columns in all.
        objRdData.GroundFloorHeightExtension = drSource("GroundFloorHeightExtension")
        objRdData.GroundFloorPerimeterExtension = drSource("GroundFloorPerimeterExtension")

        objRdData.FirstFloorAreaExtension = drSource("FirstFloorAreaExtension")
        objRdData.FirstFloorHeightExtension = drSource("FirstFloorHeightExtension")
        objRdData.FirstFloorPerimeterExtension = drSource("FirstFloorPerimeterExtension")

        objRdData.SecondFloorAreaExtension = drSource("SecondFloorAreaExtension")
        objRdData.SecondFloorHeightExtension = drSource("SecondFloorHeightExtension")
        objRdData.SecondFloorPerimeterExtension = drSource("SecondFloorPerimeterExtension")

        objRdData.ThirdFloorAreaExtension = drSource("ThirdFloorAreaExtension")
        objRdData.ThirdFloorHeightExtension = drSource("ThirdFloorHeightExtension")
        objRdData.ThirdFloorPerimeterExtension = drSource("ThirdFloorPerimeterExtension")

        objRdData.FourthFloorAreaExtension = drSource("FourthFloorAreaExtension")
        objRdData.FourthFloorHeightExtension = drSource("FourthFloorHeightExtension")
        objRdData.FourthFloorPerimeterExtension = drSource("FourthFloorPerimeterExtension")

        objRdData.FifthFloorAreaExtension = drSource("FifthFloorAreaExtension")
        objRdData.FifthFloorHeightExtension = drSource("FifthFloorHeightExtension")
        objRdData.FifthFloorPerimeterExtension = drSource("FifthFloorPerimeterExtension")

        objRdData.SixthFloorAreaExtension = drSource("SixthFloorAreaExtension")
        objRdData.SixthFloorHeightExtension = drSource("SixthFloorHeightExtension")
        objRdData.SixthFloorPerimeterExtension = drSource("SixthFloorPerimeterExtension")

        objRdData.SeventhFloorAreaExtension = drSource("SeventhFloorAreaExtension")
        objRdData.SeventhFloorHeightExtension = drSource("SeventhFloorHeightExtension")
        objRdData.SeventhFloorPerimeterExtension = drSource("SeventhFloorPerimeterExtension")

        '   Extension 2
        objRdData.GroundFloorAreaExtension2 = drSource("GroundFloorAreaExtension2")
        ' Extension 2 dimensions, read level by level as for the main part.
        objRdData.GroundFloorHeightExtension2 = drSource("GroundFloorHeightExtension2")
        objRdData.GroundFloorPerimeterExtension2 = drSource("GroundFloorPerimeterExtension2")

        objRdData.FirstFloorAreaExtension2 = drSource("FirstFloorAreaExtension2")
        objRdData.FirstFloorHeightExtension2 = drSource("FirstFloorHeightExtension2")
        objRdData.FirstFloorPerimeterExtension2 = drSource("FirstFloorPerimeterExtension2")

        objRdData.SecondFloorAreaExtension2 = drSource("SecondFloorAreaExtension2")
        objRdData.SecondFloorHeightExtension2 = drSource("SecondFloorHeightExtension2")
        objRdData.SecondFloorPerimeterExtension2 = drSource("SecondFloorPerimeterExtension2")

        objRdData.ThirdFloorAreaExtension2 = drSource("ThirdFloorAreaExtension2")
        objRdData.ThirdFloorHeightExtension2 = drSource("ThirdFloorHeightExtension2")
        objRdData.ThirdFloorPerimeterExtension2 = drSource("ThirdFloorPerimeterExtension2")

        objRdData.FourthFloorAreaExtension2 = drSource("FourthFloorAreaExtension2")
        objRdData.FourthFloorHeightExtension2 = drSource("FourthFloorHeightExtension2")
        objRdData.FourthFloorPerimeterExtension2 = drSource("FourthFloorPerimeterExtension2")

        objRdData.FifthFloorAreaExtension2 = drSource("FifthFloorAreaExtension2")
        objRdData.FifthFloorHeightExtension2 = drSource("FifthFloorHeightExtension2")
        objRdData.FifthFloorPerimeterExtension2 = drSource("FifthFloorPerimeterExtension2")

        objRdData.SixthFloorAreaExtension2 = drSource("SixthFloorAreaExtension2")
        objRdData.SixthFloorHeightExtension2 = drSource("SixthFloorHeightExtension2")
        objRdData.SixthFloorPerimeterExtension2 = drSource("SixthFloorPerimeterExtension2")

        objRdData.SeventhFloorAreaExtension2 = drSource("SeventhFloorAreaExtension2")
        objRdData.SeventhFloorHeightExtension2 = drSource("SeventhFloorHeightExtension2")
        objRdData.SeventhFloorPerimeterExtension2 = drSource("SeventhFloorPerimeterExtension2")

        '   Extension 3
        objRdData.GroundFloorAreaExtension3 = drSource("GroundFloorAreaExtension3")
        ' Extension 3 dimensions, read level by level as for the main part.
        objRdData.GroundFloorHeightExtension3 = drSource("GroundFloorHeightExtension3")
        objRdData.GroundFloorPerimeterExtension3 = drSource("GroundFloorPerimeterExtension3")

        objRdData.FirstFloorAreaExtension3 = drSource("FirstFloorAreaExtension3")
        objRdData.FirstFloorHeightExtension3 = drSource("FirstFloorHeightExtension3")
        objRdData.FirstFloorPerimeterExtension3 = drSource("FirstFloorPerimeterExtension3")

        objRdData.SecondFloorAreaExtension3 = drSource("SecondFloorAreaExtension3")
        objRdData.SecondFloorHeightExtension3 = drSource("SecondFloorHeightExtension3")
        objRdData.SecondFloorPerimeterExtension3 = drSource("SecondFloorPerimeterExtension3")

        objRdData.ThirdFloorAreaExtension3 = drSource("ThirdFloorAreaExtension3")
        objRdData.ThirdFloorHeightExtension3 = drSource("ThirdFloorHeightExtension3")
        objRdData.ThirdFloorPerimeterExtension3 = drSource("ThirdFloorPerimeterExtension3")

        objRdData.FourthFloorAreaExtension3 = drSource("FourthFloorAreaExtension3")
        objRdData.FourthFloorHeightExtension3 = drSource("FourthFloorHeightExtension3")
        objRdData.FourthFloorPerimeterExtension3 = drSource("FourthFloorPerimeterExtension3")

        objRdData.FifthFloorAreaExtension3 = drSource("FifthFloorAreaExtension3")
        objRdData.FifthFloorHeightExtension3 = drSource("FifthFloorHeightExtension3")
        objRdData.FifthFloorPerimeterExtension3 = drSource("FifthFloorPerimeterExtension3")

        objRdData.SixthFloorAreaExtension3 = drSource("SixthFloorAreaExtension3")
        objRdData.SixthFloorHeightExtension3 = drSource("SixthFloorHeightExtension3")
        objRdData.SixthFloorPerimeterExtension3 = drSource("SixthFloorPerimeterExtension3")

        objRdData.SeventhFloorAreaExtension3 = drSource("SeventhFloorAreaExtension3")
        objRdData.SeventhFloorHeightExtension3 = drSource("SeventhFloorHeightExtension3")
        objRdData.SeventhFloorPerimeterExtension3 = drSource("SeventhFloorPerimeterExtension3")

        '   Extension 4
        objRdData.GroundFloorAreaExtension4 = drSource("GroundFloorAreaExtension4")
        ' Extension 4 dimensions, read level by level as for the main part.
        objRdData.GroundFloorHeightExtension4 = drSource("GroundFloorHeightExtension4")
        objRdData.GroundFloorPerimeterExtension4 = drSource("GroundFloorPerimeterExtension4")

        objRdData.FirstFloorAreaExtension4 = drSource("FirstFloorAreaExtension4")
        objRdData.FirstFloorHeightExtension4 = drSource("FirstFloorHeightExtension4")
        objRdData.FirstFloorPerimeterExtension4 = drSource("FirstFloorPerimeterExtension4")

        objRdData.SecondFloorAreaExtension4 = drSource("SecondFloorAreaExtension4")
        objRdData.SecondFloorHeightExtension4 = drSource("SecondFloorHeightExtension4")
        objRdData.SecondFloorPerimeterExtension4 = drSource("SecondFloorPerimeterExtension4")

        objRdData.ThirdFloorAreaExtension4 = drSource("ThirdFloorAreaExtension4")
        objRdData.ThirdFloorHeightExtension4 = drSource("ThirdFloorHeightExtension4")
        objRdData.ThirdFloorPerimeterExtension4 = drSource("ThirdFloorPerimeterExtension4")

        objRdData.FourthFloorAreaExtension4 = drSource("FourthFloorAreaExtension4")
        objRdData.FourthFloorHeightExtension4 = drSource("FourthFloorHeightExtension4")
        objRdData.FourthFloorPerimeterExtension4 = drSource("FourthFloorPerimeterExtension4")

        objRdData.FifthFloorAreaExtension4 = drSource("FifthFloorAreaExtension4")
        objRdData.FifthFloorHeightExtension4 = drSource("FifthFloorHeightExtension4")
        objRdData.FifthFloorPerimeterExtension4 = drSource("FifthFloorPerimeterExtension4")

        objRdData.SixthFloorAreaExtension4 = drSource("SixthFloorAreaExtension4")
        objRdData.SixthFloorHeightExtension4 = drSource("SixthFloorHeightExtension4")
        objRdData.SixthFloorPerimeterExtension4 = drSource("SixthFloorPerimeterExtension4")

        objRdData.SeventhFloorAreaExtension4 = drSource("SeventhFloorAreaExtension4")
        objRdData.SeventhFloorHeightExtension4 = drSource("SeventhFloorHeightExtension4")
        objRdData.SeventhFloorPerimeterExtension4 = drSource("SeventhFloorPerimeterExtension4")

        '
        ' Conservatory
        ' 
        objRdData.ConservatoryArea = drSource("ConservatoryArea")
        ' Conservatory dimensions and the glazing flag are copied whatever ConservatoryType holds.
        ' No conservatory check is made here.
        objRdData.ConservatoryHeight = drSource("ConservatoryHeight")
        objRdData.ConservatoryPerimeter = drSource("ConservatoryPerimeter")
        objRdData.ConservatoryDoubleGlazed = drSource("ConservatoryDoubleGlazed")

        ' Block corridor, wall length, floor level and storey count are copied as stored, for
        ' every dwelling type.
        objRdData.BlockCorridorType = drSource("BlockCorridorType")
        objRdData.BlockWallLength = drSource("BlockWallLength")
        objRdData.BlockFloorLevel = drSource("BlockFloorLevel")
        objRdData.BlockNoOfStoreys = drSource("BlockNoOfStoreys")

        ' The system 1 heating types, boiler selection and identity, controls, emitters, meter,
        ' gas availability, fan and flue values are copied as stored.
        objRdData.PrimaryHeatingType1 = drSource("PrimaryHeatingType1")
        objRdData.PrimaryHeatingType2 = drSource("PrimaryHeatingType2")
        objRdData.BoilerSelect = drSource("BoilerSelect")
        objRdData.BoilerManufacturer = drSource("BoilerManufacturer")
        objRdData.BoilerModel = drSource("BoilerModel")
        objRdData.BoilerVersion = drSource("BoilerVersion")
        objRdData.PrimaryHeatingType3 = drSource("PrimaryHeatingType3")
        objRdData.PrimaryHeatingType4 = drSource("PrimaryHeatingType4")
        objRdData.PrimaryHeatingControlType = drSource("PrimaryHeatingControlType")
        objRdData.PrimaryHeatingEmitterType = drSource("PrimaryHeatingEmitterType")
        objRdData.MeterType = drSource("MeterType")
        objRdData.MainsGasAvailable = drSource("MainsGasAvailable")
        objRdData.FanAssistedPresent = drSource("FanAssistedPresent")
        objRdData.FlueType = drSource("FlueType")

        'System 1:
        '   active heating
        objRdData.FGHRSPresent1 = False                 ' not available in dataset
        ' FGHRS for system 1 is recorded as absent. The code is zero, the identifying text is
        ' s_NA, the PV link is off with zero power and its angle, orientation and shading are
        ' s_NA.
        objRdData.FGHRSCode1 = 0                        ' not available in dataset
        objRdData.FGHRSManufacturer1 = s_NA
        objRdData.FGHRSModel1 = s_NA
        objRdData.FGHRSVersion1 = s_NA
        objRdData.FGHRSCloseCoupledStore1 = False
        objRdData.FGHRSPVPresent1 = False
        objRdData.FGHRSPVPower1 = 0
        objRdData.FGHRSPVAngle1 = s_NA
        objRdData.FGHRSPVOrientation1 = s_NA
        objRdData.FGHRSPVShading1 = s_NA

        ' System 2 columns carry the _2 suffix and mirror system 1. It also adds BoilerDHWOnly_2
        ' and BoilerFraction_2, which the main system does not read.
        objRdData.PrimaryHeatingType1_2 = drSource("PrimaryHeatingType1_2")
        objRdData.PrimaryHeatingType2_2 = drSource("PrimaryHeatingType2_2")
        objRdData.BoilerSelect_2 = drSource("BoilerSelect_2")
        objRdData.BoilerManufacturer_2 = drSource("BoilerManufacturer_2")
        objRdData.BoilerModel_2 = drSource("BoilerModel_2")
        objRdData.BoilerVersion_2 = drSource("BoilerVersion_2")
        objRdData.PrimaryHeatingType3_2 = drSource("PrimaryHeatingType3_2")
        objRdData.PrimaryHeatingType4_2 = drSource("PrimaryHeatingType4_2")
        objRdData.PrimaryHeatingControlType_2 = drSource("PrimaryHeatingControlType_2")
        objRdData.PrimaryHeatingEmitterType_2 = drSource("PrimaryHeatingEmitterType_2")
        objRdData.FanAssistedPresent_2 = drSource("FanAssistedPresent_2")
        objRdData.FlueType_2 = drSource("FlueType_2")
        objRdData.BoilerDHWOnly_2 = drSource("BoilerDHWOnly_2")
        objRdData.BoilerFraction_2 = drSource("BoilerFraction_2")
        ' HeatingSeparate is copied as stored and is not compared with the system 2 values above.
        objRdData.HeatingSeparate = drSource("HeatingSeparate")

        'System 2:
        '   active heating
        objRdData.FGHRSPresent2 = False                     ' not available in dataset
        ' FGHRS for system 2 takes the same absent defaults as system 1.
        objRdData.FGHRSCode2 = 0                        ' not available in dataset
        objRdData.FGHRSManufacturer2 = s_NA
        objRdData.FGHRSModel2 = s_NA
        objRdData.FGHRSVersion2 = s_NA
        objRdData.FGHRSCloseCoupledStore2 = False
        objRdData.FGHRSPVPresent2 = False
        objRdData.FGHRSPVPower2 = 0
        objRdData.FGHRSPVAngle2 = s_NA
        objRdData.FGHRSPVOrientation2 = s_NA
        objRdData.FGHRSPVShading2 = s_NA

        ' CHP fuel, fraction and both efficiencies are copied even when MainsDistributionType has
        ' no CHP. No consistency check is made here.
        objRdData.CHPFuel = drSource("CHPFuel")
        objRdData.CHPfraction = drSource("CHPfraction")
        objRdData.CHPElectricalEfficiency = drSource("CHPElectricalEfficiency")
        objRdData.CHPHeatEfficiency = drSource("CHPHeatEfficiency")
        objRdData.MainsDistributionType = drSource("MainsDistributionType")
        objRdData.SecondaryHeatingType1 = drSource("SecondaryHeatingType1")
        objRdData.SecondaryHeatingType2 = drSource("SecondaryHeatingType2")
        ' Water heating type and immersion settings are copied. OtherCylinderSize is always zero,
        ' whatever CylinderSize holds.
        objRdData.WaterHeatingType = drSource("WaterHeatingType")
        objRdData.ElectricImmersionSeparateCylinder = drSource("ElectricImmersionSeparateCylinder")
        objRdData.ElectricImmersionOffPeak = drSource("ElectricImmersionOffPeak")
        objRdData.CylinderSize = drSource("CylinderSize")
        objRdData.OtherCylinderSize = 0

        ' Cylinder insulation type, thickness and stat presence come from the row without checks.
        objRdData.CylinderInsulationType = drSource("CylinderInsulationType")
        objRdData.CylinderInsulationThickness = drSource("CylinderInsulationThickness")
        objRdData.CylinderStatPresent = drSource("CylinderStatPresent")
        ' All nine DHWOnly values are copied as stored. Their codes and efficiencies are not
        ' recalculated here.
        objRdData.DHWOnlySource = drSource("DHWOnlySource")
        objRdData.DHWOnlyFuel = drSource("DHWOnlyFuel")
        objRdData.DHWOnlyHeatEfficiency = drSource("DHWOnlyHeatEfficiency")
        objRdData.DHWOnlyFraction = drSource("DHWOnlyFraction")
        objRdData.DHWOnlyElectricalEfficiency = drSource("DHWOnlyElectricalEfficiency")
        objRdData.DHWOnlyHeatingCode = drSource("DHWOnlyHeatingCode")
        objRdData.DHWOnlyFuelCode = drSource("DHWOnlyFuelCode")
        objRdData.DHWOnlyCharging = drSource("DHWOnlyCharging")
        objRdData.DHWOnlyMainsDistributionType = drSource("DHWOnlyMainsDistributionType")

        'WWHRS
        objRdData.WWHRSRooms = 1
        ' WWHRSRooms is fixed at 1 and WWHRSRooms2 and WWHRSRooms3 at 0 for every record, since no
        ' WWHRS columns are read.
        objRdData.WWHRSRooms2 = 0
        objRdData.WWHRSRooms3 = 0

        'System 1:
        '   active heating
        objRdData.WWHRSPresent1 = False             ' not available in dataset
        ' WWHRS system 1 is absent, with a zero code, s_NA identifiers and zero shower counts with
        ' and without bath.
        objRdData.WWHRSCode1 = 0
        objRdData.WWHRSManufacturer1 = s_NA
        objRdData.WWHRSModel1 = s_NA
        objRdData.WWHRSVersion1 = s_NA
        objRdData.WWHRSShowersBath1 = 0
        objRdData.WWHRSShowersNoBath1 = 0

        'System 2:
        '   active heating
        objRdData.WWHRSPresent2 = False             ' not available in dataset
        ' WWHRS system 2 takes the same absent defaults.
        objRdData.WWHRSCode2 = 0
        objRdData.WWHRSManufacturer2 = s_NA
        objRdData.WWHRSModel2 = s_NA
        objRdData.WWHRSVersion2 = s_NA
        objRdData.WWHRSShowersBath2 = 0
        objRdData.WWHRSShowersNoBath2 = 0

        'Solar WH
        objRdData.SolarHeatingPresent = CBool(drSource("SolarHeatingPresent"))
        ' The solar flag is converted with CBool, so a value that cannot be converted throws here.
        ' When the flag is False no solar detail field is assigned in this routine.
        If objRdData.SolarHeatingPresent Then
            objRdData.SolarHeatingKnown = False
            objRdData.SolarHeatingEvidence1 = s_NA
            objRdData.SolarHeatingEvidence2 = s_NA
            objRdData.SolarHeatingCollectorSource = "SAP default value"
            objRdData.SolarHeatingCollectorType = "Flat plate"
            objRdData.SolarHeatingCollectorAngle = "30 degrees"
            objRdData.SolarHeatingCollectorOrientation = "South"
            objRdData.SolarHeatingShading = "Modest"
            ' A present solar system gets fixed collector values: 3 for area, 0.8 for ZLC
            ' efficiency and 4 for collector heat loss. Storage is not known or combined and the
            ' storage volume is zero.
            objRdData.SolarHeatingArea = 3
            objRdData.SolarHeatingZLCEfficiency = 0.8
            objRdData.SolarHeatingAreaCollectorHeatLoss = 4
            objRdData.SolarHeatingStorageKnown = False
            objRdData.SolarHeatingStorageCombined = False
            objRdData.SolarHeatingStorageVolume = 0
            objRdData.SolarHeatingPumpType = "Electrically powered"
        End If

        ' PVPresent and PVKnown go through CBool. PVKnown alone picks the evidence, "Documentary"
        ' when True and s_NA when False.
        objRdData.PVPresent = CBool(drSource("PVPresent"))
        objRdData.PVKnown = CBool(drSource("PVKnown"))
        If objRdData.PVKnown Then
            objRdData.PVEvidence = "Documentary"
        Else
            objRdData.PVEvidence = s_NA
        End If
        ' The first PV array's values are copied whatever PVPresent holds.
        objRdData.PVPercentage = drSource("PVPercentage")
        objRdData.PVPower = drSource("PVPower")
        objRdData.PVOrientation = drSource("PVOrientation")
        objRdData.PVAngle = drSource("PVAngle")
        objRdData.PVShading = drSource("PVShading")
        ' A second and third PV array are always recorded as empty, with zero power and s_NA
        ' orientation, angle and shading.
        objRdData.PVPower2 = 0
        objRdData.PVOrientation2 = s_NA
        objRdData.PVAngle2 = s_NA
        objRdData.PVShading2 = s_NA
        objRdData.PVPower3 = 0
        objRdData.PVOrientation3 = s_NA
        objRdData.PVAngle3 = s_NA
        objRdData.PVShading3 = s_NA

        ' WTPresent is assigned directly and then tested as a Boolean. If it is True, the turbine
        ' gets fixed values: unknown with s_NA evidence, 1 turbine, rotor diameter 2 and turbine
        ' height 2.
        objRdData.WTPresent = drSource("WTPresent")
        If objRdData.WTPresent Then
            objRdData.WTKnown = False
            objRdData.WTEvidence = s_NA
            objRdData.WTNoOfTurbines = 1
            objRdData.WTRotorDiameter = 2
            objRdData.WTTurbineHeight = 2
        End If

        ' The three CW flags are always False for records built here.
        objRdData.CWAccessIssues = False
        objRdData.CWNarrowCavity = False
        objRdData.CWHighExposure = False

        ' The boiler database version and date come from the parameters, not the row. Every record
        ' converted in one run shares them.
        objRdData.BoilerDatabaseVersion = strPDVersion
        objRdData.BoilerDatabaseDate = objPDDate

        ' The ED version and date are stored from the parameters in the same way.
        objRdData.EDVersion = strEDVersion
        objRdData.EDDate = objEDDate

        '   Census codes:
        '   1: Set equal to StringToCode(HeatingCodePrimary)
        objRdData.HeatingCodePrimary = drSource("HeatingCodePrimary")
        '   2: Set equal to BoilerDB.FuelCodeOA(Boiler.FuelCode1
        objRdData.FuelCodePrimary = drSource("FuelCodePrimary")
        '   3: Set equal to HeatingCodeControls
        objRdData.HeatingCodeControls = drSource("HeatingCodeControls")
        '   4: Secondary system heating code. Set equal to StringToCode(HeatingCodeSecondary)
        objRdData.HeatingCodeSecondary = drSource("HeatingCodeSecondary")
        '   5: Set equal to the census FuelCodeOA of the secondary system heating/fuel combination.
        objRdData.FuelCodeSecondary = drSource("FuelCodeSecondary")
        '   Water heating method code and fuel code: Only the code numbers given in the PCDF are used. Other codes cannot be determined.
        '   6: Set equal to StringToCode(HeatingCodeWater)
        objRdData.HeatingCodeWater = drSource("HeatingCodeWater")
        '   7: Set equal to the census FuelCodeOA of the water heating system/fuel combination.
        objRdData.FuelCodeWater = drSource("FuelCodeWater")
        ' Each census code above is taken as already stored in its column; none of the formulas in
        ' the comments is evaluated here. WaterHeatingFuel is copied alongside them.
        objRdData.WaterHeatingFuel = drSource("WaterHeatingFuel")
        '   System 2
        objRdData.HeatingCodePrimary_2 = drSource("HeatingCodePrimary_2")
        ' System 2 fuel and controls codes are read from the _2 columns, as for system 1.
        objRdData.FuelCodePrimary_2 = drSource("FuelCodePrimary_2")
        objRdData.HeatingCodeControls_2 = drSource("HeatingCodeControls_2")
        '   Boiler code numbers
        '   BoilerDB.CodeNr(Boiler.Boiler)
        objRdData.BoilerCode = drSource("BoilerCode")
        '   Boiler efficiency (efficiency of the boiler at full load)
        '   BoilerDB.NomEff2005(Boiler.Boiler)
        objRdData.BoilerEfficiency = drSource("BoilerEfficiency")
        '   Boiler primary heating type group:
        '   IF ROUND_DOWN(BoilerDB.EffCommunity(Boiler.Boiler),0)= 74 AND (ROUND_DOWN(BoilerDB.NomEff2005(Boiler.Boiler) ,0)= 77 OR ROUND_DOWN(BoilerDB.NomEff2005(Boiler.Boiler) ,0)= 65)
        '   RETURN “1”
        '   ELSE
        '   RETURN 0
        objRdData.PrimaryHeatingGroup = drSource("PrimaryHeatingGroup")
        '   Boiler auto fan	BoilerDB.FanAssisted(Boiler.Boiler)= “1” TRUE / FALSE
        objRdData.AutoFanAssisted = drSource("AutoFanAssisted")
        '   Number of warm air systems:	Set equal to FuelCodeOA
        objRdData.NoOfWarmAir = drSource("NoOfWarmAir")
        '   Boiler condensing	BoilerDB.EffCommunity(Boiler.Boiler)= "2" TRUE / FALSE()
        objRdData.CondensingBoiler = drSource("CondensingBoiler")
        '   System 2
        objRdData.BoilerCode_2 = drSource("BoilerCode_2")
        ' System 2 boiler code, efficiency, group, auto-fan, warm-air count and condensing flag
        ' are copied from their _2 columns without recalculation.
        objRdData.BoilerEfficiency_2 = drSource("BoilerEfficiency_2")
        objRdData.PrimaryHeatingGroup_2 = drSource("PrimaryHeatingGroup_2")
        objRdData.AutoFanAssisted_2 = drSource("AutoFanAssisted_2")
        objRdData.NoOfWarmAir_2 = drSource("NoOfWarmAir_2")
        objRdData.CondensingBoiler_2 = drSource("CondensingBoiler_2")

        ' Parameters not in CR dataset:
        objRdData._StoreType = drSource("_StoreType")
        ' Underscore-prefixed store, manufacture-year, combi and main-type values for system 1 are
        ' copied as stored.
        objRdData._StoreVolume = drSource("_StoreVolume")
        objRdData._StoreInsulationType = drSource("_StoreInsulationType")
        objRdData._StoreInsulationThickness = drSource("_StoreInsulationThickness")
        objRdData._LastYearOfManufacture = drSource("_LastYearOfManufacture")
        objRdData._MainType = drSource("_MainType")
        objRdData._AutoCombi = drSource("_AutoCombi")
        objRdData._StorageCombi = drSource("_StorageCombi")
        objRdData._Combi = drSource("_Combi")

        ' Flue, fan, service provision and HW vessel values for system 1 are copied as stored.
        objRdData._FlueType = drSource("_FlueType")
        objRdData._FanAssisted = drSource("_FanAssisted")
        objRdData._ServiceProvision = drSource("_ServiceProvision")
        objRdData._HWVessel = drSource("_HWVessel")

        ' The system 2 underscore values mirror system 1 and use the _2 suffix.
        objRdData._StoreType_2 = drSource("_StoreType_2")
        objRdData._StoreVolume_2 = drSource("_StoreVolume_2")
        objRdData._StoreInsulationType_2 = drSource("_StoreInsulationType_2")
        objRdData._StoreInsulationThickness_2 = drSource("_StoreInsulationThickness_2")
        objRdData._LastYearOfManufacture_2 = drSource("_LastYearOfManufacture_2")
        objRdData._MainType_2 = drSource("_MainType_2")
        objRdData._AutoCombi_2 = drSource("_AutoCombi_2")
        objRdData._StorageCombi_2 = drSource("_StorageCombi_2")
        objRdData._Combi_2 = drSource("_Combi_2")
        objRdData._FlueType_2 = drSource("_FlueType_2")
        objRdData._FanAssisted_2 = drSource("_FanAssisted_2")
        objRdData._ServiceProvision_2 = drSource("_ServiceProvision_2")
        objRdData._HWVessel_2 = drSource("_HWVessel_2")

        ' Boiler case and water values for both systems are copied as stored.
        objRdData._BoilerECase = drSource("_BoilerECase")
        objRdData._BoilerEWater = drSource("_BoilerEWater")
        objRdData._BoilerECase_2 = drSource("_BoilerECase_2")
        objRdData._BoilerEWater_2 = drSource("_BoilerEWater_2")

        ' All four illustrative flags for FGHRS and WWHRS are False, which matches the absent
        ' FGHRS and WWHRS systems set above.
        objRdData._FGHRSIllustrative1 = False
        objRdData._FGHRSIllustrative2 = False
        objRdData._WWHRSIllustrative1 = False
        objRdData._WWHRSIllustrative2 = False

        ' Control reaches here only if every read and conversion succeeded, so the value returned
        ' is always the True set at the start.
        Return ConvertRDSAP2009ToVersion991
    End Function

#End Region

End Class
