''' <summary>
''' Bytes as hex text.
''' </summary>
Public Class HexEncoding

    ''' <summary>
    ''' Two upper-case hex digits per byte joined by delimiter: {0, &amp;H16, &amp;HE8} with "-" gives "00-16-E8".
    ''' </summary>
    Public Shared Function HexToStringWithDelimeter(ByVal bytes As Byte(), ByVal delimiter As String) As String
        Return String.Join(delimiter, bytes.Select(Function(b) b.ToString("X2")))
    End Function

End Class
