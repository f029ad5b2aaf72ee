// Stand-in for the ZWCAD host: the command line. Everything the plug-in asks for (prompts of the managed Editor and
// of ZcadUtility, selections, jigs, file names with FILEDIA 0) reads from ONE input: the text that is being executed
// (SendCommand/SendStringToExecute strings, the rest of a typed line) and then Host.Input (the host sets it to
// stdin; tests set a StringReader). Default: no input (every prompt is cancelled).
//
// INPUT SYNTAX (as at a CAD command line):
//   - answers are separated by a space or a line end; an empty answer (two separators in a row, an empty line)
//     is Enter; a string prompt that allows spaces takes the rest of the line.
//   - "ESC" or "^C" (or the end of the input) cancels the prompt.
//   - points: "x,y" or "x,y,z" (current UCS), "@dx,dy[,dz]" relative to the base/last point, "@dist<angle"
//     (degrees). Numbers use '.' as the decimal separator.
//   - entities (GetEntity, ZcadUtility.GetEntity): a handle (hex, as LIST prints it), "L" for the last entity, or
//     a point "x,y" that picks the nearest entity within the pick box.
//   - selections (GetSelection, SelectOnScreen): one line of items separated by spaces: handles, picks "x,y",
//     "ALL" (everything in the current space on thawed layers), "L" (last), "P" (previous), "W x1,y1 x2,y2"
//     (window), "C x1,y1 x2,y2" (crossing). An empty line selects nothing.
//   - a LISP expression at a prompt answers with its value: (handent "2A") the entity, (getvar "VIEWCTR") the point.
//   - keywords: the keyword or an unambiguous start of it; angles: degrees or a point (direction from the base point).
//   - at the command prompt: a command name (optional leading "_", "." or "'"), or a LISP call "(NAME args...)" of
//     a registered LISP function; "(command "A" "B" ...)" runs "A B ..." as typed.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using ZwSoft.ZwCAD.ApplicationServices;
using ZwSoft.ZwCAD.DatabaseServices;
using ZwSoft.ZwCAD.Geometry;

namespace ZwcadStandin
{
    internal static class CommandLine
    {
        private static readonly object sync = new object();
        private static StringBuilder pending = new StringBuilder();

        internal static bool HasPending { get { lock (sync) return pending.Length > 0; } }

        /// <summary>Starts executing text: it is read before what was pending; returns what was pending.</summary>
        internal static string Push(string text)
        {
            lock (sync)
            {
                string old = pending.ToString();
                pending = new StringBuilder(text ?? "");
                return old;
            }
        }

        internal static void Restore(string old)
        {
            lock (sync) { if (!string.IsNullOrEmpty(old)) pending.Append(old); }
        }

        /// <summary>Drops what is left of the text being executed (an unknown command consumes its arguments).</summary>
        internal static string TakeRest()
        {
            lock (sync) { string s = pending.ToString(); pending.Clear(); return s; }
        }

        /// <summary>Shows a prompt on a new line of the command line.</summary>
        internal static void Prompt(string message)
        {
            if (string.IsNullOrEmpty(message)) return;
            Host.Write(message.StartsWith("\n") || message.StartsWith("\r") ? message : "\n" + message);
        }

        private static bool Fill()
        {
            if (pending.Length > 0) return true;
            string line;
            try { line = Host.Input == null ? null : Host.Input.ReadLine(); }
            catch (ObjectDisposedException) { line = null; }
            if (line == null) return false;
            if (Host.EchoInput) Host.WriteLine(line);
            pending.Append(line).Append('\n');
            return true;
        }

        /// <summary>The next answer: up to a space or line end (allowSpaces: line end only); "" = Enter, null = cancel.</summary>
        internal static string ReadToken(bool allowSpaces)
        {
            lock (sync)
            {
                if (!Fill()) return null;
                // a LISP expression (of a function the stand-in knows) answers with its value, e.g. (handent "2A") an
                // entity, (getvar "VIEWCTR") a point; other text in parentheses is taken as it is
                if (pending.Length > 0 && pending[0] == '(')
                {
                    int end = ExpressionEnd(pending.ToString());
                    if (end > 0 && Lisp.Evaluates(pending.ToString(0, end)))
                    {
                        string expr = pending.ToString(0, end);
                        int n = end;
                        if (n < pending.Length && (pending[n] == ' ' || pending[n] == '\n' || pending[n] == '\r'))
                        {
                            n++;
                            if (pending[end] == '\r' && n < pending.Length && pending[n] == '\n') n++;
                        }
                        pending.Remove(0, n);
                        return Lisp.Answer(Host.ActiveDocument, expr);
                    }
                }
                var sb = new StringBuilder();
                int i = 0;
                // a quoted answer keeps its spaces
                if (pending.Length > 0 && pending[0] == '"')
                {
                    int end = pending.ToString().IndexOf('"', 1);
                    if (end > 0)
                    {
                        sb.Append(pending.ToString(1, end - 1));
                        i = end + 1;
                    }
                }
                for (; i < pending.Length; i++)
                {
                    char c = pending[i];
                    if (c == '\n' || c == '\r' || (!allowSpaces && c == ' ')) break;
                    sb.Append(c);
                }
                if (i < pending.Length)
                {
                    char sep = pending[i];
                    i++;
                    if (sep == '\r' && i < pending.Length && pending[i] == '\n') i++;
                }
                pending.Remove(0, i);
                string t = sb.ToString();
                if (t.Equals("ESC", StringComparison.OrdinalIgnoreCase) || t == "^C" || t == "\u001b") return null;
                return t;
            }
        }

        /// <summary>The length of the balanced "(...)" expression at the start of s (strings may hold parentheses), 0 if
        /// it does not close.</summary>
        private static int ExpressionEnd(string s)
        {
            int depth = 0; bool inStr = false;
            for (int j = 0; j < s.Length; j++)
            {
                char c = s[j];
                if (c == '"' && (j == 0 || s[j - 1] != '\\')) inStr = !inStr;
                else if (!inStr && c == '(') depth++;
                else if (!inStr && c == ')') { depth--; if (depth == 0) return j + 1; }
            }
            return 0;
        }

        /// <summary>The next command-line item at the command prompt: a command name or a balanced "(...)" expression;
        /// null at the end of the input.</summary>
        internal static string ReadCommand(bool fromInput)
        {
            lock (sync)
            {
                while (true)
                {
                    if (pending.Length == 0 && (!fromInput || !Fill())) return null;
                    // skip separators between commands
                    int i = 0;
                    while (i < pending.Length && (pending[i] == ' ' || pending[i] == '\n' || pending[i] == '\r' || pending[i] == '\t')) i++;
                    pending.Remove(0, i);
                    if (pending.Length == 0) { if (!fromInput) return null; continue; }
                    if (pending[0] == '(')
                    {
                        int depth = 0; bool inStr = false; int j = 0;
                        for (; j < pending.Length; j++)
                        {
                            char c = pending[j];
                            if (c == '"' && (j == 0 || pending[j - 1] != '\\')) inStr = !inStr;
                            else if (!inStr && c == '(') depth++;
                            else if (!inStr && c == ')') { depth--; if (depth == 0) { j++; break; } }
                        }
                        if (depth > 0 && fromInput && Fill2()) continue;
                        string expr = pending.ToString(0, Math.Min(j, pending.Length));
                        pending.Remove(0, Math.Min(j, pending.Length));
                        return expr;
                    }
                    return ReadToken(false);
                }
            }
        }

        private static bool Fill2()
        {
            string line = Host.Input == null ? null : Host.Input.ReadLine();
            if (line == null) return false;
            pending.Append(line).Append('\n');
            return true;
        }

        internal static bool TryNumber(string s, out double d)
        {
            return double.TryParse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out d);
        }

        /// <summary>"x,y[,z]", "@dx,dy[,dz]" (relative to basePoint) or "@dist&lt;angle" / "dist&lt;angle" (degrees).</summary>
        internal static bool TryPoint(string s, Point3d basePoint, out Point3d p)
        {
            p = Point3d.Origin;
            s = s.Trim();
            bool rel = s.StartsWith("@");
            if (rel) s = s.Substring(1);
            if (rel && s.Length == 0) { p = basePoint; return true; }
            int lt = s.IndexOf('<');
            if (lt > 0)
            {
                double dist, ang;
                if (!TryNumber(s.Substring(0, lt), out dist) || !TryNumber(s.Substring(lt + 1), out ang)) return false;
                var o = rel ? basePoint : Point3d.Origin;
                p = new Point3d(o.X + dist * Math.Cos(ang * Math.PI / 180), o.Y + dist * Math.Sin(ang * Math.PI / 180), o.Z);
                return true;
            }
            var parts = s.Split(',');
            if (parts.Length < 2 || parts.Length > 3) return false;
            var v = new double[3];
            for (int i = 0; i < parts.Length; i++) if (!TryNumber(parts[i], out v[i])) return false;
            p = rel ? new Point3d(basePoint.X + v[0], basePoint.Y + v[1], basePoint.Z + v[2]) : new Point3d(v[0], v[1], v[2]);
            return true;
        }

        /// <summary>An entity answer: handle, "L" or a pick "x,y" (UCS); the picked point is returned in WCS.</summary>
        internal static Entity ParseEntity(Document doc, string s, out Point3d picked)
        {
            picked = Point3d.Origin;
            var db = doc.Database;
            s = s.Trim();
            Point3d p;
            if (s.Contains(",") && TryPoint(s, Point3d.Origin, out p))
            {
                var wcs = doc.Editor.UcsToWcs(p);
                var id = Selection.AtPoint(db, wcs);
                picked = wcs;
                return id.IsNull ? null : (Entity)db.Get(id);
            }
            Entity e = null;
            if (s.Equals("L", StringComparison.OrdinalIgnoreCase) || s.Equals("LAST", StringComparison.OrdinalIgnoreCase))
            {
                var id = Selection.Last(db);
                e = id.IsNull ? null : (Entity)db.Get(id);
            }
            else
            {
                long h;
                if (long.TryParse(s, NumberStyles.HexNumber, CultureInfo.InvariantCulture, out h)) e = db.GetByHandle(h) as Entity;
            }
            if (e == null || e.erased) return null;
            var prims = e.Primitives().ToList();
            picked = prims.Count > 0 ? prims[0].P0 : (e.BoundsOrNull().HasValue ? e.BoundsOrNull().Value.MinPoint : Point3d.Origin);
            return e;
        }

        /// <summary>A selection answer (one line); null when cancelled.</summary>
        internal static List<ObjectId> ReadSelection(Document doc, bool single)
        {
            string line = ReadToken(true);
            if (line == null) return null;
            return ParseSelection(doc, line, single);
        }

        /// <summary>The objects named by a selection answer line.</summary>
        internal static List<ObjectId> ParseSelection(Document doc, string line, bool single)
        {
            var db = doc.Database;
            var ids = new List<ObjectId>();
            var items = line.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
            for (int i = 0; i < items.Length; i++)
            {
                string it = items[i];
                string u = it.ToUpperInvariant();
                if (u == "ALL") ids.AddRange(Selection.CurrentSpace(db, true));
                else if (u == "P" || u == "PREVIOUS") ids.AddRange(doc.previousSelection.Where(x => x.IsValid && !x.IsErased));
                else if ((u == "W" || u == "C") && i + 2 < items.Length)
                {
                    Point3d a, b;
                    if (TryPoint(items[i + 1], Point3d.Origin, out a) && TryPoint(items[i + 2], Point3d.Origin, out b))
                        ids.AddRange(Selection.Window(db, doc.Editor.UcsToWcs(a), doc.Editor.UcsToWcs(b), u == "C"));
                    i += 2;
                }
                else
                {
                    Point3d picked;
                    var e = ParseEntity(doc, it, out picked);
                    if (e != null) ids.Add(e.Id);
                    else Host.WriteLine("Not an object: " + it);
                }
                if (single && ids.Count > 0) break;
            }
            return ids.Distinct().ToList();
        }
    }
}
