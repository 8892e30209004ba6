// Stands in for the Jet/ACE OLE DB provider (System.Data.OleDb as the project calls it): OleDbConnection,
// OleDbCommand, OleDbDataReader, OleDbParameter(+Collection), OleDbTransaction, OleDbType, OleDbException.
// These are declared in the GLOBAL namespace, which Visual Basic and C# name lookup prefer to an imported
// System.Data.OleDb, so the project's `OleDbConnection` binds here unchanged; the namespace `OleDb` (below, in
// OleDbNamespace.cs) holds derived types of the same names for the project's `OleDb.OleDbConnection` spelling.
// The connection's Data Source (.mdb/.accdb path) is a SQLite file; Access SQL is translated (AccessSql.cs).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.IO;
using OleDbStandIn;

/// <summary>OLE DB data types (DBTYPE numbers), as the project names them.</summary>
public enum OleDbType
{
    Empty = 0, SmallInt = 2, Integer = 3, Single = 4, Double = 5, Currency = 6, Date = 7, BSTR = 8, IDispatch = 9,
    Error = 10, Boolean = 11, Variant = 12, IUnknown = 13, Decimal = 14, TinyInt = 16, UnsignedTinyInt = 17,
    UnsignedSmallInt = 18, UnsignedInt = 19, BigInt = 20, UnsignedBigInt = 21, Filetime = 64, Guid = 72,
    Binary = 128, Char = 129, WChar = 130, Numeric = 131, DBDate = 133, DBTime = 134, DBTimeStamp = 135,
    PropVariant = 138, VarNumeric = 139, VarChar = 200, LongVarChar = 201, VarWChar = 202, LongVarWChar = 203,
    VarBinary = 204, LongVarBinary = 205,
}

/// <summary>Error raised by the Access provider (file missing, SQL error, ...).</summary>
[Serializable]
public class OleDbException : DbException
{
    public OleDbException(string message) : base(message) { }
    public OleDbException(string message, Exception inner) : base(message, inner) { }
    protected OleDbException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
    internal static OleDbException Make(string message, Exception inner = null)
    {
        return new OleDb.OleDbException(message, inner);
    }
}

/// <summary>A connection to one Access file (here a SQLite file at that path).</summary>
public class OleDbConnection : DbConnection, ICloneable
{
    string connectionString = "";
    ConnectionState state = ConnectionState.Closed;
    internal Engine Engine;
    internal OleDbTransaction CurrentTransaction;

    public OleDbConnection() { }
    public OleDbConnection(string connectionString) { ConnectionString = connectionString; }

    [DefaultValue("")]
#pragma warning disable CS8765
    public override string ConnectionString
#pragma warning restore CS8765
    {
        get { return connectionString; }
        set
        {
            if (state != ConnectionState.Closed) throw new InvalidOperationException("The connection is open.");
            connectionString = value ?? "";
        }
    }

    public override string Database { get { return ""; } }
    public override string DataSource { get { return ConnectionInfo.DataSource(connectionString) ?? ""; } }
    public string Provider { get { return ConnectionInfo.Get(connectionString, "Provider") ?? ""; } }
    /// <summary>
    /// The version is a fixed string here, even while the connection is closed, whereas
    /// System.Data.OleDb reports the provider's version and throws InvalidOperationException when
    /// the connection is closed.
    /// </summary>
    public override string ServerVersion { get { return "04.00.0000"; } }
    public override ConnectionState State { get { return state; } }

    public override void Open()
    {
        if (state == ConnectionState.Open) throw new InvalidOperationException("The connection is already open.");
        string path = ConnectionInfo.DataSource(connectionString);
        if (string.IsNullOrEmpty(path)) throw OleDbException.Make("No Data Source given in the connection string.");
        Engine = ConnectionInfo.OpenFile(path, false);
        state = ConnectionState.Open;
        OnStateChange(new StateChangeEventArgs(ConnectionState.Closed, ConnectionState.Open));
    }

    public override void Close()
    {
        if (state == ConnectionState.Closed) return;
        if (CurrentTransaction != null)
        {
            try { CurrentTransaction.Rollback(); } catch (Exception) { }
        }
        Engine.Dispose();
        Engine = null;
        state = ConnectionState.Closed;
        OnStateChange(new StateChangeEventArgs(ConnectionState.Open, ConnectionState.Closed));
    }

    public override void ChangeDatabase(string databaseName)
    {
        throw OleDbException.Make("ChangeDatabase is not supported by the Access provider.");
    }

    protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
    {
        return BeginTransaction(isolationLevel);
    }

    public new OleDbTransaction BeginTransaction() { return BeginTransaction(IsolationLevel.ReadCommitted); }

    public new OleDbTransaction BeginTransaction(IsolationLevel isolationLevel)
    {
        CheckOpen();
        if (CurrentTransaction != null) throw new InvalidOperationException("The connection already has a transaction.");
        // The isolation level is only recorded on the transaction, and the same BEGIN runs
        // whatever level is asked; System.Data.OleDb passes the level to the provider.
        Run("BEGIN");
        CurrentTransaction = new OleDb.OleDbTransaction(this, isolationLevel);
        return CurrentTransaction;
    }

    public new OleDbCommand CreateCommand() { return new OleDb.OleDbCommand { Connection = this }; }
    protected override DbCommand CreateDbCommand() { return CreateCommand(); }

    internal void CheckOpen()
    {
        if (state != ConnectionState.Open) throw new InvalidOperationException("The connection is not open.");
    }

    internal void Run(string sql)
    {
        try { Engine.Execute(sql, null, false); }
        catch (OleDbStandIn.SqliteException ex) { throw OleDbException.Make(ex.Message, ex); }
    }

    public override DataTable GetSchema() { return GetSchema("MetaDataCollections", null); }
    public override DataTable GetSchema(string collectionName) { return GetSchema(collectionName, null); }

    /// <summary>The schema collections the Jet provider gives: Tables, Columns (OLE DB column layout), MetaDataCollections.</summary>
    public override DataTable GetSchema(string collectionName, string[] restrictionValues)
    {
        CheckOpen();
        try
        {
            return Schema.Get(Engine, collectionName, restrictionValues);
        }
        catch (OleDbStandIn.SqliteException ex) { throw OleDbException.Make(ex.Message, ex); }
    }

    public object Clone() { return new OleDb.OleDbConnection(connectionString); }

    protected override void Dispose(bool disposing)
    {
        if (disposing) Close();
        base.Dispose(disposing);
    }
}

/// <summary>A transaction on an Access file.</summary>
public class OleDbTransaction : DbTransaction
{
    OleDbConnection connection;
    readonly IsolationLevel level;

    internal OleDbTransaction(OleDbConnection connection, IsolationLevel level)
    {
        this.connection = connection;
        this.level = level;
    }

    public new OleDbConnection Connection { get { return connection; } }
    protected override DbConnection DbConnection { get { return connection; } }
    public override IsolationLevel IsolationLevel { get { return level; } }

    public override void Commit()
    {
        if (connection == null) throw new InvalidOperationException("The transaction has completed.");
        var c = connection;
        connection = null;
        c.CurrentTransaction = null;
        c.Run("COMMIT");
    }

    public override void Rollback()
    {
        if (connection == null) throw new InvalidOperationException("The transaction has completed.");
        var c = connection;
        connection = null;
        c.CurrentTransaction = null;
        c.Run("ROLLBACK");
    }

    protected override void Dispose(bool disposing)
    {
        if (disposing && connection != null) { try { Rollback(); } catch (Exception) { } }
        base.Dispose(disposing);
    }
}

/// <summary>A parameter: Access binds parameters by position to `?` (and to @name markers).</summary>
public class OleDbParameter : DbParameter, ICloneable
{
    string name = "";
    object value;
    OleDbType? oleDbType;
    int size;
    string sourceColumn = "";

    public OleDbParameter() { }
    public OleDbParameter(string name, object value) { ParameterName = name; Value = value; }
    public OleDbParameter(string name, OleDbType dataType) { ParameterName = name; OleDbType = dataType; }
    public OleDbParameter(string name, OleDbType dataType, int size) { ParameterName = name; OleDbType = dataType; Size = size; }
    public OleDbParameter(string name, OleDbType dataType, int size, string srcColumn) : this(name, dataType, size) { SourceColumn = srcColumn; }

    /// <summary>
    /// DbType is a plain property here, not tied to OleDbType: setting one leaves the other
    /// unchanged, unlike System.Data.OleDb, which keeps the two in step.
    /// </summary>
    public override DbType DbType { get; set; } = DbType.Object;
    public OleDbType OleDbType
    {
        get { return oleDbType ?? InferType(value); }
        set { oleDbType = value; }
    }
    public override ParameterDirection Direction { get; set; } = ParameterDirection.Input;
    public override bool IsNullable { get; set; }
#pragma warning disable CS8765
    public override string ParameterName { get { return name; } set { name = value ?? ""; } }
    public override string SourceColumn { get { return sourceColumn; } set { sourceColumn = value ?? ""; } }
    public override object Value { get { return value; } set { this.value = value; } }
#pragma warning restore CS8765
    public override int Size { get { return size; } set { size = value; } }
    public override DataRowVersion SourceVersion { get; set; } = DataRowVersion.Current;
    public override bool SourceColumnNullMapping { get; set; }
    public override void ResetDbType() { DbType = DbType.Object; oleDbType = null; }
    public object Clone()
    {
        var p = new OleDb.OleDbParameter(name, value) { Size = size, Direction = Direction, SourceColumn = sourceColumn };
        if (oleDbType.HasValue) p.OleDbType = oleDbType.Value;
        return p;
    }
    public override string ToString() { return name; }

    /// <summary>
    /// Inference is narrower than in System.Data.OleDb: a DateTime gives Date here, where the
    /// library gives DBTimeStamp, and long, short, float and decimal values fall to Variant instead
    /// of BigInt, SmallInt, Single and Decimal.
    /// </summary>
    static OleDbType InferType(object v)
    {
        if (v == null || v is DBNull) return OleDbType.Empty;
        if (v is string) return OleDbType.VarWChar;
        if (v is int) return OleDbType.Integer;
        if (v is bool) return OleDbType.Boolean;
        if (v is DateTime) return OleDbType.Date;
        if (v is double) return OleDbType.Double;
        if (v is byte[]) return OleDbType.VarBinary;
        return OleDbType.Variant;
    }

    /// <summary>The value as it is stored, converted by the parameter's type where one is set.</summary>
    internal object BoundValue()
    {
        object v = value;
        if (v == null || v is DBNull || !oleDbType.HasValue) return v;
        // A value that will not convert is kept as it is, because the exception is swallowed, so a
        // bad value reaches the statement unconverted instead of failing at this point.
        try
        {
            switch (oleDbType.Value)
            {
                case OleDbType.Boolean: return Convert.ToBoolean(v, CultureInfo.InvariantCulture);
                case OleDbType.Integer: return Convert.ToInt32(v, CultureInfo.InvariantCulture);
                case OleDbType.SmallInt: return Convert.ToInt16(v, CultureInfo.InvariantCulture);
                case OleDbType.BigInt: return Convert.ToInt64(v, CultureInfo.InvariantCulture);
                case OleDbType.Double: return Convert.ToDouble(v, CultureInfo.InvariantCulture);
                case OleDbType.Single: return Convert.ToSingle(v, CultureInfo.InvariantCulture);
                case OleDbType.Date: case OleDbType.DBDate: case OleDbType.DBTimeStamp:
                    return v is string s ? (object)DateTime.Parse(s, CultureInfo.CurrentCulture) : Convert.ToDateTime(v, CultureInfo.InvariantCulture);
                case OleDbType.Char: case OleDbType.VarChar: case OleDbType.WChar: case OleDbType.VarWChar:
                case OleDbType.LongVarChar: case OleDbType.LongVarWChar: case OleDbType.BSTR:
                    return v is byte[] ? v : Convert.ToString(v, CultureInfo.InvariantCulture);
            }
        }
        catch (Exception) { }
        return v;
    }
}

/// <summary>The parameters of a command, in order.</summary>
public class OleDbParameterCollection : DbParameterCollection
{
    readonly List<OleDbParameter> items = new List<OleDbParameter>();
    readonly object sync = new object();

    public override int Count { get { return items.Count; } }
    public override object SyncRoot { get { return sync; } }

    public new OleDbParameter this[int index] { get { return items[index]; } set { items[index] = value; } }
    public new OleDbParameter this[string parameterName]
    {
        get
        {
            int i = IndexOf(parameterName);
            if (i < 0) throw new IndexOutOfRangeException("No parameter named " + parameterName);
            return items[i];
        }
        set
        {
            int i = IndexOf(parameterName);
            if (i < 0) throw new IndexOutOfRangeException("No parameter named " + parameterName);
            items[i] = value;
        }
    }

    static OleDbParameter Cast(object value)
    {
        var p = value as OleDbParameter;
        // A null argument gives InvalidCastException here, where System.Data.OleDb throws
        // ArgumentNullException.
        if (p == null) throw new InvalidCastException("The collection takes OleDbParameter objects only, not " + (value == null ? "null" : value.GetType().FullName) + ".");
        return p;
    }

    /// <summary>
    /// No check is made that the parameter already belongs to another collection; System.Data.OleDb
    /// throws ArgumentException in that case, but here one parameter can sit in two commands.
    /// </summary>
    public OleDbParameter Add(OleDbParameter value) { items.Add(Cast(value)); return value; }
    public override int Add(object value) { items.Add(Cast(value)); return items.Count - 1; }
    public OleDbParameter Add(string parameterName, OleDbType oleDbType) { return Add(new OleDb.OleDbParameter(parameterName, oleDbType)); }
    public OleDbParameter Add(string parameterName, OleDbType oleDbType, int size) { return Add(new OleDb.OleDbParameter(parameterName, oleDbType, size)); }
    public OleDbParameter AddWithValue(string parameterName, object value) { return Add(new OleDb.OleDbParameter(parameterName, value)); }
    public override void AddRange(Array values) { foreach (var v in values) Add(v); }
    public override void Clear() { items.Clear(); }
    public override bool Contains(object value) { return items.Contains(value as OleDbParameter); }
    public override bool Contains(string value) { return IndexOf(value) >= 0; }
    public override void CopyTo(Array array, int index) { ((ICollection)items).CopyTo(array, index); }
    public override IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    public override int IndexOf(object value) { return items.IndexOf(value as OleDbParameter); }
    public override int IndexOf(string parameterName)
    {
        for (int i = 0; i < items.Count; i++)
            if (string.Equals(items[i].ParameterName, parameterName, StringComparison.OrdinalIgnoreCase)) return i;
        return -1;
    }
    public override void Insert(int index, object value) { items.Insert(index, Cast(value)); }
    /// <summary>
    /// Removing a parameter that is not in the list does nothing here, and so does RemoveAt with an
    /// unknown name below, while System.Data.OleDb throws in both cases.
    /// </summary>
    public override void Remove(object value) { items.Remove(value as OleDbParameter); }
    public override void RemoveAt(int index) { items.RemoveAt(index); }
    public override void RemoveAt(string parameterName)
    {
        int i = IndexOf(parameterName);
        if (i >= 0) items.RemoveAt(i);
    }
    protected override DbParameter GetParameter(int index) { return items[index]; }
    protected override DbParameter GetParameter(string parameterName) { return this[parameterName]; }
    protected override void SetParameter(int index, DbParameter value) { items[index] = Cast(value); }
    protected override void SetParameter(string parameterName, DbParameter value) { this[parameterName] = Cast(value); }
}

/// <summary>A statement in Access SQL, run on the connection's file.</summary>
public class OleDbCommand : DbCommand, ICloneable
{
    OleDbConnection connection;
    OleDbTransaction transaction;
    readonly OleDbParameterCollection parameters = new OleDb.OleDbParameterCollection();
    string commandText = "";

    public OleDbCommand() { }
    public OleDbCommand(string cmdText) { CommandText = cmdText; }
    public OleDbCommand(string cmdText, OleDbConnection connection) { CommandText = cmdText; Connection = connection; }
    public OleDbCommand(string cmdText, OleDbConnection connection, OleDbTransaction transaction) : this(cmdText, connection) { Transaction = transaction; }

#pragma warning disable CS8765
    public override string CommandText { get { return commandText; } set { commandText = value ?? ""; } }
#pragma warning restore CS8765
    /// <summary>
    /// The timeout is stored but never used, because statements run to completion however long they
    /// take.
    /// </summary>
    public override int CommandTimeout { get; set; } = 30;
    public override CommandType CommandType { get; set; } = CommandType.Text;
    public override bool DesignTimeVisible { get; set; }
    public override UpdateRowSource UpdatedRowSource { get; set; } = UpdateRowSource.Both;

    public new OleDbConnection Connection { get { return connection; } set { connection = value; } }
    protected override DbConnection DbConnection
    {
        get { return connection; }
        set
        {
            if (value != null && !(value is OleDbConnection)) throw new InvalidCastException("An OleDbCommand takes an OleDbConnection.");
            connection = (OleDbConnection)value;
        }
    }

    public new OleDbTransaction Transaction { get { return transaction; } set { transaction = value; } }
    protected override DbTransaction DbTransaction
    {
        get { return transaction; }
        set
        {
            if (value != null && !(value is OleDbTransaction)) throw new InvalidCastException("An OleDbCommand takes an OleDbTransaction.");
            transaction = (OleDbTransaction)value;
        }
    }

    public new OleDbParameterCollection Parameters { get { return parameters; } }
    protected override DbParameterCollection DbParameterCollection { get { return parameters; } }

    public new OleDbParameter CreateParameter() { return new OleDb.OleDbParameter(); }
    protected override DbParameter CreateDbParameter() { return CreateParameter(); }

    /// <summary>
    /// Both bodies are empty: Cancel stops nothing, and Prepare neither checks the connection nor
    /// prepares, while System.Data.OleDb's Prepare throws InvalidOperationException when no open
    /// connection is set.
    /// </summary>
    public override void Cancel() { }
    public override void Prepare() { }

    ResultSet Run(bool keyInfo)
    {
        if (connection == null) throw new InvalidOperationException("The command has no connection.");
        connection.CheckOpen();
        string text = commandText;
        // A stored procedure name is run here as SELECT * FROM that name, like a table or a saved
        // query, whereas System.Data.OleDb issues a procedure call to the provider.
        if (CommandType == CommandType.TableDirect) text = "SELECT * FROM [" + text + "]";
        else if (CommandType == CommandType.StoredProcedure) text = "SELECT * FROM [" + text + "]";
        try
        {
            return AccessSql.Run(connection.Engine, text, parameters, keyInfo);
        }
        catch (OleDbException) { throw; }
        catch (Exception ex) when (ex is OleDbStandIn.SqliteException || ex is NotSupportedException || ex is FormatException || ex is IOException)
        {
            throw OleDbException.Make(ex.Message + " (SQL: " + text + ")", ex);
        }
    }

    public override int ExecuteNonQuery()
    {
        return Run(false).RecordsAffected;
    }

    public override object ExecuteScalar()
    {
        var rs = Run(false);
        if (rs.Columns.Count == 0 || rs.Rows.Count == 0) return null;
        return rs.Rows[0][0];
    }

    public new OleDbDataReader ExecuteReader() { return ExecuteReader(CommandBehavior.Default); }

    public new OleDbDataReader ExecuteReader(CommandBehavior behavior)
    {
        // The whole result is read into memory before the reader exists, so SchemaOnly and
        // SingleRow only trim rows that were already fetched; System.Data.OleDb fetches rows from
        // the provider as Read advances.
        var rs = Run((behavior & CommandBehavior.KeyInfo) != 0);
        if ((behavior & CommandBehavior.SchemaOnly) != 0) rs.Rows.Clear();
        else if ((behavior & CommandBehavior.SingleRow) != 0 && rs.Rows.Count > 1) rs.Rows.RemoveRange(1, rs.Rows.Count - 1);
        return new OleDb.OleDbDataReader(rs, (behavior & CommandBehavior.CloseConnection) != 0 ? connection : null, (behavior & CommandBehavior.KeyInfo) != 0);
    }

    protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) { return ExecuteReader(behavior); }

    public object Clone()
    {
        var c = new OleDb.OleDbCommand(commandText, connection, transaction) { CommandType = CommandType, CommandTimeout = CommandTimeout };
        foreach (OleDbParameter p in parameters) c.Parameters.Add((OleDbParameter)p.Clone());
        return c;
    }
}

/// <summary>Forward-only reader over a result that has been read into memory.</summary>
public class OleDbDataReader : DbDataReader
{
    readonly ResultSet rs;
    readonly OleDbConnection closeOnClose;
    readonly bool keyInfo;
    int pos = -1;
    bool closed;

    internal OleDbDataReader(ResultSet rs, OleDbConnection closeOnClose, bool keyInfo)
    {
        this.rs = rs;
        this.closeOnClose = closeOnClose;
        this.keyInfo = keyInfo;
    }

    public override int Depth { get { return 0; } }
    public override int FieldCount { get { return rs.Columns.Count; } }
    public override bool HasRows { get { return rs.Rows.Count > 0; } }
    public override bool IsClosed { get { return closed; } }
    public override int RecordsAffected { get { return rs.RecordsAffected; } }
    public override object this[int ordinal] { get { return GetValue(ordinal); } }
    public override object this[string name] { get { return GetValue(GetOrdinal(name)); } }

    public override bool Read()
    {
        if (closed) throw new InvalidOperationException("The reader is closed.");
        if (pos < rs.Rows.Count) pos++;
        return pos < rs.Rows.Count;
    }

    /// <summary>
    /// Only one result set is held, so this always returns false and puts the reader past its last
    /// row.
    /// </summary>
    public override bool NextResult() { pos = rs.Rows.Count; return false; }

    public override void Close()
    {
        if (closed) return;
        closed = true;
        if (closeOnClose != null) closeOnClose.Close();
    }

    object[] Row
    {
        get
        {
            if (closed) throw new InvalidOperationException("The reader is closed.");
            if (pos < 0 || pos >= rs.Rows.Count) throw new InvalidOperationException("No data exists for the row/column.");
            return rs.Rows[pos];
        }
    }

    public override object GetValue(int ordinal) { return Row[ordinal]; }
    public override int GetValues(object[] values)
    {
        var r = Row;
        int n = Math.Min(values.Length, r.Length);
        Array.Copy(r, values, n);
        return n;
    }
    public override bool IsDBNull(int ordinal) { return Row[ordinal] is DBNull; }
    public override string GetName(int ordinal) { return rs.Columns[ordinal].Name; }
    public override int GetOrdinal(string name)
    {
        for (int i = 0; i < rs.Columns.Count; i++) if (rs.Columns[i].Name == name) return i;
        for (int i = 0; i < rs.Columns.Count; i++) if (string.Equals(rs.Columns[i].Name, name, StringComparison.OrdinalIgnoreCase)) return i;
        throw new IndexOutOfRangeException(name);
    }
    public override Type GetFieldType(int ordinal) { return rs.Columns[ordinal].DataType; }
    /// <summary>
    /// The name is built from the enum member, so Integer becomes DBTYPE_INTEGER and VarWChar
    /// becomes DBTYPE_VARWCHAR, where System.Data.OleDb gives the provider's names such as
    /// DBTYPE_I4 and DBTYPE_WVARCHAR.
    /// </summary>
    public override string GetDataTypeName(int ordinal) { return "DBTYPE_" + ((OleDbType)rs.Columns[ordinal].ProviderType).ToString().ToUpperInvariant(); }
    /// <summary>
    /// The typed getters convert through Convert, so a stored Int64 or a numeric string still comes
    /// back as the type asked for; System.Data.OleDb throws InvalidCastException unless the column
    /// already holds that type.
    /// </summary>
    public override bool GetBoolean(int ordinal) { return Convert.ToBoolean(GetValue(ordinal)); }
    public override byte GetByte(int ordinal) { return Convert.ToByte(GetValue(ordinal)); }
    public override char GetChar(int ordinal) { return Convert.ToChar(GetValue(ordinal)); }
    public override DateTime GetDateTime(int ordinal) { return Convert.ToDateTime(GetValue(ordinal), CultureInfo.InvariantCulture); }
    public override decimal GetDecimal(int ordinal) { return Convert.ToDecimal(GetValue(ordinal), CultureInfo.InvariantCulture); }
    public override double GetDouble(int ordinal) { return Convert.ToDouble(GetValue(ordinal), CultureInfo.InvariantCulture); }
    public override float GetFloat(int ordinal) { return Convert.ToSingle(GetValue(ordinal), CultureInfo.InvariantCulture); }
    public override Guid GetGuid(int ordinal) { var v = GetValue(ordinal); return v is Guid g ? g : new Guid(v.ToString()); }
    public override short GetInt16(int ordinal) { return Convert.ToInt16(GetValue(ordinal), CultureInfo.InvariantCulture); }
    public override int GetInt32(int ordinal) { return Convert.ToInt32(GetValue(ordinal), CultureInfo.InvariantCulture); }
    public override long GetInt64(int ordinal) { return Convert.ToInt64(GetValue(ordinal), CultureInfo.InvariantCulture); }
    /// <summary>
    /// A DBNull comes back as an empty string here, because Convert.ToString turns DBNull into "",
    /// while System.Data.OleDb throws for a null field.
    /// </summary>
    public override string GetString(int ordinal) { return Convert.ToString(GetValue(ordinal), CultureInfo.InvariantCulture); }
    public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length)
    {
        var b = (byte[])GetValue(ordinal);
        if (buffer == null) return b.Length;
        int n = (int)Math.Max(0, Math.Min(length, b.Length - dataOffset));
        Array.Copy(b, dataOffset, buffer, bufferOffset, n);
        return n;
    }
    public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length)
    {
        var s = GetString(ordinal);
        if (buffer == null) return s.Length;
        int n = (int)Math.Max(0, Math.Min(length, s.Length - dataOffset));
        s.CopyTo((int)dataOffset, buffer, bufferOffset, n);
        return n;
    }
    public override IEnumerator GetEnumerator() { return new DbEnumerator(this); }

    /// <summary>Column metadata as the OLE DB provider gives it; key and identity flags with CommandBehavior.KeyInfo.</summary>
    public override DataTable GetSchemaTable()
    {
        var t = new DataTable("SchemaTable");
        t.Columns.Add("ColumnName", typeof(string));
        t.Columns.Add("ColumnOrdinal", typeof(int));
        t.Columns.Add("ColumnSize", typeof(int));
        t.Columns.Add("NumericPrecision", typeof(short));
        t.Columns.Add("NumericScale", typeof(short));
        t.Columns.Add("DataType", typeof(Type));
        t.Columns.Add("ProviderType", typeof(int));
        t.Columns.Add("IsLong", typeof(bool));
        t.Columns.Add("AllowDBNull", typeof(bool));
        t.Columns.Add("IsReadOnly", typeof(bool));
        t.Columns.Add("IsRowVersion", typeof(bool));
        t.Columns.Add("IsUnique", typeof(bool));
        t.Columns.Add("IsKey", typeof(bool));
        t.Columns.Add("IsAutoIncrement", typeof(bool));
        t.Columns.Add("BaseSchemaName", typeof(string));
        t.Columns.Add("BaseCatalogName", typeof(string));
        t.Columns.Add("BaseTableName", typeof(string));
        t.Columns.Add("BaseColumnName", typeof(string));
        for (int i = 0; i < rs.Columns.Count; i++)
        {
            var c = rs.Columns[i];
            var r = t.NewRow();
            r["ColumnName"] = c.Name;
            r["ColumnOrdinal"] = i;
            r["ColumnSize"] = c.DataType == typeof(string) ? (c.IsLong || c.Size <= 0 ? 536870910 : c.Size) : (c.IsLong ? 1073741823 : 8);
            r["NumericPrecision"] = DBNull.Value;
            r["NumericScale"] = DBNull.Value;
            r["DataType"] = c.DataType;
            r["ProviderType"] = c.ProviderType;
            r["IsLong"] = c.IsLong;
            r["AllowDBNull"] = c.AllowDBNull;
            // IsReadOnly, IsRowVersion and IsUnique are always false here, and precision and scale
            // are always DBNull, whatever the column is; System.Data.OleDb takes these from the
            // provider.
            r["IsReadOnly"] = false;
            r["IsRowVersion"] = false;
            r["IsUnique"] = false;
            r["IsKey"] = keyInfo && c.IsKey;
            r["IsAutoIncrement"] = keyInfo && c.IsAutoIncrement;
            r["BaseSchemaName"] = DBNull.Value;
            r["BaseCatalogName"] = DBNull.Value;
            r["BaseTableName"] = (object)c.Table ?? DBNull.Value;
            r["BaseColumnName"] = (object)c.Origin ?? c.Name;
            t.Rows.Add(r);
        }
        return t;
    }
}
