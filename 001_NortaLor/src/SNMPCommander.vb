Imports System.IO
Imports System.Text
Imports System.Threading
Imports X690

Namespace Global.SNMPLib

    ''' <summary>
    ''' SNMP v1 (RFC 1157) get, set and walk by MIB name over UDP port 161. Names resolve through
    ''' the TNET300 MIB next to the program. Each call leaves its outcome in SNMPResult (the value, or
    ''' the reason it failed), SNMPResultObject and, for a walk, SNMPWalkResults.
    ''' </summary>
    Public Class SNMPCommander

        ''' <summary>
        ''' How SNMPSet encodes its value. AutoDetect takes the type from the object's SYNTAX in the MIB.
        ''' </summary>
        Public Enum Type
            IntegerValue
            StringValue
            AutoDetect
        End Enum

        Private Const SNMP_PORT As Integer = 161
        Private Const TIMEOUT_MS As Integer = 3000
        Private Const MIB_FILE As String = "TNET300-MIB"

        Private Const PDU_GET As Byte = &HA0
        Private Const PDU_GETNEXT As Byte = &HA1
        Private Const PDU_SET As Byte = &HA3

        Private Shared ReadOnly ErrorNames() As String = {"noError", "tooBig", "noSuchName", "badValue", "readOnly", "genErr"}

        Private Shared mInstance As SNMPCommander

        Private mNameToOid As Dictionary(Of String, String)
        Private mOidToName As Dictionary(Of String, String)
        Private mSyntax As Dictionary(Of String, String)

        ' One request at a time: the reply and the results are shared by every caller.
        Private mLock As New Object
        Private mRequestId As Integer
        Private mReply As Byte()
        Private mReplyEvent As New AutoResetEvent(False)

        Public SNMPResult As String = ""
        Public SNMPResultObject As Object
        Public SNMPWalkResults As New List(Of String)

        ''' <summary>
        ''' The one shared commander; the MIB is read on first use.
        ''' </summary>
        Public Shared Function Instance() As SNMPCommander
            If mInstance Is Nothing Then
                mInstance = New SNMPCommander
            End If
            Return mInstance
        End Function

        Public Function SNMPGet(ByVal oidName As String, ByVal ip As String, ByVal community As String) As Boolean
            SyncLock mLock
                Dim oid As String = Resolve(oidName)
                If oid Is Nothing Then Return False
                Return Request(PDU_GET, oid, BER.Encode(&H5, New Byte() {}), ip, community, Nothing)
            End SyncLock
        End Function

        ''' <summary>
        ''' value is a String or an Integer; it is sent as an INTEGER or an OCTET STRING after type.
        ''' </summary>
        Public Function SNMPSet(ByVal oidName As String, ByVal ip As String, ByVal community As String, ByVal value As Object, ByVal type As SNMPCommander.Type) As Boolean
            SyncLock mLock
                Dim oid As String = Resolve(oidName)
                If oid Is Nothing Then Return False
                If type = SNMPCommander.Type.AutoDetect Then
                    type = SyntaxType(oidName)
                End If
                Dim encoded As Byte()
                If type = SNMPCommander.Type.IntegerValue Then
                    encoded = BER.EncodeInteger(Convert.ToInt64(value))
                Else
                    encoded = BER.Encode(&H4, Encoding.UTF8.GetBytes(CStr(value)))
                End If
                Return Request(PDU_SET, oid, encoded, ip, community, Nothing)
            End SyncLock
        End Function

        ''' <summary>
        ''' GetNext from the named object until a reply leaves its subtree or the agent reports the end
        ''' (noSuchName). Each row is "column.index: value".
        ''' </summary>
        Public Function SNMPWalk(ByVal oidName As String, ByVal ip As String, ByVal community As String) As Boolean
            SyncLock mLock
                SNMPWalkResults = New List(Of String)
                Dim root As String = Resolve(oidName)
                If root Is Nothing Then Return False
                Dim session As Global.NortaLor.UDPSession = StartSession()
                Try
                    Dim oid As String = root
                    Do
                        Dim nextOid As String = Nothing
                        If Not Exchange(session, PDU_GETNEXT, oid, BER.Encode(&H5, New Byte() {}), ip, community, nextOid) Then
                            ' noSuchName on GetNext is v1's end of the MIB.
                            Return SNMPResult.StartsWith("noSuchName")
                        End If
                        If Not nextOid.StartsWith(root & ".") Then Exit Do
                        SNMPWalkResults.Add(NameFor(nextOid) & ": " & SNMPResult)
                        oid = nextOid
                    Loop
                Finally
                    session.StopSession()
                End Try
                Return True
            End SyncLock
        End Function

        Private Function Request(ByVal pduType As Byte, ByVal oid As String, ByVal value As Byte(), ByVal ip As String, ByVal community As String, ByRef replyOid As String) As Boolean
            Dim session As Global.NortaLor.UDPSession = StartSession()
            Try
                Return Exchange(session, pduType, oid, value, ip, community, replyOid)
            Finally
                session.StopSession()
            End Try
        End Function

        Private Function StartSession() As Global.NortaLor.UDPSession
            Dim session As New Global.NortaLor.UDPSession
            session.StartSession(TIMEOUT_MS)
            session.Receiver = AddressOf OnReceive
            Return session
        End Function

        Private Sub OnReceive(ByVal rdata As Byte(), ByVal Address As String, ByVal Port As Integer)
            mReply = rdata
            mReplyEvent.Set()
        End Sub

        ''' <summary>
        ''' Sends one PDU with one varbind and waits for its response. On success SNMPResult and
        ''' SNMPResultObject hold the returned value and replyOid its OID; otherwise SNMPResult holds the reason.
        ''' </summary>
        Private Function Exchange(ByVal session As Global.NortaLor.UDPSession, ByVal pduType As Byte, ByVal oid As String, ByVal value As Byte(), ByVal ip As String, ByVal community As String, ByRef replyOid As String) As Boolean
            SNMPResultObject = Nothing
            mRequestId += 1
            Dim reqId As Integer = mRequestId
            Dim varbind As Byte() = BER.Constructed(&H30, BER.Constructed(&H30, BER.EncodeOid(oid), value))
            Dim pdu As Byte() = BER.Constructed(pduType, BER.EncodeInteger(reqId), BER.EncodeInteger(0), BER.EncodeInteger(0), varbind)
            Dim msg As Byte() = BER.Constructed(&H30, BER.EncodeInteger(0), BER.Encode(&H4, Encoding.UTF8.GetBytes(community)), pdu)

            mReplyEvent.Reset()
            session.SendData(msg, msg.Length, ip, SNMP_PORT)
            Dim deadline As DateTime = DateTime.Now.AddMilliseconds(TIMEOUT_MS + 1000)
            Do
                Dim left As Integer = CInt(Math.Max(0, (deadline - DateTime.Now).TotalMilliseconds))
                If Not mReplyEvent.WaitOne(left) OrElse mReply.Length = 0 Then
                    If Not IsNothing(session.LastError) AndAlso session.LastError.StartsWith("Send") Then
                        SNMPResult = session.LastError
                    Else
                        SNMPResult = "Timeout: no response from " & ip
                    End If
                    Return False
                End If
                Try
                    ' Message: version, community, response PDU (request-id, error-status, error-index, varbinds).
                    Dim pos As Integer = 0
                    Dim body As Byte() = BER.Read(mReply, pos).Content
                    pos = 0
                    BER.Read(body, pos)
                    BER.Read(body, pos)
                    Dim resp As Byte() = BER.Read(body, pos).Content
                    pos = 0
                    Dim rid As Long = BER.Decode(BER.Read(resp, pos))
                    If rid <> reqId Then Continue Do
                    Dim status As Long = BER.Decode(BER.Read(resp, pos))
                    Dim index As Long = BER.Decode(BER.Read(resp, pos))
                    If status <> 0 Then
                        SNMPResult = If(status < ErrorNames.Length, ErrorNames(status), "error " & status) & " (error index " & index & ")"
                        Return False
                    End If
                    Dim vbl As Byte() = BER.Read(resp, pos).Content
                    pos = 0
                    Dim vb As Byte() = BER.Read(vbl, pos).Content
                    pos = 0
                    replyOid = BER.Decode(BER.Read(vb, pos))
                    SNMPResultObject = BER.Decode(BER.Read(vb, pos))
                Catch ex As Exception
                    SNMPResult = "Bad response: " & ex.Message
                    Return False
                End Try
                SNMPResult = FormatValue(SNMPResultObject)
                Return True
            Loop
        End Function

        ''' <summary>
        ''' Numbers as their digits, strings as their text in double quotes.
        ''' </summary>
        Private Function FormatValue(ByVal v As Object) As String
            If v Is Nothing Then Return "NULL"
            If TypeOf v Is OctetString Then
                Return """" & Encoding.UTF8.GetString(CType(v, OctetString).octVal) & """"
            End If
            Return v.ToString()
        End Function

        ''' <summary>
        ''' Dotted name to dotted numbers: the last name in it, found in the MIB, followed by the
        ''' numbers after it ("enterprises.technovare.tnet300.system.80.0"). Nothing, with the reason
        ''' in SNMPResult, when that name is unknown.
        ''' </summary>
        Private Function Resolve(ByVal oidName As String) As String
            If Not LoadMib() Then Return Nothing
            Dim parts() As String = oidName.Split("."c)
            Dim i As Integer = parts.Length - 1
            While i >= 0 AndAlso parts(i).Length > 0 AndAlso Char.IsDigit(parts(i)(0))
                i -= 1
            End While
            If i < 0 OrElse Not mNameToOid.ContainsKey(parts(i)) Then
                SNMPResult = "Unknown OID name: " & oidName
                Return Nothing
            End If
            Dim oid As String = mNameToOid(parts(i))
            For j As Integer = i + 1 To parts.Length - 1
                oid &= "." & parts(j)
            Next
            Return oid
        End Function

        ''' <summary>
        ''' Dotted numbers back to the deepest MIB name over them plus the rest ("fileName.3").
        ''' </summary>
        Private Function NameFor(ByVal oid As String) As String
            Dim prefix As String = oid
            Dim rest As String = ""
            While prefix.Contains(".")
                If mOidToName.ContainsKey(prefix) Then Return mOidToName(prefix) & rest
                Dim cut As Integer = prefix.LastIndexOf("."c)
                rest = prefix.Substring(cut) & rest
                prefix = prefix.Substring(0, cut)
            End While
            Return oid
        End Function

        Private Function SyntaxType(ByVal oidName As String) As SNMPCommander.Type
            Dim parts() As String = oidName.Split("."c)
            For i As Integer = parts.Length - 1 To 0 Step -1
                Dim syntax As String = Nothing
                If mSyntax.TryGetValue(parts(i), syntax) Then
                    If syntax.Contains("INTEGER") OrElse syntax.Contains("Integer32") Then
                        Return SNMPCommander.Type.IntegerValue
                    End If
                    Exit For
                End If
            Next
            Return SNMPCommander.Type.StringValue
        End Function

        ''' <summary>
        ''' Reads the MIB next to the program once into the name tables, iso being 1 and enterprises 1.3.6.1.4.1.
        ''' </summary>
        Private Function LoadMib() As Boolean
            If Not IsNothing(mNameToOid) Then Return True
            Try
                Dim defs As List(Of RFC1157.Def) = RFC1157.MibReader.Read(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, MIB_FILE)))
                Dim byName As New Dictionary(Of String, RFC1157.Def)
                For Each d As RFC1157.Def In defs
                    If Not IsNothing(d.name) AndAlso Not IsNothing(d.oid) Then byName(d.name) = d
                Next
                Dim names As New Dictionary(Of String, String) From {{"iso", "1"}, {"enterprises", "1.3.6.1.4.1"}}
                Dim syntax As New Dictionary(Of String, String)
                For Each name As String In byName.Keys
                    OidOf(name, byName, names)
                    If Not IsNothing(byName(name).syntax) Then syntax(name) = byName(name).syntax
                Next
                mOidToName = New Dictionary(Of String, String)
                For Each kv As KeyValuePair(Of String, String) In names
                    mOidToName(kv.Value) = kv.Key
                Next
                mSyntax = syntax
                mNameToOid = names
                Return True
            Catch ex As Exception
                SNMPResult = "Cannot read " & MIB_FILE & ": " & ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' A definition's OID: its parent name's OID, then the numbers in its { } list.
        ''' </summary>
        Private Function OidOf(ByVal name As String, ByVal byName As Dictionary(Of String, RFC1157.Def), ByVal names As Dictionary(Of String, String)) As String
            If names.ContainsKey(name) Then Return names(name)
            If Not byName.ContainsKey(name) Then Throw New Exception("unknown parent " & name)
            Dim arcs As New List(Of String)
            Dim o As RFC1157.Oid = byName(name).oid
            Dim first As Boolean = True
            While Not IsNothing(o)
                Dim item As RFC1157.EnumItem = o.head
                If first AndAlso Not String.IsNullOrEmpty(item.name) AndAlso (names.ContainsKey(item.name) OrElse byName.ContainsKey(item.name)) Then
                    arcs.Add(OidOf(item.name, byName, names))
                Else
                    arcs.Add(item.val.ToString())
                End If
                first = False
                o = o.tail
            End While
            names(name) = String.Join(".", arcs)
            Return names(name)
        End Function

    End Class

End Namespace
