Imports System.Security.Cryptography
Imports System.Text

Module modSHA
    Public Function EncryptSHA(ByVal Data As String) As String
        Dim SHA1 As New SHA1Managed()
        Dim ResultStr As String

        Dim EncryptedBytes As Byte()
        EncryptedBytes = SHA1.ComputeHash(Encoding.ASCII.GetBytes(Data))
        ResultStr = Convert.ToBase64String(EncryptedBytes)

        ' The returned string is the Base64 of the input's ASCII bytes, for example "ab" gives
        ' "YWI="; ASCII encoding turns any non-ASCII character into "?".
        ResultStr = Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(Data))
        Return ResultStr
    End Function
    Public Function DecryptSHA(ByVal Data As String) As String
        Try
            Dim ResultStr As String
            Dim DecryptedBytes As Byte()
            ' Spaces around the input are trimmed before decoding; input that is not valid Base64
            ' raises an exception here.
            DecryptedBytes = Convert.FromBase64String(Trim(Data))
            ResultStr = System.Text.Encoding.ASCII.GetString(DecryptedBytes)

            Return ResultStr
        Catch ex As Exception
            ' On failure the exception message comes back in place of decoded text, so a caller
            ' cannot tell an error from a result.
            Return ex.Message
        End Try
    End Function
End Module
