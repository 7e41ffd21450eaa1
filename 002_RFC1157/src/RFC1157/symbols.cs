/*
 * Defines the parse-tree node classes for a MIB grammar. Each SYMBOL subclass reports a fixed name
 * and number through yyname and yynum. The numbered-suffix subclasses pull typed values off the
 * parser stack and pass them to a base constructor that holds data. Quoted description text goes
 * from a STRING token into Attrib, where Fix normalizes its lines, then into the Attribs list, and
 * finally into ObjectType.help. Oid chains EnumItem name and number pairs the same way, as a
 * head-plus-tail list.
 */
using Tools;
using System;
namespace RFC1157 {
//RVs
public class ObjectType : SYMBOL {
/// <summary>
/// Copied from the Attribs list at construction; it stays empty when the object is built through
/// the parser-only constructor.
/// </summary>
public string help="";
public ObjectType(Parser yyp, Attribs b) : base((syntax)yyp) {
      help = b.help;
    }
public override string yyname {get {return "ObjectType";}}
public override int yynum {get {return 56;}}
public ObjectType (Parser yyp) : base(yyp) {}
}
public class Attrib : SYMBOL {
/// <summary>
/// Null when built with the parser-only constructor; otherwise it is the text after Fix.
/// </summary>
public string val;
public Attrib(Parser yyp, string o) : base((syntax)yyp) {
      val = Fix(o);
    }
/// <summary>
/// Rebuilds text line by line. It splits on LF, trims each piece, which also strips the CR of CRLF
/// input, and appends a space and CRLF after every piece, the last included. For example, "a" LF "
/// b" becomes "a", space, CRLF, "b", space, CRLF, and "x" becomes "x", space, CRLF.
/// </summary>
private string Fix(string s) {
      var v = s.Split('\n');
      var e="";
      for(int i=0;i<v.Length;i++) {
        e = e+v[i].Trim()+" \r\n";
      }
      return e;
    }
public override string yyname {get {return "Attrib";}}
public override int yynum {get {return 59;}}
public Attrib (Parser yyp) : base(yyp) {}
}
public class Attribs : SYMBOL {
/// <summary>
/// The rest of the list; null ends the chain, as Attribs_1 passes null here.
/// </summary>
public Attribs tail;
public Attrib head;
public string help="";
/// <summary>
/// help takes the head's val when it is set. Otherwise it falls back to the tail's help, and with
/// neither it keeps its empty default. Attribs_2 puts the Attrib from stack slot 0 at the head, so
/// help reflects that Attrib whenever it has text.
/// </summary>
public Attribs(Parser yyp, Attrib h, Attribs t) : base((syntax)yyp) {
      head = h;
      tail = t;
      if(h.val!=null) {
        help= h.val;
            return;}
      if(tail!=null) {
        help=tail.help;
        return;}
    }
public override string yyname {get {return "Attribs";}}
public override int yynum {get {return 60;}}
public Attribs (Parser yyp) : base(yyp) {}
}
public class Oid : SYMBOL {
/// <summary>
/// Each node holds one EnumItem; tail links to the rest of the chain.
/// </summary>
public EnumItem head;
public Oid tail;
public Oid(Parser yyp, EnumItem h, Oid t) : base((syntax)yyp) {
      head = h;
      tail = t;
    }
public override string yyname {get {return "Oid";}}
public override int yynum {get {return 61;}}
public Oid (Parser yyp) : base(yyp) {}
}
public class EnumItem : SYMBOL {
public string name;
public uint val;
public EnumItem(Parser yyp, string n, uint v) : base((syntax)yyp) {
      name = n;
      val = v;
    }
public override string yyname {get {return "EnumItem";}}
public override int yynum {get {return 62;}}
public EnumItem (Parser yyp) : base(yyp) {}
}
public class Mib : SYMBOL {
/// <summary>
/// Mib and the other classes here that take only a parser carry no data of their own; they report
/// only a name and number.
/// </summary>
public Mib(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "Mib";}}
public override int yynum {get {return 55;}}
}
public class Block : SYMBOL {
public Block(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "Block";}}
public override int yynum {get {return 63;}}
}
/// <summary>
/// Reads stack offsets 5, 4 and 1 as the ID's text, the ObjectType and the Oid, skipping slots 0, 2
/// and 3. These offsets must stay in step with the order of the symbols being reduced.
/// </summary>
public class Def_1 : Def {public Def_1(Parser yyq) : base(yyq,
      ((ID)yyq.StackAt(5).m_value).id, 
       (ObjectType)yyq.StackAt(4).m_value, 
       (Oid)yyq.StackAt(1).m_value) {} }
public class Asn : SYMBOL {
public Asn(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "Asn";}}
public override int yynum {get {return 66;}}
}
/// <summary>
/// Both ObjectType variants build the same way from the Attribs at stack slot 0, so only its help
/// is carried forward.
/// </summary>
public class ObjectType_1 : ObjectType {
               public ObjectType_1(Parser yyq) : base(yyq,
          ((Attribs)yyq.StackAt(0).m_value)) {}
            }
public class ObjectType_2 : ObjectType {
               public ObjectType_2(Parser yyq) : base(yyq,
          ((Attribs)yyq.StackAt(0).m_value)) {}
            }
public class TrapType : SYMBOL {
public TrapType(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "TrapType";}}
public override int yynum {get {return 71;}}
}
/// <summary>
/// Starts a list with one Attrib and a null tail.
/// </summary>
public class Attribs_1 : Attribs {public Attribs_1(Parser yyq) : base(yyq,
      ((Attrib)yyq.StackAt(0).m_value),
      null) {} }
public class Attribs_2 : Attribs {public Attribs_2(Parser yyq) : base(yyq,
      ((Attrib)yyq.StackAt(0).m_value)  ,
      ((Attribs)yyq.StackAt(1).m_value)) {} }
public class Type : SYMBOL {
public Type(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "Type";}}
public override int yynum {get {return 67;}}
}
public class MacroBody : SYMBOL {
public MacroBody(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "MacroBody";}}
public override int yynum {get {return 72;}}
}
public class MacroEntry : SYMBOL {
public MacroEntry(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "MacroEntry";}}
public override int yynum {get {return 84;}}
}
public class MacroStuff : SYMBOL {
public MacroStuff(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "MacroStuff";}}
public override int yynum {get {return 85;}}
}
public class MacroBit : SYMBOL {
public MacroBit(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "MacroBit";}}
public override int yynum {get {return 87;}}
}
public class Values : SYMBOL {
public Values(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "Values";}}
public override int yynum {get {return 86;}}
}
/// <summary>
/// Uses the token's yytext rather than its val field, so it works for any STRING token. For a
/// quoted string that text lies between the quotes, and Fix then normalizes it line by line.
/// </summary>
public class Attrib_1 : Attrib {public Attrib_1(Parser yyq) : base(yyq,
      ((STRING)yyq.StackAt(0).m_value).yytext
      ) {} }
public class IdAttrib : SYMBOL {
public IdAttrib(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "IdAttrib";}}
public override int yynum {get {return 89;}}
}
public class EnumAttrib : SYMBOL {
public EnumAttrib(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "EnumAttrib";}}
public override int yynum {get {return 90;}}
}
public class StringAttrib : SYMBOL {
public StringAttrib(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "StringAttrib";}}
public override int yynum {get {return 91;}}
}
public class Imports : SYMBOL {
public Imports(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "Imports";}}
public override int yynum {get {return 64;}}
}
public class ImportList : SYMBOL {
public ImportList(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "ImportList";}}
public override int yynum {get {return 92;}}
}
public class IdList : SYMBOL {
public IdList(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "IdList";}}
public override int yynum {get {return 94;}}
}
public class Exports : SYMBOL {
public Exports(Parser yyq)
    : base(yyq) {
    }
public override string yyname {get {return "Exports";}}
public override int yynum {get {return 65;}}
}
}//namespace
