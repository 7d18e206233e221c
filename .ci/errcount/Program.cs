// errcount <vbc-args-file> <project-dir>: prints every compile error of that vbc command line, all phases.
using System; using System.IO; using System.Linq; using System.Collections.Immutable;
using Microsoft.CodeAnalysis; using Microsoft.CodeAnalysis.VisualBasic;
class P {
  static int Main(string[] a) {
    var args = VisualBasicCommandLineParser.Default.Parse(CommandLineParser.SplitCommandLineIntoArguments(File.ReadAllText(a[0]), true), a[1], null, null);
    var trees = args.SourceFiles.Select(f => VisualBasicSyntaxTree.ParseText(File.ReadAllText(f.Path), args.ParseOptions, f.Path));
    var refs = args.MetadataReferences.Select(r => MetadataReference.CreateFromFile(r.Reference));
    var comp = VisualBasicCompilation.Create("BelneDex", trees, refs, args.CompilationOptions);
    var errors = comp.GetDiagnostics().Where(d => d.Severity == DiagnosticSeverity.Error).ToList();
    foreach (var d in errors) Console.WriteLine(d.ToString().Replace('\n', ' '));
    return 0;
  }
}
