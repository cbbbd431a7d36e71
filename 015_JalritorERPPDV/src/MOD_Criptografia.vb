Imports System.Security.Cryptography
Imports System.IO

Public Class MOD_Criptografia
    ''' <summary>
    ''' One provider is shared by EncryptText and DecryptText, so text decrypts only with the Key
    ''' and IV set in the shared constructor.
    ''' </summary>
    Private Shared _cryptoProvider As New TripleDESCryptoServiceProvider

    Sub New()
    End Sub
    Shared Sub New()
        _cryptoProvider.Key = New Byte() {1, 2, 3, 4, 5, 6, 7, 8, _
            9, 10, 11, 12, 13, 14, 15, 16}
        ' TripleDES works on 8-byte blocks, so the IV is 8 bytes, while the key is 16 bytes.
        _cryptoProvider.IV = New Byte() {1, 2, 3, 4, 5, 6, 7, 8}
    End Sub

    Public Shared Function EncryptText(ByVal Text As String) As String
        Dim out As Byte()
        ' In VB, Nothing compares equal to String.Empty, so both come back unchanged.
        If Text = String.Empty Then Return Text

        Dim ms As MemoryStream = Nothing

        Dim tr As ICryptoTransform = _cryptoProvider.CreateEncryptor

        Try
            ms = New MemoryStream
            Dim cs As CryptoStream = Nothing
            Try
                cs = New CryptoStream(ms, tr, CryptoStreamMode.Write)
                Dim sw As StreamWriter = Nothing
                Try
                    ' StreamWriter writes UTF-8 by default, which matches the encoding DecryptText
                    ' uses.
                    sw = New StreamWriter(cs)
                    sw.Write(Text)
                    sw.Flush()
                    cs.FlushFinalBlock()
                    ms.Position = 0

                    ' ReDim takes an upper bound, so out holds ms.Length + 1 bytes. The Base64
                    ' result therefore ends with one extra zero byte after the ciphertext; for
                    ' example, 8 cipher bytes give a 9-byte array.
                    ReDim out(CInt(ms.Length))
                    ms.Read(out, 0, CInt(ms.Length))

                    Return Convert.ToBase64String(out, 0, out.Length)
                Finally
                    sw.Close()
                End Try
            Finally
                cs.Close()
            End Try
        Finally
            ms.Close()
        End Try

    End Function

    Public Shared Function DecryptText(ByVal Text As String) As String
        If Text = String.Empty Then Return Text
        Dim out As Byte()

        Dim ms As MemoryStream = Nothing
        Dim cs As CryptoStream = Nothing

        out = Convert.FromBase64String(Text)
        Try
            ms = New MemoryStream
            Try
                Dim tr As ICryptoTransform = _cryptoProvider.CreateDecryptor
                cs = New CryptoStream(ms, tr, CryptoStreamMode.Write)
                ' Writing Length - 1 bytes drops the trailing byte that EncryptText appends, so
                ' only the ciphertext is decrypted.
                cs.Write(out, 0, out.Length - 1)
                cs.FlushFinalBlock()
                ms.Position = 0
                Dim num As Integer = CType(ms.Length, Integer)
                ' An upper bound of num - 1 gives exactly num plaintext bytes.
                ReDim out(num - 1)
                ms.Read(out, 0, num)

                Dim descript As String = System.Text.Encoding.UTF8.GetString(out, 0, num)

                Return descript
            Finally
                cs.Close()
            End Try
        Finally
            ms.Close()
        End Try

    End Function
End Class
