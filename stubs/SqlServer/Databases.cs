// Stands in for SQL Server's database catalogue: one SQLite file per database in the data folder.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    static class Databases
    {
        static string PathOf(string name) => Path.Combine(Program.DataDir, Uri.EscapeDataString(name) + ".sqlite");

        // Names compare without regard to case; the answer is the name as it was created.
        public static string Find(string name) =>
            All().Select(d => d.Key).FirstOrDefault(n => string.Equals(n, name, StringComparison.OrdinalIgnoreCase));

        public static IEnumerable<KeyValuePair<string, DateTime>> All() =>
            Directory.GetFiles(Program.DataDir, "*.sqlite").OrderBy(f => File.GetCreationTime(f))
                .Select(f => new KeyValuePair<string, DateTime>(Uri.UnescapeDataString(Path.GetFileNameWithoutExtension(f)), File.GetCreationTime(f)));

        public static void Create(string name, bool mustBeNew = true)
        {
            if (Find(name) != null)
            {
                if (mustBeNew) throw new SqlError(1801, "Database '" + name + "' already exists. Choose a different database name.");
                return;
            }
            // A new database starts empty here, where SQL Server copies the objects of the model
            // database into each new database.
            using (var c = Open(name)) { c.Open(); new SqliteCommand("PRAGMA user_version=1", c).ExecuteNonQuery(); }
        }

        public static void Drop(string name)
        {
            string found = Find(name) ?? throw new SqlError(3701, "Cannot drop the database '" + name + "', because it does not exist or you do not have permission.", 11);
            if (found.Equals("master", StringComparison.OrdinalIgnoreCase)) throw new SqlError(3708, "Cannot drop the database 'master' because it is a system database.");
            File.Delete(PathOf(found));
        }

        public static SqliteConnection Open(string name) =>
            new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = PathOf(name), Pooling = false }.ToString());
    }
}
