/*
 * Checks the token kinds, values and positions the token set gives for short texts, read with the
 * same Start/Next loop the parser's constructor uses. Lex passes a throwing ErrorHandler, so a
 * character no rule matches fails the test rather than being skipped.
 */
using System.Collections.Generic;
using Tools;
using Xunit;

public class LexerTests {
  static List<TOKEN> Lex(string text) {
    var lx = new tokens(new ErrorHandler(true));
    lx.Start(text);
    var r = new List<TOKEN>();
    for (var t = lx.Next(); t != null; t = lx.Next()) r.Add(t);
    return r;
  }

  [Fact]
  public void KeywordsBeatNamesOfTheSameLength() {
    // The longest match wins, so OBJECT-TYPE is not read as OBJECT plus more, while DESCRIPTIONS,
    // one letter past DESCRIPTION, comes back as a name, as the last assert checks.
    var t = Lex("OBJECT-TYPE OBJECT OBJECTS OBJECT-GROUP MODULE-IDENTITY MAX-ACCESS LAST-UPDATED CONTACT-INFO "
      + "TEXTUAL-CONVENTION DISPLAY-HINT MANDATORY-GROUPS WRITE-SYNTAX TRAP-TYPE DESCRIPTIONS ::= .. |");
    Assert.Equal(new[] { "OBJECTATTRIBUTE", "OBJECT", "OBJECTS", "OBJECTATTRIBUTE", "NAMEDMODULE", "ACCESS",
      "LASTUPDATED", "CONTACTINFO", "CONVENTION", "DISPLAYHINT", "MANDATORYGROUPS", "WRITESYNTAX", "TRAP", "ID",
      "IS", "TO", "OR" }, t.ConvertAll(x => x.yyname));
    Assert.Equal("DESCRIPTIONS", ((ID)t[13]).id);
  }

  [Fact]
  public void NamesNumbersAndStringsCarryTheirValues() {
    var t = Lex("fileTypeIndex if-Index 42 4294967295 4294967296 -7 \"two\n  lines\" '7f'H {");
    Assert.IsType<ID_1>(t[0]);
    Assert.Equal("fileTypeIndex", ((ID)t[0]).id);
    Assert.Equal("if-Index", ((ID)t[1]).id);
    Assert.Equal(42u, ((UNSIGNED_1)t[2]).val);
    Assert.Equal(uint.MaxValue, ((UNSIGNED_1)t[3]).val);
    // 4294967296 is one past uint.MaxValue, so it must not come back as an UNSIGNED_1.
    Assert.IsNotType<UNSIGNED_1>(t[4]);
    Assert.Equal(-7, ((Integer_1)t[5]).val);
    Assert.Equal("two\n  lines", ((STRING_1)t[6]).val);
    Assert.Equal("'7f'H", t[7].yytext);
    Assert.Equal("{", t[8].yyname);
  }

  [Fact]
  public void CommentsRunToTheEndOfTheLine() {
    var t = Lex("a -- b ::= {\r\n  c--d\n------\ne");
    Assert.Equal(new[] { "a", "c", "e" }, t.ConvertAll(x => ((ID)x).id));
    Assert.Equal(2, t[1].yyline);
    Assert.Equal(3, t[1].yycol);
    Assert.Equal(4, t[2].yyline);
  }
}
