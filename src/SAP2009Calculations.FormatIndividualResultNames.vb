' Produces the fixed, comma-separated list of result names for individual calculations as one
' string, from a single function of the partial SAP2009Calculations class. The function takes no
' input and reads no state, so every call returns the same text. Names appear in the order they
' are appended, starting with PropertyCode, and that order is the only structure the string
' carries.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Math

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface


    ''' <summary>
    ''' Returns bare names joined by ", " with no brackets, quoting or trailing separator, so a
    ''' caller that puts the list inside other text has to supply any surrounding syntax itself.
    ''' Adding, removing or moving a line here changes where every later name sits in the result.
    ''' </summary>
    Public Function FormatAppend1_CalculationsIndividual() As String
        ' Str starts as Nothing, and Visual Basic's + treats Nothing as an empty string here. So
        ' Nothing + "PropertyCode" gives "PropertyCode", and the next step gives "PropertyCode,
        ' Field201".
        Dim Str As String = Nothing

        ' PropertyCode is the only name added without a separator. Every later append carries its
        ' own leading ", ", which keeps a comma off both ends of the result.
        Str = Str + "PropertyCode"

        Str += ", Field201"
        Str += ", Field202"
        Str += ", Field203"
        Str += ", Field204"
        Str += ", Field205"
        Str += ", Field206"
        Str += ", Field207"
        Str += ", Field208"
        Str += ", Field209"
        Str += ", Field211"
        Str += ", Field213"
        Str += ", Field215"
        Str += ", Field216"
        ' Each Summer name directly follows the name it extends, for example Field216 then
        ' Field216Summer.
        Str += ", Field216Summer"
        Str += ", Field219"
        Str += ", Field219Summer"
        Str += ", Field221"

        ' Lettered variants are appended in alphabetical order, a through h here and a through g
        ' in the later lettered groups.
        Str += ", Field230a"
        Str += ", Field230b"
        Str += ", Field230c"
        Str += ", Field230d"
        Str += ", Field230e"
        Str += ", Field230f"
        Str += ", Field230g"
        Str += ", Field230h"

        Str += ", Field231"
        Str += ", Field232"
        Str += ", Field233"
        Str += ", Field234"
        Str += ", Field235"

        Str += ", Field236a"
        Str += ", Field236b"
        Str += ", Field236c"
        Str += ", Field236d"
        Str += ", Field236e"
        Str += ", Field236f"
        Str += ", Field236g"

        Str += ", Field237a"
        Str += ", Field237b"
        Str += ", Field237c"
        Str += ", Field237d"
        Str += ", Field237e"
        Str += ", Field237f"
        Str += ", Field237g"

        Str += ", Field240"
        Str += ", Field241"
        Str += ", Field242"
        Str += ", Field243"
        Str += ", Field244"
        Str += ", Field245"
        Str += ", Field246"
        Str += ", Field247"
        Str += ", Field247Summer"
        Str += ", Field248"
        Str += ", Field249"
        Str += ", Field249MV"

        Str += ", Field250"
        Str += ", Field251"

        ' In the groups with a Total name, the Total comes after all of its parts.
        Str += ", Field252PV"
        Str += ", Field252MWT"
        Str += ", Field252MC"
        Str += ", Field252Total"

        Str += ", Field253a"
        Str += ", Field253b"
        Str += ", Field253c"
        Str += ", Field253d"
        Str += ", Field253e"
        Str += ", Field253f"
        Str += ", Field253g"
        Str += ", Field253Total"

        Str += ", Field254a"
        Str += ", Field254b"
        Str += ", Field254c"
        Str += ", Field254d"
        Str += ", Field254e"
        Str += ", Field254f"
        Str += ", Field254g"
        Str += ", Field254Total"

        Str += ", Field255"

        Str += ", ProducedPricePV"
        Str += ", ProducedPriceMWT"
        Str += ", ProducedPriceMC"
        Str += ", ProducedPriceHE"

        ' The price block lists all six SavedPrice names before all six UsedPrice names, while the
        ' emissions and primary energy blocks below alternate Saved and Used for each suffix.
        Str += ", SavedPriceNT"
        Str += ", SavedPriceNT2"
        Str += ", SavedPriceNT3"
        Str += ", SavedPriceNT4"
        Str += ", SavedPriceNT5"
        Str += ", SavedPriceNT6"

        Str += ", UsedPriceNT"
        Str += ", UsedPriceNT2"
        Str += ", UsedPriceNT3"
        Str += ", UsedPriceNT4"
        Str += ", UsedPriceNT5"
        Str += ", UsedPriceNT6"

        Str += ", FuelPriceMH"
        Str += ", FuelPriceMH2"
        Str += ", FuelPriceOffPeak"
        Str += ", FuelPriceOnPeak"
        Str += ", FuelPricePumpsAndFans"
        Str += ", FuelPriceMV"
        Str += ", FuelPriceDHW"
        Str += ", FuelPriceDHWSummer"
        Str += ", FuelPriceSH"
        Str += ", FuelPriceCooling"

        Str += ", Field256"
        Str += ", Field257"
        Str += ", Field258"
        Str += ", Field258Adjusted"

        ' Field261 to Field264 are each followed by a matching Factor name, whereas Field265
        ' onward have none.
        Str += ", Field261"
        Str += ", Field261Factor"
        Str += ", Field262"
        Str += ", Field262Factor"
        Str += ", Field263"
        Str += ", Field263Factor"
        Str += ", Field264"
        Str += ", Field264Factor"
        Str += ", Field264Summer"
        Str += ", Field265"
        Str += ", Field266"
        Str += ", Field267"
        Str += ", Field268"
        Str += ", Field269MC"
        Str += ", Field269PV"
        Str += ", Field269MWT"
        Str += ", Field270a"
        Str += ", Field270b"
        Str += ", Field270c"
        Str += ", Field270d"
        Str += ", Field270e"
        Str += ", Field270f"
        Str += ", Field270g"
        Str += ", Field271a"
        Str += ", Field271b"
        Str += ", Field271c"
        Str += ", Field271d"
        Str += ", Field271e"
        Str += ", Field271f"
        Str += ", Field271g"
        Str += ", Field272"
        Str += ", Field273"
        Str += ", Field274"

        ' Saved and Used emissions are interleaved pair by pair: PV, MWT, MC and HE first, then NT
        ' through NT6.
        Str += ", SavedEmissionsPV"
        Str += ", UsedEmissionsPV"
        Str += ", SavedEmissionsMWT"
        Str += ", UsedEmissionsMWT"
        Str += ", SavedEmissionsMC"
        Str += ", UsedEmissionsMC"
        Str += ", SavedEmissionsHE"
        Str += ", UsedEmissionsHE"

        Str += ", SavedEmissionsNT"
        Str += ", UsedEmissionsNT"
        Str += ", SavedEmissionsNT2"
        Str += ", UsedEmissionsNT2"
        Str += ", SavedEmissionsNT3"
        Str += ", UsedEmissionsNT3"
        Str += ", SavedEmissionsNT4"
        Str += ", UsedEmissionsNT4"
        Str += ", SavedEmissionsNT5"
        Str += ", UsedEmissionsNT5"
        Str += ", SavedEmissionsNT6"
        Str += ", UsedEmissionsNT6"

        ' Mirrors the Field261 to Field274 block above name for name, in the same order. Each name
        ' gets PrimaryEnergy appended, and each Factor name becomes PrimaryFactor; for example
        ' Field261Factor becomes Field261PrimaryFactor.
        Str += ", Field261PrimaryEnergy"
        Str += ", Field261PrimaryFactor"
        Str += ", Field262PrimaryEnergy"
        Str += ", Field262PrimaryFactor"
        Str += ", Field263PrimaryEnergy"
        Str += ", Field263PrimaryFactor"
        Str += ", Field264PrimaryEnergy"
        Str += ", Field264PrimaryFactor"
        Str += ", Field264SummerPrimaryEnergy"
        Str += ", Field265PrimaryEnergy"
        Str += ", Field266PrimaryEnergy"
        Str += ", Field267PrimaryEnergy"
        Str += ", Field268PrimaryEnergy"
        Str += ", Field269MCPrimaryEnergy"
        Str += ", Field269PVPrimaryEnergy"
        Str += ", Field269MWTPrimaryEnergy"
        Str += ", Field270aPrimaryEnergy"
        Str += ", Field270bPrimaryEnergy"
        Str += ", Field270cPrimaryEnergy"
        Str += ", Field270dPrimaryEnergy"
        Str += ", Field270ePrimaryEnergy"
        Str += ", Field270fPrimaryEnergy"
        Str += ", Field270gPrimaryEnergy"
        Str += ", Field271aPrimaryEnergy"
        Str += ", Field271bPrimaryEnergy"
        Str += ", Field271cPrimaryEnergy"
        Str += ", Field271dPrimaryEnergy"
        Str += ", Field271ePrimaryEnergy"
        Str += ", Field271fPrimaryEnergy"
        Str += ", Field271gPrimaryEnergy"
        Str += ", Field272PrimaryEnergy"
        Str += ", Field273PrimaryEnergy"
        Str += ", Field274PrimaryEnergy"

        ' Mirrors the Saved and Used emissions block name for name, with Emissions replaced by
        ' PrimaryEnergy, so the pairing order of PV, MWT, MC, HE and NT through NT6 is the same.
        Str += ", SavedPrimaryEnergyPV"
        Str += ", UsedPrimaryEnergyPV"
        Str += ", SavedPrimaryEnergyMWT"
        Str += ", UsedPrimaryEnergyMWT"
        Str += ", SavedPrimaryEnergyMC"
        Str += ", UsedPrimaryEnergyMC"
        Str += ", SavedPrimaryEnergyHE"
        Str += ", UsedPrimaryEnergyHE"

        Str += ", SavedPrimaryEnergyNT"
        Str += ", UsedPrimaryEnergyNT"
        Str += ", SavedPrimaryEnergyNT2"
        Str += ", UsedPrimaryEnergyNT2"
        Str += ", SavedPrimaryEnergyNT3"
        Str += ", UsedPrimaryEnergyNT3"
        Str += ", SavedPrimaryEnergyNT4"
        Str += ", UsedPrimaryEnergyNT4"
        Str += ", SavedPrimaryEnergyNT5"
        Str += ", UsedPrimaryEnergyNT5"
        Str += ", SavedPrimaryEnergyNT6"
        Str += ", UsedPrimaryEnergyNT6"

        ' Because each append builds a new string, the text is rebuilt from scratch on every call.
        ' The result always ends with the last name, UsedPrimaryEnergyNT6, with no trailing comma.
        Return Str
    End Function


End Class
