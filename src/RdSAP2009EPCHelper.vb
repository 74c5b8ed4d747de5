Option Compare Text

Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Shared pieces of the certificate and the lodgement file: the star line of an element rating
''' and the report reference number.
''' </summary>
Public Module RdSAP2009EPCHelper
    ''' <summary>
    ''' An element rating of 1 (very poor) to 5 (very good) as that many filled stars out of five;
    ''' 0, an element without a rating, gives an empty line. The same glyphs serve both languages.
    ''' </summary>
    Public Function StarRatings(ByVal intRating As Integer) As String
        If intRating < 1 Or intRating > 5 Then Return ""
        Return New String(ChrW(&H2605), intRating) & New String(ChrW(&H2606), 5 - intRating)
    End Function

    ''' <summary>
    ''' The report reference number (RRN) in the register's form of five groups of four digits.
    ''' It is worked out from the dwelling, the date and the report type alone, so the certificate
    ''' and the lodgement file of one assessment carry the same number.
    ''' </summary>
    Public Class ConstructRRN
        Public Enum ReportTypes
            EnergyPerformanceCertificate = 1
        End Enum

        Public Shared Function Generate(ByVal strUPRN As String, ByVal objDate As Object, ByVal intReportType As ReportTypes) As String
            Dim strDate As String = If(IsDate(objDate), Format(CDate(objDate), "yyyyMMdd"), CStr(objDate))
            Dim aHash() As Byte = SHA1.Create.ComputeHash(Encoding.UTF8.GetBytes(strUPRN & "|" & strDate & "|" & CInt(intReportType)))
            Dim strRRN As New StringBuilder
            For n = 0 To 19
                If n > 0 And n Mod 4 = 0 Then strRRN.Append("-")
                strRRN.Append(aHash(n) Mod 10)
            Next
            Return strRRN.ToString
        End Function
    End Class
End Module
