' A stand-in for SQL Server, not a database. It speaks just as much TDS 7.4 as System.Data.SqlClient needs for
' AppSettings.Save(connectionString, commandString) and AppSettings.Load(connectionString, commandString):
' PRELOGIN (no encryption), LOGIN7 (any user and password), an UPDATE or INSERT sent as sp_executesql with the
' parameter @navonlineparam (its value is kept in memory), and a SELECT naming navonlineparam (answered with one
' nvarchar(max) column navonlineparam holding the kept value, or no row before any Save). Anything else gets an
' error. It runs no SQL: the command text only picks one of these answers.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class TdsServerHost

    Private ReadOnly listener As TcpListener
    Private ReadOnly clients As New List(Of TcpClient)
    ' SQL_Latin1_General_CP1_CI_AS: LCID 0x0409, flags 0xD0, sort id 52.
    Private Shared ReadOnly collation() As Byte = {&H9, &H4, &HD0, &H0, &H34}
    Private Const PacketSize As Integer = 4096

    ''' <summary>
    ''' The value the last Save passed as @navonlineparam; Nothing before any Save.
    ''' </summary>
    Public Property StoredValue As String

    Public Sub New(ByVal port As Integer)
        listener = New TcpListener(IPAddress.Loopback, port)
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub Start()
        listener.Start()
        Dim accept As New Thread(AddressOf AcceptLoop) With {.IsBackground = True}
        accept.Start()
    End Sub

    Public Sub [Stop]()
        listener.Stop()
        SyncLock clients
            For Each client As TcpClient In clients
                client.Close()
            Next
            clients.Clear()
        End SyncLock
    End Sub

    Private Sub AcceptLoop()
        Try
            Do
                Dim client As TcpClient = listener.AcceptTcpClient()
                SyncLock clients
                    clients.Add(client)
                End SyncLock
                Dim serveThread As New Thread(Sub() Serve(client)) With {.IsBackground = True}
                serveThread.Start()
            Loop
        Catch ex As SocketException
            ' The listener was stopped.
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Do
                    Dim type As Byte
                    Dim message() As Byte = ReadMessage(stream, type)
                    If message Is Nothing Then Exit Do
                    Dim answer() As Byte
                    Try
                        Select Case type
                            Case &H12 : answer = PreloginAnswer()
                            Case &H10 : answer = LoginAnswer()
                            Case &H1 : answer = Execute(BatchText(message), New Dictionary(Of String, Object))
                            Case &H3 : answer = ExecuteRpc(message)
                            Case &H6 : answer = Done(&H20, 0, 0) ' attention: acknowledge
                            Case Else : Throw New NotSupportedException("TDS packet type " & type)
                        End Select
                    Catch ex As Exception
                        answer = ErrorAnswer(ex.Message)
                    End Try
                    Send(stream, answer)
                Loop
            End Using
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        End Try
    End Sub

#Region "Packets"
    ''' <summary>
    ''' Reads packets up to the one marked end of message; Nothing when the client has gone.
    ''' </summary>
    Private Shared Function ReadMessage(ByVal stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream
        Do
            Dim header() As Byte = ReadExactly(stream, 8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim body() As Byte = ReadExactly(stream, (header(2) * 256 + header(3)) - 8)
            If body Is Nothing Then Return Nothing
            message.Write(body, 0, body.Length)
            If (header(1) And 1) = 1 Then Return message.ToArray()
        Loop
    End Function

    Private Shared Function ReadExactly(ByVal stream As Stream, ByVal count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = stream.Read(buffer, done, count - done)
            If n <= 0 Then Return Nothing
            done += n
        End While
        Return buffer
    End Function

    ''' <summary>
    ''' Sends a tabular result (packet type 4), split into packets of at most PacketSize bytes.
    ''' </summary>
    Private Shared Sub Send(ByVal stream As Stream, ByVal payload() As Byte)
        Dim offset As Integer = 0
        Dim packetId As Byte = 1
        Do
            Dim size As Integer = Math.Min(PacketSize - 8, payload.Length - offset)
            Dim last As Boolean = offset + size >= payload.Length
            Dim packet(size + 7) As Byte
            packet(0) = 4
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((size + 8) >> 8)
            packet(3) = CByte((size + 8) And &HFF)
            packet(6) = packetId
            Array.Copy(payload, offset, packet, 8, size)
            stream.Write(packet, 0, packet.Length)
            offset += size
            packetId = CByte((packetId + 1) And &HFF)
            If last Then Exit Do
        Loop
    End Sub
#End Region

#Region "Answers"
    ''' <summary>
    ''' Options VERSION, ENCRYPTION (2 = not supported), INSTOPT and MARS (off), each as token, offset, length
    ''' (big-endian), then the terminator and the values.
    ''' </summary>
    Private Shared Function PreloginAnswer() As Byte()
        Return New Byte() {
            0, 0, 21, 0, 6,
            1, 0, 27, 0, 1,
            2, 0, 28, 0, 1,
            4, 0, 29, 0, 1,
            &HFF,
            11, 0, &HC, &H38, 0, 0,
            2,
            0,
            0}
    End Function

    Private Shared Function LoginAnswer() As Byte()
        Dim ms As New MemoryStream
        Dim w As New BinaryWriter(ms)
        EnvChange(w, 1, "settings", "master")
        ' collation: type 7, the new value (5 bytes), no old value
        w.Write(CByte(&HE3)) : w.Write(CUShort(8)) : w.Write(CByte(7)) : w.Write(CByte(5)) : w.Write(collation) : w.Write(CByte(0))
        Dim program As String = "TDS stand-in"
        w.Write(CByte(&HAD))
        w.Write(CUShort(1 + 4 + 1 + program.Length * 2 + 4))
        w.Write(CByte(1))                           ' interface: T-SQL
        w.Write(New Byte() {&H74, 0, 0, 4})         ' TDS 7.4, high byte first
        BVarChar(w, program)
        w.Write(New Byte() {11, 0, &HC, &H38})      ' server version 11.0.3128
        EnvChange(w, 4, PacketSize.ToString, PacketSize.ToString)
        w.Write(Done(0, 0, 0))
        Return ms.ToArray()
    End Function

    Private Shared Sub EnvChange(ByVal w As BinaryWriter, ByVal type As Byte, ByVal newValue As String, ByVal oldValue As String)
        w.Write(CByte(&HE3))
        w.Write(CUShort(1 + 1 + newValue.Length * 2 + 1 + oldValue.Length * 2))
        w.Write(type)
        BVarChar(w, newValue)
        BVarChar(w, oldValue)
    End Sub

    Private Shared Sub BVarChar(ByVal w As BinaryWriter, ByVal text As String)
        w.Write(CByte(text.Length))
        w.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    ''' <summary>
    ''' DONE: status (0x10 count valid, 0x02 error, 0x20 attention), current command, row count.
    ''' </summary>
    Private Shared Function Done(ByVal status As UShort, ByVal command As UShort, ByVal rows As ULong) As Byte()
        Dim ms As New MemoryStream
        Dim w As New BinaryWriter(ms)
        w.Write(CByte(&HFD)) : w.Write(status) : w.Write(command) : w.Write(rows)
        Return ms.ToArray()
    End Function

    Private Shared Function ErrorAnswer(ByVal text As String) As Byte()
        Dim server As String = "TdsServer"
        Dim ms As New MemoryStream
        Dim w As New BinaryWriter(ms)
        w.Write(CByte(&HAA))
        w.Write(CUShort(4 + 1 + 1 + 2 + text.Length * 2 + 1 + server.Length * 2 + 1 + 4))
        w.Write(50000)                              ' number
        w.Write(CByte(1))                           ' state
        w.Write(CByte(16))                          ' class: a user error
        w.Write(CUShort(text.Length)) : w.Write(Encoding.Unicode.GetBytes(text))
        BVarChar(w, server)
        w.Write(CByte(0))                           ' procedure name
        w.Write(1)                                  ' line number
        w.Write(Done(2, 0, 0))
        Return ms.ToArray()
    End Function
#End Region

#Region "Requests"
    ''' <summary>
    ''' The text of a SQL batch, after the ALL_HEADERS block.
    ''' </summary>
    Private Shared Function BatchText(ByVal message() As Byte) As String
        Dim headers As Integer = BitConverter.ToInt32(message, 0)
        Return Encoding.Unicode.GetString(message, headers, message.Length - headers)
    End Function

    ''' <summary>
    ''' An RPC request: only sp_executesql (procedure id 10), whose first parameter is the statement.
    ''' </summary>
    Private Function ExecuteRpc(ByVal message() As Byte) As Byte()
        Dim r As New BinaryReader(New MemoryStream(message))
        r.ReadBytes(r.ReadInt32() - 4)              ' ALL_HEADERS
        Dim nameLength As UShort = r.ReadUInt16()
        Dim procedure As String
        If nameLength = &HFFFF Then
            procedure = If(r.ReadUInt16() = 10, "sp_executesql", "procedure id")
        Else
            procedure = Encoding.Unicode.GetString(r.ReadBytes(nameLength * 2))
        End If
        If procedure.ToLower <> "sp_executesql" Then Throw New NotSupportedException("Only sp_executesql is understood, not " & procedure)
        r.ReadUInt16()                              ' option flags
        Dim statement As String = Nothing
        Dim parameters As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim index As Integer = 0
        While r.BaseStream.Position < r.BaseStream.Length
            Dim name As String = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
            r.ReadByte()                            ' status flags
            Dim value As Object = ReadValue(r)
            If index = 0 Then statement = CStr(value) Else parameters(name) = value
            index += 1
        End While
        Return Execute(statement, parameters)
    End Function

    ''' <summary>
    ''' TYPE_INFO and value of one RPC parameter, for the types sp_executesql gets from SqlClient here.
    ''' </summary>
    Private Shared Function ReadValue(ByVal r As BinaryReader) As Object
        Dim type As Byte = r.ReadByte()
        Select Case type
            Case &HE7, &HEF, &HA7, &HAF             ' nvarchar, nchar, varchar, char
                Dim maxLength As UShort = r.ReadUInt16()
                r.ReadBytes(5)                      ' collation
                Dim bytes() As Byte
                If maxLength = &HFFFF Then
                    bytes = ReadPlp(r)
                Else
                    Dim length As UShort = r.ReadUInt16()
                    bytes = If(length = &HFFFF, Nothing, r.ReadBytes(length))
                End If
                Return Decode(bytes, type = &HE7 Or type = &HEF)
            Case &H63, &H23                         ' ntext, text
                r.ReadInt32()
                r.ReadBytes(5)
                Dim length As Integer = r.ReadInt32()
                Return Decode(If(length = -1, Nothing, r.ReadBytes(length)), type = &H63)
            Case &HF1                               ' xml
                If r.ReadByte() = 1 Then Throw New NotSupportedException("xml with a schema collection")
                Return Decode(ReadPlp(r), True)
            Case &H26, &H68                         ' intn, bitn
                r.ReadByte()
                Return r.ReadBytes(r.ReadByte())
            Case Else
                Throw New NotSupportedException("Parameter type 0x" & type.ToString("X2") & " is not understood")
        End Select
    End Function

    ''' <summary>
    ''' A partially length-prefixed value: total length (all ones for NULL), then chunks up to a zero length.
    ''' </summary>
    Private Shared Function ReadPlp(ByVal r As BinaryReader) As Byte()
        If r.ReadUInt64() = ULong.MaxValue Then Return Nothing
        Dim value As New MemoryStream
        Do
            Dim chunk As Integer = r.ReadInt32()
            If chunk = 0 Then Return value.ToArray()
            value.Write(r.ReadBytes(chunk), 0, chunk)
        Loop
    End Function

    Private Shared Function Decode(ByVal bytes() As Byte, ByVal unicode As Boolean) As String
        If bytes Is Nothing Then Return Nothing
        Return If(unicode, Encoding.Unicode, Encoding.UTF8).GetString(bytes).TrimStart(ChrW(&HFEFF))
    End Function

    ''' <summary>
    ''' Picks the answer by the statement's first word: UPDATE or INSERT with @navonlineparam keeps the value;
    ''' SELECT naming navonlineparam returns it.
    ''' </summary>
    Private Function Execute(ByVal statement As String, ByVal parameters As Dictionary(Of String, Object)) As Byte()
        Dim text As String = If(statement, "").Trim()
        Dim verb As String = text.Split({" "c, vbTab, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault()
        Console.WriteLine("TDS stand-in: " & text)
        Select Case If(verb, "").ToUpper
            Case "UPDATE", "INSERT"
                If parameters.ContainsKey("@navonlineparam") Then
                    StoredValue = CStr(parameters("@navonlineparam"))
                    Return Done(&H10, 0, 1)
                End If
            Case "SELECT"
                If text.ToLower.Contains("navonlineparam") Then Return ResultSet()
        End Select
        Throw New NotSupportedException("The TDS stand-in does not understand: " & text)
    End Function

    ''' <summary>
    ''' COLMETADATA with one nullable nvarchar(max) column navonlineparam, a ROW with the kept value (none
    ''' before any Save), DONE with the row count.
    ''' </summary>
    Private Function ResultSet() As Byte()
        Dim ms As New MemoryStream
        Dim w As New BinaryWriter(ms)
        w.Write(CByte(&H81)) : w.Write(CUShort(1))
        w.Write(0UI)                                ' user type
        w.Write(CUShort(1))                         ' flags: nullable
        w.Write(CByte(&HE7)) : w.Write(CUShort(&HFFFF)) : w.Write(collation)
        BVarChar(w, "navonlineparam")
        Dim value As String = StoredValue
        If value IsNot Nothing Then
            Dim bytes() As Byte = Encoding.Unicode.GetBytes(value)
            w.Write(CByte(&HD1))
            w.Write(CULng(bytes.Length))
            If bytes.Length > 0 Then w.Write(bytes.Length) : w.Write(bytes)
            w.Write(0)
        End If
        w.Write(Done(&H10, &HC1, If(value Is Nothing, 0UL, 1UL)))
        Return ms.ToArray()
    End Function
#End Region
End Class
