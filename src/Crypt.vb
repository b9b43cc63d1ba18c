Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' &lt;omitted&gt;
''' </summary>
Public Class Crypt
    ''' <summary>
    ''' Hashes the ASCII bytes of the key text with MD5 to get a 16-byte key, which TripleDES
    ''' accepts as a two-part key. It then encrypts the ASCII bytes of the input in ECB mode with
    ''' the provider's default PKCS7 padding and returns the result as Base64. For example, a
    ''' 5-character input pads to one 8-byte block and yields 12 Base64 characters.
    ''' </summary>
    Public Shared Function EncryptTripleDES(ByVal sKey As String, ByVal sIn As String) As String
        'DES暗号サービスプロバイダの作成 
        Dim des As New TripleDESCryptoServiceProvider()

        '共通鍵を設定 
        'Keyプロパティは短縮があり得るため、MD5でハッシュを取る 
        des.Key = New MD5CryptoServiceProvider().ComputeHash( _
            System.Text.Encoding.ASCII.GetBytes(sKey))
        'ECBモードを使用 
        des.Mode = CipherMode.ECB
        'ICryptoTransformオブジェクトの作成 
        Dim encryptor As ICryptoTransform = des.CreateEncryptor()

        '文字列をバイト型配列に変換 
        Dim inData As Byte() = System.Text.Encoding.ASCII.GetBytes(sIn)

        '暗号化する 
        Dim outData As Byte() = encryptor.TransformFinalBlock(inData, 0, inData.Length)
        '文字列に変換して返す 
        Return Convert.ToBase64String(outData)
    End Function

    ''' <summary>
    ''' Mirrors EncryptTripleDES step for step, so it recovers the text only when given the same key
    ''' string. A different key may throw CryptographicException while removing padding, or may
    ''' return garbled text.
    ''' </summary>
    Public Shared Function DecryptTripleDES(ByVal sKey As String, ByVal sOut As String) As String
        'DES暗号サービスプロバイダの作成 
        Dim des As New TripleDESCryptoServiceProvider()

        '共通鍵を設定 
        'Keyプロパティは短縮があり得るため、MD5でハッシュを取る 
        des.Key = New MD5CryptoServiceProvider().ComputeHash( _
            System.Text.Encoding.ASCII.GetBytes(sKey))
        'ECBモードを使用 
        des.Mode = CipherMode.ECB
        'ICryptoTransformオブジェクトの作成 
        Dim decryptor As ICryptoTransform = des.CreateDecryptor()

        '文字列をバイト型配列に変換 
        Dim inData As Byte() = Convert.FromBase64String(sOut)

        '復号化する 
        Dim outData As Byte() = decryptor.TransformFinalBlock(inData, 0, inData.Length)
        '文字列に変換して返す 
        Return System.Text.Encoding.ASCII.GetString(outData)
    End Function

    ''' <summary>
    ''' Fills an array of the requested length with random bytes and hex-encodes it, so
    ''' CreateKey(16) returns a 32-character string.
    ''' </summary>
    Public Shared Function CreateKey(ByVal bytes As Integer) As String
        'RNGCryptoServiceProviderオブジェクトを作成 
        Dim rng As New RNGCryptoServiceProvider()
        '指定された長さのバイト配列を作成 
        Dim key(bytes - 1) As Byte
        '暗号学的に安全な乱数を取得 
        rng.GetBytes(key)

        '16進数表記の文字列に変換 
        Return BytesToHexString(key)
    End Function

    Private Shared Function BytesToHexString(ByVal bytes As Byte()) As String
        'バイト型配列を16進数表記の文字列に変換 
        Dim s As New StringBuilder(64)
        For i As Integer = 0 To bytes.Length - 1
            ' X2 gives two uppercase digits per byte, so 10 becomes 0A and the text is always
            ' twice as long as the byte count.
            s.Append(String.Format("{0:X2}", bytes(i)))
        Next

        Return s.ToString()
    End Function

End Class
