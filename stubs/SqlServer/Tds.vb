' Part of the SQL Server stand-in: writing TDS tokens and reading RPC parameter values.
Imports System.IO
Imports System.Text

Friend Class TokenWriter
    Private ReadOnly Buffer As New MemoryStream
    Private LastDoneStatus As Long = -1

    Public ReadOnly Property Length As Integer
        Get
            Return CInt(Buffer.Length)
        End Get
    End Property

    Public Function ToArray() As Byte()
        Return Buffer.ToArray()
    End Function

    Public Sub Byte1(b As Byte)
        Buffer.WriteByte(b)
    End Sub

    Public Sub Bytes(b As Byte())
        Buffer.Write(b, 0, b.Length)
    End Sub

    Public Sub UInt16(v As UShort)
        Bytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub Int32(v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub BVarChar(s As String)
        Byte1(CByte(s.Length))
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub EnvChange(type As Byte, newValue As String, oldValue As String)
        Byte1(&HE3)
        UInt16(CUShort(3 + (newValue.Length + oldValue.Length) * 2))
        Byte1(type)
        BVarChar(newValue)
        BVarChar(oldValue)
    End Sub

    ''' <summary>DONE, DONEPROC or DONEINPROC with its status, current command and row count.</summary>
    Public Sub Done(token As Byte, status As Integer, count As Long)
        Byte1(token)
        LastDoneStatus = Buffer.Position
        UInt16(CUShort(status))
        UInt16(0)
        Bytes(BitConverter.GetBytes(count))
    End Sub

    ''' <summary>The last DONE of a batch ends the response: its "more" bit is cleared.</summary>
    Public Sub ClearMoreOnLastDone()
        If LastDoneStatus < 0 Then Done(&HFD, 0, 0) : Return
        Dim data = Buffer.GetBuffer()
        data(CInt(LastDoneStatus)) = CByte(data(CInt(LastDoneStatus)) And &HFE)
    End Sub

    Public Sub ErrorToken(number As Integer, severity As Byte, message As String)
        Dim server = "standin"
        Byte1(&HAA)
        UInt16(CUShort(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4))
        Int32(number)
        Byte1(1)
        Byte1(severity)
        UInt16(CUShort(message.Length))
        Bytes(Encoding.Unicode.GetBytes(message))
        BVarChar(server)
        BVarChar("")
        Int32(1)
    End Sub
End Class

Friend Class TdsReader
    Private ReadOnly Data As Byte()
    Private Position As Integer

    Public Sub New(data As Byte(), start As Integer)
        Me.Data = data
        Position = start
    End Sub

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Position >= Data.Length
        End Get
    End Property

    Public Function Byte1() As Byte
        Position += 1
        Return Data(Position - 1)
    End Function

    Public Function UInt16() As Integer
        Position += 2
        Return BitConverter.ToUInt16(Data, Position - 2)
    End Function

    Private Function Take(count As Integer) As Byte()
        Dim b(count - 1) As Byte
        Array.Copy(Data, Position, b, 0, count)
        Position += count
        Return b
    End Function

    Public Function Chars(count As Integer) As String
        Return Encoding.Unicode.GetString(Take(count * 2))
    End Function

    ''' <summary>
    ''' A parameter's TYPE_INFO and value, as the value SQLite stores: integers, doubles, text, and
    ''' datetimes as Julian day numbers. Nothing for NULL.
    ''' </summary>
    Public Function TypedValue() As Object
        Dim type = Byte1()
        Select Case type
            Case &H26, &H68, &H6D, &H6E, &H6F
                Byte1()
                Dim length = Byte1()
                If length = 0 Then Return Nothing
                Dim b = Take(length)
                Select Case type
                    Case &H26 : Return If(length = 8, BitConverter.ToInt64(b, 0), If(length = 4, CLng(BitConverter.ToInt32(b, 0)), If(length = 2, CLng(BitConverter.ToInt16(b, 0)), CLng(b(0)))))
                    Case &H68 : Return CLng(b(0))
                    Case &H6D : Return If(length = 8, BitConverter.ToDouble(b, 0), CDbl(BitConverter.ToSingle(b, 0)))
                    Case &H6E
                        If length = 4 Then Return BitConverter.ToInt32(b, 0) / 10000.0
                        Return ((CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000.0
                    Case Else
                        If length = 4 Then Return JulianDay(BitConverter.ToUInt16(b, 0), CUInt(BitConverter.ToUInt16(b, 2) * 60 * 300))
                        Return JulianDay(BitConverter.ToInt32(b, 0), BitConverter.ToUInt32(b, 4))
                End Select
            Case &H6A, &H6C
                Byte1()
                Byte1()
                Dim scale = Byte1()
                Dim length = Byte1()
                If length = 0 Then Return Nothing
                Dim sign = Byte1()
                Dim magnitude = Take(length - 1)
                Dim parts(3) As Integer
                ' In this stub only the first 12 magnitude bytes reach the Decimal. A NUMERIC or
                ' DECIMAL parameter of precision 29 to 38 arrives with 16 magnitude bytes and
                ' loses its high four. SQL Server accepts that precision in full.
                For i = 0 To Math.Min(magnitude.Length, 12) \ 4 - 1
                    parts(i) = BitConverter.ToInt32(magnitude, i * 4)
                Next
                Return CDbl(New Decimal(parts(0), parts(1), parts(2), sign = 0, scale))
            Case &HE7, &HA7, &HEF, &HAF
                Dim maxLength = UInt16()
                Take(5)
                Dim bytes As Byte()
                If maxLength = &HFFFF Then
                    Dim total = BitConverter.ToUInt64(Take(8), 0)
                    If total = UInt64.MaxValue Then Return Nothing
                    Dim plp As New MemoryStream
                    Do
                        Dim chunk = BitConverter.ToInt32(Take(4), 0)
                        If chunk = 0 Then Exit Do
                        plp.Write(Take(chunk), 0, chunk)
                    Loop
                    bytes = plp.ToArray()
                Else
                    Dim length = UInt16()
                    If length = &HFFFF Then Return Nothing
                    bytes = Take(length)
                End If
                Return If(type = &HE7 OrElse type = &HEF, Encoding.Unicode.GetString(bytes), Encoding.Latin1.GetString(bytes))
            Case Else
                Throw New NotSupportedException("TDS type 0x" & type.ToString("X2"))
        End Select
    End Function
End Class
