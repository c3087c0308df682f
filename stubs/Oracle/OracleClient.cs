// Stand-in for Oracle's managed client, Oracle.ManagedDataAccess.Client (not served): a plain stand-in with only the
// members 001 calls (CLS_gMaestraSAT_DAL.GetCanceladosOracle). No Oracle server can be reached from here, so opening
// a connection fails with a clear message and nothing else runs.
using System;
using System.Data;

namespace Oracle.ManagedDataAccess.Client
{
    public sealed class OracleConnection : IDisposable
    {
        public OracleConnection(string connectionString) { ConnectionString = connectionString; }
        public string ConnectionString { get; private set; }
        public void Open() { throw new InvalidOperationException("Oracle client stand-in: no Oracle server can be reached (" + ConnectionString + ")."); }
        public void Close() { }
        public void Dispose() { }
        public OracleTransaction BeginTransaction(IsolationLevel isolationLevel) { throw new InvalidOperationException("Oracle client stand-in: the connection is not open."); }
    }

    public sealed class OracleTransaction
    {
        public void Commit() { throw new InvalidOperationException("Oracle client stand-in: the connection is not open."); }
        public void Rollback() { }
    }

    public sealed class OracleCommand
    {
        public OracleConnection Connection { get; set; }
        public string CommandText { get; set; }
        public CommandType CommandType { get; set; }
        public OracleTransaction Transaction { get; set; }
    }

    public sealed class OracleDataAdapter
    {
        public OracleCommand SelectCommand { get; set; }
        public OracleCommand InsertCommand { get; set; }
        public int Fill(DataSet dataSet, string srcTable) { throw new InvalidOperationException("Oracle client stand-in: the connection is not open."); }
        public int Update(DataSet dataSet, string srcTable) { throw new InvalidOperationException("Oracle client stand-in: the connection is not open."); }
    }

    public sealed class OracleCommandBuilder
    {
        public OracleCommandBuilder(OracleDataAdapter adapter) { }
        public OracleCommand GetInsertCommand() { throw new InvalidOperationException("Oracle client stand-in: the connection is not open."); }
    }
}
