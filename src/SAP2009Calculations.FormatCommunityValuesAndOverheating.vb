' Turns a SAP2009XMLresults object into comma-separated text for two groups of results. The
' community routine writes one row of values: PropertyCode, then the dblField3xx values, the fuel
' prices, one integer and the PrimaryEnergy and PrimaryFactor values, in a fixed order. While it
' runs it switches the thread to the invariant culture, and it puts the old culture back
' afterwards. The overheating routines form a pair: one lists eleven field names, and the other
' writes "Name = value" pairs for the same names in the same order, formatting numbers with Str.
Option Compare Text

Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.Data.SqlClient

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

    ''' <summary>
    ''' Builds the row by adding ", " and one value per line, so the result is purely positional.
    ''' Anything that reads it must expect the values in exactly this order, and inserting or moving
    ''' a line shifts every later value. For example, PropertyCode P01 with dblField301 = 1.5 and
    ''' dblField302 = 0 starts the row as "P01, 1.5, 0, ...".
    ''' </summary>
    Function FormatAppend2_CalculationsCommunity(ByVal Calculations As SAP2009XMLresults) As String
        Dim output As String = Nothing
        ' Captured before the switch and outside the Try, so the Finally block always has the
        ' caller's culture to restore, even if the very first property read fails.
        Dim previousCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        ' Changes only the current thread's culture. Other threads are unaffected, and string
        ' conversions in code this method calls on this thread will also see the invariant culture
        ' until the Finally block runs.
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
        Try
        ' output starts as Nothing, and & treats Nothing as an empty string. So the first value
        ' gets no leading separator, and N values end up with N-1 separators. PropertyCode is
        ' added as it stands, with no quoting and no sqlText wrapping.
        output = output & Calculations.PropertyCode
        ' Each Double is turned into text under the invariant culture set above, so 1.5 stays
        ' "1.5" and never splits into two values, whatever the user's culture.
        output = output & ", " & Calculations.dblField301
        output = output & ", " & Calculations.dblField302
        output = output & ", " & Calculations.dblField303a
        output = output & ", " & Calculations.dblField303a_DHW
        output = output & ", " & Calculations.dblField303b
        output = output & ", " & Calculations.dblField303b_DHW
        output = output & ", " & Calculations.dblField303c
        output = output & ", " & Calculations.dblField303c_DHW
        output = output & ", " & Calculations.dblField303d
        output = output & ", " & Calculations.dblField303e
        output = output & ", " & Calculations.dblField304a
        output = output & ", " & Calculations.dblField304b
        output = output & ", " & Calculations.dblField304c
        output = output & ", " & Calculations.dblField304d
        output = output & ", " & Calculations.dblField304e
        output = output & ", " & Calculations.dblField305
        output = output & ", " & Calculations.dblField305a
        output = output & ", " & Calculations.dblField305a_DHW
        output = output & ", " & Calculations.dblField306
        output = output & ", " & Calculations.dblField306_DHW
        output = output & ", " & Calculations.dblField307a
        output = output & ", " & Calculations.dblField307b
        output = output & ", " & Calculations.dblField307c
        output = output & ", " & Calculations.dblField307d
        output = output & ", " & Calculations.dblField307e
        output = output & ", " & Calculations.dblField308
        output = output & ", " & Calculations.dblField309
        output = output & ", " & Calculations.dblField310a
        output = output & ", " & Calculations.dblField310a_DHW
        output = output & ", " & Calculations.dblField310b
        output = output & ", " & Calculations.dblField310b_DHW
        output = output & ", " & Calculations.dblField310c
        output = output & ", " & Calculations.dblField310c_DHW
        output = output & ", " & Calculations.dblField310d
        output = output & ", " & Calculations.dblField310e
        output = output & ", " & Calculations.dblField311
        output = output & ", " & Calculations.dblField312
        output = output & ", " & Calculations.dblField313
        output = output & ", " & Calculations.dblField313_DHW
        output = output & ", " & Calculations.dblField314
        output = output & ", " & Calculations.dblField315
        output = output & ", " & Calculations.dblField330a
        output = output & ", " & Calculations.dblField330b
        output = output & ", " & Calculations.dblField330g
        output = output & ", " & Calculations.dblField331
        output = output & ", " & Calculations.dblField332
        output = output & ", " & Calculations.dblField333
        output = output & ", " & Calculations.dblField334
        output = output & ", " & Calculations.dblField336a
        output = output & ", " & Calculations.dblField336b
        output = output & ", " & Calculations.dblField336c
        output = output & ", " & Calculations.dblField336d
        output = output & ", " & Calculations.dblField336e
        output = output & ", " & Calculations.dblField336f
        output = output & ", " & Calculations.dblField336g
        output = output & ", " & Calculations.dblField337a
        output = output & ", " & Calculations.dblField337b
        output = output & ", " & Calculations.dblField337c
        output = output & ", " & Calculations.dblField337d
        output = output & ", " & Calculations.dblField337e
        output = output & ", " & Calculations.dblField337f
        output = output & ", " & Calculations.dblField337g
        output = output & ", " & Calculations.dblField340a
        output = output & ", " & Calculations.dblField340b
        output = output & ", " & Calculations.dblField340c
        output = output & ", " & Calculations.dblField340d
        output = output & ", " & Calculations.dblField340e
        output = output & ", " & Calculations.dblField341
        output = output & ", " & Calculations.dblField342a
        output = output & ", " & Calculations.dblField342b
        output = output & ", " & Calculations.dblField342c
        output = output & ", " & Calculations.dblField342d
        output = output & ", " & Calculations.dblField342e
        output = output & ", " & Calculations.dblField343
        output = output & ", " & Calculations.dblField344
        output = output & ", " & Calculations.dblField345
        output = output & ", " & Calculations.dblField346
        output = output & ", " & Calculations.dblField347
        output = output & ", " & Calculations.dblField348
        output = output & ", " & Calculations.dblField349
        output = output & ", " & Calculations.dblField349MV
        output = output & ", " & Calculations.dblField350
        output = output & ", " & Calculations.dblField351
        output = output & ", " & Calculations.dblField352PV
        output = output & ", " & Calculations.dblField352MWT
        output = output & ", " & Calculations.dblField352Total
        output = output & ", " & Calculations.dblField353a
        output = output & ", " & Calculations.dblField353b
        output = output & ", " & Calculations.dblField353c
        output = output & ", " & Calculations.dblField353d
        output = output & ", " & Calculations.dblField353e
        output = output & ", " & Calculations.dblField353f
        output = output & ", " & Calculations.dblField353g
        output = output & ", " & Calculations.dblField353Total
        output = output & ", " & Calculations.dblField354a
        output = output & ", " & Calculations.dblField354b
        output = output & ", " & Calculations.dblField354c
        output = output & ", " & Calculations.dblField354d
        output = output & ", " & Calculations.dblField354e
        output = output & ", " & Calculations.dblField354f
        output = output & ", " & Calculations.dblField354g
        output = output & ", " & Calculations.dblField354Total
        output = output & ", " & Calculations.dblField355
        ' The fuel price values sit between dblField355 and dblField356. Like every other entry,
        ' their place in the row is fixed by line order alone.
        output = output & ", " & Calculations.dblFuelPriceMH_CHP
        output = output & ", " & Calculations.dblFuelPriceDHW_CHP
        output = output & ", " & Calculations.dblFuelPriceMH_C2
        output = output & ", " & Calculations.dblFuelPriceDHW_C2
        output = output & ", " & Calculations.dblFuelPriceMH_C3
        output = output & ", " & Calculations.dblFuelPriceDHW_C3
        output = output & ", " & Calculations.dblFuelPriceMH_C4
        output = output & ", " & Calculations.dblFuelPriceDHW_C4
        output = output & ", " & Calculations.dblFuelPriceMH_C5
        output = output & ", " & Calculations.dblFuelPriceDHW_C5
        output = output & ", " & Calculations.dblFuelPriceHWO_CHP
        output = output & ", " & Calculations.dblFuelPriceHWO_C2
        output = output & ", " & Calculations.dblFuelPriceHWO_C3
        output = output & ", " & Calculations.dblField356
        output = output & ", " & Calculations.dblField357
        output = output & ", " & Calculations.dblField358
        ' This is the only value here whose name starts with int rather than dbl. The shown code
        ' doesn't reveal its type, so it is not certain it is formatted like the doubles around
        ' it.
        output = output & ", " & Calculations.intField358adjusted
        output = output & ", " & Calculations.dblField361
        output = output & ", " & Calculations.dblField361_DHW
        output = output & ", " & Calculations.dblField362
        output = output & ", " & Calculations.dblField362_DHW
        output = output & ", " & Calculations.dblField363
        output = output & ", " & Calculations.dblField363Factor
        output = output & ", " & Calculations.dblField364
        output = output & ", " & Calculations.dblField364Factor
        output = output & ", " & Calculations.dblField365
        output = output & ", " & Calculations.dblField365Factor
        output = output & ", " & Calculations.dblField365_DHW
        output = output & ", " & Calculations.dblField366
        output = output & ", " & Calculations.dblField366Factor
        output = output & ", " & Calculations.dblField366_DHW
        output = output & ", " & Calculations.dblField367b
        output = output & ", " & Calculations.dblField367b_DHW
        output = output & ", " & Calculations.dblField367c
        output = output & ", " & Calculations.dblField367c_DHW
        output = output & ", " & Calculations.dblField367d
        output = output & ", " & Calculations.dblField367e
        output = output & ", " & Calculations.dblField368
        output = output & ", " & Calculations.dblField368Factor
        output = output & ", " & Calculations.dblField368_DHW
        output = output & ", " & Calculations.dblField369
        output = output & ", " & Calculations.dblField369Factor
        output = output & ", " & Calculations.dblField369_DHW
        output = output & ", " & Calculations.dblField370
        output = output & ", " & Calculations.dblField370Factor
        output = output & ", " & Calculations.dblField371
        output = output & ", " & Calculations.dblField371Factor
        output = output & ", " & Calculations.dblField372
        output = output & ", " & Calculations.dblField372Factor
        output = output & ", " & Calculations.dblField372_DHW
        output = output & ", " & Calculations.dblField373
        output = output & ", " & Calculations.dblField373ZC
        output = output & ", " & Calculations.dblField373_DHW
        output = output & ", " & Calculations.dblField374
        output = output & ", " & Calculations.dblField374Factor
        output = output & ", " & Calculations.dblField375
        output = output & ", " & Calculations.dblField376
        output = output & ", " & Calculations.dblField377
        output = output & ", " & Calculations.dblField378
        output = output & ", " & Calculations.dblField379
        output = output & ", " & Calculations.dblField380PV
        output = output & ", " & Calculations.dblField380MWT
        output = output & ", " & Calculations.dblField381a
        output = output & ", " & Calculations.dblField381b
        output = output & ", " & Calculations.dblField381c
        output = output & ", " & Calculations.dblField381d
        output = output & ", " & Calculations.dblField381e
        output = output & ", " & Calculations.dblField381f
        output = output & ", " & Calculations.dblField381g
        output = output & ", " & Calculations.dblField382a
        output = output & ", " & Calculations.dblField382b
        output = output & ", " & Calculations.dblField382c
        output = output & ", " & Calculations.dblField382d
        output = output & ", " & Calculations.dblField382e
        output = output & ", " & Calculations.dblField382f
        output = output & ", " & Calculations.dblField382g
        output = output & ", " & Calculations.dblField383
        output = output & ", " & Calculations.dblField384
        output = output & ", " & Calculations.dblField385
        ' From here the row repeats the 363 to 385 series in its PrimaryEnergy and PrimaryFactor
        ' form. Not every field has a PrimaryFactor; 373, 375 to 379, 380 and 381 to 385 appear
        ' with PrimaryEnergy only.
        output = output & ", " & Calculations.dblField363PrimaryEnergy
        output = output & ", " & Calculations.dblField363PrimaryFactor
        output = output & ", " & Calculations.dblField364PrimaryEnergy
        output = output & ", " & Calculations.dblField364PrimaryFactor
        output = output & ", " & Calculations.dblField365PrimaryEnergy
        output = output & ", " & Calculations.dblField365PrimaryFactor
        output = output & ", " & Calculations.dblField365PrimaryEnergy_DHW
        output = output & ", " & Calculations.dblField366PrimaryEnergy
        output = output & ", " & Calculations.dblField366PrimaryFactor
        output = output & ", " & Calculations.dblField366PrimaryEnergy_DHW
        output = output & ", " & Calculations.dblField368PrimaryEnergy
        output = output & ", " & Calculations.dblField368PrimaryFactor
        output = output & ", " & Calculations.dblField368PrimaryEnergy_DHW
        output = output & ", " & Calculations.dblField369PrimaryEnergy
        output = output & ", " & Calculations.dblField369PrimaryFactor
        output = output & ", " & Calculations.dblField369PrimaryEnergy_DHW
        output = output & ", " & Calculations.dblField370PrimaryEnergy
        output = output & ", " & Calculations.dblField370PrimaryFactor
        output = output & ", " & Calculations.dblField371PrimaryEnergy
        output = output & ", " & Calculations.dblField371PrimaryFactor
        output = output & ", " & Calculations.dblField372PrimaryEnergy
        output = output & ", " & Calculations.dblField372PrimaryFactor
        output = output & ", " & Calculations.dblField372PrimaryEnergy_DHW
        output = output & ", " & Calculations.dblField373PrimaryEnergy
        output = output & ", " & Calculations.dblField373PrimaryEnergy_DHW
        output = output & ", " & Calculations.dblField374PrimaryEnergy
        output = output & ", " & Calculations.dblField374PrimaryFactor
        output = output & ", " & Calculations.dblField375PrimaryEnergy
        output = output & ", " & Calculations.dblField376PrimaryEnergy
        output = output & ", " & Calculations.dblField377PrimaryEnergy
        output = output & ", " & Calculations.dblField378PrimaryEnergy
        output = output & ", " & Calculations.dblField379PrimaryEnergy
        output = output & ", " & Calculations.dblField380PVPrimaryEnergy
        output = output & ", " & Calculations.dblField380MWTPrimaryEnergy
        output = output & ", " & Calculations.dblField381aPrimaryEnergy
        output = output & ", " & Calculations.dblField381bPrimaryEnergy
        output = output & ", " & Calculations.dblField381cPrimaryEnergy
        output = output & ", " & Calculations.dblField381dPrimaryEnergy
        output = output & ", " & Calculations.dblField381ePrimaryEnergy
        output = output & ", " & Calculations.dblField381fPrimaryEnergy
        output = output & ", " & Calculations.dblField381gPrimaryEnergy
        output = output & ", " & Calculations.dblField382aPrimaryEnergy
        output = output & ", " & Calculations.dblField382bPrimaryEnergy
        output = output & ", " & Calculations.dblField382cPrimaryEnergy
        output = output & ", " & Calculations.dblField382dPrimaryEnergy
        output = output & ", " & Calculations.dblField382ePrimaryEnergy
        output = output & ", " & Calculations.dblField382fPrimaryEnergy
        output = output & ", " & Calculations.dblField382gPrimaryEnergy
        output = output & ", " & Calculations.dblField383PrimaryEnergy
        output = output & ", " & Calculations.dblField384PrimaryEnergy
        ' This is the last value, so the row ends without a trailing comma.
        output = output & ", " & Calculations.dblField385PrimaryEnergy

        ' The string is fully built before Return hands it back. Restoring the culture in Finally
        ' therefore cannot change the text already returned.
        Return output
        Finally
            ' Runs on a normal return and on an exception alike. For example, if Calculations is
            ' Nothing, the first property read throws, and the caller's culture is still restored
            ' before the exception propagates.
            System.Threading.Thread.CurrentThread.CurrentCulture = previousCulture
        End Try
    End Function

    ''' <summary>
    ''' Builds comma-separated "Name = value" pairs for the eleven overheating fields. It does not
    ''' change the thread culture: it relies on Str, which always writes a full stop as the decimal
    ''' separator. For example, dblACH = 1.5 and dblP1 = -2 give "ACH =  1.5, P1 = -2".
    ''' </summary>
    Function FormatUpdate_CalculationsOverheating(ByVal Calculations As SAP2009XMLresults) As String
        ' Starts as Nothing, so the first pair gets no leading comma, just as in the community
        ' row.
        Dim output As String = Nothing

        ' PropertyCode is added without Str or sqlText, so its text is used exactly as the
        ' property gives it.
        output = output & "PropertyCode = " & Calculations.PropertyCode
        ' Str puts a space in front of a non-negative number, in the place a minus sign would
        ' take. So ITRating = 3 becomes "ITRating =  3", with two spaces, and -3 becomes "ITRating
        ' = -3".
        output = output & ", ITRating = " & Str(Calculations.ITRating)
        ' ITBand is the only value passed through sqlText before it is appended. Whatever sqlText
        ' returns is placed after "ITBand = " unchanged.
        output = output & ", ITBand = " & sqlText(Calculations.ITBand)
        ' Doubles here go through Str, so "ACH = 1.5" keeps its full stop whatever the culture.
        output = output & ", ACH = " & Str(Calculations.dblACH)
        ' Every remaining pair follows the same Str pattern. Each name must match its counterpart
        ' in FormatAppend1_CalculationsOverheating, since both methods describe the same eleven
        ' fields in the same order.
        output = output & ", P1 = " & Str(Calculations.dblP1)
        output = output & ", P2 = " & Str(Calculations.dblP2)
        output = output & ", Z1 = " & Str(Calculations.dblZ1)
        output = output & ", Z2 = " & Str(Calculations.dblZ2)
        output = output & ", ZBlinds = " & Str(Calculations.dblZBlinds)
        output = output & ", ZBlindsR = " & Str(Calculations.dblZBlindsR)
        ' TMass is the last pair, so the text ends without a trailing comma.
        output = output & ", TMass = " & Str(Calculations.dblTMass)

        ' With typical values, the result has the form "PropertyCode = P01, ITRating =  3, ITBand
        ' = ..., ..., TMass =  250".
        Return output
    End Function

    ''' <summary>
    ''' Takes no arguments and always returns the same eleven names: "PropertyCode, ITRating,
    ''' ITBand, ACH, P1, P2, Z1, Z2, ZBlinds, ZBlindsR, TMass".
    ''' </summary>
    Function FormatAppend1_CalculationsOverheating() As String
        Dim output As String = Nothing

        ' The first name has no separator because output begins as Nothing. Every later name is
        ' prefixed with ", ".
        output = output & "PropertyCode"
        output = output & ", ITRating"
        output = output & ", ITBand"
        output = output & ", ACH"
        output = output & ", P1"
        output = output & ", P2"
        output = output & ", Z1"
        output = output & ", Z2"
        output = output & ", ZBlinds"
        output = output & ", ZBlindsR"
        ' The order here must match the order of any value row written for these names. To add a
        ' field, put its name both here and in FormatUpdate_CalculationsOverheating, at the same
        ' position.
        output = output & ", TMass"

        ' Returns the completed name list. Nothing is read from Calculations or from the thread
        ' culture, so the result is the same on every call.
        Return output
    End Function
End Class
