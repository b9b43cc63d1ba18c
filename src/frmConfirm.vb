''' <summary>
''' Tests whether the SQL Server connection string that the caller puts in the form's text box can
''' be opened, and reports the outcome in the message text box. Loading the form starts a thread
''' that runs CheckConnection, so the open, which may wait until the timeout, does not block the
''' window. On that thread the text box is read through Invoke and messages are appended through
''' Invoke. The direct branch runs only when CheckConnection is called on the UI thread.
''' </summary>
Public Class frmConfirm
    Private infoDB As DBInfo
    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

    Private Sub frmConfirm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim thread As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf Me.CheckConnection))
        thread.Start()
    End Sub

    Public Delegate Sub SetTextCallback(ByVal mText As String)
    Private Sub CheckConnection()
        '別スレッドからのコントロールアクセス
        If Me.tbMessage.InvokeRequired Then
            Dim SetText As New SetTextCallback(AddressOf Me.tbMessage.AppendText)
            ' The string is read through Invoke so that the text box is accessed on the UI thread.
            Dim connection As New SqlClient.SqlConnection(CStr(Me.Invoke(New Func(Of String)(Function() tbConnectionString.Text.Trim()))))
            Try
                Cursor.Current = Cursors.WaitCursor
                Me.Invoke(SetText, "接続中 ..." & vbCrLf)
                connection.Open()
                Me.Invoke(SetText, "接続成功" & vbCrLf)
            Catch ex As Exception
                '閉じられたフォームには表示しない
                If Me.IsHandleCreated Then Me.Invoke(SetText, "接続失敗" & vbCrLf & vbCrLf & _
                          "[エラーメッセージ]" & vbCrLf & _
                          ex.Message)
            Finally
                ' Close runs even when Open failed, and closing a connection that never opened
                ' does not throw.
                connection.Close()
                Cursor.Current = Cursors.Default
            End Try
            Exit Sub
        End If

        Dim directConnection As New SqlClient.SqlConnection(tbConnectionString.Text.Trim())
        Try
            Cursor.Current = Cursors.WaitCursor
            Me.tbMessage.Text = "接続中 ..." & vbCrLf
            directConnection.Open()
            Me.tbMessage.Text &= "接続成功"
        Catch ex As Exception
            Me.tbMessage.Text &= "接続失敗" & vbCrLf & vbCrLf & _
                          "[エラーメッセージ]" & vbCrLf & _
                          ex.Message
        Finally
            directConnection.Close()
            Cursor.Current = Cursors.Default
        End Try

    End Sub

End Class
