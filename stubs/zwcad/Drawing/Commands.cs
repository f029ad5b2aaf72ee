// Stand-in for the ZWCAD host: the command registry (CommandClass/CommandMethod/LispFunction/ExtensionApplication
// found in loaded plug-ins, as NETLOAD registers them) and the small LISP reader the command line needs
// ("(NAME args)" for registered LISP functions, "(command ...)", "(findfile ...)", "(handent ...)"; an expression as a
// prompt's answer).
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

namespace ZwcadStandin
{
    public static class CommandRegistry
    {
        private sealed class Entry { public string Name; public MethodInfo Method; public CommandFlags Flags; }

        private static readonly Dictionary<string, Entry> commands = new Dictionary<string, Entry>(StringComparer.OrdinalIgnoreCase);
        private static readonly Dictionary<string, Entry> lisp = new Dictionary<string, Entry>(StringComparer.OrdinalIgnoreCase);
        private static readonly List<Assembly> loaded = new List<Assembly>();
        private static readonly List<IExtensionApplication> apps = new List<IExtensionApplication>();
        private static readonly Dictionary<Type, Dictionary<object, object>> instances = new Dictionary<Type, Dictionary<object, object>>();
        private static readonly object noDocument = new object();

        internal static IEnumerable<string> Folders { get { lock (loaded) return loaded.Select(a => Path.GetDirectoryName(a.Location)).Distinct().ToList(); } }
        public static IEnumerable<string> CommandNames { get { return commands.Keys.OrderBy(k => k).ToList(); } }
        public static IEnumerable<string> LispNames { get { return lisp.Keys.OrderBy(k => k).ToList(); } }
        public static IEnumerable<Assembly> Assemblies { get { lock (loaded) return loaded.ToList(); } }

        /// <summary>"_.MBA_X" -> "MBA_X": leading "_", "." and "'" are dropped.</summary>
        public static string Normalize(string name)
        {
            return (name ?? "").Trim().TrimStart('_', '.', '\'').ToUpperInvariant();
        }

        public static bool IsCommand(string name) { return commands.ContainsKey(Normalize(name)); }
        public static bool IsLispFunction(string name) { return lisp.ContainsKey((name ?? "").Trim()); }

        /// <summary>Registers the commands and LISP functions of the assembly's command classes (all its types when it
        /// names none) and runs the ExtensionApplication's Initialize (errors are reported, not thrown).</summary>
        public static void Register(Assembly asm)
        {
            lock (loaded)
            {
                if (loaded.Contains(asm)) return;
                if (loaded.Count == 0) AppDomain.CurrentDomain.AssemblyResolve += ResolveFromPluginFolders;
                loaded.Add(asm);
            }
            var classes = asm.GetCustomAttributes(typeof(CommandClassAttribute), false).Cast<CommandClassAttribute>().Select(a => a.Type).ToList();
            IEnumerable<Type> types = classes.Count > 0 ? classes : SafeTypes(asm);
            foreach (var t in types)
            {
                foreach (var m in t.GetMethods(BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static))
                {
                    foreach (CommandMethodAttribute c in m.GetCustomAttributes(typeof(CommandMethodAttribute), false))
                        commands[Normalize(c.GlobalName)] = new Entry { Name = c.GlobalName, Method = m, Flags = c.Flags };
                    foreach (LispFunctionAttribute l in m.GetCustomAttributes(typeof(LispFunctionAttribute), false))
                        lisp[l.GlobalName] = new Entry { Name = l.GlobalName, Method = m };
                }
            }
            var ext = asm.GetCustomAttributes(typeof(ExtensionApplicationAttribute), false).Cast<ExtensionApplicationAttribute>().FirstOrDefault();
            if (ext != null && ext.Type != null)
            {
                try
                {
                    var app = (IExtensionApplication)Activator.CreateInstance(ext.Type);
                    apps.Add(app);
                    app.Initialize();
                }
                catch (System.Exception e) { Host.ReportError("Initialize of " + asm.GetName().Name, e); }
            }
        }

        /// <summary>Assemblies a plug-in needs (also by name, e.g. a resource reader) are found beside the loaded plug-ins.</summary>
        private static Assembly ResolveFromPluginFolders(object sender, ResolveEventArgs args)
        {
            string name = new AssemblyName(args.Name).Name;
            foreach (var a in AppDomain.CurrentDomain.GetAssemblies())
                if (string.Equals(a.GetName().Name, name, StringComparison.OrdinalIgnoreCase)) return a;
            foreach (var folder in Folders)
            {
                string f = Path.Combine(folder, name + ".dll");
                if (File.Exists(f)) return Assembly.LoadFrom(f);
            }
            return null;
        }

        private static IEnumerable<Type> SafeTypes(Assembly asm)
        {
            try { return asm.GetTypes(); }
            catch (ReflectionTypeLoadException e) { return e.Types.Where(t => t != null); }
        }

        internal static void TerminateAll()
        {
            foreach (var a in apps.ToList()) try { a.Terminate(); } catch (System.Exception e) { Host.ReportError("Terminate", e); }
            apps.Clear();
        }

        /// <summary>The instance of a command class for the document (one per document, as the host keeps them).</summary>
        private static object InstanceFor(Type t, Document doc)
        {
            lock (instances)
            {
                Dictionary<object, object> perDoc;
                if (!instances.TryGetValue(t, out perDoc)) { perDoc = new Dictionary<object, object>(); instances[t] = perDoc; }
                object key = (object)doc ?? noDocument;
                object inst;
                if (!perDoc.TryGetValue(key, out inst)) { inst = Activator.CreateInstance(t); perDoc[key] = inst; }
                return inst;
            }
        }

        /// <summary>Runs a command: CMDNAMES and the document's command events follow it; an exception that escapes the
        /// command is reported on the command line and in Host.Errors.</summary>
        internal static void Run(Document doc, string name)
        {
            var e = commands[Normalize(name)];
            string global = e.Name.ToUpperInvariant();
            var dm = Application.DocumentManager;
            if (doc != null)
            {
                // Without UsePickSet a command starts with an empty pick-first selection, as in the host.
                if ((e.Flags & CommandFlags.UsePickSet) == 0 && doc.impliedSelection.Count > 0 && doc.commandStack.Count == 0)
                    doc.Editor.SetImpliedSelection(new ObjectId[0]);
                doc.commandStack.Add(global);
                dm.RaiseLockModeChanged(doc, global, DocumentLockMode.NotLocked, DocumentLockMode.Write);
                doc.RaiseCommandWillStart(global);
            }
            bool failed = false;
            try
            {
                object target = e.Method.IsStatic ? null : InstanceFor(e.Method.DeclaringType, doc);
                var ps = e.Method.GetParameters();
                var args = ps.Select(p => p.ParameterType.IsValueType ? Activator.CreateInstance(p.ParameterType) : null).ToArray();
                e.Method.Invoke(target, args);
            }
            catch (System.Exception ex) { failed = true; Host.ReportError(global, ex); }
            finally
            {
                if (doc != null)
                {
                    doc.commandStack.RemoveAt(doc.commandStack.Count - 1);
                    if (failed) doc.RaiseCommandFailed(global);
                    doc.RaiseCommandEnded(global);
                    dm.RaiseLockModeChanged(doc, "#" + global, DocumentLockMode.Write, DocumentLockMode.NotLocked);
                }
            }
        }

        /// <summary>Calls a registered LISP function with the arguments (a ResultBuffer, Nothing when there are none).</summary>
        public static object CallLisp(Document doc, string name, ResultBuffer args)
        {
            Entry e;
            if (!lisp.TryGetValue(name, out e)) throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput, "no LISP function " + name);
            object target = e.Method.IsStatic ? null : InstanceFor(e.Method.DeclaringType, doc);
            var ps = e.Method.GetParameters();
            object[] call = ps.Length == 0 ? new object[0] : new object[] { args };
            if (doc != null) doc.commandStack.Add(name.ToUpperInvariant());
            try { return e.Method.Invoke(target, call); }
            finally { if (doc != null) doc.commandStack.RemoveAt(doc.commandStack.Count - 1); }
        }
    }

    /// <summary>Just enough LISP for the command line: (NAME args) of registered functions, (command ...), (findfile ...),
    /// (getvar/setvar ...), (handent ...); an expression given as a prompt's answer answers with its value.</summary>
    internal static class Lisp
    {
        private sealed class Sym { public string Name; public override string ToString() { return Name; } }

        internal static object Eval(Document doc, string text)
        {
            int i = 0;
            var expr = Read(text, ref i);
            var result = Eval(doc, expr, text);
            if (result != null) Host.WriteLine(Print(result));
            return result;
        }

        private static readonly string[] builtIn = { "command", "vl-cmdf", "findfile", "strcat", "handent", "getvar", "setvar" };

        /// <summary>Whether text is a call of a function the stand-in knows (built in or a registered LISP function).</summary>
        internal static bool Evaluates(string text)
        {
            int i = 0;
            var list = Read(text, ref i) as List<object>;
            var head = list == null || list.Count == 0 ? null : list[0] as Sym;
            return head != null && (builtIn.Contains(head.Name, StringComparer.OrdinalIgnoreCase) || CommandRegistry.IsLispFunction(head.Name));
        }

        /// <summary>The value of an expression given as a prompt's answer, as the answer's text: a point "x,y,z", an
        /// entity (handent) its handle, a number or string as it is, nil "" (Enter).</summary>
        internal static string Answer(Document doc, string text)
        {
            int i = 0;
            object v;
            try { v = Eval(doc, Read(text, ref i), text); }
            catch (System.Exception e) { Host.ReportError(text, e); return null; }
            if (v == null) return "";
            if (v is ZwSoft.ZwCAD.Geometry.Point3d) { var p = (ZwSoft.ZwCAD.Geometry.Point3d)v; v = new[] { p.X, p.Y, p.Z }; }
            if (v is ZwSoft.ZwCAD.Geometry.Point2d) { var p = (ZwSoft.ZwCAD.Geometry.Point2d)v; v = new[] { p.X, p.Y }; }
            var seq = v as System.Collections.IEnumerable;
            if (seq != null && !(v is string)) return string.Join(",", seq.Cast<object>().Select(x => Convert.ToString(x, CultureInfo.InvariantCulture)));
            if (v is bool) return (bool)v ? "T" : "";
            return Convert.ToString(v, CultureInfo.InvariantCulture);
        }

        private static object Eval(Document doc, object expr, string source)
        {
            var list = expr as List<object>;
            if (list == null) return expr is Sym ? Symbol((Sym)expr) : expr;
            if (list.Count == 0) return null;
            var head = list[0] as Sym;
            if (head == null) return null;
            string fn = head.Name;
            var args = list.Skip(1).Select(a => a is List<object> ? Eval(doc, a, source) : (a is Sym ? Symbol((Sym)a) : a)).ToList();
            switch (fn.ToLowerInvariant())
            {
                case "command":
                case "vl-cmdf":
                    {
                        var sb = new StringBuilder();
                        foreach (var a in args) sb.Append(a == null ? "" : Convert.ToString(a, CultureInfo.InvariantCulture)).Append('\n');
                        Host.Execute(doc, sb.ToString());
                        return null;
                    }
                case "findfile":
                    return args.Count == 0 ? null : SupportPath.Find(Convert.ToString(args[0]), doc == null ? null : doc.Database);
                case "strcat":
                    // Any argument is turned into text here, whereas the host's strcat accepts
                    // only strings and fails on anything else.
                    return string.Concat(args.Select(a => Convert.ToString(a, CultureInfo.InvariantCulture)));
                case "handent":
                    {
                        // the entity name of a handle: the stand-in names entities by their handle
                        long h;
                        if (doc == null || args.Count == 0 || !long.TryParse(Convert.ToString(args[0]), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out h)) return null;
                        var o = doc.Database.GetByHandle(h);
                        // This gives the handle as a hex string, where the host's handent gives an
                        // entity name. A caller that passes this value on receives text, not an
                        // entity name.
                        return o == null || o.erased ? null : h.ToString("X");
                    }
                case "getvar":
                    return args.Count == 0 ? null : Application.GetSystemVariable(Convert.ToString(args[0]));
                case "setvar":
                    if (args.Count < 2) return null;
                    Application.SetSystemVariable(Convert.ToString(args[0]), args[1]);
                    return args[1];
                case "princ":
                case "prin1":
                case "print":
                    // All three write the plain text of the first argument and give nil. In the
                    // host's LISP they return their argument; prin1 and print also write strings
                    // in quotes, and print starts a new line and ends with a space.
                    if (args.Count > 0 && args[0] != null) Host.Write(Convert.ToString(args[0], CultureInfo.InvariantCulture));
                    return null;
            }
            if (CommandRegistry.IsLispFunction(fn))
            {
                var rb = args.Count == 0 ? null : new ResultBuffer(args.SelectMany(ToTyped).ToArray());
                try { return CommandRegistry.CallLisp(doc, fn, rb); }
                catch (System.Exception e) { Host.ReportError(fn, e); return null; }
            }
            // A function that is neither built in above nor a registered LISP function is not
            // evaluated. It is added to Host.NotAvailable, reported on the command line and gives
            // nil, where the host's LISP has its full set of functions.
            Host.NotAvailable.Add(source);
            Host.WriteLine("\nLISP function not available in the stand-in: " + fn + " (in " + source + ")");
            return null;
        }

        /// <summary>
        /// A symbol is never looked up: nil gives null, T gives true and any other symbol gives its
        /// own name as a string. In the host's LISP, an unbound symbol evaluates to nil.
        /// </summary>
        private static object Symbol(Sym s)
        {
            if (s.Name.Equals("nil", StringComparison.OrdinalIgnoreCase)) return null;
            if (s.Name.Equals("T", StringComparison.OrdinalIgnoreCase)) return true;
            return s.Name;
        }

        private static IEnumerable<TypedValue> ToTyped(object a)
        {
            if (a == null) { yield return new TypedValue((int)LispDataType.Nil); yield break; }
            if (a is bool) { yield return new TypedValue((bool)a ? (int)LispDataType.T_atom : (int)LispDataType.Nil); yield break; }
            if (a is string) { yield return new TypedValue((int)LispDataType.Text, a); yield break; }
            if (a is int)
            {
                int v = (int)a;
                if (v >= short.MinValue && v <= short.MaxValue) yield return new TypedValue((int)LispDataType.Int16, (short)v);
                else yield return new TypedValue((int)LispDataType.Int32, v);
                yield break;
            }
            if (a is double) { yield return new TypedValue((int)LispDataType.Double, a); yield break; }
            var l = a as List<object>;
            if (l != null)
            {
                yield return new TypedValue((int)LispDataType.ListBegin);
                foreach (var x in l) foreach (var t in ToTyped(x)) yield return t;
                yield return new TypedValue((int)LispDataType.ListEnd);
                yield break;
            }
            yield return new TypedValue((int)LispDataType.Text, Convert.ToString(a, CultureInfo.InvariantCulture));
        }

        private static string Print(object o)
        {
            if (o is string) return "\"" + o + "\"";
            if (o is bool) return (bool)o ? "T" : "nil";
            if (o is double) return ((double)o).ToString("R", CultureInfo.InvariantCulture);
            var rb = o as ResultBuffer;
            if (rb != null) return "(" + string.Join(" ", rb.AsArray().Select(t => Convert.ToString(t.Value, CultureInfo.InvariantCulture))) + ")";
            return Convert.ToString(o, CultureInfo.InvariantCulture);
        }

        private static object Read(string s, ref int i)
        {
            while (i < s.Length && char.IsWhiteSpace(s[i])) i++;
            if (i >= s.Length) return null;
            char c = s[i];
            if (c == '(')
            {
                i++;
                var list = new List<object>();
                while (true)
                {
                    while (i < s.Length && char.IsWhiteSpace(s[i])) i++;
                    if (i >= s.Length) break;
                    if (s[i] == ')') { i++; break; }
                    list.Add(Read(s, ref i));
                }
                return list;
            }
            if (c == '"')
            {
                i++;
                var sb = new StringBuilder();
                while (i < s.Length && s[i] != '"')
                {
                    if (s[i] == '\\' && i + 1 < s.Length)
                    {
                        i++;
                        char n = s[i];
                        sb.Append(n == 'n' ? '\n' : n == 't' ? '\t' : n == 'r' ? '\r' : n);
                    }
                    else sb.Append(s[i]);
                    i++;
                }
                i++;
                return sb.ToString();
            }
            // The quote is dropped and the quoted item is read as if it were unquoted, so a quoted
            // list later goes through Eval as a call: a list whose head is not a symbol gives nil.
            // The host's LISP keeps quoted data as it is.
            if (c == '\'') { i++; return Read(s, ref i); }
            int start = i;
            while (i < s.Length && !char.IsWhiteSpace(s[i]) && s[i] != '(' && s[i] != ')') i++;
            string atom = s.Substring(start, i - start);
            int iv;
            if (int.TryParse(atom, NumberStyles.Integer, CultureInfo.InvariantCulture, out iv)) return iv;
            double dv;
            if (double.TryParse(atom, NumberStyles.Float, CultureInfo.InvariantCulture, out dv)) return dv;
            return new Sym { Name = atom };
        }
    }
}
