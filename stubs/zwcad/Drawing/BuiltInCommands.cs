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
                // Only layer names are printed here, whereas the host's -LAYER ? lists each layer
                // with its state, and the host's -LAYER also offers options this stub lacks, such
                // as linetype and lineweight.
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
            return CommandLine.ReadToken(false);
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
    
        /// <summary>VPLAYER: Freeze/Thaw/Reset layers (name list with wildcards) in the Current viewport or in All
        /// viewports of the layout; Enter ends the command.</summary>
        internal static void VpLayer(Document doc)
        {
            if (doc == null) return;
            var db = doc.Database;
            if (db.TileMode) { Host.WriteLine("** Command not allowed in Model Tab **"); CommandLine.TakeRest(); return; }
            while (true)
            {
                CommandLine.Prompt("Enter an option [?/Freeze/Thaw/Reset/Vpvisdflt]: ");
                string opt = CommandLine.ReadToken(false);
                if (string.IsNullOrEmpty(opt)) return;
                opt = opt.TrimStart('_').ToUpperInvariant();
                // ? gives no output here, and Select at the next prompt is handled as Current,
                // whereas the host's VPLAYER lists frozen layers for ? and lets viewports be
                // picked for Select.
                if (opt == "?") continue;
                string names = AskNames();
                if (names == null) return;
                var layers = Layers(db, names);
                if (opt.StartsWith("V"))
                {
                    CommandLine.Prompt("Change default viewport visibility to [Frozen/Thawed]: ");
                    string ft = CommandLine.ReadToken(false);
                    if (ft == null) return;
                    foreach (var l in layers) l.vpDefault = ft.TrimStart('_').StartsWith("F", StringComparison.OrdinalIgnoreCase);
                    continue;
                }
                CommandLine.Prompt("Enter an option [All/Select/Current] <Current>: ");
                string where = CommandLine.ReadToken(false);
                if (where == null) return;
                where = where.TrimStart('_').ToUpperInvariant();
                var vps = new System.Collections.Generic.List<Viewport>();
                var layout = DrawingModel.CurrentLayout(db);
                if (where.StartsWith("A")) vps.AddRange(DrawingModel.Viewports(db, layout));
                else { var v = DrawingModel.ActiveViewport(db); if (v != null) vps.Add(v); else Host.WriteLine("No current viewport."); }
                foreach (var v in vps)
                {
                    foreach (var l in layers)
                    {
                        if (opt.StartsWith("F")) { if (!v.frozenLayers.Contains(l.handle)) v.frozenLayers.Add(l.handle); }
                        else if (opt.StartsWith("T")) v.frozenLayers.Remove(l.handle);
                        else if (opt.StartsWith("R")) { if (l.vpDefault) { if (!v.frozenLayers.Contains(l.handle)) v.frozenLayers.Add(l.handle); } else v.frozenLayers.Remove(l.handle); }
                    }
                    db.RaiseObjectModified(v);
                }
            }
        }

        /// <summary>SCRIPT: runs the lines of a script file (found on the support path) as typed; lines starting with ";"
        /// are comments.</summary>
        internal static void Script(Document doc)
        {
            CommandLine.Prompt("Enter script file name: ");
            string f = CommandLine.ReadToken(true);
            if (string.IsNullOrEmpty(f)) return;
            f = f.Trim().Trim('"');
            string path = SupportPath.Find(f, doc == null ? null : doc.Database) ?? SupportPath.Find(f + ".scr", doc == null ? null : doc.Database);
            if (path == null) { Host.WriteLine("Cannot find script file " + f); return; }
            Host.Execute(doc, string.Join("\n", System.IO.File.ReadAllLines(path).Where(l => !l.TrimStart().StartsWith(";"))) + "\n");
        }

        /// <summary>-BOUNDARY: internal points; each closed outline around one becomes a polyline on the current layer.</summary>
        internal static void Boundary(Document doc)
        {
            if (doc == null) return;
            while (true)
            {
                CommandLine.Prompt("Pick internal point: ");
                string s = CommandLine.ReadToken(false);
                if (string.IsNullOrEmpty(s)) return;
                ZwSoft.ZwCAD.Geometry.Point3d p;
                if (!CommandLine.TryPoint(s, ZwSoft.ZwCAD.Geometry.Point3d.Origin, out p)) { Host.WriteLine("Invalid point."); continue; }
                var pl = ZwcadStandin.Boundary.Trace(doc.Database, doc.Editor.UcsToWcs(p));
                if (pl == null) { Host.WriteLine("Valid hatch boundary not found."); continue; }
                var space = (BlockTableRecord)doc.Database.Get(doc.Database.CurrentSpaceId);
                pl.SetDatabaseDefaults(doc.Database);
                space.AppendEntity(pl);
                Host.WriteLine("BOUNDARY created 1 polyline");
            }
        }

        /// <summary>-INSERT: a block of the drawing or a drawing file (quoted path, or name found on the support path, as
        /// ZcadBlock.InsertBlock resolves it), insertion point (Enter asks again, as the CAD does), X scale (Enter 1),
        /// Y scale (Enter = X), rotation in degrees (Enter 0); the insert goes into the current space.</summary>
        internal static void Insert(Document doc)
        {
            if (doc == null) return;
            CommandLine.Prompt("Enter block name or [?]: ");
            string name = CommandLine.ReadToken(false);
            if (string.IsNullOrEmpty(name)) return;
            ZwSoft.ZwCAD.Geometry.Point3d p;
            while (true)
            {
                CommandLine.Prompt("Specify insertion point: ");
                string s = CommandLine.ReadToken(false);
                if (s == null) return;
                if (CommandLine.TryPoint(s, ZwSoft.ZwCAD.Geometry.Point3d.Origin, out p)) break;
            }
            double sx = Number("Enter X scale factor <1>: ", 1);
            double sy = double.IsNaN(sx) ? sx : Number("Enter Y scale factor <use X scale factor>: ", sx);
            double rot = double.IsNaN(sy) ? sy : Number("Specify rotation angle <0>: ", 0);
            if (double.IsNaN(rot)) return;
            var com = (ZWCAD.ZcadDocument)doc.ZcadDocument;
            ZWCAD.ZcadBlock space = com.ActiveSpace == ZWCAD.ZcActiveSpace.zcModelSpace ? (ZWCAD.ZcadBlock)com.ModelSpace : com.PaperSpace;
            space.InsertBlock(new[] { p.X, p.Y, p.Z }, name, sx, sy, sx, rot * Math.PI / 180);
        }

        /// <summary>A number answer; Enter gives the default, a cancel NaN.</summary>
        private static double Number(string prompt, double def)
        {
            while (true)
            {
                CommandLine.Prompt(prompt);
                string s = CommandLine.ReadToken(false);
                if (s == null) return double.NaN;
                if (s.Length == 0) return def;
                double d;
                if (CommandLine.TryNumber(s, out d)) return d;
            }
        }

        /// <summary>ZOOM: Center (point, height), Extents/All, Window (two corners) or a scale factor.</summary>
        internal static void Zoom(Document doc)
        {
            if (doc == null) return;
            var app = (ZWCAD.ZcadApplication)Application.ZcadApplication;
            CommandLine.Prompt("Specify corner of window, enter a scale factor (nX or nXP), or [All/Center/Extents/Window] <real time>: ");
            string opt = CommandLine.ReadToken(false);
            // Enter ends the command here instead of starting real-time zoom as the host does.
            if (string.IsNullOrEmpty(opt)) return;
            string o = opt.TrimStart('_').ToUpperInvariant();
            ZwSoft.ZwCAD.Geometry.Point3d a, b;
            if (o == "A" || o == "ALL" || o == "E" || o == "EXTENTS") { app.ZoomExtents(); return; }
            if (o == "C" || o == "CENTER")
            {
                CommandLine.Prompt("Specify center point: ");
                string c = CommandLine.ReadToken(false);
                if (c == null || !CommandLine.TryPoint(c, ZwSoft.ZwCAD.Geometry.Point3d.Origin, out a)) return;
                CommandLine.Prompt("Enter magnification or height: ");
                string h = CommandLine.ReadToken(false);
                double height;
                // A trailing X is stripped and the number is always used as a height, whereas the
                // host's ZOOM Center reads a number ending in X as a magnification.
                if (h == null || !CommandLine.TryNumber(h.TrimEnd('x', 'X'), out height)) return;
                app.ZoomCenter(new[] { a.X, a.Y, a.Z }, height);
                return;
            }
            if (o == "W" || o == "WINDOW")
            {
                CommandLine.Prompt("Specify first corner: ");
                string p1 = CommandLine.ReadToken(false);
                CommandLine.Prompt("Specify opposite corner: ");
                string p2 = CommandLine.ReadToken(false);
                if (p1 == null || p2 == null || !CommandLine.TryPoint(p1, ZwSoft.ZwCAD.Geometry.Point3d.Origin, out a) || !CommandLine.TryPoint(p2, ZwSoft.ZwCAD.Geometry.Point3d.Origin, out b)) return;
                app.ZoomWindow(new[] { a.X, a.Y, a.Z }, new[] { b.X, b.Y, b.Z });
                return;
            }
            double f;
            // The X and XP suffixes are stripped and every factor goes to ZoomScaled with one
            // scale type, so 2, 2X and 2XP act alike here, while the host scales relative to the
            // current view for nX and to paper space units for nXP.
            if (CommandLine.TryNumber(o.TrimEnd('X', 'P'), out f) && f > 0) { app.ZoomScaled(f, 0); return; }
            if (CommandLine.TryPoint(opt, ZwSoft.ZwCAD.Geometry.Point3d.Origin, out a))
            {
                CommandLine.Prompt("Specify opposite corner: ");
                string p2 = CommandLine.ReadToken(false);
                if (p2 != null && CommandLine.TryPoint(p2, ZwSoft.ZwCAD.Geometry.Point3d.Origin, out b)) app.ZoomWindow(new[] { a.X, a.Y, a.Z }, new[] { b.X, b.Y, b.Z });
            }
        }
    }
}
