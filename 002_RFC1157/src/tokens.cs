/*
 * Declares the token classes the lexer produces: each TOKEN subclass returns a fixed name and
 * number through yyname and yynum, and most are bare keywords or punctuation. Four of them carry a
 * value field: ID, UNSIGNED, Integer and STRING. Their _1 subclasses fill that field from the
 * matched yytext in the constructor, while the plain classes leave it at its default. The tokens
 * class at the end ties this token set to the yytokens rule list as a Lexer.
 */
using Tools;
using System;

/// <summary>
/// Filled only by ID_1; a plain ID built by ID_factory keeps id null.
/// </summary>
public class ID : TOKEN {public string id;
  public override string yyname {get {return "ID";}}
  public override int yynum {get {return 3;}}
  public ID (Lexer yyl) : base(yyl) {}
}
/// <summary>
/// UNSIGNED_1 sets val by parsing. A plain UNSIGNED, made for digit runs too long for the bounded
/// pattern, keeps val at 0 and holds its digits only in yytext.
/// </summary>
public class UNSIGNED : TOKEN {public uint val;
  public override string yyname {get {return "UNSIGNED";}}
  public override int yynum {get {return 4;}}
  public UNSIGNED (Lexer yyl) : base(yyl) {}
}
/// <summary>
/// Integer_1 fills val. A plain Integer, made for a minus sign followed by ten or more digits,
/// keeps val at 0.
/// </summary>
public class Integer : TOKEN {public int val;
  public override string yyname {get {return "Integer";}}
  public override int yynum {get {return 5;}}
  public Integer (Lexer yyl) : base(yyl) {}
}
/// <summary>
/// STRING_1 copies yytext into val. STRING tokens that STRING_factory builds for hex or bit
/// literals leave val null, so code that needs their text reads yytext, as Attrib_1 does.
/// </summary>
public class STRING : TOKEN {public string val;
  public override string yyname {get {return "STRING";}}
  public override int yynum {get {return 6;}}
  public STRING (Lexer yyl) : base(yyl) {}
}
public class DEFINITIONS : TOKEN {
  public override string yyname {get {return "DEFINITIONS";}}
  public override int yynum {get {return 7;}}
  public DEFINITIONS (Lexer yyl) : base(yyl) {}
}
public class BEGIN : TOKEN {
  public override string yyname {get {return "BEGIN";}}
  public override int yynum {get {return 8;}}
  public BEGIN (Lexer yyl) : base(yyl) {}
}
public class END : TOKEN {
  public override string yyname {get {return "END";}}
  public override int yynum {get {return 9;}}
  public END (Lexer yyl) : base(yyl) {}
}
public class IMPORTS : TOKEN {
  public override string yyname {get {return "IMPORTS";}}
  public override int yynum {get {return 10;}}
  public IMPORTS (Lexer yyl) : base(yyl) {}
}
public class EXPORTS : TOKEN {
  public override string yyname {get {return "EXPORTS";}}
  public override int yynum {get {return 11;}}
  public EXPORTS (Lexer yyl) : base(yyl) {}
}
public class FROM : TOKEN {
  public override string yyname {get {return "FROM";}}
  public override int yynum {get {return 12;}}
  public FROM (Lexer yyl) : base(yyl) {}
}
public class OBJECT : TOKEN {
  public override string yyname {get {return "OBJECT";}}
  public override int yynum {get {return 13;}}
  public OBJECT (Lexer yyl) : base(yyl) {}
}
/// <summary>
/// Built from the TRAP-TYPE spelling.
/// </summary>
public class TRAP : TOKEN {
  public override string yyname {get {return "TRAP";}}
  public override int yynum {get {return 14;}}
  public TRAP (Lexer yyl) : base(yyl) {}
}
/// <summary>
/// Built from the TEXTUAL-CONVENTION spelling.
/// </summary>
public class CONVENTION : TOKEN {
  public override string yyname {get {return "CONVENTION";}}
  public override int yynum {get {return 15;}}
  public CONVENTION (Lexer yyl) : base(yyl) {}
}
public class DESCRIPTION : TOKEN {
  public override string yyname {get {return "DESCRIPTION";}}
  public override int yynum {get {return 16;}}
  public DESCRIPTION (Lexer yyl) : base(yyl) {}
}
public class SIZE : TOKEN {
  public override string yyname {get {return "SIZE";}}
  public override int yynum {get {return 17;}}
  public SIZE (Lexer yyl) : base(yyl) {}
}
public class STATUS : TOKEN {
  public override string yyname {get {return "STATUS";}}
  public override int yynum {get {return 18;}}
  public STATUS (Lexer yyl) : base(yyl) {}
}
public class SYNTAX : TOKEN {
  public override string yyname {get {return "SYNTAX";}}
  public override int yynum {get {return 19;}}
  public SYNTAX (Lexer yyl) : base(yyl) {}
}
/// <summary>
/// One token covers ACCESS, MAX-ACCESS and MIN-ACCESS, so the token class alone does not tell the
/// three apart.
/// </summary>
public class ACCESS : TOKEN {
  public override string yyname {get {return "ACCESS";}}
  public override int yynum {get {return 20;}}
  public ACCESS (Lexer yyl) : base(yyl) {}
}
public class SEQUENCE : TOKEN {
  public override string yyname {get {return "SEQUENCE";}}
  public override int yynum {get {return 21;}}
  public SEQUENCE (Lexer yyl) : base(yyl) {}
}
public class MODULE : TOKEN {
  public override string yyname {get {return "MODULE";}}
  public override int yynum {get {return 22;}}
  public MODULE (Lexer yyl) : base(yyl) {}
}
public class MACRO : TOKEN {
  public override string yyname {get {return "MACRO";}}
  public override int yynum {get {return 23;}}
  public MACRO (Lexer yyl) : base(yyl) {}
}
public class OF : TOKEN {
  public override string yyname {get {return "OF";}}
  public override int yynum {get {return 24;}}
  public OF (Lexer yyl) : base(yyl) {}
}
public class GROUP : TOKEN {
  public override string yyname {get {return "GROUP";}}
  public override int yynum {get {return 25;}}
  public GROUP (Lexer yyl) : base(yyl) {}
}
public class LASTUPDATED : TOKEN {
  public override string yyname {get {return "LASTUPDATED";}}
  public override int yynum {get {return 26;}}
  public LASTUPDATED (Lexer yyl) : base(yyl) {}
}
public class ORGANIZATION : TOKEN {
  public override string yyname {get {return "ORGANIZATION";}}
  public override int yynum {get {return 27;}}
  public ORGANIZATION (Lexer yyl) : base(yyl) {}
}
public class CONTACTINFO : TOKEN {
  public override string yyname {get {return "CONTACTINFO";}}
  public override int yynum {get {return 28;}}
  public CONTACTINFO (Lexer yyl) : base(yyl) {}
}
public class REVISION : TOKEN {
  public override string yyname {get {return "REVISION";}}
  public override int yynum {get {return 29;}}
  public REVISION (Lexer yyl) : base(yyl) {}
}
public class INDEX : TOKEN {
  public override string yyname {get {return "INDEX";}}
  public override int yynum {get {return 30;}}
  public INDEX (Lexer yyl) : base(yyl) {}
}
public class OBJECTS : TOKEN {
  public override string yyname {get {return "OBJECTS";}}
  public override int yynum {get {return 31;}}
  public OBJECTS (Lexer yyl) : base(yyl) {}
}
public class MANDATORYGROUPS : TOKEN {
  public override string yyname {get {return "MANDATORYGROUPS";}}
  public override int yynum {get {return 32;}}
  public MANDATORYGROUPS (Lexer yyl) : base(yyl) {}
}
public class UNITS : TOKEN {
  public override string yyname {get {return "UNITS";}}
  public override int yynum {get {return 33;}}
  public UNITS (Lexer yyl) : base(yyl) {}
}
public class DEFVAL : TOKEN {
  public override string yyname {get {return "DEFVAL";}}
  public override int yynum {get {return 34;}}
  public DEFVAL (Lexer yyl) : base(yyl) {}
}
public class REFERENCE : TOKEN {
  public override string yyname {get {return "REFERENCE";}}
  public override int yynum {get {return 35;}}
  public REFERENCE (Lexer yyl) : base(yyl) {}
}
public class NOTIFICATIONS : TOKEN {
  public override string yyname {get {return "NOTIFICATIONS";}}
  public override int yynum {get {return 36;}}
  public NOTIFICATIONS (Lexer yyl) : base(yyl) {}
}
public class DISPLAYHINT : TOKEN {
  public override string yyname {get {return "DISPLAYHINT";}}
  public override int yynum {get {return 37;}}
  public DISPLAYHINT (Lexer yyl) : base(yyl) {}
}
public class VARIABLES : TOKEN {
  public override string yyname {get {return "VARIABLES";}}
  public override int yynum {get {return 38;}}
  public VARIABLES (Lexer yyl) : base(yyl) {}
}
public class ENTERPRISE : TOKEN {
  public override string yyname {get {return "ENTERPRISE";}}
  public override int yynum {get {return 39;}}
  public ENTERPRISE (Lexer yyl) : base(yyl) {}
}
public class AUGMENTS : TOKEN {
  public override string yyname {get {return "AUGMENTS";}}
  public override int yynum {get {return 40;}}
  public AUGMENTS (Lexer yyl) : base(yyl) {}
}
/// <summary>
/// Covers five macro keywords: OBJECT-TYPE, OBJECT-IDENTITY, NOTIFICATION-TYPE, OBJECT-GROUP and
/// NOTIFICATION-GROUP. Which one matched is kept only in yytext.
/// </summary>
public class OBJECTATTRIBUTE : TOKEN {
  public override string yyname {get {return "OBJECTATTRIBUTE";}}
  public override int yynum {get {return 41;}}
  public OBJECTATTRIBUTE (Lexer yyl) : base(yyl) {}
}
public class IMPLIED : TOKEN {
  public override string yyname {get {return "IMPLIED";}}
  public override int yynum {get {return 42;}}
  public IMPLIED (Lexer yyl) : base(yyl) {}
}
/// <summary>
/// Covers MODULE-IDENTITY, MODULE-COMPLIANCE and AGENT-CAPABILITIES.
/// </summary>
public class NAMEDMODULE : TOKEN {
  public override string yyname {get {return "NAMEDMODULE";}}
  public override int yynum {get {return 43;}}
  public NAMEDMODULE (Lexer yyl) : base(yyl) {}
}
public class WRITESYNTAX : TOKEN {
  public override string yyname {get {return "WRITESYNTAX";}}
  public override int yynum {get {return 44;}}
  public WRITESYNTAX (Lexer yyl) : base(yyl) {}
}
public class TRUE : TOKEN {
  public override string yyname {get {return "TRUE";}}
  public override int yynum {get {return 45;}}
  public TRUE (Lexer yyl) : base(yyl) {}
}
public class FALSE : TOKEN {
  public override string yyname {get {return "FALSE";}}
  public override int yynum {get {return 46;}}
  public FALSE (Lexer yyl) : base(yyl) {}
}
public class TYPEID : TOKEN {
  public override string yyname {get {return "TYPEID";}}
  public override int yynum {get {return 47;}}
  public TYPEID (Lexer yyl) : base(yyl) {}
}
/// <summary>
/// The lexer sends only digit strings whose value is at most 4294967295, leading zeros allowed, so
/// uint.Parse gets a value in range; for example 00042 parses to 42. Like the other _1 classes, it
/// inherits yyname and yynum from its base.
/// </summary>
public class UNSIGNED_1 : UNSIGNED {public UNSIGNED_1(Lexer yym) : base(yym) {
        val = uint.Parse(yytext);
      }}
/// <summary>
/// At most nine digits follow the minus sign, so the value is no lower than -999999999 and fits an
/// int.
/// </summary>
public class Integer_1 : Integer {public Integer_1(Lexer yym) : base(yym) {
        val = Int32.Parse(yytext);
      }}
/// <summary>
/// id is the matched text unchanged, hyphens included.
/// </summary>
public class ID_1 : ID {public ID_1(Lexer yym) : base(yym) {
        id = yytext;
      }}
/// <summary>
/// Built from "::=".
/// </summary>
public class IS : TOKEN {
  public override string yyname {get {return "IS";}}
  public override int yynum {get {return 51;}}
  public IS (Lexer yyl) : base(yyl) {}
}
/// <summary>
/// Built from "..".
/// </summary>
public class TO : TOKEN {
  public override string yyname {get {return "TO";}}
  public override int yynum {get {return 52;}}
  public TO (Lexer yyl) : base(yyl) {}
}
/// <summary>
/// yytext here is the text between the quotes, so val excludes them and keeps any line breaks
/// inside.
/// </summary>
public class STRING_1 : STRING {public STRING_1(Lexer yym) : base(yym) {
        val = yytext;
      }}
/// <summary>
/// Built from "|".
/// </summary>
public class OR : TOKEN {
  public override string yyname {get {return "OR";}}
  public override int yynum {get {return 54;}}
  public OR (Lexer yyl) : base(yyl) {}
}
/// <summary>
/// The parameterless constructor makes a yytokens rule set with a new ErrorHandler(false). The
/// second constructor passes a caller's handler to yytokens, and the third takes any YyLexer rule
/// set.
/// </summary>
public class tokens : Lexer {
  public tokens() : base(new yytokens (new ErrorHandler(false)))  {}
  public tokens(ErrorHandler eh) : base(new yytokens (eh))  {}
  public tokens(YyLexer tks) : base(tks) {}
}
