'SQL Server の小さな代役 (スタブ)。TDS のログインにだけ答える。
'使い方: mono SqlServerStub.exe PORT DATABASE USER PASSWORD
Module SqlServerStub
    Private Const ServerName As String = "SqlServerStub"
    Private strDBName As String
    Private strUser As String
    Private strPassword As String

    Sub Main(ByVal args As String())
        strDBName = args(1)
        strUser = args(2)
        strPassword = args(3)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & args(0))
        Do
            '接続ごとにスレッドを作る (接続プールが接続を持ち続けるため)
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim thread As New Thread(Sub() Serve(client))
            thread.Start()
        Loop
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Dim stream As NetworkStream = client.GetStream()
        Try
            Do
                Dim type As Byte
                Dim data As Byte() = ReadMessage(stream, type)
                If data Is Nothing Then Exit Do
                ' Only PRELOGIN and LOGIN7 get a reply in this stub. Any other message, such as a
                ' SQL batch, is read and left unanswered, whereas SQL Server would send a
                ' response, so a client sending queries here waits without an answer.
                If type = &H12 Then
                    'PRELOGIN: VERSION と ENCRYPTION (0x02 = 暗号化なし)
                    Send(stream, New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 15, 0, 0, 0, 0, 0, 2})
                ElseIf type = &H10 Then
                    ' A failed login still leaves this connection's loop running for further
                    ' messages.
                    Send(stream, Login(data))
                End If
            Loop
        Catch ex As IOException
        Finally
            client.Close()
        End Try
    End Sub

    'パケットを最後 (status 0x01) まで読み、ペイロードをつないで返す
    Private Function ReadMessage(ByVal stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream()
        Dim header(7) As Byte
        Do
            If Not ReadFull(stream, header) Then Return Nothing
            type = header(0)
            Dim payload(header(2) * 256 + header(3) - 9) As Byte
            If Not ReadFull(stream, payload) Then Return Nothing
            message.Write(payload, 0, payload.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Function ReadFull(ByVal stream As Stream, ByVal buffer As Byte()) As Boolean
        Dim done As Integer = 0
        While done < buffer.Length
            Dim n As Integer = stream.Read(buffer, done, buffer.Length - done)
            If n = 0 Then Return False
            done += n
        End While
        Return True
    End Function

    Private Sub Send(ByVal stream As Stream, ByVal payload As Byte())
        Dim length As Integer = payload.Length + 8
        stream.Write(New Byte() {4, 1, CByte(length >> 8), CByte(length And &HFF), 0, 0, 1, 0}, 0, 8)
        stream.Write(payload, 0, payload.Length)
    End Sub

    'LOGIN7 の n 番目の offset/length (UTF-16 の文字数) が指す文字列
    Private Function Field(ByVal data As Byte(), ByVal n As Integer) As String
        Dim pos As Integer = 36 + (n - 1) * 4
        Dim bytes(BitConverter.ToUInt16(data, pos + 2) * 2 - 1) As Byte
        Array.Copy(data, BitConverter.ToUInt16(data, pos), bytes, 0, bytes.Length)
        If n = 3 Then
            'パスワード: 0xA5 と XOR してからニブルを入れ替える
            For i As Integer = 0 To bytes.Length - 1
                Dim b As Integer = bytes(i) Xor &HA5
                bytes(i) = CByte(((b << 4) Or (b >> 4)) And &HFF)
            Next
        End If
        Return Encoding.Unicode.GetString(bytes)
    End Function

    Private Function Login(ByVal data As Byte()) As Byte()
        Dim user As String = Field(data, 2)
        Dim dbName As String = Field(data, 9)
        Dim tokens As New MemoryStream()
        Dim w As New BinaryWriter(tokens)
        Dim ok As Boolean = False
        If user <> strUser OrElse Field(data, 3) <> strPassword Then
            WriteError(w, 18456, "Login failed for user '" & user & "'.")
        ElseIf dbName <> strDBName Then
            WriteError(w, 4060, "Cannot open database """ & dbName & """ requested by the login. The login failed.")
        Else
            ok = True
            'LOGINACK
            w.Write(CByte(&HAD))
            w.Write(CUShort(10 + ServerName.Length * 2))
            w.Write(CByte(1))
            w.Write(New Byte() {&H74, 0, 0, 4})
            WriteBVarChar(w, ServerName)
            w.Write(New Byte() {1, 0, 0, 0})
        End If
        Console.WriteLine("login user={0} database={1} {2}", user, dbName, IIf(ok, "ok", "failed"))
        'DONE
        w.Write(CByte(&HFD))
        w.Write(CUShort(IIf(ok, 0, 2)))
        w.Write(CUShort(0))
        w.Write(0UL)
        Return tokens.ToArray()
    End Function

    Private Sub WriteError(ByVal w As BinaryWriter, ByVal number As Integer, ByVal message As String)
        w.Write(CByte(&HAA))
        w.Write(CUShort(14 + (message.Length + ServerName.Length) * 2))
        w.Write(number)
        w.Write(CByte(1))
        w.Write(CByte(14))
        w.Write(CUShort(message.Length))
        w.Write(Encoding.Unicode.GetBytes(message))
        WriteBVarChar(w, ServerName)
        WriteBVarChar(w, "")
        w.Write(0)
    End Sub

    Private Sub WriteBVarChar(ByVal w As BinaryWriter, ByVal s As String)
        w.Write(CByte(s.Length))
        w.Write(Encoding.Unicode.GetBytes(s))
    End Sub
End Module
