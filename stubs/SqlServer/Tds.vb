' Stands in for Microsoft SQL Server: the TDS 7.4 wire format (MS-TDS) that System.Data.SqlClient
' speaks - packets, the tokens of a reply, and the typed values of RPC parameters.

Imports System.Net.Sockets

''' <summary>One TDS message: the packets of one request joined together.</summary>
Public Class TdsMessage
    Public PacketType As Byte
    Public Status As Byte
    Public Data As Byte()
End Class

''' <summary>A result column: its name and the SQL Server type it is sent as.</summary>
Public Class TdsColumn
    Public Name As String
    ''' <summary>int, bigint, smallint, tinyint, bit, decimal, datetime, nvarchar</summary>
    Public SqlType As String
    Public Scale As Integer
    Public [Long] As Boolean
End Class

Public Module Tds
    Public Const TypeBatch As Byte = 1
    Public Const TypeRpc As Byte = 3
    Public Const TypeReply As Byte = 4
    Public Const TypeAttention As Byte = 6
    Public Const TypeTransaction As Byte = 14
    Public Const TypeLogin7 As Byte = 16
    Public Const TypePrelogin As Byte = 18
    Public ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Public Function ReadMessage(s As NetworkStream) As TdsMessage
        Dim ms As New MemoryStream
        Dim msg As New TdsMessage
        Dim first As Boolean = True
        Do
            Dim h = ReadExact(s, 8)
            If h Is Nothing Then Return Nothing
            Dim len As Integer = (CInt(h(2)) << 8) Or h(3)
            Dim body = ReadExact(s, len - 8)
            If body Is Nothing Then Return Nothing
            If first Then msg.PacketType = h(0) : msg.Status = h(1) : first = False
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Exit Do
        Loop
        msg.Data = ms.ToArray
        Return msg
    End Function

    Private Function ReadExact(s As NetworkStream, n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim got As Integer = 0
        While got < n
            Dim r = s.Read(b, got, n - got)
            If r <= 0 Then Return Nothing
            got += r
        End While
        Return b
    End Function

    ''' <summary>Sends a whole reply, cut into packets no longer than the agreed packet size.</summary>
    Public Sub SendMessage(s As NetworkStream, type As Byte, data As Byte(), packetSize As Integer)
        Dim room = packetSize - 8
        Dim pos = 0
        Dim id As Byte = 1
        Do
            Dim n = Math.Min(room, data.Length - pos)
            Dim last = (pos + n >= data.Length)
            Dim p(n + 7) As Byte
            p(0) = type : p(1) = If(last, CByte(1), CByte(0))
            p(2) = CByte((n + 8) >> 8) : p(3) = CByte((n + 8) And 255)
            ' The SPID is always 51 in this stub, where SQL Server sends the session's own id.
            p(4) = 0 : p(5) = 51 : p(6) = id : p(7) = 0
            Array.Copy(data, pos, p, 8, n)
            s.Write(p, 0, p.Length)
            pos += n : id = CByte((id + 1) Mod 256)
            If last Then Exit Do
        Loop
        s.Flush()
    End Sub
End Module

''' <summary>Reads the little-endian values of a request.</summary>
Public Class TdsReader
    Public Data As Byte()
    Public Pos As Integer

    Sub New(d As Byte(), Optional start As Integer = 0)
        Data = d : Pos = start
    End Sub

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Pos >= Data.Length
        End Get
    End Property
    Public Function U8() As Byte
        Pos += 1 : Return Data(Pos - 1)
    End Function
    Public Function U16() As Integer
        Pos += 2 : Return BitConverter.ToUInt16(Data, Pos - 2)
    End Function
    Public Function I32() As Integer
        Pos += 4 : Return BitConverter.ToInt32(Data, Pos - 4)
    End Function
    Public Function I64() As Long
        Pos += 8 : Return BitConverter.ToInt64(Data, Pos - 8)
    End Function
    Public Function Bytes(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(Data, Pos, b, 0, n) : Pos += n
        Return b
    End Function
    Public Function UniChars(n As Integer) As String
        Dim s = Encoding.Unicode.GetString(Data, Pos, n * 2)
        Pos += n * 2 : Return s
    End Function
    Public Function BVarChar() As String
        Return UniChars(U8())
    End Function

    ''' <summary>Skips ALL_HEADERS and returns the transaction descriptor found there (0 for none).</summary>
    Public Function AllHeaders() As Long
        Dim start = Pos
        Dim total = I32()
        Dim descriptor As Long = 0
        While Pos < start + total
            Dim hStart = Pos
            Dim hLen = I32()
            Dim hType = U16()
            If hType = 2 Then descriptor = I64()
            Pos = hStart + hLen
        End While
        Pos = start + total
        Return descriptor
    End Function

    ''' <summary>Reads a TYPE_INFO and the value after it, as a .NET value (DBNull for NULL): the
    ''' parameter types that the suite sends, INTN (int), BITN (bit) and NVARCHAR up to 4000.</summary>
    Public Function TypedValue() As Object
        Dim t = U8()
        Select Case t
            Case &H26, &H68
                U8()
                Select Case U8()
                    Case 0 : Return DBNull.Value
                    Case 1 : Return CLng(U8())
                    Case 4 : Return CLng(I32())
                    Case 8 : Return I64()
                End Select
            Case &HE7
                If U16() = &HFFFF Then Exit Select
                Bytes(5)
                Dim n = U16()
                If n = &HFFFF Then Return DBNull.Value
                Return Encoding.Unicode.GetString(Bytes(n))
        End Select
        Throw New TdsException(8016, "The incoming RPC request has a parameter of a type that this server does not support (0x" & Hex(t) & ").")
    End Function
End Class

''' <summary>Builds the token stream of one reply.</summary>
Public Class TdsWriter
    Public Buf As New MemoryStream

    Public Sub U8(b As Integer)
        Buf.WriteByte(CByte(b And 255))
    End Sub
    Public Sub U16(v As Integer)
        U8(v) : U8(v >> 8)
    End Sub
    Public Sub I32(v As Integer)
        Raw(BitConverter.GetBytes(v))
    End Sub
    Public Sub I64(v As Long)
        Raw(BitConverter.GetBytes(v))
    End Sub
    Public Sub Raw(b As Byte())
        Buf.Write(b, 0, b.Length)
    End Sub
    Public Sub BVarChar(s As String)
        If s Is Nothing Then s = ""
        U8(s.Length) : Raw(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub USVarChar(s As String)
        U16(s.Length) : Raw(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        Dim body As New TdsWriter
        body.U8(type) : body.BVarChar(newValue) : body.BVarChar(oldValue)
        Token(&HE3, body)
    End Sub
    Public Sub EnvChangeBytes(type As Integer, newValue As Byte(), oldValue As Byte())
        Dim body As New TdsWriter
        body.U8(type)
        body.U8(newValue.Length) : body.Raw(newValue)
        body.U8(oldValue.Length) : body.Raw(oldValue)
        Token(&HE3, body)
    End Sub
    Private Sub Token(t As Integer, body As TdsWriter)
        U8(t) : U16(CInt(body.Buf.Length)) : Raw(body.Buf.ToArray)
    End Sub

    Public Sub LoginAck()
        Dim body As New TdsWriter
        body.U8(1)
        body.Raw(New Byte() {&H74, 0, 0, 4})
        body.BVarChar("Microsoft SQL Server")
        body.Raw(New Byte() {11, 0, 7, &HD0})
        Token(&HAD, body)
    End Sub

    Public Sub Message(isError As Boolean, number As Integer, cls As Integer, text As String, server As String)
        Dim body As New TdsWriter
        body.I32(number) : body.U8(1) : body.U8(cls)
        ' Here the line number and the state are always 1 and the procedure name is empty, whereas
        ' SQL Server reports the error's real state and its line in the batch.
        body.USVarChar(text) : body.BVarChar(server) : body.BVarChar("") : body.I32(1)
        Token(If(isError, &HAA, &HAB), body)
    End Sub

    ''' <summary>DONE (0xFD), DONEPROC (0xFE) or DONEINPROC (0xFF).</summary>
    Public Sub Done(token As Integer, status As Integer, curCmd As Integer, count As Long)
        U8(token) : U16(status) : U16(curCmd) : I64(count)
    End Sub

    Public Sub ReturnStatus(v As Integer)
        U8(&H79) : I32(v)
    End Sub

    Public Sub ColMetadata(cols As IList(Of TdsColumn))
        U8(&H81) : U16(cols.Count)
        For Each c In cols
            I32(0) : U16(&H9)
            Select Case c.SqlType
                Case "int" : U8(&H26) : U8(4)
                Case "bigint" : U8(&H26) : U8(8)
                Case "smallint" : U8(&H26) : U8(2)
                Case "tinyint" : U8(&H26) : U8(1)
                Case "bit" : U8(&H68) : U8(1)
                Case "datetime" : U8(&H6F) : U8(8)
                ' Precision is always 38 in this stub, where SQL Server sends the column's
                ' declared precision.
                Case "decimal" : U8(&H6A) : U8(17) : U8(38) : U8(c.Scale)
                ' Every text column that is not MAX is described as 8000 bytes long, rather than
                ' the declared length that SQL Server sends.
                Case Else : U8(&HE7) : U16(If(c.Long, &HFFFF, 8000)) : Raw(Collation)
            End Select
            BVarChar(c.Name)
        Next
    End Sub

    Public Sub Row(cols As IList(Of TdsColumn), values As Object())
        U8(&HD1)
        For i = 0 To cols.Count - 1
            Value(cols(i), values(i))
        Next
    End Sub

    Private Sub Value(c As TdsColumn, v As Object)
        Dim isNull = v Is Nothing OrElse TypeOf v Is DBNull
        Select Case c.SqlType
            Case "int", "bigint", "smallint", "tinyint", "bit", "datetime", "decimal"
                If isNull Then U8(0) : Return
        End Select
        Select Case c.SqlType
            Case "int" : U8(4) : I32(CInt(v))
            Case "bigint" : U8(8) : I64(CLng(v))
            Case "smallint" : U8(2) : U16(CInt(v))
            Case "tinyint" : U8(1) : U8(CInt(v))
            Case "bit" : U8(1) : U8(If(CBool(v), 1, 0))
            Case "datetime"
                Dim d = CDate(v)
                Dim days = CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays)
                Dim ticks = CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                U8(8) : I32(days) : Raw(BitConverter.GetBytes(CUInt(ticks)))
            Case "decimal"
                Dim d = CDec(v)
                Dim scaled = Decimal.Round(d * CDec(Math.Pow(10, c.Scale)))
                Dim bits = Decimal.GetBits(Math.Abs(scaled))
                U8(17) : U8(If(scaled < 0, 0, 1))
                I32(bits(0)) : I32(bits(1)) : I32(bits(2)) : I32(0)
            Case Else
                Dim b = If(isNull, Nothing, Encoding.Unicode.GetBytes(CStr(v)))
                If c.Long Then
                    If b Is Nothing Then I64(-1) : Return
                    I64(b.Length)
                    If b.Length > 0 Then I32(b.Length) : Raw(b)
                    I32(0)
                Else
                    If b Is Nothing Then U16(&HFFFF) : Return
                    U16(b.Length) : Raw(b)
                End If
        End Select
    End Sub
End Class

''' <summary>An error to report to the client with SQL Server's number and severity.</summary>
Public Class TdsException
    Inherits Exception
    Public Number As Integer
    Public Severity As Integer
    Sub New(number As Integer, text As String, Optional severity As Integer = 16)
        MyBase.New(text)
        Me.Number = number : Me.Severity = severity
    End Sub
End Class
