using System;
using System.IO;
using System.Linq;
using RFC1157;

// Prints each definition of the MIB module named on the command line: name, OID parts, help.
class Program {
  static int Main(string[] args) {
    if (args.Length != 1) { Console.Error.WriteLine("usage: MibDump file.mib"); return 2; }
    try {
      foreach (var d in MibReader.Read(File.ReadAllText(args[0]))) {
        var parts = "";
        for (var o = d.oid; o != null; o = o.tail)
          parts += " " + (o.head.name == null ? o.head.val.ToString() : o.head.val == 0 ? o.head.name : o.head.name + "(" + o.head.val + ")");
        Console.WriteLine(d.name + " {" + parts + " } " + d.type.help.Split('\r').First().Trim());
      }
    } catch (MibException e) {
      Console.Error.WriteLine(args[0] + ": " + e.Message);
      return 1;
    }
    return 0;
  }
}
