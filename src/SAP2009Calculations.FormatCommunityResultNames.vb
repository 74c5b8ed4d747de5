' Builds one fixed, comma-separated string of names for the partial class SAP2009Calculations,
' which inherits SAP2009sqlInterface. The single function takes no input and reads no shared
' state, so every call returns the same text: it starts with PropertyCode and then appends each
' further name with a leading comma and space. The order of names in the result is exactly the
' order of the append statements, so moving, adding or removing a line changes both the position
' and the number of names a caller receives. Option Compare Text only changes how string
' comparisons behave in this file, and the function here makes none, so it does not affect the
' output.
Option Compare Text

Partial Public Class SAP2009Calculations
  Inherits SAP2009sqlInterface


  ''' <summary>
  ''' Returns the list with no leading or trailing separator, because the first name is appended
  ''' bare and every later name carries its own ", " prefix. Names are grouped by numeric stem, and
  ''' within several stems by suffix, for example Field303a followed by Field303a_DHW.
  ''' </summary>
  Function FormatAppend1_CalculationsCommunity() As String
    ' Starts as Nothing rather than an empty string. String concatenation treats a null String as
    ' empty, so after the first append the value is exactly "PropertyCode".
    Dim strFields As String = Nothing

    ' Must stay the first append and must keep no ", " prefix. If Field301 were appended before it
    ' instead, the result would begin ", Field301PropertyCode", giving a leading separator and two
    ' names fused together.
    strFields += "PropertyCode"

    ' Every name from here on is prefixed with ", ", which puts exactly one separator between
    ' neighbours; after this line the text reads "PropertyCode, Field301".
    strFields += ", Field301"
    strFields += ", Field302"
    strFields += ", Field303a"
    strFields += ", Field303a_DHW"
    strFields += ", Field303b"
    strFields += ", Field303b_DHW"
    strFields += ", Field303c"
    strFields += ", Field303c_DHW"
    strFields += ", Field303d"
    strFields += ", Field303e"

    strFields += ", Field304a"
    strFields += ", Field304b"
    strFields += ", Field304c"
    strFields += ", Field304d"
    strFields += ", Field304e"

    strFields += ", Field305"
    strFields += ", Field305a"
    strFields += ", Field305a_DHW"

    strFields += ", Field306"
    strFields += ", Field306_DHW"

    strFields += ", Field307a"
    strFields += ", Field307b"
    strFields += ", Field307c"
    strFields += ", Field307d"
    strFields += ", Field307e"
    strFields += ", Field308"
    strFields += ", Field309"

    strFields += ", Field310a"
    strFields += ", Field310a_DHW"
    strFields += ", Field310b"
    strFields += ", Field310b_DHW"
    strFields += ", Field310c"
    strFields += ", Field310c_DHW"
    strFields += ", Field310d"
    strFields += ", Field310e"

    strFields += ", Field311"
    strFields += ", Field312"
    strFields += ", Field313"
    strFields += ", Field313_DHW"
    strFields += ", Field314"
    strFields += ", Field315"

    strFields += ", Field330a"
    strFields += ", Field330b"
    strFields += ", Field330g"
    strFields += ", Field331"
    strFields += ", Field332"
    strFields += ", Field333"
    strFields += ", Field334"

    strFields += ", Field336a"
    strFields += ", Field336b"
    strFields += ", Field336c"
    strFields += ", Field336d"
    strFields += ", Field336e"
    strFields += ", Field336f"
    strFields += ", Field336g"

    strFields += ", Field337a"
    strFields += ", Field337b"
    strFields += ", Field337c"
    strFields += ", Field337d"
    strFields += ", Field337e"
    strFields += ", Field337f"
    strFields += ", Field337g"

    strFields += ", Field340a"
    strFields += ", Field340b"
    strFields += ", Field340c"
    strFields += ", Field340d"
    strFields += ", Field340e"

    strFields += ", Field341"

    strFields += ", Field342a"
    strFields += ", Field342b"
    strFields += ", Field342c"
    strFields += ", Field342d"
    strFields += ", Field342e"

    strFields += ", Field343"
    strFields += ", Field344"
    strFields += ", Field345"
    strFields += ", Field346"
    strFields += ", Field347"
    strFields += ", Field348"
    strFields += ", Field349"
    strFields += ", Field349MV"
    strFields += ", Field350"
    strFields += ", Field351"

    strFields += ", Field352PV"
    strFields += ", Field352MWT"
    strFields += ", Field352Total"

    ' The a-to-g series for Field353 and Field354 each end with a matching Total name, while the
    ' Field336 and Field337 series above stop at g with no Total.
    strFields += ", Field353a"
    strFields += ", Field353b"
    strFields += ", Field353c"
    strFields += ", Field353d"
    strFields += ", Field353e"
    strFields += ", Field353f"
    strFields += ", Field353g"
    strFields += ", Field353Total"

    strFields += ", Field354a"
    strFields += ", Field354b"
    strFields += ", Field354c"
    strFields += ", Field354d"
    strFields += ", Field354e"
    strFields += ", Field354f"
    strFields += ", Field354g"
    strFields += ", Field354Total"

    strFields += ", Field355"

    ' The FuelPrice names depart from the numbered Field pattern: they pair MH and DHW variants
    ' for CHP and C2 to C5, then add HWO variants for CHP, C2 and C3 only.
    strFields += ", FuelPriceMH_CHP"
    strFields += ", FuelPriceDHW_CHP"
    strFields += ", FuelPriceMH_C2"
    strFields += ", FuelPriceDHW_C2"
    strFields += ", FuelPriceMH_C3"
    strFields += ", FuelPriceDHW_C3"
    strFields += ", FuelPriceMH_C4"
    strFields += ", FuelPriceDHW_C4"
    strFields += ", FuelPriceMH_C5"
    strFields += ", FuelPriceDHW_C5"
    strFields += ", FuelPriceHWO_CHP"
    strFields += ", FuelPriceHWO_C2"
    strFields += ", FuelPriceHWO_C3"

    strFields += ", Field356"
    strFields += ", Field357"
    strFields += ", Field358"
    strFields += ", Field358Adjusted"

    strFields += ", Field361"
    strFields += ", Field361_DHW"

    strFields += ", Field362"
    strFields += ", Field362_DHW"

    ' From here many stems appear as a base name followed by a matching Factor name, and some add
    ' a _DHW name as well; Field373 instead pairs with Field373ZC and Field373_DHW.
    strFields += ", Field363"
    strFields += ", Field363Factor"
    strFields += ", Field364"
    strFields += ", Field364Factor"

    strFields += ", Field365"
    strFields += ", Field365Factor"
    strFields += ", Field365_DHW"

    strFields += ", Field366"
    strFields += ", Field366Factor"
    strFields += ", Field366_DHW"

    strFields += ", Field367b"
    strFields += ", Field367b_DHW"
    strFields += ", Field367c"
    strFields += ", Field367c_DHW"
    strFields += ", Field367d"
    strFields += ", Field367e"
    strFields += ", Field368"
    strFields += ", Field368Factor"
    strFields += ", Field368_DHW"
    strFields += ", Field369"
    strFields += ", Field369Factor"
    strFields += ", Field369_DHW"
    strFields += ", Field370"
    strFields += ", Field370Factor"
    strFields += ", Field371"
    strFields += ", Field371Factor"
    strFields += ", Field372"
    strFields += ", Field372Factor"
    strFields += ", Field372_DHW"

    strFields += ", Field373"
    strFields += ", Field373ZC"
    strFields += ", Field373_DHW"

    strFields += ", Field374"
    strFields += ", Field374Factor"

    strFields += ", Field375"
    strFields += ", Field376"
    strFields += ", Field377"
    strFields += ", Field378"
    strFields += ", Field379"

    strFields += ", Field380PV"
    strFields += ", Field380MWT"

    strFields += ", Field381a"
    strFields += ", Field381b"
    strFields += ", Field381c"
    strFields += ", Field381d"
    strFields += ", Field381e"
    strFields += ", Field381f"
    strFields += ", Field381g"

    strFields += ", Field382a"
    strFields += ", Field382b"
    strFields += ", Field382c"
    strFields += ", Field382d"
    strFields += ", Field382e"
    strFields += ", Field382f"
    strFields += ", Field382g"

    strFields += ", Field383"
    strFields += ", Field384"
    strFields += ", Field385"

    ' A second pass over the 363 to 385 stems appends PrimaryEnergy names, with PrimaryFactor and
    ' PrimaryEnergy_DHW partners for most stems that had Factor or _DHW partners above. Field367b
    ' to Field367e and Field373ZC have no PrimaryEnergy name in this pass, and Field373 gets
    ' PrimaryEnergy and PrimaryEnergy_DHW only.
    strFields += ", Field363PrimaryEnergy"
    strFields += ", Field363PrimaryFactor"

    strFields += ", Field364PrimaryEnergy"
    strFields += ", Field364PrimaryFactor"

    strFields += ", Field365PrimaryEnergy"
    strFields += ", Field365PrimaryFactor"
    strFields += ", Field365PrimaryEnergy_DHW"

    strFields += ", Field366PrimaryEnergy"
    strFields += ", Field366PrimaryFactor"
    strFields += ", Field366PrimaryEnergy_DHW"

    strFields += ", Field368PrimaryEnergy"
    strFields += ", Field368PrimaryFactor"
    strFields += ", Field368PrimaryEnergy_DHW"
    strFields += ", Field369PrimaryEnergy"
    strFields += ", Field369PrimaryFactor"
    strFields += ", Field369PrimaryEnergy_DHW"
    strFields += ", Field370PrimaryEnergy"
    strFields += ", Field370PrimaryFactor"
    strFields += ", Field371PrimaryEnergy"
    strFields += ", Field371PrimaryFactor"
    strFields += ", Field372PrimaryEnergy"
    strFields += ", Field372PrimaryFactor"
    strFields += ", Field372PrimaryEnergy_DHW"

    strFields += ", Field373PrimaryEnergy"
    strFields += ", Field373PrimaryEnergy_DHW"

    strFields += ", Field374PrimaryEnergy"
    strFields += ", Field374PrimaryFactor"

    strFields += ", Field375PrimaryEnergy"
    strFields += ", Field376PrimaryEnergy"
    strFields += ", Field377PrimaryEnergy"
    strFields += ", Field378PrimaryEnergy"
    strFields += ", Field379PrimaryEnergy"

    strFields += ", Field380PVPrimaryEnergy"
    strFields += ", Field380MWTPrimaryEnergy"

    strFields += ", Field381aPrimaryEnergy"
    strFields += ", Field381bPrimaryEnergy"
    strFields += ", Field381cPrimaryEnergy"
    strFields += ", Field381dPrimaryEnergy"
    strFields += ", Field381ePrimaryEnergy"
    strFields += ", Field381fPrimaryEnergy"
    strFields += ", Field381gPrimaryEnergy"

    strFields += ", Field382aPrimaryEnergy"
    strFields += ", Field382bPrimaryEnergy"
    strFields += ", Field382cPrimaryEnergy"
    strFields += ", Field382dPrimaryEnergy"
    strFields += ", Field382ePrimaryEnergy"
    strFields += ", Field382fPrimaryEnergy"
    strFields += ", Field382gPrimaryEnergy"

    strFields += ", Field383PrimaryEnergy"
    strFields += ", Field384PrimaryEnergy"
    strFields += ", Field385PrimaryEnergy"

    ' Each += above builds a new String because String is immutable, so the returned value is
    ' built afresh on every call and nothing is kept between calls.
    Return strFields
  End Function

End Class
