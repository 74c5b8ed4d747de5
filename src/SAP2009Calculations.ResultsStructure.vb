' Declares a serializable value type that holds every figure the partial SAP2009Calculations class
' produces for one calculation run: ratings and bands, monthly and per-opening arrays, fuel
' prices, emissions and primary-energy terms. It contains no logic, so other partial files of the
' class fill it and read it, and these declarations are the only contract between those steps.
' Inside a Structure, fields declared with Dim are Public, so every member here can be reached
' from outside, whatever its prefix or underscore. A new instance starts with numbers at zero,
' Booleans False, and strings and arrays as Nothing until some code assigns or ReDims them. Option
' Compare Text affects string comparisons written in this file only, not those in the other
' partial files of the class.
Option Compare Text

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "Declarations"

    ''' <summary>
    ''' The runtime serializer writes every field of the structure, including the underscore-named
    ''' ones and the contents of each array. Adding a field whose type cannot be serialized makes
    ''' serializing the whole structure throw, not just that field.
    ''' </summary>
    <System.Serializable()> _
    Public Structure SAP2009XMLresults
        ''' <summary>
        ''' Long fields are 64-bit and start at 0, so an instance that has not been filled carries
        ''' code 0 rather than Nothing.
        ''' </summary>
        Dim PropertyCode As Long
        Dim EnergyCode As Long
        Dim SAPValue As Double
        ''' <summary>
        ''' This rating is an Integer while the value above it is a Double, so storing a computed
        ''' Double here goes through CInt-style conversion. That conversion rounds halves to even:
        ''' 2.5 is stored as 2 and 3.5 as 4.
        ''' </summary>
        Dim SAPrating As Integer
        ''' <summary>
        ''' Like the other band strings here, this field is Nothing until it is assigned, and code
        ''' that reads it earlier gets Nothing rather than a band.
        ''' </summary>
        Dim SAPBand As String
        Dim EIValue As Double           '#92
        Dim EIRating As Integer         '#85
        Dim EIBand As String            '#93
        Dim DERValue As Double
        ''' <summary>
        ''' This rating is a Double, unlike the Integer ratings above, so it keeps any fractional
        ''' part exactly as it is assigned.
        ''' </summary>
        Dim DERrating As Double
        Dim FEErating As Double
        Dim EnergyCost As Double
        Dim EnergyCostM2 As Double      '#87
        Dim PrimaryEnergy As Double     '#90
        Dim PrimaryEnergyM2 As Double   '#91
        Dim CO2Emissions As Double
        Dim CO2EmissionsM2 As Double    '#88
        Dim CO2EmissionsKG As Double    '#89
        ''' <summary>
        ''' A new instance holds False here, so reading this flag before the code that sets it has
        ''' run cannot be told apart from a computed False.
        ''' </summary>
        Dim ElementalCompliance As Boolean
        Dim ITRating As Double          '#158
        Dim ITBand As String            '#259
        ''' <summary>
        ''' An array field declared without bounds starts as Nothing, so reading its length or an
        ''' element before ReDim throws NullReferenceException. Public here gives the same access
        ''' that Dim already gives inside a Structure.
        ''' </summary>
        Public aFieldFloorName() As String
        Public aField1() As Double
        Public aField2() As Double
        Public aField3() As Double
        Dim dblField4 As Double
        Dim dblField5 As Double
        ''' <summary>
        ''' The int-prefixed fields are Integer, so fractional results stored in them are rounded,
        ''' halves to even, at the moment they are assigned.
        ''' </summary>
        Dim intField6a As Integer
        Dim intField6b As Integer
        Dim intField7a As Integer
        Dim intField7b As Integer
        Dim intField7c As Integer
        Dim dblField8a As Double
        Dim dblField8 As Double
        Dim intField9 As Integer
        Dim dblField10 As Double
        Dim dblField11 As Double
        Dim dblField12 As Double
        Dim dblField13 As Double
        Dim intField14 As Integer
        Dim dblField15 As Double
        Dim dblField16 As Double
        Dim dblField17 As Double
        Dim dblField18 As Double
        Dim dblField19 As Double
        Dim dblField20 As Double
        Dim dblField21 As Double
        ''' <summary>
        ''' The structure holds both an array and a scalar under the same number (22, 22a, 22b, and
        ''' the 24 and 25 pairs below). Nothing in the declarations links each pair, so the code
        ''' that fills one must also set the other.
        ''' </summary>
        Public aField22() As Double
        Dim dblField22 As Double
        Public aField22a() As Double
        Dim dblField22a As Double
        Public aField22b() As Double
        Dim dblField22b As Double
        Dim dblField23a As Double
        Dim dblField23b As Double
        Dim dblField23c As Double
        ''' <summary>
        ''' These sizing and description fields sit outside the numbered scheme. The three String
        ''' fields that follow them start as Nothing.
        ''' </summary>
        Dim dblDesignHeatLoss As Double         '#162
        Dim dblMaximumOutput As Double
        Dim dblPSR As Double
        Dim strServiceProvision As String
        Dim strHeatingDuration As String        'Field 195
        Dim strHWVessel As String
        Dim dblDwellingAFR As Double            '#191
        ''' <summary>
        ''' This field carries its own note about where it is used. It is still only a plain Double,
        ''' filled and read by other partial files.
        ''' </summary>
        Dim dblHhp As Double            'Used in Op Cost calc        '#250
        Dim dblRhp As Double                    '#251
        Dim dblFmv As Double
        Public aField24a() As Double
        Dim dblField24a As Double
        Public aField24b() As Double
        Dim dblField24b As Double
        Public aField24c() As Double
        Dim dblField24c As Double
        Public aField24d() As Double
        Dim dblField24d As Double
        Public aField25() As Double
        Dim dblField25 As Double
        ''' <summary>
        ''' These nine arrays mix String and Double types and carry no shared length. Any row-by-row
        ''' link between them, such as index i of the name matching index i of the U-value, is kept
        ''' only by the code that ReDims and fills them together.
        ''' </summary>
        Public aField26SAPFieldNumber() As String
        Public aField26ElementName() As String
        Public aField26AreaGross() As Double
        Public aField26AreaOpenings() As Double
        Public aField26AreaNet() As Double
        Public aField26UValue() As Double
        Public aField26AU() As Double
        Public aField26KValue() As Double
        Public aField26AK() As Double
        ''' <summary>
        ''' Field numbers 27 to 30 and 32 have no member in this structure, so results under those
        ''' numbers are not kept here.
        ''' </summary>
        Dim dblField31 As Double
        Dim dblField33 As Double
        Dim dblField34 As Double
        Dim dblField35 As Double
        Dim dblField36 As Double
        Dim dblField37 As Double
        Public aField38() As Double
        Dim dblField39 As Double
        Public aField39() As Double
        Dim dblField40 As Double
        Public aField40() As Double
        ''' <summary>
        ''' Both the scalar and the array under 41 are Integer, so values stored in either are
        ''' rounded, halves to even, rather than truncated.
        ''' </summary>
        Dim intField41 As Integer       '#66
        Public aField41() As Integer    '#66
        Dim dblField42 As Double
        Dim dblField43 As Double
        Dim dblField44 As Double
        Public aField44() As Double
        Dim dblField45 As Double        '#170
        Public aField45() As Double     '#170
        Public aField46() As Double
        Dim dblField47 As Double
        Dim dblField48 As Double
        Dim dblField49 As Double
        Dim dblField50 As Double
        Dim dblField51 As Double
        Dim dblField52 As Double
        Dim dblField53 As Double
        Dim dblField54 As Double
        Dim dblField55 As Double
        Public aField56() As Double
        Public aField57() As Double
        Dim dblField58 As Double
        ''' <summary>
        ''' Each Summer field is a separate slot beside its plain-named field, and the same holds
        ''' for Winter and Summer under 64. Filling one does not fill the other.
        ''' </summary>
        Dim dblField58Summer As Double
        Public aPrimaryCircuitLossFactor() As Double
        Public aField59() As Double
        Public aField59Summer() As Double
        Public aField61() As Double
        Public aField62() As Double
        Public aField63() As Double
        Public aField63b() As Double
        Public aField63c() As Double
        Dim dblField64 As Double
        Dim dblField64Winter As Double
        Dim dblField64Summer As Double
        Public aField64() As Double
        Public aField64Winter() As Double
        Public aField64Summer() As Double
        ''' <summary>
        ''' These savings arrays sit beside the numbered arrays, but no declaration ties their
        ''' lengths to the other arrays in the block.
        ''' </summary>
        Public aWWHRSsavings() As Double
        Public aFGHRSsavings() As Double
        Public aField65() As Double
        Dim dblLightingEnergy As Double
        ''' <summary>
        ''' The G and H values are separate scalars: 13 with suffix a, 13 with suffix b, and 17 H
        ''' values, rather than arrays. Code that sets or totals them must name each one, and adding
        ''' another means declaring a new field.
        ''' </summary>
        Dim dblG1a As Double
        Dim dblG2a As Double
        Dim dblG3a As Double
        Dim dblG4a As Double
        Dim dblG5a As Double
        Dim dblG6a As Double
        Dim dblG7a As Double
        Dim dblG8a As Double
        Dim dblG9a As Double
        Dim dblG10a As Double
        Dim dblG11a As Double
        Dim dblG12a As Double
        Dim dblG13a As Double

        Dim dblG1b As Double
        Dim dblG2b As Double
        Dim dblG3b As Double
        Dim dblG4b As Double
        Dim dblG5b As Double
        Dim dblG6b As Double
        Dim dblG7b As Double
        Dim dblG8b As Double
        Dim dblG9b As Double
        Dim dblG10b As Double
        Dim dblG11b As Double
        Dim dblG12b As Double
        Dim dblG13b As Double
        Dim dblH1 As Double
        Dim dblH2 As Double
        Dim dblH3 As Double
        Dim dblH4 As Double
        Dim dblH5 As Double
        Dim dblH6 As Double
        Dim dblH7 As Double
        Dim dblH8 As Double
        Dim dblH9 As Double
        Dim dblH10 As Double
        Dim dblH11 As Double
        Dim dblH12 As Double
        Dim dblH13 As Double
        Dim dblH14 As Double
        Dim dblH15 As Double
        Dim dblH16 As Double
        Dim dblH17 As Double



        ''' <summary>
        ''' The arrays with a c suffix mirror the eight numbered arrays and the two lettered arrays
        ''' above them, one for one. They are separate allocations, so each group must be ReDimmed
        ''' and filled on its own.
        ''' </summary>
        Public aField66() As Double
        Public aField67() As Double
        Public aField68() As Double
        Public aField69() As Double
        Public aField70() As Double
        Public aField71() As Double
        Public aField72() As Double
        Public aField73() As Double
        Public aEL() As Double
        Public aEA() As Double

        Public aField66c() As Double
        Public aField67c() As Double
        Public aField68c() As Double
        Public aField69c() As Double
        Public aField70c() As Double
        Public aField71c() As Double
        Public aField72c() As Double
        Public aField73c() As Double
        Public aELc() As Double
        Public aEAc() As Double

        ''' <summary>
        ''' These five lighting scalars sit apart from dblLightingEnergy declared above, and the
        ''' declarations do not link them to it.
        ''' </summary>
        Dim dblLightingEB As Double
        Dim dblLightingC1 As Double
        Dim dblLightingC2 As Double
        Dim dblLightingGL As Double
        Dim dblLightingEL As Double


        '##############################################
        'Field 74
        '##############################################

        'Opening data

        Public aField74Name() As String        'Field 51
        ''' <summary>
        ''' The per-opening arrays in this block differ in element type, using String, Long and
        ''' Double. Any alignment of one index to one opening across them is kept only by the code
        ''' that sizes and fills them.
        ''' </summary>
        Public aField74OrientationCode() As Long    'Field 51
        Public aField74Factor() As Double        'Field 51
        Public aField74Area() As Double            'Field 51
        ''' <summary>
        ''' ReDim Preserve on a two-dimensional array can only change its last dimension. Resizing
        ''' the first dimension of this array or aField74 therefore needs a plain ReDim, which
        ''' clears all existing values.
        ''' </summary>
        Public aField74Flux(,) As Double            'Field 52Table
        Public aField74G() As Double            'Field 53
        Public aField74FF() As Double            'Field 54
        Public aField74Multiplier() As Double            'Field 55
        ''' <summary>
        ''' This two-dimensional array shares its base name with the one-dimensional per-opening
        ''' arrays above it, but it is a separate field with its own bounds.
        ''' </summary>
        Public aField74(,) As Double            'Field 56
        Public aField83() As Double
        Public aField84() As Double

        'Mean Season
        Public aField74cFlux(,) As Double    'Field 52Table
        ''' <summary>
        ''' The c-suffixed flux and gain arrays are allocated separately from their plain
        ''' counterparts. Filling one set leaves the other as Nothing.
        ''' </summary>
        Public aField74c(,) As Double    'Field 56
        Public aField83c() As Double

        'Overall Response
        Public aTau() As Double    'Field 87
        Public aAlpha() As Double    'Field 88
        ''' <summary>
        ''' There are three Loss and GLR array pairs, suffixed 1 to 3. Each pair is an independent
        ''' allocation, so code that handles only one of them leaves the others Nothing.
        ''' </summary>
        Public aLoss1() As Double    'Field 89 R1
        Public aGLR1() As Double    'Field 89 R1
        Public aLoss2() As Double    'Field 89 R2
        Public aGLR2() As Double    'Field 89 R2
        Public aLoss3() As Double    'Field 89 R3
        Public aGLR3() As Double    'Field 89 R3

        Dim dblField85 As Double
        Public aField86() As Double
        Public aField86c() As Double

        'Initial: Within Range
        Public aU1weekDay1() As Double    'Field 20
        Public aU2weekDay1() As Double    'Field 21
        Public aTweekDay1() As Double    'Field 22
        Public aU1weekEnd1() As Double    'Field 23
        Public aU2weekEnd1() As Double    'Field 24
        Public aTweekEnd1() As Double    'Field 25
        ''' <summary>
        ''' The three arrays in this group are named after digit pairs. They are ordinary Double
        ''' arrays with no built-in link to each other.
        ''' </summary>
        Public a24_16() As Double    'Field 31
        Public a24_9() As Double    'Field 32
        Public a16_9() As Double    'Field 33

        'Spring/Autumn
        Public aField87() As Double
        Public aField87c() As Double

        'Initial: Below Range
        Public aField88() As Double
        ''' <summary>
        ''' The b and c variants here are separate arrays beside aField88 and aField89, and each one
        ''' needs its own ReDim before use.
        ''' </summary>
        Public aField88b() As Double

        'Initial: Above Range
        Public aField89() As Double
        Public aField89b() As Double
        Public aField89c() As Double
        ''' <summary>
        ''' This is a second set of weekday and weekend arrays, suffixed 2. It is kept apart from
        ''' the Day1 and End1 arrays above, so it does not overwrite them.
        ''' </summary>
        Public aTweekDay2() As Double    'Field 22
        Public aTweekEnd2() As Double    'Field 25

        'Overall Response
        Public aField90() As Double    'Field 10 related

        'OrResp R1
        Public aU1weekDay1R1() As Double    'Field 20
        Public aU2weekDay1R1() As Double    'Field 21
        Public aTweekDay1R1() As Double    'Field 22
        Public aU1weekEnd1R1() As Double    'Field 23
        Public aU2weekEnd1R1() As Double    'Field 24
        Public aTweekEnd1R1() As Double    'Field 25
        Public aField90a() As Double    'Field 10 related

        'OrResp R2
        Public aU1weekDay1R2() As Double    'Field 20
        Public aU2weekDay1R2() As Double    'Field 21
        Public aTweekDay1R2() As Double    'Field 22
        Public aU1weekEnd1R2() As Double    'Field 23
        Public aU2weekEnd1R2() As Double    'Field 24
        Public aTweekEnd1R2() As Double    'Field 25
        Public aField90b() As Double    'Field 10 related

        Public aField90c() As Double    'Field 10 related

        'Initial: Within Range
        Dim dblField91 As Double
        Public aField92() As Double
        Public aField92c() As Double
        Public aField93() As Double
        Public aField93c() As Double
        Public aField94() As Double
        Public aField94c() As Double
        Public aField95() As Double
        Public aField95c() As Double

        Public aField96() As Double

        'Spring/Autumn
        Public aField97() As Double
        Public aField97c() As Double

        'Annual
        Public aField98() As Double
        Public aField98c() As Double
        ''' <summary>
        ''' Under 98 there is an array, aField98, and a scalar, dblField98. Nothing in the
        ''' declarations makes the scalar equal to any total of the array.
        ''' </summary>
        Dim dblField98 As Double
        Dim dblField99 As Double
        ''' <summary>
        ''' This is a plain Double sitting outside the numbered sequence, between fields 99 and 100.
        ''' </summary>
        Dim dblECaseEWater As Double
        Public aField100() As Double
        Public aField101() As Double
        Public aField102() As Double
        Public aField103() As Double
        Public aField104() As Double
        ''' <summary>
        ''' Fields 104, 106 and 107 each appear both as an array and as a scalar. Each member of a
        ''' pair has to be assigned separately.
        ''' </summary>
        Dim dblField104 As Double
        Dim dblField105 As Double
        Public aField106() As Double
        Dim dblField106 As Double
        Public aField107() As Double
        Dim dblField107 As Double
        Dim dblField108 As Double
        Dim dblField109 As Double

        ''' <summary>
        ''' Fields 201 to 209 are scalars. intField208 among them is an Integer, so any fractional
        ''' part is rounded when a value is assigned to it.
        ''' </summary>
        Dim dblField201 As Double
        Dim dblField202 As Double
        Dim dblField203 As Double
        Dim dblField204 As Double
        Dim dblField205 As Double
        Dim dblField206 As Double
        Dim dblField207 As Double
        Dim intField208 As Integer
        Dim dblField209 As Double
        Public aField211() As Double
        ''' <summary>
        ''' The OnPeak and OffPeak arrays and scalars sit next to their plain totals for 211 and
        ''' 219. No declaration makes the total equal to the sum of its parts, so the code that sets
        ''' one part must also update the others.
        ''' </summary>
        Public aField211OnPeak() As Double
        Public aField211OffPeak() As Double
        Dim dblField211 As Double
        Dim dblField211OnPeak As Double
        Dim dblField211OffPeak As Double
        ''' <summary>
        ''' aTmin and aOnPeakFraction are arrays with no declared length. Their index scheme comes
        ''' only from the code that fills them.
        ''' </summary>
        Dim dblCmax As Double
        Public aTmin() As Double
        Public aOnPeakFraction() As Double
        Public aField213() As Double
        Dim dblField213 As Double
        Public aField215() As Double
        Dim dblField215 As Double
        Dim dblField216 As Double
        Dim dblField216Summer As Double
        Public aField217() As Double
        Public aField217Summer() As Double
        Public aField219() As Double
        Public aField219Summer() As Double
        Public aField219OnPeak() As Double
        Public aField219OffPeak() As Double
        Dim dblField219 As Double
        Dim dblField219OnPeak As Double
        Dim dblField219OnPeakSummer As Double
        Dim dblField219OffPeak As Double
        Dim dblField219OffPeakSummer As Double
        Dim dblField219Summer As Double
        Public aField221() As Double
        Dim dblField221 As Double
        ''' <summary>
        ''' The suffixed scalars from a to h under 230, and from a to g under 236 and 237, are
        ''' individual fields, not arrays. Code that loops over them must list each one by name.
        ''' </summary>
        Dim dblField230a As Double
        Dim dblField230b As Double
        Dim dblField230c As Double
        Dim dblField230d As Double
        Dim dblField230e As Double
        Dim dblField230f As Double
        Dim dblField230g As Double
        Dim dblField230h As Double
        Dim dblField231 As Double
        Dim dblField232 As Double
        Dim dblField233 As Double
        Dim dblField234 As Double
        Dim dblField235 As Double
        Dim dblField236a As Double
        Dim dblField236b As Double
        Dim dblField236c As Double
        Dim dblField236d As Double
        Dim dblField236e As Double
        Dim dblField236f As Double
        Dim dblField236g As Double
        Dim dblField237a As Double
        Dim dblField237b As Double
        Dim dblField237c As Double
        Dim dblField237d As Double
        Dim dblField237e As Double
        Dim dblField237f As Double
        Dim dblField237g As Double
        Dim dblField240 As Double
        Dim dblField240OnPeak As Double
        Dim dblField240OffPeak As Double
        Dim dblField241 As Double
        Dim dblField242 As Double
        Dim dblField243 As Double
        Dim dblField244 As Double
        Dim dblField245 As Double
        Dim dblField246 As Double
        Dim dblField247 As Double
        Dim dblField243Summer As Double
        Dim dblField244Summer As Double
        Dim dblField245Summer As Double
        Dim dblField246Summer As Double
        Dim dblField247Summer As Double
        Dim dblField248 As Double
        Dim dblField249 As Double
        Dim dblField249MV As Double
        Dim dblField250 As Double
        Dim dblField251 As Double
        ''' <summary>
        ''' Each Total field here, for 252, 253 and 254, is its own stored Double and is not
        ''' computed from the fields before it. If any part changes, the Total field must be
        ''' reassigned, or it keeps its old value.
        ''' </summary>
        Dim dblField252PV As Double
        Dim dblField252MWT As Double
        Dim dblField252MC As Double
        Dim dblField252Total As Double
        Dim dblField253a As Double
        Dim dblField253b As Double
        Dim dblField253c As Double
        Dim dblField253d As Double
        Dim dblField253e As Double
        Dim dblField253f As Double
        Dim dblField253g As Double
        Dim dblField253Total As Double
        Dim dblField254a As Double
        Dim dblField254b As Double
        Dim dblField254c As Double
        Dim dblField254d As Double
        Dim dblField254e As Double
        Dim dblField254f As Double
        Dim dblField254g As Double
        Dim dblField254Total As Double
        Dim dblField255 As Double

        ''' <summary>
        ''' Prices come in Saved and Used pairs for NT and NT2 through NT6. Each pair is two
        ''' independent Doubles, and both start at 0 until assigned.
        ''' </summary>
        Dim dblProducedPricePV As Double
        Dim dblProducedPriceMWT As Double
        Dim dblProducedPriceMC As Double
        Dim dblProducedPriceHE As Double
        Dim dblSavedPriceNT As Double
        Dim dblUsedPriceNT As Double
        Dim dblSavedPriceNT2 As Double
        Dim dblUsedPriceNT2 As Double
        Dim dblSavedPriceNT3 As Double
        Dim dblUsedPriceNT3 As Double
        Dim dblSavedPriceNT4 As Double
        Dim dblUsedPriceNT4 As Double
        Dim dblSavedPriceNT5 As Double
        Dim dblUsedPriceNT5 As Double
        Dim dblSavedPriceNT6 As Double
        Dim dblUsedPriceNT6 As Double

        Dim dblFuelPriceMH As Double    'Fuel price for Main Heating (Space Heating) (#230)
        ''' <summary>
        ''' This field and the one above share the same description. They are still separate prices,
        ''' filled separately under different field numbers.
        ''' </summary>
        Dim dblFuelPriceMH2 As Double    'Fuel price for Main Heating (Space Heating) (#236)
        Dim dblFuelPriceOffPeak As Double    'Fuel price for Main Heating (Space Heating) - Off Peak
        Dim dblFuelPriceOnPeak As Double    'Fuel price for Main Heating (Space Heating) - On Peak
        Dim dblFuelPricePumpsAndFans As Double    'Fuel price for Pumps and Fans
        Dim dblFuelPriceMV As Double    'Fuel price for MVHR (uses pumps and fans)
        Dim dblFuelPriceDHW As Double    'Fuel price for Domestic Hot Water (DHW)
        Dim dblFuelPriceDHWSummer As Double    'Fuel price for Domestic Hot Water (DHW) Summer
        Dim dblFuelPriceSH As Double    'Fuel price for Secondary Heating (using main heating fuel)
        Dim dblFuelPriceCooling As Double    'Fuel price for Cooling

        Dim dblField256 As Double
        Dim dblField257 As Double

        Dim dblField258 As Double
        ''' <summary>
        ''' Declaring this field Public gives it the same access as the Dim fields around it.
        ''' Because it is an Integer, a Double assigned here is rounded, halves to even, before it
        ''' is stored.
        ''' </summary>
        Public intField258adjusted As Integer               '#258 neg=set to zero; pos=value; used in def of #260

        ''' <summary>
        ''' Each cost field from 261 to 264 is paired with a Factor field. The pair is two
        ''' independent Doubles, so setting the cost does not set its factor.
        ''' </summary>
        Dim dblField261 As Double       'part of Fuel Cost for Space Heating (Main System)
        Dim dblField261Factor As Double       'part of Fuel Cost for Space Heating (Main System)
        Dim dblField262 As Double       'part of Fuel Cost for Space Heating (Secondary System)
        Dim dblField262Factor As Double       'part of Fuel Cost for Space Heating (Secondary System)
        Dim dblField263 As Double
        Dim dblField263Factor As Double
        Dim dblField264 As Double
        Dim dblField264Factor As Double
        Dim dblField264Summer As Double
        Dim dblField264SummerFactor As Double
        Dim dblField265 As Double
        Dim dblField266 As Double
        Dim dblField267 As Double
        Dim dblField268 As Double


        ''' <summary>
        ''' The 269 results are split into MC, PV and MWT parts, with no combined total field
        ''' declared in this group.
        ''' </summary>
        Dim dblField269MC As Double
        Dim dblField269PV As Double
        Dim dblField269MWT As Double

        Dim dblField270a As Double
        Dim dblField270b As Double
        Dim dblField270c As Double
        Dim dblField270d As Double
        Dim dblField270e As Double
        Dim dblField270f As Double
        Dim dblField270g As Double
        Dim dblField271a As Double
        Dim dblField271b As Double
        Dim dblField271c As Double
        Dim dblField271d As Double
        Dim dblField271e As Double
        Dim dblField271f As Double
        Dim dblField271g As Double
        Dim dblField272 As Double
        Dim dblField273 As Double
        Dim dblField274 As Double
        ''' <summary>
        ''' These four cooling and electricity terms are stored apart from the numbered totals. The
        ''' existing notes mention those totals, but the totals do not include these terms
        ''' automatically.
        ''' </summary>
        Dim dblEmissionsCooling As Double    'part of Total Emissions (#272)
        Dim dblPrimaryEnergyCooling As Double    'part of Total Primary Energy (#274)
        Dim dblEmissionsElectricity As Double
        Dim dblPrimaryEnergyElectricity As Double

        ''' <summary>
        ''' Emissions use the same Saved and Used pairing as the prices above, covering PV, MWT, MC,
        ''' HE and NT through NT6. Each member of a pair has its own field.
        ''' </summary>
        Dim dblSavedEmissionsPV As Double
        Dim dblUsedEmissionsPV As Double
        Dim dblSavedEmissionsMWT As Double
        Dim dblUsedEmissionsMWT As Double
        Dim dblSavedEmissionsMC As Double
        Dim dblUsedEmissionsMC As Double
        Dim dblSavedEmissionsHE As Double
        Dim dblUsedEmissionsHE As Double
        Dim dblSavedEmissionsNT As Double
        Dim dblUsedEmissionsNT As Double
        Dim dblSavedEmissionsNT2 As Double
        Dim dblUsedEmissionsNT2 As Double
        Dim dblSavedEmissionsNT3 As Double
        Dim dblUsedEmissionsNT3 As Double
        Dim dblSavedEmissionsNT4 As Double
        Dim dblUsedEmissionsNT4 As Double
        Dim dblSavedEmissionsNT5 As Double
        Dim dblUsedEmissionsNT5 As Double
        Dim dblSavedEmissionsNT6 As Double
        Dim dblUsedEmissionsNT6 As Double

        ''' <summary>
        ''' Primary-energy fields repeat the cost pattern, with a PrimaryEnergy field and a
        ''' PrimaryFactor field for each of 261 to 264. The Summer variants of 264 are declared with
        ''' factor first, but both are plain Doubles.
        ''' </summary>
        Dim dblField261PrimaryEnergy As Double       'part of Primary Energy for Space Heating (Main System)
        Dim dblField261PrimaryFactor As Double       'part of Primary Energy for Space Heating (Main System)
        Dim dblField262PrimaryEnergy As Double       'part of Primary Energy for Space Heating (Secondary System)
        Dim dblField262PrimaryFactor As Double       'part of Primary Energy for Space Heating (Secondary System)
        Dim dblField263PrimaryEnergy As Double
        Dim dblField263PrimaryFactor As Double
        Dim dblField264PrimaryEnergy As Double
        Dim dblField264PrimaryFactor As Double
        Dim dblField264SummerPrimaryFactor As Double
        Dim dblField264SummerPrimaryEnergy As Double
        Dim dblField265PrimaryEnergy As Double
        Dim dblField266PrimaryEnergy As Double
        Dim dblField267PrimaryEnergy As Double
        Dim dblField268PrimaryEnergy As Double
        ''' <summary>
        ''' Fields from 265 to 274 keep only a PrimaryEnergy field, with no matching factor. In this
        ''' block, only the 261 to 264 series carries stored factors.
        ''' </summary>
        Dim dblField269PVPrimaryEnergy As Double
        Dim dblField269MWTPrimaryEnergy As Double
        Dim dblField269MCPrimaryEnergy As Double
        Dim dblField270aPrimaryEnergy As Double
        Dim dblField270bPrimaryEnergy As Double
        Dim dblField270cPrimaryEnergy As Double
        Dim dblField270dPrimaryEnergy As Double
        Dim dblField270ePrimaryEnergy As Double
        Dim dblField270fPrimaryEnergy As Double
        Dim dblField270gPrimaryEnergy As Double
        Dim dblField271aPrimaryEnergy As Double
        Dim dblField271bPrimaryEnergy As Double
        Dim dblField271cPrimaryEnergy As Double
        Dim dblField271dPrimaryEnergy As Double
        Dim dblField271ePrimaryEnergy As Double
        Dim dblField271fPrimaryEnergy As Double
        Dim dblField271gPrimaryEnergy As Double
        Dim dblField272PrimaryEnergy As Double
        Dim dblField273PrimaryEnergy As Double
        Dim dblField274PrimaryEnergy As Double

        ''' <summary>
        ''' Primary-energy Saved and Used pairs cover the same PV, MWT, MC, HE and NT through NT6
        ''' set as the price and emissions pairs.
        ''' </summary>
        Dim dblSavedPrimaryEnergyPV As Double
        Dim dblUsedPrimaryEnergyPV As Double
        Dim dblSavedPrimaryEnergyMWT As Double
        Dim dblUsedPrimaryEnergyMWT As Double
        Dim dblSavedPrimaryEnergyMC As Double
        Dim dblUsedPrimaryEnergyMC As Double
        Dim dblSavedPrimaryEnergyHE As Double
        Dim dblUsedPrimaryEnergyHE As Double
        Dim dblSavedPrimaryEnergyNT As Double
        Dim dblUsedPrimaryEnergyNT As Double
        Dim dblSavedPrimaryEnergyNT2 As Double
        Dim dblUsedPrimaryEnergyNT2 As Double
        Dim dblSavedPrimaryEnergyNT3 As Double
        Dim dblUsedPrimaryEnergyNT3 As Double
        Dim dblSavedPrimaryEnergyNT4 As Double
        Dim dblUsedPrimaryEnergyNT4 As Double
        Dim dblSavedPrimaryEnergyNT5 As Double
        Dim dblUsedPrimaryEnergyNT5 As Double
        Dim dblSavedPrimaryEnergyNT6 As Double
        Dim dblUsedPrimaryEnergyNT6 As Double

        'Energy Saving for PV should be sent as this is the main data. FEE value is to
        'be the same as inputted data (or what is inputted?) in case of Normalization  

        Dim dblField301 As Double                       'fuel for heating
        Dim dblField302 As Double                       'non heating fuel: electricity for appliances
        Dim dblField303a As Double                      'electricity (pumps, fans)
        Dim dblField303a_DHW As Double                  'DHW
        Dim dblField303b As Double
        Dim dblField303b_DHW As Double
        Dim dblField303c As Double                       'electricity (mech vent)
        Dim dblField303c_DHW As Double
        Dim dblField303d As Double                      'lighting
        Dim dblField303e As Double                      'gas upstream electricity
        Dim dblField304a As Double
        Dim dblField304b As Double
        Dim dblField304c As Double
        Dim dblField304d As Double
        Dim dblField304e As Double
        Dim dblField305 As Double
        Dim dblField305a As Double
        Dim dblField305a_DHW As Double
        Dim dblField306 As Double
        Dim dblField306_DHW As Double
        Dim dblField307a As Double
        Dim dblField307b As Double
        Dim dblField307c As Double
        Dim dblField307d As Double
        Dim dblField307e As Double
        Dim dblField308 As Double
        Dim dblField309 As Double
        Dim dblField310a As Double
        Dim dblField310b As Double
        Dim dblField310c As Double
        Dim dblField310d As Double
        Dim dblField310e As Double
        Dim dblField310a_DHW As Double
        Dim dblField310b_DHW As Double
        Dim dblField310c_DHW As Double
        Dim dblField311 As Double
        Dim dblField312 As Double
        Dim dblField313 As Double
        Dim dblField313_DHW As Double
        Dim dblField314 As Double
        Dim dblField315 As Double

        ''' <summary>
        ''' Fields 330 to 337 hold fuel and lettered sub-results, each as its own scalar. The
        ''' existing notes link some of them to earlier numbers.
        ''' </summary>
        Dim dblField330a As Double                      '#263 as 330a
        Dim dblField330b As Double                      'Space heating from secondary system as 330b
        Dim dblField330g As Double                      'Cooling fuel  as 330g
        Dim dblField331 As Double                       'DHW fuel only as 331
        Dim dblField332 As Double
        Dim dblField333 As Double
        Dim dblField334 As Double
        Dim dblField336a As Double
        Dim dblField336b As Double
        Dim dblField336c As Double
        Dim dblField336d As Double
        Dim dblField336e As Double
        Dim dblField336f As Double
        Dim dblField336g As Double
        Dim dblField337a As Double
        Dim dblField337b As Double
        Dim dblField337c As Double
        Dim dblField337d As Double
        Dim dblField337e As Double
        Dim dblField337f As Double
        Dim dblField337g As Double
        ''' <summary>
        ''' Fields 340 to 342 come with lettered parts from a to e, and 342 adds _DHW twins for
        ''' parts a to c.
        ''' </summary>
        Dim dblField340a As Double
        Dim dblField340b As Double
        Dim dblField340c As Double
        Dim dblField340d As Double
        Dim dblField340e As Double
        Dim dblField341 As Double
        Dim dblField342a As Double
        Dim dblField342b As Double
        Dim dblField342c As Double
        Dim dblField342d As Double
        Dim dblField342e As Double
        Dim dblField342a_DHW As Double                  'DHW
        Dim dblField342b_DHW As Double                  'DHW
        Dim dblField342c_DHW As Double                  'DHW
        Dim dblField343 As Double
        Dim dblField344 As Double
        Dim dblField345 As Double
        Dim dblField346 As Double
        Dim dblField347 As Double
        Dim dblField348 As Double
        Dim dblField349 As Double
        Dim dblField349MV As Double
        Dim dblField350 As Double
        Dim dblField351 As Double
        Dim dblField352PV As Double
        Dim dblField352MWT As Double
        ''' <summary>
        ''' Like the 2xx totals, 352Total, 353Total and 354Total are stored fields that are not
        ''' derived from their parts. Each one must be recomputed when any of its parts changes.
        ''' </summary>
        Dim dblField352Total As Double
        Dim dblField353a As Double
        Dim dblField353b As Double
        Dim dblField353c As Double
        Dim dblField353d As Double
        Dim dblField353e As Double
        Dim dblField353f As Double
        Dim dblField353g As Double
        Dim dblField353Total As Double
        Dim dblField354a As Double
        Dim dblField354b As Double
        Dim dblField354c As Double
        Dim dblField354d As Double
        Dim dblField354e As Double
        Dim dblField354f As Double
        Dim dblField354g As Double
        Dim dblField354Total As Double
        Dim dblField355 As Double

        ''' <summary>
        ''' Fuel prices for this sequence come in MH and DHW pairs under the _CHP and _C2 to _C5
        ''' suffixes, plus three HWO prices. The existing notes repeat the same text across them,
        ''' but each one is a separate field.
        ''' </summary>
        Dim dblFuelPriceMH_CHP As Double    'Fuel price for Main Heating (Space Heating) (#330a)
        Dim dblFuelPriceDHW_CHP As Double    'Fuel price for Domestic Hot Water (DHW)
        Dim dblFuelPriceMH_C2 As Double    'Fuel price for Main Heating (Space Heating) (#330a)
        Dim dblFuelPriceDHW_C2 As Double    'Fuel price for Domestic Hot Water (DHW)
        Dim dblFuelPriceMH_C3 As Double    'Fuel price for Main Heating (Space Heating) (#330a)
        Dim dblFuelPriceDHW_C3 As Double    'Fuel price for Domestic Hot Water (DHW)
        Dim dblFuelPriceMH_C4 As Double    'Fuel price for Main Heating (Space Heating) (#330a)
        Dim dblFuelPriceDHW_C4 As Double    'Fuel price for Domestic Hot Water (DHW)
        Dim dblFuelPriceMH_C5 As Double    'Fuel price for Main Heating (Space Heating) (#330a)
        Dim dblFuelPriceDHW_C5 As Double    'Fuel price for Domestic Hot Water (DHW)
        Dim dblFuelPriceHWO_CHP As Double    'Fuel price for Heat without CHP
        Dim dblFuelPriceHWO_C2 As Double    'Fuel price for Heat without CHP
        Dim dblFuelPriceHWO_C3 As Double    'Fuel price for Heat without CHP

        Dim dblField356 As Double
        Dim dblField357 As Double

        Dim dblField358 As Double
        ''' <summary>
        ''' This field is an Integer like intField258adjusted, so values assigned to it are rounded
        ''' rather than truncated.
        ''' </summary>
        Public intField358adjusted As Integer  '#258 neg=set to zero; pos=value; used in def of #360

        ''' <summary>
        ''' From 361 on, many fields come in four parts: a value, a Factor, and _DHW versions of
        ''' each. These are all independent Doubles, and filling the space-heating part leaves the
        ''' DHW part at 0.
        ''' </summary>
        Dim dblField361 As Double
        Dim dblField361_DHW As Double
        Dim dblField362 As Double
        Dim dblField362_DHW As Double
        Dim dblField363 As Double
        Dim dblField363Factor As Double
        Dim dblField364 As Double
        Dim dblField364Factor As Double
        Dim dblField365 As Double
        Dim dblField365Factor As Double
        Dim dblField365_DHW As Double
        Dim dblField365Factor_DHW As Double
        Dim dblField366 As Double
        Dim dblField366Factor As Double
        Dim dblField366_DHW As Double
        Dim dblField366Factor_DHW As Double
        Dim dblField367a As Double
        Dim dblField367b As Double
        Dim dblField367b_DHW As Double
        Dim dblField367c As Double
        Dim dblField367c_DHW As Double
        Dim dblField367d As Double
        Dim dblField367e As Double
        Dim dblField368 As Double
        Dim dblField368Factor As Double
        Dim dblField368_DHW As Double
        Dim dblField368Factor_DHW As Double
        Dim dblField369 As Double
        Dim dblField369Factor As Double
        Dim dblField369_DHW As Double
        Dim dblField369Factor_DHW As Double
        Dim dblField370 As Double
        Dim dblField370Factor As Double
        Dim dblField371 As Double
        Dim dblField371Factor As Double
        Dim dblField372 As Double
        Dim dblField372Factor As Double
        Dim dblField372_DHW As Double
        Dim dblField372Factor_DHW As Double
        Dim dblField373 As Double
        ''' <summary>
        ''' This is an extra 373 slot with the ZC suffix, declared between the plain field and the
        ''' DHW field for 373. It is not derived from either of them.
        ''' </summary>
        Dim dblField373ZC As Double
        Dim dblField373_DHW As Double
        Dim dblField374 As Double
        Dim dblField374Factor As Double
        Dim dblField375 As Double
        Dim dblField376 As Double
        Dim dblField377 As Double
        Dim dblField378 As Double
        Dim dblField379 As Double
        ''' <summary>
        ''' The 380 results are split into PV and MWT parts, and 381 and 382 run from a to g. As
        ''' with the 2xx series, there is one scalar for each part.
        ''' </summary>
        Dim dblField380PV As Double
        Dim dblField380MWT As Double
        Dim dblField381a As Double
        Dim dblField381b As Double
        Dim dblField381c As Double
        Dim dblField381d As Double
        Dim dblField381e As Double
        Dim dblField381f As Double
        Dim dblField381g As Double
        Dim dblField382a As Double
        Dim dblField382b As Double
        Dim dblField382c As Double
        Dim dblField382d As Double
        Dim dblField382e As Double
        Dim dblField382f As Double
        Dim dblField382g As Double
        Dim dblField383 As Double
        Dim dblField384 As Double
        Dim dblField385 As Double

        ''' <summary>
        ''' The 36x and 37x primary-energy fields mirror the cost fields above, including their _DHW
        ''' variants. Fields 373 and 375 to 385 keep only a PrimaryEnergy field, with no matching
        ''' factor.
        ''' </summary>
        Dim dblField363PrimaryEnergy As Double
        Dim dblField363PrimaryFactor As Double
        Dim dblField364PrimaryEnergy As Double
        Dim dblField364PrimaryFactor As Double
        Dim dblField365PrimaryEnergy As Double
        Dim dblField365PrimaryFactor As Double
        Dim dblField365PrimaryEnergy_DHW As Double
        Dim dblField365PrimaryFactor_DHW As Double
        Dim dblField366PrimaryEnergy As Double
        Dim dblField366PrimaryFactor As Double
        Dim dblField366PrimaryEnergy_DHW As Double
        Dim dblField366PrimaryFactor_DHW As Double
        Dim dblField368PrimaryEnergy As Double
        Dim dblField368PrimaryFactor As Double
        Dim dblField368PrimaryEnergy_DHW As Double
        Dim dblField368PrimaryFactor_DHW As Double
        Dim dblField369PrimaryEnergy As Double
        Dim dblField369PrimaryFactor As Double
        Dim dblField369PrimaryEnergy_DHW As Double
        Dim dblField369PrimaryFactor_DHW As Double
        Dim dblField370PrimaryEnergy As Double
        Dim dblField370PrimaryFactor As Double
        Dim dblField371PrimaryEnergy As Double
        Dim dblField371PrimaryFactor As Double
        Dim dblField372PrimaryEnergy As Double
        Dim dblField372PrimaryFactor As Double
        Dim dblField372PrimaryEnergy_DHW As Double
        Dim dblField372PrimaryFactor_DHW As Double
        Dim dblField373PrimaryEnergy As Double
        Dim dblField373PrimaryEnergy_DHW As Double
        Dim dblField374PrimaryEnergy As Double
        Dim dblField374PrimaryFactor As Double
        Dim dblField375PrimaryEnergy As Double
        Dim dblField376PrimaryEnergy As Double
        Dim dblField377PrimaryEnergy As Double
        Dim dblField378PrimaryEnergy As Double
        Dim dblField379PrimaryEnergy As Double
        Dim dblField380PVPrimaryEnergy As Double
        Dim dblField380MWTPrimaryEnergy As Double
        Dim dblField381aPrimaryEnergy As Double
        Dim dblField381bPrimaryEnergy As Double
        Dim dblField381cPrimaryEnergy As Double
        Dim dblField381dPrimaryEnergy As Double
        Dim dblField381ePrimaryEnergy As Double
        Dim dblField381fPrimaryEnergy As Double
        Dim dblField381gPrimaryEnergy As Double
        Dim dblField382aPrimaryEnergy As Double
        Dim dblField382bPrimaryEnergy As Double
        Dim dblField382cPrimaryEnergy As Double
        Dim dblField382dPrimaryEnergy As Double
        Dim dblField382ePrimaryEnergy As Double
        Dim dblField382fPrimaryEnergy As Double
        Dim dblField382gPrimaryEnergy As Double
        Dim dblField383PrimaryEnergy As Double
        Dim dblField384PrimaryEnergy As Double
        Dim dblField385PrimaryEnergy As Double

        ''' <summary>
        ''' These summary terms sit outside the numbered scheme. CO2reduction, CSH and SHcredits are
        ''' Integers, so they round any fractional value assigned to them.
        ''' </summary>
        Dim FuelFactor As Double
        Dim EmissionsHeating As Double
        Dim EmissionsLighting As Double
        Dim TERValue As Double
        Dim TERRating As Double
        Dim SHemissionsAppliances As Double
        Dim SHemissionsCooking As Double
        Dim CO2reduction As Integer
        Dim CSH As Integer
        Dim SHcredits As Integer
        ''' <summary>
        ''' ZC1 to ZC8 and ZCfactor are Public Doubles. The four ZCpass flags are separate Booleans,
        ''' and nothing here derives ZCpass from the other three. All four start False.
        ''' </summary>
        Public ZC1 As Double
        Public ZC2 As Double
        Public ZC3 As Double
        Public ZC4 As Double
        Public ZC5 As Double
        Public ZC6 As Double
        Public ZCfactor As Double
        Public ZC7 As Double
        Public ZC8 As Double
        Public ZCpassHLP As Boolean
        Public ZCpassDER As Boolean
        Public ZCpassCO2 As Boolean
        Public ZCpass As Boolean
        ''' <summary>
        ''' WorstCaseOrientation is Nothing until assigned. aITBand is a String array kept apart
        ''' from the single ITBand field above, with no declared link between them.
        ''' </summary>
        Dim WorstCaseOrientation As String
        Public aITBand() As String

        ''' <summary>
        ''' dblACH, dblP1 and dblP2 are scalars, while the P3 to P7 results and the internal gains
        ''' are arrays that must be ReDimmed before use.
        ''' </summary>
        Dim dblACH As Double
        Dim dblP1 As Double
        Dim dblP2 As Double
        Public aP3() As Double
        Public aInternalGains() As Double
        Public aP4() As Double
        Public aP5() As Double
        Public aP6() As Double
        Public aP7() As Double

        Dim dblZ1 As Double        'Non-Solar gains heating system shading factor (Field 35)
        Dim dblZ2 As Double        'Heating system shading factor (Field 36)
        Dim dblZBlinds As Double    'Blinds fully shut factor (Field 72)
        Dim dblZBlindsR As Double    'Reduced Blinds fully shut factor (Field 72) for Summer

        ''' <summary>
        ''' This second group of per-opening arrays is declared independently of the aField74
        ''' arrays. Nothing ties its lengths or index order to that earlier group.
        ''' </summary>
        Public aOpeningName() As String
        Public aOrientation() As String
        Public aMultiplier() As Double
        Public aZ() As Double
        Public aZOverhangs() As Double
        Public aZSummer() As Double
        Public aTESummer() As Double          '#69
        Public aGSummerSolar() As Double       '#64 Summer
        Public aSF() As Double
        Public aG() As Double
        Public aFF() As Double      'Solar/Light access factor
        Dim dblTMass As Double

        ''' <summary>
        ''' The underscore prefix does not make these fields private. Inside a Structure, Dim still
        ''' gives Public access, so any code holding the structure can read or overwrite them.
        ''' </summary>
        Dim _dblEfficiencyAdjustmentDHW As Double
        Dim _dblResponsiveness As Double
        Dim _dblResponsiveness2 As Double
        Dim _strHeatSource As String
        Dim _dblEspace As Double
        ''' <summary>
        ''' Each of these flags, and _fOffPeak below, starts False in a new instance. Code that
        ''' tests them before they are set takes the False branch.
        ''' </summary>
        Dim _fCondensing As Boolean
        Dim _fCondensing2 As Boolean
        Dim _fCylinderStatPossible As Boolean
        Dim _fReductionNoInterlock As Boolean
        Dim _dblEwater As Double

        ''' <summary>
        ''' These three fields continue the underscore-named group. Their access is Public like
        ''' every other Dim member, and their defaults are 0 and False.
        ''' </summary>
        Dim _MainsDistributionLossFactorHWO As Double
        Dim _fStoragePresent As Boolean
        Dim _fGasOilBoiler As Boolean
        Dim _fGasOilBoiler2 As Boolean

        Dim _fOffPeak As Boolean

        ''' <summary>
        ''' Space heating requirement of the RHI run in kWh per year, unrounded: the heat demand
        ''' savings of RDCalculateHeatDemand are measured against it.
        ''' </summary>
        Dim WHRHSH As Double
    End Structure

#End Region

End Class
