''' <summary>
''' The product key of a customer: a hash of the customer's e-mail address and the product id,
''' written as upper-case hex. Only the key a customer was given matches it.
''' </summary>
Public Class SoftwareLock

    ''' <summary>
    ''' The hash the key is made with; each is the name of a .NET hash algorithm.
    ''' </summary>
    Public Enum HashAlgorithms
        MD5
        SHA1
        SHA256
    End Enum

    Public Property CustomerEmail As String
    Public Property ProductId As String
    Public Property HashAlgorithm As HashAlgorithms = HashAlgorithms.SHA1

    ''' <summary>
    ''' The key for CustomerEmail and ProductId, made fresh on each read.
    ''' </summary>
    Public ReadOnly Property SerialKey() As String
        Get
            Using hasher As System.Security.Cryptography.HashAlgorithm = System.Security.Cryptography.HashAlgorithm.Create(HashAlgorithm.ToString())
                Dim hash As Byte() = hasher.ComputeHash(System.Text.Encoding.UTF8.GetBytes(CustomerEmail & ProductId))
                Return BitConverter.ToString(hash).Replace("-", "")
            End Using
        End Get
    End Property

End Class
