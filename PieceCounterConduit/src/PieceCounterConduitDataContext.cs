/*
 * Opens the local SQLite store holding the conduit's configuration, kept in a fixed file under the
 * machine-wide application data folder. The first instance in the process registers this
 * assembly's entity types, creates the database if it is missing and brings its schema up to date;
 * later instances skip that work. AppConfig is treated as a single row with id 1: it is read with
 * a blank default and saved by insert or update.
 */
using System;
using System.Linq;
using System.IO;
using System.Reflection;
using OpenNETCF.ORM;

namespace PieceCounterConduit
{
    public class PieceCounterConduitDataContext : SQLiteDataStore
    {
        private static string databaseFilename;
        public PieceCounterConduitDataContext()
            : base(GetDatabaseFilename())
        {
            // The flag is static, so this set-up runs once per process; it is set only after every
            // step succeeds, so a failed set-up is retried by the next instance.
            if (!performedHousekeeping)
            {
                //Load any entity types in the executing assembly
                DiscoverTypes(Assembly.GetExecutingAssembly());
                //use a persistent connection
                ConnectionBehavior = ConnectionBehavior.Persistent;
                if (!StoreExists)
                {
                    CreateStore();
                }
                EnsureCompatibility();
                performedHousekeeping = true;
            }
        }

        private static bool performedHousekeeping;

        private static string GetDatabaseFilename()
        {
            if (string.IsNullOrWhiteSpace(databaseFilename))
            {
                string directory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                    "PieceCounterConduit");
                if (!Directory.Exists(directory))
                    Directory.CreateDirectory(directory);
                databaseFilename = Path.Combine(directory, "PieceCounterConduit.sqlite3");
            }
            return databaseFilename;
        }

        // Add some functions to provide one entry access to AppConfig table
        public AppConfig GetAppConfig()
        {
            AppConfig ac = this.Select<AppConfig>("AppConfigId", 1).FirstOrDefault();
            if (ac == null)
                ac = new AppConfig { AppConfigId = 1 };
            return ac;
        }
        
        /// <summary>
        /// Inserts the application configuration, or updates it if it already exists
        /// </summary>
        public void SaveAppConfig(AppConfig appConfig)
        {
            if (this.Select<AppConfig>("AppConfigId", 1).FirstOrDefault() == null)
            {
                Insert(appConfig);
            }
            else
            {
                Update(appConfig);
            }
        }

    }
}
