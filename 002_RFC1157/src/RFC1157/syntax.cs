using Tools;
using System.Collections.Generic;
namespace RFC1157 {
/// <summary>
/// The parser, by recursive descent over the module's tokens. A definition's parts go on the stack
/// and the symbol classes take them from there, as in `ID ObjectType ::= { Oid }` for Def_1. What
/// makes no definition (IMPORTS, EXPORTS, MACRO definitions, type assignments, TEXTUAL-CONVENTION,
/// TRAP-TYPE) is checked for shape and passed over.
/// </summary>
public class syntax : Parser {
  readonly List<TOKEN> toks = new List<TOKEN>();
  readonly List<Def> defs = new List<Def>();
  int p;
  string type;
  /// <summary>The keywords that start a clause of a macro such as OBJECT-TYPE.</summary>
  static readonly HashSet<System.Type> clauses = new HashSet<System.Type> {
    typeof(SYNTAX), typeof(WRITESYNTAX), typeof(ACCESS), typeof(STATUS), typeof(DESCRIPTION),
    typeof(REFERENCE), typeof(UNITS), typeof(INDEX), typeof(AUGMENTS), typeof(DEFVAL),
    typeof(OBJECTS), typeof(NOTIFICATIONS), typeof(LASTUPDATED), typeof(ORGANIZATION),
    typeof(CONTACTINFO), typeof(REVISION), typeof(DISPLAYHINT), typeof(ENTERPRISE),
    typeof(VARIABLES), typeof(MODULE), typeof(MANDATORYGROUPS), typeof(GROUP), typeof(OBJECT) };
  public syntax(Lexer lx) {
    for (var t = lx.Next(); t != null; t = lx.Next()) toks.Add(t);
  }
  /// <summary>Every module in the text; the definitions in the order written.</summary>
  public List<Def> Mib() {
    do Module(); while (p < toks.Count);
    return defs;
  }
  void Module() {
    Expect<ID>("a module name");
    Expect<DEFINITIONS>("DEFINITIONS");
    Expect<IS>("'::='");
    Expect<BEGIN>("BEGIN");
    if (Is<EXPORTS>()) SkipList();
    if (Is<IMPORTS>()) SkipList();
    while (!Is<END>()) Assignment();
    p++;
  }
  void SkipList() {
    for (p++; !Lit(";"); p++)
      if (p >= toks.Count || Is<IS>() || Is<END>()) throw Fail("';'");
    p++;
  }
  void Assignment() {
    if (Is<MACRO>(1)) {
      p += 2;
      Expect<IS>("'::='");
      Expect<BEGIN>("BEGIN");
      for (; !Is<END>(); p++)
        if (p >= toks.Count) throw Fail("END");
      p++;
      return;
    }
    var id = Expect<ID>("a name or END");
    if (Is<IS>()) {
      p++;
      if (!Is<CONVENTION>()) { TypeName(); return; }
      p++;
      Body(true);
      Pop(1);
      return;
    }
    if (Is<TRAP>()) {
      p++;
      Body(false);
      Pop(1);
      Expect<IS>("'::='");
      Expect<UNSIGNED>("a trap number");
      return;
    }
    type = null;
    Push(id);
    if (Is<OBJECT>()) {
      p++;
      ExpectId("IDENTIFIER");
      Push(new ObjectType(this));
    } else if (Is<OBJECTATTRIBUTE>() || Is<NAMEDMODULE>()) {
      Push(Take());
      Body(false);
      Reduce(2, StackAt(1).m_value is NAMEDMODULE ? (SYMBOL)new ObjectType_2(this) : new ObjectType_1(this));
    } else throw Fail("OBJECT IDENTIFIER, a macro such as OBJECT-TYPE, or '::='");
    Push(Expect<IS>("'::='"));
    Push(ExpectLit("{"));
    Push(OidList());
    Push(ExpectLit("}"));
    var d = new Def_1(this);
    d.syntax = type;
    Pop(6);
    defs.Add(d);
  }
  /// <summary>
  /// The clauses up to '::=' (in a TEXTUAL-CONVENTION, up to SYNTAX, its last), each an Attrib,
  /// gathered into Attribs. Only the first DESCRIPTION gives text: later ones belong to REVISION,
  /// GROUP, OBJECT or VARIATION clauses. A SYNTAX that comes first is the definition's own.
  /// </summary>
  void Body(bool tc) {
    bool first = true, described = false;
    for (;;) {
      if (!tc && !first && Is<IS>()) return;
      if (p >= toks.Count || !clauses.Contains(toks[p].GetType()))
        throw Fail(tc ? "SYNTAX" : first ? "a clause such as SYNTAX" : "'::='");
      var k = Take();
      if (k is DESCRIPTION) {
        Push(k);
        if (!Is<STRING>()) throw Fail("a string");
        Push(Take());
        Reduce(2, described ? new Attrib(this) : new Attrib_1(this));
        described = true;
      } else {
        if (k is SYNTAX || k is WRITESYNTAX) {
          var n = TypeName();
          if (first && !tc) type = n;
        } else Values();
        Push(new Attrib(this));
      }
      Reduce(first ? 1 : 2, first ? (SYMBOL)new Attribs_1(this) : new Attribs_2(this));
      first = false;
      if (tc && k is SYNTAX) return;
    }
  }
  void Values() {
    while (Is<ID>() || Is<UNSIGNED>() || Is<Integer>() || Is<STRING>() || Lit("{") || Lit("("))
      if (Lit("{") || Lit("(")) Group(); else p++;
  }
  /// <summary>A type, its tag, named numbers and constraints passed over; gives its name as written.</summary>
  string TypeName() {
    if (Lit("[")) Group();
    if (Is<ID>() && (toks[p].yytext == "IMPLICIT" || toks[p].yytext == "EXPLICIT")) p++;
    string n;
    if (Is<SEQUENCE>()) {
      p++;
      if (Is<OF>()) { p++; return "SEQUENCE OF " + TypeName(); }
      n = "SEQUENCE";
      if (!Lit("{")) throw Fail("'{' or OF");
    } else if (Is<OBJECT>()) {
      p++;
      ExpectId("IDENTIFIER");
      n = "OBJECT IDENTIFIER";
    } else {
      n = Expect<ID>("a type").yytext;
      if (n == "OCTET" || n == "BIT") { ExpectId("STRING"); n += " STRING"; }
    }
    if (Lit("{")) Group();
    while (Lit("(")) Group();
    return n;
  }
  /// <summary>A bracketed group, nested ones included, up to its matching closing mark.</summary>
  void Group() {
    var open = Take().yytext;
    var close = open == "{" ? "}" : open == "(" ? ")" : "]";
    while (!Lit(close)) {
      if (p >= toks.Count || Is<IS>() || Is<END>() || Lit("}") || Lit(")") || Lit("]")) throw Fail("'" + close + "'");
      if (Lit("{") || Lit("(") || Lit("[")) Group(); else p++;
    }
    p++;
  }
  /// <summary>The parts of `{ parent n }` or `{ iso org(3) 6 }` up to the closing brace.</summary>
  Oid OidList() {
    EnumItem h;
    if (Is<UNSIGNED_1>()) h = new EnumItem(this, null, ((UNSIGNED)Take()).val);
    else {
      var n = Expect<ID>("a name or a number").id;
      uint v = 0;
      if (Lit("(")) {
        p++;
        v = Expect<UNSIGNED_1>("a number").val;
        ExpectLit(")");
      }
      h = new EnumItem(this, n, v);
    }
    return new Oid(this, h, Lit("}") ? null : OidList());
  }
  void Reduce(int n, SYMBOL s) {
    Pop(n);
    Push(s);
  }
  bool Is<T>(int k = 0) where T : TOKEN { return p + k < toks.Count && toks[p + k] is T; }
  bool Lit(string s) { return Is<TOKEN>() && toks[p].GetType() == typeof(TOKEN) && toks[p].yytext == s; }
  TOKEN Take() { return toks[p++]; }
  T Expect<T>(string what) where T : TOKEN {
    if (!Is<T>()) throw Fail(what);
    return (T)Take();
  }
  TOKEN ExpectLit(string s) {
    if (!Lit(s)) throw Fail("'" + s + "'");
    return Take();
  }
  void ExpectId(string word) {
    if (!Is<ID>() || toks[p].yytext != word) throw Fail(word);
    p++;
  }
  MibException Fail(string expected) {
    if (p < toks.Count)
      return new MibException(toks[p].yyline, toks[p].yycol, "expected " + expected + " but found '" + toks[p].yytext + "'");
    var last = toks.Count > 0 ? toks[toks.Count - 1] : null;
    return new MibException(last == null ? 1 : last.yyline, last == null ? 1 : last.yycol, "expected " + expected + " but the module ends");
  }
}
}
