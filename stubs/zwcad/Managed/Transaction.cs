// Stand-in for the ZWCAD host API: ZwSoft.ZwCAD.DatabaseServices transactions. Objects are live; a transaction
// keeps a copy of each object it opened for write and of what it created, so Abort (or Dispose without Commit)
// puts the drawing back as it was.
using System;
using System.Collections.Generic;
using ZwSoft.ZwCAD.Runtime;

namespace ZwSoft.ZwCAD.DatabaseServices
{
    public class TransactionManager : RXObject
    {
        private readonly Database db;
        internal readonly List<Transaction> stack = new List<Transaction>();
        internal TransactionManager(Database db) { this.db = db; }

        public Transaction StartTransaction()
        {
            var tr = new Transaction(this, stack.Count > 0 ? stack[stack.Count - 1] : null);
            stack.Add(tr);
            return tr;
        }
        /// <summary>
        /// Here this is an ordinary transaction pushed on the same stack, so it becomes
        /// TopTransaction and nests inside any open one; the host instead returns its separate
        /// OpenCloseTransaction class, which opens and closes objects directly.
        /// </summary>
        public Transaction StartOpenCloseTransaction() { return StartTransaction(); }
        public Transaction TopTransaction { get { return stack.Count > 0 ? stack[stack.Count - 1] : null; } }
        public int NumberOfActiveTransactions { get { return stack.Count; } }
        internal Database Database { get { return db; } }

        public DBObject GetObject(ObjectId id, OpenMode mode) { return GetObject(id, mode, false, false); }
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased) { return GetObject(id, mode, openErased, false); }
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased, bool forceOpenOnLockedLayer)
        {
            var tr = TopTransaction;
            if (tr == null) throw new Runtime.Exception(ErrorStatus.NoActiveTransactions);
            return tr.GetObject(id, mode, openErased, forceOpenOnLockedLayer);
        }

        public void AddNewlyCreatedDBObject(DBObject obj, bool add)
        {
            var tr = TopTransaction;
            if (tr == null) throw new Runtime.Exception(ErrorStatus.NoActiveTransactions);
            tr.AddNewlyCreatedDBObject(obj, add);
        }

        /// <summary>
        /// Both do nothing in this stub, which has no display, whereas in the host they queue and
        /// push pending graphics updates to the screen.
        /// </summary>
        public void QueueForGraphicsFlush() { }
        public void FlushGraphics() { }
        public override void Dispose() { }

        internal void Remove(Transaction tr) { stack.Remove(tr); }
    }

    public class Transaction : DisposableWrapper
    {
        private readonly TransactionManager tm;
        private Transaction parent;
        private readonly Dictionary<DBObject, object> snapshots = new Dictionary<DBObject, object>(ReferenceComparer.Instance);
        private readonly List<DBObject> writeOrder = new List<DBObject>();
        private readonly List<DBObject> created = new List<DBObject>();
        private bool ended;

        internal Transaction(TransactionManager tm, Transaction parent) { this.tm = tm; this.parent = parent; }

        public TransactionManager TransactionManager { get { return tm; } }

        public DBObject GetObject(ObjectId id, OpenMode mode) { return GetObject(id, mode, false, false); }
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased) { return GetObject(id, mode, openErased, false); }
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased, bool forceOpenOnLockedLayer)
        {
            CheckOpen();
            if (id.IsNull) throw new Runtime.Exception(ErrorStatus.NullObjectId);
            return id.db.Open(id, mode, openErased, forceOpenOnLockedLayer, this);
        }

        public void AddNewlyCreatedDBObject(DBObject obj, bool add)
        {
            CheckOpen();
            if (obj == null) throw new Runtime.Exception(ErrorStatus.NullObjectId);
            if (add) { if (!created.Contains(obj)) created.Add(obj); }
            else created.Remove(obj);
        }

        internal void NoteWrite(DBObject o)
        {
            if (ended || snapshots.ContainsKey(o) || created.Contains(o)) return;
            snapshots[o] = ObjectState.Snapshot(o);
            writeOrder.Add(o);
        }

        private void CheckOpen() { if (ended) throw new Runtime.Exception(ErrorStatus.NotApplicable, "the transaction has ended"); }

        public void Commit()
        {
            CheckOpen();
            EndNested();
            ended = true;
            tm.Remove(this);
            if (parent != null && !parent.ended)
            {
                foreach (var o in writeOrder) if (!parent.snapshots.ContainsKey(o) && !parent.created.Contains(o)) { parent.snapshots[o] = snapshots[o]; parent.writeOrder.Add(o); }
                foreach (var o in created) if (!parent.created.Contains(o)) parent.created.Add(o);
                return;
            }
            foreach (var o in writeOrder)
                if (o.db != null && !o.erased) o.db.RaiseObjectModified(o);
        }

        public void Abort()
        {
            if (ended) return;
            EndNested();
            ended = true;
            tm.Remove(this);
            for (int i = writeOrder.Count - 1; i >= 0; i--)
            {
                var o = writeOrder[i];
                ObjectState.Restore(o, snapshots[o]);
            }
            for (int i = created.Count - 1; i >= 0; i--)
            {
                var o = created[i];
                if (o.db != null) o.db.Detach(o);
            }
        }

        private void EndNested()
        {
            // Transactions started inside this one and still open end with it (aborted).
            while (tm.stack.Count > 0 && tm.stack[tm.stack.Count - 1] != this && tm.stack.Contains(this))
                tm.stack[tm.stack.Count - 1].Abort();
        }

        public override void Dispose()
        {
            if (!ended) Abort();
            base.Dispose();
        }
    }

    internal sealed class ReferenceComparer : IEqualityComparer<DBObject>
    {
        internal static readonly ReferenceComparer Instance = new ReferenceComparer();
        public bool Equals(DBObject a, DBObject b) { return ReferenceEquals(a, b); }
        public int GetHashCode(DBObject o) { return System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(o); }
    }
}
