' Stand-in for SQL Server's network side: one client connection speaking TDS 7.4 the way Mono's
' System.Data.SqlClient needs it (shared/TDS-NOTES.md): prelogin without encryption, login,
' SQL batches, RPC sp_executesql, attention and transaction requests. SqlBridge runs the SQL.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Friend Class TdsSession

    Private Const DoneMore As Integer = &H1
    Private Const DoneError As Integer = &H2
    Private Const DoneCount As Integer = &H10
    Private Const DoneAttention As Integer = &H20
    Private Const CmdSelect As Integer = &HC1
    Private Const TokenDone As Byte = &HFD
    Private Const TokenDoneProc As Byte = &HFE
    Private Const TokenDoneInProc As Byte = &HFF
    ' SQL_Latin1_General_CP1_CI_AS
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Private ReadOnly m_Client As TcpClient
    Private ReadOnly m_Stream As NetworkStream
    Private m_PacketSize As Integer = 4096
    Private m_Transaction As Long

    Public Sub New(client As TcpClient)
        m_Client = client
        m_Stream = client.GetStream()
    End Sub

    ''' <summary>Answers the client's requests until it closes the connection.</summary>
    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim msg = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                Select Case type
                    Case &H12 : Send(PreloginReply())
                    Case &H10 : Send(LoginReply(msg))
                    Case &H1 : Send(Execute(Encoding.Unicode.GetString(msg, HeadersEnd(msg), msg.Length - HeadersEnd(msg)), Nothing, False))
                    Case &H3 : Send(RunRpc(msg))
                    ' The stub only acknowledges an attention. Each request is answered in full
                    ' before the next one is read, so there is never a running batch to stop,
                    ' whereas SQL Server cancels the batch it is running.
                    Case &H6 : Send(Tokens(Sub(w) Done(w, TokenDone, DoneAttention, 0, 0)))
                    Case &HE : Send(Transaction(msg))
                End Select
            Loop
        Catch ex As IOException
            ' The client went away in the middle of a request.
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
        Finally
            m_Client.Close()
        End Try
    End Sub

    ''' <summary>Reads the packets of one request up to the end-of-message bit; Nothing when the client closed.</summary>
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim body As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadExact(header) Then Return Nothing
            type = header(0)
            Dim data(header(2) * 256 + header(3) - 9) As Byte
            If Not ReadExact(data) Then Return Nothing
            body.Write(data, 0, data.Length)
            If (header(1) And 1) <> 0 Then Return body.ToArray()
        Loop
    End Function

    Private Function ReadExact(buffer As Byte()) As Boolean
        Dim count = 0
        While count < buffer.Length
            Dim n = m_Stream.Read(buffer, count, buffer.Length - count)
            If n = 0 Then Return False
            count += n
        End While
        Return True
    End Function

    ''' <summary>Sends a reply as tabular-result packets of at most the packet size.</summary>
    Private Sub Send(data As Byte())
        Dim offset = 0
        Dim id = 1
        Dim last = False
        Do
            Dim n = Math.Min(m_PacketSize - 8, data.Length - offset)
            last = offset + n = data.Length
            Dim packet(n + 7) As Byte
            packet(0) = 4
            packet(1) = If(last, 1, 0)
            packet(2) = CByte((n + 8) >> 8)
            packet(3) = CByte((n + 8) And &HFF)
            ' Bytes 4 and 5 stay zero here, while SQL Server puts the session's SPID in them.
            packet(6) = CByte(id And &HFF)
            Buffer.BlockCopy(data, offset, packet, 8, n)
            m_Stream.Write(packet, 0, packet.Length)
            offset += n
            id += 1
        Loop Until last
    End Sub

    ''' <summary>VERSION (at offset 11, 6 bytes) and ENCRYPTION (at 17, 1 byte: 2 = not supported).</summary>
    Private Shared Function PreloginReply() As Byte()
        Return New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 15, 0, 7, &HD0, 0, 0, 2}
    End Function

    ''' <summary>Accepts any user: collation, LOGINACK, the packet size the client asked for, DONE.</summary>
    Private Function LoginReply(login As Byte()) As Byte()
        Dim oldSize = m_PacketSize
        Dim requested = BitConverter.ToInt32(login, 8)
        If requested >= 512 AndAlso requested <= 32767 Then m_PacketSize = requested
        ' At login SQL Server also sends ENVCHANGE tokens for database and language, plus INFO
        ' messages, while the stub sends only collation and packet size. Its LOGINACK always
        ' states TDS 7.4, whatever version the client asked for.
        Return Tokens(Sub(w)
                          EnvChange(w, 7, Collation, {})
                          WithLength(w, &HAD, Sub(b)
                                                  b.Write(CByte(1))
                                                  b.Write(New Byte() {&H74, 0, 0, 4})
                                                  BVarchar(b, "SqlServer stand-in")
                                                  b.Write(New Byte() {15, 0, 7, &HD0})
                                              End Sub)
                          WithLength(w, &HE3, Sub(b)
                                                  b.Write(CByte(4))
                                                  BVarchar(b, m_PacketSize.ToString())
                                                  BVarchar(b, oldSize.ToString())
                                              End Sub)
                          Done(w, TokenDone, 0, 0, 0)
                      End Sub)
    End Function

    ''' <summary>Begin (5), commit (7) and rollback (8) only get their ENVCHANGE; SQLite runs each statement on its own.</summary>
    Private Function Transaction(msg As Byte()) As Byte()
        Dim request = BitConverter.ToUInt16(msg, HeadersEnd(msg))
        If request = 5 Then m_Transaction += 1
        Dim descriptor = BitConverter.GetBytes(m_Transaction)
        Return Tokens(Sub(w)
                          Select Case request
                              Case 5 : EnvChange(w, 8, descriptor, {})
                              Case 7 : EnvChange(w, 9, {}, descriptor)
                              Case 8 : EnvChange(w, 10, {}, descriptor)
                          End Select
                          Done(w, TokenDone, 0, 0, 0)
                      End Sub)
    End Function

    ''' <summary>An RPC request: sp_executesql with the statement, its declarations and the named values.</summary>
    Private Function RunRpc(msg As Byte()) As Byte()
        Dim r As New BinaryReader(New MemoryStream(msg))
        r.BaseStream.Position = HeadersEnd(msg)
        Dim nameLength = r.ReadUInt16()
        If nameLength = &HFFFF Then r.ReadUInt16() Else r.ReadBytes(nameLength * 2)
        r.ReadUInt16() ' option flags
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While r.BaseStream.Position < msg.Length
            Dim name = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
            r.ReadByte() ' status flags
            values.Add(New KeyValuePair(Of String, Object)(name, ReadValue(r)))
        End While
        ' The stub runs every RPC as sp_executesql and skips the procedure name or id. The first
        ' parameter is the statement and the second, the declarations, is dropped, whereas SQL
        ' Server runs the procedure that was named.
        Return Execute(CStr(values(0).Value), values.Skip(2).ToList(), True)
    End Function

    ''' <summary>Reads TYPE_INFO and the value of one RPC parameter.</summary>
    Private Shared Function ReadValue(r As BinaryReader) As Object
        Dim type = r.ReadByte()
        Select Case type
            Case &H26, &H68, &H6D, &H6F ' INTN, BITN, FLTN, DATETIMN
                r.ReadByte()
                Dim length = r.ReadByte()
                Dim data = r.ReadBytes(length)
                If length = 0 Then Return DBNull.Value
                If type = &H68 Then Return data(0) <> 0
                If type = &H6D Then Return If(length = 4, BitConverter.ToSingle(data, 0), BitConverter.ToDouble(data, 0))
                If type = &H6F AndAlso length = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(data, 0)).AddMinutes(BitConverter.ToUInt16(data, 2))
                If type = &H6F Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(data, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(data, 4) / 0.3))
                Select Case length
                    Case 1 : Return CInt(data(0))
                    Case 2 : Return CInt(BitConverter.ToInt16(data, 0))
                    Case 4 : Return BitConverter.ToInt32(data, 0)
                    Case Else : Return BitConverter.ToInt64(data, 0)
                End Select
            Case &H6A, &H6C ' DECIMALN, NUMERICN: sign byte, then the magnitude little-endian
                r.ReadBytes(2)
                Dim scale = r.ReadByte()
                Dim length = r.ReadByte()
                If length = 0 Then Return DBNull.Value
                Dim negative = r.ReadByte() = 0
                Dim bits(15) As Byte
                r.Read(bits, 0, length - 1)
                Return New Decimal(BitConverter.ToInt32(bits, 0), BitConverter.ToInt32(bits, 4), BitConverter.ToInt32(bits, 8), negative, scale)
            Case &HE7, &HEF ' NVARCHAR, NCHAR; maximum length 0xFFFF means PLP
                Dim max = r.ReadUInt16()
                r.ReadBytes(5)
                If max = &HFFFF Then Return ReadPlp(r)
                Dim length = r.ReadUInt16()
                If length = &HFFFF Then Return DBNull.Value
                Return Encoding.Unicode.GetString(r.ReadBytes(length))
            Case &H63 ' NTEXT
                r.ReadInt32()
                r.ReadBytes(5)
                Dim length = r.ReadInt32()
                If length = -1 Then Return DBNull.Value
                Return Encoding.Unicode.GetString(r.ReadBytes(length))
        End Select
        ' The stub refuses other parameter types, such as VARCHAR, VARBINARY or the newer date
        ' types, which SQL Server accepts.
        Throw New NotSupportedException("RPC parameter type 0x" & type.ToString("X2"))
    End Function

    Private Shared Function ReadPlp(r As BinaryReader) As Object
        If r.ReadUInt64() = ULong.MaxValue Then Return DBNull.Value
        Dim data As New MemoryStream
        Do
            Dim chunk = r.ReadInt32()
            If chunk = 0 Then Exit Do
            data.Write(r.ReadBytes(chunk), 0, chunk)
        Loop
        Return Encoding.Unicode.GetString(data.ToArray())
    End Function

    ''' <summary>
    ''' Runs a batch and answers with a result set per SELECT and a count per INSERT, UPDATE or
    ''' DELETE, then an ERROR token if a statement failed. An RPC reply ends with DONEPROC.
    ''' </summary>
    Private Function Execute(sql As String, params As List(Of KeyValuePair(Of String, Object)), rpc As Boolean) As Byte()
        Dim errorText As String = Nothing
        Dim results = SqlBridge.Run(sql, params, errorText)
        Dim token = If(rpc, TokenDoneInProc, TokenDone)
        Return Tokens(Sub(w)
                          For Each result In results
                              If result.Names IsNot Nothing Then
                                  WriteResult(w, result)
                                  Done(w, token, DoneMore Or DoneCount, CmdSelect, result.Rows.Count)
                              ElseIf result.Count >= 0 Then
                                  Done(w, token, DoneMore Or DoneCount, 0, result.Count)
                              End If
                          Next
                          If errorText IsNot Nothing Then WriteError(w, errorText)
                          Dim status = If(errorText Is Nothing, 0, DoneError)
                          If rpc Then
                              w.Write(CByte(&H79)) ' RETURNSTATUS 0
                              w.Write(0)
                              Done(w, TokenDoneProc, status, 0, 0)
                          Else
                              Done(w, TokenDone, status, 0, 0)
                          End If
                      End Sub)
    End Function

    ''' <summary>COLMETADATA and one ROW token per row.</summary>
    Private Shared Sub WriteResult(w As BinaryWriter, result As StatementResult)
        w.Write(CByte(&H81))
        w.Write(CUShort(result.Names.Length))
        For i = 0 To result.Names.Length - 1
            w.Write(0) ' user type
            ' The stub reports every column as nullable, text columns as NVARCHAR(MAX) and binary
            ' columns as VARBINARY(MAX). SQL Server reports each column's declared type, length
            ' and nullability.
            w.Write(CUShort(1)) ' flags: nullable
            Select Case result.Kinds(i)
                Case ColKind.Int4 : w.Write(New Byte() {&H26, 4})
                Case ColKind.Int8 : w.Write(New Byte() {&H26, 8})
                Case ColKind.Bit : w.Write(New Byte() {&H68, 1})
                Case ColKind.Float : w.Write(New Byte() {&H6D, 8})
                Case ColKind.DateTime : w.Write(New Byte() {&H6F, 8})
                Case ColKind.VarBinary : w.Write(New Byte() {&HA5, &HFF, &HFF})
                Case Else
                    w.Write(New Byte() {&HE7, &HFF, &HFF})
                    w.Write(Collation)
            End Select
            BVarchar(w, Left(result.Names(i), 128))
        Next
        For Each row In result.Rows
            w.Write(CByte(&HD1))
            For i = 0 To row.Length - 1
                WriteValue(w, result.Kinds(i), row(i))
            Next
        Next
    End Sub

    Private Shared Sub WriteValue(w As BinaryWriter, kind As ColKind, value As Object)
        Dim plp = kind = ColKind.NVarChar OrElse kind = ColKind.VarBinary
        If IsDBNull(value) Then
            If plp Then w.Write(ULong.MaxValue) Else w.Write(CByte(0))
            Return
        End If
        Select Case kind
            Case ColKind.Int4
                w.Write(CByte(4))
                w.Write(CInt(value))
            Case ColKind.Int8
                w.Write(CByte(8))
                w.Write(CLng(value))
            Case ColKind.Bit
                w.Write(CByte(1))
                w.Write(CByte(If(CBool(value), 1, 0)))
            Case ColKind.Float
                w.Write(CByte(8))
                w.Write(CDbl(value))
            Case ColKind.DateTime
                ' Days since 1900-01-01 and the time of day in 1/300 seconds.
                Dim d = CDate(value)
                Dim days = (d.Date - New DateTime(1900, 1, 1)).Days
                Dim ticks = CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                If ticks >= 25920000 Then
                    days += 1
                    ticks = 0
                End If
                w.Write(CByte(8))
                w.Write(days)
                w.Write(CUInt(ticks))
            Case Else
                Dim data = If(kind = ColKind.VarBinary, DirectCast(value, Byte()), Encoding.Unicode.GetBytes(CStr(value)))
                w.Write(CULng(data.Length))
                If data.Length > 0 Then
                    w.Write(data.Length)
                    w.Write(data)
                End If
                w.Write(0)
        End Select
    End Sub

    Private Shared Sub WriteError(w As BinaryWriter, message As String)
        WithLength(w, &HAA, Sub(b)
                                b.Write(50000) ' number
                                b.Write(CByte(1)) ' state
                                b.Write(CByte(16)) ' class
                                b.Write(CUShort(message.Length))
                                b.Write(Encoding.Unicode.GetBytes(message))
                                BVarchar(b, "SqlServer")
                                BVarchar(b, "")
                                b.Write(1) ' line
                            End Sub)
    End Sub

    Private Shared Sub Done(w As BinaryWriter, token As Byte, status As Integer, curCmd As Integer, count As Long)
        w.Write(token)
        w.Write(CUShort(status))
        w.Write(CUShort(curCmd))
        w.Write(count)
    End Sub

    Private Shared Sub EnvChange(w As BinaryWriter, type As Byte, newValue As Byte(), oldValue As Byte())
        WithLength(w, &HE3, Sub(b)
                                b.Write(type)
                                b.Write(CByte(newValue.Length))
                                b.Write(newValue)
                                b.Write(CByte(oldValue.Length))
                                b.Write(oldValue)
                            End Sub)
    End Sub

    Private Shared Sub BVarchar(w As BinaryWriter, s As String)
        w.Write(CByte(s.Length))
        w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>Writes a token whose body is preceded by its length in two bytes.</summary>
    Private Shared Sub WithLength(w As BinaryWriter, token As Byte, body As Action(Of BinaryWriter))
        Dim data = Tokens(body)
        w.Write(token)
        w.Write(CUShort(data.Length))
        w.Write(data)
    End Sub

    Private Shared Function Tokens(write As Action(Of BinaryWriter)) As Byte()
        Dim stream As New MemoryStream
        write(New BinaryWriter(stream, Encoding.Unicode))
        Return stream.ToArray()
    End Function

    ''' <summary>Every request starts with ALL_HEADERS; its first four bytes give its length.</summary>
    Private Shared Function HeadersEnd(msg As Byte()) As Integer
        Return BitConverter.ToInt32(msg, 0)
    End Function

End Class
