// Uses DbSession and DbHelper against PostgreSQL on this machine.
// Connection string: first argument, or ZENROLOR_TEST_PG (see ../ci-postgres.sh).
using System;
using System.Data;
using Npgsql;
using Zenrolor.Codd.Session;

// In top-level statements, args is the command line, so a first argument takes precedence over the
// environment variable.
string connStr = args.Length > 0 ? args[0] : Environment.GetEnvironmentVariable("ZENROLOR_TEST_PG");
if (string.IsNullOrEmpty(connStr))
{
    Console.Error.WriteLine("usage: Example \"Host=127.0.0.1;Database=...;Username=...;Password=...\" (or set ZENROLOR_TEST_PG)");
    // A nonzero exit code signals that no connection string was given.
    return 1;
}

// The one helper is reused for every statement below, and each statement resets CommandText before
// it runs.
var db = new DbHelper(new DbSession(NpgsqlFactory.Instance, connStr));

// The table is dropped first so each run starts empty.
db.CommandText = "DROP TABLE IF EXISTS codd_example; CREATE TABLE codd_example (id int, name text)";
db.ExecuteNonQuery();

foreach (var (id, name) in new[] { (1, "first"), (2, "second") })
{
    db.CommandText = "INSERT INTO codd_example VALUES (@id, @name)";
    // Names are passed without the @ used in the SQL.
    db.AddParameter("id", id);
    db.AddParameter("name", name);
    db.ExecuteNonQuery();
}

db.CommandText = "SELECT id, name FROM codd_example ORDER BY id";
foreach (DataRow row in db.ToDataTable().Rows)
    Console.WriteLine($"row: {row["id"]} {row["name"]}");

db.BeginTransaction();
db.CommandText = "INSERT INTO codd_example VALUES (@id, @name)";
db.AddParameter("id", 3);
db.AddParameter("name", "committed");
db.ExecuteNonQuery();
db.CommitTransaction();

// Row 4 is inserted and then rolled back, so it should not appear in the final result.
db.BeginTransaction();
db.CommandText = "INSERT INTO codd_example VALUES (@id, @name)";
db.AddParameter("id", 4);
db.AddParameter("name", "rolled back");
db.ExecuteNonQuery();
db.RollbackTransaction();

// If commit and rollback behave, this prints "first, second, committed".
db.CommandText = "SELECT string_agg(name, ', ' ORDER BY id) FROM codd_example";
Console.WriteLine($"after commit and rollback: {db.ToScalar()}");
return 0;
