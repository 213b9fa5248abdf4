' Stand-in for SQL Server: speaks just enough TDS on 127.0.0.1 for the login window's SqlClient, and hands each
' batch on to PostgreSQL through Npgsql. "EXEC name arg, ..." selects from the function of that name, the
' literal arguments passed as parameters; its rows come back as a result set, PostgreSQL's errors as SQL errors.
' Logins are accepted. Usage: SqlServerStandIn <port> <Npgsql connection string>
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Npgsql
Imports NpgsqlTypes

Module SqlServerStandIn
    Dim Postgres As String

    Sub Main(ByVal args As String())
        Postgres = args(1)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1," & args(0))
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Threading.Thread(Sub() Serve(client)) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    Sub Serve(ByVal client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Try
                Do
                    Dim type As Byte
                    Dim message As Byte() = ReadMessage(stream, type)
                    ' Message types other than the three below get no reply, so an attention
                    ' (cancel) from the client goes unanswered, unlike SQL Server, which
                    ' acknowledges it.
                    Select Case type
                        Case &H12 ' PRELOGIN: VERSION 15.0.2000, ENCRYPTION not supported
                            Send(stream, New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 15, 0, 7, &HD0, 0, 0, 2})
                        Case &H10 ' LOGIN7
                            ' Every LOGIN7 is accepted without reading its user or password,
                            ' whereas SQL Server checks the credentials and answers a bad login
                            ' with an error.
                            Send(stream, LoginAck())
                        Case &H1 ' SQL batch, after ALL_HEADERS
                            Dim skip As Integer = BitConverter.ToInt32(message, 0)
                            Send(stream, Batch(Encoding.Unicode.GetString(message, skip, message.Length - skip)))
                    End Select
                Loop
            Catch ex As EndOfStreamException
            Catch ex As IOException
            End Try
        End Using
    End Sub

    Function ReadMessage(ByVal stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream()
        Dim header(7) As Byte
        Do
            stream.ReadExactly(header)
            type = header(0)
            Dim body(header(2) * 256 + header(3) - 9) As Byte
            stream.ReadExactly(body)
            message.Write(body)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Sub Send(ByVal stream As Stream, ByVal payload As Byte())
        Dim offset As Integer = 0
        Do
            Dim size As Integer = Math.Min(4088, payload.Length - offset)
            Dim last As Boolean = offset + size = payload.Length
            stream.Write(New Byte() {4, If(last, 1, 0), (size + 8) >> 8, (size + 8) And &HFF, 0, 0, 1, 0})
            stream.Write(payload, offset, size)
            offset += size
        Loop Until offset = payload.Length
    End Sub

    Function LoginAck() As Byte()
        Dim out As New MemoryStream()
        Dim w As New BinaryWriter(out)
        Dim name As Byte() = Encoding.Unicode.GetBytes("SQL Server stand-in")
        w.Write(CByte(&HAD)) : w.Write(CShort(10 + name.Length)) : w.Write(CByte(1))
        w.Write(New Byte() {&H74, 0, 0, 4})
        w.Write(CByte(name.Length \ 2)) : w.Write(name)
        w.Write(New Byte() {15, 0, 0, 0})
        Done(w, 0, 0)
        Return out.ToArray()
    End Function

    Sub Done(ByVal w As BinaryWriter, ByVal status As Short, ByVal rows As Long)
        w.Write(CByte(&HFD)) : w.Write(status) : w.Write(CShort(&HC1)) : w.Write(rows)
    End Sub

    Function Batch(ByVal sql As String) As Byte()
        Dim out As New MemoryStream()
        Dim w As New BinaryWriter(out)
        Try
            Dim exec As Match = Regex.Match(sql, "^\s*EXEC\s+(\w+)(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            ' Only EXEC name arg, ... is run and any other batch gets this error, where SQL Server
            ' runs any T-SQL; EXEC here selects from a PostgreSQL function rather than calling a
            ' stored procedure.
            If Not exec.Success Then Throw New InvalidOperationException("The SQL Server stand-in runs only EXEC name arg, ...")
            Using connection As New NpgsqlConnection(Postgres)
                connection.Open()
                Dim command As New NpgsqlCommand("", connection)
                For Each arg As Match In Regex.Matches(exec.Groups(2).Value, "N?'((?:[^']|'')*)'|([^,\s]+)")
                    Dim value As String = If(arg.Groups(1).Success, arg.Groups(1).Value.Replace("''", "'"), arg.Groups(2).Value)
                    command.Parameters.Add(New NpgsqlParameter With {.Value = value, .NpgsqlDbType = NpgsqlDbType.Unknown})
                Next
                command.CommandText = "SELECT * FROM " & exec.Groups(1).Value & "(" & String.Join(", ", Enumerable.Range(1, command.Parameters.Count).Select(Function(i) "$" & i)) & ")"
                Using reader As NpgsqlDataReader = command.ExecuteReader()
                    Dim ints As Boolean() = Enumerable.Range(0, reader.FieldCount).Select(Function(i) reader.GetFieldType(i) Is GetType(Integer)).ToArray()
                    w.Write(CByte(&H81)) : w.Write(CShort(reader.FieldCount))
                    For i As Integer = 0 To reader.FieldCount - 1
                        w.Write(0) : w.Write(CShort(1))
                        If ints(i) Then
                            w.Write(New Byte() {&H26, 4})
                        Else
                            w.Write(CByte(&HE7)) : w.Write(CShort(8000)) : w.Write(New Byte() {9, 4, &HD0, 0, &H34})
                        End If
                        w.Write(CByte(reader.GetName(i).Length)) : w.Write(Encoding.Unicode.GetBytes(reader.GetName(i)))
                    Next
                    Dim rows As Long = 0
                    While reader.Read()
                        w.Write(CByte(&HD1))
                        For i As Integer = 0 To reader.FieldCount - 1
                            If ints(i) Then
                                If reader.IsDBNull(i) Then w.Write(CByte(0)) Else w.Write(CByte(4)) : w.Write(reader.GetInt32(i))
                            ElseIf reader.IsDBNull(i) Then
                                w.Write(CUShort(&HFFFF))
                            Else
                                Dim text As Byte() = Encoding.Unicode.GetBytes(reader.GetValue(i).ToString())
                                w.Write(CShort(text.Length)) : w.Write(text)
                            End If
                        Next
                        rows += 1
                    End While
                    Done(w, &H10, rows)
                End Using
            End Using
        Catch ex As Exception
            out.SetLength(0)
            Dim text As Byte() = Encoding.Unicode.GetBytes(ex.Message)
            w.Write(CByte(&HAA)) : w.Write(CShort(14 + text.Length))
            w.Write(50000) : w.Write(CByte(1)) : w.Write(CByte(16))
            w.Write(CShort(ex.Message.Length)) : w.Write(text)
            w.Write(CByte(0)) : w.Write(CByte(0)) : w.Write(0)
            Done(w, 2, 0)
        End Try
        Return out.ToArray()
    End Function
End Module
