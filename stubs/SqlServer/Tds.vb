' Stands in for SQL Server's side of the TDS 7.4 wire format (MS-TDS): reading request payloads and writing the
' response tokens SqlClient reads (LOGINACK, ENVCHANGE, COLMETADATA, ROW, DONE / DONEINPROC / DONEPROC, ERROR,
' RETURNSTATUS) in the column types SqlClient maps to Int16/32/64, Boolean, Single, Double, Decimal, DateTime,
' String, Byte() and Guid.
Imports System.IO
Imports System.Numerics
Imports System.Text

Friend Enum ColType
    Int
    Bit
    Float
    Dec
    DateTime
    DateOnly
    Text
    Binary
    Guid
End Enum

Friend Class Col
    Public Name As String
    Public Type As ColType
    Public Size As Integer
    Public Scale As Integer
    Public Max As Boolean
End Class

Friend Class TdsReader
    Public ReadOnly Data As Byte()
    Public Pos As Integer

    Public Sub New(data As Byte())
        Me.Data = data
    End Sub

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Pos >= Data.Length
        End Get
    End Property

    Public Function U8() As Integer
        Pos += 1
        Return Data(Pos - 1)
    End Function

    Public Function U16() As Integer
        Pos += 2
        Return BitConverter.ToUInt16(Data, Pos - 2)
    End Function

    Public Function I32() As Integer
        Pos += 4
        Return BitConverter.ToInt32(Data, Pos - 4)
    End Function

    Public Function I64() As Long
        Pos += 8
        Return BitConverter.ToInt64(Data, Pos - 8)
    End Function

    Public Function Bytes(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(Data, Pos, b, 0, n)
        Pos += n
        Return b
    End Function

    Public Function Chars(n As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(n * 2))
    End Function

    Public Function BVarChar() As String
        Return Chars(U8())
    End Function

    ' ALL_HEADERS (transaction descriptor ...) in front of a batch, RPC or transaction request
    Public Sub SkipAllHeaders()
        Pos += BitConverter.ToInt32(Data, Pos)
    End Sub

    ' A PLP value (max types): total length, then chunks up to a zero-length one; Nothing for NULL.
    Public Function Plp() As Byte()
        If I64() = -1 Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n As Integer = I32()
            If n = 0 Then Return ms.ToArray()
            ms.Write(Data, Pos, n)
            Pos += n
        Loop
    End Function
End Class

Friend Class TdsWriter
    ' Japanese_CI_AS
    Public Shared ReadOnly Collation As Byte() = {&H11, &H4, &HD0, 0, 0}
    Private ReadOnly ms As New MemoryStream
    Private lastDoneEnd As Long = -1

    Public Function ToArray() As Byte()
        Return ms.ToArray()
    End Function

    Public Sub U8(v As Integer)
        ms.WriteByte(CByte(v And &HFF))
    End Sub

    Public Sub U16(v As Integer)
        U8(v)
        U8(v >> 8)
    End Sub

    Public Sub I32(v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub Bytes(b As Byte())
        ms.Write(b, 0, b.Length)
    End Sub

    Public Sub BVarChar(s As String)
        U8(s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        U8(&HE3)
        U16(3 + newValue.Length * 2 + oldValue.Length * 2)
        U8(type)
        BVarChar(newValue)
        BVarChar(oldValue)
    End Sub

    Public Sub EnvChangeBytes(type As Integer, newValue As Byte(), oldValue As Byte())
        U8(&HE3)
        U16(3 + newValue.Length + oldValue.Length)
        U8(type)
        U8(newValue.Length)
        Bytes(newValue)
        U8(oldValue.Length)
        Bytes(oldValue)
    End Sub

    ''' <summary>
    ''' The program name and the TDS and server version bytes are fixed and sent whatever the client
    ''' asked for, whereas SQL Server reports its own product name and build.
    ''' </summary>
    Public Sub LoginAck()
        Const prog As String = "SQL Server stand-in"
        U8(&HAD)
        U16(10 + prog.Length * 2)
        U8(1)
        Bytes({&H74, 0, 0, 4})
        BVarChar(prog)
        Bytes({13, 0, 7, &HD0})
    End Sub

    ''' <summary>
    ''' The state and the line number are always 1 and the procedure name is always empty, whereas
    ''' SQL Server sends the real state, the line in the batch and the procedure the error came
    ''' from.
    ''' </summary>
    Public Sub Err(number As Integer, cls As Integer, message As String)
        Dim msg As String = If(message.Length > 4000, message.Substring(0, 4000), message)
        Dim server As String = Environment.MachineName
        U8(&HAA)
        U16(14 + msg.Length * 2 + server.Length * 2)
        I32(number)
        U8(1)
        U8(cls)
        U16(msg.Length)
        Bytes(Encoding.Unicode.GetBytes(msg))
        BVarChar(server)
        BVarChar("")
        I32(1)
    End Sub

    Public Sub Done(token As Integer, status As Integer, curCmd As Integer, count As Long)
        U8(token)
        U16(status)
        U16(curCmd)
        Bytes(BitConverter.GetBytes(count))
        lastDoneEnd = ms.Length
    End Sub

    ' Ends a batch response: the last DONE loses its DONE_MORE bit, or a final DONE is added.
    Public Sub EndBatch()
        If lastDoneEnd = ms.Length Then
            Dim buf As Byte() = ms.GetBuffer()
            buf(CInt(lastDoneEnd) - 12) = CByte(buf(CInt(lastDoneEnd) - 12) And &HFE)
        Else
            Done(&HFD, 0, 0, 0)
        End If
    End Sub

    Public Sub ReturnStatus(value As Integer)
        U8(&H79)
        I32(value)
    End Sub

    Public Sub ColMetadata(cols As List(Of Col))
        U8(&H81)
        U16(cols.Count)
        For Each c In cols
            I32(0)
            ' Every column gets the same user type and flags, whereas SQL Server sets them from
            ' each column's definition.
            U16(&H9)
            Select Case c.Type
                Case ColType.Int : U8(&H26) : U8(c.Size)
                Case ColType.Bit : U8(&H68) : U8(1)
                Case ColType.Float : U8(&H6D) : U8(c.Size)
                ' Decimals always go out as precision 38 with the column's scale, whereas SQL
                ' Server sends the precision the column was declared with.
                Case ColType.Dec : U8(&H6A) : U8(17) : U8(38) : U8(c.Scale)
                Case ColType.DateTime : U8(&H6F) : U8(8)
                Case ColType.DateOnly : U8(&H28)
                ' Every text column is sent as nvarchar with the one fixed collation, whereas SQL
                ' Server sends varchar columns as varchar and gives each column its own collation.
                Case ColType.Text : U8(&HE7) : U16(If(c.Max, &HFFFF, 8000)) : Bytes(Collation)
                Case ColType.Binary : U8(&HA5) : U16(If(c.Max, &HFFFF, 8000))
                Case ColType.Guid : U8(&H24) : U8(16)
            End Select
            BVarChar(If(c.Name.Length > 128, c.Name.Substring(0, 128), c.Name))
        Next
    End Sub

    Public Sub Row(cols As List(Of Col), values As Object())
        U8(&HD1)
        For i As Integer = 0 To cols.Count - 1
            Dim c As Col = cols(i)
            Dim v As Object = values(i)
            If v Is Nothing Then
                Select Case c.Type
                    Case ColType.Text, ColType.Binary
                        If c.Max Then Bytes(BitConverter.GetBytes(-1L)) Else U16(&HFFFF)
                    Case Else
                        U8(0)
                End Select
                Continue For
            End If
            Select Case c.Type
                Case ColType.Int
                    U8(c.Size)
                    Select Case c.Size
                        Case 2 : U16(CShort(v))
                        Case 4 : I32(CInt(v))
                        Case Else : Bytes(BitConverter.GetBytes(CLng(v)))
                    End Select
                Case ColType.Bit
                    U8(1)
                    U8(If(CBool(v), 1, 0))
                Case ColType.Float
                    U8(c.Size)
                    Bytes(If(c.Size = 4, BitConverter.GetBytes(CSng(v)), BitConverter.GetBytes(CDbl(v))))
                Case ColType.Dec
                    Dim d As Decimal = CDec(v)
                    Dim bits As Integer() = Decimal.GetBits(d)
                    Dim mag As BigInteger = (New BigInteger(CUInt(bits(2))) << 64) Or (New BigInteger(CUInt(bits(1))) << 32) Or New BigInteger(CUInt(bits(0)))
                    mag *= BigInteger.Pow(10, c.Scale - ((bits(3) >> 16) And &HFF))
                    Dim b(15) As Byte
                    Dim mb As Byte() = mag.ToByteArray()
                    Array.Copy(mb, b, System.Math.Min(16, mb.Length))
                    U8(17)
                    U8(If(d < 0, 0, 1))
                    Bytes(b)
                Case ColType.DateTime
                    Dim dt As Date = CDate(v)
                    Dim days As Integer = (dt.Date - New Date(1900, 1, 1)).Days
                    Dim ticks As Long = CLng(System.Math.Round(dt.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond))
                    If ticks >= 300L * 86400 Then
                        days += 1
                        ticks = 0
                    End If
                    U8(8)
                    I32(days)
                    I32(CInt(ticks))
                Case ColType.DateOnly
                    Dim days As Integer = CInt(CDate(v).Date.Ticks \ TimeSpan.TicksPerDay)
                    U8(3)
                    U16(days)
                    U8(days >> 16)
                Case ColType.Text, ColType.Binary
                    Dim b As Byte() = If(c.Type = ColType.Text, Encoding.Unicode.GetBytes(CStr(v)), DirectCast(v, Byte()))
                    If c.Max Then
                        Bytes(BitConverter.GetBytes(CLng(b.Length)))
                        If b.Length > 0 Then I32(b.Length) : Bytes(b)
                        I32(0)
                    Else
                        U16(b.Length)
                        Bytes(b)
                    End If
                Case ColType.Guid
                    U8(16)
                    Bytes(DirectCast(v, Guid).ToByteArray())
            End Select
        Next
    End Sub
End Class
