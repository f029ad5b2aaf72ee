// Stand-in for the ZWCAD host: the few built-in CAD commands the plug-in sends itself (the command-line forms of
// LAYER and SETVAR); other built-in commands are not available in the stand-in.
using System;
using System.Linq;
using ZwSoft.ZwCAD.ApplicationServices;
using ZwSoft.ZwCAD.Colors;
using ZwSoft.ZwCAD.DatabaseServices;

namespace ZwcadStandin
{
    internal static class BuiltInCommands
    {
        /// <summary>-LAYER: options ?/Make/Set/New/ON/OFF/Color/Freeze/Thaw/LOck/Unlock (layer names may be comma lists
        /// with wildcards); Enter ends the command.</summary>
        internal static void Layer(Document doc)
        {
            if (doc == null) return;
            var db = doc.Database;
            while (true)
            {
                CommandLine.Prompt("Enter an option [?/Make/Set/New/ON/OFF/Color/Freeze/Thaw/LOck/Unlock]: ");
                string opt = CommandLine.ReadToken(false);
                if (string.IsNullOrEmpty(opt)) return;
                opt = opt.TrimStart('_').ToUpperInvariant();
                if (opt == "?") { foreach (var l in Layers(db, "*")) Host.WriteLine(l.Name); continue; }
                if (opt == "C" || opt == "COLOR")
                {
                    CommandLine.Prompt("New color: ");
                    string c = CommandLine.ReadToken(false);
                    if (c == null) return;
                    short aci;
                    if (!short.TryParse(c, out aci) || aci < 1 || aci > 255) { Host.WriteLine("Invalid color."); continue; }
                    string names = AskNames();
                    if (names == null) return;
                    foreach (var l in Layers(db, names)) l.color = Color.FromColorIndex(ColorMethod.ByAci, aci);
                    continue;
                }
                string pattern = AskNames();
                if (pattern == null) return;
                switch (opt)
                {
                    case "M": case "MAKE": case "N": case "NEW":
                        foreach (var n in pattern.Split(',').Where(x => x.Length > 0))
                        {
                            var lt = (LayerTable)db.Get(db.LayerTableId);
                            if (!lt.Has(n)) { lt.Add(new LayerTableRecord { Name = n }); }
                            if (opt.StartsWith("M")) db.Clayer = lt[n];
                        }
                        break;
                    case "S": case "SET":
                        {
                            var l = ((LayerTable)db.Get(db.LayerTableId)).Find(pattern);
                            if (l == null) Host.WriteLine("Cannot find layer \"" + pattern + "\".");
                            else db.Clayer = l.Id;
                            break;
                        }
                    case "ON": foreach (var l in Layers(db, pattern)) l.isOff = false; break;
                    case "OFF": foreach (var l in Layers(db, pattern)) l.isOff = true; break;
                    case "F": case "FREEZE":
                        foreach (var l in Layers(db, pattern))
                            if (l.handle == db.clayer) Host.WriteLine("Cannot freeze layer \"" + l.Name + "\".  It is the CURRENT layer.");
                            else l.isFrozen = true;
                        break;
                    case "T": case "THAW": foreach (var l in Layers(db, pattern)) l.isFrozen = false; break;
                    case "LO": case "LOCK": foreach (var l in Layers(db, pattern)) l.isLocked = true; break;
                    case "U": case "UNLOCK": foreach (var l in Layers(db, pattern)) l.isLocked = false; break;
                    default: Host.WriteLine("Invalid option keyword: " + opt); break;
                }
                foreach (var l in Layers(db, pattern)) db.RaiseObjectModified(l);
            }
        }

        private static string AskNames()
        {
            CommandLine.Prompt("Enter name list of layer(s): ");
            return CommandLine.ReadToken(true);
        }

        private static System.Collections.Generic.List<LayerTableRecord> Layers(Database db, string pattern)
        {
            return ((LayerTable)db.Get(db.LayerTableId)).Records().OfType<LayerTableRecord>().Where(l => Selection.WcMatch(l.Name, pattern)).ToList();
        }

        /// <summary>SETVAR: variable name, then the new value.</summary>
        internal static void SetVar(Document doc)
        {
            CommandLine.Prompt("Enter variable name: ");
            string n = CommandLine.ReadToken(false);
            if (string.IsNullOrEmpty(n)) return;
            object cur = Application.GetSystemVariable(n);
            CommandLine.Prompt("Enter new value for " + n.ToUpperInvariant() + " <" + cur + ">: ");
            string v = CommandLine.ReadToken(cur is string);
            if (string.IsNullOrEmpty(v)) return;
            Application.SetSystemVariable(n, v);
        }
    }
}
