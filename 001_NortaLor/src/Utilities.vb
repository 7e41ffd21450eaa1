' Shared helpers for turning byte arrays into ASCII, hex or mixed text, and for moving DataSets to
' and from XML strings. They also check IPv4 and port text, return the application base directory,
' and format byte counts as KB, MB, GB or TB. The XML and validation helpers report failure
' through their return value (Nothing, an empty string or False) instead of throwing. The DataSet
' helpers set no XmlResolver, so references to outside resources in the XML are not fetched.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml

Public Class Utilities

    Public Shared Function BinaryDataToString() As String

    End Function

    ''' <summary>
    ''' ASCIIEncoding replaces each character above code 127 with "?", so "é" becomes byte 63.
    ''' </summary>
    Public Shared Function StringToByteArray(ByVal str As String) As Byte()
        Dim enc As New System.Text.ASCIIEncoding()
        Return enc.GetBytes(str)
    End Function

    ''' <summary>
    ''' Bytes above 127 decode as "?"; an empty array gives an empty string.
    ''' </summary>
    Public Shared Function ByteArrayToString(ByVal dBytes As Byte()) As String
        Dim enc As New System.Text.ASCIIEncoding()

        Return enc.GetString(dBytes)
    End Function

    ''' <summary>
    ''' Each byte becomes two upper-case hex digits, "h" and a space, so {10, 255} gives "0Ah FFh "
    ''' with a trailing space.
    ''' </summary>
    Shared Function ByteArrayToHexString(ByVal byteArray As Byte()) As String
        Dim hexString = New StringBuilder()

        For i As Integer = 0 To byteArray.Length - 1
            hexString.Append(byteArray(i).ToString("X2") + "h ")
        Next

        Return hexString.ToString()
    End Function

    ''' <summary>
    ''' Bytes below decimal 32 or above 126 print as "XXh "; the rest print as their character with
    ''' no separator, so {72, 10, 105} gives "H0Ah i".
    ''' </summary>
    Shared Function ByteArrayToMixedHexAscii(ByVal byteArray As Byte()) As String
        Dim hexString = New StringBuilder()

        For i As Integer = 0 To byteArray.Length - 1
            If (byteArray(i) < 32 Or byteArray(i) > 126) Then
                hexString.Append(byteArray(i).ToString("X2") + "h ")
            Else
                hexString.Append(Chr(byteArray(i)))
            End If
        Next

        Return hexString.ToString()
    End Function

    ''' <summary>
    ''' Unlike its neighbours this needs an instance; an empty string returns True, and the first
    ''' character code above 127 returns False.
    ''' </summary>
    Public Function IsAscii(ByVal str As String) As Boolean
        Dim chs As Char() = str.ToCharArray()
        Dim ch As Char

        For Each ch In chs
            If AscW(ch) > 127 Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Builds a new DataSet from the XML text, letting ReadXml infer tables when no schema is
    ''' inline; malformed XML or any other exception returns Nothing.
    ''' </summary>
    Public Shared Function ConvertXMLToDataSet(ByVal xmlData As String) As DataSet
        Try
            Dim stream As StringReader = Nothing
            Dim xmlReader As XmlTextReader = Nothing

            Dim xmlDS As New DataSet()

            stream = New StringReader(xmlData)
            ' Load the XmlTextReader from the stream
            xmlReader = New XmlTextReader(stream)
            xmlReader.XmlResolver = Nothing

            xmlDS.ReadXml(xmlReader)

            xmlReader.Close()

            Return xmlDS
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes the DataSet as UTF-16 into memory, then decodes those bytes with UnicodeEncoding so
    ''' both sides use the same encoding; any exception returns String.Empty.
    ''' </summary>
    Public Shared Function ConvertDataSetToXML(ByVal xmlDS As DataSet) As String
        Try
            Dim stream As MemoryStream = Nothing
            Dim xmlTextWriter As XmlTextWriter = Nothing

            stream = New MemoryStream()

            xmlTextWriter = New XmlTextWriter(stream, System.Text.Encoding.Unicode)

            xmlDS.WriteXml(xmlTextWriter)

            Dim arr As Byte() = Nothing
            ' The array is sized from the stream length and filled after rewinding to the start,
            ' so it holds exactly what the writer put in the stream.
            Dim count As Integer = stream.Length
            arr = New Byte(count - 1) {}
            stream.Seek(0, SeekOrigin.Begin)

            ' Copy stream contents in byte array
            stream.Read(arr, 0, count)

            Dim utf As New UnicodeEncoding()

            xmlTextWriter.Close()

            Return utf.GetString(arr).Trim()
        Catch
            Return String.Empty
        End Try
    End Function

    Public Shared Function ValidateIPAddress(ByVal str As String) As Boolean

        Dim ipRegex As String = "^\s*(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\." & _
                                "(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\." & _
                                "(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\." & _
                                "(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\s*$"
        ' https://stackoverflow.com/questions/11095065/split-comma-separated-string-to-get-valid-ip-addresses
        Dim m As Match = Regex.Match(str, ipRegex)
        If Not m.Success Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Shared Function ValidatePort(ByVal portstr As String) As Boolean
        ' Only the first character is tested as a digit. Text that is not a whole Integer after a
        ' leading digit returns False.
        If Char.IsDigit(portstr) Then
            Dim p As Integer

            If Not Integer.TryParse(portstr, p) Then Return False

            ' Accepts 1 to 65535 only: "80" passes, "0" and "65536" fail.
            If p > 65535 Or p < 1 Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function

    Public Shared Function App_Path() As String
        Return System.AppDomain.CurrentDomain.BaseDirectory
    End Function

    ''' <summary>
    ''' ClearTable runs before the Try, so the caller's DataSet is emptied even when parsing then
    ''' fails, leaving it empty or partly loaded with False returned; a null ds throws to the caller
    ''' instead.
    ''' </summary>
    Public Shared Function WriteXMLToDataSet(ByVal xmlData As String, ByRef ds As DataSet) As Boolean

        ClearTable(ds)

        Try
            Dim stream As StringReader
            Dim xmlReader As XmlTextReader


            stream = New StringReader(xmlData)

            ' Load the XmlTextReader from the stream

            xmlReader = New XmlTextReader(stream)
            xmlReader.XmlResolver = Nothing


            ds.ReadXml(xmlReader)

            xmlReader.Close()

            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Only DataException is caught and logged; any other exception reaches the caller.
    ''' </summary>
    Public Shared Sub ClearTable(ByVal ds As DataSet)
        Try
            ds.Clear()
        Catch e As DataException
            Console.WriteLine("Exception of type {0} occurred.", e.GetType.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Divides until three significant digits remain, then places the point by digit count:
    ''' 1,500,000,000 \ 10^7 = 150 gives "1.50 GB", 12,345 \ 10 = 1234 gives "12.3 KB", 123,456 \ 10
    ''' = 12345 gives "123 KB".
    ''' </summary>
    Public Shared Function FormatBigNumber(ByVal number As Long) As String
        Dim l As Long
        Dim s As String = ""

        l = number
        ' Thresholds are powers of 1000, not 1024; values below 1000, negatives included, print as
        ' "n bytes".
        Select Case l
            Case Is >= 1000000000000
                ' 10 ^ 10 is a Double, and \ converts both operands to Long, so the quotient is a
                ' whole number before it becomes text.
                s = l \ (10 ^ 10)

                ' Five digits mean 100–999 of the unit, shown without a decimal; four digits mean
                ' 10.0–99.9; three digits give 1.00–9.99.
                If s.Length = 5 Then
                    s = s.Substring(0, 3)
                ElseIf s.Length = 4 Then
                    s = s.Substring(0, 3)
                    s = s.Insert(2, ".")
                Else
                    s = s.Insert(1, ".")

                End If
                s = s & " TB"
            Case Is >= 1000000000 'GB
                s = l \ (10 ^ 7)

                If s.Length = 5 Then
                    s = s.Substring(0, 3)
                ElseIf s.Length = 4 Then
                    s = s.Substring(0, 3)
                    s = s.Insert(2, ".")
                Else
                    s = s.Insert(1, ".")

                End If
                s = s & " GB"
            Case Is >= 1000000 'MB
                s = l \ (10 ^ 4)

                If s.Length = 5 Then
                    s = s.Substring(0, 3)
                ElseIf s.Length = 4 Then
                    s = s.Substring(0, 3)
                    s = s.Insert(2, ".")
                Else
                    s = s.Insert(1, ".")

                End If
                s = s & " MB"
            Case Is >= 1000 'KB
                s = l \ (10 ^ 1)

                If s.Length = 5 Then
                    s = s.Substring(0, 3)
                ElseIf s.Length = 4 Then
                    s = s.Substring(0, 3)
                    s = s.Insert(2, ".")
                Else
                    s = s.Insert(1, ".")

                End If
                s = s & " KB"
            Case Else
                s = l & " bytes"
        End Select
        Return s
    End Function

End Class
