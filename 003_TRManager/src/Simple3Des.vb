Imports System.Security.Cryptography
Imports System.Text
Imports System.IO

Public NotInheritable Class Simple3Des
    Implements IDisposable

    Private TripleDes As New TripleDESCryptoServiceProvider

    Private Function TruncateHash(
   ByVal key As String,
   ByVal length As Integer) As Byte()

        Dim hash() As Byte
        Using sha1 As New SHA1CryptoServiceProvider

            ' Hash the key.
            Dim keyBytes() As Byte =
                System.Text.Encoding.UTF8.GetBytes(key)
            hash = sha1.ComputeHash(keyBytes)

            ' Truncate or pad the hash.
            ReDim Preserve hash(length - 1)
        End Using
        Return hash
    End Function

    Sub New(ByVal key As String)
        ' Initialize the crypto provider.
        TripleDes.Key = TruncateHash(key, TripleDes.KeySize \ 8)
        TripleDes.IV = TruncateHash("", TripleDes.BlockSize \ 8)
    End Sub

    Public Function EncryptData(
   ByVal plaintext As String) As String

        ' Convert the plaintext string to a byte array.
        Dim crypt As String = ""
        Try
            Dim plaintextBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(plaintext)

            ' Create the stream.
            Using ms As New System.IO.MemoryStream
                ' Create the encoder to write to the stream.
                Using encStream As New CryptoStream(ms,
                                                    TripleDes.CreateEncryptor(),
                                                    System.Security.Cryptography.CryptoStreamMode.Write)
                    ' Use the crypto stream to write the byte array to the stream.
                    encStream.Write(plaintextBytes, 0, plaintextBytes.Length)
                    encStream.FlushFinalBlock()

                    ' Convert the encrypted stream to a printable string.
                    crypt = Convert.ToBase64String(ms.ToArray)
                End Using
            End Using
        Catch

        End Try

        Return crypt
    End Function

    Public Function DecryptData(
   ByVal encryptedtext As String) As String

        Dim plaintext As String = ""
        Try
            ' Convert the encrypted text string to a byte array.
            Dim encryptedBytes() As Byte = Convert.FromBase64String(encryptedtext)

            ' Create the stream.
            Using ms As New System.IO.MemoryStream
                ' Create the decoder to write to the stream.
                Using decStream As New CryptoStream(ms,
                                                    TripleDes.CreateDecryptor(),
                                                    System.Security.Cryptography.CryptoStreamMode.Write)

                    ' Use the crypto stream to write the byte array to the stream.
                    decStream.Write(encryptedBytes, 0, encryptedBytes.Length)
                    decStream.FlushFinalBlock()

                    ' Convert the plaintext stream to a string.
                    plaintext = System.Text.Encoding.UTF8.GetString(ms.ToArray)
                End Using
            End Using
        Catch
            ' A wrong key or damaged text is the caller's to report; an empty result would pass
            ' for an empty file.
            Throw
        End Try
        Return plaintext
    End Function


#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls
    Private Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                TripleDes.Clear()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region
End Class
