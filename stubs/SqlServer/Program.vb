' Stand-in for SQL Server, which can't be had on these machines: a small TDS server that speaks
' the part of TDS 7.4 that Mono's System.Data.SqlClient uses (prelogin without TLS, any login,
' SQL batches, sp_executesql calls, typed result sets, rows affected and errors) and runs every
' statement on SQLite through Mono.Data.Sqlite. Of T-SQL it translates only IDENTITY columns,
' SCOPE_IDENTITY() and GETDATE(); SQLite reads [brackets] and @names as they are.
'
' Usage: mono SqlServer.exe [port, 1433 by default] <database file> [<script.sql> ...]
' The database file is made afresh at start by running the scripts in order.
Module Program

    Private ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}
    Private Database As SqliteConnection

    Sub Main(ByVal args() As String)
        Dim Port As Integer
        Dim FileArgument As Integer = If(Integer.TryParse(args(0), Port), 1, 0)
        If FileArgument = 0 Then Port = 1433

        ' The database file is deleted and rebuilt from the scripts at each start, so nothing
        ' written during a run survives a restart, unlike a SQL Server database.
        File.Delete(args(FileArgument))
        Database = New SqliteConnection("Data Source=" & args(FileArgument))
        Database.Open()
        For Each Script In args.Skip(FileArgument + 1)
            Using command As New SqliteCommand(Translate(File.ReadAllText(Script)), Database)
                command.ExecuteNonQuery()
            End Using
        Next

        Dim Listener As New TcpListener(IPAddress.Loopback, Port)
        Listener.Start()
        Console.WriteLine("Listening on 127.0.0.1:" & Port)
        Do
            Dim Client As TcpClient = Listener.AcceptTcpClient()
            Dim Worker As New Thread(Sub() Serve(Client))
            Worker.IsBackground = True
            Worker.Start()
        Loop
    End Sub

    Function Translate(ByVal SQL As String) As String
        ' Seed and step are dropped: SQLite numbers an INTEGER column itself only when it is also
        ' the table's primary key, while SQL Server numbers any IDENTITY column from its seed by
        ' its step.
        SQL = Regex.Replace(SQL, "\bINT\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)", "INTEGER", RegexOptions.IgnoreCase)
        ' last_insert_rowid() belongs to the SQLite connection, and every client shares the one
        ' connection, so it gives the last insert of any client, where SCOPE_IDENTITY() is limited
        ' to the caller's session and scope.
        SQL = Regex.Replace(SQL, "\bSCOPE_IDENTITY\s*\(\s*\)", "last_insert_rowid()", RegexOptions.IgnoreCase)
        Return Regex.Replace(SQL, "\bGETDATE\s*\(\s*\)", "datetime('now', 'localtime')", RegexOptions.IgnoreCase)
    End Function

    Sub Serve(ByVal Client As TcpClient)
        Using Client
            Dim Stream As NetworkStream = Client.GetStream()
            Dim MessageType As Byte
            Try
                Do
                    Dim Message As Byte() = ReadMessage(Stream, MessageType)
                    If Message Is Nothing Then Exit Do
                    Dim Answer As New BinaryWriter(New MemoryStream)
                    Select Case MessageType
                        Case &H12
                            Answer.Write(New Byte() {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 0, 4, 0, 34, 0, 1, &HFF, 15, 0, 7, &HD0, 0, 0, 2, 0, 0})
                        ' Any login name and password are accepted, where SQL Server checks them.
                        Case &H10
                            WriteToken(Answer, &HE3, {1}, BVarChar("master"), BVarChar("master"))
                            WriteToken(Answer, &HE3, {7, 5}, Collation, {0})
                            WriteToken(Answer, &HE3, {4}, BVarChar("4096"), BVarChar("4096"))
                            WriteToken(Answer, &HAD, {1, &H74, 0, 0, 4}, BVarChar("SqlServer"), {1, 0, 0, 0})
                            WriteDone(Answer, &HFD, 0, 0, 0)
                        Case &H1
                            Dim Skip As Integer = BitConverter.ToInt32(Message, 0)
                            Run(Answer, Encoding.Unicode.GetString(Message, Skip, Message.Length - Skip), New List(Of Object), False)
                        Case &H3
                            RunProcedureCall(Answer, Message)
                        Case &H6
                            WriteDone(Answer, &HFD, &H20, 0, 0)
                    End Select
                    Send(Stream, CType(Answer.BaseStream, MemoryStream).ToArray())
                Loop
            Catch ex As IOException
            End Try
        End Using
    End Sub

    ''' <summary>Joins the bodies of a message's packets; Nothing when the client has gone.</summary>
    Function ReadMessage(ByVal Stream As Stream, ByRef MessageType As Byte) As Byte()
        Dim Body As New MemoryStream
        Dim Header(7) As Byte
        Do
            If Not ReadAll(Stream, Header) Then Return Nothing
            MessageType = Header(0)
            Dim Data(Header(2) * 256 + Header(3) - 9) As Byte
            If Not ReadAll(Stream, Data) Then Return Nothing
            Body.Write(Data, 0, Data.Length)
        Loop Until (Header(1) And 1) = 1
        Return Body.ToArray()
    End Function

    Function ReadAll(ByVal Stream As Stream, ByVal Buffer As Byte()) As Boolean
        Dim Count As Integer = 0
        While Count < Buffer.Length
            Dim Read As Integer = Stream.Read(Buffer, Count, Buffer.Length - Count)
            If Read = 0 Then Return False
            Count += Read
        End While
        Return True
    End Function

    ''' <summary>Sends a message as packets of type 4 of at most 4,096 bytes.</summary>
    Sub Send(ByVal Stream As Stream, ByVal Data As Byte())
        Dim Offset As Integer = 0
        Do
            Dim Size As Integer = Math.Min(4088, Data.Length - Offset)
            Dim Packet(Size + 7) As Byte
            Packet(0) = 4
            Packet(1) = If(Offset + Size = Data.Length, 1, 0)
            Packet(2) = CByte((Size + 8) >> 8)
            Packet(3) = CByte((Size + 8) And 255)
            Array.Copy(Data, Offset, Packet, 8, Size)
            Stream.Write(Packet, 0, Packet.Length)
            Offset += Size
        Loop While Offset < Data.Length
    End Sub

    ''' <summary>
    ''' An sp_executesql call: the statement, its declarations, then one value per parameter.
    ''' </summary>
    Sub RunProcedureCall(ByVal Answer As BinaryWriter, ByVal Message As Byte())
        Dim Reader As New BinaryReader(New MemoryStream(Message))
        Reader.ReadBytes(Reader.ReadInt32() - 4)
        Reader.ReadBytes(6)
        Dim Parameters As New List(Of Object)
        While Reader.BaseStream.Position < Message.Length
            Parameters.Add(Encoding.Unicode.GetString(Reader.ReadBytes(Reader.ReadByte() * 2)))
            Reader.ReadByte()
            Parameters.Add(ReadValue(Reader))
        End While
        Run(Answer, CStr(Parameters(1)), Parameters.Skip(4).ToList(), True)
        Answer.Write(CByte(&H79))
        Answer.Write(0)
        WriteDone(Answer, &HFE, 0, &HE0, 0)
    End Sub

    Function ReadValue(ByVal Reader As BinaryReader) As Object
        Dim TypeCode As Byte = Reader.ReadByte()
        If TypeCode = &HE7 Then
            Dim MaximumLength As UShort = Reader.ReadUInt16()
            Reader.ReadBytes(5)
            If MaximumLength = &HFFFF Then
                If Reader.ReadUInt64() = ULong.MaxValue Then Return DBNull.Value
                Dim Text As New MemoryStream
                Dim Chunk As Integer = Reader.ReadInt32()
                While Chunk > 0
                    Text.Write(Reader.ReadBytes(Chunk), 0, Chunk)
                    Chunk = Reader.ReadInt32()
                End While
                Return Encoding.Unicode.GetString(Text.ToArray())
            End If
            Dim Length As UShort = Reader.ReadUInt16()
            If Length = &HFFFF Then Return DBNull.Value
            Return Encoding.Unicode.GetString(Reader.ReadBytes(Length))
        End If

        Reader.ReadByte()
        Dim Data As Byte() = Reader.ReadBytes(Reader.ReadByte())
        If Data.Length = 0 Then Return DBNull.Value
        Select Case TypeCode
            Case &H26
                Return If(Data.Length = 8, BitConverter.ToInt64(Data, 0), BitConverter.ToInt32(Data, 0))
            Case &H68
                Return Data(0) <> 0
            Case &H6F
                Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(Data, 0)).AddMilliseconds(BitConverter.ToUInt32(Data, 4) * 10 / 3)
            Case &H6D
                Return BitConverter.ToDouble(Data, 0)
        End Select
        Throw New NotSupportedException("TDS type " & TypeCode)
    End Function

    ''' <summary>
    ''' Runs a statement with its parameters (name, value, name, value ...) and writes its result
    ''' sets and rows affected, or the error SQLite gives.
    ''' </summary>
    Sub Run(ByVal Answer As BinaryWriter, ByVal SQL As String, ByVal Parameters As List(Of Object), ByVal InProcedure As Boolean)
        Dim DoneToken As Byte = If(InProcedure, &HFF, &HFD)
        Dim Start As Long = Answer.BaseStream.Length
        SyncLock Database
            Try
                Using command As New SqliteCommand(Translate(SQL), Database)
                    For Index As Integer = 0 To Parameters.Count - 1 Step 2
                        command.Parameters.AddWithValue(CStr(Parameters(Index)), Parameters(Index + 1))
                    Next
                    Using Reader As SqliteDataReader = command.ExecuteReader()
                        Do
                            If Reader.FieldCount > 0 Then WriteResult(Answer, Reader, DoneToken)
                        Loop While Reader.NextResult()
                        WriteDone(Answer, DoneToken, If(InProcedure, &H11, &H10), 0, Math.Max(0, Reader.RecordsAffected))
                    End Using
                End Using
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                Answer.BaseStream.SetLength(Start)
                Answer.Seek(0, SeekOrigin.End)
                ' Every failure is reported as error 50000, class 16, so SqlException.Number is
                ' 50000 whatever SQLite rejected, where SQL Server gives each error its own
                ' number.
                WriteToken(Answer, &HAA, BitConverter.GetBytes(50000), {1, 16}, BitConverter.GetBytes(CUShort(ex.Message.Length)), Encoding.Unicode.GetBytes(ex.Message), BVarChar("SqlServer"), BVarChar(""), BitConverter.GetBytes(1))
                WriteDone(Answer, DoneToken, If(InProcedure, &H13, &H2), 0, 0)
            End Try
        End SyncLock
    End Sub

    Sub WriteResult(ByVal Answer As BinaryWriter, ByVal Reader As SqliteDataReader, ByVal DoneToken As Byte)
        Dim Rows As New List(Of Object())
        While Reader.Read()
            Dim Row(Reader.FieldCount - 1) As Object
            Reader.GetValues(Row)
            Rows.Add(Row)
        End While

        Answer.Write(CByte(&H81))
        Answer.Write(CUShort(Reader.FieldCount))
        Dim Types(Reader.FieldCount - 1) As Byte
        For Column As Integer = 0 To Reader.FieldCount - 1
            Dim Index As Integer = Column
            Dim First As Object = Rows.Select(Function(Row) Row(Index)).FirstOrDefault(Function(Value) Not IsDBNull(Value))
            ' The column type is guessed from the first non-null value rather than declared as SQL
            ' Server does it: a column that is empty or all NULL comes back as NVARCHAR, so a
            ' DataTable may get String where SQL Server would give Int32 or DateTime.
            Types(Column) = TdsType(If(First, ""))
            Answer.Write(0)
            Answer.Write(CUShort(9))
            Answer.Write(Types(Column))
            If Types(Column) = &HE7 Then
                Answer.Write(CUShort(8000))
                Answer.Write(Collation)
            Else
                Answer.Write(CByte(If(Types(Column) = &H68, 1, 8)))
            End If
            Answer.Write(BVarChar(Reader.GetName(Column)))
        Next

        For Each Row In Rows
            Answer.Write(CByte(&HD1))
            For Column As Integer = 0 To Row.Length - 1
                WriteValue(Answer, Types(Column), Row(Column))
            Next
        Next
        WriteDone(Answer, DoneToken, &H11, &HC1, Rows.Count)
    End Sub

    ''' <summary>BITN, INTN, DATETIMN, FLTN or NVARCHAR for a value of SQLite's.</summary>
    Function TdsType(ByVal Value As Object) As Byte
        Select Case Type.GetTypeCode(Value.GetType())
            Case TypeCode.Boolean
                Return &H68
            Case TypeCode.Byte, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64
                Return &H26
            Case TypeCode.DateTime
                Return &H6F
            Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                Return &H6D
        End Select
        Return &HE7
    End Function

    Sub WriteValue(ByVal Answer As BinaryWriter, ByVal TdsType As Byte, ByVal Value As Object)
        If TdsType = &HE7 Then
            If IsDBNull(Value) Then
                Answer.Write(UShort.MaxValue)
            Else
                Dim Text As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(Value, CultureInfo.InvariantCulture))
                Answer.Write(CUShort(Text.Length))
                Answer.Write(Text)
            End If
        ElseIf IsDBNull(Value) Then
            Answer.Write(CByte(0))
        ElseIf TdsType = &H68 Then
            Answer.Write(CByte(1))
            Answer.Write(Convert.ToBoolean(Value))
        Else
            Answer.Write(CByte(8))
            Select Case TdsType
                Case &H26
                    ' Every integer goes out as an 8-byte INTN, so an int column reaches the
                    ' client as Int64, not Int32 as from SQL Server.
                    Answer.Write(Convert.ToInt64(Value))
                Case &H6D
                    Answer.Write(Convert.ToDouble(Value))
                Case Else
                    Dim Time As DateTime = Convert.ToDateTime(Value)
                    Answer.Write(CInt((Time.Date - New DateTime(1900, 1, 1)).TotalDays))
                    Answer.Write(CUInt(Time.TimeOfDay.Ticks * 3 / 100000))
            End Select
        End If
    End Sub

    Function BVarChar(ByVal Text As String) As Byte()
        Return New Byte() {CByte(Text.Length)}.Concat(Encoding.Unicode.GetBytes(Text)).ToArray()
    End Function

    ''' <summary>A token with a u16 length of its parts.</summary>
    Sub WriteToken(ByVal Answer As BinaryWriter, ByVal Token As Byte, ByVal ParamArray Parts As Byte()())
        Dim Content As Byte() = Parts.SelectMany(Function(Part) Part).ToArray()
        Answer.Write(Token)
        Answer.Write(CUShort(Content.Length))
        Answer.Write(Content)
    End Sub

    Sub WriteDone(ByVal Answer As BinaryWriter, ByVal Token As Byte, ByVal Status As Integer, ByVal Command As Integer, ByVal Count As Long)
        Answer.Write(Token)
        Answer.Write(CUShort(Status))
        Answer.Write(CUShort(Command))
        Answer.Write(Count)
    End Sub

End Module
