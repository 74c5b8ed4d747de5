' Builds the assignment list of a SQL UPDATE statement from one SAP2009XMLresults object, as
' comma-separated "Column = value" pairs that start with PropertyCode and then run through a long
' fixed list of calculated fields, prices, emissions and primary-energy values. The current thread
' is switched to the invariant culture before any number is turned into text, and a Finally block
' puts the previous culture back, so decimal separators in the output are periods under any
' locale. Values are concatenated straight into the text without quoting. The returned string has
' no UPDATE keyword, table name or WHERE condition, so the caller has to supply them around it.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports NLog

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "SAP Calculations formatsql section"
    ''' <summary>
    ''' Reads each listed member of Calculations once, in the order written, and returns the joined
    ''' pairs. If Calculations is Nothing, the first member access throws, the Finally block still
    ''' restores the culture, and the exception reaches the caller with no string returned. Every
    ''' column name written here must exist in the table the caller updates, or the whole statement
    ''' fails.
    ''' </summary>
    Function FormatUpdate_CalculationsIndividual(ByVal Calculations As SAP2009XMLresults) As String

        ' Starts as Nothing rather than an empty string; VB concatenation treats Nothing as an
        ' empty operand, so the first append yields exactly "PropertyCode = ..." with nothing in
        ' front of it.
        Dim strsql As String = Nothing
        ' The thread's culture is captured before it is changed, so the exact prior setting can be
        ' reinstated afterwards rather than a default one.
        Dim previousCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        ' VB's & operator converts Double values to text using the thread's current culture. Under
        ' a culture that uses a comma as its decimal separator, 2.5 would come out as "2,5", and
        ' that extra comma would split one assignment into two in the comma-separated list.
        ' Invariant culture always gives "2.5".
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
        ' Every concatenation sits inside this Try so that a failure while reading any member
        ' still reaches the Finally block. Without it, the thread would be left in the invariant
        ' culture for whatever code runs on it next.
        Try

        ' This is the only pair without a leading ", ". Every later pair adds its own separator,
        ' so the finished text has no leading or trailing comma. PropertyCode is appended as-is,
        ' with no quotes added. For example, a code of 12 gives "PropertyCode = 12".
        strsql = strsql & "PropertyCode = " & Calculations.PropertyCode
        ' Double members are formatted in the invariant culture here. Continuing the example, a
        ' value of 2.5 makes the text "PropertyCode = 12, Field201 = 2.5". Very large or very
        ' small doubles can be written in exponent form, such as "1E-05", which SQL Server also
        ' accepts as a numeric literal.
        strsql = strsql & ", Field201 = " & Calculations.dblField201
        strsql = strsql & ", Field202 = " & Calculations.dblField202
        strsql = strsql & ", Field203 = " & Calculations.dblField203
        strsql = strsql & ", Field204 = " & Calculations.dblField204
        strsql = strsql & ", Field205 = " & Calculations.dblField205
        strsql = strsql & ", Field206 = " & Calculations.dblField206
        strsql = strsql & ", Field207 = " & Calculations.dblField207
        ' This is an integer member rather than a double, so it is written without a decimal part
        ' and the culture switch makes no difference to it.
        strsql = strsql & ", Field208 = " & Calculations.intField208
        strsql = strsql & ", Field209 = " & Calculations.dblField209
        strsql = strsql & ", Field211 = " & Calculations.dblField211
        strsql = strsql & ", Field213 = " & Calculations.dblField213
        strsql = strsql & ", Field215 = " & Calculations.dblField215
        strsql = strsql & ", Field216 = " & Calculations.dblField216
        ' Each string literal on the left is the column name the database receives. The member on
        ' the right is chosen independently, so renaming a member does not change the column, and
        ' a typo in the literal only shows up when the statement runs.
        strsql = strsql & ", Field216Summer = " & Calculations.dblField216Summer
        strsql = strsql & ", Field219 = " & Calculations.dblField219
        strsql = strsql & ", Field219Summer = " & Calculations.dblField219Summer
        strsql = strsql & ", Field221 = " & Calculations.dblField221
        ' Lettered columns such as 230a to 230h are written out one line each. Adding or removing
        ' a letter means adding or removing its own line here, keeping the ", " prefix.
        strsql = strsql & ", Field230a = " & Calculations.dblField230a
        strsql = strsql & ", Field230b = " & Calculations.dblField230b
        strsql = strsql & ", Field230c = " & Calculations.dblField230c
        strsql = strsql & ", Field230d = " & Calculations.dblField230d
        strsql = strsql & ", Field230e = " & Calculations.dblField230e
        strsql = strsql & ", Field230f = " & Calculations.dblField230f
        strsql = strsql & ", Field230g = " & Calculations.dblField230g
        strsql = strsql & ", Field230h = " & Calculations.dblField230h
        strsql = strsql & ", Field231 = " & Calculations.dblField231
        strsql = strsql & ", Field232 = " & Calculations.dblField232
        strsql = strsql & ", Field233 = " & Calculations.dblField233
        strsql = strsql & ", Field234 = " & Calculations.dblField234
        strsql = strsql & ", Field235 = " & Calculations.dblField235
        strsql = strsql & ", Field236a = " & Calculations.dblField236a
        strsql = strsql & ", Field236b = " & Calculations.dblField236b
        strsql = strsql & ", Field236c = " & Calculations.dblField236c
        strsql = strsql & ", Field236d = " & Calculations.dblField236d
        strsql = strsql & ", Field236e = " & Calculations.dblField236e
        strsql = strsql & ", Field236f = " & Calculations.dblField236f
        strsql = strsql & ", Field236g = " & Calculations.dblField236g
        strsql = strsql & ", Field237a = " & Calculations.dblField237a
        strsql = strsql & ", Field237b = " & Calculations.dblField237b
        strsql = strsql & ", Field237c = " & Calculations.dblField237c
        strsql = strsql & ", Field237d = " & Calculations.dblField237d
        strsql = strsql & ", Field237e = " & Calculations.dblField237e
        strsql = strsql & ", Field237f = " & Calculations.dblField237f
        strsql = strsql & ", Field237g = " & Calculations.dblField237g
        strsql = strsql & ", Field240 = " & Calculations.dblField240
        strsql = strsql & ", Field241 = " & Calculations.dblField241
        strsql = strsql & ", Field242 = " & Calculations.dblField242
        strsql = strsql & ", Field243 = " & Calculations.dblField243
        strsql = strsql & ", Field244 = " & Calculations.dblField244
        strsql = strsql & ", Field245 = " & Calculations.dblField245
        strsql = strsql & ", Field246 = " & Calculations.dblField246
        strsql = strsql & ", Field247 = " & Calculations.dblField247
        strsql = strsql & ", Field247Summer = " & Calculations.dblField247Summer
        strsql = strsql & ", Field248 = " & Calculations.dblField248
        strsql = strsql & ", Field249 = " & Calculations.dblField249
        strsql = strsql & ", Field249MV = " & Calculations.dblField249MV
        strsql = strsql & ", Field250 = " & Calculations.dblField250
        strsql = strsql & ", Field251 = " & Calculations.dblField251
        strsql = strsql & ", Field252PV = " & Calculations.dblField252PV
        strsql = strsql & ", Field252MWT = " & Calculations.dblField252MWT
        strsql = strsql & ", Field252MC = " & Calculations.dblField252MC
        ' Total columns are read from their own members and stored as given. No sum of the PV, MWT
        ' and MC values is computed here, so a total only matches its parts if the code that set
        ' the members made it so.
        strsql = strsql & ", Field252Total = " & Calculations.dblField252Total
        strsql = strsql & ", Field253a = " & Calculations.dblField253a
        strsql = strsql & ", Field253b = " & Calculations.dblField253b
        strsql = strsql & ", Field253c = " & Calculations.dblField253c
        strsql = strsql & ", Field253d = " & Calculations.dblField253d
        strsql = strsql & ", Field253e = " & Calculations.dblField253e
        strsql = strsql & ", Field253f = " & Calculations.dblField253f
        strsql = strsql & ", Field253g = " & Calculations.dblField253g
        ' The same holds for the lettered groups: Field253Total is taken from dblField253Total and
        ' is never checked against Field253a through Field253g.
        strsql = strsql & ", Field253Total = " & Calculations.dblField253Total
        strsql = strsql & ", Field254a = " & Calculations.dblField254a
        strsql = strsql & ", Field254b = " & Calculations.dblField254b
        strsql = strsql & ", Field254c = " & Calculations.dblField254c
        strsql = strsql & ", Field254d = " & Calculations.dblField254d
        strsql = strsql & ", Field254e = " & Calculations.dblField254e
        strsql = strsql & ", Field254f = " & Calculations.dblField254f
        strsql = strsql & ", Field254g = " & Calculations.dblField254g
        strsql = strsql & ", Field254Total = " & Calculations.dblField254Total
        strsql = strsql & ", Field255 = " & Calculations.dblField255
        ' Price columns follow the numbered fields. The NT series runs from a plain name through
        ' suffixes 2 to 6, and each suffix maps to its own column.
        strsql = strsql & ", ProducedPricePV = " & Calculations.dblProducedPricePV
        strsql = strsql & ", ProducedPriceMWT = " & Calculations.dblProducedPriceMWT
        strsql = strsql & ", ProducedPriceMC = " & Calculations.dblProducedPriceMC
        strsql = strsql & ", ProducedPriceHE = " & Calculations.dblProducedPriceHE
        strsql = strsql & ", SavedPriceNT = " & Calculations.dblSavedPriceNT
        strsql = strsql & ", SavedPriceNT2 = " & Calculations.dblSavedPriceNT2
        strsql = strsql & ", SavedPriceNT3 = " & Calculations.dblSavedPriceNT3
        strsql = strsql & ", SavedPriceNT4 = " & Calculations.dblSavedPriceNT4
        strsql = strsql & ", SavedPriceNT5 = " & Calculations.dblSavedPriceNT5
        strsql = strsql & ", SavedPriceNT6 = " & Calculations.dblSavedPriceNT6
        strsql = strsql & ", UsedPriceNT = " & Calculations.dblUsedPriceNT
        strsql = strsql & ", UsedPriceNT2 = " & Calculations.dblUsedPriceNT2
        strsql = strsql & ", UsedPriceNT3 = " & Calculations.dblUsedPriceNT3
        strsql = strsql & ", UsedPriceNT4 = " & Calculations.dblUsedPriceNT4
        strsql = strsql & ", UsedPriceNT5 = " & Calculations.dblUsedPriceNT5
        strsql = strsql & ", UsedPriceNT6 = " & Calculations.dblUsedPriceNT6
        ' The fuel price columns are written straight from their members without any rounding, so
        ' the invariant-culture default formatting decides how many digits the database receives.
        strsql = strsql & ", FuelPriceMH = " & Calculations.dblFuelPriceMH
        strsql = strsql & ", FuelPriceMH2 = " & Calculations.dblFuelPriceMH2
        strsql = strsql & ", FuelPriceOffPeak = " & Calculations.dblFuelPriceOffPeak
        strsql = strsql & ", FuelPriceOnPeak = " & Calculations.dblFuelPriceOnPeak
        strsql = strsql & ", FuelPricePumpsAndFans = " & Calculations.dblFuelPricePumpsAndFans
        strsql = strsql & ", FuelPriceMV = " & Calculations.dblFuelPriceMV
        strsql = strsql & ", FuelPriceDHW = " & Calculations.dblFuelPriceDHW
        strsql = strsql & ", FuelPriceDHWSummer = " & Calculations.dblFuelPriceDHWSummer
        strsql = strsql & ", FuelPriceSH = " & Calculations.dblFuelPriceSH
        strsql = strsql & ", FuelPriceCooling = " & Calculations.dblFuelPriceCooling
        strsql = strsql & ", Field256 = " & Calculations.dblField256
        strsql = strsql & ", Field257 = " & Calculations.dblField257
        strsql = strsql & ", Field258 = " & Calculations.dblField258
        ' Like Field208, this value comes from an integer member. The column literal is spelled
        ' "Field258Adjusted" while the member ends in "adjusted"; only the literal reaches the
        ' database.
        strsql = strsql & ", Field258Adjusted = " & Calculations.intField258adjusted
        strsql = strsql & ", Field261 = " & Calculations.dblField261
        ' Each numbered field from 261 to 264 is stored next to a separate Factor column. Both
        ' come straight from members, so this method does not multiply a field by its factor.
        strsql = strsql & ", Field261Factor = " & Calculations.dblField261Factor
        strsql = strsql & ", Field262 = " & Calculations.dblField262
        strsql = strsql & ", Field262Factor = " & Calculations.dblField262Factor
        strsql = strsql & ", Field263 = " & Calculations.dblField263
        strsql = strsql & ", Field263Factor = " & Calculations.dblField263Factor
        strsql = strsql & ", Field264 = " & Calculations.dblField264
        strsql = strsql & ", Field264Factor = " & Calculations.dblField264Factor
        strsql = strsql & ", Field264Summer = " & Calculations.dblField264Summer
        strsql = strsql & ", Field265 = " & Calculations.dblField265
        strsql = strsql & ", Field266 = " & Calculations.dblField266
        strsql = strsql & ", Field267 = " & Calculations.dblField267
        strsql = strsql & ", Field268 = " & Calculations.dblField268
        ' The 269 columns take the suffixes MC, PV and MWT in that order. Column order has no
        ' effect on an UPDATE assignment list, so entries can be regrouped without changing the
        ' result.
        strsql = strsql & ", Field269MC = " & Calculations.dblField269MC
        strsql = strsql & ", Field269PV = " & Calculations.dblField269PV
        strsql = strsql & ", Field269MWT = " & Calculations.dblField269MWT
        strsql = strsql & ", Field270a = " & Calculations.dblField270a
        strsql = strsql & ", Field270b = " & Calculations.dblField270b
        strsql = strsql & ", Field270c = " & Calculations.dblField270c
        strsql = strsql & ", Field270d = " & Calculations.dblField270d
        strsql = strsql & ", Field270e = " & Calculations.dblField270e
        strsql = strsql & ", Field270f = " & Calculations.dblField270f
        strsql = strsql & ", Field270g = " & Calculations.dblField270g
        strsql = strsql & ", Field271a = " & Calculations.dblField271a
        strsql = strsql & ", Field271b = " & Calculations.dblField271b
        strsql = strsql & ", Field271c = " & Calculations.dblField271c
        strsql = strsql & ", Field271d = " & Calculations.dblField271d
        strsql = strsql & ", Field271e = " & Calculations.dblField271e
        strsql = strsql & ", Field271f = " & Calculations.dblField271f
        strsql = strsql & ", Field271g = " & Calculations.dblField271g
        strsql = strsql & ", Field272 = " & Calculations.dblField272
        strsql = strsql & ", Field273 = " & Calculations.dblField273
        strsql = strsql & ", Field274 = " & Calculations.dblField274
        ' Emissions come in Saved and Used pairs for each suffix. Leaving out one half of a pair
        ' leaves that column's old value in the row untouched instead of clearing it.
        strsql = strsql & ", SavedEmissionsPV = " & Calculations.dblSavedEmissionsPV
        strsql = strsql & ", UsedEmissionsPV = " & Calculations.dblUsedEmissionsPV
        strsql = strsql & ", SavedEmissionsMWT = " & Calculations.dblSavedEmissionsMWT
        strsql = strsql & ", UsedEmissionsMWT = " & Calculations.dblUsedEmissionsMWT
        strsql = strsql & ", SavedEmissionsMC = " & Calculations.dblSavedEmissionsMC
        strsql = strsql & ", UsedEmissionsMC = " & Calculations.dblUsedEmissionsMC
        strsql = strsql & ", SavedEmissionsHE = " & Calculations.dblSavedEmissionsHE
        strsql = strsql & ", UsedEmissionsHE = " & Calculations.dblUsedEmissionsHE
        strsql = strsql & ", SavedEmissionsNT = " & Calculations.dblSavedEmissionsNT
        strsql = strsql & ", UsedEmissionsNT = " & Calculations.dblUsedEmissionsNT
        strsql = strsql & ", SavedEmissionsNT2 = " & Calculations.dblSavedEmissionsNT2
        strsql = strsql & ", UsedEmissionsNT2 = " & Calculations.dblUsedEmissionsNT2
        strsql = strsql & ", SavedEmissionsNT3 = " & Calculations.dblSavedEmissionsNT3
        strsql = strsql & ", UsedEmissionsNT3 = " & Calculations.dblUsedEmissionsNT3
        strsql = strsql & ", SavedEmissionsNT4 = " & Calculations.dblSavedEmissionsNT4
        strsql = strsql & ", UsedEmissionsNT4 = " & Calculations.dblUsedEmissionsNT4
        strsql = strsql & ", SavedEmissionsNT5 = " & Calculations.dblSavedEmissionsNT5
        strsql = strsql & ", UsedEmissionsNT5 = " & Calculations.dblUsedEmissionsNT5
        strsql = strsql & ", SavedEmissionsNT6 = " & Calculations.dblSavedEmissionsNT6
        strsql = strsql & ", UsedEmissionsNT6 = " & Calculations.dblUsedEmissionsNT6
        ' Primary-energy columns repeat the numbered field set with a PrimaryEnergy or
        ' PrimaryFactor suffix. They are written from their own members rather than derived from
        ' the earlier columns.
        strsql = strsql & ", Field261PrimaryEnergy = " & Calculations.dblField261PrimaryEnergy
        strsql = strsql & ", Field261PrimaryFactor = " & Calculations.dblField261PrimaryFactor
        strsql = strsql & ", Field262PrimaryEnergy = " & Calculations.dblField262PrimaryEnergy
        strsql = strsql & ", Field262PrimaryFactor = " & Calculations.dblField262PrimaryFactor
        strsql = strsql & ", Field263PrimaryEnergy = " & Calculations.dblField263PrimaryEnergy
        strsql = strsql & ", Field263PrimaryFactor = " & Calculations.dblField263PrimaryFactor
        strsql = strsql & ", Field264PrimaryEnergy = " & Calculations.dblField264PrimaryEnergy
        strsql = strsql & ", Field264PrimaryFactor = " & Calculations.dblField264PrimaryFactor
        strsql = strsql & ", Field264SummerPrimaryEnergy = " & Calculations.dblField264SummerPrimaryEnergy
        strsql = strsql & ", Field265PrimaryEnergy = " & Calculations.dblField265PrimaryEnergy
        strsql = strsql & ", Field266PrimaryEnergy = " & Calculations.dblField266PrimaryEnergy
        strsql = strsql & ", Field267PrimaryEnergy = " & Calculations.dblField267PrimaryEnergy
        strsql = strsql & ", Field268PrimaryEnergy = " & Calculations.dblField268PrimaryEnergy
        strsql = strsql & ", Field269MCPrimaryEnergy = " & Calculations.dblField269MCPrimaryEnergy
        strsql = strsql & ", Field269PVPrimaryEnergy = " & Calculations.dblField269PVPrimaryEnergy
        strsql = strsql & ", Field269MWTPrimaryEnergy = " & Calculations.dblField269MWTPrimaryEnergy
        strsql = strsql & ", Field270aPrimaryEnergy = " & Calculations.dblField270aPrimaryEnergy
        strsql = strsql & ", Field270bPrimaryEnergy = " & Calculations.dblField270bPrimaryEnergy
        strsql = strsql & ", Field270cPrimaryEnergy = " & Calculations.dblField270cPrimaryEnergy
        strsql = strsql & ", Field270dPrimaryEnergy = " & Calculations.dblField270dPrimaryEnergy
        strsql = strsql & ", Field270ePrimaryEnergy = " & Calculations.dblField270ePrimaryEnergy
        strsql = strsql & ", Field270fPrimaryEnergy = " & Calculations.dblField270fPrimaryEnergy
        strsql = strsql & ", Field270gPrimaryEnergy = " & Calculations.dblField270gPrimaryEnergy
        strsql = strsql & ", Field271aPrimaryEnergy = " & Calculations.dblField271aPrimaryEnergy
        strsql = strsql & ", Field271bPrimaryEnergy = " & Calculations.dblField271bPrimaryEnergy
        strsql = strsql & ", Field271cPrimaryEnergy = " & Calculations.dblField271cPrimaryEnergy
        strsql = strsql & ", Field271dPrimaryEnergy = " & Calculations.dblField271dPrimaryEnergy
        strsql = strsql & ", Field271ePrimaryEnergy = " & Calculations.dblField271ePrimaryEnergy
        strsql = strsql & ", Field271fPrimaryEnergy = " & Calculations.dblField271fPrimaryEnergy
        strsql = strsql & ", Field271gPrimaryEnergy = " & Calculations.dblField271gPrimaryEnergy
        strsql = strsql & ", Field272PrimaryEnergy = " & Calculations.dblField272PrimaryEnergy
        strsql = strsql & ", Field273PrimaryEnergy = " & Calculations.dblField273PrimaryEnergy
        strsql = strsql & ", Field274PrimaryEnergy = " & Calculations.dblField274PrimaryEnergy
        ' The Saved and Used primary-energy pairs mirror the emissions pairs above, with the same
        ' suffix set from PV through NT6.
        strsql = strsql & ", SavedPrimaryEnergyPV = " & Calculations.dblSavedPrimaryEnergyPV
        strsql = strsql & ", UsedPrimaryEnergyPV = " & Calculations.dblUsedPrimaryEnergyPV
        strsql = strsql & ", SavedPrimaryEnergyMWT = " & Calculations.dblSavedPrimaryEnergyMWT
        strsql = strsql & ", UsedPrimaryEnergyMWT = " & Calculations.dblUsedPrimaryEnergyMWT
        strsql = strsql & ", SavedPrimaryEnergyMC = " & Calculations.dblSavedPrimaryEnergyMC
        strsql = strsql & ", UsedPrimaryEnergyMC = " & Calculations.dblUsedPrimaryEnergyMC
        strsql = strsql & ", SavedPrimaryEnergyHE = " & Calculations.dblSavedPrimaryEnergyHE
        strsql = strsql & ", UsedPrimaryEnergyHE = " & Calculations.dblUsedPrimaryEnergyHE
        strsql = strsql & ", SavedPrimaryEnergyNT = " & Calculations.dblSavedPrimaryEnergyNT
        strsql = strsql & ", UsedPrimaryEnergyNT = " & Calculations.dblUsedPrimaryEnergyNT
        strsql = strsql & ", SavedPrimaryEnergyNT2 = " & Calculations.dblSavedPrimaryEnergyNT2
        strsql = strsql & ", UsedPrimaryEnergyNT2 = " & Calculations.dblUsedPrimaryEnergyNT2
        strsql = strsql & ", SavedPrimaryEnergyNT3 = " & Calculations.dblSavedPrimaryEnergyNT3
        strsql = strsql & ", UsedPrimaryEnergyNT3 = " & Calculations.dblUsedPrimaryEnergyNT3
        strsql = strsql & ", SavedPrimaryEnergyNT4 = " & Calculations.dblSavedPrimaryEnergyNT4
        strsql = strsql & ", UsedPrimaryEnergyNT4 = " & Calculations.dblUsedPrimaryEnergyNT4
        strsql = strsql & ", SavedPrimaryEnergyNT5 = " & Calculations.dblSavedPrimaryEnergyNT5
        strsql = strsql & ", UsedPrimaryEnergyNT5 = " & Calculations.dblUsedPrimaryEnergyNT5
        strsql = strsql & ", SavedPrimaryEnergyNT6 = " & Calculations.dblSavedPrimaryEnergyNT6
        ' This is the last pair, and no comma is appended after it. A new column goes after this
        ' line as another ", Name = " pair inside the Try, so that it is also formatted under the
        ' invariant culture.
        strsql = strsql & ", UsedPrimaryEnergyNT6 = " & Calculations.dblUsedPrimaryEnergyNT6
        Finally
            ' Runs on both normal completion and exceptions, so the culture change never outlives
            ' this call. Because CurrentCulture is per-thread, skipping this would change number
            ' and date formatting for everything later executed on the same thread.
            System.Threading.Thread.CurrentThread.CurrentCulture = previousCulture
        End Try


        ' Assigning to the function name sets the return value. This line is reached only when
        ' every member read succeeded, so a caller never receives a partially built list.
        FormatUpdate_CalculationsIndividual = strsql
    End Function
#End Region
End Class
