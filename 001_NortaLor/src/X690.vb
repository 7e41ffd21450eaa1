Namespace Global.X690

    ''' <summary>
    ''' An OCTET STRING value as it came off the wire.
    ''' </summary>
    Public Class OctetString
        Public octVal As Byte()

        Public Sub New(ByVal bytes As Byte())
            octVal = bytes
        End Sub
    End Class

    ''' <summary>
    ''' One TLV as read by BER.Read: the tag byte and the content octets.
    ''' </summary>
    Public Class TLV
        Public Tag As Byte
        Public Content As Byte()
    End Class

    ''' <summary>
    ''' The few Basic Encoding Rules (X.690) pieces SNMP v1 needs: definite lengths, one-byte tags.
    ''' </summary>
    Public Class BER

        ''' <summary>
        ''' Tag byte, length octets and the content.
        ''' </summary>
        Public Shared Function Encode(ByVal tag As Byte, ByVal content As Byte()) As Byte()
            Dim out As New List(Of Byte)
            out.Add(tag)
            If content.Length < 128 Then
                out.Add(CByte(content.Length))
            Else
                Dim len As New List(Of Byte)
                Dim n As Integer = content.Length
                While n > 0
                    len.Insert(0, CByte(n And &HFF))
                    n >>= 8
                End While
                out.Add(CByte(&H80 Or len.Count))
                out.AddRange(len)
            End If
            out.AddRange(content)
            Return out.ToArray()
        End Function

        ''' <summary>
        ''' Concatenates the already encoded items under a constructed tag (&amp;H30 SEQUENCE, the PDUs).
        ''' </summary>
        Public Shared Function Constructed(ByVal tag As Byte, ByVal ParamArray items As Byte()()) As Byte()
            Dim all As New List(Of Byte)
            For Each it As Byte() In items
                all.AddRange(it)
            Next
            Return Encode(tag, all.ToArray())
        End Function

        ''' <summary>
        ''' INTEGER in the fewest two's complement octets.
        ''' </summary>
        Public Shared Function EncodeInteger(ByVal value As Long) As Byte()
            Dim b As New List(Of Byte)
            Do
                b.Insert(0, CByte(value And &HFF))
                value >>= 8
            Loop Until (value = 0 And (b(0) And &H80) = 0) Or (value = -1 And (b(0) And &H80) <> 0)
            Return Encode(&H2, b.ToArray())
        End Function

        ''' <summary>
        ''' OBJECT IDENTIFIER from dotted numbers: the first two arcs share one subidentifier, each in base 128.
        ''' </summary>
        Public Shared Function EncodeOid(ByVal oid As String) As Byte()
            Dim arcs() As String = oid.Split("."c)
            Dim b As New List(Of Byte)
            Dim first As Long = 40L * Long.Parse(arcs(0)) + Long.Parse(arcs(1))
            Dim subs As New List(Of Long) From {first}
            For i As Integer = 2 To arcs.Length - 1
                subs.Add(Long.Parse(arcs(i)))
            Next
            For Each v As Long In subs
                Dim part As New List(Of Byte) From {CByte(v And &H7F)}
                v >>= 7
                While v > 0
                    part.Insert(0, CByte((v And &H7F) Or &H80))
                    v >>= 7
                End While
                b.AddRange(part)
            Next
            Return Encode(&H6, b.ToArray())
        End Function

        ''' <summary>
        ''' Reads the TLV at pos and moves pos past it.
        ''' </summary>
        Public Shared Function Read(ByVal data As Byte(), ByRef pos As Integer) As TLV
            Dim t As New TLV
            t.Tag = data(pos)
            Dim len As Integer = data(pos + 1)
            pos += 2
            If len >= 128 Then
                Dim n As Integer = len And &H7F
                len = 0
                For i As Integer = 1 To n
                    len = (len << 8) Or data(pos)
                    pos += 1
                Next
            End If
            t.Content = New Byte(len - 1) {}
            Array.Copy(data, pos, t.Content, 0, len)
            pos += len
            Return t
        End Function

        ''' <summary>
        ''' The value of a TLV: INTEGER as Long; Counter, Gauge and TimeTicks as unsigned Long;
        ''' IpAddress as dotted text; OCTET STRING as OctetString; OBJECT IDENTIFIER as dotted text;
        ''' NULL and anything else as Nothing.
        ''' </summary>
        Public Shared Function Decode(ByVal t As TLV) As Object
            Select Case t.Tag
                Case &H2
                    Dim v As Long = If(t.Content.Length > 0 AndAlso (t.Content(0) And &H80) <> 0, -1L, 0L)
                    For Each c As Byte In t.Content
                        v = (v << 8) Or c
                    Next
                    Return v
                Case &H41, &H42, &H43
                    Dim v As Long = 0
                    For Each c As Byte In t.Content
                        v = (v << 8) Or c
                    Next
                    Return v
                Case &H40
                    Return String.Join(".", t.Content.Select(Function(c) c.ToString()))
                Case &H4
                    Return New OctetString(t.Content)
                Case &H6
                    Return DecodeOid(t.Content)
                Case Else
                    Return Nothing
            End Select
        End Function

        Private Shared Function DecodeOid(ByVal c As Byte()) As String
            Dim arcs As New List(Of Long)
            Dim v As Long = 0
            For Each b As Byte In c
                v = (v << 7) Or (b And &H7F)
                If (b And &H80) = 0 Then
                    If arcs.Count = 0 Then
                        arcs.Add(Math.Min(v \ 40, 2))
                        arcs.Add(v - 40 * arcs(0))
                    Else
                        arcs.Add(v)
                    End If
                    v = 0
                End If
            Next
            Return String.Join(".", arcs)
        End Function

    End Class

End Namespace
