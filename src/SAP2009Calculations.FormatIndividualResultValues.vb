' Turns one SAP2009XMLresults object into a single comma-separated line of text, one value per
' result property, presumably to be appended to an output file.
' FormatAppend2_CalculationsIndividual reads each property in a fixed order, converts it with CStr
' and joins the pieces with ", ". For the duration of the call it switches the current thread to
' the invariant culture, so numbers are written the same way whatever regional settings the
' process runs under. It restores the caller's culture before returning, including when a property
' read throws. The column order written here is the only record of what each position in the line
' means.
Option Compare Text

Imports System.Math
Imports System.IO
Imports System.Data.SqlClient
Imports NLog

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "Output To File"

    ''' <summary>
    ''' Returns 216 values joined by 215 ", " separators, with no header, no trailing separator and
    ''' no line terminator, so the caller must add the newline and any header row. Passing Nothing
    ''' for Calculations throws a NullReferenceException on the first property read. The culture is
    ''' still restored in that case, and no partial string is returned.
    ''' </summary>
    Public Function FormatAppend2_CalculationsIndividual(ByVal Calculations As SAP2009XMLresults) As String
        ' Starting from Nothing is harmless because VB string concatenation treats Nothing as an
        ' empty string. After the first append, the variable holds just the PropertyCode text.
        Dim tmpString As String = Nothing
        ' Saved so the Finally block can put the thread back exactly as the caller had it. Without
        ' this, the invariant culture would leak into later formatting and parsing done on the
        ' same thread.
        Dim previousCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        ' CStr formats numbers using the current thread culture. Under a culture that uses a
        ' decimal comma, 1234.5 would become "1234,5", which a reader splitting on commas would
        ' see as two columns and shift every later value. Under the invariant culture it is always
        ' "1234.5". Only the current thread is affected, so other threads formatting at the same
        ' time keep their own culture.
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
        ' Everything that depends on the temporary culture sits inside this Try, so the matching
        ' Finally runs on every exit path.
        Try
        ' Column 1, and the only value written without a leading separator. Every later append
        ' adds ", " first, so n values produce n-1 separators. Consumers splitting on commas must
        ' trim the space that follows each one.
        tmpString &= CStr(Calculations.PropertyCode)
        ' Column 2. From here on, each append is one column, in the order written, so inserting or
        ' removing a line renumbers every column after it. Any reader of this output must be
        ' changed at the same time.
        tmpString &= ", " & CStr(Calculations.dblField201)
        tmpString &= ", " & CStr(Calculations.dblField202)
        tmpString &= ", " & CStr(Calculations.dblField203)
        tmpString &= ", " & CStr(Calculations.dblField204)
        tmpString &= ", " & CStr(Calculations.dblField205)
        tmpString &= ", " & CStr(Calculations.dblField206)
        tmpString &= ", " & CStr(Calculations.dblField207)
        ' Column 9 holds an integer-named member among the doubles. CStr writes it without a
        ' decimal point, for example "3" rather than "3.0". Doubles with no fractional part are
        ' also written without a decimal point, so integer and double columns can look alike in
        ' the output.
        tmpString &= ", " & CStr(Calculations.intField208)
        tmpString &= ", " & CStr(Calculations.dblField209)
        tmpString &= ", " & CStr(Calculations.dblField211)
        tmpString &= ", " & CStr(Calculations.dblField213)
        tmpString &= ", " & CStr(Calculations.dblField215)
        tmpString &= ", " & CStr(Calculations.dblField216)
        ' Some members come in plain and Summer variants. Each Summer value sits in the column
        ' directly after its plain counterpart, so the pair stays adjacent.
        tmpString &= ", " & CStr(Calculations.dblField216Summer)
        tmpString &= ", " & CStr(Calculations.dblField219)
        tmpString &= ", " & CStr(Calculations.dblField219Summer)
        tmpString &= ", " & CStr(Calculations.dblField221)
        tmpString &= ", " & CStr(Calculations.dblField230a)
        tmpString &= ", " & CStr(Calculations.dblField230b)
        tmpString &= ", " & CStr(Calculations.dblField230c)
        tmpString &= ", " & CStr(Calculations.dblField230d)
        tmpString &= ", " & CStr(Calculations.dblField230e)
        tmpString &= ", " & CStr(Calculations.dblField230f)
        tmpString &= ", " & CStr(Calculations.dblField230g)
        tmpString &= ", " & CStr(Calculations.dblField230h)
        tmpString &= ", " & CStr(Calculations.dblField231)
        tmpString &= ", " & CStr(Calculations.dblField232)
        tmpString &= ", " & CStr(Calculations.dblField233)
        tmpString &= ", " & CStr(Calculations.dblField234)
        tmpString &= ", " & CStr(Calculations.dblField235)
        tmpString &= ", " & CStr(Calculations.dblField236a)
        tmpString &= ", " & CStr(Calculations.dblField236b)
        tmpString &= ", " & CStr(Calculations.dblField236c)
        tmpString &= ", " & CStr(Calculations.dblField236d)
        tmpString &= ", " & CStr(Calculations.dblField236e)
        tmpString &= ", " & CStr(Calculations.dblField236f)
        tmpString &= ", " & CStr(Calculations.dblField236g)
        tmpString &= ", " & CStr(Calculations.dblField237a)
        tmpString &= ", " & CStr(Calculations.dblField237b)
        tmpString &= ", " & CStr(Calculations.dblField237c)
        tmpString &= ", " & CStr(Calculations.dblField237d)
        tmpString &= ", " & CStr(Calculations.dblField237e)
        tmpString &= ", " & CStr(Calculations.dblField237f)
        tmpString &= ", " & CStr(Calculations.dblField237g)
        tmpString &= ", " & CStr(Calculations.dblField240)
        tmpString &= ", " & CStr(Calculations.dblField241)
        tmpString &= ", " & CStr(Calculations.dblField242)
        tmpString &= ", " & CStr(Calculations.dblField243)
        tmpString &= ", " & CStr(Calculations.dblField244)
        tmpString &= ", " & CStr(Calculations.dblField245)
        tmpString &= ", " & CStr(Calculations.dblField246)
        tmpString &= ", " & CStr(Calculations.dblField247)
        tmpString &= ", " & CStr(Calculations.dblField247Summer)
        tmpString &= ", " & CStr(Calculations.dblField248)
        tmpString &= ", " & CStr(Calculations.dblField249)
        tmpString &= ", " & CStr(Calculations.dblField249MV)
        tmpString &= ", " & CStr(Calculations.dblField250)
        tmpString &= ", " & CStr(Calculations.dblField251)
        tmpString &= ", " & CStr(Calculations.dblField252PV)
        tmpString &= ", " & CStr(Calculations.dblField252MWT)
        tmpString &= ", " & CStr(Calculations.dblField252MC)
        tmpString &= ", " & CStr(Calculations.dblField252Total)
        tmpString &= ", " & CStr(Calculations.dblField253a)
        tmpString &= ", " & CStr(Calculations.dblField253b)
        tmpString &= ", " & CStr(Calculations.dblField253c)
        tmpString &= ", " & CStr(Calculations.dblField253d)
        tmpString &= ", " & CStr(Calculations.dblField253e)
        tmpString &= ", " & CStr(Calculations.dblField253f)
        tmpString &= ", " & CStr(Calculations.dblField253g)
        tmpString &= ", " & CStr(Calculations.dblField253Total)
        tmpString &= ", " & CStr(Calculations.dblField254a)
        tmpString &= ", " & CStr(Calculations.dblField254b)
        tmpString &= ", " & CStr(Calculations.dblField254c)
        tmpString &= ", " & CStr(Calculations.dblField254d)
        tmpString &= ", " & CStr(Calculations.dblField254e)
        tmpString &= ", " & CStr(Calculations.dblField254f)
        tmpString &= ", " & CStr(Calculations.dblField254g)
        tmpString &= ", " & CStr(Calculations.dblField254Total)
        tmpString &= ", " & CStr(Calculations.dblField255)
        ' The price-related members start here, at column 81, and run through column 106. They are
        ' followed by the remaining numbered fields from 256 onward.
        tmpString &= ", " & CStr(Calculations.dblProducedPricePV)
        tmpString &= ", " & CStr(Calculations.dblProducedPriceMWT)
        tmpString &= ", " & CStr(Calculations.dblProducedPriceMC)
        tmpString &= ", " & CStr(Calculations.dblProducedPriceHE)
        tmpString &= ", " & CStr(Calculations.dblSavedPriceNT)
        tmpString &= ", " & CStr(Calculations.dblSavedPriceNT2)
        tmpString &= ", " & CStr(Calculations.dblSavedPriceNT3)
        tmpString &= ", " & CStr(Calculations.dblSavedPriceNT4)
        tmpString &= ", " & CStr(Calculations.dblSavedPriceNT5)
        tmpString &= ", " & CStr(Calculations.dblSavedPriceNT6)
        tmpString &= ", " & CStr(Calculations.dblUsedPriceNT)
        tmpString &= ", " & CStr(Calculations.dblUsedPriceNT2)
        tmpString &= ", " & CStr(Calculations.dblUsedPriceNT3)
        tmpString &= ", " & CStr(Calculations.dblUsedPriceNT4)
        tmpString &= ", " & CStr(Calculations.dblUsedPriceNT5)
        tmpString &= ", " & CStr(Calculations.dblUsedPriceNT6)
        tmpString &= ", " & CStr(Calculations.dblFuelPriceMH)
        tmpString &= ", " & CStr(Calculations.dblFuelPriceMH2)
        tmpString &= ", " & CStr(Calculations.dblFuelPriceOffPeak)
        tmpString &= ", " & CStr(Calculations.dblFuelPriceOnPeak)
        tmpString &= ", " & CStr(Calculations.dblFuelPricePumpsAndFans)
        tmpString &= ", " & CStr(Calculations.dblFuelPriceMV)
        tmpString &= ", " & CStr(Calculations.dblFuelPriceDHW)
        tmpString &= ", " & CStr(Calculations.dblFuelPriceDHWSummer)
        tmpString &= ", " & CStr(Calculations.dblFuelPriceSH)
        tmpString &= ", " & CStr(Calculations.dblFuelPriceCooling)
        tmpString &= ", " & CStr(Calculations.dblField256)
        tmpString &= ", " & CStr(Calculations.dblField257)
        tmpString &= ", " & CStr(Calculations.dblField258)
        ' Column 110 is the second integer-named member. Like the first, it is formatted with no
        ' decimal point.
        tmpString &= ", " & CStr(Calculations.intField258adjusted)
        tmpString &= ", " & CStr(Calculations.dblField261)
        ' Several numbered fields are followed immediately by a Factor member, so each value and
        ' its factor occupy neighbouring columns.
        tmpString &= ", " & CStr(Calculations.dblField261Factor)
        tmpString &= ", " & CStr(Calculations.dblField262)
        tmpString &= ", " & CStr(Calculations.dblField262Factor)
        tmpString &= ", " & CStr(Calculations.dblField263)
        tmpString &= ", " & CStr(Calculations.dblField263Factor)
        tmpString &= ", " & CStr(Calculations.dblField264)
        tmpString &= ", " & CStr(Calculations.dblField264Factor)
        tmpString &= ", " & CStr(Calculations.dblField264Summer)
        tmpString &= ", " & CStr(Calculations.dblField265)
        tmpString &= ", " & CStr(Calculations.dblField266)
        tmpString &= ", " & CStr(Calculations.dblField267)
        tmpString &= ", " & CStr(Calculations.dblField268)
        tmpString &= ", " & CStr(Calculations.dblField269MC)
        tmpString &= ", " & CStr(Calculations.dblField269PV)
        tmpString &= ", " & CStr(Calculations.dblField269MWT)
        tmpString &= ", " & CStr(Calculations.dblField270a)
        tmpString &= ", " & CStr(Calculations.dblField270b)
        tmpString &= ", " & CStr(Calculations.dblField270c)
        tmpString &= ", " & CStr(Calculations.dblField270d)
        tmpString &= ", " & CStr(Calculations.dblField270e)
        tmpString &= ", " & CStr(Calculations.dblField270f)
        tmpString &= ", " & CStr(Calculations.dblField270g)
        tmpString &= ", " & CStr(Calculations.dblField271a)
        tmpString &= ", " & CStr(Calculations.dblField271b)
        tmpString &= ", " & CStr(Calculations.dblField271c)
        tmpString &= ", " & CStr(Calculations.dblField271d)
        tmpString &= ", " & CStr(Calculations.dblField271e)
        tmpString &= ", " & CStr(Calculations.dblField271f)
        tmpString &= ", " & CStr(Calculations.dblField271g)
        tmpString &= ", " & CStr(Calculations.dblField272)
        tmpString &= ", " & CStr(Calculations.dblField273)
        tmpString &= ", " & CStr(Calculations.dblField274)
        ' Columns 144 to 163 hold Saved and Used emission values in pairs, always Saved first.
        ' Each pair covers one suffix, in the order PV, MWT, MC, HE, then NT through NT6.
        tmpString &= ", " & CStr(Calculations.dblSavedEmissionsPV)
        tmpString &= ", " & CStr(Calculations.dblUsedEmissionsPV)
        tmpString &= ", " & CStr(Calculations.dblSavedEmissionsMWT)
        tmpString &= ", " & CStr(Calculations.dblUsedEmissionsMWT)
        tmpString &= ", " & CStr(Calculations.dblSavedEmissionsMC)
        tmpString &= ", " & CStr(Calculations.dblUsedEmissionsMC)
        tmpString &= ", " & CStr(Calculations.dblSavedEmissionsHE)
        tmpString &= ", " & CStr(Calculations.dblUsedEmissionsHE)
        tmpString &= ", " & CStr(Calculations.dblSavedEmissionsNT)
        tmpString &= ", " & CStr(Calculations.dblUsedEmissionsNT)
        tmpString &= ", " & CStr(Calculations.dblSavedEmissionsNT2)
        tmpString &= ", " & CStr(Calculations.dblUsedEmissionsNT2)
        tmpString &= ", " & CStr(Calculations.dblSavedEmissionsNT3)
        tmpString &= ", " & CStr(Calculations.dblUsedEmissionsNT3)
        tmpString &= ", " & CStr(Calculations.dblSavedEmissionsNT4)
        tmpString &= ", " & CStr(Calculations.dblUsedEmissionsNT4)
        tmpString &= ", " & CStr(Calculations.dblSavedEmissionsNT5)
        tmpString &= ", " & CStr(Calculations.dblUsedEmissionsNT5)
        tmpString &= ", " & CStr(Calculations.dblSavedEmissionsNT6)
        tmpString &= ", " & CStr(Calculations.dblUsedEmissionsNT6)
        ' From column 164, the numbered fields are repeated with their PrimaryEnergy or
        ' PrimaryFactor variants. They largely follow the same field order as the block of
        ' numbered fields before it, which keeps the two blocks easy to line up by position.
        tmpString &= ", " & CStr(Calculations.dblField261PrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField261PrimaryFactor)
        tmpString &= ", " & CStr(Calculations.dblField262PrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField262PrimaryFactor)
        tmpString &= ", " & CStr(Calculations.dblField263PrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField263PrimaryFactor)
        tmpString &= ", " & CStr(Calculations.dblField264PrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField264PrimaryFactor)
        tmpString &= ", " & CStr(Calculations.dblField264SummerPrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField265PrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField266PrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField267PrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField268PrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField269MCPrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField269PVPrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField269MWTPrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField270aPrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField270bPrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField270cPrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField270dPrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField270ePrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField270fPrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField270gPrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField271aPrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField271bPrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField271cPrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField271dPrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField271ePrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField271fPrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField271gPrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField272PrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField273PrimaryEnergy)
        tmpString &= ", " & CStr(Calculations.dblField274PrimaryEnergy)
        ' Columns 197 to 216 repeat the Saved/Used pairing for primary energy. They use the same
        ' suffix order as the emissions block, so equivalent values in the two blocks are 53
        ' columns apart.
        tmpString &= ", " & CStr(Calculations.dblSavedPrimaryEnergyPV)
        tmpString &= ", " & CStr(Calculations.dblUsedPrimaryEnergyPV)
        tmpString &= ", " & CStr(Calculations.dblSavedPrimaryEnergyMWT)
        tmpString &= ", " & CStr(Calculations.dblUsedPrimaryEnergyMWT)
        tmpString &= ", " & CStr(Calculations.dblSavedPrimaryEnergyMC)
        tmpString &= ", " & CStr(Calculations.dblUsedPrimaryEnergyMC)
        tmpString &= ", " & CStr(Calculations.dblSavedPrimaryEnergyHE)
        tmpString &= ", " & CStr(Calculations.dblUsedPrimaryEnergyHE)
        tmpString &= ", " & CStr(Calculations.dblSavedPrimaryEnergyNT)
        tmpString &= ", " & CStr(Calculations.dblUsedPrimaryEnergyNT)
        tmpString &= ", " & CStr(Calculations.dblSavedPrimaryEnergyNT2)
        tmpString &= ", " & CStr(Calculations.dblUsedPrimaryEnergyNT2)
        tmpString &= ", " & CStr(Calculations.dblSavedPrimaryEnergyNT3)
        tmpString &= ", " & CStr(Calculations.dblUsedPrimaryEnergyNT3)
        tmpString &= ", " & CStr(Calculations.dblSavedPrimaryEnergyNT4)
        tmpString &= ", " & CStr(Calculations.dblUsedPrimaryEnergyNT4)
        tmpString &= ", " & CStr(Calculations.dblSavedPrimaryEnergyNT5)
        tmpString &= ", " & CStr(Calculations.dblUsedPrimaryEnergyNT5)
        tmpString &= ", " & CStr(Calculations.dblSavedPrimaryEnergyNT6)
        ' Column 216 is the last value. No separator follows it, so the line ends on a number
        ' rather than a comma.
        tmpString &= ", " & CStr(Calculations.dblUsedPrimaryEnergyNT6)
        ' The return value is fully built before the Finally block runs. The culture is restored
        ' only after the string exists, and restoring it does not change the text already
        ' produced.
        Return tmpString
        Finally
            ' Runs on both the normal return and any exception from a property read or CStr
            ' conversion. The thread therefore never stays in the invariant culture after this
            ' method ends.
            System.Threading.Thread.CurrentThread.CurrentCulture = previousCulture
        End Try
    End Function

#End Region

End Class
