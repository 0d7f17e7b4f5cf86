/*
 * Tests the ORM layer against real SQLite files, using the Sql helper to set up or clear tables
 * with raw SQL before the store is used. One test goes through the shared store file under common
 * application data, and the other two use throwaway files in the temp folder. Parallel runs are
 * turned off for the whole assembly because the first test deletes every AppConfig row in that
 * shared file.
 */
using System;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using OpenNETCF.ORM;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace PieceCounterConduit.Tests
{
    public class StoreTests
    {
        private static readonly string ConduitStore = Path.Combine(
            Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PieceCounterConduit", "PieceCounterConduit.sqlite3");

        private static void Sql(string fileName, string sql, string value = null)
        {
            using (var connection = new SQLiteConnection("Data Source=" + fileName))
            {
                connection.Open();
                var command = new SQLiteCommand(sql, connection);
                command.Parameters.AddWithValue("@value", value);
                command.ExecuteNonQuery();
            }
        }

        [Fact]
        public void SaveAppConfigInsertsThenUpdates()
        {
            // A DELETE fails in SQLite when the table is missing, so a context is constructed
            // before the table is cleared.
            new PieceCounterConduitDataContext();
            Sql(ConduitStore, "DELETE FROM AppConfig");

            new PieceCounterConduitDataContext().SaveAppConfig(new AppConfig { AppConfigId = 1, ConduitUserName = "user", ServerIP = "127.0.0.1" });
            AppConfig saved = new PieceCounterConduitDataContext().GetAppConfig();
            Assert.Equal("user", saved.ConduitUserName);
            Assert.Equal("127.0.0.1", saved.ServerIP);

            saved.ConduitUserName = "changed";
            // The record keeps AppConfigId 1, so this second save must overwrite the row rather
            // than add one for GetAppConfig to return "changed".
            new PieceCounterConduitDataContext().SaveAppConfig(saved);
            Assert.Equal("changed", new PieceCounterConduitDataContext().GetAppConfig().ConduitUserName);
        }

        [Fact]
        public void EnsureCompatibilityAddsMissingColumnsAndKeepsRows()
        {
            string fileName = Path.GetTempFileName();
            // The table has only two columns, so the compatibility step must add KeywordPassword
            // and the other columns while keeping row 1 and its "old" value.
            Sql(fileName, "CREATE TABLE AppConfig (AppConfigId INTEGER PRIMARY KEY, ConduitUserName TEXT); INSERT INTO AppConfig VALUES (1, @value)", "old");
            var store = new SQLiteDataStore(fileName);
            store.DiscoverTypes(typeof(AppConfig).Assembly);

            store.EnsureCompatibility();
            AppConfig row = store.Select<AppConfig>("AppConfigId", 1).Single();
            Assert.Equal("old", row.ConduitUserName);
            Assert.Null(row.KeywordPassword);

            row.KeywordPassword = "keyword";
            store.Update(row);
            Assert.Equal("keyword", store.Select<AppConfig>("AppConfigId", 1).Single().KeywordPassword);
            File.Delete(fileName);
        }

        [Fact]
        public void SelectFindsOnlyMatchingRowsAndDuplicateKeysAreStoreErrors()
        {
            // A fresh GUID name means the file does not exist yet, so StoreExists starts out
            // false.
            string fileName = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".sqlite3");
            var store = new SQLiteDataStore(fileName) { ConnectionBehavior = ConnectionBehavior.Persistent };
            store.DiscoverTypes(typeof(AppConfig).Assembly);
            Assert.False(store.StoreExists);
            store.CreateStore();
            Assert.True(store.StoreExists);

            store.Insert(new AppConfig { AppConfigId = 1, CustomerCode = "a" });
            store.Insert(new AppConfig { AppConfigId = 2, CustomerCode = "b" });
            AppConfig match = store.Select<AppConfig>("CustomerCode", "b").Single();
            Assert.Equal(2, match.AppConfigId);
            Assert.Empty(store.Select<AppConfig>("CustomerCode", "c"));
            // Id 1 is already taken, so the primary key is violated. The error comes back as the
            // ORM's own SQLiteException type, not the one from System.Data.SQLite.
            Assert.Throws<OpenNETCF.ORM.SQLiteException>(() => store.Insert(new AppConfig { AppConfigId = 1 }));
        }
    }
}
