' Looks up the Circumstance text for an integer addenda code by setting the shared table, field
' and criteria values, then querying through sqlFindField.
Partial Public Class SAP2009Outputs

    Inherits SAP2009Calculations

#Region "XML RdSAP Outputs: Conditional"

    Private Function GetAddenda(ByVal intCode As Integer) As String

        Dim strAddenda As String = Nothing
        strTableName = "991 RdSAP2009-ED_Addenda"
        strFieldName = "Circumstance"
        strCriteria = "Code = " & intCode


        If sqlFindField(strTableName, strFieldName, objResult, strCriteria, Nothing) Then
            strAddenda = NullToZLS(objResult, Nothing)
        End If

        ' Returns Nothing when sqlFindField reports no matching row.
        Return strAddenda

    End Function
#End Region

End Class
