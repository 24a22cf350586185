Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' The encryption that Trial and register use for the values they keep in the registry.
''' </summary>
Namespace Encryption

    ''' <summary>
    ''' Bytes, made from text (UTF-8) or from hex, and given back as either.
    ''' </summary>
    Public Class Data
        Friend Bytes() As Byte = {}

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String)
            Bytes = Encoding.UTF8.GetBytes(text)
        End Sub

        Friend Sub New(ByVal bytes() As Byte)
            Me.Bytes = bytes
        End Sub

        ''' <summary>Reads the bytes from hex text, two digits a byte.</summary>
        Public WriteOnly Property Hex() As String
            Set(ByVal value As String)
                Dim result(value.Length \ 2 - 1) As Byte
                For i As Integer = 0 To result.Length - 1
                    result(i) = Convert.ToByte(value.Substring(i * 2, 2), 16)
                Next
                Bytes = result
            End Set
        End Property

        Public Function ToHex() As String
            Return BitConverter.ToString(Bytes).Replace("-", "")
        End Function

        Public Overrides Function ToString() As String
            Return Encoding.UTF8.GetString(Bytes)
        End Function
    End Class

    ''' <summary>
    ''' Encrypts and decrypts Data with a symmetric algorithm. The key is brought to the smallest key
    ''' size the algorithm takes that holds it (zero-padded), or cut to the largest.
    ''' </summary>
    Public Class Symmetric
        Public Enum Provider
            Rijndael
        End Enum

        ' The fixed vector used when the default is asked for, so the same text and key always
        ' give the same result.
        Private Shared ReadOnly DefaultIV() As Byte = Encoding.ASCII.GetBytes("ToonIt-Default16")
        Private ReadOnly algorithm As SymmetricAlgorithm

        Public Sub New(ByVal provider As Provider, ByVal useDefaultInitializationVector As Boolean)
            algorithm = New RijndaelManaged()
            If useDefaultInitializationVector Then algorithm.IV = DefaultIV
        End Sub

        Public Function Encrypt(ByVal plain As Data, ByVal key As Data) As Data
            Return Transform(algorithm.CreateEncryptor(SizedKey(key), algorithm.IV), plain)
        End Function

        ''' <summary>Throws CryptographicException when the key or the data is wrong.</summary>
        Public Function Decrypt(ByVal encrypted As Data, ByVal key As Data) As Data
            Return Transform(algorithm.CreateDecryptor(SizedKey(key), algorithm.IV), encrypted)
        End Function

        Private Function SizedKey(ByVal key As Data) As Byte()
            Dim sizes As KeySizes = algorithm.LegalKeySizes(0)
            Dim size As Integer = sizes.MaxSize \ 8
            For bits As Integer = sizes.MinSize To sizes.MaxSize Step sizes.SkipSize
                If bits \ 8 >= key.Bytes.Length Then
                    size = bits \ 8
                    Exit For
                End If
            Next
            Dim sized(size - 1) As Byte
            Array.Copy(key.Bytes, sized, Math.Min(size, key.Bytes.Length))
            Return sized
        End Function

        Private Shared Function Transform(ByVal transformer As ICryptoTransform, ByVal input As Data) As Data
            Using transformer
                Return New Data(transformer.TransformFinalBlock(input.Bytes, 0, input.Bytes.Length))
            End Using
        End Function
    End Class

    ''' <summary>
    ''' A hash algorithm chosen by its provider.
    ''' </summary>
    Public Class Hash
        Public Enum Provider
            SHA512
        End Enum

        Private ReadOnly algorithm As Provider

        Public Sub New(ByVal provider As Provider)
            algorithm = provider
        End Sub
    End Class
End Namespace
