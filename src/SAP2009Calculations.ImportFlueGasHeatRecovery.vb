' Imports one product table of flue gas heat recovery entries from a line-based text stream into a
' database table. Each data line is split into fields, coded values are turned into readable text,
' and an insert is queued in a batch that runs once at the end. A small state machine decides
' which lines count: header lines are recognised by the product class in characters 2–4 and the
' format in characters 6–8, data lines follow the header, and a later '$' line or an end-of-table
' marker stops reading. The fIllustrative flag picks which header to accept, which destination
' table to use and whether a product type column is present. Option Compare Text makes every = and
' <> string comparison in this file ignore case.
Option Compare Text

Imports System.io
Imports System.text
Imports System.xml
Imports NLog

Partial Public Class SAP2009Calculations

    Inherits SAP2009sqlInterface
#Region "Constants"

    '****************************************************************************************************************
    '                   Start of SAP 2009 Common Section
    '****************************************************************************************************************

    ' Product Type Codes from CSV file

    ' Product Format Codes from CSV file

#End Region

#Region "FGHRS Tables"
    ' Input
    Private Function ImportFGHRSTable(ByVal objReader As StreamReader, _
                                      ByVal fIllustrative As Boolean) As Boolean

        ' Declared once before the loop and filled again for every data line, so each field must
        ' be set on every pass or the previous line's value would reach this line's insert.
        Dim r As FGHRSRecord
        Dim strIn As String
        Dim strChar As String

        ' Field offset. Illustrative lines carry an extra product type field at position 3, so
        ' every later field sits one place further right when this is 1.
        Dim i As Integer
        Dim fOut As Boolean
        ' Parse state. fInTable becomes True at the matching header, fInRecord at the first data
        ' line after it, and fEOF stops the loop either at the end of the stream or at the end of
        ' the table.
        Dim fInTable As Boolean
        Dim fInRecord As Boolean
        Dim fEOF As Boolean


        ' Rebuilt from scratch for each data line and handed to the batch as one row.
        Dim strSQLfields As String
        Dim strSQLvalues As String
        Dim strSQLtable As String

        ' Start a new batch insert
        sqlBatchCreate()

        ' Is this an Illustrative product table or an Actual product table?
        i = IIf(fIllustrative, 1, 0)

        ' An empty stream leaves fEOF True, so the loop body never runs, the empty batch is still
        ' executed and the method returns False because fInRecord stays False.
        fInTable = False
        fInRecord = False
        fEOF = objReader.EndOfStream

        ' Parse the input file
        While fEOF = False

            ' Get a record from the input stream
            strIn = objReader.ReadLine()

            ' Get the First Character and the Product Code from the record
            strChar = Left$(strIn, 1)

            Dim strProductClass As String
            ' For a line of eight or more characters this takes characters 2, 3 and 4, and the
            ' format below takes 6, 7 and 8, skipping character 5. A shorter line gives a shorter
            ' or empty string, so it can never match a header.
            strProductClass = Mid$(strIn, 2, 3)
            Dim strProductFormat As String
            strProductFormat = Mid$(strIn, 6, 3)

            ' Reused for each test in the chain below and then for the record test; only the first
            ' branch that matches changes state.
            Dim f As Boolean

            ' Is this the start of a boiler type table?
            f = Not fInTable And Not fIllustrative And strProductClass = TypeFGHRS And _
                strProductFormat = FormatFGHRS


            ' A header is accepted only while not yet in a table. An actual import matches only
            ' the actual header and an illustrative import only the illustrative one, so the other
            ' table in the same file is passed over.
            If f Then
                fInTable = True
            Else
                ' Same test for the illustrative header, reached only when the actual header test
                ' failed.
                f = Not fInTable And fIllustrative And strProductClass = TypeFGHRSI And _
                    strProductFormat = FormatFGHRSI


                If f Then
                    fInTable = True
                Else
                    ' The first non-empty line after the header that does not start with '$' or
                    ' '#' opens the records. This same line is then also imported by the record
                    ' test further down in the same pass.
                    f = fInTable And Not fInRecord And _
                        strChar <> "$" And strChar <> "#" And Len(strIn) > 0


                    If f Then
                        fInRecord = True
                    Else
                        ' Once records have started, a line beginning with '$' is the next table's
                        ' header, so reading stops. The record test below rejects '$' lines, so
                        ' this header is not imported.
                        f = fInTable And fInRecord And strChar = "$"


                        If f Then
                            fEOF = True
                        Else
                            ' Reached only when none of the branches above matched, for example a
                            ' line inside the table that starts with '#' or any later line that
                            ' does not start with '$'. Either end-of-table marker then stops the
                            ' loop after this pass.
                            f = fInTable And (Contains(strIn, LineEOT) Or Contains(strIn, LineEOTalt))


                            If f Then
                                fEOF = True
                            End If
                        End If
                    End If
                End If
            End If

            ' Have we got a record in a boiler type table
            f = fInTable And fInRecord And strChar <> "$" And strChar <> "#" And Len(strIn) > 0


            ' Inside the table, lines starting with '#' and empty lines are skipped without ending
            ' the table.
            If f Then

                ' Extract the key fields
                r.ProductCode = Val(GetProductDatabaseField(strIn, 1))
                ' Val reads the leading number and ignores the rest, so "12A" gives 12 and an
                ' empty or non-numeric field gives 0 rather than an error.
                r.ManufacturerCode = Val(GetProductDatabaseField(strIn, 2))

                ' Product Type
                r.ProductType = IIf(fIllustrative, GetProductDatabaseField(strIn, 3), Nothing)

                ' From here every field index is shifted by i. DateUpdated is field 3 on actual
                ' lines and field 4 on illustrative lines; Brand is field 5 or 6. IIf above
                ' evaluates both arguments, so field 3 is read on actual lines too, but Nothing is
                ' kept.
                r.DateUpdated = GetProductDatabaseField(strIn, i + 3)

                ' Get the Parameters
                r.OriginalManufacturer = GetProductDatabaseField(strIn, i + 4)
                r.Brand = GetProductDatabaseField(strIn, i + 5)
                r.Model = GetProductDatabaseField(strIn, i + 6)
                r.Version = GetProductDatabaseField(strIn, i + 7)
                r.FirstYearOfManufacture = GetProductDatabaseField(strIn, i + 8)
                r.LastYearOfManufacture = GetProductDatabaseField(strIn, i + 9)
                r.FuelApplicable = GetProductDatabaseField(strIn, i + 10)
                r.FuelTest = GetProductDatabaseField(strIn, i + 11)
                ' Stored as the raw field text; unlike the fuel and heat store codes it is not
                ' translated.
                r.BoilerTypes = GetProductDatabaseField(strIn, i + 12)

                r.IntegralOnly = GetProductDatabaseField(strIn, i + 13)
                r.HeatStore = GetProductDatabaseField(strIn, i + 14)
                ' Numeric parameters go through Val, so a blank field becomes 0 and is stored as
                ' 0, not as an empty value.
                r.HeatStoreTotalVolume = Val(GetProductDatabaseField(strIn, i + 15))
                r.HeatStoreRecapturedVolume = Val(GetProductDatabaseField(strIn, i + 16))
                r.HeatStoreLossRate = Val(GetProductDatabaseField(strIn, i + 17))
                r.HeatRecoveredTotal = Val(GetProductDatabaseField(strIn, i + 18))
                r.HeatRecoveredUseful = Val(GetProductDatabaseField(strIn, i + 19))
                r.Power = Val(GetProductDatabaseField(strIn, i + 20))

                r.Photovoltaic = GetProductDatabaseField(strIn, i + 21)

                ' Distribution Loss
                r.CableLoss = Val(GetProductDatabaseField(strIn, i + 22))

                ' Count of seven-field equation blocks that follow on the line; it decides how
                ' many of the six block slots are read and how far Index moves.
                r.TotalEquations = Val(GetProductDatabaseField(strIn, i + 23))


                Dim Index As Integer
                ' First block starts right after TotalEquations: field 24 on actual lines, field
                ' 25 on illustrative lines.
                Index = i + 24

                If r.TotalEquations >= 1 Then

                    r.SpaceHeating_1 = Val(GetProductDatabaseField(strIn, Index))
                    r.CoefficientACombi_1 = Val(GetProductDatabaseField(strIn, Index + 1))
                    r.CoefficientBCombi_1 = Val(GetProductDatabaseField(strIn, Index + 2))
                    r.CoefficientCCombi_1 = Val(GetProductDatabaseField(strIn, Index + 3))
                    r.CoefficientAOther_1 = Val(GetProductDatabaseField(strIn, Index + 4))
                    r.CoefficientBOther_1 = Val(GetProductDatabaseField(strIn, Index + 5))
                    r.CoefficientCOther_1 = Val(GetProductDatabaseField(strIn, Index + 6))
                    ' Index moves only when a block is read, so each following block starts where
                    ' this one ended.
                    Index = Index + 7

                Else

                    ' Unused blocks are zeroed so that, with r reused across lines, coefficients
                    ' from an earlier line with more equations cannot carry over into this row.
                    r.SpaceHeating_1 = 0
                    r.CoefficientACombi_1 = 0
                    r.CoefficientBCombi_1 = 0
                    r.CoefficientCCombi_1 = 0
                    r.CoefficientAOther_1 = 0
                    r.CoefficientBOther_1 = 0
                    r.CoefficientCOther_1 = 0

                End If

                ' Worked example for an actual line (i = 0) with TotalEquations = 2: block 1 uses
                ' fields 24 to 30, Index becomes 31, block 2 uses fields 31 to 37, and blocks 3 to
                ' 6 are all set to 0.
                If r.TotalEquations >= 2 Then

                    r.SpaceHeating_2 = Val(GetProductDatabaseField(strIn, Index))
                    r.CoefficientACombi_2 = Val(GetProductDatabaseField(strIn, Index + 1))
                    r.CoefficientBCombi_2 = Val(GetProductDatabaseField(strIn, Index + 2))
                    r.CoefficientCCombi_2 = Val(GetProductDatabaseField(strIn, Index + 3))
                    r.CoefficientAOther_2 = Val(GetProductDatabaseField(strIn, Index + 4))
                    r.CoefficientBOther_2 = Val(GetProductDatabaseField(strIn, Index + 5))
                    r.CoefficientCOther_2 = Val(GetProductDatabaseField(strIn, Index + 6))
                    Index = Index + 7

                Else

                    r.SpaceHeating_2 = 0
                    r.CoefficientACombi_2 = 0
                    r.CoefficientBCombi_2 = 0
                    r.CoefficientCCombi_2 = 0
                    r.CoefficientAOther_2 = 0
                    r.CoefficientBOther_2 = 0
                    r.CoefficientCOther_2 = 0

                End If

                If r.TotalEquations >= 3 Then


                    r.SpaceHeating_3 = Val(GetProductDatabaseField(strIn, Index))
                    r.CoefficientACombi_3 = Val(GetProductDatabaseField(strIn, Index + 1))
                    r.CoefficientBCombi_3 = Val(GetProductDatabaseField(strIn, Index + 2))
                    r.CoefficientCCombi_3 = Val(GetProductDatabaseField(strIn, Index + 3))
                    r.CoefficientAOther_3 = Val(GetProductDatabaseField(strIn, Index + 4))
                    r.CoefficientBOther_3 = Val(GetProductDatabaseField(strIn, Index + 5))
                    r.CoefficientCOther_3 = Val(GetProductDatabaseField(strIn, Index + 6))
                    Index = Index + 7

                Else

                    r.SpaceHeating_3 = 0
                    r.CoefficientACombi_3 = 0
                    r.CoefficientBCombi_3 = 0
                    r.CoefficientCCombi_3 = 0
                    r.CoefficientAOther_3 = 0
                    r.CoefficientBOther_3 = 0
                    r.CoefficientCOther_3 = 0

                End If

                If r.TotalEquations >= 4 Then

                    r.SpaceHeating_4 = Val(GetProductDatabaseField(strIn, Index))
                    r.CoefficientACombi_4 = Val(GetProductDatabaseField(strIn, Index + 1))
                    r.CoefficientBCombi_4 = Val(GetProductDatabaseField(strIn, Index + 2))
                    r.CoefficientCCombi_4 = Val(GetProductDatabaseField(strIn, Index + 3))
                    r.CoefficientAOther_4 = Val(GetProductDatabaseField(strIn, Index + 4))
                    r.CoefficientBOther_4 = Val(GetProductDatabaseField(strIn, Index + 5))
                    r.CoefficientCOther_4 = Val(GetProductDatabaseField(strIn, Index + 6))
                    Index = Index + 7

                Else

                    r.SpaceHeating_4 = 0
                    r.CoefficientACombi_4 = 0
                    r.CoefficientBCombi_4 = 0
                    r.CoefficientCCombi_4 = 0
                    r.CoefficientAOther_4 = 0
                    r.CoefficientBOther_4 = 0
                    r.CoefficientCOther_4 = 0

                End If

                If r.TotalEquations >= 5 Then

                    r.SpaceHeating_5 = Val(GetProductDatabaseField(strIn, Index))
                    r.CoefficientACombi_5 = Val(GetProductDatabaseField(strIn, Index + 1))
                    r.CoefficientBCombi_5 = Val(GetProductDatabaseField(strIn, Index + 2))
                    r.CoefficientCCombi_5 = Val(GetProductDatabaseField(strIn, Index + 3))
                    r.CoefficientAOther_5 = Val(GetProductDatabaseField(strIn, Index + 4))
                    r.CoefficientBOther_5 = Val(GetProductDatabaseField(strIn, Index + 5))
                    r.CoefficientCOther_5 = Val(GetProductDatabaseField(strIn, Index + 6))
                    Index = Index + 7

                Else

                    r.SpaceHeating_5 = 0
                    r.CoefficientACombi_5 = 0
                    r.CoefficientBCombi_5 = 0
                    r.CoefficientCCombi_5 = 0
                    r.CoefficientAOther_5 = 0
                    r.CoefficientBOther_5 = 0
                    r.CoefficientCOther_5 = 0

                End If

                ' Six blocks at most are read. A count above 6 fills all six and leaves any later
                ' fields unread, and a count of 0 or less zeroes all six.
                If r.TotalEquations >= 6 Then


                    r.SpaceHeating_6 = Val(GetProductDatabaseField(strIn, Index))
                    r.CoefficientACombi_6 = Val(GetProductDatabaseField(strIn, Index + 1))
                    r.CoefficientBCombi_6 = Val(GetProductDatabaseField(strIn, Index + 2))
                    r.CoefficientCCombi_6 = Val(GetProductDatabaseField(strIn, Index + 3))
                    r.CoefficientAOther_6 = Val(GetProductDatabaseField(strIn, Index + 4))
                    r.CoefficientBOther_6 = Val(GetProductDatabaseField(strIn, Index + 5))
                    r.CoefficientCOther_6 = Val(GetProductDatabaseField(strIn, Index + 6))
                    Index = Index + 7

                Else

                    r.SpaceHeating_6 = 0
                    r.CoefficientACombi_6 = 0
                    r.CoefficientBCombi_6 = 0
                    r.CoefficientCCombi_6 = 0
                    r.CoefficientAOther_6 = 0
                    r.CoefficientBOther_6 = 0
                    r.CoefficientCOther_6 = 0

                End If

                ' Convert data to useful values
                If r.ProductType = "0" Then
                    ' Only illustrative lines supply this field. An actual line left it as
                    ' Nothing, which is not equal to "0" and so also becomes "Illustrative" here,
                    ' but that value is written only when fIllustrative is set.
                    r.ProductType = "Actual"
                Else
                    r.ProductType = "Illustrative"
                End If


                ' Convert date string to date value
                r.DateUpdated = DateValue(r.DateUpdated)


                ' DateValue above reads the date text using the current culture and raises an
                ' error on text it cannot read, which leaves this method before the batch is
                ' executed. Empty text fields, including Nothing, are replaced by the unknown
                ' marker here so that the stored text is never blank.
                If Len(r.Model) = 0 Then r.Model = DistributionLossSource_Unknown
                If Len(r.Version) = 0 Then r.Version = DistributionLossSource_Unknown
                If Len(r.FirstYearOfManufacture) = 0 Then r.FirstYearOfManufacture = DistributionLossSource_Unknown
                If Len(r.LastYearOfManufacture) = 0 Then r.LastYearOfManufacture = DistributionLossSource_Unknown


                ' Fuel codes 1, 2 and 4 are translated; any other code, including 3 or a blank
                ' field, is stored as the unknown marker.
                If r.FuelApplicable = "1" Then
                    r.FuelApplicable = "Gas"
                ElseIf r.FuelApplicable = "2" Then
                    r.FuelApplicable = "LPG"
                ElseIf r.FuelApplicable = "4" Then
                    r.FuelApplicable = "Oil"
                Else
                    r.FuelApplicable = DistributionLossSource_Unknown
                End If

                ' Same mapping for the fuel used in testing, decided on its own, so it can differ
                ' from the applicable fuel.
                If r.FuelTest = "1" Then
                    r.FuelTest = "Gas"
                ElseIf r.FuelTest = "2" Then
                    r.FuelTest = "LPG"
                ElseIf r.FuelTest = "4" Then
                    r.FuelTest = "Oil"
                Else
                    r.FuelTest = DistributionLossSource_Unknown
                End If

                ' Only "1" and "0" are recognised; anything else is stored as the unknown marker.
                If r.IntegralOnly = "1" Then
                    r.IntegralOnly = "Yes"
                ElseIf r.IntegralOnly = "0" Then
                    r.IntegralOnly = "No"
                Else
                    r.IntegralOnly = DistributionLossSource_Unknown
                End If

                ' Codes 1 to 3 give the heat store arrangement; any other code is stored as the
                ' unknown marker.
                If r.HeatStore = "1" Then
                    r.HeatStore = "No heat store"
                ElseIf r.HeatStore = "2" Then
                    r.HeatStore = "Internal heat store"
                ElseIf r.HeatStore = "3" Then
                    r.HeatStore = "Close-coupled external store"
                Else
                    r.HeatStore = DistributionLossSource_Unknown
                End If

                ' Same yes/no decoding as IntegralOnly.
                If r.Photovoltaic = "1" Then
                    r.Photovoltaic = "Yes"
                ElseIf r.Photovoltaic = "0" Then
                    r.Photovoltaic = "No"
                Else
                    r.Photovoltaic = DistributionLossSource_Unknown
                End If

                ' Build up the big insert statement again
                strSQLtable = IIf(fIllustrative, "991 RdSAP2009-Product_FGHRS_I", "991 RdSAP2009-Product_FGHRS")


                ' Starting from Nothing works because concatenation treats Nothing as an empty
                ' string. Column order here must match the value order below item for item: 65
                ' columns for an actual row, 66 with ProductType for an illustrative row.
                strSQLfields = Nothing
                strSQLfields = strSQLfields & "ProductCode" & ", "
                strSQLfields = strSQLfields & "ManufacturerCode" & ", "

                ' Must stay in step with the matching value test below, or every later value would
                ' fall into the wrong column.
                If fIllustrative Then
                    strSQLfields = strSQLfields & "ProductType" & ", "
                End If


                strSQLfields = strSQLfields & "DateUpdated" & ", "

                strSQLfields = strSQLfields & "OriginalManufacturer" & ", "
                strSQLfields = strSQLfields & "Brand" & ", "
                strSQLfields = strSQLfields & "Model" & ", "
                strSQLfields = strSQLfields & "Version" & ", "
                strSQLfields = strSQLfields & "FirstYearOfManufacture" & ", "
                strSQLfields = strSQLfields & "LastYearOfManufacture" & ", "
                strSQLfields = strSQLfields & "FuelApplicable" & ", "
                strSQLfields = strSQLfields & "FuelTest" & ", "
                strSQLfields = strSQLfields & "BoilerTypes" & ", "
                strSQLfields = strSQLfields & "IntegralOnly" & ", "
                strSQLfields = strSQLfields & "HeatStore" & ", "
                strSQLfields = strSQLfields & "HeatStoreTotalVolume" & ", "
                strSQLfields = strSQLfields & "HeatStoreRecapturedVolume" & ", "
                strSQLfields = strSQLfields & "HeatStoreLossRate" & ", "
                strSQLfields = strSQLfields & "HeatRecoveredTotal" & ", "
                strSQLfields = strSQLfields & "HeatRecoveredUseful" & ", "
                strSQLfields = strSQLfields & "Power" & ", "
                strSQLfields = strSQLfields & "Photovoltaic" & ", "
                strSQLfields = strSQLfields & "CableLoss" & ", "
                strSQLfields = strSQLfields & "TotalEquations" & ", "

                strSQLfields = strSQLfields & "SpaceHeating_1" & ", "
                strSQLfields = strSQLfields & "CoefficientACombi_1" & ", "
                strSQLfields = strSQLfields & "CoefficientBCombi_1" & ", "
                strSQLfields = strSQLfields & "CoefficientCCombi_1" & ", "
                strSQLfields = strSQLfields & "CoefficientAOther_1" & ", "
                strSQLfields = strSQLfields & "CoefficientBOther_1" & ", "
                strSQLfields = strSQLfields & "CoefficientCOther_1" & ", "

                strSQLfields = strSQLfields & "SpaceHeating_2" & ", "
                strSQLfields = strSQLfields & "CoefficientACombi_2" & ", "
                strSQLfields = strSQLfields & "CoefficientBCombi_2" & ", "
                strSQLfields = strSQLfields & "CoefficientCCombi_2" & ", "
                strSQLfields = strSQLfields & "CoefficientAOther_2" & ", "
                strSQLfields = strSQLfields & "CoefficientBOther_2" & ", "
                strSQLfields = strSQLfields & "CoefficientCOther_2" & ", "

                strSQLfields = strSQLfields & "SpaceHeating_3" & ", "
                strSQLfields = strSQLfields & "CoefficientACombi_3" & ", "
                strSQLfields = strSQLfields & "CoefficientBCombi_3" & ", "
                strSQLfields = strSQLfields & "CoefficientCCombi_3" & ", "
                strSQLfields = strSQLfields & "CoefficientAOther_3" & ", "
                strSQLfields = strSQLfields & "CoefficientBOther_3" & ", "
                strSQLfields = strSQLfields & "CoefficientCOther_3" & ", "

                strSQLfields = strSQLfields & "SpaceHeating_4" & ", "
                strSQLfields = strSQLfields & "CoefficientACombi_4" & ", "
                strSQLfields = strSQLfields & "CoefficientBCombi_4" & ", "
                strSQLfields = strSQLfields & "CoefficientCCombi_4" & ", "
                strSQLfields = strSQLfields & "CoefficientAOther_4" & ", "
                strSQLfields = strSQLfields & "CoefficientBOther_4" & ", "
                strSQLfields = strSQLfields & "CoefficientCOther_4" & ", "

                strSQLfields = strSQLfields & "SpaceHeating_5" & ", "
                strSQLfields = strSQLfields & "CoefficientACombi_5" & ", "
                strSQLfields = strSQLfields & "CoefficientBCombi_5" & ", "
                strSQLfields = strSQLfields & "CoefficientCCombi_5" & ", "
                strSQLfields = strSQLfields & "CoefficientAOther_5" & ", "
                strSQLfields = strSQLfields & "CoefficientBOther_5" & ", "
                strSQLfields = strSQLfields & "CoefficientCOther_5" & ", "

                strSQLfields = strSQLfields & "SpaceHeating_6" & ", "
                strSQLfields = strSQLfields & "CoefficientACombi_6" & ", "
                strSQLfields = strSQLfields & "CoefficientBCombi_6" & ", "
                strSQLfields = strSQLfields & "CoefficientCCombi_6" & ", "
                strSQLfields = strSQLfields & "CoefficientAOther_6" & ", "
                strSQLfields = strSQLfields & "CoefficientBOther_6" & ", "
                ' Last column, with no trailing separator, so the list ends cleanly.
                strSQLfields = strSQLfields & "CoefficientCOther_6"

                ' Reset per row; like the field list, this starts from Nothing.
                strSQLvalues = Nothing

                ' Code numbers are appended through default string conversion. Fractional values
                ' are written with Str, whose decimal point is a full stop whatever the culture.
                strSQLvalues = strSQLvalues & r.ProductCode & ", "
                strSQLvalues = strSQLvalues & r.ManufacturerCode & ", "

                ' Mirrors the ProductType column test above.
                If fIllustrative Then
                    strSQLvalues = strSQLvalues & sqlText(r.ProductType) & ", "
                End If


                ' The date reaches the statement through sqlTime, not through default conversion.
                strSQLvalues = strSQLvalues & sqlTime(r.DateUpdated) & ", "

                ' Each text field is passed through sqlText before it goes into the statement.
                strSQLvalues = strSQLvalues & sqlText(r.OriginalManufacturer) & ", "
                strSQLvalues = strSQLvalues & sqlText(r.Brand) & ", "
                strSQLvalues = strSQLvalues & sqlText(r.Model) & ", "
                strSQLvalues = strSQLvalues & sqlText(r.Version) & ", "
                strSQLvalues = strSQLvalues & sqlText(r.FirstYearOfManufacture) & ", "
                strSQLvalues = strSQLvalues & sqlText(r.LastYearOfManufacture) & ", "
                strSQLvalues = strSQLvalues & sqlText(r.FuelApplicable) & ", "
                strSQLvalues = strSQLvalues & sqlText(r.FuelTest) & ", "
                strSQLvalues = strSQLvalues & sqlText(r.BoilerTypes) & ", "
                strSQLvalues = strSQLvalues & sqlText(r.IntegralOnly) & ", "
                strSQLvalues = strSQLvalues & sqlText(r.HeatStore) & ", "
                ' Str puts a space before values that are not negative, so 2.5 becomes " 2.5", 0.5
                ' becomes " .5" and -0.1 becomes "-.1".
                strSQLvalues = strSQLvalues & Str(r.HeatStoreTotalVolume) & ", "
                strSQLvalues = strSQLvalues & Str(r.HeatStoreRecapturedVolume) & ", "
                strSQLvalues = strSQLvalues & Str(r.HeatStoreLossRate) & ", "
                strSQLvalues = strSQLvalues & Str(r.HeatRecoveredTotal) & ", "
                strSQLvalues = strSQLvalues & Str(r.HeatRecoveredUseful) & ", "
                strSQLvalues = strSQLvalues & Str(r.Power) & ", "
                strSQLvalues = strSQLvalues & sqlText(r.Photovoltaic) & ", "
                strSQLvalues = strSQLvalues & Str(r.CableLoss) & ", "
                ' The equation count uses default conversion rather than Str, like the code
                ' numbers at the start of the row.
                strSQLvalues = strSQLvalues & r.TotalEquations & ", "

                strSQLvalues = strSQLvalues & Str(r.SpaceHeating_1) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientACombi_1) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientBCombi_1) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientCCombi_1) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientAOther_1) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientBOther_1) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientCOther_1) & ", "

                strSQLvalues = strSQLvalues & Str(r.SpaceHeating_2) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientACombi_2) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientBCombi_2) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientCCombi_2) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientAOther_2) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientBOther_2) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientCOther_2) & ", "

                strSQLvalues = strSQLvalues & Str(r.SpaceHeating_3) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientACombi_3) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientBCombi_3) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientCCombi_3) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientAOther_3) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientBOther_3) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientCOther_3) & ", "

                strSQLvalues = strSQLvalues & Str(r.SpaceHeating_4) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientACombi_4) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientBCombi_4) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientCCombi_4) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientAOther_4) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientBOther_4) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientCOther_4) & ", "

                strSQLvalues = strSQLvalues & Str(r.SpaceHeating_5) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientACombi_5) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientBCombi_5) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientCCombi_5) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientAOther_5) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientBOther_5) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientCOther_5) & ", "

                strSQLvalues = strSQLvalues & Str(r.SpaceHeating_6) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientACombi_6) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientBCombi_6) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientCCombi_6) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientAOther_6) & ", "
                strSQLvalues = strSQLvalues & Str(r.CoefficientBOther_6) & ", "
                ' Last value, with no trailing separator, to match the field list.
                strSQLvalues = strSQLvalues & Str(r.CoefficientCOther_6)

                ' Queues this row in the batch started at the top; nothing reaches the database
                ' until sqlBatchExecute runs.
                fOut = sqlBatchAppend(strSQLtable, strSQLfields, strSQLvalues)

            End If

            ' Have we reached the end of the table
            If objReader.EndOfStream Then fEOF = True

        End While

        ' Runs the whole batch once, after the loop ends, whether or not any rows were queued.
        ' This replaces the fOut value from each append, so only the outcome of this call feeds
        ' the return value.
        fOut = sqlBatchExecute()

        ' Returns True only if the table header was found, at least one record line was
        ' reached and the batch succeeded. A missing or empty table returns False.
        Return fInRecord And fOut

    End Function


#End Region

End Class
