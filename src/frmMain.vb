Imports Microsoft.Win32

Public Class frmMain
    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each item of the returned list is later appended to this same registry path, so the
        ' combo box selects which profile's subkey the six values are read from.
        Dim list As ArrayList = DBInfo.getRegList("SOFTWARE\priralin.jp\")
        cbList.DataSource = list
    End Sub

    Private Sub btProceed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btProceed.Click
        Dim infoDB As DBInfo
        Dim newForm As frmConfirm

        Dim strServer As String = DBInfo.getRegValue("SOFTWARE\priralin.jp\" & cbList.SelectedValue, "DBServer")
        Dim strPort As String = DBInfo.getRegValue("SOFTWARE\priralin.jp\" & cbList.SelectedValue, "DBPort")
        Dim strDBName As String = DBInfo.getRegValue("SOFTWARE\priralin.jp\" & cbList.SelectedValue, "DBName")
        Dim strUser As String = DBInfo.getRegValue("SOFTWARE\priralin.jp\" & cbList.SelectedValue, "DBUser")
        Dim strEncryptedSeedKey As String = DBInfo.getRegValue("SOFTWARE\priralin.jp\" & cbList.SelectedValue, "DBEncryptedSeedKey")
        Dim strEncryptedPassword As String = DBInfo.getRegValue("SOFTWARE\priralin.jp\" & cbList.SelectedValue, "DBEncryptedPassword")

        ' The stored seed key is the key text for DecryptTripleDES, so the password must have been
        ' encrypted by EncryptTripleDES with that same string.
        Dim password As String = Crypt.DecryptTripleDES(strEncryptedSeedKey, strEncryptedPassword)

        infoDB = New DBInfo("SOFTWARE\priralin.jp\" & cbList.SelectedValue, _
                            strServer, strPort, strDBName, strUser, _
                            strEncryptedPassword, strEncryptedPassword)

        newForm = New frmConfirm
        ' A nonempty port follows the server after a comma: server db1 and port 1433 give Data
        ' Source=db1,1433. The five-second Connect Timeout bounds how long frmConfirm waits on
        ' Open.
        newForm.tbConnectionString.Text = "Data Source=" & strServer & _
            CStr(IIf(strPort = "", "", "," & strPort)) & _
            ";Initial Catalog=" & strDBName & _
            ";User ID=" & strUser & _
            ";Password=" & password & _
            ";Connect Timeout=5;"

        ' The call is modal and returns once the user closes the form.
        newForm.ShowDialog()
    End Sub
End Class
