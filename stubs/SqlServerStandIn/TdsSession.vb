' SQL Server stand-in (see Program.vb): one client connection. Reads TDS requests (PRELOGIN,
' LOGIN7, SQL batches, RPC requests, transaction manager requests), runs them on PostgreSQL and
' writes the answers as SQL Server's token stream.
Imports System.IO
Imports System.Text
Imports Npgsql
Imports NpgsqlTypes

''' <summary>
''' Speaks SQL Server's side of TDS for one client and runs each request on PostgreSQL. Unlike SQL
''' Server, it checks no credentials and never refuses a login.
''' </summary>
Public Class TdsSession
    Implements IDisposable

    Const PacketSize As Integer = 4096
    Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    ReadOnly stream As Stream
    ReadOnly pg As NpgsqlConnection
    ReadOnly translator As TsqlTranslator
    Dim tx As NpgsqlTransaction
    Dim txNumber As Long
    Dim out As New MemoryStream()
    Dim w As BinaryWriter

    Sub New(stream As Stream, connectionString As String)
        Me.stream = stream
        pg = New NpgsqlConnection(connectionString)
        translator = New TsqlTranslator(pg)
        w = New BinaryWriter(out, Encoding.Unicode)
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        pg.Dispose()
    End Sub

    Sub Run()
        Do
            Dim status As Byte
            Dim type As Integer
            Dim body = ReadMessage(type, status)
            If body Is Nothing Then Exit Sub
            ' A pooled connection handed out again asks for a reset: whatever transaction the
            ' last user left open is rolled back, as SQL Server does.
            If (status And &H18) <> 0 AndAlso tx IsNot Nothing Then
                ' Either reset bit rolls back here. In SQL Server, the 0x10 bit asks for a reset
                ' that keeps the open transaction, and a reset also clears session state such as
                ' SET options and temporary tables; this stub leaves that state alone.
                tx.Rollback()
                tx = Nothing
            End If
            Dim r As New BinaryReader(New MemoryStream(body), Encoding.Unicode)
            Select Case type
                Case &H12 : PreLogin()
                Case &H10 : Login(body)
                Case &H1 : SkipAllHeaders(r) : Batch(Encoding.Unicode.GetString(r.ReadBytes(body.Length)))
                Case &H3 : SkipAllHeaders(r) : Rpc(r)
                Case &HE : SkipAllHeaders(r) : Transaction(r)
                Case &H6 : Done(&HFD, &H20, 0)
                Case Else : Throw New IOException("unsupported packet type " & type)
            End Select
            Send(4)
        Loop
    End Sub

#Region "Packets"
    Function ReadMessage(ByRef type As Integer, ByRef status As Byte) As Byte()
        Dim body As New MemoryStream()
        Dim first = True
        Do
            Dim header = ReadExactly(8)
            If header Is Nothing Then Return Nothing
            If first Then type = header(0) : status = header(1) : first = False
            Dim length = header(2) * 256 + header(3)
            Dim part = ReadExactly(length - 8)
            If part Is Nothing Then Return Nothing
            body.Write(part, 0, part.Length)
            If (header(1) And 1) = 1 Then Return body.ToArray()
        Loop
    End Function

    Function ReadExactly(count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim got = 0
        While got < count
            Dim n = stream.Read(buffer, got, count - got)
            If n = 0 Then Return Nothing
            got += n
        End While
        Return buffer
    End Function

    Sub Send(type As Byte)
        w.Flush()
        Dim data = out.ToArray()
        Dim offset = 0
        Dim packetId As Byte = 1
        Do
            Dim size = Math.Min(PacketSize - 8, data.Length - offset)
            Dim last = offset + size >= data.Length
            Dim header As Byte() = {type, CByte(If(last, 1, 0)), CByte((size + 8) >> 8), CByte((size + 8) And &HFF), 0, 0, packetId, 0}
            stream.Write(header, 0, 8)
            stream.Write(data, offset, size)
            offset += size
            packetId = CByte((packetId + 1) And &HFF)
            If last Then Exit Do
        Loop
        stream.Flush()
        out.SetLength(0)
    End Sub

    Shared Sub SkipAllHeaders(r As BinaryReader)
        Dim total = r.ReadInt32()
        r.ReadBytes(total - 4)
    End Sub
#End Region

#Region "Login"
    Sub PreLogin()
        ' VERSION, ENCRYPTION (2: not supported, so the whole connection stays plain), INSTOPT,
        ' THREADID, MARS, terminator.
        Dim options = {New Byte() {0}, New Byte() {1}, New Byte() {2}, New Byte() {3}, New Byte() {4}}
        Dim values = {New Byte() {15, 0, 0, 0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim offset = options.Length * 5 + 1
        For i = 0 To options.Length - 1
            w.Write(options(i)(0))
            w.Write(CByte(offset >> 8)) : w.Write(CByte(offset And &HFF))
            w.Write(CByte(0)) : w.Write(CByte(values(i).Length))
            offset += values(i).Length
        Next
        w.Write(CByte(&HFF))
        For Each v In values : w.Write(v) : Next
    End Sub

    Sub Login(body As Byte())
        Dim extension = (body(27) And &H10) <> 0
        ' The user name and password in LOGIN7 are never read, and any database name is echoed
        ' back unchecked. SQL Server verifies both and refuses the login when either fails.
        Dim dbOffset = BitConverter.ToUInt16(body, 68)
        Dim dbLength = BitConverter.ToUInt16(body, 70)
        Dim database = If(dbLength > 0, Encoding.Unicode.GetString(body, dbOffset, dbLength * 2), "master")
        If pg.State <> Data.ConnectionState.Open Then pg.Open()

        EnvChange(1, BVarChar(database), BVarChar("master"))
        EnvChange(7, BVarByte(Collation), BVarByte({}))
        ' The packet size is fixed at 4096 whatever size LOGIN7 asks for. SQL Server grants the
        ' client's requested size within its configured limits.
        EnvChange(4, BVarChar(CStr(PacketSize)), BVarChar(CStr(PacketSize)))
        Dim ack As New MemoryStream()
        Dim a As New BinaryWriter(ack, Encoding.Unicode)
        a.Write(CByte(1))
        a.Write(New Byte() {&H74, 0, 0, 4})
        a.Write(BVarChar("SqlServerStandIn"))
        a.Write(New Byte() {15, 0, 0, 0})
        w.Write(CByte(&HAD)) : w.Write(CUShort(ack.Length)) : w.Write(ack.ToArray())
        If extension Then w.Write(CByte(&HAE)) : w.Write(CByte(&HFF))
        Done(&HFD, 0, 0)
    End Sub
#End Region

#Region "Requests"
    Sub Batch(sql As String)
        Dim rows = Execute(sql, New List(Of NpgsqlParameter), &HFD)
        Done(&HFD, If(rows >= 0, &H10, If(rows = -2, 2, 0)), Math.Max(rows, 0))
    End Sub

    Sub Rpc(r As BinaryReader)
        Dim nameLength = r.ReadUInt16()
        Dim procId = -1
        Dim procName = ""
        If nameLength = &HFFFF Then procId = r.ReadUInt16() Else procName = Encoding.Unicode.GetString(r.ReadBytes(nameLength * 2))
        r.ReadUInt16()
        Dim names As New List(Of String), values As New List(Of Object)
        While r.BaseStream.Position < r.BaseStream.Length
            Dim name = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
            r.ReadByte()
            names.Add(name)
            values.Add(ReadValue(r))
        End While

        Dim sql As String, first As Integer
        Select Case procId
            Case 10 : sql = values(0) : first = 2          ' sp_executesql @stmt, @params, ...
            Case 13 : sql = values(2) : first = 3          ' sp_prepexec @handle OUT, @params, @stmt, ...
            Case -1                                        ' a stored procedure called by name
                sql = "CALL " & procName & "(" & String.Join(",", names) & ")" : first = 0
            ' Only sp_executesql, sp_prepexec and procedures called by name are understood. SQL
            ' Server's other system procedures, such as sp_prepare or sp_execute, end the session
            ' here instead of running.
            Case Else : Throw New IOException("unsupported RPC " & procId)
        End Select
        Dim parameters As New List(Of NpgsqlParameter)
        For i = first To names.Count - 1
            parameters.Add(ToParameter(names(i), values(i)))
        Next

        Dim rows = Execute(sql, parameters, &HFF)
        If rows >= 0 Then Done(&HFF, &H11, rows)
        ' The return status is always 0, and a procedure called by name sends back none of its
        ' output parameters. SQL Server returns both.
        w.Write(CByte(&H79)) : w.Write(0)
        If procId = 13 Then
            ' the prepared handle that SqlClient keeps for the command
            w.Write(CByte(&HAC)) : w.Write(CUShort(0)) : w.Write(BVarChar(names(0))) : w.Write(CByte(1))
            ' The handle is always 1 and nothing stays prepared. SQL Server gives each prepared
            ' statement its own handle and can run it again by that handle.
            w.Write(0) : w.Write(CUShort(1)) : w.Write(CByte(&H26)) : w.Write(CByte(4)) : w.Write(CByte(4)) : w.Write(1)
        End If
        Done(&HFE, If(rows = -2, 2, 0), 0)
    End Sub

    Sub Transaction(r As BinaryReader)
        ' The isolation level in a begin request is not read, so the transaction runs at
        ' PostgreSQL's default level. SQL Server applies the level the request asks for.
        Dim request = r.ReadUInt16()
        Dim descriptor = BitConverter.GetBytes(txNumber)
        Select Case request
            Case 5
                If tx Is Nothing Then tx = pg.BeginTransaction()
                txNumber += 1
                EnvChange(8, BVarByte(BitConverter.GetBytes(txNumber)), BVarByte({}))
            Case 7, 8
                If tx IsNot Nothing Then
                    If request = 7 Then tx.Commit() Else tx.Rollback()
                    tx = Nothing
                End If
                EnvChange(If(request = 7, 9, 10), BVarByte({}), BVarByte(descriptor))
        End Select
        Done(&HFD, 0, 0)
    End Sub

    ''' <summary>Runs one translated command; writes its result sets and errors. Returns the
    ''' rows affected when no result set was written, -1 after result sets, -2 after an error.</summary>
    Function Execute(sql As String, parameters As List(Of NpgsqlParameter), doneToken As Byte) As Long
        Dim savepoint = tx IsNot Nothing
        Try
            If savepoint Then tx.Save("stmt")
            Using cmd As New NpgsqlCommand(translator.Translate(sql), pg)
                cmd.Parameters.AddRange(parameters.ToArray())
                Dim anyResult = False
                Using reader = cmd.ExecuteReader()
                    Do
                        If reader.FieldCount > 0 Then
                            Done(doneToken, &H11, WriteResult(reader))
                            anyResult = True
                        End If
                    Loop While reader.NextResult()
                    reader.Close()
                    If savepoint Then tx.Release("stmt")
                    Return If(anyResult, -1, Math.Max(reader.RecordsAffected, 0))
                End Using
            End Using
        Catch ex As Exception When TypeOf ex Is NpgsqlException OrElse TypeOf ex Is InvalidOperationException
            If savepoint Then tx.Rollback("stmt")
            [Error](If(TryCast(ex, PostgresException)?.MessageText, ex.Message))
            Return -2
        End Try
    End Function
#End Region

#Region "Values in"
    Shared Function ReadValue(r As BinaryReader) As Object
        Dim type = r.ReadByte()
        Select Case type
            Case &H26, &H68, &H6D, &H6F, &H6E, &H24   ' INTN, BITN, FLTN, DATETIMN, MONEYN, GUID
                r.ReadByte()
                Dim length = r.ReadByte()
                If length = 0 Then Return DBNull.Value
                Dim b = r.ReadBytes(length)
                Select Case type
                    Case &H26
                        Select Case length
                            Case 1 : Return CInt(b(0))
                            Case 2 : Return CInt(BitConverter.ToInt16(b, 0))
                            Case 4 : Return BitConverter.ToInt32(b, 0)
                            Case Else : Return BitConverter.ToInt64(b, 0)
                        End Select
                    Case &H68 : Return b(0) <> 0
                    Case &H6D : Return If(length = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                    Case &H6F
                        If length = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                        Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) * 10 / 3.0))
                    Case &H24 : Return New Guid(b)
                    Case Else
                        Dim money = If(length = 4, CLng(BitConverter.ToInt32(b, 0)), (CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4))
                        Return money / 10000D
                End Select
            Case &H6A, &H6C                        ' DECIMALN, NUMERICN
                r.ReadByte() : r.ReadByte()
                Dim scale = r.ReadByte()
                Dim length = r.ReadByte()
                If length = 0 Then Return DBNull.Value
                Dim sign = r.ReadByte()
                Dim magnitude As New Numerics.BigInteger(r.ReadBytes(length - 1).Concat({CByte(0)}).ToArray())
                Dim value = CDec(magnitude) / CDec(Math.Pow(10, scale))
                Return If(sign = 1, value, -value)
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD ' (N)VARCHAR, (N)CHAR, VARBINARY, BINARY
                Dim maxLength = r.ReadUInt16()
                Dim text = type <> &HA5 AndAlso type <> &HAD
                If text Then r.ReadBytes(5)
                Dim b As Byte()
                If maxLength = &HFFFF Then
                    b = ReadPlp(r)
                Else
                    Dim length = r.ReadUInt16()
                    b = If(length = &HFFFF, Nothing, r.ReadBytes(length))
                End If
                If b Is Nothing Then Return DBNull.Value
                If Not text Then Return b
                Return If(type = &HE7 OrElse type = &HEF, Encoding.Unicode.GetString(b), Encoding.Latin1.GetString(b))
            Case &H63, &H23, &H22                  ' NTEXT, TEXT, IMAGE
                r.ReadInt32()
                If type <> &H22 Then r.ReadBytes(5)
                Dim length = r.ReadInt32()
                If length = -1 Then Return DBNull.Value
                Dim b = r.ReadBytes(length)
                Return If(type = &H63, Encoding.Unicode.GetString(b), If(type = &H23, Encoding.Latin1.GetString(b), CObj(b)))
            Case Else
                ' Types such as date, time or datetime2 are not accepted as parameters and end the
                ' session. SQL Server accepts them.
                Throw New IOException("unsupported parameter type " & type)
        End Select
    End Function

    Shared Function ReadPlp(r As BinaryReader) As Byte()
        Dim total = r.ReadUInt64()
        If total = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim data As New MemoryStream()
        Do
            Dim chunk = r.ReadUInt32()
            If chunk = 0 Then Return data.ToArray()
            data.Write(r.ReadBytes(CInt(chunk)), 0, CInt(chunk))
        Loop
    End Function

    ''' <summary>Every value but binary goes to PostgreSQL as text of unknown type, so that
    ''' PostgreSQL converts it to the column's type the way SQL Server converts implicitly.</summary>
    Shared Function ToParameter(name As String, value As Object) As NpgsqlParameter
        Dim p As New NpgsqlParameter With {.ParameterName = name.TrimStart("@"c)}
        If TypeOf value Is Byte() Then
            p.NpgsqlDbType = NpgsqlDbType.Bytea
            p.Value = value
        Else
            p.NpgsqlDbType = NpgsqlDbType.Unknown
            If value Is DBNull.Value Then
                p.Value = DBNull.Value
            ElseIf TypeOf value Is DateTime Then
                p.Value = CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
            Else
                p.Value = Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
            End If
        End If
        Return p
    End Function
#End Region

#Region "Values out"
    Function WriteResult(reader As NpgsqlDataReader) As Long
        Dim count = 0L
        Dim types(reader.FieldCount - 1) As Type
        w.Write(CByte(&H81)) : w.Write(CUShort(reader.FieldCount))
        For i = 0 To reader.FieldCount - 1
            types(i) = reader.GetFieldType(i)
            w.Write(0) : w.Write(CUShort(1))
            Select Case types(i)
                Case GetType(Integer), GetType(Short) : w.Write(New Byte() {&H26, 4})
                Case GetType(Long) : w.Write(New Byte() {&H26, 8})
                Case GetType(Boolean) : w.Write(New Byte() {&H68, 1})
                Case GetType(DateTime) : w.Write(New Byte() {&H6F, 8})
                Case GetType(Double), GetType(Single) : w.Write(New Byte() {&H6D, 8})
                Case GetType(Byte()) : w.Write(CByte(&HA5)) : w.Write(CUShort(&HFFFF))
                ' Every column type not matched above, numeric included, reaches the client as
                ' nvarchar(max) text. SQL Server sends each column in its own type.
                Case Else : w.Write(CByte(&HE7)) : w.Write(CUShort(&HFFFF)) : w.Write(Collation)
            End Select
            w.Write(BVarChar(reader.GetName(i)))
        Next
        While reader.Read()
            count += 1
            w.Write(CByte(&HD1))
            For i = 0 To reader.FieldCount - 1
                Dim value = reader.GetValue(i)
                Select Case types(i)
                    Case GetType(Integer), GetType(Short)
                        If IsDBNull(value) Then w.Write(CByte(0)) Else w.Write(CByte(4)) : w.Write(CInt(value))
                    Case GetType(Long)
                        If IsDBNull(value) Then w.Write(CByte(0)) Else w.Write(CByte(8)) : w.Write(CLng(value))
                    Case GetType(Boolean)
                        If IsDBNull(value) Then w.Write(CByte(0)) Else w.Write(CByte(1)) : w.Write(CByte(If(CBool(value), 1, 0)))
                    Case GetType(DateTime)
                        If IsDBNull(value) Then
                            w.Write(CByte(0))
                        Else
                            Dim d = CDate(value)
                            w.Write(CByte(8)) : w.Write(CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays))
                            w.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 3 / 10)))
                        End If
                    Case GetType(Double), GetType(Single)
                        If IsDBNull(value) Then w.Write(CByte(0)) Else w.Write(CByte(8)) : w.Write(CDbl(value))
                    Case GetType(Byte())
                        WritePlp(If(IsDBNull(value), Nothing, CType(value, Byte())))
                    Case Else
                        WritePlp(If(IsDBNull(value), Nothing, Encoding.Unicode.GetBytes(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))))
                End Select
            Next
        End While
        Return count
    End Function

    Sub WritePlp(data As Byte())
        If data Is Nothing Then w.Write(&HFFFFFFFFFFFFFFFFUL) : Return
        w.Write(CULng(data.Length))
        If data.Length > 0 Then w.Write(data.Length) : w.Write(data)
        w.Write(0)
    End Sub

    Sub Done(token As Byte, status As Integer, rows As Long)
        w.Write(token) : w.Write(CUShort(status)) : w.Write(CUShort(0)) : w.Write(rows)
    End Sub

    Sub [Error](message As String)
        Dim m As New MemoryStream()
        Dim e As New BinaryWriter(m, Encoding.Unicode)
        e.Write(50000) : e.Write(CByte(1)) : e.Write(CByte(16))
        e.Write(CUShort(message.Length)) : e.Write(Encoding.Unicode.GetBytes(message))
        e.Write(BVarChar("SqlServerStandIn")) : e.Write(CByte(0)) : e.Write(1)
        w.Write(CByte(&HAA)) : w.Write(CUShort(m.Length)) : w.Write(m.ToArray())
    End Sub

    Sub EnvChange(type As Byte, newValue As Byte(), oldValue As Byte())
        w.Write(CByte(&HE3)) : w.Write(CUShort(1 + newValue.Length + oldValue.Length))
        w.Write(type) : w.Write(newValue) : w.Write(oldValue)
    End Sub

    Shared Function BVarChar(s As String) As Byte()
        Return New Byte() {CByte(s.Length)}.Concat(Encoding.Unicode.GetBytes(s)).ToArray()
    End Function

    Shared Function BVarByte(b As Byte()) As Byte()
        Return New Byte() {CByte(b.Length)}.Concat(b).ToArray()
    End Function
#End Region

End Class
