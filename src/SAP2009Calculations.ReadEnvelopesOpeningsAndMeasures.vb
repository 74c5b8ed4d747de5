' Loads one property's SAP 2009 building data from SQL Server into a SAP2009Data structure, and
' maps a row of improvement-measure results. The envelope and opening readers each open their own
' connection. Each counts the rows it expects and sizes its array from that count, then copies
' each row of a query into that array. The reader and the connection are closed in Finally blocks.
' Openings are linked to envelopes through EnvelopeCode and are selected through the property's
' envelope rows, so the two readers do not depend on which one runs first. The improvement-measure
' method runs no query and only copies the caller's current row.
Imports System.Data.SqlClient

Partial Public Class SAP2009Calculations
    Inherits SAP2009sqlInterface

#Region "Read SAP2009 Data from SQL database"

    ''' <summary>
    ''' Replaces Energy.Envelopes with the property's envelope surfaces, sorted by the ReportOrder
    ''' of their envelope type. The array is first sized from a plain count and then cut back to the
    ''' rows actually read. Energy is ByRef, so the new array is stored in the caller's structure.
    ''' </summary>
    Public Sub ReadEnergyData_Envelopes(ByVal lngPropertyCode As Long, ByRef Energy As SAP2009Data)
        'this is for S S & H from SAP appendix S-see fiche_building.pas for details
        'first read the envelope elements, the surfaces which provide the thermal envelope
        'for input and output see fiche_building.pas
        Dim objSql As New SAP2009sqlInterface()
        Dim dr_Envelopes As SqlDataReader = Nothing
        Dim GotDR_Envelopes As Boolean
        Dim strQuery As String = Nothing
        Dim strFrom As String
        Dim strWhere As String
        Dim sqlId, sqlIdMax As Long

        objSql.sqlOpenConnection()

        'first look for record count in table to dimension array
        strFrom = "991 RdSAP2009-P_Data-Envelopes"
        strWhere = "PropertyCode = " & CStr(lngPropertyCode)
        ' sqlCount is given the table name and the WHERE text separately, so the count covers
        ' every envelope of the property and skips the join used by the query below.
        sqlIdMax = objSql.sqlCount(strFrom, strWhere)
        sqlId = 0
        ' The count takes every envelope of the property, the query below only those of a known
        ' type, so the array is cut to the rows read after the loop. A count of zero gives ReDim
        ' (-1), which is an empty array, and the loop then never runs.
        ReDim Energy.Envelopes(sqlIdMax - 1)
        'set up SQL query
        strQuery = strQuery & "SELECT "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Envelopes].EnvelopeCode, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Envelopes].EnvelopeTypeCode, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Envelopes].Name, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Envelopes].Storey, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Envelopes].UValue, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Envelopes].KValue, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Envelopes].Perimeter, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Envelopes].Area, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Envelopes].Height "
        strQuery = strQuery & "FROM [991 RdSAP2009-P_Data-Envelopes] INNER JOIN "
        ' The inner join drops any envelope whose EnvelopeTypeCode has no row in SAP_EnvelopeType,
        ' so the query can return fewer rows than were counted. The join also supplies
        ' ReportOrder, which sets the order of the array.
        strQuery = strQuery & "SAP_EnvelopeType ON [991 RdSAP2009-P_Data-Envelopes].EnvelopeTypeCode = SAP_EnvelopeType.EnvelopeTypeCode "
        strQuery = strQuery & "WHERE ([991 RdSAP2009-P_Data-Envelopes].PropertyCode = " & CStr(lngPropertyCode) & ") "
        strQuery = strQuery & "ORDER BY [SAP_EnvelopeType].ReportOrder"

        'execute query
        Try
        ' The loop reads fields before its first call to Read, so it depends on sqlOpenDR2 leaving
        ' the reader on the first row whenever it returns True.
        If objSql.sqlOpenDR2(dr_Envelopes, strQuery, 1) Then
            Try
            GotDR_Envelopes = True
            'read extra Level Record Data
            While GotDR_Envelopes
                ' A NULL column comes back as DBNull.Value, and each value is converted to the
                ' declared type of its field when assigned. Every selected column therefore needs
                ' a usable value.
                Energy.Envelopes(sqlId).EnvelopeCode = dr_Envelopes("EnvelopeCode")
                Energy.Envelopes(sqlId).EnvelopeTypeCode = dr_Envelopes("EnvelopeTypeCode")
                Energy.Envelopes(sqlId).Name = dr_Envelopes("Name")
                Energy.Envelopes(sqlId).Storey = dr_Envelopes("Storey")
                'energy data
                Energy.Envelopes(sqlId).UValue = dr_Envelopes("UValue")
                Energy.Envelopes(sqlId).KValue = dr_Envelopes("KValue")
                Energy.Envelopes(sqlId).Perimeter = dr_Envelopes("Perimeter")
                Energy.Envelopes(sqlId).Area = dr_Envelopes("Area")
                Energy.Envelopes(sqlId).Height = dr_Envelopes("Height")

                ' sqlId is both the count of rows stored and the next free index. For example, if
                ' 5 envelopes are counted and 4 have a known type, sqlId ends at 4, and ReDim
                ' Preserve (3) keeps those 4 elements.
                sqlId += 1
                GotDR_Envelopes = dr_Envelopes.Read
            End While
            ' The reader is closed only when it was opened.
            Finally
                objSql.sqlCloseDR(dr_Envelopes)
            End Try
        End If
        ' This line runs even when the reader did not open. In that case sqlId is still 0 and the
        ' array becomes empty, so no count-sized array of blank elements is left behind.
        ReDim Preserve Energy.Envelopes(sqlId - 1)
        Finally
        ' The connection is closed on every path out of the Try, including an exception thrown
        ' while rows are copied.
        objSql.sqlCloseConnection()
        End Try

    End Sub
    ''' <summary>
    ''' Replaces Energy.Openings with the openings of all the property's envelopes, sorted by
    ''' OpeningCode. Each element keeps its EnvelopeCode, so it can be matched to an entry in
    ''' Energy.Envelopes.
    ''' </summary>
    Public Sub ReadEnergyData_Openings(ByVal lngPropertyCode As Long, ByRef Energy As SAP2009Data)
        'this is for S S & H from SAP appendix S-see fiche_building.pas for details
        'this adds in the openings data
        'these are all associated wwith an envelope surface element
        'for input and output see fiche_building.pas
        Dim objSql As New SAP2009sqlInterface()
        Dim dr_Openings As SqlDataReader = Nothing
        Dim GotDR_Openings As Boolean
        Dim strQuery As String
        Dim strSQL As String
        Dim strWhere As String
        Dim strOrderBy As String
        Dim sqlId, sqlIdMax As Long

        Dim strJoin As String

        objSql.sqlOpenConnection()

        'get all openings of this property in its envelopes
        strQuery = "SELECT "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].EnvelopeCode, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].OpeningCode, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].OpeningTypeCode, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].Name, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].OrientationCode, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].ConstructionCode, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].SourceCode, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].UValue, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].GValue, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].FrameFactorKnown, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].FrameFactor, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].Width, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].Height, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].Area, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].Description, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].OverhangWidthCode, "
        strQuery = strQuery & "[991 RdSAP2009-P_Data-Openings].OverhangRatio"

        ' The openings table is reached through the envelopes table because the filter is on the
        ' PropertyCode of the envelope that holds each opening.
        strJoin = "FROM [991 RdSAP2009-P_Data-Envelopes] INNER JOIN "
        strJoin = strJoin & "[991 RdSAP2009-P_Data-Openings] ON [991 RdSAP2009-P_Data-Envelopes].EnvelopeCode = [991 RdSAP2009-P_Data-Openings].EnvelopeCode"

        strWhere = "WHERE ([991 RdSAP2009-P_Data-Envelopes].PropertyCode = " & CStr(lngPropertyCode) & ")"

        strOrderBy = "ORDER BY [991 RdSAP2009-P_Data-Openings].OpeningCode"

        'first look for record count in table to dimension array
        strSQL = strJoin & " " & strWhere
        ' sqlCount2 takes the whole FROM and WHERE text, so it counts the same joined and filtered
        ' rows that the query reads. That is why this method has no ReDim Preserve after its loop.
        sqlIdMax = objSql.sqlCount2(strSQL)
        sqlId = 0
        ' A count of zero gives ReDim (-1), which is an empty array, and the loop never starts.
        ReDim Energy.Openings(sqlIdMax - 1)

        'execute query
        strSQL = strQuery & " " & strJoin & " " & strWhere & " " & strOrderBy

        Try
        ' As with the envelopes, the loop depends on the reader already standing on the first row
        ' when sqlOpenDR2 returns True.
        If objSql.sqlOpenDR2(dr_Openings, strSQL, 1) Then
            Try
            GotDR_Openings = True
            'read extra Level Record Data
            While GotDR_Openings
                Energy.Openings(sqlId).EnvelopeCode = dr_Openings("EnvelopeCode")
                Energy.Openings(sqlId).OpeningCode = dr_Openings("OpeningCode")
                Energy.Openings(sqlId).OpeningTypeCode = dr_Openings("OpeningTypeCode")
                Energy.Openings(sqlId).Name = dr_Openings("Name")
                Energy.Openings(sqlId).OrientationCode = dr_Openings("OrientationCode")
                Energy.Openings(sqlId).ConstructionCode = dr_Openings("ConstructionCode")
                Energy.Openings(sqlId).SourceCode = dr_Openings("SourceCode")
                'data
                Energy.Openings(sqlId).UValue = dr_Openings("UValue")
                Energy.Openings(sqlId).GValue = dr_Openings("GValue")
                Energy.Openings(sqlId).FrameFactorKnown = dr_Openings("FrameFactorKnown")
                Energy.Openings(sqlId).FrameFactor = dr_Openings("FrameFactor")
                Energy.Openings(sqlId).Width = dr_Openings("Width")
                Energy.Openings(sqlId).Height = dr_Openings("Height")
                Energy.Openings(sqlId).Area = dr_Openings("Area")
                Energy.Openings(sqlId).Description = dr_Openings("Description")
                Energy.Openings(sqlId).OverhangWidthCode = dr_Openings("OverhangWidthCode")
                Energy.Openings(sqlId).OverhangRatio = dr_Openings("OverhangRatio")

                sqlId += 1
                ' Read returns False after the last row, which ends the loop with sqlId equal to
                ' the number of rows stored.
                GotDR_Openings = dr_Openings.Read
            End While
            Finally
                objSql.sqlCloseDR(dr_Openings)
            End Try
        End If
        Finally
        objSql.sqlCloseConnection()
        End Try

    End Sub

    ''' <summary>
    ''' Copies the current row of a reader that the caller has already opened and positioned. The
    ''' method never calls Read or closes the reader, so those stay with the caller. Every column
    ''' name below must exist in the caller's query. IM is ByRef, so the values reach the caller's
    ''' variable even if SAP2009Improvements is a value type.
    ''' </summary>
    Public Sub ReadEnergyImprovementMeasures(ByRef drImprovementMeasures As SqlDataReader, ByRef IM As SAP2009Improvements)
        'Read improvement measures data
        IM.E_RecNumber = drImprovementMeasures("E_RecNumber")
        IM.E_SAPvalue = drImprovementMeasures("E_SAPvalue")
        IM.E_EIvalue = drImprovementMeasures("E_EIvalue")
        IM.E_SAPrating = drImprovementMeasures("E_SAPrating")
        IM.E_EIrating = drImprovementMeasures("E_EIrating")
        IM.E_SAPband = drImprovementMeasures("E_SAPband")
        IM.E_EIband = drImprovementMeasures("E_EIband")
        IM.E_IndicativeCost = drImprovementMeasures("E_IndicativeCost")
        IM.E_CostSaving = drImprovementMeasures("E_CostSaving")
        IM.E_SAPchange = drImprovementMeasures("E_SAPchange")
        IM.E_EIchange = drImprovementMeasures("E_EIchange")
        IM.E_Status = drImprovementMeasures("E_Status")
        IM.N_RecNumber = drImprovementMeasures("N_RecNumber")
        IM.N_SAPvalue = drImprovementMeasures("N_SAPvalue")
        IM.N_EIvalue = drImprovementMeasures("N_EIvalue")
        IM.N_SAPrating = drImprovementMeasures("N_SAPrating")
        IM.N_EIrating = drImprovementMeasures("N_EIrating")
        IM.N_SAPband = drImprovementMeasures("N_SAPband")
        IM.N_EIband = drImprovementMeasures("N_EIband")
        IM.N_IndicativeCost = drImprovementMeasures("N_IndicativeCost")
        IM.N_CostSaving = drImprovementMeasures("N_CostSaving")
        IM.N_SAPchange = drImprovementMeasures("N_SAPchange")
        IM.N_EIchange = drImprovementMeasures("N_EIchange")
        IM.N_Status = drImprovementMeasures("N_Status")
        IM.U_RecNumber = drImprovementMeasures("U_RecNumber")
        IM.U_SAPvalue = drImprovementMeasures("U_SAPvalue")
        IM.U_EIvalue = drImprovementMeasures("U_EIvalue")
        IM.U_SAPrating = drImprovementMeasures("U_SAPrating")
        IM.U_EIrating = drImprovementMeasures("U_EIrating")
        IM.U_SAPband = drImprovementMeasures("U_SAPband")
        IM.U_EIband = drImprovementMeasures("U_EIband")
        IM.U_IndicativeCost = drImprovementMeasures("U_IndicativeCost")
        IM.U_CostSaving = drImprovementMeasures("U_CostSaving")
        IM.U_SAPchange = drImprovementMeasures("U_SAPchange")
        IM.U_EIchange = drImprovementMeasures("U_EIchange")
        IM.U_Status = drImprovementMeasures("U_Status")
        IM.V_RecNumber = drImprovementMeasures("V_RecNumber")
        IM.V_SAPvalue = drImprovementMeasures("V_SAPvalue")
        IM.V_EIvalue = drImprovementMeasures("V_EIvalue")
        IM.V_SAPrating = drImprovementMeasures("V_SAPrating")
        IM.V_EIrating = drImprovementMeasures("V_EIrating")
        IM.V_SAPband = drImprovementMeasures("V_SAPband")
        IM.V_EIband = drImprovementMeasures("V_EIband")
        IM.V_IndicativeCost = drImprovementMeasures("V_IndicativeCost")
        IM.V_CostSaving = drImprovementMeasures("V_CostSaving")
        IM.V_SAPchange = drImprovementMeasures("V_SAPchange")
        IM.V_EIchange = drImprovementMeasures("V_EIchange")
        IM.V_Status = drImprovementMeasures("V_Status")
        'Oct 2012
        IM.Current_SAPvalue = drImprovementMeasures("Current_SAPvalue")
        IM.Current_SAPrating = drImprovementMeasures("Current_SAPrating")
        IM.Current_SAPband = drImprovementMeasures("Current_SAPband")
        IM.Current_EIvalue = drImprovementMeasures("Current_EIvalue")
        IM.Current_EIrating = drImprovementMeasures("Current_EIrating")
        IM.Current_EIband = drImprovementMeasures("Current_EIband")
        IM.Potential_SAPvalue = drImprovementMeasures("Potential_SAPvalue")
        IM.Potential_SAPrating = drImprovementMeasures("Potential_SAPrating")
        IM.Potential_SAPband = drImprovementMeasures("Potential_SAPband")
        IM.Potential_EIvalue = drImprovementMeasures("Potential_EIvalue")
        IM.Potential_EIrating = drImprovementMeasures("Potential_EIrating")
        IM.Potential_EIband = drImprovementMeasures("Potential_EIband")
        IM.Enhanced_SAPvalue = drImprovementMeasures("Enhanced_SAPvalue")
        IM.Enhanced_SAPrating = drImprovementMeasures("Enhanced_SAPrating")
        IM.Enhanced_SAPband = drImprovementMeasures("Enhanced_SAPband")
        IM.Enhanced_EIvalue = drImprovementMeasures("Enhanced_EIvalue")
        IM.Enhanced_EIrating = drImprovementMeasures("Enhanced_EIrating")
        IM.Enhanced_EIband = drImprovementMeasures("Enhanced_EIband")

    End Sub


#End Region

End Class
