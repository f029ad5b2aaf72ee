// Stand-in for the ZWCAD host: the standard content of a new drawing and the layout/viewport rules (current layout,
// paper space blocks, TILEMODE and CVPORT).
using System;
using System.Collections.Generic;
using System.Linq;
using ZwSoft.ZwCAD.Colors;
using ZwSoft.ZwCAD.DatabaseServices;
using ZwSoft.ZwCAD.Runtime;

namespace ZwcadStandin
{
    internal static class DefaultDrawing
    {
        /// <summary>Tables, layer 0, linetypes ByBlock/ByLayer/Continuous, text style Standard, dimension styles
        /// Standard and ISO-25 (current), multileader style Standard, layouts Model and Layout1.</summary>
        internal static void Build(Database db)
        {
            db.blockTable = db.AddObject(new BlockTable(), ObjectId.Null, 0, false).h;
            db.layerTable = db.AddObject(new LayerTable(), ObjectId.Null, 0, false).h;
            db.textStyleTable = db.AddObject(new TextStyleTable(), ObjectId.Null, 0, false).h;
            db.linetypeTable = db.AddObject(new LinetypeTable(), ObjectId.Null, 0, false).h;
            // No viewport table is made here, unlike a real ZWCAD database, which has one holding
            // the *Active model-space viewport.
            db.viewTable = db.AddObject(new ViewTable(), ObjectId.Null, 0, false).h;
            db.ucsTable = db.AddObject(new UcsTable(), ObjectId.Null, 0, false).h;
            db.regAppTable = db.AddObject(new RegAppTable(), ObjectId.Null, 0, false).h;
            db.dimStyleTable = db.AddObject(new DimStyleTable(), ObjectId.Null, 0, false).h;
            // The named-object dictionary gets only the four entries below in this stub, while a
            // new ZWCAD drawing also carries others, such as ACAD_MLINESTYLE and ACAD_TABLESTYLE.
            db.namedDict = db.AddObject(new DBDictionary(), ObjectId.Null, 0, false).h;

            var nod = (DBDictionary)db.GetByHandle(db.namedDict);
            db.groupDict = nod.SetAt("ACAD_GROUP", new DBDictionary()).h;
            db.layoutDict = nod.SetAt("ACAD_LAYOUT", new DBDictionary()).h;
            db.mleaderDict = nod.SetAt("ACAD_MLEADERSTYLE", new DBDictionary()).h;
            nod.SetAt("ACAD_PLOTSETTINGS", new DBDictionary());

            var lts = (LinetypeTable)db.GetByHandle(db.linetypeTable);
            lts.Add(new LinetypeTableRecord { name = "ByBlock" });
            long bylayer = lts.Add(new LinetypeTableRecord { name = "ByLayer" }).h;
            long cont = lts.Add(new LinetypeTableRecord { name = "Continuous", description = "Solid line" }).h;
            db.celtype = bylayer;

            var layers = (LayerTable)db.GetByHandle(db.layerTable);
            db.clayer = layers.Add(new LayerTableRecord { name = "0", linetype = cont, color = Color.FromColorIndex(ColorMethod.ByAci, 7) }).h;

            var styles = (TextStyleTable)db.GetByHandle(db.textStyleTable);
            db.textstyle = styles.Add(new TextStyleTableRecord { name = "Standard" }).h;

            ((RegAppTable)db.GetByHandle(db.regAppTable)).Add(new RegAppTableRecord { name = "ACAD" });

            var dims = (DimStyleTable)db.GetByHandle(db.dimStyleTable);
            dims.Add(new DimStyleTableRecord { name = "Standard" });
            db.dimstyle = dims.Add(new DimStyleTableRecord { name = "ISO-25" }).h;

            var ml = (DBDictionary)db.GetByHandle(db.mleaderDict);
            db.mleaderstyle = ml.SetAt("Standard", new MLeaderStyle { name = "Standard" }).h;

            var bt = (BlockTable)db.GetByHandle(db.blockTable);
            var ms = new BlockTableRecord { name = BlockTableRecord.ModelSpace };
            db.modelSpace = bt.Add(ms).h;
            var ps = new BlockTableRecord { name = BlockTableRecord.PaperSpace };
            bt.Add(ps);

            var lod = (DBDictionary)db.GetByHandle(db.layoutDict);
            var model = new Layout { name = "Model", modelType = true, tabOrder = 0, block = ms.handle };
            lod.SetAt("Model", model);
            ms.layout = model.handle;
            var l1 = new Layout { name = "Layout1", tabOrder = 1, block = ps.handle };
            lod.SetAt("Layout1", l1);
            ps.layout = l1.handle;
        }
    }

    internal static class DrawingModel
    {
        internal static IEnumerable<Layout> Layouts(Database db)
        {
            var d = db.GetByHandle(db.layoutDict) as DBDictionary;
            if (d == null) return Enumerable.Empty<Layout>();
            return d.Values().OfType<Layout>().OrderBy(l => l.tabOrder).ToList();
        }

        internal static Layout FindLayout(Database db, string name)
        {
            return Layouts(db).FirstOrDefault(l => string.Equals(l.name, name, StringComparison.OrdinalIgnoreCase));
        }

        internal static Layout CurrentLayout(Database db) { return FindLayout(db, Convert.ToString(db.sysvars.Get("CTAB"))) ?? FindLayout(db, "Model"); }

        internal static Layout LastPaperLayout(Database db)
        {
            var ps = ((BlockTable)db.Get(db.BlockTableId)).Find(BlockTableRecord.PaperSpace) as BlockTableRecord;
            var l = ps == null ? null : db.GetByHandle(ps.layout) as Layout;
            return l ?? Layouts(db).First(x => !x.modelType);
        }

        internal static BlockTableRecord BlockOf(Layout l) { return l.db.GetByHandle(l.block) as BlockTableRecord; }

        /// <summary>Makes a layout current: CTAB, TILEMODE, the *Paper_Space block name and CVPORT follow.</summary>
        internal static void SwitchLayout(Database db, string name)
        {
            var target = FindLayout(db, name);
            if (target == null) throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.KeyNotFound, "layout " + name);
            var cur = CurrentLayout(db);
            if (cur != null && !cur.modelType) cur.lastCvport = Convert.ToInt32(db.sysvars.Get("CVPORT"));
            bool wasTile = Convert.ToInt32(db.sysvars.Get("TILEMODE")) == 1;
            db.sysvars.SetRaw("CTAB", target.name);
            if (target.modelType)
            {
                db.sysvars.SetRaw("TILEMODE", (short)1);
                db.sysvars.SetRaw("CVPORT", (short)2);
            }
            else
            {
                db.sysvars.SetRaw("TILEMODE", (short)0);
                MakeActivePaperSpace(db, target);
                int cv = target.lastCvport;
                if (cv > 1 && FindViewport(db, target, cv) == null) cv = 1;
                db.sysvars.SetRaw("CVPORT", (short)cv);
            }
            db.RaiseSysVar("CTAB");
            if (wasTile != target.modelType) db.RaiseSysVar("TILEMODE");
            LayoutManager.For(db).RaiseSwitched(target);
        }

        /// <summary>The active layout's block is always the one named *Paper_Space; names swap on a switch.</summary>
        private static void MakeActivePaperSpace(Database db, Layout target)
        {
            var block = BlockOf(target);
            if (block == null || string.Equals(block.name, BlockTableRecord.PaperSpace, StringComparison.OrdinalIgnoreCase)) return;
            var bt = (BlockTable)db.Get(db.BlockTableId);
            var current = bt.Find(BlockTableRecord.PaperSpace) as BlockTableRecord;
            string old = block.name;
            if (current != null) current.name = old;
            block.name = BlockTableRecord.PaperSpace;
        }

        internal static IEnumerable<Viewport> Viewports(Database db, Layout l)
        {
            var b = BlockOf(l);
            return b == null ? Enumerable.Empty<Viewport>() : b.Entities().OfType<Viewport>();
        }

        internal static Viewport FindViewport(Database db, Layout l, int number)
        {
            return Viewports(db, l).FirstOrDefault(v => v.on && v.number == number);
        }

        /// <summary>The floating viewport that is active (TILEMODE 0 and CVPORT &gt; 1), or null.</summary>
        internal static Viewport ActiveViewport(Database db)
        {
            if (Convert.ToInt32(db.sysvars.Get("TILEMODE")) == 1) return null;
            int cv = Convert.ToInt32(db.sysvars.Get("CVPORT"));
            if (cv <= 1) return null;
            return FindViewport(db, CurrentLayout(db), cv);
        }

        internal static void SetCvport(Database db, int number)
        {
            // With TILEMODE 1 this stub accepts only CVPORT 2, while ZWCAD also accepts the
            // numbers of further tiled model-space viewports.
            if (Convert.ToInt32(db.sysvars.Get("TILEMODE")) == 1)
            {
                if (number != 2) throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput, "CVPORT " + number);
                return;
            }
            if (number != 1 && FindViewport(db, CurrentLayout(db), number) == null)
                throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput, "no viewport " + number);
            db.sysvars.SetRaw("CVPORT", (short)number);
            db.RaiseSysVar("CVPORT");
        }

        internal static int NextViewportNumber(Database db)
        {
            int max = 1;
            foreach (var l in Layouts(db)) foreach (var v in Viewports(db, l)) max = Math.Max(max, v.number);
            return max + 1;
        }

        internal static Layout CreateLayout(Database db, string name)
        {
            if (string.IsNullOrEmpty(name) || !SymbolUtilityServices.IsValidSymbolName(name, false)) throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.InvalidInput, "layout name " + name);
            if (FindLayout(db, name) != null) throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.DuplicateKey, name);
            var bt = (BlockTable)db.Get(db.BlockTableId);
            int i = 0;
            while (bt.Find(BlockTableRecord.PaperSpace + i) != null) i++;
            var block = new BlockTableRecord();
            block.name = BlockTableRecord.PaperSpace + i;
            bt.Add(block);
            var lod = (DBDictionary)db.GetByHandle(db.layoutDict);
            var l = new Layout { name = name, tabOrder = Layouts(db).Max(x => x.tabOrder) + 1, block = block.handle };
            lod.SetAt(name, l);
            block.layout = l.handle;
            return l;
        }

        internal static void DeleteLayout(Database db, Layout l)
        {
            if (l.modelType) throw new ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.NotApplicable, "the Model layout cannot be deleted");
            if (string.Equals(CurrentLayout(db).name, l.name, StringComparison.OrdinalIgnoreCase)) SwitchLayout(db, "Model");
            var block = BlockOf(l);
            var lod = (DBDictionary)db.GetByHandle(db.layoutDict);
            lod.Remove(l.Id);
            l.erased = true;
            if (block != null)
            {
                foreach (var e in block.Entities().ToList()) e.erased = true;
                bool wasActive = string.Equals(block.name, BlockTableRecord.PaperSpace, StringComparison.OrdinalIgnoreCase);
                block.erased = true;
                block.name = "*Deleted" + block.handle.ToString("X");
                if (wasActive)
                {
                    var next = Layouts(db).FirstOrDefault(x => !x.modelType) ?? CreateLayout(db, "Layout1");
                    MakeActivePaperSpace(db, next);
                }
            }
            db.RaiseObjectErased(l, true);
        }
    }
}
