// Stand-in for the parser generator's runtime (namespace Tools), written for this project: only what
// the MIB reader in 002_RFC1157 calls. It is not the generator's own runtime.
using System.Collections.Generic;
namespace Tools {
/// <summary>A grammar symbol; yyname and yynum name its kind.</summary>
public class SYMBOL {
  protected SYMBOL() {}
  public SYMBOL(Parser yyp) {}
  public virtual string yyname { get { return "SYMBOL"; } }
  public virtual int yynum { get { return 0; } }
}
/// <summary>
/// A token. The constructor takes the lexer's current match, so a derived constructor's body can
/// read yytext. A plain TOKEN stands for a punctuation mark and is named by its text.
/// </summary>
public class TOKEN : SYMBOL {
  public string yytext;
  public int yyline, yycol;
  public TOKEN(Lexer yyl) { yytext = yyl.yytext; yyline = yyl.yyline; yycol = yyl.yycol; }
  public override string yyname { get { return yytext; } }
}
public class ParseStackEntry {
  public SYMBOL m_value;
  public ParseStackEntry(SYMBOL v) { m_value = v; }
}
/// <summary>The parse stack. StackAt(0) is the top, StackAt(1) the entry below it, and so on.</summary>
public class Parser {
  readonly List<ParseStackEntry> stack = new List<ParseStackEntry>();
  public ParseStackEntry StackAt(int i) { return stack[stack.Count - 1 - i]; }
  public void Push(SYMBOL s) { stack.Add(new ParseStackEntry(s)); }
  public void Pop(int n) { stack.RemoveRange(stack.Count - n, n); }
}
}
