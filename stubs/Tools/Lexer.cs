// Stand-in for the parser generator's runtime (namespace Tools), written for this project: only what
// the MIB reader in 002_RFC1157 calls. It is not the generator's own runtime.
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
namespace Tools {
/// <summary>
/// Receives lexer errors. With throwExceptions set Error throws; otherwise it writes the message to
/// standard error and the lexer skips the offending character. Override Error to report otherwise.
/// </summary>
public class ErrorHandler {
  public bool throwExceptions;
  public ErrorHandler(bool throwExceptions) { this.throwExceptions = throwExceptions; }
  public virtual void Error(int line, int col, string message) {
    var s = "line " + line + ", column " + col + ": " + message;
    if (throwExceptions) throw new Exception(s);
    Console.Error.WriteLine(s);
  }
}
/// <summary>
/// A token set: the rules, each a regular expression and the factory that makes its token (null for
/// text that makes none, such as white space). If a rule has a group named yytext, the token's text
/// is that group rather than the whole match.
/// </summary>
public class YyLexer {
  public ErrorHandler erh = new ErrorHandler(false);
  internal readonly List<KeyValuePair<Regex, Func<Lexer, object>>> rules = new List<KeyValuePair<Regex, Func<Lexer, object>>>();
  public YyLexer() {}
  protected void Rule(string pattern, Func<Lexer, object> factory) {
    rules.Add(new KeyValuePair<Regex, Func<Lexer, object>>(new Regex(@"\G(?:" + pattern + ")", RegexOptions.CultureInvariant), factory));
  }
  public virtual TOKEN OldAction(Lexer yym, ref string yytext, int action, ref bool reject) { return null; }
}
/// <summary>
/// Runs a token set over a text: the longest match wins, and of equally long matches the rule
/// added first. yytext, yyline and yycol describe the current match while its token is built.
/// </summary>
public class Lexer {
  public YyLexer tokens;
  public string yytext;
  public int yyline, yycol;
  string buf = "";
  int pos, line = 1, lineStart;
  public Lexer(YyLexer tks) { tokens = tks; }
  public void Start(string text) { buf = text; pos = 0; line = 1; lineStart = 0; }
  /// <summary>The next token, or null at the end of the text.</summary>
  public TOKEN Next() {
    while (pos < buf.Length) {
      Match best = null;
      Func<Lexer, object> make = null;
      foreach (var r in tokens.rules) {
        var m = r.Key.Match(buf, pos);
        if (m.Success && m.Length > 0 && (best == null || m.Length > best.Length)) { best = m; make = r.Value; }
      }
      yyline = line; yycol = pos - lineStart + 1;
      if (best == null) {
        tokens.erh.Error(yyline, yycol, "unexpected character '" + buf[pos] + "'");
        Advance(1);
        continue;
      }
      var t = best.Groups["yytext"];
      yytext = t.Success ? t.Value : best.Value;
      Advance(best.Length);
      if (make != null) return (TOKEN)make(this);
    }
    return null;
  }
  void Advance(int n) {
    for (int end = pos + n; pos < end; pos++)
      if (buf[pos] == '\n') { line++; lineStart = pos + 1; }
  }
}
}
