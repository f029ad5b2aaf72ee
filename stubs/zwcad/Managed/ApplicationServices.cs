// Stand-in for the ZWCAD host API: ZwSoft.ZwCAD.ApplicationServices (application, documents, document locks and
// their events).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ZwSoft.ZwCAD.DatabaseServices;
using ZwSoft.ZwCAD.EditorInput;
using ZwSoft.ZwCAD.Geometry;
using ZwSoft.ZwCAD.Runtime;
using ZwcadStandin;

namespace ZwSoft.ZwCAD.ApplicationServices
{
    public static class Application
    {
        private static readonly DocumentCollection documents = new DocumentCollection();
        private static Database noDocumentVars;

        public static DocumentCollection DocumentManager { get { return documents; } }

        /// <summary>The host's COM application object (ZWCAD.ZcadApplication).</summary>
        public static object ZcadApplication { get { return ZWCAD.ZcadApplication.Instance; } }
        public static object AcadApplication { get { return ZcadApplication; } }

        private static Database VarsDb
        {
            get
            {
                var d = documents.MdiActiveDocument;
                if (d != null) return d.Database;
                if (noDocumentVars == null) noDocumentVars = new Database(true, true);
                return noDocumentVars;
            }
        }

        public static object GetSystemVariable(string name) { return VarsDb.sysvars.Get(name); }
        public static void SetSystemVariable(string name, object value) { VarsDb.sysvars.Set(name, value); }
        public static bool TryGetSystemVariable(string name, out object value)
        {
            try { value = GetSystemVariable(name); return true; } catch (Runtime.Exception) { value = null; return false; }
        }

        public static bool IsQuiescent { get { var d = documents.MdiActiveDocument; return d == null || d.commandStack.Count == 0; } }
        /// <summary>
        /// These values are fixed in this stub, while ZWCAD reports the version and name of the
        /// product that is actually running.
        /// </summary>
        public static Version Version { get { return new Version(2015, 2); } }
        public static string ProductName { get { return "ZWCAD+ 2015"; } }

        /// <summary>
        /// The message is written to the output and recorded in a list, with no message box; ZWCAD
        /// shows a box and waits for the user to close it.
        /// </summary>
        public static void ShowAlertDialog(string message) { Host.WriteLine(message); Host.Alerts.Add(message); }
        public static DialogResult ShowModalDialog(Form formToShow) { return formToShow.ShowDialog(); }
        public static DialogResult ShowModalDialog(IWin32Window owner, Form formToShow) { return formToShow.ShowDialog(owner); }
        /// <summary>
        /// persistSizeAndPosition is ignored here, while ZWCAD stores the dialog's size and
        /// position and restores them the next time.
        /// </summary>
        public static DialogResult ShowModalDialog(IWin32Window owner, Form formToShow, bool persistSizeAndPosition) { return formToShow.ShowDialog(owner); }
        public static void ShowModelessDialog(Form formToShow) { formToShow.Show(); }
        public static void ShowModelessDialog(IWin32Window owner, Form formToShow) { formToShow.Show(owner); }
        /// <summary>
        /// This does nothing in this stub, while ZWCAD refreshes the application window.
        /// </summary>
        public static void UpdateScreen() { }
        public static void Quit() { Host.QuitRequested = true; }
    }

    public class DocumentCollectionEventArgs : EventArgs
    {
        public DocumentCollectionEventArgs(Document document) { Document = document; }
        public Document Document { get; private set; }
    }
    public delegate void DocumentCollectionEventHandler(object sender, DocumentCollectionEventArgs e);

    public class DocumentDestroyedEventArgs : EventArgs
    {
        public DocumentDestroyedEventArgs(string fileName) { FileName = fileName; }
        public string FileName { get; private set; }
    }
    public delegate void DocumentDestroyedEventHandler(object sender, DocumentDestroyedEventArgs e);

    [Flags]
    public enum DocumentLockMode { NotLocked = 0, Write = 1, ProtectedAutoWrite = 2, Read = 4, ProtectedAutoRead = 8, AutoWrite = 16, ExclusiveWrite = 32 }

    public class DocumentLockModeChangedEventArgs : EventArgs
    {
        public DocumentLockModeChangedEventArgs(Document document, string globalCommandName, DocumentLockMode previous, DocumentLockMode current)
        {
            Document = document; GlobalCommandName = globalCommandName; MyPreviousMode = previous; MyCurrentMode = current; CurrentMode = current;
        }
        public Document Document { get; private set; }
        public string GlobalCommandName { get; private set; }
        public DocumentLockMode MyPreviousMode { get; private set; }
        public DocumentLockMode MyCurrentMode { get; private set; }
        public DocumentLockMode CurrentMode { get; private set; }
        /// <summary>
        /// This does nothing here, so a lock mode change always goes ahead; in ZWCAD a veto stops
        /// the change.
        /// </summary>
        public void Veto() { }
    }
    public delegate void DocumentLockModeChangedEventHandler(object sender, DocumentLockModeChangedEventArgs e);

    public class CommandEventArgs : EventArgs
    {
        public CommandEventArgs(string globalCommandName) { GlobalCommandName = globalCommandName; }
        public string GlobalCommandName { get; private set; }
    }
    public delegate void CommandEventHandler(object sender, CommandEventArgs e);

    public class DocumentBeginCloseEventArgs : EventArgs
    {
        public void Veto() { Vetoed = true; }
        internal bool Vetoed;
    }
    public delegate void DocumentBeginCloseEventHandler(object sender, DocumentBeginCloseEventArgs e);

    public enum DocumentSaveFormat { AutoCad = 0 }

    public sealed class DocumentLock : DisposableWrapper
    {
        private readonly Document doc;
        internal DocumentLock(Document doc) { this.doc = doc; doc.lockCount++; }
        public override void Dispose()
        {
            if (!IsDisposed) doc.lockCount--;
            base.Dispose();
        }
    }

    public sealed class DocumentCollection : IEnumerable
    {
        internal readonly List<Document> docs = new List<Document>();
        private Document active;

        internal DocumentCollection() { }

        /// <summary>The active drawing (null when none is open).</summary>
        public Document MdiActiveDocument
        {
            get { return active; }
            set { Activate(value); }
        }
        public Document CurrentDocument { get { return active; } }
        public int Count { get { return docs.Count; } }
        public bool IsApplicationContext { get { return active == null || active.commandStack.Count == 0; } }
        /// <summary>
        /// The setter is ignored and activation is always reported as enabled, while in ZWCAD
        /// setting false stops documents from being activated.
        /// </summary>
        public bool DocumentActivationEnabled { get { return true; } set { } }
        public IEnumerator GetEnumerator() { return docs.ToList().GetEnumerator(); }
        public Document GetDocument(Database db) { return docs.FirstOrDefault(d => ReferenceEquals(d.Database, db)); }

        public event DocumentCollectionEventHandler DocumentActivated;
        public event DocumentCollectionEventHandler DocumentBecameCurrent;
        public event DocumentCollectionEventHandler DocumentCreated;
        public event DocumentCollectionEventHandler DocumentToBeDestroyed;
        public event DocumentDestroyedEventHandler DocumentDestroyed;
        public event DocumentLockModeChangedEventHandler DocumentLockModeChanged;
        public event DocumentCollectionEventHandler DocumentToBeActivated;
        public event DocumentCollectionEventHandler DocumentToBeDeactivated;

        internal void Activate(Document d)
        {
            if (d != null && !docs.Contains(d)) throw new Runtime.Exception(ErrorStatus.InvalidInput, "document is closed");
            if (ReferenceEquals(active, d)) return;
            var prev = active;
            if (prev != null) { var h0 = DocumentToBeDeactivated; if (h0 != null) h0(this, new DocumentCollectionEventArgs(prev)); }
            if (d != null) { var h1 = DocumentToBeActivated; if (h1 != null) h1(this, new DocumentCollectionEventArgs(d)); }
            active = d;
            if (d != null)
            {
                var h2 = DocumentBecameCurrent; if (h2 != null) h2(this, new DocumentCollectionEventArgs(d));
                var h3 = DocumentActivated; if (h3 != null) h3(this, new DocumentCollectionEventArgs(d));
            }
        }

        /// <summary>A new drawing (the template, when given, is read as a stand-in drawing file).</summary>
        public Document Add(string templateFileName)
        {
            Database db;
            if (!string.IsNullOrEmpty(templateFileName) && File.Exists(PathUtil.Native(SupportPath.Find(templateFileName, null) ?? templateFileName)))
            {
                db = new Database(false, true);
                db.ReadDwgFile(SupportPath.Find(templateFileName, null) ?? templateFileName, FileShare.Read, true, "");
                db.filename = "";
            }
            else db = new Database(true, false);
            int n = 1;
            while (docs.Any(x => string.Equals(x.Name, "Drawing" + n + ".dwg", StringComparison.OrdinalIgnoreCase))) n++;
            var d = new Document(db, "Drawing" + n + ".dwg", false);
            AddDocument(d);
            return d;
        }

        /// <summary>Opens a drawing file (an open drawing of that name is activated instead).</summary>
        public Document Open(string fileName, bool forReadOnly, string password)
        {
            string path = SupportPath.Find(fileName, null);
            if (path == null) throw new Runtime.Exception(ErrorStatus.FileNotFound, fileName);
            var existing = docs.FirstOrDefault(x => string.Equals(x.Database.Filename, path, StringComparison.OrdinalIgnoreCase));
            if (existing != null) { Activate(existing); return existing; }
            var db = new Database(false, true);
            db.ReadDwgFile(path, FileShare.Read, true, password);
            var d = new Document(db, path, forReadOnly);
            AddDocument(d);
            return d;
        }
        public Document Open(string fileName, bool forReadOnly) { return Open(fileName, forReadOnly, ""); }
        public Document Open(string fileName) { return Open(fileName, false, ""); }

        internal void AddDocument(Document d)
        {
            docs.Add(d);
            var h = DocumentCreated; if (h != null) h(this, new DocumentCollectionEventArgs(d));
            Activate(d);
        }

        internal void Close(Document d)
        {
            if (!docs.Contains(d)) return;
            var h0 = DocumentToBeDestroyed; if (h0 != null) h0(this, new DocumentCollectionEventArgs(d));
            docs.Remove(d);
            if (ReferenceEquals(active, d))
            {
                active = null;
                if (docs.Count > 0) Activate(docs[docs.Count - 1]);
            }
            var h = DocumentDestroyed; if (h != null) h(this, new DocumentDestroyedEventArgs(d.Name));
        }

        internal void RaiseLockModeChanged(Document d, string globalCommandName, DocumentLockMode prev, DocumentLockMode cur)
        {
            var h = DocumentLockModeChanged; if (h != null) h(this, new DocumentLockModeChangedEventArgs(d, globalCommandName, prev, cur));
        }

        public void CloseAll() { foreach (var d in docs.ToList()) Close(d); }
        public void ExecuteInApplicationContext(Action<object> callback, object data) { callback(data); }
    }

    public sealed class Document : DisposableWrapper
    {
        private readonly Database db;
        private readonly Editor editor;
        private string name;
        private readonly bool readOnly;
        internal int lockCount;
        internal readonly List<string> commandStack = new List<string>();
        internal readonly List<ObjectId> impliedSelection = new List<ObjectId>();
        internal List<ObjectId> previousSelection = new List<ObjectId>();
        internal Matrix3d ucs = Matrix3d.Identity;

        internal Document(Database db, string name, bool readOnly)
        {
            this.db = db; this.name = name; this.readOnly = readOnly;
            editor = new Editor(this);
        }

        public Database Database { get { return db; } }
        public Editor Editor { get { return editor; } }
        /// <summary>Full path of a saved drawing, else "DrawingN.dwg".</summary>
        public string Name { get { return name; } }
        internal void Rename(string newName) { name = newName; }
        public bool IsReadOnly { get { return readOnly; } }
        public bool IsActive { get { return ReferenceEquals(Application.DocumentManager.MdiActiveDocument, this); } }
        public string CommandInProgress { get { return commandStack.Count == 0 ? "" : commandStack[commandStack.Count - 1]; } }
        public DocumentLockMode LockMode() { return lockCount > 0 ? DocumentLockMode.Write : DocumentLockMode.NotLocked; }

        /// <summary>The COM document of this drawing (ZWCAD.ZcadDocument).</summary>
        public object ZcadDocument { get { return ZWCAD.ZcadDocument.For(this); } }
        public object AcadDocument { get { return ZcadDocument; } }

        public DocumentLock LockDocument() { return new DocumentLock(this); }
        /// <summary>
        /// The mode and both command names are ignored, so every lock counts as a write lock (which
        /// LockMode reports); ZWCAD locks in the requested mode.
        /// </summary>
        public DocumentLock LockDocument(DocumentLockMode lockMode, string globalCommandName, string localCommandName, bool promptIfFails) { return new DocumentLock(this); }

        public event EventHandler ImpliedSelectionChanged;
        public event CommandEventHandler CommandWillStart;
        public event CommandEventHandler CommandEnded;
        public event CommandEventHandler CommandCancelled;
        public event CommandEventHandler CommandFailed;
        public event CommandEventHandler UnknownCommand;
        public event DocumentBeginCloseEventHandler BeginDocumentClose;

        internal void RaiseImpliedSelectionChanged() { var h = ImpliedSelectionChanged; if (h != null) h(this, EventArgs.Empty); }
        internal void RaiseCommandWillStart(string n) { var h = CommandWillStart; if (h != null) h(this, new CommandEventArgs(n)); }
        internal void RaiseCommandEnded(string n) { var h = CommandEnded; if (h != null) h(this, new CommandEventArgs(n)); }
        internal void RaiseCommandCancelled(string n) { var h = CommandCancelled; if (h != null) h(this, new CommandEventArgs(n)); }
        internal void RaiseCommandFailed(string n) { var h = CommandFailed; if (h != null) h(this, new CommandEventArgs(n)); }
        internal void RaiseUnknownCommand(string n) { var h = UnknownCommand; if (h != null) h(this, new CommandEventArgs(n)); }

        /// <summary>Runs the text as if typed at the command line: a registered command (or "(lispfunction args)") runs
        /// and the rest of the text answers its prompts; anything else is echoed as not available in the stand-in.</summary>
        public void SendStringToExecute(string command, bool activate, bool wrapUpInactiveDoc, bool echoCommand)
        {
            if (activate) Application.DocumentManager.Activate(this);
            // The text runs at once, before this method returns, and echoCommand and
            // wrapUpInactiveDoc are ignored; ZWCAD queues the string and runs it once the command
            // line is idle.
            Host.Execute(this, command);
        }

        public void CloseAndDiscard()
        {
            var h = BeginDocumentClose;
            if (h != null) { var e = new DocumentBeginCloseEventArgs(); h(this, e); if (e.Vetoed) return; }
            Application.DocumentManager.Close(this);
        }
        public void CloseAndSave(string fileName)
        {
            db.SaveAs(fileName, DwgVersion.Current);
            CloseAndDiscard();
        }

        /// <summary>Saves the drawing to its file (or to the given one) in the stand-in's text format.</summary>
        internal void Save(string fileName)
        {
            db.SaveAs(fileName, DwgVersion.Current);
            name = db.Filename;
        }

        public override string ToString() { return name; }
    }
}
