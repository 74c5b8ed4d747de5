' Holds two parallel sets of FGHRS and primary heating group fields, one suffixed 1 and one
' suffixed 2, inside RdSAP2009Data, a structure nested in SAP2009Calculations. Callers choose a
' set by writing pSelectedIndex and then use the p-prefixed properties, which send each read and
' write to the matching field, so the same property code serves both sets. The properties keep no
' state of their own and read pSelectedIndex on every access, so the selector must be set before
' each run of property calls.
Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface


    Partial Public Structure RdSAP2009Data
        ''' <summary>
        ''' Set 1 fields are reached through the p-prefixed properties only while pSelectedIndex
        ''' equals 1; they can also be read or written directly, bypassing the selector.
        ''' </summary>
        Public FGHRSPresent1 As Boolean
        Public FGHRSCode1 As Long
        Public FGHRSManufacturer1 As String
        Public FGHRSModel1 As String
        Public FGHRSVersion1 As String
        Public FGHRSCloseCoupledStore1 As Boolean
        Public FGHRSPVPresent1 As Boolean
        Public FGHRSPVPower1 As Double
        Public FGHRSPVAngle1 As String
        Public FGHRSPVOrientation1 As String
        Public FGHRSPVShading1 As String

        ''' <summary>
        ''' Set 2 fields are used for every selector value other than 1. A new structure has
        ''' pSelectedIndex 0, so it reads and writes this set; values 2, 3 or -1 also land here.
        ''' </summary>
        Public FGHRSPresent2 As Boolean
        Public FGHRSCode2 As Long

        Public FGHRSManufacturer2 As String
        Public FGHRSModel2 As String
        Public FGHRSVersion2 As String
        Public FGHRSCloseCoupledStore2 As Boolean
        Public FGHRSPVPresent2 As Boolean
        Public FGHRSPVPower2 As Double
        Public FGHRSPVAngle2 As String
        Public FGHRSPVOrientation2 As String
        Public FGHRSPVShading2 As String

        ''' <summary>
        ''' PrimaryHeatingGroup and PrimaryHeatingGroup_2 follow the same pairing as the FGHRS
        ''' fields, with an underscore before the 2, and are switched by pPrimaryHeatingGroup.
        ''' </summary>
        Public PrimaryHeatingGroup As Integer
        Public PrimaryHeatingGroup_2 As Integer
        ''' <summary>
        ''' Selector read by all twelve properties below, and only the exact value 1 picks set 1.
        ''' Example: with pSelectedIndex = 1, writing pFGHRSCode = 42 stores into FGHRSCode1; after
        ''' pSelectedIndex = 2, pFGHRSCode returns FGHRSCode2, which is still 0 unless it was
        ''' written.
        ''' </summary>
        Public pSelectedIndex As Integer

        ''' <summary>
        ''' Each setter writes one field and leaves its partner in the other set untouched, so
        ''' switching the selector never copies or clears values.
        ''' </summary>
        Public Property pPrimaryHeatingGroup() As Integer
            Set(ByVal Value As Integer)
                If pSelectedIndex = 1 Then PrimaryHeatingGroup = Value Else PrimaryHeatingGroup_2 = Value
            End Set
            Get
                ' IIf evaluates both field arguments before choosing and returns Object, so the
                ' chosen value is converted back to the property type on return; every getter
                ' below works the same way.
                Return IIf(pSelectedIndex = 1, PrimaryHeatingGroup, PrimaryHeatingGroup_2)
            End Get
        End Property

        ''' <summary>
        ''' Because RdSAP2009Data is a structure, assigning it to another variable copies
        ''' pSelectedIndex and both field sets, and changing the selector on the copy leaves the
        ''' original pointed at its own set.
        ''' </summary>
        Public Property pFGHRSPresent() As Boolean
            Set(ByVal Value As Boolean)
                If pSelectedIndex = 1 Then FGHRSPresent1 = Value Else FGHRSPresent2 = Value
            End Set
            Get
                Return IIf(pSelectedIndex = 1, FGHRSPresent1, FGHRSPresent2)
            End Get
        End Property

        Public Property pFGHRSCode() As Long
            Set(ByVal Value As Long)
                If pSelectedIndex = 1 Then FGHRSCode1 = Value Else FGHRSCode2 = Value
            End Set
            Get
                Return IIf(pSelectedIndex = 1, FGHRSCode1, FGHRSCode2)
            End Get
        End Property

        Public Property pFGHRSManufacturer() As String
            Set(ByVal Value As String)
                If pSelectedIndex = 1 Then FGHRSManufacturer1 = Value Else FGHRSManufacturer2 = Value
            End Set
            Get
                Return IIf(pSelectedIndex = 1, FGHRSManufacturer1, FGHRSManufacturer2)
            End Get
        End Property
        Public Property pFGHRSModel() As String
            Set(ByVal Value As String)
                If pSelectedIndex = 1 Then FGHRSModel1 = Value Else FGHRSModel2 = Value
            End Set
            Get
                Return IIf(pSelectedIndex = 1, FGHRSModel1, FGHRSModel2)
            End Get
        End Property
        Public Property pFGHRSVersion() As String
            Set(ByVal Value As String)
                If pSelectedIndex = 1 Then FGHRSVersion1 = Value Else FGHRSVersion2 = Value
            End Set
            Get
                Return IIf(pSelectedIndex = 1, FGHRSVersion1, FGHRSVersion2)
            End Get
        End Property

        Public Property pFGHRSCloseCoupledStore() As Boolean
            Set(ByVal Value As Boolean)
                If pSelectedIndex = 1 Then FGHRSCloseCoupledStore1 = Value Else FGHRSCloseCoupledStore2 = Value
            End Set
            Get
                Return IIf(pSelectedIndex = 1, FGHRSCloseCoupledStore1, FGHRSCloseCoupledStore2)
            End Get
        End Property

        Public Property pFGHRSPVPresent() As Boolean
            Set(ByVal Value As Boolean)
                If pSelectedIndex = 1 Then FGHRSPVPresent1 = Value Else FGHRSPVPresent2 = Value
            End Set
            Get
                Return IIf(pSelectedIndex = 1, FGHRSPVPresent1, FGHRSPVPresent2)
            End Get
        End Property

        Public Property pFGHRSPVPower() As Double
            Set(ByVal Value As Double)
                If pSelectedIndex = 1 Then FGHRSPVPower1 = Value Else FGHRSPVPower2 = Value
            End Set
            Get
                Return IIf(pSelectedIndex = 1, FGHRSPVPower1, FGHRSPVPower2)
            End Get
        End Property

        Public Property pFGHRSPVAngle() As String
            Set(ByVal Value As String)
                If pSelectedIndex = 1 Then FGHRSPVAngle1 = Value Else FGHRSPVAngle2 = Value
            End Set
            Get
                Return IIf(pSelectedIndex = 1, FGHRSPVAngle1, FGHRSPVAngle2)
            End Get
        End Property

        Public Property pFGHRSPVOrientation() As String
            Set(ByVal Value As String)
                If pSelectedIndex = 1 Then FGHRSPVOrientation1 = Value Else FGHRSPVOrientation2 = Value
            End Set
            Get
                Return IIf(pSelectedIndex = 1, FGHRSPVOrientation1, FGHRSPVOrientation2)
            End Get
        End Property

        Public Property pFGHRSPVShading() As String
            Set(ByVal Value As String)
                If pSelectedIndex = 1 Then FGHRSPVShading1 = Value Else FGHRSPVShading2 = Value
            End Set
            Get
                Return IIf(pSelectedIndex = 1, FGHRSPVShading1, FGHRSPVShading2)
            End Get
        End Property
    End Structure


End Class
