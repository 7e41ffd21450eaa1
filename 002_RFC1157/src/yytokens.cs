/*
 * Builds the lexer's rule table. The constructor stores the error handler, then registers, in
 * order, each regular expression with the factory that turns a match into a token object. Each
 * static factory constructs one token class from tokens.cs and returns it as object. Several token
 * classes are reached from more than one spelling. OldAction returns null.
 */
using Tools;
using RFC1157;
public class yytokens : YyLexer {
  /// <summary>
  /// The lexer's rules. Keywords come before ID, so a keyword beats a name of the same length;
  /// OBJECT-TYPE and its kin name the macros that make a definition. A quoted string's token text
  /// is what lies between the quotes. Numbers up to 4294967295 make UNSIGNED_1 and negative ones
  /// of up to nine digits Integer_1; longer ones, found only in ranges, make plain tokens.
  /// </summary>
  public yytokens(ErrorHandler eh) {
    erh = eh;
    // This rule and the comment rule below have no factory, so no token object is built for them.
    Rule(@"\s+", null);
    // Runs from -- up to, but not including, the line end, so CR and LF fall to the whitespace
    // rule.
    Rule(@"--[^\r\n]*", null);
    Rule("DEFINITIONS", DEFINITIONS_factory);
    Rule("BEGIN", BEGIN_factory);
    Rule("END", END_factory);
    Rule("IMPORTS", IMPORTS_factory);
    Rule("EXPORTS", EXPORTS_factory);
    Rule("FROM", FROM_factory);
    Rule("OBJECT", OBJECT_factory);
    Rule("TRAP-TYPE", TRAP_factory);
    Rule("TEXTUAL-CONVENTION", CONVENTION_factory);
    Rule("DESCRIPTION", DESCRIPTION_factory);
    Rule("SIZE", SIZE_factory);
    Rule("STATUS", STATUS_factory);
    Rule("SYNTAX", SYNTAX_factory);
    Rule("ACCESS|MAX-ACCESS|MIN-ACCESS", ACCESS_factory);
    Rule("SEQUENCE", SEQUENCE_factory);
    Rule("MODULE", MODULE_factory);
    Rule("MACRO", MACRO_factory);
    Rule("OF", OF_factory);
    Rule("GROUP", GROUP_factory);
    Rule("LAST-UPDATED", LASTUPDATED_factory);
    Rule("ORGANIZATION", ORGANIZATION_factory);
    Rule("CONTACT-INFO", CONTACTINFO_factory);
    Rule("REVISION", REVISION_factory);
    Rule("INDEX", INDEX_factory);
    Rule("OBJECTS", OBJECTS_factory);
    Rule("MANDATORY-GROUPS", MANDATORYGROUPS_factory);
    Rule("UNITS", UNITS_factory);
    Rule("DEFVAL", DEFVAL_factory);
    Rule("REFERENCE", REFERENCE_factory);
    Rule("NOTIFICATIONS", NOTIFICATIONS_factory);
    Rule("DISPLAY-HINT", DISPLAYHINT_factory);
    Rule("VARIABLES", VARIABLES_factory);
    Rule("ENTERPRISE", ENTERPRISE_factory);
    Rule("AUGMENTS", AUGMENTS_factory);
    // The ID pattern at the end would also match any of these whole, since it allows hyphen-joined
    // parts. Listing this rule first is what makes them an OBJECTATTRIBUTE token.
    Rule("OBJECT-TYPE|OBJECT-IDENTITY|NOTIFICATION-TYPE|OBJECT-GROUP|NOTIFICATION-GROUP", OBJECTATTRIBUTE_factory);
    Rule("IMPLIED", IMPLIED_factory);
    Rule("MODULE-IDENTITY|MODULE-COMPLIANCE|AGENT-CAPABILITIES", NAMEDMODULE_factory);
    Rule("WRITE-SYNTAX", WRITESYNTAX_factory);
    Rule("TRUE", TRUE_factory);
    Rule("FALSE", FALSE_factory);
    // "::=" becomes IS and ".." becomes TO. A lone colon or dot falls to the punctuation rule at
    // the end.
    Rule("::=", IS_factory);
    Rule(@"\.\.", TO_factory);
    Rule(@"\|", OR_factory);
    // A letter, then letters, digits or underscores, then any number of parts, each a hyphen plus
    // at least one such character. ifTable-entry-2 is one ID. In a--b only a is taken, because a
    // hyphen must be followed by a letter, digit or underscore, and --b then matches the comment
    // rule.
    Rule(@"[A-Za-z][A-Za-z0-9_]*(?:-[A-Za-z0-9_]+)*", ID_1_factory);
    // 0* absorbs leading zeros. The ten-digit alternatives step down digit by digit so none
    // exceeds 4294967295, and [0-9]{1,9} covers every shorter run. For 4294967296 this pattern can
    // cover only the first nine digits, while [0-9]+ below covers all ten.
    Rule(@"0*(?:[1-3][0-9]{9}|4[01][0-9]{8}|42[0-8][0-9]{7}|429[0-3][0-9]{6}|4294[0-8][0-9]{5}|42949[0-5][0-9]{4}"
      + @"|429496[0-6][0-9]{3}|4294967[01][0-9]{2}|42949672[0-8][0-9]|429496729[0-5]|[0-9]{1,9})", UNSIGNED_1_factory);
    Rule("[0-9]+", UNSIGNED_factory);
    // Nine digits at most, so Int32.Parse in Integer_1 stays in range; the next rule takes longer
    // runs.
    Rule("-[0-9]{1,9}", Integer_1_factory);
    Rule("-[0-9]+", Integer_factory);
    // [^"]* also crosses line breaks, so a multi-line description arrives as one STRING_1 token,
    // whose lines Attrib later trims.
    Rule("\"(?<yytext>[^\"]*)\"", STRING_1_factory);
    // Hex or bit literals such as '1F'H or '0101'B become plain STRING tokens with val unset.
    Rule("'[0-9A-Fa-f]*'[HhBb]", STRING_factory);
    // Every remaining single punctuation mark becomes a generic TOKEN built inline rather than
    // through a named factory.
    Rule(@"[{}()\[\],;.:<>=@]", yyl => new TOKEN(yyl));
  }
  //converters
   public static object ID_factory(Lexer yyl) {
        return new ID(yyl);
   }  

   public static object OF_factory(Lexer yyl) {
        return new OF(yyl);
   }  

   public static object FALSE_factory(Lexer yyl) {
        return new FALSE(yyl);
   }  

   public static object DEFVAL_factory(Lexer yyl) {
        return new DEFVAL(yyl);
   }  

   public static object SEQUENCE_factory(Lexer yyl) {
        return new SEQUENCE(yyl);
   }  

   public static object OBJECTATTRIBUTE_factory(Lexer yyl) {
        return new OBJECTATTRIBUTE(yyl);
   }  

   public static object DESCRIPTION_factory(Lexer yyl) {
        return new DESCRIPTION(yyl);
   }  

   public static object IMPORTS_factory(Lexer yyl) {
        return new IMPORTS(yyl);
   }  

   public static object ENTERPRISE_factory(Lexer yyl) {
        return new ENTERPRISE(yyl);
   }  

   public static object OBJECTS_factory(Lexer yyl) {
        return new OBJECTS(yyl);
   }  

   public static object DISPLAYHINT_factory(Lexer yyl) {
        return new DISPLAYHINT(yyl);
   }  

   public static object ID_1_factory(Lexer yyl) {
        return new ID_1(yyl);
   }  

   public static object CONTACTINFO_factory(Lexer yyl) {
        return new CONTACTINFO(yyl);
   }  

   public static object LASTUPDATED_factory(Lexer yyl) {
        return new LASTUPDATED(yyl);
   }  

   /// <summary>
   /// Reached only through the bounded pattern, so the constructor's uint.Parse sees an in-range
   /// value.
   /// </summary>
   public static object UNSIGNED_1_factory(Lexer yyl) {
        return new UNSIGNED_1(yyl);
   }  

   public static object Integer_1_factory(Lexer yyl) {
        return new Integer_1(yyl);
   }  

   /// <summary>
   /// Used for oversized digit runs; nothing is parsed, so val stays 0.
   /// </summary>
   public static object UNSIGNED_factory(Lexer yyl) {
        return new UNSIGNED(yyl);
   }  

   public static object INDEX_factory(Lexer yyl) {
        return new INDEX(yyl);
   }  

   public static object OR_factory(Lexer yyl) {
        return new OR(yyl);
   }  

   public static object CONVENTION_factory(Lexer yyl) {
        return new CONVENTION(yyl);
   }  

   public static object TO_factory(Lexer yyl) {
        return new TO(yyl);
   }  

   public static object WRITESYNTAX_factory(Lexer yyl) {
        return new WRITESYNTAX(yyl);
   }  

   public static object BEGIN_factory(Lexer yyl) {
        return new BEGIN(yyl);
   }  

   public static object NOTIFICATIONS_factory(Lexer yyl) {
        return new NOTIFICATIONS(yyl);
   }  

   public static object SYNTAX_factory(Lexer yyl) {
        return new SYNTAX(yyl);
   }  

   public static object END_factory(Lexer yyl) {
        return new END(yyl);
   }  

   public static object UNITS_factory(Lexer yyl) {
        return new UNITS(yyl);
   }  

   public static object ORGANIZATION_factory(Lexer yyl) {
        return new ORGANIZATION(yyl);
   }  

   /// <summary>
   /// Used for hex and bit literals; val stays null.
   /// </summary>
   public static object STRING_factory(Lexer yyl) {
        return new STRING(yyl);
   }  

   public static object SIZE_factory(Lexer yyl) {
        return new SIZE(yyl);
   }  

   public static object NAMEDMODULE_factory(Lexer yyl) {
        return new NAMEDMODULE(yyl);
   }  

   public static object MACRO_factory(Lexer yyl) {
        return new MACRO(yyl);
   }  

   public static object IS_factory(Lexer yyl) {
        return new IS(yyl);
   }  

   public static object GROUP_factory(Lexer yyl) {
        return new GROUP(yyl);
   }  

   public static object OBJECT_factory(Lexer yyl) {
        return new OBJECT(yyl);
   }  

   public static object EXPORTS_factory(Lexer yyl) {
        return new EXPORTS(yyl);
   }  

   public static object MODULE_factory(Lexer yyl) {
        return new MODULE(yyl);
   }  

   /// <summary>
   /// The STRING_1 constructor copies the text between the quotes into val.
   /// </summary>
   public static object STRING_1_factory(Lexer yyl) {
        return new STRING_1(yyl);
   }  

   public static object VARIABLES_factory(Lexer yyl) {
        return new VARIABLES(yyl);
   }  

   public static object TRUE_factory(Lexer yyl) {
        return new TRUE(yyl);
   }  

   public static object TRAP_factory(Lexer yyl) {
        return new TRAP(yyl);
   }  

   public static object AUGMENTS_factory(Lexer yyl) {
        return new AUGMENTS(yyl);
   }  

   public static object MANDATORYGROUPS_factory(Lexer yyl) {
        return new MANDATORYGROUPS(yyl);
   }  

   public static object FROM_factory(Lexer yyl) {
        return new FROM(yyl);
   }  

   public static object DEFINITIONS_factory(Lexer yyl) {
        return new DEFINITIONS(yyl);
   }  

   public static object ACCESS_factory(Lexer yyl) {
        return new ACCESS(yyl);
   }  

   public static object Integer_factory(Lexer yyl) {
        return new Integer(yyl);
   }  

   public static object TYPEID_factory(Lexer yyl) {
        return new TYPEID(yyl);
   }  

   public static object STATUS_factory(Lexer yyl) {
        return new STATUS(yyl);
   }  

   public static object REFERENCE_factory(Lexer yyl) {
        return new REFERENCE(yyl);
   }  

   public static object REVISION_factory(Lexer yyl) {
        return new REVISION(yyl);
   }  

   public static object IMPLIED_factory(Lexer yyl) {
        return new IMPLIED(yyl);
   }  


  //actions
  public override TOKEN OldAction(Lexer yym, ref string yytext, int action, ref bool reject) {
  return null;
  }
}
