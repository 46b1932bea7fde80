// Stands in for ADODB, the COM interop of Microsoft ActiveX Data Objects, which is not to be had
// here (no COM, no OLE DB providers). Only the types and members the project calls. A connection
// whose provider is Jet or ACE (Access) opens the file named by "Data Source" as an SQLite
// database through the System.Data.SQLite replacement; other providers (Oracle) are not found.
// A recordset is a client cursor: all rows are read into a DataTable, and changes are written back
// through SQLiteDataAdapter and SQLiteCommandBuilder. Provider errors come back as COMException
// with the HRESULTs that ADO gives for them.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SQLite;
using System.Runtime.InteropServices;

namespace ADODB
{
    public enum CursorLocationEnum
    {
        adUseNone = 1,
        adUseServer = 2,
        adUseClient = 3
    }

    public enum CursorTypeEnum
    {
        adOpenUnspecified = -1,
        adOpenForwardOnly = 0,
        adOpenKeyset = 1,
        adOpenDynamic = 2,
        adOpenStatic = 3
    }

    public enum LockTypeEnum
    {
        adLockUnspecified = -1,
        adLockReadOnly = 1,
        adLockPessimistic = 2,
        adLockOptimistic = 3,
        adLockBatchOptimistic = 4
    }

    public enum AffectEnum
    {
        adAffectCurrent = 1,
        adAffectGroup = 2,
        adAffectAll = 3
    }

    public enum ObjectStateEnum
    {
        adStateExecuting = 4,
        adStateFetching = 8
    }

    internal static class AdoError
    {
        // HRESULTs of ADO and of the OLE DB providers.
        internal const int E_FAIL = unchecked((int)0x80004005);
        internal const int DB_E_ERRORSINCOMMAND = unchecked((int)0x80040E14);
        internal const int DB_E_NOTABLE = unchecked((int)0x80040E37);
        internal const int adErrItemNotFound = unchecked((int)0x800A0CC1);
        internal const int adErrNoCurrentRecord = unchecked((int)0x800A0BCD);
        internal const int adErrObjectClosed = unchecked((int)0x800A0E78);
        internal const int adErrProviderNotFound = unchecked((int)0x800A0E7A);

        // A missing table is DB_E_NOTABLE, a locked or unopenable file E_FAIL (as Jet reports
        // them); anything else is an error in the command.
        internal static COMException From(DbException e)
        {
            string msg = e.Message ?? "";
            if (msg.IndexOf("no such table", StringComparison.OrdinalIgnoreCase) >= 0)
                return new COMException(msg, DB_E_NOTABLE);
            if (msg.IndexOf("locked", StringComparison.OrdinalIgnoreCase) >= 0 ||
                msg.IndexOf("busy", StringComparison.OrdinalIgnoreCase) >= 0 ||
                msg.IndexOf("unable to open", StringComparison.OrdinalIgnoreCase) >= 0 ||
                msg.IndexOf("not a database", StringComparison.OrdinalIgnoreCase) >= 0)
                return new COMException(msg, E_FAIL);
            return new COMException(msg, DB_E_ERRORSINCOMMAND);
        }
    }

    public class Connection
    {
        internal SQLiteConnection Inner;
        internal SQLiteTransaction Transaction;
        private readonly Properties properties = new Properties();

        // The provider's dynamic properties. The Jet commit settings set here have no SQLite
        // counterpart (SQLite commits synchronously); they are kept and read back only.
        public Properties Properties { get { return properties; } }

        // ObjectStateEnum: 0 adStateClosed, 1 adStateOpen.
        public int State
        {
            get { return Inner != null && Inner.State == ConnectionState.Open ? 1 : 0; }
        }

        public void Open(string ConnectionString = "", string UserID = "", string Password = "", int Options = -1)
        {
            var builder = new DbConnectionStringBuilder { ConnectionString = ConnectionString };
            object provider, dataSource;
            builder.TryGetValue("Provider", out provider);
            builder.TryGetValue("Data Source", out dataSource);
            string prov = Convert.ToString(provider) ?? "";
            if (prov.IndexOf("Jet.OLEDB", StringComparison.OrdinalIgnoreCase) < 0 &&
                prov.IndexOf("ACE.OLEDB", StringComparison.OrdinalIgnoreCase) < 0)
                throw new COMException("Provider cannot be found. It may not be properly installed.", AdoError.adErrProviderNotFound);

            var target = new DbConnectionStringBuilder();
            target["Data Source"] = Convert.ToString(dataSource);
            // Jet does not create a missing database file.
            target["FailIfMissing"] = "True";
            var cn = new SQLiteConnection(target.ConnectionString);
            try
            {
                cn.Open();
            }
            catch (DbException e)
            {
                cn.Dispose();
                throw AdoError.From(e);
            }
            Inner = cn;
        }

        public void Close()
        {
            if (State == 0)
                throw new COMException("Operation is not allowed when the object is closed.", AdoError.adErrObjectClosed);
            if (Transaction != null)
            {
                Transaction.Dispose();
                Transaction = null;
            }
            Inner.Close();
            Inner.Dispose();
            Inner = null;
        }

        public void Execute(string CommandText, out object RecordsAffected, int Options = -1)
        {
            using (SQLiteCommand cmd = NewCommand(CommandText))
            {
                try
                {
                    RecordsAffected = cmd.ExecuteNonQuery();
                }
                catch (DbException e)
                {
                    throw AdoError.From(e);
                }
            }
        }

        // Returns the nesting level of the new transaction (ADO's own numbering starts at 1).
        public int BeginTrans()
        {
            CheckOpen();
            Transaction = (SQLiteTransaction)Inner.BeginTransaction();
            return 1;
        }

        public void CommitTrans()
        {
            CheckOpen();
            Transaction.Commit();
            Transaction.Dispose();
            Transaction = null;
        }

        public void RollbackTrans()
        {
            CheckOpen();
            Transaction.Rollback();
            Transaction.Dispose();
            Transaction = null;
        }

        internal SQLiteCommand NewCommand(string commandText)
        {
            CheckOpen();
            var cmd = new SQLiteCommand(commandText, Inner);
            cmd.Transaction = Transaction;
            return cmd;
        }

        internal void CheckOpen()
        {
            if (State == 0)
                throw new COMException("Operation is not allowed when the object is closed.", AdoError.adErrObjectClosed);
        }
    }

    public class Properties
    {
        private readonly Dictionary<string, Property> items = new Dictionary<string, Property>(StringComparer.OrdinalIgnoreCase);

        public Property this[object Index]
        {
            get
            {
                string name = Convert.ToString(Index);
                Property p;
                if (!items.TryGetValue(name, out p))
                {
                    p = new Property();
                    items[name] = p;
                }
                return p;
            }
        }
    }

    public class Property
    {
        public object Value { get; set; }
    }

    public class Recordset
    {
        private Connection connection;
        private SQLiteDataAdapter adapter;
        private SQLiteCommandBuilder builder;
        private DataTable table;
        private LockTypeEnum lockType;
        private int position;
        private int positionBeforeAddNew;
        private Fields fields;
        private object source;

        public CursorLocationEnum CursorLocation { get; set; } = CursorLocationEnum.adUseServer;
        public int CacheSize { get; set; } = 1;
        public int MaxRecords { get; set; }

        public object Source { get { return source; } }

        // Open reads all rows at once, so a recordset is never executing or fetching.
        public int State { get { return table != null ? 1 : 0; } }

        public void Open(object Source, object ActiveConnection, CursorTypeEnum CursorType = CursorTypeEnum.adOpenUnspecified,
                         LockTypeEnum LockType = LockTypeEnum.adLockUnspecified, int Options = -1)
        {
            connection = (Connection)ActiveConnection;
            source = Source;
            lockType = LockType;
            connection.CheckOpen();
            adapter = new SQLiteDataAdapter(Convert.ToString(Source), connection.Inner);
            adapter.SelectCommand.Transaction = connection.Transaction;
            var t = new DataTable();
            try
            {
                if (MaxRecords > 0)
                    adapter.Fill(0, MaxRecords, t);
                else
                    adapter.Fill(t);
            }
            catch (DbException e)
            {
                throw AdoError.From(e);
            }
            if (lockType != LockTypeEnum.adLockReadOnly)
                builder = new SQLiteCommandBuilder(adapter);
            table = t;
            fields = new Fields(this);
            position = 0;
        }

        public bool EOF { get { return position >= Table.Rows.Count; } }

        public int RecordCount { get { return Table.Rows.Count; } }

        public Fields Fields { get { CheckOpen(); return fields; } }

        public void AddNew()
        {
            DataRow row = Table.NewRow();
            Table.Rows.Add(row);
            positionBeforeAddNew = position;
            position = Table.Rows.Count - 1;
        }

        public void CancelUpdate()
        {
            DataRow row = CurrentRow;
            if (row.RowState == DataRowState.Added)
            {
                Table.Rows.Remove(row);
                position = positionBeforeAddNew;
            }
            else
            {
                row.RejectChanges();
            }
        }

        // With batch locking the change waits for UpdateBatch; otherwise the current record is
        // written at once.
        public void Update()
        {
            DataRow row = CurrentRow;
            if (lockType == LockTypeEnum.adLockBatchOptimistic)
                return;
            Write(new[] { row });
        }

        public void UpdateBatch(AffectEnum AffectRecords = AffectEnum.adAffectAll)
        {
            if (AffectRecords == AffectEnum.adAffectCurrent)
                Write(new[] { CurrentRow });
            else
                Write(Table.Select(null, null, DataViewRowState.Added | DataViewRowState.ModifiedCurrent));
        }

        public void MoveNext()
        {
            if (EOF)
                throw new COMException("Either BOF or EOF is True, or the current record has been deleted.", AdoError.adErrNoCurrentRecord);
            position++;
        }

        public void MoveFirst() { CheckOpen(); position = 0; }

        public void MoveLast() { position = Math.Max(Table.Rows.Count - 1, 0); }

        public void MovePrevious() { CheckOpen(); position = Math.Max(position - 1, -1); }

        public void Close()
        {
            CheckOpen();
            if (builder != null) builder.Dispose();
            adapter.Dispose();
            builder = null;
            adapter = null;
            table = null;
            fields = null;
        }

        internal DataTable Table { get { CheckOpen(); return table; } }

        internal DataRow CurrentRow
        {
            get
            {
                if (position < 0 || position >= Table.Rows.Count)
                    throw new COMException("Either BOF or EOF is True, or the current record has been deleted.", AdoError.adErrNoCurrentRecord);
                return Table.Rows[position];
            }
        }

        private void Write(DataRow[] rows)
        {
            if (builder == null)
                throw new COMException("Current Recordset does not support updating.", AdoError.E_FAIL);
            try
            {
                adapter.Update(rows);
            }
            catch (DbException e)
            {
                throw AdoError.From(e);
            }
        }

        private void CheckOpen()
        {
            if (table == null)
                throw new COMException("Operation is not allowed when the object is closed.", AdoError.adErrObjectClosed);
        }
    }

    public class Fields
    {
        private readonly Recordset recordset;

        internal Fields(Recordset recordset)
        {
            this.recordset = recordset;
        }

        // By name or by position.
        public Field this[object Index]
        {
            get
            {
                DataColumnCollection columns = recordset.Table.Columns;
                DataColumn column = Index is string ? columns[(string)Index] : null;
                if (column == null && !(Index is string))
                {
                    int i = Convert.ToInt32(Index);
                    if (i >= 0 && i < columns.Count) column = columns[i];
                }
                if (column == null)
                    throw new COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.", AdoError.adErrItemNotFound);
                return new Field(recordset, column);
            }
        }
    }

    public class Field
    {
        private readonly Recordset recordset;
        private readonly DataColumn column;

        internal Field(Recordset recordset, DataColumn column)
        {
            this.recordset = recordset;
            this.column = column;
        }

        public object Value
        {
            get { return recordset.CurrentRow[column]; }
            set { recordset.CurrentRow[column] = value ?? DBNull.Value; }
        }
    }
}
