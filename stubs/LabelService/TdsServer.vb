' Stand-in for the label service's SQL Server, not the real server: its TDS listener.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' A SQL Server stand-in on 127.0.0.1 speaking the part of TDS 7.4 that SqlClient uses: pre-login
''' without encryption, login, SQL batches and sp_executesql calls, answered from SqlSession.
''' </summary>
Public Class TdsServer
    Private Const PacketSize As Integer = 4096
    ' The server's collation: Latin1_General, case-insensitive.
    Private Shared ReadOnly Collation() As Byte = {&H9, &H4, &HD0, &H0, &H34}
    Private ReadOnly _listener As TcpListener

    Public Sub New(ByVal port As Integer)
        _listener = New TcpListener(IPAddress.Loopback, port)
    End Sub

    Public Sub Start()
        _listener.Start()
        Dim accept As New Thread(Sub()
                                     Do
                                         Dim client As TcpClient = _listener.AcceptTcpClient()
                                         Dim connection As New Thread(Sub() Serve(client))
                                         connection.IsBackground = True
                                         connection.Start()
                                     Loop
                                 End Sub)
        accept.IsBackground = True
        accept.Start()
    End Sub

    Private Shared Sub Serve(ByVal client As TcpClient)
        Dim session As New SqlSession
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Do
                Dim type As Integer
                Dim message() As Byte = ReadMessage(stream, type)
                If message Is Nothing Then Exit Do
                Dim reply As New MemoryStream
                Dim w As New BinaryWriter(reply, Encoding.Unicode)
                Select Case type
                    Case &H12 ' PRELOGIN: version, then encryption not supported
                        ' A client that requires encryption is refused, whereas SQL Server can
                        ' negotiate TLS during pre-login.
                        w.Write(New Byte() {&H0, &H0, &HB, &H0, &H6, &H1, &H0, &H11, &H0, &H1, &HFF, &HF, &H0, &H7, &HD0, &H0, &H0, &H2})
                    ' Any login is acknowledged without checking the user name or password,
                    ' whereas SQL Server verifies them before it answers with LOGINACK.
                    Case &H10 ' LOGIN7
                        w.Write(New Byte() {&HE3, &H8, &H0, &H7, &H5})
                        w.Write(Collation)
                        w.Write(CByte(0))
                        Dim name As String = "LabelService"
                        w.Write(CByte(&HAD))
                        w.Write(CShort(1 + 4 + 1 + name.Length * 2 + 4))
                        w.Write(New Byte() {&H1, &H74, &H0, &H0, &H4})
                        w.Write(CByte(name.Length))
                        w.Write(name.ToCharArray)
                        w.Write(New Byte() {&HF, &H0, &H7, &HD0})
                        WriteDone(w, 0, 0)
                    Case &H1, &H3 ' SQL batch, RPC
                        Dim r As New BinaryReader(New MemoryStream(message), Encoding.Unicode)
                        r.ReadBytes(r.ReadInt32() - 4) ' ALL_HEADERS
                        Dim parameters As New Dictionary(Of String, Object)
                        Dim sql As String
                        Try
                            If type = &H1 Then
                                sql = Encoding.Unicode.GetString(r.ReadBytes(message.Length))
                            Else
                                sql = ReadCall(r, parameters)
                            End If
                            WriteResults(w, session.Execute(sql, parameters))
                        Catch ex As Exception
                            WriteError(w, If(TypeOf ex Is SqlError, CType(ex, SqlError).Number, 50000), ex.Message)
                        End Try
                    ' An attention packet (type 6) that cancels a query also ends up here and gets
                    ' an error, whereas SQL Server answers it with a DONE token that carries the
                    ' attention bit. A transaction manager request (type 14), which SqlClient
                    ' sends for BeginTransaction, also gets an error here.
                    Case Else
                        WriteError(w, 50000, "Unsupported request type " & type)
                End Select
                WriteMessage(stream, reply.ToArray)
            Loop
        End Using
    End Sub

    ''' <summary>sp_executesql: the statement, its declarations, then the named values.</summary>
    Private Shared Function ReadCall(ByVal r As BinaryReader, ByVal parameters As Dictionary(Of String, Object)) As String
        If r.ReadUInt16() <> &HFFFF Then Throw New SqlError(2812, "Only sp_executesql is supported.")
        If r.ReadUInt16() <> 10 Then Throw New SqlError(2812, "Only sp_executesql is supported.")
        r.ReadUInt16() ' option flags
        Dim values As New List(Of Object)
        Do While r.BaseStream.Position < r.BaseStream.Length
            Dim name As String = New String(r.ReadChars(r.ReadByte()))
            r.ReadByte() ' status
            Dim value As Object = ReadValue(r)
            values.Add(value)
            If values.Count > 2 Then parameters(name) = value
        Loop
        Return values(0)
    End Function

    Private Shared Function ReadValue(ByVal r As BinaryReader) As Object
        Dim type As Byte = r.ReadByte()
        Select Case type
            Case &H26, &H68 ' INTN (int), BITN
                r.ReadBytes(2) ' the type's length, then the value's
                If type = &H68 Then Return r.ReadByte() <> 0
                Return r.ReadInt32()
            Case &HE7, &HA5 ' NVARCHAR, BIGVARBINARY
                Dim max As Integer = r.ReadUInt16()
                If type = &HE7 Then r.ReadBytes(5)
                Dim bytes() As Byte
                If max = &HFFFF Then
                    If r.ReadUInt64() = UInt64.MaxValue Then Return DBNull.Value
                    Dim chunks As New MemoryStream
                    Do
                        Dim chunk As Integer = r.ReadInt32()
                        If chunk = 0 Then Exit Do
                        chunks.Write(r.ReadBytes(chunk), 0, chunk)
                    Loop
                    bytes = chunks.ToArray
                Else
                    Dim length As Integer = r.ReadUInt16()
                    If length = &HFFFF Then Return DBNull.Value
                    bytes = r.ReadBytes(length)
                End If
                Return IIf(type = &HE7, Encoding.Unicode.GetString(bytes), bytes)
        End Select
        ' Parameters of other types, such as bigint, datetime or decimal, are refused here, though
        ' SQL Server accepts them.
        Throw New SqlError(50000, "Unsupported parameter type " & type)
    End Function

    Private Shared Sub WriteResults(ByVal w As BinaryWriter, ByVal results As List(Of SqlResult))
        If results.Count = 0 Then WriteDone(w, 0, 0)
        For i As Integer = 0 To results.Count - 1
            Dim more As Integer = IIf(i < results.Count - 1, &H1, 0)
            Dim table As DataTable = results(i).Table
            If table IsNot Nothing Then
                w.Write(CByte(&H81))
                w.Write(CShort(table.Columns.Count))
                For Each c As DataColumn In table.Columns
                    w.Write(0)
                    w.Write(CShort(1)) ' nullable
                    WriteType(w, c.DataType)
                    w.Write(CByte(c.ColumnName.Length))
                    w.Write(c.ColumnName.ToCharArray)
                Next
                For Each row As DataRow In table.Rows
                    w.Write(CByte(&HD1))
                    For Each c As DataColumn In table.Columns
                        WriteValue(w, c.DataType, row(c))
                    Next
                Next
            End If
            WriteDone(w, &H10 Or more, results(i).Count)
        Next
    End Sub

    Private Shared Sub WriteType(ByVal w As BinaryWriter, ByVal type As Type)
        If type Is GetType(Integer) Then
            w.Write(New Byte() {&H26, 4})
        ElseIf type Is GetType(Double) Then
            w.Write(New Byte() {&H6D, 8})
        ElseIf type Is GetType(Byte()) Then
            w.Write(New Byte() {&HA5, &HFF, &HFF})
        Else
            w.Write(CByte(&HE7))
            w.Write(CShort(8000))
            w.Write(Collation)
        End If
    End Sub

    Private Shared Sub WriteValue(ByVal w As BinaryWriter, ByVal type As Type, ByVal value As Object)
        If type Is GetType(Byte()) Then
            If IsDBNull(value) Then
                w.Write(UInt64.MaxValue)
            Else
                Dim bytes() As Byte = value
                w.Write(CULng(bytes.Length))
                If bytes.Length > 0 Then
                    w.Write(bytes.Length)
                    w.Write(bytes)
                End If
                w.Write(0)
            End If
        ElseIf type Is GetType(String) Then
            If IsDBNull(value) Then
                w.Write(CUShort(&HFFFF))
            Else
                w.Write(CUShort(CStr(value).Length * 2))
                w.Write(CStr(value).ToCharArray)
            End If
        ElseIf IsDBNull(value) Then
            w.Write(CByte(0))
        ElseIf type Is GetType(Integer) Then
            w.Write(CByte(4))
            w.Write(CInt(value))
        Else
            w.Write(CByte(8))
            w.Write(CDbl(value))
        End If
    End Sub

    Private Shared Sub WriteError(ByVal w As BinaryWriter, ByVal number As Integer, ByVal message As String)
        Dim server As String = "LabelService"
        w.Write(CByte(&HAA))
        w.Write(CShort(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4))
        w.Write(number)
        w.Write(CByte(1)) ' state
        w.Write(CByte(16)) ' class: a user error
        w.Write(CShort(message.Length))
        w.Write(message.ToCharArray)
        w.Write(CByte(server.Length))
        w.Write(server.ToCharArray)
        w.Write(CByte(0))
        w.Write(1)
        WriteDone(w, &H2, 0)
    End Sub

    Private Shared Sub WriteDone(ByVal w As BinaryWriter, ByVal status As Integer, ByVal count As Long)
        w.Write(CByte(&HFD))
        w.Write(CShort(status))
        w.Write(CShort(0))
        w.Write(count)
    End Sub

    ''' <summary>Joins the packets of one message; Nothing when the client has gone.</summary>
    Private Shared Function ReadMessage(ByVal stream As Stream, ByRef type As Integer) As Byte()
        Dim message As New MemoryStream
        Do
            Dim header() As Byte = ReadExactly(stream, 8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim body() As Byte = ReadExactly(stream, header(2) * 256 + header(3) - 8)
            If body Is Nothing Then Return Nothing
            message.Write(body, 0, body.Length)
            If (header(1) And 1) = 1 Then Return message.ToArray
        Loop
    End Function

    Private Shared Function ReadExactly(ByVal stream As Stream, ByVal count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim done As Integer = 0
        Do While done < count
            Dim read As Integer = stream.Read(buffer, done, count - done)
            If read = 0 Then Return Nothing
            done += read
        Loop
        Return buffer
    End Function

    Private Shared Sub WriteMessage(ByVal stream As Stream, ByVal message() As Byte)
        Dim offset As Integer = 0
        Dim packet As Integer = 1
        Do
            Dim length As Integer = Math.Min(PacketSize - 8, message.Length - offset)
            Dim last As Boolean = offset + length >= message.Length
            Dim total As Integer = length + 8
            stream.Write(New Byte() {&H4, IIf(last, 1, 0), total >> 8, total And &HFF, 0, 0, packet And &HFF, 0}, 0, 8)
            stream.Write(message, offset, length)
            offset += length
            packet += 1
            If last Then Exit Do
        Loop
    End Sub
End Class
