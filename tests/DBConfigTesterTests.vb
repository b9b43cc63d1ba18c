''' <summary>
''' These tests register two connection entries under HKLM when each test class instance is
''' constructed, and delete them again in Dispose. The tests then drive frmMain and frmConfirm
''' through their controls, checking the listed entries and the shared DBInfo registry helpers. They
''' also check the connection result against a loopback SQL Server stub that runs as a separate mono
''' process.
''' </summary>
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' The trailing backslash lets entry names be appended directly to form subkey paths.
    ''' </summary>
    Private Const Root As String = "SOFTWARE\priralin.jp\"

    Public Sub New()
        'テスト用のエントリ: 正しいパスワードと誤ったパスワード
        WriteEntry("dbconfigtester_test_ok", "testpass")
        WriteEntry("dbconfigtester_test_ng", "wrongpass")
    End Sub

    ''' <summary>
    ''' Each entry gets a fresh 16-byte seed key and stores the password encrypted under that seed.
    ''' Server, port 14339, database testdb and user testuser match the arguments given to the stub,
    ''' so the two entries differ only in their password.
    ''' </summary>
    Private Sub WriteEntry(ByVal name As String, ByVal password As String)
        Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey(Root & name)
        Dim seed As String = Crypt.CreateKey(16)
        key.SetValue("DBServer", "127.0.0.1")
        key.SetValue("DBPort", "14339")
        key.SetValue("DBName", "testdb")
        key.SetValue("DBUser", "testuser")
        key.SetValue("DBEncryptedSeedKey", seed)
        key.SetValue("DBEncryptedPassword", Crypt.EncryptTripleDES(seed, password))
        key.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Registry.LocalMachine.DeleteSubKeyTree(Root & "dbconfigtester_test_ok")
        Registry.LocalMachine.DeleteSubKeyTree(Root & "dbconfigtester_test_ng")
    End Sub

    <Fact>
    Public Sub MainFormListsRegistryEntries()
        Dim main As New frmMain
        main.Show()
        Assert.True(main.cbList.Items.Contains("dbconfigtester_test_ok"))
        Assert.True(main.cbList.Items.Contains("dbconfigtester_test_ng"))
        main.Close()
    End Sub

    <Fact>
    Public Sub MissingKeyOrValueGivesEmpty()
        ' These cover both empty cases: a missing value under an existing key, and a key that does
        ' not exist at all.
        Assert.Equal("", DBInfo.getRegValue(Root & "dbconfigtester_test_ok", "DBMissing"))
        Assert.Equal("", DBInfo.getRegValue(Root & "dbconfigtester_missing", "DBPort"))
        Assert.Empty(DBInfo.getRegList(Root & "dbconfigtester_missing"))
    End Sub

    <Fact>
    Public Sub ProceedShowsConnectionResult()
        ' The stub's port, database, user and password match the values in the "ok" entry.
        Dim info As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServerStub.exe") & """ 14339 testdb testuser testpass")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Dim stub As Process = Process.Start(info)
        Try
            ' Waiting for the stub's "listening" line ensures it accepts connections before the
            ' form tries to connect.
            stub.StandardOutput.ReadLine()
            Dim ok As String() = Proceed("dbconfigtester_test_ok")
            ' The connection string carries the plain password, which shows it was decrypted with
            ' the seed stored beside it.
            Assert.Contains(";Password=testpass;", ok(0))
            Assert.Equal("接続中 ..." & vbCrLf & "接続成功" & vbCrLf, ok(1))
            Dim ng As String() = Proceed("dbconfigtester_test_ng")
            Assert.StartsWith("接続中 ..." & vbCrLf & "接続失敗", ng(1))
            Assert.Contains("Login failed for user 'testuser'.", ng(1))
        Finally
            ' Killing the stub ends its output, so ReadToEnd below can return. The stub prints one
            ' line beginning "login " for each LOGIN7 it handles.
            stub.Kill()
        End Try
        'Proceed 1 回につきログインは 1 回
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(stub.StandardOutput.ReadToEnd(), "login ").Count)
    End Sub

    '一覧で選んで Proceed を押し、frmConfirm の接続文字列と表示を返す
    Private Function Proceed(ByVal name As String) As String()
        ' onIdle is attached before the click, so it runs whenever the message loop goes idle
        ' during the click. It finds frmConfirm, waits until the message meets the condition
        ' below, then records both texts and closes the form. If that never happens, result stays
        ' Nothing.
        Dim main As New frmMain
        main.Show()
        main.cbList.SelectedItem = name
        Dim result As String() = Nothing
        Dim confirm As frmConfirm = Nothing
        Dim quiet As Stopwatch = Nothing
        '結果が出て 1 秒変わらなくなってから閉じる
        Dim onIdle As EventHandler =
            Sub()
                If confirm Is Nothing Then
                    confirm = Application.OpenForms.OfType(Of frmConfirm)().FirstOrDefault()
                    If confirm Is Nothing Then Return
                    quiet = Stopwatch.StartNew()
                    ' Every text change restarts the stopwatch, so the one-second quiet window
                    ' counts from the latest change.
                    AddHandler confirm.tbMessage.TextChanged, Sub() quiet.Restart()
                End If
                ' Requiring a line break before 接続 skips the opening "接続中 ..." line. For "接続中
                ' ...\r\n接続成功\r\n", only the second line matches.
                If quiet.ElapsedMilliseconds > 1000 AndAlso confirm.tbMessage.Text.Contains(vbCrLf & "接続") Then
                    result = {confirm.tbConnectionString.Text, confirm.tbMessage.Text}
                    confirm.Close()
                End If
            End Sub
        AddHandler Application.Idle, onIdle
        main.btProceed.PerformClick()
        ' Removing the handler keeps a later Proceed call from also running this closure with its
        ' stale form.
        RemoveHandler Application.Idle, onIdle
        main.Close()
        Return result
    End Function
End Class

Public Class CryptTests
    <Fact>
    Public Sub DecryptUndoesEncryptUnderCreatedKey()
        Dim key As String = Crypt.CreateKey(16)
        ' A 16-byte key comes back as exactly 32 uppercase hexadecimal characters.
        Assert.Matches("^[0-9A-F]{32}$", key)
        Assert.Equal("P@ss word", Crypt.DecryptTripleDES(key, Crypt.EncryptTripleDES(key, "P@ss word")))
    End Sub

End Class
