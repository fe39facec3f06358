Imports System.Text
Imports Org.BouncyCastle.Crypto.Digests

Namespace SHA3

    ''' <summary>
    ''' SHA3 digests of request texts, over BouncyCastle's Sha3Digest.
    ''' </summary>
    Public Class SHA3

        Public Enum SHA3Bitsize
            SHA512 = 512
        End Enum

        ''' <summary>
        ''' The digest of the text's UTF-8 bytes as upper-case hex.
        ''' </summary>
        Public Shared Function CalculateSHA3(ByVal text As String, ByVal bitsize As SHA3Bitsize) As String
            Dim digest As New Sha3Digest(CInt(bitsize))
            Dim data As Byte() = Encoding.UTF8.GetBytes(text)
            digest.BlockUpdate(data, 0, data.Length)
            Dim hash(digest.GetDigestSize() - 1) As Byte
            digest.DoFinal(hash, 0)
            Return BitConverter.ToString(hash).Replace("-", "")
        End Function
    End Class
End Namespace
