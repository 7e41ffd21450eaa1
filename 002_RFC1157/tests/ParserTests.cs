/*
 * Runs whole SMIv1 and SMIv2 modules, malformed fragments and the installed Net-SNMP modules
 * through MibReader.Read, and checks each Def's name, OID parts, SYNTAX name and DESCRIPTION, and
 * the exact MibException messages. Parts flattens an Oid into "name:val" pairs, with "-" for a
 * bare number, so a parent reference reads "media:0".
 */
using System;
using System.IO;
using System.Linq;
using RFC1157;
using Xunit;

public class ParserTests {
  /// <summary>
  /// Besides its object definitions, V1 holds a MACRO definition, two type assignments and a
  /// TRAP-TYPE, none of which may yield a Def.
  /// </summary>
  const string V1 = @"TEST-V1-MIB DEFINITIONS ::= BEGIN
IMPORTS enterprises, OBJECT-TYPE FROM RFC1155-SMI
        DisplayString FROM RFC1213-MIB;
OBJECT-TYPE MACRO ::= BEGIN
    TYPE NOTATION ::= ""SYNTAX"" type(TYPE ObjectSyntax) ""ACCESS"" Access
    VALUE NOTATION ::= value (VALUE ObjectName)
    Access ::= ""read-only"" | ""read-write""
END
technovare OBJECT IDENTIFIER ::= { enterprises 9999 }
tnet300    OBJECT IDENTIFIER ::= { technovare 1 }
media      OBJECT IDENTIFIER ::= { tnet300 3 }
FileEntry ::= SEQUENCE { fileTypeIndex INTEGER, fileName DisplayString }
Gauge ::= [APPLICATION 2] IMPLICIT INTEGER (0..4294967295)
fileTypeIndex OBJECT-TYPE
    SYNTAX  INTEGER { text(1), binary(2) }
    ACCESS  read-only
    STATUS  mandatory
    DESCRIPTION
            ""The kind of file.
            Second line.""
    ::= { media 3 }
fileName OBJECT-TYPE
    SYNTAX  DisplayString (SIZE (0..255))
    ACCESS  read-write
    STATUS  mandatory
    ::= { media 4 }
fileTrap TRAP-TYPE
    ENTERPRISE technovare
    VARIABLES { fileName }
    DESCRIPTION ""A file changed.""
    ::= 1
internet OBJECT IDENTIFIER ::= { iso org(3) dod(6) 1 }
END
";

  /// <summary>
  /// V2 adds a REVISION whose DESCRIPTION follows the module's own, a TEXTUAL-CONVENTION that
  /// yields no Def, and a MODULE-COMPLIANCE whose second DESCRIPTION belongs to its OBJECT clause.
  /// </summary>
  const string V2 = @"TEST-V2-MIB DEFINITIONS ::= BEGIN
IMPORTS MODULE-IDENTITY, OBJECT-TYPE, NOTIFICATION-TYPE, Counter32, enterprises FROM SNMPv2-SMI
        TEXTUAL-CONVENTION FROM SNMPv2-TC
        OBJECT-GROUP, MODULE-COMPLIANCE FROM SNMPv2-CONF;
testMIB MODULE-IDENTITY
    LAST-UPDATED ""202401010000Z""
    ORGANIZATION ""Test""
    CONTACT-INFO ""nobody""
    DESCRIPTION  ""A module for the tests.""
    REVISION     ""202401010000Z""
    DESCRIPTION  ""First revision.""
    ::= { enterprises 9998 }
Percent ::= TEXTUAL-CONVENTION
    DISPLAY-HINT ""d""
    STATUS       current
    DESCRIPTION  ""A percentage.""
    SYNTAX       Integer32 (0..100)
testTable OBJECT-TYPE
    SYNTAX      SEQUENCE OF TestEntry
    MAX-ACCESS  not-accessible
    STATUS      current
    DESCRIPTION ""A table.""
    ::= { testMIB 1 }
testEntry OBJECT-TYPE
    SYNTAX      TestEntry
    MAX-ACCESS  not-accessible
    STATUS      current
    DESCRIPTION ""A row.""
    INDEX       { IMPLIED testName }
    ::= { testTable 1 }
TestEntry ::= SEQUENCE { testName OCTET STRING, testCount Counter32 }
testName OBJECT-TYPE
    SYNTAX      OCTET STRING (SIZE (1..32))
    MAX-ACCESS  read-create
    STATUS      current
    DESCRIPTION ""A name.""
    DEFVAL      { ''H }
    ::= { testEntry 1 }
testCount OBJECT-TYPE
    SYNTAX      Counter32
    UNITS       ""events""
    MAX-ACCESS  read-only
    STATUS      current
    DESCRIPTION ""A count.""
    ::= { testEntry 2 }
testEvent NOTIFICATION-TYPE
    OBJECTS     { testCount }
    STATUS      current
    DESCRIPTION ""Something happened.""
    ::= { testMIB 2 }
testCompliance MODULE-COMPLIANCE
    STATUS      current
    DESCRIPTION ""What to implement.""
    MODULE -- this module
    MANDATORY-GROUPS { testGroup }
    OBJECT      testName
    MIN-ACCESS  read-only
    DESCRIPTION ""Need not be writable.""
    ::= { testMIB 3 }
testGroup OBJECT-GROUP
    OBJECTS     { testName, testCount }
    STATUS      current
    DESCRIPTION ""The objects.""
    ::= { testMIB 4 }
END
";

  static string Parts(Oid o) {
    var s = "";
    for (; o != null; o = o.tail) s += " " + (o.head.name ?? "-") + ":" + o.head.val;
    return s.Trim();
  }

  [Fact]
  public void ReadsTheDefinitionsOfAnSmiV1Module() {
    var d = MibReader.Read(V1);
    // FileEntry, Gauge, fileTrap and the OBJECT-TYPE macro are passed over, so the six names keep
    // the order written.
    Assert.Equal(new[] { "technovare", "tnet300", "media", "fileTypeIndex", "fileName", "internet" }, d.Select(x => x.name));
    Assert.Equal("enterprises:0 -:9999", Parts(d[0].oid));
    Assert.Null(d[0].syntax);
    Assert.Equal("", d[0].type.help);
    Assert.Equal("media:0 -:3", Parts(d[3].oid));
    Assert.Equal("INTEGER", d[3].syntax);
    // The expected help keeps both lines, each ending in " \r\n", with the source indentation
    // gone.
    Assert.Equal("The kind of file. \r\nSecond line. \r\n", d[3].type.help);
    Assert.Equal("DisplayString", d[4].syntax);
    Assert.Equal("", d[4].type.help);
    Assert.Equal("iso:0 org:3 dod:6 -:1", Parts(d[5].oid));
  }

  [Fact]
  public void ReadsTheDefinitionsOfAnSmiV2Module() {
    var d = MibReader.Read(V2);
    Assert.Equal(new[] { "testMIB", "testTable", "testEntry", "testName", "testCount", "testEvent", "testCompliance", "testGroup" },
      d.Select(x => x.name));
    // Definitions with no SYNTAX clause give null; testTable's "SEQUENCE OF TestEntry" comes from
    // TypeName calling itself after OF.
    Assert.Equal(new[] { null, "SEQUENCE OF TestEntry", "TestEntry", "OCTET STRING", "Counter32", null, null, null },
      d.Select(x => x.syntax));
    // Only the first DESCRIPTION counts, so testCompliance gives "What to implement." and testMIB
    // not its revision text.
    Assert.Equal(new[] { "A module for the tests.", "A table.", "A row.", "A name.", "A count.", "Something happened.",
      "What to implement.", "The objects." }, d.Select(x => x.type.help.Split('\r')[0].Trim()));
    Assert.Equal("enterprises:0 -:9998", Parts(d[0].oid));
    Assert.Equal("testEntry:0 -:2", Parts(d[4].oid));
  }

  [Theory]
  [InlineData("x OBJECT IDENTIFIER ::= { enterprises 1\ny OBJECT IDENTIFIER ::= { x 1 }", "line 3, column 3: expected a name or a number but found 'OBJECT'")]
  [InlineData("x OBJECT-TYPE\n SYNTAX INTEGER\n DESCRIPTION \"d\"\n { enterprises 1 }", "line 5, column 2: expected '::=' but found '{'")]
  [InlineData("x OBJECT-TYPE\n SYNTAX INTEGER\n DESCRIPTION current\n ::= { y 1 }", "line 4, column 14: expected a string but found 'current'")]
  [InlineData("x OBJECT IDENTIFIER ::= { y 1 } #", "line 2, column 33: unexpected character '#'")]
  [InlineData("x OBJECT IDENTIFIER ::= { y 1 }", "line 2, column 31: expected a name or END but the module ends")]
  public void AMalformedModuleReportsWhereItFails(string body, string message) {
    var text = "M DEFINITIONS ::= BEGIN\n" + body + (message.Contains("module ends") ? "" : "\nEND");
    Assert.Equal(message, Assert.Throws<MibException>(() => MibReader.Read(text)).Message);
  }

  [Fact]
  public void ReadsEveryModuleNetSnmpShips() {
    // Reads a fixed Net-SNMP directory, so the test needs those files installed, and ToDictionary
    // reads every file there, so one that does not parse fails the whole test.
    var dir = "/usr/share/snmp/mibs";
    var all = Directory.GetFiles(dir).ToDictionary(Path.GetFileName, f => MibReader.Read(File.ReadAllText(f)));
    Assert.True(all.Count >= 13);
    Check(all["UCD-SNMP-MIB.txt"], "memTotalReal", "memory:0 -:5", "Integer32", "The total amount of real/physical memory installed");
    Check(all["UCD-SNMP-MIB.txt"], "ucdavis", "enterprises:0 -:2021", null, "This file defines the private UCD SNMP MIB extensions.");
    Check(all["NET-SNMP-AGENT-MIB.txt"], "nsCacheTimeout", "nsCacheEntry:0 -:2", "INTEGER", "The length of time (?in seconds) for which the data in");
    Check(all["UCD-DISKIO-MIB.txt"], "diskIODevice", "diskIOEntry:0 -:2", "DisplayString", "The name of the device we are counting/checking.");
  }

  /// <summary>
  /// Single demands exactly one Def with that name, and only the first line of its help is
  /// compared, trimmed.
  /// </summary>
  static void Check(System.Collections.Generic.List<Def> defs, string name, string oid, string syntax, string help) {
    var d = defs.Single(x => x.name == name);
    Assert.Equal(oid, Parts(d.oid));
    Assert.Equal(syntax, d.syntax);
    Assert.Equal(help, d.type.help.Split('\r')[0].Trim());
  }
}
