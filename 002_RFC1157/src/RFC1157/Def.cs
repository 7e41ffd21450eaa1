using Tools;
using System;
using System.Collections.Generic;
namespace RFC1157 {
/// <summary>
/// A definition that names an object identifier: `name ObjectType ::= { oid }`. type.help is the
/// definition's DESCRIPTION ("" if none) and syntax the name of the type its SYNTAX clause gives,
/// as written ("INTEGER", "OCTET STRING", "DisplayString"), or null when it has no SYNTAX clause.
/// oid lists the parts in order: a bare name gives EnumItem(name, 0) (only the first part may be
/// one, naming the parent), a bare number EnumItem(null, n) and `name(n)` EnumItem(name, n).
/// </summary>
public class Def : SYMBOL {
public string name;
public ObjectType type;
public Oid oid;
public string syntax;
public Def(Parser yyp, string n, ObjectType t, Oid o) : base((syntax)yyp) {
      name = n;
      type = t;
      oid = o;
    }
public override string yyname {get {return "Def";}}
public override int yynum {get {return 57;}}
}
/// <summary>A module that does not parse; the message names the line, the column and what was expected.</summary>
public class MibException : Exception {
public MibException(int line, int col, string s) : base("line " + line + ", column " + col + ": " + s) {}
}
public class MibReader {
/// <summary>Runs the lexer and the parser over a module's text and hands back its definitions.</summary>
public static List<Def> Read(string moduleText) {
      var lx = new tokens(new Errors());
      lx.Start(moduleText);
      return new syntax(lx).Mib();
    }
class Errors : ErrorHandler {
public Errors() : base(true) {}
public override void Error(int line, int col, string message) {
      throw new MibException(line, col, message);
    }
}
}
}
