' Turns one SAP2009XMLresults object into the comma-separated "Column = value" list of a SQL
' UPDATE for the community calculation columns. The single function reads each result member in
' turn and appends it as text, so the output order follows the code order, starting with
' PropertyCode. While it builds the text, it switches the current thread to the invariant culture,
' then restores the previous culture in a Finally block, so decimal numbers use a period whatever
' the regional settings. The returned text has no UPDATE, SET or WHERE keyword; it is a fragment
' for a caller to place inside a full statement.
Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "SQL UPDATES"
    ''' <summary>
    ''' Reads each member of Calculations once and returns the pairs joined with ", ". Calculations
    ''' must not be Nothing: the first member read would throw NullReferenceException, the Finally
    ''' block would still put the culture back, and the exception would reach the caller. No value
    ''' is rounded, converted or checked here; each number appears as VB's string conversion of it
    ''' under the invariant culture, so very large or tiny values come out in exponent form such as
    ''' 1E+20.
    ''' </summary>
    Public Function FormatUpdate_CalculationsCommunity(ByVal Calculations As SAP2009Calculations.SAP2009XMLresults) As String

        ' Starts as Nothing; VB's & treats Nothing as contributing no characters, so the first
        ' append yields just "PropertyCode = ..." and only the later pairs need a leading comma.
        Dim strSQL As String = Nothing
        ' Captured before the Try so the Finally block has the caller's culture to put back, even
        ' if the switch or any later step throws.
        Dim savedCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        Try
        ' VB's & converts each Double using the current culture. Under a German culture, 1234.5
        ' would become "1234,5", and that extra comma would split one value into two list items
        ' and break the SET list; the invariant culture gives "1234.5". The setting applies per
        ' thread, so other threads are unaffected, but anything that runs on this thread before
        ' the Finally, including whatever runs when the members below are read, also sees the
        ' invariant culture.
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture

        'all the items on the Community Calculations interface worksheet
        strSQL = strSQL & "PropertyCode = " & Calculations.PropertyCode
        ' From here on every pair begins with ", " so the list stays a valid comma-separated
        ' sequence. A line added anywhere after PropertyCode must keep that prefix and use a
        ' column name not already listed, since common SQL engines reject a SET list that names
        ' the same column twice.
        strSQL = strSQL & ", Field301 = " & Calculations.dblField301
        strSQL = strSQL & ", Field302 = " & Calculations.dblField302
        strSQL = strSQL & ", Field303a = " & Calculations.dblField303a
        ' Columns with a _DHW suffix are written next to their base column but come from separate
        ' members, so each pair is copied on its own and neither value is derived from the other
        ' here.
        strSQL = strSQL & ", Field303a_DHW = " & Calculations.dblField303a_DHW
        strSQL = strSQL & ", Field303b = " & Calculations.dblField303b
        strSQL = strSQL & ", Field303b_DHW = " & Calculations.dblField303b_DHW
        strSQL = strSQL & ", Field303c = " & Calculations.dblField303c
        strSQL = strSQL & ", Field303c_DHW = " & Calculations.dblField303c_DHW
        strSQL = strSQL & ", Field303d = " & Calculations.dblField303d
        strSQL = strSQL & ", Field303e = " & Calculations.dblField303e
        strSQL = strSQL & ", Field304a = " & Calculations.dblField304a
        strSQL = strSQL & ", Field304b = " & Calculations.dblField304b
        strSQL = strSQL & ", Field304c = " & Calculations.dblField304c
        strSQL = strSQL & ", Field304d = " & Calculations.dblField304d
        strSQL = strSQL & ", Field304e = " & Calculations.dblField304e
        strSQL = strSQL & ", Field305 = " & Calculations.dblField305
        strSQL = strSQL & ", Field305a = " & Calculations.dblField305a
        strSQL = strSQL & ", Field305a_DHW = " & Calculations.dblField305a_DHW
        strSQL = strSQL & ", Field306 = " & Calculations.dblField306
        strSQL = strSQL & ", Field306_DHW = " & Calculations.dblField306_DHW
        strSQL = strSQL & ", Field307a = " & Calculations.dblField307a
        strSQL = strSQL & ", Field307b = " & Calculations.dblField307b
        strSQL = strSQL & ", Field307c = " & Calculations.dblField307c
        strSQL = strSQL & ", Field307d = " & Calculations.dblField307d
        strSQL = strSQL & ", Field307e = " & Calculations.dblField307e
        strSQL = strSQL & ", Field308 = " & Calculations.dblField308


        strSQL = strSQL & ", Field309 = " & Calculations.dblField309
        strSQL = strSQL & ", Field310a = " & Calculations.dblField310a
        strSQL = strSQL & ", Field310a_DHW = " & Calculations.dblField310a_DHW
        strSQL = strSQL & ", Field310b = " & Calculations.dblField310b
        strSQL = strSQL & ", Field310b_DHW = " & Calculations.dblField310b_DHW
        strSQL = strSQL & ", Field310c = " & Calculations.dblField310c
        strSQL = strSQL & ", Field310c_DHW = " & Calculations.dblField310c_DHW
        strSQL = strSQL & ", Field310d = " & Calculations.dblField310d
        strSQL = strSQL & ", Field310e = " & Calculations.dblField310e

        strSQL = strSQL & ", Field311 = " & Calculations.dblField311
        strSQL = strSQL & ", Field312 = " & Calculations.dblField312
        strSQL = strSQL & ", Field313 = " & Calculations.dblField313
        strSQL = strSQL & ", Field313_DHW = " & Calculations.dblField313_DHW
        strSQL = strSQL & ", Field314 = " & Calculations.dblField314
        strSQL = strSQL & ", Field315 = " & Calculations.dblField315
        ' Numbering jumps from 315 to 330, and letters skip within groups (330a, 330b, then 330g).
        ' Only the columns listed are set, so any other column of the target row keeps its current
        ' value when the statement runs.
        strSQL = strSQL & ", Field330a = " & Calculations.dblField330a
        strSQL = strSQL & ", Field330b = " & Calculations.dblField330b
        strSQL = strSQL & ", Field330g = " & Calculations.dblField330g
        strSQL = strSQL & ", Field331 = " & Calculations.dblField331
        strSQL = strSQL & ", Field332 = " & Calculations.dblField332
        strSQL = strSQL & ", Field333 = " & Calculations.dblField333
        strSQL = strSQL & ", Field334 = " & Calculations.dblField334
        strSQL = strSQL & ", Field336a = " & Calculations.dblField336a
        strSQL = strSQL & ", Field336b = " & Calculations.dblField336b
        strSQL = strSQL & ", Field336c = " & Calculations.dblField336c
        strSQL = strSQL & ", Field336d = " & Calculations.dblField336d
        strSQL = strSQL & ", Field336e = " & Calculations.dblField336e
        strSQL = strSQL & ", Field336f = " & Calculations.dblField336f
        strSQL = strSQL & ", Field336g = " & Calculations.dblField336g
        strSQL = strSQL & ", Field337a = " & Calculations.dblField337a
        strSQL = strSQL & ", Field337b = " & Calculations.dblField337b
        strSQL = strSQL & ", Field337c = " & Calculations.dblField337c
        strSQL = strSQL & ", Field337d = " & Calculations.dblField337d
        strSQL = strSQL & ", Field337e = " & Calculations.dblField337e
        strSQL = strSQL & ", Field337f = " & Calculations.dblField337f
        strSQL = strSQL & ", Field337g = " & Calculations.dblField337g
        strSQL = strSQL & ", Field340a = " & Calculations.dblField340a
        strSQL = strSQL & ", Field340b = " & Calculations.dblField340b
        strSQL = strSQL & ", Field340c = " & Calculations.dblField340c
        strSQL = strSQL & ", Field340d = " & Calculations.dblField340d
        strSQL = strSQL & ", Field340e = " & Calculations.dblField340e
        strSQL = strSQL & ", Field341 = " & Calculations.dblField341

        strSQL = strSQL & ", Field342a = " & Calculations.dblField342a
        strSQL = strSQL & ", Field342b = " & Calculations.dblField342b
        strSQL = strSQL & ", Field342c = " & Calculations.dblField342c
        strSQL = strSQL & ", Field342d = " & Calculations.dblField342d
        strSQL = strSQL & ", Field342e = " & Calculations.dblField342e
        strSQL = strSQL & ", Field343 = " & Calculations.dblField343
        strSQL = strSQL & ", Field344 = " & Calculations.dblField344
        strSQL = strSQL & ", Field345 = " & Calculations.dblField345
        strSQL = strSQL & ", Field346 = " & Calculations.dblField346
        strSQL = strSQL & ", Field347 = " & Calculations.dblField347
        strSQL = strSQL & ", Field348 = " & Calculations.dblField348
        strSQL = strSQL & ", Field349 = " & Calculations.dblField349
        strSQL = strSQL & ", Field349MV = " & Calculations.dblField349MV
        strSQL = strSQL & ", Field350 = " & Calculations.dblField350
        strSQL = strSQL & ", Field351 = " & Calculations.dblField351
        ' Field352 is written as PV and MWT parts plus a Total. The Total comes from its own
        ' member and is not computed from the two parts here, so whatever the member holds is
        ' stored as is.
        strSQL = strSQL & ", Field352PV = " & Calculations.dblField352PV
        strSQL = strSQL & ", Field352MWT = " & Calculations.dblField352MWT
        strSQL = strSQL & ", Field352Total = " & Calculations.dblField352Total
        strSQL = strSQL & ", Field353a = " & Calculations.dblField353a
        strSQL = strSQL & ", Field353b = " & Calculations.dblField353b
        strSQL = strSQL & ", Field353c = " & Calculations.dblField353c
        strSQL = strSQL & ", Field353d = " & Calculations.dblField353d
        strSQL = strSQL & ", Field353e = " & Calculations.dblField353e
        strSQL = strSQL & ", Field353f = " & Calculations.dblField353f
        strSQL = strSQL & ", Field353g = " & Calculations.dblField353g
        ' Field353Total, and Field354Total below, likewise take totals from their own members
        ' rather than summing the a to g entries above them.
        strSQL = strSQL & ", Field353Total = " & Calculations.dblField353Total
        strSQL = strSQL & ", Field354a = " & Calculations.dblField354a
        strSQL = strSQL & ", Field354b = " & Calculations.dblField354b
        strSQL = strSQL & ", Field354c = " & Calculations.dblField354c
        strSQL = strSQL & ", Field354d = " & Calculations.dblField354d
        strSQL = strSQL & ", Field354e = " & Calculations.dblField354e
        strSQL = strSQL & ", Field354f = " & Calculations.dblField354f
        strSQL = strSQL & ", Field354g = " & Calculations.dblField354g
        strSQL = strSQL & ", Field354Total = " & Calculations.dblField354Total
        strSQL = strSQL & ", Field355 = " & Calculations.dblField355

        ' Fuel price columns pair MH and DHW for CHP and for C2 to C5; all ten values are copied
        ' straight from members whose names match their columns.
        strSQL = strSQL & ", FuelPriceMH_CHP = " & Calculations.dblFuelPriceMH_CHP
        strSQL = strSQL & ", FuelPriceDHW_CHP = " & Calculations.dblFuelPriceDHW_CHP
        strSQL = strSQL & ", FuelPriceMH_C2 = " & Calculations.dblFuelPriceMH_C2
        strSQL = strSQL & ", FuelPriceDHW_C2 = " & Calculations.dblFuelPriceDHW_C2
        strSQL = strSQL & ", FuelPriceMH_C3 = " & Calculations.dblFuelPriceMH_C3
        strSQL = strSQL & ", FuelPriceDHW_C3 = " & Calculations.dblFuelPriceDHW_C3
        strSQL = strSQL & ", FuelPriceMH_C4 = " & Calculations.dblFuelPriceMH_C4
        strSQL = strSQL & ", FuelPriceDHW_C4 = " & Calculations.dblFuelPriceDHW_C4
        strSQL = strSQL & ", FuelPriceMH_C5 = " & Calculations.dblFuelPriceMH_C5
        strSQL = strSQL & ", FuelPriceDHW_C5 = " & Calculations.dblFuelPriceDHW_C5

        ' HWO prices are written for CHP, C2 and C3 only, so no HWO column for C4 or C5 is touched
        ' by this statement.
        strSQL = strSQL & ", FuelPriceHWO_CHP = " & Calculations.dblFuelPriceHWO_CHP
        strSQL = strSQL & ", FuelPriceHWO_C2 = " & Calculations.dblFuelPriceHWO_C2
        strSQL = strSQL & ", FuelPriceHWO_C3 = " & Calculations.dblFuelPriceHWO_C3

        strSQL = strSQL & ", Field356 = " & Calculations.dblField356
        strSQL = strSQL & ", Field357 = " & Calculations.dblField357
        strSQL = strSQL & ", Field358 = " & Calculations.dblField358
        ' Unlike the dbl members around it, this value comes from an int-prefixed member. If that
        ' member is an integer type, its text has no decimal point and the culture switch makes no
        ' difference to it; the column name is spelled Field358Adjusted regardless of the member's
        ' capitalisation.
        strSQL = strSQL & ", Field358Adjusted = " & Calculations.intField358adjusted
        strSQL = strSQL & ", Field361 = " & Calculations.dblField361
        strSQL = strSQL & ", Field361_DHW = " & Calculations.dblField361_DHW
        strSQL = strSQL & ", Field362 = " & Calculations.dblField362
        strSQL = strSQL & ", Field362_DHW = " & Calculations.dblField362_DHW
        strSQL = strSQL & ", Field363 = " & Calculations.dblField363
        ' Factor columns sit beside their base field. Both are copied as given, and no product or
        ' ratio between them is worked out in this method.
        strSQL = strSQL & ", Field363Factor = " & Calculations.dblField363Factor
        strSQL = strSQL & ", Field364 = " & Calculations.dblField364
        strSQL = strSQL & ", Field364Factor = " & Calculations.dblField364Factor
        strSQL = strSQL & ", Field365 = " & Calculations.dblField365
        strSQL = strSQL & ", Field365Factor = " & Calculations.dblField365Factor
        strSQL = strSQL & ", Field365_DHW = " & Calculations.dblField365_DHW

        strSQL = strSQL & ", Field366 = " & Calculations.dblField366
        strSQL = strSQL & ", Field366Factor = " & Calculations.dblField366Factor
        strSQL = strSQL & ", Field366_DHW = " & Calculations.dblField366_DHW

        strSQL = strSQL & ", Field367b = " & Calculations.dblField367b
        strSQL = strSQL & ", Field367b_DHW = " & Calculations.dblField367b_DHW

        strSQL = strSQL & ", Field367c = " & Calculations.dblField367c
        strSQL = strSQL & ", Field367c_DHW = " & Calculations.dblField367c_DHW

        strSQL = strSQL & ", Field367d = " & Calculations.dblField367d
        strSQL = strSQL & ", Field367e = " & Calculations.dblField367e

        strSQL = strSQL & ", Field368 = " & Calculations.dblField368
        strSQL = strSQL & ", Field368Factor = " & Calculations.dblField368Factor
        strSQL = strSQL & ", Field368_DHW = " & Calculations.dblField368_DHW

        strSQL = strSQL & ", Field369 = " & Calculations.dblField369
        strSQL = strSQL & ", Field369Factor = " & Calculations.dblField369Factor
        strSQL = strSQL & ", Field369_DHW = " & Calculations.dblField369_DHW

        strSQL = strSQL & ", Field370 = " & Calculations.dblField370
        strSQL = strSQL & ", Field370Factor = " & Calculations.dblField370Factor

        strSQL = strSQL & ", Field371 = " & Calculations.dblField371
        strSQL = strSQL & ", Field371Factor = " & Calculations.dblField371Factor

        strSQL = strSQL & ", Field372 = " & Calculations.dblField372
        strSQL = strSQL & ", Field372Factor = " & Calculations.dblField372Factor
        strSQL = strSQL & ", Field372_DHW = " & Calculations.dblField372_DHW

        strSQL = strSQL & ", Field373 = " & Calculations.dblField373
        ' Field373 has a ZC column where its neighbours have a Factor column, and further down it
        ' has PrimaryEnergy columns but no PrimaryFactor column.
        strSQL = strSQL & ", Field373ZC = " & Calculations.dblField373ZC
        strSQL = strSQL & ", Field373_DHW = " & Calculations.dblField373_DHW

        strSQL = strSQL & ", Field374 = " & Calculations.dblField374
        strSQL = strSQL & ", Field374Factor = " & Calculations.dblField374Factor

        strSQL = strSQL & ", Field375 = " & Calculations.dblField375
        strSQL = strSQL & ", Field376 = " & Calculations.dblField376
        strSQL = strSQL & ", Field377 = " & Calculations.dblField377
        strSQL = strSQL & ", Field378 = " & Calculations.dblField378
        strSQL = strSQL & ", Field379 = " & Calculations.dblField379

        ' The PV and MWT split used for Field352 repeats here for Field380, again as two separate
        ' members, with no total column written for this field.
        strSQL = strSQL & ", Field380PV = " & Calculations.dblField380PV
        strSQL = strSQL & ", Field380MWT = " & Calculations.dblField380MWT

        ' The a to g series for 381 and 382 become fourteen separate columns; their PrimaryEnergy
        ' counterparts follow with the same letters further down.
        strSQL = strSQL & ", Field381a = " & Calculations.dblField381a
        strSQL = strSQL & ", Field381b = " & Calculations.dblField381b
        strSQL = strSQL & ", Field381c = " & Calculations.dblField381c
        strSQL = strSQL & ", Field381d = " & Calculations.dblField381d
        strSQL = strSQL & ", Field381e = " & Calculations.dblField381e
        strSQL = strSQL & ", Field381f = " & Calculations.dblField381f
        strSQL = strSQL & ", Field381g = " & Calculations.dblField381g

        strSQL = strSQL & ", Field382a = " & Calculations.dblField382a
        strSQL = strSQL & ", Field382b = " & Calculations.dblField382b
        strSQL = strSQL & ", Field382c = " & Calculations.dblField382c
        strSQL = strSQL & ", Field382d = " & Calculations.dblField382d
        strSQL = strSQL & ", Field382e = " & Calculations.dblField382e
        strSQL = strSQL & ", Field382f = " & Calculations.dblField382f
        strSQL = strSQL & ", Field382g = " & Calculations.dblField382g

        strSQL = strSQL & ", Field383 = " & Calculations.dblField383
        strSQL = strSQL & ", Field384 = " & Calculations.dblField384
        strSQL = strSQL & ", Field385 = " & Calculations.dblField385

        ' In the primary energy block, each PrimaryEnergy value is written beside its
        ' PrimaryFactor where one exists, and some fields also have a _DHW primary energy column.
        ' Every value is read directly; none is multiplied out here.
        strSQL = strSQL & ", Field363PrimaryEnergy = " & Calculations.dblField363PrimaryEnergy
        strSQL = strSQL & ", Field363PrimaryFactor = " & Calculations.dblField363PrimaryFactor
        strSQL = strSQL & ", Field364PrimaryEnergy = " & Calculations.dblField364PrimaryEnergy
        strSQL = strSQL & ", Field364PrimaryFactor = " & Calculations.dblField364PrimaryFactor

        strSQL = strSQL & ", Field365PrimaryEnergy = " & Calculations.dblField365PrimaryEnergy
        strSQL = strSQL & ", Field365PrimaryFactor = " & Calculations.dblField365PrimaryFactor
        strSQL = strSQL & ", Field365PrimaryEnergy_DHW = " & Calculations.dblField365PrimaryEnergy_DHW

        strSQL = strSQL & ", Field366PrimaryEnergy = " & Calculations.dblField366PrimaryEnergy
        strSQL = strSQL & ", Field366PrimaryFactor = " & Calculations.dblField366PrimaryFactor
        strSQL = strSQL & ", Field366PrimaryEnergy_DHW = " & Calculations.dblField366PrimaryEnergy_DHW

        strSQL = strSQL & ", Field368PrimaryEnergy = " & Calculations.dblField368PrimaryEnergy
        strSQL = strSQL & ", Field368PrimaryFactor = " & Calculations.dblField368PrimaryFactor
        strSQL = strSQL & ", Field368PrimaryEnergy_DHW = " & Calculations.dblField368PrimaryEnergy_DHW

        strSQL = strSQL & ", Field369PrimaryEnergy = " & Calculations.dblField369PrimaryEnergy
        strSQL = strSQL & ", Field369PrimaryFactor = " & Calculations.dblField369PrimaryFactor
        strSQL = strSQL & ", Field369PrimaryEnergy_DHW = " & Calculations.dblField369PrimaryEnergy_DHW

        ' Factor comes before Energy here, the reverse of the neighbouring pairs. The order of
        ' pairs inside a SET list has no effect on the update, so either order stores the same
        ' values.
        strSQL = strSQL & ", Field370PrimaryFactor = " & Calculations.dblField370PrimaryFactor
        strSQL = strSQL & ", Field370PrimaryEnergy = " & Calculations.dblField370PrimaryEnergy

        strSQL = strSQL & ", Field371PrimaryEnergy = " & Calculations.dblField371PrimaryEnergy
        strSQL = strSQL & ", Field371PrimaryFactor = " & Calculations.dblField371PrimaryFactor

        strSQL = strSQL & ", Field372PrimaryEnergy = " & Calculations.dblField372PrimaryEnergy
        strSQL = strSQL & ", Field372PrimaryFactor = " & Calculations.dblField372PrimaryFactor
        strSQL = strSQL & ", Field372PrimaryEnergy_DHW = " & Calculations.dblField372PrimaryEnergy_DHW

        strSQL = strSQL & ", Field373PrimaryEnergy = " & Calculations.dblField373PrimaryEnergy
        strSQL = strSQL & ", Field373PrimaryEnergy_DHW = " & Calculations.dblField373PrimaryEnergy_DHW

        strSQL = strSQL & ", Field374PrimaryEnergy = " & Calculations.dblField374PrimaryEnergy
        strSQL = strSQL & ", Field374PrimaryFactor = " & Calculations.dblField374PrimaryFactor

        strSQL = strSQL & ", Field375PrimaryEnergy = " & Calculations.dblField375PrimaryEnergy
        strSQL = strSQL & ", Field376PrimaryEnergy = " & Calculations.dblField376PrimaryEnergy
        strSQL = strSQL & ", Field377PrimaryEnergy = " & Calculations.dblField377PrimaryEnergy
        strSQL = strSQL & ", Field378PrimaryEnergy = " & Calculations.dblField378PrimaryEnergy
        strSQL = strSQL & ", Field379PrimaryEnergy = " & Calculations.dblField379PrimaryEnergy
        ' Field380 primary energy follows the same PV and MWT split, again with no combined
        ' column.
        strSQL = strSQL & ", Field380PVPrimaryEnergy = " & Calculations.dblField380PVPrimaryEnergy
        strSQL = strSQL & ", Field380MWTPrimaryEnergy = " & Calculations.dblField380MWTPrimaryEnergy

        strSQL = strSQL & ", Field381aPrimaryEnergy = " & Calculations.dblField381aPrimaryEnergy
        strSQL = strSQL & ", Field381bPrimaryEnergy = " & Calculations.dblField381bPrimaryEnergy
        strSQL = strSQL & ", Field381cPrimaryEnergy = " & Calculations.dblField381cPrimaryEnergy
        strSQL = strSQL & ", Field381dPrimaryEnergy = " & Calculations.dblField381dPrimaryEnergy
        strSQL = strSQL & ", Field381ePrimaryEnergy = " & Calculations.dblField381ePrimaryEnergy
        strSQL = strSQL & ", Field381fPrimaryEnergy = " & Calculations.dblField381fPrimaryEnergy
        strSQL = strSQL & ", Field381gPrimaryEnergy = " & Calculations.dblField381gPrimaryEnergy


        strSQL = strSQL & ", Field382aPrimaryEnergy = " & Calculations.dblField382aPrimaryEnergy
        strSQL = strSQL & ", Field382bPrimaryEnergy = " & Calculations.dblField382bPrimaryEnergy
        strSQL = strSQL & ", Field382cPrimaryEnergy = " & Calculations.dblField382cPrimaryEnergy
        strSQL = strSQL & ", Field382dPrimaryEnergy = " & Calculations.dblField382dPrimaryEnergy
        strSQL = strSQL & ", Field382ePrimaryEnergy = " & Calculations.dblField382ePrimaryEnergy
        strSQL = strSQL & ", Field382fPrimaryEnergy = " & Calculations.dblField382fPrimaryEnergy
        strSQL = strSQL & ", Field382gPrimaryEnergy = " & Calculations.dblField382gPrimaryEnergy

        ' These are the last three pairs of the list. No trailing comma is added, so the fragment
        ' ends on a value and further text, such as a WHERE clause, can follow it after a space.
        strSQL = strSQL & ", Field383PrimaryEnergy = " & Calculations.dblField383PrimaryEnergy
        strSQL = strSQL & ", Field384PrimaryEnergy = " & Calculations.dblField384PrimaryEnergy
        strSQL = strSQL & ", Field385PrimaryEnergy = " & Calculations.dblField385PrimaryEnergy

        ' The Finally block runs before control leaves the function, so the caller receives text
        ' built under the invariant culture and is already back on its own culture when it uses
        ' that text.
        Return strSQL
        Finally
            ' Puts back the culture captured at the start on every exit, normal or by exception,
            ' so the invariant setting does not carry over to the rest of the thread's work.
            System.Threading.Thread.CurrentThread.CurrentCulture = savedCulture
        End Try

    End Function
#End Region


End Class
