// Stand-in for the ZWCAD host: the host side that a CAD program provides around the API - input and output of the
// command line, documents, loading plug-ins as NETLOAD does, the command and LISP function registry, running
// command lines and the built-in commands (NETLOAD, LIST, SAVE and the few CAD commands the plug-in sends itself).
// Tests use this class to run the plug-in in-process:
//     Host.Input = New StringReader("answers..."); Host.Output = writer
//     Dim doc = Host.NewDocument()                ' or Host.OpenDocument(path)
//     Host.LoadPlugin("path\MBA-ToolsZW2015.dll")  ' IExtensionApplication.Initialize + commands
//     Host.Execute("x_lay")                        ' as typed at the command line
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using ZwSoft.ZwCAD.ApplicationServices;
using ZwSoft.ZwCAD.DatabaseServices;
using ZwSoft.ZwCAD.Runtime;
using ZwSoft.ZwCAD.Windows;

namespace ZwcadStandin
{
    public static class Host
    {
        /// <summary>The environment every Windows process starts with: TEMP, the temporary folder, when it is missing
        /// (the plug-in writes drawings it inserts to Environ("TEMP")).</summary>
        static Host()
        {
            if (string.IsNullOrEmpty(Environment.GetEnvironmentVariable("TEMP"))) Environment.SetEnvironmentVariable("TEMP", Path.GetTempPath().TrimEnd('/', '\\'));
        }

        private static TextReader input = TextReader.Null;
        private static TextWriter output = Console.Out;

        /// <summary>Where prompts read their answers (the host sets stdin). Default: nothing (prompts are cancelled).</summary>
        public static TextReader Input { get { return input; } set { input = value ?? TextReader.Null; } }
        /// <summary>Where WriteMessage, prompts and the host's messages go (the host sets stdout).</summary>
        public static TextWriter Output { get { return output; } set { output = value ?? TextWriter.Null; } }
        /// <summary>Write the answers read from Input to Output too (a transcript when the input is a file).</summary>
        public static bool EchoInput { get; set; }

        /// <summary>Command lines run (registered commands, LISP calls and built-ins), in order.</summary>
        public static readonly List<string> CommandLog = new List<string>();
        /// <summary>Command strings that named no registered or built-in command (reported as not available).</summary>
        public static readonly List<string> NotAvailable = new List<string>();
        /// <summary>Exceptions that escaped from commands, LISP functions or Initialize.</summary>
        public static readonly List<string> Errors = new List<string>();
        /// <summary>Texts of Application.ShowAlertDialog.</summary>
        public static readonly List<string> Alerts = new List<string>();

        public static bool QuitRequested { get; set; }

        /// <summary>A control of the host's main (UI) thread: command strings sent from other threads (a palette's
        /// worker thread calling SendCommand) run on that thread, as in the host.</summary>
        public static System.Windows.Forms.Control MainThreadControl { get; set; }

        /// <summary>Writes to the command line (Output).</summary>
        public static void Write(string s) { lock (output) { output.Write(s); output.Flush(); } }
        public static void WriteLine(string s) { lock (output) { output.WriteLine(s); output.Flush(); } }

        // ---------------- documents ----------------

        public static Document ActiveDocument { get { return Application.DocumentManager.MdiActiveDocument; } }

        /// <summary>A new drawing (standard content) that becomes the active document.</summary>
        public static Document NewDocument() { return Application.DocumentManager.Add(null); }
        /// <summary>Opens a drawing file (stand-in format) as the active document.</summary>
        public static Document OpenDocument(string path) { return Application.DocumentManager.Open(path, false, ""); }
        public static void CloseAllDocuments() { Application.DocumentManager.CloseAll(); }

        /// <summary>Back to a fresh state between tests: documents closed, logs cleared (plug-ins stay loaded).</summary>
        public static void Reset()
        {
            CloseAllDocuments();
            CommandLog.Clear(); NotAvailable.Clear(); Errors.Clear(); Alerts.Clear();
            CommandLine.TakeRest();
            QuitRequested = false;
        }

        // ---------------- plug-ins ----------------

        public static IEnumerable<string> PluginFolders { get { return CommandRegistry.Folders; } }

        /// <summary>Loads a plug-in assembly as NETLOAD does: commands and LISP functions are registered, the
        /// ExtensionApplication's Initialize runs. Loading the same file again does nothing.</summary>
        public static Assembly LoadPlugin(string path)
        {
            string native = PathUtil.Native(path);
            string found = File.Exists(native) ? Path.GetFullPath(native) : SupportPath.Find(path, ActiveDocument == null ? null : ActiveDocument.Database);
            if (found == null) throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.FileNotFound, path);
            var asm = Assembly.LoadFrom(found);
            CommandRegistry.Register(asm);
            return asm;
        }

        public static void LoadPlugin(Assembly assembly) { CommandRegistry.Register(assembly); }

        /// <summary>Calls Terminate of the loaded plug-ins and destroys the palette windows.</summary>
        public static void Shutdown()
        {
            CommandRegistry.TerminateAll();
            List<PaletteSet> all;
            lock (PaletteSet.All) all = PaletteSet.All.ToList();
            foreach (var p in all) try { p.Dispose(); } catch (System.Exception e) { Errors.Add(e.ToString()); }
        }

        public static IEnumerable<string> Commands { get { return CommandRegistry.CommandNames; } }
        public static IEnumerable<string> LispFunctions { get { return CommandRegistry.LispNames; } }

        // ---------------- running ----------------

        /// <summary>Runs text as typed at the command line of the active document.</summary>
        public static void Execute(string text) { Execute(ActiveDocument, text); }

        /// <summary>Runs text as typed at the command line: registered commands run (their prompts take the
        /// following answers), "(NAME args)" calls a registered LISP function, built-ins NETLOAD/LIST/SAVE run, and
        /// anything else is reported as not available in the stand-in (with its arguments) and logged.</summary>
        public static void Execute(Document doc, string text)
        {
            if (string.IsNullOrEmpty(text)) return;
            var ui = MainThreadControl;
            if (ui != null && ui.InvokeRequired) { ui.Invoke(new Action(() => Execute(doc, text))); return; }
            if (doc != null && !ReferenceEquals(doc, ActiveDocument)) Application.DocumentManager.MdiActiveDocument = doc;
            string saved = CommandLine.Push(text);
            try
            {
                string item;
                while ((item = CommandLine.ReadCommand(false)) != null) ExecuteItem(doc ?? ActiveDocument, item);
            }
            finally { CommandLine.Restore(saved); }
        }

        /// <summary>Reads and runs command lines from Input until it ends or QUIT is given (the host's main loop).</summary>
        public static void RunCommandLoop(string prompt)
        {
            while (!QuitRequested)
            {
                if (prompt != null) Write(prompt);
                string item = CommandLine.ReadCommand(true);
                if (item == null) break;
                if (item.Equals("QUIT", StringComparison.OrdinalIgnoreCase) || item.Equals("_QUIT", StringComparison.OrdinalIgnoreCase) || item.Equals("EXIT", StringComparison.OrdinalIgnoreCase)) break;
                ExecuteItem(ActiveDocument, item);
                System.Windows.Forms.Application.DoEvents();
            }
        }

        /// <summary>Runs one registered command by name (as typed, with an optional leading "_" or ".").</summary>
        public static bool RunCommand(string name)
        {
            var doc = ActiveDocument;
            string n = CommandRegistry.Normalize(name);
            if (!CommandRegistry.IsCommand(n) && !BuiltIns.ContainsKey(n)) return false;
            ExecuteItem(doc, n);
            return true;
        }

        internal static void ExecuteItem(Document doc, string item)
        {
            if (item.StartsWith("("))
            {
                CommandLog.Add(item);
                try { Lisp.Eval(doc, item); }
                catch (System.Exception e) { ReportError(item, e); }
                return;
            }
            string name = CommandRegistry.Normalize(item);
            if (name.Length == 0) return;
            if (CommandRegistry.IsCommand(name)) { CommandLog.Add(name); CommandRegistry.Run(doc, name); return; }
            Action<Document> builtin;
            if (BuiltIns.TryGetValue(name, out builtin))
            {
                CommandLog.Add(name);
                RunBuiltIn(doc, name, builtin);
                return;
            }
            string rest = CommandLine.TakeRest().TrimEnd();
            string full = (item + (rest.Length > 0 ? " " + rest.Replace("\r\n", "\n").Replace('\r', '\n').Replace("\n", "\\n") : "")).Trim();
            NotAvailable.Add(full);
            WriteLine("\ncommand not available in the stand-in: " + full);
            if (doc != null) doc.RaiseUnknownCommand(name);
        }

        private static void RunBuiltIn(Document doc, string name, Action<Document> builtin)
        {
            if (doc != null) { doc.commandStack.Add(name); doc.RaiseCommandWillStart(name); }
            try { builtin(doc); }
            catch (System.Exception e) { ReportError(name, e); }
            finally
            {
                if (doc != null) { doc.commandStack.RemoveAt(doc.commandStack.Count - 1); doc.RaiseCommandEnded(name); }
            }
        }

        internal static void ReportError(string what, System.Exception e)
        {
            var inner = e is TargetInvocationException && e.InnerException != null ? e.InnerException : e;
            Errors.Add(what + ": " + inner);
            WriteLine("\n; error in " + what + ": " + inner.GetType().Name + ": " + inner.Message);
        }

        // ---------------- built-in commands ----------------

        /// <summary>Host commands by upper-case name; the host program may add its own.</summary>
        public static readonly Dictionary<string, Action<Document>> BuiltIns = new Dictionary<string, Action<Document>>(StringComparer.OrdinalIgnoreCase)
        {
            { "NETLOAD", NetLoad },
            { "LIST", List },
            { "SAVE", d => Save(d, false) },
            { "QSAVE", d => Save(d, true) },
            { "SAVEAS", d => Save(d, false) },
            { "-LAYER", BuiltInCommands.Layer },
            { "PSPACE", d => { if (d != null && !d.Database.TileMode) d.Editor.SwitchToPaperSpace(); } },
            { "MSPACE", d => { if (d != null && !d.Database.TileMode) d.Editor.SwitchToModelSpace(); } },
            { "SETVAR", BuiltInCommands.SetVar },
            { "VPLAYER", BuiltInCommands.VpLayer },
            { "-VPLAYER", BuiltInCommands.VpLayer },
            { "-INSERT", BuiltInCommands.Insert },
            { "SCRIPT", BuiltInCommands.Script },
            { "-BOUNDARY", BuiltInCommands.Boundary },
            { "ZOOM", BuiltInCommands.Zoom },
            { "BREAK", EditCommands.Break },
            { "PEDIT", EditCommands.PEdit },
            { "FILLET", EditCommands.Fillet },
            { "REGEN", d => { } },
            { "REGENALL", d => { } },
            { "REDRAW", d => { } },
            { "REDRAWALL", d => { } },
            { "GRAPHSCR", d => { } },
        };

        /// <summary>NETLOAD: asks for the assembly file (found on the support path) and loads it.</summary>
        private static void NetLoad(Document doc)
        {
            CommandLine.Prompt("\nAssembly file name: ");
            string f = CommandLine.ReadToken(true);
            if (string.IsNullOrEmpty(f)) return;
            f = f.Trim().Trim('"');
            LoadPlugin(f);
        }

        /// <summary>LIST: asks for objects and prints one line per object in the drawing file format; an empty
        /// answer prints the whole drawing.</summary>
        private static void List(Document doc)
        {
            if (doc == null) { WriteLine("no drawing"); return; }
            CommandLine.Prompt("\nSelect objects <whole drawing>: ");
            string line = CommandLine.ReadToken(true);
            if (line == null) return;
            var ids = CommandLine.ParseSelection(doc, line, false);
            var sb = new StringBuilder();
            if (line.Trim().Length == 0)
            {
                string tmp = Path.GetTempFileName();
                try { DrawingFile.Save(doc.Database, tmp); sb.Append(File.ReadAllText(tmp)); }
                finally { File.Delete(tmp); }
            }
            else foreach (var id in ids) sb.AppendLine(DrawingFile.Describe(doc.Database.Get(id)));
            Write("\n" + sb);
        }

        /// <summary>SAVE/SAVEAS: asks for the file name (Enter = the drawing's own file); QSAVE saves to it directly.</summary>
        private static void Save(Document doc, bool quick)
        {
            if (doc == null) { WriteLine("no drawing"); return; }
            string current = doc.Database.Filename;
            string f = "";
            if (!quick || string.IsNullOrEmpty(current))
            {
                CommandLine.Prompt("\nFile name <" + (string.IsNullOrEmpty(current) ? doc.Name : current) + ">: ");
                f = CommandLine.ReadToken(true);
                if (f == null) return;
                f = f.Trim().Trim('"');
            }
            if (f.Length == 0) f = string.IsNullOrEmpty(current) ? Path.Combine(Environment.CurrentDirectory, doc.Name) : current;
            var d = Application.DocumentManager;
            d.RaiseLockModeChanged(doc, quick ? "QSAVE" : "SAVEAS", DocumentLockMode.NotLocked, DocumentLockMode.Write);
            doc.Save(f);
            d.RaiseLockModeChanged(doc, quick ? "#QSAVE" : "#SAVEAS", DocumentLockMode.Write, DocumentLockMode.NotLocked);
            WriteLine("\nsaved " + doc.Database.Filename);
        }

        // ---------------- system variable helpers ----------------

        internal static string CommandNamesOf(Database db)
        {
            var d = Application.DocumentManager.GetDocument(db);
            return d == null ? "" : string.Join("'", d.commandStack.Select(c => c.ToUpperInvariant()));
        }
        internal static string DrawingNameOf(Database db)
        {
            var d = Application.DocumentManager.GetDocument(db);
            return d == null ? Path.GetFileName(db.Filename) : Path.GetFileName(d.Name);
        }
        internal static string DrawingPrefixOf(Database db)
        {
            if (!string.IsNullOrEmpty(db.Filename)) return Path.GetDirectoryName(db.Filename) + Path.DirectorySeparatorChar;
            return Environment.CurrentDirectory + Path.DirectorySeparatorChar;
        }
    }
}
