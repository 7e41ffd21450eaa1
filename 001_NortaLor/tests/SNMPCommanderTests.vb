Imports System.IO
Imports SNMPLib

''' <summary>
''' SNMPCommander against the second stand-in player of the lab (/tmp/tnet300-lab/players), run
''' inside the lab's tnet-loader namespace by test.sh.
''' </summary>
Public Class SNMPCommanderTests

    ''' <summary>
    ''' Prefix for every OID name in these tests. Each test appends a dotted path such as
    ''' "network.macAddress.0" to it.
    ''' </summary>
    Private Const Tnet As String = "enterprises.technovare.tnet300."

    Private Shared Function PlayerIP() As String
        ' Takes the second line (index 1) of the lab's players file, trimmed. This throws if the
        ' file has fewer than two lines.
        Return File.ReadAllLines("/tmp/tnet300-lab/players")(1).Trim()
    End Function

    <Fact>
    Public Sub GetMacAddressGivesOctetString()
        Dim sc As SNMPCommander = SNMPCommander.Instance()
        ' SNMPResult is passed as the assertion message, so a failed Get reports its reason. The
        ' assertions then read the outcome of the call just made from the commander's properties.
        Assert.True(sc.SNMPGet(Tnet & "network.macAddress.0", PlayerIP(), "public"), sc.SNMPResult)
        ' Compares the runtime type name, so the value has to come back as an X690.OctetString
        ' rather than text.
        Assert.Equal("X690.OctetString", sc.SNMPResultObject.GetType.ToString)
        ' The raw octVal bytes are written as two-digit hex pairs joined with "-".
        Assert.Equal("00-16-E8-00-00-02", HexEncoding.HexToStringWithDelimeter(sc.SNMPResultObject.octVal, "-"))
    End Sub

    <Fact>
    Public Sub SetStringThenGetGivesQuotedText()
        Dim sc As SNMPCommander = SNMPCommander.Instance()
        ' The Set and the Get use the same OID, so the Get reads back what was written. String
        ' results come back wrapped in double quotes, so T300%% is expected as "T300%%" with the
        ' percent signs unchanged.
        Assert.True(sc.SNMPSet(Tnet & "player.defaultStartupItem.0", PlayerIP(), "public", "T300%%", SNMPCommander.Type.StringValue), sc.SNMPResult)
        Assert.True(sc.SNMPGet(Tnet & "player.defaultStartupItem.0", PlayerIP(), "public"))
        Assert.Equal("""T300%%""", sc.SNMPResult)
    End Sub

    <Fact>
    Public Sub AutoDetectSendsIntegerForIntegerSyntax()
        ' configSave is INTEGER in the MIB; sent as a string the player refuses it.
        Dim sc As SNMPCommander = SNMPCommander.Instance()
        ' With AutoDetect the value type follows the OID's syntax. This passes only if "1" goes
        ' out as an integer, and integer results read back without quotes.
        Assert.True(sc.SNMPSet(Tnet & "system.configSave.0", PlayerIP(), "public", "1", SNMPCommander.Type.AutoDetect), sc.SNMPResult)
        Assert.Equal("1", sc.SNMPResult)
    End Sub

    <Fact>
    Public Sub NumberInNameResolvesUnderItsParent()
        Dim sc As SNMPCommander = SNMPCommander.Instance()
        ' "80" is a numeric component given where a name would be, after "system.". The expected
        ' result of two quote characters is an empty string in its quoted form.
        Assert.True(sc.SNMPGet(Tnet & "system.80.0", PlayerIP(), "public"), sc.SNMPResult)
        Assert.Equal("""""", sc.SNMPResult)
    End Sub

    <Fact>
    Public Sub WalkListsFileNamesAndSizes()
        Dim sc As SNMPCommander = SNMPCommander.Instance()
        Dim probe As String = "/tmp/tnet300-lab/p2/0/walkprobe.mp4"
        ' A VB array bound is the upper index, so New Byte(1233) writes 1234 bytes, the size the
        ' walk must report.
        File.WriteAllBytes(probe, New Byte(1233) {})
        Try
            ' Sets the file type index to 0 before walking the listing table.
            Assert.True(sc.SNMPSet(Tnet & "media.fileTypeIndex.0", PlayerIP(), "public", 0, SNMPCommander.Type.IntegerValue), sc.SNMPResult)
            Assert.True(sc.SNMPWalk(Tnet & "media.fileListingTable.dirListingEntry", PlayerIP(), "public"), sc.SNMPResult)
            Dim rows As List(Of String) = sc.SNMPWalkResults.ToList()
            ' Walk rows look like fileName.<index>: "name". The row for the probe file is found by
            ' its prefix and its quoted name.
            Dim row As String = rows.FirstOrDefault(Function(r) r.StartsWith("fileName.") And r.EndsWith(": ""walkprobe.mp4"""))
            Assert.True(row IsNot Nothing, String.Join(" | ", rows))
            ' "fileName" is 8 characters, so for the row fileName.7: "walkprobe.mp4" the substring
            ' is ".7". The expected row is then "fileSize.7: 1234".
            Assert.Contains("fileSize" & row.Substring(8, row.IndexOf(":"c) - 8) & ": 1234", rows)
        Finally
            ' The probe file is removed even when an assertion above fails.
            File.Delete(probe)
        End Try
    End Sub

    <Fact>
    Public Sub ErrorStatusIsTheReason()
        Dim sc As SNMPCommander = SNMPCommander.Instance()
        ' This Set must fail, and SNMPResult must then begin with the error status name.
        Assert.False(sc.SNMPSet(Tnet & "system.tnetVersion.0", PlayerIP(), "public", 5, SNMPCommander.Type.IntegerValue))
        Assert.StartsWith("noSuchName", sc.SNMPResult)
    End Sub

    <Fact>
    Public Sub WrongCommunityFailsWithinTimeout()
        ' The player drops a request with a wrong community unanswered.
        AssertTimesOut(PlayerIP(), "wrong")
    End Sub

    <Fact>
    Public Sub SilentAddressFailsWithinTimeout()
        ' .254 of the lab's network is no player.
        Dim ip As String = PlayerIP()
        ' Keeps everything up to the last dot and appends ".254", so w.x.y.z becomes w.x.y.254.
        AssertTimesOut(ip.Substring(0, ip.LastIndexOf("."c)) & ".254", "public")
    End Sub

    Private Shared Sub AssertTimesOut(ByVal ip As String, ByVal community As String)
        Dim sc As SNMPCommander = SNMPCommander.Instance()
        Dim sw As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Assert.False(sc.SNMPGet(Tnet & "system.tnetVersion.0", ip, community))
        ' The failing Get must return in under 6 seconds, so the commander's timeout must stay
        ' below that.
        Assert.True(sw.Elapsed.TotalSeconds < 6)
        ' On no answer, SNMPResult starts with "Timeout" rather than an error status.
        Assert.StartsWith("Timeout", sc.SNMPResult)
    End Sub

End Class
