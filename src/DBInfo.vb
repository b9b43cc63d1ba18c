''' <summary>
''' Holds one database connection entry, made of a registry key name, server, port, database, user
''' and the encrypted seed key and password, and offers shared helpers that read keys under
''' HKEY_LOCAL_MACHINE. When a key or value is absent, the helpers give an empty result instead of
''' failing.
''' </summary>
Public Class DBInfo
    Private strRegKey As String
    Private strServer As String
    Private strPort As String
    Private strDBName As String
    Private strUser As String
    Private strEncryptedSeedKey As String
    Private strEncryptedPassword As String

    Public Sub New(ByVal sRegKey As String, ByVal sServer As String, ByVal sPort As String, _
                   ByVal sDBName As String, ByVal sUser As String, _
                   ByVal sEncryptedSeedKey As String, ByVal sEncryptedPassword As String)
        strRegKey = sRegKey
        strServer = sServer
        strPort = sPort
        strDBName = sDBName
        strUser = sUser
        strEncryptedSeedKey = sEncryptedSeedKey
        strEncryptedPassword = sEncryptedPassword
    End Sub

    ''' <summary>
    ''' Lists only the direct child key names of HKLM\sKey, without recursing. A key that cannot be
    ''' opened gives an empty list.
    ''' </summary>
    Public Shared Function getRegList(ByVal sKey As String) As ArrayList
        'HKLM\sKey のサブキー名の一覧
        Dim list As New ArrayList()
        Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey(sKey)
        If regKey Is Nothing Then Return list
        list.AddRange(regKey.GetSubKeyNames())
        regKey.Close()
        Return list
    End Function

    Public Shared Function getRegValue(ByVal sKey As String, ByVal sName As String) As String
        'キーまたは値がなければ空文字
        Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey(sKey)
        If regKey Is Nothing Then Return ""
        ' Passing "" as the default makes a missing value give "". CStr turns a DWORD value into
        ' its text, so 14339 stored as a number is returned as "14339".
        Dim value As Object = regKey.GetValue(sName, "")
        regKey.Close()
        Return CStr(value)
    End Function

End Class
