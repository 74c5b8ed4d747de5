' Part of SqlServerStandIn, a stand-in for SQL Server (see Program.vb): one client connection, speaking
' the part of TDS 7.4 that the library's SqlClient calls need.
Option Strict On

Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class TdsSession

    ' Packet types
    Private Const PacketSqlBatch As Byte = &H1
    Private Const PacketReply As Byte = &H4
    Private Const PacketAttention As Byte = &H6
    Private Const PacketLogin7 As Byte = &H10
    Private Const PacketPrelogin As Byte = &H12
    ' Packet status bits
    Private Const StatusEndOfMessage As Byte = &H1
    Private Const StatusResetConnection As Byte = &H8
    Private Const StatusResetConnectionSkipTran As Byte = &H10
    ' DONE status bits
    Private Const DoneMore As UShort = &H1
    Private Const DoneError As UShort = &H2
    Private Const DoneCount As UShort = &H10
    Private Const DoneAttention As UShort = &H20
    ' The collation sent with nvarchar columns: LCID 0x0409, case-insensitive, sort id 52.
    Private Shared ReadOnly abCollation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Const ServerName As String = "SqlServerStandIn"

    Private Shared intLastSpid As Integer = 50
    Private ReadOnly objClient As TcpClient
    Private ReadOnly objStream As NetworkStream
    Private ReadOnly intSpid As Integer
    Private intPacketSize As Integer = 4096
    Private objCatalog As TSqlCatalog

    Public Sub New(ByVal client As TcpClient)
        objClient = client
        objClient.NoDelay = True
        objStream = client.GetStream()
        intSpid = Interlocked.Increment(intLastSpid)
    End Sub

    ''' <summary>Answers the client's messages until it closes the connection.</summary>
    Public Sub Run()
        Try
            Do
                Dim bType, bStatus As Byte
                Dim abMessage As Byte() = ReadMessage(bType, bStatus)
                If abMessage Is Nothing Then Exit Do
                Select Case bType
                    Case PacketPrelogin
                        SendPrelogin()
                    Case PacketLogin7
                        If Not Login(abMessage) Then Exit Do
                    Case PacketSqlBatch
                        If objCatalog Is Nothing Then Exit Do
                        If (bStatus And StatusResetConnection) <> 0 Then objCatalog.Reset(True)
                        If (bStatus And StatusResetConnectionSkipTran) <> 0 Then objCatalog.Reset(False)
                        Batch(abMessage)
                    Case PacketAttention
                        ' The attention message is read only after the previous batch has been
                        ' answered, so nothing is cancelled, whereas SQL Server stops the running
                        ' batch before it acknowledges.
                        Dim objReply As New BinaryWriter(New MemoryStream)
                        Done(objReply, DoneAttention, 0, 0)
                        Send(objReply)
                    Case Else
                        ' RPC requests, the form the client uses for commands with parameters and
                        ' for stored procedures, get this error, whereas SQL Server runs them.
                        Dim objReply As New BinaryWriter(New MemoryStream)
                        ErrorToken(objReply, 50000, "The SQL Server stand-in does not support TDS packet type " & bType & ".")
                        Done(objReply, DoneError, 0, 0)
                        Send(objReply)
                End Select
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As Exception
            Console.Error.WriteLine("connection " & intSpid & " dropped: " & ex.ToString())
        Finally
            objCatalog?.Dispose()
            objClient.Close()
        End Try
    End Sub

    ''' <summary>Reads the packets of one message; Nothing when the client has gone.</summary>
    Private Function ReadMessage(ByRef bType As Byte, ByRef bStatus As Byte) As Byte()
        Dim objMessage As New MemoryStream
        Dim abHeader(7) As Byte
        Dim fFirst As Boolean = True
        Do
            If Not ReadExact(abHeader) Then Return Nothing
            If fFirst Then
                bType = abHeader(0)
                bStatus = abHeader(1)
                fFirst = False
            End If
            Dim abBody((abHeader(2) * 256 + abHeader(3)) - 8 - 1) As Byte
            If Not ReadExact(abBody) Then Return Nothing
            objMessage.Write(abBody, 0, abBody.Length)
        Loop Until (abHeader(1) And StatusEndOfMessage) <> 0
        Return objMessage.ToArray()
    End Function

    Private Function ReadExact(ByVal abBuffer As Byte()) As Boolean
        Dim intRead As Integer = 0
        While intRead < abBuffer.Length
            Dim n As Integer = objStream.Read(abBuffer, intRead, abBuffer.Length - intRead)
            If n = 0 Then Return False
            intRead += n
        End While
        Return True
    End Function

    ''' <summary>Sends the tokens written so far as one reply message, cut into packets of the agreed size.</summary>
    Private Sub Send(ByVal objReply As BinaryWriter)
        Dim abPayload As Byte() = CType(objReply.BaseStream, MemoryStream).ToArray()
        Dim intOffset As Integer = 0
        Dim bPacketId As Byte = 1
        Do
            Dim intLength As Integer = Math.Min(intPacketSize - 8, abPayload.Length - intOffset)
            Dim fLast As Boolean = intOffset + intLength >= abPayload.Length
            Dim abPacket(intLength + 8 - 1) As Byte
            abPacket(0) = PacketReply
            abPacket(1) = If(fLast, StatusEndOfMessage, CByte(0))
            abPacket(2) = CByte((intLength + 8) >> 8)
            abPacket(3) = CByte((intLength + 8) And &HFF)
            abPacket(4) = CByte(intSpid >> 8)
            abPacket(5) = CByte(intSpid And &HFF)
            abPacket(6) = bPacketId
            Buffer.BlockCopy(abPayload, intOffset, abPacket, 8, intLength)
            objStream.Write(abPacket, 0, abPacket.Length)
            intOffset += intLength
            bPacketId = CByte((bPacketId + 1) And &HFF)
            If fLast Then Exit Do
        Loop
    End Sub

    ''' <summary>PRELOGIN reply: version, encryption not supported, no instance, no MARS.</summary>
    Private Sub SendPrelogin()
        Dim objReply As New BinaryWriter(New MemoryStream)
        ' Option table: token, offset (big-endian), length (big-endian); the data follows the 0xFF terminator.
        Dim aOptions As Byte()() = {
            New Byte() {&H0, 11, 0, 0, 0, 0, 0},
            New Byte() {&H1, &H2},
            New Byte() {&H2, &H0},
            New Byte() {&H4, &H0}}
        Dim intOffset As Integer = aOptions.Length * 5 + 1
        For Each abOption As Byte() In aOptions
            objReply.Write(abOption(0))
            objReply.Write(New Byte() {CByte(intOffset >> 8), CByte(intOffset And &HFF), 0, CByte(abOption.Length - 1)})
            intOffset += abOption.Length - 1
        Next
        objReply.Write(CByte(&HFF))
        For Each abOption As Byte() In aOptions
            objReply.Write(abOption, 1, abOption.Length - 1)
        Next
        Send(objReply)
    End Sub

    ''' <summary>LOGIN7: any user is accepted; the catalog named in the login is opened (or created).</summary>
    Private Function Login(ByVal abLogin As Byte()) As Boolean
        ' The user name and password are never read, so any credentials are accepted, where SQL
        ' Server checks them and fails a bad login with error 18456.
        Dim intRequestedSize As Integer = BitConverter.ToInt32(abLogin, 8)
        Dim strDatabase As String = LoginString(abLogin, 68)
        Dim objReply As New BinaryWriter(New MemoryStream)
        Try
            objCatalog = New TSqlCatalog(strDatabase)
        Catch ex As Exception
            Console.Error.WriteLine("login to catalog '" & strDatabase & "' failed: " & ex.Message)
            ErrorToken(objReply, 4060, ex.Message)
            Done(objReply, DoneError, 0, 0)
            Send(objReply)
            Return False
        End Try
        Dim intNewSize As Integer = If(intRequestedSize >= 512 AndAlso intRequestedSize <= 32767, intRequestedSize, 4096)

        EnvChange(objReply, 1, strDatabase, "master")
        objReply.Write(CByte(&HE3))
        objReply.Write(CUShort(1 + 1 + abCollation.Length + 1))
        objReply.Write(CByte(7))
        objReply.Write(CByte(abCollation.Length))
        objReply.Write(abCollation)
        objReply.Write(CByte(0))
        EnvChange(objReply, 2, "us_english", "")
        ' LOGINACK: interface T-SQL, TDS 7.4, program name and version 11.0.
        objReply.Write(CByte(&HAD))
        objReply.Write(CUShort(1 + 4 + 1 + ServerName.Length * 2 + 4))
        objReply.Write(CByte(1))
        objReply.Write(New Byte() {&H74, 0, 0, &H4})
        BVarChar(objReply, ServerName)
        objReply.Write(New Byte() {11, 0, 0, 0})
        EnvChange(objReply, 4, intNewSize.ToString(), intPacketSize.ToString())
        Done(objReply, 0, 0, 0)
        Send(objReply)
        intPacketSize = intNewSize
        Return True
    End Function

    Private Shared Function LoginString(ByVal abLogin As Byte(), ByVal intField As Integer) As String
        Dim intOffset As Integer = BitConverter.ToUInt16(abLogin, intField)
        Dim intChars As Integer = BitConverter.ToUInt16(abLogin, intField + 2)
        Return Encoding.Unicode.GetString(abLogin, intOffset, intChars * 2)
    End Function

    ''' <summary>SQL batch: skips ALL_HEADERS, runs the statements and replies with one result per statement.</summary>
    Private Sub Batch(ByVal abMessage As Byte())
        Dim intHeaders As Integer = BitConverter.ToInt32(abMessage, 0)
        Dim strBatch As String = Encoding.Unicode.GetString(abMessage, intHeaders, abMessage.Length - intHeaders)
        Dim lstResults As List(Of StatementResult) = objCatalog.RunBatch(strBatch)
        Dim objReply As New BinaryWriter(New MemoryStream)
        If lstResults.Count = 0 Then Done(objReply, 0, 0, 0)
        For intResult As Integer = 0 To lstResults.Count - 1
            Dim objResult As StatementResult = lstResults(intResult)
            Dim uStatus As UShort = If(intResult < lstResults.Count - 1, DoneMore, CUShort(0))
            If objResult.ErrorText IsNot Nothing Then
                ErrorToken(objReply, objResult.ErrorNumber, objResult.ErrorText)
                Done(objReply, uStatus Or DoneError, 0, 0)
                Continue For
            End If
            If objResult.Columns IsNot Nothing Then
                ColumnMetadata(objReply, objResult.Columns)
                For Each aRow As Object() In objResult.Rows
                    Row(objReply, objResult.Columns, aRow)
                Next
            End If
            If objResult.RowCount >= 0 AndAlso Not objCatalog.NoCount Then uStatus = uStatus Or DoneCount
            Done(objReply, uStatus, If(objResult.Columns IsNot Nothing, CUShort(&HC1), CUShort(0)), Math.Max(objResult.RowCount, 0))
        Next
        Send(objReply)
    End Sub

    Private Shared Sub ColumnMetadata(ByVal w As BinaryWriter, ByVal lstColumns As List(Of ResultColumn))
        w.Write(CByte(&H81))
        w.Write(CUShort(lstColumns.Count))
        For Each objColumn As ResultColumn In lstColumns
            w.Write(0UI)                ' user type
            ' No other flag is set, so NOT NULL and identity columns are reported as nullable,
            ' where SQL Server clears that flag for NOT NULL columns and marks identity columns.
            w.Write(CUShort(&H1))       ' flags: nullable
            Select Case objColumn.Kind
                Case ColumnKind.Int : w.Write(New Byte() {&H26, 4})       ' INTN(4)
                Case ColumnKind.BigInt : w.Write(New Byte() {&H26, 8})    ' INTN(8)
                Case ColumnKind.Float : w.Write(New Byte() {&H6D, 8})     ' FLTN(8)
                Case ColumnKind.Bit : w.Write(New Byte() {&H68, 1})       ' BITN
                ' Date and datetime2 columns are sent as datetime too, where SQL Server sends them
                ' as their own types, so the client gets datetime's range and 1/300-second
                ' precision.
                Case ColumnKind.DateTime : w.Write(New Byte() {&H6F, 8})  ' DATETIMN(8)
                Case Else                                                 ' NVARCHAR(4000) or NVARCHAR(MAX)
                    w.Write(CByte(&HE7))
                    ' Every text column is given 4000 characters, or max, whatever its declared
                    ' length, and varchar columns go out as nvarchar, where SQL Server sends the
                    ' declared type and length.
                    w.Write(If(objColumn.IsLong, UShort.MaxValue, CUShort(8000)))
                    w.Write(abCollation)
            End Select
            BVarChar(w, If(objColumn.Name.Length > 128, objColumn.Name.Substring(0, 128), objColumn.Name))
        Next
    End Sub

    Private Shared Sub Row(ByVal w As BinaryWriter, ByVal lstColumns As List(Of ResultColumn), ByVal aRow As Object())
        w.Write(CByte(&HD1))
        For intColumn As Integer = 0 To lstColumns.Count - 1
            Dim objColumn As ResultColumn = lstColumns(intColumn)
            Dim objValue As Object = aRow(intColumn)
            If TypeOf objValue Is DBNull Then
                If objColumn.Kind <> ColumnKind.NVarChar Then
                    w.Write(CByte(0))
                ElseIf objColumn.IsLong Then
                    w.Write(ULong.MaxValue)
                Else
                    w.Write(UShort.MaxValue)
                End If
                Continue For
            End If
            Select Case objColumn.Kind
                Case ColumnKind.Int
                    w.Write(CByte(4))
                    w.Write(CInt(objValue))
                Case ColumnKind.BigInt
                    w.Write(CByte(8))
                    w.Write(CLng(objValue))
                Case ColumnKind.Float
                    w.Write(CByte(8))
                    w.Write(Convert.ToDouble(objValue))
                Case ColumnKind.Bit
                    w.Write(CByte(1))
                    w.Write(If(Convert.ToDouble(objValue) <> 0, CByte(1), CByte(0)))
                Case ColumnKind.DateTime
                    Dim dtValue As DateTime
                    TSqlCatalog.ParseDate(TSqlCatalog.ValueText(objValue), dtValue)
                    w.Write(CByte(8))
                    w.Write(CInt((dtValue.Date - New DateTime(1900, 1, 1)).TotalDays))
                    w.Write(CUInt(Math.Min(Math.Round(dtValue.TimeOfDay.TotalMilliseconds * 0.3), 25919999)))
                Case Else
                    Dim abText As Byte() = Encoding.Unicode.GetBytes(TSqlCatalog.ValueText(objValue))
                    If objColumn.IsLong Then
                        ' PLP: total length, one chunk, terminator
                        w.Write(CULng(abText.Length))
                        If abText.Length > 0 Then
                            w.Write(CUInt(abText.Length))
                            w.Write(abText)
                        End If
                        w.Write(0UI)
                    Else
                        w.Write(CUShort(abText.Length))
                        w.Write(abText)
                    End If
            End Select
        Next
    End Sub

    Private Shared Sub Done(ByVal w As BinaryWriter, ByVal uStatus As UShort, ByVal uCommand As UShort, ByVal lngCount As Long)
        w.Write(CByte(&HFD))
        w.Write(uStatus)
        w.Write(uCommand)
        w.Write(lngCount)
    End Sub

    ''' <summary>ERROR token, class 16, so that the client raises SqlException.</summary>
    Private Shared Sub ErrorToken(ByVal w As BinaryWriter, ByVal intNumber As Integer, ByVal strMessage As String)
        If strMessage.Length > 4000 Then strMessage = strMessage.Substring(0, 4000)
        w.Write(CByte(&HAA))
        w.Write(CUShort(4 + 1 + 1 + 2 + strMessage.Length * 2 + 1 + ServerName.Length * 2 + 1 + 4))
        w.Write(intNumber)
        w.Write(CByte(1))
        w.Write(CByte(16))
        w.Write(CUShort(strMessage.Length))
        w.Write(Encoding.Unicode.GetBytes(strMessage))
        BVarChar(w, ServerName)
        BVarChar(w, "")
        ' The line number is always 1 and the class always 16, where SQL Server reports the line
        ' of the batch that failed and the error's own severity.
        w.Write(1)
    End Sub

    Private Shared Sub EnvChange(ByVal w As BinaryWriter, ByVal bType As Byte, ByVal strNew As String, ByVal strOld As String)
        w.Write(CByte(&HE3))
        w.Write(CUShort(1 + 1 + strNew.Length * 2 + 1 + strOld.Length * 2))
        w.Write(bType)
        BVarChar(w, strNew)
        BVarChar(w, strOld)
    End Sub

    Private Shared Sub BVarChar(ByVal w As BinaryWriter, ByVal strValue As String)
        w.Write(CByte(strValue.Length))
        w.Write(Encoding.Unicode.GetBytes(strValue))
    End Sub

End Class
