// Stand-in for the ZWCAD host API: ZwSoft.ZwCAD.Windows (palette sets as real WinForms windows, the colour,
// linetype and file dialogs), ZwSoft.ZwCAD.Internal and ZwSoft.ZwCAD.GraphicsInterface as far as the plug-in uses them.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZwSoft.ZwCAD.ApplicationServices;
using ZwSoft.ZwCAD.DatabaseServices;
using ZwcadStandin;
using Application = ZwSoft.ZwCAD.ApplicationServices.Application;

namespace ZwSoft.ZwCAD.Windows
{
    [Flags]
    public enum DockSides { None = 0, Left = 0x1000, Right = 0x2000, Top = 0x4000, Bottom = 0x8000 }

    public enum StateEventIndex { Show = 0, Hide = 1, ThemeChange = 2, ShowOnHover = 3 }

    [Flags]
    public enum PaletteSetStyles
    {
        NameEditable = 1, ShowPropertiesMenu = 2, ShowAutoHideButton = 4, ShowCloseButton = 8, Snappable = 16, ShowTabForSingle = 64,
        UsePaletteNameAsTitleForSingle = 128, SingleRowDock = 512, SingleColDock = 4096, NoTitleBar = 32768, Notify = 8192,
    }

    public class PaletteSetStateEventArgs : EventArgs
    {
        public PaletteSetStateEventArgs(StateEventIndex state) { NewState = state; }
        public StateEventIndex NewState { get; private set; }
    }
    public delegate void PaletteSetStateEventHandler(object sender, PaletteSetStateEventArgs e);

    public class Palette
    {
        internal Palette(string name, Control control) { Name = name; Control = control; }
        public string Name { get; set; }
        internal Control Control { get; private set; }
    }

    /// <summary>A palette window: Add hosts controls (one tab each when there are several), Visible shows or hides it
    /// (raising StateChanged), closing the window hides it; PaletteSetDestroy is raised when the host shuts down.</summary>
    public class PaletteSet : IDisposable
    {
        private readonly PaletteForm form;
        private readonly List<Palette> palettes = new List<Palette>();
        private TabControl tabs;
        private DockSides dock = DockSides.None;
        private bool autoRollUp, rolledUp, keepFocus;

        internal static readonly List<PaletteSet> All = new List<PaletteSet>();

        public PaletteSet(string name) : this(name, null, Guid.Empty) { }
        public PaletteSet(string name, Guid toolID) : this(name, null, toolID) { }
        public PaletteSet(string name, string cmd, Guid toolID)
        {
            Name = name; Command = cmd; Id = toolID;
            form = new PaletteForm(this) { Text = name, ShowInTaskbar = false, FormBorderStyle = FormBorderStyle.SizableToolWindow, StartPosition = FormStartPosition.Manual, Size = new Size(300, 600) };
            lock (All) All.Add(this);
        }

        public string Name { get; set; }
        public string Command { get; private set; }
        public Guid Id { get; private set; }
        public int Count { get { return palettes.Count; } }
        public Palette this[int index] { get { return palettes[index]; } }
        /// <summary>
        /// Style, Opacity and DockEnabled are only stored here and Anchored is fixed at false, so
        /// the window's border, transparency and docking never change; the host applies these
        /// settings to its palette window.
        /// </summary>
        public PaletteSetStyles Style { get; set; }
        public int Opacity { get; set; }
        public bool Anchored { get { return false; } }
        public DockSides DockEnabled { get; set; }
        /// <summary>The window that hosts the palettes.</summary>
        public Form Window { get { return form; } }

        public Palette Add(string name, Control control)
        {
            var p = new Palette(name, control);
            palettes.Add(p);
            control.Dock = DockStyle.Fill;
            if (palettes.Count == 1)
            {
                form.Controls.Add(control);
            }
            else
            {
                if (tabs == null)
                {
                    var first = palettes[0];
                    form.Controls.Remove(first.Control);
                    tabs = new TabControl { Dock = DockStyle.Fill };
                    var page0 = new TabPage(first.Name);
                    page0.Controls.Add(first.Control);
                    tabs.TabPages.Add(page0);
                    form.Controls.Add(tabs);
                }
                var page = new TabPage(name);
                page.Controls.Add(control);
                tabs.TabPages.Add(page);
            }
            return p;
        }

        public void Activate(int index) { if (tabs != null && index < tabs.TabPages.Count) tabs.SelectedIndex = index; }

        public bool Visible
        {
            get { return form.Visible; }
            set
            {
                if (value == form.Visible) return;
                if (value) { form.Show(); RaiseState(StateEventIndex.Show); }
                else { form.Hide(); RaiseState(StateEventIndex.Hide); }
            }
        }

        public string Text { get { return form.Text; } set { form.Text = value; } }
        public Icon Icon { get { return form.Icon; } set { form.Icon = value; } }
        public Size MinimumSize { get { return form.MinimumSize; } set { form.MinimumSize = value; } }
        public Size Size { get { return form.Size; } set { form.Size = value; } }
        public Point Location { get { return form.Location; } set { form.Location = value; } }
        /// <summary>
        /// Dock, KeepFocus, AutoRollUp and RolledUp are plain fields here: setting Dock does not
        /// dock the form and RolledUp does not collapse it, unlike the host's palette set.
        /// </summary>
        public DockSides Dock { get { return dock; } set { dock = value; } }
        public bool KeepFocus { get { return keepFocus; } set { keepFocus = value; } }
        public bool AutoRollUp { get { return autoRollUp; } set { autoRollUp = value; } }
        public bool RolledUp { get { return rolledUp; } set { rolledUp = value; } }
        public void CopyTo(Palette[] array, int index) { palettes.CopyTo(array, index); }

        public event PaletteSetStateEventHandler StateChanged;
        public event EventHandler PaletteSetDestroy;
        public event EventHandler SizeChanged;

        internal void RaiseState(StateEventIndex s) { var h = StateChanged; if (h != null) h(this, new PaletteSetStateEventArgs(s)); }
        internal void RaiseSizeChanged() { var h = SizeChanged; if (h != null) h(this, EventArgs.Empty); }

        /// <summary>Destroys the window (the host does this when it shuts down).</summary>
        public void Dispose()
        {
            var h = PaletteSetDestroy; if (h != null) h(this, EventArgs.Empty);
            lock (All) All.Remove(this);
            form.Destroying = true;
            form.Close();
            form.Dispose();
        }

        private sealed class PaletteForm : Form
        {
            private readonly PaletteSet owner;
            internal bool Destroying;
            internal PaletteForm(PaletteSet owner) { this.owner = owner; Name = "PaletteSet"; }
            protected override void OnFormClosing(FormClosingEventArgs e)
            {
                if (!Destroying && e.CloseReason == CloseReason.UserClosing) { e.Cancel = true; Hide(); owner.RaiseState(StateEventIndex.Hide); }
                base.OnFormClosing(e);
            }
            protected override void OnSizeChanged(EventArgs e) { base.OnSizeChanged(e); if (owner != null) owner.RaiseSizeChanged(); }
        }
    }

    /// <summary>The host's colour dialog: an ACI number (1-255, 256 = ByLayer, 0 = ByBlock).</summary>
    public class ColorDialog
    {
        public ColorDialog() { Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7); IncludeByBlockByLayer = true; }
        public Colors.Color Color { get; set; }
        public bool IncludeByBlockByLayer { get; set; }
        /// <summary>
        /// Ignored in this stub, which only offers an index box; in the host this chooses which
        /// colour tabs (index, true colour, colour books) the dialog shows.
        /// </summary>
        public void SetDialogTabs(int value) { }

        public DialogResult ShowDialog()
        {
            using (var f = new Form { Text = "Select Color", Name = "ZwColorDialog", FormBorderStyle = FormBorderStyle.FixedDialog, ClientSize = new Size(260, 90), StartPosition = FormStartPosition.CenterScreen })
            {
                var num = new NumericUpDown { Name = "ColorIndex", Minimum = IncludeByBlockByLayer ? 0 : 1, Maximum = IncludeByBlockByLayer ? 256 : 255, Value = Color.ColorIndex, Location = new Point(10, 10), Width = 100 };
                var ok = new Button { Text = "OK", Name = "OK", DialogResult = DialogResult.OK, Location = new Point(90, 50) };
                var cancel = new Button { Text = "Cancel", Name = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(175, 50) };
                f.Controls.AddRange(new Control[] { num, ok, cancel });
                f.AcceptButton = ok; f.CancelButton = cancel;
                var r = f.ShowDialog();
                if (r == DialogResult.OK)
                {
                    short i = (short)num.Value;
                    Color = Colors.Color.FromColorIndex(i == 256 ? Colors.ColorMethod.ByLayer : i == 0 ? Colors.ColorMethod.ByBlock : Colors.ColorMethod.ByAci, i);
                }
                return r;
            }
        }
    }

    /// <summary>The host's linetype dialog: one of the drawing's linetypes.</summary>
    public class LinetypeDialog
    {
        public LinetypeDialog() { IncludeByBlockByLayer = true; }
        public ObjectId Linetype { get; set; }
        public bool IncludeByBlockByLayer { get; set; }

        public DialogResult ShowDialog()
        {
            var doc = Application.DocumentManager.MdiActiveDocument;
            if (doc == null) return DialogResult.Cancel;
            var lt = (LinetypeTable)doc.Database.Get(doc.Database.LinetypeTableId);
            var records = lt.Records().Where(r => IncludeByBlockByLayer || (r.Name != "ByLayer" && r.Name != "ByBlock")).ToList();
            using (var f = new Form { Text = "Select Linetype", Name = "ZwLinetypeDialog", FormBorderStyle = FormBorderStyle.FixedDialog, ClientSize = new Size(260, 220), StartPosition = FormStartPosition.CenterScreen })
            {
                var list = new ListBox { Name = "Linetypes", Location = new Point(10, 10), Size = new Size(240, 160) };
                foreach (var r in records) list.Items.Add(r.Name);
                int sel = records.FindIndex(r => r.Id == Linetype);
                if (sel >= 0) list.SelectedIndex = sel;
                var ok = new Button { Text = "OK", Name = "OK", DialogResult = DialogResult.OK, Location = new Point(90, 185) };
                var cancel = new Button { Text = "Cancel", Name = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(175, 185) };
                f.Controls.AddRange(new Control[] { list, ok, cancel });
                f.AcceptButton = ok; f.CancelButton = cancel;
                var res = f.ShowDialog();
                if (res == DialogResult.OK && list.SelectedIndex >= 0) Linetype = records[list.SelectedIndex].Id;
                return res;
            }
        }
    }

    [Flags]
    public enum OpenFileDialogFlags
    {
        DefaultIsFolder = 8, ForceDefaultFolder = 16, SearchPath = 32, NoUrls = 64, AllowAnyExtension = 128, DoNotTransferRemoteFiles = 256,
        NoFtpSites = 512, AllowMultiple = 1024, AllowFoldersOnly = 2048,
    }

    /// <summary>The host's file dialog. With FILEDIA 0 the file name is asked on the command line, as the host does.</summary>
    public class OpenFileDialog
    {
        private readonly string title, defaultName, extension;
        private string[] names = new string[0];

        public OpenFileDialog(string title, string defaultName, string extension, string dialogName, OpenFileDialogFlags flags)
        {
            this.title = title; this.defaultName = defaultName; this.extension = extension; DialogName = dialogName; Flags = flags;
        }
        public string DialogName { get; private set; }
        /// <summary>
        /// Only AllowMultiple is read by this stub, and DialogName is never used; the host also
        /// honours flags such as AllowFoldersOnly and DefaultIsFolder.
        /// </summary>
        public OpenFileDialogFlags Flags { get; private set; }
        public string Filename { get { return names.Length == 0 ? "" : names[0]; } }
        public string[] GetFilenames() { return names.ToArray(); }

        public DialogResult ShowDialog()
        {
            object filedia = 1;
            try { filedia = Application.GetSystemVariable("FILEDIA"); } catch (Runtime.Exception) { }
            if (Convert.ToInt32(filedia) == 0)
            {
                CommandLine.Prompt("\n" + title + ": ");
                string s = CommandLine.ReadToken(true);
                if (string.IsNullOrEmpty(s)) { names = new string[0]; return DialogResult.Cancel; }
                names = new[] { s.Trim('"') };
                return DialogResult.OK;
            }
            using (var d = new System.Windows.Forms.OpenFileDialog())
            {
                d.Title = title;
                d.FileName = defaultName ?? "";
                d.Filter = string.Join("|", (extension ?? "*").Split(';').Select(e => e.Trim()).Where(e => e.Length > 0).Select(e => e + " (*." + e + ")|*." + e)) ;
                if (d.Filter.Length == 0) d.Filter = "*.*|*.*";
                d.Multiselect = (Flags & OpenFileDialogFlags.AllowMultiple) != 0;
                var r = d.ShowDialog();
                names = r == DialogResult.OK ? d.FileNames : new string[0];
                return r;
            }
        }
    }
}

namespace ZwSoft.ZwCAD.Internal
{
    public static class Utils
    {
        /// <summary>Gives the drawing window the focus (the stand-in has no drawing window).</summary>
        public static void SetFocusToDwgView() { }
        /// <summary>
        /// Does nothing here, whereas the host flushes pending graphics to the display.
        /// </summary>
        public static void FlushGraphics() { }
        public static bool IsCommandActive(string name)
        {
            var d = Application.DocumentManager.MdiActiveDocument;
            return d != null && d.commandStack.Any(c => string.Equals(c, name, StringComparison.OrdinalIgnoreCase));
        }
    }
}

namespace ZwSoft.ZwCAD.GraphicsInterface
{
    /// <summary>Drawing context of a DrawJig (the stand-in draws nothing on screen).</summary>
    public class WorldDraw
    {
        internal WorldDraw() { }
        public Geometry Geometry { get { return new Geometry(); } }
        /// <summary>
        /// Fixed at false here, so a jig is never told to stop; in the host it turns true when the
        /// user interrupts regeneration.
        /// </summary>
        public bool RegenAbort { get { return false; } }
    }
    public class Geometry
    {
        internal Geometry() { }
        public bool Draw(Drawable value) { return true; }
        public bool Polyline(ZwSoft.ZwCAD.Geometry.Point3dCollection points, ZwSoft.ZwCAD.Geometry.Vector3d normal, IntPtr subEntityMarker) { return true; }
    }
}
