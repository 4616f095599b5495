/*
 * Integration tests that run DbHelper against a live PostgreSQL server whose connection string
 * comes from ZENROLOR_TEST_PG. Each test builds its own helper through NewHelper, and most also
 * create their own table through WithTable, so no test depends on rows left by another. Every
 * statement follows the same order: set CommandText, add parameters, then call one execute method.
 * The tests cover parameter binding including null, each result shape, commit and rollback,
 * connection lifetime, logging of a failed open to stderr, and DbSessionFactory caching on
 * SqlClient.
 */
using System;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Linq;
using Npgsql;
using Xunit;

namespace Zenrolor.Codd.Session.Tests
{
    public class DbHelperTests
    {
        /// <summary>
        /// An unset variable throws here with a message that names the variable, instead of passing
        /// a null connection string on to the session.
        /// </summary>
        static readonly string ConnStr = Environment.GetEnvironmentVariable("ZENROLOR_TEST_PG")
            ?? throw new InvalidOperationException("Set ZENROLOR_TEST_PG (source Zenrolor.Codd.Session/ci-postgres.sh).");

        // A helper as a caller builds one: the caller hands Npgsql's factory to the session.
        static DbHelper NewHelper(string connStr = null) =>
            new DbHelper(new DbSession(NpgsqlFactory.Instance, connStr ?? ConnStr));

        static void Run(DbHelper db, string sql, params (string Key, object Value)[] ps)
        {
            db.CommandText = sql;
            foreach (var p in ps) db.AddParameter(p.Key, p.Value);
            db.ExecuteNonQuery();
        }

        static object Scalar(DbHelper db, string sql)
        {
            db.CommandText = sql;
            return db.ToScalar();
        }

        // Creates a table of its own for one test, with two rows (1,'a') and (2,'b').
        static DbHelper WithTable(string table)
        {
            var db = NewHelper();
            // The table name is interpolated because identifiers cannot be parameters. Dropping
            // first means a rerun starts again with exactly rows 1 and 2.
            Run(db, $"DROP TABLE IF EXISTS {table}; CREATE TABLE {table} (id int, name text)");
            Run(db, $"INSERT INTO {table} VALUES (@id, @name)", ("id", 1), ("name", "a"));
            Run(db, $"INSERT INTO {table} VALUES (@id, @name)", ("id", 2), ("name", "b"));
            return db;
        }

        [Fact]
        public void ExecuteNonQuery_StoresParametersAndNullAsNull()
        {
            var db = WithTable("t_params");
            db.CommandText = "INSERT INTO t_params VALUES (@id, @name)";
            // This uses the overload that takes a ready parameter from CreateParameter, while the
            // next line uses the name and value form.
            db.AddParameter(db.CreateParameter("id", 3));
            db.AddParameter("name", null);
            db.ExecuteNonQuery();

            Assert.Equal(3, Scalar(db, "SELECT id FROM t_params WHERE name IS NULL"));
            Assert.Equal("b", Scalar(db, "SELECT name FROM t_params WHERE id = 2"));
        }

        [Fact]
        public void Queries_ReturnRowsAsDataSetTableScalarAndReader()
        {
            var db = WithTable("t_read");
            const string sql = "SELECT id, name FROM t_read WHERE id >= @min ORDER BY id";

            db.CommandText = sql; db.AddParameter("min", 1);
            // With min 1 both rows come back in id order, so Rows[1] is (2, "b").
            var ds = (DataSet)db.ToDataSet();
            Assert.Equal(new object[] { 2, "b" }, ds.Tables[0].Rows[1].ItemArray);

            // With min 2 only row 2 matches, which is what lets Assert.Single pass.
            db.CommandText = sql; db.AddParameter("min", 2);
            var dt = db.ToDataTable();
            Assert.Equal("b", Assert.Single(dt.Rows.Cast<DataRow>())["name"]);

            db.CommandText = sql; db.AddParameter("min", 2);
            // ToScalar gives the first column of the first row, so with min 2 the result is id 2.
            Assert.Equal(2, db.ToScalar());

            db.CommandText = sql; db.AddParameter("min", 1);
            using (DbDataReader reader = db.ToDbDataReader())
            {
                Assert.True(reader.Read());
                Assert.Equal("a", reader.GetString(1));
            }
            // After the reader is disposed, the test closes the connection itself and then checks
            // that it is closed.
            db.CloseConnection();
            Assert.Equal(ConnectionState.Closed, db.DbSession.Connection.State);
        }

        [Fact]
        public void Transactions_CommitKeepsRollbackDiscards_AndHelperGoesOn()
        {
            var db = WithTable("t_tx");

            db.BeginTransaction();
            Run(db, "INSERT INTO t_tx VALUES (@id, @name)", ("id", 10), ("name", "kept"));
            db.CommitTransaction();
            Run(db, "UPDATE t_tx SET name = @name WHERE id = @id", ("name", "after commit"), ("id", 10));
            Assert.Equal(ConnectionState.Closed, db.DbSession.Connection.State);

            db.BeginTransaction();
            Run(db, "INSERT INTO t_tx VALUES (@id, @name)", ("id", 20), ("name", "dropped"));
            db.RollbackTransaction();
            Run(db, "INSERT INTO t_tx VALUES (@id, @name)", ("id", 30), ("name", "after rollback"));
            Assert.Equal(ConnectionState.Closed, db.DbSession.Connection.State);

            // A second helper reads the table. Id 10 was renamed by the update and id 20 was
            // rolled back, so the ids that are 10 or more leave "after commit,after rollback".
            var names = NewHelper();
            names.CommandText = "SELECT string_agg(name, ',' ORDER BY id) FROM t_tx WHERE id >= @min";
            names.AddParameter("min", 10);
            Assert.Equal("after commit,after rollback", names.ToScalar());
        }

        [Fact]
        public void Connection_StaysOpenByHandleUntilClosed_OtherwiseClosesAfterEachCall()
        {
            var db = NewHelper();
            Assert.Equal(1, Scalar(db, "SELECT 1"));
            Assert.Equal(ConnectionState.Closed, db.DbSession.Connection.State);

            // A temp table lives only on the connection that made it, so the insert and select
            // below succeed only if the same connection stays open between calls.
            db.OpenConnection(true);
            Run(db, "CREATE TEMP TABLE t_handle (id int)");
            Run(db, "INSERT INTO t_handle VALUES (@id)", ("id", 7));
            Assert.Equal(7, Scalar(db, "SELECT id FROM t_handle"));
            Assert.Equal(ConnectionState.Open, db.DbSession.Connection.State);

            db.CloseConnection();
            Assert.Equal(ConnectionState.Closed, db.DbSession.Connection.State);
            Assert.Equal(1, Scalar(db, "SELECT 1"));
            Assert.Equal(ConnectionState.Closed, db.DbSession.Connection.State);
        }

        [Fact]
        public void FailedOpen_IsLogged_ThenCommandFails()
        {
            // Port 1 on loopback has no server, so the open is refused at once.
            var db = NewHelper("Host=127.0.0.1;Port=1;Database=none;Username=none;Password=none;Timeout=2");
            var log = new StringWriter();
            var stderr = Console.Error;
            // Standard error is redirected so the log lines can be checked, and the finally block
            // restores it even if an assertion fails.
            Console.SetError(log);
            try
            {
                db.CommandText = "SELECT 1";
                // The test expects three different outcomes for the same failed open:
                // ExecuteNonQuery throws InvalidOperationException, ToDbDataReader returns null,
                // and ToDataTable throws DataException.
                Assert.Throws<InvalidOperationException>(() => db.ExecuteNonQuery());
                db.CommandText = "SELECT 1";
                Assert.Null(db.ToDbDataReader());
                db.CommandText = "SELECT 1";
                Assert.Throws<DataException>(() => db.ToDataTable());
            }
            finally
            {
                Console.SetError(stderr);
            }
            Assert.Contains("打开数据连接失败!", log.ToString());
            Assert.Contains("获取DataReader失败!", log.ToString());
        }

        [Fact]
        public void GetDbSession_CachesPerConnectionString_OnSqlClient()
        {
            // When only a connection string is given, the test expects a SqlClient session cached
            // per string: the same string gives the same instance, and another string gives a new
            // one.
            var a = DbSessionFactory.GetDbSession("Server=127.0.0.1;Database=a");
            Assert.Same(a, DbSessionFactory.GetDbSession("Server=127.0.0.1;Database=a"));
            Assert.NotSame(a, DbSessionFactory.GetDbSession("Server=127.0.0.1;Database=b"));
            Assert.Same(System.Data.SqlClient.SqlClientFactory.Instance, a.ProviderFactory);
            Assert.IsType<System.Data.SqlClient.SqlConnection>(a.Connection);
        }
    }
}
