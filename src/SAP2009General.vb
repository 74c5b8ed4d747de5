' Shared helper class for an assessment application. It supplies assessor and accreditation scheme
' contact details, thin wrappers over file and message-box operations, null-tolerant conversions
' for database values, input validators, small numeric routines, and byte, stream and download
' helpers. Scheme details come from a certificate-number prefix, while user details either come
' back as fixed sample values or are read with two SQL queries through SAP2009sqlInterface. The
' only instance state is the property code, which SetPropertyCode must store before
' GetProjectLabel builds a label from it. Option Compare Text makes every = and <> between strings
' in the class case-insensitive.
Option Compare Text

Imports System.Net
Imports System.IO
Imports System.Reflection

Public Class SAP2009General

  ''' <summary>
  ''' The three named section indexes share -1 with lsNoIndex, so their value cannot tell them apart
  ''' from "no index"; the rest run from 0 to 20 in order.
  ''' </summary>
  Public Const lsNoIndex As Integer = -1
  Public Const lsEnvelopesIndex As Integer = -1
  Public Const lsOpeningsIndex As Integer = -1
  Public Const lsVentilationIndex As Integer = -1
  Public Const lsAddressIndex As Integer = 0
  Public Const lsSurveyIndex As Integer = 1
  Public Const lsClassificationIndex As Integer = 2
  Public Const lsGeneralIndex As Integer = 3
  Public Const lsBlockIndex As Integer = 4
  Public Const lsDimensionsIndex As Integer = 5
  Public Const lsWallsIndex As Integer = 6
  Public Const lsWindowsIndex As Integer = 7
  Public Const lsDoorsIndex As Integer = 8
  Public Const lsFloorsIndex As Integer = 9
  Public Const lsRoofsIndex As Integer = 10
  Public Const lsRoomsInRoofIndex As Integer = 11
  Public Const lsConservatoryIndex As Integer = 12
  Public Const lsMainHeatingIndex As Integer = 13
  Public Const lsMainHeating2Index As Integer = 14
  Public Const lsCommunityIndex As Integer = 15
  Public Const lsSecondaryHeatingIndex As Integer = 16
  Public Const lsWaterHeatingIndex As Integer = 17
  Public Const lsEnergySavingIndex As Integer = 18
  Public Const lsImprovementsIndex As Integer = 19
  Public Const lsCavityWallsIndex As Integer = 20
  ''' <summary>
  ''' lsDefaultItem is Nothing, and in VB a string compared with Nothing by = also matches the empty
  ''' string.
  ''' </summary>
  Public Const lsDefaultItem As String = Nothing

  ''' <summary>
  ''' Property code held per instance. It is 0 until SetPropertyCode stores a value, and it is read
  ''' by GetPropertyCode and GetProjectLabel.
  ''' </summary>
  Private lngPropertyCode As Long
  ''' <summary>
  ''' One NLog logger shared by all instances, used by DownloadTextFile to record success or
  ''' failure.
  ''' </summary>
  Private Shared logger As NLog.Logger = NLog.LogManager.GetCurrentClassLogger()

  ''' <summary>
  ''' Values 2 to 4 decide where GetSchemeDetails gets scheme details from; only Operational leads
  ''' to the certificate prefix lookup.
  ''' </summary>
  Public Enum SoftwareType As Integer
    Desktop = 2
    Training = 3
    Operational = 4
  End Enum

  ''' <summary>
  ''' Always reports Operational, which sends GetSchemeDetails down the certificate lookup branch.
  ''' </summary>
  Public Function GetSoftwareType() As Integer
    Return SoftwareType.Operational
  End Function

  Public Function GetSchemeDetails(ByVal CertificateNumber As String) As SchemeDetails
    Dim ret As New SchemeDetails
    ' Operational builds look the scheme up by certificate prefix, and that lookup throws for an
    ' unknown prefix. Any other software type gets the fixed sample details below with no lookup.
    If Me.GetSoftwareType = SoftwareType.Operational Then
      ret = LoadSchemeDetails(CertificateNumber)
    Else
      'Scheme details
      With ret
        .SchemeName = "AAA Energy Assessors Ltd"
        .Website = "www.aaa.co.uk"
        .Email = "assessor.contact@mail.example"
        .Fax = "030 5555 5679"
        .Telephone = "030 5555 5678"
        .RegisteredName = "John Smith"
        'Complaints address
        .Complaints_Address1 = "21A North Avenue"
        .Complaints_Address2 = ""
        .Complaints_Address3 = ""
        .Complaints_Town = "South Baston"
        .Complaints_Postcode = "SB8 7QB"
        'Contact address
        .Contact_Address1 = "21 North Avenue"
        .Contact_Address2 = ""
        .Contact_Address3 = ""
        .Contact_Town = "South Baston"
        .Contact_Postcode = "SB8 7QD"
      End With
    End If
    Return ret
  End Function

  ''' <summary>
  ''' Picks the scheme from the start of the certificate number. String.StartsWith is a .NET method,
  ''' so Option Compare Text does not apply to it and it stays case-sensitive: a number starting
  ''' with a lowercase form of a known prefix falls through to the exception.
  ''' </summary>
  Private Function LoadSchemeDetails(ByVal CertificateNumber As String) As SchemeDetails
    Dim ret As New SchemeDetails
    If CertificateNumber.StartsWith("QUID") Then
      'Scheme details
      With ret
        .SchemeName = "Quidos"
        .Website = "http://www.quidos.com"
        .Email = "qas@quidos.co.uk"
        .Telephone = "01225 324133"
        .Fax = "01225 466661"
        'Complaints address
        .Complaints_Address1 = "Quidos"
        .Complaints_Address2 = "10 Argyle Street"
        .Complaints_Address3 = ""
        .Complaints_Town = "Bath"
        .Complaints_Postcode = "BA2 4BQ"
        'Contact address
        .Contact_Address1 = "Quidos"
        .Contact_Address2 = "10 Argyle Street"
        .Contact_Address3 = ""
        .Contact_Town = "Bath"
        .Contact_Postcode = "BA2 4BQ"
      End With
    ElseIf CertificateNumber.StartsWith("RICS") Then
      'Scheme details
      With ret
        .SchemeName = "RICS"
        .Website = "http://www.rics.org/newregulation"
        .Email = "inspector@rics.org"
        .Telephone = "020 7222 7000"
        .Fax = "020 7334 3862"
        'Complaints address
        .Complaints_Address1 = "RICS Professional Regulation"
        .Complaints_Address2 = "PO Box 2291"
        .Complaints_Address3 = "Coventry"
        .Complaints_Town = "London"
        .Complaints_Postcode = "CV4 8ZJ"
        'Contact address
        .Contact_Address1 = "RICS Professional Regulation"
        .Contact_Address2 = "12 Great George Street"
        .Contact_Address3 = "Parliament Square"
        .Contact_Town = "London"
        .Contact_Postcode = "SW1P 3AD"
      End With
    ElseIf CertificateNumber.StartsWith("STRO") Then
      'Scheme details
      With ret
        .SchemeName = "Stroma"
        .Website = "http://www.stroma.com"
        .Email = "info@stroma.com"
        .Telephone = "0845 621 1111"
        .Fax = "0845 621 1112"
        'Complaints address
        .Complaints_Address1 = "Unit 4"
        .Complaints_Address2 = "Pioneer Way"
        .Complaints_Address3 = "Pioneer Business Park"
        .Complaints_Town = "CASTLEFORD"
        .Complaints_Postcode = "WF10 5QU"
        'Contact address
        .Contact_Address1 = "Unit 4"
        .Contact_Address2 = "Pioneer Way"
        .Contact_Address3 = ""
        .Contact_Town = "CASTLEFORD"
        .Contact_Postcode = "WF10 5QU"
      End With
    Else
      ' Any prefix other than the three handled ones ends here, so callers of GetSchemeDetails
      ' must be ready for this exception.
      Throw New Exception("Scheme details not found")
    End If
    Return ret
  End Function

  ''' <summary>
  ''' Assessor record holding contact and company fields, report-type flags and professional
  ''' indemnity insurance fields. It is filled either by GetUserDetails or by LoadUserDetails.
  ''' </summary>
  Public Structure UserDetails
    Dim CertificateNumber As String
    Dim CertificateNumberScotland As String
    Dim FirstName As String
    Dim LastName As String
    Dim Address1 As String
    Dim Address2 As String
    Dim Address3 As String
    Dim Town As String
    Dim Postcode As String
    Dim Website As String
    Dim Email As String
    Dim Fax As String
    Dim Telephone As String
    Dim Qualifications As String
    Dim Specialisms As String
    Dim CompanyName As String
    Dim ReportType1 As Boolean
    Dim ReportType2 As Boolean
    Dim ReportType3 As Boolean
    Dim ReportType4 As Boolean
    Dim Insurer As String
    Dim PolicyNo As String
    Dim EffectiveDate As Date
    Dim ExpiryDate As Date
    Dim Limit As Double

    ''' <summary>
    ''' Builds a two-line address: Address1, a line feed, then each non-empty Address2, Address3 and
    ''' Town followed by ", ", then Postcode. E.g. Address1 "Unit 1", empty Address2 and Address3,
    ''' Town "T" and Postcode "P" give "Unit 1", a line feed, then "T, P".
    ''' </summary>
    ReadOnly Property EmployerAddress As String
      Get
        Dim strEmployer As String
        strEmployer = Address1 & vbLf
        If Not String.IsNullOrEmpty(Address2) Then
          strEmployer = strEmployer & Address2 & ", "
        End If
        If Not String.IsNullOrEmpty(Address3) Then
          strEmployer = strEmployer & Address3 & ", "
        End If
        If Not String.IsNullOrEmpty(Town) Then
          strEmployer = strEmployer & Town & ", "
        End If
        strEmployer = strEmployer & Postcode
        Return strEmployer
      End Get
    End Property
  End Structure

  ''' <summary>
  ''' Contact block for an accreditation scheme, with separate complaints and contact addresses.
  ''' RegisteredName is filled only in the sample branch of GetSchemeDetails.
  ''' </summary>
  Public Structure SchemeDetails
    Dim SchemeName As String
    Dim Website As String
    Dim Email As String
    Dim Fax As String
    Dim Telephone As String
    Dim RegisteredName As String
    Dim Complaints_Address1 As String
    Dim Complaints_Address2 As String
    Dim Complaints_Address3 As String
    Dim Complaints_Town As String
    Dim Complaints_Postcode As String
    Dim Contact_Address1 As String
    Dim Contact_Address2 As String
    Dim Contact_Address3 As String
    Dim Contact_Town As String
    Dim Contact_Postcode As String
  End Structure

  ''' <summary>
  ''' Returns fixed sample assessor details without touching the database; LoadUserDetails is the
  ''' database-backed counterpart. Qualifications, Specialisms, Insurer and PolicyNo are left as
  ''' Nothing.
  ''' </summary>
  Public Function GetUserDetails() As UserDetails
    Return New UserDetails() With { _
     .CertificateNumber = "RICS000001", _
     .CertificateNumberScotland = "RICS000001", _
     .FirstName = "John", _
     .LastName = "Smith", _
     .Address1 = "27 High Street", _
     .Address2 = "Central District", _
     .Address3 = "", _
     .Town = "Fallowham", _
     .Postcode = "ND14 3YY", _
     .Website = "www.jrs.isp.net", _
     .Email = "assessor.contact@mail.example", _
     .Fax = "030 5555 1235", _
     .Telephone = "030 5555 1234", _
     .Qualifications = Nothing, _
     .Specialisms = Nothing, _
     .CompanyName = "ABC Energy Ratings Ltd", _
     .ReportType1 = False, _
     .ReportType2 = True, _
     .ReportType3 = True, _
     .ReportType4 = False, _
     .Insurer = Nothing, _
     .PolicyNo = Nothing, _
     .EffectiveDate = #1/1/2007#, _
     .ExpiryDate = #12/31/2008#, _
     .Limit = 0 _
    }
  End Function

  ''' <summary>
  ''' Reads one assessor by numeric id with two queries on one connection: first the account row,
  ''' then the newest professional indemnity insurance row. If either row is missing the method
  ''' throws, and the Finally block closes the connection on both the normal and the throwing path.
  ''' </summary>
  Private Function LoadUserDetails(ByVal userid As Integer) As UserDetails

    Dim _
      ret As UserDetails,
      strSQL As String,
      dbi As SAP2009sqlInterface

    ' With on a local structure variable writes straight into ret, so every field set below ends
    ' up in the returned value.
    With ret

      'User details
      strSQL = "select " & vbLf
      ' IsNull wraps only the two certificate columns, so they come back as '' rather than NULL.
      ' The remaining columns are read with CStr, which needs them to hold non-null values.
      strSQL = strSQL & "IsNull([CertificateNumber],'') As [CertificateNumber]," & vbLf
      strSQL = strSQL & "IsNull([CertificateNumberScotland],'') As [CertificateNumberScotland]," & vbLf
      strSQL = strSQL & "[FirstName]," & vbLf
      strSQL = strSQL & "[LastName]," & vbLf
      strSQL = strSQL & "[Address_1] As [Address1]," & vbLf
      strSQL = strSQL & "[Address_2] As [Address2]," & vbLf
      strSQL = strSQL & "[Address_3] As [Address3]," & vbLf
      strSQL = strSQL & "[Town/City] As [Town]," & vbLf
      strSQL = strSQL & "[PostalCode] as [Postcode]," & vbLf
      strSQL = strSQL & "[Website]," & vbLf
      strSQL = strSQL & "[EmailAddress] As [Email]," & vbLf
      strSQL = strSQL & "[Fax]," & vbLf
      strSQL = strSQL & "[Telephone]," & vbLf
      strSQL = strSQL & "[Qualifications]," & vbLf
      strSQL = strSQL & "[Specialisms]," & vbLf
      strSQL = strSQL & "[CompanyName]," & vbLf
      strSQL = strSQL & "[InspectorType]" & vbLf
      strSQL = strSQL & "from [sapdata.example_lsEPC_9_82].[dbo].[SAP User accounts]" & vbLf
      strSQL = strSQL & "where " & vbLf
      ' userid is an Integer, so the filter is a plain number joined into the query text.
      strSQL = strSQL & "[UserId]=" & userid & vbLf
      dbi = New SAP2009sqlInterface
      dbi.sqlOpenConnection()
      Try
        Dim dr As SqlClient.SqlDataReader = Nothing
        ' When sqlOpenDR2 reports success, the fields are taken from dr's current row by the
        ' column aliases set in the select list above.
        If dbi.sqlOpenDR2(dr, strSQL, 1) Then
          .CertificateNumber = CStr(dr("CertificateNumber"))
          .CertificateNumberScotland = CStr(dr("CertificateNumberScotland"))
          .FirstName = CStr(dr("FirstName"))
          .LastName = CStr(dr("LastName"))
          .Address1 = CStr(dr("Address1"))
          .Address2 = CStr(dr("Address2"))
          .Address3 = CStr(dr("Address3"))
          .Town = CStr(dr("Town"))
          .Postcode = CStr(dr("Postcode"))
          .Website = CStr(dr("Website"))
          .Email = CStr(dr("Email"))
          .Fax = CStr(dr("Fax"))
          .Telephone = CStr(dr("Telephone"))
          .Qualifications = CStr(dr("Qualifications"))
          .Specialisms = CStr(dr("Specialisms"))
          .CompanyName = CStr(dr("CompanyName"))
          ' InspectorType sets at most one flag: "1" sets ReportType1, "2" sets ReportType2, and
          ' any other value leaves both False. ReportType3 and ReportType4 are always False here.
          .ReportType1 = (dr("InspectorType").ToString = "1")
          .ReportType2 = (dr("InspectorType").ToString = "2")
          .ReportType3 = False
          .ReportType4 = False
        Else
          Throw New Exception("User account not found")
        End If
        ' The first reader is closed before dr is reused for the insurance query on the same
        ' connection.
        dbi.sqlCloseDR(dr)

        'PI Insurance for user
        strSQL = "select top 1 " & vbLf
        strSQL = strSQL & "[Insurer]," & vbLf
        strSQL = strSQL & "[PolicyNumber] As [PolicyNo]," & vbLf
        strSQL = strSQL & "[EffectiveDate]," & vbLf
        strSQL = strSQL & "[ExpiryDate]," & vbLf
        strSQL = strSQL & "[Limit]" & vbLf
        strSQL = strSQL & "from" & vbLf
        strSQL = strSQL & "[sapdata.example_lsEPC_9_82].[dbo].[User Accounts PI Insurance]" & vbLf
        strSQL = strSQL & "where" & vbLf
        strSQL = strSQL & "[UserID_FK]=" & userid & vbLf
        strSQL = strSQL & "order by" & vbLf
        strSQL = strSQL & "[ID] DESC" & vbLf
        If dbi.sqlOpenDR2(dr, strSQL, 1) Then
          .Insurer = CStr(dr("Insurer"))
          .PolicyNo = CStr(dr("PolicyNo"))
          ' CDate and CDbl need EffectiveDate, ExpiryDate and Limit to hold values; Limit becomes
          ' the Double stored in the structure.
          .EffectiveDate = CDate(dr("EffectiveDate"))
          .ExpiryDate = CDate(dr("ExpiryDate"))
          .Limit = CDbl(dr("Limit"))
        Else
          Throw New Exception("PI insurance details not found")
        End If
        dbi.sqlCloseDR(dr)

      Finally
        ' Runs even when either lookup throws, so the connection opened above is closed on every
        ' path.
        dbi.sqlCloseConnection()
      End Try
    End With
    Return ret
  End Function

  ''' <summary>
  ''' Returns the directory of the first module of the running assembly with a trailing backslash,
  ''' so callers can append a file name directly.
  ''' </summary>
  Public Function GetApplicationPath() As String
    Return Path.GetDirectoryName(Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName) & "\"
  End Function

  ''' <summary>
  ''' MkDir creates the folder. Any exception, for example from a bad path or an existing folder, is
  ''' swallowed, so callers that need to know the outcome should test with IsFolder.
  ''' </summary>
  Public Sub CreateFolder(ByVal strPathName As String)
    Try
      MkDir(strPathName)
    Catch ex As Exception
      'do nothing
    End Try
  End Sub

  Public Function IsFolder(ByVal strPathName As String) As Boolean
    Return My.Computer.FileSystem.DirectoryExists(strPathName)
  End Function

  ''' <summary>
  ''' Existence is checked first, so a missing file is skipped silently instead of making Kill
  ''' throw.
  ''' </summary>
  Public Sub DeleteFile(ByVal strFileName As String)
    If IsFile(strFileName) Then
      Kill(strFileName)
    End If
  End Sub

  <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Reliability", "CA2000")> _
  Public Sub RenameFile(ByVal strOldFileName As String, ByVal strNewFileName As String)
    Rename(strOldFileName, strNewFileName)
  End Sub

  Public Function IsFile(ByVal strFileName As String) As Boolean
    Return My.Computer.FileSystem.FileExists(strFileName)
  End Function

  ''' <summary>
  ''' Must be called before GetProjectLabel; otherwise the label uses the default 0.
  ''' </summary>
  Public Sub SetPropertyCode(ByVal lngValue As Long)
    lngPropertyCode = lngValue
  End Sub

  Public Function GetPropertyCode() As Long
    Return lngPropertyCode
  End Function

  ''' <summary>
  ''' Str$ puts a leading space before non-negative numbers and Trim$ removes it: code 42 gives
  ''' "pID_42" and -7 gives "pID_-7".
  ''' </summary>
  Public Function GetProjectLabel() As String

    Dim strCode As String
    strCode = "pID_" & Trim$(Str$(GetPropertyCode))
    Return strCode

  End Function

  ''' <summary>
  ''' Maps text naming a building part to its tab: "Main Property" gives 0, "Extension 1" to
  ''' "Extension 4" give 1 to 4, and unmatched text also gives 0. Matching is a case-insensitive
  ''' substring test through Contains, tried in that order, so the first label found wins.
  ''' </summary>
  Public Function GetBuildingPartTabIndex(ByVal strInvalidEntry As String) As Integer

    If Contains(strInvalidEntry, "Main Property") Then
      GetBuildingPartTabIndex = 0
    ElseIf Contains(strInvalidEntry, "Extension 1") Then
      GetBuildingPartTabIndex = 1
    ElseIf Contains(strInvalidEntry, "Extension 2") Then
      GetBuildingPartTabIndex = 2
    ElseIf Contains(strInvalidEntry, "Extension 3") Then
      GetBuildingPartTabIndex = 3
    ElseIf Contains(strInvalidEntry, "Extension 4") Then
      GetBuildingPartTabIndex = 4
    Else
      GetBuildingPartTabIndex = 0
    End If

  End Function

  Public Sub StopMessage(ByVal strMessage As String)

    MsgBox(strMessage, vbCritical, "Assessor Suite RdSAP 2009")

  End Sub

  Public Sub InfoMessage(ByVal strMessage As String)

    MsgBox(strMessage, vbInformation, "Assessor Suite RdSAP 2009")

  End Sub

  ''' <summary>
  ''' The result starts as True, so only a No answer returns False.
  ''' </summary>
  Public Function YesNo(ByVal strMessage As String) As Boolean

    YesNo = True
    Select Case MsgBox(strMessage, vbQuestion + vbYesNo, "Assessor Suite SAP 2009")
      Case vbYes
        YesNo = True
      Case vbNo
        YesNo = False
    End Select

  End Function

  ''' <summary>
  ''' Case-insensitive substring test: Contains("Extension 2 walls", "extension 2") is True. An
  ''' empty strSought counts as found, because InStr then returns the start position.
  ''' </summary>
  Public Function Contains(ByVal strSearch As String, ByVal strSought As String) As Boolean
    Contains = InStr(1, strSearch, strSought, vbTextCompare) > 0
  End Function

  ''' <summary>
  ''' The argument order is the reverse of Contains: strSought comes first and is searched for
  ''' inside each element. The loop stops at the first hit, and an empty list gives False.
  ''' </summary>
  Public Function ContainsPA(ByVal strSought As String, ByVal ParamArray aSearch() As String) As Boolean

    ContainsPA = False
    Dim strSearch As String
    For Each strSearch In aSearch
      If InStr(1, strSearch, strSought, vbTextCompare) > 0 Then
        ContainsPA = True
        Exit For
      End If
    Next strSearch

  End Function

  ''' <summary>
  ''' Same test as ContainsPA, but it takes an existing array instead of a ParamArray.
  ''' </summary>
  Public Function ContainsArray(ByVal strSought As String, ByVal aSearch() As String) As Boolean

    ContainsArray = False
    Dim strSearch As String
    For Each strSearch In aSearch
      If InStr(1, strSearch, strSought, vbTextCompare) > 0 Then
        ContainsArray = True
        Exit For
      End If
    Next strSearch

  End Function

  ''' <summary>
  ''' Whole-value match against each argument. Under Option Compare Text it ignores case, and
  ''' Nothing matches "".
  ''' </summary>
  Public Function EqualsPA(ByVal strSought As String, ByVal ParamArray aSearch() As String) As Boolean

    EqualsPA = False
    Dim strSearch As String
    For Each strSearch In aSearch
      If strSought = strSearch Then
        EqualsPA = True
        Exit For
      End If
    Next strSearch

  End Function

  ''' <summary>
  ''' Array form of EqualsPA, with the same case-insensitive whole-value rule.
  ''' </summary>
  Public Function EqualsArray(ByVal strSought As String, ByVal aSearch() As String) As Boolean

    EqualsArray = False
    Dim strSearch As String
    For Each strSearch In aSearch
      If strSought = strSearch Then
        EqualsArray = True
        Exit For
      End If
    Next strSearch

  End Function

  ''' <summary>
  ''' Only the first character's code is tested, against the range a to z, so accented letters give
  ''' False.
  ''' </summary>
  Public Function IsLower(ByVal c As String) As Boolean
    Dim code As Integer
    code = Asc(c)
    Return (code >= Asc("a")) And (code <= Asc("z"))
  End Function

  Public Function IsUpper(ByVal c As String) As Boolean
    Dim code As Integer
    code = Asc(c)
    Return (code >= Asc("A")) And (code <= Asc("Z"))
  End Function

  ''' <summary>
  ''' Plain Nothing test; unlike IsDBNull below, it does not treat DBNull as null.
  ''' </summary>
  Public Function IsNull(ByVal objValue As Object) As Boolean
    Return objValue Is Nothing
  End Function

  ''' <summary>
  ''' Detects DBNull by its type name. Calls to IsDBNull inside this class resolve to this member.
  ''' </summary>
  Public Function IsDBNull(ByVal objValue As Object) As Boolean
    If objValue IsNot Nothing AndAlso objValue.GetType.ToString = "System.DBNull" Then
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Returns the default for Nothing, for DBNull and for values equal to Nothing, which include 0
  ''' and "", so NullToInt(0, 5) returns 5. Otherwise Val reads the leading number ("12abc" gives
  ''' 12, "abc" gives 0), and CInt rounds halves to even: "6.5" gives 6, "7.5" gives 8.
  ''' </summary>
  Public Function NullToInt(ByVal objValue As Object, Optional ByVal intDefaultValue As Integer = 0) As Integer

    If objValue = Nothing Then
      NullToInt = intDefaultValue
    ElseIf IsDBNull(objValue) Then
      NullToInt = intDefaultValue
    ElseIf IsNull(objValue) Then
      NullToInt = intDefaultValue
    Else
      NullToInt = CInt(Val(objValue))
    End If

  End Function

  ''' <summary>
  ''' Same rules as NullToInt, converting with CLng; NullToLong(0, 9) returns 9.
  ''' </summary>
  Public Function NullToLong(ByVal objValue As Object, Optional ByVal lngDefaultValue As Long = 0) As Long

    If objValue = Nothing Then
      NullToLong = lngDefaultValue
    ElseIf IsDBNull(objValue) Then
      NullToLong = lngDefaultValue
    ElseIf IsNull(objValue) Then
      NullToLong = lngDefaultValue
    Else
      NullToLong = CLng(Val(objValue))
    End If

  End Function

  ''' <summary>
  ''' Same rules with no integer conversion, so Val keeps fractions: "2.5 m" gives 2.5.
  ''' </summary>
  Public Function NullToDouble(ByVal objValue As Object, Optional ByVal dblDefaultValue As Double = 0) As Double

    If objValue = Nothing Then
      NullToDouble = dblDefaultValue
    ElseIf IsDBNull(objValue) Then
      NullToDouble = dblDefaultValue
    ElseIf IsNull(objValue) Then
      NullToDouble = dblDefaultValue
    Else
      NullToDouble = Val(objValue)
    End If

  End Function

  ''' <summary>
  ''' strValue passes when it is not empty, is not one of the listed sign and dot fragments, is not
  ''' "0" unless fAllowZero is set, and uses only characters found in strFormatString (digits and
  ''' the dot by default). E.g. "12.5" passes, "0" fails by default, and "-3" fails unless
  ''' strFormatString contains "-".
  ''' </summary>
  Public Function IsValidNumber(ByVal strValue As String, _
                                Optional ByVal strFormatString As String = Nothing, _
                                Optional ByVal fAllowZero As Boolean = False) As Boolean

    Dim _
      intIndex As Integer,
      intLenValue As Integer,
      strChar As String,
      fReply As Boolean

    ' Nothing and "" both take the default character set, since an empty string equals Nothing.
    If strFormatString = Nothing Then
      strFormatString = "0123456789."
    End If

    ' And is used, not AndAlso, so every comparison is evaluated; an empty or Nothing strValue
    ' fails here.
    fReply = strValue <> Nothing And _
    strValue <> "0." And _
    strValue <> "0.-" And _
    strValue <> "0-." And _
    strValue <> "." And _
    strValue <> ".-" And _
    strValue <> ".-0" And _
    strValue <> ".0-" And _
    strValue <> "-" And _
    strValue <> "-0" And _
    strValue <> "-0." And _
    strValue <> "-.0" And _
    strValue <> "-"

    If fReply And Not fAllowZero Then
      fReply = strValue <> "0"
    End If

    If fReply Then
      If strValue <> Nothing Then
        intLenValue = Len(strValue)
        For intIndex = 1 To intLenValue
          strChar = Mid$(strValue, intIndex, 1)
          ' Each character is looked up case-insensitively in the allowed set. Any miss fails the
          ' whole value, though the loop still runs to the end.
          If Not (Contains(strFormatString, strChar)) Then
            fReply = False
          End If
        Next intIndex
      End If
    End If
    IsValidNumber = fReply

  End Function

  ''' <summary>
  ''' False for Nothing or "" and for anything longer than intMaxLength characters; a length exactly
  ''' equal to the limit passes.
  ''' </summary>
  Public Function IsValidString(ByVal strValue As String, ByVal intMaxLength As Integer) As Boolean

    IsValidString = True
    If strValue = Nothing Then
      IsValidString = False
    ElseIf Len(strValue) > intMaxLength Then
      IsValidString = False
    End If

  End Function

  ''' <summary>
  ''' Accepts only dd/mm/yyyy text: length 10, with digits and slashes in fixed places, then a month
  ''' from 1 to 12 and a day within that month's length. February's length comes from IsLeapYear.
  ''' E.g. day 31 in month 04 fails, and day 29 in month 02 passes only for a leap year.
  ''' </summary>
  Public Function IsValidDate(ByVal strValue As String) As Boolean

    Dim _
      d As Integer,
      m As Integer,
      y As Integer,
      imd As Integer,
      ima As Boolean

    IsValidDate = (Len(strValue) = 10)
    If IsValidDate Then
      If Not Contains("0123456789", Left$(strValue, 1)) _
        Or Not Contains("0123456789", Mid$(strValue, 2, 1)) _
        Or Not Mid$(strValue, 3, 1) = "/" _
        Or Not Contains("0123456789", Mid$(strValue, 4, 1)) _
        Or Not Contains("0123456789", Mid$(strValue, 5, 1)) _
        Or Not Mid$(strValue, 6, 1) = "/" _
        Or Not Contains("0123456789", Mid$(strValue, 7, 1)) _
        Or Not Contains("0123456789", Mid$(strValue, 8, 1)) _
        Or Not Contains("0123456789", Mid$(strValue, 9, 1)) _
        Or Not Contains("0123456789", Right$(strValue, 1)) _
        Then
        IsValidDate = False
      End If
    End If

    If IsValidDate Then
      d = CInt(Val(Left$(strValue, 2)))
      m = CInt(Val(Mid$(strValue, 4, 2)))
      y = CInt(Val(Right$(strValue, 4)))

      ' Month 13 falls to the 31-day branch here, so it is the separate month check below that
      ' rejects it.
      If m = 2 Then
        ima = IsLeapYear(y)
        If ima Then
          imd = 29
        Else
          imd = 28
        End If
      Else
        If m = 4 Or m = 6 Or m = 9 Or m = 11 Then
          imd = 30
        Else
          imd = 31
        End If
      End If

      If d < 1 Or d > imd Then
        IsValidDate = False
      End If

      If m < 1 Or m > 12 Then
        IsValidDate = False
      End If

    End If
  End Function

  ''' <summary>
  ''' A year divisible by 400 is leap; otherwise one divisible by 100 is not; otherwise one
  ''' divisible by 4 is. So 1600 is leap, 1700 is not, and 1704 is.
  ''' </summary>
  Public Function IsLeapYear(ByVal intYear As Integer) As Boolean

    If intYear Mod 400 = 0 Then
      Return True
    ElseIf intYear Mod 100 = 0 Then
      Return False
    ElseIf intYear Mod 4 = 0 Then
      Return True
    Else
      Return False
    End If

  End Function

  ''' <summary>
  ''' Returns strDefaultValue for DBNull or Nothing, else CStr of the value. Unlike NullToInt, ""
  ''' and 0 pass through as "" and "0".
  ''' </summary>
  Public Function NullToZLS(ByVal objValue As Object, Optional ByVal strDefaultValue As String = Nothing) As String

    If IsDBNull(objValue) Then
      NullToZLS = strDefaultValue
    ElseIf IsNull(objValue) Then
      NullToZLS = strDefaultValue
    Else
      NullToZLS = CStr(objValue)
    End If

  End Function

  ''' <summary>
  ''' False for DBNull, Nothing or any value equal to Nothing, such as 0 or "". Otherwise CBool
  ''' turns nonzero numbers and "True" into True.
  ''' </summary>
  Public Function NullToBoolean(ByVal objValue As Object) As Boolean

    If IsDBNull(objValue) Then
      Return False
    ElseIf IsNull(objValue) Then
      Return False
    ElseIf objValue = Nothing Then
      Return False
    Else
      Return CBool(objValue)
    End If

  End Function

  ''' <summary>
  ''' Passes every value through except DBNull, which becomes the Integer 0; Nothing comes back as
  ''' Nothing.
  ''' </summary>
  Public Function NullToDate(ByVal objValue As Object) As Object
    If Not IsDBNull(objValue) Then
      NullToDate = objValue
    Else
      NullToDate = 0
    End If
  End Function

  Public Function BooleanToInt(ByVal fValue As Boolean) As Integer
    If fValue Then
      Return 1
    Else
      Return 0
    End If
  End Function

  ''' <summary>
  ''' Only positive values are True, so -1 gives False, unlike CBool.
  ''' </summary>
  Public Function IntToBoolean(ByVal intValue As Integer) As Boolean
    Return intValue > 0
  End Function

  ''' <summary>
  ''' False maps to Nothing, not "No"; StringToBoolean reads both back as False.
  ''' </summary>
  Public Function BooleanToString(ByVal fValue As Boolean) As String
    If fValue Then
      Return "Yes"
    Else
      Return Nothing
    End If
  End Function

  Public Function BooleanToYesNo(ByVal fValue As Boolean) As String
    If fValue Then
      Return "Yes"
    Else
      Return "No"
    End If
  End Function

  Public Function BooleanToTrueFalse(ByVal fValue As Boolean) As String
    If fValue Then
      Return "true"
    Else
      Return "false"
    End If
  End Function

  ''' <summary>
  ''' Because of Option Compare Text, "yes" and "YES" also give True. Every other value, including
  ''' "No" and Nothing, gives False.
  ''' </summary>
  Public Function StringToBoolean(ByVal strValue As String) As Boolean
    Return strValue = "Yes"
  End Function

  ''' <summary>
  ''' Formats with the current culture's short date pattern and swaps "/" for "-", so a
  ''' day/month/year pattern yields dd-mm-yyyy style text. Nothing gives Nothing.
  ''' </summary>
  Public Function DateToString(ByVal varDate As Object) As String
    If Not (IsNull(varDate)) Then
      DateToString = Format$(varDate, "Short Date")
      DateToString = Replace$(DateToString, "/", "-", , , vbTextCompare)
    Else
      DateToString = Nothing
    End If
  End Function

  ''' <summary>
  ''' Round trip with BAToString through UTF-8: "é" becomes two bytes and converts back unchanged.
  ''' </summary>
  Public Function StringToBA(ByVal strValue As String) As Byte()
    Return System.Text.Encoding.UTF8.GetBytes(strValue)
  End Function

  Public Function BAToString(ByVal aValue() As Byte) As String
    Return System.Text.Encoding.UTF8.GetString(aValue)
  End Function

  ''' <summary>
  ''' Copies the whole response body into memory in 4096-byte reads until Read returns 0, then
  ''' returns the collected bytes.
  ''' </summary>
  Public Function WebResponsToBA(ByVal objResponse As HttpWebResponse) As Byte()

    Dim _
      ms As New MemoryStream,
      aBuffer(4096) As Byte,
      objStream As Stream = objResponse.GetResponseStream,
      intBytesRead As Integer,
      fFin As Boolean

    With objStream
      Do
        intBytesRead = .Read(aBuffer, 0, 4096)
        fFin = (intBytesRead <= 0)
        If Not fFin Then
          ms.Write(aBuffer, 0, intBytesRead)
        End If
      Loop While Not fFin
    End With
    Return ms.ToArray

  End Function

  ''' <summary>
  ''' Same chunked copy, from the stream's current position to its end; the caller's FileStream is
  ''' left open.
  ''' </summary>
  Public Function FileStreamToBA(ByVal objFS As FileStream) As Byte()

    Dim _
      ms As New MemoryStream,
      aBuffer(4096) As Byte,
      intBytesRead As Integer,
      fFin As Boolean

    With objFS
      Do
        intBytesRead = .Read(aBuffer, 0, 4096)
        fFin = (intBytesRead <= 0)
        If Not fFin Then
          ms.Write(aBuffer, 0, intBytesRead)
        End If
      Loop While Not fFin
    End With
    Return ms.ToArray

  End Function

  ''' <summary>
  ''' Upper-cases the first character and lower-cases the rest with the current culture: "hELLO
  ''' wORLD" gives "Hello world". An empty or Nothing input returns Nothing.
  ''' </summary>
  Public Function ProperCase(ByVal strValue As String) As String

    Dim _
      strFirst As String = Nothing,
      strRest As String = Nothing,
      strAll As String = Nothing

    If Len(strValue) >= 1 Then
      strFirst = Microsoft.VisualBasic.Left$(strValue, 1)
      strFirst = strFirst.ToUpper
      If Len(strValue) >= 2 Then
        strRest = Microsoft.VisualBasic.Right$(strValue, Len(strValue) - 1)
        strRest = strRest.ToLower
      End If
      strAll = strFirst & strRest
    End If
    Return strAll

  End Function

  Public Sub ShowHourglass(ByVal fShow As Boolean)
  End Sub

  ''' <summary>
  ''' 25 of 200 gives 12.5. A positive part of a zero total counts as 100, and zero of anything
  ''' counts as 0. A negative argument matches no branch and returns the Double default 0.
  ''' </summary>
  Public Function Percentage(ByVal dblFindPercentageFor As Double, ByVal dblTotal As Double) As Double

    If dblFindPercentageFor > 0 And dblTotal > 0 Then
      'normal calc
      Percentage = (dblFindPercentageFor / dblTotal) * 100.0#
    ElseIf dblFindPercentageFor > 0 And dblTotal = 0 Then
      'completely full
      Percentage = 100
    ElseIf dblFindPercentageFor = 0 And dblTotal > 0 Then
      'completely empty
      Percentage = 0
    ElseIf dblFindPercentageFor = 0 And dblTotal = 0 Then
      'full of nothing
      Percentage = 0
    End If

  End Function

  ''' <summary>
  ''' Ratio of natural logs, so the result is the natural log scaled by 1/Log(2.718282), a factor
  ''' very close to 1.
  ''' </summary>
  Public Function LN(ByVal dblValue As Double) As Double
    Return Math.Log(dblValue) / Math.Log(2.718282)
  End Function

#Region "Maximum & minimum"

  ''' <summary>
  ''' Seeds the result with the first value and keeps any smaller one. Comparisons are late-bound on
  ''' Object, so mixed numeric types can be passed, and at least one argument is required.
  ''' </summary>
  Public Function Minimum(ByVal ParamArray aValues() As Object) As Double

    Dim intIndex As Integer, intUBOUND As Integer

    intUBOUND = UBound(aValues)
    Minimum = aValues(0)
    For intIndex = 1 To intUBOUND
      If aValues(intIndex) < Minimum Then
        Minimum = aValues(intIndex)
      End If
    Next intIndex

  End Function

  ''' <summary>
  ''' Same scan over a typed Double array.
  ''' </summary>
  Public Function aMinimum(ByVal aValues() As Double) As Double

    Dim intIndex As Integer, intUBOUND As Integer

    intUBOUND = UBound(aValues)
    aMinimum = aValues(0)
    For intIndex = 1 To intUBOUND
      If aValues(intIndex) < aMinimum Then
        aMinimum = aValues(intIndex)
      End If
    Next intIndex

  End Function

  ''' <summary>
  ''' Zeros after the first element are skipped, but the first element always seeds the result: (4,
  ''' 0, 2) gives 2, while (0, 5, 3) gives 0.
  ''' </summary>
  Public Function MinimumExcludeZero(ByVal ParamArray aValues() As Object) As Double

    Dim intIndex As Integer, intUBOUND As Integer

    intUBOUND = UBound(aValues)
    MinimumExcludeZero = aValues(0)
    For intIndex = 1 To intUBOUND
      If aValues(intIndex) < MinimumExcludeZero And aValues(intIndex) <> 0 Then
        MinimumExcludeZero = aValues(intIndex)
      End If
    Next intIndex

  End Function

  ''' <summary>
  ''' Largest of the arguments, seeded with the first; at least one argument is required.
  ''' </summary>
  Public Function Maximum(ByVal ParamArray aValues() As Object) As Double

    Dim intIndex As Integer, intUBOUND As Integer

    intUBOUND = UBound(aValues)
    Maximum = aValues(0)
    For intIndex = 1 To intUBOUND
      If aValues(intIndex) > Maximum Then
        Maximum = aValues(intIndex)
      End If
    Next intIndex

  End Function

  ''' <summary>
  ''' Typed Double array form of Maximum.
  ''' </summary>
  Public Function aMaximum(ByVal aValues() As Double) As Double

    Dim intIndex As Integer, intUBOUND As Integer

    intUBOUND = UBound(aValues)
    aMaximum = aValues(0)
    For intIndex = 1 To intUBOUND
      If aValues(intIndex) > aMaximum Then
        aMaximum = aValues(intIndex)
      End If
    Next intIndex

  End Function

#End Region

  ''' <summary>
  ''' An empty array has UBound -1, so the loop is skipped and 0 is returned.
  ''' </summary>
  Public Function aSum(ByVal aValues() As Double) As Double

    Dim _
      sum As Double,
      intIndex As Integer,
      intUBOUND As Integer

    sum = 0
    intUBOUND = UBound(aValues)
    For intIndex = 0 To intUBOUND
      sum = sum + aValues(intIndex)
    Next intIndex
    Return sum

  End Function

  ''' <summary>
  ''' Inclusive at both ends: Between(5, 5, 10) is True.
  ''' </summary>
  Public Function Between(ByVal dblValue As Double, ByVal dblMin As Double, ByVal dblMax As Double) As Boolean

    Between = (dblValue >= dblMin) And (dblValue <= dblMax)

  End Function

  ''' <summary>
  ''' Rounds to the nearest value at intDigits places, with halves going away from zero, so it does
  ''' not always round upward: 2.5 gives 3, -2.5 gives -3, and 2.4 gives 2.
  ''' </summary>
  Public Function RoundUp(ByVal dblValue As Double, Optional ByVal intDigits As Integer = 0) As Double

    RoundUp = Math.Round(dblValue, intDigits, MidpointRounding.AwayFromZero)

  End Function

  ''' <summary>
  ''' Uses Double division, so 0 gives positive infinity rather than an exception.
  ''' </summary>
  Public Function Reciprocal(ByVal dblValue As Double) As Double

    Reciprocal = 1 / dblValue

  End Function

  ''' <summary>
  ''' Int rounds down, so finite input gives a result from 0 up to but not including 1: 3.75 gives
  ''' 0.75, and -2.25 also gives 0.75.
  ''' </summary>
  Public Function DecimalPart(ByVal dblValue As Double) As Double

    DecimalPart = dblValue - Int(dblValue)

  End Function

  ''' <summary>
  ''' Debug.Print writes to debug listeners and is compiled only into builds that define DEBUG.
  ''' </summary>
  Public Sub DebugPrint(ByVal strValue As String)
    Debug.Print(strValue)
  End Sub

  ''' <summary>
  ''' Saves the text at strURL line by line to strDestinationFileName and returns True on success.
  ''' Proxy is set to Nothing, so no proxy is used, and the request waits up to 60000 ms. Any
  ''' exception is logged and gives False, and Finally closes the writer, reader, stream and
  ''' response in that order on every path.
  ''' </summary>
  Public Function DownloadTextFile(ByVal strURL As String, ByVal strDestinationFileName As String) As Boolean
    Dim objWebRequest As WebRequest = Nothing
    Dim objWebResponse As WebResponse = Nothing
    Dim objStream As Stream = Nothing
    Dim objSR As StreamReader = Nothing
    Dim objSW As StreamWriter = Nothing
    Dim ret As Boolean = False
    Dim fMore As Boolean = True
    Try
      objWebRequest = WebRequest.Create(strURL)
      objWebRequest.Timeout = 60000
      objWebRequest.Proxy = Nothing
      objWebResponse = objWebRequest.GetResponse
      objStream = objWebResponse.GetResponseStream
      ' ret becomes True here, but the Catch resets it, so a failure partway through the copy
      ' still returns False.
      If Not IsNull(objStream) Then
        ret = True
        objSW = File.CreateText(strDestinationFileName)
        objSR = New StreamReader(objStream)
        ' ReadLine drops each line ending and WriteLine writes the system newline, so the saved
        ' file's line endings may differ from the source's and the file ends with a newline.
        Do While fMore
          Dim strLine As String = objSR.ReadLine
          If strLine IsNot Nothing Then
            objSW.WriteLine(strLine)
          Else
            fMore = False
          End If
        Loop
      End If
      logger.Info("Dat file downloaded successfully.", strDestinationFileName)
    Catch ex As Exception
      ret = False
      logger.ErrorException("Dat file download unsuccessful.", ex)
    Finally
      ' The writer is flushed and closed first, so the downloaded text reaches the file before the
      ' network objects are released.
      If Not IsNull(objSW) Then
        objSW.Flush()
        objSW.Close()
      End If
      If Not IsNull(objSR) Then
        objSR.Close()
      End If
      If Not IsNull(objStream) Then
        objStream.Close()
      End If
      If Not IsNull(objWebResponse) Then
        objWebResponse.Close()
      End If
    End Try
    Return ret
  End Function

  ''' <summary>
  ''' Builds a reference string from the digits and capital letters A to Z in strAddress1, then "-"
  ''' and the postcode with spaces removed. E.g. "7a Some Row" with "Q1 2R" gives "7SR-Q12R". If
  ''' either input is empty, the result is "".
  ''' </summary>
  Public Function CreateUPRNfromAddress(ByVal strAddress1 As String, ByVal strPostcode As String) As String

    'Premises Reference Number
    'Unique Property Reference Number

    Dim _
      intIndex As Integer,
      strChar As String = Nothing,
      intLen As Integer,
      strAddress1_New As String = Nothing,
      strPostcode_New As String = Nothing

    If strAddress1 <> Nothing And strPostcode <> Nothing Then
      intLen = Len(strAddress1)
      For intIndex = 1 To intLen
        strChar = Mid$(strAddress1, intIndex, 1)
        ' Contains is case-insensitive, but the digit set holds no letters, and IsUpper checks
        ' character codes, so lowercase letters, spaces and punctuation are dropped.
        If Contains("0123456789", strChar) = True _
        Or IsUpper(strChar) = True Then
          strAddress1_New = strAddress1_New & strChar
        End If
      Next intIndex
      strPostcode_New = Replace$(strPostcode, " ", Nothing)
      If strPostcode_New <> Nothing Then
        strPostcode_New = "-" & strPostcode_New
      End If
    End If
    Return strAddress1_New & strPostcode_New
  End Function

End Class
