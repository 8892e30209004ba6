// Stands in for the Jet/ACE OLE DB provider: the namespace `OleDb` for the project's `OleDb.OleDbConnection`
// spelling (VB resolves `OleDb.X` to this global namespace before the imported System.Data's OleDb). Each type
// derives from the global type of the same name, and the stand-in always creates these derived objects, so a
// `Catch ex As OleDbException` and a `Catch ex As OleDb.OleDbException` both catch what it throws.
using System;
using System.Data;

namespace OleDb
{
    /// <summary>OLE DB data types (same values as the global OleDbType).</summary>
    public enum OleDbType
    {
        Empty = 0, SmallInt = 2, Integer = 3, Single = 4, Double = 5, Currency = 6, Date = 7, BSTR = 8, IDispatch = 9,
        Error = 10, Boolean = 11, Variant = 12, IUnknown = 13, Decimal = 14, TinyInt = 16, UnsignedTinyInt = 17,
        UnsignedSmallInt = 18, UnsignedInt = 19, BigInt = 20, UnsignedBigInt = 21, Filetime = 64, Guid = 72,
        Binary = 128, Char = 129, WChar = 130, Numeric = 131, DBDate = 133, DBTime = 134, DBTimeStamp = 135,
        PropVariant = 138, VarNumeric = 139, VarChar = 200, LongVarChar = 201, VarWChar = 202, LongVarWChar = 203,
        VarBinary = 204, LongVarBinary = 205,
    }

    [Serializable]
    public class OleDbException : global::OleDbException
    {
        public OleDbException(string message) : base(message) { }
        public OleDbException(string message, Exception inner) : base(message, inner) { }
        protected OleDbException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
    }

    public class OleDbConnection : global::OleDbConnection
    {
        public OleDbConnection() { }
        public OleDbConnection(string connectionString) : base(connectionString) { }
    }

    public class OleDbTransaction : global::OleDbTransaction
    {
        internal OleDbTransaction(global::OleDbConnection connection, IsolationLevel level) : base(connection, level) { }
    }

    public class OleDbCommand : global::OleDbCommand
    {
        public OleDbCommand() { }
        public OleDbCommand(string cmdText) : base(cmdText) { }
        public OleDbCommand(string cmdText, global::OleDbConnection connection) : base(cmdText, connection) { }
        public OleDbCommand(string cmdText, global::OleDbConnection connection, global::OleDbTransaction transaction) : base(cmdText, connection, transaction) { }
    }

    public class OleDbParameter : global::OleDbParameter
    {
        public OleDbParameter() { }
        public OleDbParameter(string name, object value) : base(name, value) { }
        public OleDbParameter(string name, global::OleDbType dataType) : base(name, dataType) { }
        public OleDbParameter(string name, global::OleDbType dataType, int size) : base(name, dataType, size) { }
        public OleDbParameter(string name, OleDbType dataType) : base(name, (global::OleDbType)(int)dataType) { }
        public OleDbParameter(string name, OleDbType dataType, int size) : base(name, (global::OleDbType)(int)dataType, size) { }
    }

    public class OleDbParameterCollection : global::OleDbParameterCollection
    {
        internal OleDbParameterCollection() { }
    }

    public class OleDbDataReader : global::OleDbDataReader
    {
        internal OleDbDataReader(OleDbStandIn.ResultSet rs, global::OleDbConnection closeOnClose, bool keyInfo) : base(rs, closeOnClose, keyInfo) { }
    }
}
