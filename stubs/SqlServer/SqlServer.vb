' A stand-in for Microsoft SQL Server, which cannot run here. It speaks the part of the TDS
' protocol that SQLBatch's SqlClient uses (PRELOGIN without encryption, LOGIN7, SQL batches) on
' 127.0.0.1, and hands every batch to SQLite: each database is a file <name>.db in the folder.
' Usage: SqlServer [port (1433)] [folder (.)] [password that logins must give ("")]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Microsoft.Data.Sqlite

Module SqlServer
    Const PacketSize As Integer = 4096
    Dim Folder As String = "."
    Dim Password As String = ""

    Sub Main(ByVal args() As String)
        Dim Port As Integer = If(args.Length > 0, CInt(args(0)), 1433)
        If args.Length > 1 Then Folder = args(1)
        If args.Length > 2 Then Password = args(2)
        Dim Listener As New TcpListener(IPAddress.Loopback, Port)
        Listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1," & Port & ", databases in " & Path.GetFullPath(Folder))
        Do
            Dim Client As TcpClient = Listener.AcceptTcpClient()
            Dim T As New Thread(Sub() Serve(Client))
            T.IsBackground = True
            T.Start()
        Loop
    End Sub

    ''' <summary>
    ''' One connection: PRELOGIN, LOGIN7, then SQL batches until the client goes away.
    ''' </summary>
    Sub Serve(ByVal Client As TcpClient)
        Dim S As NetworkStream = Client.GetStream()
        Dim Db As SqliteConnection = Nothing
        Dim DbName As String = ""
        Dim Type, Status As Byte
        Try
            Do
                Dim P() As Byte = ReadMessage(S, Type, Status)
                If P Is Nothing Then Exit Do
                Dim W As New BinaryWriter(New MemoryStream)
                Select Case Type
                    Case &H12 ' PRELOGIN: VERSION and ENCRYPTION = 2 (not supported)
                        W.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, &H10, 0, 3, &HE8, 0, 0, 2})
                    Case &H10 ' LOGIN7
                        Dim User As String = LoginString(P, 40, False)
                        DbName = LoginString(P, 68, False)
                        If DbName = "" Then DbName = "master"
                        ' A refused login gets error 18456 and the connection is closed; 4060 would
                        ' make the client retry.
                        If LoginString(P, 44, True) <> Password Then
                            ErrorToken(W, 18456, 14, "Login failed for user '" & User & "'.")
                        ElseIf DbName <> "master" AndAlso Not File.Exists(DbFile(DbName)) Then
                            ErrorToken(W, 18456, 14, "Cannot open database """ & DbName & """ requested by the login. The login failed.")
                        End If
                        If W.BaseStream.Length > 0 Then
                            Send(S, W)
                            Exit Do
                        End If
                        Db = OpenDb(DbName)
                        EnvChange(W, 1, DbName, "master")
                        Dim Ack As New BinaryWriter(New MemoryStream)
                        Ack.Write(New Byte() {1, &H74, 0, 0, 4})
                        BVarChar(Ack, "Microsoft SQL Server")
                        Ack.Write(New Byte() {&H10, 0, 3, &HE8})
                        Token(W, &HAD, Ack)
                        EnvChange(W, 4, PacketSize.ToString, "4096")
                        Done(W, 0, 0)
                    Case &H1 ' SQL batch, after ALL_HEADERS
                        If (Status And &H8) <> 0 Then
                            ' reset connection: connection pooling hands the connection on
                            Db.Dispose()
                            Db = OpenDb(DbName)
                        End If
                        Dim Skip As Integer = BitConverter.ToInt32(P, 0)
                        RunBatch(Db, Encoding.Unicode.GetString(P, Skip, P.Length - Skip), W)
                    Case Else
                        Exit Do
                End Select
                Send(S, W)
            Loop
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        Finally
            If Db IsNot Nothing Then Db.Dispose()
            Client.Close()
        End Try
    End Sub

    Function DbFile(ByVal Name As String) As String
        Return Path.Combine(Folder, Name & ".db")
    End Function

    ''' <summary>
    ''' Opens the database's file with an in-memory schema sys whose table databases lists the
    ''' folder's *.db files, for SELECT name FROM sys.databases.
    ''' </summary>
    Function OpenDb(ByVal Name As String) As SqliteConnection
        Dim Db As New SqliteConnection("Pooling=False;Data Source=" & DbFile(Name))
        Db.Open()
        Dim Cmd As SqliteCommand = Db.CreateCommand()
        Cmd.CommandText = "ATTACH DATABASE ':memory:' AS sys; CREATE TABLE sys.databases (name TEXT)"
        Cmd.ExecuteNonQuery()
        Cmd.CommandText = "INSERT INTO sys.databases (name) VALUES ($name)"
        Dim Par As SqliteParameter = Cmd.Parameters.Add("$name", SqliteType.Text)
        For Each F As String In Directory.GetFiles(Folder, "*.db")
            Par.Value = Path.GetFileNameWithoutExtension(F)
            Cmd.ExecuteNonQuery()
        Next
        Return Db
    End Function

    ''' <summary>
    ''' Runs the batch on SQLite. Each statement that returns rows sends COLMETADATA and ROW tokens,
    ''' every column as nvarchar(max). A SQLite error ends the batch with an ERROR token.
    ''' </summary>
    Sub RunBatch(ByVal Db As SqliteConnection, ByVal Sql As String, ByVal W As BinaryWriter)
        Try
            Dim Cmd As SqliteCommand = Db.CreateCommand()
            Cmd.CommandText = Sql
            Using R As SqliteDataReader = Cmd.ExecuteReader()
                Do
                    If R.FieldCount > 0 Then
                        W.Write(CByte(&H81))
                        W.Write(CUShort(R.FieldCount))
                        For i As Integer = 0 To R.FieldCount - 1
                            W.Write(New Byte() {0, 0, 0, 0, 1, 0, &HE7, &HFF, &HFF, 9, 4, &HD0, 0, &H34})
                            BVarChar(W, R.GetName(i))
                        Next
                        Dim Rows As Long = 0
                        Do While R.Read()
                            W.Write(CByte(&HD1))
                            For i As Integer = 0 To R.FieldCount - 1
                                If R.IsDBNull(i) Then
                                    W.Write(-1L)
                                Else
                                    Dim B() As Byte = Encoding.Unicode.GetBytes(Convert.ToString(R.GetValue(i), Globalization.CultureInfo.InvariantCulture))
                                    W.Write(CLng(B.Length))
                                    If B.Length > 0 Then W.Write(B.Length) : W.Write(B)
                                    W.Write(0)
                                End If
                            Next
                            Rows += 1
                        Loop
                        Done(W, &H11, Rows)
                    End If
                Loop While R.NextResult()
            End Using
            Done(W, 0, 0)
        Catch ex As SqliteException
            ErrorToken(W, 50000, 16, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' An ERROR token with the message, then DONE with the error bit.
    ''' </summary>
    Sub ErrorToken(ByVal W As BinaryWriter, ByVal Number As Integer, ByVal Severity As Byte, ByVal Message As String)
        Dim E As New BinaryWriter(New MemoryStream)
        E.Write(Number)
        E.Write(New Byte() {1, Severity})
        E.Write(CUShort(Message.Length))
        E.Write(Encoding.Unicode.GetBytes(Message))
        BVarChar(E, "SqlServer")
        BVarChar(E, "")
        E.Write(1)
        Token(W, &HAA, E)
        Done(W, 2, 0)
    End Sub

    ''' <summary>
    ''' A LOGIN7 string from its (offset, character count) pair at Pos. A password's bytes are
    ''' XORed with A5 and nibble-swapped.
    ''' </summary>
    Function LoginString(ByVal P() As Byte, ByVal Pos As Integer, ByVal IsPassword As Boolean) As String
        Dim Off As Integer = BitConverter.ToUInt16(P, Pos)
        Dim B(BitConverter.ToUInt16(P, Pos + 2) * 2 - 1) As Byte
        Array.Copy(P, Off, B, 0, B.Length)
        If IsPassword Then
            For i As Integer = 0 To B.Length - 1
                Dim X As Integer = B(i) Xor &HA5
                B(i) = CByte(((X << 4) Or (X >> 4)) And &HFF)
            Next
        End If
        Return Encoding.Unicode.GetString(B)
    End Function

    Sub BVarChar(ByVal W As BinaryWriter, ByVal Str As String)
        W.Write(CByte(Str.Length))
        W.Write(Encoding.Unicode.GetBytes(Str))
    End Sub

    Sub EnvChange(ByVal W As BinaryWriter, ByVal Kind As Byte, ByVal NewValue As String, ByVal OldValue As String)
        Dim E As New BinaryWriter(New MemoryStream)
        E.Write(Kind)
        BVarChar(E, NewValue)
        BVarChar(E, OldValue)
        Token(W, &HE3, E)
    End Sub

    ''' <summary>
    ''' Writes a token whose body follows its u16 length.
    ''' </summary>
    Sub Token(ByVal W As BinaryWriter, ByVal Kind As Byte, ByVal Body As BinaryWriter)
        Dim B() As Byte = DirectCast(Body.BaseStream, MemoryStream).ToArray()
        W.Write(Kind)
        W.Write(CUShort(B.Length))
        W.Write(B)
    End Sub

    Sub Done(ByVal W As BinaryWriter, ByVal Status As UShort, ByVal Count As Long)
        W.Write(CByte(&HFD))
        W.Write(Status)
        W.Write(CUShort(0))
        W.Write(Count)
    End Sub

    ''' <summary>
    ''' Reads one message, packet by packet until the end-of-message bit, and gives its type and the
    ''' status of its first packet. Returns Nothing when the client has gone.
    ''' </summary>
    Function ReadMessage(ByVal S As Stream, ByRef Type As Byte, ByRef Status As Byte) As Byte()
        Dim Data As New MemoryStream
        Dim H(7) As Byte
        Dim First As Boolean = True
        Do
            If Not ReadAll(S, H) Then Return Nothing
            Type = H(0)
            If First Then Status = H(1)
            First = False
            Dim Body(H(2) * 256 + H(3) - 9) As Byte
            If Not ReadAll(S, Body) Then Return Nothing
            Data.Write(Body, 0, Body.Length)
        Loop Until (H(1) And 1) = 1
        Return Data.ToArray()
    End Function

    Function ReadAll(ByVal S As Stream, ByVal B() As Byte) As Boolean
        Dim Got As Integer = 0
        Do While Got < B.Length
            Dim N As Integer = S.Read(B, Got, B.Length - Got)
            If N = 0 Then Return False
            Got += N
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Sends the reply in packets of type 4, the last with status 1.
    ''' </summary>
    Sub Send(ByVal S As Stream, ByVal W As BinaryWriter)
        Dim B() As Byte = DirectCast(W.BaseStream, MemoryStream).ToArray()
        Dim Pos As Integer = 0
        Dim Id As Byte = 1
        Do
            Dim N As Integer = Math.Min(PacketSize - 8, B.Length - Pos)
            Dim Last As Boolean = Pos + N = B.Length
            S.Write(New Byte() {4, If(Last, CByte(1), CByte(0)), CByte((N + 8) >> 8), CByte((N + 8) And &HFF), 0, 0, Id, 0}, 0, 8)
            S.Write(B, Pos, N)
            Pos += N
            Id = CByte((Id + 1) And &HFF)
            If Last Then Exit Do
        Loop
    End Sub
End Module
